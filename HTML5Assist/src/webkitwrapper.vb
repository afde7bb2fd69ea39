' Checks and manages the product licence through the eSellerate COM control. The constructor makes
' sure the control can be created, registering its DLL from the system folder when it cannot.
' checkWebKit reads the serial number stored under the current user's registry key, validates it
' offline, then checks or performs online activation, falling back to manual activation. It
' records the result in glPurchaseStatus and in the shared HAGlobals.WebkitValid flag, which makes
' later calls return at once. unCheckWebKit deactivates the stored serial and clears it from the
' registry.
Imports Microsoft.VisualBasic.Strings
Public Class webkitwrapper
    ''' <summary>
    ''' Set by checkWebKit to 100 on success, -1000 on a failed activation and -999 on an invalid
    ''' serial.
    ''' </summary>
    Private glPurchaseStatus As Integer
    ''' <summary>
    ''' These three identifiers are passed unchanged to each eSellerate validation, activation and
    ''' deactivation call below.
    ''' </summary>
    Private PUBLISHER_ID As String = "YOUR_PUBLISHER_ID"
    Private ACTIVATION_ID As String = "YOUR_ACTIVATION_ID"
    Private SERIAL_KEY As String = "YOUR_SERIAL_KEY"
    ''' <summary>
    ''' Registers the COM DLL at the given path; initESellerate treats any nonzero result as
    ''' failure.
    ''' </summary>
    Private Declare Function DLLSelfRegister Lib "stkit.dll" (ByVal lps As String) As Integer
    ''' <summary>
    ''' Runs the registration check before any caller can use checkWebKit or unCheckWebKit.
    ''' </summary>
    Sub New()
        initESellerate()
    End Sub

    ''' <summary>
    ''' Returns 100 when already valid or newly activated, -1000 when activation fails, and 1 when
    ''' no serial is stored, the serial is invalid or an exception occurs.
    ''' </summary>
    Public Function checkWebKit(Optional ByVal bForceManual As Boolean = False) As Integer
        Dim sKeyString As String = 0
        Dim oSeller As ESELLERATECONTROL365Lib.eSeller = Nothing
        Dim nRet As Integer = 0
        Dim nOnlineRet As Integer = 0
        Dim bPreparedForOnlineActivation As Boolean = False

        Dim regkey As String = "HKEY_CURRENT_USER\Software\com.aldebex.html5assist"

        If HAGlobals.WebkitValid Then Return 100

        Try
            ' Set before any test, so the Not bPreparedForOnlineActivation check below never holds
            ' and activation depends only on the ValidateActivation result.
            bPreparedForOnlineActivation = True
            oSeller = CreateObject("eSellerateControl.365")
            ' GetValue gives Nothing when the key is missing and "" when the value is missing, and
            ' the next test handles both.
            sKeyString = My.Computer.Registry.GetValue(regkey, "SerialNumber", "")

            If (sKeyString Is Nothing) OrElse Len(sKeyString) = 0 Then
                nRet = 0
                Return 1
            End If

            ' A positive result leads to activation; zero or less is handled as an invalid serial,
            ' which erases the stored value.
            nRet = oSeller.ValidateSerialNumber(sKeyString, "", "", SERIAL_KEY)

            If nRet > 0 Then
                ' A result of 0 means activation is already in place and goes straight to Case 0;
                ' any other result triggers an activation attempt.
                nOnlineRet = oSeller.ValidateActivation(PUBLISHER_ID, ACTIVATION_ID, sKeyString)

                If nOnlineRet <> 0 Or Not bPreparedForOnlineActivation Then
                    If Not bForceManual Then
                        nOnlineRet = oSeller.ActivateSerialNumber(PUBLISHER_ID, ACTIVATION_ID, sKeyString, 1)
                    Else
                        ' -2 routes to Case -2, so a forced manual run skips online activation
                        ' entirely.
                        nOnlineRet = -2
                    End If
                End If

                Select Case nOnlineRet
                    Case -25000
                        nRet = MsgBox("Product activation for " & getAppTitle() & " failed. Please contact aldebex support for further information.(Error = -25000)", _
                            vbExclamation + vbOKOnly, getAppTitle())
                        glPurchaseStatus = -1000

                    Case -25001
                        nRet = MsgBox("Product activation for " & getAppTitle() & " failed. Our server may not have finished processing your order yet. Please recheck your serial number and try again in a few minutes. (Error = -25001)", _
                            vbExclamation + vbOKOnly, getAppTitle())
                        glPurchaseStatus = -1000

                    Case -25002
                        nRet = MsgBox("Product activation for " & getAppTitle() & " failed. Please contact aldebex support for further information.(Error = -25002)", _
                            vbExclamation + vbOKOnly, getAppTitle())

                        glPurchaseStatus = -1000

                    Case -25003
                        nRet = MsgBox("Product activation for " & getAppTitle() & " failed. Please contact aldebex support for further information.(Error = -25003)", _
                            vbExclamation + vbOKOnly, getAppTitle())

                        glPurchaseStatus = -1000

                    Case -25004
                        nRet = MsgBox("Product activation for " & getAppTitle() & " failed. Please contact aldebex support for further information.(Error = -25004)", _
                            vbExclamation + vbOKOnly, getAppTitle())

                        glPurchaseStatus = -1000

                    Case -25005
                        nRet = MsgBox("Product activation for " & getAppTitle() & ". " & _
                        getAppTitle() & " has already been registered on another computer. Please contact aldebex support for further information.(Error = -25005", _
                        vbExclamation + vbOKOnly, getAppTitle())
                        glPurchaseStatus = -1000

                    Case -25006
                        ' Codes -25006 to -25008 share the generic handler, which shows the code
                        ' and offers manual activation.
                        GoTo UnrecognizedError

                    Case -25007
                        GoTo UnrecognizedError

                    Case -25008
                        GoTo UnrecognizedError

                    Case -25009
                        nRet = MsgBox("Product activation for " & getAppTitle() & ". " & _
                        getAppTitle() & " has already been registered on another computer. Please contact aldebex support for further information.(Error = -25009", _
                        vbExclamation + vbOKOnly, getAppTitle())

                        glPurchaseStatus = -1000

                    Case -2
                        ' A result of 0 from manual activation counts as success, as it does for
                        ' the other activation calls.
                        If oSeller.ManualActivateSerialNumber(PUBLISHER_ID, ACTIVATION_ID, sKeyString, getAppTitle(), "") = 0 Then
                            glPurchaseStatus = 100
                            HAGlobals.WebkitValid = True
                        Else
                            glPurchaseStatus = -1000
                            HAGlobals.WebkitValid = False
                        End If

                    Case 0
                        glPurchaseStatus = 100
                        HAGlobals.WebkitValid = True

                    Case Else
UnrecognizedError:
                        ' nRet is overwritten by the dialog result here and is not read again.
                        nRet = MsgBox("Product activation for " & getAppTitle() & _
                            ". Failed - unrecognized error code: " & nOnlineRet & _
                            "  Please be sure you have a valid Internet connection and that all virus scanning, firewall, and proxy server software is temporarily disabled." _
                            , vbExclamation + vbOKOnly, getAppTitle())

                        If Not oSeller Is Nothing Then
                            If MsgBox("In some network/firewall/security configurations, manual product activation may be necessary.  Would you like to attempt to manually activate the product?", vbYesNo + vbQuestion, _
                                getAppTitle()) = vbYes Then
                                If oSeller.ManualActivateSerialNumber(PUBLISHER_ID, ACTIVATION_ID, sKeyString, getAppTitle(), "") = 0 Then
                                    glPurchaseStatus = 100
                                    HAGlobals.WebkitValid = True
                                End If
                            End If
                        End If
                        ' Covers both a declined prompt and a failed manual activation, so this
                        ' branch ends with status 100 or -1000.
                        If Not HAGlobals.WebkitValid Then glPurchaseStatus = -1000
                End Select

                Return glPurchaseStatus
            Else
                Try
                    'Change cursor to avoid embarrassing busy arrow over main form when dialog is over it.
                    If My.Application.OpenForms.Count > 0 Then My.Application.OpenForms(0).Cursor = Cursors.Default
                Catch ex As Exception
                End Try

                ' Clearing the stored serial makes the next call return 1 at the empty-serial
                ' check without contacting the control.
                My.Computer.Registry.SetValue(regkey, "SerialNumber", "")

                ' This status is kept in the field, but the method still reaches the final Return
                ' 1.
                glPurchaseStatus = -999
                MsgBox("Invalid serial number.  Please make sure your serial number has been entered exactly as it appeared on your order confirmation.", vbOKOnly + vbExclamation, getAppTitle())
            End If
        Catch ex As Exception
            ' Any failure, including a failure to create the control, ends here and then returns
            ' 1.
            MsgBox("Unexpected initialization error: " & ex.Message & ".", vbOKOnly + vbExclamation, getAppTitle())
        Finally
            oSeller = Nothing
        End Try

        Return 1
    End Function

    ''' <summary>
    ''' Because of On Error Resume Next, a failed CreateObject sets Err instead of throwing. Error
    ''' 429 (the control cannot be created) triggers self-registration, and any other error is
    ''' ignored.
    ''' </summary>
    Private Sub initESellerate()
        'Check if eSellerateControl is registered
        'If not, then try to automatically register the control

        On Error Resume Next

        Dim sSysPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.System)
        Dim lres As Long
        Dim oSeller As Object


        'If we receive an error during object creation, that means the oSeller object was not initialized
        oSeller = CreateObject("eSellerateControl.365")
        'Since there was an error we need to register the ActiveX first

        If (Err.Number = 429) Then
            Err.Clear()
            lres = DLLSelfRegister(sSysPath & "\eselleratecontrol365.dll")

            ' A nonzero result means registration failed, so the user is told and the application
            ' is asked to exit.
            If lres <> 0 Then
                MsgBox("Unable to initialize eSellerate Engine.", vbExclamation + vbOKOnly, getAppTitle())
                Application.Exit()
            End If

        End If

        oSeller = Nothing
    End Sub

    ''' <summary>
    ''' Returns True only when deactivation succeeds. The registry value is cleared in that case,
    ''' but HAGlobals.WebkitValid is not changed here.
    ''' </summary>
    Public Function unCheckWebKit() As Boolean
        Dim lres As Long
        Dim sKeyString As String

        Dim regkey As String = "HKEY_CURRENT_USER\Software\com.aldebex.html5assist"
        sKeyString = My.Computer.Registry.GetValue(regkey, "SerialNumber", "")

        ' Len of Nothing is 0, so a missing key also returns False without creating the control.
        If Len(sKeyString) = 0 Then Return False

        Dim oSeller As ESELLERATECONTROL365Lib.eSeller
        oSeller = CreateObject("eSellerateControl.365")

        lres = oSeller.DeactivateSerialNumber(PUBLISHER_ID, ACTIVATION_ID, sKeyString, 1)
        ' A nonzero result is a failure and falls through to the error message; 0 clears the
        ' serial and returns True.
        If lres <> 0 Then
        Else
            My.Computer.Registry.SetValue(regkey, "SerialNumber", "")
            Return True
        End If

        ' The two CR/LF pairs leave a blank line before the numeric error code.
        MsgBox("Deactivate license failed" + Chr(13) + Chr(10) + Chr(13) + Chr(10) + "Error code - " + CStr(lres), vbExclamation + vbOKOnly, getAppTitle())
        Return False
    End Function
End Class
