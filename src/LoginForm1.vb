Imports ADODB

''' <summary>
''' Login dialog shown by FrmMDI_Load (LoginForm1.ShowDialog(), result not checked). It checks
''' AA_Utenti (Codice, PassWord = GetMd5Hash(typed password)) and loads the user's globals. The
''' program restarted by the self-update passes "user,password" on the command line; then the
''' login happens without asking. Cancel, or closing without a login, ends the program.
''' </summary>
Public Class LoginForm1

    Private Autenticato As Boolean = False

    Private Sub LoginForm1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Autenticato = False
        Dim Argomenti As String = Trim(Microsoft.VisualBasic.Command())
        If Argomenti = "" Then Exit Sub
        ' Only the first comma separates the user from the password.
        Dim Parti() As String = Split(Argomenti, ",", 2)
        If UBound(Parti) <> 1 Then Exit Sub
        UsernameTextBox.Text = Trim(Parti(0))
        If Accesso(Trim(Parti(0)), Parti(1)) Then
            ' The dialog is already being shown, so it is closed once its message loop runs.
            Me.BeginInvoke(New MethodInvoker(AddressOf Chiudi))
        End If
    End Sub

    Private Sub Chiudi()
        ' Setting the result of a modal form closes it.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK.Click
        If Trim(UsernameTextBox.Text) = "" Then
            MsgBox("Digitare il codice utente.", MsgBoxStyle.Exclamation, "Accesso")
            UsernameTextBox.Focus()
            Exit Sub
        End If
        If Accesso(Trim(UsernameTextBox.Text), PasswordTextBox.Text) Then
            Chiudi()
        Else
            PasswordTextBox.Text = ""
            PasswordTextBox.Focus()
        End If
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        End
    End Sub

    Private Sub LoginForm1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The caller ignores the result, so without a login the program must not go on.
        If Not Autenticato Then End
    End Sub

    ''' <summary>
    ''' True when the user and password match a row of AA_Utenti; then the user's globals are set.
    ''' A wrong pair shows a message. An expired password must be changed first (Frm_ChgPW).
    ''' </summary>
    Private Function Accesso(ByVal Utente As String, ByVal Password As String) As Boolean
        Dim Rs As ADODB.Recordset
        Try
            Rs = ApriConParametri("Select * from AA_Utenti where Codice = ? and PassWord = ?", Utente, GetMd5Hash(Password))
        Catch ex As Exception
            MsgBox("Impossibile verificare l'utente: " & ex.Message, MsgBoxStyle.Critical, "Accesso")
            Return False
        End Try
        If Rs.EOF Then
            Rs.Close()
            MsgBox("Utente o password errati.", MsgBoxStyle.Exclamation, "Accesso")
            Return False
        End If

        Dim CodiceUtente As String = CStr(ValoreCampo(Rs, "Codice", Utente)).Trim
        Dim Scadenza As Object = ValoreCampo(Rs, "DataScadenzaPW", Nothing)
        Dim Abilitazioni As String = CStr(ValoreCampo(Rs, "Abilitazioni", ""))
        Dim Tipo As Integer = CInt(Val(ValoreCampo(Rs, "TipoUtente", 0)))
        Dim ExtraCF As Boolean = CBool(ValoreCampo(Rs, "InputExtraCF", False))
        Dim Area As String = CStr(ValoreCampo(Rs, "AreaScadenze", "")).Trim
        Dim SoloLettura As Boolean = CBool(ValoreCampo(Rs, "ReadOnlyScadenze", False))
        Rs.Close()

        ' The expiry is set to today + 60 days whenever the password is set (FrmUtenti, Frm_ChgPW).
        If Scadenza IsNot Nothing AndAlso CDate(Scadenza) < Today Then
            MsgBox("La password è scaduta: è necessario impostarne una nuova.", MsgBoxStyle.Information, "Accesso")
            Frm_ChgPW.UsernameTextBox.Text = CodiceUtente
            Frm_ChgPW.UsernameTextBox.Enabled = False
            Dim Esito As DialogResult = Frm_ChgPW.ShowDialog()
            ' Read before Close, which disposes the default instance.
            Dim Nuova As String = Frm_ChgPW.NuovaPassword
            Frm_ChgPW.Close()
            If Esito <> System.Windows.Forms.DialogResult.OK Then Return False
            Password = Nuova
        End If

        NomeUtente = CodiceUtente
        TipoUtente = Tipo
        UserPGM = CodiceUtente
        PasswordPGM = Password
        Abil_InputExtraCF = ExtraCF
        ' Abilitazioni character 8 is "Può visualizzare budget" (FrmUtenti CheckBox12).
        Abil_GH_Budget = (Mid(Abilitazioni, 8, 1) = "1")
        ScadenzeArea = Area
        ScadenzeReadOnly = SoloLettura
        Autenticato = True
        Return True
    End Function

End Class
