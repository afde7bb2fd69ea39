' Plain stand-in for ElectricPlum.CEFWrapper (see Types.vb): the base classes that an application
' derives from. Each default does what the runtime does when the application leaves a callback
' alone.
Imports System.IO

Public MustInherit Class CefApp
    Protected Friend Overridable Function GetResourceBundleHandler() As CefResourceBundleHandler
        Return Nothing
    End Function

    Protected Friend Overridable Sub OnBeforeCommandLineProcessing(processType As String, commandLine As CefCommandLine)
    End Sub

    Protected Friend Overridable Function GetRenderProcessHandler() As CefRenderProcessHandler
        Return Nothing
    End Function

    Protected Friend Overridable Function GetBrowserProcessHandler() As CefBrowserProcessHandler
        Return Nothing
    End Function

    Protected Friend Overridable Sub OnRegisterCustomSchemes(registrar As CefSchemeRegistrar)
    End Sub
End Class

Public MustInherit Class CefBrowserProcessHandler
    Protected Friend Overridable Sub OnContextInitialized()
    End Sub

    Protected Friend Overridable Sub OnBeforeChildProcessLaunch(commandLine As CefCommandLine)
    End Sub

    Protected Friend Overridable Sub OnRenderProcessThreadCreated(extraInfo As CefListValue)
    End Sub
End Class

Public MustInherit Class CefRenderProcessHandler
    Protected Friend Overridable Sub OnRenderThreadCreated(extraInfo As CefListValue)
    End Sub

    Protected Friend Overridable Sub OnWebKitInitialized()
    End Sub

    Protected Friend Overridable Sub OnBrowserCreated(browser As CefBrowser)
    End Sub

    Protected Friend Overridable Sub OnBrowserDestroyed(browser As CefBrowser)
    End Sub

    Protected Friend Overridable Function GetLoadHandler() As CefLoadHandler
        Return Nothing
    End Function

    Protected Friend Overridable Function OnBeforeNavigation(browser As CefBrowser, frame As CefFrame, request As CefRequest, navigation_type As CefNavigationType, isRedirect As Boolean) As Boolean
        Return False
    End Function

    Protected Friend Overridable Sub OnContextCreated(browser As CefBrowser, frame As CefFrame, context As CefV8Context)
    End Sub

    Protected Friend Overridable Sub OnContextReleased(browser As CefBrowser, frame As CefFrame, context As CefV8Context)
    End Sub

    Protected Friend Overridable Function OnProcessMessageReceived(browser As CefBrowser, sourceProcess As CefProcessId, message As CefProcessMessage) As Boolean
        Return False
    End Function

    Protected Friend Overridable Sub OnUncaughtException(browser As CefBrowser, frame As CefFrame, context As CefV8Context, exception As CefV8Exception, stackTrace As CefV8StackTrace)
    End Sub

    Protected Friend Overridable Sub OnFocusedNodeChanged(browser As CefBrowser, frame As CefFrame, node As CefDomNode)
    End Sub
End Class

Public MustInherit Class CefClient
    Protected Friend Overridable Function GetLifeSpanHandler() As CefLifeSpanHandler
        Return Nothing
    End Function

    Protected Friend Overridable Function GetLoadHandler() As CefLoadHandler
        Return Nothing
    End Function

    Protected Friend Overridable Function GetDisplayHandler() As CefDisplayHandler
        Return Nothing
    End Function

    Protected Friend Overridable Function GetRequestHandler() As CefRequestHandler
        Return Nothing
    End Function

    Protected Friend Overridable Function GetKeyboardHandler() As CefKeyboardHandler
        Return Nothing
    End Function

    Protected Friend Overridable Function GetFocusHandler() As CefFocusHandler
        Return Nothing
    End Function

    Protected Friend Overridable Function GetContextMenuHandler() As CefContextMenuHandler
        Return Nothing
    End Function

    Protected Friend Overridable Function GetDownloadHandler() As CefDownloadHandler
        Return Nothing
    End Function

    Protected Friend Overridable Function GetDialogHandler() As CefDialogHandler
        Return Nothing
    End Function

    Protected Friend Overridable Function GetJSDialogHandler() As CefJSDialogHandler
        Return Nothing
    End Function

    Protected Friend Overridable Function GetDragHandler() As CefDragHandler
        Return Nothing
    End Function

    Protected Friend Overridable Function GetGeolocationHandler() As CefGeolocationHandler
        Return Nothing
    End Function

    Protected Friend Overridable Function OnProcessMessageReceived(browser As CefBrowser, sourceProcess As CefProcessId, message As CefProcessMessage) As Boolean
        Return False
    End Function
End Class

Public MustInherit Class CefLifeSpanHandler
    Protected Friend Overridable Sub OnAfterCreated(browser As CefBrowser)
    End Sub

    Protected Friend Overridable Function DoClose(browser As CefBrowser) As Boolean
        Return False
    End Function

    Protected Friend Overridable Sub OnBeforeClose(browser As CefBrowser)
    End Sub
End Class

Public MustInherit Class CefLoadHandler
    Protected Friend Overridable Sub OnLoadingStateChange(browser As CefBrowser, isLoading As Boolean, canGoBack As Boolean, canGoForward As Boolean)
    End Sub

    Protected Friend Overridable Sub OnLoadStart(browser As CefBrowser, frame As CefFrame)
    End Sub

    Protected Friend Overridable Sub OnLoadEnd(browser As CefBrowser, frame As CefFrame, httpStatusCode As Integer)
    End Sub

    Protected Friend Overridable Sub OnLoadError(browser As CefBrowser, frame As CefFrame, errorCode As CefErrorCode, errorText As String, failedUrl As String)
    End Sub
End Class

Public MustInherit Class CefDisplayHandler
    Protected Friend Overridable Sub OnAddressChange(browser As CefBrowser, frame As CefFrame, url As String)
    End Sub

    Protected Friend Overridable Sub OnTitleChange(browser As CefBrowser, title As String)
    End Sub
End Class

Public MustInherit Class CefRequestHandler
    Protected Friend Overridable Function OnBeforeBrowse(browser As CefBrowser, frame As CefFrame, request As CefRequest, isRedirect As Boolean) As Boolean
        Return False
    End Function

    Protected Friend Overridable Function OnCertificateError(browser As CefBrowser, certError As CefErrorCode, requestUrl As String, sslInfo As CefSslInfo, callback As CefRequestCallback) As Boolean
        Return False
    End Function

    Protected Friend Overridable Sub OnRenderProcessTerminated(browser As CefBrowser, status As CefTerminationStatus)
    End Sub

    Protected Friend Overridable Sub OnProtocolExecution(browser As CefBrowser, url As String, ByRef allowOSExecution As Boolean)
    End Sub

    Protected Friend Overridable Function OnBeforePluginLoad(browser As CefBrowser, url As String, policyUrl As String, info As CefWebPluginInfo) As Boolean
        Return False
    End Function

    Protected Friend Overridable Sub OnResourceRedirect(browser As CefBrowser, frame As CefFrame, request As CefRequest, ByRef newUrl As String)
    End Sub

    Protected Friend Overridable Function OnQuotaRequest(browser As CefBrowser, originUrl As String, newSize As Long, callback As CefRequestCallback) As Boolean
        Return False
    End Function

    Protected Friend Overridable Function GetAuthCredentials(browser As CefBrowser, frame As CefFrame, isProxy As Boolean, host As String, port As Integer, realm As String, scheme As String, callback As CefAuthCallback) As Boolean
        Return False
    End Function

    Protected Friend Overridable Function OnOpenUrlFromTab(browser As CefBrowser, frame As CefFrame, targetUrl As String, targetDisposition As CefWindowOpenDisposition, userGesture As Boolean) As Boolean
        Return False
    End Function

    Protected Friend Overridable Sub OnPluginCrashed(browser As CefBrowser, pluginPath As String)
    End Sub

    Protected Friend Overridable Function OnResourceResponse(browser As CefBrowser, frame As CefFrame, request As CefRequest, response As CefResponse) As Boolean
        Return False
    End Function

    Protected Friend Overridable Sub OnRenderViewReady(browser As CefBrowser)
    End Sub

    Protected Friend Overridable Function OnBeforeResourceLoad(browser As CefBrowser, frame As CefFrame, request As CefRequest, callback As CefRequestCallback) As CefReturnValue
        Return CefReturnValue.Continue
    End Function

    Protected Friend Overridable Function GetResourceHandler(browser As CefBrowser, frame As CefFrame, request As CefRequest) As CefResourceHandler
        Return Nothing
    End Function
End Class

Public MustInherit Class CefKeyboardHandler
    Protected Friend Overridable Function OnPreKeyEvent(browser As CefBrowser, keyEvent As CefKeyEvent, os_event As IntPtr, ByRef isKeyboardShortcut As Boolean) As Boolean
        Return False
    End Function

    Protected Friend Overridable Function OnKeyEvent(browser As CefBrowser, keyEvent As CefKeyEvent, osEvent As IntPtr) As Boolean
        Return False
    End Function
End Class

Public MustInherit Class CefFocusHandler
    Protected Friend Overridable Sub OnTakeFocus(browser As CefBrowser, nextFocus As Boolean)
    End Sub

    Protected Friend Overridable Function OnSetFocus(browser As CefBrowser, source As CefFocusSource) As Boolean
        Return False
    End Function

    Protected Friend Overridable Sub OnGotFocus(browser As CefBrowser)
    End Sub
End Class

Public MustInherit Class CefContextMenuHandler
    Protected Friend Overridable Sub OnBeforeContextMenu(browser As CefBrowser, frame As CefFrame, state As CefContextMenuParams, model As CefMenuModel)
    End Sub

    Protected Friend Overridable Function OnContextMenuCommand(browser As CefBrowser, frame As CefFrame, state As CefContextMenuParams, commandId As Integer, eventFlags As CefEventFlags) As Boolean
        Return False
    End Function

    Protected Friend Overridable Sub OnContextMenuDismissed(browser As CefBrowser, frame As CefFrame)
    End Sub
End Class

Public MustInherit Class CefDownloadHandler
    Protected Friend Overridable Sub OnBeforeDownload(browser As CefBrowser, downloadItem As CefDownloadItem, suggestedName As String, callback As CefBeforeDownloadCallback)
    End Sub

    Protected Friend Overridable Sub OnDownloadUpdated(browser As CefBrowser, downloadItem As CefDownloadItem, callback As CefDownloadItemCallback)
    End Sub
End Class

Public MustInherit Class CefDialogHandler
    Protected Friend Overridable Function OnFileDialog(browser As CefBrowser, mode As CefFileDialogMode, title As String, defaultFilePath As String, acceptFilters As String, selectedAcceptFilter As String, callback As CefFileDialogCallback) As Boolean
        Return False
    End Function
End Class

Public MustInherit Class CefJSDialogHandler
    Protected Friend Overridable Function OnJSDialog(browser As CefBrowser, originUrl As String, acceptLang As String, dialogType As CefJSDialogType, message_text As String, default_prompt_text As String, callback As CefJSDialogCallback, ByRef suppress_message As Boolean) As Boolean
        Return False
    End Function

    Protected Friend Overridable Function OnBeforeUnloadDialog(browser As CefBrowser, messageText As String, isReload As Boolean, callback As CefJSDialogCallback) As Boolean
        Return False
    End Function

    Protected Friend Overridable Sub OnResetDialogState(browser As CefBrowser)
    End Sub

    Protected Friend Overridable Sub OnDialogClosed(browser As CefBrowser)
    End Sub
End Class

Public MustInherit Class CefDragHandler
    Protected Friend Overridable Function OnDragEnter(browser As CefBrowser, dragData As CefDragData, mask As CefDragOperationsMask) As Boolean
        Return False
    End Function
End Class

Public MustInherit Class CefGeolocationHandler
    Protected Friend Overridable Function OnRequestGeolocationPermission(browser As CefBrowser, requestingUrl As String, requestId As Integer, callback As CefGeolocationCallback) As Boolean
        Return False
    End Function

    Protected Friend Overridable Sub OnCancelGeolocationPermission(browser As CefBrowser, requestingUrl As String, requestId As Integer)
    End Sub
End Class

Public MustInherit Class CefResourceHandler
    Protected Friend MustOverride Function ProcessRequest(request As CefRequest, callback As CefCallback) As Boolean
    Protected Friend MustOverride Sub GetResponseHeaders(response As CefResponse, ByRef responseLength As Long, ByRef redirectUrl As String)
    Protected Friend MustOverride Function ReadResponse(response As Stream, bytesToRead As Integer, ByRef bytesRead As Integer, callback As CefCallback) As Boolean
    Protected Friend MustOverride Function CanGetCookie(cookie As CefCookie) As Boolean
    Protected Friend MustOverride Function CanSetCookie(cookie As CefCookie) As Boolean
    Protected Friend MustOverride Sub Cancel()
End Class

Public MustInherit Class CefSchemeHandlerFactory
    Protected Friend MustOverride Function Create(browser As CefBrowser, frame As CefFrame, schemeName As String, request As CefRequest) As CefResourceHandler
End Class

Public MustInherit Class CefStringVisitor
    Protected Friend MustOverride Sub Visit(value As String)
End Class

Public MustInherit Class CefV8Handler
    Protected Friend MustOverride Function Execute(name As String, obj As CefV8Value, arguments As CefV8Value(), ByRef returnValue As CefV8Value, ByRef exception As String) As Boolean
End Class
