Public Class frmAuth
    Property user As String
    Property password As String

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        user = TextBox1.Text
        password = TextBox2.Text
        Me.Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        user = ""
        password = ""
        Me.Close()
    End Sub
End Class
