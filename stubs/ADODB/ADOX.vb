' Stand-in for ADOX (ADO Ext. for DDL) and for the ACE OLEDB Excel provider behind an
' ADODB.Connection, as the program uses them to export a query: a table appended to the catalog
' becomes a sheet with a header row of its column names, a recordset opened on "Select * from
' <sheet>" appends rows with AddNew/Update, and Connection.Close writes the workbook with
' ClosedXML (always in .xlsx format, whatever the file's extension).
Imports System.Collections.Generic
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports ClosedXML.Excel

Namespace ADOX

    <ProgId("ADOX.Catalog"), ComVisible(True)>
    Public Class Catalog
        Public Property ActiveConnection As Object
        Public ReadOnly Property Tables As New Tables(Me)
    End Class

    ''' <summary>The sheets of the workbook open on the catalog's connection.</summary>
    Public Class Tables
        Private ReadOnly Cat As Catalog

        Friend Sub New(cat As Catalog)
            Me.Cat = cat
        End Sub

        Private Function Book() As ADODB.ExcelBook
            Dim c = TryCast(Cat.ActiveConnection, ADODB.Connection)
            If c Is Nothing OrElse c.Excel Is Nothing Then Throw New NotSupportedException("ADOX here works only on an Excel workbook connection")
            Return c.Excel
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return Book().Wb.Worksheets.Count
            End Get
        End Property

        Public Sub Append(Item As Object)
            Dim t = CType(Item, Table)
            Book().AddSheet(t.Name, t.Columns.List)
        End Sub

        Public Sub Delete(Item As Object)
            Book().Wb.Worksheets.Delete(CStr(Item))
        End Sub
    End Class

    <ProgId("ADOX.Table"), ComVisible(True)>
    Public Class Table
        Public Property Name As String = ""
        Public ReadOnly Property Columns As New Columns
    End Class

    Public Class Columns
        Friend ReadOnly List As New List(Of Column)

        Public Sub Append(Item As Object, Optional Type As Integer = ADODB.DataTypeEnum.adVarWChar, Optional DefinedSize As Integer = 0)
            If TypeOf Item Is String Then Item = New Column With {.Name = CStr(Item), .Type = Type}
            List.Add(CType(Item, Column))
        End Sub
    End Class

    <ProgId("ADOX.Column"), ComVisible(True)>
    Public Class Column
        Public Property Name As String = ""
        ''' <summary>An ADO DataTypeEnum code; text (adVarWChar) unless set.</summary>
        Public Property Type As Integer = ADODB.DataTypeEnum.adVarWChar
    End Class

End Namespace

Namespace ADODB

    ''' <summary>An Excel workbook opened through an ACE OLEDB connection string.</summary>
    Friend Class ExcelBook
        Friend ReadOnly Path As String
        Friend ReadOnly Hdr As Boolean
        Friend ReadOnly Wb As XLWorkbook
        Private ReadOnly Types As New Dictionary(Of String, List(Of Integer))(StringComparer.OrdinalIgnoreCase)

        Friend Sub New(path As String, hdr As Boolean)
            Me.Path = path
            Me.Hdr = hdr
            If File.Exists(path) Then
                Wb = New XLWorkbook(New MemoryStream(File.ReadAllBytes(path)))
            Else
                Wb = New XLWorkbook()
            End If
        End Sub

        Friend Sub AddSheet(name As String, cols As List(Of ADOX.Column))
            If Wb.Worksheets.Contains(name) Then Throw AdoError(3604, "Table '" & name & "' already exists.")
            Dim ws = Wb.Worksheets.Add(name)
            For i = 0 To cols.Count - 1
                ws.Cell(1, i + 1).Value = cols(i).Name
            Next
            Types(name) = cols.ConvertAll(Function(c) c.Type)
        End Sub

        Private Shared Function NetType(adoType As Integer) As Type
            Select Case adoType
                Case DataTypeEnum.adBoolean : Return GetType(Boolean)
                Case 2 To 6, 14, 16 To 21, DataTypeEnum.adNumeric : Return GetType(Double)
                Case DataTypeEnum.adDate, DataTypeEnum.adDBDate, DataTypeEnum.adDBTimeStamp : Return GetType(Date)
            End Select
            Return GetType(String)
        End Function

        ''' <summary>Opens rs on "Select * from sheet": the header row names the fields, the rows below are the records.</summary>
        Friend Sub Load(rs As Recordset, sql As String)
            Dim m = Regex.Match(sql, "^\s*SELECT\s+\*\s+FROM\s+[\[`]?([^\]`$]+)\$?[\]`]?\s*$", RegexOptions.IgnoreCase)
            Dim ws As IXLWorksheet = Nothing
            If Not m.Success OrElse Not Wb.TryGetWorksheet(m.Groups(1).Value.Trim(), ws) Then Throw AdoError(3265, "The database engine could not find the object: " & sql)
            Dim types As List(Of Integer) = Nothing
            Me.Types.TryGetValue(ws.Name, types)
            Dim lastCol = If(ws.LastColumnUsed()?.ColumnNumber(), 0)
            Dim lastRow = If(ws.LastRowUsed()?.RowNumber(), 0)
            For c = 1 To lastCol
                Dim t = If(types IsNot Nothing AndAlso c <= types.Count, types(c - 1), DataTypeEnum.adVarWChar)
                rs.Fields.List.Add(New Field(rs, c - 1, If(Hdr, ws.Cell(1, c).GetString(), "F" & c), NetType(t)) With {.Type = t})
            Next
            For r = If(Hdr, 2, 1) To lastRow
                Dim vals(lastCol - 1) As Object
                For c = 1 To lastCol
                    Dim v = ws.Cell(r, c).Value
                    vals(c - 1) = If(v.IsBlank, DBNull.Value, If(v.IsNumber, v.GetNumber(), If(v.IsBoolean, v.GetBoolean(), If(v.IsDateTime, CObj(v.GetDateTime()), v.ToString()))))
                Next
                rs.Rows.Add(vals)
            Next
            rs.Sheet = ws.Name
        End Sub

        ''' <summary>Writes values as data row number index (0 = first row under the header).</summary>
        Friend Sub Write(rs As Recordset, index As Integer, values As Object())
            Dim ws = Wb.Worksheet(rs.Sheet)
            Dim r = index + If(Hdr, 2, 1)
            For c = 0 To values.Length - 1
                ws.Cell(r, c + 1).Value = If(IsDBNull(values(c)), Blank.Value, XLCellValue.FromObject(values(c)))
            Next
        End Sub

        Friend Sub Save()
            If Wb.Worksheets.Count = 0 Then Return
            Using m As New MemoryStream()
                Wb.SaveAs(m)
                File.WriteAllBytes(Path, m.ToArray())
            End Using
        End Sub
    End Class

End Namespace
