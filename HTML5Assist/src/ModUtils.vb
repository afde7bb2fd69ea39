''' <summary>
''' Helpers for reading embedded text resources, describing project types, probing a URL, and
''' registering a project as an extra browser entry in the IDE's per-user browsers.xml file. The
''' install checks and path getters look under the local application data folder for a versioned
''' settings folder together with its browsers.xml. The doVSIntegration functions load that file,
''' stop early if any Arguments element already holds the project guid, and otherwise append a
''' Browser element built by addIntegrationOption to the first BrowserInfo node. The
''' VSIntegration...Exists functions run only that guid search. For the 12.0 and 14.0 versions, the
''' full folder is tried first and the VWDExpress folder second.
''' </summary>
Module ModUtils


    ''' <summary>
    ''' The resource name gets the assembly's simple name and a dot as a prefix, so "page.txt" in an
    ''' assembly named HTML5Assist is looked up as "HTML5Assist.page.txt". Any failure yields an
    ''' empty string rather than an exception, including a name with no matching resource (the null
    ''' stream makes the StreamReader constructor throw).
    ''' </summary>
    Public Function readTextResource(resName As String) As String
        Try
            Using s As IO.StreamReader = New IO.StreamReader(Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(Reflection.Assembly.GetExecutingAssembly.GetName.Name & "." & resName), System.Text.Encoding.UTF8)
                Return s.ReadToEnd()
            End Using
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Turns a project type into display text; project_Empty_Instance and any value outside the
    ''' enum both give "Unknown".
    ''' </summary>
    Public Function translateProjectType(typ As PublicEnums.projectTypes)

        Select Case typ
            Case PublicEnums.projectTypes.project_Blank : Return ("Created new, blank project")
            Case PublicEnums.projectTypes.project_ExistingDir : Return ("Created from an existing directory")
            Case Else
                Return ("Unknown")
        End Select
    End Function

    Public Function UrlIsValid(ByVal url As String) As Boolean
        Dim valid As Boolean = False

        If url.ToLower.StartsWith("www.") Then
            url = "http://" & url
        End If

        ' Declared outside the Try so the Finally block can close the response on both the success
        ' and the failure path.
        Dim httpRes As Net.HttpWebResponse = Nothing
        Try
            ' connect to the web server
            Dim wreq As Net.HttpWebRequest = Net.HttpWebRequest.Create(url)
            ' get the response
            httpRes = wreq.GetResponse()
            ' specify a valid url if no exceptions are thrown 
            Return True

        Catch ex As Exception
            ' GetResponse throws for HTTP error statuses as well as for malformed URLs and network
            ' failures, so only a successful response reaches the True above.
            Return False
        Finally
            ' release the connection
            If httpRes IsNot Nothing Then httpRes.Close()
        End Try

    End Function

    '''<summary>
    ''' Determine if Visual Studio 2012 is installed
    '''</summary>
    '''<returns>Boolean value as Yes/True, No/False</returns>
    Public Function VS2012Installed() As Boolean
        Dim vspath As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
        ' Both the 11.0 folder and its browsers.xml must exist, because the file is what
        ' doVSIntegration2012 edits.
        Return My.Computer.FileSystem.DirectoryExists(vspath & "\Microsoft\VisualStudio\11.0") AndAlso My.Computer.FileSystem.FileExists(vspath & "\Microsoft\VisualStudio\11.0\browsers.xml")
    End Function

    '''<summary>
    ''' Determine if Visual Studio 2013 is installed; The express option may be specified or determined
    '''</summary>
    '''<returns>Boolean value as Yes/True, No/False</returns>
    Public Function VS2013Installed(Optional ByRef express As Boolean = False) As Boolean
        Dim vspath As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)

        ' The full edition is checked first, so when both folders are present, express ends up
        ' False.
        If My.Computer.FileSystem.DirectoryExists(vspath & "\Microsoft\VisualStudio\12.0") AndAlso My.Computer.FileSystem.FileExists(vspath & "\Microsoft\VisualStudio\12.0\browsers.xml") Then
            express = False
            Return True
        End If

        If My.Computer.FileSystem.DirectoryExists(vspath & "\Microsoft\VWDExpress\12.0") AndAlso My.Computer.FileSystem.FileExists(vspath & "\Microsoft\VWDExpress\12.0\browsers.xml") Then
            express = True
            Return True
        End If

        ' express is written only when a match is found, so on False the caller's value is left
        ' unchanged.
        Return False
    End Function

    '''<summary>
    ''' Determine if Visual Studio 2015 is installed; The express option may be specified or determined
    '''</summary>
    '''<returns>Boolean value as Yes/True, No/False</returns>
    Public Function VS2015Installed(Optional ByRef express As Boolean = False) As Boolean
        Dim vspath As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)

        ' Same order as VS2013Installed: a full 14.0 install wins over VWDExpress 14.0 when both
        ' exist.
        If My.Computer.FileSystem.DirectoryExists(vspath & "\Microsoft\VisualStudio\14.0") AndAlso My.Computer.FileSystem.FileExists(vspath & "\Microsoft\VisualStudio\14.0\browsers.xml") Then
            express = False
            Return True
        End If

        If My.Computer.FileSystem.DirectoryExists(vspath & "\Microsoft\VWDExpress\14.0") AndAlso My.Computer.FileSystem.FileExists(vspath & "\Microsoft\VWDExpress\14.0\browsers.xml") Then
            express = True
            Return True
        End If

        Return False
    End Function

    '''<summary>
    ''' Get the path to the Visual Studio 2012 LocalApplicationData folder (binding path)
    '''</summary>
    '''<returns>String</returns>
    Public Function getVS2012Path() As String
        Dim vspath As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
        ' Returns an empty string when not installed, so callers must test for "" before building
        ' paths from the result.
        If VS2012Installed() Then Return vspath & "\Microsoft\VisualStudio\11.0"
        Return ""
    End Function

    '''<summary>
    ''' Get the path to the Visual Studio 2013 LocalApplicationData folder (binding path)
    '''</summary>
    '''<returns>String</returns>
    Public Function getVS2013Path() As String
        Dim vspath As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)

        Dim exp As Boolean = False
        ' exp is filled through the ByRef parameter and chooses which of the two folders is
        ' returned.
        If VS2013Installed(exp) Then
            If Not exp Then Return vspath & "\Microsoft\VisualStudio\12.0"
            Return vspath & "\Microsoft\VWDExpress\12.0"
        End If

        Return ""
    End Function

    ''' <summary>
    ''' Returns True when the entry already exists, when it was just added, or when the 11.0
    ''' browsers.xml is absent; only an exception while loading, searching or saving gives False.
    ''' </summary>
    Public Function doVSIntegration2012(p As HTMLAssistProject) As Boolean
        Try
            Dim vspath As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
            Dim fn As String = vspath & "\Microsoft\VisualStudio\11.0\browsers.xml"

            'VS2012
            If My.Computer.FileSystem.FileExists(fn) Then
                Dim doc As New Xml.XmlDocument
                ' With no resolver, loading does not fetch external DTDs or entities that the file
                ' might reference.
                doc.XmlResolver = Nothing
                doc.Load(fn)

                For Each n As Xml.XmlNode In doc.SelectNodes("//Arguments")
                    ' Matching is a substring test on the guid within any Arguments text, so an
                    ' existing entry for the project makes the call a no-op instead of adding a
                    ' duplicate.
                    If n.InnerText.Contains(p.guid) Then Return True
                Next

                Dim node = doc.SelectSingleNode("//BrowserInfo")
                ' When no BrowserInfo node exists the file is saved unchanged and True is
                ' returned.
                If node IsNot Nothing Then node.AppendChild(addIntegrationOption(doc, p.name & " (HTML5Assist)", My.MyApplication.LAUNCH_CMD & p.guid))

                ' Saving rewrites the whole file, keeping every entry that was already there.
                doc.Save(fn)
                Return True
            End If
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Same flow as doVSIntegration2012, except that it falls back to the VWDExpress 12.0 file when
    ''' the full one is missing; with neither file present, nothing is written and True is returned.
    ''' </summary>
    Public Function doVSIntegration2013(p As HTMLAssistProject) As Boolean
        Try
            Dim vspath As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
            Dim fn As String = vspath & "\Microsoft\VisualStudio\12.0\browsers.xml"

            'Check VS2013 vs VWDExpress 2013
            If Not My.Computer.FileSystem.FileExists(fn) Then fn = vspath & "\Microsoft\VWDExpress\12.0\browsers.xml"

            If My.Computer.FileSystem.FileExists(fn) Then
                Dim doc As New Xml.XmlDocument
                doc.XmlResolver = Nothing
                doc.Load(fn)

                'Check to see if HTML5Assist is already integrated into visual studio. If it is, then return
                Dim guids = doc.SelectNodes("//Arguments")
                For Each n As Xml.XmlNode In guids
                    If n.InnerText.Contains(p.guid) Then Return True
                Next

                Dim node = doc.SelectSingleNode("//BrowserInfo")
                ' Only the first BrowserInfo node in document order receives the new entry;
                ' without one, the file is saved as it was loaded.
                If node IsNot Nothing Then node.AppendChild(addIntegrationOption(doc, p.name & " (HTML5Assist)", My.MyApplication.LAUNCH_CMD & p.guid))

                doc.Save(fn)
            End If
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Mirrors doVSIntegration2013 for the 14.0 folders, with the same fallback order and the same
    ''' return rules.
    ''' </summary>
    Public Function doVSIntegration2015(p As HTMLAssistProject) As Boolean
        Try
            Dim vspath As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
            Dim fn As String = vspath & "\Microsoft\VisualStudio\14.0\browsers.xml"

            'Check VS2015 vs VWDExpress 2015
            If Not My.Computer.FileSystem.FileExists(fn) Then fn = vspath & "\Microsoft\VWDExpress\14.0\browsers.xml"

            If My.Computer.FileSystem.FileExists(fn) Then
                Dim doc As New Xml.XmlDocument
                doc.XmlResolver = Nothing
                doc.Load(fn)

                'Check to see if HTML5Assist is already integrated into visual studio. If it is, then return
                Dim guids = doc.SelectNodes("//Arguments")
                For Each n As Xml.XmlNode In guids
                    If n.InnerText.Contains(p.guid) Then Return True
                Next

                Dim node = doc.SelectSingleNode("//BrowserInfo")
                If node IsNot Nothing Then node.AppendChild(addIntegrationOption(doc, p.name & " (HTML5Assist)", My.MyApplication.LAUNCH_CMD & p.guid))

                doc.Save(fn)
            End If
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Read-only counterpart of doVSIntegration2013: it picks the same file and does the same guid
    ''' substring search, but returns False for a missing file, a failed load or no match.
    ''' </summary>
    Public Function VSIntegration2013Exists(p As HTMLAssistProject) As Boolean
        Try
            Dim vspath As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
            Dim fn As String = vspath & "\Microsoft\VisualStudio\12.0\browsers.xml"
            If Not My.Computer.FileSystem.FileExists(fn) Then fn = vspath & "\Microsoft\VWDExpress\12.0\browsers.xml"

            If My.Computer.FileSystem.FileExists(fn) Then
                Dim doc As New Xml.XmlDocument
                doc.XmlResolver = Nothing
                doc.Load(fn)

                Dim guids = doc.SelectNodes("//Arguments")
                For Each n As Xml.XmlNode In guids
                    If n.InnerText.Contains(p.guid) Then Return True
                Next
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Read-only check for the 14.0 file, picked with the same full-then-VWDExpress order as
    ''' doVSIntegration2015.
    ''' </summary>
    Public Function VSIntegration2015Exists(p As HTMLAssistProject) As Boolean
        Try
            Dim vspath As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
            Dim fn As String = vspath & "\Microsoft\VisualStudio\14.0\browsers.xml"
            If Not My.Computer.FileSystem.FileExists(fn) Then fn = vspath & "\Microsoft\VWDExpress\14.0\browsers.xml"

            If My.Computer.FileSystem.FileExists(fn) Then
                Dim doc As New Xml.XmlDocument
                doc.XmlResolver = Nothing
                doc.Load(fn)

                Dim guids = doc.SelectNodes("//Arguments")
                For Each n As Xml.XmlNode In guids
                    If n.InnerText.Contains(p.guid) Then Return True
                Next
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Checks only the 11.0 file; there is no VWDExpress fallback, matching doVSIntegration2012.
    ''' </summary>
    Public Function VSIntegration2012Exists(p As HTMLAssistProject) As Boolean
        Try
            Dim vspath As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
            Dim fn As String = vspath & "\Microsoft\VisualStudio\11.0\browsers.xml"

            If My.Computer.FileSystem.FileExists(fn) Then
                Dim doc As New Xml.XmlDocument
                doc.XmlResolver = Nothing
                doc.Load(fn)

                Dim guids = doc.SelectNodes("//Arguments")
                For Each n As Xml.XmlNode In guids
                    If n.InnerText.Contains(p.guid) Then Return True
                Next
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Builds an unattached Browser element owned by doc, with children in a fixed order: Name,
    ''' Path, Arguments, Resolution, IsDefault, IsUser, IsPackage. The caller has to append it to a
    ''' node.
    ''' </summary>
    Private Function addIntegrationOption(doc As Xml.XmlDocument, n As String, args As String) As Xml.XmlElement
        'Add the BrowserInfo element for HTML5Assist
        Dim browser As Xml.XmlElement = doc.CreateElement("Browser")

        Dim name As Xml.XmlElement = doc.CreateElement("Name")
        Dim path As Xml.XmlElement = doc.CreateElement("Path")
        Dim arguments As Xml.XmlElement = doc.CreateElement("Arguments")
        Dim resolution As Xml.XmlElement = doc.CreateElement("Resolution")
        Dim isDefault As Xml.XmlElement = doc.CreateElement("IsDefault")
        Dim isUser As Xml.XmlElement = doc.CreateElement("IsUser")
        Dim isPackage As Xml.XmlElement = doc.CreateElement("IsPackage")

        name.AppendChild(doc.CreateTextNode(n))
        ' Wrapped in double quotes (Chr(34)) so that an install folder containing spaces stays one
        ' path; it points at HTML5Assist.exe in the running application's directory.
        path.AppendChild(doc.CreateTextNode(Chr(34) & My.Application.Info.DirectoryPath & "\HTML5Assist.exe" & Chr(34)))
        ' args is the launch command followed by the project guid; this text is what the
        ' integration and Exists checks later search for that guid.
        arguments.AppendChild(doc.CreateTextNode(args))
        resolution.AppendChild(doc.CreateTextNode("0"))
        isDefault.AppendChild(doc.CreateTextNode("False"))
        isUser.AppendChild(doc.CreateTextNode("True"))
        isPackage.AppendChild(doc.CreateTextNode("False"))

        browser.AppendChild(name)
        browser.AppendChild(path)
        browser.AppendChild(arguments)
        browser.AppendChild(resolution)
        browser.AppendChild(isDefault)
        browser.AppendChild(isUser)
        browser.AppendChild(isPackage)

        Return browser
    End Function

End Module
