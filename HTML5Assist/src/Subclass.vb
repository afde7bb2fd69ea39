Imports System.Windows.Forms

''' <summary>
''' Subclasses a window handle so the owner can inspect, change or swallow its messages.
''' </summary>
Public Class Subclass
    Inherits NativeWindow

    ' Allow the class to raise a callback event for our container
    ' and the container access to the underlying System.Windows.Forms.MESSAGE structure
    Public Event CallBackProc(ByRef m As Message, ByRef cancel As Boolean)

    Private m_Subclassed As Boolean = False
    Public Sub New(ByVal handle As IntPtr)
        ' Messages are routed here from construction, but the event is raised only after SubClass
        ' is set True.
        AssignHandle(handle)
    End Sub
    Public Property SubClass As Boolean
        Get
            Return m_Subclassed
        End Get
        Set(ByVal value As Boolean)
            m_Subclassed = value
        End Set
    End Property
    Protected Overrides Sub WndProc(ByRef m As Message)
        ' An exception in a handler is swallowed. The message still reaches MyBase unless cancel
        ' was already set.
        On Error Resume Next
        Dim cancel_callback As Boolean = False

        If m_Subclassed Then RaiseEvent CallBackProc(m, cancel_callback)

        ' A handler setting cancel True stops default processing of this message.
        If Not cancel_callback Then MyBase.WndProc(m)
    End Sub
End Class
