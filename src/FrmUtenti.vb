Imports ADODB
''' <summary>
''' Edits the AA_Utenti table through two panels placed at the same spot, with only one shown at a
''' time. GroupBox1 holds the user list and the search box. GroupBox2 holds the edit fields.
''' CercaRecord and Nuovo show GroupBox2, and Rinuncia shows GroupBox1 again.
''' </summary>
Public Class FrmUtenti
    ''' <summary>
    ''' Inizializza sets this to AA_Utenti. Registra and Cancella build their SELECT and DELETE text
    ''' from it, so Inizializza must run before either of them.
    ''' </summary>
    Dim Tabella As String
    ''' <summary>
    ''' Load, CercaRecord, Riempi_campi, TextBox3_Leave, Registra and Cancella all share this
    ''' recordset. Each one opens it and closes it again, because ADO raises an error when Open is
    ''' called on a recordset that is already open.
    ''' </summary>
    Dim Rs As New ADODB.Recordset

#Region " Code per i controlli del form"
    Private Sub CmdFine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles CmdFine.Click
        Me.Close()
    End Sub
    Private Sub CmdRinuncia_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles CmdRinuncia.Click
        Rinuncia()
    End Sub
    Private Sub CmdNuovo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles CmdNuovo.Click
        Nuovo()
    End Sub
    Private Sub CmdRegistra_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles CmdRegistra.Click
        Registra()
    End Sub
    Private Sub CmdCancella_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles CmdCancella.Click
        Cancella()
    End Sub
    Private Sub ListView1_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) _
    Handles ListView1.ColumnClick
        ' tipoColonnaListView gives the ADO type of the clicked column, and that type picks how
        ' CLvwSorter compares values. adBoolean columns sort as text. A type not listed in any
        ' Case, such as adBigInt, leaves the previous sorter in place.
        Select Case tipoColonnaListView(e.Column)
            Case DataTypeEnum.adSmallInt, DataTypeEnum.adInteger, DataTypeEnum.adSingle, DataTypeEnum.adDouble, DataTypeEnum.adCurrency, DataTypeEnum.adUnsignedTinyInt ' -- numeri --
                Me.ListView1.ListViewItemSorter = New CLvwSorter(e.Column, CLvwSorter.colType.Number, Me.ListView1.Sorting)
            Case DataTypeEnum.adBoolean, DataTypeEnum.adVarChar, DataTypeEnum.adVarWChar, DataTypeEnum.adLongVarWChar ' -- testi --
                Me.ListView1.ListViewItemSorter = New CLvwSorter(e.Column, CLvwSorter.colType.Text, Me.ListView1.Sorting)
            Case DataTypeEnum.adDate, DataTypeEnum.adDBDate, DataTypeEnum.adDBTimeStamp ' -- date --
                Me.ListView1.ListViewItemSorter = New CLvwSorter(e.Column, CLvwSorter.colType.Data, Me.ListView1.Sorting)
        End Select
        Colora_ListView(ListView1)
    End Sub
    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles ListView1.DoubleClick
        ListViewDblClick()
    End Sub
    Private Sub ListView1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
    Handles ListView1.KeyPress
        ' Asc of the typed character is compared with Keys.Enter (13), so a carriage return acts
        ' like a double click.
        If Asc(e.KeyChar) = Keys.Enter Then
            ListViewDblClick()
        End If
    End Sub
    Private Sub ListViewDblClick()
        ' Does nothing when no row is selected. Subitem 2 must hold the user code, because
        ' CercaRecord searches Codice with the text copied into TxtCerca. That copy also fires
        ' TxtCerca_TextChanged.
        If ListView1.SelectedItems.Count <> 0 Then
            TxtCerca.Text = ListView1.SelectedItems(0).SubItems(2).Text
            CercaRecord()
            TextBox1.Focus()
        End If
    End Sub
    Private Sub TxtCerca_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles TxtCerca.TextChanged
        Dim I As Integer
        ' Finds the first row whose subitem 2 starts with the typed text, ignoring case, and
        ' scrolls to it without selecting it. For example, typing "ro" matches "Rossi" because
        ' Mid(UCase("Rossi"),1,2) is "RO". With an empty box the length is 0, both sides become
        ' "", and the list scrolls to the first row.
        Dim Lunghezza1 As Integer = TxtCerca.TextLength
        For I = 0 To ListView1.Items.Count - 1
            If Mid(UCase(ListView1.Items(I).SubItems(2).Text), 1, Lunghezza1) = Mid(UCase(TxtCerca.Text), 1, Lunghezza1) Then
                ListView1.EnsureVisible(I)
                Exit For
            End If
        Next I
    End Sub
    Private Sub TxtCerca_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
    Handles TxtCerca.KeyPress
        If Asc(e.KeyChar) = Keys.Enter Then
            ' Marking the key as handled stops the Enter character from reaching the text box.
            e.Handled = True
            CercaRecord()
        End If
    End Sub
    ''' <summary>
    ''' Load sets KeyPreview, so these keys reach the form before the focused control does. Visible
    ''' reads False when a containing control is hidden, so each key works only while its button can
    ''' be seen.
    ''' </summary>
    Private Sub FrmUtenti_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
        Handles Me.KeyDown
        If CmdFine.Visible = True And e.KeyCode = Keys.F10 Then
            Me.Close()
        End If
        If CmdNuovo.Visible = True And e.KeyCode = Keys.F5 Then
            NuovoRecord = True
            Nuovo()
        End If
        If TxtCerca.Visible = True And e.KeyCode = Keys.F4 Then
            TxtCerca.Focus()
        End If
        If CmdCancella.Visible = True And e.KeyCode = Keys.F3 Then
            Cancella()
        End If
        If CmdRinuncia.Visible = True And e.KeyCode = Keys.F7 Then
            Rinuncia()
        End If
        If CmdRegistra.Visible = True And e.KeyCode = Keys.F9 Then
            Registra()
        End If
    End Sub
    Private Sub FrmUtenti_Closed(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles Me.Closed
        frm_Users_attivo = False
    End Sub
    Private Sub FrmUtenti_Load(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles MyBase.Load
        ' Mono widens the controls to its wider default font (AutoScaleBaseSize): the width
        ' follows the group box as scaled.
        Me.Width = 464 * GroupBox1.Width / 440
        ' Height is fixed at 583. KeyPreview is required for FrmUtenti_KeyDown to see function
        ' keys typed into the child controls.
        Me.Height = 583
        Me.KeyPreview = True


        ' Load runs again each time the menu shows the form: the boxes move up only once.
        Static Spostati As Boolean
        ' When Sede has any other value, five flag boxes and GroupBox5 are hidden. Riempi_campi
        ' still loads those boxes and Registra still writes them, so an edited record keeps its
        ' stored values for them.
        If Sede <> "MILANO" Then
            CheckBox9.Visible = False
            CheckBox3.Visible = False
            CheckBox13.Visible = False
            CheckBox8.Visible = False
            CheckBox12.Visible = False
            If Not Spostati Then
                With CheckBox7
                    ' Moves each box up 17 pixels to close the gap left by the hidden boxes above.
                    .Top = .Top - 17
                End With
                With CheckBox11
                    .Top = .Top - 17
                End With
                Spostati = True
            End If
            GroupBox5.Visible = False

        End If

        ' Both panels share this position. Visibility alone decides which one the user sees.
        With GroupBox1
            .Left = 8
            .Top = 8
        End With
        With GroupBox2
            .Left = 8
            .Top = 8
        End With
        ' The blank first item lets AreaScadenze be saved as empty text.
        ComboBox1.Items.Clear()
        ComboBox1.Items.Add("")
        Rs.Open("Select Ufficio from AA_Uffici order By Ufficio", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        Do Until Rs.EOF
            ComboBox1.Items.Add(Rs("Ufficio").Value)
            Rs.MoveNext()
        Loop
        Rs.Close()

        StatusBar1.Panels(0).Text = "F10 = Uscita     -     F5 = Nuovo     -     F4 = Cerca"
        ' Once the office list is read and closed, the rest of the form works on a fresh Recordset
        ' object.
        Rs = New ADODB.Recordset
        ' Inizializza sets the field Tags before the list is filled and before any record can be
        ' loaded.
        Call Inizializza()
        Call RiempiLista()
    End Sub
#End Region
#Region " Code"
    Private Sub RiempiLista()
        ' The sorter is cleared so that rows keep the ORDER BY Nome order. Clicking a column
        ' header sets a sorter again.
        Dim Sql As String = "Select Nome as utente, Codice  from AA_Utenti order by Nome"
        ListView1.ListViewItemSorter = Nothing
        ListView1.Sorting = Windows.Forms.SortOrder.None
        ' RSElenco is a shared recordset that riempio_elenco reads from. It must be closed when
        ' this method starts and is closed again at the end.
        RSElenco.Open(Sql, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        riempio_elenco(Me, "", ListView1, "", 0L, 0L, False, Nothing, 0, False)
        ' riempio_elenco leaves RSElenco at EOF: the first row is selected when the list has rows,
        ' so that Enter in the list opens it.
        If ListView1.Items.Count > 0 Then
            ListView1.Items.Item(0).Selected = True
        End If
        RSElenco.Close()
    End Sub
    Private Sub CercaRecord()
        ' Each apostrophe is doubled so that a code containing one stays a single SQL literal. For
        ' example, O'B becomes 'O''B'.
        Dim Stringa As String = "Select * from AA_Utenti where Codice = '" & Replace(TxtCerca.Text, "'", "''") & "'"
        Rs.Open(Stringa, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, CommandTypeEnum.adCmdText)
        ' When no row matches, the recordset is closed and the list panel stays visible.
        If Rs.EOF Then
            Rs.Close()
            MsgBox("Record non trovato!", MsgBoxStyle.Critical, " A T T E N Z I O N E !!!")
            Exit Sub
        End If
        ' Riempi_campi reads the current row of Rs, so it must run before Rs.Close.
        Call Riempi_campi()
        Rs.Close()
        StatusBar1.Panels(0).Text = "F3 = Cancella   -   F7 = Rinuncia   -   F9 = Registra"
        GroupBox2.Visible = True
        GroupBox1.Visible = False
        TextBox2.Focus()
    End Sub
    Public Sub Inizializza()
        Me.Text = "Gestione utenti"
        Me.Tabella = "AA_Utenti"
        ' The Tags are comma-separated lists read by the shared field helpers. Val(Tag) reads the
        ' leading number, so "3,10,0,…" gives 3, and MixedControls_Leave reads the third item. The
        ' fifth item names the column, as Codice and Nome appear in the queries.
        TextBox1.Tag = "3,10,0,S,Codice,true"
        TextBox2.Tag = "1,40,0,S,Nome,true"
        TextBox3.Tag = "0,1,0,D,TipoUtente,true"
        TextBox4.Tag = "3,100,0,S,AziendeOrdini,true"
        AllineaCampi(TextBox1)
        AllineaCampi(TextBox2)
        AllineaCampi(TextBox3)
        AllineaCampi(TextBox4)
    End Sub
    Private Sub Riempi_campi()
        Riempio_Campo(TextBox1, Rs)
        Riempio_Campo(TextBox2, Rs)
        Riempio_Campo(TextBox3, Rs)
        Riempio_Campo(TextBox4, Rs)
        ' Val turns an empty or non-numeric type into 0, so the SQL stays valid. When no type row
        ' exists, Label7 keeps whatever text it already had.
        RSElenco.Open("Select Descrizione from AA_Tbl_TipiUtente where Tipo = " & Val(TextBox3.Text), Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If Not RSElenco.EOF Then
            Label7.Text = RSElenco("Descrizione").Value
        End If
        RSElenco.Close()
        ' Every flag is cleared first so that values from the previously shown user don't carry
        ' over. CheckBox9 is cleared further down, and CheckBox6 is always set explicitly.
        CheckBox1.Checked = False
        CheckBox2.Checked = False
        CheckBox3.Checked = False
        CheckBox4.Checked = False
        CheckBox5.Checked = False
        CheckBox7.Checked = False
        CheckBox8.Checked = False
        CheckBox10.Checked = False
        CheckBox11.Checked = False
        CheckBox12.Checked = False
        CheckBox13.Checked = False
        ' Abilitazioni holds one character per flag, in the order Registra writes them: 0
        ' CheckBox1, 1 CheckBox2, 2 the level shown by RadioButton1–3, 3 CheckBox4, 4 CheckBox5, 5
        ' CheckBox10, 6 CheckBox11, 7 CheckBox12, 8 CheckBox13. A value shorter than nine
        ' characters makes Substring throw. CBool("1") is True.
        If CBool(Rs("Abilitazioni").Value.ToString.Substring(0, 1)) = True Then
            CheckBox1.Checked = True
        End If
        If CBool(Rs("Abilitazioni").Value.ToString.Substring(1, 1)) = True Then
            CheckBox2.Checked = True
        End If
        ' VB compares the character with 0 as a number, so a level of "1" or "2" ticks CheckBox3.
        ' Registra never reads CheckBox3, because position 2 is written only from the radio
        ' buttons.
        If CStr(Rs("Abilitazioni").Value.ToString.Substring(2, 1)) > 0 Then

            CheckBox3.Checked = True
        End If


        ' A character other than 0, 1 or 2 changes no radio button, so the previous selection
        ' stays.
        Select Case Rs("Abilitazioni").Value.ToString.Substring(2, 1)
            Case 0
                RadioButton1.Checked = True
            Case 1
                RadioButton2.Checked = True
            Case 2
                RadioButton3.Checked = True
        End Select

        If CBool(Rs("Abilitazioni").Value.ToString.Substring(3, 1)) = True Then
            CheckBox4.Checked = True
        End If
        If CBool(Rs("Abilitazioni").Value.ToString.Substring(4, 1)) = True Then
            CheckBox5.Checked = True
        End If
        If CBool(Rs("Abilitazioni").Value.ToString.Substring(5, 1)) = True Then
            CheckBox10.Checked = True
        End If
        If CBool(Rs("Abilitazioni").Value.ToString.Substring(6, 1)) = True Then
            CheckBox11.Checked = True
        End If
        If CBool(Rs("Abilitazioni").Value.ToString.Substring(7, 1)) = True Then
            CheckBox12.Checked = True
        End If
        If CBool(Rs("Abilitazioni").Value.ToString.Substring(8, 1)) = True Then
            CheckBox13.Checked = True
        End If

        ' Autorizzazioni packs two flags into one number: 1 means CheckBox8, 2 means CheckBox7,
        ' and 3 means both. Registra uses the same encoding.
        Select Case Rs("Autorizzazioni").Value
            Case 1
                CheckBox8.Checked = True
            Case 2
                CheckBox7.Checked = True
            Case 3
                CheckBox7.Checked = True
                CheckBox8.Checked = True
        End Select
        ComboBox1.Text = Rs("AreaScadenze").Value
        If Rs("ReadOnlyScadenze").Value = True Then
            CheckBox6.Checked = True
        Else
            CheckBox6.Checked = False
        End If
        CheckBox9.Checked = False
        If CBool(Rs("InputExtraCF").Value) Then
            CheckBox9.Checked = True
        End If
        ' Marks the panel as editing an existing row. Registra then updates that row instead of
        ' adding one, and Cancella is allowed.
        NuovoRecord = False
    End Sub
    ''' <summary>
    ''' Copies the four text boxes into the current row of Rs. It returns the result of
    ''' Record_update, which Registra converts with CBool to decide between commit and rollback.
    ''' </summary>
    Private Function Riempi_Record() As String
        Riempio_Record(TextBox1, Rs)
        Riempio_Record(TextBox2, Rs)
        Riempio_Record(TextBox3, Rs)
        Riempio_Record(TextBox4, Rs)
        Riempi_Record = Record_update(Rs)
    End Function
    Private Sub ReimpostaColoreCampiObbligatori()
        ' TextBox1 is not reset here. Rinuncia resets its colour separately.
        TextBox2.BackColor = System.Drawing.Color.FromArgb(255, 255, 255)
        TextBox3.BackColor = System.Drawing.Color.FromArgb(255, 255, 255)
        TextBox4.BackColor = System.Drawing.Color.FromArgb(255, 255, 255)
    End Sub
    ''' <summary>
    ''' Only the text boxes and the type description are cleared. Check boxes, radio buttons,
    ''' ComboBox1 and CheckBox6 keep the values of the last record shown, so a new record starts
    ''' with them.
    ''' </summary>
    Private Sub Vuoto_Campi()
        Vuoto_Campo(TextBox1)
        Vuoto_Campo(TextBox2)
        Vuoto_Campo(TextBox3)
        Vuoto_Campo(TextBox4)
        Label7.Text = ""
    End Sub
    Private Sub MixedControls_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
       Handles TextBox1.KeyPress, TextBox2.KeyPress, TextBox3.KeyPress, TextBox4.KeyPress
        Call KeyP(sender, e)
    End Sub
    Private Sub MixedControls_Leave(ByVal sender As Object, ByVal e As System.EventArgs) _
     Handles TextBox1.Leave, TextBox2.Leave, TextBox3.Leave, TextBox4.Leave

        Dim Stringa() As String
        ' Stringa(2) is the third Tag item. Val(sender.Tag) stops at the first comma and yields
        ' the leading number.
        Stringa = Split(sender.Tag, ",")
        Call LostF(sender, Val(sender.Tag), StatusBar1, Val(Stringa(2)))
    End Sub
    Private Sub MixedControls_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
      Handles TextBox1.KeyUp, TextBox2.KeyUp, TextBox3.KeyUp, TextBox4.KeyUp

        Call KeyU(sender, e, StatusBar1)
    End Sub
    ''' <summary>
    ''' TextBox3 has two Leave handlers: MixedControls_Leave and this one, which passes 0 as the
    ''' last argument. Both run, and this one then refreshes Label7. It relies on Rs being closed
    ''' when focus leaves the box.
    ''' </summary>
    Private Sub TextBox3_Leave(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles TextBox3.Leave
        Call LostF(sender, Val(sender.Tag), StatusBar1, 0)
        Rs.Open("Select Descrizione from AA_Tbl_TipiUtente where Tipo = " & Val(TextBox3.Text), Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If Not Rs.EOF Then
            Label7.Text = Rs("Descrizione").Value
        End If
        Rs.Close()
    End Sub
    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
    Handles TextBox3.KeyDown
        ' F4 opens the RicercaVeloce lookup of user types. When VoceElenco(0) is empty, nothing
        ' was picked and Label7 is left unchanged.
        If e.KeyCode = Keys.F4 Then
            RicercaVeloce(TextBox3, "Select Descrizione, Tipo from AA_Tbl_TipiUtente order by Descrizione", 1)
            If VoceElenco(0) <> "" Then
                Label7.Text = VoceElenco(0)
            End If
        End If
    End Sub
    Private Sub CheckBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If Asc(e.KeyChar) = Keys.Enter Then
            SendTab()
        End If
    End Sub
    Private Sub MixedControls_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles TextBox1.GotFocus, TextBox3.GotFocus, TextBox2.GotFocus, TextBox4.GotFocus
        Call GotF(sender, StatusBar1)
    End Sub
    Private Sub GroupBox2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) _
    Handles GroupBox2.Paint
    End Sub
#End Region
#Region " Allineamento fra il menu strumenti e le routine"
    ''' <summary>
    ''' True from Nuovo until Riempi_campi loads an existing row. Registra uses it to choose AddNew,
    ''' and Cancella uses it to refuse deletion.
    ''' </summary>
    Dim NuovoRecord As Boolean
    Private Sub Nuovo()
        StatusBar1.Panels(0).Text = "F3 = Cancella   -   F7 = Rinuncia   -   F9 = Registra"
        Vuoto_Campi()
        GroupBox2.Visible = True
        GroupBox1.Visible = False
        NuovoRecord = True
        TextBox1.Focus()
    End Sub
    Private Sub Rinuncia()
        TextBox1.BackColor = System.Drawing.Color.White
        StatusBar1.Panels(2).Text = ""
        StatusBar1.Panels(0).Text = "F10 = Uscita     -     F5 = Nuovo     -     F4 = Cerca"
        Me.KeyPreview = True
        ReimpostaColoreCampiObbligatori()
        GroupBox2.Visible = False
        GroupBox1.Visible = True
        ' Clearing the box and then restoring its text fires TextChanged, so the list scrolls back
        ' to the row matching the search text.
        Dim Mem As String = TxtCerca.Text
        TxtCerca.Text = ""
        TxtCerca.Text = Mem
        TxtCerca.Focus()
    End Sub
    Private Sub Registra()
        Dim CampiObbligatoriOK1, CampiObbligatoriOK2, CampiObbligatoriOK3, CampiObbligatoriOK4 As Boolean
        Dim TipoAbilitazioni As Object
        ' The user type is checked before anything else. Val maps an empty box to 0, so an empty
        ' type passes only if a type 0 exists.
        Rs.Open("Select Tipo from AA_Tbl_TipiUtente where Tipo = " & Val(TextBox3.Text), Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If Rs.EOF Then
            Rs.Close()
            MsgBox("Codice tipo utente inesistente!!!", MsgBoxStyle.Information, " A T T E N Z I O N E !!!")
            TextBox3.Focus()
            Exit Sub
        End If
        Rs.Close()
        ' All four checks run before the test, so every field is checked even when an earlier one
        ' fails.
        CampiObbligatoriOK1 = controlloCampiObbligatori(TextBox1)
        CampiObbligatoriOK2 = controlloCampiObbligatori(TextBox2)
        CampiObbligatoriOK3 = controlloCampiObbligatori(TextBox3)
        CampiObbligatoriOK4 = controlloCampiObbligatori(TextBox4)
        If Not (CampiObbligatoriOK1 And CampiObbligatoriOK2 And CampiObbligatoriOK3 And CampiObbligatoriOK4) Then
            MsgBox("I campi obbligatori devono essere riempiti")
            Exit Sub
        End If
        Dim Stringa As String = "Codice = '" & Replace(TextBox1.Text, "'", "''") & "'"
        ' Oggi returns a date string, and DateValue parses it. A new password expires 60 days
        ' after that date.
        Dim DataDiOggi As String = Oggi()
        Try
            Db.BeginTrans()
            ' Opened inside the transaction with optimistic locking, keyed on Codice. For a new
            ' record AddNew runs whatever this query returns. For an existing record, a missing
            ' row leaves Rs at EOF, and the field writes below then raise an error that lands in
            ' Catch.
            Rs.Open("Select * from " & Tabella & " where " & Stringa, Db, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockOptimistic)
            If NuovoRecord = True Then
                Rs.AddNew()
                ' Only new users get the default password hash and an expiry date. Existing users
                ' keep both.
                Rs("PassWord").Value = GetMd5Hash("1234567890")
                Rs("DataScadenzaPW").Value = DateAdd(DateInterval.Day, 60, DateValue(DataDiOggi))
            End If
            Rs("UltimoAggiornamento").Value = Now
            ' Builds the same nine-character string that Riempi_campi reads. For example,
            ' CheckBox1 on, CheckBox2 off, RadioButton3 and the rest off give "102000000". Exactly
            ' one radio button must be checked, or the string is one character short and the later
            ' flags shift.
            TipoAbilitazioni = ""
            If CheckBox1.Checked = True Then
                TipoAbilitazioni = "1"
            Else
                TipoAbilitazioni = "0"
            End If
            If CheckBox2.Checked = True Then
                TipoAbilitazioni = TipoAbilitazioni + "1"
            Else
                TipoAbilitazioni = TipoAbilitazioni + "0"
            End If
            If RadioButton1.Checked = True Then
                TipoAbilitazioni = TipoAbilitazioni + "0"
            ElseIf RadioButton2.Checked = True Then
                TipoAbilitazioni = TipoAbilitazioni + "1"
            ElseIf RadioButton3.Checked = True Then
                TipoAbilitazioni = TipoAbilitazioni + "2"
            End If
            If CheckBox4.Checked = True Then
                TipoAbilitazioni = TipoAbilitazioni + "1"
            Else
                TipoAbilitazioni = TipoAbilitazioni + "0"
            End If
            If CheckBox5.Checked = True Then
                TipoAbilitazioni = TipoAbilitazioni + "1"
            Else
                TipoAbilitazioni = TipoAbilitazioni + "0"
            End If
            If CheckBox10.Checked = True Then
                TipoAbilitazioni = TipoAbilitazioni + "1"
            Else
                TipoAbilitazioni = TipoAbilitazioni + "0"
            End If
            If CheckBox11.Checked = True Then
                TipoAbilitazioni = TipoAbilitazioni + "1"
            Else
                TipoAbilitazioni = TipoAbilitazioni + "0"
            End If
            If CheckBox12.Checked = True Then
                TipoAbilitazioni = TipoAbilitazioni + "1"
            Else
                TipoAbilitazioni = TipoAbilitazioni + "0"
            End If
            If CheckBox13.Checked = True Then
                TipoAbilitazioni = TipoAbilitazioni + "1"
            Else
                TipoAbilitazioni = TipoAbilitazioni + "0"
            End If
            Dim InputExtraCF As Boolean = False
            If CheckBox9.Checked = True Then
                InputExtraCF = True
            End If
            Rs("Abilitazioni").Value = TipoAbilitazioni
            ' Starts at 0, then applies the encoding Riempi_campi reads: CheckBox8 alone gives 1,
            ' CheckBox7 alone gives 2, and both give 3.
            Rs("Autorizzazioni").Value = 0
            If CheckBox7.Checked = True And CheckBox8.Checked = True Then
                Rs("Autorizzazioni").Value = 3
            End If
            If CheckBox7.Checked = True And CheckBox8.Checked = False Then
                Rs("Autorizzazioni").Value = 2
            End If
            If CheckBox7.Checked = False And CheckBox8.Checked = True Then
                Rs("Autorizzazioni").Value = 1
            End If
            Rs("InputExtraCF").Value = InputExtraCF
            Rs("AreaScadenze").Value = ComboBox1.Text
            If CheckBox6.Checked = True Then
                Rs("ReadOnlyScadenze").Value = 1
            Else
                Rs("ReadOnlyScadenze").Value = 0
            End If
            ' On success, Rs is closed before the commit, the list is reloaded and the list panel
            ' returns. On failure, the pending row changes are cancelled before the rollback.
            If CBool(Riempi_Record()) = True Then
                Rs.Close()
                Db.CommitTrans()
                RiempiLista()
                Rinuncia()
            Else
                Rs.CancelUpdate()
                Rs.Close()
                Db.RollbackTrans()
                ErrRegistrazione()
                ReimpostaColoreCampiObbligatori()
            End If
        Catch ex As Exception
            ' Any error resets the cursor, closes Rs only if it is open so the next Open can
            ' succeed, and rolls back. ErrorToString() gives the message of the last error raised.
            Cursor.Current = Cursors.Default
            If Rs.State = ObjectStateEnum.adStateOpen Then Rs.Close()
            Db.RollbackTrans()
            MsgBox(ErrorToString())
        End Try
    End Sub
    Private Sub Cancella()
        ' Only a loaded existing record can be deleted. The confirmation makes No the default
        ' button.
        If NuovoRecord = False Then
            If MsgBox("Si é sicuri di voler cancellare il record corrente?", MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.DefaultButton2, " A T T E N Z I O N E !!!") = MsgBoxResult.Yes Then
                Dim Stringa As String = "Codice = '" & Replace(TextBox1.Text, "'", "''") & "'"
                Dim RicercaDato As String = "Select * from " & Tabella & " where " & Stringa
                ' The row is looked up first, and DELETE runs only when it exists. Neither step
                ' runs inside a transaction.
                Rs.Open(RicercaDato, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, CommandTypeEnum.adCmdUnspecified)
                If Not Rs.EOF Then
                    Db.Execute("Delete from " & Tabella & " where " & Stringa)
                End If
                Rs.Close()
            Else
                Exit Sub
            End If
            ' The list is reloaded and the list panel returns even when the row was no longer
            ' found.
            RiempiLista()
            Call Rinuncia()
        Else
            MsgBox("Funzione non disponibile durante l'inserimento di un nuovo record!", MsgBoxStyle.Exclamation, " A T T E N Z I O N E !!!")
        End If
    End Sub
#End Region
    ''' <summary>
    ''' Writes the default password hash for the code in TextBox1 immediately, outside any
    ''' transaction and whatever NuovoRecord holds. DataScadenzaPW is left as it is. The message
    ''' appears even when no row matched.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles Button1.Click
        Db.Execute("Update AA_Utenti set password = '" & GetMd5Hash("1234567890") & "' where Codice = '" & Replace(TextBox1.Text, "'", "''") & "'")
        MsgBox("Password resettata con successo a '1234567890'")
    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles Button3.Click

        ' The same type lookup that F4 opens in TextBox3.
        RicercaVeloce(TextBox3, "Select Descrizione, Tipo from AA_Tbl_TipiUtente order by Descrizione", 1)
        If VoceElenco(0) <> "" Then
            Label7.Text = VoceElenco(0)
        End If
    End Sub
    Private Sub MixedControls_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles TextBox1.Click, TextBox2.Click, TextBox3.Click, TextBox4.Click
        Call GotF(sender, StatusBar1)
    End Sub
    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles Button2.Click
        Dim str As String
        ToolTip1.Active = True
        ' Explains the AziendeOrdini format: "*" for every company, empty for none, or a
        ' comma-separated list of quoted codes.
        str = "Indicare * se l'utente ha accesso agli ordini di tutte le aziende" & vbCrLf
        str &= "Lasciare il campo vuoto se non ha accesso agli ordini di nessuna azienda" & vbCrLf & vbCrLf
        str &= "Se l'utente ha accesso solo ad alcune aziende elencarle fra apici (') e separate da virgola (per esempio 'AB', 'CD', 'EF')" & vbCrLf & "  - Attenzione! Non mettere la virgola dopo l'ultima azienda!  -"
        ' The tip is drawn 200 pixels left of the button and about half a TextBox4 height down.
        ' Button2_Leave deactivates the tooltip again.
        ToolTip1.Show(str, sender, New Point(-200, TextBox4.Height - (TextBox4.Height / 2)))
    End Sub
    Private Sub Button2_Leave(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles Button2.Leave
        ToolTip1.Active = False
    End Sub
    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles TextBox1.TextChanged

    End Sub

    ''' <summary>
    ''' CheckBox1 and CheckBox14 clear each other on click, so at most one of them stays ticked.
    ''' </summary>
    Private Sub CheckBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.Click
        CheckBox14.Checked = False
    End Sub

    Private Sub CheckBox14_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox14.Click
        CheckBox1.Checked = False
    End Sub

    Private Sub CheckBox10_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox10.CheckedChanged

    End Sub
End Class
