' When the form loads, it asks for an Excel workbook and copies the rows of the first worksheet
' into SeC_Scratch, tagged with the Windows user name. It then fills ComboBox1 with the distinct
' dates of those rows as dd/mm/yyyy text, and picking one shows its total and a supplier and bank
' summary. CmdRegistra_Click opens a second connection with the typed password and, in one
' transaction on it, writes one journal entry for the chosen date: a detail line per supplier and
' customer group, a payment schedule, a schedule detail and a cross-reference per group, and a
' closing line for the grand total. It then advances the numbering counters and clears that date
' from the scratch table. A progress dialog runs on its own thread during both long steps, started
' through ShowLoading and ended by CloseLoading, and the Rs field is shared by every step, so each
' block must close it before the next Open.
Imports System
Imports Microsoft.Office
Imports Microsoft.Office.Interop
Imports System.globalization
Imports Microsoft
Imports System.Threading
Imports ADODB


Public Class Frm_CreaMovSardinia
    ''' <summary>
    ''' Shared by the import, the date lists and the posting; the error handlers close it only when
    ''' it is still open, so a later Open does not fail on an already open recordset.
    ''' </summary>
    Dim Rs As New ADODB.Recordset
    ''' <summary>
    ''' Created anew before each long step; CloseLoading waits on it and does nothing while it is
    ''' Nothing.
    ''' </summary>
    Dim LoadingThread As Threading.Thread
    ''' <summary>
    ''' Set on the progress thread inside ShowLoading and read on the UI thread by CloseLoading to
    ''' post the close request.
    ''' </summary>
    Dim LoadingForm As Frm_ElaborazioneInCorso
    Private Sub Frm_CreaMovSardinia_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        With OpenFileDialog1 'setting the filters
            .FileName = ""
            .DefaultExt = "*.xls*"
            .AddExtension = True
            .Filter = "xls, xlsx files (*.xls, *.xlsx)|*.xls*|All files (*.*)|*.*"
            .Title = "Importazione/Registrazione movimenti contabili"
            ' A typed name of a file that does not exist is accepted here and then fails in
            ' Workbooks.Open, where the error is caught.
            .CheckFileExists = False


            ' The dialog result is not checked; cancelling leaves FileName empty, which the next
            ' test treats as an abort.
            .ShowDialog()
        End With
        Dim Percorso As String

        Percorso = OpenFileDialog1.FileName
        If Percorso = "" Then
            MsgBox("Importazione annullata.....", MsgBoxStyle.Information, "Importazione delivery Samsung")
            Exit Sub
        End If

        Dim objExcel As Object 'Dichiara oggetto Excel
        Dim xlsRange As Excel.Range
        Dim indice As Integer = 1
        Dim xSht As Microsoft.Office.Interop.Excel.Worksheet


        ' objExcel is late bound, so members such as Workbooks and Quit are resolved at run time
        ' on a new Excel instance.
        objExcel = CreateObject("Excel.Application")

        Try
            objExcel.Workbooks.Open(Percorso)
        Catch ex As Exception
            ' Excel is shut down before leaving, so the instance started above does not stay
            ' running when the workbook cannot be opened.
            objExcel.Quit()
            MsgBox(ErrorToString())
            Exit Sub
        End Try
        xSht = objExcel.Worksheets(1)
        ' Cells on UsedRange are counted from the used range's top-left cell, so if the data does
        ' not start in A1 every row and column index below shifts.
        xlsRange = xSht.UsedRange
        Dim Cella As Object

        Cella = xlsRange.Cells(140, 64).Value
        ' No is the default button; answering No skips straight to Quit at the end without
        ' touching the database.
        Select Case MsgBox("Procedo con l'elaborazione del file " & Percorso & "?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Importazione delivery Samsung")
            Case MsgBoxResult.Yes
                LoadingThread = New Threading.Thread(AddressOf ShowLoading)
                LoadingThread.Start()
                Try
                    ' The delete of this user's old rows and all inserts share one transaction on
                    ' Db, so a failure on any row restores the previous scratch contents.
                    Db.BeginTrans()
                    ' indice is passed as the RecordsAffected argument and receives the number of
                    ' deleted rows, which is why it is reset right after.
                    Db.Execute("Delete from SeC_Scratch where [User] = '" & Replace(Environment.UserName.ToString, "'", "''") & "'", indice)
                    ' The filter on an empty user makes this an updatable recordset used only as a
                    ' target for AddNew.
                    Rs.Open("Select * from SeC_Scratch where [User] = ''", Db, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockOptimistic)
                    indice = 1
                    ' indice is raised before the first read, so reading starts at row 2 and row 1
                    ' is treated as a header.
                    Do
                        indice = indice + 1
                        Cella = xlsRange.Cells(indice, 1).Value
                        ' The loop stops at the first row whose column A is empty; because VB
                        ' compares Nothing as the other value's default, a cell holding 0 or an
                        ' empty string also stops it.
                        If Cella = Nothing Then Exit Do
                        Rs.AddNew()
                        Rs("User").Value = Environment.UserName.ToString
                        Rs("Ordine").Value = xlsRange.Cells(indice, 1).Value ' Utente che ha effettuato l'ordine
                        Rs("Fornitore").Value = xlsRange.Cells(indice, 2).Value ' Fornitore
                        Rs("Data").Value = xlsRange.Cells(indice, 3).Value ' Data
                        ' Column G is read as text with its last two characters dropped, so "42,00
                        ' X" becomes "42,00", which CDbl converts with the current culture's
                        ' separators; text shorter than three characters makes this throw and
                        ' rolls back the whole import.
                        Rs("Importo").Value = CDbl(xlsRange.Cells(indice, 7).Value.ToString.Substring(0, (xlsRange.Cells(indice, 7).Value.ToString.Length - 2)))
                        Rs("Banca").Value = xlsRange.Cells(indice, 9).Value ' Banca
                        Rs("Cliente").Value = xlsRange.Cells(indice, 4).Value ' Cliente
                        Rs.Update()
                    Loop
                    Rs.Close()
                    Db.CommitTrans()
                Catch ex As Exception
                    If Rs.State = ObjectStateEnum.adStateOpen Then Rs.Close()
                    Db.RollbackTrans()
                    objExcel.Quit()
                    CloseLoading()
                    MsgBox(ErrorToString())
                    Exit Sub
                End Try

                ' Style 103 gives dd/mm/yyyy text, and the date handlers below slice that text by
                ' fixed positions; since this user's old rows were just deleted, only dates from
                ' this file appear.
                ComboBox1.Items.Clear()
                Rs.Open("Select convert(varchar, Data, 103) as Data From SeC_Scratch where [User] = '" & Replace(Environment.UserName.ToString, "'", "''") & "' Group By convert(varchar, Data, 103)", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

                Do Until Rs.EOF = True
                    ComboBox1.Items.Add(Rs("Data").Value) ' Data di registrazione 
                    Rs.MoveNext()
                Loop
                Rs.Close()

                objExcel.Workbooks.Close()
                CloseLoading()
                Me.Show()
        End Select
        ' Reached after both Yes and No, so the Excel instance is always quit once the workbook
        ' has opened.
        objExcel.Quit()
    End Sub
    ''' <summary>
    ''' Runs on the progress thread, and ShowDialog blocks that thread until CloseLoading closes the
    ''' form from outside; the dialog is then disposed and the thread aborts itself, which lets Join
    ''' in CloseLoading return.
    ''' </summary>
    Private Sub ShowLoading()
        Dim frmLoad As New Frm_ElaborazioneInCorso
        LoadingForm = frmLoad
        frmLoad.ShowDialog()
        If Not frmLoad Is Nothing Then
            frmLoad.Dispose()
            frmLoad = Nothing
        End If
        LoadingThread.Abort(Nothing)
    End Sub

    ''' <summary>
    ''' Closes the progress dialog on its own thread and waits for the thread to end. Its modal loop
    ''' then ends normally and enables the other windows again, which aborting the thread would skip.
    ''' </summary>
    Private Sub CloseLoading()
        If LoadingThread Is Nothing Then Exit Sub
        ' Join waits 50 ms per pass, and the close is posted again on each pass because the form's
        ' handle may not exist yet when the thread has only just started.
        Do Until LoadingThread.Join(50)
            If LoadingForm IsNot Nothing AndAlso LoadingForm.IsHandleCreated Then LoadingForm.BeginInvoke(New MethodInvoker(AddressOf LoadingForm.Close))
        Loop
    End Sub

    ''' <summary>
    ''' Giorno is dd/mm/yyyy text from ComboBox1, so Substring(0, 2), (3, 2) and (6, 4) are the day,
    ''' month and year used to match rows of that day.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        Dim Giorno As String
        Dim Stringa As String
        Giorno = ComboBox1.Text
        Stringa = "Select Sum(Importo) as Importo From SeC_Scratch where [User] = '" & Replace(Environment.UserName.ToString, "'", "''") & "' and Year(Data) = " & Giorno.Substring(6, 4) & " and Month(Data) = " & Giorno.Substring(3, 2) & " and Day(Data) = " & Giorno.Substring(0, 2)
        RSElenco.Open(Stringa, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        ' The sum can only be empty if the date's rows were removed, because every listed date
        ' comes from this user's scratch rows.
        Label3.Text = Format(RSElenco("Importo").Value, "#,##0.00")
        RSElenco.Close()

        Stringa = "Select Fornitore, Sum(Importo) as Importo, Banca from SeC_Scratch where [User] = '" & Replace(Environment.UserName.ToString, "'", "''") & "' and Year(Data) = " & Giorno.Substring(6, 4) & " and Month(Data) = " & Giorno.Substring(3, 2) & " and Day(Data) = " & Giorno.Substring(0, 2) & " Group By Fornitore, Banca"
        RSElenco.Open(Stringa, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

        ' RSElenco holds the supplier and bank totals during this call and is closed only after it
        ' returns.
        riempio_elenco(Me, "", ListView1, "", 0, 0, False, Nothing, 0, False)

        RSElenco.Close()
    End Sub

    Private Sub CmdFine_Click(sender As Object, e As EventArgs) Handles CmdFine.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Posts the selected day of scratch rows into the accounting tables over a new connection
    ''' opened with the typed password, then lists the dates that remain.
    ''' </summary>
    Private Sub CmdRegistra_Click(sender As Object, e As EventArgs) Handles CmdRegistra.Click
        Dim Db_Udc As String
        Dim Stringa_connes As String
        Dim MyConnection As ADODB.Connection
        If PasswordTextBox.Text = "" Then
            MsgBox("Digitare la password di connessione.......", MsgBoxStyle.Information, "A T T E N Z I O N E !!!")
            PasswordTextBox.Focus()
            Exit Sub
        End If
        Db_Udc = "MINERA_Net"
        ' Server and driver come from ServerXXX and DriverXXX, the user id is fixed, and only the
        ' password is typed on the form.
        Stringa_connes = "server=" & ServerXXX & ";" &
            "driver=" & DriverXXX & ";" &
            "uid=utente_app;" &
            "pwd=" & PasswordTextBox.Text & ";" &
            "DATABASE=" & Db_Udc

        MyConnection = New ADODB.Connection
        With MyConnection
            Try
                .CursorLocation = CursorLocationEnum.adUseClient
                .ConnectionTimeout = 300
                .Open(Stringa_connes)
                .CommandTimeout = 180
            Catch ex As Exception
                MsgBox("Impossibile Connettersi al database." & Chr(13) & ex.Message, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "Attenzione")
                Exit Sub
            End Try
        End With

        Try
            MyConnection.BeginTrans()

            Dim RS_Input As New ADODB.Recordset
            Dim Rsdett As New ADODB.Recordset
            Dim RsEstr As New ADODB.Recordset
            Dim Rs_ref As New ADODB.Recordset
            Dim Cont_Dettaglio As Integer = 0
            Dim Cliente As String = ""

            Dim RsConn As New ADODB.Recordset
            Dim RsConn1 As New ADODB.Recordset

            LoadingThread = New Threading.Thread(AddressOf ShowLoading)
            LoadingThread.Start()

            ' LastId is the last number used; the field is zeroed only in the buffer and written
            ' back with the final value after all rows are added, so the counter moves once per
            ' posting.
            RsConn.Open("Select * from " & Db_Udc & ".dbo.MA_IdNumbers where CodeType = 3801095", MyConnection, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockOptimistic)
            Dim Nr_journal As Long = RsConn("LastId").Value
            RsConn("LastId").Value = 0

            RsConn1.Open("Select * from " & Db_Udc & ".dbo.MA_IdNumbers where CodeType = 3801094", MyConnection, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockOptimistic)
            Dim Nr_PySc As Long = RsConn1("LastId").Value
            RsConn1("LastId").Value = 0

            Rs.Open("Select * from " & Db_Udc & ".dbo.MA_NonFiscalNumbers where convert(varchar, BalanceYear, 103) = '" & ComboBox1.Text.Substring(6, 4) & "' and CodeType = 3735558", MyConnection, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockOptimistic)
            ' LastDocNo is the last number issued, so the counter is incremented first. The document
            ' takes the last two digits of the year plus the new LastDocNo padded to five digits, so a
            ' year ending in 24 with LastDocNo 37 gives "24-00038".
            Rs("LastDocNo").Value += 1
            Dim Documento As String = ComboBox1.Text.Substring(8, 2) & "-" & Format(Rs("LastDocNo").Value, "00000")
            Rs.Update()
            Rs.Close()

            ' One journal number is used for the whole day, while Nr_PySc advances once per group
            ' inside the loop.
            Nr_journal = Nr_journal + 1
            ' The text in ComboBox1 must match the style 103 conversion exactly. Each group is one
            ' supplier and customer pair of the current user's rows for that day.
            Rs.Open("Select Fornitore, Sum(Importo) as Totale, Cliente from SeC_Scratch where [User] = '" & Replace(Environment.UserName.ToString, "'", "''") & "' Group By  convert(varchar, Data, 103), Fornitore, Cliente having convert(varchar, Data, 103) = '" & ComboBox1.Text & "'", Db, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockOptimistic)
            ' These filters open updatable recordsets that are used only as targets for AddNew, as
            ' with the scratch table during the import.
            RS_Input.Open("Select * from " & Db_Udc & ".dbo.MA_JournalEntriesGLDetail where JournalEntryId = 0", MyConnection, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockOptimistic)
            Rsdett.Open("Select * from " & Db_Udc & ".dbo.MA_PyblsRcvblsDetails where PymtSchedId = 0", MyConnection, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockOptimistic)
            RsEstr.Open("Select * from " & Db_Udc & ".dbo.MA_PyblsRcvbls where PymtSchedId = 0", MyConnection, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockOptimistic)
            Rs_ref.Open("Select * from " & Db_Udc & ".dbo.MA_CrossReferences where OriginDocType = 0", MyConnection, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockOptimistic)
            Dim Totale As Double
            Do Until Rs.EOF = True
                Cont_Dettaglio = Cont_Dettaglio + 1
                ' The running sum feeds the closing line and the header's TotalAmount; groups of
                ' 100 and 50 give 150.
                Totale = Totale + Rs("Totale").Value
                RS_Input.AddNew()
                RS_Input("JournalEntryId").Value = Nr_journal
                RS_Input("Line").Value = Cont_Dettaglio + 1
                RS_Input("AccRsn").Value = "MP"
                RS_Input("PostingDate").Value = ComboBox1.Text ' Data di registrazione 
                RS_Input("AccrualDate").Value = ComboBox1.Text ' Data di registrazione 
                RS_Input("Account").Value = "23300030"
                RS_Input("CustSuppType").Value = 3211265
                ' Val takes the leading number of the supplier code and pads it to four digits, so
                ' "7" gives "MP0007" and "12A" gives "MP0012"; the schedule and its detail use the
                ' same code.
                RS_Input("CustSupp").Value = "MP" & Format(Val(Rs("Fornitore").Value), "0000")
                RS_Input("DebitCreditSign").Value = 4980737
                RS_Input("Amount").Value = Rs("Totale").Value
                RS_Input("Notes").Value = "Incasso da " & Rs("Cliente").Value 'Note
                RS_Input("Nature").Value = 9306112
                RS_Input("Currency").Value = "EUR"
                RS_Input("FiscalAmount").Value = Rs("Totale").Value
                RS_Input("ValueDate").Value = ComboBox1.Text
                RS_Input("Posted").Value = 1
                RS_Input("SubId").Value = Cont_Dettaglio + 2
                RS_Input.Update()

                RsEstr.AddNew()
                ' Each group gets its own payment schedule number, which the schedule, its detail
                ' and the cross-reference all share.
                Nr_PySc = Nr_PySc + 1
                RsEstr("CustSuppType").Value = 3211265
                RsEstr("CustSupp").Value = "MP" & Format(Val(Rs("Fornitore").Value), "0000")
                RsEstr("Payment").Value = "BON" ' la causale di pagamento
                RsEstr("InstallmStartDate").Value = ComboBox1.Text
                RsEstr("Settled").Value = 0
                RsEstr("DocNo").Value = Documento
                RsEstr("DocumentDate").Value = ComboBox1.Text
                RsEstr("TotalAmount").Value = Rs("Totale").Value
                RsEstr("TaxAmount").Value = 0
                RsEstr("Currency").Value = "EUR"
                RsEstr("PymtSchedId").Value = Nr_PySc
                RsEstr("JournalEntryId").Value = Nr_journal
                ' Mid keeps at most the first 32 characters of the description.
                RsEstr("Description").Value = Mid(("Incasso da " & Rs("Cliente").Value), 1, 32)
                RsEstr("CrRefType").Value = 27066418
                RsEstr("CrRefId").Value = Nr_journal

                RsEstr.Update()

                ' Riempimento Dettaglio
                Rsdett.AddNew()
                Rsdett("PymtSchedId").Value = Nr_PySc
                Rsdett("InstallmentNo").Value = 1 ' lascio fisso ad 1
                Rsdett("InstallmentType").Value = 5505024
                Rsdett("ClosingType").Value = 6946816
                Rsdett("InstallmentDate").Value = ComboBox1.Text
                Rsdett("OpeningDate").Value = ComboBox1.Text
                Rsdett("CustSuppType").Value = 3211265
                Rsdett("CustSupp").Value = "MP" & Format(Val(Rs("Fornitore").Value), "0000")
                Rsdett("PaymentTerm").Value = 2686982 ' la causale di pagamento
                Rsdett("DebitCreditSign").Value = 4980737
                Rsdett("Amount").Value = Rs("Totale").Value
                Rsdett("Currency").Value = "EUR"
                Rsdett("PayableAmountInBaseCurr").Value = Rs("Totale").Value
                Rsdett("Closed").Value = 0 ' non è ancora stata effettuata la chiusura
                Rsdett("Presentation").Value = 1376260 ' valore fisso
                Rsdett("JournalEntryId").Value = Nr_journal ' numero registrazione prima nota
                Rsdett("DocumentType").Value = 3801088
                Rsdett("ChargesType").Value = 25559040

                Rsdett.Update()

                'inserimento riferimenti 
                Rs_ref.AddNew()
                ' Links the journal entry Nr_journal, as origin, to the schedule Nr_PySc, as
                ' derived document, one link per group.
                Rs_ref("OriginDocType").Value = 27066420
                Rs_ref("OriginDocId").Value = Nr_journal
                Rs_ref("OriginDocSubId").Value = 0
                Rs_ref("OriginDocLine").Value = 0
                Rs_ref("DerivedDocType").Value = 27066422
                Rs_ref("DerivedDocId").Value = Nr_PySc
                Rs_ref("DerivedDocSubId").Value = 0
                Rs_ref("DerivedDocLine").Value = 0
                Rs_ref.Update()

                ' Only the last group's customer survives the loop and is used in the closing
                ' line's note.
                Cliente = Rs("Cliente").Value

                Rs.MoveNext()
            Loop

            RS_Input.AddNew()
            RS_Input("JournalEntryId").Value = Nr_journal
            RS_Input("Line").Value = 1
            RS_Input("AccRsn").Value = "MP"
            RS_Input("PostingDate").Value = ComboBox1.Text ' Data di registrazione 
            RS_Input("AccrualDate").Value = ComboBox1.Text ' Data di registrazione 
            RS_Input("Account").Value = "05500031"
            RS_Input("CustSuppType").Value = 3211264
            RS_Input("DebitCreditSign").Value = 4980736
            RS_Input("Amount").Value = Totale
            RS_Input("Notes").Value = "Incasso da  " & Cliente 'Note
            RS_Input("Nature").Value = 9306112
            RS_Input("Currency").Value = "EUR"
            RS_Input("FiscalAmount").Value = Totale
            RS_Input("ValueDate").Value = ComboBox1.Text
            RS_Input("Posted").Value = 1
            RS_Input("SubId").Value = 2
            RS_Input.Update()

            Rs.Close()
            ' This runs on Db, outside MyConnection's transaction, and removes the posted day so
            ' it drops out of the list refilled at the end.
            Db.Execute("Delete from SeC_Scratch where [User] = '" & Replace(Environment.UserName.ToString, "'", "''") & "' and convert(varchar, Data, 103) = '" & ComboBox1.Text & "'")

            ' The header row ties the document number, the total and the last SubId to the journal
            ' number used by every line above.
            Rs.Open("Select * from " & Db_Udc & ".dbo.MA_JournalEntries where JournalEntryId = 0", MyConnection, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockOptimistic)

            Rs.AddNew()
            Rs("AccTpl").Value = "MP" ' templata MP contenente riferimento a banca
            Rs("PostingDate").Value = ComboBox1.Text ' Data di registrazione 
            Rs("RefNo").Value = Documento
            Rs("DocumentDate").Value = ComboBox1.Text ' data di registrazione
            Rs("DocNo").Value = Documento
            Rs("TotalAmount").Value = Totale
            Rs("JournalEntryId").Value = Nr_journal
            Rs("AccrualDate").Value = ComboBox1.Text
            Rs("Currency").Value = "EUR"
            Rs("ValueDate").Value = ComboBox1.Text
            Rs("LastSubId").Value = Cont_Dettaglio + 2
            Rs.Update()

            ' The counters are written only now, after every row with those numbers has been
            ' added.
            RsConn("LastId").Value = Nr_journal
            RsConn.Update()

            RsConn1("LastId").Value = Nr_PySc
            RsConn1.Update()

            ' The progress dialog is closed before the commit, and the recordsets are closed
            ' before it as well.
            CloseLoading()
            Me.Show()

            Rs.Close()
            RS_Input.Close()
            Rsdett.Close()
            RsEstr.Close()
            RsConn.Close()
            RsConn1.Close()

            MyConnection.CommitTrans()
            MyConnection.Close()

        Catch ex As Exception
            ' Rolls back only the work on MyConnection and ends the progress dialog before
            ' reporting the error.
            If Rs.State = ObjectStateEnum.adStateOpen Then Rs.Close()
            MyConnection.RollbackTrans()
            MyConnection.Close()
            CloseLoading()
            MsgBox(ErrorToString())
            Exit Sub
        End Try

        MsgBox("Elaborazione completata")
        ListView1.Items.Clear()
        ComboBox1.Items.Clear()
        ' The same date query as at load time, so ComboBox1 now lists only the days that are still
        ' unposted.
        Rs.Open("Select convert(varchar, Data, 103) as Data From SeC_Scratch where [User] = '" & Replace(Environment.UserName.ToString, "'", "''") & "' Group By convert(varchar, Data, 103)", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

        Do Until Rs.EOF = True
            ComboBox1.Items.Add(Rs("Data").Value) ' Data di registrazione 
            Rs.MoveNext()
        Loop
        Rs.Close()


    End Sub

End Class
