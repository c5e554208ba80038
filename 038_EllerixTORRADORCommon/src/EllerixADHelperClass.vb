' Directory helpers: the property helpers hand on to Ellerix.CommonClasses.LDAP.Common (007); EllerixADHelper holds the Exchange-side types and lookups.
Imports System.DirectoryServices
Imports LdapCommon = Ellerix.CommonClasses.LDAP.Common

''' <summary>
''' Module members, including the nested EllerixADHelper class, are in scope without qualification,
''' which is how EllerixADHelper's shared methods call GetStringProp, SetProp and GetInt32Prop. The
''' property and bind helpers pass their arguments straight to LdapCommon or LDAP.Utilities; the
''' rest build on them.
''' </summary>
Public Module EllerixADHelperClass

    ''' <summary>
    ''' Each member takes the numeric value of the LdapCommon flag of the same name, so the CType in
    ''' CreateContainer maps each member onto its LdapCommon counterpart without a lookup table;
    ''' AllFlags is CreateContainer's default.
    ''' </summary>
    Public Enum CreateObject_ConfigFlags As Integer
        CanMove = LdapCommon.CreateObject_ConfigFlags.CanMove
        DontMoveToDeletedObjectsOnDelete = LdapCommon.CreateObject_ConfigFlags.DontMoveToDeletedObjectsOnDelete
        CanRename = LdapCommon.CreateObject_ConfigFlags.CanRename
        AllFlags = LdapCommon.CreateObject_ConfigFlags.AllFlags
    End Enum

    ''' <summary>
    ''' The vbCr default is the separator EXServerInfo splits networkAddress on, while
    ''' DirPropsToEventString passes "; " instead.
    ''' </summary>
    Public Function GetStringProp(DE As DirectoryEntry, PropName As String, Optional MultiValueDelimiter As String = vbCr) As String
        Return LdapCommon.GetStringProp(DE, PropName, MultiValueDelimiter)
    End Function

    Public Function GetProp(DE As DirectoryEntry, PropName As String, Optional AlwaysReturnAsArray As Boolean = False) As Object
        Return LdapCommon.GetProp(DE, PropName, AlwaysReturnAsArray)
    End Function

    ''' <summary>
    ''' CommitChanges defaults to False, so values stay in the entry's cache until the caller
    ''' commits: CreateContainer and CreateUser2 set several values and commit once, while the ADLds
    ''' methods pass True so each description is written at once.
    ''' </summary>
    Public Sub SetProp(DE As DirectoryEntry, PropName As String, Value As Object, Optional CommitChanges As Boolean = False)
        LdapCommon.SetProp(DE, PropName, Value, CommitChanges)
    End Sub

    Public Function PropExists(DE As DirectoryEntry, PropName As String) As Boolean
        Return LdapCommon.PropExists(DE, PropName)
    End Function

    Public Function GetStringArray(DE As DirectoryEntry, PropName As String) As String()
        Return LdapCommon.GetStringArray(DE, PropName)
    End Function

    Public Function GetBinaryProp(DE As DirectoryEntry, PropName As String, Optional ReturnEmptyArrayOnFail As Boolean = True) As Byte()
        Return LdapCommon.GetBinaryProp(DE, PropName, ReturnEmptyArrayOnFail)
    End Function

    Public Function GetInt32Prop(DE As DirectoryEntry, PropName As String) As Integer
        Return LdapCommon.GetInt32Prop(DE, PropName)
    End Function

    ''' <summary>
    ''' SearchResult variants read only the properties the search loaded, so a searcher built with a
    ''' property list, as in ObtainDCfromSiteDn with {"cn"}, must name every property later read
    ''' here.
    ''' </summary>
    Public Function GetSRProp(SR As SearchResult, PropName As String, Optional AlwaysReturnAsArray As Boolean = False) As Object
        Return LdapCommon.GetSRProp(SR, PropName, AlwaysReturnAsArray)
    End Function

    Public Function GetSRStringProp(SR As SearchResult, PropName As String, Optional MultiValueDelimiter As String = vbCr) As String
        Return LdapCommon.GetSRStringProp(SR, PropName, MultiValueDelimiter)
    End Function

    ''' <summary>
    ''' Prepends Str_Ucase_X500 to LegacyDN with no check, so passing a value that already carries
    ''' the prefix adds it again; a Nothing LegacyDN yields the prefix alone.
    ''' </summary>
    Public Function DNtoX500(LegacyDN As String) As String
        Return Str_Ucase_X500 & LegacyDN
    End Function

    ''' <summary>
    ''' Walks every property name on the entry in the order PropertyNames yields them and writes
    ''' "name: values", with multiple values joined by "; " and each entry followed by EvtLogSpace;
    ''' an entry with no properties gives an empty string.
    ''' </summary>
    Public Function DirPropsToEventString(DE As DirectoryEntry) As String
        Dim sb As New Text.StringBuilder
        For Each name As String In DE.Properties.PropertyNames
            sb.Append(name).Append(": ").Append(GetStringProp(DE, name, "; ")).Append(EvtLogSpace)
        Next
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Drops every character outside the allowed set, then trims dots from both ends only; inner
    ''' dots stay, so "j..doe" is unchanged. For "Jo Smith." the space goes and the trailing dot is
    ''' trimmed, giving "JoSmith" and a message in ValidationError; an alias left as given sets
    ''' ValidationError to "".
    ''' </summary>
    Public Function CleanMailAlias(MailAlias As String, ByRef ValidationError As String) As String
        ' Allowed set: ASCII letters and digits, the symbols ! # $ % & ' * + - / = ? ^ _ ` { | }
        ' ~, and the dot; the hyphen is escaped so it is a literal, not a range.
        Dim cleaned = Text.RegularExpressions.Regex.Replace(MailAlias, "[^A-Za-z0-9!#$%&'*+\-/=?^_`{|}~.]", "").Trim("."c)
        ValidationError = If(cleaned = MailAlias, "", String.Format("The alias '{0}' held characters that are not allowed and was changed to '{1}'.", MailAlias, cleaned))
        Return cleaned
    End Function

    Public Function GetSiteDn(Dn As String) As String
        Return Ellerix.CommonClasses.LDAP.Utilities.GetSiteDn(Dn)
    End Function

    ''' <summary>
    ''' Binds through CurrentDc to cn=Servers,cn=Configuration, placed before SiteDn, with Is55
    ''' passed as True, and returns the cn of the first computer object directly below it. A failed
    ''' bind, a failed search or no computer all return "". With several matches, whichever FindOne
    ''' returns first is used.
    ''' </summary>
    Public Function ObtainDCfromSiteDn(SiteDn As String, Account As String, Password As String, Domain As String, CurrentDc As String) As String
        Try
            Using root = EllerixADHelper.GetAdObject("LDAP://" & CurrentDc & "/cn=Servers,cn=Configuration," & SiteDn, Domain, Account, Password, True)
                Using ds As New DirectorySearcher(root, "(objectClass=computer)", {"cn"}, SearchScope.OneLevel)
                    Dim sr = ds.FindOne
                    If sr IsNot Nothing Then Return GetSRStringProp(sr, "cn")
                End Using
            End Using
        Catch ex As Exception
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' An empty Dc returns False without binding. Otherwise MemberDn is added to the group's member
    ''' values and committed at once; any exception from the bind, the add or the commit becomes
    ''' False, so callers learn only success or failure, never the reason.
    ''' </summary>
    Public Function AddDnToGroup(GroupDn As String, MemberDn As String, Dc As String, Domain As String, Account As String, Password As String) As Boolean
        If String.IsNullOrEmpty(Dc) Then Return False
        Try
            Using grp = EllerixADHelper.GetAdObject("LDAP://" & Dc & "/" & GroupDn, Domain, Account, Password)
                grp.Properties("member").Add(MemberDn)
                grp.CommitChanges()
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' An empty ObjectClass hands everything to LdapCommon.CreateContainer, with Flags cast onto
    ''' LdapCommon's enum. With a class given, the child CN=Name is looked up and created only when
    ''' absent, so an existing child, whatever its class, is reused and its Props overwritten.
    ''' </summary>
    Public Function CreateContainer(RootDE As DirectoryEntry, Name As String, Optional Flags As CreateObject_ConfigFlags = CreateObject_ConfigFlags.AllFlags, Optional Props As Hashtable = Nothing, Optional ByRef FailedProps As Hashtable = Nothing, Optional ObjectClass As String = "") As DirectoryEntry
        If ObjectClass = "" Then Return LdapCommon.CreateContainer(RootDE, Name, CType(Flags, LdapCommon.CreateObject_ConfigFlags), Props, FailedProps)
        Dim de As DirectoryEntry
        Try
            ' Children.Find throws DirectoryServicesCOMException when no such child exists; that
            ' catch is the create path. Other exception types are not caught and reach the caller.
            de = RootDE.Children.Find("CN=" & Name)
        Catch ex As DirectoryServicesCOMException
            de = RootDE.Children.Add("CN=" & Name, ObjectClass)
        End Try
        If Props IsNot Nothing Then
            ' Keys become attribute names through CStr and values go in uncommitted, so a new
            ' entry and its values reach the server together in the single commit below.
            For Each k As DictionaryEntry In Props
                SetProp(de, CStr(k.Key), k.Value)
            Next
        End If
        ' For a newly added child the object does not exist on the server until this commit; a
        ' commit failure propagates to the caller.
        de.CommitChanges()
        Return de
    End Function

    Public Function VerifyWriteContainer(De As DirectoryEntry, Optional Is55 As Boolean = False) As Boolean
        Return Ellerix.CommonClasses.LDAP.Utilities.VerifyWriteContainer(De, Is55)
    End Function

    ''' <summary>
    ''' Resolves and pings hosts on one background thread while the caller polls IsRunning and
    ''' UI_Results; the thread writes Results and _Log, and readers only read them.
    ''' </summary>
    Public Class HostPing
        Public Class PingResults
            ''' <summary>
            ''' TotalFailed counts hosts whose lookup or ping threw; TotalWarning counts hosts that
            ''' resolved but whose ping status was not Success. Hosts that answered are not counted
            ''' in either field.
            ''' </summary>
            Public TotalFailed, TotalWarning As Integer
        End Class
        Public ReadOnly Results As New PingResults
        ''' <summary>
        ''' Shared between the worker thread and readers; every append and every read takes a
        ''' SyncLock on the builder itself.
        ''' </summary>
        Private ReadOnly _Log As New Text.StringBuilder
        Private _Thread As Threading.Thread

        ''' <summary>
        ''' False before ResolveHosts has run and once the worker has finished, so a caller can poll
        ''' it and read the final counts when it turns False.
        ''' </summary>
        Public ReadOnly Property IsRunning As Boolean
            Get
                Return _Thread IsNot Nothing AndAlso _Thread.IsAlive
            End Get
        End Property

        ''' <summary>
        ''' Returns a copy taken under the lock, so a reader never sees a half-appended line.
        ''' </summary>
        Public ReadOnly Property UI_Results As String
            Get
                SyncLock _Log
                    Return _Log.ToString
                End SyncLock
            End Get
        End Property

        ''' <summary>
        ''' Each call builds and starts a new thread and overwrites _Thread; a thread from an
        ''' earlier call keeps running and adds to the same Results and log, and IsRunning then
        ''' follows only the newest. Hosts is enumerated on the worker through ToList, not on the
        ''' caller's thread. IsBackground lets the process exit without waiting for the thread.
        ''' </summary>
        Public Sub ResolveHosts(Hosts As IEnumerable(Of String))
            _Thread = New Threading.Thread(Sub()
                                               For Each h In Hosts.ToList
                                                   Dim line As String
                                                   ' An Office 365 target's server is the placeholder "Auto-Assignment" (the tenant assigns it): no host to resolve.
                                                   If String.Equals(h, "Auto-Assignment", StringComparison.OrdinalIgnoreCase) Then Continue For
                                                   Try
                                                       ' Only the first address returned is pinged, and an
                                                       ' IP literal resolves to itself. An empty result
                                                       ' makes First throw, so that host is reported as
                                                       ' FAILED with the exception's message.
                                                       Dim ip = Net.Dns.GetHostAddresses(h).First
                                                       ' Waits up to 2000 ms for an echo reply. A ping that
                                                       ' throws instead of returning a status falls into
                                                       ' the same catch and is counted as failed.
                                                       If New Net.NetworkInformation.Ping().Send(ip, 2000).Status = Net.NetworkInformation.IPStatus.Success Then
                                                           line = h & " resolves to " & ip.ToString & " and answers."
                                                       Else
                                                           Results.TotalWarning += 1
                                                           line = "WARNING: " & h & " resolves to " & ip.ToString & " but does not answer a ping."
                                                       End If
                                                   Catch ex As Exception
                                                       Results.TotalFailed += 1
                                                       line = "FAILED: " & h & " could not be resolved: " & ex.Message
                                                   End Try
                                                   ' Each host's single line is appended under the
                                                   ' lock, so UI_Results readers see whole lines in
                                                   ' host order.
                                                   SyncLock _Log
                                                       _Log.AppendLine(line)
                                                   End SyncLock
                                               Next
                                           End Sub) With {.IsBackground = True}
            _Thread.Start()
        End Sub
    End Class

    ''' <summary>
    ''' Tables in the file come back with their saved column types because ReadSchema reads the
    ''' schema SaveSynchTable writes. A missing file yields an empty DataSet with no tables, which
    ''' MakeSynchTable then fills in.
    ''' </summary>
    Public Function LoadSynchTable(FilePath As String) As DataSet
        Dim ds As New DataSet(MatchUsersDataSetName)
        If IO.File.Exists(FilePath) Then ds.ReadXml(FilePath, XmlReadMode.ReadSchema)
        Return ds
    End Function

    ''' <summary>
    ''' ByRef so that a Nothing dataset is replaced by a new one the caller keeps. A missing table
    ''' is created with seven string columns and a Date LastUpdated column. An existing table keeps
    ''' its columns unchecked and loses its rows only when ClearRows is True. SourceOrgGUID is
    ''' written to the table's extended properties on every path.
    ''' </summary>
    Public Sub MakeSynchTable(ByRef Ds As DataSet, OrgGuid As String, Optional ClearRows As Boolean = True)
        If Ds Is Nothing Then Ds = New DataSet(MatchUsersDataSetName)
        Dim t = Ds.Tables(MatchUsersDataSetName)
        If t Is Nothing Then
            t = Ds.Tables.Add(MatchUsersDataSetName)
            ' Column names must match those FindMatchInDS reads, including the spelling
            ' TargetORGGUID.
            For Each c In {"SourceGUID", "TargetGUID", "SourceOrgGUID", "TargetORGGUID", "DisplayName", "SourceDistinguishedName", "TargetDistinguishedName"}
                t.Columns.Add(c, GetType(String))
            Next
            t.Columns.Add("LastUpdated", GetType(Date))
        ElseIf ClearRows Then
            t.Rows.Clear()
        End If
        t.ExtendedProperties("SourceOrgGUID") = OrgGuid
    End Sub

    ''' <summary>
    ''' Creates the folder first so WriteXml has somewhere to write; WriteSchema embeds the schema
    ''' that LoadSynchTable reads back with ReadSchema, so LastUpdated is still a Date after a round
    ''' trip.
    ''' </summary>
    Public Sub SaveSynchTable(Ds As DataSet, FilePath As String)
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(FilePath))
        Ds.WriteXml(FilePath, XmlWriteMode.WriteSchema)
    End Sub

    ''' <summary>
    ''' A linear scan for the first row whose SourceDistinguishedName or SourceGUID equals SourceKey
    ''' and whose TargetORGGUID equals TargetOrgGuid, all compared ignoring case. A Nothing dataset,
    ''' an absent table or no match returns Nothing; a DBNull field reads as "" through ToString and
    ''' so never matches a non-empty key.
    ''' </summary>
    Public Function FindMatchInDS(Ds As DataSet, MigrationType As Object, SourceKey As String, TargetOrgGuid As String) As DataRow
        If Ds Is Nothing OrElse Ds.Tables(MatchUsersDataSetName) Is Nothing Then Return Nothing
        For Each r As DataRow In Ds.Tables(MatchUsersDataSetName).Rows
            ' Reading a field of a Deleted row throws DeletedRowInaccessibleException, so such
            ' rows are skipped before any field is read.
            If r.RowState = DataRowState.Deleted Then Continue For
            If (String.Equals(r("SourceDistinguishedName").ToString, SourceKey, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(r("SourceGUID").ToString, SourceKey, StringComparison.OrdinalIgnoreCase)) _
                AndAlso String.Equals(r("TargetORGGUID").ToString, TargetOrgGuid, StringComparison.OrdinalIgnoreCase) Then Return r
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Shared lookups against the directory and the Exchange configuration, plus the serializable
    ''' types they return. Several methods take environment objects As Object and read
    ''' DomainController members late-bound, which needs Option Strict Off; a wrong member name
    ''' fails only at run time.
    ''' </summary>
    Public Class EllerixADHelper

        Public Shared Function GetAdObject(ObjectPath As String, Optional Domain As String = "", Optional UserName As String = "", Optional Password As String = "", Optional Is55 As Boolean = False, Optional ServerLessBind As Boolean = False, Optional ByRef RefEx As Exception = Nothing) As DirectoryEntry
            Return LdapCommon.GetAdObject(ObjectPath, Domain, UserName, Password, Is55, ServerLessBind, RefEx)
        End Function

        ''' <summary>
        ''' True for any text that IPAddress.TryParse accepts, IPv4 or IPv6; the parsed address is
        ''' discarded.
        ''' </summary>
        Public Shared Function IsIpAddress(Host As String) As Boolean
            Dim ip As Net.IPAddress = Nothing
            Return Net.IPAddress.TryParse(Host, ip)
        End Function

        Public Shared Function ExtractDN(ObjectPath As String, ByRef Name As String, ByRef ObjectClass As String, ByRef Server As String) As String
            Dim m = Text.RegularExpressions.Regex.Match(ObjectPath, "^(?:(?:LDAP|GC)://)?(?:([^/]+)/)?(.*)$", Text.RegularExpressions.RegexOptions.IgnoreCase)
            Server = m.Groups(1).Value
            Dim dn As String = m.Groups(2).Value
            Dim first As String = dn.Split(","c)(0)
            ObjectClass = first.Split("="c)(0)
            ' With no "=" in the first RDN, IndexOf gives -1 and Name is the whole segment.
            Name = first.Substring(first.IndexOf("="c) + 1)
            Return dn
        End Function

        ''' <summary>
        ''' Mailenabled and NormalAccountAccountDisabled are aliases with the same values as Enable
        ''' and Disable; all four map onto LDAP.Utilities.UserStatus through the cast in
        ''' CreateAccount.
        ''' </summary>
        Public Enum UserStatus As Integer
            Enable = Ellerix.CommonClasses.LDAP.Utilities.UserStatus.Enable
            Mailenabled = Enable
            Disable = Ellerix.CommonClasses.LDAP.Utilities.UserStatus.Disable
            NormalAccountAccountDisabled = Disable
        End Enum

        Public Enum exchLangs
            English = 1033
        End Enum

        Public Shared Function CreateAccount(ContainerDE As DirectoryEntry, CN As String, SamAccountName As String, IsDryRun As Boolean, Optional ADAccountStatus As UserStatus = UserStatus.Enable) As DirectoryEntry
            Return Ellerix.CommonClasses.LDAP.Utilities.CreateAccount(ContainerDE, CN, SamAccountName, IsDryRun, CType(ADAccountStatus, Ellerix.CommonClasses.LDAP.Utilities.UserStatus))
        End Function

        ''' <summary>
        ''' Nothing becomes "". The characters " / \ [ ] : ; | = , + * ? &lt; &gt; @ are removed,
        ''' dots and spaces are trimmed from both ends, and with Truncate the result is cut to its
        ''' first 20 characters. For example, "j.smith@corp" becomes "j.smithcorp" and sets a
        ''' message. VB's = treats Nothing and "" as equal, so a Nothing input leaves
        ''' ValidationError as "".
        ''' </summary>
        Public Shared Function CleanSamAccountName(SamAccountName As String, ByRef ValidationError As String, Optional Truncate As Boolean = True) As String
            Dim cleaned = Text.RegularExpressions.Regex.Replace(If(SamAccountName, ""), "[""/\\\[\]:;|=,+*?<>@]", "").Trim("."c, " "c)
            If Truncate AndAlso cleaned.Length > 20 Then cleaned = cleaned.Substring(0, 20)
            ValidationError = If(cleaned = SamAccountName, "", String.Format("The account name '{0}' was changed to '{1}'.", SamAccountName, cleaned))
            Return cleaned
        End Function

        Public Shared Function VerifyWriteADContainer(ContainerDN As String, Environment As Object, Optional Is55 As Boolean = False) As Boolean
            Dim dc = Environment.DomainController
            Return Ellerix.CommonClasses.LDAP.Utilities.VerifyWriteContainer("LDAP://" & dc.DomainControllerName & ":" & dc.LdapPort & "/" & ContainerDN, dc.UserName, dc.Domain, dc.Password, Is55)
        End Function

        ''' <summary>
        ''' True only when a server matches by name, FQDN or legacy DN and that server is flagged
        ''' IsCASServer; no match gives False.
        ''' </summary>
        Public Shared Function IS2010CasServer(ServerName As String, Servers As IEnumerable) As Boolean
            Dim s = Get2010OrHigherServer(ServerName, Servers)
            Return s IsNot Nothing AndAlso s.IsCASServer
        End Function

        ''' <summary>
        ''' Returns the first server whose ServerName, FQDN or LegDN equals the argument, ignoring
        ''' case. The loop casts each element to EX2010Server, so any other element type throws
        ''' InvalidCastException; a Nothing Servers returns Nothing.
        ''' </summary>
        Public Shared Function Get2010OrHigherServer(ServerNameOrLegDN As String, Servers As IEnumerable) As EX2010Server
            If Servers Is Nothing Then Return Nothing
            For Each s As EX2010Server In Servers
                If String.Equals(s.ServerName, ServerNameOrLegDN, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(s.FQDN, ServerNameOrLegDN, StringComparison.OrdinalIgnoreCase) _
                    OrElse String.Equals(s.LegDN, ServerNameOrLegDN, StringComparison.OrdinalIgnoreCase) Then Return s
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns the first CAS server whose MemberofADSite equals Site, ignoring case; a site
        ''' with no CAS server returns Nothing.
        ''' </summary>
        Public Shared Function Get2010CASServerbySite(Site As String, Servers As IEnumerable) As EX2010Server
            If Servers Is Nothing Then Return Nothing
            For Each s As EX2010Server In Servers
                If s.IsCASServer AndAlso String.Equals(s.MemberofADSite, Site, StringComparison.OrdinalIgnoreCase) Then Return s
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Accepts either the database name or its distinguished name; the first match in
        ''' enumeration order wins, and the same element-cast rule applies as in the server lookups.
        ''' </summary>
        Public Shared Function GetExchange2010OrHigherDatabaseByName(Name As String, Databases As IEnumerable) As Ex2010Database
            If Databases Is Nothing Then Return Nothing
            For Each d As Ex2010Database In Databases
                If String.Equals(d.Name, Name, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(d.DistinguishedName, Name, StringComparison.OrdinalIgnoreCase) Then Return d
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Finds the configuration partition and returns an entry for every object under it that
        ''' matches Filter. With no Base, it binds to the server root, reads its distinguishedName,
        ''' binds to that DN and reads configurationNamingContext. If that is empty, it uses
        ''' "CN=Configuration," plus the root's DN, so a root of DC=corp,DC=local gives
        ''' CN=Configuration,DC=corp,DC=local. A non-empty Base replaces all of that as the search
        ''' root.
        ''' </summary>
        Private Shared Function ConfigSearch(Server As String, Port As Integer, Domain As String, UserName As String, Password As String, Filter As String, Optional Base As String = "") As List(Of DirectoryEntry)
            Dim result As New List(Of DirectoryEntry)
            Dim root = GetAdObject("LDAP://" & Server & ":" & Port, Domain, UserName, Password)
            Dim cfg = If(Base <> "", Base, GetStringProp(GetAdObject("LDAP://" & Server & ":" & Port & "/" & GetStringProp(root, "distinguishedName"), Domain, UserName, Password), "configurationNamingContext"))
            If cfg = "" Then cfg = "CN=Configuration," & GetStringProp(root, "distinguishedName")
            Using ds As New DirectorySearcher(GetAdObject("LDAP://" & Server & ":" & Port & "/" & cfg, Domain, UserName, Password), Filter)
                ' Subtree scope finds objects at any depth below the base, such as storage groups
                ' under a server or databases anywhere in the partition.
                ds.SearchScope = SearchScope.Subtree
                ' Each hit becomes a bound DirectoryEntry, so callers read attributes from the
                ' entry rather than from the search result's loaded set.
                For Each sr As SearchResult In ds.FindAll
                    result.Add(sr.GetDirectoryEntry)
                Next
            End Using
            Return result
        End Function

        Public Shared Function GetExchangeOrgInfoFromForest(Server As String, Port As Integer, Domain As String, UserName As String, Password As String, Optional use55Methods As Boolean = False) As EXOrgInfo
            ' Uses the first organization container the search returns, or Nothing when there is
            ' none.
            Dim org = ConfigSearch(Server, Port, Domain, UserName, Password, "(objectClass=msExchOrganizationContainer)").FirstOrDefault
            If org Is Nothing Then Return Nothing
            ' OrgGUID is the entry's objectGUID formatted by Guid.ToString. whenCreated and
            ' whenChanged go through AdDate, which accepts either a Date or generalized-time text.
            Return New EXOrgInfo With {.Name = GetStringProp(org, "name"), .OrgGUID = org.Guid.ToString, .LegacyExchangeDN = GetStringProp(org, "legacyExchangeDN"),
                .ExchangeVersionCode = GetStringProp(org, "objectVersion"), .ExchangeVersionString = GetStringProp(org, "msExchProductID"),
                .DistinguishedName = GetStringProp(org, "distinguishedName"), .WhenCreated = AdDate(GetProp(org, "whenCreated")), .WhenChanged = AdDate(GetProp(org, "whenChanged"))}
        End Function

        ' A directory time: a Date, or LDAP's generalized time text ("20240101000000.0Z").
        Private Shared Function AdDate(Value As Object) As Date
            ' Only the exact ".0Z" fraction form parses; any other text throws FormatException.
            ' The quoted 'Z' is a literal, so the result's Kind is Unspecified and no time-zone
            ' shift is applied. Nothing gives Date.MinValue, and any other value goes through
            ' CDate.
            Return If(TypeOf Value Is String, Date.ParseExact(CStr(Value), "yyyyMMddHHmmss.0'Z'", Globalization.CultureInfo.InvariantCulture), CDate(If(Value, Date.MinValue)))
        End Function

        ''' <summary>
        ''' Returns one EXServerInfo per msExchExchangeServer object in the configuration partition,
        ''' in search order, boxed in an ArrayList.
        ''' </summary>
        Public Shared Function GetExchangeServers(OrgInfo As EXOrgInfo, Server As String, Port As Integer, Domain As String, UserName As String, Password As String) As ArrayList
            Dim al As New ArrayList
            For Each de In ConfigSearch(Server, Port, Domain, UserName, Password, "(objectClass=msExchExchangeServer)")
                al.Add(New EXServerInfo(de))
            Next
            Return al
        End Function

        ''' <summary>
        ''' For 2010 or later, a single group standing for the server itself is returned with the
        ''' server's name and DN, so GetExchangeStores can take it in place of a real group. Older
        ''' servers are searched for storage groups below the server's DN.
        ''' </summary>
        Public Shared Function GetExchangeStorageGroups(ExServer As EXServerInfo, Server As String, Port As Integer, Domain As String, UserName As String, Password As String, Optional Is2010OrHigher As Boolean = False) As ArrayList
            Dim al As New ArrayList
            If Is2010OrHigher Then
                al.Add(New EXStorageGroup With {.Name = ExServer.ServerName, .DistinguishedName = ExServer.DN, .Server = ExServer})
                Return al
            End If
            For Each de In ConfigSearch(Server, Port, Domain, UserName, Password, "(objectClass=msExchStorageGroup)", ExServer.DN)
                al.Add(New EXStorageGroup With {.Name = GetStringProp(de, "name"), .DistinguishedName = GetStringProp(de, "distinguishedName"), .Server = ExServer})
            Next
            Return al
        End Function

        ''' <summary>
        ''' Older versions search below the storage group's DN. For 2010 or later the base is empty,
        ''' so ConfigSearch covers the whole configuration partition. Only databases whose
        ''' msExchOwningServer equals the group's Server.DN are kept; with the group from
        ''' GetExchangeStorageGroups, that means the server's own databases.
        ''' </summary>
        Public Shared Function GetExchangeStores(StorageGroup As EXStorageGroup, Server As String, Port As Integer, Domain As String, UserName As String, Password As String, Optional Is2010OrHigher As Boolean = False) As ArrayList
            Dim al As New ArrayList
            Dim filter = "(objectClass=msExchPrivateMDB)"
            For Each de In ConfigSearch(Server, Port, Domain, UserName, Password, filter, If(Is2010OrHigher, "", StorageGroup.DistinguishedName))
                If Is2010OrHigher AndAlso Not GetStringProp(de, "msExchOwningServer").Equals(StorageGroup.Server.DN, StringComparison.OrdinalIgnoreCase) Then Continue For
                ' Quota mapping: mDBOverHardQuotaLimit is the send-and-receive limit,
                ' mDBStorageQuota the warning limit and mDBOverQuotaLimit the send limit, each
                ' read as Int32 and widened to Long. DatabaseOffline is True only when
                ' msExchEDBOffline reads "TRUE", in any case.
                al.Add(New EXStore With {.Name = GetStringProp(de, "name"), .DistinguishedName = GetStringProp(de, "distinguishedName"), .ProhibitSendAndReceiveLimitKB = GetInt32Prop(de, "mDBOverHardQuotaLimit"),
                    .IssueWarningLimitKB = GetInt32Prop(de, "mDBStorageQuota"), .ProhibitSendLimitKB = GetInt32Prop(de, "mDBOverQuotaLimit"), .LegacyExchangeDN = GetStringProp(de, "legacyExchangeDN"),
                    .MsExchOwningServer = GetStringProp(de, "msExchOwningServer"), .DatabaseOffline = GetStringProp(de, "msExchEDBOffline").Equals("TRUE", StringComparison.OrdinalIgnoreCase)})
            Next
            Return al
        End Function

        ''' <summary>
        ''' Searches the configuration partition of the environment's domain controller for
        ''' ObjectClass and builds each result with Make. The server name and port come from Env
        ''' late-bound, while the credentials come from the parameters.
        ''' </summary>
        Private Shared Function GetPolicies(Of T As {New})(Env As Object, Domain As String, UserName As String, Password As String, ObjectClass As String, Make As Func(Of DirectoryEntry, T)) As ArrayList
            Dim al As New ArrayList
            Dim dc = Env.DomainController
            For Each de In ConfigSearch(CStr(dc.DomainControllerName), CInt(dc.LdapPort), Domain, UserName, Password, "(objectClass=" & ObjectClass & ")")
                al.Add(Make(de))
            Next
            Return al
        End Function

        Public Shared Function GetUMMailboxPolicies(Env As Object, Domain As String, UserName As String, Password As String) As ArrayList
            ' UM mailbox policies are msExchUMRecipientTemplate objects; only the name and DN are
            ' kept.
            Return GetPolicies(Of ExUMmBxPolicy)(Env, Domain, UserName, Password, "msExchUMRecipientTemplate", Function(de) New ExUMmBxPolicy With {.Name = GetStringProp(de, "name"), .DistinguishedName = GetStringProp(de, "distinguishedName")})
        End Function

        Public Shared Function GetMailboxManagementPolicies(Env As Object, Domain As String, UserName As String, Password As String) As ArrayList
            ' Mailbox management policies are msExchMailboxRecipientTemplate objects; only the
            ' name and DN are kept.
            Return GetPolicies(Of ExMgmtPolicy)(Env, Domain, UserName, Password, "msExchMailboxRecipientTemplate", Function(de) New ExMgmtPolicy With {.Name = GetStringProp(de, "name"), .DistinguishedName = GetStringProp(de, "distinguishedName")})
        End Function

        Public Shared Function GetActiveSynchPolicies(Env As Object, Domain As String, UserName As String, Password As String) As ArrayList
            ' ActiveSync policies are msExchMobileMailboxPolicy objects; only the name and DN are
            ' kept.
            Return GetPolicies(Of ExActiveSyncPolicy)(Env, Domain, UserName, Password, "msExchMobileMailboxPolicy", Function(de) New ExActiveSyncPolicy With {.Name = GetStringProp(de, "name"), .DistinguishedName = GetStringProp(de, "distinguishedName")})
        End Function

        ''' <summary>
        ''' Reads the setting named by RegSetting_DefaultEx55Props, with
        ''' Props_E55ContactDefaultDisplay as the last argument, and parses the text into
        ''' source-to-target pairs through ParseDirProps.
        ''' </summary>
        Public Shared Function Get55DisplayProps(Optional IsOem As Boolean = False) As ArrayList
            Return ParseDirProps(CStr(ObtainAppSetting(RegSetting_DefaultEx55Props, AppSettingType.String, "Control", False, Props_E55ContactDefaultDisplay)))
        End Function

        ''' <summary>
        ''' Works like Get55DisplayProps, but with RegSetting_DefaultExProps and
        ''' Props_ContactDefaultDisplay.
        ''' </summary>
        Public Shared Function GetADDisplayProps(Optional IsOem As Boolean = False) As ArrayList
            Return ParseDirProps(CStr(ObtainAppSetting(RegSetting_DefaultExProps, AppSettingType.String, "Control", False, Props_ContactDefaultDisplay)))
        End Function

        ''' <summary>
        ''' Searches for users whose description begins with DryRunMarker, below SearchBase when one
        ''' is given and from the server root otherwise, using the searcher's default subtree scope.
        ''' HostName is the description after the marker, trimmed, so "DryRun: host1" gives "host1".
        ''' </summary>
        Public Shared Function GetExistingDryRunObjects(Server As String, Port As Object, Domain As String, UserName As String, Password As String, Optional SearchBase As String = "") As List(Of DryRunUser)
            Dim result As New List(Of DryRunUser)
            Dim root = GetAdObject("LDAP://" & Server & ":" & CStr(Port) & If(SearchBase <> "", "/" & SearchBase, ""), Domain, UserName, Password)
            ' The trailing * makes the description test a prefix match; the marker text contains
            ' no filter specials, so it is not escaped.
            Using ds As New DirectorySearcher(root, "(&(objectClass=user)(description=" & DryRunMarker & "*))")
                For Each sr As SearchResult In ds.FindAll
                    Dim desc = GetSRStringProp(sr, "description")
                    result.Add(New DryRunUser With {.Dn = GetSRStringProp(sr, "distinguishedName"), .Name = GetSRStringProp(sr, "name"), .DisplayName = GetSRStringProp(sr, "displayName"),
                        .UserPrincipalName = GetSRStringProp(sr, "userPrincipalName"), .HostName = desc.Substring(DryRunMarker.Length).Trim})
                Next
            End Using
            Return result
        End Function

        ''' <summary>
        ''' Used both to build the search filter and to strip the prefix from descriptions, so the
        ''' two stay in step; objects marked with any other text are not found.
        ''' </summary>
        Public Const DryRunMarker As String = "DryRun:"

        ''' <summary>
        ''' Fills Selection.TargetRecipient from a target user and sets Selection.Matched. A
        ''' supplied TargetObject is used as is. Otherwise, outside Office 365, the target directory
        ''' is searched by sAMAccountName, then mail, then displayName, and the first key that finds
        ''' a user wins. With Office 365 and no TargetObject, nothing is searched and the result is
        ''' False.
        ''' </summary>
        Public Shared Function MatchUser(IsOffice365 As Boolean, SourceEnv As Object, TargetEnv As Object, Selection As DomainObjects.MigrationSelection, Test As Boolean, TargetObject As DirectoryEntry, SearchRoot As Object, ByRef ErrorText As String, DataOnly As Boolean) As Boolean
            Dim target As DirectoryEntry = TargetObject
            If target Is Nothing AndAlso Not IsOffice365 Then
                Dim dc = TargetEnv.DomainController
                ' SearchRoot may be a DirectoryEntry, used directly; a non-empty string, appended
                ' as the base DN on the target DC; or anything else, which searches from that DC's
                ' root.
                Dim root As DirectoryEntry = If(TypeOf SearchRoot Is DirectoryEntry, DirectCast(SearchRoot, DirectoryEntry),
                    GetAdObject("LDAP://" & dc.DomainControllerName & ":" & dc.LdapPort & If(TypeOf SearchRoot Is String AndAlso CStr(SearchRoot) <> "", "/" & CStr(SearchRoot), ""), dc.Domain, dc.UserName, dc.Password))
                Dim src = Selection.SourceRecipient
                Dim keys As New List(Of String)
                ' Empty source values add no key, and each value is escaped with Esc so
                ' parentheses or asterisks in names do not alter the filter. With all three values
                ' empty, the loop does nothing and the result is False.
                If src.SamAccountName <> "" Then keys.Add("(sAMAccountName=" & Esc(src.SamAccountName) & ")")
                If src.PrimarySmtp <> "" Then keys.Add("(mail=" & Esc(src.PrimarySmtp) & ")")
                If src.DisplayName <> "" Then keys.Add("(displayName=" & Esc(src.DisplayName) & ")")
                For Each k In keys
                    Using ds As New DirectorySearcher(root, "(&(objectClass=user)" & k & ")")
                        Dim sr = ds.FindOne
                        ' Exit For leaves the Using block, which still disposes the searcher.
                        ' FindOne returns one result even when several users share the value, so a
                        ' shared display name yields whichever user the server returns first.
                        If sr IsNot Nothing Then target = sr.GetDirectoryEntry : Exit For
                    End Using
                Next
            End If
            ' Sets Matched to False and returns without touching TargetRecipient, so values from
            ' an earlier match stay in place.
            If target Is Nothing Then
                Selection.Matched = False
                Return False
            End If
            With Selection.TargetRecipient
                .CurrentDirectoryObject = target
                .TargetDN = GetStringProp(target, "distinguishedName")
                .TargetDisplayName = GetStringProp(target, "displayName")
                .TargetSamAccount = GetStringProp(target, "sAMAccountName")
                .TargetUpn = GetStringProp(target, "userPrincipalName")
                .TargetLegacyExchangeDN = GetStringProp(target, "legacyExchangeDN")
                .TargetMailStoreDN = GetStringProp(target, "homeMDB")
                ' Keeps the first RDN of homeMDB with its prefix: "CN=DB01,CN=Databases,..." gives
                ' "CN=DB01", and an empty homeMDB gives "".
                .TargetMailStore = .TargetMailStoreDN.Split(","c)(0)
                ' Keeps the text after the last "=" of the legacy server name, so
                ' ".../cn=Servers/cn=EX01" gives "EX01"; an empty attribute gives "".
                .TargetServerName = GetStringProp(target, "msExchHomeServerName").Split("="c).Last
                .AdditionalProperties("GUID") = target.Guid.ToString
                .TargetMailEnabled = GetStringProp(target, "mail") <> ""
                ' The parent DN is the text after the first comma, so "CN=Jo,OU=Sales,DC=corp"
                ' gives "OU=Sales,DC=corp". A DN with no comma gives the whole DN, because IndexOf
                ' returns -1.
                .TargetContainer = .TargetDN.Substring(.TargetDN.IndexOf(","c) + 1)
                .IsOffice365Based = IsOffice365
            End With
            Selection.Matched = True
            ' A target with a homeMDB already has a mailbox database, so the state is Merge;
            ' without one, the state is Unassigned.
            Selection.MailboxMergeState = If(Selection.TargetRecipient.TargetMailStoreDN <> "", MailboxState.Merge, MailboxState.Unassigned)
            If Selection.MailboxMergeState = MailboxState.Merge AndAlso Not IsOffice365 Then
                ' The merge target's database gives the system mailbox details the engine reads, as the store page gives an assigned store's.
                Dim dc = TargetEnv.DomainController
                ' Reads the system mailbox details from the target's database through the target
                ' DC. On error, the stored exception is thrown, so MatchUser throws after Matched
                ' has already been set to True and TargetRecipient filled.
                Dim sys = Ellerix.CommonClasses.LDAP.Utilities.SystemMailboxDetailsFromDatabase(GetAdObject("LDAP://" & dc.DomainControllerName & ":" & dc.LdapPort & "/" & Selection.TargetRecipient.TargetMailStoreDN, dc.Domain, dc.UserName, dc.Password), False)
                If sys.HadError Then Throw sys.Lasterror
                With Selection.TargetRecipient.AdditionalProperties
                    ' The network address is turned into an FQDN by LdapCommon before it is
                    ' stored.
                    .Item("TargetSysMbxServer") = LdapCommon.GetFQDNFromNetworkAddress(sys.SystemMailboxServer)
                    .Item("TargetSysMbxDN") = sys.SystemMailboxLegDn
                    .Item("TargetSysMbxServerDN") = sys.SystemMailboxServerLegDN
                    .Item("TargetSysMbxServerSite") = sys.SystemMailboxServerSite
                    .Item("TargetSysMbxServerDistinguishedName") = sys.SystemMailboxServerDistinguishedName
                    .Item("TargetSysMbxDatabaseDistinguishedName") = sys.SystemMailboxDatabaseDistinguishedName
                End With
            End If
            Return True
        End Function

        ''' <summary>
        ''' Escapes backslash, asterisk and parentheses as hex pairs. The backslash is replaced
        ''' first so the backslashes added by later replacements are not escaped again: "a*(b)"
        ''' becomes "a\2a\28b\29".
        ''' </summary>
        Private Shared Function Esc(v As String) As String
            Return v.Replace("\", "\5c").Replace("*", "\2a").Replace("(", "\28").Replace(")", "\29")
        End Function

        ''' <summary>
        ''' Creates the target account under TargetParent with the source's cn and a sAMAccountName
        ''' cleaned by CleanSamAccountName, then copies six common attributes. With IsIntraOrg, "1"
        ''' is appended before cleaning, so "jsmith" becomes "jsmith1"; a name already 20 characters
        ''' long comes back unchanged after truncation. Returns False without touching Flag when
        ''' CreateAccount gives Nothing.
        ''' </summary>
        Public Shared Function CreateUser2(TargetEnv As Object, TargetParent As DirectoryEntry, SourceObject As DirectoryEntry, IsIntraOrg As Boolean, ByRef Flag As Boolean, IsExchange As Boolean, Optional ByRef Created As DirectoryEntry = Nothing) As Boolean
            Dim sam = GetStringProp(SourceObject, "sAMAccountName")
            Dim err As String = ""
            Created = CreateAccount(TargetParent, "CN=" & GetStringProp(SourceObject, "cn"), CleanSamAccountName(If(IsIntraOrg, sam & "1", sam), err), False)
            If Created Is Nothing Then Return False
            ' Only non-empty source values are copied, so blank attributes stay unset rather than
            ' being written as empty strings. All of them go in one commit, and Flag is set to
            ' True only after it succeeds.
            For Each prop In {"displayName", "givenName", "sn", "department", "physicalDeliveryOfficeName", "telephoneNumber"}
                Dim v = GetStringProp(SourceObject, prop)
                If v <> "" Then SetProp(Created, prop, v)
            Next
            Created.CommitChanges()
            Flag = True
            Return True
        End Function

        ''' <summary>
        ''' Holds the values of one Exchange server's configuration entry. The parameterless
        ''' constructor leaves every string as Nothing and NetworkAddress empty. The DirectoryEntry
        ''' constructor reads each field from the entry once, so later changes to the entry are not
        ''' seen.
        ''' </summary>
        <Serializable>
        Public Class EXServerInfo
            Public ServerName, DN, LDAPPath, LegacyExchangeDN, VersionInformation, ServerSite As String
            Public Property NetworkAddress As String() = New String() {}
            Public ServerRoles As Integer
            Public CanBeUsedAsAutoSeletedMailboxDataBase As Boolean = True
            Public Sub New()
            End Sub
            Public Sub New(de As DirectoryEntry)
                ServerName = GetStringProp(de, "name") : DN = GetStringProp(de, "distinguishedName") : LDAPPath = de.Path
                LegacyExchangeDN = GetStringProp(de, "legacyExchangeDN") : VersionInformation = GetStringProp(de, "serialNumber")
                ServerSite = GetStringProp(de, "msExchServerSite") : ServerRoles = GetInt32Prop(de, "msExchCurrentServerRoles")
                ' networkAddress is multi-valued and comes back joined by GetStringProp's default
                ' carriage return, so splitting on it restores the separate values and drops empty
                ' ones; an absent attribute gives an empty array.
                NetworkAddress = GetStringProp(de, "networkAddress").Split(New Char() {ControlChars.Cr}, StringSplitOptions.RemoveEmptyEntries)
            End Sub
            Public ReadOnly Property DistinguishedName As String
                Get
                    Return DN
                End Get
            End Property
            Public ReadOnly Property MemberofADSite As String
                Get
                    Return ServerSite
                End Get
            End Property
            ''' <summary>
            ''' A case-insensitive substring test on VersionInformation, the serialNumber text;
            ''' Nothing reads as "", so every version check is False for it.
            ''' </summary>
            Private Function [Is](v As String) As Boolean
                Return If(VersionInformation, "").IndexOf(v, StringComparison.OrdinalIgnoreCase) >= 0
            End Function
            ''' <summary>
            ''' Version checks are substring matches, so serialNumber text containing "Version 15.1"
            ''' sets ServerIs2016 but not ServerIs2013, because "Version 15.0" is not part of it.
            ''' </summary>
            Public ReadOnly Property ServerIs2000 As Boolean
                Get
                    Return [Is]("Version 6.0")
                End Get
            End Property
            Public ReadOnly Property ServerIs2003 As Boolean
                Get
                    Return [Is]("Version 6.5")
                End Get
            End Property
            Public ReadOnly Property ServerIs2007 As Boolean
                Get
                    ' The trailing dot in "Version 8." and "Version 14." matches any minor
                    ' version, while a major version such as 80 does not match.
                    Return [Is]("Version 8.")
                End Get
            End Property
            Public ReadOnly Property ServerIs2010 As Boolean
                Get
                    Return [Is]("Version 14.")
                End Get
            End Property
            Public ReadOnly Property ServerIs2013 As Boolean
                Get
                    Return [Is]("Version 15.0")
                End Get
            End Property
            Public ReadOnly Property ServerIs2016 As Boolean
                Get
                    Return [Is]("Version 15.1")
                End Get
            End Property
            Public ReadOnly Property ServerIs2019 As Boolean
                Get
                    Return [Is]("Version 15.2")
                End Get
            End Property
        End Class

        ''' <summary>
        ''' For 2010 or later, the group is the one GetExchangeStorageGroups builds from the server,
        ''' with the server's name and DN.
        ''' </summary>
        <Serializable>
        Public Class EXStorageGroup
            Public Name, DistinguishedName As String
            Public Server As EXServerInfo
            Public ReadOnly Property StorageGroupName As String
                Get
                    Return Name
                End Get
            End Property
        End Class

        ''' <summary>
        ''' GetExistingDryRunObjects fills Dn, Name, DisplayName, UserPrincipalName and HostName;
        ''' ID, O365UserID, IsInitial and Tag keep their defaults.
        ''' </summary>
        <Serializable>
        Public Class DryRunUser
            Public ID, Name, DisplayName, Dn, HostName, UserPrincipalName, O365UserID As String
            Public IsInitial As Boolean
            Public Tag As Object
        End Class

        ''' <summary>
        ''' A serializable record of one migration's identifiers, counters and timings, with no
        ''' behaviour of its own.
        ''' </summary>
        <Serializable>
        Public Class MigStats
            Public BatchGUID, TargetUserADGUID As Guid
            Public BatchName, BatchPath, DetailFilePath, DisplayName, Email, LogFileName, MigrationState, SourceExSvr, SourceOrgGuid, SourceUserDN, StatsMsg, TargetDataBase, TargetExchServer, TargetOrgGuid, TargetUserDN As String
            Public AVgBPs, KbitsSec, MessageSec, MaxBps, MapiDurationTotalSec, MigDurationTotalSec As Double
            Public BytesMigrated, ItemsMigrated, ItemsSkipped, TotalSize, TotalSourceItems, TotalSourceItemsAfter, TotalTargetItems, TotalTargetItemsAfter As Long
            Public Failed, Pending, Processing, Provisioned As Integer
            Public IsDryRun, IsFailedStat, Isbackground, MigrationCompleted, stageOneComplete As Boolean
            Public MapiStart, MapiStop, MigStarted, MigEnded As Date
            Public MapiDuration, MigrationDuration As String
        End Class

        ''' <summary>
        ''' Raised by the ServiceWatcher constructor when the watched service is not Running at the
        ''' start.
        ''' </summary>
        Public Class ServiceNotRunningException
            Inherits Exception
            Public Sub New(Message As String)
                MyBase.New(Message)
            End Sub
        End Class

        ''' <summary>
        ''' Watches one service on one host. The constructor checks it once, then a timer polls
        ''' every 30 seconds and raises ServiceStatusChanged only when the status differs from the
        ''' last one seen. The event fires on a thread-pool thread, so UI handlers must marshal back
        ''' themselves. Dispose stops further polling.
        ''' </summary>
        Public Class ServiceWatcher
            Implements IDisposable
            Public Enum ServiceStatus
                Unknown
                Running
                Stopped
                Paused
            End Enum
            Public Event ServiceStatusChanged(ServiceName As String, OnHost As String, Status As ServiceStatus)
            Private ReadOnly _Name, _Host As String
            Private _Last As ServiceStatus
            Private ReadOnly _Timer As Threading.Timer

            Public Sub New(ServiceName As String, OnHost As String)
                _Name = ServiceName : _Host = OnHost
                ' The first query runs before the timer exists; any status other than Running,
                ' including Unknown, throws ServiceNotRunningException, and no timer is created.
                _Last = Query()
                If _Last <> ServiceStatus.Running Then Throw New ServiceNotRunningException(String.Format("The service {0} is not running on {1}.", ServiceName, OnHost))
                ' The first callback runs after 30000 ms and then every 30000 ms, with Nothing as
                ' the state. _Last is updated before the event is raised, so one change raises one
                ' event.
                _Timer = New Threading.Timer(Sub()
                                                 Dim currentStatus = Query()
                                                 If currentStatus <> _Last Then
                                                     _Last = currentStatus
                                                     RaiseEvent ServiceStatusChanged(_Name, _Host, currentStatus)
                                                 End If
                                             End Sub, Nothing, 30000, 30000)
            End Sub

            ''' <summary>
            ''' Running and Paused map directly; every other controller status, including start and
            ''' stop pending, reads as Stopped. When the controller cannot be reached, a TCP check
            ''' of port 135, the RPC endpoint mapper, decides: any reply reports Running, and none
            ''' reports Unknown.
            ''' </summary>
            Private Function Query() As ServiceStatus
                Try
                    Using sc As New ServiceProcess.ServiceController(_Name, _Host)
                        Select Case sc.Status
                            Case ServiceProcess.ServiceControllerStatus.Running : Return ServiceStatus.Running
                            Case ServiceProcess.ServiceControllerStatus.Paused : Return ServiceStatus.Paused
                            Case Else : Return ServiceStatus.Stopped
                        End Select
                    End Using
                Catch ex As Exception
                    Return If(LdapCommon.TcpPing(_Host, 135, 1).Count > 0, ServiceStatus.Running, ServiceStatus.Unknown)
                End Try
            End Function

            Public Sub Dispose() Implements IDisposable.Dispose
                ' Disposing the timer stops further callbacks, but a callback already running can
                ' still finish and raise the event.
                _Timer?.Dispose()
            End Sub
        End Class

        ''' <summary>
        ''' Keeps the application's records in an AD LDS instance: an application container named by
        ''' ApplicationName() inside the partition from the ADLDSPartition setting, with
        ''' "O=Migration" passed as that setting's last argument. The container holds Consoles,
        ''' Batches and ExchangeOrgs containers. Because Child finds before it creates, each update
        ''' method reuses existing objects when called again.
        ''' </summary>
        Public Class ADLds
            Public Function GetADLDSConnectInfo() As DomainObjects.ADLDSConnectionInfo
                Dim server = CStr(ObtainAppSetting("ADLDSServer", AppSettingType.String))
                ' Enabled only when the ADLDSServer setting is non-empty. The port is read with
                ' "389" passed as the final argument and converted with CInt.
                Return New DomainObjects.ADLDSConnectionInfo With {.Enabled = server <> "", .ServerName = server, .Port = CInt(ObtainAppSetting("ADLDSPort", AppSettingType.Number, "Control", False, "389")),
                    .UserName = CStr(ObtainAppSetting("ADLDSUserName", AppSettingType.String)), .Domain = CStr(ObtainAppSetting("ADLDSDomain", AppSettingType.String)), .Password = CStr(ObtainAppSetting("ADLDSPassword", AppSettingType.String))}
            End Function

            Private Shared Function Bind(Info As DomainObjects.ADLDSConnectionInfo, Dn As String) As DirectoryEntry
                ' An empty Dn binds to the server root; otherwise the DN is appended after a
                ' slash.
                Return GetAdObject("LDAP://" & Info.ServerName & ":" & Info.Port & If(Dn <> "", "/" & Dn, ""), Info.Domain, Info.UserName, Info.Password)
            End Function

            Public Function GetApplicationRoot(Info As DomainObjects.ADLDSConnectionInfo, Optional SubContainer As String = "") As DirectoryEntry
                ' The DN is built, not checked: if ApplicationName() returned "App", the default
                ' partition gives "CN=App,O=Migration", and a SubContainer of "Batches" gives
                ' "CN=Batches,CN=App,O=Migration".
                Dim root = "CN=" & ApplicationName() & "," & CStr(ObtainAppSetting("ADLDSPartition", AppSettingType.String, "Control", False, "O=Migration"))
                Return Bind(Info, If(SubContainer <> "", "CN=" & SubContainer & ",", "") & root)
            End Function

            Public Function DoesApplicationContainerExist(Info As DomainObjects.ADLDSConnectionInfo) As Boolean
                Try
                    ' Reading distinguishedName forces the bind, so an absent container shows up
                    ' here as an exception or empty text, and both give False.
                    Return GetStringProp(GetApplicationRoot(Info), "distinguishedName") <> ""
                Catch ex As Exception
                    Return False
                End Try
            End Function

            ''' <summary>
            ''' Finds CN=Name under Parent. When Find throws, or the entry found has no
            ''' distinguishedName, it adds CN=Name as a plain container and commits at once, so
            ''' later children can be created beneath it.
            ''' </summary>
            Private Function Child(Parent As DirectoryEntry, Name As String) As DirectoryEntry
                Try
                    Dim c = Parent.Children.Find("CN=" & Name)
                    If GetStringProp(c, "distinguishedName") <> "" Then Return c
                Catch ex As Exception
                End Try
                Dim n = Parent.Children.Add("CN=" & Name, "container")
                n.CommitChanges()
                Return n
            End Function

            ''' <summary>
            ''' Creates the application container under the partition only when it is absent, then
            ''' makes sure Consoles, Batches and ExchangeOrgs exist below it. The partition itself
            ''' must already exist, because Bind does not create it.
            ''' </summary>
            Public Sub BuildContainerStructure(Info As DomainObjects.ADLDSConnectionInfo)
                Dim root = GetApplicationRoot(Info)
                If Not DoesApplicationContainerExist(Info) Then
                    root = Child(Bind(Info, CStr(ObtainAppSetting("ADLDSPartition", AppSettingType.String, "Control", False, "O=Migration"))), ApplicationName())
                End If
                For Each c In {"Consoles", "Batches", "ExchangeOrgs"}
                    Child(root, c)
                Next
            End Sub

            Public Function UpdateConsoleObject(Info As DomainObjects.ADLDSConnectionInfo, Version As String, IsLicensed As Boolean, Licenses As Object, DataPath As String, LicenseCount As Integer, ByRef ConsoleDN As String) As String
                ' Keeps one object per machine, named by Environment.MachineName, under Consoles.
                ' Its description is "Version;IsLicensed;DataPath;LicenseCount", for instance
                ' ending ";True;...;5", and calling again overwrites it. The DN is both returned
                ' and written to ConsoleDN.
                Dim c = Child(GetApplicationRoot(Info, "Consoles"), Environment.MachineName)
                SetProp(c, "description", String.Join(";", {Version, IsLicensed.ToString, DataPath, LicenseCount.ToString}), True)
                ConsoleDN = GetStringProp(c, "distinguishedName")
                Return ConsoleDN
            End Function

            Public Sub UpdateExchangeOrgObject(Info As DomainObjects.ADLDSConnectionInfo, OrgInfo As EXOrgInfo, Dc As Object, ByRef OrgDN As String, ByRef ADDn As String)
                ' Keeps one object per organization under ExchangeOrgs, named by OrgGUID with the
                ' org name as its description, and one child below it named by the domain read
                ' late-bound from Dc; both DNs go back through the ByRef parameters.
                Dim o = Child(GetApplicationRoot(Info, "ExchangeOrgs"), OrgInfo.OrgGUID)
                SetProp(o, "description", OrgInfo.Name, True)
                OrgDN = GetStringProp(o, "distinguishedName")
                Dim d = Child(o, CStr(Dc.Domain))
                ADDn = GetStringProp(d, "distinguishedName")
            End Sub

            Public Function MakeBatchObject(Settings As DomainObjects.ADLDSSettings, BatchName As String, Count As Integer) As String
                ' Reuses a batch of the same name if one exists, overwrites its description with
                ' Count, and returns its DN.
                Dim b = Child(GetApplicationRoot(Settings.ADLDSConnectionInfo, "Batches"), BatchName)
                SetProp(b, "description", Count.ToString, True)
                Return GetStringProp(b, "distinguishedName")
            End Function

            Public Function UpdateMigrationSelection(Settings As DomainObjects.ADLDSSettings, Selection As DomainObjects.MigrationSelection, Package As Object, Optional Remove As Boolean = False, Optional State As String = "", Optional Message As String = "") As String
                ' Does nothing and returns "" until ADLDS_BatchDN is set. Each selection's object
                ' under the batch is named by its source DN's GetHashCode as eight hex digits, so
                ' a hash of -1 gives "FFFFFFFF". Remove deletes that object; otherwise it is
                ' created or reused and its description rewritten.
                If Settings.ADLDS_BatchDN = "" Then Return ""
                Dim batch = Bind(Settings.ADLDSConnectionInfo, Settings.ADLDS_BatchDN)
                Dim name = Selection.SourceRecipient.DN.GetHashCode.ToString("X8")
                If Remove Then
                    Try
                        ' An absent child makes Find throw; that is ignored, so removing an entry
                        ' that does not exist still returns "".
                        batch.Children.Remove(batch.Children.Find("CN=" & name))
                    Catch ex As Exception
                    End Try
                    Return ""
                End If
                Dim u = Child(batch, name)
                ' The description holds the source DN, the state and the message joined by ";".
                ' The state is State when given, otherwise the selection's current migrated state
                ' as text.
                SetProp(u, "description", String.Join(";", {Selection.SourceRecipient.DN, If(State <> "", State, Selection.MigratedState.CurrentState.ToString), Message}), True)
                Selection.SourceRecipient.UserADLDSObjectDNPath = GetStringProp(u, "distinguishedName")
                Return Selection.SourceRecipient.UserADLDSObjectDNPath
            End Function
        End Class

        ''' <summary>
        ''' One source-to-target attribute pair, parsed by ParseDirProps.
        ''' </summary>
        <Serializable>
        Public Class DirectoryProperty
            Public SourceProp As String
            Public TargetProp As String
        End Class

        ''' <summary>
        ''' Splits on commas, dropping empty entries, then splits each entry on colons: the first
        ''' part is the source and the last part the target. So "mail:targetAddress, cn" gives
        ''' (mail, targetAddress) and (cn, cn), and "a:b:c" gives (a, c). An entry of only spaces
        ''' survives the split and yields empty names after Trim.
        ''' </summary>
        Public Shared Function ParseDirProps(Props As String) As ArrayList
            Dim al As New ArrayList
            For Each p In Props.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
                Dim pair = p.Split(":"c)
                al.Add(New DirectoryProperty With {.SourceProp = pair(0).Trim, .TargetProp = pair(pair.Length - 1).Trim})
            Next
            Return al
        End Function

        ''' <summary>
        ''' GetExchangeOrgInfoFromForest sets the scalar fields; the three lists start empty and it
        ''' does not fill them.
        ''' </summary>
        <Serializable>
        Public Class EXOrgInfo
            Public Name As String
            Public OrgGUID As String
            Public LegacyExchangeDN As String
            Public ExchangeVersionCode As String
            Public ExchangeVersionString As String
            Public DistinguishedName As String
            Public WhenCreated, WhenChanged As Date
            Public ExchangeTargetDatabases As New List(Of EXStore)
            Public Exchange2010OrHigher_Databases As New List(Of Ex2010Database)
            Public Exchange2010OrHigherSevers As New List(Of EX2010Server)
        End Class

        ''' <summary>
        ''' Get2010OrHigherServer matches on ServerName, FQDN and LegDN, and Get2010CASServerbySite
        ''' matches on IsCASServer together with MemberofADSite.
        ''' </summary>
        <Serializable>
        Public Class EX2010Server
            Public ServerName As String
            Public FQDN As String
            Public DN As String
            Public MemberofADSite As String
            Public LegDN As String
            Public IsCASServer, IsMailboxServer, IsHUBTransport, IsUMServer, IsE14iorLaterServer, IsValid As Boolean
            Public AdminDisplayVersion, ServerEdititon, MemberofADDomain As String
        End Class

        ''' <summary>
        ''' Adds the server name and the mount and backup state to EXStore's fields, and exposes Dn,
        ''' LegDN and Server as read-only aliases of inherited or own fields.
        ''' </summary>
        <Serializable>
        Public Class Ex2010Database
            Inherits EXStore
            Public ServerName As String
            Public IsMounted As Boolean = True, BackupInProgress As Boolean, CanBeUsedAsAutoSeletedMailboxDataBase As Boolean = True
            Public TargetServerAddresses As String()
            Public Sub New()
            End Sub
            ''' <summary>
            ''' Reads the keys "Name", "DistinguishedName" and "ExchangeLegacyDN", and reads
            ''' "ServerName", falling back to "Server" when the first is Nothing. An absent key
            ''' reads as Nothing through IDictionary, so the matching string stays Nothing.
            ''' </summary>
            Public Sub New(Props As IDictionary)
                Name = CStr(Props("Name"))
                DistinguishedName = CStr(Props("DistinguishedName"))
                ServerName = CStr(If(Props("ServerName"), Props("Server")))
                LegacyExchangeDN = CStr(Props("ExchangeLegacyDN"))
                ' Mounted and BackupInProgress overwrite the defaults only when present, so a
                ' dictionary without "Mounted" leaves IsMounted True.
                If Props("Mounted") IsNot Nothing Then IsMounted = CBool(Props("Mounted"))
                If Props("BackupInProgress") IsNot Nothing Then BackupInProgress = CBool(Props("BackupInProgress"))
            End Sub
            Public ReadOnly Property Dn As String
                Get
                    Return DistinguishedName
                End Get
            End Property
            Public ReadOnly Property LegDN As String
                Get
                    Return LegacyExchangeDN
                End Get
            End Property
            Public ReadOnly Property Server As String
                Get
                    Return ServerName
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Holds store values read from an msExchPrivateMDB entry by GetExchangeStores, with the
        ''' quota limits in KB as their names state.
        ''' </summary>
        <Serializable>
        Public Class EXStore
            Public Name As String
            Public DistinguishedName As String
            Public ProhibitSendAndReceiveLimitKB, IssueWarningLimitKB, ProhibitSendLimitKB As Long
            Public LegacyExchangeDN, NetworkAddress, MsExchOwningServer As String
            Public DatabaseOffline, Installed As Boolean
            ''' <summary>
            ''' NonSerialized because DirectoryEntry cannot be serialized; the field is Nothing
            ''' after a serialization round trip.
            ''' </summary>
            <NonSerialized> Public DirectoryEntry As DirectoryEntry
            ''' <summary>
            ''' Returns "" when LegacyExchangeDN is Nothing.
            ''' </summary>
            Public Function GetLegacyExchangeDNFormat() As String
                Return If(LegacyExchangeDN, "")
            End Function
        End Class

        ''' <summary>
        ''' Filled by GetUMMailboxPolicies with the name and DN only.
        ''' </summary>
        <Serializable>
        Public Class ExUMmBxPolicy
            Public Name As String
            Public DistinguishedName As String
        End Class

        ''' <summary>
        ''' Filled by GetMailboxManagementPolicies with the name and DN only.
        ''' </summary>
        <Serializable>
        Public Class ExMgmtPolicy
            Public Name As String
            Public DistinguishedName As String
        End Class

        ''' <summary>
        ''' Filled by GetActiveSynchPolicies with the name and DN only.
        ''' </summary>
        <Serializable>
        Public Class ExActiveSyncPolicy
            Public Name As String
            Public DistinguishedName As String
        End Class

    End Class

End Module
