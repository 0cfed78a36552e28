Imports System.Windows.Forms

Partial Class FrmMDI
    Inherits System.Windows.Forms.Form

    Friend WithEvents SOLOArchiviazioneSuExcelToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ElencoScritturePrimanotaDaRiclassificareMAGOToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ListaClientiSenzaGruppoCommessaScritturePrimanotaToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents ListaPartiteIncompleteGruppoEoCommessaToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ElencoScritturePrimaNotaMAGOConCommessaErrataToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ElencoPartiteBloccateToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ElencoPartiteAperteDalToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ElencoPartiteSenzaPrimanotaToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents GestioneRegistrazioniPrevisionaliDiFineMeseToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents ToolStripMenuItem7 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem8 As ToolStripMenuItem
    Friend WithEvents TestMailToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents Button2 As Button
End Class
