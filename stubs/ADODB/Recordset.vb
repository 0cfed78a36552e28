' Stand-in for ADODB.Recordset, Fields and Field (ADO 2.x) as a client cursor: Open reads every
' row into memory; AddNew / field assignment / Update write back to the first table after FROM,
' by primary key (or by all original values when the table has none). Field.Type gives the ADO
' DataTypeEnum code SQL Server's provider would give; tinyint(1) and bit(1) come back Boolean.
Imports System.Collections
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.Odbc
Imports System.Linq
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

Namespace ADODB

    ''' <summary>
    ''' Unlike ADO's Recordset, this class has no Delete, Move, Find, Filter, Sort, Requery,
    ''' Bookmark, AbsolutePosition or GetRows, and its Update takes none of ADO's optional Fields
    ''' and Values arguments.
    ''' </summary>
    <ProgId("ADODB.Recordset"), ComVisible(True)>
    Public Class Recordset
        Private Cn As Connection
        Private Opened As Boolean
        Private Lock As LockTypeEnum = LockTypeEnum.adLockReadOnly
        Private Table As String               ' the table rows are written back to
        Friend Sheet As String                ' the sheet, on an Excel connection
        Friend ReadOnly Rows As New List(Of Object())
        Private Pos As Integer
        Private Edit As Object()              ' the row being changed or added, Nothing if none
        Private Changed As Boolean()
        Private Adding As Boolean

        Public ReadOnly Property Fields As New Fields(Me)

        Default Public ReadOnly Property Item(Index As Object) As Field
            Get
                Return Fields(Index)
            End Get
        End Property

        Public ReadOnly Property State As ObjectStateEnum
            Get
                Return If(Opened, ObjectStateEnum.adStateOpen, ObjectStateEnum.adStateClosed)
            End Get
        End Property

        ''' <summary>
        ''' CursorType is ignored and every row is read into memory at once. So MovePrevious and a
        ''' real RecordCount work whatever cursor is asked for, while ADO's default forward-only
        ''' cursor refuses MovePrevious and reports a RecordCount of -1. Source may only be a string
        ''' or a Command here, where ADO also accepts a Stream that holds a saved recordset.
        ''' </summary>
        Public Sub Open(Optional Source As Object = Nothing, Optional ActiveConnection As Object = Nothing, Optional CursorType As CursorTypeEnum = CursorTypeEnum.adOpenUnspecified, Optional LockType As LockTypeEnum = LockTypeEnum.adLockUnspecified, Optional Options As Integer = -1)
            If Opened Then Throw AdoError(3705, "Operation is not allowed when the object is open.")
            Dim cmd = TryCast(Source, Command)
            ' ActiveConnection must be a Connection object here. ADO also accepts a connection
            ' string and opens a connection of its own, but a string ends in error 3709 in this
            ' code.
            Dim c = TryCast(ActiveConnection, Connection)
            If c Is Nothing AndAlso cmd IsNot Nothing Then c = cmd.ActiveConnection
            If c Is Nothing OrElse c.State = ObjectStateEnum.adStateClosed Then Throw AdoError(3709, "The connection cannot be used to perform this operation. It is either closed or invalid in this context.")
            ' Any lock type except read-only allows edits, and no row is ever locked while it is
            ' being changed. In ADO, adLockPessimistic would lock the record at the data source as
            ' soon as editing begins.
            Lock = If(LockType = LockTypeEnum.adLockUnspecified, LockTypeEnum.adLockReadOnly, LockType)
            Dim sql = If(cmd IsNot Nothing, cmd.CommandText, CStr(Source))
            If Options = CommandTypeEnum.adCmdTable OrElse Regex.IsMatch(sql, "^\s*[\w.\[\]`$]+\s*$") Then sql = "SELECT * FROM " & sql
            If c.Excel IsNot Nothing Then
                c.Excel.Load(Me, sql)
                Loaded(c)
                Return
            End If
            ' A statement that returns no rows leaves the recordset closed, as in ADO.
            Run(c, sql, If(cmd IsNot Nothing, cmd.Parameters.Values(), Nothing))
        End Sub

        Friend Sub Loaded(c As Connection)
            Cn = c
            Opened = True
            Pos = 0
        End Sub

        ''' <summary>Runs sql with ? values; a row-returning statement opens this recordset. Returns the rows affected.</summary>
        Friend Function Run(c As Connection, sql As String, values As IList) As Integer
            If c.Excel IsNot Nothing Then Throw New NotSupportedException("SQL statements on an Excel workbook")
            Try
                Using cmd = c.NewCommand(sql)
                    If values IsNot Nothing Then
                        For Each v In values
                            cmd.Parameters.Add(Param(v))
                        Next
                    End If
                    If Not Regex.IsMatch(cmd.CommandText, "^[\s(]*(SELECT|SHOW|WITH|DESCRIBE|EXPLAIN)\b", RegexOptions.IgnoreCase) Then Return cmd.ExecuteNonQuery()
                    Using r = cmd.ExecuteReader()
                        Load(c, r, cmd.CommandText)
                    End Using
                    Return -1
                End Using
            Catch ex As OdbcException
                Throw DbError(ex)
            End Try
        End Function

        ''' <summary>Reads all rows. Column facts (key, auto-increment, tinyint(1) = BOOLEAN, real column or
        ''' expression) come from information_schema for the tables named after FROM and JOIN; the first
        ''' FROM table is the one Update writes to, and its columns are matched by name.</summary>
        Private Sub Load(c As Connection, r As OdbcDataReader, sql As String)
            Dim tables As New List(Of String)
            Table = Nothing
            For Each m As Match In Regex.Matches(sql, "\b(FROM|JOIN)\s+(`[^`]+`|[\w$]+)(?:\s*\.\s*(`[^`]+`|[\w$]+))?", RegexOptions.IgnoreCase)
                If Table Is Nothing AndAlso m.Groups(1).Value.ToUpperInvariant() = "FROM" Then Table = m.Value.Substring(m.Groups(2).Index - m.Index)
                tables.Add(If(m.Groups(3).Success, m.Groups(2).Value.Trim("`"c), Nothing))
                tables.Add(If(m.Groups(3).Success, m.Groups(3).Value, m.Groups(2).Value).Trim("`"c))
            Next
            Dim names = Enumerable.Range(0, r.FieldCount).Select(Function(x) r.GetDataTypeName(x).ToLowerInvariant()).ToList()
            For i = 0 To r.FieldCount - 1
                Fields.List.Add(New Field(Me, i, r.GetName(i), r.GetFieldType(i)))
            Next
            While r.Read()
                Dim vals(r.FieldCount - 1) As Object
                r.GetValues(vals)
                Rows.Add(vals)
            End While
            Dim info As DataTable = Nothing
            If Table IsNot Nothing AndAlso (Lock <> LockTypeEnum.adLockReadOnly OrElse names.Contains("tinyint") OrElse names.Contains("bigint")) Then info = Columns(c, tables, Table)
            For i = 0 To Fields.List.Count - 1
                Dim f = Fields.List(i)
                Dim isColumn = False
                If info IsNot Nothing Then
                    For Each col As DataRow In info.Rows
                        If Not String.Equals(col("COLUMN_NAME").ToString(), f.Name, StringComparison.OrdinalIgnoreCase) Then Continue For
                        isColumn = True
                        If names(i) = "tinyint" AndAlso col("COLUMN_TYPE").ToString().StartsWith("tinyint(1)") Then f.NetType = GetType(Boolean)
                        If CInt(col("T")) = 1 AndAlso f.BaseColumn = "" Then
                            f.BaseColumn = col("COLUMN_NAME").ToString()
                            f.IsKey = col("COLUMN_KEY").ToString() = "PRI"
                            f.IsAuto = col("EXTRA").ToString().Contains("auto_increment")
                        End If
                    Next
                End If
                f.Type = TypeCode(names(i), f.NetType, isColumn)
                If f.NetType Is GetType(Boolean) Then
                    For Each row In Rows
                        If Not IsDBNull(row(i)) Then row(i) = CBool(row(i))
                    Next
                End If
            Next
            Loaded(c)
        End Sub

        ''' <summary>information_schema.COLUMNS of the tables (schema, name pairs; schema Nothing for the
        ''' current database); column T is 1 for the target table's columns, listed first.</summary>
        Private Shared Function Columns(c As Connection, tables As List(Of String), target As String) As DataTable
            Dim t = Regex.Replace(target, "[`\s]", "").Split("."c)
            Dim sql = "SELECT COLUMN_NAME, COLUMN_TYPE, COLUMN_KEY, EXTRA, (TABLE_SCHEMA = IFNULL(?, DATABASE()) AND TABLE_NAME = ?) AS T FROM information_schema.COLUMNS WHERE 1=0"
            For x = 0 To tables.Count - 1 Step 2
                sql &= " OR (TABLE_SCHEMA = IFNULL(?, DATABASE()) AND TABLE_NAME = ?)"
            Next
            Using cmd = c.NewCommand(sql & " ORDER BY T DESC", False)
                cmd.Parameters.Add(Param(If(t.Length = 2, t(0), Nothing)))
                cmd.Parameters.Add(Param(t(t.Length - 1)))
                For Each v In tables
                    cmd.Parameters.Add(Param(v))
                Next
                Dim dt As New DataTable
                Using r = cmd.ExecuteReader()
                    dt.Load(r)
                End Using
                Return dt
            End Using
        End Function

        ''' <summary>The ADO DataTypeEnum code SQL Server's provider would give for a MariaDB column type.</summary>
        Private Shared Function TypeCode(typeName As String, t As Type, isColumn As Boolean) As DataTypeEnum
            If t Is GetType(Boolean) Then Return DataTypeEnum.adBoolean
            Select Case typeName
                Case "tinyint" : Return DataTypeEnum.adUnsignedTinyInt
                Case "smallint", "year" : Return DataTypeEnum.adSmallInt
                Case "mediumint", "integer", "int" : Return DataTypeEnum.adInteger
                Case "bigint" : Return If(isColumn, DataTypeEnum.adBigInt, DataTypeEnum.adInteger) ' COUNT(*) is int in SQL Server
                Case "decimal", "numeric" : Return DataTypeEnum.adNumeric
                Case "double" : Return DataTypeEnum.adDouble
                Case "float", "real" : Return DataTypeEnum.adSingle
                Case "date" : Return DataTypeEnum.adDBDate
                Case "time" : Return DataTypeEnum.adDBTime
                Case "datetime", "timestamp" : Return DataTypeEnum.adDBTimeStamp
                Case "char" : Return DataTypeEnum.adChar
                Case "text", "tinytext", "mediumtext", "longtext", "json" : Return DataTypeEnum.adLongVarChar
                Case "binary" : Return DataTypeEnum.adBinary
                Case "varbinary" : Return DataTypeEnum.adVarBinary
                Case "blob", "tinyblob", "mediumblob", "longblob" : Return DataTypeEnum.adLongVarBinary
            End Select
            If t Is GetType(Byte()) Then Return DataTypeEnum.adLongVarBinary
            Return DataTypeEnum.adVarChar
        End Function

        ''' <summary>An ODBC parameter for a value (NULL as a string parameter).</summary>
        Friend Shared Function Param(v As Object) As OdbcParameter
            If v Is Nothing OrElse IsDBNull(v) Then Return New OdbcParameter("?", OdbcType.NVarChar) With {.Value = DBNull.Value}
            If TypeOf v Is String Then Return New OdbcParameter("?", OdbcType.NVarChar, Math.Max(1, CStr(v).Length)) With {.Value = v}
            If TypeOf v Is Byte() Then Return New OdbcParameter("?", OdbcType.VarBinary, Math.Max(1, CType(v, Byte()).Length)) With {.Value = v}
            If TypeOf v Is Boolean Then Return New OdbcParameter("?", OdbcType.Int) With {.Value = If(CBool(v), 1, 0)}
            Return New OdbcParameter("?", v)
        End Function

        Private Sub NeedOpen()
            If Not Opened Then Throw AdoError(3704, "Operation is not allowed when the object is closed.")
        End Sub

        ''' <summary>
        ''' A pending edit is silently dropped here. ADO raises an error when Close is called during
        ''' an edit in immediate update mode, and requires Update or CancelUpdate first.
        ''' </summary>
        Public Sub Close()
            NeedOpen()
            Opened = False
            Edit = Nothing
            Adding = False
            Rows.Clear()
            Fields.List.Clear()
            Cn = Nothing
            Sheet = Nothing
        End Sub

        Public ReadOnly Property EOF As Boolean
            Get
                NeedOpen()
                Return Not Adding AndAlso Pos >= Rows.Count
            End Get
        End Property

        Public ReadOnly Property BOF As Boolean
            Get
                NeedOpen()
                Return Not Adding AndAlso (Pos < 0 OrElse Rows.Count = 0)
            End Get
        End Property

        Public ReadOnly Property RecordCount As Integer
            Get
                NeedOpen()
                Return Rows.Count
            End Get
        End Property

        Private Sub MoveTo(p As Integer)
            NeedOpen()
            If Edit IsNot Nothing Then Update()
            Pos = Math.Max(-1, Math.Min(p, Rows.Count))
        End Sub

        Public Sub MoveFirst()
            MoveTo(0)
        End Sub

        Public Sub MoveLast()
            MoveTo(Rows.Count - 1)
        End Sub

        Public Sub MoveNext()
            If EOF Then Throw AdoError(3021, "Either BOF or EOF is True, or the current record has been deleted.")
            MoveTo(Pos + 1)
        End Sub

        Public Sub MovePrevious()
            If BOF Then Throw AdoError(3021, "Either BOF or EOF is True, or the current record has been deleted.")
            MoveTo(Pos - 1)
        End Sub

        Friend Function GetValue(i As Integer) As Object
            NeedOpen()
            If Edit IsNot Nothing Then Return Edit(i)
            If Pos < 0 OrElse Pos >= Rows.Count Then Throw AdoError(3021, "Either BOF or EOF is True, or the current record has been deleted.")
            Return Rows(Pos)(i)
        End Function

        Friend Sub SetValue(i As Integer, v As Object)
            NeedOpen()
            If Lock = LockTypeEnum.adLockReadOnly Then Throw AdoError(3251, "Current Recordset does not support updating.")
            If Edit Is Nothing Then
                If Pos < 0 OrElse Pos >= Rows.Count Then Throw AdoError(3021, "Either BOF or EOF is True, or the current record has been deleted.")
                Edit = CType(Rows(Pos).Clone(), Object())
                Changed = New Boolean(Edit.Length - 1) {}
            End If
            Edit(i) = Fields.List(i).Coerce(v)
            Changed(i) = True
        End Sub

        Public Sub AddNew()
            NeedOpen()
            If Lock = LockTypeEnum.adLockReadOnly Then Throw AdoError(3251, "Current Recordset does not support updating.")
            If Edit IsNot Nothing Then Update()
            Edit = New Object(Fields.List.Count - 1) {}
            For i = 0 To Edit.Length - 1
                Edit(i) = DBNull.Value
            Next
            Changed = New Boolean(Edit.Length - 1) {}
            Adding = True
        End Sub

        Public Sub CancelUpdate()
            Edit = Nothing
            Adding = False
        End Sub

        Public Sub Update()
            NeedOpen()
            If Edit Is Nothing Then Return
            If Sheet IsNot Nothing Then
                Cn.Excel.Write(Me, If(Adding, Rows.Count, Pos), Edit)
            ElseIf Adding Then
                Insert()
            Else
                UpdateRow()
            End If
            If Adding Then
                Rows.Add(Edit)
                Pos = Rows.Count - 1
            Else
                Rows(Pos) = Edit
            End If
            Edit = Nothing
            Adding = False
        End Sub

        Private Function Target() As String
            If Table Is Nothing Then Throw AdoError(3251, "The recordset has no single table to update.")
            Return Table
        End Function

        Private Sub Insert()
            Dim names As New List(Of String), marks As New List(Of String), vals As New List(Of Object)
            For i = 0 To Edit.Length - 1
                If Changed(i) AndAlso Fields.List(i).BaseColumn <> "" Then
                    names.Add("`" & Fields.List(i).BaseColumn & "`")
                    marks.Add("?")
                    vals.Add(Edit(i))
                End If
            Next
            Exec("INSERT INTO " & Target() & " (" & String.Join(", ", names) & ") VALUES (" & String.Join(", ", marks) & ")", vals)
            For i = 0 To Edit.Length - 1
                If Fields.List(i).IsAuto AndAlso Not Changed(i) Then
                    Using cmd = Cn.NewCommand("SELECT LAST_INSERT_ID()", False)
                        Edit(i) = Fields.List(i).Coerce(cmd.ExecuteScalar())
                    End Using
                End If
            Next
        End Sub

        Private Sub UpdateRow()
            Dim sets As New List(Of String), where As New List(Of String), vals As New List(Of Object)
            For i = 0 To Edit.Length - 1
                If Changed(i) AndAlso Fields.List(i).BaseColumn <> "" Then sets.Add("`" & Fields.List(i).BaseColumn & "` = ?") : vals.Add(Edit(i))
            Next
            If sets.Count = 0 Then Return
            Dim old = Rows(Pos)
            Dim hasKey = Fields.List.Exists(Function(f) f.IsKey)
            For i = 0 To old.Length - 1
                Dim f = Fields.List(i)
                If f.BaseColumn = "" OrElse (hasKey AndAlso Not f.IsKey) Then Continue For
                If Not hasKey AndAlso (f.NetType Is GetType(Byte()) OrElse f.NetType Is GetType(Double) OrElse f.NetType Is GetType(Single) OrElse f.Type = DataTypeEnum.adLongVarChar) Then Continue For
                If IsDBNull(old(i)) Then
                    where.Add("`" & f.BaseColumn & "` IS NULL")
                Else
                    where.Add("`" & f.BaseColumn & "` = ?")
                    vals.Add(old(i))
                End If
            Next
            Dim n = Exec("UPDATE " & Target() & " SET " & String.Join(", ", sets) & " WHERE " & If(where.Count = 0, "1=1", String.Join(" AND ", where)) & If(hasKey, "", " LIMIT 1"), vals)
            If n = 0 Then Throw AdoError(3640, "Row cannot be located for updating. Some values may have been changed since it was last read.")
        End Sub

        Private Function Exec(sql As String, vals As List(Of Object)) As Integer
            Try
                Using cmd = Cn.NewCommand(sql, False)
                    For Each v In vals
                        cmd.Parameters.Add(Param(v))
                    Next
                    Return cmd.ExecuteNonQuery()
                End Using
            Catch ex As OdbcException
                Throw DbError(ex)
            End Try
        End Function
    End Class

    ''' <summary>
    ''' ADO's Fields collection also has Append, Delete and Refresh; this one only counts, indexes
    ''' and enumerates.
    ''' </summary>
    Public Class Fields
        Implements IEnumerable
        Private ReadOnly Rs As Recordset
        Friend ReadOnly List As New List(Of Field)

        Friend Sub New(rs As Recordset)
            Me.Rs = rs
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        ''' <summary>A field by position or by name (any case).</summary>
        Default Public ReadOnly Property Item(Index As Object) As Field
            Get
                If TypeOf Index Is String Then
                    Dim f = List.Find(Function(x) String.Equals(x.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                    If f Is Nothing Then Throw AdoError(3265, "Item cannot be found in the collection corresponding to the requested name or ordinal: " & CStr(Index))
                    Return f
                End If
                Dim i = CInt(Index)
                If i < 0 OrElse i >= List.Count Then Throw AdoError(3265, "Item cannot be found in the collection corresponding to the requested name or ordinal: " & i)
                Return List(i)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.GetEnumerator()
        End Function
    End Class

    ''' <summary>
    ''' Only Name, Type and Value are exposed. ADO's Field also has ActualSize, DefinedSize,
    ''' Attributes, Precision, NumericScale, OriginalValue, UnderlyingValue, AppendChunk and
    ''' GetChunk.
    ''' </summary>
    Public Class Field
        Private ReadOnly Rs As Recordset
        Private ReadOnly Index As Integer
        Friend NetType As Type
        Friend BaseColumn As String = ""
        Friend IsKey, IsAuto As Boolean

        Friend Sub New(rs As Recordset, index As Integer, name As String, netType As Type)
            Me.Rs = rs
            Me.Index = index
            Me.Name = name
            Me.NetType = netType
        End Sub

        Public ReadOnly Property Name As String
        Public Property Type As DataTypeEnum

        Public Property Value As Object
            Get
                Return Rs.GetValue(Index)
            End Get
            Set(v As Object)
                Rs.SetValue(Index, v)
            End Set
        End Property

        ''' <summary>v converted to the column's type.</summary>
        Friend Function Coerce(v As Object) As Object
            Return CoerceTo(v, NetType)
        End Function

        ''' <summary>v converted to t, the way a VB variant converts (strings by the current culture); Nothing or DBNull gives DBNull, no t leaves v as it is.</summary>
        Friend Shared Function CoerceTo(v As Object, t As Type) As Object
            If v Is Nothing OrElse IsDBNull(v) Then Return DBNull.Value
            If t Is Nothing OrElse t Is GetType(Object) OrElse t.IsInstanceOfType(v) Then Return v
            If t Is GetType(Byte()) Then Return CType(v, Byte())
            If t Is GetType(Boolean) Then Return CBool(v)
            If t Is GetType(String) Then Return CStr(v)
            If t Is GetType(Date) Then Return CDate(v)
            If t Is GetType(Decimal) Then Return CDec(v)
            If t Is GetType(Double) Then Return CDbl(v)
            If t Is GetType(Single) Then Return CSng(v)
            If t Is GetType(Long) Then Return CLng(v)
            If t Is GetType(Integer) Then Return CInt(v)
            If t Is GetType(Short) Then Return CShort(v)
            If t Is GetType(Byte) Then Return CByte(v)
            Return Convert.ChangeType(v, t)
        End Function
    End Class

End Namespace
