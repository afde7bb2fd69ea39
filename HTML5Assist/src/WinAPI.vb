' Declares two user32 functions for managed code: LockWindowUpdate suspends or resumes drawing of
' a window, and PostMessage queues a window message without waiting.
Imports System.Runtime.InteropServices

Module WinAPI
    <DllImportAttribute("user32.dll")> _
    Public Function LockWindowUpdate(ByVal hWndLock As IntPtr) As Boolean
    End Function

    Declare Auto Function PostMessage Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal Msg As UInteger, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Boolean

End Module
