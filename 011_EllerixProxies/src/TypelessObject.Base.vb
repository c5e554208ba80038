' TypelessObject and its complex kinds: values read from PowerShell output, carried between processes without their original types.
Imports System.Management.Automation
Imports System.Reflection

<Serializable>
Public Class TypelessObject
    ''' <summary>
    ''' The types stored whole as a CoreType rather than broken into properties: .NET primitives
    ''' plus String, Decimal, Date, Guid, TimeSpan, DateTimeOffset and Byte().
    ''' </summary>
    Public Shared Function IsTypePrimativeType(t As Type) As Boolean
        Return t.IsPrimitive OrElse t Is GetType(String) OrElse t Is GetType(Decimal) OrElse t Is GetType(Date) OrElse t Is GetType(Guid) OrElse
               t Is GetType(TimeSpan) OrElse t Is GetType(DateTimeOffset) OrElse t Is GetType(Byte())
    End Function

    Public Shared Function CreateFromObject(o As Object) As TypelessObject
        Return CreateFromObject(o, Nothing, 0)
    End Function

    Public Shared Function CreateFromPSObjects(results As IEnumerable(Of PSObject), propsToGet As HashSet(Of String)) As TypelessObject
        Dim items = results.Select(Function(r) CreateFromObject(r, propsToGet, 0)).ToList
        ' Exactly one output object is returned on its own; zero or several become a ComplexList,
        ' so an empty result is a ComplexList with no items, not Nothing.
        If items.Count = 1 Then Return items(0)
        Return New ComplexList(items)
    End Function

    ''' <summary>
    ''' A PSObject is unwrapped to its base object only for scalar, enum, collection and exception
    ''' values; other PSObjects keep their PowerShell view, so its properties are read. Only the top
    ''' level applies propsToGet, and nested values keep all their properties.
    ''' </summary>
    Private Shared Function CreateFromObject(o As Object, propsToGet As HashSet(Of String), depth As Integer) As TypelessObject
        If TypeOf o Is PSObject Then
            Dim b = DirectCast(o, PSObject).BaseObject
            If IsTypePrimativeType(b.GetType) OrElse b.GetType.IsEnum OrElse TypeOf b Is IEnumerable OrElse TypeOf b Is Exception Then o = b
        End If
        ' Nothing stays Nothing, and a value that is already a TypelessObject is returned as is.
        If o Is Nothing OrElse TypeOf o Is TypelessObject Then Return o
        Dim t = o.GetType
        If IsTypePrimativeType(t) Then Return New CoreType(t, o)
        If t.IsEnum Then Return New EnumType With {.EnumValue = o}
        ' Goes through the Exception widening operator, which wraps the exception in a CoreType.
        If TypeOf o Is Exception Then Return CType(o, Exception)
        ' Example: a value reached at depth 5 is stored as a String CoreType of its ToString text,
        ' which also ends any loop between objects that refer to each other.
        If depth > 4 Then Return New CoreType(GetType(String), o.ToString)
        ' Dictionaries are IEnumerable too, so they are excluded here and become a ComplexType
        ' keyed by the text of each key.
        If TypeOf o Is IEnumerable AndAlso Not TypeOf o Is IDictionary Then
            Return New ComplexEnumerable(CType(o, IEnumerable).Cast(Of Object).Select(Function(i) CreateFromObject(i, Nothing, depth + 1)))
        End If
        Dim c As New ComplexType
        If TypeOf o Is IDictionary Then
            For Each k In CType(o, IDictionary).Keys
                c.Properties(k.ToString) = CreateFromObject(CType(o, IDictionary)(k), Nothing, depth + 1)
            Next
        Else
            For Each p In PSObject.AsPSObject(o).Properties
                If propsToGet Is Nothing OrElse propsToGet.Count = 0 OrElse propsToGet.Contains(p.Name) Then
                    Dim v As Object
                    ' A property whose getter throws is skipped, so one failing property does not
                    ' lose the whole object.
                    Try
                        v = p.Value
                    Catch ex As Exception
                        Continue For
                    End Try
                    c.Properties(p.Name) = CreateFromObject(v, Nothing, depth + 1)
                End If
            Next
        End If
        Return c
    End Function

    Public ReadOnly Property IsCoreType As Boolean
        Get
            Return TypeOf Me Is CoreType
        End Get
    End Property

    Public ReadOnly Property IsComplexList As Boolean
        Get
            Return TypeOf Me Is ComplexList
        End Get
    End Property

    Public ReadOnly Property IsComplexEnumerable As Boolean
        Get
            Return TypeOf Me Is ComplexEnumerable
        End Get
    End Property

    Public Function ToCoreType() As CoreType
        Return DirectCast(Me, CoreType)
    End Function

    Public Function ToComplexType() As ComplexType
        Return DirectCast(Me, ComplexType)
    End Function

    Public Function ToComplexList() As ComplexList
        Return DirectCast(Me, ComplexList)
    End Function

    Public Function ToComplexEnumerable() As ComplexEnumerable
        Return DirectCast(Me, ComplexEnumerable)
    End Function

    Public Function ToTyplessException() As TypelessException
        Return DirectCast(Me, TypelessException)
    End Function

    ''' <summary>
    ''' Unwraps scalars, enums and exceptions to their raw value; for complex kinds it returns the
    ''' object itself, so callers must check or cast the type.
    ''' </summary>
    Public ReadOnly Property Value As Object
        Get
            If TypeOf Me Is CoreType Then Return DirectCast(Me, CoreType).Value
            If TypeOf Me Is EnumType Then Return DirectCast(Me, EnumType).EnumValue
            If TypeOf Me Is TypelessException Then Return DirectCast(Me, TypelessException).Exception
            Return Me
        End Get
    End Property

    Public Shared Widening Operator CType(v As String) As TypelessObject
        Return New CoreType(GetType(String), v)
    End Operator

    Public Shared Narrowing Operator CType(v As TypelessObject) As String
        ' Nothing maps to Nothing. CStr converts a non-string scalar, while a complex value, whose
        ' Value is itself, makes CStr throw.
        Return If(v Is Nothing, Nothing, CStr(v.Value))
    End Operator

    Public Shared Widening Operator CType(v As Boolean) As TypelessObject
        Return New CoreType(GetType(Boolean), v)
    End Operator

    ' An exception whose type cannot be serialised travels as a plain Exception with its message.
    Public Shared Widening Operator CType(ex As Exception) As TypelessObject
        ' The CoreType keeps the original exception type either way, while the stored value may be
        ' a plain Exception. Example: a non-serializable exception with message "x" travels as a
        ' new Exception("x") labelled with its own type.
        Return New CoreType(ex.GetType, If(ex.GetType.IsSerializable, ex, New Exception(ex.Message)))
    End Operator
End Class

<Serializable>
Public Class EnumType
    Inherits TypelessObject
    Public EnumValue As Object

    Public Overrides Function ToString() As String
        Return EnumValue?.ToString
    End Function
End Class

<Serializable>
Public Class ComplexType
    Inherits TypelessObject
    ''' <summary>
    ''' Case-insensitive, so PropsToFields finds properties whatever the case of the field names.
    ''' </summary>
    Public ReadOnly Properties As New Dictionary(Of String, TypelessObject)(StringComparer.OrdinalIgnoreCase)

    Public Function [Property](name As String) As TypelessObject
        Dim v As TypelessObject = Nothing
        Properties.TryGetValue(name, v)
        Return v
    End Function

    Public Function PropValue(name As String) As Object
        Dim v = [Property](name)
        ' Scalars and enums come back raw, a missing property gives Nothing, and complex values
        ' come back as their TypelessObject.
        Return If(TypeOf v Is CoreType OrElse TypeOf v Is EnumType, v.Value, v)
    End Function

    ' Copies each property into the target's public field of the same name (case ignored), converting scalars, lists and nested objects.
    Public Sub PropsToFields(target As Object)
        ' Only public instance fields are filled; properties of the target are never set.
        For Each f In target.GetType.GetFields(BindingFlags.Public Or BindingFlags.Instance)
            Dim v = [Property](f.Name)
            ' A missing property leaves the field's initial value, e.g. the empty EmailAddresses
            ' list of Office365Recipient.
            If v Is Nothing Then Continue For
            Try
                ' A value that cannot be converted is skipped, leaving that field unchanged.
                f.SetValue(target, ConvertTo(v, f.FieldType))
            Catch ex As Exception
            End Try
        Next
    End Sub

    Private Shared Function ConvertTo(v As TypelessObject, t As Type) As Object
        ' Lists and arrays accept a collection or a single value, which becomes one element; each
        ' element is converted recursively to the element type.
        If t.IsGenericType AndAlso t.GetGenericTypeDefinition Is GetType(List(Of)) Then
            Dim l = CType(Activator.CreateInstance(t), IList)
            For Each i In If(TypeOf v Is ComplexCollection, DirectCast(v, ComplexCollection).Items, {v}.ToList)
                l.Add(ConvertTo(i, t.GetGenericArguments(0)))
            Next
            Return l
        End If
        If t.IsArray Then
            Dim items = If(TypeOf v Is ComplexCollection, DirectCast(v, ComplexCollection).Items, {v}.ToList)
            Dim a = Array.CreateInstance(t.GetElementType, items.Count)
            For i = 0 To items.Count - 1
                a.SetValue(ConvertTo(items(i), t.GetElementType), i)
            Next
            Return a
        End If
        ' For a nested object, a public implicit operator from ComplexType on the target type is
        ' used when present. Otherwise a new instance is created and filled field by field.
        ' Operators taking TypelessObject, such as Office365Mailbox's, do not match this test, so
        ' those types take the Activator path.
        If TypeOf v Is ComplexType AndAlso Not t.IsAssignableFrom(GetType(ComplexType)) Then
            Dim op = t.GetMethods(BindingFlags.Public Or BindingFlags.Static).FirstOrDefault(Function(m) m.Name = "op_Implicit" AndAlso m.ReturnType Is t AndAlso m.GetParameters()(0).ParameterType Is GetType(ComplexType))
            If op IsNot Nothing Then Return op.Invoke(Nothing, {v})
            Dim o = Activator.CreateInstance(t)
            DirectCast(v, ComplexType).PropsToFields(o)
            Return o
        End If
        ' A target such as TypelessObject itself receives the wrapper unchanged.
        If t.IsAssignableFrom(v.GetType) Then Return v
        Dim raw = v.Value
        If raw Is Nothing OrElse t.IsInstanceOfType(raw) Then Return raw
        If t Is GetType(String) Then Return raw.ToString
        ' Enum names match case-insensitively and Guid text is parsed. Anything else uses
        ' Convert.ChangeType with the invariant culture, so "1.5" converts the same on any machine
        ' locale. Example: a CoreType holding "3" set into an Integer field gives 3.
        If t.IsEnum Then Return [Enum].Parse(t, raw.ToString, True)
        If t Is GetType(Guid) Then Return Guid.Parse(raw.ToString)
        Return Convert.ChangeType(raw, t, Globalization.CultureInfo.InvariantCulture)
    End Function
End Class

<Serializable>
Public Class ComplexCollection
    Inherits TypelessObject
    Implements IEnumerable(Of TypelessObject)
    ''' <summary>
    ''' Copied to a list at construction, so a lazy sequence such as the Select in CreateFromObject
    ''' is evaluated once, in the process that builds it.
    ''' </summary>
    Public ReadOnly Items As List(Of TypelessObject)

    Public Sub New(items As IEnumerable(Of TypelessObject))
        Me.Items = items.ToList
    End Sub

    Public Function GetEnumerator() As IEnumerator(Of TypelessObject) Implements IEnumerable(Of TypelessObject).GetEnumerator
        Return Items.GetEnumerator
    End Function

    Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
        Return Items.GetEnumerator
    End Function
End Class

' A value that was itself a collection (an array output or property).
<Serializable>
Public Class ComplexEnumerable
    Inherits ComplexCollection
    Public Sub New(items As IEnumerable(Of TypelessObject))
        MyBase.New(items)
    End Sub
End Class

' The output of a script that wrote several objects.
<Serializable>
Public Class ComplexList
    Inherits ComplexCollection
    Public Sub New(items As IEnumerable(Of TypelessObject))
        MyBase.New(items)
    End Sub
End Class
