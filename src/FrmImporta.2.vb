Imports ADODB

''' <summary>
''' "Importa dati da contabilità" (Cashflow menu). Makes a new extraction: one FixDate, written
''' into the XX_ work tables that the cash flow (FrmCashFlow), the check lists (FrmMDI) and the
''' archive (Archivia, Frm_CancellaImportazione) read. The previous content of the 13 XX_ tables
''' that Archivia archives is replaced, in one transaction.
''' Sources, for the year AA_Parametri Id 1:
''' * each AA_Aziende company database (ERP): the chart of accounts (new accounts into AA_PdC),
'''   the month-end balances of the bank accounts (XX_SaldiBancaMese), the lines of the journal
'''   entries that move a bank account (XX_Actual; for companies with BC = 1 the bank movements of
'''   BC_MovimentiBanca instead) and the open installments of the payables/receivables
'''   (XX_Partite). Bank accounts, groups and cash-flow rows come from AA_AssociaConti
'''   (form AssociaConti);
''' * the program's own tables: AA_RegFineMese (XX_RegFineMese, as FrmRegFineMese does) and
'''   AA_Fidi (XX_Fidi).
''' The other XX_ tables have no source and stay empty. TextBox1 is the log of the last import.
''' </summary>
Partial Public Class FrmImporta

    ' The tables of one extraction, as Archivia archives them.
    Private ReadOnly TabelleEstrazione() As String = {"XX_Actual", "XX_Actual_Fittizie", "XX_BCORettificato_New",
        "XX_BilanciPerCommesse", "XX_Fidi", "XX_IVA", "XX_Partite", "XX_PartiteAcconti", "XX_PrevisionaliExtra",
        "XX_RegFineMese", "XX_SaldiBanca", "XX_SaldiBancaMese", "XX_SaldiBancaMese_Fittizie"}

    ' ERP enumerations, as the rest of the code uses them: debit sign, forecast (simulated) nature
    ' and the installment rows of the payables/receivables.
    Private Const SegnoDare As Integer = 4980736
    Private Const NaturaSimulata As Integer = 9306113
    Private Const TipoRata As Integer = 5505024

    Private AnnoImport As Integer
    Private InCorso As Boolean = False
    ''' <summary>The step and the message of the error that stopped the last import.</summary>
    Public UltimoErrore As String = ""

    Private Sub FrmImporta_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AnnoImport = LeggiParametro(1, Year(Now))
        LblParametri.Text = "Anno " & AnnoImport & " - ultimo mese chiuso " & LeggiParametro(2, 0) & " - mese corrente " & LeggiParametro(3, 0)
        Dim Attuale As Object = EstrazioneCorrente()
        If Attuale Is Nothing Then
            LblEstrazione.Text = "Nessuna estrazione presente"
        Else
            LblEstrazione.Text = "Estrazione presente: " & Format(CDate(Attuale), "dd/MM/yyyy HH:mm")
        End If
        Label1.Text = ""
        ProgressBar1.Visible = False
    End Sub

    Private Sub CmdImporta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdImporta.Click
        If frm_CashFlow_attivo Then
            MsgBox("Chiudere la finestra del cashflow prima di importare.", MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        End If

        Dim Domanda As String = "Importare i dati da contabilità per l'anno " & AnnoImport & "?"
        Dim Attuale As Object = EstrazioneCorrente()
        If Attuale IsNot Nothing Then
            Dim Rs As ADODB.Recordset = Apri("Select Count(*) as N from ZZ_Periodi where FixDate = ?", CDate(Attuale))
            Dim Archiviata As Boolean = (CInt(Rs.Fields("N").Value) > 0)
            Rs.Close()
            If Not Archiviata Then
                Domanda = "L'estrazione del " & Format(CDate(Attuale), "dd/MM/yyyy HH:mm") & " non è stata archiviata e verrà sostituita." & vbCrLf & Domanda
            End If
        End If
        If MsgBox(Domanda, MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, Me.Text) <> MsgBoxResult.Yes Then Exit Sub

        CmdImporta.Enabled = False
        CmdFine.Enabled = False
        Cursor.Current = Cursors.WaitCursor
        InCorso = True
        Dim Esito As Boolean = Importa()
        InCorso = False
        Cursor.Current = Cursors.Default
        CmdImporta.Enabled = True
        CmdFine.Enabled = True

        If Not Esito Then
            MsgBox("Importazione non riuscita (" & UltimoErrore & ")", MsgBoxStyle.Critical, Me.Text)
        Else
            Dim Rs As ADODB.Recordset = Apri("Select Count(*) as N from AA_AssociaConti where Banca = 1")
            Dim Banche As Integer = CInt(Rs.Fields("N").Value)
            Rs.Close()
            If Banche = 0 Then
                MsgBox("Importazione terminata, ma nessun conto è indicato come conto banca in ""Associazione conto/Gruppo"": saldi dei c/c e movimenti di primanota non sono stati estratti.", MsgBoxStyle.Exclamation, Me.Text)
            Else
                MsgBox("Importazione terminata.", MsgBoxStyle.Information, Me.Text)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Does the import. On error everything is rolled back, UltimoErrore says why and the result
    ''' is False.
    ''' </summary>
    Public Function Importa() As Boolean
        Dim Aziende As New List(Of String())
        Dim FixDate As Date = New Date(Now.Year, Now.Month, Now.Day, Now.Hour, Now.Minute, 0)
        Dim Passo As String = ""
        Dim Rs As ADODB.Recordset

        UltimoErrore = ""
        TextBox1.Text = ""
        Try
            ' FixDate is the key of the extraction in the archive: it must not be one already
            ' archived (ZZ_Periodi) and is kept to the minute, as FrmRegFineMese rebuilds it.
            Passo = "Lettura aziende"
            Do
                Rs = Apri("Select Count(*) as N from ZZ_Periodi where FixDate = ?", FixDate)
                Dim Usata As Boolean = (CInt(Rs.Fields("N").Value) > 0)
                Rs.Close()
                If Not Usata Then Exit Do
                FixDate = FixDate.AddMinutes(1)
            Loop

            Rs = Apri("Select Codice, DatabaseName, BC from AA_Aziende Order By Codice")
            Do While Not Rs.EOF
                Aziende.Add(New String() {Trim(CStr(Rs.Fields("Codice").Value)), Trim(Testo(Rs.Fields("DatabaseName").Value)), CStr(CInt(Rs.Fields("BC").Value))})
                Rs.MoveNext()
            Loop
            Rs.Close()

            Scrivi("Importazione del " & Format(FixDate, "dd/MM/yyyy HH:mm") & ", anno " & AnnoImport)
            ProgressBar1.Value = 0
            ProgressBar1.Maximum = 2 + Aziende.Count * 4
            ProgressBar1.Visible = True

            Db.BeginTrans()
            Passo = "Svuotamento tabelle"
            Avanza(Passo)
            For Each Tabella As String In TabelleEstrazione
                ' DELETE rather than TRUNCATE, so that an error rolls everything back.
                Db.Execute("Delete from " & Tabella)
            Next

            Passo = "Registrazioni di fine mese e fidi"
            Avanza(Passo)
            Esegui("INSERT INTO XX_RegFineMese Select AA_RegFineMese.*, ? from AA_RegFineMese", FixDate)
            Esegui("INSERT INTO XX_Fidi (Azienda, PdC, Gennaio, Febbraio, Marzo, Aprile, Maggio, Giugno, Luglio, Agosto, Settembre, Ottobre, Novembre, Dicembre, Anno, FixDate) " &
                   "Select Azienda, PdC, Gennaio, Febbraio, Marzo, Aprile, Maggio, Giugno, Luglio, Agosto, Settembre, Ottobre, Novembre, Dicembre, Anno, ? from AA_Fidi where Anno = ?", FixDate, AnnoImport)

            For Each Azienda As String() In Aziende
                Dim Codice As String = Azienda(0)
                Dim D As String = Azienda(1)
                ' The database name goes into the SQL text (it cannot be a parameter).
                If Not System.Text.RegularExpressions.Regex.IsMatch(D, "^[A-Za-z0-9_]+$") Then
                    Throw New ApplicationException("Azienda " & Codice & ": nome del database non valido (""" & D & """).")
                End If

                Passo = "Azienda " & Codice & ": piano dei conti"
                Avanza(Passo)
                Esegui("INSERT INTO AA_PdC (PdC, DescrizioneConto) Select C.Account, ISNULL(Max(C.Description), '') from " & D & ".dbo.MA_ChartOfAccounts as C " &
                       "where Not Exists (Select * from AA_PdC as P where P.PdC = C.Account) Group By C.Account")

                Passo = "Azienda " & Codice & ": saldi dei conti correnti"
                Avanza(Passo)
                ' Balance at the end of each month of the year: every non-simulated line posted on
                ' the account up to that month (a year-end closing and the next opening cancel out).
                Esegui("INSERT INTO XX_SaldiBancaMese (Azienda, PdC, DescrizioneConto, Mese, Saldo, FixDate) " &
                       "Select ?, C.Account, ISNULL(C.Description, ''), M.Mese, " &
                       "ISNULL((Select Sum(CASE WHEN G.DebitCreditSign = " & SegnoDare & " THEN G.Amount ELSE -G.Amount END) from " & D & ".dbo.MA_JournalEntriesGLDetail as G " &
                       "where G.Account = C.Account and ISNULL(G.Nature, 0) <> " & NaturaSimulata & " and Year(G.PostingDate) * 100 + Month(G.PostingDate) <= ? * 100 + M.Mese), 0), ? " &
                       "from " & D & ".dbo.MA_ChartOfAccounts as C Inner Join AA_AssociaConti as A on A.PdC = C.Account " &
                       "Cross Join (Select 1 as Mese Union All Select 2 Union All Select 3 Union All Select 4 Union All Select 5 Union All Select 6 " &
                       "Union All Select 7 Union All Select 8 Union All Select 9 Union All Select 10 Union All Select 11 Union All Select 12) as M " &
                       "where A.Banca = 1", Codice, AnnoImport, FixDate)

                Passo = "Azienda " & Codice & ": movimenti"
                Avanza(Passo)
                If Azienda(2) = "1" Then
                    ' Bank movements kept by the program: the cash flow moves them between rows
                    ' through IdRec (FrmCashFlow ListView1_DoubleClick).
                    Esegui("INSERT INTO XX_Actual (Azienda, IdMov, RigaMov, IdRec, DataReg, AnnoFin, MeseFin, PdC, Descri, Commessa, Gruppo, Riga, CliFor, RagSoCliFor, PercIVA, Importo, FixDate) " &
                           "Select Azienda, 0, 0, Id, Data, Year(Data), Month(Data), '', Descrizione, '', '', Riga, '', '', 0, Importo, ? from BC_MovimentiBanca " &
                           "where Azienda = ? and Year(Data) = ?", FixDate, Codice, AnnoImport)
                Else
                    ' The other lines of the entries that move a bank account: a line credited is
                    ' money in (positive), a line debited money out. The job is the one of the
                    ' cost-accounting entry of the same journal entry.
                    Esegui("INSERT INTO XX_Actual (Azienda, IdMov, RigaMov, IdRec, DataReg, AnnoFin, MeseFin, PdC, Descri, Commessa, Gruppo, Riga, CliFor, RagSoCliFor, PercIVA, Importo, FixDate) " &
                           "Select ?, G.JournalEntryId, G.Line, 0, G.PostingDate, Year(G.PostingDate), Month(G.PostingDate), G.Account, Left(ISNULL(G.Notes, ''), 255), " &
                           "ISNULL((Select Max(CD.Job) from " & D & ".dbo.MA_CostAccEntries as CE Inner Join " & D & ".dbo.MA_CostAccEntriesDetail as CD on CD.EntryId = CE.EntryId where CE.JournalEntryId = G.JournalEntryId), ''), " &
                           "ISNULL(A.Gruppo, ''), ISNULL(A.Riga, 0), ISNULL(G.CustSupp, ''), Left(ISNULL(CS.CompanyName, ''), 128), 0, " &
                           "CASE WHEN G.DebitCreditSign = " & SegnoDare & " THEN -G.Amount ELSE G.Amount END, ? " &
                           "from " & D & ".dbo.MA_JournalEntriesGLDetail as G " &
                           "Left Join AA_AssociaConti as A on A.PdC = G.Account " &
                           "Left Join " & D & ".dbo.MA_CustSupp as CS on CS.CustSupp = G.CustSupp and CS.CustSuppType = G.CustSuppType " &
                           "where Year(G.PostingDate) = ? and ISNULL(G.Nature, 0) <> " & NaturaSimulata & " and ISNULL(A.Banca, 0) = 0 " &
                           "and G.JournalEntryId in (Select B.JournalEntryId from " & D & ".dbo.MA_JournalEntriesGLDetail as B Inner Join AA_AssociaConti as AB on AB.PdC = B.Account where AB.Banca = 1)",
                           Codice, FixDate, AnnoImport)
                End If

                Passo = "Azienda " & Codice & ": partite aperte"
                Avanza(Passo)
                ' Open installments: a debit installment (receivable) is money in. The journal
                ' entry of an installment is the one FrmMDI's "partite senza primanota" sets; group,
                ' row and job come from its customer/supplier line and its cost-accounting entry.
                Esegui("INSERT INTO XX_Partite (Azienda, IdPartite, NMov, CliFor, Commessa, Scadenza, Importo, Gruppo, Riga, FixDate, RagSoCliFor, DtaDocumento, TotalePartita, Note, Bloccata, TBModified) " &
                       "Select ?, A.PymtSchedId, A.JournalEntryId, A.CustSupp, " &
                       "ISNULL((Select Max(CD.Job) from " & D & ".dbo.MA_CostAccEntries as CE Inner Join " & D & ".dbo.MA_CostAccEntriesDetail as CD on CD.EntryId = CE.EntryId where CE.JournalEntryId = A.JournalEntryId and A.JournalEntryId <> 0), ''), " &
                       "A.InstallmentDate, CASE WHEN A.DebitCreditSign = " & SegnoDare & " THEN A.Amount ELSE -A.Amount END, " &
                       "ISNULL(M.Gruppo, ''), ISNULL(M.Riga, 0), ?, Left(ISNULL(CS.CompanyName, ''), 128), B.DocumentDate, ISNULL(B.TotalAmount, 0), ISNULL(B.Description, ''), 0, A.OpeningDate " &
                       "from " & D & ".dbo.MA_PyblsRcvblsDetails as A " &
                       "Left Join " & D & ".dbo.MA_PyblsRcvbls as B on B.PymtSchedId = A.PymtSchedId " &
                       "Left Join " & D & ".dbo.MA_CustSupp as CS on CS.CustSupp = A.CustSupp and CS.CustSuppType = A.CustSuppType " &
                       "Left Join AA_AssociaConti as M on M.PdC = (Select Max(G.Account) from " & D & ".dbo.MA_JournalEntriesGLDetail as G where G.JournalEntryId = A.JournalEntryId and G.CustSupp = A.CustSupp) " &
                       "where A.InstallmentType = " & TipoRata & " and A.Closed = 0",
                       Codice, FixDate)
            Next

            Db.CommitTrans()
        Catch ex As Exception
            Try
                Db.RollbackTrans()
            Catch
            End Try
            ProgressBar1.Visible = False
            Label1.Text = ""
            Scrivi("ERRORE (" & Passo & "): " & ex.Message)
            Scrivi("Nessun dato è stato modificato.")
            UltimoErrore = Passo & ":" & vbCrLf & ex.Message
            Return False
        End Try

        Avanza("Fine")
        For Each Tabella As String In TabelleEstrazione
            Rs = Apri("Select Count(*) as N from " & Tabella)
            Scrivi(Tabella & ": " & CInt(Rs.Fields("N").Value) & " righe")
            Rs.Close()
        Next
        ProgressBar1.Visible = False
        Label1.Text = ""
        LblEstrazione.Text = "Estrazione presente: " & Format(FixDate, "dd/MM/yyyy HH:mm")
        Return True
    End Function

    Private Sub FrmImporta_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Avanza lets the window process events while the import runs.
        If InCorso Then e.Cancel = True
    End Sub

    Private Sub CmdFine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdFine.Click
        Me.Close()
    End Sub

    Private Sub Avanza(ByVal Descrizione As String)
        Label1.Text = Descrizione & "...... Attendere."
        If ProgressBar1.Value < ProgressBar1.Maximum Then ProgressBar1.Value += 1
        Scrivi(Descrizione)
        Application.DoEvents()
    End Sub

    Private Sub Scrivi(ByVal Riga As String)
        TextBox1.AppendText(Riga & vbCrLf)
    End Sub

    ''' <summary>The latest FixDate in the work tables, or Nothing when they are empty.</summary>
    Private Function EstrazioneCorrente() As Object
        Dim Rs As ADODB.Recordset = Apri("Select Max(FixDate) as FixDate from (Select FixDate from XX_SaldiBancaMese Union All Select FixDate from XX_Actual Union All Select FixDate from XX_Partite) as T")
        Dim Valore As Object = Rs.Fields("FixDate").Value
        Rs.Close()
        If Valore Is Nothing OrElse IsDBNull(Valore) Then Return Nothing
        Return Valore
    End Function

    ''' <summary>AA_Parametri.Valore of Id as a number, or Predefinito when missing or not a number.</summary>
    Private Function LeggiParametro(ByVal Id As Integer, ByVal Predefinito As Integer) As Integer
        Dim Rs As ADODB.Recordset = Apri("Select Valore from AA_Parametri where Id = ?", Id)
        Dim Valore As Integer = Predefinito
        If Not Rs.EOF Then
            Dim V As String = Trim(Testo(Rs.Fields("Valore").Value))
            If IsNumeric(V) AndAlso Val(V) <> 0 Then Valore = CInt(Val(V))
        End If
        Rs.Close()
        Return Valore
    End Function

    ''' <summary>An ADODB.Command on Db whose ? markers take Valori in order.</summary>
    Private Function Comando(ByVal Sql As String, ByVal ParamArray Valori() As Object) As ADODB.Command
        Dim Cmd As New ADODB.Command
        Cmd.ActiveConnection = Db
        Cmd.CommandText = Sql
        For Each Valore As Object In Valori
            If TypeOf Valore Is String Then
                ' A zero size is refused for variable-length parameters, hence at least 1.
                Cmd.Parameters.Append(Cmd.CreateParameter("", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, Math.Max(1, Len(Valore)), Valore))
            ElseIf TypeOf Valore Is Date Then
                Cmd.Parameters.Append(Cmd.CreateParameter("", DataTypeEnum.adDBTimeStamp, ParameterDirectionEnum.adParamInput, 0, Valore))
            Else
                Cmd.Parameters.Append(Cmd.CreateParameter("", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, CInt(Valore)))
            End If
        Next
        Return Cmd
    End Function

    Private Sub Esegui(ByVal Sql As String, ByVal ParamArray Valori() As Object)
        Dim RecAff As Object = Nothing
        Comando(Sql, Valori).Execute(RecAff)
    End Sub

    Private Function Apri(ByVal Sql As String, ByVal ParamArray Valori() As Object) As ADODB.Recordset
        Dim Rs As New ADODB.Recordset
        Rs.Open(Comando(Sql, Valori), Type.Missing, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        Return Rs
    End Function

    Private Shared Function Testo(ByVal Valore As Object) As String
        If Valore Is Nothing OrElse IsDBNull(Valore) Then Return ""
        Return CStr(Valore)
    End Function

End Class
