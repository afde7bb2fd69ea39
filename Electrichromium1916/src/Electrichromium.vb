' Declares the contracts between the browser host and its pluggable parts. Extensions receive an
' IExtensionAPI through init and are then called by method name, with dictionary arguments and
' results. The other interfaces take wrapper browser, frame and callback objects for display,
' dialog, menu, load, keyboard, focus, download, drag, geolocation and render-process events.
' Behaviour comes only from implementers, who hand values back through ByRef parameters and
' Boolean results.
Imports E = ElectricPlum.CEFWrapper
Imports S = System.Web.Script.Serialization


''' <summary>
''' These are the services an extension can call on the host. stringify is typed As Object, so
''' callers must convert its result themselves.
''' </summary>
Public Interface IExtensionAPI
    Sub executeJavaScript(ByVal code As String)
    Function stringify(ByVal o As Object) As Object
    Sub setHTML(ByVal id As String, ByVal html As String)
    Sub navigate(ByVal url As String)
    ''' <summary>
    ''' The handle comes back as an Integer, so code that needs an IntPtr must convert it.
    ''' </summary>
    Function getRenderWindowHandle() As Integer

End Interface


''' <summary>
''' init is the only member that receives the IExtensionAPI, so an extension must keep that
''' reference to act on the browser later.
''' </summary>
Public Interface IElectricPlumExtension
    Sub init(ByVal api As IExtensionAPI)
    ReadOnly Property objectName As String
    Function getFunctionNames() As List(Of String)
    ''' <summary>
    ''' Calls are dispatched by a string method name, and both arguments and results travel as
    ''' string-keyed dictionaries rather than typed parameters.
    ''' </summary>
    Function invoke(ByVal methodName As String, ByVal argsIn As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
    ReadOnly Property name As String
    ReadOnly Property description As String
    Function getCustomSchemes() As List(Of CustomScheme)
    ''' <summary>
    ''' The request's post data arrives as a dictionary. The implementer returns both the MIME type
    ''' and the response body through the ByRef strings, and the body is a String.
    ''' </summary>
    Sub processCustomSchemeRequest(ByVal uri As String, ByVal postData As Dictionary(Of String, Object), ByRef responseMimeType As String, ByRef response As String)
    ''' <summary>
    ''' The clicked element is identified by page url, id and name, and its HTML is passed as a
    ''' plain string.
    ''' </summary>
    Sub DOMClick(ByVal url As String, ByVal id As String, ByVal name As String, ByVal elementHTML As String)
    Sub closeDown()
End Interface

''' <summary>
''' OnJSDialog can set suppress_message through its ByRef flag as well as returning a Boolean.
''' </summary>
Public Interface IJSDialog
    Function OnBeforeUnloadDialog(browser As E.CefBrowser, messageText As String, isReload As Boolean, callback As E.CefJSDialogCallback) As Boolean
    Sub OnDialogClosed(browser As E.CefBrowser)
    Function OnJSDialog(browser As E.CefBrowser, originUrl As String, acceptLang As String, dialogType As E.CefJSDialogType, message_text As String, default_prompt_text As String,
          callback As E.CefJSDialogCallback, ByRef suppress_message As Boolean) As Boolean
    Sub OnResetDialogState(browser As E.CefBrowser)
End Interface

Public Interface IDialogHandler
    ''' <summary>
    ''' The accept filters and the selected filter each arrive as a single String, not a list.
    ''' </summary>
    Function OnFileDialog(browser As E.CefBrowser, mode As E.CefFileDialogMode, title As [String], defaultFilePath As [String],
     acceptFilters As [String], selectedAcceptFilter As [String], callback As E.CefFileDialogCallback) As Boolean

End Interface


''' <summary>
''' Declared Friend, so this interface is visible only inside this assembly.
''' </summary>
Friend Interface IContextMenuHandler
    Function OnContextMenuCommand(browser As E.CefBrowser, frame As E.CefFrame, state As E.CefContextMenuParams, commandId As Integer, eventFlags As E.CefEventFlags) As Boolean
    Sub OnBeforeContextMenu(browser As E.CefBrowser, frame As E.CefFrame, state As E.CefContextMenuParams, model As E.CefMenuModel)
    Sub OnContextMenuDismissed(browser As E.CefBrowser, frame As E.CefFrame)
End Interface

Public Interface IDisplayHandler
    Function OnConsoleMessage(browser As E.CefBrowser, message As String, source As String, line As Integer) As Boolean
    Sub OnStatusMessage(browser As E.CefBrowser, value As String)
    Sub OnTitleChange(browser As E.CefBrowser, title As String)
    Sub OnAddressChange(browser As E.CefBrowser, frame As E.CefFrame, url As String)

    Function OnTooltip(browser As E.CefBrowser, text As String) As Boolean

End Interface

Public Interface IPlumCefV8Handler
    ''' <summary>
    ''' Execute reports back through its ByRef parameters: a V8 return value, or an exception given
    ''' only as a message string.
    ''' </summary>
    Function Execute(name As String, obj As E.CefV8Value, arguments As E.CefV8Value(), ByRef returnValue As E.CefV8Value, ByRef exception As String) As Boolean
End Interface

Public Interface INativeCode
    ''' <summary>
    ''' retArgs is passed ByVal, but a Dictionary is a reference type, so the implementer fills
    ''' results into the caller's own dictionary.
    ''' </summary>
    Sub callNativeCode(ByVal method As String, ByVal args As Dictionary(Of String, Object), ByVal retArgs As Dictionary(Of String, Object))
End Interface


Public Interface IGeolocation
    Sub OnCancelGeolocationPermission(browser As E.CefBrowser, requesting_url As String, request_id As Integer)
    ''' <summary>
    ''' Both members carry an integer request id, which lets an implementation match a cancellation
    ''' to an earlier permission request.
    ''' </summary>
    Function OnRequestGeolocationPermission(browser As E.CefBrowser, requestingUrl As String, requestId As Integer, callback As E.CefGeolocationCallback) As Boolean
End Interface

Public Interface IPlumCefClient
    Function OnRenderProcessMessageReceived(browser As E.CefBrowser,
     [sourceProcess] As E.CefProcessId,
     [message] As E.CefProcessMessage) As Boolean

    ''' <summary>
    ''' Besides the message callback, implementers expose an event that listeners subscribe to.
    ''' </summary>
    Event OnDomContentLoaded As OnDomContentLoadedEventHandler
End Interface

Public Interface IRenderProcessHandler

    'CefRenderProcessHandler

    Sub OnContextCreated(browser As E.CefBrowser, frame As E.CefFrame, context As E.CefV8Context)

    ''' <summary>
    ''' This member hands out a load handler object instead of receiving an event.
    ''' </summary>
    Function GetLoadHandler() As E.CefLoadHandler
    Sub OnBrowserDestroyed(browser As E.CefBrowser)
    Sub OnRenderThreadCreated(extraInfo As E.CefListValue)
    Sub OnContextReleased(browser As E.CefBrowser, frame As E.CefFrame, context As E.CefV8Context)
    Function OnProcessMessageReceived(browser As E.CefBrowser, sourceProcess As E.CefProcessId, message As E.CefProcessMessage) As Boolean
    Sub OnUncaughtException(browser As E.CefBrowser, frame As E.CefFrame, context As E.CefV8Context, exception As E.CefV8Exception, stackTrace As E.CefV8StackTrace)
    Sub OnFocusedNodeChanged(browser As E.CefBrowser, frame As E.CefFrame, node As E.CefDomNode)
    Sub OnWebKitInitialized()
    Sub OnBrowserCreated(browser As E.CefBrowser)
    ''' <summary>
    ''' The Boolean return, together with the request, navigation type and redirect flag, lets an
    ''' implementation decide on a navigation before it proceeds.
    ''' </summary>
    Function OnBeforeNavigation(browser As E.CefBrowser, frame As E.CefFrame, request As E.CefRequest, navigation_type As E.CefNavigationType, isRedirect As Boolean) As Boolean


End Interface

Public Interface ILoadHandler

    'CefLoadHandler
    Sub OnLoadingStateChange(browser As E.CefBrowser, isLoading As Boolean, canGoBack As Boolean, canGoForward As Boolean)
    Sub OnLoadStart(browser As E.CefBrowser, frame As E.CefFrame)
    Sub OnLoadEnd(browser As E.CefBrowser, frame As E.CefFrame, httpStatusCode As Integer)
    Sub OnLoadError(browser As E.CefBrowser, frame As E.CefFrame, errorCode As E.CefErrorCode, errorText As String, failedUrl As String)
End Interface


Public Interface IKeyboardHandler

    'CefKeyboardHandler
    Function OnPreKeyEvent(browser As E.CefBrowser, keyEvent As E.CefKeyEvent, os_event As IntPtr, ByRef isKeyboardShortcut As Boolean) As Boolean
    Function OnKeyEvent(browser As E.CefBrowser, keyEvent As E.CefKeyEvent, osEvent As IntPtr) As Boolean
End Interface

Public Interface IFocusHandler

    Sub OnTakeFocus(browser As E.CefBrowser, nextFocus As Boolean)
    Sub OnGotFocus(browser As E.CefBrowser)
    Function OnSetFocus(browser As E.CefBrowser, source As E.CefFocusSource) As Boolean
End Interface

''' <summary>
''' Also Friend, so it is visible only inside this assembly.
''' </summary>
Friend Interface IDownloadHandler

    Sub OnBeforeDownload(browser As E.CefBrowser, downloadItem As E.CefDownloadItem, suggestedName As String, callback As E.CefBeforeDownloadCallback)
    Sub OnDownloadUpdated(browser As E.CefBrowser, downloadItem As E.CefDownloadItem, callback As E.CefDownloadItemCallback)
End Interface

Public Interface IDragHandler


    Function OnDragEnter(browser As E.CefBrowser, dragData As E.CefDragData, mask As E.CefDragOperationsMask) As Boolean
End Interface

''' <summary>
''' The explicit 0 and 1 values keep stored or passed numbers stable even if the members are
''' reordered.
''' </summary>
Public Enum enmScreenCaptureMode As Integer
    Screen = 0
    Window = 1
End Enum
