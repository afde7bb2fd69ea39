Imports ElectricPlum.CEFWrapper

''' <summary>
''' Reads back the page source from the CEF browser
''' </summary>
Public Class GetPageSource
    Inherits CefStringVisitor
    Public pageSource As String = ""

    Protected Overrides Sub Visit(ByVal value As String)
        pageSource = value
    End Sub
End Class
