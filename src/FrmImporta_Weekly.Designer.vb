<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmImporta_Weekly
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
        Me.LblEstrazione = New System.Windows.Forms.Label()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.ColSettimana = New System.Windows.Forms.ColumnHeader()
        Me.ColDal = New System.Windows.Forms.ColumnHeader()
        Me.ColAl = New System.Windows.Forms.ColumnHeader()
        Me.ColEntrate = New System.Windows.Forms.ColumnHeader()
        Me.ColUscite = New System.Windows.Forms.ColumnHeader()
        Me.ColSaldo = New System.Windows.Forms.ColumnHeader()
        Me.LblTotale = New System.Windows.Forms.Label()
        Me.CmdChiudi = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LblEstrazione
        '
        Me.LblEstrazione.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.LblEstrazione.Location = New System.Drawing.Point(12, 10)
        Me.LblEstrazione.Name = "LblEstrazione"
        Me.LblEstrazione.Size = New System.Drawing.Size(600, 18)
        Me.LblEstrazione.TabIndex = 0
        '
        'RadioButton1
        '
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Location = New System.Drawing.Point(12, 32)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(290, 20)
        Me.RadioButton1.TabIndex = 1
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "Movimenti di primanota (per data registrazione)"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        Me.RadioButton2.Location = New System.Drawing.Point(310, 32)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(290, 20)
        Me.RadioButton2.TabIndex = 2
        Me.RadioButton2.Text = "Partite aperte (per data di scadenza)"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'ListView1
        '
        Me.ListView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColSettimana, Me.ColDal, Me.ColAl, Me.ColEntrate, Me.ColUscite, Me.ColSaldo})
        Me.ListView1.FullRowSelect = True
        Me.ListView1.GridLines = True
        Me.ListView1.HideSelection = False
        Me.ListView1.Location = New System.Drawing.Point(12, 58)
        Me.ListView1.MultiSelect = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(640, 360)
        Me.ListView1.TabIndex = 3
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ColSettimana
        '
        Me.ColSettimana.Text = "Settimana"
        Me.ColSettimana.Width = 80
        '
        'ColDal
        '
        Me.ColDal.Text = "Dal"
        Me.ColDal.Width = 85
        '
        'ColAl
        '
        Me.ColAl.Text = "Al"
        Me.ColAl.Width = 85
        '
        'ColEntrate
        '
        Me.ColEntrate.Text = "Entrate"
        Me.ColEntrate.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColEntrate.Width = 125
        '
        'ColUscite
        '
        Me.ColUscite.Text = "Uscite"
        Me.ColUscite.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColUscite.Width = 125
        '
        'ColSaldo
        '
        Me.ColSaldo.Text = "Saldo"
        Me.ColSaldo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColSaldo.Width = 125
        '
        'LblTotale
        '
        Me.LblTotale.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblTotale.Location = New System.Drawing.Point(12, 428)
        Me.LblTotale.Name = "LblTotale"
        Me.LblTotale.Size = New System.Drawing.Size(540, 18)
        Me.LblTotale.TabIndex = 4
        '
        'CmdChiudi
        '
        Me.CmdChiudi.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmdChiudi.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmdChiudi.Location = New System.Drawing.Point(567, 424)
        Me.CmdChiudi.Name = "CmdChiudi"
        Me.CmdChiudi.Size = New System.Drawing.Size(85, 26)
        Me.CmdChiudi.TabIndex = 5
        Me.CmdChiudi.Text = "Chiudi"
        Me.CmdChiudi.UseVisualStyleBackColor = True
        '
        'FrmImporta_Weekly
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CmdChiudi
        Me.ClientSize = New System.Drawing.Size(664, 460)
        Me.Controls.Add(Me.LblEstrazione)
        Me.Controls.Add(Me.RadioButton1)
        Me.Controls.Add(Me.RadioButton2)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.LblTotale)
        Me.Controls.Add(Me.CmdChiudi)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(560, 300)
        Me.Name = "FrmImporta_Weekly"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Riepilogo movimenti settimanali di entrate/uscite"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents LblEstrazione As System.Windows.Forms.Label
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ColSettimana As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColDal As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColAl As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColEntrate As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColUscite As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColSaldo As System.Windows.Forms.ColumnHeader
    Friend WithEvents LblTotale As System.Windows.Forms.Label
    Friend WithEvents CmdChiudi As System.Windows.Forms.Button
End Class
