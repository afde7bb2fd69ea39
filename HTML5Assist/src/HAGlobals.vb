''' <summary>
''' Licence state of this process.
''' </summary>
Module HAGlobals

    Public WebkitValid As Boolean = False
    Public g_SkipTrial As Boolean = False

    ''' <summary>
    ''' A fixed (unsalted) SHA256 hash of the guid, as base64.
    ''' </summary>
    Public Function getGUIDHash(ByVal guid As String) As String
        Return ModHash.SimpleHash.ComputeHash(guid.ToUpper, "SHA256", New Byte() {})
    End Function

End Module
