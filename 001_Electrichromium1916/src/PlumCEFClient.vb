Imports ElectricPlum.CEFWrapper

''' <summary>
''' The client handed to the runtime with each browser. Its handlers pass every callback on to the
''' control; the developer tools window gets a client that only reports its opening and closing.
''' </summary>
Public Class PlumCEFClient
    Inherits CefClient

    Dim _IPlumCefClient As IPlumCefClient
    Dim _lifeSpanHandler As PlumCEFLifeSpanHandler
    Dim _loadHandler As PlumCEFLoadHandler
    Dim _displayHandler As PlumCEFDisplayHandler
    Dim _requestHandler As PlumCEFRequestHandler

    Public Sub New(ByVal ctl As PlumCEFBrowser, Optional ByVal devTools As Boolean = False)
        _IPlumCefClient = ctl
        _lifeSpanHandler = New PlumCEFLifeSpanHandler(ctl, devTools)
        If Not devTools Then
            _loadHandler = New PlumCEFLoadHandler(ctl)
            _displayHandler = New PlumCEFDisplayHandler(ctl)
            _requestHandler = New PlumCEFRequestHandler(ctl)
        End If
    End Sub

    Protected Overrides Function GetLifeSpanHandler() As CefLifeSpanHandler
        Return _lifeSpanHandler
    End Function

    Protected Overrides Function GetLoadHandler() As CefLoadHandler
        Return _loadHandler
    End Function

    Protected Overrides Function GetDisplayHandler() As CefDisplayHandler
        Return _displayHandler
    End Function

    Protected Overrides Function GetRequestHandler() As CefRequestHandler
        Return _requestHandler
    End Function

    Protected Overrides Function OnProcessMessageReceived(browser As CefBrowser, sourceProcess As CefProcessId, message As CefProcessMessage) As Boolean
        Return _IPlumCefClient.OnRenderProcessMessageReceived(browser, sourceProcess, message)
    End Function
End Class

Public Class PlumCEFLifeSpanHandler
    Inherits CefLifeSpanHandler

    Dim _ILifeSpanHandler As ILifeSpanHandler
    Dim _devTools As Boolean

    Public Sub New(ByVal ctl As PlumCEFBrowser, ByVal devTools As Boolean)
        _ILifeSpanHandler = ctl
        _devTools = devTools
    End Sub

    Protected Overrides Sub OnAfterCreated(browser As CefBrowser)
        If _devTools Then _ILifeSpanHandler.devToolsShown() Else _ILifeSpanHandler.OnAfterCreated(browser)
    End Sub

    Protected Overrides Function DoClose(browser As CefBrowser) As Boolean
        Return Not _devTools AndAlso _ILifeSpanHandler.DoClose(browser)
    End Function

    Protected Overrides Sub OnBeforeClose(browser As CefBrowser)
        If _devTools Then _ILifeSpanHandler.devToolsClosed() Else _ILifeSpanHandler.OnBeforeClose(browser)
    End Sub
End Class

Public Class PlumCEFLoadHandler
    Inherits CefLoadHandler

    Dim _ILoadHandler As ILoadHandler

    Public Sub New(ByVal ctl As ILoadHandler)
        _ILoadHandler = ctl
    End Sub

    Protected Overrides Sub OnLoadingStateChange(browser As CefBrowser, isLoading As Boolean, canGoBack As Boolean, canGoForward As Boolean)
        _ILoadHandler.OnLoadingStateChange(browser, isLoading, canGoBack, canGoForward)
    End Sub

    Protected Overrides Sub OnLoadStart(browser As CefBrowser, frame As CefFrame)
        _ILoadHandler.OnLoadStart(browser, frame)
    End Sub

    Protected Overrides Sub OnLoadEnd(browser As CefBrowser, frame As CefFrame, httpStatusCode As Integer)
        _ILoadHandler.OnLoadEnd(browser, frame, httpStatusCode)
    End Sub

    Protected Overrides Sub OnLoadError(browser As CefBrowser, frame As CefFrame, errorCode As CefErrorCode, errorText As String, failedUrl As String)
        _ILoadHandler.OnLoadError(browser, frame, errorCode, errorText, failedUrl)
    End Sub
End Class

Public Class PlumCEFDisplayHandler
    Inherits CefDisplayHandler

    Dim _IDisplayHandler As IDisplayHandler

    Public Sub New(ByVal ctl As IDisplayHandler)
        _IDisplayHandler = ctl
    End Sub

    Protected Overrides Sub OnAddressChange(browser As CefBrowser, frame As CefFrame, url As String)
        _IDisplayHandler.OnAddressChange(browser, frame, url)
    End Sub

    Protected Overrides Sub OnTitleChange(browser As CefBrowser, title As String)
        _IDisplayHandler.OnTitleChange(browser, title)
    End Sub
End Class

''' <summary>
''' Browser-process side of the app: its three callbacks go to the control.
''' </summary>
Public Class PlumCEFBrowserProcessHandler
    Inherits CefBrowserProcessHandler

    Dim _IBroserProcessHandler As IBroserProcessHandler

    Public Sub New(ByVal ctl As PlumCEFBrowser)
        _IBroserProcessHandler = ctl
    End Sub

    Protected Overrides Sub OnContextInitialized()
        _IBroserProcessHandler.OnContextInitialized()
    End Sub

    Protected Overrides Sub OnBeforeChildProcessLaunch(commandLine As CefCommandLine)
        _IBroserProcessHandler.OnBeforeChildProcessLaunch(commandLine)
    End Sub

    Protected Overrides Sub OnRenderProcessThreadCreated(extraInfo As CefListValue)
        _IBroserProcessHandler.OnRenderProcessThreadCreated(extraInfo)
    End Sub
End Class

''' <summary>
''' Serves res://, ha:// and chrome:// from the host program's embedded resources.
''' </summary>
Public Class CustomSchemeFactory_RES
    Inherits CefSchemeHandlerFactory
    Dim _userControl As PlumCEFBrowser = Nothing

    Public Sub New(ctl As PlumCEFBrowser)
        _userControl = ctl
    End Sub

    Protected Overrides Function Create(ByVal browser As CefBrowser, ByVal frame As CefFrame, ByVal schemeName As String, ByVal request As CefRequest) As CefResourceHandler
        Return New CustomSchemeHandler_RES(_userControl, browser)
    End Function
End Class

''' <summary>
''' Serves a plug-in's custom scheme: the plug-in that declares the scheme writes the response.
''' </summary>
Public Class CustomSchemeHandler_User
    Inherits PlumCEFResourceHandler

    Dim _userControl As PlumCEFBrowser
    Dim _scheme As String
    Dim _by() As Byte
    Dim _bytesDone As Integer

    Public Sub New(ctl As PlumCEFBrowser, browser As CefBrowser, scheme As String, domain As String)
        _userControl = ctl
        _scheme = scheme
    End Sub

    Protected Overrides Function ProcessRequest(request As CefRequest, callback As CefCallback) As Boolean
        _request = request
        Dim postData As New Dictionary(Of String, Object)
        Dim query As String = If(request.Url.Contains("?"), request.Url.Substring(request.Url.IndexOf("?"c) + 1), "")
        Dim q As Specialized.NameValueCollection = Web.HttpUtility.ParseQueryString(query)
        For Each k As String In q.AllKeys
            If k IsNot Nothing Then postData(k) = q(k)
        Next
        Dim response As String = ""
        responseMimeType = "text/html"
        _userControl.processCustomSchemeRequest(_scheme, request.Url, postData, responseMimeType, response)
        _by = System.Text.Encoding.UTF8.GetBytes(response)
        callback.Continue()
        Return True
    End Function

    Protected Overrides Sub GetResponseHeaders(response As CefResponse, ByRef responseLength As Long, ByRef redirectUrl As String)
        response.Status = responseStatus
        response.MimeType = responseMimeType
        response.StatusText = responseStatusText
        _bytesDone = 0
        responseLength = _by.Length
        redirectUrl = ""
    End Sub

    Protected Overrides Function ReadResponse(response As IO.Stream, bytesToRead As Integer, ByRef bytesRead As Integer, callback As CefCallback) As Boolean
        response.Write(_by, _bytesDone, bytesToRead)
        _bytesDone += bytesToRead
        bytesRead = bytesToRead
        Return True
    End Function
End Class

''' <summary>
''' Lookups shared by the scheme handlers.
''' </summary>
Public Module PlumCEFGlobals

    Private _browsers As New Dictionary(Of Integer, PlumCEFBrowser)

    Friend Sub registerBrowser(ByVal browserID As Integer, ByVal ctl As PlumCEFBrowser)
        _browsers(browserID) = ctl
    End Sub

    Friend Sub unregisterBrowser(ByVal browserID As Integer)
        _browsers.Remove(browserID)
    End Sub

    ''' <summary>
    ''' The control that hosts the browser with this identifier, or Nothing.
    ''' </summary>
    Public Function getUserControlByBrowserID(ByVal browserID As Integer) As PlumCEFBrowser
        Dim ctl As PlumCEFBrowser = Nothing
        _browsers.TryGetValue(browserID, ctl)
        Return ctl
    End Function

    ''' <summary>
    ''' The MIME type for the extension of the url's path; text/html when it has none that is known.
    ''' </summary>
    Public Function setMimeType(ByVal url As String) As String
        Dim path As String = Split(Split(url, "?")(0), "#")(0)
        Select Case IO.Path.GetExtension(path).ToLower
            Case ".css" : Return "text/css"
            Case ".js" : Return "application/javascript"
            Case ".json" : Return "application/json"
            Case ".png" : Return "image/png"
            Case ".jpg", ".jpeg" : Return "image/jpeg"
            Case ".gif" : Return "image/gif"
            Case ".svg" : Return "image/svg+xml"
            Case ".ico" : Return "image/x-icon"
            Case ".txt" : Return "text/plain"
            Case ".xml" : Return "text/xml"
            Case Else : Return "text/html"
        End Select
    End Function

    Public Function GetStreamAsByteArray(stream As System.IO.Stream) As Byte()

        ' Requires a stream that reports Length. Lengths above Integer.MaxValue make
        ' Convert.ToInt32 throw OverflowException.
        Dim streamLength As Integer = Convert.ToInt32(stream.Length)
        Dim fileData As Byte() = New Byte(streamLength - 1) {}
        ' Read the file into a byte array
        stream.Read(fileData, 0, streamLength)
        ' The caller's stream is closed here and cannot be reused afterwards.
        stream.Close()
        Return fileData
    End Function

End Module
