' Runs one migration attempt for a single selected mailbox object and turns the result into status
' messages, events, saved state and cleanup. MigrateObject first prepares the batch's .dat
' property file. It then dispatches on MigrationPackage.CurrentMigrationScenario to one of three
' scenario methods and maps the returned RunState onto a Migration_Failed or Migration_Completed
' event and onto Selection.MigratedState. The .dat file beside the package, the shared _Exceptions
' list, _LastErrorMessage/_LastErrorTime and _RollBackProps carry state between the scenario code
' and this method. After the result is handled, the method releases MAPI, directory and helper
' objects, can dump the collected exceptions to disk, and empties _Exceptions for the next object.
Imports Ellerix.TORRADORCommon
Imports System.DirectoryServices
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Text
Imports Ellerix.TORRADORCommon.EnumAndConstant
Imports Ellerix.CommonClasses.Exchange

Imports Ellerix.TORRADORCommon.HelperClass
Imports Ellerix.TORRADORCommon.DomainObjects
Imports System.Text.RegularExpressions

Partial Public Class Migration
	Implements IDisposable

#Region "Start Migration Using data object"
    ''' <summary>
    ''' Handles one selection from start to cleanup. With a non-null Selection, exceptions from the
    ''' scenario call and from result handling are caught, so the cleanup section still runs. A null
    ''' Selection ends in NotSupportedException instead. RestartingMapi is passed unchanged to
    ''' whichever scenario method runs. The .dat file is read and written several times. Each block
    ''' opens a fresh FileProps, loads it with GetDatafromFile and saves with WriteDataToFIle, so
    ''' later blocks see what earlier blocks wrote.
    ''' </summary>
    Private Sub MigrateObject(ByVal Selection As MigrationSelection, Optional ByVal RestartingMapi As Boolean = False)
        ' The property file sits beside the package with its extension swapped, so a package at
        ' D:\Batches\batch1.xml uses D:\Batches\batch1.dat.
        Using fp As Ellerix.TORRADORCommon.FileProps = New Ellerix.TORRADORCommon.FileProps(Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
            fp.GetDatafromFile(False)
            ' EventCategoryID is chosen once per .dat file and then read back on later attempts,
            ' so repeated runs on this object log under the same category. The first value is half
            ' the seconds elapsed since midnight: at 09:30:00 that is 34200 \ 2 = 17100.
            If Not fp.HasProp("EventCategoryID") Then
                Try
                    _EventCategoryID = CInt(New TimeSpan(Now.Hour, Now.Minute, Now.Second).TotalSeconds \ 2)
                    If _EventCategoryID > UShort.MaxValue Then _EventCategoryID = UShort.MaxValue
                    If _EventCategoryID > Short.MaxValue Then _EventCategoryID = Convert.ToInt16(_EventCategoryID)
                    fp.SetProp("EventCategoryID", _EventCategoryID)
                Catch
                    ' Any failure while computing the value leaves the category at 0, and that 0
                    ' is written to the file so later attempts reuse it.
                    _EventCategoryID = 0
                    fp.SetProp("EventCategoryID", _EventCategoryID)
                End Try
            Else
                Try
                    ' If the stored value cannot be converted, the empty Catch keeps whatever
                    ' _EventCategoryID already held.
                    _EventCategoryID = CInt(fp.GetProp("EventCategoryID"))
                Catch

                End Try
            End If
            ' Error details left by an earlier attempt are removed at the start, so
            ' LastErrorMessage and LastErrorTime in the file describe only this run. The result
            ' branches below write them again when an error time was recorded.
            If fp.HasProp("LastErrorMessage") Then fp.RemoveProp("LastErrorMessage")
            If fp.HasProp("LastErrorTime") Then fp.RemoveProp("LastErrorTime")
            ' The removed error fields and any newly chosen EventCategoryID are saved before the
            ' migration itself begins.
            fp.WriteDataToFIle()
        End Using

        ' A null Selection skips the migration and goes to the Else branch, which throws. The
        ' cleanup further down dereferences Selection, so it is reached only on this non-null
        ' path.
        If Selection IsNot Nothing Then
            ' DateFirstMigrated is stamped only while the object is still NotMigrated, so retries
            ' keep the date of the first attempt. LastMigrationStartTime below is overwritten on
            ' every call.
            If Selection.MigratedState.CurrentState = MigrationState.NotMigrated Then
                Selection.MigratedState.DateFirstMigrated = Date.Now
            End If

            Selection.MigratedState.LastMigrationStartTime = Now
            ' The opening status lines record the following in order: the worker's file version
            ' and executable timestamp, the computer name, and the MAPI client version and bitness
            ' reported by AutoDiscoverUtils. They then record the batch creation time, creator, ID
            ' and file location, and the process ID. The numeric arguments are event IDs passed
            ' through to StatusEvent.
            StatusEvent(Selection, STR_MigrationJobHasStarted & " - Version: " & Diagnostics.Process.GetCurrentProcess.MainModule.FileVersionInfo.FileVersion _
                                   & " - Build Date: " & New IO.FileInfo(Diagnostics.Process.GetCurrentProcess.MainModule.FileName).LastWriteTime, True, 100, Nothing)
            StatusEvent(Selection, "Migration has started on computer: " & My.Computer.Name, True, 100, Nothing)
            StatusEvent(Selection, $"Using Outlook/MAPI version: [Office {Mapi.NET.AutoDiscoverUtils.OfficeVersion}] {Mapi.NET.AutoDiscoverUtils.OutlookExe.Item2}, {Mapi.NET.AutoDiscoverUtils.OutlookExeBitness}", True, 100, Nothing)
            StatusEvent(Selection, "The current migration batch, created on " & _MigrationPackage.DateCreatedUTC.ToLocalTime().ToString & " by " & _MigrationPackage.CreatedBy & " has a batch ID of " & _MigrationPackage.BatchGUID.ToString & ". The current batch is located at the following file system location: " & _MigPackageFileLocation, True, 104, Nothing)
            StatusEvent(Selection, "The migration worker process is running with PID: " & Diagnostics.Process.GetCurrentProcess.Id.ToString, True, 101, Nothing)
            ' result is set by the scenario call, or forced to Failed_RollBack when that call
            ' throws. It alone decides which branch of the Select below runs.
            Dim result As RunState

            Try

                ' _CurrentSelection exposes the object being migrated to other members for the
                ' length of the run. It is reset to Nothing in the cleanup section.
                _CurrentSelection = Selection

                ' Both mailboxes start as Nothing. The OK branch copies their legacy DNs into the
                ' completion event only when both are non-null after the scenario call.
                Dim targetMailbox As Ellerix.CommonClasses.Exchange.Migration.Mailbox = Nothing
                Dim sourceMailbox As Ellerix.CommonClasses.Exchange.Migration.Mailbox = Nothing

                Try

                    ' Each scenario has its own migration routine taking the same arguments. A
                    ' scenario outside these three runs nothing, and result keeps the default
                    ' RunState value.
                    Select Case MigrationPackage.CurrentMigrationScenario
                        Case MigrationScenario.IntraOrg
                            result = DoMigration(Selection, sourceMailbox, targetMailbox, RestartingMapi)
                        Case MigrationScenario.CrossPremToO365
                            result = DoMigration_CrossPremToO365(Selection, sourceMailbox, targetMailbox, RestartingMapi)
                        Case MigrationScenario.DataOnly
                            result = DoMigration_DataOnly(Selection, sourceMailbox, targetMailbox, RestartingMapi)
                    End Select

                Catch ex As Exception

                    ' Any exception escaping a scenario method is logged, kept in _Exceptions and
                    ' turned into Failed_RollBack. An unexpected crash therefore goes through the
                    ' same rollback decision as an explicit rollback result.
                    ErrorEvent(Selection, STR_AMajorExceptionOccurredDuringTheMigrationPleaseC, ex, True)
                    _Exceptions.Add(ex)
                    result = RunState.Failed_RollBack
                End Try

                ' Provision2010Only, RemotePowerShellNotReady,
                ' Ex2007EnvironmentNotReadyForMailbox, NoLicense, and TargetMailboxNotReady within
                ' its time limit all raise Migration_Failed with HasError False and leave
                ' Selection.MigratedState unchanged. CanceledByScript, Failed, Failed_RollBack, an
                ' expired TargetMailboxNotReady and OK set CurrentState, Migrated and
                ' DateLastMigrated. The exception is a rollback that throws, which leaves them
                ' untouched.
                Select Case result
                    Case RunState.Provision2010Only
                        ' The finish time of the provisioning pass is saved in the .dat file
                        ' before listeners are told about it.
                        Using fp As Ellerix.TORRADORCommon.FileProps = New Ellerix.TORRADORCommon.FileProps(Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
                            fp.GetDatafromFile(False)
                            fp.SetProp("ProvisioningPassCompletedTime", Date.Now)
                            fp.WriteDataToFIle()
                        End Using
                        Try
                            Dim eventStatus As New MigrationEventStatus
                            eventStatus.HasError = False
                            ' Each event payload is built inside its own Try. If the cast of
                            ' SourceRecipient to DomainObjects.Recipient fails, the event is not
                            ' raised and the exception is added to _Exceptions. A handler that
                            ' throws is also collected rather than aborting the result handling.
                            eventStatus.Errors.AllErrors = ReturnCleanArraylist(_Exceptions, _TaskID)
                            eventStatus.User_Details.UserDisplayName = CType(Selection.SourceRecipient(), DomainObjects.Recipient).DisplayName
                            eventStatus.User_Details.UserSourceDN = CType(Selection.SourceRecipient(), DomainObjects.Recipient).DN
                            eventStatus.Status = "!- Provisioning Pass Completed -!"
                            eventStatus.StatusType = MigrationEventStatus.StatusEventType.microsoft_RPC_Message_MAPI_E_INTERFACE_NOT_SUPPORTED
                            ' The provisioning pass is reported through Migration_Failed even
                            ' though HasError is False, so listeners tell it apart by Status and
                            ' StatusType.
                            RaiseEvent Migration_Failed(eventStatus)
                        Catch ex As Exception
                            _Exceptions.Add(ex)
                        End Try
                    Case RunState.RemotePowerShellNotReady
                        ' The "\n" markers in the literal are plain characters in Visual Basic, so
                        ' Replace turns them into CRLF line breaks before the message is logged.
                        StatusEvent(Selection, "Remote Powershell session could not be created. This is normally due to a throttling Policy limiting the number of remote PowerShell sessions. Please see Get-ThrottlingPolicy for limits, the Migration Console will automatically make another attempt to migrate this mailbox.\nNo user Interaction is required.".Replace("\n", vbCrLf), True, 1100, Nothing)
                        Try
                            Dim eventStatus As New MigrationEventStatus
                            eventStatus.HasError = False
                            eventStatus.Errors.AllErrors = ReturnCleanArraylist(_Exceptions, _TaskID)
                            eventStatus.User_Details.UserDisplayName = CType(Selection.SourceRecipient(), DomainObjects.Recipient).DisplayName
                            eventStatus.User_Details.UserSourceDN = CType(Selection.SourceRecipient(), DomainObjects.Recipient).DN
                            eventStatus.Status = "Remote Powershell session could not be created.  Will Retry."
                            eventStatus.StatusType = MigrationEventStatus.StatusEventType.microsoft_rpc_Message_MAPI_E_NO_ACCESS
                            RaiseEvent Migration_Failed(eventStatus)
                        Catch ex As Exception
                            _Exceptions.Add(ex)
                        End Try
                    Case RunState.TargetMailboxNotReady
                        ' FailMailbox starts False and becomes True only when the saved not-ready
                        ' time is old enough.
                        Dim lastNotReady As Date, FailMailbox As Boolean
                        Using fp As Ellerix.TORRADORCommon.FileProps = New Ellerix.TORRADORCommon.FileProps(Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
                            fp.GetDatafromFile(False)
                            ' LASTNOTREADYDATETIME marks the first not-ready result and is not
                            ' removed in this method, so elapsed time is measured from that first
                            ' attempt. With a setting of 60: a first not-ready result at 10:00
                            ' stores 10:00, and a retry at 10:45 gives 45 minutes and is retried
                            ' again. A retry at 11:05 gives 65, which is at least 60, so the
                            ' mailbox is failed.
                            If fp.HasProp("LASTNOTREADYDATETIME") Then
                                lastNotReady = CDate(fp.GetProp("LASTNOTREADYDATETIME"))
                                Dim notReadyTime As TimeSpan = Date.Now.Subtract(lastNotReady)
                                ' The setting is compared directly with TotalMinutes, so its value
                                ' must convert to a number. The same setting is read again for the
                                ' failure message below.
                                If notReadyTime.TotalMinutes >= ObtainAppSetting("NotReadyTimeToFailInMinutes", AppSettingType.General, "Control", False, "") Then FailMailbox = True
                            Else
                                fp.SetProp("LASTNOTREADYDATETIME", Date.Now)
                                fp.WriteDataToFIle()
                            End If
                        End Using
                        ' Below the limit the object is only reported as not ready, and its stored
                        ' state stays as it was so it is attempted again.
                        If FailMailbox = False Then
                            StatusEvent(Selection, "The target mailbox is not yet ready for logins, the Migration Console will automatically make another attempt to migrate this mailbox.\nNo user Interaction is required.\nOften this is a indicator that the mailbox has not been provisioned yet in exchange.\nNetwork topology and replication are often related to such delays.".Replace("\n", vbCrLf), True, 1100, Nothing)
                            Try
                                Dim eventStatus As New MigrationEventStatus
                                eventStatus.HasError = False
                                eventStatus.Errors.AllErrors = ReturnCleanArraylist(_Exceptions, _TaskID)
                                eventStatus.User_Details.UserDisplayName = CType(Selection.SourceRecipient(), DomainObjects.Recipient).DisplayName
                                eventStatus.User_Details.UserSourceDN = CType(Selection.SourceRecipient(), DomainObjects.Recipient).DN
                                eventStatus.Status = "Mailbox not ready for logins at this time.  Will Retry."
                                eventStatus.StatusType = MigrationEventStatus.StatusEventType.microsoft_RPC_Message_MAPI_E_INTERFACE_NOT_SUPPORTED
                                RaiseEvent Migration_Failed(eventStatus)
                            Catch ex As Exception
                                _Exceptions.Add(ex)
                            End Try
                        Else
                            ' The comparison with Nothing tests against the default Date value, so
                            ' the last error is saved only when some code in this run recorded
                            ' one.
                            If _LastErrorTime <> Nothing Then
                                Using fp As Ellerix.TORRADORCommon.FileProps = New Ellerix.TORRADORCommon.FileProps(Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
                                    fp.GetDatafromFile(False)
                                    fp.SetProp("LastErrorMessage", _LastErrorMessage)
                                    fp.SetProp("LastErrorTime", _LastErrorTime)
                                    fp.WriteDataToFIle()
                                End Using
                            End If
                            StatusEvent(Selection, "This object has been in a not ready state for more than " & ObtainAppSetting("NotReadyTimeToFailInMinutes", AppSettingType.General, "Control", False, "").ToString() & " minutes based on the registry setting of 'NotReadyTimeToFailInMinutes' being set of using the default value of 60. This object will now be marked as failed as too much time has elapsed and the object is not becoming ready. Please check the logs to determine the objects status.", True, 107, Nothing)
                            Try
                                Dim eventStatus As New MigrationEventStatus
                                eventStatus.HasError = True
                                eventStatus.Errors.AllErrors = ReturnCleanArraylist(_Exceptions, _TaskID)
                                eventStatus.User_Details.UserDisplayName = CType(Selection.SourceRecipient(), DomainObjects.Recipient).DisplayName
                                eventStatus.User_Details.UserSourceDN = CType(Selection.SourceRecipient(), DomainObjects.Recipient).DN
                                eventStatus.Status = STR_MigrationFailed
                                eventStatus.StatusType = MigrationEventStatus.StatusEventType.microsoft_rpc_Message_MAPI_E_NOT_FOUND
                                RaiseEvent Migration_Failed(eventStatus)
                            Catch ex As Exception
                                _Exceptions.Add(ex)
                            End Try
                            ' Only this expired branch changes the stored state for a not-ready
                            ' mailbox.
                            Selection.MigratedState.CurrentState = MigrationState.MigrationErrors
                            Selection.MigratedState.Migrated = False
                            Selection.MigratedState.DateLastMigrated = Date.Now
                        End If
                    Case RunState.Ex2007EnvironmentNotReadyForMailbox
                        StatusEvent(Selection, "The target environment is not yet ready for mailbox creation.  This is typically because of a replication delay between DCs and GCs. The Migration Console will automatically make another attempt to migrate this mailbox.\nNo user Interaction is required.".Replace("\n", vbCrLf), True, 1102, Nothing)
                        Try
                            Dim eventStatus As New MigrationEventStatus
                            eventStatus.HasError = False
                            eventStatus.Errors.AllErrors = ReturnCleanArraylist(_Exceptions, _TaskID)
                            eventStatus.User_Details.UserDisplayName = CType(Selection.SourceRecipient(), DomainObjects.Recipient).DisplayName
                            eventStatus.User_Details.UserSourceDN = CType(Selection.SourceRecipient(), DomainObjects.Recipient).DN
                            eventStatus.Status = "The target environment is not yet ready for mailbox creation."
                            eventStatus.StatusType = MigrationEventStatus.StatusEventType.Microsoft_Management_Release_Projects_Mail_Exchange_IntSiteEndpoint_Change
                            RaiseEvent Migration_Failed(eventStatus)
                        Catch ex As Exception
                            _Exceptions.Add(ex)
                        End Try
                    Case RunState.NoLicense
                        ' A missing licence is raised as a warning, not an error. Its status text
                        ' is also stored as the last error so the .dat file shows why the object
                        ' stopped.
                        WarningEvent(Selection, "There are no licenses available for migration.  If you need more licenses please contact sales@vendor.example", 1)
                        Try
                            Dim eventStatus As New MigrationEventStatus
                            eventStatus.HasError = False
                            eventStatus.Errors.AllErrors = ReturnCleanArraylist(_Exceptions, _TaskID)
                            eventStatus.User_Details.UserDisplayName = CType(Selection.SourceRecipient(), DomainObjects.Recipient).DisplayName
                            eventStatus.User_Details.UserSourceDN = CType(Selection.SourceRecipient(), DomainObjects.Recipient).DN
                            eventStatus.Status = "No License are available for migration"
                            eventStatus.StatusType = MigrationEventStatus.StatusEventType.microsoft_rpc_Message_MAPI_E_MESSAGE_IN_MISSING_DOC
                            _LastErrorMessage = eventStatus.Status
                            _LastErrorTime = Date.Now
                            ' _LastErrorTime was just set to Date.Now, so this check always passes
                            ' and the message is always written.
                            If _LastErrorTime <> Nothing Then
                                Using fp As Ellerix.TORRADORCommon.FileProps = New Ellerix.TORRADORCommon.FileProps(Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
                                    fp.GetDatafromFile(False)
                                    fp.SetProp("LastErrorMessage", _LastErrorMessage)
                                    fp.SetProp("LastErrorTime", _LastErrorTime)
                                    fp.WriteDataToFIle()
                                End Using
                            End If
                            RaiseEvent Migration_Failed(eventStatus)
                        Catch ex As Exception
                            _Exceptions.Add(ex)
                        End Try

                    Case RunState.CanceledByScript
                        ' The fixed cancel message is written only when an error time already
                        ' exists for this run. The removal markers below are written either way.
                        If _LastErrorTime <> Nothing Then
                            Using fp As Ellerix.TORRADORCommon.FileProps = New Ellerix.TORRADORCommon.FileProps(Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
                                fp.GetDatafromFile(False)
                                fp.SetProp("LastErrorMessage", "Mailbox was canceled by result of a script")
                                fp.SetProp("LastErrorTime", Date.Now)
                                fp.WriteDataToFIle()
                            End Using
                        End If
                        ' RemovedFromMigration and its original-state marker put the object into
                        ' the removed state in the .dat file, matching the CurrentState set in
                        ' memory further down.
                        Using fp As Ellerix.TORRADORCommon.FileProps = New Ellerix.TORRADORCommon.FileProps(Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
                            fp.GetDatafromFile(False)
                            fp.SetProp("RemovedFromMigration", True)
                            fp.SetProp("RemovedFromMigrationOriginalState", ".MigrationFailed")
                            fp.WriteDataToFIle()
                        End Using
                        Try
                            Dim eventStatus As New MigrationEventStatus
                            ' Unlike the other payloads, this one leaves Errors.AllErrors unset.
                            eventStatus.HasError = False
                            eventStatus.User_Details.UserDisplayName = CType(Selection.SourceRecipient(), DomainObjects.Recipient).DisplayName
                            eventStatus.User_Details.UserSourceDN = CType(Selection.SourceRecipient(), DomainObjects.Recipient).DN
                            eventStatus.Status = "The selected mailbox was canceled by the result of a script." & _
                                        "  This mailbox will be placed in the 'Removed from Migration' state and will not be restarted unless included in the batch again." & _
                                        "  'Removed' mailboxes can be re-processed from the console by right-click."
                            eventStatus.StatusType = MigrationEventStatus.StatusEventType.microsoft_rpc_Message_MAPI_E_UNKNOWN_ENTRYID
                            RaiseEvent Migration_Failed(eventStatus)
                        Catch ex As Exception
                            _Exceptions.Add(ex)
                        End Try
                        Selection.MigratedState.CurrentState = MigrationState.RemovedFromMigration
                        Selection.MigratedState.Migrated = False
                        Selection.MigratedState.DateLastMigrated = Date.Now
                    Case RunState.Failed
                        If _LastErrorTime <> Nothing Then
                            Using fp As Ellerix.TORRADORCommon.FileProps = New Ellerix.TORRADORCommon.FileProps(Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
                                fp.GetDatafromFile(False)
                                fp.SetProp("LastErrorMessage", _LastErrorMessage)
                                fp.SetProp("LastErrorTime", _LastErrorTime)
                                fp.WriteDataToFIle()
                            End Using
                        End If
                        ' A plain Failed result is reported without any rollback, even when
                        ' _RollBackProps holds data.
                        StatusEvent(Selection, STR_MigrationJobFailed, True, 106, Nothing)
                        Try
                            Dim eventStatus As New MigrationEventStatus
                            eventStatus.HasError = True
                            eventStatus.Errors.AllErrors = ReturnCleanArraylist(_Exceptions, _TaskID)
                            eventStatus.User_Details.UserDisplayName = CType(Selection.SourceRecipient(), DomainObjects.Recipient).DisplayName
                            eventStatus.User_Details.UserSourceDN = CType(Selection.SourceRecipient(), DomainObjects.Recipient).DN
                            eventStatus.Status = STR_MigrationFailed
                            eventStatus.StatusType = MigrationEventStatus.StatusEventType.microsoft_rpc_Message_MAPI_E_NOT_FOUND
                            RaiseEvent Migration_Failed(eventStatus)
                        Catch ex As Exception
                            _Exceptions.Add(ex)
                        End Try
                        Selection.MigratedState.CurrentState = MigrationState.MigrationErrors
                        Selection.MigratedState.Migrated = False
                        Selection.MigratedState.DateLastMigrated = Date.Now
                    Case RunState.Failed_RollBack
                        If _LastErrorTime <> Nothing Then
                            Using fp As Ellerix.TORRADORCommon.FileProps = New Ellerix.TORRADORCommon.FileProps(Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
                                fp.GetDatafromFile(False)
                                fp.SetProp("LastErrorMessage", _LastErrorMessage)
                                fp.SetProp("LastErrorTime", _LastErrorTime)
                                fp.WriteDataToFIle()
                            End Using
                        End If

                        Try
                            ' Rollback runs only when _RollBackProps exists and the scenario is
                            ' not CrossPremToO365. Otherwise the result is reported like Failed.
                            ' Both paths end in MigrationErrors with Migrated False.
                            If _RollBackProps IsNot Nothing AndAlso MigrationPackage.CurrentMigrationScenario <> MigrationScenario.CrossPremToO365 Then
                                StatusEvent(Selection, STR_StartingRollBackActions, False, 988, Nothing)
                                ' If DoRollBack throws, control jumps to the Catch that logs
                                ' STR_RollBackActionsFailed. No Migration_Failed event is raised
                                ' then, and MigratedState is not changed on this attempt.
                                DoRollBack(Selection)
                                StatusEvent(Selection, STR_CompletedRollBackActions, False, 990, Nothing)
                                StatusEvent(Selection, STR_MigrationJobFailedWithRollBack, True, 107, Nothing)

                                Try
                                    Dim eventStatus As New MigrationEventStatus
                                    eventStatus.HasError = True
                                    eventStatus.Errors.AllErrors = ReturnCleanArraylist(_Exceptions, _TaskID)
                                    eventStatus.User_Details.UserDisplayName = CType(Selection.SourceRecipient(), DomainObjects.Recipient).DisplayName
                                    eventStatus.User_Details.UserSourceDN = CType(Selection.SourceRecipient(), DomainObjects.Recipient).DN
                                    eventStatus.Status = STR_MigrationFailed
                                    eventStatus.StatusType = MigrationEventStatus.StatusEventType.microsoft_RPC_Message_MAPI_E_CALL_FAILED
                                    RaiseEvent Migration_Failed(eventStatus)
                                Catch ex As Exception
                                    _Exceptions.Add(ex)
                                End Try
                                Selection.MigratedState.CurrentState = MigrationState.MigrationErrors
                                Selection.MigratedState.Migrated = False
                                Selection.MigratedState.DateLastMigrated = Date.Now
                            Else
                                StatusEvent(Selection, STR_MigrationJobFailed, True, 106, Nothing)
                                Try
                                    Dim eventStatus As New MigrationEventStatus
                                    eventStatus.HasError = True
                                    eventStatus.Errors.AllErrors = ReturnCleanArraylist(_Exceptions, _TaskID)
                                    eventStatus.User_Details.UserDisplayName = CType(Selection.SourceRecipient(), DomainObjects.Recipient).DisplayName
                                    eventStatus.User_Details.UserSourceDN = CType(Selection.SourceRecipient(), DomainObjects.Recipient).DN
                                    eventStatus.Status = STR_MigrationFailed
                                    eventStatus.StatusType = MigrationEventStatus.StatusEventType.microsoft_rpc_Message_MAPI_E_NOT_FOUND
                                    RaiseEvent Migration_Failed(eventStatus)
                                Catch ex As Exception
                                    _Exceptions.Add(ex)
                                End Try
                                Selection.MigratedState.CurrentState = MigrationState.MigrationErrors
                                Selection.MigratedState.Migrated = False
                                Selection.MigratedState.DateLastMigrated = Date.Now
                            End If

                        Catch ex As Exception
                            ErrorEvent(Selection, STR_RollBackActionsFailed, ex, True)
                        End Try
                    Case RunState.OK
                        StatusEvent(Selection, STR_MigrationJobCompleted, True, 105, Nothing)

                        Dim completedStatus As New MigrationEventStatus
                        Try
                            completedStatus.HasError = False
                            completedStatus.Errors.AllErrors = ReturnCleanArraylist(_Exceptions, _TaskID)
                            completedStatus.User_Details.UserDisplayName = CType(Selection.SourceRecipient(), DomainObjects.Recipient).DisplayName
                            completedStatus.User_Details.UserSourceDN = CType(Selection.SourceRecipient(), DomainObjects.Recipient).DN
                            ' Legacy DNs of both mailboxes are added only when folder and data
                            ' migration was selected and both mailbox objects came back from the
                            ' scenario. Otherwise this code leaves those fields unset.
                            If _MigrationPackage.UISettings.UIDataMigrationOptions.MigrateMailboxFoldersAndData Then
                                If targetMailbox IsNot Nothing AndAlso sourceMailbox IsNot Nothing Then
                                    completedStatus.User_Details.TargetUserLegacyExchangeDN = targetMailbox.MailboxDN
                                    completedStatus.User_Details.TargetServerLegacyExchangeDN = targetMailbox.MailboxServerDN
                                    completedStatus.User_Details.SourceServerLegacyExchangeDN = sourceMailbox.MailboxServerDN
                                    completedStatus.User_Details.SourceUserLegacyExchangeDN = sourceMailbox.MailboxDN
                                End If

                            End If
                            completedStatus.Status = "Migration Completed"
                            completedStatus.StatusType = MigrationEventStatus.StatusEventType.Microsoft_Management_Release_Projects_Mail_Exchange_IntSiteEndpoint_Add
                            RaiseEvent Migration_Completed(completedStatus)
                        Catch ex As Exception
                            _Exceptions.Add(ex)
                        End Try
                        Try
                            ' Licence handling runs after the completion event has been raised.
                            ' Under an attached debugger all of it is skipped and licManager and
                            ' lic stay unassigned. The later test of Debugger.IsAttached repeats
                            ' the check, so neither variable is used in that case.
                            Dim licManager As Modioti.Dmett, lic As Modioti.LicenseResponse
                            If Not System.Diagnostics.Debugger.IsAttached Then
                                ' DataOnly uses a different licence manager name from the other
                                ' scenarios. The remaining logic is the same in both branches.
                                If _MigrationPackage.CurrentMigrationScenario = MigrationScenario.DataOnly Then
                                    licManager = New Modioti.Dmett("Ellerix", "ExpressMigrationManager")
                                    lic = licManager.GetCurrentLicense()
                                    If ObtainAppSetting("SkipLicenseInDryRunMode", AppSettingType.Control, "Control", False, "") = True Then
                                        ' The pattern matches any of the listed words anywhere in
                                        ' the licence type, ignoring case, so "Trial30" or "EVAL"
                                        ' match and "Standard" does not. SkipLicense becomes True
                                        ' only when SkipLicenseInDryRunMode is on, the licence
                                        ' type does not match, and the batch runs in dry-run mode.
                                        If Not Regex.IsMatch(lic.LicenseType, "evaluation|eval|trial|demo|test", RegexOptions.IgnoreCase) Then
                                            If _MigrationPackage.IsDryRunMode Then
                                                SkipLicense = True
                                            End If
                                        End If
                                    End If
                                Else
                                    licManager = New Modioti.Dmett("Ellerix", "MailboxMigrationManager")
                                    lic = licManager.GetCurrentLicense()
                                    If ObtainAppSetting("SkipLicenseInDryRunMode", AppSettingType.Control, "Control", False, "") = True Then
                                        If Not Regex.IsMatch(lic.LicenseType, "evaluation|eval|trial|demo|test", RegexOptions.IgnoreCase) Then
                                            If _MigrationPackage.IsDryRunMode Then
                                                SkipLicense = True
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                            ' This method never sets SkipLicense back to False, so its value on
                            ' entry also counts here.
                            If Not SkipLicense AndAlso Not Debugger.IsAttached Then
                                If _MigrationPackage.CurrentMigrationScenario = MigrationScenario.DataOnly Then
                                    If Not Regex.IsMatch(lic.LicenseType, "evaluation|eval|trial|demo|test", RegexOptions.IgnoreCase) Then
                                        If licManager.MaxCount = Long.MaxValue Then
                                            licManager.MaxCount -= 1
                                        End If
                                    End If
                                    ' The total-licence performance counter is updated only when
                                    ' counters are installed and that key exists. The count is
                                    ' then passed with WizardHostDNPath and the target domain
                                    ' controller to DoLicUpdateInAD. CInt throws OverflowException
                                    ' for a count above Integer.MaxValue, and the Catch adds that
                                    ' to _Exceptions.
                                    If _PerfCountersInstalled AndAlso _PerfCounters.ContainsKey(EnumAndConstant.PerfCounter_TotalLicenses) Then
                                        _PerfCounters(EnumAndConstant.PerfCounter_TotalLicenses).rawvalue = licManager.MaxCount
                                    End If
                                    DoLicUpdateInAD(_MigrationPackage.WizardHostDNPath, _MigrationPackage.TargetEnvironment.DomainController, CInt(licManager.MaxCount))
                                Else
                                    If Not Regex.IsMatch(lic.LicenseType, "evaluation|eval|trial|demo|test", RegexOptions.IgnoreCase) Then
                                        If licManager.MaxCount = Long.MaxValue Then
                                            licManager.MaxCount -= 1
                                        End If
                                    End If
                                    If _PerfCountersInstalled AndAlso _PerfCounters.ContainsKey(EnumAndConstant.PerfCounter_TotalLicenses) Then
                                        _PerfCounters(EnumAndConstant.PerfCounter_TotalLicenses).rawvalue = licManager.MaxCount
                                    End If
                                    DoLicUpdateInAD(_MigrationPackage.WizardHostDNPath, _MigrationPackage.TargetEnvironment.DomainController, CInt(licManager.MaxCount))
                                End If
                            End If
                        Catch ex As Exception
                            _Exceptions.Add(ex)
                        End Try
                        ' The object is marked migrated even if building the completion event or
                        ' the licence work failed, because both sit in their own Try blocks.
                        Selection.MigratedState.CurrentState = MigrationState.Migrated
                        Selection.MigratedState.Migrated = True
                        Selection.MigratedState.DateLastMigrated = Date.Now
                End Select
            Catch Ex As Exception
                ' Exceptions from the result handling itself are logged and collected, and
                ' execution then continues into cleanup.
                ErrorEvent(Selection, STR_AMajorExceptionOccurredDuringTheMigrationPleaseC, Ex, True)
                _Exceptions.Add(Ex)
            End Try
        Else
            Try
                ' With DumpAllExceptionsToDisk on, the exceptions collected so far are appended to
                ' AllExceptions.txt in the application folder. Each is preceded by the current
                ' time and followed by an "End Of Exception" line. Write failures are ignored so
                ' the NotSupportedException below is still thrown.
                If ObtainAppSetting("DumpAllExceptionsToDisk", AppSettingType.Control, "Control", False, "") Then
                    Dim exceptionText As New StringBuilder
                    If _Exceptions IsNot Nothing Then
                        For Each excep As Exception In _Exceptions
                            exceptionText.AppendLine(Date.Now.ToString)
                            exceptionText.AppendLine(excep.ToString)
                            exceptionText.AppendLine("End Of Exception")
                        Next
                        If exceptionText.Length <> 0 Then File.AppendAllText(My.Application.Info.DirectoryPath & "\AllExceptions.txt", exceptionText.ToString)
                    End If
                End If
            Catch ex As Exception
            End Try
            ' Throwing here means none of the cleanup below runs for a null Selection, and
            ' _Exceptions is not cleared.
            Throw New NotSupportedException(STR_SelectionMustBeValidInTheCollection)
        End If
        Try
            ' Each cleanup step sits in its own Try, so one failure does not skip the steps after
            ' it.
            ResetRegistryPopulateKey()
        Catch ex As Exception
            _Exceptions.Add(ex)
        End Try
        _CurrentSelection = Nothing
        Try
            ' DNSHijackEnabled is switched off before the MAPI object is disposed. If Dispose
            ' throws, the assignment to Nothing is skipped, the field keeps its reference, and the
            ' error is not collected.
            If _MapiClass IsNot Nothing Then
                _MapiClass.DNSHijackEnabled = False
                _MapiClass.Dispose()
            End If
            _MapiClass = Nothing
        Catch ex As Exception
        End Try
        Try
            Try

                ' Releasing _SobDelegates keeps the next object from seeing the value held for
                ' this one.
                _SobDelegates = Nothing
            Catch ex As Exception
                _Exceptions.Add(ex)
            End Try
            Try
                ' The target and source recipients' directory objects are closed and then disposed
                ' in separate blocks, and each failure is added to _Exceptions.
                If Selection.TargetRecipient.CurrentDirectoryObject IsNot Nothing Then
                    Selection.TargetRecipient.CurrentDirectoryObject.Close()
                    Selection.TargetRecipient.CurrentDirectoryObject.Dispose()
                End If
            Catch ex As Exception
                _Exceptions.Add(ex)
            End Try
            Try
                If Selection.SourceRecipient.CurrentDirectoryObject IsNot Nothing Then
                    Selection.SourceRecipient.CurrentDirectoryObject.Close()
                    Selection.SourceRecipient.CurrentDirectoryObject.Dispose()
                End If
            Catch ex As Exception
                _Exceptions.Add(ex)
            End Try
            Try
                ' The coexistence object is released only when HasSourceContact is set, and the
                ' property is then cleared so it is not reused. Errors in this block are not
                ' recorded.
                If Selection.TargetRecipient.HasSourceContact Then
                    Selection.TargetRecipient.CurrentCoexistanceObject.Close()
                    Selection.TargetRecipient.CurrentCoexistanceObject.Dispose()
                    Selection.TargetRecipient.CurrentCoexistanceObject = Nothing
                End If
            Catch ex As Exception
            End Try
            ' Clear empties the collection but keeps it non-null, so the next object starts with
            ' no rollback properties carried over from this one.
            If _RollBackProps IsNot Nothing Then _RollBackProps.Clear()
        Catch ex As Exception
        End Try

        ' Each helper is set to Nothing only after its Dispose succeeds. A throwing Dispose leaves
        ' the field as it was.
        If _Exchange10Helper IsNot Nothing Then
            Try
                _Exchange10Helper.Dispose()
                _Exchange10Helper = Nothing
            Catch ex As Exception
            End Try

        End If
        If _Exchange10SourceHelper IsNot Nothing Then
            Try
                _Exchange10SourceHelper.Dispose()
                _Exchange10SourceHelper = Nothing
            Catch ex As Exception
            End Try

        End If
        Try
            ' The per-object dump writes every collected exception between separator lines. It
            ' goes to a file under the user's Documents folder, in Migration Logs, then DryRun or
            ' Production depending on the batch mode, then InternalExceptions. Nothing is written
            ' when the list is empty.
            If ObtainAppSetting("DumpAllExceptionsToDisk", AppSettingType.Control, "Control", False, "") Then
                Dim exceptionText As New StringBuilder
                If _Exceptions IsNot Nothing AndAlso Not _Exceptions.Count = 0 Then
                    For Each excep As Exception In _Exceptions
                        exceptionText.AppendLine("=====================================================")
                        exceptionText.AppendLine(excep.ToString)
                        exceptionText.AppendLine("=====================================================")
                        exceptionText.AppendLine()
                    Next

                    Dim strDocsFolderPath As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments
                    ' The name combines the recipient's display name and primary SMTP address.
                    ' Because AppendAllText appends, each recipient gets one file that collects
                    ' exceptions across attempts.
                    Dim strFileName As String = String.Format("{0} ({1}).IEX.txt", CType(Selection.SourceRecipient(), DomainObjects.Recipient).DisplayName, CType(Selection.SourceRecipient(), DomainObjects.Recipient).PrimarySmtp(False))
                    If strFileName.Length + 5 + strDocsFolderPath.Length > 260 Then
                        Dim excessLength As Integer = CType(strFileName.Length + 5 + strDocsFolderPath - 260, Int32)
                        If CType(Selection.SourceRecipient(), DomainObjects.Recipient).DisplayName > excessLength Then

                        End If
                    End If
                    ' Characters not allowed in file names become spaces, while "@" and "." are
                    ' allowed and stay.
                    For Each invalidChar As Char In Path.GetInvalidFileNameChars()
                        strFileName = strFileName.Replace(invalidChar, " ")
                    Next
                    ' For a dry run with Documents at C:\Users\op\Documents, the result is
                    ' C:\Users\op\Documents\Migration Logs\DryRun\InternalExceptions\ followed by
                    ' the file name.
                    Dim ExceptionFile As String = String.Format("{0}\Migration Logs\" & IIf(MigrationPackage.IsDryRunMode, "DryRun\", "Production\") & "InternalExceptions\{1}", strDocsFolderPath, strFileName)

                    ' If the folder cannot be created, the reason goes to UnhandledExceptions.txt
                    ' in the application folder, with the namespace prefix in the stack trace
                    ' replaced by "Application" regardless of case. The AppendAllText below then
                    ' fails, and the empty Catch ignores it.
                    If Not Directory.Exists(Path.GetDirectoryName(ExceptionFile)) Then
                        Try
                            Directory.CreateDirectory(Path.GetDirectoryName(ExceptionFile))
                        Catch ex As Exception
                            File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - Current Method: Migration.MigrateObject" & vbCrLf & vbTab & ex.Message & vbCrLf & Replace(ex.StackTrace, "Ellerix", "Application", , , CompareMethod.Text) & vbCrLf & vbCrLf)
                        End Try
                    End If
                    File.AppendAllText(ExceptionFile, exceptionText.ToString)
                End If
            End If
        Catch
        End Try
        ' _Exceptions is emptied at the end of every non-null run, so ReturnCleanArraylist and the
        ' dumps for the next object see only that object's exceptions.
        _Exceptions.Clear()

    End Sub

#End Region

End Class
