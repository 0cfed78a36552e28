' Runs the daily contract-deadline check when the form loads. Inside one database transaction it
' resets notice flags for contracts whose deadline has moved far out, queues first, second, third
' and expired notices into SC_Mail while marking each contract, then reads that queue grouped by
' office and mails each office one text listing its contracts. A start notice is mailed first, and
' a waiting dialog runs on its own thread, opened by ShowLoading and closed by CloseLoading. The
' whole procedure runs only when the stored last-run date is earlier than today; the date is then
' set to today and the transaction committed, or rolled back on any error.
Imports System.Net
Imports System.Net.Mail
Imports System.Threading
Imports System.Windows.Forms.Application

Public Class Frm_ControlloScadenze
    ''' <summary>
    ''' Shared between the form's thread, which starts and joins the thread, and the loading thread,
    ''' which assigns LoadingForm; CloseLoading reads both.
    ''' </summary>
    Dim LoadingThread As Thread
    Dim LoadingForm As Frm_ElaborazioneInCorso
    Private Sub Frm_ControlloScadenze_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        System.Windows.Forms.Application.DoEvents()

        Dim Rs As New ADODB.Recordset
        Dim Rs1 As New ADODB.Recordset
        Dim Sql As String = ""
        Dim EseguiProcedura As Boolean = False
        Dim Msg As Object
        Msg = New MailMessage
        Dim MyMail As Object
        MyMail = New SmtpClient("smtp.office365.com")
        Dim uff As String
        uff = ""

        Db.BeginTrans()
        ' A failure in the run undoes it (Errore, below).
        On Error GoTo Errore

        ' A row whose first notice was sent but whose deadline less its notice days now lies more
        ' than 60 days ahead, as when Scadenza has moved, has all four notice flags and Rinnovato
        ' cleared so its notice cycle starts again; e.g. a deadline less notice days 75 days ahead
        ' is 15 days past the 60-day limit, so it resets.
        Sql = "Update Sc_Scadenze  set Avviso1 = 0, Avviso2 = 0, Avviso3 = 0, Avviso4 = 0, Rinnovato = 0 where Scadenza - GG_Preavviso - 60 > GETDATE() and Avviso1 = 1 and contrattoChiuso = 0"
        Db.Execute(Sql)

        Sql = "Select UltimaEsecuzione, convert(varchar, getdate(), 103) as DataSistema from SC_UltimoControlloScadenze where Id = 1"
        ' The optimistic lock lets Update write the row back.
        Rs.Open(Sql, Db, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
        ' DataSistema is today's server date as dd/mm/yyyy text (style 103); the run goes ahead
        ' only when the stored last run compares as earlier, so a second start on the same day
        ' goes straight to the date update and commit.
        If Rs.Fields("UltimaEsecuzione").Value < Rs.Fields("DataSistema").Value Then
            EseguiProcedura = True
        End If
        Rs.Close()

        If EseguiProcedura = True Then

            Me.Show()
            Msg = New System.Net.Mail.MailMessage

            ' A fixed mail reports that the procedure has started; it goes out before any queue
            ' work.
            Msg.From = New System.Net.Mail.MailAddress("noreply@azienda.example")
            Msg.To.Add("assistenza@fornitore.example")
            Msg.Subject = "Controllo scadenze Azienda"
            Msg.Body = "Avviata procedura da programma CalvoZo"

            MyMail.Port = 587
            MyMail.Credentials = New System.Net.NetworkCredential("noreply@azienda.example", "PASSWORD_PLACEHOLDER")
            MyMail.EnableSsl = True
            MyMail.Send(Msg)
            ' The recipient list is emptied after the send, though Msg is later replaced by a
            ' fresh message for each office.
            Msg.To.Clear()

            ' The waiting dialog gets its own thread so its modal loop keeps running while this
            ' thread is blocked on queries and SMTP sends.
            LoadingThread = New Thread(AddressOf ShowLoading)
            LoadingThread.Start()

            System.Windows.Forms.Application.DoEvents()

            ' SC_Mail is a per-run queue: it is emptied first so only notices found in this run
            ' are mailed.
            Db.Execute("Truncate Table SC_Mail")

            Rs.Open("Select * from SC_LockControlloScadenze where Id = 1", Db, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
            ' The second column of the lock row is set to 1 for the length of the run and back to
            ' 0 near the end; being inside the transaction, a rollback restores it too.
            Rs.Fields(1).Value = 1
            Rs.Update()
            Rs.Close()

            System.Windows.Forms.Application.DoEvents()

            'PRIMO AVVISO
            Sql = "Select * from SC_Scadenze where Rinnovato = 0 and Avviso1 = 0 and ContrattoChiuso = 0 and DateDiff(day, GETDATE(), Scadenza - GG_Preavviso) < 60 and Year(Scadenza) > 1900 and Scadenza > GETDATE()"

            ' First-notice candidates: not renewed, not closed, not yet flagged, a real date after
            ' year 1900 still in the future, and fewer than 60 days from today to Scadenza less
            ' GG_Preavviso; e.g. Scadenza 100 days ahead with 50 notice days gives 50 < 60, so it
            ' qualifies.
            Rs.Open(Sql, Db, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
            Do While Not Rs.EOF
                'il 14/1/2021 mail passive raggruppate per Ag. marit. di Olbia, Ag. marit. di Golfo Aranci, ecc.
                uff = "AMM_"
                ' The queue key names the office: clients ('C') all go to AMM_ATTIVI, any other
                ' type to AMM_PASSIVI_ plus the row's Azienda, e.g. Azienda X gives AMM_PASSIVI_X;
                ' the mail loop looks this name up in SC_Uffici.
                If Rs.Fields("TipoCliFor").Value = "C" Then
                    uff = uff + "ATTIVI"
                Else
                    uff &= "PASSIVI_" & Rs.Fields("Azienda").Value
                End If
                Db.Execute("Insert INTO SC_Mail Values(" & Rs.Fields("Codice").Value & ", '" & Replace(uff, "'", "''") & "', 1)")

                ' Setting the flag through the open optimistic recordset keeps this row from being
                ' picked for this notice again on later days.
                Rs.Fields("Avviso1").Value = 1                'PRIMO AVVISO
                Rs.Update()
                Rs.MoveNext()
            Loop
            Rs.Close()


            'SECONDO AVVISO DA 30 GG DALLA DATA DI SCADENZA
            Sql = "Select * from SC_Scadenze where Rinnovato = 0 and Avviso2 = 0 and ContrattoChiuso = 0 and DateDiff(day, GETDATE(), Scadenza - GG_Preavviso) < 30 and Year(Scadenza) > 1900 and Scadenza > GETDATE() "
            ' Thresholds nest, so a row not yet flagged can be queued for several notices in one
            ' run: at 25 days it gets notices 1 and 2, at 5 days all three, each as its own
            ' SC_Mail row.
            Rs.Open(Sql, Db, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
            Do While Not Rs.EOF
                uff = "AMM_"
                If Rs.Fields("TipoCliFor").Value = "C" Then
                    uff = uff + "ATTIVI"
                Else
                    uff &= "PASSIVI_" & Rs.Fields("Azienda").Value
                End If
                Db.Execute("Insert INTO SC_Mail Values(" & Rs.Fields("Codice").Value & ", '" & Replace(uff, "'", "''") & "', 2)")

                Rs.Fields("Avviso2").Value = 1                'SECONDO AVVISO
                Rs.Update()
                Rs.MoveNext()
            Loop
            Rs.Close()


            'TERZO AVVISO DA 10 GG DALLA DATA DI SCADENZA
            'Il 14/1/2021 mail passive raggruppate per Ag. marit. di Olbia, Ag. marit. di Golfo Aranci, ecc.
            Sql = "Select * from SC_Scadenze where Rinnovato = 0 and Avviso3 = 0 and ContrattoChiuso = 0 and DateDiff(day, GETDATE(), Scadenza - GG_Preavviso) < 10 and Year(Scadenza) > 1900 and Scadenza > GETDATE() "
            Rs.Open(Sql, Db, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
            Do While Not Rs.EOF
                uff = "AMM_"
                If Rs.Fields("TipoCliFor").Value = "C" Then
                    uff = uff + "ATTIVI"
                Else
                    uff &= "PASSIVI_" & Rs.Fields("Azienda").Value
                End If
                Db.Execute("Insert INTO SC_Mail Values(" & Rs.Fields("Codice").Value & ", '" & Replace(uff, "'", "''") & "', 3)")
                Rs.Fields("Avviso3").Value = 1                'TERZO AVVISO
                Rs.Update()
                Rs.MoveNext()
            Loop
            Rs.Close()

            'CONTRATTI SCADUTI E NON RINNOVATI PER AVVISO CH EE FERMO DA PIù DI 10 GIORNI
            '14/11/2023 aggiunto controllo sul rinnovo
            Sql = "Select * from SC_Scadenze where Rinnovato = 0 and ContrattoChiuso = 0 and DateDiff(day, Scadenza - GG_Preavviso, GETDATE()) > 10 and (DateDiff(day,DtaUltimoInvioMail, GETDATE()) >= 10 or DtaUltimoInvioMail is Null) and Year(Scadenza) > 1900 and Rinnovato = 0"
            ' Expired pass: Scadenza less GG_Preavviso more than 10 days past, with no future-date
            ' condition, and no mail in the last 10 days or ever; stamping DtaUltimoInvioMail with
            ' Now makes the same contract come back about every 10 days while Rinnovato and
            ' ContrattoChiuso stay 0.
            Rs.Open(Sql, Db, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
            Do While Not Rs.EOF
                uff = "AMM_"
                If Rs.Fields("TipoCliFor").Value = "C" Then
                    uff = uff + "ATTIVI"
                Else
                    uff &= "PASSIVI_" & Rs.Fields("Azienda").Value
                End If
                ' Code 99 marks an expired contract; codes 1 to 3 are the advance notices, and the
                ' mail loop maps each code to its heading.
                Db.Execute("Insert INTO SC_Mail Values(" & Rs.Fields("Codice").Value & ", '" & Replace(uff, "'", "''") & "', 99)")

                Rs.Fields("DtaUltimoInvioMail").Value = Now
                Rs.Update()
                Rs.MoveNext()
            Loop
            Rs.Close()


            ' These carry state across rows of the mail loop: whether a row has been read yet, the
            ' body built so far for the current office, and that office's name.
            Dim Primo_Giro As Boolean = True
            Dim StrUtf As String = ""
            Dim Mail_TO As String = ""

            'Ora devo mandare le mail
            Sql = "Select SC_Mail.UfficioCompetente as MailTo, SC_Scadenze.*, SC_Mail.Avviso from SC_Mail Left Join SC_Scadenze on SC_Mail.Codice = SC_Scadenze.Codice Order By SC_Mail.UfficioCompetente, SC_Mail.Avviso"

            ' Ordering by office then notice keeps each office's rows together, so one pass can
            ' send one mail each time the office name changes; within a mail, notices run 1, 2, 3
            ' and expired last.
            Rs.Open(Sql, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            Do While Not Rs.EOF
                ' Mail_TO still holds the previous row's office and StrUtf that office's text.
                ' Primo_Giro stops a send before the first row has been added.
                If Rs.Fields("MailTo").Value <> Mail_TO And Not Primo_Giro Then
                    Rs1.Open("Select * FROM SC_Uffici WHERE Ufficio = '" & Replace(Mail_TO, "'", "''") & "'", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
                    ' An office with no SC_Uffici row has no one to mail: it is skipped, and the
                    ' other offices are still mailed.
                    If Not Rs1.EOF Then

                    ' A new message per office keeps the previous office's To and CC lists out of
                    ' this one.
                    Dim Msg2 As New System.Net.Mail.MailMessage
                    Msg2.From = New System.Net.Mail.MailAddress("noreply@azienda.example")
                    Msg = Msg2
                    ' These are process-wide settings, so every later SMTP connection uses TLS
                    ' 1.2.
                    System.Net.ServicePointManager.Expect100Continue = True
                    System.Net.ServicePointManager.DefaultConnectionLimit = 9999
                    System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12

                    Msg.From = New System.Net.Mail.MailAddress("noreply@azienda.example")
                    ' Mail_TO and Mail_CC hold addresses separated by semicolons, one recipient
                    ' per item; an empty item (an empty list, or a trailing semicolon) is skipped.
                    Dim arrStr() As String = Split(Rs1.Fields("Mail_TO").Value, ";")
                    Dim I_Str As Integer
                    For I_Str = 0 To UBound(arrStr)
                        If Trim(arrStr(I_Str)) <> "" Then Msg.To.Add(arrStr(I_Str))
                    Next

                    arrStr = Split(Rs1.Fields("Mail_CC").Value, ";")
                    For I_Str = 0 To UBound(arrStr)
                        If Trim(arrStr(I_Str)) <> "" Then Msg.CC.Add(arrStr(I_Str))
                    Next

                    Msg.Subject = "Avviso contratti scaduti o in scadenza (" & Mail_TO & ")."
                    Msg.Body = StrUtf

                    ' The same SmtpClient is reused for every send; port, credentials and SSL are
                    ' set again before each Send.
                    MyMail.Port = 587
                    MyMail.Credentials = New System.Net.NetworkCredential("noreply@azienda.example", "PASSWORD_PLACEHOLDER")
                    MyMail.EnableSsl = True
                    MyMail.Send(Msg)

                    End If
                    Rs1.Close()
                    ' The body is cleared even when the office had no SC_Uffici row, so its text
                    ' never spills into the next office's mail.
                    StrUtf = ""
                End If

                Primo_Giro = False

                ' Each row adds its own heading, so an office with three first notices gets the
                ' heading three times, once above each contract.
                Select Case Rs.Fields("Avviso").Value
                    Case 1
                        StrUtf = StrUtf & "PRIMO AVVISO PER:" & vbNewLine
                    Case 2
                        StrUtf = StrUtf & "SECONDO AVVISO PER:" & vbNewLine
                    Case 3
                        StrUtf = StrUtf & "TERZO AVVISO PER:" & vbNewLine
                    Case 99
                        StrUtf = StrUtf & "CONTRATTO SCADUTO PER:" & vbNewLine
                End Select

                Dim Tipologia As String = "ATTIVO"
                If Rs.Fields("TipoCliFor").Value = "F" Then Tipologia = "PASSIVO"
                Dim AggNoScad As String = ""
                ' NoScadenza is compared with the text 1; a match adds a tacit-renewal note after
                ' the date.
                If Rs.Fields("NoScadenza").Value = "1" Then AggNoScad = " (con tacito rinnovo) "

                StrUtf = StrUtf + "Azienda: " & Rs.Fields("Azienda").Value & "  -  Data scadenza: " & Rs.Fields("Scadenza").Value & AggNoScad & "  - Preavviso " & Rs.Fields("GG_Preavviso").Value & "  -  Oggetto: " & Rs.Fields("Oggetto").Value & vbNewLine
                StrUtf = StrUtf + "Soggetto: " & Rs.Fields("RagSocSoggetto").Value & vbNewLine
                StrUtf = StrUtf + "Ufficio: " & Rs.Fields("MailTo").Value & vbNewLine
                StrUtf = StrUtf & "Tipologia: " & Tipologia & vbNewLine

                StrUtf = StrUtf + vbNewLine & vbNewLine

                ' Set after the row is appended, so at the next row's change test Mail_TO names
                ' the office whose text StrUtf holds.
                Mail_TO = Rs.Fields("MailTo").Value

                Rs.MoveNext()
            Loop
            Rs.Close()

            'L'ultimo che non entra nel loop
            If Mail_TO <> "" Then
                Rs1.Open("Select * FROM SC_Uffici WHERE Ufficio = '" & Replace(Mail_TO, "'", "''") & "'", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
                If Not Rs1.EOF Then

                System.Net.ServicePointManager.Expect100Continue = True
                System.Net.ServicePointManager.DefaultConnectionLimit = 9999
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12

                Msg = New System.Net.Mail.MailMessage
                Msg.From = New System.Net.Mail.MailAddress("noreply@azienda.example")
                Dim arrStr() As String = Split(Rs1.Fields("Mail_TO").Value, ";")
                Dim I_Str As Integer
                For I_Str = 0 To UBound(arrStr)
                    If Trim(arrStr(I_Str)) <> "" Then Msg.To.Add(arrStr(I_Str))
                Next

                arrStr = Split(Rs1.Fields("Mail_CC").Value, ";")
                For I_Str = 0 To UBound(arrStr)
                    If Trim(arrStr(I_Str)) <> "" Then Msg.CC.Add(arrStr(I_Str))
                Next

                Msg.Subject = "Avviso contratti scaduti o in scadenza (" & Mail_TO & ")."
                Msg.Body = StrUtf

                MyMail.Port = 587
                MyMail.Credentials = New System.Net.NetworkCredential("noreply@azienda.example", "PASSWORD_PLACEHOLDER")
                MyMail.EnableSsl = True
                MyMail.Send(Msg)


                End If
                Rs1.Close()
            End If

            ' Clears the lock flag set at the start of the run.
            Rs.Open("Select * from SC_LockControlloScadenze where Id = 1", Db, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
            Rs.Fields(1).Value = 0
            Rs.Update()
            Rs.Close()
            CloseLoading()

        End If

        ' Runs whether or not the procedure ran, storing today at midnight, so the start-up check
        ' compares false again until the date changes.
        Db.Execute("Update SC_UltimoControlloScadenze Set UltimaEsecuzione = CONVERT(DATETIME, '" & Format(Now, "yyyy-MM-dd 00:00:00") & "', 102) where Id = 1")

        Db.CommitTrans()
Fine:
        Me.Close()
        ' This closes the default instance of the waiting form's class, which is a different
        ' object from the LoadingForm shown by ShowLoading.
        Frm_ElaborazioneInCorso.Close()
        Exit Sub

        ' A mail not sent or a query failed: the waiting form, if still open, is closed, the
        ' recordsets are closed and the run is undone, so the next start runs it again; the error
        ' is shown and the start goes on.
Errore:
        CloseLoading()
        If Rs.State = ADODB.ObjectStateEnum.adStateOpen Then Rs.Close()
        If Rs1.State = ADODB.ObjectStateEnum.adStateOpen Then Rs1.Close()
        ' Rolling back restores the notice flags, DtaUltimoInvioMail stamps, lock flag and
        ' last-run date, but mails already handed to the SMTP server stay sent, so they can go out
        ' again on the next run.
        Db.RollbackTrans()
        MsgBox(ErrorToString(), MsgBoxStyle.Exclamation, "Controllo scadenze")
        Resume Fine

    End Sub

    ''' <summary>
    ''' Closes the waiting form on its own thread and waits for that thread to end; with none
    ''' shown, or one already closed, it does nothing. Under Mono an aborted thread leaves its
    ''' window on screen and its modal loop unended, and this dialog then never closes.
    ''' </summary>
    Private Sub CloseLoading()
        If LoadingThread Is Nothing Then Exit Sub
        Do Until LoadingThread.Join(50)
            ' LoadingForm is assigned on the loading thread and can still be Nothing or lack a
            ' handle here; the Close is then posted again on each 50 ms pass until the thread
            ' ends.
            If LoadingForm IsNot Nothing AndAlso LoadingForm.IsHandleCreated Then LoadingForm.BeginInvoke(New MethodInvoker(AddressOf LoadingForm.Close))
        Loop
    End Sub

    ''' <summary>
    ''' Runs on LoadingThread: ShowDialog holds this thread in the dialog's own message loop until
    ''' CloseLoading's posted Close ends it, then the form is disposed and the thread ends itself,
    ''' which lets CloseLoading's Join return.
    ''' </summary>
    Private Sub ShowLoading()
        LoadingForm = New Frm_ElaborazioneInCorso()
        LoadingForm.ShowDialog()
        LoadingForm.Dispose()
        LoadingThread.Abort(Nothing)
    End Sub


End Class
