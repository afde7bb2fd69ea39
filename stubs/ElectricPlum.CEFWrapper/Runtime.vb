' Plain stand-in for ElectricPlum.CEFWrapper (see Types.vb): the runtime, its browsers and frames.
' Pages are fetched for real (registered schemes through their factories, file:// from disk,
' http:// over the network) and their inline scripts run in Jint, one engine per frame, with no DOM.
' What the user does in a browser's window (keys, focus, right-click) goes to the client's handlers.
Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions
Imports System.Threading
Imports System.Windows.Forms

Public NotInheritable Class CefRuntime
    Friend Shared App As CefApp
    Private Shared ReadOnly _factories As New List(Of Tuple(Of String, String, CefSchemeHandlerFactory))

    Private Sub New()
    End Sub

    ''' <summary>
    ''' The settings are never read here, while CEF applies them when it starts. Every handler named
    ''' here runs in turn before this returns.
    ''' </summary>
    Public Shared Sub Initialize(settings As CefSettings, app As CefApp)
        CefRuntime.App = app
        app.OnBeforeCommandLineProcessing("", New CefCommandLine)
        app.OnRegisterCustomSchemes(New CefSchemeRegistrar)
        Dim extraInfo As New CefListValue
        Dim bph As CefBrowserProcessHandler = app.GetBrowserProcessHandler()
        If bph IsNot Nothing Then
            bph.OnContextInitialized()
            bph.OnRenderProcessThreadCreated(extraInfo)
        End If
        Dim rph As CefRenderProcessHandler = app.GetRenderProcessHandler()
        If rph IsNot Nothing Then
            rph.OnRenderThreadCreated(extraInfo)
            rph.OnWebKitInitialized()
        End If
    End Sub

    Public Shared Sub RegisterSchemeHandlerFactory(schemeName As String, domainName As String, factory As CefSchemeHandlerFactory)
        _factories.RemoveAll(Function(f) f.Item1 = schemeName.ToLower() AndAlso f.Item2 = domainName.ToLower())
        _factories.Add(Tuple.Create(schemeName.ToLower(), domainName.ToLower(), factory))
    End Sub

    Public Shared Sub Shutdown()
        _factories.Clear()
        App = Nothing
    End Sub

    Friend Shared Function FindFactory(uri As Uri) As CefSchemeHandlerFactory
        For Each f In _factories
            If f.Item1 = uri.Scheme.ToLower() AndAlso (f.Item2 = "" OrElse f.Item2 = uri.Host.ToLower()) Then Return f.Item3
        Next
        Return Nothing
    End Function
End Class

Public Class CefBrowser
    Private Shared _lastId As Integer
    Friend ReadOnly Client As CefClient
    Friend ReadOnly App As CefApp
    Friend ReadOnly Sync As SynchronizationContext
    Friend ReadOnly History As New List(Of String)
    Friend HistoryIndex As Integer = -1
    Private ReadOnly _host As CefBrowserHost
    Private ReadOnly _frame As CefFrame

    Friend Sub New(client As CefClient)
        _lastId += 1
        Identifier = _lastId
        Me.Client = client
        App = CefRuntime.App
        Sync = SynchronizationContext.Current
        _host = New CefBrowserHost(Me)
        _frame = New CefFrame(Me)
    End Sub

    Public ReadOnly Property Identifier As Integer
    Public Property IsLoading As Boolean

    Public ReadOnly Property CanGoBack As Boolean
        Get
            Return HistoryIndex > 0
        End Get
    End Property

    Public ReadOnly Property CanGoForward As Boolean
        Get
            Return HistoryIndex < History.Count - 1
        End Get
    End Property

    Public Function GetHost() As CefBrowserHost
        Return _host
    End Function

    Public Function GetMainFrame() As CefFrame
        Return _frame
    End Function

    Public Sub GoBack()
        If CanGoBack Then _frame.Navigate(History(HistoryIndex - 1), -1)
    End Sub

    Public Sub GoForward()
        If CanGoForward Then _frame.Navigate(History(HistoryIndex + 1), 1)
    End Sub

    Friend Sub Reload()
        If HistoryIndex >= 0 Then _frame.Navigate(History(HistoryIndex), 0)
    End Sub

    ''' <summary>Both processes live in this one: a message goes straight to the other side's handler.</summary>
    Public Function SendProcessMessage(target As CefProcessId, message As CefProcessMessage) As Boolean
        If target = CefProcessId.Renderer Then
            Dim rph As CefRenderProcessHandler = If(App Is Nothing, Nothing, App.GetRenderProcessHandler())
            Return rph IsNot Nothing AndAlso rph.OnProcessMessageReceived(Me, CefProcessId.Browser, message)
        End If
        Return Client.OnProcessMessageReceived(Me, CefProcessId.Renderer, message)
    End Function

    ''' <summary>Runs the work on the thread that created the browser, after the caller returns.</summary>
    Friend Sub Post(work As Action)
        If Sync Is Nothing Then
            work()
        Else
            Sync.Post(Sub(state) work(), Nothing)
        End If
    End Sub
End Class

Public Class CefBrowserHost
    Private ReadOnly _browser As CefBrowser
    Friend View As Control
    Private _devTools As CefBrowser
    Private _zoomLevel As Double
    Private _closed As Boolean

    Friend Sub New(browser As CefBrowser)
        _browser = browser
    End Sub

    ''' <summary>Creates the browser's window (a child of the parent, or a window of its own) and announces it.</summary>
    Public Shared Sub CreateBrowser(windowInfo As CefWindowInfo, client As CefClient, settings As CefBrowserSettings, Optional url As String = "")
        ' OnAfterCreated and OnBrowserCreated run before this call returns, and the settings are
        ' not read. In CEF, creating a browser is asynchronous, so those callbacks come after the
        ' call.
        Open(windowInfo, client, url)
    End Sub

    Private Shared Function Open(windowInfo As CefWindowInfo, client As CefClient, url As String) As CefBrowser
        Dim b As New CefBrowser(client)
        Dim host As CefBrowserHost = b.GetHost()
        If windowInfo.IsPopup Then
            Dim f As New Form With {.Text = windowInfo.WindowName, .ShowInTaskbar = True}
            AddHandler f.FormClosed, Sub() host.CloseBrowser(True)
            host.View = f
            f.Show(Control.FromHandle(windowInfo.ParentHandle))
        Else
            host.View = New BrowserView(b) With {.Bounds = windowInfo.Bounds}
            Dim parent As Control = Control.FromHandle(windowInfo.ParentHandle)
            If parent IsNot Nothing Then parent.Controls.Add(host.View)
        End If
        Dim ls As CefLifeSpanHandler = client.GetLifeSpanHandler()
        If ls IsNot Nothing Then ls.OnAfterCreated(b)
        Dim rph As CefRenderProcessHandler = If(b.App Is Nothing, Nothing, b.App.GetRenderProcessHandler())
        If rph IsNot Nothing Then rph.OnBrowserCreated(b)
        If url <> "" Then b.GetMainFrame().LoadUrl(url)
        Return b
    End Function

    Public Function GetWindowHandle() As IntPtr
        Return If(View Is Nothing, IntPtr.Zero, View.Handle)
    End Function

    Public Sub CloseBrowser(forceClose As Boolean)
        If _closed Then Return
        _closed = True
        CloseDevTools()
        Dim ls As CefLifeSpanHandler = _browser.Client.GetLifeSpanHandler()
        If ls IsNot Nothing Then
            ls.DoClose(_browser)
            ls.OnBeforeClose(_browser)
        End If
        Dim rph As CefRenderProcessHandler = If(_browser.App Is Nothing, Nothing, _browser.App.GetRenderProcessHandler())
        If rph IsNot Nothing Then rph.OnBrowserDestroyed(_browser)
        If View IsNot Nothing AndAlso Not View.IsDisposed Then
            If TypeOf View Is Form Then DirectCast(View, Form).Close() Else View.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Only the level is stored, and nothing on screen changes. CEF zooms the page to the level
    ''' given.
    ''' </summary>
    Public Sub SetZoomLevel(level As Double)
        _zoomLevel = level
    End Sub

    Public Function GetZoomLevel() As Double
        Return _zoomLevel
    End Function

    ''' <summary>One tools window per browser; asking again brings the open one forward.</summary>
    Public Sub ShowDevTools(windowInfo As CefWindowInfo, client As CefClient, settings As CefBrowserSettings, inspectElementAt As Drawing.Point)
        ' inspectElementAt is ignored, and the window opened loads no tools page. CEF opens its
        ' developer tools there and inspects the element at that point.
        If _devTools IsNot Nothing Then
            _devTools.GetHost().View.BringToFront()
            Return
        End If
        windowInfo.IsPopup = True
        _devTools = Open(windowInfo, client, "")
        AddHandler _devTools.GetHost().View.Disposed, Sub() _devTools = Nothing
    End Sub

    Public Sub CloseDevTools()
        If _devTools IsNot Nothing Then _devTools.GetHost().CloseBrowser(True)
    End Sub

    Public Sub Find(identifier As Integer, searchText As String, forward As Boolean, matchCase As Boolean, findNext As Boolean)
        ' Only the text is kept: no page is searched and no match is highlighted, unlike CEF,
        ' which runs the search.
        FindText = searchText
    End Sub

    Public Sub StopFinding(clearSelection As Boolean)
        FindText = ""
    End Sub

    Friend Property FindText As String = ""
End Class

Public Class CefFrame
    Private ReadOnly _browser As CefBrowser
    Private _context As CefV8Context
    Private _source As String = ""

    Friend Sub New(browser As CefBrowser)
        _browser = browser
        _context = New CefV8Context()
    End Sub

    Public Property Url As String = ""

    ''' <summary>Pages load no sub-frames here: a browser's only frame is its main frame.</summary>
    Public ReadOnly Property IsMain As Boolean
        Get
            Return _browser.GetMainFrame() Is Me
        End Get
    End Property

    Public ReadOnly Property V8Context As CefV8Context
        Get
            Return _context
        End Get
    End Property

    Public Sub LoadUrl(url As String)
        Navigate(url, Nothing)
    End Sub

    ''' <summary>Runs the script in the frame's engine; a script error is dropped, as a page error would be.</summary>
    Public Sub ExecuteJavaScript(code As String, scriptUrl As String, startLine As Integer)
        ' scriptUrl and startLine are ignored. CEF uses them when it reports an error in the
        ' script.
        _context.Run(code)
    End Sub

    Public Sub GetSource(visitor As CefStringVisitor)
        visitor.Visit(_source)
    End Sub

    ''' <summary>move: Nothing for a new entry, else the move through the history (-1 back, 1 forward).</summary>
    Friend Sub Navigate(url As String, move As Integer?)
        _browser.Post(Sub() Load(url, move))
    End Sub

    Private Sub Load(url As String, move As Integer?)
        Dim b As CefBrowser = _browser
        Dim rh As CefRequestHandler = b.Client.GetRequestHandler()
        Dim lh As CefLoadHandler = b.Client.GetLoadHandler()
        Dim dh As CefDisplayHandler = b.Client.GetDisplayHandler()
        Dim rph As CefRenderProcessHandler = If(b.App Is Nothing, Nothing, b.App.GetRenderProcessHandler())
        Dim request As New CefRequest(url)

        If rh IsNot Nothing AndAlso rh.OnBeforeBrowse(b, Me, request, False) Then Return
        If rph IsNot Nothing AndAlso rph.OnBeforeNavigation(b, Me, request, CefNavigationType.Other, False) Then Return

        b.IsLoading = True
        If lh IsNot Nothing Then lh.OnLoadingStateChange(b, True, b.CanGoBack, b.CanGoForward)

        Dim status As Integer = 200
        Dim text As String
        Try
            text = Fetch(request, rh, status)
        Catch ex As CefLoadException
            b.IsLoading = False
            If lh IsNot Nothing Then
                lh.OnLoadError(b, Me, ex.Code, ex.Message, url)
                lh.OnLoadingStateChange(b, False, b.CanGoBack, b.CanGoForward)
            End If
            Return
        End Try

        If move.HasValue Then
            b.HistoryIndex += move.Value
        ElseIf b.HistoryIndex >= 0 AndAlso b.History(b.HistoryIndex) = url Then
            ' the address the current entry holds, loaded again, replaces that entry
        Else
            If b.HistoryIndex < b.History.Count - 1 Then b.History.RemoveRange(b.HistoryIndex + 1, b.History.Count - b.HistoryIndex - 1)
            b.History.Add(url)
            b.HistoryIndex = b.History.Count - 1
        End If
        Me.Url = url
        _source = text

        If lh IsNot Nothing Then lh.OnLoadStart(b, Me)
        If dh IsNot Nothing Then dh.OnAddressChange(b, Me, url)

        If rph IsNot Nothing Then rph.OnContextReleased(b, Me, _context)
        _context = New CefV8Context()
        For Each type As CefJSDialogType In {CefJSDialogType.Alert, CefJSDialogType.Confirm, CefJSDialogType.Prompt}
            Dim dialogType As CefJSDialogType = type
            _context.Engine.SetValue(dialogType.ToString().ToLower(), New Func(Of String, String, Object)(Function(message, defaultText) Dialog(dialogType, message, defaultText)))
        Next
        If rph IsNot Nothing Then rph.OnContextCreated(b, Me, _context)
        For Each m As Match In Regex.Matches(text, "<script(?![^>]*\ssrc=)[^>]*>(.*?)</script>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            _context.Run(m.Groups(1).Value)
        Next

        Dim t As Match = Regex.Match(text, "<title[^>]*>(.*?)</title>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        If dh IsNot Nothing Then dh.OnTitleChange(b, If(t.Success, Web.HttpUtility.HtmlDecode(t.Groups(1).Value.Trim()), url))
        b.IsLoading = False
        If lh IsNot Nothing Then
            lh.OnLoadEnd(b, Me, status)
            lh.OnLoadingStateChange(b, False, b.CanGoBack, b.CanGoForward)
        End If
    End Sub

    ''' <summary>
    ''' A page's alert, confirm or prompt: the client's handler answers through the callback; unhandled,
    ''' suppressed or unanswered, the dialog is dismissed.
    ''' </summary>
    Private Function Dialog(type As CefJSDialogType, message As String, defaultText As String) As Object
        Dim jh As CefJSDialogHandler = _browser.Client.GetJSDialogHandler()
        Dim callback As New CefJSDialogCallback
        Dim suppress As Boolean = False
        ' The callback's answer is read as soon as OnJSDialog returns, so an answer given later is
        ' lost. CEF lets the callback be run afterwards. A dialog the handler does not take is
        ' dismissed here, where CEF would show its own default dialog.
        If jh Is Nothing OrElse Not jh.OnJSDialog(_browser, Url, "", type, If(message, ""), If(defaultText, ""), callback, suppress) OrElse suppress Then callback.Success = False
        Select Case type
            Case CefJSDialogType.Confirm : Return callback.Success
            Case CefJSDialogType.Prompt : Return If(callback.Success, callback.UserInput, Nothing)
        End Select
        Return Nothing
    End Function

    ''' <summary>Asks the request handler, then reads the resource: a registered scheme, a file or an http(s) page.</summary>
    Private Function Fetch(request As CefRequest, rh As CefRequestHandler, ByRef status As Integer) As String
        Dim uri As Uri = Nothing
        If request.Url = "about:blank" Then Return ""
        If Not Uri.TryCreate(request.Url, UriKind.Absolute, uri) Then Throw New CefLoadException(CefErrorCode.Failed, "ERR_INVALID_URL")
        If rh IsNot Nothing AndAlso rh.OnBeforeResourceLoad(_browser, Me, request, New CefRequestCallback) = CefReturnValue.Cancel Then
            Throw New CefLoadException(CefErrorCode.Aborted, "ERR_ABORTED")
        End If

        Dim handler As CefResourceHandler = If(rh Is Nothing, Nothing, rh.GetResourceHandler(_browser, Me, request))
        If handler Is Nothing Then
            Dim factory As CefSchemeHandlerFactory = CefRuntime.FindFactory(uri)
            If factory IsNot Nothing Then handler = factory.Create(_browser, Me, uri.Scheme, request)
        End If
        If handler IsNot Nothing Then Return ReadHandler(handler, request, status)

        Select Case uri.Scheme.ToLower()
            Case "file"
                If Not File.Exists(uri.LocalPath) Then Throw New CefLoadException(CefErrorCode.FileNotFound, "ERR_FILE_NOT_FOUND")
                Return File.ReadAllText(uri.LocalPath)
            Case "http", "https"
                Return ReadHttp(request, rh, status, Nothing)
        End Select
        Throw New CefLoadException(CefErrorCode.UnknownUrlScheme, "ERR_UNKNOWN_URL_SCHEME")
    End Function

    Private Function ReadHandler(handler As CefResourceHandler, request As CefRequest, ByRef status As Integer) As String
        Dim callback As New CefCallback
        Try
            ' The headers are asked for as soon as ProcessRequest returns True. CEF waits until
            ' the handler continues the callback.
            If Not handler.ProcessRequest(request, callback) OrElse callback.Cancelled Then Throw New CefLoadException(CefErrorCode.Aborted, "ERR_ABORTED")
            Dim response As New CefResponse
            Dim length As Long = -1
            Dim redirectUrl As String = ""
            ' responseLength and redirectUrl are not read. The body is read until the handler
            ' stops, and a redirect the handler asks for is not followed, as CEF would follow it.
            handler.GetResponseHeaders(response, length, redirectUrl)
            status = response.Status
            Using ms As New MemoryStream
                ' Reads into a buffer of a fixed size until the handler returns False (or gives nothing).
                Do
                    Dim bytesRead As Integer = 0
                    If Not handler.ReadResponse(ms, 65536, bytesRead, callback) OrElse bytesRead <= 0 Then Exit Do
                Loop
                Return Text.Encoding.UTF8.GetString(ms.ToArray())
            End Using
        Catch ex As CefLoadException
            Throw
        Catch ex As Exception
            handler.Cancel()
            Throw New CefLoadException(CefErrorCode.Failed, "ERR_FAILED")
        End Try
    End Function

    ''' <summary>A real request carrying the request's headers; a 401 asks the request handler for credentials.</summary>
    Private Function ReadHttp(request As CefRequest, rh As CefRequestHandler, ByRef status As Integer, auth As CefAuthCallback) As String
        Dim wr As HttpWebRequest = CType(WebRequest.Create(request.Url), HttpWebRequest)
        wr.Method = request.Method
        Dim headers = request.GetHeaderMap()
        For Each key As String In headers.AllKeys
            Select Case key.ToLower()
                Case "user-agent" : wr.UserAgent = headers(key)
                Case "accept" : wr.Accept = headers(key)
                Case "referer" : wr.Referer = headers(key)
                Case Else : wr.Headers(key) = headers(key)
            End Select
        Next
        If auth IsNot Nothing Then wr.Headers("Authorization") = "Basic " & Convert.ToBase64String(Text.Encoding.UTF8.GetBytes(auth.UserName & ":" & auth.Password))
        Dim resp As HttpWebResponse
        Try
            resp = CType(wr.GetResponse(), HttpWebResponse)
        Catch ex As WebException When ex.Response IsNot Nothing
            resp = CType(ex.Response, HttpWebResponse)
        Catch ex As WebException
            If ex.Status = WebExceptionStatus.NameResolutionFailure Then Throw New CefLoadException(CefErrorCode.NameNotResolved, "ERR_NAME_NOT_RESOLVED")
            Throw New CefLoadException(CefErrorCode.ConnectionRefused, "ERR_CONNECTION_REFUSED")
        End Try
        Using resp
            status = CInt(resp.StatusCode)
            Dim challenge As String = resp.Headers("WWW-Authenticate")
            If status = 401 AndAlso auth Is Nothing AndAlso rh IsNot Nothing AndAlso challenge IsNot Nothing Then
                Dim uri As New Uri(request.Url)
                Dim realm As Match = Regex.Match(challenge, "realm=""([^""]*)""", RegexOptions.IgnoreCase)
                Dim callback As New CefAuthCallback
                If rh.GetAuthCredentials(_browser, Me, False, uri.Host, uri.Port, realm.Groups(1).Value, challenge.Split(" "c)(0).ToLower(), callback) AndAlso callback.Answered Then
                    Return ReadHttp(request, rh, status, callback)
                End If
            End If
            Dim disposition As String = resp.Headers("Content-Disposition")
            If disposition IsNot Nothing AndAlso disposition.Trim().StartsWith("attachment", StringComparison.OrdinalIgnoreCase) Then
                Download(resp, disposition)
                Throw New CefLoadException(CefErrorCode.Aborted, "ERR_ABORTED")
            End If
            Using r As New StreamReader(resp.GetResponseStream())
                Return r.ReadToEnd()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' A response that is an attachment goes to the download handler, which says where it is written
    ''' (blank: the suggested name in the temporary folder); each piece written is reported.
    ''' </summary>
    Private Sub Download(resp As HttpWebResponse, disposition As String)
        Dim dh As CefDownloadHandler = _browser.Client.GetDownloadHandler()
        If dh Is Nothing Then Return
        Dim name As Match = Regex.Match(disposition, "filename\s*=\s*""?([^"";]+)", RegexOptions.IgnoreCase)
        Dim suggested As String = If(name.Success, Path.GetFileName(name.Groups(1).Value.Trim()), Path.GetFileName(resp.ResponseUri.LocalPath))
        Dim item As New CefDownloadItem
        Dim before As New CefBeforeDownloadCallback
        dh.OnBeforeDownload(_browser, item, suggested, before)
        If before.Path Is Nothing Then Return
        Dim target As String = If(before.Path = "", Path.Combine(Path.GetTempPath(), suggested), before.Path)
        Dim callback As New CefDownloadItemCallback
        Using input As Stream = resp.GetResponseStream(), output As New FileStream(target, FileMode.Create)
            Dim buffer(65535) As Byte
            Dim n As Integer = input.Read(buffer, 0, buffer.Length)
            Do While n > 0
                output.Write(buffer, 0, n)
                item.ReceivedBytes += n
                dh.OnDownloadUpdated(_browser, item, callback)
                n = input.Read(buffer, 0, buffer.Length)
            Loop
        End Using
        item.IsComplete = True
        dh.OnDownloadUpdated(_browser, item, callback)
    End Sub
End Class

''' <summary>
''' A browser's window: a key pressed in it goes to the keyboard handler as its raw key-down and
''' then its key-up (each to OnPreKeyEvent, then OnKeyEvent when not handled; the page has no
''' element that takes focus, so Tab leaves it), focus to the focus handler, and a right-click to
''' the context menu handler with the runtime's menu.
''' </summary>
Friend Class BrowserView
    Inherits Control

    Private Const MENU_ID_BACK As Integer = 100
    Private Const MENU_ID_FORWARD As Integer = 101
    Private Const MENU_ID_RELOAD As Integer = 102
    Private ReadOnly _browser As CefBrowser
    Friend ShownMenu As ContextMenuStrip

    Friend Sub New(browser As CefBrowser)
        _browser = browser
        BackColor = Drawing.Color.White
    End Sub

    Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
        Return True
    End Function

    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        e.Handled = True
        If SendKeyEvent(e, CefKeyEventType.RawKeyDown) Then Return
        Dim fh As CefFocusHandler = _browser.Client.GetFocusHandler()
        If e.KeyCode = Keys.Tab AndAlso fh IsNot Nothing Then fh.OnTakeFocus(_browser, Not e.Shift)
    End Sub

    Protected Overrides Sub OnKeyUp(e As KeyEventArgs)
        MyBase.OnKeyUp(e)
        e.Handled = True
        SendKeyEvent(e, CefKeyEventType.KeyUp)
    End Sub

    ''' <summary>Whether the keyboard handler took the key.</summary>
    Private Function SendKeyEvent(e As KeyEventArgs, type As CefKeyEventType) As Boolean
        Dim kh As CefKeyboardHandler = _browser.Client.GetKeyboardHandler()
        Dim ev As New CefKeyEvent With {.EventType = type, .WindowsKeyCode = CInt(e.KeyCode), .Modifiers = If(e.Shift, CefEventFlags.ShiftDown, 0) Or If(e.Control, CefEventFlags.ControlDown, 0) Or If(e.Alt, CefEventFlags.AltDown, 0)}
        Dim isKeyboardShortcut As Boolean = False
        Return kh IsNot Nothing AndAlso (kh.OnPreKeyEvent(_browser, ev, IntPtr.Zero, isKeyboardShortcut) OrElse kh.OnKeyEvent(_browser, ev, IntPtr.Zero))
    End Function

    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        Focus()
    End Sub

    Protected Overrides Sub OnGotFocus(e As EventArgs)
        MyBase.OnGotFocus(e)
        Dim fh As CefFocusHandler = _browser.Client.GetFocusHandler()
        If fh IsNot Nothing AndAlso Not fh.OnSetFocus(_browser, CefFocusSource.System) Then fh.OnGotFocus(_browser)
    End Sub

    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        If e.Button <> MouseButtons.Right Then Return
        Dim cmh As CefContextMenuHandler = _browser.Client.GetContextMenuHandler()
        Dim frame As CefFrame = _browser.GetMainFrame()
        Dim state As New CefContextMenuParams(e.X, e.Y)
        Dim model As New CefMenuModel
        model.Items.Add(New KeyValuePair(Of Integer, String)(MENU_ID_BACK, "Back"))
        model.Items.Add(New KeyValuePair(Of Integer, String)(MENU_ID_FORWARD, "Forward"))
        model.Items.Add(New KeyValuePair(Of Integer, String)(MENU_ID_RELOAD, "Reload"))
        If cmh IsNot Nothing Then cmh.OnBeforeContextMenu(_browser, frame, state, model)
        If model.Count = 0 Then Return
        Dim menu As New ContextMenuStrip
        ShownMenu = menu
        For Each item As KeyValuePair(Of Integer, String) In model.Items
            Dim id As Integer = item.Key
            menu.Items.Add(item.Value, Nothing, Sub()
                                                    If cmh IsNot Nothing AndAlso cmh.OnContextMenuCommand(_browser, frame, state, id, CefEventFlags.None) Then Return
                                                    Select Case id
                                                        Case MENU_ID_BACK : _browser.GoBack()
                                                        Case MENU_ID_FORWARD : _browser.GoForward()
                                                        Case MENU_ID_RELOAD : _browser.Reload()
                                                    End Select
                                                End Sub)
        Next
        ' the menu closes before its item's Click: the dismissal follows the command
        AddHandler menu.Closed, Sub() BeginInvoke(New MethodInvoker(Sub()
                                                                        ShownMenu = Nothing
                                                                        If cmh IsNot Nothing Then cmh.OnContextMenuDismissed(_browser, frame)
                                                                    End Sub))
        menu.Show(Me, e.Location)
    End Sub
End Class

Friend Class CefLoadException
    Inherits Exception
    Friend ReadOnly Code As CefErrorCode

    Friend Sub New(code As CefErrorCode, text As String)
        MyBase.New(text)
        Me.Code = code
    End Sub
End Class
