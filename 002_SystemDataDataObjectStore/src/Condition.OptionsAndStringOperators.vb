Imports System.ComponentModel

Partial Public Class Condition(Of ObjectType)
  Partial Public Class __
    ''' <summary>
    ''' Members keep their declaration order, so each one's underlying integer value depends on its
    ''' position; inserting or reordering members changes those values.
    ''' </summary>
    Public Enum GuidOptions
      ''' <summary>
      ''' GuidAsHyphenString is 0, GuidAsHexOnly 1 and GuidAsBinary 2, since no member sets an
      ''' explicit value.
      ''' </summary>
      GuidAsHyphenString
      GuidAsHexOnly
      GuidAsBinary
    End Enum
    ''' <summary>
    ''' DatesAsTicks is 0 and the three string members follow as 1 to 3, since no member sets an
    ''' explicit value.
    ''' </summary>
    Public Enum DateOptions
      DatesAsTicks
      DatesAs_s_String
      DatesAs_o_String
      DatesAs_u_String
    End Enum
    ''' <summary>
    ''' TextOperators sits between the numeric comparisons and the text ones, and EndOfOperators
    ''' follows the last text operator. Moving either marker changes which side a member falls on by
    ''' value.
    ''' </summary>
    Public Enum FilterOperator
      NumericEqual
      NumericNotEqual
      GreaterThan
      GreaterThanOrEqual
      LessThan
      LessThanOrEqual
      ''' <summary>
      ''' With implicit numbering, NumericEqual through LessThanOrEqual are 0 to 5 and TextOperators
      ''' is 6, so a member below 6 is a numeric comparison and one from 7 up is a text one.
      ''' </summary>
      TextOperators
      Equal
      NotEqual
      Match
      NotMatch
      CaseMatch
      CaseNotMatch
      [Like]
      NotLike
      CaseLike
      CaseNotLike
      CaseEqual
      CaseNotEqual
      ''' <summary>
      ''' EndOfOperators is 18, one past CaseNotEqual at 17.
      ''' </summary>
      EndOfOperators
    End Enum

    ''' <summary>
    ''' EditorBrowsableState.Never hides the class from IntelliSense member lists; it stays public
    ''' and usable from code.
    ''' </summary>
    <EditorBrowsable(ComponentModel.EditorBrowsableState.Never)>
    Public Class StringOperator
      ''' <summary>
      ''' Every fragment and parameter goes into this shared Condition, so several operator objects
      ''' built on one Condition all append to the same sql list and the same params map.
      ''' </summary>
      Private _cond As Condition
      ''' <summary>
      ''' The name is written into each fragment as text, while compared values go through params
      ''' placeholders.
      ''' </summary>
      Private _name As String

      Friend Sub New(cond As Condition, name As String)
        _cond = cond
        _name = name
      End Sub

      ''' <summary>
      ''' Browsable(False) keeps Equals out of a property grid while EditorBrowsable(Always) keeps
      ''' it listed in IntelliSense; the result is the inherited reference comparison.
      ''' </summary>
      <Browsable(False), EditorBrowsable(ComponentModel.EditorBrowsableState.Always)>
      Public Overrides Function Equals(obj As Object) As Boolean
        Return MyBase.Equals(obj)
      End Function

      ''' <summary>
      ''' Only "length(name) " is written here; the comparison itself comes from the numeric
      ''' operator, which appends to the same condition.
      ''' </summary>
      Public ReadOnly Property Length As NumericOperator(Of UInt32)
        Get
          ' For a name Title this writes "length(Title) "; SQLite's length counts the characters
          ' of a text value.
          _cond.sql.Add(String.Format("length({0}) ", _name))
          Return New NumericOperator(Of UInt32)(_cond)
        End Get
      End Property
      Public ReadOnly Property IsNull() As ContinueOrEnd
        Get
          _cond.sql.Add(String.Format("{0} IS NULL ", _name))
          Return New ContinueOrEnd(_cond)
        End Get
      End Property
      Public ReadOnly Property IsNotNull() As ContinueOrEnd
        Get
          _cond.sql.Add(String.Format("{0} IS NOT NULL ", _name))
          Return New ContinueOrEnd(_cond)
        End Get
      End Property
      Public ReadOnly Property IsNullOrEmpty() As ContinueOrEnd
        Get
          ' An empty string and NULL are different values in SQLite, so both are tested.
          _cond.sql.Add(String.Format(" ({0} = '' OR {1} IS NULL) ", _name, _name))
          Return New ContinueOrEnd(_cond)
        End Get
      End Property
      Public ReadOnly Property IsNotNullOrEmpty() As ContinueOrEnd
        Get
          _cond.sql.Add(String.Format(" ({0} != '' AND {1} IS NOT NULL) ", _name, _name))
          Return New ContinueOrEnd(_cond)
        End Get
      End Property
      Public ReadOnly Property IsNullOrWhiteSpace() As ContinueOrEnd
        Get
          ' The trim character set is written inline into the SQL: space, CR, LF, tab and
          ' Chr(160). Any other whitespace character counts as content.
          _cond.sql.Add(String.Format(" ({0} IS NULL OR trim({1}, ' {2}{3}{4}{5}') = '')", _name, _name, vbCr, vbLf, vbTab, Chr(160)))
          Return New ContinueOrEnd(_cond)
        End Get
      End Property
      Public ReadOnly Property IsNotNullOrWhiteSpace() As ContinueOrEnd
        Get
          ' Unlike the IS NULL fragments, the two whitespace fragments end with no trailing space.
          _cond.sql.Add(String.Format(" ({0} IS NOT NULL AND trim({1}, ' {2}{3}{4}{5}') != '')", _name, _name, vbCr, vbLf, vbTab, Chr(160)))
          Return New ContinueOrEnd(_cond)
        End Get
      End Property
      Default Public ReadOnly Property IsEqualTo(v As String, Optional EscapeChar As Char = "`"c, Optional IgnoreCase As Boolean = True) As ContinueOrEnd
        Get
          ' An equality test has no wildcards, so % and _ are compared as they are.
          ' The key is the value as given, so any lookup into params must use that same form.
          If Not _cond.params.ContainsKey(v) Then
            ' The placeholder number is the map's count before insertion, so the first value gets
            ' @param_000 and the next distinct one @param_001, while a value seen before reuses
            ' its placeholder. Past 999 entries the number grows to four digits.
            _cond.params(v) = String.Format("@param_{0:000}", _cond.params.Count)
          End If
          ' COLLATE NOCASE in SQLite folds only ASCII letters.
          _cond.sql.Add(String.Format("{0} = {1}{2}", _name, _cond.params.item(v), If(IgnoreCase, " COLLATE NOCASE", "")))
          Return New ContinueOrEnd(_cond)
        End Get
      End Property
      Public ReadOnly Property IsNotEqualTo(v As String, Optional EscapeChar As Char = "`"c, Optional IgnoreCase As Boolean = True) As ContinueOrEnd
        Get
          ' This shares the params map with IsEqualTo, so a value tested for both equality and
          ' inequality binds one placeholder.
          If Not _cond.params.ContainsKey(v) Then
            _cond.params(v) = String.Format("@param_{0:000}", _cond.params.Count)
          End If
          _cond.sql.Add(String.Format("{0} != {1}{2}", _name, _cond.params.item(v), If(IgnoreCase, " COLLATE NOCASE", "")))
          Return New ContinueOrEnd(_cond)
        End Get
      End Property
      Public ReadOnly Property StartsWith(v As String, Optional EscapeChar As Char = "`"c, Optional IgnoreCase As Boolean = True) As ContinueOrEnd
        Get
          ' A % is rewritten to the escaped form unless a backtick comes before it or it is the
          ' last character; the lookbehind checks for a backtick whatever EscapeChar is.
          ' Regex.Replace throws ArgumentNullException when v is Nothing.
          v = Text.RegularExpressions.Regex.Replace(v, "(?<!`)%(?!$)", String.Format("{0}%", EscapeChar))
          ' The same rule applies to _, so "50%_x" becomes "50`%`_x" here and "50`%`_x%" once the
          ' trailing % is added.
          v = Text.RegularExpressions.Regex.Replace(v, "(?<!`)_(?!$)", String.Format("{0}_", EscapeChar))
          ' "ab" becomes "ab%". Input that already ends in % is used as it is.
          If Not v.EndsWith("%") Then
            v += "%"
          End If
          ' The key is the rewritten pattern, so StartsWith("ab") and IsEqualTo("ab%") on the same
          ' Condition share one placeholder.
          If Not _cond.params.ContainsKey(v) Then
            _cond.params(v) = String.Format("@param_{0:000}", _cond.params.Count)
          End If
          ' The escape character is bound as its own parameter, keyed by its one-character text,
          ' and is numbered after the pattern, for example @param_001 after @param_000.
          If Not _cond.params.ContainsKey(EscapeChar.ToString) Then
            _cond.params(EscapeChar.ToString) = String.Format("@param_{0:000}", _cond.params.Count)
          End If
          ' For a name Title with an empty params map and default arguments, this writes "Title
          ' LIKE @param_000 COLLATE NOCASE ESCAPE @param_001".
          _cond.sql.Add(String.Format("{0} LIKE {1}{2} ESCAPE {3}", _name, _cond.params.item(v), If(IgnoreCase, " COLLATE NOCASE", ""), _cond.params.item(EscapeChar.ToString)))
          Return New ContinueOrEnd(_cond)
        End Get
      End Property
      Public ReadOnly Property EndsWith(v As String, Optional EscapeChar As Char = "`"c, Optional IgnoreCase As Boolean = True) As ContinueOrEnd
        Get
          ' A trailing % survives the rewrite, so EndsWith("ab%") becomes "%ab%" and matches the
          ' text anywhere, as Contains would.
          v = Text.RegularExpressions.Regex.Replace(v, "(?<!`)%(?!$)", String.Format("{0}%", EscapeChar))
          v = Text.RegularExpressions.Regex.Replace(v, "(?<!`)_(?!$)", String.Format("{0}_", EscapeChar))
          ' "ab" becomes "%ab". Input that already starts with % is used as it is.
          If Not v.StartsWith("%") Then
            v = "%" + v
          End If
          If Not _cond.params.ContainsKey(v) Then
            _cond.params(v) = String.Format("@param_{0:000}", _cond.params.Count)
          End If
          If Not _cond.params.ContainsKey(EscapeChar.ToString) Then
            _cond.params(EscapeChar.ToString) = String.Format("@param_{0:000}", _cond.params.Count)
          End If
          _cond.sql.Add(String.Format("{0} LIKE {1}{2} ESCAPE {3}", _name, _cond.params.item(v), If(IgnoreCase, " COLLATE NOCASE", ""), _cond.params.item(EscapeChar.ToString)))
          Return New ContinueOrEnd(_cond)
        End Get
      End Property
      Public ReadOnly Property Contains(v As String, Optional EscapeChar As Char = "`"c, Optional IgnoreCase As Boolean = True) As ContinueOrEnd
        Get
          ' "a_b" becomes "a`_b" here and "%a`_b%" after the two checks below.
          v = Text.RegularExpressions.Regex.Replace(v, "(?<!`)%(?!$)", String.Format("{0}%", EscapeChar))
          v = Text.RegularExpressions.Regex.Replace(v, "(?<!`)_(?!$)", String.Format("{0}_", EscapeChar))
          ' Together with the next check, "ab" becomes "%ab%". A % already present at either end
          ' is not doubled.
          If Not v.EndsWith("%") Then
            v += "%"
          End If
          If Not v.StartsWith("%") Then
            v = "%" + v
          End If
          ' Inputs that rewrite to the same pattern, such as "ab" and "ab%", both end up as "%ab%"
          ' and share one placeholder.
          If Not _cond.params.ContainsKey(v) Then
            _cond.params(v) = String.Format("@param_{0:000}", _cond.params.Count)
          End If
          If Not _cond.params.ContainsKey(EscapeChar.ToString) Then
            _cond.params(EscapeChar.ToString) = String.Format("@param_{0:000}", _cond.params.Count)
          End If
          _cond.sql.Add(String.Format("{0} LIKE {1}{2} ESCAPE {3}", _name, _cond.params.item(v), If(IgnoreCase, " COLLATE NOCASE", ""), _cond.params.item(EscapeChar.ToString)))
          Return New ContinueOrEnd(_cond)
        End Get
      End Property
    End Class

    ''' <summary>
    ''' Only the right-hand side of a comparison is built here, so the left side must already be the
    ''' last fragment in the shared sql list when one of these properties is read.
    ''' </summary>
    <EditorBrowsable(ComponentModel.EditorBrowsableState.Never)>
    Public Class StringOperatorInGroup
      ''' <summary>
      ''' This class keeps no name, because no fragment it writes names a column.
      ''' </summary>
      Private _cond As Condition

      Friend Sub New(cond As Condition)
        _cond = cond
      End Sub

      ''' <summary>
      ''' The raw value is both the params key and the bound text.
      ''' </summary>
      Default Public ReadOnly Property IsEqualTo(v As String) As ContinueOrEndGroup
        Get
          If Not _cond.params.ContainsKey(v) Then
            _cond.params(v) = String.Format("@param_{0:000}", _cond.params.Count)
          End If
          ' With an empty params map, IsEqualTo("x") appends " = @param_000", which completes
          ' whatever the previous fragment left open.
          _cond.sql.Add(String.Format(" = {0}", _cond.params.item(v)))
          Return New ContinueOrEndGroup(_cond)
        End Get
      End Property
      Public ReadOnly Property IsNotEqualTo(v As String) As ContinueOrEndGroup
        Get
          If Not _cond.params.ContainsKey(v) Then
            _cond.params(v) = String.Format("@param_{0:000}", _cond.params.Count)
          End If
          ' There is no COLLATE clause here, so the comparison uses the column's own collation
          ' instead of folding case.
          _cond.sql.Add(String.Format(" != {0}", _cond.params.item(v)))
          Return New ContinueOrEndGroup(_cond)
        End Get
      End Property
      ''' <summary>
      ''' There is no IgnoreCase option and no COLLATE clause, so case handling is SQLite's default
      ''' LIKE, which ignores case only for ASCII letters.
      ''' </summary>
      Public ReadOnly Property StartsWith(v As String, Optional EscapeChar As Char = "`"c) As ContinueOrEndGroup
        Get
          v = Text.RegularExpressions.Regex.Replace(v, "(?<!`)%(?!$)", String.Format("{0}%", EscapeChar))
          v = Text.RegularExpressions.Regex.Replace(v, "(?<!`)_(?!$)", String.Format("{0}_", EscapeChar))
          If Not v.EndsWith("%") Then
            v += "%"
          End If
          If Not _cond.params.ContainsKey(v) Then
            _cond.params(v) = String.Format("@param_{0:000}", _cond.params.Count)
          End If
          If Not _cond.params.ContainsKey(EscapeChar.ToString) Then
            _cond.params(EscapeChar.ToString) = String.Format("@param_{0:000}", _cond.params.Count)
          End If
          ' For StartsWith("ab") on an empty params map this appends " LIKE @param_000 ESCAPE
          ' @param_001".
          _cond.sql.Add(String.Format(" LIKE {0} ESCAPE {1}", _cond.params.item(v), _cond.params.item(EscapeChar.ToString)))
          Return New ContinueOrEndGroup(_cond)
        End Get
      End Property
      Public ReadOnly Property EndsWith(v As String, Optional EscapeChar As Char = "`"c) As ContinueOrEndGroup
        Get
          ' The escaping and the added % follow the same rules as StringOperator.EndsWith, so
          ' "ab%" again becomes "%ab%".
          v = Text.RegularExpressions.Regex.Replace(v, "(?<!`)%(?!$)", String.Format("{0}%", EscapeChar))
          v = Text.RegularExpressions.Regex.Replace(v, "(?<!`)_(?!$)", String.Format("{0}_", EscapeChar))
          If Not v.StartsWith("%") Then
            v = "%" + v
          End If
          If Not _cond.params.ContainsKey(v) Then
            _cond.params(v) = String.Format("@param_{0:000}", _cond.params.Count)
          End If
          If Not _cond.params.ContainsKey(EscapeChar.ToString) Then
            _cond.params(EscapeChar.ToString) = String.Format("@param_{0:000}", _cond.params.Count)
          End If
          _cond.sql.Add(String.Format(" LIKE {0} ESCAPE {1}", _cond.params.item(v), _cond.params.item(EscapeChar.ToString)))
          Return New ContinueOrEndGroup(_cond)
        End Get
      End Property
      Public ReadOnly Property Contains(v As String, Optional EscapeChar As Char = "`"c) As ContinueOrEndGroup
        Get
          ' The rewrite and wrapping match StringOperator.Contains; only the column name and the
          ' COLLATE clause are absent from the fragment.
          v = Text.RegularExpressions.Regex.Replace(v, "(?<!`)%(?!$)", String.Format("{0}%", EscapeChar))
          v = Text.RegularExpressions.Regex.Replace(v, "(?<!`)_(?!$)", String.Format("{0}_", EscapeChar))
          If Not v.EndsWith("%") Then
            v += "%"
          End If
          If Not v.StartsWith("%") Then
            v = "%" + v
          End If
          If Not _cond.params.ContainsKey(v) Then
            _cond.params(v) = String.Format("@param_{0:000}", _cond.params.Count)
          End If
          If Not _cond.params.ContainsKey(EscapeChar.ToString) Then
            _cond.params(EscapeChar.ToString) = String.Format("@param_{0:000}", _cond.params.Count)
          End If
          ' The pattern and escape placeholders are looked up again here because either one may
          ' have been created by an earlier call on the same Condition.
          _cond.sql.Add(String.Format(" LIKE {0} ESCAPE {1}", _cond.params.item(v), _cond.params.item(EscapeChar.ToString)))
          Return New ContinueOrEndGroup(_cond)
        End Get
      End Property
    End Class

  End Class

End Class
