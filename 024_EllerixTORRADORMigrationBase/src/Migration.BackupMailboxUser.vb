' Creates a disabled, mail-enabled "BKU_" account in the source directory to stand in for a
' recipient being migrated, but only when coexistence is on. The single routine binds a parent
' container and creates the account. For Exchange 2003/2007 sources it also provisions a mailbox.
' It then copies configured attributes from the source and writes rollback markers into the
' account's proxyAddresses and url values. It also adds the account to address books and commits.
' Copied source values go onto the shared _RollBackProps stack and failures collect in
' _Exceptions. On any failure it restores the source LegacyExchangeDN, removes the new object and
' rethrows.
Imports System.Threading
Imports System.Net.Mail
Imports System.DirectoryServices.ActiveDirectory
Imports Ellerix.TORRADORCommon.HelperClass
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon.EnumAndConstant
Imports Ellerix.TORRADORCommon.EllerixADHelperClass
Imports Ellerix.TORRADORMigration.Base.CalendarOperations
Imports Ellerix.CommonClasses.LDAP
Imports System.DirectoryServices
Imports Ellerix.CommonClasses
Imports Ellerix.TORRADORMigration.Base.Mapi.Email
Imports Ellerix.TORRADORCommon
Imports Ellerix.Exchange2003
Imports System.Security.Cryptography
Imports Ellerix.TORRADORMigration.Base.Mapi
Imports System.DirectoryServices.AccountManagement
Imports Ellerix.GSM
Imports LDAPCommon = Ellerix.CommonClasses.LDAP.Common

Partial Public Class Migration
    Implements IDisposable

#Region "backup users"
    ''' <summary>
    ''' IsOffice365SourceBackupUser switches to the Office 365 conventions. In that mode the backup
    ''' keeps the source's LegacyExchangeDN and displayName, and the source's own LegacyExchangeDN
    ''' gets a "MIGRATED" suffix. It also routes mail to NewSMTPAddressForSourceBackupUserRouting.
    ''' On success the committed entry is stored in
    ''' Selection.TargetRecipient.CurrentCoexistanceObject.
    ''' </summary>
    Private Sub DoCreateBackupMailboxUser(ByVal Selection As DomainObjects.MigrationSelection, Optional ByVal IsOffice365SourceBackupUser As Boolean = False, Optional ByVal NewSMTPAddressForSourceBackupUserRouting As String = "")


        Dim IsInDevelopment As Boolean = HelperClass.ObtainAppSetting("ShowDebugInfoForBackupUserProcessing", HelperClass.AppSettingType.Boolean, "Control", False, "")
        ' Both entries are declared outside the Try so the outer Catch can delete the half-built
        ' object and the Finally can dispose the parent.
        Dim NewContactParent As DirectoryEntry = Nothing
        Dim NewContact As DirectoryEntry = Nothing
        ' Stays empty until the source LegacyExchangeDN is captured further down, and the outer
        ' Catch writes it back only when it is non-empty.
        Dim innerSourceLegacyDN As String = String.Empty
        Try

            Dim uic As TORRADORCommon.DomainObjects.UICOExistence = _MigrationPackage.UISettings.UICOExistenceSettings
            If Not uic.IsCoexistence Then
                ' Nothing has been bound yet, so the Finally block has nothing to dispose.
                Return
            End If

            If uic.ContactCreationOptions.SameLocationAsSource Then
                NewContactParent = Selection.SourceRecipient.CurrentDirectoryObject.Parent
            Else
                Dim dc_Path As String = String.Empty
                With _MigrationPackage.SourceEnvironment.DomainController

                    ' The path joins the LDAP prefix, the domain controller name and port, a
                    ' separator and the configured container location from the coexistence
                    ' settings.
                    dc_Path = String.Concat(STR_LDAP, .DomainControllerName, ":", .LdapPort, STR_LDAPPathSeperator, _MigrationPackage.UISettings.UICOExistenceSettings.ContactCreationOptions.ContactLocationInSource)
                    Try
                        NewContactParent = EllerixADHelperClass.EllerixADHelper.GetAdObject(dc_Path, .Domain, .UserName, .Password, False, False, Nothing)
                    Catch ex As Exception
                        ' A bind failure is recorded and turned into Nothing, so the check below
                        ' raises one uniform error for both container choices.
                        _Exceptions.Add(ex)
                        NewContactParent = Nothing
                    End Try
                End With
            End If

            If NewContactParent Is Nothing Then
                Throw New Exception(STR_CouldNotBindToTargetContainerToCreateContactObje)
            End If

            Try
                Dim newcontactSamAccount As String = ""
                Dim error_msg As String = ""
                Dim newGuid As Guid = System.Guid.NewGuid()
                Dim errorString As String = Nothing
                ' The first 15 characters of a GUID string look like "3f2a9c1e-7b4d-4", which
                ' gives a unique sAMAccountName base; the "BKU_" prefix is added after cleaning.
                newcontactSamAccount = EllerixADHelperClass.EllerixADHelper.CleanSamAccountName(newGuid.ToString().Substring(0, 15), errorString, False)
                newcontactSamAccount = "BKU_" & newcontactSamAccount
                If String.IsNullOrEmpty(newcontactSamAccount) Then
                    Throw New Exception(error_msg)
                End If
                Dim oldCn As String = EllerixADHelperClass.GetStringProp(Selection.SourceRecipient.CurrentDirectoryObject, "cn", vbCr)
                Dim rawContactName As String = "BKU_" & oldCn
                Dim newContactName As String = EscapeCN(rawContactName)
                ' The cn limit is 64 characters. For a longer escaped name, the unescaped name is
                ' cut to at most 62 characters and shortened further until its escaped form fits.
                If newContactName.Length > 64 Then
                    ' Example: a 70-character raw name with nothing to escape is cut to 62
                    ' characters and fits at once. If the name contains characters that EscapeCN
                    ' expands, the loop drops one raw character at a time until the escaped form
                    ' is 64 or less.
                    Dim rawLength As Integer = Math.Min(rawContactName.Length, 64 - 2)
                    newContactName = EscapeCN(rawContactName.Substring(0, rawLength))
                    Do While newContactName.Length > 64
                        rawLength -= 1
                        newContactName = EscapeCN(rawContactName.Substring(0, rawLength))
                    Loop
                End If
                ' Creates the account with the disabled-account and mail-enabled flags combined by
                ' Or. Any failure leaves NewContact as Nothing, which raises the error below.
                NewContact = EllerixADHelperClass.EllerixADHelper.CreateAccount(NewContactParent, "CN=" & newContactName, newcontactSamAccount, False, EllerixADHelperClass.EllerixADHelper.UserStatus.NormalAccountAccountDisabled Or EllerixADHelperClass.EllerixADHelper.UserStatus.Mailenabled)
            Catch ex As Exception
                _Exceptions.Add(ex)

                NewContact = Nothing

            End Try

            If NewContact Is Nothing Then
                Throw New Exception(STR_CouldNotAddNewContactObjectToTargetContainerPlas)
            Else
                Try
                    ' Reloads the new entry's properties from the directory; a failure here is
                    ' ignored on purpose, since later steps write through the same entry.
                    NewContact.RefreshCache()
                Catch ex As Exception

                End Try
            End If

            If IsOffice365SourceBackupUser Then
                ' This value can be replaced by the attribute copy below when adminDescription is
                ' in the copy list and not excluded; in that case the copied value gets a "User_"
                ' prefix.
                SetProp(NewContact, "adminDescription", "User_Removed from AADC replication", True)
            End If

            If MigrationPackage.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.Exchange2003 OrElse
                MigrationPackage.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.Exchange2007 Then

                'set windows account password and enable account so 2003 will recognize it as a mailco user

                Try
                    'disable new windows account for exchange recognition
                    Dim disabledAccount As Boolean = _Ex2003Helper.DisableUserAccount(NewContact, True)
                    ' When the helper reports False, a password is set and committed and the
                    ' helper is called again. A second False raises an error, but that error is
                    ' caught by the surrounding Catch and reported with the password-policy
                    ' message.
                    If Not disabledAccount Then
                        'set password
                        Try
                            ' The configured default password is used when it is non-empty;
                            ' otherwise the built-in constant is used.
                            If HelperClass.ObtainAppSetting("DefaultPasswordForWindowsAccounts", HelperClass.AppSettingType.String, "Control", False, "") <> String.Empty Then
                                NewContact.Invoke("setPassword", HelperClass.ObtainAppSetting("DefaultPasswordForWindowsAccounts", HelperClass.AppSettingType.String, "Control", False, ""))   'SET THE PASSWORD IN LDAP WAY 
                            Else
                                NewContact.Invoke("setPassword", EnumAndConstant.DefaultPasswordCreatedAccounts)   'SET THE PASSWORD IN LDAP WAY 
                            End If
                            NewContact.CommitChanges()
                            'try to enable again
                            disabledAccount = _Ex2003Helper.DisableUserAccount(NewContact, True)
                            If Not disabledAccount Then
                                Throw New Exception("Could not enable the target new backup co-existence mailbox Windows account. A password policy restriction could be preventing this.")

                            End If


                        Catch ex As Exception
                            Throw New Exception("Could not set password on new backup co-existence windows account. A password policy restriction could be preventing this.")
                        End Try

                    End If
                    ' Mailbox provisioning for these source versions is done by writing attributes
                    ' directly. homeMDB comes from the source so the mailbox lands on the same
                    ' store, and msExchMailboxGuid is a new random value. The mailnickname set
                    ' here is replaced later by the "BKU_" form.
                    NewContact.Properties("msExchUserAccountControl").Value = 0
                    If EllerixADHelperClass.GetProp(NewContact, "msExchMasterAccountSid", False) IsNot Nothing Then
                        NewContact.Properties("msExchMasterAccountSid").Clear()
                    End If
                    NewContact.Properties("mailnickname").Value = System.Guid.NewGuid().ToString
                    NewContact.Properties("homeMDB").Value = GetProp(Selection.SourceRecipient.CurrentDirectoryObject, "homeMDB", True)
                    EllerixADHelperClass.SetProp(NewContact, "msExchMailboxGuid", System.Guid.NewGuid().ToByteArray, True)
                    ' The commit is needed before the wait below, because the loop looks for a
                    ' LegacyExchangeDN value on the stored object.
                    NewContact.CommitChanges()
                    StatusEvent(Selection, "New backup co-existence mailbox has just been created, waiting up to 3 min for DC/GC replication.", True, 200, Nothing)
                    Dim timeNow As DateTime = DateTime.Now
                    ' Polls every 5 seconds for up to 3 minutes, which is at most about 36 checks.
                    ' The loop ends quietly when time runs out, even if LegacyExchangeDN never
                    ' appears.
                    Do Until LDAPCommon.GetStringProp(NewContact, "LegacyExchangeDN", vbCr) <> String.Empty
                        Thread.Sleep(5000)
                        Dim timeElapsed As TimeSpan = DateTime.Now.Subtract(timeNow)
                        If timeElapsed.TotalMinutes >= 3 Then Exit Do
                    Loop
                Catch ex As Exception
                    ' Rethrows unchanged so the outer handler can clean up the new object.
                    Throw
                End Try

            End If

            ' Debug pause controlled by an app setting; the modal message box blocks this thread
            ' until it is dismissed.
            If CBool(HelperClass.ObtainAppSetting("STOPWITHMESSAGEBOX", HelperClass.AppSettingType.Boolean, "Control", False, "")) Then

                MsgBox("Stopped here for you, per the registry")

            End If
            Dim lAttributeListForBackupMailUserCopyProperties As New List(Of String)
            Dim StrAttributeListForBackupMailUserCopyProperties As String = HelperClass.ObtainAppSetting("BackupMailUserCopyProps", HelperClass.AppSettingType.String, "Control", False, "")
            ' The copy list must be non-empty and contain at least one comma, so a list naming a
            ' single attribute is rejected as well.
            If StrAttributeListForBackupMailUserCopyProperties = String.Empty OrElse StrAttributeListForBackupMailUserCopyProperties.Contains(",") = False Then
                ErrorEvent(Selection, "Could not obtain the attribute list needed to build the co-existence object. If you have set the registry key BackupMailUserCopyProps incorrectly, please remove it to use the default properties of correct the value and try again", Nothing, False)
                Throw New NotSupportedException("Could not obtain the attribute list needed to build the co-existence object.")
            End If

            Dim lExcludedProperties As New List(Of String)
            Try
                ' When this setting cannot be read, the error is only logged and the exclusion
                ' list stays empty, so every listed attribute is copied.
                lExcludedProperties.AddRange(CType(HelperClass.ObtainAppSetting("SourceAttributesToPreserveDuringCoexistence", HelperClass.AppSettingType.ArrayList, "Control", False, ""), IEnumerable(Of String)))
            Catch ex As Exception
                ErrorEvent(Selection, "Error getting list of excluded properties from the registry. The error was: " & ex.Message, ex, True)
            End Try

            Dim CoexPreservedProperties As New List(Of String)
            Try
                CoexPreservedProperties.AddRange(CType(HelperClass.ObtainAppSetting("CoexAttributesPreservedOnBKUandUser", HelperClass.AppSettingType.ArrayList, "Control", False, ""), IEnumerable(Of String)))
            Catch ex As Exception
                ErrorEvent(Selection, "Error getting list of preserved properties from the registry. The error was: " & ex.Message, ex, True)
            End Try

            ' Attributes named in both lists are taken off the exclusion list, so they are copied.
            ' Example: excluded {"mail","info"} with preserved {"INFO"} leaves {"mail"}. Exit For
            ' is required because removing from a List while enumerating it makes the next
            ' iteration throw. Only the first matching entry is removed.
            For Each preservedProperty As String In CoexPreservedProperties
                For Each excludedProp As String In lExcludedProperties
                    If excludedProp.Equals(preservedProperty, StringComparison.OrdinalIgnoreCase) Then
                        lExcludedProperties.Remove(excludedProp)
                        Exit For
                    End If
                Next
            Next

            Dim propsNotCopiedListStr As New Text.StringBuilder
            propsNotCopiedListStr.AppendLine("The following list of attributes have been excluded from being copied to the co-existence object based on user request: ")
            propsNotCopiedListStr.AppendLine("")

            ' Split keeps any spaces around commas, so each entry must match the attribute name
            ' exactly apart from case.
            lAttributeListForBackupMailUserCopyProperties.AddRange(StrAttributeListForBackupMailUserCopyProperties.Split(","c))

            ' An excluded attribute falls through to the report line at the end of the loop. A
            ' copied one ends with Continue For and is not listed.
            For Each aProp As String In lAttributeListForBackupMailUserCopyProperties
                If lExcludedProperties.Contains(aProp, StringComparer.OrdinalIgnoreCase) Then
                Else
                    Try
                        ' Null values are skipped. Each non-null value is pushed onto the shared
                        ' rollback stack with its name and FocusObject.Source before it is written
                        ' to the backup.
                        Dim oValue As Object = GetProp(Selection.SourceRecipient.CurrentDirectoryObject, aProp, True)
                        If oValue IsNot Nothing Then
                            _RollBackProps.Push(New Migration.RollBackProp(aProp, oValue, FocusObject.Source))

                            'addded special case handling for backing up office 365 users in support of soft delete processing
                            If IsOffice365SourceBackupUser AndAlso aProp = "adminDescription" Then
                                ' Example: "Removed" becomes "User_Removed", while "user_Removed"
                                ' is kept as is because the check ignores case.
                                If Not CStr(oValue).StartsWith("User_", StringComparison.InvariantCultureIgnoreCase) Then
                                    oValue = "User_" & oValue
                                End If
                            End If
                            SetProp(NewContact, aProp, oValue, True)
                        End If
                    Catch ex As Exception
                        ' One failing attribute is recorded and the loop goes on with the next;
                        ' the cache refresh runs after every copied attribute either way.
                        _Exceptions.Add(ex)
                    Finally
                        Try
                            NewContact.RefreshCache()
                        Catch ex As Exception
                            _Exceptions.Add(ex)
                        End Try

                    End Try
                    Continue For
                End If
                propsNotCopiedListStr.AppendLine(aProp)
            Next
            If lExcludedProperties.Count > 0 Then
                ' Sent whenever the exclusion list is non-empty, even if none of its entries
                ' appeared in the copy list; in that case only the header is reported.
                StatusEvent(Selection, propsNotCopiedListStr.ToString, True, 33312, Nothing)
            End If

            EllerixADHelperClass.SetProp(NewContact, "msExchHideFromAddressLists", True, True)
            ' Captured before the source value can be changed in the Office 365 branch, so the
            ' outer handler can restore it.
            innerSourceLegacyDN = EllerixADHelperClass.GetStringProp(Selection.SourceRecipient.CurrentDirectoryObject, "LegacyExchangeDN", vbCr)
            If IsOffice365SourceBackupUser = True Then
                ' Example: for a source value ending in "/cn=user1", the Office 365 case gives the
                ' backup "/cn=user1" and the source "/cn=user1MIGRATED". Otherwise the backup gets
                ' "/cn=user1MIGRATED" and the source is left unchanged.
                EllerixADHelperClass.SetProp(NewContact, "LegacyExchangeDN", EllerixADHelperClass.GetStringProp(Selection.SourceRecipient.CurrentDirectoryObject, "LegacyExchangeDN", vbCr), True)
                EllerixADHelperClass.SetProp(Selection.SourceRecipient.CurrentDirectoryObject, "LegacyExchangeDN", EllerixADHelperClass.GetStringProp(Selection.SourceRecipient.CurrentDirectoryObject, "LegacyExchangeDN", vbCr) & "MIGRATED", True)
            Else
                EllerixADHelperClass.SetProp(NewContact, "LegacyExchangeDN", EllerixADHelperClass.GetStringProp(Selection.SourceRecipient.CurrentDirectoryObject, "LegacyExchangeDN", vbCr) & "MIGRATED", True)
            End If

            ' The timestamp uses DateTime.Now in the current culture's format, followed by the
            ' source object's ADsPath.
            EllerixADHelperClass.SetProp(NewContact, "info", "This backup mailbox created on " & DateTime.Now & " in support of migrated Exchange object " & Selection.SourceRecipient.CurrentDirectoryObject.Path.ToString, True)

            If IsOffice365SourceBackupUser Then
                EllerixADHelperClass.SetProp(NewContact, "displayName", EllerixADHelperClass.GetProp(Selection.SourceRecipient.CurrentDirectoryObject, "displayName", False), True)
            Else
                EllerixADHelperClass.SetProp(NewContact, "displayName", "BKU_" & EllerixADHelperClass.GetProp(Selection.SourceRecipient.CurrentDirectoryObject, "displayName", False), True)
            End If

            ' The OWA block is skipped for Office 365 backups; a failure only produces warning
            ' 822.
            If Not IsOffice365SourceBackupUser AndAlso Not _Ex2003Helper.SetDisableOWA(NewContact, _MigrationPackage.MigrationType.SourceExchangeVersion) Then
                WarningEvent(Selection, "Could not set block for OWA access to the new backup mailbox used for coexistence.", 822)
            End If

            ' Overwrites any mailNickname set earlier with "BKU_" and 15 GUID characters.
            EllerixADHelperClass.SetProp(NewContact, "mailNickname", "BKU_" & System.Guid.NewGuid().ToString.Substring(0, 15), True)
            Dim proxys As New ArrayList
            Dim newsmtp As String = String.Empty
            If IsOffice365SourceBackupUser = True Then
                ' The Office 365 branch uses the caller's routing address as given.
                newsmtp = NewSMTPAddressForSourceBackupUserRouting
            Else
                If Not String.IsNullOrEmpty(Selection.SourceRecipient.PrimarySmtp(False)) Then
                    If HelperClass.ObtainAppSetting("UseAltSMTPConventionOnSourceMod", HelperClass.AppSettingType.Boolean, "Control", False, "") = True AndAlso _
                       Selection.SourceRecipient.PrimarySmtp(False).Contains("@") Then
                        ' The address is built from the parsed source name and ParsedSMTP(1), and
                        ' only when the setting is on and the primary address has an "@".
                        newsmtp = Selection.SourceRecipient.ParsedSMTPforSourceMods & "@" & Selection.SourceRecipient.ParsedSMTP(1)
                    Else

                        'larger backup emaiID used to avoid collisions
                        ' A source before Exchange 2013 is given no CAS name (SourceExProxy): its domain is then the source's own, as on the source object.
                        newsmtp = Selection.SourceRecipient.ParsedSMTPforSourceMods & ".HasBeenMigratedTo." & [Enum].GetName(GetType(Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion), _MigrationPackage.MigrationType.TargetExchangeVersion).ToString & "@" & If(Selection.SourceRecipient.AdditionalProperties.ContainsKey("SourceExProxy"), Selection.SourceRecipient.AdditionalProperties("SourceExProxy"), Selection.SourceRecipient.ParsedSMTP(1))


                    End If

                Else

                    ' Without a primary address, the name part is the sAMAccountName plus 8 GUID
                    ' characters. Example: "user1a1b2c3d4.HasBeenMigratedTo.<target version
                    ' name>@example.com". The domain comes from SourceExProxy when present and
                    ' otherwise from ParsedSMTP(1).
                    newsmtp = Selection.SourceRecipient.SamAccountName & System.Guid.NewGuid.ToString.Substring(0, 8) & ".HasBeenMigratedTo." & [Enum].GetName(GetType(Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion), _MigrationPackage.MigrationType.TargetExchangeVersion).ToString & "@" & If(Selection.SourceRecipient.AdditionalProperties.ContainsKey("SourceExProxy"), Selection.SourceRecipient.AdditionalProperties("SourceExProxy"), Selection.SourceRecipient.ParsedSMTP(1))
                End If
            End If

            'set new target Backup user's showabs whitch it's a clone
            Try
                Dim listOfSourceDisplayAddresses As New List(Of String)
                Dim listOfSourceAddressBooksAsDN As New List(Of String)
                listOfSourceAddressBooksAsDN.AddRange(LDAPCommon.GetStringArray(Selection.SourceRecipient.CurrentDirectoryObject, "showInAddressBook"))

                For Each AB As String In listOfSourceAddressBooksAsDN

                    ' Each source address book DN is recorded as "AB|<dn>" in the backup's url
                    ' values, so its original memberships can be read back later.
                    listOfSourceDisplayAddresses.Add("AB|" & AB)

                Next
                If listOfSourceDisplayAddresses.Count <> 0 Then

                    LDAPCommon.AddToProp(NewContact, "url", listOfSourceDisplayAddresses.ToArray, True)

                End If

            Catch ex As Exception

                ' Failure is logged but not fatal; the backup is still built without these
                ' records.
                ErrorEvent(Selection, "Could not backup the showInAddressBook attributes. These may not be restored during a rollback.", ex, True)

            End Try

            ' Records the source's hide flag as "HideAB|True" or "HideAB|False", which is CStr of
            ' the Boolean.
            LDAPCommon.AddToProp(NewContact, "url", "HideAB|" & CStr(GetBooleanProp(Selection.SourceRecipient.CurrentDirectoryObject, "msExchHideFromAddressLists")), True)
            ' Uppercase "SMTP:" marks newsmtp as the primary address. The other entries carry
            ' source and target identity markers.
            proxys.Add("SMTP:" & newsmtp)
            If IsOffice365SourceBackupUser = False Then
                proxys.Add("MIGRATED:" & Selection.TargetRecipient.TargetDN)
            Else
                ' The Office 365 branch expects the target recipient's additional properties to
                ' hold an MsolUser under "MsolUserData".
                Dim msoluser As Ellerix.MSOL.MsolUser = CType(Selection.TargetRecipient.AdditionalProperties("MsolUserData"), Ellerix.MSOL.MsolUser)
                proxys.Add("O365OID:" & msoluser.ID)
                ' Reads the backup's legacyExchangeDN, which in this branch was given the source's
                ' original value above.
                proxys.Add("SRCLDN:" & GetProp(NewContact, "legacyExchangeDN", True))

            End If
            ' EllerixADHelperClass.SetProp (prop) we will use this to bind to the object later when a rollback is needed. we need to know how the rollback object was processed.  if it was processed with the O365 mailbox convention then that matters.  we also need to know if it has been converted from a .net contact to a .exchange-mailUser

            proxys.Add("SRCGUID:" & Selection.SourceRecipient.CurrentDirectoryObject.Guid.ToString)
            ' SRCGUID, SRCDN and the RBMode marker (a new GUID plus "_O365BKU") are added on both
            ' branches.
            proxys.Add("SRCDN:" & Selection.SourceRecipient.CurrentDirectoryObject.Path)
            proxys.Add("RBMode:" & System.Guid.NewGuid().ToString() & "_O365BKU")

            ' proxyAddresses is written as one whole array, replacing any values set earlier.
            EllerixADHelperClass.SetProp(NewContact, "proxyAddresses", proxys.ToArray, True)
            EllerixADHelperClass.SetProp(NewContact, "mail", newsmtp, True)

            ' Matches the source version's enum name by suffix. Example: "Exchange2007" matches
            ' and uses the VLV lists, while "Exchange2003" does not and uses the older list names.
            If System.Text.RegularExpressions.Regex.IsMatch(_MigrationPackage.MigrationType.SourceExchangeVersion.ToString(), pattern:="201[0369]$|2007$") Then

                Dim allMailboxesAbDn As String = ""
                Dim allRecipientsAbDn As String = ""

                ' Searches the configuration container's subtree for address book containers and
                ' keeps the DN whose cn matches, ignoring case. A list that is not found leaves
                ' its entry as an empty string.
                Using ConfigContainer As DirectoryEntry = LDAPCommon.GetConfigContainer(Selection.SourceRecipient.CurrentDirectoryObject, ""), abSearcher As DirectorySearcher = LDAPCommon.CreateDirectorySearcher(True, ConfigContainer, SearchScope.Subtree, "(&(objectcategory=AddressBookContainer))", New String() {"distinguishedName", "cn", "objectGuid"}), abSearchResults As SearchResultCollection = abSearcher.FindAll()
                    For Each abSearchResult As SearchResult In abSearchResults
                        Dim abCommonName As String = LDAPCommon.GetSRStringProp(abSearchResult, "cn", vbCr, False)

                        If abCommonName.Equals("All Mailboxes(VLV)", StringComparison.OrdinalIgnoreCase) Then
                            allMailboxesAbDn = (LDAPCommon.GetSRStringProp(abSearchResult, "distinguishedName", vbCr, False))
                        ElseIf abCommonName.Equals("All Recipients(VLV)", StringComparison.OrdinalIgnoreCase) Then
                            allRecipientsAbDn = (LDAPCommon.GetSRStringProp(abSearchResult, "distinguishedName", vbCr, False))
                        End If
                    Next
                End Using
                Try
                    ' Failure to set address book membership only produces a warning.
                    LDAPCommon.SetProp(NewContact, "showInAddressBook", New String() {allMailboxesAbDn, allRecipientsAbDn}, True)
                    StatusEvent(Selection, "Added co-existence object to address books", True, 200, Nothing)
                Catch ex As Exception
                    WarningEvent(Selection, "Failed to set the co-existence object's 'showInAddressBook' value.  ERROR:  " & ex.Message, 200)
                End Try
            Else
                Dim allUsersAbDn As String = ""
                Dim globalAddressListAbDn As String = ""

                ' Same search as above, but matching the older list names "All users" and "Default
                ' Global Address" exactly, ignoring case.
                Using ConfigContainer As DirectoryEntry = LDAPCommon.GetConfigContainer(Selection.SourceRecipient.CurrentDirectoryObject, ""), abSearcher As DirectorySearcher = LDAPCommon.CreateDirectorySearcher(True, ConfigContainer, SearchScope.Subtree, "(&(objectcategory=AddressBookContainer))", New String() {"distinguishedName", "cn", "objectGuid"}), abSearchResults As SearchResultCollection = abSearcher.FindAll()
                    For Each abSearchResult As SearchResult In abSearchResults
                        Dim abCommonName As String = LDAPCommon.GetSRStringProp(abSearchResult, "cn", vbCr, False)

                        If abCommonName.Equals("All users", StringComparison.OrdinalIgnoreCase) Then
                            allUsersAbDn = (LDAPCommon.GetSRStringProp(abSearchResult, "distinguishedName", vbCr, False))
                        ElseIf abCommonName.Equals("Default Global Address", StringComparison.OrdinalIgnoreCase) Then
                            globalAddressListAbDn = (LDAPCommon.GetSRStringProp(abSearchResult, "distinguishedName", vbCr, False))
                        End If
                    Next
                End Using
                Try
                    LDAPCommon.SetProp(NewContact, "showInAddressBook", New String() {allUsersAbDn, globalAddressListAbDn}, True)
                    StatusEvent(Selection, "Added co-existence object to address books", True, 200, Nothing)
                Catch ex As Exception
                    WarningEvent(Selection, "Failed to set the co-existence object's 'showInAddressBook' value.  ERROR:  " & ex.Message, 200)
                End Try

            End If

            ' For Office 365 targets, the source account's SID gets GenericAll on the backup,
            ' inherited by all descendants. The SID is parsed from the binary objectSid starting
            ' at offset 0, and the rule is persisted by the commit below.
            If _MigrationPackage.IsOffice365BasedTarget Then

                'get the source object sid, and give fullpermission to self ( Administrator permission ) 
                'Get the objectSID of the source object and reverse as two byte chunk   
                Dim byteSid As Byte() = (LDAPCommon.GetBinaryProp(Selection.SourceRecipient.CurrentDirectoryObject, "objectSid", True))

                Dim sidId As New System.Security.Principal.SecurityIdentifier(byteSid, 0)
                'add Permission to 
                NewContact.ObjectSecurity.AddAccessRule(New ActiveDirectoryAccessRule( _
                                                                                 sidId, ActiveDirectoryRights.GenericAll, _
                                                                     Security.AccessControl.AccessControlType.Allow, ActiveDirectorySecurityInheritance.All))
            End If


            Try
                ' Single commit for everything set since the last commit. Only after it succeeds
                ' is the entry handed to the target recipient as its coexistence object.
                NewContact.CommitChanges()
                Selection.TargetRecipient.CurrentCoexistanceObject = NewContact
                Try
                    ' The property dump is for logging only, so any failure here is ignored.
                    StatusEvent(Selection, "Source co-existence object's AD properties after creation are as follows..." & vbCrLf & vbCrLf & EllerixADHelperClass.DirPropsToEventString(Selection.TargetRecipient.CurrentCoexistanceObject) & vbCrLf & vbCrLf, True, 76, Nothing)
                Catch ex As Exception
                End Try


            Catch ex As Exception

                ' An inner failure deletes the new object and rethrows. The outer handler then
                ' logs again and restores the source LegacyExchangeDN.
                ErrorEvent(Selection, "Failed to create the backup co-existence object.", ex, True)
                Try
                    NewContact.RefreshCache()
                Catch ex2 As Exception

                End Try
                Try
                    NewContactParent.Children.Remove(NewContact)
                    NewContactParent.CommitChanges()
                    ' Cleared after a successful delete so the outer handler does not try to
                    ' remove it a second time.
                    NewContact = Nothing
                Catch ex4 As Exception

                    ' A failed delete rethrows the delete error, which replaces the commit error.
                    Throw

                End Try

                Throw

            End Try

        Catch outerEX As Exception

            ErrorEvent(Selection, "Failed to create the backup co-existence object.", outerEX, True)
            Try
                ' NewContact may be Nothing here (for example after the inner delete), and the
                ' resulting exception is just recorded.
                NewContact.RefreshCache()
            Catch ex1 As Exception
                _Exceptions.Add(ex1)
            End Try

            Try
                Selection.SourceRecipient.CurrentDirectoryObject.RefreshCache()
            Catch ex1 As Exception
                _Exceptions.Add(ex1)
            End Try

            Try
                If innerSourceLegacyDN <> String.Empty Then
                    ' Writes back the value captured before any change. On non-Office 365 paths
                    ' the source value was never changed, so this rewrites the same value.
                    SetProp(Selection.SourceRecipient.CurrentDirectoryObject, "LegacyExchangeDN", innerSourceLegacyDN, True)
                End If

            Catch ex5 As Exception
                _Exceptions.Add(ex5)
                ErrorEvent(Selection, "Could not restore the source LegacyExchangeDN to " & innerSourceLegacyDN & ".", ex5, True)
            End Try
            Try
                ' Removes the backup when it still exists so a failed run leaves no partial object
                ' behind.
                If NewContactParent IsNot Nothing AndAlso NewContact IsNot Nothing Then
                    NewContactParent.Children.Remove(NewContact)
                    NewContactParent.CommitChanges()
                End If
            Catch ex4 As Exception

                _Exceptions.Add(ex4)
                ' A failed delete rethrows the delete error instead of the original one.
                Throw

            End Try

            ' Rethrows the original failure to the caller once cleanup has finished.
            Throw

        Finally
            Try

                ' Only the parent entry is disposed here; NewContact is left open because on
                ' success it is handed to the target recipient.
                If NewContactParent IsNot Nothing Then
                    NewContactParent.Dispose()
                End If
            Catch ex6 As Exception
                _Exceptions.Add(ex6)
            End Try
        End Try


    End Sub
#End Region

End Class
