Imports System.IO
Imports System.Reflection

Public Class InputTests

    <Fact>
    Public Sub KeysAndFocusInTheBrowserReachTheHost()
        Dim log As New List(Of String)
        Using h As New Host(Sub(b)
                                ' The pre-key handler logs each event's type, key code and
                                ' modifiers. It marks only the F5 raw key-down as handled.
                                AddHandler b.OnCEFPreKeyEvent, Sub(br As CefBrowser, k As CefKeyEvent, o As IntPtr, ByRef shortcut As Boolean, ByRef handled As Boolean)
                                                                   log.Add("pre " & k.EventType.ToString() & " " & k.WindowsKeyCode & " " & k.Modifiers.ToString())
                                                                   handled = k.WindowsKeyCode = Keys.F5 AndAlso k.EventType = CefKeyEventType.RawKeyDown
                                                               End Sub
                                AddHandler b.OnCEFKeyEvent, Sub(br As CefBrowser, k As CefKeyEvent, o As IntPtr, ByRef handled As Boolean) log.Add("key " & k.WindowsKeyCode)
                                AddHandler b.OnCEFTakeFocus, Sub(br, nextFocus) log.Add("take " & nextFocus)
                                AddHandler b.OnCEFSetFocus, Sub(br As CefBrowser, s As CefFocusSource, ByRef cancel As Boolean) log.Add("set")
                                AddHandler b.OnCEFGotFocus, Sub(br) log.Add("got")
                            End Sub)
            ' Clearing drops any events raised while the host was starting.
            log.Clear()
            h.UserDoes("OnKeyDown", New KeyEventArgs(Keys.F5))
            h.UserDoes("OnKeyUp", New KeyEventArgs(Keys.F5))
            h.UserDoes("OnKeyDown", New KeyEventArgs(Keys.Control Or Keys.P))
            h.UserDoes("OnKeyDown", New KeyEventArgs(Keys.Shift Or Keys.Tab))
            h.UserDoes("OnGotFocus", EventArgs.Empty)
            ' F5 down is handled in the pre-key stage, so no "key 116" follows it, while F5 up
            ' reaches the key event. Ctrl+P and Shift+Tab pass both stages with their modifier
            ' flags. Shift+Tab then hands focus back with next set to False. Getting focus logs
            ' "set", then "got".
            Assert.Equal({"pre RawKeyDown 116 None", "pre KeyUp 116 None", "key 116", "pre RawKeyDown 80 ControlDown", "key 80", "pre RawKeyDown 9 ShiftDown", "key 9", "take False", "set", "got"}, log)
        End Using
    End Sub

    <Fact>
    Public Sub ARightClickShowsTheItemsLeftInTheMenuAndRunsTheChosenOne()
        Dim log As New List(Of String)
        ' Decides whether the menu handler empties the model before the menu would be shown.
        Dim clear As Boolean = True
        Using h As New Host(Sub(b)
                                AddHandler b.OnCEFBeforeContextMenu, Sub(br, f, state, model)
                                                                         log.Add("menu " & state.XCoord & "," & state.YCoord & " " & model.Count)
                                                                         ' The model count is logged before clearing, so both
                                                                         ' clicks report 3 items.
                                                                         If clear Then model.Clear()
                                                                     End Sub
                                AddHandler b.OnCEFContextMenuCommand, Sub(br As CefBrowser, f As CefFrame, s As CefContextMenuParams, id As Integer, fl As CefEventFlags, ByRef handled As Boolean) log.Add("command " & id)
                                AddHandler b.OnCEFContextMenuDismissed, Sub(br, f) log.Add("dismissed")
                            End Sub)
            h.Go(PageTests.TempPage("<title>menu</title>"))
            ' ShownMenu is a non-public field of the view, read by reflection, holding the context
            ' menu strip last shown.
            Dim shownMenu As FieldInfo = h.View.GetType().GetField("ShownMenu", BindingFlags.NonPublic Or BindingFlags.Instance)
            h.UserDoes("OnMouseUp", New MouseEventArgs(MouseButtons.Right, 1, 30, 40, 0))
            ' With the model emptied, no menu may be shown, so the field stays Nothing.
            Assert.Null(shownMenu.GetValue(h.View))

            clear = False
            h.Log.Clear()
            h.UserDoes("OnMouseUp", New MouseEventArgs(MouseButtons.Right, 1, 50, 60, 0))
            Dim menu As ContextMenuStrip = CType(shownMenu.GetValue(h.View), ContextMenuStrip)
            ' The three default items are expected in order. Item 2, clicked below, is Reload.
            Assert.Equal({"Back", "Forward", "Reload"}, menu.Items.Cast(Of ToolStripItem).Select(Function(i) i.Text))
            menu.Items(2).PerformClick()
            Assert.True(Host.WaitFor(Function() h.Log.Contains("end 200")), "the page was not reloaded")
            ' Click coordinates come from the mouse events. Reload is expected to run command 102,
            ' followed by the dismissed event.
            Assert.Equal({"menu 30,40 3", "menu 50,60 3", "command 102", "dismissed"}, log)
        End Using
    End Sub

    <Fact>
    Public Sub AlertConfirmAndPromptGetTheHostsAnswer()
        ' The page keeps each dialog's return value in an array, read back afterwards as JSON.
        Dim page As String = PageTests.TempPage("<script>var answers = [alert('hello'), confirm('sure?'), prompt('name?', 'ann')];</script>")
        Dim dialogs As New List(Of String)
        Dim answer As Boolean = True
        Using h As New Host(Sub(b) AddHandler b.OnCEFJSDialog, Sub(br As CefBrowser, u As String, t As CefJSDialogType, m As String, d As String, cb As CefJSDialogCallback, ByRef suppress As Boolean, ByRef handled As Boolean)
                                                                   dialogs.Add(t.ToString() & " " & m & " " & d)
                                                                   handled = answer
                                                                   ' When handled, the callback answers true with the
                                                                   ' text: alert ignores both, confirm gets true, and
                                                                   ' prompt gets the text.
                                                                   If handled Then cb.Continue(True, "bob")
                                                               End Sub)
            h.Go(page)
            ' Each entry ends with the default text. Alert and confirm have none, hence the
            ' trailing space.
            Assert.Equal({"Alert hello ", "Confirm sure? ", "Prompt name? ann"}, dialogs)
            Assert.Equal("[null,true,""bob""]", h.Browser.executeJavaScriptWithResult("answers"))

            answer = False
            h.Go(page)
            ' Unhandled dialogs are expected to be answered negatively: confirm gives false and
            ' prompt gives null.
            Assert.Equal("[null,false,null]", h.Browser.executeJavaScriptWithResult("answers"))
        End Using
    End Sub

    <Fact>
    Public Sub AnAttachmentIsDownloadedWhereTheHostSays()
        ' 100000 bytes (indices 0 to 99999) from a fixed seed, so the saved file can be compared
        ' byte for byte.
        Dim data(99999) As Byte
        Call New Random(7).NextBytes(data)
        Dim target As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N") & ".bin")
        Dim suggested As String = "", updates As New List(Of String)
        Using server As New LoopbackServer(Sub(c)
                                               ' The attachment header turns the response into a
                                               ' download with the suggested name report.bin.
                                               c.Response.AddHeader("Content-Disposition", "attachment; filename=""report.bin""")
                                               c.Response.OutputStream.Write(data, 0, data.Length)
                                           End Sub),
              h As New Host(Sub(b)
                                AddHandler b.OnCEFBeforeDownload, Sub(br, item, name, callback)
                                                                      suggested = name
                                                                      ' Continue saves to the given path, and False means
                                                                      ' no save dialog is shown.
                                                                      callback.Continue(target, False)
                                                                  End Sub
                                ' Progress updates log "piece" until the item reports completion.
                                AddHandler b.OnCEFDownloadUpdated, Sub(br, item, callback) updates.Add(If(item.IsComplete, "done", "piece"))
                                AddHandler b.OnCEFDownloadComplete, Sub(br, item) updates.Add("complete")
                            End Sub)
            h.Go(server.Url & "report")
            Assert.Equal("report.bin", suggested)
            Assert.Equal(data, File.ReadAllBytes(target))
            Assert.Equal("complete", updates.Last())
            ' Leaving out pieces, exactly one completed update followed by the complete event must
            ' appear.
            Assert.Equal({"done", "complete"}, updates.Where(Function(u) u <> "piece"))
        End Using
    End Sub

    <Fact>
    Public Sub TwoControlsShareOneRuntimeAndOneKeepsWorkingWhenTheOtherGoes()
        ' Counts context initializations across both controls. It must stay 1 because the runtime
        ' is shared.
        Dim started As Integer = 0
        Using h As New Host(Sub(b) AddHandler b.OnCEFContextInitialized, Sub() started += 1)
            Dim second As New PlumCEFBrowser With {.Dock = DockStyle.Bottom, .Height = 100}
            AddHandler second.OnCEFContextInitialized, Sub() started += 1
            AddHandler second.OnCallNativeCodeJSON, Sub(m As String, a As String, ByRef o As String) o = "{""second"":true}"
            h.Form.Controls.Add(second)
            ' An empty browser ID means the second control's browser has not been created yet.
            Assert.True(Host.WaitFor(Function() second.getBrowserID() <> ""))
            Assert.Equal(1, started)

            ' The first control is removed and disposed, and the second must keep loading pages.
            h.Form.Controls.Remove(h.Browser)
            h.Browser.Dispose()
            Dim log As New List(Of String)
            ' Load end records the frame's source and load error records the error text, so either
            ' outcome ends the wait below.
            AddHandler second.OnCEFLoadEnd, Sub(br, f, code)
                                                Dim v As New GetPageSource
                                                f.GetSource(v)
                                                log.Add(v.pageSource)
                                            End Sub
            AddHandler second.OnCEFLoadError, Sub(br, f, code, text, u) log.Add(text)
            ' A JSON host call with "{}" arguments must reach the second control's handler. Its
            ' reply becomes the page source.
            second.Navigate("xhr://callhost/|JSON|cb|who|{}")
            Assert.True(Host.WaitFor(Function() log.Count > 0))
            Assert.Equal({"{""second"":true}"}, log)
        End Using
    End Sub
End Class
