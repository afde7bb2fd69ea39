' Drives the simulator form's menus, window shape and dragging, screenshots, dev tools, find,
' full-screen mode and the messages exchanged between running instances. Option Compare Text makes
' every = comparison and Select Case in this file ignore case. .NET methods such as Contains and
' EndsWith still match case exactly. Menu handlers call the do* helpers, which act on
' PlumCEFBrowser1 and on form fields shared with the rest of the class, such as _devToolsActive,
' _restartingAChildSimulator and _fullScreenDesktop. A restart runs in two steps: the simulator
' closes and broadcasts "restart" over XDMessaging, and the ProjectAdmin instance relaunches it
' from _xd_MessageReceived.
Option Compare Text

Imports System.Web.Script.Serialization
Imports XDMessaging

Partial Public Class test
    Inherits System.Windows.Forms.Form

#Region "Private Classes, Enums, and Declarations"

    ''' <summary>
    ''' Delegate signatures for running calls on the form's UI thread through Invoke.
    ''' CloseAppDelegate is used this way when a closeAll message arrives, because XDMessaging
    ''' events may be raised off the UI thread.
    ''' </summary>
    Private Delegate Sub CallNativeCodeDelegate(ByVal method As String, ByVal args As Dictionary(Of String, Object), ByVal retArgs As Dictionary(Of String, Object))
    Private Delegate Sub CloseAppDelegate()
    Private Delegate Sub ReloadPageDelegate()
    Private Delegate Sub InstallFileSystemWatchersDelegate()

    Private Enum commandBarState As Integer
        commandBar_Standard = 1
        commandBar_Compact = 2
        commandBar_Off = 3
        commandBar_FastForward = 4
    End Enum

    Private Enum orientation As Integer
        orient_Portrait = 1
        orient_Landscape = 2
    End Enum

    ''' <summary>
    ''' Compared against _orientation in DrawString to decide whether the device label is drawn
    ''' horizontally or vertically.
    ''' </summary>
    Private Enum orientations As Integer
        orient_Portrait = 1
        orient_Landscape = 2
    End Enum

#End Region

#Region "Form Events"

    Private Sub tmrStartup_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrStartup.Tick

        ' The timer is disabled first, so this startup work runs only once.
        tmrStartup.Enabled = False

        PlumCEFBrowser1.RefreshWindowDimensions()
        ' Shrinking the width by one pixel and growing it back forces two resizes.
        ' RefreshWindowDimensions is called around each one so the browser picks up the final size
        ' before it is docked to fill the form.
        Me.Width = Me.Width - 1
        PlumCEFBrowser1.RefreshWindowDimensions()
        Me.Width = Me.Width + 1
        PlumCEFBrowser1.RefreshWindowDimensions()
        _initialLaunch = False
        PlumCEFBrowser1.RefreshWindowDimensions()
        PlumCEFBrowser1.Dock = DockStyle.Fill

        ' The project admin window stops here, so the forced landscape rotation applies only to
        ' simulator windows.
        If (applicationMode = AppMode.appMode_ProjectAdmin) Then
            Exit Sub
        End If

        If (_forceLandScape) Then
            doRotate90(False, False)
            _forceLandScape = False
        End If

    End Sub

    Private Sub doNav(ByVal addr As String)
        ' _navCount counts every navigation started through this helper; the watcher reload and
        ' other direct Navigate calls are not counted.
        _navCount += 1
        PlumCEFBrowser1.Navigate(addr)
    End Sub

#End Region

#Region "Menu Events"

    Private Sub BrowserRuntimeSettingsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrowserRuntimeSettingsToolStripMenuItem.Click

        Dim rt As New frmRuntimeSettings
        rt.projectGUID = _thisProject.guid

        If (rt.ShowDialog() = Windows.Forms.DialogResult.OK) Then

            If (rt.dirty) Then

                If (MessageBox.Show("Project settings changes require a restart.  Would you like to restart this process?", getAppTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes) Then
                    ' The flag is set before Close so it is already true while the form closes.
                    ' The restart message goes out afterwards, and End then stops the process at
                    ' once. The admin instance's restart handling relaunches the project, but only
                    ' when the message's first field parses as a GUID.
                    _restartingAChildSimulator = True
                    Me.Close()
                    sendGlobalMessage("restart")
                    End
                End If
            End If
        End If

        ' This check sits outside the OK branch, so a device change reported by the dialog is
        ' applied even when the dialog was not confirmed. The device is looked up in getAllDevices
        ' using the project's activeDevice preference, with "0" when none is stored. The thumbnail
        ' is then saved again to match.
        If (rt.deviceDirty) Then
            _activeDevice = dataAccess.getAllDevices()(dataAccess.getProjectPref(_thisProject.guid, "activeDevice", "0"))
            doLoadDevice(_activeDevice.id, Nothing, True, False)
            doSaveThumbNail()
        End If

    End Sub

    Private Sub reloadStartPage()

        ' An empty start path means no start page is known, so nothing is loaded.
        If (_projectStartPageFullPath.Length > 0) Then
            doNav(_projectStartPageFullPath)
        End If

    End Sub

    Private Sub mnuReloadStartPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuReloadStartPage.Click
        reloadStartPage()
    End Sub

    Private Sub mnuRestart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRestart.Click
        _restartingAChildSimulator = True
        Me.Close()
        sendGlobalMessage("restart")
        End
    End Sub

    Private Sub mnuClearCache_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuClearCache.Click
        _restartingAChildSimulator = True
        Me.Close()
        sendGlobalMessage("restart_clear")
        End
    End Sub

    Private Function weWereLaunchedByASimulator() As Boolean
        ' A non-empty gForceAddGUID marks an admin window opened on behalf of a simulator.
        ' projectClose handling uses this to close the window once no instances remain.
        Return (gForceAddGUID.Length > 0)
    End Function

    Private Function isGUID(ByVal s As String) As Boolean
        Dim d As New Guid
        Try
            ' The check relies on the Guid constructor throwing. Empty or malformed text, or
            ' Nothing, lands in the Catch and yields False.
            d = New Guid(s)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Sub HTML5AssistSettingsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HTML5AssistSettingsToolStripMenuItem.Click
        Dim g As New frmGlobalPrefs
        g.ShowDialog()
        ' The code editor preference is re-read after every visit to the dialog, with notepad.exe
        ' as the fallback. The device is reloaded only when the dialog reports changes.
        _codeEditor = dataAccess.getGlobalPref("codeEditor", "notepad.exe")
        If (g.Dirty) Then
            doLoadDevice(_activeDevice.id, Nothing, True, False)
            doSaveThumbNail()
        End If
    End Sub

    Private Sub PlumCEFBrowser1_DevToolsClose() Handles PlumCEFBrowser1.DevToolsClose
        _devToolsActive = False
    End Sub

    Private Sub doShowDevTools()

        ' Only one dev tools window is opened at a time. The flag is cleared again by the
        ' DevToolsClose event handler above.
        If (_devToolsActive) Then
            Exit Sub
        End If

        Dim c As String = ""
        If (Not _thisProject Is Nothing) Then
            c = getAppTitle() & " Developer Tools - " & _thisProject.name
        Else
            c = getAppTitle() & " Developer Tools"
        End If

        PlumCEFBrowser1.showDevTools(c, Me.Handle)
        _devToolsActive = True

    End Sub

    Private Sub doShowDevToolsInspectElement(ByVal x As Integer, y As Integer)

        ' Same single-window guard as doShowDevTools. When dev tools are already open, the inspect
        ' request at x, y is ignored.
        If (_devToolsActive) Then
            Exit Sub
        End If

        Dim c As String = ""
        If (Not _thisProject Is Nothing) Then
            c = getAppTitle() & " Developer Tools - " & _thisProject.name
        Else
            c = getAppTitle() & " Developer Tools"
        End If

        PlumCEFBrowser1.showDevToolsInspectElement(c, Me.Handle, x, y)
        _devToolsActive = True

    End Sub

    Private Sub doSaveScreenShot(Optional ByVal fileName As String = "")

        Try

            ' With no file name given, the user picks one. Cancelling, or confirming with an empty
            ' name, ends the method without a capture.
            If (fileName.Length = 0) Then
                Dim s As New SaveFileDialog
                s.Filter = "PNG Image|*.png"
                s.Title = "Save Screen Shot"
                If (s.ShowDialog() = DialogResult.OK) Then
                    If (s.FileName = "") Then
                        Exit Sub
                    End If
                Else
                    Exit Sub
                End If
                Dim t As Integer = System.Environment.TickCount
                ' The loop keeps processing window messages until more than 1001 ms have passed,
                ' so the form can repaint after the dialog closes and before the capture.
                Do Until System.Environment.TickCount - t > 1001
                    myDoEvents(False)
                Loop
                fileName = s.FileName
            End If

            System.Threading.Thread.Sleep(100)

            PlumCEFBrowser1.saveScreenShot(fileName, False)

            ' The saved image is opened in the desktop's default viewer unless the global
            ' screenShotOpen preference is something other than its default "1".
            If (dataAccess.getGlobalPref("screenShotOpen", "1") = "1") Then
                ' A document is not started itself under mono: the desktop's opener opens it.
                If Environment.OSVersion.Platform = PlatformID.Unix Then System.Diagnostics.Process.Start("xdg-open", Chr(34) & fileName & Chr(34)) Else System.Diagnostics.Process.Start(fileName)
            End If

        Catch ex As Exception
            ' Any failure in the dialog, the capture or the viewer launch is reported in a message
            ' box rather than propagated.
            MsgBox(ex.Message, vbOKOnly + vbExclamation, getAppTitle())
        End Try

    End Sub

    Private Sub mnuSaveScreenShot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSaveScreenShot.Click
        doSaveScreenShot()
    End Sub

    ''' <summary>
    ''' The wait lets the page render for at least the given delay (250 ms by default) while
    ''' messages are processed. The image goes to thumbnailsDirectory and is named after the project
    ''' GUID, so each save replaces that project's previous thumbnail.
    ''' </summary>
    Private Sub doSaveThumbNail(Optional ByVal delay As Integer = 250)
        Dim t As Integer = System.Environment.TickCount
        Do Until System.Environment.TickCount - t > delay
            My.Application.DoEvents()
        Loop
        Dim f As String = System.IO.Path.Combine(thumbnailsDirectory, _thisProject.guid & ".png")
        PlumCEFBrowser1.saveScreenShot(f, True)
    End Sub

    Private Sub doShowAddressBar()
        If (Not Panel1.Visible) Then
            Panel1.Visible = True
        End If
        ' The panel is raised to at least 32 pixels so the address text box fits.
        If (Panel1.Height < 32) Then
            Panel1.Height = 32
        End If
        TextBox1.Visible = True
        TextBox1.Focus()
    End Sub

    Private Sub mnuGeolocation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGeolocation.Click
        ' Each click creates a new map form, and the map form reports back through the three
        ' public methods below.
        _mapForm = New frmMap
        _mapForm.parentSimulator = Me
        If (Not _thisProject Is Nothing) AndAlso (applicationMode = AppMode.appMode_IDE) Then
            _mapForm.projectName = _thisProject.name
        End If
        _mapForm.Show()
    End Sub

    Public Sub updateLatLonFromGeoUI(ByVal lat As String, ByVal lon As String)
        ' Coordinates are saved as project preferences only in IDE mode with a project loaded;
        ' otherwise the values are dropped.
        If (Not _thisProject Is Nothing) AndAlso (applicationMode = AppMode.appMode_IDE) Then
            dataAccess.setProjectPref(_thisProject.guid, "lat", lat)
            dataAccess.setProjectPref(_thisProject.guid, "lon", lon)
        End If
    End Sub

    Public Sub getUserLatLon(ByRef lat As String, ByRef lon As String)
        ' Outside IDE mode, or with no project, lat and lon are left exactly as the caller passed
        ' them. Otherwise the stored values are used, falling back to fixed default coordinates.
        If (Not _thisProject Is Nothing) AndAlso (applicationMode = AppMode.appMode_IDE) Then
            lat = dataAccess.getProjectPref(_thisProject.guid, "lat", "32.87636771083993")
            lon = dataAccess.getProjectPref(_thisProject.guid, "lon", "-79.77908196425437")
        End If
    End Sub

    Public Sub mapUIClose()
        ' Called by the map form when it closes, so the dead form is no longer referenced.
        _mapForm = Nothing
    End Sub

#End Region

#Region "Device Skin"

    Private Sub drawCustomFormRegion(ByVal ratio As Integer)
        Dim screencount As Integer = Screen.AllScreens.Length
        Dim screeninfo As New Rectangle
        Dim rightBorder As Integer = 0
        ' With more than one screen, the right-hand limit is the right edge of the second screen;
        ' otherwise it is the primary screen's width. The vertical limits always use the primary
        ' screen.
        If (screencount > 1) Then
            screeninfo = Screen.AllScreens(1).Bounds ' gets info about second screen
            rightBorder = screeninfo.X + screeninfo.Width ' finds the x value for the whole screen
        Else
            screeninfo = My.Computer.Screen.Bounds
            rightBorder = screeninfo.Width
        End If

        ' The window is kept 64 px above the bottom of the primary screen. Example: with screen
        ' height 1080, Height 900 and Top 200, 200+900+64=1164 > 1080, so Top becomes
        ' 1080-964=116. The top clamp runs after this one, so a window taller than the screen ends
        ' up at Top 1.
        If (Me.Top + Me.Height + 64 > My.Computer.Screen.Bounds.Height) Then
            Me.Top = My.Computer.Screen.Bounds.Height - (Me.Height + 64)
        End If

        If (Me.Top < 1) Then
            Me.Top = 1
        End If

        If (Me.Left < 1) Then
            Me.Left = 1
        End If

        ' The right edge is kept 32 px inside rightBorder. This runs after the left clamp, so a
        ' window wider than the limit can still be pushed to a left position below 1.
        If (Me.Left + Me.Width + 32 > rightBorder) Then
            Me.Left = rightBorder - (Me.Width + 32)
        End If

        Dim rgn As System.Drawing.Region
        Dim pth As System.Drawing.Drawing2D.GraphicsPath = Nothing

        ' A ratio of 0 leaves the existing Region untouched. Otherwise the corner radius is ratio
        ' scaled by _scale, and the window is clipped to the rounded outline.
        If (ratio <> 0) Then
            pth = DrawRoundRect(0, 0, Me.Width - 1, Me.Height, ratio * _scale)
            rgn = New Region(pth)
            Me.Region = rgn
        End If

    End Sub

    ''' <summary>
    ''' Traces the outline clockwise from the top-left. Each corner is a quarter arc inside a
    ''' 2*radius square: 270° top-right, 0° bottom-right, 90° bottom-left, 180° top-left.
    ''' GraphicsPath joins each segment to the next, and CloseFigure connects the last arc back to
    ''' the start.
    ''' </summary>
    Function DrawRoundRect(ByVal x As Single, ByVal y As Single, ByVal width As Single, ByVal height As Single, ByVal radius As Single) As System.Drawing.Drawing2D.GraphicsPath
        Dim r As New System.Drawing.Drawing2D.GraphicsPath()
        r.AddLine(x + radius, y, x + width - (radius * 2), y)
        r.AddArc(x + width - (radius * 2), y, radius * 2, radius * 2, 270, 90)
        r.AddLine(x + width, y + radius, x + width, y + height - (radius * 2))
        r.AddArc(x + width - (radius * 2), y + height - (radius * 2), radius * 2, radius * 2, 0, 90)
        r.AddLine(x + width - (radius * 2), y + height, x + radius, y + height)
        r.AddArc(x, y + height - (radius * 2), radius * 2, radius * 2, 90, 90)
        r.AddLine(x, y + height - (radius * 2), x, y + radius)
        r.AddArc(x, y, radius * 2, radius * 2, 180, 90)
        r.CloseFigure()

        Return r

    End Function

#End Region

#Region "Form Drag"

    Private Sub _form_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        ' Any click on the form hides an open address box and lays out the chrome again.
        If (TextBox1.Visible) Then
            TextBox1.Visible = False
            positionAllChrome(False)
        End If
        If (e.Button = Windows.Forms.MouseButtons.Left) Then
            _drag = True
            ' The cursor's offset from the form's top-left is stored in screen coordinates.
            ' MouseMove subtracts this offset so the point that was grabbed stays under the
            ' cursor.
            _mouseX = Windows.Forms.Cursor.Position.X - Me.Left
            _mouseY = Windows.Forms.Cursor.Position.Y - Me.Top
        End If

    End Sub

    Private Sub _form_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        If (_drag) Then
            Me.Top = Windows.Forms.Cursor.Position.Y - _mouseY
            Me.Left = Windows.Forms.Cursor.Position.X - _mouseX
        End If
    End Sub

    Private Sub _form_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        ' Releasing any button ends a drag. In IDE mode, releasing the right button also opens the
        ' context menu at the click point in form coordinates.
        _drag = False
        If (applicationMode = AppMode.appMode_IDE) Then
            If (e.Button = Windows.Forms.MouseButtons.Right) Then
                doShowContextMenu(Me, e.Location.X, e.Location.Y)
            End If
        End If
    End Sub

#End Region

#Region "Form Paint"

    Sub DrawString(ByVal s As String, Optional ByVal shadow As Boolean = False)

        ' A new Graphics, font and brush are made for each call and disposed at the end, so
        ' nothing is kept between paints.
        Dim formGraphics As System.Drawing.Graphics = Me.CreateGraphics()
        Dim textToDraw As String = s
        Dim drawFont As New System.Drawing.Font("Arial", 10)

        Dim drawBrush As System.Drawing.SolidBrush
        If (shadow) Then
            drawBrush = New System.Drawing.SolidBrush(Color.LightGray)
        Else
            drawBrush = New System.Drawing.SolidBrush(Color.White)
        End If

        Dim x As Single = 10.0F
        Dim y As Single = 20.0F

        Dim drawFormat As New System.Drawing.StringFormat()

        ' In landscape, outside desktop browser mode, the text is drawn vertically from (20,20);
        ' otherwise it is drawn horizontally from (10,20).
        If (_orientation = orientations.orient_Portrait) Then
            drawFormat.FormatFlags = 0
        Else

            If (Not _desktopBrowserMode) Then
                drawFormat.FormatFlags = StringFormatFlags.DirectionVertical
                x = 20.0F
                y = 20.0F
            Else
                drawFormat.FormatFlags = 0
            End If

        End If

        ' Desktop mode appends the device size. Example: desc "Tablet" with 1024x768 gives "Tablet
        ' 1024x768", moved up 4 px unless the window is resizable.
        If (_desktopBrowserMode) Then

            textToDraw = textToDraw & " " & _activeDevice.width & "x" & _activeDevice.height

            If (resizableDesktopBrowserMode()) Then

            Else
                y = y - 4
            End If

        End If

        ' Custom dimensions replace the whole text, including any device name or size added above.
        If (_customDimensions) Then
            textToDraw = "Custom Dimensions " & _customW & "x" & _customH
        End If

        ' The shadow variant is drawn 1 px right and down, in light gray instead of white.
        If (shadow) Then
            x = x + 1
            y = y + 1
        End If

        formGraphics.DrawString(textToDraw, drawFont, drawBrush, x, y, drawFormat)
        drawFont.Dispose()
        drawBrush.Dispose()
        formGraphics.Dispose()
    End Sub

    Private Sub test_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' The label is painted only when there is no skin image and a device is loaded. Paint
        ' never draws the shadow variant.
        If (_skin Is Nothing) AndAlso Not (_activeDevice Is Nothing) Then
            DrawString(_activeDevice.desc)
        End If

    End Sub

#End Region

#Region "Close Logic"

    Private Sub CloseToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseToolStripMenuItem.Click

        Me.Close()

    End Sub

    Private Sub myDoEvents(Optional ByVal throttle As Boolean = True)
        My.Application.DoEvents()
    End Sub

    Private Sub PlumCEFBrowser1_OnCEFBeforeClose(ByVal browser As ElectricPlum.CEFWrapper.CefBrowser) Handles PlumCEFBrowser1.OnCEFBeforeClose

    End Sub

#End Region

#Region "IDE File Watcher"

    Private Sub _projectFolderFileSystemWatcher_Activity(ByVal sender As Object, ByVal e As System.IO.FileSystemEventArgs) Handles _projectFolderFileSystemWatcher.Changed, _projectFolderFileSystemWatcher.Created, _projectFolderFileSystemWatcher.Deleted, _projectFolderFileSystemWatcher.Renamed

        ' These Static locals persist across every call of this handler, so one debounce state is
        ' shared by all watcher events.
        Static lastBroadcastTime As Integer = 0
        Static lastBroadCastFileFullPath As String = ""
        Dim currentFileName As String = ""

        ' Backup and temp files ending in "~" or "tmp" (in any case) trigger a reload only when
        ' their path contains the current page's file name, taken as the last URL segment. If the
        ' URL ends in "/", that segment is empty and every such file passes. A 250 ms pause
        ' follows before reloading.
        If (e.FullPath.EndsWith("~")) OrElse (e.FullPath.ToLower.EndsWith("tmp")) Then
            If (PlumCEFBrowser1.url.Contains("/")) Then
                Dim s() As String = Split(PlumCEFBrowser1.url, "/")
                currentFileName = s(UBound(s)).ToLower
            Else
                currentFileName = PlumCEFBrowser1.url.ToLower
            End If
            If Not e.FullPath.ToLower.Contains(currentFileName) Then
                Exit Sub
            End If
            System.Threading.Thread.Sleep(250)
        End If

        ' Changes under the browser cache folder are ignored. This Contains check, unlike =, is
        ' case-sensitive.
        If e.FullPath.Contains("HTML5Assist_Browser_Cache") Then
            Exit Sub
        End If

        ' The same path within 1000 ms of the last reload is dropped, so a burst of events for one
        ' save gives one reload. The = here ignores case because of Option Compare Text.
        If (lastBroadCastFileFullPath = e.FullPath) Then
            If System.Environment.TickCount - lastBroadcastTime <= 1000 Then
                Exit Sub
            End If
        End If

        lastBroadcastTime = System.Environment.TickCount
        lastBroadCastFileFullPath = e.FullPath

        ' Reloads whatever page is showing, not necessarily the file that changed.
        PlumCEFBrowser1.Navigate(PlumCEFBrowser1.url)

    End Sub

#End Region

#Region "IDE DevicetoolStrip Menu"

    Private Sub mnuFullScreenDesktop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFullScreenDesktop.Click
        doToggleFullScreenDesktop()
    End Sub

    Private Sub doToggleFullScreenDesktop(Optional ByVal forceOn As Boolean = False)
        ' Full screen exists only in desktop browser mode. forceOn always turns it on; otherwise
        ' the flag toggles.
        If Not _desktopBrowserMode Then
            Exit Sub
        End If
        If forceOn Then
            _fullScreenDesktop = True
        Else
            _fullScreenDesktop = Not _fullScreenDesktop
        End If
        If (_fullScreenDesktop) Then

            ' Outside IDE mode the flag changes but the window is left as it is.
            If (applicationMode = AppMode.appMode_IDE) Then

                ' The position and chrome style are saved so that leaving full screen can restore
                ' them.
                _xPosBeforeFullScreenWasOn = Me.Left
                _yPosBeforeFullScreenWasOn = Me.Top
                _browserChromeStyleBeforeFullScreen = _browserChromeStyle
                Label1.Visible = False
                _fullScreen = True
                Panel1.Visible = False
                _browserChromeStyle = BrowserChromeStyles.chrome_FullScreen
                ' The form fills the screen it is currently on. Its Region and background are
                ' cleared so the rounded clip and skin no longer hide any part, and the page is
                ' told through window.fullScreen.
                Dim s As Screen = Screen.FromControl(Me)
                ClientSize = New Size(s.Bounds.Width, s.Bounds.Height)
                BackgroundImage = Nothing
                Me.Region = Nothing
                Me.Top = s.Bounds.Top
                Me.Left = s.Bounds.Left
                Me.Width = s.Bounds.Width
                Me.Height = s.Bounds.Height
                pnlWebHost.Top = 0
                pnlWebHost.Left = 0
                pnlWebHost.Dock = DockStyle.Fill
                PlumCEFBrowser1.Left = 0
                PlumCEFBrowser1.Top = 0
                PlumCEFBrowser1.Width = Me.Width
                PlumCEFBrowser1.Height = Me.Height
                PlumCEFBrowser1.executeJavaScriptAsync("window.fullScreen = true;")
                My.Application.DoEvents()
            End If

        Else

            _fullScreen = False
            Label1.Visible = True
            Me.Left = _xPosBeforeFullScreenWasOn
            Me.Top = _yPosBeforeFullScreenWasOn
            _browserChromeStyle = _browserChromeStyleBeforeFullScreen
            PlumCEFBrowser1.executeJavaScriptAsync("window.fullScreen = false;")
            ' The device is reloaded to rebuild the skin, region and size that entering full
            ' screen removed.
            doLoadDevice(_activeDevice.id, Nothing, False, False)

        End If

    End Sub

#End Region

#Region "XDMessaging"

    Private Sub _xd_MessageReceived(ByVal sender As Object, ByVal e As XDMessaging.XDMessageEventArgs) Handles _xd.MessageReceived

        ' After a closeAll request sets this flag, every later message is ignored.
        If (_stopListening) Then
            Exit Sub
        End If

        ' Global-channel messages have the form "sender^command". The admin instance tracks
        ' running simulators by sender ID in gOpenInstances and refreshes its project list
        ' whenever that set changes.
        If (e.DataGram.Channel = "HTML5.Assist_Global") AndAlso (applicationMode = AppMode.appMode_ProjectAdmin) Then

            ' IDE is listening for global messages about running instances
            Dim au() As String = e.DataGram.Message.Split("^")
            If (au.Length < 2) Then
                Exit Sub
            End If
            Select Case au(1).ToLower

                Case "simulatorActive".ToLower
                    ' A new sender is added once, and only that first report reloads the list.
                    If Not gOpenInstances.ContainsKey(au(0)) Then
                        gOpenInstances.Add(au(0), True)
                        loadProjectList(False) ' load through dictionary
                    End If

                Case "isAdminRunning".ToLower
                    sendGlobalMessage("adminIsRunning")


                Case "refreshProjectList".ToLower
                    ' NOOP


                Case "restart".ToLower, "restart_clear".ToLower
                    ' The sender field must be a project GUID, because it is used to load the
                    ' project and to build the relaunch arguments.
                    If Not isGUID(au(0)) Then
                        Exit Sub
                    End If
                    _restartingAChildSimulator = True
                    ' The 750 ms pause and message pumping give the closing simulator time to exit
                    ' before the replacement is started.
                    System.Threading.Thread.Sleep(750)
                    myDoEvents()
                    Dim prj As HTMLAssistProject = dataAccess.loadProjectByProjectGUID(au(0))
                    If (gOpenInstances.ContainsKey(au(0))) Then
                        gOpenInstances.Remove(au(0))
                    End If
                    ' restart_clear differs from restart only in storing clearCacheThisTime = "1"
                    ' for the project before relaunching.
                    If (au(1).ToLower = "restart_clear") Then
                        dataAccess.setProjectPref(prj.guid, "clearCacheThisTime", "1")
                    End If
                    loadProjectList(False) ' load through dictionary
                    Dim ap As String = System.IO.Path.Combine(My.Application.Info.DirectoryPath, "HTML5Assist.exe")
                    ' The new simulator is started from the application folder, with LAUNCH_CMD
                    ' followed by the project GUID as its arguments.
                    System.Diagnostics.Process.Start(ap, My.MyApplication.LAUNCH_CMD & au(0))

                Case "projectClose".ToLower

                    If (gOpenInstances.ContainsKey(au(0))) Then
                        gOpenInstances.Remove(au(0))
                    End If
                    loadProjectList(True) ' load through dictionary

                    ' An admin window opened on behalf of a simulator closes itself, and ends its
                    ' process, once the last tracked instance has closed.
                    If (weWereLaunchedByASimulator()) Then
                        If (gOpenInstances.Count = 0) Then
                            safeCloseApp()
                        End If
                    End If

                Case "projectCloseRestart"
                    ' NOOP 

                Case "projectOpen".ToLower

            End Select

        Else

            ' Inside an IDE simulator, closeAll closes the form on the UI thread via Invoke. If
            ' Invoke throws, the message falls through to the handling below. adminIsRunning and
            ' adminConsoleLoaded stop here; their case is ignored under Option Compare Text.
            If (e.DataGram.Channel = "HTML5.Assist_Global") AndAlso (applicationMode = AppMode.appMode_IDE) Then

                Dim au() As String = e.DataGram.Message.Split("^")
                If (au.Length < 2) Then
                    Exit Sub
                End If
                Select Case au(1).ToLower

                    Case "closeAll".ToLower
                        Try
                            _stopListening = True
                            Dim d As New CloseAppDelegate(AddressOf safeCloseApp)
                            Me.Invoke(d)
                            Exit Sub
                        Catch

                        End Try

                    Case "adminIsRunning".ToLower
                        _adminFound = True
                        Exit Sub
                    Case "adminConsoleLoaded"
                        Me.Focus()
                        Exit Sub

                End Select

            End If

            ' Messages on any channel reach this point, and only those whose first field differs
            ' from this instance's gInstanceID are acted on.
            Dim command As String = ""
            Dim a() As String = e.DataGram.Message.Split("^")
            If (a.Length < 2) Then
                Exit Sub
            End If
            If (a(0) <> gInstanceID) Then

                command = a(1).ToLower

                ' The main instance keeps a count of linked instances from child_open and
                ' child_close messages and shows it in the labels.
                If (isMainInstance()) Then
                    If (command = "child_open") Then
                        _linkedInstances += 1
                        updateLabelCaptions()
                    End If
                    If (command = "child_close") Then

                        _linkedInstances -= 1
                        updateLabelCaptions()
                    End If
                End If

                ' The address keeps its case: only the command is matched without case. The
                ' suppress flag keeps this navigation from being broadcast again, which would
                ' bounce between instances.
                If (command.Contains("|nav|")) Then
                    Dim navUrl As String = a(1).Replace("|nav|", "")
                    If (navUrl <> PlumCEFBrowser1.url) Then
                        _supressBroadcastingNavigateMessage = True
                        doNav(navUrl)
                    End If
                    Exit Sub
                End If

                If (command = "close") Then
                    ' close ends only instances that are not the main one. The admin-check timer
                    ' is stopped first, and End terminates the process.
                    If Not isMainInstance Then
                        tmrAdminCheck.Enabled = False
                        Me.Close()
                        End
                    End If
                End If

                ' The rotation is mirrored from another instance. doRotate90 is called with its
                ' second argument set to True, unlike the startup call.
                If (command = "rotate") Then
                    doRotate90(False, True)
                End If

            End If

        End If

    End Sub

#End Region

#Region "Dev Tools"

    Private Sub InspectElementMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InspectElementMenuItem.Click

        ' Inspects the element at the coordinates recorded for the context menu.
        doShowDevToolsInspectElement(_contextMenuX, _contextMenuY)

    End Sub

#End Region

#Region "Find"

    Private Sub doFindText()

        ' Any earlier search is cleared before the modal find dialog opens.
        PlumCEFBrowser1.stopFinding()
        My.Application.DoEvents()

        Dim a As New frmFind
        a.ShowDialog()

        ' Empty find text ends searching instead of starting a new search.
        If (a.findText.Length > 0) Then
            PlumCEFBrowser1.find(a.findText)
        Else
            PlumCEFBrowser1.stopFinding()
        End If

        My.Application.DoEvents()

    End Sub

    Private Sub FindMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FindMenuItem.Click
        doFindText()
    End Sub

#End Region

End Class
