' Stand-in for the outside grid control BaiqiSoft.GridControl.MstGrid: the enums, the event
' arguments, and the Cell / Row / Column objects handed out by MstGrid.Cell(r, c), .Row(i) and
' .Column(i). Each object keeps only its grid and index and looks the data up at every use, so an
' index outside the grid reads as empty and a write there is ignored.
Option Strict Off
Imports System.Drawing

Namespace BaiqiSoft.GridControl

    Public Enum TextAlignment
        MiddleLeft
        MiddleCenter
        MiddleRight
        RightCenter     ' drawn like MiddleRight
    End Enum

    Public Enum EditMask
        None
        Currency
        QuarterNumber
        SignedDecimal
    End Enum

    Public Enum FocusRectMode
        None
        Cell
        Row
    End Enum

    Public Enum DecimalSeparator
        Dot
        Comma
        Coma = Comma
    End Enum

    Public Enum ThemeStyle
        Custom      ' header row shaded from ThemeCustomColorFrom to ThemeCustomColorTo
        System      ' header row in the system control colour
    End Enum

    Public Class CellEventArgs
        Inherits EventArgs
        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Col As Integer
        Public Sub New(row As Integer, col As Integer)
            Me.Row = row
            Me.Col = col
        End Sub
    End Class

    Public Class ScrollEventArgs
        Inherits EventArgs
    End Class

    Public Class AfterSelectionChangeEventArgs
        Inherits EventArgs
    End Class

    ' Look settings of a cell, row or column. Each setting keeps the moment it was made: when
    ' a cell's row, column and the cell itself all set one, the latest setting wins.
    Friend Class Look
        Public Back As Color, BackAt As Long
        Public Fore As Color, ForeAt As Long
        Public Align As TextAlignment, AlignAt As Long
        Public Bold As Boolean, BoldAt As Long
        Public Size As Single, SizeAt As Long
    End Class

    Friend Class CellData
        Public Text As String = ""
        Public Look As Look         ' Nothing until the cell gets a look of its own
    End Class

    Friend Class RowData
        Public ReadOnly Cells As New List(Of CellData)
        Public ReadOnly Look As New Look
        Public Height As Integer
        Public Hidden As Boolean
        Public Locked As Boolean
    End Class

    Friend Class ColData
        Public ReadOnly Look As New Look
        Public Width As Integer = 80
        Public Hidden As Boolean
        Public Locked As Boolean
        Public Mask As EditMask
        Public Decimals As Integer
    End Class

    Public Class GridCell
        Private ReadOnly Grid As MstGrid
        Private ReadOnly R As Integer, C As Integer

        Friend Sub New(grid As MstGrid, r As Integer, c As Integer)
            Me.Grid = grid : Me.R = r : Me.C = c
        End Sub

        Private Function Target() As CellData
            Return Grid.CellAt(R, C)
        End Function

        Private Function TargetLook() As Look
            Dim cell = Target()
            If cell Is Nothing Then Return Nothing
            If cell.Look Is Nothing Then cell.Look = New Look
            Return cell.Look
        End Function

        ' Object, not String: callers assign DBNull field values, numbers and Nothing. It always
        ' gives back a String: exactly the text set ("" for Nothing / DBNull).
        Public Property Text As Object
            Get
                Dim cell = Target()
                Return If(cell Is Nothing, "", cell.Text)
            End Get
            Set(value As Object)
                Dim cell = Target()
                If cell Is Nothing Then Return
                cell.Text = MstGrid.AsText(value)
                Grid.Redraw()
            End Set
        End Property

        Public Property FontBold As Boolean
            Get
                Return Grid.LookOf(R, C).Bold
            End Get
            Set(value As Boolean)
                Dim l = TargetLook()
                If l Is Nothing Then Return
                l.Bold = value : l.BoldAt = Grid.NextStamp()
                Grid.Redraw()
            End Set
        End Property

        Public Property ForeColor As Color
            Get
                Return Grid.LookOf(R, C).Fore
            End Get
            Set(value As Color)
                Dim l = TargetLook()
                If l Is Nothing Then Return
                l.Fore = value : l.ForeAt = Grid.NextStamp()
                Grid.Redraw()
            End Set
        End Property

        Public Property Alignment As TextAlignment
            Get
                Return Grid.LookOf(R, C).Align
            End Get
            Set(value As TextAlignment)
                Dim l = TargetLook()
                If l Is Nothing Then Return
                l.Align = value : l.AlignAt = Grid.NextStamp()
                Grid.Redraw()
            End Set
        End Property

        ' Makes this cell the current one, scrolls it into view and gives the grid the focus.
        Public Sub SetFocus()
            Grid.SetCurrent(R, C, True)
            Grid.Focus()
        End Sub
    End Class

    Public Class GridRow
        Private ReadOnly Grid As MstGrid
        Private ReadOnly R As Integer

        Friend Sub New(grid As MstGrid, r As Integer)
            Me.Grid = grid : Me.R = r
        End Sub

        Private Function Target() As RowData
            Return Grid.RowAt(R)
        End Function

        Private Function Change() As Look
            Dim row = Target()
            If row Is Nothing Then Return New Look    ' outside the grid: the change goes nowhere
            Grid.Redraw()
            Return row.Look
        End Function

        Public Property BackColor As Color
            Get
                Dim row = Target()
                Return If(row Is Nothing, Color.Empty, row.Look.Back)
            End Get
            Set(value As Color)
                Dim l = Change()
                l.Back = value : l.BackAt = Grid.NextStamp()
            End Set
        End Property

        Public Property ForeColor As Color
            Get
                Dim row = Target()
                Return If(row Is Nothing, Color.Empty, row.Look.Fore)
            End Get
            Set(value As Color)
                Dim l = Change()
                l.Fore = value : l.ForeAt = Grid.NextStamp()
            End Set
        End Property

        Public Property Alignment As TextAlignment
            Get
                Dim row = Target()
                Return If(row Is Nothing, TextAlignment.MiddleLeft, row.Look.Align)
            End Get
            Set(value As TextAlignment)
                Dim l = Change()
                l.Align = value : l.AlignAt = Grid.NextStamp()
            End Set
        End Property

        Public Property FontBold As Boolean
            Get
                Dim row = Target()
                Return row IsNot Nothing AndAlso row.Look.Bold
            End Get
            Set(value As Boolean)
                Dim l = Change()
                l.Bold = value : l.BoldAt = Grid.NextStamp()
            End Set
        End Property

        Public Property FontSize As Single
            Get
                Dim row = Target()
                Return If(row Is Nothing OrElse row.Look.SizeAt = 0, Grid.Font.Size, row.Look.Size)
            End Get
            Set(value As Single)
                Dim l = Change()
                l.Size = value : l.SizeAt = Grid.NextStamp()
            End Set
        End Property

        ' A height below 2 hides the row (the code sets 1 to hide one).
        Public Property Height As Integer
            Get
                Dim row = Target()
                Return If(row Is Nothing, 0, If(row.Hidden, 1, row.Height))
            End Get
            Set(value As Integer)
                Dim row = Target()
                If row Is Nothing Then Return
                row.Hidden = value < 2
                If value >= 2 Then row.Height = value
                Grid.Relayout()
            End Set
        End Property

        Public Property Locked As Boolean
            Get
                Dim row = Target()
                Return row IsNot Nothing AndAlso row.Locked
            End Get
            Set(value As Boolean)
                Dim row = Target()
                If row IsNot Nothing Then row.Locked = value
            End Set
        End Property
    End Class

    Public Class GridColumn
        Private ReadOnly Grid As MstGrid
        Private ReadOnly C As Integer

        Friend Sub New(grid As MstGrid, c As Integer)
            Me.Grid = grid : Me.C = c
        End Sub

        Private Function Target() As ColData
            Return Grid.ColumnAt(C)
        End Function

        ' A width below 2 hides the column (the code sets 1 to hide one).
        Public Property Width As Integer
            Get
                Dim col = Target()
                Return If(col Is Nothing, 0, If(col.Hidden, 1, col.Width))
            End Get
            Set(value As Integer)
                Dim col = Target()
                If col Is Nothing Then Return
                col.Hidden = value < 2
                If value >= 2 Then col.Width = value
                Grid.Relayout()
            End Set
        End Property

        Public Property BackColor As Color
            Get
                Dim col = Target()
                Return If(col Is Nothing, Color.Empty, col.Look.Back)
            End Get
            Set(value As Color)
                Dim col = Target()
                If col Is Nothing Then Return
                col.Look.Back = value : col.Look.BackAt = Grid.NextStamp()
                Grid.Redraw()
            End Set
        End Property

        Public Property Alignment As TextAlignment
            Get
                Dim col = Target()
                Return If(col Is Nothing, TextAlignment.MiddleLeft, col.Look.Align)
            End Get
            Set(value As TextAlignment)
                Dim col = Target()
                If col Is Nothing Then Return
                col.Look.Align = value : col.Look.AlignAt = Grid.NextStamp()
                Grid.Redraw()
            End Set
        End Property

        Public Property Locked As Boolean
            Get
                Dim col = Target()
                Return col IsNot Nothing AndAlso col.Locked
            End Get
            Set(value As Boolean)
                Dim col = Target()
                If col IsNot Nothing Then col.Locked = value
            End Set
        End Property

        ' Numeric editing: typed keys limited to digits, sign and separators; when the user ends
        ' the edit the text must be a number (else the old text comes back) and, with
        ' DecimalLength set, is written with that many decimals.
        Public Property EditMask As EditMask
            Get
                Dim col = Target()
                Return If(col Is Nothing, EditMask.None, col.Mask)
            End Get
            Set(value As EditMask)
                Dim col = Target()
                If col IsNot Nothing Then col.Mask = value
            End Set
        End Property

        Public Property DecimalLength As Integer
            Get
                Dim col = Target()
                Return If(col Is Nothing, 0, col.Decimals)
            End Get
            Set(value As Integer)
                Dim col = Target()
                If col IsNot Nothing Then col.Decimals = value
            End Set
        End Property
    End Class

End Namespace
