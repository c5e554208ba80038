' Builds a query condition's text one fragment at a time from property selections on ObjectType.
' Most selectors append a GetValue([obj], 'Name') fragment to the shared _cond.sql list and return
' an operator object typed for the property's value. The string indexer and the String lambda
' indexer instead pass that fragment to the constructor of the object they return. A chained call
' therefore runs selector, then operator, then the next step, and every object in the chain works
' on the same _cond. PropMatch writes a complete regex test, StartGroup opens a parenthesis, and
' PropNameInGroup offers an Identity selector that writes [ID].
Imports System.Linq.Expressions.ExpressionType
Imports System.Text.RegularExpressions.Regex

Partial Public Class Condition(Of ObjectType)
    Partial Public Class __
        Partial Public Class PropName '''''''' object property names

            ''' <summary>
            ''' This indexer does not touch _cond.sql; the fragment travels inside the ValueKind it
            ''' returns, so the value type is chosen by the next call. The name goes inside single
            ''' quotes after QuoteSqlText, so a name such as it's becomes 'it''s', and a Nothing
            ''' name yields GetValue([obj], '') . The name is not checked against the members of
            ''' ObjectType, so any string is accepted.
            ''' </summary>
            Default Public Overloads ReadOnly Property Prop(name As String) As ValueKind
                Get
                    Return New ValueKind(_cond, $"GetValue([obj], '{QuoteSqlText(name)}') ")
                End Get
            End Property

            ''' <summary>
            ''' Overload resolution picks this indexer when the lambda's body has type Long, for
            ''' example p =&gt; p.Count with Count As Long. The NumericOperator(Of Long) it returns
            ''' then limits the comparisons that can follow to Long values. The expression is
            ''' checked in two steps: the tree must be a lambda, and its body must be a bare member
            ''' access.
            ''' </summary>
            Default Public Overloads ReadOnly Property Prop(name As Expressions.Expression(Of Func(Of ObjectType, Long))) As NumericOperator(Of Long)
                Get
                    ' The outer check accepts only a lambda node; anything else is rejected with
                    ' the second FormatException message.
                    If name.NodeType = Lambda Then
                        ' A body that does more than read one member fails here, for example p =>
                        ' p.Count + 1 (an Add node) or p => CLng(p.Small) (a Convert node). Only
                        ' direct property or field reads become names. For a chain such as p =>
                        ' p.Order.Total, the body is still a member access, and only the outermost
                        ' name, Total, is kept.
                        If name.Body.NodeType = MemberAccess Then
                            ' The fragment is appended only after both checks pass, so a rejected
                            ' expression leaves _cond.sql unchanged. Member.Name is the declared
                            ' identifier of the member read, e.g. Count for p => p.Count, and it
                            ' is written as is, without QuoteSqlText.
                            _cond.sql.Add($"GetValue([obj], '{name.body.AsMemberExpression.Member.Name}') ")
                        Else
                            Throw New FormatException("The 'name' expression must only select the property name of an object.")
                        End If
                    Else
                        Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    End If
                    ' The operator wraps the same _cond, so whatever comparison it adds lands
                    ' directly after the GetValue fragment just appended.
                    Return New NumericOperator(Of Long)(_cond)
                End Get
            End Property
            ''' <summary>
            ''' Same two checks and the same fragment as the Long indexer; a body of type Integer
            ''' binds here and yields NumericOperator(Of Integer).
            ''' </summary>
            Default Public Overloads ReadOnly Property Prop(name As Expressions.Expression(Of Func(Of ObjectType, Integer))) As NumericOperator(Of Integer)
                Get
                    If name.NodeType = Lambda Then
                        If name.Body.NodeType = MemberAccess Then
                            _cond.sql.Add($"GetValue([obj], '{name.body.AsMemberExpression.Member.Name}') ")
                        Else
                            Throw New FormatException("The 'name' expression must only select the property name of an object.")
                        End If
                    Else
                        Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    End If
                    Return New NumericOperator(Of Integer)(_cond)
                End Get
            End Property
            ''' <summary>
            ''' A Short member, such as p =&gt; p.Level, binds here and continues with
            ''' NumericOperator(Of Short); the validation and appended text match the other numeric
            ''' indexers.
            ''' </summary>
            Default Public Overloads ReadOnly Property Prop(name As Expressions.Expression(Of Func(Of ObjectType, Short))) As NumericOperator(Of Short)
                Get
                    If name.NodeType = Lambda Then
                        If name.Body.NodeType = MemberAccess Then
                            _cond.sql.Add($"GetValue([obj], '{name.body.AsMemberExpression.Member.Name}') ")
                        Else
                            Throw New FormatException("The 'name' expression must only select the property name of an object.")
                        End If
                    Else
                        Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    End If
                    Return New NumericOperator(Of Short)(_cond)
                End Get
            End Property
            ''' <summary>
            ''' A Byte member binds here and continues with NumericOperator(Of Byte).
            ''' </summary>
            Default Public Overloads ReadOnly Property Prop(name As Expressions.Expression(Of Func(Of ObjectType, Byte))) As NumericOperator(Of Byte)
                Get
                    If name.NodeType = Lambda Then
                        If name.Body.NodeType = MemberAccess Then
                            _cond.sql.Add($"GetValue([obj], '{name.body.AsMemberExpression.Member.Name}') ")
                        Else
                            Throw New FormatException("The 'name' expression must only select the property name of an object.")
                        End If
                    Else
                        Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    End If
                    Return New NumericOperator(Of Byte)(_cond)
                End Get
            End Property
            ''' <summary>
            ''' A Boolean member binds here. The result is a BooleanOperator, not a NumericOperator,
            ''' so only the comparisons that type offers can follow.
            ''' </summary>
            Default Public Overloads ReadOnly Property Prop(name As Expressions.Expression(Of Func(Of ObjectType, Boolean))) As BooleanOperator
                Get
                    If name.NodeType = Lambda Then
                        If name.Body.NodeType = MemberAccess Then
                            _cond.sql.Add($"GetValue([obj], '{name.body.AsMemberExpression.Member.Name}') ")
                        Else
                            Throw New FormatException("The 'name' expression must only select the property name of an object.")
                        End If
                    Else
                        Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    End If
                    Return New BooleanOperator(_cond)
                End Get
            End Property
            ''' <summary>
            ''' A ULong member binds here and continues with NumericOperator(Of ULong), keeping the
            ''' unsigned type for the compared value.
            ''' </summary>
            Default Public Overloads ReadOnly Property Prop(name As Expressions.Expression(Of Func(Of ObjectType, ULong))) As NumericOperator(Of ULong)
                Get
                    If name.NodeType = Lambda Then
                        If name.Body.NodeType = MemberAccess Then
                            _cond.sql.Add($"GetValue([obj], '{name.body.AsMemberExpression.Member.Name}') ")
                        Else
                            Throw New FormatException("The 'name' expression must only select the property name of an object.")
                        End If
                    Else
                        Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    End If
                    Return New NumericOperator(Of ULong)(_cond)
                End Get
            End Property
            ''' <summary>
            ''' A UInteger member binds here and continues with NumericOperator(Of UInteger).
            ''' </summary>
            Default Public Overloads ReadOnly Property Prop(name As Expressions.Expression(Of Func(Of ObjectType, UInteger))) As NumericOperator(Of UInteger)
                Get
                    If name.NodeType = Lambda Then
                        If name.Body.NodeType = MemberAccess Then
                            _cond.sql.Add($"GetValue([obj], '{name.body.AsMemberExpression.Member.Name}') ")
                        Else
                            Throw New FormatException("The 'name' expression must only select the property name of an object.")
                        End If
                    Else
                        Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    End If
                    Return New NumericOperator(Of UInteger)(_cond)
                End Get
            End Property
            ''' <summary>
            ''' A UShort member binds here and continues with NumericOperator(Of UShort).
            ''' </summary>
            Default Public Overloads ReadOnly Property Prop(name As Expressions.Expression(Of Func(Of ObjectType, UShort))) As NumericOperator(Of UShort)
                Get
                    If name.NodeType = Lambda Then
                        If name.Body.NodeType = MemberAccess Then
                            _cond.sql.Add($"GetValue([obj], '{name.body.AsMemberExpression.Member.Name}') ")
                        Else
                            Throw New FormatException("The 'name' expression must only select the property name of an object.")
                        End If
                    Else
                        Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    End If
                    Return New NumericOperator(Of UShort)(_cond)
                End Get
            End Property
            ''' <summary>
            ''' An SByte member binds here and continues with NumericOperator(Of SByte).
            ''' </summary>
            Default Public Overloads ReadOnly Property Prop(name As Expressions.Expression(Of Func(Of ObjectType, SByte))) As NumericOperator(Of SByte)
                Get
                    If name.NodeType = Lambda Then
                        If name.Body.NodeType = MemberAccess Then
                            _cond.sql.Add($"GetValue([obj], '{name.body.AsMemberExpression.Member.Name}') ")
                        Else
                            Throw New FormatException("The 'name' expression must only select the property name of an object.")
                        End If
                    Else
                        Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    End If
                    Return New NumericOperator(Of SByte)(_cond)
                End Get
            End Property
            ''' <summary>
            ''' A Single member binds here and continues with NumericOperator(Of Single).
            ''' </summary>
            Default Public Overloads ReadOnly Property Prop(name As Expressions.Expression(Of Func(Of ObjectType, Single))) As NumericOperator(Of Single)
                Get
                    If name.NodeType = Lambda Then
                        If name.Body.NodeType = MemberAccess Then
                            _cond.sql.Add($"GetValue([obj], '{name.body.AsMemberExpression.Member.Name}') ")
                        Else
                            Throw New FormatException("The 'name' expression must only select the property name of an object.")
                        End If
                    Else
                        Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    End If
                    Return New NumericOperator(Of Single)(_cond)
                End Get
            End Property
            ''' <summary>
            ''' A Double member binds here and continues with NumericOperator(Of Double).
            ''' </summary>
            Default Public Overloads ReadOnly Property Prop(name As Expressions.Expression(Of Func(Of ObjectType, Double))) As NumericOperator(Of Double)
                Get
                    If name.NodeType = Lambda Then
                        If name.Body.NodeType = MemberAccess Then
                            _cond.sql.Add($"GetValue([obj], '{name.body.AsMemberExpression.Member.Name}') ")
                        Else
                            Throw New FormatException("The 'name' expression must only select the property name of an object.")
                        End If
                    Else
                        Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    End If
                    Return New NumericOperator(Of Double)(_cond)
                End Get
            End Property
            ''' <summary>
            ''' A Decimal member binds here and continues with NumericOperator(Of Decimal).
            ''' </summary>
            Default Public Overloads ReadOnly Property Prop(name As Expressions.Expression(Of Func(Of ObjectType, Decimal))) As NumericOperator(Of Decimal)
                Get
                    If name.NodeType = Lambda Then
                        If name.Body.NodeType = MemberAccess Then
                            _cond.sql.Add($"GetValue([obj], '{name.body.AsMemberExpression.Member.Name}') ")
                        Else
                            Throw New FormatException("The 'name' expression must only select the property name of an object.")
                        End If
                    Else
                        Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    End If
                    Return New NumericOperator(Of Decimal)(_cond)
                End Get
            End Property
            ''' <summary>
            ''' A Date member binds here and continues with DateOperator, which takes over date
            ''' comparisons on the fragment appended below.
            ''' </summary>
            Default Public Overloads ReadOnly Property Prop(name As Expressions.Expression(Of Func(Of ObjectType, Date))) As DateOperator
                Get
                    If name.NodeType = Lambda Then
                        If name.Body.NodeType = MemberAccess Then
                            _cond.sql.Add($"GetValue([obj], '{name.body.AsMemberExpression.Member.Name}') ")
                        Else
                            Throw New FormatException("The 'name' expression must only select the property name of an object.")
                        End If
                    Else
                        Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    End If
                    Return New DateOperator(_cond)
                End Get
            End Property
            ''' <summary>
            ''' A Guid member binds here and continues with GuidOperator.
            ''' </summary>
            Default Public Overloads ReadOnly Property Prop(name As Expressions.Expression(Of Func(Of ObjectType, Guid))) As GuidOperator
                Get
                    If name.NodeType = Lambda Then
                        If name.Body.NodeType = MemberAccess Then
                            _cond.sql.Add($"GetValue([obj], '{name.body.AsMemberExpression.Member.Name}') ")
                        Else
                            Throw New FormatException("The 'name' expression must only select the property name of an object.")
                        End If
                    Else
                        Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    End If
                    Return New GuidOperator(_cond)
                End Get
            End Property
            ''' <summary>
            ''' This is the nullable counterpart of the Long indexer. p =&gt; p.Limit with Limit As
            ''' Long? binds here, not to the Long indexer, because the lambda returns Long?. It
            ''' writes the same fragment and returns the same NumericOperator(Of Long), so the
            ''' nullability is not carried into the operator's type parameter.
            ''' </summary>
            Default Public Overloads ReadOnly Property Prop(name As Expressions.Expression(Of Func(Of ObjectType, Long?))) As NumericOperator(Of Long)
                Get
                    If name.NodeType = Lambda Then
                        If name.Body.NodeType = MemberAccess Then
                            _cond.sql.Add($"GetValue([obj], '{name.body.AsMemberExpression.Member.Name}') ")
                        Else
                            Throw New FormatException("The 'name' expression must only select the property name of an object.")
                        End If
                    Else
                        Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    End If
                    Return New NumericOperator(Of Long)(_cond)
                End Get
            End Property
            ''' <summary>
            ''' An Integer? member binds here, writes the same text as the Integer indexer, and
            ''' returns NumericOperator(Of Integer).
            ''' </summary>
            Default Public Overloads ReadOnly Property Prop(name As Expressions.Expression(Of Func(Of ObjectType, Integer?))) As NumericOperator(Of Integer)
                Get
                    If name.NodeType = Lambda Then
                        If name.Body.NodeType = MemberAccess Then
                            _cond.sql.Add($"GetValue([obj], '{name.body.AsMemberExpression.Member.Name}') ")
                        Else
                            Throw New FormatException("The 'name' expression must only select the property name of an object.")
                        End If
                    Else
                        Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    End If
                    Return New NumericOperator(Of Integer)(_cond)
                End Get
            End Property
            ''' <summary>
            ''' A Short? member binds here and returns NumericOperator(Of Short), as the
            ''' non-nullable Short indexer does.
            ''' </summary>
            Default Public Overloads ReadOnly Property Prop(name As Expressions.Expression(Of Func(Of ObjectType, Short?))) As NumericOperator(Of Short)
                Get
                    If name.NodeType = Lambda Then
                        If name.Body.NodeType = MemberAccess Then
                            _cond.sql.Add($"GetValue([obj], '{name.body.AsMemberExpression.Member.Name}') ")
                        Else
                            Throw New FormatException("The 'name' expression must only select the property name of an object.")
                        End If
                    Else
                        Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    End If
                    Return New NumericOperator(Of Short)(_cond)
                End Get
            End Property
            ''' <summary>
            ''' A Byte? member binds here and returns NumericOperator(Of Byte).
            ''' </summary>
            Default Public Overloads ReadOnly Property Prop(name As Expressions.Expression(Of Func(Of ObjectType, Byte?))) As NumericOperator(Of Byte)
                Get
                    If name.NodeType = Lambda Then
                        If name.Body.NodeType = MemberAccess Then
                            _cond.sql.Add($"GetValue([obj], '{name.body.AsMemberExpression.Member.Name}') ")
                        Else
                            Throw New FormatException("The 'name' expression must only select the property name of an object.")
                        End If
                    Else
                        Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    End If
                    Return New NumericOperator(Of Byte)(_cond)
                End Get
            End Property
            ''' <summary>
            ''' A ULong? member binds here and returns NumericOperator(Of ULong).
            ''' </summary>
            Default Public Overloads ReadOnly Property Prop(name As Expressions.Expression(Of Func(Of ObjectType, ULong?))) As NumericOperator(Of ULong)
                Get
                    If name.NodeType = Lambda Then
                        If name.Body.NodeType = MemberAccess Then
                            _cond.sql.Add($"GetValue([obj], '{name.body.AsMemberExpression.Member.Name}') ")
                        Else
                            Throw New FormatException("The 'name' expression must only select the property name of an object.")
                        End If
                    Else
                        Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    End If
                    Return New NumericOperator(Of ULong)(_cond)
                End Get
            End Property
            ''' <summary>
            ''' A UInteger? member binds here and returns NumericOperator(Of UInteger).
            ''' </summary>
            Default Public Overloads ReadOnly Property Prop(name As Expressions.Expression(Of Func(Of ObjectType, UInteger?))) As NumericOperator(Of UInteger)
                Get
                    If name.NodeType = Lambda Then
                        If name.Body.NodeType = MemberAccess Then
                            _cond.sql.Add($"GetValue([obj], '{name.body.AsMemberExpression.Member.Name}') ")
                        Else
                            Throw New FormatException("The 'name' expression must only select the property name of an object.")
                        End If
                    Else
                        Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    End If
                    Return New NumericOperator(Of UInteger)(_cond)
                End Get
            End Property
            ''' <summary>
            ''' A UShort? member binds here and returns NumericOperator(Of UShort).
            ''' </summary>
            Default Public Overloads ReadOnly Property Prop(name As Expressions.Expression(Of Func(Of ObjectType, UShort?))) As NumericOperator(Of UShort)
                Get
                    If name.NodeType = Lambda Then
                        If name.Body.NodeType = MemberAccess Then
                            _cond.sql.Add($"GetValue([obj], '{name.body.AsMemberExpression.Member.Name}') ")
                        Else
                            Throw New FormatException("The 'name' expression must only select the property name of an object.")
                        End If
                    Else
                        Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    End If
                    Return New NumericOperator(Of UShort)(_cond)
                End Get
            End Property
            ''' <summary>
            ''' An SByte? member binds here and returns NumericOperator(Of SByte).
            ''' </summary>
            Default Public Overloads ReadOnly Property Prop(name As Expressions.Expression(Of Func(Of ObjectType, SByte?))) As NumericOperator(Of SByte)
                Get
                    If name.NodeType = Lambda Then
                        If name.Body.NodeType = MemberAccess Then
                            _cond.sql.Add($"GetValue([obj], '{name.body.AsMemberExpression.Member.Name}') ")
                        Else
                            Throw New FormatException("The 'name' expression must only select the property name of an object.")
                        End If
                    Else
                        Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    End If
                    Return New NumericOperator(Of SByte)(_cond)
                End Get
            End Property
            ''' <summary>
            ''' A Single? member binds here and returns NumericOperator(Of Single).
            ''' </summary>
            Default Public Overloads ReadOnly Property Prop(name As Expressions.Expression(Of Func(Of ObjectType, Single?))) As NumericOperator(Of Single)
                Get
                    If name.NodeType = Lambda Then
                        If name.Body.NodeType = MemberAccess Then
                            _cond.sql.Add($"GetValue([obj], '{name.body.AsMemberExpression.Member.Name}') ")
                        Else
                            Throw New FormatException("The 'name' expression must only select the property name of an object.")
                        End If
                    Else
                        Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    End If
                    Return New NumericOperator(Of Single)(_cond)
                End Get
            End Property
            ''' <summary>
            ''' A Double? member binds here and returns NumericOperator(Of Double).
            ''' </summary>
            Default Public Overloads ReadOnly Property Prop(name As Expressions.Expression(Of Func(Of ObjectType, Double?))) As NumericOperator(Of Double)
                Get
                    If name.NodeType = Lambda Then
                        If name.Body.NodeType = MemberAccess Then
                            _cond.sql.Add($"GetValue([obj], '{name.body.AsMemberExpression.Member.Name}') ")
                        Else
                            Throw New FormatException("The 'name' expression must only select the property name of an object.")
                        End If
                    Else
                        Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    End If
                    Return New NumericOperator(Of Double)(_cond)
                End Get
            End Property
            ''' <summary>
            ''' A Decimal? member binds here and returns NumericOperator(Of Decimal).
            ''' </summary>
            Default Public Overloads ReadOnly Property Prop(name As Expressions.Expression(Of Func(Of ObjectType, Decimal?))) As NumericOperator(Of Decimal)
                Get
                    If name.NodeType = Lambda Then
                        If name.Body.NodeType = MemberAccess Then
                            _cond.sql.Add($"GetValue([obj], '{name.body.AsMemberExpression.Member.Name}') ")
                        Else
                            Throw New FormatException("The 'name' expression must only select the property name of an object.")
                        End If
                    Else
                        Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    End If
                    Return New NumericOperator(Of Decimal)(_cond)
                End Get
            End Property
            ''' <summary>
            ''' A Date? member binds here and returns the same DateOperator as the non-nullable Date
            ''' indexer.
            ''' </summary>
            Default Public Overloads ReadOnly Property Prop(name As Expressions.Expression(Of Func(Of ObjectType, Date?))) As DateOperator
                Get
                    If name.NodeType = Lambda Then
                        If name.Body.NodeType = MemberAccess Then
                            _cond.sql.Add($"GetValue([obj], '{name.body.AsMemberExpression.Member.Name}') ")
                        Else
                            Throw New FormatException("The 'name' expression must only select the property name of an object.")
                        End If
                    Else
                        Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    End If
                    Return New DateOperator(_cond)
                End Get
            End Property
            ''' <summary>
            ''' A Guid? member binds here and returns the same GuidOperator as the non-nullable Guid
            ''' indexer.
            ''' </summary>
            Default Public Overloads ReadOnly Property Prop(name As Expressions.Expression(Of Func(Of ObjectType, Guid?))) As GuidOperator
                Get
                    If name.NodeType = Lambda Then
                        If name.Body.NodeType = MemberAccess Then
                            _cond.sql.Add($"GetValue([obj], '{name.body.AsMemberExpression.Member.Name}') ")
                        Else
                            Throw New FormatException("The 'name' expression must only select the property name of an object.")
                        End If
                    Else
                        Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    End If
                    Return New GuidOperator(_cond)
                End Get
            End Property
            ''' <summary>
            ''' The String indexer differs from the other lambda indexers: nothing is appended to
            ''' _cond.sql. After validation, the fragment is built and given to the StringOperator
            ''' constructor, in the way the string-name indexer hands its fragment to ValueKind.
            ''' </summary>
            Default Public Overloads ReadOnly Property Prop(name As Expressions.Expression(Of Func(Of ObjectType, String))) As StringOperator
                Get
                    If name.NodeType = Lambda Then
                        ' The Then branch is empty on purpose of flow: passing this test only
                        ' means the body is a member access, and the member name is read at the
                        ' Return below.
                        If name.Body.NodeType = MemberAccess Then
                        Else
                            Throw New FormatException("The 'name' expression must only select the property name of an object.")
                        End If
                    Else
                        Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    End If
                    ' This line is reached only when both checks have passed, so the body here is
                    ' a member access. For p => p.Title, StringOperator receives GetValue([obj],
                    ' 'Title') .
                    Return New StringOperator(_cond, $"GetValue([obj], '{name.body.AsMemberExpression.Member.Name}') ")
                End Get
            End Property
            ''' <summary>
            ''' Writes a whole predicate in one step and returns ContinueOrEnd, so no operator call
            ''' follows it. rx is checked before name, so a Nothing regex throws
            ''' ArgumentNullException even when the expression would also fail. The name checks are
            ''' the same two as in the indexers, and nothing is appended when either check fails.
            ''' </summary>
            Public Overloads ReadOnly Property PropMatch(name As Expressions.Expression(Of Func(Of ObjectType, String)), rx As System.Text.RegularExpressions.Regex) As ContinueOrEnd
                Get
                    If rx Is Nothing Then Throw New ArgumentNullException("rx", "The rx parameter cannot be null.")
                    If name.NodeType = Lambda Then
                        If name.Body.NodeType = MemberAccess Then
                            ' The pattern is read by reflection from a non-public instance field
                            ' of Regex; InlineOptions puts rx's options, such as
                            ' RegexOptions.IgnoreCase, in front of it. The IgnoreCase binding flag
                            ' only affects how the field name "pattern" is matched.
                            Dim s = rx.GetType.GetField("pattern", Reflection.BindingFlags.IgnoreCase Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(rx)
                            ' InlineOptions(rx) and the pattern are joined before quoting, so
                            ' single quotes in either part are doubled. A pattern a'b ends up as
                            ' a''b inside the literal, after whatever option prefix InlineOptions
                            ' returns. The member name is not passed through QuoteSqlText. The !=
                            ' false comparison makes the Regex call the full test.
                            _cond.sql.Add($"Regex(GetValue([obj], '{name.body.AsMemberExpression.Member.Name}'), '{QuoteSqlText(InlineOptions(rx) & s)}') != false")
                        Else
                            Throw New FormatException("The 'name' expression must only select the property name of an object.")
                        End If
                    Else
                        Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    End If
                    Return New ContinueOrEnd(_cond)
                End Get
            End Property
            ''' <summary>
            ''' This does the same as the lambda PropMatch, but the name is a plain string. Apart
            ''' from quoting, name gets no check and there is no FormatException path, so a Nothing
            ''' name produces GetValue([obj], '').
            ''' </summary>
            Public Overloads ReadOnly Property PropMatch(name As String, rx As System.Text.RegularExpressions.Regex) As ContinueOrEnd
                Get
                    If rx Is Nothing Then Throw New ArgumentNullException("rx", "The rx parameter cannot be null.")
                    ' The lookup needs the runtime's Regex type to have a non-public instance
                    ' field named pattern; the IgnoreCase flag lets the name match in any letter
                    ' case.
                    Dim s = rx.GetType.GetField("pattern", Reflection.BindingFlags.IgnoreCase Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(rx)
                    ' Both the property name and the combined options-plus-pattern are quoted, so
                    ' O'Brien as a name is written as 'O''Brien'.
                    _cond.sql.Add($"Regex(GetValue([obj], '{QuoteSqlText(name)}'), '{QuoteSqlText(InlineOptions(rx) & s)}') != false")
                    Return New ContinueOrEnd(_cond)
                End Get
            End Property

            ''' <summary>
            ''' Appends an opening parenthesis and returns GroupStart over the same _cond. The
            ''' closing parenthesis is not written here, so the calls that follow determine how the
            ''' group ends.
            ''' </summary>
            Public ReadOnly Property StartGroup As GroupStart
                Get
                    _cond.sql.Add("( ")
                    Return New GroupStart(_cond)
                End Get
            End Property

            ''' <summary>
            ''' Doubles each single quote, so the value can sit between single quotes without ending
            ''' the literal early: O'Brien becomes O''Brien. A Nothing value becomes an empty string
            ''' through ?. and If. Any other object is converted with ToString first, so callers may
            ''' pass non-string values.
            ''' </summary>
            Private Shared Function QuoteSqlText(value As Object) As String
                Return If(value?.ToString(), "").Replace("'", "''")
            End Function

        End Class

        Partial Public Class PropNameInGroup

            ''' <summary>
            ''' _cond is set once, by the Friend constructor, and is the condition whose sql list
            ''' Identity appends to.
            ''' </summary>
            Private _cond As Condition, _json As Boolean

            ''' <summary>
            ''' Friend constructor: only code in the same assembly can attach this selector to an
            ''' existing condition.
            ''' </summary>
            Friend Sub New(cond As Condition)
                Me._cond = cond
            End Sub

            ''' <summary>
            ''' Writes [ID] directly, bracketed and not wrapped in GetValue([obj], ...) as object
            ''' properties are. It returns NumericOperatorInGroup(Of Long), so the identity is
            ''' compared as a Long, and the chain stays inside the group's own operator types.
            ''' </summary>
            Public ReadOnly Property Identity As NumericOperatorInGroup(Of Long)
                Get
                    _cond.sql.Add("[ID]")
                    Return New NumericOperatorInGroup(Of Long)(_cond)
                End Get
            End Property

        End Class

    End Class
End Class
