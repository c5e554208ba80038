' Reads Exchange and Active Directory configuration through System.DirectoryServices and turns it
' into values the rest of the program uses: Outlook Anywhere host names with one authentication
' mode shared by all client access servers, MAPI/HTTP host counts, accepted domains, AD sites for
' IP addresses, and per-database system mailbox details. Several readers accept any DirectoryEntry
' and first move to the configuration or Exchange services container through Common. A second
' group writes to the directory: it probes containers for write access, creates user accounts, and
' creates or updates a template mailbox account. GetSystemMailboxAutoDisoverXml queries that
' template account through Autodiscover, creates it and retries once when the first request fails,
' and then rewrites the XML with the real system mailbox's values. Per-database lookups are cached
' for the process lifetime, and several failures are appended to UnhandledExceptions.txt beside
' the executable instead of being thrown.
Imports System.DirectoryServices
Imports System.DirectoryServices.ActiveDirectory
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Runtime.InteropServices
Imports System.Runtime.Serialization
Imports System.Text
Imports System.Text.RegularExpressions
Imports Microsoft.Win32

''' <summary>
''' Shared helpers that read Exchange configuration from Active Directory through
''' System.DirectoryServices. The only shared mutable state is the SystemMailboxDetailsCollection
''' cache and the EllerixSystemMailboxNameTemplate field.
''' </summary>
Public Class Utilities

#Region "Variables"
    ''' <summary>
    ''' Message formats for the already-exists cases in CreateAccount. Inside these interpolated
    ''' strings {{0}} produces a literal {0}, which String.Format later fills with the
    ''' sAMAccountName; CreateAccount picks this one when no name prefix matches.
    ''' </summary>
    Public Shared ReadOnly UserAlreadyExistInTarget As Object = $"'{{0}}' already exist in the target directory.{Environment.NewLine}"
    ''' <summary>
    ''' Chosen by CreateAccount when the sAMAccountName starts with 'DRU_'.
    ''' </summary>
    Public Shared ReadOnly UserAlreadyExistInTargetDryRun As Object = $"Dry Run user '{{0}}' already exist in the target directory. Please remove the target Dry Run object prior to creating a new one.{Environment.NewLine}"
    ''' <summary>
    ''' Chosen by CreateAccount when the sAMAccountName starts with 'PHU_'.
    ''' </summary>
    Public Shared ReadOnly UserAlreadyExistInTargetItraOrg As Object = $"ItraOrg PlaceHolder user '{{0}}' already exist in the target directory. Please remove the target placeholder object prior to creating a new one. Note: This should only be done if you understand the impact!{Environment.NewLine}"
    ''' <summary>
    ''' Used unchanged as the exception text when the server refuses to create or update an account;
    ''' it has no placeholder and is converted with CStr where thrown.
    ''' </summary>
    Public Shared ReadOnly ServerUnwillingToProcessRequest As Object = $"Application is unable to create the user at specified container due to some security restrictions{Environment.NewLine}Please select any other container and try again"
    ''' <summary>
    ''' In CreateEllerixSystemMailbox, {0} receives the version number (2010, 2013, 2016 or 2019).
    ''' The cn search filter there repeats the text before "SystemMailbox", so changing only this
    ''' template stops existing accounts from being found. The field is not ReadOnly.
    ''' </summary>
    Public Shared EllerixSystemMailboxNameTemplate As Object = "Ellerix{0}SystemMailbox[50726961-736f-6674-5379-7374656d4d42]"
#End Region

#Region "Utility/Support Methods"

    ''' <summary>
    ''' Walks CAS → cn=Protocols → cn=HTTP and reads the first msExchRpcHttpVirtualDirectory child,
    ''' returning its external host name and authentication flags through the ByRef parameters. It
    ''' returns True both for a configured name, reduced to its DNS host by Uri, and for an empty
    ''' one, which it reports as '' with mode 0. The caller counts those empty reports. A non-server
    ''' entry throws InvalidCastException, and any failure while reading is logged to
    ''' UnhandledExceptions.txt and gives False.
    ''' </summary>
    Public Shared Function GetExchangeExternalHostName(CAS As DirectoryEntry, ByRef ExternalHostname As String, ByRef AuthMode As OutlookAnywhereSettings.IISAuthenticationMode) As Boolean
        If Not CAS.SchemaClassName.Equals("msExchExchangeServer", StringComparison.OrdinalIgnoreCase) Then
            Throw New InvalidCastException("The DirectoryEntry passed in is not an Exchange Server object.")
        End If

        Dim ProtocolsDir As DirectoryEntry = CAS.Children.Find("cn=Protocols")
        If ProtocolsDir IsNot Nothing Then
            Using ProtocolsDir
                Dim HTTPProtocol As DirectoryEntry = ProtocolsDir.Children.Find("cn=HTTP")
                If HTTPProtocol IsNot Nothing Then
                    Using HTTPProtocol
                        ' SchemaFilter limits enumeration of the HTTP container to RPC over HTTP
                        ' virtual directories, so the loop below takes the first such directory
                        ' and ignores any others.
                        HTTPProtocol.Children.SchemaFilter.Add("msExchRpcHttpVirtualDirectory")
                        Dim RPCHTTPDir As DirectoryEntry = Nothing
                        For Each item As DirectoryEntry In HTTPProtocol.Children
                            RPCHTTPDir = item
                            Exit For
                        Next
                        If RPCHTTPDir IsNot Nothing Then
                            Try
                                Dim ExternalHostNameValue As String = Common.GetStringProp(RPCHTTPDir, "msExchExternalHostName", vbCr)
                                If Not String.IsNullOrEmpty(ExternalHostNameValue) Then
                                    ' New Uri accepts only an absolute URI. A value without a
                                    ' scheme throws here, lands in the catch and makes the method
                                    ' return False.
                                    ExternalHostname = New Uri(ExternalHostNameValue).DnsSafeHost
                                    AuthMode = Common.GetInt32Prop(RPCHTTPDir, "msExchInternalAuthenticationMethods", 2)
                                    Return True
                                Else
                                    ExternalHostname = ""
                                    ' Mode 0 is Unknown. The empty name still counts as a
                                    ' successful read, so the caller can count servers that have
                                    ' no external name.
                                    AuthMode = 0
                                    Return True
                                End If
                            Catch ex1 As Exception
                                File.AppendAllText($"{My.Application.Info.DirectoryPath}\UnhandledExceptions.txt", $"{Now:s}:: {Process.GetCurrentProcess.ProcessName} - Current Method: HelperClass.GetExchange2013InternalHostName{Environment.NewLine}{vbTab}{ex1.Message}{Environment.NewLine}{Replace(ex1.StackTrace, "Ellerix", "Application", Compare:=CompareMethod.Text)}{Environment.NewLine}{Environment.NewLine}")
                            End Try
                        Else
                            File.AppendAllText($"{My.Application.Info.DirectoryPath}\UnhandledExceptions.txt", $"{Now:s}:: {Process.GetCurrentProcess.ProcessName} - Current Method: HelperClass.GetExchange2013InternalHostName{Environment.NewLine}{vbTab}Unable to find the msExchRpcHttpVirtualDirectory object in the Server's protocols/HTTP container.{Environment.NewLine}{Environment.NewLine}")
                        End If
                    End Using
                    File.AppendAllText($"{My.Application.Info.DirectoryPath}\UnhandledExceptions.txt", $"{Now:s}:: {Process.GetCurrentProcess.ProcessName} - Current Method: HelperClass.GetExchange2013InternalHostName{Environment.NewLine}{vbTab}Unable to find the HTTP object in the Server's protocols container.{Environment.NewLine}{Environment.NewLine}")
                End If
            End Using
            File.AppendAllText($"{My.Application.Info.DirectoryPath}\UnhandledExceptions.txt", $"{Now:s}:: {Process.GetCurrentProcess.ProcessName} - Current Method: HelperClass.GetExchange2013InternalHostName{Environment.NewLine}{vbTab}Unable to find the Protocols object in the Server's container.{Environment.NewLine}{Environment.NewLine}")
        End If
        Return False
    End Function

    ''' <summary>
    ''' Counts MAPI virtual directories per external host name across every Exchange organization
    ''' container under cn=Microsoft Exchange,cn=Services. Keys compare case-insensitively, so
    ''' values that differ only in case share one count. Example: directories naming hostA, HOSTA
    ''' and hostB give {hostA: 2, hostB: 1}.
    ''' </summary>
    Public Shared Function GetMapiHttpUrlsExternal(config As DirectoryEntry) As Dictionary(Of String, Integer)
        Dim ConfigExchangeContainer As DirectoryEntry

        ' The leading '/' means only a path whose DN begins with this RDN matches, which is the
        ' Exchange services container itself. Entries further down have a comma at that point, so
        ' they go through Common.GetConfigContainer.
        If Regex.IsMatch(config.Path, "/cn=Microsoft Exchange,cn=Services", RegexOptions.IgnoreCase) Then
            ConfigExchangeContainer = config
        Else
            ConfigExchangeContainer = Common.GetConfigContainer(config, "cn=Microsoft Exchange,cn=Services")
        End If

        Dim ExchangeWithMapiHttpUrls As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
        For Each child As DirectoryEntry In ConfigExchangeContainer.Children
            ' Only children of class msExchOrganizationContainer are searched, each with a subtree
            ' search that loads just the host-name attribute.
            If child.SchemaClassName = "msExchOrganizationContainer" Then
                Using MapiVDirSearch As DirectorySearcher = Common.CreateDirectorySearcher(True, child, SearchScope.Subtree, "(objectClass=msExchMapiVirtualDirectory)", {"msExchExternalHostName"})
                    Using MapiVDirs As SearchResultCollection = MapiVDirSearch.FindAll
                        For Each vDir As SearchResult In MapiVDirs
                            ' The host name is read again for each access; the first read decides
                            ' between incrementing an existing count and seeding a new key with 1.
                            If ExchangeWithMapiHttpUrls.ContainsKey(Common.GetSRStringProp(vDir, "msExchExternalHostName", vbCr, False)) Then
                                ExchangeWithMapiHttpUrls(Common.GetSRStringProp(vDir, "msExchExternalHostName", vbCr, False)) += 1
                            Else
                                ExchangeWithMapiHttpUrls(Common.GetSRStringProp(vDir, "msExchExternalHostName", vbCr, False)) = 1
                            End If
                        Next
                    End Using
                End Using
            End If
        Next
        Return ExchangeWithMapiHttpUrls
    End Function

    ''' <summary>
    ''' Same counting as GetMapiHttpUrlsExternal, but keyed by msExchInternalHostName so internal
    ''' and external counts can be compared name by name.
    ''' </summary>
    Public Shared Function GetMapiHttpUrlsInternal(config As DirectoryEntry) As Dictionary(Of String, Integer)
        Dim ConfigExchangeContainer As DirectoryEntry

        If Regex.IsMatch(config.Path, "/cn=Microsoft Exchange,cn=Services", RegexOptions.IgnoreCase) Then
            ConfigExchangeContainer = config
        Else
            ConfigExchangeContainer = Common.GetConfigContainer(config, "cn=Microsoft Exchange,cn=Services")
        End If

        Dim ExchangeWithMapiHttpUrls As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
        For Each child As DirectoryEntry In ConfigExchangeContainer.Children
            If child.SchemaClassName = "msExchOrganizationContainer" Then
                Using MapiVDirSearch As DirectorySearcher = Common.CreateDirectorySearcher(True, child, SearchScope.Subtree, "(objectClass=msExchMapiVirtualDirectory)", {"msExchInternalHostName"})
                    Using MapiVDirs As SearchResultCollection = MapiVDirSearch.FindAll
                        For Each vDir As SearchResult In MapiVDirs
                            If ExchangeWithMapiHttpUrls.ContainsKey(Common.GetSRStringProp(vDir, "msExchInternalHostName", vbCr, False)) Then
                                ExchangeWithMapiHttpUrls(Common.GetSRStringProp(vDir, "msExchInternalHostName", vbCr, False)) += 1
                            Else
                                ExchangeWithMapiHttpUrls(Common.GetSRStringProp(vDir, "msExchInternalHostName", vbCr, False)) = 1
                            End If
                        Next
                    End Using
                End Using
            End If
        Next
        Return ExchangeWithMapiHttpUrls
    End Function

    ''' <summary>
    ''' Returns True as soon as any organization container has a non-zero msExchOrganizationFlags2.
    ''' When no container qualifies, execution reaches End Function and VB returns the Boolean
    ''' default, False.
    ''' </summary>
    Public Shared Function ExchangeSupportsMapiHttp(config As DirectoryEntry) As Boolean
        Dim ConfigExchangeContainer As DirectoryEntry
        If Regex.IsMatch(config.Path, "/cn=Microsoft Exchange,cn=Services", RegexOptions.IgnoreCase) Then
            ConfigExchangeContainer = config
        Else
            ConfigExchangeContainer = Common.GetConfigContainer(config, "cn=Microsoft Exchange,cn=Services")
        End If

        For Each child As DirectoryEntry In ConfigExchangeContainer.Children
            If child.SchemaClassName = "msExchOrganizationContainer" Then
                Dim MapiConfiguration As Integer = Common.GetInt32Prop(child, "msExchOrganizationFlags2")
                ' &HFFFFFFFF is the Integer literal -1 in VB, so the mask keeps every bit. For
                ' example, flags 0 fail the test for that container and flags 16 pass it.
                If (MapiConfiguration And &HFFFFFFFF) <> 0 Then
                    Return True
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' Internal counterpart of GetExchangeExternalHostName, reading the same first RPC over HTTP
    ''' virtual directory. The stored value goes straight into New Uri with no empty-name branch, so
    ''' an empty or non-absolute value throws, is logged and yields False. On success
    ''' InternalHostname holds only the DNS host part of the stored URL.
    ''' </summary>
    Public Shared Function GetExchange2013InternalHostName(CAS As DirectoryEntry, ByRef InternalHostname As String, ByRef AuthMode As OutlookAnywhereSettings.IISAuthenticationMode) As Boolean
        If Not CAS.SchemaClassName.Equals("msExchExchangeServer", StringComparison.OrdinalIgnoreCase) Then
            Throw New InvalidCastException("The DirectoryEntry passed in is not an Exchange Server object.")
        End If

        Dim ProtocolsDir As DirectoryEntry = CAS.Children.Find("cn=Protocols")
        If ProtocolsDir IsNot Nothing Then
            Using ProtocolsDir
                Dim HTTPProtocol As DirectoryEntry = ProtocolsDir.Children.Find("cn=HTTP")
                If HTTPProtocol IsNot Nothing Then
                    Using HTTPProtocol
                        HTTPProtocol.Children.SchemaFilter.Add("msExchRpcHttpVirtualDirectory")
                        Dim RPCHTTPDir As DirectoryEntry = Nothing
                        For Each item As DirectoryEntry In HTTPProtocol.Children
                            RPCHTTPDir = item
                            Exit For
                        Next
                        If RPCHTTPDir IsNot Nothing Then
                            Try
                                InternalHostname = New Uri(Common.GetStringProp(RPCHTTPDir, "msExchInternalHostName", vbCr)).DnsSafeHost
                                AuthMode = Common.GetInt32Prop(RPCHTTPDir, "msExchInternalAuthenticationMethods", 2)
                                Return True
                            Catch ex1 As Exception
                                File.AppendAllText($"{My.Application.Info.DirectoryPath}\UnhandledExceptions.txt", $"{Now:s}:: {Process.GetCurrentProcess.ProcessName} - Current Method: HelperClass.GetExchange2013InternalHostName{Environment.NewLine}{vbTab}{ex1.Message}{Environment.NewLine}{Replace(ex1.StackTrace, "Ellerix", "Application", Compare:=CompareMethod.Text)}{Environment.NewLine}{Environment.NewLine}")
                            End Try
                        Else
                            File.AppendAllText($"{My.Application.Info.DirectoryPath}\UnhandledExceptions.txt", $"{Now:s}:: {Process.GetCurrentProcess.ProcessName} - Current Method: HelperClass.GetExchange2013InternalHostName{Environment.NewLine}{vbTab}Unable to find the msExchRpcHttpVirtualDirectory object in the Server's protocols/HTTP container.{Environment.NewLine}{Environment.NewLine}")
                        End If
                    End Using
                    File.AppendAllText($"{My.Application.Info.DirectoryPath}\UnhandledExceptions.txt", $"{Now:s}:: {Process.GetCurrentProcess.ProcessName} - Current Method: HelperClass.GetExchange2013InternalHostName{Environment.NewLine}{vbTab}Unable to find the HTTP object in the Server's protocols container.{Environment.NewLine}{Environment.NewLine}")
                End If
            End Using
            File.AppendAllText($"{My.Application.Info.DirectoryPath}\UnhandledExceptions.txt", $"{Now:s}:: {Process.GetCurrentProcess.ProcessName} - Current Method: HelperClass.GetExchange2013InternalHostName{Environment.NewLine}{vbTab}Unable to find the Protocols object in the Server's container.{Environment.NewLine}{Environment.NewLine}")
        End If
        Return False
    End Function

    ''' <summary>
    ''' Builds one Outlook Anywhere profile from all client access servers of the given version.
    ''' Exactly one distinct external host name is required, and the first of Negotiate, Ntlm or
    ''' Basic that every server supports is chosen. Servers whose lookup returns False are left out
    ''' entirely; each of the others adds its name and its flags. The principal name comes from the
    ''' EXPR Autodiscover config object. An ExchangeVersion outside the three cases leaves the
    ''' server list empty, which ends in KeyNotFoundException.
    ''' </summary>
    Public Shared Function GetExchangeExternalOutlookAnywhereSettings(config As DirectoryEntry, ExchangeVersion As ModernExchangeVersions) As OutlookAnywhereSettings

        ' Any starting entry is replaced by the configuration container. The CAS lookups and the
        ' provider search both run from that root.
        If Not config.SchemaClassName.Equals("configuration", StringComparison.OrdinalIgnoreCase) Then
            config = Common.GetConfigContainer(config, "")
        End If

        Dim ExchangeHostNames As New Dictionary(Of String, Byte)(StringComparer.OrdinalIgnoreCase)
        Dim ExternalHostNameNullCount As Integer = 0
        Dim AuthModes As New List(Of OutlookAnywhereSettings.IISAuthenticationMode)
        Dim CASServers() As DirectoryEntry = {}
        Select Case ExchangeVersion
            Case ModernExchangeVersions.Ex2013
                CASServers = Common.Get2013CASServersForSite(config, "*")
            Case ModernExchangeVersions.Ex2016
                CASServers = Common.Get2016CASServersForSite(config, "*")
            Case ModernExchangeVersions.Ex2019
                CASServers = Common.Get2019CASServersForSite(config, "*")
        End Select
        For Each CAS As DirectoryEntry In CASServers
            ' Using disposes each server entry once its name and flags have been read.
            Using CAS
                Dim ExternalHostName As String = ""
                Dim AuthMode As OutlookAnywhereSettings.IISAuthenticationMode = OutlookAnywhereSettings.IISAuthenticationMode.Unknown
                If GetExchangeExternalHostName(CAS, ExternalHostName, AuthMode) Then
                    ' The dictionary works as a case-insensitive set; only its keys are read
                    ' later.
                    ExchangeHostNames(ExternalHostName) = 0
                    If String.IsNullOrEmpty(ExternalHostName) Then
                        ExternalHostNameNullCount += 1
                    End If
                    AuthModes.Add(AuthMode)
                End If
            End Using
        Next

        ' The checks run in order: no names, several names, then empty names. Example: servers
        ' reporting hostA, HOSTA and '' give two keys, hostA and '', so MultipleNamesException is
        ' thrown with NullNameCount 1. A single server reporting '' gives key count 1 equal to
        ' empty count 1, so MissingFieldException is thrown.
        If ExchangeHostNames.Count = 0 Then
            Throw New KeyNotFoundException("Could not find ANY CASs with an Outlook Anywhere External Host Name configured.")
        End If
        If ExchangeHostNames.Count > 1 Then
            Throw New OutlookAnywhereSettings.MultipleNamesException(New List(Of String)(ExchangeHostNames.Keys).ToArray(), ExternalHostNameNullCount)
        End If
        If ExchangeHostNames.Count = ExternalHostNameNullCount Then
            Throw New MissingFieldException("External Host Name values on all CASs are null.  If clients are expected to connect from outside of the environment, the InternalHostname value must also be resolvable in the Public DNS.")
        End If

        Dim CommonAuthMode As OutlookAnywhereSettings.IISAuthenticationMode
        ' Only Negotiate, Ntlm and Basic are tried, in that order. If none is set on every CAS,
        ' CommonAuthMode keeps its default 0 (Unknown) and the check below throws.
        Dim OrderedAuthModes() As OutlookAnywhereSettings.IISAuthenticationMode = {OutlookAnywhereSettings.IISAuthenticationMode.Negotiate, OutlookAnywhereSettings.IISAuthenticationMode.Ntlm, OutlookAnywhereSettings.IISAuthenticationMode.Basic}
        ' A mode is accepted only if every collected flag value contains its bit. Example: one
        ' server reports 3 (Basic|Ntlm) and another 8194 (Ntlm|Negotiate). Negotiate fails because
        ' 3 And 8192 = 0, and Ntlm passes because 3 And 2 = 2 and 8194 And 2 = 2, so Ntlm is
        ' chosen.
        For Each am As OutlookAnywhereSettings.IISAuthenticationMode In OrderedAuthModes
            Dim ExchAuth As Boolean = True
            For Each authitem As OutlookAnywhereSettings.IISAuthenticationMode In AuthModes
                If (authitem And am) <> am Then
                    ExchAuth = False
                    Exit For
                End If
            Next
            If ExchAuth Then
                CommonAuthMode = am
                Exit For
            End If
        Next

        If CommonAuthMode = OutlookAnywhereSettings.IISAuthenticationMode.Unknown Then
            Throw New InvalidOperationException("Unable to find a common Outlook Anywhere Authentication type across all CASs.")
        End If

        Dim ReturnSettings As New OutlookAnywhereSettings
        ' Enum.ToString stores the member name, for example 'Ntlm', not the number.
        ReturnSettings.AuthenticationType = CommonAuthMode.ToString
        ' After the checks above exactly one key remains, so item 0 is the single host name.
        ReturnSettings.ProxyServer = New List(Of String)(ExchangeHostNames.Keys).Item(0)
        ' The external profile takes its certificate principal name from the EXPR provider object;
        ' the internal variant reads EXCH instead.
        ReturnSettings.PrincipalName = GetOutlookProviderMSSTD(OutlookProviders.EXPR, config)
        Return ReturnSettings
    End Function

    ''' <summary>
    ''' Internal-name counterpart of GetExchangeExternalOutlookAnywhereSettings, with the same
    ''' rules: exactly one name and one mode shared by every server. It uses
    ''' GetExchange2013InternalHostName for every version and the EXCH provider for the principal
    ''' name. It differs in how candidate modes are ordered and how the chosen mode is written as
    ''' text.
    ''' </summary>
    Public Shared Function GetExchangeInternalOutlookAnywhereSettings(config As DirectoryEntry, ExchangeVersion As ModernExchangeVersions) As OutlookAnywhereSettings

        If Not config.SchemaClassName.Equals("configuration", StringComparison.OrdinalIgnoreCase) Then
            config = Common.GetConfigContainer(config, "")
        End If

        Dim ExchangeHostNames As New Dictionary(Of String, Byte)(StringComparer.OrdinalIgnoreCase)
        Dim AuthModes As New List(Of OutlookAnywhereSettings.IISAuthenticationMode)
        Dim InternalHostNameNullCount As Integer = 0

        Dim CASServers() As DirectoryEntry = {}
        Select Case ExchangeVersion
            Case ModernExchangeVersions.Ex2013
                CASServers = Common.Get2013CASServersForSite(config, "*")
            Case ModernExchangeVersions.Ex2016
                CASServers = Common.Get2016CASServersForSite(config, "*")
            Case ModernExchangeVersions.Ex2019
                CASServers = Common.Get2019CASServersForSite(config, "*")
        End Select

        For Each CAS As DirectoryEntry In CASServers
            Using CAS
                Dim InternalHostName As String = ""
                Dim AuthMode As OutlookAnywhereSettings.IISAuthenticationMode = OutlookAnywhereSettings.IISAuthenticationMode.Unknown
                If GetExchange2013InternalHostName(CAS, InternalHostName, AuthMode) Then
                    If String.IsNullOrEmpty(InternalHostName) Then
                        InternalHostNameNullCount += 1
                    End If
                    ExchangeHostNames(InternalHostName) = 0
                    AuthModes.Add(AuthMode)
                End If
            End Using
        Next

        If ExchangeHostNames.Count = 0 Then
            Throw New KeyNotFoundException("Could not find ANY CASs with an Outlook Anywhere Internal Host Name configured.")
        End If
        If ExchangeHostNames.Count > 1 Then
            Throw New OutlookAnywhereSettings.MultipleNamesException(New List(Of String)(ExchangeHostNames.Keys).ToArray(), InternalHostNameNullCount)
        End If
        If ExchangeHostNames.Count = InternalHostNameNullCount Then
            Throw New MissingFieldException("All CAS role servers have a null value configured for 'InternalHostname'.")
        End If

        ' The candidates are all enum values sorted and then reversed: Negotiate (8192), Ntlm (2),
        ' Basic (1), Unknown (0). Unknown comes last and always passes, because x And 0 equals 0.
        ' When no stronger mode is shared, CommonAuthMode therefore stays Unknown and the check
        ' below rejects it.
        Dim OrderedAuthModes() As OutlookAnywhereSettings.IISAuthenticationMode = CType([Enum].GetValues(GetType(OutlookAnywhereSettings.IISAuthenticationMode)), OutlookAnywhereSettings.IISAuthenticationMode())
        Array.Sort(OrderedAuthModes)
        Array.Reverse(OrderedAuthModes)
        Dim CommonAuthMode As OutlookAnywhereSettings.IISAuthenticationMode
        For Each am As OutlookAnywhereSettings.IISAuthenticationMode In OrderedAuthModes
            Dim ExchAuth As Boolean = True
            For Each authitem As OutlookAnywhereSettings.IISAuthenticationMode In AuthModes
                If (authitem And am) <> am Then
                    ExchAuth = False
                    Exit For
                End If
            Next
            If ExchAuth Then
                CommonAuthMode = am
                Exit For
            End If
        Next

        If CommonAuthMode = OutlookAnywhereSettings.IISAuthenticationMode.Unknown Then
            Throw New InvalidOperationException("Unable to find a common Outlook Anywhere Authentication type across all 2013 CASs.")
        End If

        Dim ReturnSettings As New OutlookAnywhereSettings
        ' CStr on an enum yields the numeric text, for example '2' for Ntlm. The external variant
        ' stores the member name instead.
        ReturnSettings.AuthenticationType = CStr(CommonAuthMode)
        ReturnSettings.ProxyServer = New List(Of String)(ExchangeHostNames.Keys).Item(0)
        ReturnSettings.PrincipalName = GetOutlookProviderMSSTD(OutlookProviders.EXCH, config)
        Return ReturnSettings
    End Function


    ''' <summary>
    ''' Searches the whole configuration partition for the Autodiscover config object whose cn
    ''' equals the provider member name, which ToString gives as 'EXCH', 'EXPR' or 'WEB'. It returns
    ''' that object's msExchAutoDiscoverCertPrincipalName. Only the first match is used, and '' is
    ''' returned when none exists.
    ''' </summary>
    Public Shared Function GetOutlookProviderMSSTD(ProviderName As OutlookProviders, config As DirectoryEntry) As String
        If Not config.SchemaClassName.Equals("configuration", StringComparison.OrdinalIgnoreCase) Then
            config = Common.GetConfigContainer(config, "")
        End If

        Using SearchBase As DirectorySearcher = Common.CreateDirectorySearcher(True, config, SearchScope.Subtree, $"(&(cn={ProviderName.ToString})(objectcategory=msExchAutoDiscoverConfig))", {"msExchAutoDiscoverCertPrincipalName"})
            Dim CommonNameSR As SearchResult = SearchBase.FindOne
            If CommonNameSR IsNot Nothing Then
                Return Common.GetSRStringProp(CommonNameSR, "msExchAutoDiscoverCertPrincipalName", vbCr, False)
            End If
        End Using

        Return ""
    End Function


    ''' <summary>
    ''' Return the accepted domains configured in Exchange server
    ''' </summary>
    ''' <param name="dirObj">Any AD object within the organization to use as a starting point for determining the org name</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function AcceptedDomains(dirObj As DirectoryEntry) As String()
        ' Every msExchAcceptedDomain object in the configuration partition is returned, and the
        ' letter case of each name carries one flag bit.
        Using ConfigurationNC As DirectoryEntry = Common.GetConfigContainer(dirObj, "")
            Using dsSearch As DirectorySearcher = Common.CreateDirectorySearcher(True, ConfigurationNC, SearchScope.Subtree, "(&(objectCategory=msExchAcceptedDomain))", {"msExchAcceptedDomainName", "msExchAcceptedDomainFlags"})
                Using srCollWithNameAndFlags As SearchResultCollection = dsSearch.FindAll
                    Dim ReturnList As New List(Of String)

                    For Each SR As SearchResult In srCollWithNameAndFlags
                        Dim domFlags As Integer = Common.GetSRInt32Prop(SR, "msExchAcceptedDomainFlags", True)
                        Dim domName As String = Common.GetSRStringProp(SR, "msExchAcceptedDomainName", vbCr, False)

                        ' Bit value 4 of msExchAcceptedDomainFlags selects upper case, otherwise
                        ' lower case. For example, flags 5 (4 + 1) give 'CORP.TEST' and flags 1
                        ' give 'corp.test', so the bit stays visible in the returned string.
                        If (domFlags And 4) = 4 Then
                            ReturnList.Add(domName.ToUpper)
                        Else
                            ReturnList.Add(domName.ToLower)
                        End If
                    Next

                    Return ReturnList.ToArray
                End Using
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Resolves the host name through DNS and returns the site of the first address the DC can
    ''' place in a site. Addresses whose lookup gives Nothing or '' are skipped, and '' is returned
    ''' when none succeed. DNS failures propagate from Dns.GetHostAddresses.
    ''' </summary>
    Public Shared Function GetADSite(DCFQDN As String, hostName As String) As String
        For Each IPAddress As IPAddress In Dns.GetHostAddresses(hostName)
            Dim siteName As String = GetADSite(DCFQDN, IPAddress)
            If Not String.IsNullOrEmpty(siteName) Then
                Return siteName
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Asks the named DC which AD site an IPv4 address belongs to, using DsAddressToSiteNames.
    ''' WSAStringToAddress parses the text address into a 16-byte SockAddr, which is copied into
    ''' unmanaged memory and referenced by a single SOCKET_ADDRESS entry. Returns '' when Winsock
    ''' does not start and Nothing when any step throws.
    ''' </summary>
    Public Shared Function GetADSite(DCFQDN As String, IP As IPAddress) As String
        Dim RetVal As Int32
        Dim SockAddr As New SockAddr
        Dim Sockets(0) As SOCKET_ADDRESS
        Dim WinsockData As New WSADATA
        Dim pSiteNames As New IntPtr
        Dim Pointer As IntPtr
        Dim SiteNames As String = ""

        Try
            ' WSAStartup must return 0 before WSAStringToAddress is called. Cleanup follows
            ' straight after the parse, so only the conversion runs inside the Winsock session.
            If WSAStartup(513, WinsockData) = 0 Then
                ' InterNetwork parses the text as IPv4, which matches the 4-byte address field of
                ' SockAddr.
                RetVal = WSAStringToAddress(IP.ToString, AddressFamily.InterNetwork, IntPtr.Zero, SockAddr,
                    Marshal.SizeOf(SockAddr))
                WSACleanup()
                Pointer = Marshal.AllocHGlobal(Marshal.SizeOf(SockAddr))
                Marshal.StructureToPtr(SockAddr, Pointer, True)
                Sockets(0).lpSockaddr = Pointer
                Sockets(0).iSockaddrLength = Marshal.SizeOf(SockAddr)
                ' EntryCount 1 matches the one-element Sockets array. On return pSiteNames points
                ' to an array of string pointers allocated by the API, one per address.
                RetVal = DsAddressToSiteNames(DCFQDN, 1, Sockets, pSiteNames)
                ' Offset 0 reads the pointer for the only address. A null entry gives Nothing from
                ' PtrToStringAuto, which the host-name overload treats as no site.
                Dim ptr As IntPtr = Marshal.ReadIntPtr(pSiteNames, 0)
                SiteNames = Marshal.PtrToStringAuto(ptr)
                ' The array returned by DsAddressToSiteNames is released with NetApiBufferFree,
                ' the deallocator for that API's buffers.
                NetApiBufferFree(pSiteNames)
            End If
            Return SiteNames
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the gatewayProxy values of the recipient policy whose msExchPolicyOrder is
    ''' 2147483647 (Int32.MaxValue). The multi-valued attribute is read as one string with vbCr as
    ''' the separator argument and then split back on vbCr. When no such policy exists the result is
    ''' an empty array.
    ''' </summary>
    Public Shared Function DefaultAddressPolicyNamespaces(dirObjInConfigContainer As DirectoryEntry) As String()
        Using ConfigurationNC As DirectoryEntry = Common.GetConfigContainer(dirObjInConfigContainer, "")
            Using dsSearch As DirectorySearcher = Common.CreateDirectorySearcher(True, ConfigurationNC, SearchScope.Subtree, "(&(objectCategory=msExchRecipientPolicy)(gatewayProxy=*)(msExchPolicyOrder=2147483647))", {"gatewayProxy"})
                Dim defRPSR As SearchResult = dsSearch.FindOne
                If defRPSR IsNot Nothing Then
                    Return Common.GetSRStringProp(defRPSR, "gatewayProxy", vbCr, False).Split(CChar(vbCr))
                Else
                    Return {}
                End If
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Per-process cache of SystemMailboxDetailsFromDatabase results, keyed by database DN and
    ''' compared case-insensitively. Entries are only ever added and never refreshed. Only
    ''' successful results are stored, so a failed lookup is attempted again on the next call.
    ''' </summary>
    Private Shared SystemMailboxDetailsCollection As New Dictionary(Of String, SystemMailboxDetails)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>
    ''' Returns a package with system mailbox server and EWS information
    ''' </summary>
    ''' <param name="HomeMDB">The MDB to align the system mailbox to.</param>
    Public Shared Function SystemMailboxDetailsFromDatabase(HomeMDB As DirectoryEntry, IsOffice365 As Boolean) As SystemMailboxDetails
        ' The database DN is read from the directory each time it is needed, including for this
        ' check, the lookup and the final Add.
        If SystemMailboxDetailsCollection.ContainsKey(Common.GetStringProp(HomeMDB, "distinguishedName", vbCr)) Then
            Return SystemMailboxDetailsCollection(Common.GetStringProp(HomeMDB, "distinguishedName", vbCr))
        End If
        Try
            Dim ReturnObject As New SystemMailboxDetails

            Dim SysMBXGuid As String
            Try
                ' objectGuid's 16 bytes become the hyphenated GUID text, which the search filter
                ' below wraps in braces.
                SysMBXGuid = New Guid(Common.GetBinaryProp(HomeMDB, "objectGuid", True)).ToString
            Catch ex1 As Exception
                Throw New Exception($"Could not properly read the Active Directory GUID property 'objectGuid' on the MDB object {Common.GetStringProp(HomeMDB, "distinguishedName", vbCr)}. Make sure the object is valid and that you have rights to read attributes from it.", ex1)
            End Try

            Dim CfgCont As DirectoryEntry = Common.GetConfigContainer(HomeMDB, "")
            Dim DRE As DirectoryEntry = Common.GetDefaultRootEntry(CfgCont)

            ' Every GC in the domain is searched in turn, stopping early only when one returns
            ' exactly one system mailbox.
            Dim GCs As DirectoryEntry() = ActiveDirectory.GetGCsInDomain(True, CfgCont)
            Dim SystemMailboxSR As SearchResult = Nothing

            ' When IsOffice365 is set the GC search is skipped. The mailbox GUID then stays
            ' Guid.Empty and the legacy DN stays Nothing; only the server and site fields are
            ' filled.
            If Not IsOffice365 Then

                For Each gc As DirectoryEntry In GCs
                    Try
                        ' Doubled braces produce literal ones, so the filter is
                        ' (&(cn=*SystemMailbox{<database guid>})). Any cn ending in that text
                        ' matches, whatever comes before 'SystemMailbox'.
                        Using SysMBXSearch As DirectorySearcher = Common.CreateDirectorySearcher(True, gc, SearchScope.Subtree, $"(&(cn=*SystemMailbox{{{SysMBXGuid}}}))", {"cn", "distinguishedName", "legacyExchangeDN", "networkAddress", "msExchMailboxGuid"})
                            Dim SysMbxResults As SearchResultCollection = SysMBXSearch.FindAll
                            If SysMbxResults IsNot Nothing Then
                                If SysMbxResults.Count = 1 Then
                                    SystemMailboxSR = SysMbxResults.Item(0)
                                    If SystemMailboxSR IsNot Nothing Then
                                        Exit For
                                    End If
                                ElseIf SysMbxResults.Count > 1 Then
                                    ' With several hits, a cn starting with the first loop's
                                    ' literal prefix wins over a plain 'SystemMailbox' cn. The
                                    ' loops never exit early, so the last matching result in each
                                    ' pass is kept. The GC loop also continues on this path, so a
                                    ' later GC's results can replace the choice.
                                    For Each SR As SearchResult In SysMbxResults.OfType(Of SearchResult)
                                        If Common.GetSRStringProp(SR, "cn", vbCr, False).StartsWith("EllerixSystemMailbox") Then
                                            SystemMailboxSR = SR
                                        End If
                                    Next

                                    If SystemMailboxSR Is Nothing Then
                                        For Each SR As SearchResult In SysMbxResults.OfType(Of SearchResult)
                                            If Common.GetSRStringProp(SR, "cn", vbCr, False).StartsWith("SystemMailbox") Then
                                                SystemMailboxSR = SR
                                            End If
                                        Next
                                    End If

                                    If SystemMailboxSR Is Nothing Then
                                        ' Several hits where no cn has either prefix stop the
                                        ' lookup for this database.
                                        Throw New Exception($"The mailbox database {HomeMDB.Name} has more than one matching System Mailbox. A single valid system mailbox is required and must be present. See http://support.microsoft.com/kb/316622 for information on correcting this issue.")
                                    End If
                                End If
                            End If
                        End Using
                    Catch ex As Exception
                        ' Only the exception above, recognised by its message prefix, escapes the
                        ' GC loop. Any other error, such as a GC that cannot be reached, is
                        ' ignored and the next GC is tried.
                        If ex.Message.StartsWith("The mailbox database ") Then
                            Throw
                        End If
                    End Try
                Next

                ' If no GC produced a result the lookup fails. The outer catch turns this failure
                ' into a details object with Lasterror set.
                If SystemMailboxSR Is Nothing Then
                    Throw New InvalidOperationException($"The mailbox database {HomeMDB.Name} does not have a matching System Mailbox. A system mailbox is required and must be present. See http://support.microsoft.com/kb/316622 for information on correcting this issue.")
                End If

                ReturnObject._systemMailboxLegDn = Common.GetSRStringProp(SystemMailboxSR, "legacyExchangeDN", vbCr, False)

                Try
                    ReturnObject._systemMailboxGuid = New Guid(Common.GetSRBinaryProp(SystemMailboxSR, "msExchMailboxGuid", 0, True))
                Catch ex2 As Exception
                    Throw New Exception($"Could not properly read the Active Directory GUID property 'msExchMailboxGuid' on the System Mailbox object {Common.GetSRStringProp(SystemMailboxSR, "distinguishedName", vbCr, False)}. Make sure the object is valid and that you have rights to read attributes from it.", ex2)
                End Try
            End If

            ' The database's msExchOwningServer DN is opened through Common.CloneDirEntry. The
            ' server's serialNumber then decides how the site and server list are filled.
            Dim CASObjOfMDB As DirectoryEntry = Common.CloneDirEntry(HomeMDB, Common.GetStringProp(HomeMDB, "msExchOwningServer", vbCr), "")
            ReturnObject._systemMailboxServer = CASObjOfMDB
            ReturnObject._systemMailboxServerLegDN = Common.GetStringProp(CASObjOfMDB, "legacyExchangeDN", vbCr)
            ReturnObject._systemMailboxServerDistinguishedName = Common.GetStringProp(CASObjOfMDB, "distinguishedName", vbCr)
            ReturnObject._systemMailboxDatabaseDistinguishedName = Common.GetStringProp(HomeMDB, "distinguishedName", vbCr)

            ' Version tests look for 'ersion' so that both 'Version' and 'version' match. 'ersion
            ' 8' stores only the site, and 'ersion 14' also lists the site's 2010 CAS FQDNs.
            ' 'ersion 15' selects the 2019, 2016 or 2013 lookup by minor version. Any other serial
            ' gives just the owning server's own FQDN.
            If Common.GetStringProp(CASObjOfMDB, "SerialNumber", vbCr).Contains("ersion 8") Then
                Dim AdSite As String = Common.GetStringProp(CASObjOfMDB, "msExchServerSite", vbCr)
                If Not String.IsNullOrEmpty(AdSite) Then
                    ReturnObject._systemMailboxServerSite = AdSite
                End If

            ElseIf Common.GetStringProp(CASObjOfMDB, "SerialNumber", vbCr).Contains("ersion 14") Then
                Dim AdSite As String = Common.GetStringProp(CASObjOfMDB, "msExchServerSite", vbCr)
                If Not String.IsNullOrEmpty(AdSite) Then
                    ReturnObject._systemMailboxServerSite = AdSite
                    Dim CAS As DirectoryEntry() = Common.Get2010CASServersForSite(CfgCont, AdSite)
                    Dim CASList As New List(Of String)
                    For Each Obj As DirectoryEntry In CAS
                        CASList.Add(Common.GetFQDNFromNetworkAddress(Obj.Properties("networkAddress")))
                    Next
                    ReturnObject._systemMailboxServers = CASList.ToArray
                End If

            ElseIf Common.GetStringProp(CASObjOfMDB, "SerialNumber", vbCr).Contains("ersion 15") Then
                Dim AdSite As String = Common.GetStringProp(CASObjOfMDB, "msExchServerSite", vbCr)
                If Not String.IsNullOrEmpty(AdSite) Then
                    ReturnObject._systemMailboxServerSite = AdSite
                    Dim CAS As DirectoryEntry() = Nothing
                    ' 15.2 and 15.1 are tested before falling back to 2013, so a serial containing
                    ' 'Version 15.1' uses the 2016 lookup.
                    If Common.GetStringProp(CASObjOfMDB, "SerialNumber", vbCr).Contains("ersion 15.2") Then
                        CAS = Common.Get2019CASServersForSite(CfgCont, AdSite)
                    ElseIf Common.GetStringProp(CASObjOfMDB, "SerialNumber", vbCr).Contains("ersion 15.1") Then
                        CAS = Common.Get2016CASServersForSite(CfgCont, AdSite)
                    Else
                        CAS = Common.Get2013CASServersForSite(CfgCont, AdSite)
                    End If


                    Dim CASList As New List(Of String)
                    For Each Obj As DirectoryEntry In CAS
                        CASList.Add(Common.GetFQDNFromNetworkAddress(Obj.Properties("networkAddress")))
                    Next
                    ReturnObject._systemMailboxServers = CASList.ToArray
                End If
            Else
                ReturnObject._systemMailboxServers = {Common.GetFQDNFromNetworkAddress(CASObjOfMDB.Properties("networkAddress"))}
            End If
            ' The entry is stored only after every field is filled, so cached values are always
            ' completed lookups.
            SystemMailboxDetailsCollection.Add(Common.GetStringProp(HomeMDB, "distinguishedName", vbCr), ReturnObject)
            Return ReturnObject
        Catch ex As Exception
            ' Any failure is logged with the process name and stack trace and then returned inside
            ' a new details object instead of being thrown. Callers must check HadError.
            File.AppendAllText($"{My.Application.Info.DirectoryPath}\UnhandledExceptions.txt", $"{Now:s}:: {Process.GetCurrentProcess.ProcessName} - {ex.Message}{Environment.NewLine}{Replace(ex.StackTrace, "Ellerix", "Application", Compare:=CompareMethod.Text)}{Environment.NewLine}{Environment.NewLine}")
            Return New SystemMailboxDetails With {._Lasterror = ex}
        End Try
    End Function

    ''' <summary>
    ''' Extracts the trailing 'ou=&lt;site&gt;,o=&lt;org&gt;' pair of a DN, lower-cased and trimmed;
    ''' [ -ÿ] accepts characters U+0020 to U+00FF. Example: 'cn=Srv1,ou=Site1,o=Org1' gives
    ''' 'ou=site1,o=org1'. A DN that does not end with o=&lt;org&gt; gives ''.
    ''' </summary>
    Public Shared Function GetSiteDn(dn As String) As String
        Dim SitePattern As String = "ou=(?<Site>[ -ÿ]+?),o=(?<org>[ -ÿ]+)$"
        Dim RO As RegexOptions = RegexOptions.IgnoreCase Or RegexOptions.Singleline
        Dim ReturnString As New StringBuilder
        Dim RXMatch As Match = Regex.Match(dn, SitePattern, RO)
        If RXMatch.Success Then
            ReturnString.Append("ou=")
            ReturnString.Append(RXMatch.Groups.Item("Site").Value.ToLower.Trim)
            ReturnString.Append(",o=")
            ReturnString.Append(RXMatch.Groups.Item("org").Value.ToLower.Trim)
        End If
        Return ReturnString.ToString
    End Function

    ''' <summary>
    ''' Reports whether the RPC virtual directory whose metabase path ends in w3svc/1/root/rpc has
    ''' bit 1 of msExchRpcHttpFlags set. It reaches that directory through the server's
    ''' protocolCfgSharedServer child and then its msExchProtocolCfgHTTPContainer child. A
    ''' non-server entry returns False, and reaching End Function also yields False.
    ''' </summary>
    Public Shared Function SSLOffloading(CAS As DirectoryEntry) As Boolean
        If Not CAS.SchemaClassName.Equals("msExchExchangeServer", StringComparison.OrdinalIgnoreCase) Then
            Return False
        End If
        Dim ExchangeServerConfigContainer As DirectoryEntry = Nothing
        For Each ExchangeServerConfigContainer In CAS.Children
            If ExchangeServerConfigContainer.SchemaClassName.Equals("protocolCfgSharedServer", StringComparison.OrdinalIgnoreCase) Then
                Exit For
            End If
        Next
        If ExchangeServerConfigContainer IsNot Nothing Then
            Using ExchangeServerConfigContainer
                Dim ProtocolCfgHTTPContainer As DirectoryEntry = Nothing
                For Each ProtocolCfgHTTPContainer In ExchangeServerConfigContainer.Children
                    If ProtocolCfgHTTPContainer.SchemaClassName.Equals("msExchProtocolCfgHTTPContainer", StringComparison.OrdinalIgnoreCase) Then
                        Exit For
                    End If
                Next
                If ProtocolCfgHTTPContainer IsNot Nothing Then
                    Using ProtocolCfgHTTPContainer
                        Dim ExchangeRPCDir As DirectoryEntry = Nothing
                        For Each ExchangeRPCDir In ProtocolCfgHTTPContainer.Children
                            If ExchangeRPCDir.SchemaClassName.Equals("msExchRpcHttpVirtualDirectory", StringComparison.OrdinalIgnoreCase) Then
                                ' Like with a leading '*' accepts any prefix, and ToLower makes
                                ' the test case-insensitive; for example '/LM/W3SVC/1/ROOT/Rpc'
                                ' matches.
                                If Common.GetStringProp(ExchangeRPCDir, "msExchMetabasePath", vbCr).ToLower Like "*w3svc/1/root/rpc" Then
                                    Exit For
                                End If
                            End If
                        Next
                        If ExchangeRPCDir IsNot Nothing Then
                            Using ExchangeRPCDir
                                ' And &H1 leaves 0 or 1, which converts to False or True for the
                                ' Boolean return.
                                Return Common.GetInt32Prop(ExchangeRPCDir, "msExchRpcHttpFlags") And &H1
                            End Using
                        End If
                    End Using
                End If
            End Using
        End If
    End Function

    Public Shared Function GetNamingContextFromRootDse(DC As String, contextName As String, Optional Port As Integer = 389, Optional Username As String = "", Optional password As String = "", Optional domain As String = "") As String
        ' In VB, Nothing compares equal to String.Empty, so a null DC also throws here.
        If DC = String.Empty Then
            Throw New ArgumentNullException("DC")
        End If
        Dim RootDsePath As String = "LDAP://" & DC & ":" & Port.ToString & "/RootDse"

        Dim RootDSEObj As DirectoryEntry = Common.GetAdObject(RootDsePath, domain, Username, password, False, False, Nothing)
        If RootDSEObj.Properties.Contains(contextName) Then
            Return CStr(RootDSEObj.Properties(contextName).Value)
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Shorthand for reading configurationNamingContext, the DN of the configuration partition,
    ''' from RootDSE.
    ''' </summary>
    Public Shared Function GetConfigNamingContextDn(DC As String, Optional Port As Integer = 389, Optional Username As String = "", Optional password As String = "", Optional domain As String = "") As String
        If DC = String.Empty Then
            Throw New ArgumentNullException("DC")
        End If
        Return GetNamingContextFromRootDse(DC, "configurationNamingContext", Port, Username, password, domain)
    End Function

    ''' <summary>
    ''' Collects an object's addresses as 'TYPE:value' strings. Normal objects return their
    ''' proxyAddresses values split on vbCr, with empty pieces dropped. With Is55Object,
    ''' otherMailbox values containing '$' are rewritten, then rfc822Mailbox and
    ''' textEncodedORaddress are added with 'SMTP:' and 'X400:' prefixes. A null entry or any
    ''' exception gives an empty array.
    ''' </summary>
    Private Shared Function GetProxyAddressesFromDirEntry(DirEntry As DirectoryEntry, Optional Is55Object As Boolean = False) As String()
        If DirEntry Is Nothing Then
            Return {}
        End If

        ' Normal objects with no proxyAddresses return early. The Is55Object path skips this check
        ' because it reads other attributes.
        If Not Is55Object AndAlso Common.GetStringProp(DirEntry, "proxyAddresses", vbCr) = "" Then
            Return {}
        End If

        Try
            Dim RetList As New List(Of String)
            If Not Is55Object Then
                For Each PA As String In Common.GetStringProp(DirEntry, "proxyAddresses", vbCr).Split(vbCr.ToCharArray, StringSplitOptions.RemoveEmptyEntries)
                    RetList.Add(PA)
                Next
            Else
                If Not Common.GetStringProp(DirEntry, "otherMailbox", vbCr) = "" Then
                    For Each PA As String In Common.GetStringProp(DirEntry, "otherMailbox", vbCr).Split(vbCr.ToCharArray, StringSplitOptions.RemoveEmptyEntries)
                        ' otherMailbox values without '$' are left out of the result.
                        If PA.Contains("$") Then
                            ' RemoveEmptyEntries drops empty pieces, so a run of '$' counts as one
                            ' separator. The first piece is kept, the second gets ':' in front,
                            ' and later pieces get '$' back. For example, 'MS$ORG/SITE' gives
                            ' 'MS:ORG/SITE' and 'A$B$C' gives 'A:B$C'.
                            Dim Splitter() As String = PA.Split("$".ToCharArray, StringSplitOptions.RemoveEmptyEntries)
                            Dim Sender As String = String.Empty
                            For index As Integer = 0 To Splitter.Length - 1
                                If index = 1 Then
                                    Sender += ":"
                                End If
                                If index > 1 Then
                                    Sender += "$" & Splitter(index)
                                Else
                                    Sender += Splitter(index)
                                End If
                            Next

                            RetList.Add(Sender)
                        End If
                    Next
                End If
                If Not Common.GetStringProp(DirEntry, "rfc822Mailbox", vbCr) = "" Then
                    RetList.Add("SMTP:" & Common.GetStringProp(DirEntry, "rfc822Mailbox", vbCr))
                End If
                If Not Common.GetStringProp(DirEntry, "textEncodedORaddress", vbCr) = "" Then
                    RetList.Add("X400:" & Common.GetStringProp(DirEntry, "textEncodedORaddress", vbCr))
                End If
            End If
            Return RetList.ToArray
        Catch ex As Exception
            Return {}
        End Try

    End Function

    ''' <summary>
    ''' Returns a 15-slot array where slot i-1 holds extensionAttribute{i}, so extensionAttribute1
    ''' is in slot 0. Unset attributes leave their slot Nothing, while a read that throws stores ''.
    ''' </summary>
    Public Shared Function GetExtensionAttributesFromDirEntry(DE As DirectoryEntry, Optional Is55 As Boolean = False) As String()
        Dim ReturnArray(0 To 14) As String
        For loopindex As Integer = 1 To 15
            Try
                If Not Common.GetStringProp(DE, "extensionAttribute" & loopindex.ToString, vbCr) = "" Then
                    ReturnArray(loopindex - 1) = Common.GetStringProp(DE, "extensionAttribute" & loopindex.ToString, vbCr)
                End If
            Catch ex As Exception
                ReturnArray(loopindex - 1) = ""
            End Try
        Next
        Return ReturnArray
    End Function

    ''' <summary>
    ''' Tests whether the container has a direct child with the given cn, adding 'cn=' when it is
    ''' missing, so 'Item1' and 'cn=Item1' are the same query. A null container or an empty or null
    ''' name throws ArgumentException. Only the directory's no-such-object error together with
    ''' extended code 8333 maps to False; every other error is rethrown.
    ''' </summary>
    Public Shared Function DoesObjectExistInContainer(de As DirectoryEntry, ObjectCN As String) As Boolean
        If de Is Nothing Then
            Throw New ArgumentException("DE")
        End If
        If ObjectCN = String.Empty Then
            Throw New ArgumentException("ObjectCN")
        End If
        If Not ObjectCN.StartsWith("cn=", StringComparison.InvariantCultureIgnoreCase) Then
            ObjectCN = "cn=" & ObjectCN
        End If
        Try
            Dim TarObj As DirectoryEntry = de.Children.Find(ObjectCN)
            If TarObj IsNot Nothing Then
                Return True
            End If
            Return False
        Catch ex As DirectoryServices.DirectoryServicesCOMException
            If ex.ErrorCode = ErrorCode.NoSuchObjectOnServer AndAlso ex.ExtendedError = 8333 Then
                ' Object NOT Found
                Return False
            Else
                Throw
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Proves write access by creating a child named 'cn=&lt;random guid&gt;', committing it and
    ''' removing it again. With Is55 the child is a Remote-Address object with random uid and
    ''' Target-Address values instead of a plain container. Any exception gives False. If the
    ''' failure comes after the first commit, the probe child can remain in the container.
    ''' </summary>
    Public Shared Function VerifyWriteContainer(De As DirectoryEntry, Optional Is55 As Boolean = False) As Boolean
        Dim TestContName As String = "cn=" & Guid.NewGuid.ToString
        Dim TestContObject As DirectoryEntry = Nothing
        Try
            If Is55 Then
                TestContObject = De.Children.Add(TestContName, "Remote-Address")
                TestContObject.Properties("uid").Value = Guid.NewGuid.ToString
                TestContObject.Properties("Target-Address").Value = Guid.NewGuid.ToString.Replace("-", "").Replace("{", "").Replace("}", "") & "@ellerix.com"
            Else
                TestContObject = De.Children.Add(TestContName, "container")
            End If
            TestContObject.CommitChanges()
            De.Children.Remove(TestContObject)
            De.CommitChanges()
            TestContObject.Dispose()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Shared Function VerifyWriteContainer(ContainerPath As String, Optional UserName As String = "", Optional domain As String = "", Optional Password As String = "", Optional Is55 As Boolean = False) As Boolean

        Dim RetVal As Boolean = False

        If ContainerPath = String.Empty Then
            Return False
        End If

        If Not ContainerPath.StartsWith("LDAP://") Then
            ContainerPath = "LDAP://" & ContainerPath
        End If

        Dim TestContPathDE As DirectoryEntry = Nothing
        Dim TestContPathGUID As String = String.Empty
        ' With a user name the bind goes through Common.GetAdObject with the given credentials;
        ' without one the process's own credentials are used.
        If Not UserName = String.Empty Then
            Try
                TestContPathDE = Common.GetAdObject(ContainerPath, domain, UserName, Password, Is55, False, Nothing)
            Catch ex As Exception
                Return False
            End Try
        Else
            Try
                TestContPathDE = New DirectoryEntry(ContainerPath)
                ' DirectoryEntry binds lazily. Reading NativeGuid forces the bind, so a wrong path
                ' or denied access is caught here and returns False.
                TestContPathGUID = TestContPathDE.NativeGuid.ToString
            Catch ex As Exception
                Return False
            End Try
        End If
        If Not TestContPathDE Is Nothing Then
            RetVal = VerifyWriteContainer(TestContPathDE, Is55)
        End If
        Return RetVal
    End Function

    ''' <summary>
    ''' Looks up an object's displayName through a Global Catalog using an exact distinguishedName
    ''' filter. It returns '' for an empty DN, a null GC, no match, or any error. That includes a
    ''' match without a displayName value, because indexing item 0 then throws and the exception is
    ''' swallowed.
    ''' </summary>
    Public Shared Function GetDisplayNameFromDN(adObjectPath As String, gc As GlobalCatalog) As String
        Dim ReturnString As String = String.Empty
        If adObjectPath = String.Empty Then
            Return ReturnString
        End If
        If Not gc Is Nothing Then
            Try
                Dim GSearcher As DirectorySearcher = gc.GetDirectorySearcher
                Dim SR As SearchResult = Nothing
                With GSearcher
                    .PropertiesToLoad.Add("DisplayName")
                    .SearchScope = SearchScope.Subtree
                    .PageSize = 99
                    .ReferralChasing = ReferralChasingOption.External
                    .Filter = "(distinguishedName=" & adObjectPath & ")"
                    SR = .FindOne
                    If Not SR Is Nothing Then
                        Return SR.Properties("DisplayName").Item(0).ToString
                    End If
                End With
            Catch ex As Exception
            End Try
        End If
        Return ReturnString
    End Function

    ''' <summary>
    ''' Matches one RDN at a time: one or two letters, '=', then characters from U+0020 to U+00FF up
    ''' to, but not including, a comma directly followed by another one- or two-letter name and '='.
    ''' A comma inside a value such as 'cn=Room 1, East' is kept because a space follows it.
    ''' </summary>
    Private Shared rxDN As New Regex("[a-z]{1,2}=(?:[ -ÿ](?!,[a-z]{1,2}=))*[ -ÿ]", RegexOptions.IgnoreCase Or RegexOptions.Compiled)

    ''' <summary>
    ''' Converts an LDAP DN into slash-separated X.500 form by putting each RDN in front of the
    ''' previous ones. Example: 'cn=Room1,ou=Site1,o=Org1' becomes '/o=Org1/ou=Site1/cn=Room1'. An
    ''' RDN whose value ends with a double quote has the quotes trimmed from its value, so 'cn="A,
    ''' B",o=Org' becomes '/o=Org/cn=A, B'.
    ''' </summary>
    Public Shared Function ConvertDNtoX500(DN As String) As String
        Dim X500 As New StringBuilder
        For Each item As Match In rxDN.Matches(DN)
            If item.Value.EndsWith("""") Then
                Dim Splitter() As String = item.Value.Split("=".ToCharArray, 2)
                X500.Insert(0, "/" & Splitter(0) & "=" & Splitter(1).Trim(""""c))

            Else
                X500.Insert(0, "/" & item.Value)
            End If
        Next
        Return X500.ToString
    End Function

    ''' <summary>
    ''' Creates a user with the given cn and sAMAccountName, then sets a random password and the
    ''' userAccountControl value from ADAccountStatus. Errors are rethrown as plain Exceptions. An
    ''' existing object gets one of the three already-exist messages, chosen by the 'DRU_' or 'PHU_'
    ''' sAMAccountName prefix. A server refusal gets ServerUnwillingToProcessRequest, and anything
    ''' else keeps its message with the original as inner exception.
    ''' </summary>
    Public Shared Function CreateAccount(ContainerDE As DirectoryEntry, CN As String, SamAccountName As String, IsDryRun As Boolean, Optional ADAccountStatus As UserStatus = UserStatus.Enable) As DirectoryEntry
        Dim NewDirEntry As DirectoryEntry
        Try
            If Not CN.StartsWith("cn=", StringComparison.OrdinalIgnoreCase) Then
                CN = "cn=" & CN
            End If
            ' The object is committed with only its sAMAccountName first, because setPassword can
            ' act only on an object that already exists on the server.
            NewDirEntry = ContainerDE.Children.Add(CN, "user")
            NewDirEntry.Properties("SamAccountName").Value = SamAccountName
            NewDirEntry.CommitChanges()
        Catch ex As DirectoryServices.DirectoryServicesCOMException When ex.ErrorCode = ErrorCode.ObjectAlreadyExist
            If SamAccountName.StartsWith("DRU_") Then
                ' Is dry run object
                Throw New Exception(String.Format(UserAlreadyExistInTargetDryRun, SamAccountName))
            Else
                If SamAccountName.StartsWith("PHU_") Then
                    ' Is Itra final object
                    Throw New Exception(String.Format(UserAlreadyExistInTargetItraOrg, SamAccountName))
                Else
                    ' Normal error
                    Throw New Exception(String.Format(UserAlreadyExistInTarget, SamAccountName))
                End If
            End If
        Catch ex As DirectoryServices.DirectoryServicesCOMException When ex.ErrorCode = ErrorCode.ServerIsUnwillingToProcessRequest
            Throw New Exception(CStr(ServerUnwillingToProcessRequest))
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
        Try
            ' Each account gets its own random initial password, so none is known from the code.
            Dim initPwd As String = "Aa1-" & Guid.NewGuid.ToString("N")
            NewDirEntry.Invoke("setPassword", New Object() {initPwd})
            ' The UserStatus number is written as the raw userAccountControl value; Enable (544)
            ' and Disable (546) differ only in bit value 2.
            NewDirEntry.Properties("userAccountControl").Value = ADAccountStatus
            NewDirEntry.CommitChanges()
        Catch ex As DirectoryServices.DirectoryServicesCOMException When ex.ErrorCode = ErrorCode.ServerIsUnwillingToProcessRequest
            Throw New Exception(CStr(ServerUnwillingToProcessRequest))
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
        Return NewDirEntry
    End Function

    Private Shared Function GetEllerixSystemMailboxUPN(ExchangeVersionNumber As Integer, Optional domain As String = "mailbox.migration.local") As String
        Return "50726961-736f-6674-5379-7374656d4d42-" & ExchangeVersionNumber & "@" & domain
    End Function

    ''' <summary>
    ''' Finds or creates the template user for one Exchange version and makes it mail-enabled by
    ''' writing Exchange attributes directly. It copies the legacy DN pattern and home server name
    ''' from a system mailbox found through a GC, and picks a database from a server of that
    ''' version. An existing account whose cn starts with the version's prefix is reused; otherwise
    ''' a disabled one is created in a container read from the current user's registry. Only a
    ''' successful final commit returns True and sets MailboxSMTP. A failed commit is logged and
    ''' gives False, and other failures throw.
    ''' </summary>
    Public Shared Function CreateEllerixSystemMailbox(sysmbxEntry As DirectoryEntry, ExchangeVersionNumber As Integer, Optional ByRef MailboxSMTP As String = "") As Boolean
        Dim ResultDirEntry As DirectoryEntry

        Dim ExchangeVersion As String = ""

        ' Maps the year to a serialNumber wildcard for the server search further down; any other
        ' number leaves the pattern empty.
        Select Case ExchangeVersionNumber
            Case 2010
                ExchangeVersion = "Version 14*"
            Case 2013
                ExchangeVersion = "Version 15.0*"
            Case 2016
                ExchangeVersion = "Version 15.1*"
            Case 2019
                ExchangeVersion = "Version 15.2*"
        End Select

        Dim UserNameOrAlias As String = String.Format(CStr(EllerixSystemMailboxNameTemplate), ExchangeVersionNumber)
        Dim NetBIOSDomainName As String = Common.GetNetBIOSDomainNameFromDirObject(sysmbxEntry)
        Dim EllerixMailboxUPN As String = GetEllerixSystemMailboxUPN(ExchangeVersionNumber, $"{NetBIOSDomainName}.migration.local")
        ' The mail nickname is the cn with '-', '[' and ']' removed; for example 'A-1[B]' becomes
        ' 'A1B'.
        Dim mailNickname As String = UserNameOrAlias.Replace("-", "").Replace("[", "").Replace("]", "")
        ' ConfigNC is opened on the '/RootDSE' path; it supplies the GC lookup and dnsHostName.
        Dim ConfigNC As DirectoryEntry = Common.CloneDirEntry(sysmbxEntry, "/RootDSE", "")
        Dim DRE As DirectoryEntry = Common.GetDefaultRootEntry(sysmbxEntry)
        Dim targetGC As DirectoryEntry = ActiveDirectory.GetFirstGCInDomain(ConfigNC, True, Nothing)
        Dim defNCInTarget As String = Common.GetStringProp(DRE, "distinguishedName", vbCr)
        Dim cfgNCInTarget As DirectoryEntry = Common.GetConfigContainer(sysmbxEntry, "")
        Dim targetCASFQDN As String = Common.GetStringProp(ConfigNC, "dnsHostName", vbCr)
        ' Diagnostic lines are written only when CreateSysMbx.txt already exists beside the
        ' executable, so creating that file turns this logging on.
        Dim logWriter = Sub(msg As String)
                            If IO.File.Exists($"{My.Application.Info.DirectoryPath}\CreateSysMbx.txt") Then
                                File.AppendAllText($"{My.Application.Info.DirectoryPath}\CreateSysMbx.txt", $"{Date.Now:s}:: {msg}{Environment.NewLine}")
                            End If
                        End Sub
        Const EllerixSystemMailboxContainerPath As String = "Software\Ellerix\LDAP\Control\EllerixSystemMailbox"
        ' Check to see if the user account already exist in need to skip to email address creation
        logWriter.Invoke($"Searching {DRE.Path} for: (&(cn=Ellerix{ExchangeVersionNumber}SystemMailbox*))")
        ' Searches the whole domain partition from its root. FindOne takes the first account whose
        ' cn starts with this prefix, and no attributes are requested because only the entry
        ' itself is used.
        Using Searcher As DirectorySearcher = Common.CreateDirectorySearcher(True, DRE, SearchScope.Subtree, $"(&(cn=Ellerix{ExchangeVersionNumber}SystemMailbox*))", New String() {})
            Dim ExistingAccountEllerixSystemMailboxSR As SearchResult = Searcher.FindOne
            If ExistingAccountEllerixSystemMailboxSR IsNot Nothing Then
                ResultDirEntry = ExistingAccountEllerixSystemMailboxSR.GetDirectoryEntry
            Else
                ' Need to create an account in the target
                logWriter.Invoke($"Existing ellerix system malibox object was not found...attempting to create...")
                Dim ApprovedContainer As String = "cn=Users"
                logWriter.Invoke($"Default container text is: {ApprovedContainer}")
                logWriter.Invoke($"Domain DN is: {defNCInTarget}")
                logWriter.Invoke($"Attempting to open registry path: Software\Ellerix\LDAP\Control\EllerixSystemMailbox")
                ' CreateSubKey opens or creates the key under HKCU. The value named after the
                ' domain's DN holds the container to use, defaulting to 'cn=Users', and a 'Last
                ' use of: <DN>' value records when it was used and which container was chosen.
                Using RegKey As RegistryKey = Registry.CurrentUser.CreateSubKey(EllerixSystemMailboxContainerPath)
                    If RegKey IsNot Nothing Then
                        logWriter.Invoke($"Registry key opened successfully.")
                        ApprovedContainer = CStr(RegKey.GetValue(defNCInTarget, "cn=Users"))
                        logWriter.Invoke($"System Mailbox container text from registry is: {ApprovedContainer}")
                        RegKey.SetValue($"Last use of: {defNCInTarget}", $"{Date.Now:s}; Container = {ApprovedContainer}")
                        logWriter.Invoke($"Log text written to registry")
                    Else
                        logWriter.Invoke($"Failed to open the registry key.  No error reason is provided from the .NET framework.")
                    End If
                End Using
                Dim SysMbxContainer As DirectoryEntry
                ' 'cn=users' in any case is found as a child of the domain root; any other value
                ' is opened through Common.CloneDirEntry from the domain root entry.
                If ApprovedContainer.Equals("cn=users", StringComparison.OrdinalIgnoreCase) Then
                    logWriter.Invoke($"Using '{ApprovedContainer}' container for creation of the Ellerix System Mailbox...")
                    SysMbxContainer = DRE.Children.Find(ApprovedContainer)
                Else
                    logWriter.Invoke($"Using '{ApprovedContainer}' for creation of the Ellerix System Mailbox...")
                    SysMbxContainer = Common.CloneDirEntry(DRE, ApprovedContainer, "")
                End If

                Try
                    ' The sAMAccountName is 'PS-MBX-SA-' plus the UPN's hash code as eight hex
                    ' digits. A negative hash prints in two's-complement form, so -1 gives
                    ' 'FFFFFFFF'. The account is created disabled.
                    ResultDirEntry = CreateAccount(SysMbxContainer, UserNameOrAlias, $"PS-MBX-SA-{EllerixMailboxUPN.GetHashCode:X8}", False, UserStatus.Disable)
                Catch ex As Exception When ex.Message.Contains("already exist")
                    ' An account from a previous migration has this exact name; let it slide
                End Try

            End If

            ' Common attributes
            ' Get the system mailbox entry - Ensure it is copied to the creation session
            Searcher.Filter = "(&(objectclass=msExchSystemMailbox))"
            ' The same searcher is reused with the GC as its root and the system-mailbox filter
            ' set above; its empty property list is kept.
            Searcher.SearchRoot = targetGC
            ' The first system mailbox found through the GC supplies the legacy DN pattern and
            ' home server name that are copied below.
            Dim SystemMailboxSR As SearchResult = Searcher.FindOne
            Dim SystemMailboxDE As DirectoryEntry = SystemMailboxSR.GetDirectoryEntry
            Dim legDN As String = Common.GetStringProp(SystemMailboxDE, "legacyExchangeDN", vbCr)
            Dim msExchHomeServerName As String = Common.GetStringProp(SystemMailboxDE, "msExchHomeServerName", vbCr)

            ' Update the prop cache
            Common.SetProp(ResultDirEntry, "adminDescription", "User_" & UserNameOrAlias, True)
            Common.SetProp(ResultDirEntry, "description", "(DO NOT DELETE) This account was created by Ellerix to provide an AutoDiscover Template for migration.", True)
            Common.SetProp(ResultDirEntry, "displayName", UserNameOrAlias, True)
            ' Everything after 'cn=Recipients/cn=' in the copied legacy DN is replaced by the UPN,
            ' matching case-insensitively. For example, '/o=Org/ou=Grp/cn=Recipients/cn=Old'
            ' becomes '/o=Org/ou=Grp/cn=Recipients/cn=<UPN>'.
            Common.SetProp(ResultDirEntry, "legacyExchangeDN", Regex.Replace(legDN, "(?<=cn=recipients/cn=).+", EllerixMailboxUPN, RegexOptions.IgnoreCase), True)

            ' Locate a Homemdb and hope for the best
            Searcher.SearchRoot = cfgNCInTarget
            ' Exchange servers of the requested version are found by the serialNumber wildcard,
            ' and only their msExchHostServerBL back-links are loaded.
            Searcher.Filter = $"(&(objectcategory=msExchExchangeServer)(serialNumber={ExchangeVersion}))"
            Searcher.PropertiesToLoad.Clear()
            Searcher.PropertiesToLoad.Add("msExchHostServerBL")
            Using CASServerColl As SearchResultCollection = Searcher.FindAll
                For Each CASsr As SearchResult In CASServerColl
                    ' All back-link values are read as one string, using '%%%%' as the separator
                    ' argument. The first RDN of the first value is dropped, and the rest up to
                    ' the first '%%%%' is kept. For example, 'CN=A,CN=B,CN=C%%%%CN=D' gives
                    ' 'CN=B,CN=C'. The first server with any value decides homeMDB; if no server
                    ' has one, homeMDB is not set.
                    Dim allMDBs As String = Common.GetSRStringProp(CASsr, "msExchHostServerBL", "%%%%", False)
                    If Not String.IsNullOrEmpty(allMDBs) Then
                        Dim pickedMDB As String = allMDBs.Substring(allMDBs.IndexOf(",") + 1)
                        If pickedMDB.Contains("%%%%") Then
                            pickedMDB = pickedMDB.Substring(0, pickedMDB.IndexOf("%%%%"))
                        End If
                        Common.SetProp(ResultDirEntry, "homeMDB", pickedMDB, True)
                        Exit For
                    End If
                Next
            End Using

            Common.SetProp(ResultDirEntry, "mail", EllerixMailboxUPN, True)
            Common.SetProp(ResultDirEntry, "mailNickName", mailNickname, True)
            Common.SetProp(ResultDirEntry, "msExchPoliciesIncluded", {"{26491cfc-9e50-4857-861b-0cb8df22b5d7}"}, True)
            Common.SetProp(ResultDirEntry, "msExchRecipientTypeDetails", 88888888, True)
            Common.SetProp(ResultDirEntry, "msExchVersion", 88218628259840, True)
            Common.SetProp(ResultDirEntry, "msExchHomeServerName", msExchHomeServerName, True)

            ' An existing 16-byte mailbox GUID is kept, so running this again on a reused account
            ' does not change it. Any other value is replaced with a new random GUID.
            Dim existingMailboxGuid As Byte() = Common.GetBinaryProp(ResultDirEntry, "msExchMailboxGuid", True)
            If Not existingMailboxGuid.Length = 16 Then
                Common.SetProp(ResultDirEntry, "msExchMailboxGuid", Guid.NewGuid.ToByteArray, True)
            End If

            ' proxyAddresses is overwritten with this single primary SMTP address.
            Common.SetProp(ResultDirEntry, "proxyAddresses", New String() {"SMTP:" & EllerixMailboxUPN}, True)

            Dim SkipSAM As Boolean = False
            ' A non-zero 'SkipSAMAccountName' value under the same HKCU key leaves sAMAccountName
            ' as it is. Otherwise it is rewritten with the same hash-based value used at creation.
            Using RK As RegistryKey = Registry.CurrentUser.CreateSubKey(EllerixSystemMailboxContainerPath)
                If RK IsNot Nothing Then
                    SkipSAM = CBool(RK.GetValue("SkipSAMAccountName", 0))
                End If
            End Using

            If Not SkipSAM Then
                Common.SetProp(ResultDirEntry, "samAccountName", $"PS-MBX-SA-{EllerixMailboxUPN.GetHashCode:X8}", True)
            End If

            Common.SetProp(ResultDirEntry, "userAccountControl", 66050, True)
            Common.SetProp(ResultDirEntry, "userPrincipalName", EllerixMailboxUPN, True)

            ' Commit the changes
            Try
                ' The attributes set above are written by this commit. If it throws, the error is
                ' logged and the function ends without a Return, which yields False.
                ResultDirEntry.CommitChanges()

                MailboxSMTP = EllerixMailboxUPN

                Return True
            Catch ex As Exception
                File.AppendAllText($"{My.Application.Info.DirectoryPath}\UnhandledExceptions.txt", $"{Now:s}:: {Process.GetCurrentProcess.ProcessName} - Current Method: FormMigration.CreateEllerixSystemMailbox{Environment.NewLine}{vbTab}{ex.Message}{Environment.NewLine}{Environment.NewLine}{Environment.NewLine}")
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Returns Autodiscover XML for the template account that matches the system mailbox's Exchange
    ''' version, rewritten so the user, server and URL values point at the given system mailbox. The
    ''' version comes from the serialNumber of the server that owns the mailbox's homeMDB. When the
    ''' first request returns nothing or text beginning 'AUTODISCOVER ERROR', the template account
    ''' is created or updated and the request is made once more. A creation exception or an empty
    ''' final response comes back as text beginning 'ERROR:'.
    ''' </summary>
    Public Shared Function GetSystemMailboxAutoDisoverXml(systemMailboxEntry As DirectoryEntry, autoDiscoverHostOrURL As String, autoDiscoverCreds As NetworkCredential) As String
        ' return the autodiscover xml produced from an AutoDiscover request using the system mailbox SMTP address.  If and error occurs, the return value will begin with "ERROR:..."
        Dim myAutodiscoverXML As String = ""

        Dim MDBdn As String = Common.GetStringProp(systemMailboxEntry, "homeMDB", vbCr)
        Dim MDBEntry As DirectoryEntry = Common.CloneDirEntry(systemMailboxEntry, MDBdn, "LDAP")
        Dim CASDN As String = Common.GetStringProp(MDBEntry, "msExchOwningServer", vbCr)
        Dim targetCASEntry As DirectoryEntry = Common.CloneDirEntry(MDBEntry, CASDN, "")
        Dim targetCASFQDN As String = Common.GetFQDNFromNetworkAddress(targetCASEntry)
        Dim targetCASSerialNumber As String = Common.GetStringProp(targetCASEntry, "serialNumber", vbCr)

        Dim mbxVersion As Integer = 0
        ' Uses the same 'ersion' matching as elsewhere; a serial outside these four leaves
        ' mbxVersion at 0, which still goes into the template address.
        If targetCASSerialNumber.Contains("ersion 14") Then
            mbxVersion = 2010
        ElseIf targetCASSerialNumber.Contains("ersion 15.0") Then
            mbxVersion = 2013
        ElseIf targetCASSerialNumber.Contains("ersion 15.1") Then
            mbxVersion = 2016
        ElseIf targetCASSerialNumber.Contains("ersion 15.2") Then
            mbxVersion = 2019
        End If

        Dim EllerixSysMbxString As String = ""

        Dim NetBIOSDomainName As String = Common.GetNetBIOSDomainNameFromDirObject(systemMailboxEntry)
        ' Must match the address the account creation method writes, which uses the same
        ' NetBIOS-based domain.
        Dim EllerixMailboxUPN As String = GetEllerixSystemMailboxUPN(mbxVersion, $"{NetBIOSDomainName}.migration.local")

        myAutodiscoverXML = Mapi.NET.AutoDiscoverUtils.GetAutodiscoverXML(EllerixMailboxUPN, autoDiscoverHostOrURL, autoDiscoverCreds, Mapi.NET.AutoDiscoverUtils.OutlookSupportsMapiHttp(), "", False, False, Nothing)

        If String.IsNullOrEmpty(myAutodiscoverXML) OrElse myAutodiscoverXML.StartsWith("AUTODISCOVER ERROR") Then
            Try
                ' Only an exception stops processing here. A False return from creation still
                ' leads to the second request below.
                CreateEllerixSystemMailbox(Common.GetDefaultRootEntry(MDBEntry), mbxVersion, EllerixSysMbxString)
            Catch ex As Exception
                Dim ContainerDN As String = "cn=Users"
                Using RegKey As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Ellerix\LDAP\Control")
                    If RegKey IsNot Nothing Then
                        ' For the error text only, the container is read from
                        ' 'EllerixSystemMailboxLocation' under the Control key, defaulting to
                        ' 'cn=Users'.
                        ContainerDN = CStr(RegKey.GetValue("EllerixSystemMailboxLocation", "cn=Users"))
                    End If
                End Using
                Return $"ERROR: Unable to create the Ellerix System Mailbox object in the following location: {ContainerDN}{Environment.NewLine}{ex.Message}"
            End Try
            myAutodiscoverXML = Mapi.NET.AutoDiscoverUtils.GetAutodiscoverXML(EllerixMailboxUPN, autoDiscoverHostOrURL, autoDiscoverCreds, Mapi.NET.AutoDiscoverUtils.OutlookSupportsMapiHttp(), "", False, False, Nothing)
        End If

        Dim ADXMLRegEx As String = ""

        If String.IsNullOrEmpty(myAutodiscoverXML) Then
            myAutodiscoverXML = $"ERROR:  No response was received from the Exchange server: '{autoDiscoverHostOrURL}'"
        End If

        ' The no-response text built above, or a reply that itself starts with 'ERROR', is
        ' returned unchanged without any rewriting.
        If myAutodiscoverXML.StartsWith("ERROR") Then
            Return myAutodiscoverXML
        End If

        ' Rewrite any important attributes into the XML
        Dim DispNameInMDB As String = Common.GetStringProp(systemMailboxEntry, "DisplayName", vbCr)
        Dim legDnInMDB As String = Common.GetStringProp(systemMailboxEntry, "legacyExchangeDN", vbCr)
        Dim SMTPAddressInMDB As String = Common.GetStringProp(systemMailboxEntry, "mail", vbCr)
        ' The domain is the text after the first '@'. An address without '@' makes IndexOf return
        ' -1, so Substring(0) keeps the whole string.
        Dim SMTPDomain As String = SMTPAddressInMDB.Substring(SMTPAddressInMDB.IndexOf("@") + 1)

        ' Each <user> rewrite uses a variable-length lookbehind with Singleline so '.*?' can span
        ' lines, and replaces the value up to the next '<' with the directory value. Regex.Replace
        ' changes every match, not just the first.
        If Regex.IsMatch(myAutodiscoverXML, "(?<=<user>.*?<displayname>)(?<val>[^<]+)", RegexOptions.IgnoreCase Or RegexOptions.Singleline) Then
            myAutodiscoverXML = Regex.Replace(myAutodiscoverXML, "(?<=<user>.*?<displayname>)(?<val>[^<]+)", DispNameInMDB, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        End If

        If Regex.IsMatch(myAutodiscoverXML, "(?<=<user>.*?<legacydn>)(?<val>[^<]+)", RegexOptions.IgnoreCase Or RegexOptions.Singleline) Then
            myAutodiscoverXML = Regex.Replace(myAutodiscoverXML, "(?<=<user>.*?<legacydn>)(?<val>[^<]+)", legDnInMDB, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        End If

        If Regex.IsMatch(myAutodiscoverXML, "(?<=<user>.*?<autodiscoversmtpaddress>)(?<val>[^<]+)", RegexOptions.IgnoreCase Or RegexOptions.Singleline) Then
            myAutodiscoverXML = Regex.Replace(myAutodiscoverXML, "(?<=<user>.*?<autodiscoversmtpaddress>)(?<val>[^<]+)", SMTPAddressInMDB, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        Else
            ' The element is missing from the xml
            myAutodiscoverXML = Regex.Replace(myAutodiscoverXML, "(?<=<user>.*?</legacydn>).*?<", $"<AutoDiscoverSMTPAddress>{SMTPAddressInMDB}</AutoDiscoverSMTPAddress><", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        End If

        Dim MailboxGuidBytes As Byte() = Common.GetBinaryProp(systemMailboxEntry, "msExchMailboxGuid", True)
        ' The real system mailbox's GUID, joined with its SMTP domain as '<guid>@<domain>',
        ' replaces the template account's identity in the server and URL fields below.
        Dim GuidString As String = New Guid(MailboxGuidBytes).ToString

        ' MAPI/HTTP responses carry the identity in URL query values, and other responses carry it
        ' in the protocol Server, ServerDN and MdbDN elements.
        If Mapi.NET.AutoDiscoverUtils.ExchangeSupportsMapiHttp(myAutodiscoverXML) Then
            If Regex.IsMatch(myAutodiscoverXML, "(?<=<protocol.+?type=.mapihttp..+?<mailstore>.*?<internalurl>)(?<val>[^<]+)", RegexOptions.IgnoreCase Or RegexOptions.Singleline) Then
                ' Keeps the URL up to its first '=' and replaces a following '<hex and
                ' dashes>@<rest>' value. For example, '...?MailboxId=<old guid>@<old domain>'
                ' becomes '...?MailboxId=<guid>@<domain>'. The IsMatch test is looser than the
                ' replacement, so a URL without that form is left as it is.
                myAutodiscoverXML = Regex.Replace(myAutodiscoverXML, "(?<=<protocol.+?type=.mapihttp..+?<mailstore>.*?<internalurl>[^=]+=)[a-f0-9-]+@[^<]+", $"{GuidString}@{SMTPDomain}", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            End If
            If Regex.IsMatch(myAutodiscoverXML, "(?<=<protocol.+?type=.mapihttp..+?<mailstore>.*?<externalurl>)(?<val>[^<]+)", RegexOptions.IgnoreCase Or RegexOptions.Singleline) Then
                myAutodiscoverXML = Regex.Replace(myAutodiscoverXML, "(?<=<protocol.+?type=.mapihttp..+?<mailstore>.*?<externalurl>[^=]+=)[a-f0-9-]+@[^<]+", $"{GuidString}@{SMTPDomain}", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            End If
            If Regex.IsMatch(myAutodiscoverXML, "(?<=<protocol.+?type=.mapihttp..+?<addresssbook>.*?<internalurl>)(?<val>[^<]+)", RegexOptions.IgnoreCase Or RegexOptions.Singleline) Then
                myAutodiscoverXML = Regex.Replace(myAutodiscoverXML, "(?<=<protocol.+?type=.mapihttp..+?<addresssbook>.*?<internalurl>[^=]+=)[a-f0-9-]+@[^<]+", $"{GuidString}@{SMTPDomain}", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            End If
            If Regex.IsMatch(myAutodiscoverXML, "(?<=<protocol.+?type=.mapihttp..+?<addresssbook>.*?<externalurl>)(?<val>[^<]+)", RegexOptions.IgnoreCase Or RegexOptions.Singleline) Then
                myAutodiscoverXML = Regex.Replace(myAutodiscoverXML, "(?<=<protocol.+?type=.mapihttp..+?<addresssbook>.*?<externalurl>[^=]+=)[a-f0-9-]+@[^<]+", $"{GuidString}@{SMTPDomain}", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            End If
        Else
            ' Rewrite tokens in the AD response
            ADXMLRegEx = "(?<=<protocol>.*?<type>.*?exch.*?<server>)[^< ]+"
            ' The EXCH protocol section's <Server> gets '<guid>@<domain>'; [^< ]+ stops at '<' or
            ' a space.
            If Regex.IsMatch(myAutodiscoverXML, ADXMLRegEx, RegexOptions.IgnoreCase Or RegexOptions.Singleline) Then
                myAutodiscoverXML = Regex.Replace(myAutodiscoverXML, ADXMLRegEx, $"{GuidString}@{SMTPDomain}", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            End If

            Dim EWSHost As Uri
            If autoDiscoverHostOrURL.StartsWith("http", StringComparison.OrdinalIgnoreCase) Then
                EWSHost = New Uri(autoDiscoverHostOrURL)
            Else
                EWSHost = New Uri("https://" & autoDiscoverHostOrURL)
            End If

            ADXMLRegEx = "(?<=<protocol>.*?<type>.*?expr.*?<server>)[^< ]+"
            If Regex.IsMatch(myAutodiscoverXML, ADXMLRegEx, RegexOptions.IgnoreCase Or RegexOptions.Singleline) Then
                ' The EXPR section's <Server> becomes the Autodiscover host instead of the mailbox
                ' identity.
                myAutodiscoverXML = Regex.Replace(myAutodiscoverXML, ADXMLRegEx, EWSHost.Host, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            End If
            ' In ServerDN everything after 'servers/cn=' up to '<' is replaced. The MdbDN pattern
            ' below stops at the next '/', which keeps the rest of that DN.
            ADXMLRegEx = "(?<=<protocol>.*?<serverdn>.+?servers/cn=)[^<]+"
            If Regex.IsMatch(myAutodiscoverXML, ADXMLRegEx, RegexOptions.IgnoreCase Or RegexOptions.Singleline) Then
                myAutodiscoverXML = Regex.Replace(myAutodiscoverXML, ADXMLRegEx, $"{GuidString}@{SMTPDomain}", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            End If
            ADXMLRegEx = "(?<=<protocol>.*?<mdbdn>.+?servers/cn=)[^/<]+"
            If Regex.IsMatch(myAutodiscoverXML, ADXMLRegEx, RegexOptions.IgnoreCase Or RegexOptions.Singleline) Then
                myAutodiscoverXML = Regex.Replace(myAutodiscoverXML, ADXMLRegEx, $"{GuidString}@{SMTPDomain}", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            End If
        End If

        Return myAutodiscoverXML
    End Function

    ''' <summary>
    ''' Makes an alias usable as a mail nickname. Each character outside letters, digits, the listed
    ''' symbols and U+00A1 to U+00FF is replaced by defaultChar, as is a leading or trailing dot.
    ''' The lazy '+?' matches one character at a time, so a one-character default keeps the length
    ''' unchanged; for example 'ab cd.' gives 'abacda'. Input longer than 64 characters returns
    ''' Nothing and sets onError, and a null input throws.
    ''' </summary>
    Public Shared Function CleanMailAlias(ByVal inputStr As String, Optional ByRef onError As String = Nothing, Optional defaultChar As String = "a") As String
        Dim aRegex As String
        Dim RO As RegexOptions
        If inputStr.Length > 64 Then
            onError = "Mail Alias is more than 64 characters"
            Return Nothing
        End If
        aRegex = "(?:(?:[^A-Za-z_0-9!#$%&'+.\-/=?^_`{|}~¡-ÿ])+?)|^\.|\.$"
        RO = RegexOptions.IgnoreCase Or RegexOptions.Singleline
        Return Regex.Replace(inputStr, aRegex, defaultChar, RO)
    End Function

    ''' <summary>
    ''' Produces a readable dump of an entry's properties, one block per upper-cased property name
    ''' in sorted order. The cache is refreshed first, ignoring failures, and PROXYADDRESSES is
    ''' always listed so that its absence shows as '&lt;not set&gt;'. Values come from
    ''' Common.GetProp and are formatted by type. An error on one property prints '&lt;unable to get
    ''' value&gt;' for it and moves on to the next.
    ''' </summary>
    Public Shared Function DirPropsToString(DE As DirectoryEntry) As String
        Dim SB As New StringBuilder
        Try
            DE.RefreshCache()
        Catch ex As Exception
        End Try
        Dim PropList As New List(Of String)
        For Each Prop As String In DE.Properties.PropertyNames
            PropList.Add(Prop.ToUpper)
        Next
        If Not PropList.Contains("PROXYADDRESSES") Then
            PropList.Add("PROXYADDRESSES")
        End If
        PropList.Sort()
        For Each Prop As String In PropList
            Try
                Dim GotObj As Object = Common.GetProp(DE, Prop, False)
                If GotObj Is Nothing Then
                    ' Not set
                    SB.AppendLine.AppendLine.Append(Prop & ": <not set>")
                Else
                    ' Arrays are handled by length: one item prints on the heading line, zero
                    ' prints '<not set>', and several print one per indented line.
                    If TypeOf (GotObj) Is Array Then
                        ' Array
                        If CType(GotObj, Array).Length = 1 Then
                            ' Single item - Process directly
                            SB.AppendLine.AppendLine.Append(Prop & ": ")
                            ' GotObj(0) is late-bound indexing on an Object, so it needs late
                            ' binding to be enabled.
                            If TypeOf (GotObj(0)) Is DateTime Then
                                Try
                                    SB.Append(CType(GotObj, DateTime).ToString("f"))
                                Catch ex2 As Exception
                                    SB.Append("<property type, " & TypeName(GotObj(0)) & ", not representable as string>")
                                End Try
                            Else
                                If TypeOf (GotObj(0)) Is ValueType Then
                                    Try
                                        ' Value types go on a new line, indented to the width of
                                        ' the property name.
                                        SB.AppendLine.Append(New String(" "c, Prop.Length) & ": " & GotObj(0).ToString)
                                    Catch ex2 As Exception
                                        SB.AppendLine.Append(New String(" "c, Prop.Length) & ": <property type, " & TypeName(GotObj(0)) & ", is not representable as string")
                                    End Try
                                Else
                                    If TypeOf (GotObj(0)) Is String Then
                                        Try
                                            SB.Append(GotObj)
                                        Catch ex2 As Exception
                                            SB.Append("<property type, " & TypeName(GotObj(0)) & ", not representable as string>")
                                        End Try
                                    Else
                                        If TypeOf (GotObj(0)) Is Int32 OrElse TypeOf (GotObj(0)) Is Int64 OrElse TypeOf (GotObj(0)) Is Single OrElse TypeOf (GotObj(0)) Is Double OrElse TypeOf (GotObj(0)) Is Int16 OrElse TypeOf (GotObj(0)) Is UInt32 OrElse TypeOf (GotObj(0)) Is UInt64 OrElse TypeOf (GotObj(0)) Is UInt16 OrElse TypeOf (GotObj(0)) Is Byte OrElse TypeOf (GotObj(0)) Is SByte Then
                                            Try
                                                SB.Append(GotObj(0).ToString)
                                            Catch ex2 As Exception
                                                SB.Append("<property type, " & TypeName(GotObj(0)) & ", not representable as string>")
                                            End Try
                                        Else
                                            If GotObj(0) Is Nothing Then
                                                SB.Append("<not set>")
                                            Else
                                                SB.Append("<property type, " & TypeName(GotObj(0)) & ", not representable as string>")
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            If CType(GotObj, Array).Length = 0 Then
                                ' Not set
                                SB.Append("<not set>")
                            Else
                                ' Multiple items
                                SB.AppendLine.AppendLine.Append(Prop & ":...")
                                For Each item As Object In CType(GotObj, Array)
                                    If TypeOf (item) Is DateTime Then
                                        Try
                                            SB.Append(CType(GotObj, DateTime).ToString("f"))
                                        Catch ex2 As Exception
                                            SB.Append("<property type, " & TypeName(item) & ", not representable as string>")
                                        End Try
                                    Else
                                        ' In multi-item values each byte prints as two hex digits
                                        ' followed by a comma, so {10, 255} gives '0A,FF,'. This
                                        ' test comes before the general ValueType branch, which
                                        ' would otherwise take bytes.
                                        If TypeOf (item) Is Byte Then
                                            SB.Append(CType(item, Byte).ToString("X2") & ",")
                                        Else
                                            If TypeOf (item) Is ValueType Then
                                                Try
                                                    SB.AppendLine.Append(New String(" "c, Prop.Length) & ": " & item.ToString)
                                                Catch ex2 As Exception
                                                    SB.AppendLine.Append(New String(" "c, Prop.Length) & ": <property type, " & TypeName(item) & ", not representable as string")
                                                End Try
                                            Else
                                                If TypeOf (item) Is String Then
                                                    Try
                                                        SB.AppendLine.Append(New String(" "c, Prop.Length) & ": " & item)
                                                    Catch ex2 As Exception
                                                        SB.Append("<property type, " & TypeName(item) & ", not representable as string>")
                                                    End Try
                                                Else
                                                    If TypeOf (item) Is Int32 OrElse TypeOf (item) Is Int64 OrElse TypeOf (item) Is Single OrElse TypeOf (item) Is Double OrElse TypeOf (item) Is Int16 OrElse TypeOf (item) Is UInt32 OrElse TypeOf (item) Is UInt64 OrElse TypeOf (item) Is UInt16 Then
                                                        Try
                                                            SB.AppendLine.Append(New String(" "c, Prop.Length) & ": " & item.ToString)
                                                        Catch ex2 As Exception
                                                            SB.Append("<property type, " & TypeName(item) & ", not representable as string>")
                                                        End Try
                                                    Else
                                                        If item Is Nothing Then
                                                            SB.Append("<not set>")
                                                        Else
                                                            Try
                                                                SB.AppendLine.Append(New String(" "c, Prop.Length) & ": <property type not representable as string>")
                                                            Catch ex2 As Exception
                                                                SB.Append("<property type, " & TypeName(item) & ", not representable as string>")
                                                            End Try
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    Else
                        SB.AppendLine.AppendLine.Append(Prop & ": ")
                        ' Single non-array values: DateTime uses the 'f' format (full date, short
                        ' time), other value types follow ': ', and strings are appended as they
                        ' are.
                        If TypeOf (GotObj) Is DateTime Then
                            Try
                                SB.Append(CType(GotObj, DateTime).ToString("f"))
                            Catch ex2 As Exception
                                SB.Append("<property type, " & TypeName(GotObj) & ", not representable as string>")
                            End Try
                        Else
                            If TypeOf (GotObj) Is ValueType Then
                                Try
                                    SB.Append(": " & GotObj.ToString)
                                Catch ex2 As Exception
                                    SB.Append("<property type, " & TypeName(GotObj) & ", not representable as string")
                                End Try
                            Else
                                If TypeOf (GotObj) Is String Then
                                    SB.Append(GotObj)
                                Else
                                    If TypeOf (GotObj) Is Int32 OrElse TypeOf (GotObj) Is Int64 OrElse TypeOf (GotObj) Is Single OrElse TypeOf (GotObj) Is Double OrElse TypeOf (GotObj) Is Int16 OrElse TypeOf (GotObj) Is UInt32 OrElse TypeOf (GotObj) Is UInt64 OrElse TypeOf (GotObj) Is UInt16 OrElse TypeOf (GotObj) Is Byte OrElse TypeOf (GotObj) Is SByte Then
                                        Try
                                            SB.Append(GotObj.ToString)
                                        Catch ex2 As Exception
                                            SB.Append("<property type, " & TypeName(GotObj) & ", not representable as string>")
                                        End Try
                                    Else
                                        If GotObj Is Nothing Then
                                            SB.Append("<not set>")
                                        Else
                                            Try
                                                SB.Append("<property type not representable as string>")
                                            Catch ex2 As Exception
                                                SB.Append("<property type, " & TypeName(GotObj) & ", not representable as string>")
                                            End Try
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
                SB.AppendLine.AppendLine.Append(Prop & ": <unable to get value>")
                ' No data or not reportable - Just skip
            End Try
        Next
        Return SB.ToString
    End Function

    ''' <summary>
    ''' Compares the last objectclass value of the result with the given name; for {top, person,
    ''' organizationalPerson, user} that is 'user'. The search must have loaded objectclass, because
    ''' an empty value list makes the index -1 and throws. IgnoreCase compares using the current
    ''' culture; otherwise the comparison is ordinal.
    ''' </summary>
    Public Shared Function ObjectBelongsToThisClass(SR As SearchResult, objectClassName As String, Optional ByVal IgnoreCase As Boolean = True) As Boolean
        If SR Is Nothing Then
            Throw New ArgumentNullException("SR")
        End If
        If String.IsNullOrEmpty(objectClassName) Then
            Throw New ArgumentNullException("objectClassName")
        End If
        ' Get last class off of the schema evolution
        Dim SRObjectClassName As String = CStr(SR.Properties("objectclass").Item(SR.Properties("objectclass").Count - 1))

        If IgnoreCase AndAlso SRObjectClassName.Equals(objectClassName, StringComparison.CurrentCultureIgnoreCase) Then
            Return True
        ElseIf Not IgnoreCase AndAlso SRObjectClassName.Equals(objectClassName) Then
            Return True
        End If
        Return False
    End Function

#End Region

#Region "Nested Types"
    ''' <summary>
    ''' Result of the two Outlook Anywhere settings methods. ProxyServer is the single shared host
    ''' name, and AuthenticationType is the chosen mode as text (the member name for external, the
    ''' number for internal). PrincipalName is the Autodiscover certificate principal name, or ''.
    ''' </summary>
    Public Class OutlookAnywhereSettings
        Public ProxyServer As String
        Public PrincipalName As String
        Public AuthenticationType As String

        ''' <summary>
        ''' Thrown when servers report more than one distinct host name. Names holds the distinct
        ''' names, with an empty name included when one was reported, and NullNameCount holds how
        ''' many servers reported an empty name.
        ''' </summary>
        <Serializable>
        Public Class MultipleNamesException
            Inherits Exception

            Public Names As String()
            Public NullNameCount As Integer

            Public Sub New(foundNames As String(), Optional NullCount As Integer = 0)
                Me.New(foundNames, Nothing, NullCount)
            End Sub

            Public Sub New(foundNames As String(), innerException As Exception, Optional NullCount As Integer = 0)
                MyBase.New("Multiple names were found.  See the 'Names' field of this class for the list of names.", innerException)
                Names = foundNames
                NullNameCount = NullCount
            End Sub

            ''' <summary>
            ''' Deserialization constructor; it passes info and context on to Exception.
            ''' </summary>
            Protected Sub New(info As SerializationInfo, context As StreamingContext)
                MyBase.New(info, context)
            End Sub
        End Class

        ''' <summary>
        ''' Flag values combine bitwise; for example 8194 is Negotiate plus Ntlm. The settings
        ''' methods test each candidate's bit against every server's combined value.
        ''' </summary>
        <Flags>
        Public Enum IISAuthenticationMode As Integer
            Unknown = 0
            Basic = 1
            Ntlm = 2
            Negotiate = 8192
        End Enum
    End Class

    ''' <summary>
    ''' Result returned and cached by SystemMailboxDetailsFromDatabase. Its Friend fields can be
    ''' written only from inside this assembly. When HadError is True only Lasterror carries
    ''' meaning.
    ''' </summary>
    Public Class SystemMailboxDetails
        Friend _Lasterror As Exception
        Friend _systemMailboxGuid As Guid
        Friend _systemMailboxLegDn As String
        Friend _systemMailboxServerSite As String
        Friend _systemMailboxServers As String()
        Friend _systemMailboxServerLegDN As String
        Friend _systemMailboxServerDistinguishedName As String
        Friend _systemMailboxDatabaseDistinguishedName As String
        Friend _systemMailboxServer As DirectoryEntry
        Friend _exchangeProxyServerForOutlookAnywhere As String
        Friend _exchangeProxyServerAuthType As String
        Friend _sansFromCert As Object

        ''' <summary>
        ''' The Friend constructor means outside code receives instances only from this assembly.
        ''' The site starts as '' and is replaced only by a non-empty msExchServerSite.
        ''' </summary>
        Friend Sub New()
            _Lasterror = Nothing
            _systemMailboxServerSite = ""
        End Sub

        Public ReadOnly Property Lasterror As Exception
            Get
                Return _Lasterror
            End Get
        End Property

        ''' <summary>
        ''' True exactly when a lookup stored its exception; check this before reading the other
        ''' properties.
        ''' </summary>
        Public ReadOnly Property HadError As Boolean
            Get
                If _Lasterror Is Nothing Then
                    Return False
                Else
                    Return True
                End If
            End Get
        End Property

        ''' <summary>
        ''' Returns the Guid boxed as an Object; it is Guid.Empty when the GC search was skipped.
        ''' </summary>
        Public ReadOnly Property SystemMailboxGuid As Object
            Get
                Return _systemMailboxGuid
            End Get
        End Property

        Public ReadOnly Property SystemMailboxLegDn As String
            Get
                Return _systemMailboxLegDn
            End Get
        End Property

        Public ReadOnly Property SystemMailboxServerSite As String
            Get
                Return _systemMailboxServerSite
            End Get
        End Property

        ''' <summary>
        ''' FQDNs of the site's CAS servers, or of the owning server alone. The value is Nothing
        ''' when the site attribute was empty or the serial matched 'ersion 8'.
        ''' </summary>
        Public ReadOnly Property SystemMailboxServers As String()
            Get
                Return _systemMailboxServers
            End Get
        End Property

        Public ReadOnly Property SystemMailboxServerLegDN As String
            Get
                Return _systemMailboxServerLegDN
            End Get
        End Property

        Public ReadOnly Property SystemMailboxServerDistinguishedName As String
            Get
                Return _systemMailboxServerDistinguishedName
            End Get
        End Property

        Public ReadOnly Property SystemMailboxDatabaseDistinguishedName As String
            Get
                Return _systemMailboxDatabaseDistinguishedName
            End Get
        End Property

        ''' <summary>
        ''' The owning server's DirectoryEntry. The instance is cached, so every caller asking about
        ''' this database receives this same object.
        ''' </summary>
        Public ReadOnly Property SystemMailboxServer As DirectoryEntry
            Get
                Return _systemMailboxServer
            End Get
        End Property

        ''' <summary>
        ''' Settable by callers; SystemMailboxDetailsFromDatabase does not fill it.
        ''' </summary>
        Public Property ExchangeProxyServerForOutlookAnywhere As String
            Get
                Return _exchangeProxyServerForOutlookAnywhere
            End Get
            Set(value As String)
                _exchangeProxyServerForOutlookAnywhere = value
            End Set
        End Property

        Public Property ExchangeProxyServerAuthType As String
            Get
                Return _exchangeProxyServerAuthType
            End Get
            Set(value As String)
                _exchangeProxyServerAuthType = value
            End Set
        End Property

        Public Property SANsFromCert As Object
            Get
                Return _sansFromCert
            End Get
            Set(value As Object)
                _sansFromCert = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' HRESULT values compared against DirectoryServicesCOMException.ErrorCode. GroupTypeNotAllowed
    ''' and DeviceAttachedIsNotWorking share -2147024865, so turning that number back into a name
    ''' may give either one.
    ''' </summary>
    Public Enum ErrorCode As Integer
        None = 0
        ObjectAlreadyExist = -2147019886
        GroupTypeNotAllowed = -2147024865
        ServerIsNotOperational = -2147016646
        LogOnFailedUnknownUserNameOrBadPassword = -2147023570
        AnOperationErrorOccur = -2147016672
        NoSuchObjectOnServer = -2147016656
        ConstraintViolationOccur = -2147016657
        ServerIsUnwillingToProcessRequest = -2147016651
        GeneralAccessDeniedError = -2147024891
        DeviceAttachedIsNotWorking = -2147024865
        ReferralWasReturnedFromServer = -2147016661
    End Enum

    ''' <summary>
    ''' Values equal the release year. The Exch* names are aliases of the Ex* ones, so either
    ''' spelling reaches the same Select Case arm.
    ''' </summary>
    Public Enum ModernExchangeVersions As Integer
        Ex2013 = 2013
        Ex2016 = 2016
        Ex2019 = 2019
        Exch2013 = Ex2013
        Exch2016 = Ex2016
        Exch2019 = Ex2019
    End Enum

    ''' <summary>
    ''' Member names serve as cn values through ToString in GetOutlookProviderMSSTD, so renaming a
    ''' member changes which directory object is found.
    ''' </summary>
    Public Enum OutlookProviders As Integer
        EXCH = 0
        EXPR = 1
        WEB = 2
    End Enum

    ''' <summary>
    ''' Written unchanged to userAccountControl by CreateAccount.
    ''' </summary>
    Public Enum UserStatus As Integer
        None = 0
        Enable = 544
        Disable = 546
    End Enum
#End Region

#Region "Network-Specific Structures"
    ''' <summary>
    ''' Layout that WSAStartup fills in. The two description strings are fixed-length in-line
    ''' buffers of WSADESCRIPTION_LEN + 1 characters each.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> Private Structure WSADATA
        Dim wVersion As Short
        Dim wHighVersion As Short
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=WSADESCRIPTION_LEN + 1)> Dim szDescription As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=WSADESCRIPTION_LEN + 1)> Dim szSystemStatus As String
        Dim iMaxSockets As Integer
        Dim iMaxUdpDg As Integer
        Dim lpVenderInfo As IntPtr
    End Structure
    Private Const WSADESCRIPTION_LEN As Integer = 256
    ''' <summary>
    ''' Mirrors the 16-byte IPv4 socket address: 2-byte family, 2-byte port, 4-byte address and 8
    ''' bytes of padding, so Marshal.SizeOf gives 16. VB structures are laid out sequentially by
    ''' default.
    ''' </summary>
    Private Structure SockAddr
        Dim Family As Short
        Dim Port As Short
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Dim Addr() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Dim Zero() As Byte
    End Structure
    ''' <summary>
    ''' One entry of the array passed to DsAddressToSiteNames: a pointer to an unmanaged SockAddr
    ''' plus its length in bytes.
    ''' </summary>
    Private Structure SOCKET_ADDRESS
        Dim lpSockaddr As IntPtr
        Dim iSockaddrLength As Integer
    End Structure
#End Region

#Region "Network-Specific External Function Calls"
    ''' <summary>
    ''' CharSet.Ansi binds the ANSI form of WSAStringToAddress. The parsed address is written into
    ''' socketAddress, and socketAddressSize carries the buffer size.
    ''' </summary>
    <DllImport("ws2_32.dll", CharSet:=CharSet.Ansi, SetLastError:=True)> Private Overloads Shared Function WSAStringToAddress(ByVal addressString As String, _
    ByVal addressfamily As System.Net.Sockets.AddressFamily, _
    ByVal lpProtocolInfo As IntPtr, _
    ByRef socketAddress As SockAddr, _
    ByRef socketAddressSize As Integer) As Integer
    End Function

    <DllImport("ws2_32.dll", EntryPoint:="WSAGetLastError", ExactSpelling:=True)> Private Overloads Shared Function WSAGetLastError() As Integer
    End Function
#End Region

#Region "AD Site Serialization From IP"
    ''' <summary>
    ''' Starts Winsock so that WSAStringToAddress can be called; GetADSite pairs each successful
    ''' start with WSACleanup.
    ''' </summary>
    <DllImport("wsock32")> _
    Private Shared Function WSAStartup(ByVal wVersionRequired As Integer, _
         ByRef lpWSADATA As WSADATA) As Integer
    End Function
    <DllImport("wsock32")> _
    Private Shared Function WSACleanup() As Integer
    End Function
    ''' <summary>
    ''' Returns in SiteNames a pointer to an array of site-name pointers, one per input address,
    ''' which must be released with NetApiBufferFree. CharSet.Auto selects the Unicode form on
    ''' current Windows, which matches the PtrToStringAuto read in GetADSite.
    ''' </summary>
    <DllImport("netapi32.dll", CharSet:=CharSet.Auto)> _
    Private Shared Function DsAddressToSiteNames(ByVal ComputerName As String, _
    ByVal EntryCount As Integer, ByVal SocketAddresses() As SOCKET_ADDRESS, _
    ByRef SiteNames As IntPtr) As Integer
    End Function
    <DllImport("netapi32.dll")> _
        Private Shared Function NetApiBufferFree(ByVal Buffer As IntPtr) As Integer
    End Function
#End Region


End Class
