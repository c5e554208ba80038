' Creates an Active Directory contact that stands in for a migrated mailbox during coexistence,
' and links it into mail routing. DoCreateCustomRecipient binds a parent container through the
' source domain controller, adds a contact named by a GUID, and builds its SMTP address from the
' chosen naming option. It then sets the contact's proxy, target and legacy DN addresses, copies
' properties, and optionally adds it to the source user's mail-enabled groups through
' AddContactToAllDls. For newer Exchange versions it also sets address book and policy attributes,
' then calls SetEmailAddressesOnTarget_ContactCreate to put the contact's address on the target
' account, either in on-premises AD or through the Office 365 proxy. Non-fatal errors go to
' _Exceptions or to WarningEvent, while failures to bind, create the contact or set targetAddress
' throw.
#Region "Imports"
#Enable Warning BC42105, BC42106, BC42353, BC42349, BC42324, BC42322, BC42105, BC42106
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Text
Imports System.Security.Permissions
Imports Ellerix.ExchangeOnPremPowerShell
Imports Ellerix.TORRADORCommon.XStandard.Utilities
Imports System.Text.RegularExpressions
Imports System.DirectoryServices
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon
Imports System.IO.Compression
Imports Ellerix.Mapi
Imports Enums = Ellerix.TORRADORCommon.EnumAndConstant
Imports Ellerix.TORRADORCommon.EllerixADHelperClass
Imports Ellerix.CommonClasses.LDAP
Imports LDAPCommon = Ellerix.CommonClasses.LDAP.Common
Imports System.Management.Automation
Imports UI = Ellerix.TORRADORCommon.UISelections
Imports Pscx.Utilities
Imports Ellerix.MSOL
Imports Ellerix.MSOL.MsolWebProxy
Imports Ellerix.TORRADORCommon.EllerixADHelperClass.EllerixADHelper
Imports tempuri.org
Imports System.Text.Encoding
Imports System.Security
Imports System.IO.Directory
Imports Ellerix.DiagnouticsObjects
Imports System.Security.AccessControl
Imports M = Ellerix.Mapi.ManagedMapiConnections
Imports Ellerix.TORRADORCommon.Enums
Imports Ellerix.Ellerix365PowerShellProxyScriptRunningClient
#End Region

#Disable Warning BC42105, BC42106, BC42353, BC42349, BC42324, BC42322, BC42105, BC42106
Partial Public Class Migration
    Implements IDisposable

#Region "Private global variable declaration"

#End Region

    ''' <summary>
    ''' Backslash-escapes the characters that are special in an LDAP distinguished name component.
    ''' The backslash is replaced first so the escapes added afterwards are not doubled, e.g.
    ''' "Smith, John" becomes "Smith\, John" and "a\b" becomes "a\\b". The Contains checks only skip
    ''' needless Replace calls, and a Nothing value throws on the first Contains.
    ''' </summary>
    Private Function EscapeCN(ByVal Value As String) As String

        Dim strReturn As String
        strReturn = Value

        If strReturn.Contains("\") = True Then
            strReturn = strReturn.Replace("\", "\\")
        End If
        If strReturn.Contains("/") = True Then
            strReturn = strReturn.Replace("/", "\/")
        End If
        If strReturn.Contains(";") = True Then
            strReturn = strReturn.Replace(";", "\;")
        End If
        If strReturn.Contains("#") = True Then
            strReturn = strReturn.Replace("#", "\#")
        End If
        If strReturn.Contains("+") = True Then
            strReturn = strReturn.Replace("+", "\+")
        End If
        If strReturn.Contains("<") = True Then
            strReturn = strReturn.Replace("<", "\<")
        End If
        If strReturn.Contains(">") = True Then
            strReturn = strReturn.Replace(">", "\>")
        End If
        If strReturn.Contains(",") = True Then
            strReturn = strReturn.Replace(",", "\,")
        End If
        If strReturn.Contains("=") = True Then
            strReturn = strReturn.Replace("=", "\=")
        End If

        Return strReturn

    End Function

    ''' <summary>
    ''' Does nothing unless coexistence is enabled. SourceLegacyDN stays empty unless a source
    ''' mailbox store supplies a legacy DN format, and it is later handed to
    ''' SetEmailAddressesOnTarget_ContactCreate as an x500 address.
    ''' </summary>
    Private Sub DoCreateCustomRecipient(ByVal Selection As MigrationSelection)
        Dim SourceLegacyDN As String = String.Empty


        Dim coexistenceSettings As UICOExistence = _MigrationPackage.UISettings.UICOExistenceSettings

        If (coexistenceSettings.IsCoexistence = True) Then
            With coexistenceSettings.ContactCreationOptions
                Dim parentContainer As DirectoryEntry = Nothing
                'Get source mailbox parent OU
                If (.SameLocationAsSource = True) Then
                    ' The contact is placed beside the source recipient's own directory object.
                    parentContainer = Selection.SourceRecipient.CurrentDirectoryObject.Parent
                Else
                    Dim LdapPath = String.Empty

                    With _MigrationPackage.SourceEnvironment.DomainController
                        ' Otherwise the path is built from the source DC name, LDAP port and the
                        ' configured contact location. A bind failure is recorded and leaves
                        ' parentContainer Nothing, which the check below turns into a thrown
                        ' exception.
                        LdapPath = STR_LDAP & .DomainControllerName & ":" & .LdapPort & STR_LDAPPathSeperator & _MigrationPackage.UISettings.UICOExistenceSettings.ContactCreationOptions.ContactLocationInSource
                        Try

                            parentContainer = EllerixADHelperClass.EllerixADHelper.GetAdObject(LdapPath, .Domain, .UserName, .Password, False, False, Nothing)
                        Catch ex As Exception
                            _Exceptions.Add(ex)
                            parentContainer = Nothing
                        End Try
                    End With
                End If

                If parentContainer Is Nothing Then
                    Throw New Exception(STR_CouldNotBindToTargetContainerToCreateContactObje)
                End If

                'Create custom recipient in the target domain
                Dim customRecipient As DirectoryEntry = Nothing
                Try
                    ' A fresh GUID as the CN keeps the new name from colliding with an existing
                    ' entry. The object only exists in the directory once CommitChanges runs
                    ' further down.
                    customRecipient = parentContainer.Children.Add("CN=" & Guid.NewGuid.ToString(), "Contact")
                Catch ex As Exception
                    _Exceptions.Add(ex)
                    customRecipient = Nothing
                End Try
                If customRecipient Is Nothing Then
                    ' The container is released before throwing, since the normal release at the
                    ' end is never reached on this path.
                    parentContainer.Dispose()
                    Throw New Exception(STR_CouldNotAddNewContactObjectToTargetContainerPlas)
                End If

                'Determine the Primary Smtp Namespace for the Contact record
                Dim SmtpNamespace As String = String.Empty

                If (.SmtpNamespaceOption.GenerateNewGuid = True) Then
                    SmtpNamespace = Guid.NewGuid.ToString() & .SmtpNamespaceOption.SmtpNamespace
                ElseIf (.SmtpNamespaceOption.SourceAlias = True) Then
                    Dim SourceAlias = CType(GetProp(Selection.SourceRecipient.CurrentDirectoryObject, "mailNickname", True), String)
                    If String.IsNullOrEmpty(SourceAlias) = False Then
                        SmtpNamespace = SourceAlias & .SmtpNamespaceOption.SmtpNamespace
                    Else
                        SmtpNamespace = Guid.NewGuid.ToString() & .SmtpNamespaceOption.SmtpNamespace
                    End If
                ElseIf (.SmtpNamespaceOption.UseTargetSamAccountName = True) Then
                    Dim value = CType(GetProp(Selection.TargetRecipient.CurrentDirectoryObject, "sAMAccountName", True), String)
                    If value <> String.Empty Then
                        SmtpNamespace = value & .SmtpNamespaceOption.SmtpNamespace
                    Else
                        SmtpNamespace = Guid.NewGuid.ToString() & .SmtpNamespaceOption.SmtpNamespace
                    End If
                ElseIf (.SmtpNamespaceOption.SameAsSource = True) Then

                    If (CType(Selection.SourceRecipient, Recipient).PrimarySmtp(False).Contains("@") = True) Then
                        SmtpNamespace = CType(Selection.SourceRecipient, Recipient).PrimarySmtp(False).Split("@"c)(0).Replace("SMTP:", String.Empty) & .SmtpNamespaceOption.SmtpNamespace
                    Else
                        SmtpNamespace = Guid.NewGuid.ToString() & .SmtpNamespaceOption.SmtpNamespace
                    End If
                Else
                    SmtpNamespace = Guid.NewGuid.ToString() & .SmtpNamespaceOption.SmtpNamespace
                End If

                ' Last guard, so the contact never gets a bare suffix as its address.
                If String.IsNullOrEmpty(SmtpNamespace) = True Then
                    SmtpNamespace = Guid.NewGuid.ToString() & .SmtpNamespaceOption.SmtpNamespace

                End If

                'Populate the contact record and save it
                Dim SourceDirectoryEntry = Selection.SourceRecipient.CurrentDirectoryObject
                Dim TargetDirectoryEntry = customRecipient

                'Refresh the cache of the source record
                Try
                    ' A failed refresh is only recorded, and the source values read below may then
                    ' be stale.
                    SourceDirectoryEntry.RefreshCache()
                Catch ex As Exception
                    _Exceptions.Add(ex)
                End Try

                ' Staged before the first CommitChanges, so the hidden flag is written when the
                ' contact is created.
                If .HideContactFromAddressBook = True Then
                    SetProp(TargetDirectoryEntry, "msExchHideFromAddressLists", True, False)
                End If

                'Add the new Proxy addresses to the contact object that we are creating
                TargetDirectoryEntry.CommitChanges()
                ' These proxy additions sit in the entry's property cache after the create commit,
                ' and are written by a later commit.
                TargetDirectoryEntry.Properties("proxyAddresses").Add("smtp:" & SmtpNamespace)

                ' The source's legacyExchangeDN as an x500 proxy lets mail addressed by that DN
                ' resolve to the contact.
                TargetDirectoryEntry.Properties("proxyAddresses").Add("x500:" & GetProp(SourceDirectoryEntry, "legacyExchangeDN", True))

                ' The target's legacy DN is added only when the selection holds one, and the
                ' target object's current value is added too when it differs (on-premises targets
                ' only).
                If Selection.TargetRecipient.TargetLegacyExchangeDN <> String.Empty Then
                    TargetDirectoryEntry.Properties("proxyAddresses").Add("x500:" & Selection.TargetRecipient.TargetLegacyExchangeDN)

                    'Add the current legacyExchangeDN of the target object as an X500 address when it differs
                    If Not MigrationPackage.IsOffice365BasedTarget AndAlso Not String.Equals(GetStringProp(Selection.TargetRecipient.CurrentDirectoryObject, "legacyExchangeDN", vbCr), Selection.TargetRecipient.TargetLegacyExchangeDN, StringComparison.InvariantCultureIgnoreCase) Then
                        TargetDirectoryEntry.Properties("proxyAddresses").Add("x500:" & GetStringProp(Selection.TargetRecipient.CurrentDirectoryObject, "legacyExchangeDN", vbCr))
                    End If
                End If
                ' Note text uses the local time and the source entry's ADsPath.
                TargetDirectoryEntry.Properties("info").Value = "This contact created on " & DateTime.Now & " in support of migrated Exchange object " & SourceDirectoryEntry.Path.ToString()
                If Selection.SourceRecipient.Ellerix_SourceMailboxStore IsNot Nothing Then
                    ' The new legacyExchangeDN is the store's format string plus the contact's
                    ' Name (which includes the "CN=" prefix) plus the first 8 characters of
                    ' another GUID, keeping it unique across contacts. An empty format leaves both
                    ' this attribute and SourceLegacyDN unset.
                    SourceLegacyDN = Selection.SourceRecipient.Ellerix_SourceMailboxStore.GetLegacyExchangeDNFormat
                    If (SourceLegacyDN <> String.Empty) Then
                        SourceLegacyDN = SourceLegacyDN & TargetDirectoryEntry.Name & Guid.NewGuid.ToString().Substring(0, 8)
                        SetProp(TargetDirectoryEntry, "legacyExchangeDN", SourceLegacyDN, True)
                    End If
                End If

                ' Failing to set targetAddress is fatal: it is recorded, the container is released
                ' and a new exception carries the full text. The contact committed earlier is not
                ' removed here.
                Try
                    'Target Address Populate
                    SetProp(TargetDirectoryEntry, "targetAddress", "smtp:" & SmtpNamespace, True)
                Catch ex As Exception
                    _Exceptions.Add(ex)
                    parentContainer.Dispose()
                    Throw New Exception(ex.ToString)
                End Try

                ' Property migration runs after the addresses are staged and before the target
                ' cache is refreshed.
                DoPropsMigration_ContactCreate(SourceDirectoryEntry, TargetDirectoryEntry)

                'Refresh the cache of the target coexistance group after migration
                Try
                    ' Refresh errors are ignored, so the proxy-address fallback below may read
                    ' cached values.
                    TargetDirectoryEntry.RefreshCache()
                Catch ex As Exception
                End Try

                ' The source primary SMTP is preferred, and the contact's own proxy addresses are
                ' the fallback.
                Dim StrPrimarySmtp As String = CType(Selection.SourceRecipient, Recipient).PrimarySmtp(False)
                If String.IsNullOrEmpty(StrPrimarySmtp) Then
                    StrPrimarySmtp = GetPrimarySMTPFromProxyAddresses(TargetDirectoryEntry, False)
                End If
                If Not String.IsNullOrEmpty(StrPrimarySmtp) AndAlso StrPrimarySmtp.IndexOf(":") + 1 Then
                    StrPrimarySmtp = StrPrimarySmtp.Remove(0, StrPrimarySmtp.IndexOf(":") + 1)
                    AddPrimarySMTPAddressToMailAttribute_ContactCreate(TargetDirectoryEntry, StrPrimarySmtp)
                ElseIf Not String.IsNullOrEmpty(StrPrimarySmtp) Then
                    AddPrimarySMTPAddressToMailAttribute_ContactCreate(TargetDirectoryEntry, StrPrimarySmtp)
                End If

                'Event logging - Result: Custom Recipient created
                StatusEvent(Selection, STR_NewContactCreatedWithTheTargetaddressOf & SmtpNamespace & STR_InTheFollowingLocation & EllerixADHelperClass.GetStringProp(parentContainer, "distinguishedName", vbCr), False, 601, Nothing)

                'Add Newly created contact to all DLs original user is 
                'a member of in the source domain
                If .AddContactToDistribution = True Then
                    ' Uses the source user's memberOf list, so the contact joins the same groups
                    ' the user is a member of.
                    AddContactToAllDls(Selection, SourceDirectoryEntry, TargetDirectoryEntry)
                End If

                ' Matches version names ending in 2007, 2010, 2013, 2016 or 2019, e.g.
                ' "Exchange2013" matches while "Exchange2003" does not.
                If Regex.IsMatch(_MigrationPackage.MigrationType.SourceExchangeVersion.ToString(), "201[0369]$|2007$") Then

                    'apply properties and attributes to the contact
                    'custom attributes for Exchange 2007 and later
                    Dim strContactsContainerDn As String = ""
                    Dim strGALDn As String = ""

                    ' Searches the configuration container of the source entry's forest for
                    ' address book containers, and picks "All Contacts" and "Default Global
                    ' Address List" by cn, ignoring case. A container that is not found leaves its
                    ' DN as "", and that empty value is still written below.
                    Dim configDe As DirectoryEntry = LDAPCommon.GetConfigContainer(SourceDirectoryEntry, "")

                    Dim ds As DirectorySearcher = LDAPCommon.CreateDirectorySearcher(True, configDe, SearchScope.Subtree,
                        "(&(objectcategory=AddressBookContainer))",
                        New String() {"distinguishedName", "cn", "objectGuid"})
                    Using fdc As SearchResultCollection = ds.FindAll
                        For Each fd As SearchResult In fdc
                            Dim strABCName As String = LDAPCommon.GetSRStringProp(fd, "cn", vbCr, False)
                            If strABCName.Equals("all contacts", StringComparison.OrdinalIgnoreCase) Then
                                strContactsContainerDn = LDAPCommon.GetSRStringProp(fd, "distinguishedName", vbCr, False)
                            ElseIf strABCName.Equals("default global address list", StringComparison.OrdinalIgnoreCase) Then
                                strGALDn = LDAPCommon.GetSRStringProp(fd, "distinguishedName", vbCr, False)
                            End If
                        Next
                    End Using
                    Try
                        ' Both container DNs are written together as the multi-valued
                        ' showInAddressBook; a failure only produces a warning.
                        LDAPCommon.SetProp(TargetDirectoryEntry, "showInAddressBook", New String() {strContactsContainerDn, strGALDn}, True)
                        StatusEvent(Selection, "Added contact to address books", True, 200, Nothing)
                    Catch ex As Exception
                        WarningEvent(Selection, "Failed to set the co-existence contact's 'showInAddressBook' value.  ERROR:  " & ex.Message, 200)
                    End Try

                    Try
                        ' Adds a fixed policy GUID string to the contact's included policies; a
                        ' failure is only a warning.
                        LDAPCommon.AddToProp(TargetDirectoryEntry, "msExchPoliciesIncluded", "{26491cfc-9e50-4857-861b-0cb8df22b5d7}", True)
                    Catch ex As Exception
                        WarningEvent(Selection, "Failed to set static policy value on the contact.  ERROR:  " & ex.Message, 200)
                    End Try

                    ' Reuses the same searcher and attributes with a new filter. The policy whose
                    ' order is Integer.MaxValue is the one taken as the default address policy,
                    ' and its objectGuid bytes become the GUID string added.
                    ds.Filter = "(&(objectCategory=msExchRecipientPolicy)(msExchPolicyOrder=2147483647))"
                    Dim srDAP As SearchResult = ds.FindOne()
                    If srDAP IsNot Nothing Then 'We found Default Address Policy
                        Try
                            LDAPCommon.AddToProp(TargetDirectoryEntry, "msExchPoliciesIncluded", New Guid(LDAPCommon.GetSRBinaryProp(srDAP, "objectGuid", 0, True)).ToString(), True)
                            StatusEvent(Selection, "Added contact to default policies", True, 200, Nothing)
                        Catch ex As Exception
                            WarningEvent(Selection, "Failed to set Default Address Policy on the contact.  ERROR:  " & ex.Message, 200)
                        End Try
                    End If

                    ' Released only after both searches, since the second search reuses ds and its
                    ' search root.
                    ds.Dispose()
                    configDe.Dispose()

                    Try
                        ' Display type 6, which the warning text names as RemoteMailUser.
                        LDAPCommon.SetProp(TargetDirectoryEntry, "msExchRecipientDisplayType", 6, True)
                        StatusEvent(Selection, "Set contact's recipient display type", True, 200, Nothing)
                    Catch
                        WarningEvent(Selection, "Failed to set the 'msExchRecipientDisplayType' to 'RemoteMailUser' (0x6)", 200)
                    End Try
                End If

                'Add the contact's smtp address to the target account as a secondary address
                SetEmailAddressesOnTarget_ContactCreate(Selection, SourceLegacyDN, SmtpNamespace, False)

                ' Passing False in the call above means CurrentCoexistanceObject is not read
                ' there, so storing the contact afterwards is enough for later users of the
                ' selection.
                Selection.TargetRecipient.CurrentCoexistanceObject = TargetDirectoryEntry
                Try
                    ' Disposal errors are recorded but do not fail the creation.
                    parentContainer.Dispose()
                Catch ex As Exception
                    _Exceptions.Add(ex)
                End Try
            End With
        End If

    End Sub

    ''' <summary>
    ''' Adds the contact's SMTP address, and the legacy DN as x500 when given, to the target
    ''' account. On-premises targets are written through their directory entry. Office 365 backup
    ''' users are written through the coexistence object. Other Office 365 targets go through
    ''' Ellerix365Proxy.SetMailbox.
    ''' </summary>
    Private Sub SetEmailAddressesOnTarget_ContactCreate(ByVal Selection As MigrationSelection, ByVal StrLDN As String, ByVal StrNewAddress As String, Optional ByVal IsOffice365BasedSourceBackupUser As Boolean = False)

        Try
            If MigrationPackage.IsOffice365BasedTarget = False Then
                ' This path does not check for existing values before adding, unlike the Office
                ' 365 path.
                Selection.TargetRecipient.CurrentDirectoryObject.Properties("proxyAddresses").Add("smtp:" & StrNewAddress)
                If StrLDN <> String.Empty Then
                    Selection.TargetRecipient.CurrentDirectoryObject.Properties("proxyAddresses").Add("x500:" & StrLDN)
                End If
                Selection.TargetRecipient.CurrentDirectoryObject.CommitChanges()
            Else
                If IsOffice365BasedSourceBackupUser = True Then
                    ' Only the SMTP address is added here; StrLDN is not used in this branch.
                    Selection.TargetRecipient.CurrentCoexistanceObject.Properties("proxyAddresses").Add("smtp:" & StrNewAddress)

                    Selection.TargetRecipient.CurrentCoexistanceObject.CommitChanges()
                Else
                    ' The proxy list is copied, from the cached list when present and otherwise
                    ' from the mailbox data, so the cached copy changes only after SetMailbox
                    ' succeeds.
                    Dim targetMailboxData As Office365Mailbox = Selection.TargetRecipient.AdditionalProperties("MsolUserMailboxData")

                    Dim proxyAddresses As List(Of String)
                    If Selection.TargetRecipient.AdditionalProperties.ContainsKey("MsolUserMailboxProxys") Then
                        proxyAddresses = New List(Of String)(CType(Selection.TargetRecipient.AdditionalProperties("MsolUserMailboxProxys"), List(Of String)))
                    Else
                        proxyAddresses = New List(Of String)(targetMailboxData.EmailAddresses)
                    End If

                    proxyAddresses.Add("smtp:" & StrNewAddress)

                    If StrLDN <> String.Empty Then
                        ' Only the "x500:" and "X500:" spellings are checked, so any other casing
                        ' of an existing value would be added again.
                        If (proxyAddresses.Contains("x500:" & StrLDN) = False AndAlso proxyAddresses.Contains("X500:" & StrLDN) = False) Then
                            proxyAddresses.Add("x500:" & StrLDN)
                        End If
                    End If

                    Dim targetMsolUser As MsolUser = Selection.TargetRecipient.AdditionalProperties("MsolUserData")

                    Dim properties As New Dictionary(Of String, Object)
                    properties.Add("EmailAddresses", proxyAddresses.ToArray)
                    Try
                        ' On success both the returned mailbox data and the new list replace the
                        ' cached entries, so a later call starts from the updated addresses.
                        Selection.TargetRecipient.AdditionalProperties("MsolUserMailboxData") = Ellerix365Proxy.SetMailbox(MigrationPackage.TargetOffice365Info.Office365UserName, MigrationPackage.TargetOffice365Info.Office365Password, targetMsolUser.ID,
                                                                                                                            properties)
                        Selection.TargetRecipient.AdditionalProperties("MsolUserMailboxProxys") = proxyAddresses
                    Catch ex As Exception
                        ' This failure only warns, and the success status event below still runs.
                        WarningEvent("A problem occurred when attempting to set the Target office365 Object's addresses." & vbNewLine & ex.Message, 200)
                    End Try
                End If
            End If
            ' Any exception escaping the branches above skips this event and raises the 676
            ' warning instead.
            StatusEvent(Selection, STR_AddedTargetAddressOfTheSourceContact & StrNewAddress & STR_ToTheTargetWindowsAccountAsASecondaryEmailAddres, False, 200, Nothing)

        Catch ex As Exception
            WarningEvent(Selection, STR_FailedToAddTheTargetAddress & StrNewAddress & " of the new contact to the target windows account as a secondary email address. You will need to add this address manually.", 676)
        End Try

    End Sub

    ''' <summary>
    ''' Site-aware variant of the group add. For each source group it compares the group's site DN
    ''' with the contact's site DN, and asks ObtainDCfromSiteDn for a DC in the group's site when
    ''' they differ. AddDnToGroup reports success, and each group added successfully is appended to
    ''' the summary, separated by EvtLogSpace.
    ''' </summary>
    Public Sub Add55ContactToAllDls(ByVal selection As MigrationSelection, ByVal sourceMbx As DirectoryEntry, ByVal customRecipient As DirectoryEntry)
        Dim strPassword As String = Nothing
        Dim strAccount As String = Nothing
        Dim StrGroupSiteDn As String = Nothing
        Dim StrTargetSiteDn As String = Nothing
        Dim StrTargetDn As String = Nothing

        Dim StrAddedGroups As String = String.Empty
        Dim strDomain As String

        Dim membership As PropertyValueCollection = Nothing

        StatusEvent(selection, STR_AttemptingToAddNewContactToAllDistributionGroups, True, 620, Nothing)

        'Obtain group membership of source user
        membership = sourceMbx.Properties("memberOf")

        ' The Properties indexer returns an empty collection rather than Nothing when memberOf is
        ' absent, so that case runs no loop and ends with event 626.
        If Not membership Is Nothing Then

            StrTargetDn = EllerixADHelperClass.GetStringProp(customRecipient, "distinguishedName", vbCr)
            StrTargetSiteDn = EllerixADHelperClass.GetSiteDn(StrTargetDn)

            strAccount = _MigrationPackage.SourceEnvironment.DomainController.UserName
            strPassword = _MigrationPackage.SourceEnvironment.DomainController.Password
            strDomain = _MigrationPackage.SourceEnvironment.DomainController.Domain
            For Each groupDn As String In membership

                'Do a site-sensitive group-add here.
                'Logic similar to that in DoCollectionPropsMigration_UserCreate/SetApprovedSenders/ObtainDCbyLocation

                StrGroupSiteDn = EllerixADHelperClass.GetSiteDn(groupDn)
                ' Starts from the configured source DC, which is also passed as the fallback when
                ' a site lookup is needed.
                Dim targetDc As Object = _MigrationPackage.SourceEnvironment.DomainController.DomainControllerName
                If Not StrTargetSiteDn.Equals(StrGroupSiteDn, StringComparison.InvariantCultureIgnoreCase) Then
                    targetDc = EllerixADHelperClass.ObtainDCfromSiteDn(StrGroupSiteDn, strAccount, strPassword, strDomain, CType(targetDc, String))
                End If
                'targetDc is empty when the function exits w/o a DC! Each function that calls it must check
                If EllerixADHelperClass.AddDnToGroup(groupDn, StrTargetDn, CType(targetDc, String), strDomain, strAccount, strPassword) Then
                    StrAddedGroups = StrAddedGroups & groupDn & Enums.EvtLogSpace

                End If

            Next

            ' Event 625 lists the groups added, and 626 reports that none were.
            If StrAddedGroups <> String.Empty Then
                StatusEvent(selection, STR_CompletedAddingContactToTheFollowingDistribution & Enums.EvtLogSpace & StrAddedGroups, False, 625, Nothing)
            Else
                StatusEvent(selection, STR_CompletedAddingContactToDistributionGroups, True, 626, Nothing)
            End If


        End If

    End Sub

    ''' <summary>
    ''' Binds each source group through the source DC credentials and adds the contact's DN to its
    ''' member attribute. Only groups with a non-empty mailNickname are changed, and others are
    ''' skipped without a message. Groups that cannot be bound are warned about and written to a
    ''' tab-separated failure file.
    ''' </summary>
    Private Sub AddContactToAllDls(ByVal Selection As MigrationSelection, ByVal Sde As DirectoryEntry, ByVal Tde As DirectoryEntry)
        Dim StrTargetDn As String

        Dim strFailedGroups = New System.Text.StringBuilder
        Dim memberList As PropertyValueCollection = Nothing

        StatusEvent(Selection, STR_AttemptingToAddNewContactToAllDistributionGroups, True, 620, Nothing)

        'Obtain group membership of source user
        memberList = Sde.Properties("memberof")

        StrTargetDn = EllerixADHelperClass.GetStringProp(Tde, "distinguishedName", vbCr)

        If Not memberList Is Nothing Then
            Dim StrAddedGroups As String = String.Empty
            For i As Integer = 0 To memberList.Count - 1
                ' The bind path is the DC name, port and the group DN taken from memberof.
                Dim groupToAddUserDe As DirectoryEntry = EllerixADHelperClass.EllerixADHelper.GetAdObject(_MigrationPackage.SourceEnvironment.DomainController.DomainControllerName & ":" & _MigrationPackage.SourceEnvironment.DomainController.LdapPort & "/" & memberList(i),
                                                                                      _MigrationPackage.SourceEnvironment.DomainController.Domain,
                                                                                      _MigrationPackage.SourceEnvironment.DomainController.UserName,
                                                                                      _MigrationPackage.SourceEnvironment.DomainController.Password,
                                                                                      False, False, Nothing)

                If groupToAddUserDe IsNot Nothing Then
                    ' Only groups with an alias are treated as mail-enabled distribution groups
                    ' and receive the contact.
                    Dim strAlias As String = EllerixADHelperClass.GetStringProp(groupToAddUserDe, "mailNickname", vbCr)
                    If strAlias <> "" Then
                        Try
                            groupToAddUserDe.Properties("member").Add(StrTargetDn)
                            groupToAddUserDe.CommitChanges()
                            StrAddedGroups = StrAddedGroups & EllerixADHelperClass.GetStringProp(groupToAddUserDe, "distinguishedName", vbCr) & Enums.EvtLogSpace
                        Catch ex As Exception
                            WarningEvent(Selection, STR_TheContactCouldNotBeAddedTotTheFollowGroup & groupToAddUserDe.Name & STR_PleaseMakeSureYouHaveTheRequiredPermissionsError & Enums.EvtLogSpace & ex.ToString, 669)
                        End Try
                    End If
                    ' Releases the group binding whether or not the add succeeded.
                    groupToAddUserDe.Close()
                Else
                    WarningEvent("Could not add the new contact object to the following group " & memberList(i) & ". This could be caused by the group being in an untrusted domain, not having the required directory permissions, or the group was created in a remote site that has not replicated the group locally.", 988)
                    ' One line per unbound group: the group DN, a tab, then the contact DN.
                    strFailedGroups.Append(memberList(i)).Append(vbTab).Append(StrTargetDn).Append(vbCrLf)
                End If
            Next
            ' The StringBuilder length is used as a Boolean, so any recorded failure triggers the
            ' file write.
            If strFailedGroups.Length Then
                Try
                    ' Errors creating the folder are ignored, and a failed write below is likewise
                    ' ignored.
                    System.IO.Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\PostMigrationData")
                Catch
                End Try
                Try
                    ' Appends to a file named after the contact's mail attribute, so repeated runs
                    ' for one contact accumulate lines. An empty mail value yields
                    ' "CDL.Failures-.tab".
                    Microsoft.VisualBasic.FileIO.FileSystem.WriteAllText(System.IO.Path.Combine(My.Application.Info.DirectoryPath & "\PostMigrationData", "CDL.Failures-" & EllerixADHelperClass.GetStringProp(Tde, "mail", vbCr) & ".tab"),
                      strFailedGroups.ToString, True)
                Catch
                End Try
            End If

            ' Groups that failed are not counted here, so event 626 can follow even when failures
            ' were written to the file.
            If StrAddedGroups <> String.Empty Then
                StatusEvent(Selection, STR_CompletedAddingContactToTheFollowingDistribution & Enums.EvtLogSpace & StrAddedGroups, False, 625, Nothing)
            Else
                StatusEvent(Selection, STR_CompletedAddingContactToDistributionGroups, True, 626, Nothing)
            End If
        End If

    End Sub

End Class
