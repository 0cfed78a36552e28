<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Mago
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
    'I campi sono tutti presenti; Mago.Disponi mostra e impila quelli della modalità.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LblInfo = New System.Windows.Forms.Label()
        Me.LblAzienda = New System.Windows.Forms.Label()
        Me.TxtAzienda = New System.Windows.Forms.TextBox()
        Me.LblGruppo = New System.Windows.Forms.Label()
        Me.TxtGruppo = New System.Windows.Forms.TextBox()
        Me.LblCommessa = New System.Windows.Forms.Label()
        Me.TxtCommessa = New System.Windows.Forms.TextBox()
        Me.LblRiga = New System.Windows.Forms.Label()
        Me.TxtRiga = New System.Windows.Forms.TextBox()
        Me.LblPrevisto = New System.Windows.Forms.Label()
        Me.TxtPrevisto = New System.Windows.Forms.TextBox()
        Me.LblImporto = New System.Windows.Forms.Label()
        Me.TxtImporto = New System.Windows.Forms.TextBox()
        Me.LblCliFor = New System.Windows.Forms.Label()
        Me.TxtCliFor = New System.Windows.Forms.TextBox()
        Me.LblRagSoc = New System.Windows.Forms.Label()
        Me.TxtRagSoc = New System.Windows.Forms.TextBox()
        Me.LblNote = New System.Windows.Forms.Label()
        Me.TxtNote = New System.Windows.Forms.TextBox()
        Me.LblIdPartita = New System.Windows.Forms.Label()
        Me.TxtIdPartita = New System.Windows.Forms.TextBox()
        Me.CmdRegistra = New System.Windows.Forms.Button()
        Me.CmdRinuncia = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LblInfo
        '
        Me.LblInfo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblInfo.Location = New System.Drawing.Point(12, 12)
        Me.LblInfo.Name = "LblInfo"
        Me.LblInfo.Size = New System.Drawing.Size(366, 40)
        Me.LblInfo.TabIndex = 40
        Me.LblInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LblAzienda
        '
        Me.LblAzienda.Location = New System.Drawing.Point(12, 63)
        Me.LblAzienda.Name = "LblAzienda"
        Me.LblAzienda.Size = New System.Drawing.Size(130, 16)
        Me.LblAzienda.TabIndex = 20
        Me.LblAzienda.Text = "Azienda"
        '
        'TxtAzienda
        '
        Me.TxtAzienda.Location = New System.Drawing.Point(148, 60)
        Me.TxtAzienda.MaxLength = 2
        Me.TxtAzienda.Name = "TxtAzienda"
        Me.TxtAzienda.ReadOnly = True
        Me.TxtAzienda.Size = New System.Drawing.Size(120, 20)
        Me.TxtAzienda.TabIndex = 0
        Me.TxtAzienda.TabStop = False
        '
        'LblGruppo
        '
        Me.LblGruppo.Location = New System.Drawing.Point(12, 91)
        Me.LblGruppo.Name = "LblGruppo"
        Me.LblGruppo.Size = New System.Drawing.Size(130, 16)
        Me.LblGruppo.TabIndex = 21
        Me.LblGruppo.Text = "Gruppo"
        '
        'TxtGruppo
        '
        Me.TxtGruppo.Location = New System.Drawing.Point(148, 88)
        Me.TxtGruppo.MaxLength = 10
        Me.TxtGruppo.Name = "TxtGruppo"
        Me.TxtGruppo.Size = New System.Drawing.Size(120, 20)
        Me.TxtGruppo.TabIndex = 1
        '
        'LblCommessa
        '
        Me.LblCommessa.Location = New System.Drawing.Point(12, 119)
        Me.LblCommessa.Name = "LblCommessa"
        Me.LblCommessa.Size = New System.Drawing.Size(130, 16)
        Me.LblCommessa.TabIndex = 22
        Me.LblCommessa.Text = "Commessa"
        '
        'TxtCommessa
        '
        Me.TxtCommessa.Location = New System.Drawing.Point(148, 116)
        Me.TxtCommessa.MaxLength = 10
        Me.TxtCommessa.Name = "TxtCommessa"
        Me.TxtCommessa.Size = New System.Drawing.Size(120, 20)
        Me.TxtCommessa.TabIndex = 2
        '
        'LblRiga
        '
        Me.LblRiga.Location = New System.Drawing.Point(12, 147)
        Me.LblRiga.Name = "LblRiga"
        Me.LblRiga.Size = New System.Drawing.Size(130, 16)
        Me.LblRiga.TabIndex = 23
        Me.LblRiga.Text = "Riga"
        '
        'TxtRiga
        '
        Me.TxtRiga.Location = New System.Drawing.Point(148, 144)
        Me.TxtRiga.MaxLength = 4
        Me.TxtRiga.Name = "TxtRiga"
        Me.TxtRiga.Size = New System.Drawing.Size(60, 20)
        Me.TxtRiga.TabIndex = 3
        Me.TxtRiga.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LblPrevisto
        '
        Me.LblPrevisto.Location = New System.Drawing.Point(12, 175)
        Me.LblPrevisto.Name = "LblPrevisto"
        Me.LblPrevisto.Size = New System.Drawing.Size(130, 16)
        Me.LblPrevisto.TabIndex = 24
        Me.LblPrevisto.Text = "Previsto saldo (aaaamm)"
        '
        'TxtPrevisto
        '
        Me.TxtPrevisto.Location = New System.Drawing.Point(148, 172)
        Me.TxtPrevisto.MaxLength = 6
        Me.TxtPrevisto.Name = "TxtPrevisto"
        Me.TxtPrevisto.Size = New System.Drawing.Size(60, 20)
        Me.TxtPrevisto.TabIndex = 4
        Me.TxtPrevisto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LblImporto
        '
        Me.LblImporto.Location = New System.Drawing.Point(12, 203)
        Me.LblImporto.Name = "LblImporto"
        Me.LblImporto.Size = New System.Drawing.Size(130, 16)
        Me.LblImporto.TabIndex = 25
        Me.LblImporto.Text = "Importo"
        '
        'TxtImporto
        '
        Me.TxtImporto.Location = New System.Drawing.Point(148, 200)
        Me.TxtImporto.MaxLength = 20
        Me.TxtImporto.Name = "TxtImporto"
        Me.TxtImporto.Size = New System.Drawing.Size(120, 20)
        Me.TxtImporto.TabIndex = 5
        Me.TxtImporto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LblCliFor
        '
        Me.LblCliFor.Location = New System.Drawing.Point(12, 231)
        Me.LblCliFor.Name = "LblCliFor"
        Me.LblCliFor.Size = New System.Drawing.Size(130, 16)
        Me.LblCliFor.TabIndex = 26
        Me.LblCliFor.Text = "Cliente/fornitore"
        '
        'TxtCliFor
        '
        Me.TxtCliFor.Location = New System.Drawing.Point(148, 228)
        Me.TxtCliFor.MaxLength = 12
        Me.TxtCliFor.Name = "TxtCliFor"
        Me.TxtCliFor.Size = New System.Drawing.Size(120, 20)
        Me.TxtCliFor.TabIndex = 6
        '
        'LblRagSoc
        '
        Me.LblRagSoc.Location = New System.Drawing.Point(12, 259)
        Me.LblRagSoc.Name = "LblRagSoc"
        Me.LblRagSoc.Size = New System.Drawing.Size(130, 16)
        Me.LblRagSoc.TabIndex = 27
        Me.LblRagSoc.Text = "Ragione sociale"
        '
        'TxtRagSoc
        '
        Me.TxtRagSoc.Location = New System.Drawing.Point(148, 256)
        Me.TxtRagSoc.MaxLength = 128
        Me.TxtRagSoc.Name = "TxtRagSoc"
        Me.TxtRagSoc.Size = New System.Drawing.Size(230, 20)
        Me.TxtRagSoc.TabIndex = 7
        '
        'LblNote
        '
        Me.LblNote.Location = New System.Drawing.Point(12, 287)
        Me.LblNote.Name = "LblNote"
        Me.LblNote.Size = New System.Drawing.Size(130, 16)
        Me.LblNote.TabIndex = 28
        Me.LblNote.Text = "Note"
        '
        'TxtNote
        '
        Me.TxtNote.Location = New System.Drawing.Point(148, 284)
        Me.TxtNote.MaxLength = 255
        Me.TxtNote.Name = "TxtNote"
        Me.TxtNote.Size = New System.Drawing.Size(230, 20)
        Me.TxtNote.TabIndex = 8
        '
        'LblIdPartita
        '
        Me.LblIdPartita.Location = New System.Drawing.Point(12, 315)
        Me.LblIdPartita.Name = "LblIdPartita"
        Me.LblIdPartita.Size = New System.Drawing.Size(130, 16)
        Me.LblIdPartita.TabIndex = 29
        Me.LblIdPartita.Text = "Id partita"
        '
        'TxtIdPartita
        '
        Me.TxtIdPartita.Location = New System.Drawing.Point(148, 312)
        Me.TxtIdPartita.MaxLength = 10
        Me.TxtIdPartita.Name = "TxtIdPartita"
        Me.TxtIdPartita.Size = New System.Drawing.Size(120, 20)
        Me.TxtIdPartita.TabIndex = 9
        Me.TxtIdPartita.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'CmdRegistra
        '
        Me.CmdRegistra.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdRegistra.Location = New System.Drawing.Point(218, 350)
        Me.CmdRegistra.Name = "CmdRegistra"
        Me.CmdRegistra.Size = New System.Drawing.Size(79, 41)
        Me.CmdRegistra.TabIndex = 10
        Me.CmdRegistra.Text = "&Registra"
        '
        'CmdRinuncia
        '
        Me.CmdRinuncia.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmdRinuncia.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdRinuncia.Location = New System.Drawing.Point(299, 350)
        Me.CmdRinuncia.Name = "CmdRinuncia"
        Me.CmdRinuncia.Size = New System.Drawing.Size(79, 41)
        Me.CmdRinuncia.TabIndex = 11
        Me.CmdRinuncia.Text = "Rin&uncia"
        '
        'Mago
        '
        Me.AcceptButton = Me.CmdRegistra
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CmdRinuncia
        Me.ClientSize = New System.Drawing.Size(390, 403)
        Me.Controls.Add(Me.CmdRinuncia)
        Me.Controls.Add(Me.CmdRegistra)
        Me.Controls.Add(Me.TxtAzienda)
        Me.Controls.Add(Me.LblAzienda)
        Me.Controls.Add(Me.TxtGruppo)
        Me.Controls.Add(Me.LblGruppo)
        Me.Controls.Add(Me.TxtCommessa)
        Me.Controls.Add(Me.LblCommessa)
        Me.Controls.Add(Me.TxtRiga)
        Me.Controls.Add(Me.LblRiga)
        Me.Controls.Add(Me.TxtPrevisto)
        Me.Controls.Add(Me.LblPrevisto)
        Me.Controls.Add(Me.TxtImporto)
        Me.Controls.Add(Me.LblImporto)
        Me.Controls.Add(Me.TxtCliFor)
        Me.Controls.Add(Me.LblCliFor)
        Me.Controls.Add(Me.TxtRagSoc)
        Me.Controls.Add(Me.LblRagSoc)
        Me.Controls.Add(Me.TxtNote)
        Me.Controls.Add(Me.LblNote)
        Me.Controls.Add(Me.TxtIdPartita)
        Me.Controls.Add(Me.LblIdPartita)
        Me.Controls.Add(Me.LblInfo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Mago"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Correzione"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LblInfo As System.Windows.Forms.Label
    Friend WithEvents LblAzienda As System.Windows.Forms.Label
    Friend WithEvents TxtAzienda As System.Windows.Forms.TextBox
    Friend WithEvents LblGruppo As System.Windows.Forms.Label
    Friend WithEvents TxtGruppo As System.Windows.Forms.TextBox
    Friend WithEvents LblCommessa As System.Windows.Forms.Label
    Friend WithEvents TxtCommessa As System.Windows.Forms.TextBox
    Friend WithEvents LblRiga As System.Windows.Forms.Label
    Friend WithEvents TxtRiga As System.Windows.Forms.TextBox
    Friend WithEvents LblPrevisto As System.Windows.Forms.Label
    Friend WithEvents TxtPrevisto As System.Windows.Forms.TextBox
    Friend WithEvents LblImporto As System.Windows.Forms.Label
    Friend WithEvents TxtImporto As System.Windows.Forms.TextBox
    Friend WithEvents LblCliFor As System.Windows.Forms.Label
    Friend WithEvents TxtCliFor As System.Windows.Forms.TextBox
    Friend WithEvents LblRagSoc As System.Windows.Forms.Label
    Friend WithEvents TxtRagSoc As System.Windows.Forms.TextBox
    Friend WithEvents LblNote As System.Windows.Forms.Label
    Friend WithEvents TxtNote As System.Windows.Forms.TextBox
    Friend WithEvents LblIdPartita As System.Windows.Forms.Label
    Friend WithEvents TxtIdPartita As System.Windows.Forms.TextBox
    Friend WithEvents CmdRegistra As System.Windows.Forms.Button
    Friend WithEvents CmdRinuncia As System.Windows.Forms.Button

End Class
