Imports System.IO
Imports System.Web
Imports ElectricPlum.CEFWrapper

''' <summary>
''' Describes one scheme that a plug-in declares through getCustomSchemes. registerSchemeHandlers
''' registers uriPrefix with the runtime as the scheme name, together with domain, and passes ""
''' when domain is Nothing. It also files the entry in _pluginSchemes under uriPrefix.
''' </summary>
Public Class CustomScheme
    Public uriPrefix As String
    Public callBackOnLoad As Boolean = False
    Public domain As String
End Class

''' <summary>
''' registerSchemeHandlers builds one factory of this kind for each plug-in scheme. The factory
''' keeps the scheme, the domain and the control that registered it, and it hands all three to each
''' handler it creates.
''' </summary>
Public Class CustomSchemeFactory_USER
    Inherits CefSchemeHandlerFactory
    Dim _userControl As PlumCEFBrowser = Nothing

    Dim _scheme As String, _domain As String

    Public Sub New(ctl As PlumCEFBrowser, scheme As String, domain As String)
        _userControl = ctl
        _scheme = scheme
        _domain = domain
    End Sub

    Protected Overrides Function Create(ByVal browser As CefBrowser, ByVal frame As CefFrame, ByVal schemeName As String, ByVal request As CefRequest) As CefResourceHandler
        ' First looks up the control registered for the requesting browser's identifier. The
        ' two-argument If falls back to the control that built the factory when that lookup gives
        ' Nothing. A new handler is made for every request, so no response state carries from one
        ' request to the next.
        Dim handler As New CustomSchemeHandler_User(If(getUserControlByBrowserID(browser.Identifier), _userControl), browser, _scheme, _domain)
        Return handler
    End Function
End Class

''' <summary>
''' Serves the "xhr" scheme. Each request gets a fresh CustomSchemeHandler_XHR, which is told the
''' requesting browser so that it can later find its control through the browser's identifier.
''' </summary>
Public Class CustomSchemeFactory_XHR
    Inherits CefSchemeHandlerFactory

    Dim _userControl As PlumCEFBrowser = Nothing
    Dim _browser As CefBrowser = Nothing

    Public Sub New()

    End Sub

    Protected Overrides Function Create(ByVal browser As CefBrowser, ByVal frame As CefFrame, ByVal schemeName As String, ByVal request As CefRequest) As CefResourceHandler
        Dim handler As New CustomSchemeHandler_XHR()
        handler.setLastRequestBrowser(browser)
        ' Each request overwrites this field, so it only ever holds the most recent requesting
        ' browser.
        _browser = browser
        Return handler
    End Function
End Class


''' <summary>
''' Serves a whole body that is loaded up front. ProcessRequest fills _by, GetResponseHeaders
''' reports its length and mime type, and ReadResponse copies it out in chunks while _bytesDone
''' tracks the offset.
''' </summary>
Public Class CustomSchemeHandler_RES
    Inherits CefResourceHandler

    'Passed from factory init
    Dim _request As CefRequest ' request

    'Class functional properties
    Dim _incomingCustomRequest As Boolean = False
    Dim _completedCustomRequest As Boolean = False

    'Response stream 
    Dim _by() As Byte
    ''' <summary>
    ''' Offset of the next byte of _by to write. It is set to zero whenever a body is loaded or the
    ''' headers are asked for.
    ''' </summary>
    Dim _bytesDone As Integer = 0
    Dim _userControl As PlumCEFBrowser = Nothing
    Dim _cefBrowser As CefBrowser = Nothing

    Public Sub New()

    End Sub
    Public Sub New(ctl As PlumCEFBrowser, browser As CefBrowser)
        _userControl = ctl
        _cefBrowser = browser
    End Sub

    Public Sub setLastRequestBrowser(browser As CefBrowser)
        _cefBrowser = browser
    End Sub

    'Passed from factory init -- all we want is the string, no need for a transfer object
    Protected Overrides Function ProcessRequest(ByVal request As CefRequest, ByVal callback As CefCallback) As Boolean
        _incomingCustomRequest = True
        _completedCustomRequest = False

        Dim pageName As String

        _request = request

        'Get the file name
        pageName = _request.Url.Replace("res://", "")
        pageName = pageName.Replace("RES://", "")
        If pageName.Contains("?") = True Then
            Dim at As Integer
            at = InStr(pageName, "?")
            pageName = Left(pageName, at - 1)
        End If
        If pageName.Contains("#") = True Then
            Dim at As Integer
            at = InStr(pageName, "#")
            pageName = Left(pageName, at - 1)
        End If

        If request.Url.ToLower.StartsWith("chrome://") = True Then
            pageName = "chrome.html"
        End If

        'writing in ha would just follow the old convention -- We will sort out both ha and res..
        If request.Url.ToLower.StartsWith("ha://") = True Then
            Dim ssplit() As String
            ssplit = Split(request.Url, "?")
            Dim pgName As String

            pgName = ssplit(0).Substring("ha://".Length)
            pgName = pgName.Replace("/", "\")

            If My.Computer.FileSystem.FileExists(pgName) = True Then
                _by = My.Computer.FileSystem.ReadAllBytes(pgName)
                _bytesDone = 0
                callback.Continue()
                Return True
            Else
                pageName = "chrome.html"
            End If
        End If

        'Get byte array of page to pass to ReadResponse
        Dim manifestResourceNamepre As String

        ' Resources are looked up as the entry assembly's name, then ".", then the page name.
        ' Example: an assembly named "MyApp" and the page "index.html" give "MyApp.index.html".
        manifestResourceNamepre = System.Reflection.Assembly.GetEntryAssembly.GetName.Name + "."

        Using stream As Stream = System.Reflection.Assembly.GetEntryAssembly.GetManifestResourceStream(manifestResourceNamepre & pageName)
            ' When no resource has that name, _by keeps whatever it held before. For a new handler
            ' that is Nothing, and then GetResponseHeaders sets no status and no length.
            If stream IsNot Nothing Then
                _by = GetStreamAsByteArray(stream)
                _bytesDone = 0
            End If
        End Using

        ' Continue tells the runtime the response is ready for GetResponseHeaders. Returning True
        ' claims the request, even when no body was found.
        callback.Continue()
        Return True
    End Function

    Protected Overrides Sub GetResponseHeaders(ByVal response As CefResponse, ByRef responseLength As Long, ByRef redirectUrl As String)
        If _by IsNot Nothing Then
            response.Status = 200
            ' The mime type is chosen from the full request URL, query included, not from the
            ' stripped page name.
            response.MimeType = getMimeType(_request.Url)
            response.StatusText = "OK"

            _bytesDone = 0 'Reset bytes transmitted to zero... This function is apparently called before each read...
            responseLength = _by.Length
            redirectUrl = ""
        End If
    End Sub

    Protected Overrides Function ReadResponse(ByVal response As System.IO.Stream, ByVal bytesToRead As Integer, ByRef bytesRead As Integer, ByVal callback As CefCallback) As Boolean
        If _by Is Nothing Then Return False
        ' Clamps each chunk to what is left. Example: a 10000-byte body read 4096 bytes at a time
        ' is written as 4096, 4096 and then 1808 bytes.
        bytesToRead = Math.Min(bytesToRead, _by.Length - _bytesDone)
        response.Write(_by, _bytesDone, bytesToRead)
        _bytesDone += bytesToRead
        bytesRead = bytesToRead

        ' Once the last byte is out, the request and the body are released, so any later call
        ' returns False at the Nothing check.
        If _bytesDone = _by.Length Then
            _request.Dispose()
            _request = Nothing
            _by = Nothing
        End If
        Return True
    End Function

    ''' <summary>
    ''' Both cookie checks allow every cookie.
    ''' </summary>
    Protected Overrides Function CanGetCookie(ByVal cookie As CefCookie) As Boolean
        Return True
    End Function

    Protected Overrides Function CanSetCookie(ByVal cookie As CefCookie) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Cancel keeps the body. It is only released by a full read.
    ''' </summary>
    Protected Overrides Sub Cancel()
    End Sub
End Class

''' <summary>
''' Lets page script call the host. The URL carries a callback name, a command and a payload
''' separated by '|'. GetResponseHeaders runs the command and builds the JSON body, and ReadResponse
''' streams that body.
''' </summary>
Public Class CustomSchemeHandler_XHR
    Inherits CefResourceHandler

    Dim _request As CefRequest ' request
    Dim _incomingCustomRequest As Boolean = False
    Dim _completedCustomRequest As Boolean = False
    Dim _by() As Byte
    Dim _bytesDone As Integer = 0
    Dim _jss As New Script.Serialization.JavaScriptSerializer()
    Dim _cefBrowser As CefBrowser = Nothing

    Public Sub New()

    End Sub

    Public Sub setLastRequestBrowser(browser As CefBrowser)
        _cefBrowser = browser
    End Sub

    Protected Overrides Function ProcessRequest(ByVal request As CefRequest, ByVal callback As CefCallback) As Boolean
        _incomingCustomRequest = True
        _completedCustomRequest = False
        ' ProcessRequest only keeps the request. All parsing and the host call happen in
        ' GetResponseHeaders.
        _request = request
        callback.Continue()
        Return True
    End Function

    Protected Overrides Sub GetResponseHeaders(ByVal response As CefResponse, ByRef responseLength As Long, ByRef redirectUrl As String)
        response.Status = 200
        response.MimeType = "application/json"
        response.StatusText = "OK"
        _bytesDone = 0

        Dim url As String = HttpUtility.UrlDecode(_request.Url)
        Dim callbackName As String = ""
        Dim command As String = ""
        Dim payload As String = ""

        Dim format As Boolean = False

        Dim arr() As String

        arr = Split(url, "|")
        If arr(1) = "JSON" Then
            format = True
            callbackName = arr(2)
            command = arr(3)
            payload = arr(4)
        Else
            callbackName = arr(1)
            command = arr(2)
            payload = arr(3)
        End If

        Try
            If format = False Then
                Dim argsIn, argsOut As Dictionary(Of String, Object)
                ' A JSON object deserializes to Dictionary(Of String, Object). Any other JSON
                ' value makes the CType throw, which the Catch turns into a 500.
                argsIn = CType(_jss.DeserializeObject(payload), Dictionary(Of String, Object))
                argsOut = New Dictionary(Of String, Object)

                'Wapper to PlumCEFBrowser
                Dim cefctrl As PlumCEFBrowser
                ' The control is found through the browser that the factory recorded. callHost
                ' fills argsOut, and argsOut is serialized as the response body.
                cefctrl = getUserControlByBrowserID(_cefBrowser.Identifier)
                cefctrl.callHost(command, argsIn, argsOut)
                _by = System.Text.Encoding.UTF8.GetBytes(_jss.Serialize(argsOut))
                responseLength = _by.Length
                redirectUrl = ""
            Else
                Dim cefctrl As PlumCEFBrowser
                cefctrl = getUserControlByBrowserID(_cefBrowser.Identifier)
                Dim output As String = ""
                ' In JSON mode the raw payload text goes to the host, and the host's output string
                ' becomes the body byte for byte.
                cefctrl.callHostJSON(command, arr(4), output)
                _by = System.Text.Encoding.UTF8.GetBytes(output)
                responseLength = _by.Length
                redirectUrl = ""
            End If

        Catch ex As Exception
            ' On failure no body is built, so _by stays Nothing and ReadResponse writes nothing.
            response.Status = 500
            response.StatusText = "Internal Server Error"
            Return
        End Try

        If _by IsNot Nothing Then
            _bytesDone = 0 'Reset bytes transmitted to zero... This function is apparently called before each read...
            responseLength = _by.Length
            redirectUrl = ""
        End If
    End Sub

    Protected Overrides Function ReadResponse(ByVal response As System.IO.Stream, ByVal bytesToRead As Integer, ByRef bytesRead As Integer, ByVal callback As CefCallback) As Boolean
        If _incomingCustomRequest = True Then
            If _by IsNot Nothing Then
                bytesToRead = Math.Min(bytesToRead, _by.Length - _bytesDone)
                response.Write(_by, _bytesDone, bytesToRead)
                _bytesDone += bytesToRead
                bytesRead = bytesToRead
            End If
        End If
        ' Ends the response by returning False once nothing is written. Example: a 50-byte body
        ' read in 4096-byte chunks writes 50 bytes and returns True, and the next call computes 0
        ' bytes and returns False.
        Return bytesRead > 0
    End Function

    Protected Overrides Function CanGetCookie(ByVal cookie As CefCookie) As Boolean
        Return True
    End Function

    Protected Overrides Function CanSetCookie(ByVal cookie As CefCookie) As Boolean
        Return True
    End Function

    Protected Overrides Sub Cancel()
    End Sub
End Class
