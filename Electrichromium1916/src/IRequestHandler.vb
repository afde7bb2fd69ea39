' Declares how an implementer decides on browsing, resource loading, authentication, certificate
' errors, plugins, quota and redirects. Many members answer through a Boolean, a CefReturnValue or
' a callback object, and getUserAgent supplies the agent string.
Imports E = ElectricPlum.CEFWrapper


Public Interface IRequestHandler

    Function GetAuthCredentials(browser As E.CefBrowser, frame As E.CefFrame, isProxy As Boolean, host As String, port As Integer, realm As String, scheme As String,
          callback As E.CefAuthCallback) As Boolean

    Function OnBeforeResourceLoad(browser As E.CefBrowser, frame As E.CefFrame, request As E.CefRequest) As E.CefReturnValue

    Function GetResourceHandler(browser As E.CefBrowser, frame As E.CefFrame, request As E.CefRequest) As E.CefResourceHandler

    Function OnBeforeBrowse(browser As E.CefBrowser, frame As E.CefFrame, request As E.CefRequest, isRedirect As Boolean) As Boolean
    Function OnCertificateError(certError As E.CefErrorCode, requestUrl As String, callback As E.CefRequestCallback) As Boolean
    Sub OnRenderProcessTerminated(browser As E.CefBrowser, status As E.CefTerminationStatus)
    ''' <summary>
    ''' allowOSExecution is ByRef, so the implementer sets it to decide whether the operating system
    ''' may handle the URL.
    ''' </summary>
    Sub OnProtocolExecution(browser As E.CefBrowser, url As String, ByRef allowOSExecution As Boolean)
    Function OnBeforePluginLoad(browser As E.CefBrowser, url As String, policyUrl As String, info As E.CefWebPluginInfo) As Boolean
    ''' <summary>
    ''' newUrl is ByRef, so the implementer can replace the redirect target.
    ''' </summary>
    Sub OnResourceRedirect(browser As E.CefBrowser, frame As E.CefFrame, oldUrl As String, ByRef newUrl As String)
    Function OnQuotaRequest(browser As E.CefBrowser, originUrl As String, newSize As Long, callback As E.CefRequestCallback) As Boolean
    Function getUserAgent() As String

End Interface
