' FZ: freezes objects to bytes and thaws them back (binary serialisation, optionally deflated); types named in IgnoredTypeNames travel empty, a SecureString as its text.
Imports System.IO
Imports System.IO.Compression
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary

''' <summary>
''' Each Freeze and Thaw builds a new formatter through Formatter, so the shared IgnoredTypeNames
''' list is read at that call and the same surrogates apply in both directions.
''' </summary>
Public Module FZ
    ''' <summary>
    ''' Holds full type names compared with Type.FullName by exact, case-sensitive string match. A
    ''' listed type is written with no members and read back with every field at its default.
    ''' </summary>
    Public ReadOnly IgnoredTypeNames As New List(Of String)

    ''' <summary>
    ''' The layout is one flag byte (1 when deflated, 0 when not) followed by the formatter payload.
    ''' The returned stream is rewound to 0, so a reader starts at the flag, which is what Thaw
    ''' expects.
    ''' </summary>
    Public Function Freeze(value As Object, Optional compress As Boolean = False, Optional binder As SerializationBinder = Nothing) As MemoryStream
        Dim ms As New MemoryStream
        ms.WriteByte(If(compress, 1, 0))
        ' The DeflateStream is opened with leaveOpen True, so disposing it does not close ms,
        ' which is still rewound and returned.
        Dim target As Stream = If(compress, New DeflateStream(ms, CompressionMode.Compress, True), ms)
        Formatter(binder).Serialize(target, value)
        ' Deflate writes its final block only when disposed, so this must come before the rewind;
        ' without it a compressed payload would be cut short.
        If compress Then target.Dispose()
        ms.Position = 0
        Return ms
    End Function

    ''' <summary>
    ''' Thaw reverses Freeze. For example, {0, payload} is read as it stands and {1, payload} is
    ''' inflated first. The array must hold at least the flag byte; an empty one makes the
    ''' MemoryStream constructor throw.
    ''' </summary>
    Public Function Thaw(data As Byte()) As Object
        Using ms As New MemoryStream(data, 1, data.Length - 1)
            ' Only a flag of exactly 1 means compressed; any other first byte is read as
            ' uncompressed.
            If data(0) = 1 Then
                Using ds As New DeflateStream(ms, CompressionMode.Decompress)
                    Return Formatter(Nothing).Deserialize(ds)
                End Using
            End If
            Return Formatter(Nothing).Deserialize(ms)
        End Using
    End Function

    ''' <summary>
    ''' StreamingContextStates.All marks the context as any destination. A binder of Nothing leaves
    ''' type binding to the formatter's default.
    ''' </summary>
    Private Function Formatter(binder As SerializationBinder) As BinaryFormatter
        Return New BinaryFormatter(New IgnoredTypeSelector, New StreamingContext(StreamingContextStates.All)) With {.Binder = binder}
    End Function

    ''' <summary>
    ''' The selector is asked once per type. Ignored names are checked before SecureString, so a
    ''' SecureString whose name is listed travels empty.
    ''' </summary>
    Private Class IgnoredTypeSelector
        Inherits SurrogateSelector
        Public Overrides Function GetSurrogate(type As Type, context As StreamingContext, ByRef selector As ISurrogateSelector) As ISerializationSurrogate
            ' Setting selector to Me reports this selector as the one that supplied the surrogate.
            If IgnoredTypeNames.Contains(type.FullName) Then selector = Me : Return New EmptySurrogate
            If type Is GetType(Security.SecureString) Then selector = Me : Return New SecureStringSurrogate
            ' Any other type goes to the base selector, which has no surrogates registered here,
            ' so the type is serialised normally.
            Return MyBase.GetSurrogate(type, context, selector)
        End Function
    End Class

    ''' <summary>
    ''' GetObjectData adds nothing to the info. SetObjectData returns the uninitialised object the
    ''' formatter made, so its fields keep their default values.
    ''' </summary>
    Private Class EmptySurrogate
        Implements ISerializationSurrogate
        Public Sub GetObjectData(obj As Object, info As SerializationInfo, context As StreamingContext) Implements ISerializationSurrogate.GetObjectData
        End Sub
        Public Function SetObjectData(obj As Object, info As SerializationInfo, context As StreamingContext, selector As ISurrogateSelector) As Object Implements ISerializationSurrogate.SetObjectData
            Return obj
        End Function
    End Class

    ' A SecureString (not serialisable) travels as its text and arrives as a new SecureString.
    Private Class SecureStringSurrogate
        Implements ISerializationSurrogate
        Public Sub GetObjectData(obj As Object, info As SerializationInfo, context As StreamingContext) Implements ISerializationSurrogate.GetObjectData
            ' NetworkCredential turns the SecureString into its plain text. The text is stored
            ' under the single key "s", which SetObjectData reads back.
            info.AddValue("s", New Net.NetworkCredential("", CType(obj, Security.SecureString)).Password)
        End Sub
        Public Function SetObjectData(obj As Object, info As SerializationInfo, context As StreamingContext, selector As ISurrogateSelector) As Object Implements ISerializationSurrogate.SetObjectData
            ' A new SecureString is built from that text, not the original instance.
            Return New Net.NetworkCredential("", info.GetString("s")).SecurePassword
        End Function
    End Class
End Module
