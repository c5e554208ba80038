' A list of script variables that can be bound to controls, with case-insensitive lookup by name
' and helpers that build or bulk-add items. Each item goes through the list's own Add.
Imports System.Management.Automation
Imports System.Windows.Forms

Public Class ScriptVariableCollection
    Inherits System.ComponentModel.BindingList(Of ScriptVariable)

    Default Public ReadOnly Property Variable(ByVal name As String) As ScriptVariable
        Get
            ' Gives the first match, so later duplicates stay hidden; Nothing if no name matches.
            Return Me.FirstOrDefault(Function(__) String.Equals(__.Name, name, StringComparison.OrdinalIgnoreCase))
        End Get
    End Property

    Public Overloads Sub Add(ByVal name As String, ByVal desc As String, ByVal value As Object, ByVal type As String, ByVal level As ScriptingLevels)
        Dim sv As New ScriptVariable
        sv.AccessLevel = level
        sv.Description = desc
        sv.Name = name
        sv.Value = value
        sv.VariableType = type
        Me.Add(sv)
    End Sub

    Public Sub AddRange(values As IEnumerable(Of ScriptVariable))
        ' Items are added one at a time, so bound controls get one change notice per item.
        For Each item As ScriptVariable In values
            Me.Add(item)
        Next
    End Sub

End Class
