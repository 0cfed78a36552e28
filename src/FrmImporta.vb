' Declares the form as a partial class with an empty handler for TextBox1's text changes.
Partial Class FrmImporta
    Inherits System.Windows.Forms.Form

    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged

    End Sub
End Class
