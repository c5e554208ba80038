''' <summary>
''' Holds conversion functions keyed by member name. Each function is wrapped to accept an Object
''' and cast it to String or Byte() before calling the supplied function.
''' </summary>
Public Class DataObjectDeserializationOptions
  Friend ReadOnly Deserializers As Dictionary(Of String, Func(Of Object, Object))
  Public Sub New()
    Deserializers = New Dictionary(Of String, Func(Of Object, Object))
  End Sub

  Public Sub AddDeserializer(Of ValueType)(memberName As String, deserializer As Func(Of String, ValueType))
    ' Adding again under the same name replaces the earlier function.
    Deserializers(memberName) = Function(o As Object) deserializer(CStr(o))
  End Sub
  Public Sub AddDeserializer(Of ValueType)(memberName As String, deserializer As Func(Of Byte(), ValueType))
    Deserializers(memberName) = Function(o As Object) deserializer(CType(o, Byte()))
  End Sub
  Public Sub RemoveDeserializer(memberName As String)
    Deserializers.Remove(memberName)
  End Sub
End Class
