<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_RiclassificaConti_Patrimoniale
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_RiclassificaConti_Patrimoniale))
        Me.Grd2 = New BaiqiSoft.GridControl.MstGrid()
        Me.CmdFine = New System.Windows.Forms.Button()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextBoxConto = New System.Windows.Forms.TextBox()
        Me.TextBoxDescri = New System.Windows.Forms.TextBox()
        Me.CmdFiltra = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'Grd2
        '
        Me.Grd2.AllowUserSort = True
        Me.Grd2.AutoRedraw = True
        Me.Grd2.ColCount = 5
        Me.Grd2.CurrentColIndex = 1
        Me.Grd2.CurrentRowIndex = -1
        Me.Grd2.DecimalSeparator = BaiqiSoft.GridControl.DecimalSeparator.Dot
        Me.Grd2.DefaultRowHeight = 16
        Me.Grd2.EditSelectedText = Nothing
        Me.Grd2.EditSelectionLength = 0
        Me.Grd2.EditSelectionStart = 0
        Me.Grd2.EditText = Nothing
        Me.Grd2.FixedCols = 0
        Me.Grd2.FormatProvider = New System.Globalization.CultureInfo("it-IT")
        Me.Grd2.HighlightHeaders = False
        Me.Grd2.LanguageConfig = Nothing
        Me.Grd2.LeftCol = 0
        Me.Grd2.LicenseKey = "YOUR_MSTGRID_LICENSE_KEY"
        Me.Grd2.Location = New System.Drawing.Point(12, 12)
        Me.Grd2.Name = "Grd2"
        Me.Grd2.RowCount = 1
        Me.Grd2.Size = New System.Drawing.Size(800, 540)
        Me.Grd2.TabIndex = 85
        Me.Grd2.ThemeCustomColorFrom = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(249, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.Grd2.ThemeCustomColorTo = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Grd2.ThemeStyle = BaiqiSoft.GridControl.ThemeStyle.System
        Me.Grd2.TopRow = 1
        '
        'CmdFine
        '
        Me.CmdFine.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdFine.Image = CType(resources.GetObject("CmdFine.Image"), System.Drawing.Image)
        Me.CmdFine.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CmdFine.Location = New System.Drawing.Point(734, 611)
        Me.CmdFine.Name = "CmdFine"
        Me.CmdFine.Size = New System.Drawing.Size(78, 39)
        Me.CmdFine.TabIndex = 86
        Me.CmdFine.Text = "Fine" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.CmdFine.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Location = New System.Drawing.Point(616, 611)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(97, 17)
        Me.RadioButton1.TabIndex = 87
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "Singola società"
        Me.RadioButton1.UseVisualStyleBackColor = True
        Me.RadioButton1.Visible = False
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(616, 634)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(98, 17)
        Me.RadioButton2.TabIndex = 88
        Me.RadioButton2.Text = "Tutte le società"
        Me.RadioButton2.UseVisualStyleBackColor = True
        Me.RadioButton2.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 593)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(28, 13)
        Me.Label1.TabIndex = 89
        Me.Label1.Text = "Filtri:"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(14, 613)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(165, 15)
        Me.Label2.TabIndex = 90
        Me.Label2.Text = "Conto che inizia per: .................."
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(14, 636)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(165, 17)
        Me.Label3.TabIndex = 91
        Me.Label3.Text = "Descrizione che contiene: ........"
        '
        'TextBoxConto
        '
        Me.TextBoxConto.Location = New System.Drawing.Point(162, 608)
        Me.TextBoxConto.Name = "TextBoxConto"
        Me.TextBoxConto.Size = New System.Drawing.Size(132, 20)
        Me.TextBoxConto.TabIndex = 92
        '
        'TextBoxDescri
        '
        Me.TextBoxDescri.Location = New System.Drawing.Point(162, 631)
        Me.TextBoxDescri.Name = "TextBoxDescri"
        Me.TextBoxDescri.Size = New System.Drawing.Size(132, 20)
        Me.TextBoxDescri.TabIndex = 93
        '
        'CmdFiltra
        '
        Me.CmdFiltra.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdFiltra.Image = CType(resources.GetObject("CmdFiltra.Image"), System.Drawing.Image)
        Me.CmdFiltra.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CmdFiltra.Location = New System.Drawing.Point(310, 611)
        Me.CmdFiltra.Name = "CmdFiltra"
        Me.CmdFiltra.Size = New System.Drawing.Size(78, 39)
        Me.CmdFiltra.TabIndex = 94
        Me.CmdFiltra.Text = "Filtra"
        Me.CmdFiltra.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(14, 569)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(69, 13)
        Me.Label4.TabIndex = 96
        Me.Label4.Text = "Azienda ......."
        '
        'ComboBox1
        '
        Me.ComboBox1.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.ComboBox1.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ComboBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(73, 566)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(221, 21)
        Me.ComboBox1.Sorted = True
        Me.ComboBox1.TabIndex = 97
        '
        'Frm_RiclassificaConti_Patrimoniale
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(828, 660)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.CmdFiltra)
        Me.Controls.Add(Me.TextBoxDescri)
        Me.Controls.Add(Me.TextBoxConto)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.RadioButton2)
        Me.Controls.Add(Me.RadioButton1)
        Me.Controls.Add(Me.CmdFine)
        Me.Controls.Add(Me.Grd2)
        Me.Name = "Frm_RiclassificaConti_Patrimoniale"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Riclassificazione conti contabili"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Grd2 As BaiqiSoft.GridControl.MstGrid
    Friend WithEvents CmdFine As Button
    Friend WithEvents RadioButton1 As RadioButton
    Friend WithEvents RadioButton2 As RadioButton
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents TextBoxConto As TextBox
    Friend WithEvents TextBoxDescri As TextBox
    Friend WithEvents CmdFiltra As Button
    Friend WithEvents Label4 As Label
    Friend WithEvents ComboBox1 As ComboBox
End Class
