' Adapts the CEF wrapper's abstract handler classes to the hosting browser control. Each subclass
' forwards the callbacks it overrides either to an interface the control implements or to the base
' class. The render-process handler looks up the control by browser identifier for per-browser
' callbacks. It also answers the "execjs" and "exJS" process messages itself, and "exJS" sends a
' JSON-encoded script result back to the browser process. The request handler writes the
' configured user agent into each resource request before passing it on. A NativeWindow subclass
' lets the host inspect or cancel window messages and can swallow the destroy messages.
Imports System
Imports System.Collections.Specialized
Imports System.Threading

Imports System.Diagnostics
Imports System.Linq
Imports System.Windows.Forms
Imports System.Web
Imports System.Web.Script.Serialization

Imports ElectricPlum.CEFWrapper


Public Class PlumCEFRenderProcessHandler
    Inherits CefRenderProcessHandler
    ''' <summary>
    ''' Both fields hold the control passed to the constructor. Callbacks that carry no browser
    ''' always go here, and per-browser callbacks fall back to it when no control is found for the
    ''' browser's identifier.
    ''' </summary>
    Dim _IRenderProcessHandler As IRenderProcessHandler = Nothing
    Dim _userControl As PlumCEFBrowser = Nothing


    Public Sub New(ByVal ctl As PlumCEFBrowser)
        _IRenderProcessHandler = ctl
        _userControl = ctl
    End Sub

    ''' <summary>
    ''' One render-process handler serves every browser of the process: a call about a browser goes
    ''' to the control that hosts it.
    ''' </summary>
    Private Function handlerFor(ByVal browser As CefBrowser) As IRenderProcessHandler
        Dim ctl As PlumCEFBrowser = getUserControlByBrowserID(browser.Identifier)
        Return If(ctl Is Nothing, _IRenderProcessHandler, ctl)
    End Function

    ''' <summary>
    ''' OnRenderThreadCreated, OnWebKitInitialized and GetLoadHandler have no browser to look up, so
    ''' they go to the construction control rather than through handlerFor.
    ''' </summary>
    Protected Overrides Sub OnRenderThreadCreated(extraInfo As CefListValue)
        _IRenderProcessHandler.OnRenderThreadCreated(extraInfo)
    End Sub

    Protected Overrides Sub OnWebKitInitialized()
        _IRenderProcessHandler.OnWebKitInitialized()
    End Sub

    Protected Overrides Sub OnBrowserCreated(browser As CefBrowser)
        handlerFor(browser).OnBrowserCreated(browser)
    End Sub

    Protected Overrides Sub OnBrowserDestroyed(browser As CefBrowser)
        handlerFor(browser).OnBrowserDestroyed(browser)
    End Sub

    Protected Overrides Function GetLoadHandler() As CefLoadHandler
        Return _IRenderProcessHandler.GetLoadHandler()
    End Function

    Protected Overrides Function OnBeforeNavigation(browser As CefBrowser, frame As CefFrame, request As CefRequest, navigation_type As CefNavigationType, isRedirect As Boolean) As Boolean
        Return handlerFor(browser).OnBeforeNavigation(browser, frame, request, navigation_type, isRedirect)
    End Function

    Protected Overrides Sub OnContextCreated(browser As CefBrowser, frame As CefFrame, context As CefV8Context)
        handlerFor(browser).OnContextCreated(browser, frame, context)
    End Sub

    Protected Overrides Sub OnContextReleased(browser As CefBrowser, frame As CefFrame, context As CefV8Context)
        handlerFor(browser).OnContextReleased(browser, frame, context)
    End Sub

    ''' <summary>
    ''' Only "exJS" returns here. "execjs", "RemoveDOMHooks", "VisitDOM", any other name, and any
    ''' message whose handling throws fall through to the hosting control's handler, and the
    ''' exception is discarded.
    ''' </summary>
    Protected Overrides Function OnProcessMessageReceived(browser As CefBrowser, sourceProcess As CefProcessId, message As CefProcessMessage) As Boolean

        Try

            Select Case message.Name

                Case "execjs"

                    ' Argument 0 is not read for "execjs"; the script text is always argument 1,
                    ' matching the layout of "exJS".
                    Dim script As String = message.Arguments.GetString(1)

                    browser.GetMainFrame.ExecuteJavaScript(script, "", 0)

                Case "RemoveDOMHooks"

                Case "VisitDOM"


                Case "exJS"

                    ' The global object and the result value must be read inside the main frame's
                    ' V8 context, so Enter comes before GetGlobal and Exit follows the read.
                    browser.GetMainFrame.V8Context.Enter()
                    Dim globalobj As CefV8Value = browser.GetMainFrame.V8Context.GetGlobal()


                    ' Argument 0 names the call and is echoed back unchanged, so the browser
                    ' process can match the reply to its request.
                    Dim retValName As String = message.Arguments.GetString(0)
                    Dim script As String = message.Arguments.GetString(1)

                    ' Clearing the global first means a script that throws leaves an empty string
                    ' rather than the result of an earlier call.
                    browser.GetMainFrame.ExecuteJavaScript("__epRetVal = '';", "", 0)
                    ' JSON.stringify turns the result into text, so it can be read with
                    ' GetStringValue. For example, script = "1+2" leaves __epRetVal as "3".
                    browser.GetMainFrame.ExecuteJavaScript("__epRetVal = JSON.stringify(eval(" & HttpUtility.JavaScriptStringEncode(script, True) & "));", "", 0)

                    ' __epRetVal is a page global, so both scripts and this read share it on the
                    ' main frame; another script writing it in between would change the value
                    ' read.
                    Dim retvalue As CefV8Value = globalobj.GetValue("__epRetVal")
                    Dim returnvalue As String = retvalue.GetStringValue()

                    browser.GetMainFrame.V8Context.Exit()

                    ' The reply carries the call name in argument 0 and the JSON text in argument
                    ' 1, and it goes to the browser process of this browser.
                    Dim exJSRetMessage As CefProcessMessage = CefProcessMessage.Create("exJS_RetVal")
                    Dim drs As CefListValue = exJSRetMessage.Arguments
                    drs.SetString(0, retValName)
                    drs.SetString(1, returnvalue)

                    browser.SendProcessMessage(CefProcessId.Browser, exJSRetMessage)

                    Return True

            End Select
        Catch ex As Exception

        End Try

        Return handlerFor(browser).OnProcessMessageReceived(browser, sourceProcess, message)
    End Function

    Protected Overrides Sub OnUncaughtException(browser As CefBrowser, frame As CefFrame, context As CefV8Context, exception As CefV8Exception, stackTrace As CefV8StackTrace)
        handlerFor(browser).OnUncaughtException(browser, frame, context, exception, stackTrace)
    End Sub

    Protected Overrides Sub OnFocusedNodeChanged(browser As CefBrowser, frame As CefFrame, node As CefDomNode)
        handlerFor(browser).OnFocusedNodeChanged(browser, frame, node)
    End Sub
End Class

''' <summary>
''' Certificate errors, redirects, quota requests, tab opening, plugin crashes, responses and
''' render-view-ready keep the base behaviour; the other overrides delegate to the control's
''' IRequestHandler.
''' </summary>
Public Class PlumCEFRequestHandler
    Inherits CefRequestHandler

    Dim _IRequestHandler As IRequestHandler

    Public Sub New(ByVal ctl As IRequestHandler)
        _IRequestHandler = ctl
    End Sub

    Protected Overrides Function OnBeforeBrowse(browser As CefBrowser, frame As CefFrame, request As CefRequest, isRedirect As Boolean) As Boolean

        Return _IRequestHandler.OnBeforeBrowse(browser, frame, request, isRedirect)

    End Function

    Protected Overrides Function OnCertificateError(browser As CefBrowser, certError As CefErrorCode, requestUrl As String, sslInfo As CefSslInfo, callback As CefRequestCallback) As Boolean
        Return MyBase.OnCertificateError(browser, certError, requestUrl, sslInfo, callback)
    End Function

    Protected Overrides Sub OnRenderProcessTerminated(browser As CefBrowser, status As CefTerminationStatus)
        _IRequestHandler.OnRenderProcessTerminated(browser, status)
    End Sub

    Protected Overrides Sub OnProtocolExecution(browser As CefBrowser, url As String, ByRef allowOSExecution As Boolean)
        _IRequestHandler.OnProtocolExecution(browser, url, allowOSExecution)
    End Sub

    Protected Overrides Function OnBeforePluginLoad(browser As CefBrowser, url As String, policyUrl As String, info As CefWebPluginInfo) As Boolean
        Return _IRequestHandler.OnBeforePluginLoad(browser, url, policyUrl, info)
    End Function

    Protected Overrides Sub OnResourceRedirect(browser As CefBrowser, frame As CefFrame, request As CefRequest, ByRef newUrl As String)
        MyBase.OnResourceRedirect(browser, frame, request, newUrl)
    End Sub

    Protected Overrides Function OnQuotaRequest(browser As CefBrowser, originUrl As String, newSize As Long, callback As CefRequestCallback) As Boolean
        Return MyBase.OnQuotaRequest(browser, originUrl, newSize, callback)
    End Function

    Protected Overrides Function GetAuthCredentials(browser As CefBrowser, frame As CefFrame, isProxy As Boolean, host As String, port As Integer, realm As String, scheme As String, callback As CefAuthCallback) As Boolean
        Return _IRequestHandler.GetAuthCredentials(browser, frame, isProxy, host, port, realm, scheme, callback)
    End Function

    Protected Overrides Function OnOpenUrlFromTab(browser As CefBrowser, frame As CefFrame, targetUrl As String, targetDisposition As CefWindowOpenDisposition, userGesture As Boolean) As Boolean

        Return MyBase.OnOpenUrlFromTab(browser, frame, targetUrl, targetDisposition, userGesture)

    End Function

    Protected Overrides Sub OnPluginCrashed(browser As CefBrowser, pluginPath As String)
        MyBase.OnPluginCrashed(browser, pluginPath)
    End Sub

    Protected Overrides Function OnResourceResponse(browser As CefBrowser, frame As CefFrame, request As CefRequest, response As CefResponse) As Boolean
        Return MyBase.OnResourceResponse(browser, frame, request, response)
    End Function

    Protected Overrides Sub OnRenderViewReady(browser As CefBrowser)
        MyBase.OnRenderViewReady(browser)
    End Sub

    ''' <summary>
    ''' Runs for every resource request; the user agent comes from the control on each call, so a
    ''' change to it applies to the next request.
    ''' </summary>
    Protected Overrides Function OnBeforeResourceLoad(browser As CefBrowser, frame As CefFrame, request As CefRequest, callback As CefRequestCallback) As CefReturnValue

        ' apply custom header settings for all pages :

        Dim newheaderset As New NameValueCollection ' necessary or .net stops it with an exception if we duplicate one during testing
        Dim hvalue As NameValueCollection = request.GetHeaderMap
        Dim userAgent = _IRequestHandler.getUserAgent()
        Dim newheader As Boolean = False

        ' With no header map, a fresh collection is built; it holds only User-Agent, or nothing
        ' when no user agent is set.
        If hvalue Is Nothing Then ' pages with no headers at all, almost never happens (maybe for localhost)
            newheader = True
            ' A Nothing or empty user agent leaves the request's headers as they were.
            If userAgent IsNot Nothing AndAlso userAgent.Length > 0 Then
                newheaderset.Add("User-Agent", userAgent)
            End If
        Else
            If userAgent IsNot Nothing AndAlso userAgent.Length > 0 Then
                ' Setting through the indexer replaces the value, whereas Add would append it. For
                ' example, an existing "Mozilla/5.0" with agent "X" becomes "X" here, but would
                ' read "Mozilla/5.0,X" after Add.
                If hvalue("User-Agent") IsNot Nothing Then
                    hvalue("User-Agent") = userAgent
                Else
                    hvalue.Add("User-Agent", userAgent)
                End If
            End If
        End If

        ' if it's a new original collection set it
        If newheader = True Then
            ' The map is written back in both branches, even when nothing was changed.
            request.SetHeaderMap(newheaderset)
        Else
            ' otherwise set the modified collection on the original request
            request.SetHeaderMap(hvalue)
        End If

        ' The CEF callback is not passed on, so the control's result is returned directly as this
        ' request's outcome.
        Return _IRequestHandler.OnBeforeResourceLoad(browser, frame, request)
    End Function

    Protected Overrides Function GetResourceHandler(browser As CefBrowser, frame As CefFrame, request As CefRequest) As CefResourceHandler

        Return _IRequestHandler.GetResourceHandler(browser, frame, request)

    End Function


End Class

''' <summary>
'''    CefResourceHandler: Class used to intercept resource requests from the
'''    browser. The methods of this class may be called on any thread.
''' </summary>
Public MustInherit Class PlumCEFResourceHandler
    Inherits CefResourceHandler

    Private _completedCustomRequest As Boolean = False

    Protected _jss As New JavaScriptSerializer
    Protected _request As CefRequest

    Private _by As Byte()
    Private _bytesDone As Integer = 0

    ''' <summary>
    ''' Defaults of 200, "OK" and an empty MIME type for subclasses to change before headers are
    ''' produced.
    ''' </summary>
    Protected responseStatus As Integer = 200
    Protected responseMimeType As String = ""
    Protected responseStatusText As String = "OK"


    Protected Overrides Sub Cancel()
    End Sub

    Protected Overrides Function CanGetCookie(cookie As CefCookie) As Boolean
        Return True
    End Function
    Protected Overrides Function CanSetCookie(cookie As CefCookie) As Boolean
        Return True
    End Function
    ''' <summary>
    ''' In CEF, returning False from ProcessRequest cancels the request, so a subclass must override
    ''' this to serve anything.
    ''' </summary>
    Protected Overrides Function ProcessRequest(request As CefRequest, callback As CefCallback) As Boolean

        Return False
    End Function
    Protected Overrides Sub GetResponseHeaders(response As CefResponse, ByRef responseLength As Long, ByRef redirectUrl As String)

    End Sub
    Protected Overrides Function ReadResponse(response As IO.Stream, bytesToRead As Integer, ByRef bytesRead As Integer, callback As CefCallback) As Boolean
        Return True
    End Function

End Class

Public Class PlumCEFAppHandler
    Inherits CefApp
    Dim _renderProcessHandler As PlumCEFRenderProcessHandler = Nothing
    Dim _browserProcessHandler As PlumCEFBrowserProcessHandler = Nothing
    Dim _userControl As PlumCEFBrowser = Nothing
    Dim _ICefAppHandler As ICefAppHandler = Nothing


    ''' <summary>
    ''' Both process handlers are built once here with the same control, so CEF gets the same
    ''' instance on every Get call.
    ''' </summary>
    Public Sub New(ByVal uc As PlumCEFBrowser)
        _userControl = uc
        _ICefAppHandler = uc
        _renderProcessHandler = New PlumCEFRenderProcessHandler(uc)
        _browserProcessHandler = New PlumCEFBrowserProcessHandler(uc)
    End Sub

    Protected Overrides Function GetResourceBundleHandler() As CefResourceBundleHandler
        Return _ICefAppHandler.GetResourceBundleHandler()
    End Function

    Protected Overrides Sub OnBeforeCommandLineProcessing(processType As String, commandLine As CefCommandLine)
        _ICefAppHandler.OnBeforeCommandLineProcessing(processType, commandLine)
    End Sub

    Protected Overrides Function GetRenderProcessHandler() As CefRenderProcessHandler
        Return _renderProcessHandler
    End Function

    Protected Overrides Function GetBrowserProcessHandler() As CefBrowserProcessHandler
        Return _browserProcessHandler
    End Function

    Protected Overrides Sub OnRegisterCustomSchemes(registrar As CefSchemeRegistrar)
        _ICefAppHandler.OnRegisterCustomSchemes(registrar)
    End Sub

End Class


Public Class PlumCEFV8Handler
    Inherits CefV8Handler
    Dim _userControl As PlumCEFBrowser = Nothing
    Dim _IV8Handler As IPlumCefV8Handler = Nothing
    Dim _browserID As String = ""


    Public Sub New(ByVal ctl As PlumCEFBrowser)
        _userControl = ctl
        _IV8Handler = _userControl
        ' The browser ID is taken once at construction and kept until closeDown clears it.
        _browserID = ctl.getBrowserID()
    End Sub
    Protected Overrides Function Execute(name As String, obj As CefV8Value, arguments As CefV8Value(), ByRef returnValue As CefV8Value, ByRef [exception] As String) As Boolean
        Return _IV8Handler.Execute(name, obj, arguments, returnValue, [exception])
    End Function

    ''' <summary>
    ''' After this, Execute would throw a NullReferenceException, because _IV8Handler is Nothing.
    ''' </summary>
    Friend Sub closeDown()
        _IV8Handler = Nothing
        _userControl = Nothing
        _browserID = ""
    End Sub


End Class

Public Class Subclass
    Inherits NativeWindow

    ''' <summary>
    ''' Raised when the window for which you're intercepting messages on receives a new message.
    ''' </summary>
    Public Event CallBackProc(ByRef m As Message, ByRef cancel As Boolean)

    ''' <summary>
    ''' The CallBackProc event is raised only while this is True; messages still reach the base
    ''' window when it is False.
    ''' </summary>
    Private m_Subclassed As Boolean = False

    Public Property skipDestroyMessages As Boolean = False

    Public Sub New(ByVal handle As IntPtr)
        Me.AssignHandle(handle)
    End Sub

    Public Property SubClass() As Boolean
        Get
            Return m_Subclassed
        End Get
        Set(value As Boolean)
            m_Subclassed = value
        End Set
    End Property

    ''' <summary>
    ''' Order per message: the host's handler may set cancel, and a cancelled message reaches
    ''' neither the destroy check nor the base window procedure.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)

        ' An error raised by a CallBackProc handler or the base procedure is ignored, and the next
        ' statement runs with cancel as the handler last left it.
        On Error Resume Next

        Dim cancel As Boolean = False

        If m_Subclassed Then
            RaiseEvent CallBackProc(m, cancel)
        End If

        If Not cancel Then

            ' Destroy messages are dropped only when they were not cancelled and this flag is set,
            ' so the base class never sees them.
            If skipDestroyMessages Then

                ' WM_DESTROY, WM_NCDESTROY
                If m.Msg = &H2 OrElse m.Msg = &H82 Then
                    Exit Sub
                End If

            End If


            MyBase.WndProc(m)
        End If

    End Sub

End Class
