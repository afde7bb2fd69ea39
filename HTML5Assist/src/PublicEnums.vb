''' <summary>
''' Groups the enumerations for orientation, browser chrome, scroll bar style, project type and
''' application mode; every member starts from 1, so 0 matches none of them.
''' </summary>
Public Class PublicEnums

    Public Enum orientations
        orientationPortrait = 1
        orientationLandscape = 2
    End Enum

    Public Enum BrowserChromeStyles
        chrome_All = 1
        chrome_Compact = 2
        chrome_FullScreen = 3
    End Enum

    Public Enum scrollBarStyles
        scroll_Standard = 1
        scroll_Tiny = 2
        scroll_None = 3
    End Enum

    Public Enum projectTypes
        project_Blank = 1
        project_ExistingDir = 2
        project_Empty_Instance = 3
    End Enum

    Public Enum AppMode
        appMode_ProjectAdmin = 1
        appMode_IDE = 2
        appMode_IDE_Blank = 3
    End Enum

End Class
