Imports System.ComponentModel
Imports System.Linq.Expressions
Imports System.Runtime.CompilerServices
Imports System.Text.RegularExpressions

Partial Public Class Condition(Of ObjectType)

    Partial Public Class __

        Partial Public Class PropNameInGroup

            ''' <summary>
            ''' Select a property by name to compare
            ''' </summary>
            ''' <param name="name">The name of the property</param>
            ''' <returns>The property comparison</returns>
            Default Public ReadOnly Property Prop(name As String) As ValueKind
                Get
                    ' This overload only builds the text. It is handed to ValueKind and not added
                    ' to _cond.sql here, unlike the lambda overloads, which add theirs at once.
                    ' Single quotes in the name are doubled so the name stays inside one SQL
                    ' string literal. For example, O'Brien becomes 'O''Brien'. The trailing space
                    ' keeps the operator that follows apart from the closing parenthesis.
                    Return New ValueKind(_cond, "GetValue([obj], '" & name.Replace("'", "''") & "') ")
                End Get
            End Property

            ''' <summary>
            ''' Select a Long integer property to compare
            ''' </summary>
            ''' <param name="name">The name of the property, expressed with any getter supported by Parse()</param>
            ''' <returns>The property comparison</returns>
            Default Public ReadOnly Property Prop(name As Expression(Of Func(Of ObjectType, Long))) As NumericOperatorInGroup(Of Long)
                Get
                    ' Each typed overload applies the same two checks. The argument must be a
                    ' lambda, and its body must be a plain member access such as x => x.Count. A
                    ' body that computes or converts a value, such as x => x.Count + 1, fails the
                    ' second check and throws FormatException. Nothing is added to the sql list in
                    ' that case.
                    If name.NodeType <> System.Linq.Expressions.ExpressionType.Lambda Then Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    ' Only the name of the selected member is kept, not the lambda. The comparison
                    ' always reads that name from the stored object through GetValue.
                    If Not name.Body.NodeType = System.Linq.Expressions.ExpressionType.MemberAccess Then Throw New FormatException("The 'name' expression must only select the property name of an object.")

                    ' The fragment is added to the shared sql list before the operator object is
                    ' returned. The operator's own text is then added after it, so this order must
                    ' be kept. Only the last member's name is written. Because the name goes into
                    ' a quoted literal without quote doubling, it relies on the member name
                    ' containing no single quote.
                    _cond.sql.Add("GetValue([obj], '" & name.Body.AsMemberExpression.Member.Name & "') ")

                    Return New NumericOperatorInGroup(Of Long)(_cond)
                End Get
            End Property
            ''' <summary>
            ''' Select an Integer property to compare
            ''' </summary>
            ''' <param name="name">The name of the property, expressed with any getter supported by Parse()</param>
            ''' <returns>The property comparison</returns>
            Default Public ReadOnly Property Prop(name As Expression(Of Func(Of ObjectType, Integer))) As NumericOperatorInGroup(Of Integer)
                Get
                    If name.NodeType <> System.Linq.Expressions.ExpressionType.Lambda Then Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    If Not name.Body.NodeType = System.Linq.Expressions.ExpressionType.MemberAccess Then Throw New FormatException("The 'name' expression must only select the property name of an object.")

                    _cond.sql.Add("GetValue([obj], '" & name.Body.AsMemberExpression.Member.Name & "') ")

                    Return New NumericOperatorInGroup(Of Integer)(_cond)
                End Get
            End Property
            ''' <summary>
            ''' Select a Short integer property to compare
            ''' </summary>
            ''' <param name="name">The name of the property, expressed with any getter supported by Parse()</param>
            ''' <returns>The property comparison</returns>
            Default Public ReadOnly Property Prop(name As Expression(Of Func(Of ObjectType, Short))) As NumericOperatorInGroup(Of Short)
                Get
                    If name.NodeType <> System.Linq.Expressions.ExpressionType.Lambda Then Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    If Not name.Body.NodeType = System.Linq.Expressions.ExpressionType.MemberAccess Then Throw New FormatException("The 'name' expression must only select the property name of an object.")

                    _cond.sql.Add("GetValue([obj], '" & name.Body.AsMemberExpression.Member.Name & "') ")

                    Return New NumericOperatorInGroup(Of Short)(_cond)
                End Get
            End Property
            ''' <summary>
            ''' Select a Byte property to compare
            ''' </summary>
            ''' <param name="name">The name of the property, expressed with any getter supported by Parse()</param>
            ''' <returns>The property comparison</returns>
            Default Public ReadOnly Property Prop(name As Expression(Of Func(Of ObjectType, Byte))) As NumericOperatorInGroup(Of Byte)
                Get
                    If name.NodeType <> System.Linq.Expressions.ExpressionType.Lambda Then Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    If Not name.Body.NodeType = System.Linq.Expressions.ExpressionType.MemberAccess Then Throw New FormatException("The 'name' expression must only select the property name of an object.")

                    _cond.sql.Add("GetValue([obj], '" & name.Body.AsMemberExpression.Member.Name & "') ")

                    Return New NumericOperatorInGroup(Of Byte)(_cond)
                End Get
            End Property

            ''' <summary>
            ''' Select a Boolean property to compare
            ''' </summary>
            ''' <param name="name">The name of the property, expressed with any getter supported by Parse()</param>
            ''' <returns>The property comparison</returns>
            Default Public ReadOnly Property Prop(name As Expression(Of Func(Of ObjectType, Boolean))) As BooleanOperatorInGroup
                Get
                    If name.NodeType <> System.Linq.Expressions.ExpressionType.Lambda Then Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    If Not name.Body.NodeType = System.Linq.Expressions.ExpressionType.MemberAccess Then Throw New FormatException("The 'name' expression must only select the property name of an object.")

                    _cond.sql.Add("GetValue([obj], '" & name.Body.AsMemberExpression.Member.Name & "') ")

                    Return New BooleanOperatorInGroup(_cond)
                End Get
            End Property

            ''' <summary>
            ''' Select an unsigned 64-bit integer property to compare
            ''' </summary>
            ''' <param name="name">The name of the property, expressed with any getter supported by Parse()</param>
            ''' <returns>The property comparison</returns>
            Default Public ReadOnly Property Prop(name As Expression(Of Func(Of ObjectType, ULong))) As NumericOperatorInGroup(Of ULong)
                Get
                    If name.NodeType <> System.Linq.Expressions.ExpressionType.Lambda Then Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    If Not name.Body.NodeType = System.Linq.Expressions.ExpressionType.MemberAccess Then Throw New FormatException("The 'name' expression must only select the property name of an object.")

                    _cond.sql.Add("GetValue([obj], '" & name.Body.AsMemberExpression.Member.Name & "') ")

                    Return New NumericOperatorInGroup(Of ULong)(_cond)
                End Get
            End Property
            ''' <summary>
            ''' Select an unsigned 32-bit integer property to compare
            ''' </summary>
            ''' <param name="name">The name of the property, expressed with any getter supported by Parse()</param>
            ''' <returns>The property comparison</returns>
            Default Public ReadOnly Property Prop(name As Expression(Of Func(Of ObjectType, UInteger))) As NumericOperatorInGroup(Of UInteger)
                Get
                    If name.NodeType <> System.Linq.Expressions.ExpressionType.Lambda Then Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    If Not name.Body.NodeType = System.Linq.Expressions.ExpressionType.MemberAccess Then Throw New FormatException("The 'name' expression must only select the property name of an object.")

                    _cond.sql.Add("GetValue([obj], '" & name.Body.AsMemberExpression.Member.Name & "') ")

                    Return New NumericOperatorInGroup(Of UInteger)(_cond)
                End Get
            End Property
            ''' <summary>
            ''' Select an unsigned 16-bit integer property to compare
            ''' </summary>
            ''' <param name="name">The name of the property, expressed with any getter supported by Parse()</param>
            ''' <returns>The property comparison</returns>
            Default Public ReadOnly Property Prop(name As Expression(Of Func(Of ObjectType, UShort))) As NumericOperatorInGroup(Of UShort)
                Get
                    If name.NodeType <> System.Linq.Expressions.ExpressionType.Lambda Then Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    If Not name.Body.NodeType = System.Linq.Expressions.ExpressionType.MemberAccess Then Throw New FormatException("The 'name' expression must only select the property name of an object.")

                    _cond.sql.Add("GetValue([obj], '" & name.Body.AsMemberExpression.Member.Name & "') ")

                    Return New NumericOperatorInGroup(Of UShort)(_cond)
                End Get
            End Property
            ''' <summary>
            ''' Select a signed byte type property to compare
            ''' </summary>
            ''' <param name="name">The name of the property, expressed with any getter supported by Parse()</param>
            ''' <returns>The property comparison</returns>
            Default Public ReadOnly Property Prop(name As Expression(Of Func(Of ObjectType, SByte))) As NumericOperatorInGroup(Of SByte)
                Get
                    If name.NodeType <> System.Linq.Expressions.ExpressionType.Lambda Then Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    If Not name.Body.NodeType = System.Linq.Expressions.ExpressionType.MemberAccess Then Throw New FormatException("The 'name' expression must only select the property name of an object.")

                    _cond.sql.Add("GetValue([obj], '" & name.Body.AsMemberExpression.Member.Name & "') ")

                    Return New NumericOperatorInGroup(Of SByte)(_cond)
                End Get
            End Property

            ''' <summary>
            ''' Select a single-precision floating point property to compare
            ''' </summary>
            ''' <param name="name">The name of the property, expressed with any getter supported by Parse()</param>
            ''' <returns>The property comparison</returns>
            Default Public ReadOnly Property Prop(name As Expression(Of Func(Of ObjectType, Single))) As NumericOperatorInGroup(Of Single)
                Get
                    If name.NodeType <> System.Linq.Expressions.ExpressionType.Lambda Then Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    If Not name.Body.NodeType = System.Linq.Expressions.ExpressionType.MemberAccess Then Throw New FormatException("The 'name' expression must only select the property name of an object.")

                    _cond.sql.Add("GetValue([obj], '" & name.Body.AsMemberExpression.Member.Name & "') ")

                    Return New NumericOperatorInGroup(Of Single)(_cond)
                End Get
            End Property

            ''' <summary>
            ''' Select a double-precision floating point property to compare
            ''' </summary>
            ''' <param name="name">The name of the property, expressed with any getter supported by Parse()</param>
            ''' <returns>The property comparison</returns>
            Default Public ReadOnly Property Prop(name As Expression(Of Func(Of ObjectType, Double))) As NumericOperatorInGroup(Of Double)
                Get
                    If name.NodeType <> System.Linq.Expressions.ExpressionType.Lambda Then Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    If Not name.Body.NodeType = System.Linq.Expressions.ExpressionType.MemberAccess Then Throw New FormatException("The 'name' expression must only select the property name of an object.")

                    _cond.sql.Add("GetValue([obj], '" & name.Body.AsMemberExpression.Member.Name & "') ")

                    Return New NumericOperatorInGroup(Of Double)(_cond)
                End Get
            End Property

            ''' <summary>
            ''' Select a high-precision floating point (decimal) property to compare
            ''' </summary>
            ''' <param name="name">The name of the property, expressed with any getter supported by Parse()</param>
            ''' <returns>The property comparison</returns>
            Default Public ReadOnly Property Prop(name As Expression(Of Func(Of ObjectType, Decimal))) As NumericOperatorInGroup(Of Decimal)
                Get
                    If name.NodeType <> System.Linq.Expressions.ExpressionType.Lambda Then Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    If Not name.Body.NodeType = System.Linq.Expressions.ExpressionType.MemberAccess Then Throw New FormatException("The 'name' expression must only select the property name of an object.")

                    _cond.sql.Add("GetValue([obj], '" & name.Body.AsMemberExpression.Member.Name & "') ")

                    Return New NumericOperatorInGroup(Of Decimal)(_cond)
                End Get
            End Property

            ''' <summary>
            ''' Select a DateTime property to compare
            ''' </summary>
            ''' <param name="name">The name of the property, expressed with any getter supported by Parse()</param>
            ''' <returns>The property comparison</returns>
            Default Public ReadOnly Property Prop(name As Expression(Of Func(Of ObjectType, Date))) As DateOperatorInGroup
                Get
                    If name.NodeType <> System.Linq.Expressions.ExpressionType.Lambda Then Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    If Not name.Body.NodeType = System.Linq.Expressions.ExpressionType.MemberAccess Then Throw New FormatException("The 'name' expression must only select the property name of an object.")

                    _cond.sql.Add("GetValue([obj], '" & name.Body.AsMemberExpression.Member.Name & "') ")

                    Return New DateOperatorInGroup(_cond)
                End Get
            End Property

            ''' <summary>
            ''' Select a GUID property to compare
            ''' </summary>
            ''' <param name="name">The name of the property, expressed with any getter supported by Parse()</param>
            ''' <returns>The property comparison</returns>
            Default Public ReadOnly Property Prop(name As Expression(Of Func(Of ObjectType, Guid))) As GuidOperatorInGroup
                Get
                    If name.NodeType <> System.Linq.Expressions.ExpressionType.Lambda Then Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    If Not name.Body.NodeType = System.Linq.Expressions.ExpressionType.MemberAccess Then Throw New FormatException("The 'name' expression must only select the property name of an object.")

                    _cond.sql.Add("GetValue([obj], '" & name.Body.AsMemberExpression.Member.Name & "') ")

                    Return New GuidOperatorInGroup(_cond)
                End Get
            End Property

            ''' <summary>
            ''' Select a nullable Very Long integer property to compare
            ''' </summary>
            ''' <param name="name">The name of the property, expressed with any getter supported by Parse()</param>
            ''' <returns>The property comparison</returns>
            Default Public ReadOnly Property Prop(name As Expression(Of Func(Of ObjectType, Long?))) As NumericOperatorInGroup(Of Long)
                Get
                    ' The nullable overloads emit exactly the same SQL as the non-nullable ones
                    ' and return the same operator type. For example, Long? returns
                    ' NumericOperatorInGroup(Of Long). Any handling of null values is left to that
                    ' operator and to GetValue.
                    If name.NodeType <> System.Linq.Expressions.ExpressionType.Lambda Then Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    If Not name.Body.NodeType = System.Linq.Expressions.ExpressionType.MemberAccess Then Throw New FormatException("The 'name' expression must only select the property name of an object.")

                    _cond.sql.Add("GetValue([obj], '" & name.Body.AsMemberExpression.Member.Name & "') ")

                    Return New NumericOperatorInGroup(Of Long)(_cond)
                End Get
            End Property
            ''' <summary>
            ''' Select a nullable Integer property to compare
            ''' </summary>
            ''' <param name="name">The name of the property, expressed with any getter supported by Parse()</param>
            ''' <returns>The property comparison</returns>
            Default Public ReadOnly Property Prop(name As Expression(Of Func(Of ObjectType, Integer?))) As NumericOperatorInGroup(Of Integer)
                Get
                    If name.NodeType <> System.Linq.Expressions.ExpressionType.Lambda Then Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    If Not name.Body.NodeType = System.Linq.Expressions.ExpressionType.MemberAccess Then Throw New FormatException("The 'name' expression must only select the property name of an object.")

                    _cond.sql.Add("GetValue([obj], '" & name.Body.AsMemberExpression.Member.Name & "') ")

                    Return New NumericOperatorInGroup(Of Integer)(_cond)
                End Get
            End Property
            ''' <summary>
            ''' Select a nullable Short integer property to compare
            ''' </summary>
            ''' <param name="name">The name of the property, expressed with any getter supported by Parse()</param>
            ''' <returns>The property comparison</returns>
            Default Public ReadOnly Property Prop(name As Expression(Of Func(Of ObjectType, Short?))) As NumericOperatorInGroup(Of Short)
                Get
                    If name.NodeType <> System.Linq.Expressions.ExpressionType.Lambda Then Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    If Not name.Body.NodeType = System.Linq.Expressions.ExpressionType.MemberAccess Then Throw New FormatException("The 'name' expression must only select the property name of an object.")

                    _cond.sql.Add("GetValue([obj], '" & name.Body.AsMemberExpression.Member.Name & "') ")

                    Return New NumericOperatorInGroup(Of Short)(_cond)
                End Get
            End Property
            ''' <summary>
            ''' Select a nullable Byte property to compare
            ''' </summary>
            ''' <param name="name">The name of the property, expressed with any getter supported by Parse()</param>
            ''' <returns>The property comparison</returns>
            Default Public ReadOnly Property Prop(name As Expression(Of Func(Of ObjectType, Byte?))) As NumericOperatorInGroup(Of Byte)
                Get
                    If name.NodeType <> System.Linq.Expressions.ExpressionType.Lambda Then Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    If Not name.Body.NodeType = System.Linq.Expressions.ExpressionType.MemberAccess Then Throw New FormatException("The 'name' expression must only select the property name of an object.")

                    _cond.sql.Add("GetValue([obj], '" & name.Body.AsMemberExpression.Member.Name & "') ")

                    Return New NumericOperatorInGroup(Of Byte)(_cond)
                End Get
            End Property

            ''' <summary>
            ''' Select a nullable unsigned 64-bit integer property to compare
            ''' </summary>
            ''' <param name="name">The name of the property, expressed with any getter supported by Parse()</param>
            ''' <returns>The property comparison</returns>
            Default Public ReadOnly Property Prop(name As Expression(Of Func(Of ObjectType, ULong?))) As NumericOperatorInGroup(Of ULong)
                Get
                    If name.NodeType <> System.Linq.Expressions.ExpressionType.Lambda Then Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    If Not name.Body.NodeType = System.Linq.Expressions.ExpressionType.MemberAccess Then Throw New FormatException("The 'name' expression must only select the property name of an object.")

                    _cond.sql.Add("GetValue([obj], '" & name.Body.AsMemberExpression.Member.Name & "') ")

                    Return New NumericOperatorInGroup(Of ULong)(_cond)
                End Get
            End Property
            ''' <summary>
            ''' Select a nullable unsigned 32-bit integer property to compare
            ''' </summary>
            ''' <param name="name">The name of the property, expressed with any getter supported by Parse()</param>
            ''' <returns>The property comparison</returns>
            Default Public ReadOnly Property Prop(name As Expression(Of Func(Of ObjectType, UInteger?))) As NumericOperatorInGroup(Of UInteger)
                Get
                    If name.NodeType <> System.Linq.Expressions.ExpressionType.Lambda Then Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    If Not name.Body.NodeType = System.Linq.Expressions.ExpressionType.MemberAccess Then Throw New FormatException("The 'name' expression must only select the property name of an object.")

                    _cond.sql.Add("GetValue([obj], '" & name.Body.AsMemberExpression.Member.Name & "') ")

                    Return New NumericOperatorInGroup(Of UInteger)(_cond)
                End Get
            End Property
            ''' <summary>
            ''' Select a nullable unsigned 16-bit integer property to compare
            ''' </summary>
            ''' <param name="name">The name of the property, expressed with any getter supported by Parse()</param>
            ''' <returns>The property comparison</returns>
            Default Public ReadOnly Property Prop(name As Expression(Of Func(Of ObjectType, UShort?))) As NumericOperatorInGroup(Of UShort)
                Get
                    If name.NodeType <> System.Linq.Expressions.ExpressionType.Lambda Then Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    If Not name.Body.NodeType = System.Linq.Expressions.ExpressionType.MemberAccess Then Throw New FormatException("The 'name' expression must only select the property name of an object.")

                    _cond.sql.Add("GetValue([obj], '" & name.Body.AsMemberExpression.Member.Name & "') ")

                    Return New NumericOperatorInGroup(Of UShort)(_cond)
                End Get
            End Property
            ''' <summary>
            ''' Select a nullable signed byte type property to compare
            ''' </summary>
            ''' <param name="name">The name of the property, expressed with any getter supported by Parse()</param>
            ''' <returns>The property comparison</returns>
            Default Public ReadOnly Property Prop(name As Expression(Of Func(Of ObjectType, SByte?))) As NumericOperatorInGroup(Of SByte)
                Get
                    If name.NodeType <> System.Linq.Expressions.ExpressionType.Lambda Then Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    If Not name.Body.NodeType = System.Linq.Expressions.ExpressionType.MemberAccess Then Throw New FormatException("The 'name' expression must only select the property name of an object.")

                    _cond.sql.Add("GetValue([obj], '" & name.Body.AsMemberExpression.Member.Name & "') ")

                    Return New NumericOperatorInGroup(Of SByte)(_cond)
                End Get
            End Property

            ''' <summary>
            ''' Select a nullable single-precision floating point property to compare
            ''' </summary>
            ''' <param name="name">The name of the property, expressed with any getter supported by Parse()</param>
            ''' <returns>The property comparison</returns>
            Default Public ReadOnly Property Prop(name As Expression(Of Func(Of ObjectType, Single?))) As NumericOperatorInGroup(Of Single)
                Get
                    If name.NodeType <> System.Linq.Expressions.ExpressionType.Lambda Then Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    If Not name.Body.NodeType = System.Linq.Expressions.ExpressionType.MemberAccess Then Throw New FormatException("The 'name' expression must only select the property name of an object.")

                    _cond.sql.Add("GetValue([obj], '" & name.Body.AsMemberExpression.Member.Name & "') ")

                    Return New NumericOperatorInGroup(Of Single)(_cond)
                End Get
            End Property

            ''' <summary>
            ''' Select a nullable double-precision floating point property to compare
            ''' </summary>
            ''' <param name="name">The name of the property, expressed with any getter supported by Parse()</param>
            ''' <returns>The property comparison</returns>
            Default Public ReadOnly Property Prop(name As Expression(Of Func(Of ObjectType, Double?))) As NumericOperatorInGroup(Of Double)
                Get
                    If name.NodeType <> System.Linq.Expressions.ExpressionType.Lambda Then Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    If Not name.Body.NodeType = System.Linq.Expressions.ExpressionType.MemberAccess Then Throw New FormatException("The 'name' expression must only select the property name of an object.")

                    _cond.sql.Add("GetValue([obj], '" & name.Body.AsMemberExpression.Member.Name & "') ")

                    Return New NumericOperatorInGroup(Of Double)(_cond)
                End Get
            End Property

            ''' <summary>
            ''' Select a nullable high-precision floating point (decimal) property to compare
            ''' </summary>
            ''' <param name="name">The name of the property, expressed with any getter supported by Parse()</param>
            ''' <returns>The property comparison</returns>
            Default Public ReadOnly Property Prop(name As Expression(Of Func(Of ObjectType, Decimal?))) As NumericOperatorInGroup(Of Decimal)
                Get
                    If name.NodeType <> System.Linq.Expressions.ExpressionType.Lambda Then Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    If Not name.Body.NodeType = System.Linq.Expressions.ExpressionType.MemberAccess Then Throw New FormatException("The 'name' expression must only select the property name of an object.")

                    _cond.sql.Add("GetValue([obj], '" & name.Body.AsMemberExpression.Member.Name & "') ")

                    Return New NumericOperatorInGroup(Of Decimal)(_cond)
                End Get
            End Property

            ''' <summary>
            ''' Select a nullable DateTime property to compare
            ''' </summary>
            ''' <param name="name">The name of the property, expressed with any getter supported by Parse()</param>
            ''' <returns>The property comparison</returns>
            Default Public ReadOnly Property Prop(name As Expression(Of Func(Of ObjectType, Date?))) As DateOperatorInGroup
                Get
                    If name.NodeType <> System.Linq.Expressions.ExpressionType.Lambda Then Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    If Not name.Body.NodeType = System.Linq.Expressions.ExpressionType.MemberAccess Then Throw New FormatException("The 'name' expression must only select the property name of an object.")

                    _cond.sql.Add("GetValue([obj], '" & name.Body.AsMemberExpression.Member.Name & "') ")

                    Return New DateOperatorInGroup(_cond)
                End Get
            End Property

            ''' <summary>
            ''' Select a nullable GUID property to compare
            ''' </summary>
            ''' <param name="name">The name of the property, expressed with any getter supported by Parse()</param>
            ''' <returns>The property comparison</returns>
            Default Public ReadOnly Property Prop(name As Expression(Of Func(Of ObjectType, Guid?))) As GuidOperatorInGroup
                Get
                    If name.NodeType <> System.Linq.Expressions.ExpressionType.Lambda Then Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    If Not name.Body.NodeType = System.Linq.Expressions.ExpressionType.MemberAccess Then Throw New FormatException("The 'name' expression must only select the property name of an object.")

                    _cond.sql.Add("GetValue([obj], '" & name.Body.AsMemberExpression.Member.Name & "') ")

                    Return New GuidOperatorInGroup(_cond)
                End Get
            End Property

            ''' <summary>
            ''' Select a nullable String property to compare
            ''' </summary>
            ''' <param name="name">The name of the property, expressed with any getter supported by Parse()</param>
            ''' <returns>The property comparison</returns>
            Default Public ReadOnly Property Prop(name As Expression(Of Func(Of ObjectType, String))) As StringOperator
                Get
                    ' The empty ElseIf branch is the accepted case, a lambda whose body is a
                    ' member access. Every other shape throws. No text is added to _cond.sql here;
                    ' the fragment is passed to StringOperator instead. This fragment also has no
                    ' trailing space, unlike the other overloads.
                    If name.NodeType <> System.Linq.Expressions.ExpressionType.Lambda Then
                        Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    ElseIf name.Body.NodeType = System.Linq.Expressions.ExpressionType.MemberAccess Then
                    Else
                        Throw New FormatException("The 'name' expression must only select the property name of an object.")
                    End If

                    ' The member name is read only after both checks have passed, so the body here
                    ' is always a member access.
                    Return New StringOperator(_cond, "GetValue([obj], '" & name.Body.AsMemberExpression.Member.Name & "')")
                End Get
            End Property

            ''' <summary>
            ''' Define a condition which will match the property against a regular expression
            ''' </summary>
            ''' <param name="name">The name of the property to be tested for matching</param>
            ''' <param name="rx">The regular expression to match against the string value of the property</param>
            ''' <returns>0 or more output columns and/or a join type (if any)</returns>
            Public ReadOnly Property PropMatch(name As Expression(Of Func(Of ObjectType, String)), rx As Regex) As __.ContinueOrEnd
                Get
                    ' The regex is checked before the name expression, so a null rx is reported
                    ' even when the name expression is also invalid. On either failure nothing has
                    ' been added to _cond.sql yet.
                    If rx Is Nothing Then Throw New ArgumentNullException("The rx parameter cannot be null.")

                    ' These are the same lambda checks as in the Prop overloads. They run before
                    ' the reflection read, so a malformed name never reaches the regex handling.
                    If name.NodeType <> System.Linq.Expressions.ExpressionType.Lambda Then
                        Throw New FormatException("The 'name' expression must be a Lambda expression that selects a property or field name from the object.")
                    ElseIf name.Body.NodeType = System.Linq.Expressions.ExpressionType.MemberAccess Then
                    Else
                        Throw New FormatException("The 'name' expression must only select the property name of an object.")
                    End If

                    ' Only the pattern text is read, from the Regex object's non-public instance
                    ' field named "pattern". This works only while that field exists on the
                    ' runtime's Regex type. If GetField finds nothing it returns Nothing, and the
                    ' GetValue call then throws. The RegexOptions the caller set on rx, such as
                    ' IgnoreCase or Multiline, reach the SQL as a leading inline group
                    ' (InlineOptions).
                    Dim s = rx.GetType().GetField("pattern", Reflection.BindingFlags.IgnoreCase Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(rx)

                    ' Single quotes in the pattern are doubled to keep it one SQL string literal.
                    ' For example, the pattern it's becomes 'it''s'. The test is written as "!=
                    ' false" rather than "= true". If Regex ever yields NULL, SQLite treats NULL
                    ' != false as NULL, so the row is not matched.
                    _cond.sql.Add("Regex(GetValue([obj], '" & name.Body.AsMemberExpression.Member.Name & "'), '" & CStr(InlineOptions(rx) & s).Replace("'", "''") & "') != false")

                    ' Unlike Match and CaseMatch, no "(?i:" or "(?-i:" wrapper is added here, so
                    ' the case rules come from rx's options and the pattern.
                    Return New __.ContinueOrEnd(_cond)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' The type is public because the fluent chain returns it to callers. It is hidden from
        ''' editor member lists, so it does not appear as something to create or browse directly.
        ''' </summary>
        <EditorBrowsable(EditorBrowsableState.Never)>
        Public Class StringRegexOperator
            ''' <summary>
            ''' The constructor is Friend, so only code in this assembly can create the operator.
            ''' The condition passed in is the one whose sql list each rule method appends to.
            ''' </summary>
            Friend Sub New(cond As Condition, propName As String)
                _cond = cond
                _name = propName
            End Sub

            ''' <summary>
            ''' This is the shared condition that each rule method appends its predicate to.
            ''' </summary>
            Private _cond As Condition
            ''' <summary>
            ''' This is the property name as given to the constructor. It is put between single
            ''' quotes in the generated SQL without any quote doubling.
            ''' </summary>
            Private _name As String

            ''' <summary>
            ''' Define a condition which will match the 'LIKE' rule
            ''' </summary>
            ''' <param name="rx">The regular expression to match against the string value of the property</param>
            ''' <param name="EscapeChar">(Ignored) The character to serve as the escape prefix if any special characters need to be tested</param>
            ''' <returns>0 or more output columns and/or a join type (if any)</returns>
            ''' <remarks>Includes the 'i' ignore case modifier, allowing the pattern to be always tested and filtered without case regard.</remarks>
            Default Public ReadOnly Property Match(rx As Regex, Optional EscapeChar As Char = "`"c) As __.ContinueOrEnd
                Get
                    ' This reads the pattern the same way as PropMatch. Case behavior comes from
                    ' the wrapper added next, which overrides rx's IgnoreCase; its other options
                    ' are put in front. If rx is Nothing, this line fails, because there is no null
                    ' check in this class.
                    Dim s = rx.GetType().GetField("pattern", Reflection.BindingFlags.IgnoreCase Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(rx)
                    ' The whole pattern is wrapped in a scoped inline group instead of only
                    ' getting an "(?i)" prefix. The group closes after the original text, so
                    ' alternation keeps its meaning. For example, "^ab|cd$" becomes
                    ' "(?i:^ab|cd$)", and both branches ignore case. An inline "(?-i)" written
                    ' inside the pattern still switches case sensitivity back on for its own part.
                    s = "(?i:" & s & ")"

                    ' Each rule adds one finished predicate to the shared sql list and then
                    ' returns ContinueOrEnd. Calling two rules in a row on the same instance adds
                    ' two predicates.
                    _cond.sql.Add("Regex(GetValue([obj], '" & _name & "'), '" & CStr(InlineOptions(rx) & s).Replace("'", "''") & "') != false")
                    Return New __.ContinueOrEnd(_cond)
                End Get
            End Property

            ''' <summary>
            ''' Define a condition which will match the 'NOT LIKE' rule
            ''' </summary>
            ''' <param name="rx">The regular expression to match against the string value of the property</param>
            ''' <param name="EscapeChar">(Ignored) The character to serve as the escape prefix if any special characters need to be tested</param>
            ''' <returns>0 or more output columns and/or a join type (if any)</returns>
            Public ReadOnly Property NotMatch(rx As Regex, Optional EscapeChar As Char = "`"c) As __.ContinueOrEnd
                Get
                    ' This reads the same private pattern field. The "(?i:" wrapper added next
                    ' makes the negated test ignore case too.
                    Dim s = rx.GetType().GetField("pattern", Reflection.BindingFlags.IgnoreCase Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(rx)
                    s = "(?i:" & s & ")"

                    ' This is the negated form of Match: the same wrapped pattern, compared with
                    ' "= false". A row where Regex yields NULL satisfies neither "= false" nor "!=
                    ' false" in SQLite. So Match and NotMatch together need not cover every row.
                    _cond.sql.Add("Regex(GetValue([obj], '" & _name & "'), '" & CStr(InlineOptions(rx) & s).Replace("'", "''") & "') = false")
                    Return New __.ContinueOrEnd(_cond)
                End Get
            End Property

            ''' <summary>
            ''' Define a condition which will match the 'MATCH' rule
            ''' </summary>
            ''' <param name="rx">The regular expression to match against the string value of the property</param>
            ''' <param name="EscapeChar">(Ignored) The character to serve as the escape prefix if any special characters need to be tested</param>
            ''' <returns>0 or more output columns and/or a join type (if any)</returns>
            ''' <remarks>Turns off the 'i' ignore case modifier, allowing the pattern to be tested for exact property case and always filtered using exact case.</remarks>
            Public ReadOnly Property CaseMatch(rx As Regex, Optional EscapeChar As Char = "`"c) As __.ContinueOrEnd
                Get
                    ' This reads the same private pattern field. Exact-case matching comes from
                    ' the wrapper added next, whatever rx's IgnoreCase option says.
                    Dim s = rx.GetType().GetField("pattern", Reflection.BindingFlags.IgnoreCase Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(rx)
                    ' "(?-i:" turns case-insensitive matching off for the whole pattern, so "Abc"
                    ' only matches that exact case. For example, "x|y" becomes "(?-i:x|y)". An
                    ' inline "(?i)" inside the pattern can still re-enable ignore case for the
                    ' part it covers.
                    s = "(?-i:" & s & ")"

                    _cond.sql.Add("Regex(GetValue([obj], '" & _name & "'), '" & CStr(InlineOptions(rx) & s).Replace("'", "''") & "') != false")
                    Return New __.ContinueOrEnd(_cond)
                End Get
            End Property

            ''' <summary>
            ''' Define a condition which will match the 'NOT MATCH' rule
            ''' </summary>
            ''' <param name="rx">The regular expression to match against the string value of the property</param>
            ''' <param name="EscapeChar">(Ignored) The character to serve as the escape prefix if any special characters need to be tested</param>
            ''' <returns>0 or more output columns and/or a join type (if any)</returns>
            Public ReadOnly Property CaseNotMatch(rx As Regex, Optional EscapeChar As Char = "`"c) As __.ContinueOrEnd
                Get
                    ' This reads the pattern the same way. The "(?-i:" wrapper added next keeps
                    ' the negated test case-sensitive, the same as CaseMatch.
                    Dim s = rx.GetType().GetField("pattern", Reflection.BindingFlags.IgnoreCase Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(rx)
                    s = "(?-i:" & s & ")"

                    ' This is the negated form of CaseMatch. The pattern is wrapped the same way
                    ' and the result is compared with "= false". In SQLite, a NULL result from
                    ' Regex fails both this test and the CaseMatch test.
                    _cond.sql.Add("Regex(GetValue([obj], '" & _name & "'), '" & CStr(InlineOptions(rx) & s).Replace("'", "''") & "') = false")
                    Return New __.ContinueOrEnd(_cond)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' The options of rx that have an inline form (i, m, n, s, x), as a leading "(?imnsx)" group, so
        ''' a pattern sent to the query keeps them. Empty when rx has none of them.
        ''' </summary>
        Friend Shared Function InlineOptions(rx As Regex) As String
            Dim flags = String.Concat(From f In {(RegexOptions.IgnoreCase, "i"), (RegexOptions.Multiline, "m"), (RegexOptions.ExplicitCapture, "n"), (RegexOptions.Singleline, "s"), (RegexOptions.IgnorePatternWhitespace, "x")} Where rx.Options.HasFlag(f.Item1) Select f.Item2)
            Return If(flags = "", "", "(?" & flags & ")")
        End Function

    End Class

End Class
