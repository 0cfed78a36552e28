' Renders text onto PdfSharp pages and shows the finished document. ScriviStringa draws one string
' in a box of width L, with optional frame, fill, shadow and alignment. StampaMultilinea splits
' text on line feeds and word-wraps it to width L, returning the Y of its last line. CreaPDF saves
' the document to a numbered temp file and opens it with the system's default handler.
Imports PdfSharp
Imports PdfSharp.Pdf
Imports PdfSharp.Drawing
Imports QRCoder
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Module Mod_Stampa
    Public Sub CreaPDF(document As PdfDocument)
        Dim Indice As Integer = 0
        Try
            ' Old Temp*.pdf files are removed so numbering can restart at 000; any deletion
            ' failure is ignored.
            Kill("c:\windows\temp\Temp*.pdf")
        Catch ex As Exception
        End Try
        Do
            Try
                ' The counter is padded to three digits, so Indice 7 gives Temp_007.pdf.
                Dim nomePDF As String = "C:\windows\temp\Temp_" & Format(Indice, "000") & ".pdf"
                document.Save(nomePDF)
                Process.Start(nomePDF)
                Exit Do
            Catch ex2 As System.IO.IOException When Indice < 999
                ' A file error, such as a file still held open, moves on to the next number, up to
                ' Temp_999.pdf; any other error, a failed launch too, goes to the caller.
                Indice = Indice + 1
            End Try
        Loop
    End Sub

    Public Sub ScriviStringa(ByVal gfx As XGraphics, ByVal Pagina As PdfPage, ByVal Testo As String, ByVal Carattere As XFont, ByVal XdefaultBrush As XBrush,
                     ByVal X As Double, ByVal Y As Double, ByVal L As Double, ByVal Allineamento As String, Optional ByVal StampaCornice As Boolean = False,
                     Optional ByVal ombreggiato As Boolean = False, Optional ByVal Colore As Integer = 0, Optional ByVal SpessorePenna As Double = 1, Optional ByVal Tratteggio As Boolean = False)
        ' Empty text draws nothing, not even the frame.
        If Testo = "" Then
            Exit Sub
        End If
        Dim misura As XSize
        Dim PennaCornice As New XPen(XColors.Black, SpessorePenna)
        If Tratteggio = True Then
            PennaCornice.DashStyle = XDashStyle.Dot
        End If
        Dim Y1 As Double = Y
        If StampaCornice Then
            misura = gfx.MeasureString("X", Carattere)
            ' Y1 equals Y here, so HH is just the font height plus 2, with the box starting one
            ' height above Y.
            Dim HH As Double = Y - Y1 + misura.Height + 2
            ' Colore 1, 2 or 3 adds a yellow, grey or green fill 2 points below the outline; other
            ' values leave the box unfilled.
            Select Case Colore
                Case 1
                    gfx.DrawRectangle(PennaCornice, XBrushes.LightYellow, X - 2, Y1 - misura.Height + 2, L + 2, HH)
                Case 2
                    Dim Grigietto As New XSolidBrush(XColor.FromArgb(240, 240, 245))
                    gfx.DrawRectangle(PennaCornice, Grigietto, X - 2, Y1 - misura.Height + 2, L + 2, HH)
                Case 3
                    Dim Verdolino As New XSolidBrush(XColors.LightGreen)
                    gfx.DrawRectangle(PennaCornice, Verdolino, X - 2, Y1 - misura.Height + 2, L + 2, HH)
            End Select
            gfx.DrawRectangle(PennaCornice, X - 2, Y1 - misura.Height, L + 2, HH)
            If ombreggiato = True Then
                gfx.DrawLine(PennaCornice, X, Y + 3, X + L + 1, Y + 3)
                gfx.DrawLine(PennaCornice, X + L + 1, Y1 - misura.Height + 2, X + L + 1, Y + 3)
            End If
        End If
        misura = gfx.MeasureString(Testo, Carattere)
        ' D right-aligns and C centres within L, and other values keep X; with L = 100 and text 40
        ' wide, D gives X + 57 and C gives X + 28.
        If Allineamento = "D" Then
            X = X + L - misura.Width - 3
        End If
        If Allineamento = "C" Then
            X = X + L / 2 - misura.Width / 2 - 2
        End If
        gfx.DrawString(Testo, Carattere, XdefaultBrush, X, Y)
    End Sub

    Public Function StampaMultilinea(ByVal gfx As XGraphics, ByVal Pagina As PdfPage, ByVal Testo As String, ByVal Carattere As XFont,
                                     ByVal X As Double, ByVal Y As Double, ByVal L As Double, Optional ByVal StampaCornice As Boolean = False,
                                     Optional ByVal ombreggiato As Boolean = False) As Double
        Dim Y1 As Double = Y
        Dim Primo_Giro As Boolean = True
        Dim Indice_riga As Integer
        Dim misura As XSize
        Dim PennaCornice As New XPen(XColors.Black)
        ' Empty input becomes one space, so one blank line is drawn and the frame still gets a
        ' line height.
        If Testo = "" Then
            Testo = " "
        End If
        ' Only line feeds split lines; empty lines are skipped and add no vertical gap.
        Dim Righe_arrivo As Object = Testo.Split(vbLf)
        For Indice_riga = 0 To UBound(Righe_arrivo)
            Testo = Righe_arrivo(Indice_riga)
            If Testo.ToString.Length = 0 Then
                Continue For
            End If
            ' Each line after the first one drawn starts one line lower.
            If Primo_Giro = False Then
                Y = Y + misura.Height
            End If
            Primo_Giro = False
            misura = gfx.MeasureString(Testo, Carattere)
            ' A line that fits is drawn whole at the current Y.
            If misura.Width < L Then
                gfx.DrawString(Testo, Carattere, XBrushes.Black, X, Y)
            Else
                Dim Indice_parola As Integer
                Dim parole As Object = Testo.Split(" ")
                Dim Ultimo As String = ""
                For Indice_parola = 0 To UBound(parole)
                    ' A word stays on the pending line while the pending line plus that word
                    ' measures narrower than L; otherwise the pending line is drawn and Y drops by
                    ' the measured height.
                    misura = gfx.MeasureString(Ultimo & parole(Indice_parola), Carattere)
                    If misura.Width < L Then
                        Ultimo = Ultimo & parole(Indice_parola) & " "
                    Else
                        ' Comparing with Nothing treats it as an empty string, so a first word too
                        ' wide for the box produces no empty line before it.
                        If Ultimo <> Nothing Then
                            gfx.DrawString(Ultimo, Carattere, XBrushes.Black, X, Y)
                            Y = Y + misura.Height
                        End If
                        ' The word starts the next line, whole even when it is wider than the box.
                        Ultimo = parole(Indice_parola) & " "
                    End If
                Next
                If Ultimo <> "" Then
                    gfx.DrawString(Ultimo, Carattere, XBrushes.Black, X, Y)
                End If
            End If
        Next
        If StampaCornice Then
            misura = gfx.MeasureString("X", Carattere)
            ' The frame runs from one font height above the first line down to 4 points below the
            ' last baseline.
            Dim HH As Double = Y - Y1 + misura.Height + 2

            gfx.DrawRectangle(PennaCornice, X - 2, Y1 - misura.Height + 2, L + 2, HH)
            If ombreggiato = True Then
                gfx.DrawLine(PennaCornice, X, Y + 5, X + L + 1, Y + 5)
                gfx.DrawLine(PennaCornice, X + L + 1, Y1 - misura.Height + 4, X + L + 1, Y + 5)
            End If
        End If
        ' The result is the last drawn baseline, not the next free line.
        Return Y
    End Function
End Module
