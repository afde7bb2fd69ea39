' Holds the run-time state and the designer-declared controls of a Windows Forms window that hosts
' a CefSharp browser. The private fields start out with fixed defaults: flags are False, counters
' and coordinates are zero, text is empty and object references are Nothing. A few fields start
' elsewhere, namely portrait orientation, the full chrome style, a scale of 1.0 and a device ID of
' -1. The constructor builds the controls, and Dispose releases the component container before the
' base form tears itself down.
Option Strict On

Imports System.Drawing.Printing
Imports System.IO
Imports Microsoft.Win32
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.Web

Imports Electrichromium1916
Imports CefSharp
Imports CefSharp.WinForms

Imports XDMessaging

Imports ElectricPlum.CEFWrapper


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class test
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The context-menu coordinates and the custom width and height all start at zero, and
    ''' _customDimensions starts False, so a new form has no custom size.
    ''' </summary>
    Private _contextMenuX As Integer = 0
    Private _contextMenuY As Integer = 0
    Private _customDimensions As Boolean = False
    Private _customW As Integer = 0
    Private _customH As Integer = 0
    Private _customUA As String = ""

    Private _fullScreenDesktop As Boolean = False
    Private _xPosBeforeFullScreenWasOn As Integer = 0
    Private _yPosBeforeFullScreenWasOn As Integer = 0
    ''' <summary>
    ''' This field has no initializer, so until it is assigned it holds the zero value of the
    ''' BrowserChromeStyles enum. That need not equal the chrome_All default given to
    ''' _browserChromeStyle.
    ''' </summary>
    Private _browserChromeStyleBeforeFullScreen As PublicEnums.BrowserChromeStyles
    Private _resURL As String = ""
    Private _stopListening As Boolean = False
    Private _saveThumbOnNextNav As Boolean = False
    Private _skipSendingAllProcessMessages As Boolean = False
    ''' <summary>
    ''' &amp;H400 is 1024, the Windows base for private window messages. Application-defined message
    ''' numbers are built upward from it, for example WM_USER + 1 = 1025.
    ''' </summary>
    Private Const WM_USER As Integer = &H400
    Private Const ADMIN_CONSOLE_WINDOW_TITLE As String = "electric plum HTML5.Assist"
    Private _skin As skin = Nothing
    Private _scale As Double = 1.0
    Private _multiThreadedMessageLoop As Boolean = True
    Private XDBroacast As IXDBroadcaster
    Private _XDMessagingClient As XDMessaging.XDMessagingClient

    ''' <summary>
    ''' The form starts in portrait orientation, and _forceLandScape below starts False.
    ''' </summary>
    Private _orientation As orientations = orientations.orient_Portrait
    Private _drag As Boolean = False
    Private _mouseX As Integer = 0
    Private _mouseY As Integer = 0
    Private _prevWidth As Integer = 0
    Private _prevHt As Integer = 0
    Private _prevX As Integer = 0
    Private _prevY As Integer = 0
    Private _navCount As Integer = 0
    Private _simTouchEvents As Boolean = False
    Private _completedAPageLoad As Boolean = False
    Private _adminFound As Boolean = False
    Private _devToolsActive As Boolean = False
    Private _restartingAChildSimulator As Boolean = False
    Private _projectStartPageFullPath As String = ""
    Private _projectStartPageIsURL As Boolean = False
    Private _projectLaunchType As String = "file"
    Private _forceLandScape As Boolean = False
    ''' <summary>
    ''' Because this field is WithEvents, any Handles clauses on it attach when a new frmMap
    ''' instance is assigned and detach when the field is set back to Nothing.
    ''' </summary>
    Private WithEvents _mapForm As frmMap = Nothing
    Private _browserChromeStyle As PublicEnums.BrowserChromeStyles = PublicEnums.BrowserChromeStyles.chrome_All
    Private _XDBroadcaster As XDMessaging.IXDBroadcaster
    Private WithEvents _xdSubscribedChannels As New List(Of String)
    Private _linkedInstances As Integer = 0
    Private _loadingPage As Boolean = False
    Private _navigateURLRequest As String = ""
    Private _supressBroadcastingNavigateMessage As Boolean = False
    Private WithEvents _subclass As Subclass = Nothing
    Private _desktopBrowserMode As Boolean = False
    Private _chromeBottonVisible As Boolean = True
    Private _fullScreen As Boolean = False
    Private _fullScreenWindowsDesktopMode As Boolean = False
    Private _pageRequestedFullScreenViaMetaTag As Boolean = False
    Private _commandBarState As commandBarState = commandBarState.commandBar_Standard
    Private _newPanelHeight As Integer = 0
    Private _newPanelVisible As Boolean = True
    Private _showOverlayOnNav As Boolean = True
    Private _betaMessageID As String = ""
    Private _trialMessageID As String = ""
    Private _deviceMenu As CefMenuModel = Nothing
    Private _model As CefMenuModel = Nothing
    Private _canGoBack As Boolean = False
    Private _canGoForward As Boolean = False
    Private _activeDevice As Device = Nothing
    ''' <summary>
    ''' The device ID starts at -1, unlike the other Integer fields, which start at zero.
    ''' </summary>
    Private _originalDeviceID As Integer = -1
    Private _initialLaunch As Boolean = False
    Private _userToggledNavBar As Boolean = False
    Private _fromNavBar As Boolean = False
    Private _thisProject As HTMLAssistProject = Nothing
    Private _lastMouseX As Integer = 0
    Private _lastMouseY As Integer = 0
    Private _didInitialRefresh As Boolean = False
    Private _noteMoveID As String = ""
    Private _codeEditor As String = ""
    Private _saveFormCaption As String = ""
    ''' <summary>
    ''' This watcher starts as Nothing. Being WithEvents, its handlers bind only once an actual
    ''' FileSystemWatcher is assigned.
    ''' </summary>
    Private WithEvents _projectFolderFileSystemWatcher As FileSystemWatcher = Nothing

    ''' <summary>
    ''' InitializeComponent runs first in the constructor, so the controls exist before any later
    ''' code on the new instance uses them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base form's Dispose run even if disposing the component
        ' container throws.
        Try
            ' When disposing is False the call comes from finalization, so the managed container
            ' is left alone. AndAlso also skips the call when no container was ever created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' MyBase.Dispose receives the same disposing flag, so the base form can make the same
            ' managed-or-finalizer distinction.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each control is declared Friend WithEvents, so code in the same assembly can reach it and
    ''' event handlers bind through Handles clauses.
    ''' </summary>
    Friend WithEvents mnuReload As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuReloadStartPage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuRestart As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuClearCache As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPrint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSaveScreenShot As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewSource As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditPage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuSimulate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNewInstance As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuChromeDisplayMode As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowAllChromeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowCompactChromeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NoChromeFullScreenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRotate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRotateAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuGeolocation As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ShowDeveloperToolsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BrowserRuntimeSettingsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents HTML5AssistSettingsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    ''' <summary>
    ''' A Windows Forms Timer raises Tick on the UI thread, so its handlers can touch these controls
    ''' without marshalling.
    ''' </summary>
    Friend WithEvents tmrStartup As System.Windows.Forms.Timer
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    ''' <summary>
    ''' TextBox1 and Label1 keep designer-default names, which gives no hint of their role; only
    ''' their declared types are known from this part.
    ''' </summary>
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CloseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFullScreenDesktop As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InspectElementMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FindMenuItem As System.Windows.Forms.ToolStripMenuItem
#End Region

End Class
