Imports System.Windows.Forms

Partial Class FrmMDI
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmMDI))
        Me.StatusBar1 = New System.Windows.Forms.StatusBar()
        Me.Logica = New System.Windows.Forms.StatusBarPanel()
        Me.Vuoto = New System.Windows.Forms.StatusBarPanel()
        Me.INS = New System.Windows.Forms.StatusBarPanel()
        Me.Descrizione = New System.Windows.Forms.StatusBarPanel()
        Me.ProgressBar = New System.Windows.Forms.StatusBarPanel()
        Me.ToolBar1 = New System.Windows.Forms.ToolBar()
        Me.ToolBarButton7 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton4 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton6 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton8 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton2 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton5 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton3 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton9 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton10 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton11 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton12 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton13 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton14 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton15 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton1 = New System.Windows.Forms.ToolBarButton()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.MenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem13 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem16 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem5 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuItem48 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem33 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem56 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem58 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuItem14 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem53 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem54 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem35 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem59 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuItem66 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem46 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem74 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuItem75 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem76 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ImportaDatiDaContabilitàToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.EliminaUnelaborazioneToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ArchiviazioneStoricaDeiDatiCASHFLOWECreazioneFileExcelConIDettagliToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SOLOArchiviazioneSuExcelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ElencoScritturePrimanotaDaRiclassificareMAGOToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ListaClientiSenzaGruppoCommessaScritturePrimanotaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ListaPartiteIncompleteGruppoEoCommessaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ElencoScritturePrimaNotaMAGOConCommessaErrataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ElencoPartiteBloccateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ElencoPartiteAperteDalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ElencoPartiteSenzaPrimanotaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.GestioneRegistrazioniPrevisionaliDiFineMeseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ListaRigheIncompleteDaPartitariToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ListaRigheIncompleteBCORicalcolatoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ElencoRigheBCOPriveDiGruppoOCommessaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ElencoPartiteMAGOConCommessaErrataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ElencoFattureSenzaRiferimentiPagamentoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem42 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.GesationeAccontiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem70 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem71 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem72 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuItem73 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem11 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem12 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TestMailToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.Logica, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Vuoto, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.INS, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Descrizione, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProgressBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(0, 595)
        Me.StatusBar1.Margin = New System.Windows.Forms.Padding(2)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.Logica, Me.Vuoto, Me.INS, Me.Descrizione, Me.ProgressBar})
        Me.StatusBar1.ShowPanels = True
        Me.StatusBar1.Size = New System.Drawing.Size(1329, 15)
        Me.StatusBar1.TabIndex = 11
        Me.StatusBar1.Text = "StatusBar1"
        '
        'Logica
        '
        Me.Logica.MinWidth = 100
        Me.Logica.Name = "Logica"
        Me.Logica.Text = "  © www.tellavan.it"
        Me.Logica.Width = 150
        '
        'Vuoto
        '
        Me.Vuoto.Name = "Vuoto"
        Me.Vuoto.Text = "Rel. ........"
        '
        'INS
        '
        Me.INS.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.INS.MinWidth = 50
        Me.INS.Name = "INS"
        Me.INS.Width = 50
        '
        'Descrizione
        '
        Me.Descrizione.Name = "Descrizione"
        Me.Descrizione.Width = 300
        '
        'ProgressBar
        '
        Me.ProgressBar.Alignment = System.Windows.Forms.HorizontalAlignment.Right
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Width = 203
        '
        'ToolBar1
        '
        Me.ToolBar1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.ToolBarButton7, Me.ToolBarButton4, Me.ToolBarButton6, Me.ToolBarButton8, Me.ToolBarButton2, Me.ToolBarButton5, Me.ToolBarButton3, Me.ToolBarButton9, Me.ToolBarButton10, Me.ToolBarButton11, Me.ToolBarButton12, Me.ToolBarButton13, Me.ToolBarButton14, Me.ToolBarButton15, Me.ToolBarButton1})
        Me.ToolBar1.ButtonSize = New System.Drawing.Size(32, 32)
        Me.ToolBar1.DropDownArrows = True
        Me.ToolBar1.ImageList = Me.ImageList1
        Me.ToolBar1.Location = New System.Drawing.Point(0, 24)
        Me.ToolBar1.Margin = New System.Windows.Forms.Padding(2)
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.ShowToolTips = True
        Me.ToolBar1.Size = New System.Drawing.Size(1329, 59)
        Me.ToolBar1.TabIndex = 13
        Me.ToolBar1.Visible = False
        '
        'ToolBarButton7
        '
        Me.ToolBarButton7.Name = "ToolBarButton7"
        Me.ToolBarButton7.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ToolBarButton4
        '
        Me.ToolBarButton4.ImageIndex = 12
        Me.ToolBarButton4.Name = "ToolBarButton4"
        Me.ToolBarButton4.Tag = "Cashflow"
        Me.ToolBarButton4.Text = "Cashflow"
        Me.ToolBarButton4.ToolTipText = "Cashflow"
        Me.ToolBarButton4.Visible = False
        '
        'ToolBarButton6
        '
        Me.ToolBarButton6.ImageIndex = 14
        Me.ToolBarButton6.Name = "ToolBarButton6"
        Me.ToolBarButton6.Tag = "ChgPassword"
        Me.ToolBarButton6.Text = "Cambia password"
        Me.ToolBarButton6.ToolTipText = "ChgPassword"
        '
        'ToolBarButton8
        '
        Me.ToolBarButton8.Name = "ToolBarButton8"
        Me.ToolBarButton8.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ToolBarButton2
        '
        Me.ToolBarButton2.ImageIndex = 16
        Me.ToolBarButton2.Name = "ToolBarButton2"
        Me.ToolBarButton2.Tag = "AggiornaProgramma"
        Me.ToolBarButton2.Text = "Aggiorna"
        Me.ToolBarButton2.ToolTipText = "Aggiorna programma"
        '
        'ToolBarButton5
        '
        Me.ToolBarButton5.Name = "ToolBarButton5"
        Me.ToolBarButton5.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.ToolBarButton5.Visible = False
        '
        'ToolBarButton3
        '
        Me.ToolBarButton3.Name = "ToolBarButton3"
        Me.ToolBarButton3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ToolBarButton9
        '
        Me.ToolBarButton9.Name = "ToolBarButton9"
        Me.ToolBarButton9.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ToolBarButton10
        '
        Me.ToolBarButton10.Name = "ToolBarButton10"
        Me.ToolBarButton10.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ToolBarButton11
        '
        Me.ToolBarButton11.Name = "ToolBarButton11"
        Me.ToolBarButton11.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ToolBarButton12
        '
        Me.ToolBarButton12.Name = "ToolBarButton12"
        Me.ToolBarButton12.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ToolBarButton13
        '
        Me.ToolBarButton13.Name = "ToolBarButton13"
        Me.ToolBarButton13.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ToolBarButton14
        '
        Me.ToolBarButton14.ImageIndex = 15
        Me.ToolBarButton14.Name = "ToolBarButton14"
        Me.ToolBarButton14.Tag = "Cantieri"
        Me.ToolBarButton14.Text = "Cantieri"
        Me.ToolBarButton14.Visible = False
        '
        'ToolBarButton15
        '
        Me.ToolBarButton15.Name = "ToolBarButton15"
        Me.ToolBarButton15.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ToolBarButton1
        '
        Me.ToolBarButton1.ImageIndex = 13
        Me.ToolBarButton1.Name = "ToolBarButton1"
        Me.ToolBarButton1.Tag = "Fine"
        Me.ToolBarButton1.Text = "Fine programma"
        Me.ToolBarButton1.ToolTipText = "Fine"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "")
        Me.ImageList1.Images.SetKeyName(4, "")
        Me.ImageList1.Images.SetKeyName(5, "")
        Me.ImageList1.Images.SetKeyName(6, "Shut Down.bmp")
        Me.ImageList1.Images.SetKeyName(7, "car_market.gif")
        Me.ImageList1.Images.SetKeyName(8, "driver.gif")
        Me.ImageList1.Images.SetKeyName(9, "stop.GIF")
        Me.ImageList1.Images.SetKeyName(10, "Shut Down.ico")
        Me.ImageList1.Images.SetKeyName(11, "sales-report.ico")
        Me.ImageList1.Images.SetKeyName(12, "APPS Warn 2.ico")
        Me.ImageList1.Images.SetKeyName(13, "x.ico")
        Me.ImageList1.Images.SetKeyName(14, "person.ico")
        Me.ImageList1.Images.SetKeyName(15, "Be Generic File.ico")
        Me.ImageList1.Images.SetKeyName(16, "BeIDE.ico")
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Label1.Location = New System.Drawing.Point(599, 35)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(39, 13)
        Me.Label1.TabIndex = 19
        Me.Label1.Text = "Label1"
        Me.Label1.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.White
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(1013, 35)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(48, 16)
        Me.Label2.TabIndex = 20
        Me.Label2.Text = "Label2"
        Me.Label2.Visible = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.BackColor = System.Drawing.SystemColors.ControlLight
        Me.ProgressBar1.Location = New System.Drawing.Point(602, 54)
        Me.ProgressBar1.Margin = New System.Windows.Forms.Padding(2)
        Me.ProgressBar1.Maximum = 1000
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(475, 18)
        Me.ProgressBar1.Step = 1
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar1.TabIndex = 21
        Me.ProgressBar1.Visible = False
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 60000
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.LightGray
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.Location = New System.Drawing.Point(1137, 54)
        Me.Button1.Margin = New System.Windows.Forms.Padding(2)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(80, 23)
        Me.Button1.TabIndex = 23
        Me.Button1.Text = "Button1"
        Me.Button1.UseVisualStyleBackColor = False
        Me.Button1.Visible = False
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.RoyalBlue
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(641, 609)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(213, 12)
        Me.Label3.TabIndex = 26
        Me.Label3.Visible = False
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.Color.LightGray
        Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button2.Location = New System.Drawing.Point(1249, 54)
        Me.Button2.Margin = New System.Windows.Forms.Padding(2)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(80, 23)
        Me.Button2.TabIndex = 28
        Me.Button2.TabStop = False
        Me.Button2.Text = "Button2"
        Me.Button2.UseVisualStyleBackColor = False
        Me.Button2.Visible = False
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem1, Me.MenuItem2, Me.ToolStripMenuItem3, Me.MenuItem70, Me.MenuItem11})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1329, 24)
        Me.MenuStrip1.TabIndex = 30
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'MenuItem1
        '
        Me.MenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem13, Me.MenuItem3, Me.MenuItem14, Me.MenuItem53, Me.MenuItem54, Me.MenuItem4})
        Me.MenuItem1.Name = "MenuItem1"
        Me.MenuItem1.Size = New System.Drawing.Size(37, 20)
        Me.MenuItem1.Text = "File"
        '
        'MenuItem13
        '
        Me.MenuItem13.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem16, Me.MenuItem5, Me.MenuItem48, Me.MenuItem33, Me.MenuItem56, Me.MenuItem58})
        Me.MenuItem13.Name = "MenuItem13"
        Me.MenuItem13.Size = New System.Drawing.Size(224, 22)
        Me.MenuItem13.Text = "Tabelle di base"
        '
        'MenuItem16
        '
        Me.MenuItem16.Name = "MenuItem16"
        Me.MenuItem16.Size = New System.Drawing.Size(201, 22)
        Me.MenuItem16.Text = "&Utenti"
        '
        'MenuItem5
        '
        Me.MenuItem5.Name = "MenuItem5"
        Me.MenuItem5.Size = New System.Drawing.Size(198, 6)
        '
        'MenuItem48
        '
        Me.MenuItem48.Name = "MenuItem48"
        Me.MenuItem48.Size = New System.Drawing.Size(201, 22)
        Me.MenuItem48.Text = "Gestione fidi"
        '
        'MenuItem33
        '
        Me.MenuItem33.Name = "MenuItem33"
        Me.MenuItem33.Size = New System.Drawing.Size(201, 22)
        Me.MenuItem33.Text = "Correggi parametri"
        '
        'MenuItem56
        '
        Me.MenuItem56.Name = "MenuItem56"
        Me.MenuItem56.Size = New System.Drawing.Size(201, 22)
        Me.MenuItem56.Text = "Tipi contratto"
        '
        'MenuItem58
        '
        Me.MenuItem58.Name = "MenuItem58"
        Me.MenuItem58.Size = New System.Drawing.Size(201, 22)
        Me.MenuItem58.Text = "Uffici gestione scadenze"
        '
        'MenuItem3
        '
        Me.MenuItem3.Name = "MenuItem3"
        Me.MenuItem3.Size = New System.Drawing.Size(221, 6)
        '
        'MenuItem14
        '
        Me.MenuItem14.Name = "MenuItem14"
        Me.MenuItem14.Size = New System.Drawing.Size(224, 22)
        Me.MenuItem14.Text = "Cambia password"
        '
        'MenuItem53
        '
        Me.MenuItem53.Name = "MenuItem53"
        Me.MenuItem53.Size = New System.Drawing.Size(224, 22)
        Me.MenuItem53.Text = "Aggiornamento programma"
        '
        'MenuItem54
        '
        Me.MenuItem54.Name = "MenuItem54"
        Me.MenuItem54.Size = New System.Drawing.Size(224, 22)
        Me.MenuItem54.Text = "Aggiorna FTP"
        '
        'MenuItem4
        '
        Me.MenuItem4.Name = "MenuItem4"
        Me.MenuItem4.Size = New System.Drawing.Size(224, 22)
        Me.MenuItem4.Text = "&Fine"
        '
        'MenuItem2
        '
        Me.MenuItem2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem35, Me.MenuItem59, Me.MenuItem66, Me.ToolStripMenuItem2, Me.MenuItem46, Me.ToolStripMenuItem1, Me.MenuItem74, Me.MenuItem75, Me.MenuItem76})
        Me.MenuItem2.Name = "MenuItem2"
        Me.MenuItem2.Size = New System.Drawing.Size(94, 20)
        Me.MenuItem2.Text = "Import/Export"
        '
        'MenuItem35
        '
        Me.MenuItem35.Name = "MenuItem35"
        Me.MenuItem35.Size = New System.Drawing.Size(335, 22)
        Me.MenuItem35.Text = "Importa tabella commesse"
        Me.MenuItem35.Visible = False
        '
        'MenuItem59
        '
        Me.MenuItem59.Name = "MenuItem59"
        Me.MenuItem59.Size = New System.Drawing.Size(332, 6)
        '
        'MenuItem66
        '
        Me.MenuItem66.Name = "MenuItem66"
        Me.MenuItem66.Size = New System.Drawing.Size(335, 22)
        Me.MenuItem66.Text = "Mandati di pagamento"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(335, 22)
        Me.ToolStripMenuItem2.Text = "Gestione pagamenti extra (cantieri)"
        Me.ToolStripMenuItem2.Visible = False
        '
        'MenuItem46
        '
        Me.MenuItem46.Name = "MenuItem46"
        Me.MenuItem46.Size = New System.Drawing.Size(335, 22)
        Me.MenuItem46.Text = "Richieste emissione fatture"
        Me.MenuItem46.Visible = False
        '
        'MenuItem74
        '
        Me.MenuItem74.Name = "MenuItem74"
        Me.MenuItem74.Size = New System.Drawing.Size(332, 6)
        '
        'MenuItem75
        '
        Me.MenuItem75.Name = "MenuItem75"
        Me.MenuItem75.Size = New System.Drawing.Size(335, 22)
        Me.MenuItem75.Text = "Importa conti stato patrimoniale"
        Me.MenuItem75.Visible = False
        '
        'MenuItem76
        '
        Me.MenuItem76.Name = "MenuItem76"
        Me.MenuItem76.Size = New System.Drawing.Size(335, 22)
        Me.MenuItem76.Text = "Gestione/riclassifica conti stato patrimoniale"
        Me.MenuItem76.Visible = False
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem4, Me.ToolStripSeparator3, Me.ImportaDatiDaContabilitàToolStripMenuItem, Me.ToolStripSeparator4, Me.ToolStripMenuItem7, Me.ToolStripMenuItem8, Me.EliminaUnelaborazioneToolStripMenuItem, Me.ArchiviazioneStoricaDeiDatiCASHFLOWECreazioneFileExcelConIDettagliToolStripMenuItem, Me.SOLOArchiviazioneSuExcelToolStripMenuItem, Me.ToolStripSeparator1, Me.ElencoScritturePrimanotaDaRiclassificareMAGOToolStripMenuItem, Me.ListaClientiSenzaGruppoCommessaScritturePrimanotaToolStripMenuItem, Me.ListaPartiteIncompleteGruppoEoCommessaToolStripMenuItem, Me.ListaRigheIncompleteDaPartitariToolStripMenuItem, Me.ListaRigheIncompleteBCORicalcolatoToolStripMenuItem, Me.ElencoRigheBCOPriveDiGruppoOCommessaToolStripMenuItem, Me.ElencoScritturePrimaNotaMAGOConCommessaErrataToolStripMenuItem, Me.ElencoPartiteMAGOConCommessaErrataToolStripMenuItem, Me.ElencoPartiteBloccateToolStripMenuItem, Me.ElencoPartiteAperteDalToolStripMenuItem, Me.ElencoPartiteSenzaPrimanotaToolStripMenuItem, Me.ElencoFattureSenzaRiferimentiPagamentoToolStripMenuItem, Me.MenuItem42, Me.ToolStripMenuItem6, Me.ToolStripSeparator2, Me.GestioneRegistrazioniPrevisionaliDiFineMeseToolStripMenuItem, Me.GesationeAccontiToolStripMenuItem})
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(68, 20)
        Me.ToolStripMenuItem3.Text = "Cashflow"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(474, 22)
        Me.ToolStripMenuItem4.Text = "CashFlow"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(471, 6)
        '
        'ImportaDatiDaContabilitàToolStripMenuItem
        '
        Me.ImportaDatiDaContabilitàToolStripMenuItem.Name = "ImportaDatiDaContabilitàToolStripMenuItem"
        Me.ImportaDatiDaContabilitàToolStripMenuItem.Size = New System.Drawing.Size(474, 22)
        Me.ImportaDatiDaContabilitàToolStripMenuItem.Text = "Importa dati da contabilità"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(471, 6)
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(474, 22)
        Me.ToolStripMenuItem7.Text = "Associazione conto/Gruppo"
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Size = New System.Drawing.Size(474, 22)
        Me.ToolStripMenuItem8.Text = "Gestione fidi"
        '
        'EliminaUnelaborazioneToolStripMenuItem
        '
        Me.EliminaUnelaborazioneToolStripMenuItem.Name = "EliminaUnelaborazioneToolStripMenuItem"
        Me.EliminaUnelaborazioneToolStripMenuItem.Size = New System.Drawing.Size(474, 22)
        Me.EliminaUnelaborazioneToolStripMenuItem.Text = "Elimina un'elaborazione"
        '
        'ArchiviazioneStoricaDeiDatiCASHFLOWECreazioneFileExcelConIDettagliToolStripMenuItem
        '
        Me.ArchiviazioneStoricaDeiDatiCASHFLOWECreazioneFileExcelConIDettagliToolStripMenuItem.Name = "ArchiviazioneStoricaDeiDatiCASHFLOWECreazioneFileExcelConIDettagliToolStripMenuItem"
        Me.ArchiviazioneStoricaDeiDatiCASHFLOWECreazioneFileExcelConIDettagliToolStripMenuItem.Size = New System.Drawing.Size(474, 22)
        Me.ArchiviazioneStoricaDeiDatiCASHFLOWECreazioneFileExcelConIDettagliToolStripMenuItem.Text = "Archiviazione storica dei dati CASHFLOW e creazione file Excel con i dettagli"
        '
        'SOLOArchiviazioneSuExcelToolStripMenuItem
        '
        Me.SOLOArchiviazioneSuExcelToolStripMenuItem.Name = "SOLOArchiviazioneSuExcelToolStripMenuItem"
        Me.SOLOArchiviazioneSuExcelToolStripMenuItem.Size = New System.Drawing.Size(474, 22)
        Me.SOLOArchiviazioneSuExcelToolStripMenuItem.Text = "SOLO archiviazione su Excel"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(471, 6)
        '
        'ElencoScritturePrimanotaDaRiclassificareMAGOToolStripMenuItem
        '
        Me.ElencoScritturePrimanotaDaRiclassificareMAGOToolStripMenuItem.Name = "ElencoScritturePrimanotaDaRiclassificareMAGOToolStripMenuItem"
        Me.ElencoScritturePrimanotaDaRiclassificareMAGOToolStripMenuItem.Size = New System.Drawing.Size(474, 22)
        Me.ElencoScritturePrimanotaDaRiclassificareMAGOToolStripMenuItem.Text = "Elenco scritture primanota da riclassificare (MAGO)"
        '
        'ListaClientiSenzaGruppoCommessaScritturePrimanotaToolStripMenuItem
        '
        Me.ListaClientiSenzaGruppoCommessaScritturePrimanotaToolStripMenuItem.Name = "ListaClientiSenzaGruppoCommessaScritturePrimanotaToolStripMenuItem"
        Me.ListaClientiSenzaGruppoCommessaScritturePrimanotaToolStripMenuItem.Size = New System.Drawing.Size(474, 22)
        Me.ListaClientiSenzaGruppoCommessaScritturePrimanotaToolStripMenuItem.Text = "Lista clienti senza Gruppo/Commessa scritture primanota"
        '
        'ListaPartiteIncompleteGruppoEoCommessaToolStripMenuItem
        '
        Me.ListaPartiteIncompleteGruppoEoCommessaToolStripMenuItem.Name = "ListaPartiteIncompleteGruppoEoCommessaToolStripMenuItem"
        Me.ListaPartiteIncompleteGruppoEoCommessaToolStripMenuItem.Size = New System.Drawing.Size(474, 22)
        Me.ListaPartiteIncompleteGruppoEoCommessaToolStripMenuItem.Text = "Lista partite incomplete (Gruppo e/o commessa)"
        '
        'ElencoScritturePrimaNotaMAGOConCommessaErrataToolStripMenuItem
        '
        Me.ElencoScritturePrimaNotaMAGOConCommessaErrataToolStripMenuItem.Name = "ElencoScritturePrimaNotaMAGOConCommessaErrataToolStripMenuItem"
        Me.ElencoScritturePrimaNotaMAGOConCommessaErrataToolStripMenuItem.Size = New System.Drawing.Size(474, 22)
        Me.ElencoScritturePrimaNotaMAGOConCommessaErrataToolStripMenuItem.Text = "Elenco scritture prima nota MAGO con commessa errata"
        '
        'ElencoPartiteBloccateToolStripMenuItem
        '
        Me.ElencoPartiteBloccateToolStripMenuItem.Name = "ElencoPartiteBloccateToolStripMenuItem"
        Me.ElencoPartiteBloccateToolStripMenuItem.Size = New System.Drawing.Size(474, 22)
        Me.ElencoPartiteBloccateToolStripMenuItem.Text = "Elenco partite bloccate"
        '
        'ElencoPartiteAperteDalToolStripMenuItem
        '
        Me.ElencoPartiteAperteDalToolStripMenuItem.Name = "ElencoPartiteAperteDalToolStripMenuItem"
        Me.ElencoPartiteAperteDalToolStripMenuItem.Size = New System.Drawing.Size(474, 22)
        Me.ElencoPartiteAperteDalToolStripMenuItem.Text = "Elenco partite aperte dal ........"
        '
        'ElencoPartiteSenzaPrimanotaToolStripMenuItem
        '
        Me.ElencoPartiteSenzaPrimanotaToolStripMenuItem.Name = "ElencoPartiteSenzaPrimanotaToolStripMenuItem"
        Me.ElencoPartiteSenzaPrimanotaToolStripMenuItem.Size = New System.Drawing.Size(474, 22)
        Me.ElencoPartiteSenzaPrimanotaToolStripMenuItem.Text = "Elenco partite senza primanota"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(471, 6)
        '
        'GestioneRegistrazioniPrevisionaliDiFineMeseToolStripMenuItem
        '
        Me.GestioneRegistrazioniPrevisionaliDiFineMeseToolStripMenuItem.Name = "GestioneRegistrazioniPrevisionaliDiFineMeseToolStripMenuItem"
        Me.GestioneRegistrazioniPrevisionaliDiFineMeseToolStripMenuItem.Size = New System.Drawing.Size(474, 22)
        Me.GestioneRegistrazioniPrevisionaliDiFineMeseToolStripMenuItem.Text = "Gestione registrazioni previsionali di fine mese"
        '
        'ListaRigheIncompleteDaPartitariToolStripMenuItem
        '
        Me.ListaRigheIncompleteDaPartitariToolStripMenuItem.Name = "ListaRigheIncompleteDaPartitariToolStripMenuItem"
        Me.ListaRigheIncompleteDaPartitariToolStripMenuItem.Size = New System.Drawing.Size(474, 22)
        Me.ListaRigheIncompleteDaPartitariToolStripMenuItem.Text = "Lista righe incomplete da partitari"
        '
        'ListaRigheIncompleteBCORicalcolatoToolStripMenuItem
        '
        Me.ListaRigheIncompleteBCORicalcolatoToolStripMenuItem.Name = "ListaRigheIncompleteBCORicalcolatoToolStripMenuItem"
        Me.ListaRigheIncompleteBCORicalcolatoToolStripMenuItem.Size = New System.Drawing.Size(474, 22)
        Me.ListaRigheIncompleteBCORicalcolatoToolStripMenuItem.Text = "Lista righe incomplete BCO ricalcolato"
        '
        'ElencoRigheBCOPriveDiGruppoOCommessaToolStripMenuItem
        '
        Me.ElencoRigheBCOPriveDiGruppoOCommessaToolStripMenuItem.Name = "ElencoRigheBCOPriveDiGruppoOCommessaToolStripMenuItem"
        Me.ElencoRigheBCOPriveDiGruppoOCommessaToolStripMenuItem.Size = New System.Drawing.Size(474, 22)
        Me.ElencoRigheBCOPriveDiGruppoOCommessaToolStripMenuItem.Text = "Elenco righe BCO prive di gruppo o commessa"
        '
        'ElencoPartiteMAGOConCommessaErrataToolStripMenuItem
        '
        Me.ElencoPartiteMAGOConCommessaErrataToolStripMenuItem.Name = "ElencoPartiteMAGOConCommessaErrataToolStripMenuItem"
        Me.ElencoPartiteMAGOConCommessaErrataToolStripMenuItem.Size = New System.Drawing.Size(474, 22)
        Me.ElencoPartiteMAGOConCommessaErrataToolStripMenuItem.Text = "Elenco partite MAGO con commessa errata"
        '
        'ElencoFattureSenzaRiferimentiPagamentoToolStripMenuItem
        '
        Me.ElencoFattureSenzaRiferimentiPagamentoToolStripMenuItem.Name = "ElencoFattureSenzaRiferimentiPagamentoToolStripMenuItem"
        Me.ElencoFattureSenzaRiferimentiPagamentoToolStripMenuItem.Size = New System.Drawing.Size(474, 22)
        Me.ElencoFattureSenzaRiferimentiPagamentoToolStripMenuItem.Text = "Elenco fatture senza riferimenti pagamento"
        '
        'MenuItem42
        '
        Me.MenuItem42.Name = "MenuItem42"
        Me.MenuItem42.Size = New System.Drawing.Size(474, 22)
        Me.MenuItem42.Text = "Verifica acconti"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(474, 22)
        Me.ToolStripMenuItem6.Text = "Interrogazione IVA per mese"
        '
        'GesationeAccontiToolStripMenuItem
        '
        Me.GesationeAccontiToolStripMenuItem.Name = "GesationeAccontiToolStripMenuItem"
        Me.GesationeAccontiToolStripMenuItem.Size = New System.Drawing.Size(474, 22)
        Me.GesationeAccontiToolStripMenuItem.Text = "Gestione acconti"
        '
        'MenuItem70
        '
        Me.MenuItem70.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem71, Me.MenuItem72, Me.MenuItem73})
        Me.MenuItem70.Name = "MenuItem70"
        Me.MenuItem70.Size = New System.Drawing.Size(134, 20)
        Me.MenuItem70.Text = "RalmeVio"
        '
        'MenuItem71
        '
        Me.MenuItem71.Name = "MenuItem71"
        Me.MenuItem71.Size = New System.Drawing.Size(248, 22)
        Me.MenuItem71.Text = "Controllo chiusura partite"
        '
        'MenuItem72
        '
        Me.MenuItem72.Name = "MenuItem72"
        Me.MenuItem72.Size = New System.Drawing.Size(245, 6)
        '
        'MenuItem73
        '
        Me.MenuItem73.Name = "MenuItem73"
        Me.MenuItem73.Size = New System.Drawing.Size(248, 22)
        Me.MenuItem73.Text = "Importazione anagrafica fornitori"
        '
        'MenuItem11
        '
        Me.MenuItem11.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem12, Me.TestMailToolStripMenuItem})
        Me.MenuItem11.Name = "MenuItem11"
        Me.MenuItem11.Size = New System.Drawing.Size(24, 20)
        Me.MenuItem11.Text = "?"
        '
        'MenuItem12
        '
        Me.MenuItem12.Name = "MenuItem12"
        Me.MenuItem12.Size = New System.Drawing.Size(120, 22)
        Me.MenuItem12.Text = "About"
        '
        'TestMailToolStripMenuItem
        '
        Me.TestMailToolStripMenuItem.Name = "TestMailToolStripMenuItem"
        Me.TestMailToolStripMenuItem.Size = New System.Drawing.Size(120, 22)
        Me.TestMailToolStripMenuItem.Text = "Test mail"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(335, 22)
        Me.ToolStripMenuItem1.Text = "Riepilogo movimenti settimanali di entrate/uscite"
        '
        'FrmMDI
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSize = False
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.Color.Gray
        Me.ClientSize = New System.Drawing.Size(1329, 610)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ToolBar1)
        Me.Controls.Add(Me.StatusBar1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "FrmMDI"
        Me.Text = "US-go! - DorbeVan Gestionale Operativo"
        Me.TransparencyKey = System.Drawing.Color.Transparent
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.Logica, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Vuoto, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.INS, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Descrizione, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProgressBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ListaRigheIncompleteDaPartitariToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ListaRigheIncompleteBCORicalcolatoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ElencoRigheBCOPriveDiGruppoOCommessaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ElencoPartiteMAGOConCommessaErrataToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ElencoFattureSenzaRiferimentiPagamentoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem42 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GesationeAccontiToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents ToolBarButton1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ToolBarButton2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton4 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton5 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton6 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton7 As System.Windows.Forms.ToolBarButton
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents ToolBarButton8 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton9 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton10 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton11 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton12 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton13 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton14 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton15 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ProgressBar As System.Windows.Forms.StatusBarPanel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Descrizione As System.Windows.Forms.StatusBarPanel
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents MenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem13 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem16 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuItem48 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem33 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem56 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem58 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuItem14 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem53 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem54 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem59 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuItem66 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem46 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem74 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuItem75 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem76 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem70 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem71 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem72 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuItem73 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem11 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem12 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImportaDatiDaContabilitàToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EliminaUnelaborazioneToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem35 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ArchiviazioneStoricaDeiDatiCASHFLOWECreazioneFileExcelConIDettagliToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SOLOArchiviazioneSuExcelToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ElencoScritturePrimanotaDaRiclassificareMAGOToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ListaClientiSenzaGruppoCommessaScritturePrimanotaToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents ListaPartiteIncompleteGruppoEoCommessaToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ElencoScritturePrimaNotaMAGOConCommessaErrataToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ElencoPartiteBloccateToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ElencoPartiteAperteDalToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ElencoPartiteSenzaPrimanotaToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents GestioneRegistrazioniPrevisionaliDiFineMeseToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents ToolStripMenuItem7 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem8 As ToolStripMenuItem
    Friend WithEvents TestMailToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents Button2 As Button

End Class
