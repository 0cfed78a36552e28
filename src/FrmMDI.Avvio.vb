Imports ADODB

Imports System.Drawing.Drawing2D
Imports System.IO
Imports WindowsApplication1.ModVariabili
Imports WindowsApplication1.Module1
Imports VB = Microsoft.VisualBasic


Partial Public Class FrmMDI

    Inherits System.Windows.Forms.Form

    Private Sub FrmMDI_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        Dim PrimoAvvio As Boolean


        ' The form stays disabled until login and the budget history update below have finished,
        ' so no menu or toolbar handler can run before the connection is open and TipoUtente is
        ' known.
        Me.Enabled = False

        ' FC.xxx and Temp.exe are the names the AggiornaProgramma branch uses for the old and the
        ' downloaded executable, so any leftovers from a previous update are removed here; the
        ' empty Catch ignores the error when a file is absent.
        Try
            Kill(Application.StartupPath & "\FC.xxx")
        Catch ex As Exception
        End Try
        Try
            Kill(Application.StartupPath & "\Temp.exe")
        Catch ex As Exception
        End Try

        Sede = "CAGLIARI"

        ' Any area of this form painted in DarkRed is drawn transparent.
        Me.TransparencyKey = Color.DarkRed

        ' GetProcessesByName returns an array, so UBound above zero means at least two processes
        ' share this name (two processes give UBound 1). ActivatePrevInstance gets this form's
        ' caption, and loading then continues in this method.
        If UBound(System.Diagnostics.Process.GetProcessesByName(System.Diagnostics.Process.GetCurrentProcess.ProcessName)) > 0 Then
            Call ActivatePrevInstance(Me.Text)
        End If

        TipoDataBase = LeggiINI(fileini, "DataBase", "TipoDataBase")

        ' The key is read once to compare with the "nn trovato" marker and again to convert; a
        ' value that is not boolean text makes CBool throw, and Load does not catch it.
        If LeggiINI(fileini, "opzioni", "primoAvvio") <> "nn trovato" Then
            PrimoAvvio = CBool(LeggiINI(fileini, "opzioni", "primoAvvio"))
        End If

        'Valore massimo di righe da estrarre con le query
        cerca_NRecords = 1000

        ' The default of 1000 stays unless maxrecord holds something other than the marker; a
        ' non-numeric value makes CInt throw here.
        If LeggiINI(fileini, "DATABASE", "maxrecord") <> "nn trovato" Then
            cerca_NRecords = CInt(LeggiINI(fileini, "DATABASE", "maxrecord"))
        End If

        ' All the connection settings below are stored in shared variables before Connettidb is
        ' called further down.
        DataBaseXXX = ""
        DataBaseXXX = LeggiINI(fileini, "DATABASE", "DataBase")

        ServerXXX = ""
        ServerXXX = LeggiINI(fileini, "DATABASE", "host")

        UserXXX = ""
        UserXXX = LeggiINI(fileini, "DATABASE", "User")

        PasswordXXX = ""
        PasswordXXX = LeggiINI(fileini, "DATABASE", "PassWord")

        ServerBCO = ""
        ServerBCO = LeggiINI(fileini, "DATABASE", "hostBCO")

        DataBaseBCO = ""
        DataBaseBCO = LeggiINI(fileini, "DATABASE", "DataBaseBCO")


        ' This driver name is the default, replaced only when the Driver key is neither the marker
        ' nor empty.
        DriverXXX = "{SQL Server Native Client 11.0}"

        Dim DriverIni As String = ""

        DriverIni = LeggiINI(fileini, "DATABASE", "Driver")

        If DriverIni <> "nn trovato" And DriverIni <> "" Then
            DriverXXX = DriverIni
        End If


        ' Val returns 0 for an empty or non-numeric key, so in those cases the year of Oggi() is
        ' kept. Any nonzero number in annodefault replaces it.
        AnnoDefault = Year(CDate(Oggi()))
        If Val(LeggiINI(fileini, "PARAMETRI", "annodefault")) <> 0 Then
            AnnoDefault = Val(LeggiINI(fileini, "PARAMETRI", "annodefault"))
        End If

        ' The same rule applies to Excel: SalvaExcel stays 0 unless Val of the key is nonzero.
        SalvaExcel = 0
        If Val(LeggiINI(fileini, "PARAMETRI", "Excel")) <> 0 Then
            SalvaExcel = Val(LeggiINI(fileini, "PARAMETRI", "Excel"))
        End If

        StampanteEtichette = LeggiINI(fileini, "PARAMETRI", "StampanteEtichette")

        ' Only this printer setting falls back to a fixed name when the key is marked missing; the
        ' label printer is taken as read.
        StampanteDW = LeggiINI(fileini, "PARAMETRI", "StampanteDocuWare")
        If StampanteDW = "nn trovato" Then
            StampanteDW = "Docuware Printer"
        End If


        'Colore campi obbligatori con colore impostato nel file .ini
        Dim ComponentiColore As Object = Split(LeggiINI(fileini, "OPZIONI", "coloreCampiObbligatori"), ",")

        ' The setting must be three comma-separated numbers, e.g. "255,0,0" splits into three
        ' items with UBound 2 and gives opaque red. Fewer items leave coloreCampiObbligatori
        ' unchanged. Each text item is converted implicitly for FromArgb, so a non-numeric part
        ' throws. colore is copied in both cases.
        If UBound(ComponentiColore) >= 2 Then
            coloreCampiObbligatori = Color.FromArgb(255, ComponentiColore(0), ComponentiColore(1), ComponentiColore(2))
        End If
        colore = coloreCampiObbligatori


        'Logo del software
        Frm_Logo.MdiParent = Me
        ' The logo is shown as an MDI child, 150 pixels above the bottom edge and 40 from the
        ' right, using the same arithmetic as FrmMDI_Resize. DoEvents lets it paint before the
        ' blocking database connection.
        Frm_Logo.Show()
        Frm_Logo.Height = 108
        Frm_Logo.Top = Me.Height - Frm_Logo.Height - 150
        Frm_Logo.Left = Me.Width - Frm_Logo.Width - 40
        Application.DoEvents()


        'Connessione Database
        Call Connettidb()


        'Splash screen
        Dim MostraSplash As New FrmSplash
        MostraSplash.MdiParent = Me
        Dim Splash As System.Windows.Forms.Form = MostraSplash
        Splash.Show()
        Application.DoEvents()
        ' t1 and t2 hold the seconds field of Now (0..59). Adding 60 when the minute wraps keeps
        ' the difference positive: t1 = 58 and t2 = 1 become 61, a difference of 3, so the loop
        ' exits. The exit needs a difference of 2, so the splash stays up between about one and
        ' two seconds.
        Dim t1, t2 As Byte
        t1 = Val(Format(Now, "ss"))
        Do While True
            t2 = Val(Format(Now, "ss"))
            If t2 < t1 Then
                t2 = t2 + 60
            End If
            If (t2 - t1) > 1 Then
                Exit Do
            End If
        Loop
        Splash.Close()
        Application.DoEvents()


        'Login e lettura dei parametri dell'utente
        Me.StatusBar1.Panels(1).Text = Versione
        ' TipoUtente is read only after this modal dialog closes.
        LoginForm1.ShowDialog()

        ' Only user types 0 and 3 keep these four menu entries visible. Type 2 also loses the
        ' toolbar button at index 1.
        If TipoUtente <> 0 And TipoUtente <> 3 Then
            MenuItem13.Visible = False
            MenuItem2.Visible = False
            MenuItem70.Visible = False
            ToolStripMenuItem3.Visible = False
        End If

        ToolBar1.Visible = True
        If TipoUtente = 2 Then
            ToolBar1.Buttons(1).Visible = False
        End If

        'AGGIORNO TABELLA BUDGETSTORICO
        Try
            ' Each query left-joins the cost accounting detail to a history table and keeps only
            ' Job/CostCenter pairs with no history row yet (Commessa Is Null), limited to one
            ' fixed CodeType. Each missing pair is inserted with 0 as the third value. The _CC and
            ' _IE blocks differ only in the table. The Catch discards any failure, so startup
            ' continues without the update.
            Dim RecAff As Object = Nothing
            Dim CmdIns As New ADODB.Command
            CmdIns.ActiveConnection = Db

            Dim Sql_Ins = "Select Job, CostCenter, ISNULL(Sum(Amount),0) as Budget, Commessa, CentroDiCosto FROM Briririo_Net.dbo.MA_CostAccEntriesDetail as TblA Left Join "
            Sql_Ins = Sql_Ins & "(Select * from CC_BudgetStorico_CC) as TblB on TblA.Job = TblB.Commessa and TblA.CostCenter = TblB.CentroDiCosto where CodeType = 7995392 "
            Sql_Ins = Sql_Ins & "and Commessa Is Null Group By CostCenter, Job, Commessa, CentroDiCosto Order By Job, CostCenter"
            RSElenco.Open(Sql_Ins, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

            ' The two placeholders are filled by position from the array given to Execute: Job
            ' first, then CostCenter.
            CmdIns.CommandText = "Insert into CC_BudgetStorico_CC Values(?, ?, 0)"
            Do While Not RSElenco.EOF
                CmdIns.Execute(RecAff, New Object() {RSElenco.Fields("Job").Value, RSElenco.Fields("CostCenter").Value})
                RSElenco.MoveNext()
            Loop
            RSElenco.Close()

            Sql_Ins = "Select Job, CostCenter, ISNULL(Sum(Amount),0) as Budget, Commessa, CentroDiCosto FROM Briririo_Net.dbo.MA_CostAccEntriesDetail as TblA Left Join "
            Sql_Ins = Sql_Ins & "(Select * from CC_BudgetStorico_IE) as TblB on TblA.Job = TblB.Commessa and TblA.CostCenter = TblB.CentroDiCosto where CodeType = 7995392 "
            Sql_Ins = Sql_Ins & "and Commessa Is Null Group By CostCenter, Job, Commessa, CentroDiCosto Order By Job, CostCenter"
            RSElenco.Open(Sql_Ins, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

            CmdIns.CommandText = "Insert into CC_BudgetStorico_IE Values(?, ?, 0)"
            Do While Not RSElenco.EOF
                CmdIns.Execute(RecAff, New Object() {RSElenco.Fields("Job").Value, RSElenco.Fields("CostCenter").Value})
                RSElenco.MoveNext()
            Loop
            RSElenco.Close()
        Catch exx As Exception
        End Try
        'END AGGIORNO TABELLA BUDGETSTORICO



        Me.Enabled = True

        ' Frm_Menu is shown modeless at the top left. Frm_ControlloScadenze is modal, so Load
        ' returns only after it closes.
        Frm_Menu.Height = 500
        Frm_Menu.MdiParent = Me
        Frm_Menu.Show()
        Frm_Menu.Top = 5
        Frm_Menu.Left = 5

        Frm_ControlloScadenze.ShowDialog()


    End Sub

    ''' <summary>
    ''' Recomputes the logo position from Load for the new window size; any error is ignored.
    ''' </summary>
    Private Sub FrmMDI_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        'Logo del software
        Try
            Frm_Logo.Top = Me.Height - Frm_Logo.Height - 150
            Frm_Logo.Left = Me.Width - Frm_Logo.Width - 40
            Label3.Top = Me.Height - 73
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Each Close has its own Try, so an error from the shared recordset (ADO raises one when it is
    ''' already closed) does not stop the connection from being closed.
    ''' </summary>
    Private Sub FrmMDI_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            RSElenco.Close()
        Catch ex As Exception

        End Try

        Try
            Db.Close()
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Branches on the button's Tag string. The File menu handlers call this method with a
    ''' constructed event args, so each branch must work from either the toolbar or a menu.
    ''' </summary>
    Private Sub ToolBar1_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick


        Select Case CType(e.Button.Tag, String)
            Case "Fine"

                Dim risp As MsgBoxResult

                ' DefaultButton2 makes No the default answer, so pressing Enter does not quit. End
                ' stops the program at once.
                risp = MsgBox("Si è sicuri di voler uscire dal programma?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "IE-go!")
                Select Case risp
                    Case MsgBoxResult.Yes

                        End
                    Case Else

                End Select

            Case "Cashflow"


                ' A one-row probe on XX_Actual: an empty table means there is nothing to process,
                ' and the cash flow form is not opened. RSElenco is shared, so it is closed in
                ' both branches before anything else can reopen it.
                RSElenco.Open("Select Top 1 Azienda FROM XX_Actual", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

                If RSElenco.EOF Then
                    RSElenco.Close()
                    MsgBox("Attenzione! Non sono presenti dati elaborabili. Lanciare un'importazione per poter poi accedere a questa funzione......", MsgBoxStyle.Information, "A T T E N Z I O N E !!!")
                Else
                    RSElenco.Close()
                    ' frm_CashFlow_attivo is set true before the default FrmCashFlow instance is
                    ' shown, and a later click while it is true only gets the message.
                    ' TipoTrasferimentoFattureAcq is set to 1 first.
                    If frm_CashFlow_attivo = False Then
                        Application.DoEvents()
                        TipoTrasferimentoFattureAcq = 1
                        Dim Nuovomaster As New FrmCashFlow
                        frm_CashFlow_attivo = True
                        FrmCashFlow.MdiParent = Me
                        FrmCashFlow.Show()
                    Else
                        MsgBox("La finestra è già aperta.", MsgBoxStyle.Exclamation, "Attenzione")
                    End If
                End If

            Case "ChgPassword" 'Cambio Password
                ' UCase makes the ADMIN check case-insensitive. That user gets an empty, editable
                ' username field, while every other user has it fixed to their own name.
                If UCase(NomeUtente) = "ADMIN" Then
                    Frm_ChgPW.UsernameTextBox.Text = ""
                    Frm_ChgPW.UsernameTextBox.Enabled = True
                Else
                    Frm_ChgPW.UsernameTextBox.Text = NomeUtente
                    Frm_ChgPW.UsernameTextBox.Enabled = False
                End If
                Frm_ChgPW.ShowDialog()

            ' The order matters. Leftovers are deleted, the new executable is downloaded as
            ' Temp.exe along with two library files, USgo.exe is renamed to FC.xxx, and Temp.exe
            ' is renamed to USgo.exe. Then the new executable starts with UserPGM and PasswordPGM
            ' joined by a comma as its argument, and this process ends. Download errors are
            ' discarded, so the second rename decides whether the update counts as done.
            Case "AggiornaProgramma"
                Dim FTP_Dwl As New Utilities.FTP.FTPclient("ftp.updates.example", "<FTP_USER>", "<FTP_PASSWORD>")
                Cursor.Current = Cursors.WaitCursor

                Try
                    Kill(Application.StartupPath + "\FC.xxx")
                Catch ex As Exception
                End Try

                Try
                    Kill(Application.StartupPath + "\Temp.exe")
                Catch ex As Exception
                End Try

                Try
                    FTP_Dwl.Download("www.updates.example/download/update/USgo.exe", "Temp.exe", False)
                Catch ex As Exception

                End Try

                Try
                    FTP_Dwl.Download("www.updates.example/download/update/AxInterop.AcroPDFLib.dll", "AxInterop.AcroPDFLib.dll", True)
                    FTP_Dwl.Download("www.updates.example/download/update/Interop.AcroPDFLib.dll", "Interop.AcroPDFLib.dll", True)
                Catch ex As Exception
                End Try

                Try
                    Rename(Application.StartupPath + "\USgo.exe", Application.StartupPath + "\FC.xxx")
                Catch ex As Exception

                End Try

                Try
                    Rename(Application.StartupPath + "\Temp.exe", Application.StartupPath + "\USgo.exe")
                    Cursor.Current = Cursors.Default
                    MsgBox("Programma aggiornato. Il programma viene chiuso e riavviato automaticamente. ")

                    ' With "\" Mono runs the new program without its USgo.exe.config (binding redirects).
                    Shell(Application.StartupPath + "/USgo.exe " + UserPGM + "," + PasswordPGM, AppWinStyle.MinimizedFocus)
                    End
                Catch ex As Exception
                    ' When the second rename fails (e.g. Temp.exe was never downloaded), FC.xxx is
                    ' renamed back so USgo.exe exists again.
                    Rename(Application.StartupPath + "\FC.xxx", Application.StartupPath + "\USgo.exe")
                    Cursor.Current = Cursors.Default
                    MsgBox("Non è stato possibile aggiornare il programma..... riprovare l'operazione. ")
                End Try

        End Select
    End Sub

    Private Sub MenuItem16_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem16.Click
        FrmUtenti.ShowDialog()
    End Sub

    Private Sub MenuItem56_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem56.Click
        Frm_TipoContratto.ShowDialog()
    End Sub

    Private Sub MenuItem58_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem58.Click
        FrmUffici.ShowDialog()
    End Sub

    ' The File menu items run the same branch of ToolBar1_ButtonClick as the toolbar button with
    ' the same Tag.
    Private Sub MenuItem14_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem14.Click
        ToolBar1_ButtonClick(ToolBar1, New ToolBarButtonClickEventArgs(ToolBarButton6))
    End Sub

    Private Sub MenuItem53_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem53.Click
        ToolBar1_ButtonClick(ToolBar1, New ToolBarButtonClickEventArgs(ToolBarButton2))
    End Sub

    Private Sub MenuItem54_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem54.Click
        ToolBar1_ButtonClick(ToolBar1, New ToolBarButtonClickEventArgs(ToolBarButton2))
    End Sub

    Private Sub MenuItem4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem4.Click
        ToolBar1_ButtonClick(ToolBar1, New ToolBarButtonClickEventArgs(ToolBarButton1))
    End Sub

    ''' <summary>
    ''' Each tick sends a minimal query on the shared connection and discards the result. A failure
    ''' is not caught in this handler.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Dim RSUser As New ADODB.Recordset()
        RSUser.Open("SELECT CURRENT_TIMESTAMP", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        RSUser.Close()
    End Sub

    ''' <summary>
    ''' Each round lists the parameters, lets the user pick one and edit it, and repeats until the
    ''' list closes with VoceElenco(0) empty. RSElenco is opened before riempio_elenco and closed
    ''' after the dialog, so the shared recordset is free for the next round.
    ''' </summary>
    Private Sub MenuItem33_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem33.Click
        Do While True
            QryElenco = "SELECT * from AA_Parametri ORDER BY Id"
            RSElenco.Open(QryElenco, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            Call riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "Righe incomplete partitari", 1000, 1000, False, Nothing, 0, False)
            Frmelenco.ShowDialog()
            RSElenco.Close()
            If VoceElenco(0) = "" Then Exit Sub


            ' VoceElenco items 1 and 2 supply the caption and the prefilled value, and item 0 is
            ' the Id in the WHERE. The answer is upper-cased and passed through CtrlSQL. An empty
            ' answer, which includes Cancel, changes nothing, while "//" stores an empty value.
            Dim valore As Object = UCase(InputBox("Digitare il nuovo dato", "Modifica parametro " & VoceElenco(1) & " (per azzerarlo digitare //)", VoceElenco(2)))
            valore = CtrlSQL(valore)

            If valore <> "" Then
                If valore = "//" Then
                    valore = ""
                End If
                Db.Execute("Update AA_Parametri" & " Set Valore = '" & valore & "' where Id = " & VoceElenco(0))
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Rebuilds AA_Commesse in a single transaction. It truncates the table, then reads MA_Jobs
    ''' from the database named in each AA_Aziende row and inserts those jobs tagged with the
    ''' company Codice. Any error rolls everything back, including the truncate, which SQL Server
    ''' allows inside a transaction.
    ''' </summary>
    Private Sub MenuItem35_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItem35.Click
        Dim Step1 As Byte
        Dim Commessa As String = ""
        Dim Cont As Integer = 0
        Dim RSApp As New ADODB.Recordset()
        Dim RsComm As New ADODB.Recordset()
        Dim CmdIns As New ADODB.Command
        Dim RecAff As Object = Nothing

        Cursor.Current = Cursors.WaitCursor
        Try
            Db.BeginTrans()

            ProgressBar1.Maximum = 17
            ProgressBar1.Visible = True
            Db.Execute("Truncate Table AA_Commesse")

            CmdIns.ActiveConnection = Db
            CmdIns.CommandText = "INSERT INTO AA_Commesse Values(?, ?, ?, ?, ?)"

            RsComm.Open("Select * from AA_Aziende", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

            Do While Not RsComm.EOF

                ' NDataBase is a shared variable, used below as the database prefix of the query.
                NDataBase = RsComm.Fields("DatabaseName").Value
                Commessa = RsComm.Fields("Codice").Value

                Label1.Visible = True
                Label1.Text = "Importazione commesse " & Commessa & "  (" & Step1 & " di 15)...... Attendere."
                Cont = Cont + 1
                ProgressBar1.Value = Cont
                '************* Tabella per commessa
                Dim sqlquery As String

                '************* Commesse
                sqlquery = "Select * from " & NDataBase & ".dbo.MA_Jobs "
                RSApp.Open(sqlquery, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockPessimistic)
                Do While Not RSApp.EOF
                    ' Values match the five placeholders in this order: company code, Job,
                    ' Description, Disabled, InHouse.
                    CmdIns.Execute(RecAff, New Object() {Commessa, RSApp.Fields("Job").Value, RSApp.Fields("Description").Value, RSApp.Fields("Disabled").Value, RSApp.Fields("InHouse").Value})
                    RSApp.MoveNext()
                Loop
                RSApp.Close()

                RsComm.MoveNext()
            Loop
            RsComm.Close()

            Db.CommitTrans()

        Catch ex As Exception
            ' Exit Sub skips the lines that hide Label1 and ProgressBar1, so both stay visible
            ' after a failure.
            Cursor.Current = Cursors.Default
            Db.RollbackTrans()
            MsgBox(ErrorToString())
            Exit Sub
        End Try

        MsgBox("Fine importazione")

        Label1.Visible = False
        ProgressBar1.Visible = False
    End Sub

    ''' <summary>
    ''' Each round lists XX_PartiteAcconti rows that have no AA_Acconti row with the same IdPartite
    ''' and Azienda. The chosen entry is handled in Mago with TipoCorrMAGO = 5. The query runs again
    ''' on every round, and the loop ends when the list closes with no selection.
    ''' </summary>
    Private Sub MenuItem42_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem42.Click
        Do While True
            '************* Elenco Verifica ACCONTI in USgo
            QryElenco = "Select XX_PartiteAcconti.* from XX_PartiteAcconti Left Join AA_Acconti On XX_PartiteAcconti.IdPartite = AA_Acconti.IdPartita " &
                        "And XX_PartiteAcconti.Azienda = AA_Acconti.Azienda where AA_Acconti.IdPartita Is NULL ORDER BY Azienda, CliFor "
            RSElenco.Open(QryElenco, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            Call riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "Clienti/Fornitori incompleti", 1000, 1000, False, Nothing, 0, False)
            Frmelenco.ShowDialog()
            RSElenco.Close()
            '************* Cerco record da gestire
            If VoceElenco(0) = "" Then Exit Sub
            TipoCorrMAGO = 5
            Mago.ShowDialog()
            Mago.Close()
        Loop
    End Sub
End Class
