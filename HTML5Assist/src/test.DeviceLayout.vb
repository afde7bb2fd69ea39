' Sizes, skins and positions the simulator form for the chosen device, applies the top-chrome
' style, and builds the right-click menu. doLoadDevice is the main path: it looks up the device,
' sets the desktop-or-device mode flags and chrome metrics, and sizes the form and web host panel
' from a skin or a fallback frame. It then re-navigates and finishes with positionAllChrome, which
' calls doGoFullScreen to sync the menu ticks and the page's __haAPI flags. Rotation swaps the
' form's Width and Height, then calls doLoadDevice without reloading. Only the main instance
' persists the active device and broadcasts over the XD channels.
Option Compare Text

Imports System.Xml, System.Runtime.InteropServices, System.IO, System.ComponentModel, System.Text.RegularExpressions, ElectricPlum.CEFWrapper, Electrichromium1916, xdmessaging, System.IO.Compression, SQLite.Extensions, System.Web

Partial Public Class test
    Inherits System.Windows.Forms.Form

#Region "Device Layout"

    ''' <summary>
    ''' Loads the device with key deviceID from dataAccess.getAllDevices() and rebuilds the window
    ''' around it. Pass reload False to keep the current page, as rotation does. Pass reposition
    ''' True to re-anchor the window against the size recorded on the previous call. prevDevice is
    ''' used only to decide whether the project's chrome preference should be downgraded.
    ''' </summary>
    Private Sub doLoadDevice(ByVal deviceID As Integer, Optional ByVal prevDevice As Device = Nothing, Optional ByVal reload As Boolean = True, Optional ByVal reposition As Boolean = False)

        _customUA = ""

        _fullScreenDesktop = False
        MaximizeBox = False
        ControlBox = False

        Text = ""

        ' String.Contains is an ordinal method, so Option Compare Text has no effect on it; that
        ' is why each desc check below lower-cases the text first.
        _activeDevice = dataAccess.getAllDevices()(deviceID)

        Dim bSwapSkins As Boolean = False
        ' When switching from a desktop browser device, or device 0, to a phone or tablet, a
        ' stored "show all chrome" preference is lowered to compact and saved back. Every other
        ' stored value is left as it is.
        If Not _activeDevice.desc.ToLower.Contains("desktop browser") AndAlso _activeDevice.id <> 0 Then
            If (prevDevice IsNot Nothing AndAlso prevDevice.desc.ToLower.Contains("desktop browser")) OrElse (prevDevice IsNot Nothing AndAlso prevDevice.id = 0) Then
                If _thisProject IsNot Nothing Then
                    If dataAccess.getProjectPref(_thisProject.guid, "chrome", BrowserChromeStyles.chrome_Compact) = BrowserChromeStyles.chrome_All Then
                        _browserChromeStyle = BrowserChromeStyles.chrome_Compact
                        dataAccess.setProjectPref(_thisProject.guid, "chrome", _browserChromeStyle)
                    End If
                End If
            End If
        End If


        ' Device id 0 counts as desktop browser mode even if its description lacks the phrase.
        ' Only id 0 also gets doStandardBrowserMode and counts as resizable (see
        ' resizableDesktopBrowserMode).
        If _activeDevice.desc.ToLower.Contains("desktop browser") OrElse _activeDevice.id = 0 Then

            If Not _desktopBrowserMode Then
                bSwapSkins = True
            End If

            _desktopBrowserMode = True

            PlumCEFBrowser1.shrinkToFit = False
            If _activeDevice.id = 0 Then
                doStandardBrowserMode()
            End If

        ElseIf _activeDevice.desc.ToLower.Contains("iphone") OrElse _activeDevice.desc.ToLower.Contains("ipad") Then

            If _desktopBrowserMode Then
                bSwapSkins = True
            End If

            _desktopBrowserMode = False
            _fullScreenWindowsDesktopMode = False

            PlumCEFBrowser1.shrinkToFit = True

            _activeDevice.bottomChromeHt = 44
            _activeDevice.bottomChromeHideOnScroll = -1

            _activeDevice.topChromeHeight = 64
            _activeDevice.topChromeChangeSizeOnScroll = True
            _activeDevice.topChromeHeightOnScroll = 40

        Else
            If _desktopBrowserMode Then
                bSwapSkins = True
            End If

            PlumCEFBrowser1.shrinkToFit = True
            _desktopBrowserMode = False

            _activeDevice.bottomChromeHt = 0
            _activeDevice.hideTopChromeOnScrollInLandscapeMode = True
            _activeDevice.showBottomChromeInLandscapeMode = False
            _activeDevice.hasBottomChrome = False
        End If

        ' A skin is used only when one is registered for this device id and the global "useSkins"
        ' preference is "1". Otherwise the plain bg2.png frame is drawn.
        If gSkins.ContainsKey(_activeDevice.id) AndAlso (dataAccess.getGlobalPref("useSkins", "1") = "1") Then

            _skin = gSkins(_activeDevice.id)

            If _skin IsNot Nothing Then
                pnlWebHost.Dock = DockStyle.None
                FormBorderStyle = Windows.Forms.FormBorderStyle.None

                'special consideration: skins don't always allow room for chrome: 
                ControlBox = False
                Text = ""

                ' Skin window sizes and device sizes are stored for portrait, so landscape swaps
                ' them. For example, a skin that is 400 wide and 800 high at _scale 0.5 gives a
                ' 400x200 form.
                If _orientation = orientations.orient_Landscape Then
                    Width = _skin.windowHeight * _scale
                    Height = _skin.windowWidth * _scale

                    pnlWebHost.ClientSize = New System.Drawing.Size(_activeDevice.height * _scale, _activeDevice.width * _scale)

                    pnlWebHost.Left = _skin.viewportXLandscape * _scale
                    pnlWebHost.Top = _skin.viewportYLandScape * _scale
                Else
                    Width = _skin.windowWidth * _scale
                    Height = _skin.windowHeight * _scale

                    pnlWebHost.ClientSize = New System.Drawing.Size(_activeDevice.width * _scale, _activeDevice.height * _scale)

                    pnlWebHost.Left = _skin.viewportXPortrait * _scale
                    pnlWebHost.Top = _skin.viewportYPortrait * _scale
                End If

                ' IIf picks the portrait image only for orient_Portrait; any other orientation
                ' value uses the landscape image. If the file is missing, the previous background
                ' image is kept.
                Dim skinPath As String = IO.Path.Combine(My.Application.Info.DirectoryPath, "skins", IIf(_orientation = orientations.orient_Portrait, _skin.portraitImage, _skin.landscapeImage))

                If My.Computer.FileSystem.FileExists(skinPath) Then
                    Dim bg As New Bitmap(skinPath)

                    ' The old bitmap is disposed before it is replaced, so repeated device
                    ' switches don't hold image handles.
                    If BackgroundImage IsNot Nothing Then BackgroundImage.Dispose()
                    BackgroundImage = bg
                End If

                drawCustomFormRegion(_skin.roundedCornerRatio)
            End If

        Else
            If BackgroundImage IsNot Nothing Then BackgroundImage.Dispose()
            BackgroundImage = Nothing

            Dim skinPath As String = IO.Path.Combine(My.Application.Info.DirectoryPath, "skins", "bg2.png")
            If My.Computer.FileSystem.FileExists(skinPath) Then
                Dim bg As New Bitmap(skinPath)

                BackgroundImage = bg
            End If

            _skin = Nothing

            If _desktopBrowserMode Then
                If resizableDesktopBrowserMode() Then

                    FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable
                    pnlWebHost.Dock = DockStyle.None

                    '// space for ctx - menu
                    ClientSize = New System.Drawing.Size((_activeDevice.width + 20) * _scale, (_activeDevice.height + 60) * _scale)
                    pnlWebHost.Left = 10 * _scale
                    pnlWebHost.Top = 50 * _scale

                    myDoEvents(True)

                    'copy of simulator, but need c/menu:
                    drawCustomFormRegion(4 * _scale)

                Else
                    resizeSimulatorDesktopUI(_activeDevice.width, _activeDevice.height, False)
                End If

            Else
                ' Fallback device frame with no skin: a 60px band at each short end and a 10px
                ' band along each long side, in unscaled pixels. For example, a 320x568 device in
                ' portrait gives a 340x688 client area with the panel at (10,60).
                pnlWebHost.Dock = DockStyle.None
                FormBorderStyle = Windows.Forms.FormBorderStyle.None

                'special consideration: skins don't always allow room for chrome: 
                If _orientation = orientations.orient_Landscape OrElse _desktopBrowserMode Then
                    ' Width and height are compared so that landscape always puts the longer side
                    ' horizontal, whichever way round the device record stores them.
                    If _activeDevice.width < _activeDevice.height Then
                        ClientSize = New System.Drawing.Size(_activeDevice.height + 120, _activeDevice.width + 20)
                    Else
                        ClientSize = New System.Drawing.Size(_activeDevice.width + 120, _activeDevice.height + 20)
                    End If

                    pnlWebHost.Left = 60
                    pnlWebHost.Top = 10

                    If _activeDevice.width < _activeDevice.height Then
                        pnlWebHost.ClientSize = New System.Drawing.Size(_activeDevice.height, _activeDevice.width)
                    Else
                        pnlWebHost.ClientSize = New System.Drawing.Size(_activeDevice.width, _activeDevice.height)
                    End If

                Else
                    If _activeDevice.width < _activeDevice.height Then
                        ClientSize = New System.Drawing.Size(_activeDevice.width + 20, _activeDevice.height + 120)
                    Else
                        ClientSize = New System.Drawing.Size(_activeDevice.height + 20, _activeDevice.width + 120)
                    End If

                    pnlWebHost.Left = 10
                    pnlWebHost.Top = 60

                    If _activeDevice.width < _activeDevice.height Then
                        pnlWebHost.ClientSize = New System.Drawing.Size(_activeDevice.width, _activeDevice.height)
                    Else
                        pnlWebHost.ClientSize = New System.Drawing.Size(_activeDevice.height, _activeDevice.width)
                    End If

                End If

                drawCustomFormRegion(16)
            End If

            ControlBox = False
            Text = ""

        End If

        ' Anchoring needs a size from an earlier load. On the first load _prevWidth and _prevHt
        ' are still 0, so the window is never repositioned then.
        If _prevWidth > 0 AndAlso _prevHt > 0 Then
            If reposition Then
                anchorPositionAfterDimensionChange(_prevWidth, _prevHt)
            End If
        End If

        ' The bounds are recorded after resizing, so the next device change or rotation anchors
        ' against this layout.
        _prevWidth = Width
        _prevHt = Height
        _prevX = Left
        _prevY = Top

        ' The user agent is set even when reload is False. Only a non-empty current URL is
        ' re-navigated.
        PlumCEFBrowser1.userAgent = _activeDevice.ua
        If PlumCEFBrowser1.url IsNot Nothing AndAlso reload Then
            If PlumCEFBrowser1.url.Length > 0 Then
                doNav(PlumCEFBrowser1.url)
            End If
        End If

        positionAllChrome()

        ' Secondary instances, started with a forced device or URL, never overwrite the project's
        ' saved device and never announce the change.
        If isMainInstance() Then
            dataAccess.setProjectPref(_thisProject.guid, "activeDevice", _activeDevice.id.ToString)

            sendGlobalMessage("refreshProjectList")
        End If

    End Sub

    ''' <summary>
    ''' Sizes the form around a w by h web host with the same margins as resizable desktop mode:
    ''' 10px at the sides and bottom and 50px on top, all times _scale. When custom is False, the
    ''' stored custom size is reset to 0x0.
    ''' </summary>
    Private Sub resizeSimulatorDesktopUI(ByVal w As Integer, ByVal h As Integer, Optional ByVal custom As Boolean = False)
        _customDimensions = custom

        If _customDimensions Then
            _customW = w
            _customH = h
        Else
            _customW = 0
            _customH = 0
        End If

        pnlWebHost.Dock = DockStyle.None
        FormBorderStyle = Windows.Forms.FormBorderStyle.None

        '// space for ctx - menu
        ClientSize = New System.Drawing.Size((w + 20) * _scale, (h + 60) * _scale)
        pnlWebHost.Width = w * _scale
        pnlWebHost.Height = h * _scale

        pnlWebHost.Left = 10 * _scale
        pnlWebHost.Top = 50 * _scale
        pnlWebHost.Dock = DockStyle.None

        'copy of simulator, but need c/menu:
        drawCustomFormRegion(4 * _scale)

    End Sub

    Private Sub PlumCEFBrowser1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PlumCEFBrowser1.Resize
        updateLabelCaptions()

        If Not TextBox1.Visible Then updateLabelCaptions()
    End Sub

    Private Sub TextBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox1.MouseUp
        If Trim(TextBox1.Text) <> "?" Then TextBox1.SelectAll()
    End Sub

    Private Sub showOverlayMsg(ByVal msg As String)

    End Sub

    ''' <summary>
    ''' Each project setting defaults to "1". Val takes the leading number, so only a value of 1
    ''' enables the feature; "0" or text that isn't numeric disables it. Without a project the
    ''' settings are left untouched.
    ''' </summary>
    Private Sub PlumCEFBrowser1_GetBrowserSettings(ByVal settings As CefBrowserSettings) Handles PlumCEFBrowser1.GetBrowserSettings
        If _thisProject Is Nothing Then Return

        settings.ApplicationCache = IIf(Val(dataAccess.getProjectPref(_thisProject.guid, "appCache", "1")) = 1, CefState.Enabled, CefState.Disabled)
        settings.Databases = IIf(Val(dataAccess.getProjectPref(_thisProject.guid, "localStorage", "1")) = 1, CefState.Enabled, CefState.Disabled)
        settings.JavaScript = IIf(Val(dataAccess.getProjectPref(_thisProject.guid, "javaScript", "1")) = 1, CefState.Enabled, CefState.Disabled)
        settings.Plugins = IIf(Val(dataAccess.getProjectPref(_thisProject.guid, "plugins", "1")) = 1, CefState.Enabled, CefState.Disabled)
        settings.WebGL = IIf(Val(dataAccess.getProjectPref(_thisProject.guid, "webGL", "1")) = 1, CefState.Enabled, CefState.Disabled)

    End Sub

    Private Sub PlumCEFBrowser1_OnCEFLoadStart(ByVal browser As CefBrowser, ByVal frame As CefFrame) Handles PlumCEFBrowser1.OnCEFLoadStart
        _loadingPage = True
    End Sub

    ''' <summary>
    ''' Only device descriptions without "desktop" (checked in lower case) honour a page's
    ''' full-screen request. This is a looser test than the "desktop browser" phrase used in
    ''' doLoadDevice.
    ''' </summary>
    Private Sub PlumCEFBrowser1_PageRequestsFullScreen() Handles PlumCEFBrowser1.PageRequestsFullScreen

        If _activeDevice IsNot Nothing Then
            If Not _activeDevice.desc.ToLower.Contains("Desktop".ToLower) Then
                _pageRequestedFullScreenViaMetaTag = True
            Else
                _pageRequestedFullScreenViaMetaTag = False
            End If
        Else
            _pageRequestedFullScreenViaMetaTag = False
        End If

    End Sub

    Private Sub PlumCEFBrowser1_PageDoesNOTRequestFullScreen() Handles PlumCEFBrowser1.PageDoesNOTRequestFullScreen

        If _activeDevice IsNot Nothing Then
            _pageRequestedFullScreenViaMetaTag = False
        Else
            _pageRequestedFullScreenViaMetaTag = False
        End If

    End Sub

    ''' <summary>
    ''' Sets the top panel height and the full-screen flags from _browserChromeStyle and the current
    ''' device. It does nothing in desktop full-screen mode or when no device is loaded.
    ''' </summary>
    Private Sub positionAllChrome(Optional ByVal bSuppressDoEvents As Boolean = False)

        If _fullScreenDesktop Then
            Return
        End If

        If _activeDevice Is Nothing Then Return

        Dim bLandscape As Boolean = Width > Height AndAlso Not _desktopBrowserMode AndAlso Not resizableDesktopBrowserMode()

        ' While the address bar is open, the panel is fixed at 44px and full-screen handling is
        ' skipped until it closes.
        If TextBox1.Visible Then
            Panel1.Height = 44

            TextBox1.Visible = True

        Else
            TextBox1.Visible = False

            If _desktopBrowserMode = False AndAlso Not resizableDesktopBrowserMode() Then

                ' Device mode heights come from the device record. On an iPhone, for example, All
                ' gives 64px, Compact gives 40px (the on-scroll height) and FullScreen gives the
                ' status bar height only.
                If _browserChromeStyle = BrowserChromeStyles.chrome_All Then
                    _fullScreen = False
                    _fullScreenWindowsDesktopMode = False

                    Panel1.Height = _activeDevice.topChromeHeight
                    Panel1.Visible = True

                ElseIf _browserChromeStyle = BrowserChromeStyles.chrome_Compact Then
                    _fullScreen = False
                    _fullScreenWindowsDesktopMode = False

                    Panel1.Height = _activeDevice.topChromeHeightOnScroll
                    Panel1.Visible = True

                ElseIf _browserChromeStyle = BrowserChromeStyles.chrome_FullScreen Then
                    _fullScreen = True
                    If _activeDevice.id = 0 Then
                        ' Windows desktop full-screen mode applies only to device 0, and this
                        ' branch never clears it for other devices.
                        _fullScreenWindowsDesktopMode = True
                    End If

                    Panel1.Height = _activeDevice.topStatusBarOnlyHeight
                    Panel1.Visible = True

                End If

            Else
                'is desktop browser mode 
                If _browserChromeStyle = BrowserChromeStyles.chrome_All OrElse _browserChromeStyle = BrowserChromeStyles.chrome_Compact Then
                    _fullScreen = False
                    _fullScreenWindowsDesktopMode = False

                    If TextBox1.Visible Then
                        Panel1.Height = 44
                    Else
                        Panel1.Height = 32

                    End If
                    Panel1.Visible = True
                ElseIf _browserChromeStyle = BrowserChromeStyles.chrome_FullScreen Then
                    Panel1.Visible = False
                    _fullScreen = True
                    _fullScreenWindowsDesktopMode = _activeDevice.id = 0
                End If

            End If

            ' doGoFullScreen runs after the flags above are set, so the menu ticks and the page's
            ' __haAPI.fullScreen follow the chosen style.
            doGoFullScreen()
            If _skin Is Nothing Then
                ' The device name is drawn only on the plain frame; skinned windows carry their
                ' own artwork.
                DrawString(_activeDevice.desc)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Builds the status label. Linked instances add a count that includes this one, so two linked
    ''' instances give " | x3". A normal caption reads like "Visible: 375x603px  |  64px", where the
    ''' last figure is the top panel height. In full screen the panel height is replaced by
    ''' "(FullScreen)".
    ''' </summary>
    Private Sub updateLabelCaptions()

        Dim topText As String = ""
        Dim addressText As String = ""
        Dim consoleText As String = ""
        Dim append As String = ""

        If isMainInstance() Then
            If _linkedInstances > 0 Then
                append = " | x" & (_linkedInstances + 1)
            End If
        End If

        If _pageRequestedFullScreenViaMetaTag OrElse _fullScreen Then
            topText &= " (FullScreen)"
            If _activeDevice IsNot Nothing Then
                addressText = "Visible: " & PlumCEFBrowser1.Width & "x" & PlumCEFBrowser1.Height & "px" & "  |  " & topText & append
                consoleText = "Visible: " & PlumCEFBrowser1.Width & "x" & PlumCEFBrowser1.Height & "px" & "  |  " & topText & append
            Else
                addressText = "Visible: " & PlumCEFBrowser1.Width & "x" & PlumCEFBrowser1.Height & "px" & "  |  " & topText & append
                consoleText = "Visible: " & PlumCEFBrowser1.Width & "x" & PlumCEFBrowser1.Height & "px" & "  |  " & topText & append
            End If
        Else
            If _activeDevice IsNot Nothing Then
                addressText = "Visible: " & PlumCEFBrowser1.Width & "x" & PlumCEFBrowser1.Height & "px" & "  |  " &
                               Panel1.Height & "px" & topText & append
            Else
                addressText = "Visible: " & PlumCEFBrowser1.Width & "x" & PlumCEFBrowser1.Height & "px" & "  |  " &
                               Panel1.Height & "px" & topText & append
            End If

        End If

        ' The label is written only when the text differs, which avoids a repaint on every resize
        ' event. Under Option Compare Text a change of letter case alone does not count as a
        ' difference.
        If Label1.Text <> addressText Then
            Label1.Text = addressText
        End If

    End Sub

    ''' <summary>
    ''' Switches the page and the stored project preference to desktop device 0, and tells the page
    ''' script through __haAPI.desktopBrowserMode.
    ''' </summary>
    Private Sub doStandardBrowserMode()
        _desktopBrowserMode = True

        PlumCEFBrowser1.shrinkToFit = False
        PlumCEFBrowser1.executeJavaScriptAsync("__haAPI.desktopBrowserMode = true;")

        'needs to separate: device and resolution:
        dataAccess.setProjectPref(_thisProject.guid, "activeDevice", "0")

    End Sub

    Private Sub mnuFullScreen_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        _fullScreen = Not _fullScreen
        doGoFullScreen()
    End Sub

    ''' <summary>
    ''' Applies _fullScreen to the chrome menu ticks and to the page's __haAPI.fullScreen flag. Only
    ''' resizable desktop mode also hides the panel and sets document.fullscreen. Leaving full
    ''' screen clears any saved caption and the Windows desktop full-screen flag.
    ''' </summary>
    Private Sub doGoFullScreen()
        If _fullScreen Then
            ShowAllChromeToolStripMenuItem.Checked = False
            ShowCompactChromeToolStripMenuItem.Checked = False
            NoChromeFullScreenToolStripMenuItem.Checked = True

            If _desktopBrowserMode AndAlso resizableDesktopBrowserMode() Then

                Panel1.Visible = False

                PlumCEFBrowser1.executeJavaScriptAsync("document.fullscreen=true;")
            End If

            PlumCEFBrowser1.executeJavaScriptAsync("__haAPI.fullScreen = true;")

        Else
            If _saveFormCaption.Length > 0 Then
                _saveFormCaption = ""
            End If

            _fullScreenWindowsDesktopMode = False

            PlumCEFBrowser1.executeJavaScriptAsync("__haAPI.fullScreen = false;")
            PlumCEFBrowser1.executeJavaScriptAsync("__haAPI.fullScreen = false;")

        End If

    End Sub

    Private Sub mnuRotate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuRotate.Click
        doRotate90(False)
    End Sub

    ''' <summary>
    ''' Rotation is refused in desktop browser mode. After Width and Height are swapped, orientation
    ''' is landscape only if the new width is strictly greater, so a square window counts as
    ''' portrait.
    ''' </summary>
    Private Sub doRotate90(ByVal broadcast As Boolean, Optional ByVal reposition As Boolean = True)
        If _desktopBrowserMode Then
            Return
        End If

        Dim oldWidth As Integer = Width
        Dim oldHt As Integer = Height

        Height = oldWidth
        Width = oldHt

        If Width > Height Then
            _orientation = orientations.orient_Landscape
        Else
            _orientation = orientations.orient_Portrait
        End If

        If reposition Then
            anchorPositionAfterDimensionChange(_prevWidth, _prevHt)
        End If

        ' The "rotate" message goes out on the project channel before the local relayout, so
        ' linked instances can rotate as well.
        If broadcast Then
            sendProcessMessage("rotate")
        End If

        ' Reloading the device re-sizes the window and skin for the new orientation without
        ' re-navigating. Its reposition argument stays False, so the window is not anchored twice.
        doLoadDevice(_activeDevice.id, Nothing, False)

    End Sub

#End Region

#Region "Control Event Handlers"

    ''' <summary>
    ''' A right click opens the context menu at the pointer; any other button opens the address bar.
    ''' </summary>
    Private Sub Label1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Label1.MouseDown

        If e.Button = Windows.Forms.MouseButtons.Right Then
            doShowContextMenu(Label1, e.X, e.Y)
        Else
            doShowAddressBar()
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds both device submenus on every open, so devices added to the data store appear
    ''' without a restart. The click position is stored in _contextMenuX and _contextMenuY for later
    ''' use by menu actions.
    ''' </summary>
    Private Sub doShowContextMenu(ByVal ctl As System.Windows.Forms.Control, ByVal x As Integer, ByVal y As Integer)
        _contextMenuX = x
        _contextMenuY = y

        updateMenuItemStates()

        ' One fixed project guid, compared case-insensitively, gets a generic settings caption.
        ' Every other project shows its own name.
        If _thisProject.guid.ToLower = "3F32DD01-4B6F-45BA-B8CD-34D56FE9EB5A".ToLower Then
            BrowserRuntimeSettingsToolStripMenuItem.Text = "Ad-Hoc Instance - Settings"
        Else
            BrowserRuntimeSettingsToolStripMenuItem.Text = _thisProject.name & " - Settings"
        End If

        'build menu as necessary to avoid re-resizing a form when a message from another process arrives - rare user case 
        'User could do this from db & settings files no problem. 1-2 secs idle time to load it to memory.
        mnuNewInstance.DropDownItems.Clear()
        mnuSimulate.DropDownItems.Clear()

        Dim deviceMenuItem As ToolStripMenuItem = Nothing
        Dim newInstanceMenuItem As ToolStripMenuItem = Nothing

        'don't like doing this every time a user right clicks, but...
        For Each kvp As KeyValuePair(Of Integer, Device) In dataAccess.getAllDevices()

            Dim bDone As Boolean = False

            'avoid screen-size bug 
            If kvp.Value.width <= My.Computer.Screen.WorkingArea.Width AndAlso kvp.Value.height <= My.Computer.Screen.WorkingArea.Height Then
                deviceMenuItem = New ToolStripMenuItem
                deviceMenuItem.Text = kvp.Value.desc & IIf(kvp.Value.dimensions.Length > 0, " (" & kvp.Value.dimensions & ")", "")
                ' The device id is kept in Tag so simClick and newInstanceClick can tell which
                ' device was chosen.
                deviceMenuItem.Tag = kvp.Value.id

                If _activeDevice IsNot Nothing AndAlso kvp.Value.id = _activeDevice.id Then
                    deviceMenuItem.Checked = True
                End If

                mnuSimulate.DropDownItems.Add(deviceMenuItem)

                newInstanceMenuItem = New ToolStripMenuItem
                newInstanceMenuItem.Text = kvp.Value.desc & IIf(kvp.Value.dimensions.Length > 0, " (" & kvp.Value.dimensions & ")", "")
                newInstanceMenuItem.Tag = kvp.Value.id

                mnuNewInstance.DropDownItems.Add(newInstanceMenuItem)

                AddHandler newInstanceMenuItem.Click, AddressOf newInstanceClick
                AddHandler deviceMenuItem.Click, AddressOf simClick

            End If
        Next

        ContextMenuStrip1.Visible = True
        ContextMenuStrip1.Show(ctl, x, y)

    End Sub

    ''' <summary>
    ''' The enabled state of the menu's items for the current mode: worked out when the menu opens
    ''' and when a shortcut is pressed.
    ''' </summary>
    Private Sub updateMenuItemStates()
        ShowDeveloperToolsToolStripMenuItem.Enabled = Not _devToolsActive
        InspectElementMenuItem.Enabled = Not _devToolsActive
        mnuFullScreenDesktop.Enabled = _desktopBrowserMode

        If isMainInstance() Then
            mnuGeolocation.Enabled = (Val(dataAccess.getProjectPref(_thisProject.guid, "geo", "1")) = 1)
        Else
            mnuGeolocation.Enabled = False
        End If

        mnuShowAddressBar.Enabled = True

        If PlumCEFBrowser1.url IsNot Nothing Then
            ' Editing is offered only for local file: pages and only when an external editor path
            ' is set.
            mnuEditPage.Enabled = PlumCEFBrowser1 IsNot Nothing AndAlso PlumCEFBrowser1.url.StartsWith("file:") AndAlso _codeEditor.Length > 0
        Else
            mnuEditPage.Enabled = False
        End If
        mnuChromeDisplayMode.Enabled = True

        If isMainInstance() AndAlso _projectStartPageFullPath.Length > 0 Then
            mnuReloadStartPage.Enabled = True
        Else
            mnuReloadStartPage.Enabled = False
        End If

        ShowCompactChromeToolStripMenuItem.Enabled = Not _desktopBrowserMode AndAlso Not resizableDesktopBrowserMode()

        ' Secondary instances lose the commands that start processes or change shared project
        ' state.
        If Not isMainInstance() Then
            mnuNewInstance.Enabled = False
            mnuRestart.Enabled = False
            mnuClearCache.Enabled = False
            BrowserRuntimeSettingsToolStripMenuItem.Enabled = False
        End If

        If _desktopBrowserMode Then
            mnuRotate.Enabled = False
            mnuRotateAll.Enabled = False
        Else
            mnuRotate.Enabled = True
            ' Rotate All is useful only when other instances are linked to this one.
            If _linkedInstances > 0 Then
                mnuRotateAll.Enabled = True
            Else
                mnuRotateAll.Enabled = False
            End If
        End If

        mnuBack.Enabled = _canGoBack
        mnuForward.Enabled = _canGoForward
    End Sub

    Private Sub mnuBack_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuBack.Click
        PlumCEFBrowser1.GoBack()
    End Sub

    Private Sub mnuForward_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuForward.Click
        PlumCEFBrowser1.GoForward()
    End Sub

    Private Sub mnuReload_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuReload.Click
        doNav(PlumCEFBrowser1.url)
    End Sub

    Private Sub mnuPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPrint.Click
        PlumCEFBrowser1.executeJavaScriptAsync("window.print();")
    End Sub

    Private Sub mnuShowAddressBar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuShowAddressBar.Click
        doShowAddressBar()
    End Sub

#End Region

    ''' <summary>
    ''' An instance started with a forced device id (anything other than -1) or a forced URL counts
    ''' as secondary. Every other instance is the main one.
    ''' </summary>
    Private Function isMainInstance() As Boolean
        If gForceDeviceID <> -1 OrElse gForceURL.Length > 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Messages have the form "&lt;instance id&gt;^&lt;msg&gt;" and go to the channel named by the
    ''' project guid, so receivers can split on "^" to tell who sent them.
    ''' </summary>
    Private Sub sendProcessMessage(ByVal msg As String)
        If _thisProject Is Nothing Then Return

        Dim prefix As String = gInstanceID & "^"

        _XDBroadcaster.SendToChannel(_thisProject.guid, prefix & msg)

    End Sub

    Private Sub sendGlobalMessage(ByVal msg As String)
        ' In project admin mode the global message carries the prefix "globalBroadcast^".
        ' Otherwise the project guid is the prefix, and nothing is sent without a project.
        If applicationMode = AppMode.appMode_ProjectAdmin Then
            _XDBroadcaster.SendToChannel("HTML5.Assist_Global", "globalBroadcast^" & msg)

        Else
            If _thisProject Is Nothing Then Return

            Dim prefix As String = _thisProject.guid & "^"

            _XDBroadcaster.SendToChannel("HTML5.Assist_Global", prefix & msg)

        End If

    End Sub

    ''' <summary>
    ''' On Error Resume Next lets every shutdown step run even if an earlier one fails. The timer is
    ''' stopped first so it cannot fire during close, and End then terminates the process.
    ''' </summary>
    Private Sub safeCloseApp()
        On Error Resume Next

        tmrAdminCheck.Enabled = False
        My.Application.DoEvents()

        Me.Close()
        End
    End Sub

    Private Sub mnuRotateAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuRotateAll.Click
        doRotate90(isMainInstance)
    End Sub

    Private Sub mnuViewSource_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuViewSource.Click
        PlumCEFBrowser1.viewSource()
    End Sub

    Private Sub PlumCEFBrowser1_OnExtractEmbeddedDependencies(ByRef extractRule As PlumCEFBrowser.extractEmbeddedDependenciesRules) Handles PlumCEFBrowser1.OnExtractEmbeddedDependencies
        ' Embedded dependencies are overwritten by default; right after an update the passive rule
        ' is used instead.
        extractRule = PlumCEFBrowser.extractEmbeddedDependenciesRules.useLocalAlwaysOverWriteIfExists
        If gJustUpdated Then
            extractRule = PlumCEFBrowser.extractEmbeddedDependenciesRules.useLocalPassive
        End If
    End Sub

    Private Sub PlumCEFBrowser1_OnCEFLoadError(ByVal browser As CefBrowser, ByVal frame As CefFrame, ByVal errorCode As CefErrorCode, ByVal errorText As String, ByVal failedUrl As String) Handles PlumCEFBrowser1.OnCEFLoadError
        ' An interrupted navigation or a failing sub-frame leaves the page as it is.
        If frame.IsMain AndAlso errorCode <> CefErrorCode.Aborted Then PlumCEFBrowser1.Navigate("res://error.html")
    End Sub

    ''' <summary>
    ''' Device 0 alone is the resizable desktop browser; with no device loaded the answer is False.
    ''' </summary>
    Private Function resizableDesktopBrowserMode() As Boolean
        If _activeDevice IsNot Nothing Then
            Return _activeDevice.id = 0
        End If
        Return False
    End Function

    Private Sub mnuEditPage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEditPage.Click
        Try
            If _codeEditor.Length > 0 Then
                ' The file: URL is turned into a local path, and Chr(34) quotes it so a path with
                ' spaces reaches the editor as one argument. A bad URL or a failed launch only
                ' beeps.
                Dim path As String = New Uri(PlumCEFBrowser1.url).LocalPath
                Process.Start(_codeEditor, Chr(34) & path & Chr(34))
            End If
        Catch ex As Exception
            Beep()
        End Try
    End Sub

    ''' <summary>
    ''' The three chrome style handlers tick their own item, clear the other two, set the flags and
    ''' call positionAllChrome to lay out the panel again.
    ''' </summary>
    Private Sub ShowAllChromeToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowAllChromeToolStripMenuItem.Click
        ShowAllChromeToolStripMenuItem.Checked = True
        NoChromeFullScreenToolStripMenuItem.Checked = False
        ShowCompactChromeToolStripMenuItem.Checked = False

        _browserChromeStyle = BrowserChromeStyles.chrome_All
        _fullScreenWindowsDesktopMode = False
        _fullScreen = False
        positionAllChrome()
    End Sub

    Private Sub NoChromeFullScreenToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NoChromeFullScreenToolStripMenuItem.Click
        NoChromeFullScreenToolStripMenuItem.Checked = True
        ShowAllChromeToolStripMenuItem.Checked = False
        ShowCompactChromeToolStripMenuItem.Checked = False

        _browserChromeStyle = BrowserChromeStyles.chrome_FullScreen
        _fullScreen = True
        ' Windows desktop full-screen mode is turned on only for device 0; for other devices the
        ' flag is left as it was.
        If _activeDevice.id = 0 Then
            _fullScreenWindowsDesktopMode = True
        End If
        positionAllChrome()
    End Sub

    Private Sub ShowCompactChromeToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowCompactChromeToolStripMenuItem.Click
        NoChromeFullScreenToolStripMenuItem.Checked = False
        ShowAllChromeToolStripMenuItem.Checked = False
        ShowCompactChromeToolStripMenuItem.Checked = True

        _browserChromeStyle = BrowserChromeStyles.chrome_Compact
        _fullScreenWindowsDesktopMode = False
        _fullScreen = False
        positionAllChrome()

    End Sub

End Class
