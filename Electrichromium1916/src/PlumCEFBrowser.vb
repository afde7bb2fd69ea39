' Declares a Windows Forms user control that hosts a CEF browser and implements the CEF handler
' interfaces itself, so this one control receives the life-span, load, display, keyboard, focus,
' request, menu, download, dialog, drag and V8 callbacks. Its fields hold the state those
' callbacks share: the browser, host and window handle, the client, window info and settings for
' the main view and the developer tools view, JavaScript bindings, zoom and shrink-to-fit
' measurements, and scheme factories. InitializeComponent suspends layout, enables dropping onto
' the control, scales it by font and gives it a starting size of 558 by 411 pixels.
Imports System.Drawing.Imaging
Imports ElectricPlum.CEFWrapper
Imports System.Runtime.InteropServices.ComTypes
Imports System.Web.Script.Serialization
Imports System.Web
Imports System.IO.Compression


<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class PlumCEFBrowser
    Inherits System.Windows.Forms.UserControl
    Implements ICefAppHandler,
               ILifeSpanHandler,
               ILoadHandler,
               IDisplayHandler,
               IKeyboardHandler,
               IFocusHandler,
               IRequestHandler,
               IContextMenuHandler,
               IDownloadHandler,
               IBroserProcessHandler,
               IRenderProcessHandler,
               IDialogHandler,
               IPlumCefClient,
               IPlumCefV8Handler,
               IGeolocation,
               IJSDialog,
               IDragHandler,
               ICallHostCode

#Region "Private State Vars"

    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' The standard URL of the empty page, which a browser loads without any network request.
    ''' </summary>
    Private Const ABOUT_BLANK = "about:blank"
    Private _findingActive As Boolean

    Private _currentFindText As String

    Private _okToCloseWindowsForm As Boolean
    Private _navigatingSynchronously As Boolean

    ''' <summary>
    ''' A Dictionary allows one entry per key: Add with an existing key throws, while assigning
    ''' through the indexer overwrites the earlier value.
    ''' </summary>
    Private _jsCallQueue As Dictionary(Of String, String)

    Private _framesLoaded As Integer

    Private _loadingDoc As Boolean
    Private _firedOnDomContentLoaded As Boolean

    Private _aboutBlankLoaded As Boolean

    Private _onAfterCreatedFired As Boolean

    Private _pendingNaviRequestURL As String

    ''' <summary>
    ''' Auto-implemented properties start as Nothing until the host assigns them.
    ''' </summary>
    Public Property userStyles As String
    Public Property userAgent As String

    Public Property simulationMode As Boolean


#End Region

#Region "Exposed Electric Plum events"

    ''' <summary>
    ''' Each event is declared with a delegate type; a RaiseEvent with no subscriber does nothing,
    ''' so the host need not handle any of them.
    ''' </summary>
    Event AllowStandardBackForwardNavigation As AllowStandardBackForwardNavigationEventHandler
    Event DevToolsClose As DevToolsCloseEventHandler
    Event BrowserClick As BrowserClickEventHandler
    Event PageRequestsFullScreen As PageRequestsFullScreenEventHandler

#End Region

#Region "Electric Plum State"

    Dim _sourceVisitor As GetPageSource
    Dim _v8Handler As PlumCEFV8Handler
    Dim _jss As JavaScriptSerializer

    Dim _epObj As CefV8Value
    Dim _marshalFunction As CefV8Value
    Dim _retValOnWindow As CefV8Value
    Dim _browserIDValue As CefV8Value
    Dim _devToolsMode As Boolean

    Dim _singleProcessMode As Boolean

    Dim _multiThreadedMessageLoop As Boolean

    Dim _focusIsOnEditableNode As Boolean

    Dim _simulateTouchEvents As Boolean

    ''' <summary>
    ''' A public field, so hosting code can read or clear the full-screen request directly.
    ''' </summary>
    Public pageRequestedFullScreen As Boolean

    Dim _useSecuritySandbox As Boolean

    Public _nativeCodeHandler As INativeCode

#End Region


    Private _cefclient As PlumCEFClient

    Private _didShutdown As Boolean

    ''' <summary>
    ''' With WithEvents, methods that have Handles clauses get this Subclass's events; assigning a
    ''' new instance moves those handlers to it, and assigning Nothing detaches them.
    ''' </summary>
    Friend WithEvents _subclass As Subclass ' To subclass the window that contains

    Friend WithEvents _subclassRender As Subclass

    Private _subclassed As Boolean

    Public renderWindowHandle As IntPtr

    Private _mustHookChromeRenderWidgetHostHWND As Boolean

    Dim _cefwindowInfo As CefWindowInfo
    Dim _cefBrowserSettings As CefBrowserSettings

    Dim _devToolsWindowInfo As CefWindowInfo
    Dim _devToolsClient As PlumCEFClient
    Dim _devToolsClientSettings As CefBrowserSettings

    Dim _cefBrowser As CefBrowser
    Dim _cefBrowserHost As CefBrowserHost
    Dim _cefBrowserWindowHandle As IntPtr

    Dim _uniqueID As String

    Private _zoomLevel As Double
    Private _zoomLevelPending As Double


    Private _shrinkToFit As Boolean

    Public _RESSchemeFactory As CustomSchemeFactory_RES
    Public _XHRSchemeFactory As CustomSchemeFactory_XHR

    Private _registeredSchemeHandlers As Boolean

    Private _UserCustomSchemeFactories As List(Of CustomSchemeFactory_USER)

#Region "Shrink to Fit variables"

    Private _documentWidth As Integer

    Private _documentHeight As Integer

    Private _skipShrink As Boolean

    ''' <summary>
    ''' Starts at 0.0 rather than 1.0, as numeric fields default to zero until assigned.
    ''' </summary>
    Private _currentScale As Double

    Private _saveWidth As Integer

    Private _saveHeight As Integer

    Private _doingScrollAdjust As Boolean

#End Region


    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'PlumCEFBrowser
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Name = "PlumCEFBrowser"
        Me.Size = New System.Drawing.Size(558, 411)
        Me.ResumeLayout(False)

    End Sub

End Class
