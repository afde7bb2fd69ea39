' Small working replacement for XDMessaging, a library that passes messages between processes on
' one machine. A message sent on a channel is written as a file in that channel's folder under this
' user's temporary folder; every listener of the channel, in any process of the user, picks it up
' and raises MessageReceived on the thread that created the listener.
Imports System.IO
Imports System.Threading

Public Enum XDTransportMode
    HighPerformanceUI
End Enum

Public Class DataGram
    Public ReadOnly Property Channel As String
    Public ReadOnly Property Message As String

    Friend Sub New(channel As String, message As String)
        Me.Channel = channel
        Me.Message = message
    End Sub
End Class

Public Class XDMessageEventArgs
    Inherits EventArgs
    Public ReadOnly Property DataGram As DataGram

    Friend Sub New(dataGram As DataGram)
        Me.DataGram = dataGram
    End Sub
End Class

Public Interface IXDListener
    Event MessageReceived As EventHandler(Of XDMessageEventArgs)
    Sub RegisterChannel(channelName As String)
End Interface

Public Interface IXDBroadcaster
    Sub SendToChannel(channelName As String, message As String)
End Interface

Public Class XDMessagingClient
    Public ReadOnly Property Listeners As New ListenerFactory
    Public ReadOnly Property Broadcasters As New BroadcasterFactory

    Public Class ListenerFactory
        Public Function GetListenerForMode(mode As XDTransportMode) As IXDListener
            Return New FileListener()
        End Function
    End Class

    Public Class BroadcasterFactory
        Public Function GetBroadcasterForMode(mode As XDTransportMode) As IXDBroadcaster
            Return New FileBroadcaster()
        End Function
    End Class

    ''' <summary>The folder of a channel, shared by this user's processes.</summary>
    Friend Shared Function ChannelFolder(channelName As String) As String
        Dim safe As String = String.Join("_", channelName.Split(Path.GetInvalidFileNameChars()))
        Return Path.Combine(Path.GetTempPath(), "XDMessaging-" & Environment.UserName, safe)
    End Function
End Class

Friend Class FileBroadcaster
    Implements IXDBroadcaster

    ''' <summary>Writes the message under a name that sorts by time; messages older than a minute are swept.</summary>
    Public Sub SendToChannel(channelName As String, message As String) Implements IXDBroadcaster.SendToChannel
        Dim folder As String = XDMessagingClient.ChannelFolder(channelName)
        Directory.CreateDirectory(folder)
        Dim name As String = DateTime.UtcNow.Ticks.ToString("D20") & "-" & Guid.NewGuid.ToString("N")
        File.WriteAllText(Path.Combine(folder, name & ".tmp"), message)
        File.Move(Path.Combine(folder, name & ".tmp"), Path.Combine(folder, name & ".msg"))
        For Each f As String In Directory.GetFiles(folder, "*.msg")
            Try
                If File.GetLastWriteTimeUtc(f) < DateTime.UtcNow.AddMinutes(-1) Then File.Delete(f)
            Catch
            End Try
        Next
    End Sub
End Class

Friend Class FileListener
    Implements IXDListener

    Public Event MessageReceived As EventHandler(Of XDMessageEventArgs) Implements IXDListener.MessageReceived

    Private ReadOnly _sync As SynchronizationContext = SynchronizationContext.Current
    Private ReadOnly _seen As New Dictionary(Of String, HashSet(Of String))
    Private _stopping As Boolean

    ''' <summary>
    ''' The polling stops when the process ends: the runtime finalizes every object at exit, and a
    ''' directory listing left half done would keep it waiting without end.
    ''' </summary>
    Public Sub New()
        Dim t As New Thread(AddressOf Poll) With {.IsBackground = True}
        t.Start()
        AddHandler AppDomain.CurrentDomain.ProcessExit, Sub()
                                                            _stopping = True
                                                            t.Join(1000)
                                                        End Sub
    End Sub

    ''' <summary>Messages already on the channel when it is registered are not delivered.</summary>
    Public Sub RegisterChannel(channelName As String) Implements IXDListener.RegisterChannel
        Dim folder As String = XDMessagingClient.ChannelFolder(channelName)
        Directory.CreateDirectory(folder)
        SyncLock _seen
            If Not _seen.ContainsKey(channelName) Then _seen(channelName) = New HashSet(Of String)(Directory.GetFiles(folder, "*.msg"))
        End SyncLock
    End Sub

    Private Sub Poll()
        Do Until _stopping
            Thread.Sleep(50)
            Dim received As New List(Of DataGram)
            SyncLock _seen
                For Each kvp In _seen
                    Dim files As String() = Directory.GetFiles(XDMessagingClient.ChannelFolder(kvp.Key), "*.msg")
                    Array.Sort(files, StringComparer.Ordinal)
                    For Each f As String In files
                        If kvp.Value.Add(f) Then
                            Try
                                received.Add(New DataGram(kvp.Key, File.ReadAllText(f)))
                            Catch ex As IOException
                            End Try
                        End If
                    Next
                    kvp.Value.IntersectWith(files)
                Next
            End SyncLock
            For Each d As DataGram In received
                Dim args As New XDMessageEventArgs(d)
                If _sync Is Nothing Then
                    RaiseEvent MessageReceived(Me, args)
                Else
                    _sync.Post(Sub(state) RaiseEvent MessageReceived(Me, args), Nothing)
                End If
            Next
        Loop
    End Sub
End Class
