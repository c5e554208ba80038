' Partial Migration class members that prepare the target account for one MigrationSelection. They
' copy a legacy Exchange DN into proxyAddresses as an X500 address, decide whether the target is
' hidden from Exchange address lists, and strip existing Exchange state from the target before a
' mailbox is created. The target Exchange version in _MigrationPackage.MigrationType picks the
' route. Older versions get direct directory attribute writes through SetProp, versions whose enum
' name ends in 2010, 2013, 2016 or 2019 go through _Exchange10Helper, and Office 365 goes through
' Ellerix365Proxy. Progress and problems are reported through StatusEvent, WarningEvent and
' ErrorEvent.
Option Explicit On

Imports System.Configuration
Imports System.Text.RegularExpressions
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.MSOL
Imports Ellerix.CommonClasses.LDAP
Imports Microsoft.VisualBasic.FileIO
Imports System.DirectoryServices
Imports System.Threading
Imports PSProxyClient
Imports Modioti
Imports System.Collections


Partial Public Class Migration : Implements IDisposable

#Region "Private Methods"

    ''' <summary>
    ''' Works in one of two modes. With X500Address empty, it adds the source recipient's
    ''' LegacyExchangeDN to the target's proxyAddresses. Otherwise it adds the given address,
    ''' without any leading X500 prefix, to the target or, when Source is True, to the source.
    ''' </summary>
    Private Sub WriteX500Address(ByVal Selection As MigrationSelection, Optional ByVal X500Address As String = "", Optional ByVal Source As Boolean = False)
        Dim sX500DN As String
        If X500Address = String.Empty Then
            ' LegacyExchangeDN is cached on the Recipient object, so the directory is read only
            ' the first time it is empty and later calls reuse the stored value.
            If CType(Selection.SourceRecipient, Recipient).LegacyExchangeDN = String.Empty Then
                ' An Exchange 2000 source has its DN built from distinguishedName through DNtoX500
                ' instead of being read from the legacy DN attribute.
                If _MigrationPackage.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.E2000 Then
                    CType(Selection.SourceRecipient, Recipient).LegacyExchangeDN = EllerixADHelperClass.DNtoX500(CType(GetProp(Selection.SourceRecipient.CurrentDirectoryObject, "distinguishedName", True), String))

                Else
                    CType(Selection.SourceRecipient, Recipient).LegacyExchangeDN = CType(GetProp(Selection.SourceRecipient.CurrentDirectoryObject, EnumAndConstant.Prop_LegacyExchangeDN, True), String)

                End If
            End If
            If CType(Selection.SourceRecipient, Recipient).LegacyExchangeDN <> String.Empty Then
                StatusEvent(Selection, EnumAndConstant.STR_AddingSourceLegacyExchangeDN & CType(Selection.SourceRecipient, Recipient).LegacyExchangeDN & EnumAndConstant.STR_AsAnX500AddressOnTheTarget)
                ' Add appends one value to the multi-valued proxyAddresses attribute, and nothing
                ' reaches the directory until the CommitChanges that follows.
                Selection.TargetRecipient.CurrentDirectoryObject.Properties(EnumAndConstant.Prop_ProxyAddresses).Add(EnumAndConstant.Str_Ucase_X500 & CType(Selection.SourceRecipient, Recipient).LegacyExchangeDN)

                Selection.TargetRecipient.CurrentDirectoryObject.CommitChanges()
                StatusEvent(Selection, EnumAndConstant.STR_CompletedAddingOfX500Address)
            Else
                ' A missing legacy DN is reported through ErrorEvent rather than thrown, so the
                ' caller carries on with the rest of the migration.
                ErrorEvent(Selection, EnumAndConstant.STR_TheSourceLegacyExchangeDNCouldNotBeSetAsAnX500Ad, New Exception(EnumAndConstant.STR_LegacyExchangeDNNotFoundOnSourceMailbox))
            End If
        Else
            ' The anchored, escaped, case-insensitive Replace removes only a prefix at the very
            ' start, and the prefix is added back when writing. As a result, an address passed
            ' with or without the prefix is stored with exactly one.
            sX500DN = IIf(X500Address.ToUpper().StartsWith(EnumAndConstant.Str_Ucase_X500), Regex.Replace(X500Address, "^" & Regex.Escape(EnumAndConstant.Str_Ucase_X500), String.Empty, RegexOptions.IgnoreCase), X500Address)
            StatusEvent(Selection, EnumAndConstant.STR_AddingX500Address & sX500DN)
            ' Source selects which directory object receives the address, and each branch commits
            ' on that same object.
            If Not Source Then
                Selection.TargetRecipient.CurrentDirectoryObject.Properties(EnumAndConstant.Prop_ProxyAddresses).Add(EnumAndConstant.Str_Ucase_X500 & sX500DN)
                Selection.TargetRecipient.CurrentDirectoryObject.CommitChanges()
            Else
                Selection.SourceRecipient.CurrentDirectoryObject.Properties(EnumAndConstant.Prop_ProxyAddresses).Add(EnumAndConstant.Str_Ucase_X500 & sX500DN)
                Selection.SourceRecipient.CurrentDirectoryObject.CommitChanges()
            End If

            StatusEvent(Selection, EnumAndConstant.STR_CompletedAddingOfX500Address)
        End If
    End Sub

    ''' <summary>
    ''' Applies the UI's HideFromExchangeAddressList choice (CopyFromSource, Yes or No) to the
    ''' target. Dry runs and intra-org migrations return at once; those cases are handled only by
    ''' DoDryRunHideFromAddressBook.
    ''' </summary>
    Private Sub HideFromAddressBook(ByVal Selection As MigrationSelection)

        If _MigrationPackage.IsDryRunMode OrElse _MigrationPackage.MigrationType.IntraOrgMigration Then
            Exit Sub
        End If
        With _MigrationPackage.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings
            If .HideFromExchangeAddressList = UIOptionsSet.CopyFromSource Then
                ' Exchange 2000 sources keep the flag under "Hide-From-Address-Book", while later
                ' sources use msExchHideFromAddressLists.
                If _MigrationPackage.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.E2000 Then
                    If MigrationPackage.IsOffice365BasedTarget Then
                        DoHideTargetMailboxFromAddressBook(Selection, CType(GetProp(Selection.SourceRecipient.CurrentDirectoryObject, "Hide-From-Address-Book", True), Boolean))
                    Else
                        SetProp(Selection.TargetRecipient.CurrentDirectoryObject, "msExchHideFromAddressLists", GetProp(Selection.SourceRecipient.CurrentDirectoryObject, "Hide-From-Address-Book", True), True)
                    End If
                Else
                    ' The pattern tests the enum name's ending. For example, "E2013" ends in 2013
                    ' and matches, so the value goes through DoHideTargetMailboxFromAddressBook.
                    ' Names that match nothing get a direct attribute write.
                    If Regex.IsMatch(_MigrationPackage.MigrationType.TargetExchangeVersion.ToString, "2007$|201[0369]$|365$") Then
                        DoHideTargetMailboxFromAddressBook(Selection, CType(GetProp(Selection.SourceRecipient.CurrentDirectoryObject, "msExchHideFromAddressLists", True), Boolean))
                    Else
                        SetProp(Selection.TargetRecipient.CurrentDirectoryObject, "msExchHideFromAddressLists", GetProp(Selection.SourceRecipient.CurrentDirectoryObject, "msExchHideFromAddressLists", True), True)
                    End If
                End If
            ElseIf .HideFromExchangeAddressList = UIOptionsSet.Yes Then
                If Regex.IsMatch(_MigrationPackage.MigrationType.TargetExchangeVersion.ToString, "2007$|201[0369]$|365$") Then
                    DoHideTargetMailboxFromAddressBook(Selection, True)
                Else
                    SetProp(Selection.TargetRecipient.CurrentDirectoryObject, "msExchHideFromAddressLists", True, True)
                End If
            ElseIf .HideFromExchangeAddressList = UIOptionsSet.No Then
                ' Same set of versions as the other two tests, written in a different order.
                If Regex.IsMatch(_MigrationPackage.MigrationType.TargetExchangeVersion.ToString, "2007$|365$|201[0369]$") Then
                    DoHideTargetMailboxFromAddressBook(Selection, False)
                Else
                    SetProp(Selection.TargetRecipient.CurrentDirectoryObject, "msExchHideFromAddressLists", False, True)
                End If
                'Apply to GAL
                If _MigrationPackage.MigrationType.TargetExchangeVersion = MigrationType.ExchangeVersion.E2007 Then
                    Dim RetMsg As String = String.Empty
                    If RetMsg <> String.Empty Then
                        Throw New Exception(RetMsg)
                    End If
                ElseIf Regex.IsMatch(_MigrationPackage.MigrationType.TargetExchangeVersion.ToString, "201[0369]$") Then
                    Dim RetMsg As String = String.Empty
                    ' Only for the No choice on 2010/2013/2016/2019 targets is UpdateGal run. Any
                    ' text left in RetMsg afterwards is raised as an exception to the caller.
                    _Exchange10Helper.UpdateGal(_MigrationPackage.TargetEnvironment, RetMsg)
                    If RetMsg <> String.Empty Then
                        Throw New Exception(RetMsg)
                    End If
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Hides the target only in the two modes HideFromAddressBook skips, dry run or intra-org, and
    ''' only when DryRunHideFromAB in the Control settings is True. Log adds a status line with code
    ''' 2020.
    ''' </summary>
    Private Sub DoDryRunHideFromAddressBook(ByVal Selection As MigrationSelection, Optional ByVal Log As Boolean = False)
        If _MigrationPackage.IsDryRunMode OrElse _MigrationPackage.MigrationType.IntraOrgMigration Then
            If HelperClass.ObtainAppSetting("DryRunHideFromAB", HelperClass.AppSettingType.gbl_Bool, "Control") = True Then
                If Log Then StatusEvent(Selection, "!- Hiding user from target Address Book  -!", True, 2020)
                DoHideTargetMailboxFromAddressBook(Selection, True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sends Value as HiddenFromAddressListsEnabled through the tool matching the target version.
    ''' For Office 365, a failure is captured and reported as warning 6789 instead of being thrown,
    ''' whereas failures in the 2010+ helper propagate.
    ''' </summary>
    Private Sub DoHideTargetMailboxFromAddressBook(ByVal Selection As MigrationSelection, ByVal Value As Boolean)
        Dim ParamHashTable As New Collections.Generic.Dictionary(Of String, Object)
        ParamHashTable.Add("HiddenFromAddressListsEnabled", Value)
        Dim CapturedError As String = String.Empty
        ' The Regex branch is tested first, so E2007 and O365 reach their own branches only
        ' because their names do not end in 201x.
        If Regex.IsMatch(_MigrationPackage.MigrationType.TargetExchangeVersion.ToString, "201[0369]$") Then
            _Exchange10Helper.SetMailbox(CType(GetProp(Selection.TargetRecipient.CurrentDirectoryObject, "distinguishedName", True), String), ParamHashTable)
        ElseIf _MigrationPackage.MigrationType.TargetExchangeVersion = MigrationType.ExchangeVersion.E2007 Then
        ElseIf _MigrationPackage.MigrationType.TargetExchangeVersion = MigrationType.ExchangeVersion.O365 Then
            ' An OfflineMask scenario leaves the Office 365 mailbox untouched.
            If _MigrationPackage.CurrentMigrationScenario <> EnumAndConstant.MigrationScenario.OfflineMask Then
                ' Relies on an earlier step having stored the MsolUser under MsolUserData. The
                ' returned mailbox data then replaces MsolUserMailboxData for later steps.
                Dim targetMsolUser As MsolUser = CType(Selection.TargetRecipient.AdditionalProperties("MsolUserData"), MsolUser)
                Try
                    StatusEvent(Selection, "Setting Hide from Address book for Office 365 user.", True, 4546)
                    Selection.TargetRecipient.AdditionalProperties("MsolUserMailboxData") = Ellerix365Proxy.SetMailbox(_MigrationPackage.TargetOffice365Info.Office365UserName, _MigrationPackage.TargetOffice365Info.Office365Password, targetMsolUser.ID, ParamHashTable)
                    StatusEvent(Selection, "Set Hide from Address book for Office 365 user.", True, 4547)
                Catch ex As Exception
                    CapturedError = ex.ToString
                End Try
            End If
        Else
            SetProp(Selection.TargetRecipient.CurrentDirectoryObject, "msExchHideFromAddressLists", True, True)
            Return
        End If
        If CapturedError <> String.Empty Then
            WarningEvent(Selection, "Warning: Could not hide target object from the address book. The error was: " & CapturedError, 6789)
        End If
    End Sub

    ''' <summary>
    ''' Clears existing Exchange state from the target so a mailbox can be created. An Office 365
    ''' target only has the ExchangeGuid cleared on a matching mail-user. On-premises, every failure
    ''' is rewrapped into one exception with a fixed message.
    ''' </summary>
    Private Sub DoTargetCleanup(ByVal Selection As MigrationSelection)
        If MigrationPackage.IsOffice365BasedTarget Then
            DoClearOffice365GuidOnMailUser(Selection)
            Return
        End If
        ' When the merge state is SourceMailboxNoTargetMailbox, the target is left untouched.
        If Selection.MailboxMergeState = EnumAndConstant.MailboxState.SourceMailboxNoTargetMailbox Then
        Else
            If Selection.MailboxMergeState = EnumAndConstant.MailboxState.TargetHasMailbox Then
                StatusEvent(Selection, "Target account has existing mailbox, clearing mailbox per UI settings. Mailbox will be disassociated with target windows account.")
            Else
                StatusEvent(Selection, "Target account is being prepared for mailbox creation.")
            End If
            Try
                ' Only E2007, E2010 and E2013 take this branch; every other on-premises version
                ' goes to the final Else, which resets properties and can then wait.
                If MigrationPackage.MigrationType.TargetExchangeVersion = MigrationType.ExchangeVersion.E2007 _
                    OrElse MigrationPackage.MigrationType.TargetExchangeVersion = MigrationType.ExchangeVersion.E2013 _
                    OrElse MigrationPackage.MigrationType.TargetExchangeVersion = MigrationType.ExchangeVersion.E2010 Then

                    ' Setting UseLegacyClearModeFor2007andHigher forces the plain
                    ' DoResetExchangeProps path for all three versions, skipping the mailbox and
                    ' mail-user removal below.
                    If CType(HelperClass.ObtainAppSetting("UseLegacyClearModeFor2007andHigher", HelperClass.AppSettingType.gbl_Bool, "Control"), Boolean) Then
                        DoResetExchangeProps(Selection, FocusObject.Target)
                        StatusEvent(Selection, "Clearing of target mailbox completed", True)
                    ElseIf MigrationPackage.MigrationType.TargetExchangeVersion = MigrationType.ExchangeVersion.E2007 Then
                        Dim CapturedError As String = String.Empty
                        ' For E2007, all three outcomes end in the same DoResetExchangeProps call
                        ' and differ only in the status text.
                        If IsMailBoxUser(Selection.TargetRecipient.CurrentDirectoryObject) Then
                            StatusEvent(Selection, "Target account is Mailbox-enabled and will be cleared prior to mailbox creation.", True)
                            If CapturedError <> String.Empty Then
                                Throw New Exception(CapturedError)
                            End If
                            DoResetExchangeProps(Selection, FocusObject.Target)
                            StatusEvent(Selection, "Clearing of target mailbox completed", True)
                        ElseIf IsMailUser(Selection.TargetRecipient.CurrentDirectoryObject) Then
                            StatusEvent(Selection, "Target account is Mail-enabled and will be cleared prior to mailbox creation.", True)
                            If CapturedError <> String.Empty Then
                                Throw New Exception(CapturedError)
                            End If
                            DoResetExchangeProps(Selection, FocusObject.Target)
                            StatusEvent(Selection, "Clearing of target mailbox completed", True)
                        Else
                            DoResetExchangeProps(Selection, FocusObject.Target)
                            StatusEvent(Selection, "Clearing of target mailbox completed", True)
                        End If
                    Else
                        Dim CapturedError As String = String.Empty
                        ' On 2010/2013 the helper removes the mailbox, or the mail-user on the
                        ' next branch, before DoResetExchangeProps clears the remaining
                        ' attributes. The mailbox test runs first, and the two tests cannot both
                        ' be true.
                        If IsMailBoxUser(Selection.TargetRecipient.CurrentDirectoryObject) Then
                            StatusEvent(Selection, "Target account is Mailbox-enabled and will be cleared prior to mailbox creation.", True)
                            'Get rid of the mailbox
                            _Exchange10Helper.RemoveExchangeMailboxFromExistingADUser(Common.GetStringProp(Selection.TargetRecipient.CurrentDirectoryObject, "distinguishedName"))
                            If CapturedError <> String.Empty Then
                                Throw New Exception(CapturedError)
                            End If
                            DoResetExchangeProps(Selection, FocusObject.Target)
                            StatusEvent(Selection, "Clearing of target mailbox completed", True)
                        ElseIf IsMailUser(Selection.TargetRecipient.CurrentDirectoryObject) Then
                            StatusEvent(Selection, "Target account is Mail-enabled and will be cleared prior to mailbox creation.", True)
                            _Exchange10Helper.RemoveExchangeMailUserFromExistingADUser(Common.GetStringProp(Selection.TargetRecipient.CurrentDirectoryObject, "distinguishedName"))
                            If CapturedError <> String.Empty Then
                                Throw New Exception(CapturedError)
                            End If
                            DoResetExchangeProps(Selection, FocusObject.Target)
                            StatusEvent(Selection, "Clearing of target mailbox completed", True)
                        Else
                            DoResetExchangeProps(Selection, FocusObject.Target)
                            StatusEvent(Selection, "Clearing of target mailbox completed", True)
                        End If
                    End If

                Else
                    DoResetExchangeProps(Selection, FocusObject.Target)
                    ' A non-zero integer counts as True in the If. The wait is split into 200 ms
                    ' blocking Join calls; for example, a setting of 1000 gives 1000 / 200 = 5
                    ' steps, about one second in total.
                    Dim intMilliseconds As Integer = CType(HelperClass.ObtainAppSetting("DelayMSAfterClearingTargetProps", HelperClass.AppSettingType.gbl_Whole_Number, "Control"), Integer)
                    If intMilliseconds Then
                        StatusEvent(Selection, String.Format("Waiting {0:N0}ms for replication of property changes between DCs after clearing any existing Exchange props.", intMilliseconds), True)
                        For _Factor = 1 To (intMilliseconds / 200)
                            Thread.CurrentThread.Join(200)
                        Next
                    End If
                    StatusEvent(Selection, "Clearing of target mailbox completed", True)
                End If
            Catch ex As Exception

                ' ex.ToString puts the original message and stack into the text, and the original
                ' exception is not attached as InnerException.
                Throw New Exception("Error removing existing mailbox from target windows account - " & ex.ToString)

            End Try
        End If


    End Sub

    ''' <summary>
    ''' Skipped when SkipO365MailUserGUIDClear is True. Otherwise it looks up Office 365 mail-users
    ''' by the target MsolUser ID and, if there are any, sets ExchangeGuid to Guid.Empty on the
    ''' first one found.
    ''' </summary>
    Private Sub DoClearOffice365GuidOnMailUser(ByVal Selection As MigrationSelection)
        If CType(HelperClass.ObtainAppSetting("SkipO365MailUserGUIDClear", HelperClass.AppSettingType.gbl_Bool, "Control"), Boolean) = False Then

            StatusEvent(Selection, "Checking Office 365 to see if this object has an existing mail-user object.", True)
            Dim O365UserMailboxCollection As List(Of Office365MailUser) = Nothing
            Try

                'Check for Existing O365MailboxData 
                O365UserMailboxCollection = Ellerix365Proxy.GetMailUser(MigrationPackage.TargetOffice365Info.Office365UserName, MigrationPackage.TargetOffice365Info.Office365Password, CType(Selection.TargetRecipient.AdditionalProperties("MsolUserData"), MsolUser).ID)

                ' A non-zero Count converts to True, and only element 0 is ever updated, even when
                ' several are returned.
                If O365UserMailboxCollection.Count Then
                    Dim ParamHashTable As New Collections.Generic.Dictionary(Of String, Object)
                    ParamHashTable.Add("ExchangeGuid", System.Guid.Empty)
                    Try
                        StatusEvent(Selection, "Found existing Office 365 mail-user object (" & O365UserMailboxCollection(0).Identity & "). Attempting to clear property ExchangeGuid on mail-user in preparation for mailbox assignment.", True)
                        Ellerix365Proxy.SetMailUser(MigrationPackage.TargetOffice365Info.Office365UserName, MigrationPackage.TargetOffice365Info.Office365Password, O365UserMailboxCollection(0).Guid.ToString, ParamHashTable)
                        StatusEvent(Selection, "Property ExchangeGuid has been cleared on existing Office 365 mail-user object (" & O365UserMailboxCollection(0).Identity & ") in preparation for mailbox assignment.", True)
                    Catch ex As Exception
                        ' This exception is caught by the outer Catch and wrapped again, so the
                        ' caller sees the outer message with this one as its InnerException.
                        Throw New Exception("Failed to clear the property ExchangeGuid on existing mail-user object. The error was: ", ex)
                    End Try
                Else
                    StatusEvent(Selection, "No existing mail-user object found for this object.", True)
                End If

            Catch ex As Exception
                Throw New Exception("Failed Checking Office 365 to see if this object has an existing mail-user object. The error was: ", ex)
            Finally
                ' If GetMailUser threw, the list is still Nothing and Clear raises an exception.
                ' The empty Catch swallows it so the Finally cannot hide the error already being
                ' thrown.
                Try
                    O365UserMailboxCollection.Clear()
                    O365UserMailboxCollection = Nothing
                Catch ex As Exception
                End Try
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Treats an object as mailbox-enabled only when homeMDB, msExchHomeServerName and mailNickname
    ''' are all non-empty; any one missing gives False.
    ''' </summary>
    Private Function IsMailBoxUser(ByVal DE As DirectoryEntry) As Boolean
        Dim IsMailboxUserObject As Boolean = False
        If Common.GetStringProp(DE, "homeMDB") <> String.Empty AndAlso Common.GetStringProp(DE, "msExchHomeServerName") <> String.Empty AndAlso Common.GetStringProp(DE, "mailNickname") <> String.Empty Then
            IsMailboxUserObject = True
        End If
        Return IsMailboxUserObject
    End Function

    ''' <summary>
    ''' A mail-user needs mailNickname and targetAddress but no homeMDB. Because IsMailBoxUser
    ''' requires homeMDB, no object can satisfy both tests.
    ''' </summary>
    Private Function IsMailUser(ByVal DE As DirectoryEntry) As Boolean
        Dim IsMailUserObjectClass As Boolean = False
        If Common.GetStringProp(DE, "mailNickname") <> String.Empty AndAlso Common.GetStringProp(DE, "targetAddress") <> String.Empty AndAlso Common.GetStringProp(DE, "homeMDB") = String.Empty Then
            IsMailUserObjectClass = True
        End If
        Return IsMailUserObjectClass

    End Function

    ''' <summary>
    ''' Clear only stages the removal of all values on an existing property. The caller must call
    ''' CommitChanges on the owning DirectoryEntry to write it, and any error from Clear is ignored.
    ''' </summary>
    Private Sub ADPropertyDelete(ByVal Props As DirectoryServices.PropertyCollection, ByVal PropertyName As String)
        If Props.Contains(PropertyName) Then
            Try
                Props(PropertyName).Clear()
            Catch
            End Try
        End If
    End Sub

#End Region


End Class
