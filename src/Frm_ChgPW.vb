Imports ADODB

''' <summary>
''' Change-password dialog. The caller fills UsernameTextBox (FrmMDI toolbar "Cambia password":
''' editable for ADMIN, locked to NomeUtente otherwise; LoginForm1 on an expired password).
''' Saves AA_Utenti.PassWord = GetMd5Hash(new) and DataScadenzaPW = today + 60 days, as FrmUtenti
''' does for a new user. The old password is asked for the user's own password; ADMIN changing
''' another user's password does not need it.
''' </summary>
Public Class Frm_ChgPW

    ''' <summary>The password saved by the last successful change (read by LoginForm1).</summary>
    Public NuovaPassword As String = ""

    Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK.Click
        Dim Utente As String = Trim(UsernameTextBox.Text)
        If Utente = "" Then
            MsgBox("Digitare il codice utente.", MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        End If
        If NuovaTextBox.Text = "" Then
            MsgBox("Digitare la nuova password.", MsgBoxStyle.Exclamation, Me.Text)
            NuovaTextBox.Focus()
            Exit Sub
        End If
        If NuovaTextBox.Text <> ConfermaTextBox.Text Then
            MsgBox("La conferma non corrisponde alla nuova password.", MsgBoxStyle.Exclamation, Me.Text)
            ConfermaTextBox.Text = ""
            ConfermaTextBox.Focus()
            Exit Sub
        End If

        Dim HashAttuale As String
        Dim Rs As ADODB.Recordset = ApriConParametri("Select Codice, PassWord from AA_Utenti where Codice = ?", Utente)
        If Rs.EOF Then
            Rs.Close()
            MsgBox("Utente inesistente.", MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        End If
        Utente = CStr(ValoreCampo(Rs, "Codice", Utente)).Trim
        HashAttuale = CStr(ValoreCampo(Rs, "PassWord", "")).Trim
        Rs.Close()

        ' Only ADMIN working on another user skips the old password.
        Dim Proprio As Boolean = Not (UCase(NomeUtente) = "ADMIN" And UCase(Utente) <> UCase(NomeUtente))
        If Proprio AndAlso String.Compare(HashAttuale, GetMd5Hash(VecchiaTextBox.Text), True) <> 0 Then
            MsgBox("La vecchia password non è corretta.", MsgBoxStyle.Exclamation, Me.Text)
            VecchiaTextBox.Text = ""
            VecchiaTextBox.Focus()
            Exit Sub
        End If
        If String.Compare(HashAttuale, GetMd5Hash(NuovaTextBox.Text), True) = 0 Then
            MsgBox("La nuova password deve essere diversa dalla precedente.", MsgBoxStyle.Exclamation, Me.Text)
            NuovaTextBox.Focus()
            Exit Sub
        End If

        Try
            EseguiConParametri("Update AA_Utenti set PassWord = ?, DataScadenzaPW = ? where Codice = ?",
                               GetMd5Hash(NuovaTextBox.Text), DateAdd(DateInterval.Day, 60, DateValue(Oggi())), Utente)
        Catch ex As Exception
            MsgBox("Impossibile salvare la password: " & ex.Message, MsgBoxStyle.Critical, Me.Text)
            Exit Sub
        End Try

        NuovaPassword = NuovaTextBox.Text
        ' The self-update restarts the program with UserPGM/PasswordPGM.
        If UCase(Utente) = UCase(NomeUtente) Then PasswordPGM = NuovaPassword
        MsgBox("Password modificata.", MsgBoxStyle.Information, Me.Text)
        PulisciPassword()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        PulisciPassword()
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub Frm_ChgPW_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' FrmMDI reuses the default instance without closing it, so no typed password stays behind.
        PulisciPassword()
    End Sub

    Private Sub Frm_ChgPW_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        If UsernameTextBox.Enabled And UsernameTextBox.Text = "" Then
            UsernameTextBox.Focus()
        Else
            VecchiaTextBox.Focus()
        End If
    End Sub

    Private Sub PulisciPassword()
        VecchiaTextBox.Text = ""
        NuovaTextBox.Text = ""
        ConfermaTextBox.Text = ""
    End Sub

End Class
