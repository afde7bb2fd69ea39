''' <summary>
''' Run as a program (the test project builds to an exe), so that the control finds the ext folder
''' beside it as it does beside a host program. Prints what the sample plug-in answered; with
''' "recreate", how many browsers start when the host recreates its window while the control starts.
''' </summary>
Module PluginHost
    Sub Main(args As String())
        If args.Contains("recreate") Then
            Dim created As Integer = 0
            Using New Host(Sub(b)
                               AddHandler b.GetRuntimeSettings, Sub(s) b.FindForm().ShowInTaskbar = False
                               AddHandler b.OnCEFAfterCreated, Sub(br) created += 1
                           End Sub)
                Console.WriteLine("created " & created)
            End Using
            Return
        End If
        Using h As New Host()
            Dim argsOut As New Dictionary(Of String, Object)
            h.Browser.callHost("sample.echo", New Dictionary(Of String, Object) From {{"text", "hi"}}, argsOut)
            Console.WriteLine("echo " & CStr(argsOut("echo")))
            h.Go("sample://page/?q=hello")
            Console.WriteLine(h.Log.Find(Function(l) l.StartsWith("title")))
            h.Browser.executeJavaScriptAsync("electricPlum.DOMClick('" & h.Browser.url & "', 'link1', 'a', '<a id=""link1"">x</a>');")
            Console.WriteLine("clicked " & h.Browser.executeJavaScriptWithResult("clicked"))
        End Using
    End Sub
End Module
