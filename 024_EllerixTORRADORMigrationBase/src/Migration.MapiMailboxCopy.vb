' Sets up and runs the MAPI copy of one mailbox from a source Exchange organisation to a target,
' where either side may be on-premises Exchange or Office 365. The one method first works out each
' mailbox's X500 address and store DN, then credentials: a fixed account, or the first Office 365
' service account this process can claim. Next it picks a client access server per side from the
' load-balancing settings and records the chosen connection details in each recipient's
' AdditionalProperties. Those values configure the shared _MapiClass, which then builds profiles,
' logs on and copies the data. Afterwards it writes delegate and metrics logs, updates a .dat
' properties file and tags mailboxes that hold delegates; early exits set shouldReturn True.
Imports Ellerix.TORRADORCommon.[Shared]
Imports Ellerix.CommonClasses.Exchange.Migration
Imports Ellerix.CommonClasses.SolutionSettingsManager
Imports Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings.Utility
Imports System.DirectoryServices
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon.DomainObjects.MigrationType
Imports Ellerix.TORRADORCommon.EnumAndConstant
Imports System.Xml.Serialization
Imports System.IO
Imports Ellerix.TORRADORCommon
Imports System.Net
Imports Ellerix.TORRADORCommon.HelperClass
Imports Mapi.NET.Wrappers
Imports Mapi.NET
Imports System.Xml
Imports System.Text
Imports System.Threading
Imports System.Management.Automation
Imports System.Security
Imports System.Security.Principal
Imports Ellerix.TORRADORCommon.EllerixADHelperClass
Imports Ellerix.CommonClasses
Imports Microsoft.Win32
Imports System.Reflection
Imports Ellerix.TORRADORCommon.Exceptions
Imports Ellerix.MSOLHelper
Imports Ellerix.TORRADORCommon.CSVParserObjects
Imports Ellerix.MSOL
Imports System.Net.Mail
Imports System.Management.Automation.Runspaces
Imports Mapi.NET.ICSWrappers
Imports Ellerix.TORRADORCommon.PowershellHelperClass
Imports System.Text.RegularExpressions
Imports Ellerix.TORRADORCommon.Logging
Imports Ellerix.TORRADORCommon.HelperClass.SANinfo
Imports System.Security.Cryptography
Imports Ellerix.CommonClasses.Exchange.Migration.MailboxMigration

Partial Public Class Migration
    Implements IDisposable

    ''' <summary>
    ''' Returns a RunState together with shouldReturn. Every early exit sets shouldReturn True,
    ''' while the skip return and the final fall-through leave it False. sMbx and tMbx are ByRef, so
    ''' the caller gets the Mailbox objects as soon as they are built here, failed runs included.
    ''' SrcMailStore and TrgMailStore supply store legacyExchangeDNs for the non-Office 365 sides;
    ''' in a flipped intra-org move their roles are swapped.
    ''' </summary>
    Private Function DoMigration_DoMAPI(ByVal Selection As MigrationSelection, ByRef sMbx As Mailbox, ByRef tMbx As Mailbox, SrcMailStore As ExStoreDB, TrgMailStore As ExStoreDB, ByRef shouldReturn As Boolean) As RunState
        'Begin MAPI Migration Section

        shouldReturn = False
        ' A noldap flag on a recipient makes its X500 come straight from the recipient record
        ' instead of a lookup. Either flag also skips the whole profile-creation block later,
        ' which leaves res as Nothing, so the run ends in the 'Could not create MAPI profiles'
        ' branch.
        Dim srcNoLDAP As Boolean = False
        Dim trgNoLDAP As Boolean = False
        If Selection.SourceRecipient.AdditionalProperties.ContainsKey("noldap") Then
            ' CBool turns the stored noldap value into a Boolean; the ContainsKey check keeps an
            ' absent key at False.
            srcNoLDAP = CBool(Selection.SourceRecipient.AdditionalProperties("noldap"))
        End If
        If Selection.TargetRecipient.AdditionalProperties.ContainsKey("noldap") Then
            trgNoLDAP = CBool(Selection.TargetRecipient.AdditionalProperties("noldap"))
        End If

        ' Everything below depends on this option. When it is off, the method reports the skip and
        ' returns OK without touching MAPI.
        If _MigrationPackage.UISettings.UIDataMigrationOptions.MigrateMailboxFoldersAndData Then
            'Open up Exchange secion
            Dim sourceX500 As String
            Dim sourceMailStore As String

            Dim targetX500 As String
            Dim targetMailStore As String


            'first setup the mapi profile

            If srcNoLDAP Then
                ' For a noldap source, the recipient's own LegacyExchangeDN is used as it stands.
                sourceX500 = Selection.SourceRecipient.LegacyExchangeDN
            Else
                ' When mailbox GUIDs are flipped in an intra-org move, the two lookups are
                ' swapped: the source X500 comes from the target lookup, and further down the
                ' target X500 comes from the source lookup.
                If (_MigrationPackage.MigrationType.IntraOrgMigration AndAlso IntraOrgMailboxGUIDsFlipped) Then
                    sourceX500 = DoMAPI_GetTargetMailboxX500(Selection)
                ElseIf _MigrationPackage.MigrationType.SourceExchangeVersion = ExchangeVersion.Office365 Then
                    ' The MsolUserMailboxData entry holds the Office 365 mailbox record, and its
                    ' legacyExchangeDN becomes the source X500.
                    Dim sourceO365UserMailbox As Office365Mailbox = CType(Selection.SourceRecipient.AdditionalProperties("MsolUserMailboxData"), Office365Mailbox)
                    sourceX500 = sourceO365UserMailbox.LegacyExchangeDN
                Else
                    sourceX500 = DoMAPI_GetSourceMailboxX500(Selection)
                End If
            End If

            If trgNoLDAP Then
                ' For a noldap target, the stored TargetLegacyExchangeDN is reused and written
                ' back unchanged a few lines down.
                targetX500 = Selection.TargetRecipient.TargetLegacyExchangeDN
            Else
                If (_MigrationPackage.MigrationType.IntraOrgMigration AndAlso IntraOrgMailboxGUIDsFlipped) Then
                    targetX500 = DoMAPI_GetSourceMailboxX500(Selection)
                ElseIf _MigrationPackage.MigrationType.TargetExchangeVersion = ExchangeVersion.Office365 Then
                    Dim targetMailboxData As Office365Mailbox
                    ' The Office 365 target mailbox record is read from the same key name as on
                    ' the source, but on the target recipient.
                    targetMailboxData = CType(Selection.TargetRecipient.AdditionalProperties("MsolUserMailboxData"), Office365Mailbox)
                    targetX500 = targetMailboxData.LegacyExchangeDN
                Else
                    targetX500 = DoMAPI_GetTargetMailboxX500(Selection)

                End If
            End If


            ' An empty target X500 means the target mailbox cannot be addressed yet. The run
            ' returns TargetMailboxNotReady rather than Failed, before any credentials or CAS are
            ' taken.
            If String.IsNullOrEmpty(targetX500) Then
                shouldReturn = True
                Return RunState.TargetMailboxNotReady
            End If

            ' The resolved X500 is stored on the recipient, so this value travels with the
            ' selection into later stages.
            Selection.TargetRecipient.TargetLegacyExchangeDN = targetX500

            ' Source store DN. For Exchange 2010, '/cn=microsoft private mdb' is appended to the
            ' store's legacyExchangeDN; for example
            ' '/o=Org/ou=Site/cn=Configuration/cn=Servers/cn=MBX1' becomes
            ' '.../cn=MBX1/cn=microsoft private mdb'. Office 365 uses the mailbox's
            ' ServerLegacyDN, a flipped intra-org move uses the target store, and every other case
            ' uses the source store unchanged.
            If _MigrationPackage.MigrationType.SourceExchangeVersion = ExchangeVersion.Exchange2010 Then
                sourceMailStore = SrcMailStore.LegacyExchangeDn & "/cn=microsoft private mdb"
            ElseIf _MigrationPackage.MigrationType.SourceExchangeVersion = ExchangeVersion.Office365 Then
                sourceMailStore = CType(Selection.SourceRecipient.AdditionalProperties("MsolUserMailboxData"), Office365Mailbox).ServerLegacyDN
            ElseIf _MigrationPackage.MigrationType.IntraOrgMigration AndAlso IntraOrgMailboxGUIDsFlipped Then
                sourceMailStore = TrgMailStore.LegacyExchangeDn
            Else
                sourceMailStore = SrcMailStore.LegacyExchangeDn
            End If

            ' Target store DN mirrors the source logic. A flipped intra-org move uses the source
            ' store, Office 365 appends '/cn=Microsoft Private MDB' to the mailbox's
            ' ServerLegacyDN, and every other target uses the target store's legacyExchangeDN
            ' unchanged.
            If (_MigrationPackage.MigrationType.IntraOrgMigration AndAlso IntraOrgMailboxGUIDsFlipped) Then
                targetMailStore = SrcMailStore.LegacyExchangeDn
            ElseIf (_MigrationPackage.MigrationType.TargetExchangeVersion = ExchangeVersion.Office365) Then
                Dim targetMailboxData As Office365Mailbox
                targetMailboxData = CType(Selection.TargetRecipient.AdditionalProperties("MsolUserMailboxData"), Office365Mailbox)
                targetMailStore = targetMailboxData.ServerLegacyDN & "/cn=Microsoft Private MDB"
            Else
                targetMailStore = TrgMailStore.LegacyExchangeDn
            End If

            ' A configured MAPI account is used for any non-Office 365 source. The status line
            ' shows the password only as asterisks of the same length; an 8-character password
            ' appears as '********'.
            If _MigrationPackage.MigrationType.SourceExchangeVersion <> ExchangeVersion.Office365 AndAlso Not String.IsNullOrEmpty(MigrationPackage.SourceEnvironment.MapiAccount) Then
                StatusEvent(Selection, "Using '" & MigrationPackage.SourceEnvironment.MapiAccount & "' with password '" & New String("*"c, MigrationPackage.SourceEnvironment.MapiPassword.Length) & "' for authentication to the source Exchange server.", True, 200, Nothing)
                _sourceMapiCreds = New NetworkCredential(
                MigrationPackage.SourceEnvironment.MapiAccount,
                MigrationPackage.SourceEnvironment.MapiPassword)
            ElseIf _MigrationPackage.MigrationType.SourceExchangeVersion = ExchangeVersion.Office365 Then
                ' For an Office 365 source, service accounts are tried in list order until one can
                ' be claimed. The password is not stored in the account record; it is computed
                ' from the source organisation GUID.
                For Each sa As EllerixOffice365ServiceAccount In MigrationPackage.SourceOffice365Info.ServiceAccounts
                    Try
                        Dim locksuccess As Boolean = False
                        ' The named mutex acts as a claim on the account. locksuccess is True only
                        ' when this call created the mutex of that name, meaning no other open
                        ' handle to it existed. Any exception while claiming is swallowed, and the
                        ' loop moves on to the next account.
                        Dim accountClaimMutex As New Mutex(True, "Ellerix.Office365.Source.SALogon." & sa.Username, locksuccess)
                        If locksuccess Then
                            _sourceMapiCreds = New NetworkCredential(
                            sa.UPN,
                            PowershellProxyInstance.Office365CalculatedPassword(New Guid(MigrationPackage.SourceEnvironment.ExchangeOrgInfo.OrgGUID)))
                            StatusEvent(Selection, "Using Source Office365 SA Account '" & sa.Username & "'", True, 3650001, Nothing)
                            Exit For
                        Else
                            ' Reset on every failed claim, so _sourceMapiCreds ends as Nothing
                            ' when no account could be taken. The Office 365 source check further
                            ' down then returns Failed.
                            _sourceMapiCreds = Nothing
                        End If
                    Catch ex As Exception

                    End Try
                Next
            End If

            ' Target credentials follow the same rules as the source ones. For Office 365, the
            ' separate 'Target' mutex prefix keeps target claims apart from source claims on an
            ' account with the same user name.
            If _MigrationPackage.MigrationType.TargetExchangeVersion <> ExchangeVersion.Office365 AndAlso Not String.IsNullOrEmpty(MigrationPackage.TargetEnvironment.MapiAccount) Then
                StatusEvent(Selection, "Using '" & MigrationPackage.TargetEnvironment.MapiAccount & "' with password '" & New String("*"c, MigrationPackage.TargetEnvironment.MapiPassword.Length) & "' for authentication to the target Exchange server.", True, 200, Nothing)
                _targetMapiCreds = New NetworkCredential(
                MigrationPackage.TargetEnvironment.MapiAccount,
                MigrationPackage.TargetEnvironment.MapiPassword)
            ElseIf _MigrationPackage.MigrationType.TargetExchangeVersion = ExchangeVersion.Office365 Then
                For Each sa As EllerixOffice365ServiceAccount In MigrationPackage.TargetOffice365Info.ServiceAccounts
                    Try
                        Dim locksuccess As Boolean = False
                        ' Same claim pattern as for the source: the first account whose mutex this
                        ' call creates is used, and the loop stops there.
                        Dim accountClaimMutex As New Mutex(True, "Ellerix.Office365.Target.SALogon." & sa.Username, locksuccess)
                        If locksuccess Then
                            _targetMapiCreds = New NetworkCredential(
                            sa.UPN,
                            PowershellProxyInstance.Office365CalculatedPassword(New Guid(MigrationPackage.TargetEnvironment.ExchangeOrgInfo.OrgGUID)))
                            StatusEvent(Selection, "Using TargetOffice365 SA Account '" & sa.Username & "'", True, 36501, Nothing)
                            Exit For
                        Else
                            ' Left as Nothing when every account is taken. The Office 365 target
                            ' block below turns that into a TargetMailboxNotReady return with a
                            ' warning.
                            _targetMapiCreds = Nothing
                        End If
                    Catch ex As Exception

                    End Try
                Next
            End If

            sourceSANs = GetSANsFromCert("https://" & CType(Selection.SourceRecipient.AdditionalProperties("SourceSysMbxServer"), String) & "/autodiscover")
            ' Office 365-based targets skip this block. For an Office 365 target version,
            ' targetSANs is filled from the jump mailbox's proxy server inside the next Try.
            If Not MigrationPackage.IsOffice365BasedTarget Then
                ' Without a target FQDN, the RPC address comes from TargetSysMbxServer or is
                ' traced through the directory. The chain is homeMdb, its msExchOwningServer, that
                ' server's msExchHostServerLink, and then the entry in the link's parent container
                ' whose legacyExchangeDN equals msExchHomeServerName. Any directory error leaves
                ' the addresses unset.
                If String.IsNullOrEmpty(Selection.TargetRecipient.TargetServerFQDN) Then
                    ' A TargetSysMbxServer value becomes the RPC binding directly;
                    ' 'mbx1.example.com' gives 'ncacn_ip_tcp:mbx1.example.com'. CStr turns a
                    ' Nothing value into an empty string, which sends control to the directory
                    ' trace.
                    Dim sysMbxServer As Object = Selection.TargetRecipient.AdditionalProperties("TargetSysMbxServer")
                    If Not String.IsNullOrEmpty(CStr(sysMbxServer)) Then
                        Selection.TargetRecipient.TargetServeraddresses = New String() {String.Format("ncacn_ip_tcp:{0}", sysMbxServer)}
                    Else
                        ' msExchHomeServerName is the match key for the container search below, so
                        ' without it no address is traced.
                        Dim targetSysMbxServerName As String = LDAP.Common.GetStringProp(Selection.TargetRecipient.CurrentDirectoryObject, "msExchHomeServerName", vbCr)

                        If Not String.IsNullOrEmpty(targetSysMbxServerName) Then
                            Dim targetSysMbxDB As String = LDAP.Common.GetStringProp(Selection.TargetRecipient.CurrentDirectoryObject, "homeMdb", vbCr)
                            If Not String.IsNullOrEmpty(targetSysMbxDB) Then
                                Try
                                    ' Each hop opens, through CloneDirEntry, the DN read in the
                                    ' previous step. The nested Using blocks dispose every entry
                                    ' once the search ends or an error reaches the catch.
                                    Using dbObj As DirectoryEntry = LDAP.Common.CloneDirEntry(Selection.TargetRecipient.CurrentCoexistanceObject, targetSysMbxDB, "")
                                        Dim owningSvrDN As String = LDAP.Common.GetStringProp(dbObj, "msExchOwningServer", vbCr)
                                        If Not String.IsNullOrEmpty(owningSvrDN) Then
                                            Using targetSysMbxSvrObj As DirectoryEntry = LDAP.Common.CloneDirEntry(dbObj, owningSvrDN, "")
                                                Dim netAddress As String = LDAP.Common.GetStringProp(targetSysMbxSvrObj, "msExchHostServerLink", vbCr)
                                                If Not String.IsNullOrEmpty(netAddress) Then
                                                    Using hostServerEntry As DirectoryEntry = LDAP.Common.CloneDirEntry(targetSysMbxSvrObj, netAddress, "")
                                                        Using hostServerParent As DirectoryEntry = hostServerEntry.Parent
                                                            Using hostServerContainer As DirectoryEntry = LDAP.Common.CloneDirEntry(hostServerEntry, hostServerParent.Path, "")
                                                                ' Only the first child whose legacyExchangeDN equals
                                                                ' msExchHomeServerName sets the address, and the
                                                                ' comparison is case-sensitive under the invariant
                                                                ' culture. The FQDN itself is taken from the host
                                                                ' server entry, not from the matching child.
                                                                For Each e As DirectoryEntry In hostServerContainer.Children
                                                                    If LDAP.Common.GetStringProp(e, "legacyExchangeDN", vbCr).Equals(targetSysMbxServerName, StringComparison.InvariantCulture) Then
                                                                        Dim casFQDN As String = LDAP.Common.GetFQDNFromNetworkAddress(hostServerEntry)
                                                                        Selection.TargetRecipient.TargetServeraddresses = New String() {String.Format("ncacn_ip_tcp:{0}", casFQDN)}
                                                                        Exit For 'break out of for/next loop
                                                                    End If
                                                                Next
                                                            End Using
                                                        End Using
                                                    End Using
                                                End If
                                            End Using
                                        End If
                                    End Using
                                Catch ex As Exception
                                    'Tunnel out, nothing to worry about
                                End Try

                            End If
                        End If
                    End If
                End If

                ' The target certificate's SANs decide later which proxy address the target
                ' mailbox uses for autodiscover when source and target share a mail domain.
                targetSANs = GetSANsFromCert("https://" & Selection.TargetRecipient.TargetServerFQDN & "/autodiscover")

            End If

            ' trgExchangeVersion starts out holding the source version, and the source mailbox
            ' settings below are based on it. It is switched to the target version before tMbx is
            ' built, so every later check on it refers to the target.
            Dim trgExchangeVersion As MigrationType.ExchangeVersion = _MigrationPackage.MigrationType.SourceExchangeVersion

            ' The source Mailbox is built from the store DN and X500 chosen above. SMTP,
            ' credentials and the autodiscover host are filled in next.
            sMbx = New Mailbox(sourceMailStore, sourceX500)
            If trgExchangeVersion = ExchangeVersion.Office365 Then
                Dim sourceOffice365Mailbox As Office365Mailbox = CType(Selection.SourceRecipient.AdditionalProperties("MsolUserMailboxData"), Office365Mailbox)
                ' For an Office 365 source, SMTP is left unset when no mailbox record is cached.
                If Not sourceOffice365Mailbox Is Nothing Then
                    sMbx.SMTP = sourceOffice365Mailbox.PrimarySmtpAddress
                End If
            Else
                ' When a coexistence object exists and legacy contact mode is off, the source SMTP
                ' comes from the target side's coexistence object. Otherwise it comes from the
                ' source directory object's mail attribute.
                If Not Selection.TargetRecipient.CurrentCoexistanceObject Is Nothing AndAlso Not MigrationPackage.UISettings.UICOExistenceSettings.UseLegacyContactModeForCoexistance Then
                    sMbx.SMTP = LDAP.Common.GetStringProp(Selection.TargetRecipient.CurrentCoexistanceObject, "mail", vbCr)
                Else
                    sMbx.SMTP = LDAP.Common.GetStringProp(Selection.SourceRecipient.CurrentDirectoryObject, "mail", vbCr)

                End If
            End If
            ' The credentials chosen above go to the source autodiscover and may be Nothing here.
            sMbx.AutoDiscoverCreds = _sourceMapiCreds

            'Source logon
            If System.Text.RegularExpressions.Regex.IsMatch(trgExchangeVersion.ToString, "201[369]$") Then
                If Mapi.NET.AutoDiscoverUtils.OutlookSupportsMapiHttp() Then
                    sMbx.AutoDiscoverHostOrURL = CType(Selection.SourceRecipient.AdditionalProperties("SourceSysMbxServer"), String)
                End If
            ElseIf trgExchangeVersion = ExchangeVersion.Office365 Then
                ' For an Office 365 source, the autodiscover host or URL comes from the
                ' SourceO365AutoDiscoverUrl app setting.
                sMbx.AutoDiscoverHostOrURL = CType(HelperClass.ObtainAppSetting("SourceO365AutoDiscoverUrl", AppSettingType.Str, "Control", False, ""), String)
            End If

            If Selection.SourceRecipient.AdditionalProperties.ContainsKey("usingpwf") Then
                ' usingpwf, when present, is copied into DoNotUseSharedProfile for the source
                ' mailbox.
                sMbx.DoNotUseSharedProfile = CBool(Selection.SourceRecipient.AdditionalProperties("usingpwf"))

            End If

            ' From here on, trgExchangeVersion holds the target version, including for the ROH
            ' checks inside the next Try.
            trgExchangeVersion = _MigrationPackage.MigrationType.TargetExchangeVersion

            ' The target Mailbox is built from the target store DN and the target X500 resolved at
            ' the top.
            tMbx = New Mailbox(targetMailStore, targetX500)
            If trgExchangeVersion = ExchangeVersion.Office365 Then
                Dim targetOffice365Mailbox As Office365Mailbox = CType(Selection.TargetRecipient.AdditionalProperties("MsolUserMailboxData"), Office365Mailbox)
                If Not targetOffice365Mailbox Is Nothing Then


                    ' The primary SMTP is the default. Both this address and the source SMTP must
                    ' contain '@', because index (1) of each split is read in the domain check
                    ' below.
                    tMbx.SMTP = targetOffice365Mailbox.PrimarySmtpAddress

                    'Check the source Mailboxes domain name against the proxy addresses.  If there are any onmicrosoft.com proxy addresses, prefer to use them for autodiscover resolution of the mailboxes.
                    If targetOffice365Mailbox.PrimarySmtpAddress.Split("@")(1).Equals(sMbx.SMTP.Split("@")(1), StringComparison.OrdinalIgnoreCase) Then
                        For Each emailAddress As String In targetOffice365Mailbox.EmailAddresses
                            If emailAddress.EndsWith("onmicrosoft.com") Then
                                tMbx.SMTP = emailAddress
                                Exit For
                            End If
                        Next
                    End If
                End If
            Else
                ' An on-premises target starts from the target directory object's mail attribute.
                tMbx.SMTP = LDAP.Common.GetStringProp(Selection.TargetRecipient.CurrentDirectoryObject, "mail", vbCr)

                ' When source and target share a domain, such as both '@example.com', the target
                ' SMTP is replaced by the first proxy address whose 'autodiscover.<domain>' host
                ' appears among the target certificate's SANs. The proxyAddresses values come back
                ' as one vbCr-joined string and are split here.
                If sMbx.SMTP.Split("@")(1).Equals(tMbx.SMTP.Split("@")(1), StringComparison.OrdinalIgnoreCase) Then
                    For Each proxy As String In LDAP.Common.GetStringProp(Selection.TargetRecipient.CurrentDirectoryObject, "proxyAddresses", vbCr)?.Split(vbCr)
                        If proxy.StartsWith("smtp:", StringComparison.OrdinalIgnoreCase) Then
                            ' AddressClosure holds the candidate host, for example
                            ' 'autodiscover.corp.example.com'. Its MatchesAddress method then
                            ' serves as the predicate that Any runs over the SAN list.
                            Dim autodiscoverDNS As New AddressClosure With {.Address = String.Format("autodiscover.{0}", proxy.Split("@")(1))}
                            If targetSANs.SANs.Any(AddressOf autodiscoverDNS.MatchesAddress) Then
                                tMbx.SMTP = proxy
                                Exit For
                            End If
                        End If
                    Next
                End If
            End If

            ' Target credentials may be Nothing at this point. For an Office 365 target, the check
            ' after the jump mailbox setup refuses to continue in that case.
            tMbx.AutoDiscoverCreds = _targetMapiCreds

            'Target logon
            If System.Text.RegularExpressions.Regex.IsMatch(trgExchangeVersion.ToString, "201[369]$") Then
                If Mapi.NET.AutoDiscoverUtils.OutlookSupportsMapiHttp() Then
                    tMbx.AutoDiscoverHostOrURL = CType(Selection.TargetRecipient.AdditionalProperties("TargetSysMbxServer"), String)
                End If
            ElseIf trgExchangeVersion = ExchangeVersion.Office365 Then
                ' For an Office 365 target, the autodiscover host or URL comes from the
                ' TargetO365AutoDiscoverUrl app setting.
                tMbx.AutoDiscoverHostOrURL = CType(HelperClass.ObtainAppSetting("TargetO365AutoDiscoverUrl", AppSettingType.Str, "Control", False, ""), String)
            End If


            If Selection.TargetRecipient.AdditionalProperties.ContainsKey("usingpwf") Then
                ' usingpwf on the target recipient sets DoNotUseSharedProfile for the target
                ' mailbox only.
                tMbx.DoNotUseSharedProfile = CBool(Selection.TargetRecipient.AdditionalProperties("usingpwf"))
            End If

            ''''''''''''''''''''''''''''''''''''''''''''''''''''
            '   -Select Least loaded CAS
            ''''''''''''''''''''''''''''''''''''''''''''''''''''

            If _MigrationPackage.MigrationType.SourceExchangeVersion = ExchangeVersion.Exchange2007 Then
                Using ESetSource As New SolutionSettings(_MigrationPackage.SourceEnvironment.DomainController.DomainControllerName,
                CInt(_MigrationPackage.SourceEnvironment.DomainController.LdapPort),
                _MigrationPackage.SourceEnvironment.DomainController.UserName,
                _MigrationPackage.SourceEnvironment.DomainController.Domain,
                _MigrationPackage.SourceEnvironment.DomainController.Password)
                    ' Settings are looked up under the ProductName of the running process, then in
                    ' its ThisHost container, then in that container's CAS container.
                    Using pContainer As SolutionSettings.ProductContainer = ESetSource.Products.Product(Process.GetCurrentProcess.MainModule.FileVersionInfo.ProductName)
                        Using hostObj As SolutionSettings.WorkstationContainer = pContainer.ThisHost
                            Dim srcMbxServerSite As String = CType(Selection.SourceRecipient.AdditionalProperties("SourceSysMbxServerSite"), String)
                            ' Reduces the site DN to its name. For example,
                            ' 'cn=SiteA,cn=Sites,cn=Configuration,...' gives 'SiteA': the three
                            ' characters of 'cn=' are skipped and the text stops before the first
                            ' ',cn='. A value without ',cn=' produces a negative length, and
                            ' Substring throws.
                            srcMbxServerSite = srcMbxServerSite.Substring(3, srcMbxServerSite.IndexOf(",cn=", StringComparison.OrdinalIgnoreCase) - 3)
                            Using casLoadBalancer As SolutionSettings.CASLoadBalancingContainer = hostObj.CASContainer
                                Using lbSiteEntry As SolutionSettings.CASLoadBalancedSite = casLoadBalancer.GetChildObject(srcMbxServerSite)
                                    ' A site flagged to use its CAS array puts the array name into
                                    ' SourceSysMbxServer and into the server DN. No SourceCASEntry
                                    ' is recorded in this case, so no use count is kept for it.
                                    If lbSiteEntry.MustUseCASArray Then
                                        Selection.SourceRecipient.AdditionalProperties("SourceSysMbxServer") = lbSiteEntry.CASArrayToUse
                                        Dim mbxSrvDN As String = CType(Selection.SourceRecipient.AdditionalProperties("SourceSysMbxServerDN"), String)
                                        ' Everything after the last '=' is replaced. For example,
                                        ' '/o=Org/.../cn=Servers/cn=MBX1' with the array
                                        ' 'casarray.example.com' becomes
                                        ' '/o=Org/.../cn=Servers/cn=casarray.example.com'.
                                        mbxSrvDN = mbxSrvDN.Substring(0, mbxSrvDN.LastIndexOf("="c)) & "=" & lbSiteEntry.CASArrayToUse
                                        Selection.SourceRecipient.AdditionalProperties("SourceSysMbxServerDN") = mbxSrvDN
                                        StatusEvent(Selection, "Exchange Connection Detail: Using CAS Array '" & lbSiteEntry.CASArrayToUse & "' in the '" & srcMbxServerSite & "' Site for Source Exchange since no direct CAS connections could be made.", True, 200, Nothing)
                                    Else
                                        ' Asks the site for its least used Exchange 2007 CAS. The
                                        ' result is Nothing when none can be offered.
                                        Dim entry As SolutionSettings.CASLoadBalancedEntry = lbSiteEntry.GetLeastUsedCAS(ExServerVersion.Exchange2007)
                                        If entry Is Nothing Then
                                            ' Builds one status line per CAS for the error
                                            ' message. A CAS is listed as unavailable when its
                                            ' Unreachable time is less than UnreachableCASTimeout
                                            ' minutes ago; with a 30-minute timeout, a CAS marked
                                            ' 10 minutes ago shows 'Unavailable=True'. Errors
                                            ' while listing are ignored, so the main error is
                                            ' still raised.
                                            Dim sb As New StringBuilder
                                            Try
                                                For Each obj As SolutionSettings.CASLoadBalancedEntry In lbSiteEntry.Children
                                                    Dim tspn As TimeSpan = Now.Subtract(obj.Unreachable)
                                                    If tspn.TotalMinutes < ObtainAppSetting("UnreachableCASTimeout", AppSettingType.Int, "Control", False, "") Then
                                                        sb.AppendLine("Status info for " & obj.FQDN & " is as follows: Version=" & obj.ExchangeVersion.ToString & "; Excluded=" & obj.Excluded & "; Unavailable=True; Unavailable Since=" & obj.Unreachable.ToString("f"))
                                                    Else
                                                        sb.AppendLine("Status info for " & obj.FQDN & " is as follows: Version=" & obj.ExchangeVersion.ToString & "; Excluded=" & obj.Excluded & "; Unavailable=False")
                                                    End If
                                                Next
                                            Catch ex As Exception

                                            End Try
                                            ErrorEvent(Selection, "Unable to get a Source Environment CAS for migration.  Either all CASs for the site '" & srcMbxServerSite & "' have been excluded, or have previously failed connection attempts.  Migration of this mailbox cannot continue." & vbNewLine + sb.ToString, Nothing, True)
                                            shouldReturn = True
                                            Return RunState.Failed
                                        End If
                                        ' The chosen CAS replaces the source server name and the
                                        ' last RDN value of the server DN. It also becomes
                                        ' SourceCASEntry, whose UseCount the failure,
                                        ' logon-failure and completion paths further down
                                        ' decrement.
                                        Selection.SourceRecipient.AdditionalProperties("SourceSysMbxServer") = entry.FQDN
                                        Dim mbxSrvDN As String = CType(Selection.SourceRecipient.AdditionalProperties("SourceSysMbxServerDN"), String)
                                        mbxSrvDN = mbxSrvDN.Substring(0, mbxSrvDN.LastIndexOf("="c)) & "=" & entry.FQDN
                                        Selection.SourceRecipient.AdditionalProperties("SourceSysMbxServerDN") = mbxSrvDN

                                        StatusEvent(Selection, "Exchange Connection Detail: Using CAS '" & entry.FQDN & "' for Source Exchange connection.", True, 200, Nothing)
                                        SourceCASEntry = entry
                                    End If
                                End Using
                            End Using
                        End Using
                    End Using
                End Using
            End If

            ' For 2013, 2016 and 2019 sources, a CAS is always chosen by least use, with no
            ' CAS-array branch. Its connection style is recorded in Source* properties that the
            ' ROH setup inside the next Try reads.
            If System.Text.RegularExpressions.Regex.IsMatch(_MigrationPackage.MigrationType.SourceExchangeVersion.ToString, "201[369]$") Then
                Selection.SourceRecipient.AdditionalProperties("TargetExProxy") = ""
                Selection.SourceRecipient.AdditionalProperties("SourceMsstd") = ""

                Using productSettings As New SolutionSettings(_MigrationPackage.SourceEnvironment.DomainController.DomainControllerName,
                CInt(_MigrationPackage.SourceEnvironment.DomainController.LdapPort),
                _MigrationPackage.SourceEnvironment.DomainController.UserName,
                _MigrationPackage.SourceEnvironment.DomainController.Domain,
                _MigrationPackage.SourceEnvironment.DomainController.Password)
                    Using pDetails As SolutionSettings.ProductContainer = productSettings.Products.Product(Process.GetCurrentProcess.MainModule.FileVersionInfo.ProductName)
                        Using hostObj As SolutionSettings.WorkstationContainer = pDetails.ThisHost
                            ' Same site-name reduction as in the Exchange 2007 block, for example
                            ' 'cn=SiteA,cn=Sites,...' gives 'SiteA'.
                            Dim srcMbxServerSite As String = CType(Selection.SourceRecipient.AdditionalProperties("SourceSysMbxServerSite"), String)
                            srcMbxServerSite = srcMbxServerSite.Substring(3, srcMbxServerSite.IndexOf(",cn=", StringComparison.OrdinalIgnoreCase) - 3)
                            Using casLoadBalancer As SolutionSettings.CASLoadBalancingContainer = hostObj.CASContainer
                                Using lbSiteEntry As SolutionSettings.CASLoadBalancedSite = casLoadBalancer.GetChildObject(srcMbxServerSite)

                                    ' The CAS version requested maps as follows: source 2013 asks
                                    ' for 2010, 2016 for 2013, and 2019 for 2016. Only these three
                                    ' versions reach this block, so Unknown is never passed on.
                                    Dim casServerVersion As ExServerVersion = ExServerVersion.Unknown
                                    Select Case _MigrationPackage.MigrationType.SourceExchangeVersion
                                        Case ExchangeVersion.Exchange2013
                                            casServerVersion = ExServerVersion.Exchange2010
                                        Case ExchangeVersion.Exchange2016
                                            casServerVersion = ExServerVersion.Exchange2013
                                        Case ExchangeVersion.Exchange2019
                                            casServerVersion = ExServerVersion.Exchange2016
                                    End Select


                                    ' A Nothing result produces the same per-CAS availability
                                    ' report and a Failed return as the Exchange 2007 block.
                                    Dim entry As SolutionSettings.CASLoadBalancedEntry = lbSiteEntry.GetLeastUsedCAS(casServerVersion)
                                    If entry Is Nothing Then
                                        Dim sb As New StringBuilder
                                        Try
                                            For Each obj As SolutionSettings.CASLoadBalancedEntry In lbSiteEntry.Children
                                                Dim tspn As TimeSpan = Now.Subtract(obj.Unreachable)
                                                If tspn.TotalMinutes < ObtainAppSetting("UnreachableCASTimeout", AppSettingType.Int, "Control", False, "") Then
                                                    sb.AppendLine("Status info for " & obj.FQDN & " is as follows: Version=" & obj.ExchangeVersion.ToString & "; Excluded=" & obj.Excluded & "; Unavailable=True; Unavailable Since=" & obj.Unreachable.ToString("f"))
                                                Else
                                                    sb.AppendLine("Status info for " & obj.FQDN & " is as follows: Version=" & obj.ExchangeVersion.ToString & "; Excluded=" & obj.Excluded & "; Unavailable=False")
                                                End If
                                            Next
                                        Catch ex As Exception

                                        End Try

                                        ErrorEvent(Selection, "Unable to get a Source Environment CAS for migration.  Either all CASs for the site '" & srcMbxServerSite & "' have been excluded, or have previously failed connection attempts.  Migration of this mailbox cannot continue." & vbNewLine + sb.ToString, Nothing, True)
                                        shouldReturn = True
                                        Return RunState.Failed
                                    End If
                                    ' Three connection styles are checked in this order: a
                                    ' hijacked name resolved to a fixed IP, a certificate name, or
                                    ' the plain CAS FQDN. Only the first sets SourceHijackIP, and
                                    ' a non-Nothing SourceHijackIP is what enables the DNS
                                    ' replacement in the MAPI class later; the other two styles
                                    ' set it to Nothing.
                                    If entry.UseHijack Then
                                        Selection.SourceRecipient.AdditionalProperties("SourceExProxy") = entry.HijackedName
                                        Selection.SourceRecipient.AdditionalProperties("SourceMsstd") = entry.CertificatePrincipalName
                                        ' The auth type is parsed by name, ignoring case, from the
                                        ' CAS entry into ROHAuthMode. A name with no matching
                                        ' member throws here.
                                        Selection.SourceRecipient.AdditionalProperties("SourceROHAuthType") = [Enum].Parse(GetType(ROHAuthMode), entry.OutlookAnywhereAuthType.ToString, True)
                                        Selection.SourceRecipient.AdditionalProperties("SourceHijackIP") = entry.HijackedIP
                                        Selection.SourceRecipient.AdditionalProperties("SourceUseSSL") = True
                                        StatusEvent(Selection, "Exchange Connection Detail: Using DNS Hijacked name of '" & entry.HijackedName & "' to connection to CAS (" & entry.Name & "@[" & entry.HijackedIP.ToString & "]) for Source Exchange connections.", True, 200, Nothing)
                                    ElseIf entry.MustUseCertificateName Then
                                        Selection.SourceRecipient.AdditionalProperties("SourceExProxy") = entry.CertificateNameToUse
                                        Selection.SourceRecipient.AdditionalProperties("SourceMsstd") = entry.CertificatePrincipalName
                                        Selection.SourceRecipient.AdditionalProperties("SourceROHAuthType") = [Enum].Parse(GetType(ROHAuthMode), entry.OutlookAnywhereAuthType.ToString, True)
                                        Selection.SourceRecipient.AdditionalProperties("SourceHijackIP") = Nothing
                                        Selection.SourceRecipient.AdditionalProperties("SourceUseSSL") = True
                                        StatusEvent(Selection, "Exchange Connection Detail: Using CAS '" & entry.Name & "' for Source Exchange connection.", True, 200, Nothing)
                                    Else
                                        Selection.SourceRecipient.AdditionalProperties("SourceExProxy") = entry.FQDN
                                        Selection.SourceRecipient.AdditionalProperties("SourceROHAuthType") = [Enum].Parse(GetType(ROHAuthMode), entry.OutlookAnywhereAuthType.ToString, True)
                                        Selection.SourceRecipient.AdditionalProperties("SourceHijackIP") = Nothing
                                        ' With the plain FQDN style, SSL follows the entry.
                                        ' SourceMsstd, the certificate principal name, is set only
                                        ' when SSL is required; otherwise it keeps the empty
                                        ' string set at the start of this block.
                                        Selection.SourceRecipient.AdditionalProperties("SourceUseSSL") = entry.SSLRequired
                                        If entry.SSLRequired Then
                                            Selection.SourceRecipient.AdditionalProperties("SourceMsstd") = entry.CertificatePrincipalName
                                        End If
                                        StatusEvent(Selection, "Exchange Connection Detail: Using CAS '" & entry.Name & "' for Source Exchange connection.", True, 200, Nothing)
                                    End If

                                    ' The chosen CAS also becomes the source mailbox's
                                    ' autodiscover host, replacing any value set earlier.
                                    SourceCASEntry = entry

                                    If Not SourceCASEntry Is Nothing Then
                                        sMbx.AutoDiscoverHostOrURL = SourceCASEntry.FQDN
                                    End If

                                End Using
                            End Using
                        End Using
                    End Using
                End Using
            End If

            'Must select Target CAS here because we've a full migration class and can test the mailboxes before any connection information is set
            Selection.TargetRecipient.AdditionalProperties("SourceMsstd") = ""
            ' TargetMsstd is cleared before target CAS selection, so a plain non-SSL target CAS
            ' leaves it empty.
            Selection.TargetRecipient.AdditionalProperties("TargetMsstd") = ""
            ' Exchange 2007 target: the same CAS-array or least-used-CAS choice as for the source,
            ' read from the target directory's settings.
            If _MigrationPackage.MigrationType.TargetExchangeVersion = ExchangeVersion.Exchange2007 Then
                Using ESet As New SolutionSettings(_MigrationPackage.TargetEnvironment.DomainController.DomainControllerName,
                CInt(_MigrationPackage.TargetEnvironment.DomainController.LdapPort),
                _MigrationPackage.TargetEnvironment.DomainController.UserName,
                _MigrationPackage.TargetEnvironment.DomainController.Domain,
                _MigrationPackage.TargetEnvironment.DomainController.Password)
                    Using pContainer As SolutionSettings.ProductContainer = ESet.Products.Product(Process.GetCurrentProcess.MainModule.FileVersionInfo.ProductName)
                        Using hostObj As SolutionSettings.WorkstationContainer = pContainer.ThisHost
                            Dim trgMbxServerSite As String = CType(Selection.TargetRecipient.AdditionalProperties("TargetSysMbxServerSite"), String)
                            ' Reduces the target site DN to its name, for example
                            ' 'cn=SiteB,cn=Sites,...' gives 'SiteB'.
                            trgMbxServerSite = trgMbxServerSite.Substring(3, trgMbxServerSite.IndexOf(",cn=", StringComparison.OrdinalIgnoreCase) - 3)
                            Using casLoadBalancer As SolutionSettings.CASLoadBalancingContainer = hostObj.CASContainer
                                Using lbSiteEntry As SolutionSettings.CASLoadBalancedSite = casLoadBalancer.GetChildObject(trgMbxServerSite)
                                    If lbSiteEntry.MustUseCASArray Then
                                        ' The CAS-array case records no TargetCASEntry, so no
                                        ' target use count is kept.
                                        Selection.TargetRecipient.AdditionalProperties("TargetSysMbxServer") = lbSiteEntry.CASArrayToUse
                                        Dim trgSrvDN As String = CType(Selection.TargetRecipient.AdditionalProperties("TargetSysMbxServerDN"), String)
                                        trgSrvDN = trgSrvDN.Substring(0, trgSrvDN.LastIndexOf("="c)) & "=" & lbSiteEntry.CASArrayToUse
                                        Selection.TargetRecipient.AdditionalProperties("TargetSysMbxServerDN") = trgSrvDN
                                        StatusEvent(Selection, "Exchange Connection Detail: Using CAS Array '" & lbSiteEntry.CASArrayToUse & "' in the '" & trgMbxServerSite & "' Site for Target Exchange since no direct CAS connections could be made.", True, 200, Nothing)
                                    Else
                                        ' Asks the target site for its least used Exchange 2007
                                        ' CAS; a Nothing result fails the run after the
                                        ' availability report.
                                        Dim entry As SolutionSettings.CASLoadBalancedEntry = lbSiteEntry.GetLeastUsedCAS(ExServerVersion.Exchange2007)
                                        If entry Is Nothing Then
                                            Dim sb As New StringBuilder
                                            Try
                                                For Each obj As SolutionSettings.CASLoadBalancedEntry In lbSiteEntry.Children
                                                    Dim tspn As TimeSpan = Now.Subtract(obj.Unreachable)
                                                    If tspn.TotalMinutes < ObtainAppSetting("UnreachableCASTimeout", AppSettingType.Int, "Control", False, "") Then
                                                        sb.AppendLine("Status info for " & obj.FQDN & " is as follows: Version=" & obj.ExchangeVersion.ToString & "; Excluded=" & obj.Excluded & "; Unavailable=True; Unavailable Since=" & obj.Unreachable.ToString("f"))
                                                    Else
                                                        sb.AppendLine("Status info for " & obj.FQDN & " is as follows: Version=" & obj.ExchangeVersion.ToString & "; Excluded=" & obj.Excluded & "; Unavailable=False")
                                                    End If
                                                Next
                                            Catch ex As Exception

                                            End Try
                                            ErrorEvent(Selection, "Unable to get a Target Environment CAS for migration.  Either all CASs for the site '" & trgMbxServerSite & "' have been excluded, or have previously failed connection attempts.  Migration of this mailbox cannot continue." & vbNewLine + sb.ToString, Nothing, True)
                                            shouldReturn = True
                                            Return RunState.Failed
                                        End If
                                        ' The chosen CAS replaces TargetSysMbxServer and the last
                                        ' RDN value of TargetSysMbxServerDN, and it is kept as
                                        ' TargetCASEntry for use-count tracking.
                                        Selection.TargetRecipient.AdditionalProperties("TargetSysMbxServer") = entry.FQDN
                                        Dim trgSrvDN As String = CType(Selection.TargetRecipient.AdditionalProperties("TargetSysMbxServerDN"), String)
                                        trgSrvDN = trgSrvDN.Substring(0, trgSrvDN.LastIndexOf("="c)) & "=" & entry.FQDN
                                        Selection.TargetRecipient.AdditionalProperties("TargetSysMbxServerDN") = trgSrvDN
                                        StatusEvent(Selection, "Exchange Connection Detail: Using CAS '" & entry.FQDN & "' for Target Exchange connection.", True, 200, Nothing)
                                        TargetCASEntry = entry
                                    End If
                                End Using
                            End Using
                        End Using
                    End Using
                End Using
            End If

            ' For 2013, 2016 and 2019 targets, the CAS version requested is the target's own
            ' version, unlike on the source side.
            If System.Text.RegularExpressions.Regex.IsMatch(_MigrationPackage.MigrationType.TargetExchangeVersion.ToString, "201[369]$") Then
                Selection.TargetRecipient.AdditionalProperties("TargetExProxy") = ""
                Selection.TargetRecipient.AdditionalProperties("TargetMsstd") = ""

                Using ESet As New SolutionSettings(_MigrationPackage.TargetEnvironment.DomainController.DomainControllerName,
                CInt(_MigrationPackage.TargetEnvironment.DomainController.LdapPort),
                _MigrationPackage.TargetEnvironment.DomainController.UserName,
                _MigrationPackage.TargetEnvironment.DomainController.Domain,
                _MigrationPackage.TargetEnvironment.DomainController.Password)
                    Using pDetails As SolutionSettings.ProductContainer = ESet.Products.Product(Process.GetCurrentProcess.MainModule.FileVersionInfo.ProductName)
                        Using hostObj As SolutionSettings.WorkstationContainer = pDetails.ThisHost
                            Dim trgMbxServerSite As String = CType(Selection.TargetRecipient.AdditionalProperties("TargetSysMbxServerSite"), String)
                            trgMbxServerSite = trgMbxServerSite.Substring(3, trgMbxServerSite.IndexOf(",cn=", StringComparison.OrdinalIgnoreCase) - 3)
                            Using casLoadBalancer As SolutionSettings.CASLoadBalancingContainer = hostObj.CASContainer
                                Using lbSiteEntry As SolutionSettings.CASLoadBalancedSite = casLoadBalancer.GetChildObject(trgMbxServerSite)
                                    Dim entry As SolutionSettings.CASLoadBalancedEntry = Nothing
                                    If _MigrationPackage.MigrationType.TargetExchangeVersion = ExchangeVersion.Exchange2013 Then
                                        entry = lbSiteEntry.GetLeastUsedCAS(ExServerVersion.Exchange2013)
                                    ElseIf _MigrationPackage.MigrationType.TargetExchangeVersion = ExchangeVersion.Exchange2016 Then
                                        entry = lbSiteEntry.GetLeastUsedCAS(ExServerVersion.Exchange2016)
                                    ElseIf _MigrationPackage.MigrationType.TargetExchangeVersion = ExchangeVersion.Exchange2019 Then
                                        entry = lbSiteEntry.GetLeastUsedCAS(ExServerVersion.Exchange2019)
                                    End If

                                    If entry Is Nothing Then
                                        Dim sb As New StringBuilder
                                        Try
                                            For Each obj As SolutionSettings.CASLoadBalancedEntry In lbSiteEntry.Children
                                                Dim tspn As TimeSpan = Now.Subtract(obj.Unreachable)
                                                If tspn.TotalMinutes < ObtainAppSetting("UnreachableCASTimeout", AppSettingType.Int, "Control", False, "") Then
                                                    sb.AppendLine("Status info for " & obj.FQDN & " is as follows: Version=" & obj.ExchangeVersion.ToString & "; Excluded=" & obj.Excluded & "; Unavailable=True; Unavailable Since=" & obj.Unreachable.ToString("f"))
                                                Else
                                                    sb.AppendLine("Status info for " & obj.FQDN & " is as follows: Version=" & obj.ExchangeVersion.ToString & "; Excluded=" & obj.Excluded & "; Unavailable=False")
                                                End If
                                            Next
                                        Catch ex As Exception

                                        End Try
                                        ErrorEvent(Selection, "Unable to get a Target Environment CAS for migration.  Either all CASs for the site '" & trgMbxServerSite & "' have been excluded, or have previously failed connection attempts.  Migration of this mailbox cannot continue." & vbNewLine + sb.ToString, Nothing, True)
                                        shouldReturn = True
                                        Return RunState.Failed
                                    Else
                                        ' Some CAS entries require the mailbox server's short
                                        ' name, which is everything before the first dot;
                                        ' 'mbx1.example.com' becomes 'mbx1'. A value with no dot
                                        ' makes IndexOf return -1, and Substring throws.
                                        If entry.MustUseMailboxServerShortName Then
                                            Dim mbxServer As String = Selection.TargetRecipient.AdditionalProperties("TargetSysMbxServer").ToString
                                            mbxServer = mbxServer.Substring(0, mbxServer.IndexOf("."))
                                            Selection.TargetRecipient.AdditionalProperties("TargetSysMbxServer") = mbxServer
                                        End If

                                        ' The target connection styles mirror the source ones.
                                        ' Only the hijack style leaves TargetHijackIP set, and
                                        ' with the plain FQDN style TargetMsstd is filled only
                                        ' when SSL is required.
                                        If entry.UseHijack Then
                                            Selection.TargetRecipient.AdditionalProperties("TargetExProxy") = entry.HijackedName
                                            Selection.TargetRecipient.AdditionalProperties("TargetMsstd") = entry.CertificatePrincipalName
                                            Selection.TargetRecipient.AdditionalProperties("TargetROHAuthType") = [Enum].Parse(GetType(ROHAuthMode), entry.OutlookAnywhereAuthType.ToString, True)
                                            Selection.TargetRecipient.AdditionalProperties("TargetHijackIP") = entry.HijackedIP
                                            Selection.TargetRecipient.AdditionalProperties("TargetUseSSL") = True
                                            StatusEvent(Selection, "Exchange Connection Detail: Using DNS Hijacked name of '" & entry.HijackedName & "' to connection to CAS (" & entry.Name & "@[" & entry.HijackedIP.ToString & "]) for Target Exchange connections.", True, 200, Nothing)
                                        ElseIf entry.MustUseCertificateName Then
                                            Selection.TargetRecipient.AdditionalProperties("TargetExProxy") = entry.CertificateNameToUse
                                            Selection.TargetRecipient.AdditionalProperties("TargetMsstd") = entry.CertificatePrincipalName
                                            Selection.TargetRecipient.AdditionalProperties("TargetROHAuthType") = [Enum].Parse(GetType(ROHAuthMode), entry.OutlookAnywhereAuthType.ToString, True)
                                            Selection.TargetRecipient.AdditionalProperties("TargetHijackIP") = Nothing
                                            Selection.TargetRecipient.AdditionalProperties("TargetUseSSL") = True
                                            StatusEvent(Selection, "Exchange Connection Detail: Using CAS '" & entry.Name & "' for Target Exchange connection.", True, 200, Nothing)
                                        Else
                                            Selection.TargetRecipient.AdditionalProperties("TargetExProxy") = entry.FQDN
                                            Selection.TargetRecipient.AdditionalProperties("TargetROHAuthType") = [Enum].Parse(GetType(ROHAuthMode), entry.OutlookAnywhereAuthType.ToString, True)
                                            Selection.TargetRecipient.AdditionalProperties("TargetHijackIP") = Nothing
                                            Selection.TargetRecipient.AdditionalProperties("TargetUseSSL") = entry.SSLRequired
                                            If entry.SSLRequired Then
                                                Selection.TargetRecipient.AdditionalProperties("TargetMsstd") = entry.CertificatePrincipalName
                                            End If
                                            StatusEvent(Selection, "Exchange Connection Detail: Using CAS '" & entry.Name & "' for Target Exchange connection.", True, 200, Nothing)
                                        End If
                                        ' The chosen target CAS also becomes the target mailbox's
                                        ' autodiscover host.
                                        TargetCASEntry = entry


                                        If Not TargetCASEntry Is Nothing Then
                                            tMbx.AutoDiscoverHostOrURL = TargetCASEntry.FQDN
                                        End If
                                    End If
                                End Using
                            End Using
                        End Using
                    End Using
                End Using
            End If

            ' Setup of the MAPI class. Any exception here disposes the class and returns
            ' TargetMailboxNotReady, and the error is reported only when ShowMapiExceptions is 1.
            Try
                DoMAPI_GetMapiClass()
                ' A run in the SecondaryPass state is flagged as a backfill pass. A same-forest
                ' migration means intra-org with any source version except Exchange 2010.
                _MapiClass.IsBackfillPass = (Selection.MigratedState.CurrentState = MigrationState.SecondaryPass)
                _MapiClass.IsSameForestMigration = ((MigrationPackage.MigrationType.IntraOrgMigration) AndAlso Not (MigrationPackage.MigrationType.SourceExchangeVersion = ExchangeVersion.Exchange2010))


                'Attemping to set DNS Hijack Info before source logon so that user auth works
                If Selection.SourceRecipient.AdditionalProperties.ContainsKey("SourceHijackIP") AndAlso Selection.SourceRecipient.AdditionalProperties("SourceHijackIP") IsNot Nothing Then
                    ' The replacement maps the proxy host name in SourceExProxy to the recorded
                    ' IP, for example 'mail.example.com' to 10.0.0.5. The flag turns the mapping
                    ' on for the whole MAPI class.
                    _MapiClass.DNSHijackEnabled = True
                    _MapiClass.DNSHijacker.Replacements.Add(Selection.SourceRecipient.AdditionalProperties("SourceExProxy"), Selection.SourceRecipient.AdditionalProperties("SourceHijackIP"))
                End If


                'Attemping to set DNS Hijack Info before target logon so that user auth works
                If Selection.TargetRecipient.AdditionalProperties.ContainsKey("TargetHijackIP") AndAlso Selection.TargetRecipient.AdditionalProperties("TargetHijackIP") IsNot Nothing Then
                    ' Source and target entries go into one shared replacement table, so names on
                    ' both sides can be overridden in the same session.
                    _MapiClass.DNSHijackEnabled = True
                    _MapiClass.DNSHijacker.Replacements.Add(Selection.TargetRecipient.AdditionalProperties("TargetExProxy"), Selection.TargetRecipient.AdditionalProperties("TargetHijackIP"))
                End If
                ' trgExchangeVersion is the target version here. For 2013+ targets, the target
                ' gets ROH settings from the Target* values, and a 2013+ source gets them from the
                ' Source* values. With flipped GUIDs, the source profile uses the target
                ' recipient's Target* values instead.
                If System.Text.RegularExpressions.Regex.IsMatch(trgExchangeVersion.ToString, "201[369]$") Then
                    _MapiClass.TargetIsExchange2013 = True
                    If _MigrationPackage.MigrationType.IntraOrgMigration AndAlso IntraOrgMailboxGUIDsFlipped Then
                        _MapiClass.UseROHProfileSource = True
                        ' In a flipped intra-org move, the source profile connects with the target
                        ' side's proxy, principal name, SSL flag and auth type.
                        _MapiClass.SetSourceROHSettings(True, Selection.TargetRecipient.AdditionalProperties("TargetExProxy"), Selection.TargetRecipient.AdditionalProperties("TargetMsstd"), CBool(Selection.TargetRecipient.AdditionalProperties("TargetUseSSL")), True, True, CType(Selection.TargetRecipient.AdditionalProperties("TargetROHAuthType"), ROHAuthMode))

                        If System.Text.RegularExpressions.Regex.IsMatch(_MigrationPackage.MigrationType.SourceExchangeVersion.ToString, "201[369]$") Then
                            _MapiClass.UseROHProfileTarget = True
                            ' In the flipped case, the target profile reads the Source* keys from
                            ' the target recipient's property bag.
                            _MapiClass.SetTargetROHSettings(True,
                                                            Selection.TargetRecipient.AdditionalProperties("SourceExProxy"),
                                                            Selection.TargetRecipient.AdditionalProperties("SourceMsstd"),
                                                            CBool(Selection.TargetRecipient.AdditionalProperties("SourceUseSSL")),
                                                            True,
                                                            True,
                                                            CType(Selection.TargetRecipient.AdditionalProperties("SourceROHAuthType"), ROHAuthMode))
                        End If
                    Else
                        ' The normal case: the target profile uses the Target* values recorded
                        ' during target CAS selection.
                        _MapiClass.UseROHProfileTarget = True
                        _MapiClass.SetTargetROHSettings(True,
                                                        Selection.TargetRecipient.AdditionalProperties("TargetExProxy"),
                                                        Selection.TargetRecipient.AdditionalProperties("TargetMsstd"),
                                                        CBool(Selection.TargetRecipient.AdditionalProperties("TargetUseSSL")),
                                                        True,
                                                        True,
                                                        CType(Selection.TargetRecipient.AdditionalProperties("TargetROHAuthType"), ROHAuthMode))

                        If System.Text.RegularExpressions.Regex.IsMatch(_MigrationPackage.MigrationType.SourceExchangeVersion.ToString, "201[369]$") Then
                            _MapiClass.UseROHProfileSource = True
                            _MapiClass.SetSourceROHSettings(True,
                                                            Selection.SourceRecipient.AdditionalProperties("SourceExProxy"),
                                                            Selection.SourceRecipient.AdditionalProperties("SourceMsstd"),
                                                            CBool(Selection.SourceRecipient.AdditionalProperties("SourceUseSSL")),
                                                            True,
                                                            True,
                                                            CType(Selection.SourceRecipient.AdditionalProperties("SourceROHAuthType"), ROHAuthMode))
                        End If
                    End If
                Else
                    'Try setting both Targets
                    If System.Text.RegularExpressions.Regex.IsMatch(_MigrationPackage.MigrationType.SourceExchangeVersion.ToString, "201[369]$") Then
                        ' For a 2013+ source with an older target, the flipped case configures the
                        ' target profile from the Target* values. The normal case configures the
                        ' source profile from the Source* values.
                        If _MigrationPackage.MigrationType.IntraOrgMigration AndAlso IntraOrgMailboxGUIDsFlipped Then
                            _MapiClass.UseROHProfileTarget = True
                            _MapiClass.SetTargetROHSettings(True, CType(Selection.TargetRecipient.AdditionalProperties("TargetExProxy"), String), CType(Selection.TargetRecipient.AdditionalProperties("TargetMsstd"), String), CBool(Selection.TargetRecipient.AdditionalProperties("TargetUseSSL")), True, True, CType(Selection.TargetRecipient.AdditionalProperties("TargetROHAuthType"), ROHAuthMode))

                            If System.Text.RegularExpressions.Regex.IsMatch(_MigrationPackage.MigrationType.TargetExchangeVersion.ToString, "201[369]$") Then
                                _MapiClass.UseROHProfileSource = True
                                _MapiClass.SetSourceROHSettings(True, Selection.SourceRecipient.AdditionalProperties("SourceExProxy"), Selection.SourceRecipient.AdditionalProperties("SourceMsstd"), CBool(Selection.SourceRecipient.AdditionalProperties("SourceUseSSL")), True, True, CType(Selection.SourceRecipient.AdditionalProperties("SourceROHAuthType"), ROHAuthMode))
                            End If
                        Else
                            _MapiClass.UseROHProfileSource = True
                            _MapiClass.SetSourceROHSettings(True, Selection.SourceRecipient.AdditionalProperties("SourceExProxy"), Selection.SourceRecipient.AdditionalProperties("SourceMsstd"), CBool(Selection.SourceRecipient.AdditionalProperties("SourceUseSSL")), True, True, CType(Selection.SourceRecipient.AdditionalProperties("SourceROHAuthType"), ROHAuthMode))
                            If System.Text.RegularExpressions.Regex.IsMatch(_MigrationPackage.MigrationType.TargetExchangeVersion.ToString, "201[369]$") Then
                                _MapiClass.UseROHProfileTarget = True
                                _MapiClass.SetTargetROHSettings(True, CType(Selection.TargetRecipient.AdditionalProperties("TargetExProxy"), String), CType(Selection.TargetRecipient.AdditionalProperties("TargetMsstd"), String), CBool(Selection.TargetRecipient.AdditionalProperties("TargetUseSSL")), True, True, CType(Selection.TargetRecipient.AdditionalProperties("TargetROHAuthType"), ROHAuthMode))
                            End If
                        End If
                    End If


                    ' For an Office 365 target, unless a 2013+ source is in a flipped intra-org
                    ' move, the configured jump mailbox serves as the target system mailbox. Its
                    ' autodiscover data supplies the server name and the DNs.
                    If Not (System.Text.RegularExpressions.Regex.IsMatch(_MigrationPackage.MigrationType.SourceExchangeVersion.ToString, "201[369]$") AndAlso _MigrationPackage.MigrationType.IntraOrgMigration AndAlso IntraOrgMailboxGUIDsFlipped) AndAlso _MigrationPackage.MigrationType.TargetExchangeVersion = ExchangeVersion.Office365 Then
                        _MapiClass.UseROHProfileTarget = True
                        _MapiClass.TargetIsOffice365 = True
                        Selection.TargetRecipient.AdditionalProperties("TargetSysMbxServer") = MigrationPackage.TargetOffice365Info.JumpMailbox.AutoDiscoverInfo.ServerName
                        StatusEvent(Selection, "Target System Mailbox Server set to: " & MigrationPackage.TargetOffice365Info.JumpMailbox.AutoDiscoverInfo.ServerName, True, 200, Nothing)
                        Selection.TargetRecipient.AdditionalProperties("TargetSysMbxDN") = MigrationPackage.TargetOffice365Info.JumpMailbox.AutoDiscoverInfo.UserDN
                        StatusEvent(Selection, "Target System Mailbox DN set to: " & MigrationPackage.TargetOffice365Info.JumpMailbox.AutoDiscoverInfo.UserDN, True, 200, Nothing)
                        ' The server DN is rebuilt from the jump mailbox's user DN: the part
                        ' before '/cn=Recipients', then '/cn=configuration/cn=servers/cn=', then
                        ' the server name. For example, '/o=Org/ou=Group/cn=Recipients/cn=jump'
                        ' with server 'SRV1' gives
                        ' '/o=Org/ou=Group/cn=configuration/cn=servers/cn=SRV1'. A user DN without
                        ' that exact text makes Substring throw into the catch.
                        Selection.TargetRecipient.AdditionalProperties("TargetSysMbxServerDN") = MigrationPackage.TargetOffice365Info.JumpMailbox.AutoDiscoverInfo.UserDN.Substring(0, MigrationPackage.TargetOffice365Info.JumpMailbox.AutoDiscoverInfo.UserDN.IndexOf("/cn=Recipients")) & "/cn=configuration/cn=servers/cn=" & MigrationPackage.TargetOffice365Info.JumpMailbox.AutoDiscoverInfo.ServerName
                        StatusEvent(Selection, "Target System Mailbox Server DN set to: " & MigrationPackage.TargetOffice365Info.JumpMailbox.AutoDiscoverInfo.UserDN.Substring(0, MigrationPackage.TargetOffice365Info.JumpMailbox.AutoDiscoverInfo.UserDN.IndexOf("/cn=Recipients")) & "/cn=configuration/cn=servers/cn=" & MigrationPackage.TargetOffice365Info.JumpMailbox.AutoDiscoverInfo.ServerName, True, 200, Nothing)

                        ' Checked only after the jump mailbox properties have been written. Having
                        ' no claimed service account returns TargetMailboxNotReady rather than
                        ' Failed.
                        If _targetMapiCreds Is Nothing Then
                            WarningEvent(Selection, "Could not locate an available Office 365 SA Account to use for this thread. Object will be returned to the queue.", 433443)
                            shouldReturn = True
                            Return RunState.TargetMailboxNotReady
                        End If

                        ' The target certificate principal name comes from the SANs at the jump
                        ' mailbox proxy server's autodiscover URL, and the result also replaces
                        ' targetSANs. SSL and the two following flags are passed as True.
                        Dim trgSANs As HelperClass.SANinfo = GetSANsFromCert("https://" & MigrationPackage.TargetOffice365Info.JumpMailbox.AutoDiscoverInfo.RPCoverHTTPExchangeProxyServer & "/autodiscover")
                        targetSANs = trgSANs
                        _MapiClass.SetTargetROHSettings(True, MigrationPackage.TargetOffice365Info.JumpMailbox.AutoDiscoverInfo.RPCoverHTTPExchangeProxyServer, trgSANs.CertificatePrincipalName, True, True, True, CType(ROHAuthMode.Parse(GetType(ROHAuthMode), MigrationPackage.TargetOffice365Info.JumpMailbox.AutoDiscoverInfo.RPCoverHTTPProxyAuthticationMode, True), ROHAuthMode))

                        ' An Office 365 source paired with an Office 365 target also gets its
                        ' system mailbox values from the source jump mailbox, built in the same
                        ' way as the target's.
                        If _MigrationPackage.MigrationType.SourceExchangeVersion = ExchangeVersion.Office365 Then
                            'Source Office 365 Environment
                            _MapiClass.UseROHProfileSource = True
                            _MapiClass.SourceIsOffice365 = True
                            Selection.SourceRecipient.AdditionalProperties("SourceSysMbxServer") = MigrationPackage.SourceOffice365Info.JumpMailbox.AutoDiscoverInfo.ServerName
                            Selection.SourceRecipient.AdditionalProperties("SourceSysMbxDN") = MigrationPackage.SourceOffice365Info.JumpMailbox.AutoDiscoverInfo.UserDN
                            Selection.SourceRecipient.AdditionalProperties("SourceSysMbxServerDN") = MigrationPackage.SourceOffice365Info.JumpMailbox.AutoDiscoverInfo.UserDN.Substring(0, MigrationPackage.SourceOffice365Info.JumpMailbox.AutoDiscoverInfo.UserDN.IndexOf("/cn=Recipients")) & "/cn=configuration/cn=servers/cn=" & MigrationPackage.SourceOffice365Info.JumpMailbox.AutoDiscoverInfo.ServerName
                            ' Unlike the target, a missing source service account returns Failed,
                            ' and no status or warning message is raised.
                            If _sourceMapiCreds Is Nothing Then
                                shouldReturn = True
                                Return RunState.Failed
                            End If

                            ' The source principal name is read from the certificate at the proxy
                            ' server's '/rpc' path, while the target used '/autodiscover'.
                            Dim srcsans As HelperClass.SANinfo = GetSANsFromCert("https://" & MigrationPackage.SourceOffice365Info.JumpMailbox.AutoDiscoverInfo.RPCoverHTTPExchangeProxyServer & "/rpc")
                            _MapiClass.SetSourceROHSettings(True, MigrationPackage.SourceOffice365Info.JumpMailbox.AutoDiscoverInfo.RPCoverHTTPExchangeProxyServer, srcsans.CertificatePrincipalName, True, True, True, CType([Enum].Parse(GetType(ROHAuthMode), MigrationPackage.SourceOffice365Info.JumpMailbox.AutoDiscoverInfo.RPCoverHTTPProxyAuthticationMode, True), ROHAuthMode))
                        End If
                    End If
                End If
            Catch ex As Exception
                ' The setup error is reported only when ShowMapiExceptions is 1; otherwise the run
                ' returns without an event.
                If ObtainAppSetting("ShowMapiExceptions", AppSettingType.Int, "Control", False, "") = 1 Then
                    ErrorEvent(Selection, "Failed to gain reference to migration class", ex, True)
                End If
                Try
                    ' Errors from Dispose are ignored, so the return value is still produced even
                    ' if _MapiClass was never set up.
                    _MapiClass.Dispose()
                Catch exx As Exception
                End Try
                shouldReturn = True
                Return RunState.TargetMailboxNotReady
            End Try



            ' Second phase: profile creation, logon and the copy. Any exception lands in the final
            ' catch, which decrements both CAS use counts, disposes the class and returns Failed.
            Try
                Dim res As OperationResult = Nothing
                ' Recipient-level ROH settings are applied after the CAS-derived ones, so they are
                ' the last values given to the class when UseROHForExchange is set.
                If Selection.SourceRecipient.UseROHForExchange Then
                    _MapiClass.SetSourceROHSettings(Selection.SourceRecipient.ROHSettings)
                End If
                If Selection.TargetRecipient.UseROHForExchange Then
                    _MapiClass.SetTargetROHSettings(Selection.TargetRecipient.ROHSettings)
                End If

                If sMbx.UseROH Then
                    ' A mailbox with UseROH set takes its ROH details from the recipient's
                    ' ROHSettings.
                    sMbx.SetROHFromSettings(Selection.SourceRecipient.ROHSettings)
                End If
                If tMbx.UseROH Then
                    tMbx.SetROHFromSettings(Selection.TargetRecipient.ROHSettings)
                End If


                Dim selectedStore As EllerixADHelperClass.EllerixADHelper.EXStore = Nothing
                ' The target store is looked up only when GUIDs are not flipped and the target
                ' organisation has a non-empty database list. TargetReprovisionMailStoreDN is used
                ' when TargetMailStoreDN is empty.
                If (Not IntraOrgMailboxGUIDsFlipped) AndAlso (Not MigrationPackage.TargetEnvironment.ExchangeOrgInfo.ExchangeTargetDatabases Is Nothing) AndAlso (Not MigrationPackage.TargetEnvironment.ExchangeOrgInfo.ExchangeTargetDatabases.Count = 0) Then
                    If Selection.TargetRecipient.TargetMailStoreDN = String.Empty Then
                        selectedStore = FindMailboxStoreObject(Selection.TargetRecipient.TargetReprovisionMailStoreDN)
                    Else
                        selectedStore = FindMailboxStoreObject(Selection.TargetRecipient.TargetMailStoreDN)
                    End If
                End If

                If Not selectedStore Is Nothing Then
                    ' The store's limit is in KB and the mailbox takes bytes; for example, 51,200
                    ' KB gives 52,428,800. When no store is found, the value is set to 0.
                    tMbx.MaxSizeBeforeFailure = selectedStore.ProhibitSendAndReceiveLimitKB * 1024
                    StatusEvent(Selection, "Setting MAPI send and receive limit in MAPI migration to " & tMbx.MaxSizeBeforeFailure.ToString & " for mailbox store " & selectedStore.Name, False, 4532, Nothing)
                Else
                    tMbx.MaxSizeBeforeFailure = 0
                End If

                ' Profiles and logon happen only when neither side is noldap. Otherwise res stays
                ' Nothing and the run ends in the branch that reports the profiles could not be
                ' created.
                If Not (srcNoLDAP OrElse trgNoLDAP) Then


                    'First lets setup the various MAPI profiles
                    'Source
                    Dim exchangeServer As String = ""
                    Dim exchangeServerDN As String = ""
                    Dim exchangeServerX500 As String = ""

                    ' Server name, mailbox DN and server DN come from the properties updated
                    ' during CAS selection. For Office 365 sources they stay empty, because that
                    ' branch uses the jump mailbox instead.
                    If Not MigrationPackage.MigrationType.SourceExchangeVersion = ExchangeVersion.Office365 Then
                        exchangeServer = CType(Selection.SourceRecipient.AdditionalProperties("SourceSysMbxServer"), String)
                        exchangeServerDN = CType(Selection.SourceRecipient.AdditionalProperties("SourceSysMbxDN"), String)
                        exchangeServerX500 = CType(Selection.SourceRecipient.AdditionalProperties("SourceSysMbxServerDN"), String)

                    End If


                    'Target
                    Dim targetExchangeServer As String = ""
                    Dim targetExchangeServerDN As String = ""
                    Dim targetExchangeServerX500 As String = ""

                    If Not MigrationPackage.MigrationType.TargetExchangeVersion = ExchangeVersion.Office365 Then
                        targetExchangeServer = CType(Selection.TargetRecipient.AdditionalProperties("TargetSysMbxServer"), String)
                        targetExchangeServerDN = CType(Selection.TargetRecipient.AdditionalProperties("TargetSysMbxDN"), String)
                        targetExchangeServerX500 = CType(Selection.TargetRecipient.AdditionalProperties("TargetSysMbxServerDN"), String)
                    End If


                    ' Exchange 2000, 2003 and 2007 sources get a legacy profile built from the
                    ' server name, mailbox DN and server DN. Office 365 sources get a profile
                    ' built from the autodiscover URL setting, the jump mailbox DN and the
                    ' Office365UserName credentials. 2010 and later go through autodiscover XML
                    ' below.
                    If MigrationPackage.MigrationType.SourceExchangeVersion = ExchangeVersion.Exchange2000 OrElse
                        MigrationPackage.MigrationType.SourceExchangeVersion = ExchangeVersion.Exchange2003 OrElse
                        MigrationPackage.MigrationType.SourceExchangeVersion = ExchangeVersion.Exchange2007 OrElse
                        MigrationPackage.MigrationType.SourceExchangeVersion = ExchangeVersion.Office365 Then

                        If MigrationPackage.MigrationType.SourceExchangeVersion <> ExchangeVersion.Office365 Then
                            res = _MapiClass.CreateLegacyProfile(MailboxMigration.Focus.source, exchangeServer, exchangeServerDN, exchangeServerX500)
                            ' A failed result becomes an exception, so the single catch at the end
                            ' handles it. The result's own exception is thrown if present;
                            ' otherwise one is built from its message.
                            If Not res.Success Then

                                If Not (res.OperationException Is Nothing) Then
                                    'True failure operation, tunnel out and handle the operation
                                    Throw res.OperationException
                                Else
                                    'True failure operation, tunnel out because we need to handle the operation
                                    Throw New Exception(res.ResultMessage)
                                End If
                            End If
                        Else
                            'Making the Source Logon to the public URL of O365
                            res = _MapiClass.CreateProfile(MailboxMigration.Focus.source, CType(HelperClass.ObtainAppSetting("SourceO365AutoDiscoverUrl", AppSettingType.Str, "Control", False, ""), String), MigrationPackage.SourceOffice365Info.JumpMailbox.AutoDiscoverInfo.UserDN, New System.Net.NetworkCredential(MigrationPackage.SourceOffice365Info.Office365UserName, MigrationPackage.SourceOffice365Info.Office365Password))
                            If Not res.Success Then

                                If Not (res.OperationException Is Nothing) Then
                                    'True failure operation, tunnel out and handle the operation
                                    Throw res.OperationException
                                Else
                                    'True failure operation, tunnel out because we need to handle the operation
                                    Throw New Exception(res.ResultMessage)
                                End If
                            End If
                        End If

                    Else

                        ' For a 2010+ source, the system mailbox is found by its legacyExchangeDN
                        ' under the source directory root. The DN is escaped for the LDAP filter,
                        ' and only 'mail' is loaded.
                        Dim mailboxDetails As DirectorySearcher = LDAP.Common.CreateDirectorySearcher(False, LDAP.Common.GetDefaultRootEntry(Selection.SourceRecipient.CurrentDirectoryObject), SearchScope.Subtree, "legacyExchangeDN=" & EscapeLdapFilterValue(exchangeServerDN), {"mail"})
                        Using (mailboxDetails)
                            Dim sr As SearchResult = mailboxDetails.FindOne
                            If Not sr Is Nothing Then
                                ' The autodiscover XML is fetched through SourceCASEntry's FQDN
                                ' when a CAS was chosen, otherwise through the system mailbox
                                ' server name.
                                Dim xmlUrl As String = LDAP.Utilities.GetSystemMailboxAutoDisoverXml(sr.GetDirectoryEntry, If(SourceCASEntry Is Nothing, exchangeServer, SourceCASEntry.FQDN), MigrationPackage.SourceEnvironment.DomainController.Credentials)

                                'Save the autodiscover XML when the diagnostic file is present
                                If (File.Exists(AppDomain.CurrentDomain.BaseDirectory & "SourceADXML.xml") = True) Then
                                    File.WriteAllText(AppDomain.CurrentDomain.BaseDirectory & "SourceADXML.xml", xmlUrl)
                                End If

                                ' Profile server name: the certificate name when the CAS requires
                                ' it, else the CAS FQDN, else the system mailbox server. The mail
                                ' address comes from the search result.
                                If Not SourceCASEntry Is Nothing Then
                                    If SourceCASEntry.MustUseCertificateName Then
                                        res = _MapiClass.CreateProfile(MailboxMigration.Focus.source, xmlUrl, LDAP.Common.GetSRStringProp(sr, "mail", vbCr, False), SourceCASEntry.CertificateNameToUse, _sourceMapiCreds)
                                    Else
                                        res = _MapiClass.CreateProfile(MailboxMigration.Focus.source, xmlUrl, LDAP.Common.GetSRStringProp(sr, "mail", vbCr, False), SourceCASEntry.FQDN, _sourceMapiCreds)
                                    End If
                                Else
                                    res = _MapiClass.CreateProfile(MailboxMigration.Focus.source, xmlUrl, LDAP.Common.GetSRStringProp(sr, "mail", vbCr, False), exchangeServer, _sourceMapiCreds)
                                End If

                                If Not res.Success Then

                                    If Not (res.OperationException Is Nothing) Then
                                        'True failure operation, tunnel out and handle the operation
                                        Throw res.OperationException
                                    Else
                                        'True failure operation, tunnel out because we need to handle the operation
                                        Throw New Exception(res.ResultMessage)
                                    End If
                                End If
                            Else
                                ' A missing system mailbox object ends the run through the final
                                ' catch as Failed.
                                Throw New Exception("Failed to get the directory object for the source system mailbox: " & exchangeServerDN)
                            End If
                        End Using

                    End If

                    'Target
                    If MigrationPackage.MigrationType.TargetExchangeVersion = ExchangeVersion.Exchange2000 OrElse
                        MigrationPackage.MigrationType.TargetExchangeVersion = ExchangeVersion.Exchange2003 OrElse
                        MigrationPackage.MigrationType.TargetExchangeVersion = ExchangeVersion.Exchange2007 Then

                        ' Legacy target versions use the same legacy profile call, filled with the
                        ' target system mailbox values.
                        res = _MapiClass.CreateLegacyProfile(MailboxMigration.Focus.target, targetExchangeServer, targetExchangeServerDN, targetExchangeServerX500)
                        If Not res.Success Then

                            If Not (res.OperationException Is Nothing) Then
                                'True failure operation, tunnel out and handle the operation
                                Throw res.OperationException
                            Else
                                'True failure operation, tunnel out because we need to handle the operation
                                Throw New Exception(res.ResultMessage)
                            End If
                        End If
                    ElseIf MigrationPackage.MigrationType.TargetExchangeVersion = ExchangeVersion.Office365 Then
                        ' An Office 365 target profile uses the TargetO365AutoDiscoverUrl setting,
                        ' the target jump mailbox DN and the target Office 365 credentials.
                        res = _MapiClass.CreateProfile(MailboxMigration.Focus.target, CType(HelperClass.ObtainAppSetting("TargetO365AutoDiscoverUrl", AppSettingType.Str, "Control", False, ""), String), MigrationPackage.TargetOffice365Info.JumpMailbox.AutoDiscoverInfo.UserDN, New System.Net.NetworkCredential(MigrationPackage.TargetOffice365Info.Office365UserName, MigrationPackage.TargetOffice365Info.Office365Password))
                        If Not res.Success Then

                            If Not (res.OperationException Is Nothing) Then
                                'True failure operation, tunnel out and handle the operation
                                Throw res.OperationException
                            Else
                                'True failure operation, tunnel out because we need to handle the operation
                                Throw New Exception(res.ResultMessage)
                            End If
                        End If
                    Else
                        ' 2010+ targets search from the first global catalog in the target
                        ' directory object's domain, not from the domain root as the source does.
                        Using gcEntry As DirectoryEntry = LDAP.ActiveDirectory.GetFirstGCInDomain(Selection.TargetRecipient.CurrentDirectoryObject, True, Nothing)
                            Using targetMbxSearcher As DirectorySearcher = LDAP.Common.CreateDirectorySearcher(False, gcEntry, SearchScope.Subtree, "legacyExchangeDN=" & EscapeLdapFilterValue(targetExchangeServerDN), {"mail"})
                                Dim targetMbxResult As SearchResult = targetMbxSearcher.FindOne
                                If Not targetMbxResult Is Nothing Then
                                    ' A non-empty CustomTargetADXMLUser app setting replaces the
                                    ' system mailbox as the identity whose autodiscover XML is
                                    ' fetched from the target CAS.
                                    Dim customTargetObject As Object = HelperClass.ObtainAppSetting("CustomTargetADXMLUser", AppSettingType.Str, "Control", False, "")
                                    Dim xmlurl As String
                                    If Not String.IsNullOrEmpty(CStr(customTargetObject)) Then
                                        xmlurl = Mapi.NET.AutoDiscoverUtils.GetAutodiscoverXML(CStr(customTargetObject), TargetCASEntry.FQDN, MigrationPackage.TargetEnvironment.DomainController.Credentials, Mapi.NET.AutoDiscoverUtils.OutlookSupportsMapiHttp(), "", False, False, Nothing)
                                    Else
                                        xmlurl = LDAP.Utilities.GetSystemMailboxAutoDisoverXml(targetMbxResult.GetDirectoryEntry, TargetCASEntry.FQDN, MigrationPackage.TargetEnvironment.DomainController.Credentials)
                                    End If

                                    ' As on the source side, the XML is written only when
                                    ' TargetADXML.xml already exists in the application base
                                    ' directory.
                                    If (File.Exists(AppDomain.CurrentDomain.BaseDirectory & "TargetADXML.xml") = True) Then
                                        File.WriteAllText(AppDomain.CurrentDomain.BaseDirectory & "TargetADXML.xml", xmlurl)
                                    End If

                                    ' Target profile server name follows the same order as the
                                    ' source: the certificate name, then the CAS FQDN, then the
                                    ' system mailbox server.
                                    If Not TargetCASEntry Is Nothing Then
                                        If TargetCASEntry.MustUseCertificateName Then
                                            res = _MapiClass.CreateProfile(MailboxMigration.Focus.target, xmlurl, LDAP.Common.GetSRStringProp(targetMbxResult, "mail", vbCr, False), TargetCASEntry.CertificateNameToUse, _targetMapiCreds)
                                        Else
                                            res = _MapiClass.CreateProfile(MailboxMigration.Focus.target, xmlurl, LDAP.Common.GetSRStringProp(targetMbxResult, "mail", vbCr, False), TargetCASEntry.FQDN, _targetMapiCreds)
                                        End If
                                    Else
                                        res = _MapiClass.CreateProfile(MailboxMigration.Focus.target, xmlurl, LDAP.Common.GetSRStringProp(targetMbxResult, "mail", vbCr, False), targetExchangeServer, _targetMapiCreds)
                                    End If




                                    If Not res.Success Then

                                        If Not (res.OperationException Is Nothing) Then
                                            'True failure operation, tunnel out and handle the operation
                                            Throw res.OperationException
                                        Else
                                            'True failure operation, tunnel out because we need to handle the operation
                                            Throw New Exception(res.ResultMessage)
                                        End If
                                    End If
                                Else
                                    ' A missing target system mailbox object also ends as Failed
                                    ' through the final catch.
                                    Throw New Exception("Failed to get the directory object for the Target system mailbox: " & targetExchangeServerDN)
                                End If
                            End Using
                        End Using
                    End If

                    ' Logon runs only after both profiles exist. Its result replaces res and
                    ' decides the branches below.
                    res = _MapiClass.Logon(_sourceMapiCreds, _targetMapiCreds)
                End If

                If Not res Is Nothing Then
                    If res.Success Then

                        If (MigrationPackage.MigrationType.IntraOrgMigration AndAlso IntraOrgMailboxGUIDsFlipped) Then
                            ' The flipped pass compares the target mailbox with the entry ID
                            ' recorded in IntraOrgTestEntryID. A mismatch returns
                            ' TargetMailboxNotReady rather than Failed.
                            If Not IntraOrgTestEntryID = String.Empty Then
                                If Not _MapiClass.MailboxMatchesIPMEntryID(tMbx,
                                            CType(Selection.TargetRecipient.AdditionalProperties("TargetSysMbxServer"), String),
                                            CType(Selection.TargetRecipient.AdditionalProperties("TargetSysMbxServerDN"), String),
                                            CType(Selection.TargetRecipient.AdditionalProperties("TargetSysMbxDN"), String),
                                            IntraOrgTestEntryID,
                                            _MapiClass.UseROHProfileSource,
                                            _MapiClass.UseROHProfileTarget) Then
                                    shouldReturn = True
                                    WarningEvent("The mailbox ID 'flip' between the original mailbox and the new has not yet completed.  The mailbox will be re-queued and tried again.", 200)
                                    Return RunState.TargetMailboxNotReady
                                End If
                            Else
                                ' Without a recorded entry ID the flip cannot be checked, so the
                                ' run fails outright.
                                ErrorEvent(Selection, "Value TargetIPMSubTreeEntryID is missing from a data file on the system.", New Exception("Missing value TargetIPMSubTreeEntryID"), True)
                                shouldReturn = True
                                Return RunState.Failed
                            End If
                        End If

                        ' The readiness test is skipped only when DoNotUseMailboxReadyTest is 1.
                        ' When the test fails, DoMAPI_TargetMailboxTestFail decides through
                        ' shouldReturn whether to stop with its RunState or carry on.
                        If ObtainAppSetting("DoNotUseMailboxReadyTest", AppSettingType.Int, "Control", False, "") <> 1 Then
                            res = DoMAPI_TargetMailboxReady(tMbx, Selection.TargetRecipient, _targetMapiCreds)
                            If Not res.Success Then
                                Dim ts As RunState = DoMAPI_TargetMailboxTestFail(Selection, res, shouldReturn)
                                If shouldReturn Then
                                    Return ts
                                End If
                            End If
                        End If


                        If _MigrationPackage.UISettings.UIDataMigrationOptions.MigrateMailboxFoldersAndData Then
                            ' LowerDate and MigrateMessages go to DoMAPI_InitializeRestrictions.
                            ' UpperDate is not passed there, so it reaches MigrateNow as
                            ' Date.MinValue.
                            Dim LowerDate As Date = Date.MinValue
                            Dim UpperDate As Date = Date.MinValue
                            Dim MigrateMessages As Boolean = True

                            DoMAPI_InitializeRestrictions(LowerDate, MigrateMessages)

                            'Initial migration pass
                            Dim mStart As Date = Date.Now
                            Try
                                ' The start time is stored in the .dat file next to the package;
                                ' 'C:\Jobs\pkg.xml' maps to 'C:\Jobs\pkg.dat'. Existing props are
                                ' read first so that the write keeps them. Any file error is
                                ' ignored and the copy goes ahead.
                                Using fp As New FileProps(System.IO.Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
                                    fp.GetDatafromFile(False)
                                    fp?.SetProp("MAPIStart", mStart)
                                    fp?.WriteDataToFIle()
                                End Using
                            Catch ex As Exception

                            End Try
                            ' The same start time is also kept on the selection's migrated state.
                            Selection.MigratedState.MapiStart = mStart
                            StatusEvent(Selection, "Starting migration of mailbox data with the following settings: LowerDate=" & LowerDate.ToString("f") & "; UpperDate=" & UpperDate.ToString("f") & "; MigrateMessages=" & MigrateMessages, True, 1005, Nothing)
                            ' Copies data between the two configured mailboxes, using the date
                            ' window, the message flag and the mailbox-rules UI option.
                            res = _MapiClass.MigrateNow(sMbx,
                                                        tMbx,
                                                        LowerDate,
                                                        UpperDate,
                                                        MigrateMessages,
                                                        _MigrationPackage.UISettings.UIDataMigrationOptions.MigrateMailboxRules, {}
                                                       )

                            ' Any failure first releases one use on each chosen CAS, and the
                            ' result is then classified.
                            If Not res.Success Then
                                If Not SourceCASEntry Is Nothing Then SourceCASEntry.UseCount -= 1
                                If Not TargetCASEntry Is Nothing Then TargetCASEntry.UseCount -= 1
                                ' A MapiException with this specific error code disposes the class
                                ' and returns TargetMailboxNotReady, with no error event.
                                If TypeOf res.OperationException Is MapiException AndAlso CType(res.OperationException, MapiException).Error = &H80040125UI Then
                                    _MapiClass.Dispose()
                                    shouldReturn = True
                                    Return RunState.TargetMailboxNotReady

                                ElseIf res.ResultMessage = "The migration was canceled" Then
                                    ' Cancellation is recognised by the exact result message text.
                                    ' It returns Failed without disposing the class.
                                    StatusEvent(Selection, "The migration was canceled", True, 4344, Nothing)
                                    shouldReturn = True
                                    Return RunState.Failed
                                ElseIf res.CallingMethod.Equals("EnumerateFolders", StringComparison.OrdinalIgnoreCase) Then
                                    ' Failures reported by folder enumeration are logged with the
                                    ' original exception and end as Failed.
                                    ErrorEvent(Selection, res.ResultMessage, res.OperationException, True)
                                    Try
                                        _MapiClass.Dispose()
                                    Catch ex As Exception
                                    End Try
                                    shouldReturn = True
                                    Return RunState.Failed
                                ElseIf res.CallingMethod.Equals("CopyMessages", StringComparison.OrdinalIgnoreCase) Then
                                    ' Failures in message copying are handled the same way as
                                    ' folder enumeration failures.
                                    ErrorEvent(Selection, res.ResultMessage, res.OperationException, True)
                                    Try
                                        _MapiClass.Dispose()
                                    Catch ex As Exception
                                    End Try
                                    shouldReturn = True
                                    Return RunState.Failed
                                ElseIf res.CallingMethod.Equals("Source Mailbox Language Check", StringComparison.OrdinalIgnoreCase) Then
                                    ' A failed source language check gets its own state,
                                    ' Failed_FolderLanguageUndetermined.
                                    ErrorEvent(Selection, res.ResultMessage, res.OperationException, True)
                                    Try
                                        _MapiClass.Dispose()
                                    Catch ex As Exception
                                    End Try
                                    shouldReturn = True
                                    Return RunState.Failed_FolderLanguageUndetermined
                                Else
                                    ' Any other failure is logged with a wrapped message and
                                    ' returns TargetMailboxNotReady.
                                    ErrorEvent(Selection, "Failed to migrate mailbox data", New Exception(res.ResultMessage), True)
                                    Try
                                        _MapiClass.Dispose()
                                    Catch ex As Exception
                                    End Try
                                    shouldReturn = True
                                    Return RunState.TargetMailboxNotReady
                                End If
                            End If

                            'Do not need to migrate Secondary, JIT migration will make sure that everything is up to date
                            Dim folderLocation As String
                            ' Per-mailbox logs go under the current user's Documents folder.
                            folderLocation = My.Computer.FileSystem.SpecialDirectories.MyDocuments

                            ' A delegate report is written only when the MAPI class exposes
                            ' delegate details.
                            If (Not _MapiClass.DelegateDetails Is Nothing) Then
                                Dim sb As New StringBuilder
                                Dim sbInternal As New StringBuilder

                                'write the Header material
                                Dim xRoot As New XElement(XName.Get("html"))
                                ' The HTML skeleton is built as XML. The tbody holds the text
                                ' marker '==FOLDERINFO==', and each folder row is spliced in at
                                ' that marker.
                                xRoot.Add(New XElement(XName.Get("head"),
                                    New XElement(XName.Get("script"), New XAttribute(XName.Get("type"), "text/javascript"), ""),
                                    New XElement(XName.Get("style"), New XAttribute(XName.Get("type"), "text/css"), "
        body {
            font-family: 'Segoe UI', Arial;
        }
        #t1 {
            table-layout: fixed;
        }

        #t1 td {
            border: 1px dotted gray;
        }

        #t1 .r1:nth-child(2n+2) {
            background-color: gainsboro;
        }

        .fid {
            word-break: break-all;
            text-wrap: normal;
        }

        #t1 .r1 td:nth-child(3) {
            text-align: center;
        }

        .r1 td:first-child {
            width: 500px;
        }

        .pc {
            width: 64px;
        }
        .perms table tr td:first-child {
            width:150px;
        }
        .perms table tr:nth-child(2n+2) {
            color: #4169E1;
        }
        .perms table tr:nth-child(2n+3) {
            color: #2E8B57;
        }
        .fid {
            word-break: break-all;
            text-wrap: normal;
            width: 250px;
        }
    "))
                                 )

                                xRoot.Add(New XElement(XName.Get("body"),
                                    New XElement(XName.Get("table"), New XAttribute(XName.Get("id"), "t1"),
                                        New XElement(XName.Get("thead"),
                                            New XElement(XName.Get("tr"),
                                                New XElement(XName.Get("th"), "Folder Path"),
                                                New XElement(XName.Get("th"), New XAttribute(XName.Get("id"), "colFID"), "Folder ID"),
                                                New XElement(XName.Get("th"), New XAttribute(XName.Get("class"), "pc"), "Permission Count"),
                                                New XElement(XName.Get("th"), New XAttribute(XName.Get("class"), "perms"), "Permissions")
                                                )
                                            ),
                                        New XElement(XName.Get("tbody"), vbLf + "                                                                       ==FOLDERINFO==" + vbLf + "                                                               ")
                                        )
                                    ))

                                Dim tFileName As String
                                ' sb starts as the serialised skeleton, and rows are inserted by
                                ' string replacement rather than through the XElement tree.
                                sb.Append(xRoot.ToString)


                                For Each dd As DelegateDetailRecord In _MapiClass.DelegateDetails

                                    ' Clearing sbInternal lets one builder be reused for each
                                    ' folder.
                                    sbInternal.Length = 0

                                    ' Each folder row carries a nested permissions table whose
                                    ' body is the marker '==ACEDETAIL=='. That marker is replaced
                                    ' below with one row per permission entry.
                                    sbInternal.Append(
                                        New XElement(XName.Get("tr"), New XAttribute(XName.Get("class"), "r1"),
                                                    New XElement(XName.Get("td"), dd.FolderPath),
                                            New XElement(XName.Get("td"), New XAttribute(XName.Get("class"), "fid"), dd.FolderID),
                                                    New XElement(XName.Get("td"), New XAttribute(XName.Get("class"), "pc"), dd.FolderPermissions.Count),
                                                    New XElement(XName.Get("td"), New XAttribute(XName.Get("class"), "perms"),
                                                                    New XElement(XName.Get("table"),
                                                                        New XElement(XName.Get("tr"),
                                                                            New XElement(XName.Get("th"), "Name"),
                                                                            New XElement(XName.Get("th"), "Permission ID"),
                                                                            New XElement(XName.Get("th"), "Permissions Value"),
                                                                            New XElement(XName.Get("th"), "Permission Description")
                                                                            ),
                                            vbLf + "                                                                         ==ACEDETAIL==" + vbLf + "                                                                     "
                                        )
                                    )
                                    ).ToString
                                                                                                 )

                                    ' Appending the folder marker after the row moves the marker
                                    ' forward, so replacing '==FOLDERINFO==' in sb with row plus
                                    ' marker keeps rows in input order. With folders A and B, sb
                                    ' goes from marker, to A plus marker, to A, B plus marker.
                                    sbInternal.Append("==FOLDERINFO==")

                                    Dim sbDetail As New StringBuilder
                                    ' One row per access entry: member name, X500, and the rights
                                    ' both as a decimal value and as their ToString text.
                                    For Each ace As AccessControlEntry In dd.FolderPermissions
                                        sbDetail.Append(
                                                                                        New XElement(XName.Get("tr"),
                                            New XElement(XName.Get("td"), ace.MemberName),
                                            New XElement(XName.Get("td"), ace.X500),
                                            New XElement(XName.Get("td"), ace.Rights.ToString("d")),
                                            New XElement(XName.Get("td"), ace.Rights.ToString)
                                        ).ToString
                                        )

                                    Next
                                    sbInternal.Replace("==ACEDETAIL==", sbDetail.ToString)

                                    sb.Replace("==FOLDERINFO==", sbInternal.ToString)

                                Next



                                ' The leftover marker is removed. If DelegateDetails is empty, the
                                ' table body simply ends up with no rows.
                                sb.Replace("==FOLDERINFO==", "")

                                tFileName = $"{Selection.SourceRecipient.DisplayName} ({Selection.SourceRecipient.PrimarySmtp(False)}).delegatePersistance.html"
                                For Each s As Char In IO.Path.GetInvalidFileNameChars
                                    tFileName = tFileName.Replace(s, " ")
                                Next
                                tFileName = String.Format("{0}\Migration Logs\" & IIf(MigrationPackage.IsDryRunMode, "DryRun\", "Production\") & "Delegate Persistence Logs\{1}", folderLocation, tFileName)
                                If (Not IO.Directory.Exists(Path.GetDirectoryName(tFileName))) Then
                                    IO.Directory.CreateDirectory(Path.GetDirectoryName(tFileName))
                                End If

                                File.WriteAllText(tFileName, sb.ToString)

                            End If

                            ' Runs before _UseEnterpriseLogsPath and _EnterpriseLogsPath are read
                            ' when the metrics log is copied below.
                            LoadEnterpriseWideSettings()

                            ' The detail log name is sanitised the same way, and it is written
                            ' under the 'Data Detail Logs' folder of the same dry-run or
                            ' production tree.
                            Dim tDetailfileName As String = $"{Selection.SourceRecipient.DisplayName} ({Selection.SourceRecipient.PrimarySmtp(False)}).detail.txt"
                            For Each s As Char In IO.Path.GetInvalidFileNameChars
                                tDetailfileName = tDetailfileName.Replace(s, " ")
                            Next
                            Dim DataDetailFileName As String = String.Format("{0}\Migration Logs\" & IIf(MigrationPackage.IsDryRunMode, "DryRun\", "Production\") & "Data Detail Logs\{1}", folderLocation, tDetailfileName)

                            ' When the source is not out of office but the target has OOF rules,
                            ' targets whose version name ends in 2010, 2013, 2016 or 2019 have OOF
                            ' turned off through the Exchange helper. Older targets are left
                            ' alone.
                            If Not _MapiClass.SourceMailboxIsOOF AndAlso _MapiClass.TargetMailboxHasOOFRules Then
                                If System.Text.RegularExpressions.Regex.IsMatch(_MigrationPackage.MigrationType.TargetExchangeVersion.ToString, "201[0369]$") Then
                                    Dim oofError As String = ""
                                    If _Exchange10Helper.DisableOOF(Selection.TargetRecipient.TargetDN) Then
                                        StatusEvent(Selection, "Target mailbox OOF has been disabled to match the source mailbox's current setting.", True, 200, Nothing)
                                    Else
                                        WarningEvent("Source mailbox has Out-of-Office rules and OOF is disabled.  Exchange 2010/2013 will see the rules and will cause the mailbox to be OOF-Enabled.  An attempt was made to correct this by calling set-MailboxAutoReplyConfiguration, but the cmdlet failed with: " & oofError, 200)
                                    End If
                                End If
                            End If

                            'Save metrics
                            Dim copiedSuccessfully As Boolean = False

                            Try
                                ' SaveInfo's result records whether the detail log was written,
                                ' and it later decides which file names go into the .dat file.
                                copiedSuccessfully = _MapiClass.Metrics.SaveInfo(DataDetailFileName, False)
                                ' The enterprise copy is attempted only when that path is enabled,
                                ' non-empty and already exists. Subfolders are created as needed,
                                ' an existing copy is overwritten, and copy errors are reported
                                ' without stopping the run.
                                If _UseEnterpriseLogsPath AndAlso _EnterpriseLogsPath <> String.Empty AndAlso IO.Directory.Exists(_EnterpriseLogsPath) Then
                                    Try
                                        If Not Directory.Exists(_EnterpriseLogsPath & "\Migration Logs") Then
                                            Directory.CreateDirectory(_EnterpriseLogsPath & "\Migration Logs")
                                        End If
                                        If Not Directory.Exists(_EnterpriseLogsPath & "\Migration Logs\" & IIf(MigrationPackage.IsDryRunMode, "DryRun\", "Production\") & "Data Detail Logs") Then
                                            Directory.CreateDirectory(_EnterpriseLogsPath & "\Migration Logs\" & IIf(MigrationPackage.IsDryRunMode, "DryRun\", "Production\") & "Data Detail Logs")
                                        End If

                                        File.Copy(DataDetailFileName, String.Format("{0}\Migration Logs\" & IIf(MigrationPackage.IsDryRunMode, "DryRun\", "Production\") & "Data Detail Logs\{1}", _EnterpriseLogsPath, tDetailfileName), True)


                                    Catch ex As Exception
                                        ErrorEvent(Selection, "Could not copy Data Detail Log " & DataDetailFileName & " to " & _EnterpriseLogsPath & " due to an error. Error: " & ex.Message.ToString, ex, True)

                                    End Try

                                End If
                            Catch ex As Exception
                                ' Any error from saving the metrics becomes a warning; the run
                                ' still goes on to stamp the stop time.
                                WarningEvent(Selection, "Could not update the Data Detail Log for this mailbox. The error was: " & ex.Message.ToString & " Stack Trace: " & ex.StackTrace.ToString, 936)
                            End Try

                            ' MapiStop is stamped only when it has no value yet, since Nothing
                            ' compares equal to the default date; an earlier stop time is kept.
                            If (Selection.MigratedState.MapiStop = Nothing) Then
                                Selection.MigratedState.MapiStop = Date.Now
                            End If
                            Try
                                Using fp As New FileProps(System.IO.Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)

                                    fp?.GetDatafromFile(False)
                                    fp?.SetProp("MAPIStop", Selection.MigratedState.MapiStop)
                                    ' The counts come from the first metrics record: item counts
                                    ' on both sides before and after, and the cumulative copy
                                    ' count. An error here becomes the warning below.
                                    fp?.SetProp("MetricsSourceCountBefore", _MapiClass.Metrics.Item(0).SrcMailboxItemCount_Before)
                                    fp?.SetProp("MetricsSourceCountAfter", _MapiClass.Metrics.Item(0).SrcMailboxItemCount_After)
                                    fp?.SetProp("MetricsTargetCountBefore", _MapiClass.Metrics.Item(0).TrgMailboxItemCount_Before)
                                    fp?.SetProp("MetricsTargetCountAfter", _MapiClass.Metrics.Item(0).TrgMailboxItemCount_After)
                                    fp?.SetProp("MetricsItemsCopied", _MapiClass.Metrics.Item(0).CummulativeItemCopyCount)
                                    ' File names are stored only when SaveInfo succeeded.
                                    ' Otherwise any names left over in the .dat file are removed,
                                    ' so it never points at a log that was not written by this
                                    ' save.
                                    If copiedSuccessfully Then
                                        fp?.SetProp("MetricsDetailFile", tDetailfileName)
                                        fp?.SetProp("MetricsDetailFileFullPath", DataDetailFileName)
                                    Else
                                        If fp IsNot Nothing AndAlso fp.HasProp("MetricsDetailFile") Then
                                            fp.RemoveProp("MetricsDetailFile")
                                        End If
                                        If fp IsNot Nothing AndAlso fp.HasProp("MetricsDetailFileFullPath") Then
                                            fp.RemoveProp("MetricsDetailFileFullPath")
                                        End If
                                    End If

                                    ' Before the GUID flip, both IPM subtree entry IDs are saved.
                                    ' The flipped-pass check above depends on a recorded entry ID,
                                    ' and it names TargetIPMSubTreeEntryID when that ID is
                                    ' missing.
                                    If MigrationPackage.MigrationType.IntraOrgMigration AndAlso Not IntraOrgMailboxGUIDsFlipped Then


                                        fp?.SetProp("SourceIPMSubtreeEntryID", _MapiClass.SourceIPMSubtreeEntryID)
                                        fp?.SetProp("TargetIPMSubTreeEntryID", _MapiClass.TargetIPMSubTreeEntryID)

                                    End If
                                    fp?.WriteDataToFIle()
                                End Using
                            Catch ex As Exception
                                WarningEvent(Selection, "Could not update metrics props table. Error: " & ex.ToString, 3235)
                            End Try

                            If (_MapiClass.HasDelegates) Then
                                If _MigrationPackage.UISettings.UIDataMigrationOptions.MigrateAndTranslateMailboxDelegates Then
                                    If Not _MigrationPackage.IsOffice365BasedTarget Then

                                        ' On-premises targets get a 'HASDELEG:TRUE@<NativeGuid>'
                                        ' proxy address on the target directory object itself,
                                        ' built from that object's own GUID.
                                        With Selection.TargetRecipient.CurrentDirectoryObject
                                            Try
                                                .Properties("proxyAddresses").Add("HASDELEG:TRUE@" & .NativeGuid)
                                                .CommitChanges()
                                            Catch ex4 As Exception
                                                Try
                                                    ' RefreshCache reloads the entry from the directory
                                                    ' and drops the uncommitted proxy address from the
                                                    ' cached object.
                                                    .RefreshCache()
                                                Catch exx As Exception
                                                End Try
                                                ' FailOnSetHasDeleg = 1 turns the failure into a
                                                ' Failed result. Otherwise it becomes a warning with
                                                ' the value to add by hand, and the exception text
                                                ' is added only when ShowMapiExceptions is 1.
                                                If ObtainAppSetting("FailOnSetHasDeleg", AppSettingType.Int, "Control", False, "") = 1 Then
                                                    ErrorEvent(Selection, "Failed to update target AD object for Delegate resolution. Failing the migration of this object due to custom registry setting.", ex4, False)
                                                    Try
                                                        _MapiClass.Dispose()
                                                    Catch exx As Exception
                                                    End Try
                                                    shouldReturn = True
                                                    Return RunState.Failed
                                                End If
                                                WarningEvent(Selection, "Failed to update target AD object for Delegate resolution. The following value should added manually to the directory object: HASDELEG:TRUE@" & .NativeGuid, 200)
                                                If ObtainAppSetting("ShowMapiExceptions", AppSettingType.Int, "Control", False, "") = 1 Then
                                                    WarningEvent(Selection, ex4.ToString, 200)
                                                End If
                                            End Try
                                        End With
                                    ElseIf MigrationPackage.MigrationType.TargetExchangeVersion = ExchangeVersion.Office365 Then
                                        ' For an Office 365 target, the address list is the cached
                                        ' MsolUserMailboxProxys when present, otherwise the
                                        ' mailbox record's EmailAddresses.
                                        Dim targetMailboxData As Office365Mailbox = CType(Selection.TargetRecipient.AdditionalProperties("MsolUserMailboxData"), Office365Mailbox)
                                        Dim curEmails As List(Of String)
                                        If Selection.TargetRecipient.AdditionalProperties.ContainsKey("MsolUserMailboxProxys") Then
                                            curEmails = CType(Selection.TargetRecipient.AdditionalProperties("MsolUserMailboxProxys"), List(Of String))
                                        Else
                                            curEmails = targetMailboxData.EmailAddresses
                                        End If

                                        ' Here the tag uses the source directory object's
                                        ' NativeGuid, whereas the on-premises branch uses the
                                        ' target object's.
                                        If Not curEmails.Contains("HASDELEG:TRUE@" & Selection.SourceRecipient.CurrentDirectoryObject.NativeGuid) Then
                                            ' In the O365Migration scenario, the tag and a
                                            ' 365LEGDN:<legacyExchangeDN> entry are written to the
                                            ' coexistence object. If that object already carries
                                            ' the tag, nothing more is written to it.
                                            If (MigrationPackage.CurrentMigrationScenario = MigrationScenario.O365Migration) Then
                                                If Not Selection.TargetRecipient.CurrentCoexistanceObject Is Nothing Then
                                                    Try
                                                        Dim pAddresses As String() = GetProxyAddressesFromDirEntry(Selection.TargetRecipient.CurrentCoexistanceObject, False)
                                                        If Not pAddresses Is Nothing Then
                                                            For Each proxyAddress As String In pAddresses
                                                                If proxyAddress.Contains("HASDELEG:TRUE@" & Selection.SourceRecipient.CurrentDirectoryObject.NativeGuid) Then
                                                                    ' Exit Try leaves the whole Try block, so the writes
                                                                    ' below are skipped when the coexistence object
                                                                    ' already carries the tag.
                                                                    Exit Try
                                                                End If
                                                            Next
                                                        End If
                                                        Selection.TargetRecipient.CurrentCoexistanceObject.Properties("proxyAddresses").Add("HASDELEG:TRUE@" & Selection.SourceRecipient.CurrentDirectoryObject.NativeGuid)
                                                        Selection.TargetRecipient.CurrentCoexistanceObject.Properties("proxyAddresses").Add("365LEGDN:" & targetMailboxData.LegacyExchangeDN)
                                                        ' curEmails gets the 365LEGDN entry before
                                                        ' CommitChanges. The tag and the cache update follow
                                                        ' only after the commit succeeds.
                                                        curEmails.Add("365LEGDN:" & targetMailboxData.LegacyExchangeDN)
                                                        Selection.TargetRecipient.CurrentCoexistanceObject.CommitChanges()
                                                        curEmails.Add("HASDELEG:TRUE@" & Selection.SourceRecipient.CurrentDirectoryObject.NativeGuid)
                                                        Selection.TargetRecipient.AdditionalProperties("MsolUserMailboxProxys") = curEmails
                                                    Catch ex4 As Exception
                                                        ErrorEvent(Selection, "Failed to update source object for Delegate resolution. ", ex4, False)
                                                    End Try
                                                    ' After the Try, the tag is appended to curEmails in
                                                    ' every outcome, including after Exit Try or a
                                                    ' caught error.
                                                    curEmails.Add("HASDELEG:TRUE@" & Selection.SourceRecipient.CurrentDirectoryObject.NativeGuid)
                                                End If
                                            Else
                                                Dim targetMsolUser As MsolUser = CType(Selection.TargetRecipient.AdditionalProperties("MsolUserData"), MsolUser)
                                                Dim args As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
                                                args.Add("EmailAddresses", curEmails.ToArray)
                                                Try
                                                    ' In other scenarios, the Office 365 mailbox is
                                                    ' updated through the proxy service with
                                                    ' EmailAddresses set to the list in args. The
                                                    ' returned mailbox record replaces the cached
                                                    ' MsolUserMailboxData.
                                                    Selection.TargetRecipient.AdditionalProperties("MsolUserMailboxData") = Ellerix365Proxy.SetMailbox(_MigrationPackage.TargetOffice365Info.Office365UserName, _MigrationPackage.TargetOffice365Info.Office365Password, targetMsolUser.ID, args)
                                                    Selection.TargetRecipient.AdditionalProperties("MsolUserMailboxProxys") = curEmails
                                                    curEmails.Add("HASDELEG:TRUE@" & Selection.SourceRecipient.CurrentDirectoryObject.NativeGuid)
                                                Catch ex4 As Exception
                                                    ErrorEvent(Selection, "Failed to update target object for Delegate resolution. ", ex4, False)
                                                End Try
                                            End If
                                        End If
                                    End If
                                Else
                                    ' With delegate translation turned off, only a status message
                                    ' is raised.
                                    StatusEvent(Selection, EnumAndConstant.STR_ExportOfMailboxDelegatesSkippedPerUISetting, False, 200, Nothing)
                                End If
                            End If

                            ' A completed copy releases one use on each chosen CAS.
                            If Not SourceCASEntry Is Nothing Then SourceCASEntry.UseCount -= 1
                            If Not TargetCASEntry Is Nothing Then TargetCASEntry.UseCount -= 1


                            StatusEvent(_CurrentSelection, "Mailbox Data Migration Completed", True, 5656, Nothing)
                            StatusEvent(Selection, "Completed migration of mailbox data.", True, 1034, Nothing)
                        Else
                            StatusEvent(Selection, "Mailbox folders and data will not be migrated. User setting was specified to skip migration of MAPI messages and folders", True, 454, Nothing)
                        End If

                    Else
                        ' On a failed logon, the result's Tag shows which side failed, and that
                        ' side's CAS has Unreachable stamped with the current time. The
                        ' availability report above compares that time with UnreachableCASTimeout.
                        Try
                            If ObtainAppSetting("ShowMapiExceptions", AppSettingType.Int, "Control", False, "") = 1 Then
                                ErrorEvent(Selection, res.ResultMessage, res.OperationException, False)
                            End If
                            If (res.Tag = "SourceLogon") Then
                                ErrorEvent(Selection, "Failed to logon to the Source System Mailbox.", New Exception(res.ResultMessage), True)
                                If Not SourceCASEntry Is Nothing Then SourceCASEntry.Unreachable = Date.Now
                            ElseIf (res.Tag = "TargetLogon") Then
                                ErrorEvent(Selection, "Failed to logon to the Target System Mailbox.", New Exception(res.ResultMessage), True)
                                If Not TargetCASEntry Is Nothing Then TargetCASEntry.Unreachable = Date.Now
                            End If
                            If Not SourceCASEntry Is Nothing Then SourceCASEntry.UseCount -= 1
                            If Not TargetCASEntry Is Nothing Then TargetCASEntry.UseCount -= 1
                        Finally
                            ' The Finally disposes the MAPI class whatever happens in the
                            ' reporting above.
                            _MapiClass.Dispose()
                        End Try
                        shouldReturn = True
                        Return RunState.TargetMailboxNotReady
                    End If
                Else
                    ' Reached when res is still Nothing, which happens when either side is noldap
                    ' and no profile was created.
                    If Not SourceCASEntry Is Nothing Then SourceCASEntry.UseCount -= 1
                    If Not TargetCASEntry Is Nothing Then TargetCASEntry.UseCount -= 1
                    ErrorEvent(Selection, "Failed to migrate mailbox", New Exception("Could not create MAPI profiles"), True)
                    Try
                        _MapiClass.Dispose()
                    Catch ex As Exception
                    End Try
                    shouldReturn = True
                    Return RunState.TargetMailboxNotReady
                End If

            Catch ex As Exception
                ' Catches every exception thrown in the second phase, including the ones raised
                ' from failed profile results. It releases both CAS uses and returns Failed.
                If Not SourceCASEntry Is Nothing Then SourceCASEntry.UseCount -= 1
                If Not TargetCASEntry Is Nothing Then TargetCASEntry.UseCount -= 1
                ErrorEvent(Selection, "Could not create MAPI session.", ex, True)
                Try
                    _MapiClass.Dispose()
                Catch exx As Exception

                End Try
                shouldReturn = True
                Return RunState.Failed
            End Try

        Else
            ' Returns OK with shouldReturn left False.
            StatusEvent(Selection, "MAPI data will not be migrated based on UI settings.", False, 796, Nothing)
            Return RunState.OK
        End If


        ' Reached after the copy completes, or after the in-branch skip message; shouldReturn is
        ' still False here.
        Return RunState.Failed
    End Function
End Class
