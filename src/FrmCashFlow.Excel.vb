' Exports the cash-flow grids to a new Excel workbook through late-bound COM automation,
' rebuilding the totals as live formulas. The click handler copies Grd1 with a fixed five-row
' shift, so grid row r lands on sheet row r+5, then Grd2's eight extra-entry rows below it.
' RigheGrd1 moves every block after the second section down. Sede picks the header text and one of
' two formula and formatting blocks, and SalvaExcel decides whether the workbook is shown or saved
' and closed. Formulas use FormulaLocal with the Italian Somma (SUM) and relative row/column
' offsets.
Imports Microsoft.Office.Interop.Excel

Partial Public Class FrmCashFlow
    Inherits System.Windows.Forms.Form

    Private Sub CmdExcel_Click(sender As System.Object, e As System.EventArgs) Handles CmdExcel.Click
        Dim Colonna As Integer
        Dim Riga As Integer
        '**************************'
        Dim ExcApp
        ' ExcApp and the objects below are untyped, so every member call is resolved at run time
        ' against the Excel COM object.
        ExcApp = CreateObject("Excel.Application")
        ' With alerts off, Excel asks no questions, including the overwrite prompt at SaveAs.
        ExcApp.DisplayAlerts = False
        '**************************'
        Dim ExcBook
        Dim misValue As Object = System.Reflection.Missing.Value
        ExcBook = ExcApp.Workbooks.Add(misValue)
        Dim ExcSheet
        ExcSheet = ExcBook.Sheets(1)
        ExcSheet.Name = "CashFlow"
        With ExcSheet
            ' ToUpper makes the test case-insensitive; any other value takes the second header and
            ' the Else branch further down.
            If Sede.ToUpper = "MILANO" Then
                .Cells(1, 1) = "Esempio Nord Srl"
                .Cells(2, 1) = "MILANO"
            Else
                .Cells(1, 1) = "CONSORZIO ESEMPIO SUD"
                .Cells(2, 1) = "CAGLIARI"
            End If
            ' Grid row 0 becomes sheet row 5, and grid column c becomes sheet column c+1 because
            ' Excel counts from 1.
            For Colonna = 0 To Grd1.ColCount - 1
                .Cells(5, Colonna + 1) = Grd1.Cell(0, Colonna).Text
            Next
            ' Section labels follow the same +5 shift: grid row 1 to sheet row 6, 28+R to 33+R,
            ' 35+R to 40+R.
            .Cells(6, 1) = Grd1.Cell(1, 0).Text
            'Riga 33
            .Cells(33 + RigheGrd1, 1) = Grd1.Cell(28 + RigheGrd1, 0).Text
            'Riga 40
            .Cells(40 + RigheGrd1, 1) = Grd1.Cell(35 + RigheGrd1, 0).Text
            ' Grid rows 2 to 11 go to sheet rows 7 to 16; labels stay text, other cells go through
            ' CDbl so formulas can sum them, and empty cells stay blank.
            For Riga = 2 To 11 'Righe
                For Colonna = 0 To Grd1.ColCount - 1   'Colonne 
                    If Colonna = 0 Then
                        .Cells(Riga + 5, Colonna + 1) = Grd1.Cell(Riga, Colonna).Text
                    Else
                        If Grd1.Cell(Riga, Colonna).Text <> "" Then
                            .Cells(Riga + 5, Colonna + 1) = CDbl(Grd1.Cell(Riga, Colonna).Text)
                        End If
                    End If
                Next
            Next
            'Riga 12
            .Cells(17, 1) = Grd1.Cell(12, 0).Text
            ' Grid rows 13 to 25+RigheGrd1 go to sheet rows 18 to 30+RigheGrd1; with RigheGrd1 = 3
            ' that is 13..28 to 18..33.
            For Riga = 13 To 25 + RigheGrd1 'Righe
                For Colonna = 0 To Grd1.ColCount - 1   'Colonne 
                    If Colonna = 0 Then
                        .Cells(Riga + 5, Colonna + 1) = Grd1.Cell(Riga, Colonna).Text
                    Else
                        If Grd1.Cell(Riga, Colonna).Text <> "" Then
                            .Cells(Riga + 5, Colonna + 1) = CDbl(Grd1.Cell(Riga, Colonna).Text)
                        End If
                    End If
                Next
            Next
            'Riga 26
            .Cells(31 + RigheGrd1, 1) = Grd1.Cell(26 + RigheGrd1, 0).Text
            ' Grid rows 30+R to 34+R go to sheet rows 35+R to 39+R.
            For Riga = 30 + RigheGrd1 To 34 + RigheGrd1 'Righe
                For Colonna = 0 To Grd1.ColCount - 1   'Colonne 
                    If Colonna = 0 Then
                        .Cells(Riga + 5, Colonna + 1) = Grd1.Cell(Riga, Colonna).Text
                    Else
                        If Grd1.Cell(Riga, Colonna).Text <> "" Then
                            .Cells(Riga + 5, Colonna + 1) = CDbl(Grd1.Cell(Riga, Colonna).Text)
                        End If
                    End If
                Next
            Next
            'Riga 37
            .Cells(42 + RigheGrd1, 1) = Grd1.Cell(37 + RigheGrd1, 0).Text
            ' Row 42+R gets row 40+R plus a running total of row 54+R from column A to this
            ' column, because c = Colonna-1 always reaches back to A; for Colonna 4 and R = 0, D42
            ' = D40 + Somma(A54:D54).
            For Colonna = 2 To Grd1.ColCount - 1   'Colonne
                Dim c As Integer
                c = Colonna - 1
                If Colonna = 0 Then
                Else
                    .Cells(42 + RigheGrd1, Colonna).FormulaLocal = "=+R[-2]C+Somma(R[+12]C[-" & c & "]:R[+12]C)"
                End If
            Next
            ' Grd2 rows 1 to 8 go to sheet rows 45+R to 52+R, with the same text and number rule;
            ' Grd2 row 0 is not copied.
            For Riga = 1 To 8 'Righe Extra
                For Colonna = 0 To Grd2.ColCount - 1   'Colonne 
                    If Colonna = 0 Then
                        .Cells(Riga + 44 + RigheGrd1, Colonna + 1) = Grd2.Cell(Riga, Colonna).Text
                    Else
                        If Grd2.Cell(Riga, Colonna).Text <> "" Then
                            .Cells(Riga + 44 + RigheGrd1, Colonna + 1) = CDbl(Grd2.Cell(Riga, Colonna).Text)
                        End If
                    End If
                Next
            Next
            .Range("A1:Z40").Font.Color = Color.Black
            .Cells(54 + RigheGrd1, 1) = "Totale scritture extra"
            If Sede.ToUpper = "MILANO" Then
                ' Sheet columns 2..ColCount hold grid columns 1..ColCount-1. Offsets here are
                ' fixed, so they match the copied blocks when RigheGrd1 is 0: row 6 sums 7-16, row
                ' 17 sums 18-30, and row 31 adds both.
                For Colonna = 2 To Grd1.ColCount
                    .Cells(6, Colonna).FormulaLocal = "=Somma(R[+1]C:R[+10]C)"
                    .Cells(17, Colonna).FormulaLocal = "=Somma(R[+1]C:R[+13]C)"
                    .Cells(31 + RigheGrd1, Colonna).FormulaLocal = "=Somma(R[-24]C:R[-15]C)+Somma(R[-13]C:R[-1]C)"
                    .Cells(40 + RigheGrd1, Colonna).FormulaLocal = "=Somma(R[-3]C:R[-2]C)"
                    .Cells(54 + RigheGrd1, Colonna).FormulaLocal = "=Somma(R[-9]C:R[-2]C)"
                Next
                ' Running balance: column B copies row 31+R, and each later column adds its own
                ' row 31+R to its left neighbour, e.g. D33 = C33 + D31.
                .Cells(33 + RigheGrd1, 2).FormulaLocal = "=+R[-2]C"
                For Colonna = 3 To Grd1.ColCount
                    .Cells(33 + RigheGrd1, Colonna).FormulaLocal = "=+RC[-1]+R[-2]C"
                Next
                ' Colonna is used as a row index here. The last column gets the sum of columns B
                ' to ColCount-1, overwriting the column totals set above; with ColCount 14, column
                ' N gets Somma(B:M).
                For Colonna = 6 To 31 + RigheGrd1
                    .Cells(Colonna, Grd1.ColCount).FormulaLocal = "=Somma(RC[-" & Grd1.ColCount - 2 & "]:RC[-1])"
                Next
                ' This replaces the running-balance formula that the loop above placed in the last
                ' column.
                .Cells(33 + RigheGrd1, Grd1.ColCount).FormulaLocal = "=Somma(RC[-" & Grd1.ColCount - 2 & "]:RC[-1])"
                For Colonna = 45 + RigheGrd1 To 52 + RigheGrd1 'Righe Extra
                    .Cells(Colonna, Grd1.ColCount).FormulaLocal = "=Somma(RC[-" & Grd1.ColCount - 2 & "]:RC[-1])"
                Next
                .Cells(54 + RigheGrd1, Grd1.ColCount).FormulaLocal = "=Somma(RC[-" & Grd1.ColCount - 2 & "]:RC[-1])"
                ' Only these ranges stay editable after Protect; every other cell keeps Excel's
                ' default locked state.
                .Range("B7:Y15").Locked = False
                .Range("B18:Y30").Locked = False
                .Range("B45:Y52").Locked = False
                ' These addresses are fixed and fit the layout when RigheGrd1 is 0, for example
                ' the total on row 31 and the extras total on row 54.
                .Range("A1:A2").BorderAround(1)
                .Range("A5:Z5").BorderAround(1)
                .Range("A5:A31").BorderAround(1)
                .Range("A16:Z16").Borders(XlBordersIndex.xlEdgeBottom).LineStyle = 1
                .Range("A30:Z30").Borders(XlBordersIndex.xlEdgeBottom).LineStyle = 1
                .Range("A31:Z31").Borders(XlBordersIndex.xlEdgeBottom).LineStyle = 1
                .Range("A1:A1").ColumnWidth = 30
                .Range("B1:Z1").ColumnWidth = 15
                .Range("A6:A6").Font.Bold = True
                .Range("A17:A17").Font.Bold = True
                .Range("A31:A31").Font.Bold = True
                .Range("A31:A31").HorizontalAlignment = 4
                .Range("B5:Z5").HorizontalAlignment = XlHAlign.xlHAlignCenter
                .Range("A6:Z6").Interior.Color = RGB(250, 250, 141)
                .Range("A17:Z17").Interior.Color = RGB(250, 250, 141)
                .Range("A31:Z31").Interior.Color = Color.LightGray
                .Range("A38:Z38").Interior.Color = Color.LightCyan
                .Range("A40:Z40").Interior.Color = Color.LightCyan
                .Range("A54:Z54").Interior.Color = Color.LightGray
                ' Negatives show in parentheses with one decimal.
                .Range("B6:Z100").NumberFormat = "#,##0.0;(#,##0.0)"
                ' This must follow NumberFormat, since it reddens cells whose displayed text
                ' contains "("; it scans columns A to AN, so labels in column A with a parenthesis
                ' turn red too.
                For Colonna = 1 To 40
                    For Riga = 1 To 52 + RigheGrd1
                        If ExcSheet.Cells(Riga, Colonna).Text.ToString.Contains("(") Then
                            .Cells(Riga, Colonna).Font.Color = Color.Red
                        End If
                    Next
                Next
            Else
                ' These offsets include RigheGrd1; with R = 10, row 41 sums rows 7-16 (R[-34] to
                ' R[-25]) plus rows 18-40 (R[-23] to R[-1]).
                For Colonna = 2 To Grd1.ColCount
                    .Cells(6, Colonna).FormulaLocal = "=Somma(R[+1]C:R[+10]C)"
                    .Cells(17, Colonna).FormulaLocal = "=Somma(R[+1]C:R[+" & 13 + RigheGrd1 & "]C)"
                    .Cells(31 + RigheGrd1, Colonna).FormulaLocal = "=Somma(R[-" & 24 + RigheGrd1 & "]C:R[-" & 15 + RigheGrd1 & "]C)+Somma(R[-" & 13 + RigheGrd1 & "]C:R[-1]C)"
                    .Cells(40 + RigheGrd1, Colonna).FormulaLocal = "=Somma(R[-3]C:R[-2]C)"
                    .Cells(54 + RigheGrd1, Colonna).FormulaLocal = "=Somma(R[-9]C:R[-2]C)"
                Next
                .Cells(33 + RigheGrd1, 2).FormulaLocal = "=+R[-2]C"
                For Colonna = 3 To Grd1.ColCount
                    .Cells(33 + RigheGrd1, Colonna).FormulaLocal = "=+RC[-1]+R[-2]C"
                Next
                For Colonna = 6 To 31 + RigheGrd1
                    .Cells(Colonna, Grd1.ColCount).FormulaLocal = "=Somma(RC[-" & Grd1.ColCount - 2 & "]:RC[-1])"
                Next
                ' The progressive flow ends the year at the December figure, as in the grid.
                .Cells(33 + RigheGrd1, Grd1.ColCount).FormulaLocal = "=+RC[-1]"
                For Colonna = 45 + RigheGrd1 To 52 + RigheGrd1 'Righe Extra
                    .Cells(Colonna, Grd1.ColCount).FormulaLocal = "=Somma(RC[-" & Grd1.ColCount - 2 & "]:RC[-1])"
                Next
                .Cells(54 + RigheGrd1, Grd1.ColCount).FormulaLocal = "=Somma(RC[-" & Grd1.ColCount - 2 & "]:RC[-1])"
                ' These fixed addresses fit RigheGrd1 = 10: B55:Y62 holds the extras rows 45+10 to
                ' 52+10, row 41 holds the total and row 64 the extras total.
                .Range("B7:Y15").Locked = False
                .Range("B18:Y40").Locked = False
                .Range("B55:Y62").Locked = False
                .Range("A1:A2").BorderAround(1)
                .Range("A5:Z5").BorderAround(1)
                .Range("A5:A40").BorderAround(1)
                .Range("A16:Z16").Borders(XlBordersIndex.xlEdgeBottom).LineStyle = 1
                .Range("A41:Z41").Borders(XlBordersIndex.xlEdgeBottom).LineStyle = 1
                .Range("A1:A1").ColumnWidth = 30
                .Range("B1:Z1").ColumnWidth = 15
                .Range("A6:A6").Font.Bold = True
                .Range("A17:A17").Font.Bold = True
                .Range("A41:A41").Font.Bold = True
                .Range("A41:A41").HorizontalAlignment = 4
                .Range("B5:Z5").HorizontalAlignment = XlHAlign.xlHAlignCenter
                .Range("A6:Z6").Interior.Color = RGB(250, 250, 141)
                .Range("A17:Z17").Interior.Color = RGB(250, 250, 141)
                .Range("A41:Z41").Interior.Color = Color.LightGray
                .Range("A48:Z48").Interior.Color = Color.LightCyan
                .Range("A50:Z50").Interior.Color = Color.LightCyan
                .Range("A64:Z64").Interior.Color = Color.LightGray
                .Range("B6:Z100").NumberFormat = "#,##0.0;(#,##0.0)"
                ' Starting at column 2 leaves the column A labels black in this branch.
                For Colonna = 2 To 40
                    For Riga = 1 To 52 + RigheGrd1
                        If ExcSheet.Cells(Riga, Colonna).Text.ToString.Contains("(") Then
                            .Cells(Riga, Colonna).Font.Color = Color.Red
                        End If
                    Next
                Next
            End If
            ' Protect without a password locks every cell not unlocked above.
            .Protect()
        End With
        'SALVA EXCEL
        If SalvaExcel = 0 Then
            ' Excel stays open and visible and the user takes over the workbook; no objects are
            ' released on this path.
            ExcApp.Visible = True
        Else
            ' The user's documents folder, where any user may write (the drive root needs an
            ' administrator).
            Dim FileExcel As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "vbexcel.xlsx")
            ' SaveAs on the sheet saves the whole workbook; with alerts off, an existing file of
            ' that name is replaced without asking.
            ExcSheet.SaveAs(FileExcel)
            ExcBook.Close()
            ExcApp.Quit()
            ' Each COM object is passed to ReleaseObject only after Close and Quit.
            ReleaseObject(ExcApp)
            ReleaseObject(ExcBook)
            ReleaseObject(ExcSheet)
            MsgBox("Excel file created , you can find the file " & FileExcel)
        End If
        ' The local reference is cleared on both paths.
        ExcApp = Nothing
    End Sub

End Class
