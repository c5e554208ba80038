' FZ: thaw from a stream (callers hand over the request body they read).
Partial Public Module FZ
    Public Function Thaw(data As IO.Stream) As Object
        Using ms As New IO.MemoryStream
            data.CopyTo(ms)
            Return Thaw(ms.ToArray)
        End Using
    End Function
End Module
