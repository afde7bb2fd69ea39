Imports System
Imports System.Collections.Generic
Imports ElectricPlum.CEFWrapper

''' <summary>
''' Implemented by the control given to PlumCEFAppHandler, which forwards these three calls to
''' it.
''' </summary>
Public Interface ICefAppHandler

    ''' <summary>
    ''' Return the handler for resource bundle events. If
    ''' CefSettings.pack_loading_disabled is true (1) a handler must be
    ''' returned. If no handler is returned resources will be loaded from pack
    ''' files. This method is called by the CefAppHandler.GetResourceBundleHandler method on
    ''' any thread.
    ''' </summary>
    ''' <returns>CefResourceBundleHandler</returns>
    Function GetResourceBundleHandler() As CefResourceBundleHandler

    ''' <summary>
    ''' Called before WebKit is initialized.
    ''' </summary>
    ''' <param name="registrar"></param>
    Sub OnRegisterCustomSchemes(ByVal registrar As CefSchemeRegistrar)

    ''' <summary>
    ''' Provides an opportunity to view and/or modify command-line arguments before processing by CEF and Chromium.
    ''' The <paramref name="processType"/> value will be NULL for the browser process. 
    ''' Do not keep a reference to the CefCommandLine object passed to this method. 
    ''' </summary>
    ''' <param name="processType">The process type</param>
    ''' <param name="commandLine">The command line</param>
    ''' <remarks></remarks>
    Sub OnBeforeCommandLineProcessing(ByVal processType As String, ByVal commandLine As CefCommandLine)
End Interface
''' <summary>
''' Browser-process callbacks, implemented by the host.
''' </summary>
Public Interface IBroserProcessHandler
    ''' <summary>
    ''' Called on the browser process UI thread immediately after the CEF context has been initialized. 
    ''' </summary>
    ''' <remarks></remarks>
    Sub OnContextInitialized()

    ''' <summary>
    ''' Called before a child process is launched. Will be called on the browser process UI thread when launching 
    ''' a render process and on the browser process IO thread when launching a GPU or plugin process. 
    ''' Provides an opportunity to modify the child process command line. Do not keep a reference to 
    ''' <paramref name="commandLine"/> outside of this method. 
    ''' </summary>
    ''' <param name="commandLine"></param>
    ''' <remarks></remarks>
    Sub OnBeforeChildProcessLaunch(ByVal commandLine As CefCommandLine)

    ''' <summary>
    ''' Called on the browser process IO thread after the main thread has been 
    ''' created for a new render process. Provides an opportunity to specify extra 
    ''' information that will be passed to CefRenderProcessHandler::OnRenderThreadCreated() 
    ''' in the render process. Do not keep a reference to extra_info outside of this method. 
    ''' </summary>
    ''' <param name="extraInfo"></param>
    ''' <remarks></remarks>
    Sub OnRenderProcessThreadCreated(ByVal extraInfo As CefListValue)

    ''' <summary>
    ''' Raised before the runtime starts and before a browser is created, so the host can set them.
    ''' </summary>
    Event GetRuntimeSettings As GetRuntimeSettingsEventHandler
    Event GetBrowserSettings As GetBrowserSettingsEventHandler
End Interface
''' <summary>
''' argsOut in callHost is passed by value, so results can come back only by adding to the
''' caller's dictionary. In callHostJSON the output string is ByRef and is replaced.
''' </summary>
Public Interface ICallHostCode
    Sub callHost(ByVal method As String, ByVal argsIn As Dictionary(Of String, Object), ByVal argsOut As Dictionary(Of String, Object))
    Sub callHostJSON(ByVal method As String, ByVal argsIn As String, ByRef argsOut As String)

End Interface

''' <summary>
''' Unlike CefRenderProcessHandler.OnBeforeNavigation, this has no navigation type parameter.
''' </summary>
Friend Interface IBeforeNavigateMessage
    Function OnBeforeNavigation(browser As CefBrowser, frame As CefFrame, ByVal request As CefRequest, ByVal isRedirect As Boolean) As Boolean
End Interface
