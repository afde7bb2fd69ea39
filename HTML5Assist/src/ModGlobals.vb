''' <summary>
''' State shared by the whole program: the start-up switches, the settings store and the skins.
''' </summary>
Module ModGlobals

    Public settingsDirectory As String = ""
    Public dataAccess As DataAccess = Nothing
    Public gSkins As New Dictionary(Of Integer, skin)
    Public gJustUpdated As Boolean = False
    Public gForceAddGUID As String = ""
    Public applicationMode As PublicEnums.AppMode = PublicEnums.AppMode.appMode_ProjectAdmin
    Public simulatorPID As Integer = 0
    Public gProjectGUID As String = ""
    ''' <summary>
    ''' The device of /DEVICE=; -1 when none was given (0 is the resizable desktop browser).
    ''' </summary>
    Public gForceDeviceID As Integer = -1
    Public gForceURL As String = ""

    ''' <summary>
    ''' This process's own id, the sender of its messages to linked instances.
    ''' </summary>
    Public gInstanceID As String = Guid.NewGuid.ToString

    ''' <summary>
    ''' The running simulators the admin knows of, by project guid.
    ''' </summary>
    Public gOpenInstances As New Dictionary(Of String, Boolean)

    Public ReadOnly Property thumbnailsDirectory As String
        Get
            Dim d As String = IO.Path.Combine(settingsDirectory, "thumbnails")
            IO.Directory.CreateDirectory(d)
            Return d
        End Get
    End Property

    Public Function getAppTitle() As String
        Return "HTML5.Assist"
    End Function

    ''' <summary>
    ''' Reads skins\skins.xml beside the program: one skin element per skinned device.
    ''' </summary>
    Public Sub loadSkins()
        gSkins.Clear()
        Dim fn As String = IO.Path.Combine(My.Application.Info.DirectoryPath, "skins", "skins.xml")
        If Not My.Computer.FileSystem.FileExists(fn) Then Return
        Dim doc As New Xml.XmlDocument
        doc.XmlResolver = Nothing
        doc.Load(fn)
        For Each n As Xml.XmlElement In doc.SelectNodes("//skin")
            Dim s As New skin
            s.deviceID = CInt(n.GetAttribute("deviceID"))
            s.name = n.GetAttribute("name")
            s.portraitImage = n.GetAttribute("portraitImage")
            s.landscapeImage = n.GetAttribute("landscapeImage")
            s.windowWidth = CInt(n.GetAttribute("windowWidth"))
            s.windowHeight = CInt(n.GetAttribute("windowHeight"))
            s.roundedCornerRatio = CInt(n.GetAttribute("roundedCornerRatio"))
            s.viewportXPortrait = CInt(n.GetAttribute("viewportXPortrait"))
            s.viewportYPortrait = CInt(n.GetAttribute("viewportYPortrait"))
            s.viewportXLandscape = CInt(n.GetAttribute("viewportXLandscape"))
            s.viewportYLandScape = CInt(n.GetAttribute("viewportYLandScape"))
            gSkins(s.deviceID) = s
        Next
    End Sub

End Module
