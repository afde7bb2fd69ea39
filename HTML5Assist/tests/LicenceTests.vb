''' <summary>
''' With an empty serial stored in the user's registry, the check must return 1, deactivation False
''' and the global validity flag False.
''' </summary>
Public Class LicenceTests

    Private Const REGKEY As String = "HKEY_CURRENT_USER\Software\com.aldebex.html5assist"

    <Fact>
    Public Sub WithNoSerialTheCheckAnswersOneAndNothingIsDeactivated()
        My.Computer.Registry.SetValue(REGKEY, "SerialNumber", "")
        Dim w As New webkitwrapper
        Assert.Equal(1, w.checkWebKit())
        Assert.False(w.unCheckWebKit())
        Assert.False(HAGlobals.WebkitValid)
    End Sub
End Class
