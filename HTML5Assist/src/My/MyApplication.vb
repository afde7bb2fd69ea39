' Sets up the application at launch. It sets the settings folder under the user's local
' application data, creates the data access object and loads the skins. It then checks each
' command-line argument against the prefix constants and stores the text after the prefix in
' ModGlobals. Both sides are lowered before matching, so prefixes ignore case. Arguments are
' handled in order, so a later one overwrites the applicationMode set by an earlier one. The
' trial-skip check needs gProjectGUID to be non-empty when it is reached, so /GUID= or /BLANK must
' come before it.
Option Compare Text

Namespace My

    Partial Friend Class MyApplication

        ''' <summary>
        ''' Prefixes ending in "=" carry a value right after them; the others are bare flags.
        ''' </summary>
        Public Const LAUNCH_CMD As String = "/GUID="
        Public Const LAUNCH_BLANK_CMD As String = "/BLANK"
        Public Const SKIP_TRIAL_CMD As String = "/skipTrialCheck"
        Public Const DEVICE_CMD As String = "/DEVICE="
        Public Const LAUNCH_URL As String = "/URL="
        Public Const LAUNCH_POSX As String = "/POSX="
        Public Const LAUNCH_POSY As String = "/POSY="
        Public Const ADD_GUID As String = "/ADDGUID="
        Public Const SIMULATOR_PROCESS_ID As String = "/PID="
        Public Const LAUNCH_JUST_UPDATED As String = "/UPDATED"

        Private Sub MyApplication_Startup(sender As Object, e As ApplicationServices.StartupEventArgs) Handles Me.Startup

            ModGlobals.settingsDirectory = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "HTML5Assist")
            ModGlobals.dataAccess = New DataAccess()
            ModGlobals.loadSkins()
            ' Reset before the loop so the flag is true only when /UPDATED appears in this launch.
            ModGlobals.gJustUpdated = False

            For Each h As String In My.Application.CommandLineArgs

                If h.ToLower().StartsWith(ADD_GUID.ToLower()) Then
                    ModGlobals.gForceAddGUID = h.Remove(0, ADD_GUID.Length)
                    ModGlobals.applicationMode = PublicEnums.AppMode.appMode_ProjectAdmin
                End If

                ' Val reads only the leading digits: "/PID=1234" gives 1234, and "/PID=abc" gives
                ' 0.
                If h.ToLower().StartsWith(SIMULATOR_PROCESS_ID.ToLower()) Then ModGlobals.simulatorPID = CInt(Val(h.Remove(0, SIMULATOR_PROCESS_ID.Length)))

                If h.ToLower().StartsWith(LAUNCH_CMD.ToLower()) Then
                    ModGlobals.gProjectGUID = h.Remove(0, LAUNCH_CMD.Length)
                    ModGlobals.applicationMode = PublicEnums.AppMode.appMode_IDE
                End If

                If h.ToLower().StartsWith(LAUNCH_BLANK_CMD.ToLower()) Then
                    ModGlobals.gProjectGUID = "3F32DD01-4B6F-45BA-B8CD-34D56FE9EB5A"
                    ModGlobals.applicationMode = PublicEnums.AppMode.appMode_IDE
                End If

                If h.ToLower().StartsWith(SKIP_TRIAL_CMD.ToLower()) AndAlso ModGlobals.gProjectGUID.Length > 0 Then
                    ' The prefix is 15 characters, plus one for the separator, so 16 are removed:
                    ' "/skipTrialCheck=abc" leaves "abc".
                    Dim w As String = h.Remove(0, SKIP_TRIAL_CMD.Length + 1)
                    ' Because of Option Compare Text, this string equality ignores case.
                    If HAGlobals.getGUIDHash(ModGlobals.gProjectGUID) = w Then HAGlobals.g_SkipTrial = True
                End If

                If h.ToLower().StartsWith(DEVICE_CMD.ToLower()) Then
                    ModGlobals.gForceDeviceID = CInt(Val(h.Remove(0, DEVICE_CMD.Length)))
                    ModGlobals.applicationMode = PublicEnums.AppMode.appMode_IDE
                End If

                If h.ToLower().StartsWith(LAUNCH_URL.ToLower()) Then
                    ModGlobals.gForceURL = h.Remove(0, LAUNCH_URL.Length)
                    ModGlobals.applicationMode = PublicEnums.AppMode.appMode_IDE
                End If

                If h.ToLower().StartsWith(LAUNCH_JUST_UPDATED.ToLower()) Then ModGlobals.gJustUpdated = True

            Next

        End Sub

    End Class

End Namespace
