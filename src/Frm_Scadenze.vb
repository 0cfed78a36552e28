Imports ADODB

Partial Public Class Frm_Scadenze
    Inherits System.Windows.Forms.Form

    Private Sub CmdFine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdFine.Click
        Close()
    End Sub

    Private Sub CmdRinuncia_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRinuncia.Click
        Rinuncia()
    End Sub

    Private Sub CmdRegistra_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRegistra.Click
        Registra()
    End Sub

    Private Sub CmdCancella_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancella.Click
        ' Deleting changes the data behind the list, so RiempiLista(1) rebuilds it right away. It
        ' uses the general view, which filters the contract type with ComboBox2.
        Cancella()
        RiempiLista(1)
    End Sub

    ''' <summary>
    ''' tipoColonnaListView gives the ADO data type of the clicked column, and that type picks a
    ''' number, text or date comparer. A type not listed in any Case leaves the current sorter in
    ''' place. Assigning ListViewItemSorter makes the ListView re-sort, using the current
    ''' ListView1.Sorting order.
    ''' </summary>
    Private Sub ListView1_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView1.ColumnClick
        ' Set the sort order and column number, and 
        ' sort with custom comparer.
        Select Case tipoColonnaListView(e.Column)
            Case DataTypeEnum.adSmallInt, DataTypeEnum.adInteger, DataTypeEnum.adSingle, DataTypeEnum.adDouble, DataTypeEnum.adCurrency, DataTypeEnum.adUnsignedTinyInt
                ListView1.ListViewItemSorter = New CLvwSorter(e.Column, CLvwSorter.colType.Number, ListView1.Sorting)
            Case DataTypeEnum.adBoolean, DataTypeEnum.adVarChar, DataTypeEnum.adVarWChar, DataTypeEnum.adLongVarWChar
                ListView1.ListViewItemSorter = New CLvwSorter(e.Column, CLvwSorter.colType.Text, ListView1.Sorting)
            Case DataTypeEnum.adDate, DataTypeEnum.adDBDate, DataTypeEnum.adDBTimeStamp
                ListView1.ListViewItemSorter = New CLvwSorter(e.Column, CLvwSorter.colType.Data, ListView1.Sorting)
        End Select

        ' Colora_ListView runs after the sorter is set, so it works on the items in their new
        ' order.
        Colora_ListView(ListView1)
    End Sub
    Private Sub ListView1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        ListViewDblClick()
    End Sub

    Private Sub ListView1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ListView1.KeyPress
        ' Enter on the list opens the selected row, as a double-click does. Asc gives 13 for
        ' Enter, which equals Keys.Enter.
        If Asc(e.KeyChar) = Keys.Enter Then ListViewDblClick()
    End Sub

    Private Sub ListViewDblClick()
        ' From the list a row must be picked (Enter may come with none); from the calendar the
        ' code is already in TxtCerca.
        If ListView1.Items.Count = 0 Or (ListView1.SelectedItems.Count = 0 And Not ScadenzeDaCalendario) Then Exit Sub
        ' The four filter texts are copied into the shared Filtri array so they can be written
        ' back into the filter boxes later.
        Filtri(0) = ComboBox1.Text
        Filtri(1) = ComboBox2.Text
        Filtri(2) = ComboBox3.Text
        Filtri(3) = TextBox1.Text

        ' Setting TxtCerca.Text also fires TxtCerca_TextChanged, which scrolls the list to the
        ' matching code. CercaRecord then uses the same text as its lookup key.
        If Not ScadenzeDaCalendario Then TxtCerca.Text = ListView1.SelectedItems(0).SubItems(1).Text  'prima colonna (codice)

        ' NuovoRecord must be False before CercaRecord. Then Riempi_campi locks the key fields,
        ' and CaricaGriglia loads the saved detail rows instead of the empty template for the
        ' contract type.
        NuovoRecord = False
        CercaRecord()
        CmdStampa.Visible = True
        ' Button2 stays disabled in read-only mode, matching what Frm_Scadenze_Load does.
        If Not ScadenzeReadOnly Then
            Button2.Enabled = True
        End If


    End Sub

    ''' <summary>
    ''' Incremental search compares the first NumCar characters of each code (subitem 1) with the
    ''' typed text, ignoring case. The first match is scrolled into view but not selected. Example:
    ''' typing "ab" with codes AA1 and AB2 scrolls to AB2. With empty text, NumCar is 0, both sides
    ''' are "", and the first item matches.
    ''' </summary>
    Private Sub TxtCerca_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtCerca.TextChanged
        Dim I As Integer, NumCar As Integer
        NumCar = TxtCerca.TextLength
        For I = 0 To ListView1.Items.Count - 1
            If Mid$(UCase(ListView1.Items(I).SubItems(1).Text), 1, NumCar) = Mid$(UCase(TxtCerca.Text), 1, NumCar) Then
                ListView1.EnsureVisible(I)
                Exit For
            End If
        Next
    End Sub

    Private Sub TxtCerca_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtCerca.KeyPress
        If Asc(e.KeyChar) = Keys.Enter Then
            ' Marking the key handled stops the Enter key from going on to the TextBox. The typed
            ' code then opens the record as an existing one.
            e.Handled = True
            NuovoRecord = False
            CercaRecord()
        End If
    End Sub
    ''' <summary>
    ''' Load sets KeyPreview to True, so these shortcuts reach the form first. Each shortcut checks
    ''' that its button is visible, so only the keys of the panel on screen act. F3 also needs
    ''' CmdCancella enabled, which keeps deletion blocked in read-only mode. F7 and Escape both
    ''' cancel.
    ''' </summary>
    Private Sub Frm_Scadenze_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If CmdFine.Visible = True And e.KeyCode = Keys.F10 Then Close()
        If CmdNuovo.Visible = True And e.KeyCode = Keys.F5 Then
            NuovoRecord = True
            Nuovo()
        End If
        If TxtCerca.Visible = True And e.KeyCode = Keys.F4 Then TxtCerca.Focus()
        If CmdCancella.Visible = True And CmdCancella.Enabled And e.KeyCode = Keys.F3 Then Cancella() : RiempiLista(1)
        If CmdRinuncia.Visible = True And e.KeyCode = Keys.F7 Then Rinuncia()
        If CmdRinuncia.Visible = True And e.KeyCode = Keys.Escape Then Rinuncia()
        If CmdRegistra.Visible = True And e.KeyCode = Keys.F9 Then Registra()
    End Sub
    Private Sub Frm_Scadenze_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        ComboBoxAziende.Text = ""
        ' frm_Users_attivo is shared state; it is reset here when the form closes.
        frm_Users_attivo = False
    End Sub
    Private Sub Frm_Scadenze_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim Sql As String
        Me.Width = 995
        Me.Height = 660
        KeyPreview = True
        ' GroupBox1 and GroupBox4 take the same top-left position. CercaRecord shows GroupBox4 and
        ' hides GroupBox1, so only one panel is visible at a time.
        With GroupBox1
            .Left = 8
            .Top = 8
        End With
        With GroupBox4
            .Left = 8
            .Top = 8
        End With
        StatusBar1.Panels(0).Text = "F10 = Uscita     -     F5 = Nuovo     -     F4 = Cerca"

        ' Rs, Rx and Rxx are shared by the methods below. Each is opened and closed inside a
        ' single step, so it must be closed before its next Open. Riempi_campi reads Rx and
        ' CaricaGriglia reads Rxx while Rs is still open, so these three must stay separate
        ' objects.
        Rs = New ADODB.Recordset
        Rx = New ADODB.Recordset
        Rxx = New ADODB.Recordset
        ' In read-only mode, delete, PDF delete, GroupBox2, Button2 and treasury notes are
        ' disabled before any record is loaded.
        If ScadenzeReadOnly Then
            CmdCancella.Enabled = False
            CmdCancellaPDF.Enabled = False
            GroupBox2.Enabled = False
            Button2.Enabled = False
            CmdNoteTesoreria.Enabled = False
        End If

        ' The order matters. Inizializza fills the combos and sets up the grid, then RiempiLista
        ' builds the list. When the form is opened from the calendar, the record whose code is
        ' already in TxtCerca opens at once.
        Call Inizializza()
        RiempiLista(1)
        If ScadenzeDaCalendario Then ListViewDblClick()

        ' The year box starts at the current year. Only the month filter of RiempiLista(2) reads
        ' it.
        NumericUpDown1.Value = Year(Now)




        If TipoUtente = 0 Or TipoUtente = 3 Then
            CmdNoteTesoreria.Visible = True
        End If

        'riempe dropdown
        Sql = "Select Descrizione as DesTipoContratto FROM SC_TipoContratto "
        Sql = Sql & "Where Assicurazione = 1 Order By Descrizione"
        ' ComboBox5 lists only insurance contract types. RiempiLista(2) uses it as the type
        ' filter, and the empty first item means no filter.
        Rxx.Open(Sql, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        ComboBox5.Items.Clear()

        ComboBox5.Items.Add("")
        Do While Not Rxx.EOF
            ComboBox5.Items.Add(Rxx.Fields(0).Value)
            Rxx.MoveNext()
        Loop
        Rxx.Close()
    End Sub

    ''' <summary>
    ''' With Tipo 1 the list uses ComboBox2 as the type filter. With Tipo 2 it uses ComboBox5, keeps
    ''' only open insurance contracts, can add a month and year filter, and sorts by company first.
    ''' The three filter combos are refilled from the data each time.
    ''' </summary>
    Private Sub RiempiLista(ByVal Tipo As Integer)
        Dim Sql As String


        Cursor.Current = Cursors.WaitCursor
        ' The filter texts are saved here and written back at the end, so rebuilding the combo
        ' items does not lose the user's current choices.
        Filtri(0) = ComboBox1.Text
        Filtri(1) = ComboBox2.Text
        Filtri(2) = ComboBox3.Text
        Filtri(3) = TextBox1.Text
        '------------------------------------------------------------------
        'RIEMPIE COMBO
        Sql = "Select Azienda, aziende.Descrizione as Società FROM SC_Scadenze as sc JOIN SC_TipoContratto as tipocontratto on TipoContratto = codiceTipoContratto JOIN AA_Aziende as aziende on Azienda = aziende.Codice "
        Sql = Sql & "GROUP BY Azienda, aziende.Descrizione Order By Azienda"
        Rxx.Open(Sql, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        ComboBox1.Items.Clear()

        ComboBox1.Items.Add("")
        Do While Not Rxx.EOF
            ' Entries read "code - description". The filter below keeps only the first two
            ' characters, so an entry like "01 - X" filters on Azienda = '01'.
            ComboBox1.Items.Add(Rxx.Fields(0).Value & " - " & Rxx.Fields(1).Value)
            Rxx.MoveNext()
        Loop
        Rxx.Close()
        Sql = "Select TipoContratto, tipocontratto.Descrizione as DesTipoContratto FROM SC_Scadenze as sc JOIN SC_TipoContratto as tipocontratto on TipoContratto = codiceTipoContratto "
        Sql = Sql & "GROUP BY TipoContratto, tipocontratto.Descrizione Order By TipoContratto, tipocontratto.Descrizione"
        Rxx.Open(Sql, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        ComboBox2.Items.Clear()

        ComboBox2.Items.Add("")
        Do While Not Rxx.EOF
            ' Only the description is shown, and the type filter compares against
            ' tipocontratto.Descrizione, not the code.
            ComboBox2.Items.Add(Rxx.Fields(1).Value)
            Rxx.MoveNext()
        Loop
        Rxx.Close()
        Sql = "Select RagSocSoggetto FROM SC_Scadenze As sc GROUP BY RagSocSoggetto Order By RagSocSoggetto"
        Rxx.Open(Sql, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        ComboBox3.Items.Clear()

        ComboBox3.Items.Add("")
        Do While Not Rxx.EOF
            ComboBox3.Items.Add(Rxx.Fields(0).Value)
            Rxx.MoveNext()
        Loop
        Rxx.Close()
        ' FINE RIEMPIE COMBO

        '------------------------------------------------------------------
        'riempie lista
        Show()
        Cursor.Current = Cursors.WaitCursor
        ' Show and DoEvents let the form paint before the list query runs. The wait cursor is set
        ' again in case repainting reset it.
        Application.DoEvents()

        Sql = "Select sc.Codice As Id, tipocontratto.Descrizione As TipoContratto, Oggetto, aziende.Descrizione As Società, CliFor, RagSocSoggetto As Soggetto, Scadenza, GG_Preavviso, Rinnovato, ContrattoChiuso "
        Sql = Sql & "from SC_Scadenze As sc JOIN SC_TipoContratto As tipocontratto On TipoContratto = codiceTipoContratto JOIN AA_Aziende As aziende On Azienda = aziende.Codice "
        ' The fixed first condition lets every optional filter below start with " and".
        Sql = Sql & " WHERE Azienda <> '' "

        If Trim(ComboBox1.Text) <> "" Then Sql = Sql & " and Azienda = '" & Replace(Mid(ComboBox1.Text, 1, 2), "'", "''") & "'"
        If Tipo = 1 Then
            If Trim(ComboBox2.Text) <> "" Then Sql = Sql & " and tipocontratto.Descrizione = '" & Replace(Trim(ComboBox2.Text), "'", "''") & "'"
        Else
            If Trim(ComboBox5.Text) <> "" Then Sql = Sql & " and tipocontratto.Descrizione = '" & Replace(Trim(ComboBox5.Text), "'", "''") & "'"
        End If

        If Trim(ComboBox3.Text) <> "" Then Sql = Sql & " and RagSocSoggetto = '" & CtrlSQL(Trim(ComboBox3.Text)) & "'"

        ' RadioButton4 keeps clients ('C') and RadioButton5 keeps suppliers ('F'). With neither
        ' checked, both kinds stay.
        If RadioButton4.Checked = True Then Sql = Sql & " and TipoCliFor = 'C'"
        If RadioButton5.Checked = True Then Sql = Sql & " and TipoCliFor = 'F'"

        ' When ScadenzeArea is set, the list shows only that office's records.
        If Not ScadenzeArea = "" Then
            Sql = Sql & " and UfficioCompetente = '" & ScadenzeArea & "'"
        End If

        ' The text is matched anywhere inside Oggetto, for example "leas" finds "Car leasing".
        If TextBox1.Text <> "" Then Sql = Sql & " and Oggetto like '%" & Replace(TextBox1.Text, "'", "''") & "%'"

        If Tipo = 2 Then
            Sql = Sql & " and tipocontratto.Assicurazione = 1 and ContrattoChiuso = 0 "
            If ComboBox4.Text <> "" Then 'filtro mese scadenza
                ' The month is the combo position plus one, so the third entry gives
                ' Month(Scadenza) = 3. The year comes from NumericUpDown1.
                Sql = Sql & " and Month(Scadenza) = " & ComboBox4.SelectedIndex + 1 & " and Year(Scadenza) = " & NumericUpDown1.Value
            End If
        End If

        If Tipo <> 2 Then
            Sql = Sql & " Order By tipocontratto.Descrizione, Azienda, Scadenza"
        Else
            Sql = Sql & " Order By Azienda, Scadenza, tipocontratto.Descrizione"
        End If

        ' Removing the sorter and sort order keeps the rows in the ORDER BY of the query.
        ' Otherwise a sorter left over from an earlier column click would re-sort them.
        ListView1.ListViewItemSorter = Nothing
        ListView1.Sorting = SortOrder.None
        RSElenco.Open(Sql, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        ' riempio_elenco is called while RSElenco is open, and RSElenco is closed only afterwards.
        Mod_ListView.riempio_elenco(Me, "", ListView1, "", 0, 0, False, Nothing, 0, False)


        If Not RSElenco.EOF Then
            ListView1.Items(0).Selected = True
        End If
        RSElenco.Close()

        ComboBox1.Text = Filtri(0)
        ComboBox2.Text = Filtri(1)
        ComboBox3.Text = Filtri(2)
        TextBox1.Text = Filtri(3)
        ' QryElenco keeps the last list query in shared state.
        QryElenco = Sql
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub CercaRecord()
        Dim Sql As String
        'Cerca record
        Sql = "Select sc.Codice,sc.Azienda, tipocontratto.codiceTipoContratto,GG_Preavviso,CliFor,RagSocSoggetto, TipoCliFor, Note ,Rinnovato,contrattochiuso,Scadenza, UfficioCompetente, Oggetto, DataContratto, NoScadenza, Importo, NoteTesoreria, NoteTesoreriaTipologia, NoteTesoreriaRamo from SC_Scadenze As sc JOIN SC_TipoContratto As tipocontratto On TipoContratto = codiceTipoContratto JOIN AA_Aziende As aziende On Azienda = aziende.Codice where sc.Codice = '" & Replace(TxtCerca.Text, "'", "''") & "'"
        ' codice is shared state. CaricaGriglia reads it later to load the detail rows of this
        ' record.
        codice = TxtCerca.Text
        Rs.Open(Sql, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, CommandTypeEnum.adCmdText)

        ' When the code is not found, Rs is closed and a message is shown. The form stays on the
        ' list.
        If Rs.EOF Then
            Rs.Close()
            MsgBox("Record non trovato!", MsgBoxStyle.Critical, " A T T E N Z I O N E !!!")
        Else
            ' Riempi_campi reads the current row of Rs, so it runs before Rs is closed. Rs is then
            ' reopened for the PDF list through a parameterised command.
            Riempi_campi()
            Rs.Close()
            ListBox1.Items.Clear()
            Rs.Open(ComandoCodice("Select NFile, Descrizione FROM SC_ScadenzePDF where CodiceScadenze = ?", TxtCerca.Text), , CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            Do While Not Rs.EOF
                ' NFile is padded to three digits, so file 7 shows as "007 - description".
                ListBox1.Items.Add(Format(Rs.Fields("NFile").Value, "000") & " - " & Rs.Fields("Descrizione").Value)
                Rs.MoveNext()
            Loop
            Rs.Close()

            StatusBar1.Panels(0).Text = "F3 = Cancella   -   F7 = Rinuncia   -   F9 = Registra"
            ' Switching to the detail panel hides the list and changes the shortcut hints and the
            ' form height.
            GroupBox4.Visible = True
            Me.Width = 995
            Me.Height = 627
            KeyPreview = True
            GroupBox1.Visible = False
        End If


    End Sub

    ''' <summary>
    ''' Fills the company and office combos, each with an empty first entry, and prepares the detail
    ''' grid header. It then sets the Tag strings of the edit boxes before each box is passed to
    ''' AllineaCampi.
    ''' </summary>
    Public Sub Inizializza()
        Dim Sql As String
        Text = "Gestione Scadenze"
        Tabella = "SC_Scadenze"
        ComboBoxAziende.Items.Clear()
        Sql = "Select Codice, RagSociale from AA_Aziende"
        ComboBoxAziende.Items.Add("")
        Rxx.Open(Sql, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, CommandTypeEnum.adCmdText)
        While Not Rxx.EOF
            ' The "code - name" form here must match what Riempi_campi builds, or its SelectedItem
            ' assignment finds no entry.
            ComboBoxAziende.Items.Add(Rxx.Fields("Codice").Value & " - " & Rxx.Fields("RagSociale").Value)
            Rxx.MoveNext()
        End While
        Rxx.Close()
        ComboBoxUffici.Items.Clear()
        Sql = "Select Ufficio from AA_Uffici Order By Ufficio"
        ComboBoxUffici.Items.Add("")
        Rxx.Open(Sql, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, CommandTypeEnum.adCmdText)
        While Not Rxx.EOF
            ComboBoxUffici.Items.Add(Rxx.Fields("Ufficio").Value)
            Rxx.MoveNext()
        End While
        Rxx.Close()

        'Inizializza griglia
        Call InizializzaGriglia()

        Sql = "Select descrizione from SC_TipoContratto"

        'valorizza le condizioni
        TextBoxFornitore.Tag = "3,10,0,S,Codice,true"
        TextBoxTipoContratto.Tag = "0,0,0,D,CliFor,true"
        GG_Preavviso.Tag = "0,0,0,D,GG_Preavviso,true"
        TextBoxNote.Tag = "1,0,0,S,Note,true"
        TextBoxDataContratto.Tag = "2,0,0,S,DataContratto,true"
        TextBoxOggetto.Tag = "1,60,0,S,Oggetto,true"
        TextBoxImporto.Tag = "0,0,2,D,Importo,true"

        WindowsApplication1.Text.AllineaCampi(TextBoxFornitore)
        WindowsApplication1.Text.AllineaCampi(TextBoxTipoContratto)
        WindowsApplication1.Text.AllineaCampi(GG_Preavviso)
        WindowsApplication1.Text.AllineaCampi(TextBoxNote)
        WindowsApplication1.Text.AllineaCampi(TextBoxDataContratto)
        WindowsApplication1.Text.AllineaCampi(TextBoxOggetto)
        WindowsApplication1.Text.AllineaCampi(TextBoxImporto)



    End Sub

    ''' <summary>
    ''' Needs Rs open on the found record. The company's row gives both the name shown in the combo
    ''' and DataBaseName, which the client/supplier lookup below uses as the database to query.
    ''' </summary>
    Private Sub Riempi_campi()
        Dim Sqlsoft As String
        Dim cliforcode As Long

        'Cerca datatabase corrispondente all'azienda del contratto
        Rx.Open("Select RagSociale, DataBaseName from AA_Aziende where Codice = '" & Rs.Fields("Azienda").Value & "'", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        Sqlsoft = ""
        Dim nomeAzienda As String = ""
        If Not Rx.EOF Then
            nomeAzienda = Rs.Fields("Azienda").Value & " - " & Rx.Fields("RagSociale").Value
            Sqlsoft = Rx.Fields("DataBaseName").Value
        End If
        Rx.Close()
        ' If the company is not found, nomeAzienda stays "" and the empty first entry is selected.
        ComboBoxAziende.SelectedItem = nomeAzienda

        Scadenza.Value = Rs.Fields("Scadenza").Value

        GG_Preavviso.Text = Rs.Fields("GG_Preavviso").Value

        TextBoxFornitore.Text = Rs.Fields("CliFor").Value
        TextBoxNote.Text = Rs.Fields("Note").Value

        TextBoxTipoContratto.Text = Rs.Fields("codiceTipoContratto").Value

        TextBoxOggetto.Text = Rs.Fields("Oggetto").Value
        ' Importo shows with thousands separators and two decimals; for example 1234.5 shows as
        ' 1,234.50 or 1.234,50 depending on the regional settings.
        TextBoxImporto.Text = Format(Rs.Fields("Importo").Value, "#,##0.00")
        ' DataContratto can be NULL, and then the box is left empty.
        If Not IsDBNull(Rs.Fields("DataContratto").Value) Then
            TextBoxDataContratto.Text = Format(Rs.Fields("DataContratto").Value, "dd/MM/yyyy")
        Else
            TextBoxDataContratto.Text = ""
        End If

        'notetesoreria info aggiuntive
        NoteTesoreriaTesto = Rs.Fields("NoteTesoreria").Value
        NoteTesoreriaTipologia = Rs.Fields("NoteTesoreriaTipologia").Value
        NoteTesoreriaRamo = Rs.Fields("NoteTesoreriaRamo").Value
        If Rs.Fields("rinnovato").Value Then
            Rinnovato.Checked = True
        Else
            Rinnovato.Checked = False
        End If

        If Rs.Fields("contrattoChiuso").Value Then
            ContrattoChiuso.Checked = True
        Else
            ContrattoChiuso.Checked = False
        End If

        ' For an existing record the contract type, the company and Button1 are locked; a new
        ' record leaves them editable.
        If Not NuovoRecord Then
            TextBoxTipoContratto.Enabled = False
            ComboBoxAziende.Enabled = False
            Button1.Enabled = False
        Else
            TextBoxTipoContratto.Enabled = True
            ComboBoxAziende.Enabled = True
            Button1.Enabled = True
        End If

        Label7.Text = Rs.Fields("RagSocSoggetto").Value
        RadioButton1.Checked = True
        ' cliforcode starts at the client value and changes when TipoCliFor is "F". Together with
        ' CliFor, it picks the row in MA_CustSupp.
        cliforcode = 3211264
        If Rs.Fields("TipoCliFor").Value = "F" Then
            RadioButton2.Checked = True
            cliforcode = 3211265
        End If

        ' The table name has three parts, so the query runs on the same connection against the
        ' company's own database. If there is no match, the three labels are cleared.
        Rx.Open("Select Address, City, TaxIdNumber, FiscalCode FROM " & Sqlsoft & ".dbo.MA_CustSupp Where CustSupp = '" & Rs.Fields("CliFor").Value & "' and CustSuppType = " & cliforcode, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If Not Rx.EOF Then
            Label11.Text = Rx.Fields("Address").Value
            Label12.Text = Rx.Fields("City").Value
            Label13.Text = "Cod.Fisc." & Rx.Fields("FiscalCode").Value & " - P.IVA " & Rx.Fields("TaxIdNumber").Value
        Else
            Label11.Text = ""
            Label12.Text = ""
            Label13.Text = ""
        End If
        Rx.Close()
        ComboBoxUffici.Text = Rs.Fields("UfficioCompetente").Value

        Scadenza.Enabled = True
        CheckBox1.Checked = False
        ' CheckBox1 mirrors the NoScadenza flag.
        If Rs.Fields("NoScadenza").Value Then CheckBox1.Checked = True

        ' The grid is loaded last because CaricaGriglia depends on codice and NuovoRecord, which
        ' are already set at this point.
        Call CaricaGriglia()


    End Sub

    Private Sub CaricaGriglia()
        Dim Sql As String = ""

        ' An existing record shows its saved description/value pairs. A new record shows the
        ' template descriptions of its contract type, with empty values.
        If NuovoRecord = False Then 'riempio campi
            Sql = "Select descrizione,valore from SC_ScadenzeDettagli where codiceScadenze=?"
            Rxx.Open(ComandoCodice(Sql, codice), , CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            Call riempiGriglia()

            Rxx.Close()
        Else

            ' An empty type becomes "0", so Val and the test below work. Val also gives 0 for text
            ' that does not start with a number.
            If TextBoxTipoContratto.Text = "" Then TextBoxTipoContratto.Text = "0"

            Sql = "Select descrizione, '' as valore from SC_TipoContrattoDettagli where codiceContratto = " & Val(TextBoxTipoContratto.Text)
            Rxx.Open(Sql, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            ' A type given without template rows leaves the grid empty too.
            If Not Rxx.EOF Or TextBoxTipoContratto.Text <> "0" Then
                Call SvuotaGrigliaInNuovo()
                Call riempiGriglia()

            End If
            Rxx.Close()

        End If

    End Sub

    ''' <summary>
    ''' Builds a command with one varchar input parameter bound to the single ? in Sql. Math.Max
    ''' gives an empty value size 1, while "A12" gets size 3. The command carries its own
    ''' connection, so callers pass no connection to Recordset.Open.
    ''' </summary>
    Private Function ComandoCodice(ByVal Sql As String, ByVal Valore As String) As ADODB.Command
        Dim Cmd As New ADODB.Command
        Cmd.ActiveConnection = Db
        Cmd.CommandText = Sql
        Cmd.Parameters.Append(Cmd.CreateParameter("Codice", DataTypeEnum.adVarChar, ParameterDirectionEnum.adParamInput, Math.Max(1, Len(Valore)), Valore))
        Return Cmd
    End Function

    ''' <summary>
    ''' Reads Rxx from its current position to the end. Row 0 holds the header and data starts at
    ''' row 1, so three records fill rows 1 to 3. Rxx must be open with Descrizione and Valore
    ''' fields; the caller closes it.
    ''' </summary>
    Private Sub riempiGriglia()
        Dim N = 1
        Grd1.ColCount = 2

        Grd1.Cell(0, 0).Text = "Descrizione"
        Grd1.Cell(0, 1).Text = "Valore"
        While Not Rxx.EOF
            Grd1.Cell(N, 0).Text = Rxx.Fields("Descrizione").Value
            Grd1.Cell(N, 1).Text = Rxx.Fields("Valore").Value
            N = N + 1
            Rxx.MoveNext()

        End While
    End Sub

    ''' <summary>
    ''' Clears every data row in which either cell has text, and keeps header row 0.
    ''' </summary>
    Private Sub SvuotaGriglia()

        For N As Integer = 1 To Grd1.RowCount - 1
            If Not Grd1.Cell(N, 1).Text = "" Or Not Grd1.Cell(N, 0).Text = "" Then
                Grd1.Cell(N, 0).Text = ""
                Grd1.Cell(N, 1).Text = ""
            End If

        Next

    End Sub

    ''' <summary>
    ''' Clears both cells of every data row, so rows from an earlier template do not remain before
    ''' the new one is written.
    ''' </summary>
    Private Sub SvuotaGrigliaInNuovo()

        For N As Integer = 1 To Grd1.RowCount - 1
            Grd1.Cell(N, 0).Text = ""
            Grd1.Cell(N, 1).Text = ""
        Next


    End Sub

    Private Sub InizializzaGriglia()

        ' The width is split 2:3, so a grid 500 wide gets columns of 200 and 300.
        Grd1.Column(0).Width = CInt(Grd1.Width / 5 * 2)
        Grd1.Column(1).Width = CInt(Grd1.Width / 5 * 3)



        Grd1.Cell(0, 0).Text = "Descrizione"
        Grd1.Cell(0, 1).Text = "Valore"

    End Sub

End Class
