Namespace System.Collections.ObjectModel
Public Enum NodeTypeMarker As SByte
    Root = 0
    ''' <summary>
    ''' Implicitly 1, one more than Root.
    ''' </summary>
    Child
End Enum
''' <summary>
''' Values count up from 0 in declaration order, so TypeNameRef is 10; reordering members renumbers
''' them.
''' </summary>
Public Enum ValueTypeMarker As SByte
    [Null]
    Primative
    [DateTime]
    SerializedValueType
    SerializedObject
    [Guid]
    ObjRef
    ValRef
    GuidRef
    TypeName
    TypeNameRef
End Enum
End Namespace
