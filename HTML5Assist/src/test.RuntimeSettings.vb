Option Compare Text

Imports System.Runtime.InteropServices
Imports ElectricPlum.CEFWrapper
Imports XDMessaging

Partial Public Class test
    Inherits System.Windows.Forms.Form

    Private WithEvents _xd As IXDListener

    ''' <summary>
    ''' Runs while the embedded browser runtime is being configured, so messaging, project loading
    ''' and the cache path must all be settled here, before the browser starts.
    ''' </summary>
    Private Sub PlumCEFBrowser1_GetRuntimeSettings(ByVal settings As ElectricPlum.CEFWrapper.CefSettings) Handles PlumCEFBrowser1.GetRuntimeSettings
        _XDMessagingClient = New XDMessagingClient()
        ' The listener and broadcaster both use HighPerformanceUI mode; if one mode is changed,
        ' change the other too, or instances will not hear each other.
        _xd = _XDMessagingClient.Listeners.GetListenerForMode(XDTransportMode.HighPerformanceUI)
        _XDBroadcaster = _XDMessagingClient.Broadcasters.GetBroadcasterForMode(XDTransportMode.HighPerformanceUI)
        _multiThreadedMessageLoop = True
        settings.MultiThreadedMessageLoop = True
        settings.SingleProcess = False
        loadGlobalSettings()
        If applicationMode = PublicEnums.AppMode.appMode_IDE Then
            settings.SingleProcess = False '(stops making new instances)
            If _thisProject Is Nothing AndAlso gProjectGUID = "" Then
                gProjectGUID = "3F32DD01-4B6F-45BA-B8CD-34D56FE9EB5A" ' the ad-hoc instance, as /BLANK
            End If
            If _thisProject Is Nothing Then
                If Not loadProject() Then
                    ' If the project fails to load, the mode drops to project admin, but the rest
                    ' of this IDE branch still runs. With no project, the cache setup below is
                    ' skipped.
                    applicationMode = PublicEnums.AppMode.appMode_ProjectAdmin
                End If
            End If
            PlumCEFBrowser1.simulateTouchEvents = _simTouchEvents
            If Not _thisProject Is Nothing Then
                'work out if we should have a fresh browser cache
                If (Val(dataAccess.getProjectPref(_thisProject.guid, "clearCacheOnStartup", "0")) = 1 OrElse Val(dataAccess.getProjectPref(_thisProject.guid, "clearCacheThisTime", "0")) = 1) AndAlso isMainInstance() Then 'is project pref
                    createProjectCacheFolder(True) '(delete cache, if any) 
                Else
                    createProjectCacheFolder(False)
                End If
                ' This reset must come after the check above. It is what limits
                ' "clearCacheThisTime" to a single start-up.
                If Val(dataAccess.getProjectPref(_thisProject.guid, "clearCacheThisTime", "0")) = 1 Then dataAccess.setProjectPref(_thisProject.guid, "clearCacheThisTime", "0") 'make sure this cache clear is only per-session.
                If isMainInstance() Then 'only the first instance should have a cache path, otherwise we can get lots of errors if multiple instances write/read from the same cache.
                    ' Instances other than the main one get no cache path here.
                    settings.CachePath = IO.Path.Combine(_thisProject.folder, "HTML5Assist_Browser_Cache")
                Else
                End If
            End If
        Else
            If weWereLaunchedByASimulator() Then
                ' This instance serves as a background helper: a 1x1 window, left out of the
                ' taskbar and moved off the visible screen.
                Me.Width = 1
                Me.Height = 1
                Me.ShowInTaskbar = False
                Me.MaximizeBox = False
                Me.Text = getAppTitle() & " - Process Sandbox Manager"
                Me.Top = -32000
                Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedToolWindow
            Else
                ' Outside IDE mode, every project shares one cache folder under the user's local
                ' application data.
                settings.CachePath = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "HTML5Assist\cache")
                _multiThreadedMessageLoop = True
            End If
        End If
    End Sub

End Class
