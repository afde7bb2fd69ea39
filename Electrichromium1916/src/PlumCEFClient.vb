Imports ElectricPlum.CEFWrapper

''' <summary>
''' The client handed to the runtime with each browser. Its handlers pass every callback on to the
''' control; the developer tools window gets a client that only reports its opening and closing.
''' </summary>
Public Class PlumCEFClient
    Inherits CefClient

    ''' <summary>
    ''' The control, held through its client interface. Only OnProcessMessageReceived uses it
    ''' directly; each handler keeps its own reference to the same control.
    ''' </summary>
    Dim _IPlumCefClient As IPlumCefClient
    ''' <summary>
    ''' Created for both kinds of client, so opening and closing are reported for the developer
    ''' tools window too.
    ''' </summary>
    Dim _lifeSpanHandler As PlumCEFLifeSpanHandler
    ''' <summary>
    ''' This field and the ones below stay Nothing when devTools is True, because the constructor
    ''' then skips creating them.
    ''' </summary>
    Dim _loadHandler As PlumCEFLoadHandler
    Dim _displayHandler As PlumCEFDisplayHandler
    Dim _requestHandler As PlumCEFRequestHandler
    Dim _keyboardHandler As PlumCEFKeyboardHandler
    Dim _focusHandler As PlumCEFFocusHandler
    Dim _contextMenuHandler As PlumCEFContextMenuHandler
    Dim _downloadHandler As PlumCEFDownloadHandler
    Dim _dialogHandler As PlumCEFDialogHandler
    Dim _jsDialogHandler As PlumCEFJSDialogHandler
    Dim _dragHandler As PlumCEFDragHandler
    Dim _geolocationHandler As PlumCEFGeolocationHandler

    ''' <summary>
    ''' Builds one handler per callback group, each wrapping the same control. With devTools True,
    ''' only the life-span handler is made and it is told it serves the tools window, so every other
    ''' getter below hands the runtime Nothing.
    ''' </summary>
    Public Sub New(ByVal ctl As PlumCEFBrowser, Optional ByVal devTools As Boolean = False)
        _IPlumCefClient = ctl
        _lifeSpanHandler = New PlumCEFLifeSpanHandler(ctl, devTools)
        If Not devTools Then
            _loadHandler = New PlumCEFLoadHandler(ctl)
            _displayHandler = New PlumCEFDisplayHandler(ctl)
            _requestHandler = New PlumCEFRequestHandler(ctl)
            _keyboardHandler = New PlumCEFKeyboardHandler(ctl)
            _focusHandler = New PlumCEFFocusHandler(ctl)
            _contextMenuHandler = New PlumCEFContextMenuHandler(ctl)
            _downloadHandler = New PlumCEFDownloadHandler(ctl)
            _dialogHandler = New PlumCEFDialogHandler(ctl)
            _jsDialogHandler = New PlumCEFJSDialogHandler(ctl)
            _dragHandler = New PlumCEFDragHandler(ctl)
            _geolocationHandler = New PlumCEFGeolocationHandler(ctl)
        End If
    End Sub

    ''' <summary>
    ''' This is the one getter that returns a handler for both kinds of client.
    ''' </summary>
    Protected Overrides Function GetLifeSpanHandler() As CefLifeSpanHandler
        Return _lifeSpanHandler
    End Function

    ''' <summary>
    ''' For the developer tools client this getter returns Nothing, as do the getters after it, so
    ''' the runtime gets no handler of that kind for that window.
    ''' </summary>
    Protected Overrides Function GetLoadHandler() As CefLoadHandler
        Return _loadHandler
    End Function

    Protected Overrides Function GetDisplayHandler() As CefDisplayHandler
        Return _displayHandler
    End Function

    Protected Overrides Function GetRequestHandler() As CefRequestHandler
        Return _requestHandler
    End Function

    Protected Overrides Function GetKeyboardHandler() As CefKeyboardHandler
        Return _keyboardHandler
    End Function

    Protected Overrides Function GetFocusHandler() As CefFocusHandler
        Return _focusHandler
    End Function

    Protected Overrides Function GetContextMenuHandler() As CefContextMenuHandler
        Return _contextMenuHandler
    End Function

    Protected Overrides Function GetDownloadHandler() As CefDownloadHandler
        Return _downloadHandler
    End Function

    Protected Overrides Function GetDialogHandler() As CefDialogHandler
        Return _dialogHandler
    End Function

    Protected Overrides Function GetJSDialogHandler() As CefJSDialogHandler
        Return _jsDialogHandler
    End Function

    Protected Overrides Function GetDragHandler() As CefDragHandler
        Return _dragHandler
    End Function

    Protected Overrides Function GetGeolocationHandler() As CefGeolocationHandler
        Return _geolocationHandler
    End Function

    ''' <summary>
    ''' Messages from other processes go straight to the control. Its Boolean answer, True when it
    ''' handled the message, is what the runtime gets back.
    ''' </summary>
    Protected Overrides Function OnProcessMessageReceived(browser As CefBrowser, sourceProcess As CefProcessId, message As CefProcessMessage) As Boolean
        Return _IPlumCefClient.OnRenderProcessMessageReceived(browser, sourceProcess, message)
    End Function
End Class

''' <summary>
''' Splits life-span events by window kind. The main browser's events reach the control along with
''' the browser, while the tools window only raises the control's shown and closed notices.
''' </summary>
Public Class PlumCEFLifeSpanHandler
    Inherits CefLifeSpanHandler

    Dim _ILifeSpanHandler As ILifeSpanHandler
    ''' <summary>
    ''' Fixed at construction. In each callback below it decides which of the control's members is
    ''' called.
    ''' </summary>
    Dim _devTools As Boolean

    Public Sub New(ByVal ctl As PlumCEFBrowser, ByVal devTools As Boolean)
        _ILifeSpanHandler = ctl
        _devTools = devTools
    End Sub

    Protected Overrides Sub OnAfterCreated(browser As CefBrowser)
        ' For the tools window the browser object is not passed on, so the control learns only
        ' that the window is open.
        If _devTools Then _ILifeSpanHandler.devToolsShown() Else _ILifeSpanHandler.OnAfterCreated(browser)
    End Sub

    Protected Overrides Function DoClose(browser As CefBrowser) As Boolean
        ' For the tools window this returns False without asking the control, because AndAlso
        ' stops at the first False operand. For the main browser, the control's answer is returned
        ' as is.
        Return Not _devTools AndAlso _ILifeSpanHandler.DoClose(browser)
    End Function

    Protected Overrides Sub OnBeforeClose(browser As CefBrowser)
        ' Mirrors OnAfterCreated: the tools window raises the closed notice, and the main browser
        ' passes itself on.
        If _devTools Then _ILifeSpanHandler.devToolsClosed() Else _ILifeSpanHandler.OnBeforeClose(browser)
    End Sub
End Class

''' <summary>
''' Forwards load events unchanged, so the loading flags, the navigation flags and the HTTP status
''' code reach the control exactly as the runtime gave them.
''' </summary>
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

''' <summary>
''' Forwards address and title changes to the control with their frame and text unchanged.
''' </summary>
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
''' Forwards key events and returns the control's Boolean result to the runtime.
''' </summary>
Public Class PlumCEFKeyboardHandler
    Inherits CefKeyboardHandler

    Dim _IKeyboardHandler As IKeyboardHandler

    Public Sub New(ByVal ctl As IKeyboardHandler)
        _IKeyboardHandler = ctl
    End Sub

    ''' <summary>
    ''' The shortcut flag, taken ByRef here, is handed on together with the raw OS event pointer.
    ''' The returned Boolean is the control's answer.
    ''' </summary>
    Protected Overrides Function OnPreKeyEvent(browser As CefBrowser, keyEvent As CefKeyEvent, os_event As IntPtr, ByRef isKeyboardShortcut As Boolean) As Boolean
        Return _IKeyboardHandler.OnPreKeyEvent(browser, keyEvent, os_event, isKeyboardShortcut)
    End Function

    Protected Overrides Function OnKeyEvent(browser As CefBrowser, keyEvent As CefKeyEvent, osEvent As IntPtr) As Boolean
        Return _IKeyboardHandler.OnKeyEvent(browser, keyEvent, osEvent)
    End Function
End Class

''' <summary>
''' Forwards focus events. Only OnSetFocus has a result, and that result comes from the control.
''' </summary>
Public Class PlumCEFFocusHandler
    Inherits CefFocusHandler

    Dim _IFocusHandler As IFocusHandler

    Public Sub New(ByVal ctl As IFocusHandler)
        _IFocusHandler = ctl
    End Sub

    Protected Overrides Sub OnTakeFocus(browser As CefBrowser, nextFocus As Boolean)
        _IFocusHandler.OnTakeFocus(browser, nextFocus)
    End Sub

    Protected Overrides Function OnSetFocus(browser As CefBrowser, source As CefFocusSource) As Boolean
        Return _IFocusHandler.OnSetFocus(browser, source)
    End Function

    Protected Overrides Sub OnGotFocus(browser As CefBrowser)
        _IFocusHandler.OnGotFocus(browser)
    End Sub
End Class

''' <summary>
''' Forwards context-menu events together with the menu parameters and model the runtime supplies.
''' </summary>
Public Class PlumCEFContextMenuHandler
    Inherits CefContextMenuHandler

    Dim _IContextMenuHandler As IContextMenuHandler

    Public Sub New(ByVal ctl As PlumCEFBrowser)
        _IContextMenuHandler = ctl
    End Sub

    Protected Overrides Sub OnBeforeContextMenu(browser As CefBrowser, frame As CefFrame, state As CefContextMenuParams, model As CefMenuModel)
        _IContextMenuHandler.OnBeforeContextMenu(browser, frame, state, model)
    End Sub

    ''' <summary>
    ''' The command id and event flags pass through unchanged, and the returned Boolean is the
    ''' control's answer for that command.
    ''' </summary>
    Protected Overrides Function OnContextMenuCommand(browser As CefBrowser, frame As CefFrame, state As CefContextMenuParams, commandId As Integer, eventFlags As CefEventFlags) As Boolean
        Return _IContextMenuHandler.OnContextMenuCommand(browser, frame, state, commandId, eventFlags)
    End Function

    Protected Overrides Sub OnContextMenuDismissed(browser As CefBrowser, frame As CefFrame)
        _IContextMenuHandler.OnContextMenuDismissed(browser, frame)
    End Sub
End Class

''' <summary>
''' Passes the download item, suggested name and callbacks to the control. This handler never acts
''' on the download itself.
''' </summary>
Public Class PlumCEFDownloadHandler
    Inherits CefDownloadHandler

    Dim _IDownloadHandler As IDownloadHandler

    Public Sub New(ByVal ctl As PlumCEFBrowser)
        _IDownloadHandler = ctl
    End Sub

    Protected Overrides Sub OnBeforeDownload(browser As CefBrowser, downloadItem As CefDownloadItem, suggestedName As String, callback As CefBeforeDownloadCallback)
        _IDownloadHandler.OnBeforeDownload(browser, downloadItem, suggestedName, callback)
    End Sub

    Protected Overrides Sub OnDownloadUpdated(browser As CefBrowser, downloadItem As CefDownloadItem, callback As CefDownloadItemCallback)
        _IDownloadHandler.OnDownloadUpdated(browser, downloadItem, callback)
    End Sub
End Class

''' <summary>
''' Forwards file dialog requests. The mode, filters and callback pass through, and the Boolean
''' result comes from the control.
''' </summary>
Public Class PlumCEFDialogHandler
    Inherits CefDialogHandler

    Dim _IDialogHandler As IDialogHandler

    Public Sub New(ByVal ctl As IDialogHandler)
        _IDialogHandler = ctl
    End Sub

    Protected Overrides Function OnFileDialog(browser As CefBrowser, mode As CefFileDialogMode, title As String, defaultFilePath As String, acceptFilters As String, selectedAcceptFilter As String, callback As CefFileDialogCallback) As Boolean
        Return _IDialogHandler.OnFileDialog(browser, mode, title, defaultFilePath, acceptFilters, selectedAcceptFilter, callback)
    End Function
End Class

''' <summary>
''' Forwards script dialog events. suppress_message is ByRef here and is handed to the control along
''' with the callback.
''' </summary>
Public Class PlumCEFJSDialogHandler
    Inherits CefJSDialogHandler

    Dim _IJSDialog As IJSDialog

    Public Sub New(ByVal ctl As IJSDialog)
        _IJSDialog = ctl
    End Sub

    Protected Overrides Function OnJSDialog(browser As CefBrowser, originUrl As String, acceptLang As String, dialogType As CefJSDialogType, message_text As String, default_prompt_text As String, callback As CefJSDialogCallback, ByRef suppress_message As Boolean) As Boolean
        Return _IJSDialog.OnJSDialog(browser, originUrl, acceptLang, dialogType, message_text, default_prompt_text, callback, suppress_message)
    End Function

    Protected Overrides Function OnBeforeUnloadDialog(browser As CefBrowser, messageText As String, isReload As Boolean, callback As CefJSDialogCallback) As Boolean
        Return _IJSDialog.OnBeforeUnloadDialog(browser, messageText, isReload, callback)
    End Function

    Protected Overrides Sub OnResetDialogState(browser As CefBrowser)
        _IJSDialog.OnResetDialogState(browser)
    End Sub

    Protected Overrides Sub OnDialogClosed(browser As CefBrowser)
        _IJSDialog.OnDialogClosed(browser)
    End Sub
End Class

''' <summary>
''' Forwards drag entry. The control's Boolean result is returned to the runtime together with the
''' drag data and the allowed operations mask.
''' </summary>
Public Class PlumCEFDragHandler
    Inherits CefDragHandler

    Dim _IDragHandler As IDragHandler

    Public Sub New(ByVal ctl As IDragHandler)
        _IDragHandler = ctl
    End Sub

    Protected Overrides Function OnDragEnter(browser As CefBrowser, dragData As CefDragData, mask As CefDragOperationsMask) As Boolean
        Return _IDragHandler.OnDragEnter(browser, dragData, mask)
    End Function
End Class

''' <summary>
''' Forwards geolocation permission requests and their cancellation, keyed by the runtime's request
''' id.
''' </summary>
Public Class PlumCEFGeolocationHandler
    Inherits CefGeolocationHandler

    Dim _IGeolocation As IGeolocation

    Public Sub New(ByVal ctl As IGeolocation)
        _IGeolocation = ctl
    End Sub

    Protected Overrides Function OnRequestGeolocationPermission(browser As CefBrowser, requestingUrl As String, requestId As Integer, callback As CefGeolocationCallback) As Boolean
        Return _IGeolocation.OnRequestGeolocationPermission(browser, requestingUrl, requestId, callback)
    End Function

    Protected Overrides Sub OnCancelGeolocationPermission(browser As CefBrowser, requestingUrl As String, requestId As Integer)
        _IGeolocation.OnCancelGeolocationPermission(browser, requestingUrl, requestId)
    End Sub
End Class

''' <summary>
''' Browser-process side of the app: its three callbacks go to the control.
''' </summary>
Public Class PlumCEFBrowserProcessHandler
    Inherits CefBrowserProcessHandler

    ''' <summary>
    ''' Set once in the constructor; each of the three overrides below uses it.
    ''' </summary>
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
    ''' <summary>
    ''' Kept only so it can be handed to each handler this factory creates.
    ''' </summary>
    Dim _userControl As PlumCEFBrowser = Nothing

    Public Sub New(ctl As PlumCEFBrowser)
        _userControl = ctl
    End Sub

    ''' <summary>
    ''' Makes a fresh handler for each request, so no body or read position carries over between
    ''' responses. The scheme name, frame and request are not consulted here.
    ''' </summary>
    Protected Overrides Function Create(ByVal browser As CefBrowser, ByVal frame As CefFrame, ByVal schemeName As String, ByVal request As CefRequest) As CefResourceHandler
        Return New CustomSchemeHandler_RES(_userControl, browser)
    End Function
End Class

''' <summary>
''' Serves a plug-in's custom scheme: the plug-in that declares the scheme writes the response.
''' </summary>
Public Class CustomSchemeHandler_User
    Inherits PlumCEFResourceHandler

    ''' <summary>
    ''' The control that produces the body when ProcessRequest runs.
    ''' </summary>
    Dim _userControl As PlumCEFBrowser
    ''' <summary>
    ''' Scheme name passed to the control with every request this handler serves.
    ''' </summary>
    Dim _scheme As String
    ''' <summary>
    ''' The response body as UTF-8 bytes. It is filled by ProcessRequest and then read by the two
    ''' methods after it.
    ''' </summary>
    Dim _by() As Byte
    ''' <summary>
    ''' Read position in _by. GetResponseHeaders sets it to 0, and ReadResponse advances it.
    ''' </summary>
    Dim _bytesDone As Integer

    ''' <summary>
    ''' Keeps only the control and the scheme name. The browser and domain arguments are not stored.
    ''' </summary>
    Public Sub New(ctl As PlumCEFBrowser, browser As CefBrowser, scheme As String, domain As String)
        _userControl = ctl
        _scheme = scheme
    End Sub

    ''' <summary>
    ''' _request and responseMimeType are members not declared in this class. The request is kept in
    ''' the first, and GetResponseHeaders later reads the second.
    ''' </summary>
    Protected Overrides Function ProcessRequest(request As CefRequest, callback As CefCallback) As Boolean
        _request = request
        Dim postData As New Dictionary(Of String, Object)
        Dim query As String = If(request.Url.Contains("?"), request.Url.Substring(request.Url.IndexOf("?"c) + 1), "")
        Dim q As Specialized.NameValueCollection = Web.HttpUtility.ParseQueryString(query)
        ' ParseQueryString files a part with no equals sign, such as "flag" in "a=1&flag", under a
        ' Nothing key, and this loop drops it. A repeated key such as "a=1&a=2" gives the
        ' comma-joined value "1,2".
        For Each k As String In q.AllKeys
            If k IsNot Nothing Then postData(k) = q(k)
        Next
        Dim response As String = ""
        ' Set before the call, so the type remains text/html unless the control changes it.
        responseMimeType = "text/html"
        ' Whatever response holds after this call becomes the body. If it stays empty, the body is
        ' zero bytes long.
        _userControl.processCustomSchemeRequest(_scheme, request.Url, postData, responseMimeType, response)
        ' The byte count can exceed the character count: "é" is one character but two bytes. That
        ' is why the length given to the runtime comes from _by.
        _by = System.Text.Encoding.UTF8.GetBytes(response)
        ' The body is already complete here, so the runtime is told to continue at once, and True
        ' reports the request as handled.
        callback.Continue()
        Return True
    End Function

    ''' <summary>
    ''' The runtime calls this after ProcessRequest, so _by is already filled. responseStatus and
    ''' responseStatusText are members not declared in this class.
    ''' </summary>
    Protected Overrides Sub GetResponseHeaders(response As CefResponse, ByRef responseLength As Long, ByRef redirectUrl As String)
        response.Status = responseStatus
        response.MimeType = responseMimeType
        response.StatusText = responseStatusText
        ' Resets the read position so that ReadResponse starts at the first byte.
        _bytesDone = 0
        ' The exact byte length tells the runtime how much body to expect.
        responseLength = _by.Length
        redirectUrl = ""
    End Sub

    Protected Overrides Function ReadResponse(response As IO.Stream, bytesToRead As Integer, ByRef bytesRead As Integer, callback As CefCallback) As Boolean
        ' Clamps the request to the bytes left. With a 10-byte body and requests of 4, the reads
        ' give 4, 4, 2 and then 0.
        bytesToRead = Math.Min(bytesToRead, _by.Length - _bytesDone)
        response.Write(_by, _bytesDone, bytesToRead)
        _bytesDone += bytesToRead
        bytesRead = bytesToRead
        ' Returning False once nothing is left ends the response. An empty body ends on the first
        ' call.
        Return bytesRead > 0
    End Function
End Class

''' <summary>
''' Lookups shared by the scheme handlers.
''' </summary>
Public Module PlumCEFGlobals

    ''' <summary>
    ''' Maps browser identifiers to their hosting controls. An identifier has at most one entry, so
    ''' registering it twice keeps only the latest control.
    ''' </summary>
    Private _browsers As New Dictionary(Of Integer, PlumCEFBrowser)

    Friend Sub registerBrowser(ByVal browserID As Integer, ByVal ctl As PlumCEFBrowser)
        _browsers(browserID) = ctl
    End Sub

    Friend Sub unregisterBrowser(ByVal browserID As Integer)
        ' Removing an identifier that is not present does nothing, because Dictionary.Remove then
        ' just returns False.
        _browsers.Remove(browserID)
    End Sub

    ''' <summary>
    ''' The control that hosts the browser with this identifier, or Nothing.
    ''' </summary>
    Public Function getUserControlByBrowserID(ByVal browserID As Integer) As PlumCEFBrowser
        Dim ctl As PlumCEFBrowser = Nothing
        ' TryGetValue leaves ctl as Nothing when the identifier is unknown, which makes Nothing
        ' the result.
        _browsers.TryGetValue(browserID, ctl)
        Return ctl
    End Function

    ''' <summary>
    ''' The MIME type for the extension of the url's path; text/html when it has none that is known.
    ''' </summary>
    Public Function getMimeType(ByVal url As String) As String
        Dim path As String = Split(Split(url, "?")(0), "#")(0)
        ' Lowering lets ".CSS" match ".css" and so give text/css. A path with no extension yields
        ' an empty string and falls to Case Else.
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

    ''' <summary>
    ''' Returns a new array holding the stream's content, sized by the stream's reported Length.
    ''' </summary>
    Public Function GetStreamAsByteArray(stream As System.IO.Stream) As Byte()

        ' Requires a stream that reports Length. Lengths above Integer.MaxValue make
        ' Convert.ToInt32 throw OverflowException.
        Dim streamLength As Integer = Convert.ToInt32(stream.Length)
        ' A VB array bound is the last index, so streamLength - 1 gives exactly streamLength
        ' bytes. An empty stream gives New Byte(-1), an empty array.
        Dim fileData As Byte() = New Byte(streamLength - 1) {}
        ' Read the file into a byte array
        stream.Read(fileData, 0, streamLength)
        ' The caller's stream is closed here and cannot be reused afterwards.
        stream.Close()
        ' Returns the array filled by the single Read call above.
        Return fileData
    End Function

End Module
