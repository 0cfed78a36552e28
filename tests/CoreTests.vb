' The ground every job stands on: the ini, the connection, the pick list, and the given T-SQL on MariaDB.
Public Class CoreTests

    Public Sub New()
        Collega()
    End Sub

    <Fact>
    Sub Connettidb_opens_the_database_the_ini_names()
        Assert.Equal("mssql", TipoDataBase)
        Assert.Equal("forecash", DECRIPTA(PasswordXXX))
        Assert.Equal(1, CInt(Db.State))
        Assert.Equal("xx_forecash", CStr(Valore("SELECT DATABASE()")).ToLower())
    End Sub

    <Fact>
    Sub LeggiINI_ignores_case_and_answers_nn_trovato_when_absent()
        Assert.Equal(LeggiINI(fileini, "DATABASE", "DataBase"), LeggiINI(fileini, "database", "DATABASE"))
        Assert.Equal("nn trovato", LeggiINI(fileini, "DATABASE", "NonEsiste"))
        Assert.Equal("nn trovato", LeggiINI(fileini, "NonEsiste", "host"))
    End Sub

    ' FrmMDI.Avvio.vb MenuItem33: the AA_Parametri list in the pick list.
    <Fact>
    Sub Riempio_elenco_fills_the_pick_list_from_a_given_query()
        Dim Frmelenco = Forms.Frmelenco
        QryElenco = "SELECT * from AA_Parametri ORDER BY Id"
        RSElenco.Open(QryElenco, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        Dim righe As Integer = RSElenco.RecordCount
        Call riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "Righe incomplete partitari", 1000, 1000, False, Nothing, 0, False)
        RSElenco.Close()
        Assert.True(righe > 0)
        Assert.Equal(righe, Frmelenco.ListView1.Items.Count)
        Assert.Equal(CStr(Valore("SELECT Min(Id) from AA_Parametri")), Frmelenco.ListView1.Items(0).SubItems(1).Text)
        Assert.Contains("F5", Frmelenco.Text)
    End Sub

    ' Given SQL with T-SQL forms MariaDB rejects, run as the program runs it.
    <Fact>
    Sub Given_TSQL_runs_on_MariaDB()
        ' TOP (FrmRegFineMese)
        Assert.NotNull(Valore("Select Top 1 FixDate From XX_Actual"))
        ' ISNULL (FrmMDI, ListaRigheIncompleteBCORicalcolato)
        Dim n = Valore("SELECT count(*) from XX_BCORettificato_New where Commessa = '' or ISNULL(Gruppo,'') = '' or ISNULL(Riga,0) = 0")
        Assert.NotNull(n)
        ' CONVERT style 102 (FrmMDI, ElencoPartiteAperteDal)
        Assert.Equal(CLng(Valore("Select count(*) from XX_Partite where Bloccata = 0")),
                     CLng(Valore("Select count(*) from XX_Partite where TbModified >= CONVERT(DATETIME, '1900-01-01 00:00', 102) and Bloccata = 0")))
        ' db.dbo.table and Len (FrmMDI, ElencoPartiteSenzaPrimanota)
        NDataBase = "Briririo_Net"
        Valore("Select A.PymtSchedId, A.CustSupp, B.LogNo, A.* from " & NDataBase & ".dbo.MA_PyblsRcvblsDetails as A Left Join " & NDataBase & ".dbo.MA_PyblsRcvbls as B on A.PymtSchedId = B.PymtSchedId where A.JournalEntryId = 0 and A.InstallmentType = 5505024 and Year(A.OpeningDate)*100 + Month(A.OpeningDate) > 201908 and Len(A.CustSupp) = 5 and CRRefType <> 27066425")
    End Sub
End Class
