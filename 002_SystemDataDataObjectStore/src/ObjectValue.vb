''' <summary>
''' Wraps one value in a single Object property so that numbers, dates, GUIDs, chars, byte arrays,
''' lists and DataObject instances can all pass through one type. Each inbound widening operator
''' just calls the matching constructor, and each outbound operator converts Value with the matching
''' VB conversion function. Reading a value back as a type other than the one stored depends on that
''' conversion and can throw InvalidCastException, FormatException or OverflowException. Two types
''' are reshaped by their constructors: a DateTime is kept as its Ticks (a Long) and a byte array as
''' a Base64 string, and their outbound operators undo that.
''' </summary>
Public Class ObjectValue
    Public Property Value As Object
    Sub New(ByVal value As String) 'string
        Me.Value = value
    End Sub
    ''' <summary>
    ''' Delegates to the wrapped value, so a Nothing Value raises NullReferenceException here.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me.Value.ToString
    End Function
    Public Shared Widening Operator CType(ByVal value As String) As ObjectValue
        Return New ObjectValue(value)
    End Operator
    Public Shared Widening Operator CType(ByVal var As ObjectValue) As String
        Return CStr(var.Value)
    End Operator

    Sub New(ByVal value As Integer) 'int
        Me.Value = value
    End Sub
    Public Shared Widening Operator CType(ByVal value As Integer) As ObjectValue
        Return New ObjectValue(value)
    End Operator
    Public Shared Widening Operator CType(ByVal var As ObjectValue) As Integer
        ' CInt accepts any convertible content, so a stored Long above Integer.MaxValue throws
        ' OverflowException, and a stored string such as "42" is parsed.
        Return CInt(var.Value)
    End Operator

    Sub New(ByVal value As Long) 'long
        Me.Value = value
    End Sub
    Public Shared Widening Operator CType(ByVal value As Long) As ObjectValue
        Return New ObjectValue(value)
    End Operator
    Public Shared Widening Operator CType(ByVal var As ObjectValue) As Long
        Return CLng(var.Value)
    End Operator

    Sub New(ByVal value As UInteger) 'uint
        Me.Value = value
    End Sub
    Public Shared Widening Operator CType(ByVal value As UInteger) As ObjectValue
        Return New ObjectValue(value)
    End Operator
    Public Shared Widening Operator CType(ByVal var As ObjectValue) As UInteger
        Return CUInt(var.Value)
    End Operator

    Sub New(ByVal value As ULong) 'ulong
        Me.Value = value
    End Sub
    Public Shared Widening Operator CType(ByVal value As ULong) As ObjectValue
        Return New ObjectValue(value)
    End Operator
    Public Shared Widening Operator CType(ByVal var As ObjectValue) As ULong
        Return CULng(var.Value)
    End Operator


    Sub New(ByVal value As Short) 'short
        Me.Value = value
    End Sub
    Public Shared Widening Operator CType(ByVal value As Short) As ObjectValue
        Return New ObjectValue(value)
    End Operator
    Public Shared Widening Operator CType(ByVal var As ObjectValue) As Short
        Return CShort(var.Value)
    End Operator

    Sub New(ByVal value As UShort) 'ushort
        Me.Value = value
    End Sub
    Public Shared Widening Operator CType(ByVal value As UShort) As ObjectValue
        Return New ObjectValue(value)
    End Operator
    Public Shared Widening Operator CType(ByVal var As ObjectValue) As UShort
        Return CUShort(var.Value)
    End Operator

    Sub New(ByVal value As Byte) 'byte
        Me.Value = value
    End Sub
    Public Shared Widening Operator CType(ByVal value As Byte) As ObjectValue
        Return New ObjectValue(value)
    End Operator
    Public Shared Widening Operator CType(ByVal var As ObjectValue) As Byte
        Return CByte(var.Value)
    End Operator

    Sub New(ByVal value As SByte) 'sbyte
        Me.Value = value
    End Sub
    Public Shared Widening Operator CType(ByVal value As SByte) As ObjectValue
        Return New ObjectValue(value)
    End Operator
    Public Shared Widening Operator CType(ByVal var As ObjectValue) As SByte
        Return CSByte(var.Value)
    End Operator

    Sub New(ByVal value As Single) 'float
        Me.Value = value
    End Sub
    Public Shared Widening Operator CType(ByVal value As Single) As ObjectValue
        Return New ObjectValue(value)
    End Operator
    Public Shared Widening Operator CType(ByVal var As ObjectValue) As Single
        Return CSng(var.Value)
    End Operator

    Sub New(ByVal value As Double) 'double
        Me.Value = value
    End Sub
    Public Shared Widening Operator CType(ByVal value As Double) As ObjectValue
        Return New ObjectValue(value)
    End Operator
    Public Shared Widening Operator CType(ByVal var As ObjectValue) As Double
        Return CDbl(var.Value)
    End Operator

    Sub New(ByVal value As Decimal) 'decimal
        Me.Value = value
    End Sub
    Public Shared Widening Operator CType(ByVal value As Decimal) As ObjectValue
        Return New ObjectValue(value)
    End Operator
    Public Shared Widening Operator CType(ByVal var As ObjectValue) As Decimal
        Return CDec(var.Value)
    End Operator

    Sub New(ByVal value As DateTime) 'datetime
        ' Only the tick count is kept, so DateTimeKind is lost. For example, one second after
        ' DateTime.MinValue is stored as 10000000.
        Me.Value = value.Ticks
    End Sub
    Public Shared Widening Operator CType(ByVal value As DateTime) As ObjectValue
        Return New ObjectValue(value)
    End Operator
    Public Shared Widening Operator CType(ByVal var As ObjectValue) As DateTime
        ' Rebuilds the date from the stored Long ticks, so the result always has Kind Unspecified.
        ' Value must hold something CLng can convert.
        Return New DateTime(CLng(var.Value))
    End Operator

    Sub New(ByVal value As Guid) 'guid
        Me.Value = value
    End Sub
    Public Shared Widening Operator CType(ByVal value As Guid) As ObjectValue
        Return New ObjectValue(value)
    End Operator
    Public Shared Widening Operator CType(ByVal var As ObjectValue) As Guid
        ' This unboxes rather than parses, so Value must already hold a Guid; a Guid in string
        ' form throws InvalidCastException.
        Return CType(var.Value, Guid)
    End Operator

    Sub New(ByVal value As Char) 'char
        Me.Value = value
    End Sub
    Public Shared Widening Operator CType(ByVal value As Char) As ObjectValue
        Return New ObjectValue(value)
    End Operator
    Public Shared Widening Operator CType(ByVal var As ObjectValue) As Char
        ' When Value holds a String, CChar returns only its first character.
        Return CChar(var.Value)
    End Operator


    Sub New(ByVal value() As Byte) 'Byte()
        ' A Nothing or empty array is stored as an empty string, so both read back as an empty
        ' array, never Nothing. The bytes {1,2,3} are stored as "AQID".
        If value Is Nothing OrElse value.Length = 0 Then
            Me.Value = ""
        Else
            Me.Value = Convert.ToBase64String(value)
        End If
    End Sub
    Public Shared Widening Operator CType(ByVal value() As Byte) As ObjectValue
        Return New ObjectValue(value)
    End Operator
    Public Shared Widening Operator CType(ByVal var As ObjectValue) As Byte()
        ' A Nothing or empty Value yields an empty array. Any other text is decoded as Base64, and
        ' text that is not valid Base64 throws FormatException.
        If var.Value Is Nothing OrElse var.Value = "" Then
            Return {}
        Else
            Return Convert.FromBase64String(var.Value.ToString)
        End If

    End Operator

    ''' <summary>
    ''' Lists and DataObject values only have constructors in this class and no conversion operator,
    ''' so they must be wrapped with New and read through Value.
    ''' </summary>
    Sub New(ByVal value As IList(Of ObjectValue))
        Me.Value = value
    End Sub
    Sub New(ByVal value As DataObject)
        Me.Value = value
    End Sub

End Class
