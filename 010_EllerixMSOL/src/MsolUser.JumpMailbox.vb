Imports Ellerix.TORRADORCommon.DomainObjects

' MsolUser as the jump mailbox of a migration package (O365JumpMailbox.JumpMailbox).
Partial Public Class MsolUser
    Implements IO365JumpMailboxUser

    ''' <summary>
    ''' Each property here is private and reachable only through IO365JumpMailboxUser, so code
    ''' holding the interface sees the user's existing DisplayName, ID, UserPrincipalName and
    ''' ProxyAddresses without MsolUser gaining new public members.
    ''' </summary>
    Private ReadOnly Property JumpMailboxDisplayName As String Implements IO365JumpMailboxUser.DisplayName
        Get
            Return DisplayName
        End Get
    End Property

    Private ReadOnly Property JumpMailboxID As String Implements IO365JumpMailboxUser.ID
        Get
            Return ID
        End Get
    End Property

    Private ReadOnly Property JumpMailboxUserPrincipalName As String Implements IO365JumpMailboxUser.UserPrincipalName
        Get
            Return UserPrincipalName
        End Get
    End Property

    ''' <summary>
    ''' Hands back whatever ProxyAddresses holds, Nothing included, with no filtering or reshaping.
    ''' </summary>
    Private ReadOnly Property JumpMailboxProxyAddresses As List(Of String) Implements IO365JumpMailboxUser.ProxyAddresses
        Get
            Return ProxyAddresses
        End Get
    End Property
End Class
