' Work shared by the source and target on-premises pages (side = "Source" or "Target"): read the environment behind a DC, make the CN=Ellerix container, grant the MAPI account rights.
Imports System.DirectoryServices
Imports System.Security.AccessControl
Imports System.Security.Principal
Imports Ellerix.CommonClasses.LDAP.Common

''' <summary>
''' Every method takes a side prefix and builds its PageData keys as side &amp; name, so "Source"
''' gives "SourceConfigEntry". ReadEnvironment has to succeed for a side first, because FindUser,
''' FindEllerixContainer, EnsureEllerixContainer and GrantMapiPermissions read the keys it stores.
''' </summary>
Friend Module OnPremSetup
    ''' <summary>
    ''' Returns ctlPageTemplate.PageData, so the module reads and writes the keys the pages use.
    ''' </summary>
    Private ReadOnly Property PageData As Dictionary(Of String, Object)
        Get
            Return ctlPageTemplate.PageData
        End Get
    End Property
    ''' <summary>
    ''' Passed as the object type of each access rule in GrantMapiPermissions, so the rule allows
    ''' this one extended right and not every extended right.
    ''' </summary>
    Private ReadOnly ReceiveAs As New Guid("ab721a56-1e2f-11d0-9819-00aa0040529b")

    ''' <summary>
    ''' Each filter-special character becomes a backslash and two hex digits. The backslash is
    ''' replaced first because the later replacements add backslashes of their own. With this order
    ''' "a*b" becomes "a\2ab", but with the backslash done last it would become "a\5c2ab".
    ''' </summary>
    Friend Function LdapEscape(value As String) As String
        Return value.Replace("\", "\5c").Replace("*", "\2a").Replace("(", "\28").Replace(")", "\29").Replace(vbNullChar, "\00")
    End Function

    Friend Function FindUser(side As String, account As String) As DirectoryEntry
        ' For DOMAIN\name only the text after the first backslash is kept. A name without a
        ' backslash, such as user@domain, is used as typed, so it can match userPrincipalName.
        Dim name = If(account.Contains("\"), account.Split("\"c)(1), account)
        ' The search starts at the default root of the domain behind the side's stored config
        ' entry. The Using block disposes that root, and the first match is returned, or Nothing
        ' when there is none.
        Using domain = GetDefaultRootEntry(CType(PageData(side & "ConfigEntry"), DirectoryEntry))
            Return FindDirectoryObject(domain, $"(&(objectCategory=person)(|(sAMAccountName={LdapEscape(name)})(userPrincipalName={LdapEscape(name)})))").FirstOrDefault
        End Using
    End Function

    ' Binds to the DC with the account and fills the side's PageData keys the later pages read; returns an error text or Nothing.
    Friend Function ReadEnvironment(side As String, server As String, port As Integer, account As String, password As String) As String
        Dim dc As New DirectoryEntry($"LDAP://{server}:{port}/RootDSE", account, password, AuthenticationTypes.ServerBind)
        Dim config = CloneDirEntry(dc, GetStringProp(dc, "configurationNamingContext"))
        ' The config entry is stored before the user lookup because FindUser reads it from
        ' PageData. On a first run, moving this line down would make FindUser throw on the missing
        ' key.
        PageData(side & "ConfigEntry") = config
        Dim user = FindUser(side, account)
        ' An early return leaves ConfigEntry already stored, and the other keys of the side keep
        ' whatever an earlier run stored.
        If user Is Nothing Then Return $"The account '{account}' was not found in the domain."
        Dim org = FindDirectoryObject(config, "(objectClass=msExchOrganizationContainer)").FirstOrDefault
        If org Is Nothing Then Return "No Exchange organization was found in the configuration partition."
        ' Stores the sAMAccountName of the account that was found, not the typed account text.
        PageData(side & "LDAPUserName") = GetStringProp(user, "sAMAccountName")
        PageData(side & "LDAPUserPassword") = password
        PageData(side & "LdapUserAccount") = user
        PageData(side & "ExchangeOrgEntry") = org
        PageData(side & "DomainControllerInfo") = GetDomainControllersInfo(config)
        ' The set holds each version number once, so two servers that report the same version add
        ' one entry.
        PageData(side & "ExchangeVersions") = New HashSet(Of Integer)(GetExchangeServersAndDatabases(config).Servers.Select(Function(s) s.VersionNumber))
        Return Nothing
    End Function

    Friend Function FindEllerixContainer(side As String) As DirectoryEntry
        Using ds = CreateDirectorySearcher(False, CType(PageData(side & "ExchangeOrgEntry"), DirectoryEntry), SearchScope.OneLevel, "(&(objectClass=container)(cn=Ellerix))")
            Return ds.FindOne?.GetDirectoryEntry
        End Using
    End Function

    Friend Function EnsureEllerixContainer(side As String) As DirectoryEntry
        ' An existing container is returned as it is, so running this again after a success
        ' creates nothing new.
        Return If(FindEllerixContainer(side), CreateContainer(CType(PageData(side & "ExchangeOrgEntry"), DirectoryEntry), "Ellerix"))
    End Function

    ' Grants the account Receive-As on every mailbox database of the chosen Exchange versions and keeps it as the side's MAPI account.
    Friend Function GrantMapiPermissions(side As String, account As String) As String
        Dim user = FindUser(side, account)
        If user Is Nothing Then Return $"The account '{account}' was not found in the domain."
        Dim sid As New SecurityIdentifier(CType(user.Properties("objectSid").Value, Byte()), 0)
        Dim versions = CType(PageData(side & "ExchangeVersions"), HashSet(Of Integer))
        ' ReadEnvironment does not store this key, so the check turns its absence into a message.
        If Not PageData.ContainsKey(side & "ExchangeServersAndDatabases") Then Return "The Exchange servers and databases could not be read from Active Directory."
        Dim sadb = CType(PageData(side & "ExchangeServersAndDatabases"), ExchServersAndDatabases)
        ' Only databases whose server version is in the chosen set are changed. With an empty set
        ' no database changes, yet the account is still stored and Nothing is returned.
        For Each db In sadb.MailboxDatabases.Where(Function(d) versions.Contains(d.ServerVersion))
            db.Entry.ObjectSecurity.AddAccessRule(New ActiveDirectoryAccessRule(sid, ActiveDirectoryRights.ExtendedRight, AccessControlType.Allow, ReceiveAs))
            ' Each database is committed on its own. If one throws, the earlier ones stay changed
            ' and MapiUserAccount is not stored.
            db.Entry.CommitChanges()
        Next
        PageData(side & "MapiUserAccount") = user
        Return Nothing
    End Function
End Module
