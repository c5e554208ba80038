' Builds a parameterised SQL WHERE clause through a fluent chain: each property read appends text
' to a shared fragment list and returns the next step type, so the types available at each point
' limit what may follow. A chain starts from Where, StartGroup or Options on the outer class, and
' each of these creates a fresh __.Condition. That Condition holds the fragment list, a
' value-to-name parameter dictionary and the date format option, and the same instance is passed
' by reference through every later step. Operator types register a value as a parameter and append
' the comparison. They then return ContinueOrEnd, or ContinueOrEndGroup inside parentheses, which
' joins further tests with AND, OR, AND NOT or OR NOT. EndCondition ends the chain: it joins the
' fragments into SQL text and pairs each parameter name with its value.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices

Partial Public Class Condition(Of ObjectType)

    ''' <summary>
    ''' Returns a bare Condition that only records the date option. Its instance Where and
    ''' StartGroup then start a new clause carrying that option, whereas the shared Where and
    ''' StartGroup below always use the DatesAsTicks default.
    ''' </summary>
    Public Shared ReadOnly Property Options(Optional DateOption As __.DateOptions = __.DateOptions.DatesAsTicks) As __.Condition
        Get
            Dim newCond As New __.Condition
            newCond.DateOption = DateOption
            Return newCond
        End Get
    End Property

    ''' <summary>
    ''' Each read creates a new Condition, so separate chains never share fragments or parameters,
    ''' and the clause text always begins with "WHERE ".
    ''' </summary>
    Public Shared ReadOnly Property [Where] As __.PropName
        Get
            Dim newCond As New __.Condition
            newCond.sql.Add("WHERE ")
            Return New __.PropName(newCond)
        End Get
    End Property

    ''' <summary>
    ''' Writes only "WHERE " here; the opening parenthesis comes from GroupStart.Where or
    ''' GroupStart.StartGroup, so StartGroup.Where yields "WHERE " followed by "( ".
    ''' </summary>
    Public Shared ReadOnly Property StartGroup As __.GroupStart
        Get
            Dim newCond As New __.Condition
            newCond.sql.Add("WHERE ")
            Return New __.GroupStart(newCond)
        End Get
    End Property

    Partial Public Class __

        ''' <summary>
        ''' Mutable state for one clause under construction. Every step object holds a reference to
        ''' this same instance, so the order in which properties are read is the order of the text
        ''' in the SQL.
        ''' </summary>
        Public Class Condition
            ''' <summary>
            ''' Fragments in append order. EndCondition.SQL joins them with single spaces, so padded
            ''' fragments such as " AND " end up with doubled spaces, which SQL treats like single
            ''' ones.
            ''' </summary>
            Friend sql As New List(Of String)
            Friend params As New Dictionary(Of Object, String)
            ''' <summary>
            ''' Read by the date operators on every comparison. It defaults to DatesAsTicks, and
            ''' Options sets it from its argument.
            ''' </summary>
            Friend DateOption As DateOptions = DateOptions.DatesAsTicks

            Friend Sub New()
            End Sub

            ''' <summary>
            ''' Shares, rather than copies, the sql list and params dictionary of cond, so an append
            ''' through either object shows up in both.
            ''' </summary>
            Friend Sub New(cond As Condition)
                Me.sql = cond.sql
                Me.params = cond.params
            End Sub

            ''' <summary>
            ''' Starts a fresh clause that inherits this instance's DateOption and leaves this
            ''' object's own sql and params untouched; this is how Options carries a date format
            ''' into a new chain.
            ''' </summary>
            Public ReadOnly Property [Where] As PropName
                Get
                    Dim newCond As New Condition
                    newCond.DateOption = Me.DateOption
                    newCond.sql.Add("WHERE ")
                    Return New PropName(newCond)
                End Get
            End Property

            ''' <summary>
            ''' Like Where, but returns GroupStart so the clause can open with a parenthesised
            ''' group.
            ''' </summary>
            Public ReadOnly Property StartGroup As GroupStart
                Get
                    Dim newCond As New Condition
                    newCond.DateOption = Me.DateOption
                    newCond.sql.Add("WHERE ")
                    Return New GroupStart(newCond)
                End Get
            End Property

        End Class

        <EditorBrowsable(EditorBrowsableState.Never)>
        Public Class EndCondition
            Friend _cond As Condition

            Friend Sub New(cond As Condition)
                Me._cond = cond
            End Sub

            Public ReadOnly Property SQL As String
                Get
                    ' Example: the fragments "WHERE ", "( " and ")" join to "WHERE  (  )".
                    Return String.Join(" ", _cond.sql)
                End Get
            End Property

            ''' <summary>
            ''' Turns each value-to-name dictionary entry into an (ID, Value) pair. Values appear as
            ''' they were stored: tick counts as Long, formatted dates as String and flags as
            ''' Boolean.
            ''' </summary>
            Public ReadOnly Property Paramerers As (ID As String, Value As Object)()
                Get
                    Dim list As New List(Of (String, Object))
                    For Each p In _cond.params
                        list.Add((p.Value, p.Key))
                    Next
                    Return list.ToArray
                End Get
            End Property

            ''' <summary>
            ''' These three overrides only delegate to the base class; the attribute hides them from
            ''' the editor's completion list, so only SQL and Paramerers are offered at the end of
            ''' the chain.
            ''' </summary>
            <EditorBrowsable(EditorBrowsableState.Never)>
            Public Overrides Function ToString() As String
                Return MyBase.ToString()
            End Function

            <EditorBrowsable(EditorBrowsableState.Never)>
            Public Overrides Function Equals(obj As Object) As Boolean
                Return MyBase.Equals(obj)
            End Function

            <EditorBrowsable(EditorBrowsableState.Never)>
            Public Overrides Function GetHashCode() As Integer
                Return MyBase.GetHashCode()
            End Function

        End Class

        <EditorBrowsable(EditorBrowsableState.Never)>
        Public Class ContinueOrEnd
            Private _cond As Condition

            Friend Sub New(cond As Condition)
                Me._cond = cond
            End Sub

            ''' <summary>
            ''' Appends nothing; the clause is taken exactly as built so far.
            ''' </summary>
            Public ReadOnly Property EndCondition As EndCondition
                Get
                    Return New EndCondition(_cond)
                End Get
            End Property

            Public ReadOnly Property [And] As PropName
                Get
                    ' Padding on both sides keeps the keyword apart from the preceding parameter
                    ' name and from the text that follows.
                    _cond.sql.Add(" AND ")
                    Return New PropName(_cond)
                End Get
            End Property

            Public ReadOnly Property [Or] As PropName
                Get
                    _cond.sql.Add(" OR ")
                    Return New PropName(_cond)
                End Get
            End Property

            Public ReadOnly Property AndNot As PropName
                Get
                    ' NOT is written directly after the joiner, so it applies to the comparison
                    ' that follows, not to what came before.
                    _cond.sql.Add(" AND NOT ")
                    Return New PropName(_cond)
                End Get
            End Property

            Public ReadOnly Property OrNot As PropName
                Get
                    _cond.sql.Add(" OR NOT ")
                    Return New PropName(_cond)
                End Get
            End Property

        End Class

        <EditorBrowsable(EditorBrowsableState.Never)>
        Public Class ContinueOrEndGroup
            Private _cond As Condition

            Friend Sub New(cond As Condition)
                Me._cond = cond
            End Sub

            ''' <summary>
            ''' Closes one parenthesis and returns GroupEnd, which offers only EndCondition, so the
            ''' chain must end once a group closes. A chain that opened nested groups through
            ''' GroupStart.StartGroup still gets a single ")" here.
            ''' </summary>
            Public ReadOnly Property EndGroup As GroupEnd
                Get
                    _cond.sql.Add(")")
                    Return New GroupEnd(_cond)
                End Get
            End Property

            Public ReadOnly Property [And] As PropNameInGroup
                Get
                    _cond.sql.Add(" AND ")
                    Return New PropNameInGroup(_cond)
                End Get
            End Property

            Public ReadOnly Property [Or] As PropNameInGroup
                Get
                    _cond.sql.Add(" OR ")
                    Return New PropNameInGroup(_cond)
                End Get
            End Property

            Public ReadOnly Property AndNot As PropNameInGroup
                Get
                    _cond.sql.Add(" AND NOT ")
                    Return New PropNameInGroup(_cond)
                End Get
            End Property

            Public ReadOnly Property OrNot As PropNameInGroup
                Get
                    _cond.sql.Add(" OR NOT ")
                    Return New PropNameInGroup(_cond)
                End Get
            End Property

        End Class

        Partial Public Class GuidOperator
            Private _cond As Condition

            Friend Sub New(cond As Condition)
                Me._cond = cond
            End Sub

            ''' <summary>
            ''' Default property, so op(someGuid) means the same as op.IsEqualTo(someGuid). Operate
            ''' writes to the shared Condition, and the chain then continues outside any group.
            ''' </summary>
            Default Public ReadOnly Property IsEqualTo(v As Guid) As ContinueOrEnd
                Get
                    Operate(v, CodeDom.CodeBinaryOperatorType.IdentityEquality)
                    Return New ContinueOrEnd(_cond)
                End Get
            End Property

            Public ReadOnly Property IsNotEqualTo(v As Guid) As ContinueOrEnd
                Get
                    Operate(v, CodeDom.CodeBinaryOperatorType.IdentityInequality)
                    Return New ContinueOrEnd(_cond)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Date comparisons outside a group. Each operator first turns the date into the form
        ''' chosen by the Condition's DateOption, so the same date becomes a Long under DatesAsTicks
        ''' but a String under the three text options.
        ''' </summary>
        Public Class DateOperator
            Private _cond As Condition

            Friend Sub New(cond As Condition)
                Me._cond = cond
            End Sub

            ''' <summary>
            ''' Default property: dateOp(d) is the same as dateOp.IsEqualTo(d).
            ''' </summary>
            Default Public ReadOnly Property IsEqualTo(v As Date) As ContinueOrEnd
                Get
                    Operate(v, CodeDom.CodeBinaryOperatorType.IdentityEquality)
                    Return New ContinueOrEnd(_cond)
                End Get
            End Property

            Public ReadOnly Property IsNotEqualTo(v As Date) As ContinueOrEnd
                Get
                    Operate(v, CodeDom.CodeBinaryOperatorType.IdentityInequality)
                    Return New ContinueOrEnd(_cond)
                End Get
            End Property

            ''' <summary>
            ''' Maps a CodeDom operator to SQL text. IdentityEquality and IdentityInequality, which
            ''' IsEqualTo and IsNotEqualTo pass, give "==" and "!="; ValueEquality and Assign give
            ''' "=". With no declared return type the result is Object, and an operator not listed,
            ''' such as Add, falls through and returns Nothing, which the interpolation in Operate
            ''' renders as empty text.
            ''' </summary>
            Private Function OpToString(operation As CodeDom.CodeBinaryOperatorType)
                Select Case operation
                    Case CodeDom.CodeBinaryOperatorType.Subtract
                        Return "-"
                    Case CodeDom.CodeBinaryOperatorType.Multiply
                        Return "*"
                    Case CodeDom.CodeBinaryOperatorType.Divide
                        Return "/"
                    Case CodeDom.CodeBinaryOperatorType.Modulus
                        Return "%"
                    Case CodeDom.CodeBinaryOperatorType.Assign
                        Return "="
                    Case CodeDom.CodeBinaryOperatorType.IdentityInequality
                        Return "!="
                    Case CodeDom.CodeBinaryOperatorType.IdentityEquality
                        Return "=="
                    Case CodeDom.CodeBinaryOperatorType.ValueEquality
                        Return "="
                    Case CodeDom.CodeBinaryOperatorType.BitwiseOr
                        Return "|"
                    Case CodeDom.CodeBinaryOperatorType.BitwiseAnd
                        Return "&"
                    Case CodeDom.CodeBinaryOperatorType.BooleanOr
                        Return "Or"
                    Case CodeDom.CodeBinaryOperatorType.BooleanAnd
                        Return "And"
                    Case CodeDom.CodeBinaryOperatorType.LessThan
                        Return "<"
                    Case CodeDom.CodeBinaryOperatorType.LessThanOrEqual
                        Return "<="
                    Case CodeDom.CodeBinaryOperatorType.GreaterThan
                        Return ">"
                    Case CodeDom.CodeBinaryOperatorType.GreaterThanOrEqual
                        Return ">="
                End Select
            End Function

            Private Sub Operate(v As Date, operation As CodeDom.CodeBinaryOperatorType)
                Select Case _cond.DateOption

                    Case DateOptions.DatesAsTicks
                        Dim vv = v.Ticks
                        ' The name is built before the insert, so Count still counts only the
                        ' entries that existed before this one.
                        If Not _cond.params.ContainsKey(vv) Then _cond.params(vv) = $"@param_{_cond.params.Count:000}"
                        _cond.sql.Add($" {OpToString(operation)} {_cond.params(vv)}")

                    Case DateOptions.DatesAs_o_String
                        ' "o" is the round-trip ISO 8601 pattern, which keeps the fractional
                        ' seconds and the offset information implied by the date's Kind.
                        Dim vv = v.ToString("o")
                        If Not _cond.params.ContainsKey(vv) Then _cond.params(vv) = $"@param_{_cond.params.Count:000}"
                        _cond.sql.Add($" {OpToString(operation)} {_cond.params(vv)}")

                    Case DateOptions.DatesAs_s_String
                        ' "s" is the sortable pattern with whole seconds and no offset, so two
                        ' dates that differ only below one second format alike and share a
                        ' parameter.
                        Dim vv = v.ToString("s")
                        If Not _cond.params.ContainsKey(vv) Then _cond.params(vv) = $"@param_{_cond.params.Count:000}"
                        _cond.sql.Add($" {OpToString(operation)} {_cond.params(vv)}")

                    Case DateOptions.DatesAs_u_String
                        ' "u" is the universal sortable pattern ending in Z; it performs no time
                        ' zone conversion and formats the value as given.
                        Dim vv = v.ToString("u")
                        If Not _cond.params.ContainsKey(vv) Then _cond.params(vv) = $"@param_{_cond.params.Count:000}"
                        _cond.sql.Add($" {OpToString(operation)} {_cond.params(vv)}")

                End Select
            End Sub

            Public ReadOnly Property IsBetween(v1 As Date, v2 As Date) As ContinueOrEnd
                Get
                    Select Case _cond.DateOption

                        Case DateOptions.DatesAsTicks
                            Dim vv1 = v1.Ticks
                            If Not _cond.params.ContainsKey(vv1) Then _cond.params(vv1) = $"@param_{_cond.params.Count:000}"
                            Dim vv2 = v2.Ticks
                            If Not _cond.params.ContainsKey(vv2) Then _cond.params(vv2) = $"@param_{_cond.params.Count:000}"
                            _cond.sql.Add($" BETWEEN {_cond.params(vv1)} AND {_cond.params(vv2)}")

                        Case DateOptions.DatesAs_o_String
                            Dim vv1 = v1.ToString("o")
                            If Not _cond.params.ContainsKey(vv1) Then _cond.params(vv1) = $"@param_{_cond.params.Count:000}"
                            Dim vv2 = v2.ToString("o")
                            If Not _cond.params.ContainsKey(vv2) Then _cond.params(vv2) = $"@param_{_cond.params.Count:000}"
                            _cond.sql.Add($" BETWEEN {_cond.params(vv1)} AND {_cond.params(vv2)}")

                        Case DateOptions.DatesAs_s_String
                            Dim vv1 = v1.ToString("s")
                            If Not _cond.params.ContainsKey(vv1) Then _cond.params(vv1) = $"@param_{_cond.params.Count:000}"
                            Dim vv2 = v2.ToString("s")
                            If Not _cond.params.ContainsKey(vv2) Then _cond.params(vv2) = $"@param_{_cond.params.Count:000}"
                            _cond.sql.Add($" BETWEEN {_cond.params(vv1)} AND {_cond.params(vv2)}")

                        Case DateOptions.DatesAs_u_String
                            Dim vv1 = v1.ToString("u")
                            If Not _cond.params.ContainsKey(vv1) Then _cond.params(vv1) = $"@param_{_cond.params.Count:000}"
                            Dim vv2 = v2.ToString("u")
                            If Not _cond.params.ContainsKey(vv2) Then _cond.params(vv2) = $"@param_{_cond.params.Count:000}"
                            _cond.sql.Add($" BETWEEN {_cond.params(vv1)} AND {_cond.params(vv2)}")

                    End Select
                    Return New ContinueOrEnd(_cond)
                End Get
            End Property

            Public ReadOnly Property IsLessThan(v As Date) As ContinueOrEnd
                Get
                    Operate(v, CodeDom.CodeBinaryOperatorType.LessThan)
                    Return New ContinueOrEnd(_cond)
                End Get
            End Property

            Public ReadOnly Property IsGreaterThan(v As Date) As ContinueOrEnd
                Get
                    Operate(v, CodeDom.CodeBinaryOperatorType.GreaterThan)
                    Return New ContinueOrEnd(_cond)
                End Get
            End Property

            Public ReadOnly Property IsLessThanOrEqualTo(v As Date) As ContinueOrEnd
                Get
                    Operate(v, CodeDom.CodeBinaryOperatorType.LessThanOrEqual)
                    Return New ContinueOrEnd(_cond)
                End Get
            End Property

            ''' <summary>
            ''' The four ordering operators differ only in the operator passed to Operate. Under the
            ''' text options they compare formatted strings, whose order follows date order for the
            ''' fixed-width "s" and "u" patterns.
            ''' </summary>
            Public ReadOnly Property IsGreaterThanOrEqualTo(v As Date) As ContinueOrEnd
                Get
                    Operate(v, CodeDom.CodeBinaryOperatorType.GreaterThanOrEqual)
                    Return New ContinueOrEnd(_cond)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Boolean comparisons inside a group. The Boolean itself is the dictionary key, so a
        ''' clause holds at most two Boolean parameters, one per value, however many flags are
        ''' tested.
        ''' </summary>
        Public Class BooleanOperatorInGroup
            Private _cond As Condition

            Friend Sub New(cond As Condition)
                Me._cond = cond
            End Sub

            Default Public ReadOnly Property IsEqualTo(v As Boolean) As ContinueOrEndGroup
                Get
                    If Not _cond.params.ContainsKey(v) Then _cond.params(v) = $"@param_{_cond.params.Count:000}"
                    ' Writes " = " directly, while the date operators write "==" for equality.
                    _cond.sql.Add($" = {_cond.params(v)}")
                    Return New ContinueOrEndGroup(_cond)
                End Get
            End Property

            Public ReadOnly Property IsNotEqualTo(v As Boolean) As ContinueOrEndGroup
                Get
                    If Not _cond.params.ContainsKey(v) Then _cond.params(v) = $"@param_{_cond.params.Count:000}"
                    _cond.sql.Add($" != {_cond.params(v)}")
                    Return New ContinueOrEndGroup(_cond)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Same conversions and parameter naming as DateOperator, but each step returns
        ''' ContinueOrEndGroup so the chain stays inside the open parenthesis.
        ''' </summary>
        Public Class DateOperatorInGroup
            Private _cond As Condition

            Friend Sub New(cond As Condition)
                Me._cond = cond
            End Sub

            Default Public ReadOnly Property IsEqualTo(v As Date) As ContinueOrEndGroup
                Get
                    Operate(v, CodeDom.CodeBinaryOperatorType.IdentityEquality)
                    Return New ContinueOrEndGroup(_cond)
                End Get
            End Property

            Public ReadOnly Property IsNotEqualTo(v As Date) As ContinueOrEndGroup
                Get
                    Operate(v, CodeDom.CodeBinaryOperatorType.IdentityInequality)
                    Return New ContinueOrEndGroup(_cond)
                End Get
            End Property

            ''' <summary>
            ''' Repeats DateOperator.OpToString. A change to one mapping needs the same change here,
            ''' or grouped and ungrouped date comparisons will write different operators.
            ''' </summary>
            Private Function OpToString(operation As CodeDom.CodeBinaryOperatorType)
                Select Case operation
                    Case CodeDom.CodeBinaryOperatorType.Subtract
                        Return "-"
                    Case CodeDom.CodeBinaryOperatorType.Multiply
                        Return "*"
                    Case CodeDom.CodeBinaryOperatorType.Divide
                        Return "/"
                    Case CodeDom.CodeBinaryOperatorType.Modulus
                        Return "%"
                    Case CodeDom.CodeBinaryOperatorType.Assign
                        Return "="
                    Case CodeDom.CodeBinaryOperatorType.IdentityInequality
                        Return "!="
                    Case CodeDom.CodeBinaryOperatorType.IdentityEquality
                        Return "=="
                    Case CodeDom.CodeBinaryOperatorType.ValueEquality
                        Return "="
                    Case CodeDom.CodeBinaryOperatorType.BitwiseOr
                        Return "|"
                    Case CodeDom.CodeBinaryOperatorType.BitwiseAnd
                        Return "&"
                    Case CodeDom.CodeBinaryOperatorType.BooleanOr
                        Return "Or"
                    Case CodeDom.CodeBinaryOperatorType.BooleanAnd
                        Return "And"
                    Case CodeDom.CodeBinaryOperatorType.LessThan
                        Return "<"
                    Case CodeDom.CodeBinaryOperatorType.LessThanOrEqual
                        Return "<="
                    Case CodeDom.CodeBinaryOperatorType.GreaterThan
                        Return ">"
                    Case CodeDom.CodeBinaryOperatorType.GreaterThanOrEqual
                        Return ">="
                End Select
            End Function

            ''' <summary>
            ''' Same per-option conversion as DateOperator.Operate. Both read DateOption from the
            ''' shared Condition, so a group uses the format its chain started with.
            ''' </summary>
            Private Sub Operate(v As Date, operation As CodeDom.CodeBinaryOperatorType)
                Select Case _cond.DateOption

                    Case DateOptions.DatesAsTicks
                        Dim vv = v.Ticks
                        If Not _cond.params.ContainsKey(vv) Then _cond.params(vv) = $"@param_{_cond.params.Count:000}"
                        _cond.sql.Add($" {OpToString(operation)} {_cond.params(vv)}")

                    Case DateOptions.DatesAs_o_String
                        Dim vv = v.ToString("o")
                        If Not _cond.params.ContainsKey(vv) Then _cond.params(vv) = $"@param_{_cond.params.Count:000}"
                        _cond.sql.Add($" {OpToString(operation)} {_cond.params(vv)}")

                    Case DateOptions.DatesAs_s_String
                        Dim vv = v.ToString("s")
                        If Not _cond.params.ContainsKey(vv) Then _cond.params(vv) = $"@param_{_cond.params.Count:000}"
                        _cond.sql.Add($" {OpToString(operation)} {_cond.params(vv)}")

                    Case DateOptions.DatesAs_u_String
                        Dim vv = v.ToString("u")
                        If Not _cond.params.ContainsKey(vv) Then _cond.params(vv) = $"@param_{_cond.params.Count:000}"
                        _cond.sql.Add($" {OpToString(operation)} {_cond.params(vv)}")

                End Select
            End Sub

            ''' <summary>
            ''' Same bound order and name reuse as DateOperator.IsBetween, ending inside the group.
            ''' </summary>
            Public ReadOnly Property IsBetween(v1 As Date, v2 As Date) As ContinueOrEndGroup
                Get
                    Select Case _cond.DateOption

                        Case DateOptions.DatesAsTicks
                            Dim vv1 = v1.Ticks
                            If Not _cond.params.ContainsKey(vv1) Then _cond.params(vv1) = $"@param_{_cond.params.Count:000}"
                            Dim vv2 = v2.Ticks
                            If Not _cond.params.ContainsKey(vv2) Then _cond.params(vv2) = $"@param_{_cond.params.Count:000}"
                            _cond.sql.Add($" BETWEEN {_cond.params(vv1)} AND {_cond.params(vv2)}")

                        Case DateOptions.DatesAs_o_String
                            Dim vv1 = v1.ToString("o")
                            If Not _cond.params.ContainsKey(vv1) Then _cond.params(vv1) = $"@param_{_cond.params.Count:000}"
                            Dim vv2 = v2.ToString("o")
                            If Not _cond.params.ContainsKey(vv2) Then _cond.params(vv2) = $"@param_{_cond.params.Count:000}"
                            _cond.sql.Add($" BETWEEN {_cond.params(vv1)} AND {_cond.params(vv2)}")

                        Case DateOptions.DatesAs_s_String
                            Dim vv1 = v1.ToString("s")
                            If Not _cond.params.ContainsKey(vv1) Then _cond.params(vv1) = $"@param_{_cond.params.Count:000}"
                            Dim vv2 = v2.ToString("s")
                            If Not _cond.params.ContainsKey(vv2) Then _cond.params(vv2) = $"@param_{_cond.params.Count:000}"
                            _cond.sql.Add($" BETWEEN {_cond.params(vv1)} AND {_cond.params(vv2)}")

                        Case DateOptions.DatesAs_u_String
                            Dim vv1 = v1.ToString("u")
                            If Not _cond.params.ContainsKey(vv1) Then _cond.params(vv1) = $"@param_{_cond.params.Count:000}"
                            Dim vv2 = v2.ToString("u")
                            If Not _cond.params.ContainsKey(vv2) Then _cond.params(vv2) = $"@param_{_cond.params.Count:000}"
                            _cond.sql.Add($" BETWEEN {_cond.params(vv1)} AND {_cond.params(vv2)}")

                    End Select
                    Return New ContinueOrEndGroup(_cond)
                End Get
            End Property

            Public ReadOnly Property IsLessThan(v As Date) As ContinueOrEndGroup
                Get
                    Operate(v, CodeDom.CodeBinaryOperatorType.LessThan)
                    Return New ContinueOrEndGroup(_cond)
                End Get
            End Property

            Public ReadOnly Property IsGreaterThan(v As Date) As ContinueOrEndGroup
                Get
                    Operate(v, CodeDom.CodeBinaryOperatorType.GreaterThan)
                    Return New ContinueOrEndGroup(_cond)
                End Get
            End Property

            Public ReadOnly Property IsLessThanOrEqualTo(v As Date) As ContinueOrEndGroup
                Get
                    Operate(v, CodeDom.CodeBinaryOperatorType.LessThanOrEqual)
                    Return New ContinueOrEndGroup(_cond)
                End Get
            End Property

            Public ReadOnly Property IsGreaterThanOrEqualTo(v As Date) As ContinueOrEndGroup
                Get
                    Operate(v, CodeDom.CodeBinaryOperatorType.GreaterThanOrEqual)
                    Return New ContinueOrEndGroup(_cond)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Opening step for a group. Where writes "( " and moves to the first test inside;
        ''' StartGroup writes "( " and returns another GroupStart, so reading it repeatedly nests
        ''' parentheses. For example, the outer StartGroup.StartGroup.Where yields "WHERE " and then
        ''' "( " twice.
        ''' </summary>
        Public Class GroupStart
            Private _cond As Condition

            Friend Sub New(cond As Condition)
                Me._cond = cond
            End Sub

            Public ReadOnly Property [Where] As PropNameInGroup
                Get
                    _cond.sql.Add("( ")
                    Return New PropNameInGroup(_cond)
                End Get
            End Property

            Public ReadOnly Property StartGroup As GroupStart
                Get
                    _cond.sql.Add("( ")
                    Return New GroupStart(_cond)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Reached only through EndGroup; it appends nothing and offers only EndCondition.
        ''' </summary>
        Public Class GroupEnd
            Private _cond As Condition

            Friend Sub New(cond As Condition)
                Me._cond = cond
            End Sub

            Public ReadOnly Property EndCondition As EndCondition
                Get
                    Return New EndCondition(_cond)
                End Get
            End Property
        End Class

    End Class

End Class
