<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmInputGrd2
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmInputGrd2))
        Me.CmdRinuncia = New System.Windows.Forms.Button()
        Me.CmdRegistra = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'CmdRinuncia
        '
        Me.CmdRinuncia.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmdRinuncia.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdRinuncia.Image = CType(resources.GetObject("CmdRinuncia.Image"), System.Drawing.Image)
        Me.CmdRinuncia.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CmdRinuncia.Location = New System.Drawing.Point(224, 67)
        Me.CmdRinuncia.Name = "CmdRinuncia"
        Me.CmdRinuncia.Size = New System.Drawing.Size(79, 41)
        Me.CmdRinuncia.TabIndex = 2
        Me.CmdRinuncia.Text = "Rin&uncia"
        Me.CmdRinuncia.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CmdRegistra
        '
        Me.CmdRegistra.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdRegistra.Location = New System.Drawing.Point(144, 67)
        Me.CmdRegistra.Name = "CmdRegistra"
        Me.CmdRegistra.Size = New System.Drawing.Size(79, 41)
        Me.CmdRegistra.TabIndex = 1
        Me.CmdRegistra.Text = "Ok"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 29)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(145, 13)
        Me.Label1.TabIndex = 39
        Me.Label1.Text = "Valore da inserire..................."
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(106, 26)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(197, 20)
        Me.TextBox1.TabIndex = 0
        '
        'FrmInputGrd2
        '
        Me.AcceptButton = Me.CmdRegistra
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CmdRinuncia
        Me.ClientSize = New System.Drawing.Size(321, 125)
        Me.ControlBox = False
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CmdRegistra)
        Me.Controls.Add(Me.CmdRinuncia)
        Me.Name = "FrmInputGrd2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Input dati"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents CmdRinuncia As System.Windows.Forms.Button
    Friend WithEvents CmdRegistra As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
End Class
