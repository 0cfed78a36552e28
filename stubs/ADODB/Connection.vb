' Stand-in for ADODB.Connection (ADO 2.x). The SQL Server connection string the program builds is
' turned into one for MariaDB through System.Data.Odbc and the {MariaDB Unicode} driver; every
' statement goes through TSql.Adapt. A string naming the ACE OLEDB provider with Excel extended
' properties opens an Excel workbook instead (see ExcelBook in ADOX.vb).
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.Odbc
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

Namespace ADODB

    Friend Module Ado
        ''' <summary>An ADO error: VB's Err.Number gives back n.</summary>
        Friend Function AdoError(n As Integer, message As String) As Exception
            Return New COMException(message, &H800A0000 Or n)
        End Function

        ''' <summary>A provider error as ADO reports it: Err.Number -2147467259 (E_FAIL).</summary>
        Friend Function DbError(ex As OdbcException) As Exception
            Return New COMException(ex.Message, &H80004005)
        End Function

        ''' <summary>Splits "key=value;key={va;lue};..." into keys (any case) and values.</summary>
        Friend Function ParseKeys(s As String) As Dictionary(Of String, String)
            Dim d As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            For Each m As Match In Regex.Matches(s, "\s*([^=;]+?)\s*=\s*(\{(?:[^}]|\}\})*\}|""[^""]*""|'[^']*'|[^;]*)\s*(;|$)")
                Dim v = m.Groups(2).Value.Trim()
                If v.Length >= 2 AndAlso (v(0) = """"c OrElse v(0) = "'"c) Then v = v.Substring(1, v.Length - 2)
                d(m.Groups(1).Value) = v
            Next
            Return d
        End Function
    End Module

    <ProgId("ADODB.Connection"), ComVisible(True)>
    Public Class Connection
        Friend Odbc As OdbcConnection
        Friend Tx As OdbcTransaction
        Friend Excel As ExcelBook
        Private ReadOnly DateCols As New Dictionary(Of String, Boolean)(StringComparer.OrdinalIgnoreCase)

        Public Property ConnectionString As String = ""
        Public Property CursorLocation As CursorLocationEnum = CursorLocationEnum.adUseServer
        Public Property ConnectionTimeout As Integer = 15
        Public Property CommandTimeout As Integer = 30

        Public ReadOnly Property State As ObjectStateEnum
            Get
                Return If(Odbc IsNot Nothing OrElse Excel IsNot Nothing, ObjectStateEnum.adStateOpen, ObjectStateEnum.adStateClosed)
            End Get
        End Property

        ''' <summary>
        ''' Options is ignored, so adAsyncConnect still opens synchronously, unlike ADO.
        ''' </summary>
        Public Sub Open(Optional ConnectionString As String = Nothing, Optional UserID As String = Nothing, Optional Password As String = Nothing, Optional Options As Integer = -1)
            If State = ObjectStateEnum.adStateOpen Then Throw AdoError(3705, "Operation is not allowed when the object is open.")
            If ConnectionString IsNot Nothing Then Me.ConnectionString = ConnectionString
            Dim k = ParseKeys(Me.ConnectionString)
            Dim v As String = Nothing
            Dim provider = If(k.TryGetValue("provider", v), v, "")
            Dim extended = If(k.TryGetValue("extended properties", v), v, "")
            If provider.StartsWith("Microsoft.ACE.OLEDB", StringComparison.OrdinalIgnoreCase) OrElse provider.StartsWith("Microsoft.Jet.OLEDB", StringComparison.OrdinalIgnoreCase) Then
                ' With the ACE or Jet provider and no Excel extended properties, real ADO opens an
                ' Access database file, while this stub raises error 3706.
                If extended.IndexOf("Excel", StringComparison.OrdinalIgnoreCase) < 0 Then Throw AdoError(3706, "Provider cannot be found. It may not be properly installed.")
                Excel = New ExcelBook(k("data source"), Not Regex.IsMatch(extended, "HDR\s*=\s*NO", RegexOptions.IgnoreCase))
                Return
            End If

            ' SQL Server "host,port" or "host\instance" names only a MariaDB host (and port).
            Dim server = "localhost", port = "3306"
            For Each key In {"server", "data source", "address", "addr", "network address", "host"}
                If k.TryGetValue(key, v) AndAlso v <> "" Then server = v : Exit For
            Next
            server = Regex.Replace(server, "^tcp:", "", RegexOptions.IgnoreCase)
            If server.Contains(",") Then port = server.Substring(server.IndexOf(","c) + 1).Trim() : server = server.Substring(0, server.IndexOf(","c)).Trim()
            If server.Contains("\") Then server = server.Substring(0, server.IndexOf("\"c))
            If server = "." OrElse server.Equals("(local)", StringComparison.OrdinalIgnoreCase) OrElse server.Equals("localhost", StringComparison.OrdinalIgnoreCase) Then server = "127.0.0.1" ' TCP, not the socket
            If k.TryGetValue("port", v) AndAlso v <> "" Then port = v
            Dim driver = If(k.TryGetValue("driver", v) AndAlso v.IndexOf("MariaDB", StringComparison.OrdinalIgnoreCase) >= 0, v, "{MariaDB Unicode}")
            Dim s = "Driver=" & driver & ";Server=" & Q(server) & ";Port=" & Q(port) &
                    ";Database=" & Q(First(k, "database", "initial catalog")) &
                    ";Uid=" & Q(If(UserID, First(k, "uid", "user id", "user"))) &
                    ";Pwd=" & Q(If(Password, First(k, "pwd", "password"))) &
                    ";Charset=utf8mb4;Option=2"   ' 2 = FOUND_ROWS: RecordsAffected counts matched rows, as SQL Server
            ' ConnectionTimeout is never passed to this OdbcConnection, unlike ADO, where it
            ' limits how long Open waits.
            Dim c As New OdbcConnection(s)
            Try
                c.Open()
            Catch ex As OdbcException
                Throw DbError(ex)
            End Try
            Try
                For Each init In {"SET SESSION sql_mode = 'NO_BACKSLASH_ESCAPES,NO_ENGINE_SUBSTITUTION'",
                                  "SET SESSION TRANSACTION ISOLATION LEVEL READ COMMITTED"}
                    Using cmd As New OdbcCommand(init, c)
                        cmd.ExecuteNonQuery()
                    End Using
                Next
            Catch
                c.Close()
                Throw
            End Try
            Odbc = c
            DateCols.Clear()
        End Sub

        Private Shared Function First(k As Dictionary(Of String, String), ParamArray keys() As String) As String
            Dim v As String = Nothing
            For Each key In keys
                If k.TryGetValue(key, v) Then Return v
            Next
            Return ""
        End Function

        Private Shared Function Q(v As String) As String
            Return If(v.IndexOfAny(";{}".ToCharArray()) >= 0 OrElse v.Trim() <> v, "{" & v.Replace("}", "}}") & "}", v)
        End Function

        Public Sub Close()
            If State = ObjectStateEnum.adStateClosed Then Throw AdoError(3704, "Operation is not allowed when the object is closed.")
            If Excel IsNot Nothing Then
                Dim book = Excel
                Excel = Nothing
                book.Save()
                Return
            End If
            ' Real ADO refuses to close a connection while a transaction is pending and raises
            ' error 3246, while this stub rolls the transaction back silently and then closes.
            If Tx IsNot Nothing Then Tx.Rollback() : Tx = Nothing
            Odbc.Close()
            Odbc = Nothing
        End Sub

        Public Function Execute(CommandText As String, Optional ByRef RecordsAffected As Object = Nothing, Optional Options As Integer = -1) As Recordset
            Dim rs As New Recordset
            ' Options is ignored here as well, so execution flags such as adAsyncExecute change
            ' nothing, unlike ADO.
            RecordsAffected = rs.Run(Me, CommandText, Nothing)
            Return rs
        End Function

        Public Function BeginTrans() As Integer
            NeedOdbc()
            Tx = Odbc.BeginTransaction()
            Return 1
        End Function

        Public Sub CommitTrans()
            If Tx Is Nothing Then Throw AdoError(3246, "No transaction is active.")
            Tx.Commit()
            Tx = Nothing
        End Sub

        ''' <summary>Without an open transaction this does nothing (callers roll back from Catch blocks).</summary>
        Public Sub RollbackTrans()
            ' With no transaction active, real ADO raises an error, while this stub returns
            ' without one.
            If Tx Is Nothing Then Return
            Tx.Rollback()
            Tx = Nothing
        End Sub

        Private Sub NeedOdbc()
            If Odbc Is Nothing Then Throw AdoError(3709, "The connection cannot be used to perform this operation. It is either closed or invalid in this context.")
        End Sub

        ''' <summary>An OdbcCommand for the T-SQL text, adapted to MariaDB, inside the open transaction if any.</summary>
        Friend Function NewCommand(sql As String, Optional adapt As Boolean = True) As OdbcCommand
            NeedOdbc()
            If adapt Then sql = TSql.Adapt(sql, Tx IsNot Nothing, AddressOf IsDateColumn)
            If Regex.IsMatch(sql, "^\s*(CREATE|ALTER|DROP|RENAME)\s", RegexOptions.IgnoreCase) Then DateCols.Clear()
            Return New OdbcCommand(sql, Odbc, Tx) With {.CommandTimeout = CommandTimeout}
        End Function

        ''' <summary>Whether some table has a date column of this name (for "date ± days" in T-SQL).</summary>
        Private Function IsDateColumn(name As String) As Boolean
            Dim r As Boolean
            If DateCols.TryGetValue(name, r) Then Return r
            Using cmd = NewCommand("SELECT COUNT(*) FROM information_schema.COLUMNS WHERE COLUMN_NAME = ? AND DATA_TYPE IN ('datetime','date','timestamp')", False)
                cmd.Parameters.Add(New OdbcParameter("n", name))
                r = CInt(cmd.ExecuteScalar()) > 0
            End Using
            DateCols(name) = r
            Return r
        End Function
    End Class

End Namespace
