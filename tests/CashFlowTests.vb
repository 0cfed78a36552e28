' Cashflow > CashFlow (FrmCashFlow, FrmInputGrd2): each job run through the form's own code on the
' demo extraction of 02/04/2026 09:30 (2026, January-March closed) and on the archived one of
' 03/03/2026, with the figures worked out by hand from db/2_XX_ForeCash_data.sql. Grid rows in the
' Cagliari layout: 2 Distributori, 4 Locazioni, 13 Salari, 16 F24, 26 Fornitori, 36 flow of the month,
' 38 progressive flow, 40 intragroup loans, 42 bank balances, 43 credit lines, 45 availability,
' 49 the check of the bank balances.
Imports System.Reflection
Imports BaiqiSoft.GridControl
Imports System.Drawing

Public Class CashFlowTests

    Private ReadOnly f As FrmCashFlow

    Public Sub New()
        AvviaProgramma()
        If Not frm_CashFlow_attivo Then Forms.FrmMDI.ToolStripMenuItem4.PerformClick()
        f = Forms.FrmCashFlow
    End Sub

    ' ------------------------------------------------------------------ helpers

    ' Rielabora for a company ("" = the group), as the user picks it in the Azienda combo.
    Private Sub Rielabora(Optional ByVal azienda As String = "")
        f.ComboBox1.SelectedValue = azienda
        f.Button1.PerformClick()
    End Sub

    Private Function Riga(ByVal r As Integer, ByVal dal As Integer, ByVal al As Integer) As String
        Dim celle As New List(Of String)
        For c = dal To al
            celle.Add(f.Grd1.Cell(r, c).Text)
        Next
        Return String.Join("|", celle)
    End Function

    ' A private handler of the form, called as its control would call it.
    Private Sub Gestore(ByVal nome As String, ByVal sender As Object, ByVal e As EventArgs)
        Chiama(f, nome, sender, e)
    End Sub

    ' A double-click on a control; on a grid, on cell (r, c), which becomes the current one first.
    Private Shared Sub DoppioClic(ByVal ctl As Control, Optional ByVal r As Integer = -1, Optional ByVal c As Integer = -1)
        If TypeOf ctl Is MstGrid Then
            CType(ctl, MstGrid).CurrentRowIndex = r
            CType(ctl, MstGrid).CurrentColIndex = c
        End If
        GetType(Control).GetMethod("OnDoubleClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(ctl, {EventArgs.Empty})
    End Sub

    ' Sum of a column of the drill-down list (column 0 is the list's blank one, field n is column n+1).
    Private Function Somma(ByVal colonna As Integer) As Double
        Return f.ListView1.Items.Cast(Of ListViewItem)().Sum(Function(i) CDbl(i.SubItems(colonna).Text))
    End Function

    ' The newest workbook the Excel stand-in wrote to the temp folder after a moment.
    Private Shared Function UltimoExcel(ByVal dopo As Date) As String
        Return IO.Directory.GetFiles(IO.Path.GetTempPath(), "*.xlsx").
            Where(Function(x) IO.File.GetLastWriteTime(x) >= dopo).OrderBy(Function(x) IO.File.GetLastWriteTime(x)).LastOrDefault()
    End Function

    ' ------------------------------------------------------------------ Rielabora

    <Fact>
    Sub Rielabora_for_the_group_fills_the_months_from_the_journal_and_the_forecast()
        Rielabora()
        Assert.Equal("02/04/2026 09:30:00", f.Label4.Text)
        ' Distributori: journal IE + US in January-March (query 7); April = budget 10.000 + 22% VAT
        ' + open items 6.100 and 12.200; May/October US budget, June IE budget + the 2.000 advance.
        Assert.Equal("30.000|30.000|33.000|30.500|20.000|14.200|||12.200|20.000||", Riga(2, 1, 12))
        ' F24: May month-end taxes -2.500 + VAT -1.200 +300 (the group is in debt), June VAT -800.
        Assert.Equal("||||(3.400)|(800)||||||", Riga(16, 1, 12))
        ' Fornitori: journal -4.000 and the fictitious -1.000 in March, the April month-end entry, the
        ' May open item (the blocked June one is left out).
        Assert.Equal("0|(2.500)|(5.000)|(1.000)|(2.440)|||||||", Riga(26, 1, 12))
        Assert.Equal("0|5.000|0|||||||||", Riga(40, 1, 12))
    End Sub

    <Fact>
    Sub Rielabora_for_one_company_takes_only_its_figures()
        Try
            Rielabora("IE")
            Assert.Equal("10.000|12.000|11.000|18.300||14.200|||12.200|||", Riga(2, 1, 12))
            Assert.Equal("50.000|54.500|56.450|68.750", Riga(42, 1, 4))
            Assert.Equal("20.000", f.Grd1.Cell(43, 1).Text)
            Assert.Equal("Sdo disponibile 1/1:  65.000", f.Grd1.Cell(41, 0).Text)
            ' Its bank fee of 31/3 (-50) has no grid row: the check row shows it.
            Assert.Equal("0|0|50", Riga(49, 1, 3))
        Finally
            Rielabora()
        End Try
    End Sub

    <Fact>
    Sub Row_totals_add_receipts_payments_and_the_months()
        Rielabora()
        Assert.Equal("31.500|31.500|34.500|32.000|21.500|15.700|0|0|12.200|20.000|0|0|198.900", Riga(1, 1, 13))
        Assert.Equal("(13.000)|(15.500)|(18.000)|(14.000)|(10.840)|(5.800)|(8.000)|0|0|0|0|0|(85.140)", Riga(12, 1, 13))
        Assert.Equal("189.900", f.Grd1.Cell(2, 13).Text)
        Assert.Equal("(70.000)", f.Grd1.Cell(13, 13).Text)
        ' The extra entries: rows and columns.
        Assert.Equal("5.000", f.Grd2.Cell(9, 5).Text)
        Assert.Equal("(3.000)", f.Grd2.Cell(2, 13).Text)
        Assert.Equal("2.000", f.Grd2.Cell(9, 13).Text)
    End Sub

    <Fact>
    Sub Progressive_flow_runs_the_monthly_flow_up_to_the_year_end()
        Rielabora()
        Assert.Equal("18.500|16.000|16.500|18.000|10.660|9.900|(8.000)|0|12.200|20.000|0|0", Riga(36, 1, 12))
        Assert.Equal("18.500|34.500|51.000|69.000|79.660|89.560|81.560|81.560|93.760|113.760|113.760|113.760|113.760", Riga(38, 1, 13))
    End Sub

    <Fact>
    Sub Bank_balances_come_from_the_closed_months_and_are_carried_forward_by_the_flow()
        Rielabora()
        ' January-March: month-end balances of the three banks; then March + the flow of each month.
        Assert.Equal("140.000|161.000|178.450|196.450|207.110|217.010|209.010|209.010|221.210|241.210|241.210|241.210", Riga(42, 1, 12))
        ' 1/1 balance 121.500 + the December credit lines 50.000 of 2025.
        Assert.Equal("Sdo disponibile 1/1:  171.500", f.Grd1.Cell(41, 0).Text)
        Assert.Equal("Sdo c/c all'1/1:  121.500", Saldo_Banche_1_1)
        ' Check row: balance before + flow + intragroup loans - balance. March is off by the IE bank
        ' fee (-50, no grid row) and the fictitious -1.000 that is no bank movement.
        Assert.Equal("0|0|(950)|0", Riga(49, 1, 4))
    End Sub

    <Fact>
    Sub Opening_availability_counts_a_bank_balance_equal_to_the_credit_line()
        ' PB: bank 8.500 at 31/12/2025; here also a credit line of 8.500 in December 2025.
        Db.Execute("Insert INTO AA_Fidi (Azienda, PdC, Dicembre, Anno) Values ('PB', 'AC0408010003', 8500, 2025)")
        Try
            Rielabora("PB")
            Assert.Equal("Sdo disponibile 1/1:  17.000", f.Grd1.Cell(41, 0).Text)
        Finally
            Db.Execute("Delete FROM AA_Fidi where Azienda = 'PB'")
            Rielabora()
        End Try
    End Sub

    <Fact>
    Sub Credit_lines_of_the_extraction_add_to_the_bank_balance()
        Rielabora()
        Assert.Equal("50.000|50.000|50.000|50.000", Riga(43, 1, 4))
        Assert.Equal("0|0|0|0", Riga(44, 1, 4))
        Assert.Equal("190.000|211.000|228.450|246.450", Riga(45, 1, 4))
        ' The lines behind the figure.
        DoppioClic(f.Grd1, 43, 2)
        Assert.Equal({"IE", "US"}, f.ListView1.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(1).Text))
        Assert.Equal(50000, Somma(4))
        f.CmdRinuncia.PerformClick()
    End Sub

    <Fact>
    Sub A_budget_line_added_by_the_revision_counts_in_its_month()
        ' A line with no original budget (Importo 0), 500 after the revision, in August.
        Db.Execute("Insert INTO XX_BCORettificato_New (Azienda, NProg, IdMov, PdC, Commessa, Gruppo, Riga, AnnoFin, MeseFin, MeseComp, Importo, NuovoImporto, PercIVA, FixDate) Values ('PB', 9, 0, 'RV0102010001', 'PB-001', 'LOCAZIONI', 4, 2026, 8, 8, 0, 500, 0, '2026-04-02 09:30:00')")
        Try
            Rielabora()
            Assert.Equal("500", f.Grd1.Cell(4, 8).Text)
        Finally
            Db.Execute("Delete FROM XX_BCORettificato_New where Azienda = 'PB' and NProg = 9")
            Rielabora()
        End Try
    End Sub

    ' ------------------------------------------------------------------ views

    <Fact>
    Sub Thousands_view_shows_grid_and_extras_in_thousands()
        Rielabora()
        Try
            f.CheckBox2.Checked = True
            Assert.Equal("30,0|30,0|33,0|30,5|20,0|14,2", Riga(2, 1, 6))
            Assert.Equal("140,0|161,0", Riga(42, 1, 2))
            Assert.Equal("50,0", f.Grd1.Cell(43, 5).Text)
            Assert.Equal("0,0|0,0", Riga(49, 1, 2))
            ' 161,0 + 16,5 - 178,5 as shown.
            Assert.Equal("(1,0)", f.Grd1.Cell(49, 3).Text)
            Assert.Equal("5,0", f.Grd2.Cell(1, 5).Text)
            Assert.Equal("(3,0)", f.Grd2.Cell(9, 7).Text)
            Assert.False(f.Grd2.Editable)
        Finally
            f.CheckBox2.Checked = False
        End Try
        Assert.Equal("5.000", f.Grd2.Cell(1, 5).Text)
        Assert.True(f.Grd2.Editable)
        ' The extras kept as they were.
        Assert.Equal(5000, CDbl(Valore("Select Mese05 from XX_PrevisionaliExtra where Id = 1")))
    End Sub

    <Fact>
    Sub Twelve_months_are_the_view_of_this_site_and_twentyfour_add_the_next_year()
        Rielabora()
        Assert.True(f.RadioButton1.Checked)
        Assert.False(f.RadioButton2.Visible)
        Assert.Equal(14, f.Grd1.ColCount)
        Assert.Equal("Totali", f.Grd1.Cell(0, 13).Text)
        Try
            f.RadioButton2.Checked = True
            Gestore("RadioButton2_Click", f.RadioButton2, EventArgs.Empty)
            Rielabora()
            Assert.Equal(28, f.Grd1.ColCount)
            Assert.Equal("GEN +1", f.Grd1.Cell(0, 13).Text)
            ' 2027: IE budget in January, US salaries in February, the open item due 31/1/2027.
            Assert.Equal("10.000|", Riga(2, 13, 14))
            Assert.Equal("|(8.000)", Riga(13, 13, 14))
            Assert.Equal("(3.660)|", Riga(26, 13, 14))
            ' Totali of the two years, "A finire" and their sum.
            Assert.Equal("199.900|50.000|249.900", Riga(2, 25, 27))
            Assert.Equal("50.000", f.Grd1.Cell(43, 24).Text)
            Assert.Equal("2.000", f.Grd2.Cell(9, 25).Text)
            ' The progressive flow: "A finire" adds its flow, Tot.Gen. carries it on.
            Assert.Equal("112.100|142.100|142.100", Riga(38, 25, 27))
            DoppioClic(f.Grd1, 2, 13)
            Assert.Equal(10000, Somma(8))
            f.CmdRinuncia.PerformClick()
            ' The next year's credit lines are December's.
            DoppioClic(f.Grd1, 43, 13)
            Assert.Equal(50000, Somma(4))
            f.CmdRinuncia.PerformClick()
            ' A 2027 budget line with VAT is grossed up as this year's are, in its list too.
            Db.Execute("Update XX_BCORettificato_New Set PercIVA = 22 where Azienda = 'IE' and NProg = 7")
            Rielabora()
            Assert.Equal("12.200", f.Grd1.Cell(2, 13).Text)
            DoppioClic(f.Grd1, 2, 13)
            Assert.Equal(12200, Somma(8))
            f.CmdRinuncia.PerformClick()
        Finally
            Db.Execute("Update XX_BCORettificato_New Set PercIVA = 0 where Azienda = 'IE' and NProg = 7")
            f.RadioButton1.Checked = True
            Gestore("RadioButton1_Click", f.RadioButton1, EventArgs.Empty)
            Rielabora()
        End Try
        Assert.Equal(14, f.Grd1.ColCount)
        Assert.Equal("Totali", f.Grd1.Cell(0, 13).Text)
    End Sub

    <Fact>
    Sub An_archived_extraction_is_chosen_shown_and_left()
        Try
            f.RadioButton4.PerformClick()
            Assert.Equal({"03/03/2026 09:30:00 - Chiusura febbraio 2026"}, f.ComboBox6.Items.Cast(Of Object)().Select(Function(x) CStr(x)))
            f.ComboBox6.SelectedIndex = 0
            Assert.Equal("ZZ_", PFile)
            Assert.Equal(2, UltimoMeseAct)
            ' The flow, credit line and availability rows of this layout keep their colours; the
            ' payment rows at the Milano positions take none.
            Assert.Equal(Color.LightGray, f.Grd1.Row(36).BackColor)
            Assert.Equal(Color.LightCyan, f.Grd1.Row(45).BackColor)
            Assert.NotEqual(Color.LightGray, f.Grd1.Row(26).BackColor)
            Assert.NotEqual(Color.LightCyan, f.Grd1.Row(35).BackColor)
            Rielabora()
            ' January-February closed; March, the next month, has nothing due.
            Assert.Equal("30.000|30.000||30.500", Riga(2, 1, 4))
            Assert.Equal("140.000|161.000|161.000|179.000", Riga(42, 1, 4))
            ' Its journal is of 2026: the row labels since 2021.
            Assert.Equal("Rimborsi verso banche", f.Grd1.Cell(22, 0).Text)
        Finally
            f.RadioButton3.PerformClick()
        End Try
        Assert.Equal("02/04/2026 09:30:00", f.Label4.Text)
        Assert.Equal("XX_", PFile)
        Assert.Equal(3, UltimoMeseAct)
        Rielabora()
        Assert.Equal("178.450", f.Grd1.Cell(42, 3).Text)
    End Sub

    <Fact>
    Sub An_archived_extraction_with_no_period_keeps_the_periods_in_use()
        Db.Execute("Insert INTO ZZ_Actual (Azienda, Riga, AnnoFin, MeseFin, Importo, FixDate) Values ('IE', 2, 2026, 1, 100, '2026-02-02 09:30:00')")
        Try
            f.RadioButton4.PerformClick()
            f.ComboBox6.SelectedIndex = 0
            Assert.Equal("02/02/2026 09:30:00 - ", f.Label4.Text)
            Assert.Equal("ZZ_", PFile)
            Assert.Equal(3, UltimoMeseAct)
        Finally
            Db.Execute("Delete FROM ZZ_Actual where FixDate = '2026-02-02 09:30:00'")
            f.RadioButton3.PerformClick()
        End Try
    End Sub

    <Fact>
    Sub The_current_extraction_chosen_when_there_is_none_yet()
        Db.BeginTrans()
        Try
            Db.Execute("Delete FROM XX_SaldiBancaMese")
            f.RadioButton3.PerformClick()
            Assert.Equal("02/04/2026 09:30:00", f.Label4.Text)
            Assert.Equal("XX_", PFile)
        Finally
            Db.RollbackTrans()
        End Try
    End Sub

    <Fact>
    Sub An_archived_January_extraction_adds_its_own_month_end_entries_to_the_bank_balance()
        Db.Execute("Insert INTO ZZ_RegFineMese (Azienda, PrevistoSaldo, Importo, Riga, FixDate) Values ('IE', 202601, -700, 26, '2026-03-03 09:30:00')")
        Try
            f.RadioButton4.PerformClick()
            f.ComboBox6.SelectedIndex = 0
            UltimoMeseAct = 0 : MeseCorrente = 1
            Rielabora()
            ' January's balance and the -700 expected by the month end.
            Assert.Equal("139.300", f.Grd1.Cell(42, 1).Text)
        Finally
            Db.Execute("Delete FROM ZZ_RegFineMese where PrevistoSaldo = 202601")
            f.RadioButton3.PerformClick()
            Rielabora()
        End Try
    End Sub

    ' ------------------------------------------------------------------ drill-down

    <Fact>
    Sub Each_drill_down_list_adds_up_to_the_figure_double_clicked()
        Rielabora()
        ' (row, column, list column of the amount): closed month, next month, later months, Totali,
        ' intragroup loans, bank balances.
        For Each x In {(2, 1, 7), (26, 3, 7), (2, 4, 8), (26, 4, 8), (2, 6, 8), (16, 5, 8), (2, 13, 8), (16, 13, 8), (40, 2, 7), (42, 3, 4)}
            Dim atteso = CDbl(f.Grd1.Cell(x.Item1, x.Item2).Text)
            DoppioClic(f.Grd1, x.Item1, x.Item2)
            Assert.True(f.GroupBox2.Visible)
            Assert.False(f.GroupBox1.Visible)
            Assert.Equal(atteso, Somma(x.Item3))
            f.CmdRinuncia.PerformClick()
            Assert.True(f.GroupBox1.Visible)
        Next
        ' Totali lists the journal of the closed months too.
        DoppioClic(f.Grd1, 2, 13)
        Assert.Equal(6, f.ListView1.Items.Cast(Of ListViewItem)().Count(Function(i) i.SubItems(14).Text = "Primanota"))
        ' Esc goes back as well.
        GetType(Control).GetMethod("OnKeyPress", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f, {New KeyPressEventArgs(ChrW(27))})
        Assert.False(f.GroupBox2.Visible)
        Assert.True(f.GroupBox1.Visible)
    End Sub

    <Fact>
    Sub Drill_down_on_the_next_month_when_the_journal_lags_or_is_not_there_yet()
        Try
            ' Mid-April, March closed: April holds the month-end entries and April's journal.
            UltimoMeseAct = 3 : MeseCorrente = 4
            Rielabora()
            Assert.Equal("(1.000)", f.Grd1.Cell(26, 4).Text)
            DoppioClic(f.Grd1, 26, 4)
            Assert.Equal(-1000, Somma(7))
            f.CmdRinuncia.PerformClick()
            ' January with nothing closed yet: January's journal.
            UltimoMeseAct = 0 : MeseCorrente = 1
            Rielabora()
            Assert.Equal("30.000", f.Grd1.Cell(2, 1).Text)
            DoppioClic(f.Grd1, 2, 1)
            Assert.Equal(30000, Somma(7))
            f.CmdRinuncia.PerformClick()
        Finally
            UltimoMeseAct = 3 : MeseCorrente = 3
            Rielabora()
        End Try
    End Sub

    <Fact>
    Sub The_drill_down_list_goes_to_Excel()
        Rielabora()
        DoppioClic(f.Grd1, 42, 3)
        Dim inizio = Now.AddSeconds(-1)
        f.Button2.PerformClick()
        f.CmdRinuncia.PerformClick()
        Using wb As New ClosedXML.Excel.XLWorkbook(UltimoExcel(inizio))
            Dim ws = wb.Worksheet(1)
            Assert.Equal("Saldo", ws.Cell(1, 4).GetString())
            Assert.Equal("IE", ws.Cell(2, 1).GetString())
            Assert.Equal(178450, ws.Cell(2, 4).GetDouble() + ws.Cell(3, 4).GetDouble() + ws.Cell(4, 4).GetDouble())
            Assert.True(ws.Cell(5, 1).IsEmpty())
        End Using
    End Sub

    <Fact>
    Sub A_bank_entry_moved_to_another_row_from_the_list()
        Rielabora()
        Try
            ' An open item of US is no journal entry: nothing to move.
            DoppioClic(f.Grd1, 2, 4)
            f.ListView1.Items.Cast(Of ListViewItem)().Single(Function(i) i.SubItems(1).Text = "US").Selected = True
            Dim aperte As New List(Of String)
            Assert.Empty(ComeUtente(Sub() DoppioClic(f.ListView1), Sub(x) aperte.Add(x.Text)))
            Assert.DoesNotContain("Riclassifica scrittura", aperte)
            f.CmdRinuncia.PerformClick()
            ' US (bank movements reclassified, BC = 1): its January receipt to row 3.
            DoppioClic(f.Grd1, 2, 1)
            Dim us = f.ListView1.Items.Cast(Of ListViewItem)().Single(Function(i) i.SubItems(1).Text = "US")
            us.Selected = True
            Dim messaggi = ComeUtente(Sub() DoppioClic(f.ListView1),
                Sub(x)
                    If x.Text <> "Riclassifica scrittura" Then Exit Sub
                    x.Controls.OfType(Of TextBox)().Single().Text = "3"
                    x.Controls.OfType(Of Button)().Single(Function(b) b.Text = "OK").PerformClick()
                End Sub)
            Assert.Empty(messaggi)
            Assert.Equal(3, CInt(Valore("Select Riga from XX_Actual where Azienda = 'US' and IdRec = 9001")))
            Assert.Equal(3, CInt(Valore("Select Riga from BC_MovimentiBanca where Id = 9001")))
            Assert.Equal("3", us.SubItems(12).Text)
            Assert.Equal("10.000", f.Grd1.Cell(2, 1).Text)
            Assert.Equal("20.000", f.Grd1.Cell(3, 1).Text)
        Finally
            f.CmdRinuncia.PerformClick()
            Db.Execute("Update XX_Actual Set Riga = 2 where Azienda = 'US' and IdRec = 9001")
            Db.Execute("Update BC_MovimentiBanca Set Riga = 2 where Id = 9001")
            Rielabora()
        End Try
    End Sub

    <Fact>
    Sub A_journal_entry_corrected_through_Mago_from_the_list()
        Rielabora()
        Try
            ' IE (BC = 0): its January salaries to row 14.
            DoppioClic(f.Grd1, 13, 1)
            Dim ie = f.ListView1.Items.Cast(Of ListViewItem)().Single(Function(i) i.SubItems(1).Text = "IE")
            ie.Selected = True
            Dim modo As Integer = -1
            ComeUtente(Sub() DoppioClic(f.ListView1),
                Sub(x)
                    Dim m = TryCast(x, Mago)
                    If m Is Nothing Then Exit Sub
                    modo = TipoCorrMAGO
                    m.TxtRiga.Text = "14"
                    m.CmdRegistra.PerformClick()
                End Sub)
            Assert.Equal(2, modo)
            Assert.Equal(1, TipoCorrMAGO)
            Assert.Equal(14, CInt(Valore("Select Riga from XX_Actual where Azienda = 'IE' and IdMov = 104")))
            Assert.Equal("14", ie.SubItems(12).Text)
            f.CmdRinuncia.PerformClick()
            Rielabora()
            Assert.Equal("(5.000)", f.Grd1.Cell(14, 1).Text)
        Finally
            Db.Execute("Update XX_Actual Set Riga = 13 where Azienda = 'IE' and IdMov = 104")
            Rielabora()
        End Try
    End Sub

    ' ------------------------------------------------------------------ extra entries, new items

    <Fact>
    Sub An_extra_amount_typed_is_totalled_and_saved()
        Rielabora()
        Try
            f.Grd2.Cell(3, 4).Text = "1200,00"
            Gestore("Grd2_AfterEdit", f.Grd2, New CellEventArgs(3, 4))
            Assert.Equal("1.200", f.Grd2.Cell(3, 4).Text)
            Assert.Equal("1.200", f.Grd2.Cell(9, 4).Text)
            Assert.Equal("1.200", f.Grd2.Cell(3, 13).Text)
            Assert.Equal("3.200", f.Grd2.Cell(9, 13).Text)
            Assert.Equal(1200, CDbl(Valore("Select Mese04 from XX_PrevisionaliExtra where Id = 3")))
            Assert.Equal(8, CInt(Valore("Select Count(*) from XX_PrevisionaliExtra where FixDate = '2026-04-02 09:30:00'")))
            ' Nothing written in the layout's blank row 37.
            Assert.Equal("", f.Grd1.Cell(37, 4).Text)
            ' A figure typed in the total row gives way to the total.
            f.Grd2.Cell(9, 4).Text = "999,00"
            Gestore("Grd2_AfterEdit", f.Grd2, New CellEventArgs(9, 4))
            Assert.Equal("1.200", f.Grd2.Cell(9, 4).Text)
            ' A cleared amount is saved as 0.
            f.Grd2.Cell(3, 4).Text = ""
            Assert.Empty(ComeUtente(Sub() Gestore("Grd2_AfterEdit", f.Grd2, New CellEventArgs(3, 4))))
            Assert.Equal(0, CDbl(Valore("Select Mese04 from XX_PrevisionaliExtra where Id = 3")))
        Finally
            f.Grd2.Cell(3, 4).Text = "0"
            Gestore("Grd2_AfterEdit", f.Grd2, New CellEventArgs(3, 4))
        End Try
        Assert.Equal(0, CDbl(Valore("Select Mese04 from XX_PrevisionaliExtra where Id = 3")))
    End Sub

    <Fact>
    Sub An_extra_cell_edited_through_the_input_window()
        Rielabora()
        Try
            ComeUtente(Sub() DoppioClic(f.Grd2, 4, 6),
                Sub(x)
                    Dim w = TryCast(x, FrmInputGrd2)
                    If w Is Nothing Then Exit Sub
                    w.TextBox1.Text = "2500"
                    w.CmdRegistra.PerformClick()
                End Sub)
            Assert.Equal(4, Grd2_Riga)
            Assert.Equal(6, Grd2_Colonna)
            Assert.Equal("2.500", f.Grd2.Cell(4, 6).Text)
            Assert.Equal("2.500", f.Grd2.Cell(9, 6).Text)
            Assert.Equal(2500, CDbl(Valore("Select Mese06 from XX_PrevisionaliExtra where Id = 4")))
            Rielabora()
            Assert.Equal("2.500", f.Grd2.Cell(4, 6).Text)
        Finally
            f.Grd2.Cell(4, 6).Text = "0"
            Gestore("Grd2_AfterEdit", f.Grd2, New CellEventArgs(4, 6))
        End Try
    End Sub

    <Fact>
    Sub A_new_forecast_item_inserted_from_the_list()
        Rielabora()
        Try
            DoppioClic(f.Grd1, 2, 5)
            f.CmdNuovaRiga.PerformClick()
            Assert.True(f.GroupBox4.Visible)
            f.ComboBoxAziende.Text = "IE"
            f.TextBoxImporto.Text = "1000"
            f.TextBoxDescrizione.Text = "Incasso previsto"
            f.CmdRegistra.PerformClick()
            Assert.Equal(1, CInt(Valore("Select Count(*) from XX_Partite where Azienda = 'IE' and Riga = 2 and Scadenza = '2026-05-01' and Importo = 1000 and Note = 'Incasso previsto' and FixDate = '2026-04-02 09:30:00' and Bloccata = 0")))
            Assert.Equal("21.000", f.Grd1.Cell(2, 5).Text)
            Assert.Contains(f.ListView1.Items.Cast(Of ListViewItem)(), Function(i) i.SubItems(5).Text = "Incasso previsto")
            Assert.Equal(21000, Somma(8))
            ' In the thousands view the cell grows by the amount in thousands.
            f.CmdRinuncia.PerformClick()
            f.CheckBox2.Checked = True
            DoppioClic(f.Grd1, 2, 6)
            f.CmdNuovaRiga.PerformClick()
            f.TextBoxImporto.Text = "500"
            f.CmdRegistra.PerformClick()
            Assert.Equal("14,7", f.Grd1.Cell(2, 6).Text)
        Finally
            f.CheckBox2.Checked = False
            f.CmdRinuncia.PerformClick()
            Db.Execute("Delete FROM XX_Partite where Note = 'Incasso previsto'")
            Rielabora()
        End Try
    End Sub

    ' ------------------------------------------------------------------ Excel, print, end

    <Fact>
    Sub The_grid_goes_to_Excel_with_its_sums_as_Italian_formulas()
        Rielabora()
        Dim inizio = Now.AddSeconds(-1)
        f.CmdExcel.PerformClick()
        Using wb As New ClosedXML.Excel.XLWorkbook(UltimoExcel(inizio))
            Dim ws = wb.Worksheet("CashFlow")
            Assert.Equal("CAGLIARI", ws.Cell(2, 1).GetString())
            Assert.Equal("Gennaio", ws.Cell(5, 2).GetString())
            ' Grid row r is sheet row r + 5, grid column c sheet column c + 1.
            Assert.Equal(30000, ws.Cell(7, 2).GetDouble())
            Assert.Equal("Distributori c/acconto e saldo", ws.Cell(7, 1).GetString())
            ' Entrate, Uscite, the flow and its progressive, the totals column: formulas giving the
            ' grid's figures.
            Assert.Equal("SUM(B7:B16)", ws.Cell(6, 2).FormulaA1)
            Assert.Equal(31500, ws.Cell(6, 2).GetDouble())
            Assert.Equal(-18000, ws.Cell(17, 4).GetDouble())
            Assert.Equal(16500, ws.Cell(41, 4).GetDouble())
            Assert.Equal(51000, ws.Cell(43, 4).GetDouble())
            Assert.Equal(113760, ws.Cell(43, 14).GetDouble())
            Assert.Equal(189900, ws.Cell(7, 14).GetDouble())
            Assert.Equal(2000, ws.Cell(64, 14).GetDouble())
            Assert.Equal("#,##0.0;(#,##0.0)", ws.Cell(7, 2).Style.NumberFormat.Format)
            Assert.Equal(Color.Red.ToArgb(), ws.Cell(18, 2).Style.Font.FontColor.Color.ToArgb())
            Assert.True(ws.IsProtected)
        End Using
    End Sub

    ' The preview of PrintForm, and the pages it makes: the 12 months on one, the 24 months on two.
    Private Function Anteprima() As Integer
        Dim pagine As Integer = -1, titolo As String = ""
        ComeUtente(Sub() f.CmdStampa.PerformClick(),
            Sub(x)
                Dim p = TryCast(x, PrintForm)
                If p Is Nothing Then Exit Sub
                titolo = p.PrintPreviewControl1.Document.DocumentName
                Dim pagina As New System.Drawing.Printing.PreviewPrintController
                p.PrintPreviewControl1.Document.PrintController = pagina
                p.PrintPreviewControl1.Document.Print()
                pagine = pagina.GetPreviewPageInfo().Length
                p.Close()
            End Sub)
        Assert.Equal(1, TipoStampa)
        Assert.Equal("Stampa Cashflow (FORECASH)", titolo)
        Return pagine
    End Function

    <Fact>
    Sub Stampa_previews_the_grid_on_one_page_or_two()
        Rielabora()
        Assert.Equal(1, Anteprima())
        Try
            f.RadioButton2.Checked = True
            Gestore("RadioButton2_Click", f.RadioButton2, EventArgs.Empty)
            Rielabora()
            Assert.Equal(2, Anteprima())
        Finally
            f.RadioButton1.Checked = True
            Gestore("RadioButton1_Click", f.RadioButton1, EventArgs.Empty)
            Rielabora()
        End Try
    End Sub

    <Fact>
    Sub Fine_closes_the_window_saving_the_extras()
        Rielabora()
        Db.Execute("Delete FROM XX_PrevisionaliExtra")
        f.CmdFine.PerformClick()
        Assert.False(frm_CashFlow_attivo)
        Assert.False(f.Visible)
        Assert.Equal(8, CInt(Valore("Select Count(*) from XX_PrevisionaliExtra where FixDate = '2026-04-02 09:30:00'")))
        Assert.Equal(-3000, CDbl(Valore("Select Mese07 from XX_PrevisionaliExtra where Id = 2")))
        Assert.Equal("Rimborso finanziamento soci", CStr(Valore("Select Descrizione from XX_PrevisionaliExtra where Id = 2")))
        ' It opens again.
        Forms.FrmMDI.ToolStripMenuItem4.PerformClick()
        Assert.True(Forms.FrmCashFlow.Visible)
        Assert.Equal("2.000", Forms.FrmCashFlow.Grd2.Cell(9, 13).Text)
    End Sub

    <Fact>
    Sub Fine_keeps_the_window_open_when_the_extras_cannot_be_saved()
        Rielabora()
        Db.Execute("Rename Table XX_PrevisionaliExtra To XX_PrevisionaliExtra_Ferma")
        Try
            Assert.Single(ComeUtente(Sub() f.CmdFine.PerformClick()))
            Assert.True(f.Visible)
            Assert.True(frm_CashFlow_attivo)
        Finally
            Db.Execute("Rename Table XX_PrevisionaliExtra_Ferma To XX_PrevisionaliExtra")
        End Try
        Assert.Equal("5.000", f.Grd2.Cell(1, 5).Text)
    End Sub
End Class
