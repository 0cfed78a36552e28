Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.IO

Partial Public Class PrintForm

    Inherits System.Windows.Forms.Form


    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PrintForm))
        Me.Combo2 = New System.Windows.Forms.ComboBox()
        Me.Combo1 = New System.Windows.Forms.ComboBox()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog()
        Me.Button11 = New System.Windows.Forms.Button()
        Me.PictureBox5 = New System.Windows.Forms.PictureBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.PictureBox6 = New System.Windows.Forms.PictureBox()
        Me.PictureBox7 = New System.Windows.Forms.PictureBox()
        Me.PictureBox9 = New System.Windows.Forms.PictureBox()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.PicBarCode = New System.Windows.Forms.PictureBox()
        Me.PicQRCode = New System.Windows.Forms.PictureBox()
        Me.PictureBox12 = New System.Windows.Forms.PictureBox()
        Me.PictureBox13 = New System.Windows.Forms.PictureBox()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicBarCode, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicQRCode, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox12, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox13, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Combo2
        '
        Me.Combo2.Location = New System.Drawing.Point(299, 24)
        Me.Combo2.Name = "Combo2"
        Me.Combo2.Size = New System.Drawing.Size(263, 21)
        Me.Combo2.TabIndex = 38
        Me.Combo2.Text = "ComboBox2"
        '
        'Combo1
        '
        Me.Combo1.Location = New System.Drawing.Point(222, 24)
        Me.Combo1.Name = "Combo1"
        Me.Combo1.Size = New System.Drawing.Size(71, 21)
        Me.Combo1.TabIndex = 37
        Me.Combo1.Text = "100%"
        '
        'Button4
        '
        Me.Button4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button4.Location = New System.Drawing.Point(50, 20)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(120, 23)
        Me.Button4.TabIndex = 32
        Me.Button4.Text = "  Vai a pagina......"
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(4, 3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(212, 16)
        Me.Label1.TabIndex = 29
        '
        'PrintPreviewDialog1
        '
        Me.PrintPreviewDialog1.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.ClientSize = New System.Drawing.Size(400, 300)
        Me.PrintPreviewDialog1.Enabled = True
        Me.PrintPreviewDialog1.Icon = CType(resources.GetObject("PrintPreviewDialog1.Icon"), System.Drawing.Icon)
        Me.PrintPreviewDialog1.Name = "PrintPreviewDialog1"
        Me.PrintPreviewDialog1.Visible = False
        '
        'Button11
        '
        Me.Button11.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button11.Image = CType(resources.GetObject("Button11.Image"), System.Drawing.Image)
        Me.Button11.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button11.Location = New System.Drawing.Point(662, 5)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(88, 41)
        Me.Button11.TabIndex = 47
        Me.Button11.Text = "&PDF     "
        Me.Button11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PictureBox5
        '
        Me.PictureBox5.Image = My.Resources.Cattura
        Me.PictureBox5.Location = New System.Drawing.Point(344, 205)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(89, 83)
        Me.PictureBox5.TabIndex = 46
        Me.PictureBox5.TabStop = False
        Me.PictureBox5.Visible = False
        '
        'Button1
        '
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button1.Location = New System.Drawing.Point(850, 5)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(88, 41)
        Me.Button1.TabIndex = 43
        Me.Button1.Text = "&Stampa PDF"
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button1.Visible = False
        '
        'Button10
        '
        Me.Button10.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button10.Image = CType(resources.GetObject("Button10.Image"), System.Drawing.Image)
        Me.Button10.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button10.Location = New System.Drawing.Point(568, 4)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(88, 41)
        Me.Button10.TabIndex = 42
        Me.Button10.Text = "&Stampa  "
        Me.Button10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Button9
        '
        Me.Button9.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button9.Image = CType(resources.GetObject("Button9.Image"), System.Drawing.Image)
        Me.Button9.Location = New System.Drawing.Point(35, 145)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(161, 18)
        Me.Button9.TabIndex = 41
        Me.Button9.Visible = False
        '
        'Button8
        '
        Me.Button8.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button8.Image = CType(resources.GetObject("Button8.Image"), System.Drawing.Image)
        Me.Button8.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button8.Location = New System.Drawing.Point(756, 5)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(88, 41)
        Me.Button8.TabIndex = 40
        Me.Button8.Text = "&Fine     "
        Me.Button8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Button7
        '
        Me.Button7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button7.Image = CType(resources.GetObject("Button7.Image"), System.Drawing.Image)
        Me.Button7.Location = New System.Drawing.Point(35, 118)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(160, 21)
        Me.Button7.TabIndex = 39
        Me.Button7.Visible = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(299, 5)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(24, 18)
        Me.PictureBox2.TabIndex = 36
        Me.PictureBox2.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(222, 5)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(24, 18)
        Me.PictureBox1.TabIndex = 35
        Me.PictureBox1.TabStop = False
        '
        'Button6
        '
        Me.Button6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
        Me.Button6.Location = New System.Drawing.Point(192, 20)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(24, 23)
        Me.Button6.TabIndex = 34
        '
        'Button5
        '
        Me.Button5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.Location = New System.Drawing.Point(169, 20)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(24, 23)
        Me.Button5.TabIndex = 33
        '
        'Button3
        '
        Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.Location = New System.Drawing.Point(27, 20)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(24, 23)
        Me.Button3.TabIndex = 31
        '
        'Button2
        '
        Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.Location = New System.Drawing.Point(4, 20)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(24, 23)
        Me.Button2.TabIndex = 30
        '
        'PictureBox6
        '
        Me.PictureBox6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox6.Location = New System.Drawing.Point(772, 102)
        Me.PictureBox6.Name = "PictureBox6"
        Me.PictureBox6.Size = New System.Drawing.Size(618, 627)
        Me.PictureBox6.TabIndex = 48
        Me.PictureBox6.TabStop = False
        Me.PictureBox6.Visible = False
        '
        'PictureBox7
        '
        Me.PictureBox7.Image = My.Resources.Smile1
        Me.PictureBox7.Location = New System.Drawing.Point(343, 294)
        Me.PictureBox7.Name = "PictureBox7"
        Me.PictureBox7.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox7.TabIndex = 49
        Me.PictureBox7.TabStop = False
        Me.PictureBox7.Visible = False
        '
        'PictureBox9
        '
        Me.PictureBox9.Image = CType(resources.GetObject("PictureBox9.Image"), System.Drawing.Image)
        Me.PictureBox9.Location = New System.Drawing.Point(4, 169)
        Me.PictureBox9.Name = "PictureBox9"
        Me.PictureBox9.Size = New System.Drawing.Size(255, 86)
        Me.PictureBox9.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox9.TabIndex = 51
        Me.PictureBox9.TabStop = False
        Me.PictureBox9.Visible = False
        '
        'ComboBox1
        '
        Me.ComboBox1.Location = New System.Drawing.Point(1118, 62)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(263, 21)
        Me.ComboBox1.TabIndex = 52
        Me.ComboBox1.Text = "ComboBox1"
        Me.ComboBox1.Visible = False
        '
        'PicBarCode
        '
        Me.PicBarCode.Location = New System.Drawing.Point(12, 633)
        Me.PicBarCode.Name = "PicBarCode"
        Me.PicBarCode.Size = New System.Drawing.Size(689, 63)
        Me.PicBarCode.TabIndex = 55
        Me.PicBarCode.TabStop = False
        Me.PicBarCode.Visible = False
        '
        'PicQRCode
        '
        Me.PicQRCode.Location = New System.Drawing.Point(12, 537)
        Me.PicQRCode.Name = "PicQRCode"
        Me.PicQRCode.Size = New System.Drawing.Size(97, 90)
        Me.PicQRCode.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicQRCode.TabIndex = 56
        Me.PicQRCode.TabStop = False
        Me.PicQRCode.Visible = False
        '
        'PictureBox12
        '
        Me.PictureBox12.Image = CType(resources.GetObject("PictureBox12.Image"), System.Drawing.Image)
        Me.PictureBox12.Location = New System.Drawing.Point(344, 329)
        Me.PictureBox12.Name = "PictureBox12"
        Me.PictureBox12.Size = New System.Drawing.Size(70, 77)
        Me.PictureBox12.TabIndex = 57
        Me.PictureBox12.TabStop = False
        Me.PictureBox12.Visible = False
        '
        'PictureBox13
        '
        Me.PictureBox13.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox13.Location = New System.Drawing.Point(846, 89)
        Me.PictureBox13.Name = "PictureBox13"
        Me.PictureBox13.Size = New System.Drawing.Size(618, 627)
        Me.PictureBox13.TabIndex = 60
        Me.PictureBox13.TabStop = False
        Me.PictureBox13.Visible = False
        '
        'PrintForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1476, 762)
        Me.Controls.Add(Me.PictureBox13)
        Me.Controls.Add(Me.PictureBox12)
        Me.Controls.Add(Me.PicQRCode)
        Me.Controls.Add(Me.PicBarCode)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.PictureBox9)
        Me.Controls.Add(Me.PictureBox7)
        Me.Controls.Add(Me.PictureBox6)
        Me.Controls.Add(Me.Button11)
        Me.Controls.Add(Me.PictureBox5)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button10)
        Me.Controls.Add(Me.Button9)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.Combo2)
        Me.Controls.Add(Me.Combo1)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.CancelButton = Me.Button8
        Me.Name = "PrintForm"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicBarCode, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicQRCode, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox12, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox13, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' These keys reach the form because KeyPreview is True. PaginaCorrente moves with StartPage
    ''' and stays within 1..UltimaPagina.
    ''' </summary>
    Private Sub PrintForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' PageUp moves back only while PaginaCorrente is above 1, so on page 1 the key is ignored;
        ' StartPage and the label change together with the counter.
        If e.KeyCode = Windows.Forms.Keys.PageUp Then
            If PaginaCorrente > 1 Then
                PrintPreviewControl1.StartPage = PrintPreviewControl1.StartPage - 1
                PaginaCorrente -= 1
                Label1.Text = "Pagina " & PaginaCorrente & " di " & UltimaPagina
            End If
        End If
        ' PageDown mirrors PageUp: with UltimaPagina 3 and PaginaCorrente 2, one press shows page
        ' 3 and the label "Pagina 3 di 3", and a further press changes nothing.
        If e.KeyCode = Windows.Forms.Keys.PageDown Then
            If PaginaCorrente < UltimaPagina Then
                PaginaCorrente += 1
                PrintPreviewControl1.StartPage = PrintPreviewControl1.StartPage + 1
                Label1.Text = "Pagina " & PaginaCorrente & " di " & UltimaPagina
            End If
        End If
    End Sub


    Private Sub PrintForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Load sets up a new recordset, the zoom list and PDoc before the preview control, so that
        ' the report settings in the Select Case below act on the same document the preview shows.
        RS = New ADODB.Recordset
        Combo1.Items.Add("200%")
        Combo1.Items.Add("175%")
        Combo1.Items.Add("150%")
        Combo1.Items.Add("125%")
        Combo1.Items.Add("100%")
        Combo1.Items.Add("75%")
        Combo1.Items.Add("50%")
        Combo1.Items.Add("25%")
        ' "125%" is the starting choice; it is read back further down to give the first zoom of
        ' 1.25.
        Combo1.Text = "125%"
        ' UltimaPaginaDI starts at 0 and gets the page count from UltimaPagina only when EndPrint
        ' runs at the end of a pass.
        UltimaPaginaDI = 0
        PDoc = New System.Drawing.Printing.PrintDocument
        ' PrintDocument reports this name when Windows has no default printer. Load still
        ' continues after the warning.
        If PDoc.PrinterSettings.PrinterName = "<no default printer>" Then
            MsgBox("Per continuare é necessario che sia installata almeno una stampante!!!!!", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "A T T E N Z I O N E !!!")
        End If

        ' DoEvents lets pending window messages, such as the closing message box, be processed
        ' before the preview is built.
        System.Windows.Forms.Application.DoEvents()

        Dim PgViewDlg As New System.Windows.Forms.PrintPreviewDialog
        Dim pagesetup As New PageSetupDialog()
        pagesetup.Document = PDoc
        PopulateInstalledPrintersCombo()
        ' The preview control is built here rather than in InitializeComponent, so it is Nothing
        ' until Load reaches this line. The Resize handler depends on its Try for that window.
        PrintPreviewControl1 = New PrintPreviewControl()
        PrintPreviewControl1.Location = New System.Drawing.Point(88, 80)
        PrintPreviewControl1.Name = "PrintPreviewControl1"
        ' Left 0 and Top 55 replace the Location set just above; 55 leaves room for the toolbar,
        ' whose tallest buttons start at 5 and are 41 high, ending at 46.
        PrintPreviewControl1.Left = 0
        PrintPreviewControl1.Top = 55
        PrintPreviewControl1.Width = Me.Width - 10
        PrintPreviewControl1.Height = Me.Height - 10 - 55
        PrintPreviewControl1.Document = PDoc
        ' This zoom of 1.0 lasts only until the Combo1 value is applied a few lines on.
        PrintPreviewControl1.Zoom = 1.0
        PrintPreviewControl1.UseAntiAlias = True

        Me.Controls.Add(PrintPreviewControl1)
        ' Val reads only the leading digits, so "125%" gives 125 and a zoom of 1.25.
        PrintPreviewControl1.Zoom = (Val(Combo1.Text) / 100)
        ' The size is set again once the control is on the form, 60 pixels less than the form's
        ' height, while Resize later uses 100 less.
        PrintPreviewControl1.Width = Me.Width - 10
        PrintPreviewControl1.Height = Me.Height - 10 - 50
        Me.Text = "Anteprima di stampa"

        ' A code handled here also needs a matching case in PDoc_PrintPage, or the preview draws
        ' nothing.
        Select Case TipoStampa
            ' The cashflow report runs no QuerySet here, unlike codes 5501, 7001, 7002 to 7004 and
            ' 7013.
            Case 1
                ' PaperSize is in hundredths of an inch, so 830 x 1169 is 8.30 x 11.69 in (A4) and
                ' 1169 x 1654 is 11.69 x 16.54 in (A3).
                Dim papersz As New PaperSize("A4", 830, 1169) ' per carta A4 alta qualità 830 x 1169
                PDoc.DocumentName = "FORECASH"
                PDoc.DefaultPageSettings.PaperSize = papersz
                ' Because pagesetup.Document was set to PDoc earlier, PageSettings is the
                ' document's DefaultPageSettings, and this sets the document's orientation.
                pagesetup.PageSettings.Landscape = True
                PrintPreviewControl1.Document.DocumentName = "Stampa Cashflow (FORECASH)"
            ' PrimaRigaOrdine is set True before the query for 5501, 7002 to 7004 and 7013, and is
            ' left as it is for 1 and 7001.
            Case 5501
                Dim papersz As New PaperSize("A4", 830, 1169)
                PDoc.DocumentName = "Stampa ordine acquisto"
                PDoc.DefaultPageSettings.PaperSize = papersz
                pagesetup.PageSettings.Landscape = False
                PrimaRigaOrdine = True

                Dim AziendaSrv As String

                ' The company code is the first two characters of the selected item. Text shorter
                ' than two characters throws here.
                AziendaSrv = Frm_AutorizzaOrdini.ComboBox1.Text.Substring(0, 2)

                Dim AziendeTab As New ADODB.Recordset
                Dim Docuware As Boolean

                Docuware = False
                ' Single quotes are doubled so the code stays inside the SQL string literal.
                AziendeTab.Open("Select * from AA_Aziende where Codice = '" & AziendaSrv.Replace("'", "''") & "'", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
                ' If no company row matches, the recordset is at EOF and reading Fields raises an
                ' error.
                If AziendeTab.Fields("Docuware").Value = 1 Then
                    Docuware = True
                End If
                AziendeTab.Close()

                PrintPreviewControl1.Document.DocumentName = "Stampa richiesta acquisto"
                QuerySet()
            ' Code 7001 sets neither paper size nor orientation, so PDoc keeps the printer's
            ' default page settings, and the Mono turn below applies only if that default is
            ' landscape.
            Case 7001
                QuerySet()
            Case 7002, 7003, 7004
                Dim papersz As New PaperSize("A4", 830, 1169) ' per carta A4 alta qualità 830 x 1169
                PDoc.DocumentName = "Stampa elenco scadenze"
                PDoc.DefaultPageSettings.PaperSize = papersz
                pagesetup.PageSettings.Landscape = True
                PrimaRigaOrdine = True
                PrintPreviewControl1.Document.DocumentName = "Stampa elenco scadenze"
                QuerySet()
            Case 7013
                Dim papersz As New PaperSize("A3", 1169, 1654)
                PDoc.DocumentName = "Stampa elenco polizze"
                PDoc.DefaultPageSettings.PaperSize = papersz
                pagesetup.PageSettings.Landscape = True
                PrimaRigaOrdine = True
                ' UltimoR is set to 0 only for this report, before its query runs.
                UltimoR = 0
                PrintPreviewControl1.Document.DocumentName = "Stampa elenco polizze"
                QuerySet()
        End Select
        ' Mono's preview draws every page PaperSize wide and high, ignoring Landscape: a landscape
        ' sheet is given as a turned paper size, which prints the same.
        With PDoc.DefaultPageSettings
            ' For example, A4 landscape 830 x 1169 becomes 1169 x 830 with Landscape False, and
            ' the 7013 A3 1169 x 1654 becomes 1654 x 1169; the colon keeps both statements inside
            ' the If.
            If .Landscape Then .PaperSize = New PaperSize(.PaperSize.PaperName, .PaperSize.Height, .PaperSize.Width) : .Landscape = False
        End With

    End Sub

    ''' <summary>
    ''' TipoStampa picks the page routine. An unlisted code leaves HasMorePages False, giving one
    ''' empty page.
    ''' </summary>
    Private Sub PDoc_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PDoc.PrintPage
        ' The codes here are the same ones Load prepares; a page routine is called once for each
        ' page of a pass.
        Select Case TipoStampa
            Case 1
                StampaFORECASH(e)
            Case 5501
                StampaApprovazioneOrdineAcquisto(e)
            Case 7001
                StampaSchedaScadenze(e)
            Case 7002, 7003, 7004
                StampaElencoScadenze(e)
            Case 7013
                StampaElencoPolizze(e)
        End Select
    End Sub

    ''' <summary>
    ''' This runs at the start of every print or preview pass, so the fonts exist only until
    ''' EndPrint disposes them.
    ''' </summary>
    Private Sub PDoc_BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PDoc.BeginPrint
        ' The page counter is reset so each pass, preview or print, counts its pages from the
        ' start.
        _currentPage = 0
        ' initializing a couple of fonts for output
        _headerFont = New Font("Arial", 24, FontStyle.Underline, GraphicsUnit.World)
        _bodyFont = New Font("Arial", 12, GraphicsUnit.World)
    End Sub

    Private Sub PDoc_EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PDoc.EndPrint
        ' disposing of the fonts so the GC can clean up resources
        _headerFont.Dispose()
        _bodyFont.Dispose()
        ' Clearing AvvioStampa lets Resize adjust the preview size again; under Mono the form is
        ' maximised only after Load sized the preview, so the size is set here once more.
        UltimaPaginaDI = UltimaPagina
        AvvioStampa = False
        ' Calling the handler directly runs the same sizing that a real Resize event would.
        PrintForm_Resize(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Sets the page routines' unit, a hundredth of an inch. Under Mono, libgdiplus loses lines,
    ''' fills and images drawn with PageUnit Inch, and places text in the surface's own unit
    ''' whatever PageUnit says (pixels in the preview, points on the printer): so the unit is that
    ''' one, scaled to hundredths of an inch.
    ''' </summary>
    Private Sub CentesimiDiPollice(ByVal g As Graphics)
        ' Dropping any earlier transform first means a second call on the same Graphics does not
        ' multiply the scales.
        g.ResetTransform()
        If PDoc.PrintController.IsPreview Then
            ' At 96 dpi the scale is 0.96, so 100 units are 96 pixels, one inch on screen.
            g.PageUnit = GraphicsUnit.Pixel
            g.ScaleTransform(g.DpiX / 100, g.DpiY / 100)
        Else
            ' A point is 1/72 inch, so with a scale of 0.72, 100 units are 72 points, one inch on
            ' paper.
            g.PageUnit = GraphicsUnit.Point
            g.ScaleTransform(0.72F, 0.72F)
        End If
    End Sub

    ' Draws a rectangle the old way.. VB6 style!
    Private Sub DrawRect(ByVal g As Graphics, ByVal p As System.Drawing.Pen, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single)
        ' Coordinates are in the caller's page units and are rounded to whole units with CInt
        ' before drawing, as in DrawLine.
        g.DrawRectangle(_defaultPen, CInt(left), CInt(top), CInt(width), CInt(height))
    End Sub

    Private Sub DrawLine(ByVal g As Graphics, ByVal p As System.Drawing.Pen, ByVal X1 As Single, ByVal Y1 As Single, ByVal X2 As Single, ByVal Y2 As Single)
        ' CInt rounds half to even, so 2.5 becomes 2 and 3.5 becomes 4; lines can shift by a
        ' pixel.
        g.DrawLine(p, CInt(X1), CInt(Y1), CInt(X2), CInt(Y2))
    End Sub

    ' instance fonts and a pen


    Private Sub PrintForm_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' The two one-pixel lines are drawn again on every Paint, so they reappear after the form
        ' is covered or resized.
        Dim pen As New Pen(Color.Gray, 1)
        Dim pen2 As New Pen(Color.White, 1)

        ' A gray line with a white line under it separates the toolbar from the preview, which
        ' starts at Top 55.
        CreateGraphics.DrawLine(pen, Left, 53, Width, 53)
        CreateGraphics.DrawLine(pen2, Left, 54, Width, 54)

    End Sub

    Private Sub PrintForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            ' While AvvioStampa is True the preview keeps its size.
            If Not AvvioStampa Then
                ' For example, a form 800 high gives a preview 700 high, leaving space for the
                ' toolbar above and the border below.
                PrintPreviewControl1.Width = Me.Width - 10
                PrintPreviewControl1.Height = Me.Height - 100
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
