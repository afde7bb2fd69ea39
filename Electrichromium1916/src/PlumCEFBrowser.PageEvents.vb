Imports ElectricPlum.CEFWrapper

Partial Public Class PlumCEFBrowser
    Inherits System.Windows.Forms.UserControl

    Implements ICefAppHandler
    Implements ILifeSpanHandler
    Implements ILoadHandler
    Implements IDisplayHandler
    Implements IKeyboardHandler
    Implements IFocusHandler
    Implements IRequestHandler
    Implements IContextMenuHandler
    Implements IDownloadHandler
    Implements IBroserProcessHandler
    Implements IRenderProcessHandler
    Implements IDialogHandler
    Implements IPlumCefClient
    Implements IPlumCefV8Handler
    Implements IGeolocation
    Implements IJSDialog
    Implements IDragHandler
    Implements ICallHostCode

    ''' <summary>
    ''' Event gets fired when a browser v8 context has been removed.
    ''' </summary>
    ''' <remarks>
    ''' Your event handler can use the js extension instance to dispose JS callback functions.
    ''' </remarks>
    Public Event OnCEFV8ContextReleased As OnCEFV8ContextReleasedEventHandler

    ''' <summary>
    ''' Called if the client needs to extract resources from the embedded dependencies or create a new language file from embedded template.
    ''' </summary>
    ''' <remarks>
    ''' Managed dependencies are stored in assembly resource of .Net assemblies. Unmanaged dependencies are keept as embed binary files. You can choose to either include them in your project assembly or as attachment.
    ''' This approach helps to drastically reduce assembly size to reasonable size. For locale template files, do not strip the full file name and just create a new file from embedded template. We can then provide
    ''' localisaion support by just copying all files from a localisation directory over the directory with extracted embedded dependencies.
    ''' </remarks>
    Public Event OnExtractEmbeddedDependencies As OnExtractEmbeddedDependenciesEventHandler

    ''' <summary>
    ''' Called if we want to register additional JavaScript extensions
    ''' </summary>
    Public Event OnRegisterJavaScriptExtensions As OnRegisterJavaScriptExtensionsEventHandler

    ''' <summary>
    ''' Called if we want to register mew scheme handlers
    ''' </summary>
    Public Event OnRegisterSchemHandlers As OnRegisterSchemHandlersEventHandler


    ''' <summary>
    ''' Called when the address bar gets updated
    ''' </summary>
    Public Event OnCEFAddressChange As OnCEFAddressChangeEventHandler


    ''' <summary>
    ''' Sent if a page title has been set
    ''' </summary>
    Public Event OnCEFTitleChange As OnCEFTitleChangeEventHandler

    ''' <summary>
    ''' Sent while a page has tolltips set
    ''' </summary>
    Public Event OnCEFTooltip As OnCEFTooltipEventHandler

    ''' <summary>
    ''' Sent whenever the status message changed.
    ''' </summary>
    Public Event OnCEFStatusMessage As OnCEFStatusMessageEventHandler

    ''' <summary>
    ''' Represents a console massage from the JS console
    ''' </summary>
    Public Event OnCEFConsoleMessage As OnCEFConsoleMessageEventHandler

    ''' <summary>
    ''' Fired when loading has finished.
    ''' </summary>
    Public Event OnCEFLoadEnd As OnCEFLoadEndEventHandler

    ''' <summary>
    ''' Raised whenever the loading state changes.
    ''' </summary>
    Public Event OnCEFLoadingStateChange As OnCEFLoadingStateChangeEventHandler

    ''' <summary>
    ''' Fired before loading is started
    ''' </summary>
    Public Event OnCEFLoadStart As OnCEFLoadStartEventHandler

    ''' <summary>
    ''' Fired when loading has an errorr.
    ''' </summary>
    Public Event OnCEFLoadError As OnCEFLoadErrorEventHandler


    ''' <summary>
    ''' Called before a popup windows gets generated. Allows the developer to allow or deny popup windows.
    ''' </summary>
    Public Event OnCEFBeforePopup As OnCEFBeforePopupEventHandler


    ''' <summary>
    ''' Called before a popup windows close.
    ''' </summary>
    Public Event OnCEFBeforeClose As OnCEFBeforeCloseEventHandler


    ''' <summary>
    ''' The final response if the wiindow should be closed.
    ''' </summary>
    Public Event CloseHostApplicationWindow As CloseHostApplicationWindowEventHandler


    ''' <summary>
    ''' Fired if the focused node is changing on any page.
    ''' </summary>
    Public Event OnCEFFocusedNodeChanged As OnCEFFocusedNodeChangedEventHandler

    ''' <summary>
    ''' Fired when the javascript tries to open a file open dialogue
    ''' </summary>
    Public Event OnCEFFileDialog As OnCEFFileDialogEventHandler

    ''' <summary>
    ''' Represents a keyboard event.
    ''' </summary>
    Public Event OnCEFKeyEvent As OnCEFKeyEventEventHandler

End Class
