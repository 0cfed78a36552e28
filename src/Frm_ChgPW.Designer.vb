<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_ChgPW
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
        Me.UsernameLabel = New System.Windows.Forms.Label()
        Me.UsernameTextBox = New System.Windows.Forms.TextBox()
        Me.VecchiaLabel = New System.Windows.Forms.Label()
        Me.VecchiaTextBox = New System.Windows.Forms.TextBox()
        Me.NuovaLabel = New System.Windows.Forms.Label()
        Me.NuovaTextBox = New System.Windows.Forms.TextBox()
        Me.ConfermaLabel = New System.Windows.Forms.Label()
        Me.ConfermaTextBox = New System.Windows.Forms.TextBox()
        Me.OK = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'UsernameLabel
        '
        Me.UsernameLabel.Location = New System.Drawing.Point(12, 15)
        Me.UsernameLabel.Name = "UsernameLabel"
        Me.UsernameLabel.Size = New System.Drawing.Size(120, 20)
        Me.UsernameLabel.TabIndex = 0
        Me.UsernameLabel.Text = "&Utente"
        Me.UsernameLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'UsernameTextBox
        '
        Me.UsernameTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.UsernameTextBox.Location = New System.Drawing.Point(138, 15)
        Me.UsernameTextBox.MaxLength = 10
        Me.UsernameTextBox.Name = "UsernameTextBox"
        Me.UsernameTextBox.Size = New System.Drawing.Size(180, 20)
        Me.UsernameTextBox.TabIndex = 1
        '
        'VecchiaLabel
        '
        Me.VecchiaLabel.Location = New System.Drawing.Point(12, 45)
        Me.VecchiaLabel.Name = "VecchiaLabel"
        Me.VecchiaLabel.Size = New System.Drawing.Size(120, 20)
        Me.VecchiaLabel.TabIndex = 2
        Me.VecchiaLabel.Text = "&Vecchia password"
        Me.VecchiaLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'VecchiaTextBox
        '
        Me.VecchiaTextBox.Location = New System.Drawing.Point(138, 45)
        Me.VecchiaTextBox.Name = "VecchiaTextBox"
        Me.VecchiaTextBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.VecchiaTextBox.Size = New System.Drawing.Size(180, 20)
        Me.VecchiaTextBox.TabIndex = 3
        '
        'NuovaLabel
        '
        Me.NuovaLabel.Location = New System.Drawing.Point(12, 75)
        Me.NuovaLabel.Name = "NuovaLabel"
        Me.NuovaLabel.Size = New System.Drawing.Size(120, 20)
        Me.NuovaLabel.TabIndex = 4
        Me.NuovaLabel.Text = "&Nuova password"
        Me.NuovaLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'NuovaTextBox
        '
        Me.NuovaTextBox.Location = New System.Drawing.Point(138, 75)
        Me.NuovaTextBox.Name = "NuovaTextBox"
        Me.NuovaTextBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.NuovaTextBox.Size = New System.Drawing.Size(180, 20)
        Me.NuovaTextBox.TabIndex = 5
        '
        'ConfermaLabel
        '
        Me.ConfermaLabel.Location = New System.Drawing.Point(12, 105)
        Me.ConfermaLabel.Name = "ConfermaLabel"
        Me.ConfermaLabel.Size = New System.Drawing.Size(120, 20)
        Me.ConfermaLabel.TabIndex = 6
        Me.ConfermaLabel.Text = "&Conferma password"
        Me.ConfermaLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ConfermaTextBox
        '
        Me.ConfermaTextBox.Location = New System.Drawing.Point(138, 105)
        Me.ConfermaTextBox.Name = "ConfermaTextBox"
        Me.ConfermaTextBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.ConfermaTextBox.Size = New System.Drawing.Size(180, 20)
        Me.ConfermaTextBox.TabIndex = 7
        '
        'OK
        '
        Me.OK.Location = New System.Drawing.Point(124, 145)
        Me.OK.Name = "OK"
        Me.OK.Size = New System.Drawing.Size(94, 23)
        Me.OK.TabIndex = 8
        Me.OK.Text = "&OK"
        '
        'Cancel
        '
        Me.Cancel.Location = New System.Drawing.Point(224, 145)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(94, 23)
        Me.Cancel.TabIndex = 9
        Me.Cancel.Text = "&Annulla"
        '
        'Frm_ChgPW
        '
        Me.AcceptButton = Me.OK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(332, 182)
        Me.Controls.Add(Me.Cancel)
        Me.Controls.Add(Me.OK)
        Me.Controls.Add(Me.ConfermaTextBox)
        Me.Controls.Add(Me.ConfermaLabel)
        Me.Controls.Add(Me.NuovaTextBox)
        Me.Controls.Add(Me.NuovaLabel)
        Me.Controls.Add(Me.VecchiaTextBox)
        Me.Controls.Add(Me.VecchiaLabel)
        Me.Controls.Add(Me.UsernameTextBox)
        Me.Controls.Add(Me.UsernameLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_ChgPW"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Cambio password"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents UsernameLabel As System.Windows.Forms.Label
    Friend WithEvents UsernameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents VecchiaLabel As System.Windows.Forms.Label
    Friend WithEvents VecchiaTextBox As System.Windows.Forms.TextBox
    Friend WithEvents NuovaLabel As System.Windows.Forms.Label
    Friend WithEvents NuovaTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ConfermaLabel As System.Windows.Forms.Label
    Friend WithEvents ConfermaTextBox As System.Windows.Forms.TextBox
    Friend WithEvents OK As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button

End Class
