' Shared set-up of the tests: the ini read and the database opened as FrmMDI_Load does at start,
' or the whole start run through FrmMDI, and a user who answers the program's modal windows.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module Ambiente

    ' The program's default form instances (My.Forms), as its own code reaches them.
    ReadOnly Property Forms As WindowsApplication1.My.MyProject.MyForms
        Get
            Return WindowsApplication1.My.MyProject.Forms
        End Get
    End Property

    Sub Collega()
        ' The tests run in the test host's domain, whose base folder is the host's: the ini is the
        ' one beside the program, as the program finds it.
        fileini = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(FrmMDI).Assembly.Location), "USgo.ini")
        If Db.State = 1 Then Exit Sub
        TipoDataBase = LeggiINI(fileini, "DataBase", "TipoDataBase")
        DataBaseXXX = LeggiINI(fileini, "DATABASE", "DataBase")
        ServerXXX = LeggiINI(fileini, "DATABASE", "host")
        UserXXX = LeggiINI(fileini, "DATABASE", "User")
        PasswordXXX = LeggiINI(fileini, "DATABASE", "PassWord")
        DriverXXX = LeggiINI(fileini, "DATABASE", "Driver")
        Connettidb()
    End Sub

    ' First value of a query on the program's connection.
    Function Valore(ByVal sql As String) As Object
        Collega()
        Dim rs As New ADODB.Recordset
        rs.Open(sql, Db, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        Valore = If(rs.EOF, Nothing, rs.Fields(0).Value)
        rs.Close()
    End Function

    ' Runs azione while a timer plays the user: each tick hands the topmost open form to risposta,
    ' which fills it in and presses its buttons (none when risposta is Nothing). Message boxes keep
    ' their text and are answered Yes (No when si is False) where they ask, closed otherwise.
    Function ComeUtente(ByVal azione As Action, Optional ByVal risposta As Action(Of Form) = Nothing, Optional ByVal si As Boolean = False) As List(Of String)
        Dim messaggi As New List(Of String)
        Gioca(azione,
            Sub(f)
                If f.GetType().Name.Contains("MessageBox") Then
                    messaggi.Add(TestoDi(f))
                    Dim tasto = f.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text = If(si, "Yes", "No"))
                    If tasto IsNot Nothing Then tasto.PerformClick() Else f.Close()
                ElseIf risposta IsNot Nothing Then
                    risposta(f)
                End If
            End Sub)
        Return messaggi
    End Function

    ' Runs azione while a timer hands the topmost open form, message boxes too, to gestisci. Each
    ' hand-over is posted to the form's message loop, so that a modal window it opens gets its turn
    ' too; one that its window dropped (a window that went away first) is given up after two
    ' seconds. The "working" window shown from its own thread is left alone.
    Sub Gioca(ByVal azione As Action, ByVal gestisci As Action(Of Form))
        Dim inAttesa, ultima As Integer
        Dim postata As DateTime
        Dim t As New Timer With {.Interval = 250}
        AddHandler t.Tick,
            Sub()
                If inAttesa <> 0 AndAlso (Now - postata).TotalSeconds < 2 Then Exit Sub
                Dim f = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(x) x.Visible AndAlso Not TypeOf x Is Frm_ElaborazioneInCorso)
                If f Is Nothing Then Exit Sub
                ultima += 1 : inAttesa = ultima : postata = Now
                Dim questa = ultima
                Try
                    f.BeginInvoke(New Action(
                        Sub()
                            If inAttesa <> questa Then Exit Sub
                            inAttesa = 0
                            gestisci(f)
                        End Sub))
                Catch ex As InvalidOperationException
                    inAttesa = 0
                End Try
            End Sub
        t.Start()
        Try
            azione()
        Finally
            t.Stop()
            t.Dispose()
        End Try
    End Sub

    ' A handler or routine of a form, private ones too, run as the form runs it.
    Function Chiama(ByVal f As Object, ByVal metodo As String, ParamArray args() As Object) As Object
        Return f.GetType().GetMethod(metodo, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public).Invoke(f, args)
    End Function

    ' Mono's open or save file dialog answered with a path typed in, or cancelled when file is Nothing.
    Sub ScegliFile(f As Form, file As String)
        If f.GetType().Name <> "DialogForm" Then Exit Sub
        Dim dlg = f.GetType().GetField("owner", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(f)
        Dim campo = Function(n As String) GetType(FileDialog).GetField(n, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(dlg)
        If file Is Nothing Then
            DirectCast(campo("cancelButton"), Button).PerformClick()
        Else
            DirectCast(campo("fileNameComboBox"), ComboBox).Text = file
            DirectCast(campo("openSaveButton"), Button).PerformClick()
        End If
    End Sub

    ' The controls of c, theirs too.
    Function Controlli(ByVal c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control)().SelectMany(Function(x) {x}.Concat(Controlli(x)))
    End Function

    ' The caption and the text a message box shows (Mono keeps the text in a field of the form).
    Function TestoDi(ByVal f As Form) As String
        Dim testi = f.GetType().GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).
            Where(Function(c) c.FieldType Is GetType(String)).Select(Function(c) CStr(c.GetValue(f)))
        Return f.Text & ": " & String.Join(" ", testi)
    End Function

    Private avviato As Boolean

    ' The start as the program runs it: FrmMDI's default instance shown, its Load reading the ini,
    ' connecting, and asking the login, answered here as ADMIN. The daily deadline check is marked
    ' done for today first, so that the start runs without its mails.
    Sub AvviaProgramma()
        If avviato Then Exit Sub
        Collega()
        Db.Execute("Update SC_UltimoControlloScadenze Set UltimaEsecuzione = CURDATE() where Id = 1")
        Db.Close()
        ComeUtente(Sub() Forms.FrmMDI.Show(), Sub(f) Accedi(f, "admin"))
        avviato = True
    End Sub

    ' Answers the login as ADMIN with the given password.
    Sub Accedi(ByVal f As Form, ByVal password As String)
        Dim login = TryCast(f, LoginForm1)
        If login Is Nothing Then Exit Sub
        login.UsernameTextBox.Text = "ADMIN"
        login.PasswordTextBox.Text = password
        login.OK.PerformClick()
    End Sub
End Module
