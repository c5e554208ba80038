Imports System.DirectoryServices.ActiveDirectory
Imports System.DirectoryServices
Imports System.Net
Imports System.Text
Imports Microsoft.Win32
Public Class ActiveDirectory
    ''' <summary>
    ''' Opened once per process under HKCU and created when missing. All override reads and
    ''' writes go through this key.
    ''' </summary>
    Private Shared rkLdap As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Ellerix\LDAP\Control\GlobalCatalogOverrides", RegistryKeyPermissionCheck.ReadWriteSubTree)
    ''' <summary>
    ''' Gets the available GCs for the domain specified by the LDAP path of the entry,
    ''' using the credentials supplied by the entry.
    ''' </summary>
    ''' <param name="SortSameSiteAtTopOfList">
    ''' Setting this to true will order GCs on the same local site listed
    ''' at the top of the list.
    ''' </param>
    ''' <param name="Entry">
    ''' An LDAP directory entry for a domain controller.
    ''' </param>
    ''' <returns>
    ''' An array of directory entries for Global Catalog servers registered for the
    ''' domain specified in the entry passed to the Entry paramter.
    ''' </returns>
    Public Shared Function GetGCsInDomain(ByVal SortSameSiteAtTopOfList As Boolean, ByVal Entry As DirectoryEntry) As DirectoryEntry()
        ' Key order decides the returned order. With ordinal, case-insensitive comparison,
        ' every "preferred..." key sorts before "samesite:" keys, and those sort before
        ' "unordered:" keys. Within each group, hosts sort by name. A value such as
        ' "preferred:1" gives the key "preferred:1:gc1.corp.com", which sorts ahead of
        ' "preferred:gc2.corp.com" because digits precede letters.
        Dim gcHash As New SortedDictionary(Of String, DirectoryEntry)(StringComparer.OrdinalIgnoreCase)
        Dim ServerRelSitePath As String = ""
        Dim domainDN As String = ""
        Dim rk As RegistryKey
        Dim OnlyUsePreferredDCs As Boolean = False
        Using rootdse As DirectoryEntry = Common.CloneDirEntry(Entry, "/RootDSE", "")
            Dim serverDN As String = Common.GetStringProp(rootdse, "dsServiceName", vbCr)
            domainDN = Common.GetStringProp(rootdse, "defaultNamingContext", vbCr)
            ' One subkey per domain, named by its DN and created on first use. Host values
            ' below are shared with GetAllDCsInDomain, so a "preferred" mark applies to both
            ' lookups.
            rk = rkLdap.CreateSubKey(domainDN, RegistryKeyPermissionCheck.ReadWriteSubTree)
            ' Seeded with 0 so the switch is visible in the registry for editing.
            If rk.GetValue("OnlyUsePreferredGCs") Is Nothing Then
                rk.SetValue("OnlyUsePreferredGCs", 0)
            End If
            ' The OnlyUsePreferredGCs switch only takes effect when at least one value's data
            ' starts with "preferred", so turning it on with no preferred hosts cannot filter
            ' out every GC.
            Dim PreferredCount As Integer = 0
            Dim h As String
            For Each h In rk.GetValueNames
                If rk.GetValue(h, "").ToString.StartsWith("preferred", StringComparison.OrdinalIgnoreCase) Then
                    PreferredCount += 1
                End If
            Next
            If PreferredCount > 0 Then
                ' Any nonzero value turns the filter on.
                OnlyUsePreferredDCs = CType(rk.GetValue("OnlyUsePreferredGCs", 0), Boolean)
            End If

            If SortSameSiteAtTopOfList Then
                ' Derives the caller's site DN from the server's own NTDS Settings DN;
                ' CompareMethod.Text lets ",cn=" also match ",CN=". For "CN=NTDS
                ' Settings,CN=DC1,CN=Servers,CN=Site1,CN=Sites,CN=Configuration,DC=corp,DC=com"
                ' the split gives "CN=NTDS Settings", "DC1", "Servers", "Site1", "Sites" and
                ' "Configuration,DC=corp,DC=com". The loop stops at "Sites" with seg =
                ' "Site1", so the path is "cn=Site1,cn=Sites,cn=Configuration,DC=corp,DC=com".
                Dim serverDNqueue As New Queue(Of String)(Split(serverDN, ",cn=", -1, CompareMethod.Text))
                Dim seg As String = ""
                ' dsServiceName must contain a CN=Sites component; otherwise the queue empties
                ' and Peek throws InvalidOperationException.
                While Not serverDNqueue.Peek.Equals("sites", StringComparison.OrdinalIgnoreCase)
                    seg = serverDNqueue.Dequeue()
                End While
                ServerRelSitePath = "cn=" & seg & ",cn=" & String.Join(",cn=", serverDNqueue.ToArray)
            End If
        End Using

        Dim configcontainer As DirectoryEntry = Common.GetConfigContainer(Entry, "")

        ' The bitwise-AND matching rule selects DSA objects whose options attribute has bit 1
        ' set, which marks a global catalog.
        Try
            Using src As DirectorySearcher = Common.CreateDirectorySearcher(False, configcontainer, SearchScope.Subtree, "(&(objectCategory=nTDSDSA)(options:1.2.840.113556.1.4.803:=1))", New String() {})
                Using res As SearchResultCollection = src.FindAll()

                    For Each r As SearchResult In res
                        Using rEntry As DirectoryEntry = r.GetDirectoryEntry
                            Using EntryParent As DirectoryEntry = rEntry.Parent
                                Dim serverRef As String = Common.GetStringProp(EntryParent, "serverReference", vbCr)
                                'Skip any DSA objects under the SERVERS container that are in a different
                                'domain.  This can occur in OpenLDAP environments as well as special cases
                                'of a child domain in a different forest.
                                If serverRef.IndexOf(domainDN, StringComparison.OrdinalIgnoreCase) <> serverRef.IndexOf("dc=", StringComparison.OrdinalIgnoreCase) Then
                                    Continue For
                                End If
                                Dim dnshostName As String = Common.GetStringProp(EntryParent, "dnsHostName", vbCr)
                                Dim v As String = CType(rk.GetValue(dnshostName), String)
                                If v Is Nothing OrElse Not v.StartsWith("preferred", StringComparison.OrdinalIgnoreCase) Then
                                    ' Every GC host seen without a value gets an empty one, so the
                                    ' registry comes to list each host and a preferred mark can be
                                    ' entered later. Empty data never counts as preferred.
                                    If v Is Nothing Then rk.SetValue(dnshostName, "", RegistryValueKind.String)
                                    If OnlyUsePreferredDCs Then
                                        Continue For
                                    End If
                                    ' Matches DSAs whose path ends in the caller's site DN built
                                    ' above. ServerRelSitePath stays empty when sorting is off,
                                    ' but the test is then skipped.
                                    If SortSameSiteAtTopOfList AndAlso r.Path.EndsWith(ServerRelSitePath, StringComparison.OrdinalIgnoreCase) Then
                                        If gcHash.ContainsKey("samesite:" & dnshostName) Then
                                            ' The same host appearing twice in one group is raised
                                            ' as a configuration error rather than merged.
                                            Throw New DuplicateNameException("The dnsHostName '" & dnshostName & "' from '" & serverRef & "' already exists in the GC list being build.  This represents a configuration issue in the environment that must be addressed.")
                                        End If
                                        gcHash.Add("samesite:" & dnshostName, Common.CloneDirEntry(Entry, "GC://" & dnshostName, ""))
                                    Else
                                        If gcHash.ContainsKey("unordered:" & dnshostName) Then
                                            Throw New DuplicateNameException("The dnsHostName '" & dnshostName & "' from '" & serverRef & "' already exists in the GC list being build.  This represents a configuration issue in the environment that must be addressed.")
                                        End If
                                        gcHash.Add("unordered:" & dnshostName, Common.CloneDirEntry(Entry, "GC://" & dnshostName, ""))
                                    End If
                                ElseIf v.StartsWith("preferred", StringComparison.OrdinalIgnoreCase) Then
                                    If gcHash.ContainsKey(v & ":" & dnshostName) Then
                                        Throw New DuplicateNameException("The dnsHostName '" & dnshostName & "' from '" & serverRef & "' already exists in the GC list being build.  This represents a configuration issue in the environment that must be addressed.")
                                    End If
                                    ' The whole registry data forms the key prefix, so differing
                                    ' preferred values order the preferred hosts among themselves.
                                    gcHash.Add(v & ":" & dnshostName, Common.CloneDirEntry(Entry, "GC://" & dnshostName, ""))
                                End If
                            End Using
                        End Using
                    Next
                End Using
            End Using
        Finally
            rk.Close()
        End Try
        ' With no matches the upper bound is -1, which yields an empty array, not Nothing.
        Dim results(gcHash.Count - 1) As DirectoryEntry
        gcHash.Values.CopyTo(results, 0)
        Return results
    End Function
    ''' <summary>
    ''' Gets the available GCs for the domain specified by the LDAP path of the entry,
    ''' using the credentials supplied in cred, connecting to the domain controller
    ''' specified by DomainControlerhost.
    ''' </summary>
    ''' <param name="DomainControlerName">
    ''' The DNS name or IP address of a domain controller in the domain that is 
    ''' being queried.
    ''' </param>
    ''' <param name="cred">
    ''' A network credential containing the user ID, password and domain FQDN
    ''' that are used to bind to the Domain controller.
    ''' </param>
    ''' <param name="port">
    ''' The port to use when binding to the domain controller.
    ''' </param>
    ''' <param name="authtype">
    ''' The authentication type to use for the bind operation.
    ''' </param>
    ''' <param name="SortSameSiteAtTopOfList">
    ''' Setting this to true will order GCs on the same local site listed
    ''' at the top of the list.
    ''' </param>
    Public Shared Function GetGCsInDomain(ByVal DomainControlerName As String, ByVal cred As NetworkCredential, Optional ByVal port As Integer = 389, Optional ByVal authtype As AuthenticationTypes = AuthenticationTypes.Secure Or AuthenticationTypes.ServerBind, Optional ByVal SortSameSiteAtTopOfList As Boolean = True) As DirectoryEntry()
        Dim usr As String = ""
        If cred.UserName.IndexOfAny("@\".ToCharArray) > 0 Then
            usr = cred.UserName
        ElseIf cred.Domain.IndexOf("\") > 0 Then
            usr = cred.Domain
        Else
            usr = cred.Domain & "\" & cred.UserName
        End If
        Dim rootDSE As New DirectoryEntry("LDAP://" & DomainControlerName & ":" & port & "/RootDSE", usr, cred.Password, authtype)
        ' This first bind only reads the configuration naming context DN. The entry passed on
        ' is bound to that container on the same server with the same credentials.
        Dim configContainerDN As String = Common.GetStringProp(rootDSE, "ConfigurationNamingContext", vbCr)
        Try
            rootDSE.Close()
            rootDSE = New DirectoryEntry("LDAP://" & DomainControlerName & ":" & port & "/" & configContainerDN, usr, cred.Password, authtype)
            Return GetGCsInDomain(SortSameSiteAtTopOfList, rootDSE)
        Finally
            ' Runs after the inner call has built its result.
            rootDSE.Close()
        End Try
    End Function
    ''' <summary>
    ''' Gets the first GC from the list of Global Catalogs
    ''' registered in the forest.  Editing of the Registry 
    ''' of the current user or the host executing this can
    ''' add hosts to the Global Catalog Override keys.  If
    ''' there are any values on those keys that begin with 
    ''' "preferred" with no value, that is interpretted to 
    ''' mean, this GC should be tried first and only the GCs
    ''' from these preferred keys should be used unless
    ''' one has a value of "preferred:1" which will instruct
    ''' the code to use that as the final prefred GC.  This
    ''' setting will allow the addition of a GC that no longer 
    ''' exists globally until it is no longer needed.
    ''' </summary>
    ''' <param name="Entry">
    ''' A Directory entry that can be bound to an LDAP server
    ''' in the domain to query.
    ''' </param>
    ''' <param name="SortSameSiteGCsToTop">
    ''' Setting this to true will order GCs on the same local site listed
    ''' at the top of the list.
    ''' </param>
    ''' <param name="FailedGCs">
    ''' Keeps a list of GCs that failed to connect.
    ''' </param>
    Public Shared Function GetFirstGCInDomain(ByVal Entry As DirectoryEntry, Optional ByVal SortSameSiteGCsToTop As Boolean = True, Optional ByRef FailedGCs As String = Nothing) As DirectoryEntry
        Dim fgcs As New StringBuilder
        Dim gc As DirectoryEntry = Nothing
        Try
            Dim gcList As DirectoryEntry() = GetGCsInDomain(SortSameSiteGCsToTop, Entry)
            For Each g In gcList
                Try
                    ' RefreshCache forces a bind, so a server that is down or rejects the
                    ' credentials throws here and the next one is tried.
                    g.RefreshCache()
                    gc = g
                    Exit For
                Catch ex As Exception
                    ' Messages are gathered only when the caller passes a non-Nothing
                    ' FailedGCs, such as String.Empty.
                    If FailedGCs IsNot Nothing Then
                        fgcs.AppendLine("Failed to connect to the GC: " & g.Path + ex.Message)
                    End If
                End Try
                ' Reached only after a failure, since success leaves the loop; the returned
                ' entry stays open for the caller.
                Try
                    g.Close()
                Catch
                End Try
            Next
        Finally
            ' Always overwrites FailedGCs, with an empty string when nothing was gathered, and
            ' also when the lookup itself threw.
            FailedGCs = fgcs.ToString()
        End Try
        ' Nothing when no GC answered.
        Return gc
    End Function
    ''' <summary>
    ''' Gets the first GC from the list of Global Catalogs
    ''' registered in the forest.  Editing of the Registry 
    ''' of the current user or the host executing this can
    ''' add hosts to the Global Catalog Override keys.  If
    ''' there are any values on those keys that begin with 
    ''' "preferred" with no value, that is interpretted to 
    ''' mean, this GC should be tried first and only the GCs
    ''' from these preferred keys should be used unless
    ''' one has a value of "preferred:1" which will instruct
    ''' the code to use that as the final prefred GC.  This
    ''' setting will allow the addition of a GC that no longer 
    ''' exists globally until it is no longer needed.
    ''' </summary>
    ''' <param name="DomainControlerName">
    ''' The DNS name or IP address of a domain controller in the domain that is 
    ''' being queried.
    ''' </param>
    ''' <param name="cred">
    ''' A network credential containing the user ID, password and domain FQDN
    ''' that are used to bind to the Domain controller.
    ''' </param>
    ''' <param name="SortSameSiteGCsToTop">
    ''' Setting this to true will order GCs on the same local site listed
    ''' at the top of the list.
    ''' </param>
    ''' <param name="port">
    ''' The port to use when binding to the domain controller.
    ''' </param>
    ''' <param name="authtype">
    ''' The authentication type to use for the bind operation.
    ''' </param>
    ''' <param name="FailedGCs">
    ''' Keeps a list of GCs that failed to connect.
    ''' </param>
    Public Shared Function GetFirstGCInDomain(ByVal DomainControlerName As String, ByVal cred As NetworkCredential, ByVal SortSameSiteGCsToTop As Boolean, Optional ByVal port As Integer = 389, Optional ByVal authtype As AuthenticationTypes = AuthenticationTypes.Secure Or AuthenticationTypes.ServerBind, Optional ByRef FailedGCs As String = Nothing) As DirectoryEntry
        Dim usr As String = ""
        If cred.UserName.IndexOfAny("@\".ToCharArray) > 0 Then
            usr = cred.UserName
        ElseIf cred.Domain.IndexOf("\") > 0 Then
            usr = cred.Domain
        Else
            usr = cred.Domain & "\" & cred.UserName
        End If
        Dim rootDSE As New DirectoryEntry("LDAP://" & DomainControlerName & ":" & port & "/RootDSE", usr, cred.Password, authtype)
        Dim configContainerDN As String = Common.GetStringProp(rootDSE, "ConfigurationNamingContext", vbCr)
        Try
            rootDSE.Dispose()
            rootDSE = New DirectoryEntry("LDAP://" & DomainControlerName & ":" & port & "/" & configContainerDN, usr, cred.Password, authtype)
            Return GetFirstGCInDomain(rootDSE, SortSameSiteGCsToTop, FailedGCs)
        Finally
            rootDSE.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Gets the Global Catalogs registered in the forest.
    ''' </summary>
    ''' <param name="Entry">
    ''' A Directory entry that can be bound to an LDAP server
    ''' in the domain to query.
    ''' </param>
    ''' <returns>
    ''' An array describing all available GCs in the forest.
    ''' </returns>
    Public Shared Function GetAllGCs(ByVal Entry As DirectoryEntry) As DirectoryEntry()
        Dim gcs As New List(Of DirectoryEntry)
        ' Forest-wide: no registry overrides, domain check or site ordering apply here.
        Dim configContainer As DirectoryEntry = Common.GetConfigContainer(Entry, "")
        Using srch As New DirectorySearcher(configContainer, "(&(objectCategory=nTDSDSA)(options:1.2.840.113556.1.4.803:=1))")
            srch.SearchScope = SearchScope.Subtree
            Using res As SearchResultCollection = srch.FindAll()
                For Each r As SearchResult In res
                    Using rEntry As DirectoryEntry = r.GetDirectoryEntry
                        Using EntryParent As DirectoryEntry = rEntry.Parent
                            ' Insert(0) reverses the order in which the search returned the
                            ' GCs.
                            gcs.Insert(0, Common.CloneDirEntry(Entry, "GC://" & Common.GetStringProp(EntryParent, "dnsHostName", vbCr), ""))
                        End Using
                    End Using
                Next
            End Using
        End Using
        Return gcs.ToArray
    End Function
    ''' <summary>
    ''' Returns the full list of Domain controllers where objectclass is
    ''' nTDSDSA (Directory Service Agent) and objectclass nTDSDSARO (Read
    ''' Only DSA) are omitted, listing all modifiable DSAs on the server,
    ''' which is the same as the full list of Domain Controllers within
    ''' the Forest.
    ''' </summary>
    Public Shared Function GetAllDCsInForest(ByVal Entry As DirectoryEntry) As DirectoryEntry()
        Dim gcs As New List(Of DirectoryEntry)
        Dim configContainer As DirectoryEntry = Common.GetConfigContainer(Entry, "")
        Using srch As New DirectorySearcher(configContainer, "(&(objectCategory=nTDSDSA)(!objectClass=nTDSDSARO))")
            srch.SearchScope = SearchScope.Subtree
            Using res As SearchResultCollection = srch.FindAll()
                For Each r As SearchResult In res
                    Using rEntry As DirectoryEntry = r.GetDirectoryEntry
                        Using EntryParent As DirectoryEntry = rEntry.Parent
                            gcs.Insert(0, Common.CloneDirEntry(Entry, EntryParent.Path, ""))
                        End Using
                    End Using
                Next
            End Using
        End Using
        Return gcs.ToArray
    End Function
    ''' <summary>
    ''' Gets a list of all domain controllers in the entry passed to the Entry 
    ''' parameter's default naming context.
    ''' </summary>
    Public Shared Function GetAllDCsInDomain(ByVal SortSameSiteToTopOfList As Boolean, ByVal Entry As DirectoryEntry) As DirectoryEntry()
        Dim dcHash As New SortedDictionary(Of String, DirectoryEntry)(StringComparer.OrdinalIgnoreCase)
        Dim ServerRelSitePath As String = ""
        Dim domainDN As String = ""
        Dim rk As RegistryKey
        Dim OnlyUsePreferredDCs As Boolean = False
        Using rootdse As DirectoryEntry = Common.CloneDirEntry(Entry, "/RootDSE", "")
            Dim serverDN As String = Common.GetStringProp(rootdse, "dsServiceName", vbCr)
            domainDN = Common.GetStringProp(rootdse, "defaultNamingContext", vbCr)
            ' Uses the same per-domain subkey as GetGCsInDomain, but reads its own
            ' OnlyUsePreferredDCs switch.
            rk = rkLdap.CreateSubKey(domainDN, RegistryKeyPermissionCheck.ReadWriteSubTree)
            If rk.GetValue("OnlyUsePreferredDCs") Is Nothing Then
                rk.SetValue("OnlyUsePreferredDCs", 0)
            End If
            Dim PreferredCount As Integer = 0
            Dim h As String
            For Each h In rk.GetValueNames
                If rk.GetValue(h, "").ToString.StartsWith("preferred", StringComparison.OrdinalIgnoreCase) Then
                    PreferredCount += 1
                End If
            Next
            If PreferredCount > 0 Then
                OnlyUsePreferredDCs = CType(rk.GetValue("OnlyUsePreferredDCs", 0), Boolean)
            End If

            If SortSameSiteToTopOfList Then
                Dim serverDNqueue As New Queue(Of String)(Split(serverDN, ",cn=", -1, CompareMethod.Text))
                Dim seg As String = ""
                While Not serverDNqueue.Peek.Equals("sites", StringComparison.OrdinalIgnoreCase)
                    seg = serverDNqueue.Dequeue()
                End While
                ServerRelSitePath = "cn=" & seg & ",cn=" & String.Join(",cn=", serverDNqueue.ToArray)
            End If
        End Using

        Dim configcontainer As DirectoryEntry = Common.GetConfigContainer(Entry, "")

        Try
            Using src As DirectorySearcher = Common.CreateDirectorySearcher(False, configcontainer, SearchScope.Subtree, "(&(objectCategory=nTDSDSA)(!objectClass=nTDSDSARO))", New String() {})
                Using res As SearchResultCollection = src.FindAll()

                    For Each r As SearchResult In res
                        Using rEntry As DirectoryEntry = r.GetDirectoryEntry
                            Using EntryParent As DirectoryEntry = rEntry.Parent
                                Dim serverRef As String = Common.GetStringProp(EntryParent, "serverReference", vbCr)
                                'Skip any DSA objects under the SERVERS container that are in a different
                                'domain.  This can occur in OpenLDAP environments as well as special cases
                                'of a child domain in a different forest.
                                If serverRef.IndexOf(domainDN, StringComparison.OrdinalIgnoreCase) <> serverRef.IndexOf("dc=", StringComparison.OrdinalIgnoreCase) Then
                                    Continue For
                                End If
                                Dim dnshostName As String = Common.GetStringProp(EntryParent, "dnsHostName", vbCr)
                                Dim v As String = CType(rk.GetValue(dnshostName), String)
                                If v Is Nothing OrElse Not v.StartsWith("preferred", StringComparison.OrdinalIgnoreCase) Then
                                    If v Is Nothing Then rk.SetValue(dnshostName, "", RegistryValueKind.String)
                                    If OnlyUsePreferredDCs Then
                                        Continue For
                                    End If
                                    If SortSameSiteToTopOfList AndAlso r.Path.EndsWith(ServerRelSitePath, StringComparison.OrdinalIgnoreCase) Then
                                        dcHash.Add("samesite:" & dnshostName, Common.CloneDirEntry(Entry, EntryParent.Path, ""))
                                    Else
                                        dcHash.Add("unordered:" & dnshostName, Common.CloneDirEntry(Entry, EntryParent.Path, ""))
                                    End If
                                Else
                                    If v.StartsWith("preferred", StringComparison.OrdinalIgnoreCase) Then
                                        dcHash.Add(v & ":" & dnshostName, Common.CloneDirEntry(Entry, EntryParent.Path, ""))
                                    End If
                                End If
                            End Using
                        End Using
                    Next
                End Using
            End Using
        Finally
            rk.Close()
        End Try
        Dim results(dcHash.Count - 1) As DirectoryEntry
        dcHash.Values.CopyTo(results, 0)
        Return results
    End Function
    ''' <summary>
    ''' Gets the Global Catalogs registered in the forest.
    ''' </summary>
    ''' <param name="DomainControlerName">
    ''' The DNS name or IP address of a domain controller in the domain that is 
    ''' being queried.
    ''' </param>
    ''' <param name="cred">
    ''' A network credential containing the user ID, password and domain FQDN
    ''' that are used to bind to the Domain controller.
    ''' </param>
    ''' <param name="port">
    ''' The port to use when binding to the domain controller.
    ''' </param>
    ''' <param name="authtype">
    ''' The authentication type to use for the bind operation.
    ''' </param>
    Public Shared Function GetAllGCs(ByVal DomainControlerName As String, ByVal cred As NetworkCredential, Optional ByVal port As Integer = 389, Optional ByVal authtype As AuthenticationTypes = AuthenticationTypes.Secure Or AuthenticationTypes.ServerBind) As DirectoryEntry()
        Dim usr As String = ""
        If cred.UserName.IndexOfAny("@\".ToCharArray) > 0 Then
            usr = cred.UserName
        ElseIf cred.Domain.IndexOf("\") > 0 Then
            usr = cred.Domain
        Else
            usr = cred.Domain & "\" & cred.UserName
        End If
        Dim rootDSE As New DirectoryEntry("LDAP://" & DomainControlerName & ":" & port & "/RootDSE", usr, cred.Password, authtype)
        Dim configContainerDN As String = Common.GetStringProp(rootDSE, "ConfigurationNamingContext", vbCr)
        Try
            rootDSE.Close()
            rootDSE = New DirectoryEntry("LDAP://" & DomainControlerName & ":" & port & "/" & configContainerDN, usr, cred.Password, authtype)
            Return GetAllGCs(rootDSE)
        Finally
            rootDSE.Close()
        End Try
    End Function
    ''' <summary>
    ''' Gets the first GC from the list of Global Catalogs
    ''' registered in the forest.
    ''' </summary>
    ''' <param name="Entry">
    ''' A Directory entry that can be bound to an LDAP server
    ''' in the domain to query.
    ''' </param>
    ''' <param name="FailedGCs">
    ''' Keeps a list of GCs that failed to connect.
    ''' </param>
    Public Shared Function GetFirstGCInForest(ByVal Entry As DirectoryEntry, Optional ByRef FailedGCs As String = Nothing) As DirectoryEntry
        Dim gc As DirectoryEntry = Nothing
        Dim fgcs As New StringBuilder
        Try
            ' GCs are tried in reverse search order, with no preferred or same-site ordering.
            Dim gcList As DirectoryEntry() = GetAllGCs(Entry)
            For Each g In gcList
                Try
                    g.RefreshCache()
                    gc = g
                    Exit For
                Catch ex As Exception
                    If FailedGCs IsNot Nothing Then
                        fgcs.AppendLine("Failed to connect to the GC: " & g.Path + ex.Message)
                    End If
                End Try
                Try
                    ' Only failed entries are disposed; success leaves the loop first.
                    g.Dispose()
                Catch
                End Try
            Next
        Finally
            FailedGCs = fgcs.ToString()
        End Try
        Return gc
    End Function
    ''' <summary>
    ''' Gets the first GC from the list of Global Catalogs
    ''' registered in the forest.
    ''' </summary>
    ''' <param name="DomainControlerName">
    ''' The DNS name or IP address of a domain controller in the domain that is 
    ''' being queried.
    ''' </param>
    ''' <param name="cred">
    ''' A network credential containing the user ID, password and domain FQDN
    ''' that are used to bind to the Domain controller.
    ''' </param>
    ''' <param name="port">
    ''' The port to use when binding to the domain controller.
    ''' </param>
    ''' <param name="authtype">
    ''' The authentication type to use for the bind operation.
    ''' </param>
    ''' <param name="FailedGCs">
    ''' Keeps a list of GCs that failed to connect.
    ''' </param>
    Public Shared Function GetFirstGCInForest(ByVal DomainControlerName As String, ByVal cred As NetworkCredential, Optional ByVal port As Integer = 389, Optional ByVal authtype As AuthenticationTypes = AuthenticationTypes.Secure Or AuthenticationTypes.ServerBind, Optional ByRef FailedGCs As String = Nothing) As DirectoryEntry
        Dim usr As String = ""
        If cred.UserName.IndexOfAny("@\".ToCharArray) > 0 Then
            usr = cred.UserName
        ElseIf cred.Domain.IndexOf("\") > 0 Then
            usr = cred.Domain
        Else
            usr = cred.Domain & "\" & cred.UserName
        End If
        Dim rootDSE As New DirectoryEntry("LDAP://" & DomainControlerName & ":" & port & "/RootDSE", usr, cred.Password, authtype)
        Dim configContainerDN As String = Common.GetStringProp(rootDSE, "ConfigurationNamingContext", vbCr)
        Try
            rootDSE.Dispose()
            rootDSE = New DirectoryEntry("LDAP://" & DomainControlerName & ":" & port & "/" & configContainerDN, usr, cred.Password, authtype)
            Return GetFirstGCInForest(rootDSE, FailedGCs)
        Finally
            rootDSE.Dispose()
        End Try
    End Function

    Public Shared Function GetForest(Optional ByVal domainController As String = "", Optional ByVal domain As String = "", Optional ByVal userName As String = "", Optional ByVal password As String = "") As Forest
        Dim f As Forest = Nothing
        Dim dc As DirectoryContext = Nothing
        If domainController <> "" Then
            ' Credentials are used only when both userName and domain are given; otherwise the
            ' context binds as the current user.
            If userName = String.Empty OrElse domain = String.Empty Then
                dc = New DirectoryContext(DirectoryContextType.DirectoryServer, domainController)
            Else
                dc = New DirectoryContext(DirectoryContextType.DirectoryServer, domainController, domain & "\" & userName, password)
            End If
        Else
            ' Without a controller, the current user's forest is used and all credential
            ' arguments are ignored.
            dc = New DirectoryContext(DirectoryContextType.Forest)
        End If
        Try
            ' Any failure to locate or bind returns Nothing instead of throwing.
            f = Forest.GetForest(dc)
        Catch ex As Exception
        End Try

        Return f
    End Function

End Class
