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

End Class
