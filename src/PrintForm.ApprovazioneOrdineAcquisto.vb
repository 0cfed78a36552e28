' Lays out one printed page of a purchase-order authorization request on each PrintPage call,
' reading order detail rows from the shared recordset RS. Each page gets a header with the company
' name, a QR code, a title box and the order number and date. When PrimaRigaOrdine is True, a
' budget summary is built from several ADODB queries for the row's company, job and account.
' Detail rows are then printed until the account changes, the page passes Y 950 or RS ends, and
' only the first and last of these cases draw the totals, notes and signature footer. Between
' calls, state is carried in _currentPage, PrimaRigaOrdine, OldConto, TotOrdine(1), NPagina and
' LCol, and PDoc's FromPage/ToPage decide which pages are skipped and when RS is closed.
Imports System.Drawing.Printing
Imports ADODB
Imports QRCoder

Partial Public Class PrintForm
    Inherits Form


    ''' <summary>
    ''' Runs once per PrintPage event and reports through e.HasMorePages whether it must be called
    ''' again; RS must already be open and positioned on the next row to print.
    ''' </summary>
    Private Sub StampaApprovazioneOrdineAcquisto(ByVal e As PrintPageEventArgs)


        Dim Sql As String
        Dim PrimariportanteDI As Double
        Dim TotaleAutorizzazione As Double
        Dim administrator As Boolean

        ' Budget-privileged users (the Abil_GH_Budget flag, or TipoUtente 0 or 3) see the BUDGET
        ' column and the exact out-of-budget amount; other users see neither.
        If Abil_GH_Budget Or TipoUtente = 0 Or TipoUtente = 3 Then
            administrator = True
        End If

        Dim NotePagina As Double
        Dim Marg As MarginInfo
        Dim LeftMargin, RightMargin, TopMargin, BottomMargin As Single
        ' Page Header
        Dim headerRect As RectangleF
        ' Page Footer
        Dim pageHRectf As RectangleF

        ' Page Body
        Dim bodyRect As RectangleF

' Jump target for skipped pages: each pass counts one more page, so _currentPage matches the page
' number that FromPage and ToPage refer to.
SubPrimaRigaStampa:
        _currentPage += 1

        LeftMargin = 0
        RightMargin = 0
        TopMargin = 0
        BottomMargin = 0

        ' The HDC must be released in Finally before any drawing, because the Graphics object
        ' cannot be used while its device context is held.
        Dim hdc As IntPtr = e.Graphics.GetHdc() ' get HDC handle from event ' and create our MarginInfo class instance.
        Try
            Marg = New MarginInfo(hdc.ToInt32())
        Finally
            e.Graphics.ReleaseHdc(hdc)
        End Try

        ' With Inch units at scale 0.01, one unit is a hundredth of an inch, which is the unit
        ' MarginBounds already uses; the translate shifts the origin by the MarginInfo hard
        ' margins, so the fixed coordinates used below are measured from that shifted origin.
        e.Graphics.PageUnit = GraphicsUnit.Inch ' set page-unit and page-scale values
        e.Graphics.PageScale = 0.01F ' and translate X and Y coordinates to compensate for hard-margin.
        e.Graphics.TranslateTransform(-Marg.Left, -Marg.Top)

        ' Set up the text brushes and pen.
        Dim dashPen As New Pen(Brushes.Black, 1)
        dashPen.DashStyle = Drawing2D.DashStyle.Dot
        Dim NewRS As New Recordset
        Dim NoteOrdine As String = ""
        Dim BudgetResiduo As Double = 0

        ' load the first page top as starter position
        LeftMargin = e.MarginBounds.Left
        RightMargin = e.MarginBounds.Right
        ' TopMargin is reduced by the hard top margin, and BottomMargin then becomes a height
        ' rather than a position: e.g. MarginBounds 100..1069 with Marg.Top 20 gives TopMargin 80
        ' and BottomMargin 989.
        TopMargin = e.MarginBounds.Top - Marg.Top
        BottomMargin = e.MarginBounds.Bottom

        BottomMargin -= TopMargin


        pageWidth = RightMargin - LeftMargin

        ' Font heights are taken from this Graphics, so they come out in the hundredth-of-inch
        ' units set above.
        Dim headerHeight As Single = _headerFont.GetHeight(e.Graphics)
        Dim bodyHeight As Single = _bodyFont.GetHeight(e.Graphics)

        headerRect = New RectangleF(LeftMargin, TopMargin,
                                                  pageWidth, headerHeight)

        pageHRectf = New RectangleF(LeftMargin, headerRect.Bottom,
                                               pageWidth, BottomMargin - headerRect.Height - bodyHeight)

        bodyRect = New RectangleF(LeftMargin, pageHRectf.Bottom,
                                                 pageWidth, bodyHeight * 2)


        Dim OkO As Boolean = False
        ' The drawing below uses fixed page coordinates; 50..810 is the printable band used by
        ' every rule and box.
        e.Graphics.FillRectangle(LightGrayBrush, 50, 40, 760, 2)

        ' GraphicsUnit.World sizes fonts in the page units set above, so 14 means 0.14 inch and
        ' the 100-unit watermark font is a full inch tall.
        _Font = New Font("Arial", 14, GraphicsUnit.World)
        Dim fontwm As New Font("Arial", 100, GraphicsUnit.World)

        ' The company name comes from AA_Aziende by the current database name, with single quotes
        ' doubled for the SQL literal, and is printed centred in red.
        Sql = "select RagSociale From AA_Aziende where DatabaseName = '" & Replace(NDataBase, "'", "''") & "'"
        NewRS.Open(Sql, Db, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
        StampaIntestazione(e, 50, 250, _Font, _defaultBrushRed, "C", NewRS.Fields(0).Value, 55, True, Nothing, True)
        NewRS.Close()


        Dim InternalOrdNo As String
        InternalOrdNo = RS.Fields("InternalOrdNo").Value
        ' Both the company code and the QR prefix use the first two characters of the combo text,
        ' so that text must hold at least two characters or Substring throws.
        Dim Ditta As String = Frm_AutorizzaOrdini.ComboBox1.Text.ToString.Substring(0, 2)
        ' QR payload: company code, "-ORD-", internal order number, "-", account, e.g.
        ' "XY-ORD-123-5010"; for company "AB" with that LineType value the middle part becomes
        ' "-AUT-" and OkO is set, which later suppresses the out-of-budget warning and icon.
        Dim DCore As String = Frm_AutorizzaOrdini.ComboBox1.Text.Substring(0, 2) & "-ORD-" & InternalOrdNo & "-" & RS.Fields("Conto").Value
        If Ditta = "AB" And RS.Fields("LineType").Value = 3538946 Then
            DCore = Frm_AutorizzaOrdini.ComboBox1.Text.Substring(0, 2) & "-AUT-" & InternalOrdNo & "-" & RS.Fields("Conto").Value
            OkO = True
        End If

        Dim qrGenerator As New QRCodeGenerator()
        ' ECC level Q keeps the code readable with part of it damaged; GetGraphic(6) renders 6
        ' pixels per module, and the bitmap is scaled into a 70x70 box when drawn.
        Dim qrData = qrGenerator.CreateQrCode(DCore, QRCodeGenerator.ECCLevel.Q)
        Dim qrCodeObj As New QRCode(qrData)
        PicQRCode.Image = qrCodeObj.GetGraphic(6)
        ' _currentPage counts pages of the whole print job, so apart from company "AB" only the
        ' job's first page carries the QR code.
        If _currentPage = 1 Or Ditta = "AB" Then e.Graphics.DrawImage(PicQRCode.Image, 50, 80, 70, 70)

        If Frm_AutorizzaOrdini.CheckGiaStampati.Checked = True Then
            ' Saving and restoring the graphics state confines the 45-degree rotation to the
            ' reprint watermark; without it, everything drawn afterwards would also be rotated.
            Dim gs = e.Graphics.Save()
            e.Graphics.RotateTransform(45)
            e.Graphics.DrawString("RISTAMPA", fontwm, Brushes.LightGray, 500, 70)
            e.Graphics.Restore(gs)
        End If


        _Font = New Font("Arial", 18, FontStyle.Bold Or FontStyle.Italic, GraphicsUnit.World)

        TextMeasurement = e.Graphics.MeasureString("RICHIESTA DI AUTORIZZAZIONE", _Font)
        ' Right-aligns the title so it ends at x 780; the box starts 20 units left of it and is 40
        ' wider, ending at 800. E.g. a 300-wide title gives CurrentX 480 and a box 460..800.
        CurrentX = 830 - TextMeasurement.Width - 50
        Dim wmess As Integer = TextMeasurement.Width

        Dim YPosX As Integer = CurrentX - 20
        e.Graphics.DrawRectangle(Pens.Gray, YPosX, 55, wmess + 40, 80)

        ' Two black bars under and to the right of the box form a drop shadow; the same style is
        ' reused for the FIRME box in the footer.
        e.Graphics.FillRectangle(Brushes.Black, YPosX + 10, 137, wmess + 35, 4)
        e.Graphics.FillRectangle(Brushes.Black, YPosX + wmess + 42, 61, 4, 80)

        e.Graphics.DrawString("RICHIESTA DI AUTORIZZAZIONE", _Font, Brushes.DarkBlue, CurrentX, 60)

        YPosX = CurrentX

        e.Graphics.DrawLine(Pens.LightGray, YPosX - 3, 80, YPosX + wmess + 6, 80)
        e.Graphics.DrawLine(Pens.LightGray, YPosX - 3, 81, YPosX + wmess + 6, 81)


        _Font = New Font("Arial", 14, FontStyle.Bold Or FontStyle.Italic, GraphicsUnit.World)
        CurrentY = 60 + TextMeasurement.Height + 10
        ' The order-number row is split in fractions of the title width: "N°" in the first sixth,
        ' the number in the next third, "DEL" in a sixth at the half, the date in the last third.
        ' With wmess 300 the cells start at +0, +50, +150 and +200.
        StampaIntestazione(e, CurrentX, wmess / 6, _Font, Brushes.DarkBlue, "S", "  N°", CurrentY, False, Nothing, False)
        StampaIntestazione(e, CurrentX + wmess / 6, wmess / 3, _Font, Brushes.DarkBlue, "C", RS.Fields("InternalOrdNo").Value, CurrentY, True, Nothing, False)

        StampaIntestazione(e, CurrentX + wmess / 2, wmess / 6, _Font, Brushes.DarkBlue, "C", "DEL", CurrentY, False, Nothing, False)
        StampaIntestazione(e, CurrentX + (wmess / 6) * 4, wmess / 3, _Font, Brushes.DarkBlue, "C", Format(RS.Fields("OrderDate").Value, "dd-MMM-yy"), CurrentY, True, Nothing, False)

        CurrentY = CurrentY + TextMeasurement.Height + 38

        Dim YPos As Integer = CurrentY
        e.Graphics.FillRectangle(Brushes.LightGray, 50, YPos, 760, 4)

        ' The budget summary and the order header run only on the first page of an order block;
        ' continuation pages go straight to the detail table.
        If PrimaRigaOrdine = True Then
            ' Notes are taken only here, so on continuation pages NoteOrdine stays empty and the
            ' notes area prints blank.
            If IsDBNull(RS.Fields("Notes").Value) = False Then
                NoteOrdine = RS.Fields("Notes").Value
            End If

            e.Graphics.DrawRectangle(Pens.Black, 50, YPos + 8, 760, 40)
            _Font = New Font("Arial", 12, GraphicsUnit.World)
            e.Graphics.DrawString("Commessa:  ", _Font, Brushes.Black, 60, YPos + 20)

            _Font = New Font("Arial", 12, FontStyle.Bold, GraphicsUnit.World)
            StampaIntestazione(e, 130, 200, _Font, Brushes.Black, "S", RS.Fields("Job").Value & " - " & RS.Fields("JobDescription").Value, YPos + 20, False, Nothing, False)

            _Font = New Font("Arial", 12, GraphicsUnit.World)
            e.Graphics.DrawString("Conto:  ", _Font, Brushes.Black, 375, YPos + 20)
            _Font = New Font("Arial", 12, FontStyle.Bold, GraphicsUnit.World)
            StampaIntestazione(e, 415, 400, _Font, Brushes.Black, "S", RS.Fields("DescrConto").Value, YPos + 20, False, Nothing, False)
            e.Graphics.DrawRectangle(Pens.Gray, 50, YPos + 55 + TextMeasurement.Height + 2, 760, 45)
            CurrentY += 55 + TextMeasurement.Height + 5

            _Font = New Font("Arial", 10, FontStyle.Bold, GraphicsUnit.World)

            ' LCol holds per-column values by index, set before the Stampa calls that pass indexes
            ' 2 to 11 for the budget table; the detail table later overwrites indexes 1 to 7.
            LCol(1) = 7
            LCol(2) = 250
            LCol(3) = 3
            LCol(4) = 55
            LCol(5) = 60
            LCol(6) = 65
            LCol(7) = 60
            LCol(8) = 124
            LCol(9) = 1
            LCol(10) = 65
            LCol(11) = 60

            YPos = CurrentY + 4

            ' Group headings are shaded RGB 240; the BUDGET heading and its "Iniziale" column are
            ' printed only for budget-privileged users.
            If administrator = True Then StampaIntestazione(e, 365, 60, _Font, Brushes.DarkBlue, "C", "BUDGET", YPos, True, Color.FromArgb(240, 240, 240), False)
            StampaIntestazione(e, 430, 120, _Font, Brushes.DarkBlue, "C", "AUTORIZZAZIONI", YPos, True, Color.FromArgb(240, 240, 240), False)
            StampaIntestazione(e, 555, 119, _Font, Brushes.DarkBlue, "C", "ORDINATO", YPos, True, Color.FromArgb(240, 240, 240), False)
            StampaIntestazione(e, 680, 120, _Font, Brushes.DarkBlue, "C", "FATTURATO", YPos, True, Color.FromArgb(240, 240, 240), False)
            YPos = CurrentY + 20

            If administrator = True Then Stampa(e, 5, 0, _Font, Brushes.DarkBlue, "C", "Iniziale", YPos, True, Nothing, False)
            Stampa(e, 6, 5, _Font, Brushes.DarkBlue, "C", "Autorizzato", YPos, True, Nothing, False)
            Stampa(e, 7, 0, _Font, Brushes.DarkBlue, "C", "Da autorizz.", YPos, True, Nothing, False)
            Stampa(e, 8, 5, _Font, Brushes.DarkBlue, "C", "Ordinato", YPos, True, Nothing, False)
            Stampa(e, 10, 5, _Font, Brushes.DarkBlue, "C", "Fatturato", YPos, True, Nothing, False)
            Stampa(e, 11, 0, _Font, Brushes.DarkBlue, "C", "Da Fatt.", YPos, True, Nothing, False)


            Dim BudgetGiaAutorizzato As Double = 0
            Dim Commessa As String = RS.Fields("Job").Value
            Dim CommessaSql As String = Replace(Commessa, "'", "''")
            Dim ContoSql As String = Replace(RS.Fields("Conto").Value & "", "'", "''")


            Dim TotOrdinatoEsclusoQuello As Double = 0
            ' Initial budget for this company, account, job and order year. The stored value is
            ' negated, so a stored -50000 reads as 50000; with no row the budget stays 0.
            Sql = "Select ImportoBGTInizio from BCo_BudgetRD where Azienda = '" & Replace(Ditta, "'", "''") & "' and PdC = '" & ContoSql & "' and " &
                   "Commessa = '" & CommessaSql & "' and Anno = " & Year(RS.Fields("OrderDate").Value)
            NewRS.Open(Sql, Db, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
            If Not NewRS.EOF Then
                BudgetGiaAutorizzato = -NewRS.Fields("ImportoBGTInizio").Value
            End If
            NewRS.Close()


            Dim GiaFatturato As Double = 0
            Dim TotaleDaAutorizzare As Double = 0
            YPos = CurrentY + 50
            Stampa(e, 2, 0, _Font, Brushes.Black, "S", "Già autorizzati", YPos, False, Nothing, False)
            If administrator = True Then Stampa(e, 5, 0, _Font, Brushes.Black, "D", Format(BudgetGiaAutorizzato, "#,##0"), YPos, True, Nothing, False)
            ' BudgetResiduo starts from the budget and is lowered by already-approved and pending
            ' amounts here, then by each detail row, to decide per row between "OK" and the
            ' warning icon.
            BudgetResiduo = BudgetGiaAutorizzato
            ' Sums lines marked "OK" for this job whose delivery year equals the order year; Group
            ' By/Having keeps only the row's account, so there is at most one row, and none leaves
            ' the amount at 0.
            Sql = "Select Sum(TaxableAmount) as Importo from " & NDataBase & ".dbo.MA_PurchaseOrdDetails where Year(ExpectedDeliveryDate) = " & Year(RS.Fields("OrderDate").Value) &
                  " and ReferenceDocNo = 'OK' and Job = '" & CommessaSql & "' Group By OffSet Having OffSet = '" & ContoSql & "'"
            NewRS.Open(Sql, Db, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
            If Not NewRS.EOF Then
                TotOrdinatoEsclusoQuello = NewRS.Fields("Importo").Value
                BudgetResiduo -= TotOrdinatoEsclusoQuello
            End If
            NewRS.Close()
            ' Approved lines count as both authorized and ordered, so the same sum fills both
            ' columns and the pending cell on this row is 0.
            Stampa(e, 6, 10, _Font, Brushes.Black, "D", Format(TotOrdinatoEsclusoQuello, "#,##0"), YPos, True, Nothing, False)
            Stampa(e, 7, 0, _Font, Brushes.Black, "D", Format(0, "#,##0"), YPos, True, Nothing, False)
            Stampa(e, 8, 10, _Font, Brushes.Black, "D", Format(TotOrdinatoEsclusoQuello, "#,##0"), YPos, True, Nothing, False)


            ' An aggregate without Group By always returns one row, NULL when nothing matches, so
            ' this result is tested with IsDBNull rather than EOF. Each amount's sign depends on
            ' its DebitCreditSign.
            Sql = "Select Sum(Case when DebitCreditSign = 4980736 then Amount else -Amount End) as Fatturato from " & NDataBase & ".dbo.MA_CostAccEntriesDetail as A " &
                  "where Year(A.PostingDate) = " & Year(RS.Fields("ExpectedDeliveryDate").Value) & " and Job = '" & CommessaSql & "' and Account = '" & ContoSql & "' and CodeType = 7995393"
            NewRS.Open(Sql, Db, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
            If IsDBNull(NewRS.Fields("Fatturato").Value) = False Then
                GiaFatturato = NewRS.Fields("Fatturato").Value
            Else
                GiaFatturato = 0
            End If
            NewRS.Close()
            Stampa(e, 10, 10, _Font, Brushes.Black, "D", Format(GiaFatturato, "#,##0"), YPos, True, Nothing, False)
            ' Still to invoice is ordered minus invoiced, e.g. 12000 ordered and 8000 invoiced
            ' prints 4,000.
            Stampa(e, 11, 0, _Font, Brushes.Black, "D", Format(TotOrdinatoEsclusoQuello - GiaFatturato, "#,##0"), YPos, True, Nothing, False)

            YPos += 17
            Stampa(e, 2, 0, _Font, Brushes.Black, "S", "Da autorizzare (escluso questo)", YPos, False, Nothing, False)

            ' Pending amounts are lines not marked "OK" for the same job and account, excluding
            ' this order. The year comes from this row's expected delivery date, not the order
            ' date. No row means 0 here too.
            TotaleAutorizzazione = 0
            Sql = "Select Sum(TaxableAmount) as Importo from " & NDataBase & ".dbo.MA_PurchaseOrdDetails where Year(ExpectedDeliveryDate) = " & Year(RS.Fields("ExpectedDeliveryDate").Value) &
                  " and ReferenceDocNo <> 'OK' and Job = '" & CommessaSql & "' and PurchaseOrdId <> " & RS.Fields("PurchaseOrdId").Value & " Group By OffSet Having OffSet = '" & ContoSql & "'"
            NewRS.Open(Sql, Db, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
            If Not NewRS.EOF Then
                TotaleAutorizzazione = NewRS.Fields("Importo").Value
                ' TotaleDaAutorizzare collects other pending orders plus this order, and feeds
                ' both the total row and the budget check.
                TotaleDaAutorizzare += TotaleAutorizzazione
                BudgetResiduo -= TotaleAutorizzazione
            End If
            NewRS.Close()
            Stampa(e, 7, 0, _Font, Brushes.Black, "D", Format(TotaleAutorizzazione, "#,##0"), YPos, False, Nothing, False)

            ' For "AB", this order counts only its lines not yet marked "OK". Other companies
            ' count every line of the order. No row means 0, not the pending amount above.
            TotaleAutorizzazione = 0
            ' Only the pending query lowers BudgetResiduo; this order's own amount is subtracted
            ' row by row in the detail loop, so it is not counted twice.
            If Ditta <> "AB" Then
                YPos += 17
                Stampa(e, 2, 0, _Font, Brushes.Black, "S", "Questa autorizzazione", YPos, False, Nothing, False)
                Sql = "Select Sum(TaxableAmount) as Importo from " & NDataBase & ".dbo.MA_PurchaseOrdDetails where Year(ExpectedDeliveryDate) = " & Year(RS.Fields("ExpectedDeliveryDate").Value) &
                      " and Job = '" & CommessaSql & "' and PurchaseOrdId = " & RS.Fields("PurchaseOrdId").Value & "Group By OffSet Having OffSet = '" & ContoSql & "'"
                NewRS.Open(Sql, Db, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                If Not NewRS.EOF Then
                    TotaleAutorizzazione = NewRS.Fields("Importo").Value
                    TotaleDaAutorizzare += TotaleAutorizzazione
                End If
                NewRS.Close()
                Stampa(e, 7, 0, _Font, Brushes.Black, "D", Format(TotaleAutorizzazione, "#,##0"), YPos, False, Nothing, False)
            Else
                YPos += 17
                Stampa(e, 2, 0, _Font, Brushes.Black, "S", "Questa autorizzazione", YPos, False, Nothing, False)
                Sql = "Select Sum(TaxableAmount) as Importo from " & NDataBase & ".dbo.MA_PurchaseOrdDetails where Year(ExpectedDeliveryDate) = " & Year(RS.Fields("ExpectedDeliveryDate").Value) &
                      " and ReferenceDocNo <> 'OK' and Job = '" & CommessaSql & "' and PurchaseOrdId = " & RS.Fields("PurchaseOrdId").Value & "Group By OffSet Having OffSet = '" & ContoSql & "'"
                NewRS.Open(Sql, Db, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                If Not NewRS.EOF Then
                    TotaleAutorizzazione = NewRS.Fields("Importo").Value
                    TotaleDaAutorizzare += TotaleAutorizzazione
                End If
                NewRS.Close()
                Stampa(e, 7, 0, _Font, Brushes.Black, "D", Format(TotaleAutorizzazione, "#,##0"), YPos, False, Nothing, False)

            End If

            YPos += 22
            Stampa(e, 2, 0, _Font, Brushes.Black, "S", "T O T A L E:", YPos, False, Nothing, False)

            ' The total row repeats the single data row for every column except pending, which
            ' becomes other pending orders plus this one.
            If administrator = True Then Stampa(e, 5, 0, _Font, Brushes.Black, "D", Format(BudgetGiaAutorizzato, "#,##0"), YPos, True, Nothing, False)
            Stampa(e, 6, 10, _Font, Brushes.Black, "D", Format(TotOrdinatoEsclusoQuello, "#,##0"), YPos, True, Nothing, False)
            Stampa(e, 7, 0, _Font, Brushes.Black, "D", Format(TotaleDaAutorizzare, "#,##0"), YPos, True, Nothing, False)
            Stampa(e, 8, 10, _Font, Brushes.Black, "D", Format(TotOrdinatoEsclusoQuello, "#,##0"), YPos, True, Nothing, False)
            Stampa(e, 10, 10, _Font, Brushes.Black, "D", Format(GiaFatturato, "#,##0"), YPos, True, Nothing, False)
            Stampa(e, 11, 0, _Font, Brushes.Black, "D", Format(TotOrdinatoEsclusoQuello - GiaFatturato, "#,##0"), YPos, True, Nothing, False)

            e.Graphics.DrawLine(Pens.LightGray, 50, YPos - 7, 810, YPos - 7)

            ' Budget check: budget minus approved minus all pending, e.g. 50000 - 30000 - 25000 =
            ' -5000 draws the warning icon beside the title and keeps -5000 for the footer
            ' message; a non-negative result or OkO skips both.
            If (BudgetGiaAutorizzato - TotOrdinatoEsclusoQuello - TotaleDaAutorizzare >= 0) Or OkO = True Then
            Else
                ' ATTENZIONE
                e.Graphics.DrawImage(PictureBox12.Image, 360, 60, 75, 75)
                PrimariportanteDI = BudgetGiaAutorizzato - TotOrdinatoEsclusoQuello - TotaleDaAutorizzare
            End If

            YPos += 20

            e.Graphics.DrawLine(Pens.LightGray, 50, YPos, 810, YPos)
            YPos += 5

            e.Graphics.FillRectangle(Brushes.LightGray, 50, YPos, 760, 4)
            YPos += 10

            YPos += 10
            _Font = New Font("Arial", 10, FontStyle.Bold, GraphicsUnit.World)
            StampaIntestazione(e, 50, 120, _Font, Brushes.DarkBlue, "C", "FORNITORE", YPos, True, Nothing, False)
            StampaIntestazione(e, 180, 80, _Font, Brushes.Black, "C", RS.Fields("Supplier").Value, YPos, True, Nothing, False)
            e.Graphics.DrawString(Replace(RS.Fields("CompanyName").Value, vbLf, "-"), _Font, Brushes.Black, 270, YPos)

            YPos += 20

            _Font = New Font("Arial", 10, FontStyle.Bold, GraphicsUnit.World)
            StampaIntestazione(e, 50, 120, _Font, Brushes.DarkBlue, "C", "CondPagamento", YPos, True, Nothing, False)

            If IsDBNull(RS.Fields("PaymentDescription").Value) = False Then
                e.Graphics.DrawString(RS.Fields("PaymentDescription").Value, _Font, Brushes.Black, 190, YPos)
            End If

            YPos += 25
            e.Graphics.DrawLine(Pens.LightGray, 50, YPos, 810, YPos)

            ' The footer's budget message reads PrimariportanteDI, a local, so it can be nonzero
            ' only on a page where this block ran.
            PrimaRigaOrdine = True
        End If

        ' Column widths for the detail table; the headings below and the Stampa calls in the loop
        ' use indexes 1 to 7.
        LCol(1) = 360
        LCol(2) = 70
        LCol(3) = 50
        LCol(4) = 50
        LCol(5) = 70
        LCol(6) = 70
        LCol(7) = 80

        _Font = New Font("Arial", 10, FontStyle.Bold, GraphicsUnit.World)
        YPos += 20
        StampaIntestazione(e, 50, 150, _Font, Brushes.DarkBlue, "C", "Dettaglio Autorizzazione", YPos, True, Color.FromArgb(240, 240, 240), False)
        StampaIntestazione(e, 410, 70, _Font, Brushes.DarkBlue, "C", "D.CONS.", YPos, True, Color.FromArgb(240, 240, 240), False)
        StampaIntestazione(e, 480, 50, _Font, Brushes.DarkBlue, "C", "STATO", YPos, True, Color.FromArgb(240, 240, 240), False)
        StampaIntestazione(e, 530, 50, _Font, Brushes.DarkBlue, "C", "U.M.", YPos, True, Color.FromArgb(240, 240, 240), False)
        StampaIntestazione(e, 580, 70, _Font, Brushes.DarkBlue, "C", "QUANTITA'", YPos, True, Color.FromArgb(240, 240, 240), False)
        StampaIntestazione(e, 650, 70, _Font, Brushes.DarkBlue, "C", "PZO UNIT.", YPos, True, Color.FromArgb(240, 240, 240), False)
        StampaIntestazione(e, 720, 80, _Font, Brushes.DarkBlue, "C", "IMPORTO", YPos, True, Color.FromArgb(240, 240, 240), False)

        ' A nonzero GiaAutorizzato becomes 2, marking the order as already printed; 0 stays 0.
        If GiaAutorizzato = 0 Then
        Else
            GiaAutorizzato = 2  'Vuol dire che è giá stampato
        End If

        Dim NewOffSet As String = ""
        ' A change of account ends the block, except on the first row after the header, so each
        ' account starts its own page with its own budget summary. E.g. OldConto "5010" followed
        ' by "5020" exits here, and the next page begins with "5020".
        While RS.EOF = False
            NewOffSet = RS.Fields("Conto").Value
            If NewOffSet <> OldConto And PrimaRigaOrdine = False Then Exit While

            _Font = New Font("Arial", 10, GraphicsUnit.World)
            TextMeasurement = e.Graphics.MeasureString("X", _Font)
            YPos += TextMeasurement.Height + 5

            ' The description may wrap, and StampaMultilinea returns the Y that the remaining
            ' columns of the row are drawn at.
            YPos = StampaMultilinea(e, 1, 0, _Font, Brushes.Black, "S", RS.Fields("ITEMDescription").Value, YPos, False, Nothing, False)
            Stampa(e, 2, 0, _Font, Brushes.Black, "C", RS.Fields("ExpectedDeliveryDate").Value, YPos, False, Nothing, False)
            Stampa(e, 4, 0, _Font, Brushes.Black, "C", RS.Fields("UoM").Value, YPos, False, Nothing, False)
            Stampa(e, 5, 0, _Font, Brushes.Black, "D", Format(RS.Fields("Qty").Value, "#,##0.00"), YPos, False, Nothing, False)
            Stampa(e, 6, 0, _Font, Brushes.Black, "D", Format(RS.Fields("UnitValue").Value, "#,##0.00"), YPos, False, Nothing, False)
            Stampa(e, 7, 0, _Font, Brushes.Black, "D", Format(RS.Fields("TaxableAmount").Value, "#,##0.00"), YPos, False, Nothing, False)

            ' TotOrdine(1) accumulates the order total across pages of the same block and is reset
            ' whenever a new page starts a fresh block.
            TotOrdine(1) += RS.Fields("TaxableAmount").Value

            ' Mirrors "Questa autorizzazione": company "AB" spends budget only on lines not yet
            ' marked "OK", others on every line. E.g. 5000 left with rows of 3000 and 4000 gives
            ' "OK", then the icon at -2000.
            If Ditta <> "AB" Then
                BudgetResiduo -= RS.Fields("TaxableAmount").Value
            Else
                If RS.Fields("ReferenceDocNo").Value <> "OK" Then
                    BudgetResiduo -= RS.Fields("TaxableAmount").Value
                End If

            End If

            ' On pages where the budget block was skipped, BudgetResiduo starts at 0, so any
            ' positive row amount drives it negative.
            If BudgetResiduo >= 0 Then
                Stampa(e, 3, 0, _Font, Brushes.DarkBlue, "C", "OK", YPos, False, Nothing, False)
            Else
                e.Graphics.DrawImage(PictureBox7.Image, 500, YPos - 1, 12, 12)
            End If


            ' After the first row, a change of account will end the loop.
            PrimaRigaOrdine = False
            OldConto = NewOffSet

            RS.MoveNext()

            ' The check runs after MoveNext, so the row just printed stays on this page and the
            ' next call resumes from the following row.
            If YPos > 950 Then Exit While
        End While

        ' After a page-full exit NewOffSet equals OldConto, so the footer is drawn only when RS is
        ' exhausted or the account changed.
        If RS.EOF = True Or NewOffSet <> OldConto Then
            YPos += 25
            e.Graphics.DrawLine(Pens.LightGray, 50, YPos, 810, YPos)
            YPos += 15

            e.Graphics.DrawString("Totale Autorizzazione", _Font, Brushes.DarkBlue, 565, YPos)

            StampaIntestazione(e, 710, 90, _Font, Brushes.DarkBlue, "C", Format(TotOrdine(1), "#,##0.00"), YPos, True, Color.LightYellow, True)

            ' A nonzero Double converts to True, so the message prints whenever a shortfall was
            ' recorded on this page and OkO is False; privileged users see the shortfall as a
            ' positive amount, e.g. -5000 printed as 5,000.00.
            If PrimariportanteDI And OkO = False Then
                _Font = New Font("Arial", 14, FontStyle.Bold, GraphicsUnit.World)
                YPos += 15
                If administrator = True Then e.Graphics.DrawString("ATTENZIONE!! VOCE DI SPESA E' FUORI BUDGET DI " & Format(-PrimariportanteDI, "#,##0.00") & " € !!!", _Font, Brushes.Black, 50, YPos) Else e.Graphics.DrawString("ATTENZIONE!! VOCE DI SPESA E' FUORI BUDGET !!!", _Font, Brushes.Black, 50, YPos)
            End If

            YPos += 30
            e.Graphics.FillRectangle(Brushes.LightGray, 50, YPos, 760, 4)
            e.Graphics.DrawLine(Pens.LightGray, 50, 890, 810, YPos)


            ' Note
            YPos = 895
            e.Graphics.DrawString("     NOTE:", _Font, Brushes.DarkBlue, 50, YPos)
            e.Graphics.DrawLine(Pens.LightGray, 50, YPos + 10, 120, YPos + 11)

            YPos = 910
            e.Graphics.FillRectangle(Brushes.LightGray, 50, YPos, 760, 4)

            ' The notes are printed through column 2, offset 20 from its start, so only LCol 1 and
            ' 2 are reset here.
            LCol(1) = 10
            LCol(2) = 700
            _Font = New Font("Arial", 12, FontStyle.Bold, GraphicsUnit.World)
            NotePagina = StampaMultilinea(e, 2, 20, _Font, _defaultBrush, "S", NoteOrdine, YPos + 5, False, Nothing, False)
            _Font = New Font("Arial", 9, FontStyle.Bold, GraphicsUnit.World)
            YPos = 920
            ' A 100-unit ruled box with three guide lines below the printed notes.
            e.Graphics.DrawRectangle(Pens.LightGray, 50, YPos, 760, 100)

            e.Graphics.DrawLine(Pens.LightGray, 60, YPos + 25, 800, YPos + 25)
            e.Graphics.DrawLine(Pens.LightGray, 60, YPos + 50, 800, YPos + 50)
            e.Graphics.DrawLine(Pens.LightGray, 60, YPos + 75, 800, YPos + 75)

            YPos = 1025
            e.Graphics.FillRectangle(Brushes.LightGray, 50, YPos, 760, 4)

            YPos = 1040
            ' Four signature columns, each 150 wide from x 200 to 800: an 18-high caption row over
            ' a 40-high signing row.
            StampaIntestazione(e, 200, 150, _Font, Brushes.DarkBlue, "C", "Richiedente", YPos, False, Nothing, False)
            StampaIntestazione(e, 350, 150, _Font, Brushes.DarkBlue, "C", "Persona autorizzata", YPos, False, Nothing, False)
            StampaIntestazione(e, 500, 150, _Font, Brushes.DarkBlue, "C", "Autorizzazione", YPos, False, Nothing, False)
            StampaIntestazione(e, 650, 150, _Font, Brushes.DarkBlue, "C", "Data", YPos, False, Nothing, False)


            e.Graphics.DrawRectangle(Pens.LightGray, 200, YPos - 2, 150, 18)
            e.Graphics.DrawRectangle(Pens.LightGray, 350, YPos - 2, 150, 18)
            e.Graphics.DrawRectangle(Pens.LightGray, 500, YPos - 2, 150, 18)
            e.Graphics.DrawRectangle(Pens.LightGray, 650, YPos - 2, 150, 18)

            YPos += 16
            e.Graphics.DrawRectangle(Pens.LightGray, 200, YPos - 2, 150, 40)
            e.Graphics.DrawRectangle(Pens.LightGray, 350, YPos - 2, 150, 40)
            e.Graphics.DrawRectangle(Pens.LightGray, 500, YPos - 2, 150, 40)
            e.Graphics.DrawRectangle(Pens.LightGray, 650, YPos - 2, 150, 40)

            Dim fontNome As New Font("Arial", 11, FontStyle.Italic)
            Dim RSU As New Recordset
            ' The requester cell is filled with the current user's name from AA_Utenti and the
            ' time of printing.
            RSU.Open("Select * from AA_Utenti where Codice = '" & Replace(NomeUtente, "'", "''") & "'", Db, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
            e.Graphics.DrawString(RSU.Fields("Nome").Value, fontNome, _defaultBrush, 205, YPos)
            e.Graphics.DrawString(Format(Now, "dd/MM/yyyy HH:mm"), _Font, _defaultBrush, 205, YPos + 15)
            RSU.Close()

            YPos = 1050

            _Font = New Font("Arial", 12, FontStyle.Bold Or FontStyle.Italic, GraphicsUnit.World)
            TextMeasurement = e.Graphics.MeasureString("FIRME", _Font)
            wmess = TextMeasurement.Width

            ' Centres "FIRME" on x 125 and draws the same shadowed box used for the title.
            CurrentX = 125 - wmess / 2
            YPosX = CurrentX - 20
            e.Graphics.DrawRectangle(Pens.Gray, YPosX, YPos, wmess + 40, 25)
            e.Graphics.FillRectangle(Brushes.Black, YPosX + 10, YPos + 27, wmess + 35, 4)
            e.Graphics.FillRectangle(Brushes.Black, YPosX + wmess + 42, YPos + 4, 4, 27)

            e.Graphics.DrawString("FIRME", _Font, Brushes.DarkBlue, CurrentX, YPos + 5)

            YPos = 1110

            e.Graphics.FillRectangle(Brushes.LightGray, 50, YPos, 760, 4)

            _Font = New Font("Arial", 8, FontStyle.Bold, GraphicsUnit.World)
            ' Footer line: long date at the left, the internal-use note centred on x 455, and the
            ' page label right-aligned to 810.
            e.Graphics.DrawString(Format(Now, "dddd dd MMMM yyyy"), _Font, Brushes.DarkBlue, 80, 1120)


            TextMeasurement = e.Graphics.MeasureString("Report ad esclusivo uso interno", _Font)
            wmess = TextMeasurement.Width
            CurrentX = 455 - wmess / 2
            e.Graphics.DrawString("Report ad esclusivo uso interno", _Font, Brushes.DarkBlue, CurrentX, 1120)

            ' NPagina goes up only when a footer is drawn, and "di N" is added only when
            ' UltimaPaginaDI is nonzero.
            NPagina += 1
            Dim ustr = "Pagina " & NPagina
            If UltimaPaginaDI <> 0 Then
                ustr = ustr & " di " & UltimaPaginaDI
            End If

            TextMeasurement = e.Graphics.MeasureString(ustr, _Font)
            wmess = TextMeasurement.Width
            CurrentX = 810 - wmess
            e.Graphics.DrawString(ustr, _Font, Brushes.DarkBlue, CurrentX, 1120)
        End If

        ' With no page range set, UltimaPagina is overwritten on each page, so after the last call
        ' it holds the page count shown in Label1.
        If PDoc.PrinterSettings.ToPage = 0 Then
            UltimaPagina = _currentPage
            Label1.Text = "Pagina 1 di " & UltimaPagina
            PaginaCorrente = 1
        End If


        ' When RS is exhausted, the job ends here whatever the page range, and RS is closed.
        If RS.EOF() Then
            GoTo FineSTamp
        End If

        ' Pages before the requested start page are still laid out so that their rows are consumed
        ' from RS. The surface is then cleared and its margin shift undone, and the routine jumps
        ' back to lay out the next page on the same PrintPageEventArgs, which starts as a page
        ' asked for below does.
        If _currentPage < PDoc.PrinterSettings.FromPage Then
            e.Graphics.Clear(Color.White)
            e.Graphics.ResetTransform()
            PrimaRigaOrdine = True
            TotOrdine(1) = 0
            GoTo SubPrimaRigaStampa
        End If

        ' A ToPage of 0 never equals a page number, so without a range printing goes on until RS
        ' is exhausted.
        If _currentPage = PDoc.PrinterSettings.ToPage Then
            e.HasMorePages = False
            RS.Close()
            PaginaCorrente = 1
        Else
            ' The next page starts a fresh block: the budget summary is printed again and the
            ' order total restarts, even if the same account continues.
            e.HasMorePages = True
            PrimaRigaOrdine = True  'Uscendo une ristampa la variabile è cambiata
            TotOrdine(1) = 0
        End If
        Exit Sub
' End of job: no more pages, and RS is closed so later runs must reopen it.
FineSTamp:
        e.HasMorePages = False
        RS.Close()

    End Sub

End Class
