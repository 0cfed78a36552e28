' Draws one page of a cash-flow printout from the grids on FrmCashFlow, and is called with the
' PrintPage event arguments. It picks a company code (or a default from Sede) and loads that
' company's logo from AA_Aziende through a temp file. It then draws the heading lines, followed by
' either page 1 (Grd1 columns 1 to Colonne) or page 2 (columns 13 to 25). _currentPage carries the
' page count across calls, and HasMorePages asks for a second call only after page 1 when
' ColonneCF exceeds 13. Mese shifts every grid row from 25 onward by 10 outside Milano, and the
' Grd2 extra entries appear only for the whole group with Mese at 0.
Imports System.Drawing.Drawing2D

Imports System.Drawing.Printing
Imports System.Data.SqlClient
Imports WindowsApplication1.ModVariabili
Imports System.Math
Partial Public Class PrintForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each call raises _currentPage by one before branching, so a document needs _currentPage at 0
    ''' before its first page. A call that finds it at 0 draws page 1. A call that finds it at 1,
    ''' with ColonneCF above 13, draws the second half of the columns. Any other later call draws
    ''' only the heading, logo and frames.
    ''' </summary>
    Private Sub StampaFORECASH(ByVal e As System.Drawing.Printing.PrintPageEventArgs)


        Dim Intestazione As String


        Dim contentRect As RectangleF
        Dim headerRect As RectangleF
        Dim footerRect As RectangleF

        Dim rightMargin As Single = 0
        Dim topMargin As Single = 0
        Dim bottomMargin As Single = 0
        Dim pageHeight As Single = 0

        ' This takes the count before this call's increment. It is set again at the end, after the
        ' increment, and that second value is the one Label1 shows.
        UltimaPagina = _currentPage
        Intestazione = "Intestazione"

        Dim Colonne As Integer
        Dim mi As MarginInfo

        Dim Riga As Integer

        ' Colonne is how many month columns page 1 prints. A ColonneCF of 27 is cut to 12, so page
        ' 1 stops at column 12 and page 2 picks up from column 13. With 12 columns at ColW 75, the
        ' last right edge is 210 + 12 * 75 = 1110, inside the 45 to 1125 frame. Any other value
        ' passes through unchanged.
        Colonne = ColonneCF
        If Colonne = 27 Then
            Colonne = 12
        End If

        Dim ptrDeviceContext As IntPtr
        ' The device context is only handed to MarginInfo. ReleaseHdc sits in Finally because GDI+
        ' refuses drawing calls on a Graphics whose HDC is still out, and the context must come
        ' back even if the constructor throws.
        ptrDeviceContext = e.Graphics.GetHdc()
        Try
            mi = New MarginInfo(ptrDeviceContext.ToInt32)
        Finally
            e.Graphics.ReleaseHdc(ptrDeviceContext)
        End Try

        ' The dotted light-grey pen draws most row separators. PenGrigio draws the solid ones on
        ' page 1's alternating rows. BrushGiallo fills the bands behind rows 1 and 12. The
        ' 240-grey brush shades the months up to UltimoMeseAct on page 1.
        Dim _dottedPen As New Pen(Brushes.LightGray, 1)
        _dottedPen.DashStyle = Drawing2D.DashStyle.Dot

        Dim PenGrigio As New Pen(Brushes.Gray, 1)
        Dim BrushGiallo As New SolidBrush(Color.Yellow)
        Dim SolidBrush As New SolidBrush(Color.FromArgb(240, 240, 240))


        ' One unit is a hundredth of an inch, the same unit as MarginBounds. Every fixed
        ' coordinate below uses it. For example, the 1080 wide frames are 10.8 inches.
        CentesimiDiPollice(e.Graphics)

        e.Graphics.TranslateTransform(-mi.Left, -mi.Top)


        ' leftMargin and pageWidth are not declared in this method, so the values set here remain
        ' after the call returns.
        leftMargin = e.MarginBounds.Left - mi.Left
        rightMargin = e.MarginBounds.Right
        topMargin = e.MarginBounds.Top - mi.Top
        bottomMargin = e.MarginBounds.Bottom
        pageHeight = bottomMargin - topMargin

        ' Only the left edge had mi.Left taken off, so pageWidth comes out as MarginBounds.Width
        ' plus mi.Left. The title centring below relies on this width.
        pageWidth = rightMargin - leftMargin


        ' Both heights are measured on the page's Graphics after the unit change, so they are in
        ' the same units as the fixed coordinates.
        Dim headerHeight As Single = _headerFont.GetHeight((e.Graphics))
        Dim lineHeight As Single = _bodyFont.GetHeight(e.Graphics)

        headerRect = New RectangleF(leftMargin, topMargin, pageWidth, headerHeight)
        contentRect = New RectangleF(leftMargin, headerRect.Bottom, pageWidth, pageHeight - headerRect.Height - lineHeight)
        footerRect = New RectangleF(leftMargin, contentRect.Bottom, pageWidth, lineHeight * 2)


        '***********Stampa testata, testo e dati Cliente ****************************************

        Dim font4 As Font

        Dim stringSize As SizeF
        Dim TestoLeftMargin As Double

        Dim Interlinea As Single = lineHeight
        Dim LinesPerPage As Integer = Convert.ToInt32(contentRect.Height / Interlinea) - 1

        Dim CimaFascia As Integer
        Dim Rialzo As Integer = 27
        Dim CercaAzienda As String
        Dim RsComune As New ADODB.Recordset
        ' The first two characters of the ComboBox1 text are the company code used for both the
        ' logo and the company name. Substring(0, 2) throws if the selection is a single
        ' character. With nothing selected, the code falls back to IE for Milano and US for any
        ' other Sede, compared without regard to case.
        If FrmCashFlow.ComboBox1.Text <> "" Then
            CercaAzienda = FrmCashFlow.ComboBox1.Text.Substring(0, 2)
        Else
            If Sede.ToUpper = "MILANO" Then
                CercaAzienda = "IE"
            Else
                CercaAzienda = "US"
            End If
        End If
        RsComune.Open("Select Logo from AA_Aziende where Codice = '" & Replace(CercaAzienda, "'", "''") & "'", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        Dim Mese As Integer

        ' Mese is the row offset applied to every Grd1 row from 25 onward. In Milano the final
        ' balance row is 35 + 0 = 35; elsewhere it is 35 + 10 = 45. Mese at 0 is also one of the
        ' two conditions for the Grd2 block.
        If Sede.ToUpper = "MILANO" Then
            Mese = 0
        Else
            Mese = 10
        End If

        ' The Logo field's value is written into a binary ADODB stream, so the image bytes can go
        ' straight to a file with SaveToFile.
        Dim d As New ADODB.Stream
        d.Type = ADODB.StreamTypeEnum.adTypeBinary
        d.Open()
        d.Write(RsComune.Fields("Logo").Value)
        RsComune.Close()
        Dim j As Integer = 0
        ' SaveToFile with overwrite still throws while the file is held open. Any exception moves
        ' on to the next name (Logo_000, Logo_001, ...) up to Logo_999; a save that fails there
        ' too, as in a temp folder that cannot be written, stops the print with its error.
        Do
            Try
                ' Format(j, "000") pads the counter to three digits, so the names run
                ' Logo_000.jpg, Logo_001.jpg and so on.
                d.SaveToFile(IO.Path.GetTempPath() & "Logo_" & Format(j, "000") & ".jpg", ADODB.SaveOptionsEnum.adSaveCreateOverWrite)
                Exit Do
            Catch ex As Exception When j < 999
                j = j + 1
            End Try
        Loop

        ' Image.FromFile keeps the file open for as long as the image lives. Keeping the image in
        ' PictureBox9 is what can leave Logo_000 locked, so a later print moves on to the next
        ' name.
        PictureBox9.Image = Image.FromFile(IO.Path.GetTempPath() & "Logo_" & Format(j, "000") & ".jpg")
        e.Graphics.DrawImage(PictureBox9.Image, 50, 30, 133, 54)

        ' The numbers 48, 28, 137 and 58 are the logo's 50, 30, 133 and 54 widened by 2 units on
        ' each side.
        DisegnaBordo(e, _defaultPen, 48, 28, 137, 58, 10)

        Dim Alza As Double

        font4 = New Font("Arial", 10, GraphicsUnit.World)

        ' Rialzo is a vertical offset taken off fixed Y positions. It is 27 for
        ' the header lines, so the title sits at 100 - 27 = 73.
        Alza = 50 - Rialzo

        font4 = New Font("Arial", 14, GraphicsUnit.World)
        If FrmCashFlow.ComboBox1.Text <> "" Then
            ' The same two-character company code, with quotes doubled, looks up the company name
            ' for the title. RSElenco is opened and closed within this one branch.
            RSElenco.Open("Select RagSociale FROM AA_Aziende where Codice = '" & Replace(Mid(FrmCashFlow.ComboBox1.Text, 1, 2), "'", "''") & "'", Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            stringSize = e.Graphics.MeasureString("Stampa FORECASH - Azienda: " & RSElenco.Fields("RagSociale").Value, font4)
            ' This centres the text on the page. For example, with pageWidth 1000, leftMargin 50
            ' and a measured width of 400, the text starts at 50 + 500 - 200 = 350.
            TestoLeftMargin = pageWidth / 2 - stringSize.Width / 2 + leftMargin
            e.Graphics.DrawString("Stampa FORECASH - Azienda: " & RSElenco.Fields("RagSociale").Value, _bodyFont, _defaultBrush, TestoLeftMargin, 100 - Rialzo)
            RSElenco.Close()
        Else
            ' With no company selected, Milano's title carries an exclusion note, while every
            ' other Sede prints the plain group title.
            If Sede.ToUpper = "MILANO" Then
                stringSize = e.Graphics.MeasureString("Stampa FORECASH - " & """Gruppo""" & " (escluso PRE, MARCONI e MERLATA)", font4)
                TestoLeftMargin = pageWidth / 2 - stringSize.Width / 2 + leftMargin
                e.Graphics.DrawString("Stampa FORECASH - " & """Gruppo""" & "  (escluso PRE, MARCONI e MERLATA)", _bodyFont, _defaultBrush, TestoLeftMargin, 100 - Rialzo)
            Else
                stringSize = e.Graphics.MeasureString("Stampa FORECASH - " & """Gruppo""", font4)
                TestoLeftMargin = pageWidth / 2 - stringSize.Width / 2 + leftMargin
                e.Graphics.DrawString("Stampa FORECASH - " & """Gruppo""", _bodyFont, _defaultBrush, TestoLeftMargin, 100 - Rialzo)
            End If
        End If

        ' The project line sits at a fixed 112 and is not moved by Rialzo.
        If FrmCashFlow.ComboBox2.Text <> "" Then
            ' The project line joins ComboBox2, ComboBox4 and ComboBox5 with spaces. It prints
            ' only when ComboBox2 has text, even if the other two are empty.
            stringSize = e.Graphics.MeasureString("Commessa/e " & FrmCashFlow.ComboBox2.Text & " " & FrmCashFlow.ComboBox4.Text & " " & FrmCashFlow.ComboBox5.Text, font4)
            TestoLeftMargin = pageWidth / 2 - stringSize.Width / 2 + leftMargin
            e.Graphics.DrawString("Commessa/e " & FrmCashFlow.ComboBox2.Text & " " & FrmCashFlow.ComboBox4.Text & " " & FrmCashFlow.ComboBox5.Text, _bodyFont, _defaultBrush, TestoLeftMargin, 112)
        End If
        font4 = New Font("Arial", 10, GraphicsUnit.World)
        If Sede.ToUpper = "MILANO" Then
            ' The place is chosen from Sede in the same way as the logo default. The timestamp
            ' uses a 24-hour clock (HH) and is drawn at x 950, near the top right.
            e.Graphics.DrawString("Milano, " & Format(Now, "dd/MM/yyyy HH:mm:ss"), font4, Brushes.DarkBlue, 950, 50)
        Else
            e.Graphics.DrawString("Cagliari, " & Format(Now, "dd/MM/yyyy HH:mm:ss"), font4, Brushes.DarkBlue, 950, 50)
        End If

        font4 = New Font("Arial", 8, GraphicsUnit.World)

        ' PassoRiga is the row pitch and ColW the month column width. Every amount is
        ' right-aligned to an edge at 210 + n * ColW, where n counts the columns printed so far.
        Dim PassoRiga As Integer = 13
        Dim ColW As Integer = 75
        Dim Col2 As Integer = 1

        Dim AltezzaRiga1 As Integer

        Dim ultimoMese As Integer


        ' CimaFascia works out to 140 - 27 = 113, the top of the grey band on page 1.
        CimaFascia = 140 - Rialzo

        AltezzaRiga1 = 35 * PassoRiga + 320 - Rialzo
        ultimoMese = 210 + UltimoMeseAct * ColW
        ' Drawn at 120 - 27 = 93. This is the last use of the value 27, and from the next line
        ' Rialzo is 32.
        e.Graphics.DrawString("Estrazione: " & FrmCashFlow.Label4.Text, font4, Brushes.DarkBlue, 50, 120 - Rialzo)
        ' Page 1's grid offsets now use 32: the titles start at 150 - 32 = 118, and the frames
        ' drawn at the end start at 140 - 32 = 108.
        Rialzo = 32
        ' The increment comes before the page test, so _currentPage at 0 on entry selects the page
        ' 1 branch.
        _currentPage += 1

        Dim RigaAlza As Double

        If _currentPage = 1 Then

            ' Below 14 columns the width narrows to 70, so 13 columns end at 210 + 13 * 70 = 1120
            ' instead of 1185, staying inside the frame's right edge at 1125.
            If ColonneCF < 14 Then ColW = 70

            ' The band starts at x 210 and covers the columns up to UltimoMeseAct, plus 10 units.
            ' For example, UltimoMeseAct 3 with ColW 75 gives width 235, ending at 445, just past
            ' column 3's right edge at 435. The height is 40 rows (520) in Milano and 50 rows
            ' (650) elsewhere, which matches the 10 extra rows that Mese adds.
            If Sede.ToUpper = "MILANO" Then
                Dim imposta As New System.Drawing.Rectangle(210, CimaFascia, UltimoMeseAct * ColW + 10, 40 * PassoRiga)
                e.Graphics.FillRectangle(SolidBrush, imposta)
            Else
                Dim importo As New Rectangle(210, CimaFascia, UltimoMeseAct * ColW + 10, 50 * PassoRiga)
                e.Graphics.FillRectangle(SolidBrush, importo)
            End If

            '******* TITOLI GRID
            Alza = 150 - Rialzo
            ' RigaAlza is 140 - 32 = 108. It fixes the top of the two frames drawn after both
            ' branches.
            RigaAlza = 140 - Rialzo
            font4 = New Font("Arial", 10, GraphicsUnit.World)
            ' ''**** DESCRIZIONE
            With FrmCashFlow.Grd1
                ' Row 0 of Grd1 holds the headings. The label starts at x 50, and each month
                ' heading ends at its column edge. For example, with ColW 75, column 1's edge is
                ' 285, so a 40-wide heading starts at 245.
                TestoLeftMargin = 50
                e.Graphics.DrawString(.Cell(0, 0).Text, font4, _defaultBrush, TestoLeftMargin, Alza)
                TestoLeftMargin += 160
                ' ''********** MESI
                For Col2 = 1 To Colonne
                    TestoLeftMargin += ColW
                    stringSize = e.Graphics.MeasureString(.Cell(0, Col2).Text, font4)
                    e.Graphics.DrawString(.Cell(0, Col2).Text, font4, _defaultBrush, TestoLeftMargin - stringSize.Width, Alza)
                Next

                ' The extra 3 units open a small gap between the heading row and the bold row 1
                ' that follows.
                Alza += PassoRiga + 3

                TestoLeftMargin = 50

                ' The yellow band is 1 unit shorter than a row, so the separator drawn at Alza +
                ' PassoRiga - 1 stays visible.
                Dim Importo_inseriti As New Rectangle(45, Alza, 1080, PassoRiga - 1)
                e.Graphics.FillRectangle(BrushGiallo, Importo_inseriti)

                '******* DATA
                font4 = New Font("Arial", 10, System.Drawing.FontStyle.Bold, GraphicsUnit.World)
                TestoLeftMargin = 50
                e.Graphics.DrawString(.Cell(1, 0).Text, font4, _defaultBrush, TestoLeftMargin, Alza)
                TestoLeftMargin += 160

                For Col2 = 1 To Colonne
                    TestoLeftMargin += ColW

                    stringSize = e.Graphics.MeasureString(.Cell(1, Col2).Text, font4)
                    ' Any cell whose text contains an opening parenthesis is drawn with the red
                    ' brush; all others use the default brush. The same test repeats for every row
                    ' below.
                    If .Cell(1, Col2).Text.ToString.Contains("(") Then
                        e.Graphics.DrawString(.Cell(1, Col2).Text, font4, _defaultBrushRed, TestoLeftMargin - stringSize.Width, Alza)
                    Else
                        e.Graphics.DrawString(.Cell(1, Col2).Text, font4, _defaultBrush, TestoLeftMargin - stringSize.Width, Alza)
                    End If
                Next

                font4 = New Font("Arial", 10, GraphicsUnit.World)

                ' Rows 2 to 11 each step down one PassoRiga. Each separator is drawn one unit
                ' above the next row's top.
                For Riga = 2 To 11
                    Alza += PassoRiga
                    TestoLeftMargin = 50
                    e.Graphics.DrawString(.Cell(Riga, 0).Text, font4, _defaultBrush, TestoLeftMargin, Alza)
                    TestoLeftMargin += 160
                    For Col2 = 1 To Colonne
                        TestoLeftMargin += ColW
                        stringSize = e.Graphics.MeasureString(.Cell(Riga, Col2).Text, font4)
                        If .Cell(Riga, Col2).Text.ToString.Contains("(") Then
                            e.Graphics.DrawString(.Cell(Riga, Col2).Text, font4, _defaultBrushRed, TestoLeftMargin - stringSize.Width, Alza)
                        Else
                            e.Graphics.DrawString(.Cell(Riga, Col2).Text, font4, _defaultBrush, TestoLeftMargin - stringSize.Width, Alza)
                        End If
                    Next
                    ' The even rows 2 to 10 get dotted separators and the odd rows get solid grey
                    ' ones, so the lines alternate.
                    Select Case Riga
                        Case 2, 4, 6, 8, 10
                            DrawLine(e.Graphics, _dottedPen, 45, Alza + PassoRiga - 1, 1125, Alza + PassoRiga - 1)
                        Case Else
                            DrawLine(e.Graphics, PenGrigio, 45, Alza + PassoRiga - 1, 1125, Alza + PassoRiga - 1)
                    End Select
                Next

                ' A 20-unit gap separates the first block from the bold row 12, which gets its own
                ' yellow band.
                Alza += 20

                Dim Importo_inseritiNew As New Rectangle(45, Alza, 1080, PassoRiga - 1)
                e.Graphics.FillRectangle(BrushGiallo, Importo_inseritiNew)


                TestoLeftMargin = 50
                ''******* DESCRIZIONE
                font4 = New Font("Arial", 10, System.Drawing.FontStyle.Bold, GraphicsUnit.World)

                TestoLeftMargin = 50
                e.Graphics.DrawString(.Cell(12, 0).Text, font4, _defaultBrush, TestoLeftMargin, Alza)
                TestoLeftMargin += 160
                ' ''********** MESI
                For Col2 = 1 To Colonne
                    TestoLeftMargin += ColW
                    stringSize = e.Graphics.MeasureString(.Cell(12, Col2).Text, font4)
                    If .Cell(12, Col2).Text.ToString.Contains("(") Then
                        e.Graphics.DrawString(.Cell(12, Col2).Text, font4, _defaultBrushRed, TestoLeftMargin - stringSize.Width, Alza)
                    Else
                        e.Graphics.DrawString(.Cell(12, Col2).Text, font4, _defaultBrush, TestoLeftMargin - stringSize.Width, Alza)
                    End If
                Next


                font4 = New Font("Arial", 10, GraphicsUnit.World)
                ' This block covers 13 rows in Milano (13 to 25) and 23 rows elsewhere (13 to 35).
                For Riga = 13 To 25 + Mese
                    Alza += PassoRiga
                    TestoLeftMargin = 50
                    e.Graphics.DrawString(.Cell(Riga, 0).Text, font4, _defaultBrush, TestoLeftMargin, Alza)
                    TestoLeftMargin += 160
                    For Col2 = 1 To Colonne
                        TestoLeftMargin += ColW
                        stringSize = e.Graphics.MeasureString(.Cell(Riga, Col2).Text, font4)
                        If .Cell(Riga, Col2).Text.ToString.Contains("(") Then
                            e.Graphics.DrawString(.Cell(Riga, Col2).Text, font4, _defaultBrushRed, TestoLeftMargin - stringSize.Width, Alza)
                        Else
                            e.Graphics.DrawString(.Cell(Riga, Col2).Text, font4, _defaultBrush, TestoLeftMargin - stringSize.Width, Alza)
                        End If

                    Next
                    ' Only the odd rows 13 to 25 get dotted separators. Any row after 25, which
                    ' appears only when Mese is 10, falls to Case Else and gets a solid grey line;
                    ' row 27, for example, is solid.
                    Select Case Riga
                        Case 13, 15, 17, 19, 21, 23, 25
                            DrawLine(e.Graphics, _dottedPen, 45, Alza + PassoRiga - 1, 1125, Alza + PassoRiga - 1)
                        Case Else
                            DrawLine(e.Graphics, PenGrigio, 45, Alza + PassoRiga - 1, 1125, Alza + PassoRiga - 1)
                    End Select
                Next

                TestoLeftMargin = 50


                Alza += 20
                '********** TOTALE ENTRATE
                DrawRect(e.Graphics, _defaultPen, 45, Alza, 1080, 50)
                Alza += 10
                '******* DESCRIZIONE
                font4 = New Font("Arial", 10, System.Drawing.FontStyle.Bold, GraphicsUnit.World)
                e.Graphics.DrawString(.Cell(26 + Mese, 0).Text, font4, _defaultBrush, TestoLeftMargin, Alza)
                TestoLeftMargin += 160
                ' ''********** MESI
                For Col2 = 1 To Colonne
                    TestoLeftMargin += ColW
                    stringSize = e.Graphics.MeasureString(.Cell(26 + Mese, Col2).Text, font4)
                    If .Cell(26 + Mese, Col2).Text.ToString.Contains("(") Then
                        e.Graphics.DrawString(.Cell(26 + Mese, Col2).Text, font4, _defaultBrushRed, TestoLeftMargin - stringSize.Width, Alza)
                    Else
                        e.Graphics.DrawString(.Cell(26 + Mese, Col2).Text, font4, _defaultBrush, TestoLeftMargin - stringSize.Width, Alza)
                    End If
                Next

                Alza += PassoRiga
                TestoLeftMargin = 50
                e.Graphics.DrawString(.Cell(28 + Mese, 0).Text, font4, _defaultBrush, TestoLeftMargin, Alza)
                TestoLeftMargin += 160
                For Col2 = 1 To Colonne
                    TestoLeftMargin += ColW
                    stringSize = e.Graphics.MeasureString(.Cell(28 + Mese, Col2).Text, font4)
                    If .Cell(28 + Mese, Col2).Text.ToString.Contains("(") Then
                        e.Graphics.DrawString(.Cell(28 + Mese, Col2).Text, font4, _defaultBrushRed, TestoLeftMargin - stringSize.Width, Alza)
                    Else
                        e.Graphics.DrawString(.Cell(28 + Mese, Col2).Text, font4, _defaultBrush, TestoLeftMargin - stringSize.Width, Alza)
                    End If
                Next

                '********** USCITE COMITTED
                Alza += 20
                ' The loop runs exactly once, for row 30 + Mese.
                For Riga = 30 + Mese To 30 + Mese
                    Alza += PassoRiga
                    TestoLeftMargin = 50
                    e.Graphics.DrawString(.Cell(Riga, 0).Text, font4, _defaultBrush, TestoLeftMargin, Alza)
                    TestoLeftMargin += 160
                    For Col2 = 1 To Colonne
                        TestoLeftMargin += ColW
                        stringSize = e.Graphics.MeasureString(.Cell(Riga, Col2).Text, font4)
                        If .Cell(Riga, Col2).Text.ToString.Contains("(") Then
                            e.Graphics.DrawString(.Cell(Riga, Col2).Text, font4, _defaultBrushRed, TestoLeftMargin - stringSize.Width, Alza)
                        Else
                            e.Graphics.DrawString(.Cell(Riga, Col2).Text, font4, _defaultBrush, TestoLeftMargin - stringSize.Width, Alza)
                        End If
                    Next
                    DrawLine(e.Graphics, _dottedPen, 45, Alza + PassoRiga - 1, 1125, Alza + PassoRiga - 1)
                Next

                Alza += 20
                For Riga = 31 + Mese To 31 + Mese
                    Alza += PassoRiga
                    TestoLeftMargin = 50
                    ' Saldo_Banche_1_1 is printed 12 units above this row, inside the 20-unit gap.
                    ' Row 31 + Mese prints only its label, with no amounts.
                    e.Graphics.DrawString(Saldo_Banche_1_1, font4, _defaultBrush, TestoLeftMargin, Alza - 12)
                    TestoLeftMargin = 50
                    e.Graphics.DrawString(.Cell(Riga, 0).Text, font4, _defaultBrush, TestoLeftMargin, Alza)
                    DrawLine(e.Graphics, _dottedPen, 45, Alza + PassoRiga - 1, 1125, Alza + PassoRiga - 1)
                Next

                ' An empty row step leaves a blank line with its own dotted separator before rows
                ' 32 to 34.
                Alza += PassoRiga
                DrawLine(e.Graphics, _dottedPen, 45, Alza + PassoRiga - 1, 1125, Alza + PassoRiga - 1)

                For Riga = 32 + Mese To 34 + Mese
                    Alza += PassoRiga
                    TestoLeftMargin = 50
                    e.Graphics.DrawString(.Cell(Riga, 0).Text, font4, _defaultBrush, TestoLeftMargin, Alza)
                    TestoLeftMargin += 160
                    For Col2 = 1 To Colonne
                        TestoLeftMargin += ColW
                        stringSize = e.Graphics.MeasureString(.Cell(Riga, Col2).Text, font4)
                        ' In rows 32 to 34 + Mese, empty cells are skipped before the parenthesis
                        ' test; every other row goes straight to the test.
                        If .Cell(Riga, Col2).Text <> "" Then
                            If .Cell(Riga, Col2).Text.ToString.Contains("(") Then
                                e.Graphics.DrawString(.Cell(Riga, Col2).Text, font4, _defaultBrushRed, TestoLeftMargin - stringSize.Width, Alza)
                            Else
                                e.Graphics.DrawString(.Cell(Riga, Col2).Text, font4, _defaultBrush, TestoLeftMargin - stringSize.Width, Alza)
                            End If
                        End If
                    Next
                    DrawLine(e.Graphics, _dottedPen, 45, Alza + PassoRiga - 1, 1125, Alza + PassoRiga - 1)
                Next

                '********** SALDO FINALE

                Alza += PassoRiga

                DrawLine(e.Graphics, _dottedPen, 45, Alza + PassoRiga - 1, 1125, Alza + PassoRiga - 1)
                ' The grey band runs from x 46 to 1124, one unit inside the frame lines. It starts
                ' one unit above the next row and is PassoRiga + 1 high, so it covers the final
                ' balance row drawn right after the next step.
                Dim SolidBrush2 As New SolidBrush(Color.FromArgb(240, 240, 240))
                Dim Importo_inseriti3 As New Rectangle(46, Alza + PassoRiga - 1, 1078, PassoRiga + 1)
                e.Graphics.FillRectangle(SolidBrush2, Importo_inseriti3)
                Alza += PassoRiga

                TestoLeftMargin = 50
                e.Graphics.DrawString(.Cell(35 + Mese, 0).Text, font4, _defaultBrush, TestoLeftMargin, Alza)
                TestoLeftMargin += 160
                For Col2 = 1 To Colonne
                    TestoLeftMargin += ColW
                    stringSize = e.Graphics.MeasureString(.Cell(35 + Mese, Col2).Text, font4)
                    If .Cell(35 + Mese, Col2).Text.ToString.Contains("(") Then
                        e.Graphics.DrawString(.Cell(35 + Mese, Col2).Text, font4, _defaultBrushRed, TestoLeftMargin - stringSize.Width, Alza)
                    Else
                        e.Graphics.DrawString(.Cell(35 + Mese, Col2).Text, font4, _defaultBrush, TestoLeftMargin - stringSize.Width, Alza)

                    End If
                Next
            End With
            ' The additional entries appear only when no company is selected and Mese is 0, which
            ' means Milano.
            If FrmCashFlow.ComboBox1.Text = "" And Mese = 0 Then
                Alza += PassoRiga
                ' A rectangle 2 units high acts as a heavy rule above the "Scritture aggiuntive"
                ' heading.
                DrawRect(e.Graphics, _defaultPen, 45, Alza, 1080, 2)

                TestoLeftMargin = 50

                Alza += 5
                e.Graphics.DrawString("Scritture aggiuntive", font4, _defaultBrush, TestoLeftMargin, Alza)

                With FrmCashFlow.Grd2
                    Alza += 5
                    ' On page 1, only Grd2 rows 1 to 5 are listed, over the same columns as Grd1.
                    For Riga = 1 To 5
                        Alza += PassoRiga
                        TestoLeftMargin = 50
                        e.Graphics.DrawString(.Cell(Riga, 0).Text, font4, _defaultBrush, TestoLeftMargin, Alza)
                        TestoLeftMargin += 160
                        For Col2 = 1 To Colonne
                            TestoLeftMargin += ColW
                            stringSize = e.Graphics.MeasureString(.Cell(Riga, Col2).Text, font4)
                            If .Cell(Riga, Col2).Text.ToString.Contains("(") Then
                                e.Graphics.DrawString(.Cell(Riga, Col2).Text, font4, _defaultBrushRed, TestoLeftMargin - stringSize.Width, Alza)
                            Else
                                e.Graphics.DrawString(.Cell(Riga, Col2).Text, font4, _defaultBrush, TestoLeftMargin - stringSize.Width, Alza)
                            End If
                        Next
                        DrawLine(e.Graphics, _dottedPen, 45, Alza + PassoRiga - 1, 1125, Alza + PassoRiga - 1)
                    Next
                    ' The rule sits 20 units below the last Grd2 row, and the next step moves Alza
                    ' past it.
                    DrawRect(e.Graphics, _defaultPen, 45, Alza + 20, 1080, 1)

                    Alza += 20
                    Alza += PassoRiga

                    TestoLeftMargin = 50
                    ' The label comes from Grd2 row 6, but the amounts come from Grd1 row 37.
                    e.Graphics.DrawString(.Cell(6, 0).Text, font4, _defaultBrush, TestoLeftMargin, Alza)
                    TestoLeftMargin += 160
                    For Col2 = 1 To Colonne
                        TestoLeftMargin += ColW
                        stringSize = e.Graphics.MeasureString(FrmCashFlow.Grd1.Cell(37, Col2).Text, font4)
                        If FrmCashFlow.Grd1.Cell(37, Col2).Text.ToString.Contains("(") Then
                            e.Graphics.DrawString(FrmCashFlow.Grd1.Cell(37, Col2).Text, font4, _defaultBrushRed, TestoLeftMargin - stringSize.Width, Alza)
                        Else
                            e.Graphics.DrawString(FrmCashFlow.Grd1.Cell(37, Col2).Text, font4, _defaultBrush, TestoLeftMargin - stringSize.Width, Alza)
                        End If
                    Next

                End With
            End If
        ElseIf ColonneCF > 13 Then


            ' No Rialzo is taken off here, so page 2's grid starts at 150 and its frames at 140.
            ' That is 32 units lower than on page 1.
            Alza = 150
            RigaAlza = 140

            font4 = New Font("Arial", 10, GraphicsUnit.World)

            ' Page 2 prints columns 13 to 25, which is 13 columns. At ColW 70 the last right edge
            ' is 210 + 13 * 70 = 1120.
            Colonne = 25

            ColW = 70

            With FrmCashFlow.Grd1

                TestoLeftMargin = 50
                e.Graphics.DrawString(.Cell(0, 0).Text, font4, _defaultBrush, TestoLeftMargin, Alza)
                TestoLeftMargin += 160
                ' ''********** MESI
                For Col2 = 13 To Colonne

                    ' TestoLeftMargin starts at 210 here, just as on page 1, so column 13 is drawn
                    ' in the first slot, ending at 280.
                    TestoLeftMargin += ColW
                    stringSize = e.Graphics.MeasureString(.Cell(0, Col2).Text, font4)
                    e.Graphics.DrawString(.Cell(0, Col2).Text, font4, _defaultBrush, TestoLeftMargin - stringSize.Width, Alza)
                Next

                Alza += PassoRiga + 3

                TestoLeftMargin = 50

                Dim Importo_inseriti As New Rectangle(45, Alza, 1080, PassoRiga - 1)
                e.Graphics.FillRectangle(BrushGiallo, Importo_inseriti)


                '******* DATA
                font4 = New Font("Arial", 10, System.Drawing.FontStyle.Bold, GraphicsUnit.World)
                e.Graphics.DrawString(.Cell(1, 0).Text, font4, _defaultBrush, TestoLeftMargin, Alza)
                TestoLeftMargin += 160

                For Col2 = 13 To Colonne
                    TestoLeftMargin += ColW
                    stringSize = e.Graphics.MeasureString(.Cell(1, Col2).Text, font4)
                    If .Cell(1, Col2).Text.ToString.Contains("(") Then
                        e.Graphics.DrawString(.Cell(1, Col2).Text, font4, _defaultBrushRed, TestoLeftMargin - stringSize.Width, Alza)
                    Else
                        e.Graphics.DrawString(.Cell(1, Col2).Text, font4, _defaultBrush, TestoLeftMargin - stringSize.Width, Alza)
                    End If
                Next


                font4 = New Font("Arial", 10, GraphicsUnit.World)

                For Riga = 2 To 11
                    Alza += PassoRiga
                    TestoLeftMargin = 50

                    e.Graphics.DrawString(.Cell(Riga, 0).Text, font4, _defaultBrush, TestoLeftMargin, Alza)
                    TestoLeftMargin += 160

                    For Col2 = 13 To Colonne
                        TestoLeftMargin += ColW
                        stringSize = e.Graphics.MeasureString(.Cell(Riga, Col2).Text, font4)
                        If .Cell(Riga, Col2).Text.ToString.Contains("(") Then
                            e.Graphics.DrawString(.Cell(Riga, Col2).Text, font4, _defaultBrushRed, TestoLeftMargin - stringSize.Width, Alza)
                        Else
                            e.Graphics.DrawString(.Cell(Riga, Col2).Text, font4, _defaultBrush, TestoLeftMargin - stringSize.Width, Alza)
                        End If
                    Next

                    ' On page 2, every separator is dotted, with no alternation.
                    DrawLine(e.Graphics, _dottedPen, 45, Alza + PassoRiga - 1, 1125, Alza + PassoRiga - 1)
                Next

                TestoLeftMargin = 50
                Alza += 20

                Dim Importo_inseriti2 As New Rectangle(45, Alza, 1080, PassoRiga - 1)
                e.Graphics.FillRectangle(BrushGiallo, Importo_inseriti2)

                '******* DESCRIZIONE
                font4 = New Font("Arial", 10, System.Drawing.FontStyle.Bold, GraphicsUnit.World)
                e.Graphics.DrawString(.Cell(12, 0).Text, font4, _defaultBrush, TestoLeftMargin, Alza)
                TestoLeftMargin += 160
                ' ''********** MESI
                For Col2 = 13 To Colonne
                    TestoLeftMargin += ColW
                    stringSize = e.Graphics.MeasureString(.Cell(12, Col2).Text, font4)
                    If .Cell(12, Col2).Text.ToString.Contains("(") Then
                        e.Graphics.DrawString(.Cell(12, Col2).Text, font4, _defaultBrushRed, TestoLeftMargin - stringSize.Width, Alza)
                    Else
                        e.Graphics.DrawString(.Cell(12, Col2).Text, font4, _defaultBrush, TestoLeftMargin - stringSize.Width, Alza)
                    End If
                Next

                font4 = New Font("Arial", 10, GraphicsUnit.World)

                ' Page 2 repeats page 1's row ranges for the second set of columns.
                For Riga = 13 To 25 + Mese
                    Alza += PassoRiga
                    TestoLeftMargin = 50
                    e.Graphics.DrawString(.Cell(Riga, 0).Text, font4, _defaultBrush, TestoLeftMargin, Alza)
                    TestoLeftMargin += 160
                    For Col2 = 13 To Colonne
                        TestoLeftMargin += ColW
                        stringSize = e.Graphics.MeasureString(.Cell(Riga, Col2).Text, font4)
                        If .Cell(Riga, Col2).Text.ToString.Contains("(") Then
                            e.Graphics.DrawString(.Cell(Riga, Col2).Text, font4, _defaultBrushRed, TestoLeftMargin - stringSize.Width, Alza)
                        Else
                            e.Graphics.DrawString(.Cell(Riga, Col2).Text, font4, _defaultBrush, TestoLeftMargin - stringSize.Width, Alza)
                        End If
                    Next

                    DrawLine(e.Graphics, _dottedPen, 45, Alza + PassoRiga - 1, 1125, Alza + PassoRiga - 1)
                Next

                '********** TOTALE ENTRATE
                TestoLeftMargin = 50
                Alza += 20
                DrawRect(e.Graphics, _defaultPen, 45, Alza, 1080, 50)
                Alza += 10
                '******* DESCRIZIONE
                font4 = New Font("Arial", 10, System.Drawing.FontStyle.Bold, GraphicsUnit.World)
                e.Graphics.DrawString(.Cell(26 + Mese, 0).Text, font4, _defaultBrush, TestoLeftMargin, Alza)
                TestoLeftMargin += 160
                ' ''********** MESI
                For Col2 = 13 To Colonne
                    TestoLeftMargin += ColW
                    stringSize = e.Graphics.MeasureString(.Cell(26 + Mese, Col2).Text, font4)
                    If .Cell(26 + Mese, Col2).Text.ToString.Contains("(") Then
                        e.Graphics.DrawString(.Cell(26 + Mese, Col2).Text, font4, _defaultBrushRed, TestoLeftMargin - stringSize.Width, Alza)
                    Else
                        e.Graphics.DrawString(.Cell(26 + Mese, Col2).Text, font4, _defaultBrush, TestoLeftMargin - stringSize.Width, Alza)
                    End If
                Next


                Alza += PassoRiga
                TestoLeftMargin = 50
                e.Graphics.DrawString(.Cell(28 + Mese, 0).Text, font4, _defaultBrush, TestoLeftMargin, Alza)
                TestoLeftMargin += 160
                ' This row stops at column 24 (Colonne - 1), so column 25 stays blank for row 28 +
                ' Mese.
                For Col2 = 13 To Colonne - 1
                    TestoLeftMargin += ColW
                    stringSize = e.Graphics.MeasureString(.Cell(28 + Mese, Col2).Text, font4)
                    If .Cell(28 + Mese, Col2).Text.ToString.Contains("(") Then
                        e.Graphics.DrawString(.Cell(28 + Mese, Col2).Text, font4, _defaultBrushRed, TestoLeftMargin - stringSize.Width, Alza)
                    Else
                        e.Graphics.DrawString(.Cell(28 + Mese, Col2).Text, font4, _defaultBrush, TestoLeftMargin - stringSize.Width, Alza)
                    End If
                Next

                '********** USCITE COMITTED
                Alza += 20
                For Riga = 30 + Mese To 30 + Mese
                    Alza += PassoRiga
                    TestoLeftMargin = 50
                    e.Graphics.DrawString(.Cell(Riga, 0).Text, font4, _defaultBrush, TestoLeftMargin, Alza)
                    TestoLeftMargin += 160
                    For Col2 = 13 To Colonne
                        TestoLeftMargin += ColW
                        stringSize = e.Graphics.MeasureString(.Cell(Riga, Col2).Text, font4)
                        If .Cell(Riga, Col2).Text.ToString.Contains("(") Then
                            e.Graphics.DrawString(.Cell(Riga, Col2).Text, font4, _defaultBrushRed, TestoLeftMargin - stringSize.Width, Alza)
                        Else
                            e.Graphics.DrawString(.Cell(Riga, Col2).Text, font4, _defaultBrush, TestoLeftMargin - stringSize.Width, Alza)
                        End If
                    Next
                    DrawLine(e.Graphics, _dottedPen, 45, Alza + PassoRiga - 1, 1125, Alza + PassoRiga - 1)
                Next

                ' The gap here is 10 rather than 20, and page 2 prints no Saldo_Banche_1_1 line
                ' above this row.
                Alza += 10
                For Riga = 31 + Mese To 31 + Mese
                    Alza += PassoRiga
                    TestoLeftMargin = 50
                    e.Graphics.DrawString(.Cell(Riga, 0).Text, font4, _defaultBrush, TestoLeftMargin, Alza)
                    DrawLine(e.Graphics, _dottedPen, 45, Alza + PassoRiga - 1, 1125, Alza + PassoRiga - 1)
                Next

                Alza += PassoRiga

                DrawLine(e.Graphics, _dottedPen, 45, Alza + PassoRiga - 1, 1125, Alza + PassoRiga - 1)

                For Riga = 32 + Mese To 34 + Mese
                    Alza += PassoRiga
                    TestoLeftMargin = 50
                    e.Graphics.DrawString(.Cell(Riga, 0).Text, font4, _defaultBrush, TestoLeftMargin, Alza)
                    TestoLeftMargin += 160
                    For Col2 = 13 To Colonne
                        TestoLeftMargin += ColW
                        stringSize = e.Graphics.MeasureString(.Cell(Riga, Col2).Text, font4)
                        If .Cell(Riga, Col2).Text.ToString.Contains("(") Then
                            e.Graphics.DrawString(.Cell(Riga, Col2).Text, font4, _defaultBrushRed, TestoLeftMargin - stringSize.Width, Alza)
                        Else
                            e.Graphics.DrawString(.Cell(Riga, Col2).Text, font4, _defaultBrush, TestoLeftMargin - stringSize.Width, Alza)
                        End If

                    Next
                    DrawLine(e.Graphics, _dottedPen, 45, Alza + PassoRiga - 1, 1125, Alza + PassoRiga - 1)
                Next

                Alza += PassoRiga

                '********** SALDO FINALE

                DrawLine(e.Graphics, _dottedPen, 45, Alza + PassoRiga - 1, 1125, Alza + PassoRiga - 1)
                Dim SolidBrush2 As New SolidBrush(Color.FromArgb(240, 240, 240))
                ' This is the same inset grey band as on page 1, placed behind the final balance
                ' row drawn next.
                Dim Importo_inseriti3 As New Rectangle(46, Alza + PassoRiga - 1, 1078, PassoRiga + 1)
                e.Graphics.FillRectangle(SolidBrush2, Importo_inseriti3)
                Alza += PassoRiga

                TestoLeftMargin = 50
                e.Graphics.DrawString(.Cell(35 + Mese, 0).Text, font4, _defaultBrush, TestoLeftMargin, Alza)
                TestoLeftMargin += 160
                For Col2 = 13 To Colonne
                    TestoLeftMargin += ColW
                    stringSize = e.Graphics.MeasureString(.Cell(35 + Mese, Col2).Text, font4)
                    If .Cell(35 + Mese, Col2).Text.ToString.Contains("(") Then
                        e.Graphics.DrawString(.Cell(35 + Mese, Col2).Text, font4, _defaultBrushRed, TestoLeftMargin - stringSize.Width, Alza)
                    Else
                        e.Graphics.DrawString(.Cell(35 + Mese, Col2).Text, font4, _defaultBrush, TestoLeftMargin - stringSize.Width, Alza)

                    End If
                Next
            End With
            ' As on the first page, the extra entries show for the whole group when Mese is 0. Grd2
            ' rows 1 to 8 print, over columns 13 to 24.
            If FrmCashFlow.ComboBox1.Text = "" And Mese = 0 Then
                Alza += PassoRiga
                DrawRect(e.Graphics, _defaultPen, 45, Alza, 1080, 2)

                TestoLeftMargin = 50

                Alza += 20
                e.Graphics.DrawString("Scritture aggiuntive", font4, _defaultBrush, TestoLeftMargin, Alza)

                With FrmCashFlow.Grd2
                    Alza += 5
                    For Riga = 1 To 8
                        Alza += PassoRiga
                        TestoLeftMargin = 50
                        e.Graphics.DrawString(.Cell(Riga, 0).Text, font4, _defaultBrush, TestoLeftMargin, Alza)
                        TestoLeftMargin += 160
                        For Col2 = 13 To Colonne - 1
                            TestoLeftMargin += ColW
                            stringSize = e.Graphics.MeasureString(.Cell(Riga, Col2).Text, font4)
                            If .Cell(Riga, Col2).Text.ToString.Contains("(") Then
                                e.Graphics.DrawString(.Cell(Riga, Col2).Text, font4, _defaultBrushRed, TestoLeftMargin - stringSize.Width, Alza)
                            Else
                                e.Graphics.DrawString(.Cell(Riga, Col2).Text, font4, _defaultBrush, TestoLeftMargin - stringSize.Width, Alza)
                            End If
                        Next
                        DrawLine(e.Graphics, _dottedPen, 45, Alza + PassoRiga - 1, 1125, Alza + PassoRiga - 1)
                    Next
                    DrawRect(e.Graphics, _defaultPen, 45, Alza + 20, 1080, 1)

                    Alza += 20

                    Alza += PassoRiga

                    TestoLeftMargin = 50
                    e.Graphics.DrawString(.Cell(6, 0).Text, font4, _defaultBrush, TestoLeftMargin, Alza)
                    TestoLeftMargin += 160
                    ' As on page 1, the amounts for the Grd2 row 6 label come from Grd1 row 37,
                    ' here over columns 13 to 24.
                    For Col2 = 13 To Colonne - 1
                        TestoLeftMargin += ColW
                        stringSize = e.Graphics.MeasureString(FrmCashFlow.Grd1.Cell(37, Col2).Text, font4)
                        If FrmCashFlow.Grd1.Cell(37, Col2).Text.ToString.Contains("(") Then
                            e.Graphics.DrawString(FrmCashFlow.Grd1.Cell(37, Col2).Text, font4, _defaultBrushRed, TestoLeftMargin - stringSize.Width, Alza)
                        Else
                            e.Graphics.DrawString(FrmCashFlow.Grd1.Cell(37, Col2).Text, font4, _defaultBrush, TestoLeftMargin - stringSize.Width, Alza)
                        End If
                    Next

                End With
            End If
        End If


        ' This is the only place that requests another page. For example, with ColonneCF 27, page
        ' 1 prints columns 1 to 12, the request triggers a second call, and that call prints
        ' columns 13 to 25 and then ends the document.
        If _currentPage = 1 And ColonneCF > 13 Then
            e.HasMorePages = True
        Else
            e.HasMorePages = False
        End If

        ' Three frames close the page. The first is a 30-high box around the last printed row. The
        ' second is a 25-high band around the heading row. The third is the outer frame from
        ' RigaAlza, with height Alza - 125, so its bottom lies at Alza - 17 on page 1 and Alza +
        ' 15 on page 2.
        DrawRect(e.Graphics, _defaultPen, 45, Alza - 10, 1080, 30)
        DrawRect(e.Graphics, _defaultPen, 45, RigaAlza, 1080, 25)
        DrawRect(e.Graphics, _defaultPen, 45, RigaAlza, 1080, Alza - 125)

        font4 = New Font("Arial", 10, GraphicsUnit.World)
        stringSize = e.Graphics.MeasureString("X", font4)
        Alza += stringSize.Height

        ' PaginaCorrente is reset to 1 and UltimaPagina takes the count after this call. After a
        ' two-page run, the label therefore reads "Pagina 1 di 2".
        PaginaCorrente = 1
        UltimaPagina = _currentPage



        Label1.Text = "Pagina 1 di " & UltimaPagina


    End Sub

End Class
