Imports System.IO
Imports System.Threading
Imports Mono.Data.Sqlite
Imports XDMessaging

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A settings folder with one project (a folder with two pages), and the global channel's
''' messages. It answers isAdminRunning as the admin window would, so no helper is started.
''' </summary>
Public Class Workspace
    Implements IDisposable

    ''' <summary>What a page of the project defines: the API object the simulator sets, and print.</summary>
    Private Const PAGE_SCRIPT As String = "<script>var __haAPI = {}; window.print = function () { window.printed = true; };</script>"
    Public Const BLANK_GUID As String = "3F32DD01-4B6F-45BA-B8CD-34D56FE9EB5A"
    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "h5a-" & Guid.NewGuid.ToString("N"))
    Public ReadOnly ProjectGuid As String = Guid.NewGuid.ToString.ToUpper
    Public ReadOnly ProjectFolder As String = Path.Combine(Root, "site")
    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly _xd As New XDMessagingClient
    Private ReadOnly _listener As IXDListener
    Private ReadOnly _broadcaster As IXDBroadcaster
    Private _disposed As Boolean

    Public Sub New(Optional actAsAdmin As Boolean = True)
        Directory.CreateDirectory(ProjectFolder)
        File.WriteAllText(Path.Combine(ProjectFolder, "index.html"), "<title>Start</title>" & PAGE_SCRIPT)
        File.WriteAllText(Path.Combine(ProjectFolder, "page2.html"), "<title>Second</title>" & PAGE_SCRIPT)
        ModGlobals.settingsDirectory = Path.Combine(Root, "HTML5Assist")
        ModGlobals.dataAccess = New DataAccess()
        Using cn As New SqliteConnection("Data Source=" & Path.Combine(ModGlobals.settingsDirectory, "HTML5Assist.db")), cmd As New SqliteCommand("INSERT INTO projects VALUES (@g, 'Sample site', @f, 'index.html')", cn)
            cn.Open()
            cmd.Parameters.AddWithValue("@g", ProjectGuid)
            cmd.Parameters.AddWithValue("@f", ProjectFolder)
            cmd.ExecuteNonQuery()
        End Using
        ' The listener raises its messages through the context it is made under: none here, so that
        ' this test's context is not left waiting for messages still being handled as it ends.
        Dim context As SynchronizationContext = SynchronizationContext.Current
        SynchronizationContext.SetSynchronizationContext(Nothing)
        Try
            _listener = _xd.Listeners.GetListenerForMode(XDTransportMode.HighPerformanceUI)
        Finally
            SynchronizationContext.SetSynchronizationContext(context)
        End Try
        _broadcaster = _xd.Broadcasters.GetBroadcasterForMode(XDTransportMode.HighPerformanceUI)
        AddHandler _listener.MessageReceived, Sub(s, e)
                                                   SyncLock Messages
                                                       Messages.Add(e.DataGram.Message)
                                                   End SyncLock
                                                   If actAsAdmin AndAlso Not _disposed AndAlso e.DataGram.Message.EndsWith("^isAdminRunning") Then Send("globalBroadcast^adminIsRunning")
                                               End Sub
        _listener.RegisterChannel("HTML5.Assist_Global")
        _listener.RegisterChannel(ProjectGuid)
        _listener.RegisterChannel(BLANK_GUID)
    End Sub

    Public Function PageUrl(name As String) As String
        Return New Uri(Path.Combine(ProjectFolder, name)).AbsoluteUri
    End Function

    Public Sub Send(message As String, Optional channel As String = "HTML5.Assist_Global")
        _broadcaster.SendToChannel(channel, message)
    End Sub

    Public Function Heard(suffix As String, Optional ms As Integer = 20000) As Boolean
        If WaitFor(Function()
                       SyncLock Messages
                           Return Messages.Exists(Function(m) m.EndsWith(suffix))
                       End SyncLock
                   End Function, ms) Then Return True
        Console.WriteLine("HEARD " & String.Join(" | ", Messages))
        Return False
    End Function

    ''' <summary>Starts the program as its user does, with this workspace's settings folder.</summary>
    Public Function Start(args As String) As Process
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "HTML5Assist.exe")
        Dim psi As New ProcessStartInfo("mono", """" & exe & """ " & args) With {.UseShellExecute = False}
        psi.EnvironmentVariables("XDG_DATA_HOME") = Root
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        Return Process.Start(psi)
    End Function

    ''' <summary>Sends closeAll, as the admin does, and waits for the process to end.</summary>
    Public Sub CloseAll(p As Process)
        Send("globalBroadcast^closeAll")
        Assert.True(WaitFor(Function() Ended(p), 15000))
    End Sub

    ''' <summary>Whether the process has ended; it need not be a child of this one.</summary>
    Public Shared Function Ended(p As Process) As Boolean
        Try
            Return File.ReadAllText("/proc/" & p.Id & "/stat").Contains(") Z ")
        Catch ex As IOException
            Return True
        End Try
    End Function

    ''' <summary>The running processes whose command line holds the text.</summary>
    Public Shared Function ProcessesWith(text As String) As List(Of Process)
        Dim found As New List(Of Process)
        For Each d As String In Directory.GetDirectories("/proc")
            Dim pid As Integer
            If Not Integer.TryParse(Path.GetFileName(d), pid) Then Continue For
            Try
                If File.ReadAllText(Path.Combine(d, "cmdline")).Replace(ChrW(0), " ").Contains(text) Then found.Add(Process.GetProcessById(pid))
            Catch
            End Try
        Next
        Return found
    End Function

    Public Shared Function WaitFor(condition As Func(Of Boolean), Optional ms As Integer = 10000) As Boolean
        Dim t As Integer = Environment.TickCount
        Do Until condition()
            If Environment.TickCount - t > ms Then Return False
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
        Return True
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        _disposed = True
        Try
            Directory.Delete(Root, True)
        Catch
        End Try
    End Sub
End Class

''' <summary>
''' The simulator window in this process, made as My.Application makes it after its start-up has
''' set the switches of /GUID=.
''' </summary>
Public Class Simulator
    Implements IDisposable

    Public ReadOnly Form As test
    Public ReadOnly Workspace As New Workspace

    Public Sub New(Optional prepare As Action(Of Workspace) = Nothing, Optional configure As Action(Of test) = Nothing)
        If prepare IsNot Nothing Then prepare(Workspace)
        ModGlobals.loadSkins()
        ModGlobals.gProjectGUID = Workspace.ProjectGuid
        ModGlobals.applicationMode = PublicEnums.AppMode.appMode_IDE
        ModGlobals.gForceURL = ""
        ModGlobals.gForceDeviceID = -1
        Form = New test()
        If configure IsNot Nothing Then configure(Form)
        Form.Show()
        Assert.True(Workspace.WaitFor(Function() Form.PlumCEFBrowser1.url.StartsWith("file:")))
    End Sub

    ''' <summary>Does to the page what the user does: a key, a right-click.</summary>
    Public Sub UserDoes(onEvent As String, e As EventArgs)
        Dim view As Control = Control.FromHandle(Form.PlumCEFBrowser1.renderWindowHandle)
        view.GetType().GetMethod(onEvent, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(view, {e})
        Application.DoEvents()
    End Sub

    ''' <summary>Presses a key on the page: down, then up.</summary>
    Public Sub Press(key As Keys)
        UserDoes("OnKeyDown", New KeyEventArgs(key))
        UserDoes("OnKeyUp", New KeyEventArgs(key))
    End Sub

    ''' <summary>Right-clicks the window, as the user opens the menu.</summary>
    Public Sub OpenMenu()
        GetType(Control).GetMethod("OnMouseUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Form, {New MouseEventArgs(MouseButtons.Right, 1, 20, 20, 0)})
        Application.DoEvents()
    End Sub

    ''' <summary>Clicks an item of the simulator's menu, opened first as the user opens it.</summary>
    Public Sub Click(item As ToolStripMenuItem)
        OpenMenu()
        item.PerformClick()
        Application.DoEvents()
    End Sub

    Public Sub ChooseDevice(deviceID As Integer)
        OpenMenu()
        Click(Form.mnuSimulate.DropDownItems.Cast(Of ToolStripMenuItem).First(Function(i) CInt(i.Tag) = deviceID))
    End Sub

    ''' <summary>When a window that fits opens (a dialog the next click shows), acts on it as the user would.</summary>
    Public Shared Sub WhenOpen(fits As Func(Of Form, Boolean), act As Action(Of Form))
        Dim t As New System.Windows.Forms.Timer With {.Interval = 50}
        Dim started As Integer = Environment.TickCount
        AddHandler t.Tick, Sub()
                               If Environment.TickCount - started > 30000 Then t.Stop()
                               Dim f As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.Visible AndAlso fits(x))
                               If f Is Nothing Then Return
                               t.Stop()
                               act(f)
                           End Sub
        t.Start()
    End Sub

    ''' <summary>The first control under parent of type T that fits.</summary>
    Public Shared Function Find(Of T As Control)(parent As Control, fits As Func(Of T, Boolean)) As T
        For Each c As Control In parent.Controls
            If TypeOf c Is T AndAlso fits(CType(c, T)) Then Return CType(c, T)
            Dim inner As T = Find(c, fits)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    Public Sub Go(url As String)
        Form.PlumCEFBrowser1.Navigate(url)
        Assert.True(Workspace.WaitFor(Function() Form.PlumCEFBrowser1.url = url), "at " & Form.PlumCEFBrowser1.url)
    End Sub

    Public Function Eval(code As String) As String
        Return Form.PlumCEFBrowser1.executeJavaScriptWithResult(code)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Form.ContextMenuStrip1.Close()
        Form.Close()
        Form.Dispose()
        Workspace.Dispose()
    End Sub
End Class
