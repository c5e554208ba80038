' Checks that the Active Directory accounts on either side of a migration selection can be bound
' and are in the state the migration expects. GetWindowsAccount builds an LDAP path for the source
' or target object, binds to it, and stores the entry on the recipient's CurrentDirectoryObject.
' VerifyWindowsAccount later reads that stored entry, so the bind must run first for the same
' side. A target that is no longer at its recorded DN is found again by GUID through
' LocateUserDNFromGuid, and TargetDN is updated to the new location. Errors go into the shared
' _Exceptions list and are reported through StatusEvent and ErrorEvent, while the verify results
' come back as a VerifiedState plus a ByRef message.
#Region " Imports "

Imports System.Collections.Generic
Imports System.Management.Automation
Imports System.Text.RegularExpressions
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.DirectoryObjectManagement
Imports Ellerix.TORRADORCommon.HelperClass
Imports Ellerix.TORRADORMigration.Base.MAPI
Imports Ellerix.TORRADORCommon.NexusServices
Imports Ellerix.TORRADORCommon.EnumAndConstant
Imports Ellerix.TORRADORCommon.VBScript
Imports System.Web.HttpUtility
Imports System.DirectoryServices
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon.DomainObjects.MigrationType
Imports Ellerix.TORRADORCommon.DirectoryEntryEx.ExDirectoryEntry
Imports Ellerix.TORRADORCommon.DirectoryEntryEx.ExDirectoryEntryCollection
Imports Ellerix.TORRADORCommon.EllerixADHelperClass
Imports Ellerix.TORRADORMigration.Base.Cloud
Imports Ellerix.Exchange.Management
Imports Ellerix.Exchange2003
Imports System.Runtime.InteropServices.Marshal
Imports System.DirectoryServices.AccountManagement
Imports System.Data.SqlClient
Imports Ellerix.CommonClasses.Exodus
Imports System.Net.WebRequestMethods
Imports LdapCommon = Ellerix.CommonClasses.LDAP.Common

#End Region

Partial Public Class Migration
    Implements IDisposable

#Region " Private Functions "

    ''' <summary>
    ''' Validates that the windows account can be gathered from Active Directory.
    ''' </summary>
    ''' <param name="Selection">An instance of the MigrationSelection object to be processed.</param>
    ''' <param name="SelectionToUse">An indicator as to which side of the migration to focus on.</param>
    ''' <returns>Connected if the account was bound, Unknown otherwise.</returns>
    ''' <remarks>This function will populate the DirectoryEntry object on the MigrationSelection object instance.</remarks>
    Private Function GetWindowsAccount(ByVal Selection As MigrationSelection, ByVal SelectionToUse As FocusObject) As WindowsAccountState
        ' With no selection or no migration package there is nothing to build a path from, so the
        ' state is Unknown and nothing is logged.
        If Selection Is Nothing OrElse _MigrationPackage Is Nothing Then
            Return WindowsAccountState.Unknown
        End If
        ' Receives the error that GetAdObject reports through its ByRef argument on the source
        ' path. That error is recorded in _Exceptions but does not stop the method.
        Dim Exception As Exception = Nothing
        Dim ADSPath As String = String.Empty
        ' The path has the form prefix + server + ":" + LdapPort + separator + DN. Only the server
        ' and the DN depend on the side and on the Exchange version.
        If SelectionToUse = FocusObject.Source Then
            'Chooses the correct server for the LDAP search.
            If _MigrationPackage.MigrationType.SourceExchangeVersion = ExchangeVersion.Exchange5_5 Then
                ' For an Exchange 5.5 source, the configured domain controller is used when its
                ' name contains the recipient's source server name, compared case-insensitively.
                ' For example, a DC of "exch1.corp.local" and a server of "exch1" match, so the DC
                ' is used. Otherwise the path points straight at the recipient's source server.
                If _MigrationPackage.SourceEnvironment.DomainController.DomainControllerName.ToLower.Contains(DirectCast(Selection.SourceRecipient, Recipient).SourceServerName.ToLower) Then
                    ADSPath = STR_LDAP & _MigrationPackage.SourceEnvironment.DomainController.DomainControllerName & ":" & _MigrationPackage.SourceEnvironment.DomainController.LdapPort & STR_LDAPPathSeperator & DirectCast(Selection.SourceRecipient, Recipient).DN
                Else
                    ADSPath = STR_LDAP & DirectCast(Selection.SourceRecipient, Recipient).SourceServerName & ":" & _MigrationPackage.SourceEnvironment.DomainController.LdapPort & STR_LDAPPathSeperator & DirectCast(Selection.SourceRecipient, Recipient).DN
                End If
            Else
                ADSPath = STR_LDAP & _MigrationPackage.SourceEnvironment.DomainController.DomainControllerName & ":" & _MigrationPackage.SourceEnvironment.DomainController.LdapPort & STR_LDAPPathSeperator & DirectCast(Selection.SourceRecipient, Recipient).DN
            End If
        Else
            ' The native GUID is logged before the bind because it is the key for the relocation
            ' search below when the target DN no longer resolves.
            StatusEvent(Selection, "Target objects Native GUID is : " & Selection.TargetRecipient.TargetUserNativeADGuid, True, 4543, Nothing)
            'Chooses the correct server for the LDAP search.
            If _MigrationPackage.TargetEnvironment.DomainController.DomainControllerFQDN <> String.Empty Then
                ADSPath = STR_LDAP & _MigrationPackage.TargetEnvironment.DomainController.DomainControllerFQDN & ":" & _MigrationPackage.TargetEnvironment.DomainController.LdapPort & STR_LDAPPathSeperator & Selection.TargetRecipient.TargetDN
            Else
                ADSPath = STR_LDAP & _MigrationPackage.TargetEnvironment.DomainController.DomainControllerName & ":" & _MigrationPackage.TargetEnvironment.DomainController.LdapPort & STR_LDAPPathSeperator & Selection.TargetRecipient.TargetDN
            End If
        End If
        ' The log wording says "Exchange 5.5 mailbox" only for an Exchange 5.5 source. Every other
        ' bind is described as a windows account.
        If SelectionToUse = FocusObject.Source And _MigrationPackage.MigrationType.SourceExchangeVersion = ExchangeVersion.Exchange5_5 Then
            StatusEvent(Selection, String.Concat("Attempting to bind to ", [Enum].GetName(GetType(FocusObject), SelectionToUse), " Exchange 5.5 mailbox:", ADSPath), True, 200, Nothing)
        Else
            StatusEvent(Selection, String.Concat("Attempting to bind to ", [Enum].GetName(GetType(FocusObject), SelectionToUse), " windows account:", ADSPath), True, 200, Nothing)
        End If
        Try
            Dim RecipientAccount As DirectoryEntry
            If SelectionToUse = FocusObject.Source Then
                ' Explicit credentials are passed only when both the user name and the domain are
                ' set. Otherwise empty strings are passed for domain, user and password.
                If _MigrationPackage.SourceEnvironment.DomainController.UserName <> String.Empty AndAlso _MigrationPackage.SourceEnvironment.DomainController.Domain <> String.Empty Then
                    ' The Exchange 5.5 source bind differs from the other source binds only in
                    ' passing True instead of False as the first of GetAdObject's two flags.
                    If _MigrationPackage.MigrationType.SourceExchangeVersion = ExchangeVersion.Exchange5_5 Then
                        RecipientAccount = EllerixADHelper.GetAdObject(ADSPath, _MigrationPackage.SourceEnvironment.DomainController.Domain, _MigrationPackage.SourceEnvironment.DomainController.UserName, _MigrationPackage.SourceEnvironment.DomainController.Password, True, False, Exception)
                    Else
                        RecipientAccount = EllerixADHelper.GetAdObject(ADSPath, _MigrationPackage.SourceEnvironment.DomainController.Domain, _MigrationPackage.SourceEnvironment.DomainController.UserName, _MigrationPackage.SourceEnvironment.DomainController.Password, False, False, Exception)
                    End If
                    If Not Exception Is Nothing Then
                        _Exceptions.Add(Exception)
                    End If
                Else
                    If _MigrationPackage.MigrationType.SourceExchangeVersion = ExchangeVersion.Exchange5_5 Then
                        RecipientAccount = EllerixADHelper.GetAdObject(ADSPath, String.Empty, String.Empty, String.Empty, True, False, Exception)
                    Else
                        RecipientAccount = EllerixADHelper.GetAdObject(ADSPath, String.Empty, String.Empty, String.Empty, False, False, Exception)
                    End If

                    If Not Exception Is Nothing Then
                        _Exceptions.Add(Exception)
                    End If
                End If

            Else

                ' The target bind uses the shorter GetAdObject overload, so on this path the
                ' Exception variable is not filled by the call.
                If _MigrationPackage.TargetEnvironment.DomainController.UserName <> String.Empty AndAlso _MigrationPackage.TargetEnvironment.DomainController.Domain <> String.Empty Then
                    RecipientAccount = EllerixADHelper.GetAdObject(ADSPath, _MigrationPackage.TargetEnvironment.DomainController.Domain, _MigrationPackage.TargetEnvironment.DomainController.UserName, _MigrationPackage.TargetEnvironment.DomainController.Password)
                Else
                    RecipientAccount = EllerixADHelper.GetAdObject(ADSPath, String.Empty, String.Empty, String.Empty)
                End If

                ' Relocation fallback: it runs only when the target bind returned nothing and a
                ' native GUID is known. Without a GUID, the unresolved result is stored as is.
                If RecipientAccount Is Nothing AndAlso Selection.TargetRecipient.TargetUserNativeADGuid <> String.Empty Then
                    Dim newdn As String = LocateUserDNFromGuid(_MigrationPackage.TargetEnvironment.DomainController, Selection.TargetRecipient.TargetUserNativeADGuid)

                    ' An empty DN means the GUID search found no user or could not bind to the
                    ' domain root. RecipientAccount then stays Nothing.
                    If newdn <> String.Empty Then
                        StatusEvent(Selection, "Target object has been moved and was located at " & newdn, True, 4336, Nothing)
                        ' TargetDN is overwritten so that later steps for this selection use the
                        ' object's new location instead of the stale DN.
                        Selection.TargetRecipient.TargetDN = newdn
                        ' The rebuilt path always uses DomainControllerName, not the FQDN. The
                        ' regex escapes each "/" not already preceded by a backslash, because "/"
                        ' separates the server part of an ADsPath. For example, "CN=A/B,OU=X"
                        ' becomes "CN=A\/B,OU=X", while "CN=A\/B" is left unchanged.
                        ADSPath = STR_LDAP & _MigrationPackage.TargetEnvironment.DomainController.DomainControllerName & ":" & _MigrationPackage.TargetEnvironment.DomainController.LdapPort & STR_LDAPPathSeperator & Regex.Replace(newdn, "(?<!\\)/", "\/")
                        RecipientAccount = EllerixADHelper.GetAdObject(ADSPath, _MigrationPackage.TargetEnvironment.DomainController.Domain, _MigrationPackage.TargetEnvironment.DomainController.UserName, _MigrationPackage.TargetEnvironment.DomainController.Password)
                    End If
                End If

                If Not Exception Is Nothing Then
                    _Exceptions.Add(Exception)
                End If
            End If
            If _MigrationPackage.MigrationType.SourceExchangeVersion <> ExchangeVersion.Exchange5_5 Then
                Dim odn As String = RecipientAccount.NativeGuid
            End If

            ' The bound entry is kept on the matching recipient. VerifyWindowsAccount and other
            ' steps read it from CurrentDirectoryObject instead of binding again.
            If SelectionToUse = FocusObject.Source Then
                Selection.SourceRecipient.CurrentDirectoryObject = RecipientAccount
            Else
                Selection.TargetRecipient.CurrentDirectoryObject = RecipientAccount
            End If

            If SelectionToUse = FocusObject.Source And _MigrationPackage.MigrationType.SourceExchangeVersion = ExchangeVersion.Exchange5_5 Then
                StatusEvent(Selection, "Bound to " & [Enum].GetName(GetType(FocusObject), SelectionToUse) & " Exchange 5.5 mailbox:" & EnumAndConstant.EvtLogSpace & ADSPath, True, 200, Nothing)
            Else
                StatusEvent(Selection, "Bound to " & [Enum].GetName(GetType(FocusObject), SelectionToUse) & " windows account:" & EnumAndConstant.EvtLogSpace & ADSPath, True, 200, Nothing)
            End If


            ' Reaching this point returns Connected. Any exception thrown above is logged through
            ' ErrorEvent, added to _Exceptions, and turned into Unknown.
            Return WindowsAccountState.Connected
        Catch ex As Exception
            _Exceptions.Add(ex)
            ErrorEvent(Selection, "GetWindowsAccount", ex, True)
            Return WindowsAccountState.Unknown
        End Try
    End Function


    ''' <summary>
    ''' Finds a user by GUID and returns an entry for it. It binds to the DC root, searches the
    ''' whole subtree for one User whose objectGUID matches the octet-string form of the GUID, and
    ''' returns a clone at the found DN with "/" escaped. It returns Nothing when the root bind
    ''' fails or nothing matches.
    ''' </summary>
    Private Function LocateUserFromGuid(ByVal DC As EllerixDomainController, ByVal UserGuid As String) As DirectoryEntry
        Dim Exception As Exception = Nothing
        Using ADRoot As DirectoryEntry = EllerixADHelper.GetAdObject("LDAP://" & DC.DomainControllerName, DC.Domain, DC.UserName, DC.Password, False, False, Exception)
            If ADRoot Is Nothing Then
                Return Nothing
            End If
            Using obj As DirectorySearcher = LdapCommon.CreateDirectorySearcher(False, ADRoot, SearchScope.Subtree, "(&(objectClass=User)(objectGUID=" + ConvertGuidToOctectString(UserGuid) + "))", New String() {"distinguishedName"})
                Dim FoundObject As SearchResult = obj.FindOne
                If Not FoundObject Is Nothing Then
                    Return LdapCommon.CloneDirEntry(ADRoot, Regex.Replace(GetSRStringProp(FoundObject, "distinguishedName", vbCr), "(?<!\\)/", "\/"), "")
                Else
                    Return Nothing
                End If
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Same GUID search as LocateUserFromGuid, but it returns only the distinguished name. It
    ''' returns an empty string when the root cannot be bound or no user matches, and
    ''' GetWindowsAccount relies on that empty string to skip relocation.
    ''' </summary>
    Private Function LocateUserDNFromGuid(ByVal DC As EllerixDomainController, ByVal UserGuid As String) As String
        Dim Exception As Exception = Nothing
        Using ADRoot As DirectoryEntry = EllerixADHelper.GetAdObject("LDAP://" & DC.DomainControllerName, DC.Domain, DC.UserName, DC.Password, False, False, Exception)
            If ADRoot Is Nothing Then
                Return String.Empty
            End If
            ' The search asks only for distinguishedName, which is the one attribute read from the
            ' result.
            Using obj As DirectorySearcher = LdapCommon.CreateDirectorySearcher(False, ADRoot, SearchScope.Subtree, "(&(objectClass=User)(objectGUID=" + ConvertGuidToOctectString(UserGuid) + "))", New String() {"distinguishedName"})
                Dim FoundObject As SearchResult = obj.FindOne
                If Not FoundObject Is Nothing Then
                    ' The DN is returned exactly as stored, with no escaping of "/". The
                    ' caller escapes it where it joins the DN into an LDAP path.
                    Return GetSRStringProp(FoundObject, "distinguishedName", vbCr)
                Else
                    Return String.Empty
                End If
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Prefixes every two-character pair with a backslash, the escaped-byte form used in LDAP
    ''' filters. For example, "0AFF" becomes "\0A\FF". The input must have an even length, because
    ''' an odd length makes the last Substring call throw.
    ''' </summary>
    Private Function OctectGuidStringTOSearchStringGuid(ByVal OctectGuid As String) As String
        Dim returnvalue As String = String.Empty
        For index As Integer = 0 To OctectGuid.Length - 1 Step 2
            returnvalue &= "\" & OctectGuid.Substring(index, 2)
        Next
        Return returnvalue
    End Function

    ''' <summary>
    ''' Helper function intended to quickly validate that the directory objects target value still match what is expected.
    ''' </summary>
    ''' <param name="Selection">An instance of the MigrationSelection object to be processed.</param>
    ''' <param name="SelectionToUse">An indicator as to which side of the migration to focus on.</param>
    ''' <param name="strMessage">A return value containing a key value to help explain why the verification returned as it did. Most often a failure explaination.</param>
    ''' <returns>An indicator of the state of that the verification process should be considered</returns>
    ''' <remarks>All of these tests are switched so that the most likely SUCCESS is tested first.  Cascading down to only perform the most 
    ''' expensive tests last. This is CPU expensive.</remarks>
    Private Function VerifyWindowsAccount(ByVal Selection As MigrationSelection, ByVal SelectionToUse As FocusObject, ByRef strMessage As String) As VerifiedState

        ' Verification assumes GetWindowsAccount has already stored CurrentDirectoryObject for
        ' this side. Every check below reads from that entry.
        StatusEvent(Selection, STR_StartingVerifyOf & [Enum].GetName(GetType(FocusObject), SelectionToUse) & STR_WindowsAccount, True, 200, Nothing)
        Try

            ' The source write test runs unless the DoNotModifySourceMailboxes control setting is
            ' True. When the setting is absent, its default of False lets the test run.
            If SelectionToUse = FocusObject.Source AndAlso HelperClass.ObtainAppSetting("DoNotModifySourceMailboxes", AppSettingType.Control, "Control", False, "") = False Then
                Try
                    Dim Prop_Descript As String = "adminDescription"
                    ' Exchange 5.5 directories name this attribute "admin-Description"; other
                    ' versions use "adminDescription".
                    If _MigrationPackage.MigrationType.SourceExchangeVersion = ExchangeVersion.Exchange5_5 Then
                        Prop_Descript = "admin-Description"
                    End If
                    ' The original value is read first so that the write test can put the
                    ' attribute back exactly as it was.
                    Dim sourceAdminDescToBackUp As String = LdapCommon.GetStringProp(Selection.SourceRecipient.CurrentDirectoryObject, Prop_Descript, vbCr)
                    Dim TestAdminDesc As String = sourceAdminDescToBackUp & ";==Ellerix Migration Test Value=="
                    ' Writes the original value with a marker appended, then restores it. If the
                    ' original was empty, the attribute is deleted rather than left as an empty
                    ' value. Any failure in these writes makes the source Inconsistent.
                    LdapCommon.SetProp(Selection.SourceRecipient.CurrentDirectoryObject, Prop_Descript, TestAdminDesc, True)
                    If String.IsNullOrEmpty(sourceAdminDescToBackUp) Then
                        LdapCommon.DeleteProp(Selection.SourceRecipient.CurrentDirectoryObject, Prop_Descript, True, False)
                    Else
                        LdapCommon.SetProp(Selection.SourceRecipient.CurrentDirectoryObject, Prop_Descript, sourceAdminDescToBackUp, True)
                    End If

                Catch ex As Exception
                    strMessage = "Unable to write to the " & SelectionToUse.ToString & " directory object.  This is required based on selected options.  Migration Failed: ERROR=" & ex.Message
                    Return VerifiedState.Inconsistent
                End Try
            End If

            If SelectionToUse = FocusObject.Target Then

                Dim TargetDirectoryEntry As DirectoryEntry = Selection.TargetRecipient.CurrentDirectoryObject
                ' A mailNickName starting with "MIG$" (any case) marks an object that was already
                ' migrated. On the target this is an error unless the selection is Retired. The
                ' nickname is read twice, once for the empty test and once for the prefix test.
                If GetStringProp(TargetDirectoryEntry, "mailNickName") <> "" AndAlso Selection.MigratedState.CurrentState <> MigrationState.Retired AndAlso GetStringProp(TargetDirectoryEntry, "mailNickName").StartsWith("MIG$", StringComparison.OrdinalIgnoreCase) Then
                    strMessage = EnumAndConstant.STR_TheObjectHasAlreadyBeenMigrated
                    Return VerifiedState.HadError
                End If

                ' When merging into an existing mailbox, the Exchange account-control attributes
                ' must agree with the account's enabled state before the mailbox location is
                ' checked.
                If Selection.MailboxMergeState = MailboxState.Present Then
                    If _Ex2003Helper.IsAccountDisabled(TargetDirectoryEntry) Then
                        'if the account is disabled, it must have a value of 2 for msExchUserAccountControl. and a value for msExchMasterAccountSid
                        Dim uacvalue As Object = Nothing
                        Dim msExchMasterAccountSid As Object = Nothing
                        If Not GetProp(TargetDirectoryEntry, "msExchUserAccountControl") Is Nothing Then
                            uacvalue = GetProp(TargetDirectoryEntry, "msExchUserAccountControl")
                        End If
                        If Not GetProp(TargetDirectoryEntry, "msExchMasterAccountSid") Is Nothing Then
                            msExchMasterAccountSid = GetProp(TargetDirectoryEntry, "msExchMasterAccountSid")
                        End If

                        ' A disabled account needs msExchUserAccountControl equal to 2 and some
                        ' msExchMasterAccountSid value. Any other combination, including a missing
                        ' control value, is Inconsistent. The comparison is made on the Object
                        ' value with late binding.
                        If uacvalue IsNot Nothing AndAlso uacvalue = 2 AndAlso msExchMasterAccountSid IsNot Nothing Then
                            'account state is acceptable
                        Else
                            strMessage = "A disabled windows account, with a mailbox, must have a value of 2 for the msExchUserAccountControl and also must have a valid msExchMasterAccountSid."
                            Return VerifiedState.Inconsistent
                        End If
                    Else
                        Dim uacvalue As Object = Nothing
                        Dim msExchMasterAccountSid As Object = Nothing
                        If Not GetProp(TargetDirectoryEntry, "msExchUserAccountControl") Is Nothing Then
                            uacvalue = GetProp(TargetDirectoryEntry, "msExchUserAccountControl")
                        End If
                        If Not GetProp(TargetDirectoryEntry, "msExchMasterAccountSid") Is Nothing Then
                            msExchMasterAccountSid = GetProp(TargetDirectoryEntry, "msExchMasterAccountSid")
                        End If

                        ' An enabled account needs msExchUserAccountControl equal to 0 and no
                        ' master account SID. For example, a value of 0 with a SID present still
                        ' fails.
                        If uacvalue IsNot Nothing AndAlso uacvalue = 0 AndAlso msExchMasterAccountSid Is Nothing Then
                            'account state is acceptable
                        Else
                            strMessage = "An enabled windows account, with a mailbox, must have a value of 0 for the msExchUserAccountControl and also must have a not have a msExchMasterAccountSid."
                            Return VerifiedState.Inconsistent
                        End If
                    End If


                    'If the mailbox has merge, testing its current location is all that needs to happen.
                    'mergeofoptions, check homemdb
                    Dim MailStoreDN As String = GetStringProp(TargetDirectoryEntry, EnumAndConstant.Prop_HomeMDB)
                    ' The target homeMDB comparison uses String.Equals, which is ordinal and
                    ' case-sensitive, unlike the source checks further down, which ignore case.
                    If Not MailStoreDN.Equals(Selection.TargetRecipient.TargetMailStoreDN) Then
                        strMessage = STR_TheCurrentTargetMailbox & MailStoreDN & STR_ThatDoesNotMatchTheTargetMailboxSpecfiyedByTheWi & Selection.TargetRecipient.TargetMailStoreDN & STR_ThisCouldBeCausedByAnotherAdminMakingChangesToTh
                        Return VerifiedState.Inconsistent
                    End If


                    Return VerifiedState.Verified
                ElseIf Selection.MailboxMergeState = MailboxState.Either Then
                    If Selection.MigratedState.CurrentState = MigrationState.Complete OrElse Selection.MigratedState.CurrentState = MigrationState.Retired OrElse Selection.MigratedState.CurrentState = MigrationState.Pending Then
                        'trying to re-migrate, change merge state
                        'this is the only state that mailbox merge options can change
                        Selection.MailboxMergeState = MailboxState.Present
                    Else
                        'Check Mailbox status
                        If GetStringProp(TargetDirectoryEntry, EnumAndConstant.Prop_HomeMDB) <> "" Then
                            Dim targetHomeMDB As String = GetStringProp(TargetDirectoryEntry, EnumAndConstant.Prop_HomeMDB)
                            ' The mailbox-store check applies only to migrations between
                            ' organizations. Intra-org migrations skip it.
                            If Not _MigrationPackage.MigrationType.IntraOrgMigration Then
                                ' A target mailbox already on the expected store is accepted with
                                ' a warning and switched to Present. A mailbox on any other store
                                ' is Inconsistent.
                                If targetHomeMDB.Equals(Selection.TargetRecipient.TargetMailStoreDN) Then
                                    WarningEvent(Selection, STR_TargetUserAlreadyHasATargetExchangeMailboxTheTar, EventLogID.Other)
                                    Selection.MailboxMergeState = MailboxState.Present
                                Else
                                    strMessage = STR_TheTargetAccountAlreadyHasAMailbox & targetHomeMDB & STR_ItsCurrentStateIsNotCorrectForTheApplicationToCr
                                    Return VerifiedState.Inconsistent
                                End If
                            End If
                        End If
                    End If

                End If
                ' Merge states other than Present and Either reach this point and verify without
                ' further checks.
                Return VerifiedState.Verified
            Else
                Dim SourceDirectoryEntry As DirectoryEntry = Selection.SourceRecipient.CurrentDirectoryObject
                ' Exchange 5.5 keeps the migrated marker in "uid" rather than "mailNickName". On
                ' the source, both Retired and Pending selections are exempt from the "MIG$"
                ' check.
                If _MigrationPackage.MigrationType.SourceExchangeVersion = ExchangeVersion.Exchange5_5 Then
                    If GetStringProp(SourceDirectoryEntry, "uid") <> "" AndAlso Selection.MigratedState.CurrentState <> MigrationState.Retired AndAlso Selection.MigratedState.CurrentState <> MigrationState.Pending AndAlso GetStringProp(SourceDirectoryEntry, "uid").StartsWith("MIG$", StringComparison.OrdinalIgnoreCase) Then
                        strMessage = EnumAndConstant.STR_TheObjectHasAlreadyBeenMigrated
                        Return VerifiedState.HadError
                    End If
                Else
                    If GetStringProp(SourceDirectoryEntry, "mailNickName") <> "" AndAlso Selection.MigratedState.CurrentState <> MigrationState.Retired AndAlso Selection.MigratedState.CurrentState <> MigrationState.Pending AndAlso GetStringProp(SourceDirectoryEntry, "mailNickName").StartsWith("MIG$", StringComparison.OrdinalIgnoreCase) Then
                        strMessage = EnumAndConstant.STR_TheObjectHasAlreadyBeenMigrated
                        Return VerifiedState.HadError
                    End If
                End If

                ' The source mailbox location is checked only when IntraOrgMailboxGUIDsFlipped is
                ' False.
                If Not IntraOrgMailboxGUIDsFlipped Then
                    If _MigrationPackage.MigrationType.SourceExchangeVersion = ExchangeVersion.Exchange5_5 Then
                        ' Exchange 5.5 stores the mailbox store in "Home-MDB"; other versions use
                        ' the Prop_HomeMDB constant. The store is compared with the expected
                        ' SourceMailStoreDN ignoring case.
                        If GetStringProp(SourceDirectoryEntry, "Home-MDB") <> "" Then
                            Dim MailboxSource As String = GetStringProp(SourceDirectoryEntry, "Home-MDB")
                            If Not MailboxSource.Equals(DirectCast(Selection.SourceRecipient, Recipient).SourceMailStoreDN, StringComparison.OrdinalIgnoreCase) Then
                                strMessage = EnumAndConstant.STR_TheSourceMailboxHasChangedItCurrentlyLocatedOn & MailboxSource & ") and was expected on (" & DirectCast(Selection.SourceRecipient, Recipient).SourceMailStoreDN & EnumAndConstant.STR_ThisCouldBeCausedByAnotherAdminMakingChangesToTh1
                                Return VerifiedState.Inconsistent
                            End If
                            Return VerifiedState.Verified
                        Else
                            ' A source without a home store value has lost its mailbox, so
                            ' verification reports Inconsistent.
                            strMessage = EnumAndConstant.STR_TheSourceMailboxNoLongerExistsThisCouldBeCausedB
                            Return VerifiedState.Inconsistent
                        End If
                    Else
                        If GetStringProp(SourceDirectoryEntry, EnumAndConstant.Prop_HomeMDB) <> "" Then
                            Dim MailboxSource As String = GetStringProp(SourceDirectoryEntry, EnumAndConstant.Prop_HomeMDB)
                            If Not MailboxSource.Equals(DirectCast(Selection.SourceRecipient, Recipient).SourceMailStoreDN, StringComparison.OrdinalIgnoreCase) Then
                                strMessage = EnumAndConstant.STR_TheSourceMailboxHasChangedItCurrentlyLocatedOn & MailboxSource & ") and was expected on (" & DirectCast(Selection.SourceRecipient, Recipient).SourceMailStoreDN & EnumAndConstant.STR_ThisCouldBeCausedByAnotherAdminMakingChangesToTh1
                                Return VerifiedState.Inconsistent
                            End If
                            Return VerifiedState.Verified
                        Else
                            strMessage = EnumAndConstant.STR_TheSourceMailboxNoLongerExistsThisCouldBeCausedB
                            Return VerifiedState.Inconsistent
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            ' Any unexpected exception is recorded, its full text including the stack trace
            ' becomes the message, and the result is HadError.
            _Exceptions.Add(ex)
            strMessage = ex.ToString
            Return VerifiedState.HadError
        End Try

    End Function

    ''' <summary>
    ''' Resolves the HostName value into a fully qualified HostName.
    ''' </summary>
    ''' <param name="HostName">A String value containing the HostName, not fully qualified, to be resolved.</param>
    ''' <returns>A fully qualified DNS HostName</returns>
    ''' <remarks>If the value passed in is already a fully qualified HostName, then the value will be returned as is since it is 
    ''' already resolved.</remarks>
    Private Function ResolveHosttoFQDN(ByVal HostName As String) As String
        ' An empty name returns empty at once, without a DNS lookup.
        If HostName = String.Empty Then
            Return String.Empty
        End If

        Try
            ' Dns.GetHostEntry resolves the name and HostName holds the canonical name. For
            ' example, "mail" may resolve to "mail.corp.local", and a name that is already fully
            ' qualified comes back in its canonical form.
            Dim entry As System.Net.IPHostEntry = System.Net.Dns.GetHostEntry(HostName)
            If Not entry Is Nothing Then
                Return entry.HostName
            End If
            Return HostName
        Catch ex As Exception
            'If for any reason the name cannot be resolved, it is returned as is.
            Return HostName
        End Try

    End Function

#End Region

End Class
