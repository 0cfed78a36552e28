<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_Menu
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
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.CmdScadenziario = New System.Windows.Forms.Button()
        Me.CmdScadenze = New System.Windows.Forms.Button()
        Me.CmdSardinia = New System.Windows.Forms.Button()
        Me.CmdRiprendi = New System.Windows.Forms.Button()
        Me.LblNessuna = New System.Windows.Forms.Label()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Controls.Add(Me.CmdScadenziario)
        Me.FlowLayoutPanel1.Controls.Add(Me.CmdScadenze)
        Me.FlowLayoutPanel1.Controls.Add(Me.CmdSardinia)
        Me.FlowLayoutPanel1.Controls.Add(Me.CmdRiprendi)
        Me.FlowLayoutPanel1.Controls.Add(Me.LblNessuna)
        Me.FlowLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutPanel1.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Padding = New System.Windows.Forms.Padding(4)
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(214, 461)
        Me.FlowLayoutPanel1.TabIndex = 0
        Me.FlowLayoutPanel1.WrapContents = False
        '
        'CmdScadenziario
        '
        Me.CmdScadenziario.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdScadenziario.Name = "CmdScadenziario"
        Me.CmdScadenziario.Size = New System.Drawing.Size(196, 44)
        Me.CmdScadenziario.TabIndex = 0
        Me.CmdScadenziario.Text = "Scadenziario contratti"
        '
        'CmdScadenze
        '
        Me.CmdScadenze.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdScadenze.Name = "CmdScadenze"
        Me.CmdScadenze.Size = New System.Drawing.Size(196, 44)
        Me.CmdScadenze.TabIndex = 1
        Me.CmdScadenze.Text = "Gestione scadenze contratti"
        '
        'CmdSardinia
        '
        Me.CmdSardinia.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdSardinia.Name = "CmdSardinia"
        Me.CmdSardinia.Size = New System.Drawing.Size(196, 44)
        Me.CmdSardinia.TabIndex = 2
        Me.CmdSardinia.Text = "Registra incassi Sardinia e-commerce"
        '
        'CmdRiprendi
        '
        Me.CmdRiprendi.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdRiprendi.Name = "CmdRiprendi"
        Me.CmdRiprendi.Size = New System.Drawing.Size(196, 44)
        Me.CmdRiprendi.TabIndex = 3
        Me.CmdRiprendi.Text = "Riprendi una precedente elaborazione"
        '
        'LblNessuna
        '
        Me.LblNessuna.Name = "LblNessuna"
        Me.LblNessuna.Size = New System.Drawing.Size(196, 44)
        Me.LblNessuna.TabIndex = 4
        Me.LblNessuna.Text = "Nessuna funzione disponibile per l'utente."
        Me.LblNessuna.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Frm_Menu
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(214, 461)
        Me.ControlBox = False
        Me.Controls.Add(Me.FlowLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_Menu"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Menu"
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents CmdScadenziario As System.Windows.Forms.Button
    Friend WithEvents CmdScadenze As System.Windows.Forms.Button
    Friend WithEvents CmdSardinia As System.Windows.Forms.Button
    Friend WithEvents CmdRiprendi As System.Windows.Forms.Button
    Friend WithEvents LblNessuna As System.Windows.Forms.Label

End Class
