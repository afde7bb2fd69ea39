' Declares the public events through which this UserControl tells its host about keyboard, focus,
' render-process messages, authentication, navigation, plugins, resource loads, dialogs, downloads
' and mouse movement. Each event takes its own delegate type, so the handler signatures come from
' those delegates rather than from here.
Partial Public Class PlumCEFBrowser
    Inherits UserControl

#Region "Events"

    ''' <summary>
    ''' RaiseEvent on any of these does nothing while no handler is attached, so a host subscribes
    ''' only to the notifications it needs.
    ''' </summary>
    Public Event OnCEFPreKeyEvent As OnCEFPreKeyEventEventHandler

    Public Event OnCEFRenderProcessMessageReceived As OnCEFRenderProcessMessageReceivedEventHandler

    Public Event OnCEFGotFocus As OnCEFGotFocusEventHandler

    Public Event OnCEFTakeFocus As OnCEFTakeFocusEventHandler

    Public Event OnCEFSetFocus As OnCEFSetFocusEventHandler

    Public Event GetCEFAuthCredentials As GetCEFAuthCredentialsEventHandler

    Public Event OnCEFBeforeBrowse As OnCEFBeforeBrowseEventHandler

    Public Event OnCEFBeforePluginLoad As OnCEFBeforePluginLoadEventHandler

    Public Event OnCEFRenderViewReady As OnCEFRenderViewReadyEventHandler

    Public Event OnCEFOpenUrlFromTab As OnCEFOpenUrlFromTabEventHandler

    Public Event OnCefBeforeResourceLoad As OnCefBeforeResourceLoadEventHandler

    Public Event OnCEFBeforeUnloadDialog As OnCEFBeforeUnloadDialogEventHandler

    Public Event OnCEFDialogClosed As OnCEFDialogClosedEventHandler

    Public Event OnCEFJSDialog As OnCEFJSDialogEventHandler

    Public Event OnCEFResetDialogState As OnCEFResetDialogStateEventHandler

    Public Event OnCEFDownloadUpdated As OnCEFDownloadUpdatedEventHandler

    Public Event OnCEFBeforeDownload As OnCEFBeforeDownloadEventHandler

    Public Event OnCEFDownloadComplete As OnCEFDownloadCompleteEventHandler

    Public Event BrowserMouseMove As BrowserMouseMoveEventHandler

#End Region

End Class
