''' <summary>
''' Start-up splash, shown by FrmMDI_Load as an MDI child for about two seconds while the program
''' starts (New FrmSplash, MdiParent = FrmMDI, Show, Close).
''' </summary>
Public Class FrmSplash

    Private Sub FrmSplash_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LblVersione.Text = Versione
        ' An MDI child ignores CenterScreen, so it is centred in the parent's client area.
        If Me.MdiParent IsNot Nothing Then
            Dim Area As Size = Me.MdiParent.ClientSize
            Me.Location = New Point(Math.Max(0, (Area.Width - Me.Width) \ 2), Math.Max(0, (Area.Height - Me.Height) \ 2))
        End If
    End Sub

    ' FrmMDI_Load closes the splash before the main window is on screen; where that close is
    ' lost (Mono keeps such an MDI child, and ignores a close while a modal window is up), the
    ' splash closes itself two seconds after it shows.
    Private WithEvents Chiusura As New Timer With {.Interval = 2000}

    Private Sub FrmSplash_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Chiusura.Start()
    End Sub

    Private Sub Chiusura_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Chiusura.Tick
        Chiusura.Stop()
        Me.Close()
        If Not Me.IsDisposed Then Me.Dispose()
    End Sub

End Class
