Imports ElectricPlum.CEFWrapper

' Signatures of the control's events. Each follows the callback that raises it; a ByRef argument
' carries the host's answer back to the runtime.

Public Delegate Sub AllowStandardBackForwardNavigationEventHandler(ByRef allow As Boolean)
''' <summary>
''' Raised by devToolsClosed after _devToolsMode has been cleared.
''' </summary>
Public Delegate Sub DevToolsCloseEventHandler()
Public Delegate Sub BrowserClickEventHandler(ByVal x As Integer, ByVal y As Integer)
Public Delegate Sub BrowserMouseMoveEventHandler(ByVal x As Integer, ByVal y As Integer)
''' <summary>
''' After each page load other than the blank start page, exactly one of this pair is raised. This
''' one is raised when a meta tag carries mobile-web-app-capable together with content set to yes.
''' </summary>
Public Delegate Sub PageRequestsFullScreenEventHandler()
Public Delegate Sub PageDoesNOTRequestFullScreenEventHandler()
Public Delegate Sub CloseHostApplicationWindowEventHandler()
''' <summary>
''' Raised by callHost only when no plug-in's objectName prefixes the method. Handlers write their
''' answers into retArgs, which the xhr handler serializes as the response body.
''' </summary>
Public Delegate Sub OnCallNativeCodeEventHandler(ByVal method As String, ByVal args As Dictionary(Of String, Object), ByVal retArgs As Dictionary(Of String, Object))
''' <summary>
''' Whatever text a handler leaves in argsOut is sent back to the page as the xhr response body,
''' unchanged.
''' </summary>
Public Delegate Sub OnCallNativeCodeJSONEventHandler(ByVal method As String, ByVal argsIn As String, ByRef argsOut As String)
''' <summary>
''' The four arguments of the page's electricPlum.DOMClick call, in order. Arguments the page leaves
''' out arrive as Nothing, and any past the fourth are dropped.
''' </summary>
Public Delegate Sub OnDOMClickEventHandler(ByVal url As String, ByVal id As String, ByVal name As String, ByVal elementHTML As String)
''' <summary>
''' userAgent starts as the control's userAgent property. A handler that assigns it replaces the
''' agent sent with requests.
''' </summary>
Public Delegate Sub OnGetUserAgentEventHandler(ByRef userAgent As String)
''' <summary>
''' extractRule starts as useLocalPassive before the event is raised.
''' </summary>
Public Delegate Sub OnExtractEmbeddedDependenciesEventHandler(ByRef extractRule As PlumCEFBrowser.extractEmbeddedDependenciesRules)
Public Delegate Sub OnRegisterJavaScriptExtensionsEventHandler()
''' <summary>
''' Carries the registrar that the runtime hands to OnRegisterCustomSchemes.
''' </summary>
Public Delegate Sub OnRegisterSchemHandlersEventHandler(ByVal registrar As CefSchemeRegistrar)

' Runtime and browser process
Public Delegate Sub GetRuntimeSettingsEventHandler(ByVal settings As CefSettings)
''' <summary>
''' Raised once per control, just before the browser is created. Changes made here apply to that
''' browser.
''' </summary>
Public Delegate Sub GetBrowserSettingsEventHandler(ByVal settings As CefBrowserSettings)
''' <summary>
''' When simulateTouchEvents is set, the touch-events switch is already on the command line before
''' handlers see it.
''' </summary>
Public Delegate Sub OnCEFBeforeCommandLineProcessingEventHandler(ByVal processType As String, ByVal commandLine As CefCommandLine)
Public Delegate Sub OnCEFContextInitializedEventHandler()
Public Delegate Sub OnCEFBeforeChildProcessLaunchEventHandler(ByVal commandLine As CefCommandLine)
Public Delegate Sub OnCEFWebKitInitializedEventHandler()

' Render process
Public Delegate Sub OnCEFV8ContextCreatedEventHandler(ByVal browser As CefBrowser, ByVal frame As CefFrame, ByVal context As CefV8Context)
Public Delegate Sub OnCEFV8ContextReleasedEventHandler(ByVal browser As CefBrowser, ByVal frame As CefFrame, ByVal context As CefV8Context)
''' <summary>
''' The handled flag becomes the render process handler's return value.
''' </summary>
Public Delegate Sub OnCEFProcessMessageReceivedEventHandler(ByVal browser As CefBrowser, ByVal sourceProcess As CefProcessId, ByVal message As CefProcessMessage, ByRef handled As Boolean)
''' <summary>
''' Raised for every message from the render process. An "exJS_RetVal" message has already been
''' stored when this runs.
''' </summary>
Public Delegate Sub OnCEFRenderProcessMessageReceivedEventHandler(ByVal browser As CefBrowser, ByVal sourceProcess As CefProcessId, ByVal message As CefProcessMessage)
''' <summary>
''' Setting cancel to True makes OnBeforeNavigation return True.
''' </summary>
Public Delegate Sub OnCEFBeforeNavigationEventHandler(ByVal browser As CefBrowser, ByVal frame As CefFrame, ByVal request As CefRequest, ByVal navigationType As CefNavigationType, ByVal isRedirect As Boolean, ByRef cancel As Boolean)
Public Delegate Sub OnCEFFocusedNodeChangedEventHandler(ByVal browser As CefBrowser, ByVal frame As CefFrame, ByVal node As CefDomNode)
''' <summary>
''' Raised at most once between a load start and the next one, at the first OnLoadEnd after that
''' start. The blank start page never raises it.
''' </summary>
Public Delegate Sub OnDomContentLoadedEventHandler(ByVal browser As CefBrowser)

' Life span, load and display
Public Delegate Sub OnCEFAfterCreatedEventHandler(ByVal browser As CefBrowser)
''' <summary>
''' Raised after the browser's identifier has been removed from the lookup that the scheme handlers
''' use.
''' </summary>
Public Delegate Sub OnCEFBeforeCloseEventHandler(ByVal browser As CefBrowser)
''' <summary>
''' Setting cancel to True is returned from OnBeforePopup to the runtime.
''' </summary>
Public Delegate Sub OnCEFBeforePopupEventHandler(ByVal browser As CefBrowser, ByVal frame As CefFrame, ByVal targetUrl As String, ByVal targetFrameName As String, ByRef cancel As Boolean)
''' <summary>
''' isLoading is also stored in the control before this event is raised.
''' </summary>
Public Delegate Sub OnCEFLoadingStateChangeEventHandler(ByVal browser As CefBrowser, ByVal isLoading As Boolean, ByVal canGoBack As Boolean, ByVal canGoForward As Boolean)
Public Delegate Sub OnCEFLoadStartEventHandler(ByVal browser As CefBrowser, ByVal frame As CefFrame)
Public Delegate Sub OnCEFLoadEndEventHandler(ByVal browser As CefBrowser, ByVal frame As CefFrame, ByVal httpStatusCode As Integer)
Public Delegate Sub OnCEFLoadErrorEventHandler(ByVal browser As CefBrowser, ByVal frame As CefFrame, ByVal errorCode As CefErrorCode, ByVal errorText As String, ByVal failedUrl As String)
Public Delegate Sub OnCEFAddressChangeEventHandler(ByVal browser As CefBrowser, ByVal frame As CefFrame, ByVal url As String)
Public Delegate Sub OnCEFTitleChangeEventHandler(ByVal browser As CefBrowser, ByVal title As String)
''' <summary>
''' handled starts False and is returned as the tooltip callback's result.
''' </summary>
Public Delegate Sub OnCEFTooltipEventHandler(ByVal browser As CefBrowser, ByVal text As String, ByRef handled As Boolean)
Public Delegate Sub OnCEFStatusMessageEventHandler(ByVal browser As CefBrowser, ByVal value As String)
''' <summary>
''' handled starts False and becomes the result of OnConsoleMessage.
''' </summary>
Public Delegate Sub OnCEFConsoleMessageEventHandler(ByVal browser As CefBrowser, ByVal message As String, ByVal source As String, ByVal line As Integer, ByRef handled As Boolean)

' Requests
Public Delegate Sub OnCEFBeforeBrowseEventHandler(ByVal browser As CefBrowser, ByVal frame As CefFrame, ByVal request As CefRequest, ByVal isRedirect As Boolean, ByRef cancel As Boolean)
''' <summary>
''' returnValue starts as CefReturnValue.Continue, and its final value is what the runtime receives.
''' </summary>
Public Delegate Sub OnCefBeforeResourceLoadEventHandler(ByVal browser As CefBrowser, ByVal frame As CefFrame, ByVal request As CefRequest, ByRef returnValue As CefReturnValue)
''' <summary>
''' A handler that sets handled to True must answer the callback itself. Otherwise the control shows
''' frmAuth.
''' </summary>
Public Delegate Sub GetCEFAuthCredentialsEventHandler(ByVal browser As CefBrowser, ByVal isProxy As Boolean, ByVal host As String, ByVal port As Integer, ByVal realm As String, ByVal scheme As String, ByVal callback As CefAuthCallback, ByRef handled As Boolean)
''' <summary>
''' Setting block to True is returned from OnBeforePluginLoad.
''' </summary>
Public Delegate Sub OnCEFBeforePluginLoadEventHandler(ByVal browser As CefBrowser, ByVal url As String, ByVal policyUrl As String, ByVal info As CefWebPluginInfo, ByRef block As Boolean)
Public Delegate Sub OnCEFRenderViewReadyEventHandler(ByVal browser As CefBrowser)
Public Delegate Sub OnCEFOpenUrlFromTabEventHandler(ByVal browser As CefBrowser, ByVal frame As CefFrame, ByVal targetUrl As String, ByRef cancel As Boolean)

' Keyboard and focus
Public Delegate Sub OnCEFPreKeyEventEventHandler(ByVal browser As CefBrowser, ByVal keyEvent As CefKeyEvent, ByVal osEvent As IntPtr, ByRef isKeyboardShortcut As Boolean, ByRef handled As Boolean)
''' <summary>
''' handled becomes the result of OnKeyEvent.
''' </summary>
Public Delegate Sub OnCEFKeyEventEventHandler(ByVal browser As CefBrowser, ByVal keyEvent As CefKeyEvent, ByVal osEvent As IntPtr, ByRef handled As Boolean)
Public Delegate Sub OnCEFGotFocusEventHandler(ByVal browser As CefBrowser)
Public Delegate Sub OnCEFTakeFocusEventHandler(ByVal browser As CefBrowser, ByVal nextFocus As Boolean)
''' <summary>
''' Setting cancel to True is returned from OnSetFocus.
''' </summary>
Public Delegate Sub OnCEFSetFocusEventHandler(ByVal browser As CefBrowser, ByVal source As CefFocusSource, ByRef cancel As Boolean)

' Menus, dialogs and downloads
Public Delegate Sub OnCEFContextMenuCommandEventHandler(ByVal browser As CefBrowser, ByVal frame As CefFrame, ByVal state As CefContextMenuParams, ByVal commandId As Integer, ByVal eventFlags As CefEventFlags, ByRef handled As Boolean)
''' <summary>
''' The menu model is passed live, so handlers can change the menu before it shows.
''' </summary>
Public Delegate Sub OnCEFBeforeContextMenuEventHandler(ByVal browser As CefBrowser, ByVal frame As CefFrame, ByVal state As CefContextMenuParams, ByVal model As CefMenuModel)
Public Delegate Sub OnCEFContextMenuDismissedEventHandler(ByVal browser As CefBrowser, ByVal frame As CefFrame)
''' <summary>
''' A handler that sets handled to True takes over the file dialog callback.
''' </summary>
Public Delegate Sub OnCEFFileDialogEventHandler(ByVal browser As CefBrowser, ByVal mode As CefFileDialogMode, ByVal title As String, ByVal defaultFilePath As String, ByVal acceptFilters As String, ByVal selectedAcceptFilter As String, ByVal callback As CefFileDialogCallback, ByRef handled As Boolean)
''' <summary>
''' handled becomes the result of OnBeforeUnloadDialog, and a handler that sets it answers the
''' callback itself.
''' </summary>
Public Delegate Sub OnCEFBeforeUnloadDialogEventHandler(ByVal browser As CefBrowser, ByVal messageText As String, ByVal isReload As Boolean, ByVal callback As CefJSDialogCallback, ByRef handled As Boolean)
Public Delegate Sub OnCEFDialogClosedEventHandler(ByVal browser As CefBrowser)
''' <summary>
''' suppressMessage is passed by reference straight through from the runtime's argument. handled
''' becomes the result of OnJSDialog.
''' </summary>
Public Delegate Sub OnCEFJSDialogEventHandler(ByVal browser As CefBrowser, ByVal originUrl As String, ByVal dialogType As CefJSDialogType, ByVal messageText As String, ByVal defaultPromptText As String, ByVal callback As CefJSDialogCallback, ByRef suppressMessage As Boolean, ByRef handled As Boolean)
Public Delegate Sub OnCEFResetDialogStateEventHandler(ByVal browser As CefBrowser)
''' <summary>
''' The callback is forwarded without being touched, so only a handler can act on it.
''' </summary>
Public Delegate Sub OnCEFBeforeDownloadEventHandler(ByVal browser As CefBrowser, ByVal downloadItem As CefDownloadItem, ByVal suggestedName As String, ByVal callback As CefBeforeDownloadCallback)
Public Delegate Sub OnCEFDownloadUpdatedEventHandler(ByVal browser As CefBrowser, ByVal downloadItem As CefDownloadItem, ByVal callback As CefDownloadItemCallback)
''' <summary>
''' Raised from OnDownloadUpdated, right after OnCEFDownloadUpdated, on every update whose item
''' reports that it is complete.
''' </summary>
Public Delegate Sub OnCEFDownloadCompleteEventHandler(ByVal browser As CefBrowser, ByVal downloadItem As CefDownloadItem)
