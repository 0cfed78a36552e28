' The jobs the main window runs itself (FrmMDI's menu items and toolbar), each through the menu
' item as the program joins it, with a timer playing the user in the windows the job opens.
Public Class MainWindowTests

    ''' <summary>
    ''' Every instance reconnects. The Timer1 test also calls Collega after closing Db, so later
    ''' tests find it open.
    ''' </summary>
    Public Sub New()
        AvviaProgramma()
        Collega()
    End Sub

    ' ---------------------------------------------------------------- File

    <Fact>
    Sub Correggi_parametri_writes_the_typed_value_and_shows_the_list_again_until_it_is_closed()
        Dim visti As New List(Of String)
        ' Counts the times the list is shown, which decides what happens at each showing.
        Dim giro As Integer = 0
        Try
            Gioca(Sub() Forms.FrmMDI.MenuItem33.PerformClick(),
                  Sub(f)
                      If TypeOf f Is Frmelenco Then
                          ' The Valore cell of Id 3 is recorded at each showing: before any edit,
                          ' after "apr", and after "//".
                          visti.Add(Cella("Id", "3", "Valore"))
                          giro += 1
                          ' Twice the row is picked, which opens the InputBox; the third showing
                          ' closes the list and ends the job.
                          If giro <= 2 Then Scegli("Id", "3") Else f.Close()
                      ElseIf InputBoxAperto(f) Then
                          Scrivi(f, If(giro = 1, "apr", "//"))
                      End If
                  End Sub)
            ' The value is upper-cased, and "//" clears it.
            Assert.Equal({"3", "APR", ""}, visti)
            Assert.Equal("", CStr(Valore("Select Valore from AA_Parametri where Id = 3")))
        Finally
            ' The demo value "3" is restored whatever the outcome.
            Db.Execute("Update AA_Parametri Set Valore = '3' where Id = 3")
        End Try
    End Sub

    <Fact>
    Sub Fine_asks_first_and_on_No_the_program_goes_on()
        ' Yes runs End, which would end the test run: it is seen running the program.
        Dim messaggi = Gioca(Sub() Forms.FrmMDI.MenuItem4.PerformClick(),
                             Sub(f) If Messaggio(f) Then Premi(f, "No"))
        Assert.Contains(messaggi, Function(m) m.Contains("Si è sicuri di voler uscire dal programma?"))
        Assert.True(Forms.FrmMDI.Visible)
        ' The window is still shown and Db still open; State 1 is ADO's open state.
        Assert.Equal(1, CInt(Db.State))
    End Sub

    <Fact>
    Sub Cambia_password_lets_ADMIN_set_another_user_password_which_then_logs_in_and_locks_the_user_box_for_others()
        Dim bloccato As Boolean, utente As String = Nothing
        Dim fatto As Boolean
        Try
            Dim messaggi = Gioca(Sub() Forms.FrmMDI.MenuItem14.PerformClick(),
                                 Sub(f)
                                     Dim p = TryCast(f, Frm_ChgPW)
                                     ' fatto lets the form be filled only the first time it
                                     ' appears; later message boxes are closed.
                                     If p IsNot Nothing And Not fatto Then
                                         fatto = True
                                         ' As ADMIN the user box starts enabled, so another user's
                                         ' code can be typed.
                                         bloccato = Not p.UsernameTextBox.Enabled
                                         p.UsernameTextBox.Text = "DEMO"
                                         p.NuovaTextBox.Text = "nuova"
                                         p.ConfermaTextBox.Text = "nuova"
                                         p.OK.PerformClick()
                                     ElseIf Messaggio(f) Then
                                         f.Close()
                                     End If
                                 End Sub)
            Assert.False(bloccato)
            Assert.Contains(messaggi, Function(m) m.Contains("Password modificata."))
            ' Accede compares the stored MD5 hash: the new password matches and the old one no
            ' longer does.
            Assert.True(Accede("DEMO", "nuova"))
            Assert.False(Accede("DEMO", "demo"))

            ' Any other user can change only their own password.
            NomeUtente = "DEMO"
            Gioca(Sub() Forms.FrmMDI.MenuItem14.PerformClick(),
                  Sub(f)
                      Dim p = TryCast(f, Frm_ChgPW)
                      If p Is Nothing Then Exit Sub
                      bloccato = Not p.UsernameTextBox.Enabled
                      ' The box is filled with the current user's code and locked.
                      utente = p.UsernameTextBox.Text
                      p.Cancel.PerformClick()
                  End Sub)
            Assert.True(bloccato)
            Assert.Equal("DEMO", utente)
        Finally
            ' ADMIN is put back, and DEMO gets the hash of "demo" and a far expiry again, so other
            ' tests log in as before.
            NomeUtente = "ADMIN"
            Db.Execute("Update AA_Utenti Set PassWord = '" & GetMd5Hash("demo") & "', DataScadenzaPW = '2099-12-31' where Codice = 'DEMO'")
        End Try
    End Sub

    <Fact>
    Sub Aggiorna_programma_with_the_update_server_unreachable_says_the_update_failed_and_keeps_the_program()
        ' The update renames the program in Application.StartupPath, which in a test run is the
        ' test host's folder: a copy of the program is put there for the test, as when it runs.
        Dim programma = IO.Path.Combine(Application.StartupPath, "USgo.exe")
        ' copiato records whether this test placed the copy, so Finally deletes only a file it
        ' created itself.
        Dim copiato = Not IO.File.Exists(programma)
        If copiato Then IO.File.Copy(GetType(FrmMDI).Assembly.Location, programma)
        ' RegisterPrefix sends every WebRequest.Create for that prefix to SitoAggiornamenti for
        ' the rest of the process. There is no way to unregister it, hence the Irraggiungibile
        ' switch around the test.
        Net.WebRequest.RegisterPrefix("ftp://ftp.updates.example", New SitoAggiornamenti)
        Irraggiungibile = True
        Try
            ' Both update menu items run in turn on the same setup.
            For Each voce In {Forms.FrmMDI.MenuItem53, Forms.FrmMDI.MenuItem54}
                Dim messaggi = Gioca(Sub() voce.PerformClick(), Sub(f) If Messaggio(f) Then f.Close())
                Assert.Contains(messaggi, Function(m) m.Contains("Non è stato possibile aggiornare il programma"))
                ' After each failed attempt the program file is still in place, and neither FC.xxx
                ' nor Temp.exe is left behind.
                Assert.True(IO.File.Exists(programma))
                Assert.False(IO.File.Exists(IO.Path.Combine(Application.StartupPath, "FC.xxx")))
                Assert.False(IO.File.Exists(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Temp.exe")))
            Next
        Finally
            Irraggiungibile = False
            If copiato Then IO.File.Delete(programma)
            ' FC.xxx is deleted unconditionally: File.Delete does not throw when the file is
            ' absent.
            IO.File.Delete(IO.Path.Combine(Application.StartupPath, "FC.xxx"))
        End Try
    End Sub

    ' ---------------------------------------------------------------- Import/Export

    <Fact>
    Sub Importa_tabella_commesse_rebuilds_AA_Commesse_from_each_company_MA_Jobs()
        ' One job not present in any company and one removed: after the rebuild the first is gone
        ' and the second is back.
        Db.Execute("Insert into AA_Commesse (Azienda, Commessa, Descrizione) Values ('IE', 'IE-999', 'Non in MAGO')")
        Db.Execute("Delete from AA_Commesse where Azienda = 'US' and Commessa = 'US-002'")
        Dim messaggi = Gioca(Sub() Forms.FrmMDI.MenuItem35.PerformClick(), Sub(f) If Messaggio(f) Then f.Close())
        Assert.Contains(messaggi, Function(m) m.Contains("Fine importazione"))
        ' Briririo_Net, MINERA_Net and PBM_Net hold 2, 2 and 1 jobs.
        Assert.Equal(5L, CLng(Valore("Select count(*) from AA_Commesse")))
        Assert.Equal(0L, CLng(Valore("Select count(*) from AA_Commesse where Commessa = 'IE-999'")))
        ' US-002 comes back with InHouse true, a value read from its company, not the one deleted.
        Assert.True(CBool(Valore("Select InHouse from AA_Commesse where Azienda = 'US' and Commessa = 'US-002'")))
        ' The bar ends at 3, the number of companies read, then is hidden.
        Assert.Equal(3, Forms.FrmMDI.ProgressBar1.Value)
        Assert.False(Forms.FrmMDI.ProgressBar1.Visible)
    End Sub

    <Fact>
    Sub Importa_tabella_commesse_leaves_AA_Commesse_as_it_was_when_a_company_database_fails()
        ' An extra company pointing at a database name that does not exist.
        Db.Execute("Insert into AA_Aziende (Codice, Descrizione, DatabaseName) Values ('ZZ', 'Senza database', 'Manca_Net')")
        Db.Execute("Insert into AA_Commesse (Azienda, Commessa, Descrizione) Values ('IE', 'IE-999', 'Non in MAGO')")
        Try
            Dim messaggi = Gioca(Sub() Forms.FrmMDI.MenuItem35.PerformClick(), Sub(f) If Messaggio(f) Then f.Close())
            Assert.DoesNotContain(messaggi, Function(m) m.Contains("Fine importazione"))
            Assert.Single(messaggi)
            ' 6 = the 5 rebuilt jobs plus IE-999 as inserted: the table is exactly as before the
            ' job.
            Assert.Equal(6L, CLng(Valore("Select count(*) from AA_Commesse")))
            Assert.Equal(1L, CLng(Valore("Select count(*) from AA_Commesse where Commessa = 'IE-999'")))
        Finally
            Db.Execute("Delete from AA_Aziende where Codice = 'ZZ'")
            Db.Execute("Delete from AA_Commesse where Commessa = 'IE-999'")
            ' The failed job leaves the label and bar as they were during the run; they are hidden
            ' here so later tests start with them off.
            Forms.FrmMDI.Label1.Visible = False
            Forms.FrmMDI.ProgressBar1.Visible = False
        End Try
    End Sub

    ' ---------------------------------------------------------------- Cashflow lists

    ' Rows of a test company T5 besides the demo data: one XX_Actual row without group, an open
    ' item without group (9901) and a blocked one (9902), a BCO row with Riga 0 (9901) and one
    ' with NULL group and row (9902). T5 has no jobs in AA_Commesse.
    <Theory>
    <InlineData("ListaClientiSenzaGruppoCommessaScritturePrimanotaToolStripMenuItem", "CliFor", "99001")>
    <InlineData("ListaPartiteIncompleteGruppoEoCommessaToolStripMenuItem", "CliFor", "99001")>
    <InlineData("ListaRigheIncompleteDaPartitariToolStripMenuItem", "IdPartite", "9901")>
    <InlineData("ListaRigheIncompleteBCORicalcolatoToolStripMenuItem", "NProg", "9901,9902")>
    <InlineData("ElencoRigheBCOPriveDiGruppoOCommessaToolStripMenuItem", "NProg", "9901")>
    <InlineData("ElencoScritturePrimaNotaMAGOConCommessaErrataToolStripMenuItem", "Azienda", "IE,T5")>
    <InlineData("ElencoPartiteMAGOConCommessaErrataToolStripMenuItem", "IdPartite", "9901")>
    <InlineData("ElencoPartiteBloccateToolStripMenuItem", "IdPartite", "404,9902")>
    Sub A_Cashflow_list_shows_the_rows_its_rule_selects(ByVal voce As String, ByVal campo As String, ByVal attese As String)
        Db.Execute("Insert into XX_Actual (Azienda, CliFor, Gruppo, Commessa, FixDate) Values ('T5', '99001', '', 'T5-001', '2026-04-02 09:30:00')")
        Db.Execute("Insert into XX_Partite (Azienda, IdPartite, CliFor, Commessa, Gruppo, Riga, Bloccata, FixDate) Values " &
                   "('T5', 9901, '99001', 'T5-001', '', 0, 0, '2026-04-02 09:30:00'), ('T5', 9902, '99002', 'T5-001', '', 0, 1, '2026-04-02 09:30:00')")
        Db.Execute("Insert into XX_BCORettificato_New (Azienda, NProg, PdC, Commessa, Gruppo, Riga, FixDate) Values " &
                   "('T5', 9901, 'A', 'T5-001', 'CLIENTI', 0, '2026-04-02 09:30:00'), ('T5', 9902, 'B', 'T5-001', NULL, NULL, '2026-04-02 09:30:00')")
        Try
            Dim righe As List(Of String) = Nothing
            ' The menu item is read by name through reflection as a non-public instance property
            ' of FrmMDI, so one Theory covers all eight lists.
            Dim menu = CType(GetType(FrmMDI).GetProperty(voce, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(Forms.FrmMDI), ToolStripMenuItem)
            Gioca(Sub() menu.PerformClick(),
                  Sub(f)
                      If TypeOf f IsNot Frmelenco Then Exit Sub
                      ' The list's column is found by the field name given in each InlineData.
                      righe = Colonna(campo)
                      f.Close()
                  End Sub)
            ' Sorted, so several rows compare as one fixed comma-joined string, such as
            ' "9901,9902".
            righe.Sort()
            Assert.Equal(attese, String.Join(",", righe))
        Finally
            ' The T5 rows are removed whatever the outcome, leaving only the demo data.
            Db.Execute("Delete from XX_Actual where Azienda = 'T5'")
            Db.Execute("Delete from XX_Partite where Azienda = 'T5'")
            Db.Execute("Delete from XX_BCORettificato_New where Azienda = 'T5'")
        End Try
    End Sub

    <Fact>
    Sub Partite_aperte_dal_lists_the_open_items_changed_from_the_chosen_date()
        Dim righe As List(Of String) = Nothing
        Gioca(Sub() Forms.FrmMDI.ElencoPartiteAperteDalToolStripMenuItem.PerformClick(),
              Sub(f)
                  If f.Name = "FrmChiediData" Then
                      ' Answers the date window with the chosen date and OK.
                      Rispondi(f, #3/31/2026#)
                  ElseIf TypeOf f Is Frmelenco Then
                      righe = Colonna("IdPartite")
                      f.Close()
                  End If
              End Sub)
        ' 402 and 403 changed earlier; 404 is blocked.
        Assert.Equal({"401", "405"}, righe.OrderBy(Function(r) r))
    End Sub

    ' Cancel in the date window: the job ends, without a list and without an error.
    <Fact>
    Sub A_cancelled_date_ends_the_job()
        Dim liste As Integer = 0
        Dim annulla As Integer
        Dim risposta As Action(Of Form) =
            Sub(f)
                If f.Name = "FrmChiediData" Then
                    ' annulla counts down at each date window, and Annulla is pressed when it
                    ' reaches 0. Starting at 1 cancels the first window; starting at 2 answers the
                    ' first with a date and cancels the second.
                    annulla -= 1
                    If annulla = 0 Then Premi(f, "Annulla") Else Rispondi(f, #3/1/2026#)
                ElseIf TypeOf f Is Frmelenco Then
                    liste += 1
                    f.Close()
                End If
            End Sub
        annulla = 1
        Gioca(Sub() Forms.FrmMDI.ElencoPartiteAperteDalToolStripMenuItem.PerformClick(), risposta)
        For Each quale In {1, 2}
            annulla = quale
            Gioca(Sub() Forms.FrmMDI.ElencoFattureSenzaRiferimentiPagamentoToolStripMenuItem.PerformClick(), risposta)
        Next
        ' No list appears in any of the three runs: cancelling either date ends the job.
        Assert.Equal(0, liste)
    End Sub

    <Fact>
    Sub Interrogazione_IVA_lists_the_VAT_of_the_typed_month()
        Dim iva As List(Of String) = Nothing, conti As List(Of String) = Nothing
        Gioca(Sub() Forms.FrmMDI.ToolStripMenuItem6.PerformClick(),
              Sub(f)
                  If InputBoxAperto(f) Then
                      ' Month 4 is typed in the InputBox.
                      Scrivi(f, "4")
                  ElseIf TypeOf f Is Frmelenco Then
                      conti = Colonna("PdC")
                      iva = Colonna("IVA")
                      f.Close()
                  End If
              End Sub)
        ' April: IE sales 10,000 at 22%; the salaries and the other companies' rows have no VAT.
        Assert.Equal({"RV0101010001"}, conti)
        ' 22% of 10,000 gives a single VAT row of 2,200.
        Assert.Equal(2200D, CDec(iva.Single()))
    End Sub

    <Fact>
    Sub Fatture_senza_riferimenti_pagamento_writes_the_reference_and_F5_exports_this_list()
        Dim righe As New List(Of List(Of String))
        Dim conferme As New List(Of String)
        ' One date per date window: the job asks for two, dequeued in this order.
        Dim giorni As New Queue(Of Date)({#3/1/2026#, #3/31/2026#})
        ' passi counts the list's showings, esporta guards the F5 export, and annullato marks the
        ' first InputBox as cancelled.
        Dim passi As Integer, esporta As Boolean, annullato As Boolean
        Dim uscita As New IO.StringWriter
        Dim prima = Console.Out
        ' The list shown before, whose query F5 must not export.
        QryElenco = "Select XX_Partite.* from XX_Partite where Bloccata = 1"
        ' Console output is captured to find the path of the exported workbook; it is restored
        ' before the asserts and again in Finally.
        Console.SetOut(uscita)
        Try
            Gioca(Sub() Forms.FrmMDI.ElencoFattureSenzaRiferimentiPagamentoToolStripMenuItem.PerformClick(),
                  Sub(f)
                      If f.Name = "FrmChiediData" Then
                          Rispondi(f, giorni.Dequeue())
                      ElseIf TypeOf f Is Frmelenco Then
                          ' The export lets the timer run again before it ends.
                          If esporta Then Exit Sub
                          passi += 1
                          Select Case passi
                              Case 1
                                  righe.Add(Colonna("Id"))
                                  ' esporta is set only around the F5 call, so a list showing that
                                  ' arrives during the export is skipped.
                                  esporta = True
                                  Tasto(f, Keys.F5)
                                  esporta = False
                              Case 2, 3
                                  ' Steps 2 and 3 both pick document 1: the first InputBox is
                                  ' cancelled and the list comes back; the second gets 42.
                                  Scegli("Id", "1")
                              Case Else
                                  ' The fourth showing reads the list, now empty because document
                                  ' 1 has its reference, and closes it.
                                  righe.Add(Colonna("Id"))
                                  f.Close()
                          End Select
                      ElseIf InputBoxAperto(f) Then
                          ' Cancelled the first time: nothing written, the list comes back.
                          If annullato Then Scrivi(f, "42") Else Premi(f, "Cancel")
                          annullato = True
                      ElseIf Messaggio(f) Then
                          conferme.Add(TestoDi(f))
                          Premi(f, "Yes")
                      End If
                  End Sub)
            Console.SetOut(prima)
            ' Document 2 already has its reference, 3 is not an invoice.
            Assert.Equal({"1"}, righe(0))
            Assert.Empty(righe(1))
            Assert.Contains(conferme, Function(m) m.Contains("documento 42"))
            ' The typed 42 is stored, padded to 00042, in document 1's reference.
            Assert.Equal("IE-TES-26/00042", CStr(Valore("Select RIF_PAGAMENTO from DW_Documenti where Id = 1")))

            ' The Excel stand-in writes the workbook it shows to a file and prints its path.
            Dim file = uscita.ToString().Split({vbLf}, StringSplitOptions.None).
                Single(Function(r) r.StartsWith("Excel: ")).Split({" scritta in "}, StringSplitOptions.None)(1).Trim()
            Try
                ' Late-bound Excel objects; Cells(row, column) is 1-based, so row 1 is the header
                ' and row 2 the only exported document.
                Dim excel = CreateObject("Excel.Application")
                Dim libro = excel.Workbooks.Open(file)
                Assert.Equal("Barcode", CStr(libro.Worksheets(1).Cells(1, 2).Value))
                Assert.Equal("IE0000001", CStr(libro.Worksheets(1).Cells(2, 2).Value))
                ' & "" turns an empty cell's value into "", so row 3 compares as empty: one row
                ' was exported.
                Assert.Equal("", libro.Worksheets(1).Cells(3, 2).Value & "")
                libro.Close()
            Finally
                ' The workbook is deleted even when an assert fails.
                IO.File.Delete(file)
            End Try
        Finally
            Console.SetOut(prima)
            ' Document 1's reference is cleared for other tests.
            Db.Execute("Update DW_Documenti Set RIF_PAGAMENTO = '' where Id = 1")
        End Try
    End Sub

    <Fact>
    Sub Partite_senza_primanota_writes_the_typed_and_confirmed_ID_to_Briririo_Net()
        Dim righe As New List(Of List(Of String))
        ' The confirmation is answered No the first time and Yes the second.
        Dim risposte As New Queue(Of String)({"No", "Yes"})
        Try
            Gioca(Sub() Forms.FrmMDI.ElencoPartiteSenzaPrimanotaToolStripMenuItem.PerformClick(),
                  Sub(f)
                      If TypeOf f Is Frmelenco Then
                          righe.Add(Colonna("PymtSchedId"))
                          ' The list is shown three times: twice 3001 is picked, and the third
                          ' time it is read and closed.
                          If righe.Count <= 2 Then Scegli("PymtSchedId", "3001") Else f.Close()
                      ElseIf InputBoxAperto(f) Then
                          Scrivi(f, "1234")
                      ElseIf Messaggio(f) Then
                          Premi(f, risposte.Dequeue())
                      End If
                  End Sub)
            ' Answered No the first time: nothing written, the row is listed again.
            Assert.Equal({"3001"}, righe(0))
            Assert.Equal({"3001"}, righe(1))
            Assert.Empty(righe(2))
            ' The qualified name reads the row in the company database, where the typed ID was
            ' written.
            Assert.Equal(1234, CInt(Valore("Select JournalEntryId from Briririo_Net.dbo.MA_PyblsRcvblsDetails where PymtSchedId = 3001")))
        Finally
            ' The ID is reset to 0 whatever the outcome.
            Db.Execute("Update Briririo_Net.dbo.MA_PyblsRcvblsDetails Set JournalEntryId = 0 where PymtSchedId = 3001")
        End Try
    End Sub

    <Fact>
    Sub Verifica_acconti_lists_the_advances_without_AA_Acconti_and_opens_Mago_in_mode_5_on_the_chosen_one()
        Dim righe As New List(Of List(Of String))
        Dim partita As String = Nothing
        Gioca(Sub() Forms.FrmMDI.MenuItem42.PerformClick(),
              Sub(f)
                  If TypeOf f Is Frmelenco Then
                      righe.Add(Colonna("IdPartite"))
                      ' The first list picks 502; the second showing is read and closed.
                      If righe.Count = 1 Then Scegli("IdPartite", "502") Else f.Close()
                  ElseIf TypeOf f Is Mago Then
                      partita = CType(f, Mago).TxtIdPartita.Text
                      ' The pick window's ID is read, then CmdRinuncia is pressed, leaving the
                      ' advance unmatched.
                      CType(f, Mago).CmdRinuncia.PerformClick()
                  End If
              End Sub)
        ' 501 has its AA_Acconti row; left unmatched in Mago, 502 is listed again.
        Assert.Equal({"502"}, righe(0))
        Assert.Equal(5, TipoCorrMAGO)
        Assert.Equal("502", partita)
        Assert.Equal({"502"}, righe(1))
    End Sub

    ' ---------------------------------------------------------------- ?

    <Fact>
    Sub Test_mail_ends_at_the_refused_unlock_with_the_error_on_the_console_only()
        Dim uscita As New IO.StringWriter
        Dim prima = Console.Out
        ' One second back, so files written in the very second the test starts still count.
        Dim inizio = Now.AddSeconds(-1)
        Dim messaggi As List(Of String)
        Console.SetOut(uscita)
        Try
            ' Run inside Try so the console is restored even if the job throws.
            messaggi = Gioca(Sub() Forms.FrmMDI.TestMailToolStripMenuItem.PerformClick(), Sub(f) If Messaggio(f) Then f.Close())
        Finally
            Console.SetOut(prima)
        End Try
        Assert.Empty(messaggi)
        ' The refused unlock shows only on the console, never as a message box.
        Assert.Contains("UnlockComponent", uscita.ToString())
        Dim posta = "/var/tmp/usgo-mail"
        ' Checked only when the mail folder exists: a .eml written since the start with the test
        ' text would mean a mail went out.
        If IO.Directory.Exists(posta) Then
            Assert.DoesNotContain(IO.Directory.GetFiles(posta, "*.eml"),
                                  Function(x) IO.File.GetLastWriteTime(x) >= inizio AndAlso IO.File.ReadAllText(x).Contains("This is a test"))
        End If
    End Sub

    ' ---------------------------------------------------------------- start and end

    <Fact>
    Sub The_start_adds_the_missing_budget_job_and_cost_centre_pairs_of_Briririo_Net_with_budget_0()
        ' Briririo_Net's budget lines (CodeType 7995392): IE-001/CC01, IE-001/CC02, IE-002/CC01.
        ' The demo history already holds IE-001/CC01 with 5,000 in the _CC table.
        Assert.Equal("IE-001/CC01/5000.00,IE-001/CC02/0.00,IE-002/CC01/0.00", Storico("CC_BudgetStorico_CC"))
        ' In the _IE table every pair, including the one that has 5,000 in _CC, shows 0.00.
        Assert.Equal("IE-001/CC01/0.00,IE-001/CC02/0.00,IE-002/CC01/0.00", Storico("CC_BudgetStorico_IE"))
    End Sub

    <Fact>
    Sub Timer1_queries_the_database_every_minute_and_closing_the_window_closes_RSElenco_and_Db()
        Assert.True(Forms.FrmMDI.Timer1.Enabled)
        ' 60,000 ms is one minute.
        Assert.Equal(60000, Forms.FrmMDI.Timer1.Interval)
        ' The tick handler is called by name instead of waiting a minute.
        Chiama(Forms.FrmMDI, "Timer1_Tick", Forms.FrmMDI.Timer1, EventArgs.Empty)
        Try
            ' RSElenco is opened first, so the closing handler can be seen to close it.
            RSElenco.Open("Select * from AA_Parametri", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            ' A fresh CancelEventArgs has Cancel False, as when the user closes the window.
            Chiama(Forms.FrmMDI, "FrmMDI_Closing", Forms.FrmMDI, New ComponentModel.CancelEventArgs)
            Assert.Equal(0, CInt(RSElenco.State))
            Assert.Equal(0, CInt(Db.State))
        Finally
            ' Db is reconnected for later tests, since the closing handler closed it.
            Collega()
        End Try
    End Sub

    ' ---------------------------------------------------------------- the user's side

    ' Like Ambiente.ComeUtente, but every window the job opens goes to risposta, message boxes
    ' too (to press Yes or No); their texts are returned.
    Private Function Gioca(ByVal azione As Action, ByVal risposta As Action(Of Form)) As List(Of String)
        Dim messaggi As New List(Of String)
        Ambiente.Gioca(azione,
            Sub(f)
                ' Each distinct text is kept once: a box shown again with the same text is not
                ' added twice, which Assert.Single relies on.
                If Messaggio(f) AndAlso Not messaggi.Contains(TestoDi(f)) Then messaggi.Add(TestoDi(f))
                ' Every window is passed on, message boxes too, so the test decides what to press.
                risposta(f)
            End Sub)
        Return messaggi
    End Function

    Private Shared Function Messaggio(ByVal f As Form) As Boolean
        ' Any form whose type name contains "MessageBox" counts as a message box.
        Return f.GetType().Name.Contains("MessageBox")
    End Function

    ' Mono's InputBox is a plain Form with a text box (ChiediData's window has a date instead).
    Private Shared Function InputBoxAperto(ByVal f As Form) As Boolean
        ' The exact type check leaves out every derived form, so the program's own windows with
        ' text boxes never count as an InputBox.
        Return f.GetType() Is GetType(Form) AndAlso Controlli(f).OfType(Of TextBox)().Any()
    End Function

    ' Presses the button with that text.
    Private Shared Sub Premi(ByVal f As Form, ByVal testo As String)
        ' The & is stripped so mnemonic captions such as "&Yes" match "Yes". First throws when no
        ' button matches, failing the test at once.
        Controlli(f).OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = testo).PerformClick()
    End Sub

    ' Types the text in an InputBox and presses OK.
    Private Shared Sub Scrivi(ByVal f As Form, ByVal testo As String)
        ' The first text box is the InputBox's only one.
        Controlli(f).OfType(Of TextBox)().First().Text = testo
        Premi(f, "OK")
    End Sub

    ' Sets the date in ChiediData's window and presses OK.
    Private Shared Sub Rispondi(ByVal f As Form, ByVal data As Date)
        Controlli(f).OfType(Of DateTimePicker)().First().Value = data
        Premi(f, "OK")
    End Sub

    ' The texts of one column of the pick list, by field name.
    Private Shared Function Colonna(ByVal nome As String) As List(Of String)
        Dim lv = Forms.Frmelenco.ListView1
        ' The column is found by header text; First throws when no header matches.
        Dim i = lv.Columns.Cast(Of ColumnHeader)().First(Function(c) c.Text = nome).Index
        ' SubItems(i) includes column 0, the item's own text, so the header index maps directly.
        Return lv.Items.Cast(Of ListViewItem)().Select(Function(r) r.SubItems(i).Text).ToList()
    End Function

    Private Shared Function Cella(ByVal chiave As String, ByVal valore As String, ByVal nome As String) As String
        Dim i = Colonna(chiave).IndexOf(valore)
        ' The row of the first match in the key column, then that row's text in the named column;
        ' Nothing when the key is absent. Example: Cella("Id", "3", "Valore") reads the Valore of
        ' the row with Id 3.
        Return If(i < 0, Nothing, Colonna(nome)(i))
    End Function

    ' Selects the row whose column holds the value and presses Enter.
    Private Shared Sub Scegli(ByVal chiave As String, ByVal valore As String)
        Dim lv = Forms.Frmelenco.ListView1
        ' The value must be listed: an IndexOf of -1 would make Items(-1) throw.
        lv.Items(Colonna(chiave).IndexOf(valore)).Selected = True
        Tasto(Forms.Frmelenco, Keys.Enter)
    End Sub

    Private Shared Sub Tasto(ByVal f As Form, ByVal tasto As Keys)
        ' F5 and Enter both go through the pick list's KeyDown handler, called by name with a
        ' KeyEventArgs for the key.
        Chiama(f, "Frmelenco_KeyDown", f, New KeyEventArgs(tasto))
    End Sub

    ' The login's check: a row of AA_Utenti with that code and the MD5 of that password.
    Private Shared Function Accede(ByVal utente As String, ByVal password As String) As Boolean
        ' Requires exactly one matching row; two would fail too.
        Return CLng(Valore("Select count(*) from AA_Utenti where Codice = '" & utente & "' and PassWord = '" & GetMd5Hash(password) & "'")) = 1
    End Function

    Private Shared Function Storico(ByVal tabella As String) As String
        Dim rs As New ADODB.Recordset
        Dim righe As New List(Of String)
        rs.Open("Select Commessa, CentroDiCosto, Budget from " & tabella & " Order By Commessa, CentroDiCosto", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        Do While Not rs.EOF
            ' Budgets are formatted with two decimals and the invariant culture, so 5000 prints
            ' "5000.00" whatever the machine's culture.
            righe.Add(rs.Fields(0).Value & "/" & rs.Fields(1).Value & "/" & CDec(rs.Fields(2).Value).ToString("0.00", Globalization.CultureInfo.InvariantCulture))
            rs.MoveNext()
        Loop
        rs.Close()
        Return String.Join(",", righe)
    End Function

    ' ---------------------------------------------------------------- an unreachable update site

    ' While set, the update site's FTP address leads to a closed port of this machine, so the
    ' program's FTP client cannot connect, as with the server down.
    Private Shared Irraggiungibile As Boolean

    Private Class SitoAggiornamenti
        Implements Net.IWebRequestCreate
        Public Function Create(ByVal uri As Uri) As Net.WebRequest Implements Net.IWebRequestCreate.Create
            ' Only host and port change: loopback port 1, keeping the path and query of the
            ' original request.
            If Irraggiungibile Then uri = New Uri("ftp://127.0.0.1:1" & uri.PathAndQuery)
            ' CreateDefault picks the handler by scheme alone, ignoring the registered prefix, so
            ' this returns a plain FTP request without calling back into this class.
            Return Net.WebRequest.CreateDefault(uri)
        End Function
    End Class

End Class
