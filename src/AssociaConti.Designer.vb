<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AssociaConti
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBoxConto = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TextBoxDescrizione = New System.Windows.Forms.TextBox()
        Me.CmdFiltra = New System.Windows.Forms.Button()
        Me.CheckBoxNonAssociati = New System.Windows.Forms.CheckBox()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.ColConto = New System.Windows.Forms.ColumnHeader()
        Me.ColDescrizione = New System.Windows.Forms.ColumnHeader()
        Me.ColGruppo = New System.Windows.Forms.ColumnHeader()
        Me.ColRiga = New System.Windows.Forms.ColumnHeader()
        Me.ColBanca = New System.Windows.Forms.ColumnHeader()
        Me.LblTotale = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.LblConto = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextBoxGruppo = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBoxRiga = New System.Windows.Forms.TextBox()
        Me.CheckBoxBanca = New System.Windows.Forms.CheckBox()
        Me.CmdSalva = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.CmdFine = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(45, 20)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Conto"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBoxConto
        '
        Me.TextBoxConto.Location = New System.Drawing.Point(60, 15)
        Me.TextBoxConto.MaxLength = 20
        Me.TextBoxConto.Name = "TextBoxConto"
        Me.TextBoxConto.Size = New System.Drawing.Size(120, 20)
        Me.TextBoxConto.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(195, 15)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(70, 20)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Descrizione"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBoxDescrizione
        '
        Me.TextBoxDescrizione.Location = New System.Drawing.Point(268, 15)
        Me.TextBoxDescrizione.MaxLength = 100
        Me.TextBoxDescrizione.Name = "TextBoxDescrizione"
        Me.TextBoxDescrizione.Size = New System.Drawing.Size(220, 20)
        Me.TextBoxDescrizione.TabIndex = 3
        '
        'CmdFiltra
        '
        Me.CmdFiltra.Location = New System.Drawing.Point(500, 13)
        Me.CmdFiltra.Name = "CmdFiltra"
        Me.CmdFiltra.Size = New System.Drawing.Size(75, 24)
        Me.CmdFiltra.TabIndex = 4
        Me.CmdFiltra.Text = "&Filtra"
        Me.CmdFiltra.UseVisualStyleBackColor = True
        '
        'CheckBoxNonAssociati
        '
        Me.CheckBoxNonAssociati.Location = New System.Drawing.Point(590, 15)
        Me.CheckBoxNonAssociati.Name = "CheckBoxNonAssociati"
        Me.CheckBoxNonAssociati.Size = New System.Drawing.Size(160, 20)
        Me.CheckBoxNonAssociati.TabIndex = 5
        Me.CheckBoxNonAssociati.Text = "Solo conti non associati"
        Me.CheckBoxNonAssociati.UseVisualStyleBackColor = True
        '
        'ListView1
        '
        Me.ListView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColConto, Me.ColDescrizione, Me.ColGruppo, Me.ColRiga, Me.ColBanca})
        Me.ListView1.FullRowSelect = True
        Me.ListView1.GridLines = True
        Me.ListView1.HideSelection = False
        Me.ListView1.Location = New System.Drawing.Point(12, 45)
        Me.ListView1.MultiSelect = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(736, 320)
        Me.ListView1.TabIndex = 6
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ColConto
        '
        Me.ColConto.Text = "Conto"
        Me.ColConto.Width = 120
        '
        'ColDescrizione
        '
        Me.ColDescrizione.Text = "Descrizione"
        Me.ColDescrizione.Width = 350
        '
        'ColGruppo
        '
        Me.ColGruppo.Text = "Gruppo"
        Me.ColGruppo.Width = 100
        '
        'ColRiga
        '
        Me.ColRiga.Text = "Riga"
        Me.ColRiga.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColRiga.Width = 60
        '
        'ColBanca
        '
        Me.ColBanca.Text = "Banca"
        Me.ColBanca.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColBanca.Width = 70
        '
        'LblTotale
        '
        Me.LblTotale.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LblTotale.Location = New System.Drawing.Point(12, 368)
        Me.LblTotale.Name = "LblTotale"
        Me.LblTotale.Size = New System.Drawing.Size(200, 18)
        Me.LblTotale.TabIndex = 7
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.LblConto)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.TextBoxGruppo)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.TextBoxRiga)
        Me.GroupBox1.Controls.Add(Me.CheckBoxBanca)
        Me.GroupBox1.Controls.Add(Me.CmdSalva)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 390)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(736, 110)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Associazione del conto selezionato"
        '
        'LblConto
        '
        Me.LblConto.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.LblConto.Location = New System.Drawing.Point(10, 20)
        Me.LblConto.Name = "LblConto"
        Me.LblConto.Size = New System.Drawing.Size(710, 18)
        Me.LblConto.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(10, 45)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(50, 20)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Gruppo"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBoxGruppo
        '
        Me.TextBoxGruppo.Location = New System.Drawing.Point(62, 45)
        Me.TextBoxGruppo.MaxLength = 10
        Me.TextBoxGruppo.Name = "TextBoxGruppo"
        Me.TextBoxGruppo.Size = New System.Drawing.Size(100, 20)
        Me.TextBoxGruppo.TabIndex = 2
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(180, 45)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(85, 20)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Riga cashflow"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBoxRiga
        '
        Me.TextBoxRiga.Location = New System.Drawing.Point(268, 45)
        Me.TextBoxRiga.MaxLength = 2
        Me.TextBoxRiga.Name = "TextBoxRiga"
        Me.TextBoxRiga.Size = New System.Drawing.Size(40, 20)
        Me.TextBoxRiga.TabIndex = 4
        Me.TextBoxRiga.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'CheckBoxBanca
        '
        Me.CheckBoxBanca.Location = New System.Drawing.Point(330, 45)
        Me.CheckBoxBanca.Name = "CheckBoxBanca"
        Me.CheckBoxBanca.Size = New System.Drawing.Size(295, 20)
        Me.CheckBoxBanca.TabIndex = 5
        Me.CheckBoxBanca.Text = "Conto banca (saldi c/c, incassi e pagamenti)"
        Me.CheckBoxBanca.UseVisualStyleBackColor = True
        '
        'CmdSalva
        '
        Me.CmdSalva.Enabled = False
        Me.CmdSalva.Location = New System.Drawing.Point(635, 43)
        Me.CmdSalva.Name = "CmdSalva"
        Me.CmdSalva.Size = New System.Drawing.Size(85, 24)
        Me.CmdSalva.TabIndex = 6
        Me.CmdSalva.Text = "&Salva"
        Me.CmdSalva.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.ForeColor = System.Drawing.Color.DimGray
        Me.Label5.Location = New System.Drawing.Point(10, 75)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(710, 28)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "Riga = riga del prospetto di cashflow (0 = nessuna). Le modifiche valgono dalla prossima importazione dei dati da contabilità."
        '
        'CmdFine
        '
        Me.CmdFine.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmdFine.Location = New System.Drawing.Point(663, 508)
        Me.CmdFine.Name = "CmdFine"
        Me.CmdFine.Size = New System.Drawing.Size(85, 26)
        Me.CmdFine.TabIndex = 9
        Me.CmdFine.Text = "Fine"
        Me.CmdFine.UseVisualStyleBackColor = True
        '
        'AssociaConti
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(760, 542)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TextBoxConto)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TextBoxDescrizione)
        Me.Controls.Add(Me.CmdFiltra)
        Me.Controls.Add(Me.CheckBoxNonAssociati)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.LblTotale)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.CmdFine)
        Me.MinimumSize = New System.Drawing.Size(600, 400)
        Me.Name = "AssociaConti"
        Me.Text = "Associazione conto/Gruppo"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBoxConto As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBoxDescrizione As System.Windows.Forms.TextBox
    Friend WithEvents CmdFiltra As System.Windows.Forms.Button
    Friend WithEvents CheckBoxNonAssociati As System.Windows.Forms.CheckBox
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ColConto As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColDescrizione As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColGruppo As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColRiga As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColBanca As System.Windows.Forms.ColumnHeader
    Friend WithEvents LblTotale As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents LblConto As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBoxGruppo As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBoxRiga As System.Windows.Forms.TextBox
    Friend WithEvents CheckBoxBanca As System.Windows.Forms.CheckBox
    Friend WithEvents CmdSalva As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents CmdFine As System.Windows.Forms.Button
End Class
