' RalmeVio (FrmMDI menu) and the e-commerce receipts of Frm_Menu: the PayPal refunds checked against
' the PBM_Net open items, the supplier list import, and Frm_CreaMovSardinia posting a day's receipts
' into MINERA_Net. The workbooks are made here with ClosedXML and read by the program through the
' Excel stand-in.
Imports ClosedXML.Excel

Public Class RalmeVioTests

    Public Sub New()
        AvviaProgramma()
    End Sub

    ' RalmeVio > Controllo chiusura partite on 1/12/2026: MP0007 (corriere.rapido) has an opening of
    ' 150 against refunds of 100 + 20 (the +40 payment is no refund); MP0012 (logistica.golfo) closes
    ' 80 against 50 + 30 and balances, so only MP0007 is listed.
    <Fact>
    Sub Controllo_chiusura_partite_lists_the_items_the_refunds_do_not_balance()
        Dim file = Cartella("i12_rimborsi", RigheRimborsi(
            {"corriere.rapido@esempio.example", -100},
            {"corriere.rapido@esempio.example", 40},
            {"logistica.golfo@esempio.example", -50},
            {"corriere.rapido@esempio.example", -20},
            {"logistica.golfo@esempio.example", -30}))
        Dim elenco As List(Of String()) = Nothing
        Dim messaggi = ControllaPartite(file, #12/1/2026#, elenco)

        Assert.Equal(120D, CDec(Valore("Select Importo from SeC_Pagamenti where Fornitore = 'corriere.rapido@esempio.example'")))
        Assert.Equal(80D, CDec(Valore("Select Importo from SeC_Pagamenti where Fornitore = 'logistica.golfo@esempio.example'")))
        Assert.Equal(2, CInt(Valore("Select count(*) from SeC_Pagamenti")))
        Assert.NotNull(elenco)
        Assert.Single(elenco)
        Assert.Equal({"MP0007", "Corriere Rapido", "corriere.rapido@esempio.example", "150,00", "120,00"}, elenco(0).Take(5).ToArray())
        Assert.Contains(messaggi, Function(m) m.Contains("i12_rimborsi.xlsx"))
    End Sub

    ' A second check replaces the refunds of the first, and an open item with no refund at all shows
    ' Incasso 0: MP0007 (150) is listed against 0, MP0012 (80) balances.
    <Fact>
    Sub Controllo_chiusura_partite_replaces_the_refunds_and_counts_a_missing_one_as_zero()
        Collega()
        Db.Execute("Delete from SeC_Pagamenti")
        Db.Execute("Insert into SeC_Pagamenti (Fornitore, Id, Importo) values ('corriere.rapido@esempio.example', 0, 150)")
        Dim file = Cartella("i12_rimborsi2", RigheRimborsi({"logistica.golfo@esempio.example", -80}))
        Dim elenco As List(Of String()) = Nothing
        ControllaPartite(file, #12/1/2026#, elenco)

        Assert.Equal(1, CInt(Valore("Select count(*) from SeC_Pagamenti")))
        Assert.Single(elenco)
        Assert.Equal({"MP0007", "150,00", "0,00"}, {elenco(0)(0), elenco(0)(3), elenco(0)(4)})
    End Sub

    ' Cancelling the file, typing the name of a missing one, answering No, or a refund amount that is
    ' not a number leave the previous refunds as they were and show no list.
    <Fact>
    Sub Controllo_chiusura_partite_keeps_the_previous_refunds_when_cancelled_missing_refused_or_on_a_bad_amount()
        Collega()
        Db.Execute("Delete from SeC_Pagamenti")
        Db.Execute("Insert into SeC_Pagamenti (Fornitore, Id, Importo) values ('prima@esempio.example', 0, 5)")
        Dim elenco As List(Of String()) = Nothing
        Dim buono = Cartella("i12_rimborsi3", RigheRimborsi({"logistica.golfo@esempio.example", -80}))
        Dim cattivo = Cartella("i12_rimborsi4", RigheRimborsi({"logistica.golfo@esempio.example", -80}, {"corriere.rapido@esempio.example", "dieci"}))

        Assert.Contains(ControllaPartite(Nothing, #12/1/2026#, elenco), Function(m) m.Contains("Importazione annullata"))
        Assert.Contains(ControllaPartite(Mancante(), #12/1/2026#, elenco), Function(m) m.Contains("Impossibile aprire"))
        ControllaPartite(buono, #12/1/2026#, elenco, sì:=False)
        Assert.Contains(ControllaPartite(cattivo, #12/1/2026#, elenco), Function(m) m.Contains("""dieci"""))

        Assert.Null(elenco)
        Assert.Equal("prima@esempio.example:5.00", CStr(Valore("Select group_concat(concat(Fornitore, ':', Importo)) from SeC_Pagamenti")))
    End Sub

    ' RalmeVio > Importazione anagrafica fornitori: the workbook replaces SeC_Suppliers (the stray
    ' supplier 99 goes); the mail is stored trimmed.
    <Fact>
    Sub Importazione_anagrafica_fornitori_replaces_the_supplier_list()
        Collega()
        Db.Execute("Insert into SeC_Suppliers (SupplierId, SupplierMail) values (99, 'vecchio@esempio.example')")
        Dim file = Cartella("i12_fornitori", {
            New Object() {"SupplierId", "SupplierMail"},
            New Object() {7, "corriere.rapido@esempio.example"},
            New Object() {12, "logistica.golfo@esempio.example"},
            New Object() {15, " nuovo.fornitore@esempio.example "}})
        Dim messaggi = ImportaFornitori(file, True)

        Assert.Contains(messaggi, Function(m) m.Contains("Importati 3 fornitori"))
        Assert.Equal(3, CInt(Valore("Select count(*) from SeC_Suppliers")))
        Assert.Equal("nuovo.fornitore@esempio.example", CStr(Valore("Select SupplierMail from SeC_Suppliers where SupplierId = 15")))
        Assert.Equal("logistica.golfo@esempio.example", CStr(Valore("Select SupplierMail from SeC_Suppliers where SupplierId = 12")))
    End Sub

    ' Frm_Menu > Registra incassi Sardinia e-commerce: the receipts of 15/12/2026 (supplier 7: 25,00 +
    ' 10,50 from Mario Rossi; supplier 12: 40,00 from Anna Bianchi) shown and posted into MINERA_Net
    ' as journal entry 1001 with document 26-00002 (the counter held 1); 16/12/2026 stays staged, and
    ' so does another user's row of the same day, which the posting leaves out.
    <Fact>
    Sub Registra_incassi_posts_the_day_into_MINERA_Net()
        Collega()
        Db.Execute("Delete from SeC_Scratch where `User` = 'altro.utente'")
        Db.Execute("Insert into SeC_Scratch (`User`, Ordine, Fornitore, Data, Importo, Banca, Cliente) values ('altro.utente', 'X-1', '7', '2026-12-15', 99, 'PayPal', 'Altro')")
        Dim file = Cartella("i12_incassi", RigheIncassi(
            {"ORD-1", 7, #12/15/2026#, "Mario Rossi", "25,00 €", "PayPal"},
            {"ORD-2", 7, #12/15/2026#, "Mario Rossi", "10,50 €", "PayPal"},
            {"ORD-3", 12, #12/15/2026#, "Anna Bianchi", "40,00 €", "Carta"},
            {"ORD-4", 7, #12/16/2026#, "Luca Verdi", "5,00 €", "PayPal"}))
        Dim contatori = Valore("Select group_concat(LastId order by CodeType) from MINERA_Net.MA_IDNumbers where CodeType in (3801094, 3801095)").ToString().Split(","c)
        Dim ultimoDoc = Valore("Select LastDocNo from MINERA_Net.MA_NonFiscalNumbers where CodeType = 3735558 and BalanceYear = 2026")
        Dim frm As Frm_CreaMovSardinia = Nothing
        Assert.True(ConAttesa(Sub() frm = ApriIncassi(file, True)))
        Try
            Assert.Equal({"15/12/2026", "16/12/2026"}, frm.ComboBox1.Items.Cast(Of Object).Select(Function(x) CStr(x)).ToArray())
            frm.ComboBox1.SelectedIndex = 0
            Assert.Equal("75,50", frm.Label3.Text)
            Dim righe = LeggiElenco(frm.ListView1)
            Assert.Equal(2, righe.Count)
            Assert.Equal({"12", "40,00", "Carta"}, righe(0).Take(3).ToArray())
            Assert.Equal({"7", "35,50", "PayPal"}, righe(1).Take(3).ToArray())

            frm.PasswordTextBox.Text = "utente_app"
            Dim messaggi As List(Of String) = Nothing
            Assert.True(ConAttesa(Sub() messaggi = ComeUtente(Sub() frm.CmdRegistra.PerformClick(), si:=True)))
            Assert.Contains(messaggi, Function(m) m.Contains("Elaborazione completata"))

            Assert.Equal("26-00002|75.5|4", CStr(Valore("Select concat(DocNo, '|', TotalAmount, '|', LastSubID) from MINERA_Net.MA_JournalEntries where JournalEntryId = 1001 and PostingDate = '2026-12-15' and AccTpl = 'MP'")))
            Assert.Equal("1:2:05500031::4980736:75.5;2:3:23300030:MP0012:4980737:40;3:4:23300030:MP0007:4980737:35.5",
                         CStr(Valore("Select group_concat(concat_ws(':', Line, SubId, Account, CustSupp, DebitCreditSign, Amount) order by Line separator ';') from MINERA_Net.MA_JournalEntriesGLDetail where JournalEntryId = 1001")))
            Assert.Equal("3001:MP0012:40:26-00002;3002:MP0007:35.5:26-00002",
                         CStr(Valore("Select group_concat(concat_ws(':', PymtSchedId, CustSupp, TotalAmount, DocNo) order by PymtSchedId separator ';') from MINERA_Net.MA_PyblsRcvbls where JournalEntryId = 1001")))
            Assert.Equal(2, CInt(Valore("Select count(*) from MINERA_Net.MA_PyblsRcvblsDetails where JournalEntryId = 1001 and InstallmentType = 5505024")))
            Assert.Equal(2, CInt(Valore("Select count(*) from MINERA_Net.MA_CrossReferences where OriginDocId = 1001 and DerivedDocId in (3001, 3002)")))
            Assert.Equal(1001, CInt(Valore("Select LastId from MINERA_Net.MA_IDNumbers where CodeType = 3801095")))
            Assert.Equal(3002, CInt(Valore("Select LastId from MINERA_Net.MA_IDNumbers where CodeType = 3801094")))
            Assert.Equal(2, CInt(Valore("Select LastDocNo from MINERA_Net.MA_NonFiscalNumbers where CodeType = 3735558 and BalanceYear = 2026")))

            ' The day posted leaves the staging table and the list; the other user's row stays.
            Assert.Equal({"16/12/2026"}, frm.ComboBox1.Items.Cast(Of Object).Select(Function(x) CStr(x)).ToArray())
            Assert.Equal(1, CInt(Valore("Select count(*) from SeC_Scratch where Data = '2026-12-15'")))
            Assert.Equal("altro.utente", CStr(Valore("Select `User` from SeC_Scratch where Data = '2026-12-15'")))
            ' The windows the splash's modal loop disabled are usable again.
            Assert.True(Forms.FrmMDI.Enabled AndAlso frm.Enabled AndAlso Forms.Frm_Menu.Enabled)
        Finally
            frm.Close()
            ' The posting is taken out again, so that the other tests read the company as shipped.
            For Each t In {"MA_JournalEntries", "MA_JournalEntriesGLDetail", "MA_PyblsRcvbls", "MA_PyblsRcvblsDetails"}
                Db.Execute("Delete from MINERA_Net." & t & " where JournalEntryId = 1001")
            Next
            Db.Execute("Delete from MINERA_Net.MA_CrossReferences where OriginDocId = 1001")
            Db.Execute("Update MINERA_Net.MA_IDNumbers set LastId = " & contatori(0) & " where CodeType = 3801094")
            Db.Execute("Update MINERA_Net.MA_IDNumbers set LastId = " & contatori(1) & " where CodeType = 3801095")
            Db.Execute("Update MINERA_Net.MA_NonFiscalNumbers set LastDocNo = " & ultimoDoc & " where CodeType = 3735558 and BalanceYear = 2026")
        End Try
    End Sub

    ' Cancelling the file, typing the name of a missing one, answering No, or an amount that is not a
    ' number leave the user's staged receipts as they were (20/12/2026, 9,00).
    <Fact>
    Sub Registra_incassi_keeps_the_staged_receipts_when_cancelled_missing_refused_or_on_a_bad_amount()
        Collega()
        Dim utente = Environment.UserName
        EseguiConParametri("Delete from SeC_Scratch where `User` = ?", utente)
        EseguiConParametri("Insert into SeC_Scratch (`User`, Ordine, Fornitore, Data, Importo, Banca, Cliente) values (?, 'ORD-9', '7', '2026-12-20', 9, 'PayPal', 'Mario Rossi')", utente)
        Dim file = Cartella("i12_incassi2", RigheIncassi(
            {"ORD-1", 7, #12/21/2026#, "Mario Rossi", "25,00 €", "PayPal"},
            {"ORD-2", 7, #12/21/2026#, "Mario Rossi", "venti €", "PayPal"}))
        Dim messaggi As List(Of String) = Nothing

        ApriIncassi(Nothing, True, messaggi).Close()
        Assert.Contains(messaggi, Function(m) m.Contains("Importazione annullata"))
        ApriIncassi(Mancante(), True, messaggi).Close()
        Assert.Contains(messaggi, Function(m) m.Contains("Impossibile aprire"))
        ApriIncassi(file, False, messaggi).Close()
        Dim frm = ApriIncassi(file, True, messaggi)
        Try
            Assert.Contains(messaggi, Function(m) m.Contains("""venti"""))
            Assert.True(Forms.FrmMDI.Enabled AndAlso frm.Enabled)
        Finally
            frm.Close()
        End Try

        Assert.Equal("ORD-9:9.00", CStr(Valore("Select group_concat(concat(Ordine, ':', Importo)) from SeC_Scratch where `User` = '" & utente & "'")))
    End Sub

    ' An empty password is asked for, a wrong one is refused by the database, and a day of 2028, a
    ' year MINERA_Net has no document numbers for, fails alike on each try and leaves no connection
    ' open: nothing is posted and the days stay staged.
    <Fact>
    Sub Registra_incassi_refuses_an_empty_or_wrong_password_or_an_unnumbered_year()
        Dim file = Cartella("i12_incassi3", RigheIncassi({"ORD-1", 7, #12/22/2026#, "Mario Rossi", "25,00 €", "PayPal"}, {"ORD-2", 7, #1/3/2028#, "Mario Rossi", "5,00 €", "PayPal"}))
        Dim frm = ApriIncassi(file, True)
        Try
            frm.ComboBox1.SelectedIndex = 0
            Assert.Contains(ComeUtente(Sub() frm.CmdRegistra.PerformClick(), si:=True), Function(m) m.Contains("Digitare la password"))
            frm.PasswordTextBox.Text = "sbagliata"
            Assert.Contains(ComeUtente(Sub() frm.CmdRegistra.PerformClick(), si:=True), Function(m) m.Contains("Impossibile Connettersi al database"))
            frm.PasswordTextBox.Text = "utente_app"
            Dim primo = ComeUtente(Sub() frm.CmdRegistra.PerformClick(), si:=True)
            Assert.Equal(primo, ComeUtente(Sub() frm.CmdRegistra.PerformClick(), si:=True))
            Assert.Equal(0, CInt(Valore("Select count(*) from information_schema.processlist where user = 'utente_app'")))
            Assert.Equal({"03/01/2028", "22/12/2026"}, frm.ComboBox1.Items.Cast(Of Object).Select(Function(x) CStr(x)).ToArray())
        Finally
            frm.Close()
        End Try
        Assert.Equal(0, CInt(Valore("Select count(*) from MINERA_Net.MA_JournalEntries where PostingDate in ('2026-12-22', '2028-01-03')")))
        Assert.Equal(1, CInt(Valore("Select count(*) from SeC_Scratch where Data = '2026-12-22'")))
    End Sub

    ' Cancelling the file, answering No, or a supplier number that is not a number (row 3) leave the
    ' supplier list as it was.
    <Fact>
    Sub Importazione_anagrafica_fornitori_keeps_the_list_when_cancelled_refused_or_on_a_bad_row()
        Collega()
        Dim prima = CStr(Valore("Select group_concat(concat(SupplierId, ':', SupplierMail) order by SupplierId) from SeC_Suppliers"))
        Dim file = Cartella("i12_fornitori2", {
            New Object() {"SupplierId", "SupplierMail"},
            New Object() {30, "trenta@esempio.example"},
            New Object() {"MP0031", "trentuno@esempio.example"}})

        Assert.Contains(ImportaFornitori(Nothing, True), Function(m) m.Contains("Importazione annullata"))
        Assert.DoesNotContain(ImportaFornitori(file, False), Function(m) m.Contains("Importati"))
        Assert.Contains(ImportaFornitori(file, True), Function(m) m.Contains("Importazione non eseguita (riga 3)"))

        Assert.Equal(prima, CStr(Valore("Select group_concat(concat(SupplierId, ':', SupplierMail) order by SupplierId) from SeC_Suppliers")))
    End Sub

    ' ---- helpers ----

    ' Opens Frm_CreaMovSardinia from Frm_Menu as the user: picks the workbook (Nothing: cancels the
    ' file dialog) and answers the confirmation with sì. Gives back the form, left open.
    Private Function ApriIncassi(file As String, sì As Boolean, Optional ByRef messaggi As List(Of String) = Nothing) As Frm_CreaMovSardinia
        Assert.True(Forms.Frm_Menu.CmdSardinia.Visible)
        messaggi = ComeUtente(Sub() Forms.Frm_Menu.CmdSardinia.PerformClick(), Sub(f) ScegliFile(f, file), sì)
        Return Forms.Frm_CreaMovSardinia
    End Function

    ' The e-commerce export: A order, B supplier number, C date, D customer, G amount as text with
    ' the currency after it, I bank.
    Private Shared Function RigheIncassi(ParamArray incassi As Object()()) As Object()()
        Dim r As New List(Of Object()) From {New Object() {"Ordine", "Fornitore", "Data", "Cliente", "Prodotto", "Quantità", "Importo", "Pagamento", "Banca"}}
        For Each x In incassi
            r.Add(New Object() {x(0), x(1), x(2), x(3), "Articolo", 1, x(4), "Saldato", x(5)})
        Next
        Return r.ToArray()
    End Function

    ' Runs RalmeVio > Importazione anagrafica fornitori on the workbook (Nothing: cancels the file
    ' dialog), answering the confirmation with sì.
    Private Function ImportaFornitori(file As String, sì As Boolean) As List(Of String)
        Return ComeUtente(Sub() Forms.FrmMDI.MenuItem73.PerformClick(), Sub(f) ScegliFile(f, file), sì)
    End Function

    ' Runs RalmeVio > Controllo chiusura partite as the user: picks the day, starts the check on the
    ' workbook (Nothing: cancels the file dialog), answers the confirmation with sì, and reads the
    ' pick list (its rows' cells after the hidden first column; Nothing if it was not shown).
    Private Function ControllaPartite(file As String, giorno As Date, ByRef elenco As List(Of String()), Optional sì As Boolean = True) As List(Of String)
        Dim avviato As Boolean
        Dim righe As List(Of String()) = Nothing
        Dim messaggi = ComeUtente(
            Sub() Forms.FrmMDI.MenuItem71.PerformClick(),
            Sub(f)
                Dim frm = TryCast(f, Frm_CtrlPartite)
                If frm IsNot Nothing Then
                    If avviato Then frm.Button2.PerformClick() : Exit Sub
                    avviato = True
                    frm.MonthCalendar1.SetDate(giorno)
                    frm.Button1.PerformClick()
                ElseIf TypeOf f Is Frmelenco Then
                    righe = LeggiElenco(DirectCast(f, Frmelenco).ListView1)
                    f.Close()
                Else
                    ScegliFile(f, file)
                End If
            End Sub, sì)
        elenco = righe
        Return messaggi
    End Function

    ' The name of a workbook that is not there, as the user may type it in the file dialog.
    Private Shared Function Mancante() As String
        Return IO.Path.Combine(IO.Path.GetTempPath(), "i12_manca.xlsx")
    End Function

    Private Shared Function LeggiElenco(lv As ListView) As List(Of String())
        Return lv.Items.Cast(Of ListViewItem)().Select(Function(r) r.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Skip(1).Select(Function(s) s.Text.Trim()).ToArray()).ToList()
    End Function

    ' A PayPal-like export: column A the date, H (8) the gross amount, L (12) the supplier's mail.
    Private Shared Function RigheRimborsi(ParamArray movimenti As Object()()) As Object()()
        Dim r As New List(Of Object()) From {New Object() {"Data", "Ora", "Fuso orario", "Nome", "Tipo", "Stato", "Valuta", "Lordo", "Tariffa", "Netto", "Mittente", "Destinatario"}}
        For Each m In movimenti
            r.Add(New Object() {#12/1/2026#, "10:00:00", "CET", "Cliente", "Rimborso", "Completato", "EUR", m(1), 0, m(1), "negozio@esempio.example", m(0)})
        Next
        Return r.ToArray()
    End Function

    ' A workbook in the temp folder with one sheet holding the rows from A1.
    Private Shared Function Cartella(nome As String, righe As Object()()) As String
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), nome & ".xlsx")
        Using wb As New XLWorkbook()
            Dim ws = wb.Worksheets.Add("Foglio1")
            For r = 0 To righe.Length - 1
                For c = 0 To righe(r).Length - 1
                    If righe(r)(c) IsNot Nothing Then ws.Cell(r + 1, c + 1).Value = XLCellValue.FromObject(righe(r)(c))
                Next
            Next
            wb.SaveAs(file)
        End Using
        Return file
    End Function

    ' Whether the "working" splash (Frm_ElaborazioneInCorso, shown from a thread of its own) was up
    ' while azione ran, as another thread watching the open forms sees it.
    Private Shared Function ConAttesa(azione As Action) As Boolean
        Dim visto, fine As Boolean
        Dim spia As New Threading.Thread(
            Sub()
                Do Until fine OrElse visto
                    Try
                        visto = Application.OpenForms.OfType(Of Frm_ElaborazioneInCorso)().Any(Function(x) x.Visible)
                    Catch ex As InvalidOperationException
                    End Try
                    Threading.Thread.Sleep(5)
                Loop
            End Sub)
        spia.Start()
        Try
            azione()
        Finally
            fine = True
            spia.Join()
        End Try
        Return visto
    End Function
End Class
