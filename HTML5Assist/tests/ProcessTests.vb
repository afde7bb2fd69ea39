Imports System.IO
Imports System.Net

Public Class LinkedInstanceTests

    <Fact>
    Public Sub ALinkedInstanceIsCountedFollowsNavigationAndRotationAndEndsWithTheMainOne()
        ' Each request the local server receives adds "user agent + space + path" here. The server
        ' thread writes to this list and the test reads it, so both sides lock it.
        Dim agents As New List(Of String)
        Dim listener As New HttpListener
        ' The port is drawn from 20000 to 59999. The prefix ends with "/", as HttpListener
        ' prefixes must.
        Dim url As String = "http://127.0.0.1:" & New Random().Next(20000, 60000) & "/"
        listener.Prefixes.Add(url)
        listener.Start()
        ' The thread serves requests until listener.Close makes GetContext throw. The empty Catch
        ' then ends the thread. IsBackground keeps it from holding the test process open.
        Dim serve As New Threading.Thread(Sub()
                                              Try
                                                  Do
                                                      Dim c As HttpListenerContext = listener.GetContext()
                                                      SyncLock agents
                                                          agents.Add(c.Request.UserAgent & " " & c.Request.Url.AbsolutePath)
                                                      End SyncLock
                                                      ' Closing the response sends an empty reply, so the
                                                      ' page load that asked for it can finish.
                                                      c.Response.Close()
                                                  Loop
                                              Catch
                                              End Try
                                          End Sub) With {.IsBackground = True}
        serve.Start()
        Try
            Using sim As New Simulator
                ' The child window is started from this process rather than through
                ' Workspace.Start. It finds the workspace's settings only through the environment
                ' it inherits from here.
                Environment.SetEnvironmentVariable("XDG_DATA_HOME", sim.Workspace.Root)
                ' The test expects the child's requests to carry the user agent stored under key
                ' 0. That is not the device whose ID 1 is chosen on the next line.
                Dim devices As Dictionary(Of Integer, Device) = ModGlobals.dataAccess.getAllDevices()
                sim.ChooseDevice(1)
                sim.OpenMenu()
                ' This is the new-instance item whose Tag is 0.
                sim.Click(sim.Form.mnuNewInstance.DropDownItems.Cast(Of ToolStripMenuItem).First(Function(i) CInt(i.Tag) = 0))
                Assert.True(sim.Workspace.Heard("^child_open"))
                ' The label ends in "| x2" once this window counts the linked child as a second
                ' instance.
                Assert.True(Workspace.WaitFor(Function() sim.Form.Label1.Text.EndsWith("| x2")))
                ' Single asserts that exactly one process has this GUID on its command line. That
                ' process is the child, because this window runs inside the test process with no
                ' such argument.
                Dim child As Process = Workspace.ProcessesWith("/GUID=" & sim.Workspace.ProjectGuid).Single()
                ' A navigation to the start page sent by another instance can only come from the
                ' child. Messages prefixed with this window's own instance ID are skipped.
                Assert.True(Workspace.WaitFor(Function()
                                                  SyncLock sim.Workspace.Messages
                                                      Return sim.Workspace.Messages.Exists(Function(m) Not m.StartsWith(ModGlobals.gInstanceID) AndAlso m.EndsWith("^|nav|" & sim.Workspace.PageUrl("index.html")))
                                                  End SyncLock
                                              End Function))

                ' A condition that is never true makes a 500 ms pause that still pumps window
                ' messages.
                Workspace.WaitFor(Function() False, 500)
                sim.Go(url & "Pages/One.html")
                Assert.True(Workspace.WaitFor(Function()
                                                  SyncLock agents
                                                      Return agents.Contains(devices(0).ua & " /Pages/One.html")
                                                  End SyncLock
                                              End Function))

                ' After rotating, this window must be wider than it is tall, and a rotate message
                ' carrying this window's instance ID must have been broadcast.
                sim.Click(sim.Form.mnuRotateAll)
                Assert.True(sim.Form.Width > sim.Form.Height)
                Assert.True(sim.Workspace.Heard(ModGlobals.gInstanceID & "^rotate"))

                sim.Form.Close()
                ' Closing the main window must also end the child. Ended counts a zombie process
                ' as ended.
                Assert.True(Workspace.WaitFor(Function() Workspace.Ended(child)))
            End Using
        Finally
            ' Closing the listener also ends the server thread, as described where it is started.
            listener.Close()
        End Try
    End Sub
End Class

Public Class AdminTests

    <Fact>
    Public Sub WithNoAdminASimulatorStartsTheHelperWhichClosesWithIt()
        ' With actAsAdmin False, the Workspace leaves isAdminRunning unanswered, so the simulator
        ' has to start its helper.
        Using w As New Workspace(actAsAdmin:=False)
            Dim sim As Process = w.Start("/GUID=" & w.ProjectGuid)
            Try
                Assert.True(w.Heard(w.ProjectGuid & "^isAdminRunning"))
                ' The helper is recognised by /ADDGUID= on its command line. The wait lasts until
                ' exactly one such process exists.
                Assert.True(Workspace.WaitFor(Function() Workspace.ProcessesWith("/ADDGUID=" & w.ProjectGuid).Count = 1))
                Dim helper As Process = Workspace.ProcessesWith("/ADDGUID=" & w.ProjectGuid).Single()
                ' Each attempt asks again and allows 1 s for the answer. Attempts repeat for up to
                ' 20 s, since the helper may not be listening yet when it first appears.
                Assert.True(Workspace.WaitFor(Function()
                                                  w.Send("test^isAdminRunning")
                                                  Return w.Heard("globalBroadcast^adminIsRunning", 1000)
                                              End Function, 20000))
                w.CloseAll(sim)
                Assert.True(w.Heard(w.ProjectGuid & "^projectClose"))
                ' The helper must end after the simulator announces projectClose.
                Assert.True(Workspace.WaitFor(Function() Workspace.Ended(helper)))
            Finally
                ' ProcessesWith matches both /GUID= and /ADDGUID= command lines, so this kills the
                ' simulator and the helper if a failed assertion left them running.
                For Each p As Process In Workspace.ProcessesWith(w.ProjectGuid)
                    p.Kill()
                Next
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub TheAdminWindowAnswersSoNoHelperIsStarted()
        Using w As New Workspace(actAsAdmin:=False)
            ' Starting with no arguments opens the admin window.
            Dim admin As Process = w.Start("")
            Dim sim As Process = Nothing
            Try
                Assert.True(w.Heard("globalBroadcast^adminConsoleLoaded"))
                sim = w.Start("/GUID=" & w.ProjectGuid)
                Assert.True(w.Heard("globalBroadcast^adminIsRunning"))
                ' This is a 3 s pause during which a helper would have had time to appear.
                Workspace.WaitFor(Function() False, 3000)
                Assert.Empty(Workspace.ProcessesWith("/ADDGUID="))
                w.CloseAll(sim)
            Finally
                admin.Kill()
                ' sim is still Nothing if an assertion failed before it was started.
                If sim IsNot Nothing AndAlso Not Workspace.Ended(sim) Then sim.Kill()
            End Try
        End Using
    End Sub
End Class

Public Class RestartTests

    <Fact>
    Public Sub ClearCacheRestartRelaunchesTheProjectWithItsCacheEmptiedOnce()
        Using w As New Workspace
            ' The cache folder lives inside the project folder. It is seeded with a stale file
            ' that the restart must remove.
            Dim cache As String = Path.Combine(w.ProjectFolder, "HTML5Assist_Browser_Cache")
            Directory.CreateDirectory(cache)
            File.WriteAllText(Path.Combine(cache, "old.txt"), "stale")
            Dim admin As Process = w.Start("")
            Try
                Assert.True(w.Heard("globalBroadcast^adminConsoleLoaded"))
                w.Send(w.ProjectGuid & "^restart_clear")
                ' The relaunched simulator announces itself on the project's GUID.
                Assert.True(w.Heard(w.ProjectGuid & "^simulatorActive"))
                Assert.False(File.Exists(Path.Combine(cache, "old.txt")))
                ' Reading "0" back shows the clear-cache request applied to this one relaunch
                ' only.
                Assert.Equal("0", ModGlobals.dataAccess.getProjectPref(w.ProjectGuid, "clearCacheThisTime", ""))
                ' The relaunched simulator is the only process with /GUID= and this project on its
                ' command line.
                w.CloseAll(Workspace.ProcessesWith("/GUID=" & w.ProjectGuid).Single())
            Finally
                admin.Kill()
                For Each p As Process In Workspace.ProcessesWith(w.ProjectGuid)
                    p.Kill()
                Next
            End Try
        End Using
    End Sub
End Class

Public Class CloseTests

    <Fact>
    Public Sub CloseClosesTheWindowAndTellsTheAdmin()
        Using sim As New Simulator
            ' Click opens the menu before clicking the item, as the user does.
            sim.Click(sim.Form.CloseToolStripMenuItem)
            Assert.False(sim.Form.Visible)
            Assert.True(sim.Workspace.Heard(sim.Workspace.ProjectGuid & "^projectClose"))
        End Using
    End Sub
End Class
