Imports System.IO

Public Class PageMenuTests

    ''' <summary>An executable that writes the arguments it is started with to a file, whole once it exists.</summary>
    Private Shared Function Recorder(folder As String, name As String, output As String) As String
        ' The first argument is written to a .tmp file and then renamed. A waiter that sees the
        ' output file exist therefore reads it whole.
        Dim p As String = Path.Combine(folder, name)
        File.WriteAllText(p, "#!/bin/sh" & vbLf & "echo ""$1"" > """ & output & ".tmp"" && mv """ & output & ".tmp"" """ & output & """" & vbLf)
        ' ACCESSPERMS grants read, write and execute to everyone, so the script can be run as a
        ' program.
        Mono.Unix.Native.Syscall.chmod(p, Mono.Unix.Native.FilePermissions.ACCESSPERMS)
        Return p
    End Function

    <Fact>
    Public Sub ScreenShotSavesThePngChosenInTheDialogAndOpensIt()
        Using sim As New Simulator
            Dim shot As String = Path.Combine(sim.Workspace.Root, "shot.png"), opened As String = Path.Combine(sim.Workspace.Root, "opened.txt")
            Recorder(sim.Workspace.Root, "xdg-open", opened)
            ' The workspace root goes first on PATH, so this recorder is found as xdg-open before
            ' any system one.
            Environment.SetEnvironmentVariable("PATH", sim.Workspace.Root & ":" & Environment.GetEnvironmentVariable("PATH"))
            ' This is registered before the click. The file is read straight after Click returns,
            ' so the dialog must be answered from the timer while the click is still running.
            Simulator.WhenOpen(Function(f) f.Text = "Save Screen Shot", Sub(f)
                                                                            ' The editable combo box is taken as the dialog's
                                                                            ' file-name box. Giving it a full path saves the
                                                                            ' shot there.
                                                                            Simulator.Find(Of ComboBox)(f, Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = shot
                                                                            Simulator.Find(Of Button)(f, Function(b) b.Text = "Save").PerformClick()
                                                                        End Sub)
            sim.Click(sim.Form.mnuSaveScreenShot)
            Using bmp As New Bitmap(shot)
                ' The saved image must be exactly the size of the browser control.
                Assert.Equal(sim.Form.PlumCEFBrowser1.Size, bmp.Size)
            End Using
            Assert.True(Workspace.WaitFor(Function() File.Exists(opened)))
            ' Trim drops the newline that echo adds.
            Assert.Equal(shot, File.ReadAllText(opened).Trim())
        End Using
    End Sub

    <Fact>
    Public Sub ViewPageSourceShowsTheCurrentPage()
        Using sim As New Simulator
            sim.Click(sim.Form.mnuViewSource)
            ' Single asserts that exactly one window carries the start page's URL in its caption.
            Dim f As Form = Application.OpenForms.Cast(Of Form).Single(Function(x) x.Text = "Source - " & sim.Workspace.PageUrl("index.html"))
            Assert.Contains("<title>Start</title>", f.Controls(0).Text)
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub EditPageOpensTheFileInTheCodeEditor()
        Dim edited As String = Nothing
        ' prepare runs before the form is made, so the recorder is already set as the code editor
        ' when the window reads its preferences.
        Using sim As New Simulator(Sub(w)
                                       edited = Path.Combine(w.Root, "edited.txt")
                                       ModGlobals.dataAccess.setGlobalPref("codeEditor", Recorder(w.Root, "editor.sh", edited))
                                   End Sub)
            sim.Click(sim.Form.mnuEditPage)
            Assert.True(Workspace.WaitFor(Function() File.Exists(edited)))
            ' The editor must receive the file path of the current page, not its file: URL.
            Assert.Equal(Path.Combine(sim.Workspace.ProjectFolder, "index.html"), File.ReadAllText(edited).Trim())
        End Using
    End Sub

    <Fact>
    Public Sub SavingAFileInTheProjectReloadsThePageOnce()
        Using sim As New Simulator
            Dim loads As Integer = 0
            ' The constructor has already waited for the first page to load. Any load counted from
            ' here is therefore a reload.
            AddHandler sim.Form.PlumCEFBrowser1.OnCEFLoadEnd, Sub(b, f, code) loads += 1
            File.WriteAllText(Path.Combine(sim.Workspace.ProjectFolder, "index.html"), "<title>Edited</title>")
            Assert.True(Workspace.WaitFor(Function() loads = 1))
            ' This allows 2 s for a second reload; the next assertion requires that none came.
            Workspace.WaitFor(Function() loads > 1, 2000)
            Assert.Equal(1, loads)
        End Using
    End Sub
End Class

Public Class ToolMenuTests

    <Fact>
    Public Sub GeolocationShowsTheDefaultsAndSavesTheEditedCoordinates()
        Using sim As New Simulator
            sim.Click(sim.Form.mnuGeolocation)
            Dim map As frmMap = Application.OpenForms.OfType(Of frmMap).Single()
            ' These are the coordinates the map shows for a project with no saved location.
            Assert.Equal("32.87636771083993", map.txtLat.Text)
            Assert.Equal("-79.77908196425437", map.txtLon.Text)
            map.txtLat.Text = "51.5"
            map.txtLon.Text = "-0.12"
            map.btnSave.PerformClick()
            ' Save stores the coordinates as project preferences, exactly as typed.
            Assert.Equal("51.5", ModGlobals.dataAccess.getProjectPref(sim.Workspace.ProjectGuid, "lat", ""))
            Assert.Equal("-0.12", ModGlobals.dataAccess.getProjectPref(sim.Workspace.ProjectGuid, "lon", ""))
            ' Opened again, Cancel must close the map window and leave no other open.
            sim.Click(sim.Form.mnuGeolocation)
            Application.OpenForms.OfType(Of frmMap).Single().btnCancel.PerformClick()
            Assert.Empty(Application.OpenForms.OfType(Of frmMap))
        End Using
    End Sub

    <Fact>
    Public Sub DeveloperToolsOpenOnceAndClosingEnablesTheItemsAgain()
        Using sim As New Simulator
            ' The caption ends with the project name the Workspace inserted into the projects
            ' table.
            Dim caption As String = "HTML5.Assist Developer Tools - Sample site"
            sim.Click(sim.Form.ShowDeveloperToolsToolStripMenuItem)
            ' Inspect Element while the tools are open must not open a second tools window.
            sim.Click(sim.Form.InspectElementMenuItem)
            Dim tools As Form() = Application.OpenForms.Cast(Of Form).Where(Function(f) f.Text = caption).ToArray()
            Assert.Single(tools)
            Assert.False(sim.Form.ShowDeveloperToolsToolStripMenuItem.Enabled)
            tools(0).Close()
            ' The items' enabled state is checked after the menu is opened again, as the user
            ' would see it.
            sim.OpenMenu()
            Assert.True(sim.Form.ShowDeveloperToolsToolStripMenuItem.Enabled)
            Assert.True(sim.Form.InspectElementMenuItem.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub FindTextReachesThePageAndAnEmptyTextStopsFinding()
        Using sim As New Simulator
            ' The private browser host and its non-public FindText property are read by
            ' reflection. This shows what text actually reached the page's find.
            Dim host As Object = GetType(Electrichromium1916.PlumCEFBrowser).GetField("_cefBrowserHost", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(sim.Form.PlumCEFBrowser1)
            Dim findText = host.GetType().GetProperty("FindText", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            ' In the first round "Start" is text on the start page. In the second, the empty text
            ' must replace it, which is what stops finding.
            For Each text As String In {"Start", ""}
                ' WhenOpen stops its timer after acting once, so each round registers a new
                ' handler.
                Simulator.WhenOpen(Function(f) TypeOf f Is frmFind, Sub(f)
                                                                       CType(f, frmFind).txtFind.Text = text
                                                                       CType(f, frmFind).btnOK.PerformClick()
                                                                   End Sub)
                sim.Click(sim.Form.FindMenuItem)
                Assert.Equal(text, findText.GetValue(host))
            Next
        End Using
    End Sub
End Class

Public Class SettingsMenuTests

    <Fact>
    Public Sub ProjectSettingsAreSavedOfferARestartAndApplyTheDevice()
        Using sim As New Simulator
            Dim offered As Boolean = False
            Simulator.WhenOpen(Function(f) TypeOf f Is frmRuntimeSettings, Sub(f)
                                                                               Dim rt As frmRuntimeSettings = CType(f, frmRuntimeSettings)
                                                                               ' This picks the first device whose name starts with
                                                                               ' "Android Phone". FindIndex gives -1 if there is
                                                                               ' none.
                                                                               rt.cboDevices.SelectedIndex = rt.cboDevices.Items.Cast(Of Object).ToList().FindIndex(Function(i) i.ToString().StartsWith("Android Phone"))
                                                                               rt.chkJavaScript.Checked = False
                                                                               rt.btnOK.PerformClick()
                                                                               ' This is registered only once OK is pressed, to
                                                                               ' catch the restart offer. That offer is titled like
                                                                               ' the simulator window, so the simulator itself is
                                                                               ' excluded. Answering No keeps this window running.
                                                                               Simulator.WhenOpen(Function(m) m.Text = "HTML5.Assist" AndAlso m IsNot sim.Form, Sub(m)
                                                                                                                                                         offered = True
                                                                                                                                                         Simulator.Find(Of Button)(m, Function(b) b.Text = "No").PerformClick()
                                                                                                                                                     End Sub)
                                                                           End Sub)
            sim.Click(sim.Form.BrowserRuntimeSettingsToolStripMenuItem)
            Assert.True(offered)
            ' The unchecked JavaScript box is stored as "0". The chosen device must be stored as
            ' "3" and must resize the window to 380 by 760.
            Assert.Equal("0", ModGlobals.dataAccess.getProjectPref(sim.Workspace.ProjectGuid, "javaScript", ""))
            Assert.Equal("3", ModGlobals.dataAccess.getProjectPref(sim.Workspace.ProjectGuid, "activeDevice", ""))
            Assert.Equal(New Size(380, 760), sim.Form.ClientSize)
            ' Applying the settings writes a thumbnail named after the project GUID.
            Assert.True(File.Exists(Path.Combine(ModGlobals.thumbnailsDirectory, sim.Workspace.ProjectGuid & ".png")))
        End Using
    End Sub

    <Fact>
    Public Sub ProjectSettingsTakeEffectAtStartUp()
        Dim gpuOff As Boolean = False, smooth As Boolean = False
        Using sim As New Simulator(Sub(w)
                                       ' These preferences are stored before the form is made: gpu
                                       ' off, developer tools opening on their own, and page2 as
                                       ' the most recent page.
                                       For Each pref As String() In {({"gpu", "0"}), ({"autoOpenDevTools", "1"}), ({"mostRecentPage", w.PageUrl("page2.html")})}
                                           ModGlobals.dataAccess.setProjectPref(w.ProjectGuid, pref(0), pref(1))
                                       Next
                                   End Sub,
                                   Sub(f) AddHandler f.PlumCEFBrowser1.OnCEFBeforeCommandLineProcessing, Sub(t, c)
                                                                                                        gpuOff = c.HasSwitch("disable-gpu")
                                                                                                        smooth = c.HasSwitch("enable-smooth-scrolling")
                                                                                                    End Sub)
            Assert.True(gpuOff AndAlso smooth)
            ' The start page is the stored most recent page, not the project's index.html.
            Assert.Equal(sim.Workspace.PageUrl("page2.html"), sim.Form.PlumCEFBrowser1.url)
            Assert.True(Workspace.WaitFor(Function() Application.OpenForms.Cast(Of Form).Any(Function(f) f.Text = "HTML5.Assist Developer Tools - Sample site")))
            sim.Go(sim.Workspace.PageUrl("index.html"))
            ' Navigating updates mostRecentPage to the new page.
            Assert.Equal(sim.Workspace.PageUrl("index.html"), ModGlobals.dataAccess.getProjectPref(sim.Workspace.ProjectGuid, "mostRecentPage", ""))
        End Using
    End Sub

    <Fact>
    Public Sub GlobalPreferencesAreSavedAndRelayTheDevice()
        Using sim As New Simulator
            ' Device 1 is chosen first. With skins turned off, that device's window must then have
            ' a client size of 340 by 688.
            sim.ChooseDevice(1)
            Simulator.WhenOpen(Function(f) TypeOf f Is frmGlobalPrefs, Sub(f)
                                                                           Dim g As frmGlobalPrefs = CType(f, frmGlobalPrefs)
                                                                           ' The editor path is saved as typed, and each
                                                                           ' cleared check box is stored as "0".
                                                                           g.txtCodeEditor.Text = "/usr/bin/gedit"
                                                                           g.chkUseSkins.Checked = False
                                                                           g.chkScreenShotOpen.Checked = False
                                                                           g.btnOK.PerformClick()
                                                                       End Sub)
            sim.Click(sim.Form.HTML5AssistSettingsToolStripMenuItem)
            Assert.Equal("/usr/bin/gedit", ModGlobals.dataAccess.getGlobalPref("codeEditor", ""))
            Assert.Equal("0", ModGlobals.dataAccess.getGlobalPref("useSkins", ""))
            Assert.Equal("0", ModGlobals.dataAccess.getGlobalPref("screenShotOpen", ""))
            Assert.Equal(New Size(340, 688), sim.Form.ClientSize)
            Assert.True(File.Exists(Path.Combine(ModGlobals.thumbnailsDirectory, sim.Workspace.ProjectGuid & ".png")))
        End Using
    End Sub
End Class
