' Describes an ordering on one named property. A Sort is built either from text such as "Name
' desc" or from a name with an explicit System.Data.SqlClient SortOrder, and a plain string
' converts to it implicitly. The subclasses fix ascending or descending orders on WhenChanged and
' WhenCreated.
Imports System.Data.SqlClient

Public Class Sort
    Public Property PropName As String
    Public Property Order As SortOrder
    Public Property CaseSensitive As Boolean
    ''' <summary>
    ''' Splits at the first space. A direction word beginning with "a" or "d", in any case, picks
    ''' the order; any other word leaves Order at the enum's default zero value. For example, "Name
    ''' DESC" gives PropName "Name" with Descending, and "Name" alone gives Ascending. CaseSensitive
    ''' stays False here.
    ''' </summary>
    Sub New(ByVal propName As String)
        If propName.Contains(" ") Then
            Me.PropName = propName.Substring(0, propName.IndexOf(" "))
            If propName.Substring(propName.IndexOf(" ") + 1).StartsWith("a", StringComparison.OrdinalIgnoreCase) Then
                Me.Order = SortOrder.Ascending
            ElseIf propName.Substring(propName.IndexOf(" ") + 1).StartsWith("d", StringComparison.OrdinalIgnoreCase) Then
                Me.Order = SortOrder.Descending
            End If
        Else
            Me.PropName = propName
            Me.Order = SortOrder.Ascending
        End If
    End Sub

    Sub New(ByVal propName As String, ByVal order As SortOrder)
        Me.PropName = propName
        Me.Order = order
    End Sub

    ''' <summary>
    ''' Lets a bare string such as "Title asc" be passed wherever a Sort is expected, using the
    ''' parsing constructor.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal var As String) As Sort
        Return New Sort(var)
    End Operator
End Class

Public Class WhenChangedSortAsc
    Inherits Sort
    Sub New()
        MyBase.New("WhenChanged", SortOrder.Ascending)
    End Sub
End Class
Public Class WhenChangedSortDesc
    Inherits Sort
    Sub New()
        MyBase.New("WhenChanged", SortOrder.Descending)
    End Sub
End Class
Public Class WhenCreatedSortAsc
    Inherits Sort
    Sub New()
        MyBase.New("WhenCreated", SortOrder.Ascending)
    End Sub
End Class
Public Class WhenCreatedSortDesc
    Inherits Sort
    Sub New()
        MyBase.New("WhenCreated", SortOrder.Descending)
    End Sub
End Class
