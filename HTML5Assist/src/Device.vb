''' <summary>
''' A simulated device: its viewport, user agent and browser chrome heights.
''' </summary>
Public Class Device
    Public id As Integer
    Public desc As String = ""
    Public width As Integer
    Public height As Integer
    Public ua As String = ""
    Public topChromeHeight As Integer
    Public topChromeHeightOnScroll As Integer
    Public topStatusBarOnlyHeight As Integer
    Public topChromeChangeSizeOnScroll As Boolean
    Public hideTopChromeOnScrollInLandscapeMode As Boolean
    Public bottomChromeHt As Integer
    Public bottomChromeHideOnScroll As Integer
    Public hasBottomChrome As Boolean
    Public showBottomChromeInLandscapeMode As Boolean

    ''' <summary>
    ''' "width x height"; empty for the resizable desktop browser (id 0).
    ''' </summary>
    Public ReadOnly Property dimensions As String
        Get
            If id = 0 Then Return ""
            Return width & "x" & height
        End Get
    End Property
End Class

''' <summary>
''' A project: a folder and the page (a file in it, or a URL) it starts on.
''' </summary>
Public Class HTMLAssistProject
    Public guid As String = ""
    Public name As String = ""
    Public folder As String = ""
    Public startPage As String = ""
End Class
