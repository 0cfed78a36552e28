' Menu handlers of the main MDI window for exporting and archiving the cash-flow tables and for
' listing data to check. Two handlers write a fixed list of tables into one Excel workbook the
' user picks. Each table's rows are counted first, then the count and the Label3 control go to
' DBase.Esporta_Query_Excel. Only the first of these asks for an archive name and calls Archivia
' after the export. Another handler copies each company's balance-sheet accounts in one
' transaction on the shared connection Db. The list handlers share QryElenco and RSElenco: each
' opens a query, fills Frmelenco through riempio_elenco, shows it modally and then closes the
' recordset.
Partial Public Class FrmMDI
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Flow: pick the workbook path, ask for the archive name, export 14 tables one after another
    ''' into that same file, then call Archivia with the name. Each table goes through the same
    ''' steps: set Label3 to zero width, update the status text, read the row count into N, and
    ''' export with that count. Archivia is reached only after the last export returns; an exception
    ''' in any step leaves the handler at once, so Archivia is not called.
    ''' </summary>
    Private Sub ArchiviazioneStoricaDeiDatiCASHFLOWECreazioneFileExcelConIDettagliToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ArchiviazioneStoricaDeiDatiCASHFLOWECreazioneFileExcelConIDettagliToolStripMenuItem.Click
        'CREAZIONE FILE EXCEL CON DETTAGLIO DI TUTTE LE TABELLE UTILIZZATE PER L'ARCHIVIAZIONE
        Dim OpenEsportaExcel As New SaveFileDialog
        Dim RsEs As ADODB.Recordset
        Dim Nome As String
        Dim NomeArc As String
        ' Row count of the table about to be exported; it is overwritten before every export and
        ' is 0 for an empty table.
        Dim N As Long
        OpenEsportaExcel.Title = "Scegliere dove esportare"
        OpenEsportaExcel.Filter = "All files (*.xlsx)|*.xlsx|All files (*.*)|*.*"
        ' FilterIndex is 1-based, so 1 selects the *.xlsx entry, the first of the two filters.
        OpenEsportaExcel.FilterIndex = 1
        ' Suggested name built from the current time: ForeCash_ followed by year-month-day, an
        ' underscore and hour-minute-second. Two clicks within the same second propose the same
        ' name.
        OpenEsportaExcel.FileName = "ForeCash_" & Format(Now, "yyyy-MM-dd_HHmmss") & ".xlsx"
        ' Cancelling the save dialog ends the handler before the name prompt, so nothing is
        ' counted, exported or archived.
        If OpenEsportaExcel.ShowDialog() = DialogResult.OK Then
            Nome = OpenEsportaExcel.FileName
            'RICHIESTA NOME DA DARE ALL'ARCHIVIAZIONE
            '-----------------------------------------
            NomeArc = InputBox("Nome archiviazione", "Archiviazione periodo cashflow")
            '-----------------------------------------
            ' Cancel gives an empty name too: nothing is exported nor archived.
            If Trim(NomeArc) = "" Then
                MsgBox("Archiviazione annullata: nessun nome indicato.", MsgBoxStyle.Exclamation, "Archiviazione periodo cashflow")
                Exit Sub
            End If
            ' The wait cursor and the visible Label3 stay up for the whole export; both are reset
            ' only on the normal path further down.
            Cursor.Current = Cursors.WaitCursor
            Label3.Visible = True
            ' A single Recordset serves every count. Each Open is paired with a Close before the
            ' next Open, because ADO refuses to open a Recordset that is still open.
            RsEs = New ADODB.Recordset
            Label3.Width = 0
            ' The status text numbers the tables as "n di 14". Adding or removing a table means
            ' renumbering every message in this handler.
            StatusBar1.Panels(3).Text = "Calcolo numero records e preparazione tabella 1 di 14"
            ' Static, read-only cursor on the shared connection Db; the query returns exactly one
            ' row with the column N, which is read on the next line.
            RsEs.Open("Select Count(*) as N from XX_Actual", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            N = RsEs.Fields("N").Value
            RsEs.Close()
            ' Arguments: the query, the target file Nome, a name equal to the table name, a flag,
            ' the row count N and Label3. The flag is True only for this first call and False for
            ' all later ones. Every call writes to the same file Nome, so the flag is the only
            ' argument that sets the first table apart.
            Call DBase.Esporta_Query_Excel("Select * from XX_Actual", Nome, "XX_Actual", True, N, Label3)
            Label3.Width = 0
            StatusBar1.Panels(3).Text = "Calcolo numero records e preparazione tabella 2 di 14"
            RsEs.Open("Select Count(*) as N from XX_Actual_Fittizie", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            N = RsEs.Fields("N").Value
            RsEs.Close()
            ' From here on each block differs only in the table name and the status counter.
            Call DBase.Esporta_Query_Excel("Select * from XX_Actual_Fittizie", Nome, "XX_Actual_Fittizie", False, N, Label3)
            Label3.Width = 0
            StatusBar1.Panels(3).Text = "Calcolo numero records e preparazione tabella 3 di 14"
            RsEs.Open("Select Count(*) as N from XX_BCORettificato_New", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            N = RsEs.Fields("N").Value
            RsEs.Close()
            Call DBase.Esporta_Query_Excel("Select * from XX_BCORettificato_New", Nome, "XX_BCORettificato_New", False, N, Label3)
            Label3.Width = 0
            StatusBar1.Panels(3).Text = "Calcolo numero records e preparazione tabella 4 di 14"
            RsEs.Open("Select Count(*) as N from XX_BilanciPerCommesse", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            N = RsEs.Fields("N").Value
            RsEs.Close()
            Call DBase.Esporta_Query_Excel("Select * from XX_BilanciPerCommesse", Nome, "XX_BilanciPerCommesse", False, N, Label3)
            Label3.Width = 0
            StatusBar1.Panels(3).Text = "Calcolo numero records e preparazione tabella 5 di 14"
            RsEs.Open("Select Count(*) as N from XX_Fidi", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            N = RsEs.Fields("N").Value
            RsEs.Close()
            Call DBase.Esporta_Query_Excel("Select * from XX_Fidi", Nome, "XX_Fidi", False, N, Label3)
            Label3.Width = 0
            StatusBar1.Panels(3).Text = "Calcolo numero records e preparazione tabella 6 di 14"
            RsEs.Open("Select Count(*) as N from XX_IVA", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            N = RsEs.Fields("N").Value
            RsEs.Close()
            Call DBase.Esporta_Query_Excel("Select * from XX_IVA", Nome, "XX_IVA", False, N, Label3)
            Label3.Width = 0
            StatusBar1.Panels(3).Text = "Calcolo numero records e preparazione tabella 7 di 14"
            RsEs.Open("Select Count(*) as N from XX_Partite", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            N = RsEs.Fields("N").Value
            RsEs.Close()
            Call DBase.Esporta_Query_Excel("Select * from XX_Partite", Nome, "XX_Partite", False, N, Label3)
            Label3.Width = 0
            StatusBar1.Panels(3).Text = "Calcolo numero records e preparazione tabella 8 di 14"
            RsEs.Open("Select Count(*) as N from XX_PartiteAcconti", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            N = RsEs.Fields("N").Value
            RsEs.Close()
            Call DBase.Esporta_Query_Excel("Select * from XX_PartiteAcconti", Nome, "XX_PartiteAcconti", False, N, Label3)
            Label3.Width = 0
            StatusBar1.Panels(3).Text = "Calcolo numero records e preparazione tabella 9 di 14"
            RsEs.Open("Select Count(*) as N from XX_PrevisionaliExtra", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            N = RsEs.Fields("N").Value
            RsEs.Close()
            Call DBase.Esporta_Query_Excel("Select * from XX_PrevisionaliExtra", Nome, "XX_PrevisionaliExtra", False, N, Label3)
            Label3.Width = 0
            StatusBar1.Panels(3).Text = "Calcolo numero records e preparazione tabella 10 di 14"
            RsEs.Open("Select Count(*) as N from XX_RegFineMese", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            N = RsEs.Fields("N").Value
            RsEs.Close()
            Call DBase.Esporta_Query_Excel("Select * from XX_RegFineMese", Nome, "XX_RegFineMese", False, N, Label3)
            Label3.Width = 0
            StatusBar1.Panels(3).Text = "Calcolo numero records e preparazione tabella 11 di 14"
            RsEs.Open("Select Count(*) as N from XX_SaldiBanca", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            N = RsEs.Fields("N").Value
            RsEs.Close()
            Call DBase.Esporta_Query_Excel("Select * from XX_SaldiBanca", Nome, "XX_SaldiBanca", False, N, Label3)
            Label3.Width = 0
            StatusBar1.Panels(3).Text = "Calcolo numero records e preparazione tabella 12 di 14"
            RsEs.Open("Select Count(*) as N from XX_SaldiBancaMese", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            N = RsEs.Fields("N").Value
            RsEs.Close()
            Call DBase.Esporta_Query_Excel("Select * from XX_SaldiBancaMese", Nome, "XX_SaldiBancaMese", False, N, Label3)
            Label3.Width = 0
            StatusBar1.Panels(3).Text = "Calcolo numero records e preparazione tabella 13 di 14"
            RsEs.Open("Select Count(*) as N from XX_SaldiBancaMese_Fittizie", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            N = RsEs.Fields("N").Value
            RsEs.Close()
            Call DBase.Esporta_Query_Excel("Select * from XX_SaldiBancaMese_Fittizie", Nome, "XX_SaldiBancaMese_Fittizie", False, N, Label3)
            Label3.Width = 0
            StatusBar1.Panels(3).Text = "Calcolo numero records e preparazione tabella 14 di 14"
            RsEs.Open("Select Count(*) as N from AA_Parametri", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            N = RsEs.Fields("N").Value
            RsEs.Close()
            ' AA_Parametri is the 14th table. It is exported only by this handler, not by the
            ' export-only menu item below.
            Call DBase.Esporta_Query_Excel("Select * from AA_Parametri", Nome, "AA_Parametri", False, N, Label3)
            ' Label3 is hidden before Archivia runs, and Archivia is not given the label.
            Label3.Visible = False
            StatusBar1.Panels(3).Text = "Archiviazione tabelle"
            ' NomeArc is passed as typed. Trim was used only for the empty check, so a name such
            ' as "  Q1 " keeps its spaces here.
            Call Archivia(NomeArc)
            StatusBar1.Panels(3).Text = ""
            Cursor.Current = Cursors.Default
            ' This message appears only when every export and Archivia have returned without an
            ' exception.
            MsgBox("Fine esportazione", MsgBoxStyle.Information, "Esporta a Excel")
        End If
    End Sub

    ''' <summary>
    ''' Same export as the handler above, but with no name prompt, no AA_Parametri and no Archivia:
    ''' 13 tables, numbered "n di 13" in the status bar. The two table lists are separate copies, so
    ''' a table added to one is not added to the other.
    ''' </summary>
    Private Sub SOLOArchiviazioneSuExcelToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SOLOArchiviazioneSuExcelToolStripMenuItem.Click
        'CREAZIONE FILE EXCEL CON DETTAGLIO DI TUTTE LE TABELLE UTILIZZATE PER L'ARCHIVIAZIONE
        Dim OpenEsportaExcel As New SaveFileDialog
        Dim RsEs As ADODB.Recordset
        Dim Nome As String
        Dim N As Long
        OpenEsportaExcel.Title = "Scegliere dove esportare"
        OpenEsportaExcel.Filter = "All files (*.xlsx)|*.xlsx|All files (*.*)|*.*"
        OpenEsportaExcel.FilterIndex = 1
        OpenEsportaExcel.FileName = "ForeCash_" & Format(Now, "yyyy-MM-dd_HHmmss") & ".xlsx"
        ' Cancel leaves the handler with nothing exported.
        If OpenEsportaExcel.ShowDialog() = DialogResult.OK Then
            Nome = OpenEsportaExcel.FileName
            Cursor.Current = Cursors.WaitCursor
            Label3.Visible = True
            RsEs = New ADODB.Recordset
            Label3.Width = 0
            StatusBar1.Panels(3).Text = "Calcolo numero records e preparazione tabella 1 di 13"
            RsEs.Open("Select Count(*) as N from XX_Actual", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            N = RsEs.Fields("N").Value
            RsEs.Close()
            ' As above, only this first export passes True; all later calls pass False.
            Call DBase.Esporta_Query_Excel("Select * from XX_Actual", Nome, "XX_Actual", True, N, Label3)
            Label3.Width = 0
            StatusBar1.Panels(3).Text = "Calcolo numero records e preparazione tabella 2 di 13"
            RsEs.Open("Select Count(*) as N from XX_Actual_Fittizie", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            N = RsEs.Fields("N").Value
            RsEs.Close()
            Call DBase.Esporta_Query_Excel("Select * from XX_Actual_Fittizie", Nome, "XX_Actual_Fittizie", False, N, Label3)
            Label3.Width = 0
            StatusBar1.Panels(3).Text = "Calcolo numero records e preparazione tabella 3 di 13"
            RsEs.Open("Select Count(*) as N from XX_BCORettificato_New", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            N = RsEs.Fields("N").Value
            RsEs.Close()
            Call DBase.Esporta_Query_Excel("Select * from XX_BCORettificato_New", Nome, "XX_BCORettificato_New", False, N, Label3)
            Label3.Width = 0
            StatusBar1.Panels(3).Text = "Calcolo numero records e preparazione tabella 4 di 13"
            RsEs.Open("Select Count(*) as N from XX_BilanciPerCommesse", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            N = RsEs.Fields("N").Value
            RsEs.Close()
            Call DBase.Esporta_Query_Excel("Select * from XX_BilanciPerCommesse", Nome, "XX_BilanciPerCommesse", False, N, Label3)
            Label3.Width = 0
            StatusBar1.Panels(3).Text = "Calcolo numero records e preparazione tabella 5 di 13"
            RsEs.Open("Select Count(*) as N from XX_Fidi", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            N = RsEs.Fields("N").Value
            RsEs.Close()
            Call DBase.Esporta_Query_Excel("Select * from XX_Fidi", Nome, "XX_Fidi", False, N, Label3)
            Label3.Width = 0
            StatusBar1.Panels(3).Text = "Calcolo numero records e preparazione tabella 6 di 13"
            RsEs.Open("Select Count(*) as N from XX_IVA", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            N = RsEs.Fields("N").Value
            RsEs.Close()
            Call DBase.Esporta_Query_Excel("Select * from XX_IVA", Nome, "XX_IVA", False, N, Label3)
            Label3.Width = 0
            StatusBar1.Panels(3).Text = "Calcolo numero records e preparazione tabella 7 di 13"
            RsEs.Open("Select Count(*) as N from XX_Partite", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            N = RsEs.Fields("N").Value
            RsEs.Close()
            Call DBase.Esporta_Query_Excel("Select * from XX_Partite", Nome, "XX_Partite", False, N, Label3)
            Label3.Width = 0
            StatusBar1.Panels(3).Text = "Calcolo numero records e preparazione tabella 8 di 13"
            RsEs.Open("Select Count(*) as N from XX_PartiteAcconti", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            N = RsEs.Fields("N").Value
            RsEs.Close()
            Call DBase.Esporta_Query_Excel("Select * from XX_PartiteAcconti", Nome, "XX_PartiteAcconti", False, N, Label3)
            Label3.Width = 0
            StatusBar1.Panels(3).Text = "Calcolo numero records e preparazione tabella 9 di 13"
            RsEs.Open("Select Count(*) as N from XX_PrevisionaliExtra", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            N = RsEs.Fields("N").Value
            RsEs.Close()
            Call DBase.Esporta_Query_Excel("Select * from XX_PrevisionaliExtra", Nome, "XX_PrevisionaliExtra", False, N, Label3)
            Label3.Width = 0
            StatusBar1.Panels(3).Text = "Calcolo numero records e preparazione tabella 10 di 13"
            RsEs.Open("Select Count(*) as N from XX_RegFineMese", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            N = RsEs.Fields("N").Value
            RsEs.Close()
            Call DBase.Esporta_Query_Excel("Select * from XX_RegFineMese", Nome, "XX_RegFineMese", False, N, Label3)
            Label3.Width = 0
            StatusBar1.Panels(3).Text = "Calcolo numero records e preparazione tabella 11 di 13"
            RsEs.Open("Select Count(*) as N from XX_SaldiBanca", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            N = RsEs.Fields("N").Value
            RsEs.Close()
            Call DBase.Esporta_Query_Excel("Select * from XX_SaldiBanca", Nome, "XX_SaldiBanca", False, N, Label3)
            Label3.Width = 0
            StatusBar1.Panels(3).Text = "Calcolo numero records e preparazione tabella 12 di 13"
            RsEs.Open("Select Count(*) as N from XX_SaldiBancaMese", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            N = RsEs.Fields("N").Value
            RsEs.Close()
            Call DBase.Esporta_Query_Excel("Select * from XX_SaldiBancaMese", Nome, "XX_SaldiBancaMese", False, N, Label3)
            Label3.Width = 0
            StatusBar1.Panels(3).Text = "Calcolo numero records e preparazione tabella 13 di 13"
            RsEs.Open("Select Count(*) as N from XX_SaldiBancaMese_Fittizie", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            N = RsEs.Fields("N").Value
            RsEs.Close()
            Call DBase.Esporta_Query_Excel("Select * from XX_SaldiBancaMese_Fittizie", Nome, "XX_SaldiBancaMese_Fittizie", False, N, Label3)
            ' The handler ends with no archive step, so the workbook is the only output.
            Label3.Visible = False
            StatusBar1.Panels(3).Text = ""
            Cursor.Current = Cursors.Default
            MsgBox("Fine esportazione", MsgBoxStyle.Information, "Esporta a Excel")
        End If
    End Sub

    ''' <summary>
    ''' As MenuItem35 does for the jobs: in one transaction, the balance-sheet accounts of each
    ''' company's chart of accounts are added to BCO_ZRiclassifica_PDC_DB_StatoPatrimoniale with
    ''' rows 0, to be set in "Gestione/riclassifica conti stato patrimoniale". Accounts already
    ''' there keep their rows.
    ''' </summary>
    Private Sub MenuItem75_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItem75.Click
        ' Company code read from AA_Aziende. It is used both as the Id_Az value of inserted rows
        ' and as the key of the exclusion subquery.
        Dim Azienda As String
        ' 1-based position of the current company. It is shown in Label1 and copied into
        ' ProgressBar1.Value.
        Dim Cont As Integer = 0
        Dim RsAz As New ADODB.Recordset()

        Cursor.Current = Cursors.WaitCursor
        Try
            ' Every insert below runs inside this transaction, so either all companies are
            ' imported or, on any error, none are.
            Db.BeginTrans()

            ' A static cursor makes RecordCount return the real number of companies, which becomes
            ' the progress-bar maximum. A forward-only cursor would report -1.
            RsAz.Open("Select Codice, DatabaseName from AA_Aziende", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            ProgressBar1.Maximum = RsAz.RecordCount
            ProgressBar1.Visible = True
            Label1.Visible = True
            Do While Not RsAz.EOF
                ' NDataBase is not local to this method; after the loop it still holds the last
                ' company's database name.
                NDataBase = RsAz.Fields("DatabaseName").Value
                Azienda = RsAz.Fields("Codice").Value
                ' Cont is raised before use, so with 3 companies the bar shows 1, 2, 3 and ends
                ' exactly at Maximum.
                Cont = Cont + 1
                Label1.Text = "Importazione conti stato patrimoniale " & Azienda & "  (" & Cont & " di " & ProgressBar1.Maximum & ")...... Attendere."
                ProgressBar1.Value = Cont
                ' The loop runs on the UI thread, so Refresh repaints the label now instead of
                ' after the handler returns.
                Label1.Refresh()

                ' The two ? placeholders both take Azienda, in order: first the Id_Az of each
                ' inserted row, then the company filter of the NOT IN subquery. A database name
                ' cannot be a parameter, so it is concatenated into the three-part name
                ' DatabaseName.dbo.MA_ChartOfAccounts. Only accounts with BalanceSheet = '1' are
                ' taken. A second run adds only accounts that are not yet present for that
                ' company.
                EseguiConParametri("INSERT INTO BCO_ZRiclassifica_PDC_DB_StatoPatrimoniale (Id_Az, Conto, RigaDare, RigaAvere) " &
                                   "Select ?, Account, 0, 0 from " & NDataBase & ".dbo.MA_ChartOfAccounts where BalanceSheet = '1' " &
                                   "and Account not in (Select Conto from BCO_ZRiclassifica_PDC_DB_StatoPatrimoniale where Id_Az = ?)", Azienda, Azienda)
                RsAz.MoveNext()
            Loop
            RsAz.Close()

            ' Commit happens only after every company has been processed.
            Db.CommitTrans()

        Catch ex As Exception
            Cursor.Current = Cursors.Default
            ' The rollback undoes the inserts of every company processed so far, not just the
            ' failing one.
            Db.RollbackTrans()
            Label1.Visible = False
            ProgressBar1.Visible = False
            ' ErrorToString() with no argument returns the message of the error the Catch has just
            ' recorded in Err.
            MsgBox(ErrorToString())
            Exit Sub
        End Try

        ' Normal path: the cursor and controls are reset only after the commit has succeeded.
        Cursor.Current = Cursors.Default
        MsgBox("Fine importazione")

        Label1.Visible = False
        ProgressBar1.Visible = False
    End Sub

    Private Sub ElencoScritturePrimanotaDaRiclassificareMAGOToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ElencoScritturePrimanotaDaRiclassificareMAGOToolStripMenuItem.Click
        ' frm_CheckScritture_attivo is the single-window guard: while it is True, a click only
        ' shows the warning.
        If frm_CheckScritture_attivo = False Then
            ' DoEvents lets pending window messages be handled before the child form is built.
            Application.DoEvents()
            Dim newMDIChild As New FrmCheckScritture
            ' Set the Parent Form of the Child window.
            frm_CheckScritture_attivo = True
            ' The form's default instance becomes an MDI child of this window and is shown
            ' non-modally, so the handler returns at once.
            FrmCheckScritture.MdiParent = Me
            ' Display the new form.
            FrmCheckScritture.Show()
        Else
            MsgBox("La finestra è già aperta.", MsgBoxStyle.Exclamation, "Attenzione")
        End If
    End Sub

    Private Sub ListaClientiSenzaGruppoCommessaScritturePrimanotaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListaClientiSenzaGruppoCommessaScritturePrimanotaToolStripMenuItem.Click
        ' Lists each distinct Azienda/CliFor/Gruppo/Commessa combination in XX_Actual that has an
        ' empty Gruppo or Commessa and a non-empty CliFor. GROUP BY with no aggregates only
        ' removes duplicates, so ten rows for one customer with the same blank group appear as one
        ' line. Values that are NULL rather than '' fail the = '' tests and are not listed.
        QryElenco = "SELECT Azienda, CliFor, Gruppo, Commessa from XX_Actual where (Gruppo = '' or Commessa = '') and CliFor <> '' Group By Azienda, CliFor, Gruppo, Commessa ORDER BY Azienda, CliFor "
        ' RSElenco and QryElenco are shared. The recordset is opened before riempio_elenco and
        ' closed only after the modal dialog returns, which frees it for the next list handler.
        RSElenco.Open(QryElenco, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        ' Frmelenco and its ListView1 are passed in; across these list handlers only the query and
        ' the title text change.
        Call riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "Clienti/Fornitori incompleti", 1000, 1000, False, Nothing, 0, False)
        Frmelenco.ShowDialog()
        RSElenco.Close()
    End Sub

    Private Sub ListaRigheIncompleteDaPartitariToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListaRigheIncompleteDaPartitariToolStripMenuItem.Click
        ' Returns every column of XX_Partite rows with no Gruppo or with Riga 0. Bloccata = 0
        ' leaves out blocked rows.
        QryElenco = "SELECT * from XX_Partite where (Gruppo = '' or Riga = 0)  and Bloccata = 0 ORDER BY Azienda, IdPartite"
        RSElenco.Open(QryElenco, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        Call riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "Righe incomplete partitari", 1000, 1000, False, Nothing, 0, False)
        Frmelenco.ShowDialog()
        RSElenco.Close()
    End Sub

    Private Sub ListaPartiteIncompleteGruppoEoCommessaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListaPartiteIncompleteGruppoEoCommessaToolStripMenuItem.Click
        ' Like the XX_Actual list, but read from XX_Partite, with RagSoCliFor added and blocked
        ' rows skipped; one line per distinct combination.
        QryElenco = "SELECT Azienda, CliFor, RagSoCliFor, Gruppo, Commessa from XX_Partite where (Gruppo = '' or Commessa = '') and CliFor <> '' and Bloccata = 0 Group By Azienda, CliFor, RagSoCliFor, Gruppo, Commessa ORDER BY Azienda, CliFor "
        RSElenco.Open(QryElenco, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        Call riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "Clienti/Fornitori incompleti", 1000, 1000, False, Nothing, 0, False)
        Frmelenco.ShowDialog()
        RSElenco.Close()
    End Sub


    Private Sub ElencoScritturePrimaNotaMAGOConCommessaErrataToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ElencoScritturePrimaNotaMAGOConCommessaErrataToolStripMenuItem.Click
        ' The left join plus IS NULL keeps only rows whose Azienda/Commessa pair has no match in
        ' AA_Commesse. For example, a row with Commessa 'C1' is listed when that company has no
        ' 'C1' in AA_Commesse. A NULL Commessa never matches in the join, so such rows are listed
        ' too.
        QryElenco = "Select XX_Actual.* from XX_Actual Left Join AA_Commesse On XX_Actual.Azienda = AA_Commesse.Azienda And XX_Actual.Commessa = AA_Commesse.Commessa where AA_Commesse.Commessa Is Null"
        RSElenco.Open(QryElenco, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        Call riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "Righe incomplete partitari", 1000, 1000, False, Nothing, 0, False)
        Frmelenco.ShowDialog()
        RSElenco.Close()
    End Sub

    Private Sub ElencoPartiteMAGOConCommessaErrataToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ElencoPartiteMAGOConCommessaErrataToolStripMenuItem.Click
        ' Same anti-join applied to XX_Partite, limited to rows with Bloccata = 0.
        QryElenco = "Select XX_Partite.* from XX_Partite Left Join AA_Commesse On XX_Partite.Azienda = AA_Commesse.Azienda And XX_Partite.Commessa = AA_Commesse.Commessa where AA_Commesse.Commessa Is Null And Bloccata = 0 "
        RSElenco.Open(QryElenco, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        Call riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "Righe incomplete partitari", 1000, 1000, False, Nothing, 0, False)
        Frmelenco.ShowDialog()
        RSElenco.Close()
    End Sub

End Class
