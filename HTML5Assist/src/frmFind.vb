Public Class frmFind

    ''' <summary>
    ''' The text to find; stays empty when the dialog is cancelled.
    ''' </summary>
    Public Property findText As String = ""

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        findText = txtFind.Text
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
