Imports System.Drawing.Printing
Imports System.Reflection

' PrintForm, the one print window of every report, opened as its callers open it: the globals and
' the form state each caller sets (FrmCashFlow's grids, Frm_Scadenze's choices, QryElenco), then
' TipoStampa, ShowDialog and Close. What the preview draws is read back from the PDF export and the
' printer's PDF (pdftotext).
Public Class PrintFormTests
    Implements IDisposable

    Private Shared ReadOnly Cartella As String = IO.Path.Combine(IO.Path.GetTempPath(), "PrintFormTests")
    ' The CUPS printer PDF (cups-pdf) writes each job to the printing user's ~/PDF.
    Private Shared ReadOnly CartellaStampante As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")

    ' Frm_Scadenze's notice list for 2026 (Frm_Scadenze.Comandi.vb PreparaDatiPerStampa, year only):
    ' contracts 3 (PBM, Tipografia Moderna, 30/11/2026) and 2 (Minera, Assicurazioni Mediterranea,
    ' 31/12/2026); 5 is closed.
    Private Const ElencoScadenze2026 As String = "Select sc.Codice as Id, tipocontratto.Descrizione as TipoContratto, aziende.Descrizione as Società, CliFor, RagSocSoggetto as Soggetto, DataContratto, Scadenza, DateAdd(day, -GG_Preavviso, Scadenza) as LimitePreavviso, Rinnovato, ContrattoChiuso, Oggetto, GG_Preavviso, UfficioCompetente, NoteTesoreria, NoteTesoreriaTipologia, NoteTesoreriaRamo " &
        "from SC_Scadenze as sc JOIN SC_TipoContratto as tipocontratto on TipoContratto = codiceTipoContratto JOIN AA_Aziende as aziende on Azienda = aziende.Codice " &
        "where Year(DateAdd(day, -GG_Preavviso, Scadenza)) = 2026 and ContrattoChiuso = 0 Order By Scadenza, Azienda, tipocontratto.Descrizione"

    Public Sub New()
        Collega()
        IO.Directory.CreateDirectory(Cartella)
    End Sub

    ' The callers' forms go back to fresh default instances for the tests that follow.
    Public Sub Dispose() Implements IDisposable.Dispose
        Forms.FrmCashFlow.Dispose()
        Forms.Frm_Scadenze.Dispose()
    End Sub

    ' FrmCashFlow as CmdStampa leaves it (FrmCashFlow.QuadroGenerale.vb): Sede CAGLIARI (FrmMDI.Avvio.vb), the
    ' whole group, the last closed month 3, and Grd1 with "Riga r" labels and r * 100 + c in
    ' column c, so each figure tells its row and month.
    Private Shared Sub CashFlow(ByVal colonne As Integer)
        Sede = "CAGLIARI"
        ColonneCF = colonne
        UltimoMeseAct = 3
        Saldo_Banche_1_1 = "Sdo c/c all'1/1:  1.000"
        With Forms.FrmCashFlow.Grd1
            .ColCount = colonne + 1
            .RowCount = 46
            For r = 0 To 45
                .Cell(r, 0).Text = "Riga " & r
                For c = 1 To colonne
                    .Cell(r, c).Text = If(r = 0, "M" & c, Format(r * 100 + c, "#,##0"))
                Next
            Next
        End With
        With Forms.FrmCashFlow.Grd2
            .ColCount = colonne + 1
            .RowCount = 10
            For r = 1 To 9
                .Cell(r, 0).Text = "Extra " & r
            Next
        End With
        TipoStampa = 1
    End Sub

    ' Frm_Scadenze.ListView1 as RiempiLista(2) fills it before Button8 (7013): the contract code in
    ' the second column. Codes 2 (premium 3.500,00) and 4 (1.200,00) are the insurance contracts.
    Private Shared Sub Polizze(ByVal ParamArray codici() As Integer)
        Forms.Frm_Scadenze.ListView1.Items.Clear()
        For Each c In codici
            Forms.Frm_Scadenze.ListView1.Items.Add(New ListViewItem({"", CStr(c)}))
        Next
        TipoStampa = 7013
    End Sub

    ' Opens PrintForm and, once the preview has been drawn ("Pagina 1 di n"), hands it to azioni.
    ' A Save As window it opens gets salvaCome typed in; message boxes are closed and their texts
    ' returned. Whatever azioni leaves open is closed with Fine, noted as "ancora aperta".
    Private Shared Function Apri(ByVal azioni As Action(Of PrintForm), Optional ByVal salvaCome As String = Nothing) As List(Of String)
        Dim passi As Integer = 0
        Dim avvio = Now
        Dim note As New List(Of String)
        Dim messaggi = ComeUtente(
            Sub() Forms.PrintForm.ShowDialog(),
            Sub(f)
                Dim p = TryCast(f, PrintForm)
                If p Is Nothing Then
                    ScegliFile(f, salvaCome)
                ElseIf passi = 0 Then
                    If Not p.Label1.Text.StartsWith("Pagina") AndAlso (Now - avvio).TotalSeconds < 30 Then Exit Sub
                    passi = 1
                    azioni(p)
                Else
                    note.Add("ancora aperta")
                    p.Button8.PerformClick()
                End If
            End Sub)
        Forms.PrintForm.Close()
        messaggi.AddRange(note)
        Return messaggi
    End Function

    ' The text of one page of a PDF, or of all of it (page 0), laid out as on the page, with the
    ' ligatures the fonts print (ﬁ, ﬀ, ﬃ) spelt out.
    Private Shared Function Testo(ByVal pdf As String, Optional ByVal pagina As Integer = 0) As String
        Dim pagine = If(pagina = 0, "", "-f " & pagina & " -l " & pagina & " ")
        Dim psi As New ProcessStartInfo("pdftotext", pagine & "-layout """ & pdf & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True, .StandardOutputEncoding = System.Text.Encoding.UTF8}
        Using pr = Process.Start(psi)
            Dim t = pr.StandardOutput.ReadToEnd()
            pr.WaitForExit()
            Return t.Replace("ﬁ", "fi").Replace("ﬀ", "ff").Replace("ﬃ", "ffi").Replace("ﬂ", "fl")
        End Using
    End Function

    Private Shared Function Pagine(ByVal pdf As String) As Integer
        Return Testo(pdf).Split(ChrW(12)).Count(Function(p) p.Trim() <> "")
    End Function

    ' The printer's PDFs written since dopo that hold testo (cups-pdf writes them after the job
    ' has gone, so they are waited for).
    Private Shared Function Stampati(ByVal dopo As DateTime, ByVal testo As String, ByVal quanti As Integer) As List(Of String)
        Dim trovati As New List(Of String)
        For tentativo = 1 To 120
            trovati = IO.Directory.GetFiles(CartellaStampante, "*.pdf").
                Where(Function(f) IO.File.GetLastWriteTime(f) >= dopo AndAlso PrintFormTests.Testo(f).Contains(testo)).ToList()
            If trovati.Count >= quanti Then Exit For
            Threading.Thread.Sleep(500)
        Next
        Return trovati
    End Function

    Private Shared Function Nuovo(ByVal nome As String) As String
        Dim f = IO.Path.Combine(Cartella, nome)
        IO.File.Delete(f)
        Return f
    End Function

    ' ---- the jobs, one report each

    ' FrmCashFlow Stampa, 24 months: two pages, and the buttons and keys move between them.
    <Fact>
    Sub Cash_flow_24_months_previews_two_pages_and_the_buttons_move_between_them()
        CashFlow(27)
        Dim viste As New List(Of String)
        Dim messaggi = Apri(
            Sub(p)
                Dim vista = Sub() viste.Add(p.Label1.Text & " / " & p.PrintPreviewControl1.StartPage)
                vista()
                p.Button5.PerformClick() : vista()
                p.Button5.PerformClick() : vista()
                p.Button3.PerformClick() : vista()
                p.Button6.PerformClick() : vista()
                p.Button2.PerformClick() : vista()
                p.Button8.PerformClick()
            End Sub)
        Assert.Empty(messaggi)
        Assert.Equal({"Pagina 1 di 2 / 0", "Pagina 2 di 2 / 1", "Pagina 2 di 2 / 1", "Pagina 1 di 2 / 0", "Pagina 2 di 2 / 1", "Pagina 1 di 2 / 0"}, viste)
    End Sub

    ' The PDF button: the report written to the file the user picks.
    <Fact>
    Sub Cash_flow_PDF_is_written_where_the_user_picks_with_page_2_on_the_Cagliari_rows()
        CashFlow(27)
        Dim pdf = Nuovo("cashflow.pdf")
        Dim messaggi = Apri(Sub(p)
                                p.Button11.PerformClick()
                                p.Button8.PerformClick()
                            End Sub, pdf)
        Assert.Empty(messaggi)
        Assert.Equal(2, Pagine(pdf))
        Dim pagina1 = Testo(pdf, 1)
        Dim pagina2 = Testo(pdf, 2)
        Assert.Contains("Stampa FORECASH - ""Gruppo""", pagina1)
        Assert.Matches("Riga 1 +101 +102 .* 112", pagina1)
        Assert.Matches("Sdo c/c all'1/1: +1.000", pagina1)
        Assert.Matches("Riga 45 +4.501 .* 4.512", pagina1)
        ' Page 2: months 13 to 25, and the totals from row 36 (26 + 10) down to 45 (35 + 10),
        ' as on page 1; no extra entries outside Milano.
        Assert.Matches("Riga 0 +M13 +M14 .* M25", pagina2)
        Assert.Matches("Riga 35 +3.513 .* 3.525", pagina2)
        Assert.Matches("Riga 36 +3.613 .* 3.625", pagina2)
        Assert.Matches("Riga 38 +3.813 .* 3.824", pagina2)
        Assert.Matches("Riga 45 +4.513 .* 4.525", pagina2)
        Assert.DoesNotContain("Scritture aggiuntive", pagina2)
    End Sub

    ' 7001, Frm_Scadenze CmdStampa: the contract card of contract 1 with its party from the
    ' company's ERP database and its detail row.
    <Fact>
    Sub Contract_card_7001_previews_and_exports_contract_1()
        QryElenco = "Select Sc_Scadenze.*, SC_ScadenzeDettagli.*, CompanyName, TaxIdNumber, FiscalCode, Address, ZipCode, City, County, SC_TipoContratto.Descrizione as DescrContratto " &
            "from SC_Scadenze LEFT JOIN SC_ScadenzeDettagli on SC_Scadenze.Codice = SC_ScadenzeDettagli.CodiceScadenze " &
            "LEFT JOIN AA_Aziende on SC_Scadenze.Azienda = AA_Aziende.Codice " &
            "LEFT JOIN Briririo_Net.dbo.MA_CustSupp as TblSoggetti on SC_Scadenze.CliFor = TblSoggetti.CustSupp And TblSoggetti.CustSuppType = Case TipoCliFor when 'C' then 3211264 else 3211265 End " &
            "LEFT JOIN SC_TipoContratto ON SC_Scadenze.TipoContratto = SC_TipoContratto.CodiceTipoContratto " &
            "where SC_Scadenze.Codice = 1"
        CartaAzienda = "IE"
        TipoStampa = 7001
        Dim pdf = Nuovo("scheda.pdf")
        Dim etichetta As String = ""
        Dim messaggi = Apri(Sub(p)
                                etichetta = p.Label1.Text
                                p.Button11.PerformClick()
                                p.Button8.PerformClick()
                            End Sub, pdf)
        Assert.Empty(messaggi)
        Assert.Equal("Pagina 1 di 1", etichetta)
        Dim t = Testo(pdf)
        Assert.Contains("Energia Sud S.r.l.", t)
        Assert.Contains("09045 Quartu S.E. CA", t)
        Assert.Matches("Tipo contratto +Manutenzione impianti", t)
        Assert.Matches("Scadenza +28/02/2027", t)
        Assert.Matches("Importo +4800,00", t)
        Assert.Matches("Impianto +Cabina MT sede", t)
    End Sub

    ' 7002, 7003, 7004, Frm_Scadenze Button6 / Button7 / Button6 with CheckBox2: one routine, three
    ' layouts.
    <Theory>
    <InlineData(7002, "ELENCO PREAVVISI SCADENZE PERIODO /2026", "Scadenza +Società .*GG.Preavviso +In Trattativa +Uff.competente", "31/12/2026 +Minera +Assicurazione RC .* 10 +AMMINISTRAZIONE")>
    <InlineData(7003, "ELENCO PREAVVISI SCADENZE PERIODO /2026", "Scadenza +Società .*Note tesoreria", "31/12/2026 +Minera .* Premio pagato in unica rata")>
    <InlineData(7004, "ELENCO CONTRATTI CON RINNOVO AUTOMATICO /2026", "DataContratto +Società .*Uff.competente", "01/12/2020 +PBM +Locazione")>
    Sub Deadline_lists_preview_and_export_in_their_layout(ByVal tipo As Integer, ByVal titolo As String, ByVal colonne As String, ByVal riga As String)
        Forms.Frm_Scadenze.NumericUpDown1.Value = 2026
        QryElenco = ElencoScadenze2026
        TipoStampa = tipo
        Dim pdf = Nuovo("elenco" & tipo & ".pdf")
        Dim messaggi = Apri(Sub(p)
                                p.Button11.PerformClick()
                                p.Button8.PerformClick()
                            End Sub, pdf)
        Assert.Empty(messaggi)
        Dim t = Testo(pdf)
        Assert.Contains(titolo, t)
        Assert.Matches(colonne, t)
        Assert.Matches(riga, t)
        Assert.Contains("Tipografia Moderna S.r.l.", t)
        Assert.Contains("Direzione amministrativa - ", t)
    End Sub

    ' 7013, Frm_Scadenze Button8: the policies, A3 as Load sets it, with the premiums' total.
    <Fact>
    Sub Policies_7013_print_on_A3_with_the_total_of_the_premiums()
        Polizze(2, 4)
        Dim pdf = Nuovo("polizze.pdf")
        Dim messaggi = Apri(Sub(p)
                                p.Button11.PerformClick()
                                p.Button8.PerformClick()
                            End Sub, pdf)
        Assert.Empty(messaggi)
        Dim t = Testo(pdf)
        Assert.Contains("ELENCO POLIZZE", t)
        Assert.Matches("US +Assicurazione R.* RC-2025-004 +Broker Sardegna S.r.l. +31/12/2025 +31/12/2026 .* 3.500,00", t)
        Assert.Matches("IE +Assicurazione in.* INC-77810 +Diretto .* 1.200,00", t)
        Assert.Matches("Totale premi +4.700,00", t)
        Assert.Contains("Ufficio tesoreria - ", t)
        Dim psi As New ProcessStartInfo("pdfinfo", """" & pdf & """") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using pr = Process.Start(psi)
            Assert.Matches("Page size: +1190 x 841 pts \(A3\)", pr.StandardOutput.ReadToEnd())
        End Using
    End Sub

    ' Stampa: the printer list holds the installed printers with the default one chosen, and the
    ' report goes to that printer, on paper even right after a PDF export.
    <Fact>
    Sub Stampa_prints_to_the_chosen_printer_also_after_a_PDF_export()
        CashFlow(13)
        Saldo_Banche_1_1 = "Sdo c/c all'1/1:  2.222"
        Dim pdf = Nuovo("prima.pdf")
        Dim stampanti As New List(Of String)
        Dim scelta As String = ""
        Dim ps As String = ""
        Dim scritto As DateTime
        Dim inizio = Now
        Dim messaggi = Apri(Sub(p)
                                stampanti.AddRange(p.Combo2.Items.Cast(Of String))
                                scelta = p.Combo2.Text
                                p.Button11.PerformClick()
                                ps = UltimoPDF & ".ps"
                                scritto = IO.File.GetLastWriteTime(ps)
                                Threading.Thread.Sleep(1100)
                                p.Button10.PerformClick()
                                p.Button8.PerformClick()
                            End Sub, pdf)
        Assert.Empty(messaggi)
        Assert.Equal(PrinterSettings.InstalledPrinters.Cast(Of String).Where(Function(n) Not n.Contains(StampanteDW)), stampanti)
        Assert.Equal(New PrinterSettings().PrinterName, scelta)
        ' The export's file stays as the export wrote it, and the printer has the export's copy
        ' and the print.
        Assert.Equal(scritto, IO.File.GetLastWriteTime(ps))
        Assert.Equal(2, Stampati(inizio, "2.222", 2).Count)
        Assert.Equal(1, Pagine(pdf))
    End Sub

    ' Zoom: the list, and the mouse on the preview (right button smaller, left larger).
    <Fact>
    Sub Zoom_follows_the_list_and_the_mouse_buttons()
        Polizze(2)
        Dim zoom As New List(Of Double)
        Dim messaggi = Apri(Sub(p)
                                zoom.Add(p.PrintPreviewControl1.Zoom)
                                p.Combo1.SelectedItem = "50%"
                                zoom.Add(p.PrintPreviewControl1.Zoom)
                                Dim clic = Sub(b As MouseButtons) GetType(Control).GetMethod("OnMouseDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(p.PrintPreviewControl1, {New MouseEventArgs(b, 1, 10, 10, 0)})
                                clic(MouseButtons.Right)
                                zoom.Add(p.PrintPreviewControl1.Zoom)
                                clic(MouseButtons.Right)
                                zoom.Add(p.PrintPreviewControl1.Zoom)
                                clic(MouseButtons.Left)
                                zoom.Add(p.PrintPreviewControl1.Zoom)
                                p.Button8.PerformClick()
                            End Sub)
        Assert.Empty(messaggi)
        Assert.Equal({1.25, 0.5, 0.25, 0.25, 0.5}, zoom)
    End Sub

    ' The mouse wheel: a notch down scrolls the preview by one screen, a notch up back. The
    ' message is given as a 64-bit Windows process gets it (0x00000000FF880000 for -120).
    <Fact>
    Sub The_mouse_wheel_scrolls_the_preview_by_a_screen()
        Polizze(2)
        Dim posizioni As New List(Of Integer)
        Dim schermo As Integer
        Dim messaggi = Apri(Sub(p)
                                p.Combo1.SelectedItem = "200%"
                                p.PrintPreviewControl1.Refresh()
                                Dim barra = CType(GetType(PrintPreviewControl).GetField("vbar", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(p.PrintPreviewControl1), ScrollBar)
                                schermo = barra.LargeChange
                                Dim rotella = Sub(w As Long)
                                                  Dim m = Message.Create(p.Handle, &H20A, New IntPtr(w), IntPtr.Zero)
                                                  GetType(PrintForm).GetMethod("WndProc", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(p, {m})
                                                  posizioni.Add(barra.Value)
                                              End Sub
                                posizioni.Add(barra.Value)
                                rotella(&HFF880000L)
                                rotella(&HFF880000L)
                                rotella(&H780000L)
                                p.Button8.PerformClick()
                            End Sub)
        Assert.Empty(messaggi)
        Assert.True(schermo > 0)
        Assert.Equal({0, schermo, 2 * schermo, schermo}, posizioni)
    End Sub

    ' Esc closes the window as Fine does.
    <Fact>
    Sub Esc_closes_the_preview()
        Polizze(2)
        ' A window Esc leaves open is noted by Apri as "ancora aperta".
        Dim messaggi = Apri(Sub(p) GetType(Form).GetMethod("ProcessDialogKey", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(p, {Keys.Escape}))
        Assert.Empty(messaggi)
    End Sub

    ' ---- the paging rules

    ' 12 months fit one page; Stampa of a second page comes only with the 24 months.
    <Fact>
    Sub Cash_flow_12_months_is_one_page()
        CashFlow(13)
        Dim etichetta As String = ""
        Dim messaggi = Apri(Sub(p)
                                etichetta = p.Label1.Text
                                p.Button5.PerformClick()
                                etichetta &= " / " & p.Label1.Text & " / " & p.PrintPreviewControl1.StartPage
                                p.Button8.PerformClick()
                            End Sub)
        Assert.Empty(messaggi)
        Assert.Equal("Pagina 1 di 1 / Pagina 1 di 1 / 0", etichetta)
    End Sub

    ' Policies past the page's end go on to the next page from the first row not printed; the
    ' total is printed once, under the last row. 60 rows, 30 of each policy: 41 and 19.
    <Fact>
    Sub Policies_run_on_to_a_second_page_with_the_total_at_its_end()
        Polizze(Enumerable.Range(1, 60).Select(Function(k) If(k Mod 2 = 0, 2, 4)).ToArray())
        Dim pdf = Nuovo("polizze60.pdf")
        Dim etichette As New List(Of String)
        Dim messaggi = Apri(Sub(p)
                                etichette.Add(p.Label1.Text)
                                p.Button11.PerformClick()
                                p.Button6.PerformClick()
                                etichette.Add(p.Label1.Text)
                                p.Button8.PerformClick()
                            End Sub, pdf)
        Assert.Empty(messaggi)
        Assert.Equal({"Pagina 1 di 2", "Pagina 2 di 2"}, etichette)
        Dim righe = Function(t As String) t.Split(ChrW(10)).Count(Function(r) r.Contains("Assicurazioni Mediterranea"))
        Dim pagina1 = Testo(pdf, 1)
        Dim pagina2 = Testo(pdf, 2)
        Assert.Equal(41, righe(pagina1))
        Assert.Equal(19, righe(pagina2))
        Assert.DoesNotContain("Totale premi", pagina1)
        Assert.Matches("Totale premi +141.000,00", pagina2)
    End Sub

    ' After a printout the preview is on page 1, as its label says, and the buttons go on from
    ' there.
    <Fact>
    Sub After_a_printout_preview_and_label_agree_on_page_1()
        CashFlow(27)
        Dim viste As New List(Of String)
        Dim messaggi = Apri(Sub(p)
                                p.Button5.PerformClick()
                                p.Button10.PerformClick()
                                viste.Add(p.Label1.Text & " / " & p.PrintPreviewControl1.StartPage)
                                p.Button5.PerformClick()
                                viste.Add(p.Label1.Text & " / " & p.PrintPreviewControl1.StartPage)
                                p.Button8.PerformClick()
                            End Sub)
        Assert.Empty(messaggi)
        Assert.Equal({"Pagina 1 di 2 / 0", "Pagina 2 di 2 / 1"}, viste)
    End Sub

    ' Vai a pagina: a page past the last one, however large, shows the last one; a negative page
    ' leaves the page as it is. Each number goes in the InputBox that Button4 opens.
    <Fact>
    Sub Vai_a_pagina_keeps_to_the_pages_there_are()
        CashFlow(27)
        Dim numeri As New Queue(Of String)({"-1", "9", "1", "99999"})
        Dim numero As String = Nothing
        Dim viste As New List(Of String)
        Dim messaggi = ComeUtente(
            Sub() Forms.PrintForm.ShowDialog(),
            Sub(f)
                Dim p = TryCast(f, PrintForm)
                If p Is Nothing Then
                    Controlli(f).OfType(Of TextBox)().First().Text = numero
                    Controlli(f).OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
                ElseIf numero IsNot Nothing OrElse Not p.Label1.Text.StartsWith("Pagina") Then
                ElseIf numeri.Count = 0 Then
                    p.Button8.PerformClick()
                Else
                    numero = numeri.Dequeue()
                    Try
                        p.Button4.PerformClick()
                        viste.Add(p.Label1.Text & " / " & p.PrintPreviewControl1.StartPage)
                    Catch ex As Exception
                        viste.Add(ex.GetType().Name)
                    End Try
                    numero = Nothing
                End If
            End Sub)
        Forms.PrintForm.Close()
        Assert.Empty(messaggi)
        Assert.Equal({"Pagina 1 di 2 / 0", "Pagina 2 di 2 / 1", "Pagina 1 di 2 / 0", "Pagina 2 di 2 / 1"}, viste)
    End Sub

    ' ---- error path

    ' A PDF export whose report fails stops with the report's error (it used to retry for ever
    ' with the next file name).
    <Fact>
    Sub A_failing_PDF_export_stops_with_its_error()
        Polizze(2)
        Dim errore As Exception = Nothing
        Dim messaggi = Apri(Sub(p)
                                Forms.Frm_Scadenze.ListView1.Items(0).SubItems(1).Text = "x"
                                Try
                                    p.Button11.PerformClick()
                                Catch ex As Exception
                                    errore = ex
                                End Try
                                p.Button8.PerformClick()
                            End Sub)
        Assert.Empty(messaggi)
        Assert.NotNull(errore)
        Assert.IsNotType(Of IO.IOException)(errore)
    End Sub
End Class
