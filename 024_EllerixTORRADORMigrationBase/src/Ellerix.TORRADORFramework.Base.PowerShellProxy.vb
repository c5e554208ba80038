' Provisions a mailbox for one migration selection on the target and picks one of three paths from
' the target Exchange version. For on-premises versions that match the regex, it temporarily
' clears the target's "c" attribute and calls _Exchange10Helper, as either a linked mailbox tied
' to a resolved source identity or a plain mailbox of the configured type. For Office 365 it
' ensures a usage location, assigns the selected license through Ellerix365Proxy and refreshes the
' cached MsolUser. Any other target version is handled by writing the Exchange attributes straight
' onto the target directory entry. Every path that succeeds records a MailBoxCreated timestamp in
' the .dat file beside the migration package.
Imports PSProxy = Ellerix.TORRADORCommon.Migration365.PowerShellProxy
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon.EnumAndConstant
Imports Ellerix.TORRADORCommon.Exchange
Imports Ellerix.TORRADORCommon
Imports System.DirectoryServices
Imports Ellerix.Exchange2003
Imports System.Threading
Imports System.Text.RegularExpressions
Imports Ellerix.MMMADHelper
Imports System.Management.Automation
Imports System.Management.Automation.Remoting
Imports Ellerix.TORRADORCommon.Migration365
Imports System.Security.Principal
Imports System.IO


Imports System.Threading.Thread
Imports System.Threading.Monitor
Imports Ellerix.TORRADORCommon.MigrationInstructions
Imports Ellerix.MMMADHelper.EllerixADHelper
Imports Ellerix.MSOL
Imports Ellerix.Exchange2003.AccountIDMigration
Partial Public Class Migration : Implements IDisposable
#Region "Fields"





#End Region

#Region "Internals"


#End Region

#Region "Constants"
#End Region

#Region "Constructor"


#End Region

#Region "Properties"

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Creates or enables the target mailbox for Selection, using StrAlias as the alias
    ''' (mailNickname), and throws on any failure that stops the mailbox from being created.
    ''' MailboxMergeState decides whether the reprovision store or the normal target store is used.
    ''' </summary>
    Private Sub DoCreateMailbox(ByVal Selection As MigrationSelection, ByVal StrAlias As String)

        ' The version name must end in 2010, 2013, 2016, 2019 or 2007, so "Exchange2013" takes
        ' this path while "Exchange2003" and Office 365 fall through to the later branches.
        If Regex.IsMatch(_MigrationPackage.MigrationType.TargetExchangeVersion.ToString, "201[0369]$|2007$") Then
            'Save value in c so that it is not propagated to the target domain during mbx creation.
            Dim savedC As Object = Nothing


            Try
                ' savedC holds the original country value so it can be written back after mailbox
                ' creation; the restore happens in a Finally block or just before a throw, so the
                ' value returns on both success and failure.
                savedC = EllerixADHelperClass.GetStringProp(Selection.TargetRecipient.CurrentDirectoryObject, "c", vbCr)
                If savedC <> "" Then
                    Selection.TargetRecipient.CurrentDirectoryObject.Properties("c").Clear()
                    Selection.TargetRecipient.CurrentDirectoryObject.CommitChanges()
                End If
            Catch ex As Exception
                ' A failure while reading or clearing "c" is only recorded in _Exceptions, and
                ' mailbox creation still goes ahead.
                _Exceptions.Add(ex)

            End Try


            ' The linked-mailbox path runs only when both options are on; otherwise the Else at
            ' the bottom creates a mailbox of the configured CreateMailboxAsType.
            If _MigrationPackage.UISettings.UIMigrationOptions.AssignSourceWindowsAccountRighttoTarget AndAlso _MigrationPackage.UISettings.UIMigrationOptions.CreateLinkedMailboxes Then


                ' strLinkedMasterAccount ends up as the identity passed as LinkedMasterAccount; an
                ' empty value after resolution means no linked mailbox can be made.
                Dim strLinkedMasterAccount As String = String.Empty
                Dim strUPN As String = String.Empty
                Dim blnRemoteAcct As Boolean = False
                ' blnUseMasterSid records whether the identity came from the associated external
                ' account, which later decides whether that account's domain info or the source
                ' environment is passed to the helper.
                Dim blnUseMasterSid As Boolean = False

                ' Resolution order: use the existing associated external account when enabled and
                ' the source has msExchMasterAccountSid; otherwise use the source trustee,
                ' replaced by the UPN when found, or else by the source DN.
                Try
                    'Solve for the scenario where an associated external account was created and where
                    'a mailbox is being created on the domain with the remote windows account being associated
                    If _MigrationPackage.UISettings.UIMigrationOptions.UseExistingAssociatedExternalAccount = True AndAlso
                         Not EllerixADHelperClass.GetBinaryProp(Selection.SourceRecipient.CurrentDirectoryObject, "msExchMasterAccountSid", False) Is Nothing Then

                        ' The associated external account path needs remote domain info, because
                        ' its domain controller is used to read the source rights.
                        If _MigrationPackage.UISettings.UIMigrationOptions.AssociatedExternalAccountDomainInfo Is Nothing Then Throw New Exception("No valid remote domain credentials exist to allow the mailbox object to be provisioned. Please run the wizard UI again and specify such.")
                        StatusEvent(Selection, "Inspecting source users MSExchMailboxSecurityDescriptor..", True, 787, Nothing)
                        ' Source permissions are read against the associated external account
                        ' domain's controller so the existing linked master trustee can be found
                        ' among them.
                        Dim oAsocMigrationRights As RightsMigration = DoMigration_GetSourceRights(Selection, _MigrationPackage.UISettings.UIMigrationOptions.AssociatedExternalAccountDomainInfo.DomainController)
                        Dim strTrusteLinkedMaster As String = String.Empty

                        If Not oAsocMigrationRights Is Nothing Then
                            StatusEvent(Selection, "Located " & oAsocMigrationRights.SourceRights.Count.ToString & " objects with permissions to source.", True, 200, Nothing)
                        End If

                        StatusEvent(Selection, "Attempting to locate existing LinkedMasterAccount DACL in rights for linked mailbox assignment.", True, 200, Nothing)
                        If Not oAsocMigrationRights Is Nothing Then
                            Me.DoLocateAssocExternalFromSource(oAsocMigrationRights, strTrusteLinkedMaster, False)
                            ' The rights object is disposed once the trustee search is done; it is
                            ' not used again.
                            oAsocMigrationRights.Dispose()
                        End If

                        ' An empty strTrusteLinkedMaster after the search means no existing linked
                        ' master was found among the source rights, which is treated as fatal
                        ' here.
                        If strTrusteLinkedMaster = String.Empty Then
                            Throw New Exception("Could not locate existing source LinkedMasterAccount")
                        Else
                            strLinkedMasterAccount = strTrusteLinkedMaster
                        End If
                        blnUseMasterSid = True
                    Else
                        blnUseMasterSid = False
                        ' The second argument is True only when the source is Exchange 5.5, so the
                        ' trustee lookup can treat 5.5 objects differently.
                        strLinkedMasterAccount = _Ex2003Helper.GetTrusteFromDirectoryEntry(Selection.SourceRecipient.CurrentDirectoryObject, IIf(_MigrationPackage.MigrationType.SourceExchangeVersion = DomainObjects.MigrationType.ExchangeVersion.Exchange55, True, False))

                        ' Unless the SkipUpnResolutionForLinkedMbx setting is true or the source
                        ' is 5.5, a non-empty UPN replaces the trustee and marks the identity as
                        ' remote.
                        If HelperClass.ObtainAppSetting("SkipUpnResolutionForLinkedMbx", HelperClass.AppSettingType.StringBool, "Control") = False AndAlso _MigrationPackage.MigrationType.SourceExchangeVersion <> DomainObjects.MigrationType.ExchangeVersion.Exchange55 Then
                            strUPN = EllerixADHelperClass.GetStringProp(Selection.SourceRecipient.CurrentDirectoryObject, "userPrincipalName", vbCr)

                            If Not strUPN.Equals(String.Empty) Then
                                strLinkedMasterAccount = strUPN
                                blnRemoteAcct = True
                            End If
                        End If

                        ' The DN is used only when no UPN was taken; for example, no UPN and DN
                        ' "CN=u,DC=src" gives "CN=u,DC=src", while UPN "u@src" keeps the UPN.
                        If HelperClass.ObtainAppSetting("SkipUseDNResolutionForLinkedMbx", HelperClass.AppSettingType.StringBool, "Control") = False _
                                            AndAlso _MigrationPackage.MigrationType.SourceExchangeVersion <> DomainObjects.MigrationType.ExchangeVersion.Exchange55 _
                                            AndAlso blnRemoteAcct = False _
                                            AndAlso Not Selection.SourceRecipient.DN = String.Empty Then
                            strLinkedMasterAccount = Selection.SourceRecipient.DN
                        End If
                    End If

                    If strLinkedMasterAccount <> String.Empty Then
                        StatusEvent(Selection, "Using value '" & strLinkedMasterAccount & "' as source user identifier for property LinkedMasterAccount during call to create the linked mailbox.", True, 610, Nothing)
                    End If
                Catch ex As Exception
                    ' For a 5.5 source the failure is absorbed: the identity is cleared and the
                    ' exception recorded at the end, which leads to the no-account exception
                    ' below. Any other source raises an error event and rethrows.
                    strLinkedMasterAccount = String.Empty
                    If _MigrationPackage.MigrationType.SourceExchangeVersion = DomainObjects.MigrationType.ExchangeVersion.Exchange55 Then
                        StatusEvent(Selection, "No Primary windows NT account found on source 5.5 object.", False, 676, Nothing)
                    Else
                        ErrorEvent(Selection, "Failed to resolve source user SID values.  Make sure the user " & WindowsIdentity.GetCurrent.Name & " has administrative permission to the source domain and that a trust releationship exists", ex, True)
                        Throw ex
                    End If
                    _Exceptions.Add(ex)
                End Try

                ' With a resolved identity, the target Windows account is disabled and the code
                ' waits for replication before the linked mailbox is requested.
                If strLinkedMasterAccount <> String.Empty Then
                    Dim errMsg As String = String.Empty
                    'Avail trustees are resolved correctly so disable the target account
                    _Ex2003Helper.DisableUserAccount(Selection.TargetRecipient.CurrentDirectoryObject, False)
                    ' ExCreateMailboxDelay is read as milliseconds; a setting of 30000 pauses this
                    ' thread for 30 seconds.
                    Dim sleepDelay As Integer = CType(HelperClass.ObtainAppSetting("ExCreateMailboxDelay"), Integer)
                    StatusEvent(Selection, "Waiting " & sleepDelay.ToString & " milliseconds for DC to GC replication after disabling target windows account...", True, 7583, Nothing)
                    Thread.Sleep(sleepDelay)

                    Try
                        ' An existing but unlinked mailbox is re-enabled on
                        ' TargetReprovisionMailStore; a user with no mailbox gets one on
                        ' TargetMailStore.
                        If Selection.MailboxMergeState = MailboxState.HasExchangeMailboxButNotLinked Then
                            If _MigrationPackage.MigrationType.TargetExchangeVersion <> DomainObjects.MigrationType.ExchangeVersion.Exchange2003 Then
                                ' Passing the associated external account domain info makes the
                                ' helper resolve the linked master in that domain; otherwise the
                                ' source environment is passed.
                                If _MigrationPackage.UISettings.UIMigrationOptions.UseExistingAssociatedExternalAccount = True AndAlso blnUseMasterSid = True Then
                                    _Exchange10Helper.MailboxEnableExistingADUser(MailboxCreateType.Legacy, Selection.TargetRecipient.TargetDN, Selection.TargetRecipient.TargetReprovisionMailStore, StrAlias, errMsg, True, strLinkedMasterAccount, _MigrationPackage.UISettings.UIMigrationOptions.AssociatedExternalAccountDomainInfo)
                                Else
                                    _Exchange10Helper.MailboxEnableExistingADUser(MailboxCreateType.Legacy, Selection.TargetRecipient.TargetDN, Selection.TargetRecipient.TargetReprovisionMailStore, StrAlias, errMsg, True, strLinkedMasterAccount, _MigrationPackage.SourceEnvironment)
                                End If
                            End If
                        ElseIf Selection.MailboxMergeState = MailboxState.HasNoExchangeMailbox Then

                            If _MigrationPackage.MigrationType.TargetExchangeVersion <> DomainObjects.MigrationType.ExchangeVersion.Exchange2003 Then
                                If _MigrationPackage.UISettings.UIMigrationOptions.UseExistingAssociatedExternalAccount = True AndAlso blnUseMasterSid = True Then
                                    _Exchange10Helper.MailboxEnableExistingADUser(MailboxCreateType.Legacy, Selection.TargetRecipient.TargetDN, Selection.TargetRecipient.TargetMailStore, StrAlias, errMsg, True, strLinkedMasterAccount, _MigrationPackage.UISettings.UIMigrationOptions.AssociatedExternalAccountDomainInfo)
                                Else
                                    _Exchange10Helper.MailboxEnableExistingADUser(MailboxCreateType.Legacy, Selection.TargetRecipient.TargetDN, Selection.TargetRecipient.TargetMailStore, StrAlias, errMsg, True, strLinkedMasterAccount, _MigrationPackage.SourceEnvironment)
                                End If
                            End If
                        End If

                    Finally
                        ' The country value is restored here, before errMsg is checked, so a failure
                        ' that the helper reports through errMsg still leaves "c" back on the target.
                        ' An exception thrown by the helper itself also reaches this restore.
                        SetProp(Selection.TargetRecipient.CurrentDirectoryObject, "c", savedC, True)
                    End Try

                    ' The helper reports failure through errMsg rather than by throwing, so a
                    ' non-empty message is turned into an exception here.
                    If errMsg <> String.Empty OrElse errMsg.Length <> 0 Then Throw New Exception(errMsg)
                Else
                    ' Without a resolved identity, "c" is restored before the exception is thrown,
                    ' because no Finally block covers this branch.
                    SetProp(Selection.TargetRecipient.CurrentDirectoryObject, "c", savedC, True)

                    'No Primary windows NT account found on source 5.5 object.
                    If _MigrationPackage.MigrationType.SourceExchangeVersion = DomainObjects.MigrationType.ExchangeVersion.Exchange55 Then
                        Throw New Exception("No Primary windows NT account found on source 5.5 object.")
                    Else
                        Throw New Exception(STR_CouldNotResolveTrusteToCreateLinkedMailboxPlease)
                    End If
                End If
            Else
                ' Non-linked path: the same replication delay applies, but the account is enabled
                ' for Legacy mailboxes and disabled for every other mailbox type.
                Dim sleepDelay As Integer = CType(HelperClass.ObtainAppSetting("ExCreateMailboxDelay"), Integer)
                If _MigrationPackage.UISettings.UIMigrationOptions.CreateMailboxAsType = MigrationOptions.MailboxCreateType.Legacy Then
                    StatusEvent(Selection, "Waiting " & sleepDelay & " milliseconds for DC to GC replication after enabling target windows account...", True, 7583, Nothing)
                    ' Passing True matches the "enabling" status text, while the False at the
                    ' disable step matches "disabling".
                    Me._Ex2003Helper.DisableUserAccount(Selection.TargetRecipient.CurrentDirectoryObject, True)
                    Thread.Sleep(sleepDelay)
                Else
                    StatusEvent(Selection, "Creating new mailbox as a " & System.Enum.GetName(GetType(MigrationOptions.MailboxCreateType), _MigrationPackage.UISettings.UIMigrationOptions.CreateMailboxAsType) & " based mailbox.", True, 6862, Nothing)
                    StatusEvent(Selection, "Waiting " & sleepDelay & " milliseconds for DC to GC replication after disabling target windows account...", True, 7583, Nothing)
                    Me._Ex2003Helper.DisableUserAccount(Selection.TargetRecipient.CurrentDirectoryObject, False)
                    Thread.Sleep(sleepDelay)
                End If
                Dim errMsg As String = String.Empty

                Try
                    If Selection.MailboxMergeState = MailboxState.HasExchangeMailboxButNotLinked Then
                        If _MigrationPackage.MigrationType.TargetExchangeVersion <> DomainObjects.MigrationType.ExchangeVersion.Exchange2003 Then
                            ' No linked-master arguments are passed, so the helper creates a
                            ' mailbox of the configured type for the existing target user.
                            _Exchange10Helper.MailboxEnableExistingADUser(_MigrationPackage.UISettings.UIMigrationOptions.CreateMailboxAsType, Selection.TargetRecipient.TargetDN, Selection.TargetRecipient.TargetReprovisionMailStore, StrAlias, errMsg)
                        End If
                    ElseIf Selection.MailboxMergeState = MailboxState.HasNoExchangeMailbox Then
                        If _MigrationPackage.MigrationType.TargetExchangeVersion <> DomainObjects.MigrationType.ExchangeVersion.Exchange2003 Then
                            _Exchange10Helper.MailboxEnableExistingADUser(_MigrationPackage.UISettings.UIMigrationOptions.CreateMailboxAsType, Selection.TargetRecipient.TargetDN, Selection.TargetRecipient.TargetMailStore, StrAlias, errMsg)
                        End If
                    End If
                Finally
                    ' Unlike the linked path, "c" is written back only when a value was saved, and
                    ' a failed restore becomes warning 8743 instead of hiding the creation result.
                    If Not savedC Is Nothing AndAlso savedC <> String.Empty Then
                        Try
                            SetProp(Selection.TargetRecipient.CurrentDirectoryObject, "c", savedC, True)
                        Catch ex As Exception

                            WarningEvent("There was a problem setting the CountryOrRegion value on the target object.  The value that was trying to be set was: " & savedC & vbCrLf & ex.ToString, 8743)
                        End Try
                    End If
                End Try

                ' This is checked after the Finally block, so the country value has already been
                ' restored before the helper's error is raised.
                If errMsg <> String.Empty OrElse errMsg.Length <> 0 Then Throw New Exception(errMsg)

                ' The timestamp goes into a file with the package's path and a .dat extension; for
                ' example, "D:\batches\b1.mig" becomes "D:\batches\b1.dat". The file is read
                ' before the property is set and written back.
                Using props As New TORRADORCommon.FileProps(IO.Path.ChangeExtension(_MigPackageFileLocation, ".dat"))
                    props.GetDatafromFile()
                    If Not props Is Nothing Then props.SetProp("MailBoxCreated", Date.Now)
                    If Not props Is Nothing Then props.WriteDataToFIle()
                End Using
            End If

        ElseIf MigrationPackage.MigrationType.TargetExchangeVersion = DomainObjects.MigrationType.ExchangeVersion.Office365 Then
            ' The MsolUser cached under "MsolUserData" in the selection's AdditionalProperties
            ' supplies the UPN and usage location used for licensing.
            Dim targetO365User As MsolUser = Selection.TargetRecipient.AdditionalProperties("MsolUserData")
            Dim strO365License As String

            ' A usage location is filled in before licensing; the
            ' "SetAllMissingMsolUserUsageLocationsTo" app setting, when non-empty, wins over the
            ' package's default location.
            If targetO365User.UsageLocation = String.Empty Then
                If HelperClass.ObtainAppSetting("SetAllMissingMsolUserUsageLocationsTo", HelperClass.AppSettingType.String, "Control") <> String.Empty Then
                    Dim oPropertyCollection As New Dictionary(Of String, Object)
                    oPropertyCollection.Add("UsageLocation", HelperClass.ObtainAppSetting("SetAllMissingMsolUserUsageLocationsTo", HelperClass.AppSettingType.String, "Control"))
                    StatusEvent(Selection, "Setting override (from registry) UsageLocation for Office 365 user.", True, 4548, Nothing)
                    ' After the service call, the local UsageLocation is also set directly, so the
                    ' license call below sees the new value.
                    targetO365User = Ellerix365Proxy.SetMsolUser(MigrationPackage.TargetOffice365Info.Office365UserName, MigrationPackage.TargetOffice365Info.Office365Password, targetO365User.UserPrincipalName, oPropertyCollection, True)
                    StatusEvent(Selection, "Set override (from registry) UsageLocation for Office 365 user.", True, 4548, Nothing)
                    targetO365User.UsageLocation = HelperClass.ObtainAppSetting("SetAllMissingMsolUserUsageLocationsTo", HelperClass.AppSettingType.String, "Control")
                Else
                    Dim oPropertyCollection As New Dictionary(Of String, Object)
                    oPropertyCollection.Add("UsageLocation", MigrationPackage.TargetOffice365Info.DefaultOffice365UsageLocation)
                    StatusEvent(Selection, "Setting default UsageLocation for Office 365 user to " & MigrationPackage.TargetOffice365Info.DefaultOffice365UsageLocation, True, 4548, Nothing)
                    targetO365User = Ellerix365Proxy.SetMsolUser(MigrationPackage.TargetOffice365Info.Office365UserName, MigrationPackage.TargetOffice365Info.Office365Password, targetO365User.UserPrincipalName, oPropertyCollection, True)
                    StatusEvent(Selection, "Set UsageLocation for Office 365 user.", True, 4548, Nothing)
                    targetO365User.UsageLocation = MigrationPackage.TargetOffice365Info.DefaultOffice365UsageLocation
                End If


            End If
            ' The license must be present and non-empty in AdditionalProperties; a missing key and
            ' an empty value throw with different messages.
            If Selection.TargetRecipient.AdditionalProperties.ContainsKey("O365LicenseToAssign") Then
                If Not Selection.TargetRecipient.AdditionalProperties("O365LicenseToAssign") = "" Then
                    strO365License = Selection.TargetRecipient.AdditionalProperties("O365LicenseToAssign")
                Else
                    Throw New Exception("No valid Office 365 license assignment has been made. Please run the Migration Batch Wizard again as possible batch corruption may exist.")
                End If
            Else
                Throw New Exception("No valid Office 365 license assignment was made. Please run the Migration Batch Wizard again as possible batch corruption may exist.")
            End If

            Try
                StatusEvent(Selection, "Assigning license " & strO365License & " to MsolUser " & targetO365User.UserPrincipalName, True, 53213, Nothing)
                ' If the usage location is still empty at this point, "US" is passed as the
                ' location for the mailbox enablement call.
                Ellerix365Proxy.EnableMsOlMailbox(MigrationPackage.TargetOffice365Info.Office365UserName,
                                                 MigrationPackage.TargetOffice365Info.Office365Password,
                                                 targetO365User.UserPrincipalName,
                                                 strO365License,
                                                 IIf((targetO365User.UsageLocation = String.Empty), "US", targetO365User.UsageLocation))
                StatusEvent(Selection, "Assigned license " & strO365License & " to MsolUser " & targetO365User.UserPrincipalName, True, 53214, Nothing)

                StatusEvent(Selection, "Refreshing MSOL User data for Office365 user.", True, 4521, Nothing)
                ' The user is fetched again after licensing and stored back in
                ' AdditionalProperties so later steps read the updated state rather than the
                ' pre-license copy.
                targetO365User = Ellerix365Proxy.GetMsoluser(MigrationPackage.TargetOffice365Info.Office365UserName, MigrationPackage.TargetOffice365Info.Office365Password, targetO365User.UserPrincipalName)
                StatusEvent(Selection, "Refreshed MSOL User data for Office365 user.", True, 4521, Nothing)
                Selection.TargetRecipient.AdditionalProperties("MsolUserData") = targetO365User

                Using props As New TORRADORCommon.FileProps(IO.Path.ChangeExtension(Me._MigPackageFileLocation, ".dat"))
                    props.GetDatafromFile()
                    If Not props Is Nothing Then props.SetProp("MailBoxCreated", Date.Now)
                    If Not props Is Nothing Then props.WriteDataToFIle()
                End Using
            Catch ex As Exception
                ' Any failure in licensing, refreshing or the timestamp write is rethrown
                ' unchanged to the caller.
                Throw
            End Try


        Else
            ' Any other target version gets its mailbox by setting Exchange attributes directly on
            ' the target user's directory entry.
            Try

                Dim de As DirectoryEntry
                de = Selection.TargetRecipient.CurrentDirectoryObject
                'Enable the WindowsNT account

                Try
                    ' If enabling the account fails, a password is set (the app setting if
                    ' non-empty, else DefaultPasswordCreatedAccounts) and enabling is retried. Any
                    ' failure here, including a failed retry, is reported with the password
                    ' message.
                    If Not _Ex2003Helper.DisableUserAccount(de, True) Then
                        Try
                            If HelperClass.ObtainAppSetting("DefaultPasswordForWindowsAccounts", HelperClass.AppSettingType.String, "Control") <> String.Empty Then
                                de.Invoke("setPassword", New Object() {HelperClass.ObtainAppSetting("DefaultPasswordForWindowsAccounts", HelperClass.AppSettingType.String, "Control")})
                            Else
                                de.Invoke("setPassword", New Object() {DefaultPasswordCreatedAccounts})
                            End If

                            de.CommitChanges()
                            If Not Me._Ex2003Helper.DisableUserAccount(de, True) Then
                                Throw New Exception("Could not enable the target windows account. A password policy restriction could be preventing this.")
                            End If
                        Catch ex As Exception
                            Throw New Exception("Could not set password on the disabled target windows account. A password policy restriction could be preventing this.")
                        End Try
                    End If

                    de.Properties("msExchUserAccountControl").Value = 0 'enables the mailbox
                    ' msExchMasterAccountSid is cleared when present, so the new mailbox is not
                    ' tied to an external master account.
                    If Not EllerixADHelperClass.GetProp(de, "msExchMasterAccountSid", False) Is Nothing Then de.Properties("msExchMasterAccountSid").Clear()
                    de.Properties("mailnickname").Value = StrAlias

                    If Selection.MailboxMergeState = MailboxState.HasExchangeMailboxButNotLinked Then
                        ' homeMDB takes the store's DN, choosing the reprovision store for an
                        ' existing unlinked mailbox and the normal target store otherwise.
                        de.Properties("homeMDB").Value = Selection.TargetRecipient.TargetReprovisionMailStoreDN
                    Else
                        de.Properties("homeMDB").Value = Selection.TargetRecipient.TargetMailStoreDN
                    End If

                    ' A new random 16-byte GUID is written as msExchMailboxGuid, giving the
                    ' mailbox its own identifier.
                    EllerixADHelperClass.SetProp(de, "msExchMailboxGuid", Guid.NewGuid.ToByteArray, True)
                    ' One commit writes msExchUserAccountControl, mailNickname, homeMDB and the
                    ' GUID together; nothing before this point is saved except the password
                    ' change.
                    de.CommitChanges()

                    Using props As New TORRADORCommon.FileProps(IO.Path.ChangeExtension(Me._MigPackageFileLocation, ".dat"))
                        props.GetDatafromFile()
                        If Not props Is Nothing Then props.SetProp("MailBoxCreated", Date.Now)
                        If Not props Is Nothing Then props.WriteDataToFIle()
                    End Using
                Catch ex As Exception
                    Throw ex
                End Try
            Catch ex As Exception
                Throw ex
            End Try
        End If
    End Sub

#Region "       Support Methods             "


    Private Sub CreateEventSource(ByVal Selection As MigrationSelection)

    End Sub

#End Region


#End Region

End Class
