' Stand-in part of ADODB (ADO over SQL Server): turns the T-SQL the program writes into SQL that
' MariaDB 10.11 runs. The text is split into tokens; string literals are copied unchanged, except a
' whole date-time literal such as '12/31/2024 10:00:00', which is written in ISO form.
Imports System.Collections.Generic
Imports System.Text
Imports System.Text.RegularExpressions

Namespace ADODB

    ''' <summary>
    ''' ADO itself has no such class and passes command text to the provider as written; the
    ''' translation done here belongs to this code alone. DateOrder is one Shared setting for every
    ''' connection in the process, unlike SQL Server's SET DATEFORMAT, which holds per session.
    ''' </summary>
    Public NotInheritable Class TSql

        ''' <summary>Order of day and month in an ambiguous n/n/yyyy literal, like SET DATEFORMAT of the
        ''' SQL Server login: "mdy" (us_english, the default) or "dmy".</summary>
        Public Shared DateOrder As String = "mdy"

        Private Enum K
            Space
            Word
            Str
            QId
            Punct
        End Enum

        Private Class Tok
            Public Kind As K
            Public Text As String
            Public Sub New(kind As K, text As String)
                Me.Kind = kind
                Me.Text = text
            End Sub
        End Class

        Private Shared ReadOnly Glued As New Regex("^(\d+)(GROUP|ORDER|AND|OR|WHERE|HAVING|UNION|FROM|THEN|ELSE|END|WHEN)$", RegexOptions.IgnoreCase)
        Private Shared ReadOnly Truncate As New Regex("^\s*TRUNCATE\s+TABLE\s+", RegexOptions.IgnoreCase)
        Private Shared ReadOnly SlashDateTime As New Regex("^'\d{1,2}/\d{1,2}/\d{4} \d{1,2}:\d{2}(:\d{2})?'$")
        Private Shared ReadOnly DateParts As New Regex("^(\d{1,4})[-./](\d{1,2})[-./](\d{1,4})(?:[ T]+(\d{1,2}):(\d{1,2})(?::(\d{1,2})(?:\.\d+)?)?)?$")
        Private Shared ReadOnly CompactDate As New Regex("^(\d{4})(\d{2})(\d{2})(?: +(\d{1,2}):(\d{1,2})(?::(\d{1,2}))?)?$")

        Private Shared ReadOnly Keywords As New HashSet(Of String)(Split("SELECT FROM WHERE AND OR NOT NULL IS AS ON IN CASE WHEN THEN ELSE END JOIN LEFT RIGHT INNER OUTER FULL CROSS GROUP ORDER BY HAVING UNION ALL DISTINCT TOP INSERT INTO VALUES UPDATE SET DELETE TRUNCATE TABLE LIKE BETWEEN EXISTS ASC DESC"), StringComparer.OrdinalIgnoreCase)
        Private Shared ReadOnly Functions As New HashSet(Of String)(Split("SUM COUNT MAX MIN AVG LEFT RIGHT YEAR MONTH DAY ROUND ABS UPPER LOWER LTRIM RTRIM REPLACE SUBSTRING COALESCE IFNULL NULLIF ISNULL GETDATE LEN ISNUMERIC DATEADD DATEDIFF CAST CONVERT"), StringComparer.OrdinalIgnoreCase)

        ''' <summary>
        ''' Rewrites T-SQL for MariaDB. Inside a transaction TRUNCATE TABLE becomes DELETE FROM (MariaDB
        ''' commits before a TRUNCATE). isDateColumn, when given, tells which column names hold dates, so
        ''' that "date ± number" day arithmetic can be rewritten.
        ''' </summary>
        Public Shared Function Adapt(sql As String, Optional inTransaction As Boolean = False, Optional isDateColumn As Func(Of String, Boolean) = Nothing) As String
            If String.IsNullOrEmpty(sql) Then Return sql
            Dim w As New Rewriter(HavingToWhere(Lex(sql)), isDateColumn)
            Dim s = w.Scope(0, w.T.Count)
            If inTransaction Then s = Truncate.Replace(s, "DELETE FROM ", 1)
            Return s
        End Function

        ''' <summary>
        ''' "WHERE w GROUP BY convert(varchar, Data, 103) HAVING convert(varchar, Data, 103) = '..'":
        ''' SQL Server lets HAVING name a column inside a grouped expression, MariaDB does not. A
        ''' HAVING of the outer query with no aggregate in it filters the same rows as a WHERE, so it
        ''' is moved there ("WHERE (w) AND (h) GROUP BY ...").
        ''' </summary>
        Private Shared Function HavingToWhere(t As List(Of Tok)) As List(Of Tok)
            Dim depth = 0, whereAt = -1, groupAt = -1, havingAt = -1, endAt = t.Count
            For x = 0 To t.Count - 1
                If t(x).Kind = K.Punct AndAlso t(x).Text = "(" Then depth += 1
                If t(x).Kind = K.Punct AndAlso t(x).Text = ")" Then depth -= 1
                If depth <> 0 OrElse t(x).Kind <> K.Word Then Continue For
                Select Case t(x).Text.ToUpperInvariant()
                    Case "UNION" : Return t
                    Case "WHERE" : If groupAt < 0 Then whereAt = x
                    Case "GROUP" : If groupAt < 0 Then groupAt = x
                    Case "HAVING" : If groupAt >= 0 AndAlso havingAt < 0 Then havingAt = x
                    Case "ORDER" : If havingAt >= 0 AndAlso endAt = t.Count Then endAt = x
                    Case "SUM", "COUNT", "MAX", "MIN", "AVG" : If havingAt >= 0 AndAlso endAt = t.Count Then Return t
                End Select
            Next
            If havingAt < 0 Then Return t
            Dim r As New List(Of Tok)
            If whereAt >= 0 Then
                r.AddRange(t.GetRange(0, whereAt + 1))
                r.Add(New Tok(K.Punct, "("))
                r.AddRange(t.GetRange(whereAt + 1, groupAt - whereAt - 1))
                r.Add(New Tok(K.Punct, ")"))
                r.AddRange({New Tok(K.Space, " "), New Tok(K.Word, "AND"), New Tok(K.Space, " ")})
            Else
                r.AddRange(t.GetRange(0, groupAt))
                r.AddRange({New Tok(K.Space, " "), New Tok(K.Word, "WHERE"), New Tok(K.Space, " ")})
            End If
            r.Add(New Tok(K.Punct, "("))
            r.AddRange(t.GetRange(havingAt + 1, endAt - havingAt - 1))
            r.Add(New Tok(K.Punct, ")"))
            r.Add(New Tok(K.Space, " "))
            r.AddRange(t.GetRange(groupAt, havingAt - groupAt))
            r.AddRange(t.GetRange(endAt, t.Count - endAt))
            Return r
        End Function

        Private Shared Function Split(words As String) As String()
            Return words.Split(" "c)
        End Function

        Private Shared Function IsWordChar(c As Char) As Boolean
            Return Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse c = "@"c OrElse c = "#"c OrElse c = "$"c
        End Function

        Private Shared Function Lex(s As String) As List(Of Tok)
            Dim r As New List(Of Tok)
            Dim i = 0
            While i < s.Length
                Dim c = s(i)
                Dim j = i + 1
                Dim kind As K
                If Char.IsWhiteSpace(c) Then
                    While j < s.Length AndAlso Char.IsWhiteSpace(s(j))
                        j += 1
                    End While
                    kind = K.Space
                ElseIf c = "-"c AndAlso j < s.Length AndAlso s(j) = "-"c Then
                    j = s.IndexOf(ControlChars.Lf, i)
                    If j < 0 Then j = s.Length
                    kind = K.Space
                ElseIf c = "/"c AndAlso j < s.Length AndAlso s(j) = "*"c Then
                    j = s.IndexOf("*/", i + 2)
                    j = If(j < 0, s.Length, j + 2)
                    kind = K.Space
                ElseIf c = "'"c Then
                    Do
                        Dim q = s.IndexOf("'"c, j)
                        If q < 0 Then j = s.Length : Exit Do
                        j = q + 1
                        If j < s.Length AndAlso s(j) = "'"c Then j += 1 Else Exit Do
                    Loop
                    kind = K.Str
                ElseIf c = "["c OrElse c = "`"c OrElse c = """"c Then
                    j = s.IndexOf(If(c = "["c, "]"c, c), j)
                    j = If(j < 0, s.Length, j + 1)
                    kind = K.QId
                ElseIf IsWordChar(c) Then
                    While j < s.Length AndAlso IsWordChar(s(j))
                        j += 1
                    End While
                    kind = K.Word
                Else
                    If j < s.Length AndAlso "<>!".IndexOf(c) >= 0 AndAlso "=>".IndexOf(s(j)) >= 0 Then j += 1
                    kind = K.Punct
                End If
                Dim t = s.Substring(i, j - i)
                Dim m = If(kind = K.Word, Glued.Match(t), Nothing)
                If m IsNot Nothing AndAlso m.Success Then
                    ' "123Group By": SQL Server reads a number and a keyword, MariaDB one identifier.
                    r.Add(New Tok(K.Word, m.Groups(1).Value))
                    r.Add(New Tok(K.Space, " "))
                    t = m.Groups(2).Value
                End If
                r.Add(New Tok(kind, t))
                i = j
            End While
            Return r
        End Function

        ''' <summary>A date literal as 'yyyy-MM-dd HH:mm:ss', or Nothing. style is the CONVERT style (0 if none).</summary>
        Private Shared Function IsoDate(s As String, style As Integer) As String
            s = s.Trim()
            Dim y, mo, d As Integer
            Dim m = DateParts.Match(s)
            If m.Success Then
                Dim a = CInt(m.Groups(1).Value), b = CInt(m.Groups(2).Value), c = CInt(m.Groups(3).Value)
                If m.Groups(1).Value.Length = 4 Then
                    y = a : mo = b : d = c
                ElseIf m.Groups(3).Value.Length = 4 Then
                    Dim dmy As Boolean
                    Select Case style
                        Case 101, 110 : dmy = False
                        Case 103, 104, 105 : dmy = True
                        Case Else : dmy = (DateOrder = "dmy")
                    End Select
                    If a > 12 Then dmy = True Else If b > 12 Then dmy = False
                    y = c : mo = If(dmy, b, a) : d = If(dmy, a, b)
                Else
                    Return Nothing
                End If
            Else
                m = CompactDate.Match(s)
                If Not m.Success Then Return Nothing
                y = CInt(m.Groups(1).Value) : mo = CInt(m.Groups(2).Value) : d = CInt(m.Groups(3).Value)
            End If
            Dim h = If(m.Groups(4).Success, CInt(m.Groups(4).Value), 0)
            Dim mi = If(m.Groups(5).Success, CInt(m.Groups(5).Value), 0)
            Dim se = If(m.Groups(6).Success, CInt(m.Groups(6).Value), 0)
            Try
                Return New DateTime(y, mo, d, h, mi, se).ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
            Catch ex As ArgumentOutOfRangeException
                Return Nothing
            End Try
        End Function

        ''' <summary>DATE_FORMAT pattern of a CONVERT style, or Nothing.</summary>
        Private Shared Function StyleFormat(style As Integer) As String
            Select Case style
                Case 101 : Return "%m/%d/%Y"
                Case 102 : Return "%Y.%m.%d"
                Case 103 : Return "%d/%m/%Y"
                Case 104 : Return "%d.%m.%Y"
                Case 105 : Return "%d-%m-%Y"
                Case 108 : Return "%H:%i:%s"
                Case 110 : Return "%m-%d-%Y"
                Case 111 : Return "%Y/%m/%d"
                Case 112 : Return "%Y%m%d"
                Case 120, 20 : Return "%Y-%m-%d %H:%i:%s"
                Case 23 : Return "%Y-%m-%d"
            End Select
            Return Nothing
        End Function

        ''' <summary>A SQL Server type name as a MariaDB CAST target.</summary>
        Private Shared Function CastType(t As String, ByRef length As String) As String
            Dim m = Regex.Match(t.Trim(), "^(\w+)\s*(?:\(\s*([^)]*?)\s*\))?$")
            length = Nothing
            If Not m.Success Then Return t
            Dim args = m.Groups(2).Value
            Select Case m.Groups(1).Value.ToLowerInvariant()
                Case "varchar", "nvarchar", "char", "nchar", "text", "ntext", "sysname", "uniqueidentifier"
                    If Regex.IsMatch(args, "^\d+$") Then length = args : Return "CHAR(" & args & ")"
                    ' SQL Server gives varchar without a length a default of 30 characters in CAST
                    ' and CONVERT. Here the result is a CHAR of unlimited length, so longer values
                    ' are not cut.
                    Return "CHAR"
                Case "int", "integer", "smallint", "tinyint", "bigint", "bit"
                    Return "SIGNED"
                Case "decimal", "numeric", "dec"
                    Return If(args = "", "DECIMAL(18,0)", "DECIMAL(" & args & ")")
                Case "money", "smallmoney"
                    Return "DECIMAL(19,4)"
                Case "float", "real"
                    Return "DOUBLE"
                Case "datetime", "datetime2", "smalldatetime"
                    Return "DATETIME"
                Case "date"
                    Return "DATE"
                Case "time"
                    Return "TIME"
            End Select
            Return t
        End Function

        Private Shared Function DateUnit(u As String) As String
            Select Case u.Trim().ToLowerInvariant()
                Case "day", "dd", "d", "dy", "y", "dayofyear", "weekday", "dw" : Return "DAY"
                Case "week", "wk", "ww" : Return "WEEK"
                Case "month", "mm", "m" : Return "MONTH"
                Case "quarter", "qq", "q" : Return "QUARTER"
                Case "year", "yy", "yyyy" : Return "YEAR"
                Case "hour", "hh" : Return "HOUR"
                Case "minute", "mi", "n" : Return "MINUTE"
                Case "second", "ss", "s" : Return "SECOND"
            End Select
            Return u.Trim()
        End Function

        ''' <summary>Walks the tokens of one statement and writes them out rewritten.</summary>
        Private Class Rewriter
            Public ReadOnly T As List(Of Tok)
            Private ReadOnly IsDateCol As Func(Of String, Boolean)

            Public Sub New(tokens As List(Of Tok), isDateColumn As Func(Of String, Boolean))
                T = tokens
                IsDateCol = isDateColumn
            End Sub

            Private Function NextSig(j As Integer, b As Integer) As Integer
                While j < b AndAlso T(j).Kind = K.Space
                    j += 1
                End While
                Return If(j < b, j, -1)
            End Function

            Private Function PrevSig(j As Integer) As Tok
                j -= 1
                While j >= 0 AndAlso T(j).Kind = K.Space
                    j -= 1
                End While
                Return If(j >= 0, T(j), Nothing)
            End Function

            Private Function IsP(j As Integer, text As String) As Boolean
                Return j >= 0 AndAlso j < T.Count AndAlso T(j).Kind = K.Punct AndAlso T(j).Text = text
            End Function

            Private Shared Function IsNumber(tk As Tok) As Boolean
                Return tk IsNot Nothing AndAlso tk.Kind = K.Word AndAlso Char.IsDigit(tk.Text(0))
            End Function

            ''' <summary>Index of the ")" closing the "(" at j, or b if there is none.</summary>
            Private Function Match(j As Integer, b As Integer) As Integer
                Dim depth = 0
                For x = j To b - 1
                    If IsP(x, "(") Then depth += 1
                    If IsP(x, ")") Then
                        depth -= 1
                        If depth = 0 Then Return x
                    End If
                Next
                Return b
            End Function

            ''' <summary>Rewrites tokens a..b-1 as one query: SELECT TOP n becomes LIMIT n at its end.</summary>
            Public Function Scope(a As Integer, b As Integer) As String
                Dim sb As New StringBuilder
                Dim limit As String = Nothing
                Dim i = a
                While i < b
                    If T(i).Kind = K.Word AndAlso T(i).Text.Equals("TOP", StringComparison.OrdinalIgnoreCase) AndAlso limit Is Nothing Then
                        Dim p = PrevSig(i)
                        Dim n = NextSig(i + 1, b)
                        If p IsNot Nothing AndAlso p.Kind = K.Word AndAlso Regex.IsMatch(p.Text, "^(SELECT|DISTINCT|ALL)$", RegexOptions.IgnoreCase) AndAlso n >= 0 Then
                            If IsNumber(T(n)) Then
                                limit = T(n).Text
                                i = n + 1
                            ElseIf IsP(n, "(") Then
                                Dim c = Match(n, b)
                                limit = Scope(n + 1, c)
                                i = c + 1
                            End If
                            If limit IsNot Nothing Then
                                If i < b AndAlso T(i).Kind = K.Space Then i += 1
                                Continue While
                            End If
                        End If
                    End If
                    sb.Append(Item(i, b))
                End While
                If limit IsNot Nothing Then sb.Append(" LIMIT ").Append(limit)
                Return sb.ToString()
            End Function

            ''' <summary>Rewrites the unit starting at i (a token, a bracketed group, a name or a call) and moves i past it.</summary>
            Private Function Item(ByRef i As Integer, b As Integer) As String
                Dim tk = T(i)
                Select Case tk.Kind
                    Case K.Str
                        i += 1
                        If SlashDateTime.IsMatch(tk.Text) Then
                            Dim iso = IsoDate(tk.Text.Trim("'"c), 0)
                            If iso IsNot Nothing Then Return "'" & iso & "'"
                        End If
                        Return tk.Text
                    Case K.Punct
                        If tk.Text = "(" Then
                            Dim c = Match(i, b)
                            Dim s = "(" & Scope(i + 1, c) & If(c < b, ")", "")
                            i = c + 1
                            Return s
                        End If
                        i += 1
                        Return tk.Text
                    Case K.Space
                        i += 1
                        Return tk.Text
                End Select

                ' A word or a quoted name.
                Dim start = i
                Dim isDate As Boolean
                Dim text As String
                Dim n = NextSig(i + 1, b)
                If tk.Kind = K.Word AndAlso IsP(n, "(") AndAlso Functions.Contains(tk.Text) Then
                    text = CallOf(tk.Text, n, b, i, isDate)
                ElseIf tk.Kind = K.Word AndAlso (IsNumber(tk) OrElse Keywords.Contains(tk.Text)) Then
                    i += 1
                    Return tk.Text
                Else
                    Dim parts = NameAt(i, b)
                    text = String.Join(".", parts)
                    Dim nx = NextSig(i, b)
                    Dim p = PrevSig(start)
                    If IsDateCol IsNot Nothing AndAlso (IsP(nx, "+") OrElse IsP(nx, "-")) AndAlso
                       Not (p IsNot Nothing AndAlso p.Kind = K.Punct AndAlso "+-*/%".Contains(p.Text)) Then
                        isDate = IsDateCol(parts(parts.Count - 1).Trim("`"c))
                    End If
                End If
                If isDate Then text = DayArithmetic(text, i, b)
                Return text
            End Function

            ''' <summary>A dotted name from i on: quoted parts get backticks, "dbo" parts go; i moves past it.</summary>
            Private Function NameAt(ByRef i As Integer, b As Integer) As List(Of String)
                Dim parts As New List(Of String)
                Do
                    Dim tk = T(i)
                    Dim s = tk.Text
                    If tk.Kind = K.QId Then
                        s = "`" & s.Substring(1, s.Length - 2).Replace("`", "``") & "`"
                    ElseIf s.Equals("OFFSET", StringComparison.OrdinalIgnoreCase) Then
                        s = "`" & s & "`"   ' reserved in MariaDB 10.6+, a column name in the ERP tables
                    End If
                    parts.Add(s)
                    i += 1
                    Dim d = NextSig(i, b)
                    If Not IsP(d, ".") Then Exit Do
                    Dim nx = NextSig(d + 1, b)
                    If nx < 0 OrElse Not (T(nx).Kind = K.QId OrElse (T(nx).Kind = K.Word AndAlso Not IsNumber(T(nx)))) Then Exit Do
                    i = nx
                Loop
                For x = parts.Count - 2 To 0 Step -1
                    If parts(x).Equals("dbo", StringComparison.OrdinalIgnoreCase) Then parts.RemoveAt(x)
                Next
                ' "dbo.T.*": a name followed by ".*" keeps its dot.
                If IsP(NextSig(i, b), ".") Then
                    Dim d = NextSig(i, b)
                    parts(parts.Count - 1) &= "."
                    i = d + 1
                End If
                Return parts
            End Function

            ''' <summary>"date + n - m ...": T-SQL adds days; MariaDB needs DATE_ADD. i is just past the date.</summary>
            Private Function DayArithmetic(dateText As String, ByRef i As Integer, b As Integer) As String
                Dim k = i
                Do
                    Dim n = NextSig(k, b)
                    If Not (IsP(n, "+") OrElse IsP(n, "-")) Then Exit Do
                    k = SkipTerm(n + 1, b)
                Loop
                If k = i Then Return dateText
                Dim rest = Scope(i, k)
                i = k
                Return "DATE_ADD(" & dateText & ", INTERVAL (0" & rest & ") DAY)"
            End Function

            Private Function SkipTerm(j As Integer, b As Integer) As Integer
                j = NextSig(j, b)
                If IsP(j, "+") OrElse IsP(j, "-") Then j = NextSig(j + 1, b)
                j = SkipPrimary(j, b)
                Do
                    Dim n = NextSig(j, b)
                    If IsP(n, "*") OrElse IsP(n, "/") OrElse IsP(n, "%") Then j = SkipPrimary(NextSig(n + 1, b), b) Else Exit Do
                Loop
                Return j
            End Function

            Private Function SkipPrimary(j As Integer, b As Integer) As Integer
                If j < 0 Then Return b
                If IsP(j, "(") Then Return Math.Min(Match(j, b) + 1, b)
                If T(j).Kind = K.Word AndAlso Not IsNumber(T(j)) Then
                    Dim n = NextSig(j + 1, b)
                    If IsP(n, "(") Then Return Math.Min(Match(n, b) + 1, b)
                    NameAt(j, b)
                    Return j
                End If
                Return j + 1
            End Function

            ''' <summary>Top-level comma-separated argument ranges of the call whose "(" is at open.</summary>
            Private Function Args(open As Integer, close As Integer) As List(Of Integer())
                Dim r As New List(Of Integer())
                Dim s = open + 1
                Dim depth = 0
                For x = open + 1 To close - 1
                    If IsP(x, "(") Then depth += 1
                    If IsP(x, ")") Then depth -= 1
                    If depth = 0 AndAlso IsP(x, ",") Then r.Add({s, x}) : s = x + 1
                Next
                If close > open + 1 Then r.Add({s, close})
                Return r
            End Function

            Private Function Raw(a() As Integer) As String
                Dim sb As New StringBuilder
                For x = a(0) To a(1) - 1
                    sb.Append(T(x).Text)
                Next
                Return sb.ToString().Trim()
            End Function

            ''' <summary>Rewrites the call of name whose "(" is at open; i moves past its ")".</summary>
            Private Function CallOf(name As String, open As Integer, b As Integer, ByRef i As Integer, ByRef isDate As Boolean) As String
                Dim close = Match(open, b)
                i = Math.Min(close + 1, b)
                Dim a = Args(open, close)
                Dim A_ = Function(x As Integer) Scope(a(x)(0), a(x)(1))
                Select Case name.ToUpperInvariant()
                    Case "GETDATE"
                        isDate = True
                        Return "NOW()"
                    Case "ISNULL"
                        If a.Count = 2 Then Return "IFNULL(" & A_(0) & "," & A_(1) & ")"
                    Case "LEN"
                        If a.Count = 1 Then Return "CHAR_LENGTH(RTRIM(" & A_(0) & "))"
                    Case "ISNUMERIC"
                        ' SQL Server's ISNUMERIC also returns 1 for forms this pattern rejects,
                        ' such as '1e5' or a lone currency sign like '$'.
                        If a.Count = 1 Then Return "(IFNULL(" & A_(0) & " REGEXP '^[[:space:]]*[-+]?([0-9]+[.]?[0-9]*|[.][0-9]+)[[:space:]]*$', 0))"
                    Case "DATEADD"
                        If a.Count = 3 Then
                            isDate = True
                            Return "DATE_ADD(" & A_(2) & ", INTERVAL (" & A_(1) & ") " & DateUnit(Raw(a(0))) & ")"
                        End If
                    Case "DATEDIFF"
                        If a.Count = 3 Then
                            Dim x = A_(1), y = A_(2)
                            Select Case DateUnit(Raw(a(0)))
                                Case "DAY" : Return "DATEDIFF(" & y & "," & x & ")"
                                Case "MONTH" : Return "((YEAR(" & y & ")-YEAR(" & x & "))*12+MONTH(" & y & ")-MONTH(" & x & "))"
                                Case "YEAR" : Return "(YEAR(" & y & ")-YEAR(" & x & "))"
                                ' TIMESTAMPDIFF counts whole units elapsed, while SQL Server's
                                ' DATEDIFF counts boundaries crossed. For example, hours from
                                ' 10:59 to 11:01 give 0 here but 1 in SQL Server.
                                Case Else : Return "TIMESTAMPDIFF(" & DateUnit(Raw(a(0))) & "," & x & "," & y & ")"
                            End Select
                        End If
                    Case "CAST"
                        If a.Count = 1 Then
                            Dim asAt = -1
                            Dim depth = 0
                            For x = a(0)(0) To a(0)(1) - 1
                                If IsP(x, "(") Then depth += 1
                                If IsP(x, ")") Then depth -= 1
                                If depth = 0 AndAlso T(x).Kind = K.Word AndAlso T(x).Text.Equals("AS", StringComparison.OrdinalIgnoreCase) Then asAt = x
                            Next
                            If asAt > 0 Then
                                Dim len As String = Nothing
                                Dim ty = CastType(Raw({asAt + 1, a(0)(1)}), len)
                                isDate = ty.StartsWith("DATE")
                                Return "CAST(" & Scope(a(0)(0), asAt).TrimEnd() & " AS " & ty & ")"
                            End If
                        End If
                    Case "CONVERT"
                        If a.Count >= 2 AndAlso a.Count <= 3 AndAlso Regex.IsMatch(Raw(a(0)), "^[A-Za-z]\w*\s*(\([^)]*\))?$") Then
                            Dim len As String = Nothing
                            Dim ty = CastType(Raw(a(0)), len)
                            Dim style = 0
                            If a.Count = 3 Then Integer.TryParse(Raw(a(2)), style)
                            Dim src = Raw(a(1))
                            If ty.StartsWith("DATE") Then
                                isDate = True
                                If src.Length > 1 AndAlso src.StartsWith("'") AndAlso src.EndsWith("'") AndAlso src.IndexOf("'"c, 1) = src.Length - 1 Then
                                    Dim iso = IsoDate(src.Substring(1, src.Length - 2), style)
                                    If iso IsNot Nothing Then Return "CAST('" & iso & "' AS " & ty & ")"
                                End If
                                Return "CAST(" & A_(1) & " AS " & ty & ")"
                            End If
                            Dim e = "CAST(" & A_(1) & " AS " & ty & ")"
                            Dim fmt = StyleFormat(style)
                            If ty.StartsWith("CHAR") AndAlso fmt IsNot Nothing Then
                                ' The style formats dates; anything else (a number) is converted plainly.
                                e = "COALESCE(DATE_FORMAT(" & A_(1) & ", '" & fmt & "'), CAST(" & A_(1) & " AS CHAR))"
                                If len IsNot Nothing Then e = "LEFT(" & e & ", " & len & ")"
                            End If
                            Return e
                        End If
                End Select
                Return name & "(" & Scope(open + 1, close) & If(close < b, ")", "")
            End Function
        End Class

    End Class

End Namespace
