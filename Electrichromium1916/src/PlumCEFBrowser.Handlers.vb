Imports System.Drawing.Imaging
Imports System.Text.RegularExpressions
Imports ElectricPlum.CEFWrapper

''' <summary>
''' The control's start-up and shutdown, the calls a host makes, and the runtime's callbacks. Each
''' callback raises its event and answers the runtime with what the handlers decided, else the
''' default.
''' </summary>
Partial Public Class PlumCEFBrowser

    ''' <summary>
    ''' How the runtime's embedded files are laid out next to the program.
    ''' </summary>
    Public Enum extractEmbeddedDependenciesRules
        ''' <summary>
        ''' The value handed to OnExtractEmbeddedDependencies before any handler changes it.
        ''' </summary>
        useLocalPassive = 0
        useLocalAlwaysOverWriteIfExists = 1
    End Enum

    ''' <summary>
    ''' Holds the last address that OnAddressChange reported after the blank start page had loaded.
    ''' The url property returns it.
    ''' </summary>
    Private _url As String = ""

    ''' <summary>
    ''' The controls of this process that use the runtime: it starts with the first and shuts down
    ''' with the last.
    ''' </summary>
    Private Shared _runtimeUsers As Integer

#Region "Start-up and shutdown"

    ''' <summary>
    ''' Start-up order matters here. The extraction rule and the runtime settings come first, then
    ''' the runtime is started by the first control only. Plug-ins are discovered before the schemes
    ''' are registered, because registerSchemeHandlers reads _dicPlugins. The browser is created
    ''' last, on the blank start page.
    ''' </summary>
    Protected Overrides Sub OnHandleCreated(e As EventArgs)
        MyBase.OnHandleCreated(e)
        ' A host that recreates the window while the start-up runs comes back here: it runs once.
        If DesignMode OrElse _jsCallQueue IsNot Nothing Then Return

        ' A non-Nothing _jsCallQueue is what the guard above reads as start-up already done.
        _jsCallQueue = New Dictionary(Of String, String)
        _jss = New Web.Script.Serialization.JavaScriptSerializer()

        Dim extractRule As extractEmbeddedDependenciesRules = extractEmbeddedDependenciesRules.useLocalPassive
        RaiseEvent OnExtractEmbeddedDependencies(extractRule)

        Dim settings As New CefSettings
        settings.MultiThreadedMessageLoop = True
        ' The sandbox is switched off unless useSecuritySandbox was set before the handle was
        ' created.
        settings.NoSandbox = Not _useSecuritySandbox
        RaiseEvent GetRuntimeSettings(settings)
        ' These values are read back after the handlers may have changed them.
        _singleProcessMode = settings.SingleProcess
        _multiThreadedMessageLoop = settings.MultiThreadedMessageLoop

        ' Only the first control initializes the runtime, with an app handler built on that
        ' control. Later controls share that runtime, and this counter is decremented again in
        ' Dispose.
        If _runtimeUsers = 0 Then CefRuntime.Initialize(settings, New PlumCEFAppHandler(Me))
        _runtimeUsers += 1
        discoverPlugins()
        registerSchemeHandlers()

        _cefclient = New PlumCEFClient(Me)
        _cefwindowInfo = New CefWindowInfo
        ' Places the browser's window inside this control, covering its client area.
        _cefwindowInfo.SetAsChild(Handle, ClientRectangle)
        _cefBrowserSettings = New CefBrowserSettings
        RaiseEvent GetBrowserSettings(_cefBrowserSettings)
        ' The browser starts on ABOUT_BLANK. Navigate holds requests back until OnLoadEnd sees
        ' that page finish.
        CefBrowserHost.CreateBrowser(_cefwindowInfo, _cefclient, _cefBrowserSettings, ABOUT_BLANK)
    End Sub

    ''' <summary>
    ''' Registers the schemes once. res, ha and chrome share one factory, and xhr has its own. Each
    ''' plug-in scheme gets a CustomSchemeFactory_USER. When two plug-ins declare the same prefix,
    ''' _pluginSchemes keeps the later CustomScheme.
    ''' </summary>
    Private Sub registerSchemeHandlers()
        If _registeredSchemeHandlers Then Return
        _RESSchemeFactory = New CustomSchemeFactory_RES(Me)
        _XHRSchemeFactory = New CustomSchemeFactory_XHR()
        CefRuntime.RegisterSchemeHandlerFactory("res", "", _RESSchemeFactory)
        CefRuntime.RegisterSchemeHandlerFactory("ha", "", _RESSchemeFactory)
        CefRuntime.RegisterSchemeHandlerFactory("chrome", "", _RESSchemeFactory)
        CefRuntime.RegisterSchemeHandlerFactory("xhr", "", _XHRSchemeFactory)

        _UserCustomSchemeFactories = New List(Of CustomSchemeFactory_USER)
        For Each plg As IElectricPlumExtension In _dicPlugins.Values
            For Each cs As CustomScheme In plg.getCustomSchemes()
                Dim f As New CustomSchemeFactory_USER(Me, cs.uriPrefix, cs.domain)
                _UserCustomSchemeFactories.Add(f)
                _pluginSchemes(cs.uriPrefix) = cs
                CefRuntime.RegisterSchemeHandlerFactory(cs.uriPrefix, If(cs.domain, ""), f)
            Next
        Next
        _registeredSchemeHandlers = True
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        ' The shutdown runs once, and only for a control whose start-up created the client.
        ' Plug-ins and the V8 handler close down before the browser is force-closed. The last
        ' control to go shuts the runtime down.
        If disposing AndAlso _cefclient IsNot Nothing AndAlso Not _didShutdown Then
            _didShutdown = True
            closeDownPlugins()
            If _v8Handler IsNot Nothing Then _v8Handler.closeDown()
            If _cefBrowserHost IsNot Nothing Then _cefBrowserHost.CloseBrowser(True)
            _runtimeUsers -= 1
            If _runtimeUsers = 0 Then CefRuntime.Shutdown()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Protected Overrides Sub OnResize(e As EventArgs)
        MyBase.OnResize(e)
        ' Keeps the browser's window matched to the control's new size.
        RefreshWindowDimensions()
    End Sub

#End Region

#Region "Host calls"

    ''' <summary>
    ''' The setter navigates, while the getter returns the last reported address. Right after a set,
    ''' the getter still gives the old address until OnAddressChange reports the new one.
    ''' </summary>
    Public Property url As String
        Get
            Return _url
        End Get
        Set(value As String)
            Navigate(value)
        End Set
    End Property

    ''' <summary>
    ''' A request made before the blank start page has loaded waits for it.
    ''' </summary>
    Public Sub Navigate(ByVal url As String) Implements IExtensionAPI.navigate
        ' Only the latest early request survives: a second call before the blank page loads
        ' replaces the first.
        If Not _aboutBlankLoaded Then
            _pendingNaviRequestURL = url
            Return
        End If
        _cefBrowser.GetMainFrame().LoadUrl(url)
    End Sub

    Public Sub GoBack()
        If _cefBrowser IsNot Nothing Then _cefBrowser.GoBack()
    End Sub

    Public Sub GoForward()
        If _cefBrowser IsNot Nothing Then _cefBrowser.GoForward()
    End Sub

    ''' <summary>
    ''' Gives "" until OnAfterCreated has stored the browser.
    ''' </summary>
    Public Function getBrowserID() As String
        If _cefBrowser Is Nothing Then Return ""
        Return _cefBrowser.Identifier.ToString()
    End Function

    ''' <summary>
    ''' Read by OnLoadEnd on each later page load, so a change takes effect at the next load.
    ''' </summary>
    Public Property shrinkToFit As Boolean
        Get
            Return _shrinkToFit
        End Get
        Set(value As Boolean)
            _shrinkToFit = value
        End Set
    End Property

    Public Property zoomLevel As Double
        Get
            Return _zoomLevel
        End Get
        Set(value As Double)
            _zoomLevel = value
            ' Before the browser host exists, the value waits in _zoomLevelPending, and
            ' OnAfterCreated applies it only when it is nonzero. OnLoadEnd also reapplies
            ' _zoomLevel when shrinkToFit is set and the page fits.
            If _cefBrowserHost Is Nothing Then
                _zoomLevelPending = value
            Else
                _cefBrowserHost.SetZoomLevel(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only read in OnBeforeCommandLineProcessing, so a change has effect only if it comes before
    ''' that callback runs.
    ''' </summary>
    Public Property simulateTouchEvents As Boolean
        Get
            Return _simulateTouchEvents
        End Get
        Set(value As Boolean)
            _simulateTouchEvents = value
        End Set
    End Property

    ''' <summary>
    ''' Only read in OnHandleCreated, so a change after the handle exists does not reach the runtime
    ''' already started.
    ''' </summary>
    Public Property useSecuritySandbox As Boolean
        Get
            Return _useSecuritySandbox
        End Get
        Set(value As Boolean)
            _useSecuritySandbox = value
        End Set
    End Property

    ''' <summary>
    ''' Fits the browser's window to the control.
    ''' </summary>
    Public Sub RefreshWindowDimensions()
        ' The handle is zero until OnAfterCreated. Control.FromHandle gives Nothing for a window
        ' that is not a Windows Forms control, and then nothing is resized.
        If _cefBrowserWindowHandle = IntPtr.Zero Then Return
        Dim view As Control = Control.FromHandle(_cefBrowserWindowHandle)
        If view IsNot Nothing Then view.Bounds = ClientRectangle
    End Sub

    ''' <summary>
    ''' Runs the script in the page's main frame, through the render process.
    ''' </summary>
    Public Sub executeJavaScriptAsync(ByVal code As String) Implements IExtensionAPI.executeJavaScript
        If _cefBrowser Is Nothing Then Return
        ' The render process receives an "execjs" message with an empty name and the code. No
        ' result comes back.
        Dim m As CefProcessMessage = CefProcessMessage.Create("execjs")
        m.Arguments.SetString(0, "")
        m.Arguments.SetString(1, code)
        _cefBrowser.SendProcessMessage(CefProcessId.Renderer, m)
    End Sub

    ''' <summary>
    ''' Evaluates the expression in the page and waits up to five seconds for its JSON text.
    ''' </summary>
    Public Function executeJavaScriptWithResult(ByVal code As String) As String
        If _cefBrowser Is Nothing Then Return ""
        ' The GUID names this call's result so that answers to overlapping calls don't mix.
        ' DoEvents keeps messages flowing so that OnRenderProcessMessageReceived can store the
        ' answer. Other events can also run during the wait. On timeout the caller gets "", and an
        ' answer that is read is removed from the queue.
        Dim retValName As String = Guid.NewGuid.ToString
        Dim m As CefProcessMessage = CefProcessMessage.Create("exJS")
        m.Arguments.SetString(0, retValName)
        m.Arguments.SetString(1, code)
        m.Arguments.SetInt(2, 0)
        _cefBrowser.SendProcessMessage(CefProcessId.Renderer, m)

        Dim t As Integer = Environment.TickCount
        Do Until _jsCallQueue.ContainsKey(retValName) OrElse Environment.TickCount - t > 5000
            Application.DoEvents()
        Loop
        Dim r As String = ""
        If _jsCallQueue.TryGetValue(retValName, r) Then _jsCallQueue.Remove(retValName)
        Return r
    End Function

    Public Function stringify(ByVal o As Object) As Object Implements IExtensionAPI.stringify
        Return _jss.Serialize(o)
    End Function

    Public Sub setHTML(ByVal id As String, ByVal html As String) Implements IExtensionAPI.setHTML
        ' The id and the html are both serialized as JavaScript string literals, so quotes and
        ' line breaks are escaped. Example: the id a"b becomes "a\"b".
        executeJavaScriptAsync("document.getElementById(" & _jss.Serialize(id) & ").innerHTML = " & _jss.Serialize(html) & ";")
    End Sub

    Public Function getRenderWindowHandle() As Integer Implements IExtensionAPI.getRenderWindowHandle
        Return renderWindowHandle.ToInt32()
    End Function

    Private Function getPageSource() As String
        _sourceVisitor = New GetPageSource
        ' Returns whatever the visitor holds once GetSource returns.
        _cefBrowser.GetMainFrame().GetSource(_sourceVisitor)
        Return _sourceVisitor.pageSource
    End Function

    ''' <summary>
    ''' Shows the current page's source in a window of its own.
    ''' </summary>
    Public Sub viewSource()
        If _cefBrowser Is Nothing Then Return
        Dim f As New Form With {.Text = "Source - " & _url, .Width = 800, .Height = 600}
        f.Controls.Add(New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .WordWrap = False, .Dock = DockStyle.Fill, .Text = getPageSource()})
        f.Show()
    End Sub

    ''' <summary>
    ''' Writes a PNG of the browser area as the screen shows it; a thumbnail is a quarter of its size.
    ''' </summary>
    Public Sub saveScreenShot(ByVal fileName As String, ByVal thumbnail As Boolean)
        ' Max(1, ...) keeps the bitmap valid for a zero-sized control. CopyFromScreen takes
        ' whatever is on screen at that spot, including any overlapping windows. Integer division
        ' sizes the thumbnail: 801×601 gives 200×150.
        Using bmp As New Bitmap(Math.Max(1, Width), Math.Max(1, Height))
            Using g As Graphics = Graphics.FromImage(bmp)
                g.CopyFromScreen(PointToScreen(Point.Empty), Point.Empty, bmp.Size)
            End Using
            If thumbnail Then
                Using t As New Bitmap(bmp, Math.Max(1, bmp.Width \ 4), Math.Max(1, bmp.Height \ 4))
                    t.Save(fileName, ImageFormat.Png)
                End Using
            Else
                bmp.Save(fileName, ImageFormat.Png)
            End If
        End Using
    End Sub

    Public Sub showDevTools(ByVal caption As String, ByVal parent As IntPtr)
        ' Point.Empty asks for no element to be inspected. showDevToolsInspectElement passes the
        ' point to inspect.
        openDevTools(caption, parent, Point.Empty)
    End Sub

    Public Sub showDevToolsInspectElement(ByVal caption As String, ByVal parent As IntPtr, ByVal x As Integer, ByVal y As Integer)
        openDevTools(caption, parent, New Point(x, y))
    End Sub

    Private Sub openDevTools(ByVal caption As String, ByVal parent As IntPtr, ByVal inspectElementAt As Point)
        If _cefBrowserHost Is Nothing Then Return
        _devToolsWindowInfo = New CefWindowInfo
        _devToolsWindowInfo.SetAsPopup(parent, caption)
        _devToolsClient = New PlumCEFClient(Me, True)
        _devToolsClientSettings = New CefBrowserSettings
        ' The window info, client and settings are kept in fields for as long as the DevTools
        ' window is open.
        _cefBrowserHost.ShowDevTools(_devToolsWindowInfo, _devToolsClient, _devToolsClientSettings, inspectElementAt)
    End Sub

    ''' <summary>
    ''' Searching the same text again moves to the next match.
    ''' </summary>
    Public Sub find(ByVal text As String)
        If _cefBrowserHost Is Nothing Then Return
        ' Searches forward without matching case. findNext is True only when the same text is
        ' searched again while a search is active. Example: find("a") starts a search, find("a")
        ' moves to the next match, and find("b") starts over.
        _cefBrowserHost.Find(0, text, True, False, _findingActive AndAlso text = _currentFindText)
        _findingActive = True
        _currentFindText = text
    End Sub

    Public Sub stopFinding()
        ' The host is only told to stop when a search is active. The local state is reset either
        ' way.
        If _cefBrowserHost IsNot Nothing AndAlso _findingActive Then _cefBrowserHost.StopFinding(True)
        _findingActive = False
        _currentFindText = ""
    End Sub

    Public Sub callHost(ByVal method As String, ByVal argsIn As Dictionary(Of String, Object), ByVal argsOut As Dictionary(Of String, Object)) Implements ICallHostCode.callHost
        ' A plug-in takes the call when its objectName prefixes the method. Example: "calc.add"
        ' with objectName "calc" invokes "add". Each result entry overwrites the argsOut key of
        ' the same name. When a plug-in answers, neither the event nor _nativeCodeHandler runs.
        Dim plg As IElectricPlumExtension = getPluginForMethod(method)
        If plg IsNot Nothing Then
            Dim result As Dictionary(Of String, Object) = plg.invoke(method.Substring(plg.objectName.Length + 1), argsIn)
            If result IsNot Nothing Then
                For Each kvp As KeyValuePair(Of String, Object) In result
                    argsOut(kvp.Key) = kvp.Value
                Next
            End If
            Return
        End If
        RaiseEvent OnCallNativeCode(method, argsIn, argsOut)
        If _nativeCodeHandler IsNot Nothing Then _nativeCodeHandler.callNativeCode(method, argsIn, argsOut)
    End Sub

    Public Sub callHostJSON(ByVal method As String, ByVal argsIn As String, ByRef argsOut As String) Implements ICallHostCode.callHostJSON
        ' JSON calls skip the plug-ins and go only to the OnCallNativeCodeJSON event.
        RaiseEvent OnCallNativeCodeJSON(method, argsIn, argsOut)
    End Sub

#End Region

#Region "App and browser process"

    Public Function GetResourceBundleHandler() As CefResourceBundleHandler Implements ICefAppHandler.GetResourceBundleHandler
        ' Nothing leaves resource bundle lookups to the runtime.
        Return Nothing
    End Function

    Public Sub OnRegisterCustomSchemes(registrar As CefSchemeRegistrar) Implements ICefAppHandler.OnRegisterCustomSchemes
        RaiseEvent OnRegisterSchemHandlers(registrar)
    End Sub

    Public Sub OnBeforeCommandLineProcessing(processType As String, commandLine As CefCommandLine) Implements ICefAppHandler.OnBeforeCommandLineProcessing
        ' The switch is appended before the event, so handlers see it and can act on the command
        ' line after it.
        If _simulateTouchEvents Then commandLine.AppendSwitch("touch-events", "enabled")
        RaiseEvent OnCEFBeforeCommandLineProcessing(processType, commandLine)
    End Sub

    Public Sub OnContextInitialized() Implements IBroserProcessHandler.OnContextInitialized
        RaiseEvent OnCEFContextInitialized()
    End Sub

    Public Sub OnBeforeChildProcessLaunch(commandLine As CefCommandLine) Implements IBroserProcessHandler.OnBeforeChildProcessLaunch
        RaiseEvent OnCEFBeforeChildProcessLaunch(commandLine)
    End Sub

    Public Sub OnRenderProcessThreadCreated(extraInfo As CefListValue) Implements IBroserProcessHandler.OnRenderProcessThreadCreated
    End Sub

#End Region

#Region "Life span"

    ''' <summary>
    ''' Stores the browser, its host and its window handle. registerBrowser maps the identifier to
    ''' this control, which is the mapping getUserControlByBrowserID uses in the scheme handlers. A
    ''' zoom set before creation is applied here.
    ''' </summary>
    Private Sub OnAfterCreated(browser As CefBrowser) Implements ILifeSpanHandler.OnAfterCreated
        _cefBrowser = browser
        _cefBrowserHost = browser.GetHost()
        _cefBrowserWindowHandle = _cefBrowserHost.GetWindowHandle()
        renderWindowHandle = _cefBrowserWindowHandle
        registerBrowser(browser.Identifier, Me)
        If _zoomLevelPending <> 0 Then _cefBrowserHost.SetZoomLevel(_zoomLevelPending)
        _onAfterCreatedFired = True
        RaiseEvent OnCEFAfterCreated(browser)
    End Sub

    Private Function DoClose(browser As CefBrowser) As Boolean Implements ILifeSpanHandler.DoClose
        ' False lets the runtime go on with its normal close.
        Return False
    End Function

    Private Sub OnBeforeClose(browser As CefBrowser) Implements ILifeSpanHandler.OnBeforeClose
        ' After this, lookups by this browser's identifier stop finding the control.
        unregisterBrowser(browser.Identifier)
        RaiseEvent OnCEFBeforeClose(browser)
    End Sub

    Private Function OnBeforePopup(browser As CefBrowser, frame As CefFrame, targetUrl As String, targetFrameName As String, popupFeatures As CefPopupFeatures, windowInfo As CefWindowInfo, ByRef client As CefClient, settings As CefBrowserSettings, ByRef noJavascriptAccess As Boolean) As Boolean Implements ILifeSpanHandler.OnBeforePopup
        Dim cancel As Boolean = False
        ' cancel starts False and is returned, so a handler that sets it to True blocks the popup.
        RaiseEvent OnCEFBeforePopup(browser, frame, targetUrl, targetFrameName, cancel)
        Return cancel
    End Function

    Private Function RunModal(browser As CefBrowser) As Boolean Implements ILifeSpanHandler.RunModal
        ' False leaves modal handling to the runtime.
        Return False
    End Function

    Private Sub devToolsShown() Implements ILifeSpanHandler.devToolsShown
        ' Set when DevTools opens. devToolsClosed clears it again.
        _devToolsMode = True
    End Sub

    Private Sub devToolsClosed() Implements ILifeSpanHandler.devToolsClosed
        _devToolsMode = False
        RaiseEvent DevToolsClose()
    End Sub

#End Region

#Region "Load and display"

    Public Sub OnLoadingStateChange(browser As CefBrowser, isLoading As Boolean, canGoBack As Boolean, canGoForward As Boolean) Implements ILoadHandler.OnLoadingStateChange
        ' Also kept in _loadingDoc, so the control knows whether a page is still loading.
        _loadingDoc = isLoading
        RaiseEvent OnCEFLoadingStateChange(browser, isLoading, canGoBack, canGoForward)
    End Sub

    Public Sub OnLoadStart(browser As CefBrowser, frame As CefFrame) Implements ILoadHandler.OnLoadStart
        ' Cleared so that the next OnLoadEnd raises OnDomContentLoaded again.
        _firedOnDomContentLoaded = False
        RaiseEvent OnCEFLoadStart(browser, frame)
    End Sub

    ''' <summary>
    ''' After a page loads: the blank start page releases a waiting request; any other page gets
    ''' the user styles, is fitted when shrinkToFit is set, and says whether it asks for full screen.
    ''' </summary>
    Public Sub OnLoadEnd(browser As CefBrowser, frame As CefFrame, httpStatusCode As Integer) Implements ILoadHandler.OnLoadEnd
        ' The first finished ABOUT_BLANK loads the request that waited for it. It raises no
        ' events, adds no styles and does no full-screen check.
        If Not _aboutBlankLoaded AndAlso frame.Url = ABOUT_BLANK Then
            _aboutBlankLoaded = True
            If Not String.IsNullOrEmpty(_pendingNaviRequestURL) Then frame.LoadUrl(_pendingNaviRequestURL)
            _pendingNaviRequestURL = ""
            Return
        End If
        ' Counts every load end after the blank start page.
        _framesLoaded += 1

        If Not String.IsNullOrEmpty(userStyles) Then
            ' The user styles go into a new style element at the end of the head. Serializing them
            ' makes them a safe JavaScript string literal.
            executeJavaScriptAsync("(function(){var s = document.createElement('style'); s.innerHTML = " & _jss.Serialize(userStyles) & "; document.head.appendChild(s);})();")
        End If

        If _shrinkToFit AndAlso Not _skipShrink Then
            ' Blocks until the width arrives or the wait times out. Val("") is 0, so a missing
            ' answer lands in the Else branch. Example: Width 800 with a 1000-wide document gives
            ' scale 0.8 and a zoom level of ln 0.8 / ln 1.2 ≈ -1.22, since 1.2^-1.22 ≈ 0.8.
            _documentWidth = CInt(Val(executeJavaScriptWithResult("document.documentElement.scrollWidth")))
            If _documentWidth > Width Then
                _currentScale = Width / _documentWidth
                _cefBrowserHost.SetZoomLevel(Math.Log(_currentScale) / Math.Log(1.2))
            Else
                _cefBrowserHost.SetZoomLevel(_zoomLevel)
            End If
        End If

        ' When several frames finish after one load start, only the first of them raises this
        ' event.
        If Not _firedOnDomContentLoaded Then
            _firedOnDomContentLoaded = True
            RaiseEvent OnDomContentLoaded(browser)
        End If
        RaiseEvent OnCEFLoadEnd(browser, frame, httpStatusCode)

        pageRequestedFullScreen = False
        ' Example: <meta name="mobile-web-app-capable" content="yes"> matches both patterns. The
        ' attributes can appear in either order, and the quote around yes is optional.
        For Each meta As Match In Regex.Matches(getPageSource(), "<meta[^>]*>", RegexOptions.IgnoreCase)
            If Regex.IsMatch(meta.Value, "mobile-web-app-capable", RegexOptions.IgnoreCase) AndAlso Regex.IsMatch(meta.Value, "content\s*=\s*[""']?yes", RegexOptions.IgnoreCase) Then pageRequestedFullScreen = True
        Next
        If pageRequestedFullScreen Then
            RaiseEvent PageRequestsFullScreen()
        Else
            RaiseEvent PageDoesNOTRequestFullScreen()
        End If
    End Sub

    Public Sub OnLoadError(browser As CefBrowser, frame As CefFrame, errorCode As CefErrorCode, errorText As String, failedUrl As String) Implements ILoadHandler.OnLoadError
        ' Forwarded without change, so the control takes no action of its own on a failed load.
        RaiseEvent OnCEFLoadError(browser, frame, errorCode, errorText, failedUrl)
    End Sub

    Public Function OnConsoleMessage(browser As CefBrowser, message As String, source As String, line As Integer) As Boolean Implements IDisplayHandler.OnConsoleMessage
        ' handled starts False, and a handler's True is returned to the runtime.
        Dim handled As Boolean = False
        RaiseEvent OnCEFConsoleMessage(browser, message, source, line, handled)
        Return handled
    End Function

    Public Sub OnStatusMessage(browser As CefBrowser, value As String) Implements IDisplayHandler.OnStatusMessage
        RaiseEvent OnCEFStatusMessage(browser, value)
    End Sub

    Public Sub OnTitleChange(browser As CefBrowser, title As String) Implements IDisplayHandler.OnTitleChange
        RaiseEvent OnCEFTitleChange(browser, title)
    End Sub

    ''' <summary>
    ''' The blank page the browser starts on is the control's own: the host is not told of it.
    ''' </summary>
    Public Sub OnAddressChange(browser As CefBrowser, frame As CefFrame, url As String) Implements IDisplayHandler.OnAddressChange
        ' The blank start page's own address change leaves _url as it is.
        If Not _aboutBlankLoaded Then Return
        _url = url
        RaiseEvent OnCEFAddressChange(browser, frame, url)
    End Sub

    Public Function OnTooltip(browser As CefBrowser, text As String) As Boolean Implements IDisplayHandler.OnTooltip
        ' handled starts False and is returned as the result.
        Dim handled As Boolean = False
        RaiseEvent OnCEFTooltip(browser, text, handled)
        Return handled
    End Function

#End Region

#Region "Requests"

    ''' <summary>
    ''' A host that handles GetCEFAuthCredentials answers the callback itself; otherwise frmAuth
    ''' asks the user, and an empty user name cancels.
    ''' </summary>
    Public Function GetAuthCredentials(browser As CefBrowser, frame As CefFrame, isProxy As Boolean, host As String, port As Integer, realm As String, scheme As String, callback As CefAuthCallback) As Boolean Implements IRequestHandler.GetAuthCredentials
        Dim handled As Boolean = False
        RaiseEvent GetCEFAuthCredentials(browser, isProxy, host, port, realm, scheme, callback, handled)
        ' True tells the runtime that the handler has taken over the callback.
        If handled Then Return True

        Using f As New frmAuth
            f.lblMessage.Text = host & ":" & port & " asks for a user name and password." & vbCrLf & "The server says: " & realm
            f.ShowDialog()
            ' An empty user name cancels. Either way the function returns True, because the
            ' callback has been answered here.
            If String.IsNullOrEmpty(f.user) Then
                callback.Cancel()
            Else
                callback.Continue(f.user, f.password)
            End If
        End Using
        Return True
    End Function

    Public Function OnBeforeResourceLoad(browser As CefBrowser, frame As CefFrame, request As CefRequest) As CefReturnValue Implements IRequestHandler.OnBeforeResourceLoad
        ' Starts at Continue, so the request proceeds unless a handler changes returnValue.
        Dim returnValue As CefReturnValue = CefReturnValue.Continue
        RaiseEvent OnCefBeforeResourceLoad(browser, frame, request, returnValue)
        Return returnValue
    End Function

    Public Function GetResourceHandler(browser As CefBrowser, frame As CefFrame, request As CefRequest) As CefResourceHandler Implements IRequestHandler.GetResourceHandler
        ' Nothing gives no handler here, while the registered scheme factories still serve res,
        ' ha, chrome, xhr and the plug-in schemes.
        Return Nothing
    End Function

    Public Function OnBeforeBrowse(browser As CefBrowser, frame As CefFrame, request As CefRequest, isRedirect As Boolean) As Boolean Implements IRequestHandler.OnBeforeBrowse
        ' cancel starts False, and a handler's True stops the navigation.
        Dim cancel As Boolean = False
        RaiseEvent OnCEFBeforeBrowse(browser, frame, request, isRedirect, cancel)
        Return cancel
    End Function

    Public Function OnCertificateError(certError As CefErrorCode, requestUrl As String, callback As CefRequestCallback) As Boolean Implements IRequestHandler.OnCertificateError
        ' False does not handle certificate errors here and leaves the callback untouched.
        Return False
    End Function

    Public Sub OnRenderProcessTerminated(browser As CefBrowser, status As CefTerminationStatus) Implements IRequestHandler.OnRenderProcessTerminated
    End Sub

    ''' <summary>
    ''' allowOSExecution is passed back exactly as the runtime supplied it.
    ''' </summary>
    Public Sub OnProtocolExecution(browser As CefBrowser, url As String, ByRef allowOSExecution As Boolean) Implements IRequestHandler.OnProtocolExecution
    End Sub

    Public Function OnBeforePluginLoad(browser As CefBrowser, url As String, policyUrl As String, info As CefWebPluginInfo) As Boolean Implements IRequestHandler.OnBeforePluginLoad
        Dim block As Boolean = False
        ' block starts False, and a handler's True blocks the plug-in.
        RaiseEvent OnCEFBeforePluginLoad(browser, url, policyUrl, info, block)
        Return block
    End Function

    Public Sub OnResourceRedirect(browser As CefBrowser, frame As CefFrame, oldUrl As String, ByRef newUrl As String) Implements IRequestHandler.OnResourceRedirect
    End Sub

    Public Function OnQuotaRequest(browser As CefBrowser, originUrl As String, newSize As Long, callback As CefRequestCallback) As Boolean Implements IRequestHandler.OnQuotaRequest
        ' False does not answer quota requests here.
        Return False
    End Function

    ''' <summary>
    ''' The agent every request carries: userAgent, unless a handler of OnGetUserAgent changes it.
    ''' </summary>
    Public Function getUserAgent() As String Implements IRequestHandler.getUserAgent
        ' A handler of OnGetUserAgent can replace this starting value through its ByRef argument.
        Dim ua As String = userAgent
        RaiseEvent OnGetUserAgent(ua)
        Return ua
    End Function

#End Region

#Region "Render process"

    ''' <summary>
    ''' Gives each new page the electricPlum object, whose DOMClick reports clicks to the host.
    ''' </summary>
    Public Sub OnContextCreated(browser As CefBrowser, frame As CefFrame, context As CefV8Context) Implements IRenderProcessHandler.OnContextCreated
        ' One V8 handler serves every context. Enter and Exit bracket the value creation so the
        ' new values belong to this context. browserID is whatever getBrowserID gives at this
        ' moment, which is "" before a browser has been stored.
        If _v8Handler Is Nothing Then _v8Handler = New PlumCEFV8Handler(Me)
        context.Enter()
        _epObj = CefV8Value.CreateObject()
        _marshalFunction = CefV8Value.CreateFunction("DOMClick", _v8Handler)
        _epObj.SetValue("DOMClick", _marshalFunction)
        _browserIDValue = CefV8Value.CreateString(getBrowserID())
        _epObj.SetValue("browserID", _browserIDValue)
        context.GetGlobal().SetValue("electricPlum", _epObj)
        context.Exit()
        RaiseEvent OnCEFV8ContextCreated(browser, frame, context)
    End Sub

    Public Function GetLoadHandler() As CefLoadHandler Implements IRenderProcessHandler.GetLoadHandler
        ' Nothing leaves the render process without a load handler of its own.
        Return Nothing
    End Function

    Public Sub OnBrowserDestroyed(browser As CefBrowser) Implements IRenderProcessHandler.OnBrowserDestroyed
    End Sub

    Public Sub OnRenderThreadCreated(extraInfo As CefListValue) Implements IRenderProcessHandler.OnRenderThreadCreated
    End Sub

    Public Sub OnContextReleased(browser As CefBrowser, frame As CefFrame, context As CefV8Context) Implements IRenderProcessHandler.OnContextReleased
        ' Forwarded without change. The control keeps no state for the released context.
        RaiseEvent OnCEFV8ContextReleased(browser, frame, context)
    End Sub

    Public Function OnProcessMessageReceived(browser As CefBrowser, sourceProcess As CefProcessId, message As CefProcessMessage) As Boolean Implements IRenderProcessHandler.OnProcessMessageReceived
        Dim handled As Boolean = False
        ' handled starts False, and its final value is what the runtime receives.
        RaiseEvent OnCEFProcessMessageReceived(browser, sourceProcess, message, handled)
        Return handled
    End Function

    Public Sub OnUncaughtException(browser As CefBrowser, frame As CefFrame, context As CefV8Context, exception As CefV8Exception, stackTrace As CefV8StackTrace) Implements IRenderProcessHandler.OnUncaughtException
    End Sub

    Public Sub OnFocusedNodeChanged(browser As CefBrowser, frame As CefFrame, node As CefDomNode) Implements IRenderProcessHandler.OnFocusedNodeChanged
        ' Forwarded without change to OnCEFFocusedNodeChanged.
        RaiseEvent OnCEFFocusedNodeChanged(browser, frame, node)
    End Sub

    Public Sub OnWebKitInitialized() Implements IRenderProcessHandler.OnWebKitInitialized
        ' Script extensions are registered before the general WebKit-initialized event is raised.
        RaiseEvent OnRegisterJavaScriptExtensions()
        RaiseEvent OnCEFWebKitInitialized()
    End Sub

    Public Sub OnBrowserCreated(browser As CefBrowser) Implements IRenderProcessHandler.OnBrowserCreated
    End Sub

    Public Function OnBeforeNavigation(browser As CefBrowser, frame As CefFrame, request As CefRequest, navigation_type As CefNavigationType, isRedirect As Boolean) As Boolean Implements IRenderProcessHandler.OnBeforeNavigation
        ' cancel starts False, and a handler's True cancels the navigation.
        Dim cancel As Boolean = False
        RaiseEvent OnCEFBeforeNavigation(browser, frame, request, navigation_type, isRedirect, cancel)
        Return cancel
    End Function

    ''' <summary>
    ''' The browser side of the render process's messages: an "exJS_RetVal" lands in _jsCallQueue
    ''' under the caller's name.
    ''' </summary>
    Public Function OnRenderProcessMessageReceived(browser As CefBrowser, sourceProcess As CefProcessId, message As CefProcessMessage) As Boolean Implements IPlumCefClient.OnRenderProcessMessageReceived
        ' Stores the result under the GUID name that executeJavaScriptWithResult is polling for.
        ' Returns True for every message.
        If message.Name = "exJS_RetVal" Then _jsCallQueue(message.Arguments.GetString(0)) = message.Arguments.GetString(1)
        RaiseEvent OnCEFRenderProcessMessageReceived(browser, sourceProcess, message)
        Return True
    End Function

    Public Function Execute(name As String, obj As CefV8Value, arguments As CefV8Value(), ByRef returnValue As CefV8Value, ByRef exception As String) As Boolean Implements IPlumCefV8Handler.Execute
        If name = "DOMClick" Then
            Dim a(3) As String
            ' Copies at most four arguments as strings. With no arguments the loop does not run.
            ' Example: DOMClick(url, id) leaves name and elementHTML as Nothing.
            For i As Integer = 0 To Math.Min(3, arguments.Length - 1)
                a(i) = arguments(i).GetStringValue()
            Next
            ' The host's event runs first, then each plug-in gets the same four values.
            RaiseEvent OnDOMClick(a(0), a(1), a(2), a(3))
            For Each plg As IElectricPlumExtension In _dicPlugins.Values
                plg.DOMClick(a(0), a(1), a(2), a(3))
            Next
            Return True
        End If
        ' False leaves any other function name unhandled.
        Return False
    End Function

#End Region

#Region "Keyboard, focus, menus, dialogs, downloads, drag and geolocation"

    Public Function OnPreKeyEvent(browser As CefBrowser, keyEvent As CefKeyEvent, os_event As IntPtr, ByRef isKeyboardShortcut As Boolean) As Boolean Implements IKeyboardHandler.OnPreKeyEvent
        ' handled starts False. isKeyboardShortcut goes back to the runtime through its ByRef.
        Dim handled As Boolean = False
        RaiseEvent OnCEFPreKeyEvent(browser, keyEvent, os_event, isKeyboardShortcut, handled)
        Return handled
    End Function

    Public Function OnKeyEvent(browser As CefBrowser, keyEvent As CefKeyEvent, osEvent As IntPtr) As Boolean Implements IKeyboardHandler.OnKeyEvent
        ' handled starts False and becomes the callback's result.
        Dim handled As Boolean = False
        RaiseEvent OnCEFKeyEvent(browser, keyEvent, osEvent, handled)
        Return handled
    End Function

    Public Sub OnTakeFocus(browser As CefBrowser, nextFocus As Boolean) Implements IFocusHandler.OnTakeFocus
        ' Forwarded without change, so the control moves no focus itself.
        RaiseEvent OnCEFTakeFocus(browser, nextFocus)
    End Sub

    Public Sub OnGotFocus(browser As CefBrowser) Implements IFocusHandler.OnGotFocus
        RaiseEvent OnCEFGotFocus(browser)
    End Sub

    Public Function OnSetFocus(browser As CefBrowser, source As CefFocusSource) As Boolean Implements IFocusHandler.OnSetFocus
        ' cancel starts False, and a handler's True cancels the focus change.
        Dim cancel As Boolean = False
        RaiseEvent OnCEFSetFocus(browser, source, cancel)
        Return cancel
    End Function

    Private Function OnContextMenuCommand(browser As CefBrowser, frame As CefFrame, state As CefContextMenuParams, commandId As Integer, eventFlags As CefEventFlags) As Boolean Implements IContextMenuHandler.OnContextMenuCommand
        Dim handled As Boolean = False
        ' handled starts False, and its final value is what the runtime receives.
        RaiseEvent OnCEFContextMenuCommand(browser, frame, state, commandId, eventFlags, handled)
        Return handled
    End Function

    Private Sub OnBeforeContextMenu(browser As CefBrowser, frame As CefFrame, state As CefContextMenuParams, model As CefMenuModel) Implements IContextMenuHandler.OnBeforeContextMenu
        ' Handlers get the live menu model, so items they add or remove appear in the menu.
        RaiseEvent OnCEFBeforeContextMenu(browser, frame, state, model)
    End Sub

    Private Sub OnContextMenuDismissed(browser As CefBrowser, frame As CefFrame) Implements IContextMenuHandler.OnContextMenuDismissed
        RaiseEvent OnCEFContextMenuDismissed(browser, frame)
    End Sub

    Private Sub OnBeforeDownload(browser As CefBrowser, downloadItem As CefDownloadItem, suggestedName As String, callback As CefBeforeDownloadCallback) Implements IDownloadHandler.OnBeforeDownload
        ' The download callback is forwarded, so only a handler can act on it.
        RaiseEvent OnCEFBeforeDownload(browser, downloadItem, suggestedName, callback)
    End Sub

    Private Sub OnDownloadUpdated(browser As CefBrowser, downloadItem As CefDownloadItem, callback As CefDownloadItemCallback) Implements IDownloadHandler.OnDownloadUpdated
        RaiseEvent OnCEFDownloadUpdated(browser, downloadItem, callback)
        ' The completion event follows the update event whenever the item reports that it is
        ' complete.
        If downloadItem.IsComplete Then RaiseEvent OnCEFDownloadComplete(browser, downloadItem)
    End Sub

    Public Function OnFileDialog(browser As CefBrowser, mode As CefFileDialogMode, title As String, defaultFilePath As String, acceptFilters As String, selectedAcceptFilter As String, callback As CefFileDialogCallback) As Boolean Implements IDialogHandler.OnFileDialog
        Dim handled As Boolean = False
        ' handled starts False. A handler that sets it to True owns the dialog callback.
        RaiseEvent OnCEFFileDialog(browser, mode, title, defaultFilePath, acceptFilters, selectedAcceptFilter, callback, handled)
        Return handled
    End Function

    Public Function OnBeforeUnloadDialog(browser As CefBrowser, messageText As String, isReload As Boolean, callback As CefJSDialogCallback) As Boolean Implements IJSDialog.OnBeforeUnloadDialog
        Dim handled As Boolean = False
        ' handled starts False. A handler that sets it to True answers the callback itself.
        RaiseEvent OnCEFBeforeUnloadDialog(browser, messageText, isReload, callback, handled)
        Return handled
    End Function

    Public Sub OnDialogClosed(browser As CefBrowser) Implements IJSDialog.OnDialogClosed
        RaiseEvent OnCEFDialogClosed(browser)
    End Sub

    Public Function OnJSDialog(browser As CefBrowser, originUrl As String, acceptLang As String, dialogType As CefJSDialogType, message_text As String, default_prompt_text As String, callback As CefJSDialogCallback, ByRef suppress_message As Boolean) As Boolean Implements IJSDialog.OnJSDialog
        Dim handled As Boolean = False
        ' acceptLang is not passed on. suppress_message goes to handlers by reference and back to
        ' the runtime.
        RaiseEvent OnCEFJSDialog(browser, originUrl, dialogType, message_text, default_prompt_text, callback, suppress_message, handled)
        Return handled
    End Function

    Public Sub OnResetDialogState(browser As CefBrowser) Implements IJSDialog.OnResetDialogState
        ' Forwarded without change to OnCEFResetDialogState.
        RaiseEvent OnCEFResetDialogState(browser)
    End Sub

    Public Function OnDragEnter(browser As CefBrowser, dragData As CefDragData, mask As CefDragOperationsMask) As Boolean Implements IDragHandler.OnDragEnter
        ' False leaves every drag to the runtime's default handling.
        Return False
    End Function

    Public Sub OnCancelGeolocationPermission(browser As CefBrowser, requesting_url As String, request_id As Integer) Implements IGeolocation.OnCancelGeolocationPermission
    End Sub

    Public Function OnRequestGeolocationPermission(browser As CefBrowser, requestingUrl As String, requestId As Integer, callback As CefGeolocationCallback) As Boolean Implements IGeolocation.OnRequestGeolocationPermission
        ' False does not handle the permission request here and leaves the callback untouched.
        Return False
    End Function

#End Region

End Class
