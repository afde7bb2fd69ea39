' Declares the notices sent when a frame's V8 script context is created or released.
Imports E = ElectricPlum.CEFWrapper


Interface IV8ContextMessage
    Sub V8ContextCreated(browser As E.CefBrowser, frame As E.CefFrame, context As E.CefV8Context)
    Sub V8ContextReleased(browser As E.CefBrowser, frame As E.CefFrame, context As E.CefV8Context)
End Interface
