' The start, through FrmMDI as the program joins it, and the login it asks.
Public Class StartTests

    <Fact>
    Sub The_user_logs_in_and_the_main_window_shows_with_its_menus()
        AvviaProgramma()
        Assert.Equal("ADMIN", NomeUtente)
        Assert.Equal(0, TipoUtente)
        Assert.True(Forms.FrmMDI.Visible)
        Assert.Equal(1, CInt(Db.State))
        Assert.True(Forms.FrmMDI.MenuItem13.Available)
        Assert.True(Forms.FrmMDI.ToolStripMenuItem3.Available)
        Assert.True(Forms.Frm_Menu.Visible)
    End Sub

    <Fact>
    Sub The_login_refuses_a_wrong_password_and_stays_open_for_the_right_one()
        Collega()
        Dim tentativi As Integer = 0
        Dim login As New LoginForm1
        Dim messaggi = ComeUtente(Sub() login.ShowDialog(),
                                  Sub(f)
                                      tentativi += 1
                                      Accedi(f, If(tentativi = 1, "sbagliata", "admin"))
                                  End Sub)
        Assert.Single(messaggi)
        Assert.Contains("errat", messaggi(0))
        Assert.Equal(2, tentativi)
        Assert.Equal("ADMIN", NomeUtente)
    End Sub
End Class
