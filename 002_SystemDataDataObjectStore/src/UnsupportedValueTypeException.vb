''' <summary>
''' Exception for unsupported value types, with the three standard constructors.
''' </summary>
Public Class UnsupportedValueTypeException
  Inherits Exception
  Public Sub New()
    MyBase.New
  End Sub
  Public Sub New(Message As String)
    MyBase.New(Message)
  End Sub
  Public Sub New(Message As String, inner As Exception)
    MyBase.New(Message, inner)
  End Sub
End Class
