Imports System.IO
Imports System.Net

Public Class HashTests

    <Fact>
    Public Sub EachAlgorithmVerifiesItsOwnTextOnly()
        For Each algorithm As String In {"MD5", "SHA1", "SHA256", "SHA384", "SHA512"}
            ' VerifyHash gets only the text, the name and the hash string, so whatever else
            ' ComputeHash used with Nothing must be recoverable from the hash string itself.
            Dim hash As String = ModHash.SimpleHash.ComputeHash("myP@5sw0rd", algorithm, Nothing)
            Assert.True(ModHash.SimpleHash.VerifyHash("myP@5sw0rd", algorithm, hash))
            ' The same hash must verify its own text and reject any other text, for every
            ' algorithm in the list.
            Assert.False(ModHash.SimpleHash.VerifyHash("password", algorithm, hash))
        Next
    End Sub

    <Fact>
    Public Sub UnknownNamesHashWithMd5AndAValueShorterThanTheHashFails()
        ' An unrecognized algorithm name falls back to MD5, so this hash verifies when checked as
        ' MD5 and also when no name is given.
        Dim hash As String = ModHash.SimpleHash.ComputeHash("text", "bogus", Nothing)
        Assert.True(ModHash.SimpleHash.VerifyHash("text", "MD5", hash))
        Assert.True(ModHash.SimpleHash.VerifyHash("text", Nothing, hash))
        ' Checked as SHA512 it fails, because the stored value is shorter than a SHA512 hash.
        Assert.False(ModHash.SimpleHash.VerifyHash("text", "SHA512", hash))
    End Sub

    <Fact>
    Public Sub MainPrintsTheTable()
        Dim out As New StringWriter
        Dim saved As TextWriter = Console.Out
        ' Main's output goes into the StringWriter; the Finally puts the original writer back even
        ' if Main throws, so later tests still write to the real console.
        Console.SetOut(out)
        Try
            ModHash.Main()
        Finally
            Console.SetOut(saved)
        End Try
        ' Splitting on line feeds alone may leave a carriage return at the end of each line, which
        ' is harmless because the checks below use Contains.
        Dim lines As String() = out.ToString().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
        ' Exactly five lines must report a good match and exactly five a bad one.
        Assert.Equal(5, lines.Count(Function(l) l.Contains("(good): True")))
        Assert.Equal(5, lines.Count(Function(l) l.Contains("(bad) : False")))
    End Sub
End Class

Public Class VisualStudioTests

    <Fact>
    Public Sub TheProjectIsAddedOnceAsABrowserWhereTheCodeChecks()
        ' A unique temporary root per run keeps runs apart; getVS2013Path is expected below to
        ' build its path from this root, which the environment variable supplies.
        Dim root As String = Path.Combine(Path.GetTempPath(), "vs-" & Guid.NewGuid.ToString("N"))
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", root)
        Dim folder As String = Path.Combine(root, "Microsoft", "VisualStudio", "12.0")
        Directory.CreateDirectory(folder)
        ' An empty browser list is seeded so the integration has a file to add its entry to.
        File.WriteAllText(Path.Combine(folder, "browsers.xml"), "<?xml version=""1.0""?><BrowserInfo></BrowserInfo>")
        Dim p As New HTMLAssistProject With {.guid = Guid.NewGuid.ToString.ToUpper, .name = "Sample site"}
        Try
            ' express starts True so the next asserts prove VS2013Installed sets it to False
            ' through its ByRef parameter rather than leaving it alone.
            Dim express As Boolean = True
            Assert.True(VS2013Installed(express))
            Assert.False(express)
            Assert.False(VS2012Installed())
            ' The expected path is joined with backslashes while the folder came from
            ' Path.Combine, so the two match only where backslash is the directory separator.
            Assert.Equal(root & "\Microsoft\VisualStudio\12.0", getVS2013Path())
            Assert.False(VSIntegration2013Exists(p))

            Assert.True(doVSIntegration2013(p))
            ' The second call must also succeed without adding a duplicate, which the count of one
            ' Browser entry below confirms.
            Assert.True(doVSIntegration2013(p))
            Assert.True(VSIntegration2013Exists(p))
            Dim doc As New Xml.XmlDocument
            doc.Load(Path.Combine(folder, "browsers.xml"))
            Assert.Equal(1, doc.SelectNodes("//Browser").Count)
            ' The entry's arguments carry the upper-cased project guid, and its name appends a
            ' suffix to the project name.
            Assert.Equal("/GUID=" & p.guid, doc.SelectSingleNode("//Browser/Arguments").InnerText)
            Assert.Equal("Sample site (HTML5Assist)", doc.SelectSingleNode("//Browser/Name").InnerText)

            ' A second settings folder under a different product directory and version is seeded
            ' the same way for the 2015 integration to update.
            Dim express2015 As String = Path.Combine(root, "Microsoft", "VWDExpress", "14.0")
            Directory.CreateDirectory(express2015)
            File.WriteAllText(Path.Combine(express2015, "browsers.xml"), "<?xml version=""1.0""?><BrowserInfo></BrowserInfo>")
            Assert.True(doVSIntegration2015(p))
            Assert.True(VSIntegration2015Exists(p))
        Finally
            ' The whole temporary tree is deleted even when an assert fails.
            Directory.Delete(root, True)
        End Try
    End Sub
End Class

Public Class NoteTests

    ''' <summary>
    ''' Opens the note dialog on the given text; the WhenOpen callback, matched to this exact form,
    ''' checks the picture and text, types a change and presses OK or Cancel.
    ''' </summary>
    Private Shared Function Edit(before As String, ok As Boolean) As frmAddNote
        Dim note As New frmAddNote With {.noteContents = before}
        Simulator.WhenOpen(Function(f) f Is note, Sub(f)
                                                      Assert.NotNull(note.PictureBox1.Image)
                                                      Assert.Equal(before, note.txtNote.Text)
                                                      note.txtNote.Text = "edited"
                                                      If ok Then note.btnOK.PerformClick() Else note.btnCancel.PerformClick()
                                                  End Sub)
        ' ShowDialog blocks until the callback's button press closes the dialog, so its result
        ' shows which button was pressed.
        Assert.Equal(If(ok, DialogResult.OK, DialogResult.Cancel), note.ShowDialog())
        Return note
    End Function

    <Fact>
    Public Sub OkHandsBackTheEditedNoteAndCancelKeepsIt()
        ' OK copies the edited text back into noteContents, while Cancel leaves the value set
        ' before opening.
        Assert.Equal("edited", Edit("first note", True).noteContents)
        Assert.Equal("first note", Edit("first note", False).noteContents)
    End Sub
End Class

Public Class UtilsTests

    <Fact>
    Public Sub ReadTextResourceReadsTheProgramsResourcesAndGivesEmptyForOthers()
        ' A name the program holds as a resource returns its text, and an unknown name gives an
        ' empty string instead of throwing.
        Assert.Contains("This page could not be loaded.", readTextResource("error.html"))
        Assert.Equal("", readTextResource("missing.html"))
    End Sub

    <Fact>
    Public Sub GetStreamAsByteArrayReadsAndClosesTheStream()
        Dim s As New MemoryStream({1, 2, 3})
        Assert.Equal(New Byte() {1, 2, 3}, Electrichromium1916.GetStreamAsByteArray(s))
        ' After reading all three bytes GetStreamAsByteArray must have closed the stream, which
        ' CanRead reports as False.
        Assert.False(s.CanRead)
    End Sub

    <Fact>
    Public Sub UrlIsValidOnlyForAServerThatAnswers()
        ' A random high port on the loopback address makes a clash with another listener unlikely.
        Dim url As String = "http://127.0.0.1:" & New Random().Next(20000, 60000) & "/"
        Using listener As New HttpListener
            listener.Prefixes.Add(url)
            listener.Start()
            ' Only one request is answered, by ending it and closing the response, so UrlIsValid
            ' must get a reply from a live server.
            listener.BeginGetContext(Sub(r) listener.EndGetContext(r).Response.Close(), Nothing)
            Assert.True(UrlIsValid(url))
        End Using
        ' Once the listener is disposed the same address gets no answer and must be reported
        ' invalid.
        Assert.False(UrlIsValid(url))
    End Sub

    <Fact>
    Public Sub TranslateProjectTypeNamesEachType()
        Assert.Equal("Created new, blank project", translateProjectType(PublicEnums.projectTypes.project_Blank))
        Assert.Equal("Created from an existing directory", translateProjectType(PublicEnums.projectTypes.project_ExistingDir))
        ' A project type with no text of its own maps to Unknown.
        Assert.Equal("Unknown", translateProjectType(PublicEnums.projectTypes.project_Empty_Instance))
    End Sub
End Class
