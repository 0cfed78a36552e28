' Stand-in for the FTP helper class Utilities.FTP.FTPclient the program's updater uses
' (FrmMDI.Avvio.vb, "AggiornaProgramma"): only New(host, user, password) and Download, over FtpWebRequest.
Imports System.IO
Imports System.Net

Namespace Utilities.FTP

    Public Class FTPclient

        Private ReadOnly Hostname As String
        Private ReadOnly Username As String
        Private ReadOnly Password As String

        Public Sub New(ByVal hostname As String, ByVal username As String, ByVal password As String)
            Me.Hostname = hostname
            Me.Username = username
            Me.Password = password
        End Sub

        ' sourceFilename is a path on the server relative to the login folder
        ' ("www.updates.example/download/update/USgo.exe"); localFilename, when relative, is taken in
        ' the program's folder, where the caller then renames it (Application.StartupPath & "\Temp.exe").
        ' An existing local file is an error unless permitOverwrite; any failure throws.
        Public Sub Download(ByVal sourceFilename As String, ByVal localFilename As String, ByVal permitOverwrite As Boolean)
            Dim target As String = localFilename.Replace("\"c, Path.DirectorySeparatorChar)
            If Not Path.IsPathRooted(target) Then
                target = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, target)
            End If
            If File.Exists(target) AndAlso Not permitOverwrite Then
                Throw New IOException("Il file " & target & " esiste già.")
            End If

            Dim host As String = Hostname
            If Not host.StartsWith("ftp://", StringComparison.OrdinalIgnoreCase) Then host = "ftp://" & host
            Dim url As String = host.TrimEnd("/"c) & "/" & sourceFilename.TrimStart("/"c)

            Dim req = CType(WebRequest.Create(url), FtpWebRequest)
            req.Method = WebRequestMethods.Ftp.DownloadFile
            req.Credentials = New NetworkCredential(Username, Password)
            req.UseBinary = True
            req.UsePassive = True
            req.KeepAlive = False

            ' Written beside the target first, so a failed transfer leaves no broken file behind.
            Dim part As String = target & ".part"
            Try
                Using resp = CType(req.GetResponse(), FtpWebResponse)
                    Using input = resp.GetResponseStream()
                        Using output As New FileStream(part, FileMode.Create, FileAccess.Write)
                            input.CopyTo(output)
                        End Using
                    End Using
                End Using
                If File.Exists(target) Then File.Delete(target)
                File.Move(part, target)
            Catch
                If File.Exists(part) Then File.Delete(part)
                Throw
            End Try
        End Sub

    End Class

End Namespace
