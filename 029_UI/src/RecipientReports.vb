' RptSourceRecipientCollection, RptMatchedRecipientCollection, RptMailStoreAssignmentRecipientCollection: the Source Selections, Target Matching and Mailstore pages' reports over the batch's selections.
Imports DevExpress.XtraReports.UI
Imports Ellerix.TORRADORCommon.DomainObjects

Public Class RptSourceRecipientCollection
    Inherits XtraReport
    ''' <summary>
    ''' Assigning the selections sets them as the report's DataSource, and the report binds its
    ''' fields to that object. The property is write-only, so the collection cannot be read back
    ''' through it.
    ''' </summary>
    Public WriteOnly Property SourceRecipients As MigrationSelections
        Set(value As MigrationSelections)
            DataSource = value
        End Set
    End Property
End Class

Public Class RptMatchedRecipientCollection
    Inherits XtraReport
    ''' <summary>
    ''' This works like the source report: the selections become the DataSource.
    ''' </summary>
    Public WriteOnly Property MatchedRecipient As MigrationSelections
        Set(value As MigrationSelections)
            DataSource = value
        End Set
    End Property
End Class

Public Class RptMailStoreAssignmentRecipientCollection
    Inherits XtraReport
    ''' <summary>
    ''' This works like the other two reports: the assigned selections become the DataSource.
    ''' </summary>
    Public WriteOnly Property MailStoreAssignedRecipient As MigrationSelections
        Set(value As MigrationSelections)
            DataSource = value
        End Set
    End Property
End Class
