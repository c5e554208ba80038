' Casts an expression to MemberExpression; other expression kinds throw InvalidCastException.
Imports System.Linq.Expressions
Module __extensions
  <System.Runtime.CompilerServices.Extension>
  Public Function AsMemberExpression(exp As Expression) As MemberExpression
    Return DirectCast(exp, MemberExpression)
  End Function

End Module
