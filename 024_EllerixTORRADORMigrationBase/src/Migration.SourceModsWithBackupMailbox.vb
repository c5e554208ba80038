' Runs per-mailbox migration steps for the Migration class: carrying send-on-behalf grants across
' mailboxes migrated at different times, copying Exchange and directory display attributes,
' running the pre-mailbox script, and turning the source mailbox into a forwarding co-existence
' object. Every step reads its settings from _MigrationPackage and reports through StatusEvent,
' WarningEvent or ErrorEvent. Most per-item failures become warnings, and the loop or step goes
' on. The send-on-behalf steps share data across runs: MigrateSobdBl leaves SOBDBL markers on
' target objects, and ApplyMigratedDelegates clears them later, when the mailbox that granted the
' permission is migrated. The source conversion depends on _RollBackProps and a .dat backup file
' beside the package, and records failures in _Exceptions.
Imports System.DirectoryServices
Imports System.IO
Imports System.Text.RegularExpressions
Imports Ellerix
Imports Ellerix.CommonClasses
Imports Ellerix.TORRADORCommon

Partial Public Class Migration
    Implements IDisposable

#Region "Declarations"

#End Region

#Region " BackLink Send On Behalf Permissions "

    ''' <summary>
    ''' Leaves a marker on this mailbox's target object for each source mailbox that made it a
    ''' send-on-behalf delegate but has no migrated copy yet, so the grant can be restored when that
    ''' mailbox moves. Source objects are read with the source domain controller's credentials. The
    ''' migrated-copy check searches the target global catalog.
    ''' </summary>
    Private Sub MigrateSobdBl(ByVal Selection As DomainObjects.MigrationSelection)
        Dim SourceDnLegacy As String = String.Empty
        Dim statusMessage As String = String.Empty
        ' publicDelegatesBl holds the distinguished names of the source mailboxes that granted
        ' this mailbox send-on-behalf; each one is resolved separately below.
        Dim SourceSobObj = CType(EllerixADHelperClass.GetProp(Selection.SourceRecipient.CurrentDirectoryObject, "publicDelegatesBl", True), Object())
        If SourceSobObj.Length > 0 Then
            StatusEvent(Selection, "Obtained " & SourceSobObj.Length & " target mailboxes that this mailbox has Send-on-Behalf permissions.", True, 3063, Nothing)
        Else
            StatusEvent(Selection, "There are no mailboxes that this mailbox has Send-On-Behalf permissions.", True, 3063, Nothing)
        End If
        Dim TargetMbBlObj = Selection.TargetRecipient.CurrentDirectoryObject
        ' One searcher serves every backlink and only its filter changes; it asks for
        ' distinguishedName alone because only the number of hits matters.
        Using Searcher = LDAP.Common.CreateDirectorySearcher(True, _MigrationPackage.TargetEnvironment.DomainController.GetFirstGcSearchRoot, SearchScope.Subtree, "", {"distinguishedName"})
            For Each SobdTarget As String In SourceSobObj
                Try
                    ' A failed lookup or read lands in the Catch and skips only this backlink.
                    SourceDnLegacy = EllerixADHelperClass.GetStringProp(EllerixADHelperClass.EllerixADHelper.GetAdObject(SobdTarget, _MigrationPackage.SourceEnvironment.DomainController.Domain, _MigrationPackage.SourceEnvironment.DomainController.UserName, _MigrationPackage.SourceEnvironment.DomainController.Password, False, False), "legacyExchangeDN", vbCr)
                    ' A trailing "MIGRATED" is cut so the search and the marker use the base
                    ' value, e.g. "/o=Org/cn=userAMIGRATED" becomes "/o=Org/cn=userA".
                    If SourceDnLegacy.EndsWith("MIGRATED") Then
                        SourceDnLegacy = SourceDnLegacy.Remove(SourceDnLegacy.IndexOf("MIGRATED"))
                    End If
                    ' A target object that carries the source legacyExchangeDN as an X500 proxy
                    ' address counts as the migrated copy; one hit or many both skip the marker.
                    Searcher.Filter = String.Format("(proxyAddresses=X500:{0})", EscapeLdapFilterValue(SourceDnLegacy))
                    Dim AlreadyMigrated As Boolean = False
                    Using Results = Searcher.FindAll
                        AlreadyMigrated = Results.Count > 0
                    End Using
                    If AlreadyMigrated Then
                        statusMessage = String.Format("Mailbox with legacyexchangeDn, {0}, is already migrated", SourceDnLegacy)
                        StatusEvent(Selection, statusMessage, True, 3066, Nothing)
                        Continue For
                    End If
                    ' TargetMbBlObj is the target recipient's object. The
                    ' "SOBDBL:" plus legacyExchangeDN format must stay identical to the string
                    ' that ApplyMigratedDelegates removes, or those entries are never cleared.
                    TargetMbBlObj.Properties(EnumAndConstant.SobdBlCacheProp).Add(String.Format("SOBDBL:{0}", SourceDnLegacy))
                    ' Each marker is committed on its own, so a failure on a later backlink leaves
                    ' the markers already saved in place.
                    TargetMbBlObj.CommitChanges()
                    statusMessage = String.Format("Backlinked mailbox in source, {0}, is preserved.", SourceDnLegacy)
                    StatusEvent(Selection, statusMessage, True, 3064, Nothing)
                Catch ex As Exception
                    ' Errors become warnings that carry the exception text and stack trace, and
                    ' the loop goes on with the next backlink.
                    WarningEvent(Selection, "Could not add send-on-behalf backlinked mailbox: " & SobdTarget & " with LegacyExchangeDn " & SourceDnLegacy & vbNewLine &
                                            ex.Message & vbNewLine & ex.StackTrace, 3065)
                End Try
            Next
        End Using
        TargetMbBlObj = Nothing
    End Sub
    ''' <summary>
    ''' Restores send-on-behalf grants for the delegates that FindMigratedDelegates returns: each is
    ''' added to this mailbox's target publicDelegates, then the SOBDBL marker is cleared from that
    ''' delegate's target object, the marker MigrateSobdBl wrote when the delegate was migrated
    ''' before this mailbox.
    ''' </summary>
    Private Sub ApplyMigratedDelegates(ByVal Selection As DomainObjects.MigrationSelection)
        Dim alreadyMigratedSob As List(Of String) = FindMigratedDelegates(Selection)
        If alreadyMigratedSob.Count > 0 Then
            StatusEvent(Selection, "Obtained Send-On-Behalf " & alreadyMigratedSob.Count & "delegates that already been migrated.", True, 3073, Nothing)
        Else
            StatusEvent(Selection, "There are no Send-On-Behalf delegates of this mailbox that already been migrated.", True, 3073, Nothing)
        End If
        Dim targetMb = Selection.TargetRecipient.CurrentDirectoryObject
        For Each mbxTarget As String In alreadyMigratedSob
            Try
                ' The grant is committed before the marker is cleared; if the later steps fail,
                ' the delegate stays added and its marker stays, with only a warning logged.
                targetMb.Properties("publicDelegates").Add(mbxTarget)
                targetMb.CommitChanges()
                StatusEvent(Selection, "Adding " & mbxTarget & " to the target mailbox.", True, 3074, Nothing)
                ' The delegate's object is opened in the target domain with the target
                ' credentials, because the marker lives on its migrated copy.
                Dim targetMbxPre = EllerixADHelperClass.EllerixADHelper.GetAdObject(mbxTarget, _MigrationPackage.TargetEnvironment.DomainController.Domain, _MigrationPackage.TargetEnvironment.DomainController.UserName, _MigrationPackage.TargetEnvironment.DomainController.Password, False, False)
                ' The marker key is this mailbox's source legacyExchangeDN, read from the source
                ' object as it stands, once per delegate.
                Dim SourceMbBl As String = EllerixADHelperClass.GetStringProp(Selection.SourceRecipient.CurrentDirectoryObject, "legacyExchangeDN", vbCr)
                targetMbxPre.Properties(EnumAndConstant.SobdBlCacheProp).Remove(String.Format("SOBDBL:{0}", SourceMbBl))
                targetMbxPre.CommitChanges()
                StatusEvent(Selection, "Removed SOBDBL:" & SourceMbBl & " from " & mbxTarget, True, 3076, Nothing)
            Catch Ex As Exception
                ' A failure in any step for one delegate is logged and the loop moves to the next.
                WarningEvent(Selection, String.Format("Could not apply {0} to {1}: ", mbxTarget, Selection.TargetRecipient.TargetDN), 3075)
            End Try
        Next
        targetMb = Nothing
    End Sub
#End Region

#Region " Public Sub DoMigExchangeProps "

    ''' <summary>
    ''' Copies Exchange attributes from source to target through DoExchangeProps, using the Exchange
    ''' 5.5 property list or the standard list according to the source version. In dry run mode
    ''' nothing is written and the method returns after a status message.
    ''' </summary>
    Private Sub DoMigExchangeProps(ByVal Selection As DomainObjects.MigrationSelection, ByVal GlobalLinkAttribute As String)
        If _MigrationPackage.IsDryRunMode Then
            StatusEvent(Selection, "!- Skipping migration of Exchange related attributes while in Dry Run Mode - !", True, 2334, Nothing)
            Return
        End If
        StatusEvent(Selection, EnumAndConstant.STR_StartingMigrationOfExchangeRelatedAttributes, True, 200, Nothing)
        Dim MigArray As ArrayList = Nothing
        If _MigrationPackage.MigrationType.SourceExchangeVersion = DomainObjects.MigrationType.ExchangeVersion.E55 Then
            MigArray = GetExchange55Props()
        Else
            MigArray = GetExchangeProps()
        End If
        Dim removeFromPropSetList As New List(Of EllerixADHelperClass.EllerixADHelper.DirectoryProperty)
        For Each item In MigArray
            Dim migArrayItem = DirectCast(item, EllerixADHelperClass.EllerixADHelper.DirectoryProperty)
            ' A property whose target attribute equals GlobalLinkAttribute, ignoring case and
            ' outer spaces, is dropped, so DoExchangeProps never writes that attribute.
            If (migArrayItem.TargetProp.ToLower.Trim = GlobalLinkAttribute.ToLower.Trim) Then
                If Not removeFromPropSetList.Contains(migArrayItem) Then removeFromPropSetList.Add(migArrayItem)
            End If
        Next
        ' With PreserveTargetAlias on, mailNickname entries are dropped as well, so this copy
        ' leaves the target's alias unchanged.
        If HelperClass.ObtainAppSetting("PreserveTargetAlias", HelperClass.AppSettingType.Control, "Control", False, "") = True Then
            For Each item In MigArray
                Dim migArrayItem = DirectCast(item, EllerixADHelperClass.EllerixADHelper.DirectoryProperty)
                If (migArrayItem.TargetProp.ToLower.Trim = "mailNickname".ToLower.Trim) Then
                    If Not removeFromPropSetList.Contains(migArrayItem) Then removeFromPropSetList.Add(migArrayItem)
                End If
            Next
        End If
        ' Removal runs as a separate pass because removing items from an ArrayList while For Each
        ' walks it raises an InvalidOperationException; the Integer Count converts to True when it
        ' is not zero.
        If removeFromPropSetList.Count Then
            For Each item In removeFromPropSetList
                If MigArray.Contains(item) Then MigArray.Remove(item)
            Next
        End If
        If MigArray IsNot Nothing OrElse MigArray.Count = 0 Then
            Dim PropErrors As New ArrayList
            ' Failures gathered in PropErrors are formatted by ParseADPropErrors into one
            ' exception message for ErrorEvent; a result of OK logs completion.
            If DoExchangeProps(Selection, MigArray, PropErrors) <> PropsResult.OK Then
                ErrorEvent(Selection, EnumAndConstant.STR_TheFollowingExchangeRelatedAttributesFailedToMig,
                New Exception(ParseADPropErrors(PropErrors)), True)
            Else
                StatusEvent(Selection, EnumAndConstant.STR_CompletedMigrationOfExchangeRelatedAttributes, True, 200, Nothing)
            End If
        End If
    End Sub

#End Region

#Region " Public Sub DoADDisplayProps"

    ''' <summary>
    ''' Copies directory display attributes through DoMigDirectoryProps only when the UI account
    ''' option asks for it. The list comes from the 5.5 or the standard getter, each given the IsOem
    ''' flag. Without the option, only a skip status is logged.
    ''' </summary>
    Private Sub DoADDisplayProps(ByVal Selection As DomainObjects.MigrationSelection)
        If _MigrationPackage.UISettings.UITargetProperties.ActiveDirectorySettings.AccountOptions.MigrateDisplayAttributes Then
            StatusEvent(Selection, EnumAndConstant.STR_StartingMigrationOfActiveDirectroyDisplayAttribu, True, 200, Nothing)
            Dim MigArray As ArrayList = Nothing
            If _MigrationPackage.MigrationType.SourceExchangeVersion = DomainObjects.MigrationType.ExchangeVersion.E55 Then
                MigArray = EllerixADHelperClass.EllerixADHelper.Get55DisplayProps(_MigrationPackage.IsOem)
            Else
                MigArray = EllerixADHelperClass.EllerixADHelper.GetADDisplayProps(_MigrationPackage.IsOem)
            End If
            If MigArray IsNot Nothing OrElse MigArray.Count = 0 Then
                Dim PropErrors As New ArrayList
                If DoMigDirectoryProps(Selection, MigArray, PropErrors) <> PropsResult.OK Then
                    ErrorEvent(Selection, EnumAndConstant.STR_TheFollowingActiveDirectoryDisplayAttributesFail,
                    New Exception(ParseADPropErrors(PropErrors)), True)
                Else
                    StatusEvent(Selection, EnumAndConstant.STR_CompletedMigrationOfActiveDirectroyDisplayAttrib, True, 200, Nothing)
                End If
            End If
        Else
            StatusEvent(Selection, EnumAndConstant.STR_SkippingMigrationOfActiveDirectroyDisplayAttribu, True, 200, Nothing)
        End If
    End Sub

#End Region

#Region " Public Sub DoPreMailboxScript "

    ''' <summary> Runs the PreMailboxScript if selected</summary>
    Private Sub DoPremailboxScript(ByVal Selection As DomainObjects.MigrationSelection)
        ' An exception from RunScript is caught and passed to ErrorEvent, so it does not leave
        ' this method directly.
        If _MigrationPackage.UISettings.UIMigrationOptions.PreMailboxScript.RunScript = True Then
            Try
                RunScript(Selection, _MigrationPackage.UISettings.UIMigrationOptions, ScriptMode.PreMailboxScript)
            Catch ex As Exception
                ErrorEvent(Selection, EnumAndConstant.STR_PreMailboxScriptFailedToExecute, ex, True)
            End Try
        End If
    End Sub

#End Region

#Region " Private Sub DoSourceModsWithBackUpMailBox "

    ''' <summary>
    ''' Turns the source mailbox's object into a forwarding co-existence object. It restores
    ''' legacyExchangeDN from the rollback list, changes recipient attributes, points targetAddress
    ''' at a new address and rebuilds the alias and proxies from the backup file. It then sets
    ''' address-book membership and the policy exclusion, calls
    ''' SetEmailAddressesOnTarget_ContactCreate and may disable the source account. For an Office
    ''' 365 backup user the caller supplies the address, and the alias, proxy, hide and account
    ''' steps are skipped. A null selection or directory object makes it do nothing.
    ''' </summary>
    Private Sub DoSourceModsWithBackUpMailBox(ByVal selection As DomainObjects.MigrationSelection, Optional ByVal IsOffice365BasedSourceBackupUser As Boolean = False, Optional ByVal NewTargetAddressForOffice365SourceBackupUser As String = "")
        If selection IsNot Nothing AndAlso selection.SourceRecipient.CurrentDirectoryObject IsNot Nothing Then
            ' RefreshCache reloads the source object's properties from the directory, so the edits
            ' start from its stored state and not from stale cached values.
            selection.SourceRecipient.CurrentDirectoryObject.RefreshCache()
            Dim XobjRollBackProps As New List(Of RollBackProp)
            ' The loop walks a snapshot copy of _RollBackProps, not the live list.
            XobjRollBackProps.AddRange(Me._RollBackProps.ToArray)
            Dim SourceMailNickName As String = ""
            Dim SourceLegacyDN As String = ""
            For Each RBProp As RollBackProp In XobjRollBackProps
                ' Only source-owned entries are used: mailnickname is kept for the alias and
                ' address steps, "mail" is matched but does nothing, and legacyexchangedn is kept
                ' and also written back to the source object.
                If RBProp.Owner = FocusObject.Source Then
                    Select Case RBProp.PropName.ToLower
                        Case "mailnickname"
                            SourceMailNickName = RBProp.Value.ToString
                        Case "mail"
                        Case "legacyexchangedn"
                            SourceLegacyDN = RBProp.Value.ToString
                            EllerixADHelperClass.SetProp(selection.SourceRecipient.CurrentDirectoryObject, "LegacyExchangeDN", RBProp.Value, True)
                    End Select
                End If
            Next

            ' The pattern matches version names ending in 2007, 2010, 2013, 2016 or 2019, so a
            ' name ending in "2013" takes the first branch and one ending in "2003" does not.
            If Regex.IsMatch(Me._MigrationPackage.MigrationType.SourceExchangeVersion.ToString, "201[0369]$|2007$") Then
                EllerixADHelperClass.SetProp(selection.SourceRecipient.CurrentDirectoryObject, "msExchRecipientTypeDetails", 128, True)
            Else
                EllerixADHelperClass.SetProp(selection.SourceRecipient.CurrentDirectoryObject, "msExchALObjectVersion", 43, True)
            End If
            Dim NewTargetAddress As String = String.Empty
            If IsOffice365BasedSourceBackupUser = False Then
#Region " Creating New TargetAddress and MailNickName "
                ' Specify domain namespace option for generating CO Mailnickname.
                Dim CoExistence As DomainObjects.ContactCreationOptions = Me.MigrationPackage.UISettings.UICOExistenceSettings.ContactCreationOptions
                ' The first enabled option wins, in this order: GenerateNewGuid, SourceAlias,
                ' UseTargetSamAccountName, SameAsSource. Each puts a prefix before SmtpNamespace,
                ' and a new GUID is the prefix when its own source is empty or when no option is
                ' set.
                If CoExistence.SmtpNamespaceOption.GenerateNewGuid Then
                    NewTargetAddress = Guid.NewGuid.ToString() & CoExistence.SmtpNamespaceOption.SmtpNamespace
                ElseIf CoExistence.SmtpNamespaceOption.SourceAlias Then
                    ' The alias comes from the mailnickname rollback entry; with no entry it is
                    ' empty and the GUID path is taken.
                    Dim srctargetAddress As String = SourceMailNickName
                    If Not [String].IsNullOrEmpty(srctargetAddress) Then
                        NewTargetAddress = srctargetAddress & CoExistence.SmtpNamespaceOption.SmtpNamespace
                    Else
                        NewTargetAddress = Guid.NewGuid.ToString() & CoExistence.SmtpNamespaceOption.SmtpNamespace
                    End If
                ElseIf CoExistence.SmtpNamespaceOption.UseTargetSamAccountName Then
                    ' VB string comparison treats Nothing as equal to String.Empty, so a missing
                    ' sAMAccountName also takes the GUID path.
                    Dim samAccountName As String = CStr(GetProp(selection.TargetRecipient.CurrentDirectoryObject, "sAMAccountName", True))
                    If samAccountName <> String.Empty Then
                        NewTargetAddress = samAccountName & CoExistence.SmtpNamespaceOption.SmtpNamespace
                    Else
                        NewTargetAddress = Guid.NewGuid.ToString() & CoExistence.SmtpNamespaceOption.SmtpNamespace
                    End If
                ElseIf CoExistence.SmtpNamespaceOption.SameAsSource Then
                    If selection.SourceRecipient.PrimarySmtp(False).Contains("@") Then
                        NewTargetAddress = selection.SourceRecipient.PrimarySmtp(False).Split("@"c)(0).Replace("SMTP:", String.Empty) & CoExistence.SmtpNamespaceOption.SmtpNamespace
                    Else
                        ' the source doesnt have a valid SMTP address to use...
                        NewTargetAddress = Guid.NewGuid.ToString() & CoExistence.SmtpNamespaceOption.SmtpNamespace
                    End If
                Else
                    NewTargetAddress = Guid.NewGuid.ToString() & CoExistence.SmtpNamespaceOption.SmtpNamespace
                End If
                ' A last guard against an empty address, e.g. when the SameAsSource local part and
                ' SmtpNamespace are both empty.
                If [String].IsNullOrEmpty(NewTargetAddress) Then
                    NewTargetAddress = Guid.NewGuid.ToString() & CoExistence.SmtpNamespaceOption.SmtpNamespace
                End If
                CoExistence = Nothing
#End Region
            Else
                ' The caller's address is used as given; with the default parameter it is empty,
                ' and targetAddress becomes just "SMTP:".
                NewTargetAddress = NewTargetAddressForOffice365SourceBackupUser
            End If
            StatusEvent(selection, "Setting new targetAddress property of source user to SMTP:" & NewTargetAddress, True, 200, Nothing)
            ' targetAddress always gets the "SMTP:" prefix, whichever path built the address.
            SetProp(selection.SourceRecipient.CurrentDirectoryObject, "targetAddress", "SMTP:" & NewTargetAddress, True)

            Dim RMUHideFromAddressBook As Boolean = False
            If IsOffice365BasedSourceBackupUser = False Then
                ' Unless DontModifySourceAliasDuringCoexistence is set, the alias becomes "MIG$"
                ' plus the rollback alias, e.g. "jdoe" becomes "MIG$jdoe".
                If HelperClass.ObtainAppSetting("DontModifySourceAliasDuringCoexistence", HelperClass.AppSettingType.Control, "Control", False, "") = False Then
                    EllerixADHelperClass.SetProp(selection.SourceRecipient.CurrentDirectoryObject, "mailNickName", "MIG$" & SourceMailNickName, True)
                End If

                Dim srcPx As New List(Of String)
                Dim pX As String = ""
                ' The backup values come from a .dat file at the migration package file's path
                ' with its extension changed.
                Using files As New FileProps(Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
                    files.GetDatafromFile(False)

                    If files.HasProp("BRUProxys") Then
                        pX = CStr(files.GetProp("BRUProxys"))
                        ' A value with carriage returns is split into one entry per line; a single
                        ' value is kept only if it contains a colon, like "smtp:a@b"; anything
                        ' else leaves the list empty.
                        If pX.Contains(vbCr) Then
                            srcPx.AddRange(pX.Split(vbCr))
                        ElseIf pX.Contains(":") Then
                            srcPx.Add(pX)
                        End If
                    End If
                    If files.HasProp("BRUHideFromAB") Then
                        ' CBool raises an exception if the stored value is text that cannot be
                        ' read as a Boolean.
                        RMUHideFromAddressBook = CBool(files.GetProp("BRUHideFromAB"))
                    End If
                End Using
                Dim srcsmtp As String = String.Empty

                For i As Integer = 0 To srcPx.Count - 1
                    ' The case-sensitive "SMTP:" prefix marks the primary address, and the first
                    ' one found is taken: {"smtp:a@x", "SMTP:b@y"} gives "SMTP:b@y", and mail
                    ' later becomes "b@y".
                    If srcPx(i).StartsWith("SMTP:", StringComparison.InvariantCulture) Then
                        srcsmtp = srcPx(i)
                        Exit For
                    End If
                Next

                Dim sourceproxystrings() As String = LDAP.Common.GetStringArray(selection.SourceRecipient.CurrentDirectoryObject, "proxyAddresses")

                ' The test looks at the proxyAddresses now on the source object, but the new
                ' address is appended to the list read from the data file, in lowercase "smtp:"
                ' form as a secondary address.
                If Not sourceproxystrings.Any(Function(str) str.Contains("@" & NewTargetAddress)) Then
                    ' Handles the case where inbound e-mail to the same source mail nickname resolved to the target mailbox, when the mail nickname was set the first time.
                    ' Set the new smtp address in proxyAddresses for the mailbox which will be migrated twice to target. 
                    srcPx.Add("smtp:" & NewTargetAddress)
                End If

                ' Writes the list from the data file, plus any appended address, to
                ' proxyAddresses.
                EllerixADHelperClass.SetProp(selection.SourceRecipient.CurrentDirectoryObject, "proxyaddresses", srcPx.ToArray, True)

                ' mail changes only when the data file supplied a primary address.
                If String.IsNullOrEmpty(srcsmtp) = False Then
                    EllerixADHelperClass.SetProp(selection.SourceRecipient.CurrentDirectoryObject, "mail", srcsmtp.Replace("SMTP:", "").Trim, True)
                End If

                ' Only the not-hidden case writes msExchHideFromAddressLists here, as False. A
                ' True backup value leaves the attribute alone, and below it keeps the object out
                ' of All Users and the Default Global Address List on newer versions.
                If RMUHideFromAddressBook = False Then
                    SetProp(selection.SourceRecipient.CurrentDirectoryObject, "msExchHideFromAddressLists", RMUHideFromAddressBook, True)
                End If
            End If
#Region " Setting Addresslists after Adding the co-existence object to the address books "

            'Context menu data starts here
            If Regex.IsMatch(Me._MigrationPackage.MigrationType.SourceExchangeVersion.ToString, "201[0369]$|2007$") Then

                Dim dnAllMailUsers As String = ""
                Dim dnAllRecipients As String = ""
                Dim dnAllUsers As String = ""
                Dim dnDefaulGAL As String = ""

                ' Every address book container in the configuration partition is checked by cn.
                ' Both VLV lists are always added, All Users and the Default Global Address List
                ' only when not hidden, and every container whose cn matches is added.
                Dim AllAddressBookLists As New List(Of String)
                'search all address lists to get proper distinguished names for the target container
                Using configCont = LDAP.Common.GetConfigContainer(selection.SourceRecipient.CurrentDirectoryObject, ""), newSearcher = LDAP.Common.CreateDirectorySearcher(True, configCont, SearchScope.Subtree, "(&(objectcategory=AddressBookContainer))", {"distinguishedName", "cn", "objectGuid"}), addressBookResults = newSearcher.FindAll()
                    For Each resultSearch As SearchResult In addressBookResults
                        Dim resultEntry As String = LDAP.Common.GetSRStringProp(resultSearch, "cn", vbCr, False)
                        If resultEntry.Equals("All Mail Users(VLV)", StringComparison.OrdinalIgnoreCase) Then
                            dnAllMailUsers = LDAP.Common.GetSRStringProp(resultSearch, "distinguishedName", vbCr, False)
                            AllAddressBookLists.Add(dnAllMailUsers)
                            StatusEvent(selection, "Found Address book for converted MEU: " & dnAllMailUsers, True, 200, Nothing)
                        ElseIf resultEntry.Equals("All Recipients(VLV)", StringComparison.OrdinalIgnoreCase) Then
                            dnAllRecipients = LDAP.Common.GetSRStringProp(resultSearch, "distinguishedName", vbCr, False)
                            AllAddressBookLists.Add(dnAllRecipients)
                            StatusEvent(selection, "Found Address book for converted MEU: " & dnAllRecipients, True, 200, Nothing)
                        ElseIf resultEntry.Equals("All Users", StringComparison.OrdinalIgnoreCase) Then
                            If Not RMUHideFromAddressBook Then
                                dnAllUsers = LDAP.Common.GetSRStringProp(resultSearch, "distinguishedName", vbCr, False)
                                AllAddressBookLists.Add(dnAllUsers)
                                StatusEvent(selection, "Found Address book for converted MEU: " & dnAllUsers, True, 200, Nothing)
                            End If
                        ElseIf resultEntry.Equals("Default Global Address List", StringComparison.OrdinalIgnoreCase) Then
                            If Not RMUHideFromAddressBook Then
                                dnDefaulGAL = LDAP.Common.GetSRStringProp(resultSearch, "distinguishedName", vbCr, False)
                                AllAddressBookLists.Add(dnDefaulGAL)
                                StatusEvent(selection, "Found Address book for converted MEU: " & dnDefaulGAL, True, 200, Nothing)
                            End If
                        End If

                    Next
                End Using
                Try
                    ' A failure to set showInAddressBook is only a warning, and the conversion
                    ' goes on.
                    LDAP.Common.SetProp(selection.SourceRecipient.CurrentDirectoryObject, "showInAddressBook",
                    AllAddressBookLists.ToArray, True)
                    StatusEvent(selection, "Added co-existence object to address books", True, 200, Nothing)
                Catch ex As Exception
                    WarningEvent(selection, "Failed to set the co-existence object's 'showInAddressBook' value.  ERROR:  " & ex.Message, 200)
                End Try
            Else
                ' For other versions only All users and the Default Global Address List are looked
                ' up, whatever the hide flag says; if several containers share one of these names,
                ' the last one found is used.
                Dim dnAllMailUsers As String = ""
                Dim dnDefaulGAL As String = ""
                'search all address lists to get proper distinguished names for the target container
                Using configCont = LDAP.Common.GetConfigContainer(selection.SourceRecipient.CurrentDirectoryObject, ""), newSearcher = LDAP.Common.CreateDirectorySearcher(True, configCont, SearchScope.Subtree, "(&(objectcategory=AddressBookContainer))", {"distinguishedName", "cn", "objectGuid"}), addressBookResults = newSearcher.FindAll()
                    For Each resultSearch As SearchResult In addressBookResults
                        Dim resultEntry As String = LDAP.Common.GetSRStringProp(resultSearch, "cn", vbCr, False)
                        If resultEntry.Equals("All users", StringComparison.OrdinalIgnoreCase) Then
                            dnAllMailUsers = LDAP.Common.GetSRStringProp(resultSearch, "distinguishedName", vbCr, False)
                        ElseIf resultEntry.Equals("Default Global Address List", StringComparison.OrdinalIgnoreCase) Then
                            dnDefaulGAL = LDAP.Common.GetSRStringProp(resultSearch, "distinguishedName", vbCr, False)
                        End If
                    Next
                End Using
                Try
                    LDAP.Common.SetProp(selection.SourceRecipient.CurrentDirectoryObject, "showInAddressBook",
                    New String() {dnAllMailUsers, dnDefaulGAL}, True)
                    StatusEvent(selection, "Added co-existence object to address books", True, 200, Nothing)
                Catch ex As Exception
                    WarningEvent(selection, "Failed to set the co-existence object's 'showInAddressBook' value.  ERROR:  " & ex.Message, 200)
                End Try
            End If

#End Region

            Try
                ' A failure here is recorded in _Exceptions and reported as a warning, and the
                ' method carries on.
                SetProp(selection.SourceRecipient.CurrentDirectoryObject, "msexchpoliciesexcluded", EnumAndConstant.Const_MsExchangePoliciesExcludedGUID, True)
            Catch ex As Exception
                _Exceptions.Add(ex)
                WarningEvent(selection, EnumAndConstant.STR_CouldNotDisableEmailAddressGenerationForSourceOb, 822)
            End Try

            ' SourceLegacyDN is empty here when the rollback list had no source legacyexchangedn
            ' entry.
            Me.SetEmailAddressesOnTarget_ContactCreate(selection, SourceLegacyDN, NewTargetAddress, IsOffice365BasedSourceBackupUser)

            'Password of the Source Windows account should be reset since we are not sure 
            'Whether the Password of the Source Account is the same as the Target Account  or not

            If Me._MigrationPackage.UISettings.UIMigrationOptions.DisableSourceWindowsAccountPostMigration AndAlso IsOffice365BasedSourceBackupUser = False Then

                StatusEvent(selection, EnumAndConstant.STR_AttemptingToDisableTheSourceWindowsAccountAsPerU, True, 1388, Nothing)
                Try
                    Dim errMessage As String = ""
                    ' The otherMailbox marker is written only when disabling the account succeeds.
                    ' An existing "EOR:" entry is overwritten; if there is none,
                    ' "EOR:TRUE" is added.
                    If Me._Ex2003Helper.Disable_MBE_WindowsAccount(selection.SourceRecipient.CurrentDirectoryObject, errMessage) Then
                        'when you disable vistor address ..the mail is deleted 
                        'make first occurenec of otherMailBox EOR:TRUE
                        If EllerixADHelperClass.GetStringProp(selection.SourceRecipient.CurrentDirectoryObject, "otherMailbox", vbCr) <> "" Then
                            ' Only the first value starting with "EOR:" is changed, e.g. {"X:1",
                            ' "EOR:FALSE"} becomes {"X:1", "EOR:TRUE"}.
                            Dim otherMailboxProp As PropertyValueCollection = selection.SourceRecipient.CurrentDirectoryObject.Properties("otherMailbox")
                            Dim index As Integer = -1
                            Dim position As Integer = -1
                            For Each val As String In otherMailboxProp
                                position += 1
                                If val.StartsWith("EOR:") Then
                                    index = position
                                    Exit For
                                End If
                            Next
                            If index >= 0 Then
                                otherMailboxProp(index) = "EOR:TRUE"
                            Else
                                otherMailboxProp.Add("EOR:TRUE")
                            End If
                            selection.SourceRecipient.CurrentDirectoryObject.CommitChanges()
                        Else

                            selection.SourceRecipient.CurrentDirectoryObject.Properties("otherMailbox").Add("EOR:TRUE")
                            selection.SourceRecipient.CurrentDirectoryObject.CommitChanges()
                        End If
                        StatusEvent(selection, EnumAndConstant.STR_CompletedSourceAccountDisabling, True, 1412, Nothing)
                    Else
                        ' The warning carries whatever text errMessage holds after
                        ' Disable_MBE_WindowsAccount returns False.
                        WarningEvent(selection, errMessage, 200)
                    End If
                Catch ex As Exception
                    ' An exception while disabling or marking is recorded and logged as a warning;
                    ' it does not stop the final commit below.
                    _Exceptions.Add(ex)
                    WarningEvent(selection, EnumAndConstant.STR_CouldNotDisableSourceWindowsAccoutPerUISettingYo, 827)
                End Try
            End If

            ' The final commit saves any pending changes on the source object. If it fails,
            ' RefreshCache drops the unsaved cached values so the object matches the directory
            ' again, and a refresh error is ignored. The original exception is then recorded in
            ' _Exceptions and rethrown to the caller.
            Try
                selection.SourceRecipient.CurrentDirectoryObject.CommitChanges()
            Catch ex As Exception
                Try
                    selection.SourceRecipient.CurrentDirectoryObject.RefreshCache()
                Catch ex1 As Exception
                End Try
                _Exceptions.Add(ex)
                Throw ex
            End Try
        End If
    End Sub
#End Region

End Class
