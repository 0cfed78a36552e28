' The start, through FrmMDI as the program joins it, and the login it asks.
Public Class StartTests

    <Fact>
    Sub The_user_logs_in_and_the_main_window_shows_with_its_menus()
        ' AvviaProgramma runs the start as the program does; the checks then expect an admin login
        ' (type 0), an open Db connection (state 1) and the menus available.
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
        ' The callback runs once per answer to the login form: a wrong password first, then
        ' "admin", so tentativi reaches 2 and only one message is collected.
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

    ' An ini without maxrecord, primoAvvio or the colour of the required fields: the start goes
    ' on with the defaults.
    <Fact>
    Sub The_start_keeps_its_defaults_when_the_ini_lacks_optional_keys()
        AvviaProgramma()
        Dim ini = fileini
        Dim ridotto = IO.Path.GetTempFileName()
        ' The reduced copy keeps every ini line except those starting with maxrecord, primoAvvio
        ' or colore.
        IO.File.WriteAllLines(ridotto, IO.File.ReadAllLines(ini).Where(Function(r) Not r.StartsWith("maxrecord") AndAlso Not r.StartsWith("primoAvvio") AndAlso Not r.StartsWith("colore")))
        Dim colore = coloreCampiObbligatori
        fileini = ridotto
        Try
            ' Only the FrmMDI_Load handler is run again, reading the reduced ini.
            ComeUtente(Sub() Chiama(Forms.FrmMDI, "FrmMDI_Load", Forms.FrmMDI, EventArgs.Empty), Sub(f) Accedi(f, "admin"))
        Finally
            fileini = ini
            IO.File.Delete(ridotto)
        End Try
        ' With maxrecord missing, the record limit falls back to 1000, and the colour stays
        ' unchanged.
        Assert.Equal(1000, cerca_NRecords)
        Assert.Equal(colore, coloreCampiObbligatori)
        Assert.True(Forms.FrmMDI.Enabled)
        Assert.Equal("ADMIN", NomeUtente)
    End Sub
End Class
