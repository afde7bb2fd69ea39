''' <summary>
''' Edits three global preferences. Load fills the controls from the store, using defaults for
''' missing values. OK writes each value through savePref, which sets Dirty only when the stored
''' value differs.
''' </summary>
Public Class frmGlobalPrefs

    ''' <summary>
    ''' True once OK has saved a changed preference.
    ''' </summary>
    Public Property Dirty As Boolean = False

    Private Sub frmGlobalPrefs_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        txtCodeEditor.Text = dataAccess.getGlobalPref("codeEditor", "notepad.exe")
        chkUseSkins.Checked = (dataAccess.getGlobalPref("useSkins", "1") = "1")
        chkScreenShotOpen.Checked = (dataAccess.getGlobalPref("screenShotOpen", "1") = "1")
    End Sub

    Private Sub btnBrowse_Click(sender As Object, e As EventArgs) Handles btnBrowse.Click
        Dim o As New OpenFileDialog
        o.Title = "Code editor"
        If o.ShowDialog() = Windows.Forms.DialogResult.OK Then txtCodeEditor.Text = o.FileName
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        savePref("codeEditor", txtCodeEditor.Text)
        savePref("useSkins", IIf(chkUseSkins.Checked, "1", "0"))
        savePref("screenShotOpen", IIf(chkScreenShotOpen.Checked, "1", "0"))
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub savePref(ByVal name As String, ByVal value As String)
        ' Comparing against a default of "" means a preference that was never stored counts as
        ' changed. Example: the first OK with useSkins checked writes "1" and sets Dirty.
        If dataAccess.getGlobalPref(name, "") <> value Then
            dataAccess.setGlobalPref(name, value)
            Dirty = True
        End If
    End Sub

End Class
