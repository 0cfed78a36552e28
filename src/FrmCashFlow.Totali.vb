' Computes the row, subtotal, grand and running totals of the cash-flow grids Grd1 and Grd2,
' handles sorting of ListView1 and a few form commands. CalcolaTotali reads cell text, treats
' blank Grd1 cells as zero, and writes every total back through Formatta, which also colours the
' cell. Row totals are computed before column totals, so the total column's subtotals and Grd2's
' total row include them. ColonneCF24 switches between a 13-column layout and a 27-column layout.
' Grd2 edits go through the modal FrmInputGrd2 and then Grd2_AfterEdit.
Imports ADODB

Partial Public Class FrmCashFlow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' When True, CalcolaTotali uses 27 columns instead of 13, and Grd2 double-click accepts
    ''' columns up to 24.
    ''' </summary>
    Private ColonneCF24 As Boolean

    ''' <summary>
    ''' Releases a COM reference with Marshal.ReleaseComObject, swallows any exception from it, and
    ''' forces a garbage collection in every case.
    ''' </summary>
    Private Sub ReleaseObject(ByVal obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
        End Try
    End Sub


    ''' <summary>
    ''' Sorts ListView1 on the clicked column using the current Sorting direction, with a comparer
    ''' type picked from the column's ADO data type.
    ''' </summary>
    Private Sub ListView1_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView1.ColumnClick
        Dim Colonna As Integer

        ListView1.Visible = False

        ' A data type not listed below assigns no sorter, so the item order stays as it is.
        Select Case tipoColonnaListView(e.Column)
            Case DataTypeEnum.adSmallInt, DataTypeEnum.adInteger, DataTypeEnum.adSingle, DataTypeEnum.adDouble, DataTypeEnum.adCurrency, DataTypeEnum.adTinyInt, DataTypeEnum.adUnsignedTinyInt, DataTypeEnum.adNumeric 'CLvwSorter.colType.Number
                ListView1.ListViewItemSorter = New CLvwSorter(e.Column, CLvwSorter.colType.Number, ListView1.Sorting)
            Case DataTypeEnum.adBoolean, DataTypeEnum.adVarChar, DataTypeEnum.adVarWChar, DataTypeEnum.adLongVarWChar 'CLvwSorter.colType.Text
                ListView1.ListViewItemSorter = New CLvwSorter(e.Column, CLvwSorter.colType.Text, ListView1.Sorting)
            Case DataTypeEnum.adDate, DataTypeEnum.adDBDate, DataTypeEnum.adDBTimeStamp 'CLvwSorter.colType.Data
                ListView1.ListViewItemSorter = New CLvwSorter(e.Column, CLvwSorter.colType.Data, ListView1.Sorting)
        End Select

        ' The clicked header gets image 14 for descending and 15 otherwise, and every other header
        ' loses its image.
        If ListView1.Sorting = SortOrder.Descending Then
            ListView1.Columns(e.Column).ImageIndex = 14
        Else
            ListView1.Columns(e.Column).ImageIndex = 15
        End If

        For Colonna = 0 To ListView1.Columns.Count - 1
            If Colonna <> e.Column Then
                ListView1.Columns(Colonna).ImageIndex = -1
            End If
        Next

        ' Colora_ListView runs after the sort, so it sees the new item order.
        Colora_ListView(ListView1)
        ' Disable the ColumnHeader sorter
        ListView1.ListViewItemSorter = Nothing
        ListView1.Visible = True
        ' Moving down and back up leaves the selection where it was.
        SendKeys.Send("{DOWN}")
        SendKeys.Send("{UP}")

    End Sub

    ''' <summary>
    ''' Row totals go in column ColonneCF - Offset; rows 1 and 12 take the column subtotals of rows
    ''' 2-11 and 13 onward; row 26 + RigheGrd1 holds grand totals and row 28 + RigheGrd1 running
    ''' totals.
    ''' </summary>
    Private Sub CalcolaTotali()
        Dim Colonna, Riga As Integer


        ColonneCF = 13
        Dim TotRiga25 As Double
        Dim TotRiga28 As Double
        Dim TotRiga29 As Double

        Dim TotColonna As Double
        Dim TotColonna3 As Double
        Dim TotColonna14 As Double


        Dim Offset As Integer

        ' Example: in 24-column mode columns 1-24 add up into column 25, and column 27 is column
        ' 25 plus column 26; otherwise columns 1-12 add up into column 13.
        If ColonneCF24 Then
            Offset = 2
            ColonneCF = 27
        End If

        For Riga = 2 To 25 + RigheGrd1
            TotRiga28 = 0

            ' Row 12 is a subtotal row, filled in by the column loop below, so it gets no row
            ' total here.
            If Riga <> 12 Then

                For Colonna = 1 To ColonneCF - Offset - 1
                    If Grd1.Cell(Riga, Colonna).Text <> "" Then TotRiga28 = TotRiga28 + CDbl(Grd1.Cell(Riga, Colonna).Text)
                Next

                Grd1.Cell(Riga, ColonneCF - Offset).Text = Formatta(Grd1, TotRiga28, Riga, ColonneCF - Offset)

                If ColonneCF24 Then
                    If Grd1.Cell(Riga, ColonneCF - 1).Text <> "" Then
                        TotRiga29 = Grd1.Cell(Riga, ColonneCF - 1).Text
                    Else
                        TotRiga29 = 0
                    End If
                    Grd1.Cell(Riga, ColonneCF).Text = Formatta(Grd1, TotRiga28 + TotRiga29, Riga, ColonneCF)
                End If
            End If
        Next

        ' The row totals of the extras come first, so that their total row adds them up too.
        For Riga = 1 To 8
            TotRiga25 = 0
            For Colonna = 1 To ColonneCF - Offset - 1
                ' Blank Grd2 cells are filled with 0, so the Grd2 total row below always finds
                ' text to add.
                If Grd2.Cell(Riga, Colonna).Text = "" Then Grd2.Cell(Riga, Colonna).Text = 0
                TotRiga25 = TotRiga25 + CDbl(Grd2.Cell(Riga, Colonna).Text)
            Next
            Grd2.Cell(Riga, ColonneCF - Offset).Text = Formatta(Grd2, TotRiga25, Riga, ColonneCF - Offset)
        Next

        ' The Grd1 rows added here already hold the row totals, so the total column gets its
        ' subtotals and grand total the same way as the month columns.
        For Colonna = 1 To ColonneCF
            TotColonna = 0
            TotColonna3 = 0
            TotColonna14 = 0
            For Riga = 2 To 11
                If Grd1.Cell(Riga, Colonna).Text <> "" Then
                    TotColonna = TotColonna + CDbl(Grd1.Cell(Riga, Colonna).Text)
                    TotColonna3 = TotColonna3 + CDbl(Grd1.Cell(Riga, Colonna).Text)
                End If
            Next

            For Riga = 13 To 25 + RigheGrd1
                If Grd1.Cell(Riga, Colonna).Text <> "" Then
                    TotColonna = TotColonna + CDbl(Grd1.Cell(Riga, Colonna).Text)
                    TotColonna14 = TotColonna14 + CDbl(Grd1.Cell(Riga, Colonna).Text)
                End If
            Next

            ' The total column gets no grand total, so the running-total loop finds it empty and
            ' carries over it.
            If Colonna <> ColonneCF - Offset Then
                Grd1.Cell(26 + RigheGrd1, Colonna).Text = Formatta(Grd1, TotColonna, 26 + RigheGrd1, Colonna)
            End If
            Grd1.Cell(1, Colonna).Text = Formatta(Grd1, TotColonna3, 1, Colonna)
            Grd1.Cell(12, Colonna).Text = Formatta(Grd1, TotColonna14, 12, Colonna)

            'Totale saldi banche
            TotRiga25 = 0
            For Riga = 1 To 8
                If Grd2.Cell(Riga, Colonna).Text <> "" Then TotRiga25 = TotRiga25 + CDbl(Grd2.Cell(Riga, Colonna).Text)
            Next
            Grd2.Cell(9, Colonna).Text = Formatta(Grd2, TotRiga25, 9, Colonna)
        Next


        ' Row 28 + RigheGrd1 is a running total across columns. For example, grand totals of 100,
        ' -40 and 0 give 100, 60 and 60. The last column holds the total of the others, so there
        ' the running total only carries on.
        Grd1.Cell(28 + RigheGrd1, 1).Text = Formatta(Grd1, CDbl(Grd1.Cell(26 + RigheGrd1, 1).Text), 28 + RigheGrd1, 1)
        For Colonna = 2 To ModVariabili.ColonneCF
            If Grd1.Cell(26 + RigheGrd1, Colonna).Text <> "" And Colonna <> ModVariabili.ColonneCF Then
                Grd1.Cell(28 + RigheGrd1, Colonna).Text = Formatta(Grd1, CDbl(Grd1.Cell(28 + RigheGrd1, Colonna - 1).Text) + CDbl(Grd1.Cell(26 + RigheGrd1, Colonna).Text), 28 + RigheGrd1, Colonna)
            Else
                Grd1.Cell(28 + RigheGrd1, Colonna).Text = Formatta(Grd1, CDbl(Grd1.Cell(28 + RigheGrd1, Colonna - 1).Text), 28 + RigheGrd1, Colonna)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Formats with one decimal when CheckBox2 is checked and with none otherwise, and shows
    ''' negatives in parentheses in red. Example: -1234.4 gives (1,234) unchecked and (1,234.4)
    ''' checked.
    ''' </summary>
    Private Function Formatta(ByVal Grd As Object, ByVal Numero As Double, ByVal Riga As Integer, ByVal Colonna As Integer) As String
        Dim Formato As String
        Dim Numero1 As Double

        Numero1 = Numero

        Grd.Cell(Riga, Colonna).ForeColor = Color.Black

        'Legenda sul formato del campo numerico
        If CheckBox2.Checked = True Then
            Formato = Format(Numero1, "#,##0.0;(#,##0.0)")
        Else
            Formato = Format(Numero1, "#,##0;(#,##0)")
        End If

        If Numero1 < 0 Then
            Grd.Cell(Riga, Colonna).ForeColor = Color.Red
        Else
            Grd.Cell(Riga, Colonna).ForeColor = Color.Black
        End If

        Formatta = Formato
    End Function

    ''' <summary>
    ''' Unlike Formatta, this divides by 1000 when CheckBox2 is checked. Example: 1234567 checked
    ''' becomes 1234.567 and is shown as 1,234.6.
    ''' </summary>
    Private Function FormattaX(ByVal Grd As Object, ByVal Numero As Double, ByVal Riga As Integer, ByVal Colonna As Integer) As String
        Dim Formato As String
        Dim Numero1 As Double

        Numero1 = Numero

        Grd.Cell(Riga, Colonna).ForeColor = Color.Black

        'Legenda sul formato del campo numerico
        If CheckBox2.Checked Then
            Numero1 = Numero1 / 1000
        End If

        If CheckBox2.Checked Then
            Formato = Format(Numero1, "#,##0.0;(#,##0.0)")
        Else
            Formato = Format(Numero1, "#,##0;(#,##0)")
        End If


        If Numero1 < 0 Then
            Grd.Cell(Riga, Colonna).ForeColor = Color.Red
        Else
            Grd.Cell(Riga, Colonna).ForeColor = Color.Black
        End If

        FormattaX = Formato
    End Function


    ''' <summary>
    ''' Reads one Fixdate row from XX_SaldiBancaMese into Label4, then resets PFile and ComboBox6
    ''' and closes the form. RSElenco must be closed on entry, and it is closed again here. With no
    ''' rows, Label4 keeps its text.
    ''' </summary>
    Private Sub CmdFine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdFine.Click
        ComboBox6.Enabled = False
        RSElenco.Open("Select Top 1 Fixdate FROM XX_SaldiBancaMese", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If Not RSElenco.EOF Then
            Label4.Text = RSElenco.Fields(0).Value
        End If
        RSElenco.Close()
        PFile = "XX_"
        ComboBox6.Items.Clear()
        Me.Close()
    End Sub


    ''' <summary>
    ''' Goes back to the GroupBox1 panel and hides GroupBox2 and GroupBox4.
    ''' </summary>
    Private Sub CmdRinuncia_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRinuncia.Click
        GroupBox2.Visible = False
        GroupBox1.Visible = True
        GroupBox4.Visible = False
    End Sub



    Private Sub Grd2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Grd2.DoubleClick
        ' An extra entry (description or a month of rows 1-8) is typed in FrmInputGrd2, then taken as
        ' an edit of the cell.
        If Not Grd2.Editable Or Grd2.CurrentRowIndex < 1 Or Grd2.CurrentRowIndex > 8 Then Exit Sub
        ' The column bound lets through column 0 and the month columns, 1-12 or 1-24, and leaves
        ' out the total columns.
        If Grd2.CurrentColIndex < 0 Or Grd2.CurrentColIndex >= If(ColonneCF24, 25, 13) Then Exit Sub
        ' These shared fields hold the target cell while the modal dialog is open.
        Grd2_Riga = Grd2.CurrentRowIndex
        Grd2_Colonna = Grd2.CurrentColIndex
        Dim Prima As String = Grd2.Cell(Grd2_Riga, Grd2_Colonna).Text
        FrmInputGrd2.TextBox1.Text = Prima
        FrmInputGrd2.ShowDialog()
        ' Grd2_AfterEdit runs only when the dialog changed the cell's text, so cancelling or
        ' retyping the same value triggers nothing.
        If Grd2.Cell(Grd2_Riga, Grd2_Colonna).Text <> Prima Then Grd2_AfterEdit(Grd2, New BaiqiSoft.GridControl.CellEventArgs(Grd2_Riga, Grd2_Colonna))
    End Sub
End Class
