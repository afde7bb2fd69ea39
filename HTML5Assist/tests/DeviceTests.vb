Imports ElectricPlum.CEFWrapper

Public Class DeviceTests

    <Fact>
    Public Sub SimulateLaysOutTheDeviceReloadsWithItsUserAgentAndSavesIt()
        Using sim As New Simulator
            Dim agents As New List(Of String)
            ' The handler records the User-Agent header of every resource request, so each wait
            ' below passes only after a request really went out with the chosen device's string.
            AddHandler sim.Form.PlumCEFBrowser1.OnCefBeforeResourceLoad, Sub(b As CefBrowser, f As CefFrame, r As CefRequest, ByRef rv As CefReturnValue) agents.Add(r.GetHeaderMap()("User-Agent"))
            Dim devices As Dictionary(Of Integer, Device) = ModGlobals.dataAccess.getAllDevices()

            sim.ChooseDevice(1)
            Assert.True(Workspace.WaitFor(Function() agents.Contains(devices(1).ua)))
            ' Device 1 checks the whole window Size while device 3 below checks ClientSize; either
            ' way the window exceeds the web host panel, here by 60 by 232 pixels (380 by 800
            ' against 320 by 568).
            Assert.Equal(New Size(380, 800), sim.Form.Size)
            Assert.Equal(New Size(320, 568), sim.Form.pnlWebHost.ClientSize)
            Assert.NotNull(sim.Form.BackgroundImage)
            ' The chosen device is stored as a project preference under the workspace's project
            ' id, as its number in text.
            Assert.Equal("1", ModGlobals.dataAccess.getProjectPref(sim.Workspace.ProjectGuid, "activeDevice", ""))

            sim.ChooseDevice(3)
            Assert.True(Workspace.WaitFor(Function() agents.Contains(devices(3).ua)))
            Assert.Equal(New Size(380, 760), sim.Form.ClientSize)
            Assert.Equal(New Size(360, 640), sim.Form.pnlWebHost.ClientSize)
            Assert.Equal("3", ModGlobals.dataAccess.getProjectPref(sim.Workspace.ProjectGuid, "activeDevice", ""))
        End Using
    End Sub
End Class
