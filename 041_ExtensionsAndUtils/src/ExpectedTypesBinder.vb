' ExpectedTypesBinder: lets a BinaryFormatter or SoapFormatter build only the program's own types and plain framework data (values, enums, simple collections); any other type is refused.
Imports System.Runtime.Serialization

Public Class ExpectedTypesBinder
    Inherits SerializationBinder

    ' The framework types the program's files hold besides primitives and enums (generic ones by their definition):
    ' values, the collections (Object as an argument), the comparer of StringComparer.OrdinalIgnoreCase, a settings file's extra config streams.
    Private Shared ReadOnly FrameworkTypes As New HashSet(Of String) From {
        "System.Object", "System.String", "System.Decimal", "System.DateTime", "System.TimeSpan", "System.Guid", "System.Version",
        "System.Collections.ArrayList", "System.Collections.Hashtable", "System.Collections.Generic.List`1",
        "System.Collections.Generic.Dictionary`2", "System.Collections.Generic.KeyValuePair`2", "System.OrdinalComparer",
        "System.IO.MemoryStream"}

    Public Overrides Function BindToType(assemblyName As String, typeName As String) As Type
        Dim t As Type = Type.GetType(typeName & ", " & assemblyName, False)
        ' Returning Nothing would let the formatter bind the type itself, so a type not expected here throws.
        If t Is Nothing OrElse Not Expected(t) Then Throw New SerializationException("Type not expected here: " & typeName & ", " & assemblyName)
        Return t
    End Function

    Private Shared Function Expected(t As Type) As Boolean
        If t.HasElementType Then Return Expected(t.GetElementType())
        If t.IsGenericType AndAlso Not t.GetGenericArguments().All(AddressOf Expected) Then Return False
        ' Mono keeps mscorlib outside its GAC; the rest of the framework is in it.
        If Not t.Assembly.GlobalAssemblyCache AndAlso t.Assembly IsNot GetType(Object).Assembly Then Return True
        Return t.IsPrimitive OrElse t.IsEnum OrElse FrameworkTypes.Contains(If(t.IsGenericType, t.GetGenericTypeDefinition(), t).FullName)
    End Function
End Class
