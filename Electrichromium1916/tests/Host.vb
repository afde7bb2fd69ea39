Imports System.Net
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A Form holding the control, docked, as a host program has it; and a loopback web server.
''' </summary>
Public Class Host
    Implements IDisposable

    ''' <summary>
    ''' The form is 400 by 300 and the browser fills it, so sizes the tests derive, such as the
    ''' thumbnail, follow from these.
    ''' </summary>
    Public ReadOnly Form As New Form With {.Width = 400, .Height = 300}
    Public ReadOnly Browser As New PlumCEFBrowser With {.Dock = DockStyle.Fill}
    Public ReadOnly Log As New List(Of String)

    Public Sub New(Optional configure As Action(Of PlumCEFBrowser) = Nothing)
        ' configure runs before any handler is added and before the control joins a shown form, so
        ' settings and extra handlers are in place before startup.
        If configure IsNot Nothing Then configure(Browser)
        ' Each handler writes a short tagged line to Log. Tests compare these exact strings.
        AddHandler Browser.OnCEFLoadingStateChange, Sub(b, loading, back, fwd) Log.Add("loading " & loading)
        AddHandler Browser.OnCEFLoadStart, Sub(b, f) Log.Add("start")
        AddHandler Browser.OnCEFAddressChange, Sub(b, f, u) Log.Add("address " & u)
        AddHandler Browser.OnCEFTitleChange, Sub(b, t) Log.Add("title " & t)
        AddHandler Browser.OnCEFLoadEnd, Sub(b, f, code) Log.Add("end " & code)
        AddHandler Browser.OnCEFLoadError, Sub(b, f, code, text, u) Log.Add("error " & u)
        Form.Controls.Add(Browser)
        Form.Show()
        ' One message pump lets the control's startup proceed before the constructor returns.
        Application.DoEvents()
    End Sub

    ''' <summary>Navigates and pumps messages until a load ends or fails.</summary>
    Public Sub Go(url As String)
        Log.Clear()
        Browser.Navigate(url)
        ' A load counts as finished only when loading has stopped and an end or error line exists.
        ' On timeout the test fails with the URL in the message.
        Assert.True(WaitFor(Function() Log.Contains("loading False") AndAlso Log.Exists(Function(l) l.StartsWith("end") OrElse l.StartsWith("error"))), "no load finished for " & url)
    End Sub

    ''' <summary>The browser's own window.</summary>
    Public ReadOnly Property View As Control
        Get
            ' Finds the WinForms control that owns the render window handle, or Nothing if no
            ' control owns it.
            Return Control.FromHandle(Browser.renderWindowHandle)
        End Get
    End Property

    ''' <summary>Does to the browser's window what the user does: a key, a click, focus.</summary>
    Public Sub UserDoes(onEvent As String, e As EventArgs)
        ' Calls a non-public handler of the view by name, for example "OnKeyDown" with a
        ' KeyEventArgs, so input arrives as if the user had made it.
        View.GetType().GetMethod(onEvent, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(View, {e})
    End Sub

    ''' <summary>
    ''' Polls condition on the UI thread, pumping messages and sleeping 5 ms between checks. Returns
    ''' False once more than ms milliseconds have passed.
    ''' </summary>
    Public Shared Function WaitFor(condition As Func(Of Boolean), Optional ms As Integer = 10000) As Boolean
        Dim t As Integer = Environment.TickCount
        Do Until condition()
            If Environment.TickCount - t > ms Then Return False
            Application.DoEvents()
            Thread.Sleep(5)
        Loop
        Return True
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Form.Close()
        ' Disposing the form also disposes the docked browser, which is what the startup test
        ' relies on to see the close callback.
        Form.Dispose()
    End Sub
End Class

''' <summary>Serves one answer on a free loopback port; each request's headers are kept.</summary>
Public Class LoopbackServer
    Implements IDisposable

    Private ReadOnly _listener As New HttpListener
    Public ReadOnly Url As String
    Public ReadOnly Requests As New List(Of Specialized.NameValueCollection)

    Public Sub New(answer As Action(Of HttpListenerContext))
        ' The port comes from FreePort, so each server listens on a port that was free a moment
        ' before.
        Url = "http://127.0.0.1:" & FreePort() & "/"
        _listener.Prefixes.Add(Url)
        _listener.Start()
        ' A background thread serves requests one at a time. It stores the headers under a lock,
        ' lets answer write the response, then closes it.
        Dim t As New Thread(Sub()
                                Try
                                    Do
                                        ' GetContext blocks until a request arrives. Once Dispose
                                        ' closes the listener, it throws, and the empty Catch ends
                                        ' the thread.
                                        Dim c As HttpListenerContext = _listener.GetContext()
                                        SyncLock Requests
                                            Requests.Add(c.Request.Headers)
                                        End SyncLock
                                        answer(c)
                                        c.Response.Close()
                                    Loop
                                Catch
                                End Try
                            End Sub) With {.IsBackground = True}
        t.Start()
    End Sub

    Public Shared Sub Write(c As HttpListenerContext, html As String)
        ' The html is sent as UTF-8 bytes with a text/html type. Tests rely on this so non-ASCII
        ' and entity text reach the browser intact.
        Dim b As Byte() = Text.Encoding.UTF8.GetBytes(html)
        c.Response.ContentType = "text/html"
        c.Response.OutputStream.Write(b, 0, b.Length)
    End Sub

    Public Shared Function FreePort() As Integer
        ' Port 0 lets the operating system pick a free loopback port. The listener is stopped at
        ' once and only the number is kept.
        Dim l As New Sockets.TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim p As Integer = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Return p
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Closing the listener makes the blocked GetContext throw, which ends the accept thread.
        _listener.Close()
    End Sub
End Class
