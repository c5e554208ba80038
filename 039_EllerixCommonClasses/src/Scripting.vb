' Scripting.OneOffEventScript: one event script taken from the script engine (PowershellScriptExcecutor.ScriptExecutor.Script).
Imports PowershellScriptExcecutor

Namespace Scripting
    Public Class OneOffEventScript
        Private ReadOnly _event As ScriptEvent
        Public Sub New(scriptEvent As ScriptEvent)
            _event = scriptEvent
        End Sub
        ''' <summary>
        ''' Converting Nothing yields Nothing rather than a wrapper, so a missing event can still be
        ''' tested with Is Nothing.
        ''' </summary>
        Public Shared Widening Operator CType(scriptEvent As ScriptEvent) As OneOffEventScript
            Return If(scriptEvent Is Nothing, Nothing, New OneOffEventScript(scriptEvent))
        End Operator
        Public ReadOnly Property EventEnabled As Boolean
            Get
                ' An unset value on the underlying event counts as disabled.
                Return _event.EventEnabled.GetValueOrDefault
            End Get
        End Property
        Public ReadOnly Property AppVariables As ScriptVariableCollection
            Get
                Return _event.AppVariables
            End Get
        End Property
        Public Sub Run()
            _event.Run()
        End Sub
    End Class
End Namespace
