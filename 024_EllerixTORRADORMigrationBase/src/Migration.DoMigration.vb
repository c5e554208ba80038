Imports System.DirectoryServices
Imports System.IO
Imports Microsoft.Win32
Imports System.DirectoryServices.Protocols
Imports System.Text.RegularExpressions
Imports System.Runtime.InteropServices
Imports System.Reflection

Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon.DomainObjects.MigrationType
Imports Ellerix.TORRADORCommon.EnumAndConstant
Imports Ellerix.Exchange2003
Imports Ellerix.CommonClasses
Imports Ellerix.CommonClasses.LDAP
Imports Ellerix.TORRADORMigration.Base.Migration.ExchangeTypes
Imports Ellerix.TORRADORMigration.Base.Migration.ExchangeTypes.Exchange2003
Imports Ellerix.CommonClasses.EllerixNativeMethods
Imports Ellerix.TORRADORCommon.EllerixADHelperClass
Imports Ellerix.TORRADORCommon.ConnectionTypeEnum

Partial Public Class Migration
    Implements IDisposable

    ''' <summary>
    ''' Runs one mailbox through every stage in a fixed order and returns the state of the first
    ''' stage that cancels. sMbx and tMbx are passed on by reference to the data move.
    ''' RestartingMapi only skips the pre-create steps. Mapi and Backfill mailboxes stop after
    ''' the data move, and only the remaining path does cutover work and runs PostMailboxEnd.
    ''' </summary>
    Private Function DoMigration(ByVal Selection As MigrationSelection, ByRef sMbx As CommonClasses.Exchange.Migration.Mailbox, ByRef tMbx As CommonClasses.Exchange.Migration.Mailbox, Optional ByVal RestartingMapi As Boolean = False) As RunState


        ' Each stage may set this flag. Every check returns at once when it is set, so it
        ' never needs resetting.
        Dim bCancel As Boolean

        Dim MigratingWPreviouslySetAccount As Boolean = False

        Dim bSpecialBackup As Boolean = False

        Dim SourceName As String = ""
        Dim TargetName As String = ""

        Dim TargetDataBase As ExStoreDB = Nothing
        Dim TargetRightsMig As RightsMigration = Nothing

        Dim tState As RunState = RunState.OK

        ' If this is an Intra-Org migration make sure that we're not either too close to or past the mailbox flip point.
        If _MigrationPackage.MigrationType.IntraOrgMigration Then
            ' The .dat file sits next to the package file and carries state between runs: the
            ' swap flag and time, EmailAddressMigrationDone and StageTwoCompleted.
            Using tempProps As FileProps = New FileProps(Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
                tempProps.GetDatafromFile(False)
                ' These keys must stay spelled exactly as written, "IntraOrgGUIDSwaped"
                ' included, because the same key is read again at 653 to decide whether to
                ' flip.
                If tempProps.HasProp("IntraOrgGUIDSwaped") Then
                    IntraOrgMailboxGUIDsFlipped = CBool(tempProps.GetProp("IntraOrgGUIDSwaped"))
                    If tempProps.HasProp("TargetIPMSubTreeEntryID") Then
                        IntraOrgTestEntryID = CStr(tempProps.GetProp("TargetIPMSubTreeEntryID"))
                    End If
                    If tempProps.HasProp("IntraOrgGUIDSwaped_Time") Then
                        IntraOrgMailboxGUIDFlippedTime = CDate(tempProps.GetProp("IntraOrgGUIDSwaped_Time"))
                    End If

                End If
                If IntraOrgMailboxGUIDsFlipped = True Then
                    ' Nothing for a Date is Date.MinValue. When no swap time was stored, the
                    ' 5-minute wait is skipped, and so is the switch to the source subtree ID
                    ' at 68.
                    If Not Date.Compare(IntraOrgMailboxGUIDFlippedTime, Nothing) = 0 Then
                        ' Example: a swap stored 3 minutes ago gives 3 < 5, so the mailbox
                        ' returns TargetMailboxNotReady and is retried later. At exactly 5
                        ' minutes the check passes.
                        If Date.Now.Subtract(IntraOrgMailboxGUIDFlippedTime).TotalMinutes < 5 Then
                            StatusEvent(Selection, "The Mailbox GUID's have just been swapped at " & IntraOrgMailboxGUIDFlippedTime.ToString & " and this process can take up to 5 Min to take effect. This mailbox will be retried after the directory has had time to replicate.", True, 97754, Nothing)
                            bCancel = True
                            Return RunState.TargetMailboxNotReady
                        End If
                        ' After a recorded swap the roles of the two mailboxes are reversed,
                        ' so the test entry ID comes from the source subtree key. Without a
                        ' recorded time, the target ID read at 54 stays in use.
                        If tempProps.HasProp("SourceIPMSubTreeEntryID") Then
                            IntraOrgTestEntryID = CStr(tempProps.GetProp("SourceIPMSubTreeEntryID"))
                        End If
                    End If
                    StatusEvent(Selection, "Info: The source and target Mailbox GUID's have been swapped as part of an Intra-Org migration.", True, 34666, Nothing)
                End If

            End Using
        End If


        DOLogMigrationType(Selection)

        ' Do pre-flight checks
        DoCheckMAPIRestart(Selection, MigratingWPreviouslySetAccount)
        DoCheckBackFill(Selection, MigratingWPreviouslySetAccount)


        ' The source account is needed before every later stage. For an Office 365 target
        ' the target account lookup and ADC prep at 168 are skipped.
        tState = DoMigration_GetSourceADAccount(Selection, bCancel)
        If bCancel Then
            Return tState
        End If

        If Not _MigrationPackage.MigrationType.TargetExchangeVersion = ExchangeVersion.Office365 Then
            tState = DoMigration_GetTargetADAccount(Selection, bCancel)
            If bCancel Then
                Return tState
            End If
        End If

        Dim cotest As RunState = DoCoexistanceContactTest(Selection, bCancel)
        If bCancel = True Then
            Return cotest
        End If

        ' Optionally change the source Legacy X500 DN to match the target recipientType
        DoCheckForOldLegDNAndChangeIfNecessary(Selection)

        ' Check for a backup only mailbox prior to continuing.
        Dim backupcheck As RunState = DoCheckForBackupMailbox(Selection, bSpecialBackup, bCancel)
        If bCancel Then
            Return backupcheck
        End If

        Dim RemotePS As RunState = DoSpinUpRemotepowershellInstance(Selection, bCancel, tState, MigratingWPreviouslySetAccount)
        If bCancel Then
            Return RemotePS
        End If

        ' This must be fetched before any of the link attribute writes at 146, 360, 382, 479
        ' and 900.
        GlobalLinkAttribute = DoGetGlobalLinkAttribute()

        ' DoCollabSuiteCoreTest 
        Dim collabtest As RunState
        ' The collaboration-suite tests and linking on the global attribute run only for
        ' targets that are not Office 365.
        If Not _MigrationPackage.IsOffice365BasedTarget Then
            collabtest = DoCollaborationSuiteLinkedObjectTests(Selection, SourceName, TargetName, bCancel)
            If bCancel Then
                Return collabtest
            End If
        End If

        If Not _MigrationPackage.IsOffice365BasedTarget Then DoLinkMailboxesOnGlobalAttribute(Selection)


        Dim bState As RunState = DoOffice365MSOLUserTest_Target(Selection, MigratingWPreviouslySetAccount, bCancel, False)
        If bCancel = True Then
            Return bState
        End If

        ' Roll back (or fail) if the mailbox is on the source server but the status implies it should be on the target
        ' This could happen if customer A initiates the mailbox move and then the mailbox is moved back on the source prior to customer A hitting cutover

        DoCheckForFailedRestartAndMailboxisNew(Selection, RestartingMapi)

        ' SourceName and TargetName start empty and are passed into the stage calls above and
        ' at 411. The failure messages report TargetName as the value held before the marker.
        If SourceAndTargetAreLinkedByCA = True Then

            ' While the mailbox moves, the target link attribute holds "Migrating:" plus
            ' SourceName; a SourceName of "abc" gives "Migrating:abc". Per the messages below,
            ' a connection agreement that covers the object will not update it while the
            ' marker is there. The attribute is set to SourceName again at 479 and 900.
            Dim restoreAttribText As String = "Migrating:" & SourceName

            Try
                CommonClasses.LDAP.Common.SetProp(Selection.TargetRecipient.CurrentDirectoryObject, GlobalLinkAttribute, restoreAttribText, True)
            Catch ex As Exception
                Try
                    StatusEvent(Selection, "Target object was linked to source via a Ellerix Connection Agreement and/or automatically by the migration process, but the LinkAttribute value on the target could not be set to 'Migrating:GUID' and currently has this value: " & CommonClasses.LDAP.Common.GetStringProp(Selection.TargetRecipient.CurrentDirectoryObject, GlobalLinkAttribute, vbCr) & ". The original value was: " & TargetName & ".  If you run any Connection Agreements that include this source object, this object will fail to update.", True, 3235, Nothing)
                Catch ex2 As Exception
                    StatusEvent(Selection, "Target object was linked to source via a Ellerix Connection Agreement and/or automatically by the migration process, but the LinkAttribute value on the target failed to be restored and the application was unable to read the value from the target object. The original value was: " & TargetName & ".  If you run any Connection Agreement that includes this object, it will fail to copy properties.", True, 3235, Nothing)
                End Try
            End Try

        End If

        ' A restart, or a mailbox already in the Mapi or Backfill state, skips everything up
        ' to the provisioning check. That covers the snapshots, ADC prep, the PreMailboxStart
        ' script, alias and address preservation, and mailbox creation.
        If RestartingMapi = True OrElse Selection.MigratedState.CurrentState = MigrationState.Mapi OrElse Selection.MigratedState.CurrentState = MigrationState.Backfill Then
            ' this is a restart of mapi on an account that was flagges as "MapiRetry" by the provisioning check
            StatusEvent(Selection, "Restarting MAPI data move", True, 7378, Nothing)
        Else

            ' take a directory snapshot of the source and target account
            DoMigration_LogSourceStatePriorToMigration(Selection)
            If Not MigrationPackage.IsOffice365BasedTarget Then DoMigration_LogTargetStatePriorToMigration(Selection)

            ' Do ADC Mailbox Prep
            If Not MigrationPackage.MigrationType.TargetExchangeVersion = ExchangeVersion.Office365 Then
                tState = DoMigration_ADCMigrationPrep(Selection, bCancel)
                If bCancel Then
                    Return tState
                End If
            End If
            If Not ScriptEngine Is Nothing Then
                Dim preMailboxScript = ScriptEngine.Script("PreMailboxStart")
                If preMailboxScript?.EventEnabled Then
                    With preMailboxScript
                        StatusEvent(Selection, .EventName & ": Executing configured script...", True, 34455, Nothing)

                        ' Only variables the script itself declares under one of these ten
                        ' names are filled, matched in any case. A declared variable whose
                        ' branch below assigns nothing keeps the value it already had.
                        For Each var As PowershellScriptExcecutor.ScriptVariable In .AppVariables.Where(Function(v) _
                              v.Name.ToLower = "srcmbxinfo" _
                                                 OrElse v.Name.ToLower = "dstmbxinfo" _
                                                 OrElse v.Name.ToLower = "srcuserprops" _
                                                 OrElse v.Name.ToLower = "dstuserprops" _
                                            OrElse v.Name.ToLower = "srcdirentry" _
                                                     OrElse v.Name.ToLower = "dstdirentry" _
                                              OrElse v.Name.ToLower = "o365exo" _
                                              OrElse v.Name.ToLower = "o365mso" _
                                              OrElse v.Name.ToLower = "mbxstate" _
                                              OrElse v.Name.ToLower = "isdryrun" _
                                            )

                            Select Case var.Name.ToLower

                                ' Both branches key the table case-insensitively, so scripts
                                ' may use any casing. The key sets differ between Office 365
                                ' and directory sources, so scripts must allow for either set.
                                Case "srcmbxinfo"
                                    ' Map "srcmbxinfo" to a hash table. The hashtable is to preserve the name value pairs used in prior releases. New script code will take advantage of the "underlying" types.
                                    Dim h As New Hashtable(StringComparer.OrdinalIgnoreCase)
                                    ' When an Exchange2016 source has no MSOL user, the table
                                    ' is handed over empty rather than failing.
                                    If MigrationPackage.MigrationType.SourceExchangeVersion = ExchangeVersion.Exchange2016 Then
                                        If Not Selection.SourceRecipient.SourceMSOLUser Is Nothing Then
                                            Dim o365User As Ellerix.MSOL.MsolUser = Selection.SourceRecipient.SourceMSOLUser
                                            h("DisplayName") = o365User.DisplayName
                                            h("ObjectID") = o365User.ID
                                            h("UserPrincipalName") = o365User.UserPrincipalName
                                            ' Addresses are joined with "; ", for example two
                                            ' addresses give "a; b". The directory branch of
                                            ' dstmbxinfo below uses the same separator, so
                                            ' scripts see one format.
                                            h("ProxyAddresses") = String.Join("; ", o365User.ProxyAddresses.ToArray)
                                        End If
                                    Else
                                        h("DisplayName") = Selection.SourceRecipient.DisplayName
                                        h("DistinguishedName") = CommonClasses.LDAP.Common.GetStringProp(Selection.SourceRecipient.CurrentDirectoryObject, "distinguishedName", vbCr)
                                        h("MailNickName") = CommonClasses.LDAP.Common.GetStringProp(Selection.SourceRecipient.CurrentDirectoryObject, "mailNickName", vbCr)
                                        h("legacyExchangeDN") = CommonClasses.LDAP.Common.GetStringProp(Selection.SourceRecipient.CurrentDirectoryObject, "legacyExchangeDN", vbCr)
                                        h("mail") = CommonClasses.LDAP.Common.GetStringProp(Selection.SourceRecipient.CurrentDirectoryObject, "mail", vbCr)
                                    End If

                                    var.Value = h
                                Case "dstmbxinfo"
                                    Dim h As New Hashtable(StringComparer.OrdinalIgnoreCase)
                                    If MigrationPackage.MigrationType.TargetExchangeVersion = ExchangeVersion.Office365 Then
                                        If Selection.TargetRecipient.AdditionalProperties.ContainsKey("MsolUserData") Then
                                            Dim o365User As Ellerix.MSOL.MsolUser = Selection.TargetRecipient.AdditionalProperties("MsolUserData")
                                            h("DisplayName") = o365User.DisplayName
                                            h("ObjectID") = o365User.ID
                                            h("UserPrincipalName") = o365User.UserPrincipalName
                                            h("ProxyAddresses") = String.Join("; ", o365User.ProxyAddresses.ToArray)
                                        End If
                                    Else
                                        h("DisplayName") = Selection.TargetRecipient.TargetDisplayName
                                        h("DistinguishedName") = CommonClasses.LDAP.Common.GetStringProp(Selection.TargetRecipient.CurrentDirectoryObject, "distinguishedName", vbCr)
                                        h("MailNickName") = CommonClasses.LDAP.Common.GetStringProp(Selection.TargetRecipient.CurrentDirectoryObject, "mailNickName", vbCr)
                                        h("legacyExchangeDN") = CommonClasses.LDAP.Common.GetStringProp(Selection.TargetRecipient.CurrentDirectoryObject, "legacyExchangeDN", vbCr)
                                        h("ProxyAddresses") = CommonClasses.LDAP.Common.GetStringProp(Selection.TargetRecipient.CurrentDirectoryObject, "proxyAddresses", "; ")
                                        ' New Guid needs a 16-byte array, and any other length
                                        ' throws. Nothing in this method catches that throw,
                                        ' so it leaves DoMigration.
                                        h("ObjectGuid") = New Guid(CommonClasses.LDAP.Common.GetBinaryProp(Selection.TargetRecipient.CurrentDirectoryObject, "objectGuid", True))
                                        h("mail") = CommonClasses.LDAP.Common.GetStringProp(Selection.TargetRecipient.CurrentDirectoryObject, "mail", vbCr)
                                    End If
                                    var.Value = h
                                Case "srcuserprops"

                                    Dim h As New Hashtable(StringComparer.OrdinalIgnoreCase)

                                    If Selection.SourceRecipient.IsSourceOffice365based Then
                                        ' Only public instance fields are copied. A member
                                        ' added to the user type as a property, not a field,
                                        ' will not reach the script.
                                        Dim o365fields() As FieldInfo = Selection.SourceRecipient.SourceMSOLUser.GetType.GetFields(BindingFlags.Instance Or BindingFlags.Public)
                                        For Each o365Field As FieldInfo In o365fields

                                            Dim fieldValue As Object = o365Field.GetValue(Selection.SourceRecipient.SourceMSOLUser)
                                            h(o365Field.Name) = fieldValue
                                        Next
                                    Else
                                        Dim propertyEnumerator As IDictionaryEnumerator = Selection.SourceRecipient.CurrentDirectoryObject.Properties.GetEnumerator

                                        Dim pval As PropertyValueCollection
                                        While propertyEnumerator.MoveNext
                                            ' PropertyValueCollection.Value is an Object() for
                                            ' multi-valued attributes, so those fail every type
                                            ' test below and are left out. Values of any other
                                            ' type, such as COM large-integer objects, are
                                            ' skipped too.
                                            pval = CType(propertyEnumerator.Current, PropertyValueCollection)

                                            ' only copy values that are native AD types
                                            If TypeOf pval.Value Is String _
                                                OrElse TypeOf pval.Value Is Int32 _
                                                    OrElse TypeOf pval.Value Is Byte() _
                                                        OrElse TypeOf pval.Value Is Date _
                                                            OrElse TypeOf pval.Value Is Int64 _
                                                                OrElse TypeOf pval.Value Is Byte _
                                                                 Then
                                                h(pval.PropertyName) = pval.Value
                                            End If
                                        End While
                                    End If

                                    var.Value = h
                                Case "dstuserprops"

                                    Dim h As New Hashtable(StringComparer.OrdinalIgnoreCase)

                                    ' grab all of the user props when they are either already in office 365, the EXO connector (iOP) has done a first round of import.
                                    If Selection.TargetRecipient.IsOffice365Based Then
                                        If Selection.TargetRecipient.AdditionalProperties.ContainsKey("MsolUserData") Then
                                            Dim targetO365User As Ellerix.MSOL.MsolUser = Selection.TargetRecipient.AdditionalProperties("MsolUserData")
                                            Dim o365fields() As FieldInfo = targetO365User.GetType.GetFields(BindingFlags.Instance Or BindingFlags.Public)
                                            For Each o365Field As FieldInfo In o365fields
                                                Dim fieldValue As Object = o365Field.GetValue(targetO365User)
                                                h(o365Field.Name) = fieldValue
                                            Next
                                        End If
                                    Else
                                        Dim propertyEnumerator As IDictionaryEnumerator = Selection.TargetRecipient.CurrentDirectoryObject.Properties.GetEnumerator

                                        Dim pval As PropertyValueCollection
                                        While propertyEnumerator.MoveNext
                                            pval = CType(propertyEnumerator.Current, PropertyValueCollection)

                                            ' only copy values that are native AD types
                                            If TypeOf pval.Value Is String _
                                                OrElse TypeOf pval.Value Is Int32 _
                                                    OrElse TypeOf pval.Value Is Byte() _
                                                        OrElse TypeOf pval.Value Is Date _
                                                            OrElse TypeOf pval.Value Is Int64 _
                                                                OrElse TypeOf pval.Value Is Byte _
                                                                 Then
                                                h(pval.PropertyName) = pval.Value
                                            End If
                                        End While

                                    End If

                                    var.Value = h
                                Case "srcdirentry"
                                    ' No directory entry is handed over for an Office 365
                                    ' source, so the variable is not assigned.
                                    If Selection.SourceRecipient.IsSourceOffice365based Then
                                        ' Not applicable in mult-tenant O365 AD. Leave null
                                    Else
                                        var.Value = CommonClasses.LDAP.Common.CloneDirEntry(Selection.SourceRecipient.CurrentDirectoryObject, "", "")
                                    End If

                                Case "dstdirentry"
                                    If Not Selection.TargetRecipient.IsOffice365Based Then var.Value = CommonClasses.LDAP.Common.CloneDirEntry(Selection.TargetRecipient.CurrentDirectoryObject, "", "")
                                Case "o365exo"
                                    ' The Office 365 runners are built only for an
                                    ' Office 365 target. For any other target the variable
                                    ' is not assigned here.
                                    If MigrationPackage.MigrationType.TargetExchangeVersion = ExchangeVersion.Office365 Then
                                        var.Value = New EllerixEXOProxyScriptRunner(Ellerix365Proxy.ExchSessionID, Ellerix365Proxy.ProxyClient)
                                    End If
                                Case "o365mso"
                                    If MigrationPackage.MigrationType.TargetExchangeVersion = ExchangeVersion.Office365 Then
                                        var.Value = New EllerixMSOProxyScriptRunner(Ellerix365Proxy.MsolSessionID, Ellerix365Proxy.ProxyClient)
                                    End If
                                Case "mbxstate"
                                    ' Only two values are ever given. Every state other than
                                    ' Backfill, Mapi included, reports "Cutover".
                                    If Selection.MigratedState.CurrentState = MigrationState.Backfill Then
                                        var.Value = "Backfill"
                                    Else
                                        var.Value = "Cutover"
                                    End If

                                Case "isdryrun"
                                    var.Value = _MigrationPackage.IsDryRunMode
                            End Select

                        Next


                        ' A failure in the pre-start script fails the mailbox before any
                        ' directory change at 351. The post-end script at 888 only warns.
                        Try
                            .Run()
                        Catch ex As System.Exception
                            ErrorEvent(Selection, "Error during script execution:" & vbCrLf & ex.Message, ex, True)
                            Return RunState.Failed
                        End Try
                        ' A script cancels by setting cancelMigration to a real Boolean True.
                        ' A string "true" or the number 1 is ignored. The return comes before
                        ' any target mailbox work, so nothing needs undoing.
                        For Each var As PowershellScriptExcecutor.ScriptVariable In .AppVariables.Where(Function(v) _
                                 v.Name.Equals("cancelMigration", StringComparison.OrdinalIgnoreCase) _
                                            )
                            If var.Name.Equals("cancelMigration", StringComparison.OrdinalIgnoreCase) AndAlso TypeOf var.Value Is Boolean AndAlso CBool(var.Value) Then
                                Return RunState.CanceledByScript

                            End If
                        Next
                    End With
                End If
            End If

            ' These directory changes need no mailbox yet. Alias and proxy-address
            ' preservation happen only cross-org and on premises.
            If Not MigrationPackage.IsOffice365BasedTarget Then DoADDisplayProps(Selection)
            ' First, do a little work in AD. No need to wait for the MBX to be created.
            If _MigrationPackage.MigrationType.IntraOrgMigration = False AndAlso Not MigrationPackage.IsOffice365BasedTarget Then DoPreserveTargetAlias(Selection)
            If _MigrationPackage.MigrationType.IntraOrgMigration = False AndAlso Not MigrationPackage.IsOffice365BasedTarget Then DoPreserveTargetProxyAdresses(Selection)

            ' See if we need to do a block poll of target object or mailbox
            tState = DoMigration_PrepTargetMailbox(Selection, bCancel)
            ' On a prep cancel, the value held before the marker is put back, but only when
            ' TargetName was captured. Later successful paths write SourceName instead.
            If bCancel Then
                Try
                    If Not String.IsNullOrEmpty(TargetName) Then CommonClasses.LDAP.Common.SetProp(Selection.TargetRecipient.CurrentDirectoryObject, GlobalLinkAttribute, TargetName, True)
                Catch ex As Exception
                    If Not String.IsNullOrEmpty(TargetName) Then StatusEvent(Selection, "Target object was linked to source via a Ellerix Connection Agreement, but the LinkAttribute value on the target failed to be restored and currently has this value: " & CommonClasses.LDAP.Common.GetStringProp(Selection.TargetRecipient.CurrentDirectoryObject, GlobalLinkAttribute, vbCr) & ". The original value was: " & TargetName, True, 3235, Nothing)
                End Try
                Return tState
            End If
            ' For on-premises targets the culture is set both before and after creation.
            ' Office 365 targets get it only after creation, at 372.
            If Not MigrationPackage.IsOffice365BasedTarget Then DoMigration_SetMsExchUserCulture(Selection)
            tState = DoMigration_DoMailboxCreate(Selection, bCancel)
            If bCancel Then
                Return tState
            End If

            DoMigration_SetMsExchUserCulture(Selection)

            ' Enable display properties post mailbox create when going to Office 365. The UM properties are needed for the CA sync but cause provisioning errors when set pre-create.
            DoOffice365DisplayProps(Selection)

            ' The marker is written again after mailbox creation so it is present for the
            ' provisioning check and the data move. Failure handling matches 141.
            If SourceAndTargetAreLinkedByCA = True Then

                Dim restoreAttribText As String = "Migrating:" & SourceName

                Try
                    CommonClasses.LDAP.Common.SetProp(Selection.TargetRecipient.CurrentDirectoryObject, GlobalLinkAttribute, restoreAttribText, True)
                Catch ex As Exception
                    Try
                        StatusEvent(Selection, "Target object was linked to source via a Ellerix Connection Agreement, but the LinkAttribute value on the target could not be set to 'Migrating:GUID' and currently has this value: " & CommonClasses.LDAP.Common.GetStringProp(Selection.TargetRecipient.CurrentDirectoryObject, GlobalLinkAttribute, vbCr) & ". The original value was: " & TargetName & ".  If you run any Connection Agreements that include this source object, this object will fail to update.", True, 3235, Nothing)
                    Catch ex2 As Exception
                        StatusEvent(Selection, "Target object was linked to source via a Ellerix Connection Agreement, but the LinkAttribute value on the target failed to be restored and the application was unable to read the value from the target object. The original value was: " & TargetName & ".  If you run any Connection Agreement that includes this object, it will fail to copy properties.", True, 3235, Nothing)
                    End Try
                End Try

            End If

            ' In Dry run mode, hide the user from the GAL
            ' do the deed
            If Not MigrationPackage.IsOffice365BasedTarget Then DoDryRunHideFromAddressBook(Selection, True)

            tState = DoMigration_ProvisioningCheck(Selection, bCancel)
            If bCancel Then
                Return tState
            End If

        End If

        ' Take care of the linkAttributes for per tenant linking based on the UM linking attribute
        Dim mbxReadyTest As RunState = DoMailboxReadyTests(Selection, MigratingWPreviouslySetAccount, bCancel)
        If bCancel Then
            Return mbxReadyTest
        End If


        Dim linkattributes As RunState = DoOffice365LinkAttributeChecks(Selection, SourceName, TargetName, bCancel)
        If bCancel Then
            Return linkattributes
        End If


        ' If this is an O365 mailbox, hide it from the GAL now
        ' do the deed
        DoOffice365HideFromAddressbook(Selection)

        Dim SourceMailStore As ExStoreDB = Nothing

        ' After an intra-org GUID flip the two mailbox stores swap roles. The source store is
        ' then resolved through the target check, and the target store through the source
        ' check at 434.
        If _MigrationPackage.MigrationType.IntraOrgMigration AndAlso IntraOrgMailboxGUIDsFlipped Then
            tState = DoMigration_CheckTargetMailstore(Selection, SourceMailStore, bCancel)
        Else
            tState = DoMigration_CheckSourceMailstore(Selection, SourceMailStore, bCancel)
        End If
        If bCancel Then
            Return tState
        End If

        ' For Office 365 targets TargetDataBase stays Nothing. It is still passed to the data
        ' move, but the PUF step at 684 does not use it.
        If Not MigrationPackage.IsOffice365BasedTarget Then
            If _MigrationPackage.MigrationType.IntraOrgMigration AndAlso IntraOrgMailboxGUIDsFlipped Then
                tState = DoMigration_CheckSourceMailstore(Selection, TargetDataBase, bCancel)
            Else
                tState = DoMigration_CheckTargetMailstore(Selection, TargetDataBase, bCancel)
            End If
            If bCancel Then
                Return tState
            End If
        End If

        ' Do the check on the exchange services here.... (RPCClient, PushTrigger)
        If HelperClass.ObtainAppSetting("DontMonitorCASorIIS", HelperClass.AppSettingType.Control, "Control", False, "") = False Then
            ' Service monitoring runs unless the DontMonitorCASorIIS setting is True. Its
            ' default is False.
            tState = DoExchangeServiceMonitoring(Selection, bCancel)
            If bCancel Then
                Return tState
            End If
        End If


        ' Addresses are created by default. A run that already recorded
        ' EmailAddressMigrationDone in the .dat file skips creating them on restart.
        Dim bCreateNewEmailAddresses As Boolean = True
        Using newprops As New FileProps(Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
            newprops.GetDatafromFile(False)
            If newprops.HasProp("EmailAddressMigrationDone") _
                AndAlso newprops.GetProp("EmailAddressMigrationDone") = True Then
                bCreateNewEmailAddresses = False
            End If
        End Using

        ' Disable notes recipient policy.  This needs to be done prior to the creation of the new email addresses
        ' because the act of adding a new email address to a mailbox will trigger the application of the notes recipient policy,
        ' re-creating the email address.
        tState = DoNewObjectandEmailAddresses(Selection, bCreateNewEmailAddresses, bCancel)
        If bCancel Then
            Return tState
        End If

        DoMapiMailboxNewWaitTest(Selection)

        ' Do MAPI
        tState = DoMigration_DoMAPI(Selection, sMbx, tMbx, SourceMailStore, TargetDataBase, bCancel)
        If bCancel Then
            Return tState
        End If

        ' After the data move the target link attribute holds SourceName, not the value held
        ' before the marker. This runs before the Mapi return below, so Mapi-only runs restore
        ' it too.
        If SourceAndTargetAreLinkedByCA = True Then
            Try
                CommonClasses.LDAP.Common.SetProp(Selection.TargetRecipient.CurrentDirectoryObject, GlobalLinkAttribute, SourceName, True)
                StatusEvent(Selection, "Target object's link attribute has been restored based on detection of a link between the source and target AD objects.", True, 10102, Nothing)
            Catch ex As Exception
                ErrorEvent(Selection, "Failed to restore the link attribute on the target object.  You should run the connection agreement in 'merge' mode in order to restore the link.", ex, True)
            End Try
        End If


        ' Mapi and Backfill stop here. Cutover work and the PostMailboxEnd script run only on
        ' the remaining path.
        If Selection.MigratedState.CurrentState = MigrationState.Mapi Then
            DoMigration = RunState.OK
            Return DoMigration

        ElseIf Selection.MigratedState.CurrentState = MigrationState.Backfill Then

            ' No need to set MBX access since it cannot be restored until after cutover anyway.  It will be done post cutover in ImportMailbox.
            ' If this is a pre-07 source, just set the state to post cut over and allow the admin to set it in active directory.

            Using newprops As New FileProps(Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
                newprops.GetDatafromFile(False)
                ' StageTwoCompleted marks a finished backfill in the same .dat file used for
                ' the other run-state keys.
                newprops.SetProp("StageTwoCompleted", True)
                newprops.WriteDataToFIle()
            End Using

            DoMigration = RunState.OK
            Return DoMigration

        Else
            ' This early return also skips PostMailboxEnd and the final restore at 900. The
            ' link attribute was already set to SourceName at 479.
            If MigrationPackage.UISettings.UICOExistenceSettings.IsCoexistence _
                AndAlso Not MigrationPackage.UISettings.UICOExistenceSettings.UseLegacyContactModeForCoexistance _
                    AndAlso bSpecialBackup = True Then

                ' Coexistence is long over.  The contact in the target is carrying the source state of affairs,
                ' so there is nothing to do.  Just leave as is and get out before the migrated object has a chance to be de-linked.
                Return RunState.OK

            End If

            ' If target is O365 no need to set X400, the target would have had to be provisioned (except for multites O365 mode, but that does have a Ex1203 basd Hybrid)
            ' Unlike ex2007 (Ellerix8) where X400 is set in ship, the source X400 needs to be cleared before setting the target X400 as the target domain might be overlaping the source
            ' even if a fake domain is used (and always *on prem) fake X400 domains have to be coordinated between the two orgs
            If Text.RegularExpressions.Regex.IsMatch(_MigrationPackage.MigrationType.TargetExchangeVersion.ToString, "201[369]$") Then
                ' Use a new ServerID for the 2013 database server ID. No connection led way
                ' get the server ID based on the Mailbox GUID and the default Accepted Domain name
                ' First get the accepted domain name
                Selection.TargetRecipient.MailboxGuid = New Guid(CommonClasses.LDAP.Common.GetBinaryProp(Selection.TargetRecipient.CurrentDirectoryObject, "msExchMailboxGuid", True)).ToString
                ' The regex keeps the DN tail that starts at the RDN just before "cn=Microsoft
                ' Exchange". [^=]+ cannot cross an "=", so the match cannot begin at an
                ' earlier RDN. For a store DN "CN=DB1,CN=Databases,CN=Org,CN=Microsoft
                ' Exchange,CN=Services,CN=Configuration,DC=corp,DC=local" the container
                ' becomes "cn=Accepted Domains,cn=Transport Settings,CN=Org,CN=Microsoft
                ' Exchange,CN=Services,CN=Configuration,DC=corp,DC=local". The match is
                ' case-insensitive.
                Dim acceptedDomainsPath As String = "cn=Accepted Domains,cn=Transport Settings" & Regex.Match(Selection.TargetRecipient.TargetMailStoreDN, ",cn=[^=]+,cn=Microsoft Exchange,cn=.+", RegexOptions.IgnoreCase).Value

                Try
                    Using acceptedDomainsContainer As DirectoryEntry = CommonClasses.LDAP.Common.CloneDirEntry(Selection.TargetRecipient.CurrentDirectoryObject, acceptedDomainsPath, "")
                        Dim acceptedDomainName As String = ""

                        ' acceptedDomainName always holds the name of the last domain read. The loop stops at
                        ' the first domain whose flags have bit 4 set; flags 6 stops (6 And 4
                        ' = 4), flags 1 goes on. If no domain has bit 4, the name of the last
                        ' child is kept anyway. So acceptedDomainName is empty only when there are no children
                        ' or the last name read was empty.
                        For Each de As DirectoryEntry In acceptedDomainsContainer.Children
                            acceptedDomainName = CommonClasses.LDAP.Common.GetStringProp(de, "msExchAcceptedDomainName", vbCr)
                            ' 2013 CAS requires 4 flag skip non authoritive domains 
                            If (CommonClasses.LDAP.Common.GetInt32Prop(de, "msExchAcceptedDomainFlags") And 4) = 4 Then
                                Exit For
                            End If

                        Next
                        If String.IsNullOrEmpty(acceptedDomainName) Then
                            ' Unable to get the Accepted Domain Name. Fail and roll back the company. This is a show stopper for Ex2013 or Ex2016 if not O365
                            ErrorEvent(Selection, "Unable to find an Accepted Domain Name.  Please ensure there is at least one Accepted Domain Name configured in Exchange 2013", Nothing, True)
                            ' Unlike the stage cancels earlier, a missing accepted domain
                            ' rolls the mailbox back instead of returning a retry state.
                            Return RunState.Failed_RollBack
                        Else
                            ' The server ID is the mailbox GUID text, then "@", then the
                            ' chosen accepted domain name, for example "<guid>@corp.local".
                            Selection.TargetRecipient.Ex2013ServerID = Selection.TargetRecipient.MailboxGuid & "@" & acceptedDomainName
                        End If
                    End Using
                Catch ex As Exception
                    ErrorEvent(Selection, "Error when attempting to get the Accepted Domain Name from Active Directory", ex, True)
                    Return RunState.Failed_RollBack
                End Try

            End If

            'If O365 target no need to set X400, the target would have had to be provisioned
            ' Unlike ex2007 (Ellerix8) where X400 is set in ship, the source X400 needs to be cleared before setting the target X400 as the target domain might be overlaping the source
            ' even if a fake domain is used (and always *on prem) fake X400 domains have to be coordinated between the two orgs
            DoExchangePropsMigration(Selection)

            ' TargetRightsMig comes back by reference and may still be Nothing, which the
            ' check at 573 allows for.
            DoGetMailboxRightsForMigration(Selection, TargetRightsMig)

            ' Need to assingn the external in time for postcutover to run !!! after creation
            If Not MigrationPackage.IsOffice365BasedTarget AndAlso Not _MigrationPackage.MigrationType.TargetExchangeVersion = ExchangeVersion.Exchange5_5 AndAlso Not _MigrationPackage.MigrationType.TargetExchangeVersion = ExchangeVersion.Exchange2003 AndAlso Not _MigrationPackage.MigrationType.TargetExchangeVersion = ExchangeVersion.Exchange2013 Then
                ' This runs only for on-premises targets other than 5.5, 2003 and 2013. A
                ' failed association rolls the mailbox back.
                Dim TargetExternal As String = String.Empty
                DoLocateAssocExternalFromSource(TargetRightsMig, TargetExternal, True)
                Dim externalAssociated As Boolean = DoAssocExternal(Selection, TargetExternal)
                If Not externalAssociated Then
                    Return RunState.Failed_RollBack
                End If

            End If

            ' Restore mailbox rights on the target if any exist
            If Not (TargetRightsMig Is Nothing) AndAlso _MigrationPackage.UISettings.UIMigrationOptions.MigrateMailboxAccessRights Then
                DoRestoreOtherMailboxRigthsOnTarget(Selection, TargetRightsMig)
            End If

            ' Restore Send As Rights on the target object if any exist
            If _MigrationPackage.UISettings.UIMigrationOptions.MigrateSendAsPermissions Then DoMigrationSendAsPermissions(Selection)

            ' restore the extensions attributes on the target
            If Not MigrationPackage.IsOffice365BasedTarget Then DoRestoreExistingExtensionAttributes(Selection, GlobalLinkAttribute)
            ' if the source mailbox is hidden from the gal, hide the target mailbox too.
            DoHideFromAddressBook(Selection)

            ' Handle target mailbox and coexistence contact creation, if necessary.  coexistence contact creation is handled at 100% MBX copy.
            Dim coexistResult As RunState = DoCoexistCreate(Selection)
            ' Any state other than OK from coexistence creation is returned unchanged, so
            ' callers see the exact reason.
            If coexistResult <> RunState.OK Then
                Return coexistResult
            End If

            If _MigrationPackage.UISettings.UICOExistenceSettings.IsCoexistence AndAlso Not Selection.TargetRecipient.CurrentCoexistanceObject Is Nothing Then
                ' Log the properties that were read in as part of coexistnace processing this allows matching the source and target coexistance objects
                Try
                    StatusEvent(Selection, "Source co-existence objects AD properties after creation are as follows..." & vbCrLf & vbCrLf & DirPropsToEventString(Selection.TargetRecipient.CurrentCoexistanceObject) & vbCrLf & vbCrLf, True, 6, Nothing)
                Catch ex As Exception
                    If Not MigrationPackage.UISettings.UICOExistenceSettings.UseLegacyContactModeForCoexistance Then
                        ' This is not benign.  Fail and roll back.
                        Return RunState.Failed_RollBack
                    Else
                        ' Ignore, continue and complete
                    End If
                End Try

            End If

            ' create email adresses.
            ' This is done later than it was in Exchange 3 prior to trying to remediate AD latency issues when PS2003 is not c on the source.
            ' The reason for this is mitigate latency issues involved with setting X400 address
            Dim doemail As RunState = DoEmailAddresses(Selection, bCreateNewEmailAddresses, bCancel)
            If bCancel = True Then
                Return doemail
            End If


            ' Source cleanup runs only cross-org and never in dry-run mode. With
            ' DoNotModifySourceMailboxes set, it still runs when coexistence is on. A result
            ' other than OK becomes Failed_RollBack.
            If _MigrationPackage.MigrationType.IntraOrgMigration = False Then
                If HelperClass.ObtainAppSetting("DoNotModifySourceMailboxes", HelperClass.AppSettingType.Control, "Control", False, "") = False Then
                    If _MigrationPackage.IsDryRunMode = False Then
                        Dim cleanupsource As RunState = DoSourceObjectCleanup(Selection)
                        If Not cleanupsource = RunState.OK Then
                            Return RunState.Failed_RollBack
                        End If
                    End If
                Else
                    If Not _MigrationPackage.IsDryRunMode AndAlso _MigrationPackage.UISettings.UICOExistenceSettings.IsCoexistence Then
                        Dim cleanupsource As RunState = DoSourceObjectCleanup(Selection)
                        If Not cleanupsource = RunState.OK Then
                            Return RunState.Failed_RollBack
                        End If
                    End If

                End If
            End If

            ' added Support for global stabilization and hiding target 55 object
            If _MigrationPackage.UISettings.UICOExistenceSettings.HasADC Then
                ' ADC post-processing errors are collected and logged as warnings. They never
                ' fail the mailbox.
                Try
                    DoPostADCMods(Selection)
                Catch ex As Exception
                    _Exceptions.Add(ex)
                    WarningEvent(Selection, ex.ToString, 200)
                End Try
            End If

            ' Intra Org special support .. no need to log settings as nothing changes
            If _MigrationPackage.MigrationType.SourceExchangeVersion = ExchangeVersion.Exchange55 Then

            Else
                ' An Exchange55 source skips the flip, the PUF step and property logging.
                Dim bDoIntraFlip As Boolean = False

                If _MigrationPackage.MigrationType.IntraOrgMigration Then
                    Using iprops As New FileProps(Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
                        iprops.GetDatafromFile(False)

                        ' The flag is re-read from the .dat file, not taken from the field set
                        ' at 52, so only a swap recorded there prevents a second flip. A
                        ' missing key counts as not swapped.
                        If Not iprops.HasProp("IntraOrgGUIDSwaped") Then
                            bDoIntraFlip = True
                        ElseIf iprops.GetProp("IntraOrgGUIDSwaped") = False Then
                            bDoIntraFlip = True
                        End If

                    End Using
                End If

                ' Inhibit if in DryRun Mode
                If _MigrationPackage.IsDryRunMode Then bDoIntraFlip = False

                ' New intra OG flip GUID code added in Ellerix8
                If bDoIntraFlip AndAlso _MigrationPackage.MigrationType.IntraOrgMigration Then
                    ' MsgBox blocks this thread until someone clicks OK. Set this only in an
                    ' interactive session.
                    If HelperClass.ObtainAppSetting("PausePriorToGUIDFlipIntraOrg", HelperClass.AppSettingType.Control, "Control", False, "") = True Then
                        MsgBox("Migration Paused due to registry setting PausePriorToGUIDFlipIntraOrg being set. Click OK to continue", MsgBoxStyle.OkOnly, "Halted")
                    End If
                    ' In this mode, the target property values migrate to the source and the source properties migrate to a pre-swap set of values.

                    Try
                        ' A failed flip rolls the mailbox back. The next run's 5-minute wait
                        ' depends on the IntraOrgGUIDSwaped and IntraOrgGUIDSwaped_Time keys
                        ' in the .dat file.
                        DoIntraOrgMailboxGUIDFlip(Selection)
                    Catch ex As Exception
                        ErrorEvent(Selection, "Error during IntraOrg GUID flip operation." & ex.Message, ex, True)
                        Return RunState.Failed_RollBack

                    End Try
                End If

                If Not MigrationPackage.IsOffice365BasedTarget Then
                    ' The PUF is built from the target object's legacyExchangeDN and the store
                    ' found at 436.
                    DoPufFile(Selection, TargetDataBase, CType(GetProp(Selection.TargetRecipient.CurrentDirectoryObject, "legacyexchangeDN", True), String))
                Else
                    DoPufFileO365(Selection)
                End If


                ' Logging is skipped only when SkipPropLogging is True. Logging failures are
                ' swallowed so they cannot fail a completed mailbox.
                If HelperClass.ObtainAppSetting("SkipPropLogging", HelperClass.AppSettingType.Control, "Control", False, "") = False Then
                    Try
                        StatusEvent(Selection, "Source Account properties after migration are as follows..." & vbCrLf & DirPropsToEventString(Selection.SourceRecipient.CurrentDirectoryObject) & vbCrLf, True, 4, Nothing)
                    Catch
                    End Try
                    If Not MigrationPackage.IsOffice365BasedTarget Then
                        Try
                            StatusEvent(Selection, "Target Account properties after migration are as follows..." & vbCrLf & DirPropsToEventString(Selection.TargetRecipient.CurrentDirectoryObject) & vbCrLf, True, 5, Nothing)
                        Catch
                        End Try
                    Else
                        Dim targetO365Mailbox As Ellerix.MSOL.Office365Mailbox = Selection.TargetRecipient.AdditionalProperties("MsolUserMailboxData")
                        Dim mailboxType As Type = GetType(Ellerix.MSOL.Office365Mailbox)
                        Try
                            Dim o365fields() As FieldInfo = mailboxType.GetFields(BindingFlags.Instance Or BindingFlags.Public)

                            Dim sb As New Text.StringBuilder

                            For i As Integer = 0 To o365fields.Length - 1
                                ' EmailAddresses is a collection, so it is joined with commas.
                                ' Formatting it directly would print only its type name.
                                If o365fields(i).Name = "EmailAddresses" Then
                                    sb.AppendLine(String.Format("The value of the field {0} is: {1}", o365fields(i).Name, String.Join(",", CType(o365fields(i).GetValue(targetO365Mailbox).ToArray, Object()))))
                                Else
                                    sb.AppendLine(String.Format("The value of the field {0} is: {1}", o365fields(i).Name, o365fields(i).GetValue(targetO365Mailbox)))
                                End If
                            Next

                            StatusEvent(Selection, "Target Account properties after migration are as follows..." & vbCrLf & sb.ToString, True, 5, Nothing)

                        Catch ex As Exception

                        End Try

                    End If
                End If

            End If
        End If


        ' PostMailboxEnd Script
        If Not ScriptEngine Is Nothing Then
            ' This is reached only through the cutover branch or when the mailbox was never in
            ' Mapi or Backfill. The Mapi, Backfill and coexistence-backup returns all exit
            ' before it.
            Dim postMailboxScript = ScriptEngine.Script("PostMailboxEnd")
            If postMailboxScript?.EventEnabled Then
                With postMailboxScript
                    StatusEvent(Selection, .EventName & ": Executing configured script...", True, 34455, Nothing)

                    For Each var As PowershellScriptExcecutor.ScriptVariable In .AppVariables.Where(Function(v) _
                          v.Name.ToLower = "srcmbxinfo" _
                                             OrElse v.Name.ToLower = "dstmbxinfo" _
                                             OrElse v.Name.ToLower = "srcuserprops" _
                                             OrElse v.Name.ToLower = "dstuserprops" _
                                              OrElse v.Name.ToLower = "srcdirentry" _
                                                     OrElse v.Name.ToLower = "dstdirentry" _
                                                     OrElse v.Name.ToLower = "o365exo" _
                                              OrElse v.Name.ToLower = "o365mso" _
                                              OrElse v.Name.ToLower = "mbxstate" _
                                              OrElse v.Name.ToLower = "isdryrun" _
                                        )

                        Select Case var.Name.ToLower

                            Case "srcmbxinfo"
                                'Map "srcmbxinfo" to a hash table. The hashtable is to preserve the name value pairs used in prior releases. New script code will take advantage of the "underlying" types.
                                Dim h As New Hashtable(StringComparer.OrdinalIgnoreCase)

                                If MigrationPackage.MigrationType.SourceExchangeVersion = ExchangeVersion.Exchange2016 Then
                                    If Not Selection.SourceRecipient.SourceMSOLUser Is Nothing Then
                                        Dim o365User As Ellerix.MSOL.MsolUser = Selection.SourceRecipient.SourceMSOLUser
                                        h("DisplayName") = o365User.DisplayName
                                        h("ObjectID") = o365User.ID
                                        h("UserPrincipalName") = o365User.UserPrincipalName
                                        h("ProxyAddresses") = String.Join("; ", o365User.ProxyAddresses.ToArray)
                                    End If
                                Else
                                    h("DisplayName") = Selection.SourceRecipient.DisplayName
                                    h("DistinguishedName") = CommonClasses.LDAP.Common.GetStringProp(Selection.SourceRecipient.CurrentDirectoryObject, "distinguishedName", vbCr)
                                    h("MailNickName") = CommonClasses.LDAP.Common.GetStringProp(Selection.SourceRecipient.CurrentDirectoryObject, "mailNickName", vbCr)
                                    h("legacyExchangeDN") = CommonClasses.LDAP.Common.GetStringProp(Selection.SourceRecipient.CurrentDirectoryObject, "legacyExchangeDN", vbCr)
                                    h("mail") = CommonClasses.LDAP.Common.GetStringProp(Selection.SourceRecipient.CurrentDirectoryObject, "mail", vbCr)
                                End If


                                var.Value = h
                            Case "dstmbxinfo"
                                Dim h As New Hashtable(StringComparer.OrdinalIgnoreCase)
                                If MigrationPackage.MigrationType.TargetExchangeVersion = ExchangeVersion.Office365 Then
                                    If Selection.TargetRecipient.AdditionalProperties.ContainsKey("MsolUserData") Then
                                        Dim o365User As Ellerix.MSOL.MsolUser = Selection.TargetRecipient.AdditionalProperties("MsolUserData")
                                        h("DisplayName") = o365User.DisplayName
                                        h("ObjectID") = o365User.ID
                                        h("UserPrincipalName") = o365User.UserPrincipalName
                                        h("ProxyAddresses") = String.Join("; ", o365User.ProxyAddresses.ToArray)
                                    End If
                                Else
                                    h("DisplayName") = Selection.TargetRecipient.TargetDisplayName
                                    h("DistinguishedName") = CommonClasses.LDAP.Common.GetStringProp(Selection.TargetRecipient.CurrentDirectoryObject, "distinguishedName", vbCr)
                                    h("MailNickName") = CommonClasses.LDAP.Common.GetStringProp(Selection.TargetRecipient.CurrentDirectoryObject, "mailNickName", vbCr)
                                    h("legacyExchangeDN") = CommonClasses.LDAP.Common.GetStringProp(Selection.TargetRecipient.CurrentDirectoryObject, "legacyExchangeDN", vbCr)
                                    h("ProxyAddresses") = CommonClasses.LDAP.Common.GetStringProp(Selection.TargetRecipient.CurrentDirectoryObject, "proxyAddresses", "; ")
                                    h("ObjectGuid") = New Guid(CommonClasses.LDAP.Common.GetBinaryProp(Selection.TargetRecipient.CurrentDirectoryObject, "objectGuid", True))
                                    h("mail") = CommonClasses.LDAP.Common.GetStringProp(Selection.TargetRecipient.CurrentDirectoryObject, "mail", vbCr)
                                End If
                                var.Value = h
                            Case "srcuserprops"

                                Dim h As New Hashtable(StringComparer.OrdinalIgnoreCase)

                                If Selection.SourceRecipient.IsSourceOffice365based Then
                                    Dim o365fields() As FieldInfo = Selection.SourceRecipient.SourceMSOLUser.GetType.GetFields(BindingFlags.Instance Or BindingFlags.Public)
                                    For Each o365Field As FieldInfo In o365fields

                                        Dim fieldValue As Object = o365Field.GetValue(Selection.SourceRecipient.SourceMSOLUser)
                                        h(o365Field.Name) = fieldValue
                                    Next

                                Else
                                    Dim propertyEnumerator As IDictionaryEnumerator = Selection.SourceRecipient.CurrentDirectoryObject.Properties.GetEnumerator

                                    Dim pval As PropertyValueCollection
                                    While propertyEnumerator.MoveNext
                                        pval = CType(propertyEnumerator.Current, PropertyValueCollection)

                                        ' only copy values that are native AD types
                                        If TypeOf pval.Value Is String _
                                            OrElse TypeOf pval.Value Is Int32 _
                                                OrElse TypeOf pval.Value Is Byte() _
                                                    OrElse TypeOf pval.Value Is Date _
                                                        OrElse TypeOf pval.Value Is Int64 _
                                                            OrElse TypeOf pval.Value Is Byte _
                                                             Then
                                            h(pval.PropertyName) = pval.Value

                                        End If
                                    End While
                                End If

                                var.Value = h
                            Case "dstuserprops"

                                Dim h As New Hashtable(StringComparer.OrdinalIgnoreCase)

                                ' grab all of the user props when they are either already in office 365, the EXO connector (iOP) has done a first round of import.
                                If Selection.TargetRecipient.IsOffice365Based Then
                                    If Selection.TargetRecipient.AdditionalProperties.ContainsKey("MsolUserData") Then
                                        Dim targetO365User As Ellerix.MSOL.MsolUser = Selection.TargetRecipient.AdditionalProperties("MsolUserData")
                                        Dim o365fields() As FieldInfo = targetO365User.GetType.GetFields(BindingFlags.Instance Or BindingFlags.Public)
                                        For Each o365Field As FieldInfo In o365fields
                                            Dim fieldValue As Object = o365Field.GetValue(targetO365User)
                                            h(o365Field.Name) = fieldValue
                                        Next
                                    End If
                                Else
                                    Dim propertyEnumerator As IDictionaryEnumerator = Selection.TargetRecipient.CurrentDirectoryObject.Properties.GetEnumerator

                                    Dim pval As PropertyValueCollection
                                    While propertyEnumerator.MoveNext
                                        pval = CType(propertyEnumerator.Current, PropertyValueCollection)

                                        ' only copy values that are native AD types
                                        If TypeOf pval.Value Is String _
                                            OrElse TypeOf pval.Value Is Int32 _
                                                OrElse TypeOf pval.Value Is Byte() _
                                                    OrElse TypeOf pval.Value Is Date _
                                                        OrElse TypeOf pval.Value Is Int64 _
                                                            OrElse TypeOf pval.Value Is Byte _
                                                             Then
                                            h(pval.PropertyName) = pval.Value
                                        End If
                                    End While
                                End If

                                var.Value = h
                            Case "srcdirentry"
                                If Selection.SourceRecipient.IsSourceOffice365based Then
                                    ' Not applicable in mult-tenant O365 AD. Leave null
                                Else
                                    var.Value = CommonClasses.LDAP.Common.CloneDirEntry(Selection.SourceRecipient.CurrentDirectoryObject, "", "")
                                End If
                            Case "dstdirentry"
                                If Not Selection.TargetRecipient.IsOffice365Based Then var.Value = CommonClasses.LDAP.Common.CloneDirEntry(Selection.TargetRecipient.CurrentDirectoryObject, "", "")
                            Case "o365exo"
                                If MigrationPackage.MigrationType.TargetExchangeVersion = ExchangeVersion.Office365 Then
                                    var.Value = New EllerixEXOProxyScriptRunner(Ellerix365Proxy.ExchSessionID, Ellerix365Proxy.ProxyClient)
                                End If
                            Case "o365mso"
                                If MigrationPackage.MigrationType.TargetExchangeVersion = ExchangeVersion.Office365 Then
                                    var.Value = New EllerixMSOProxyScriptRunner(Ellerix365Proxy.MsolSessionID, Ellerix365Proxy.ProxyClient)
                                End If
                            Case "mbxstate"
                                If Selection.MigratedState.CurrentState = MigrationState.Backfill Then
                                    var.Value = "Backfill"
                                Else
                                    var.Value = "Cutover"
                                End If
                            Case "isdryrun"
                                var.Value = _MigrationPackage.IsDryRunMode
                        End Select

                    Next

                    ' Script errors here are only warned about. The mailbox has already been
                    ' cut over and the final link restore still runs.
                    Try
                        .Run()
                    Catch ex As Exception
                        WarningEvent("An error occured during script execution.  Script errors here do not prevent completion of the mailbox:" & vbCrLf & ex.ToString, 200)
                    End Try
                End With
            End If
        End If

        ' re-establish the source and target links if they were put in a different state
        If SourceAndTargetAreLinkedByCA = True Then
            ' This restores SourceName again after the post script, matching 479, so the last
            ' written value is SourceName.
            Try
                CommonClasses.LDAP.Common.SetProp(Selection.TargetRecipient.CurrentDirectoryObject, GlobalLinkAttribute, SourceName, True)
                StatusEvent(Selection, "Target object's link attribute has been restored based detection of a link between the source and target AD objects.", True, 10102, Nothing)
            Catch ex As Exception
                ErrorEvent(Selection, "Failed to restore the link attribute on the target object.  You should run the connection agreement in 'merge' mode in order to restore the link.", ex, True)
            End Try
        End If

    End Function

End Class
