' Exports the print document to PDF, draws a contract's due-date sheet from a recordset, and
' provides helpers that clip and align text in columns or boxes. Button11_Click and ScriviPDF
' print PDoc to a numbered temporary file and record it in UltimoPDF, which Button11_Click then
' copies to a path the user picks. StampaSchedaScadenze draws one page from RS. It advances RS
' through the detail rows and closes it once printing ends. It shares the fields Y1, LCol,
' TextMeasurement, _currentPage and _Font with Stampa and StampaIntestazione. The preview's mouse
' handlers step Combo1's selection and give the control focus.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.IO

Partial Public Class PrintForm
    Inherits Form


    Private Sub Button11_Click(sender As System.Object, e As System.EventArgs) Handles Button11.Click

        Dim Pagesize As Printing.PaperSize

        ' PaperSize takes hundredths of an inch, so 1169 x 1654 is an 11.69 x 16.54 inch sheet.
        If TipoStampa = 1 Then
            'PageSize = A3
            Pagesize = New Printing.PaperSize("A3", 1169, 1654)
        End If

        NPagina = 0
        Call QuerySet()
        Dim dlg As New PrintDialog
        Dim idx As Integer = 0

        Try
            ' Kill accepts a wildcard and removes earlier exports. Kill raises an error when no
            ' file matches or a file is locked, and that error is swallowed so the export still
            ' runs.
            Kill(Path.GetTempPath() & "Temp*.pdf")
        Catch ex As Exception
        End Try

        ' A file error moves on to the next numbered name (Temp_000.pdf, then Temp_001.pdf and so
        ' on), up to Temp_999.pdf; any other error stops the export.
        Do While True
            Try
                ' Format$ pads the counter to three digits: idx 7 gives Temp_007.pdf.
                Dim Nome_PDF As String = Path.GetTempPath() & "Temp_" & Format$(idx, "000") & ".pdf"
                ' Here the PDF printer is CUPS's "PDF" (cups-pdf). Under Mono, PrintToFile writes
                ' PostScript to the file, and hands it to the printer as well, which keeps a copy
                ' of its own: Ghostscript's ps2pdf turns the file into the PDF. The preview's own
                ' controller is left on the document, hence the standard one.
                PDoc.PrinterSettings.PrintFileName = Nome_PDF & ".ps"
                PDoc.PrinterSettings.PrintToFile = True
                PDoc.PrinterSettings.PrinterName = "PDF"
                PDoc.PrintController = New StandardPrintController
                PDoc.Print()
                ' Both paths are wrapped in quotes so a temp folder with spaces stays one
                ' argument. WaitForExit holds the method until the PDF is written, before
                ' UltimoPDF points at it and it is copied.
                Process.Start("ps2pdf", """" & Nome_PDF & ".ps"" """ & Nome_PDF & """").WaitForExit()
                ' UltimoPDF is set only after a successful print and conversion, and it is the
                ' source of the copy below.
                UltimoPDF = Nome_PDF
                Exit Do
            Catch ex As IOException When idx < 999
                idx = idx + 1
            End Try
        Loop

        ' The page routines have set the label back to page 1: so is the preview.
        PrintPreviewControl1.StartPage = 0

        ' Declared As Object, so Filter, FileName and ShowDialog are resolved late, at run time.
        Dim saveFileDialog1 As Object = New SaveFileDialog()
        saveFileDialog1.Filter = "File PDF(*.pdf)|*.pdf;"
        saveFileDialog1.FileName = ""

        If (saveFileDialog1.ShowDialog() = DialogResult.OK) Then
            Try
                ' File.Copy without overwrite fails if the target exists, so any existing file is
                ' deleted first. If there is nothing to delete, the error is ignored.
                Kill(saveFileDialog1.FileName)
            Catch ex As Exception
            End Try
            ' The temporary PDF stays in place until the wildcard Kill at the start of the next
            ' export.
            File.Copy(UltimoPDF, saveFileDialog1.FileName)
        End If

    End Sub

    ''' <summary>
    ''' Prints PDoc through the Windows PDF printer straight to a numbered file and stores its name
    ''' in UltimoPDF. There is no conversion step and no save dialog; the driver writes the PDF
    ''' itself.
    ''' </summary>
    Private Sub ScriviPDF()

        Dim dlg As New PrintDialog
        Dim idx As Integer = 0

        Try
            Kill("c:\windows\temp\Temp*.pdf")
        Catch ex As Exception
        End Try

        ' As in Button11_Click: a file error moves on to the next name, up to Temp_999.pdf; any
        ' other error, such as a missing PDF printer, stops with that error.
        Do While True
            Try
                Dim Nome_PDF As String = "C:\windows\temp\Temp_" & Format$(idx, "000") & ".pdf"
                PDoc.PrinterSettings.PrintFileName = Nome_PDF
                PDoc.PrinterSettings.PrintToFile = True
                PDoc.PrinterSettings.PrinterName = "Microsoft Print to PDF"
                PDoc.Print()
                UltimoPDF = Nome_PDF
                Exit Do
            Catch ex As IOException When idx < 999
                idx = idx + 1
            End Try
        Loop

    End Sub


    ''' <summary>
    ''' A right click moves Combo1 to the next entry, and any other button moves it to the previous
    ''' one. Both are clamped at the ends of the list. Setting SelectedIndex raises Combo1's
    ''' selection events.
    ''' </summary>
    Private Sub PrintPreviewControl1_MouseDown(sender As Object, e As MouseEventArgs) Handles PrintPreviewControl1.MouseDown

        If e.Button = Windows.Forms.MouseButtons.Right Then ' If right click...
            If Combo1.SelectedIndex < Combo1.Items.Count - 1 Then ' and if we havent already reached our last item of zoom...
                Combo1.SelectedIndex += 1 ' go to the next zoom amount
            End If
        Else ' but if left clicked...
            If Combo1.SelectedIndex > 0 Then
                Combo1.SelectedIndex -= 1
            End If
        End If

    End Sub


    ' -------------- METODI PRIVATI -------------------

    Private Sub StampaSchedaScadenze(ByVal e As PrintPageEventArgs)

        ' Each pass draws a whole page. A page numbered below FromPage is wiped and drawn again,
        ' so pages outside the range never reach the printer. The loop ends by Exit Do, or by GoTo
        ' brk when RS runs out.
        Do While True

            ' The letterhead, when one has been given to PictureBox6.
            If PictureBox6.Image IsNot Nothing Then e.Graphics.DrawImage(PictureBox6.Image, 0, 0, 810, 1150)

            ' False by default; it is set again after the loop, according to the page range.
            e.HasMorePages = False
            PaginaCorrente = 1

            ' _currentPage keeps counting across calls and is compared with FromPage and ToPage
            ' below.
            _currentPage += 1

            Dim leftMargin As Single = 0.0F
            Dim RightMargin As Single = 0.0F
            Dim TopMargin As Single = 0.0F
            Dim bottomMargin As Single = 0.0F
            Dim pageHeight As Single = 0.0F
            ' While the HDC is held, e.Graphics cannot draw. ReleaseHdc therefore sits in Finally,
            ' ahead of every drawing call.
            Dim hdc As IntPtr = e.Graphics.GetHdc()

            Dim margInfo As MarginInfo

            Try
                margInfo = New MarginInfo(hdc.ToInt32())
            Finally

                e.Graphics.ReleaseHdc(hdc)

            End Try


            CentesimiDiPollice(e.Graphics)
            e.Graphics.TranslateTransform(-margInfo.Left, -margInfo.Top)

            Dim greyPen As New Pen(Brushes.Black, 1)
            greyPen.DashStyle = DashStyle.Dot


            leftMargin = e.MarginBounds.Left
            RightMargin = e.MarginBounds.Right
            TopMargin = e.MarginBounds.Top - margInfo.Top
            bottomMargin = e.MarginBounds.Bottom
            pageHeight = bottomMargin - TopMargin

            pageWidth = RightMargin - leftMargin

            ' The header band is one header line high. The body takes the rest, less one body
            ' line. The footer is two body lines below the body.
            Dim headerHeight As Single = Me._headerFont.GetHeight(e.Graphics)
            Dim bodyHeight As Single = Me._bodyFont.GetHeight(e.Graphics)
            Dim headerRectangle As New RectangleF(leftMargin, TopMargin, pageWidth, headerHeight)
            Dim bodyRectangle As New RectangleF(leftMargin, headerRectangle.Bottom, pageWidth,
                                                pageHeight - headerRectangle.Height - bodyHeight)
            Dim footerRectangle As New RectangleF(leftMargin, bodyRectangle.Bottom, pageWidth, bodyHeight * 2)

            Dim lineHeight As Single = bodyHeight
            ' Convert.ToInt32 rounds to the nearest integer: a 900-unit body with 14-unit lines
            ' gives 64.29, so 64, less 1 is 63.
            Dim nbrLines As Integer = Convert.ToInt32(bodyRectangle.Height / lineHeight) - 1

            ' A World-unit size follows the page unit and transform in force rather than points.
            _Font = New Font("Arial", 12, GraphicsUnit.World)

            ' The company block starts at y 250, x 500. Each line is clipped to 495 wide
            ' (Lunghezza 500 less 5).
            Y1 = 250
            ' Line feeds in the company name become dashes, so the name stays on one line.
            StampaIntestazione(e, 500, 500, _Font, _defaultBrush, "S", Replace(RS("CompanyName").Value, Chr(10),
                                                                              "-"), Y1)
            Y1 += 12
            StampaIntestazione(e, 500, 500, _Font, _defaultBrush, "S", RS("Address").Value, Y1)
            Y1 += 12
            StampaIntestazione(e, 500, 500, _Font, _defaultBrush, "S",
                               RS("ZIPCode").Value & " " & RS("City").Value & " " & RS("County").Value, Y1)


            Y1 += 17
            StampaIntestazione(e, 500, 500, _Font, _defaultBrush, "S", "Cod.Fisc." & RS("FiscalCode").Value, Y1)
            Y1 += 12
            StampaIntestazione(e, 500, 500, _Font, _defaultBrush, "S", "P.IVA " & RS("TaxIdNumber").Value, Y1)


            ' Stampa starts at x 50, so column 1 begins at 50 and column 2 at 300. Labels, shifted
            ' by Sposta 30, start at 80.
            LCol(1) = 250
            LCol(2) = 400


            Y1 += 30
            ' No colore is passed, so the fill uses Color.Empty, which is fully transparent; only
            ' the black frame shows.
            StampaIntestazione(e, 80, 700, _Font, _defaultBrush, "C", "Dettagli contratto", Y1, True)

            Y1 += 20

            Stampa(e, 1, 30, _Font, _defaultBrush, "S", "Tipo contratto", Y1)
            Stampa(e, 2, 0, _Font, _defaultBrush, "S", RS("DescrContratto").Value, Y1)

            Y1 += 15
            Stampa(e, 1, 30, _Font, _defaultBrush, "S", "Ufficio Competente", Y1)
            Stampa(e, 2, 0, _Font, _defaultBrush, "S", RS("UfficioCompetente").Value, Y1)

            Y1 += 15
            Stampa(e, 1, 30, _Font, _defaultBrush, "S", "Data contratto", Y1)
            Dim D1 As Date = RS("DataContratto").Value
            Stampa(e, 2, 0, _Font, _defaultBrush, "S", D1.ToString("dd/MM/yyyy"), Y1)

            Y1 += 15
            Stampa(e, 1, 30, _Font, _defaultBrush, "S", "Scadenza", Y1)

            D1 = RS("Scadenza").Value

            ' A date of 01/01/1900 means there is no due date. Comparing the formatted text
            ' ignores any time part.
            If D1.ToString("dd/MM/yyyy") <> "01/01/1900" Then
                Stampa(e, 2, 0, _Font, _defaultBrush, "S", D1.ToString("dd/MM/yyyy"), Y1)
            Else
                Stampa(e, 2, 0, _Font, _defaultBrush, "S", "No scadenza", Y1)
            End If


            Y1 += 15
            Stampa(e, 1, 30, _Font, _defaultBrush, "S", "Giorni preavviso", Y1)
            Stampa(e, 2, 0, _Font, _defaultBrush, "S", RS("GG_Preavviso").Value, Y1)

            Y1 += 15
            Stampa(e, 1, 30, _Font, _defaultBrush, "S", "Oggetto", Y1)
            Stampa(e, 2, 0, _Font, _defaultBrush, "S", RS("Oggetto").Value, Y1)

            ' When Importo is zero the row and its 15 units are skipped, so the notes move up.
            If RS("Importo").Value <> 0 Then
                Y1 += 15
                Stampa(e, 1, 30, _Font, _defaultBrush, "S", "Importo", Y1)
                Stampa(e, 2, 0, _Font, _defaultBrush, "S", RS("Importo").Value, Y1)
            End If

            Dim YY As Double

            Y1 += 15
            ' StampaMultilinea's result is the y where the notes end, and the next section is
            ' placed below it.
            YY = StampaMultilinea(e, 2, 10, _Font, _defaultBrush, "S", RS("Note").Value, Y1, False, Nothing, False)

            Y1 = YY + 30
            StampaIntestazione(e, 80, 700, _Font, _defaultBrush, "C", "Ulteriori dettagli", Y1, True)
            Y1 += 5
            ' Each row takes 15 units even when Descrizione is null and nothing is printed. Once
            ' Y1 passes 1000, the rest is left for the next page, whose header fields then read RS
            ' at its current row.
            Do While RS.EOF = False

                Y1 += 15
                If IsDBNull(RS("Descrizione").Value) = False Then
                    Stampa(e, 1, 30, _Font, _defaultBrush, "S", RS("Descrizione").Value, Y1)
                    Stampa(e, 2, 0, _Font, _defaultBrush, "S", RS("Valore").Value, Y1)
                End If
                RS.MoveNext()
                If Y1 > 1000 Then Exit Do
            Loop

            Y2 = Y1 + 20
            e.Graphics.DrawLine(Pens.Black, 75, Y2, 780, Y2)

            Y1 = Y2 + 10

            ' The timestamp under the rule uses a smaller 8-unit font.
            _Font = New Font("Arial", 8, GraphicsUnit.World)

            StampaIntestazione(e, 80, 500, _Font, _defaultBrush, "S", Now.ToString("dd/MM/yyyy HH:mm:ss"), Y1)


            ' ToPage 0 means no range is set. The label then shows the latest page drawn as the
            ' total, growing page by page.
            If PDoc.PrinterSettings.ToPage = 0 Then
                UltimaPagina = _currentPage
                Label1.Text = "Pagina 1 di " & UltimaPagina
            End If

            ' Once the rows are used up, this page is the last: brk closes RS and stops, whatever
            ' the range.
            If RS.EOF = True Then
                GoTo brk
            End If

            If _currentPage >= PDoc.PrinterSettings.FromPage Then
                Exit Do
            Else
                e.Graphics.Clear(Color.White)
            End If
        Loop

        ' Reaching ToPage ends printing and closes RS even if rows remain. With ToPage 0 this
        ' never matches, so pages continue until RS is exhausted.
        If _currentPage = PDoc.PrinterSettings.ToPage Then
            e.HasMorePages = False
            RS.Close()
            PaginaCorrente = 1

        Else
            e.HasMorePages = True
        End If

        Exit Sub

brk:    e.HasMorePages = False
        RS.Close()

    End Sub


    Private Sub Button1_Click(sender As Object, e As System.EventArgs) Handles Button1.Click

        ' PrintToFile and PrintFileName are not set here, so whatever PDoc still holds from an
        ' earlier export applies.
        PDoc.PrinterSettings.PrinterName = "Microsoft print to PDF"

        PDoc.Print()

    End Sub

    ''' <summary>
    ''' The x position is 50 plus the widths of every column before Colonna. Text loses one trailing
    ''' character at a time until it fits within the column width less 5. It is then placed left
    ''' with offset Sposta ("S"), right-aligned 1 unit from the column edge ("D"), or centred in the
    ''' part of the column after Sposta ("C").
    ''' </summary>
    Private Sub Stampa(ByVal e As PrintPageEventArgs, ByVal Colonna As Integer, ByVal Sposta As Integer, ByVal XFont As Font,
                       ByVal XdefaultBrush As Brush, ByVal Allineamento As String, ByVal Testo As String, ByVal CurrentY As Long,
                       Optional ByVal StampaCornice As Boolean = False, Optional ByVal colore As Color = Nothing,
                       Optional ByVal ombreggiato As Boolean = False)

        Dim PosX As Long = 50
        Dim i As Integer

        For i = 1 To Colonna - 1
            PosX = PosX + LCol(i)
        Next

        If Testo.ToString.Length > 0 Then
            TextMeasurement = e.Graphics.MeasureString(Testo, XFont)
            ' An empty Testo skips measuring, so TextMeasurement keeps the size from the previous
            ' call. The frame height and the alignment then use that size.
            Do While TextMeasurement.Width > LCol(Colonna) - 5
                If Testo = "" Then Testo = "---"
                Testo = Mid(Testo, 1, Testo.ToString.Length - 1)
                TextMeasurement = e.Graphics.MeasureString(Testo, XFont)
            Loop
        End If

        If StampaCornice Then
            Dim Rett As New Rectangle
            Rett.Y = CInt(CurrentY - 2)
            Rett.X = CInt(PosX + Sposta)
            Rett.Width = LCol(Colonna) - Sposta
            Rett.Height = CInt(TextMeasurement.Height + 4)
            Dim Pennello As New SolidBrush(colore)
            ' The shadow outline is 2 units down and right and is drawn before the fill, so the
            ' box covers its upper-left part. The text is then moved 2 units right.
            If ombreggiato Then
                Dim Ombra As New Rectangle
                Ombra.Y = Rett.Y + 2
                Ombra.X = Rett.X + 2
                Ombra.Width = Rett.Width
                Ombra.Height = Rett.Height
                ControlPaint.DrawBorder(e.Graphics, Ombra, Color.Black, ButtonBorderStyle.Solid)
                PosX = PosX + 2
            End If
            e.Graphics.FillRectangle(Pennello, Rett)
            ControlPaint.DrawBorder(e.Graphics, Rett, Color.Gray, ButtonBorderStyle.Dotted)
        End If

        Select Case Allineamento
            Case "S"
                PosX = PosX + Sposta
            Case "D"
                PosX = PosX + LCol(Colonna)
                PosX = CLng(PosX - TextMeasurement.Width - 1)
            Case "C"
                ' Example: column 2 (x 300), Sposta 0, width 400 gives a centre of 500; text 100
                ' wide then starts at 450.
                PosX = CLng(PosX + (Sposta + (LCol(Colonna) - Sposta) / 2))
                PosX = CLng(PosX - TextMeasurement.Width / 2)
        End Select

        e.Graphics.DrawString(Testo, XFont, XdefaultBrush, CSng(PosX), CSng(CurrentY))

    End Sub

    ''' <summary>
    ''' Works like Stampa but takes an absolute x and width instead of a column. Example: x 80,
    ''' width 700, "C", text 140 wide gives 80 + 350 - 70 = 360.
    ''' </summary>
    Private Sub StampaIntestazione(ByVal e As PrintPageEventArgs, ByVal CurrentX As Integer, ByVal Lunghezza As Integer, ByVal XFont As Font,
                                   ByVal XdefaultBrush As Brush, ByVal Allineamento As String, ByVal Testo As String, ByVal CurrentY As Long,
                                   Optional ByVal StampaCornice As Boolean = False, Optional ByVal colore As Color = Nothing,
                                   Optional ByVal ombreggiato As Boolean = False)

        If Testo.ToString.Length <> 0 Then
            TextMeasurement = e.Graphics.MeasureString(Testo, XFont)
            Do While TextMeasurement.Width > Lunghezza - 5
                Testo = Mid(Testo, 1, Testo.ToString.Length - 1)
                TextMeasurement = e.Graphics.MeasureString(Testo, XFont)
            Loop
        End If

        If StampaCornice Then
            Dim Rett As New Rectangle
            Rett.Y = CInt(CurrentY - 2)
            Rett.X = CurrentX
            Rett.Width = Lunghezza
            Rett.Height = CInt(TextMeasurement.Height + 4)
            Dim Pennello As New SolidBrush(colore)
            e.Graphics.FillRectangle(Pennello, Rett)
            ' Here the fill comes first. The frame is raised 2 units and made 2 taller, so its
            ' outline sits above the filled area, and the text moves 4 units right.
            If ombreggiato Then
                Dim Ombra As New Rectangle
                Rett.Y = Rett.Y - 2
                Rett.Height = Rett.Height + 2
                Ombra.Y = Rett.Y + 2
                Ombra.X = Rett.X + 2
                Ombra.Width = Rett.Width
                Ombra.Height = Rett.Height
                ControlPaint.DrawBorder(e.Graphics, Ombra, Color.Black, ButtonBorderStyle.Solid)
                CurrentX = CurrentX + 4
            End If
            ControlPaint.DrawBorder(e.Graphics, Rett, Color.Black, ButtonBorderStyle.Solid)
        End If

        ' "D" puts the text's right edge 5 units inside the box.
        If Allineamento = "D" Then CurrentX = CInt(CurrentX + (Lunghezza - TextMeasurement.Width - 5))
        If Allineamento = "C" Then
            CurrentX = CInt(CurrentX + Lunghezza / 2)
            CurrentX = CInt(CurrentX - TextMeasurement.Width / 2)
        End If

        e.Graphics.DrawString(Testo, XFont, XdefaultBrush, CSng(CurrentX), CSng(CurrentY))

    End Sub

    Private Sub PrintPreviewControl1_MouseWheel(sender As Object, e As MouseEventArgs) Handles PrintPreviewControl1.MouseWheel

    End Sub

    ''' <summary>
    ''' Mouse-wheel messages go to the control with focus. Taking focus on hover lets the preview
    ''' receive the wheel without a click.
    ''' </summary>
    Private Sub PrintPreviewControl1_MouseHover(sender As Object, e As System.EventArgs) Handles PrintPreviewControl1.MouseHover
        PrintPreviewControl1.Focus()
    End Sub

End Class
