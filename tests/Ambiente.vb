' Shared set-up of the tests: the ini read and the database opened as FrmMDI_Load does at start.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module Ambiente
    Private collegato As Boolean

    ' The program's default form instances (My.Forms), as its own code reaches them.
    ReadOnly Property Forms As WindowsApplication1.My.MyProject.MyForms
        Get
            Return WindowsApplication1.My.MyProject.Forms
        End Get
    End Property

    Sub Collega()
        If collegato Then Exit Sub
        TipoDataBase = LeggiINI(fileini, "DataBase", "TipoDataBase")
        DataBaseXXX = LeggiINI(fileini, "DATABASE", "DataBase")
        ServerXXX = LeggiINI(fileini, "DATABASE", "host")
        UserXXX = LeggiINI(fileini, "DATABASE", "User")
        PasswordXXX = LeggiINI(fileini, "DATABASE", "PassWord")
        DriverXXX = LeggiINI(fileini, "DATABASE", "Driver")
        Connettidb()
        collegato = True
    End Sub

    ' First value of a query on the program's connection.
    Function Valore(ByVal sql As String) As Object
        Dim rs As New ADODB.Recordset
        rs.Open(sql, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        Valore = If(rs.EOF, Nothing, rs.Fields(0).Value)
        rs.Close()
    End Function
End Module
