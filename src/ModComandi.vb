Imports ADODB

''' <summary>
''' Builds an ADODB.Command on Db whose ? placeholders take the given values, in order. Used by
''' LoginForm1, Frm_ChgPW, Frm_Menu and Mago so that typed values never go into the SQL text.
''' </summary>
Module ModComandi

    Public Function NuovoComando(ByVal Sql As String, ByVal ParamArray Valori() As Object) As ADODB.Command
        Dim Cmd As New ADODB.Command
        Cmd.ActiveConnection = Db
        Cmd.CommandText = Sql
        For Each Valore As Object In Valori
            If TypeOf Valore Is String Then
                ' A zero size is refused for variable-length parameters, hence at least 1.
                Cmd.Parameters.Append(Cmd.CreateParameter("", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, Math.Max(1, Len(Valore)), Valore))
            ElseIf TypeOf Valore Is Date Then
                Cmd.Parameters.Append(Cmd.CreateParameter("", DataTypeEnum.adDBTimeStamp, ParameterDirectionEnum.adParamInput, 0, Valore))
            ElseIf TypeOf Valore Is Integer OrElse TypeOf Valore Is Long OrElse TypeOf Valore Is Short Then
                Cmd.Parameters.Append(Cmd.CreateParameter("", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, CInt(Valore)))
            Else
                Cmd.Parameters.Append(Cmd.CreateParameter("", DataTypeEnum.adDouble, ParameterDirectionEnum.adParamInput, 0, CDbl(Valore)))
            End If
        Next
        Return Cmd
    End Function

    ''' <summary>Opens a static read-only recordset on a parameterised SELECT.</summary>
    Public Function ApriConParametri(ByVal Sql As String, ByVal ParamArray Valori() As Object) As ADODB.Recordset
        Dim Rs As New ADODB.Recordset
        Rs.Open(NuovoComando(Sql, Valori), Type.Missing, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        Return Rs
    End Function

    ''' <summary>Runs a parameterised INSERT/UPDATE/DELETE and returns the rows affected.</summary>
    Public Function EseguiConParametri(ByVal Sql As String, ByVal ParamArray Valori() As Object) As Integer
        Dim Righe As Object = Nothing
        NuovoComando(Sql, Valori).Execute(Righe)
        If Righe Is Nothing OrElse IsDBNull(Righe) Then Return 0
        Return CInt(Val(Righe))
    End Function

    ''' <summary>The field's value, or Predefinito when it is NULL.</summary>
    Public Function ValoreCampo(ByVal Rs As ADODB.Recordset, ByVal Campo As String, ByVal Predefinito As Object) As Object
        Dim V As Object = Rs.Fields(Campo).Value
        If IsDBNull(V) OrElse V Is Nothing Then Return Predefinito
        Return V
    End Function

End Module
