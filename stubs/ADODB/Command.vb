' Stand-in for ADODB.Command, Parameters and Parameter (ADO 2.x): T-SQL text with positional ?
' markers, run on the command's connection with its parameter values.
Imports System.Collections
Imports System.Collections.Generic
Imports System.Runtime.InteropServices

Namespace ADODB

    <ProgId("ADODB.Command"), ComVisible(True)>
    Public Class Command
        Public Property ActiveConnection As Connection
        Public Property CommandText As String = ""
        ''' <summary>
        ''' Real ADO starts CommandType at adCmdUnknown, but this stub starts at adCmdText and
        ''' Execute never reads it, so CommandText always runs as SQL text, even for a stored
        ''' procedure or table name.
        ''' </summary>
        Public Property CommandType As CommandTypeEnum = CommandTypeEnum.adCmdText
        Public ReadOnly Property Parameters As New Parameters

        Public Function CreateParameter(Optional Name As String = "", Optional Type As DataTypeEnum = DataTypeEnum.adEmpty, Optional Direction As ParameterDirectionEnum = ParameterDirectionEnum.adParamInput, Optional Size As Integer = 0, Optional Value As Object = Nothing) As Parameter
            Return New Parameter With {.Name = Name, .Type = Type, .Direction = Direction, .Size = Size, .Value = Value}
        End Function

        ''' <summary>Runs the command. Parameters, when given as an array, supplies the ? values instead of the Parameters collection.</summary>
        Public Function Execute(Optional ByRef RecordsAffected As Object = Nothing, Optional ByRef Parameters As Object = Nothing, Optional Options As Integer = -1) As Recordset
            If ActiveConnection Is Nothing Then Throw AdoError(3709, "The connection cannot be used to perform this operation. It is either closed or invalid in this context.")
            Dim values As IList = If(TypeOf Parameters Is Array, CType(Parameters, IList), Me.Parameters.Values())
            Dim rs As New Recordset
            RecordsAffected = rs.Run(ActiveConnection, CommandText, values)
            Return rs
        End Function
    End Class

    Public Class Parameters
        Private ReadOnly List As New List(Of Parameter)

        Public Sub Append(Item As Object)
            List.Add(CType(Item, Parameter))
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Object) As Parameter
            Get
                ' A name that is not in the collection gives Nothing in this stub, unlike ADO,
                ' which raises error 3265.
                If TypeOf Index Is String Then Return List.Find(Function(p) String.Equals(p.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                Return List(CInt(Index))
            End Get
        End Property

        Friend Function Values() As IList
            Return List.ConvertAll(Function(p) p.Converted())
        End Function
    End Class

    Public Class Parameter
        Public Property Name As String = ""
        Public Property Type As DataTypeEnum
        Public Property Direction As ParameterDirectionEnum = ParameterDirectionEnum.adParamInput
        Public Property Size As Integer
        Public Property Value As Object

        ''' <summary>Value converted to the parameter's ADO type.</summary>
        Friend Function Converted() As Object
            Dim t As System.Type = Nothing
            Select Case Type
                Case DataTypeEnum.adChar, DataTypeEnum.adVarChar, DataTypeEnum.adLongVarChar, DataTypeEnum.adWChar, DataTypeEnum.adVarWChar, DataTypeEnum.adLongVarWChar, DataTypeEnum.adBSTR
                    t = GetType(String)
                Case DataTypeEnum.adDouble : t = GetType(Double)
                Case DataTypeEnum.adSingle : t = GetType(Single)
                Case DataTypeEnum.adInteger : t = GetType(Integer)
                Case DataTypeEnum.adSmallInt, DataTypeEnum.adTinyInt, DataTypeEnum.adUnsignedTinyInt : t = GetType(Short)
                Case DataTypeEnum.adBigInt : t = GetType(Long)
                Case DataTypeEnum.adCurrency, DataTypeEnum.adDecimal, DataTypeEnum.adNumeric : t = GetType(Decimal)
                Case DataTypeEnum.adDate, DataTypeEnum.adDBDate, DataTypeEnum.adDBTimeStamp : t = GetType(Date)
                Case DataTypeEnum.adBoolean : t = GetType(Boolean)
            End Select
            Return Field.CoerceTo(Value, t)
        End Function
    End Class

End Namespace
