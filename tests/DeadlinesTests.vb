' Contract deadlines: the calendar (Frm_Scadenziario), the contract list and card (Frm_Scadenze) with
' its attachments, treasury notes, prints and summaries, and the daily deadline check with its mails
' (Frm_ControlloScadenze), on the demo contracts 1-6.
Imports System.IO
Imports System.Reflection

Public Class DeadlinesTests

    Public Sub New()
        Collega()
        ScadenzeReadOnly = False
        ScadenzeArea = ""
        ScadenzeDaCalendario = False
    End Sub

    ' ------------------------------------------------------------------------------------ helpers

    ' Ambiente.ComeUtente: a message box is answered with the button named risposta ("Yes" or
    ' "No") and its text kept; any other window on top goes to finestra, which fills it in and
    ' presses its buttons.
    Private Function Utente(ByVal azione As Action, Optional ByVal finestra As Action(Of Form) = Nothing, Optional ByVal risposta As String = "Yes") As List(Of String)
        Return ComeUtente(azione, finestra, risposta = "Yes")
    End Function

    ' The file dialogs (Mono's own form): the file name typed in and Open / Save pressed; the
    ' InputBox: the text typed in and OK pressed. True when w was one of them.
    Private Function Dialogo(ByVal w As Form, ByVal file As String, ByVal testo As String) As Boolean
        If w.GetType().Name = "DialogForm" Then
            ScegliFile(w, file)
            Return True
        ElseIf w.GetType() Is GetType(Form) AndAlso Controlli(w).OfType(Of TextBox)().Count = 1 Then
            Controlli(w).OfType(Of TextBox)().First().Text = testo
            Controlli(w).OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
            Return True
        End If
        Return False
    End Function

    ' The viewer started on a file: the process, other than xdg-open, whose arguments name it
    ' (waited for up to 10 s); Nothing if none.
    Private Function Visore(ByVal file As String) As Process
        Dim fine = Now.AddSeconds(10)
        Do
            For Each p In Process.GetProcesses()
                Dim argomenti = ""
                Try
                    argomenti = System.IO.File.ReadAllText("/proc/" & p.Id & "/cmdline")
                Catch ex As IOException
                End Try
                If argomenti.Split(ChrW(0)).Contains(file) AndAlso Not argomenti.Contains("xdg-open") Then Return p
            Next
            Threading.Thread.Sleep(200)
        Loop While Now < fine
        Return Nothing
    End Function

    ' The Ids (first field) of the rows a list shows, in order.
    Private Function Codici(ByVal lv As ListView, Optional ByVal colonna As Integer = 1) As String
        Return String.Join(",", lv.Items.Cast(Of ListViewItem)().Select(Function(r) r.SubItems(colonna).Text))
    End Function

    ' The values of one field over the rows of a query, in order.
    Private Function Colonna(ByVal sql As String, ByVal campo As String) As String
        Dim rs As New ADODB.Recordset
        rs.Open(sql, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        Dim l As New List(Of String)
        Do While Not rs.EOF
            l.Add(CStr(rs.Fields(campo).Value))
            rs.MoveNext()
        Loop
        rs.Close()
        Return String.Join(",", l)
    End Function

    ' First field of a query with ? values.
    Private Function Campo(ByVal sql As String, ParamArray valori() As Object) As Object
        Dim rs = ApriConParametri(sql, valori)
        Campo = If(rs.EOF, Nothing, rs.Fields(0).Value)
        rs.Close()
    End Function

    ' Frm_Scadenze's default instance, shown with its list filled by its Load.
    Private Function Apri() As Frm_Scadenze
        Dim f = Forms.Frm_Scadenze
        f.Show()
        Return f
    End Function

    ' The contract with this Id opened from the list, as with a double-click.
    Private Sub ApriContratto(ByVal f As Frm_Scadenze, ByVal codice As Integer)
        f.ListView1.Items.Cast(Of ListViewItem)().First(Function(r) r.SubItems(1).Text = CStr(codice)).Selected = True
        Chiama(f, "ListView1_DoubleClick", f.ListView1, EventArgs.Empty)
    End Sub

    ' The pick list's row whose field (1 = first) reads testo, chosen with a double-click.
    Private Sub Scegli(ByVal w As Form, ByVal campo As Integer, ByVal testo As String)
        Dim el = DirectCast(w, Frmelenco)
        el.ListView1.Items.Cast(Of ListViewItem)().First(Function(r) r.SubItems(campo).Text = testo).Selected = True
        Chiama(el, "ListView1_DoubleClick", el.ListView1, EventArgs.Empty)
    End Sub

    ' Runs azione, which opens the print preview; the preview is closed once it has been drawn.
    ' Returns the message boxes shown meanwhile (a page routine that fails shows one).
    Private Function Anteprima(ByVal azione As Action, Optional ByVal risposta As String = "Yes") As List(Of String)
        Dim visite As Integer = 0
        Anteprima = Utente(azione,
            Sub(w)
                Dim p = Application.OpenForms.OfType(Of PrintForm)().FirstOrDefault(Function(x) x.Visible)
                If p Is Nothing Then Exit Sub
                visite += 1
                If visite = 4 Then p.Close()
            End Sub, risposta)
        ' A page routine that fails leaves Mono's "Printing" window open; it would be on top of
        ' the windows of the tests that follow.
        For Each x In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "PrintingDialog").ToList()
            x.Close()
        Next
    End Function

    ' Runs azione, which opens a summary in the pick list, and returns the Ids it shows (field
    ' campo) and its title.
    Private Function Riepilogo(ByVal azione As Action, Optional ByVal campo As Integer = 1) As String()
        Dim visto() As String = Nothing
        Utente(azione,
            Sub(w)
                If Not TypeOf w Is Frmelenco OrElse visto IsNot Nothing Then Exit Sub
                visto = {Codici(DirectCast(w, Frmelenco).ListView1, campo), w.Text}
                w.Close()
            End Sub)
        Return visto
    End Function

    ' The mails the SMTP stand-in kept since a moment, as text (From:, To:, Subject:, blank, body).
    Private Function Posta(ByVal dopo As DateTime) As List(Of String)
        Dim cartella = If(Environment.GetEnvironmentVariable("USGO_MAIL_DIR"), "/var/tmp/usgo-mail")
        Return Directory.GetFiles(cartella, "*.txt").Where(Function(p) File.GetLastWriteTime(p) >= dopo).
            Select(Function(p) File.ReadAllText(p)).ToList()
    End Function

    ' ------------------------------------------------------------------------------- the calendar

    ' A day of the calendar clicked as Mono delivers it (the release queued behind the press), then
    ' the pointer moved over the next day with no button held.
    Private Sub Clicca(ByVal cal As MonthCalendar, ByVal giorno As Date)
        Dim punto = Function(d As Date) Enumerable.Range(0, cal.Width * cal.Height).Select(Function(i) cal.HitTest(i Mod cal.Width, i \ cal.Width)).
            First(Function(h) h.HitArea = MonthCalendar.HitArea.Date AndAlso h.Time.Date = d).Point
        Dim giu = punto(giorno)
        Dim premuto = New MouseEventArgs(MouseButtons.Left, 1, giu.X, giu.Y, 0)
        cal.BeginInvoke(New MethodInvoker(Sub() Chiama(cal, "OnMouseUp", premuto)))
        Chiama(cal, "OnMouseDown", premuto)
        Application.DoEvents()
        Dim oltre = punto(giorno.AddDays(1))
        Chiama(cal, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, oltre.X, oltre.Y, 0))
        Application.DoEvents()
    End Sub

    ' Frm_Menu "Scadenziario contratti"; a contract 4 notice falls on 1/8/2027 (30/9/2027 less 60),
    ' none on 2/8/2027. Days clicked one after another each list their own notices, and the calendar
    ' does not go on selecting as the pointer moves.
    <Fact>
    Sub Calendar_lists_the_notices_of_the_picked_day_and_opens_the_contract_until_Rinuncia()
        AvviaProgramma()
        Forms.Frm_Menu.CmdScadenziario.PerformClick()
        Dim cal = Forms.Frm_Scadenziario
        Try
            Assert.Contains(New Date(2027, 8, 1), cal.MonthCalendar1.BoldedDates)
            cal.MonthCalendar1.SetDate(New Date(2027, 8, 20))
            For Each clic In {(Giorno:=New Date(2027, 8, 2), Elenco:=""), (Giorno:=New Date(2027, 8, 1), Elenco:="4")}
                Clicca(cal.MonthCalendar1, clic.Giorno)
                Assert.Equal({clic.Giorno, clic.Giorno}, {cal.MonthCalendar1.SelectionStart, cal.MonthCalendar1.SelectionEnd})
                Assert.Equal(clic.Elenco, Codici(cal.ListView1))
            Next

            Dim visto As String = Nothing
            cal.ListView1.Items(0).Selected = True
            Utente(Sub() Chiama(cal, "ListView1_DoubleClick", cal.ListView1, EventArgs.Empty),
                Sub(w)
                    Dim s = TryCast(w, Frm_Scadenze)
                    If s Is Nothing OrElse visto IsNot Nothing OrElse s.ComboBox5.Items.Count = 0 Then Exit Sub
                    visto = s.TextBoxOggetto.Text & " / " & s.TextBoxFornitore.Text
                    s.CmdRinuncia.PerformClick()
                End Sub)
            Assert.Equal("Polizza incendio sede / 20003", visto)
            Assert.False(ScadenzeDaCalendario)
            Assert.False(Forms.Frm_Scadenze.Visible)
        Finally
            cal.Close()
        End Try
    End Sub

    ' ----------------------------------------------------------------------- list, filters, sort

    ' Frm_Menu "Gestione scadenze contratti": the list ordered by type, company and deadline.
    <Fact>
    Sub The_menu_opens_the_contract_list_with_every_contract_and_Fine_closes_it()
        AvviaProgramma()
        Dim elenco As String = Nothing
        Utente(Sub() Forms.Frm_Menu.CmdScadenze.PerformClick(),
            Sub(w)
                Dim s = TryCast(w, Frm_Scadenze)
                ' ComboBox5 is filled last in Load.
                If s Is Nothing OrElse elenco IsNot Nothing OrElse s.ComboBox5.Items.Count = 0 Then Exit Sub
                elenco = Codici(s.ListView1)
                s.CmdFine.PerformClick()
            End Sub)
        Assert.Equal("4,2,3,5,1,6", elenco)
    End Sub

    <Fact>
    Sub The_list_follows_each_filter_and_sorts_by_the_clicked_column()
        Dim f = Apri()
        Try
            ' Enter in the list with no row picked opens nothing.
            f.ListView1.SelectedItems.Clear()
            Chiama(f, "ListView1_KeyPress", f.ListView1, New KeyPressEventArgs(ChrW(13)))
            Assert.True(f.GroupBox1.Visible)
            f.ComboBox1.Text = "IE - Briririo" : f.Button4.PerformClick()
            Assert.Equal("4,1", Codici(f.ListView1))
            f.ComboBox1.Text = "" : f.ComboBox2.Text = "Locazione" : f.Button4.PerformClick()
            Assert.Equal("3,5", Codici(f.ListView1))
            f.ComboBox2.Text = "" : f.ComboBox3.Text = "Assicurazioni Mediterranea S.p.A." : f.Button4.PerformClick()
            Assert.Equal("4,2", Codici(f.ListView1))
            f.ComboBox3.Text = "" : f.TextBox1.Text = "polizza" : f.Button4.PerformClick()
            Assert.Equal("4,2", Codici(f.ListView1))
            f.TextBox1.Text = "" : f.RadioButton4.Checked = True : f.Button4.PerformClick()
            Assert.Equal("3,5", Codici(f.ListView1))
            f.RadioButton5.Checked = True : f.ComboBox1.Text = "PB - PBM" : f.Button4.PerformClick()
            Assert.Equal("6", Codici(f.ListView1))
            f.RadioButton3.Checked = True : f.ComboBox1.Text = "" : f.Button4.PerformClick()
            Assert.Equal("4,2,3,5,1,6", Codici(f.ListView1))

            ' Column 7 is Scadenza: ascending, then descending on a second click.
            Chiama(f, "ListView1_ColumnClick", f.ListView1, New ColumnClickEventArgs(7))
            Assert.Equal("6,5,3,2,1,4", Codici(f.ListView1))
            Chiama(f, "ListView1_ColumnClick", f.ListView1, New ColumnClickEventArgs(7))
            Assert.Equal("4,1,2,3,5,6", Codici(f.ListView1))
        Finally
            f.Close()
        End Try
    End Sub

    ' ScadenzeReadOnly and ScadenzeArea come from the user's row at login (AA_Utenti).
    <Fact>
    Sub A_read_only_user_gets_the_card_locked_and_F3_deletes_nothing_an_office_sees_its_own_contracts()
        ScadenzeReadOnly = True
        Dim f = Apri()
        Try
            Assert.False(f.GroupBox2.Enabled)
            Assert.False(f.CmdCancella.Enabled)
            Assert.False(f.CmdCancellaPDF.Enabled)
            Assert.False(f.CmdNoteTesoreria.Enabled)
            ApriContratto(f, 2)
            Assert.False(f.Button2.Enabled)
            Dim messaggi = Utente(Sub() Chiama(f, "Frm_Scadenze_KeyDown", f, New KeyEventArgs(Keys.F3)))
            Assert.Empty(messaggi)
            Assert.Equal(1L, CLng(Valore("Select count(*) from SC_Scadenze where Codice = 2")))
        Finally
            f.Close()
            ScadenzeReadOnly = False
        End Try

        ScadenzeArea = "AMMINISTRAZIONE"
        f = Apri()
        Try
            Assert.Equal("4,2,3", Codici(f.ListView1))
            ' The notice list of 2027 keeps contract 4 and leaves out contract 1 (ACQUISTI).
            f.NumericUpDown1.Value = 2027
            Anteprima(Sub() f.Button6.PerformClick())
            Assert.Equal("4", Colonna(QryElenco, "Id"))
        Finally
            f.Close()
            ScadenzeArea = ""
        End Try
    End Sub

    ' --------------------------------------------------------------------------------- the card

    ' A Briririo customer whose fiscal code is not its VAT number (stubs/erp, 10003).
    <Fact>
    Sub A_new_contract_is_filled_through_the_look_ups_and_saved_with_its_details()
        EseguiConParametri("Insert into SC_TipoContratto (CodiceTipoContratto, Descrizione) values (?, ?)", 9, "Consulenza")
        Dim f = Apri()
        Try
            f.CmdNuovo.PerformClick()
            f.ComboBoxAziende.SelectedItem = "IE - Briririo S.r.l."
            Utente(Sub() f.Button1.PerformClick(), Sub(w) If TypeOf w Is Frmelenco Then Scegli(w, 2, "Locazione"))
            Assert.Equal("Immobile|Canone annuo", f.Grd1.Cell(1, 0).Text & "|" & f.Grd1.Cell(2, 0).Text)
            ' A type without template rows keeps none of the previous type's.
            Utente(Sub() f.Button1.PerformClick(), Sub(w) If TypeOf w Is Frmelenco Then Scegli(w, 2, "Consulenza"))
            Assert.Equal("|", f.Grd1.Cell(1, 0).Text & "|" & f.Grd1.Cell(2, 0).Text)
            ' Another type replaces the whole template.
            Utente(Sub() f.Button1.PerformClick(), Sub(w) If TypeOf w Is Frmelenco Then Scegli(w, 2, "Manutenzione impianti"))
            Assert.Equal("3", f.TextBoxTipoContratto.Text)
            Assert.Equal("Manutenzione impianti", f.Label1.Text)
            Assert.Equal("Impianto|", f.Grd1.Cell(1, 0).Text & "|" & f.Grd1.Cell(2, 0).Text)

            f.TextBoxFornitore.Text = "Studio"
            Utente(Sub() f.Button3.PerformClick(), Sub(w) If TypeOf w Is Frmelenco Then Scegli(w, 1, "10003"))
            Assert.Equal("10003", f.TextBoxFornitore.Text)
            Assert.Equal("Studio Tecnico Rossi Mario", f.Label7.Text)
            Assert.True(f.RadioButton1.Checked)
            Assert.Equal("Cod.Fisc.RSSMRA70A01B354K - P.IVA 01987650921", f.Label13.Text)

            f.TextBoxOggetto.Text = "Manutenzione ascensore"
            f.TextBoxDataContratto.Text = "01/03/2026"
            ' An amount left empty stays empty.
            f.TextBoxImporto.Text = ""
            Chiama(f, "TextBoxOggetto_Leave", f.TextBoxImporto, EventArgs.Empty)
            Assert.Equal("", f.TextBoxImporto.Text)
            f.TextBoxImporto.Text = "1.234,50"
            f.Scadenza.Value = New Date(2027, 3, 1)
            f.GG_Preavviso.Text = "30"
            f.ComboBoxUffici.Text = "LEGALE"
            f.TextBoxNote.Text = "Manutenzione semestrale"
            f.Rinnovato.Checked = True
            f.Grd1.Cell(1, 1).Text = "Ascensore B"
            Assert.Empty(Utente(Sub() f.CmdRegistra.PerformClick()))
            Assert.True(f.GroupBox1.Visible)

            Dim codice = CInt(Campo("Select Codice from SC_Scadenze where Oggetto = ?", "Manutenzione ascensore"))
            Assert.Equal(7, codice)
            Assert.Equal("IE|3|10003|C|Studio Tecnico Rossi Mario|LEGALE|30|Manutenzione semestrale|1|0|2027-03-01|2026-03-01|1234.50",
                CStr(Campo("Select Concat(Azienda, '|', TipoContratto, '|', CliFor, '|', TipoCliFor, '|', RagSocSoggetto, '|', UfficioCompetente, '|', GG_Preavviso, '|', Note, '|', Rinnovato, '|', ContrattoChiuso, '|', DATE_FORMAT(Scadenza, '%Y-%m-%d'), '|', DATE_FORMAT(DataContratto, '%Y-%m-%d'), '|', Importo) from SC_Scadenze where Codice = ?", codice)))
            Assert.Equal("Impianto=Ascensore B", CStr(Campo("Select Concat(Descrizione, '=', Valore) from SC_ScadenzeDettagli where CodiceScadenze = ?", codice)))
            Assert.Equal(1L, CLng(Campo("Select count(*) from SC_ScadenzeDettagli where CodiceScadenze = ?", codice)))

            ' Opened again by its code: the card shows the fiscal code and the VAT number each
            ' under its own label.
            f.TxtCerca.Text = CStr(codice)
            Chiama(f, "TxtCerca_KeyPress", f.TxtCerca, New KeyPressEventArgs(ChrW(13)))
            Assert.Equal("Cod.Fisc.RSSMRA70A01B354K - P.IVA 01987650921", f.Label13.Text)
            Assert.Equal("Via Garibaldi 1", f.Label11.Text)
        Finally
            f.Close()
            EseguiConParametri("Delete from SC_ScadenzeDettagli where CodiceScadenze in (Select Codice from SC_Scadenze where Oggetto = ?)", "Manutenzione ascensore")
            EseguiConParametri("Delete from SC_Scadenze where Oggetto = ?", "Manutenzione ascensore")
            Db.Execute("Delete from SC_TipoContratto where CodiceTipoContratto = 9")
        End Try
    End Sub

    <Fact>
    Sub An_edited_contract_is_saved_over_its_own_row_and_details()
        Dim f = Apri()
        Try
            ApriContratto(f, 1)
            Assert.Equal("Energia Sud S.r.l.", f.Label7.Text)
            Assert.Equal("4.800,00", f.TextBoxImporto.Text)
            Assert.Equal("Cabina MT sede", f.Grd1.Cell(1, 1).Text)
            f.GG_Preavviso.Text = "45"
            f.TextBoxNote.Text = "Disdetta via PEC"
            f.Grd1.Cell(1, 1).Text = "Cabina MT nord"
            Assert.Empty(Utente(Sub() f.CmdRegistra.PerformClick()))

            Assert.Equal(6L, CLng(Valore("Select count(*) from SC_Scadenze")))
            Assert.Equal("45|Disdetta via PEC", CStr(Campo("Select Concat(GG_Preavviso, '|', Note) from SC_Scadenze where Codice = ?", 1)))
            Assert.Equal("Impianto=Cabina MT nord", CStr(Campo("Select Concat(Descrizione, '=', Valore) from SC_ScadenzeDettagli where CodiceScadenze = ?", 1)))
        Finally
            f.Close()
            EseguiConParametri("Update SC_Scadenze set GG_Preavviso = ?, Note = ? where Codice = ?", 30, "Disdetta con raccomandata", 1)
            EseguiConParametri("Update SC_ScadenzeDettagli set Valore = ? where CodiceScadenze = ? and Riga = ?", "Cabina MT sede", 1, 1)
        End Try
    End Sub

    ' After Nuovo and Rinuncia, a code typed in the search box opens that contract for editing:
    ' saving it neither adds a row nor loses its details.
    <Fact>
    Sub A_contract_searched_by_code_after_Nuovo_is_saved_as_itself()
        Dim f = Apri()
        Try
            f.CmdNuovo.PerformClick()
            f.CmdRinuncia.PerformClick()
            f.TxtCerca.Text = "3"
            Chiama(f, "TxtCerca_KeyPress", f.TxtCerca, New KeyPressEventArgs(ChrW(13)))
            Assert.Equal("Locazione capannone via Roma", f.TextBoxOggetto.Text)
            Assert.False(f.ComboBoxAziende.Enabled)
            Assert.Empty(Utente(Sub() f.CmdRegistra.PerformClick()))
            Assert.Equal(6L, CLng(Valore("Select count(*) from SC_Scadenze")))
            Assert.Equal(2L, CLng(Valore("Select count(*) from SC_ScadenzeDettagli where CodiceScadenze = 3")))
        Finally
            f.Close()
        End Try
    End Sub

    ' Each check of Registra stops the save with its message.
    <Fact>
    Sub Registra_refuses_a_contract_without_company_date_party_office_or_notice_days()
        Dim f = Apri()
        Try
            f.CmdNuovo.PerformClick()
            Dim messaggi = Utente(Sub() f.CmdRegistra.PerformClick())
            Assert.Contains("Selezionare un'azienda", messaggi.Single())

            f.ComboBoxAziende.SelectedItem = "IE - Briririo S.r.l."
            f.TextBoxTipoContratto.Text = "3"
            f.TextBoxDataContratto.Text = "31/02/2026"
            Assert.Contains("Inserire una data valida", Utente(Sub() f.CmdRegistra.PerformClick()).Single())

            f.TextBoxDataContratto.Text = "01/02/2026"
            f.RadioButton2.Checked = True
            f.TextBoxFornitore.Text = "99999"
            Assert.Contains("Valore cliente/fornitore errato", Utente(Sub() f.CmdRegistra.PerformClick()).Single())

            f.TextBoxFornitore.Text = "20002"
            f.ComboBoxUffici.Text = "MAGAZZINO"
            Assert.Contains("Valore 'Ufficio competente' errato", Utente(Sub() f.CmdRegistra.PerformClick()).Single())

            f.ComboBoxUffici.Text = "ACQUISTI"
            f.GG_Preavviso.Text = ""
            Assert.Contains("I campi obbligatori devono essere riempiti", Utente(Sub() f.CmdRegistra.PerformClick()).Single())

            Assert.Equal(6L, CLng(Valore("Select count(*) from SC_Scadenze")))
        Finally
            f.Close()
        End Try
    End Sub

    ' Duplica saves the open contract, then the card is a new one with the same data and details
    ' but no company, party or attachments.
    <Fact>
    Sub A_duplicated_contract_is_saved_as_a_new_one_with_the_same_details()
        Dim f = Apri()
        Try
            ApriContratto(f, 3)
            Assert.Contains("Salvare", Utente(Sub() f.Button5.PerformClick()).Single())
            Assert.Equal("", f.TextBoxFornitore.Text)
            Assert.Equal("", f.ComboBoxAziende.Text)
            Assert.Equal("-1", f.TxtCerca.Text)
            ' With no company yet the card print saves nothing and prints nothing.
            TipoStampa = 0
            Assert.Contains("Selezionare un'azienda", Anteprima(Sub() f.CmdStampa.PerformClick()).Last())
            Assert.Equal(0, TipoStampa)

            f.ComboBoxAziende.SelectedItem = "US - Minera S.p.A."
            f.TextBoxFornitore.Text = "10001"
            Assert.Empty(Utente(Sub() f.CmdRegistra.PerformClick()))

            Assert.Equal(7L, CLng(Valore("Select count(*) from SC_Scadenze")))
            Assert.Equal("US|10001|1|Locazione capannone via Roma", CStr(Valore("Select Concat(Azienda, '|', CliFor, '|', TipoContratto, '|', Oggetto) from SC_Scadenze where Codice = 7")))
            Assert.Equal("Immobile=Capannone via Roma 10,Canone annuo=18.000", Colonna("Select Concat(Descrizione, '=', Valore) as D from SC_ScadenzeDettagli where CodiceScadenze = 7 order by Riga", "D"))
            Assert.Equal(2L, CLng(Valore("Select count(*) from SC_ScadenzeDettagli where CodiceScadenze = 3")))
        Finally
            f.Close()
            Db.Execute("Delete from SC_ScadenzeDettagli where CodiceScadenze = 7")
            Db.Execute("Delete from SC_Scadenze where Codice = 7")
        End Try
    End Sub

    ' F3 asks first; on Yes the contract goes with its details and attachments, and from the list.
    <Fact>
    Sub F3_deletes_the_contract_with_its_details_and_attachments_after_confirmation()
        EseguiConParametri("Insert into SC_Scadenze (Codice, Azienda, TipoContratto, Scadenza, CliFor, TipoCliFor, RagSocSoggetto, UfficioCompetente, Oggetto) values (?, ?, ?, ?, ?, ?, ?, ?, ?)",
                           98, "PB", 3, New Date(2027, 5, 31), "20002", "F", "Servizi Pulizie Sud", "ACQUISTI", "Pulizia magazzino")
        EseguiConParametri("Insert into SC_ScadenzeDettagli (CodiceScadenze, Riga, Descrizione, Valore) values (?, ?, ?, ?)", 98, 1, "Impianto", "Magazzino")
        EseguiConParametri("Insert into SC_ScadenzePDF (CodiceScadenze, NFile, Descrizione) values (?, ?, ?)", 98, 1, "Offerta")
        Dim f = Apri()
        Try
            ApriContratto(f, 98)
            Assert.Contains("cancellare", Utente(Sub() Chiama(f, "Frm_Scadenze_KeyDown", f, New KeyEventArgs(Keys.F3)), risposta:="No").Single())
            Assert.Equal(1L, CLng(Valore("Select count(*) from SC_Scadenze where Codice = 98")))

            Utente(Sub() Chiama(f, "Frm_Scadenze_KeyDown", f, New KeyEventArgs(Keys.F3)))
            Assert.Equal(0L, CLng(Valore("Select count(*) from SC_Scadenze where Codice = 98")))
            Assert.Equal(0L, CLng(Valore("Select count(*) from SC_ScadenzeDettagli where CodiceScadenze = 98")))
            Assert.Equal(0L, CLng(Valore("Select count(*) from SC_ScadenzePDF where CodiceScadenze = 98")))
            Assert.True(f.GroupBox1.Visible)
            Assert.Equal("4,2,3,5,1,6", Codici(f.ListView1))
        Finally
            f.Close()
            For Each t In {"SC_ScadenzeDettagli", "SC_ScadenzePDF"}
                Db.Execute("Delete from " & t & " where CodiceScadenze = 98")
            Next
            Db.Execute("Delete from SC_Scadenze where Codice = 98")
        End Try
    End Sub

    ' ---------------------------------------------------------------------------- attachments

    <Fact>
    Sub An_imported_PDF_is_kept_listed_opened_and_deleted()
        Dim pdf = Path.Combine(Path.GetTempPath(), "i8-verbale-" & Guid.NewGuid().ToString("N") & ".pdf")
        Dim contenuto = System.Text.Encoding.ASCII.GetBytes("%PDF-1.4" & vbLf & "1 0 obj<</Type/Catalog/Pages 2 0 R>>endobj 2 0 obj<</Type/Pages/Kids[3 0 R]/Count 1>>endobj" &
            " 3 0 obj<</Type/Page/MediaBox[0 0 200 200]/Parent 2 0 R>>endobj trailer<</Root 1 0 R>>" & vbLf & "%%EOF")
        File.WriteAllBytes(pdf, contenuto)
        Dim f = Apri()
        Try
            ApriContratto(f, 4)
            Assert.Equal(0, f.ListBox1.Items.Count)
            Utente(Sub() f.Button2.PerformClick(), Sub(w) Dialogo(w, pdf, "Verbale di consegna"))
            Assert.Equal("001 - Verbale di consegna", f.ListBox1.Items.Cast(Of Object)().Single())
            Assert.Equal(contenuto, CType(Campo("Select PDF from SC_ScadenzePDF where CodiceScadenze = ? and NFile = ?", 4, 1), Byte()))

            ' Opening writes the file to the temp folder and hands it to xdg-open, which starts the
            ' viewer on it; the viewer is ended here.
            f.ListBox1.SelectedIndex = 0
            Chiama(f, "ListBox1_DoubleClick", f.ListBox1, EventArgs.Empty)
            Dim aperto = Path.Combine(Path.GetTempPath(), "Tmp_000.pdf")
            Assert.Equal(contenuto, File.ReadAllBytes(aperto))
            Dim programma = Visore(aperto)
            Assert.NotNull(programma)
            programma.Kill()

            Assert.Contains("Verbale di consegna", Utente(Sub() f.CmdCancellaPDF.PerformClick()).Single())
            Assert.Equal(0, f.ListBox1.Items.Count)
            Assert.Equal(0L, CLng(Valore("Select count(*) from SC_ScadenzePDF where CodiceScadenze = 4")))
        Finally
            f.Close()
            Db.Execute("Delete from SC_ScadenzePDF where CodiceScadenze = 4")
            File.Delete(pdf)
        End Try
    End Sub

    <Fact>
    Sub A_kept_PDF_is_exported_to_the_chosen_file()
        Dim uscita = Path.Combine(Path.GetTempPath(), "i8-polizza-" & Guid.NewGuid().ToString("N") & ".pdf")
        Dim f = Apri()
        Try
            ApriContratto(f, 2)
            Assert.Equal("001 - Polizza RC firmata", f.ListBox1.Items(0))
            ' With no attachment picked, opening and exporting do nothing.
            f.ListBox1.SelectedIndex = -1
            Chiama(f, "ListBox1_DoubleClick", f.ListBox1, EventArgs.Empty)
            Assert.Empty(Utente(Sub() f.Button9.PerformClick(), Sub(w) Dialogo(w, uscita, "")))
            Assert.False(File.Exists(uscita))
            f.ListBox1.SelectedIndex = 0
            Dim messaggi = Utente(Sub() f.Button9.PerformClick(), Sub(w) Dialogo(w, uscita, ""))
            Assert.Contains("Esportazione terminata", messaggi.Single())
            Assert.Equal(CType(Valore("Select PDF from SC_ScadenzePDF where CodiceScadenze = 2 and NFile = 1"), Byte()), File.ReadAllBytes(uscita))
        Finally
            f.Close()
            File.Delete(uscita)
        End Try
    End Sub

    ' --------------------------------------------------------------------------- treasury notes

    <Fact>
    Sub Treasury_notes_chosen_in_their_window_are_saved_with_the_contract()
        Dim f = Apri()
        Try
            ApriContratto(f, 4)
            Dim visto As String = Nothing
            Utente(Sub() f.CmdNoteTesoreria.PerformClick(),
                Sub(w)
                    Dim n = TryCast(w, Frm_NoteTesoreriaScadenze)
                    If n Is Nothing OrElse visto IsNot Nothing Then Exit Sub
                    visto = n.TextBoxNote.Text & "|" & n.ComboBox2.Text & "|" & n.ComboBox1.Text
                    n.ComboBox2.SelectedIndex = n.ComboBox2.FindStringExact("R - Responsabilità civile")
                    n.ComboBox1.SelectedIndex = n.ComboBox1.FindStringExact("RC Prodotti")
                    n.TextBoxNote.Text = "Premio trimestrale"
                    n.CmdRegistra.PerformClick()
                End Sub)
            Assert.Equal("Rata annuale a settembre|D - Danni|Incendio", visto)
            Assert.Empty(Utente(Sub() f.CmdRegistra.PerformClick()))
            Assert.Equal("Premio trimestrale|R|RC Prodotti", CStr(Valore("Select Concat(NoteTesoreria, '|', NoteTesoreriaTipologia, '|', NoteTesoreriaRamo) from SC_Scadenze where Codice = 4")))
        Finally
            f.Close()
            EseguiConParametri("Update SC_Scadenze set NoteTesoreria = ?, NoteTesoreriaTipologia = ?, NoteTesoreriaRamo = ? where Codice = ?", "Rata annuale a settembre", "D", "Incendio", 4)
        End Try
    End Sub

    ' A note with no tipologia (contract 1 is no policy) is kept with an empty tipologia.
    <Fact>
    Sub A_treasury_note_without_tipologia_is_saved_too()
        Dim f = Apri()
        Try
            ApriContratto(f, 1)
            Dim messaggi = Utente(Sub() f.CmdNoteTesoreria.PerformClick(),
                Sub(w)
                    Dim n = TryCast(w, Frm_NoteTesoreriaScadenze)
                    If n Is Nothing Then Exit Sub
                    Assert.Equal("", n.ComboBox2.Text)
                    Assert.False(n.ComboBox1.Enabled)
                    n.TextBoxNote.Text = "Verificare rinnovo"
                    n.CmdRegistra.PerformClick()
                End Sub)
            Assert.Empty(messaggi)
            Assert.Empty(Utente(Sub() f.CmdRegistra.PerformClick()))
            Assert.Equal("Verificare rinnovo||", CStr(Valore("Select Concat(NoteTesoreria, '|', NoteTesoreriaTipologia, '|', NoteTesoreriaRamo) from SC_Scadenze where Codice = 1")))
        Finally
            f.Close()
            EseguiConParametri("Update SC_Scadenze set NoteTesoreria = ? where Codice = ?", "", 1)
        End Try
    End Sub

    ' ---------------------------------------------------------------------------------- prints

    ' The card print asks to save first: No prints nothing; Yes saves and prints the contract with
    ' its details, its party and its type.
    <Fact>
    Sub The_contract_card_prints_after_saving_with_its_details_and_party()
        Dim f = Apri()
        Try
            ApriContratto(f, 2)
            TipoStampa = 0
            Assert.Contains("Salvare", Anteprima(Sub() f.CmdStampa.PerformClick(), "No").Single())
            Assert.Equal(0, TipoStampa)

            Dim messaggi = Anteprima(Sub() f.CmdStampa.PerformClick())
            Assert.Contains("Salvare", messaggi.First())
            Assert.Equal(7001, TipoStampa)
            Assert.Equal("US", CartaAzienda)
            Assert.Equal("N. Polizza,Broker", Colonna(QryElenco, "Descrizione"))
            Assert.Equal("Assicurazioni Mediterranea S.p.A.,Assicurazioni Mediterranea S.p.A.", Colonna(QryElenco, "CompanyName"))
            Assert.Equal("Assicurazione RC", Colonna(QryElenco, "DescrContratto").Split(","c).Distinct().Single())
        Finally
            f.Close()
        End Try
    End Sub

    ' 7002: the notices (deadline less notice days) of the chosen year, and month if chosen.
    <Fact>
    Sub The_notice_list_prints_the_notices_of_the_chosen_year_and_month()
        Dim f = Apri()
        Try
            f.NumericUpDown1.Value = 2027
            Assert.Empty(Anteprima(Sub() f.Button6.PerformClick()))
            Assert.Equal(7002, TipoStampa)
            Assert.Equal("1,4", Colonna(QryElenco, "Id"))
            f.ComboBox4.SelectedIndex = 7
            Assert.Empty(Anteprima(Sub() f.Button6.PerformClick()))
            Assert.Equal("4", Colonna(QryElenco, "Id"))
            ' "Tutte": every open contract, whatever its period.
            f.CheckBox3.Checked = True
            Assert.Empty(Anteprima(Sub() f.Button6.PerformClick()))
            Assert.Equal("6,3,2,1,4", Colonna(QryElenco, "Id"))
        Finally
            f.Close()
        End Try
    End Sub

    ' 7003: the same notices with their treasury notes.
    <Fact>
    Sub The_notice_list_with_treasury_notes_prints_the_notes()
        Dim f = Apri()
        Try
            f.NumericUpDown1.Value = 2027
            Assert.Empty(Anteprima(Sub() f.Button7.PerformClick()))
            Assert.Equal(7003, TipoStampa)
            Assert.Equal(",Rata annuale a settembre", Colonna(QryElenco, "NoteTesoreria"))
        Finally
            f.Close()
        End Try
    End Sub

    ' 7004: contracts without a deadline (1900), by the month of the contract date; with "Tutte"
    ' every open contract, by its contract date.
    <Fact>
    Sub The_automatic_renewal_list_prints_the_contracts_without_deadline()
        Dim f = Apri()
        Try
            f.CheckBox2.Checked = True
            f.ComboBox4.SelectedIndex = 0
            Assert.Empty(Anteprima(Sub() f.Button6.PerformClick()))
            Assert.Equal(7004, TipoStampa)
            Assert.Equal("6", Colonna(QryElenco, "Id"))
            f.CheckBox3.Checked = True
            Assert.Empty(Anteprima(Sub() f.Button6.PerformClick()))
            Assert.Equal(7004, TipoStampa)
            Assert.Equal("6,3,2,1,4", Colonna(QryElenco, "Id"))
        Finally
            f.Close()
        End Try
    End Sub

    ' 7013: the open policies in the list, by policy type and by the month and year of the
    ' deadline (September 2027: contract 4).
    <Fact>
    Sub The_policy_list_prints_the_policies_of_the_chosen_type_and_month()
        Dim f = Apri()
        Try
            Assert.Empty(Anteprima(Sub() f.Button8.PerformClick()))
            Assert.Equal(7013, TipoStampa)
            Assert.Equal("4,2", Codici(f.ListView1))
            f.NumericUpDown1.Value = 2027
            f.ComboBox4.SelectedIndex = 8
            Assert.Empty(Anteprima(Sub() f.Button8.PerformClick()))
            Assert.Equal("4", Codici(f.ListView1))
            f.ComboBox4.SelectedIndex = -1
            f.ComboBox4.Text = ""
            f.ComboBox5.Text = "Assicurazione RC"
            Assert.Empty(Anteprima(Sub() f.Button8.PerformClick()))
            Assert.Equal("2", Codici(f.ListView1))
        Finally
            f.Close()
        End Try
    End Sub

    ' ------------------------------------------------------------------------------- summaries

    <Fact>
    Sub The_financial_summary_shows_the_notices_of_the_year()
        Dim f = Apri()
        Try
            f.NumericUpDown1.Value = 2027
            Dim visto = Riepilogo(Sub() f.Button10.PerformClick())
            Assert.Equal("1,4", visto(0))
            Assert.StartsWith("Riepilogo finanziario", visto(1))
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Sub The_summary_of_policies_in_force_shows_the_open_insurance_contracts()
        Dim f = Apri()
        Try
            Dim visto = Riepilogo(Sub() f.Button11.PerformClick())
            Assert.Equal("4,2", visto(0))
        Finally
            f.Close()
        End Try
    End Sub

    ' Three reminders for each open contract with a deadline ahead: the deadline less the notice
    ' days less 60, 30 and 10 days, plus one.
    <Fact>
    Sub The_reminder_calendar_shows_three_reminders_for_each_open_contract_ahead()
        Dim f = Apri()
        Try
            Dim visto = Riepilogo(Sub() f.Button12.PerformClick(), 3)
            Dim righe = visto(0).Split(","c)
            Assert.Equal(3, righe.Count(Function(c) c = "4"))
            Assert.DoesNotContain("5", righe)
            Assert.DoesNotContain("6", righe)
            Dim date4 = String.Join(",", Forms.Frmelenco.ListView1.Items.Cast(Of ListViewItem)().
                Where(Function(r) r.SubItems(3).Text = "4").Select(Function(r) CDate(r.SubItems(1).Text).ToString("yyyy-MM-dd") & " " & r.SubItems(2).Text))
            Dim s = New Date(2027, 9, 30)
            Assert.Equal(String.Join(",", {s.AddDays(-60 - 60 + 1).ToString("yyyy-MM-dd") & " Avviso1", s.AddDays(-60 - 30 + 1).ToString("yyyy-MM-dd") & " Avviso2", s.AddDays(-60 - 10 + 1).ToString("yyyy-MM-dd") & " Avviso3"}), date4)
        Finally
            f.Close()
        End Try
    End Sub

    ' ------------------------------------------------------------------- the daily deadline check

    ' Contracts of the test dated from today, besides the demo ones (whose flags are put back).
    Private Sub Contratto(ByVal codice As Integer, ByVal azienda As String, ByVal clifor As String, ByVal giorni As Integer, Optional ByVal avvisato As Integer = 0)
        EseguiConParametri("Insert into SC_Scadenze (Codice, Azienda, TipoContratto, Scadenza, GG_Preavviso, CliFor, TipoCliFor, RagSocSoggetto, UfficioCompetente, Oggetto, Avviso1, Avviso2, Rinnovato) values (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)",
                           codice, azienda, 3, Today.AddDays(giorni), 0, "20002", clifor, "Soggetto " & codice, "ACQUISTI", "Prova avvisi " & codice, avvisato, avvisato, avvisato)
    End Sub

    Private Function Avvisi(ByVal codice As Integer) As String
        Return CStr(Campo("Select Concat(Avviso1, Avviso2, Avviso3, Rinnovato, IFNULL(DATE_FORMAT(DtaUltimoInvioMail, '%Y-%m-%d'), '-')) from SC_Scadenze where Codice = ?", codice))
    End Function

    ' Runs the check as FrmMDI_Load does, with the demo contracts' flags put back afterwards.
    Private Sub Controllo(ByVal ultima As Date)
        Dim rs As New ADODB.Recordset
        rs.Open("Select Codice, Avviso1, Avviso2, Avviso3, Rinnovato, DtaUltimoInvioMail from SC_Scadenze where Codice < 900", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        Dim prima As New List(Of Object())
        Do While Not rs.EOF
            prima.Add({CInt(rs.Fields("Codice").Value), If(CBool(rs.Fields("Avviso1").Value), 1, 0), If(CBool(rs.Fields("Avviso2").Value), 1, 0),
                       If(CBool(rs.Fields("Avviso3").Value), 1, 0), If(CBool(rs.Fields("Rinnovato").Value), 1, 0), rs.Fields("DtaUltimoInvioMail").Value})
            rs.MoveNext()
        Loop
        rs.Close()
        Try
            EseguiConParametri("Update SC_UltimoControlloScadenze set UltimaEsecuzione = ? where Id = 1", ultima)
            Forms.Frm_ControlloScadenze.ShowDialog()
        Finally
            For Each p In prima
                EseguiConParametri("Update SC_Scadenze set Avviso1 = ?, Avviso2 = ?, Avviso3 = ?, Rinnovato = ?, DtaUltimoInvioMail = NULL where Codice = ?", p(1), p(2), p(3), p(4), p(0))
                If Not IsDBNull(p(5)) Then EseguiConParametri("Update SC_Scadenze set DtaUltimoInvioMail = ? where Codice = ?", CDate(p(5)), p(0))
            Next
        End Try
    End Sub

    Private Sub TogliContratti()
        Db.Execute("Delete from SC_Scadenze where Codice >= 900")
        Db.Execute("Delete from SC_Mail where Codice >= 900")
        Db.Execute("Update SC_UltimoControlloScadenze set UltimaEsecuzione = CURDATE() where Id = 1")
    End Sub

    ' Notice 1 below 60 days before the notice date, 2 below 30, 3 below 10; a contract more than
    ' 10 days past it is "expired". Customers go to AMM_ATTIVI, suppliers to AMM_PASSIVI_<company>,
    ' each office one mail to its SC_Uffici addresses.
    <Fact>
    Sub The_first_start_of_the_day_marks_the_due_notices_and_mails_each_office()
        Contratto(901, "PB", "C", 5)
        Contratto(902, "IE", "F", 45)
        Contratto(903, "US", "F", -20)
        Dim dopo = Now.AddSeconds(-2)
        Try
            Controllo(Today.AddDays(-1))
            Assert.Equal("1110-", Avvisi(901))
            Assert.Equal("1000-", Avvisi(902))
            Assert.Equal("0000" & Today.ToString("yyyy-MM-dd"), Avvisi(903))
            Assert.Equal("901 AMM_ATTIVI 1,901 AMM_ATTIVI 2,901 AMM_ATTIVI 3,902 AMM_PASSIVI_IE 1,903 AMM_PASSIVI_US 99",
                Colonna("Select Concat(Codice, ' ', UfficioCompetente, ' ', Avviso) as R from SC_Mail where Codice >= 900 order by Codice, Avviso", "R"))
            Assert.Equal(0, CInt(Valore("Select InCorso from SC_LockControlloScadenze where Id = 1")))
            Assert.Equal(Today, CDate(Valore("Select UltimaEsecuzione from SC_UltimoControlloScadenze where Id = 1")))

            Dim arrivate = Posta(dopo)
            Assert.Contains(arrivate, Function(m) m.Contains("Subject: Controllo scadenze Azienda") And m.Contains("To: assistenza@fornitore.example"))
            Dim attivi = arrivate.Single(Function(m) m.Contains("(AMM_ATTIVI).") And m.Contains("Prova avvisi 901"))
            Assert.Contains("To: attivi@azienda.example, tesoreria@azienda.example", attivi)
            For Each avviso In {"PRIMO", "SECONDO", "TERZO"}
                Assert.Contains(avviso & " AVVISO PER:" & vbCrLf & "Azienda: PB  -  Data scadenza: " & Today.AddDays(5).ToString("dd/MM/yyyy") & "  - Preavviso 0  -  Oggetto: Prova avvisi 901", attivi.Replace(vbLf, vbCrLf).Replace(vbCr & vbCrLf, vbCrLf))
            Next
            Dim ie = arrivate.Single(Function(m) m.Contains("(AMM_PASSIVI_IE).") And m.Contains("Prova avvisi 902"))
            Assert.Contains("To: passivi.ie@azienda.example, tesoreria@azienda.example", ie)
            Assert.Contains("PRIMO AVVISO PER:", ie)
            Assert.Contains("Tipologia: PASSIVO", ie)
            Dim us = arrivate.Single(Function(m) m.Contains("(AMM_PASSIVI_US).") And m.Contains("Prova avvisi 903"))
            Assert.Contains("To: passivi.us@azienda.example, acquisti@azienda.example, tesoreria@azienda.example", us)
            Assert.Contains("CONTRATTO SCADUTO PER:", us)
        Finally
            TogliContratti()
        End Try
    End Sub

    ' Every start clears the flags of a contract whose deadline moved more than 60 days past its
    ' notice date; a start after the day's check marks and mails nothing.
    <Fact>
    Sub A_later_start_the_same_day_only_clears_the_flags_of_contracts_moved_ahead()
        Contratto(904, "IE", "F", 100, avvisato:=1)
        Contratto(905, "PB", "C", 5)
        Dim dopo = Now.AddSeconds(-2)
        Try
            Controllo(Today)
            Assert.Equal("0000-", Avvisi(904))
            Assert.Equal("0000-", Avvisi(905))
            Assert.DoesNotContain(Posta(dopo), Function(m) m.Contains("Prova avvisi 905"))
            Assert.Equal(0, CInt(Valore("Select InCorso from SC_LockControlloScadenze where Id = 1")))
        Finally
            TogliContratti()
        End Try
    End Sub

    Private Sub Indirizzi(ByVal a As String, ByVal cc As String)
        EseguiConParametri("Update SC_Uffici set Mail_TO = ?, Mail_CC = ? where Ufficio = 'AMM_PASSIVI_PB'", a, cc)
    End Sub

    ' An address list may end with ";" and Mail_CC be empty; an office with no SC_Uffici row (AA
    ' within the run, ZZ last) gets no mail and the others still get theirs.
    <Fact>
    Sub The_check_skips_empty_addresses_and_offices_without_a_row()
        Contratto(906, "AA", "F", 45)
        Contratto(907, "PB", "F", 45)
        Contratto(908, "ZZ", "F", 45)
        Indirizzi("passivi.pb@azienda.example;", "")
        Dim dopo = Now.AddSeconds(-2)
        Try
            Assert.Empty(Utente(Sub() Controllo(Today.AddDays(-1))))
            Dim pb = Posta(dopo).Single(Function(m) m.Contains("(AMM_PASSIVI_PB).") And m.Contains("Prova avvisi 907"))
            Assert.Contains("To: passivi.pb@azienda.example" & vbLf, pb)
            Assert.Equal("1000-", Avvisi(908))
            Assert.Equal(Today, CDate(Valore("Select UltimaEsecuzione from SC_UltimoControlloScadenze where Id = 1")))
        Finally
            Indirizzi("passivi.pb@azienda.example", "tesoreria@azienda.example")
            TogliContratti()
        End Try
    End Sub

    ' A mail that cannot go (an address without @) undoes the run, which the next start repeats;
    ' the error is shown and the waiting window closes.
    <Fact>
    Sub A_check_whose_mail_fails_is_undone_and_the_start_goes_on()
        Contratto(909, "PB", "F", 45)
        Indirizzi("passivi.pb", "")
        Try
            Assert.Single(Utente(Sub() Controllo(Today.AddDays(-1))))
            Assert.Equal("0000-", Avvisi(909))
            Assert.Equal(Today.AddDays(-1), CDate(Valore("Select UltimaEsecuzione from SC_UltimoControlloScadenze where Id = 1")))
            Assert.Equal(0, CInt(Valore("Select InCorso from SC_LockControlloScadenze where Id = 1")))
            Dim fine = Now.AddSeconds(5)
            Do While Application.OpenForms.OfType(Of Frm_ElaborazioneInCorso)().Any() And Now < fine
                Threading.Thread.Sleep(100)
            Loop
            Assert.Empty(Application.OpenForms.OfType(Of Frm_ElaborazioneInCorso)())
        Finally
            Indirizzi("passivi.pb@azienda.example", "tesoreria@azienda.example")
            TogliContratti()
        End Try
    End Sub

End Class
