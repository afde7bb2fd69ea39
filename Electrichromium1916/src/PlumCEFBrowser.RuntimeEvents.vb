' Declares the public events through which this browser control hands runtime callbacks to host
' code. The control also implements a long list of PlumCEF handler and client interfaces, and
' three of these events fulfil events those interfaces require. Handlers attached through the
' control or through those interfaces therefore land on the same event.
Partial Public Class PlumCEFBrowser
    Inherits UserControl
    Implements PlumCEF.ICefAppHandler
    Implements PlumCEF.ILifeSpanHandler
    Implements PlumCEF.ILoadHandler
    Implements PlumCEF.IDisplayHandler
    Implements PlumCEF.IKeyboardHandler
    Implements PlumCEF.IFocusHandler
    Implements PlumCEF.IRequestHandler
    Implements PlumCEF.IContextMenuHandler
    Implements PlumCEF.IDownloadHandler
    Implements PlumCEF.IBroserProcessHandler
    Implements PlumCEF.IRenderProcessHandler
    Implements PlumCEF.IDialogHandler
    Implements PlumCEF.IPlumCefClient
    Implements PlumCEF.IPlumCefV8Handler
    Implements PlumCEF.IGeolocation
    Implements PlumCEF.IJSDialog
    Implements PlumCEF.IDragHandler
    Implements PlumCEF.ICallHostCode

    ''' <summary>
    ''' Each event uses a named delegate type, so a subscriber's handler must match that delegate's
    ''' parameters.
    ''' </summary>
    Public Event PageDoesNOTRequestFullScreen As PageDoesNOTRequestFullScreenEventHandler
    Public Event OnCallNativeCode As OnCallNativeCodeEventHandler
    Public Event OnCallNativeCodeJSON As OnCallNativeCodeJSONEventHandler
    Public Event OnCEFWebKitInitialized As OnCEFWebKitInitializedEventHandler
    Public Event OnDOMClick As OnDOMClickEventHandler
    Public Event OnGetUserAgent As OnGetUserAgentEventHandler
    Public Event OnCEFContextMenuCommand As OnCEFContextMenuCommandEventHandler


    Public Event OnCEFBeforeContextMenu As OnCEFBeforeContextMenuEventHandler
    Public Event OnCEFContextMenuDismissed As OnCEFContextMenuDismissedEventHandler
    ''' <summary>
    ''' Implements binds this event to the client interface's event, so its delegate type must match
    ''' that interface event exactly or the class will not compile.
    ''' </summary>
    Public Event OnDomContentLoaded As OnDomContentLoadedEventHandler Implements PlumCEF.IPlumCefClient.OnDomContentLoaded
    Public Event OnCEFContextInitialized As OnCEFContextInitializedEventHandler
    Public Event OnCEFBeforeChildProcessLaunch As OnCEFBeforeChildProcessLaunchEventHandler
    Public Event OnCEFProcessMessageReceived As OnCEFProcessMessageReceivedEventHandler
    Public Event OnCEFBeforeNavigation As OnCEFBeforeNavigationEventHandler
    ''' <summary>
    ''' Both settings events fulfil PlumCEF.IBroserProcessHandler, so code holding the control as
    ''' that interface subscribes to these same events.
    ''' </summary>
    Public Event GetRuntimeSettings As GetRuntimeSettingsEventHandler Implements PlumCEF.IBroserProcessHandler.GetRuntimeSettings
    Public Event GetBrowserSettings As GetBrowserSettingsEventHandler Implements PlumCEF.IBroserProcessHandler.GetBrowserSettings
    Public Event OnCEFBeforeCommandLineProcessing As OnCEFBeforeCommandLineProcessingEventHandler
    Public Event OnCEFAfterCreated As OnCEFAfterCreatedEventHandler
    Public Event OnCEFV8ContextCreated As OnCEFV8ContextCreatedEventHandler


End Class
