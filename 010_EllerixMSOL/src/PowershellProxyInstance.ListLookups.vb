' PowershellProxyInstance: the lookups of ImsOnLineProxy that return lists (Graph for users, SKUs, domains and the company; Exchange Online for recipients).
Imports Ellerix.Proxies
Imports Ellerix.Proxies.Powershell
Imports ExtensionsAndUtils

Partial Public Class PowershellProxyInstance
    ''' <summary>
    ''' Turns one reply into a list. The reply goes to CheckReturnForErrors before its value is
    ''' read. A Nothing value gives an empty list, and a ComplexList (several output objects) gives
    ''' one converted item for each entry. Any other value, such as a single object, gives a list of
    ''' one.
    ''' </summary>
    Private Function ListOf(Of T)(ret As [Return], script As String, convert As Func(Of TypelessObject, T)) As List(Of T)
        CheckReturnForErrors(ret, script)
        If ret.Value Is Nothing Then Return New List(Of T)
        If TypeOf ret.Value Is ComplexList Then Return ret.Value.ToComplexList.Select(convert).ToList
        Return New List(Of T) From {convert(ret.Value)}
    End Function

    ''' <summary>
    ''' Each Graph lookup calls DoConnections with the caller's credentials before reading
    ''' _msolSessionID, and passes True for returnProperties.
    ''' </summary>
    Private Function MsolList(Of T)(username As String, password As String, script As String, convert As Func(Of TypelessObject, T)) As List(Of T)
        DoConnections(username, password)
        Return ListOf(_proxy.CallMSOLPowershellScript(_msolSessionID, script, True), script, convert)
    End Function

    ''' <summary>
    ''' Same order as MsolList, but the script goes to the Exchange Online session held in
    ''' _exchSessionID.
    ''' </summary>
    Private Function ExchangeList(Of T)(username As String, password As String, script As String, convert As Func(Of TypelessObject, T)) As List(Of T)
        DoConnections(username, password)
        Return ListOf(_proxy.CallExchangePowershellScript(_exchSessionID, script, True), script, convert)
    End Function

    Public Function GetMSOLDomains(UserName As String, Password As String) As List(Of MSOLDomain) Implements ImsOnLineProxy.GetMSOLDomains
        Return MsolList(UserName, Password, "Get-MgDomain -All", Function(o) CType(o, MSOLDomain))
    End Function

    Public Function GetMsolCompanyInformation(UserName As String, Password As String) As List(Of MSOLCompanyInfo) Implements ImsOnLineProxy.GetMsolCompanyInformation
        Return MsolList(UserName, Password, "Get-MgOrganization", Function(o) CType(o, MSOLCompanyInfo))
    End Function

    Public Function GetMsolMSOLAccountSKUs(UserName As String, Password As String, Optional UseCachedVersion As Boolean = True) As List(Of MSOLAccountSKU) Implements ImsOnLineProxy.GetMsolMSOLAccountSKUs
        ' With the cached form, $licenseSkus is kept in the remote session, so the SKU query runs
        ' only when that variable is empty or unset. Passing False always queries again and
        ' overwrites the variable for later cached calls.
        Return MsolList(UserName, Password, If(UseCachedVersion, "if(!$licenseSkus){$licenseSkus=Get-MgSubscribedSku -All};$licenseSkus", "$licenseSkus=Get-MgSubscribedSku -All;$licenseSkus"), Function(o) CType(o, MSOLAccountSKU))
    End Function

    Public Function GetAllMsolUser(UserName As String, Password As String) As List(Of MsolUser) Implements ImsOnLineProxy.GetAllMsolUser
        ' -Property with mgUserProps names the user properties to fetch, and -All pages through
        ' every user.
        Return MsolList(UserName, Password, $"Get-MgUser -All -Property {mgUserProps}", Function(o) CType(o, MsolUser))
    End Function

    Public Function GetAllMailboxes(UserName As String, Password As String) As List(Of Office365Mailbox) Implements ImsOnLineProxy.GetAllMailboxes
        Return ExchangeList(UserName, Password, "Get-Mailbox -ResultSize Unlimited", Function(o) CType(o, Office365Mailbox))
    End Function

    Public Function GetAllSoftDeletedMailboxes(UserName As String, Password As String) As List(Of Office365Mailbox) Implements ImsOnLineProxy.GetAllSoftDeletedMailboxes
        ' -SoftDeletedMailbox lists mailboxes in the soft-deleted state instead of active ones;
        ' they are filled as the same Office365Mailbox record.
        Return ExchangeList(UserName, Password, "Get-Mailbox -SoftDeletedMailbox -ResultSize Unlimited", Function(o) CType(o, Office365Mailbox))
    End Function

    Public Function GetMailUser(Username As String, Password As String, Optional Identity As String = "", Optional AnrSearchString As String = "", Optional GetALLMailUsers As Boolean = False) As List(Of Office365MailUser) Implements ImsOnLineProxy.GetMailUser
        ' Unlike GetExchangeGroup, this adds -ErrorAction SilentlyContinue, so a non-terminating
        ' error, such as an identity that matches nothing, does not stop the cmdlet.
        Return ExchangeList(Username, Password, "Get-MailUser" & Selector(Identity, AnrSearchString, GetALLMailUsers) & " -ErrorAction SilentlyContinue", Function(o) CType(o, Office365MailUser))
    End Function

    Public Function GetRecipient(Username As String, Password As String, Identity As String) As List(Of Office365MailUser) Implements ImsOnLineProxy.GetRecipient
        ' Get-Recipient can return any recipient kind, but each result is filled as an
        ' Office365MailUser, so only the fields that record shares with the output are set. A
        ' Nothing identity becomes an empty string, and its quotes are escaped so it stays a
        ' single-quoted literal.
        Return ExchangeList(Username, Password, $"Get-Recipient -Identity '{If(Identity, "").EscapePSSingleQuotes}'", Function(o) CType(o, Office365MailUser))
    End Function

    Public Function GetExchangeGroup(Username As String, Password As String, Optional Identity As String = "", Optional AnrSearchString As String = "", Optional GetALLExchangeGroups As Boolean = False) As List(Of Office365ExchangeGroup) Implements ImsOnLineProxy.GetExchangeGroup
        Return ExchangeList(Username, Password, "Get-DistributionGroup" & Selector(Identity, AnrSearchString, GetALLExchangeGroups), Function(o) CType(o, Office365ExchangeGroup))
    End Function

    ''' <summary>
    ''' Picks one filter in priority order: a non-empty identity wins over anr, and all adds
    ''' -ResultSize Unlimited only when neither is given. Example: identity "", anr "smith" and all
    ''' True give " -Anr 'smith'", and the all flag is ignored; empty, empty and False give "",
    ''' leaving the cmdlet's default result size.
    ''' </summary>
    Private Shared Function Selector(identity As String, anr As String, all As Boolean) As String
        If Not String.IsNullOrEmpty(identity) Then Return $" -Identity '{identity.EscapePSSingleQuotes}'"
        If Not String.IsNullOrEmpty(anr) Then Return $" -Anr '{anr.EscapePSSingleQuotes}'"
        Return If(all, " -ResultSize Unlimited", "")
    End Function
End Class
