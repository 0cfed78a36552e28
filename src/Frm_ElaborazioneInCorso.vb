' Moves the progress form to the lower-left of the screen's working area when it opens.
Imports System.Data.SqlClient
Imports ADODB
Public Class Frm_ElaborazioneInCorso

    Private Sub Frm_ElaborazioneInCorso_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Top = My.Computer.Screen.WorkingArea.Size.Height - Me.Height - 40
        Me.Left = 5
    End Sub
End Class
