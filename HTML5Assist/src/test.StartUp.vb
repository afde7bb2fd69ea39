Option Compare Text

Imports System.Web.Script.Serialization
Imports ElectricPlum.CEFWrapper

''' <summary>
''' Start-up of the simulator and of the admin window, the project and its settings, and the
''' handlers that keep the window in step with the browser.
''' </summary>
Partial Public Class test
    Inherits System.Windows.Forms.Form

#Region "Start-up"

    ''' <summary>
    ''' The admin (or the helper a simulator started) shows the project list. A simulator lays out
    ''' its device, joins the global and project channels, announces itself and opens the /URL=
    ''' address or the project's start page.
    ''' </summary>
    Private Sub test_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        _initialLaunch = True
        _xd.RegisterChannel("HTML5.Assist_Global")

        If applicationMode = AppMode.appMode_ProjectAdmin Then
            If weWereLaunchedByASimulator() Then
                gOpenInstances(gForceAddGUID) = True
                Me.StartPosition = FormStartPosition.Manual
                Me.Top = -32000
            Else
                Me.Text = ADMIN_CONSOLE_WINDOW_TITLE
                Me.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable
                Me.ControlBox = True
                Me.MinimizeBox = True
                Me.ClientSize = New Size(640, 480)
                sendGlobalMessage("adminConsoleLoaded")
            End If
            pnlWebHost.Dock = DockStyle.Fill
            PlumCEFBrowser1.Navigate("res://chrome.html")
            tmrStartup.Enabled = True
            Exit Sub
        End If

        _xd.RegisterChannel(_thisProject.guid)
        If isMainInstance() Then
            sendGlobalMessage("simulatorActive")
            sendGlobalMessage("isAdminRunning")
            tmrAdminCheck.Enabled = True
        Else
            sendProcessMessage("child_open")
        End If

        _browserChromeStyle = CType(Val(dataAccess.getProjectPref(_thisProject.guid, "chrome", BrowserChromeStyles.chrome_All)), BrowserChromeStyles)
        If gForceDeviceID <> -1 Then
            doLoadDevice(gForceDeviceID, Nothing, False)
        Else
            doLoadDevice(CInt(Val(dataAccess.getProjectPref(_thisProject.guid, "activeDevice", "0"))), Nothing, False)
        End If

        Me.BeginInvoke(New InstallFileSystemWatchersDelegate(AddressOf installFileSystemWatchers))
        tmrStartup.Enabled = True

        Dim mostRecent As String = dataAccess.getProjectPref(_thisProject.guid, "mostRecentPage", "")
        If gForceURL.Length > 0 Then
            doNav(gForceURL)
        ElseIf mostRecent.Length > 0 AndAlso dataAccess.getProjectPref(_thisProject.guid, "openMostRecent", "1") = "1" Then
            doNav(mostRecent)
        Else
            reloadStartPage()
        End If
    End Sub

    Private Sub loadGlobalSettings()
        _codeEditor = dataAccess.getGlobalPref("codeEditor", "notepad.exe")
    End Sub

    ''' <summary>
    ''' Loads the project of /GUID= (or /BLANK). Its start page is a URL, or a file in its folder.
    ''' </summary>
    Private Function loadProject() As Boolean
        _thisProject = dataAccess.loadProjectByProjectGUID(gProjectGUID)
        If _thisProject Is Nothing Then Return False

        _simTouchEvents = (dataAccess.getProjectPref(_thisProject.guid, "touchEvents", "0") = "1")
        _projectStartPageIsURL = _thisProject.startPage.StartsWith("http://") OrElse _thisProject.startPage.StartsWith("https://")
        If _projectStartPageIsURL Then
            _projectLaunchType = "url"
            _projectStartPageFullPath = _thisProject.startPage
        ElseIf _thisProject.startPage.Length > 0 Then
            _projectLaunchType = "file"
            _projectStartPageFullPath = New Uri(IO.Path.Combine(_thisProject.folder, _thisProject.startPage)).AbsoluteUri
        End If
        Return True
    End Function

    ''' <summary>
    ''' The browser cache lives in the project's folder; clear empties it first.
    ''' </summary>
    Private Sub createProjectCacheFolder(ByVal clear As Boolean)
        If _thisProject.folder.Length = 0 Then Return
        Dim cache As String = IO.Path.Combine(_thisProject.folder, "HTML5Assist_Browser_Cache")
        If clear AndAlso IO.Directory.Exists(cache) Then IO.Directory.Delete(cache, True)
        IO.Directory.CreateDirectory(cache)
    End Sub

    Private Sub installFileSystemWatchers()
        If _thisProject.folder.Length = 0 OrElse Not IO.Directory.Exists(_thisProject.folder) Then Return
        _projectFolderFileSystemWatcher = New IO.FileSystemWatcher(_thisProject.folder)
        _projectFolderFileSystemWatcher.IncludeSubdirectories = True
        _projectFolderFileSystemWatcher.SynchronizingObject = Me
        _projectFolderFileSystemWatcher.EnableRaisingEvents = True
    End Sub

    ''' <summary>
    ''' Hands the admin page the projects, each marked when a simulator of it is running.
    ''' </summary>
    Private Sub loadProjectList(ByVal fromDictionary As Boolean)
        Dim list As New List(Of Dictionary(Of String, Object))
        For Each p As HTMLAssistProject In dataAccess.getAllProjects()
            list.Add(New Dictionary(Of String, Object) From {{"guid", p.guid}, {"name", p.name}, {"folder", p.folder}, {"open", gOpenInstances.ContainsKey(p.guid)}})
        Next
        PlumCEFBrowser1.executeJavaScriptAsync("showProjects(" & New JavaScriptSerializer().Serialize(list) & ");")
    End Sub

#End Region

#Region "Window"

    ''' <summary>
    ''' Keeps the window's centre where it was after a change of size, inside the screen's working area.
    ''' </summary>
    Private Sub anchorPositionAfterDimensionChange(ByVal prevWidth As Integer, ByVal prevHeight As Integer)
        Dim area As Rectangle = Screen.FromControl(Me).WorkingArea
        Me.Left = Math.Max(area.Left, Math.Min(Me.Left + (prevWidth - Me.Width) \ 2, area.Right - Me.Width))
        Me.Top = Math.Max(area.Top, Math.Min(Me.Top + (prevHeight - Me.Height) \ 2, area.Bottom - Me.Height))
    End Sub

    Private Sub test_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If _didInitialRefresh Then Exit Sub
        _didInitialRefresh = True
        PlumCEFBrowser1.RefreshWindowDimensions()
        positionAllChrome()
    End Sub

    ''' <summary>
    ''' The resizable desktop browser's viewport follows the window, inside its margins.
    ''' </summary>
    Private Sub test_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If resizableDesktopBrowserMode() AndAlso Not _fullScreenDesktop AndAlso pnlWebHost.Dock = DockStyle.None Then
            pnlWebHost.Size = New Size(CInt(ClientSize.Width - 20 * _scale), CInt(ClientSize.Height - 60 * _scale))
        End If
        PlumCEFBrowser1.RefreshWindowDimensions()
        updateLabelCaptions()
    End Sub

    ''' <summary>
    ''' Waits for an admin to answer isAdminRunning; when none does, starts the helper.
    ''' </summary>
    Private Sub tmrAdminCheck_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrAdminCheck.Tick
        Static waited As Integer = 0
        waited += tmrAdminCheck.Interval
        If _adminFound Then
            tmrAdminCheck.Enabled = False
        ElseIf waited >= 2000 Then
            tmrAdminCheck.Enabled = False
            Process.Start(IO.Path.Combine(My.Application.Info.DirectoryPath, "HTML5Assist.exe"), My.MyApplication.ADD_GUID & _thisProject.guid & " " & My.MyApplication.SIMULATOR_PROCESS_ID & Process.GetCurrentProcess.Id)
        End If
    End Sub

    ''' <summary>
    ''' A simulator tells its linked instances to close and the admin that it has gone, unless it
    ''' is restarting; a linked instance says goodbye. The admin window closes every simulator.
    ''' </summary>
    Private Sub test_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        tmrAdminCheck.Enabled = False
        _stopListening = True
        If applicationMode = AppMode.appMode_IDE Then
            If isMainInstance() Then
                sendProcessMessage("close")
                If Not _restartingAChildSimulator Then sendGlobalMessage("projectClose")
            Else
                sendProcessMessage("child_close")
            End If
        ElseIf Not weWereLaunchedByASimulator() Then
            sendGlobalMessage("closeAll")
        End If
    End Sub

#End Region

#Region "Menu"

    Private Sub simClick(ByVal sender As Object, ByVal e As System.EventArgs)
        doLoadDevice(CInt(CType(sender, ToolStripMenuItem).Tag), _activeDevice, True, True)
    End Sub

    ''' <summary>
    ''' Starts a linked instance of this project on the chosen device, at the current address.
    ''' </summary>
    Private Sub newInstanceClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Process.Start(IO.Path.Combine(My.Application.Info.DirectoryPath, "HTML5Assist.exe"),
                      My.MyApplication.LAUNCH_CMD & _thisProject.guid & " " & My.MyApplication.DEVICE_CMD & CType(sender, ToolStripMenuItem).Tag.ToString & " " & Chr(34) & My.MyApplication.LAUNCH_URL & PlumCEFBrowser1.url & Chr(34))
    End Sub

    Private Sub ShowDeveloperToolsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowDeveloperToolsToolStripMenuItem.Click
        doShowDevTools()
    End Sub

    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles TextBox1.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            doNav(TextBox1.Text)
        End If
    End Sub

#End Region

#Region "Browser events"

    Private Sub PlumCEFBrowser1_OnCEFLoadingStateChange(ByVal browser As CefBrowser, ByVal isLoading As Boolean, ByVal canGoBack As Boolean, ByVal canGoForward As Boolean) Handles PlumCEFBrowser1.OnCEFLoadingStateChange
        _loadingPage = isLoading
        _canGoBack = canGoBack
        _canGoForward = canGoForward
    End Sub

    ''' <summary>
    ''' A navigation is passed on to the linked instances, unless it came from one of them.
    ''' </summary>
    Private Sub PlumCEFBrowser1_OnCEFAddressChange(ByVal browser As CefBrowser, ByVal frame As CefFrame, ByVal url As String) Handles PlumCEFBrowser1.OnCEFAddressChange
        TextBox1.Text = url
        If applicationMode <> AppMode.appMode_IDE Then Exit Sub
        If isMainInstance() AndAlso Not url.StartsWith("res://") Then dataAccess.setProjectPref(_thisProject.guid, "mostRecentPage", url)
        If _supressBroadcastingNavigateMessage Then
            _supressBroadcastingNavigateMessage = False
        Else
            sendProcessMessage("|nav|" & url)
        End If
    End Sub

    Private Sub PlumCEFBrowser1_OnCEFLoadEnd(ByVal browser As CefBrowser, ByVal frame As CefFrame, ByVal httpStatusCode As Integer) Handles PlumCEFBrowser1.OnCEFLoadEnd
        If Not _completedAPageLoad AndAlso _thisProject IsNot Nothing AndAlso dataAccess.getProjectPref(_thisProject.guid, "autoOpenDevTools", "0") = "1" Then doShowDevTools()
        _completedAPageLoad = True
        If applicationMode = AppMode.appMode_ProjectAdmin Then
            loadProjectList(False)
        Else
            updateLabelCaptions()
        End If
    End Sub

    ''' <summary>
    ''' The project's runtime settings become the runtime's switches.
    ''' </summary>
    Private Sub PlumCEFBrowser1_OnCEFBeforeCommandLineProcessing(ByVal processType As String, ByVal commandLine As CefCommandLine) Handles PlumCEFBrowser1.OnCEFBeforeCommandLineProcessing
        If _thisProject Is Nothing Then Exit Sub
        If dataAccess.getProjectPref(_thisProject.guid, "gpu", "1") = "0" Then commandLine.AppendSwitch("disable-gpu")
        If dataAccess.getProjectPref(_thisProject.guid, "accelCanvas", "1") = "0" Then commandLine.AppendSwitch("disable-accelerated-2d-canvas")
        commandLine.AppendSwitch(If(dataAccess.getProjectPref(_thisProject.guid, "smoothScrolling", "1") = "1", "enable-smooth-scrolling", "disable-smooth-scrolling"))
        If dataAccess.getProjectPref(_thisProject.guid, "webAudio", "1") = "0" Then commandLine.AppendSwitch("disable-webaudio")
        If dataAccess.getProjectPref(_thisProject.guid, "compactScrollbar", "1") = "1" Then commandLine.AppendSwitch("enable-overlay-scrollbar")
    End Sub

    ''' <summary>
    ''' A right-click on the page opens the simulator's menu at the point clicked, in place of the
    ''' runtime's own.
    ''' </summary>
    Private Sub PlumCEFBrowser1_OnCEFBeforeContextMenu(ByVal browser As CefBrowser, ByVal frame As CefFrame, ByVal state As CefContextMenuParams, ByVal model As CefMenuModel) Handles PlumCEFBrowser1.OnCEFBeforeContextMenu
        If applicationMode <> AppMode.appMode_IDE Then Exit Sub
        _model = model
        _model.Clear()
        doShowContextMenu(PlumCEFBrowser1, state.XCoord, state.YCoord)
    End Sub

    ''' <summary>
    ''' A key pressed in the page: each shortcut the simulator's menu shows runs its item once, on the
    ''' key going down, when the menu would show the item enabled; any other key goes on to the page.
    ''' </summary>
    Private Sub PlumCEFBrowser1_OnCEFPreKeyEvent(ByVal browser As CefBrowser, ByVal keyEvent As CefKeyEvent, ByVal osEvent As IntPtr, ByRef isKeyboardShortcut As Boolean, ByRef handled As Boolean) Handles PlumCEFBrowser1.OnCEFPreKeyEvent
        If applicationMode <> AppMode.appMode_IDE OrElse keyEvent.EventType <> CefKeyEventType.RawKeyDown Then Exit Sub
        Dim key As Keys = CType(keyEvent.WindowsKeyCode, Keys)
        If (keyEvent.Modifiers And CefEventFlags.ShiftDown) <> 0 Then key = key Or Keys.Shift
        If (keyEvent.Modifiers And CefEventFlags.ControlDown) <> 0 Then key = key Or Keys.Control
        If (keyEvent.Modifiers And CefEventFlags.AltDown) <> 0 Then key = key Or Keys.Alt
        Dim item As ToolStripMenuItem
        Select Case key
            Case Keys.Alt Or Keys.D : item = mnuShowAddressBar
            Case Keys.Back : item = mnuBack
            Case Keys.Shift Or Keys.Back : item = mnuForward
            Case Keys.F5 : item = mnuReload
            Case Keys.Control Or Keys.Shift Or Keys.F5 : item = mnuReloadStartPage
            Case Keys.Control Or Keys.P : item = mnuPrint
            Case Keys.Control Or Keys.Shift Or Keys.P : item = mnuSaveScreenShot
            Case Keys.Control Or Keys.Shift Or Keys.E : item = mnuEditPage
            Case Keys.Control Or Keys.Shift Or Keys.F1 : item = ShowAllChromeToolStripMenuItem
            Case Keys.Control Or Keys.Shift Or Keys.F2 : item = ShowCompactChromeToolStripMenuItem
            Case Keys.Control Or Keys.Shift Or Keys.F3 : item = NoChromeFullScreenToolStripMenuItem
            Case Keys.Control Or Keys.Right, Keys.Control Or Keys.Left : item = mnuRotate
            Case Keys.Control Or Keys.Shift Or Keys.Right, Keys.Control Or Keys.Shift Or Keys.Left : item = mnuRotateAll
            Case Keys.F11 : item = mnuFullScreenDesktop
            Case Keys.Control Or Keys.Shift Or Keys.C, Keys.F12 : item = ShowDeveloperToolsToolStripMenuItem
            Case Keys.Control Or Keys.F : item = FindMenuItem
            Case Keys.Alt Or Keys.F4 : item = CloseToolStripMenuItem
            Case Else : Exit Sub
        End Select
        updateMenuItemStates()
        handled = item.Enabled
        If handled Then item.PerformClick()
    End Sub

#End Region

End Class
