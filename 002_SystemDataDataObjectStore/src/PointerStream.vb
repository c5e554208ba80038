' A fixed-size stream over pinned or unmanaged memory, through which DataObject reads and writes its byte buffers.
Imports System.Runtime.InteropServices

Friend Class PointerStream
    Inherits IO.UnmanagedMemoryStream

    Private Class Buffer
        Inherits SafeBuffer

        Public Sub New(pointer As IntPtr, length As Integer)
            MyBase.New(False)
            SetHandle(pointer)
            Initialize(CULng(length))
        End Sub

        Protected Overrides Function ReleaseHandle() As Boolean
            Return True
        End Function
    End Class

    Public Sub New(pointer As IntPtr, length As Integer, writable As Boolean)
        MyBase.New(New Buffer(pointer, length), 0, length, If(writable, IO.FileAccess.ReadWrite, IO.FileAccess.Read))
    End Sub
End Class
