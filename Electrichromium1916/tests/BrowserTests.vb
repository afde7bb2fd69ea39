Imports System.IO

Public Class StartupTests

    <Fact>
    Public Sub StartsTheRuntimeAndShutsItDownWithTheControl()
        Dim events As New List(Of String)
        Dim h As New Host(Sub(b)
                              AddHandler b.OnExtractEmbeddedDependencies, Sub(ByRef rule As PlumCEFBrowser.extractEmbeddedDependenciesRules) events.Add("extract")
                              AddHandler b.GetRuntimeSettings, Sub(s) events.Add("runtime settings")
                              AddHandler b.OnCEFContextInitialized, Sub() events.Add("context")
                              AddHandler b.GetBrowserSettings, Sub(s) events.Add("browser settings")
                              AddHandler b.OnCEFAfterCreated, Sub(br) events.Add("created")
                              AddHandler b.OnCEFBeforeClose, Sub(br) events.Add("closed")
                          End Sub)
        ' The host constructor pumps messages once after showing the form, so every startup
        ' callback, ending with "created", is expected to have arrived by here. "closed" is
        ' expected only after disposal.
        Assert.Equal({"extract", "runtime settings", "context", "browser settings", "created"}, events)
        h.Dispose()
        ' Disposing the host closes and disposes the form, and the browser's close callback must
        ' be the latest event recorded.
        Assert.Equal("closed", events.Last())
    End Sub

    <Fact>
    Public Sub StartsOnceWhenTheHostRecreatesItsWindowWhileStarting()
        ' The recreate case runs in a separate process through RunHost. Its printed lines must
        ' show exactly one creation followed by shutdown.
        Assert.Equal({"created 1", "closed down"}, PluginTests.RunHost("recreate"))
    End Sub
End Class

Public Class NavigationTests

    <Fact>
    Public Sub LoadsFileAndHttpPagesAndGoesBack()
        ' A unique file name in the temp folder keeps a run from reading a page left by an earlier
        ' one.
        Dim page As String = Path.Combine(Path.GetTempPath(), "first" & Guid.NewGuid.ToString("N") & ".html")
        File.WriteAllText(page, "<html><head><title>First page</title></head><body>one</body></html>")
        Using server As New LoopbackServer(Sub(c) LoopbackServer.Write(c, "<title>Second &amp; last</title>")), h As New Host()
            Dim fileUrl As String = New Uri(page).AbsoluteUri
            h.Go(fileUrl)
            ' Go clears Log before navigating, so each assertion sees only the events of that
            ' navigation, in their order.
            Assert.Equal({"loading True", "start", "address " & fileUrl, "title First page", "end 200", "loading False"}, h.Log)

            h.Go(server.Url)
            ' The server's title contains an HTML entity, and the logged title is expected
            ' decoded: "&amp;" becomes "&".
            Assert.Equal({"loading True", "start", "address " & server.Url, "title Second & last", "end 200", "loading False"}, h.Log)
            ' Loading the same address again must not add a history entry, because the single
            ' GoBack below is expected to land on the file page.
            h.Go(server.Url)

            h.Log.Clear()
            h.Browser.GoBack()
            ' GoBack does not go through Go, so the log is cleared by hand and messages are pumped
            ' until a load reports status 200.
            Assert.True(Host.WaitFor(Function() h.Log.Contains("end 200")))
            Assert.Equal(fileUrl, h.Browser.url)
        End Using
    End Sub

    <Fact>
    Public Sub APageThatCannotBeLoadedRaisesLoadError()
        Using h As New Host()
            ' FreePort returns a port that nothing listens on once it is released, so the request
            ' is refused and an error line is expected instead of a 200 end.
            Dim url As String = "http://127.0.0.1:" & LoopbackServer.FreePort() & "/"
            h.Go(url)
            Assert.Contains("error " & url, h.Log)
            Assert.DoesNotContain("end 200", h.Log)
        End Using
    End Sub
End Class

Public Class UserAgentTests

    <Fact>
    Public Sub EveryRequestCarriesTheControlsUserAgent()
        Dim seen As String = Nothing
        Using server As New LoopbackServer(Sub(c) LoopbackServer.Write(c, "<title>ua</title>")),
              h As New Host(Sub(b)
                                b.userAgent = "HTML5Assist-Test/1.0"
                                ' The handler captures the User-Agent header as the control sees
                                ' it before the request goes out, for comparison with what the
                                ' server receives.
                                AddHandler b.OnCefBeforeResourceLoad, Sub(br As CefBrowser, f As CefFrame, r As CefRequest, ByRef rv As CefReturnValue) seen = r.GetHeaderMap()("User-Agent")
                            End Sub)
            h.Go(server.Url)
            ' The header on the wire, kept by the server for each request, and the one seen in the
            ' callback must both equal the configured string.
            Assert.Equal("HTML5Assist-Test/1.0", server.Requests.Last()("User-Agent"))
            Assert.Equal("HTML5Assist-Test/1.0", seen)
        End Using
    End Sub
End Class
