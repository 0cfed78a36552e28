' The start, through FrmMDI as the program joins it.
Public Class StartTests

    <Fact>
    Sub The_user_logs_in_and_the_main_window_shows_with_its_menus_a_wrong_password_refused_first()
        Dim messaggi = AvviaProgramma(password:="sbagliata")
        Assert.Contains(messaggi, Function(m) m.Contains("errat"))
        Assert.Equal("ADMIN", NomeUtente)
        Assert.Equal(0, TipoUtente)
        Assert.True(Forms.FrmMDI.Visible)
        Assert.Equal(1, CInt(Db.State))
        Assert.True(Forms.FrmMDI.MenuItem13.Available)
        Assert.True(Forms.FrmMDI.ToolStripMenuItem3.Available)
        Assert.True(Forms.Frm_Menu.Visible)
    End Sub
End Class
