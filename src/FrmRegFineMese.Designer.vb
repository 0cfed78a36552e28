<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmRegFineMese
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
    '(Editor di riferimenti a fondo pagina.) 
    'Non modificarla nella finestra di modifica del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmRegFineMese))
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.CmdFine = New System.Windows.Forms.Button
        Me.CmdNuovo = New System.Windows.Forms.Button
        Me.ListView2 = New System.Windows.Forms.ListView
        Me.CmdStampa = New System.Windows.Forms.Button
        Me.CmdCancella = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'ListView1
        '
        Me.ListView1.BackColor = System.Drawing.SystemColors.Info
        Me.ListView1.Cursor = System.Windows.Forms.Cursors.Default
        Me.ListView1.FullRowSelect = True
        Me.ListView1.GridLines = True
        Me.ListView1.HideSelection = False
        Me.ListView1.Location = New System.Drawing.Point(12, 12)
        Me.ListView1.MultiSelect = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(163, 425)
        Me.ListView1.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.ListView1.TabIndex = 3
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'CmdFine
        '
        Me.CmdFine.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdFine.Image = CType(resources.GetObject("CmdFine.Image"), System.Drawing.Image)
        Me.CmdFine.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CmdFine.Location = New System.Drawing.Point(97, 452)
        Me.CmdFine.Name = "CmdFine"
        Me.CmdFine.Size = New System.Drawing.Size(78, 39)
        Me.CmdFine.TabIndex = 45
        Me.CmdFine.Text = "Fine" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.CmdFine.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CmdNuovo
        '
        Me.CmdNuovo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdNuovo.Image = CType(resources.GetObject("CmdNuovo.Image"), System.Drawing.Image)
        Me.CmdNuovo.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CmdNuovo.Location = New System.Drawing.Point(12, 452)
        Me.CmdNuovo.Name = "CmdNuovo"
        Me.CmdNuovo.Size = New System.Drawing.Size(79, 39)
        Me.CmdNuovo.TabIndex = 46
        Me.CmdNuovo.Text = "&Nuovo"
        Me.CmdNuovo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ListView2
        '
        Me.ListView2.AllowColumnReorder = True
        Me.ListView2.BackColor = System.Drawing.SystemColors.Info
        Me.ListView2.Cursor = System.Windows.Forms.Cursors.Default
        Me.ListView2.FullRowSelect = True
        Me.ListView2.GridLines = True
        Me.ListView2.HideSelection = False
        Me.ListView2.Location = New System.Drawing.Point(181, 12)
        Me.ListView2.MultiSelect = False
        Me.ListView2.Name = "ListView2"
        Me.ListView2.Size = New System.Drawing.Size(708, 471)
        Me.ListView2.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.ListView2.TabIndex = 47
        Me.ListView2.UseCompatibleStateImageBehavior = False
        Me.ListView2.View = System.Windows.Forms.View.Details
        '
        'CmdStampa
        '
        Me.CmdStampa.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdStampa.Image = CType(resources.GetObject("CmdStampa.Image"), System.Drawing.Image)
        Me.CmdStampa.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CmdStampa.Location = New System.Drawing.Point(181, 12)
        Me.CmdStampa.Name = "CmdStampa"
        Me.CmdStampa.Size = New System.Drawing.Size(101, 39)
        Me.CmdStampa.TabIndex = 48
        Me.CmdStampa.Text = "Stampa tutto"
        Me.CmdStampa.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CmdStampa.Visible = False
        '
        'CmdCancella
        '
        Me.CmdCancella.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdCancella.Image = CType(resources.GetObject("CmdCancella.Image"), System.Drawing.Image)
        Me.CmdCancella.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CmdCancella.Location = New System.Drawing.Point(726, 489)
        Me.CmdCancella.Name = "CmdCancella"
        Me.CmdCancella.Size = New System.Drawing.Size(172, 23)
        Me.CmdCancella.TabIndex = 49
        Me.CmdCancella.TabStop = False
        Me.CmdCancella.Text = "&Cancella la riga selezionata"
        Me.CmdCancella.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FrmRegFineMese
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(910, 524)
        Me.Controls.Add(Me.CmdCancella)
        Me.Controls.Add(Me.CmdStampa)
        Me.Controls.Add(Me.ListView2)
        Me.Controls.Add(Me.CmdNuovo)
        Me.Controls.Add(Me.CmdFine)
        Me.Controls.Add(Me.ListView1)
        Me.Name = "FrmRegFineMese"
        Me.Text = "Gestione scritture di fine mese"
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents CmdFine As System.Windows.Forms.Button
    Friend WithEvents CmdNuovo As System.Windows.Forms.Button
    Public WithEvents ListView2 As System.Windows.Forms.ListView
    Friend WithEvents CmdStampa As System.Windows.Forms.Button
    Friend WithEvents CmdCancella As System.Windows.Forms.Button
End Class
