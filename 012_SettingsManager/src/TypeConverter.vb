''' <summary>
''' Wraps a pair of delegates that map a T to a value the registry can store and back, checking only
''' the outgoing value. Two converters count as equal when they target the same T, whatever their
''' delegates, so hash-based collections treat them as one.
''' </summary>
Public Class TypeConverter(Of T)

    Enum IntrinsicTypes
        [Integer]
        [Long]
        [String]
        Binary
        StringArray
    End Enum

    Sub New(ConvertToIntrinsic As Func(Of T, Object), ConvertFromIntrinsic As Func(Of Object, T))
        Me.ConvertToIntrinsic = ConvertToIntrinsic
        Me.ConvertFromIntrinsic = ConvertFromIntrinsic
    End Sub

    Public Overrides Function Equals(obj As Object) As Boolean
        If obj Is Nothing Then Return False
        If Not obj.GetType.Name.StartsWith(NameOf(TypeConverter(Of Object))) Then Return False
        Return obj.GetType.GenericTypeArguments.FirstOrDefault?.FullName = GetType(T).FullName
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return GetType(T).FullName.GetHashCode
    End Function

    Public ConvertToIntrinsic As Func(Of T, Object)
    Public Function ConvertTo(value As T) As Object
        Dim RegValue = ConvertToIntrinsic.Invoke(value)
        ' Rejects any result that Properties.IsIntrinsicType does not accept, e.g. a Date returned
        ' unconverted.
        If Not Properties.IsIntrinsicType(RegValue) Then Throw New InvalidCastException("The converted value returned by ConvertToIntrinsic is not one of the intrinsic values: Int32, Int64, String, Byte(), String().")
        Return RegValue
    End Function

    Public ConvertFromIntrinsic As Func(Of Object, T)
    Public Function ConvertFrom(value As Object) As T
        ' The delegate receives the stored value without any check.
        Return ConvertFromIntrinsic.Invoke(value)
    End Function

End Class
