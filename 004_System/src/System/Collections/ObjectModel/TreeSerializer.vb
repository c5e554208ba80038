' Writes a KeyedTree to a binary stream as a header, the key comparer's type name, the tree's
' property bag, then each root node with its subtree depth first. Callers supply three delegates
' that turn keys, node values and property values into bytes, and SerializeValue calls them only
' when it can't write a value directly. Two per-instance dictionaries give already-written type
' names, objects and value types an index, so repeats are written as short references. Both are
' cleared at the start of each Serialize call, so an instance handles one serialization at a time.
Imports System.IO
Imports System.Runtime.CompilerServices

Namespace System.Collections.ObjectModel
    Public Class TreeSerializer(Of TKeyType, TNodeType)
        ''' <summary>
        ''' 32-byte signature built from two fixed GUIDs, written raw at the start of each stream.
        ''' </summary>
        Private ReadOnly SerializationMagicIdentity() As Byte = New Guid("ef9e993e-cd51-47e3-9ef5-d3b8665aa81d").ToByteArray.Concat(New Guid("d31a398c-973d-4cd3-90e5-2dc8d9ce2708").ToByteArray).ToArray
        Public Delegate Function D_NodeKeySerializer(ByVal key As TKeyType) As Byte()
        Public Delegate Function D_NodePropertyValueSerializer(ByVal node As KeyedTreeNode(Of TKeyType, TNodeType), ByVal propName As String, ByVal value As Object) As Byte()
        Public Delegate Function D_NodeValueSerializer(ByVal node As KeyedTreeNode(Of TKeyType, TNodeType)) As Byte()
        ''' <summary>
        ''' Stored as given. Each delegate runs only when a value reaches the SerializedValueType or
        ''' SerializedObject branch.
        ''' </summary>
        Private nodeValueSerializer As D_NodeValueSerializer, propSerializer As D_NodePropertyValueSerializer, keySerializer As D_NodeKeySerializer

        Public Sub New(ByVal nodeKeySerializer As D_NodeKeySerializer, ByVal nodeValueSerializer As D_NodeValueSerializer, ByVal propertyValueSerializer As D_NodePropertyValueSerializer)
            keySerializer = nodeKeySerializer
            Me.nodeValueSerializer = nodeValueSerializer
            propSerializer = propertyValueSerializer
        End Sub

        Public Function Serialize(ByVal tree As KeyedTree(Of TKeyType, TNodeType)) As IO.MemoryStream
            ' Passes Nothing to the ByRef ID and time stamp, so the generated values are
            ' discarded.
            Return Serialize(tree, Nothing, Nothing)
        End Function

        Public Function Serialize(ByVal tree As KeyedTree(Of TKeyType, TNodeType), ByRef serializationID As Guid, ByRef timeStamp As Date) As IO.MemoryStream
            Dim toReturn As New IO.MemoryStream
            Dim vals As (Guid, Date) = Serialize(tree, toReturn)
            serializationID = vals.Item1
            timeStamp = vals.Item2
            ' Rewinds the stream so the caller can read it from the first byte.
            toReturn.Position = 0
            Return toReturn
        End Function

        ''' <summary>
        ''' Type-name strings and objects share one numbering: each new entry gets index refs.Count.
        ''' Example: a first Int32 adds its type name as 0. A first string adds String's name as 1
        ''' and the string as 2, and a later equal string writes ObjRef 2. vals numbers Guids and
        ''' non-primitive value types the same way.
        ''' </summary>
        Private refs As New Dictionary(Of Object, Integer)
        Private vals As New Dictionary(Of ValueType, Integer)

        Public Function Serialize(ByVal tree As KeyedTree(Of TKeyType, TNodeType), ByVal toStream As IO.Stream) As (ID As Guid, TimeStamp As Date)
            ' Indexes only point into the current stream, so entries from a previous call must not
            ' survive.
            refs.Clear()
            vals.Clear()
            'Magic identity (bytes)
            'GUID (val)
            'Time Stamp (val)
            'Key Type Assembly-qualified name (val)
            'Node Value Type Assembly-qualified name (val)

            'Key Comparer Type:  Assembly-qualified name
            'Tree Properties:  Dictionary(Of String, Object)
            'Root Nodes Enumeration
            '     Node:  KeyedTreeNode()
            Dim bw As New BinaryWriter(toStream, System.Text.Encoding.UTF8)
            ' A reader must consume the sections in this order: header, comparer, tree properties,
            ' nodes.
            Dim selfStamp As (ID As Guid, TimeStamp As Date) = SerializeHeader(tree, bw)
            SerializeTreeComparer(tree, bw)
            ' Tree-level properties have no owning node, so the property serializer receives
            ' Nothing as its node.
            SerializeNodeProps(Nothing, tree.PropertyCollection, bw)
            SerializeTreeNodes(tree, bw)
            Return selfStamp
        End Function


        Private Sub SerializeTreeNodes(ByVal tree As KeyedTree(Of TKeyType, TNodeType), ByVal bw As IO.BinaryWriter)
            ' Writes tree.Count before the root nodes. Each node then writes its own child count.
            bw.Write(tree.Count)
            For Each node In tree.RootNodes
                SerializeNode(NodeTypeMarker.Root, node, bw)
            Next
        End Sub

        ''' <summary>
        ''' An empty string marks a missing comparer. Otherwise only the comparer's type name is
        ''' stored, not its state, and a type without a parameterless constructor is rejected with
        ''' ArgumentException.
        ''' </summary>
        Private Sub SerializeTreeComparer(ByVal tree As KeyedTree(Of TKeyType, TNodeType), ByVal bw As BinaryWriter)
            If tree.KeyComparer Is Nothing Then
                bw.Write("")
            Else
                Dim pt As Type = tree.KeyComparer.GetType
                If Not pt.GetConstructors.Any(Function(__) __.GetParameters.Length = 0) Then Throw New ArgumentException("Cannot serialize this tree.  It must use an EqualityComparer with a parameterless constructor.", "tree")
                bw.Write(tree.KeyComparer.GetType.AssemblyQualifiedName)
            End If
        End Sub

        Private Sub SerializeNodeProps(ByVal node As KeyedTreeNode(Of TKeyType, TNodeType), ByVal props As Dictionary(Of String, Object), ByVal bw As BinaryWriter)
            bw.Write(props.Count)
            For Each prop In props
                SerializeProp(node, prop.Key, prop.Value, bw)
            Next

        End Sub

        Private Function SerializeHeader(ByVal tree As KeyedTree(Of TKeyType, TNodeType), ByVal bw As BinaryWriter) As (ID As Guid, TimeStamp As Date)
            ' Write(Byte()) adds no length prefix, so the magic and the 16-byte GUID are delimited
            ' only by their fixed sizes.
            bw.Write(SerializationMagicIdentity)

            ' The time stamp is local Now, stored as Ticks only, so its DateTimeKind is not
            ' written.
            Dim ID As (Guid, Date) = (Guid.NewGuid, Now)    'Self-identification for tracking.
            bw.Write(ID.Item1.ToByteArray)  'GUID
            bw.Write(ID.Item2.Ticks)    'Date

            bw.Write(GetType(TKeyType).AgnosticAssemblyQualifiedName)   'Key Type
            bw.Write(GetType(TNodeType).AgnosticAssemblyQualifiedName)  'Values Type
            Return ID
        End Function


        ''' <summary>
        ''' Per node, writes one marker byte (Root or Child), the key, the value, a property count
        ''' with the properties, then a child count and each child recursively. This gives
        ''' pre-order.
        ''' </summary>
        Private Function SerializeNode(ByVal nodeType As NodeTypeMarker, ByVal node As KeyedTreeNode(Of TKeyType, TNodeType), ByVal bw As BinaryWriter)   'As Object
            'Key/ID
            bw.Write(CSByte(nodeType))
            ' The lambda defers the key serializer until SerializeValue needs custom bytes.
            SerializeValue(node.ID, bw, Function() keySerializer.Invoke(node.ID))

            'Value:
            SerializeValue(node.Value, bw, Function() nodeValueSerializer.Invoke(node))


            'Properties
            bw.Write(node.PropertyCollection.Count)
            For Each prop In node.PropertyCollection
                SerializeProp(node, prop.Key, prop.Value, bw)
            Next

            'Serialize the node's children
            bw.Write(node.Count)
            For Each nodeChild In node
                SerializeNode(NodeTypeMarker.Child, nodeChild, bw)
            Next
        End Function

        Private Sub SerializeProp(ByVal node As KeyedTreeNode(Of TKeyType, TNodeType), ByVal name As String, ByVal value As Object, ByVal bw As BinaryWriter)
            bw.Write(name)
            SerializeValue(value, bw, Function() propSerializer.Invoke(node, name, value))
        End Sub

        ''' <summary>
        ''' Each non-null value is written as a type-name entry (a new name or an earlier index),
        ''' then a kind marker and its payload.
        ''' </summary>
        Private Sub SerializeValue(ByVal value As Object, ByVal bw As BinaryWriter, ByVal serializer As Func(Of Byte()))
            If value Is Nothing Then bw.Write(CSByte(ValueTypeMarker.Null)) : Exit Sub

            Dim typeName As String = value.GetType.AgnosticAssemblyQualifiedName
            If refs.ContainsKey(typeName) Then
                bw.Write(CSByte(ValueTypeMarker.TypeNameRef)) 'The previous table value index
                bw.Write(refs.Item(typeName))
            Else
                bw.Write(CSByte(ValueTypeMarker.TypeName)) 'This is the new reference
                bw.Write(typeName)
                ' Type names share refs with objects, so their indexes interleave.
                refs.Add(typeName, refs.Count)
            End If

            If TypeOf value Is DateTime Then
                ' Dates bypass the delegate and vals, so a repeated date is written out in full
                ' each time.
                bw.Write(CSByte(ValueTypeMarker.DateTime)) : bw.Write(CDate(value).Ticks) : Exit Sub   'Write as DateTime in a quicker manner
            ElseIf TypeOf value Is Guid Then    'The first condition matters because a Guid is a type of ValueType.
                ' vals compares by value equality, so equal Guids from different nodes share one
                ' entry, and the second occurrence writes GuidRef plus the index.
                If vals.ContainsKey(value) Then
                    bw.Write(CSByte(ValueTypeMarker.GuidRef)) 'Index pointer to a reused value
                    bw.Write(vals.Item(value))
                    Exit Sub
                Else
                    bw.Write(CSByte(ValueTypeMarker.Guid)) : bw.Write(CType(value, Guid).ToByteArray) 'Write as a guid in a quicker manner
                    vals.Add(value, vals.Count)
                    Exit Sub
                End If
            ElseIf TypeOf value Is ValueType AndAlso Not value.GetType.IsPrimitive Then
                If vals.ContainsKey(value) Then
                    bw.Write(CSByte(ValueTypeMarker.ValRef)) 'Index pointer to a reused value
                    bw.Write(vals.Item(value))
                    Exit Sub
                Else
                    ' The custom bytes get an Int32 length prefix, because Write(Byte()) stores
                    ' none.
                    bw.Write(CSByte(ValueTypeMarker.SerializedValueType)) : Dim val = serializer.Invoke : bw.Write(val.Length) : bw.Write(val) : vals.Add(value, vals.Count)   'Value Type
                    Exit Sub
                End If
            ElseIf TypeOf value Is ValueType AndAlso value.GetType.IsPrimitive Then
                ' Primitives carry their TypeCode so a reader knows what follows. They are never
                ' added to vals.
                bw.Write(CSByte(ValueTypeMarker.Primative)) : bw.Write(CInt(Type.GetTypeCode(value.GetType))) : bw.Write(value) 'Write as a primitive type in a quicker manner
                Exit Sub
            ElseIf TypeOf value Is Object Then
                ' refs uses the object's Equals and GetHashCode, so equal but distinct objects,
                ' such as equal strings, collapse into one reference.
                If refs.ContainsKey(value) Then
                    bw.Write(CSByte(ValueTypeMarker.ObjRef)) 'Index pointer to a reused object
                    bw.Write(refs.Item(value))

                    Exit Sub
                Else
                    ' Uses the same length-prefixed layout as value types, but numbers the object
                    ' in refs.
                    bw.Write(CSByte(ValueTypeMarker.SerializedObject)) : Dim val = serializer.Invoke() : bw.Write(val.Length) : bw.Write(val) : refs.Add(value, refs.Count) : Exit Sub
                End If
            Else        '<-- Guessing
                bw.Write(CSByte(ValueTypeMarker.Primative)) : bw.Write(CInt(Type.GetTypeCode(value.GetType))) : bw.Write(value) 'Write as a primitive type in a quicker manner
                Exit Sub
            End If
        End Sub
    End Class

End Namespace
