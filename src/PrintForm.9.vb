Imports System.Drawing.Printing

Partial Public Class PrintForm
    Inherits System.Windows.Forms.Form

    ' Title of the TipoStampa 3 list, set on its first page.
    Private TitoloElenco As String

    ''' <summary>
    ''' TipoStampa 3, the "Stampa tutto" of FrmAcconti and FrmRegFineMese: the list the form shows,
    ''' that is the rows of QryElenco (opened in RS by QuerySet), one line per row and one column per
    ''' field, headed by the field names as the list is. The column widths are measured on the first
    ''' page over all the rows, so every page has the same columns; when they do not fit the sheet
    ''' they are narrowed in proportion and Stampa cuts the texts.
    ''' </summary>
    Private Sub StampaElencoAcconti(ByVal e As PrintPageEventArgs)
        Dim hdc As IntPtr
        Dim margin As MarginInfo
        Dim k As Integer
        Dim NCol As Integer
        Dim LineLen As Integer
        Dim zebra As Integer = 0

        _currentPage += 1

        hdc = e.Graphics.GetHdc()
        Try
            margin = New MarginInfo(hdc.ToInt32())
        Finally
            e.Graphics.ReleaseHdc(hdc)
        End Try
        ' Hundredths of an inch, as the other lists: the landscape A4 sheet is 1169 x 827.
        CentesimiDiPollice(e.Graphics)
        e.Graphics.TranslateTransform(-margin.Left, -margin.Top)

        NCol = Math.Min(RS.Fields.Count, 50)
        Dim _FontBold As New System.Drawing.Font("Arial", 10, System.Drawing.FontStyle.Bold, GraphicsUnit.World)
        _Font = New System.Drawing.Font("Arial", 10, GraphicsUnit.World)

        If Iniz Then
            ' First page of the pass: title and column widths, then back to the first row.
            If InStr(1, QryElenco, "RegFineMese", CompareMethod.Text) > 0 Then
                TitoloElenco = "ELENCO REGISTRAZIONI PREVISIONALI DI FINE MESE"
            Else
                TitoloElenco = "ELENCO ACCONTI"
            End If
            For k = 1 To NCol
                LCol(k) = CInt(e.Graphics.MeasureString(RS.Fields(k - 1).Name, _FontBold).Width) + 15
            Next
            If Not RS.EOF Then
                If Not IsDBNull(RS.Fields(0).Value) Then TitoloElenco = TitoloElenco & " - AZIENDA " & Trim(RS.Fields(0).Value)
                Do Until RS.EOF
                    For k = 1 To NCol
                        LCol(k) = Math.Max(LCol(k), CInt(e.Graphics.MeasureString(TestoElenco(RS.Fields(k - 1)), _Font).Width) + 15)
                    Next
                    RS.MoveNext()
                Loop
                RS.MoveFirst()
            End If
            LineLen = 0
            For k = 1 To NCol
                LCol(k) = Math.Min(LCol(k), 300)
                LineLen = LineLen + LCol(k)
            Next
            ' The table runs from x 50 to 1120 at most.
            If LineLen > 1070 Then
                For k = 1 To NCol
                    LCol(k) = CInt(Int(LCol(k) * 1070 / LineLen))
                Next
            End If
            Iniz = False
        End If
        LineLen = 0
        For k = 1 To NCol
            LineLen = LineLen + LCol(k)
        Next

        _Font = New System.Drawing.Font("Arial", 14, System.Drawing.FontStyle.Bold, GraphicsUnit.World)
        e.Graphics.DrawString(TitoloElenco, _Font, Me._defaultBrush, 50, 50)
        _Font = New System.Drawing.Font("Arial", 8, GraphicsUnit.World)
        e.Graphics.DrawString("Stampato il " & Format(Now, "dd/MM/yyyy HH:mm") & " - pagina " & _currentPage, _Font, Brushes.DarkBlue, 50, 790)

        ' Heading: the field names, as the list shows them.
        Y1 = 98
        CurrentY = 100
        For k = 1 To NCol
            Stampa(e, k, 3, _FontBold, Me._defaultBrush, IIf(NumericoElenco(RS.Fields(k - 1).Type), "D", "S"), RS.Fields(k - 1).Name, CurrentY, False, Nothing, False)
        Next
        TextMeasurement = e.Graphics.MeasureString("X", _FontBold)
        CurrentY += TextMeasurement.Height + 5
        e.Graphics.DrawLine(Pens.Black, 45, CSng(CurrentY - 3), LineLen + 50, CSng(CurrentY - 3))

        _Font = New System.Drawing.Font("Arial", 10, GraphicsUnit.World)
        TextMeasurement = e.Graphics.MeasureString("X", _Font)
        ' RS keeps its place between pages: each page goes on from the row the last one stopped at.
        Do Until RS.EOF
            zebra += 1
            If zebra Mod 2 = 0 Then
                e.Graphics.FillRectangle(LightGrayBrush, 45, CSng(CurrentY - 2), LineLen + 5, TextMeasurement.Height + 3)
            End If
            For k = 1 To NCol
                Stampa(e, k, 3, _Font, Me._defaultBrush, IIf(NumericoElenco(RS.Fields(k - 1).Type), "D", "S"), TestoElenco(RS.Fields(k - 1)), CurrentY, False, Nothing, False)
            Next
            RS.MoveNext()
            CurrentY += TextMeasurement.Height + 5
            If CurrentY > 750 Then Exit Do
        Loop

        Y2 = CurrentY - 2
        e.Graphics.DrawLine(Pens.Black, 45, Y1, LineLen + 50, Y1)
        e.Graphics.DrawLine(Pens.Black, 45, Y2, LineLen + 50, Y2)
        e.Graphics.DrawLine(Pens.Black, 45, Y1, 45, Y2)
        e.Graphics.DrawLine(Pens.Black, LineLen + 50, Y1, LineLen + 50, Y2)

        UltimaPagina = _currentPage
        Label1.Text = "Pagina 1 di " & UltimaPagina
        PaginaCorrente = 1
        If RS.EOF Then
            e.HasMorePages = False
            RS.Close()
        Else
            e.HasMorePages = True
        End If
    End Sub

    ' Numbers are right-aligned, as the list shows them.
    Private Shared Function NumericoElenco(ByVal Tipo As Integer) As Boolean
        Select Case Tipo
            Case 2, 3, 4, 5, 6, 14, 16, 17, 18, 19, 20, 21, 131
                Return True
        End Select
        Return False
    End Function

    ' The text of a field: amounts with two decimals, dates as dd/MM/yyyy, NULL as nothing.
    Private Shared Function TestoElenco(ByVal Campo As ADODB.Field) As String
        If IsDBNull(Campo.Value) OrElse Campo.Value Is Nothing Then Return ""
        Select Case Campo.Type
            Case 4, 5, 6, 14, 131
                Return Format(Campo.Value, "#,##0.00")
            Case 7, 133, 135
                Return Format(Campo.Value, "dd/MM/yyyy")
        End Select
        Return Trim(CStr(Campo.Value))
    End Function

End Class
