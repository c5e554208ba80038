' TypelessObject: the views of a proxy reply the wizards read: an enum value by name, and a returned error as an exception to throw or show.
Partial Public Class TypelessObject
    Public Function ToEnumType() As EnumType
        Return DirectCast(Me, EnumType)
    End Function

    Public Function ToSimplifiedException() As SimplifiedException
        If TypeOf Me Is TypelessException Then Return DirectCast(Me, TypelessException).Exception
        If TypeOf Value Is Exception Then Return SimplifiedException.CreateFromException(DirectCast(Value, Exception))
        Return New SimplifiedException(ToString)
    End Function
End Class

Partial Public Class EnumType
    Public ReadOnly Property EnumName As String
        Get
            Return ToString()
        End Get
    End Property
End Class
