''' <summary>
''' Edits the geolocation coordinates held by parentSimulator, which must be set before the form
''' loads. Load reads them through getUserLatLon, Save passes the box text to updateLatLonFromGeoUI,
''' and every close, by either button or any other way, calls mapUIClose.
''' </summary>
Public Class frmMap

    ''' <summary>
    ''' The simulator whose project's coordinates are shown and saved.
    ''' </summary>
    Public Property parentSimulator As test
    Public Property projectName As String = ""

    Private Sub frmMap_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If projectName.Length > 0 Then Me.Text = projectName & " - Geolocation coordinates"
        Dim lat As String = "", lon As String = ""
        parentSimulator.getUserLatLon(lat, lon)
        txtLat.Text = lat
        txtLon.Text = lon
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        parentSimulator.updateLatLonFromGeoUI(txtLat.Text, txtLon.Text)
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub frmMap_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        parentSimulator.mapUIClose()
    End Sub

End Class
