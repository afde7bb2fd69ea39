' Declares a browser's lifetime callbacks: creation, popups, modal runs, closing and
' developer-tools notices. OnBeforePopup returns a client and a script-access flag through ByRef.
' With no access modifier, the interface is Friend.
Imports E = ElectricPlum.CEFWrapper


Interface ILifeSpanHandler
    Sub OnBeforeClose(browser As E.CefBrowser)
    Function DoClose(browser As E.CefBrowser) As Boolean
    Sub OnAfterCreated(browser As E.CefBrowser)
    Function OnBeforePopup(browser As E.CefBrowser, frame As E.CefFrame, targetUrl As String, targetFrameName As String, _
        popupFeatures As E.CefPopupFeatures, windowInfo As E.CefWindowInfo, ByRef client As E.CefClient, settings As E.CefBrowserSettings, ByRef noJavascriptAccess As Boolean) As Boolean
    Function RunModal(browser As E.CefBrowser) As Boolean
    Sub devToolsShown()
    Sub devToolsClosed()

End Interface
