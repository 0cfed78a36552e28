Imports ADODB
Module Mod_IEgo

    ''' <summary>
    ''' Computes the next dossier number for a company code. The query takes the rows of
    ''' DW_Documenti whose BarCode starts with Azienda and sorts by length before text, so that "10"
    ''' ranks above "9". Val reads the leading digits of the top Fascicolo, so a stored "12IE"
    ''' yields 12. One is added to that number. For example, the top "12IE" for company "IE" returns
    ''' "13IE", and no rows at all returns 1 followed by the company code.
    ''' </summary>
    Public Function CreaFascicolo(Azienda As String) As String
        Dim rsContatore As New Recordset
        Dim NFascicolo As String

        ' Sorting by Len(Fascicolo) first makes longer numbers win. This keeps the order numeric
        ' even though Fascicolo is text and carries the company code as a suffix.
        rsContatore.Open("Select Top 1 Fascicolo from DW_Documenti where Left(BarCode,2) = '" & Replace(Azienda, "'", "''") & "' order by Len(Fascicolo) desc, Fascicolo desc", db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        Dim numerofasc As Long

        ' With no prior dossier for the company, the counter starts from 0, so the first number
        ' handed out is 1.
        If rsContatore.EOF Then
            numerofasc = 0
        Else
            numerofasc = Val(rsContatore.Fields("Fascicolo").Value)
        End If
        numerofasc = numerofasc + 1
        NFascicolo = Format(numerofasc, "")
        If Azienda <> "OL" Then NFascicolo = numerofasc & Azienda


        CreaFascicolo = NFascicolo
    End Function

    ''' <summary>
    ''' Moves every XX_ working table into its ZZ_ archive twin and empties the source, all inside
    ''' one transaction on db. It then records the archived period in ZZ_Periodi. Any failure rolls
    ''' back all copies, truncations and the period row, hides the progress controls and shows the
    ''' error text.
    ''' </summary>
    Public Sub Archivia(Descr As String)

        Dim frm As FrmMDI
        ' The progress label and bar belong to the default FrmMDI instance. They are shown here
        ' and hidden again on both the success and the failure paths.
        frm = FrmMDI
        frm.Label1.Visible = True
        frm.ProgressBar1.Visible = True

        frm.ProgressBar1.Maximum = 16
        ' The transaction starts before the Try block, so the Catch can always roll it back.
        ' TRUNCATE TABLE takes part in SQL Server transactions, so emptied tables are restored on
        ' rollback.
        db.BeginTrans()
        Try

        ' The FixDate of the extraction being archived (not the newest in the archive, which is
        ' another one after an older extraction has been restored).
        RSElenco.Open("Select Max(FixDate) as FixDate FROM XX_SaldiBancaMese", db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        Dim StrData = "CONVERT(DATETIME, '" & Format(RSElenco.Fields("FixDate").Value, "yyyy-MM-dd HH:mm") & "', 102)"
        RSElenco.Close()

        frm.Label1.Text = "Archiviazione tabella XX_Actual"
        ' DoEvents lets the form repaint the new label text before the next long-running statement
        ' blocks the UI thread.
        Application.DoEvents()
        ' Each table follows the same pair of steps: copy all rows with INSERT…SELECT *, then
        ' truncate the source. SELECT * relies on each ZZ_ table having the same column order as
        ' its XX_ twin.
        db.Execute("INSERT INTO ZZ_Actual Select * from XX_Actual")
        db.Execute("Truncate Table XX_Actual")
        frm.ProgressBar1.Value = 1
        frm.ProgressBar1.Update()
        Application.DoEvents()

        frm.Label1.Text = "Archiviazione tabella XX_Actual_Fittizie"
        Application.DoEvents()
        db.Execute("INSERT INTO ZZ_Actual_Fittizie Select * from XX_Actual_Fittizie")
        db.Execute("Truncate Table XX_Actual_Fittizie")
        frm.ProgressBar1.Value += 1
        frm.ProgressBar1.Update()
        Application.DoEvents()

        frm.Label1.Text = "Archiviazione tabella XX_BCORettificato_New"
        Application.DoEvents()
        db.Execute("INSERT INTO ZZ_BCORettificato_New Select * from XX_BCORettificato_New")
        db.Execute("Truncate Table XX_BCORettificato_New")
        frm.ProgressBar1.Value += 1
        frm.ProgressBar1.Update()
        Application.DoEvents()


        frm.Label1.Text = "Archiviazione tabella XX_BilanciPerCommesse"
        Application.DoEvents()
        db.Execute("INSERT INTO ZZ_BilanciPerCommesse Select * from XX_BilanciPerCommesse")
        db.Execute("Truncate Table XX_BilanciPerCommesse")
        frm.ProgressBar1.Value += 1
        frm.ProgressBar1.Update()
        Application.DoEvents()


        frm.Label1.Text = "Archiviazione tabella XX_Fidi"
        Application.DoEvents()
        db.Execute("INSERT INTO ZZ_Fidi Select * from XX_Fidi")
        db.Execute("Truncate Table XX_Fidi")
        frm.ProgressBar1.Value += 1
        Application.DoEvents()


        frm.Label1.Text = "Archiviazione tabella XX_IVA"
        Application.DoEvents()
        db.Execute("INSERT INTO ZZ_IVA Select * from XX_IVA")
        db.Execute("Truncate Table XX_IVA")
        frm.ProgressBar1.Value += 1
        frm.ProgressBar1.Update()
        Application.DoEvents()

        frm.Label1.Text = "Archiviazione tabella XX_Partite"
        Application.DoEvents()
        db.Execute("INSERT INTO ZZ_Partite Select * from XX_Partite")
        db.Execute("Truncate Table XX_Partite")
        frm.ProgressBar1.Value += 1
        Application.DoEvents()


        frm.Label1.Text = "Archiviazione tabella XX_PartiteAcconti"
        Application.DoEvents()
        db.Execute("INSERT INTO ZZ_PartiteAcconti Select * from XX_PartiteAcconti")
        db.Execute("Truncate Table XX_PartiteAcconti")
        frm.ProgressBar1.Value += 1
        Application.DoEvents()

        frm.Label1.Text = "Archiviazione tabella XX_PrevisionaliExtra"
        Application.DoEvents()
        db.Execute("INSERT INTO ZZ_PrevisionaliExtra Select * from XX_PrevisionaliExtra")
        db.Execute("Truncate Table XX_PrevisionaliExtra")
        frm.ProgressBar1.Value += 1
        frm.ProgressBar1.Update()
        Application.DoEvents()

        frm.Label1.Text = "Archiviazione tabella XX_RegFineMese"
        Application.DoEvents()
        db.Execute("INSERT INTO ZZ_RegFineMese Select * from XX_RegFineMese")
        db.Execute("Truncate Table XX_RegFineMese")
        frm.ProgressBar1.Value += 1
        frm.ProgressBar1.Update()
        Application.DoEvents()

        frm.Label1.Text = "Archiviazione tabella XX_SaldiBanca"
        Application.DoEvents()
        db.Execute("INSERT INTO ZZ_SaldiBanca Select * from XX_SaldiBanca")
        db.Execute("Truncate Table XX_SaldiBanca")
        frm.ProgressBar1.Value += 1
        frm.ProgressBar1.Update()
        Application.DoEvents()

        frm.Label1.Text = "Archiviazione tabella XX_SaldiBancaMese"
        Application.DoEvents()
        db.Execute("INSERT INTO ZZ_SaldiBancaMese Select * from XX_SaldiBancaMese")
        db.Execute("Truncate Table XX_SaldiBancaMese")
        frm.ProgressBar1.Value += 1
        frm.ProgressBar1.Update()
        Application.DoEvents()

        frm.Label1.Text = "Archiviazione tabella XX_SaldiBancaMese_Fittizie"
        Application.DoEvents()
        db.Execute("INSERT INTO ZZ_SaldiBancaMese_Fittizie Select * from XX_SaldiBancaMese_Fittizie")
        db.Execute("Truncate Table XX_SaldiBancaMese_Fittizie")
        frm.ProgressBar1.Value += 1
        frm.ProgressBar1.Update()
        Application.DoEvents()


        ' The values needed for the ZZ_Periodi row come from AA_Parametri. Ids 1, 2 and 3 are
        ' read; any other id is ignored.
        Dim RsParametri As New Recordset
        Dim EsercizioOld As Integer
        Dim EsercizioNew As Integer
        Dim MeseApertura As Integer
        Dim Righe As Integer
        RsParametri.Open("Select Id, Valore FROM AA_Parametri", db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

        ' Every row is scanned. If an id appears twice, the last one read wins; if an id is
        ' missing, its variable stays at 0.
        While Not RsParametri.EOF
            Select Case RsParametri.Fields("Id").Value

                Case 1
                    EsercizioOld = RsParametri.Fields("Valore").Value
                Case 2

                    EsercizioNew = RsParametri.Fields("Valore").Value

                Case 3
                    MeseApertura = RsParametri.Fields("Valore").Value

            End Select
            RsParametri.MoveNext()
        End While

        RsParametri.Close()

        ' The insert lists no column names, so the values must match ZZ_Periodi's column order.
        ' That order is FixDate, MeseApertura, EsercizioNew, EsercizioOld, the description with
        ' its quotes doubled, and 0. Righe receives the count of affected rows.
        db.Execute("Insert INTO ZZ_Periodi Values(" & StrData & ", " & MeseApertura & ", " & EsercizioNew & ", " & EsercizioOld & ", '" & Replace(Descr, "'", "''") & "', 0)", Righe)
        db.CommitTrans()

        Catch ex As Exception
            db.RollbackTrans()
            If RSElenco.State = ObjectStateEnum.adStateOpen Then RSElenco.Close()
            frm.Label1.Visible = False
            frm.ProgressBar1.Visible = False
            MsgBox(ErrorToString())
            Exit Sub
        End Try

        MsgBox("Archiviazione terminata", MsgBoxStyle.Information, "A T T E N Z I O N E !!!")

        frm.Label1.Visible = False
        frm.ProgressBar1.Visible = False
        frm = Nothing

    End Sub

    ''' <summary>
    ''' Refreshes the SZ_ snapshot tables from the current XX_ working tables inside one
    ''' transaction. Unlike Archivia, it leaves the XX_ tables untouched and replaces the previous
    ''' SZ_ contents. It then copies parameters 2 and 3 into parameters 13 and 14. On failure
    ''' everything is rolled back and the error text is shown.
    ''' </summary>
    Public Sub Pubblica()


        db.BeginTrans()
        Dim frm As FrmMDI
        frm = FrmMDI
        Try
        frm.Label1.Visible = True
        frm.ProgressBar1.Visible = True

        frm.ProgressBar1.Maximum = 13
        frm.ProgressBar1.Value = 0
        ' The label texts are the same as in Archivia, although this routine copies into SZ_
        ' tables.
        frm.Label1.Text = "Archiviazione tabella XX_Actual"
        Application.DoEvents()
        ' Each step truncates the target first and then copies, so after a commit every SZ_ table
        ' holds exactly the current XX_ rows and nothing from earlier publications.
        db.Execute("Truncate Table SZ_Actual")
        db.Execute("INSERT INTO SZ_Actual Select * from XX_Actual")
        frm.ProgressBar1.Value += 1
        frm.ProgressBar1.Update()
        Application.DoEvents()

        frm.Label1.Text = "Archiviazione tabella XX_Actual_Fittizie"
        Application.DoEvents()
        db.Execute("Truncate Table SZ_Actual_Fittizie")
        db.Execute("INSERT INTO SZ_Actual_Fittizie Select * from XX_Actual_Fittizie")
        frm.ProgressBar1.Value += 1
        frm.ProgressBar1.Update()
        Application.DoEvents()

        frm.Label1.Text = "Archiviazione tabella XX_BCORettificato_New"
        Application.DoEvents()
        db.Execute("Truncate Table SZ_BCORettificato_New")
        db.Execute("INSERT INTO SZ_BCORettificato_New Select * from XX_BCORettificato_New")
        frm.ProgressBar1.Value += 1
        frm.ProgressBar1.Update()
        Application.DoEvents()


        frm.Label1.Text = "Archiviazione tabella XX_BilanciPerCommesse"
        Application.DoEvents()
        db.Execute("Truncate Table SZ_BilanciPerCommesse")
        db.Execute("INSERT INTO SZ_BilanciPerCommesse Select * from XX_BilanciPerCommesse")
        frm.ProgressBar1.Value += 1
        frm.ProgressBar1.Update()
        Application.DoEvents()


        frm.Label1.Text = "Archiviazione tabella XX_Fidi"
        Application.DoEvents()
        db.Execute("Truncate Table SZ_Fidi")
        db.Execute("INSERT INTO SZ_Fidi Select * from XX_Fidi")
        frm.ProgressBar1.Value += 1
        Application.DoEvents()

        frm.Label1.Text = "Archiviazione tabella XX_IVA"
        Application.DoEvents()
        db.Execute("Truncate Table SZ_IVA")
        db.Execute("INSERT INTO SZ_IVA Select * from XX_IVA")
        frm.ProgressBar1.Value += 1
        frm.ProgressBar1.Update()
        Application.DoEvents()

        frm.Label1.Text = "Archiviazione tabella XX_Partite"
        Application.DoEvents()
        db.Execute("Truncate Table SZ_Partite")
        db.Execute("INSERT INTO SZ_Partite Select * from XX_Partite")
        frm.ProgressBar1.Value += 1
        Application.DoEvents()


        frm.Label1.Text = "Archiviazione tabella XX_PartiteAcconti"
        Application.DoEvents()
        db.Execute("Truncate Table SZ_PartiteAcconti")
        db.Execute("INSERT INTO SZ_PartiteAcconti Select * from XX_PartiteAcconti")
        frm.ProgressBar1.Value += 1
        Application.DoEvents()

        frm.Label1.Text = "Archiviazione tabella XX_PrevisionaliExtra"
        Application.DoEvents()
        db.Execute("Truncate Table SZ_PrevisionaliExtra")
        db.Execute("INSERT INTO SZ_PrevisionaliExtra Select * from XX_PrevisionaliExtra")
        frm.ProgressBar1.Value += 1
        frm.ProgressBar1.Update()
        Application.DoEvents()

        frm.Label1.Text = "Archiviazione tabella XX_RegFineMese"
        Application.DoEvents()
        db.Execute("Truncate Table SZ_RegFineMese")
        db.Execute("INSERT INTO SZ_RegFineMese Select * from XX_RegFineMese")
        frm.ProgressBar1.Value += 1
        frm.ProgressBar1.Update()
        Application.DoEvents()

        frm.Label1.Text = "Archiviazione tabella XX_SaldiBanca"
        Application.DoEvents()
        db.Execute("Truncate Table SZ_SaldiBanca")
        db.Execute("INSERT INTO SZ_SaldiBanca Select * from XX_SaldiBanca")
        frm.ProgressBar1.Value += 1
        frm.ProgressBar1.Update()
        Application.DoEvents()

        frm.Label1.Text = "Archiviazione tabella XX_SaldiBancaMese"
        Application.DoEvents()
        db.Execute("Truncate Table SZ_SaldiBancaMese")
        db.Execute("INSERT INTO SZ_SaldiBancaMese Select * from XX_SaldiBancaMese")
        frm.ProgressBar1.Value += 1
        frm.ProgressBar1.Update()
        Application.DoEvents()

        frm.Label1.Text = "Archiviazione tabella XX_SaldiBancaMese_Fittizie"
        Application.DoEvents()
        db.Execute("Truncate Table SZ_SaldiBancaMese_Fittizie")
        db.Execute("INSERT INTO SZ_SaldiBancaMese_Fittizie Select * from XX_SaldiBancaMese_Fittizie")
        frm.ProgressBar1.Value += 1
        frm.ProgressBar1.Update()
        Application.DoEvents()


        ' These updates record next to the snapshot the values of parameters 2 and 3, which
        ' Archivia reads as EsercizioNew and MeseApertura. Each uses a subquery on the same table,
        ' so parameter 13 takes parameter 2's value as it stands at that moment.
        db.Execute("Update AA_Parametri Set Valore = (Select Valore From AA_Parametri where Id = 2) where Id = 13")
        db.Execute("Update AA_Parametri Set Valore = (Select Valore From AA_Parametri where Id = 3) where Id = 14")

        db.CommitTrans()

        Catch ex As Exception
            db.RollbackTrans()
            frm.Label1.Visible = False
            frm.ProgressBar1.Visible = False
            MsgBox(ErrorToString())
            Exit Sub
        End Try

        MsgBox("Archiviazione terminata", MsgBoxStyle.Information, "A T T E N Z I O N E !!!")

        frm.Label1.Visible = False
        frm.ProgressBar1.Visible = False
        frm = Nothing

    End Sub

    ''' <summary>
    ''' Adds debit and credit amounts to the monthly general-ledger balance row of one account in
    ''' the given database. If no row exists yet for that account, year and month, a zeroed row is
    ''' created first. DtaReg must be text in dd/MM/yyyy form: characters 7–10 give the year and
    ''' characters 4–5 the month. Unlike AggiornaSaldiContabili, this routine does not filter on
    ''' BalanceYear and does not touch job or cost-centre balances.
    ''' </summary>
    Sub AggiornaSaldiConti(DataBase As String, Conto As String, DtaReg As String, ImportoDare As Double, ImportoAvere As Double)
        Dim RsSaldi As New Recordset

        ' The balance row is identified by account, fiscal year, month and the fixed BalanceType
        ' and Nature codes. The optimistic lock type makes the recordset updatable so the row can
        ' be changed in place.
        RsSaldi.Open("Select * from " & DataBase & ".dbo.MA_ChartOfAccountsBalances where Account = '" & Replace(Conto, "'", "''") & "' and FiscalYear = " & DtaReg.Substring(6, 4) & " and BalanceMonth = " &
                       DtaReg.Substring(3, 2) & " and BalanceType = 3145730 and Nature = 9306113", db, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockOptimistic)


        ''*************   AGGIORNO SALDI SUI CONTI GENERALI *************
        If RsSaldi.EOF Then
            ' The new row gets the same keys used in the query, plus zero Debit and Credit, so
            ' that the additions below start from 0.
            RsSaldi.AddNew()
            RsSaldi.Fields("Account").Value = Conto
            RsSaldi.Fields("FiscalYear").Value = DtaReg.Substring(6, 4)
            RsSaldi.Fields("BalanceYear").Value = DtaReg.Substring(6, 4)
            RsSaldi.Fields("BalanceType").Value = 3145730
            RsSaldi.Fields("BalanceMonth").Value = DtaReg.Substring(3, 2)
            RsSaldi.Fields("Debit").Value = 0
            RsSaldi.Fields("Credit").Value = 0
            RsSaldi.Fields("Nature").Value = 9306113
            RsSaldi.Fields("Currency").Value = "EUR"
            RsSaldi.Fields("TbModifiedID").Value = 0

        End If

        ' This runs for both new and existing rows, adding to any amounts already booked for the
        ' month.
        RsSaldi.Fields("Debit").Value += ImportoDare
        RsSaldi.Fields("Credit").Value += ImportoAvere

        RsSaldi.Fields("TbModifiedID").Value = 0
        RsSaldi.Update()
        RsSaldi.Close()

    End Sub


    ''' <summary>
    ''' Creates the deferral entries for one journal line (PNId, PNSubId), all in one transaction.
    ''' First it copies the original entry as a base entry, with the line's sign reversed and a
    ''' balancing counterpart line, and also copies its cost-accounting entry. Then it splits the
    ''' line amount over the months of its use period by day count. For each month i it writes entry
    ''' PNCABaseEntryId+i and cost entry PNCAEntryId+i, and updates the balances. At the end it
    ''' advances both id counters.
    ''' </summary>
    Sub GeneraRisconti(ByVal Azienda As String, ByVal DataBase As String, ByVal PNId As Long, ByVal PNSubId As Integer, Simulation As String)

        Dim Rs1 As New Recordset
        Dim Rs2 As New Recordset
        Dim Rs3 As New Recordset
        Dim DataDa As Date
        Dim DataA As Date
        Dim DataRegistrazione As Date
        Dim Ind As Integer
        Dim Importo As Double
        ' This array holds one amount per month, filled from index 1; its upper bound of 36 caps
        ' the number of months a use period can span. MesiPN holds the matching year*100+month key
        ' at each index.
        Dim RiscontiMese(36) As Double
        Dim MesiPN(36) As Long
        Dim ImportoGiornaliero As Double
        Dim PNCAId As Long
        Dim PNCABaseEntryId As Long
        Dim PNCAEntryId As Long
        Dim ContoContropartita As String
        Dim FineMeseInizio As Date
        Dim ImportoDare As Double
        Dim ImportoAvere As Double
        Dim TotaleInser As Double
        ' QuotaRiga is indexed by the Line number of each original cost-accounting detail line. It
        ' stores that line's share of the total amount, which is later used to split each monthly
        ' amount in the same proportions.
        Dim QuotaRiga(100) As Double
        Dim GiorniMese(12) As Integer
        GiorniMese(1) = 31
        GiorniMese(2) = 28
        GiorniMese(3) = 31
        GiorniMese(4) = 30
        GiorniMese(5) = 31
        GiorniMese(6) = 30
        GiorniMese(7) = 31
        GiorniMese(8) = 31
        GiorniMese(9) = 30
        GiorniMese(10) = 31
        GiorniMese(11) = 30
        GiorniMese(12) = 31

        db.BeginTrans()
        Try

            Rs1.Open("Select * from " & DataBase & ".dbo.MA_IDNumbers where CodeType = 3801095", db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, CommandTypeEnum.adCmdText)
            PNCABaseEntryId = Rs1.Fields("LastId").Value
            Rs1.Close()
            Rs1.Open("Select * from " & DataBase & ".dbo.MA_IDNumbers where CodeType = 3801102", db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, CommandTypeEnum.adCmdText)
            PNCAEntryId = Rs1.Fields("LastId").Value
            Rs1.Close()

            PNCABaseEntryId += 1
            PNCAEntryId += 1


            '****************  PRIMA NOTA SEZIONALE    *******************
            Rs1.Open("Select * from " & DataBase & ".dbo.MA_JournalEntries where JournalEntryId = " & PNId, db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

            ' Filtering on JournalEntryId 0 gives an updatable recordset with the table's columns,
            ' which serves only as the target for AddNew. The same pattern is used for every Rs2,
            ' Rs3 and RS6 opened on "= 0" below.
            Rs2.Open("Select * From " & DataBase & ".dbo.MA_JournalEntries where JournalEntryId = 0", db, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockOptimistic)
            Rs3.Open("Select * From " & DataBase & ".dbo.MA_JournalEntriesForecast where JournalEntryId = 0", db, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockOptimistic)
            Rs2.AddNew()
            ' All columns are copied by position. This works because source and target are both
            ' SELECT * on the same table, so the positions line up. Only the columns set
            ' afterwards differ from the original.
            For Ind = 0 To Rs1.Fields.Count - 1
                Rs2.Fields(Ind).Value = Rs1.Fields(Ind).Value
            Next
            Rs2.Fields("CodeType").Value = 5177344
            Rs2.Fields("JournalEntryId").Value = PNCABaseEntryId
            Rs2.Fields("AccTpl").Value = "PREVIRS"
            Rs2.Fields("RefNo").Value = Hex(PNId) & "-" & PNSubId
            Rs2.Fields("DocNo").Value = "PREV-R"
            Rs2.Fields("Nature").Value = 9306113
            Rs2.Fields("LastSubID").Value = 2
            Rs2.Fields("TBCreated").Value = Now()
            Rs2.Fields("TbModified").Value = Now()
            Rs2.Fields("TBCreatedID").Value = 0
            Rs2.Fields("TbModifiedID").Value = 0
            Rs2.Fields("TransactionType").Value = 6225920


            ' Each journal header gets a companion MA_JournalEntriesForecast row with the same
            ' JournalEntryId and the Simulation code. Here SimulationDate is the 1 January of the
            ' posting year.
            Rs3.AddNew()
            Rs3.Fields("AccTpl").Value = "PREVIRS"
            Rs3.Fields("TransactionType").Value = "6225920"
            Rs3.Fields("PostingDate").Value = Rs2.Fields("PostingDate").Value
            Rs3.Fields("Automatic").Value = 1
            Rs3.Fields("Simulation").Value = Simulation
            Rs3.Fields("SimulationDate").Value = "01/01/" & Year(Rs2.Fields("PostingDate").Value)
            Rs3.Fields("JournalEntryId").Value = Rs2.Fields("JournalEntryId").Value
            Rs3.Fields("TBCreated").Value = Now()
            Rs3.Fields("TBModified").Value = Now()
            Rs3.Update()

            DataRegistrazione = Rs2.Fields("PostingDate").Value
            Rs2.Update()

            Rs1.Close()
            Rs2.Close()
            Rs3.Close()


            '****************  PRIMA NOTA CONTABILE    *******************

            Rs1.Open("Select * from " & DataBase & ".dbo.MA_JournalEntriesGLDetail where JournalEntryId = " & PNId & " and SubId = " & PNSubId, db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

            ' If the original entry has no line with this SubId, the rollback also discards the
            ' base header inserted above, and the routine ends without a message.
            If Rs1.EOF Then
                db.RollbackTrans()
                Exit Sub
            End If

            ''************** INSERIMENTO PARTITA DARE
            Rs2.Open("Select * From " & DataBase & ".dbo.MA_JournalEntriesGLDetail where JournalEntryId = 0", db, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockOptimistic)
            Rs3.Open("Select * from BCO_PNotaRGenRisc where IdPNota = 0", db, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockOptimistic)

            Rs2.AddNew()
            For Ind = 0 To Rs1.Fields.Count - 1
                Rs2.Fields(Ind).Value = Rs1.Fields(Ind).Value
            Next
            Rs2.Fields("JournalEntryId").Value = PNCABaseEntryId
            Rs2.Fields("Line").Value = 1
            Rs2.Fields("SubId").Value = 1
            Rs2.Fields("AccRsn").Value = "PREVI"
            If Rs1.Fields("DebitCreditSign").Value = 4980736 Then
                Rs2.Fields("DebitCreditSign").Value = 4980737
                ImportoAvere = Rs1.Fields("Amount").Value
            Else
                Rs2.Fields("DebitCreditSign").Value = 4980736
                ImportoDare = Rs1.Fields("Amount").Value
            End If
            Rs2.Fields("CodeType").Value = 5177344
            Rs2.Fields("CustSupp").Value = ""
            Rs2.Fields("Nature").Value = 9306113
            Rs2.Fields("AccrualDeferralTot").Value = 0
            Rs2.Fields("StartingOfUseDate").Value = "31/12/1799"
            Rs2.Fields("EndingOfUseDate").Value = "31/12/1799"

            Rs2.Fields("TBCreated").Value = Now()
            Rs2.Fields("TbModified").Value = Now()
            Rs2.Fields("TBCreatedID").Value = 0
            Rs2.Fields("TbModifiedID").Value = 0

            DataDa = Rs1.Fields("StartingOfUseDate").Value
            DataA = Rs1.Fields("EndingOfUseDate").Value
            Importo = Rs1.Fields("Amount").Value

            If Rs1.Fields("Account").Value.ToString.Substring(0, 2) = "CB" Or Rs1.Fields("Account").Value.ToString.Substring(0, 2) = "CC" Then
                ContoContropartita = "AD0102010010"
            Else
                ContoContropartita = "BE0102010010"
            End If

            ' BCO_PNotaRGenRisc records which original line was deferred, with its period and
            ' amount. CancellaRisconto deletes this row by company, entry id and line number.
            Rs3.AddNew()
            Rs3.Fields("Azienda").Value = Azienda
            Rs3.Fields("IdPNota").Value = Rs1.Fields("JournalEntryId").Value
            Rs3.Fields("Riga").Value = PNSubId
            Rs3.Fields("Conto").Value = Rs1.Fields("Account").Value
            Rs3.Fields("DtaComp").Value = Rs1.Fields("PostingDate").Value
            Rs3.Fields("DataInizioGod").Value = Rs1.Fields("StartingOfUseDate").Value
            Rs3.Fields("DataFineGod").Value = Rs1.Fields("EndingOfUseDate").Value
            Rs3.Fields("Importo").Value = Rs1.Fields("Amount").Value
            Rs3.Fields("TotRatRisc").Value = Rs1.Fields("Amount").Value
            Rs3.Fields("Stato").Value = "OK"
            Rs3.Update()

            Rs2.Update()

            ''************** INSERIMENTO PARTITA AVERE
            Rs2.AddNew()
            For Ind = 0 To Rs1.Fields.Count - 1
                Rs2.Fields(Ind).Value = Rs1.Fields(Ind).Value
            Next
            Rs2.Fields("JournalEntryId").Value = PNCABaseEntryId
            Rs2.Fields("Line").Value = 2
            Rs2.Fields("SubId").Value = 2
            Rs2.Fields("Account").Value = ContoContropartita
            If Rs1.Fields("DebitCreditSign").Value = 4980737 Then
                Rs2.Fields("DebitCreditSign").Value = 4980737
            Else
                Rs2.Fields("DebitCreditSign").Value = 4980736
            End If

            Rs2.Fields("CodeType").Value = 5177344
            Rs2.Fields("AccRsn").Value = "PREVI"
            Rs2.Fields("CustSupp").Value = ""
            Rs2.Fields("Nature").Value = 9306113
            Rs2.Fields("AccrualDeferralTot").Value = 0
            Rs2.Fields("StartingOfUseDate").Value = "31/12/1799"
            Rs2.Fields("EndingOfUseDate").Value = "31/12/1799"
            Rs2.Fields("TBCreated").Value = Now()
            Rs2.Fields("TbModified").Value = Now()
            Rs2.Fields("TBCreatedID").Value = 0
            Rs2.Fields("TbModifiedID").Value = 0

            Rs2.Update()
            Rs1.Close()
            Rs2.Close()
            Rs3.Close()

            ' Format "0.00" has no thousands separator, so swapping a comma for a dot only changes
            ' the decimal mark. For example, 1234.5 formatted as "1234,50" under a comma-decimal
            ' culture becomes "1234.50", which SQL reads as a number.
            db.Execute("Update " & DataBase & ".dbo.MA_JournalEntries Set TotalAmount = " & Replace(Format(Importo, "0.00"), ",", ".") & " where JournalEntryId = " & PNCABaseEntryId)

            '****************  COST ACCOUNTING   *******************

            Rs1.Open("Select * from " & DataBase & ".dbo.MA_CostAccEntries where CRRefId = " & PNId & " and CRRefSubId = " & PNSubId, db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

            ' A missing cost-accounting entry undoes everything inserted so far and names the
            ' journal entry in the message.
            If Rs1.EOF Then
                db.RollbackTrans()
                MsgBox("Attenzione!! Manca scrittura nella contabilità analitica per la scrittura numero " & PNId)
                Exit Sub
            End If

            Rs2.Open("Select * From " & DataBase & ".dbo.MA_CostAccEntries where JournalEntryId = 0", db, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockOptimistic)

            Rs2.AddNew()
            For Ind = 0 To Rs1.Fields.Count - 1
                Rs2.Fields(Ind).Value = Rs1.Fields(Ind).Value
            Next

            ' The cost entry header uses its own pair of sign codes. It is reversed the same way
            ' as the journal line, 8192000 becoming 8192001 and the reverse.
            If Rs1.Fields("DebitCreditSign").Value = 8192000 Then
                Rs2.Fields("DebitCreditSign").Value = 8192001
            Else
                Rs2.Fields("DebitCreditSign").Value = 8192000
            End If

            Rs2.Fields("JournalEntryId").Value = PNCABaseEntryId
            Rs2.Fields("EntryId").Value = PNCAEntryId
            PNCAId = Rs1.Fields("EntryId").Value

            Rs2.Fields("CodeType").Value = 7995394
            Rs2.Fields("RefNo").Value = Hex(PNId) & "-" & PNSubId
            Rs2.Fields("DocNo").Value = "PREV-R"
            Rs2.Fields("RefDocNo").Value = ""
            Rs2.Fields("Notes").Value = "Risc-" & Simulation & "-" & PNId
            Rs2.Fields("CRRefType").Value = 27066368
            Rs2.Fields("CRRefId").Value = PNCABaseEntryId
            Rs2.Fields("CRRefSubId").Value = 1
            Rs2.Fields("TBCreated").Value = Now()
            Rs2.Fields("TbModified").Value = Now()
            Rs2.Fields("TBCreatedID").Value = 0
            Rs2.Fields("TbModifiedID").Value = 0

            Rs2.Update()

            Rs1.Close()
            Rs2.Close()

            Rs1.Open("Select * from " & DataBase & ".dbo.MA_CostAccEntriesDetail where EntryId = " & PNCAId, db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            Rs2.Open("Select * From " & DataBase & ".dbo.MA_CostAccEntriesDetail where EntryId = 0", db, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockOptimistic)
            Do While Not Rs1.EOF
                Rs2.AddNew()
                For Ind = 0 To Rs1.Fields.Count - 1
                    Rs2.Fields(Ind).Value = Rs1.Fields(Ind).Value
                Next
                Rs2.Fields("CodeType").Value = 7995394
                Rs2.Fields("EntryId").Value = PNCAEntryId
                If Rs1.Fields("DebitCreditSign").Value = 4980736 Then
                    Rs2.Fields("DebitCreditSign").Value = 4980737
                    Ind = 1
                Else
                    Rs2.Fields("DebitCreditSign").Value = 4980736
                    Ind = 0
                End If
                Rs2.Fields("TBCreated").Value = Now()
                Rs2.Fields("TbModified").Value = Now()
                Rs2.Fields("TBCreatedID").Value = 0
                Rs2.Fields("TbModifiedID").Value = 0
                ' The share of each detail line in the total is stored; for example, a detail of
                ' 300 on an amount of 1200 gives 0.25 for that Line number.
                QuotaRiga(Rs1.Fields("Line").Value) = Rs1.Fields("Amount").Value / Importo

                Rs2.Update()

                ' The balances for the reversed detail are booked in the month and year of the
                ' original detail's AccrualDate, with Storno False so the amount is added.
                AggiornaSaldiContabili(DataBase, Rs1.Fields("Account").Value, Rs1.Fields("Job").Value, Rs1.Fields("CostCenter").Value, Rs1.Fields("Amount").Value, Month(Rs1.Fields("AccrualDate").Value), Year(Rs1.Fields("AccrualDate").Value), Ind, False)

                Rs1.MoveNext()
            Loop

            Rs1.Close()
            Rs2.Close()

            ' Calcolo Risconti
            Dim Giorni As Integer = DateDiff("d", DataDa, DataA) + 1
            ' The last day of the start month is built as text: the day count, then the "/MM/yyyy"
            ' part taken from DataDa's dd/MM/yyyy form. CDate must read that text as
            ' day/month/year.
            FineMeseInizio = CDate(Format(Date.DaysInMonth(Year(DataDa), Month(DataDa)), "00") & "/" & Mid(Format(DataDa, "dd/MM/yyyy"), 4))
            ' Days charged to the first month, counted inclusively; a start on the 10th of a
            ' 31-day month gives 22.
            Dim GiorniInizio As Integer = DateDiff("d", DataDa, FineMeseInizio) + 1

            ImportoGiornaliero = Importo / Giorni

            Ind = 1
            Dim Ann = Year(DataDa)
            If Date.IsLeapYear(Ann) Then GiorniMese(2) = 29
            Dim DataMese As Integer = Month(DataDa)
            Dim AnnoMeseInizio As Long = (Year(DataDa) * 100) + Month(DataDa)
            Dim AnnoMeseFine As Long = (Year(DataA) * 100) + Month(DataA)
            Dim AnnoMese As Long
            ' The first month's amount is the daily amount times its days, rounded to cents.
            ' Continuing the example, 920 over 92 days gives 10 per day, and the first month gets
            ' 220.
            RiscontiMese(Ind) = System.Math.Round(ImportoGiornaliero * GiorniInizio, 2)
            TotaleInser += RiscontiMese(Ind)
            MesiPN(Ind) = Ann * 100 + Month(DataDa)
            ' When the period starts and ends in the same month, the whole amount goes to that
            ' single month, which overrides the partial amount just computed.
            If AnnoMeseInizio = AnnoMeseFine Then
                RiscontiMese(1) = Importo
                Ind = 1
            Else
                ' Each pass moves one month forward, rolling over to January of the next year and
                ' fixing February for that year, until the key passes the end month. Middle months
                ' get the daily amount times their full length. The end month gets the daily
                ' amount times DataA's day of month, plus any rounding difference so that the
                ' months add up to Importo. In the example, the months get 220, 300, 310 and 90,
                ' which total 920.
                Do While True
                    Ind += 1
                    DataMese += 1
                    If DataMese = 13 Then
                        DataMese = 1
                        Ann += 1
                        GiorniMese(2) = If(Date.IsLeapYear(Ann), 29, 28)
                    End If
                    AnnoMese = Ann * 100 + DataMese
                    If AnnoMese > AnnoMeseFine Then Exit Do
                    If AnnoMese <> AnnoMeseFine Then
                        RiscontiMese(Ind) = System.Math.Round(ImportoGiornaliero * GiorniMese(DataMese), 2)
                        TotaleInser += RiscontiMese(Ind)
                    Else
                        RiscontiMese(Ind) = System.Math.Round(ImportoGiornaliero * Val(Mid(Format(DataA, "dd/MM/yyyy"), 1, 2)), 2)
                        TotaleInser += RiscontiMese(Ind)
                        If TotaleInser <> Importo Then
                            RiscontiMese(Ind) += System.Math.Round(Importo - TotaleInser, 2)
                        End If
                    End If
                    MesiPN(Ind) = AnnoMese
                Loop
                ' The loop increments Ind once more before it finds the key past the end, so one
                ' is taken back. After this, Ind is the number of months, and indexes 1..Ind are
                ' filled.
                Ind -= 1
            End If

            Dim SuffCA As String = ""
            Dim Ind1 As Integer

            '****************  PRIMA NOTA SEZIONALE    *******************

            Rs1.Open("Select * from " & DataBase & ".dbo.MA_JournalEntries where JournalEntryId = " & PNCABaseEntryId, db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            Rs2.Open("Select * From " & DataBase & ".dbo.MA_JournalEntries where JournalEntryId = 0", db, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockOptimistic)
            Rs3.Open("Select * From " & DataBase & ".dbo.MA_JournalEntriesForecast where JournalEntryId = 0", db, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockOptimistic)
            For i = 1 To Ind

                Rs2.AddNew()
                For Ind1 = 0 To Rs1.Fields.Count - 1
                    Rs2.Fields(Ind1).Value = Rs1.Fields(Ind1).Value
                Next
                ' CH is the two-digit month taken from the yyyymm key. PostingDate becomes the
                ' last day of that month as dd/MM/yyyy text; for example, key Y*100+3 gives
                ' "31/03/Y".
                Dim CH = Format(MesiPN(i), "000000").Substring(4, 2)
                Rs2.Fields("PostingDate").Value = Format(Date.DaysInMonth(MesiPN(i) \ 100, Val(CH)), "00") & "/" & CH & "/" & Format(MesiPN(i), "000000").Substring(0, 4)

                ' A letter from A to L marks months 1 to 12 in the RefNo.
                Select Case CH
                    Case "01"
                        SuffCA = "/A"
                    Case "02"
                        SuffCA = "/B"
                    Case "03"
                        SuffCA = "/C"
                    Case "04"
                        SuffCA = "/D"
                    Case "05"
                        SuffCA = "/E"
                    Case "06"
                        SuffCA = "/F"
                    Case "07"
                        SuffCA = "/G"
                    Case "08"
                        SuffCA = "/H"
                    Case "09"
                        SuffCA = "/I"
                    Case "10"
                        SuffCA = "/J"
                    Case "11"
                        SuffCA = "/K"
                    Case "12"
                        SuffCA = "/L"
                End Select
                Rs2.Fields("CodeType").Value = 5177344
                Rs2.Fields("TransactionType").Value = 6225920
                Rs2.Fields("DocNo").Value = "PREV-RS"
                ' If RefNo with the suffix would be longer than 10 characters, the slash is
                ' dropped and only the letter is kept. For example, "1E240-12/C" (10 characters)
                ' stays as it is, while "1E240-123/C" becomes "1E240-123C".
                If Len(Hex(PNId) & "-" & PNSubId & SuffCA) > 10 Then
                    SuffCA = SuffCA.Substring(1)
                End If
                Rs2.Fields("RefNo").Value = Hex(PNId) & "-" & PNSubId & SuffCA
                Rs2.Fields("DocumentDate").Value = Rs2.Fields("PostingDate").Value
                Rs2.Fields("TotalAmount").Value = System.Math.Round(RiscontiMese(i), 2)
                Rs2.Fields("JournalEntryId").Value = PNCABaseEntryId + i
                Rs2.Fields("AccrualDate").Value = Rs2.Fields("PostingDate").Value
                Rs2.Fields("ValueDate").Value = Rs2.Fields("PostingDate").Value
                Rs2.Fields("LastSubID").Value = 2

                Rs3.AddNew()
                Rs3.Fields("AccTpl").Value = "PREVIRS"
                Rs3.Fields("TransactionType").Value = "6225920"
                Rs3.Fields("PostingDate").Value = Rs2.Fields("PostingDate").Value
                Rs3.Fields("Automatic").Value = 1
                Rs3.Fields("Simulation").Value = Simulation
                ' Here every monthly forecast row takes 1 January of the period's start year,
                ' whereas the base entry used its own posting year.
                Rs3.Fields("SimulationDate").Value = "01/01/" & Year(DataDa)
                Rs3.Fields("JournalEntryId").Value = Rs2.Fields("JournalEntryId").Value
                Rs3.Fields("TBCreated").Value = Now()
                Rs3.Fields("TBModified").Value = Now()
                Rs3.Update()

                Rs2.Update()

            Next
            Rs1.Close()
            Rs2.Close()
            Rs3.Close()


            '****************  PRIMA NOTA CONTABILE  *******************
            ''************** INSERIMENTO PARTITA DARE
            Rs1.Open("Select * from " & DataBase & ".dbo.MA_JournalEntriesGLDetail where JournalEntryId = " & PNCABaseEntryId & " and Line = 1", db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            Rs2.Open("Select * From " & DataBase & ".dbo.MA_JournalEntriesGLDetail where JournalEntryId = 0", db, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockOptimistic)
            For i = 1 To Ind
                Rs2.AddNew()
                For Ind1 = 0 To Rs1.Fields.Count - 1
                    Rs2.Fields(Ind1).Value = Rs1.Fields(Ind1).Value
                Next
                Rs2.Fields("JournalEntryId").Value = PNCABaseEntryId + i
                Rs2.Fields("Line").Value = 1
                Rs2.Fields("SubId").Value = 1

                Dim CH = Format(MesiPN(i), "000000").Substring(4, 2)
                Rs2.Fields("PostingDate").Value = Format(Date.DaysInMonth(MesiPN(i) \ 100, Val(CH)), "00") & "/" & CH & "/" & Format(MesiPN(i), "000000").Substring(0, 4)
                Rs2.Fields("AccrualDate").Value = Rs2.Fields("PostingDate").Value
                If Rs1.Fields("DebitCreditSign").Value = 4980736 Then
                    Rs2.Fields("DebitCreditSign").Value = 4980737
                    ImportoAvere = System.Math.Round(RiscontiMese(i), 2)
                Else
                    Rs2.Fields("DebitCreditSign").Value = 4980736
                    ImportoDare = System.Math.Round(RiscontiMese(i), 2)
                End If
                Rs2.Fields("Amount").Value = System.Math.Round(RiscontiMese(i), 2)
                Rs2.Fields("FiscalAmount").Value = System.Math.Round(RiscontiMese(i), 2)
                Rs2.Fields("ValueDate").Value = Rs2.Fields("PostingDate").Value

                DataRegistrazione = Rs1.Fields("PostingDate").Value
                Rs2.Update()
            Next

            Rs1.Close()
            Rs2.Close()
            ''************** INSERIMENTO PARTITA AVERE

            Rs1.Open("Select * from " & DataBase & ".dbo.MA_JournalEntriesGLDetail where JournalEntryId = " & PNCABaseEntryId & " and Line = 2", db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            Rs2.Open("Select * From " & DataBase & ".dbo.MA_JournalEntriesGLDetail where JournalEntryId = 0", db, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockOptimistic)
            For i = 1 To Ind
                Rs2.AddNew()
                For Ind1 = 0 To Rs1.Fields.Count - 1
                    Rs2.Fields(Ind1).Value = Rs1.Fields(Ind1).Value
                Next
                Rs2.Fields("JournalEntryId").Value = PNCABaseEntryId + i
                Rs2.Fields("Line").Value = 2
                Rs2.Fields("SubId").Value = 2

                Dim CH = Format(MesiPN(i), "000000").Substring(4, 2)
                Rs2.Fields("PostingDate").Value = Format(Date.DaysInMonth(MesiPN(i) \ 100, Val(CH)), "00") & "/" & CH & "/" & Format(MesiPN(i), "000000").Substring(0, 4)
                Rs2.Fields("AccrualDate").Value = Rs2.Fields("PostingDate").Value
                If Rs1.Fields("DebitCreditSign").Value = 4980736 Then
                    Rs2.Fields("DebitCreditSign").Value = 4980737
                    ImportoAvere = System.Math.Round(RiscontiMese(i), 2)
                Else
                    Rs2.Fields("DebitCreditSign").Value = 4980736
                    ImportoDare = System.Math.Round(RiscontiMese(i), 2)
                End If
                Rs2.Fields("Amount").Value = System.Math.Round(RiscontiMese(i), 2)
                Rs2.Fields("FiscalAmount").Value = System.Math.Round(RiscontiMese(i), 2)
                Rs2.Fields("ValueDate").Value = Rs2.Fields("PostingDate").Value

                DataRegistrazione = Rs1.Fields("PostingDate").Value
                Rs2.Update()
            Next

            Rs1.Close()
            Rs2.Close()


            '****************  COST ACCOUNTING   *******************

            Rs1.Open("Select * from " & DataBase & ".dbo.MA_CostAccEntries where JournalEntryId = " & PNCABaseEntryId, db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            Rs2.Open("Select * From " & DataBase & ".dbo.MA_CostAccEntries where JournalEntryId = 0", db, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockOptimistic)
            Do While Not Rs1.EOF
                For i = 1 To Ind
                    Rs2.AddNew()
                    For Ind1 = 0 To Rs1.Fields.Count - 1
                        Rs2.Fields(Ind1).Value = Rs1.Fields(Ind1).Value
                    Next
                    If Rs1.Fields("DebitCreditSign").Value = 8192000 Then
                        Rs2.Fields("DebitCreditSign").Value = 8192001
                    Else
                        Rs2.Fields("DebitCreditSign").Value = 8192000
                    End If

                    Dim CH = Format(MesiPN(i), "000000").Substring(4, 2)
                    Select Case CH
                        Case "01"
                            SuffCA = "/A"
                        Case "02"
                            SuffCA = "/B"
                        Case "03"
                            SuffCA = "/C"
                        Case "04"
                            SuffCA = "/D"
                        Case "05"
                            SuffCA = "/E"
                        Case "06"
                            SuffCA = "/F"
                        Case "07"
                            SuffCA = "/G"
                        Case "08"
                            SuffCA = "/H"
                        Case "09"
                            SuffCA = "/I"
                        Case "10"
                            SuffCA = "/J"
                        Case "11"
                            SuffCA = "/K"
                        Case "12"
                            SuffCA = "/L"
                    End Select
                    Rs2.Fields("CodeType").Value = 7995394
                    If Len(Hex(PNId) & "-" & PNSubId & SuffCA) > 10 Then SuffCA = SuffCA.Substring(1)
                    Rs2.Fields("RefNo").Value = Hex(PNId) & "-" & PNSubId & SuffCA
                    Rs2.Fields("PostingDate").Value = Format(Date.DaysInMonth(MesiPN(i) \ 100, Val(CH)), "00") & "/" & CH & "/" & Format(MesiPN(i), "000000").Substring(0, 4)
                    Rs2.Fields("AccrualDate").Value = Rs2.Fields("PostingDate").Value
                    Rs2.Fields("DocumentDate").Value = Rs2.Fields("PostingDate").Value
                    Rs2.Fields("DocNo").Value = "PREV-RS"
                    Rs2.Fields("TotalAmount").Value = System.Math.Round(RiscontiMese(i), 2)
                    Rs2.Fields("EntryId").Value = PNCAEntryId + i
                    Rs2.Fields("JournalEntryId").Value = PNCABaseEntryId + i
                    Rs2.Fields("CRRefId").Value = PNCABaseEntryId + i

                    Rs2.Update()

                    Dim RS5 As New Recordset
                    Dim RS6 As New Recordset

                    ' The base entry's detail lines are split for this month. Lines are renumbered
                    ' from 1, and each amount is the monthly amount times the share QuotaRiga
                    ' stored for the source Line number. For example, 300 × 0.25 gives 75.
                    RS5.Open("Select * from " & DataBase & ".dbo.MA_CostAccEntriesDetail where EntryId = " & PNCAEntryId, db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
                    RS6.Open("Select * From " & DataBase & ".dbo.MA_CostAccEntriesDetail where EntryId = 0", db, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockOptimistic)
                    Dim IndRiga As Integer = 0
                    Do While Not RS5.EOF
                        IndRiga += 1
                        RS6.AddNew()
                        For Ind1 = 0 To RS5.Fields.Count - 1
                            RS6.Fields(Ind1).Value = RS5.Fields(Ind1).Value
                        Next
                        RS6.Fields("CodeType").Value = 7995394
                        RS6.Fields("EntryId").Value = PNCAEntryId + i
                        RS6.Fields("Line").Value = IndRiga

                        Dim CH1 = Format(MesiPN(i), "000000").Substring(4, 2)
                        RS6.Fields("PostingDate").Value = Format(Date.DaysInMonth(MesiPN(i) \ 100, Val(CH1)), "00") & "/" & CH1 & "/" & Format(MesiPN(i), "000000").Substring(0, 4)
                        RS6.Fields("AccrualDate").Value = RS6.Fields("PostingDate").Value

                        If RS5.Fields("DebitCreditSign").Value = 4980736 Then
                            RS6.Fields("DebitCreditSign").Value = 4980737
                            Ind1 = 1
                        Else
                            RS6.Fields("DebitCreditSign").Value = 4980736
                            Ind1 = 0
                        End If
                        RS6.Fields("Amount").Value = System.Math.Round(RiscontiMese(i) * QuotaRiga(RS5.Fields("Line").Value), 2)

                        ' The balances are updated for the month of this detail line, using the
                        ' amount just computed.
                        AggiornaSaldiContabili(DataBase, RS5.Fields("Account").Value, RS5.Fields("Job").Value, RS5.Fields("CostCenter").Value, RS6.Fields("Amount").Value, Month(RS6.Fields("AccrualDate").Value), Year(RS6.Fields("AccrualDate").Value), Ind1, False)
                        RS6.Update()
                        RS5.MoveNext()
                    Loop
                    RS5.Close()
                    RS6.Close()

                Next

                Rs1.MoveNext()
            Loop

            Rs1.Close()
            Rs2.Close()


            ' Both counters are set to the last id used, base+Ind. The next run therefore starts
            ' right after the monthly entries.
            Rs1.Open("Select * from " & DataBase & ".dbo.MA_IDNumbers where CodeType = 3801095", db, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockOptimistic)
            Rs1.Fields("LastId").Value = PNCABaseEntryId + Ind
            Rs1.Update()
            Rs1.Close()
            Rs1.Open("Select * from " & DataBase & ".dbo.MA_IDNumbers where CodeType = 3801102", db, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockOptimistic)
            Rs1.Fields("LastId").Value = PNCAEntryId + Ind
            Rs1.Update()
            Rs1.Close()

            db.CommitTrans()

        Catch ex As Exception
            db.RollbackTrans()
            MsgBox(ErrorToString())
        End Try

    End Sub

    ''' <summary>
    ''' Updates the monthly balances for one amount at up to three levels. The general account
    ''' balance is always updated. The job balance is updated when Commessa is not empty, and the
    ''' cost-centre balance when CCosto is not empty. DareAvere 1 books to the credit columns and
    ''' any other value to the debit ones. Storno True subtracts the amount instead of adding it,
    ''' which undoes an earlier booking of the same amount and side. A missing balance row is first
    ''' created with zero amounts.
    ''' </summary>
    Private Sub AggiornaSaldiContabili(Database As String, Conto As String, Commessa As String, CCosto As String, Importo As Double, Mese As Integer, Anno As Integer, DareAvere As Integer, Storno As Boolean)
        Dim RsSaldi As New Recordset
        Dim Strsql As String

        '*************   AGGIORNO SALDI SUI CONTI GENERALI *************
        Strsql = "Select * from " & Database & ".dbo.MA_ChartOfAccountsBalances where Account = '" & Conto & "' and FiscalYear = " & Anno & " and BalanceYear = " & Anno & " and BalanceType = 3145730  and Nature = 9306113 and BalanceMonth = " & Mese

        RsSaldi.Open(Strsql, db, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockOptimistic)


        If RsSaldi.EOF Then

            RsSaldi.AddNew()
            RsSaldi.Fields("Account").Value = Conto
            RsSaldi.Fields("FiscalYear").Value = Anno
            RsSaldi.Fields("BalanceYear").Value = Anno
            RsSaldi.Fields("BalanceType").Value = 3145730
            RsSaldi.Fields("BalanceMonth").Value = Mese
            RsSaldi.Fields("Debit").Value = 0
            RsSaldi.Fields("Credit").Value = 0
            RsSaldi.Fields("Nature").Value = 9306113
            RsSaldi.Fields("Currency").Value = "EUR"
        End If

        ' The same add-or-subtract choice is repeated for all three levels, so a Storno call
        ' exactly mirrors an earlier normal call with the same arguments.
        If Not Storno Then
            If DareAvere = 1 Then
                RsSaldi.Fields("Credit").Value += Importo
            Else
                RsSaldi.Fields("Debit").Value += Importo
            End If
        Else
            If DareAvere = 1 Then
                RsSaldi.Fields("Credit").Value -= Importo
            Else
                RsSaldi.Fields("Debit").Value -= Importo
            End If
        End If

        RsSaldi.Update()
        RsSaldi.Close()

        ' *************   AGGIORNO SALDI SULLE COMMESSE  *************
        If Commessa <> "" Then
            Strsql = "Select * from " & Database & ".dbo.MA_JobsBalances where Job = '" & Commessa & "' and Account = '" & Conto & "' and FiscalYear = " & Anno & " and BalanceYear = " & Anno & " and BalanceType = 3145730 and BalanceMonth = " & Mese
            RsSaldi.Open(Strsql, db, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockOptimistic)

            If RsSaldi.EOF Then
                RsSaldi.AddNew()
                RsSaldi.Fields("Job").Value = Commessa
                RsSaldi.Fields("Account").Value = Conto
                RsSaldi.Fields("FiscalYear").Value = Anno
                RsSaldi.Fields("BalanceYear").Value = Anno
                RsSaldi.Fields("BalanceType").Value = 3145730
                RsSaldi.Fields("BalanceMonth").Value = Mese
                RsSaldi.Fields("ForecastDebit").Value = 0
                RsSaldi.Fields("ForecastCredit").Value = 0

            End If

            If Not Storno Then
                If DareAvere = 1 Then
                    RsSaldi.Fields("ForecastCredit").Value += Importo
                Else
                    RsSaldi.Fields("ForecastDebit").Value += Importo
                End If
            Else
                If DareAvere = 1 Then
                    RsSaldi.Fields("ForecastCredit").Value -= Importo
                Else
                    RsSaldi.Fields("ForecastDebit").Value -= Importo
                End If
            End If


            RsSaldi.Update()
            RsSaldi.Close()
        End If

        ' *************   AGGIORNO SALDI SUI CENTRI DI COSTO  *************

        If CCosto <> "" Then
            Strsql = "Select * from " & Database & ".dbo.MA_CostCentersBalances where CostCenter = '" & CCosto & "' and Account = '" & Conto & "' and FiscalYear = " & Anno & " and BalanceYear = " & Anno & " and BalanceType = 3145730 and BalanceMonth = " & Mese
            RsSaldi.Open(Strsql, db, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockOptimistic)

            If RsSaldi.EOF Then
                RsSaldi.AddNew()
                RsSaldi.Fields("CostCenter").Value = CCosto
                RsSaldi.Fields("Account").Value = Conto
                RsSaldi.Fields("FiscalYear").Value = Anno
                RsSaldi.Fields("BalanceYear").Value = Anno
                RsSaldi.Fields("BalanceType").Value = 3145730
                RsSaldi.Fields("BalanceMonth").Value = Mese
                RsSaldi.Fields("ForecastDebit").Value = 0
                RsSaldi.Fields("ForecastCredit").Value = 0
            End If

            If Not Storno Then
                If DareAvere = 1 Then
                    RsSaldi.Fields("ForecastCredit").Value += Importo
                Else
                    RsSaldi.Fields("ForecastDebit").Value += Importo
                End If
            Else
                If DareAvere = 1 Then
                    RsSaldi.Fields("ForecastCredit").Value -= Importo
                Else
                    RsSaldi.Fields("ForecastDebit").Value -= Importo
                End If
            End If


            RsSaldi.Update()
            RsSaldi.Close()
        End If

    End Sub

    ''' <summary>
    ''' Removes the deferral entries that GeneraRisconti created for one original entry and line,
    ''' inside one transaction. For each matching PREVIRS entry, it subtracts its cost-accounting
    ''' details from the balances, then deletes those details, the journal lines, the forecast row,
    ''' the header and the cost entry. Finally it deletes the BCO_PNotaRGenRisc record.
    ''' </summary>
    Sub CancellaRisconto(Azienda As String, DataBase As String, PNId As Long, PNLine As Integer)

        db.BeginTrans()
        Dim Rs1 As New Recordset
        Dim Rs2 As New Recordset
        Dim Rs3 As New Recordset
        Try

        Rs1.Open("Select * from " & DataBase & ".dbo.MA_JournalEntries where AccTpl = 'PREVIRS' and RefNo LIKE '" & Hex(PNId) & "-" & PNLine & "%' and SUBSTRING(RefNo, " & Len(Hex(PNId) & "-" & PNLine) + 1 & ", 1) NOT BETWEEN '0' AND '9'", db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

        Dim DareAvere As Integer
        Dim ImportoDare As Double
        Dim ImportoAvere As Double
        Dim Righe As Integer

        ' Finding no entries is treated as an error: the transaction is rolled back and a warning
        ' is shown.
        If Rs1.EOF Then
            Rs1.Close()
            db.RollbackTrans()
            MsgBox("Attenzione!  Problemi con la cancellazione........", MsgBoxStyle.Information, "A T T E N Z I O N E !!!")
            Exit Sub
        End If

        Do While Not Rs1.EOF
            Rs2.Open("Select * from " & DataBase & ".dbo.MA_CostAccEntries where JournalEntryId = " & Rs1.Fields("JournalEntryId").Value, db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            If Not Rs2.EOF Then
                Rs3.Open("Select * from " & DataBase & ".dbo.MA_CostAccEntriesDetail where EntryId = " & Rs2.Fields("EntryId").Value, db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
                Do While Not Rs3.EOF
                    ' A sign value of zero leaves DareAvere as set by the previous row, or 0 for
                    ' the first one.
                    If Rs3.Fields("DebitCreditSign").Value Then
                        If Rs3.Fields("DebitCreditSign").Value = 4980736 Then
                            DareAvere = 0
                        Else
                            DareAvere = 1
                        End If
                    End If
                    AggiornaSaldiContabili(DataBase, Rs3.Fields("Account").Value, Rs3.Fields("Job").Value, Rs3.Fields("CostCenter").Value, Rs3.Fields("Amount").Value, Month(Rs3.Fields("AccrualDate").Value), Year(Rs3.Fields("AccrualDate").Value), DareAvere, True)
                    Rs3.MoveNext()
                Loop
                Rs3.Close()

                db.Execute("Delete from " & DataBase & ".dbo.MA_CostAccEntriesDetail where EntryId = " & Rs2.Fields("EntryId").Value, Righe)
            End If
            Rs2.Close()

            Rs2.Open("Select * from " & DataBase & ".dbo.MA_JournalEntriesGLDetail where JournalEntryId = " & Rs1.Fields("JournalEntryId").Value, db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            Do While Not Rs2.EOF

                If Rs2.Fields("DebitCreditSign").Value = 4980736 Then
                    ImportoDare = -Rs2.Fields("Amount").Value
                Else
                    ImportoAvere = -Rs2.Fields("Amount").Value
                End If


                Rs2.MoveNext()
            Loop
            Rs2.Close()

            ' Child rows are deleted before the header. The order is journal lines, forecast row,
            ' journal header, then cost entry headers.
            db.Execute("Delete from " & DataBase & ".dbo.MA_JournalEntriesGLDetail where JournalEntryId = " & Rs1.Fields("JournalEntryId").Value, Righe)
            db.Execute("Delete from " & DataBase & ".dbo.MA_JournalEntriesForecast where JournalEntryId = " & Rs1.Fields("JournalEntryId").Value, Righe)
            db.Execute("Delete from " & DataBase & ".dbo.MA_JournalEntries where JournalEntryId = " & Rs1.Fields("JournalEntryId").Value, Righe)
            db.Execute("Delete from " & DataBase & ".dbo.MA_CostAccEntries where JournalEntryId = " & Rs1.Fields("JournalEntryId").Value, Righe)
            Rs1.MoveNext()
        Loop
        Rs1.Close()

        db.Execute("Delete from BCO_PNotaRGenRisc where Azienda = '" & Replace(Azienda, "'", "''") & "' and IdPNota = " & PNId & " and Riga = " & PNLine, Righe)

        db.CommitTrans()

        Catch ex As Exception
            ' Any recordset still open at the moment of failure is closed after the rollback.
            db.RollbackTrans()
            If Rs1.State = ObjectStateEnum.adStateOpen Then Rs1.Close()
            If Rs2.State = ObjectStateEnum.adStateOpen Then Rs2.Close()
            If Rs3.State = ObjectStateEnum.adStateOpen Then Rs3.Close()
            MsgBox(ErrorToString())
        End Try

    End Sub

    ''' <summary>
    ''' Rewrites the use period and AccrualDeferralTot of one journal line inside a transaction.
    ''' Importo arrives as text with a dot as the thousands separator and a comma as the decimal
    ''' mark; for example, "1.234,56" becomes "1234.56". DataDa and DataA are placed inside CONVERT
    ''' with style 102, so they must be yyyy.mm.dd text.
    ''' </summary>
    Sub ModificaRisconto(DataBase As String, PNId As String, PNLine As Integer, DataDa As String, DataA As String, Importo As String)

        Dim Rs As New Recordset

        Importo = Replace(Importo, ".", "")
        Importo = Replace(Importo, ",", ".")
        db.BeginTrans()
        Try

        Dim CmdSel As New Command
        CmdSel.ActiveConnection = db
        CmdSel.CommandText = "Select * from " & DataBase & ".dbo.MA_JournalEntriesGLDetail where JournalEntryId = ? and SubId = " & PNLine
        ' PNId is sent as an adVarChar parameter sized to its text length, with a minimum of 1,
        ' and SQL Server converts it to the column's type.
        CmdSel.Parameters.Append(CmdSel.CreateParameter("JournalEntryId", DataTypeEnum.adVarChar, ParameterDirectionEnum.adParamInput, Math.Max(Len(PNId), 1), PNId))
        Rs.Open(CmdSel, Type.Missing, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

        Dim Righe As Integer
        Dim ImportoDare As Double
        Dim ImportoAvere As Double

        ' If the line does not exist, reading a field at EOF raises an error, and the Catch rolls
        ' back before any update runs.
        If Rs.Fields("DebitCreditSign").Value = 4980736 Then
            ImportoDare = -Rs.Fields("Amount").Value
        Else
            ImportoAvere = -Rs.Fields("Amount").Value
        End If

        Rs.Close()

        Dim StrSql As String
        StrSql = "Update " & DataBase & ".dbo.MA_JournalEntriesGLDetail set StartingOfUseDate = CONVERT(DATETIME, '" & Replace(DataDa, "'", "''") & " 00:00', 102) "
        ' ADO binds "?" placeholders by position. AccrualDeferralTot must therefore be appended
        ' before JournalEntryId, matching their order in the SQL text.
        StrSql += ", EndingOfUseDate = CONVERT(DATETIME, '" & Replace(DataA, "'", "''") & " 00:00', 102), AccrualDeferralTot = ? where JournalEntryId = ? and SubId = " & PNLine

        Dim CmdUpd As New Command
        CmdUpd.ActiveConnection = db
        CmdUpd.CommandText = StrSql
        CmdUpd.Parameters.Append(CmdUpd.CreateParameter("AccrualDeferralTot", DataTypeEnum.adVarChar, ParameterDirectionEnum.adParamInput, Math.Max(Len(Importo), 1), Importo))
        CmdUpd.Parameters.Append(CmdUpd.CreateParameter("JournalEntryId", DataTypeEnum.adVarChar, ParameterDirectionEnum.adParamInput, Math.Max(Len(PNId), 1), PNId))
        CmdUpd.Execute(Righe)
        db.CommitTrans()

        Catch ex As Exception
            db.RollbackTrans()
            If Rs.State = ObjectStateEnum.adStateOpen Then Rs.Close()
            MsgBox(ErrorToString())
        End Try

    End Sub

    ''' <summary>
    ''' Processes the documents in DW_Documenti whose state starts with INDEX, using its own
    ''' connection and one transaction. For "APP" documents, it writes a CC_Archivio_Autorizzazioni
    ''' row for each quota detail line not yet marked OK, then marks those lines OK. For "AUT" and
    ''' "ORD" documents, it marks the purchase order details OK. Each processed document is set to
    ''' state OK. The company database comes from AA_Aziende through the first two BarCode
    ''' characters and is kept in NDataBase.
    ''' </summary>
    Public Sub AggiornaDW()
        Dim RsElencoDoc As New Recordset
        Dim RsApp As New Recordset
        Dim Rs4 As New Recordset
        Dim RsDocWord As New Recordset
        Dim Connessione As New ADODB.Connection
        Dim Azienda As String

        ' The connection string is built from the module settings, with the stored password passed
        ' through DECRIPTA.
        Dim StringaConnessione As String = "server=" & ServerXXX & ";driver=" & DriverXXX & ";uid=" & UserXXX & ";pwd=" & DECRIPTA(PasswordXXX) & ";DATABASE=" & DataBaseXXX

        Try
            ' Closing a connection that has just been created raises an error; the empty Catch
            ' swallows it.
            Connessione.Close()
        Catch ex As Exception

        End Try

        Try

            ' The timeouts are in seconds, so 36000 allows each open or command up to 10 hours.
            Connessione.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            Connessione.ConnectionTimeout = 36000
            Connessione.Open(StringaConnessione)
            Connessione.CommandTimeout = 36000
            Connessione.BeginTrans()

            ' In a SQL Server LIKE pattern, "_" matches any single character. The filter therefore
            ' takes any state made of "INDEX" followed by at least one more character.
            RsDocWord.Open("Select * from DW_Documenti where Stato_DW like 'INDEX_%' and CodDocumento = 'APP'", Connessione, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockOptimistic)
            Do While Not RsDocWord.EOF

                Azienda = CStr(RsDocWord.Fields("BarCode").Value).Substring(0, 2)

                ' If the company code has no AA_Aziende row, reading DatabaseName at EOF raises an
                ' error, and the whole run is rolled back.
                RsApp.Open("Select * from AA_Aziende where Codice = '" & Azienda & "'", Connessione)
                NDataBase = RsApp.Fields("DatabaseName").Value
                RsApp.Close()

                ' The filter on an empty Azienda gives an updatable recordset used only as the
                ' insert target for new authorization rows.
                RsElencoDoc.Open("Select * from CC_Archivio_Autorizzazioni where Azienda = ''", Connessione, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockOptimistic)
                Dim Strsql As String = "Select * from " & NDataBase & ".dbo.MA_SuppQuotasDetail where SuppQuotaId = " & RsDocWord.Fields("IdDoc").Value

                Rs4.Open(Strsql, Connessione, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockOptimistic)
                Do While Not Rs4.EOF
                    ' Detail lines already marked OK by an earlier run are skipped, so their
                    ' authorization rows are not written twice.
                    If Rs4.Fields("ReferenceDocNo").Value <> "OK" Then
                        RsElencoDoc.AddNew()
                        ' Company "OL" is stored as "CC" and "IE" as itself. For any other code,
                        ' Azienda is not set on the new row.
                        Select Case CStr(RsDocWord.Fields("BarCode").Value).Substring(0, 2)
                            Case "OL"
                                RsElencoDoc.Fields("Azienda").Value = "CC"
                            Case "IE"
                                RsElencoDoc.Fields("Azienda").Value = "IE"
                        End Select
                        RsElencoDoc.Fields("IdOfferta").Value = RsDocWord.Fields("IdDoc").Value
                        RsElencoDoc.Fields("Riga").Value = Rs4.Fields("Line").Value
                        RsElencoDoc.Fields("DtaApprovazione").Value = Oggi()
                        ' If saving one authorization row fails, CancelUpdate discards it and the
                        ' loop carries on with the next detail line instead of aborting the run.
                        Try
                            RsElencoDoc.Update()
                        Catch ex As Exception
                            RsElencoDoc.CancelUpdate()
                        End Try


                    End If
                    Rs4.MoveNext()
                Loop
                Rs4.Close()
                RsElencoDoc.Close()

                ' Every remaining detail line of the quota is marked OK, including any whose
                ' insert was cancelled above.
                Connessione.Execute("Update " & NDataBase & ".dbo.MA_SuppQuotasDetail Set ReferenceDocNo = 'OK' where SuppQuotaId = " & RsDocWord.Fields("IdDoc").Value & " and ReferenceDocNo <> 'OK'")

                ' Setting the state to OK takes the document out of the INDEX filter, so later
                ' runs do not process it again.
                Connessione.Execute("Update DW_Documenti Set Stato_DW = 'OK' where Barcode = '" & RsDocWord.Fields("Barcode").Value & "'")

                RsDocWord.MoveNext()
            Loop
            RsDocWord.Close()

            RsDocWord.Open("Select * from DW_Documenti where Stato_DW like 'INDEX_%' and CodDocumento = 'AUT'", Connessione, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockOptimistic)
            Do While Not RsDocWord.EOF

                Azienda = CStr(RsDocWord.Fields("BarCode").Value).Substring(0, 2)

                RsApp.Open("Select * from AA_Aziende where Codice = '" & Azienda & "'", Connessione)
                NDataBase = RsApp.Fields("DatabaseName").Value
                RsApp.Close()

                Connessione.Execute("Update " & NDataBase & ".dbo.MA_PurchaseOrdDetails Set ReferenceDocNo = 'OK' where PurchaseOrdId = " & RsDocWord.Fields("IdDoc").Value & " and ReferenceDocNo <> 'OK'")

                Connessione.Execute("Update DW_Documenti Set Stato_DW = 'OK' where Barcode = '" & RsDocWord.Fields("Barcode").Value & "'")

                RsDocWord.MoveNext()
            Loop
            RsDocWord.Close()

            RsDocWord.Open("Select * from DW_Documenti where Stato_DW like 'INDEX_%' and CodDocumento = 'ORD'", Connessione, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockOptimistic)
            Do While Not RsDocWord.EOF

                Azienda = CStr(RsDocWord.Fields("BarCode").Value).Substring(0, 2)

                RsApp.Open("Select * from AA_Aziende where Codice = '" & Azienda & "'", Connessione)
                NDataBase = RsApp.Fields("DatabaseName").Value
                RsApp.Close()

                Connessione.Execute("Update " & NDataBase & ".dbo.MA_PurchaseOrdDetails Set ReferenceDocNo = 'OK' where PurchaseOrdId = " & RsDocWord.Fields("IdDoc").Value & " and ReferenceDocNo <> 'OK'")

                Connessione.Execute("Update DW_Documenti Set Stato_DW = 'OK' where Barcode = '" & RsDocWord.Fields("Barcode").Value & "'")

                RsDocWord.MoveNext()
            Loop
            RsDocWord.Close()
            Connessione.CommitTrans()
            Connessione.Close()


        Catch ex As Exception
            ' The rollback is attempted only when the connection actually opened; a failure in
            ' Open leaves nothing to undo.
            If Connessione.State = ObjectStateEnum.adStateOpen Then
                Connessione.RollbackTrans()
                Connessione.Close()
            End If
            MsgBox(ErrorToString())
        End Try


    End Sub

End Module
