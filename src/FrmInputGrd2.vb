''' <summary>
''' Edits one cell of FrmCashFlow.Grd2: on load the text box gets a format tag picked by column, the
''' WindowsApplication1.Text helpers handle its focus and key events, and registering writes the
''' text to the cell at Grd2_Riga, Grd2_Colonna.
''' </summary>
Public Class FrmInputGrd2

    Private Sub CmdRegistra_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRegistra.Click
        ' Grd2_Riga and Grd2_Colonna must already be set before this form opens.
        FrmCashFlow.Grd2.Cell(Grd2_Riga, Grd2_Colonna).Text = TextBox1.Text
        Me.Close()
    End Sub

    Private Sub TextBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.Click
        WindowsApplication1.Text.GotF(sender, Nothing)
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        WindowsApplication1.Text.KeyP(sender, e)
    End Sub

    Private Sub TextBox1_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.Leave
        ' Val reads only the tag's leading number, so "0,6,0,D,,False" gives 0 and
        ' "1,30,0,S,,False" gives 1.
        WindowsApplication1.Text.LostF(sender, Val(sender.Tag), Nothing, 0)
    End Sub

    Private Sub TextBox1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyUp
        WindowsApplication1.Text.KeyU(sender, e, Nothing)
    End Sub

    Private Sub TextBox1_gotfocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.GotFocus
        WindowsApplication1.Text.GotF(sender, Nothing)
    End Sub

    Private Sub FrmInputGrd2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Any nonzero column counts as True, so only column 0 gets the second tag.
        If Grd2_Colonna Then
            Me.TextBox1.Tag = "0,6,0,D,,False"
        Else
            Me.TextBox1.Tag = "1,30,0,S,,False"
        End If
        ' Runs after the tag is set, since the box is passed with that tag.
        WindowsApplication1.Text.AllineaCampi(Me.TextBox1)
        Me.TextBox1.Focus()
    End Sub


End Class
