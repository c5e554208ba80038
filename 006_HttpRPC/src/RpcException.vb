' RpcException: an error kept by HttpRpc's exception list, with the method it came from.
Public Class RpcException
    Inherits Exception
    Public ReadOnly Property MethodName As String
    Public Sub New(message As String, innerException As Exception, Optional methodName As String = Nothing)
        MyBase.New(message, innerException)
        Me.MethodName = methodName
    End Sub
End Class
