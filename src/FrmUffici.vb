' Maintains the AA_Uffici table of office names and mail addresses through a list view and a
' detail panel that take turns on screen. Load runs Inizializza and RiempiLista, which show
' GroupBox1 with the list and search box. Double-click, Enter or a search runs CercaRecord, which
' loads one office into the text boxes and swaps in GroupBox2. Nuovo opens the same panel empty
' instead. Registra writes the panel inside a transaction and Cancella deletes the row, both keyed
' by Ufficio; Rinuncia goes back to the refreshed list. The shared Rs recordset is opened and
' closed within each operation, and NuovoRecord tells Registra and Cancella whether the panel
' holds a new office.
Imports ADODB

Public Class FrmUffici
    ''' <summary>
    ''' Table name set in Inizializza and joined into the SQL built by Registra and Cancella.
    ''' </summary>
    Dim Tabella As String
    ''' <summary>
    ''' Created once in Load and reused, so every method that opens it must close it before another
    ''' Open, including on error paths.
    ''' </summary>
    Dim Rs As Recordset
    ''' <summary>
    ''' True after Nuovo and false after Riempi_campi. Registra calls AddNew only when it is true,
    ''' and Cancella refuses to run while it is true.
    ''' </summary>
    Dim NuovoRecord As Boolean


    Private Sub CmdFine_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdFine.Click
        Me.Close()
    End Sub

    Private Sub CmdRinuncia_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdRinuncia.Click
        Rinuncia()
    End Sub

    Private Sub CmdNuovo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdNuovo.Click
        Nuovo()
    End Sub

    Private Sub CmdRegistra_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdRegistra.Click
        Registra()
    End Sub

    Private Sub CmdCancella_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdCancella.Click
        Cancella()
    End Sub

    Private Sub ListView1_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView1.ColumnClick
        ' Maps the ADO type of the clicked column to a numeric, text or date comparison. A type
        ' outside these cases leaves the previous sorter in place.
        Select Case tipoColonnaListView(e.Column)
            Case DataTypeEnum.adSmallInt, DataTypeEnum.adInteger, DataTypeEnum.adSingle, DataTypeEnum.adDouble, DataTypeEnum.adCurrency, DataTypeEnum.adUnsignedTinyInt
                Me.ListView1.ListViewItemSorter = New CLvwSorter(e.Column, CLvwSorter.colType.Number, ListView1.Sorting)
            Case DataTypeEnum.adBoolean, DataTypeEnum.adVarChar, DataTypeEnum.adVarWChar, DataTypeEnum.adLongVarWChar
                Me.ListView1.ListViewItemSorter = New CLvwSorter(e.Column, CLvwSorter.colType.Text, ListView1.Sorting)
            Case DataTypeEnum.adDate, DataTypeEnum.adDBDate, DataTypeEnum.adDBTimeStamp
                Me.ListView1.ListViewItemSorter = New CLvwSorter(e.Column, CLvwSorter.colType.Data, ListView1.Sorting)
        End Select
        Colora_ListView(Me.ListView1)
    End Sub

    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        ListViewDblClick()
    End Sub

    Private Sub ListView1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ListView1.KeyPress
        ' Enter opens the selected office like a double click.
        If Asc(e.KeyChar) = Keys.Enter Then ListViewDblClick()
    End Sub

    Private Sub ListViewDblClick()
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        ' The text of sub-item 1 becomes the search key, and CercaRecord matches it exactly
        ' against Ufficio.
        Me.TxtCerca.Text = ListView1.SelectedItems.Item(0).SubItems(1).Text
        CercaRecord()
        TextBox1.Focus()
    End Sub

    Private Sub TxtCerca_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtCerca.TextChanged
        Dim ind As Integer, lun As Integer

        ' Case-insensitive prefix match against sub-item 1: typing "am" stops at the first item
        ' starting with "AM" in the current display order and only scrolls to it, without
        ' selecting it. With empty text, lun is 0, both Mid calls give "", and the first item is
        ' scrolled into view.
        lun = TxtCerca.TextLength
        For ind = 0 To ListView1.Items.Count - 1
            If Mid(UCase(ListView1.Items.Item(ind).SubItems(1).Text), 1, lun) = Mid(UCase(TxtCerca.Text), 1, lun) Then
                ListView1.EnsureVisible(ind)
                Exit For
            End If
        Next ind
    End Sub

    Private Sub TxtCerca_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtCerca.KeyPress
        If Asc(e.KeyChar) = Keys.Enter Then
            ' Marks the key as handled so Enter does not reach the text box as a character.
            e.Handled = True
            CercaRecord()
        End If
    End Sub

    Private Sub FrmUffici_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Each shortcut acts only while its button is visible, so F10/F5/F4 and F3/F7/F9 follow
        ' whichever panel is showing.
        If CmdFine.Visible = True And e.KeyCode = Keys.F10 Then Me.Close()
        If CmdNuovo.Visible = True And e.KeyCode = Keys.F5 Then
            NuovoRecord = True
            Nuovo()
        End If
        If TxtCerca.Visible = True And e.KeyCode = Keys.F4 Then TxtCerca.Focus()

        If CmdCancella.Visible = True And e.KeyCode = Keys.F3 Then Cancella()
        If CmdRinuncia.Visible = True And e.KeyCode = Keys.F7 Then Rinuncia()
        If CmdRegistra.Visible = True And e.KeyCode = Keys.F9 Then Registra()
    End Sub


    Private Sub FrmUffici_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        frm_Users_attivo = False
    End Sub

    Private Sub FrmUffici_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Mono widens the controls to its wider default font (AutoScaleBaseSize): the width
        ' follows the group box as scaled.
        Me.Width = 464 * GroupBox1.Width / 440
        Me.Height = 424


        ' Lets the form's KeyDown see the function keys before the focused control does.
        Me.KeyPreview = True
        GroupBox1.Left = 8
        GroupBox1.Top = 0

        GroupBox2.Left = 8
        GroupBox2.Top = 0


        StatusBar1.Panels.Item(0).Text = "F10 = Uscita     -     F5 = Nuovo     -     F4 = Cerca"
        Rs = New Recordset
        Inizializza()

        RiempiLista()
    End Sub

    Private Sub RiempiLista()
        Dim Sql As String

        Sql = "Select Ufficio,Mail " & _
              " from AA_Uffici order by Ufficio"

        ' Removes any column sorter and sort order before filling, so rows keep the ORDER BY
        ' Ufficio sequence instead of an earlier column sort.
        ListView1.ListViewItemSorter = Nothing
        ListView1.Sorting = Windows.Forms.SortOrder.None
        RSElenco.Open(Sql, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        riempio_elenco(Me, "", ListView1, "", 0L, 0L, False, Nothing, 0, False)
        ' riempio_elenco leaves RSElenco at EOF: the first item is selected when the list has rows,
        ' so that Enter in the list opens it.
        If ListView1.Items.Count > 0 Then ListView1.Items(0).Selected = True
        RSElenco.Close()
    End Sub

    Private Sub CercaRecord()

        Dim Sql As String

        ' Doubling single quotes keeps the name one SQL literal: O'Neill becomes 'O''Neill'.
        Sql = "Select * from AA_Uffici" & _
              " where Ufficio = '" & Replace(TxtCerca.Text, "'", "''") & "'"

        With Rs
            .Open(Sql, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, CommandTypeEnum.adCmdText)
            ' With no match, Rs is closed and the form stays on the list.
            If .EOF = True Then
                .Close()
                MsgBox("Record non trovato!", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, " A T T E N Z I O N E !!!")
                Exit Sub
            End If
            ' The fields are read while Rs is still open and positioned on the found row.
            Riempi_campi()
            .Close()
        End With

        StatusBar1.Panels.Item(0).Text = "F3 = Cancella   -   F7 = Rinuncia   -   F9 = Registra"
        GroupBox2.Visible = True
        GroupBox1.Visible = False

        ' The key stays locked while an existing office is edited, so Registra's WHERE on Ufficio
        ' finds the same row. Focus goes to the mail field.
        TextBox1.Enabled = False
        TextBox2.Focus()
    End Sub

    Sub Inizializza()

        Me.Text = "Gestione uffici"

        Tabella = "AA_Uffici" 'nome della tabella

        ' The shared helpers read these Tag strings. MixedControls_Leave passes Val of the whole
        ' Tag, which stops at the first comma and gives 1, and Val of the third item, which gives
        ' 0.
        TextBox1.Tag = "1,30,0,S,Ufficio,true"
        TextBox2.Tag = "1,100,0,S,Mail,true"

        AllineaCampi(TextBox1)
        AllineaCampi(TextBox2)

    End Sub

    Private Sub Riempi_campi()
        Riempio_Campo(TextBox1, Rs)
        Riempio_Campo(TextBox2, Rs)

        NuovoRecord = False
    End Sub

    Private Function Riempi_Record() As String
        Riempio_Record(TextBox1, Rs)
        Riempio_Record(TextBox2, Rs)
        ' Registra assigns this text to a Boolean, and that value decides between commit and
        ' rollback.
        Return Record_update(Rs)
    End Function
    Private Sub ReimpostaColoreCampiObbligatori()
        TextBox2.BackColor = Color.FromArgb(255, 255, 255)

    End Sub
    Private Sub Vuoto_Campi()
        Vuoto_Campo(TextBox1)
        Vuoto_Campo(TextBox2)
    End Sub
    Private Sub MixedControls_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress, TextBox1.KeyPress
        WindowsApplication1.Text.KeyP(sender, e)
    End Sub

    Private Sub MixedControls_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Leave, TextBox1.Leave
        Dim arr() As String

        ' Splits the Tag so its third item can be passed separately from the leading number.
        arr = Split(sender.Tag, ",")
        WindowsApplication1.Text.LostF(sender, Val(sender.Tag), StatusBar1, Val(arr(2)))
    End Sub

    Private Sub MixedControls_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyUp, TextBox1.KeyUp
        WindowsApplication1.Text.KeyU(sender, e, StatusBar1)
    End Sub

    Private Sub CheckBox1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If Asc(e.KeyChar) = Keys.Enter Then WindowsApplication1.Text.SendTab()
    End Sub

    Private Sub MixedControls_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.GotFocus, TextBox1.GotFocus
        WindowsApplication1.Text.GotF(sender, StatusBar1)
    End Sub

    Private Sub GroupBox2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles GroupBox2.Paint
        Dim B As New Pen(Color.Gray, 1)
        Dim W As New Pen(Color.White, 1)
    End Sub

    Private Sub Nuovo()
        StatusBar1.Panels.Item(0).Text = "F3 = Cancella   -   F7 = Rinuncia   -   F9 = Registra"

        Vuoto_Campi()
        GroupBox2.Visible = True
        GroupBox1.Visible = False
        NuovoRecord = True
        ' CercaRecord locks the key of an office opened from the list; a new one needs it typed.
        TextBox1.Enabled = True

        TextBox1.Focus()
    End Sub

    Private Sub Rinuncia()
        Dim ricerca As String

        TextBox1.BackColor = Color.White

        StatusBar1.Panels.Item(2).Text = ""

        StatusBar1.Panels.Item(0).Text = "F10 = Uscita     -     F5 = Nuovo     -     F4 = Cerca"

        Me.KeyPreview = True
        ReimpostaColoreCampiObbligatori()
        GroupBox2.Visible = False
        GroupBox1.Visible = True
        RiempiLista()
        ' Clearing the text and then restoring it raises TextChanged. After the refill, this
        ' scrolls the list back to the previous search; assigning the same value directly would
        ' raise no event.
        ricerca = TxtCerca.Text
        TxtCerca.Text = ""
        TxtCerca.Text = ricerca
        TxtCerca.Focus()
    End Sub

    Private Sub Registra()
        Dim ret1 As Boolean
        Dim ret2 As Boolean

        ' Both required-field checks run before the mail checks. The messages then come in order:
        ' a missing "@" first, then a missing ".", then empty required fields.
        ret1 = controlloCampiObbligatori(TextBox1)
        ret2 = controlloCampiObbligatori(TextBox2)
        Dim mail As String
        mail = TextBox2.Text
        ' The "@" and "." may appear anywhere in the text: "a@b" fails the dot check, while
        ' "x.y@z" passes both.
        If (mail.IndexOf("@") = -1) Then

            MsgBox("L'indirizzo mail deve contenere la chiocciola", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, " A T T E N Z I O N E !!!")
            Return
        End If

        If (mail.IndexOf(".") = -1) Then

            MsgBox("L'indirizzo mail deve contenere almeno un punto", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, " A T T E N Z I O N E !!!")
            Return
        End If

        If ret1 = False Or ret2 = False Then
            MsgBox("I campi obbligatori devono essere riempiti")
            Exit Sub
        End If

        Dim Condizione As String
        Dim Ret As Boolean

        Condizione = "Ufficio = '" & Replace(TextBox1.Text, "'", "''") & "'"

        Try
            ' The select, the fill and Update all run inside one transaction, so a failure can be
            ' rolled back as a whole.
            Db.BeginTrans()
            Rs.Open("Select * from " & Tabella & " where " & Condizione, Db, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockOptimistic)
            ' For an existing office, the row returned by the key query is the one edited. For a
            ' new office, a row is added whether or not the query found one.
            If NuovoRecord = True Then Rs.AddNew()
            Ret = Riempi_Record()
            If Ret = True Then
                Rs.Close()
                Db.CommitTrans()
                RiempiLista()
                Rinuncia()
            Else
                ' Discards the pending AddNew or edits before closing, then rolls back, reports
                ' the error and clears the mail field's highlight.
                Rs.CancelUpdate()
                Rs.Close()
                Db.RollbackTrans()
                ErrRegistrazione()
                ReimpostaColoreCampiObbligatori()
            End If


        Catch ex As Exception
            Cursor.Current = Cursors.Default
            ' Rs may or may not have opened before the exception, so it is closed only when open.
            ' This keeps the next Open from failing.
            If Rs.State = ObjectStateEnum.adStateOpen Then Rs.Close()
            Db.RollbackTrans()
            MsgBox(ErrorToString())
        End Try
    End Sub

    Private Sub Cancella()
        Dim Condizione As String, Sql As String

        If NuovoRecord = True Then
            MsgBox("Funzione non disponibile durante l'inserimento di un nuovo record!", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, " A T T E N Z I O N E !!!")
            Exit Sub
        End If
        ' DefaultButton2 makes No the default answer, so pressing Enter does not delete.
        If MsgBox("Si é sicuri di voler cancellare il record corrente?", _
                  MsgBoxStyle.Critical + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, " A T T E N Z I O N E !!!") _
            = MsgBoxResult.No Then Exit Sub

        Condizione = "Ufficio = '" & Replace(TextBox1.Text, "'", "''") & "'"
        Sql = "Select * from " & Tabella & " where " & Condizione
        With Rs
            ' Checks that the row exists before deleting it. The DELETE itself runs through
            ' Db.Execute, apart from the read-only Rs.
            .Open(Sql, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            If .EOF = False Then Db.Execute("Delete from " & Tabella & " where " & Condizione)
            .Close()
        End With

        ' Returns to the list, which RiempiLista reloads without the deleted office.
        Rinuncia()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Db.Execute("Update AA_Utenti set password = '" & (GetMd5Hash("1234567890")) & "' where Codice = '" & Replace(TextBox1.Text, "'", "''") & "'")
        MsgBox("Password resettata con successo a '1234567890'")
    End Sub

    ''' <summary>
    ''' A click on a text box runs the same helper as gaining focus.
    ''' </summary>
    Private Sub MixedControls_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Click, TextBox2.Click
        WindowsApplication1.Text.GotF(sender, StatusBar1)
    End Sub

End Class
