''' <summary>
''' Declares the operations a client can request for managing an online tenant's directory users,
''' licence SKUs, domains, company details and Exchange recipients, groups and mailbox permissions.
''' Apart from the first three members, every operation takes the administrator's UserName and
''' Password on each call, because the contract has no separate sign-in member. Results come back as
''' serializable data classes such as MsolUser, MSOLDomain and MSOLAccountSKU. Most updates pass
''' loose name-to-value dictionaries rather than typed settings, so the keys a caller supplies are
''' not checked by the contract.
''' </summary>
Public Interface ImsOnLineProxy
    ''' <summary>
    ''' These three are the only members that take no UserName and Password.
    ''' </summary>
    Function GetDateTime() As DateTime
    Function GetPID() As Integer
    Sub CloseDownProxy()

#Region "MSOL"

    Function GetMSOLDomains(ByVal UserName As String, ByVal Password As String) As List(Of MSOLDomain)
    Function GetMsolCompanyInformation(ByVal UserName As String, ByVal Password As String) As List(Of MSOLCompanyInfo)
    ''' <summary>
    ''' UseCachedVersion defaults to True, so a caller that needs current SKU data must pass False
    ''' explicitly.
    ''' </summary>
    Function GetMsolMSOLAccountSKUs(ByVal UserName As String, ByVal Password As String, Optional ByVal UseCachedVersion As Boolean = True) As List(Of MSOLAccountSKU)

    ''' <summary>
    ''' Beyond credentials, only UPN and DisplayName are required. UsageLocation defaults to "US",
    ''' both password flags default to False and AlternateEmailAddresses defaults to Nothing.
    ''' </summary>
    Function NewMsolUser(ByVal UserName As String, ByVal Password As String, ByVal UPN As String, ByVal DisplayName As String, Optional ByVal UsageLocation As String = "US", Optional ByVal AlternateEmailAddresses As String() = Nothing, Optional ByVal ForceChangePassword As Boolean = False, Optional ByVal PasswordNeverExpires As Boolean = False, Optional ByVal UserPassword As String = "") As MsolUser
    Function GetAllMsolUser(ByVal UserName As String, ByVal Password As String) As List(Of MsolUser)
    Function GetMsolUser(ByVal UserName As String, ByVal Password As String, ByVal UPN As String) As MsolUser
    Function FindMsolUser(ByVal UserName As String, ByVal Password As String, ByVal SearchString As String) As MsolUser
    Function GetExchangeOrgDetails(ByVal UserName As String, ByVal Password As String) As Office365OrgInfo

    Function GetMailbox(ByVal UserName As String, ByVal Password As String, ByVal Parameters As Dictionary(Of String, String)) As Office365Mailbox
    ''' <summary>
    ''' Changes arrive as property name to value pairs. ReturnMsolUser defaults to True and marks
    ''' whether the caller wants the updated user back.
    ''' </summary>
    Function SetMsolUser(ByVal UserName As String, ByVal Password As String, ByVal UPN As String, ByVal Parameters As Dictionary(Of String, Object), Optional ByVal ReturnMsolUser As Boolean = True) As MsolUser

    Sub EnableMsOlMailbox(ByVal UserName As String, ByVal Password As String, ByVal ObjectId As String, ByVal License As String, ByVal UsageLocation As String)

    Function GetAllMailboxes(ByVal UserName As String, ByVal Password As String) As List(Of Office365Mailbox)
    Function GetAllSoftDeletedMailboxes(ByVal UserName As String, ByVal Password As String) As List(Of Office365Mailbox)

    Sub RemoveMsolUser(ByVal UserName As String, ByVal Password As String, ByVal ObjectIDToRemove As String)
    Function SetMailbox(ByVal UserName As String, ByVal Password As String, ByVal ObjectId As String, ByVal Parameters As Dictionary(Of String, Object)) As Office365Mailbox
    Sub SetCASMailbox(ByVal UserName As String, ByVal Password As String, ByVal ObjectId As String, ByVal Parameters As Dictionary(Of String, Object))
    Sub SetMsolUserPassword(ByVal UserName As String, ByVal Password As String, ByVal ObjectId As String, ByVal NewPassword As String, Optional ByVal ForceChangePassword As Boolean = False)

#End Region

#Region "Exchange"

    ''' <summary>
    ''' RemotePowerShellEnabled defaults to True. Parameters defaults to Nothing and, when given,
    ''' carries extra settings as name-to-value pairs on top of the required fields.
    ''' </summary>
    Function NewMailUser(ByVal UserName As String, ByVal Password As String, ByVal DisplayName As String, ByVal Name As String, ByVal UserAlias As String, ByVal ExternalEmailAddress As String, ByVal UPN As String, ByVal MailUserPassword As String, Optional RemotePowerShellEnabled As Boolean = True, Optional ByVal Parameters As Dictionary(Of String, Object) = Nothing) As Office365MailUser
    Sub SetMailUser(ByVal Username As String, ByVal Password As String, ByVal Identity As String, ByVal Parameters As Dictionary(Of String, Object))
    Sub RemoveMailUser(ByVal Username As String, ByVal Password As String, ByVal Identity As String)

    ''' <summary>
    ''' Every filter is optional: Identity and AnrSearchString default to empty and GetALLMailUsers
    ''' to False. A list is returned even for a single identity, so callers must handle zero or
    ''' several matches.
    ''' </summary>
    Function GetMailUser(ByVal Username As String, ByVal Password As String, Optional ByVal Identity As String = "", Optional ByVal AnrSearchString As String = "", Optional ByVal GetALLMailUsers As Boolean = False) As List(Of Office365MailUser)
    Function GetRecipient(ByVal Username As String, ByVal Password As String, ByVal Identity As String) As List(Of Office365MailUser)
    ''' <summary>
    ''' Follows the same optional filter pattern as GetMailUser but yields Exchange groups.
    ''' </summary>
    Function GetExchangeGroup(ByVal Username As String, ByVal Password As String, Optional ByVal Identity As String = "", Optional ByVal AnrSearchString As String = "", Optional ByVal GetALLExchangeGroups As Boolean = False) As List(Of Office365ExchangeGroup)

    ''' <summary>
    ''' GroupType uses NewGroupType, whose named values are Distribution (1) and Security (2).
    ''' </summary>
    Function NewDistributionGroup(ByVal Username As String, ByVal Password As String, ByVal Name As String, ByVal GroupAlias As String, ByVal DisplayName As String, ByVal GroupType As NewGroupType) As Office365ExchangeGroup
    Sub AppendDistributionGroupMembership(ByVal Username As String, ByVal Password As String, ByVal ObjectId As String, ByVal Members As List(Of String))
    Sub ReplaceDistributionGroupMembership(ByVal Username As String, ByVal Password As String, ByVal ObjectId As String, ByVal Members As List(Of String))
    Sub AddFullAccessMailboxPermission(ByVal Username As String, ByVal Password As String, ByVal ObjectId As String, ByVal TrusteeID As String)
    ''' <summary>
    ''' permissionsAsMask and inheritanceType are raw Integers, so callers must supply the numeric
    ''' encodings directly. AddFullAccessMailboxPermission above needs only the two identifiers.
    ''' </summary>
    Sub AddMailboxPermission(ByVal Username As String, ByVal Password As String, ByVal objectID As String, ByVal trusteeID As String, ByVal permissionsAsMask As Integer, ByVal denySwitch As Boolean, ByVal inheritanceType As Integer)
    Sub AddSendAsPermission(ByVal Username As String, ByVal Password As String, ByVal objectID As String, ByVal user As String)
    Sub SetDistributionGroup(ByVal Username As String, ByVal Password As String, ByVal objectID As String, ByVal Parameters As Dictionary(Of String, Object))
    Sub SetMailboxRegionalConfiguration(ByVal Username As String, ByVal Password As String, ByVal Identity As String, ByVal LocalizeDefaultFolderName As Boolean, ByVal Language As String, ByVal DateFormat As String, ByVal TimeFormat As String)

#End Region

#Region "Extensions"

    Sub PurgeDeletedMSOLUser(ByVal Username As String, ByVal Password As String, ByVal ObjectIDToRemove As String)

#End Region

End Interface
