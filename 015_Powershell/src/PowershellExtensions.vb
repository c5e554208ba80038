' Extension helpers for reading loosely typed PowerShell results: unwrapping PSObject values into
' collections, enumerables or typed values, testing for null, empty or zero, reading named
' properties, pulling details from an exception's ErrorRecord, and escaping quotes for PowerShell
' literals. Property access funnels through HasProp and PropValue, which look at a dictionary base
' object, then the PSObject's own properties, then the base object's public members by reflection.
' The HasNull* checks, typed PropValue and the Identity-style getters build on that pair.
' IsNullEmptyOrZero starts from IsNullOrEmpty, and HasValue and HasNull* defer to IsNull or
' IsNullOrEmpty for PSObject values.
Imports System.Collections.ObjectModel
Imports System.Management.Automation
Imports System.Reflection
Imports System.Runtime.CompilerServices

Public Module PowerShellExtensions

    ''' <summary>
    ''' Returns the property's value only when it is itself a PSObject, otherwise Nothing; obj must
    ''' not be Nothing because Value is read without a guard.
    ''' </summary>
    <Extension>
    Public Function ValueAsPSObject(obj As PSPropertyInfo) As PSObject
        If TypeOf obj.Value Is PSObject Then
            Return obj.Value
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Works like ValueAsPSObject but for any object, so a raw CLR value or Nothing yields Nothing
    ''' rather than a wrapper.
    ''' </summary>
    <Extension>
    Public Function AsPSObject(obj As Object) As PSObject
        If TypeOf obj Is PSObject Then
            Return obj
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' The type tests run from most to least specific because String and Collection(Of PSObject)
    ''' are themselves IEnumerable and would otherwise be caught by the general enumerable branch.
    ''' </summary>
    <Extension>
    Public Function HasValue(obj As PSPropertyInfo) As Boolean
        If obj Is Nothing Then
            Return False
        ElseIf obj.Value Is Nothing Then
            Return False
        ElseIf TypeOf obj.Value Is String Then
            Return Not String.IsNullOrEmpty(obj.Value)
        ElseIf TypeOf obj.Value Is Collection(Of PSObject) Then
            ' A collection has a value when at least one element is not null or empty by
            ' IsNullOrEmpty, so an empty collection or one holding only empty elements gives
            ' False; Not binds looser than =, so this reads Not (True = IsNullOrEmpty).
            Return CType(obj.Value, Collection(Of PSObject)).Any(Function(__) Not True = __.IsNullOrEmpty)
        ElseIf TypeOf obj.Value Is IEnumerable Then
            ' Any other enumerable counts as having a value as soon as a first element exists,
            ' even if that element is Nothing.
            For Each val As Object In obj.Value
                Return True
            Next

            Return False
        ElseIf TypeOf obj.Value Is PSObject Then
            Return Not True = IsNullOrEmpty(obj.Value)
        Else
            ' Every remaining non-null scalar counts as a value, including 0 and False.
            Return True
        End If
    End Function

    ''' <summary>
    ''' A single PSObject is wrapped in a one-item collection so callers can iterate either way;
    ''' values of any other type yield Nothing.
    ''' </summary>
    <Extension>
    Public Function ValueAsPSObjectCollection(obj As PSPropertyInfo) As Collection(Of PSObject)
        If TypeOf obj.Value Is Collection(Of PSObject) Then
            Return obj.Value
        ElseIf TypeOf obj.Value Is PSObject Then
            Return New Collection(Of PSObject)(New PSObject() {obj.Value})
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Unwraps a PSObject whose base is enumerable and passes other enumerables through (a String
    ''' is one, so it enumerates its characters). Anything else, Nothing included, is wrapped in a
    ''' one-element array.
    ''' </summary>
    <Extension>
    Public Function ValueAsEnumerable(obj As PSPropertyInfo) As IEnumerable
        If TypeOf obj.Value Is PSObject AndAlso TypeOf DirectCast(obj.Value, PSObject).BaseObject Is IEnumerable Then
            Return DirectCast(obj.Value, PSObject).BaseObject
        ElseIf TypeOf obj.Value Is IEnumerable Then
            Return obj.Value
        Else
            Return New Object() {obj.Value}
        End If
    End Function

    ''' <summary>
    ''' Keeps only elements whose runtime type equals T exactly, so derived types are dropped; with
    ''' T = String a base list {"a", 1, "b"} yields {"a", "b"}, and a non-enumerable base yields an
    ''' empty array.
    ''' </summary>
    <Extension>
    Public Function AsEnumerable(Of T)(obj As PSObject) As IEnumerable(Of T)
        If TypeOf obj.BaseObject Is IEnumerable Then
            Dim Result As New List(Of T)
            For Each basevalue As Object In obj.BaseObject
                If GetType(T) = basevalue.GetType Then
                    Result.Add(basevalue)
                End If
            Next
            Return Result
        Else
            Return New T() {}
        End If
    End Function

    ''' <summary>
    ''' Non-generic counterpart that keeps every element and wraps a scalar base object in a
    ''' one-element array.
    ''' </summary>
    <Extension>
    Public Function AsEnumerable(obj As PSObject) As IEnumerable
        If TypeOf obj.BaseObject Is IEnumerable Then
            Return obj.BaseObject
        Else
            Return New Object() {obj.BaseObject}
        End If
    End Function

    ''' <summary>
    ''' Tries a cascade of conversions on the wrapped value and returns Nothing, the default for
    ''' value types, when none applies.
    ''' </summary>
    <Extension>
    Public Function [As](Of AsType)(obj As PSObject) As AsType
        Dim RealValue As Object

        If TypeOf obj.BaseObject Is AsType Then
            Return obj.BaseObject
        ElseIf GetType(AsType) Is GetType(String) Then
            ' String targets use the PSObject's own ToString, not the base object's.
            Return CObj(obj.ToString)
        Else
            RealValue = obj.BaseObject

            If GetType(AsType) Is GetType(Collection(Of PSObject)) AndAlso TypeOf RealValue Is PSObject Then
                Return CObj(New Collection(Of PSObject)(New PSObject() {RealValue}))
            ElseIf GetType(AsType).IsArray Then
                If TypeOf RealValue Is Array Then
                    ' An array whose element type matches the target's exactly is returned as is.
                    If GetType(AsType).GetElementType Is RealValue.GetType.GetElementType Then
                        Return RealValue
                    ElseIf GetType(AsType).GetElementType Is GetType(String) AndAlso RealValue.GetType.GetElementType.GetMethod("ToString", BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.DeclaredOnly, Nothing, Type.EmptyTypes, Nothing) IsNot Nothing Then
                        Dim strings As New List(Of String)
                        For Each v In RealValue
                            strings.Add(v.ToString)
                        Next
                        Return CObj(strings.ToArray)
                    End If
                End If
            End If

            ' Only the short type Name is compared, so a same-named type from another namespace
            ' also reaches the late-bound CType.
            If GetType(AsType).Name = RealValue.GetType.Name Then
                Return CType(RealValue, AsType)
            Else
                ' Any enumerable feeding an array target is copied element by element. For
                ' example, a base List(Of Object) {1, 2} asked As(Of Integer()) misses the earlier
                ' checks ("List`1" versus "Int32[]"), lands here and becomes {1, 2} through
                ' ArrayList.ToArray(Int32).
                If GetType(AsType).IsArray AndAlso GetType(IEnumerable).IsAssignableFrom(RealValue.GetType) Then
                    If GetType(AsType) Is GetType(String()) Then
                        Dim strings As New List(Of String)
                        For Each v In RealValue
                            strings.Add(v.ToString)
                        Next
                        Return CObj(strings.ToArray)
                    ElseIf Not DirectCast(RealValue, IEnumerable).GetEnumerator.MoveNext Then
                        Return CObj(Array.CreateInstance(GetType(AsType).GetElementType, 0))
                    Else
                        Dim values As New ArrayList
                        For Each v In DirectCast(RealValue, IEnumerable)
                            values.Add(v)
                        Next

                        ' ToArray throws when an element cannot be stored as the target element
                        ' type; the exception is swallowed and the method returns Nothing.
                        Try
                            Return CObj(values.ToArray(GetType(AsType).GetElementType))
                        Catch ex As Exception

                        End Try

                    End If
                End If

                Return Nothing
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns obj only when it already is a Collection(Of PSObject); no wrapping or conversion
    ''' takes place.
    ''' </summary>
    <Extension>
    Public Function AsPSObjectCollection(obj As Object) As Collection(Of PSObject)
        If TypeOf obj Is Collection(Of PSObject) Then
            Return obj
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' A PSObject counts as null only when it has no properties and its base is Nothing or a bare
    ''' PSCustomObject; any object with at least one property is not null.
    ''' </summary>
    <Extension>
    Public Function IsNull(obj As PSObject) As Boolean
        If obj Is Nothing Then
            Return True
        ElseIf obj.Properties.Count = 0 Then
            If obj.BaseObject Is Nothing OrElse obj.BaseObject.GetType.FullName = "System.Management.Automation.PSCustomObject" Then
                Return True
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Broader than IsNull: it also counts empty enumerables and Guid.Empty. Because String is
    ''' IEnumerable, this includes the empty string. The PSCustomObject test ignores properties.
    ''' </summary>
    <Extension>
    Public Function IsNullOrEmpty(obj As PSObject) As Boolean
        If obj Is Nothing Then
            Return True
        ElseIf obj.BaseObject Is Nothing AndAlso obj.Properties.Count = 0 Then
            Return True
        ElseIf obj.BaseObject.GetType.FullName = "System.Management.Automation.PSCustomObject" AndAlso obj.TypeNames.First = "System.Management.Automation.PSCustomObject" Then
            Return True
        ElseIf TypeOf obj.BaseObject Is IEnumerable Then
            If Not DirectCast(obj.BaseObject, IEnumerable).GetEnumerator.MoveNext Then
                Return True
            End If
        ElseIf TypeOf obj.BaseObject Is Guid Then
            If DirectCast(obj.BaseObject, Guid) = Guid.Empty Then
                Return True
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Extends IsNullOrEmpty with default-like scalars; a base Int32 0 or Date.MinValue gives True,
    ''' while 5 gives False.
    ''' </summary>
    <Extension>
    Public Function IsNullEmptyOrZero(obj As PSObject) As Boolean
        If obj Is Nothing Then
            Return True
        ElseIf obj.IsNullOrEmpty Then
            Return True
        ElseIf TypeOf obj.BaseObject Is Char Then
            Return obj.BaseObject = vbNullChar
        ElseIf TypeOf obj.BaseObject Is Date Then
            Return obj.BaseObject = Date.MinValue
        ElseIf obj.BaseObject.GetType.IsPrimitive Then
            If IsNumeric(obj.BaseObject) AndAlso obj.BaseObject = 0 Then
                Return True
            End If
        ElseIf obj.Properties.Count = 0 Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Reads a property named ErrorRecord by reflection, so any exception type exposing one under
    ''' that name works; otherwise the result is Nothing.
    ''' </summary>
    <Extension>
    Public Function ErrorRecord(ex As Exception) As ErrorRecord
        If ex IsNot Nothing Then
            Dim prop = ex.GetType.GetProperty("ErrorRecord")
            If prop IsNot Nothing AndAlso prop.CanRead Then
                Return prop.GetValue(ex)
            End If
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Gives the category reason from the exception's ErrorRecord, or an empty string when there is
    ''' no record or category.
    ''' </summary>
    <Extension>
    Public Function ExceptionReason(ex As Exception) As String
        Dim er As ErrorRecord = ex.ErrorRecord
        If er IsNot Nothing Then
            If er.CategoryInfo IsNot Nothing Then
                Return er.CategoryInfo.Reason
            End If
        End If

        Return ""
    End Function

    <Extension>
    Public Function ExceptionCategory(ex As Exception) As ErrorCategoryInfo
        Dim er As ErrorRecord = ex.ErrorRecord
        If er IsNot Nothing Then
            Return er.CategoryInfo
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Wraps the error's target object as a PSObject; the result is Nothing when the exception
    ''' carries no ErrorRecord.
    ''' </summary>
    <Extension>
    Public Function ExceptionTarget(ex As Exception) As PSObject
        Dim er As ErrorRecord = ex.ErrorRecord
        If er IsNot Nothing Then
            Return PSObject.AsPSObject(er.TargetObject)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' A missing property counts as null; since HasProp treats a listed property whose value is
    ''' Nothing as absent, such properties are null here too.
    ''' </summary>
    <Extension>
    Public Function HasNullProp(pso As PSObject, name As String) As Boolean
        If Not pso.HasProp(name) Then
            Return True
        Else
            Dim val = pso.PropValue(name)

            If TypeOf val Is PSObject Then
                ' A PSObject value is judged by IsNull, so a property-less wrapper around Nothing
                ' or a bare PSCustomObject counts as null.
                Return IsNull(val)
            Else
                Return val Is Nothing
            End If
        End If
    End Function

    ''' <summary>
    ''' Like HasNullProp, but PSObject values go through IsNullOrEmpty, and empty strings and empty
    ''' enumerables also count as empty.
    ''' </summary>
    <Extension>
    Public Function HasNullOrEmptyProp(pso As PSObject, name As String) As Boolean
        If Not pso.HasProp(name) Then
            Return True
        Else
            Dim val = pso.PropValue(name)

            If val Is Nothing Then
                Return True
            ElseIf TypeOf val Is PSObject Then
                Return IsNullOrEmpty(val)
            ElseIf TypeOf val Is String Then
                Return String.IsNullOrEmpty(val)
            ElseIf TypeOf val Is IEnumerable Then
                Return Not DirectCast(val, IEnumerable).GetEnumerator.MoveNext
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Extends HasNullOrEmptyProp with numeric zero and the null character; a value of 0 or 0.0
    ''' returns True.
    ''' </summary>
    <Extension>
    Public Function HasNullEmptyOrZeroProp(pso As PSObject, name As String) As Boolean
        If Not pso.HasProp(name) Then
            Return True
        Else
            Dim val = pso.PropValue(name)

            If val Is Nothing Then
                Return True
            ElseIf TypeOf val Is PSObject Then
                Return IsNullOrEmpty(val)
            ElseIf TypeOf val Is String Then
                Return String.IsNullOrEmpty(val)
            ElseIf TypeOf val Is IEnumerable Then
                Return Not DirectCast(val, IEnumerable).GetEnumerator.MoveNext
            ElseIf val.GetType.IsPrimitive AndAlso IsNumeric(val) Then
                Return val = 0
            ElseIf TypeOf val Is Char Then
                Return val = vbNullChar
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' The lookup order decides which source answers. A dictionary base is searched by key.
    ''' Otherwise, if the PSObject has any properties, only those are consulted, and a property
    ''' whose value is Nothing counts as absent. Reflection on the base object is the fallback only
    ''' for a PSObject with no properties.
    ''' </summary>
    <Extension>
    Public Function HasProp(pso As PSObject, name As String) As Boolean
        If pso Is Nothing Then
            Return False
        ElseIf TypeOf pso.BaseObject Is IDictionary Then
            Return DirectCast(pso.BaseObject, IDictionary).Contains(name)
        ElseIf pso.Properties.Any Then
            Return pso.Properties.Item(name)?.Value IsNot Nothing
        ElseIf Not pso.IsNull AndAlso pso.BaseObject IsNot Nothing Then
            ' The reflection search is case-insensitive over public instance members and considers
            ' only the first match, which must be a readable non-indexed property, a field, or a
            ' non-generic parameterless method.
            Dim members = pso.BaseObject.GetType.GetMember(name, BindingFlags.IgnoreCase Or BindingFlags.Public Or BindingFlags.Instance)
            If Not (members Is Nothing OrElse members.Length = 0) Then
                Dim member = members.First
                Select Case member.MemberType
                    Case MemberTypes.Property
                        Dim prop = DirectCast(member, PropertyInfo)
                        If prop.CanRead AndAlso prop.GetIndexParameters.Length = 0 Then
                            Return True
                        End If
                    Case MemberTypes.Field
                        Return True
                    Case MemberTypes.Method
                        Dim method = DirectCast(member, MethodInfo)

                        If method.IsGenericMethod Then
                            Return False
                        ElseIf method.GetParameters.Length <> 0 Then
                            Return False
                        Else
                            Return True
                        End If
                End Select
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Follows HasProp's lookup order, so the value comes from the same source that HasProp found.
    ''' </summary>
    <Extension>
    Public Function PropValue(pso As PSObject, name As String) As Object
        If pso Is Nothing Then
            Return Nothing
        ElseIf Not HasProp(pso, name) Then
            Return Nothing
        Else
            If TypeOf pso.BaseObject Is IDictionary AndAlso DirectCast(pso.BaseObject, IDictionary).Contains(name) Then
                Return DirectCast(pso.BaseObject, IDictionary).Item(name)
            End If

            If pso.Properties.Any AndAlso pso.Properties.Item(name) IsNot Nothing Then Return pso.Properties.Item(name).Value
            ' Fall-through cases in the reflection path return boxed False rather than Nothing, so
            ' a False value and a failed lookup look alike to callers.
            If IsNull(pso) OrElse pso.BaseObject Is Nothing Then Return False

            Dim members = pso.BaseObject.GetType.GetMember(name, BindingFlags.IgnoreCase Or BindingFlags.Public Or BindingFlags.Instance)
            If Not (members Is Nothing OrElse members.Length = 0) Then
                Dim member = members.First
                Select Case member.MemberType
                    Case MemberTypes.Property
                        Dim prop = DirectCast(member, PropertyInfo)
                        If prop.CanRead AndAlso prop.GetIndexParameters.Length = 0 Then
                            Return prop.GetValue(pso.BaseObject)
                        End If
                    Case MemberTypes.Field
                        Dim field = DirectCast(member, FieldInfo)
                        Return field.GetValue(pso.BaseObject)
                    Case MemberTypes.Method
                        Dim method = DirectCast(member, MethodInfo)

                        If method.IsGenericMethod Then
                            Return False
                        ElseIf method.GetParameters.Length <> 0 Then
                            Return False
                        Else
                            ' A matching parameterless method is actually invoked, so reading such
                            ' a name runs that method on the base object.
                            Return method.Invoke(pso.BaseObject, Nothing)
                        End If
                End Select
            End If

            Return False
        End If
    End Function

    ''' <summary>
    ''' Converts a property value to ValueType and returns DefaultValue when the property is missing
    ''' or no conversion below applies.
    ''' </summary>
    <Extension>
    Public Function PropValue(Of ValueType)(pso As PSObject, name As String, Optional DefaultValue As ValueType = Nothing) As ValueType
        Dim val As Object
        Dim val_AsT As ValueType

        If Not pso.HasProp(name) Then
            Return DefaultValue
        Else
            val = pso.PropValue(name)

            If TypeOf val Is ValueType Then
                Return val
            ElseIf GetType(ValueType) Is GetType(String) Then
                ' String targets use the value's ToString, so any non-null value becomes a string.
                Return CObj(val.ToString)
            Else
                If GetType(ValueType) Is GetType(Collection(Of PSObject)) AndAlso TypeOf val Is PSObject Then
                    Return CObj(New Collection(Of PSObject)(New PSObject() {val}))
                ElseIf GetType(ValueType).IsArray Then
                    If TypeOf val Is Array Then
                        If GetType(ValueType).GetElementType Is val.GetType.GetElementType Then
                            Return val
                        End If
                    ElseIf TypeOf val Is PSObject Then
                        ' A PSObject value with an array target is converted through As(Of
                        ' ValueType).
                        val_AsT = DirectCast(val, PSObject).As(Of ValueType)
                        If val_AsT IsNot Nothing Then Return val_AsT
                    End If
                End If

                ' As in As(Of), only short type names are compared before the value is returned
                ' through late-bound conversion.
                If GetType(ValueType).Name = val.GetType.Name Then
                    Return val
                Else
                    ' For example, a List(Of String) {"a"} read as String() misses every earlier
                    ' branch and is stringified here into {"a"}.
                    If GetType(ValueType) Is GetType(String()) AndAlso GetType(IEnumerable).IsAssignableFrom(val.GetType) Then
                        Dim strings As New List(Of String)
                        For Each v In val
                            strings.Add(v.ToString)
                        Next
                        Return CObj(strings.ToArray)
                    Else
                        Return DefaultValue
                    End If
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns the Identity property as text: Nothing when absent, the string itself, or otherwise
    ''' the value's ToString. DistinguishedName and PrimarySmtpAddress below follow the same
    ''' pattern.
    ''' </summary>
    <Extension>
    Public Function Identity(pso As PSObject) As String
        Dim prop_name As String = "Identity"
        If Not pso.HasProp(prop_name) Then
            Return Nothing
        Else
            Dim val = pso.PropValue(prop_name)

            If TypeOf val Is String Then
                Return val
            Else
                Return val.ToString
            End If
        End If
    End Function

    <Extension>
    Public Function DistinguishedName(pso As PSObject) As String
        Dim prop_name As String = "DistinguishedName"
        If Not pso.HasProp(prop_name) Then
            Return Nothing
        Else
            Dim val = pso.PropValue(prop_name)

            If TypeOf val Is String Then
                Return val
            Else
                Return val.ToString
            End If
        End If
    End Function

    <Extension>
    Public Function PrimarySmtpAddress(pso As PSObject) As String
        Dim prop_name As String = "PrimarySmtpAddress"
        If Not pso.HasProp(prop_name) Then
            Return Nothing
        Else
            Dim val = pso.PropValue(prop_name)

            If TypeOf val Is String Then
                Return val
            Else
                Return val.ToString
            End If
        End If
    End Function

    ''' <summary>
    ''' Escapes quote characters so s can sit inside a PowerShell string literal delimited by
    ''' OuterQuoteChar; Nothing and "" come back unchanged.
    ''' </summary>
    <Extension>
    Public Function EscapePSQuotes(s As String, Optional OuterQuoteChar As Char = "'") As String
        If String.IsNullOrEmpty(s) Then
            Return s
        ElseIf OuterQuoteChar = "'" Then
            ' PowerShell escapes a quote inside single quotes by doubling it, and it also accepts
            ' the listed Unicode quote marks as quotes, so each match is doubled: ab'c becomes
            ' ab''c.
            Return System.Text.RegularExpressions.Regex.Replace(s, "['\u2018\u2019\u201e\u201f\u201a\u201b]", "$0$0")
        Else
            ' Any other outer quote is handled as double-quoted: each listed quote mark, backtick
            ' or dollar sign gets a backtick prefix, so a$b becomes a`$b and variable expansion is
            ' suppressed.
            Return System.Text.RegularExpressions.Regex.Replace(s, "[\x22\u201c\u201d\u201e\u2018\u2019`$]", "`$0")
        End If
    End Function

End Module
