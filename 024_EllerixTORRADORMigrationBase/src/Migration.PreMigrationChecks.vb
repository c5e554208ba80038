' Runs the pre-migration checks for one MigrationSelection as private steps of the Migration
' partial class. Most steps reopen a .dat property file that sits beside the package file (the
' package path with its extension changed to .dat). They read or record flags such as
' StageOneCompleted, StageTwoCompleted, BRUGUID, MailBoxIsNew and Office365FullAccessGranted. From
' these they adjust the selection's migration state, the source legacyExchangeDN, SkipLicense and
' the mailbox-rule option. Results go back through ByRef flags: OkToSkipPowershell carries the
' restart and back-fill decisions into the remote PowerShell setup and the mailbox tests, and
' shouldReturn tells the caller to stop with the returned RunState.
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon.DomainObjects.ExchangeObjects
Imports Ellerix.TORRADORCommon.EnumAndConstant
Imports System.DirectoryServices
Imports System.DirectoryServices.Protocols
Imports Ellerix.ExtensionsAndUtils
Imports SolutionSettingsManager
Imports System.IO
Imports System.Management.Automation
Imports PowershellScriptExcecutor
Imports PowerShellBridge
Imports System.Threading
Imports System.Text.RegularExpressions

Partial Public Class Migration
    Implements IDisposable

    ''' <summary>
    ''' Handles a selection whose state is 2342. For it, licensing and the remote PowerShell session
    ''' are skipped and mailbox rules are not migrated again. With the background migrator, a
    ''' StageTwoCompleted flag in the .dat file moves the state to StageTwoCompleted.
    ''' DoCheckBackFill and DoCheckForOldLegDNAndChangeIfNecessary both test for that state.
    ''' </summary>
    Private Sub DoCheckMAPIRestart(Selection As MigrationSelection, ByRef OkToSkipPowershell As Boolean)
        If (Selection.MigratedState.CurrentState = 2342) Then
            StatusEvent(Selection, "Object has been restarted from the console as a completed mailbox", True, 2311, Nothing)
            SkipLicense = True
            OkToSkipPowershell = True
            _MigrationPackage.UISettings.UIDataMigrationOptions.MigrateMailboxRules = False
            If (_MigrationPackage.UseBackgroundMigrator = True) Then

                Using objFilePropHandler = New FileProps(Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
                    objFilePropHandler.GetDatafromFile(False)
                    If (objFilePropHandler.HasProp("StageTwoCompleted")) Then
                        Selection.MigratedState.CurrentState = MigrationState.StageTwoCompleted
                    End If
                End Using

            End If
        End If
    End Sub

    ''' <summary>
    ''' Decides whether this run is a second-stage (back-fill) pass. With the background migrator,
    ''' either stage flag in the .dat file forces StageTwoCompleted and sets OkToSkipPowershell. The
    ''' second block then applies to any selection already in that state, whether the state came
    ''' from the file, from DoCheckMAPIRestart or from the stored selection.
    ''' </summary>
    Private Sub DoCheckBackFill(Selection As MigrationSelection, ByRef OkToSkipPowershell As Boolean)

        If (_MigrationPackage.UseBackgroundMigrator = True) Then

            Using objFilePropHandler = New FileProps(Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
                objFilePropHandler.GetDatafromFile(False)
                ' StageOneCompleted alone is enough to promote the state. A finished first stage
                ' therefore always resumes as a second-stage pass rather than repeating stage one.
                If (objFilePropHandler.HasProp("StageOneCompleted") OrElse objFilePropHandler.HasProp("StageTwoCompleted")) Then
                    Selection.MigratedState.CurrentState = MigrationState.StageTwoCompleted
                    SkipLicense = True
                    OkToSkipPowershell = True
                End If
            End Using

        End If

        ' This block runs even when the background migrator is off. A state set earlier still
        ' disables licensing and rule migration for the second stage.
        If (Selection.MigratedState.CurrentState = MigrationState.StageTwoCompleted) Then
            StatusEvent(Selection, "Object has been started for second stage migration.", True, 2311, Nothing)
            SkipLicense = True
            _MigrationPackage.UISettings.UIDataMigrationOptions.MigrateMailboxRules = False
        End If

    End Sub

    ''' <summary>
    ''' Normalises the source object's legacyExchangeDN and, for second-stage or state-2342 runs,
    ''' copies the result onto the source Recipient. For example, a stored value ending in
    ''' "cn=userA$MIGRATED" is written back to the directory as "cn=userAMIGRATED". In the
    ''' coexistence scenario the local copy then becomes "cn=userA" before it is assigned.
    ''' </summary>
    Private Sub DoCheckForOldLegDNAndChangeIfNecessary(Selection As MigrationSelection)
        Dim SourceLegacyDN = EllerixADHelperClass.GetStringProp(Selection.SourceRecipient.CurrentDirectoryObject, "legacyexchangeDN", vbCr)
        If (Not String.IsNullOrEmpty(SourceLegacyDN)) AndAlso (SourceLegacyDN.EndsWith("$MIGRATED")) Then

            ' Only the "$MIGRATED" form is rewritten in the directory. A value already ending in
            ' "MIGRATED" is left untouched there.
            SourceLegacyDN = SourceLegacyDN.Replace("$MIGRATED", "MIGRATED")
            EllerixADHelperClass.SetProp(Selection.SourceRecipient.CurrentDirectoryObject, "legacyexchangeDN", SourceLegacyDN, True)
        End If

        If MigrationPackage.CurrentMigrationScenario = EnumAndConstant.MigrationScenario.CoExistence AndAlso SourceLegacyDN.EndsWith("MIGRATED", StringComparison.CurrentCulture) Then

            ' Replace removes every occurrence of "MIGRATED" in the string, not just the suffix.
            ' The stripped value is never written to the directory; it only feeds the Recipient
            ' assignment below.
            SourceLegacyDN = SourceLegacyDN.Replace("MIGRATED", "")

        End If

        ' For other states the directory value is normalised, but the Recipient's LegacyExchangeDN
        ' stays as it was loaded.
        If (Selection.MigratedState.CurrentState = MigrationState.StageTwoCompleted) OrElse (Selection.MigratedState.CurrentState = 2342) Then
            If Not String.IsNullOrEmpty(SourceLegacyDN) Then

                StatusEvent(Selection, "Source Object's legacyexchangeDN resolved to " & SourceLegacyDN, True, 6721, Nothing)
                CType(Selection.SourceRecipient, Recipient).LegacyExchangeDN = SourceLegacyDN

            End If

        End If
    End Sub
    ''' <summary>
    ''' Checks for a backup co-existence object for the source mailbox, if coexistence is on and
    ''' legacy contact mode is off. When the .dat file records both the backup-user flag and the
    ''' GUID swap time, outside the coexistence scenario the source legacyExchangeDN gets a
    ''' "MIGRATED" suffix and NewMailBoxBackupAlreadyCreated is set. When BRUGUID is present, the
    ''' backup object is then looked up in the source directory. A missing object fails the run with
    ''' shouldReturn True. Reaching the end leaves shouldReturn False, so the flag, not the returned
    ''' RunState, marks an early stop.
    ''' </summary>
    Private Function DoCheckForBackupMailbox(Selection As MigrationSelection, ByRef NewMailBoxBackupAlreadyCreated As Boolean, ByRef shouldReturn As Boolean) As RunState
        shouldReturn = False
        If (MigrationPackage.UISettings.UICOExistenceSettings.IsCoexistence AndAlso Not MigrationPackage.UISettings.UICOExistenceSettings.UseLegacyContactModeForCoexistance) Then

            Using objFilePropHandler = New FileProps(Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
                objFilePropHandler.GetDatafromFile(False)
                If (objFilePropHandler.HasProp("UsingNewBackupUserForCoexistence") AndAlso objFilePropHandler.HasProp("BackupUserGUIDSwappedDateTime")) Then
                    If (MigrationPackage.CurrentMigrationScenario <> EnumAndConstant.MigrationScenario.CoExistence) Then

                        ' The EndsWith guard keeps the suffix from stacking on repeated runs:
                        ' "cn=userA" becomes "cn=userAMIGRATED" once and then stays that way.
                        If Not CType(Selection.SourceRecipient, Recipient).LegacyExchangeDN.EndsWith("MIGRATED") Then
                            CType(Selection.SourceRecipient, Recipient).LegacyExchangeDN = CType(Selection.SourceRecipient, Recipient).LegacyExchangeDN & "MIGRATED"
                        End If

                        StatusEvent(Selection, "Source Object has a backup co-existence object, therefore, the source legacyexchangeDN to be used will be " & CType(Selection.SourceRecipient, Recipient).LegacyExchangeDN, True, 6722, Nothing)
                        NewMailBoxBackupAlreadyCreated = True

                    Else

                        NewMailBoxBackupAlreadyCreated = True

                    End If
                    If objFilePropHandler.HasProp("BRUGUID") Then
                        StatusEvent(Selection, "Looking for backup co-existence object in directory to make sure it still exists or has not been rolled back.", True, 200, Nothing)

                        ' This existence check comes before the object is loaded. The run stops
                        ' here if the backup was deleted or rolled back, so it never migrates
                        ' against a missing object.
                        If Not DoesBackupCoExistenceObjectStillExistInSource(objFilePropHandler.GetProp("BRUGUID")) Then
                            ErrorEvent(Selection, "The backup co-existence object is no longer present in the directory. It may have been deleted or the source object has been rolled back. Cannot continue.", Nothing, True)
                            shouldReturn = True
                            Return RunState.Failed
                        End If

                        Try
                            ' The .dat file is opened a second time to read BRUGUID for the
                            ' lookup. Any failure while locating the user leaves
                            ' CurrentCoexistanceObject as Nothing instead of ending the check.
                            Using objFilePropHandler2 = New FileProps(Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
                                objFilePropHandler2.GetDatafromFile(False)
                                If (objFilePropHandler2.HasProp("BRUGUID")) Then
                                    Selection.TargetRecipient.CurrentCoexistanceObject = LocateUserFromGuid(_MigrationPackage.SourceEnvironment.DomainController, objFilePropHandler2.GetProp("BRUGUID"))
                                End If
                            End Using
                        Catch ex As Exception
                            Selection.TargetRecipient.CurrentCoexistanceObject = Nothing
                        End Try

                        StatusEvent(Selection, "Successfully located backup co-existence object in directory.", True, 200, Nothing)
                        ' Dumping the object's directory properties is for logging only. Errors
                        ' while formatting them are discarded so the check carries on.
                        Try
                            StatusEvent(Selection, "Source co-existence object's AD properties are as follows..." & vbCrLf & vbCrLf & TORRADORCommon.EllerixADHelperClass.DirPropsToEventString(Selection.TargetRecipient.CurrentCoexistanceObject) & vbCrLf & vbCrLf, True, 66, Nothing)
                        Catch ex As Exception

                        End Try

                    End If
                    Try
                        ' Waits for directory replication after a recent GUID swap. The source
                        ' domain's DC count is used in the coexistence scenario and the target's
                        ' otherwise. The wait only happens when that domain has more than one DC.
                        ' Example: NewMailboxWaitSec is 300 and the swap was 120 seconds ago, so
                        ' the thread sleeps 180 seconds. Any error, such as a swap time that CDate
                        ' cannot parse, is swallowed and the check continues without waiting.
                        If (_MigrationPackage.CurrentMigrationScenario = EnumAndConstant.MigrationScenario.CoExistence) Then
                            If (_MigrationPackage.SourceEnvironment.DomainController.DcInfo.TotalDCs > 1 AndAlso objFilePropHandler.HasProp("BackupUserGUIDSwappedDateTime")) Then
                                Dim WaitPeriodinSeconds = CInt(HelperClass.ObtainAppSetting("NewMailboxWaitSec", HelperClass.AppSettingType.numerical, "Control", False, ""))
                                If System.DateTime.Now.Subtract(CDate(objFilePropHandler.GetProp("BackupUserGUIDSwappedDateTime"))).TotalSeconds < WaitPeriodinSeconds Then
                                    Dim waitTimeInSeconds = WaitPeriodinSeconds - System.DateTime.Now.Subtract(CDate(objFilePropHandler.GetProp("BackupUserGUIDSwappedDateTime"))).TotalSeconds
                                    StatusEvent(Selection, "Backup co-existence Mailbox has just been provisioned.. Waiting until " & Now.AddSeconds(waitTimeInSeconds).ToString("s") & " for DC/GC replication to complete..", True, 7073, Nothing)
                                    System.Threading.Thread.Sleep(waitTimeInSeconds * 1000)
                                End If
                            End If
                        Else
                            If (_MigrationPackage.TargetEnvironment.DomainController.DcInfo.TotalDCs > 1 AndAlso objFilePropHandler.HasProp("BackupUserGUIDSwappedDateTime")) Then
                                Dim WaitPeriodinSeconds = CInt(HelperClass.ObtainAppSetting("NewMailboxWaitSec", HelperClass.AppSettingType.numerical, "Control", False, ""))
                                If System.DateTime.Now.Subtract(CDate(objFilePropHandler.GetProp("BackupUserGUIDSwappedDateTime"))).TotalSeconds < WaitPeriodinSeconds Then
                                    Dim waitTimeInSeconds = WaitPeriodinSeconds - System.DateTime.Now.Subtract(CDate(objFilePropHandler.GetProp("BackupUserGUIDSwappedDateTime"))).TotalSeconds
                                    StatusEvent(Selection, "Backup co-existence Mailbox has just been provisioned.. Waiting until " & Now.AddSeconds(waitTimeInSeconds).ToString("s") & " for DC/GC replication to complete..", True, 7073, Nothing)
                                    System.Threading.Thread.Sleep(waitTimeInSeconds * 1000)
                                End If
                            End If
                        End If
                    Catch ex As Exception

                    End Try
                ElseIf MigrationPackage.CurrentMigrationScenario = EnumAndConstant.MigrationScenario.CoExistence Then
                    ' In the coexistence scenario without both backup flags there is nothing to
                    ' check. Exit Function leaves shouldReturn False and returns the enum's
                    ' default value.
                    Exit Function
                ElseIf (Selection.MigratedState.CurrentState = MigrationState.StageTwoCompleted) Then
                    ' Reached outside the coexistence scenario with no backup flags. A
                    ' StageTwoCompleted state implies a backup exists, so the suffix is added
                    ' unless the DN already ends with it.
                    If Not CType(Selection.SourceRecipient, Recipient).LegacyExchangeDN.EndsWith("MIGRATED") Then
                        CType(Selection.SourceRecipient, Recipient).LegacyExchangeDN = CType(Selection.SourceRecipient, Recipient).LegacyExchangeDN & "MIGRATED"
                    End If
                    StatusEvent(Selection, "Source Object should have a backup co-existence object, therefore, the source legacyexchangeDN to be used will be " & CType(Selection.SourceRecipient, Recipient).LegacyExchangeDN, True, 6722, Nothing)
                    NewMailBoxBackupAlreadyCreated = True
                ElseIf (Selection.MigratedState.CurrentState = MigrationState.StageTwoFailed) AndAlso objFilePropHandler.HasProp("BRUGUID") Then
                    If Not CType(Selection.SourceRecipient, Recipient).LegacyExchangeDN.EndsWith("MIGRATED") Then
                        CType(Selection.SourceRecipient, Recipient).LegacyExchangeDN = CType(Selection.SourceRecipient, Recipient).LegacyExchangeDN & "MIGRATED"
                    End If

                    StatusEvent(Selection, "Source Object should have a backup co-existence object, therefore, the source legacyexchangeDN to be used will be " & CType(Selection.SourceRecipient, Recipient).LegacyExchangeDN, True, 6722, Nothing)
                    NewMailBoxBackupAlreadyCreated = True
                End If
            End Using
        End If
        Return RunState.Failed
    End Function
    ''' <summary>
    ''' Sets up the remote target PowerShell session unless OkToSkipPowershell is set. The
    ''' ForceRemotePowerShellConnection setting overrides the skip. resRunState is passed by value,
    ''' so only the returned value and ShouldReturn reach the caller. When ShouldReturn stays False
    ''' the function returns RunState.Failed.
    ''' </summary>
    Private Function DoSpinUpRemotepowershellInstance(Selection As MigrationSelection, ByRef ShouldReturn As Boolean, resRunState As RunState, ByRef OkToSkipPowershell As Boolean) As RunState
        ShouldReturn = False
        If Not OkToSkipPowershell Then
            resRunState = DoMigration_SetupRemoteTargetPowerShell(Selection, ShouldReturn)
            If (ShouldReturn) Then
                ShouldReturn = True
                Return resRunState
            End If
        Else
            ' Normally we want to skip the remote powershell endpoint for MAPI data only passes so that we have less of a CPU footprint on the target server
            If CBool(HelperClass.ObtainAppSetting("ForceRemotePowerShellConnection", HelperClass.AppSettingType.alphabetical, "Control", False, "")) = True Then
                resRunState = DoMigration_SetupRemoteTargetPowerShell(Selection, ShouldReturn)
                If (ShouldReturn) Then
                    ShouldReturn = True
                    Return resRunState
                End If
                ' Clearing the ByRef flag tells the caller that a session was opened after all.
                ' The later mailbox tests then run the PowerShell-dependent Office 365 checks.
                OkToSkipPowershell = False
            Else
                ' The skip message is logged only for target versions whose name ends in 2010,
                ' 2013, 2016, 2019 or 365. For other versions the skip happens silently.
                If Regex.IsMatch(_MigrationPackage.MigrationType.TargetExchangeVersion.ToString, "201[0369]$|365$") Then
                    StatusEvent(Selection, "Skipping remote powershell for MAPI data only pass...", True, 44554, Nothing)
                End If
            End If
        End If
        Return RunState.Failed
    End Function
    ''' <summary>
    ''' A failed stage-one or stage-two run whose .dat file marks the mailbox as new is reset to
    ''' StageOneStarted, and RestartingMapi is set. Such a retry then starts again from the first
    ''' stage. Other failed runs keep their state.
    ''' </summary>
    Private Sub DoCheckForFailedRestartAndMailboxisNew(Selection As MigrationSelection, ByRef RestartingMapi As Boolean)
        If (Selection.MigratedState.CurrentState = MigrationState.StageOneFailed) OrElse (Selection.MigratedState.CurrentState = MigrationState.StageTwoFailed) Then
            Using objFilePropHandler = New FileProps(Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
                objFilePropHandler.GetDatafromFile(False)
                If objFilePropHandler.HasProp("MailBoxIsNew") Then
                    ' GetProp's value is compared to True through VB's implicit conversion, so the
                    ' stored value must convert to a Boolean.
                    If objFilePropHandler.GetProp("MailBoxIsNew") = True Then
                        Selection.MigratedState.CurrentState = MigrationState.StageOneStarted
                        RestartingMapi = True
                    End If
                End If
            End Using
        End If
    End Sub
    ''' <summary>
    ''' Checks whether the target mailbox can take data. shouldReturn is True with
    ''' TargetMailboxNotReady when the caller should try again later, or with Failed on errors. The
    ''' regex skips all tests for target versions ending in 2010, 2013, 2016 or 2019; a name ending
    ''' in 365 does not match and enters the tests. On-premises targets need at least one proxy
    ''' address. Office 365 targets need an MSOL ID, a mailbox with a legacyExchangeDN and granted
    ''' FullAccess, and these only run when PowerShell was not skipped.
    ''' </summary>
    Private Function DoMailboxReadyTests(Selection As MigrationSelection, OkToSkipPowershell As Boolean, ByRef shouldReturn As Boolean) As RunState
        shouldReturn = False
        'tests
        If Not Regex.IsMatch(_MigrationPackage.MigrationType.TargetExchangeVersion.ToString(), "201[0369]$") Then
            If Not _MigrationPackage.IsOffice365BasedTarget Then
                DoMapiMailboxNewWaitTest(Selection)
                Dim MailboxNotReady = False
                Dim proxyAddresses = GetProxyAddressesFromDirEntry(Selection.TargetRecipient.CurrentDirectoryObject, False)
                ' A Nothing array and an empty array both count as not provisioned.
                If (proxyAddresses Is Nothing) Then
                    MailboxNotReady = True
                ElseIf (proxyAddresses.Length = 0) Then
                    MailboxNotReady = True
                End If
                If (MailboxNotReady) Then
                    StatusEvent(Selection, "The target mailbox is not yet ready for further processing (target object has no proxyAddresses). Often this is a indicator that the mailbox has not been provisioned yet in exchange.; Network topology and replication are often related to such delays.", True, 3235, Nothing)
                    shouldReturn = True
                    Return RunState.TargetMailboxNotReady
                End If
            Else
                DoMapiMailboxNewWaitTestO365(Selection)
                If Not OkToSkipPowershell Then
                    Dim Filter As New Dictionary(Of String, String)
                    Dim msolTargetUser As MSOL.MsolUser = CType(Selection.TargetRecipient.AdditionalProperties("MsolUserData"), MSOL.MsolUser)
                    If String.IsNullOrEmpty(msolTargetUser?.ID) Then
                        StatusEvent(Selection, "The target Office 365 mailbox is not yet ready for further processing. Often this is a indicator that the mailbox has not been provisioned yet in the cloud.", True, 3235, Nothing)
                        shouldReturn = True
                        Return RunState.TargetMailboxNotReady
                    End If
                    ' The filter matches the cloud mailbox by directory object id, for example
                    ' externaldirectoryobjectid -eq 'ID', where ID is the MSOL user's ID.
                    Filter.Add("Filter", "externaldirectoryobjectid -eq '" & msolTargetUser.ID & "'")
                    Try
                        StatusEvent(Selection, "Testing if Mailbox (ObjectID=" & msolTargetUser.ID & ") has been provisioned in Exchange Online.", True, 4523, Nothing)
                        Dim targetMailbox As MSOL.Office365Mailbox = Nothing
                        ' A failed query returns Failed here. Other exceptions in the outer Try,
                        ' such as the Guid constructor rejecting an ID that is not in GUID format,
                        ' return TargetMailboxNotReady instead.
                        Try

                            targetMailbox = Ellerix365Proxy.GetMailbox(MigrationPackage.TargetOffice365Info.Office365UserName, MigrationPackage.TargetOffice365Info.Office365Password, Filter)

                        Catch ex As Exception
                            ErrorEvent(Selection, "Error checking if the target Office 365 mailbox is ready for further processing. The Error was: " & ex.Message.ToString, ex, True)
                            shouldReturn = True
                            Return RunState.Failed
                        End Try
                        If targetMailbox IsNot Nothing Then
                            Selection.TargetRecipient.AdditionalProperties("MsolUserMailboxData") = targetMailbox
                            ' A mailbox can exist before its legacyExchangeDN is filled in. An
                            ' empty value is treated as not ready, so nothing below runs against a
                            ' half-provisioned mailbox.
                            If targetMailbox.LegacyExchangeDN = String.Empty Then
                                StatusEvent(Selection, "The target Office 365 mailbox is not yet ready (missing LegacyExchangeDN) for further processing. Often this is a indicator that the mailbox has not been provisioned yet in the cloud.", True, 3235, Nothing)
                                shouldReturn = True
                                Return RunState.TargetMailboxNotReady
                            Else
                                Selection.TargetRecipient.TargetLegacyExchangeDN = targetMailbox.LegacyExchangeDN
                                Dim targetGuid As New Guid(msolTargetUser.ID)
                                Selection.TargetRecipient.AdditionalProperties("GUIDasGUID") = targetGuid
                                Selection.TargetRecipient.TargetDN = targetMailbox.DistinguishedName
                                Using objFilePropHandler = New FileProps(Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
                                    objFilePropHandler.GetDatafromFile(False)
                                    ' The mailbox's server and database are written to the .dat
                                    ' file before the permission step. Each requeued pass records
                                    ' them again.
                                    objFilePropHandler.SetProp("TargetExchServer", targetMailbox.ServerName)
                                    objFilePropHandler.SetProp("TargetMailboxStore", targetMailbox.Database)
                                    objFilePropHandler.WriteDataToFIle()
                                    ' FullAccess is granted only once per package, tracked by the
                                    ' .dat flag. The pass that grants it deliberately returns
                                    ' TargetMailboxNotReady so the item is processed again after
                                    ' the permission has had time to apply.
                                    If Not objFilePropHandler.HasProp("Office365FullAccessGranted") Then
                                        Try
                                            StatusEvent(Selection, "Granting FullAccess permission to the target Office 365 user mailbox to the Ellerix Security Group in preparation for data migration.", True, 4677, Nothing)
                                            Ellerix365Proxy.AddFullAccessMailboxPermission(MigrationPackage.TargetOffice365Info.Office365UserName, MigrationPackage.TargetOffice365Info.Office365Password, targetMailbox.Guid.ToString, MigrationPackage.TargetOffice365Info.Office365SecurityGroup.Group.Guid.ToString)
                                            objFilePropHandler.SetProp("Office365FullAccessGranted", True)
                                            objFilePropHandler.SetProp("Office365FullAccessGrantedDateTime", DateTime.Now)
                                            objFilePropHandler.WriteDataToFIle()
                                            StatusEvent(Selection, "The Ellerix Security Group has just be granted FullAccess permissions to the Office 365 mailbox and will be returned to the queue for further processing. No user interaction is required.", True, 3235, Nothing)
                                            shouldReturn = True
                                            Return RunState.TargetMailboxNotReady
                                        Catch ex As Exception
                                            ErrorEvent(Selection, "Error setting FullAccess permissions to the new mailbox object.", ex, True)
                                            shouldReturn = True
                                            Return RunState.Failed
                                        End Try
                                    ElseIf objFilePropHandler.HasProp("Office365FullAccessGrantedDateTime") AndAlso DateTime.Now.Subtract(objFilePropHandler.GetProp("Office365FullAccessGrantedDateTime")).TotalMinutes < 1.5 Then
                                        Dim waitTimeinMilliSeconds = TimeSpan.FromMinutes(1.5).TotalMilliseconds - CDbl(DateTime.Now.Subtract(objFilePropHandler.GetProp("Office365FullAccessGrantedDateTime")).TotalMilliseconds)
                                        StatusEvent(Selection, "The target Office 365 mailbox is not yet ready for further processing after granting FullAccess permissions. Waiting " & waitTimeinMilliSeconds.ToString & " milliseconds for the permission to take effect in the cloud.", True, 3235, Nothing)
                                        System.Threading.Thread.Sleep(waitTimeinMilliSeconds)
                                    End If
                                End Using
                            End If
                        Else
                            StatusEvent(Selection, "The target Office 365 mailbox is not yet ready for further processing. Often this is a indicator that the mailbox has not been provisioned yet in the cloud.", True, 3235, Nothing)
                            shouldReturn = True
                            Return RunState.TargetMailboxNotReady
                        End If
                    Catch ex As Exception
                        StatusEvent(Selection, "An error occurred when trying to query Exchange On-line for the target mailbox." & vbCrLf & ex.ToString, True, 3235, Nothing)
                        shouldReturn = True
                        Return RunState.TargetMailboxNotReady
                    End Try

                End If
            End If
        End If
        Return RunState.Failed
    End Function

    ''' <summary>
    ''' Runs the Office 365 linked-object tests and then links the mailboxes on the global
    ''' attribute, both only for Office 365 targets. The linking step is skipped when the tests set
    ''' shouldReturn, and their RunState is returned. Otherwise the function returns RunState.Failed
    ''' with shouldReturn False.
    ''' </summary>
    Private Function DoOffice365LinkAttributeChecks(Selection As MigrationSelection, srcObjectGuid As String, tgtObjectGuid As String, ByRef shouldReturn As Boolean) As RunState
        shouldReturn = False
        If _MigrationPackage.IsOffice365BasedTarget Then

            Dim res = DoCollaborationSuiteLinkedObjectTests365(Selection, srcObjectGuid, tgtObjectGuid, shouldReturn)
            If shouldReturn Then
                Return res
            End If
        End If
        If _MigrationPackage.IsOffice365BasedTarget Then
            DoLinkMailboxesOnGlobalAttribute365(Selection)
        End If
        Return RunState.Failed
    End Function
    ''' <summary>
    ''' Hides the target mailbox from address lists, only for Office 365 targets in dry-run mode
    ''' when the proxy exists. A failure, including a missing MsolUserData entry, is logged as a
    ''' warning and does not stop the run.
    ''' </summary>
    Private Sub DoOffice365HideFromAddressbook(Selection As MigrationSelection)
        If MigrationPackage.IsOffice365BasedTarget AndAlso MigrationPackage.IsDryRunMode AndAlso Ellerix365Proxy IsNot Nothing Then
            Try
                Dim msolTargetUser As MSOL.MsolUser = CType(Selection.TargetRecipient.AdditionalProperties("MsolUserData"), MSOL.MsolUser)
                Dim msolTargetArguments As New Dictionary(Of String, Object)
                msolTargetArguments.Add("HiddenFromAddressListsEnabled", True)
                Ellerix365Proxy.SetMailbox(MigrationPackage.TargetOffice365Info.Office365UserName, MigrationPackage.TargetOffice365Info.Office365Password, msolTargetUser.ID, msolTargetArguments)
            Catch ex As Exception
                WarningEvent("Warning, could not set HiddenFromAddressListsEnabled on Office 365 dryrun mailbox object. The error was: " & ex.ToString, 443)
            End Try

        End If
    End Sub

End Class
