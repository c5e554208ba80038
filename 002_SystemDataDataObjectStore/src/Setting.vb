''' <summary>
''' Holds one named setting. The tuple conversions let callers write (name, value) or (name,
''' category, value) in place of a Setting. Each conversion records the value's assembly-qualified
''' type name, so a Nothing value leaves ValueType Nothing. The two-element form sets Category to an
''' empty string, while the three-element form uses the category it is given.
''' </summary>
Public Class Setting
    Public Property Name As String
    Public Property Category As String
    Public Property Description As String
    Public Property ValueType As String
    Public Property Value As Object

    Public Shared Widening Operator CType(ByVal var As (String, Object)) As Setting
        Dim s As New Setting
        s.Name = var.Item1
        s.Value = var.Item2
        s.Category = ""
        If var.Item2 IsNot Nothing Then s.ValueType = var.Item2.GetType.AssemblyQualifiedName
        Return s
    End Operator

    Public Shared Widening Operator CType(ByVal var As (String, String, Object)) As Setting
        Dim s As New Setting
        s.Name = var.Item1
        s.Category = var.Item2
        s.Value = var.Item3
        If var.Item3 IsNot Nothing Then s.ValueType = var.Item3.GetType.AssemblyQualifiedName
        Return s
    End Operator
End Class
