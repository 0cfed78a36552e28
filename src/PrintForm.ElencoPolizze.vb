' Prints a list of insurance policies, one table row per item of Frm_Scadenze.ListView1, as a
' PrintPage handler that runs once per sheet. Each row's data comes from SC_Scadenze plus lookups
' in Sc_TipoContratto and SC_ScadenzeDettagli. The class fields UltimoR, _currentPage and
' TotCommessa(0) carry the next row index, the page count and the running premium total from one
' call to the next. Pages numbered before PrinterSettings.FromPage are laid out and cleared on the
' same sheet. The last page printed ends with the "Totale premi" line.
Imports System.Drawing.Printing
Imports System.Globalization
Imports System.IO
Imports ADODB

Partial Public Class PrintForm
    Inherits System.Windows.Forms.Form

    Private Sub StampaElencoPolizze(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim xInt As Integer
        Dim strSQL As String
' Jump target for a page before FromPage: control comes back here to lay out the next page on the
' same sheet.
InizioPagina:
        ' _currentPage goes up once per laid-out page, including pages that are cleared and never
        ' sent to the printer.
        _currentPage = _currentPage + 1
        'Definisco informazioni per l'intestazione
        Dim LeftMargin As Single = 0
        Dim RightMargin As Single = 0

        Dim TopMargin As Single = 0
        Dim BottomMargin As Single = 0
        Dim PrintingArea As Single = 0

        ' Get Margins boundaries
        Dim deviceInfo As MarginInfo
        Dim hDCSurface As IntPtr
        Dim HPos As Single = 0


        ' Get a handle to a device context and
        ' pass it to be used by an instance of
        ' the MarginInfo structure if the Graphics
        ' object.

        hDCSurface = e.Graphics.GetHdc()
        ' The Finally releases the device context even if MarginInfo throws, because the Graphics
        ' object cannot be drawn on while it holds an HDC.
        Try
            deviceInfo = New MarginInfo(hDCSurface.ToInt32)
        Finally
            e.Graphics.ReleaseHdc(hDCSurface)
        End Try
        CentesimiDiPollice(e.Graphics)

        ' Translate the origin to the upper left
        ' corner of the drawable area
        e.Graphics.TranslateTransform(-deviceInfo.Left, -deviceInfo.Top)

        ' Get the margin boundaries.
        Dim SfondoBordo = New Pen(Brushes.Black, 1)
        SfondoBordo.DashStyle = Drawing2D.DashStyle.Dot

        Dim Rs1 As New ADODB.Recordset
        LeftMargin = e.MarginBounds.Left
        RightMargin = e.MarginBounds.Right
        ' The top margin is taken relative to the printable area, matching the translation applied
        ' above.
        TopMargin = e.MarginBounds.Top - deviceInfo.Top
        BottomMargin = e.MarginBounds.Bottom
        PrintingArea = BottomMargin - TopMargin
        '-------------------------------------------------------------------------
        'Nel caso che non vengano passate le coordinate del box
        'utilizzo le impostazioni dei margini per definire lo spazio
        'di stampa
        pageWidth = RightMargin - LeftMargin

        Dim headerHeight As Single = _headerFont.GetHeight(e.Graphics)
        Dim rowHeight As Single = _bodyFont.GetHeight(e.Graphics)
        Dim headerBounds As New RectangleF(LeftMargin, TopMargin, pageWidth, headerHeight)
        Dim bodyBounds As New RectangleF(LeftMargin, headerBounds.Bottom, pageWidth, PrintingArea - headerBounds.Height - rowHeight)
        Dim footerBounds As New RectangleF(LeftMargin, bodyBounds.Bottom, pageWidth, rowHeight * 2)

        Dim lineHeight As Single = rowHeight
        Dim linesPerPage As Integer = Convert.ToInt32(bodyBounds.Height / lineHeight) - 1

        Dim Rs0 As New ADODB.Recordset
        Dim Rs3 As New ADODB.Recordset
        Dim NomePortafoglio As String

        _Font = New System.Drawing.Font("Arial", 10, GraphicsUnit.World)
        ' The portfolio code is the first two characters of the combo box text; an empty selection
        ' falls back to "IE". That code selects the company row whose logo or name heads the page.
        If Frm_Scadenze.ComboBox1.Text <> "" Then
            NomePortafoglio = Frm_Scadenze.ComboBox1.Text.Substring(0, 2)

        Else
            NomePortafoglio = "IE"
        End If

        Rs3.Open("Select Descrizione, Logo from AA_Aziende where Codice = '" & NomePortafoglio.Replace("'", "''") & "'", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If Not IsDBNull(Rs3.Fields("Logo").Value) Then
            Dim imgByte As Byte() = Rs3.Fields("Logo").Value
            Rs3.Close()
            Dim ImageStream As MemoryStream = New MemoryStream(imgByte)
            Dim PicW As Integer = Image.FromStream(ImageStream).Width
            ' The logo is scaled to 150 units wide, keeping its aspect ratio. For example, a 600 x
            ' 200 image gives PercRid 0.25, so it is drawn 150 x 50 at (50, 30).
            Dim PercRid As Double = 150 / PicW
            PicW = PicW * PercRid
            Dim PicH As Integer = Image.FromStream(ImageStream).Height
            PicH = PicH * PercRid
            e.Graphics.DrawImage(Image.FromStream(ImageStream), 50, 30, PicW, PicH)
        Else
            ' With no stored logo, the company description is printed in bold instead.
            _Font = New System.Drawing.Font("Arial", 16, FontStyle.Bold, GraphicsUnit.World)
            e.Graphics.DrawString(CStr(Rs3.Fields("Descrizione").Value), _Font, _defaultBrush, 50, 80)
        End If
        _Font = New System.Drawing.Font("Arial", 14, FontStyle.Bold, GraphicsUnit.World)
        CurrentX = 450
        e.Graphics.DrawString("ELENCO POLIZZE", _Font, _defaultBrush, CurrentX, 80)
        HPos = CurrentY + TextMeasurement.Height + 1

        DisegnaBordo(e, _defaultPen, 375, 76, 550, 25, 0)

        _Font = New System.Drawing.Font("Arial", 8, GraphicsUnit.World)
        ' The footer line is written at a fixed height of 1100, with the print time.
        e.Graphics.DrawString("Ufficio tesoreria - " & Format(Now, "dd/MM/yyyy HH:mm:ss"), _Font, Brushes.DarkBlue, 50, 1100)
        ' ------------------------------------------------------------ Fine intestazione
        CurrentY = 150
        Y1 = 148
        _Font = New System.Drawing.Font("Arial", 10, FontStyle.Bold, GraphicsUnit.World)
        ' Column widths are indexed 1 to 11 and follow the header order below. Stampa and
        ' StampaMultilinea receive only the column number.
        LCol(1) = 60
        LCol(2) = 100
        LCol(3) = 200
        LCol(4) = 80
        LCol(5) = 150
        LCol(6) = 80
        LCol(7) = 80
        LCol(8) = 200
        LCol(9) = 280
        LCol(10) = 200
        LCol(11) = 80

        ' The widths add up to 1510, so the row lines run from 45 to 1560, on a skipped page too.
        xInt = 0
        For i = 1 To 11
            xInt = xInt + LCol(i)
        Next

        CurrentY += 10
        CurrentX = 50
        ' Header row, drawn at CurrentY 160. Column 11 uses the "D" flag, the same one used for
        ' the amounts below it.
        Stampa(e, 1, 0, _Font, _defaultBrush, "S", "Azienda", CLng(CurrentY), False, Nothing, False)
        Stampa(e, 2, 0, _Font, _defaultBrush, "S", "Tipo", CLng(CurrentY), False, Nothing, False)
        Stampa(e, 3, 0, _Font, _defaultBrush, "S", "Soggetto", CLng(CurrentY), False, Nothing, False)
        Stampa(e, 4, 0, _Font, _defaultBrush, "S", "N.Polizza", CLng(CurrentY), False, Nothing, False)
        Stampa(e, 5, 0, _Font, _defaultBrush, "S", "Broker", CLng(CurrentY), False, Nothing, False)
        Stampa(e, 6, 0, _Font, _defaultBrush, "S", "Decorrenza", CLng(CurrentY), False, Nothing, False)
        Stampa(e, 7, 0, _Font, _defaultBrush, "S", "Scadenza", CLng(CurrentY), False, Nothing, False)
        Stampa(e, 8, 0, _Font, _defaultBrush, "S", "Descrizione", CLng(CurrentY), False, Nothing, False)
        Stampa(e, 9, 0, _Font, _defaultBrush, "S", "Note", CLng(CurrentY), False, Nothing, False)
        Stampa(e, 10, 0, _Font, _defaultBrush, "S", "Tesoreria", CLng(CurrentY), False, Nothing, False)
        Stampa(e, 11, 0, _Font, _defaultBrush, "D", "Premio annuo", CLng(CurrentY), False, Nothing, False)
        ' The rule under the header sits at 178, which is Y1 plus 30.
        e.Graphics.DrawLine(Pens.Black, 45, Y1 + 30, xInt + 50, Y1 + 30)

        ' YTesta keeps the top of the table frame at 148, for the border lines drawn after the
        ' loop.
        YTesta = Y1

        _Font = New System.Drawing.Font("Calibri", 11, GraphicsUnit.World)

        TextMeasurement = e.Graphics.MeasureString("X", _Font)

        ' The first data row starts one Calibri line height plus 10 below the header text.
        CurrentY = CurrentY + TextMeasurement.Height + 10

        Dim Y2 As Single

        ' Rows resume at UltimoR, so each page continues from the row after the last one printed
        ' on the previous page.
        For i = UltimoR To Frm_Scadenze.ListView1.Items.Count - 1
            strSQL = "Select * from SC_Scadenze where Codice = " & Frm_Scadenze.ListView1.Items(i).SubItems(1).Text
            RS.Open(strSQL, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            'riga 1
            Stampa(e, 1, 0, _Font, _defaultBrush, "S", RS.Fields("Azienda").Value, CLng(CurrentY), vbFalse, Nothing, False)
            ' The contract type code is quoted with doubled apostrophes to look up its description
            ' for the Tipo column.
            Rs1.Open("Select * from Sc_TipoContratto where CodiceTipoContratto = '" & Convert.ToString(RS.Fields("TipoContratto").Value).Replace("'", "''") & "'", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            Stampa(e, 2, 0, _Font, _defaultBrush, "S", Rs1.Fields("Descrizione").Value, CLng(CurrentY), vbFalse, Nothing, False)
            Rs1.Close()
            Stampa(e, 3, 0, _Font, _defaultBrush, "S", RS.Fields("RagSocSoggetto").Value, CLng(CurrentY), vbFalse, Nothing, False)
            ' Detail rows Riga 1 and Riga 2 of the same record supply the N.Polizza and Broker
            ' columns.
            Rs0.Open("Select Valore from SC_ScadenzeDettagli where CodiceScadenze = " & RS.Fields("Codice").Value & " and Riga = 1", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            Stampa(e, 4, 0, _Font, _defaultBrush, "S", Rs0.Fields("Valore").Value, CLng(CurrentY), vbFalse, Nothing, False)
            Rs0.Close()
            Rs0.Open("Select Valore from SC_ScadenzeDettagli where CodiceScadenze = " & RS.Fields("Codice").Value & " and Riga = 2", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            Stampa(e, 5, 0, _Font, _defaultBrush, "S", Rs0.Fields("Valore").Value, CLng(CurrentY), vbFalse, Nothing, False)
            Rs0.Close()
            Stampa(e, 6, 0, _Font, _defaultBrush, "S", RS.Fields("DataContratto").Value, CLng(CurrentY), vbFalse, Nothing, False)
            Stampa(e, 7, 0, _Font, _defaultBrush, "S", RS.Fields("Scadenza").Value, CLng(CurrentY), vbFalse, Nothing, False)
            ' The three multiline columns can wrap to different heights. Y2 keeps the lowest
            ' bottom edge returned among them, so the row is as tall as its longest text.
            Y1 = StampaMultilinea(e, 8, 0, _Font, _defaultBrush, "S", RS.Fields("Oggetto").Value, CLng(CurrentY), vbFalse, Nothing, False)
            Y2 = Y1
            Y1 = StampaMultilinea(e, 9, 0, _Font, _defaultBrush, "S", RS.Fields("Note").Value, CLng(CurrentY), vbFalse, Nothing, False)
            If Y1 > Y2 Then Y2 = Y1
            Y1 = StampaMultilinea(e, 10, 0, _Font, _defaultBrush, "S", RS.Fields("NoteTesoreria").Value, CLng(CurrentY), vbFalse, Nothing, False)
            If Y1 > Y2 Then Y2 = Y1
            Dim Importo As Double = RS.Fields("Importo").Value
            ' The amount has thousands grouping and two decimals in the installed UI culture. For
            ' example, 1234.5 becomes "1.234,50" under Italian settings.
            Stampa(e, 11, 0, _Font, _defaultBrush, "D", Importo.ToString("#,##0.00", CultureInfo.InstalledUICulture), CLng(CurrentY), vbFalse, Nothing, False)
            ' The total grows with every row laid out, including rows on pages that are cleared
            ' before FromPage.
            TotCommessa(0) += RS.Fields("Importo").Value
            RS.Close()
            ' The rule goes 18 below the tallest cell, and the next row starts 2 below it. A
            ' tallest bottom of 300 gives a rule at 318 and a next row at 320.
            Y2 = Y2 + 18
            e.Graphics.DrawLine(Pens.Black, 45, Y2, xInt + 50, Y2)
            Y2 = Y2 + 2
            CurrentY = Y2
            ' The page break is checked only after a row is complete, so a row is never split.
            ' UltimoR points at the next unprinted row.
            If CurrentY > 1000 Then
                UltimoR = i + 1
                Exit For
            End If

        Next

        ' The frame's bottom edge is the last row's rule, because CurrentY was set 2 below it.
        Y2 = CurrentY - 2
        ' xInt becomes the right edge of the frame, 1560.
        xInt = xInt + 50
        e.Graphics.DrawLine(Pens.Black, 45, Y2, xInt, Y2)
        e.Graphics.DrawLine(Pens.Black, 45, YTesta, xInt, YTesta)
        e.Graphics.DrawLine(Pens.Black, 45, YTesta, 45, Y2)
        e.Graphics.DrawLine(Pens.Black, xInt, YTesta, xInt, Y2)


        ' Label1 shows the number of pages laid out so far.
        UltimaPagina = _currentPage
        Label1.Text = "Pagina 1 di " & UltimaPagina
        If PDoc.PrinterSettings.ToPage = 0 Then
            UltimaPagina = _currentPage
            Label1.Text = "Pagina 1 di " & UltimaPagina
        End If
        ' i is not local to the loop, so it still holds its last value here. A full loop leaves i
        ' at the item count, an empty list leaves it at 0, and a break on the last item leaves it
        ' at Count - 1. All three cases fall to the Else branch and print the total.
        If i < Frm_Scadenze.ListView1.Items.Count - 1 Then
            If _currentPage >= PDoc.PrinterSettings.FromPage Then
                ' Printing stops at ToPage, and that page gets the total of every row laid out so
                ' far.
                If _currentPage = PDoc.PrinterSettings.ToPage Then
                    CurrentY += 20
                    Stampa(e, 10, 0, _Font, _defaultBrush, "S", "Totale premi", CLng(CurrentY), vbFalse, Nothing, False)
                    Stampa(e, 11, 0, _Font, _defaultBrush, "D", TotCommessa(0).ToString("#,##0.00", CultureInfo.InstalledUICulture), CLng(CurrentY), vbFalse, Nothing, False)
                    e.HasMorePages = False
                    PaginaCorrente = 1
                Else
                    e.HasMorePages = True
                End If
            Else
                ' Pages before FromPage are wiped from the surface, and the next page is laid out
                ' in their place, so they never reach the printer.
                e.Graphics.Clear(Color.White)
                GoTo InizioPagina
            End If
        Else
            CurrentY += 20
            Stampa(e, 10, 0, _Font, _defaultBrush, "S", "Totale premi", CLng(CurrentY), vbFalse, Nothing, False)
            Stampa(e, 11, 0, _Font, _defaultBrush, "D", TotCommessa(0).ToString("#,##0.00", CultureInfo.InstalledUICulture), CLng(CurrentY), vbFalse, Nothing, False)
            e.HasMorePages = False
            ' UltimoR is reset so that a later print run starts again from the first row.
            UltimoR = 0
            i = 0
        End If

        ' PaginaCorrente is set back to 1 whichever branch was taken.
        PaginaCorrente = 1


    End Sub


End Class
