''' <summary>
''' Maintains contract types: header rows in SC_TipoContratto (code and description) and their
''' detail lines in SC_TipoContrattoDettagli. The form switches between a list-and-search panel
''' (GroupBox1) and an edit panel (GroupBox2) holding the description box and the one-column grid
''' Grd1. Load runs Inizializza and RiempiLista. A double click, or Enter in the list or the search
''' box, runs CercaRecord, which fills the description and calls CaricaGriglia for the detail lines.
''' Registra and Cancella change the database inside a transaction and return to the list through
''' Rinuncia. The NuovoRecord flag and the code held in TxtCerca are the shared state every query
''' and branch reads, and the shared RSElenco recordset must be closed after each use before it is
''' opened again.
''' </summary>
Public Class Frm_TipoContratto
    ''' <summary>
    ''' Set in Inizializza and used as the table name in Cancella's header delete.
    ''' </summary>
    Private Tabella As String
    ''' <summary>
    ''' Created once at Load; each lookup opens it and closes it before returning, so the next Open
    ''' always finds it closed.
    ''' </summary>
    Private Rs As ADODB.Recordset
    ''' <summary>
    ''' Registra declares its own local counter, which hides this field.
    ''' </summary>
    Private counter As Integer
    ''' <summary>
    ''' Public copy of the current code: CercaRecord sets it to the search text, and Nuovo sets it
    ''' to 100.
    ''' </summary>
    Public codice As String = ""
    ''' <summary>
    ''' True after Nuovo or F5, False after a lookup; Registra uses it to choose insert or update,
    ''' CaricaGriglia to choose an empty or a loaded grid, and Cancella refuses to run while it is
    ''' True.
    ''' </summary>
    Private NuovoRecord As Boolean

    Private Sub CmdFine_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdFine.Click
        Close()
    End Sub
    Private Sub CmdRinuncia_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRinuncia.Click
        Rinuncia()
    End Sub
    Private Sub CmdNuovo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNuovo.Click
        Nuovo()

    End Sub
    Private Sub CmdRegistra_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRegistra.Click
        Registra()
    End Sub

    Private Sub CmdCancella_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancella.Click
        Cancella()
    End Sub

    Private Sub ListView1_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView1.ColumnClick

        ' The ADO type of the clicked column picks the compare mode: numbers, text (booleans
        ' included) or dates. Any other type keeps the previous sorter; the current Sorting order
        ' is passed on.
        Select Case tipoColonnaListView(e.Column)

            Case ADODB.DataTypeEnum.adSmallInt, ADODB.DataTypeEnum.adInteger, ADODB.DataTypeEnum.adSingle, ADODB.DataTypeEnum.adDouble, ADODB.DataTypeEnum.adCurrency, ADODB.DataTypeEnum.adUnsignedTinyInt ' campo numerico
                ListView1.ListViewItemSorter = New CLvwSorter(e.Column, CLvwSorter.colType.Number, ListView1.Sorting)
            Case ADODB.DataTypeEnum.adBoolean, ADODB.DataTypeEnum.adVarChar, ADODB.DataTypeEnum.adVarWChar, ADODB.DataTypeEnum.adLongVarWChar ' campo stringa
                ListView1.ListViewItemSorter = New CLvwSorter(e.Column, CLvwSorter.colType.Text, ListView1.Sorting)
            Case ADODB.DataTypeEnum.adDate, ADODB.DataTypeEnum.adDBDate, ADODB.DataTypeEnum.adDBTimeStamp ' campo data
                ListView1.ListViewItemSorter = New CLvwSorter(e.Column, CLvwSorter.colType.Data, ListView1.Sorting)
        End Select
        ' Setting ListViewItemSorter sorts at once, so the recolouring runs on the new row order.
        Colora_ListView(ListView1)

    End Sub

    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        ListViewDblClick()
    End Sub

    Private Sub ListView1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ListView1.KeyPress
        ' Enter opens the selected type like a double click.
        If Asc(e.KeyChar) = Keys.Enter Then
            ListViewDblClick()
        End If
    End Sub

    Private Sub ListViewDblClick()

        ' Enter may come with no row picked: then nothing is opened.
        If ListView1.SelectedItems.Count <> 0 Then
            ' The second column's text is taken as the code to look up.
            TxtCerca.Text = ListView1.SelectedItems.Item(0).SubItems(1).Text
            NuovoRecord = False
            CercaRecord()
        End If

    End Sub

    ''' <summary>
    ''' Incremental search: scrolls to the first row whose second column starts with the typed text,
    ''' ignoring case, without selecting it. For example "ab" matches "ABC". Empty text gives Num =
    ''' 0, so both sides are "" and the first row is shown.
    ''' </summary>
    Private Sub TxtCerca_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtCerca.TextChanged
        Dim Num, i As Integer
        Num = TxtCerca.TextLength
        For i = 0 To ListView1.Items.Count - 1
            If Mid(UCase(ListView1.Items(i).SubItems(1).Text), 1, Num) = Mid(UCase(TxtCerca.Text), 1, Num) Then
                ListView1.EnsureVisible(i)
                Exit For
            End If
        Next
    End Sub

    Private Sub TxtCerca_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtCerca.KeyPress
        ' Enter is marked handled so the text box does not also process it, then the typed code is
        ' looked up as a stored type (as from the list), also after a New given up.
        If Asc(e.KeyChar) = Keys.Enter Then
            e.Handled = True
            NuovoRecord = False
            CercaRecord()
        End If
    End Sub

    Private Sub Frm_TipoContratto_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' KeyPreview lets the form see keys before the focused control; each shortcut acts only
        ' while its button or box is visible, so F10/F5/F4 and F3/F7/F9 follow the same
        ' availability as the on-screen controls.
        If CmdFine.Visible And e.KeyCode = Keys.F10 Then Me.Close()
        If CmdNuovo.Visible And e.KeyCode = Keys.F5 Then
            NuovoRecord = True
            Nuovo()
        End If
        If TxtCerca.Visible And e.KeyCode = Keys.F4 Then TxtCerca.Focus()
        If CmdCancella.Visible And e.KeyCode = Keys.F3 Then Cancella()
        If CmdRinuncia.Visible And e.KeyCode = Keys.F7 Then Rinuncia()
        If CmdRegistra.Visible And e.KeyCode = Keys.F9 Then Registra()
    End Sub

    Private Sub Frm_TipoContratto_Closed(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Closed
        frm_Users_attivo = False
    End Sub

    Private Sub Frm_TipoContratto_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Mono widens the controls to its wider default font (AutoScaleBaseSize): the width
        ' follows the group box as scaled.
        Width = (679 + 2) * GroupBox1.Width / 639
        Height = 547 + 3
        KeyPreview = True
        With GroupBox1
            .Left = 4
            .Top = 4
        End With
        With GroupBox2
            .Left = 4 + 4
            .Top = 4 + 4
        End With
        ' Row 0 of the single column is the header; detail lines live from row 1 down, which is
        ' why every grid loop starts at 1.
        Grd1.ColCount = 1
        Grd1.Column(0).Width = 620 - 30
        Grd1.Cell(0, 0).Text = "Descrizione"
        StatusBar1.Panels(0).Text = "F10 = Uscita     -     F5 = Nuovo     -     F4 = Cerca"
        ' Rs must exist before Inizializza and any lookup; RiempiLista then shows the current
        ' table.
        Rs = New ADODB.Recordset
        Inizializza()
        RiempiLista()
    End Sub

    Private Sub RiempiLista()
        Dim SQL As String

        SQL = "Select codiceTipoContratto, Descrizione from SC_TipoContratto"
        ' The sorter and sort order are removed before filling, so rows come in query order
        ' instead of being re-sorted by an earlier column click while items are added.
        ListView1.ListViewItemSorter = Nothing
        ListView1.Sorting = SortOrder.None
        ' RSElenco is open only for the riempio_elenco call and is closed at the end of this
        ' method.
        RSElenco.Open(SQL, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        riempio_elenco(Me, "", ListView1, "", 0, 0, False, Nothing, 0, False)
        ' riempio_elenco leaves RSElenco at EOF: item 0 is selected when the list has rows, so that
        ' Enter in the list opens it.
        If ListView1.Items.Count > 0 Then
            ListView1.Items.Item(0).Selected = True
        End If
        RSElenco.Close()
    End Sub

    Private Sub CercaRecord()
        Dim SQL As String

        ' The code is compared as a quoted literal with apostrophes doubled, e.g. O'B becomes
        ' 'O''B'.
        SQL = "Select codiceTipoContratto,descrizione" & _
        " from SC_TipoContratto" & _
        " where codiceTipoContratto = '" & Replace(TxtCerca.Text, "'", "''") & "'"
        ' codice is set before the lookup, so it changes even when no row is found.
        codice = TxtCerca.Text
        Rs.Open(SQL, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly, ADODB.CommandTypeEnum.adCmdText)
        ' On no row the form stays in list mode; both branches close Rs.
        If Rs.EOF Then
            Rs.Close()
            MsgBox("Record non trovato!", MsgBoxStyle.Critical, " A T T E N Z I O N E !!!")
        Else
            ' Riempi_campi reads the current row of Rs, so it must run before the Close below.
            Riempi_campi()
            Rs.Close()
            StatusBar1.Panels(0).Text = "F3 = Cancella   -   F7 = Rinuncia   -   F9 = Registra"
            GroupBox2.Visible = True
            GroupBox1.Visible = False
        End If
    End Sub

    Public Sub Inizializza()
        Dim SQL As String
        Me.Text = "Gestione tipo contratto"
        Tabella = "SC_TipoContratto"
        SQL = "Select * from Sc_TipoContratto"

        RSElenco.Open(SQL, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly, ADODB.CommandTypeEnum.adCmdText)
        While Not RSElenco.EOF
            RSElenco.MoveNext()
        End While
        RSElenco.Close()

        SQL = "Select descrizione from SC_TipoContratto"
        ' The Tag is a comma-separated setting string read by the shared field helpers; see
        ' MixedControls_Leave for how its first and third items are taken.
        TextBoxDescrizione.Tag = "1,255,0,S,descrizione,true"
        AllineaCampi(TextBoxDescrizione)
    End Sub

    Private Sub Riempi_campi()
        ' Rs must be open and on the found row here, which CercaRecord guarantees.
        Riempio_Campo(TextBoxDescrizione, Rs)
        CaricaGriglia()
        TextBoxDescrizione.Focus()
    End Sub

    Private Sub CaricaGriglia()
        Dim SQL As String

        If NuovoRecord Then
            SvuotaGriglia()
        Else
            ' Details are matched on the numeric value of the code: Val("12") gives 12, Val("12x")
            ' also gives 12, and non-numeric text gives 0.
            SQL = "Select descrizione from SC_TipoContrattoDettagli where codiceContratto = " & CLng(Val(TxtCerca.Text))
            RSElenco.Open(SQL, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            ' RiempiGriglia closes RSElenco, pairing this Open.
            RiempiGriglia()
        End If
    End Sub

    Private Sub RiempiGriglia()
        ' Rows are written from 1 downward without clearing first; the grid is left empty by
        ' Rinuncia and Registra before the next lookup.
        Dim count As Integer = 1

        While Not RSElenco.EOF
            Grd1.Cell(count, 0).Text = RSElenco.Fields("descrizione").Value
            count = count + 1
            RSElenco.MoveNext()
        End While
        RSElenco.Close()

    End Sub

    Private Sub SvuotaGriglia()
        ' inizia da 1 per non svuotare le intestazioni 
        For row = 1 To Grd1.RowCount - 1
            ' Only cells that hold text are rewritten.
            If Not Grd1.Cell(row, 0).Text = "" Then
                Grd1.Cell(row, 0).Text = ""
            End If
        Next
    End Sub

    Private Function Riempi_Record() As String
        Return Record_update(Rs)
    End Function

    Private Sub ReimpostaColoreCampiObbligatori()

    End Sub

    Private Sub Vuoto_Campi()
        ' Only the grid is emptied here; the description box is cleared by Rinuncia.
        SvuotaGriglia()
    End Sub

    Private Sub MixedControls_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        KeyP(sender, e)
    End Sub

    Private Sub MixedControls_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim retCodice As String()
        ' Example: with Tag "1,255,0,S,descrizione,true", Val(Tag) stops at the first comma and
        ' gives 1, and retCodice(2) is "0".
        retCodice = Split(sender.Tag, ",")
        LostF(sender, Val(sender.Tag), StatusBar1, Val(retCodice(2)))
    End Sub

    Private Sub MixedControls_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        KeyU(sender, e, StatusBar1)
    End Sub
    Private Sub TextBox3_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
        LostF(sender, Val(sender.Tag), StatusBar1, 0)
        If Not Rs.EOF Then
        End If
        Rs.Close()
    End Sub

    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.F4 Then
            If VoceElenco(0) <> "" Then
            End If
        End If
    End Sub
    Private Sub CheckBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If Asc(e.KeyChar) = Keys.Enter Then
            SendTab()
        End If
    End Sub

    Private Sub MixedControls_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        GotF(sender, StatusBar1)
    End Sub
    Private Sub Nuovo()
        StatusBar1.Panels(0).Text = "F3 = Cancella   -   F7 = Rinuncia   -   F9 = Registra"
        Vuoto_Campi()
        GroupBox2.Visible = True
        GroupBox1.Visible = False
        NuovoRecord = True
        ' The stored code of a new type is not taken from here: Registra computes it from the
        ' table's maximum.
        codice = 100
        TextBoxDescrizione.Focus()
    End Sub
    Private Sub Rinuncia()
        ' Reloads the list, clears the edit fields and grid, then shows the list panel again.
        RiempiLista()
        TextBoxDescrizione.Text = ""
        StatusBar1.Panels(2).Text = ""
        StatusBar1.Panels(0).Text = "F10 = Uscita     -     F5 = Nuovo     -     F4 = Cerca"
        KeyPreview = True
        ReimpostaColoreCampiObbligatori()
        SvuotaGriglia()
        GroupBox2.Visible = False
        GroupBox1.Visible = True
        Dim testoCerca As String = TxtCerca.Text
        ' Assigning the same text would not raise TextChanged; emptying it first forces the
        ' incremental search to scroll the reloaded list back to the current code.
        TxtCerca.Text = ""
        TxtCerca.Text = testoCerca
        TxtCerca.Focus()
    End Sub

    Private Sub Registra()
        Dim retBool As Boolean
        Dim SQL As String
        ' Only the description is required; detail lines may all be empty.
        retBool = TextBoxDescrizione.Text <> ""
        If Not retBool Then
            MsgBox("I campi obbligatori devono essere riempiti")
            Exit Sub
        End If

        Try
            ' Header change, detail delete and detail inserts share one transaction, so a failure
            ' in any of them undoes all of them.
            Db.BeginTrans()


            ' Example: TxtCerca "7" gives "CodiceTipoContratto = 7", used by the update below.
            SQL = "CodiceTipoContratto = " & CLng(Val(TxtCerca.Text))


            If NuovoRecord Then
                Dim counter As Integer

                counter = 1
                'cerco l'item piu alto
                RSElenco.Open("Select Max(CodiceTipoContratto) as N From SC_TipoContratto", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
                If Not IsDBNull(RSElenco.Fields(0).Value) Then
                    counter = RSElenco.Fields(0).Value + 1
                Else
                    counter = 1
                End If
                RSElenco.Close()
                Db.Execute("insert into SC_TipoContratto(CodiceTipoContratto, Descrizione) " & _
                           "values (" & counter & ",'" & Replace(TextBoxDescrizione.Text, "'", "''") & "')")
                ' The new code is put in TxtCerca so the detail statements below and the list
                ' scroll in Rinuncia use it.
                TxtCerca.Text = counter
            Else
                Db.Execute("update SC_TipoContratto set Descrizione = '" & Replace(TextBoxDescrizione.Text, "'", "''") & "' " & _
                           "WHERE " & SQL)
            End If

            ' Detail lines are replaced wholesale: all old lines are deleted, then each non-empty
            ' grid row is inserted with its row number as Riga, so filled rows 1 and 3 are stored
            ' as Riga 1 and 3.
            Db.Execute("delete from SC_TipoContrattoDettagli where codiceContratto = " & CLng(Val(TxtCerca.Text)))

            For row = 1 To Grd1.RowCount - 1
                ' in questo test event inizia da 1 per non svuotare le intestazioni
                If Not Grd1.Cell(row, 0).Text = "" Then
                    Db.Execute("insert into SC_TipoContrattoDettagli(codiceContratto, Riga, Descrizione) " & _
                               "values (" & CLng(Val(TxtCerca.Text)) & ", " & row & ", '" & Replace(CStr(Grd1.Cell(row, 0).Text), "'", "''") & "')")
                    ' Each saved cell is emptied as it is written.
                    Grd1.Cell(row, 0).Text = ""
                End If
            Next

            Db.CommitTrans()
        Catch ex As Exception
            ' After rollback the form stays in edit mode so the description is still on screen.
            Cursor.Current = Cursors.Default
            Db.RollbackTrans()
            MsgBox(ErrorToString())
            Exit Sub
        End Try
        RiempiLista()
        ' On success Rinuncia returns the form to list mode, scrolled to the saved code.
        Rinuncia()
    End Sub

    Private Sub Cancella()
        Dim drUscita As Integer
        If NuovoRecord = False Then
            ' DefaultButton2 makes No the default answer, so pressing Enter does not delete.
            drUscita = MsgBox("Si é sicuri di voler cancellare il record corrente?", MsgBoxStyle.Critical + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, " A T T E N Z I O N E !!!")
            If drUscita <> vbYes Then
                Exit Sub
            Else
                Dim SQL, Condizione As String
                ' The header row is matched on the code as quoted text, while the detail rows
                ' below are matched on its numeric value.
                Condizione = "CodiceTipoContratto = '" & Replace(TxtCerca.Text, "'", "''") & "'"
                Try
                    Db.BeginTrans()
                    ' Detail lines are deleted before the header, both inside one transaction.
                    SQL = "Delete from SC_TipoContrattoDettagli where CodiceContratto = " & CLng(Val(TxtCerca.Text))

                    Db.Execute(SQL)
                    SQL = "Delete from " & Tabella & " where " & Condizione


                    Db.Execute(SQL)
                    Db.CommitTrans()
                Catch ex As Exception
                    Cursor.Current = Cursors.Default
                    Db.RollbackTrans()
                    MsgBox(ErrorToString())
                    Exit Sub
                End Try
            End If
            ' Reached only after a commit; a failure exits above and keeps the edit panel open.
            Rinuncia()
        Else
            MsgBox("Funzione non disponibile durante l'inserimento di un nuovo record!", MsgBoxStyle.Exclamation, " A T T E N Z I O N E !!!")
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        MsgBox("Password resettata con successo a '1234567890'")
    End Sub

    Private Sub MixedControls_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        GotF(sender, StatusBar1)
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim DefaultDB, SQL As String

        SQL = ""
        Rs.Open(SQL, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly, ADODB.CommandTypeEnum.adCmdText)
        If Not Rs.EOF Then
            DefaultDB = Rs.Fields("DatabaseName").Value
        End If
        Rs.Close()
        If Not VoceElenco(1) = "" Then
        End If

    End Sub

    Private Sub Label9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub TextBoxDescrizione_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxDescrizione.Click
        ' Clicking and focusing both pass the box and status bar to GotF, so either way of
        ' entering the field runs it.
        GotF(sender, StatusBar1)
    End Sub

    Private Sub TextBoxDescrizione_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxDescrizione.GotFocus
        GotF(sender, StatusBar1)
    End Sub

    Private Sub TextBoxDescrizione_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxDescrizione.KeyPress
        KeyP(sender, e)
    End Sub
    Private Sub TextBoxDescrizione_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxDescrizione.KeyUp
        KeyU(sender, e, StatusBar1)
    End Sub

    Private Sub TextBoxTipoContratto_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        CaricaGriglia()
    End Sub

    Private Sub Grd1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Grd1.GotFocus
        ' While the grid has focus the focus rectangle covers the whole row; on leaving it shrinks
        ' back to a single cell.
        Grd1.FocusRect = BaiqiSoft.GridControl.FocusRectMode.Row
    End Sub
    Private Sub Grd1_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Grd1.Leave
        Grd1.FocusRect = BaiqiSoft.GridControl.FocusRectMode.Cell
    End Sub

End Class
