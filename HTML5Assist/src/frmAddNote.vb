''' <summary>
''' Modal note editor: the caller sets noteContents to prefill the box and shows the form; on OK it
''' reads the edited text back from noteContents, while Cancel leaves it unchanged.
''' </summary>
Public Class frmAddNote

    Public Property noteContents As String = ""

    Private Sub frmAddNote_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        If noteContents.Length > 0 Then txtNote.Text = noteContents

    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click

        noteContents = txtNote.Text
        ' Setting DialogResult makes ShowDialog return OK to the caller.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click

        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()


    End Sub
End Class
