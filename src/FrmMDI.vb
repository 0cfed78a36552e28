Partial Public Class FrmMDI
    Inherits System.Windows.Forms.Form

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses attach to these fields. Assigning a new instance moves the
    ''' handlers to it and detaches them from the old one.
    ''' </summary>
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents Logica As System.Windows.Forms.StatusBarPanel
    Friend WithEvents Vuoto As System.Windows.Forms.StatusBarPanel
    Friend WithEvents INS As System.Windows.Forms.StatusBarPanel

    ''' <summary>
    ''' InitializeComponent must run first. Until it does, every field above is Nothing, and the
    ''' Handles clauses bound to them cannot fire.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' When False, the call comes from the finalizer, where other managed objects may already
        ' be finalized, so components is released only on an explicit Dispose.
        If disposing Then
            ' components is Nothing if it was never assigned, and this check avoids a
            ' NullReferenceException in that case.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' This runs whether or not disposing is True, so the base form always releases its window
        ' handle and child controls. Skipping it would leak them.
        MyBase.Dispose(disposing)
    End Sub
End Class
