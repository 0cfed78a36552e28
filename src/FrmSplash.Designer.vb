<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSplash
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
        Me.LblTitolo = New System.Windows.Forms.Label()
        Me.LblSottotitolo = New System.Windows.Forms.Label()
        Me.LblVersione = New System.Windows.Forms.Label()
        Me.LblAttendere = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'LblTitolo
        '
        Me.LblTitolo.Font = New System.Drawing.Font("Microsoft Sans Serif", 36.0!, System.Drawing.FontStyle.Bold)
        Me.LblTitolo.ForeColor = System.Drawing.Color.White
        Me.LblTitolo.Location = New System.Drawing.Point(12, 30)
        Me.LblTitolo.Name = "LblTitolo"
        Me.LblTitolo.Size = New System.Drawing.Size(396, 70)
        Me.LblTitolo.TabIndex = 0
        Me.LblTitolo.Text = "US-go!"
        Me.LblTitolo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LblSottotitolo
        '
        Me.LblSottotitolo.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!)
        Me.LblSottotitolo.ForeColor = System.Drawing.Color.White
        Me.LblSottotitolo.Location = New System.Drawing.Point(12, 105)
        Me.LblSottotitolo.Name = "LblSottotitolo"
        Me.LblSottotitolo.Size = New System.Drawing.Size(396, 24)
        Me.LblSottotitolo.TabIndex = 1
        Me.LblSottotitolo.Text = "DorbeVan Gestionale Operativo - Tesoreria e cash flow"
        Me.LblSottotitolo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LblVersione
        '
        Me.LblVersione.ForeColor = System.Drawing.Color.White
        Me.LblVersione.Location = New System.Drawing.Point(12, 140)
        Me.LblVersione.Name = "LblVersione"
        Me.LblVersione.Size = New System.Drawing.Size(396, 20)
        Me.LblVersione.TabIndex = 2
        Me.LblVersione.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LblAttendere
        '
        Me.LblAttendere.ForeColor = System.Drawing.Color.White
        Me.LblAttendere.Location = New System.Drawing.Point(12, 190)
        Me.LblAttendere.Name = "LblAttendere"
        Me.LblAttendere.Size = New System.Drawing.Size(396, 20)
        Me.LblAttendere.TabIndex = 3
        Me.LblAttendere.Text = "Avvio in corso......"
        Me.LblAttendere.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FrmSplash
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.SteelBlue
        Me.ClientSize = New System.Drawing.Size(420, 230)
        Me.ControlBox = False
        Me.Controls.Add(Me.LblAttendere)
        Me.Controls.Add(Me.LblVersione)
        Me.Controls.Add(Me.LblSottotitolo)
        Me.Controls.Add(Me.LblTitolo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmSplash"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "US-go!"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents LblTitolo As System.Windows.Forms.Label
    Friend WithEvents LblSottotitolo As System.Windows.Forms.Label
    Friend WithEvents LblVersione As System.Windows.Forms.Label
    Friend WithEvents LblAttendere As System.Windows.Forms.Label

End Class
