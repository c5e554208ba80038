' Moves one mailbox from an on-premises source into Office 365 over several passes, so the object
' is requeued and resumed rather than finished in one call. Each pass first runs shared checks:
' source account, coexistence, backup-mailbox detection and remote PowerShell. With no backup
' mailbox yet, the source mailbox is moved onto a new backup user. Its details go into a .dat file
' beside the migration package, and the pass returns so directory sync can catch up. A later pass
' reads flags from that same .dat file to skip finished steps, then builds and provisions the
' cloud mailbox and runs the MAPI move. It then rewrites source attributes, legacyExchangeDN
' values and forwarding, with optional scripts before mailbox creation (which may cancel) and
' after completion.
#Region " Imports "

Imports System.Text
Imports System.Text.RegularExpressions
Imports System.DirectoryServices
Imports System.Reflection
Imports System.Security.Principal
Imports Ellerix.MSOL
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon.EnumAndConstant
Imports PowershellScriptExcecutor

#End Region

Partial Public Class Migration
    Implements IDisposable

#Region " Private "

    ''' <summary>
    ''' Main workflow for a cross-premises migration to Office 365.
    ''' </summary>
    Private Function DoMigration_CrossPremToO365(ByVal Selection As MigrationSelection, ByRef sMbx As Ellerix.CommonClasses.Exchange.Migration.Mailbox, ByRef tMbx As Ellerix.CommonClasses.Exchange.Migration.Mailbox, Optional ByVal RestartingMapi As Boolean = False) As RunState

        ' shouldReturn and positiveIdentification are shared stop flags. Each step helper is
        ' handed one of them, and after the call a true value makes this workflow return that
        ' step's RunState at once, so one flag is reused across many steps.
        Dim shouldReturn As Boolean
        Dim positiveIdentification As Boolean
        ' Abort holds the RunState of the source-account step and is also handed to the remote
        ' PowerShell step.
        Dim Abort = RunState.OK

        ' RestartFlag starts False and is handed to the MAPI-restart and backfill checks. It then
        ' decides whether source remote PowerShell is skipped and goes to the target and
        ' mailbox-ready tests.
        Dim RestartFlag As Boolean = False

        'determine if this is first run
        Dim IsBackUpMailbox As Boolean = False
        ' srcObjectGuid and tgtObjectGuid start empty and go only to
        ' DoOffice365LinkAttributeChecks further down.
        Dim srcObjectGuid As String = ""
        Dim tgtObjectGuid As String = ""
        ' targetMailStore stays Nothing until DoMigration_DoMAPI is given it. DoPufFile receives
        ' it afterwards on non-Office 365 targets.
        Dim targetMailStore As ExStoreDB = Nothing

        ' rightsMigration is filled by DoGetMailboxRightsForMigration after the MAPI pass. Other
        ' mailbox rights are restored only when it is not Nothing and the UI option is on.
        Dim rightsMigration As Ellerix.Exchange2003.RightsMigration = Nothing

        ' The function name is assigned only here, so a run that reaches the final Return reports
        ' OK. Every other outcome leaves through an explicit Return earlier on.
        DoMigration_CrossPremToO365 = RunState.OK

        DOLogMigrationType(Selection)

        ' Both checks run before any directory work. Whatever they leave in RestartFlag steers the
        ' rest of this pass, for example skipping source remote PowerShell.
        DoCheckMAPIRestart(Selection, RestartFlag)

        DoCheckBackFill(Selection, RestartFlag)

        '0 ======================= General Domain environment queries, settings and tests ================================
        Abort = DoMigration_GetSourceADAccount(Selection, positiveIdentification)
        ' The first true stop flag ends the pass, passing the helper's RunState back unchanged.
        ' The same pattern repeats after every numbered step below.
        If positiveIdentification Then Return Abort

        '1 ==================================Coexistance checks =====================================
        Dim AbortCoex As RunState = DoCoexistanceContactTest(Selection, shouldReturn)
        If shouldReturn Then Return AbortCoex

        '2 ==================================Check for a backup mailbox =====================================
        Dim AbortBackup As RunState = DoCheckForBackupMailbox(Selection, IsBackUpMailbox, shouldReturn)
        If shouldReturn Then Return AbortBackup

        '3 =========================Spin up the remote powershell instance=============

        Dim AbortRemote As RunState = DoSpinUpRemotepowershellInstance(Selection, positiveIdentification, Abort, RestartFlag)
        ' The remote PowerShell spin-up also receives Abort and RestartFlag, so its decision can
        ' depend on the source-account result and on a MAPI-only restart.
        If positiveIdentification Then Return AbortRemote


        '4 ================================Connect to remote powershell ===========================================
        'This shouldn't be running during a MAPI only pass.
        If RestartFlag Then
            ' A MAPI-only restart needs no source remote PowerShell session, so the connection is
            ' skipped and only a status event is logged.
            StatusEvent(Selection, "Skipping source remote powershell for MAPI data only pass...", True, 44557, Nothing)
        Else
            ' The regular expression tests the enum name's ending: a name such as "Ex2013" or
            ' "Ex2016" ends in 201 plus 0, 3, 6 or 9 and matches. Office 365 sources are excluded
            ' explicitly before the match is tried.
            If MigrationPackage.MigrationType.SourceExchangeVersion <> MigrationType.ExchangeVersion.Office365 AndAlso Regex.IsMatch(MigrationPackage.MigrationType.SourceExchangeVersion.ToString(), "201[0369]$") Then
                AbortRemote = DoMigration_SetupRemoteSourcePowerShell(Selection, positiveIdentification)
                If positiveIdentification Then Return AbortRemote
            End If
        End If


        '6 ============================Connect to target O365 or Mail platform ===========================================
        Dim stepResult As RunState = DoOffice365MSOLUserTest_Target(Selection, RestartFlag, positiveIdentification, False)
        If positiveIdentification Then
            Return stepResult

        ElseIf Not IsBackUpMailbox Then
            ' Linked-mailbox detection happens before anything is changed. A source whose
            ' msExchRecipientTypeDetails reads 2 (called a linked mailbox in the error text) must
            ' also carry msExchMasterAccountSid, or the run fails with no directory edits made.
            Dim isLinkedMailbox As Boolean = False

            If Ellerix.CommonClasses.LDAP.Common.PropExists(Selection.SourceRecipient.CurrentDirectoryObject, "msExchRecipientTypeDetails") AndAlso
                    Ellerix.CommonClasses.LDAP.Common.GetProp(Selection.SourceRecipient.CurrentDirectoryObject, "msExchRecipientTypeDetails", False) = 2 Then
                If Ellerix.CommonClasses.LDAP.Common.PropExists(Selection.SourceRecipient.CurrentDirectoryObject, "msExchMasterAccountSid") Then
                    isLinkedMailbox = True
                    StatusEvent(Selection, String.Format("The source user {0} has been detected as a Linked Mailbox", CType(Selection.SourceRecipient, Ellerix.TORRADORCommon.DomainObjects.Recipient).DN), True, 200, Nothing)
                Else
                    ErrorEvent(Selection, String.Format("The source user {0} has the property 'msExchRecipientTypeDetails' set as a linked mailbox (2), however, the source user is missing the property 'msExchMasterAccountSid' and is in an invalid state. Please correct the objects state and try again.", CType(Selection.SourceRecipient, Ellerix.TORRADORCommon.DomainObjects.Recipient).DN), Nothing, True)
                    Return RunState.Failed
                End If
            End If

            ' rotatedBy365Guid becomes the backup user's unique address. It is written to the .dat
            ' file as BackupUserTargetAddress and handed to both the backup-user creation and the
            ' source modifications.
            Dim rotatedBy365Guid As String = String.Empty

            Try

                ' The source mailbox state is logged here, before the primary mailbox is moved to a backup user.
                DoMigration_LogSourceStatePriorToMigration(Selection)

                StatusEvent(Selection, "Moving primary mailbox to a backup user for further processing.", True, 3543, Nothing)
                ' Built from a fresh GUID, "@", and the second ParsedSMTP element (index 1). If
                ' that element is example.com, the result looks like 3f2a…-…@example.com, and each
                ' pass that reaches here makes a different value.
                rotatedBy365Guid = String.Concat(Guid.NewGuid.ToString, "@", CType(Selection.SourceRecipient, Ellerix.TORRADORCommon.DomainObjects.Recipient).ParsedSMTP(1))
                ' The raw msExchMasterAccountSID bytes are read before DoResetExchangeProps clears
                ' the source, because after the reset they are needed to keep the linked account
                ' identity on the backup user.
                Dim LinkedAccountId() As Byte = Ellerix.CommonClasses.LDAP.Common.GetBinaryProp(Selection.SourceRecipient.CurrentDirectoryObject, "msExchMasterAccountSID", True)

                ' The backup user must exist before the linked account identity is copied onto it,
                ' because PreserveLinkedAccountIdentity writes to
                ' TargetRecipient.CurrentCoexistanceObject.
                DoCreateBackupMailboxUser(Selection, True, rotatedBy365Guid)

                ' Only a non-empty SID triggers the copy. If AssociatedExternalAccountDomainInfo
                ' is configured, the copy is tried while impersonating that domain's controller
                ' account.
                If LinkedAccountId.Length <> 0 Then
                    Try
                        If Not _MigrationPackage.UISettings.UIMigrationOptions.AssociatedExternalAccountDomainInfo Is Nothing Then
                            With _MigrationPackage.UISettings.UIMigrationOptions.AssociatedExternalAccountDomainInfo
                                Try
                                    ' If creating the impersonation or the copy inside it throws,
                                    ' the inner Catch repeats the copy under the current identity.
                                    ' A failure there reaches the outer Catch, which only logs a
                                    ' status event and lets the rotation continue.
                                    Using impersonator As New ImpersonatedUser(.DomainController.UserName, .DomainController.Domain, .DomainController.Password)
                                        PreserveLinkedAccountIdentity(Selection, Selection.TargetRecipient.CurrentCoexistanceObject, LinkedAccountId)
                                    End Using

                                Catch ex As Exception
                                    ' WE may already have access or otherwise be running as administrative privilege.
                                    PreserveLinkedAccountIdentity(Selection, Selection.TargetRecipient.CurrentCoexistanceObject, LinkedAccountId)
                                End Try
                            End With

                        Else
                            PreserveLinkedAccountIdentity(Selection, Selection.TargetRecipient.CurrentCoexistanceObject, LinkedAccountId)
                        End If

                    Catch ex As Exception
                        StatusEvent(Selection, $"Unable to convert the msExchMasterAccountSID value from the source mailbox to a SecurityIdentifier object.  There's something wrong with the data. Exception info: {ex.Message}", True, 23335, Nothing)
                    End Try

                End If

                ' The source's Exchange properties must be reset before the source can be changed
                ' for the backup mailbox. A False result aborts with Failed_RollBack, and the .dat
                ' file is not yet updated.
                If DoResetExchangeProps(Selection, Migration.FocusObject.Source, True) Then
                    DoSourceModsWithBackUpMailBox(Selection, True, rotatedBy365Guid)
                Else
                    Return RunState.Failed_RollBack
                End If

                ' The .dat file beside the package holds the state that later passes read: the
                ' backup address, the backup user's GUID (BRUGUID), and copies of the source's
                ' legacyExchangeDN, info, mailNickname, proxies and hide flag. Both
                ' O365LicenseAssignmentDone and CUTOVERCOMPLETE start False.
                Using myFile As New Ellerix.TORRADORCommon.FileProps(IO.Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
                    myFile.GetDatafromFile(False)
                    myFile.SetProp("BackupUserTargetAddress", rotatedBy365Guid)
                    myFile.SetProp("UsingNewBackupUserForCoexistence", True)
                    myFile.SetProp("BackupUserGUIDSwappedDateTime", Date.Now)
                    ' BRUGUID is the only link later passes have to the backup user.
                    ' LocateUserFromGuid uses it to rebuild CurrentCoexistanceObject whenever that
                    ' is not yet known.
                    myFile.SetProp("BRUGUID", Selection.TargetRecipient.CurrentCoexistanceObject.Guid.ToString)

                    myFile.SetProp("BRULEGDN", Ellerix.TORRADORCommon.EllerixADHelperClass.GetStringProp(Selection.SourceRecipient.CurrentDirectoryObject, "LegacyExchangeDN", vbCr))
                    myFile.SetProp("BRUInfo", Ellerix.TORRADORCommon.EllerixADHelperClass.GetStringProp(Selection.SourceRecipient.CurrentDirectoryObject, "info", vbCr))
                    myFile.SetProp("BRUmailNickname", Ellerix.TORRADORCommon.EllerixADHelperClass.GetStringProp(Selection.SourceRecipient.CurrentDirectoryObject, "mailNickname", vbCr))
                    ' Multi-valued proxy addresses are joined with a carriage return (vbCr), the
                    ' same separator the single-value reads above pass to GetStringProp.
                    myFile.SetProp("BRUProxys", String.Join(vbCr, GetProxyAddressesFromDirEntry(Selection.SourceRecipient.CurrentDirectoryObject, False)))
                    myFile.SetProp("BRUHideFromAB", GetBooleanProp(Selection.SourceRecipient.CurrentDirectoryObject, "msExchHideFromAddressLists"))
                    myFile.SetProp("O365LicenseAssignmentDone", False)
                    myFile.SetProp("CUTOVERCOMPLETE", False)
                    myFile.WriteDataToFIle()
                End Using

                ' A linked backup mailbox must belong to a disabled account. If disabling fails, a
                ' warning is raised and the rotation continues.
                If isLinkedMailbox Then
                    If Not _Ex2003Helper.DisableUserAccount(Selection.TargetRecipient.CurrentCoexistanceObject, False) Then
                        WarningEvent(Selection, "Could not disable the Backup User object in Active Directory. You will need to disable this account manually since the backup User is a linked mailbox and must be associated with a disabled user account.", 200)
                    End If
                End If

                DoMigration_LogSourceBackupMailboxState(Selection)

                StatusEvent(Selection, "Completed moving primary mailbox to a backup user for further processing.", True, 3544, Nothing)

                StatusEvent(Selection, "Coexistence object AD properties after creation are as follows..." & Ellerix.TORRADORCommon.EllerixADHelperClass.DirPropsToEventString(Selection.TargetRecipient.CurrentCoexistanceObject), False, 601, Nothing)

            Catch ex As Exception
                ErrorEvent(Selection, "Error creating backup user object. The error was:" & ex.Message, ex, True)
                Return RunState.Failed_RollBack
            End Try

            ' When the STOPWITHMESSAGEBOX2 control flag is set, a modal message box blocks the
            ' worker thread until it is dismissed.
            If HelperClass.ObtainAppSetting("STOPWITHMESSAGEBOX2", HelperClass.AppSettingType.Flag, "Control", False, "") Then
                MsgBox("Stopped here for you, per the registry")
            End If

            ' Only sources that are neither Office 365 nor Ex2010 get full mailbox access set on
            ' the backup. Both branches write BkuFMAHasBeenSet, so later passes never repeat the
            ' step.
            If Not MigrationPackage.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.Office365 AndAlso Not MigrationPackage.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.Ex2010 Then
                AbortCoex = DoSetFullMailboxAccessPermission(Selection, positiveIdentification, True)

                If positiveIdentification Then Return AbortCoex

                Using myFile As New Ellerix.TORRADORCommon.FileProps(IO.Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
                    myFile.GetDatafromFile(False)
                    myFile.SetProp("BkuFMAHasBeenSet", True)
                    myFile.WriteDataToFIle()
                End Using
            Else
                Using myFile As New Ellerix.TORRADORCommon.FileProps(IO.Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
                    myFile.GetDatafromFile(False)
                    myFile.SetProp("BkuFMAHasBeenSet", True)
                    myFile.WriteDataToFIle()
                End Using
            End If

            ' Returning TargetMailboxNotReady puts the object back in the queue. The next pass
            ' takes the branch below once DoCheckForBackupMailbox reports a backup mailbox.
            StatusEvent(Selection, "Object will be returned to the queue while waiting for AADC replication to occur with Office 365, no user interaction is required", True, 3573, Nothing)

            Return RunState.TargetMailboxNotReady

        Else
            Dim IsTargetExchangeGUIDTestAlreadyDone As Boolean = False
            Dim BKuFMA As Boolean = False

            ' Only the presence of each key is tested, not its value. A key written with any value
            ' counts as done.
            Using myFile As New Ellerix.TORRADORCommon.FileProps(IO.Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
                myFile.GetDatafromFile(False)
                If myFile.HasProp("TargetExchangeGUIDTestAlreadyDone") Then
                    IsTargetExchangeGUIDTestAlreadyDone = True
                End If
                If myFile.HasProp("BkuFMAHasBeenSet") Then
                    BKuFMA = True
                End If
            End Using

            ' This repeats the full-mailbox-access step for runs whose first pass ended before
            ' BkuFMAHasBeenSet was written, using the same version rule as the first pass.
            If BKuFMA = False Then

                If Not MigrationPackage.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.Office365 AndAlso Not MigrationPackage.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.Ex2010 Then
                    AbortCoex = DoSetFullMailboxAccessPermission(Selection, positiveIdentification, True)

                    If positiveIdentification Then Return AbortCoex

                    Using myFile As New Ellerix.TORRADORCommon.FileProps(IO.Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
                        myFile.GetDatafromFile(False)
                        myFile.SetProp("BkuFMAHasBeenSet", True)
                        myFile.WriteDataToFIle()
                    End Using
                Else
                    Using myFile As New Ellerix.TORRADORCommon.FileProps(IO.Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
                        myFile.GetDatafromFile(False)
                        myFile.SetProp("BkuFMAHasBeenSet", True)
                        myFile.WriteDataToFIle()
                    End Using
                End If

            End If

            ' The cloud check runs once per migration. It is recorded only when the step passes,
            ' so a wait leaves the flag unwritten and the check runs again on the next pass.
            If IsTargetExchangeGUIDTestAlreadyDone = False Then
                Dim targetResult As MsolUser = CType(Selection.TargetRecipient.AdditionalProperties("MsolUserData"), MsolUser)
                Try
                    ' ConvertAlias selections skip the cloud inspection entirely and never write
                    ' TargetExchangeGUIDTestAlreadyDone.
                    If Not Selection.MailboxMergeState = MailboxState.ConvertAlias Then
                        StatusEvent(Selection, String.Format("Inspecting cloud object ({0}) current state in Office 365 for AADC replication.", targetResult.ID), True, 200, Nothing)
                        Dim CloudRecipient As List(Of Office365MailUser) = Ellerix365Proxy.GetRecipient(MigrationPackage.TargetOffice365Info.Office365UserName, MigrationPackage.TargetOffice365Info.Office365Password, targetResult.ID)
                        If CloudRecipient.Count <> 0 Then
                            Dim O365muser As Office365MailUser = CloudRecipient.Item(0)
                            ' Three outcomes for the first cloud recipient found. An empty
                            ' ExchangeGuid is taken as no mailbox and the step is marked done. A
                            ' non-empty GUID on a "usermailbox" (compared in lower case)
                            ' continues. Any other recipient type means sync has not finished, and
                            ' the pass returns TargetMailboxNotReady.
                            If Not O365muser.ExchangeGuid = Guid.Empty Then
                                If O365muser.RecipientType.ToLower = "usermailbox" Then
                                    StatusEvent(Selection, "While waiting for the AADC to replicate with Office 365 we detected the target objects recipient type is now of type UserMailbox and the migration can now continue.", True, 4675, Nothing)
                                Else
                                    StatusEvent(Selection, "The AADC has not yet replicated with Office 365. Waiting for replication to occur so the migration can continue. Please make sure the AADC is running, wait for the next synch cycle, or force replication using the powershell command 'Start-ADSyncSyncCycle -PolicyType Delta' from the server where AADC is installed. The objects will be returned to the queue, no user interaction is required at this time.", True, 4674, Nothing)
                                    Return RunState.TargetMailboxNotReady
                                End If
                            End If

                            Using myFile As New Ellerix.TORRADORCommon.FileProps(IO.Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
                                myFile.GetDatafromFile(False)
                                myFile.SetProp("TargetExchangeGUIDTestAlreadyDone", True)
                                myFile.WriteDataToFIle()
                            End Using

                        Else
                            ' When no cloud recipient is found, the migration continues and the
                            ' step is still marked done, so licence provisioning proceeds on the
                            ' next code path.
                            StatusEvent(Selection, "Could not locate a mail-enabled or mailbox-enabled cloud object supporting target Office 365 MSOL User " + targetResult.DisplayName + " with an ObjectID of " + targetResult.ID + ". Moving forward with license provisioning.", True, 3443, Nothing)

                            Using myFile As New Ellerix.TORRADORCommon.FileProps(IO.Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
                                myFile.GetDatafromFile(False)
                                myFile.SetProp("TargetExchangeGUIDTestAlreadyDone", True)
                                myFile.WriteDataToFIle()
                            End Using
                        End If
                    End If


                Catch ex As Exception
                    ' A failed lookup, including a missing MsolUserData entry cast to MsolUser,
                    ' stops this selection with Failed rather than requeueing it.
                    ErrorEvent(Selection, "Error locating the Exchange Mail-enabled user for target Office 365 MSOL User " + targetResult.DisplayName + " with an ObjectID of " + targetResult.ID + ". This prevents to migration from continuing, the error was: " + ex.Message, ex, True)
                    Return RunState.Failed
                End Try
            End If

' A present O365LicenseAssignmentDone of False (as the first pass writes it) jumps straight to
' Step3 and skips the restart test. A True or missing flag runs the restart test, and a pass that
' is not restarting still falls through into Step3.
Step2O365LicenseAssignmentDone:
            'Step 2 -  Check whether the license assignment has been done.
            Using myFile As New Ellerix.TORRADORCommon.FileProps(IO.Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
                myFile.GetDatafromFile(False)
                If myFile.HasProp("O365LicenseAssignmentDone") Then
                    If myFile.GetProp("O365LicenseAssignmentDone") = False Then
                        GoTo Step3O365EverythingIsReadyToMigrate
                    End If
                End If
            End Using


            'This block gets run if the last stage 2 is missing and the user is a new mailbox.
            DoCheckForFailedRestartAndMailboxisNew(Selection, RestartingMapi)

            ' RestartingMapi, state value 2342 or AutoRestart jump past script, mailbox creation
            ' and provisioning straight to locating the backup user and resuming the MAPI move.
            If RestartingMapi OrElse Selection.MigratedState.CurrentState = 2342 OrElse
                    Selection.MigratedState.CurrentState = MigrationState.AutoRestart Then
                StatusEvent(Selection, "Restarting MAPI data move", True, 7378, Nothing)
                GoTo Step2LF_O365LicenseCheckDone
            End If


Step3O365EverythingIsReadyToMigrate:


            ' The source state is logged again on this pass, so each continuing pass records the
            ' source as it stands before mailbox creation.
            DoMigration_LogSourceStatePriorToMigration(Selection)

            ' The PreMailboxStart script runs only when a script engine exists, the script is
            ' defined and its event is enabled. Any missing piece skips it silently.
            If Not ScriptEngine Is Nothing Then

                Dim preMailboxScript = ScriptEngine.Script("PreMailboxStart")

                If Not preMailboxScript Is Nothing Then
                    If preMailboxScript.EventEnabled Then
                        StatusEvent(Selection, $"{preMailboxScript.EventName}: Executing configured script...", True, 34455, Nothing)

                        ' Only variables the script marks Required are filled. Names are compared
                        ' after ToLower, and names not listed below keep whatever value they
                        ' already had.
                        For Each cmdArg As ScriptVariable In preMailboxScript.AppVariables.
                                        Where(Function(a) a.Required)
                            Select Case cmdArg.Name.ToLower
                                Case "srcmbxinfo"
                                    ' Both info tables use OrdinalIgnoreCase, so script code can
                                    ' read "displayname" or "DisplayName". An Office 365 source
                                    ' with no SourceMSOLUser gets an empty table, not Nothing.
                                    Dim hash As New Hashtable(StringComparer.OrdinalIgnoreCase)
                                    If MigrationPackage.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.Office365 Then
                                        If Not CType(Selection.SourceRecipient, Recipient).SourceMSOLUser Is Nothing Then
                                            Dim result As MsolUser = CType(Selection.SourceRecipient, Recipient).SourceMSOLUser
                                            hash("DisplayName") = result.DisplayName
                                            hash("ObjectID") = result.ID
                                            hash("UserPrincipalName") = result.UserPrincipalName
                                            hash("ProxyAddresses") = String.Join("; ", result.ProxyAddresses.ToArray)
                                        End If
                                    Else
                                        hash("DisplayName") = CType(Selection.SourceRecipient, Recipient).DisplayName
                                        hash("DistinguishedName") = Ellerix.CommonClasses.LDAP.Common.GetStringProp(Selection.SourceRecipient.CurrentDirectoryObject, "distinguishedName", vbCr)
                                        hash("MailNickName") = Ellerix.CommonClasses.LDAP.Common.GetStringProp(Selection.SourceRecipient.CurrentDirectoryObject, "mailNickName", vbCr)
                                        hash("legacyExchangeDN") = Ellerix.CommonClasses.LDAP.Common.GetStringProp(Selection.SourceRecipient.CurrentDirectoryObject, "legacyExchangeDN", vbCr)
                                        hash("mail") = Ellerix.CommonClasses.LDAP.Common.GetStringProp(Selection.SourceRecipient.CurrentDirectoryObject, "mail", vbCr)
                                    End If
                                    cmdArg.Value = hash
                                Case "dstmbxinfo"
                                    Dim hash As New Hashtable(StringComparer.OrdinalIgnoreCase)
                                    If MigrationPackage.MigrationType.TargetExchangeVersion = MigrationType.ExchangeVersion.Office365 Then
                                        If Selection.TargetRecipient.AdditionalProperties.ContainsKey("MsolUserData") Then
                                            Dim result As MsolUser = CType(Selection.TargetRecipient.AdditionalProperties("MsolUserData"), MsolUser)
                                            hash("DisplayName") = result.DisplayName
                                            hash("ObjectID") = result.ID
                                            hash("UserPrincipalName") = result.UserPrincipalName
                                            hash("ProxyAddresses") = String.Join("; ", result.ProxyAddresses.ToArray)
                                        End If
                                    Else
                                        hash("DisplayName") = Selection.TargetRecipient.TargetDisplayName
                                        hash("DistinguishedName") = Ellerix.CommonClasses.LDAP.Common.GetStringProp(Selection.TargetRecipient.CurrentDirectoryObject, "distinguishedName", vbCr)
                                        hash("MailNickName") = Ellerix.CommonClasses.LDAP.Common.GetStringProp(Selection.TargetRecipient.CurrentDirectoryObject, "mailNickName", vbCr)
                                        hash("legacyExchangeDN") = Ellerix.CommonClasses.LDAP.Common.GetStringProp(Selection.TargetRecipient.CurrentDirectoryObject, "legacyExchangeDN", vbCr)
                                        hash("ProxyAddresses") = Ellerix.CommonClasses.LDAP.Common.GetStringProp(Selection.TargetRecipient.CurrentDirectoryObject, "proxyAddresses", "; ")
                                        ' The target's objectGuid bytes are turned into a Guid
                                        ' here. Other values in this table are strings, and
                                        ' ProxyAddresses is joined with "; ".
                                        hash("ObjectGuid") = New Guid(Ellerix.CommonClasses.LDAP.Common.GetBinaryProp(Selection.TargetRecipient.CurrentDirectoryObject, "objectGuid", True))
                                        hash("mail") = Ellerix.CommonClasses.LDAP.Common.GetStringProp(Selection.TargetRecipient.CurrentDirectoryObject, "mail", vbCr)
                                    End If
                                    cmdArg.Value = hash
                                Case "srcuserprops"
                                    Dim hash As New Hashtable(StringComparer.OrdinalIgnoreCase)
                                    If CType(Selection.SourceRecipient, Recipient).IsSourceOffice365based Then
                                        ' Reflection collects only public instance fields of the
                                        ' MSOL user object. Values stored in properties are not
                                        ' included in this table.
                                        Dim fields() As FieldInfo = CType(Selection.SourceRecipient, Recipient).SourceMSOLUser.GetType.GetFields(BindingFlags.Public Or BindingFlags.Instance)

                                        For Each f In fields
                                            Dim value = f.GetValue(CType(Selection.SourceRecipient, Recipient).SourceMSOLUser)
                                            hash(f.Name) = value
                                        Next
                                    Else
                                        ' Only single values of simple types are copied. A
                                        ' multi-valued attribute's PropertyValueCollection.Value
                                        ' is an object array, so attributes such as proxyAddresses
                                        ' with several entries are left out of the table.
                                        Dim dePropEnum As IDictionaryEnumerator = Selection.SourceRecipient.CurrentDirectoryObject.Properties.GetEnumerator
                                        While dePropEnum.MoveNext
                                            Dim p As PropertyValueCollection = CType(dePropEnum.Current, PropertyValueCollection)
                                            ' Do not cross the streams.. I mean.. types..
                                            If TypeOf p.Value Is String OrElse TypeOf p.Value Is Int32 OrElse TypeOf p.Value Is Byte() OrElse TypeOf p.Value Is DateTime OrElse TypeOf p.Value Is Int64 OrElse TypeOf p.Value Is Byte Then
                                                hash(p.PropertyName) = p.Value
                                            End If
                                        End While
                                    End If
                                    cmdArg.Value = hash

                                Case "dstuserprops"
                                    Dim hash As New Hashtable(StringComparer.OrdinalIgnoreCase)
                                    If Selection.TargetRecipient.IsOffice365Based Then
                                        If Selection.TargetRecipient.AdditionalProperties.ContainsKey("MsolUserData") Then
                                            Dim result As MsolUser = CType(Selection.TargetRecipient.AdditionalProperties("MsolUserData"), MsolUser)
                                            Dim fields() As FieldInfo = result.GetType.GetFields(BindingFlags.Public Or BindingFlags.Instance)

                                            For Each f In fields
                                                Dim value = f.GetValue(result)
                                                hash(f.Name) = value
                                            Next
                                        End If
                                    Else
                                        Dim dePropEnum As IDictionaryEnumerator = Selection.TargetRecipient.CurrentDirectoryObject.Properties.GetEnumerator
                                        While dePropEnum.MoveNext
                                            Dim p As PropertyValueCollection = CType(dePropEnum.Current, PropertyValueCollection)
                                            ' Do not cross the streams.. I mean.. types..
                                            If TypeOf p.Value Is String OrElse TypeOf p.Value Is Int32 OrElse TypeOf p.Value Is Byte() OrElse TypeOf p.Value Is DateTime OrElse TypeOf p.Value Is Int64 OrElse TypeOf p.Value Is Byte Then
                                                hash(p.PropertyName) = p.Value
                                            End If
                                        End While
                                    End If
                                    cmdArg.Value = hash
                                Case "srcdirentry"
                                    ' Continue For leaves an Office 365 source's directory-entry
                                    ' variable unset. Otherwise the script gets a clone of the
                                    ' directory entry, not the live object used below.
                                    If CType(Selection.SourceRecipient, Recipient).IsSourceOffice365based Then Continue For
                                    cmdArg.Value = Ellerix.CommonClasses.LDAP.Common.CloneDirEntry(Selection.SourceRecipient.CurrentDirectoryObject, "", "")
                                Case "dstdirentry"
                                    If Selection.TargetRecipient.IsOffice365Based Then Continue For
                                    cmdArg.Value = Ellerix.CommonClasses.LDAP.Common.CloneDirEntry(Selection.TargetRecipient.CurrentDirectoryObject, "", "")
                                Case "o365exo"
                                    ' The Exchange Online and MSOnline runners reuse the proxy's
                                    ' existing session IDs and client. For a non-Office 365 target
                                    ' the variable is left unset.
                                    If MigrationPackage.MigrationType.TargetExchangeVersion = MigrationType.ExchangeVersion.Office365 Then cmdArg.Value = New EllerixEXOProxyScriptRunner(Ellerix365Proxy.ExchSessionID, Ellerix365Proxy.ProxyClient)
                                Case "o365mso"
                                    If MigrationPackage.MigrationType.TargetExchangeVersion = MigrationType.ExchangeVersion.Office365 Then cmdArg.Value = New EllerixMSOProxyScriptRunner(Ellerix365Proxy.MsolSessionID, Ellerix365Proxy.ProxyClient)
                                Case "mbxstate"
                                    ' Only MappedMigration is reported to the script as
                                    ' "Backfill". Every other state, restarts included, is
                                    ' reported as "Cutover".
                                    If Selection.MigratedState.CurrentState = MigrationState.MappedMigration Then
                                        cmdArg.Value = "Backfill"
                                    Else
                                        cmdArg.Value = "Cutover"
                                    End If
                                Case "isdryrun"
                                    cmdArg.Value = _MigrationPackage.IsDryRunMode
                            End Select
                        Next

                        Try
                            ' A script exception stops the selection with Failed before any cloud
                            ' mailbox is created.
                            preMailboxScript.Run()

                        Catch ex As Exception
                            ErrorEvent(Selection, $"Error during script execution:{vbCrLf}{ex.Message}", ex, True)
                            Return RunState.Failed
                        End Try

                        ' After the run, non-required variables are scanned for cancelMigration.
                        ' Only an actual Boolean True cancels, so a string such as "true" is
                        ' ignored.
                        For Each cmdArg As ScriptVariable In preMailboxScript.AppVariables.
                                        Where(Function(a) Not a.Required)

                            If cmdArg.Name.Equals("cancelMigration", StringComparison.OrdinalIgnoreCase) AndAlso
                                TypeOf cmdArg.Value Is Boolean AndAlso CBool(cmdArg.Value) = True Then

                                Return RunState.CanceledByScript
                            End If
                        Next
                    End If
                End If
            End If

Step2O365LicenseAssignment:
            'Step 2  - Build the mailbox in Exchange Online.
            Dim AbortMailboxCreate As RunState = DoMigration_DoMailboxCreate(Selection, positiveIdentification)
            If positiveIdentification Then Return AbortMailboxCreate

            Using myFile As New Ellerix.TORRADORCommon.FileProps(IO.Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
                myFile.GetDatafromFile(False)
                myFile.SetProp("O365LicenseAssignmentDone", True)
                myFile.WriteDataToFIle()
            End Using

            ' The provisioning check runs after the flag is written, so a pass stopped here still
            ' goes through mailbox creation again next time, because a True flag without a restart
            ' falls through into Step3.
            Dim AbortProvisioning As RunState = DoMigration_ProvisioningCheck(Selection, positiveIdentification)
            If positiveIdentification Then Return AbortProvisioning

Step2LF_O365LicenseCheckDone:
            'Locate the backup user if it is not yet known.
            If Selection.TargetRecipient.CurrentCoexistanceObject Is Nothing Then
                Try
                    Using myFile As New Ellerix.TORRADORCommon.FileProps(IO.Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
                        myFile.GetDatafromFile(False)
                        If myFile.HasProp("BRUGUID") Then
                            Selection.TargetRecipient.CurrentCoexistanceObject = LocateUserFromGuid(MigrationPackage.SourceEnvironment.DomainController, CStr(myFile.GetProp("BRUGUID")))
                            If Not Selection.TargetRecipient.CurrentCoexistanceObject Is Nothing Then
                                Try
                                    ' Logging the backup user's properties is best effort. An
                                    ' exception there is swallowed so it cannot undo the lookup.
                                    StatusEvent(Selection, "Source backup co-existence object's AD properties are as follows..." & vbCrLf & vbCrLf & TORRADORCommon.EllerixADHelperClass.DirPropsToEventString(Selection.TargetRecipient.CurrentCoexistanceObject) & vbCrLf & vbCrLf, True, 6, Nothing)

                                Catch
                                End Try
                            End If
                        End If
                    End Using

                Catch ex As Exception
                    Selection.TargetRecipient.CurrentCoexistanceObject = Nothing

                End Try
            End If

            Try
                Using myFile As New Ellerix.TORRADORCommon.FileProps(IO.Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
                    myFile.GetDatafromFile(False)
                    If myFile.HasProp("LEGDNSSWAPPED") Then
                        ' LEGDNSSWAPPED is written with Date.UtcNow at the swap further down, so
                        ' both sides of this subtraction must stay in UTC. The sleep is what is left
                        ' of 90 seconds since the swap: a swap 30 seconds ago gives a 60-second
                        ' sleep. At 90 seconds or later nothing waits.
                        If Date.UtcNow.Subtract(myFile.GetProp("LEGDNSSWAPPED")).TotalMinutes < 1.5 Then
                            Dim msc As Double = TimeSpan.FromMinutes(1.5).TotalMilliseconds - Date.UtcNow.Subtract(myFile.GetProp("LEGDNSSWAPPED")).TotalMilliseconds
                            StatusEvent(Selection, "The LegacyExchangeDN of the backup mailbox and original user were recently swapped as part of the migration. Waiting " + msc.ToString + " milliseconds for DC/GC replication before continuing.", True, 3236, Nothing)
                            Threading.Thread.Sleep(CInt(msc))
                        End If
                    End If
                End Using


                ' The source recipient's in-memory LegacyExchangeDN takes the backup user's value,
                ' because the backup now holds the original mailbox. Any failure in this block,
                ' including the wait, returns Failed.
                CType(Selection.SourceRecipient, Recipient).LegacyExchangeDN = CStr(GetProp(Selection.TargetRecipient.CurrentCoexistanceObject, "LegacyExchangeDN", True))

                StatusEvent(Selection, "Source Object's legacyexchangeDN resolved to " + CType(Selection.SourceRecipient, Recipient).LegacyExchangeDN, True, 6721, Nothing)
            Catch ex As Exception
                ErrorEvent(Selection, "Error checking LegDN status between the backup mailbox and original user.", ex, True)
                Return RunState.Failed
            End Try

Step99Mailbox:

            ' Mailbox readiness and link-attribute checks must pass before the backup is hidden
            ' and the mailstore is resolved. Each can end the pass through the shared stop flag.
            Dim AbortMailboxReady As RunState = DoMailboxReadyTests(Selection, RestartFlag, positiveIdentification)
            If positiveIdentification Then Return AbortMailboxReady

            '4. Confirm that origin and target Email address and Legacy DN attributes exist
            Dim AbortLinkValidate As RunState = DoOffice365LinkAttributeChecks(Selection, srcObjectGuid, tgtObjectGuid, positiveIdentification)
            If positiveIdentification Then Return AbortLinkValidate

            DoOffice365HideFromAddressbook(Selection)

            '9. ------------------------ Check if target mailbox is registered on the mailstore ----------------------------------

            Dim destDB As ExStoreDB = Nothing

            ' Intra-org moves whose mailbox GUIDs have been flipped resolve destDB from the target
            ' mailstore. All other runs resolve it from the source mailstore.
            If _MigrationPackage.MigrationType.IntraOrgMigration AndAlso IntraOrgMailboxGUIDsFlipped Then
                stepResult = DoMigration_CheckTargetMailstore(Selection, destDB, positiveIdentification)
            Else
                stepResult = DoMigration_CheckSourceMailstore(Selection, destDB, positiveIdentification)
            End If

            If positiveIdentification Then Return stepResult

            '10 - do address transfer


            Dim boolDoEmail As Boolean = True

            ' A True EmailAddressMigrationDone means addresses and cutover attributes were already
            ' handled. The pass then ends with OK straight after the MAPI move.
            Using myFile As New Ellerix.TORRADORCommon.FileProps(IO.Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
                myFile.GetDatafromFile(False)
                If myFile.HasProp("EmailAddressMigrationDone") Then
                    If myFile.GetProp("EmailAddressMigrationDone") = True Then
                        boolDoEmail = False
                    End If
                End If
            End Using

            DoMapiMailboxNewWaitTest(Selection)

            ' sMbx and tMbx are passed ByRef to the MAPI step together with destDB and
            ' targetMailStore. Any stop result returns before the state checks below.
            stepResult = DoMigration_DoMAPI(Selection, sMbx, tMbx, destDB, targetMailStore, positiveIdentification)
            If positiveIdentification Then
                Return stepResult
            End If

            ' After the MAPI step, state 2342 ends the pass with OK. AutoRestart also records
            ' StageTwoCompleted in the .dat file. Neither case reaches the address and attribute
            ' cutover below.
            If Selection.MigratedState.CurrentState = 2342 Then
                Return RunState.OK
            ElseIf Selection.MigratedState.CurrentState = MigrationState.AutoRestart Then
                Using myFile As New Ellerix.TORRADORCommon.FileProps(IO.Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
                    myFile.GetDatafromFile(False)
                    myFile.SetProp("StageTwoCompleted", True)
                    myFile.WriteDataToFIle()
                End Using
                Return RunState.OK
            End If

            If Not boolDoEmail Then
                Return RunState.OK
            End If

            ' The backup user is loaded again from BRUGUID before rights and SID edits, replacing
            ' any cached object. A lookup error leaves it Nothing.
            Try
                Using myFile As New Ellerix.TORRADORCommon.FileProps(IO.Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
                    myFile.GetDatafromFile(False)
                    If myFile.HasProp("BRUGUID") Then
                        Selection.TargetRecipient.CurrentCoexistanceObject = LocateUserFromGuid(MigrationPackage.SourceEnvironment.DomainController, CStr(myFile.GetProp("BRUGUID")))
                    End If
                End Using

            Catch ex As Exception
                Selection.TargetRecipient.CurrentCoexistanceObject = Nothing

            End Try

            DoOffice365MailFeatures(Selection)

            DoGetMailboxRightsForMigration(Selection, rightsMigration)

            ' Other mailbox rights are restored only when rights were gathered and
            ' MigrateMailboxAccessRights is on. Send-as follows its own UI option, and
            ' send-on-behalf delegates are skipped for intra-org moves.
            If Not rightsMigration Is Nothing AndAlso MigrationPackage.UISettings.UIMigrationOptions.MigrateMailboxAccessRights Then
                DoRestoreOtherMailboxRigthsOnTarget(Selection, rightsMigration)
            End If

            If MigrationPackage.UISettings.UIMigrationOptions.MigrateSendAsPermissions Then
                DoMigrationSendAsPermissions(Selection)
            End If

            If Not MigrationPackage.MigrationType.IntraOrgMigration Then
                DoSOBDelegates(Selection)
            End If

            Try
                Dim srcNtaccount As NTAccount = Nothing
                Dim LocalSID As SecurityIdentifier = _Ex2003Helper.GetSidFromDirectoryEntry(Selection.SourceRecipient.CurrentDirectoryObject, False)

                'Add the original user's SID to the backup mailbox for delegate resolution.
                If Not LocalSID Is Nothing Then
                    StatusEvent(Selection, $"{vbTab}The source mailbox user's SID is: {LocalSID.Value}", True, 23332, Nothing)

                    ' The cache is refreshed before the edit so the added proxy entry goes on top
                    ' of current directory values, not ones loaded earlier in the pass.
                    Selection.TargetRecipient.CurrentCoexistanceObject.RefreshCache()
                    Selection.TargetRecipient.CurrentCoexistanceObject.Properties("proxyAddresses").Add($"NTSID:{LocalSID.Value}")
                    Selection.TargetRecipient.CurrentCoexistanceObject.CommitChanges()

                    Try
                        srcNtaccount = CType(LocalSID.Translate(GetType(NTAccount)), NTAccount)
                        If Not srcNtaccount Is Nothing AndAlso Not srcNtaccount.Equals(String.Empty) Then
                            StatusEvent(Selection, $"The source mailbox's SID resolves to: {srcNtaccount.Value}", True, 23333, Nothing)
                            Selection.TargetRecipient.CurrentCoexistanceObject.Properties("proxyAddresses").Add($"NTUSER:{srcNtaccount.Value.ToLower}")
                            Selection.TargetRecipient.CurrentCoexistanceObject.CommitChanges()
                        Else
                            StatusEvent(Selection, $"{vbTab}The source mailbox's SID could not be resolved to a trustee value (DOMAIN\user).  This can potentially cause issues with folder delegate restoration.", True, 23334, Nothing)
                        End If

                    Catch ex As Exception
                        StatusEvent(Selection, $"{vbTab}The source mailbox's SID could not be resolved to a trustee value (DOMAIN\user).  This can potentially cause issues with folder delegate restoration.", True, 23334, Nothing)

                    End Try
                End If

            Catch ex As Exception
                ' Any failure in the SID block is reported without stopping the run, and the
                ' address step below still runs.
                ErrorEvent(Selection, "Failed to update target object with source NTSID/NTUSER values used for Delegate resolution. ", ex, False)

            End Try

            ' Email addresses are moved before the legacyExchangeDN swap. boolDoEmail is always
            ' True by this point, because a False value returned earlier.
            Dim AbortEmail As RunState = DoEmailAddresses(Selection, boolDoEmail, positiveIdentification)
            If positiveIdentification Then Return AbortEmail

            'Must decouple the legacyexchangeDN from the MSOLUser value on the target.
            Try
                ' The "365LEGDN:" proxy takes the cloud mailbox's LegacyExchangeDN from
                ' MsolUserMailboxData. Any failure here, including a missing entry, is ignored.
                Dim sourceMailbox As Office365Mailbox = CType(Selection.TargetRecipient.AdditionalProperties("MsolUserMailboxData"), Office365Mailbox)
                Selection.TargetRecipient.CurrentCoexistanceObject.Properties("proxyAddresses").Add($"365LEGDN:{sourceMailbox.LegacyExchangeDN}")
                Selection.TargetRecipient.CurrentCoexistanceObject.CommitChanges()
            Catch ex As Exception

            End Try

            Dim sLegDN As String = CStr(GetProp(Selection.TargetRecipient.CurrentCoexistanceObject, "legacyExchangeDN", True))
            ' String.Replace removes every "MIGRATED" in the value, not only the suffix. For
            ' example, "/o=Org/ou=Site/cn=jdoeMIGRATED" becomes "/o=Org/ou=Site/cn=jdoe".
            If sLegDN.EndsWith("MIGRATED") Then
                sLegDN = sLegDN.Replace("MIGRATED", "")
            End If

            Try
                If Not sLegDN = String.Empty Then
                    StatusEvent(Selection, "Adding legacyExchangeDN " + sLegDN + "MIGRATED from backup mailbox to the source user as an x500.", True, 200, Nothing)
                    ' The x500 address always gets "MIGRATED" appended again, so the source keeps
                    ' "x500:/o=Org/ou=Site/cn=jdoeMIGRATED" whether or not the backup value had
                    ' the suffix.
                    Selection.SourceRecipient.CurrentDirectoryObject.Properties("proxyAddresses").Add("x500:" + sLegDN + "MIGRATED")
                    Selection.SourceRecipient.CurrentDirectoryObject.CommitChanges()
                    StatusEvent(Selection, "Completed adding legacyExchangeDN from backup mailbox to the source user as an x500.", True, 200, Nothing)
                End If
            Catch ex As Exception
                ErrorEvent(Selection, "Error setting the legacyExchangeDN from backup mailbox to the source user as an x500. You may need to set this value manually.", ex, True)
            End Try

            Try

                StatusEvent(Selection, "Swapping Legacy Exchange DN's between the backup mailbox and the source user.", True, 200, Nothing)

                ' The swap gives the source the plain value and the backup that value plus
                ' "PSBACKUP". The UTC time written next starts the 90-second replication wait that
                ' later passes apply before reading the backup's value.
                SetProp(Selection.SourceRecipient.CurrentDirectoryObject, "legacyExchangeDN", sLegDN, True)
                SetProp(Selection.TargetRecipient.CurrentCoexistanceObject, "legacyExchangeDN", sLegDN + "PSBACKUP", True)

                Using myFile As New Ellerix.TORRADORCommon.FileProps(IO.Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
                    myFile.GetDatafromFile(False)
                    myFile.SetProp("LEGDNSSWAPPED", Date.UtcNow)
                    myFile.WriteDataToFIle()
                End Using

                StatusEvent(Selection, "Completed swapping Legacy Exchange DN's between the backup mailbox and the source user.", True, 200, Nothing)

            Catch ex As Exception

                ErrorEvent(Selection, "Error swapping the Legacy Exchange DN's between the backup mailbox and the source user. You should apply this change manually to insure proper reply-ability.", ex, True)
                ' A failed swap returns Failed, because reply routing depends on these values. The
                ' failures of the attribute writes that follow are only logged.
                Return RunState.Failed
            End Try

            Try
                StatusEvent(Selection, "Setting source users msExchRecipientDisplayType to " & HelperClass.ObtainAppSetting("o365msExchRecipientDisplayType", HelperClass.AppSettingType.Number, "Control", False, "").ToString, True, 200, Nothing)
                ' Each of the three recipient attributes takes a numeric value from the app
                ' settings (msExchRecipientDisplayType, msExchRecipientTypeDetails,
                ' msExchRemoteRecipientType). Each write has its own Try, so one failure does not
                ' block the others.
                SetProp(Selection.SourceRecipient.CurrentDirectoryObject, "msExchRecipientDisplayType", HelperClass.ObtainAppSetting("o365msExchRecipientDisplayType", HelperClass.AppSettingType.Number, "Control", False, ""), True)
                StatusEvent(Selection, "Completed setting source users msExchRecipientDisplayType to " & HelperClass.ObtainAppSetting("o365msExchRecipientDisplayType", HelperClass.AppSettingType.Number, "Control", False, "").ToString, True, 200, Nothing)

            Catch ex As Exception
                ErrorEvent(Selection, "Error setting source users msExchRecipientDisplayType to " & HelperClass.ObtainAppSetting("o365msExchRecipientDisplayType", HelperClass.AppSettingType.Number, "Control", False, "").ToString & ".. You will need to set this value manually.", ex, True)
            End Try

            Try
                StatusEvent(Selection, "Setting source users msExchRecipientTypeDetails to " & HelperClass.ObtainAppSetting("o365msExchRecipientTypeDetails", HelperClass.AppSettingType.Number, "Control", False, "").ToString, True, 200, Nothing)

                ' The value read from pwdLastSet is used as a large-integer object through late
                ' binding. Its HighPart is set to 0 and its LowPart to the setting, so the stored
                ' 64-bit value equals the configured number when that number fits in 32 bits.
                Dim objValue As Object = GetProp(Selection.SourceRecipient.CurrentDirectoryObject, "pwdLastSet", True)
                objValue.HighPart = 0
                objValue.LowPart = HelperClass.ObtainAppSetting("o365msExchRecipientTypeDetails", HelperClass.AppSettingType.Number, "Control", False, "")

                SetProp(Selection.SourceRecipient.CurrentDirectoryObject, "msExchRecipientTypeDetails", objValue, True)
                StatusEvent(Selection, "Completed setting source users msExchRecipientTypeDetails to " & HelperClass.ObtainAppSetting("o365msExchRecipientTypeDetails", HelperClass.AppSettingType.Number, "Control", False, "").ToString, True, 200, Nothing)

            Catch ex As Exception
                ErrorEvent(Selection, "Error setting source users msExchRecipientTypeDetails to " & HelperClass.ObtainAppSetting("o365msExchRecipientTypeDetails", HelperClass.AppSettingType.Number, "Control", False, "").ToString & ".. You will need to set this value manually.", ex, True)
            End Try

            Try
                StatusEvent(Selection, "Setting source users msExchRemoteRecipientType to " & HelperClass.ObtainAppSetting("o365msExchRemoteRecipientType", HelperClass.AppSettingType.Number, "Control", False, "").ToString, True, 200, Nothing)

                SetProp(Selection.SourceRecipient.CurrentDirectoryObject, "msExchRemoteRecipientType", HelperClass.ObtainAppSetting("o365msExchRemoteRecipientType", HelperClass.AppSettingType.Number, "Control", False, ""), True)
                StatusEvent(Selection, "Completed setting source users msExchRemoteRecipientType to " & HelperClass.ObtainAppSetting("o365msExchRemoteRecipientType", HelperClass.AppSettingType.Number, "Control", False, "").ToString, True, 200, Nothing)

            Catch ex As Exception
                ErrorEvent(Selection, "Error setting source users msExchRemoteRecipientType to " & HelperClass.ObtainAppSetting("o365msExchRemoteRecipientType", HelperClass.AppSettingType.Number, "Control", False, "").ToString & ".. You will need to set this value manually.", ex, True)
            End Try

            Try
                StatusEvent(Selection, "Removing 'ForwardingSMTPAddress' from cloud object pointing back to the source environment, if any.", True, 2323, Nothing)
                Dim mbxUser As MsolUser = CType(Selection.TargetRecipient.AdditionalProperties("MsolUserData"), MsolUser)
                ' SetMailbox receives the MSOL user ID and a one-entry table whose value is the
                ' text "$Null" for ForwardingSMTPAddress. A failure is reported but the run
                ' continues.
                Dim Hash As New Dictionary(Of String, Object)
                Hash.Add("ForwardingSMTPAddress", "$Null")
                Ellerix365Proxy.SetMailbox(MigrationPackage.TargetOffice365Info.Office365UserName, MigrationPackage.TargetOffice365Info.Office365Password, mbxUser.ID, Hash)
                StatusEvent(Selection, "Completed removing 'ForwardingSMTPAddress' from cloud object pointing back to the source environment, if any.", True, 2324, Nothing)

            Catch ex As Exception
                ErrorEvent(Selection, "Could not clear the property 'ForwardingSMTPAddress' on the target Office 365 mailbox. You will need to clear this property manually.", ex, True)
            End Try

            Try

                Dim forwardingDomain As String = String.Empty
                Dim acceptedDomainFilterList As New List(Of String)

                Dim acceptedSMTPDomainList As List(Of MSOLDomain) = Nothing

                ' A configured O365NamespaceToUseForForwardingConfig is used as a regular
                ' expression exactly as given. Otherwise the first verified, email-capable
                ' onmicrosoft.com domain becomes "@name$", for example
                ' "@example.onmicrosoft.com$".
                If HelperClass.ObtainAppSetting("O365NamespaceToUseForForwardingConfig", HelperClass.AppSettingType.Text, "Control", False, "") <> String.Empty Then
                    forwardingDomain = CStr(HelperClass.ObtainAppSetting("O365NamespaceToUseForForwardingConfig", HelperClass.AppSettingType.Text, "Control", False, ""))

                Else
                    'Use the verified onmicrosoft.com domain that supports email.
                    acceptedSMTPDomainList = Ellerix365Proxy.GetMSOLDomains(MigrationPackage.TargetOffice365Info.Office365UserName, MigrationPackage.TargetOffice365Info.Office365Password)
                    For Each acceptedDomain As MSOLDomain In acceptedSMTPDomainList
                        If acceptedDomain.Name.EndsWith("onmicrosoft.com", StringComparison.InvariantCultureIgnoreCase) AndAlso
                            acceptedDomain.Status = MSOLDomain.DomainStatus.Verified AndAlso
                            (acceptedDomain.Capabilities And MSOLDomain.DomainCapability.Email) = MSOLDomain.DomainCapability.Email Then

                            forwardingDomain = "@" + acceptedDomain.Name + "$"
                            Exit For
                        End If
                    Next
                End If

                If Not String.IsNullOrEmpty(forwardingDomain) Then
                    StatusEvent(Selection, $"Attempting to set the forwarding address of source AD user to the target using the RegEx pattern '{forwardingDomain}' namespace.", True, 200, Nothing)
                    Dim mbx As MsolUser = CType(Selection.TargetRecipient.AdditionalProperties("MsolUserData"), MsolUser)

                    ' Every proxy address on the cloud MSOL user is tested against the pattern
                    ' without regard to case. Matches are kept in their original order.
                    For Each SourceAddress As String In mbx.ProxyAddresses
                        If Regex.IsMatch(SourceAddress, forwardingDomain, RegexOptions.IgnoreCase) Then
                            acceptedDomainFilterList.Add(SourceAddress)
                        End If
                    Next

                    If acceptedDomainFilterList.Count = 0 Then
                        WarningEvent(Selection, $"Could not locate an email address to use for forwarding to the Office 365 object using the RegEx pattern '{forwardingDomain}'. You will need to correct this and set the targetAddress of the source AD user manually for mail flow to work.", 200)

                    ElseIf acceptedDomainFilterList.Count = 1 Then
                        StatusEvent(Selection, $"Setting the source AD users targetAddress property to SMTP:{acceptedDomainFilterList(0).Remove(0, 5)}", True, 200, Nothing)
                        Selection.TargetRecipient.AdditionalProperties("O365PUFTargetAddress") = $"SMTP:{acceptedDomainFilterList(0).Remove(0, 5)}"
                        SetProp(Selection.SourceRecipient.CurrentDirectoryObject, "targetAddress", $"SMTP:{acceptedDomainFilterList(0).Remove(0, 5)}", True)
                        Selection.SourceRecipient.CurrentDirectoryObject.Properties("proxyAddresses").Add($"smtp:{acceptedDomainFilterList(0).Remove(0, 5)}")
                        Selection.SourceRecipient.CurrentDirectoryObject.CommitChanges()
                        StatusEvent(Selection, $"Completed setting the source AD users targetAddress property to SMTP:{acceptedDomainFilterList(0).Remove(0, 5)}", True, 200, Nothing)
                    Else
                        ' With several matches the first one is used, exactly as in the
                        ' single-match branch. Only the extra status event differs.
                        StatusEvent(Selection, $"More than one matching proxy was found using the RegEx pattern '{forwardingDomain}'. Selected ‘" + acceptedDomainFilterList(0).Remove(0, 5) + "’ from the available addresses.", True, 3845, Nothing)
                        StatusEvent(Selection, $"Setting the source AD users targetAddress property to SMTP:{acceptedDomainFilterList(0).Remove(0, 5)}", True, 200, Nothing)
                        Selection.TargetRecipient.AdditionalProperties("O365PUFTargetAddress") = $"SMTP:{acceptedDomainFilterList(0).Remove(0, 5)}"
                        SetProp(Selection.SourceRecipient.CurrentDirectoryObject, "targetAddress", $"SMTP:{acceptedDomainFilterList(0).Remove(0, 5)}", True)
                        Selection.SourceRecipient.CurrentDirectoryObject.Properties("proxyAddresses").Add($"smtp:{acceptedDomainFilterList(0).Remove(0, 5)}")
                        Selection.SourceRecipient.CurrentDirectoryObject.CommitChanges()
                        StatusEvent(Selection, $"Completed setting the source AD users targetAddress property to SMTP:{acceptedDomainFilterList(0).Remove(0, 5)}", True, 200, Nothing)

                    End If
                Else
                    WarningEvent(Selection, "Could not locate a suitable proxy address to set for forwarding to the Office 365 object. You will need to set this value yourself manually.", 200)

                End If


            Catch ex As Exception
                ErrorEvent(Selection, $"Error setting the forwarding address of the source AD user to the target. You will need to set this value manually. The error was: {ex.ToString}", ex, True)
            End Try

            ' The backup user's final state is logged best effort. Exceptions are swallowed.
            If Not Selection.TargetRecipient.CurrentCoexistanceObject Is Nothing Then
                Try
                    StatusEvent(Selection, "Source backup co-existence object's AD properties at migration end are as follows..." & vbCrLf & vbCrLf & TORRADORCommon.EllerixADHelperClass.DirPropsToEventString(Selection.TargetRecipient.CurrentCoexistanceObject) & vbCrLf & vbCrLf, True, 86, Nothing)

                Catch
                End Try
            End If

            ' Non-Office 365 targets build the file with the target mailstore and the target's
            ' legacyexchangeDN. Office 365 targets use the Office 365 variant, which takes only
            ' the selection.
            If Not MigrationPackage.IsOffice365BasedTarget Then
                DoPufFile(Selection, targetMailStore, CStr(GetProp(Selection.TargetRecipient.CurrentDirectoryObject, "legacyexchangeDN", True)))

            Else
                DoPufFileO365(Selection)
            End If

            Try
                If Not Selection.TargetRecipient.CurrentCoexistanceObject Is Nothing Then

                    Try
                        StatusEvent(Selection, "Renaming backup user display name for admin UI purposes", True, 200, Nothing)
                        ' "BKU_" is put in front of whatever display name the backup user has at
                        ' this moment, for example "Jane Doe" becomes "BKU_Jane Doe".
                        SetProp(Selection.TargetRecipient.CurrentCoexistanceObject, "displayName", "BKU_" & GetProp(Selection.TargetRecipient.CurrentCoexistanceObject, "displayName", True), True)

                    Catch ex As Exception
                        ErrorEvent(Selection, "Failed to rename backup user display name. You should consider renaming manually to BKU_DISPLAYNAME..", ex, True)
                    End Try

                    StatusEvent(Selection, "Disabling OWA access to the backup mailbox.", True, 236532, Nothing)

                    If Not _Ex2003Helper.SetDisableOWA(Selection.TargetRecipient.CurrentCoexistanceObject, _MigrationPackage.MigrationType.SourceExchangeVersion) Then WarningEvent(Selection, Ellerix.TORRADORCommon.EnumAndConstant.STR_CouldDisableOWAAccessForSourceObjectYouMayNeedTo, 822)

                    StatusEvent(Selection, "Hiding backup mailbox from the GAL.", True, 23352, Nothing)
                    Try
                        ' The backup is hidden twice: showInAddressBook is cleared with errors
                        ' ignored, then msExchHideFromAddressLists is set True. Only the second
                        ' failure is added to _Exceptions and raised as a warning.
                        SetProp(Selection.TargetRecipient.CurrentCoexistanceObject, "showInAddressBook", Nothing, True)
                    Catch ex As Exception
                    End Try
                    Try
                        SetProp(Selection.TargetRecipient.CurrentCoexistanceObject, "msExchHideFromAddressLists", True, True)
                    Catch ex As Exception
                        _Exceptions.Add(ex)
                        WarningEvent(Selection, Ellerix.TORRADORCommon.EnumAndConstant.STR_CouldNotSetHideFromAddressBookToTRUEForSourceObj, 822)
                    End Try

                End If

            Catch ex As Exception
                ErrorEvent(Selection, "Error disabling source backup mailbox. The error was: " & ex.ToString, ex, True)
            End Try

Step4SourcePropsLog:
            'Log remaining source user attribute

            If HelperClass.ObtainAppSetting("SkipPropLogging", HelperClass.AppSettingType.Flag, "Control", False, "") = False Then
                Try
                    StatusEvent(Selection, "Source Account properties after migration are as follows..." & vbCrLf & EllerixADHelperClass.DirPropsToEventString(Selection.SourceRecipient.CurrentDirectoryObject) & vbCrLf, True, 4, Nothing)
                Catch
                End Try

Step5TargetPropsLog:
                If Not MigrationPackage.IsOffice365BasedTarget Then
                    Try
                        StatusEvent(Selection, "Target Account properties after migration are as follows..." & vbCrLf & EllerixADHelperClass.DirPropsToEventString(Selection.TargetRecipient.CurrentDirectoryObject) & vbCrLf, True, 5, Nothing)

                    Catch
                    End Try
                Else
                    ' For an Office 365 target the report comes from public fields of the
                    ' Office365Mailbox in MsolUserMailboxData. EmailAddresses is joined with
                    ' commas and every other field uses its default string form.
                    Dim mbx As Office365Mailbox = CType(Selection.TargetRecipient.AdditionalProperties("MsolUserMailboxData"), Office365Mailbox)
                    Dim type As Type = GetType(Office365Mailbox)
                    Try
                        Dim fields() As FieldInfo = type.GetFields(BindingFlags.Public Or BindingFlags.Instance)
                        Dim fieldReport As New StringBuilder

                        For fieldIndex = 0 To fields.Length - 1
                            If fields(fieldIndex).Name = "EmailAddresses" Then
                                fieldReport.AppendLine(String.Format("The value of the field {0} is: {1}", fields(fieldIndex).Name, String.Join(",", CType(fields(fieldIndex).GetValue(mbx), IEnumerable).Cast(Of Object)())))
                            Else
                                fieldReport.AppendLine(String.Format("The value of the field {0} is: {1}", fields(fieldIndex).Name, fields(fieldIndex).GetValue(mbx)))
                            End If
                        Next

                        StatusEvent(Selection, "Target Account properties after migration are as follows..." & vbCrLf & fieldReport.ToString, True, 5, Nothing)
                    Catch ex As Exception
                    End Try
                End If
            End If

Step7SetNewMbx:

            ' PostMailboxEnd receives the same variables, filled the same way as the pre-mailbox
            ' script, but here it cannot cancel anything. A script error becomes a warning and the
            ' run still ends with OK.
            If Not ScriptEngine Is Nothing Then

                Dim postMailboxScript = ScriptEngine.Script("PostMailboxEnd")

                If Not postMailboxScript Is Nothing Then
                    If postMailboxScript.EventEnabled Then

                        StatusEvent(Selection, $"{postMailboxScript.EventName}: Executing configured script...", True, 34455, Nothing)

                        For Each cmdArg As ScriptVariable In postMailboxScript.AppVariables.
                                            Where(Function(a) a.Required)
                            Select Case cmdArg.Name.ToLower
                                Case "srcmbxinfo"
                                    Dim hash As New Hashtable(StringComparer.OrdinalIgnoreCase)
                                    If MigrationPackage.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.Office365 Then
                                        If Not CType(Selection.SourceRecipient, Recipient).SourceMSOLUser Is Nothing Then
                                            Dim result As MsolUser = CType(Selection.SourceRecipient, Recipient).SourceMSOLUser
                                            hash("DisplayName") = result.DisplayName
                                            hash("ObjectID") = result.ID
                                            hash("UserPrincipalName") = result.UserPrincipalName
                                            hash("ProxyAddresses") = String.Join("; ", result.ProxyAddresses.ToArray)
                                        End If
                                    Else
                                        hash("DisplayName") = CType(Selection.SourceRecipient, Recipient).DisplayName
                                        hash("DistinguishedName") = Ellerix.CommonClasses.LDAP.Common.GetStringProp(Selection.SourceRecipient.CurrentDirectoryObject, "distinguishedName", vbCr)
                                        hash("MailNickName") = Ellerix.CommonClasses.LDAP.Common.GetStringProp(Selection.SourceRecipient.CurrentDirectoryObject, "mailNickName", vbCr)
                                        hash("legacyExchangeDN") = Ellerix.CommonClasses.LDAP.Common.GetStringProp(Selection.SourceRecipient.CurrentDirectoryObject, "legacyExchangeDN", vbCr)
                                        hash("mail") = Ellerix.CommonClasses.LDAP.Common.GetStringProp(Selection.SourceRecipient.CurrentDirectoryObject, "mail", vbCr)
                                    End If
                                    cmdArg.Value = hash
                                Case "dstmbxinfo"
                                    Dim hash As New Hashtable(StringComparer.OrdinalIgnoreCase)
                                    If MigrationPackage.MigrationType.TargetExchangeVersion = MigrationType.ExchangeVersion.Office365 Then
                                        If Selection.TargetRecipient.AdditionalProperties.ContainsKey("MsolUserData") Then
                                            Dim result As MsolUser = CType(Selection.TargetRecipient.AdditionalProperties("MsolUserData"), MsolUser)
                                            hash("DisplayName") = result.DisplayName
                                            hash("ObjectID") = result.ID
                                            hash("UserPrincipalName") = result.UserPrincipalName
                                            hash("ProxyAddresses") = String.Join("; ", result.ProxyAddresses.ToArray)
                                        End If
                                    Else
                                        hash("DisplayName") = Selection.TargetRecipient.TargetDisplayName
                                        hash("DistinguishedName") = Ellerix.CommonClasses.LDAP.Common.GetStringProp(Selection.TargetRecipient.CurrentDirectoryObject, "distinguishedName", vbCr)
                                        hash("MailNickName") = Ellerix.CommonClasses.LDAP.Common.GetStringProp(Selection.TargetRecipient.CurrentDirectoryObject, "mailNickName", vbCr)
                                        hash("legacyExchangeDN") = Ellerix.CommonClasses.LDAP.Common.GetStringProp(Selection.TargetRecipient.CurrentDirectoryObject, "legacyExchangeDN", vbCr)
                                        hash("ProxyAddresses") = Ellerix.CommonClasses.LDAP.Common.GetStringProp(Selection.TargetRecipient.CurrentDirectoryObject, "proxyAddresses", "; ")
                                        hash("ObjectGuid") = New Guid(Ellerix.CommonClasses.LDAP.Common.GetBinaryProp(Selection.TargetRecipient.CurrentDirectoryObject, "objectGuid", True))
                                        hash("mail") = Ellerix.CommonClasses.LDAP.Common.GetStringProp(Selection.TargetRecipient.CurrentDirectoryObject, "mail", vbCr)
                                    End If
                                    cmdArg.Value = hash
                                Case "srcuserprops"
                                    Dim hash As New Hashtable(StringComparer.OrdinalIgnoreCase)
                                    If CType(Selection.SourceRecipient, Recipient).IsSourceOffice365based Then
                                        Dim fields() As FieldInfo = CType(Selection.SourceRecipient, Recipient).SourceMSOLUser.GetType.GetFields(BindingFlags.Public Or BindingFlags.Instance)

                                        For Each f In fields
                                            Dim value = f.GetValue(CType(Selection.SourceRecipient, Recipient).SourceMSOLUser)
                                            hash(f.Name) = value
                                        Next
                                    Else
                                        Dim dePropEnum As IDictionaryEnumerator = Selection.SourceRecipient.CurrentDirectoryObject.Properties.GetEnumerator
                                        While dePropEnum.MoveNext
                                            Dim p As PropertyValueCollection = CType(dePropEnum.Current, PropertyValueCollection)
                                            ' Do not cross the streams.. I mean.. types..
                                            If TypeOf p.Value Is String OrElse TypeOf p.Value Is Int32 OrElse TypeOf p.Value Is Byte() OrElse TypeOf p.Value Is DateTime OrElse TypeOf p.Value Is Int64 OrElse TypeOf p.Value Is Byte Then
                                                hash(p.PropertyName) = p.Value
                                            End If
                                        End While
                                    End If
                                    cmdArg.Value = hash
                                Case "dstuserprops"
                                    Dim hash As New Hashtable(StringComparer.OrdinalIgnoreCase)
                                    If Selection.TargetRecipient.IsOffice365Based Then
                                        If Selection.TargetRecipient.AdditionalProperties.ContainsKey("MsolUserData") Then
                                            Dim result As MsolUser = CType(Selection.TargetRecipient.AdditionalProperties("MsolUserData"), MsolUser)
                                            Dim fields() As FieldInfo = result.GetType.GetFields(BindingFlags.Public Or BindingFlags.Instance)

                                            For Each f In fields
                                                Dim value = f.GetValue(result)
                                                hash(f.Name) = value
                                            Next
                                        End If
                                    Else
                                        Dim dePropEnum As IDictionaryEnumerator = Selection.TargetRecipient.CurrentDirectoryObject.Properties.GetEnumerator
                                        While dePropEnum.MoveNext
                                            Dim p As PropertyValueCollection = CType(dePropEnum.Current, PropertyValueCollection)
                                            ' Do not cross the streams.. I mean.. types..
                                            If TypeOf p.Value Is String OrElse TypeOf p.Value Is Int32 OrElse TypeOf p.Value Is Byte() OrElse TypeOf p.Value Is DateTime OrElse TypeOf p.Value Is Int64 OrElse TypeOf p.Value Is Byte Then
                                                hash(p.PropertyName) = p.Value
                                            End If
                                        End While
                                    End If
                                    cmdArg.Value = hash
                                Case "srcdirentry"
                                    If CType(Selection.SourceRecipient, Recipient).IsSourceOffice365based Then Continue For
                                    cmdArg.Value = Ellerix.CommonClasses.LDAP.Common.CloneDirEntry(Selection.SourceRecipient.CurrentDirectoryObject, "", "")
                                Case "dstdirentry"
                                    If Selection.TargetRecipient.IsOffice365Based Then Continue For
                                    cmdArg.Value = Ellerix.CommonClasses.LDAP.Common.CloneDirEntry(Selection.TargetRecipient.CurrentDirectoryObject, "", "")
                                Case "o365exo"
                                    If MigrationPackage.MigrationType.TargetExchangeVersion = MigrationType.ExchangeVersion.Office365 Then cmdArg.Value = New EllerixEXOProxyScriptRunner(Ellerix365Proxy.ExchSessionID, Ellerix365Proxy.ProxyClient)
                                Case "o365mso"
                                    If MigrationPackage.MigrationType.TargetExchangeVersion = MigrationType.ExchangeVersion.Office365 Then cmdArg.Value = New EllerixMSOProxyScriptRunner(Ellerix365Proxy.MsolSessionID, Ellerix365Proxy.ProxyClient)
                                Case "mbxstate"
                                    If Selection.MigratedState.CurrentState = MigrationState.MappedMigration Then
                                        cmdArg.Value = "Backfill"
                                    Else
                                        cmdArg.Value = "Cutover"
                                    End If
                                Case "isdryrun"
                                    cmdArg.Value = _MigrationPackage.IsDryRunMode
                            End Select
                        Next

                        Try
                            postMailboxScript.Run()
                        Catch ex As Exception
                            WarningEvent($"An error occurred during script execution.  Script errors here do not prevent completion of the mailbox:{vbCrLf}{ex.ToString}", 200)
                        End Try
                    End If
                End If
            End If

        End If

        ' Reaching here returns the OK assigned at the top, because nothing in the cutover path
        ' assigns the function name again.
        Return DoMigration_CrossPremToO365

    End Function

#End Region

End Class
