' Designer of Frm_Scadenze ("Gestione Scadenze"). The original designer file was missing from the first commit;
' this one was written from the controls that Frm_Scadenze.vb, Frm_Scadenze.Operazioni.vb and
' Frm_Scadenze.Comandi.vb use. The fields ComboBoxAziende, Scadenza, TextBoxFornitore, Rinnovato,
' ContrattoChiuso, GG_Preavviso, Button2, ListBox1, ComboBox1-4, RadioButton4-5, NumericUpDown1, CheckBox2-3,
' TextBoxImporto, StatusBar1, ListView1 and TxtCerca are declared in Frm_Scadenze.Comandi.vb and are only
' created here. No .resx: no images, no ApplyResources.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_Scadenze
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.StatusBar1 = New System.Windows.Forms.StatusBar()
        Me.Logica = New System.Windows.Forms.StatusBarPanel()
        Me.Vuoto = New System.Windows.Forms.StatusBarPanel()
        Me.INS = New System.Windows.Forms.StatusBarPanel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TxtCerca = New System.Windows.Forms.TextBox()
        Me.CmdNuovo = New System.Windows.Forms.Button()
        Me.CmdFine = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ComboBox2 = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ComboBox3 = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.RadioButton4 = New System.Windows.Forms.RadioButton()
        Me.RadioButton5 = New System.Windows.Forms.RadioButton()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.ComboBox4 = New System.Windows.Forms.ComboBox()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.ComboBox5 = New System.Windows.Forms.ComboBox()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.Button11 = New System.Windows.Forms.Button()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.ComboBoxAziende = New System.Windows.Forms.ComboBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.TextBoxTipoContratto = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.TextBoxFornitore = New System.Windows.Forms.TextBox()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.TextBoxOggetto = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.TextBoxDataContratto = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.TextBoxImporto = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Scadenza = New System.Windows.Forms.DateTimePicker()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.GG_Preavviso = New System.Windows.Forms.TextBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.ComboBoxUffici = New System.Windows.Forms.ComboBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.Rinnovato = New System.Windows.Forms.CheckBox()
        Me.ContrattoChiuso = New System.Windows.Forms.CheckBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.TextBoxNote = New System.Windows.Forms.TextBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Grd1 = New BaiqiSoft.GridControl.MstGrid()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.CmdCancellaPDF = New System.Windows.Forms.Button()
        Me.CmdCancella = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.CmdStampa = New System.Windows.Forms.Button()
        Me.CmdNoteTesoreria = New System.Windows.Forms.Button()
        Me.CmdRinuncia = New System.Windows.Forms.Button()
        Me.CmdRegistra = New System.Windows.Forms.Button()
        CType(Me.Logica, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Vuoto, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.INS, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.SuspendLayout()
        '
        'StatusBar1
        '
        Me.StatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.Logica, Me.Vuoto, Me.INS})
        Me.StatusBar1.Location = New System.Drawing.Point(0, 599)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.ShowPanels = True
        Me.StatusBar1.Size = New System.Drawing.Size(979, 22)
        Me.StatusBar1.TabIndex = 0
        '
        'Logica
        '
        Me.Logica.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.Logica.MinWidth = 200
        Me.Logica.Name = "Logica"
        '
        'Vuoto
        '
        Me.Vuoto.Name = "Vuoto"
        Me.Vuoto.Width = 220
        '
        'INS
        '
        Me.INS.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.INS.MinWidth = 50
        Me.INS.Name = "INS"
        Me.INS.Width = 50
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ListView1)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.TxtCerca)
        Me.GroupBox1.Controls.Add(Me.CmdNuovo)
        Me.GroupBox1.Controls.Add(Me.CmdFine)
        Me.GroupBox1.Controls.Add(Me.GroupBox3)
        Me.GroupBox1.Controls.Add(Me.GroupBox5)
        Me.GroupBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(963, 585)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Elenco contratti"
        '
        'ListView1
        '
        Me.ListView1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListView1.FullRowSelect = True
        Me.ListView1.GridLines = True
        Me.ListView1.HideSelection = False
        Me.ListView1.Location = New System.Drawing.Point(8, 18)
        Me.ListView1.MultiSelect = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(632, 525)
        Me.ListView1.TabIndex = 0
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.Location = New System.Drawing.Point(8, 554)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(78, 20)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Codice (F4)"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TxtCerca
        '
        Me.TxtCerca.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TxtCerca.Location = New System.Drawing.Point(88, 554)
        Me.TxtCerca.Name = "TxtCerca"
        Me.TxtCerca.Size = New System.Drawing.Size(100, 20)
        Me.TxtCerca.TabIndex = 2
        '
        'CmdNuovo
        '
        Me.CmdNuovo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmdNuovo.Location = New System.Drawing.Point(450, 551)
        Me.CmdNuovo.Name = "CmdNuovo"
        Me.CmdNuovo.Size = New System.Drawing.Size(92, 26)
        Me.CmdNuovo.TabIndex = 3
        Me.CmdNuovo.Text = "Nuovo (F5)"
        Me.CmdNuovo.UseVisualStyleBackColor = True
        '
        'CmdFine
        '
        Me.CmdFine.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmdFine.Location = New System.Drawing.Point(548, 551)
        Me.CmdFine.Name = "CmdFine"
        Me.CmdFine.Size = New System.Drawing.Size(92, 26)
        Me.CmdFine.TabIndex = 4
        Me.CmdFine.Text = "Fine (F10)"
        Me.CmdFine.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Controls.Add(Me.ComboBox1)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.ComboBox2)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.ComboBox3)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.TextBox1)
        Me.GroupBox3.Controls.Add(Me.Label27)
        Me.GroupBox3.Controls.Add(Me.RadioButton4)
        Me.GroupBox3.Controls.Add(Me.RadioButton5)
        Me.GroupBox3.Controls.Add(Me.RadioButton3)
        Me.GroupBox3.Controls.Add(Me.Button4)
        Me.GroupBox3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Location = New System.Drawing.Point(648, 12)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(307, 190)
        Me.GroupBox3.TabIndex = 5
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Filtri"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 21)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(88, 18)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Società"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ComboBox1
        '
        Me.ComboBox1.Location = New System.Drawing.Point(98, 20)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(201, 21)
        Me.ComboBox1.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 47)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(88, 18)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Tipo contratto"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ComboBox2
        '
        Me.ComboBox2.Location = New System.Drawing.Point(98, 46)
        Me.ComboBox2.Name = "ComboBox2"
        Me.ComboBox2.Size = New System.Drawing.Size(201, 21)
        Me.ComboBox2.TabIndex = 3
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 73)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(88, 18)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Soggetto"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ComboBox3
        '
        Me.ComboBox3.Location = New System.Drawing.Point(98, 72)
        Me.ComboBox3.Name = "ComboBox3"
        Me.ComboBox3.Size = New System.Drawing.Size(201, 21)
        Me.ComboBox3.TabIndex = 5
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(8, 99)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(88, 18)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "Oggetto"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(98, 98)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(201, 20)
        Me.TextBox1.TabIndex = 7
        '
        'Label27
        '
        Me.Label27.Location = New System.Drawing.Point(8, 125)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(88, 18)
        Me.Label27.TabIndex = 8
        Me.Label27.Text = "Attivi / Passivi"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'RadioButton4
        '
        Me.RadioButton4.Location = New System.Drawing.Point(98, 124)
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.Size = New System.Drawing.Size(62, 20)
        Me.RadioButton4.TabIndex = 9
        Me.RadioButton4.Text = "Attivi"
        '
        'RadioButton5
        '
        Me.RadioButton5.Location = New System.Drawing.Point(162, 124)
        Me.RadioButton5.Name = "RadioButton5"
        Me.RadioButton5.Size = New System.Drawing.Size(70, 20)
        Me.RadioButton5.TabIndex = 10
        Me.RadioButton5.Text = "Passivi"
        '
        'RadioButton3
        '
        Me.RadioButton3.Checked = True
        Me.RadioButton3.Location = New System.Drawing.Point(234, 124)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(65, 20)
        Me.RadioButton3.TabIndex = 11
        Me.RadioButton3.Text = "Tutti"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(98, 152)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(201, 28)
        Me.Button4.TabIndex = 12
        Me.Button4.Text = "Filtra / Aggiorna elenco"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Label8)
        Me.GroupBox5.Controls.Add(Me.NumericUpDown1)
        Me.GroupBox5.Controls.Add(Me.Label10)
        Me.GroupBox5.Controls.Add(Me.ComboBox4)
        Me.GroupBox5.Controls.Add(Me.CheckBox3)
        Me.GroupBox5.Controls.Add(Me.CheckBox2)
        Me.GroupBox5.Controls.Add(Me.Button6)
        Me.GroupBox5.Controls.Add(Me.Button7)
        Me.GroupBox5.Controls.Add(Me.Label14)
        Me.GroupBox5.Controls.Add(Me.ComboBox5)
        Me.GroupBox5.Controls.Add(Me.Button8)
        Me.GroupBox5.Controls.Add(Me.Label15)
        Me.GroupBox5.Controls.Add(Me.Button10)
        Me.GroupBox5.Controls.Add(Me.Button11)
        Me.GroupBox5.Controls.Add(Me.Button12)
        Me.GroupBox5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox5.Location = New System.Drawing.Point(648, 206)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(307, 326)
        Me.GroupBox5.TabIndex = 6
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Stampe e riepiloghi"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(8, 21)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(40, 18)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "Anno"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'NumericUpDown1
        '
        Me.NumericUpDown1.Location = New System.Drawing.Point(50, 20)
        Me.NumericUpDown1.Maximum = New Decimal(New Integer() {2100, 0, 0, 0})
        Me.NumericUpDown1.Minimum = New Decimal(New Integer() {1900, 0, 0, 0})
        Me.NumericUpDown1.Name = "NumericUpDown1"
        Me.NumericUpDown1.Size = New System.Drawing.Size(66, 20)
        Me.NumericUpDown1.TabIndex = 1
        Me.NumericUpDown1.Value = New Decimal(New Integer() {2000, 0, 0, 0})
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(124, 21)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(40, 18)
        Me.Label10.TabIndex = 2
        Me.Label10.Text = "Mese"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ComboBox4
        '
        Me.ComboBox4.Items.AddRange(New Object() {"Gennaio", "Febbraio", "Marzo", "Aprile", "Maggio", "Giugno", "Luglio", "Agosto", "Settembre", "Ottobre", "Novembre", "Dicembre"})
        Me.ComboBox4.Location = New System.Drawing.Point(166, 20)
        Me.ComboBox4.MaxDropDownItems = 12
        Me.ComboBox4.Name = "ComboBox4"
        Me.ComboBox4.Size = New System.Drawing.Size(133, 21)
        Me.ComboBox4.TabIndex = 3
        '
        'CheckBox3
        '
        Me.CheckBox3.Location = New System.Drawing.Point(8, 46)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(291, 20)
        Me.CheckBox3.TabIndex = 4
        Me.CheckBox3.Text = "Tutte le scadenze (nessun periodo)"
        '
        'CheckBox2
        '
        Me.CheckBox2.Location = New System.Drawing.Point(8, 67)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(291, 20)
        Me.CheckBox2.TabIndex = 5
        Me.CheckBox2.Text = "Solo contratti con rinnovo automatico"
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(8, 90)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(291, 26)
        Me.Button6.TabIndex = 6
        Me.Button6.Text = "Stampa elenco preavvisi"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(8, 118)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(291, 26)
        Me.Button7.TabIndex = 7
        Me.Button7.Text = "Stampa elenco con note tesoreria"
        Me.Button7.UseVisualStyleBackColor = True
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(8, 153)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(88, 18)
        Me.Label14.TabIndex = 8
        Me.Label14.Text = "Tipo polizza"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ComboBox5
        '
        Me.ComboBox5.Location = New System.Drawing.Point(98, 152)
        Me.ComboBox5.Name = "ComboBox5"
        Me.ComboBox5.Size = New System.Drawing.Size(201, 21)
        Me.ComboBox5.TabIndex = 9
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(8, 177)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(291, 26)
        Me.Button8.TabIndex = 10
        Me.Button8.Text = "Stampa elenco polizze"
        Me.Button8.UseVisualStyleBackColor = True
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(8, 212)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(291, 18)
        Me.Label15.TabIndex = 11
        Me.Label15.Text = "Riepiloghi a video (F5 = esporta in Excel)"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Button10
        '
        Me.Button10.Location = New System.Drawing.Point(8, 232)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(291, 26)
        Me.Button10.TabIndex = 12
        Me.Button10.Text = "Riepilogo finanziario"
        Me.Button10.UseVisualStyleBackColor = True
        '
        'Button11
        '
        Me.Button11.Location = New System.Drawing.Point(8, 260)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(291, 26)
        Me.Button11.TabIndex = 13
        Me.Button11.Text = "Riepilogo polizze in essere"
        Me.Button11.UseVisualStyleBackColor = True
        '
        'Button12
        '
        Me.Button12.Location = New System.Drawing.Point(8, 288)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(291, 26)
        Me.Button12.TabIndex = 14
        Me.Button12.Text = "Calendario avvisi"
        Me.Button12.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.GroupBox2)
        Me.GroupBox4.Controls.Add(Me.GroupBox6)
        Me.GroupBox4.Controls.Add(Me.CmdCancella)
        Me.GroupBox4.Controls.Add(Me.Button5)
        Me.GroupBox4.Controls.Add(Me.CmdStampa)
        Me.GroupBox4.Controls.Add(Me.CmdNoteTesoreria)
        Me.GroupBox4.Controls.Add(Me.CmdRinuncia)
        Me.GroupBox4.Controls.Add(Me.CmdRegistra)
        Me.GroupBox4.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(963, 552)
        Me.GroupBox4.TabIndex = 2
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Scheda contratto"
        Me.GroupBox4.Visible = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label16)
        Me.GroupBox2.Controls.Add(Me.ComboBoxAziende)
        Me.GroupBox2.Controls.Add(Me.Label17)
        Me.GroupBox2.Controls.Add(Me.TextBoxTipoContratto)
        Me.GroupBox2.Controls.Add(Me.Button1)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.RadioButton1)
        Me.GroupBox2.Controls.Add(Me.RadioButton2)
        Me.GroupBox2.Controls.Add(Me.Label18)
        Me.GroupBox2.Controls.Add(Me.TextBoxFornitore)
        Me.GroupBox2.Controls.Add(Me.Button3)
        Me.GroupBox2.Controls.Add(Me.Label28)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Controls.Add(Me.Label19)
        Me.GroupBox2.Controls.Add(Me.TextBoxOggetto)
        Me.GroupBox2.Controls.Add(Me.Label20)
        Me.GroupBox2.Controls.Add(Me.TextBoxDataContratto)
        Me.GroupBox2.Controls.Add(Me.Label21)
        Me.GroupBox2.Controls.Add(Me.TextBoxImporto)
        Me.GroupBox2.Controls.Add(Me.Label22)
        Me.GroupBox2.Controls.Add(Me.Scadenza)
        Me.GroupBox2.Controls.Add(Me.Label23)
        Me.GroupBox2.Controls.Add(Me.GG_Preavviso)
        Me.GroupBox2.Controls.Add(Me.Label24)
        Me.GroupBox2.Controls.Add(Me.ComboBoxUffici)
        Me.GroupBox2.Controls.Add(Me.CheckBox1)
        Me.GroupBox2.Controls.Add(Me.Rinnovato)
        Me.GroupBox2.Controls.Add(Me.ContrattoChiuso)
        Me.GroupBox2.Controls.Add(Me.Label25)
        Me.GroupBox2.Controls.Add(Me.TextBoxNote)
        Me.GroupBox2.Controls.Add(Me.Label26)
        Me.GroupBox2.Controls.Add(Me.Grd1)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 14)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(700, 494)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Dati contratto"
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(10, 23)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(112, 18)
        Me.Label16.TabIndex = 0
        Me.Label16.Text = "Società"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ComboBoxAziende
        '
        Me.ComboBoxAziende.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxAziende.Location = New System.Drawing.Point(126, 22)
        Me.ComboBoxAziende.Name = "ComboBoxAziende"
        Me.ComboBoxAziende.Size = New System.Drawing.Size(264, 21)
        Me.ComboBoxAziende.TabIndex = 1
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(10, 50)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(112, 18)
        Me.Label17.TabIndex = 2
        Me.Label17.Text = "Tipo contratto"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBoxTipoContratto
        '
        Me.TextBoxTipoContratto.Location = New System.Drawing.Point(126, 49)
        Me.TextBoxTipoContratto.Name = "TextBoxTipoContratto"
        Me.TextBoxTipoContratto.Size = New System.Drawing.Size(50, 20)
        Me.TextBoxTipoContratto.TabIndex = 3
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(179, 48)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(28, 22)
        Me.Button1.TabIndex = 4
        Me.Button1.Text = "..."
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoEllipsis = True
        Me.Label1.Location = New System.Drawing.Point(211, 50)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(179, 18)
        Me.Label1.TabIndex = 5
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(10, 76)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(112, 18)
        Me.Label9.TabIndex = 6
        Me.Label9.Text = "Cliente / Fornitore"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'RadioButton1
        '
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Location = New System.Drawing.Point(126, 75)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(72, 20)
        Me.RadioButton1.TabIndex = 7
        Me.RadioButton1.Text = "Cliente"
        '
        'RadioButton2
        '
        Me.RadioButton2.Location = New System.Drawing.Point(200, 75)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(80, 20)
        Me.RadioButton2.TabIndex = 8
        Me.RadioButton2.Text = "Fornitore"
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(10, 102)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(112, 18)
        Me.Label18.TabIndex = 9
        Me.Label18.Text = "Codice soggetto"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBoxFornitore
        '
        Me.TextBoxFornitore.Location = New System.Drawing.Point(126, 101)
        Me.TextBoxFornitore.Name = "TextBoxFornitore"
        Me.TextBoxFornitore.Size = New System.Drawing.Size(90, 20)
        Me.TextBoxFornitore.TabIndex = 10
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(219, 100)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(28, 22)
        Me.Button3.TabIndex = 11
        Me.Button3.Text = "..."
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Label28
        '
        Me.Label28.Location = New System.Drawing.Point(10, 126)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(112, 18)
        Me.Label28.TabIndex = 12
        Me.Label28.Text = "Ragione sociale"
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label7
        '
        Me.Label7.AutoEllipsis = True
        Me.Label7.ForeColor = System.Drawing.Color.Navy
        Me.Label7.Location = New System.Drawing.Point(126, 126)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(264, 18)
        Me.Label7.TabIndex = 13
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label11
        '
        Me.Label11.AutoEllipsis = True
        Me.Label11.Location = New System.Drawing.Point(126, 146)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(264, 18)
        Me.Label11.TabIndex = 14
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label12
        '
        Me.Label12.AutoEllipsis = True
        Me.Label12.Location = New System.Drawing.Point(126, 166)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(264, 18)
        Me.Label12.TabIndex = 15
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label13
        '
        Me.Label13.AutoEllipsis = True
        Me.Label13.Location = New System.Drawing.Point(126, 186)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(264, 18)
        Me.Label13.TabIndex = 16
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(10, 213)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(112, 18)
        Me.Label19.TabIndex = 17
        Me.Label19.Text = "Oggetto"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBoxOggetto
        '
        Me.TextBoxOggetto.Location = New System.Drawing.Point(126, 212)
        Me.TextBoxOggetto.Name = "TextBoxOggetto"
        Me.TextBoxOggetto.Size = New System.Drawing.Size(264, 20)
        Me.TextBoxOggetto.TabIndex = 18
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(10, 240)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(112, 18)
        Me.Label20.TabIndex = 19
        Me.Label20.Text = "Data contratto"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBoxDataContratto
        '
        Me.TextBoxDataContratto.Location = New System.Drawing.Point(126, 239)
        Me.TextBoxDataContratto.Name = "TextBoxDataContratto"
        Me.TextBoxDataContratto.Size = New System.Drawing.Size(80, 20)
        Me.TextBoxDataContratto.TabIndex = 20
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(212, 240)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(54, 18)
        Me.Label21.TabIndex = 21
        Me.Label21.Text = "Importo"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBoxImporto
        '
        Me.TextBoxImporto.Location = New System.Drawing.Point(268, 239)
        Me.TextBoxImporto.Name = "TextBoxImporto"
        Me.TextBoxImporto.Size = New System.Drawing.Size(122, 20)
        Me.TextBoxImporto.TabIndex = 22
        Me.TextBoxImporto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(10, 267)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(112, 18)
        Me.Label22.TabIndex = 23
        Me.Label22.Text = "Scadenza"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Scadenza
        '
        Me.Scadenza.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.Scadenza.Location = New System.Drawing.Point(126, 266)
        Me.Scadenza.Name = "Scadenza"
        Me.Scadenza.Size = New System.Drawing.Size(100, 20)
        Me.Scadenza.TabIndex = 24
        '
        'Label23
        '
        Me.Label23.Location = New System.Drawing.Point(232, 267)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(84, 18)
        Me.Label23.TabIndex = 25
        Me.Label23.Text = "GG preavviso"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GG_Preavviso
        '
        Me.GG_Preavviso.Location = New System.Drawing.Point(318, 266)
        Me.GG_Preavviso.Name = "GG_Preavviso"
        Me.GG_Preavviso.Size = New System.Drawing.Size(72, 20)
        Me.GG_Preavviso.TabIndex = 26
        Me.GG_Preavviso.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label24
        '
        Me.Label24.Location = New System.Drawing.Point(10, 294)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(112, 18)
        Me.Label24.TabIndex = 27
        Me.Label24.Text = "Ufficio competente"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ComboBoxUffici
        '
        Me.ComboBoxUffici.Location = New System.Drawing.Point(126, 293)
        Me.ComboBoxUffici.Name = "ComboBoxUffici"
        Me.ComboBoxUffici.Size = New System.Drawing.Size(264, 21)
        Me.ComboBoxUffici.TabIndex = 28
        '
        'CheckBox1
        '
        Me.CheckBox1.Location = New System.Drawing.Point(126, 320)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(264, 20)
        Me.CheckBox1.TabIndex = 29
        Me.CheckBox1.Text = "Senza scadenza"
        '
        'Rinnovato
        '
        Me.Rinnovato.Location = New System.Drawing.Point(126, 342)
        Me.Rinnovato.Name = "Rinnovato"
        Me.Rinnovato.Size = New System.Drawing.Size(264, 20)
        Me.Rinnovato.TabIndex = 30
        Me.Rinnovato.Text = "Rinnovato / in trattativa"
        '
        'ContrattoChiuso
        '
        Me.ContrattoChiuso.Location = New System.Drawing.Point(126, 364)
        Me.ContrattoChiuso.Name = "ContrattoChiuso"
        Me.ContrattoChiuso.Size = New System.Drawing.Size(264, 20)
        Me.ContrattoChiuso.TabIndex = 31
        Me.ContrattoChiuso.Text = "Contratto chiuso"
        '
        'Label25
        '
        Me.Label25.Location = New System.Drawing.Point(10, 391)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(112, 18)
        Me.Label25.TabIndex = 32
        Me.Label25.Text = "Note"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBoxNote
        '
        Me.TextBoxNote.Location = New System.Drawing.Point(126, 390)
        Me.TextBoxNote.Multiline = True
        Me.TextBoxNote.Name = "TextBoxNote"
        Me.TextBoxNote.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBoxNote.Size = New System.Drawing.Size(264, 92)
        Me.TextBoxNote.TabIndex = 33
        '
        'Label26
        '
        Me.Label26.Location = New System.Drawing.Point(404, 23)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(286, 18)
        Me.Label26.TabIndex = 34
        Me.Label26.Text = "Ulteriori dettagli"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Grd1
        '
        Me.Grd1.ColCount = 2
        Me.Grd1.FixedCols = 0
        Me.Grd1.FocusRect = BaiqiSoft.GridControl.FocusRectMode.None
        Me.Grd1.Location = New System.Drawing.Point(404, 44)
        Me.Grd1.Name = "Grd1"
        Me.Grd1.RowCount = 30
        Me.Grd1.Size = New System.Drawing.Size(286, 438)
        Me.Grd1.TabIndex = 35
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.ListBox1)
        Me.GroupBox6.Controls.Add(Me.Button2)
        Me.GroupBox6.Controls.Add(Me.Button9)
        Me.GroupBox6.Controls.Add(Me.CmdCancellaPDF)
        Me.GroupBox6.Location = New System.Drawing.Point(716, 14)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(239, 494)
        Me.GroupBox6.TabIndex = 1
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Allegati PDF"
        '
        'ListBox1
        '
        Me.ListBox1.HorizontalScrollbar = True
        Me.ListBox1.IntegralHeight = False
        Me.ListBox1.Location = New System.Drawing.Point(8, 20)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(223, 368)
        Me.ListBox1.TabIndex = 0
        '
        'Button2
        '
        Me.Button2.Enabled = False
        Me.Button2.Location = New System.Drawing.Point(8, 396)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(223, 28)
        Me.Button2.TabIndex = 1
        Me.Button2.Text = "Importa PDF"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(8, 428)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(223, 28)
        Me.Button9.TabIndex = 2
        Me.Button9.Text = "Esporta PDF"
        Me.Button9.UseVisualStyleBackColor = True
        '
        'CmdCancellaPDF
        '
        Me.CmdCancellaPDF.Location = New System.Drawing.Point(8, 460)
        Me.CmdCancellaPDF.Name = "CmdCancellaPDF"
        Me.CmdCancellaPDF.Size = New System.Drawing.Size(223, 28)
        Me.CmdCancellaPDF.TabIndex = 3
        Me.CmdCancellaPDF.Text = "Cancella PDF"
        Me.CmdCancellaPDF.UseVisualStyleBackColor = True
        '
        'CmdCancella
        '
        Me.CmdCancella.Location = New System.Drawing.Point(8, 516)
        Me.CmdCancella.Name = "CmdCancella"
        Me.CmdCancella.Size = New System.Drawing.Size(100, 28)
        Me.CmdCancella.TabIndex = 2
        Me.CmdCancella.Text = "Cancella (F3)"
        Me.CmdCancella.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(112, 516)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(100, 28)
        Me.Button5.TabIndex = 3
        Me.Button5.Text = "Duplica"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'CmdStampa
        '
        Me.CmdStampa.Location = New System.Drawing.Point(216, 516)
        Me.CmdStampa.Name = "CmdStampa"
        Me.CmdStampa.Size = New System.Drawing.Size(100, 28)
        Me.CmdStampa.TabIndex = 4
        Me.CmdStampa.Text = "Stampa scheda"
        Me.CmdStampa.UseVisualStyleBackColor = True
        Me.CmdStampa.Visible = False
        '
        'CmdNoteTesoreria
        '
        Me.CmdNoteTesoreria.Location = New System.Drawing.Point(320, 516)
        Me.CmdNoteTesoreria.Name = "CmdNoteTesoreria"
        Me.CmdNoteTesoreria.Size = New System.Drawing.Size(100, 28)
        Me.CmdNoteTesoreria.TabIndex = 5
        Me.CmdNoteTesoreria.Text = "Note tesoreria"
        Me.CmdNoteTesoreria.UseVisualStyleBackColor = True
        Me.CmdNoteTesoreria.Visible = False
        '
        'CmdRinuncia
        '
        Me.CmdRinuncia.Location = New System.Drawing.Point(504, 516)
        Me.CmdRinuncia.Name = "CmdRinuncia"
        Me.CmdRinuncia.Size = New System.Drawing.Size(100, 28)
        Me.CmdRinuncia.TabIndex = 6
        Me.CmdRinuncia.Text = "Rinuncia (F7)"
        Me.CmdRinuncia.UseVisualStyleBackColor = True
        '
        'CmdRegistra
        '
        Me.CmdRegistra.Location = New System.Drawing.Point(608, 516)
        Me.CmdRegistra.Name = "CmdRegistra"
        Me.CmdRegistra.Size = New System.Drawing.Size(100, 28)
        Me.CmdRegistra.TabIndex = 7
        Me.CmdRegistra.Text = "Registra (F9)"
        Me.CmdRegistra.UseVisualStyleBackColor = True
        '
        'Frm_Scadenze
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(979, 621)
        Me.Controls.Add(Me.StatusBar1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox4)
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(995, 627)
        Me.Name = "Frm_Scadenze"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Gestione Scadenze"
        CType(Me.Logica, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Vuoto, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.INS, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Logica As System.Windows.Forms.StatusBarPanel
    Friend WithEvents Vuoto As System.Windows.Forms.StatusBarPanel
    Friend WithEvents INS As System.Windows.Forms.StatusBarPanel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CmdNuovo As System.Windows.Forms.Button
    Friend WithEvents CmdFine As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents Button12 As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents TextBoxTipoContratto As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents TextBoxOggetto As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents TextBoxDataContratto As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxUffici As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents TextBoxNote As System.Windows.Forms.TextBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Grd1 As BaiqiSoft.GridControl.MstGrid
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents CmdCancellaPDF As System.Windows.Forms.Button
    Friend WithEvents CmdCancella As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents CmdStampa As System.Windows.Forms.Button
    Friend WithEvents CmdNoteTesoreria As System.Windows.Forms.Button
    Friend WithEvents CmdRinuncia As System.Windows.Forms.Button
    Friend WithEvents CmdRegistra As System.Windows.Forms.Button
End Class
