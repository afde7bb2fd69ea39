Imports System.Reflection
Imports System.IO


Partial Public Class PlumCEFBrowser
    Implements IExtensionAPI

    Dim _dicPlugins As New Dictionary(Of String, IElectricPlumExtension)
    Dim _pluginSchemes As New Dictionary(Of String, CustomScheme)
    ''' <summary>
    ''' Scans the ext folder under the directory that the app is running from for .dll assemblies.  If those assemblies 
    ''' contain a class that implements IElectricPlumExtension, then it is instantiated and made available to handle
    ''' events.  This means that other tools can be crafted without compile-linking to the html/js host
    ''' or to other assemblies that host the rendering engine -- you only have to comile and compile link
    ''' against the Plugin.Interfaces assembly
    ''' </summary>
    Private Sub discoverPlugins()
        Dim extFolder As String = IO.Path.Combine(My.Application.Info.DirectoryPath, "ext")
        Dim pluginAssembly As Assembly = Nothing
        Dim currentPlg As IElectricPlumExtension = Nothing

        If My.Computer.FileSystem.DirectoryExists(extFolder) = True Then

            For Each plgin As String In My.Computer.FileSystem.GetFiles(extFolder, FileIO.SearchOption.SearchTopLevelOnly, "*.dll")
                'next if the plug in has Interop on it... 
                If plgin.ToLower.Contains(".interop.") Then
                    Continue For
                End If

                Try
                    pluginAssembly = Assembly.LoadFrom(plgin)
                    ' Loop through each type in the assembly
                    For Each pluginType As Type In pluginAssembly.GetTypes()
                        ' Only look at public types
                        If Not pluginType.IsPublic Then
                            Continue For
                        End If
                        ' Ignore abstract classes
                        If (pluginType.Attributes And TypeAttributes.Abstract) = TypeAttributes.Abstract Then
                            Continue For
                        End If
                        ' OK, looks like this class might possibly implement our plug-in interface
                        ' Lets check and see if the type implements the IElectricPlumExtension interface
                        Dim type As System.Type = pluginType.GetInterface("Electrichromium1916.IElectricPlumExtension", True)
                        If Not type Is Nothing Then
                            ' We found a non-abstract class that implements our plug-in interface!
                            ' Create an instance of the plug-in and associate it with the current browser window
                            currentPlg = DirectCast(pluginAssembly.CreateInstance(pluginType.FullName), IElectricPlumExtension)
                            Dim dicFunctionNames As List(Of String) = currentPlg.getFunctionNames
                            currentPlg.init(Me)
                            _dicPlugins.Add(plgin & "^" & pluginType.FullName, currentPlg)
                        End If
                    Next
                Catch ex As Exception
                End Try
            Next
        End If
    End Sub

    ''' <summary>
    ''' The plug-in whose objectName begins the method, as in "objectName.functionName", or Nothing.
    ''' </summary>
    Private Function getPluginForMethod(ByVal method As String) As IElectricPlumExtension
        For Each plg As IElectricPlumExtension In _dicPlugins.Values
            If method.StartsWith(plg.objectName & ".") Then Return plg
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' A request on a plug-in's custom scheme goes to the plug-ins that declared the scheme.
    ''' </summary>
    Public Sub processCustomSchemeRequest(ByVal scheme As String, ByVal uri As String, ByVal postData As Dictionary(Of String, Object), ByRef responseMimeType As String, ByRef response As String)
        If Not _pluginSchemes.ContainsKey(scheme) Then Return
        For Each plg As IElectricPlumExtension In _dicPlugins.Values
            If plg.getCustomSchemes().Exists(Function(cs) cs.uriPrefix = scheme) Then plg.processCustomSchemeRequest(uri, postData, responseMimeType, response)
        Next
    End Sub

    Private Sub closeDownPlugins()
        For Each plg As IElectricPlumExtension In _dicPlugins.Values
            plg.closeDown()
        Next
        _dicPlugins.Clear()
    End Sub

End Class
