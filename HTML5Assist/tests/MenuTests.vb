Imports System.IO

Public Class LayoutMenuTests

    <Fact>
    Public Sub RotateSwapsWindowAndViewportButNotInDesktopMode()
        ' Device 6 is device 3 stored wider than tall.
        Using sim As New Simulator(Sub(w)
                                       ' The INSERT names no columns, so the selected values must
                                       ' follow the devices table's column order; height and width
                                       ' are selected in each other's places.
                                       Using cn As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & Path.Combine(ModGlobals.settingsDirectory, "HTML5Assist.db")), cmd As New Mono.Data.Sqlite.SqliteCommand("INSERT INTO devices SELECT 6, 'Wide phone', height, width, ua, topChromeHeight, topChromeHeightOnScroll, topStatusBarOnlyHeight, bottomChromeHt FROM devices WHERE id = 3", cn)
                                           cn.Open()
                                           cmd.ExecuteNonQuery()
                                       End Using
                                   End Sub)
            ' Before any device is chosen the form is in desktop mode, where rotating must leave
            ' the window size unchanged.
            Dim desktop As Size = sim.Form.Size
            sim.Click(sim.Form.mnuRotate)
            Assert.Equal(desktop, sim.Form.Size)

            ' The tall device 3 and its wide copy must rotate to the same sizes and back, so the
            ' layout depends only on orientation and not on how the device was stored.
            For Each id As Integer In {3, 6}
                sim.ChooseDevice(id)
                sim.Click(sim.Form.mnuRotate)
                ' In landscape the 380 by 760 client area becomes 760 by 380 and the 360 by 640
                ' viewport becomes 640 by 360.
                Assert.Equal(New Size(760, 380), sim.Form.ClientSize)
                Assert.Equal(New Size(640, 360), sim.Form.pnlWebHost.ClientSize)
                sim.Click(sim.Form.mnuRotate)
                Assert.Equal(New Size(380, 760), sim.Form.ClientSize)
                Assert.Equal(New Size(360, 640), sim.Form.pnlWebHost.ClientSize)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub ChromeModesSetTheTopPanelAndTellThePage()
        Using sim As New Simulator
            sim.ChooseDevice(1)
            sim.Click(sim.Form.ShowCompactChromeToolStripMenuItem)
            ' Compact chrome gives a 40 pixel top panel, no chrome 20 and full chrome 64, and the
            ' page's fullScreen flag is true only in the no-chrome mode.
            Assert.Equal(40, sim.Form.Panel1.Height)
            ' Eval returns the script result as text, so booleans are compared as the strings true
            ' and false.
            Assert.Equal("false", sim.Eval("__haAPI.fullScreen"))
            sim.Click(sim.Form.NoChromeFullScreenToolStripMenuItem)
            Assert.Equal(20, sim.Form.Panel1.Height)
            Assert.Equal("true", sim.Eval("__haAPI.fullScreen"))
            sim.Click(sim.Form.ShowAllChromeToolStripMenuItem)
            Assert.Equal(64, sim.Form.Panel1.Height)
            Assert.Equal("false", sim.Eval("__haAPI.fullScreen"))
        End Using
    End Sub

    <Fact>
    Public Sub TheMenuOpensOnThePageAndShortcutsRunTheirItemsAlsoBackFromFullScreen()
        Using sim As New Simulator
            Dim size As Size = sim.Form.Size
            ' F11 makes the window cover the whole screen, and a right click must still open the
            ' context menu while it does.
            sim.Press(Keys.F11)
            Assert.Equal(Screen.FromControl(sim.Form).Bounds, sim.Form.Bounds)
            ' UserDoes invokes the form's OnMouseUp with a right button release at 30, 40, in
            ' place of a real click.
            sim.UserDoes("OnMouseUp", New MouseEventArgs(MouseButtons.Right, 1, 30, 40, 0))
            Assert.True(sim.Form.ContextMenuStrip1.Visible)
            sim.Form.ContextMenuStrip1.Close()
            sim.Press(Keys.F11)
            ' The second F11 must bring back the window size from before full screen.
            Assert.Equal(size, sim.Form.Size)

            sim.Press(Keys.Control Or Keys.P)
            ' Ctrl+P must reach the page's print, which the test page records in window.printed;
            ' Alt+D must show the address box.
            Assert.Equal("true", sim.Eval("window.printed"))
            sim.Press(Keys.Alt Or Keys.D)
            Assert.True(sim.Form.TextBox1.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub InALinkedInstanceAShortcutRunsOnlyAnEnabledItemOncePerPress()
        ' Device 3 is forced through a global, so Ctrl+Right rotates it to the same 760 by 380
        ' landscape window as in the rotate test.
        Using sim As New Simulator(configure:=Sub(f) ModGlobals.gForceDeviceID = 3)
            Dim page2 As String = sim.Workspace.PageUrl("page2.html")
            sim.Go(page2)
            sim.Press(Keys.Control Or Keys.Right)
            Assert.Equal(New Size(760, 380), sim.Form.ClientSize)

            ' Loads are recorded only from here on, so the first one after both presses must be
            ' page2 itself: whichever shortcut runs first may not navigate anywhere else.
            Dim loads As New List(Of String)
            AddHandler sim.Form.PlumCEFBrowser1.OnCEFLoadStart, Sub(b, f) loads.Add(f.Url)
            sim.Press(Keys.Control Or Keys.Shift Or Keys.F5)
            sim.Press(Keys.F5)
            Assert.True(Workspace.WaitFor(Function() loads.Count > 0))
            Assert.Equal(page2, loads(0))
        End Using
    End Sub

    <Fact>
    Public Sub ADeviceChangeKeepsTheWindowOnTheScreen()
        Using sim As New Simulator
            sim.ChooseDevice(1)
            ' Going from device 1 to device 5 resizes the window, and its top-left corner must
            ' stay inside the working area; the message shows the location when this fails.
            sim.ChooseDevice(5)
            Dim area As Rectangle = Screen.FromControl(sim.Form).WorkingArea
            Assert.True(sim.Form.Left >= area.Left AndAlso sim.Form.Top >= area.Top, "at " & sim.Form.Location.ToString())
        End Using
    End Sub

    <Fact>
    Public Sub FullScreenDesktopFillsTheScreenAndASecondToggleRestores()
        Using sim As New Simulator
            ' Size, location and viewport are all saved before full screen so the second toggle
            ' can be checked to restore each of them exactly.
            Dim size As Size = sim.Form.Size, location As Point = sim.Form.Location, viewport As Size = sim.Form.pnlWebHost.Size
            sim.Click(sim.Form.mnuFullScreenDesktop)
            Assert.Equal(Screen.FromControl(sim.Form).Bounds, sim.Form.Bounds)
            sim.Click(sim.Form.mnuFullScreenDesktop)
            Assert.Equal(size, sim.Form.Size)
            Assert.Equal(location, sim.Form.Location)
            Assert.Equal(viewport, sim.Form.pnlWebHost.Size)
        End Using
    End Sub
End Class

Public Class NavigationMenuTests

    <Fact>
    Public Sub TheAddressBarGoesWhereTheUserTypes()
        Using sim As New Simulator
            sim.Click(sim.Form.mnuShowAddressBar)
            Assert.True(sim.Form.TextBox1.Visible)
            sim.Form.TextBox1.Text = sim.Workspace.PageUrl("page2.html")
            ' OnKeyDown is protected, so reflection invokes it to give the address box an Enter
            ' key as a key press would.
            GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(sim.Form.TextBox1, {New KeyEventArgs(Keys.Enter)})
            Assert.True(Workspace.WaitFor(Function() sim.Form.PlumCEFBrowser1.url = sim.Workspace.PageUrl("page2.html")))

            ' An interrupted navigation leaves the page shown: the error page is not asked for.
            Dim errors As Integer = 0, browsed As New List(Of String)
            ' Requests for stop.html are cancelled before loading, which must raise exactly one
            ' load error.
            AddHandler sim.Form.PlumCEFBrowser1.OnCefBeforeResourceLoad, Sub(b As CefBrowser, f As CefFrame, r As CefRequest, ByRef rv As CefReturnValue) If r.Url.EndsWith("stop.html") Then rv = CefReturnValue.Cancel
            AddHandler sim.Form.PlumCEFBrowser1.OnCEFLoadError, Sub(b, f, code, text, u) errors += 1
            AddHandler sim.Form.PlumCEFBrowser1.OnCEFBeforeBrowse, Sub(b As CefBrowser, f As CefFrame, r As CefRequest, redirect As Boolean, ByRef cancel As Boolean)
                                                                       browsed.Add(r.Url)
                                                                       cancel = r.Url.StartsWith("res://")
                                                                   End Sub
            sim.Form.PlumCEFBrowser1.Navigate(sim.Workspace.PageUrl("stop.html"))
            Assert.True(Workspace.WaitFor(Function() errors = 1))
            ' WaitFor gives False when its condition never holds within the limit, here 1000, so
            ' False means no request for the error page was seen.
            Assert.False(Workspace.WaitFor(Function() browsed.Contains("res://error.html"), 1000))
        End Using
    End Sub

    <Fact>
    Public Sub BackForwardReloadStartPageAndPrint()
        Using sim As New Simulator
            Dim index As String = sim.Workspace.PageUrl("index.html"), page2 As String = sim.Workspace.PageUrl("page2.html")
            ' Going to page2 from the start page gives Back and Forward one history entry to move
            ' over in each direction.
            sim.Go(page2)
            sim.Click(sim.Form.mnuBack)
            Assert.True(Workspace.WaitFor(Function() sim.Form.PlumCEFBrowser1.url = index))
            sim.Click(sim.Form.mnuForward)
            Assert.True(Workspace.WaitFor(Function() sim.Form.PlumCEFBrowser1.url = page2))

            Dim starts As Integer = 0
            AddHandler sim.Form.PlumCEFBrowser1.OnCEFLoadStart, Sub(b, f) starts += 1
            ' Load starts are counted only from after the history moves, so the reload must
            ' produce exactly one.
            sim.Click(sim.Form.mnuReload)
            Assert.True(Workspace.WaitFor(Function() starts = 1))
            sim.Click(sim.Form.mnuReloadStartPage)
            ' Reload start page must go back to index even though page2 is showing.
            Assert.True(Workspace.WaitFor(Function() sim.Form.PlumCEFBrowser1.url = index))

            sim.Click(sim.Form.mnuPrint)
            ' Printing is checked through the page's window.printed flag rather than through a
            ' print dialog.
            Assert.Equal("true", sim.Eval("window.printed"))
        End Using
    End Sub
End Class
