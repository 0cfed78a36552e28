' Drives the print preview window and its printing. Navigation buttons keep
' PrintPreviewControl1.StartPage (zero-based) and PaginaCorrente (one-based) in step and rewrite
' Label1 against UltimaPagina. Combo1 sets the preview zoom. QuerySet clears the running totals
' and previous-key fields, then, by TipoStampa, names the document and usually opens QryElenco.
' Button10 runs QuerySet just before PDoc.Print on the printer picked in Combo2, which
' PopulateInstalledPrintersCombo fills. DisegnaBordo, StampaMultilinea and StampaIntestazione_New
' draw onto a PrintPageEventArgs page and share TextMeasurement and the column widths in LCol.
Imports ADODB

Partial Public Class PrintForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so the form can handle the document's events; Button10 and
    ''' PopulateInstalledPrintersCombo read and set its PrinterSettings.
    ''' </summary>
    Private WithEvents PDoc As System.Drawing.Printing.PrintDocument

    ''' <summary>
    ''' Goes to the first page. StartPage counts from 0 while PaginaCorrente counts from 1, so page
    ''' 1 is StartPage 0; every navigation handler must change both together or the label drifts
    ''' from the preview.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        PrintPreviewControl1.StartPage = 0
        PaginaCorrente = 1
        Label1.Text = "Pagina " & PaginaCorrente & " di " & UltimaPagina

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        ' Keeps PaginaCorrente at 1 or more and StartPage at 0 or more; on page 1 the click
        ' changes nothing.
        If PaginaCorrente > 1 Then
            PrintPreviewControl1.StartPage -= 1
            PaginaCorrente -= 1
            Label1.Text = "Pagina " & PaginaCorrente & " di " & UltimaPagina
        End If

    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click

        ' Stops at UltimaPagina: with UltimaPagina 5 and PaginaCorrente 5 the click changes
        ' nothing, with PaginaCorrente 3 it moves to 4 and the label reads "Pagina 4 di 5".
        If PaginaCorrente < UltimaPagina Then
            PaginaCorrente += 1
            PrintPreviewControl1.StartPage += 1
            Label1.Text = "Pagina " & PaginaCorrente & " di " & UltimaPagina
        End If

    End Sub

    ''' <summary>
    ''' Jumps to the last page; setting PaginaCorrente to UltimaPagina makes Button5's guard refuse
    ''' further steps and lets Button3 step back from there.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click

        PrintPreviewControl1.StartPage = UltimaPagina
        Label1.Text = "Pagina " & UltimaPagina & " di " & UltimaPagina
        PaginaCorrente = UltimaPagina

    End Sub

    Private Sub Combo1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Combo1.TextChanged

        Try

            ' Zoom and size are applied only while AvvioStampa is False. Val reads the leading
            ' number of the text, so "150" or "150%" gives Zoom 1.5 and "75" gives 0.75.
            If AvvioStampa = False Then
                PrintPreviewControl1.Zoom = Val(Combo1.Text) / 100
                ' The preview is sized from the form, e.g. a 1000 x 800 form gives a 990 x 700
                ' preview; any exception raised by these assignments is caught and ignored.
                PrintPreviewControl1.Width = Width - 10
                PrintPreviewControl1.Height = Height - 100
                PrintPreviewControl1.Focus()
            End If

        Catch ex As Exception


        End Try

    End Sub

    ''' <summary>
    ''' Closes the preview form.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click

        Close()

    End Sub

    ''' <summary>
    ''' Asks for a page number and moves the preview there. The box is prefilled with StartPage, the
    ''' zero-based index. Example with UltimaPagina 5: typing 3 gives NumPagina 3, StartPage 2 and
    ''' "Pagina 3 di 5"; typing 9 is clamped to 5.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

        Dim NumPagina As Short

        ' A page past the last one goes to the last one, as the preview itself would show.
        NumPagina = Math.Min(Math.Max(Val(InputBox("Pagina da visualizzare:", , PrintPreviewControl1.StartPage)), 0), UltimaPagina)

        ' Val gives 0 for a cancelled box or non-numeric text, and that leaves the page unchanged,
        ' as does a negative page.
        If Val(NumPagina) = 0 Then Exit Sub
        ' The typed number is one-based, so the preview index is one less.
        PrintPreviewControl1.StartPage = NumPagina - 1
        PaginaCorrente = NumPagina

        Label1.Text = "Pagina " & PaginaCorrente & " di " & UltimaPagina

    End Sub


    ''' <summary>
    ''' Prepares a print run: zeroes totals and previous-key fields so nothing from an earlier run
    ''' carries over, then picks the document name and opens the data for TipoStampa. Button10 calls
    ''' it immediately before printing.
    ''' </summary>
    Private Sub QuerySet()

        Dim T As String

        ' Clears indices 0 to 30, 31 entries, of each of the three total arrays.
        For i = 0 To 30

            TotOrdine(i) = 0
            TotFornitore(i) = 0
            TotCommessa(i) = 0

        Next

        ' Previous-key fields go back to empty or zero, flags to their starting values and
        ' NumeroTest to -1.
        TotaleSAL = 0
        OldFornitore = ""
        OldCommessa = ""
        OldCostCenterDescr = ""
        OldCostCenter = ""
        OldNDocSAL = 0
        OldOfferta = ""
        OldOrdine = ""
        BudgetResiduo = 0
        FuoriBudget = ""
        GiaAutorizzato = 0
        PrimaRigaOrdine = True
        Iniz = True
        Approvato = 0
        NumeroTest = -1

        ' Each case sets the document name shown in the print queue; cases listing several codes,
        ' such as 1004, 3004, 11004 and 13004, share one branch. Cases 1, 3302, 4000, 6000, 7013,
        ' 8000 and 8100 open no query, and a TipoStampa not listed leaves the name unchanged and
        ' opens nothing.
        Select Case TipoStampa

            Case 1

                Me.PrintPreviewControl1.Document.DocumentName = "Stampa cashflow"

            Case 2

                ' Only this case builds its own SQL instead of using QryElenco: rows with an empty
                ' Commessa or Gruppo or a zero Riga, ordered by Azienda, Pdc, DataReg and IdMov.
                Me.PrintPreviewControl1.Document.DocumentName = "Stampa scritture zoppe MAGO"

                'Testo T è un testo variabile ed indica le specifiche estrapolazioni che verranno effettuate nel recordset
                T = "SELECT * from XX_Actual where Commessa = '' or Gruppo = '' or Riga = 0 ORDER BY Azienda, Pdc, DataReg, IdMov"

                'Chiamo il recordest RS e definisco le varie caratteristiche di estrapolazione come lettura/scrittura ecc...
                'NOTA BENE: Db rispetto agli atri due campi è un valore costante indica il database preso in considerazione

                RS.Open(T, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

                Iniz = True


            Case 3

                Me.PrintPreviewControl1.Document.DocumentName = "Stampa etichette per DDT"

                ' Opens QryElenco directly, with the same static read-only cursor as the other
                ' cases.
                RS.Open(QryElenco, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
                Iniz = True
            Case 1001

                Me.PrintPreviewControl1.Document.DocumentName = "Operativo - Stampa scheda fornitore"

                ' From here on, most cases copy QryElenco into T and open it with a static,
                ' read-only cursor; they differ only in the document name and in which fields they
                ' reset again.
                T = QryElenco

                RS.Open(T, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

                PrimaRigaOrdine = True

            Case 1002

                Me.PrintPreviewControl1.Document.DocumentName = "Operativo - Riepilogo finanziario"

                T = QryElenco

                RS.Open(T, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

            Case 1003

                Me.PrintPreviewControl1.Document.DocumentName = "Operativo - Check pagato fornitore"

                T = QryElenco

                RS.Open(T, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

            Case 1004, 3004, 11004, 13004

                Me.PrintPreviewControl1.Document.DocumentName = "Operativo - Economico/Finanziario"

                OldOfferta = ""
                OldOrdine = ""

                T = QryElenco

                RS.Open(T, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

            Case 1005

                Me.PrintPreviewControl1.Document.DocumentName = "Operativo - Autorizzato/Ordinato"

                T = QryElenco

                RS.Open(T, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

            Case 1006, 4006, 5006

                Me.PrintPreviewControl1.Document.DocumentName = "Quadro Economico Temporale"

                T = QryElenco

                RS.Open(T, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

            Case 1007

                Me.PrintPreviewControl1.Document.DocumentName = "Lista SAL"

                T = QryElenco

                RS.Open(T, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

                OldCostCenter = ""

                Iniz = True

            Case 1008

                Me.PrintPreviewControl1.Document.DocumentName = "Operativo - Ordinato/Eseguito"

                T = QryElenco

                RS.Open(T, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

            Case 1009

                Me.PrintPreviewControl1.Document.DocumentName = "Operativo - Eseguito/Fatturato"

                T = QryElenco

                RS.Open(T, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

            Case 1010

                Me.PrintPreviewControl1.Document.DocumentName = "Operativo - Budget/Autorizzato"

                T = QryElenco

                RS.Open(T, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

            Case 1014, 2014

                Me.PrintPreviewControl1.Document.DocumentName = "Operativo - Economico/Finanziario attivo"

                T = QryElenco

                RS.Open(T, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

            Case 1015

                Me.PrintPreviewControl1.Document.DocumentName = "Operativo - Economico/Finanziario attivo (riepilogo)"

                T = QryElenco

                RS.Open(T, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

            Case 1914

                Me.PrintPreviewControl1.Document.DocumentName = "Operativo - Economico/Finanziario passivo"

                T = QryElenco

                RS.Open(T, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

            Case 2002

                Me.PrintPreviewControl1.Document.DocumentName = "Operativo - Riepilogo economico"

                T = QryElenco

                RS.Open(T, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

            Case 2024

                Me.PrintPreviewControl1.Document.DocumentName = "Operativo - Economico/Finanziario attivo - Versione 2"

                T = QryElenco

                RS.Open(T, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

            Case 3002, 3003

                Me.PrintPreviewControl1.Document.DocumentName = "Operativo - Riepilogo finanziario (A4)"

                T = QryElenco

                RS.Open(T, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

            ' Names the document but opens no query.
            Case 3302

                Me.PrintPreviewControl1.Document.DocumentName = "Operativo - Previsione SAL attivi"



            Case 3500, 3501, 3502

                Me.PrintPreviewControl1.Document.DocumentName = "Grand Hotel - Report"

                T = QryElenco

                RS.Open(T, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

            Case 3902

                Me.PrintPreviewControl1.Document.DocumentName = "Operativo - Riepilogo finanziario (A4) - Riepilogo"

                T = QryElenco

                RS.Open(T, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

            Case 4000

                Me.PrintPreviewControl1.Document.DocumentName = "Stampa certificato SAL"

            Case 5000

                Me.PrintPreviewControl1.Document.DocumentName = "Stampa richiesta autorizzazione"

                T = QryElenco

                RS.Open(T, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

            Case 5001

                Me.PrintPreviewControl1.Document.DocumentName = "Stampa richiesta acquisto"

                T = QryElenco

                RS.Open(T, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

            Case 5014

                Me.PrintPreviewControl1.Document.DocumentName = "Operativo - Economico/Finanziario attivo - Elenco SAL"

                T = QryElenco

                RS.Open(T, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

            Case 5501

                Me.PrintPreviewControl1.Document.DocumentName = "Stampa ordine acquisto"

                T = QryElenco

                RS.Open(T, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

            Case 6000

                Me.PrintPreviewControl1.Document.DocumentName = "Stampa carta intestata"

            Case 7001

                Me.PrintPreviewControl1.Document.DocumentName = "Stampa scheda scadenze"

                T = QryElenco

                RS.Open(T, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

            Case 7002, 7003, 7004

                Me.PrintPreviewControl1.Document.DocumentName = "Stampa elenco scadenze"

                T = QryElenco

                RS.Open(T, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

            Case 7013

                Me.PrintPreviewControl1.Document.DocumentName = "Stampa elenco polizze"

            Case 8000

                Me.PrintPreviewControl1.Document.DocumentName = "Tesoreria - Mandato pagamento"

            Case 8005

                Me.PrintPreviewControl1.Document.DocumentName = "Direzione Cantieri - Autorizzato/Ordinato"

                T = QryElenco

                RS.Open(T, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

            Case 8008

                Me.PrintPreviewControl1.Document.DocumentName = "Direzione Cantieri - Ordinato/Eseguito"

                T = QryElenco

                RS.Open(T, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

            Case 8100

                Me.PrintPreviewControl1.Document.DocumentName = "Tesoreria - Richiesta emissione fattura"

            Case 9002

                Me.PrintPreviewControl1.Document.DocumentName = "Operativo - Riepilogo economico - Direzione Cantieri"

                T = QryElenco

                RS.Open(T, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

            Case 9010

                Me.PrintPreviewControl1.Document.DocumentName = "Operativo - CME/Autorizzato"

                T = QryElenco

                RS.Open(T, Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)


        End Select

    End Sub

    ''' <summary>
    ''' Prints the current report on paper: resets NPagina, prepares the data with QuerySet, points
    ''' PDoc at the printer chosen in Combo2, then prints.
    ''' </summary>
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click

        'Due parametri di stampa impostanti relativi alle dimensioni di carta
        Dim a3 As Printing.PaperSize
        Dim a4L As Printing.PaperSize

        If TipoStampa = 1 Then
            a3 = New Printing.PaperSize("A3", 1169, 1654)
        ElseIf TipoStampa <> 3 Then
            a4L = New Printing.PaperSize("A4", 1169, 1169)
        End If

        ' Page counting restarts from 0 for each print run.
        NPagina = 0

        Dim d As New PrintDialog

        ' Must run before PDoc.Print so the run starts from zeroed totals and a freshly opened
        ' query.
        QuerySet()

        ' The printer name comes from the text of Combo2, as filled by
        ' PopulateInstalledPrintersCombo.
        PDoc.PrinterSettings.PrinterName = Combo2.Text
        ' On paper, even after a PDF export; under Mono the preview leaves its own controller on
        ' the document.
        PDoc.PrinterSettings.PrintToFile = False
        ' StandardPrintController sends the pages without the progress dialog that PrintDocument
        ' shows by default.
        PDoc.PrintController = New Printing.StandardPrintController
        ' Must follow the PrinterName assignment, because PaperSources belongs to the named
        ' printer, which may report none.
        If PDoc.PrinterSettings.PaperSources.Count > 0 Then PDoc.PrinterSettings.DefaultPageSettings.PaperSource = PDoc.PrinterSettings.PaperSources(0)

        ' Print returns only after all pages have been produced, so the line after it sees the
        ' finished run.
        PDoc.Print()
        ' The page routines have set the label back to page 1: so is the preview.
        PrintPreviewControl1.StartPage = 0

    End Sub

    ''' <summary>
    ''' Draws a box of width Lung and height Alz from (X, Y). A nonzero CrnL gives rounded corners:
    ''' it is halved to a radius and the four edges are shortened by that radius at each end, then
    ''' quarter arcs at angles 270, 180, 0 and 90 join them. Example: CrnL 20 gives radius 10, so
    ''' the top edge runs from X+10 to X+Lung-10. Since CrnL is an Integer, an odd value rounds to
    ''' even: 15 / 2 = 7.5 becomes 8.
    ''' </summary>
    Private Sub DisegnaBordo(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByVal Penna As Pen, ByVal X As Integer, ByVal Y As Integer, ByVal Lung As Integer, ByVal Alz As Integer, ByVal CrnL As Integer)

        If CrnL Then
            CrnL = CrnL / 2
            e.Graphics.DrawLine(Penna, X + CrnL, Y, (X + CrnL) + (Lung - (CrnL * 2)), Y)
            e.Graphics.DrawLine(Penna, X + CrnL, Y + Alz, (X + CrnL) + (Lung - (CrnL * 2)), Y + Alz)
            e.Graphics.DrawLine(Penna, X, Y + CrnL, X, (Y + CrnL) + (Alz - (CrnL * 2)))
            e.Graphics.DrawLine(Penna, X + Lung, Y + CrnL, X + Lung, (Y + CrnL) + (Alz - (CrnL * 2)))
            e.Graphics.DrawArc(Penna, (X + Lung) - (CrnL * 2), Y, CrnL * 2, CrnL * 2, 270, 90)
            e.Graphics.DrawArc(Penna, X, Y, CrnL * 2, CrnL * 2, 180, 90)
            e.Graphics.DrawArc(Penna, (X + Lung) - (CrnL * 2), (Y + Alz) - (CrnL * 2), CrnL * 2, CrnL * 2, 0, 90)
            e.Graphics.DrawArc(Penna, X, (Y + Alz) - (CrnL * 2), CrnL * 2, CrnL * 2, 90, 90)
        Else
            e.Graphics.DrawRectangle(Penna, X, Y, Lung, Alz)
        End If

    End Sub

    ''' <summary>
    ''' Prints Testo in column Colonna and returns the Y to continue from. The column's left edge is
    ''' 50 plus the widths LCol(1) to LCol(Colonna-1): with LCol(1) 100 and LCol(2) 80, column 3
    ''' starts at 230. Each line-feed-separated line is drawn whole if narrower than LCol(Colonna),
    ''' otherwise word-wrapped.
    ''' </summary>
    Private Function StampaMultilinea(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByVal Colonna As Integer, ByVal Sposta As Integer, ByVal XFont As Font, ByVal XdefaultBrush As Brush, ByVal Allineamento As String, ByVal Testo As String, ByVal CurrentY As Long, Optional ByVal StampaCornice As Boolean = False, Optional ByVal colore As Color = Nothing, Optional ByVal ombreggiato As Boolean = False) As Double

        Dim CL As Long
        Dim Prima As Boolean
        Dim A_Testo As Object
        Dim PrimaCn As Integer
        Dim Parola As Object
        Dim UBTesto As Integer
        Dim TestoP As String
        Dim I As Integer
        Dim UBParola As Integer


        CL = 50
        Prima = True

        For I = 1 To Colonna - 1
            CL = CL + LCol(I)
        Next I

        ' An empty text becomes one space so at least one line is measured and TextMeasurement
        ' holds this font's line height.
        If Testo = "" Then
            Testo = " "
        End If

        A_Testo = Testo.Split(Chr(10))
        UBTesto = UBound(A_Testo)


        For I = 0 To UBTesto

            Testo = A_Testo(I)
            TestoP = ""

            ' An empty line, such as two consecutive line feeds, draws nothing but still moves
            ' down one line at the end of the loop.
            If Testo.ToString.Length Then

                TextMeasurement = e.Graphics.MeasureString(Testo, XFont)

                If TextMeasurement.Width < LCol(Colonna) Then

                    e.Graphics.DrawString(" " & Testo, XFont, XdefaultBrush, CL, CurrentY)

                Else
                    ' Wraps on spaces: words are added to TestoP while the result stays narrower
                    ' than the column; the first word that would reach the width causes TestoP to
                    ' be drawn and then starts the next line.
                    Parola = Testo.Split(Chr(32))
                    UBParola = UBound(Parola)
                    TestoP = ""
                    For PrimaCn = 0 To UBParola
                        TextMeasurement = e.Graphics.MeasureString(TestoP & Parola(PrimaCn), XFont)
                        If TextMeasurement.Width < LCol(Colonna) Then
                            TestoP = TestoP & Parola(PrimaCn) & " "
                        Else
                            e.Graphics.DrawString(" " & TestoP, XFont, XdefaultBrush, CL, CurrentY)
                            ' The measured height of the rejected candidate is used as the line
                            ' step; it is the same font, so it equals one line.
                            CurrentY = CurrentY + TextMeasurement.Height
                            TestoP = Parola(PrimaCn) & " "
                        End If
                    Next PrimaCn
                    ' Prima is True only for the first wrapped line that reaches this point; for
                    ' later ones an extra line step is added before their remainder is drawn.
                    If TestoP <> "" Then
                        If Not Prima Then
                            CurrentY = CurrentY + TextMeasurement.Height
                        Else
                            Prima = False
                        End If
                        e.Graphics.DrawString(" " & TestoP, XFont, XdefaultBrush, CL, CurrentY)
                    End If
                End If

            End If

            ' Every line, drawn or empty, moves CurrentY down one measured height.
            CurrentY = CurrentY + TextMeasurement.Height

        Next I

        If I = 1 Then
            CurrentY = CurrentY - TextMeasurement.Height
        End If

        ' The frame is placed around the returned Y, spans the column minus Sposta and is one line
        ' plus 4 high. Its fill is painted after the text; the default colore is Color.Empty,
        ' whose alpha is 0, so the fill leaves the text visible.
        If StampaCornice Then
            Dim Rectangle As New System.Drawing.Rectangle
            With Rectangle
                .Y = CurrentY - 2
                .X = CL + Sposta
                .Width = LCol(Colonna) - Sposta
                .Height = TextMeasurement.Height + 4
            End With
            Dim Brush As New SolidBrush(colore)

            If ombreggiato Then
                Dim RectangleD As New System.Drawing.Rectangle
                With RectangleD
                    .Y = Rectangle.Y + 2
                    .X = Rectangle.X + 2
                    .Width = Rectangle.Width
                    .Height = Rectangle.Height
                End With
                CL = CL + 2
            End If

            e.Graphics.FillRectangle(Brush, Rectangle)
            ControlPaint.DrawBorder(e.Graphics, Rectangle, Color.Gray, ButtonBorderStyle.Dotted)

        End If

        Select Case Allineamento
            Case "S"
                CL = CL + Sposta
            Case "D"
                CL = CL + LCol(Colonna)
                CL = CL - TextMeasurement.Width - 2
            Case "C"
                CL = CL + (Sposta + ((LCol(Colonna) - Sposta) / 2))

                CL = CL - (TextMeasurement.Width / 2)
        End Select

        Return CurrentY

    End Function

    ''' <summary>
    ''' Prints Testo in a box Lunghezza wide starting at CurrentX. "D" right-aligns with a margin of
    ''' 5, "C" centres, "G" wraps at spaces onto further lines, and any other value cuts characters
    ''' off the end until the text fits.
    ''' </summary>
    Private Sub StampaIntestazione_New(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByVal CurrentX As Integer, ByVal Lunghezza As Integer, ByVal XFont As Font, ByVal XdefaultBrush As Brush, ByVal Allineamento As String, ByVal Testo As String, ByVal CurrentY As Long, Optional ByVal StampaCornice As Boolean = False, Optional ByVal colore As Color = Nothing, Optional ByVal ombreggiato As Boolean = False)

        'Ricavarsi il massimo numero di caratteri stampabile per lunghezza e font
        Dim Y As Long
        Dim StampaTestoCrepato As String

        Y = CurrentY

        ' The alignment offset and the frame's height use the size of this text.
        TextMeasurement = e.Graphics.MeasureString(Testo, XFont)
        If Allineamento = "D" Then

            CurrentX = CurrentX + (Lunghezza - TextMeasurement.Width - 5)

        End If

        If Allineamento = "C" Then

            CurrentX = CurrentX + (Lunghezza / 2)
            CurrentX = CurrentX - (TextMeasurement.Width / 2)

        End If

        ' The frame is drawn before the text, fill first and border last. Y equals CurrentY here,
        ' so the height is one line plus 4. With ombreggiato, the frame grows 2 upward, a second
        ' border offset by 2 right and down is added, and the text moves 4 to the right.
        If StampaCornice Then
            Dim Rectangle As New System.Drawing.Rectangle
            With Rectangle
                .Y = Y - 2
                .X = CurrentX
                .Width = Lunghezza
                .Height = CurrentY - Y + TextMeasurement.Height + 4
            End With
            Dim Brush As New SolidBrush(colore)

            e.Graphics.FillRectangle(Brush, Rectangle)
            If ombreggiato Then
                Dim RectangleD As New System.Drawing.Rectangle
                Rectangle.Y = Rectangle.Y - 2
                Rectangle.Height = Rectangle.Height + 2
                With RectangleD
                    .Y = Rectangle.Y + 2
                    .X = Rectangle.X + 2
                    .Width = Rectangle.Width
                    .Height = Rectangle.Height
                End With
                ControlPaint.DrawBorder(e.Graphics, RectangleD, Color.Black, ButtonBorderStyle.Solid)
                CurrentX = CurrentX + 4
            End If
            ControlPaint.DrawBorder(e.Graphics, Rectangle, Color.Black, ButtonBorderStyle.Solid)
        End If

        ' Each pass prints one line. For "G" the pass then moves down by the line height plus 2
        ' and repeats with the characters removed from the end; other alignments leave after one
        ' pass.
        Do

            StampaTestoCrepato = ""

            If Testo.ToString.Length Then

                TextMeasurement = e.Graphics.MeasureString(Testo, XFont)

                If Allineamento = "G" Then

                    ' Characters move from the end of Testo to the front of StampaTestoCrepato
                    ' until the rest fits within Lunghezza-5 and ends in a space, so breaks fall
                    ' after a word. Text with no space, or a last word without a trailing space,
                    ' is emptied completely and exits at the length check.
                    Do While TextMeasurement.Width > Lunghezza - 5 _
                    Or Testo.Chars(Testo.ToString.Length - 1) <> " "

                        StampaTestoCrepato = Mid(Testo, Testo.ToString.Length) & StampaTestoCrepato

                        Testo = Mid(Testo, 1, Testo.ToString.Length - 1)
                        TextMeasurement = e.Graphics.MeasureString(Testo, XFont)

                        If Testo.ToString.Length = 0 Then

                            Exit Do

                        End If

                    Loop

                Else

                    ' Without wrapping, the text is shortened one character at a time until it
                    ' fits; the removed characters are not printed.
                    Do While TextMeasurement.Width > Lunghezza - 5

                        Testo = Mid(Testo, 1, Testo.ToString.Length - 1)
                        TextMeasurement = e.Graphics.MeasureString(Testo, XFont)

                    Loop

                End If

            End If

            e.Graphics.DrawString(Testo, XFont, XdefaultBrush, CurrentX, CurrentY)

            ' Ends the loop unless the alignment is "G" and something was left to print on this
            ' pass.
            If Not (Allineamento = "G" And Testo.Equals("") = False) Then
                Exit Do
            End If

            CurrentY = CurrentY + e.Graphics.MeasureString(Testo, XFont).Height + 2
            Testo = StampaTestoCrepato

        Loop

        ' Prints whatever the loop moved out last. Example "hello world" with "G": "hello " is
        ' printed, then "world" has no trailing space, is moved out completely and is printed here
        ' on the next line. For other alignments this string is empty.
        e.Graphics.DrawString(StampaTestoCrepato, XFont, XdefaultBrush, CurrentX, CurrentY)
        CurrentY = CurrentY + e.Graphics.MeasureString(StampaTestoCrepato, XFont).Height + 2

        If Allineamento = "D" Then

            CurrentX = CurrentX + (Lunghezza - TextMeasurement.Width - 5)

        End If

        If Allineamento = "C" Then

            CurrentX = CurrentX + (Lunghezza / 2)
            CurrentX = CurrentX - (TextMeasurement.Width / 2)

        End If

    End Sub

    ''' <summary>
    ''' Fills Combo2 with the installed printer names, leaving out every name that contains
    ''' StampanteDW.
    ''' </summary>
    Private Sub PopulateInstalledPrintersCombo()

        Dim n As Integer
        Dim sPrinterName As String

        ' Add list of installed printers found to the combobox.
        For n = 0 To Printing.PrinterSettings.InstalledPrinters.Count - 1

            sPrinterName = Printing.PrinterSettings.InstalledPrinters.Item(n)

            ' InStr returns 0 when StampanteDW does not occur in the name, so only those printers
            ' are listed.
            If InStr(sPrinterName, StampanteDW) = 0 Then

                Combo2.Items.Add(sPrinterName)

                ' Determine whether the printer is the Default Printer.
                ' If it is the Default Printer, select it in the combobox.
                If PDoc.PrinterSettings.IsDefaultPrinter Then
                    Combo2.Text = PDoc.PrinterSettings.PrinterName
                End If

            End If

        Next n

    End Sub

End Class
