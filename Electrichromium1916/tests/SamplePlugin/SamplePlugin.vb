Imports Electrichromium1916

''' <summary>A plug-in for the tests: it echoes, serves its scheme and tells stdout what it is told.</summary>
Public Class SamplePlugin
    Implements IElectricPlumExtension

    ''' <summary>
    ''' Set by init and used by DOMClick to run script in the browser, so init must run before any
    ''' DOMClick call.
    ''' </summary>
    Private _api As IExtensionAPI

    Public Sub init(api As IExtensionAPI) Implements IElectricPlumExtension.init
        _api = api
    End Sub

    Public ReadOnly Property objectName As String Implements IElectricPlumExtension.objectName
        Get
            Return "sample"
        End Get
    End Property

    Public Function getFunctionNames() As List(Of String) Implements IElectricPlumExtension.getFunctionNames
        Return New List(Of String) From {"echo"}
    End Function

    Public Function invoke(methodName As String, argsIn As Dictionary(Of String, Object)) As Dictionary(Of String, Object) Implements IElectricPlumExtension.invoke
        ' The reply keys the incoming text under the method's own name, so calling "echo" with
        ' text "hi" returns {"echo": "hi"}, which PluginHost reads as argsOut("echo"). An argsIn
        ' without a "text" entry throws KeyNotFoundException.
        Return New Dictionary(Of String, Object) From {{methodName, argsIn("text")}}
    End Function

    Public ReadOnly Property name As String Implements IElectricPlumExtension.name
        Get
            Return "Sample"
        End Get
    End Property

    Public ReadOnly Property description As String Implements IElectricPlumExtension.description
        Get
            Return "Test plug-in"
        End Get
    End Property

    Public Function getCustomSchemes() As List(Of CustomScheme) Implements IElectricPlumExtension.getCustomSchemes
        Return New List(Of CustomScheme) From {New CustomScheme With {.uriPrefix = "sample", .domain = ""}}
    End Function

    Public Sub processCustomSchemeRequest(uri As String, postData As Dictionary(Of String, Object), ByRef responseMimeType As String, ByRef response As String) Implements IElectricPlumExtension.processCustomSchemeRequest
        response = "<title>sample " & CStr(postData("q")) & "</title>"
    End Sub

    Public Sub DOMClick(url As String, id As String, name As String, elementHTML As String) Implements IElectricPlumExtension.DOMClick
        ' The id goes through stringify before it is spliced into the script, defining the global
        ' clicked that PluginHost reads back with executeJavaScriptWithResult.
        _api.executeJavaScript("var clicked = " & CStr(_api.stringify(id)) & ";")
    End Sub

    Public Sub closeDown() Implements IElectricPlumExtension.closeDown
        ' Printed so a test run shows on stdout that the host shut the plug-in down.
        Console.WriteLine("closed down")
    End Sub
End Class
