' Turns one filter, given at run time as a property name, its Type, a FilterOperator and a boxed
' value, into a step of the condition held in the shared _cond object. The indexed Prop property
' first appends a GetValue fragment for the property to _cond.sql. It then picks a branch by
' comparing valueType with a fixed list of primitive, DateTime, Guid and String types and their
' Nullable forms. Inside a branch the operator chooses which call on a new operator helper
' receives the converted value, and that call's ContinueOrEnd is returned so the caller can keep
' chaining. The Regex import serves only the pattern casts in the String branch.
Imports System.Text.RegularExpressions

Partial Public Class Condition(Of ObjectType)

    Partial Public Class __

        ' Methods for helping to build the SQL query
        Partial Public Class PropName

            ''' <summary>
            ''' property name of the object model
            ''' </summary>
            ''' <param name="name">property name</param>
            Default Public Overloads ReadOnly Property Prop(name$, valueType As Type, [operator] As FilterOperator, propValue As Object) As ContinueOrEnd
                Get
                    ' continuation stays Nothing when valueType matches no branch or the operator has
                    ' no Case in the chosen branch. Enum, Char and any other unlisted type all
                    ' end this way. Types are compared by identity with Is, so a derived type
                    ' never matches a listed one.
                    Dim continuation As ContinueOrEnd

                    ' The fragment is appended before the type is examined, so it stays in
                    ' _cond.sql even when no branch or Case matches, or when a conversion below
                    ' throws. For name = "Age" the entry is GetValue([obj], 'Age') with a trailing
                    ' space, and name is placed between the single quotes as given.
                    _cond.sql.Add($"GetValue([obj], '{name}') ")

                    ' boolean operators
                    If valueType Is GetType(Boolean) OrElse valueType Is GetType(Boolean?) Then
                        ' Booleans accept only Equal and NotEqual here, so NumericEqual,
                        ' NumericNotEqual and every ordering operator reach no Case and leave
                        ' continuation as Nothing.
                        Select Case [operator]
                            ' CBool follows Visual Basic rules: Nothing becomes False, any nonzero
                            ' number True, and a String such as "True" is parsed. A Boolean?
                            ' filter with no value is therefore compared against False.
                            Case FilterOperator.Equal : continuation = (New BooleanOperator(_cond))(CBool(propValue))
                            Case FilterOperator.NotEqual : continuation = New BooleanOperator(_cond).IsNotEqualTo(CBool(propValue))
                        End Select

                        ' number operators
                    ElseIf valueType Is GetType(Byte) OrElse valueType Is GetType(Byte?) Then
                        ' Each numeric branch maps the same six operations. Equal and NumericEqual
                        ' share the helper's default member, NotEqual and NumericNotEqual share
                        ' IsNotEqualTo, and each ordering operator has its own method. The
                        ' helper's type argument matches the conversion function, so the value
                        ' arrives already typed.
                        Select Case [operator]
                            ' CByte checks range and rounds halves to even. 300 throws
                            ' OverflowException, 2.5 becomes 2, and Nothing becomes 0, so a Byte?
                            ' filter with no value is compared against 0.
                            Case FilterOperator.Equal, FilterOperator.NumericEqual : continuation = (New NumericOperator(Of Byte)(_cond))(CByte(propValue))
                            Case FilterOperator.NotEqual, FilterOperator.NumericNotEqual : continuation = New NumericOperator(Of Byte)(_cond).IsNotEqualTo(CByte(propValue))
                            Case FilterOperator.GreaterThan : continuation = New NumericOperator(Of Byte)(_cond).IsGreaterThan(CByte(propValue))
                            Case FilterOperator.GreaterThanOrEqual : continuation = New NumericOperator(Of Byte)(_cond).IsGreaterThanOrEqualTo(CByte(propValue))
                            Case FilterOperator.LessThan : continuation = New NumericOperator(Of Byte)(_cond).IsLessThan(CByte(propValue))
                            Case FilterOperator.LessThanOrEqual : continuation = New NumericOperator(Of Byte)(_cond).IsLessThanOrEqualTo(CByte(propValue))
                        End Select
                    ElseIf valueType Is GetType(SByte) OrElse valueType Is GetType(SByte?) Then
                        Select Case [operator]
                            ' CSByte accepts -128 through 127. A value of 200 throws
                            ' OverflowException before any helper is built, leaving only the
                            ' GetValue fragment in _cond.sql.
                            Case FilterOperator.Equal, FilterOperator.NumericEqual : continuation = (New NumericOperator(Of SByte)(_cond))(CSByte(propValue))
                            Case FilterOperator.NotEqual, FilterOperator.NumericNotEqual : continuation = New NumericOperator(Of SByte)(_cond).IsNotEqualTo(CSByte(propValue))
                            Case FilterOperator.GreaterThan : continuation = New NumericOperator(Of SByte)(_cond).IsGreaterThan(CSByte(propValue))
                            Case FilterOperator.GreaterThanOrEqual : continuation = New NumericOperator(Of SByte)(_cond).IsGreaterThanOrEqualTo(CSByte(propValue))
                            Case FilterOperator.LessThan : continuation = New NumericOperator(Of SByte)(_cond).IsLessThan(CSByte(propValue))
                            Case FilterOperator.LessThanOrEqual : continuation = New NumericOperator(Of SByte)(_cond).IsLessThanOrEqualTo(CSByte(propValue))
                        End Select
                    ElseIf valueType Is GetType(Int16) OrElse valueType Is GetType(Int16?) Then
                        Select Case [operator]
                            ' CShort also parses strings by Visual Basic rules, so a boxed "7"
                            ' becomes 7 and "x" throws InvalidCastException.
                            Case FilterOperator.Equal, FilterOperator.NumericEqual : continuation = (New NumericOperator(Of Int16)(_cond))(CShort(propValue))
                            Case FilterOperator.NotEqual, FilterOperator.NumericNotEqual : continuation = New NumericOperator(Of Int16)(_cond).IsNotEqualTo(CShort(propValue))
                            Case FilterOperator.GreaterThan : continuation = New NumericOperator(Of Int16)(_cond).IsGreaterThan(CShort(propValue))
                            Case FilterOperator.GreaterThanOrEqual : continuation = New NumericOperator(Of Int16)(_cond).IsGreaterThanOrEqualTo(CShort(propValue))
                            Case FilterOperator.LessThan : continuation = New NumericOperator(Of Int16)(_cond).IsLessThan(CShort(propValue))
                            Case FilterOperator.LessThanOrEqual : continuation = New NumericOperator(Of Int16)(_cond).IsLessThanOrEqualTo(CShort(propValue))
                        End Select
                    ElseIf valueType Is GetType(UInt16) OrElse valueType Is GetType(UInt16?) Then
                        Select Case [operator]
                            ' For unsigned targets a negative input such as -1 throws
                            ' OverflowException instead of wrapping around.
                            Case FilterOperator.Equal, FilterOperator.NumericEqual : continuation = (New NumericOperator(Of UInt16)(_cond))(CUShort(propValue))
                            Case FilterOperator.NotEqual, FilterOperator.NumericNotEqual : continuation = New NumericOperator(Of UInt16)(_cond).IsNotEqualTo(CUShort(propValue))
                            Case FilterOperator.GreaterThan : continuation = New NumericOperator(Of UInt16)(_cond).IsGreaterThan(CUShort(propValue))
                            Case FilterOperator.GreaterThanOrEqual : continuation = New NumericOperator(Of UInt16)(_cond).IsGreaterThanOrEqualTo(CUShort(propValue))
                            Case FilterOperator.LessThan : continuation = New NumericOperator(Of UInt16)(_cond).IsLessThan(CUShort(propValue))
                            Case FilterOperator.LessThanOrEqual : continuation = New NumericOperator(Of UInt16)(_cond).IsLessThanOrEqualTo(CUShort(propValue))
                        End Select
                    ElseIf valueType Is GetType(Int32) OrElse valueType Is GetType(Int32?) Then
                        Select Case [operator]
                            ' CInt rounds halves to even: 2.5 becomes 2 and 3.5 becomes 4, so a
                            ' fractional filter value is compared only after rounding.
                            Case FilterOperator.Equal, FilterOperator.NumericEqual : continuation = (New NumericOperator(Of Int32)(_cond))(CInt(propValue))
                            Case FilterOperator.NotEqual, FilterOperator.NumericNotEqual : continuation = New NumericOperator(Of Int32)(_cond).IsNotEqualTo(CInt(propValue))
                            Case FilterOperator.GreaterThan : continuation = New NumericOperator(Of Int32)(_cond).IsGreaterThan(CInt(propValue))
                            Case FilterOperator.GreaterThanOrEqual : continuation = New NumericOperator(Of Int32)(_cond).IsGreaterThanOrEqualTo(CInt(propValue))
                            Case FilterOperator.LessThan : continuation = New NumericOperator(Of Int32)(_cond).IsLessThan(CInt(propValue))
                            Case FilterOperator.LessThanOrEqual : continuation = New NumericOperator(Of Int32)(_cond).IsLessThanOrEqualTo(CInt(propValue))
                        End Select
                    ElseIf valueType Is GetType(UInt32) OrElse valueType Is GetType(UInt32?) Then
                        Select Case [operator]
                            ' CUInt accepts 0 through 4294967295, and any value outside that range
                            ' throws OverflowException.
                            Case FilterOperator.Equal, FilterOperator.NumericEqual : continuation = (New NumericOperator(Of UInt32)(_cond))(CUInt(propValue))
                            Case FilterOperator.NotEqual, FilterOperator.NumericNotEqual : continuation = New NumericOperator(Of UInt32)(_cond).IsNotEqualTo(CUInt(propValue))
                            Case FilterOperator.GreaterThan : continuation = New NumericOperator(Of UInt32)(_cond).IsGreaterThan(CUInt(propValue))
                            Case FilterOperator.GreaterThanOrEqual : continuation = New NumericOperator(Of UInt32)(_cond).IsGreaterThanOrEqualTo(CUInt(propValue))
                            Case FilterOperator.LessThan : continuation = New NumericOperator(Of UInt32)(_cond).IsLessThan(CUInt(propValue))
                            Case FilterOperator.LessThanOrEqual : continuation = New NumericOperator(Of UInt32)(_cond).IsLessThanOrEqualTo(CUInt(propValue))
                        End Select
                    ElseIf valueType Is GetType(Int64) OrElse valueType Is GetType(Int64?) Then
                        Select Case [operator]
                            ' CLng widens boxed Integer, Short or Byte inputs, so a boxed Integer
                            ' 5 reaches the Int64 helper as 5L.
                            Case FilterOperator.Equal, FilterOperator.NumericEqual : continuation = (New NumericOperator(Of Int64)(_cond))(CLng(propValue))
                            Case FilterOperator.NotEqual, FilterOperator.NumericNotEqual : continuation = New NumericOperator(Of Int64)(_cond).IsNotEqualTo(CLng(propValue))
                            Case FilterOperator.GreaterThan : continuation = New NumericOperator(Of Int64)(_cond).IsGreaterThan(CLng(propValue))
                            Case FilterOperator.GreaterThanOrEqual : continuation = New NumericOperator(Of Int64)(_cond).IsGreaterThanOrEqualTo(CLng(propValue))
                            Case FilterOperator.LessThan : continuation = New NumericOperator(Of Int64)(_cond).IsLessThan(CLng(propValue))
                            Case FilterOperator.LessThanOrEqual : continuation = New NumericOperator(Of Int64)(_cond).IsLessThanOrEqualTo(CLng(propValue))
                        End Select
                    ElseIf valueType Is GetType(UInt64) OrElse valueType Is GetType(UInt64?) Then
                        Select Case [operator]
                            ' CULng accepts 0 through 18446744073709551615, and any negative input
                            ' throws OverflowException.
                            Case FilterOperator.Equal, FilterOperator.NumericEqual : continuation = (New NumericOperator(Of UInt64)(_cond))(CULng(propValue))
                            Case FilterOperator.NotEqual, FilterOperator.NumericNotEqual : continuation = New NumericOperator(Of UInt64)(_cond).IsNotEqualTo(CULng(propValue))
                            Case FilterOperator.GreaterThan : continuation = New NumericOperator(Of UInt64)(_cond).IsGreaterThan(CULng(propValue))
                            Case FilterOperator.GreaterThanOrEqual : continuation = New NumericOperator(Of UInt64)(_cond).IsGreaterThanOrEqualTo(CULng(propValue))
                            Case FilterOperator.LessThan : continuation = New NumericOperator(Of UInt64)(_cond).IsLessThan(CULng(propValue))
                            Case FilterOperator.LessThanOrEqual : continuation = New NumericOperator(Of UInt64)(_cond).IsLessThanOrEqualTo(CULng(propValue))
                        End Select
                    ElseIf valueType Is GetType(Single) OrElse valueType Is GetType(Single?) Then
                        Select Case [operator]
                            ' CSng narrows a boxed Double to single precision, so 0.1 reaches the
                            ' helper as the nearest Single value, not as the Double that was
                            ' passed in.
                            Case FilterOperator.Equal, FilterOperator.NumericEqual : continuation = (New NumericOperator(Of Single)(_cond))(CSng(propValue))
                            Case FilterOperator.NotEqual, FilterOperator.NumericNotEqual : continuation = New NumericOperator(Of Single)(_cond).IsNotEqualTo(CSng(propValue))
                            Case FilterOperator.GreaterThan : continuation = New NumericOperator(Of Single)(_cond).IsGreaterThan(CSng(propValue))
                            Case FilterOperator.GreaterThanOrEqual : continuation = New NumericOperator(Of Single)(_cond).IsGreaterThanOrEqualTo(CSng(propValue))
                            Case FilterOperator.LessThan : continuation = New NumericOperator(Of Single)(_cond).IsLessThan(CSng(propValue))
                            Case FilterOperator.LessThanOrEqual : continuation = New NumericOperator(Of Single)(_cond).IsLessThanOrEqualTo(CSng(propValue))
                        End Select
                    ElseIf valueType Is GetType(Double) OrElse valueType Is GetType(Double?) Then
                        Select Case [operator]
                            ' CDbl widens integer and Single inputs. A String such as "1.5" is
                            ' parsed with the current culture's number format.
                            Case FilterOperator.Equal, FilterOperator.NumericEqual : continuation = (New NumericOperator(Of Double)(_cond))(CDbl(propValue))
                            Case FilterOperator.NotEqual, FilterOperator.NumericNotEqual : continuation = New NumericOperator(Of Double)(_cond).IsNotEqualTo(CDbl(propValue))
                            Case FilterOperator.GreaterThan : continuation = New NumericOperator(Of Double)(_cond).IsGreaterThan(CDbl(propValue))
                            Case FilterOperator.GreaterThanOrEqual : continuation = New NumericOperator(Of Double)(_cond).IsGreaterThanOrEqualTo(CDbl(propValue))
                            Case FilterOperator.LessThan : continuation = New NumericOperator(Of Double)(_cond).IsLessThan(CDbl(propValue))
                            Case FilterOperator.LessThanOrEqual : continuation = New NumericOperator(Of Double)(_cond).IsLessThanOrEqualTo(CDbl(propValue))
                        End Select
                    ElseIf valueType Is GetType(Decimal) OrElse valueType Is GetType(Decimal?) Then
                        Select Case [operator]
                            ' CDec keeps decimal digits exactly, so 0.1D stays 0.1. A boxed Double
                            ' is first converted to the nearest Decimal.
                            Case FilterOperator.Equal, FilterOperator.NumericEqual : continuation = (New NumericOperator(Of Decimal)(_cond))(CDec(propValue))
                            Case FilterOperator.NotEqual, FilterOperator.NumericNotEqual : continuation = New NumericOperator(Of Decimal)(_cond).IsNotEqualTo(CDec(propValue))
                            Case FilterOperator.GreaterThan : continuation = New NumericOperator(Of Decimal)(_cond).IsGreaterThan(CDec(propValue))
                            Case FilterOperator.GreaterThanOrEqual : continuation = New NumericOperator(Of Decimal)(_cond).IsGreaterThanOrEqualTo(CDec(propValue))
                            Case FilterOperator.LessThan : continuation = New NumericOperator(Of Decimal)(_cond).IsLessThan(CDec(propValue))
                            Case FilterOperator.LessThanOrEqual : continuation = New NumericOperator(Of Decimal)(_cond).IsLessThanOrEqualTo(CDec(propValue))
                        End Select
                    ElseIf valueType Is GetType(Boolean) OrElse valueType Is GetType(Boolean?) Then
                        Select Case [operator]
                            Case FilterOperator.Equal, FilterOperator.NumericEqual : continuation = (New BooleanOperator(_cond))(CBool(propValue))
                            Case FilterOperator.NotEqual, FilterOperator.NumericNotEqual : continuation = New BooleanOperator(_cond).IsNotEqualTo(CBool(propValue))
                        End Select
                    ElseIf valueType Is GetType(DateTime) OrElse valueType Is GetType(DateTime?) Then
                        Select Case [operator]
                            ' DateTime uses the same six-way mapping with the non-generic
                            ' DateOperator. CDate parses a String with the current culture, and
                            ' Nothing becomes the default Date, so a DateTime? filter with no
                            ' value is compared against that minimum date.
                            Case FilterOperator.Equal, FilterOperator.NumericEqual : continuation = (New DateOperator(_cond))(CDate(propValue))
                            Case FilterOperator.NotEqual, FilterOperator.NumericNotEqual : continuation = New DateOperator(_cond).IsNotEqualTo(CDate(propValue))
                            Case FilterOperator.GreaterThan : continuation = New DateOperator(_cond).IsGreaterThan(CDate(propValue))
                            Case FilterOperator.GreaterThanOrEqual : continuation = New DateOperator(_cond).IsGreaterThanOrEqualTo(CDate(propValue))
                            Case FilterOperator.LessThan : continuation = New DateOperator(_cond).IsLessThan(CDate(propValue))
                            Case FilterOperator.LessThanOrEqual : continuation = New DateOperator(_cond).IsLessThanOrEqualTo(CDate(propValue))
                        End Select
                    ElseIf valueType Is GetType(Guid) OrElse valueType Is GetType(Guid?) Then
                        Select Case [operator]
                            ' CType unboxes propValue and needs a boxed Guid; a Guid written
                            ' as a String throws InvalidCastException. Only equality and
                            ' inequality are offered, so ordering operators leave continuation as
                            ' Nothing.
                            Case FilterOperator.Equal, FilterOperator.NumericEqual : continuation = (New GuidOperator(_cond))(CType(propValue, Guid))
                            Case FilterOperator.NotEqual, FilterOperator.NumericNotEqual : continuation = New GuidOperator(_cond).IsNotEqualTo(CType(propValue, Guid))
                        End Select
                    ElseIf valueType Is GetType(String) Then
                        ' String has no Nullable form, so only GetType(String) is tested. Unlike
                        ' the value-type branches, NumericEqual and NumericNotEqual have no Case
                        ' here, and StringOperator also receives the property name.
                        Select Case [operator]
                            ' Equal and NotEqual pass False as the third argument, while CaseEqual
                            ' and CaseNotEqual pass True. Every string call passes the backtick
                            ' character as its second argument. CStr leaves Nothing as Nothing.
                            Case FilterOperator.Equal : continuation = (New StringOperator(_cond, name))(CStr(propValue), "`"c, False)
                            Case FilterOperator.NotEqual : continuation = New StringOperator(_cond, name).IsNotEqualTo(CStr(propValue), "`"c, False)
                            Case FilterOperator.CaseEqual : continuation = (New StringOperator(_cond, name))(CStr(propValue), "`"c, True)
                            Case FilterOperator.CaseNotEqual : continuation = New StringOperator(_cond, name).IsNotEqualTo(CStr(propValue), "`"c, True)
                            Case FilterOperator.Match : _cond.sql.RemoveAt(_cond.sql.Count - 1) : continuation = (New StringRegexOperator(_cond, name))(CType(propValue, Regex), "`"c)
                            Case FilterOperator.NotMatch : _cond.sql.RemoveAt(_cond.sql.Count - 1) : continuation = New StringRegexOperator(_cond, name).NotMatch(CType(propValue, Regex), "`"c)
                            ' These calls take no case argument, so the Regex object passed in is
                            ' the only input that can differ from the Match and NotMatch pair.
                            Case FilterOperator.CaseMatch : _cond.sql.RemoveAt(_cond.sql.Count - 1) : continuation = (New StringRegexOperator(_cond, name))(CType(propValue, Regex), "`"c)
                            Case FilterOperator.CaseNotMatch : _cond.sql.RemoveAt(_cond.sql.Count - 1) : continuation = New StringRegexOperator(_cond, name).NotMatch(CType(propValue, Regex), "`"c)
                        End Select
                    End If

                    ' The result comes from the helper call of the chosen Case, built on the same
                    ' _cond. If no branch or Case matched, Nothing comes back while the GetValue
                    ' fragment stays in _cond.sql.
                    Return continuation
                End Get
            End Property
        End Class
    End Class
End Class
