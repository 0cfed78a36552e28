' Import and archive, through FrmMDI's menus as the program joins them: import from accounting,
' weekly summary, historical archive and Excel export, delete or resume an extraction,
' balance-sheet accounts. Each test puts back the tables the jobs write.
Imports ClosedXML.Excel

''' <summary>
''' xUnit makes a new instance for every Fact, so the constructor's copies and Dispose's restore
''' surround each test on its own. Every table any job here writes is listed in Tabelle, so whatever
''' a test changes, succeeded or failed, is put back before the next one.
''' </summary>
Public Class ImportArchiveTests
    Implements IDisposable

    ''' <summary>
    ''' Thirteen tables make up one extraction. Each exists as an XX_ work table and a ZZ_ archive
    ''' table, and the archive and resume tests compare row counts between the two prefixes table by
    ''' table. This order is also the sheet order the Excel export is checked against.
    ''' </summary>
    Private Shared ReadOnly Estrazione() As String = {"Actual", "Actual_Fittizie", "BCORettificato_New", "BilanciPerCommesse",
        "Fidi", "IVA", "Partite", "PartiteAcconti", "PrevisionaliExtra", "RegFineMese", "SaldiBanca", "SaldiBancaMese", "SaldiBancaMese_Fittizie"}
    ''' <summary>
    ''' Tables written outside the thirteen pairs: ZZ_Periodi by archiving, AA_PdC by the import,
    ''' AA_Aziende by the test that breaks a company's database, and the reclassification table by
    ''' the balance-sheet jobs.
    ''' </summary>
    Private Shared ReadOnly Altre() As String = {"ZZ_Periodi", "AA_PdC", "AA_Aziende", "BCO_ZRiclassifica_PDC_DB_StatoPatrimoniale"}
    ''' <summary>
    ''' The GUID in "N" form is 32 hex digits with no dashes, so each instance gets its own folder
    ''' for the workbooks it writes; Dispose deletes it with everything inside.
    ''' </summary>
    Private ReadOnly Cartella As String = IO.Path.Combine(IO.Path.GetTempPath(), "usgo_archivio_" & Guid.NewGuid().ToString("N"))

    ''' <summary>
    ''' Yields the 13 XX_ names, then the 13 ZZ_ names, then the 4 others: 30 tables in all.
    ''' Constructor and Dispose walk the same sequence, so each Copia_ table created is the one
    ''' restored and then dropped.
    ''' </summary>
    Private Shared Function Tabelle() As IEnumerable(Of String)
        Return Estrazione.Select(Function(t) "XX_" & t).Concat(Estrazione.Select(Function(t) "ZZ_" & t)).Concat(Altre)
    End Function

    Public Sub New()
        AvviaProgramma()
        IO.Directory.CreateDirectory(Cartella)
        For Each t In Tabelle()
            ' A temporary table belongs to this connection's session alone. CREATE ... SELECT
            ' copies the rows as they are before the test, which is why the restore must run on
            ' the same Db connection.
            Db.Execute("CREATE TEMPORARY TABLE Copia_" & t & " SELECT * FROM " & t)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            ' Rolling back first keeps the restore below out of any half-done job transaction. Any
            ' error from the call, for example when no transaction is open, is ignored by the
            ' empty Catch.
            Db.RollbackTrans()   ' left open by a job that failed
        Catch
        End Try
        For Each t In Tabelle()
            ' DELETE followed by INSERT ... SELECT swaps only the rows, so the real table keeps
            ' its own definition. The order matters: inserting first would double the rows.
            Db.Execute("DELETE FROM " & t)
            Db.Execute("INSERT INTO " & t & " SELECT * FROM Copia_" & t)
            ' The copy is dropped so that a later CREATE TEMPORARY TABLE with the same name on
            ' this connection does not fail.
            Db.Execute("DROP TEMPORARY TABLE Copia_" & t)
        Next
        ' The recursive delete also removes any workbook the test left in the folder.
        IO.Directory.Delete(Cartella, True)
    End Sub

    ' As ComeUtente, answering Yes (No when si is False) where a message box asks.
    Private Function Utente(ByVal azione As Action, Optional ByVal risposta As Action(Of Form) = Nothing, Optional ByVal si As Boolean = True) As List(Of String)
        Return ComeUtente(azione, risposta, si)
    End Function

    ' The user's answers to the archive handlers: the file in the save dialog (Cancel when Nothing)
    ' and the name in the InputBox.
    Private Sub Rispondi(ByVal f As Form, ByVal file As String, ByVal nome As String)
        ' Windows are told apart by caption only: the export save dialog and the archive InputBox.
        ' Any other window is left untouched here.
        If f.Text = "Scegliere dove esportare" Then
            ScegliFile(f, file)
        ElseIf f.Text = "Archiviazione periodo cashflow" Then
            ' The name is typed as given, so blanks pass through unchanged; the cancel test uses
            ' this to reach the "Archiviazione annullata" path.
            f.Controls.OfType(Of TextBox)().First().Text = nome
            ' OK is found by its DialogResult rather than by its caption.
            f.Controls.OfType(Of Button)().First(Function(b) b.DialogResult = DialogResult.OK).PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' The filter is pasted into the SQL unchanged, so callers write literal SQL, quotes included.
    ''' The default "1 = 1" keeps the WHERE valid with no filter. For example, Righe("XX_Actual",
    ''' "Azienda = 'IE'") runs "Select Count(*) from XX_Actual where Azienda = 'IE'".
    ''' </summary>
    Private Shared Function Righe(ByVal tabella As String, Optional ByVal dove As String = "1 = 1") As Integer
        Return CInt(Valore("Select Count(*) from " & tabella & " where " & dove))
    End Function

    ' ------------------------------------------------------------------ 1. import from accounting

    <Fact>
    Sub Importa_dati_da_contabilita_makes_one_new_extraction_from_the_ERP_and_the_programs_tables()
        Dim log As String = ""
        Dim etichetta As String = ""
        ' The handler treats the first FrmImporta it sees as the start, pressing Importa, and any
        ' later one as the finished import, whose log and label are read before Fine.
        Dim fatto As Boolean
        Dim messaggi = Utente(Sub() Forms.FrmMDI.ImportaDatiDaContabilitàToolStripMenuItem.PerformClick(),
            Sub(f)
                Dim imp = TryCast(f, FrmImporta)
                ' Other windows, such as message boxes, are left to ComeUtente's default Yes.
                If imp Is Nothing Then Exit Sub
                If Not fatto Then
                    fatto = True
                    imp.CmdImporta.PerformClick()
                Else
                    log = imp.TextBox1.Text
                    etichetta = imp.LblEstrazione.Text
                    imp.CmdFine.PerformClick()
                End If
            End Sub)
        Assert.Contains(messaggi, Function(m) m.Contains("Importazione terminata"))

        ' One FixDate, to the minute, in every table filled; the other eight tables are empty.
        Dim FixDate = CDate(Valore("Select Max(FixDate) from XX_SaldiBancaMese"))
        ' It must be later than the FixDate of the extraction already in the demo data, so it
        ' cannot be an old one.
        Assert.True(FixDate > #4/2/2026 9:30:00 AM#)
        ' Zero seconds: the stamp is cut to the minute, which is also why the label's "dd/MM/yyyy
        ' HH:mm" text can contain it exactly.
        Assert.Equal(0, FixDate.Second)
        Assert.Contains(Format(FixDate, "dd/MM/yyyy HH:mm"), etichetta)
        For Each t In {"XX_Actual", "XX_Partite", "XX_RegFineMese", "XX_Fidi", "XX_SaldiBancaMese"}
            ' The subquery makes each table count its rows with a different FixDate; zero means
            ' the import used one stamp throughout.
            Assert.Equal(0, Righe(t, "FixDate <> (Select Max(FixDate) from XX_SaldiBancaMese)"))
        Next
        ' Eight tables, each expected to be left empty by this import.
        For Each t In {"Actual_Fittizie", "BCORettificato_New", "BilanciPerCommesse", "IVA", "PartiteAcconti", "PrevisionaliExtra", "SaldiBanca", "SaldiBancaMese_Fittizie"}
            Assert.Equal(0, Righe("XX_" & t))
        Next

        ' IE: the other line of entry 1001, which pays 1,200 from the bank for the insurance of job IE-001.
        Assert.Equal(1, Righe("XX_Actual", "Azienda = 'IE'"))
        ' The payment is booked as a negative amount: -1,200 leaves the bank.
        Assert.Equal(-1200D, CDec(Valore("Select Importo from XX_Actual where Azienda = 'IE' and IdMov = 1001 and RigaMov = 1 and PdC = 'CB0501010001' and Commessa = 'IE-001' and DataReg = '2026-03-01' and MeseFin = 3")))
        ' US keeps its bank movements (BC = 1): seven, 41,000 in all, each with IdRec = its Id.
        Assert.Equal(7, Righe("XX_Actual", "Azienda = 'US' and IdRec between 9001 and 9007"))
        Assert.Equal(41000D, CDec(Valore("Select Sum(Importo) from XX_Actual where Azienda = 'US'")))
        ' PB contributes no rows to XX_Actual.
        Assert.Equal(0, Righe("XX_Actual", "Azienda = 'PB'"))

        ' Bank balances at each month end: the three bank accounts of AA_AssociaConti in each chart.
        Assert.Equal(3 * 3 * 12, Righe("XX_SaldiBancaMese"))
        Assert.Equal(0D, CDec(Valore("Select Saldo from XX_SaldiBancaMese where Azienda = 'IE' and PdC = 'AC0408010001' and Mese = 2")))
        ' A balance of 0 at month 2 and -1,200 at month 12 ties the month-end figure to the -1,200
        ' IE payment read above.
        Assert.Equal(-1200D, CDec(Valore("Select Saldo from XX_SaldiBancaMese where Azienda = 'IE' and PdC = 'AC0408010001' and Mese = 12")))

        ' Open installments: a receivable is money in, a payable money out; closing rows are left out.
        Assert.Equal(6100D, CDec(Valore("Select Importo from XX_Partite where Azienda = 'IE' and IdPartite = 3001 and CliFor = '10001' and RagSoCliFor = 'Rossi Distribuzione S.r.l.' and Scadenza = '2026-04-30'")))
        Assert.Equal(-2440D, CDec(Valore("Select Importo from XX_Partite where Azienda = 'IE' and IdPartite = 3002 and NMov = 1001 and Commessa = 'IE-001'")))
        ' PB's single open item is a payable of 150, hence the negative sum.
        Assert.Equal(-150D, CDec(Valore("Select Sum(Importo) from XX_Partite where Azienda = 'PB'")))
        ' Three rows in all: the two IE rows above and the one from PB.
        Assert.Equal(3, Righe("XX_Partite"))

        ' The program's own tables: month-end entries as they are, credit lines of the year.
        Assert.Equal(Righe("AA_RegFineMese"), Righe("XX_RegFineMese"))
        Assert.Equal(2, Righe("XX_Fidi"))
        ' Only the rows of the year are copied, and both checks must agree: 2 rows in total, all
        ' of them of that year.
        Assert.Equal(Righe("AA_Fidi", "Anno = 2026"), Righe("XX_Fidi", "Anno = 2026"))
        ' The accounts of the ERP charts missing from AA_PdC are added (for Associazione conto/Gruppo).
        Assert.Equal(16, Righe("AA_PdC"))
        Assert.Equal("Cassa incassi giornalieri", CStr(Valore("Select DescrizioneConto from AA_PdC where PdC = '05500031'")))

        Assert.Contains("XX_Actual: 8 righe", log)
    End Sub

    ' The import as the user runs it: Importa, the question answered Yes (No when si is False), then Fine.
    Private Function Importa(ByVal si As Boolean) As List(Of String)
        ' Counts FrmImporta appearances: the first presses Importa, and every later one presses
        ' Fine.
        Dim volta As Integer = 0
        Return Utente(Sub() Forms.FrmMDI.ImportaDatiDaContabilitàToolStripMenuItem.PerformClick(),
            Sub(f)
                Dim imp = TryCast(f, FrmImporta)
                If imp Is Nothing Then Exit Sub
                volta += 1
                If volta = 1 Then imp.CmdImporta.PerformClick() Else imp.CmdFine.PerformClick()
            End Sub, si)
    End Function

    <Fact>
    Sub Importa_answered_No_or_failing_on_a_company_leaves_the_extraction_as_it_was()
        ' The rows of the extraction already in the work tables, taken before anything runs.
        Dim Prima = CInt(Valore("Select Count(*) from XX_Actual where FixDate = '2026-04-02 09:30:00'"))
        Dim messaggi = Importa(False)
        ' Answered No, the question is the only message: no import starts.
        Assert.Single(messaggi)
        ' The total still equals the old-FixDate count, so no row was added or removed.
        Assert.Equal(Prima, Righe("XX_Actual"))

        ' The third company's database is missing: the whole import is rolled back.
        Db.Execute("Update AA_Aziende Set DatabaseName = 'Manca_Net' where Codice = 'PB'")
        messaggi = Importa(True)
        Assert.Contains(messaggi, Function(m) m.Contains("Importazione non riuscita") AndAlso m.Contains("Azienda PB"))
        Assert.Equal(Prima, Righe("XX_Actual"))
        ' Both the total and the old-FixDate count still equal Prima. Rows already read from the
        ' companies before PB were rolled back, and the old rows survived.
        Assert.Equal(Prima, Righe("XX_Actual", "FixDate = '2026-04-02 09:30:00'"))
        ' 12, not 16: the accounts added for the earlier companies were rolled back too.
        Assert.Equal(12, Righe("AA_PdC"))
    End Sub

    ' ------------------------------------------------------------------ 2. weekly summary

    <Fact>
    Sub Riepilogo_settimanale_sums_the_receipts_and_payments_by_week()
        Dim movimenti As String()() = Nothing, partite As String()() = Nothing
        Utente(Sub() Forms.FrmMDI.ToolStripMenuItem1.PerformClick(),
            Sub(f)
                Dim w = TryCast(f, FrmImporta_Weekly)
                If w Is Nothing Then Exit Sub
                ' Reads the ListView as one string array per row, one element per sub-item, so a
                ' row compares directly to an expected array.
                Dim Leggi = Function() w.ListView1.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text).ToArray()).ToArray()
                movimenti = Leggi()
                ' Checking RadioButton2 switches the list to XX_Partite, which is read again right
                ' after, inside the same handler.
                w.RadioButton2.Checked = True
                partite = Leggi()
                w.CmdChiudi.PerformClick()
            End Sub)

        ' XX_Actual by registration date, Monday to Sunday: twelve weeks and the totals.
        Assert.Equal(13, movimenti.Length)
        ' Columns: week/year, Monday, Sunday, receipts, payments, net. Numbers are in Italian
        ' format, with dot thousands and comma decimals.
        Assert.Equal({"04/2026", "19/01/2026", "25/01/2026", "30.000,00", "0,00", "30.000,00"}, movimenti(1))
        ' Week 9: 18,000 in minus 13,000 out gives a net of 5,000.
        Assert.Equal({"09/2026", "23/02/2026", "01/03/2026", "18.000,00", "13.000,00", "5.000,00"}, movimenti(6))
        ' Totale: 102,500 - 45,550 = 56,950.
        Assert.Equal({"Totale", "", "", "102.500,00", "45.550,00", "56.950,00"}, movimenti.Last())
        ' XX_Partite not blocked, by due date.
        Assert.Equal(5, partite.Length)
        Assert.Equal({"16/2026", "13/04/2026", "19/04/2026", "12.200,00", "0,00", "12.200,00"}, partite(0))
        ' The fourth row falls in the following year, so the weeks run across years in date order.
        Assert.Equal("04/2027", partite(3)(0))
        Assert.Equal({"Totale", "", "", "18.300,00", "6.100,00", "12.200,00"}, partite.Last())
    End Sub

    ' ------------------------------------------------------------------ 3. archive and Excel export

    <Fact>
    Sub Archiviazione_storica_writes_the_fourteen_sheets_then_moves_the_extraction_into_the_archive()
        Dim file = IO.Path.Combine(Cartella, "archivio.xlsx")
        ' The counts are taken before the job because archiving empties the XX_ tables. The keys
        ' are enumerated in the order added (thirteen tables, then AA_Parametri), which is the
        ' sheet order checked below.
        Dim conteggi = Estrazione.ToDictionary(Function(t) "XX_" & t, Function(t) Righe("XX_" & t))
        conteggi.Add("AA_Parametri", Righe("AA_Parametri"))
        Dim messaggi = Utente(Sub() Forms.FrmMDI.ArchiviazioneStoricaDeiDatiCASHFLOWECreazioneFileExcelConIDettagliToolStripMenuItem.PerformClick(),
                              Sub(f) Rispondi(f, file, "Chiusura marzo 2026"))
        Assert.Contains(messaggi, Function(m) m.Contains("Archiviazione terminata"))
        Assert.Contains(messaggi, Function(m) m.Contains("Fine esportazione"))

        Using wb As New XLWorkbook(file)
            ' Fourteen sheets, named after the tables, in exactly this order.
            Assert.Equal(conteggi.Keys.ToArray(), wb.Worksheets.Select(Function(w) w.Name).ToArray())
            For Each ws In wb.Worksheets
                ' One header row plus one row per table row, so the last used row is the count +
                ' 1.
                Assert.Equal(conteggi(ws.Name) + 1, ws.LastRowUsed().RowNumber())
            Next
            Dim saldi = wb.Worksheet("XX_SaldiBancaMese")
            Assert.Equal("Saldo", saldi.Cell(1, 5).GetString())
            ' Column 5 of the balances sheet: the header "Saldo", then the first balance, 50,000.
            Assert.Equal(50000.0, saldi.Cell(2, 5).GetDouble())
            Assert.Equal("Anno corrente", wb.Worksheet("AA_Parametri").Cell(2, 2).GetString())
        End Using

        ' Archivia: every XX_ table moved under the extraction's FixDate, and its period written.
        For Each t In Estrazione
            ' Each XX_ table ends empty, and its rows appear in the ZZ_ table under the
            ' extraction's own FixDate, not the time of archiving.
            Assert.Equal(0, Righe("XX_" & t))
            Assert.Equal(conteggi("XX_" & t), Righe("ZZ_" & t, "FixDate = '2026-04-02 09:30:00'"))
        Next
        ' One query joins, with "|", the description typed in the InputBox, the current month, the
        ' last closed month and the year stored for the period.
        Assert.Equal("Chiusura marzo 2026|3|3|2026", CStr(Valore("Select Concat(Descrizione, '|', MeseCorrente, '|', UltimoMeseChiuso, '|', AnnoCorrente) from ZZ_Periodi where FixDate = '2026-04-02 09:30:00'")))
    End Sub

    <Fact>
    Sub SOLO_archiviazione_su_Excel_writes_the_thirteen_sheets_and_archives_nothing()
        Dim file = IO.Path.Combine(Cartella, "solo.xlsx")
        Dim messaggi = Utente(Sub() Forms.FrmMDI.SOLOArchiviazioneSuExcelToolStripMenuItem.PerformClick(), Sub(f) Rispondi(f, file, Nothing))
        ' A single message, against the two (archive and export) of the full job.
        Assert.Equal(1, messaggi.Count)
        Using wb As New XLWorkbook(file)
            ' Thirteen sheets: this job adds no AA_Parametri sheet.
            Assert.Equal(Estrazione.Select(Function(t) "XX_" & t).ToArray(), wb.Worksheets.Select(Function(w) w.Name).ToArray())
            Assert.Equal(Righe("XX_Actual") + 1, wb.Worksheet("XX_Actual").LastRowUsed().RowNumber())
        End Using
        ' ZZ_Periodi still holds only the demo period, and nothing moved into ZZ_Actual.
        Assert.Equal(1, Righe("ZZ_Periodi"))
        Assert.Equal(0, Righe("ZZ_Actual", "FixDate = '2026-04-02 09:30:00'"))
    End Sub

    <Fact>
    Sub Archiviazione_cancelled_or_without_a_name_exports_and_archives_nothing()
        Dim file = IO.Path.Combine(Cartella, "annullato.xlsx")
        ' A Nothing file cancels the save dialog, and the job ends before showing any message.
        Dim messaggi = Utente(Sub() Forms.FrmMDI.ArchiviazioneStoricaDeiDatiCASHFLOWECreazioneFileExcelConIDettagliToolStripMenuItem.PerformClick(),
                              Sub(f) Rispondi(f, Nothing, Nothing))
        Assert.Empty(messaggi)
        messaggi = Utente(Sub() Forms.FrmMDI.ArchiviazioneStoricaDeiDatiCASHFLOWECreazioneFileExcelConIDettagliToolStripMenuItem.PerformClick(),
                          Sub(f) Rispondi(f, file, "  "))
        Assert.Equal(1, messaggi.Count)
        Assert.Contains("Archiviazione annullata", messaggi(0))
        Assert.False(IO.File.Exists(file))
        ' The period list, the archive and the work tables all remain as they were.
        Assert.Equal(1, Righe("ZZ_Periodi"))
        Assert.Equal(0, Righe("ZZ_Actual", "FixDate = '2026-04-02 09:30:00'"))
        Assert.True(Righe("XX_Actual") > 0)
    End Sub

    ' Archived twice: the second time finds the work tables empty and fails, and is rolled back.
    <Fact>
    Sub Archiviazione_that_fails_is_rolled_back_and_hides_the_progress()
        ' The first archive, run directly with its description, empties the XX_ tables and adds
        ' the second ZZ_Periodi row.
        Utente(Sub() Archivia("Chiusura marzo 2026"))
        Dim messaggi = Utente(Sub() Forms.FrmMDI.ArchiviazioneStoricaDeiDatiCASHFLOWECreazioneFileExcelConIDettagliToolStripMenuItem.PerformClick(),
                              Sub(f) Rispondi(f, IO.Path.Combine(Cartella, "vuoto.xlsx"), "Ancora"))
        Assert.DoesNotContain(messaggi, Function(m) m.Contains("Archiviazione terminata"))
        ' Still 2: the failed second run added no period.
        Assert.Equal(2, Righe("ZZ_Periodi"))
        ' Even on failure the progress bar is hidden again and RSElenco is closed; State 0 is
        ' ADO's closed state.
        Assert.False(Forms.FrmMDI.ProgressBar1.Visible)
        Assert.Equal(0, RSElenco.State)
        ' BeginTrans succeeds only as a fresh transaction here, and it is rolled back at once,
        ' leaving nothing for Dispose to undo.
        Db.BeginTrans()   ' none left open
        Db.RollbackTrans()
    End Sub

    ' ------------------------------------------------------------------ 4. delete or resume an extraction

    Private Function Scegli(ByVal azione As Action, ByVal voce As String, Optional ByVal si As Boolean = True) As List(Of String)
        Return Utente(azione,
            Sub(f)
                Dim c = TryCast(f, Frm_CancellaImportazione)
                If c Is Nothing Then Exit Sub
                ' Selects the combo item whose text equals voce. With "" IndexOf gives -1, which
                ' leaves no item selected, the case that must produce "Scegliere una data
                ' valida!".
                c.ComboBox1.SelectedIndex = c.ComboBox1.Items.IndexOf(voce)
                c.CmdCancella.PerformClick()
                ' Fine is pressed only if the form is still visible after CmdCancella, so the call
                ' can return either way.
                If c.Visible Then c.CmdFine.PerformClick()
            End Sub, si)
    End Function

    <Fact>
    Sub Elimina_unelaborazione_deletes_the_chosen_extraction_from_the_archive()
        ' A combo entry is the FixDate with seconds, " - ", then the period's description.
        Dim messaggi = Scegli(Sub() Forms.FrmMDI.EliminaUnelaborazioneToolStripMenuItem.PerformClick(), "03/03/2026 09:30:00 - Chiusura febbraio 2026")
        Assert.Contains(messaggi, Function(m) m.Contains("eliminare questa estrazione"))
        Assert.Contains(messaggi, Function(m) m.Contains("Operazione effettuata con successo"))
        For Each t In Estrazione
            ' All thirteen ZZ_ tables end empty, since the demo archive holds only this
            ' extraction.
            Assert.Equal(0, Righe("ZZ_" & t))
        Next
        ' The work tables are left untouched by the delete.
        Assert.True(Righe("XX_Actual") > 0)
    End Sub

    <Fact>
    Sub Elimina_unelaborazione_answered_No_or_with_no_choice_keeps_it()
        Dim messaggi = Scegli(Sub() Forms.FrmMDI.EliminaUnelaborazioneToolStripMenuItem.PerformClick(), "03/03/2026 09:30:00 - Chiusura febbraio 2026", si:=False)
        ' Answered No, the confirmation question is the only message.
        Assert.Single(messaggi)
        messaggi = Scegli(Sub() Forms.FrmMDI.EliminaUnelaborazioneToolStripMenuItem.PerformClick(), "")
        Assert.Contains(messaggi, Function(m) m.Contains("Scegliere una data valida!"))
        ' The archived extraction is intact: 12 XX_Actual-period rows in ZZ_Actual and 3 in
        ' ZZ_SaldiBanca.
        Assert.Equal(12, Righe("ZZ_Actual", "FixDate = '2026-03-03 09:30:00'"))
        Assert.Equal(3, Righe("ZZ_SaldiBanca"))
    End Sub

    <Fact>
    Sub Riprendi_una_precedente_elaborazione_copies_the_archived_extraction_back_into_the_work_tables()
        ' The archived count per table, keyed by bare name, is taken before the resume moves the
        ' rows.
        Dim conteggi = Estrazione.ToDictionary(Function(t) t, Function(t) Righe("ZZ_" & t, "FixDate = '2026-03-03 09:30:00'"))
        ' Reached through Frm_Menu's button instead of an FrmMDI menu, with the same pick window.
        Dim messaggi = Scegli(Sub() Forms.Frm_Menu.CmdRiprendi.PerformClick(), "03/03/2026 09:30:00 - Chiusura febbraio 2026")
        Assert.Contains(messaggi, Function(m) m.Contains("ripristinare questa estrazione"))
        Assert.Contains(messaggi, Function(m) m.Contains("Operazione effettuata con successo"))
        For Each t In Estrazione
            Assert.Equal(conteggi(t), Righe("XX_" & t))
            ' The restored rows keep their archived FixDate; nothing of the newer work extraction
            ' is left in XX_.
            Assert.Equal(conteggi(t), Righe("XX_" & t, "FixDate = '2026-03-03 09:30:00'"))
            ' The rows are moved rather than copied: the archive table ends empty.
            Assert.Equal(0, Righe("ZZ_" & t))
        Next
        Assert.Equal(-2440D, CDec(Valore("Select Importo from XX_Partite where IdPartite = 402 and NMov = 151")))
        ' The period row is removed together with the rows.
        Assert.Equal(0, Righe("ZZ_Periodi"))
    End Sub

    ' Archivia takes the FixDate of the extraction it moves, also when the archive holds a newer one.
    <Fact>
    Sub A_resumed_extraction_is_archived_again_under_its_own_date()
        Utente(Sub() Archivia("Chiusura marzo 2026"))
        Scegli(Sub() Forms.Frm_Menu.CmdRiprendi.PerformClick(), "03/03/2026 09:30:00 - Chiusura febbraio 2026")
        ' This archives the resumed rows under their old FixDate, next to the newer period already
        ' archived.
        Utente(Sub() Archivia("Febbraio rivisto"))
        ' The old period's row takes the new description, while the newer period keeps its own.
        ' Two rows rather than three, so the period is rewritten, not added.
        Assert.Equal("Febbraio rivisto", CStr(Valore("Select Descrizione from ZZ_Periodi where FixDate = '2026-03-03 09:30:00'")))
        Assert.Equal("Chiusura marzo 2026", CStr(Valore("Select Descrizione from ZZ_Periodi where FixDate = '2026-04-02 09:30:00'")))
        Assert.Equal(2, Righe("ZZ_Periodi"))
        ' All 12 XX_Actual rows are back in the archive under the old date.
        Assert.Equal(12, Righe("ZZ_Actual", "FixDate = '2026-03-03 09:30:00'"))
    End Sub

    ' ------------------------------------------------------------------ 5. balance-sheet accounts

    <Fact>
    Sub Importa_conti_stato_patrimoniale_adds_each_companys_balance_sheet_accounts()
        ' The handler is called by name, with MenuItem75 as sender and empty EventArgs.
        Dim messaggi = Utente(Sub() Chiama(Forms.FrmMDI, "MenuItem75_Click", Forms.FrmMDI.MenuItem75, EventArgs.Empty))
        Assert.Single(messaggi)
        Assert.Contains("Fine importazione", messaggi(0))
        ' Ten balance-sheet accounts in each chart; the rows already set are kept.
        Assert.Equal(11, Righe("BCO_ZRiclassifica_PDC_DB_StatoPatrimoniale", "Id_Az = 'IE'"))
        Assert.Equal(10, Righe("BCO_ZRiclassifica_PDC_DB_StatoPatrimoniale", "Id_Az = 'US'"))
        Assert.Equal(10, Righe("BCO_ZRiclassifica_PDC_DB_StatoPatrimoniale", "Id_Az = 'PB'"))
        ' The existing IE row keeps its 10/10 values instead of being reset.
        Assert.Equal(1, Righe("BCO_ZRiclassifica_PDC_DB_StatoPatrimoniale", "Id_Az = 'IE' and Conto = 'AC0408010001' and RigaDare = 10 and RigaAvere = 10"))
        ' New rows get 0 in both RigaDare and RigaAvere.
        Assert.Equal(1, Righe("BCO_ZRiclassifica_PDC_DB_StatoPatrimoniale", "Id_Az = 'PB' and Conto = '23300030' and RigaDare = 0 and RigaAvere = 0"))
        Assert.Equal(0, Righe("BCO_ZRiclassifica_PDC_DB_StatoPatrimoniale", "Id_Az <> 'IE' and (Conto like 'CB%' or Conto like 'RV%')"))
        Assert.False(Forms.FrmMDI.ProgressBar1.Visible)
    End Sub

    <Fact>
    Sub Riclassifica_conti_patrimoniale_lists_the_accounts_and_saves_the_rows_edited_in_the_grid()
        Forms.FrmMDI.MenuItem76.PerformClick()
        Dim frm = Forms.Frm_RiclassificaConti_Patrimoniale
        ' Try/Finally closes the window even when an assert fails, so it is not left open for
        ' later tests.
        Try
            Dim g = frm.Grd2
            ' RowCount includes the header row 0, so 3 means two accounts; after the filter, 2
            ' means one.
            Assert.Equal(3, g.RowCount)
            Assert.Equal({"IE", "AC0408010001", "Banca Intesa c/c", "10", "10"}, Enumerable.Range(0, 5).Select(Function(c) g.Cell(1, c).Text).ToArray())
            Assert.Equal("CB0301010001", g.Cell(2, 1).Text)

            ' The user types 12 in Riga Dare and 14 in Riga Avere of the bank account.
            g.Cell(1, 3).Text = "12"
            ' The grid's AfterEdit handler is called by name with row 1, column 3, as after the
            ' user's own edit.
            Chiama(frm, "Grd2_AfterEdit", g, New BaiqiSoft.GridControl.CellEventArgs(1, 3))
            g.Cell(1, 4).Text = "14"
            Chiama(frm, "Grd2_AfterEdit", g, New BaiqiSoft.GridControl.CellEventArgs(1, 4))
            ' Both edits land on the same stored row: 12 and 14.
            Assert.Equal(1, Righe("BCO_ZRiclassifica_PDC_DB_StatoPatrimoniale", "Id_Az = 'IE' and Conto = 'AC0408010001' and RigaDare = 12 and RigaAvere = 14"))
            ' The other account's row keeps 25/25, so only the edited row is written.
            Assert.Equal(1, Righe("BCO_ZRiclassifica_PDC_DB_StatoPatrimoniale", "Id_Az = 'IE' and Conto = 'CB0301010001' and RigaDare = 25 and RigaAvere = 25"))

            ' The filter on the account reads the saved rows back.
            frm.TextBoxConto.Text = "AC"
            frm.CmdFiltra.PerformClick()
            ' "AC" leaves only the bank account, and its cells show the values read back from the
            ' table.
            Assert.Equal(2, g.RowCount)
            Assert.Equal({"12", "14"}, {g.Cell(1, 3).Text, g.Cell(1, 4).Text})
        Finally
            frm.Close()
        End Try
    End Sub
End Class
