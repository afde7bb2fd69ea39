' Plain stand-in for the eSellerate licence control (COM class "eSellerateControl.365"). It is a
' licence server that cannot be had here, so it refuses every serial number, validation,
' activation and deactivation: no serial is ever valid.
Imports System.Runtime.InteropServices

Public Interface eSeller
    Function ValidateSerialNumber(serialNumber As String, nameBasedKey As String, extraDataKey As String, publisherKey As String) As Integer
    Function ValidateActivation(publisherID As String, activationID As String, serialNumber As String) As Integer
    Function ActivateSerialNumber(publisherID As String, activationID As String, serialNumber As String, askToConnect As Integer) As Integer
    Function ManualActivateSerialNumber(publisherID As String, activationID As String, serialNumber As String, title As String, message As String) As Integer
    Function DeactivateSerialNumber(publisherID As String, activationID As String, serialNumber As String, askToConnect As Integer) As Integer
End Interface

''' <summary>Every answer is a refusal: 0 (not valid) for a serial, a failure code for the rest.</summary>
<ProgId("eSellerateControl.365")>
Public Class eSellerClass
    Implements eSeller

    Private Const REFUSED As Integer = -25000

    Public Function ValidateSerialNumber(serialNumber As String, nameBasedKey As String, extraDataKey As String, publisherKey As String) As Integer Implements eSeller.ValidateSerialNumber
        Return 0
    End Function

    Public Function ValidateActivation(publisherID As String, activationID As String, serialNumber As String) As Integer Implements eSeller.ValidateActivation
        Return REFUSED
    End Function

    Public Function ActivateSerialNumber(publisherID As String, activationID As String, serialNumber As String, askToConnect As Integer) As Integer Implements eSeller.ActivateSerialNumber
        Return REFUSED
    End Function

    Public Function ManualActivateSerialNumber(publisherID As String, activationID As String, serialNumber As String, title As String, message As String) As Integer Implements eSeller.ManualActivateSerialNumber
        Return REFUSED
    End Function

    Public Function DeactivateSerialNumber(publisherID As String, activationID As String, serialNumber As String, askToConnect As Integer) As Integer Implements eSeller.DeactivateSerialNumber
        Return REFUSED
    End Function
End Class
