Imports ADODB

''' <summary>
''' "Importa dati da contabilità" (Cashflow menu). Makes a new extraction: one FixDate, written
''' into the 13 XX_ work tables that the cash flow, the check lists and the archive read; their
''' previous content is replaced, in one transaction. Sources, for the year AA_Parametri Id 1:
''' * each AA_Aziende company database (ERP): the month-end balances of the bank accounts
'''   (XX_SaldiBancaMese), the other lines of the journal entries that move a bank account
'''   (XX_Actual; for companies with BC = 1 the program's own bank movements, BC_MovimentiBanca,
'''   which the cash flow reclassifies through XX_Actual.IdRec) and the open installments of the
'''   payables/receivables (XX_Partite). Bank accounts, groups and cash-flow rows come from
'''   AA_AssociaConti (form AssociaConti), whose accounts are AA_PdC, completed here from the
'''   ERP charts of accounts;
''' * the program's own tables: AA_RegFineMese (XX_RegFineMese, as FrmRegFineMese copies it) and
'''   AA_Fidi (XX_Fidi, the same columns plus FixDate).
''' The code names no source for the other XX_ tables, which stay empty. TextBox1 is the log of
''' the last import.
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

    Private Sub FrmImporta_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Rs As ADODB.Recordset = ApriConParametri("Select Valore from AA_Parametri where Id = 1")
        AnnoImport = If(Rs.EOF, 0, CInt(Val(Rs.Fields("Valore").Value)))
        Rs.Close()
        LblParametri.Text = "Anno " & AnnoImport
        Rs = ApriConParametri("Select Max(FixDate) as FixDate from XX_SaldiBancaMese")
        If IsDBNull(Rs.Fields("FixDate").Value) Then
            LblEstrazione.Text = "Nessuna estrazione presente"
        Else
            LblEstrazione.Text = "Estrazione presente: " & Format(CDate(Rs.Fields("FixDate").Value), "dd/MM/yyyy HH:mm")
        End If
        Rs.Close()
        Label1.Text = ""
    End Sub

    Private Sub CmdImporta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdImporta.Click
        If MsgBox("Importare i dati da contabilità per l'anno " & AnnoImport & "? L'estrazione presente verrà sostituita.",
                  MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, Me.Text) <> MsgBoxResult.Yes Then Exit Sub
        Cursor.Current = Cursors.WaitCursor
        Dim Errore As String = Importa()
        Cursor.Current = Cursors.Default
        If Errore = "" Then
            MsgBox("Importazione terminata.", MsgBoxStyle.Information, Me.Text)
        Else
            MsgBox("Importazione non riuscita, nessun dato è stato modificato (" & Errore & ")", MsgBoxStyle.Critical, Me.Text)
        End If
    End Sub

    ''' <summary>Does the import; on error everything is rolled back and the step and the message are returned.</summary>
    Private Function Importa() As String
        Dim FixDate As Date = Now
        FixDate = FixDate.AddSeconds(-FixDate.Second).AddMilliseconds(-FixDate.Millisecond)   ' to the minute, as Archivia writes it
        Dim Aziende As New List(Of String())
        Dim Passo As String = "Lettura aziende"
        Dim Rs As ADODB.Recordset

        TextBox1.Text = ""
        Try
            Rs = ApriConParametri("Select Codice, DatabaseName, BC from AA_Aziende Order By Codice")
            Do While Not Rs.EOF
                Aziende.Add(New String() {CStr(Rs.Fields("Codice").Value), CStr(Rs.Fields("DatabaseName").Value), CStr(Rs.Fields("BC").Value)})
                Rs.MoveNext()
            Loop
            Rs.Close()
            Scrivi("Importazione del " & Format(FixDate, "dd/MM/yyyy HH:mm") & ", anno " & AnnoImport)

            Db.BeginTrans()
            Passo = "Svuotamento tabelle"
            Avanza(Passo)
            For Each Tabella As String In TabelleEstrazione
                ' DELETE rather than TRUNCATE, so that an error rolls everything back.
                Db.Execute("Delete from " & Tabella)
            Next

            Passo = "Registrazioni di fine mese e fidi"
            Avanza(Passo)
            EseguiConParametri("INSERT INTO XX_RegFineMese Select AA_RegFineMese.*, ? from AA_RegFineMese", FixDate)
            EseguiConParametri("INSERT INTO XX_Fidi Select AA_Fidi.*, ? from AA_Fidi where Anno = ?", FixDate, AnnoImport)

            For Each Azienda As String() In Aziende
                Dim Codice As String = Azienda(0)
                ' The database name goes into the SQL text (it cannot be a parameter).
                Dim D As String = Azienda(1)
                If Not System.Text.RegularExpressions.Regex.IsMatch(D, "^[A-Za-z0-9_]+$") Then
                    Throw New ApplicationException("nome del database non valido (""" & D & """)")
                End If

                Passo = "Azienda " & Codice & ": piano dei conti e saldi dei conti correnti"
                Avanza(Passo)
                EseguiConParametri("INSERT INTO AA_PdC (PdC, DescrizioneConto) Select Account, Max(Description) from " & D & ".dbo.MA_ChartOfAccounts " &
                                   "where Account not in (Select PdC from AA_PdC) Group By Account")
                ' Balance at the end of each month of the year: every non-simulated line posted on
                ' the account up to that month (a year-end closing and the next opening cancel out).
                EseguiConParametri("INSERT INTO XX_SaldiBancaMese (Azienda, PdC, DescrizioneConto, Mese, Saldo, FixDate) " &
                       "Select ?, C.Account, C.Description, M.Mese, " &
                       "ISNULL((Select Sum(CASE WHEN G.DebitCreditSign = " & SegnoDare & " THEN G.Amount ELSE -G.Amount END) from " & D & ".dbo.MA_JournalEntriesGLDetail as G " &
                       "where G.Account = C.Account and G.Nature <> " & NaturaSimulata & " and Year(G.PostingDate) * 100 + Month(G.PostingDate) <= ? * 100 + M.Mese), 0), ? " &
                       "from " & D & ".dbo.MA_ChartOfAccounts as C Inner Join AA_AssociaConti as A on A.PdC = C.Account " &
                       "Cross Join (Select 1 as Mese Union All Select 2 Union All Select 3 Union All Select 4 Union All Select 5 Union All Select 6 " &
                       "Union All Select 7 Union All Select 8 Union All Select 9 Union All Select 10 Union All Select 11 Union All Select 12) as M " &
                       "where A.Banca = 1", Codice, AnnoImport, FixDate)

                Passo = "Azienda " & Codice & ": movimenti"
                Avanza(Passo)
                If Azienda(2) = "1" Then
                    EseguiConParametri("INSERT INTO XX_Actual (Azienda, IdMov, RigaMov, IdRec, DataReg, AnnoFin, MeseFin, PdC, Descri, Commessa, Gruppo, Riga, CliFor, RagSoCliFor, PercIVA, Importo, FixDate) " &
                           "Select Azienda, 0, 0, Id, Data, Year(Data), Month(Data), '', Descrizione, '', '', Riga, '', '', 0, Importo, ? from BC_MovimentiBanca " &
                           "where Azienda = ? and Year(Data) = ?", FixDate, Codice, AnnoImport)
                Else
                    ' A line credited is money in (positive), a line debited money out. The job is
                    ' the one of the cost-accounting entry of the same journal entry.
                    EseguiConParametri("INSERT INTO XX_Actual (Azienda, IdMov, RigaMov, IdRec, DataReg, AnnoFin, MeseFin, PdC, Descri, Commessa, Gruppo, Riga, CliFor, RagSoCliFor, PercIVA, Importo, FixDate) " &
                           "Select ?, G.JournalEntryId, G.Line, 0, G.PostingDate, Year(G.PostingDate), Month(G.PostingDate), G.Account, G.Notes, " &
                           "ISNULL((Select Max(CD.Job) from " & D & ".dbo.MA_CostAccEntries as CE Inner Join " & D & ".dbo.MA_CostAccEntriesDetail as CD on CD.EntryId = CE.EntryId where CE.JournalEntryId = G.JournalEntryId), ''), " &
                           "ISNULL(A.Gruppo, ''), ISNULL(A.Riga, 0), G.CustSupp, ISNULL(CS.CompanyName, ''), 0, " &
                           "CASE WHEN G.DebitCreditSign = " & SegnoDare & " THEN -G.Amount ELSE G.Amount END, ? " &
                           "from " & D & ".dbo.MA_JournalEntriesGLDetail as G " &
                           "Left Join AA_AssociaConti as A on A.PdC = G.Account " &
                           "Left Join " & D & ".dbo.MA_CustSupp as CS on CS.CustSupp = G.CustSupp and CS.CustSuppType = G.CustSuppType " &
                           "where Year(G.PostingDate) = ? and G.Nature <> " & NaturaSimulata & " and ISNULL(A.Banca, 0) = 0 " &
                           "and G.JournalEntryId in (Select B.JournalEntryId from " & D & ".dbo.MA_JournalEntriesGLDetail as B Inner Join AA_AssociaConti as AB on AB.PdC = B.Account where AB.Banca = 1)",
                           Codice, FixDate, AnnoImport)
                End If

                Passo = "Azienda " & Codice & ": partite aperte"
                Avanza(Passo)
                ' Open installments: a debit installment (receivable) is money in. Group and row
                ' are those of the customer/supplier line of the installment's journal entry, the
                ' job that of its cost-accounting entry.
                EseguiConParametri("INSERT INTO XX_Partite (Azienda, IdPartite, NMov, CliFor, Commessa, Scadenza, Importo, Gruppo, Riga, FixDate, RagSoCliFor, DtaDocumento, TotalePartita, Note, Bloccata, TBModified) " &
                       "Select ?, A.PymtSchedId, A.JournalEntryId, A.CustSupp, " &
                       "ISNULL((Select Max(CD.Job) from " & D & ".dbo.MA_CostAccEntries as CE Inner Join " & D & ".dbo.MA_CostAccEntriesDetail as CD on CD.EntryId = CE.EntryId where CE.JournalEntryId = A.JournalEntryId and A.JournalEntryId <> 0), ''), " &
                       "A.InstallmentDate, CASE WHEN A.DebitCreditSign = " & SegnoDare & " THEN A.Amount ELSE -A.Amount END, " &
                       "ISNULL(M.Gruppo, ''), ISNULL(M.Riga, 0), ?, ISNULL(CS.CompanyName, ''), B.DocumentDate, ISNULL(B.TotalAmount, 0), ISNULL(B.Description, ''), 0, A.OpeningDate " &
                       "from " & D & ".dbo.MA_PyblsRcvblsDetails as A " &
                       "Left Join " & D & ".dbo.MA_PyblsRcvbls as B on B.PymtSchedId = A.PymtSchedId " &
                       "Left Join " & D & ".dbo.MA_CustSupp as CS on CS.CustSupp = A.CustSupp and CS.CustSuppType = A.CustSuppType " &
                       "Left Join AA_AssociaConti as M on M.PdC = (Select Max(G.Account) from " & D & ".dbo.MA_JournalEntriesGLDetail as G where G.JournalEntryId = A.JournalEntryId and G.CustSupp = A.CustSupp) " &
                       "where A.InstallmentType = " & TipoRata & " and A.Closed = '0'",
                       Codice, FixDate)
            Next

            Db.CommitTrans()
        Catch ex As Exception
            Try
                Db.RollbackTrans()
            Catch
            End Try
            Label1.Text = ""
            Scrivi("ERRORE (" & Passo & "): " & ex.Message)
            Return Passo & ": " & ex.Message
        End Try

        For Each Tabella As String In TabelleEstrazione
            Rs = ApriConParametri("Select Count(*) as N from " & Tabella)
            Scrivi(Tabella & ": " & Rs.Fields("N").Value & " righe")
            Rs.Close()
        Next
        Label1.Text = ""
        LblEstrazione.Text = "Estrazione presente: " & Format(FixDate, "dd/MM/yyyy HH:mm")
        Return ""
    End Function

    Private Sub CmdFine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdFine.Click
        Me.Close()
    End Sub

    Private Sub Avanza(ByVal Descrizione As String)
        Label1.Text = Descrizione & "...... Attendere."
        Label1.Refresh()
        Scrivi(Descrizione)
    End Sub

    Private Sub Scrivi(ByVal Riga As String)
        TextBox1.AppendText(Riga & vbCrLf)
        TextBox1.Refresh()
    End Sub

End Class
