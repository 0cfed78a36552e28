<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmImporta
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

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LblParametri = New System.Windows.Forms.Label()
        Me.LblEstrazione = New System.Windows.Forms.Label()
        Me.CmdImporta = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.CmdFine = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LblParametri
        '
        Me.LblParametri.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.LblParametri.Location = New System.Drawing.Point(12, 12)
        Me.LblParametri.Name = "LblParametri"
        Me.LblParametri.Size = New System.Drawing.Size(400, 18)
        Me.LblParametri.TabIndex = 0
        '
        'LblEstrazione
        '
        Me.LblEstrazione.Location = New System.Drawing.Point(12, 34)
        Me.LblEstrazione.Name = "LblEstrazione"
        Me.LblEstrazione.Size = New System.Drawing.Size(400, 18)
        Me.LblEstrazione.TabIndex = 1
        '
        'CmdImporta
        '
        Me.CmdImporta.Location = New System.Drawing.Point(427, 12)
        Me.CmdImporta.Name = "CmdImporta"
        Me.CmdImporta.Size = New System.Drawing.Size(105, 40)
        Me.CmdImporta.TabIndex = 2
        Me.CmdImporta.Text = "&Importa"
        Me.CmdImporta.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 62)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(520, 18)
        Me.Label1.TabIndex = 3
        '
        'TextBox1
        '
        Me.TextBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox1.BackColor = System.Drawing.SystemColors.Window
        Me.TextBox1.Location = New System.Drawing.Point(12, 86)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox1.Size = New System.Drawing.Size(520, 254)
        Me.TextBox1.TabIndex = 5
        Me.TextBox1.TabStop = False
        '
        'CmdFine
        '
        Me.CmdFine.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmdFine.Location = New System.Drawing.Point(447, 350)
        Me.CmdFine.Name = "CmdFine"
        Me.CmdFine.Size = New System.Drawing.Size(85, 26)
        Me.CmdFine.TabIndex = 6
        Me.CmdFine.Text = "Fine"
        Me.CmdFine.UseVisualStyleBackColor = True
        '
        'FrmImporta
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CmdFine
        Me.ClientSize = New System.Drawing.Size(544, 386)
        Me.Controls.Add(Me.LblParametri)
        Me.Controls.Add(Me.LblEstrazione)
        Me.Controls.Add(Me.CmdImporta)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.CmdFine)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(560, 300)
        Me.Name = "FrmImporta"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Importa dati da contabilità"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LblParametri As System.Windows.Forms.Label
    Friend WithEvents LblEstrazione As System.Windows.Forms.Label
    Friend WithEvents CmdImporta As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents CmdFine As System.Windows.Forms.Button
End Class
