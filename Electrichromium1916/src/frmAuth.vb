Public Class frmAuth
    ''' <summary>
    ''' Both properties are set only by the two buttons, right before the form closes, so read them
    ''' after closing.
    ''' </summary>
    Property user As String
    Property password As String

    Private Sub btnLogIn_Click(sender As Object, e As EventArgs) Handles btnLogIn.Click
        user = txtUser.Text
        password = txtPassword.Text
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' Cancel clears any values kept from an earlier log-in.
        user = ""
        password = ""
        Me.Close()
    End Sub
End Class
