Imports Fasterflect
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Net
Imports System.Security
Imports System.Data.SQLite

''' <summary>
''' Holds one object serialized into a flat binary layout: a one-byte member count, then for each
''' member a length-prefixed name and a 4-byte absolute offset, then the values those offsets point
''' to, each a type-code byte followed by its payload. FromObject builds the layout from an object
''' graph, the constructors read the header into _namePointers, the default Prop indexer reads or
''' rewrites single values by seeking to their offsets, and ToObject rebuilds a typed object from
''' every stored member.
''' </summary>
Public Class DataObject
    Implements IDisposable

    ''' <summary>
    ''' High bit of a value's type-code byte, OR'd with an element code to mark an array. For
    ''' example, an Int32 array is stored with the code ArrayType Or ValueTypes.Int32, and the
    ''' getter recovers the element code with And &amp;H7F.
    ''' </summary>
    Public Const ArrayType As Byte = &H80

    ''' <summary>
    ''' Backing stream for both reading and writing. Every stored offset is an absolute position in
    ''' it, so the layout must begin at position 0 of this stream.
    ''' </summary>
    Private _ms As Stream
    ''' <summary>
    ''' Pins the byte array given to the byte-array constructor so PointerStream can address its
    ''' memory; it is released in Dispose.
    ''' </summary>
    Private _gch As GCHandle
    Private disposedValue As Boolean
    ''' <summary>
    ''' Maps each member name read from the header to the absolute offset of its value's type-code
    ''' byte. Names are compared without case, so "Name" and "name" share one entry and one offset.
    ''' </summary>
    Private _namePointers As SortedDictionary(Of String, Integer)
    ''' <summary>
    ''' Counts header names that the constructors take as list indexes; the byte-array and SQLite
    ''' constructors test the whole name, the stream constructor tests the text after "#".
    ''' </summary>
    Private _listElementCount As Integer

    ''' <summary>
    ''' Reader and writer wrap the same _ms and therefore share one position; every read or write
    ''' first seeks to the offset it needs, and WriteHeaderPointer relies on a read leaving the
    ''' position where the next write must go.
    ''' </summary>
    Private _rdr As BinaryReader
    Private _wr As BinaryWriter

    ''' <summary>
    ''' When True, Dispose also disposes the SQLite blob stream, which closes the blob.
    ''' </summary>
    Private _disposeBlob As Boolean
    ''' <summary>
    ''' True for the byte-array and SQLite constructors. The setter then may not move a larger value
    ''' to the end of the stream, since such a stream cannot grow.
    ''' </summary>
    Private _isFixedSizeStream As Boolean
    ''' <summary>
    ''' Exact runtime types that CheckMemberSerialization accepts without a custom serializer.
    ''' Lookups are by exact Type, so a subclass of List(Of String) or an ArrayList is not accepted.
    ''' </summary>
    Private Shared _defaultTypes As New HashSet(Of Type)

    ''' <summary>
    ''' Remembers target types already found to be non-generic dictionaries, so ToObject can skip
    ''' the interface test for them next time.
    ''' </summary>
    Private Shared _dictTypes As New Collections.Concurrent.ConcurrentDictionary(Of Type, Boolean)
    ''' <summary>
    ''' Per dictionary type, the key type taken from its IDictionary`2 interface. This is a plain
    ''' Dictionary shared across threads, so every access in ToObject is inside SyncLock on it.
    ''' </summary>
    Private Shared _genericDictKeyTypes As New Dictionary(Of Type, Type)

    ''' <summary>
    ''' Scratch buffer for GetMemberName. ThreadStatic gives each thread its own copy, but a field
    ''' initializer would run on one thread only, which is why the method creates the buffer when it
    ''' finds Nothing.
    ''' </summary>
    <ThreadStatic>
    Private Shared __tmpName As StringBuilder
    ''' <summary>
    ''' Scratch buffer for GetMemberPath, created per thread on first use for the same reason as
    ''' __tmpName.
    ''' </summary>
    <ThreadStatic>
    Private Shared __tmpPath As StringBuilder

    ''' <summary>
    ''' Fills the set of default serializable types: scalars, their arrays, their nullables, their
    ''' List(Of T) forms, plus Version, StringBuilder and SecureString. A boxed Nullable value
    ''' reports its underlying type, so member values are matched against the scalar entries; the
    ''' nullable entries matter when a Type itself is looked up, as ToObject does with its target
    ''' type.
    ''' </summary>
    Shared Sub New()
        _defaultTypes = New HashSet(Of Type)
        _defaultTypes.Add(GetType(String))
        _defaultTypes.Add(GetType(Guid))
        _defaultTypes.Add(GetType(Boolean))
        _defaultTypes.Add(GetType(Byte))
        _defaultTypes.Add(GetType(SByte))
        _defaultTypes.Add(GetType(Int16))
        _defaultTypes.Add(GetType(UInt16))
        _defaultTypes.Add(GetType(Int32))
        _defaultTypes.Add(GetType(UInt32))
        _defaultTypes.Add(GetType(Int64))
        _defaultTypes.Add(GetType(UInt64))
        _defaultTypes.Add(GetType(Single))
        _defaultTypes.Add(GetType(Double))
        _defaultTypes.Add(GetType(Decimal))
        _defaultTypes.Add(GetType(Date))

        ' These array entries also make GraphValue treat a top-level array as an enumerable list
        ' and write it as "#n" members plus "!!ListCount!!".
        _defaultTypes.Add(GetType(String()))
        _defaultTypes.Add(GetType(Guid()))
        _defaultTypes.Add(GetType(Boolean()))
        _defaultTypes.Add(GetType(Byte()))
        _defaultTypes.Add(GetType(SByte()))
        _defaultTypes.Add(GetType(Int16()))
        _defaultTypes.Add(GetType(UInt16()))
        _defaultTypes.Add(GetType(Int32()))
        _defaultTypes.Add(GetType(UInt32()))
        _defaultTypes.Add(GetType(Int64()))
        _defaultTypes.Add(GetType(UInt64()))
        _defaultTypes.Add(GetType(Single()))
        _defaultTypes.Add(GetType(Double()))
        _defaultTypes.Add(GetType(Decimal()))
        _defaultTypes.Add(GetType(Date()))

        _defaultTypes.Add(GetType(Guid?))
        _defaultTypes.Add(GetType(Boolean?))
        _defaultTypes.Add(GetType(Byte?))
        _defaultTypes.Add(GetType(SByte?))
        _defaultTypes.Add(GetType(Int16?))
        _defaultTypes.Add(GetType(UInt16?))
        _defaultTypes.Add(GetType(Int32?))
        _defaultTypes.Add(GetType(UInt32?))
        _defaultTypes.Add(GetType(Int64?))
        _defaultTypes.Add(GetType(UInt64?))
        _defaultTypes.Add(GetType(Single?))
        _defaultTypes.Add(GetType(Double?))
        _defaultTypes.Add(GetType(Decimal?))
        _defaultTypes.Add(GetType(Date?))

        ' Lists are not matched by any case in SerializeValue; as members they are embedded as a
        ' nested DataObject blob, and as a top-level source they are enumerated into "#n" members.
        _defaultTypes.Add(GetType(List(Of String)))
        _defaultTypes.Add(GetType(List(Of Guid)))
        _defaultTypes.Add(GetType(List(Of Boolean)))
        _defaultTypes.Add(GetType(List(Of Byte)))
        _defaultTypes.Add(GetType(List(Of SByte)))
        _defaultTypes.Add(GetType(List(Of Int16)))
        _defaultTypes.Add(GetType(List(Of UInt16)))
        _defaultTypes.Add(GetType(List(Of Int32)))
        _defaultTypes.Add(GetType(List(Of UInt32)))
        _defaultTypes.Add(GetType(List(Of Int64)))
        _defaultTypes.Add(GetType(List(Of UInt64)))
        _defaultTypes.Add(GetType(List(Of Single)))
        _defaultTypes.Add(GetType(List(Of Double)))
        _defaultTypes.Add(GetType(List(Of Decimal)))
        _defaultTypes.Add(GetType(List(Of Date)))

        _defaultTypes.Add(GetType(Version))
        _defaultTypes.Add(GetType(StringBuilder))
        _defaultTypes.Add(GetType(System.Security.SecureString))

    End Sub

    ''' <summary>
    ''' Returns the first name segment of pointerName at or after the length of afterThisName. A
    ''' segment is the bracket content up to a "]" that ends the string or precedes a dot, the
    ''' digits after a "#", or plain text up to the next dot. Examples with an empty afterThisName:
    ''' "[key].z" gives "key", "#12.x" gives "12", "abc.d" gives "abc".
    ''' </summary>
    Private Function GetMemberName(pointerName As String, Optional afterThisName As String = "") As String
        ' The buffer is per thread and reused; setting Length to 0 clears earlier content before
        ' building this result.
        If __tmpName Is Nothing Then __tmpName = New StringBuilder(256)
        __tmpName.Length = 0

        Dim stPos As Integer = afterThisName.Length
        ' Skips one character when the character after the start offset is a dot. pointerName must
        ' be at least stPos + 2 characters long, otherwise this index throws
        ' IndexOutOfRangeException.
        If pointerName(stPos + 1) = "." Then
            stPos += 1
        End If

        If pointerName(stPos) = "[" Then
            ' If no qualifying "]" is found, this loop ends and, with no Return after it, the
            ' function returns Nothing.
            For k As Integer = stPos + 1 To pointerName.Length - 1
                ' A "]" ends the bracketed name only when it closes the whole string or is
                ' followed by a dot, so an inner "]" stays part of the key: "[a]b]" yields "a]b".
                If pointerName(k) = "]" AndAlso
                    ((k + 1) = pointerName.Length OrElse pointerName(k + 1) = ".") Then
                    Return __tmpName.ToString
                End If
                __tmpName.Append(pointerName(k))
            Next

        ElseIf pointerName(stPos) = "#" Then
            ' Collects only the digits after "#" and stops at the first non-digit, such as the dot
            ' before a child name.
            For i As Integer = stPos + 1 To pointerName.Length - 1
                If Char.IsNumber(pointerName(i)) Then
                    __tmpName.Append(pointerName(i))
                Else
                    Return __tmpName.ToString
                End If
            Next
            Return __tmpName.ToString
        Else
            ' A plain name runs to the next dot or to the end of the string.
            For i As Integer = stPos To pointerName.Length - 1
                If (pointerName(i) = ".") Then
                    Return __tmpName.ToString
                End If
                __tmpName.Append(pointerName(i))
            Next
            Return __tmpName.ToString
        End If
    End Function

    'Returns the "indexOrName" and the "fullPath" of the secondary item represented by the pointerName.  
    Private Function GetMemberPath(pointerName As String) As (indexOrName As String, memberPath As String, pathCount As Integer, isNearest As Boolean, isDictListPath As Boolean)
        ' Same per-thread lazy buffer pattern as GetMemberName; the result is copied out with
        ' ToString before any later call clears it.
        If __tmpPath Is Nothing Then __tmpPath = New StringBuilder(256)
        __tmpPath.Length = 0

        ' isBracketed tracks whether the right-to-left scan is inside a [...] group, isNameNumber
        ' whether a "#" has been passed in the current segment, and pathCount how many
        ' dot-separated segments lie to the right of the scan.
        Dim isBracketed As Boolean
        Dim isDictListPath As Boolean
        Dim isNameNumber As Boolean
        Dim pathNameStart As Integer = 0
        Dim pathCount As Integer = 0
        Dim isNearest As Boolean

        ' Scans right to left. Characters of the last segment are prepended into __tmpPath while
        ' pathCount is 0, and each unbracketed dot raises pathCount. Traces: "a.b.c" gives ("c",
        ' "a.b.", 3, False, False); "a.[k]" gives ("k", "a.", 2, True, False); "a.#3" gives ("3",
        ' "a.", 2, False, True); "[k]" gives ("k", ".", 1, True, False).
        For i As Integer = pointerName.Length - 1 To 0 Step -1
            If pointerName(i) = "]" Then
                'Make sure we're only peeling off the bottom-most "name" portion
                If Not isBracketed Then
                    ' The first "]" met from the right opens the bracketed last segment and is not
                    ' copied into the result.
                    isBracketed = True
                Else
                    'If the bracked items are included in the returned path, the add them in reverse order
                    If pathCount = 0 Then __tmpPath.Insert(0, pointerName(i))
                End If

            ElseIf pointerName(i) = "[" AndAlso isBracketed Then

                'If this is the lowest name item, then done looking.  Return "indexOrName", "fullPath", and "pathCount"
                If (i = 0) Then
                    ' A "[" at index 0 closes a bracketed name that starts the string; isNearest
                    ' marks that the last segment is a complete bracket group, either at the start
                    ' or right after a dot.
                    If pathCount = 0 Then
                        pathNameStart = 0
                        isNearest = True
                    End If
                    isBracketed = False

                    'See if the name/ptr is preceded by a "." separator.  If so, break out the bottom item name from the parent path
                ElseIf pointerName(i - 1) = "." Then
                    'Return "indexOrName", "fullPath", and "pathCount"
                    If pathCount = 0 Then
                        ' The dot before "[" marks where the parent path ends, so pathNameStart
                        ' points at that dot.
                        pathNameStart = i - 1
                        isNearest = True
                    End If
                    isBracketed = False

                Else
                    'If not the bottom most item, then return the entire actual path
                    If pathCount = 0 Then __tmpPath.Insert(0, pointerName(i))
                End If
            Else
                'Get characters while in a named dictionary item
                If (Not isNameNumber AndAlso Not isBracketed) AndAlso pointerName(i) = "#" Then
                    ' A "#" outside brackets marks the segment as a list index; isDictListPath is
                    ' recorded only while still in the last segment.
                    isNameNumber = True
                    'don't add this char, as it's not a fully bracketed item (well, it is, but in a weird way)
                    If pathCount = 0 Then isDictListPath = True
                ElseIf pointerName(i) = "." Then
                    ' Only the first dot met from the right sets pathNameStart, since pathCount is
                    ' 0 only until then.
                    If pathCount = 0 Then pathNameStart = i
                    If isBracketed Then
                        isBracketed = False
                    ElseIf isNameNumber Then
                        ' Clearing isNameNumber lets a "#" in a parent segment be recognised
                        ' again.
                        isNameNumber = False 're-set the # tracker
                        pathCount += 1
                    Else
                        pathCount += 1
                    End If
                Else
                    If pathCount = 0 Then __tmpPath.Insert(0, pointerName(i))
                End If
            End If
        Next

        ' Counts the last segment itself, so a name with n separating dots yields n + 1.
        pathCount += 1

        ' memberPath is the text before the last segment's separator plus a trailing dot; with no
        ' separator pathNameStart stays 0 and memberPath is just ".".
        Return (__tmpPath.ToString, pointerName.Substring(0, pathNameStart) & ".", pathCount, isNearest, isDictListPath)

    End Function

    ''' <summary>
    ''' Rebuilds an instance of ObjectType from every stored member. The target type is classified
    ''' first as a generic dictionary, a non-generic dictionary, a default-type array or a
    ''' default-type generic list; anything else is created with Fasterflect's CreateInstance and
    ''' filled by matching stored names to fields or properties without case.
    ''' DeserializationOptions.Deserializers, keyed by member name or array index, replace a stored
    ''' value with a callback's result.
    ''' </summary>
    Public Function ToObject(Of ObjectType)(Optional DeserializationOptions As DataObjectDeserializationOptions = Nothing) As ObjectType
        Dim TargetType As Type = GetType(ObjectType)
        Dim obj

        ' TargetDictType is the key type used to convert bracketed names into dictionary keys; for
        ' non-generic dictionaries it is String.
        Dim IsGenericDict As Boolean
        Dim TargetDictType As Type
        ' The lock is held only for the lookup, because the cache is a plain Dictionary shared by
        ' all threads.
        SyncLock _genericDictKeyTypes
            IsGenericDict = _genericDictKeyTypes.TryGetValue(TargetType, TargetDictType)
        End SyncLock
        Dim isNonGenericDictType As Boolean

        Dim isFixedTypeDictionary As Boolean
        Dim isArray As Boolean
        Dim isList As Boolean

        If IsGenericDict Then
            isFixedTypeDictionary = True
        Else
            ' A type counts as a keyed dictionary only if it implements both non-generic
            ' IDictionary, which the loop casts obj to, and IDictionary`2, whose first generic
            ' argument supplies the key type.
            If TargetType.InheritsOrImplements(GetType(IDictionary)) AndAlso
                TargetType.GetInterfaces().Any(Function(__) __.Name = "IDictionary`2") Then
                SyncLock _genericDictKeyTypes
                    ' Indexed assignment, so two threads caching the same type simply store the
                    ' same key type twice without throwing.
                    _genericDictKeyTypes(TargetType) = TargetType.GetInterface("IDictionary`2").GetGenericArguments(0)
                    TargetDictType = _genericDictKeyTypes(TargetType)
                End SyncLock
                isFixedTypeDictionary = True

            ElseIf _dictTypes.ContainsKey(TargetType) Then
                TargetDictType = GetType(String)
                isNonGenericDictType = True
            ElseIf TargetType.Implements(Of IDictionary)() Then
                isNonGenericDictType = True
                TargetDictType = GetType(String)
                _dictTypes.TryAdd(TargetType, True)
            ElseIf _defaultTypes.Contains(TargetType) AndAlso TargetType.Inherits(Of Array)() Then
                isArray = True
                If _namePointers.ContainsKey("!!ListCount!!") Then
                    ' The stored count comes back boxed and converts late-bound to the length; a
                    ' stored 3 creates a three-element array of the element type.
                    obj = Array.CreateInstance(TargetType.GetElementType, Me("!!ListCount!!"))
                End If
            ElseIf _defaultTypes.Contains(TargetType) AndAlso TargetType.InheritsOrImplements(Of IList)() AndAlso TargetType.IsGenericType Then
                isList = True
            End If

        End If
        ' Every case except a sized array gets a fresh instance here.
        If obj Is Nothing Then
            obj = TargetType.CreateInstance()
        End If

        ' _namePointers is sorted by name, not by index, so "#10" comes before "#2"; array items
        ' are placed by parsed index and list items are added after the loop in numeric order,
        ' which makes this order harmless.
        For Each kvp In _namePointers
            Dim member As MemberInfo
            Dim memberName As String

            ' Dictionary entries are stored as "[key]"; dropping the first and last characters
            ' gives the key text. Member lookup below still uses the bracketed name, which matches
            ' no field or property, so these entries reach the dictionary branch.
            If kvp.Key(0) = "[" Then
                memberName = kvp.Key.Substring(1, kvp.Key.Length - 2)
            ElseIf kvp.Key(0) = "#"c AndAlso isArray Then

                ' Array item names are "#" followed by a decimal index; "#3" sets obj(3). The
                ' element is assigned late-bound, so the stored value must convert to the element
                ' type.
                Dim ndx As Integer = Integer.Parse(kvp.Key.Substring(1))
                ' Array deserializers are looked up by the Integer index, not by the "#n" name.
                If DeserializationOptions IsNot Nothing AndAlso DeserializationOptions.Deserializers.ContainsKey(ndx) Then
                    Try
                        obj(Integer.Parse(kvp.Key.Substring(1))) = DeserializationOptions.Deserializers(ndx).Invoke(Me(kvp.Key))
                    Catch ex As Exception
                        ' The failure is wrapped with the index so the caller can tell which
                        ' element could not be set.
                        Throw New Exception(String.Format("Failed to set value of object with index {0}", ndx), ex)
                    End Try
                Else
                    obj(Integer.Parse(kvp.Key.Substring(1))) = Me(kvp.Key)
                End If
                ' Array items need no member lookup, so the loop moves to the next name.
                Continue For
            ElseIf kvp.Key(0) = "#"c AndAlso isList Then
                'list items are added in index order after this loop
                Continue For
            End If

            'if not an array or list, then find a member with this name
            member = TargetType.Member(kvp.Key, Flags.InstanceAnyVisibility Or Flags.IgnoreCase)

            ' Stored names with no matching member and no dictionary target, such as
            ' "!!ListCount!!", are skipped, as are read-only properties like Count and init-only
            ' fields.
            If member IsNot Nothing Then
                'Set values of public or private properties
                If TypeOf member Is PropertyInfo Then
                    If (DirectCast(member, PropertyInfo).CanWrite) Then
                        ' The deserializer is looked up by member.Name, the declared name found by
                        ' reflection, rather than by the stored name that matched it without case.
                        If DeserializationOptions IsNot Nothing AndAlso DeserializationOptions.Deserializers.ContainsKey(member.Name) Then
                            Try
                                DirectCast(member, PropertyInfo).SetValue(obj, DeserializationOptions.Deserializers(member.Name).Invoke(Me(kvp.Key)))
                            Catch ex As Exception
                                ' Both the callback path and the plain path wrap errors with the
                                ' stored name, so the message shows the name as it appears in the
                                ' data.
                                Throw New Exception(String.Format("Failed to set value of object with property name {0}", kvp.Key), ex)
                            End Try
                        Else
                            Try
                                ' MemberValue turns a nested list DataObject into the member's own
                                ' type before Fasterflect sets it; scalars are set as read.
                                member.Set(obj, MemberValue(kvp.Key, DirectCast(member, PropertyInfo).PropertyType))
                            Catch ex As Exception
                                Throw New Exception(String.Format("Failed to set value of object with property name {0}", kvp.Key), ex)
                            End Try
                        End If
                    End If
                    'Set values of public or provate fields
                ElseIf TypeOf member Is FieldInfo Then
                    ' Readonly fields keep whatever the constructor set.
                    If (Not DirectCast(member, FieldInfo).IsInitOnly) Then
                        If DeserializationOptions IsNot Nothing AndAlso DeserializationOptions.Deserializers.ContainsKey(member.Name) Then
                            Try
                                DirectCast(member, FieldInfo).SetValue(obj, DeserializationOptions.Deserializers(member.Name).Invoke(Me(kvp.Key)))
                            Catch ex As Exception
                                Throw New Exception(String.Format("Failed to set value of object with property name {0}", kvp.Key), ex)
                            End Try
                        Else
                            Try
                                member.Set(obj, MemberValue(kvp.Key, DirectCast(member, FieldInfo).FieldType))
                            Catch ex As Exception
                                Throw New Exception(String.Format("Failed to set value of object with property name {0}", kvp.Key), ex)
                            End Try
                        End If
                    End If
                End If
            ElseIf isFixedTypeDictionary Then

                ' Key text is converted to the dictionary's key type: integer types read it as
                ' hexadecimal, so "[1F]" gives key 31 and "[10]" gives 16; Guid keys use
                ' Guid.Parse; String keys use the text as is. Key types not listed here match no
                ' Case, so such entries are not added.
                If DeserializationOptions IsNot Nothing AndAlso DeserializationOptions.Deserializers.ContainsKey(memberName) Then
                    Select Case TargetDictType
                        Case GetType(String)
                            ' Dictionary deserializers are keyed by the key text without brackets,
                            ' and their result is stored under the converted key.
                            DirectCast(obj, IDictionary)(memberName) = DeserializationOptions.Deserializers(memberName).Invoke(Me(kvp.Key))
                        Case GetType(ULong)
                            DirectCast(obj, IDictionary)(ULong.Parse(memberName, Globalization.NumberStyles.HexNumber)) = DeserializationOptions.Deserializers(memberName).Invoke(Me(kvp.Key))
                        Case GetType(Long)
                            DirectCast(obj, IDictionary)(Long.Parse(memberName, Globalization.NumberStyles.HexNumber)) = DeserializationOptions.Deserializers(memberName).Invoke(Me(kvp.Key))
                        Case GetType(UInteger)
                            DirectCast(obj, IDictionary)(UInteger.Parse(memberName, Globalization.NumberStyles.HexNumber)) = DeserializationOptions.Deserializers(memberName).Invoke(Me(kvp.Key))
                        Case GetType(Integer)
                            DirectCast(obj, IDictionary)(Integer.Parse(memberName, Globalization.NumberStyles.HexNumber)) = DeserializationOptions.Deserializers(memberName).Invoke(Me(kvp.Key))
                        Case GetType(UShort)
                            DirectCast(obj, IDictionary)(UShort.Parse(memberName, Globalization.NumberStyles.HexNumber)) = DeserializationOptions.Deserializers(memberName).Invoke(Me(kvp.Key))
                        Case GetType(Short)
                            DirectCast(obj, IDictionary)(Short.Parse(memberName, Globalization.NumberStyles.HexNumber)) = DeserializationOptions.Deserializers(memberName).Invoke(Me(kvp.Key))
                        Case GetType(Byte)
                            DirectCast(obj, IDictionary)(Byte.Parse(memberName, Globalization.NumberStyles.HexNumber)) = DeserializationOptions.Deserializers(memberName).Invoke(Me(kvp.Key))
                        Case GetType(SByte)
                            DirectCast(obj, IDictionary)(SByte.Parse(memberName, Globalization.NumberStyles.HexNumber)) = DeserializationOptions.Deserializers(memberName).Invoke(Me(kvp.Key))
                        Case GetType(Guid)
                            DirectCast(obj, IDictionary)(Guid.Parse(memberName)) = DeserializationOptions.Deserializers(memberName).Invoke(Me(kvp.Key))
                    End Select
                Else
                    Select Case TargetDictType
                        Case GetType(String)
                            DirectCast(obj, IDictionary)(memberName) = Me(kvp.Key)
                        Case GetType(ULong)
                            DirectCast(obj, IDictionary)(ULong.Parse(memberName, Globalization.NumberStyles.HexNumber)) = Me(kvp.Key)
                        Case GetType(Long)
                            DirectCast(obj, IDictionary)(Long.Parse(memberName, Globalization.NumberStyles.HexNumber)) = Me(kvp.Key)
                        Case GetType(UInteger)
                            DirectCast(obj, IDictionary)(UInteger.Parse(memberName, Globalization.NumberStyles.HexNumber)) = Me(kvp.Key)
                        Case GetType(Integer)
                            DirectCast(obj, IDictionary)(Integer.Parse(memberName, Globalization.NumberStyles.HexNumber)) = Me(kvp.Key)
                        Case GetType(UShort)
                            DirectCast(obj, IDictionary)(UShort.Parse(memberName, Globalization.NumberStyles.HexNumber)) = Me(kvp.Key)
                        Case GetType(Short)
                            DirectCast(obj, IDictionary)(Short.Parse(memberName, Globalization.NumberStyles.HexNumber)) = Me(kvp.Key)
                        Case GetType(Byte)
                            DirectCast(obj, IDictionary)(Byte.Parse(memberName, Globalization.NumberStyles.HexNumber)) = Me(kvp.Key)
                        Case GetType(SByte)
                            DirectCast(obj, IDictionary)(SByte.Parse(memberName, Globalization.NumberStyles.HexNumber)) = Me(kvp.Key)
                        Case GetType(Guid)
                            DirectCast(obj, IDictionary)(Guid.Parse(memberName)) = Me(kvp.Key)
                    End Select
                End If
            End If
        Next

        If isList Then
            ' List items are appended in numeric index order; the sort is needed because the name
            ' map orders "#10" before "#2". An index with no stored entry is simply absent, so
            ' later items move up one place.
            For Each listKey As String In _namePointers.Keys.Where(Function(__) __(0) = "#"c).OrderBy(Function(__) Integer.Parse(__.Substring(1))).ToList
                ' The decoded scalar is added late-bound, so it must convert to the list's element
                ' type.
                DirectCast(obj, IList).Add(Me(listKey))
            Next
        End If

        ' obj is untyped, so returning it converts it late-bound to ObjectType.
        Return obj

    End Function

    'A list member is stored as a nested object, so it is rebuilt as the member's own type.
    Private Function MemberValue(key As String, memberType As Type) As Object
        ' The value is read once; only a DataObject result, which the getter produces for
        ' ValueTypes.List, needs converting.
        Dim value = Me(key)
        ' MakeGenericMethod binds ToObject(Of T) to the runtime member type, which can't be named
        ' at compile time. The single Nothing fills the optional options parameter, so nested
        ' items are rebuilt without custom deserializers.
        If TypeOf value Is DataObject Then Return GetType(DataObject).GetMethod("ToObject").MakeGenericMethod(memberType).Invoke(value, {Nothing})
        Return value
    End Function

    ''' <summary>
    ''' Copies the stream from position 0 into a new array with one Read call and leaves the
    ''' position where that read stopped. An empty stream gives an empty array, since the upper
    ''' bound is then -1.
    ''' </summary>
    Public Function ToBytes() As Byte()
        _ms.Position = 0
        Dim b(CInt(_ms.Length - 1)) As Byte
        _ms.Read(b, 0, _ms.Length)
        Return b
    End Function

    ''' <summary>
    ''' Flattens one object into map entries of name to (one-slot pointer array, value).
    ''' Dictionaries add "[key]" entries, default-type enumerables add "#n" entries plus
    ''' "!!ListCount!!", StringBuilder and SecureString add their text, and then public properties
    ''' or fields are added according to MemberTypes. Only values passing CheckMemberSerialization
    ''' are added, and map.Add throws ArgumentException if two members produce the same name.
    ''' </summary>
    Private Shared Sub GraphValue(serializationOptions As DataObjectSerializationOptions,
                                  value As Object,
                                  map As SortedDictionary(Of String, (pointers As UInt32(), objValue As Object))
                                  )
        ' A null source adds nothing; FromObject then reports that no members were serialized.
        If value Is Nothing Then Exit Sub

        Dim TargetType As Type = value.GetType

        ' Only dictionaries whose IDictionary`2 key type is a supported integer type, String, Guid
        ' or an enum get "[key]" entries; the value must also implement non-generic IDictionary
        ' for the cast below.
        Dim dictKeyType As (isSupportedKey As Boolean, theKeyType As Type) = CheckDictionaryKeyType(TargetType)
        Dim IsSerialList As Boolean
        If dictKeyType.isSupportedKey Then
            Dim d As IDictionary = DirectCast(value, IDictionary)
            For Each oKey In d.Keys

                Dim prop = d(oKey)
                Dim isSerializable As Boolean = CheckMemberSerialization(serializationOptions, oKey, prop)
                If isSerializable Then
                    ' Keys are written through String.Format, that is as their ToString text. The
                    ' pointer slot starts at 0 and is filled by FromObject.
                    map.Add(String.Format("[{0}]", oKey), (New UInt32() {0}, prop))
                ElseIf serializationOptions.FailOnUnsupportedType Then
                    Throw New NotSupportedException(String.Format("The data type of the dictionary item with the key '{0}' is not serializable by this class.  Use DataObjectSerialization.TypeSerializers.Add() to add name-specific a serialization callback.", oKey))
                End If
            Next

        ElseIf TypeOf value Is IEnumerable AndAlso _defaultTypes.Contains(TargetType) Then
            IsSerialList = True
            ' Starting at -1 makes the first item "#0" and leaves lstNdx + 1 equal to the number
            ' of items enumerated.
            Dim lstNdx As Integer = -1
            Dim l As IEnumerable = DirectCast(value, IEnumerable)
            For Each item In l
                lstNdx += 1
                ' Items are named "#0", "#1", ... for the include and exclude filters as well, so
                ' an IncludedMembers pattern must also match those names or every item is dropped.
                Dim isSerializable As Boolean = CheckMemberSerialization(serializationOptions, "#" & lstNdx, item)
                If isSerializable Then
                    map.Add(String.Format("#{0}", lstNdx), (New UInt32() {0}, item))
                Else
                End If

            Next
            ' Records how many items were enumerated, including dropped ones; ToObject sizes
            ' arrays from it. A three-item array with one null item still stores 3.
            map.Add("!!ListCount!!", (New UInt32() {0}, lstNdx + 1))

        ElseIf TypeOf value Is StringBuilder Then
            ' The "#...#" names are read back by these exact names and can't be property names.
            map.Add("#StringBuilderValue#", (New UInt32() {0}, DirectCast(value, StringBuilder).ToString))

        ElseIf TypeOf value Is SecureString Then
            ' NetworkCredential converts the SecureString to plain text so it can be stored as an
            ' ordinary string value.
            map.Add("#SS#", (New UInt32() {0}, DirectCast(New NetworkCredential("", DirectCast(value, SecureString)).Password, String)))
        End If


        ' Chooses which members of the object itself are added after any dictionary or list
        ' entries.
        Select Case serializationOptions.MemberTypes
            Case DataObjectSerializationOptions.MemberTypesEnum.PropertiesOnly
                For Each propInfo In TargetType.Properties(Flags.InstancePublic)
                    If Not propInfo.CanRead Then Continue For

                    ' Dictionary plumbing properties are skipped; others such as Count are still
                    ' added if their type is supported.
                    If dictKeyType.isSupportedKey Then
                        Select Case propInfo.Name
                            Case "IsFixedSize", "IsReadOnly", "IsSynchronized", "Item", "Keys", "SyncRoot", "Values"
                                Continue For
                        End Select

                    ElseIf IsSerialList Then

                        ' List and array plumbing properties are skipped; Count, Length and Rank
                        ' still pass if supported.
                        Select Case propInfo.Name
                            Case "IsFixedSize", "IsReadOnly", "IsSynchronized", "Item", "SyncRoot", "Capacity"
                                Continue For
                        End Select
                    End If

                    ' Indexed properties such as Item(i) need arguments and can't be read with
                    ' Get(value); a nonzero parameter count converts to True here.
                    If propInfo.GetIndexParameters.Length Then Continue For 'Skip indexed properties

                    ' Reads through Fasterflect; an exception thrown by a getter propagates out of
                    ' FromObject.
                    Dim prop As Object = propInfo.Get(value)

                    Dim isSerializable As Boolean = CheckMemberSerialization(serializationOptions, propInfo.Name, prop)

                    If isSerializable Then
                        map.Add(propInfo.Name, (New UInt32() {0}, prop))
                    Else
                    End If
                Next

            ' Same as PropertiesOnly plus public instance fields; here CanRead is tested after the
            ' name filters, with the same outcome.
            Case DataObjectSerializationOptions.MemberTypesEnum.PropertiesAndPublicFields

                For Each propInfo In TargetType.Properties(Flags.InstancePublic)
                    If dictKeyType.isSupportedKey Then
                        Select Case propInfo.Name
                            Case "IsFixedSize", "IsReadOnly", "IsSynchronized", "Item", "Keys", "SyncRoot", "Values"
                                Continue For
                        End Select

                    ElseIf IsSerialList Then
                        Select Case propInfo.Name
                            Case "IsFixedSize", "IsReadOnly", "IsSynchronized", "Item", "SyncRoot", "Capacity"
                                Continue For
                        End Select

                    End If

                    If Not propInfo.CanRead Then Continue For
                    If propInfo.GetIndexParameters.Length Then Continue For 'Skip indexed properties

                    Dim prop As Object = propInfo.Get(value)

                    Dim isSerializable As Boolean = CheckMemberSerialization(serializationOptions, propInfo.Name, prop)

                    If isSerializable Then
                        map.Add(propInfo.Name, (New UInt32() {0}, prop))
                    Else
                    End If
                Next

                ' Fields have no CanRead or index parameters, so only the name filters apply
                ' before reading.
                For Each fi In TargetType.Fields(Flags.InstancePublic)

                    If dictKeyType.isSupportedKey Then
                        Select Case fi.Name
                            Case "IsFixedSize", "IsReadOnly", "IsSynchronized", "Item", "Keys", "SyncRoot", "Values"
                                Continue For
                        End Select

                    ElseIf IsSerialList Then
                        Select Case fi.Name
                            Case "IsFixedSize", "IsReadOnly", "IsSynchronized", "Item", "SyncRoot", "Capacity"
                                Continue For
                        End Select
                    End If


                    Dim prop As Object = fi.Get(value)
                    Dim isSerializable As Boolean = CheckMemberSerialization(serializationOptions, fi.Name, prop)

                    If isSerializable Then
                        map.Add(fi.Name, (New UInt32() {0}, prop))
                    Else
                    End If
                Next

            Case DataObjectSerializationOptions.MemberTypesEnum.PublicAndPrivateFields
                ' Field names become stored names, so a later ToObject matches them back to fields
                ' by the same names.
                For Each fi In TargetType.Fields

                    If dictKeyType.isSupportedKey Then
                        Select Case fi.Name
                            Case "IsFixedSize", "IsReadOnly", "IsSynchronized", "Item", "Keys", "SyncRoot", "Values"
                                Continue For
                        End Select

                    ElseIf IsSerialList Then
                        Select Case fi.Name
                            Case "IsFixedSize", "IsReadOnly", "IsSynchronized", "Item", "SyncRoot", "Capacity"
                                Continue For
                        End Select
                    End If


                    ' Reads the field value through Fasterflect; unsupported types are filtered by
                    ' CheckMemberSerialization below.
                    Dim prop As Object = fi.Get(value)

                    Dim isSerializable As Boolean = CheckMemberSerialization(serializationOptions, fi.Name, prop)

                    If isSerializable Then
                        map.Add(fi.Name, (New UInt32() {0}, prop))
                    Else
                    End If
                Next
        End Select

    End Sub

    ''' <summary>
    ''' Returns whether a type's IDictionary`2 key type is supported, together with the key type;
    ''' enum keys report their underlying integer type. A type without IDictionary`2 reaches no
    ''' Return and gets the default tuple, (False, Nothing).
    ''' </summary>
    Private Shared Function CheckDictionaryKeyType(dictType As Type) As (isSupportedKey As Boolean, theKeyType As Type)
        If dictType.GetInterfaces.Any(Function(__) __.Name = "IDictionary`2") Then
            Dim TargetGenericDictType As Type = dictType.GetInterface("IDictionary`2").GetGenericArguments(0)
            Select Case TargetGenericDictType
                Case GetType(String), GetType(ULong), GetType(Long), GetType(UInteger), GetType(Integer),
                    GetType(UShort), GetType(Short), GetType(Byte), GetType(SByte), GetType(Guid)

                    Return (True, TargetGenericDictType)
                Case Else
                    If TargetGenericDictType.IsEnum Then
                        Return (True, TargetGenericDictType.GetEnumUnderlyingType)
                    Else
                        Return (False, TargetGenericDictType)
                    End If
            End Select
        Else
        End If
    End Function

    ''' <summary>
    ''' Same test from a dictionary instance; a non-generic dictionary falls back to the runtime
    ''' types of its keys. Null returns (False, Nothing). In the fallback all keys must share one
    ''' exact type, and an empty non-generic dictionary throws InvalidOperationException from
    ''' First().
    ''' </summary>
    Private Shared Function CheckDictionaryKeyTypeFromValue(dict As IDictionary) As (isSupportedKey As Boolean, theKeyType As Type)
        If dict Is Nothing Then Return (False, Nothing)

        If dict.GetType.GetInterfaces().Any(Function(__) __.Name = "IDictionary`2") Then
            Dim TargetGenericDictType As Type = dict.GetType.GetInterface("IDictionary`2").GetGenericArguments(0)
            Select Case TargetGenericDictType
                Case GetType(String), GetType(ULong), GetType(Long), GetType(UInteger), GetType(Integer),
                GetType(UShort), GetType(Short), GetType(Byte), GetType(SByte), GetType(Guid)

                    Return (True, TargetGenericDictType)
                Case Else
                    If TargetGenericDictType.IsEnum Then
                        Return (True, TargetGenericDictType.GetEnumUnderlyingType)
                    Else
                        Return (False, TargetGenericDictType)
                    End If
            End Select
        Else

            ' A Hashtable with keys 1 and 2 gives Int32; adding key "x" makes the All test fail
            ' and the result is (False, Nothing).
            Dim theKeyType As Type = dict.Keys.OfType(Of Object).First().GetType
            If dict.Keys.OfType(Of Object).All(Function(__) __.GetType() = theKeyType) Then
                Select Case theKeyType
                    Case GetType(String), GetType(ULong), GetType(Long), GetType(UInteger), GetType(Integer),
                        GetType(UShort), GetType(Short), GetType(Byte), GetType(SByte), GetType(Guid)
                        Return (True, theKeyType)
                    Case Else
                        If theKeyType.IsEnum Then
                            Return (True, theKeyType.GetEnumUnderlyingType)
                        Else
                            Return (False, theKeyType)
                        End If
                End Select
            Else
                Return (False, Nothing)
            End If
        End If
    End Function
    '''<summary>Test that a member value can be serialized according to the details of the memberValue object and the settings 
    '''provided in the 'serializationOptions'</summary>
    Public Shared Function CheckMemberSerialization(serializationOptions As DataObjectSerializationOptions, memberName As String, memberValue As Object) As Boolean
        ' The function returns Boolean, so Return Nothing yields False. A null value is rejected
        ' here, so GraphValue leaves it out.
        If memberValue Is Nothing Then Return Nothing

        Dim memberType As Type = memberValue.GetType
        ' Enums pass before the name filters, so IncludedMembers and ExcludedMembers don't apply
        ' to them.
        If memberType.IsEnum Then Return True

        ' A non-empty IncludedMembers list acts as a whitelist of case-insensitive regex patterns.
        ' Patterns are unanchored, so "Id" matches "UserId"; "^Id$" matches the exact name only.
        If serializationOptions.IncludedMembers.Count Then
            If serializationOptions.IncludedMembers.Any(Function(__) System.Text.RegularExpressions.Regex.IsMatch(memberName, __, RegexOptions.IgnoreCase)) Then
            Else
                Return Nothing
            End If
        End If

        ' Exclusion is tested after inclusion, so a name matching both lists is excluded.
        If serializationOptions.ExcludedMembers.Any(Function(__) System.Text.RegularExpressions.Regex.IsMatch(memberName, __, RegexOptions.IgnoreCase)) Then
            Return Nothing
        End If

        ' FromObject writes the callback's result instead of the value, which is why the value's
        ' type needn't be supported.
        If serializationOptions.TypeSerializers.ContainsKey(memberName) Then
            'if the name is in the 'TypeSerializers' collection then do not check the allowable types.
            'rather, assume that the callback will succeed on the data type
            Return True
        Else
            ' Membership is by exact runtime type; an ArrayList or a Dictionary value is rejected
            ' here even though its contents might be supported.
            If Not _defaultTypes.Contains(memberType) Then
                If serializationOptions.FailOnUnsupportedType Then
                    Throw New UnsupportedValueTypeException(String.Format("The property named '{0}' of type '{1}' is not a supported serializable type.  Default serializable types are: Numbers, String, Version, Guid, Date, arrays, lists, and nullables of those types, and dictionaries with keys of those types.", memberName, memberType.FullName))
                Else
                    Return Nothing
                End If
                Return Nothing
            Else
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Serializes source into a new DataObject over a MemoryStream. GraphValue collects the members
    ''' in a SortedDictionary, so names are written in sorted order; the header is written with zero
    ''' placeholders first, and each placeholder is patched once its value's offset is known.
    ''' Returns Nothing for a null source and throws ApplicationException if no member qualifies.
    ''' </summary>
    Public Shared Function FromObject(source As Object, Optional serializationOptions As DataObjectSerializationOptions = Nothing) As DataObject
        If source Is Nothing Then Return Nothing

        If serializationOptions Is Nothing Then serializationOptions = New DataObjectSerializationOptions

        ' The one-element UInt32 array exists because the tuple is a value type copied out of the
        ' dictionary on each read; writing into the shared array is what lets the second loop find
        ' each placeholder.
        Dim serializeTheseMembers As New SortedDictionary(Of String, (pointers As UInt32(), objValue As Object))
        GraphValue(serializationOptions, source, serializeTheseMembers)

        If serializeTheseMembers.Count = 0 Then
            Throw New ApplicationException("The object provided resulted in no members being serialized.  Check the setting of the 'SerializationOptions.MemberTypes' property to include the proper element types")
        End If

        Dim ms As New MemoryStream
        Dim wr As New BinaryWriter(ms)

        ' The member count is one byte; CByte throws OverflowException for more than 255 members.
        wr.Write(CByte(serializeTheseMembers.Count))

        For Each kvp In serializeTheseMembers
            ' BinaryWriter writes the name length-prefixed, which is what the constructors'
            ' ReadString expects.
            wr.Write(kvp.Key)
            'get the position of the pointer to the location
            kvp.Value.pointers(0) = CUInt(ms.Position)
            'specify the pointer to the location
            wr.Write(CUInt(0))
        Next

        ' Values start right after the header. With one member "A": the count byte is at 0, the
        ' name at 1–2, the placeholder at 3–6, so pointers(0) = 3 and the value goes at 7.
        Dim nextPtr As UInt32 = CUInt(ms.Position)

        Dim dynamicGraphEnumerator As New Lazy(Of IEnumerator)(Function() DirectCast(source, IEnumerable).GetEnumerator)

        For Each kvp In serializeTheseMembers
            ' Patches this member's placeholder with the offset its value is about to get, then
            ' seeks there to write the value.
            ms.Position = kvp.Value.pointers(0)
            wr.Write(nextPtr)

            ms.Position = nextPtr

            ' A name-specific serializer replaces the value; its result is stored as a custom
            ' string or a custom blob and read back as such by the indexer, not converted back to
            ' the member's type.
            If serializationOptions.TypeSerializers.ContainsKey(kvp.Key) Then
                Dim custObj = serializationOptions.TypeSerializers(kvp.Key).Invoke(kvp.Value.objValue)

                If custObj Is Nothing Then
                    wr.Write(CByte(ValueTypes.NULL))
                Else
                    If TypeOf custObj Is String Then
                        wr.Write(CByte(ValueTypes.CustomString))
                        wr.Write(DirectCast(custObj, String))
                    ElseIf TypeOf custObj Is Byte() Then
                        wr.Write(CByte(ValueTypes.CustomBlob))
                        ' Custom blobs are an Int32 length followed by the bytes, the form
                        ' ReadLength checks when reading.
                        wr.Write(DirectCast(custObj, Byte()).Length)
                        wr.Write(DirectCast(custObj, Byte()))
                    End If

                End If
            Else
                ' Values are written with the caller's options, but SerializeValue does not pass
                ' them on to nested lists.
                SerializeValue(wr, kvp.Value.objValue, serializationOptions)
            End If

            ' Each value ends where the next begins, so values are packed in name order with no
            ' gaps.
            nextPtr = CUInt(ms.Position)
        Next

        ' Rewinding lets the stream constructor read the header from offset 0. The new instance is
        ' growable because that constructor leaves _isFixedSizeStream False, and
        ' SuppressReadPropNotFoundExceptions stays False, so reading an unknown name throws.
        ms.Position = 0

        Return New DataObject(ms)

    End Function

    ''' <summary>
    ''' Writes a RefPointer marker followed by a 4-byte offset.
    ''' </summary>
    Private Shared Sub SerializeRef(wr As BinaryWriter, refPosition As UInt32)
        wr.Write(CByte(ValueTypes.RefPointer))
        wr.Write(refPosition)
    End Sub

    ''' <summary>
    ''' Writes one value as a type-code byte followed by its payload; arrays add an Int32 element
    ''' count before the elements. Null writes only the NULL code.
    ''' </summary>
    Private Shared Sub SerializeValue(wr As BinaryWriter, value As Object, Optional SerializationOptions As DataObjectSerializationOptions = Nothing)
        Dim TargetType As Type = value?.GetType
        If value Is Nothing Then
            wr.Write(CByte(ValueTypes.NULL))
        Else

            ' Enums are stored under their underlying integer type's code, so reading back yields
            ' the number rather than the enum value.
            If TargetType.IsEnum Then
                Select Case TargetType.GetEnumUnderlyingType.FullName
                    Case GetType(Byte).FullName
                        wr.Write(CByte(ValueTypes.Byte))
                        wr.Write(CByte(value))
                    Case GetType(SByte).FullName
                        wr.Write(CByte(ValueTypes.SByte))
                        wr.Write(CSByte(value))
                    Case GetType(Int16).FullName
                        wr.Write(CByte(ValueTypes.Int16))
                        wr.Write(CShort(value))
                    Case GetType(UInt16).FullName
                        wr.Write(CByte(ValueTypes.UInt16))
                        wr.Write(CUShort(value))
                    Case GetType(Int32).FullName
                        wr.Write(CByte(ValueTypes.Int32))
                        wr.Write(CInt(value))
                    Case GetType(UInt32).FullName
                        wr.Write(CByte(ValueTypes.UInt32))
                        wr.Write(CUInt(value))
                    Case GetType(Int64).FullName
                        wr.Write(CByte(ValueTypes.Int64))
                        wr.Write(CLng(value))
                    Case GetType(UInt64).FullName
                        wr.Write(CByte(ValueTypes.UInt64))
                        wr.Write(CULng(value))
                End Select

            Else

                ' Types are matched by FullName string, so only these exact types are written by a
                ' Case.
                Select Case TargetType.FullName
                    Case GetType(Version).FullName
                        wr.Write(CByte(ValueTypes.Version))
                        ' Version is stored as its string form and parsed back by Version.TryParse
                        ' in the getter.
                        wr.Write(DirectCast(value, Version).ToString)

                    Case GetType(String()).FullName
                        ' String arrays use ArrayType alone, element code 0, which the getter
                        ' reads as a string array; each element is length-prefixed.
                        wr.Write(CByte(ArrayType))
                        wr.Write(DirectCast(value, Array).Length)
                        For Each i As String In DirectCast(value, String())
                            wr.Write(i)
                        Next

                    Case GetType(Char()).FullName
                        wr.Write(CByte(ArrayType Or ValueTypes.Char))
                        wr.Write(DirectCast(value, Array).Length)
                        For Each i As Char In DirectCast(value, Char())
                            wr.Write(i)
                        Next

                    Case GetType(Boolean()).FullName
                        wr.Write(CByte(ArrayType Or ValueTypes.Boolean))
                        wr.Write(DirectCast(value, Array).Length)
                        For Each i As Boolean In DirectCast(value, Boolean())
                            ' Each Boolean is written as one byte, matching the getter's ReadByte
                            ' <> 0.
                            wr.Write(i)
                        Next

                    Case GetType(Byte()).FullName
                        wr.Write(CByte(ArrayType Or ValueTypes.Byte))
                        wr.Write(DirectCast(value, Array).Length)
                        ' Byte arrays are written as one block after the count.
                        wr.Write(DirectCast(value, Byte()))

                    Case GetType(SByte()).FullName   '"#SBYTA#"
                        wr.Write(CByte(ArrayType Or ValueTypes.SByte))
                        wr.Write(DirectCast(value, Array).Length)
                        For Each i As SByte In DirectCast(value, SByte())
                            wr.Write(i)
                        Next
                    Case GetType(Int16()).FullName   '"#I16A#"
                        wr.Write(CByte(ArrayType Or ValueTypes.Int16))
                        wr.Write(DirectCast(value, Array).Length)
                        For Each i As Int16 In DirectCast(value, Int16())
                            wr.Write(i)
                        Next

                    Case GetType(UInt16()).FullName   '#UI16A#"
                        wr.Write(CByte(ArrayType Or ValueTypes.UInt16))
                        wr.Write(DirectCast(value, Array).Length)
                        For Each i As UInt16 In DirectCast(value, UInt16())
                            wr.Write(i)
                        Next

                    Case GetType(Int32()).FullName   '#I32A#"
                        wr.Write(CByte(ArrayType Or ValueTypes.Int32))
                        wr.Write(DirectCast(value, Array).Length)
                        For Each i As Int32 In DirectCast(value, Int32())
                            wr.Write(i)
                        Next

                    Case GetType(UInt32()).FullName   '#I32A#"
                        wr.Write(CByte(ArrayType Or ValueTypes.UInt32))
                        wr.Write(DirectCast(value, Array).Length)
                        For Each i As UInt32 In DirectCast(value, UInt32())
                            wr.Write(i)
                        Next

                    Case GetType(Int64()).FullName   '"#I64A#"
                        wr.Write(CByte(ArrayType Or ValueTypes.Int64))
                        wr.Write(DirectCast(value, Array).Length)
                        For Each i As Int64 In DirectCast(value, Int64())
                            wr.Write(i)
                        Next
                    Case GetType(UInt64()).FullName   '"#I64A#"
                        wr.Write(CByte(ArrayType Or ValueTypes.UInt64))
                        wr.Write(DirectCast(value, Array).Length)
                        For Each i As UInt64 In DirectCast(value, UInt64())
                            wr.Write(i)
                        Next
                    Case GetType(Single()).FullName   '"#SA#"
                        wr.Write(CByte(ArrayType Or ValueTypes.Single))
                        wr.Write(DirectCast(value, Array).Length)
                        For Each i As Single In DirectCast(value, Single())
                            wr.Write(CSng(i))
                        Next
                    Case GetType(Double()).FullName   '"#DA#"
                        wr.Write(CByte(ArrayType Or ValueTypes.Double))
                        wr.Write(DirectCast(value, Array).Length)
                        For Each i As Double In DirectCast(value, Double())
                            wr.Write(CDbl(i))
                        Next
                    Case GetType(Decimal()).FullName   '"#DEA#"
                        wr.Write(CByte(ArrayType Or ValueTypes.Decimal))
                        wr.Write(DirectCast(value, Array).Length)
                        For Each i As Decimal In DirectCast(value, Decimal())
                            wr.Write(i)
                        Next
                    Case GetType(Guid()).FullName   '"#GA#"
                        wr.Write(CByte(ArrayType Or ValueTypes.Guid))
                        wr.Write(DirectCast(value, Array).Length)
                        For Each i As Guid In DirectCast(value, Guid())
                            ' Each Guid is 16 bytes from ToByteArray, matching the getter's
                            ' ReadBytes(16).
                            wr.Write(i.ToByteArray())
                        Next
                    Case GetType(Date()).FullName   '"#DTA#"
                        wr.Write(CByte(ArrayType Or ValueTypes.Date))
                        wr.Write(DirectCast(value, Array).Length)
                        For Each i As Date In DirectCast(value, Date())
                            ' Dates are stored as Ticks only, so DateTimeKind is not kept; the
                            ' getter rebuilds them with Kind Unspecified.
                            wr.Write(i.Ticks)
                        Next
                    Case GetType(Byte()()).FullName   '"#BA#"
                        wr.Write(CByte(ArrayType Or ValueTypes.BLOB))
                        wr.Write(DirectCast(value, Array).Length)
                        ' Jagged byte arrays store each inner array with its own Int32 length
                        ' before its bytes.
                        For Each i As Byte() In DirectCast(value, Byte()())
                            wr.Write(i.Length)
                            wr.Write(i)
                        Next
                    Case GetType(StringBuilder).FullName
                        wr.Write(CByte(ValueTypes.StringBuilder))
                        wr.Write(value.ToString)

                    Case GetType(System.Security.SecureString).FullName
                        wr.Write(CByte(ValueTypes.SecureString))
                        ' SecureString is stored as plain text via NetworkCredential and rebuilt
                        ' as a new SecureString when read.
                        Dim ss As New NetworkCredential("", DirectCast(value, SecureString))
                        wr.Write(ss.Password)

                    Case GetType(String).FullName
                        wr.Write(CByte(ValueTypes.String))
                        ' A string is written length-prefixed; the setter later compares UTF-8
                        ' byte counts against this slot to decide whether a new value fits.
                        wr.Write(CStr(value))
                    Case GetType(Byte).FullName
                        wr.Write(CByte(ValueTypes.Byte))
                        wr.Write(CByte(value))
                    Case GetType(Boolean).FullName
                        wr.Write(CByte(ValueTypes.Boolean))
                        wr.Write(CBool(value))
                    Case GetType(SByte).FullName
                        wr.Write(CByte(ValueTypes.SByte))
                        wr.Write(CSByte(value))
                    Case GetType(Int16).FullName
                        wr.Write(CByte(ValueTypes.Int16))
                        wr.Write(CShort(value))
                    Case GetType(UInt16).FullName
                        wr.Write(CByte(ValueTypes.UInt16))
                        wr.Write(CUShort(value))
                    Case GetType(Int32).FullName
                        wr.Write(CByte(ValueTypes.Int32))
                        wr.Write(CInt(value))
                    Case GetType(UInt32).FullName
                        wr.Write(CByte(ValueTypes.UInt32))
                        wr.Write(CUInt(value))
                    Case GetType(Int64).FullName
                        wr.Write(CByte(ValueTypes.Int64))
                        wr.Write(CLng(value))
                    Case GetType(UInt64).FullName
                        wr.Write(CByte(ValueTypes.UInt64))
                        wr.Write(CULng(value))
                    Case GetType(Single).FullName
                        wr.Write(CByte(ValueTypes.Single))
                        wr.Write(CSng(value))
                    Case GetType(Double).FullName
                        wr.Write(CByte(ValueTypes.Double))
                        wr.Write(CDbl(value))
                    Case GetType(Decimal).FullName
                        wr.Write(CByte(ValueTypes.Decimal))
                        ' Decimal is written as 16 bytes and read back with ReadDecimal.
                        wr.Write(CDec(value))
                    Case GetType(Date).FullName
                        wr.Write(CByte(ValueTypes.Date))
                        wr.Write(CDate(value).Ticks)
                    Case GetType(Guid).FullName
                        wr.Write(CByte(ValueTypes.Guid))
                        wr.Write(DirectCast(value, Guid).ToByteArray)
                    Case GetType(Char).FullName
                        wr.Write(CByte(ValueTypes.Char))
                        ' Char is encoded with the writer's text encoding, so its width varies by
                        ' character.
                        wr.Write(CChar(value))

                    Case Else
                        ' Lists not matched above, such as List(Of Int32), are serialized
                        ' recursively into a separate DataObject with default options and embedded
                        ' as an Int32 length plus that object's bytes.
                        If TypeOf value Is IList Then
                            Dim listBytes As Byte() = FromObject(value).ToBytes
                            wr.Write(CByte(ValueTypes.List))
                            wr.Write(listBytes.Length)
                            wr.Write(listBytes)
                        End If
                End Select

            End If

        End If
    End Sub


    ''' <summary>
    ''' Opens a byte array in place. The array is pinned and wrapped rather than copied into a
    ''' growable stream, so the instance is fixed-size and a larger value can't be moved to the end.
    ''' Missing names read as Nothing unless the flag is False.
    ''' </summary>
    Public Shared Function FromBytes(bytes() As Byte, Optional SuppressReadPropertyNotFoundExceptions As Boolean = True) As DataObject
        Dim d As New DataObject(bytes)
        d.SuppressReadPropNotFoundExceptions = SuppressReadPropertyNotFoundExceptions
        Return d
    End Function

    ''' <summary>
    ''' Wraps an existing stream, which must be positioned at the start of the layout and have it at
    ''' offset 0, since offsets are absolute. The instance may grow by appending at the stream's end
    ''' when the stream allows writing, and this object does not dispose the stream.
    ''' </summary>
    Public Shared Function FromStream(s As Stream, Optional SuppressReadPropertyNotFoundExceptions As Boolean = True) As DataObject
        Dim d As New DataObject(s)
        d.SuppressReadPropNotFoundExceptions = SuppressReadPropertyNotFoundExceptions
        Return d
    End Function

    ''' <summary>
    ''' Reads a SQLite blob through a stream wrapper; the instance is fixed-size. With
    ''' DisposeBlobOnDisposeThis the blob is closed when this object is disposed.
    ''' </summary>
    Public Shared Function FromSQLite(b As SQLiteBlob, Optional DisposeBlobOnDisposeThis As Boolean = False, Optional SuppressReadPropertyNotFoundExceptions As Boolean = True) As DataObject
        Dim d As New DataObject(b, DisposeBlobOnDisposeThis)
        d.SuppressReadPropNotFoundExceptions = SuppressReadPropertyNotFoundExceptions
        Return d
    End Function
    ''' <summary>
    ''' When True, the getter returns Nothing for an unknown name instead of throwing
    ''' ArgumentException; the setter ignores it and throws for unknown names.
    ''' </summary>
    Public Property SuppressReadPropNotFoundExceptions As Boolean

    Private Sub New(obj As Object)
    End Sub

    Private Sub New(bytes() As Byte)
        ' Pinning keeps the array from moving while PointerStream reads and writes its memory
        ' through a raw address.
        _gch = GCHandle.Alloc(bytes, GCHandleType.Pinned)
        _ms = New PointerStream(_gch.AddrOfPinnedObject(), bytes.Length, True)
        _namePointers = New SortedDictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)

        _rdr = New BinaryReader(_ms, Encoding.UTF8)
        _wr = New BinaryWriter(_ms, Encoding.UTF8)
        _isFixedSizeStream = True

        ' Header: a count byte, then per member a length-prefixed name and an Int32 offset, read
        ' from the stream's current position.
        Dim cnt As Integer = _rdr.ReadByte
        For i As Integer = 1 To cnt
            Dim pointerName As String = _rdr.ReadString

            ' Tests the whole name, unlike the stream constructor, which strips the "#" first.
            If IsNumeric(pointerName) Then
                _listElementCount += 1
            End If

            ' Indexed assignment, so a name repeated in the header, compared without case, keeps
            ' the later offset instead of throwing.
            _namePointers(pointerName) = _rdr.ReadInt32
        Next
    End Sub

    ''' <summary>
    ''' The stream is used as given, starting at its current position, and _isFixedSizeStream stays
    ''' False, so oversized writes are appended at its end.
    ''' </summary>
    Private Sub New(obj As Stream)
        _ms = obj
        _namePointers = New SortedDictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
        _rdr = New BinaryReader(_ms, Encoding.UTF8)
        _wr = New BinaryWriter(_ms, Encoding.UTF8)
        Dim cnt As Integer = _rdr.ReadByte
        For i As Integer = 1 To cnt
            Dim pointerName As String = _rdr.ReadString
            ' List items are named "#n"; "#12" counts, while "Count" or "#x" does not.
            If pointerName(0) = "#"c AndAlso
                IsNumeric(pointerName.Substring(1)) Then
                _listElementCount += 1
            End If

            _namePointers(pointerName) = _rdr.ReadInt32
        Next
    End Sub

    ''' <summary>
    ''' Fixed-size, since the blob's length can't change through the stream.
    ''' </summary>
    Private Sub New(blob As SQLiteBlob, Optional DisposeBlobOnDisposeThis As Boolean = False)
        _ms = New SQLiteBlobStream(blob)
        _namePointers = New SortedDictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
        _disposeBlob = DisposeBlobOnDisposeThis

        _rdr = New BinaryReader(_ms, Encoding.UTF8)
        _wr = New BinaryWriter(_ms, Encoding.UTF8)
        _isFixedSizeStream = True

        Dim cnt As Integer = _rdr.ReadByte
        For i As Integer = 1 To cnt
            Dim pointerName As String = _rdr.ReadString

            If IsNumeric(pointerName) Then
                _listElementCount += 1
            End If

            _namePointers(pointerName) = _rdr.ReadInt32
        Next
    End Sub

    ''' <summary>
    ''' Reads an Int32 length and rejects a negative value or one larger than the remaining bytes
    ''' before any buffer is read; with 10 bytes left, a stored 12 throws EndOfStreamException.
    ''' Array element counts pass through the same check, which bounds them by the remaining byte
    ''' count.
    ''' </summary>
    Private Function ReadLength() As Integer
        Dim length As Integer = _rdr.ReadInt32
        If length < 0 OrElse length > _ms.Length - _ms.Position Then
            Throw New EndOfStreamException(String.Format("The stored length {0} exceeds the remaining data in the buffer.", length))
        End If
        Return length
    End Function

    ''' <summary>
    ''' Rewrites the header offset of one name after the setter has moved its value. It scans the
    ''' header from offset 0, comparing without case as _namePointers does; after ReadString the
    ''' shared position sits on that name's offset, so the write replaces exactly those 4 bytes. The
    ''' caller's position is restored, and a name not in the header changes nothing.
    ''' </summary>
    Private Sub WriteHeaderPointer(name As String, pointer As Integer)
        Dim savedPos As Long = _ms.Position
        _ms.Position = 0
        Dim cnt As Integer = _rdr.ReadByte
        For i As Integer = 1 To cnt
            Dim pointerName As String = _rdr.ReadString
            If String.Equals(pointerName, name, StringComparison.OrdinalIgnoreCase) Then
                _wr.Write(pointer)
                Exit For
            End If
            _rdr.ReadInt32()
        Next
        _ms.Position = savedPos
    End Sub

    ''' <summary>
    ''' Reads or writes one stored value by name. Reads seek to the stored offset and decode by the
    ''' type-code byte. Writes overwrite in place when the new value fits; otherwise they append at
    ''' the end of a growable stream and update both _namePointers and the header.
    ''' </summary>
    Default Public Property Prop(name As String) As Object
        Get
            ' A dot at index 0 is not taken as a path separator. "Items.#2" reads "Items", a
            ' nested list blob, then its "#2"; each intermediate part must hold a nested
            ' DataObject, and a bracketed key containing a dot, like "[a.b]", is split here as
            ' well.
            If name.IndexOf(".") >= 1 Then
                Dim pathParts() As String = name.Split(CChar("."))
                ' Each nested step reads the nested blob into a new array and wraps it with
                ' FromBytes, so a path read makes one copy per level.
                Dim nestedObject As DataObject = Me(pathParts(0))
                For i As Integer = 1 To pathParts.Length - 2
                    nestedObject = nestedObject(pathParts(i))
                Next
                Return nestedObject(pathParts.Last)

            Else
                If _namePointers.ContainsKey(name) Then
                    ' Offsets are absolute, so the read starts at the member's type-code byte
                    ' whatever the previous position was.
                    _ms.Position = _namePointers(name)

                    Dim valueType As ValueTypes = CType(_rdr.ReadByte, ValueTypes)
                    Select Case valueType
                        Case ValueTypes.CustomBlob
                            ' Custom blobs and strings written through TypeSerializers are
                            ' returned raw, for the caller's own deserializer to convert.
                            Return _rdr.ReadBytes(ReadLength())

                        Case ValueTypes.CustomString
                            Return _rdr.ReadString
                        Case ValueTypes.List
                            ' Nested lists come back as a DataObject; ToObject converts them
                            ' through MemberValue.
                            Return FromBytes(_rdr.ReadBytes(ReadLength()))

                        Case ValueTypes.SerialString
                            ' SerialString holds the assembly-qualified type name followed by the
                            ' TypeConverter's string form, as the setter writes it; only types
                            ' carrying TypeConverterAttribute are converted.
                            Dim t As Type = Type.GetType(_rdr.ReadString)
                            Dim converter As TypeConverter = If(t.IsDefined(GetType(TypeConverterAttribute), True), TypeDescriptor.GetConverter(t), Nothing)
                            If converter IsNot Nothing Then
                                Return converter.ConvertFrom(_rdr.ReadString)
                            End If

                        Case ValueTypes.StringBuilder
                            Dim sb As New StringBuilder(_rdr.ReadString)
                            Return sb

                        Case ValueTypes.SecureString
                            ' Rebuilds a new SecureString from the stored plain text.
                            Return New NetworkCredential("", _rdr.ReadString).SecurePassword

                        Case ValueTypes.NULL
                            Return Nothing
                    End Select

                    ' Codes at or above 0x80 are arrays; the low seven bits give the element type.
                    If valueType >= ArrayType Then

                        ' The element count passes through ReadLength, so a count larger than the
                        ' remaining bytes throws before the array is allocated.
                        Dim size As Integer = ReadLength()
                        Select Case (valueType And &H7F)

                            Case 0 'String Array
                                Dim tmp(size - 1) As String
                                For i As Integer = 0 To size - 1
                                    ' Each element is a length-prefixed string, as SerializeValue
                                    ' writes it.
                                    tmp(i) = _rdr.ReadString
                                Next
                                Return tmp

                            Case ValueTypes.Boolean
                                Dim tmp(size - 1) As Boolean
                                For i As Integer = 0 To size - 1
                                    ' Booleans are single bytes; any nonzero byte reads as True.
                                    tmp(i) = _rdr.ReadByte <> 0
                                Next
                                Return tmp

                            Case ValueTypes.Byte
                                Dim tmp(size - 1) As Byte
                                For i As Integer = 0 To size - 1
                                    tmp(i) = _rdr.ReadByte
                                Next
                                Return tmp

                            Case ValueTypes.SByte
                                Dim tmp(size - 1) As SByte
                                For i As Integer = 0 To size - 1
                                    tmp(i) = _rdr.ReadSByte
                                Next
                                Return tmp

                            Case ValueTypes.Int16
                                Dim tmp(size - 1) As Int16
                                For i As Integer = 0 To size - 1
                                    tmp(i) = _rdr.ReadInt16
                                Next
                                Return tmp

                            Case ValueTypes.UInt16
                                Dim tmp(size - 1) As UInt16
                                For i As Integer = 0 To size - 1
                                    tmp(i) = _rdr.ReadUInt16
                                Next
                                Return tmp

                            Case ValueTypes.Int32
                                Dim tmp(size - 1) As Int32
                                For i As Integer = 0 To size - 1
                                    tmp(i) = _rdr.ReadInt32
                                Next
                                Return tmp

                            Case ValueTypes.UInt32
                                Dim tmp(size - 1) As UInt32
                                For i As Integer = 0 To size - 1
                                    tmp(i) = _rdr.ReadUInt32
                                Next
                                Return tmp

                            Case ValueTypes.Int64
                                Dim tmp(size - 1) As Int64
                                For i As Integer = 0 To size - 1
                                    tmp(i) = _rdr.ReadInt64
                                Next
                                Return tmp

                            Case ValueTypes.UInt64
                                Dim tmp(size - 1) As UInt64
                                For i As Integer = 0 To size - 1
                                    tmp(i) = _rdr.ReadUInt64
                                Next
                                Return tmp

                            Case ValueTypes.Single
                                Dim tmp(size - 1) As Single
                                For i As Integer = 0 To size - 1
                                    tmp(i) = _rdr.ReadSingle
                                Next
                                Return tmp

                            Case ValueTypes.Double
                                Dim tmp(size - 1) As Double
                                For i As Integer = 0 To size - 1
                                    tmp(i) = _rdr.ReadDouble
                                Next
                                Return tmp

                            Case ValueTypes.Decimal
                                Dim tmp(size - 1) As Decimal
                                For i As Integer = 0 To size - 1
                                    tmp(i) = _rdr.ReadDecimal
                                Next
                                Return tmp

                            Case ValueTypes.Guid
                                Dim tmp(size - 1) As Guid
                                For i As Integer = 0 To size - 1
                                    ' 16 bytes per Guid, matching ToByteArray in SerializeValue.
                                    tmp(i) = New Guid(_rdr.ReadBytes(16))
                                Next
                                Return tmp

                            Case ValueTypes.Date
                                Dim tmp(size - 1) As DateTime
                                For i As Integer = 0 To size - 1
                                    ' Ticks only, so each date comes back with Kind Unspecified.
                                    tmp(i) = New DateTime(_rdr.ReadInt64)
                                Next
                                Return tmp

                            Case ValueTypes.Char
                                Dim tmp(size - 1) As Char
                                For i As Integer = 0 To size - 1
                                    ' Chars are decoded one at a time through the reader's UTF-8
                                    ' encoding, so each consumes as many bytes as it was written
                                    ' with.
                                    tmp(i) = _rdr.ReadChar
                                Next
                                Return tmp

                            Case ValueTypes.BLOB
                                ' An array of byte arrays comes back as a List(Of Byte()), each
                                ' inner array read after its own checked length.
                                Dim tmp As New List(Of Byte())(size)
                                For i As Integer = 0 To size - 1
                                    tmp.Add(_rdr.ReadBytes(ReadLength()))
                                Next
                                Return tmp
                            ' Unknown element codes return nothing here and fall through to Exit
                            ' Property, giving Nothing.
                            Case Else

                        End Select
                    Else
                        Select Case valueType
                            Case ValueTypes.Version
                                Dim v As Version
                                ' Unparsable version text yields a new Version (0.0) instead of an
                                ' exception.
                                If Version.TryParse(_rdr.ReadString, v) Then
                                    Return v
                                Else
                                    Return New Version
                                End If

                            Case ValueTypes.String
                                Return _rdr.ReadString

                            Case ValueTypes.Byte
                                Return _rdr.ReadByte
                            Case ValueTypes.SByte
                                Return _rdr.ReadSByte

                            Case ValueTypes.Int16
                                Return _rdr.ReadInt16

                            Case ValueTypes.UInt16
                                Return _rdr.ReadUInt16

                            Case ValueTypes.Int32
                                Return _rdr.ReadInt32

                            Case ValueTypes.UInt32
                                Return _rdr.ReadUInt32

                            Case ValueTypes.Int64
                                Return _rdr.ReadInt64

                            Case ValueTypes.UInt64
                                Return _rdr.ReadUInt64

                            Case ValueTypes.Guid
                                ' Scalar Guids are the same 16-byte form as array elements.
                                Return New Guid(_rdr.ReadBytes(16))

                            Case ValueTypes.Boolean
                                ' A stored Boolean is one byte; nonzero reads as True.
                                Return _rdr.ReadByte <> 0

                            Case ValueTypes.Date
                                Dim l As Long = _rdr.ReadInt64
                                ' Rebuilt from ticks only, with Kind Unspecified.
                                Return New Date(l)

                            Case ValueTypes.BLOB
                                ' A BLOB is an Int32 length followed by that many bytes; the
                                ' setter stores Byte() values this way.
                                Dim l As Int32 = ReadLength()
                                Return _rdr.ReadBytes(l)

                            Case ValueTypes.Single
                                Return _rdr.ReadSingle

                            Case ValueTypes.Double
                                Return _rdr.ReadDouble

                            Case ValueTypes.Decimal
                                Return _rdr.ReadDecimal

                            Case ValueTypes.Char
                                Return _rdr.ReadChar
                        End Select

                    End If
                    ' Any code not handled above ends here and returns Nothing.
                    Exit Property
                End If

                ' Reached only for names missing from the header.
                If Not Me.SuppressReadPropNotFoundExceptions Then
                    Throw New ArgumentException(String.Format("The current object buffer does not contain a property named '{0}'.  Use 'SuppressPropNotFoundExceptions' to suppress this exception.  If the object schema has changed then the entire object must be re-serialized.", name))
                End If
            End If
        End Get
        Set(value)
            ' Writes need a writable stream; a read-only stream passed to FromStream rejects every
            ' assignment.
            If Not _ms.CanWrite Then
                Throw New ReadOnlyException("The data stream for this instance is read-only.  No writes can occur.")
            End If

            ' Only existing names can be written; the header has no room for a new name.
            If _namePointers.ContainsKey(name) Then
                _ms.Position = _namePointers(name)
                ' Kept to detect whether this write moved the value, which then requires updating
                ' the header.
                Dim oldPointer As Integer = _namePointers(name)

                ' NULL is a single byte and fits any slot; the old payload after it stays, and the
                ' offset doesn't change.
                If value Is Nothing Then
                    _wr.Write(CByte(ValueTypes.NULL))
                    Exit Property
                End If

                Dim TargetType As Type = value.GetType
                Select Case TargetType.FullName
                    Case GetType(String).FullName
                        ' Skips the old type byte and reads the old string to learn its encoded
                        ' size; this assumes the slot currently holds a string.
                        _rdr.ReadByte()
                        ' Compares UTF-8 payload bytes. Old "abcd" (4) and new "xyz" (3) rewrite
                        ' in place; new "abcde" (5) is appended at the end of a growable stream,
                        ' or throws on a fixed-size one.
                        If Encoding.UTF8.GetByteCount(CStr(value)) > Encoding.UTF8.GetByteCount(_rdr.ReadString) Then
                            If Not _isFixedSizeStream Then
                                _ms.Position = _ms.Length
                                _namePointers(name) = CInt(_ms.Position)
                            Else
                                Throw New InvalidOperationException(String.Format("The new value of '{0}' is larger than the space available in the fixed-size buffer.", name))
                            End If

                        Else
                            _ms.Position = _namePointers(name)
                        End If
                        ' A string whose byte count is no larger never has a wider length prefix,
                        ' so an in-place rewrite stays inside the old slot.
                        _wr.Write(CByte(ValueTypes.String))
                        _wr.Write(CStr(value))

                    Case GetType(Version).FullName, GetType(Boolean).FullName, GetType(Byte).FullName,
                        GetType(SByte).FullName, GetType(Int16).FullName, GetType(UInt16).FullName,
                        GetType(Int32).FullName, GetType(UInt32).FullName, GetType(Int64).FullName,
                        GetType(UInt64).FullName, GetType(Single).FullName, GetType(Double).FullName,
                        GetType(Date).FullName, GetType(Guid).FullName, GetType(Decimal).FullName,
                        GetType(Char).FullName
                        ' Written in place without a size check, so this relies on the slot having
                        ' been written with a value of the same type and width, such as an Int32
                        ' over an Int32.
                        SerializeValue(_wr, value)

                    Case GetType(String()).FullName
                        Dim cVal() As String = CType(value, String())
                        ' Compares the total UTF-8 bytes of the elements; {"ab","c"} (3) fits
                        ' where {"xyz","w"} (4) was.
                        Dim currentSize As Integer = (From k As String In cVal Select System.Text.Encoding.UTF8.GetByteCount(k)).Sum
                        ' The old type byte is read only to move past it to the count.
                        Dim ndx As Byte = _rdr.ReadByte
                        Dim readSize As Integer = _rdr.ReadInt32
                        Dim existingSize As Integer = 0
                        For i As Integer = 1 To readSize
                            existingSize += System.Text.Encoding.UTF8.GetByteCount(_rdr.ReadString)
                        Next

                        If currentSize <= existingSize Then
                            _ms.Position = _namePointers(name)
                        Else
                            If Not _isFixedSizeStream Then
                                _ms.Position = _ms.Length
                                _namePointers(name) = CInt(_ms.Position)
                            End If
                        End If

                        _wr.Write(CByte(ArrayType Or ValueTypes.String))
                        _wr.Write(DirectCast(value, Array).Length)
                        For Each inst In value
                            _wr.Write(CStr(inst))
                        Next

                    Case GetType(Char()).FullName
                        Dim cVal() As Char = CType(value, Char())
                        ' Counts UTF-8 bytes per Char and compares with the old chars, read back
                        ' through the reader's encoding.
                        Dim currentSize As Integer = (From k As Char In cVal Select System.Text.Encoding.UTF8.GetByteCount(k)).Sum
                        Dim ndx As Byte = _rdr.ReadByte
                        Dim readSize As Integer = _rdr.ReadInt32
                        Dim existingSize As Integer = 0
                        For i As Integer = 1 To readSize
                            existingSize += System.Text.Encoding.UTF8.GetByteCount(_rdr.ReadChar)
                        Next

                        If currentSize <= existingSize Then
                            _ms.Position = _namePointers(name)
                        Else
                            If Not _isFixedSizeStream Then
                                _ms.Position = _ms.Length
                                _namePointers(name) = CInt(_ms.Position)
                            End If
                        End If

                        _wr.Write(CByte(ArrayType Or ValueTypes.Char))
                        _wr.Write(CType(value, Char()).Length)
                        For Each inst In value
                            _wr.Write(CChar(inst))
                        Next

                    Case GetType(Byte()).FullName
                        ' Element counts are compared; with equal element width, a count no larger
                        ' than the old one fits in the slot.
                        Dim currentSize As Integer = DirectCast(value, Array).Length
                        Dim ndx As Byte = _rdr.ReadByte
                        Dim existingSize As Integer = _rdr.ReadInt32
                        If currentSize <= existingSize Then
                            _ms.Position = _namePointers(name)
                        Else
                            If Not _isFixedSizeStream Then
                                _ms.Position = _ms.Length
                                _namePointers(name) = CInt(_ms.Position)
                            End If
                        End If

                        ' Byte arrays are rewritten with the scalar BLOB code, which the getter
                        ' returns as a Byte() just as it does for the array code.
                        _wr.Write(CByte(ValueTypes.BLOB))
                        _wr.Write(currentSize)
                        _wr.Write(DirectCast(value, Byte()))

                    Case GetType(Byte()()).FullName
                        Dim cVal As Byte()() = CType(value, Byte()())
                        ' Sums the new inner lengths; each old inner array is read through
                        ' ReadLength to total the existing bytes.
                        Dim currentSize As Integer = (From k As Byte() In cVal Select k.Length).Sum
                        Dim ndx As Byte = _rdr.ReadByte
                        Dim readSize As Integer = _rdr.ReadInt32
                        Dim existingSize As Integer = 0
                        For i As Integer = 1 To readSize
                            existingSize += _rdr.ReadBytes(ReadLength()).Length
                        Next

                        If currentSize <= existingSize Then
                            _ms.Position = _namePointers(name)
                        Else
                            If Not _isFixedSizeStream Then
                                _ms.Position = _ms.Length
                                _namePointers(name) = CInt(_ms.Position)
                            End If
                        End If

                        _wr.Write(CByte(ArrayType Or ValueTypes.BLOB))
                        ' GetUpperBound(0) + 1 is the outer length, the count the getter reads
                        ' back.
                        _wr.Write(CType(value, Byte()()).GetUpperBound(0) + 1)
                        For Each inst In value
                            Dim b As Byte() = DirectCast(inst, Byte())
                            _wr.Write(b.Length)
                            _wr.Write(b)
                        Next

                    Case GetType(SByte()).FullName
                        Dim currentSize As Integer = DirectCast(value, Array).Length
                        Dim ndx As Byte = _rdr.ReadByte
                        Dim existingSize As Integer = _rdr.ReadInt32
                        If currentSize <= existingSize Then
                            _ms.Position = _namePointers(name)
                        Else
                            If Not _isFixedSizeStream Then
                                _ms.Position = _ms.Length
                                _namePointers(name) = CInt(_ms.Position)
                            End If
                        End If

                        _wr.Write(CByte(ArrayType Or ValueTypes.SByte))
                        _wr.Write(DirectCast(value, Array).Length)
                        For Each i As SByte In DirectCast(value, SByte())
                            _wr.Write(i)
                        Next

                    Case GetType(Int16()).FullName
                        Dim currentSize As Integer = DirectCast(value, Array).Length
                        Dim ndx As Byte = _rdr.ReadByte
                        Dim existingSize As Integer = _rdr.ReadInt32
                        If currentSize <= existingSize Then
                            _ms.Position = _namePointers(name)
                        Else
                            If Not _isFixedSizeStream Then
                                _ms.Position = _ms.Length
                                _namePointers(name) = CInt(_ms.Position)
                            End If
                        End If

                        _wr.Write(CByte(ArrayType Or ValueTypes.Int16))
                        _wr.Write(DirectCast(value, Array).Length)
                        For Each i As Int16 In DirectCast(value, Int16())
                            _wr.Write(i)
                        Next

                    Case GetType(UInt16()).FullName
                        Dim currentSize As Integer = DirectCast(value, Array).Length
                        Dim ndx As Byte = _rdr.ReadByte
                        Dim existingSize As Integer = _rdr.ReadInt32
                        If currentSize <= existingSize Then
                            _ms.Position = _namePointers(name)
                        Else
                            If Not _isFixedSizeStream Then
                                _ms.Position = _ms.Length
                                _namePointers(name) = CInt(_ms.Position)
                            End If
                        End If

                        _wr.Write(CByte(ArrayType Or ValueTypes.UInt16))
                        _wr.Write(DirectCast(value, Array).Length)
                        For Each i As UInt16 In DirectCast(value, UInt16())
                            _wr.Write(i)
                        Next

                    Case GetType(Int32()).FullName
                        Dim currentSize As Integer = DirectCast(value, Array).Length
                        Dim ndx As Byte = _rdr.ReadByte
                        Dim existingSize As Integer = _rdr.ReadInt32
                        If currentSize <= existingSize Then
                            _ms.Position = _namePointers(name)
                        Else
                            If Not _isFixedSizeStream Then
                                _ms.Position = _ms.Length
                                _namePointers(name) = CInt(_ms.Position)
                            End If
                        End If

                        _wr.Write(CByte(ArrayType Or ValueTypes.Int32))
                        _wr.Write(DirectCast(value, Array).Length)
                        For Each i As Int32 In DirectCast(value, Int32())
                            _wr.Write(i)
                        Next

                    Case GetType(UInt32()).FullName
                        Dim currentSize As Integer = DirectCast(value, Array).Length
                        Dim ndx As Byte = _rdr.ReadByte
                        Dim existingSize As Integer = _rdr.ReadInt32
                        If currentSize <= existingSize Then
                            _ms.Position = _namePointers(name)
                        Else
                            If Not _isFixedSizeStream Then
                                _ms.Position = _ms.Length
                                _namePointers(name) = CInt(_ms.Position)
                            End If
                        End If

                        _wr.Write(CByte(ArrayType Or ValueTypes.UInt32))
                        _wr.Write(DirectCast(value, Array).Length)
                        For Each i As UInt32 In DirectCast(value, UInt32())
                            _wr.Write(i)
                        Next

                    Case GetType(Int64()).FullName
                        Dim currentSize As Integer = DirectCast(value, Array).Length
                        Dim ndx As Byte = _rdr.ReadByte
                        Dim existingSize As Integer = _rdr.ReadInt32
                        If currentSize <= existingSize Then
                            _ms.Position = _namePointers(name)
                        Else
                            If Not _isFixedSizeStream Then
                                _ms.Position = _ms.Length
                                _namePointers(name) = CInt(_ms.Position)
                            End If
                        End If

                        _wr.Write(CByte(ArrayType Or ValueTypes.Int64))
                        _wr.Write(DirectCast(value, Array).Length)
                        For Each i As Int64 In DirectCast(value, Int64())
                            _wr.Write(i)
                        Next
                    Case GetType(UInt64()).FullName
                        Dim currentSize As Integer = DirectCast(value, Array).Length
                        Dim ndx As Byte = _rdr.ReadByte
                        Dim existingSize As Integer = _rdr.ReadInt32
                        If currentSize <= existingSize Then
                            _ms.Position = _namePointers(name)
                        Else
                            If Not _isFixedSizeStream Then
                                _ms.Position = _ms.Length
                                _namePointers(name) = CInt(_ms.Position)
                            End If
                        End If

                        _wr.Write(CByte(ArrayType Or ValueTypes.UInt64))
                        _wr.Write(DirectCast(value, Array).Length)
                        For Each i As UInt64 In DirectCast(value, UInt64())
                            _wr.Write(i)
                        Next

                    Case GetType(Single()).FullName
                        Dim currentSize As Integer = DirectCast(value, Array).Length
                        Dim ndx As Byte = _rdr.ReadByte
                        Dim existingSize As Integer = _rdr.ReadInt32
                        If currentSize <= existingSize Then
                            _ms.Position = _namePointers(name)
                        Else
                            If Not _isFixedSizeStream Then
                                _ms.Position = _ms.Length
                                _namePointers(name) = CInt(_ms.Position)
                            End If
                        End If

                        _wr.Write(CByte(ArrayType Or ValueTypes.Single))
                        _wr.Write(DirectCast(value, Array).Length)
                        For Each i As Single In DirectCast(value, Single())
                            _wr.Write(CSng(i))
                        Next

                    Case GetType(Double()).FullName
                        Dim currentSize As Integer = DirectCast(value, Array).Length
                        Dim ndx As Byte = _rdr.ReadByte
                        Dim existingSize As Integer = _rdr.ReadInt32
                        If currentSize <= existingSize Then
                            _ms.Position = _namePointers(name)
                        Else
                            If Not _isFixedSizeStream Then
                                _ms.Position = _ms.Length
                                _namePointers(name) = CInt(_ms.Position)
                            End If
                        End If

                        _wr.Write(CByte(ArrayType Or ValueTypes.Double))
                        _wr.Write(DirectCast(value, Array).Length)
                        For Each i As Double In DirectCast(value, Double())
                            _wr.Write(CDbl(i))
                        Next

                    Case GetType(Decimal()).FullName
                        Dim currentSize As Integer = DirectCast(value, Array).Length
                        Dim ndx As Byte = _rdr.ReadByte
                        Dim existingSize As Integer = _rdr.ReadInt32
                        If currentSize <= existingSize Then
                            _ms.Position = _namePointers(name)
                        Else
                            If Not _isFixedSizeStream Then
                                _ms.Position = _ms.Length
                                _namePointers(name) = CInt(_ms.Position)
                            End If
                        End If

                        _wr.Write(CByte(ArrayType Or ValueTypes.Decimal))
                        _wr.Write(DirectCast(value, Array).Length)
                        For Each i As Decimal In DirectCast(value, Decimal())
                            _wr.Write(i)
                        Next

                    Case GetType(Guid()).FullName
                        ' Guids are 16 bytes each, so comparing counts compares sizes.
                        Dim currentSize As Integer = DirectCast(value, Array).Length
                        Dim ndx As Byte = _rdr.ReadByte
                        Dim existingSize As Integer = _rdr.ReadInt32
                        If currentSize <= existingSize Then
                            _ms.Position = _namePointers(name)
                        Else
                            If Not _isFixedSizeStream Then
                                _ms.Position = _ms.Length
                                _namePointers(name) = CInt(_ms.Position)
                            End If
                        End If

                        _wr.Write(CByte(ArrayType Or ValueTypes.Guid))
                        _wr.Write(DirectCast(value, Array).Length)
                        For Each i As Guid In DirectCast(value, Guid())
                            _wr.Write(i.ToByteArray)
                        Next

                    Case GetType(Date()).FullName
                        ' Dates are 8 ticks bytes each, so comparing counts compares sizes.
                        Dim currentSize As Integer = DirectCast(value, Array).Length
                        Dim ndx As Byte = _rdr.ReadByte
                        Dim existingSize As Integer = _rdr.ReadInt32
                        If currentSize <= existingSize Then
                            _ms.Position = _namePointers(name)
                        Else
                            If Not _isFixedSizeStream Then
                                _ms.Position = _ms.Length
                                _namePointers(name) = CInt(_ms.Position)
                            End If
                        End If

                        _wr.Write(CByte(ArrayType Or ValueTypes.Date))
                        _wr.Write(DirectCast(value, Array).Length)
                        For Each i As Date In DirectCast(value, Date())
                            _wr.Write(i.Ticks)
                        Next

                    Case Else
                        'Support for serial objects

                        Dim converter As TypeConverter = If(TargetType.IsDefined(GetType(TypeConverterAttribute), True), TypeDescriptor.GetConverter(TargetType), Nothing)
                        ' Other types are stored only if they carry TypeConverterAttribute and
                        ' convert both to and from String; otherwise nothing is written and no
                        ' error is raised.
                        If converter IsNot Nothing Then
                            If converter.CanConvertFrom(GetType(String)) AndAlso
                                converter.CanConvertTo(GetType(String)) Then
                                Dim fmt As String = CStr(converter.ConvertTo(value, GetType(String)))
                                ' The old slot is reused only if it already holds a SerialString
                                ' of the same assembly-qualified type with at least as many UTF-8
                                ' bytes; OrElse stops reading at the first mismatch. Otherwise the
                                ' value is appended, or the write throws on a fixed-size stream.
                                If _rdr.ReadByte <> ValueTypes.SerialString OrElse _rdr.ReadString <> TargetType.AssemblyQualifiedName OrElse Encoding.UTF8.GetByteCount(fmt) > Encoding.UTF8.GetByteCount(_rdr.ReadString) Then
                                    If _isFixedSizeStream Then Throw New InvalidOperationException(String.Format("The new value of '{0}' is larger than the space available in the fixed-size buffer.", name))
                                    _ms.Position = _ms.Length
                                    _namePointers(name) = CInt(_ms.Position)
                                Else
                                    _ms.Position = _namePointers(name)
                                End If
                                _wr.Write(CByte(ValueTypes.SerialString))
                                _wr.Write(TargetType.AssemblyQualifiedName)
                                _wr.Write(fmt)

                            End If
                        End If
                End Select
                ' Only a moved value needs its header offset rewritten; WriteHeaderPointer
                ' restores the position afterwards.
                If _namePointers(name) <> oldPointer Then WriteHeaderPointer(name, _namePointers(name))


            Else

                ' Unlike the getter, the setter throws for unknown names whatever
                ' SuppressReadPropNotFoundExceptions is set to.
                Throw New ArgumentException(String.Format("The current object buffer does not contain a property named '{0}'.  If the object schema has changed then the entire object must be re-serialized.", name))

            End If

        End Set
    End Property

    ''' <summary>
    ''' Returns the shared set itself, so adding a type here changes what CheckMemberSerialization
    ''' accepts for every instance.
    ''' </summary>
    Public Shared ReadOnly Property DefaultSerializableTypes As HashSet(Of Type)
        Get
            Return _defaultTypes
        End Get
    End Property

    ''' <summary>
    ''' The blob stream is disposed only on an explicit Dispose and only when the owner asked for
    ''' it; streams from FromStream and FromObject are left open. The pin is released the first time
    ''' disposal runs, whatever disposing is.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not disposedValue Then
            If disposing Then
                If TypeOf _ms Is SQLiteBlobStream AndAlso _disposeBlob Then
                    _ms.Dispose() 'closes the blob
                End If
            End If

            If _gch.IsAllocated Then
                _gch.Free()
            End If
            ' Marks disposal done, so a second call neither disposes the blob nor frees the handle
            ' again.
            disposedValue = True
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in 'Dispose(disposing As Boolean)' method
        Dispose(disposing:=True)
        GC.SuppressFinalize(Me)
    End Sub
End Class
