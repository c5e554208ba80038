' FrmAutomaticmailboxdistribution: picks the Exchange 2010+ databases that automatic mailbox distribution may spread mailboxes over.
Imports Ellerix.TORRADORCommon.EllerixADHelperClass.EllerixADHelper

Public Class FrmAutomaticmailboxdistribution
    Inherits SimpleDialog
    Private ReadOnly lstDatabases As CheckedListBox = AddRow("Databases to use", New CheckedListBox With {.Height = 200, .CheckOnClick = True})
    ''' <summary>
    ''' Kept in the same order as the list items, so a list index also indexes this list.
    ''' </summary>
    Private _dbList As List(Of Ex2010Database)
    Public Property ServerList As List(Of EX2010Server)

    Public Sub New()
        MyBase.New("Automatic mailbox distribution")
    End Sub

    Public Property DbList As List(Of Ex2010Database)
        Get
            Return _dbList
        End Get
        Set(value As List(Of Ex2010Database))
            _dbList = value
            ' Clearing first makes each assignment replace the items. A Nothing value throws in
            ' the loop below.
            lstDatabases.Items.Clear()
            For Each db In value
                ' Every database starts checked, so all are included unless the user unchecks
                ' some.
                lstDatabases.Items.Add(db.Name & " (" & db.ServerName & ")", True)
            Next
        End Set
    End Property

    Public ReadOnly Property IncludedDataBases As List(Of Ex2010Database)
        Get
            ' Maps checked positions back through _dbList. For example, checked indices 0 and 2
            ' return _dbList(0) and _dbList(2).
            Return lstDatabases.CheckedIndices.Cast(Of Integer).Select(Function(i) _dbList(i)).ToList
        End Get
    End Property

    Protected Overrides Function Accept() As Boolean
        If lstDatabases.CheckedIndices.Count > 0 Then Return True
        MsgBox("Select at least one database.", MsgBoxStyle.Exclamation, Text)
        Return False
    End Function
End Class
