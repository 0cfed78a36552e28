' Menu handlers of the main MDI window for lists, child windows and a few one-off jobs. Most lists
' follow one order on shared state: the SQL goes into QryElenco, RSElenco opens it static and
' read-only, riempio_elenco fills Frmelenco, the list is shown modally, and RSElenco is closed so
' the next handler can open it again. Two handlers then read the chosen row from VoceElenco, write
' one value back with Db.Execute and jump back to run the same query again. The remaining handlers
' open child forms guarded by a flag each, show modal dialogs, load a supplier sheet from Excel
' inside a transaction, or send a test mail.
Imports ADODB

Partial Public Class FrmMDI
    Inherits System.Windows.Forms.Form

    Private Sub ElencoPartiteBloccateToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ElencoPartiteBloccateToolStripMenuItem.Click
        ' Only rows with Bloccata = 1 are listed; the list is read-only and nothing is written
        ' back.
        QryElenco = "Select XX_Partite.* from XX_Partite where Bloccata = 1"
        RSElenco.Open(QryElenco, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "Partite bloccate", 1000L, 1000L, False, Nothing, 0, False)
        Frmelenco.ShowDialog()
        RSElenco.Close()
    End Sub

    Private Sub ElencoPartiteAperteDalToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ElencoPartiteAperteDalToolStripMenuItem.Click
        Dim Result As String

        Result = ChiediData("Elenco delle partite aperte dal giorno ......")
        ' Cancel gives "" and ends the job.
        If Result = "" Then Exit Sub
        ' Builds a yyyy-mm-dd string by reading the answer as day in characters 1-2, month in 4-5
        ' and year in 7-10; "05/03/2021" becomes "2021-03-05 00:00". Fix(Val()) turns a bad piece
        ' into 0, so the date string SQL Server receives can be invalid.
        QryElenco = "Select XX_Partite.* from XX_Partite where TbModified >= CONVERT(DATETIME, '" & Format(Fix(Val(Mid(Result, 7, 4))), "0000") & "-" & Format(Fix(Val(Mid(Result, 4, 2))), "00") & "-" & Format(Fix(Val(Mid(Result, 1, 2))), "00") & " 00:00', 102) and Bloccata = 0"
        RSElenco.Open(QryElenco, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "Righe incomplete partitari", 1000L, 1000L, False, Nothing, 0, False)
        Frmelenco.ShowDialog()
        RSElenco.Close()
    End Sub

    Private Sub ElencoPartiteSenzaPrimanotaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ElencoPartiteSenzaPrimanotaToolStripMenuItem.Click
        Dim result As String

        NDataBase = "Briririo_Net"
lst_elenco:
        ' Rows opened after the month given by Year*100+Month must exceed 201908: September 2019
        ' gives 201909 and is listed, August 2019 gives 201908 and is not. Only rows whose
        ' JournalEntryId is still 0 appear, so a row fixed below leaves the list when the loop
        ' returns here.
        QryElenco = "Select A.PymtSchedId, A.CustSupp, B.LogNo, A.* from " & NDataBase & ".dbo.MA_PyblsRcvblsDetails as A Left Join " & NDataBase & ".dbo.MA_PyblsRcvbls as B on A.PymtSchedId = B.PymtSchedId where A.JournalEntryId = 0 and A.InstallmentType = 5505024 and Year(A.OpeningDate)*100 + Month(A.OpeningDate) > 201908 and Len(A.CustSupp) = 5 and CRRefType <> 27066425"
        RSElenco.Open(QryElenco, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "Elenco apertura partite senza riferimento a primanota", 1000L, 1000L, False, Nothing, 0, False)
        Frmelenco.ShowDialog()
        RSElenco.Close()
        ' An empty first column in VoceElenco means the list was closed without a choice, which is
        ' the only way out of the loop.
        If VoceElenco(0) = "" Then Exit Sub

        ' A zero, a blank answer or Cancel makes Val return 0, so nothing is written but the list
        ' is shown again.
        result = InputBox("Inserire il numero identificativo (ID) della primanota a cui si riferisce", "Sistemazione apertura partite senza riferimento a primanota", 0)
        If Val(result) <> 0 Then
            If MsgBox("Si è sicuri di voler inserire l'ID " & result & " sulla scrittura selezionata?", vbQuestion + vbYesNo + vbDefaultButton2, "A T T E N Z I O N E !!!") = vbYes Then
                ' Fix(Val()) keeps the integer part ("123.7" writes 123). The filter is
                ' PymtSchedId plus InstallmentType, so every matching detail row of that schedule
                ' gets the ID, not only the selected line.
                Db.Execute("Update " & NDataBase & ".dbo.MA_PyblsRcvblsDetails Set JournalEntryId = " & CStr(Fix(Val(result))) & " where InstallmentType = 5505024 and PymtSchedId = " & VoceElenco(0))
            End If
        End If
        GoTo lst_elenco
    End Sub

    Private Sub ElencoRigheBCOPriveDiGruppoOCommessaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ElencoRigheBCOPriveDiGruppoOCommessaToolStripMenuItem.Click
        ' Matches only rows whose Riga is exactly 0; rows with a NULL Riga are listed only by the
        ' handler below, which uses ISNULL.
        QryElenco = "SELECT * from XX_BCORettificato_New where Riga = 0 ORDER BY Azienda, Pdc"
        RSElenco.Open(QryElenco, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "Righe incomplete BCO", 1000L, 1000L, False, Nothing, 0, False)
        Frmelenco.ShowDialog()
        RSElenco.Close()
    End Sub
    Private Sub ListaRigheIncompleteBCORicalcolatoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListaRigheIncompleteBCORicalcolatoToolStripMenuItem.Click
        ' A row is listed when any one of Commessa, Gruppo or Riga is missing; Gruppo and Riga
        ' count NULL as empty, Commessa only matches an empty string.
        QryElenco = "SELECT * from XX_BCORettificato_New where Commessa = '' or ISNULL(Gruppo,'') = '' or ISNULL(Riga,0) = 0 ORDER BY Azienda, Pdc"
        RSElenco.Open(QryElenco, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "Righe incomplete BCO (Rettificato)", 1000L, 1000L, False, Nothing, 0, False)
        Frmelenco.ShowDialog()
        RSElenco.Close()
    End Sub
    Private Sub GesationeAccontiToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GesationeAccontiToolStripMenuItem.Click

        ' The flag is set before the form is shown, so a second click finds it True and only gets
        ' the warning; the form shown is the default instance FrmAcconti.
        If frm_Acconti_attivo = False Then
            System.Windows.Forms.Application.DoEvents()
            Dim NuovaFrmAcconti As New FrmAcconti
            frm_Acconti_attivo = True
            'questa è la riga da attivare solo in stato finale
            FrmAcconti.MdiParent = Me
            FrmAcconti.Show()
        Else
            MsgBox("La finestra è già aperta.", MsgBoxStyle.Exclamation, "Attenzione")
        End If
    End Sub
    Private Sub GestioneRegistrazioniPrevisionaliDiFineMeseToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GestioneRegistrazioniPrevisionaliDiFineMeseToolStripMenuItem.Click

        ' Same guard as the advances window, here through frm_RegFineMese_attivo and the default
        ' instance FrmRegFineMese.
        If frm_RegFineMese_attivo = False Then
            System.Windows.Forms.Application.DoEvents()
            Dim NuovaFrmRegFineMese As New FrmRegFineMese
            frm_RegFineMese_attivo = True
            'questa è la riga da attivare solo in stato finale
            FrmRegFineMese.MdiParent = Me
            FrmRegFineMese.Show()
        Else
            MsgBox("La finestra è già aperta.", MsgBoxStyle.Exclamation, "Attenzione")
        End If
    End Sub
    Private Sub ToolStripMenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem4.Click
        If frm_CashFlow_attivo = False Then
            System.Windows.Forms.Application.DoEvents()
            ' TipoTrasferimentoFattureAcq is set to 1 before the cash-flow form is created and
            ' shown.
            TipoTrasferimentoFattureAcq = 1
            Dim NuovaFrmCashFlow As New FrmCashFlow
            frm_CashFlow_attivo = True
            'questa è la riga da attivare solo in stato finale
            FrmCashFlow.MdiParent = Me
            FrmCashFlow.Show()
        Else
            MsgBox("La finestra è già aperta.", MsgBoxStyle.Exclamation, "Attenzione")
        End If
    End Sub
    Private Sub ToolStripMenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem6.Click
        Dim MeseComp As String

        MeseComp = InputBox("Mese competenza:", "Iterrogazione conteggi IVA", 0)
        ' A blank answer or Cancel gives Val = 0, so the query runs for MeseComp = 0. The IVA
        ' column is derived per row: Importo 200 with PercIVA 22 gives 44.
        QryElenco = "Select Azienda, XX_BCO.PdC, DescrizioneConto, Commessa, Importo, PercIVA, Importo * PercIVA/100 as IVA from XX_BCORettificato_New as XX_BCO Left Join AA_PdC on XX_BCO.Pdc = AA_Pdc.Pdc where MeseComp = " & CStr(Fix(Val(MeseComp))) & " and PercIVA <> 0 Order by Azienda, PdC, Commessa"
        RSElenco.Open(QryElenco, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "Interrogazione IVA", 1000L, 1000L, False, Nothing, 0, False)
        Frmelenco.ShowDialog()
        RSElenco.Close()

    End Sub
    Private Sub ToolStripMenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem7.Click
        ' The guard flag and the default instance AssociaConti are used in the same way as the
        ' other child windows.
        If frm_AssociaConti_attivo = False Then
            Dim FrmAssociaConti As New AssociaConti
            frm_AssociaConti_attivo = True
            'questa è la riga da attivare solo in stato finale
            AssociaConti.MdiParent = Me
            AssociaConti.Show()
        Else
            MsgBox("La finestra è già aperta.", MsgBoxStyle.Exclamation, "Attenzione")
        End If
    End Sub

    Private Sub ToolStripMenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem8.Click, MenuItem48.Click
        ' Handles two menu entries; the credit-limit form opens modally as its default instance.
        Frm_Fidi.ShowDialog()
    End Sub

    Private Sub ImportaDatiDaContabilitàToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportaDatiDaContabilitàToolStripMenuItem.Click
        Dim F As New FrmImporta
        ' A modally shown form is hidden, not disposed, when it closes, so Dispose releases it
        ' once ShowDialog returns.
        F.ShowDialog(Me)
        F.Dispose()
    End Sub

    Private Sub EliminaUnelaborazioneToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EliminaUnelaborazioneToolStripMenuItem.Click
        ' Mode 1 deletes an archived run (Frm_CancellaImportazione); Close disposes the default
        ' instance, so the next opening reads the mode again.
        ModoArchiviazione = 1
        Frm_CancellaImportazione.ShowDialog()
        Frm_CancellaImportazione.Close()
    End Sub

    Private Sub MenuItem76_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem76.Click
        ' Its Load shows the form itself before filling it, so it opens as an MDI child.
        Frm_RiclassificaConti_Patrimoniale.MdiParent = Me
        Frm_RiclassificaConti_Patrimoniale.Show()
        ' Show does nothing more on a form that is already visible, so Activate brings it to the
        ' front when it is already open.
        Frm_RiclassificaConti_Patrimoniale.Activate()
    End Sub

    Private Sub MenuItem71_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem71.Click
        ' Opened modally as the default instance, so nothing else in the MDI window can be used
        ' until it closes.
        Frm_CtrlPartite.ShowDialog()
    End Sub

    ''' <summary>
    ''' RalmeVio > Importazione anagrafica fornitori: the first sheet of the chosen workbook (row 1
    ''' headings, column A the SupplierId, that is the number of the ERP code MPnnnn, column B the
    ''' supplier's mail) replaces SeC_Suppliers, which Frm_CtrlPartite joins to the refunds. Rows are
    ''' read until column A is empty; a bad row rolls the whole import back.
    ''' </summary>
    Private Sub MenuItem73_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem73.Click
        Dim Percorso As String
        Dim xlsApp As Object
        Dim xlsRange As Microsoft.Office.Interop.Excel.Range
        Dim i As Integer

        With OpenFileDialog1
            ' Clearing FileName first lets Cancel be detected by an empty path, since the result
            ' of ShowDialog is not checked.
            .FileName = ""
            .Filter = "xls, xlsx files (*.xls, *.xlsx)|*.xls*|All files (*.*)|*.*"
            .Title = "Importazione anagrafica fornitori"
            .ShowDialog()
            Percorso = .FileName
        End With
        If Percorso = "" Then
            MsgBox("Importazione annullata.....", vbInformation, "Importazione anagrafica fornitori")
            Exit Sub
        End If
        If MsgBox("Procedo con l'elaborazione del file " & Percorso & "?", vbQuestion + vbYesNo + vbDefaultButton2, "Importazione anagrafica fornitori") = vbNo Then
            Exit Sub
        End If

        ' Excel is driven by late binding through COM; the Finally block quits it whether the
        ' import succeeds or fails.
        xlsApp = CreateObject("Excel.Application")
        Try
            xlsApp.Workbooks.Open(Percorso)
            xlsRange = xlsApp.Worksheets(1).UsedRange
            Db.BeginTrans()
            Db.Execute("Delete from SeC_Suppliers")
            ' Starting at 1 and incrementing first makes row 2 the first one read, skipping the
            ' heading row.
            i = 1
            Do
                i = i + 1
                If xlsRange.Cells(i, 1).Value Is Nothing Then Exit Do
                ' CInt fails on a non-numeric code and jumps to the Catch, which rolls back the
                ' delete as well, so the old table stays.
                EseguiConParametri("Insert into SeC_Suppliers (SupplierId, SupplierMail) values (?, ?)",
                                   CInt(xlsRange.Cells(i, 1).Value), Trim(CStr(xlsRange.Cells(i, 2).Value)))
            Loop
            Db.CommitTrans()
        Catch ex As Exception
            Db.RollbackTrans()
            ' The row number appears only once the loop has started (i of 2 or more); earlier
            ' errors show just the message.
            MsgBox("Importazione non eseguita" & If(i > 1, " (riga " & i & ")", "") & "." & Chr(13) & ex.Message, vbCritical, "Importazione anagrafica fornitori")
            Exit Sub
        Finally
            xlsApp.Quit()
        End Try
        ' The loop stops on the first empty row, so rows 2 to i-1 were written: data in rows 2-4
        ' stops at i = 5 and reports 3.
        MsgBox("Importati " & (i - 2) & " fornitori.", vbInformation, "Importazione anagrafica fornitori")
    End Sub

    Private Sub ElencoFattureSenzaRiferimentiPagamentoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ElencoFattureSenzaRiferimentiPagamentoToolStripMenuItem.Click
        Dim QryStr As String
        Dim DataDal As Date
        Dim DataAl As Date
        Dim Num As Long

        ' Cancel on either date gives "" and ends the job.
        Dim Risposta As String = ChiediData("Estrai dalla data protocollo:")
        If Risposta = "" Then Exit Sub
        ' The answer is converted to Date with the current culture's rules.
        DataDal = Risposta
        Risposta = ChiediData("alla data protocollo:")
        If Risposta = "" Then Exit Sub
        DataAl = Risposta

lst_elenco:
        QryStr = "Select Id, Barcode, CliFor, TipoDocumento, Numero, Data, Protocollo, DataProtocollo from DW_Documenti where CodDocumento in ('FTA', 'FTE', 'FNS') and RIF_PAGAMENTO = '' and "
        ' The range covers whole days, from 00:00:00 of the first date to 23:59:59 of the last, so
        ' documents later on the last day are included.
        QryStr = QryStr & "DataProtocollo >= Convert(DateTime, '" & Format(DataDal, "MM-dd-yyyy") & " 00:00:00', 102) and DataProtocollo <= Convert(DateTime, '" & Format(DataAl, "MM-dd-yyyy") & " 23:59:59', 102) "
        QryStr = QryStr & "order by Barcode"
        ' F5 in the list exports QryElenco.
        QryElenco = QryStr
        RSElenco.Open(QryStr, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "Righe incomplete partitari", 1000L, 1000L, False, Nothing, 0, False)
        Frmelenco.ShowDialog()
        RSElenco.Close()
        ' Indexes into VoceElenco follow the select's column order: 0 is Id, 1 Barcode, 7
        ' DataProtocollo.
        If VoceElenco(0) = "" Then Exit Sub

        Num = Val(InputBox("Inserire il numero documento relativo al pagamento", "Pagamenti", 0))
        If Num <> 0 Then
            If MsgBox("Si è sicuri di voler inserire il documento " & Num & " sulla scrittura selezionata?", vbQuestion + vbYesNo + vbDefaultButton2, "A T T E N Z I O N E !!!") = vbYes Then
                ' The reference joins the first two characters of Barcode, "-TES-", the last two
                ' digits of the protocol year, "/" and Num padded to five digits: Barcode "AB123",
                ' year digits "23" and Num 42 give "AB-TES-23/00042". Once set, RIF_PAGAMENTO is
                ' no longer empty, so the document drops out of the repeated list.
                Db.Execute("Update DW_Documenti Set RIF_PAGAMENTO = '" & VoceElenco(1).Substring(0, 2) & "-TES-" & Year(VoceElenco(7)).ToString.Substring(2, 2) & "/" & Format(Num, "00000") & "' where Id = " & VoceElenco(0))
            End If
        End If
        GoTo lst_elenco
    End Sub


    Private Sub TestMailToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TestMailToolStripMenuItem.Click
        Dim mailman As New Chilkat.MailMan

        ' The library must be unlocked before anything else is used; a failure here is written to
        ' the console only, with no message box.
        Dim success As Boolean = mailman.UnlockComponent("<CHILKAT_UNLOCK_CODE>")
        If (success <> True) Then
            Console.WriteLine(mailman.LastErrorText)
            Exit Sub
        End If

        'Set the SMTP server.
        mailman.SmtpHost = "smtp.office365.com"

        ' Set the SMTP login/password (if required)
        mailman.SmtpUsername = "noreply@azienda.example"
        mailman.SmtpPassword = "<SMTP_PASSWORD>"
        ' Port 587 with StartTLS opens a plain connection and upgrades it to TLS, which is why
        ' SmtpSsl stays False.
        mailman.SmtpPort = 587
        mailman.StartTLS = True

        ' Most SMTP servers today require SSL/TLS connections.
        ' If your SMTP server doesn't use SSL, then set this to 0 (the default).
        mailman.SmtpSsl = False

        ' Create a new email object
        Dim email As New Chilkat.Email()

        email.Subject = "This is a test"
        email.Body = "This is a test"
        email.From = "noreply@azienda.example"

        ' An empty friendly name adds each recipient with the address alone.
        success = email.AddTo("", "utente1@azienda.example")
        success = email.AddTo("", "utente2@posta.example")

        'This code will connect to the SMTP server, login, send the email,
        ' and close the SMTP server connection.
        success = mailman.SendEmail(email)

        ' Both branches leave; only a failure reports LastErrorText, and success shows nothing.
        If (success <> True) Then
            MsgBox(mailman.LastErrorText)
            Exit Sub
        Else
            Exit Sub
        End If
    End Sub

    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        Dim frmImportaAgent As New FrmImporta_Weekly
        ' Disposed after the modal dialog closes, as for the accounting import above.
        frmImportaAgent.ShowDialog(Me)
        frmImportaAgent.Dispose()
    End Sub


End Class
