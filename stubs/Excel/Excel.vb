' Stand-in for Microsoft Excel automation: the COM server "Excel.Application" (reached late-bound
' through CreateObject) and the Microsoft.Office.Interop.Excel types the program names. Workbooks
' are held and written by ClosedXML. Only the members the program calls are here.
Imports System.Drawing
Imports System.Globalization
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports ClosedXML.Excel

Namespace Microsoft.Office.Interop.Excel

    Public Enum XlBordersIndex
        xlEdgeLeft = 7
        xlEdgeTop = 8
        xlEdgeBottom = 9
        xlEdgeRight = 10
    End Enum

    Public Enum XlHAlign
        xlHAlignGeneral = 1
        xlHAlignLeft = -4131
        xlHAlignCenter = -4108
        xlHAlignRight = -4152
    End Enum

    ''' <summary>One Excel instance: its open workbooks. CreateObject("Excel.Application") makes one.</summary>
    <ProgId("Excel.Application")>
    Public Class Application
        Private ReadOnly mWorkbooks As Workbooks
        Private mVisible As Boolean
        Friend NuoviCreati As Integer

        Public Sub New()
            mWorkbooks = New Workbooks(Me)
        End Sub

        ''' <summary>
        ''' Stored but never read in this stub, so setting it changes nothing here; in Excel,
        ''' turning it off suppresses prompts such as the save and overwrite confirmations.
        ''' </summary>
        Public Property DisplayAlerts As Boolean = True

        Public ReadOnly Property Workbooks As Workbooks
            Get
                Return mWorkbooks
            End Get
        End Property

        ''' <summary>The last workbook added or opened that is still open.</summary>
        Public ReadOnly Property ActiveWorkbook As Workbook
            Get
                If mWorkbooks.Elenco.Count = 0 Then Return Nothing
                Return mWorkbooks.Elenco(mWorkbooks.Elenco.Count - 1)
            End Get
        End Property

        Public ReadOnly Property Worksheets As Sheets
            Get
                Return LibroAttivo().Worksheets
            End Get
        End Property

        ''' <summary>The cells of the active sheet (its first sheet).</summary>
        Public ReadOnly Property Cells As Range
            Get
                Return LibroAttivo().Worksheets(1).Cells
            End Get
        End Property

        ''' <summary>
        ''' Showing Excel would put the workbooks in front of the user. Here each open workbook is
        ''' written to the temp folder instead, and the path is printed.
        ''' </summary>
        Public Property Visible As Boolean
            Get
                Return mVisible
            End Get
            Set(value As Boolean)
                mVisible = value
                If value Then
                    For Each wb In mWorkbooks.Elenco
                        Dim f = Path.Combine(Path.GetTempPath(),
                            Path.GetFileNameWithoutExtension(wb.Name) & "_" & Now.ToString("yyyyMMdd_HHmmss_fff") & ".xlsx")
                        wb.Libro.SaveAs(f)
                        Console.WriteLine("Excel: cartella di lavoro " & wb.Name & " scritta in " & f)
                        Debug.WriteLine("Excel: cartella di lavoro " & wb.Name & " scritta in " & f)
                    Next
                End If
            End Set
        End Property

        Public Sub Quit()
            ' Every workbook is dropped unsaved whatever DisplayAlerts holds, whereas Excel with
            ' alerts on asks whether to save each changed workbook before quitting.
            mWorkbooks.Close()
            mVisible = False
        End Sub

        Private Function LibroAttivo() As Workbook
            Dim wb = ActiveWorkbook
            If wb Is Nothing Then Throw New COMException("Nessuna cartella di lavoro aperta.")
            Return wb
        End Function
    End Class

    Public Class Workbooks
        Friend ReadOnly Elenco As New List(Of Workbook)
        Private ReadOnly mApp As Application

        Friend Sub New(app As Application)
            mApp = app
        End Sub

        ''' <summary>A new workbook with one sheet, named as Italian Excel names it (Cartel1, Foglio1).</summary>
        Public Function Add(Optional Template As Object = Nothing) As Workbook
            ' Template is ignored here: the new workbook always starts with the single sheet
            ' Foglio1, whereas Excel bases it on the given template file or sheet-type constant.
            mApp.NuoviCreati += 1
            Dim x As New XLWorkbook()
            x.Worksheets.Add("Foglio1")
            Dim wb As New Workbook(mApp, x, "Cartel" & mApp.NuoviCreati, Nothing)
            Elenco.Add(wb)
            Return wb
        End Function

        ''' <summary>Opens an .xlsx/.xlsm file (ClosedXML reads no other format).</summary>
        Public Function Open(Filename As String) As Workbook
            Dim x As XLWorkbook
            Try
                x = New XLWorkbook(Filename)
            Catch ex As Exception
                Throw New COMException("Impossibile aprire il file " & Filename & ": " & ex.Message, ex)
            End Try
            Dim wb As New Workbook(mApp, x, Path.GetFileName(Filename), Path.GetFullPath(Filename))
            Elenco.Add(wb)
            Return wb
        End Function

        ''' <summary>Closes every open workbook without saving (as with DisplayAlerts off).</summary>
        Public Sub Close()
            For Each wb In Elenco.ToArray()
                wb.Close()
            Next
        End Sub
    End Class

    Public Class Workbook
        Friend ReadOnly Libro As XLWorkbook
        Friend ReadOnly App As Application
        Private mName As String
        Private mFullName As String
        Private ReadOnly mSheets As Sheets

        Friend Sub New(app As Application, libro As XLWorkbook, nome As String, percorso As String)
            Me.App = app
            Me.Libro = libro
            mName = nome
            mFullName = percorso
            mSheets = New Sheets(Me)
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return mName
            End Get
        End Property

        Public ReadOnly Property Sheets As Sheets
            Get
                Return mSheets
            End Get
        End Property

        Public ReadOnly Property Worksheets As Sheets
            Get
                Return mSheets
            End Get
        End Property

        ''' <summary>Writes the workbook to Filename (overwriting it) and takes that name.</summary>
        Public Sub SaveAs(Filename As String)
            Libro.SaveAs(Filename)
            mFullName = Path.GetFullPath(Filename)
            mName = Path.GetFileName(Filename)
        End Sub

        ''' <summary>Closes the workbook; unsaved changes are dropped.</summary>
        Public Sub Close(Optional SaveChanges As Object = Nothing)
            If SaveChanges IsNot Nothing AndAlso TypeOf SaveChanges Is Boolean AndAlso CBool(SaveChanges) Then
                ' A workbook made by Add has no path, so Close(True) throws in this stub; Excel
                ' instead asks the user for a file name.
                If mFullName Is Nothing Then Throw New COMException("La cartella " & mName & " non ha ancora un percorso.")
                Libro.SaveAs(mFullName)
            End If
            App.Workbooks.Elenco.Remove(Me)
            Libro.Dispose()
        End Sub
    End Class

    Public Class Sheets
        Private ReadOnly mBook As Workbook

        Friend Sub New(book As Workbook)
            mBook = book
        End Sub

        ''' <summary>A sheet by position (1 = first) or by name.</summary>
        Default Public ReadOnly Property Item(Index As Object) As Worksheet
            Get
                Dim ws As IXLWorksheet = Nothing
                If TypeOf Index Is String Then
                    If Not mBook.Libro.TryGetWorksheet(CStr(Index), ws) Then Throw New COMException("Foglio inesistente: " & CStr(Index))
                Else
                    Dim n = CInt(Index)
                    If n < 1 OrElse n > mBook.Libro.Worksheets.Count Then Throw New COMException("Indice foglio non valido: " & n)
                    ws = mBook.Libro.Worksheet(n)
                End If
                Return New Worksheet(mBook, ws)
            End Get
        End Property
    End Class

    Public Class Worksheet
        Friend ReadOnly Foglio As IXLWorksheet
        Friend ReadOnly Book As Workbook

        Friend Sub New(book As Workbook, foglio As IXLWorksheet)
            Me.Book = book
            Me.Foglio = foglio
        End Sub

        Public Property Name As String
            Get
                Return Foglio.Name
            End Get
            Set(value As String)
                Foglio.Name = value
            End Set
        End Property

        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Me, 1, 1, XLHelper.MaxRowNumber, XLHelper.MaxColumnNumber)
            End Get
        End Property

        ''' <summary>Range("A1"), Range("A1:Z40"), or Range(cell1, cell2) with addresses or ranges.</summary>
        Public ReadOnly Property Range(Cell1 As Object, Optional Cell2 As Object = Nothing) As Range
            Get
                Dim a = InRange(Cell1)
                If Cell2 Is Nothing Then Return a
                Dim b = InRange(Cell2)
                Return New Range(Me, Math.Min(a.R1, b.R1), Math.Min(a.C1, b.C1), Math.Max(a.R2, b.R2), Math.Max(a.C2, b.C2))
            End Get
        End Property

        ''' <summary>From the first to the last cell holding a value or a format (A1 on an empty sheet).</summary>
        Public ReadOnly Property UsedRange As Range
            Get
                Dim u = Foglio.RangeUsed(XLCellsUsedOptions.All)
                If u Is Nothing Then Return New Range(Me, 1, 1, 1, 1)
                Return New Range(Me, u.RangeAddress.FirstAddress.RowNumber, u.RangeAddress.FirstAddress.ColumnNumber,
                                 u.RangeAddress.LastAddress.RowNumber, u.RangeAddress.LastAddress.ColumnNumber)
            End Get
        End Property

        ''' <summary>Protects the sheet: only cells with Locked = False stay editable.</summary>
        Public Sub Protect(Optional Password As Object = Nothing)
            If Password Is Nothing OrElse TypeOf Password Is System.Reflection.Missing Then
                Foglio.Protect()
            Else
                Foglio.Protect(CStr(Password))
            End If
        End Sub

        ''' <summary>Saves the workbook holding this sheet.</summary>
        Public Sub SaveAs(Filename As String)
            Book.SaveAs(Filename)
        End Sub

        Private Function InRange(x As Object) As Range
            If TypeOf x Is Range Then Return DirectCast(x, Range)
            Dim r = Foglio.Range(CStr(x)).RangeAddress
            Return New Range(Me, r.FirstAddress.RowNumber, r.FirstAddress.ColumnNumber, r.LastAddress.RowNumber, r.LastAddress.ColumnNumber)
        End Function
    End Class

    ''' <summary>A rectangle of cells R1,C1 .. R2,C2 on a sheet.</summary>
    Public Class Range
        Friend ReadOnly Sheet As Worksheet
        Friend ReadOnly R1, C1, R2, C2 As Integer

        Friend Sub New(sheet As Worksheet, r1 As Integer, c1 As Integer, r2 As Integer, c2 As Integer)
            Me.Sheet = sheet
            Me.R1 = r1 : Me.C1 = c1 : Me.R2 = r2 : Me.C2 = c2
        End Sub

        Friend ReadOnly Property Zona As IXLRange
            Get
                Return Sheet.Foglio.Range(R1, C1, R2, C2)
            End Get
        End Property

        Private ReadOnly Property Primo As IXLCell
            Get
                Return Sheet.Foglio.Cell(R1, C1)
            End Get
        End Property

        Public ReadOnly Property Cells As Range
            Get
                Return Me
            End Get
        End Property

        ''' <summary>
        ''' Cells(r, c): the cell at row r, column c counted from this range's top-left cell (it may lie
        ''' outside the range). Cells(n): the n-th cell, row by row. Assigning to it sets the value.
        ''' </summary>
        Default Public Property Item(RowIndex As Object, Optional ColumnIndex As Object = Nothing) As Object
            Get
                Return Singola(RowIndex, ColumnIndex)
            End Get
            Set(value As Object)
                Singola(RowIndex, ColumnIndex).Value = value
            End Set
        End Property

        Private Function Singola(RowIndex As Object, ColumnIndex As Object) As Range
            Dim r, c As Integer
            If ColumnIndex Is Nothing OrElse TypeOf ColumnIndex Is System.Reflection.Missing Then
                Dim n = CInt(RowIndex) - 1
                Dim larghezza = C2 - C1 + 1
                r = R1 + n \ larghezza
                c = C1 + n Mod larghezza
            Else
                r = R1 + CInt(RowIndex) - 1
                c = C1 + CInt(ColumnIndex) - 1
            End If
            If r < 1 OrElse c < 1 OrElse r > XLHelper.MaxRowNumber OrElse c > XLHelper.MaxColumnNumber Then
                Throw New COMException("Riferimento di cella non valido.")
            End If
            Return New Range(Sheet, r, c, r, c)
        End Function

        ''' <summary>
        ''' Read: the top-left cell as Excel gives it (Double, Date, String, Boolean, Nothing when
        ''' empty, Integer error code); a multi-cell range gives a 1-based Object(,).
        ''' Write: every cell of the range.
        ''' </summary>
        Public Property Value As Object
            Get
                If R1 = R2 AndAlso C1 = C2 Then Return DaCella(Primo.Value)
                Dim a = Array.CreateInstance(GetType(Object), New Integer() {R2 - R1 + 1, C2 - C1 + 1}, New Integer() {1, 1})
                For r = R1 To R2
                    For c = C1 To C2
                        a.SetValue(DaCella(Sheet.Foglio.Cell(r, c).Value), r - R1 + 1, c - C1 + 1)
                    Next
                Next
                Return a
            End Get
            Set(value As Object)
                ' An array value is not spread over the cells as Excel spreads an Object(,). It
                ' reaches the last branch of Scrivi, so every cell gets the array's ToString text.
                For Each cella In Zona.Cells()
                    Scrivi(cella, value)
                Next
            End Set
        End Property

        ''' <summary>The top-left cell as displayed, with its number format and the current culture.</summary>
        Public ReadOnly Property Text As String
            Get
                Return Primo.GetFormattedString(CultureInfo.CurrentCulture)
            End Get
        End Property

        ''' <summary>English A1 formula ("=SUM(A1:A3)"), or a constant entered as if typed.</summary>
        Public WriteOnly Property Formula As Object
            Set(value As Object)
                Me.Value = value
            End Set
        End Property

        ''' <summary>
        ''' A formula in the user's language (Italian): function names, ';' between arguments, ','
        ''' as decimal point; references in A1 or R1C1 style. Stored as an English A1 formula.
        ''' </summary>
        Public WriteOnly Property FormulaLocal As Object
            Set(value As Object)
                Dim s = TryCast(value, String)
                For Each cella In Zona.Cells()
                    If s IsNot Nothing AndAlso s.StartsWith("=") Then
                        cella.FormulaA1 = DaItaliano(s, cella.Address.RowNumber, cella.Address.ColumnNumber)
                    Else
                        Scrivi(cella, value)
                    End If
                Next
            End Set
        End Property

        Public ReadOnly Property Font As Font
            Get
                Return New Font(Me)
            End Get
        End Property

        Public ReadOnly Property Interior As Interior
            Get
                Return New Interior(Me)
            End Get
        End Property

        ''' <summary>One edge of the range (XlBordersIndex), or all of its lines when omitted.</summary>
        Public ReadOnly Property Borders(Optional Index As Object = Nothing) As Border
            Get
                If Index Is Nothing OrElse TypeOf Index Is System.Reflection.Missing Then Return New Border(Me, 0)
                Return New Border(Me, CInt(Index))
            End Get
        End Property

        ''' <summary>Draws the outline of the range (LineStyle 1 = continuous; Weight 2 = thin).</summary>
        Public Sub BorderAround(Optional LineStyle As Object = Nothing, Optional Weight As Object = Nothing)
            Dim stile = StileBordo(If(LineStyle, 1), If(Weight, 2))
            Zona.Style.Border.OutsideBorder = stile
        End Sub

        Public WriteOnly Property ColumnWidth As Object
            Set(value As Object)
                Sheet.Foglio.Columns(C1, C2).Width = CDbl(value)
            End Set
        End Property

        ''' <summary>Excel constants (xlLeft -4131, xlCenter -4108, xlRight -4152, ...) or the 1-7 codes.</summary>
        Public WriteOnly Property HorizontalAlignment As Object
            Set(value As Object)
                Dim a As XLAlignmentHorizontalValues
                Select Case CInt(value)
                    Case 1 : a = XLAlignmentHorizontalValues.General
                    Case 2, -4131 : a = XLAlignmentHorizontalValues.Left
                    Case 3, -4108 : a = XLAlignmentHorizontalValues.Center
                    Case 4, -4152 : a = XLAlignmentHorizontalValues.Right
                    Case 5 : a = XLAlignmentHorizontalValues.Fill
                    Case 6, -4130 : a = XLAlignmentHorizontalValues.Justify
                    Case 7 : a = XLAlignmentHorizontalValues.CenterContinuous
                    Case -4117 : a = XLAlignmentHorizontalValues.Distributed
                    Case Else : Throw New COMException("Impossibile impostare la proprietà HorizontalAlignment.")
                End Select
                Zona.Style.Alignment.Horizontal = a
            End Set
        End Property

        Public WriteOnly Property NumberFormat As Object
            Set(value As Object)
                Zona.Style.NumberFormat.Format = CStr(value)
            End Set
        End Property

        ''' <summary>Takes effect once the sheet is protected.</summary>
        Public WriteOnly Property Locked As Object
            Set(value As Object)
                Zona.Style.Protection.Locked = CBool(value)
            End Set
        End Property

        ' ---- conversions ----

        Private Shared Function DaCella(v As XLCellValue) As Object
            Select Case v.Type
                Case XLDataType.Blank : Return Nothing
                Case XLDataType.Number : Return v.GetNumber()
                Case XLDataType.Text : Return v.GetText()
                Case XLDataType.Boolean : Return v.GetBoolean()
                Case XLDataType.DateTime : Return v.GetDateTime()
                Case XLDataType.TimeSpan : Return DateTime.FromOADate(v.GetTimeSpan().TotalDays)
                Case Else
                    ' Excel hands an error cell over as its error code (xlErrDiv0 = 2007, ...).
                    Dim codice As Integer
                    Select Case v.GetError()
                        Case XLError.NullValue : codice = 2000
                        Case XLError.DivisionByZero : codice = 2007
                        Case XLError.IncompatibleValue : codice = 2015
                        Case XLError.CellReference : codice = 2023
                        Case XLError.NameNotRecognized : codice = 2029
                        Case XLError.NumberInvalid : codice = 2036
                        Case Else : codice = 2042
                    End Select
                    Return &H800A0000 Or codice
            End Select
        End Function

        ''' <summary>
        ''' Writes a value as Excel does: numbers, dates and booleans as such; a string beginning with
        ''' "=" is an English A1 formula, one beginning with "'" is text; other strings that read as a
        ''' number or a date (in the US form, as the COM interface reads them) become one; "" empties.
        ''' </summary>
        Private Shared Sub Scrivi(cella As IXLCell, v As Object)
            If v Is Nothing OrElse TypeOf v Is DBNull Then
                cella.Value = Blank.Value
            ElseIf TypeOf v Is String Then
                Dim s = CStr(v)
                Dim d As Double, dt As DateTime
                If s = "" Then
                    cella.Value = Blank.Value
                ElseIf s.StartsWith("=") Then
                    cella.FormulaA1 = s
                ElseIf s.StartsWith("'") Then
                    ' The leading apostrophe stays in the stored text, so reading Value back gives
                    ' "'abc". Excel keeps the apostrophe only as the prefix character and gives
                    ' "abc".
                    cella.Value = s
                ElseIf Double.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, d) Then
                    cella.Value = d
                ElseIf DateTime.TryParseExact(s, {"M/d/yyyy", "M/d/yy", "M/d/yyyy H:mm", "M/d/yyyy H:mm:ss"},
                                              CultureInfo.InvariantCulture, DateTimeStyles.None, dt) Then
                    cella.Value = dt
                Else
                    cella.Value = s
                End If
            ElseIf TypeOf v Is Boolean Then
                cella.Value = CBool(v)
            ElseIf TypeOf v Is DateTime Then
                cella.Value = CDate(v)
            ElseIf TypeOf v Is Byte OrElse TypeOf v Is SByte OrElse TypeOf v Is Short OrElse TypeOf v Is UShort OrElse
                   TypeOf v Is Integer OrElse TypeOf v Is UInteger OrElse TypeOf v Is Long OrElse TypeOf v Is ULong OrElse
                   TypeOf v Is Single OrElse TypeOf v Is Double OrElse TypeOf v Is Decimal Then
                cella.Value = CDbl(v)
            ElseIf TypeOf v Is Range Then
                Scrivi(cella, DirectCast(v, Range).Value)
            Else
                cella.Value = v.ToString()
            End If
        End Sub

        ' Italian function names the program writes, with their English names.
        Private Shared ReadOnly FunzioniItaliane As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
            {"SOMMA", "SUM"}}

        Private Shared ReadOnly RifR1C1 As New Regex("(?<![A-Za-z0-9_.$!])R(\[[+-]?\d+\]|\d+)?C(\[[+-]?\d+\]|\d+)?(?![A-Za-z0-9_(])",
                                                      RegexOptions.IgnoreCase)
        Private Shared ReadOnly NomeFunzione As New Regex("(?<![A-Za-z0-9_.])([A-Za-z][A-Za-z0-9_.]*)\s*\(")

        ''' <summary>"=+R[-2]C+Somma(R[+12]C[-3]:R[+12]C)" written in cell (riga, col) → "+B40+SUM(...)".</summary>
        Friend Shared Function DaItaliano(f As String, riga As Integer, col As Integer) As String
            Dim sb As New System.Text.StringBuilder()
            Dim pezzi = f.Split(""""c)
            For i = 0 To pezzi.Length - 1
                Dim p = pezzi(i)
                If i Mod 2 = 0 Then
                    ' outside string literals
                    p = p.Replace(",", ".").Replace(";", ",")
                    ' Only the names in FunzioniItaliane, which holds SOMMA alone, are translated,
                    ' and any other Italian function name passes through unchanged. Excel
                    ' translates every localized function name in FormulaLocal.
                    p = NomeFunzione.Replace(p, Function(m)
                                                    Dim inglese As String = Nothing
                                                    If FunzioniItaliane.TryGetValue(m.Groups(1).Value, inglese) Then Return inglese & "("
                                                    Return m.Value
                                                End Function)
                    p = RifR1C1.Replace(p, Function(m) InA1(m, riga, col))
                End If
                If i > 0 Then sb.Append(""""c)
                sb.Append(p)
            Next
            Return sb.ToString()
        End Function

        Private Shared Function InA1(m As Match, riga As Integer, col As Integer) As String
            Dim r = Parte(m.Groups(1).Value, riga)
            Dim c = Parte(m.Groups(2).Value, col)
            If r.Item1 < 1 OrElse c.Item1 < 1 OrElse r.Item1 > XLHelper.MaxRowNumber OrElse c.Item1 > XLHelper.MaxColumnNumber Then Return "#REF!"
            Return If(c.Item2, "$", "") & XLHelper.GetColumnLetterFromNumber(c.Item1) & If(r.Item2, "$", "") & r.Item1
        End Function

        ' "" → same as base; "[n]" → base + n; "n" → absolute n.
        Private Shared Function Parte(s As String, base As Integer) As Tuple(Of Integer, Boolean)
            If s = "" Then Return Tuple.Create(base, False)
            If s.StartsWith("[") Then Return Tuple.Create(base + Integer.Parse(s.Trim("["c, "]"c), NumberStyles.AllowLeadingSign, CultureInfo.InvariantCulture), False)
            Return Tuple.Create(Integer.Parse(s, CultureInfo.InvariantCulture), True)
        End Function

        ''' <summary>Excel colour: a BGR number (as RGB() gives) or a System.Drawing.Color.</summary>
        Friend Shared Function Colore(v As Object) As XLColor
            If TypeOf v Is Color Then
                Dim c = DirectCast(v, Color)
                Return XLColor.FromArgb(c.R, c.G, c.B)
            End If
            Dim n = CInt(v)
            Return XLColor.FromArgb(n And &HFF, (n >> 8) And &HFF, (n >> 16) And &HFF)
        End Function

        ''' <summary>Excel LineStyle and Weight to a ClosedXML border style.</summary>
        Friend Shared Function StileBordo(lineStyle As Object, weight As Object) As XLBorderStyleValues
            Dim spesso = CInt(weight)
            Select Case CInt(lineStyle)
                Case -4142 : Return XLBorderStyleValues.None
                Case 1
                    Select Case spesso
                        Case 1 : Return XLBorderStyleValues.Hair
                        Case -4138 : Return XLBorderStyleValues.Medium
                        Case 4 : Return XLBorderStyleValues.Thick
                        Case Else : Return XLBorderStyleValues.Thin
                    End Select
                Case -4115 : Return If(spesso = -4138, XLBorderStyleValues.MediumDashed, XLBorderStyleValues.Dashed)
                Case 4 : Return If(spesso = -4138, XLBorderStyleValues.MediumDashDot, XLBorderStyleValues.DashDot)
                Case 5 : Return If(spesso = -4138, XLBorderStyleValues.MediumDashDotDot, XLBorderStyleValues.DashDotDot)
                Case -4118 : Return XLBorderStyleValues.Dotted
                Case -4119 : Return XLBorderStyleValues.Double
                Case 13 : Return XLBorderStyleValues.SlantDashDot
                Case Else : Throw New COMException("Impossibile impostare la proprietà LineStyle.")
            End Select
        End Function
    End Class

    Public Class Font
        Private ReadOnly mRange As Range

        Friend Sub New(r As Range)
            mRange = r
        End Sub

        Public WriteOnly Property Bold As Object
            Set(value As Object)
                mRange.Zona.Style.Font.Bold = CBool(value)
            End Set
        End Property

        Public WriteOnly Property Color As Object
            Set(value As Object)
                mRange.Zona.Style.Font.FontColor = Range.Colore(value)
            End Set
        End Property
    End Class

    Public Class Interior
        Private ReadOnly mRange As Range

        Friend Sub New(r As Range)
            mRange = r
        End Sub

        Public WriteOnly Property Color As Object
            Set(value As Object)
                mRange.Zona.Style.Fill.BackgroundColor = Range.Colore(value)
            End Set
        End Property
    End Class

    ''' <summary>One edge of a range (Index 7-10), or every line of it (Index 0).</summary>
    Public Class Border
        Private ReadOnly mRange As Range
        Private ReadOnly mIndex As Integer

        Friend Sub New(r As Range, index As Integer)
            mRange = r
            mIndex = index
        End Sub

        Public WriteOnly Property LineStyle As Object
            Set(value As Object)
                ' Weight is fixed at 2 (thin), so a continuous line always comes out Thin here.
                ' Excel keeps the border's current weight when only LineStyle is set.
                Dim stile = Range.StileBordo(value, 2)
                Dim z = mRange.Zona
                Select Case mIndex
                    Case 0 : z.Style.Border.OutsideBorder = stile : z.Style.Border.InsideBorder = stile
                    Case XlBordersIndex.xlEdgeLeft : z.FirstColumn().Style.Border.LeftBorder = stile
                    Case XlBordersIndex.xlEdgeTop : z.FirstRow().Style.Border.TopBorder = stile
                    Case XlBordersIndex.xlEdgeBottom : z.LastRow().Style.Border.BottomBorder = stile
                    Case XlBordersIndex.xlEdgeRight : z.LastColumn().Style.Border.RightBorder = stile
                    ' Excel also accepts the inside lines (xlInsideVertical 11, xlInsideHorizontal
                    ' 12) and the diagonals (5, 6); each of these throws in this stub.
                    Case Else : Throw New COMException("Bordo non gestito: " & mIndex)
                End Select
            End Set
        End Property
    End Class

End Namespace
