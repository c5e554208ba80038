' Wraps loosely typed values and exceptions as TypelessObject instances. CoreType holds a value
' plus a recorded Type. It turns that value back into concrete types through ValueOf(Of T) and
' narrowing CType operators, several of which accept more than one source form, and compares it
' against strings, integers, enums or another CoreType. SimplifiedException.CreateFromException
' rebuilds an exception chain as SimplifiedException instances, copying message, stack trace text,
' source, target site and selected public members into the AdditionalProperties hashtable, with
' PowerShell ErrorRecord details flattened under dotted keys. TypelessException wraps one
' SimplifiedException and forwards its message and text.
Imports EnEx
Imports System.ComponentModel
Imports System.Enum
Imports System.Management.Automation.PowerShell
Imports System.Management.Automation.Runspaces
Imports System.Management.Automation
Imports System.Management
Imports ExtensionsAndUtils

<Serializable>
Public Class CoreType
    Inherits TypelessObject

    ''' <summary>
    ''' No conversion or comparison here reads this; they all branch on the runtime type of Value
    ''' instead.
    ''' </summary>
    Public BaseType As Type
    Public Value As Object

    ''' <summary>
    ''' Leaves BaseType and Value as Nothing, and only code in the same assembly can create such an
    ''' empty instance.
    ''' </summary>
    Friend Sub New()
    End Sub

    Public Sub New(BaseType As Type, value As Object)
        Me.BaseType = BaseType
        Me.Value = value
    End Sub

    ''' <summary>
    ''' Delegates to the wrapped value, so a CoreType whose Value is Nothing throws
    ''' NullReferenceException here.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Value.ToString
    End Function

    ''' <summary>
    ''' Converts only for Guid, String and Date targets; every other T, and any unrecognised source
    ''' form, returns Value through the implicit Object-to-T conversion, which throws when the
    ''' runtime type does not fit. The double CType through Object is needed because Visual Basic
    ''' will not convert a concrete Guid, String or Date straight to an unconstrained type
    ''' parameter.
    ''' </summary>
    Function ValueOf(Of T)() As T
        If GetType(T) Is GetType(Guid) Then
            If TypeOf (Me.Value) Is Guid Then
                Return Me.Value
            ElseIf TypeOf (Me.Value) Is String Then
                ' Guid.Parse accepts the standard text layouts and throws FormatException on
                ' anything else.
                Return CType(CType(Guid.Parse(CStr(Me.Value)), Object), T)
            ElseIf TypeOf (Me.Value) Is Byte() Then
                ' The byte-array constructor needs exactly 16 bytes and throws ArgumentException
                ' otherwise.
                Return CType(CType(New Guid(CType(Me.Value, Byte())), Object), T)
            Else
                Return Me.Value
            End If
        ElseIf GetType(T) Is GetType(String) Then
            If TypeOf (Me.Value) Is String Then
                Return Me.Value
            Else
                ' The null-conditional call yields Nothing instead of throwing, so ValueOf(Of
                ' String) on a CoreType whose Value is Nothing returns Nothing.
                Return CType(CType(Me.Value?.ToString, Object), T)
            End If
        ElseIf GetType(T) Is GetType(Date) Then
            If TypeOf (Me.Value) Is Date Then
                Return Me.Value
            ElseIf TypeOf (Me.Value) Is Long Then
                ' A Long is read as a count of 100-nanosecond ticks, so 0 gives Date.MinValue and
                ' 864000000000 gives exactly one day after it.
                Return CType(CType(New Date(CLng(Me.Value)), Object), T)
            ElseIf TypeOf (Me.Value) Is String Then
                ' Date.Parse uses the current culture, so the same string can parse differently
                ' under another culture setting.
                Return CType(CType(Date.Parse(CStr(Me.Value)), Object), T)
            Else
                Return Me.Value
            End If
        Else
            Return Me.Value
        End If
    End Function

    Public Shared Narrowing Operator CType(var As CoreType) As String
        Return CStr(var.Value)
    End Operator

    ''' <summary>
    ''' Like the other numeric operators, this applies Visual Basic conversion rules to the boxed
    ''' value: the string "12" becomes 12, 2.5 rounds to even giving 2, and a value out of range
    ''' throws OverflowException.
    ''' </summary>
    Public Shared Narrowing Operator CType(var As CoreType) As Integer
        Return CInt(var.Value)
    End Operator

    Public Shared Narrowing Operator CType(var As CoreType) As UInteger
        Return CUInt(var.Value)
    End Operator

    Public Shared Narrowing Operator CType(var As CoreType) As Long
        Return CLng(var.Value)
    End Operator

    Public Shared Narrowing Operator CType(var As CoreType) As ULong
        ' The value must fit in ULong. A negative value fails the unsigned conversion.
        Return CULng(var.Value)
    End Operator

    Public Shared Narrowing Operator CType(var As CoreType) As Short
        Return CShort(var.Value)
    End Operator

    Public Shared Narrowing Operator CType(var As CoreType) As UShort
        Return CUShort(var.Value)
    End Operator

    Public Shared Narrowing Operator CType(var As CoreType) As Byte
        Return CByte(var.Value)
    End Operator

    Public Shared Narrowing Operator CType(var As CoreType) As SByte
        Return CSByte(var.Value)
    End Operator

    Public Shared Narrowing Operator CType(var As CoreType) As Single
        Return CSng(var.Value)
    End Operator

    Public Shared Narrowing Operator CType(var As CoreType) As Double
        Return CDbl(var.Value)
    End Operator

    Public Shared Narrowing Operator CType(var As CoreType) As Decimal
        Return CDec(var.Value)
    End Operator

    ''' <summary>
    ''' Follows the Date branch of ValueOf: a Long is taken as ticks, a String goes through
    ''' Date.Parse, and anything else falls to CDate, which throws InvalidCastException for types it
    ''' cannot convert.
    ''' </summary>
    Public Shared Narrowing Operator CType(var As CoreType) As Date
        If TypeOf (var.Value) Is Date Then
            Return CDate(var.Value)
        ElseIf TypeOf (var.Value) Is Long Then
            Return New Date(CLng(var.Value))
        ElseIf TypeOf (var.Value) Is String Then
            Return Date.Parse(var.Value.ToString)
        Else
            Return CDate(var.Value)
        End If
    End Operator

    ''' <summary>
    ''' Accepts the same three source forms as ValueOf(Of Guid); any other value must already be a
    ''' boxed Guid or the final cast throws InvalidCastException.
    ''' </summary>
    Public Shared Narrowing Operator CType(var As CoreType) As Guid
        If TypeOf (var.Value) Is Guid Then
            Return CType(var.Value, Guid)
        ElseIf TypeOf (var.Value) Is String Then
            Return Guid.Parse(CStr(var.Value))
        ElseIf TypeOf (var.Value) Is Byte() Then
            Return New Guid(CType(var.Value, Byte()))
        Else
            Return CType(var.Value, Guid)
        End If
    End Operator

    ''' <summary>
    ''' Booleans pass through. Strings must read True or False, case-insensitive with surrounding
    ''' whitespace allowed, or Boolean.Parse throws FormatException. Anything else goes to CBool,
    ''' where any nonzero number gives True and zero gives False.
    ''' </summary>
    Public Shared Narrowing Operator CType(var As CoreType) As Boolean
        If TypeOf (var.Value) Is Boolean Then
            Return CBool(var.Value)
        ElseIf TypeOf (var.Value) Is String Then
            Return Boolean.Parse(CStr(var.Value))
        Else
            If IsNumeric(var.Value) Then
            End If
            Return CBool(var.Value)
        End If
    End Operator

    ''' <summary>
    ''' Lets an exception be passed wherever a CoreType is expected; the exception itself becomes
    ''' Value and its runtime type becomes BaseType.
    ''' </summary>
    Public Shared Widening Operator CType(x As Exception) As CoreType
        Return New CoreType(x.GetType, x)
    End Operator

    ''' <summary>
    ''' Value is an Object, so this and the comparisons below are late bound and follow Visual
    ''' Basic's Object operator rules; the result depends on the runtime type stored in Value as
    ''' much as on this overload's parameter type.
    ''' </summary>
    Public Shared Operator =(a As CoreType, b As String) As Boolean
        Return a.Value = b
    End Operator

    Public Shared Operator <>(a As CoreType, b As String) As Boolean
        Return a.Value <> b
    End Operator

    Public Shared Operator =(a As CoreType, b As Integer) As Boolean
        Return a.Value = b
    End Operator

    Public Shared Operator <>(a As CoreType, b As Integer) As Boolean
        Return a.Value <> b
    End Operator

    Public Shared Operator =(a As CoreType, b As Long) As Boolean
        Return a.Value = b
    End Operator

    Public Shared Operator <>(a As CoreType, b As Long) As Boolean
        Return a.Value <> b
    End Operator

    Public Shared Operator =(a As CoreType, b As UInteger) As Boolean
        Return a.Value = b
    End Operator

    Public Shared Operator <>(a As CoreType, b As UInteger) As Boolean
        Return a.Value <> b
    End Operator

    Public Shared Operator =(a As CoreType, b As Short) As Boolean
        Return a.Value = b
    End Operator

    Public Shared Operator <>(a As CoreType, b As Short) As Boolean
        Return a.Value <> b
    End Operator

    ''' <summary>
    ''' A string Value is matched against the member name, so "Basic" equals
    ''' PowershellAuthTypes.Basic; any other Value is compared with the enum boxed again under its
    ''' own type.
    ''' </summary>
    Public Shared Operator =(a As CoreType, b As [Enum]) As Boolean
        If TypeOf (a.Value) Is String Then
            Return a.Value = b.ToString
        Else
            Return a.Value = System.Enum.ToObject(b.GetType, b)
        End If
    End Operator

    ''' <summary>
    ''' Defined as the negation of the enum equality above, so the two operators cannot disagree.
    ''' </summary>
    Public Shared Operator <>(a As CoreType, b As [Enum]) As Boolean
        Return Not a = b
    End Operator

    ''' <summary>
    ''' Compares only the wrapped values; BaseType plays no part.
    ''' </summary>
    Public Shared Operator =(a As CoreType, b As CoreType) As Boolean
        Return a.Value = b.Value
    End Operator

    Public Shared Operator <>(a As CoreType, b As CoreType) As Boolean
        Return a.Value <> b.Value
    End Operator
End Class

''' <summary>
''' The parameterless constructor is private, so every instance is built around a
''' SimplifiedException passed in.
''' </summary>
Public Class TypelessException
    Inherits TypelessObject

    Private _ex As SimplifiedException

    Private Sub New()
    End Sub

    Public Sub New(ex As SimplifiedException)
        _ex = ex
    End Sub

    Public ReadOnly Property Message As String
        Get
            ' Reads through to the wrapped exception; a TypelessException built with Nothing
            ' throws here and in ToString.
            Return _ex.Message
        End Get
    End Property

    Public ReadOnly Property Exception As SimplifiedException
        Get
            Return _ex
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return _ex.ToString
    End Function

End Class

Public Class SimplifiedException
    Inherits Exception

    Private _targetSiteMethodName As String
    ''' <summary>
    ''' Starts empty and is filled by CreateFromException; with no comparer supplied, string keys
    ''' are matched case-sensitively.
    ''' </summary>
    Private _exceptionProperties As New Hashtable

    Private Sub New()
    End Sub

    Public Sub New(Message As String)
        MyBase.New(Message)
    End Sub

    ''' <summary>
    ''' CreateFromException calls this constructor again with the next inner exception. That turns
    ''' the whole chain into SimplifiedException instances and stops when InnerException is Nothing.
    ''' </summary>
    Public Sub New(Message As String, InnerException As Exception)
        MyBase.New(Message, CreateFromException(InnerException))
    End Sub

    Public Property TargetSiteMethodName As String
        Get
            Return _targetSiteMethodName
        End Get
        Set(value As String)
            _targetSiteMethodName = value
        End Set
    End Property

    Public Shared Function CreateFromException(ex As Exception) As SimplifiedException
        ' Returning Nothing here is what ends the recursion through the inner exception chain.
        If ex Is Nothing Then Return Nothing
        Dim simplifiedEx As New SimplifiedException(ex.Message, ex.InnerException)

        ' Writes the private stack-trace field of Exception directly, so StackTrace on the copy
        ' reads "Original Exception of type 'System.InvalidOperationException': " followed by the
        ' original frames; IgnoreCase lets the lowercase name match the field.
        GetType(Exception).GetField("_stacktracestring", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.FlattenHierarchy Or Reflection.BindingFlags.[Public] Or Reflection.BindingFlags.IgnoreCase Or Reflection.BindingFlags.[Instance]).SetValue(simplifiedEx, $"Original Exception of type '{ex.GetType.FullName}': {ex.StackTrace}")
        simplifiedEx.Source = ex.Source
        ' TargetSite is kept only as its signature text, which is why the property loop below
        ' skips TargetSite.
        If Not ex.TargetSite Is Nothing Then simplifiedEx.TargetSiteMethodName = ex.TargetSite.ToString
        ' Public instance fields go through TypelessObject.CreateFromObject before storage, unlike
        ' properties, which are stored as read; a property with the same name as a field
        ' overwrites that entry.
        For Each fld As Reflection.FieldInfo In ex.GetType.GetFields(Reflection.BindingFlags.FlattenHierarchy Or Reflection.BindingFlags.[Public] Or Reflection.BindingFlags.[Instance])
            If TypelessObject.IsTypePrimativeType(fld.FieldType) Then
                simplifiedEx.AdditionalProperties.Item(fld.Name) = TypelessObject.CreateFromObject(fld.GetValue(ex))
            End If
        Next
        For Each prop In ex.GetType.GetProperties(Reflection.BindingFlags.FlattenHierarchy Or Reflection.BindingFlags.[Public] Or Reflection.BindingFlags.[Instance])
            ' Skips write-only and indexed properties, which GetValue cannot read without
            ' arguments, and Data. A getter that throws surfaces as TargetInvocationException and
            ' aborts the whole copy.
            If prop.CanRead AndAlso prop.GetIndexParameters.Length = 0 AndAlso prop.Name <> "Data" AndAlso prop.Name <> "TargetSite" Then
                If TypelessObject.IsTypePrimativeType(prop.PropertyType) Then
                    simplifiedEx.AdditionalProperties.Item(prop.Name) = prop.GetValue(ex)
                End If
                ' A PowerShell ErrorRecord is flattened into strings and simple values under keys
                ' with the fixed prefix "ErrorRecord.", while the property's own key holds the
                ' record's text.
                If prop.PropertyType Is GetType(ErrorRecord) AndAlso prop.GetValue(ex) IsNot Nothing Then
                    With CType(prop.GetValue(ex), ErrorRecord)
                        simplifiedEx.AdditionalProperties.Item(prop.Name) = .ToString

                        If .CategoryInfo Is Nothing = False Then
                            simplifiedEx.AdditionalProperties.Item("ErrorRecord.CategoryInfo.Activity") = .CategoryInfo.Activity
                            ' The category enum is stored by name rather than by number.
                            simplifiedEx.AdditionalProperties.Item("ErrorRecord.CategoryInfo.Category") = .CategoryInfo.Category.ToString
                            simplifiedEx.AdditionalProperties.Item("ErrorRecord.CategoryInfo.Reason") = .CategoryInfo.Reason
                            simplifiedEx.AdditionalProperties.Item("ErrorRecord.CategoryInfo.TargetName") = .CategoryInfo.TargetName
                            simplifiedEx.AdditionalProperties.Item("ErrorRecord.CategoryInfo.TargetType") = .CategoryInfo.TargetType
                        End If

                        If .ErrorDetails Is Nothing = False Then
                            simplifiedEx.AdditionalProperties.Item("ErrorRecord.ErrorDetails.Message") = .ErrorDetails.Message
                            simplifiedEx.AdditionalProperties.Item("ErrorRecord.ErrorDetails.RecommendedAction") = .ErrorDetails.RecommendedAction
                        End If

                        If .Exception Is Nothing = False Then simplifiedEx.AdditionalProperties.Item("ErrorRecord.Exception") = .Exception.ToString

                        simplifiedEx.AdditionalProperties.Item("ErrorRecord.FullyQualifiedErrorId") = .FullyQualifiedErrorId

                        If .InvocationInfo Is Nothing = False Then
                            ' InvocationInfo is stored whole as text and also member by member;
                            ' numeric members such as HistoryId and ScriptLineNumber keep their
                            ' numeric types.
                            simplifiedEx.AdditionalProperties.Item("ErrorRecord.InvocationInfo") = .InvocationInfo.ToString
                            simplifiedEx.AdditionalProperties.Item("ErrorRecord.InvocationInfo.CommandOrigin") = .InvocationInfo.CommandOrigin.ToString
                            simplifiedEx.AdditionalProperties.Item("ErrorRecord.InvocationInfo.ExpectingInput") = .InvocationInfo.ExpectingInput
                            simplifiedEx.AdditionalProperties.Item("ErrorRecord.InvocationInfo.HistoryId") = .InvocationInfo.HistoryId
                            simplifiedEx.AdditionalProperties.Item("ErrorRecord.InvocationInfo.InvocationName") = .InvocationInfo.InvocationName
                            simplifiedEx.AdditionalProperties.Item("ErrorRecord.InvocationInfo.Line") = .InvocationInfo.Line
                            simplifiedEx.AdditionalProperties.Item("ErrorRecord.InvocationInfo.OffsetInLine") = .InvocationInfo.OffsetInLine
                            simplifiedEx.AdditionalProperties.Item("ErrorRecord.InvocationInfo.PipelineLength") = .InvocationInfo.PipelineLength
                            simplifiedEx.AdditionalProperties.Item("ErrorRecord.InvocationInfo.PipelinePosition") = .InvocationInfo.PipelinePosition
                            simplifiedEx.AdditionalProperties.Item("ErrorRecord.InvocationInfo.PositionMessage") = .InvocationInfo.PositionMessage
                            simplifiedEx.AdditionalProperties.Item("ErrorRecord.InvocationInfo.ScriptLineNumber") = .InvocationInfo.ScriptLineNumber
                            simplifiedEx.AdditionalProperties.Item("ErrorRecord.InvocationInfo.ScriptName") = .InvocationInfo.ScriptName
                        End If
                    End With
                End If
            End If
        Next
        Return simplifiedEx
    End Function

    ''' <summary>
    ''' The setter replaces the whole table, so entries gathered by CreateFromException are lost
    ''' unless the new table carries them.
    ''' </summary>
    Public Property AdditionalProperties As Hashtable
        Get
            Return _exceptionProperties
        End Get
        Set(value As Hashtable)
            _exceptionProperties = value
        End Set
    End Property
End Class
