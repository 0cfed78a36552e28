Imports ADODB
Imports BaiqiSoft.GridControl
Imports System.IO

Partial Public Class Frm_Scadenze
    Inherits System.Windows.Forms.Form


    ' *********************************************************************************************************
    '
    '                                    O P E R A Z I O N I    G L O B A L I
    '
    ' *********************************************************************************************************
    Private Function Riempi_Record() As String
        ' Record_update gets the shared recordset Rs, and its result is what this function
        ' returns. The three fields below are written to Rs afterwards, so Rs must already be on
        ' the row being filled.
        Dim Esito As Boolean
        Esito = Record_update(Rs)

        ' RadioButton1 maps to "C" and any other state maps to "F". These are the same letters
        ' that Registra writes into TipoCliFor.
        If RadioButton1.Checked = True Then
            Rs.Fields("TipoCliFor").Value = "C"
        Else
            Rs.Fields("TipoCliFor").Value = "F"
        End If
        Rs.Fields("RagSocSoggetto").Value = Label7.Text
        Rs.Fields("UfficioCompetente").Value = ComboBoxUffici.Text

        Return Esito
    End Function

    ''' <summary>
    ''' Turns an amount typed in Italian notation into a SQL numeric literal. "1.234,56" loses its
    ''' dots to become "1234,56", the comma becomes a point, and "1234.56" is parsed with the
    ''' invariant culture and written back as 1234.56. Parse throws on text that is not a number,
    ''' and because this runs inside Registra's Try, the transaction is rolled back.
    ''' </summary>
    Private Function ImportoSql() As String
        Dim Valore As Decimal = Decimal.Parse(Replace(Replace(TextBoxImporto.Text, ".", ""), ",", "."), System.Globalization.NumberStyles.Number, System.Globalization.CultureInfo.InvariantCulture)
        Return Valore.ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Sub ReimpostaColoreCampiObbligatori()

    End Sub

    ''' <summary>
    ''' Puts every input back to its empty state, including the three treasury-note values that
    ''' Registra writes to the NoteTesoreria columns, so a new record does not inherit them.
    ''' TextBoxImporto starts at "0,00", which ImportoSql turns into 0.
    ''' </summary>
    Private Sub Vuoto_Campi()
        Scadenza.Value = Date.Today
        GG_Preavviso.Text = ""
        TextBoxFornitore.Text = ""
        TextBoxNote.Text = ""
        Rinnovato.Checked = False
        ContrattoChiuso.Checked = False
        TextBoxTipoContratto.Text = ""
        ComboBoxUffici.Text = "AMMINISTRAZIONE"

        SvuotaGriglia()

        TextBoxDataContratto.Text = ""
        TextBoxOggetto.Text = ""
        TextBoxImporto.Text = "0,00"
        CheckBox1.Checked = False

        Label11.Text = ""
        Label12.Text = ""
        Label13.Text = ""

        ListBox1.Items.Clear()

        NoteTesoreriaTesto = ""
        NoteTesoreriaTipologia = ""
        NoteTesoreriaRamo = ""
    End Sub

    ''' <summary>
    ''' Draws a two-pixel etched rule across GroupBox2 at y 445 and 446, dark gray above white. Each
    ''' line is drawn through a fresh Graphics obtained from CreateGraphics.
    ''' </summary>
    Private Sub GroupBox2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim Pe As New Pen(System.Drawing.Color.DarkGray, 1)
        Dim Pe2 As New Pen(System.Drawing.Color.White, 1)
        Me.GroupBox2.CreateGraphics().DrawLine(Pe, 5, 445, 390, 445)
        Me.GroupBox2.CreateGraphics().DrawLine(Pe2, 5, 446, 390, 446)
    End Sub

    ''' <summary>
    ''' Switches the form into entry mode: it shows the edit panel GroupBox4, hides the search panel
    ''' GroupBox1 and marks the record as new. Setting TxtCerca and codice to -1 means no stored
    ''' record is loaded, and Registra reads NuovoRecord to choose insert over update.
    ''' </summary>
    Private Sub Nuovo()
        StatusBar1.Panels(0).Text = "F3 = Cancella   -   F7 = Rinuncia   -   F9 = Registra"
        Vuoto_Campi()

        GG_Preavviso.Text = 0
        GroupBox4.Visible = True
        GroupBox1.Visible = False

        Me.Width = 995
        Me.Height = 627
        Me.KeyPreview = True
        NuovoRecord = True
        TextBoxTipoContratto.Enabled = True
        ComboBoxAziende.Enabled = True
        Label7.Text = ""
        Button1.Enabled = True
        TxtCerca.Text = -1
        codice = -1
    End Sub


    ''' <summary>
    ''' Returns to search mode, reversing Nuovo's panel switch. When ScadenzeDaCalendario is set,
    ''' the form closes instead.
    ''' </summary>
    Private Sub Rinuncia()
        If ScadenzeDaCalendario = True Then Me.Close()
        StatusBar1.Panels(2).Text = ""
        StatusBar1.Panels(0).Text = "F10 = Uscita     -     F5 = Nuovo     -     F4 = Cerca"
        Me.KeyPreview = True

        ReimpostaColoreCampiObbligatori()
        GroupBox4.Visible = False
        GroupBox1.Visible = True
        CmdStampa.Visible = False

        Button2.Enabled = False

        SvuotaGrigliaInNuovo()

        Dim NomeCAmpoRicerca As String
        ' Clearing TxtCerca and then restoring its text changes Text twice, so anything reacting
        ' to a change of TxtCerca runs again with the same search value.
        NomeCAmpoRicerca = TxtCerca.Text
        TxtCerca.Text = ""
        TxtCerca.Text = NomeCAmpoRicerca
        TxtCerca.Focus()

        Grd1.Cell(1, 1).SetFocus()
        ' Duplica is reset so that the next save clears the grid and returns to search mode as
        ' usual.
        Duplica = False
    End Sub

    ''' <summary>
    ''' Saves the current scadenza. It first checks the company, the contract date, the client or
    ''' supplier and the office against the database. Then, inside one transaction, it inserts or
    ''' updates the SC_Scadenze row and rewrites its detail rows from the grid. Every check reuses
    ''' the shared recordset Rs, so each Open is matched by a Close before the next query.
    ''' </summary>
    Private Sub Registra()
        Dim Azienda As String

        Azienda = ComboBoxAziende.SelectedItem

        If Azienda = "" Then
            MsgBox("Selezionare un'azienda su cui operare!", vbExclamation, "Inserimento nuova scadenza")
            ComboBoxAziende.Focus()
            Exit Sub
        End If

        If Not IsDate(TextBoxDataContratto.Text) Then
            MsgBox("Inserire una data valida!!", vbExclamation, "Inserimento nuova scadenza")
            TextBoxDataContratto.Focus()
            Exit Sub
        End If


        ' The company code is the first two characters of the selected combo item. It picks the
        ' AA_Aziende row whose DatabaseName names the company's own database.
        Azienda = Azienda.Substring(0, 2)

        ' *******************************************************************************
        '             C O N T R O L L O   A Z I E N D A
        ' *******************************************************************************

        Dim AziendaDbName As String = ""

        Dim xSQL As String = "Select DatabaseName from AA_Aziende where Codice = '" & Azienda & "'"
        Rs.Open(xSQL, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, CommandTypeEnum.adCmdText)

        ' When no company matches, AziendaDbName stays empty and the next query is built with no
        ' database prefix.
        If Not Rs.EOF Then
            AziendaDbName = Rs.Fields("DatabaseName").Value
        End If
        Rs.Close()

        ' *******************************************************************************
        '             C O N T R O L L O   C L I E N T E / F O R N I T O R E 
        ' *******************************************************************************
        Dim MiaAzienda As Integer
        If CheckBox1.Checked = True Then
            MiaAzienda = 1
        Else
            MiaAzienda = 0
        End If


        Dim TipoClifor As Integer
        ' The client or supplier must exist in the company's MA_CustSupp with the type chosen by
        ' the radio buttons. RadioButton2 selects 3211265, the value that Button3's search reports
        ' as 'F'; otherwise the type is 3211264.
        TipoClifor = 3211264
        If RadioButton2.Checked = True Then TipoClifor = 3211265
        xSQL = "select CustSupp from " & AziendaDbName & ".dbo.MA_CustSupp where CustSupp = '" & CtrlSQL(TextBoxFornitore.Text) & "' and CustSuppType = " & TipoClifor

        Rs.Open(xSQL, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, CommandTypeEnum.adCmdText)
        If Not Rs.EOF Then
            Rs.Close()

            ' Controllo Ufficio
            xSQL = "select Ufficio from AA_Uffici where Ufficio = '" & CtrlSQL(ComboBoxUffici.Text) & "'"

            Rs.Open(xSQL, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, CommandTypeEnum.adCmdText)
            If Not Rs.EOF Then
                Rs.Close()

                ' ******************************************************************************************************************

                Try

                    ' From here until CommitTrans, all writes share one transaction. Any exception
                    ' rolls back everything, including the master row, so the header and its
                    ' details are saved together or not at all.
                    Db.BeginTrans()

                    Dim CampiRiempiti As Boolean
                    CampiRiempiti = (GG_Preavviso.Text <> Nothing) Or (GG_Preavviso.Text <> "")
                    If Not CampiRiempiti Then
                        Db.RollbackTrans()
                        MsgBox("I campi obbligatori devono essere riempiti", MsgBoxStyle.Exclamation)
                        Exit Sub
                    End If

                    Dim myWhere As String = "Codice = " & CInt(TxtCerca.Text) & ""
                    Dim CodTipoContratto As Integer = TextBoxTipoContratto.Text
                    Dim SiglaAzienda As String

                    SiglaAzienda = TextBoxTipoContratto.Text

                    SiglaAzienda = ComboBoxAziende.SelectedItem
                    SiglaAzienda = SiglaAzienda.Substring(0, 2)

                    Dim CliFor As String = "C"
                    If RadioButton2.Checked = True Then CliFor = "F"

                    Dim CodiceScadenza As Integer = 1


                    ' A new code is the table's maximum plus one. An empty table gives NULL and so
                    ' code 1, while a maximum of 41 gives 42.
                    If NuovoRecord = True Then
                        Rs.Open("Select Max(Codice) as N From SC_Scadenze", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, CommandTypeEnum.adCmdUnspecified)
                        If Not IsDBNull(Rs.Fields(0).Value) Then
                            CodiceScadenza = Rs.Fields(0).Value + 1
                        Else
                            CodiceScadenza = 1
                        End If

                        Rs.Close()

                        Dim Sc As Date
                        Sc = TextBoxDataContratto.Text
                        ' Dates are sent as "yyyy-MM-dd HH:mm" text and converted by the server's
                        ' CONVERT, so the text does not depend on the client's date settings.
                        ' CheckState becomes 0 when unchecked and 1 when checked.
                        Db.Execute("insert into SC_Scadenze(Codice, Azienda, TipoContratto, Scadenza, GG_Preavviso, CliFor, Note, rinnovato, contrattoChiuso, TipoCliFor, RagSocSoggetto, UfficioCompetente, DataContratto, Oggetto, NoScadenza, Importo, NoteTesoreria, NoteTesoreriaTipologia, NoteTesoreriaRamo) " _
                                   & "values (" & CodiceScadenza & ", '" & SiglaAzienda & "'," & CodTipoContratto & " , CONVERT(DATETIME, '" & Format(Scadenza.Value, "yyyy-MM-dd HH:mm") & "', 102), '" & CtrlSQL(GG_Preavviso.Text) & "' , '" & CtrlSQL(TextBoxFornitore.Text) & "' , '" & CtrlSQL(TextBoxNote.Text) & "' , " & CInt(Rinnovato.CheckState) & "," & CInt(ContrattoChiuso.CheckState) & ", '" & CliFor & "', '" & CtrlSQL(Label7.Text) & "', '" & CtrlSQL(ComboBoxUffici.Text) & "', CONVERT(DATETIME, '" & Format(Sc, "yyyy-MM-dd HH:mm") & "', 102), '" & CtrlSQL(TextBoxOggetto.Text) & "', " & MiaAzienda & ", " & ImportoSql() & ", '" & CtrlSQL(NoteTesoreriaTesto) & "', '" & CtrlSQL(NoteTesoreriaTipologia) & "', '" & CtrlSQL(NoteTesoreriaRamo) & "')")


                    Else
                        ' *********  IN MODIFICA I VALORI INSERITI    **********************

                        CodiceScadenza = TxtCerca.Text

                        ' In edit mode the code comes from TxtCerca, the same value used in
                        ' myWhere. Here GG_Preavviso goes through CInt, so non-numeric days throw
                        ' and roll back the save.
                        Dim Sc As Date
                        Sc = TextBoxDataContratto.Text
                        Db.Execute("update SC_Scadenze set Azienda = '" & SiglaAzienda & "', TipoContratto = " & CodTipoContratto & ",Scadenza = CONVERT(DATETIME, '" & Format(Scadenza.Value, "yyyy-MM-dd HH:mm") & "', 102), GG_Preavviso = " & CInt(GG_Preavviso.Text) & ",CliFor = '" & CtrlSQL(TextBoxFornitore.Text) & "',Note = '" & CtrlSQL(TextBoxNote.Text) & "',rinnovato = " & CInt(Rinnovato.CheckState) & ",contrattoChiuso = " & CInt(ContrattoChiuso.CheckState) & ", TipoCliFor = '" & CliFor & "', RagSocSoggetto = '" & CtrlSQL(Label7.Text) & "', UfficioCompetente = '" & CtrlSQL(ComboBoxUffici.Text) & "', DataContratto = CONVERT(DATETIME, '" & Format(Sc, "yyyy-MM-dd HH:mm") & "', 102), Oggetto = '" & CtrlSQL(TextBoxOggetto.Text) & "', NoScadenza = " & MiaAzienda & ", Importo = " & ImportoSql() & ", NoteTesoreria = '" & CtrlSQL(NoteTesoreriaTesto) & "', NoteTesoreriaTipologia = '" & CtrlSQL(NoteTesoreriaTipologia) & "', NoteTesoreriaRamo = '" & CtrlSQL(NoteTesoreriaRamo) & "'  WHERE " & myWhere)

                    End If

                    ' -----------------------------------------------------------------------------------------------------------
                    ' --- Svuota la tabella con quel Codice Conto per poi reinserirlo
                    Db.Execute("delete from SC_ScadenzeDettagli where codiceScadenze = " & codice)


                    ' Row 0 of Grd1 is skipped, and rows 1 to RowCount-1 are scanned. A row is
                    ' saved when either cell has text, and Riga keeps the grid row number, so an
                    ' empty row in the middle leaves a gap (rows 1 and 3 saved as Riga 1 and 3).
                    Dim NumeroRigheGrid As Integer = Grd1.RowCount - 1
                    For i As Integer = 1 To NumeroRigheGrid  'cycle in every items or rows
                        If (Grd1.Cell(i, 0).Text <> "" Or Grd1.Cell(i, 1).Text <> "") Then
                            xSQL = "insert into SC_ScadenzeDettagli(codiceScadenze, Riga, descrizione, valore) values (" & CodiceScadenza & ", " & i & ", '" & CtrlSQL(Grd1.Cell(i, 0).Text) & "', '" & CtrlSQL(Grd1.Cell(i, 1).Text) & "')"
                            Db.Execute(xSQL)

                            ' Unless the record is being duplicated, saved cells are cleared. With
                            ' Duplica set they stay, so the same details remain on screen.
                            If Duplica = False Then
                                Grd1.Cell(i, 0).Text = ""
                                Grd1.Cell(i, 1).Text = ""
                            End If
                        End If
                    Next i

                    Db.CommitTrans()

                Catch ex As Exception
                    ' On failure the cursor is reset, the transaction is undone and the error text
                    ' is shown. The form stays in edit mode with the user's values.
                    Cursor.Current = Cursors.Default
                    Db.RollbackTrans()
                    MsgBox(ErrorToString())
                    Exit Sub
                End Try

                ' After a normal save, the list is reloaded through RiempiLista(1) and the form
                ' goes back to search mode. With Duplica set, the form keeps its contents.
                If Not Duplica Then
                    RiempiLista(1)
                    Rinuncia()
                End If
            Else
                ' Each failure branch closes Rs, which the failed check left open, before showing
                ' its message, so the shared recordset can be opened again.
                Rs.Close()
                MsgBox("Valore 'Ufficio competente' errato", vbExclamation, "Gestione scadenze")
                TextBoxFornitore.Focus()
            End If
        Else
            Rs.Close()
            MsgBox("Valore cliente/fornitore errato", vbExclamation, "Gestione scadenze")
            TextBoxFornitore.Focus()

        End If

    End Sub


    ''' <summary>
    ''' Deletes the loaded scadenza together with its detail rows and PDF attachments in one
    ''' transaction. It is refused while a new record is being entered.
    ''' </summary>
    Private Sub Cancella()
        If NuovoRecord = False Then
            Dim risposta As Integer
            ' vbDefaultButton2 makes No the default answer, so pressing Enter does not delete.
            risposta = MsgBox("Si é sicuri di voler cancellare il record corrente?", vbCritical + vbYesNo + vbDefaultButton2, " A T T E N Z I O N E !!!")
            If risposta = vbYes Then
                Try

                    Db.BeginTrans()

                    ' Delete command
                    Dim CodiceRecord As Integer = CInt(TxtCerca.Text)
                    ' The three deletes commit together or are rolled back together on error, so
                    ' no detail or PDF row is left without its header.
                    Db.Execute("Delete from SC_Scadenze where Codice = " & CodiceRecord)
                    Db.Execute("Delete from SC_ScadenzeDettagli where CodiceScadenze = " & CodiceRecord)
                    Db.Execute("Delete from SC_ScadenzePDF where CodiceScadenze = " & CodiceRecord)

                    Db.CommitTrans()

                Catch ex As Exception
                    Cursor.Current = Cursors.Default
                    Db.RollbackTrans()
                    MsgBox(ErrorToString())
                    Exit Sub
                End Try

                ' After the delete, the grid is emptied and Rinuncia brings back the search view.
                ' Answering No leaves the form untouched.
                SvuotaGriglia()

            Else
                Exit Sub
            End If

            Rinuncia()

        Else
            MsgBox("Funzione non disponibile durante l'inserimento di un nuovo record!", vbExclamation + vbOKOnly, " A T T E N Z I O N E !!!")
        End If
    End Sub
    ' *********************************************************************************************************
    '
    '                       F I N E    O P E R A Z I O N I    G L O B A L I
    '
    ' *********************************************************************************************************

    Private Sub Button3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button3.Click
        ' Looks up clients and suppliers of the selected company whose name contains the typed
        ' text or whose code equals it. Through RicercaVeloce it keeps only numeric codes, at most
        ' 100 rows, sorted by name.
        Dim AziendaDbName As String = ""
        Dim xSQL As String
        Dim myAzienda As String

        Dim Azienda As String

        Azienda = ComboBoxAziende.SelectedItem

        If Azienda = "" Then
            MsgBox("Scegliere l'Azienda a cui si intende far riferimento!", vbInformation, "A T T E N Z I O N E !!!")
            Exit Sub
        End If

        myAzienda = Azienda.Substring(0, 2)

        ' *******************************************************************************
        '             C O N T R O L L O   A Z I E N D A
        ' *******************************************************************************

        Rs.Open("Select DatabaseName from AA_Aziende where Codice = '" & myAzienda & "'", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, CommandTypeEnum.adCmdText)

        If Not Rs.EOF Then
            AziendaDbName = Rs.Fields("DatabaseName").Value
        End If

        Rs.Close()

        ' The CASE maps CustSuppType 3211265 to 'F' and any other type to 'C', and that letter
        ' decides the radio button below.
        xSQL = "Select Top 100 CustSupp, CompanyName, Case CustSuppType WHEN '3211265' THEN 'F' ELSE 'C' END AS CliFor, Address, City, TaxIdNumber, FiscalCode from " & AziendaDbName & ".dbo.MA_CustSupp where (CompanyName LIKE '%" & CtrlSQL(TextBoxFornitore.Text) & "%' or CustSupp = '" & CtrlSQL(TextBoxFornitore.Text) & "')and isNumeric(CustSupp) = 1 order by CompanyName"
        RicercaVeloce(TextBoxFornitore, xSQL, 0)

        ' VoceElenco is read by position after RicercaVeloce, matching the query's column order.
        ' An empty item 1 counts as no choice and leaves the labels unchanged; items 3 and 4 fill
        ' the address labels, and items 6 and 5 give the fiscal code and VAT text.
        If VoceElenco(1) <> "" Then
            Label7.Text = VoceElenco(1)

            If VoceElenco(2) = "C" Then
                RadioButton1.Checked = True
            Else
                RadioButton2.Checked = True
            End If

            Label11.Text = VoceElenco(3)
            Label12.Text = VoceElenco(4)
            Label13.Text = "Cod.Fisc." & VoceElenco(6) & " - P.IVA " & VoceElenco(5)
        End If
    End Sub

    Private Sub Label9_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Label9.Click
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        ' After a contract type is chosen, its description goes to Label1 and the grid is reloaded
        ' for that type. TextBoxTipoContratto_Leave does the same reload when the box is left.
        RicercaVeloce(TextBoxTipoContratto, "Select codiceTipoContratto,descrizione from SC_TipoContratto", 0)

        If VoceElenco(1) <> "" Then Label1.Text = VoceElenco(1)
        CaricaGriglia()
    End Sub

    ''' <summary>
    ''' One set of handlers serves all five text boxes. GotF, KeyP and KeyU are shared helpers that
    ''' take the sender and, for GotF and KeyU, the status bar.
    ''' </summary>
    Private Sub GG_Preavviso_Click(ByVal sender As Object, ByVal e As EventArgs) Handles GG_Preavviso.Click, TextBoxTipoContratto.Click, TextBoxOggetto.Click, TextBoxDataContratto.Click, TextBoxImporto.Click
        GotF(sender, StatusBar1)
    End Sub


    Private Sub GG_Preavviso_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles GG_Preavviso.GotFocus, TextBoxTipoContratto.GotFocus, TextBoxOggetto.GotFocus, TextBoxDataContratto.GotFocus, TextBoxImporto.GotFocus
        ' Entering the amount box removes the thousand separators, so "1.234,56" becomes "1234,56"
        ' and editing starts from digits and a comma. ImportoSql accepts both forms.
        If sender.Name = "TextBoxImporto" Then TextBoxImporto.Text = Replace(TextBoxImporto.Text, ".", "")
        GotF(sender, StatusBar1)
    End Sub

    Private Sub GG_Preavviso_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles GG_Preavviso.KeyPress, TextBoxTipoContratto.KeyPress, TextBoxOggetto.KeyPress, TextBoxDataContratto.KeyPress, TextBoxImporto.KeyPress
        KeyP(sender, e)
    End Sub

    Private Sub GG_Preavviso_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles GG_Preavviso.KeyUp, TextBoxTipoContratto.KeyUp, TextBoxOggetto.KeyUp, TextBoxDataContratto.KeyUp, TextBoxImporto.KeyUp
        KeyU(sender, e, StatusBar1)
    End Sub

    Private Sub TextBoxTipoContratto_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles TextBoxTipoContratto.Leave
        CaricaGriglia()
    End Sub

    ''' <summary>
    ''' Attaches a PDF to the loaded scadenza. The file is read into a binary ADODB stream and
    ''' stored as a new SC_ScadenzePDF row, and then the attachment list is reloaded.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button2.Click
        Dim Find As New OpenFileDialog()

        Find.Title = "Scegliere il file PDF da importare"
        Find.Filter = "All files (*.pdf)|*.pdf|All files (*.*)|*.*"
        Find.FilterIndex = 1

        Dim title As String, file As String
        ' Display the OpenFile dialog.

        If Find.ShowDialog() = DialogResult.OK Then
            ' The description defaults to the full file path. If the box is cancelled, InputBox
            ' returns an empty string, which is stored as it is.
            title = InputBox("Descrizione dell'allegato", "Caricamento PDF", Find.FileName)
            file = Find.FileName

            Dim Stream1 As New ADODB.Stream()
            Stream1.Type = ADODB.StreamTypeEnum.adTypeBinary
            Stream1.Open()
            Stream1.LoadFromFile(file)
            Dim Contatore As Integer = 0

            ' Attachment numbers run separately for each scadenza: with no attachments the first
            ' is 1, and a highest NFile of 3 gives 4.
            Rxx.Open("Select Max(NFile) as N from SC_ScadenzePDF where CodiceScadenze = " & CInt(TxtCerca.Text), Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, CommandTypeEnum.adCmdUnspecified)
            If Not IsDBNull(Rxx.Fields(0).Value) Then
                Contatore = Rxx.Fields(0).Value + 1
            Else
                Contatore = 1
            End If
            Rxx.Close()

            ' This recordset is opened only to append a row with AddNew, and optimistic locking
            ' makes it updatable.
            Rxx.Open("Select * from SC_ScadenzePDF where CodiceScadenze = 0", Db, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockOptimistic)

            Rxx.AddNew()
            Rxx.Fields("CodiceScadenze").Value = TxtCerca.Text
            Rxx.Fields("NFile").Value = Contatore
            Rxx.Fields("PDF").Value = Stream1.Read()
            Rxx.Fields("Descrizione").Value = title

            Rxx.Update()
            Rxx.Close()

            Stream1.Close()
            Stream1 = Nothing

            ' Carica il ListBox 
            ListBox1.Items.Clear()

            Rs.Open("Select NFile, Descrizione FROM SC_ScadenzePDF where CodiceScadenze = " & CInt(TxtCerca.Text), Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, CommandTypeEnum.adCmdUnspecified)

            Do Until Rs.EOF
                ' Entries read "007 - description". The three-digit prefix is what
                ' ListBox1_DoubleClick reads back with Val to find the attachment.
                ListBox1.Items.Add(Format(Rs.Fields("NFile").Value, "000") & " - " & Rs.Fields("Descrizione").Value)
                Rs.MoveNext()
            Loop
            Rs.Close()
        End If
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    Private Sub ListBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox1.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Opens the selected attachment: its bytes are written to a temporary Tmp_NNN.pdf file and
    ''' handed to the system viewer.
    ''' </summary>
    Private Sub ListBox1_DoubleClick(sender As Object, e As EventArgs) Handles ListBox1.DoubleClick
        Dim myTimeStamp As Integer


        Dim Stream1 As New ADODB.Stream()
        Stream1.Type = ADODB.StreamTypeEnum.adTypeBinary
        Stream1.Open()

        ' Val reads the leading number of the entry, so "007 - Contratto" gives NFile 7. With
        ' nothing selected, Val gives 0.
        Rxx.Open("Select * from SC_ScadenzePDF where CodiceScadenze = " & CInt(TxtCerca.Text) & " and NFile = " & Val(ListBox1.Text), Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, CommandTypeEnum.adCmdUnspecified)
        ' No attachment picked, or it is stored no more: there is nothing to open.
        If Rxx.EOF Then Rxx.Close() : Exit Sub

        Stream1.Write(Rxx.Fields("PDF").Value)

        Try
            ' Old temporary copies are removed first. Errors raised because files are still locked
            ' or none exist are ignored here.
            Kill(Path.GetTempPath() & "Tmp*.pdf")
        Catch ex As Exception

        End Try


        ' A file left from an earlier open (still open in a viewer) takes the next number; any
        ' other failure, such as a temp folder missing or not writable, is shown.
        Do
            Try
                ' myTimeStamp starts at 0, so the first attempt writes Tmp_000.pdf. It then tries
                ' Tmp_001.pdf and so on, for as long as each name is held by a file that cannot be
                ' overwritten.
                Stream1.SaveToFile(Path.GetTempPath() & "Tmp_" & Format(myTimeStamp, "000") & ".pdf", SaveOptionsEnum.adSaveCreateOverWrite)
            Catch ex As Exception When File.Exists(Path.GetTempPath() & "Tmp_" & Format(myTimeStamp, "000") & ".pdf")
                myTimeStamp = myTimeStamp + 1
                Continue Do
            Catch ex As Exception
                Rxx.Close()
                MsgBox(ErrorToString())
                Exit Sub
            End Try
            Exit Do
        Loop

        Rxx.Close()
        Stream1 = Nothing

        ' The path is rebuilt with the final myTimeStamp, so it names the file that was just
        ' written.
        Dim Allegato As String = Path.GetTempPath() & "Tmp_" & Format(myTimeStamp, "000") & ".pdf"
        ' Mono cannot shell-open a document (its ShellExecute fails with "Access denied"): on Unix
        ' the file goes to xdg-open, which starts the desktop's viewer.
        If Environment.OSVersion.Platform = PlatformID.Unix Then Process.Start("xdg-open", """" & Allegato & """") Else Process.Start(Allegato)
    End Sub

    Private Sub Grd1_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles Grd1.GotFocus
        ' The cell focus rectangle is shown only while the grid has focus; Grd1_Leave hides it
        ' again.
        Grd1.FocusRect = FocusRectMode.Cell
    End Sub

    Private Sub Grd1_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles Grd1.Leave
        Grd1.FocusRect = FocusRectMode.None
    End Sub

    Private Sub Button4_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button4.Click
        ' Reloads the scadenze list with the same call Registra makes after a save.
        RiempiLista(1)
    End Sub
End Class
