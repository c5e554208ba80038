Namespace System.Collections.ObjectModel
''' <summary>
''' Reads a tree back from a binary stream. The stream holds 32 identity bytes, a 16-byte tree ID,
''' an Int64 tick timestamp, the key and node value type names, the key comparer type name, the
''' tree's properties and then the root nodes depth-first. Keys, node values and properties are
''' decoded by the three delegates passed to the constructor. The refs and vals tables let later
''' records point back at earlier ones by index.
''' </summary>
Public Class TreeDeserializer(Of TKeyType, TNodeType)

    Public Delegate Function D_NodeKeyDeserializer(bytes() As Byte) As TKeyType
    Public Delegate Function D_NodeValueDeserializer(bytes() As Byte) As TNodeType
    Public Delegate Function D_PropertyDeserializer(valueType As Type, propName As String, bytes() As Byte) As Object

    ''' <summary>
    ''' Every stream must begin with these 32 bytes, which are two 16-byte GUID arrays joined. Each
    ''' reader method compares the first 32 bytes it reads against them and throws FormatException
    ''' on a mismatch.
    ''' </summary>
    Private ReadOnly SerializationMagicIdentity() As Byte = New Guid("EF9E993E-CD51-47E3-9EF5-D3B8665AA81D").ToByteArray().Concat(New Guid("D31A398C-973D-4CD3-90E5-2DC8D9CE2708").ToByteArray()).ToArray()

    Private nodeValueDeserializer As D_NodeValueDeserializer
    Private nodeKeyDeserializer As D_NodeKeyDeserializer
    Private propDeserializer As D_PropertyDeserializer

    ''' <summary>
    ''' Back-reference table shared by type names read with a TypeName marker and objects read with
    ''' SerializedObject. Each is added under the next free index, so TypeNameRef and ObjRef indices
    ''' count both kinds in read order. It is cleared at the start of each Deserialize or
    ''' DeserializeTreeProps call.
    ''' </summary>
    Private refs As New Dictionary(Of Integer, Object)
    ''' <summary>
    ''' Second back-reference table, filled by Guid and SerializedValueType records and read by
    ''' GuidRef and ValRef.
    ''' </summary>
    Private vals As New Dictionary(Of Integer, ValueType)
    ''' <summary>
    ''' Maps stored type names to resolved types. Unlike refs and vals it is never cleared, so
    ''' resolutions carry over between calls on the same instance.
    ''' </summary>
    Private typeCache As New Dictionary(Of String, Type)

    Public Sub New(nodeKeyDeserializer As D_NodeKeyDeserializer,
                   nodeValueDeserializer As D_NodeValueDeserializer,
                   nodePropertyDeserializer As D_PropertyDeserializer)
        Me.nodeKeyDeserializer = nodeKeyDeserializer
        Me.nodeValueDeserializer = nodeValueDeserializer
        Me.propDeserializer = nodePropertyDeserializer
    End Sub


    ''' <summary>
    ''' Peeks at the tree ID stored after the identity bytes and, on success, puts the stream
    ''' position back. With fewer than 48 bytes left (32 identity + 16 ID) it returns Nothing, which
    ''' for a Guid is Guid.Empty.
    ''' </summary>
    Public Function GetSerializationID(stream As IO.Stream) As Guid
        Dim originalPosition = stream.Position
        If ((stream.Length - originalPosition) < 48) Then
            Return Nothing
        Else
            Dim br As New IO.BinaryReader(stream)
            Dim ident = br.ReadBytes(32)
            If Not ident.SequenceEqual(SerializationMagicIdentity) Then
                Throw New FormatException("The stream provided does not appear to contain a serialized tree, or it's posistion is incorrect.")
            Else
                Dim treeID As New Guid(br.ReadBytes(16))
                ' Restoring the position lets a later Deserialize call start at the identity bytes
                ' again.
                stream.Position = originalPosition
                Return treeID
            End If
        End If


    End Function


    ''' <summary>
    ''' Peeks at the Int64 tick count stored at offset 48, after the identity and ID. That needs 8
    ''' more bytes than GetSerializationID, hence 56. With fewer it returns Nothing, which is the
    ''' default DateTime of zero ticks.
    ''' </summary>
    Public Function GetSerializationTimeStamp(stream As IO.Stream) As DateTime
        Dim originalPosition = stream.Position
        If ((stream.Length - originalPosition) < 56) Then
            Return Nothing
        Else
            Dim br As New IO.BinaryReader(stream)
            Dim ident = br.ReadBytes(32)
            If Not ident.SequenceEqual(SerializationMagicIdentity) Then
                Throw New FormatException("The stream provided does not appear to contain a serialized tree, or it's posistion is incorrect.")
            Else
                ' Skips the 16-byte tree ID.
                stream.Position += 16
                Dim timeStamp As New DateTime(br.ReadInt64())
                stream.Position = originalPosition
                Return timeStamp
            End If
        End If

    End Function

    ''' <summary>
    ''' Reads only the header and tree-level properties and stops before the node count, so no nodes
    ''' are read.
    ''' </summary>
    Public Function DeserializeTreeProps(stream As IO.Stream) As Dictionary(Of String, Object)
        refs.Clear() : vals.Clear()

        Dim props As New Dictionary(Of String, Object)
        Dim br As New IO.BinaryReader(stream)

        Dim ident = br.ReadBytes(32)
        If Not ident.SequenceEqual(SerializationMagicIdentity) Then
            Throw New FormatException("The stream provided does not appear to contain a serialized tree, or it's posistion is incorrect.")
        End If
        ' The ID and timestamp are read here only to move past them.
        Dim id = br.ReadBytes(16)
        Dim ts = br.ReadInt64()

        Dim keyTypeName = br.ReadString()
        ' Type.GetType returns Nothing for a name it can't resolve, so an unresolvable name also
        ' fails this check.
        If Type.GetType(keyTypeName) IsNot GetType(TKeyType) Then
            Throw New ArgumentException("The key type of the serialized data doesn't match the key type of the returned tree.")
        End If

        Dim nodeValueType = br.ReadString()
        If Type.GetType(nodeValueType) IsNot GetType(TNodeType) Then
            Throw New ArgumentException("The node value type of the serialized data doesn't match the node value type of the returned tree.")
        End If

        ' Read only to advance the reader to the property count.
        Dim keyComparerName = br.ReadString()
        Dim propCount = br.ReadInt32()
        For i = 1 To propCount
            DeserializeProp(props, br)
        Next

        Return props

    End Function

    ''' <summary>
    ''' Rebuilds the whole tree. The stream must be positioned at the identity bytes, where a
    ''' successful GetSerializationID or GetSerializationTimeStamp call leaves it.
    ''' </summary>
    Public Function Deserialize(stream As IO.Stream) As KeyedTree(Of TKeyType, TNodeType)
        refs.Clear() : vals.Clear()

        Dim br As New IO.BinaryReader(stream)
        Dim ident = br.ReadBytes(32)
        If Not ident.SequenceEqual(SerializationMagicIdentity) Then
            Throw New FormatException("The stream provided does not appear to contain a serialized tree, or it's posistion is incorrect.")
        End If
        Dim id = br.ReadBytes(16)
        Dim ts = br.ReadInt64()

        Dim keyTypeName = br.ReadString()
        If Type.GetType(keyTypeName) IsNot GetType(TKeyType) Then
            Throw New ArgumentException("The key type of the serialized data doesn't match the key type of the returned tree.")
        End If

        Dim nodeValueType = br.ReadString()
        If Type.GetType(nodeValueType) IsNot GetType(TNodeType) Then
            Throw New ArgumentException("The node value type of the serialized data doesn't match the node value type of the returned tree.")
        End If

        Dim tree As KeyedTree(Of TKeyType, TNodeType)

        Dim keyComparerName = br.ReadString()
        ' An empty comparer name means the tree is built with KeyedTree's parameterless
        ' constructor.
        If Not String.IsNullOrEmpty(keyComparerName) Then

            Dim keyComparerType = Type.GetType(keyComparerName)
            ' The comparer type is accepted only if KeyedTree has a one-parameter constructor
            ' whose parameter type the comparer type can be assigned to.
            If keyComparerType Is Nothing OrElse Not GetType(KeyedTree(Of TKeyType, TNodeType)).GetConstructors().Any(
                Function(ctor) ctor.GetParameters().Length = 1 AndAlso ctor.GetParameters()(0).ParameterType.IsAssignableFrom(keyComparerType)) Then
                Throw New ArgumentException("The key comparer type of the serialized data can't be used as the key comparer of the returned tree.")
            End If

            ' Activator.CreateInstance needs a public parameterless constructor on the comparer
            ' type.
            Dim keyComparer = Activator.CreateInstance(keyComparerType)
            tree = New KeyedTree(Of TKeyType, TNodeType)(keyComparer)
        Else
            tree = New KeyedTree(Of TKeyType, TNodeType)
        End If


        Dim propCount = br.ReadInt32()
        For i = 1 To propCount
            DeserializeProp(tree.PropertyCollection, br)
        Next

        ' Each root record carries its whole subtree, so after this loop the reader sits just past
        ' the last node.
        Dim nodeCount = br.ReadInt32()
        For i = 1 To nodeCount
            Dim node = DeserializeNode(Nothing, br)
            tree.AddRootNode(node)
        Next

        Return tree

    End Function

    ''' <summary>
    ''' A node record is a one-byte marker, the key, the value, an Int32 property count with the
    ''' properties, and an Int32 child count. Each child record follows in full before its next
    ''' sibling, so recursion depth equals tree depth.
    ''' </summary>
    Private Function DeserializeNode(parent As KeyedTreeNode(Of TKeyType, TNodeType), br As IO.BinaryReader) As KeyedTreeNode(Of TKeyType, TNodeType)

        Dim nodeType = CType(br.ReadSByte(), NodeTypeMarker)

        ' The lambdas drop the resolved type because the key and value delegates take only bytes.
        Dim key As Object = DeserializeValue(br, Function(type, bytes) DirectCast(Me.nodeKeyDeserializer(bytes), Object))
        Dim value As Object = DeserializeValue(br, Function(type, bytes) DirectCast(Me.nodeValueDeserializer(bytes), Object))
        Dim node = New KeyedTreeNode(Of TKeyType, TNodeType)(key, value)
        Dim propCount = br.ReadInt32()
        For i = 1 To propCount
            DeserializeProp(node.PropertyCollection, br)
        Next
        Dim childCount = br.ReadInt32()

        For i As Integer = 1 To childCount
            node.AddNode(DeserializeNode(node, br))
        Next
        Return node

    End Function

    ''' <summary>
    ''' Reads the type header that precedes every value: a one-byte marker, then a type name string
    ''' for TypeName or an Int32 index into refs for TypeNameRef. It returns the marker with the
    ''' resolved type, or Nothing for the Null marker.
    ''' </summary>
    Private Function DeserializeValueType(br As IO.BinaryReader) As (ValueType As ValueTypeMarker, Type As Type)
        Dim nodeType = CType(br.ReadSByte(), ValueTypeMarker)
        Dim typeName As String
        If nodeType = ValueTypeMarker.Null Then
            Return (nodeType, Nothing)
        End If
        If nodeType = ValueTypeMarker.TypeNameRef Then
            typeName = refs.Item(br.ReadInt32())
        ElseIf nodeType = ValueTypeMarker.TypeName Then
            typeName = br.ReadString()
            ' Registering the name lets a later TypeNameRef reuse it by index.
            refs.Add(refs.Count, typeName)
        End If
        If typeCache.ContainsKey(typeName) Then
            Return (nodeType, typeCache.Item(typeName))
        End If


        ' If Type.GetType fails, the name is split at the first comma into type and assembly name.
        ' For example, "Foo.Bar, MyLib" gives "Foo.Bar" and "MyLib". The code then looks for a
        ' loaded assembly whose full name begins with "MyLib," and only then tries to load it.
        Dim valueType As Type = Type.GetType(typeName)
        If valueType Is Nothing Then
            Dim typeParts = typeName.Split({","c}, 2)

            Dim assembly = AppDomain.CurrentDomain.GetAssemblies().FirstOrDefault(Function(asm) asm.FullName.StartsWith(typeParts(1).Trim + ","))
            If assembly Is Nothing Then
                Try
                    ' A load failure leaves assembly as Nothing, so valueType stays Nothing.
                    assembly = AppDomain.CurrentDomain.Load(typeParts(1).Trim)
                Catch ex As Exception
                    ' ignore this
                End Try
            End If
            valueType = assembly?.GetType(typeParts(0).Trim)
        End If

        ' Only resolved types are cached.
        If valueType IsNot Nothing Then
            typeCache.Add(typeName, valueType)
        End If

        Return (nodeType, typeCache.Item(typeName))

    End Function

    ''' <summary>
    ''' A property record is a name string followed by a value. A repeated name overwrites the
    ''' earlier entry in props.
    ''' </summary>
    Private Sub DeserializeProp(props As Dictionary(Of String, Object), br As IO.BinaryReader)
        Dim name As String = br.ReadString()
        ' The property delegate gets the resolved type and the property name along with the
        ' payload bytes.
        props(name) = DeserializeValue(br, Function(type, bytes) Me.propDeserializer(type, name, bytes))
    End Sub

    ''' <summary>
    ''' After the type header, a second one-byte marker picks the encoding of the value itself.
    ''' </summary>
    Private Function DeserializeValue(br As IO.BinaryReader, deserializer As Func(Of Type, Byte(), Object)) As Object
        Dim valueType = DeserializeValueType(br)
        If valueType.ValueType = ValueTypeMarker.Null Then
            Return Nothing
        End If

        Dim nodeType = CType(br.ReadSByte(), ValueTypeMarker)

        Dim value As Object
        Select Case nodeType
            Case ValueTypeMarker.Primative
                ' A primitive value is an Int32 TypeCode followed by the value in BinaryReader's
                ' own format. Primitives are never added to refs or vals.
                Dim primativeType = CType(br.ReadInt32, TypeCode)
                Select Case primativeType
                    Case TypeCode.Boolean
                        value = br.ReadBoolean
                    Case TypeCode.Byte
                        value = br.ReadByte
                    Case TypeCode.Char
                        value = br.ReadChar
                    Case TypeCode.DBNull
                        value = DBNull.Value
                    Case TypeCode.Decimal
                        value = br.ReadDecimal
                    Case TypeCode.Double
                        value = br.ReadDouble
                    Case TypeCode.Single
                        value = br.ReadSingle
                    Case TypeCode.UInt64
                        value = br.ReadUInt64
                    Case TypeCode.Int64
                        value = br.ReadInt64
                    Case TypeCode.UInt32
                        value = br.ReadUInt32
                    Case TypeCode.Int32
                        value = br.ReadInt32
                    Case TypeCode.UInt16
                        value = br.ReadUInt16
                    Case TypeCode.Int16
                        value = br.ReadInt16
                    Case TypeCode.SByte
                        value = br.ReadSByte
                End Select
                Return value
            Case ValueTypeMarker.DateTime
                ' Dates are stored as an Int64 tick count.
                value = New Date(br.ReadInt64())
            Case ValueTypeMarker.Guid
                value = New Guid(br.ReadBytes(16))
                ' Guid and SerializedValueType results share vals, so a GuidRef or ValRef index
                ' counts both in read order. For example, a Guid followed by a serialized value
                ' gets indices 0 and 1.
                vals.Add(vals.Count, value)
            Case ValueTypeMarker.GuidRef
                Dim id As Integer = br.ReadInt32()
                value = vals(id)
            Case ValueTypeMarker.Null
                value = Nothing
            Case ValueTypeMarker.ObjRef
                Dim id As Integer = br.ReadInt32()
                value = refs(id)
            Case ValueTypeMarker.SerializedValueType
                If valueType.Type IsNot Nothing Then
                    ' The payload is an Int32 byte length followed by that many bytes, which the
                    ' deserializer receives together with the type from the header.
                    value = deserializer(valueType.Type, br.ReadBytes(br.ReadInt32))
                    vals.Add(vals.Count, value)
                End If
            Case ValueTypeMarker.SerializedObject
                If valueType.Type IsNot Nothing Then
                    value = deserializer(valueType.Type, br.ReadBytes(br.ReadInt32))
                    ' Serialized objects share the refs index space with the type names registered
                    ' by DeserializeValueType.
                    refs.Add(refs.Count, value)
                End If
            Case ValueTypeMarker.ValRef
                Dim id As Integer = br.ReadInt32()
                value = vals(id)
        End Select
        Return value

    End Function

End Class
End Namespace
