' Turns the end of one mailbox migration into reports and package-file state changes, and also
' handles cancel polling and folder progress. DoFinalStatsAndMetrics reads the package's .dat side
' file and the current selection, computes durations and throughput, and builds a tab-separated
' row in the _summaryData field. It writes key counts back to the same .dat file and then hands
' the stats to DoSummary. DoSummary appends that row to a daily summary file under a named lock
' and queues the stats record. DoFileRename gives the package file a new extension that matches
' the final status, then releases performance counters and the mail slot and allows the form to
' close. Option Compare Text makes the = and <> string comparisons in this file case-insensitive.
Option Compare Text

Imports System.IO
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon.EnumAndConstant
Imports Ellerix.CommonClasses.Logging.HTML
Imports Ellerix.CommonClasses.MailSlots

Partial Public Class FrmUI
    Inherits ComponentFactory.Krypton.Toolkit.KryptonForm

    ''' <summary>
    ''' Gathers counts saved earlier in the .dat file, values from the selection and the form's
    ''' counters, and the derived rates, into one MigStats. When IsFailed is True the .dat file is
    ''' still updated, but no summary row, cutover row or queued stats record is produced.
    ''' </summary>
    Private Sub DoFinalStatsAndMetrics(sel As MigrationSelection, Optional IsFailed As Boolean = False)
        Dim stats As New EllerixADHelperClass.EllerixADHelper.MigStats
        ' The side file sits beside the migration package with the same base name and a .dat
        ' extension. DoFileRename reads the same file.
        Dim dataFilePath As String = IO.Path.ChangeExtension(Me._MigPackageFileLocation, ".dat")
        Dim StageTwoCompleted As Boolean = False

        ' This read pass opens the file with True as the second argument. The write pass further
        ' down uses False.
        Using DataStoreForThisMigPackage As New FileProps(dataFilePath, True)
            DataStoreForThisMigPackage.GetDatafromFile()
            If DataStoreForThisMigPackage IsNot Nothing Then
                ' Every key is optional, so a missing one leaves that MigStats member at its
                ' default, for example zero counts or an empty server name.
                If DataStoreForThisMigPackage.HasProp("MetricsSourceCountBefore") Then stats.TotalSourceItems = CType(DataStoreForThisMigPackage.GetProp("MetricsSourceCountBefore"), Long)
                If DataStoreForThisMigPackage.HasProp("MetricsSourceCountAfter") Then stats.TotalSourceItemsAfter = CType(DataStoreForThisMigPackage.GetProp("MetricsSourceCountAfter"), Long)

                If DataStoreForThisMigPackage.HasProp("MetricsTargetCountBefore") Then stats.TotalTargetItems = CType(DataStoreForThisMigPackage.GetProp("MetricsTargetCountBefore"), Long)
                If DataStoreForThisMigPackage.HasProp("MetricsTargetCountAfter") Then stats.TotalTargetItemsAfter = CType(DataStoreForThisMigPackage.GetProp("MetricsTargetCountAfter"), Long)

                If DataStoreForThisMigPackage.HasProp("MetricsItemsCopied") Then stats.ItemsMigrated = CType(DataStoreForThisMigPackage.GetProp("MetricsItemsCopied"), Long)
                If DataStoreForThisMigPackage.HasProp("MetricsDetailFile") Then stats.DetailFilePath = CType(DataStoreForThisMigPackage.GetProp("MetricsDetailFile"), String)

                If DataStoreForThisMigPackage.HasProp("SourceServer") Then stats.SourceExSvr = CType(DataStoreForThisMigPackage.GetProp("SourceServer"), String)
                If DataStoreForThisMigPackage.HasProp("TargetMailboxStore") Then stats.TargetDataBase = CType(DataStoreForThisMigPackage.GetProp("TargetMailboxStore"), String)
                If DataStoreForThisMigPackage.HasProp("TargetExchServer") Then stats.TargetExchServer = CType(DataStoreForThisMigPackage.GetProp("TargetExchServer"), String)
                ' Only the presence of the key counts here, not its stored value. DoFileRename
                ' adds this key once a background migration finishes with no skipped items.
                If DataStoreForThisMigPackage.HasProp("StageTwoCompleted") Then StageTwoCompleted = True
            End If
        End Using

        If Me._UsePlainTextLogging Then
            stats.LogFileName = Me.logFileName
        Else
            ' String.Replace is ordinal and case-sensitive even under Option Compare Text, so only
            ' a lowercase ".txt" becomes ".html".
            stats.LogFileName = Me.logFileName.Replace(".txt", ".html")
        End If
        ' When the target has no stored AD GUID, a fresh random one is used so the record still
        ' has an identifier. DoFileRename leaves it at its default instead.
        If sel.TargetRecipient.AdditionalProperties.ContainsKey("GUIDasGUID") = False Then
            stats.TargetUserADGUID = Guid.NewGuid
        Else
            stats.TargetUserADGUID = CType(sel.TargetRecipient.AdditionalProperties.Item("GUIDasGUID"), Guid)
        End If

        stats.BytesMigrated = _bytesMigrated
        stats.ItemsSkipped = _ItemsSkipped
        stats.BatchGUID = Me.MigPackage.BatchGUID
        stats.MigEnded = DateTime.Now
        stats.MigStarted = sel.MigratedState.LastMigrationStartTime
        stats.BatchPath = IO.Path.GetDirectoryName(Me._MigPackageFileLocation)
        stats.BatchName = Me.MigPackage.BatchName
        stats.DisplayName = sel.SourceRecipient.DisplayName
        stats.Email = sel.SourceRecipient.PrimarySmtp(True)
        stats.Isbackground = Me.MigPackage.UseBackgroundMigrator
        stats.MapiStart = sel.MigratedState.MapiStart
        stats.MapiStop = sel.MigratedState.MapiStop
        ' Starts as a plain completed migration and is downgraded on the next line for a
        ' background run whose second stage has not yet completed.
        stats.MigrationState = [Enum].GetName(GetType(MigrationState), EnumAndConstant.MigrationState.UserMigrationComplete)

        If _Migpackage.UseBackgroundMigrator AndAlso StageTwoCompleted = False Then
            stats.MigrationState = [Enum].GetName(GetType(MigrationState), EnumAndConstant.MigrationState.BackFillUserMigrationComplete)
        End If

        stats.SourceOrgGuid = Me.MigPackage.SourceEnvironment.ExchangeOrgInfo.OrgGUID
        stats.TargetOrgGuid = Me.MigPackage.TargetEnvironment.ExchangeOrgInfo.OrgGUID
        stats.SourceUserDN = sel.SourceRecipient.DN
        stats.TargetUserDN = sel.TargetRecipient.TargetDN
        stats.TotalSize = sel.SourceRecipient.TotalMailboxSize
        ' The elapsed wall-clock time is stored twice, once as a TimeSpan string such as
        ' "00:01:20" and once as total seconds such as "80".
        stats.MigrationDuration = stats.MigEnded.Subtract(stats.MigStarted).ToString
        stats.MigDurationTotalSec = stats.MigEnded.Subtract(stats.MigStarted).TotalSeconds.ToString
        stats.MapiDuration = stats.MapiStop.Subtract(stats.MapiStart).ToString
        stats.MapiDurationTotalSec = stats.MapiStop.Subtract(stats.MapiStart).TotalSeconds.ToString
        stats.IsDryRun = _IsDryRun
        ' The MAPI window is the divisor for all three rates below, so the rates measure transfer
        ' time rather than the whole run.
        Dim MapiDuration As TimeSpan = stats.MapiStop.Subtract(stats.MapiStart)
        If stats.BytesMigrated <> 0 Then
            Try
                Dim bits As Long = stats.BytesMigrated * 8
                ' Average rate in megabits per second. For example, 10,485,760 bytes over 80 s
                ' gives 83,886,080 bits, then 1,048,576 bits/s, then 1 after two divisions by
                ' 1024.
                stats.AVgBPs = bits / MapiDuration.TotalSeconds / 1024 / 1024
                ' MaxBps is copied from _MaxBPS on every branch, so only the average depends on
                ' bytes having moved.
                stats.MaxBps = _MaxBPS
            Catch ex As Exception
                stats.AVgBPs = 0
                stats.MaxBps = _MaxBPS
            End Try
        Else
            stats.MaxBps = _MaxBPS
        End If
        Try
            ' Kilobits per second. For example, 10,485,760 bytes is 10,240 KB, which over 80 s is
            ' 128 KB/s, and times 8 gives 1,024.
            If stats.BytesMigrated <> 0 Then stats.KbitsSec = CType(((stats.BytesMigrated / 1024) / stats.MapiStop.Subtract(stats.MapiStart).TotalSeconds) * 8, Single)
        Catch ex As Exception
            'error will throw due to divide by zero or possible overflow exception..
            stats.KbitsSec = 0
        End Try
        Try
            ' Messages per second. For example, 400 items over 80 s gives 5.
            If stats.ItemsMigrated <> 0 Then stats.MessageSec = CType(stats.ItemsMigrated / stats.MapiStop.Subtract(stats.MapiStart).TotalSeconds, Single)
        Catch ex As Exception
            'error will throw due to divide by zero exception..
            stats.MessageSec = 0
        End Try

        ' Copies the final counts and end time back onto the selection so that later code working
        ' with this selection sees the same figures as the report.
        sel.SourceRecipient.ItemsSkipped = stats.ItemsSkipped
        sel.SourceRecipient.ItemsMigrated = stats.ItemsMigrated
        sel.SourceRecipient.BytesMigrated = stats.BytesMigrated
        sel.MigratedState.LastMigrationEndTime = stats.MigEnded

        ' _summaryData is a form field that DoSummary writes out as-is, so it must be rebuilt here
        ' before DoSummary is called.
        _summaryData = New Text.StringBuilder
        ' The appended values line up one-for-one with the 29 header columns that DoSummary
        ' writes, ending with a trailing tab. Adding or moving a field means changing that header
        ' in the same place.
        _summaryData.Append(stats.DisplayName).Append(vbTab).Append(stats.Email).Append(vbTab).Append(stats.SourceExSvr).Append(vbTab).Append(stats.TargetExchServer).Append(vbTab).Append(stats.TargetDataBase).Append(vbTab).Append(stats.TotalSourceItems).Append(vbTab).Append(stats.TotalSourceItemsAfter).Append(vbTab).Append(stats.TotalTargetItems).Append(vbTab).Append(stats.TotalTargetItemsAfter).Append(vbTab).Append(stats.TotalSize.ToString("N0")).Append(vbTab)
        _summaryData.Append(stats.ItemsMigrated).Append(vbTab).Append(stats.ItemsSkipped).Append(vbTab).Append(stats.BytesMigrated.ToString("N0")).Append(vbTab)
        _summaryData.Append(stats.MigStarted.ToString("MM-dd-yyyy hh:mm:ss tt")).Append(vbTab).Append(stats.MigEnded.ToString("MM-dd-yyyy hh:mm:ss tt")).Append(vbTab).Append(stats.MigrationDuration).Append(vbTab).Append(stats.MigDurationTotalSec).Append(vbTab)
        _summaryData.Append(stats.MapiStart.ToString("MM-dd-yyyy hh:mm:ss tt")).Append(vbTab).Append(stats.MapiStop.ToString("MM-dd-yyyy hh:mm:ss tt")).Append(vbTab).Append(stats.MapiDuration).Append(vbTab).Append(stats.MapiDurationTotalSec).Append(vbTab)
        _summaryData.Append(stats.KbitsSec.ToString("N2")).Append(vbTab)
        _summaryData.Append(stats.MessageSec.ToString("N2")).Append(vbTab)
        _summaryData.Append(stats.MaxBps.ToString).Append(vbTab)
        _summaryData.Append(stats.AVgBPs.ToString).Append(vbTab)
        _summaryData.Append(stats.IsDryRun.ToString).Append(vbTab)
        _summaryData.Append(stats.Isbackground.ToString).Append(vbTab)
        _summaryData.Append(stats.DetailFilePath).Append(vbTab)
        _summaryData.Append(My.Computer.Name).Append(vbTab)
        ' Reloads the file before setting values so that keys not touched here, such as the
        ' metrics and server names read above, survive the rewrite.
        Using DataStoreForThisMigPackage As New FileProps(dataFilePath, False)
            'Push important stats to this file for data transfer to webUI
            DataStoreForThisMigPackage.GetDatafromFile()
            DataStoreForThisMigPackage.SetProp("ItemsSkipped", stats.ItemsSkipped)
            DataStoreForThisMigPackage.SetProp("ItemsMigrated", stats.ItemsMigrated)
            ' Both keys get the same value. ItemsMigrated is also one of the keys DoFileRename
            ' needs before it can declare a background migration finished.
            DataStoreForThisMigPackage.SetProp("ItemsMigratedDuringLastAttempt", stats.ItemsMigrated)
            DataStoreForThisMigPackage.SetProp("BytesMigrated", stats.BytesMigrated)
            DataStoreForThisMigPackage.SetProp("Summary", _summaryData.ToString)
            DataStoreForThisMigPackage.SetProp("IsDryRun", stats.IsDryRun)
            DataStoreForThisMigPackage.SetProp("AvgBPS", stats.AVgBPs)
            DataStoreForThisMigPackage.SetProp("MaxBPS", stats.MaxBps)
            DataStoreForThisMigPackage.WriteDataToFIle()
        End Using
        stats.IsFailedStat = IsFailed
        ' One summary file per calendar day. The local short date has its slashes turned into
        ' underscores so it can be used in a file name.
        Dim summaryFn As String = String.Format("{0}\Migration Summary.{1}.tab", _migrationSummaries, Date.Now.ToShortDateString.Replace("/", "_"))
        If IsFailed = False Then DoSummary(summaryFn, stats)
        If IsFailed = False Then
            ' A cutover row is written only for background runs that have not finished stage two,
            ' which is the same condition that set BackFillUserMigrationComplete above.
            If _Migpackage.UseBackgroundMigrator AndAlso StageTwoCompleted = False Then
                ' A named lock, so writers using the same name append to the shared cutover file
                ' one at a time.
                Using CMutex As New EllerixMutex("Ellerix.BackFill.Write")
                    Dim fs As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Migration Summaries\Cutover_Summary_" & MigPackage.BatchName & ".tab"
                    Dim tw As StreamWriter = Nothing
                    Try
                        ' The header is written only when the file is first created, and later
                        ' runs append rows under it.
                        If Not File.Exists(fs) Then
                            tw = File.CreateText(fs)
                            tw.WriteLine("DisplayName" & ControlChars.Tab & "PrimarySmtp" & ControlChars.Tab & "TotalDaysMigrated" & ControlChars.Tab & "StartTime" & ControlChars.Tab & "EndTime" & ControlChars.Tab & "TotalDuration" & ControlChars.Tab & "TotalItemsMigrated" & ControlChars.Tab & "TotalItemsRemainingToBackfill" & ControlChars.Tab & "BytesMigrated" & ControlChars.Tab & "TotalMailboxSize" & ControlChars.Tab & "ConsoleHostName")
                        Else
                            tw = File.AppendText(fs)
                        End If
                        ' The column named TotalDaysMigrated receives the restricted-messages life
                        ' days setting, and TotalItemsRemainingToBackfill receives the
                        ' skipped-item count.
                        tw.WriteLine(stats.DisplayName & ControlChars.Tab & stats.Email & ControlChars.Tab & MigPackage.UISettings.UIDataMigrationOptions.RestrictedMessagesLifeDays.ToString & ControlChars.Tab & stats.MigStarted & ControlChars.Tab & stats.MigEnded & ControlChars.Tab & stats.MigrationDuration & ControlChars.Tab & stats.ItemsMigrated & ControlChars.Tab & stats.ItemsSkipped & ControlChars.Tab & stats.BytesMigrated & ControlChars.Tab & stats.TotalSize & ControlChars.Tab & My.Computer.Name)
                        tw.Flush()
                        tw.Close()
                    Catch exr As Exception
                        Try
                            ' Any failure while writing the row is logged to
                            ' UnhandledExceptions.txt in the application folder, with "Ellerix"
                            ' replaced by "Application" in the stack trace. A failure of that
                            ' logging is ignored.
                            File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - " & exr.Message & ControlChars.NewLine & Replace(exr.StackTrace, "Ellerix", "Application") & ControlChars.NewLine & ControlChars.NewLine)
                        Catch acr As Exception
                        End Try
                    Finally
                        If tw IsNot Nothing Then tw.Dispose()
                    End Try
                End Using
            End If
        End If
    End Sub
    ''' <summary>
    ''' Polls for a marker file named after the package with a .Cancel extension, so an outside
    ''' process can request a cancel by creating that file.
    ''' </summary>
    Private Sub DoCancelOperationCheck()
        Dim cancelOperation As String = IO.Path.GetDirectoryName(Me._MigPackageFileLocation) & "\" & IO.Path.GetFileNameWithoutExtension(Me._MigPackageFileLocation) & ".Cancel"
        If IO.File.Exists(cancelOperation) Then
            ' The button is disabled and relabelled before the event is raised, so the user cannot
            ' send a second request while cancellation runs.
            Me.btnCancel.Enabled = False
            Me.btnCancel.Text = "Canceled...please wait..."
            Me._CancelRequested = True
            RaiseEvent CancelRequested()
            Try
                ' While the marker cannot be deleted, every later call repeats this block,
                ' including raising CancelRequested again.
                IO.File.Delete(IO.Path.GetDirectoryName(Me._MigPackageFileLocation) & "\" & IO.Path.GetFileNameWithoutExtension(Me._MigPackageFileLocation) & ".Cancel")
            Catch ex As Exception
                'if the file can't be deleted, try again on the next loop
            End Try

        End If
    End Sub
    ''' <summary>
    ''' Called once per processed message. It advances the counter and shows the folder's progress
    ''' as a percentage next to the current folder name.
    ''' </summary>
    Private Sub DoFolderPercentage()
        _FolderMessagesProcessed += 1
        ' A folder with a zero message count shows only its name, with no percentage text.
        If _FolderMessageCount <> 0 AndAlso _FolderMessagesProcessed <> 0 Then
            Try
                ' Once more messages have been processed than were counted, the label stays at
                ' Pct100 instead of going past 100.
                If _FolderMessagesProcessed > _FolderMessageCount Then
                    Me.lblCurrentFolder.Values.ExtraText = Pct100
                Else
                    Dim pct As Double = (_FolderMessagesProcessed / _FolderMessageCount) * 100
                    If pct > 100 Then
                        Me.lblCurrentFolder.Values.ExtraText = Pct100
                    Else
                        ' For example, 25 of 200 messages gives 12.5, which is divided back to
                        ' 0.125 and formatted with "P" as about 12.50 % in the current culture.
                        ' PctValue is then cleared for the next call.
                        PctValue = (pct / 100).ToString("P")
                        Me.lblCurrentFolder.Values.ExtraText = PctValue
                        PctValue = String.Empty
                    End If
                End If


            Catch ex As Exception
                ' Any formatting failure falls back to showing only the folder name.
                Me.lblCurrentFolder.Text = CurFolder
                Me.lblCurrentFolder.Values.ExtraText = String.Empty
            End Try

        Else
            Me.lblCurrentFolder.Text = CurFolder
            Me.lblCurrentFolder.Values.ExtraText = String.Empty
        End If
    End Sub
    ''' <summary>
    ''' Appends the row already built in _summaryData, not anything derived from stats, to the daily
    ''' summary file. The stats object is used only for the queued record at the end.
    ''' </summary>
    Private Sub DoSummary(SFn As String, stats As EllerixADHelperClass.EllerixADHelper.MigStats)
        ' A named lock keeps concurrent writers from interleaving rows or both creating the
        ' header.
        Using cmutex As New MutexThis("Ellerix.MigrationSummary")
            ' SummaryDataWritten limits this form to one summary row. Later calls skip the file
            ' work but still queue the stats record below.
            If Me.SummaryDataWritten = False Then
                Dim tw As StreamWriter = Nothing
                Try
                    If Not File.Exists(SFn) Then
                        tw = File.CreateText(SFn)
                        ' These headers must match, in order, the 29 fields that
                        ' DoFinalStatsAndMetrics appends to _summaryData.
                        tw.WriteLine("DisplayName" & ControlChars.Tab & "PrimarySmtp" & ControlChars.Tab & "SourceExchangeServer" & ControlChars.Tab & "TargetExchangeServer" & ControlChars.Tab & "TargetMailboxStore" & ControlChars.Tab & "TotalSourceItemsInMailboxAtStart" & ControlChars.Tab & "TotalSourceItemsInMailboxAtEnd" & ControlChars.Tab & "TotalTargetItemsInMailboxAtStart" & ControlChars.Tab & "TotalTargetItemsInMailboxAtEnd" & ControlChars.Tab & "TotalMailboxSize" & ControlChars.Tab & "ItemsMigrated" & ControlChars.Tab & "ItemsSkipped" & ControlChars.Tab & "BytesMigrated" & ControlChars.Tab & "MigrationStarted" & ControlChars.Tab & "MigrationEnded" & ControlChars.Tab & "Duration_hh:mm:ss.s" & ControlChars.Tab & "Duration_in_Sec" & ControlChars.Tab & "MapiStart" & ControlChars.Tab & "MapiStop" & ControlChars.Tab & "Mapi_Duration_hh:mm:ss.s" & ControlChars.Tab & "Mapi_Duration_In_Sec" & ControlChars.Tab & "kb/s(kilobits)" & ControlChars.Tab & "Msg/s" & ControlChars.Tab & "Max_Mbs_Per_Sec" & ControlChars.Tab & "Avg_Mbs_Per_Sec" & ControlChars.Tab & "Dry Run Mode" & ControlChars.Tab & "IsBackFill" & ControlChars.Tab & "DetailMailboxStatsFile" & ControlChars.Tab & "ConsoleHostName")
                    Else
                        tw = File.AppendText(SFn)
                    End If
                    tw.WriteLine(_summaryData.ToString)
                    tw.Flush()
                    tw.Close()
                    tw.Dispose()
                    ' The flag is set only after a successful write, so a failed append can be
                    ' retried by a later call.
                    Me.SummaryDataWritten = True
                    If Me._UseEnterpriseLogsPath Then
                        ' Both the enterprise path and its Migration Summaries subfolder must
                        ' already exist, because nothing here creates them.
                        If Me._EnterpriseLogsPath <> String.Empty AndAlso Directory.Exists(Me._EnterpriseLogsPath) AndAlso Directory.Exists(Me._EnterpriseLogsPath & "\Migration Summaries") Then
                            Try
                                ' The copy path swaps the Documents folder prefix for the
                                ' enterprise path and adds the host name before .tab. For example,
                                ' "Migration Summary.X.tab" becomes "Migration
                                ' Summary.X.HOST.tab", so each console keeps its own copy.
                                Dim eFn As String = SFn.Replace(My.Computer.FileSystem.SpecialDirectories.MyDocuments, Me._EnterpriseLogsPath)
                                eFn = eFn.Replace(".tab", "." & My.Computer.Name & ".tab")
                                ' The whole local file overwrites the previous copy each time,
                                ' rather than only the new row being appended.
                                File.Copy(SFn, eFn, True)
                            Catch ex As Exception
                                Try
                                    File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - " & ex.Message & ControlChars.NewLine & Replace(ex.StackTrace, "Ellerix", "Application") & ControlChars.NewLine & ControlChars.NewLine)

                                Catch acr As Exception
                                End Try
                            End Try

                        End If

                    End If
                Catch ex As Exception
                    Try
                        File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - " & ex.Message & ControlChars.NewLine & Replace(ex.StackTrace, "Ellerix", "Application") & ControlChars.NewLine & ControlChars.NewLine)
                    Catch acr As Exception
                    End Try
                End Try
            End If
        End Using
        ' This runs outside the lock and the SummaryDataWritten guard, so every successful
        ' final-stats pass queues a record even when no row was written.
        If New CloundStatsQueue().SaveMetricsToQueue(stats) = False Then
            WriteToLog("Warining: Could not write stats record to the local disk for further processing..")
        End If
    End Sub

    ''' <summary>
    ''' Records the final status by giving the package file a new extension, queues a status record
    ''' for the web when cloud updates are on, and then releases resources so the form may close.
    ''' </summary>
    Private Sub DoFileRename(Status As MigrationEventStatus.StatusEventType, ForceToBottomofQueue As Boolean, Optional ProvisioningPassJustCompleted As Boolean = False)

        Dim MigPackageFileLocationRoot As String = System.IO.Path.GetFileNameWithoutExtension(Me._MigPackageFileLocation)
        ' The root is the package path without its extension, such as "dir\name", and each status
        ' appends its own extension to it.
        MigPackageFileLocationRoot = Path.GetDirectoryName(Me._MigPackageFileLocation) & "\" & MigPackageFileLocationRoot

        ' Only the first selection has its errors cleared, and this happens before any status is
        ' reported.
        Me._Migpackage.MigrationSelections(0).MigratedState.MigErrors.Clear()

        'Send a stats record to the cloud to correctly reflect the migration status on the web
        If Me.MigPackage.BatchInCloud AndAlso CType(HelperClass.ObtainAppSetting("UpdateMetricsToCloud", HelperClass.AppSettingType.MagicString, "Control", False, ""), Boolean) = True Then
            Dim stats As New EllerixADHelperClass.EllerixADHelper.MigStats
            ' When the target has no stored GUID the field keeps its default, unlike
            ' DoFinalStatsAndMetrics, which generates a new one.
            If Me.MigPackage.MigrationSelections.Item(0).TargetRecipient.AdditionalProperties.ContainsKey("GUIDasGUID") Then
                stats.TargetUserADGUID = CType(Me.MigPackage.MigrationSelections.Item(0).TargetRecipient.AdditionalProperties.Item("GUIDasGUID"), Guid)
            End If
            stats.Isbackground = Me.MigPackage.UseBackgroundMigrator
            stats.IsDryRun = Me.MigPackage.IsDryRunMode
            stats.SourceUserDN = Me.MigPackage.MigrationSelections.Item(0).SourceRecipient.DN
            stats.TargetUserDN = Me.MigPackage.MigrationSelections.Item(0).TargetRecipient.TargetDN
            stats.Email = Me.MigPackage.MigrationSelections.Item(0).SourceRecipient.PrimarySmtp(False)
            stats.DisplayName = Me.MigPackage.MigrationSelections.Item(0).SourceRecipient.DisplayName
            stats.SourceOrgGuid = Me.MigPackage.SourceEnvironment.ExchangeOrgInfo.OrgGUID
            stats.TargetOrgGuid = Me.MigPackage.TargetEnvironment.ExchangeOrgInfo.OrgGUID
            stats.BatchGUID = Me.MigPackage.BatchGUID
            stats.MigEnded = Date.Now
            stats.MigStarted = Me.MigPackage.MigrationSelections.Item(0).MigratedState.LastMigrationStartTime

            'The same data file is read in FrmUI.DoFinalStatsAndMetrics()
            Dim dataFilePath As String = IO.Path.ChangeExtension(Me._MigPackageFileLocation, ".dat")
            Using DataStoreForThisMigPackage As New FileProps(dataFilePath, True)
                DataStoreForThisMigPackage.GetDatafromFile()
                If DataStoreForThisMigPackage IsNot Nothing Then
                    If DataStoreForThisMigPackage.HasProp("SourceServer") Then stats.SourceExSvr = CType(DataStoreForThisMigPackage.GetProp("SourceServer"), String)
                    If DataStoreForThisMigPackage.HasProp("TargetMailboxStore") Then stats.TargetDataBase = CType(DataStoreForThisMigPackage.GetProp("TargetMailboxStore"), String)
                    If DataStoreForThisMigPackage.HasProp("TargetExchServer") Then stats.TargetExchServer = CType(DataStoreForThisMigPackage.GetProp("TargetExchServer"), String)
                End If
            End Using

            ' Only failure, failure with rollback and the two provisioned states queue a record
            ' here. A completed migration is reported through DoFinalStatsAndMetrics instead.
            Select Case Status
                Case MigrationEventStatus.StatusEventType.MigrationFailed
                    stats.MigrationState = [Enum].GetName(GetType(MigrationState), EnumAndConstant.MigrationState.UserMigrationFailed)
                    If New CloundStatsQueue().SaveMetricsToQueue(stats) = False Then
                        ' Only this branch sends its warning to the HTML loggers when plain-text
                        ' logging is off. The other branches always use WriteToLog.
                        Dim msg As Object = "Warning: Could not write stats record to the local disk for further processing.."
                        If Me._UsePlainTextLogging Then
                            WriteToLog(String.Format("[{0}] {1}", Date.Now, msg))
                        Else
                            Me.htmlLogger.LogError(msg)
                            If Me.remoteHtmlLogger Is Nothing = False Then Me.remoteHtmlLogger.LogError(msg)

                        End If

                    End If
                Case MigrationEventStatus.StatusEventType.MigrationFailed_WithRollBack
                    stats.MigrationState = [Enum].GetName(GetType(MigrationState), EnumAndConstant.MigrationState.UserMigrationFailedWithRollBack)
                    If New CloundStatsQueue().SaveMetricsToQueue(stats) = False Then
                        WriteToLog("Warning: Could not write stats record to the local disk for further processing..")
                    End If
                Case MigrationEventStatus.StatusEventType.ProvisioningPassComplete, MigrationEventStatus.StatusEventType.ProvisionedandReady
                    stats.MigrationState = [Enum].GetName(GetType(MigrationState), EnumAndConstant.MigrationState.UserMigrationReady)

                    If New CloundStatsQueue().SaveMetricsToQueue(stats) = False Then
                        WriteToLog("Warning: Could not write stats record to the local disk for further processing..")
                    End If
            End Select
        End If


        ' Maps each status to the new package extension. A status not listed here leaves the name
        ' unchanged, but the cleanup after the Select still runs.
        Select Case Status
            Case MigrationEventStatus.StatusEventType.MigrationFailed
                Me.RenameMP(MigPackageFileLocationRoot & ".MigrationFailed", ForceToBottomofQueue)
            Case MigrationEventStatus.StatusEventType.RemoveOnly
                'Request made to have this finished item simply removed from the preparation passes
                Me.RenameMP(MigPackageFileLocationRoot & ".RemovedFromMigration", False)
            Case MigrationEventStatus.StatusEventType.MigrationFailed_WithRollBack
                Me.RenameMP(MigPackageFileLocationRoot & ".MigrationFailed_WithRollBack", ForceToBottomofQueue)
            Case MigrationEventStatus.StatusEventType.MigrationComplete
                'for this to be considered done we must be in 2 stage migration stage 2 to detect calendars or on regular migratiaon

                If _Migpackage.UseBackgroundMigrator Then
                    Dim CompletelyDone As Boolean = False
                    Dim datFile As String = System.IO.Path.GetDirectoryName(Me._MigPackageFileLocation) & "\" & System.IO.Path.GetFileNameWithoutExtension(Me._MigPackageFileLocation) & ".dat"
                    Using DataStoreForThisMigPackage As New FileProps(datFile, True)
                        DataStoreForThisMigPackage.GetDatafromFile()
                        If DataStoreForThisMigPackage.HasProp("StageTwoCompleted") Then
                            CompletelyDone = True
                        ElseIf DataStoreForThisMigPackage.HasProp("ItemsMigrated") AndAlso DataStoreForThisMigPackage.HasProp("ItemsSkipped") Then
                            Try
                                If CType(DataStoreForThisMigPackage.GetProp("ItemsSkipped"), Integer) = 0 Then
                                    CompletelyDone = True
                                    ' Stores the marker so that later runs take the faster HasProp
                                    ' path above, and so DoFinalStatsAndMetrics stops reporting
                                    ' this mailbox as backfill.
                                    DataStoreForThisMigPackage.SetProp("StageTwoCompleted", True)
                                    DataStoreForThisMigPackage.WriteDataToFIle()
                                End If
                            Catch ex As Exception

                            End Try
                        End If

                    End Using

                    If CompletelyDone Then
                        Me.RenameMP(MigPackageFileLocationRoot & ".MigrationCompleted", ForceToBottomofQueue)

                    Else
                        Me.RenameMP(MigPackageFileLocationRoot & ".StageOneCompleted", ForceToBottomofQueue)
                        ' The package is renamed first, and only then is the stage-one flag added
                        ' to the .dat file, again reloading it so existing keys are kept.
                        Using DataStoreForThisMigPackage As New FileProps(datFile, False)
                            DataStoreForThisMigPackage.GetDatafromFile()
                            DataStoreForThisMigPackage.SetProp("StageOneCompleted", True)
                            DataStoreForThisMigPackage.WriteDataToFIle()
                        End Using
                    End If

                Else
                    Me.RenameMP(MigPackageFileLocationRoot & ".MigrationCompleted", ForceToBottomofQueue)
                End If
            Case MigrationEventStatus.StatusEventType.ProvisioningPassComplete
                'create a file to record a completed Provisioning pass
                If ProvisioningPassJustCompleted Then System.IO.File.WriteAllText(MigPackageFileLocationRoot & ".ProvisioningCompleted", Date.Now.ToString("s"))
                Me.RenameMP(MigPackageFileLocationRoot & ".Provisioned", ForceToBottomofQueue)
            Case MigrationEventStatus.StatusEventType.ProvisionedandReady
                Me.RenameMP(MigPackageFileLocationRoot & ".Provisioned", ForceToBottomofQueue)
            Case MigrationEventStatus.StatusEventType.onHoldforSystemCriteria, MigrationEventStatus.StatusEventType.FailedPreDeathbitAutoRetry
                ' Held and auto-retry packages go back to the plain .mp extension.
                Me.RenameMP(MigPackageFileLocationRoot & ".mp", ForceToBottomofQueue)

            Case MigrationEventStatus.StatusEventType.MigrationFailed_NoLicense
                Me.RenameMP(MigPackageFileLocationRoot & ".MigrationFailed_NoLicense", ForceToBottomofQueue)
        End Select

        ' These cleanup steps run for every status, after any rename, and setting _CanClose lets
        ' the form close afterwards.
        Me.CleanUpPerfCounters()
        Me.CleanUpMailSlots()
        Me._CanClose = True

    End Sub
    ''' <summary>
    ''' Closes the console mail slot, if there is one, and clears the field so that a second call
    ''' does nothing.
    ''' </summary>
    Private Sub CleanUpMailSlots()
        If Me._ConsoleMailSlot Is Nothing Then
            'Nothing to do here
        Else
            Try
                ' If closing throws, the field is not cleared, so a later call will try to close
                ' it again.
                Me._ConsoleMailSlot.CloseMailSlot()
                Me._ConsoleMailSlot = Nothing
            Catch ex As Exception
            End Try
        End If

    End Sub

End Class
