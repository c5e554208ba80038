Imports System.Reflection

' Calls a form's own handlers and reads its controls, as the program's events would.
Module Reflect
    Function Field(Of T)(owner As Object, name As String) As T
        Return CType(owner.GetType().GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(owner), T)
    End Function

    Function Invoke(owner As Object, name As String, ParamArray args() As Object) As Object
        Return owner.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(owner, args)
    End Function
End Module
