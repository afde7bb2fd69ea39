' Plain stand-in for ElectricPlum.CEFWrapper, the .NET wrapper of the Chromium Embedded Framework
' that the browser control is built on. It renders nothing: it keeps the state a browser keeps and
' calls the application's handlers back as the runtime would. This file holds the plain value
' types and the callbacks that carry a handler's answer back to the runtime.
Imports System.Collections.Specialized

Public Enum CefProcessId
    Browser = 0
    Renderer = 1
End Enum

Public Enum CefState
    [Default] = 0
    Enabled = 1
    Disabled = 2
End Enum

Public Enum CefReturnValue
    Cancel = 0
    [Continue] = 1
    ContinueAsync = 2
End Enum

Public Enum CefErrorCode
    None = 0
    Failed = -2
    Aborted = -3
    FileNotFound = -6
    ConnectionRefused = -102
    NameNotResolved = -105
    UnknownUrlScheme = -302
End Enum

Public Enum CefNavigationType
    LinkClicked = 0
    Other = 5
End Enum

Public Enum CefTerminationStatus
    AbnormalTermination = 0
End Enum

Public Enum CefWindowOpenDisposition
    Unknown = 0
End Enum

Public Enum CefJSDialogType
    Alert = 0
    Confirm = 1
    Prompt = 2
End Enum

Public Enum CefFileDialogMode
    Open = 0
End Enum

Public Enum CefEventFlags
    None = 0
    ShiftDown = 2
    ControlDown = 4
    AltDown = 8
End Enum

Public Enum CefKeyEventType
    RawKeyDown = 0
    KeyUp = 2
End Enum

Public Enum CefFocusSource
    Navigation = 0
    System = 1
End Enum

Public Enum CefDragOperationsMask
    None = 0
End Enum

' Types that only appear in handler signatures; nothing here produces them.
Public Class CefSslInfo
End Class
Public Class CefWebPluginInfo
End Class
Public Class CefCookie
End Class
Public Class CefResourceBundleHandler
End Class
Public Class CefSchemeRegistrar
End Class
Public Class CefFileDialogCallback
End Class
Public Class CefGeolocationCallback
End Class
Public Class CefDragData
End Class
Public Class CefPopupFeatures
End Class
Public Class CefV8Exception
End Class
Public Class CefV8StackTrace
End Class
Public Class CefDomNode
End Class

Public Class CefSettings
    Public Property MultiThreadedMessageLoop As Boolean
    Public Property SingleProcess As Boolean
    Public Property CachePath As String = ""
    Public Property NoSandbox As Boolean
End Class

Public Class CefBrowserSettings
    Public Property ApplicationCache As CefState
    Public Property Databases As CefState
    Public Property JavaScript As CefState
    Public Property Plugins As CefState
    Public Property WebGL As CefState
End Class

''' <summary>Command-line switches handed to the application before the runtime starts.</summary>
Public Class CefCommandLine
    Private ReadOnly _switches As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

    Public Sub AppendSwitch(name As String, Optional value As String = "")
        _switches(name) = value
    End Sub

    Public Function HasSwitch(name As String) As Boolean
        Return _switches.ContainsKey(name)
    End Function
End Class

Public Class CefWindowInfo
    Friend ParentHandle As IntPtr
    Friend Bounds As System.Drawing.Rectangle
    Friend WindowName As String = ""
    Friend IsPopup As Boolean

    Public Sub SetAsChild(parentHandle As IntPtr, rect As System.Drawing.Rectangle)
        Me.ParentHandle = parentHandle
        Bounds = rect
        IsPopup = False
    End Sub

    Public Sub SetAsPopup(parentHandle As IntPtr, windowName As String)
        Me.ParentHandle = parentHandle
        Me.WindowName = windowName
        IsPopup = True
    End Sub
End Class

Public Class CefRequest
    Private _headers As New NameValueCollection

    Public Sub New(url As String)
        Me.Url = url
        _headers.Add("Accept", "text/html,application/xhtml+xml,*/*")
    End Sub

    Public Property Url As String
    Public Property Method As String = "GET"

    Public Function GetHeaderMap() As NameValueCollection
        Return _headers
    End Function

    Public Sub SetHeaderMap(headers As NameValueCollection)
        _headers = New NameValueCollection(headers)
    End Sub

    Public Sub Dispose()
    End Sub
End Class

Public Class CefResponse
    Public Property Status As Integer
    Public Property StatusText As String = ""
    Public Property MimeType As String = ""
End Class

Public Class CefListValue
    Private ReadOnly _values As New List(Of Object)

    Private Sub SetValue(index As Integer, value As Object)
        Do While _values.Count <= index
            _values.Add(Nothing)
        Loop
        _values(index) = value
    End Sub

    Public Function GetString(index As Integer) As String
        Return If(index < _values.Count AndAlso _values(index) IsNot Nothing, _values(index).ToString(), "")
    End Function

    Public Function GetInt(index As Integer) As Integer
        Return If(index < _values.Count AndAlso TypeOf _values(index) Is Integer, CInt(_values(index)), 0)
    End Function

    Public Sub SetString(index As Integer, value As String)
        SetValue(index, value)
    End Sub

    Public Sub SetInt(index As Integer, value As Integer)
        SetValue(index, value)
    End Sub
End Class

Public Class CefProcessMessage
    Public ReadOnly Property Name As String
    Public ReadOnly Property Arguments As New CefListValue

    Private Sub New(name As String)
        Me.Name = name
    End Sub

    Public Shared Function Create(name As String) As CefProcessMessage
        Return New CefProcessMessage(name)
    End Function
End Class

''' <summary>Lets a resource handler say that its response is ready.</summary>
Public Class CefCallback
    Friend Cancelled As Boolean

    Public Sub [Continue]()
        Cancelled = False
    End Sub

    Public Sub Cancel()
        Cancelled = True
    End Sub
End Class

Public Class CefRequestCallback
End Class

''' <summary>Carries the credentials a handler supplies for a server that asks for them.</summary>
Public Class CefAuthCallback
    Friend UserName As String
    Friend Password As String
    Friend Answered As Boolean

    Public Sub [Continue](username As String, password As String)
        Me.UserName = username
        Me.Password = password
        Answered = True
    End Sub

    Public Sub Cancel()
        Answered = False
    End Sub
End Class

''' <summary>A key going down or up in the browser's window: its Windows key code and the modifier keys held.</summary>
Public Class CefKeyEvent
    Public Property EventType As CefKeyEventType
    Public Property WindowsKeyCode As Integer
    Public Property Modifiers As CefEventFlags
End Class

''' <summary>Where a context menu was asked for, in the browser window's coordinates.</summary>
Public Class CefContextMenuParams
    Public ReadOnly Property XCoord As Integer
    Public ReadOnly Property YCoord As Integer

    Friend Sub New(x As Integer, y As Integer)
        XCoord = x
        YCoord = y
    End Sub
End Class

''' <summary>The items of a context menu, as command identifiers and labels.</summary>
Public Class CefMenuModel
    Friend ReadOnly Items As New List(Of KeyValuePair(Of Integer, String))

    Public ReadOnly Property Count As Integer
        Get
            Return Items.Count
        End Get
    End Property

    Public Function Clear() As Boolean
        Items.Clear()
        Return True
    End Function
End Class

''' <summary>Carries the answer to a page's alert, confirm or prompt back to the script.</summary>
Public Class CefJSDialogCallback
    Friend Success As Boolean
    Friend UserInput As String

    Public Sub [Continue](success As Boolean, userInput As String)
        Me.Success = success
        Me.UserInput = userInput
    End Sub
End Class

''' <summary>A file being downloaded: how far it has come.</summary>
Public Class CefDownloadItem
    Public Property ReceivedBytes As Long
    Public Property IsComplete As Boolean
End Class

''' <summary>Says where a download is written; a download never continued is not written.</summary>
Public Class CefBeforeDownloadCallback
    Friend Path As String

    Public Sub [Continue](downloadPath As String, showDialog As Boolean)
        Path = downloadPath
    End Sub
End Class

Public Class CefDownloadItemCallback
End Class
