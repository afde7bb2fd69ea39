Imports System.IO

Public Class StartTests

    <Fact>
    Public Sub GuidOpensTheProjectsStartPageAndUrlOpensThatAddress()
        Using w As New Workspace
            Dim p As Process = w.Start("/GUID=" & w.ProjectGuid)
            Try
                Assert.True(w.Heard(w.ProjectGuid & "^simulatorActive"))
                Assert.True(w.Heard("^|nav|" & w.PageUrl("index.html")))
                w.CloseAll(p)

                ' Started with /URL= instead of /GUID=, the program announces child_open rather
                ' than simulatorActive.
                p = w.Start("/URL=" & w.PageUrl("page2.html"))
                Assert.True(w.Heard("^child_open"))
                Assert.True(w.Heard("^|nav|" & w.PageUrl("page2.html")))
                w.CloseAll(p)
            Finally
                ' p is always the process started last, so only that one can still need killing.
                If Not Workspace.Ended(p) Then p.Kill()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub APageThatFailsToLoadShowsTheEmbeddedErrorPage()
        Using w As New Workspace
            ' Nothing listens on the port FreePort just released, so loading the address fails and
            ' the embedded error page is shown.
            Dim p As Process = w.Start("/BLANK /URL=http://127.0.0.1:" & FreePort() & "/")
            Try
                Assert.True(w.Heard("^|nav|res://error.html"))
                w.CloseAll(p)
            Finally
                If Not Workspace.Ended(p) Then p.Kill()
            End Try
        End Using
    End Sub

    Private Shared Function FreePort() As Integer
        ' Port 0 lets the system pick a free loopback port. Stopping the listener frees it again
        ' for the program to try.
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        Dim port As Integer = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
        Return port
    End Function
End Class
