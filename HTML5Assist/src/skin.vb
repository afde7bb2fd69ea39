''' <summary>
''' Plain data holder for a device skin: its images, window size, corner ratio, and viewport X and Y
''' for portrait and landscape.
''' </summary>
Public Class skin
    Public deviceID As Integer
    Public name As String
    Public portraitImage As String
    Public landscapeImage As String
    Public windowWidth As Integer
    Public windowHeight As Integer
    Public roundedCornerRatio As Integer
    Public viewportXPortrait As Integer
    Public viewportYPortrait As Integer
    Public viewportXLandscape As Integer
    Public viewportYLandScape As Integer
End Class
