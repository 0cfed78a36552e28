' Stand-in for Chilkat's Email object (the commercial Chilkat .NET mail component): only the
' members FrmMDI.Elenchi.vb sets (Subject, Body, From, AddTo), handed to MailMan.SendEmail.
Imports System.Collections.Generic
Imports System.Net.Mail

Namespace Chilkat

    Public Class Email

        Public Property Subject As String = ""
        Public Property Body As String = ""
        ' "addr@host" or "Name <addr@host>".
        Public Property From As String = ""

        Private ReadOnly Recipients As New List(Of MailAddress)

        Public Function AddTo(ByVal friendlyName As String, ByVal emailAddress As String) As Boolean
            Try
                If String.IsNullOrEmpty(friendlyName) Then
                    Recipients.Add(New MailAddress(emailAddress))
                Else
                    Recipients.Add(New MailAddress(emailAddress, friendlyName))
                End If
                Return True
            Catch ex As FormatException
                Return False
            End Try
        End Function

        Friend Function ToMailMessage() As MailMessage
            Dim msg As New MailMessage()
            msg.From = New MailAddress(From)
            For Each a In Recipients
                msg.To.Add(a)
            Next
            msg.Subject = Subject
            msg.Body = Body
            Return msg
        End Function

    End Class

End Namespace
