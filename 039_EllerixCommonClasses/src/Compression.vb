' Compression.SevenZipHelper: compresses/decompresses the suite's own settings and cache blobs (gzip; the data never leaves the suite).
Imports System.IO
Imports System.IO.Compression

Namespace Compression
    ''' <summary>
    ''' This is plain gzip, so Decompress accepts only gzip data.
    ''' </summary>
    Public NotInheritable Class SevenZipHelper
        Public Shared Function Compress(data As Byte()) As Byte()
            Using ms As New MemoryStream
                ' leaveOpen keeps ms usable after gz is disposed. Disposing gz flushes the last
                ' compressed block, so ToArray must come after this inner Using ends.
                Using gz As New GZipStream(ms, CompressionMode.Compress, True)
                    gz.Write(data, 0, data.Length)
                End Using
                Return ms.ToArray
            End Using
        End Function

        Public Shared Function Decompress(data As Byte()) As Byte()
            Using gz As New GZipStream(New MemoryStream(data), CompressionMode.Decompress), ms As New MemoryStream
                gz.CopyTo(ms)
                Return ms.ToArray
            End Using
        End Function

        ''' <summary>
        ''' Reads the source from its current position to the end without closing it, and returns a
        ''' new stream at position zero.
        ''' </summary>
        Public Shared Function Compress(data As Stream) As Stream
            Using ms As New MemoryStream
                data.CopyTo(ms)
                Return New MemoryStream(Compress(ms.ToArray))
            End Using
        End Function

        Public Shared Function Decompress(data As Stream) As Stream
            Using ms As New MemoryStream
                data.CopyTo(ms)
                Return New MemoryStream(Decompress(ms.ToArray))
            End Using
        End Function
    End Class
End Namespace
