' Imports payments from an Excel sheet and lists suppliers whose open items for a chosen date do
' not match them. The Excel rows are summed per supplier into SeC_Pagamenti inside one transaction
' that first empties the table. A query then compares those totals with the items on the date held
' in Label2 or MonthCalendar1. The result opens in the shared RSElenco, riempio_elenco fills
' Frmelenco from it, and the dialog is shown.
Imports ADODB
Imports Microsoft.Office.Interop

Public Class Frm_CtrlPartite
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim Percorso As String
        Dim xlsApp As Object
        Dim xlsSheet As Excel.Worksheet
        Dim i As Integer
        Dim Rs_Doc As ADODB.Recordset
        Dim xlsRange As Excel.Range
        Dim Cella As Object

        With OpenFileDialog1
            .FileName = ""
            .DefaultExt = "*.xls*"
            .AddExtension = True
            .Filter = "xls, xlsx files (*.xls, *.xlsx)|*.xls*|All files (*.*)|*.*"
            .Title = "Importazione/Registrazione movimenti contabili"

            .CheckFileExists = False

            .ShowDialog()
            Percorso = .FileName
        End With

        ' FileName is cleared before the dialog opens, so an empty path means the user cancelled.
        If Percorso = "" Then
            MsgBox("Importazione annullata.....", vbInformation, "Importazione delivery Samsung")
            Exit Sub
        End If

        'Apre l'applicazione Excel
        xlsApp = CreateObject("Excel.Application")

        'Apre il workbook
        Try
            xlsApp.Workbooks.Open(Percorso)
        Catch ex As Exception
            xlsApp.Quit()
            MsgBox(ErrorToString())
            Exit Sub
        End Try

        'Inizializza le variabili
        i = 1
        Rs_Doc = New Recordset
        xlsSheet = xlsApp.Worksheets(1)
        xlsRange = xlsSheet.UsedRange
        Cella = xlsRange.Cells(10000, 64).Value
        'Chiede conferma prima di elaborare il file
        If MsgBox("Procedo con l'elaborazione del file " & Percorso & "?", vbQuestion + vbYesNo + vbDefaultButton2, "Importazione delivery Samsung") = vbNo Then
            xlsApp.Quit()
            Exit Sub
        End If
        Try
            Db.BeginTrans()

            ' The delete runs inside the transaction, so a later failure rolls back and restores
            ' the old rows; i receives the affected-record count and is then reset.
            Db.Execute("Delete from SeC_Pagamenti", i)
            i = 1
            Do
                'Legge i dati nella riga successiva e controlla se sono da elaborare
                i = i + 1
                Cella = xlsRange.Cells(i, 1).Value
                If Cella = Nothing Then Exit Do
                ' Only negative amounts in column 8 count. A non-numeric value makes CDbl throw,
                ' which rolls back the whole import.
                If CDbl(xlsRange.Cells(i, 8).Value) < 0 Then
                    ' Apostrophes are doubled so a supplier value containing one does not break
                    ' the SQL literal.
                    Rs_Doc.Open("Select * from SeC_Pagamenti where Fornitore = '" & Replace(CStr(xlsRange.Cells(i, 12).Value), "'", "''") & "'", Db, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockOptimistic)
                    ' With no row yet for the supplier, one is added with Importo 0 so amounts can
                    ' accumulate. For example, rows of -10 and -5.5 for the same supplier give
                    ' Importo 15.5.
                    If Rs_Doc.EOF Then
                        Rs_Doc.AddNew()
                        Rs_Doc.Fields("Fornitore").Value = xlsRange.Cells(i, 12).Value
                        Rs_Doc.Fields("Id").Value = 0
                        Rs_Doc.Fields("Importo").Value = 0
                    End If
                    Rs_Doc.Fields("Importo").Value += (CDbl(xlsRange.Cells(i, 8).Value) * -1)
                    Rs_Doc.Update()
                    Rs_Doc.Close()
                End If
            Loop
            Db.CommitTrans()
        Catch ex As Exception
            Db.RollbackTrans()
            xlsApp.Quit()
            MsgBox(ErrorToString())
            Exit Sub
        End Try

        xlsApp.Workbooks.Close()
        xlsApp.Quit()
        ' Label2 is filled when the calendar date changes; if its text is not a valid date, the
        ' calendar's selection start is used.
        Dim DataSel As Date = If(IsDate(Label2.Text), DateValue(Label2.Text), MonthCalendar1.SelectionStart.Date)
        Dim DataCtr As String
        Dim Qry As String

        ' This builds a SQL Server CONVERT with style 102 for midnight of the chosen day, to match
        ' OpeningDate exactly.
        DataCtr = "CONVERT(DATETIME, '" & Format(DataSel, "yyyy-MM-dd") & " 00:00:00', 102)"

        ' The two halves differ only in InstallmentType. The supplier id is the last four
        ' characters of CustSupp cast to Int, and it is matched to SeC_Pagamenti through
        ' SupplierMail. Rows are kept only when both totals, rounded to two decimals, differ; for
        ' example, 100.004 against 100 is dropped.
        Qry = "Select A.CustSupp, D.CompanyName, SupplierMail, Cast(Amount as Dec(15,2)) as Partita, IsNull(Importo, 0) as Incasso from " & vbCrLf &
                "(Select CustSupp, Sum(Amount) as Amount from PBM_Net.dbo.MA_PyblsRcvblsDetails where InstallmentType = 5505024 and CustSupp Like 'MP%' and OpeningDate = " & DataCtr & " Group By CustSupp) as A " & vbCrLf &
                "Left Join SeC_Suppliers as B on Cast(Right(A.CustSupp,4) as Int) = B.SupplierId" & vbCrLf &
                "Left Join SeC_Pagamenti as C on B.SupplierMail = C.Fornitore" & vbCrLf &
                "Left Join PBM_Net.dbo.MA_CustSupp as D on A.CustSupp = D.CustSupp" & vbCrLf &
                "where Cast(Amount as Dec(15,2)) <> Cast(IsNull(Importo,0) as Dec(15,2))" & vbCrLf &
                "Union All" & vbCrLf &
                "Select A.CustSupp, D.CompanyName, SupplierMail, Cast(Amount as Dec(15,2)) as Partita, IsNull(Importo, 0) as Incasso from " & vbCrLf &
                "(Select CustSupp, Sum(Amount) as Amount from PBM_Net.dbo.MA_PyblsRcvblsDetails where InstallmentType = 5505025 and CustSupp Like 'MP%' and OpeningDate = " & DataCtr & " Group By CustSupp) as A " & vbCrLf &
                "Left Join SeC_Suppliers as B on Cast(Right(A.CustSupp,4) as Int) = B.SupplierId" & vbCrLf &
                "Left Join SeC_Pagamenti as C on B.SupplierMail = C.Fornitore" & vbCrLf &
                "Left Join PBM_Net.dbo.MA_CustSupp as D on A.CustSupp = D.CustSupp" & vbCrLf &
                "where Cast(Amount as Dec(15,2)) <> Cast(IsNull(Importo,0) as Dec(15,2))"

        ' A one-line copy of the query is kept in QryElenco.
        QryElenco = Replace(Qry, vbCrLf, " ")

        ' A static, read-only cursor is opened on RSElenco before riempio_elenco reads from it.
        RSElenco.Open(Qry, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        riempio_elenco(Frmelenco, "", Frmelenco.ListView1, "Partite che non quadrano......", 1000, 1000, False, Nothing, 0, False)

        Frmelenco.ShowDialog()

        ' RSElenco is closed only after the modal list is dismissed.
        RSElenco.Close()


    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub MonthCalendar1_DateChanged(sender As Object, e As DateRangeEventArgs) Handles MonthCalendar1.DateChanged
        Label2.Text = e.Start
    End Sub
End Class
