' File > Tabelle di base: users (FrmUtenti), offices (FrmUffici) and contract types (Frm_TipoContratto),
' each opened from its menu item of the main window and played as a user would.
Public Class BaseTablesTests

    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so this runs before every test.
    ''' AvviaProgramma returns at once after its first run, so the program starts and logs in as
    ''' ADMIN only once. All tests then share FrmMDI, the connection and the session globals, which
    ''' is why the assembly attribute in Ambiente turns off parallel runs.
    ''' </summary>
    Public Sub New()
        AvviaProgramma()
    End Sub

    ' ------------------------------------------------------------------------------------ the user

    ' Opens forma through apri (a menu item) and plays passi on it, one per timer tick once its Load
    ' is done: each step gets the topmost window, which is forma or a window a step opened (the pick
    ' list, a second dialog). A window busy with a step gets no other step. Message boxes are
    ' answered with risposta and their texts returned. The last step must close forma. A failed step
    ' closes the windows and fails the test.
    Private Function Gioca(ByVal forma As Form, ByVal apri As Action, ByVal risposta As MsgBoxResult,
                           ByVal ParamArray passi() As Action(Of Form)) As List(Of String)
        ' Caption and text of each message box, in the order the boxes appear. The tests read them
        ' by position, so the number and order of boxes a step raises are part of what they check.
        Dim messaggi As New List(Of String)
        ' Steps are taken from the front, at most one per tick and only for a free modal window.
        ' The queue must be empty when apri returns, or the Assert.Empty after the Finally fails.
        Dim coda As New Queue(Of Action(Of Form))(passi)
        ' Forms whose step is still running on their message loop. While a step waits inside a
        ' pick list it opened, its own form stays in this list, so only the new window on top can
        ' get the next step.
        Dim occupate As New List(Of Form)
        ' pronto turns True when forma raises Load. Until then the timer hands out nothing,
        ' message boxes included, so no step touches controls that Load has not filled yet. tick
        ' counts the ticks for the timeout.
        Dim pronto As Boolean, errore As Exception = Nothing, tick As Integer
        ' Kept in a variable so the Finally can remove this very delegate. RemoveHandler given a
        ' lambda written a second time would name a different delegate and remove nothing.
        Dim caricato As EventHandler = Sub() pronto = True
        AddHandler forma.Load, caricato
        ' This is a Windows Forms timer: Tick runs on the UI thread through the message loop. The
        ' modal loops of ShowDialog and of message boxes keep pumping that loop, so ticks go on
        ' while apri is blocked. 150 ms times the 400-tick limit gives about 60 seconds.
        Dim t As New Timer With {.Interval = 150}
        AddHandler t.Tick,
            Sub()
                tick += 1
                ' After about 60 seconds the run is marked failed, once, with the number of steps
                ' still queued. The close path below then takes the windows down, so apri can
                ' return and the error can be thrown.
                If tick > 400 AndAlso errore Is Nothing Then errore = New TimeoutException("steps left: " & coda.Count)
                ' The wait window of the lists stays on screen under Mono: it is nobody to answer.
                Dim f = Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Visible AndAlso Not TypeOf x Is Frm_Attesa).LastOrDefault()
                ' The last visible form in OpenForms is taken as the window on top, so a window
                ' opened later is expected to come later in that list.
                If f Is Nothing OrElse Not pronto Then Exit Sub
                ' Message boxes are recognised by type name and read as TestoDi in Ambiente reads
                ' them: the caption, then the form's private string fields joined with spaces.
                If f.GetType().Name.Contains("MessageBox") Then
                    messaggi.Add(f.Text & ": " & String.Join(" ", f.GetType().GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).
                        Where(Function(c) c.FieldType Is GetType(String)).Select(Function(c) CStr(c.GetValue(f)))))
                    ' Setting DialogResult on a modal window closes it with that result.
                    ' MsgBoxResult and DialogResult share their values (Ok 1, Yes 6, No 7), so the
                    ' cast keeps the answer. Every box in one run gets the same answer: a run
                    ' given No answers both a refusal and a confirmation with No. After a failure,
                    ' Cancel is given instead.
                    f.DialogResult = If(errore Is Nothing, CType(risposta, DialogResult), DialogResult.Cancel)
                    Exit Sub
                End If
                ' Only modal windows get steps, so FrmMDI, shown with Show, is never driven. The
                ' menu item must show forma with ShowDialog; otherwise no step runs and the run
                ' times out.
                If Not f.Modal OrElse occupate.Contains(f) Then Exit Sub
                ' With no steps left, nothing is done: the last step is expected to have closed
                ' forma already. After a failure, each tick closes the window on top, one per
                ' tick, down to forma, which lets apri return.
                If errore IsNot Nothing OrElse coda.Count = 0 Then
                    If errore IsNot Nothing Then f.Close()
                    Exit Sub
                End If
                ' Posted to the window's message loop, so that the timer goes on while the step
                ' waits in a window it opened.
                Dim passo = coda.Dequeue()
                ' Marked busy before posting. The next tick may come before the posted call runs,
                ' and this keeps it from handing the same form a second step.
                occupate.Add(f)
                ' BeginInvoke returns at once, so the Tick handler ends and the timer keeps
                ' ticking while the step runs. If the step blocks in a modal window it opened,
                ' that window then gets the answer or the next step.
                f.BeginInvoke(New Action(
                    Sub()
                        Try
                            passo(f)
                        Catch ex As Exception
                            ' Caught inside the posted call because an exception there would
                            ' surface on the message loop, not in the test. Only the first one is
                            ' kept.
                            If errore Is Nothing Then errore = ex
                        Finally
                            ' Freed even after a failure, so the close path can still reach this
                            ' form.
                            occupate.Remove(f)
                        End Try
                    End Sub))
            End Sub
        t.Start()
        Try
            ' Blocks until forma closes, because the menu item shows it modally; every step runs
            ' inside this call.
            apri()
        Finally
            t.Stop()
            t.Dispose()
            ' Taken off so that a later opening of the same form does not set this run's flag.
            RemoveHandler forma.Load, caricato
        End Try
        ' Thrown only after the timer has stopped, so no timer is left running into the next test.
        ' The step's exception is kept as the inner one.
        If errore IsNot Nothing Then Throw New Exception("step failed: " & errore.Message, errore)
        ' Also fails when forma was closed before all its steps had run.
        Assert.Empty(coda)
        Return messaggi
    End Function

    ''' <summary>
    ''' Enter is character 13. The private KeyPress handler named nome is called by reflection with
    ''' the control as sender, as the form's event wiring would call it.
    ''' </summary>
    Private Shared Sub Invio(ByVal f As Object, ByVal nome As String, ByVal sender As Object)
        Chiama(f, nome, sender, New KeyPressEventArgs(ChrW(13)))
    End Sub

    ''' <summary>
    ''' SubItems(0) is the item's own text, so c = 1 is the second column. Rows come back in display
    ''' order, which is how the sorting tests see the effect of a ColumnClick.
    ''' </summary>
    Private Shared Function Colonna(ByVal lista As ListView, ByVal c As Integer) As String()
        Return lista.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(c).Text).ToArray()
    End Function

    ' ------------------------------------------------------------------------------------ users

    Private ReadOnly Property Utenti As FrmUtenti
        Get
            ' The default instance from My.Forms. It must be the instance the menu item shows:
            ' Gioca watches its Load event, and a different instance would leave pronto False
            ' until the timeout.
            Return Forms.FrmUtenti
        End Get
    End Property

    Private Function ApriUtenti(ByVal risposta As MsgBoxResult, ByVal ParamArray passi() As Action(Of Form)) As List(Of String)
        ' MenuItem16 of the main window opens the users form.
        Return Gioca(Utenti, Sub() Forms.FrmMDI.MenuItem16.PerformClick(), risposta, passi)
    End Function

    ''' <summary>
    ''' In the list, column 1 holds the name and column 2 the code. The first click on the code
    ''' column gives ascending order, the same order the list loaded with; the second click reverses
    ''' it, putting DEMO before ADMIN.
    ''' </summary>
    <Fact>
    Sub Users_list_by_name_Enter_opens_the_first_row_a_column_click_sorts()
        Dim codici As String() = Nothing, dopo1 As String() = Nothing, dopo2 As String() = Nothing, nomi As String() = Nothing, primo = ""
        Dim senzaScelta = False
        ApriUtenti(MsgBoxResult.Ok,
            Sub(f)
                ' Enter with no row selected opens nothing.
                Utenti.ListView1.Items(0).Selected = False
                ' With row 0 unselected, Enter must not open a record, so GroupBox1 is expected
                ' still visible.
                Invio(Utenti, "ListView1_KeyPress", Utenti.ListView1)
                senzaScelta = Utenti.GroupBox1.Visible
                Utenti.ListView1.Items(0).Selected = True
                ' With row 0 selected, Enter opens it. Amministratore sorts before Utente
                ' dimostrativo, so row 0 is ADMIN.
                Invio(Utenti, "ListView1_KeyPress", Utenti.ListView1)
                primo = Utenti.TextBox1.Text
                ' CmdRinuncia leaves the record and returns to the list, so the list's columns can
                ' be read.
                Utenti.CmdRinuncia.PerformClick()
                nomi = Colonna(Utenti.ListView1, 1)
                codici = Colonna(Utenti.ListView1, 2)
                Chiama(Utenti, "ListView1_ColumnClick", Utenti.ListView1, New ColumnClickEventArgs(2))
                dopo1 = Colonna(Utenti.ListView1, 2)
                Chiama(Utenti, "ListView1_ColumnClick", Utenti.ListView1, New ColumnClickEventArgs(2))
                dopo2 = Colonna(Utenti.ListView1, 2)
                ' CmdFine closes the form, which ends the run; the last step of every run does
                ' this.
                Utenti.CmdFine.PerformClick()
            End Sub)
        Assert.True(senzaScelta)
        Assert.Equal("ADMIN", primo)
        Assert.Equal({"Amministratore", "Utente dimostrativo"}, nomi)
        Assert.Equal({"ADMIN", "DEMO"}, codici)
        Assert.Equal({"ADMIN", "DEMO"}, dopo1)
        Assert.Equal({"DEMO", "ADMIN"}, dopo2)
    End Sub

    ' The demo user DEMO: type 2 "Utente limitato", area AMMINISTRAZIONE, read-only deadlines.
    <Fact>
    Sub Users_search_box_Enter_opens_the_user_by_code_an_unknown_code_is_not_found()
        Dim nome = "", tipo = "", area = "", sola = False, scadenze = True, aperto = False
        Dim messaggi = ApriUtenti(MsgBoxResult.Ok,
            Sub(f)
                Utenti.TxtCerca.Text = "XYZ"
                ' An unknown code raises the one "Record non trovato" box, answered Ok, and the
                ' step goes on.
                Invio(Utenti, "TxtCerca_KeyPress", Utenti.TxtCerca)
                Utenti.TxtCerca.Text = "DEMO"
                Invio(Utenti, "TxtCerca_KeyPress", Utenti.TxtCerca)
                aperto = Utenti.GroupBox2.Visible
                nome = Utenti.TextBox2.Text
                ' Joins the type code with the description label beside it, giving for example "2
                ' Utente limitato".
                tipo = Utenti.TextBox3.Text & " " & Utenti.Label7.Text
                area = Utenti.ComboBox1.Text
                sola = Utenti.CheckBox6.Checked
                scadenze = Utenti.CheckBox4.Checked
                ' The record is given up without a save before the form closes.
                Utenti.CmdRinuncia.PerformClick()
                Utenti.CmdFine.PerformClick()
            End Sub)
        ' With a predicate, Assert.Single passes only when exactly one collected text contains the
        ' words.
        Assert.Single(messaggi, Function(m) m.Contains("Record non trovato"))
        Assert.True(aperto)
        Assert.Equal("Utente dimostrativo", nome)
        Assert.Equal("2 Utente limitato", tipo)
        Assert.Equal("AMMINISTRAZIONE", area)
        Assert.True(sola)
        Assert.False(scadenze)
    End Sub

    ' Typing in the search box (labelled Codice, Enter searches the code) brings the row of that
    ' code into view.
    <Fact>
    Sub Users_typing_a_code_in_the_search_box_scrolls_to_its_row()
        ' The rows are inserted before the form opens, so the connection is made here. Collega
        ' does nothing when Db is already open.
        Collega()
        Dim cima = -1
        Try
            For i = 1 To 40
                ' The "00" format pads the number, giving codes PROVA01 to PROVA40. With ADMIN and
                ' DEMO, the list then has 42 rows.
                Db.Execute("INSERT INTO AA_Utenti (Codice, Nome) VALUES ('PROVA" & i.ToString("00") & "', 'Utente prova " & i.ToString("00") & "')")
            Next
            ApriUtenti(MsgBoxResult.Ok,
                Sub(f)
                    ' Setting Text raises TextChanged without any Enter. The top row is read right
                    ' after, in the same step.
                    Utenti.TxtCerca.Text = "PROVA40"
                    cima = Utenti.ListView1.TopItem.Index
                    Utenti.TxtCerca.Text = ""
                    Utenti.CmdFine.PerformClick()
                End Sub)
        Finally
            ' In the Finally, so the 40 rows are removed even when the run fails; LIKE 'PROVA%'
            ' matches all of them.
            Db.Execute("DELETE FROM AA_Utenti WHERE Codice LIKE 'PROVA%'")
        End Try
        ' A top row index above 10 shows that the list scrolled down from its start.
        Assert.True(cima > 10, "top row " & cima)
    End Sub

    ' The user type: F4 in its box and the button next to it list AA_Tbl_TipiUtente (Descrizione,
    ' Tipo); the row picked fills the box and the description.
    <Fact>
    Sub Users_user_type_picked_from_the_list_with_F4_and_with_the_button()
        Dim conF4 = "", conTasto = ""
        ' The first step presses F4 and blocks inside the pick list that opens. The timer hands
        ' that list, now on top, the second step, which picks Direzione and closes it. The first
        ' step then goes on, opens the list again with Button3, and the third step answers it. The
        ' fourth step discards the record and closes the form.
        ApriUtenti(MsgBoxResult.Ok,
            Sub(f)
                Utenti.TxtCerca.Text = "DEMO"
                Invio(Utenti, "TxtCerca_KeyPress", Utenti.TxtCerca)
                Chiama(Utenti, "TextBox3_KeyDown", Utenti.TextBox3, New KeyEventArgs(Keys.F4))
                conF4 = Utenti.TextBox3.Text & " " & Utenti.Label7.Text
                Utenti.Button3.PerformClick()
                conTasto = Utenti.TextBox3.Text & " " & Utenti.Label7.Text
            End Sub,
            Sub(f) Scegli(f, "Direzione"),
            Sub(f) Scegli(f, "Utente"),
            Sub(f)
                Utenti.CmdRinuncia.PerformClick()
                Utenti.CmdFine.PerformClick()
            End Sub)
        Assert.Equal("3 Direzione", conF4)
        Assert.Equal("1 Utente", conTasto)
        ' The type stays 2 in the table, because CmdRinuncia dropped both picks without a save.
        Assert.Equal(2, CInt(Valore("SELECT TipoUtente FROM AA_Utenti WHERE Codice = 'DEMO'")))
    End Sub

    ' Picks in the pick list the row whose first column is testo, with a double click.
    Private Sub Scegli(ByVal f As Form, ByVal testo As String)
        ' The cast fails the step if the window on top is not the pick list.
        Dim elenco = DirectCast(f, Frmelenco)
        ' The selection is cleared first, so the handler finds only the row chosen here.
        elenco.ListView1.SelectedItems.Clear()
        ' Matches on SubItems(1), the second column. First throws when no row matches, which fails
        ' the step.
        elenco.ListView1.Items.Cast(Of ListViewItem)().First(Function(i) i.SubItems(1).Text = testo).Selected = True
        Chiama(elenco, "ListView1_DoubleClick", elenco.ListView1, EventArgs.Empty)
    End Sub

    ' A new user gets the password 1234567890 expiring in 60 days and the rights ticked; logging in
    ' with it reads them back (LoginForm1 and the button panel Frm_Menu, as FrmMDI_Load shows them).
    <Fact>
    Sub Users_new_user_saved_with_the_default_password_and_its_rights_are_read_at_login()
        Dim righe = 0
        ' Session globals the login overwrites, kept as text. The Finally converts them back and
        ' restores them, so later tests run as ADMIN again.
        Dim salva = {NomeUtente, CStr(TipoUtente), UserPGM, PasswordPGM, CStr(Abil_InputExtraCF), CStr(Abil_GH_Budget), ScadenzeArea, CStr(ScadenzeReadOnly)}
        Dim menu As Frm_Menu = Nothing
        Try
            ApriUtenti(MsgBoxResult.Ok,
                Sub(f)
                    Utenti.CmdNuovo.PerformClick()
                    Utenti.TextBox1.Text = "ROSSI"
                    Utenti.TextBox2.Text = "Mario Rossi"
                    Utenti.TextBox3.Text = "1"
                    Utenti.TextBox4.Text = "'IE', 'US'"
                    ' All seven boxes are cleared first, whatever CmdNuovo left, so the saved
                    ' rights come only from the four boxes ticked next.
                    For Each c In {Utenti.CheckBox1, Utenti.CheckBox2, Utenti.CheckBox4, Utenti.CheckBox5, Utenti.CheckBox7, Utenti.CheckBox10, Utenti.CheckBox11}
                        c.Checked = False
                    Next
                    Utenti.CheckBox2.Checked = True
                    Utenti.CheckBox4.Checked = True
                    Utenti.CheckBox10.Checked = True
                    Utenti.CheckBox7.Checked = True
                    Utenti.ComboBox1.Text = "LEGALE"
                    Utenti.CheckBox6.Checked = True
                    Utenti.CmdRegistra.PerformClick()
                    ' Three rows: ADMIN, DEMO and ROSSI.
                    righe = Utenti.ListView1.Items.Count
                    Utenti.CmdFine.PerformClick()
                End Sub)
            Assert.Equal(3, righe)
            ' CONCAT_WS joins the fields with '|'. ReadOnlyScadenze + 0 turns the bit column into
            ' a number, so the ticked box reads as 1.
            Assert.Equal("Mario Rossi|1|'IE', 'US'|010101000|2|LEGALE|1|0",
                         CStr(Valore("SELECT CONCAT_WS('|', Nome, TipoUtente, AziendeOrdini, Abilitazioni, Autorizzazioni, AreaScadenze, ReadOnlyScadenze + 0, InputExtraCF) FROM AA_Utenti WHERE Codice = 'ROSSI'")))
            Assert.Equal(GetMd5Hash("1234567890"), CStr(Valore("SELECT PassWord FROM AA_Utenti WHERE Codice = 'ROSSI'")))
            ' The expiry date is 60 days from today.
            Assert.Equal(Today.AddDays(60), CDate(Valore("SELECT DataScadenzaPW FROM AA_Utenti WHERE Codice = 'ROSSI'")))

            ' A fresh LoginForm1, not the instance FrmMDI used. The handler fills only this
            ' window, and ComeUtente answers any message box the window raises.
            Dim login As New LoginForm1
            ComeUtente(Sub() login.ShowDialog(),
                Sub(f)
                    If f IsNot login Then Exit Sub
                    login.UsernameTextBox.Text = "ROSSI"
                    login.PasswordTextBox.Text = "1234567890"
                    login.OK.PerformClick()
                End Sub)
            ' The login has written ROSSI's type, area and rights into the session globals.
            Assert.Equal("ROSSI", NomeUtente)
            Assert.Equal(1, TipoUtente)
            Assert.Equal("LEGALE", ScadenzeArea)
            Assert.True(ScadenzeReadOnly)
            Assert.False(Abil_InputExtraCF)
            ' A new Frm_Menu takes its buttons from those globals when it is shown.
            menu = New Frm_Menu
            menu.Show()
            Assert.True(menu.CmdScadenziario.Visible)
            Assert.True(menu.CmdSardinia.Visible)
            Assert.False(menu.CmdRiprendi.Visible)
        Finally
            ' The menu is closed and the globals restored before the row is deleted.
            If menu IsNot Nothing Then menu.Close()
            NomeUtente = salva(0) : TipoUtente = CInt(salva(1)) : UserPGM = salva(2) : PasswordPGM = salva(3)
            Abil_InputExtraCF = CBool(salva(4)) : Abil_GH_Budget = CBool(salva(5)) : ScadenzeArea = salva(6) : ScadenzeReadOnly = CBool(salva(7))
            Db.Execute("DELETE FROM AA_Utenti WHERE Codice = 'ROSSI'")
        End Try
    End Sub

    <Fact>
    Sub Users_edited_user_keeps_code_and_password_and_saves_the_rights()
        Try
            ApriUtenti(MsgBoxResult.Ok,
                Sub(f)
                    Utenti.TxtCerca.Text = "DEMO"
                    Invio(Utenti, "TxtCerca_KeyPress", Utenti.TxtCerca)
                    Utenti.TextBox2.Text = "Utente di prova"
                    Utenti.CheckBox4.Checked = True
                    Utenti.CheckBox6.Checked = False
                    Utenti.ComboBox1.Text = ""
                    Utenti.CmdRegistra.PerformClick()
                    Utenti.CmdFine.PerformClick()
                End Sub)
            ' The empty area shows as nothing between two pipes: CONCAT_WS drops NULL values but
            ' not empty strings. The password hash is DEMO's own, so an edit leaves the password
            ' alone.
            Assert.Equal("Utente di prova|2|'IE'|000100000||0|fe9d483299598c8a8a7727714d57daa4",
                         CStr(Valore("SELECT CONCAT_WS('|', Nome, TipoUtente, AziendeOrdini, Abilitazioni, AreaScadenze, ReadOnlyScadenze + 0, PassWord) FROM AA_Utenti WHERE Codice = 'DEMO'")))
            ' Still two users: the edit changed DEMO in place.
            Assert.Equal(2L, CLng(Valore("SELECT COUNT(*) FROM AA_Utenti")))
        Finally
            ' Puts back every field the edit changed, with Abilitazioni and UltimoAggiornamento,
            ' so other tests see the seed row.
            Db.Execute("UPDATE AA_Utenti SET Nome = 'Utente dimostrativo', Abilitazioni = '000000000', AreaScadenze = 'AMMINISTRAZIONE', ReadOnlyScadenze = b'1', UltimoAggiornamento = '2026-01-01 08:00:00' WHERE Codice = 'DEMO'")
        End Try
    End Sub

    ' Registra refuses an unknown user type, then empty required fields (coloured), then a code
    ' that exists.
    <Fact>
    Sub Users_save_refuses_unknown_type_empty_required_fields_and_an_existing_code()
        Dim colore As Drawing.Color
        ' The checks are met in order: type 9 is not found; then type 1 with an empty name misses
        ' a required field; then the code DEMO exists. Each refusal raises one box, answered Ok,
        ' and leaves the record open for the next try.
        Dim messaggi = ApriUtenti(MsgBoxResult.Ok,
            Sub(f)
                Utenti.CmdNuovo.PerformClick()
                Utenti.TextBox1.Text = "NUOVO"
                Utenti.TextBox2.Text = "Utente nuovo"
                Utenti.TextBox3.Text = "9"
                Utenti.TextBox4.Text = "*"
                Utenti.CmdRegistra.PerformClick()
                Utenti.TextBox3.Text = "1"
                Utenti.TextBox2.Text = ""
                Utenti.CmdRegistra.PerformClick()
                ' Read right after the refusal, while the empty required box is coloured.
                colore = Utenti.TextBox2.BackColor
                Utenti.TextBox1.Text = "DEMO"
                Utenti.TextBox2.Text = "Doppione"
                Utenti.CmdRegistra.PerformClick()
                Utenti.CmdRinuncia.PerformClick()
                Utenti.CmdFine.PerformClick()
            End Sub)
        Assert.Equal(3, messaggi.Count)
        Assert.Contains("Codice tipo utente inesistente", messaggi(0))
        Assert.Contains("I campi obbligatori devono essere riempiti", messaggi(1))
        Assert.Contains("Record già esistente", messaggi(2))
        ' ToArgb compares the colour values only; Color equality would also compare whether each
        ' colour was built from a name.
        Assert.Equal(coloreCampiObbligatori.ToArgb(), colore.ToArgb())
        ' Nothing was saved: still two users, and DEMO keeps its name.
        Assert.Equal(2L, CLng(Valore("SELECT COUNT(*) FROM AA_Utenti")))
        Assert.Equal("Utente dimostrativo", CStr(Valore("SELECT Nome FROM AA_Utenti WHERE Codice = 'DEMO'")))
    End Sub

    ' Delete asks first (No keeps the user), is refused on a new record, and takes the user out of
    ' the list.
    <Fact>
    Sub Users_delete_asks_confirmation_and_the_list_drops_the_user()
        Collega()
        Db.Execute("INSERT INTO AA_Utenti (Codice, Nome) VALUES ('ELIM', 'Utente da eliminare')")
        Try
            ' Every box is answered No: first the refusal to delete a new record, then the
            ' confirmation for ELIM.
            Dim no = ApriUtenti(MsgBoxResult.No,
                Sub(f)
                    Utenti.CmdNuovo.PerformClick()
                    Utenti.CmdCancella.PerformClick()
                    Utenti.CmdRinuncia.PerformClick()
                    Utenti.TxtCerca.Text = "ELIM"
                    Invio(Utenti, "TxtCerca_KeyPress", Utenti.TxtCerca)
                    Utenti.CmdCancella.PerformClick()
                    Utenti.CmdRinuncia.PerformClick()
                    Utenti.CmdFine.PerformClick()
                End Sub)
            Assert.Contains("Funzione non disponibile", no(0))
            Assert.Contains("cancellare il record corrente", no(1))
            Assert.Equal(1L, CLng(Valore("SELECT COUNT(*) FROM AA_Utenti WHERE Codice = 'ELIM'")))
            Dim elenco As String() = Nothing
            ' A second run, because a run answers all its boxes alike; here the confirmation is
            ' answered Yes.
            ApriUtenti(MsgBoxResult.Yes,
                Sub(f)
                    Utenti.TxtCerca.Text = "ELIM"
                    Invio(Utenti, "TxtCerca_KeyPress", Utenti.TxtCerca)
                    Utenti.CmdCancella.PerformClick()
                    ' Read right after the delete, showing the list drops the row without being
                    ' reopened.
                    elenco = Colonna(Utenti.ListView1, 2)
                    Utenti.CmdFine.PerformClick()
                End Sub)
            Assert.Equal(0L, CLng(Valore("SELECT COUNT(*) FROM AA_Utenti WHERE Codice = 'ELIM'")))
            Assert.Equal({"ADMIN", "DEMO"}, elenco)
        Finally
            Db.Execute("DELETE FROM AA_Utenti WHERE Codice = 'ELIM'")
        End Try
    End Sub

    <Fact>
    Sub Users_reset_password_sets_1234567890()
        Try
            Dim messaggi = ApriUtenti(MsgBoxResult.Ok,
                Sub(f)
                    Utenti.TxtCerca.Text = "DEMO"
                    Invio(Utenti, "TxtCerca_KeyPress", Utenti.TxtCerca)
                    ' Button1 resets the open user's password and raises one box, answered Ok.
                    Utenti.Button1.PerformClick()
                    Utenti.CmdRinuncia.PerformClick()
                    Utenti.CmdFine.PerformClick()
                End Sub)
            Assert.Contains("Password resettata", messaggi.Single())
            Assert.Equal(GetMd5Hash("1234567890"), CStr(Valore("SELECT PassWord FROM AA_Utenti WHERE Codice = 'DEMO'")))
            ' ADMIN's stored hash is unchanged: the reset touches only the open user.
            Assert.Equal("21116c86a1014b6bfdd29734201ca434", CStr(Valore("SELECT PassWord FROM AA_Utenti WHERE Codice = 'ADMIN'")))
        Finally
            ' Restores DEMO's hash, the value the edit test expects.
            Db.Execute("UPDATE AA_Utenti SET PassWord = 'fe9d483299598c8a8a7727714d57daa4' WHERE Codice = 'DEMO'")
        End Try
    End Sub

    ' The form is shown again from the menu (its Load runs again): the office list and the boxes
    ' placed for a non-Milan site stay as they were the first time.
    <Fact>
    Sub Users_form_opened_again_lists_each_office_once()
        Dim voci As New List(Of Integer), alto As New List(Of Integer)
        For volta = 1 To 2
            ' Each opening runs the form's Load again, and each adds one count and one position.
            ApriUtenti(MsgBoxResult.Ok,
                Sub(f)
                    voci.Add(Utenti.ComboBox1.Items.Count)
                    alto.Add(Utenti.CheckBox7.Top)
                    Utenti.CmdFine.PerformClick()
                End Sub)
        Next
        ' Four entries both times, the empty entry and the three offices, so the second Load does
        ' not add them again.
        Assert.Equal({4, 4}, voci)
        Assert.Equal(alto(0), alto(1))
    End Sub

    ' A code changed while editing is not saved (no such row); the form goes on working.
    <Fact>
    Sub Users_a_changed_code_is_not_saved_and_the_form_goes_on()
        Dim nome = ""
        Dim messaggi = ApriUtenti(MsgBoxResult.Ok,
            Sub(f)
                Utenti.TxtCerca.Text = "DEMO"
                Invio(Utenti, "TxtCerca_KeyPress", Utenti.TxtCerca)
                Utenti.TextBox1.Text = "DEMO2"
                Utenti.CmdRegistra.PerformClick()
                Utenti.CmdRinuncia.PerformClick()
                Utenti.TxtCerca.Text = "ADMIN"
                Invio(Utenti, "TxtCerca_KeyPress", Utenti.TxtCerca)
                nome = Utenti.TextBox2.Text
                Utenti.CmdRinuncia.PerformClick()
                Utenti.CmdFine.PerformClick()
            End Sub)
        Assert.Single(messaggi)
        Assert.Equal("Amministratore", nome)
        Assert.Equal(0L, CLng(Valore("SELECT COUNT(*) FROM AA_Utenti WHERE Codice = 'DEMO2'")))
    End Sub

    ' ------------------------------------------------------------------------------------ offices

    Private ReadOnly Property Uffici As FrmUffici
        Get
            Return Forms.FrmUffici
        End Get
    End Property

    Private Function ApriUffici(ByVal risposta As MsgBoxResult, ByVal ParamArray passi() As Action(Of Form)) As List(Of String)
        ' MenuItem58 of the main window opens the offices form.
        Return Gioca(Uffici, Sub() Forms.FrmMDI.MenuItem58.PerformClick(), risposta, passi)
    End Function

    <Fact>
    Sub Offices_list_by_name_Enter_opens_the_first_row_a_column_click_sorts()
        Dim prima As String() = Nothing, dopo1 As String() = Nothing, dopo2 As String() = Nothing, mail = "", primo = ""
        ApriUffici(MsgBoxResult.Ok,
            Sub(f)
                ' No selection is made here, and Enter on the list as loaded opens its first row,
                ' ACQUISTI. The later test clears the selection first and expects nothing to open.
                Invio(Uffici, "ListView1_KeyPress", Uffici.ListView1)
                primo = Uffici.TextBox1.Text
                Uffici.CmdRinuncia.PerformClick()
                prima = Colonna(Uffici.ListView1, 1)
                ' Items(2) is the third row, LEGALE; column 2 holds the mail.
                mail = Uffici.ListView1.Items(2).SubItems(2).Text
                Chiama(Uffici, "ListView1_ColumnClick", Uffici.ListView1, New ColumnClickEventArgs(1))
                dopo1 = Colonna(Uffici.ListView1, 1)
                Chiama(Uffici, "ListView1_ColumnClick", Uffici.ListView1, New ColumnClickEventArgs(1))
                dopo2 = Colonna(Uffici.ListView1, 1)
                Uffici.CmdFine.PerformClick()
            End Sub)
        Assert.Equal("ACQUISTI", primo)
        Assert.Equal({"ACQUISTI", "AMMINISTRAZIONE", "LEGALE"}, prima)
        Assert.Equal("legale@azienda.example", mail)
        ' The first click keeps the ascending order the list loaded with; the second click
        ' reverses it.
        Assert.Equal(prima, dopo1)
        Assert.Equal({"LEGALE", "AMMINISTRAZIONE", "ACQUISTI"}, dopo2)
    End Sub

    ' After looking at an office and going back, New takes a new office, which then is an area
    ' FrmUtenti offers.
    <Fact>
    Sub Offices_new_office_after_viewing_one_is_saved_and_offered_to_users()
        Dim chiave = False, elenco As String() = Nothing, aree As String() = Nothing
        Try
            ApriUffici(MsgBoxResult.Ok,
                Sub(f)
                    Uffici.TxtCerca.Text = "LEGALE"
                    Invio(Uffici, "TxtCerca_KeyPress", Uffici.TxtCerca)
                    Uffici.CmdRinuncia.PerformClick()
                    ' LEGALE was viewed with its key box locked; New must unlock it again, which
                    ' chiave records.
                    Uffici.CmdNuovo.PerformClick()
                    chiave = Uffici.TextBox1.Enabled
                    Uffici.TextBox1.Text = "TESORERIA"
                    Uffici.TextBox2.Text = "tesoreria@azienda.example"
                    Uffici.CmdRegistra.PerformClick()
                    elenco = Colonna(Uffici.ListView1, 1)
                    Uffici.CmdFine.PerformClick()
                End Sub)
            ' A fresh opening of the users form reloads its areas, which now include the new
            ' office.
            ApriUtenti(MsgBoxResult.Ok,
                Sub(f)
                    aree = Utenti.ComboBox1.Items.Cast(Of Object)().Select(Function(x) CStr(x)).ToArray()
                    Utenti.CmdFine.PerformClick()
                End Sub)
        Finally
            Db.Execute("DELETE FROM AA_Uffici WHERE Ufficio = 'TESORERIA'")
        End Try
        ' The asserts come after the Finally but use values captured during the steps.
        Assert.True(chiave)
        Assert.Equal({"ACQUISTI", "AMMINISTRAZIONE", "LEGALE", "TESORERIA"}, elenco)
        Assert.Equal({"", "ACQUISTI", "AMMINISTRAZIONE", "LEGALE", "TESORERIA"}, aree)
    End Sub

    ' An office opened from the list keeps its name (the key box is locked) and saves its mail.
    <Fact>
    Sub Offices_edited_office_saves_its_mail()
        ' Starts True, so the False assert proves the box was read and found locked.
        Dim chiave = True
        Try
            ApriUffici(MsgBoxResult.Ok,
                Sub(f)
                    Uffici.ListView1.SelectedItems.Clear()
                    ' Items(2) is LEGALE in the order the list loads.
                    Uffici.ListView1.Items(2).Selected = True
                    Chiama(Uffici, "ListView1_DoubleClick", Uffici.ListView1, EventArgs.Empty)
                    chiave = Uffici.TextBox1.Enabled
                    Uffici.TextBox2.Text = "ufficio.legale@azienda.example"
                    Uffici.CmdRegistra.PerformClick()
                    Uffici.CmdFine.PerformClick()
                End Sub)
            Assert.False(chiave)
            Assert.Equal("ufficio.legale@azienda.example", CStr(Valore("SELECT Mail FROM AA_Uffici WHERE Ufficio = 'LEGALE'")))
            ' Still three offices: the edit added no row.
            Assert.Equal(3L, CLng(Valore("SELECT COUNT(*) FROM AA_Uffici")))
        Finally
            Db.Execute("UPDATE AA_Uffici SET Mail = 'legale@azienda.example' WHERE Ufficio = 'LEGALE'")
        End Try
    End Sub

    ' Registra wants an "@" and a "." in the mail, then both fields, and refuses an office that
    ' exists.
    <Fact>
    Sub Offices_save_refuses_a_mail_without_at_or_dot_empty_fields_and_an_existing_office()
        Dim messaggi = ApriUffici(MsgBoxResult.Ok,
            Sub(f)
                Uffici.CmdNuovo.PerformClick()
                Uffici.TextBox1.Text = "NUOVO"
                Uffici.TextBox2.Text = "nuovo.azienda.example"
                ' The first mail has dots but no "@", so the "chiocciola" check refuses it.
                Uffici.CmdRegistra.PerformClick()
                Uffici.TextBox2.Text = "nuovo@azienda"
                ' The second mail has an "@" but no dot.
                Uffici.CmdRegistra.PerformClick()
                Uffici.TextBox1.Text = ""
                Uffici.TextBox2.Text = "nuovo@azienda.example"
                ' A valid mail with an empty office name hits the required-field check.
                Uffici.CmdRegistra.PerformClick()
                Uffici.TextBox1.Text = "LEGALE"
                ' LEGALE already exists, so the fourth save is refused too.
                Uffici.CmdRegistra.PerformClick()
                Uffici.CmdRinuncia.PerformClick()
                Uffici.CmdFine.PerformClick()
            End Sub)
        Assert.Equal(4, messaggi.Count)
        Assert.Contains("chiocciola", messaggi(0))
        Assert.Contains("almeno un punto", messaggi(1))
        Assert.Contains("I campi obbligatori devono essere riempiti", messaggi(2))
        Assert.Contains("Record già esistente", messaggi(3))
        Assert.Equal(3L, CLng(Valore("SELECT COUNT(*) FROM AA_Uffici")))
        Assert.Equal("legale@azienda.example", CStr(Valore("SELECT Mail FROM AA_Uffici WHERE Ufficio = 'LEGALE'")))
    End Sub

    ' Enter with no row selected opens nothing. A save that fails, the office being deleted
    ' meanwhile, leaves search and save working.
    <Fact>
    Sub Offices_Enter_without_a_row_opens_nothing_and_a_failed_save_leaves_search_and_save_working()
        Dim aperto = True
        Collega()
        Db.Execute("INSERT INTO AA_Uffici (Ufficio, Mail) VALUES ('ARCHIVIO', 'archivio@azienda.example')")
        Try
            Dim messaggi = ApriUffici(MsgBoxResult.Ok,
                Sub(f)
                    Uffici.ListView1.SelectedItems.Clear()
                    Invio(Uffici, "ListView1_KeyPress", Uffici.ListView1)
                    aperto = Uffici.GroupBox2.Visible
                    Uffici.TxtCerca.Text = "ARCHIVIO"
                    Invio(Uffici, "TxtCerca_KeyPress", Uffici.TxtCerca)
                    ' The office is deleted through the shared connection while its record is
                    ' open, so the next save finds no row. That failure raises the only message
                    ' box of the run.
                    Db.Execute("DELETE FROM AA_Uffici WHERE Ufficio = 'ARCHIVIO'")
                    Uffici.TextBox2.Text = "archivio2@azienda.example"
                    Uffici.CmdRegistra.PerformClick()
                    Uffici.CmdRinuncia.PerformClick()
                    Uffici.TxtCerca.Text = "LEGALE"
                    ' Searching and saving LEGALE after the failure shows the form still works.
                    Invio(Uffici, "TxtCerca_KeyPress", Uffici.TxtCerca)
                    Uffici.TextBox2.Text = "ufficio.legale@azienda.example"
                    Uffici.CmdRegistra.PerformClick()
                    Uffici.CmdFine.PerformClick()
                End Sub)
            Assert.False(aperto)
            Assert.Single(messaggi)
            Assert.Equal("ufficio.legale@azienda.example", CStr(Valore("SELECT Mail FROM AA_Uffici WHERE Ufficio = 'LEGALE'")))
        Finally
            Db.Execute("DELETE FROM AA_Uffici WHERE Ufficio = 'ARCHIVIO'")
            Db.Execute("UPDATE AA_Uffici SET Mail = 'legale@azienda.example' WHERE Ufficio = 'LEGALE'")
        End Try
    End Sub

    <Fact>
    Sub Offices_delete_asks_confirmation_and_the_list_drops_the_office()
        Collega()
        Db.Execute("INSERT INTO AA_Uffici (Ufficio, Mail) VALUES ('ARCHIVIO', 'archivio@azienda.example')")
        Try
            ' Every box is answered No, as in the users test.
            Dim no = ApriUffici(MsgBoxResult.No,
                Sub(f)
                    Uffici.CmdNuovo.PerformClick()
                    Uffici.CmdCancella.PerformClick()
                    Uffici.CmdRinuncia.PerformClick()
                    Uffici.TxtCerca.Text = "ARCHIVIO"
                    Invio(Uffici, "TxtCerca_KeyPress", Uffici.TxtCerca)
                    Uffici.CmdCancella.PerformClick()
                    Uffici.CmdRinuncia.PerformClick()
                    Uffici.CmdFine.PerformClick()
                End Sub)
            Assert.Contains("Funzione non disponibile", no(0))
            Assert.Contains("cancellare il record corrente", no(1))
            Assert.Equal(1L, CLng(Valore("SELECT COUNT(*) FROM AA_Uffici WHERE Ufficio = 'ARCHIVIO'")))
            Dim elenco As String() = Nothing
            ApriUffici(MsgBoxResult.Yes,
                Sub(f)
                    Uffici.TxtCerca.Text = "ARCHIVIO"
                    Invio(Uffici, "TxtCerca_KeyPress", Uffici.TxtCerca)
                    Uffici.CmdCancella.PerformClick()
                    elenco = Colonna(Uffici.ListView1, 1)
                    Uffici.CmdFine.PerformClick()
                End Sub)
            Assert.Equal(0L, CLng(Valore("SELECT COUNT(*) FROM AA_Uffici WHERE Ufficio = 'ARCHIVIO'")))
            ' The list is back to the three seed offices.
            Assert.Equal({"ACQUISTI", "AMMINISTRAZIONE", "LEGALE"}, elenco)
        Finally
            Db.Execute("DELETE FROM AA_Uffici WHERE Ufficio = 'ARCHIVIO'")
        End Try
    End Sub

    ' ------------------------------------------------------------------------------------ contract types

    Private ReadOnly Property Tipi As Frm_TipoContratto
        Get
            Return Forms.Frm_TipoContratto
        End Get
    End Property

    Private Function ApriTipi(ByVal risposta As MsgBoxResult, ByVal ParamArray passi() As Action(Of Form)) As List(Of String)
        ' MenuItem56 of the main window opens the contract types form.
        Return Gioca(Tipi, Sub() Forms.FrmMDI.MenuItem56.PerformClick(), risposta, passi)
    End Function

    Private Function Righe() As String()
        ' Reads rows 1 to 4 of grid column 0; row 0 is not read.
        Return Enumerable.Range(1, 4).Select(Function(r) CStr(Tipi.Grd1.Cell(r, 0).Text)).ToArray()
    End Function

    Private Function Dettagli(ByVal codice As Integer) As String
        ' GROUP_CONCAT gives "Riga:Descrizione" for each detail row, in row order, joined with
        ' '|'. For example, rows 1 Targa and 3 Scadenza bollo give "1:Targa|3:Scadenza bollo".
        Return CStr(Valore("SELECT GROUP_CONCAT(CONCAT(Riga, ':', Descrizione) ORDER BY Riga SEPARATOR '|') FROM SC_TipoContrattoDettagli WHERE CodiceContratto = " & codice))
    End Function

    <Fact>
    Sub Contract_types_list_Enter_opens_the_first_row_sorts_codes_as_numbers_and_descriptions()
        Dim titolo = "", prima As String() = Nothing, dopo1 As String() = Nothing, dopo2 As String() = Nothing, descr As String() = Nothing, primo = "", nessuno = False
        ApriTipi(MsgBoxResult.Ok,
            Sub(f)
                titolo = Tipi.Text
                ' Enter on the list opens the first row, code 1, whose description is Locazione.
                Invio(Tipi, "ListView1_KeyPress", Tipi.ListView1)
                primo = Tipi.TextBoxDescrizione.Text
                Tipi.CmdRinuncia.PerformClick()
                ' Enter with no row picked opens nothing.
                Tipi.ListView1.SelectedItems.Clear()
                Invio(Tipi, "ListView1_KeyPress", Tipi.ListView1)
                nessuno = Tipi.GroupBox1.Visible
                prima = Colonna(Tipi.ListView1, 1)
                ' In the list, column 1 holds the code and column 2 the description.
                Chiama(Tipi, "ListView1_ColumnClick", Tipi.ListView1, New ColumnClickEventArgs(1))
                dopo1 = Colonna(Tipi.ListView1, 1)
                Chiama(Tipi, "ListView1_ColumnClick", Tipi.ListView1, New ColumnClickEventArgs(1))
                dopo2 = Colonna(Tipi.ListView1, 1)
                Chiama(Tipi, "ListView1_ColumnClick", Tipi.ListView1, New ColumnClickEventArgs(2))
                descr = Colonna(Tipi.ListView1, 2)
                Tipi.CmdFine.PerformClick()
            End Sub)
        Assert.Equal("Gestione tipo contratto", titolo)
        Assert.Equal("Locazione", primo)
        Assert.True(nessuno)
        Assert.Equal({"1", "2", "3", "4"}, prima)
        Assert.Equal(prima, dopo1)
        Assert.Equal({"4", "3", "2", "1"}, dopo2)
        ' Assicurazione incendio before Assicurazione RC needs a case-insensitive comparison;
        ' ordinal order would put the capital R before the lowercase i.
        Assert.Equal({"Assicurazione incendio", "Assicurazione RC", "Locazione", "Manutenzione impianti"}, descr)
    End Sub

    ' A type opened from the list shows its description and its detail rows in the grid.
    <Fact>
    Sub Contract_types_opened_type_shows_its_detail_rows()
        Dim descr = "", righe1 As String() = Nothing, righe3 As String() = Nothing
        ApriTipi(MsgBoxResult.Ok,
            Sub(f)
                Tipi.ListView1.SelectedItems.Clear()
                ' Items(0) is type 1; it is opened with the same double click handler the pick
                ' list uses.
                Tipi.ListView1.Items(0).Selected = True
                Chiama(Tipi, "ListView1_DoubleClick", Tipi.ListView1, EventArgs.Empty)
                descr = Tipi.TextBoxDescrizione.Text
                righe1 = Righe()
                Tipi.CmdRinuncia.PerformClick()
                ' The search box takes a code; Enter opens type 3, which has a single detail row.
                Tipi.TxtCerca.Text = "3"
                Invio(Tipi, "TxtCerca_KeyPress", Tipi.TxtCerca)
                righe3 = Righe()
                Tipi.CmdRinuncia.PerformClick()
                Tipi.CmdFine.PerformClick()
            End Sub)
        Assert.Equal("Locazione", descr)
        ' Empty grid rows read as empty strings.
        Assert.Equal({"Immobile", "Canone annuo", "", ""}, righe1)
        Assert.Equal({"Impianto", "", "", ""}, righe3)
    End Sub

    ' A new type takes the highest code plus one and its non-empty grid rows, by row number.
    <Fact>
    Sub Contract_types_new_type_saved_with_its_detail_rows()
        Dim elenco As String() = Nothing
        Try
            ApriTipi(MsgBoxResult.Ok,
                Sub(f)
                    Tipi.CmdNuovo.PerformClick()
                    Tipi.TextBoxDescrizione.Text = "Noleggio auto"
                    ' The new type takes code 5, the highest seed code 4 plus one.
                    Tipi.Grd1.Cell(1, 0).Text = "Targa"
                    ' Row 2 is left empty: it is not saved, and row 3 keeps its number instead of
                    ' moving up to 2.
                    Tipi.Grd1.Cell(3, 0).Text = "Scadenza bollo"
                    Tipi.CmdRegistra.PerformClick()
                    elenco = Colonna(Tipi.ListView1, 2)
                    Tipi.CmdFine.PerformClick()
                End Sub)
            Assert.Equal("Noleggio auto", CStr(Valore("SELECT Descrizione FROM SC_TipoContratto WHERE CodiceTipoContratto = 5")))
            Assert.Equal("1:Targa|3:Scadenza bollo", Dettagli(5))
            ' The list is in code order, so type 5 comes last.
            Assert.Equal("Noleggio auto", elenco.Last())
        Finally
            ' Detail rows are deleted before their type.
            Db.Execute("DELETE FROM SC_TipoContrattoDettagli WHERE CodiceContratto = 5")
            Db.Execute("DELETE FROM SC_TipoContratto WHERE CodiceTipoContratto = 5")
        End Try
    End Sub

    <Fact>
    Sub Contract_types_edited_type_saves_description_and_rows()
        Try
            ApriTipi(MsgBoxResult.Ok,
                Sub(f)
                    Tipi.TxtCerca.Text = "3"
                    Invio(Tipi, "TxtCerca_KeyPress", Tipi.TxtCerca)
                    Tipi.TextBoxDescrizione.Text = "Manutenzione impianti e macchine"
                    ' Row 2 was empty in type 3; this adds it.
                    Tipi.Grd1.Cell(2, 0).Text = "Fornitore"
                    Tipi.CmdRegistra.PerformClick()
                    Tipi.CmdFine.PerformClick()
                End Sub)
            Assert.Equal("Manutenzione impianti e macchine", CStr(Valore("SELECT Descrizione FROM SC_TipoContratto WHERE CodiceTipoContratto = 3")))
            Assert.Equal("1:Impianto|2:Fornitore", Dettagli(3))
            ' Still four types: the edit saved in place.
            Assert.Equal(4L, CLng(Valore("SELECT COUNT(*) FROM SC_TipoContratto")))
        Finally
            Db.Execute("UPDATE SC_TipoContratto SET Descrizione = 'Manutenzione impianti' WHERE CodiceTipoContratto = 3")
            ' Removes only the row the run added; row 1 of type 3 stays.
            Db.Execute("DELETE FROM SC_TipoContrattoDettagli WHERE CodiceContratto = 3 AND Riga = 2")
        End Try
    End Sub

    ' Registra wants a description. A type searched by code after a New given up is opened as
    ' that type: its rows show and saving it adds no copy.
    <Fact>
    Sub Contract_types_save_wants_a_description_and_a_type_searched_after_a_new_is_edited()
        Dim righe1 As String() = Nothing
        Try
            Dim messaggi = ApriTipi(MsgBoxResult.Ok,
                Sub(f)
                    Tipi.CmdNuovo.PerformClick()
                    ' An empty description raises the run's only message box.
                    Tipi.CmdRegistra.PerformClick()
                    Tipi.CmdRinuncia.PerformClick()
                    ' After the New is given up, searching code 1 must open type 1 itself, not the
                    ' new record left behind.
                    Tipi.TxtCerca.Text = "1"
                    Invio(Tipi, "TxtCerca_KeyPress", Tipi.TxtCerca)
                    righe1 = Righe()
                    Tipi.CmdRegistra.PerformClick()
                    Tipi.CmdFine.PerformClick()
                End Sub)
            Assert.Contains("I campi obbligatori devono essere riempiti", messaggi.Single())
            Assert.Equal({"Immobile", "Canone annuo", "", ""}, righe1)
            ' Saving the opened type adds no copy, and its detail rows are unchanged.
            Assert.Equal(4L, CLng(Valore("SELECT COUNT(*) FROM SC_TipoContratto")))
            Assert.Equal("1:Immobile|2:Canone annuo", Dettagli(1))
        Finally
            ' Removes any type above the seed codes, in case a save added a copy.
            Db.Execute("DELETE FROM SC_TipoContrattoDettagli WHERE CodiceContratto > 4")
            Db.Execute("DELETE FROM SC_TipoContratto WHERE CodiceTipoContratto > 4")
        End Try
    End Sub

    ' Delete asks first (No keeps the type), is refused on a new record, and removes the type with
    ' its detail rows.
    <Fact>
    Sub Contract_types_delete_asks_confirmation_and_removes_the_rows_too()
        Collega()
        Db.Execute("INSERT INTO SC_TipoContratto (CodiceTipoContratto, Descrizione) VALUES (9, 'Da eliminare')")
        ' Type 9 gets one detail row, so the delete can be seen to take the detail rows too.
        Db.Execute("INSERT INTO SC_TipoContrattoDettagli (CodiceContratto, Riga, Descrizione) VALUES (9, 1, 'Riga da eliminare')")
        Try
            Dim no = ApriTipi(MsgBoxResult.No,
                Sub(f)
                    Tipi.CmdNuovo.PerformClick()
                    Tipi.CmdCancella.PerformClick()
                    Tipi.CmdRinuncia.PerformClick()
                    Tipi.TxtCerca.Text = "9"
                    Invio(Tipi, "TxtCerca_KeyPress", Tipi.TxtCerca)
                    Tipi.CmdCancella.PerformClick()
                    Tipi.CmdRinuncia.PerformClick()
                    Tipi.CmdFine.PerformClick()
                End Sub)
            Assert.Contains("Funzione non disponibile", no(0))
            Assert.Contains("cancellare il record corrente", no(1))
            ' After the No, the detail row is still there.
            Assert.Equal("1:Riga da eliminare", Dettagli(9))
            Dim elenco As String() = Nothing
            ApriTipi(MsgBoxResult.Yes,
                Sub(f)
                    Tipi.TxtCerca.Text = "9"
                    Invio(Tipi, "TxtCerca_KeyPress", Tipi.TxtCerca)
                    Tipi.CmdCancella.PerformClick()
                    elenco = Colonna(Tipi.ListView1, 1)
                    Tipi.CmdFine.PerformClick()
                End Sub)
            Assert.Equal(0L, CLng(Valore("SELECT COUNT(*) FROM SC_TipoContratto WHERE CodiceTipoContratto = 9")))
            ' Valore returns Nothing when the query gives no row, so a Null result means no detail
            ' row is left.
            Assert.Null(Valore("SELECT Descrizione FROM SC_TipoContrattoDettagli WHERE CodiceContratto = 9"))
            ' The list is back to the four seed codes.
            Assert.Equal({"1", "2", "3", "4"}, elenco)
        Finally
            Db.Execute("DELETE FROM SC_TipoContrattoDettagli WHERE CodiceContratto = 9")
            Db.Execute("DELETE FROM SC_TipoContratto WHERE CodiceTipoContratto = 9")
        End Try
    End Sub

End Class
