' Draws one printed page of a tabular record list (date, company, contract type, subject, object
' and a type-specific tail) from the recordset RS on each call of StampaElencoScadenze. The layout
' depends on TipoStampa (7002, 7003, 7004 or other), and the title text comes from the
' Frm_Scadenze controls. Each call draws the title, a timestamp footer and the column headings,
' then rows until RS hits EOF or the running Y passes 800, and finally frames the table. RS,
' _currentPage, CurrentY, Y1, Y2 and LCol are not declared in the method, so they persist between
' calls, and RS's cursor lets each page resume at the next record. Pages before the printer's
' FromPage are drawn, cleared and redrawn within the same call, and the job ends at EOF or ToPage,
' with both paths closing RS.
Imports ADODB
Imports System.Data.OleDb
Imports System.Net.Mail
Imports System.Security.Cryptography
Imports System.Drawing.Font
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Fonts
Imports PdfSharp.Pdf
Imports System.Drawing.Printing

Partial Public Class PrintForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every exit sets e.HasMorePages: False when RS reaches EOF or when ToPage is reached, True
    ''' otherwise, which makes the PrintDocument call this again for the next page.
    ''' </summary>
    Private Sub StampaElencoScadenze(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim LineLen As Integer
        Dim hdc As IntPtr
        Dim d As String
        Dim LeftMargin As Single, RightMargin As Single, TopMargin As Single, BottomMargin As Single, PageHeight As Single
        Dim headerHeight As Single
        Dim rowHeight As Single, linesPerPage As Integer
        Dim myHeaderBrush As System.Drawing.Brush, myPen As System.Drawing.Pen, myFooterBrush As System.Drawing.Brush
        Dim rsStampa As ADODB.Recordset
        Dim YY As Single
' Reached again by GoTo when a page lies before FromPage, so the page counter and the whole layout
' are redone for the next page on the same Graphics.
NuovaPagina:
        _currentPage += 1
        d = "Intestazione"
        LeftMargin = 0 : RightMargin = 0 : TopMargin = 0 : BottomMargin = 0 : PageHeight = 0 '*INIZIALIZZA LE VARIABILI NON ASSEGNATE

        hdc = e.Graphics.GetHdc()
        YY = 0
        Dim margin As MarginInfo
        Try
            margin = New MarginInfo(hdc.ToInt32())

        Finally
            ' While the device context is held, the Graphics object cannot be drawn on, so it is
            ' released in Finally even if MarginInfo throws.
            e.Graphics.ReleaseHdc(hdc)
        End Try
        ' Units are hundredths of an inch, the same unit as MarginBounds. So the fixed coordinates
        ' below are in that unit too: 800 is 8 inches.
        CentesimiDiPollice(e.Graphics)

        ' Shifts the origin by the negative of the Left and Top values from MarginInfo, so the
        ' fixed coordinates used below are offset by those amounts.
        e.Graphics.TranslateTransform(-margin.Left, -margin.Top)
        myHeaderBrush = System.Drawing.Brushes.LightGray
        myPen = New System.Drawing.Pen(System.Drawing.Brushes.Black, 1)
        myPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot
        myFooterBrush = System.Drawing.Brushes.Black 'image possibile

        rsStampa = New ADODB.Recordset
        LeftMargin = e.MarginBounds.Left
        RightMargin = e.MarginBounds.Right
        TopMargin = e.MarginBounds.Top - margin.Top
        BottomMargin = e.MarginBounds.Bottom
        PageHeight = BottomMargin - TopMargin

        pageWidth = RightMargin - LeftMargin

        headerHeight = _headerFont.GetHeight(e.Graphics)
        rowHeight = _bodyFont.GetHeight(e.Graphics)

        ' Create rectangle for header text 
        Dim headerRect As New RectangleF(LeftMargin, TopMargin, pageWidth, headerHeight)

        ' Create rectangle for body text 
        Dim bodyRect As New RectangleF(LeftMargin, headerRect.Bottom, pageWidth, PageHeight - headerRect.Height - rowHeight)

        ' Create rectangle for footer text 
        Dim footerRect As New RectangleF(LeftMargin, bodyRect.Bottom, pageWidth, rowHeight * 2)

        ' Calculate the rough number of lines per page 
        linesPerPage = Convert.ToInt32(bodyRect.Height / rowHeight) - 1

        _Font = New System.Drawing.Font("Arial", 10, GraphicsUnit.World)

        ' When ComboBox1 has text, it is drawn at (50, 50) without its first five characters; when
        ' it is empty, nothing is drawn there.
        If Frm_Scadenze.ComboBox1.Text <> "" Then
            _Font = New System.Drawing.Font("Arial", 15, System.Drawing.FontStyle.Bold, GraphicsUnit.World)
            e.Graphics.DrawString(Frm_Scadenze.ComboBox1.Text.Substring(5), _Font, Me._defaultBrush, 50, 50)
        End If
        _Font = New System.Drawing.Font("Arial", 14, System.Drawing.FontStyle.Bold, GraphicsUnit.World)
        CurrentX = 310
        ' A checked CheckBox3 gives the "(TUTTE)" title, 50 units further right, whatever
        ' TipoStampa is; otherwise the title ends with ComboBox4's text, a slash and the
        ' NumericUpDown1 value.
        If Frm_Scadenze.CheckBox3.Checked = False Then
            If TipoStampa <> 7004 Then
                e.Graphics.DrawString("ELENCO PREAVVISI SCADENZE PERIODO " & Frm_Scadenze.ComboBox4.Text & "/" & CStr(Frm_Scadenze.NumericUpDown1.Value), _Font, Me._defaultBrush, CurrentX, 80)
            Else
                e.Graphics.DrawString("ELENCO CONTRATTI CON RINNOVO AUTOMATICO " & Frm_Scadenze.ComboBox4.Text & "/" & CStr(Frm_Scadenze.NumericUpDown1.Value), _Font, Me._defaultBrush, CurrentX, 80)
            End If
        Else
            e.Graphics.DrawString("ELENCO PREAVVISI SCADENZE (TUTTE)", _Font, Me._defaultBrush, CurrentX + 50, 80)
        End If
        Y2 = CurrentY + TextMeasurement.Height + 1

        Call DisegnaBordo(e, _defaultPen, 275, 76, 450, 25, 0)

        _Font = New System.Drawing.Font("Arial", 8, GraphicsUnit.World)
        ' At the foot of the A4 landscape sheet (827 high), below the last row (at most 800).
        e.Graphics.DrawString("Direzione amministrativa - " & Format(Now, "dd/MM/yyyy HH:mm:ss"), _Font, Brushes.DarkBlue, 50, 815)

        CurrentY = 150
        Y1 = 148
        _Font = New System.Drawing.Font("Arial", 10, System.Drawing.FontStyle.Bold, GraphicsUnit.World)

        ' 7002 and 7004 use eight column widths and other types use six, with a wide sixth column
        ' for the treasury notes.
        If TipoStampa = 7002 Or TipoStampa = 7004 Then
            LCol(1) = 90
            LCol(2) = 110
            LCol(3) = 150
            LCol(4) = 250
            LCol(5) = 150
            LCol(6) = 80
            LCol(7) = 70
            LCol(8) = 120
        Else
            LCol(1) = 70
            LCol(2) = 110
            LCol(3) = 150
            LCol(4) = 250
            LCol(5) = 150
            LCol(6) = 270
        End If
        Dim zebra As Integer = 0
        LineLen = 0
        ' For 7002 or 7004 this gives 90+110+150+250+150+80+70+120 = 1020, so after the +50 at the
        ' end the table spans x 45 to 1070.
        For i = 1 To 8
            LineLen = LineLen + LCol(i)
        Next
        CurrentY += 10
        CurrentX = 50
        ' Headings use the same column numbers as the row fields printed in the loop, so each
        ' value sits under its heading.
        If TipoStampa <> 7004 Then
            Stampa(e, 1, 0, _Font, Me._defaultBrush, "S", "Scadenza", CurrentY, False, Nothing, False)
        Else
            Stampa(e, 1, 0, _Font, Me._defaultBrush, "S", "DataContratto", CurrentY, False, Nothing, False)
        End If
        Stampa(e, 2, 0, _Font, Me._defaultBrush, "C", "Società", CurrentY, False, Nothing, False)
        Stampa(e, 3, 0, _Font, Me._defaultBrush, "S", "Tipo contratto", CurrentY, False, Nothing, False)
        Stampa(e, 4, 0, _Font, Me._defaultBrush, "S", "Soggetto", CurrentY, False, Nothing, False)
        Stampa(e, 5, 0, _Font, Me._defaultBrush, "S", "Oggetto", CurrentY, False, Nothing, False)
        If TipoStampa = 7002 Then
            Stampa(e, 6, 0, _Font, Me._defaultBrush, "D", "GG.Preavviso", CurrentY, False, Nothing, False)
            Stampa(e, 7, 0, _Font, Me._defaultBrush, "C", "In Trattativa", CurrentY, False, Nothing, False)
            Stampa(e, 8, 0, _Font, Me._defaultBrush, "S", "Uff.competente", CurrentY, False, Nothing, False)
        ElseIf TipoStampa = 7004 Then
            ' 7004 prints no columns 6 and 7, but their widths still count in LineLen, so those
            ' columns stay blank.
            Stampa(e, 8, 0, _Font, Me._defaultBrush, "S", "Uff.competente", CurrentY, False, Nothing, False)
        Else
            Stampa(e, 6, 0, _Font, Me._defaultBrush, "S", "Note tesoreria", CurrentY, False, Nothing, False)
        End If
        ' Underlines the headings at Y1 + 30 = 178, across the full summed width.
        e.Graphics.DrawLine(Pens.Black, 45, Y1 + 30, LineLen + 50, Y1 + 30)
        YTesta = Y1 + 37
        _Font = New System.Drawing.Font("Arial", 10, GraphicsUnit.World)
        ' The height of "X" in the 10-unit regular font sets the row step for the loop below.
        TextMeasurement = e.Graphics.MeasureString("X", _Font)
        CurrentY += TextMeasurement.Height + 10
        Do Until RS.EOF
            If TipoStampa = 7002 Or TipoStampa = 7004 Then
                TextMeasurement = e.Graphics.MeasureString("X", _Font)
                zebra += 1
                ' Only even rows are shaded: row 1 gives Int(0.5)*2 = 0 ≠ 1, while row 2 gives
                ' Int(1)*2 = 2, so rows 2, 4, 6… get the green band.
                If Int(zebra / 2) * 2 = zebra Then
                    Dim c As New Rectangle(45, CurrentY - 2, LineLen + 5, TextMeasurement.Height + 3)
                    Dim b As New SolidBrush(Color.FromArgb(210, 255, 233))
                    e.Graphics.FillRectangle(b, c)
                End If
            End If
            If TipoStampa <> 7004 Then
                Stampa(e, 1, 0, _Font, Me._defaultBrush, "S", RS.Fields.Item("Scadenza").Value, CurrentY, False, Nothing, False)
            Else
                Stampa(e, 1, 0, _Font, Me._defaultBrush, "S", RS.Fields.Item("DataContratto").Value, CurrentY, False, Nothing, False)
            End If
            Stampa(e, 2, 0, _Font, Me._defaultBrush, "C", RS.Fields.Item("Società").Value, CurrentY, False, Nothing, False)
            Stampa(e, 3, 0, _Font, Me._defaultBrush, "S", RS.Fields.Item("TipoContratto").Value, CurrentY, False, Nothing, False)
            Stampa(e, 4, 0, _Font, Me._defaultBrush, "S", RS.Fields.Item("Soggetto").Value, CurrentY, False, Nothing, False)
            Stampa(e, 5, 0, _Font, Me._defaultBrush, "S", RS.Fields.Item("Oggetto").Value, CurrentY, False, Nothing, False)
            If TipoStampa = 7002 Then
                Stampa(e, 6, 0, _Font, Me._defaultBrush, "D", RS.Fields.Item("GG_Preavviso").Value, CurrentY, False, Nothing, False)
                ' "Sì" appears only when Rinnovato is non-zero; otherwise the cell stays empty.
                If RS.Fields.Item("Rinnovato").Value <> 0 Then
                    Stampa(e, 7, 0, _Font, Me._defaultBrush, "C", "Sì", CurrentY, False, Nothing, False)
                End If
                Stampa(e, 8, 0, _Font, Me._defaultBrush, "S", RS.Fields.Item("UfficioCompetente").Value, CurrentY, False, Nothing, False)
            ElseIf TipoStampa = 7004 Then
                Stampa(e, 8, 0, _Font, Me._defaultBrush, "S", RS.Fields.Item("UfficioCompetente").Value, CurrentY, False, Nothing, False)
            Else
                ' StampaMultilinea returns the Y after the notes, so long notes push the separator
                ' and the next row down.
                CurrentY = StampaMultilinea(e, 6, 0, _Font, Me._defaultBrush, "S", RS.Fields.Item("NoteTesoreria").Value, CurrentY, False, Nothing, False)
            End If
            ' Only type 7003 draws a rule under each row, measured from the Y after any multi-line
            ' notes.
            If TipoStampa = 7003 Then
                YY = CurrentY + TextMeasurement.Height + 3
                e.Graphics.DrawLine(Pens.Black, 45, YY, LineLen + 50, YY)
            End If
            RS.MoveNext()
            CurrentY += TextMeasurement.Height + 5
            ' The check comes after the advance, so a row starting at Y 800 or less is still
            ' printed, and the footer at 815 sits just below it.
            If CurrentY > 800 Then Exit Do
        Loop

        ' Frames the table from Y1 (148) down to just above the next free row, with sides at x 45
        ' and LineLen + 50.
        Y2 = CurrentY - 2
        LineLen = LineLen + 50
        e.Graphics.DrawLine(Pens.Black, 45, Y2, LineLen, Y2)
        e.Graphics.DrawLine(Pens.Black, 45, Y1, LineLen, Y1)
        e.Graphics.DrawLine(Pens.Black, 45, Y1, 45, Y2)
        e.Graphics.DrawLine(Pens.Black, LineLen, Y1, LineLen, Y2)

        ' Both assignments set the same values; the ToPage check does not change the result.
        UltimaPagina = _currentPage 'PAGINE
        Label1.Text = "Pagina 1 di " & UltimaPagina
        If PDoc.PrinterSettings.ToPage = 0 Then
            UltimaPagina = _currentPage  'PAGINE
            Label1.Text = "Pagina 1 di " & UltimaPagina
        End If
        ' EOF is checked before FromPage, so if the records run out before FromPage the job simply
        ' ends.
        If RS.EOF Then
            GoTo ElencoScadenze
        ElseIf _currentPage < PDoc.PrinterSettings.FromPage Then
            ' The skipped page's drawing is wiped and control restarts at NuovaPagina, so pages
            ' before FromPage use up their records without being output.
            e.Graphics.Clear(Color.White)
            GoTo NuovaPagina
        End If

        ' Reaching ToPage ends the job and closes RS even when records remain.
        If _currentPage = PDoc.PrinterSettings.ToPage Then
            e.HasMorePages = False
            RS.Close()

            PaginaCorrente = 1
        Else
            e.HasMorePages = True
        End If
        GoTo FineStampa

ElencoScadenze:

        ' Reached only when RS is exhausted, which ends the job even if ToPage is higher.
        e.HasMorePages = False

        RS.Close()

FineStampa:
        ' Every path ends here, so PaginaCorrente is reset to 1 whether or not more pages follow.
        PaginaCorrente = 1
    End Sub

End Class
