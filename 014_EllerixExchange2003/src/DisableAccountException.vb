''' <summary>
''' Serializable exception type that carries only a message and an optional inner exception, with
''' the standard constructors, including the one used for deserialization.
''' </summary>
<Serializable()>
Public Class DisableAccountException
    Inherits Exception

    Public Sub New()
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(message As String, innerException As Exception)
        MyBase.New(message, innerException)
    End Sub

    Protected Sub New(info As Runtime.Serialization.SerializationInfo, context As Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub
End Class
