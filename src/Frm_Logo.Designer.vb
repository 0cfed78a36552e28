<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_Logo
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
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.LblNome = New System.Windows.Forms.Label()
        Me.LblDescrizione = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.SteelBlue
        Me.Panel1.Controls.Add(Me.LblNome)
        Me.Panel1.Controls.Add(Me.LblDescrizione)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(260, 108)
        Me.Panel1.TabIndex = 0
        '
        'LblNome
        '
        Me.LblNome.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LblNome.Font = New System.Drawing.Font("Microsoft Sans Serif", 28.0!, System.Drawing.FontStyle.Bold)
        Me.LblNome.ForeColor = System.Drawing.Color.White
        Me.LblNome.Location = New System.Drawing.Point(0, 0)
        Me.LblNome.Name = "LblNome"
        Me.LblNome.Size = New System.Drawing.Size(260, 84)
        Me.LblNome.TabIndex = 0
        Me.LblNome.Text = "US-go!"
        Me.LblNome.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LblDescrizione
        '
        Me.LblDescrizione.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.LblDescrizione.ForeColor = System.Drawing.Color.White
        Me.LblDescrizione.Location = New System.Drawing.Point(0, 84)
        Me.LblDescrizione.Name = "LblDescrizione"
        Me.LblDescrizione.Size = New System.Drawing.Size(260, 24)
        Me.LblDescrizione.TabIndex = 1
        Me.LblDescrizione.Text = "DorbeVan Gestionale Operativo"
        Me.LblDescrizione.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Frm_Logo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(260, 108)
        Me.ControlBox = False
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_Logo"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "US-go!"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents LblNome As System.Windows.Forms.Label
    Friend WithEvents LblDescrizione As System.Windows.Forms.Label

End Class
