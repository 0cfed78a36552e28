' Cash-flow maintenance as the main window opens it: advances (FrmAcconti), month-end entries
' (FrmRegFineMese), entries to reclassify (FrmCheckScritture), the correction dialog Mago in each
' of its modes, the account-to-group mapping (AssociaConti), and the credit lines (Frm_Fidi).
' Each test puts back the demo rows it changes.
Public Class MaintenanceTests

    ''' <summary>
    ''' xUnit builds a new instance of the test class for every Fact, so AvviaProgramma runs again
    ''' before each test.
    ''' </summary>
    Public Sub New()
        AvviaProgramma()
    End Sub

#Region "Helpers"

    ' Selects the row of a list filled by riempio_elenco whose column headed campo reads testo.
    Private Shared Sub Seleziona(ByVal lv As ListView, ByVal campo As String, ByVal testo As String)
        ' The column is found by its header text before any row is read, so a renamed header fails
        ' here with "no column" rather than quietly matching nothing.
        Dim c = Colonna(lv, campo)
        ' The old selection is cleared first; otherwise a row chosen by an earlier call could stay
        ' selected beside the new one, and the form would act on both.
        lv.SelectedItems.Clear()
        For Each it As ListViewItem In lv.Items
            ' Only the first row whose cell matches is selected and focused. Exit Sub skips the
            ' throw below, and later rows with the same text are never touched.
            If it.SubItems(c).Text = testo Then it.Selected = True : it.Focused = True : Exit Sub
        Next
        ' This is reached only when no row matches, so a missing or changed demo row shows up as
        ' this message instead of a failed assertion further on.
        Throw New Exception(campo & " = " & testo & " is not in the list")
    End Sub

    ''' <summary>
    ''' This is a linear scan of the headers that returns the first exact match. Seleziona, Cella
    ''' and the tests all reach cells through it, so they depend on headers and not on column
    ''' positions.
    ''' </summary>
    Private Shared Function Colonna(ByVal lv As ListView, ByVal campo As String) As Integer
        For i = 0 To lv.Columns.Count - 1
            If lv.Columns(i).Text = campo Then Return i
        Next
        Throw New Exception("no column " & campo)
    End Function

    ''' <summary>
    ''' The row is picked by its position in Items, so the result depends on the order the form
    ''' filled the list. For example, Cella(f.ListView2, 1, "Importo") reads the second row, which
    ''' is where a newly saved advance is expected.
    ''' </summary>
    Private Shared Function Cella(ByVal lv As ListView, ByVal riga As Integer, ByVal campo As String) As String
        Return lv.Items(riga).SubItems(Colonna(lv, campo)).Text
    End Function

    ' Answers the Mago dialog: the values given (Nothing leaves a field as shown), then Registra.
    ' What it showed is kept in visto: title, then the fields.
    Private Shared Function Mago(ByVal azione As Action, ByVal valori As Dictionary(Of String, String), ByVal visto As List(Of String)) As List(Of String)
        ' The second argument receives a form f; anything that is not a Mago is ignored, so other
        ' windows the action opens are left alone.
        Return ComeUtente(azione,
            Sub(f)
                Dim m = TryCast(f, WindowsApplication1.Mago)
                If m Is Nothing Then Exit Sub
                ' An empty visto marks the first time the dialog is seen. Each call therefore
                ' needs a fresh list: with a list that already holds entries, the helper would
                ' only press Rinuncia and enter nothing.
                If visto.Count = 0 Then
                    ' The order is fixed: title at 0, company at 1, then group, job, row, forecast
                    ' and amount at 2 to 6. This is why visto.Take(7) in the edit tests compares
                    ' everything from the title through the amount shown before any value is
                    ' typed.
                    visto.AddRange({m.Text, m.TxtAzienda.Text, m.TxtGruppo.Text, m.TxtCommessa.Text, m.TxtRiga.Text, m.TxtPrevisto.Text,
                                    m.TxtImporto.Text, m.TxtCliFor.Text, m.TxtRagSoc.Text, m.TxtNote.Text, m.TxtIdPartita.Text})
                    For Each v In valori
                        ' Each key names a non-public instance property of the dialog, such as
                        ' "TxtImporto". A misspelt key makes GetProperty return Nothing, and the
                        ' GetValue call then throws a NullReferenceException.
                        CType(m.GetType().GetProperty(v.Key, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(m), TextBox).Text = v.Value
                    Next
                    m.CmdRegistra.PerformClick()
                Else
                    ' Still open after Registra (a check refused it): give up.
                    m.CmdRinuncia.PerformClick()
                End If
            End Sub)
    End Function

    ''' <summary>
    ''' The arguments are read as key/value pairs. An odd count throws on coppie(i + 1), and a
    ''' repeated key keeps its last value: Valori("TxtRiga", "2", "TxtRiga", "3") gives TxtRiga =
    ''' "3".
    ''' </summary>
    Private Shared Function Valori(ByVal ParamArray coppie() As String) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        For i = 0 To coppie.Length - 1 Step 2
            d(coppie(i)) = coppie(i + 1)
        Next
        Return d
    End Function

    ''' <summary>
    ''' The form is opened from the main window's menu. Selecting a row in code raises no Click
    ''' event, so the click handler is called by name to make ListView2 show the company's advances.
    ''' </summary>
    Private Shared Function ApriAcconti(ByVal azienda As String) As FrmAcconti
        Forms.FrmMDI.GesationeAccontiToolStripMenuItem.PerformClick()
        Dim f = Forms.FrmAcconti
        Seleziona(f.ListView1, "Codice", azienda)
        Chiama(f, "ListView1_Click", Nothing, EventArgs.Empty)
        Return f
    End Function

    Private Shared Function ApriRegFineMese(ByVal azienda As String) As FrmRegFineMese
        Forms.FrmMDI.GestioneRegistrazioniPrevisionaliDiFineMeseToolStripMenuItem.PerformClick()
        Dim f = Forms.FrmRegFineMese
        Seleziona(f.ListView1, "Codice", azienda)
        Chiama(f, "ListView1_Click", Nothing, EventArgs.Empty)
        Return f
    End Function

    ''' <summary>
    ''' These are the same steps as ApriAcconti, applied to the list of entries to reclassify.
    ''' </summary>
    Private Shared Function ApriCheckScritture(ByVal azienda As String) As FrmCheckScritture
        Forms.FrmMDI.ElencoScritturePrimanotaDaRiclassificareMAGOToolStripMenuItem.PerformClick()
        Dim f = Forms.FrmCheckScritture
        Seleziona(f.ListView1, "Codice", azienda)
        Chiama(f, "ListView1_Click", Nothing, EventArgs.Empty)
        Return f
    End Function

    ' The demo month-end entries and their copy, as the data file has them.
    Private Shared Sub RipristinaRegFineMese()
        ' Demo entries have Id 1 and 2, and tests add Id 3 and Id 7. Deleting above 2 therefore
        ' leaves only the demo pair.
        Db.Execute("Delete from AA_RegFineMese where Id > 2")
        Db.Execute("Delete from XX_RegFineMese")
        ' The copy is rebuilt from AA_RegFineMese plus one appended constant column. This has to
        ' come after the delete above, or the copy would take the test rows back in.
        Db.Execute("Insert into XX_RegFineMese Select AA_RegFineMese.*, '2026-04-02 09:30:00' from AA_RegFineMese")
    End Sub

#End Region

#Region "FrmAcconti"

    <Fact>
    Sub Gestione_acconti_lists_the_advances_of_the_chosen_company()
        Dim f = ApriAcconti("IE")
        Try
            ' SubItems(1) is the second column of the company list, so this checks every company
            ' code in the order the list shows them.
            Assert.Equal({"IE", "PB", "US"}, f.ListView1.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(1).Text))
            Assert.Equal(1, f.ListView2.Items.Count)
            Assert.Equal("Bianchi Edicole S.n.c.", Cella(f.ListView2, 0, "RagSoCliFor"))
            Assert.Equal("2000,00", Cella(f.ListView2, 0, "Importo"))
            ' Switching to PB must empty ListView2, because PB has no advance. This shows the list
            ' is refilled, not appended to.
            Seleziona(f.ListView1, "Codice", "PB")
            Chiama(f, "ListView1_Click", Nothing, EventArgs.Empty)
            Assert.Equal(0, f.ListView2.Items.Count)
        Finally
            If Not f.IsDisposed Then f.Close()
        End Try
    End Sub

    <Fact>
    Sub Nuovo_saves_a_new_advance_of_the_company_through_Mago_and_the_list_shows_it()
        Dim f = ApriAcconti("IE")
        Dim visto As New List(Of String)
        Try
            ' Only the fields given are typed. TxtAzienda keeps the company chosen in ApriAcconti,
            ' which the next assertion reads back from visto.
            Mago(Sub() f.CmdNuovo.PerformClick(),
                 Valori("TxtGruppo", "CLIENTI", "TxtCommessa", "IE-001", "TxtRiga", "2", "TxtPrevisto", "202609",
                        "TxtImporto", "1250,50", "TxtCliFor", "10001", "TxtRagSoc", "Rossi Distribuzione S.r.l.", "TxtNote", "Acconto ordine 7"), visto)
            Assert.Equal({"Nuovo acconto", "IE"}, visto.Take(2))
            ' The demo table holds only advance 1, so the new one is expected as IdAcconto 2. The
            ' text "1250,50" is read with a decimal comma and stored as 1250.5.
            Assert.Equal(1250.5, CDbl(Valore("Select Importo from AA_Acconti where Azienda = 'IE' and IdAcconto = 2 and PrevistoSaldo = 202609 and Gruppo = 'CLIENTI' and Riga = 2 and RagSoCliFor = 'Rossi Distribuzione S.r.l.'")))
            Assert.Equal(2, f.ListView2.Items.Count)
            ' After the save the list is refilled, and the new advance is the second row after the
            ' demo one.
            Assert.Equal("1250,50", Cella(f.ListView2, 1, "Importo"))
        Finally
            If Not f.IsDisposed Then f.Close()
            ' This removes every advance above Id 1, so any row added by the test is gone,
            ' whichever Id it got.
            Db.Execute("Delete from AA_Acconti where IdAcconto > 1")
        End Try
    End Sub

    <Fact>
    Sub Double_click_edits_the_advance_through_Mago_and_the_list_shows_it()
        Dim f = ApriAcconti("IE")
        Dim visto As New List(Of String)
        Try
            Seleziona(f.ListView2, "IdAcconto", "1")
            ' The double-click handler is called by name on the selected row 1, which opens Mago
            ' in edit mode on that advance.
            Mago(Sub() Chiama(f, "ListView2_DoubleClick", Nothing, EventArgs.Empty), Valori("TxtImporto", "2500", "TxtPrevisto", "202607"), visto)
            ' visto holds what the dialog showed before the new values were typed: the row is 2,
            ' the forecast 202606 and the amount "2000,00".
            Assert.Equal({"Modifica acconto", "IE", "CLIENTI", "IE-001", "2", "202606", "2000,00"}, visto.Take(7))
            ' IdPartita = 501 is part of the query, so the edit must also keep the fields it was
            ' not given.
            Assert.Equal(2500.0, CDbl(Valore("Select Importo from AA_Acconti where IdAcconto = 1 and PrevistoSaldo = 202607 and IdPartita = 501")))
            Assert.Equal("2500,00", Cella(f.ListView2, 0, "Importo"))
            Assert.Equal("202607", Cella(f.ListView2, 0, "PrevistoSaldo"))
        Finally
            If Not f.IsDisposed Then f.Close()
            ' This puts back exactly the two values the test changed on the demo advance.
            Db.Execute("Update AA_Acconti set Importo = 2000, PrevistoSaldo = 202606 where IdAcconto = 1")
        End Try
    End Sub

    <Fact>
    Sub Cancella_deletes_the_selected_advance_only_when_confirmed()
        ' A separate advance with Id 5 is inserted, so the deletion never touches demo advance 1.
        Db.Execute("Insert into AA_Acconti (Azienda, Gruppo, Commessa, CliFor, PrevistoSaldo, RagSoCliFor, Importo, Riga, IdPartita, Note, IdAcconto) " &
                   "Values ('IE', 'CLIENTI', 'IE-001', '10001', 202608, 'Rossi Distribuzione S.r.l.', 700.5, 2, 0, '', 5)")
        Dim f = ApriAcconti("IE")
        Try
            Seleziona(f.ListView2, "IdAcconto", "5")
            ' Without si the press must leave the row in place. The returned messages are expected
            ' to include the question about deleting the row.
            Dim no = ComeUtente(Sub() f.CmdCancella.PerformClick())
            Assert.Contains(no, Function(m) m.Contains("cancellare la riga"))
            Assert.Equal(2, f.ListView2.Items.Count)
            ' The row is selected again, so the second press acts on advance 5 whatever the first
            ' press left selected.
            Seleziona(f.ListView2, "IdAcconto", "5")
            ComeUtente(Sub() f.CmdCancella.PerformClick(), si:=True)
            Assert.Equal(0L, CLng(Valore("Select Count(*) from AA_Acconti where IdAcconto = 5")))
            ' Only the demo advance should remain in the whole table, which shows that exactly one
            ' row was deleted.
            Assert.Equal(1L, CLng(Valore("Select Count(*) from AA_Acconti")))
            Assert.Equal(1, f.ListView2.Items.Count)
        Finally
            If Not f.IsDisposed Then f.Close()
            Db.Execute("Delete from AA_Acconti where IdAcconto > 1")
        End Try
    End Sub

#End Region

#Region "FrmRegFineMese"

    <Fact>
    Sub Gestione_registrazioni_di_fine_mese_lists_the_entries_of_the_chosen_company()
        Dim f = ApriRegFineMese("US")
        Try
            ' US has exactly one demo month-end entry; the other demo entry belongs to IE.
            Assert.Equal(1, f.ListView2.Items.Count)
            Assert.Equal("IMPOSTE", Cella(f.ListView2, 0, "Gruppo"))
            Assert.Equal("-2500,00", Cella(f.ListView2, 0, "Importo"))
            Assert.Equal("202605", Cella(f.ListView2, 0, "PrevistoSaldo"))
        Finally
            If Not f.IsDisposed Then f.Close()
        End Try
    End Sub

    <Fact>
    Sub Nuovo_saves_a_month_end_entry_through_Mago_and_closing_copies_it_with_the_extraction_date()
        Dim f = ApriRegFineMese("IE")
        Dim visto As New List(Of String)
        Try
            ' CliFor and RagSoc are not given, so they stay as the dialog shows them for a new
            ' entry.
            Mago(Sub() f.CmdNuovo.PerformClick(),
                 Valori("TxtGruppo", "PERSONALE", "TxtCommessa", "IE-001", "TxtRiga", "13", "TxtPrevisto", "202604", "TxtImporto", "-5000", "TxtNote", "Stipendi aprile"), visto)
            Assert.Equal({"Nuova registrazione di fine mese", "IE"}, visto.Take(2))
            ' Demo entries hold Id 1 and 2, so the new entry is expected as Id 3.
            Assert.Equal(-5000.0, CDbl(Valore("Select Importo from AA_RegFineMese where Azienda = 'IE' and Id = 3 and Gruppo = 'PERSONALE' and Riga = 13 and PrevistoSaldo = 202604 and Note = 'Stipendi aprile'")))
            Assert.Equal(2, f.ListView2.Items.Count)
            ' While the form is open the copy still holds just the two demo rows; the new entry
            ' only reaches it when the form closes.
            Assert.Equal(2L, CLng(Valore("Select Count(*) from XX_RegFineMese")))
            f.Close()
            ' The copy the cash flow reads carries the FixDate of the extraction in XX_Actual.
            Assert.Equal(3L, CLng(Valore("Select Count(*) from XX_RegFineMese where FixDate = '2026-04-02 09:30:00'")))
            Assert.Equal(-5000.0, CDbl(Valore("Select Importo from XX_RegFineMese where Id = 3 and Riga = 13 and PrevistoSaldo = 202604")))
        Finally
            If Not f.IsDisposed Then f.Close()
            RipristinaRegFineMese()
        End Try
    End Sub

    <Fact>
    Sub Double_click_edits_a_month_end_entry_through_Mago_and_the_list_shows_it()
        Dim f = ApriRegFineMese("IE")
        Dim visto As New List(Of String)
        Try
            ' Row 1 is IE's demo entry and the only row of its list before anything is inserted.
            Seleziona(f.ListView2, "Id", "1")
            Mago(Sub() Chiama(f, "ListView2_DoubleClick", Nothing, EventArgs.Empty), Valori("TxtImporto", "-1200,40", "TxtRiga", "27"), visto)
            ' The dialog first shows the stored row 26 and the amount "-1000,00", before the new
            ' values are typed.
            Assert.Equal({"Modifica registrazione di fine mese", "IE", "FORNITORI", "IE-001", "26", "202604", "-1000,00"}, visto.Take(7))
            Assert.Equal(-1200.4, CDbl(Valore("Select Importo from AA_RegFineMese where Id = 1 and Riga = 27 and Note = 'Bolletta energia marzo da ricevere'")))
            Assert.Equal("-1200,40", Cella(f.ListView2, 0, "Importo"))
        Finally
            If Not f.IsDisposed Then f.Close()
            ' The demo values go back into AA_RegFineMese before RipristinaRegFineMese rebuilds
            ' the copy; in the other order the copy would keep the edited row.
            Db.Execute("Update AA_RegFineMese set Importo = -1000, Riga = 26 where Id = 1")
            RipristinaRegFineMese()
        End Try
    End Sub

    <Fact>
    Sub Cancella_deletes_the_selected_month_end_entry()
        ' A separate entry with Id 7 is inserted for IE, so the demo rows stay as they are.
        Db.Execute("Insert into AA_RegFineMese (Azienda, Gruppo, Commessa, CliFor, PrevistoSaldo, RagSoCliFor, Importo, Riga, IdPartita, Note, Id) " &
                   "Values ('IE', 'FORNITORI', 'IE-001', '20001', 202605, 'Cartiera Sarda S.p.A.', -300.25, 26, 0, '', 7)")
        Dim f = ApriRegFineMese("IE")
        Try
            Seleziona(f.ListView2, "Id", "7")
            ComeUtente(Sub() f.CmdCancella.PerformClick(), si:=True)
            Assert.Equal(0L, CLng(Valore("Select Count(*) from AA_RegFineMese where Id = 7")))
            ' The two left are the demo pair: one for IE and one for US.
            Assert.Equal(2L, CLng(Valore("Select Count(*) from AA_RegFineMese")))
            ' IE's list keeps only its demo row once entry 7 is gone.
            Assert.Equal(1, f.ListView2.Items.Count)
        Finally
            If Not f.IsDisposed Then f.Close()
            RipristinaRegFineMese()
        End Try
    End Sub

    <Fact>
    Sub Cancella_without_a_row_or_a_company_selected_and_Nuovo_without_a_company_change_nothing()
        Db.Execute("Insert into AA_RegFineMese (Azienda, Gruppo, Commessa, CliFor, PrevistoSaldo, RagSoCliFor, Importo, Riga, IdPartita, Note, Id) " &
                   "Values ('IE', 'FORNITORI', 'IE-001', '20001', 202605, 'Cartiera Sarda S.p.A.', -300.25, 26, 0, '', 7)")
        Dim f = ApriRegFineMese("IE")
        Try
            f.ListView2.SelectedItems.Clear()
            ' With no row selected, Cancella must show no message and delete nothing, even when a
            ' confirmation would be given.
            Assert.Empty(ComeUtente(Sub() f.CmdCancella.PerformClick(), si:=True))
            ' A click on the empty space of the company list leaves no company selected.
            Seleziona(f.ListView2, "Id", "7")
            ' Only the company selection is cleared and the click handler is not called, so
            ' ListView2 still shows IE's rows while no company is selected.
            f.ListView1.SelectedItems.Clear()
            Assert.Empty(ComeUtente(Sub() f.CmdCancella.PerformClick(), si:=True))
            Assert.Contains(ComeUtente(Sub() f.CmdNuovo.PerformClick()), Function(m) m.Contains("Selezionare prima un'azienda"))
            ' The count is three, the demo pair plus entry 7, and IE's list still has two rows:
            ' none of the three presses changed anything.
            Assert.Equal(3L, CLng(Valore("Select Count(*) from AA_RegFineMese")))
            Assert.Equal(2, f.ListView2.Items.Count)
        Finally
            If Not f.IsDisposed Then f.Close()
            RipristinaRegFineMese()
        End Try
    End Sub

#End Region

#Region "FrmCheckScritture and Mago 1, 2"

    <Fact>
    Sub Correggi_scritture_gives_the_selected_entries_group_job_and_row_through_Mago()
        ' IE has a single entry to reclassify, the movement with IdMov 109.
        Dim f = ApriCheckScritture("IE")
        Dim visto As New List(Of String)
        Try
            Assert.Equal(1, f.ListView2.Items.Count)
            Assert.Equal("Spese tenuta conto", Cella(f.ListView2, 0, "Descri"))
            Assert.Equal("Banca Intesa c/c", Cella(f.ListView2, 0, "Conto"))
            ' The row is selected directly. Here Mago is opened by the form's Registra button and
            ' works on the selected entries.
            f.ListView2.Items(0).Selected = True
            Mago(Sub() f.CmdRegistra.PerformClick(), Valori("TxtGruppo", "BANCHE", "TxtCommessa", "IE-001", "TxtRiga", "30"), visto)
            ' The entry has no group, job or row, so the dialog shows empty text for the first two
            ' and "0" for the row.
            Assert.Equal({"Correzione scritture di primanota", "IE", "", "", "0"}, visto.Take(5))
            Assert.Equal(1L, CLng(Valore("Select Count(*) from XX_Actual where IdMov = 109 and Gruppo = 'BANCHE' and Commessa = 'IE-001' and Riga = 30")))
            ' Once the entry has a group, job and row it no longer qualifies, and the refilled
            ' list is empty.
            Assert.Equal(0, f.ListView2.Items.Count)
        Finally
            If Not f.IsDisposed Then f.Close()
            Db.Execute("Update XX_Actual set Gruppo = '', Commessa = '', Riga = 0 where IdMov = 109")
        End Try
    End Sub

    <Fact>
    Sub Ignora_mancanza_commesse_leaves_out_the_entries_missing_only_the_job()
        ' Movement 107 now lacks only its job, which makes it appear beside 109 until the checkbox
        ' is set.
        Db.Execute("Update XX_Actual set Commessa = '' where IdMov = 107")
        Dim f = ApriCheckScritture("IE")
        Try
            ' The ids are sorted as strings in descending order, so the check does not depend on
            ' the order the list shows them.
            Assert.Equal({"109", "107"}, f.ListView2.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(Colonna(f.ListView2, "IdMov")).Text).OrderByDescending(Function(s) s))
            f.CheckBox1.Checked = True
            ' Setting the checkbox does not refill the list, so the click handler is called again
            ' to apply it.
            Chiama(f, "ListView1_Click", Nothing, EventArgs.Empty)
            Assert.Equal(1, f.ListView2.Items.Count)
            Assert.Equal("109", Cella(f.ListView2, 0, "IdMov"))
        Finally
            If Not f.IsDisposed Then f.Close()
            Db.Execute("Update XX_Actual set Commessa = 'IE-001' where IdMov = 107")
        End Try
    End Sub

    <Fact>
    Sub For_a_BC_company_only_entries_without_a_row_are_listed_and_the_bank_movement_takes_the_new_row()
        ' US keeps bank movements (BC = 1): XX_Actual 207 copies BC_MovimentiBanca 9007.
        Db.Execute("Update XX_Actual set Gruppo = '' where IdMov = 206")
        ' Movement 206 has lost its group but keeps its row, and 207 has lost its row. Only 207 is
        ' expected in the list, so for this company an entry with a row is not listed even when it
        ' has no group.
        Db.Execute("Update XX_Actual set Riga = 0 where IdMov = 207")
        ' The bank movement's row is zeroed too, so the test can see Mago write the new row into
        ' it.
        Db.Execute("Update BC_MovimentiBanca set Riga = 0 where Id = 9007")
        Dim f = ApriCheckScritture("US")
        Dim visto As New List(Of String)
        Try
            Assert.Equal(1, f.ListView2.Items.Count)
            Assert.Equal("207", Cella(f.ListView2, 0, "IdMov"))
            f.ListView2.Items(0).Selected = True
            Mago(Sub() f.CmdRegistra.PerformClick(), Valori("TxtRiga", "40"), visto)
            ' The filter on Gruppo = 'INTERCO' checks that giving only TxtRiga left the group
            ' unchanged.
            Assert.Equal(40, CInt(Valore("Select Riga from XX_Actual where IdMov = 207 and Gruppo = 'INTERCO'")))
            Assert.Equal(40, CInt(Valore("Select Riga from BC_MovimentiBanca where Id = 9007")))
            Assert.Equal(0, f.ListView2.Items.Count)
        Finally
            If Not f.IsDisposed Then f.Close()
            ' All three rows go back to the demo values: 206's group, and the row 40 on both 207
            ' and bank movement 9007.
            Db.Execute("Update XX_Actual set Gruppo = 'PERSONALE' where IdMov = 206")
            Db.Execute("Update XX_Actual set Riga = 40 where IdMov = 207")
            Db.Execute("Update BC_MovimentiBanca set Riga = 40 where Id = 9007")
        End Try
    End Sub

    <Fact>
    Sub Mago_refuses_an_entry_without_group_or_row_and_saves_nothing()
        Dim f = ApriCheckScritture("IE")
        Dim visto As New List(Of String)
        Try
            f.ListView2.Items(0).Selected = True
            ' Row 0 is refused by the dialog's check, and the helper then presses Rinuncia the
            ' next time it sees the dialog. The message about a non-zero row must be among those
            ' returned.
            Dim messaggi = Mago(Sub() f.CmdRegistra.PerformClick(), Valori("TxtGruppo", "BANCHE", "TxtRiga", "0"), visto)
            Assert.Contains(messaggi, Function(m) m.Contains("riga diversa da zero"))
            ' Movement 109 still has an empty group and row 0, so even the group that was typed
            ' was not saved.
            Assert.Equal(1L, CLng(Valore("Select Count(*) from XX_Actual where IdMov = 109 and Gruppo = '' and Riga = 0")))
            Assert.Equal(1, f.ListView2.Items.Count)
        Finally
            If Not f.IsDisposed Then f.Close()
        End Try
    End Sub

    <Fact>
    Sub Mago_2_corrects_the_primanota_row_chosen_in_the_cash_flow_detail_and_the_detail_shows_it()
        ' The detail list of a cash-flow cell (FrmCashFlow.Analitica): row 26 of March for IE.
        Dim cf = Forms.FrmCashFlow
        Dim visto As New List(Of String)
        Try
            ' The detail list is built by hand with a fixed query, limited to row 26 of month 3
            ' for IE, with a constant Tipo column of 'Primanota'.
            QryElenco = "SELECT Azienda, Commessa, XX_Actual.PdC, DescrizioneConto, Descri, PercIVA, Importo, DataReg, CliFor, RagSoCliFor, Gruppo, Riga, IdRec, IdMov, RigaMov, 'Primanota' as Tipo " &
                        "FROM XX_Actual Left Join AA_PdC on XX_Actual.PdC = AA_PdC.PdC Where Riga = 26 and AnnoFin = 2026 and MeseFin = 3 and XX_Actual.Azienda = 'IE'"
            ' A static, read-only cursor is used, and it is closed right after riempio_elenco so
            ' the shared recordset is free again.
            RSElenco.Open(QryElenco, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            riempio_elenco(cf, "", cf.ListView1, "", 0, 0, False, Nothing, 0, True)
            RSElenco.Close()
            Seleziona(cf.ListView1, "IdMov", "108")
            ' TipoCorrMAGO is global, and Finally sets it back to 1 so this mode does not carry
            ' over into later tests.
            TipoCorrMAGO = 2
            Mago(Sub()
                     ' The dialog is shown modally; the helper answers it, and Close then releases
                     ' it.
                     Forms.Mago.ShowDialog()
                     Forms.Mago.Close()
                 End Sub, Valori("TxtGruppo", "FORNITORI", "TxtCommessa", "IE-002", "TxtRiga", "27"), visto)
            ' The dialog first shows movement 108's own group, job IE-001 and row 26, taken from
            ' the selected detail row.
            Assert.Equal({"Correzione scrittura di primanota", "IE", "FORNITORI", "IE-001", "26"}, visto.Take(5))
            Assert.Equal(1L, CLng(Valore("Select Count(*) from XX_Actual where IdMov = 108 and Riga = 27 and Commessa = 'IE-002'")))
            ' Movement 107 shares row 26 but must not change, so only the selected movement is
            ' corrected.
            Assert.Equal(1L, CLng(Valore("Select Count(*) from XX_Actual where IdMov = 107 and Riga = 26 and Commessa = 'IE-001'")))
            ' The selected detail row is updated in place with the new row and job, without the
            ' list being rebuilt.
            Assert.Equal("27", cf.ListView1.SelectedItems(0).SubItems(Colonna(cf.ListView1, "Riga")).Text)
            Assert.Equal("IE-002", cf.ListView1.SelectedItems(0).SubItems(Colonna(cf.ListView1, "Commessa")).Text)
        Finally
            TipoCorrMAGO = 1
            ' This drops the cash-flow form that the test filled by hand.
            Forms.FrmCashFlow = Nothing
            Db.Execute("Update XX_Actual set Riga = 26, Commessa = 'IE-001' where IdMov = 108")
        End Try
    End Sub

#End Region

#Region "Mago 4, 5 and its checks"

    <Fact>
    Sub Verifica_acconti_makes_the_advance_of_the_chosen_open_item_through_Mago_and_it_leaves_the_list()
        ' elenchi records the row count each time the open-item list is shown. The expected {1, 0}
        ' means it is shown twice.
        Dim elenchi As New List(Of Integer)
        Dim visto As New List(Of String)
        Try
            ComeUtente(Sub() Forms.FrmMDI.MenuItem42.PerformClick(),
                Sub(f)
                    If TypeOf f Is Frmelenco Then
                        Dim el = CType(f, Frmelenco)
                        elenchi.Add(el.ListView1.Items.Count)
                        ' An empty list is closed, which ends the loop of lists and dialogs.
                        If el.ListView1.Items.Count = 0 Then el.Close() : Exit Sub
                        Seleziona(el.ListView1, "IdPartite", "502")
                        ' Choosing open item 502 is done through the form's Scegli routine, called
                        ' by name, which opens Mago on it.
                        Chiama(el, "Scegli")
                    ElseIf TypeOf f Is WindowsApplication1.Mago Then
                        Dim m = CType(f, WindowsApplication1.Mago)
                        ' In this mode the fields captured end with TxtIdPartita, which the
                        ' assertion below expects to read 502.
                        visto.AddRange({m.Text, m.TxtAzienda.Text, m.TxtGruppo.Text, m.TxtCommessa.Text, m.TxtRiga.Text, m.TxtPrevisto.Text, m.TxtImporto.Text, m.TxtIdPartita.Text})
                        m.CmdRegistra.PerformClick()
                    End If
                End Sub)
            ' The open item of US had no advance; once it has one the list is empty.
            Assert.Equal({1, 0}, elenchi)
            Assert.Equal({"Acconto da partita aperta", "US", "CLIENTI", "US-002", "2", "202607", "3000,00", "502"}, visto)
            ' The stored advance carries the open item's customer, row and forecast month, none of
            ' which the test typed.
            Assert.Equal(3000.0, CDbl(Valore("Select Importo from AA_Acconti where Azienda = 'US' and IdPartita = 502 and PrevistoSaldo = 202607 and CliFor = '10002' and Riga = 2")))
        Finally
            Db.Execute("Delete from AA_Acconti where IdAcconto > 1")
        End Try
    End Sub

    <Fact>
    Sub Mago_asks_for_a_company_before_a_new_advance_and_saves_nothing()
        ' The form is opened without choosing a company, so CmdNuovo has no company to work with.
        Forms.FrmMDI.GesationeAccontiToolStripMenuItem.PerformClick()
        Dim f = Forms.FrmAcconti
        Try
            Dim messaggi = ComeUtente(Sub() f.CmdNuovo.PerformClick())
            Assert.Contains(messaggi, Function(m) m.Contains("Selezionare prima un'azienda"))
            ' The demo advance is still the only row.
            Assert.Equal(1L, CLng(Valore("Select Count(*) from AA_Acconti")))
        Finally
            If Not f.IsDisposed Then f.Close()
        End Try
    End Sub

    <Fact>
    Sub Mago_refuses_a_forecast_month_or_an_amount_it_cannot_read()
        Dim f = ApriAcconti("IE")
        Try
            Seleziona(f.ListView2, "IdAcconto", "1")
            ' Month 13 is not a valid forecast. Each call gets a fresh list, so the helper types
            ' the value on its first sight of the dialog.
            Dim mese = Mago(Sub() Chiama(f, "ListView2_DoubleClick", Nothing, EventArgs.Empty), Valori("TxtPrevisto", "202613"), New List(Of String))
            Assert.Contains(mese, Function(m) m.Contains("aaaamm"))
            ' The row is selected again before the second double click, so the second edit also
            ' starts from advance 1.
            Seleziona(f.ListView2, "IdAcconto", "1")
            Dim importo = Mago(Sub() Chiama(f, "ListView2_DoubleClick", Nothing, EventArgs.Empty), Valori("TxtImporto", "duemila"), New List(Of String))
            Assert.Contains(importo, Function(m) m.Contains("importo non è un numero"))
            ' After both refusals the demo advance still has its amount of 2000 and its forecast
            ' of 202606.
            Assert.Equal(1L, CLng(Valore("Select Count(*) from AA_Acconti where Importo = 2000 and PrevistoSaldo = 202606")))
        Finally
            If Not f.IsDisposed Then f.Close()
        End Try
    End Sub

    <Fact>
    Sub Mago_says_so_when_the_advance_was_deleted_meanwhile_and_adds_nothing()
        Dim f = ApriAcconti("IE")
        Try
            Seleziona(f.ListView2, "IdAcconto", "1")
            ' The advance's Id is changed under the open form, so the dialog edits a row that no
            ' longer exists under Id 1.
            Db.Execute("Update AA_Acconti set IdAcconto = 9 where IdAcconto = 1")
            Dim messaggi = Mago(Sub() Chiama(f, "ListView2_DoubleClick", Nothing, EventArgs.Empty), Valori("TxtImporto", "2100"), New List(Of String))
            Assert.Contains(messaggi, Function(m) m.Contains("non è più presente"))
            ' No advance was added, and the moved row kept its amount of 2000 rather than taking
            ' 2100.
            Assert.Equal(1L, CLng(Valore("Select Count(*) from AA_Acconti")))
            Assert.Equal(2000.0, CDbl(Valore("Select Importo from AA_Acconti where IdAcconto = 9")))
        Finally
            If Not f.IsDisposed Then f.Close()
            ' Advance 9 is given back its demo Id 1.
            Db.Execute("Update AA_Acconti set IdAcconto = 1 where IdAcconto = 9")
        End Try
    End Sub

#End Region

#Region "AssociaConti"

    <Fact>
    Sub Associazione_conto_gruppo_saves_the_group_row_and_bank_flag_of_the_chosen_account()
        Forms.FrmMDI.ToolStripMenuItem7.PerformClick()
        Dim f = Forms.AssociaConti
        Try
            ' First throws if the account is not in the list, so a missing account fails the test
            ' here.
            Dim voce = f.ListView1.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = "CB0401010001")
            voce.Selected = True
            Assert.Equal("CB0401010001 - Spese bancarie", f.LblConto.Text)
            Assert.Equal("0", f.TextBoxRiga.Text)
            f.TextBoxGruppo.Text = "BANCHE"
            f.TextBoxRiga.Text = "30"
            f.CmdSalva.PerformClick()
            ' Banca = 0 is expected because the bank checkbox was left unchecked.
            Assert.Equal(30, CInt(Valore("Select Riga from AA_AssociaConti where PdC = 'CB0401010001' and Gruppo = 'BANCHE' and Banca = 0")))
            ' SubItems 2, 3 and 4 are group, row and bank flag. The flag is shown empty when it is
            ' not set and "Sì" when it is.
            Assert.Equal({"BANCHE", "30", ""}, {voce.SubItems(2).Text, voce.SubItems(3).Text, voce.SubItems(4).Text})
            ' Saved again: the same row is changed.
            f.TextBoxRiga.Text = "31"
            f.CheckBoxBanca.Checked = True
            f.CmdSalva.PerformClick()
            ' A count of 1 with the new row and flag shows that the second save updated the
            ' mapping instead of adding another.
            Assert.Equal(1L, CLng(Valore("Select Count(*) from AA_AssociaConti where PdC = 'CB0401010001' and Riga = 31 and Banca = 1")))
            Assert.Equal("Sì", voce.SubItems(4).Text)
        Finally
            If Not f.IsDisposed Then f.Close()
            ' The mapping made by this test is deleted, so the account is unmapped again.
            Db.Execute("Delete from AA_AssociaConti where PdC = 'CB0401010001'")
        End Try
    End Sub

    <Fact>
    Sub Associazione_conto_gruppo_refuses_a_row_outside_0_99_and_lists_the_accounts_not_mapped()
        Forms.FrmMDI.ToolStripMenuItem7.PerformClick()
        Dim f = Forms.AssociaConti
        Try
            f.ListView1.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = "CB0501010001").Selected = True
            ' 100 is just outside the accepted 0 to 99.
            f.TextBoxRiga.Text = "100"
            Dim messaggi = ComeUtente(Sub() f.CmdSalva.PerformClick())
            Assert.Contains(messaggi, Function(m) m.Contains("da 0 a 99"))
            Assert.Equal(0L, CLng(Valore("Select Count(*) from AA_AssociaConti where PdC = 'CB0501010001'")))
            ' The three bank accounts are mapped (Banca = 1): the others are left.
            f.CheckBoxNonAssociati.Checked = True
            ' The demo plan of accounts has three mapped bank accounts, so the unmapped list must
            ' hold every other account: Count(*) minus 3.
            Assert.Equal(CInt(Valore("Select Count(*) from AA_PdC")) - 3, f.ListView1.Items.Count)
            Assert.DoesNotContain(f.ListView1.Items.Cast(Of ListViewItem)(), Function(i) i.Text.StartsWith("AC040801000"))
        Finally
            If Not f.IsDisposed Then f.Close()
        End Try
    End Sub

#End Region

#Region "Frm_Fidi"

    ' Opens Gestione fidi from the Cashflow menu and runs azione on it while it is shown.
    Private Shared Function Fidi(ByVal azione As Action(Of Frm_Fidi)) As List(Of String)
        ' fatto makes azione run only the first time Frm_Fidi is seen; on every later sight the
        ' form is just closed.
        Dim fatto As Boolean
        ' An exception from azione, such as a failed assertion, is caught inside the callback. It
        ' is thrown again, wrapped, after ComeUtente returns, so it surfaces in the test.
        Dim errore As Exception = Nothing
        Dim messaggi = ComeUtente(Sub() Forms.FrmMDI.ToolStripMenuItem8.PerformClick(),
            Sub(f)
                Dim fi = TryCast(f, Frm_Fidi)
                If fi Is Nothing Then Exit Sub
                If Not fatto Then
                    fatto = True
                    Try
                        azione(fi)
                    Catch ex As Exception
                        errore = ex
                    End Try
                End If
                ' The form is closed after each sight, so the menu action can finish.
                fi.Close()
            End Sub)
        ' The default instance is cleared, so the next test gets a fresh form.
        Forms.Frm_Fidi = Nothing
        If errore IsNot Nothing Then Throw New Exception("Frm_Fidi", errore)
        Return messaggi
    End Function

    <Fact>
    Sub Gestione_fidi_lists_the_credit_lines_of_the_year_chosen()
        Dim anni As New Dictionary(Of String, String())
        Dim griglia As String() = Nothing
        Fidi(Sub(f)
                 For Each anno In {"2025", "2027"}
                     f.ComboBox2.Text = anno
                     ' Setting ComboBox2.Text refills the list for that year. Columns 1, 2 and 15
                     ' are company, account and year, and the values are copied out because the
                     ' assertions run after the form is closed.
                     anni(anno) = f.ListView1.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(1).Text & " " & i.SubItems(2).Text & " " & i.SubItems(15).Text).ToArray()
                 Next
                 ' Grd1 is read as Cell(row, column): row 0 holds the headers and rows 1 to 12 the
                 ' months from Gennaio to Dicembre, with the amounts in column 1.
                 griglia = {f.Grd1.Cell(0, 0).Text, f.Grd1.Cell(1, 0).Text, f.Grd1.Cell(12, 0).Text, f.Grd1.Cell(12, 1).Text}
             End Sub)
        Assert.Equal({"IE AC0408010001 2025", "US AC0408010002 2025"}, anni("2025"))
        Assert.Empty(anni("2027"))
        Assert.Equal({"Mese", "Gennaio", "Dicembre", "0,00"}, griglia)
    End Sub

    <Fact>
    Sub A_credit_line_opened_from_the_list_is_saved_with_its_months_changed()
        Dim aperto As String() = Nothing
        Dim righe As Integer
        Try
            Fidi(Sub(f)
                     f.ComboBox2.Text = "2026"
                     Seleziona(f.ListView1, "Azienda", "US")
                     ' ListViewDblClick opens the selected line into the editor, which the test
                     ' checks by reading GroupBox1.Enabled.
                     f.ListViewDblClick()
                     aperto = {f.ComboBox1.Text, f.TextBox1.Text, f.Grd1.Cell(1, 1).Text, f.Grd1.Cell(12, 1).Text, CStr(f.GroupBox1.Enabled)}
                     ' Row 3 of the grid is Marzo, so only March changes; the next assertions show
                     ' that April keeps its value.
                     f.Grd1.Cell(3, 1).Text = "35000,50"
                     f.CmdRegistra.PerformClick()
                     righe = f.ListView1.Items.Count
                 End Sub)
            Assert.Equal({"US - Minera", "AC0408010002", "30000,00", "30000,00", "True"}, aperto)
            Assert.Equal(35000.5, CDbl(Valore("Select Marzo from AA_Fidi where Azienda = 'US' and PdC = 'AC0408010002' and Anno = 2026")))
            Assert.Equal(30000.0, CDbl(Valore("Select Aprile from AA_Fidi where Azienda = 'US' and PdC = 'AC0408010002' and Anno = 2026")))
            ' There is still one US line for the year, so the save updated the line opened from
            ' the list.
            Assert.Equal(1L, CLng(Valore("Select Count(*) from AA_Fidi where Azienda = 'US' and Anno = 2026")))
            ' The list still has the two lines for the year.
            Assert.Equal(2, righe)
        Finally
            Db.Execute("Update AA_Fidi set Marzo = 30000 where Azienda = 'US' and Anno = 2026")
        End Try
    End Sub

    <Fact>
    Sub Nuovo_saves_a_credit_line_for_the_company_account_and_year_given()
        Dim righe As Integer
        Try
            Fidi(Sub(f)
                     f.ComboBox2.Text = "2026"
                     f.CmdNuovo.PerformClick()
                     f.ComboBox1.Text = "PB - PBM"
                     f.TextBox1.Text = "AC0408010003"
                     For m = 1 To 12
                         f.Grd1.Cell(m, 1).Text = "5000,00"
                     Next
                     ' Row 8 is Agosto. Eleven months at 5000 give the 55000 expected below.
                     f.Grd1.Cell(8, 1).Text = "0,00"
                     f.CmdRegistra.PerformClick()
                     righe = f.ListView1.Items.Count
                 End Sub)
            Assert.Equal(55000.0, CDbl(Valore("Select Gennaio + Febbraio + Marzo + Aprile + Maggio + Giugno + Luglio + Agosto + Settembre + Ottobre + Novembre + Dicembre from AA_Fidi where Azienda = 'PB' and PdC = 'AC0408010003' and Anno = 2026")))
            Assert.Equal(0.0, CDbl(Valore("Select Agosto from AA_Fidi where Azienda = 'PB' and Anno = 2026")))
            ' The new PB line brings the year's list to three lines.
            Assert.Equal(3, righe)
        Finally
            Db.Execute("Delete from AA_Fidi where Azienda = 'PB'")
        End Try
    End Sub

    <Fact>
    Sub A_month_that_is_not_a_number_stops_the_save_keeping_the_credit_line_until_it_is_corrected()
        Dim abilitato As Boolean, dopoErrore As Double
        Dim sql = "Select Gennaio + Febbraio + Marzo + Aprile + Maggio + Giugno + Luglio + Agosto + Settembre + Ottobre + Novembre + Dicembre from AA_Fidi where Azienda = 'IE' and PdC = 'AC0408010001' and Anno = 2026"
        Try
            Dim messaggi = Fidi(Sub(f)
                                    f.ComboBox2.Text = "2026"
                                    Seleziona(f.ListView1, "Azienda", "IE")
                                    f.ListViewDblClick()
                                    ' Row 5 is Maggio, and "molti" cannot be read as a number.
                                    f.Grd1.Cell(5, 1).Text = "molti"
                                    f.CmdRegistra.PerformClick()
                                    abilitato = f.GroupBox1.Enabled
                                    dopoErrore = CDbl(Valore(sql))
                                    f.Grd1.Cell(5, 1).Text = "21000,00"
                                    f.CmdRegistra.PerformClick()
                                End Sub)
            ' There is a single message: only the first save complained, and the second went
            ' through without one.
            Assert.Single(messaggi)
            Assert.True(abilitato)
            ' After the refused save the stored total is unchanged at 240000. The corrected save
            ' changes May from 20000 to 21000, which gives 241000.
            Assert.Equal(240000.0, dopoErrore)
            Assert.Equal(241000.0, CDbl(Valore(sql)))
        Finally
            ' May goes back to its demo value of 20000.
            Db.Execute("Update AA_Fidi set Maggio = 20000 where Azienda = 'IE' and Anno = 2026")
        End Try
    End Sub

    <Fact>
    Sub Enter_in_the_list_with_no_credit_line_selected_opens_none()
        Dim aperto As New List(Of Boolean)
        Fidi(Sub(f)
                 f.ComboBox2.Text = "2026"
                 Seleziona(f.ListView1, "Azienda", "US")
                 ' A line is opened and then abandoned first, so the editor starts disabled before
                 ' Enter is tried.
                 f.ListViewDblClick()
                 f.CmdRinuncia.PerformClick()
                 For Each anno In {"2027", "2026"}
                     f.ComboBox2.Text = anno
                     f.ListView1.SelectedItems.Clear()
                     ' The KeyPress handler receives Enter (character 13) with no line selected:
                     ' in 2027 because there are no lines, and in 2026 because the selection was
                     ' cleared. Each time the editor must stay disabled.
                     Chiama(f, "ListView1_KeyPress", f.ListView1, New KeyPressEventArgs(ChrW(13)))
                     aperto.Add(f.GroupBox1.Enabled)
                 Next
             End Sub)
        Assert.Equal({False, False}, aperto)
    End Sub

#End Region

End Class
