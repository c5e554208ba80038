Imports System.Collections.Generic

''' <summary>Extra options used to control how the object store serializes strings.</summary>
Public Class DataObjectSerializationOptions
    ''' <summary>If serializing an object graph, list members to include when loading inner objects. The keys should be in dotted notation to denote full member path from the root object, e.g. <c>"Customer.Address.City"</c>/></summary>
    Public ReadOnly Property IncludedMembers As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
    ''' <summary>If serializing an object graph, list members to exclude from result set. The keys should be in dotted notation to denote full member path from the root object, e.g. <c>"Customer.Address.City"</c>/></summary>
    Public ReadOnly Property ExcludedMembers As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>The kind of members to load from the object.</summary>
    Public Property MemberTypes As MemberTypesEnum = MemberTypesEnum.PropertiesOnly

    ''' <summary>
    ''' Members take implicit values 0 to 3 in declared order, and PropertiesOnly, the default, is
    ''' 0.
    ''' </summary>
    Public Enum MemberTypesEnum
        ''' <summary>The serializator will only read members exposed as properties either being public or private.</summary>
        PropertiesOnly
        ''' <summary>The serializator will read only publicly accessible fields.</summary>
        PublicFieldsOnly
        ''' <summary>The serializator will read and combine publicly accessible fields and all properties.</summary>
        PropertiesAndPublicFields
        ''' <summary>The serializator will read and combine all fields (public and private) and properties.</summary>
        PublicAndPrivateFields
    End Enum

    ''' <summary>Type serializers</summary>
    Friend ReadOnly TypeSerializers As New Dictionary(Of String, Func(Of Object, Object))
    ''' <summary>Add member type serializer</summary>
    Public Sub AddSerializer(Of ValueType)(propName As String, serializer As Func(Of ValueType, String))
        ' The indexer replaces any serializer already registered under this name. Keys are
        ' case-sensitive here, unlike the member path sets. The value is converted to ValueType
        ' only when the serializer runs, so a mismatched member type fails then, not now.
        TypeSerializers(propName) = Function(o) serializer(o)
    End Sub
    ''' <summary>Add member type serializer</summary>
    Public Sub AddSerializer(Of ValueType)(propName As String, serializer As Func(Of ValueType, Byte()))
        ' Shares one key space with the string overload, so whichever was registered last for a
        ' name wins.
        TypeSerializers(propName) = Function(o) serializer(o)
    End Sub
    ''' <summary>Remove member type serializer</summary>
    Public Sub RemoveSerializer(memberName As String)
        ' A name with no registered serializer is ignored without error.
        TypeSerializers.Remove(memberName)
    End Sub

    ''' <summary>Flags, if object graph should be serialized</summary>
    Public Property SerializeObjectGraph As Boolean

    ''' <summary>Should the save fail, if value type cannot be serialized</summary>
    Public Property FailOnUnsupportedType As Boolean

    <Obsolete("This property is no longer used and defaults to True")>
    Public Property IgnoreNullAndEmptyValues As Boolean

End Class
