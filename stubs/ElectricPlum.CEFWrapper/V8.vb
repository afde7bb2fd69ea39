' Plain stand-in for ElectricPlum.CEFWrapper (see Types.vb): a frame's script context. Scripts run
' in Jint with the global object as window and no DOM.
Imports Jint
Imports Jint.Native

Public Class CefV8Context
    Friend ReadOnly Engine As New Engine()
    Private Shared ReadOnly _entered As New Stack(Of CefV8Context)

    Friend Sub New()
        Engine.SetValue("window", Engine.Global)
    End Sub

    Friend Sub Run(code As String)
        Try
            Engine.Execute(code)
        Catch ex As Exception
        End Try
    End Sub

    Public Function Enter() As Boolean
        _entered.Push(Me)
        Return True
    End Function

    ''' <summary>
    ''' Exit returns True even when no context was entered, and it pops whichever context is on top
    ''' rather than checking that it is this one; in CEF, Exit returns false when the scope is not
    ''' exited successfully.
    ''' </summary>
    Public Function [Exit]() As Boolean
        If _entered.Count > 0 Then _entered.Pop()
        Return True
    End Function

    Public Function GetGlobal() As CefV8Value
        Return New CefV8Value(Engine, Engine.Global)
    End Function

    ''' <summary>The context that values are made in: the one entered last.</summary>
    Friend Shared ReadOnly Property Current As CefV8Context
        Get
            Return If(_entered.Count > 0, _entered.Peek(), Nothing)
        End Get
    End Property
End Class

Public Class CefV8Value
    Private ReadOnly _engine As Engine
    Friend ReadOnly Value As JsValue

    Friend Sub New(engine As Engine, value As JsValue)
        _engine = engine
        Me.Value = value
    End Sub

    Public Shared Function CreateObject() As CefV8Value
        Dim e As Engine = CefV8Context.Current.Engine
        Return New CefV8Value(e, New JsObject(e))
    End Function

    Public Shared Function CreateString(value As String) As CefV8Value
        Return New CefV8Value(CefV8Context.Current.Engine, New JsString(value))
    End Function

    ''' <summary>A function that hands its calls to the handler, as JavaScript's bound native functions do.</summary>
    Public Shared Function CreateFunction(name As String, handler As CefV8Handler) As CefV8Value
        Dim e As Engine = CefV8Context.Current.Engine
        Dim f As New Jint.Runtime.Interop.ClrFunction(e, name,
            Function(thisObj As JsValue, args As JsValue()) As JsValue
                Dim ret As CefV8Value = Nothing
                Dim exception As String = ""
                handler.Execute(name, New CefV8Value(e, thisObj), System.Array.ConvertAll(args, Function(a) New CefV8Value(e, a)), ret, exception)
                If exception <> "" Then Throw New Jint.Runtime.JavaScriptException(exception)
                Return If(ret Is Nothing, JsValue.Undefined, ret.Value)
            End Function)
        Return New CefV8Value(e, f)
    End Function

    Public Function GetValue(key As String) As CefV8Value
        Return New CefV8Value(_engine, Value.AsObject().Get(key))
    End Function

    Public Function SetValue(key As String, v As CefV8Value) As Boolean
        Return Value.AsObject().Set(key, v.Value)
    End Function

    Public Function GetStringValue() As String
        Return If(Value.IsString(), Value.AsString(), "")
    End Function
End Class
