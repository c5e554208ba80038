' SelectedItem: an Office 365 user picked in FrmBrowseForMatch_o365, with its mailbox.
Public Class SelectedItem
    Public ReadOnly Property MsolUser As Ellerix.MSOL.MsolUser
    Public ReadOnly Property Mailbox As Ellerix.MSOL.Office365Mailbox

    Public Sub New(user As Ellerix.MSOL.MsolUser, mailbox As Ellerix.MSOL.Office365Mailbox)
        Me.MsolUser = user
        Me.Mailbox = mailbox
    End Sub
End Class
