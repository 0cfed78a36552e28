' Stand-in for Chilkat's MailMan (the commercial Chilkat .NET mail component): only the members
' FrmMDI.Elenchi.vb (TestMailToolStripMenuItem_Click) calls. UnlockComponent is the library's licence
' check and always refuses here; SendEmail sends for real through System.Net.Mail.SmtpClient.
Imports System.Net
Imports System.Net.Mail

Namespace Chilkat

    Public Class MailMan

        Public Property SmtpHost As String = ""
        Public Property SmtpPort As Integer = 25
        Public Property SmtpUsername As String = ""
        Public Property SmtpPassword As String = ""
        ' STARTTLS on a plain connection (port 587).
        Public Property StartTLS As Boolean = False
        ' TLS from the first byte (port 465): SmtpClient cannot do that, it upgrades with STARTTLS.
        Public Property SmtpSsl As Boolean = False

        Public Property LastErrorText As String = ""

        Public Function UnlockComponent(ByVal unlockCode As String) As Boolean
            LastErrorText = "UnlockComponent: the component is not licensed in this stand-in; no unlock code is accepted."
            Return False
        End Function

        Public Function SendEmail(ByVal email As Email) As Boolean
            LastErrorText = ""
            Try
                Using msg As MailMessage = email.ToMailMessage()
                    Using client As New SmtpClient(SmtpHost, SmtpPort)
                        client.EnableSsl = StartTLS OrElse SmtpSsl
                        If SmtpUsername <> "" Then
                            client.Credentials = New NetworkCredential(SmtpUsername, SmtpPassword)
                        End If
                        client.Send(msg)
                    End Using
                End Using
                Return True
            Catch ex As Exception
                LastErrorText = "SendEmail: " & ex.Message
                If ex.InnerException IsNot Nothing Then LastErrorText &= " (" & ex.InnerException.Message & ")"
                Return False
            End Try
        End Function

    End Class

End Namespace
