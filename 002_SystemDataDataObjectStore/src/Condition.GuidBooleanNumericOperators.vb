' Builds the comparison half of a fluent SQL-style condition. A ValueKind or PropName member
' appends a column name to the shared condition's sql list and returns an operator object. The
' operator's property then appends the SQL operator and a placeholder, and returns a continuation
' that holds the same condition. Every class here keeps only a reference to that one condition, so
' all fragments land in one list in call order. The condition's params dictionary maps each
' distinct value to a name such as @param_000, and the Created property switches the condition's
' DateOption, which also decides how Guid values are turned into keys.
Imports System.CodeDom
Imports System.ComponentModel

Partial Public Class Condition(Of ObjectType)
  Partial Public Class __
    Partial Public Class GuidOperator

      ''' <summary>
      ''' Maps a CodeDom operator to the text written before the placeholder. Assign and
      ''' ValueEquality both give "=", and an operator not listed, such as Add, falls through and
      ''' returns Nothing, which leaves an empty operator slot in the formatted fragment.
      ''' </summary>
      Private Function OpToString(ByVal operation As CodeBinaryOperatorType)
        Select Case operation
          Case CodeBinaryOperatorType.Subtract
            Return "-"
          Case CodeBinaryOperatorType.Multiply
            Return "*"
          Case CodeBinaryOperatorType.Divide
            Return "/"
          Case CodeBinaryOperatorType.Modulus
            Return "%"
          Case CodeBinaryOperatorType.Assign
            Return "="
          Case CodeBinaryOperatorType.IdentityInequality
            Return "!="
          Case CodeBinaryOperatorType.IdentityEquality
            Return "=="
          Case CodeBinaryOperatorType.ValueEquality
            Return "="
          Case CodeBinaryOperatorType.BitwiseOr
            Return "|"
          Case CodeBinaryOperatorType.BitwiseAnd
            Return "&"
          Case CodeBinaryOperatorType.BooleanOr
            Return "Or"
          Case CodeBinaryOperatorType.BooleanAnd
            Return "And"
          Case CodeBinaryOperatorType.LessThan
            Return "<"
          Case CodeBinaryOperatorType.LessThanOrEqual
            Return "<="
          Case CodeBinaryOperatorType.GreaterThan
            Return ">"
          Case CodeBinaryOperatorType.GreaterThanOrEqual
            Return ">="
        End Select
      End Function
      ''' <summary>
      ''' Turns the Guid into a text key whose form follows the condition's current DateOption,
      ''' reuses or creates that key's placeholder, and appends " op placeholder" to the sql list.
      ''' </summary>
      Private Sub Operate(ByVal v As Guid, ByVal operation As CodeBinaryOperatorType)
        ' The same Guid gives different keys, and so possibly different placeholders, depending on
        ' which mode is active when the call is made.
        Select Case _cond.DateOption
          Case __.DateOptions.DatesAs_o_String
            ' Base64 of the 16 raw bytes gives a 24-character key that always ends in "=="
            ' padding.
            Dim s As String = Convert.ToBase64String(v.ToByteArray())
            ' Count is read before the insert, so the first distinct key becomes @param_000 and
            ' the second @param_001. A key already present keeps its earlier name, so comparing
            ' the same Guid twice yields a single parameter.
            If Not _cond.params.ContainsKey(s) Then _cond.params(s) = String.Format("@param_{0:000}", _cond.params.Count)
            _cond.sql.Add(String.Format(" {0} {1}", OpToString(operation), _cond.params(s)))
          Case __.DateOptions.DatesAs_s_String
            ' Format "n" gives 32 hex digits with no hyphens.
            Dim s As String = v.ToString("n")
            If Not _cond.params.ContainsKey(s) Then _cond.params(s) = String.Format("@param_{0:000}", _cond.params.Count)
            _cond.sql.Add(String.Format(" {0} {1}", OpToString(operation), _cond.params(s)))
          Case __.DateOptions.DatesAsTicks
            ' Format "d" gives the 36-character hyphenated form, grouped 8-4-4-4-12.
            Dim s As String = v.ToString("d")
            If Not _cond.params.ContainsKey(s) Then _cond.params(s) = String.Format("@param_{0:000}", _cond.params.Count)
            _cond.sql.Add(String.Format(" {0} {1}", OpToString(operation), _cond.params(s)))
        End Select
      End Sub

    End Class

    ''' <summary>
    ''' Guid comparisons made inside a group. They render exactly as in GuidOperator, but each one
    ''' returns a ContinueOrEndGroup on the same condition.
    ''' </summary>
    Public Class GuidOperatorInGroup
      Private _cond As __.Condition

      Friend Sub New(ByVal cond As __.Condition)
        _cond = cond
      End Sub

      ''' <summary>
      ''' This is the default property, so op(g) is the same as op.IsEqualTo(g). It appends the "=="
      ''' text produced by OpToString, followed by the placeholder.
      ''' </summary>
      Default Public ReadOnly Property IsEqualTo(ByVal v As Guid) As __.ContinueOrEndGroup
        Get
          Operate(v, CodeBinaryOperatorType.IdentityEquality)
          Return New __.ContinueOrEndGroup(_cond)
        End Get
      End Property
      ''' <summary>
      ''' Appends "!=" and the placeholder. As with IsEqualTo, a continuation is returned even if
      ''' Operate appended nothing.
      ''' </summary>
      Public ReadOnly Property IsNotEqualTo(ByVal v As Guid) As __.ContinueOrEndGroup
        Get
          Operate(v, CodeBinaryOperatorType.IdentityInequality)
          Return New __.ContinueOrEndGroup(_cond)
        End Get
      End Property
      ''' <summary>
      ''' Identical mapping to GuidOperator.OpToString. Changing one operator's text in one copy
      ''' leaves the other class rendering it differently.
      ''' </summary>
      Private Function OpToString(ByVal operation As CodeBinaryOperatorType)
        Select Case operation
          Case CodeBinaryOperatorType.Subtract
            Return "-"
          Case CodeBinaryOperatorType.Multiply
            Return "*"
          Case CodeBinaryOperatorType.Divide
            Return "/"
          Case CodeBinaryOperatorType.Modulus
            Return "%"
          Case CodeBinaryOperatorType.Assign
            Return "="
          Case CodeBinaryOperatorType.IdentityInequality
            Return "!="
          Case CodeBinaryOperatorType.IdentityEquality
            Return "=="
          Case CodeBinaryOperatorType.ValueEquality
            Return "="
          Case CodeBinaryOperatorType.BitwiseOr
            Return "|"
          Case CodeBinaryOperatorType.BitwiseAnd
            Return "&"
          Case CodeBinaryOperatorType.BooleanOr
            Return "Or"
          Case CodeBinaryOperatorType.BooleanAnd
            Return "And"
          Case CodeBinaryOperatorType.LessThan
            Return "<"
          Case CodeBinaryOperatorType.LessThanOrEqual
            Return "<="
          Case CodeBinaryOperatorType.GreaterThan
            Return ">"
          Case CodeBinaryOperatorType.GreaterThanOrEqual
            Return ">="
        End Select
      End Function
      ''' <summary>
      ''' Same logic as GuidOperator.Operate. When DateOption matches none of the three cases, no
      ''' fragment is added, yet the calling property still returns a continuation.
      ''' </summary>
      Private Sub Operate(ByVal v As Guid, ByVal operation As CodeBinaryOperatorType)
        Select Case _cond.DateOption
          Case __.DateOptions.DatesAs_o_String
            Dim s As String = Convert.ToBase64String(v.ToByteArray())
            ' The params dictionary is shared with numeric comparisons. A Guid already rendered
            ' under the same mode reuses its placeholder from anywhere in the condition.
            If Not _cond.params.ContainsKey(s) Then _cond.params(s) = String.Format("@param_{0:000}", _cond.params.Count)
            _cond.sql.Add(String.Format(" {0} {1}", OpToString(operation), _cond.params(s)))
          Case __.DateOptions.DatesAs_s_String
            Dim s As String = v.ToString("n")
            If Not _cond.params.ContainsKey(s) Then _cond.params(s) = String.Format("@param_{0:000}", _cond.params.Count)
            _cond.sql.Add(String.Format(" {0} {1}", OpToString(operation), _cond.params(s)))
          Case __.DateOptions.DatesAsTicks
            Dim s As String = v.ToString("d")
            If Not _cond.params.ContainsKey(s) Then _cond.params(s) = String.Format("@param_{0:000}", _cond.params.Count)
            _cond.sql.Add(String.Format(" {0} {1}", OpToString(operation), _cond.params(s)))
        End Select
      End Sub

    End Class

    ''' <summary>
    ''' Hidden from IntelliSense listings by EditorBrowsable Never, while still callable.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Class BooleanOperator
      Private _cond As __.Condition

      Friend Sub New(ByVal cond As __.Condition)
        _cond = cond
      End Sub

      Default Public ReadOnly Property IsEqualTo(ByVal v As Boolean) As __.ContinueOrEnd
        Get
          ' Booleans bypass params and are written straight into the text. String.Format renders
          ' them as True or False, so IsEqualTo(True) appends " = True".
          _cond.sql.Add(String.Format(" = {0}", v))
          Return New __.ContinueOrEnd(_cond)
        End Get
      End Property
      Public ReadOnly Property IsNotEqualTo(ByVal v As Boolean) As __.ContinueOrEnd
        Get
          ' Same inline rendering: IsNotEqualTo(False) appends " != False".
          _cond.sql.Add(String.Format(" != {0}", v))
          Return New __.ContinueOrEnd(_cond)
        End Get
      End Property

    End Class
    ''' <summary>
    ''' Comparisons on a numeric column. Each property registers its value as a params key, appends
    ''' the operator with that key's placeholder, and returns ContinueOrEnd so the caller can chain
    ''' or finish.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Class NumericOperator(Of NumericType As {Structure, IComparable, IFormattable, IConvertible, IComparable(Of NumericType), IEquatable(Of NumericType)})
      Private _cond As __.Condition

      Friend Sub New(ByVal cond As __.Condition)
        _cond = cond
      End Sub

      Default Public ReadOnly Property IsEqualTo(ByVal v As NumericType) As __.ContinueOrEnd
        Get
          ' The key is the value itself, so equal values anywhere in the condition share one
          ' placeholder.
          If Not _cond.params.ContainsKey(v) Then _cond.params(v) = String.Format("@param_{0:000}", _cond.params.Count)
          _cond.sql.Add(String.Format(" = {0}", _cond.params(v)))
          Return New __.ContinueOrEnd(_cond)
        End Get
      End Property
      Public ReadOnly Property IsNotEqualTo(ByVal v As NumericType) As __.ContinueOrEnd
        Get
          If Not _cond.params.ContainsKey(v) Then _cond.params(v) = String.Format("@param_{0:000}", _cond.params.Count)
          _cond.sql.Add(String.Format(" != {0}", _cond.params(v)))
          Return New __.ContinueOrEnd(_cond)
        End Get
      End Property
      Public ReadOnly Property IsBetween(ByVal v1 As NumericType, ByVal v2 As NumericType) As __.ContinueOrEnd
        Get
          ' v1 is registered before v2. With empty params, IsBetween(10, 20) produces " BETWEEN
          ' @param_000 AND @param_001", while IsBetween(7, 7) produces " BETWEEN @param_000 AND
          ' @param_000" because the second lookup finds the first key.
          If Not _cond.params.ContainsKey(v1) Then _cond.params(v1) = String.Format("@param_{0:000}", _cond.params.Count)
          If Not _cond.params.ContainsKey(v2) Then _cond.params(v2) = String.Format("@param_{0:000}", _cond.params.Count)
          ' The bounds are not checked or swapped, and they are emitted in the order given.
          _cond.sql.Add(String.Format(" BETWEEN {0} AND {1}", _cond.params(v1), _cond.params(v2)))
          Return New __.ContinueOrEnd(_cond)
        End Get
      End Property
      ''' <summary>
      ''' Each remaining comparison follows the same register-then-append pattern and differs only
      ''' in its operator text.
      ''' </summary>
      Public ReadOnly Property IsLessThan(ByVal v As NumericType) As __.ContinueOrEnd
        Get
          If Not _cond.params.ContainsKey(v) Then _cond.params(v) = String.Format("@param_{0:000}", _cond.params.Count)
          _cond.sql.Add(String.Format(" < {0}", _cond.params(v)))
          Return New __.ContinueOrEnd(_cond)
        End Get
      End Property
      Public ReadOnly Property IsGreaterThan(ByVal v As NumericType) As __.ContinueOrEnd
        Get
          If Not _cond.params.ContainsKey(v) Then _cond.params(v) = String.Format("@param_{0:000}", _cond.params.Count)
          _cond.sql.Add(String.Format(" > {0}", _cond.params(v)))
          Return New __.ContinueOrEnd(_cond)
        End Get
      End Property
      Public ReadOnly Property IsLessThanOrEqualTo(ByVal v As NumericType) As __.ContinueOrEnd
        Get
          If Not _cond.params.ContainsKey(v) Then _cond.params(v) = String.Format("@param_{0:000}", _cond.params.Count)
          _cond.sql.Add(String.Format(" <= {0}", _cond.params(v)))
          Return New __.ContinueOrEnd(_cond)
        End Get
      End Property
      Public ReadOnly Property IsGreaterThanOrEqualTo(ByVal v As NumericType) As __.ContinueOrEnd
        Get
          If Not _cond.params.ContainsKey(v) Then _cond.params(v) = String.Format("@param_{0:000}", _cond.params.Count)
          _cond.sql.Add(String.Format(" >= {0}", _cond.params(v)))
          Return New __.ContinueOrEnd(_cond)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' The group counterpart of NumericOperator, with the same rendering, returning
    ''' ContinueOrEndGroup instead of ContinueOrEnd.
    ''' </summary>
    Public Class NumericOperatorInGroup(Of NumericType As {Structure, IComparable, IFormattable, IConvertible, IComparable(Of NumericType), IEquatable(Of NumericType)})
      Private _cond As __.Condition

      Friend Sub New(ByVal cond As __.Condition)
        _cond = cond
      End Sub

      ''' <summary>
      ''' Here IsBetween is the default property, unlike NumericOperator where IsEqualTo is, so
      ''' op(a, b) means a range test.
      ''' </summary>
      Default Public ReadOnly Property IsBetween(ByVal v1 As NumericType, ByVal v2 As NumericType) As __.ContinueOrEndGroup
        Get
          If Not _cond.params.ContainsKey(v1) Then _cond.params(v1) = String.Format("@param_{0:000}", _cond.params.Count)
          If Not _cond.params.ContainsKey(v2) Then _cond.params(v2) = String.Format("@param_{0:000}", _cond.params.Count)
          _cond.sql.Add(String.Format(" BETWEEN {0} AND {1}", _cond.params(v1), _cond.params(v2)))
          Return New __.ContinueOrEndGroup(_cond)
        End Get
      End Property
      ''' <summary>
      ''' Because IsBetween is the default, equality has to be called by name here.
      ''' </summary>
      Public ReadOnly Property IsEqualTo(ByVal v As NumericType) As __.ContinueOrEndGroup
        Get
          If Not _cond.params.ContainsKey(v) Then _cond.params(v) = String.Format("@param_{0:000}", _cond.params.Count)
          _cond.sql.Add(String.Format(" = {0}", _cond.params(v)))
          Return New __.ContinueOrEndGroup(_cond)
        End Get
      End Property
      Public ReadOnly Property IsNotEqualTo(ByVal v As NumericType) As __.ContinueOrEndGroup
        Get
          If Not _cond.params.ContainsKey(v) Then _cond.params(v) = String.Format("@param_{0:000}", _cond.params.Count)
          _cond.sql.Add(String.Format(" != {0}", _cond.params(v)))
          Return New __.ContinueOrEndGroup(_cond)
        End Get
      End Property
      Public ReadOnly Property IsLessThan(ByVal v As NumericType) As __.ContinueOrEndGroup
        Get
          If Not _cond.params.ContainsKey(v) Then _cond.params(v) = String.Format("@param_{0:000}", _cond.params.Count)
          _cond.sql.Add(String.Format(" < {0}", _cond.params(v)))
          Return New __.ContinueOrEndGroup(_cond)
        End Get
      End Property
      Public ReadOnly Property IsGreaterThan(ByVal v As NumericType) As __.ContinueOrEndGroup
        Get
          If Not _cond.params.ContainsKey(v) Then _cond.params(v) = String.Format("@param_{0:000}", _cond.params.Count)
          _cond.sql.Add(String.Format(" > {0}", _cond.params(v)))
          Return New __.ContinueOrEndGroup(_cond)
        End Get
      End Property
      Public ReadOnly Property IsLessThanOrEqualTo(ByVal v As NumericType) As __.ContinueOrEndGroup
        Get
          If Not _cond.params.ContainsKey(v) Then _cond.params(v) = String.Format("@param_{0:000}", _cond.params.Count)
          _cond.sql.Add(String.Format(" <= {0}", _cond.params(v)))
          Return New __.ContinueOrEndGroup(_cond)
        End Get
      End Property
      Public ReadOnly Property IsGreaterThanOrEqualTo(ByVal v As NumericType) As __.ContinueOrEndGroup
        Get
          If Not _cond.params.ContainsKey(v) Then _cond.params(v) = String.Format("@param_{0:000}", _cond.params.Count)
          _cond.sql.Add(String.Format(" >= {0}", _cond.params(v)))
          Return New __.ContinueOrEndGroup(_cond)
        End Get
      End Property

    End Class
    ''' <summary>
    ''' Names a value by its text and lets the caller choose its type. Every Of method except
    ''' OfString adds the name to sql right away, then returns an operator bound to the same
    ''' condition.
    ''' </summary>
    Public Class ValueKind
      Private _cond As __.Condition
      ''' <summary>
      ''' Added exactly as given, with no trailing space. PropName's column names end with a space,
      ''' and every operator fragment starts with one.
      ''' </summary>
      Private _name As String

      Friend Sub New(ByVal cond As __.Condition, ByVal name As String)
        _cond = cond : _name = name
      End Sub

      ''' <summary>
      ''' Calling an Of method appends the name even if no comparison follows, so one Of call should
      ''' be followed by exactly one comparison.
      ''' </summary>
      Public Function OfLong() As __.NumericOperator(Of Int64)
        _cond.sql.Add(_name)
        Return New __.NumericOperator(Of Int64)(_cond)
      End Function
      Public Function OfULong() As __.NumericOperator(Of UInt64)
        _cond.sql.Add(_name)
        Return New __.NumericOperator(Of UInt64)(_cond)
      End Function
      Public Function OfInteger() As __.NumericOperator(Of Int32)
        _cond.sql.Add(_name)
        Return New __.NumericOperator(Of Int32)(_cond)
      End Function
      Public Function OfUInteger() As __.NumericOperator(Of UInt32)
        _cond.sql.Add(_name)
        Return New __.NumericOperator(Of UInt32)(_cond)
      End Function
      Public Function OfByte() As __.NumericOperator(Of Byte)
        _cond.sql.Add(_name)
        Return New __.NumericOperator(Of Byte)(_cond)
      End Function
      Public Function OfSByte() As __.NumericOperator(Of SByte)
        _cond.sql.Add(_name)
        Return New __.NumericOperator(Of SByte)(_cond)
      End Function
      ''' <summary>
      ''' Returns a DateOperator without touching DateOption, so the rendering follows whatever mode
      ''' the condition already has.
      ''' </summary>
      Public Function OfDate() As __.DateOperator
        _cond.sql.Add(_name)
        Return New __.DateOperator(_cond)
      End Function
      Public Function OfSingle() As __.NumericOperator(Of Single)
        _cond.sql.Add(_name)
        Return New __.NumericOperator(Of Single)(_cond)
      End Function
      Public Function OfDouble() As __.NumericOperator(Of Double)
        _cond.sql.Add(_name)
        Return New __.NumericOperator(Of Double)(_cond)
      End Function
      Public Function OfDecimal() As __.NumericOperator(Of Decimal)
        _cond.sql.Add(_name)
        Return New __.NumericOperator(Of Decimal)(_cond)
      End Function

      ''' <summary>
      ''' Nothing is appended here. The name is handed to StringOperator instead, and that class
      ''' decides when and how to emit it.
      ''' </summary>
      Public Function OfString() As __.StringOperator
        Return New __.StringOperator(_cond, _name)
      End Function
      ''' <summary>
      ''' A plain GuidOperator, not the group variant, is returned.
      ''' </summary>
      Public Function OfGuid() As __.GuidOperator
        _cond.sql.Add(_name)
        Return New __.GuidOperator(_cond)
      End Function

    End Class
    <EditorBrowsable(EditorBrowsableState.Never)>
    Partial Public Class PropName
      Private _cond As __.Condition
      Private _json As Boolean

      ''' <summary>
      ''' _json is not set by this constructor, so it keeps its default of False.
      ''' </summary>
      Friend Sub New(ByVal cond As __.Condition)
        _cond = cond
      End Sub

      ''' <summary>
      ''' Overridable, so a derived PropName can supply another column for Identity. The base writes
      ''' "[ID] " and compares it as Int64.
      ''' </summary>
      Public Overridable ReadOnly Property Identity As __.NumericOperator(Of Int64)
        Get
          _cond.sql.Add("[ID] ")
          Return New __.NumericOperator(Of Int64)(_cond)
        End Get
      End Property
      ''' <summary>
      ''' Leaves DateOption as it is, so Changed is rendered in whatever mode is currently set.
      ''' </summary>
      Public ReadOnly Property Changed As __.DateOperator
        Get
          _cond.sql.Add("WhenChanged ")
          Return New __.DateOperator(_cond)
        End Get
      End Property
      Public ReadOnly Property Created As __.DateOperator
        Get
          _cond.sql.Add("WhenCreated ")
          ' Sets the mode on the shared condition before returning. From here on, every date or
          ' Guid comparison on that condition uses ticks mode, including a Changed comparison made
          ' later.
          _cond.DateOption = __.DateOptions.DatesAsTicks
          Return New __.DateOperator(_cond)
        End Get
      End Property

    End Class

  End Class

End Class
