' Stand-in for the outside grid control BaiqiSoft.GridControl.MstGrid (only the members the
' program uses). A small owner-drawn grid of text cells with its own scroll bars (the DataGridView
' of Mono does not keep frozen columns and rows in place, nor scroll when told to by code).
' Row 0 is the header row: it stays on top, is not editable, and the code writes the headings in
' it. Columns left of FrozenCols stay in place when scrolling sideways.
' Cell texts are kept exactly as given. Indices outside ColCount / RowCount are tolerated: writes
' there are ignored and reads give "". The grid never grows by itself; only setting ColCount /
' RowCount changes its size.
' AfterEdit, AfterSelectionChange, CellLeave and Scroll come only from what the user does, never
' from values or positions set by code.
' LicenseKey is kept as given; there is no licence check.
Option Strict Off
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Globalization
Imports System.Linq
Imports System.Windows.Forms

Namespace BaiqiSoft.GridControl

    Public Class MstGrid
        Inherits Control

        Public Event AfterEdit As EventHandler(Of CellEventArgs)
        Public Event CellLeave As EventHandler(Of CellEventArgs)
        Public Event AfterSelectionChange As EventHandler(Of AfterSelectionChangeEventArgs)
        Public Event Scroll As EventHandler(Of ScrollEventArgs)

        Private ReadOnly Rows As New List(Of RowData)
        Private ReadOnly Cols As New List(Of ColData)
        Private Stamp As Long
        Private ReadOnly Fonts As New Dictionary(Of String, Font)
        Private ReadOnly HBar As New HScrollBar()
        Private ReadOnly VBar As New VScrollBar()
        Private HasH As Boolean, HasV As Boolean       ' scroll bars shown
        Private ReadOnly Editor As New TextBox()
        Private EditRow As Integer = -1, EditCol As Integer
        Private EditOld As String = ""
        Private SortCol As Integer = -1, SortDown As Boolean

        Private m_Left As Integer, m_Top As Integer = 1
        Private m_CurRow As Integer = -1, m_CurCol As Integer = -1
        Private m_RowHeight As Integer
        Private m_AutoRedraw As Boolean = True
        Private m_Editable As Boolean = True
        Private m_FrozenCols As Integer, m_FixedCols As Integer
        Private m_FocusRect As FocusRectMode = FocusRectMode.Cell
        Private m_HighlightHeaders As Boolean
        Private m_ThemeStyle As ThemeStyle = ThemeStyle.Custom
        Private m_ThemeFrom As Color = Color.FromArgb(244, 249, 251)
        Private m_ThemeTo As Color = Color.FromArgb(191, 204, 221)
        Private m_FormatProvider As IFormatProvider = CultureInfo.CurrentCulture

        ' Kept as set; the stand-in makes no use of them.
        Public Property LicenseKey As String
        Public Property LanguageConfig As Object
        Public Property ButtonLocked As Boolean
        Public Property DecimalSeparator As DecimalSeparator
        Public Property AllowUserSort As Boolean    ' a click on a heading sorts rows 1.. by that column

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or
                     ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
            BackColor = SystemColors.Window
            HBar.Visible = False
            VBar.Visible = False
            Editor.Visible = False
            Editor.BorderStyle = BorderStyle.None
            Controls.Add(HBar)
            Controls.Add(VBar)
            Controls.Add(Editor)
            AddHandler HBar.Scroll, Sub(s, e) SetView(e.NewValue, m_Top, True)
            AddHandler VBar.Scroll, Sub(s, e) SetView(m_Left, e.NewValue, True)
            AddHandler Editor.KeyDown, AddressOf Editor_KeyDown
            AddHandler Editor.KeyPress, AddressOf Editor_KeyPress
            AddHandler Editor.Leave, Sub(s, e) EndEdit(True)
            m_RowHeight = Font.Height + 6
            ColCount = 5
            RowCount = 30
        End Sub

        ' ---------------------------------------------------------------- cells, rows, columns

        Public Function Cell(row As Integer, col As Integer) As GridCell
            Return New GridCell(Me, row, col)
        End Function

        Public Function Row(index As Integer) As GridRow
            Return New GridRow(Me, index)
        End Function

        Public Function Column(index As Integer) As GridColumn
            Return New GridColumn(Me, index)
        End Function

        Friend Function RowAt(r As Integer) As RowData
            Return If(r >= 0 AndAlso r < Rows.Count, Rows(r), Nothing)
        End Function

        Friend Function ColumnAt(c As Integer) As ColData
            Return If(c >= 0 AndAlso c < Cols.Count, Cols(c), Nothing)
        End Function

        Friend Function CellAt(r As Integer, c As Integer) As CellData
            If r < 0 OrElse r >= Rows.Count OrElse c < 0 OrElse c >= Cols.Count Then Return Nothing
            Return Rows(r).Cells(c)
        End Function

        Friend Shared Function AsText(value As Object) As String
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return ""
            Return CStr(value)
        End Function

        Friend Function NextStamp() As Long
            Stamp += 1
            Return Stamp
        End Function

        ' The look a cell is drawn with: for each setting the latest of column, row and cell wins
        ' (the header row does not take column settings).
        Friend Function LookOf(r As Integer, c As Integer) As Look
            Dim res As New Look With {.Back = BackColor, .Fore = ForeColor, .Align = TextAlignment.MiddleLeft, .Size = Font.Size}
            Dim cell = CellAt(r, c)
            If cell Is Nothing Then Return res
            If r = 0 OrElse c < m_FixedCols Then
                res.Back = If(m_ThemeStyle = ThemeStyle.System, SystemColors.Control, m_ThemeTo)
                res.Fore = SystemColors.ControlText
                If r = 0 Then res.Align = TextAlignment.MiddleCenter
            End If
            For Each l In {If(r = 0, Nothing, Cols(c).Look), Rows(r).Look, cell.Look}
                If l Is Nothing Then Continue For
                If l.BackAt > res.BackAt Then res.Back = l.Back : res.BackAt = l.BackAt
                If l.ForeAt > res.ForeAt Then res.Fore = l.Fore : res.ForeAt = l.ForeAt
                If l.AlignAt > res.AlignAt Then res.Align = l.Align : res.AlignAt = l.AlignAt
                If l.BoldAt > res.BoldAt Then res.Bold = l.Bold : res.BoldAt = l.BoldAt
                If l.SizeAt > res.SizeAt Then res.Size = l.Size : res.SizeAt = l.SizeAt
            Next
            Return res
        End Function

        Private Function FontOf(l As Look) As Font
            Dim key = l.Size.ToString(CultureInfo.InvariantCulture) & If(l.Bold, "b", "")
            Dim f As Font = Nothing
            If Not Fonts.TryGetValue(key, f) Then
                f = New Font(Font.FontFamily, l.Size, If(l.Bold, FontStyle.Bold, FontStyle.Regular))
                Fonts(key) = f
            End If
            Return f
        End Function

        ' ---------------------------------------------------------------- size

        ' Number of columns, column 0 included. Cells of the columns that remain are kept.
        Public Property ColCount As Integer
            Get
                Return Cols.Count
            End Get
            Set(value As Integer)
                EndEdit(True)
                value = Math.Max(0, value)
                While Cols.Count > value
                    Cols.RemoveAt(Cols.Count - 1)
                End While
                While Cols.Count < value
                    Cols.Add(New ColData)
                End While
                For Each r In Rows
                    FitCells(r)
                Next
                If m_CurCol >= value Then m_CurCol = value - 1
                Relayout()
            End Set
        End Property

        ' Number of rows, header row 0 included. Rows that remain are kept.
        Public Property RowCount As Integer
            Get
                Return Rows.Count
            End Get
            Set(value As Integer)
                EndEdit(True)
                value = Math.Max(0, value)
                If Rows.Count > value Then Rows.RemoveRange(value, Rows.Count - value)
                While Rows.Count < value
                    Dim r As New RowData With {.Height = m_RowHeight}
                    FitCells(r)
                    Rows.Add(r)
                End While
                If m_CurRow >= value Then m_CurRow = value - 1
                Relayout()
            End Set
        End Property

        Private Sub FitCells(r As RowData)
            If r.Cells.Count > Cols.Count Then r.Cells.RemoveRange(Cols.Count, r.Cells.Count - Cols.Count)
            While r.Cells.Count < Cols.Count
                r.Cells.Add(New CellData)
            End While
        End Sub

        ' Height of the rows, those already there included.
        Public Property DefaultRowHeight As Integer
            Get
                Return m_RowHeight
            End Get
            Set(value As Integer)
                m_RowHeight = Math.Max(2, value)
                For Each r In Rows
                    r.Height = m_RowHeight
                Next
                Relayout()
            End Set
        End Property

        ' Columns left of FrozenCols do not scroll; those left of FixedCols do not scroll, are
        ' drawn like headings and are not editable.
        Public Property FrozenCols As Integer
            Get
                Return m_FrozenCols
            End Get
            Set(value As Integer)
                m_FrozenCols = Math.Max(0, value)
                Relayout()
            End Set
        End Property

        Public Property FixedCols As Integer
            Get
                Return m_FixedCols
            End Get
            Set(value As Integer)
                m_FixedCols = Math.Max(0, value)
                Relayout()
            End Set
        End Property

        Private Function FrozenN() As Integer
            Return Math.Min(Math.Max(m_FrozenCols, m_FixedCols), Cols.Count)
        End Function

        ' ---------------------------------------------------------------- look

        ' While False, changes are not drawn until it is set back to True.
        Public Property AutoRedraw As Boolean
            Get
                Return m_AutoRedraw
            End Get
            Set(value As Boolean)
                m_AutoRedraw = value
                Redraw()
            End Set
        End Property

        Friend Sub Redraw()
            If m_AutoRedraw Then Invalidate()
        End Sub

        Public Property ThemeStyle As ThemeStyle
            Get
                Return m_ThemeStyle
            End Get
            Set(value As ThemeStyle)
                m_ThemeStyle = value
                Redraw()
            End Set
        End Property

        Public Property ThemeCustomColorFrom As Color
            Get
                Return m_ThemeFrom
            End Get
            Set(value As Color)
                m_ThemeFrom = value
                Redraw()
            End Set
        End Property

        Public Property ThemeCustomColorTo As Color
            Get
                Return m_ThemeTo
            End Get
            Set(value As Color)
                m_ThemeTo = value
                Redraw()
            End Set
        End Property

        ' The heading of the current column is drawn darker.
        Public Property HighlightHeaders As Boolean
            Get
                Return m_HighlightHeaders
            End Get
            Set(value As Boolean)
                m_HighlightHeaders = value
                Redraw()
            End Set
        End Property

        ' Frame drawn round the current cell, round its row, or not at all.
        Public Property FocusRect As FocusRectMode
            Get
                Return m_FocusRect
            End Get
            Set(value As FocusRectMode)
                m_FocusRect = value
                Redraw()
            End Set
        End Property

        ' ---------------------------------------------------------------- layout and scrolling

        ' Area the cells are drawn in: inside the border, less the scroll bars shown.
        Private Function DataArea() As Rectangle
            Dim a As New Rectangle(1, 1, Math.Max(0, ClientSize.Width - 2), Math.Max(0, ClientSize.Height - 2))
            If HasV Then a.Width = Math.Max(0, a.Width - VBar.Width)
            If HasH Then a.Height = Math.Max(0, a.Height - HBar.Height)
            Return a
        End Function

        Private Function ColWidth(c As Integer) As Integer
            Return If(Cols(c).Hidden, 0, Cols(c).Width)
        End Function

        Private Function RowHeight(r As Integer) As Integer
            Return If(Rows(r).Hidden, 0, Rows(r).Height)
        End Function

        Private Function FrozenWidth() As Integer
            Dim w = 0
            For c = 0 To FrozenN() - 1
                w += ColWidth(c)
            Next
            Return w
        End Function

        Private Function HeaderHeight() As Integer
            Return If(Rows.Count > 0, RowHeight(0), 0)
        End Function

        ' Last useful first column / row: the one from which the rest just fits in the room.
        Private Function MaxLeft() As Integer
            Return LastStart(FrozenN(), Cols.Count, DataArea().Width - FrozenWidth(), AddressOf ColWidth)
        End Function

        Private Function MaxTop() As Integer
            Return LastStart(1, Rows.Count, DataArea().Height - HeaderHeight(), AddressOf RowHeight)
        End Function

        Private Shared Function LastStart(first As Integer, count As Integer, room As Integer, size As Func(Of Integer, Integer)) As Integer
            Dim start = first, used = 0
            For i = count - 1 To first Step -1
                Dim s = size(i)
                If s = 0 Then Continue For
                If used + s > room AndAlso used > 0 Then Exit For
                used += s
                start = i
            Next
            Return start
        End Function

        ' Places the scroll bars (shown only when needed) and keeps LeftCol / TopRow in range.
        Friend Sub Relayout()
            For pass = 1 To 2
                HasH = MaxLeft() > FrozenN()
                HasV = MaxTop() > 1
            Next
            HBar.Visible = HasH
            VBar.Visible = HasV
            Dim a = DataArea()
            HBar.SetBounds(a.Left, a.Bottom, a.Width, HBar.Height)
            VBar.SetBounds(a.Right, a.Top, VBar.Width, a.Height)
            Dim maxL = MaxLeft(), maxT = MaxTop()
            m_Left = Math.Max(FrozenN(), Math.Min(m_Left, maxL))
            m_Top = Math.Max(1, Math.Min(m_Top, maxT))
            SetBar(HBar, FrozenN(), maxL, m_Left, Math.Max(1, Cols.Count - maxL))
            SetBar(VBar, 1, maxT, m_Top, Math.Max(1, Rows.Count - maxT))
            If EditRow >= 0 Then EndEdit(True)
            Redraw()
        End Sub

        Private Shared Sub SetBar(bar As ScrollBar, min As Integer, max As Integer, value As Integer, page As Integer)
            value = Math.Max(min, Math.Min(value, max))
            If bar.Minimum = min AndAlso bar.Maximum = Math.Max(min, max) + page - 1 AndAlso bar.LargeChange = page AndAlso bar.Value = value Then Return
            bar.Value = bar.Minimum
            bar.Minimum = min
            bar.Maximum = Math.Max(min, max) + page - 1
            bar.LargeChange = page
            bar.SmallChange = 1
            bar.Value = value
        End Sub

        Protected Overrides Sub OnResize(e As EventArgs)
            MyBase.OnResize(e)
            Relayout()
        End Sub

        ' Scrolls to the given first column and row; Scroll is raised only when the user asked
        ' (raise = True) and the view really moved.
        Private Sub SetView(left As Integer, top As Integer, raise As Boolean)
            left = Math.Max(FrozenN(), Math.Min(left, MaxLeft()))
            top = Math.Max(1, Math.Min(top, MaxTop()))
            If left = m_Left AndAlso top = m_Top Then Return
            EndEdit(True)
            m_Left = left
            m_Top = top
            HBar.Value = Math.Max(HBar.Minimum, Math.Min(left, HBar.Maximum))
            VBar.Value = Math.Max(VBar.Minimum, Math.Min(top, VBar.Maximum))
            Redraw()
            If raise Then RaiseEvent Scroll(Me, New ScrollEventArgs())
        End Sub

        ' First scrollable column shown.
        Public Property LeftCol As Integer
            Get
                Return m_Left
            End Get
            Set(value As Integer)
                SetView(value, m_Top, False)
            End Set
        End Property

        ' First row shown under the header row.
        Public Property TopRow As Integer
            Get
                Return m_Top
            End Get
            Set(value As Integer)
                SetView(m_Left, value, False)
            End Set
        End Property

        ' Columns on screen as (index, x, width) and rows as (index, y, height).
        Private Function ShownCols() As List(Of Integer())
            Dim a = DataArea(), res As New List(Of Integer()), x = a.Left
            For c = 0 To Cols.Count - 1
                If c >= FrozenN() AndAlso c < m_Left Then Continue For
                If x >= a.Right Then Exit For
                If ColWidth(c) > 0 Then res.Add({c, x, ColWidth(c)}) : x += ColWidth(c)
            Next
            Return res
        End Function

        Private Function ShownRows() As List(Of Integer())
            Dim a = DataArea(), res As New List(Of Integer()), y = a.Top
            For r = 0 To Rows.Count - 1
                If r >= 1 AndAlso r < m_Top Then Continue For
                If y >= a.Bottom Then Exit For
                If RowHeight(r) > 0 Then res.Add({r, y, RowHeight(r)}) : y += RowHeight(r)
            Next
            Return res
        End Function

        Private Function CellRect(r As Integer, c As Integer) As Rectangle
            Dim sc = ShownCols().FirstOrDefault(Function(v) v(0) = c)
            Dim sr = ShownRows().FirstOrDefault(Function(v) v(0) = r)
            If sc Is Nothing OrElse sr Is Nothing Then Return Rectangle.Empty
            Return New Rectangle(sc(1), sr(1), sc(2), sr(2))
        End Function

        ' Scrolls so that the cell is wholly in view (as far as it can be).
        Private Sub ScrollTo(r As Integer, c As Integer, raise As Boolean)
            Dim a = DataArea()
            Dim left = m_Left, top = m_Top
            If c >= FrozenN() AndAlso c < Cols.Count Then
                If c < left Then left = c
                While left < c AndAlso FrozenWidth() + Enumerable.Range(left, c - left + 1).Sum(Function(i) ColWidth(i)) > a.Width
                    left += 1
                End While
            End If
            If r >= 1 AndAlso r < Rows.Count Then
                If r < top Then top = r
                While top < r AndAlso HeaderHeight() + Enumerable.Range(top, r - top + 1).Sum(Function(i) RowHeight(i)) > a.Height
                    top += 1
                End While
            End If
            SetView(left, top, raise)
        End Sub

        ' ---------------------------------------------------------------- current cell

        Public Property CurrentRowIndex As Integer
            Get
                Return m_CurRow
            End Get
            Set(value As Integer)
                If value >= -1 AndAlso value < Rows.Count Then m_CurRow = value : Redraw()
            End Set
        End Property

        Public Property CurrentColIndex As Integer
            Get
                Return m_CurCol
            End Get
            Set(value As Integer)
                If value >= -1 AndAlso value < Cols.Count Then m_CurCol = value : Redraw()
            End Set
        End Property

        ' Moves the current cell. Set by code (user = False) it raises no event; moved by the user
        ' it raises CellLeave for the old cell, then AfterSelectionChange.
        Friend Sub SetCurrent(r As Integer, c As Integer, show As Boolean, Optional user As Boolean = False)
            If CellAt(r, c) Is Nothing Then Return
            If show Then ScrollTo(r, c, user)
            If r = m_CurRow AndAlso c = m_CurCol Then Return
            EndEdit(True)
            Dim oldR = m_CurRow, oldC = m_CurCol
            m_CurRow = r
            m_CurCol = c
            Redraw()
            If user Then
                If CellAt(oldR, oldC) IsNot Nothing Then RaiseEvent CellLeave(Me, New CellEventArgs(oldR, oldC))
                RaiseEvent AfterSelectionChange(Me, New AfterSelectionChangeEventArgs())
            End If
        End Sub

        Private Function HitTest(p As Point) As Point
            Dim sc = ShownCols().FirstOrDefault(Function(v) p.X >= v(1) AndAlso p.X < v(1) + v(2))
            Dim sr = ShownRows().FirstOrDefault(Function(v) p.Y >= v(1) AndAlso p.Y < v(1) + v(2))
            If sc Is Nothing OrElse sr Is Nothing Then Return New Point(-1, -1)
            Return New Point(sc(0), sr(0))
        End Function

        ' ---------------------------------------------------------------- painting

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim g = e.Graphics
            Dim a = DataArea()
            g.FillRectangle(SystemBrushes.Window, ClientRectangle)
            g.SetClip(a)
            Dim gridPen As New Pen(Color.FromArgb(208, 215, 229))
            Dim rows = ShownRows(), cols = ShownCols()
            For Each sr In rows
                For Each sc In cols
                    PaintCell(g, sr(0), sc(0), New Rectangle(sc(1), sr(1), sc(2), sr(2)), gridPen)
                Next
            Next
            gridPen.Dispose()
            If m_FocusRect <> FocusRectMode.None AndAlso CellAt(m_CurRow, m_CurCol) IsNot Nothing AndAlso m_CurRow > 0 Then
                Dim rc = CellRect(m_CurRow, m_CurCol)
                If m_FocusRect = FocusRectMode.Row Then
                    Dim sr = rows.FirstOrDefault(Function(v) v(0) = m_CurRow)
                    rc = If(sr Is Nothing, Rectangle.Empty, New Rectangle(a.Left, sr(1), cols.Sum(Function(v) v(2)), sr(2)))
                End If
                If Not rc.IsEmpty Then
                    Using p As New Pen(SystemColors.Highlight, 2)
                        g.DrawRectangle(p, rc.X + 1, rc.Y + 1, rc.Width - 2, rc.Height - 2)
                    End Using
                End If
            End If
            g.ResetClip()
            ControlPaint.DrawBorder(g, ClientRectangle, SystemColors.ControlDark, ButtonBorderStyle.Solid)
            If HasH AndAlso HasV Then g.FillRectangle(SystemBrushes.Control, a.Right, a.Bottom, VBar.Width, HBar.Height)
        End Sub

        Private Sub PaintCell(g As Graphics, r As Integer, c As Integer, rc As Rectangle, gridPen As Pen)
            Dim l = LookOf(r, c)
            If r = 0 AndAlso m_ThemeStyle = ThemeStyle.Custom AndAlso l.BackAt = 0 Then
                Using b As New LinearGradientBrush(rc, m_ThemeFrom, m_ThemeTo, LinearGradientMode.Vertical)
                    g.FillRectangle(b, rc)
                End Using
            Else
                Dim back = l.Back
                If r = 0 AndAlso m_HighlightHeaders AndAlso c = m_CurCol Then back = ControlPaint.Dark(back, 0.1)
                Using b As New SolidBrush(back)
                    g.FillRectangle(b, rc)
                End Using
            End If
            Dim text = Rows(r).Cells(c).Text
            If text <> "" Then
                Dim flags = TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine Or TextFormatFlags.NoPrefix Or TextFormatFlags.EndEllipsis
                Select Case l.Align
                    Case TextAlignment.MiddleCenter : flags = flags Or TextFormatFlags.HorizontalCenter
                    Case TextAlignment.MiddleRight, TextAlignment.RightCenter : flags = flags Or TextFormatFlags.Right
                End Select
                TextRenderer.DrawText(g, text, FontOf(l), Rectangle.Inflate(rc, -3, 0), l.Fore, flags)
            End If
            g.DrawLine(gridPen, rc.Right - 1, rc.Top, rc.Right - 1, rc.Bottom - 1)
            g.DrawLine(If(r = 0, SystemPens.ControlDark, gridPen), rc.Left, rc.Bottom - 1, rc.Right - 1, rc.Bottom - 1)
        End Sub

        ' ---------------------------------------------------------------- mouse and keyboard

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            If Not Focused AndAlso Not Editor.Focused Then Focus()
            EndEdit(True)
            If e.Button <> MouseButtons.Left Then Return
            Dim hit = HitTest(e.Location)
            If hit.Y = 0 Then
                If AllowUserSort Then SortBy(hit.X)
            ElseIf hit.Y > 0 Then
                SetCurrent(hit.Y, hit.X, True, True)
            End If
        End Sub

        ' A double-click opens the editor on the cell, unless the DoubleClick handler took the
        ' focus away (a window of its own, say) meanwhile.
        Protected Overrides Sub OnDoubleClick(e As EventArgs)
            FocusLost = False
            MyBase.OnDoubleClick(e)
            If Not FocusLost AndAlso HitTest(PointToClient(MousePosition)) = New Point(m_CurCol, m_CurRow) Then BeginEdit(Nothing)
        End Sub

        Private FocusLost As Boolean

        Protected Overrides Sub OnLostFocus(e As EventArgs)
            FocusLost = True
            MyBase.OnLostFocus(e)
        End Sub

        Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            SetView(m_Left, m_Top - Math.Sign(e.Delta) * 3, True)
        End Sub

        Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
            Select Case keyData And Keys.KeyCode
                Case Keys.Up, Keys.Down, Keys.Left, Keys.Right, Keys.PageUp, Keys.PageDown, Keys.Home, Keys.End, Keys.Enter, Keys.F2
                    Return True
            End Select
            Return MyBase.IsInputKey(keyData)
        End Function

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.Handled Then Return
            Dim page = Math.Max(1, ShownRows().Count - 2)
            Select Case e.KeyCode
                Case Keys.Up : MoveBy(-1, 0)
                Case Keys.Down : MoveBy(1, 0)
                Case Keys.Left : MoveBy(0, -1)
                Case Keys.Right : MoveBy(0, 1)
                Case Keys.PageUp : MoveBy(-page, 0)
                Case Keys.PageDown : MoveBy(page, 0)
                Case Keys.Home : MoveBy(0, -Cols.Count)
                Case Keys.End : MoveBy(0, Cols.Count)
                Case Keys.F2, Keys.Enter : BeginEdit(Nothing)
                Case Else : Return
            End Select
            e.Handled = True
        End Sub

        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
            MyBase.OnKeyPress(e)
            If e.Handled OrElse Char.IsControl(e.KeyChar) Then Return
            BeginEdit(e.KeyChar.ToString())
            e.Handled = True
        End Sub

        ' Moves the current cell by rows / columns, over hidden ones, within rows 1.. and
        ' columns FixedCols..
        Private Sub MoveBy(dr As Integer, dc As Integer)
            Dim r = Math.Max(1, m_CurRow), c = Math.Max(m_FixedCols, m_CurCol)
            r = Stepped(r, dr, 1, Rows.Count - 1, Function(i) Rows(i).Hidden)
            c = Stepped(c, dc, m_FixedCols, Cols.Count - 1, Function(i) Cols(i).Hidden)
            If CellAt(r, c) IsNot Nothing Then SetCurrent(r, c, True, True)
        End Sub

        Private Shared Function Stepped(pos As Integer, delta As Integer, min As Integer, max As Integer, hidden As Func(Of Integer, Boolean)) As Integer
            Dim dir = Math.Sign(delta), n = Math.Abs(delta), best = pos
            Dim i = pos
            While n > 0
                i += dir
                If i < min OrElse i > max Then Exit While
                If hidden(i) Then Continue While
                best = i
                n -= 1
            End While
            Return best
        End Function

        ' Rows 1.. sorted by the column's text: numbers as numbers, the rest as text; a second
        ' click on the same heading reverses the order.
        Private Sub SortBy(c As Integer)
            If c < 0 OrElse Rows.Count < 3 Then Return
            SortDown = (c = SortCol) AndAlso Not SortDown
            SortCol = c
            Dim nfi = NumberFormat()
            Dim key = Function(r As RowData)
                          Dim v As Double
                          Return If(Double.TryParse(r.Cells(c).Text, NumberStyles.Number, nfi, v), v, Double.NaN)
                      End Function
            Dim body = Rows.Skip(1).ToList()
            Dim allNumbers = body.All(Function(r) r.Cells(c).Text = "" OrElse Not Double.IsNaN(key(r)))
            Dim sorted As IOrderedEnumerable(Of RowData)
            If allNumbers Then
                sorted = If(SortDown, body.OrderByDescending(Function(r) If(r.Cells(c).Text = "", Double.MinValue, key(r))),
                                      body.OrderBy(Function(r) If(r.Cells(c).Text = "", Double.MinValue, key(r))))
            Else
                sorted = If(SortDown, body.OrderByDescending(Function(r) r.Cells(c).Text, StringComparer.CurrentCultureIgnoreCase),
                                      body.OrderBy(Function(r) r.Cells(c).Text, StringComparer.CurrentCultureIgnoreCase))
            End If
            Dim ordered = sorted.ToList()
            Rows.RemoveRange(1, ordered.Count)
            Rows.AddRange(ordered)
            Redraw()
        End Sub

        ' ---------------------------------------------------------------- editing

        Public Property Editable As Boolean
            Get
                Return m_Editable
            End Get
            Set(value As Boolean)
                m_Editable = value
                If Not value Then EndEdit(True)
            End Set
        End Property

        ' Culture of the numbers typed in masked columns; DecimalSeparator picks the decimal sign.
        Public Property FormatProvider As IFormatProvider
            Get
                Return m_FormatProvider
            End Get
            Set(value As IFormatProvider)
                m_FormatProvider = If(value, CultureInfo.CurrentCulture)
            End Set
        End Property

        Private Function NumberFormat() As NumberFormatInfo
            Dim nfi = CType(NumberFormatInfo.GetInstance(m_FormatProvider).Clone(), NumberFormatInfo)
            If DecimalSeparator = DecimalSeparator.Dot Then
                nfi.NumberDecimalSeparator = "." : nfi.NumberGroupSeparator = ","
            Else
                nfi.NumberDecimalSeparator = "," : nfi.NumberGroupSeparator = "."
            End If
            Return nfi
        End Function

        Private Function CanEdit(r As Integer, c As Integer) As Boolean
            Return m_Editable AndAlso r >= 1 AndAlso c >= m_FixedCols AndAlso CellAt(r, c) IsNot Nothing AndAlso
                   Not Rows(r).Locked AndAlso Not Cols(c).Locked
        End Function

        ' Opens the editor on the current cell, with the cell text or with the key typed.
        Private Sub BeginEdit(typed As String)
            If EditRow >= 0 OrElse Not CanEdit(m_CurRow, m_CurCol) Then Return
            ScrollTo(m_CurRow, m_CurCol, True)
            Dim rc = CellRect(m_CurRow, m_CurCol)
            If rc.IsEmpty Then Return
            Dim l = LookOf(m_CurRow, m_CurCol)
            EditRow = m_CurRow
            EditCol = m_CurCol
            EditOld = Rows(EditRow).Cells(EditCol).Text
            Editor.Font = FontOf(l)
            Editor.BackColor = l.Back
            Editor.ForeColor = l.Fore
            Editor.TextAlign = If(l.Align = TextAlignment.MiddleLeft, HorizontalAlignment.Left,
                               If(l.Align = TextAlignment.MiddleCenter, HorizontalAlignment.Center, HorizontalAlignment.Right))
            Editor.Bounds = New Rectangle(rc.X + 2, rc.Y + Math.Max(1, (rc.Height - Editor.PreferredHeight) \ 2), rc.Width - 4, Math.Min(rc.Height - 2, Editor.PreferredHeight))
            Editor.Text = If(typed, EditOld)
            Editor.Visible = True
            Editor.Focus()
            If typed Is Nothing Then Editor.SelectAll() Else Editor.SelectionStart = Editor.Text.Length
        End Sub

        ' Closes the editor. On commit a masked column keeps only a number (else the old text),
        ' written with DecimalLength decimals when set; AfterEdit follows if the text changed.
        Private Sub EndEdit(commit As Boolean)
            If EditRow < 0 Then Return
            Dim r = EditRow, c = EditCol
            EditRow = -1
            Dim text = Editor.Text
            Dim hadFocus = Editor.Focused
            Editor.Visible = False
            If hadFocus Then Focus()
            If Not commit OrElse CellAt(r, c) Is Nothing Then Return
            Dim col = Cols(c)
            If col.Mask <> EditMask.None AndAlso text <> "" Then
                Dim nfi = NumberFormat()
                Dim v As Double
                If Double.TryParse(text, NumberStyles.Number Or NumberStyles.AllowParentheses, nfi, v) Then
                    If col.Decimals > 0 Then text = v.ToString("F" & col.Decimals, nfi)
                Else
                    text = EditOld
                End If
            End If
            If text = EditOld Then Return
            Rows(r).Cells(c).Text = text
            Redraw()
            RaiseEvent AfterEdit(Me, New CellEventArgs(r, c))
        End Sub

        Private Sub Editor_KeyDown(sender As Object, e As KeyEventArgs)
            Select Case e.KeyCode
                Case Keys.Escape : EndEdit(False)
                Case Keys.Enter : EndEdit(True) : MoveBy(1, 0)
                Case Keys.Up : EndEdit(True) : MoveBy(-1, 0)
                Case Keys.Down : EndEdit(True) : MoveBy(1, 0)
                Case Else : Return
            End Select
            e.Handled = True
            e.SuppressKeyPress = True
        End Sub

        Private Sub Editor_KeyPress(sender As Object, e As KeyPressEventArgs)
            If EditRow < 0 OrElse Cols(EditCol).Mask = EditMask.None Then Return
            If Char.IsControl(e.KeyChar) OrElse Char.IsDigit(e.KeyChar) OrElse "-.,".IndexOf(e.KeyChar) >= 0 Then Return
            e.Handled = True
        End Sub

        ' Text and selection of the cell being edited (Nothing / 0 when no cell is edited).
        Public Property EditText As String
            Get
                Return If(EditRow < 0, Nothing, Editor.Text)
            End Get
            Set(value As String)
                If EditRow >= 0 Then Editor.Text = If(value, "")
            End Set
        End Property

        Public Property EditSelectedText As String
            Get
                Return If(EditRow < 0, Nothing, Editor.SelectedText)
            End Get
            Set(value As String)
                If EditRow >= 0 Then Editor.SelectedText = If(value, "")
            End Set
        End Property

        Public Property EditSelectionStart As Integer
            Get
                Return If(EditRow < 0, 0, Editor.SelectionStart)
            End Get
            Set(value As Integer)
                If EditRow >= 0 Then Editor.SelectionStart = value
            End Set
        End Property

        Public Property EditSelectionLength As Integer
            Get
                Return If(EditRow < 0, 0, Editor.SelectionLength)
            End Get
            Set(value As Integer)
                If EditRow >= 0 Then Editor.SelectionLength = value
            End Set
        End Property

        Protected Overrides Sub OnLeave(e As EventArgs)
            EndEdit(True)
            MyBase.OnLeave(e)
        End Sub

        Protected Overrides Sub OnFontChanged(e As EventArgs)
            MyBase.OnFontChanged(e)
            For Each f In Fonts.Values
                f.Dispose()
            Next
            Fonts.Clear()
            Redraw()
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then
                For Each f In Fonts.Values
                    f.Dispose()
                Next
                Fonts.Clear()
            End If
            MyBase.Dispose(disposing)
        End Sub

    End Class

End Namespace
