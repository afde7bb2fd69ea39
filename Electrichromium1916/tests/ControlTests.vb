Imports System.IO
Imports System.Drawing

Public Class HostCallTests

    ''' <summary>
    ''' Native handler for host calls: it reads integers "a" and "b" from the parsed arguments and
    ''' writes their sum and a non-ASCII string to the reply. This lets the test check how numbers
    ''' and text are encoded in the JSON answer.
    ''' </summary>
    Private Class Adder
        Implements INativeCode
        Public Sub callNativeCode(method As String, args As Dictionary(Of String, Object), retArgs As Dictionary(Of String, Object)) Implements INativeCode.callNativeCode
            retArgs("sum") = CInt(args("a")) + CInt(args("b"))
            retArgs("text") = "héllo Zoë"
        End Sub
    End Class

    ''' <summary>
    ''' Reads the main frame's source through a GetPageSource visitor. The browser object comes from
    ''' Tag, so the test must install an after-created handler that stores it there.
    ''' </summary>
    Private Shared Function Source(h As Host) As String
        Dim v As New GetPageSource
        h.Browser.Tag.GetMainFrame().GetSource(v)
        Return v.pageSource
    End Function

    <Fact>
    Public Sub AnXhrRequestReachesTheHostAndGetsItsJsonReply()
        Using h As New Host(Sub(b)
                                AddHandler b.OnCEFAfterCreated, Sub(br) b.Tag = br
                                ' JSON handler: it echoes the method name with non-ASCII text,
                                ' plus the length of the raw argument string. For "[1,2]" that
                                ' length is 5.
                                AddHandler b.OnCallNativeCodeJSON, Sub(m As String, a As String, ByRef o As String) o = "{""method"":""" & m & " héllo Zoë"",""length"":" & a.Length & "}"
                            End Sub)
            ' With _nativeCodeHandler set, a plain host call is expected to be routed to Adder
            ' with parsed arguments.
            h.Browser._nativeCodeHandler = New Adder
            ' The address carries pipe-separated parts: callback name, method, and URL-escaped
            ' JSON arguments. Escaping keeps the quotes and braces intact. The expected reply has
            ' 2+3 = 5 and the text unchanged, so UTF-8 must survive the round trip.
            h.Go("xhr://callhost/|cb|add|" & Uri.EscapeDataString("{""a"":2,""b"":3}"))
            Assert.Equal("{""sum"":5,""text"":""héllo Zoë""}", Source(h))
            ' The extra "JSON" segment sends the call to OnCallNativeCodeJSON with the raw
            ' argument string instead of the native handler. The expected reply is built from the
            ' method name and the argument length 5.
            h.Go("xhr://callhost/|JSON|cb|count|" & Uri.EscapeDataString("[1,2]"))
            Assert.Equal("{""method"":""count héllo Zoë"",""length"":5}", Source(h))
        End Using
    End Sub
End Class

Public Class ScriptTests

    <Fact>
    Public Sub ScriptRunsInThePageAndItsResultComesBackByName()
        Using h As New Host()
            h.Go("about:blank")
            ' The async call returns no result, but it defines x in the page. The later
            ' synchronous call reads it: 40+2 gives "42".
            h.Browser.executeJavaScriptAsync("var x = 40;")
            Assert.Equal("3", h.Browser.executeJavaScriptWithResult("1+2"))
            Assert.Equal("42", h.Browser.executeJavaScriptWithResult("x+2"))
            ' about:blank has an empty title, which must come back as an empty string rather than
            ' Nothing or "null".
            Assert.Equal("", h.Browser.executeJavaScriptWithResult("document.title"))
            ' VB does not escape backslashes, so the script contains 'a\\b', a three-character
            ' JavaScript string. With the line feed inside the expression, the result is 3+2 = 5,
            ' showing that escapes and multi-line scripts pass through unchanged.
            Assert.Equal("5", h.Browser.executeJavaScriptWithResult("'a\\b'.length +" & vbLf & "2"))
        End Using
    End Sub
End Class

Public Class PageTests

    ''' <summary>
    ''' Writes html to a uniquely named temp file and returns its file URI, ready to pass to Go.
    ''' </summary>
    Friend Shared Function TempPage(html As String) As String
        Dim p As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N") & ".html")
        File.WriteAllText(p, html)
        Return New Uri(p).AbsoluteUri
    End Function

    <Fact>
    Public Sub ViewSourceShowsThePageSource()
        Using h As New Host()
            h.Go(TempPage("<title>src</title><p>body text</p>"))
            h.Browser.viewSource()
            ' The source window is found among open forms by its caption prefix. Single fails if
            ' there is none or more than one.
            Dim f As Form = Application.OpenForms.Cast(Of Form).Single(Function(x) x.Text.StartsWith("Source - "))
            Assert.Contains("<p>body text</p>", f.Controls(0).Text)
            ' Closing the window keeps later tests from finding it among the open forms.
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub ScreenShotWritesAPngOfTheBrowserAsShownAndASmallerThumbnail()
        ' A red back colour makes the centre pixel of the full screenshot predictable.
        Using h As New Host(Sub(b) b.BackColor = Color.Red)
            Dim full As String = Path.GetTempFileName(), thumb As String = Path.GetTempFileName()
            ' Refresh paints the form before capture, so the image shows the colour as displayed.
            h.Form.Refresh()
            ' False writes the full-size image and True a thumbnail, each to its own temp file.
            h.Browser.saveScreenShot(full, False)
            h.Browser.saveScreenShot(thumb, True)
            Using a As New Bitmap(full), b As New Bitmap(thumb)
                Assert.Equal(h.View.BackColor.ToArgb(), a.GetPixel(a.Width \ 2, a.Height \ 2).ToArgb())
                Assert.Equal(h.Browser.Size, a.Size)
                ' The thumbnail is expected at a quarter of each dimension, with integer division.
                ' For example, a width of 398 gives 99.
                Assert.Equal(New Size(h.Browser.Width \ 4, h.Browser.Height \ 4), b.Size)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub HaPagesAreReadFromDiskKeepingTheCaseOfTheirPath()
        ' A unique parent folder holds a "Pages" folder and a mixed-case file name. The ha address
        ' must keep that case for the file on disk to be found.
        Dim folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N"), "Pages")
        Directory.CreateDirectory(folder)
        File.WriteAllText(Path.Combine(folder, "One.html"), "<title>one from disk</title>")
        Using h As New Host()
            h.Go("ha://" & Path.Combine(folder, "One.html"))
            Assert.Contains("title one from disk", h.Log)
        End Using
    End Sub

    <Fact>
    Public Sub AWebAppMetaTagAsksForFullScreen()
        Dim asked As New List(Of Boolean)
        Using h As New Host(Sub(b)
                                ' Each page load is expected to raise exactly one of the two
                                ' events, and the list records their order.
                                AddHandler b.PageRequestsFullScreen, Sub() asked.Add(True)
                                AddHandler b.PageDoesNOTRequestFullScreen, Sub() asked.Add(False)
                            End Sub)
            h.Go(TempPage("<head><meta content=""yes"" name=""apple-mobile-web-app-capable""></head>"))
            h.Go(TempPage("<head><meta name=""viewport"" content=""width=device-width""></head>"))
            ' The web-app-capable meta tag asks for full screen, while a page with only a viewport
            ' meta raises the opposite event.
            Assert.Equal({True, False}, asked)
        End Using
    End Sub
End Class

Public Class ToolTests

    <Fact>
    Public Sub DevToolsOpenOnceWithTheCaptionAndReportTheirClosing()
        Dim closed As Integer = 0
        ' closed counts DevToolsClose raisings and must be exactly 1 after the single tools window
        ' closes.
        Using h As New Host(Sub(b) AddHandler b.DevToolsClose, Sub() closed += 1)
            h.Browser.showDevTools("Tools - sample", h.Form.Handle)
            ' A second open, through inspect-element at point 5,5, must reuse the existing window
            ' instead of creating another with the same caption.
            h.Browser.showDevToolsInspectElement("Tools - sample", h.Form.Handle, 5, 5)
            Dim tools As Form() = Application.OpenForms.Cast(Of Form).Where(Function(x) x.Text = "Tools - sample").ToArray()
            Assert.Single(tools)
            tools(0).Close()
            Assert.Equal(1, closed)
        End Using
    End Sub

    <Fact>
    Public Sub FindAndStopFindingReachTheRuntime()
        Dim host As CefBrowserHost = Nothing
        Using h As New Host(Sub(b) AddHandler b.OnCEFAfterCreated, Sub(br) host = br.GetHost())
            ' FindText is a non-public instance property of CefBrowserHost, read by reflection. It
            ' shows what search text reached the runtime.
            Dim findText = GetType(CefBrowserHost).GetProperty("FindText", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            h.Browser.find("needle")
            Assert.Equal("needle", findText.GetValue(host))
            h.Browser.stopFinding()
            ' stopFinding must leave the runtime's search text empty.
            Assert.Equal("", findText.GetValue(host))
        End Using
    End Sub
End Class

Public Class AuthTests

    ''' <summary>Answers the open frmAuth from a timer, as a user would.</summary>
    Private Shared Sub Answer(user As String, cancel As Boolean, seen As List(Of String))
        ' A 50 ms WinForms timer ticks on the UI thread while Go pumps messages, so the dialog can
        ' be answered while the navigation waits.
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               Dim f As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.Name = "frmAuth" AndAlso x.Visible)
                               ' The dialog may not be up yet, so the timer keeps polling.
                               If f Is Nothing Then Return
                               ' Stopping before answering means one Answer call fills exactly one
                               ' dialog.
                               t.Stop()
                               ' The dialog's message is kept so the test can check that the
                               ' server's realm was shown.
                               seen.Add(f.Controls("lblMessage").Text)
                               f.Controls("txtUser").Text = user
                               f.Controls("txtPassword").Text = "secret"
                               CType(f.Controls(If(cancel, "btnCancel", "btnLogIn")), Button).PerformClick()
                           End Sub
        t.Start()
    End Sub

    <Fact>
    Public Sub CredentialsTypedInFrmAuthReachTheServerAndCancelLeavesTheRefusal()
        Dim seen As New List(Of String)
        Using server As New LoopbackServer(Sub(c)
                                               ' A request without credentials gets 401 with a
                                               ' Basic challenge. A retry carrying credentials is
                                               ' answered with the Authorization header itself as
                                               ' the title.
                                               If c.Request.Headers("Authorization") Is Nothing Then
                                                   c.Response.StatusCode = 401
                                                   c.Response.AddHeader("WWW-Authenticate", "Basic realm=""Staging""")
                                               Else
                                                   LoopbackServer.Write(c, "<title>" & c.Request.Headers("Authorization") & "</title>")
                                               End If
                                           End Sub),
              h As New Host()
            Answer("ann", False, seen)
            h.Go(server.Url)
            ' Basic credentials are "user:password" in UTF-8, base64-encoded, so the title must
            ' equal "Basic " followed by that encoding.
            Assert.Contains("title Basic " & Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes("ann:secret")), h.Log)
            Assert.Contains("Staging", seen(0))

            Answer("ann", True, seen)
            ' After cancel no credentials are sent, so the load is expected to end with the
            ' server's 401 status.
            h.Go(server.Url & "again")
            Assert.Contains("end 401", h.Log)
        End Using
    End Sub
End Class

Public Class PluginTests

    ''' <summary>Runs this test program as a host program of its own (PluginHost) and gives its output lines.</summary>
    Friend Shared Function RunHost(Optional args As String = "") As IEnumerable(Of String)
        ' CodeBase gives the test assembly as a URI, and LocalPath turns it into a file path the
        ' child process can run.
        Dim exe As String = New Uri(GetType(PluginTests).Assembly.CodeBase).LocalPath
        ' Standard output is redirected so the child's printed lines become the result.
        ' Redirection requires UseShellExecute to be False.
        Dim p As New Process With {.StartInfo = New ProcessStartInfo("mono", """" & exe & """ " & args) With {.UseShellExecute = False, .RedirectStandardOutput = True}}
        p.Start()
        Dim output As Threading.Tasks.Task(Of String) = p.StandardOutput.ReadToEndAsync()
        ' A child still running after 60 seconds is killed. That ends its output, so the read task
        ' completes with whatever was printed.
        If Not output.Wait(60000) Then p.Kill()
        ' Output is split on line feeds with blank lines dropped, and each line is trimmed, which
        ' also removes any carriage return.
        Return output.Result.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Select(Function(l) l.Trim())
    End Function

    <Fact>
    Public Sub APluginInTheExtFolderIsReachedByHostCallsSchemesAndClicks()
        ' The child process is expected to print exactly these lines, in this order.
        Assert.Equal({"echo hi", "title sample hello", "clicked ""link1""", "closed down"}, RunHost())
    End Sub
End Class

Public Class SettingsTests

    <Fact>
    Public Sub PageSettingsTakeEffectInTheRuntime()
        ' The starting values are the opposite of the expected ones, so a handler that never runs
        ' makes the assertions fail.
        Dim noSandbox As Boolean = True, touch As Boolean = False
        Dim host As CefBrowserHost = Nothing
        Using h As New Host(Sub(b)
                                b.useSecuritySandbox = True
                                b.simulateTouchEvents = True
                                b.zoomLevel = 1.5
                                ' useSecuritySandbox True is expected to appear as NoSandbox False
                                ' in the runtime settings.
                                AddHandler b.GetRuntimeSettings, Sub(s) noSandbox = s.NoSandbox
                                ' simulateTouchEvents is expected to add a "touch-events" switch
                                ' to the runtime's command line.
                                AddHandler b.OnCEFBeforeCommandLineProcessing, Sub(t, c) touch = c.HasSwitch("touch-events")
                                AddHandler b.OnCEFAfterCreated, Sub(br) host = br.GetHost()
                            End Sub)
            Assert.False(noSandbox)
            Assert.True(touch)
            Assert.Equal(1.5, host.GetZoomLevel())
            h.Browser.zoomLevel = 0.5
            Assert.Equal(0.5, host.GetZoomLevel())
            h.Browser.shrinkToFit = True
            ' A page reporting a 4000-pixel scroll width must, with shrinkToFit on, drive the zoom
            ' level below -5.
            h.Go(PageTests.TempPage("<script>var document = {documentElement: {scrollWidth: 4000}};</script>"))
            Assert.True(host.GetZoomLevel() < -5)
            h.Go(PageTests.TempPage("<p>fits</p>"))
            ' A page that fits must bring back the zoom level set earlier, 0.5.
            Assert.Equal(0.5, host.GetZoomLevel())
            h.Form.Width += 60
            ' After the form widens by 60 pixels, RefreshWindowDimensions must size the runtime's
            ' window to the control's client area.
            h.Browser.RefreshWindowDimensions()
            Assert.Equal(h.Browser.ClientSize, Control.FromHandle(host.GetWindowHandle()).Size)
        End Using
    End Sub
End Class
