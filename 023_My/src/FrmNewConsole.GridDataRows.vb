' Keeps the console grid's rows in step with the per-user state files. MakeDataRow turns one
' file's name, extension and state into a row of FileDB: it creates the row the first time it sees
' the name and updates that row on later calls, while DataRows maps each extension-less file name
' to its row. Before any lookup it calls DoCheckForQueueMovement, which moves an existing row to a
' new key when the same name reappears with BottomOfQueuePrefix, so the row is reused instead of
' duplicated. Migration figures and error details come from the matching .dat file in the same
' folder. When a user reaches a completed or failed state, DoRemoveUserPctCompletePerfCounter
' flags that user's performance counters for removal.
Imports ElleRix.TORRADORCommon
Imports Migration.Common.Constants
Imports Migration.Common.Log
Imports System.Data.SqlClient
Imports System.Timers
Imports System.IO
Imports Microsoft.VisualBasic.FileIO
Imports Migration.Common.Msg
Imports Migration.Common.Interfaces
Imports Migration.Common.Progress
Imports Ellerix.TORRADORCommon.AppConfig
Imports Migration.Common.DomainObjects
Imports Migration.Common.PerformanceCounters
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win
Imports Migration.Common.O365.MigrationPackageMigrator.CommandLine
Imports Ellerix.TORRADORCommon.WebsiteMessaging
Imports Infragistics.Win.Misc
Imports Infragistics.Win.UltraWinToolbars

Partial Public Class FrmNewConsole
    Inherits ComponentFactory.Krypton.Toolkit.KryptonForm

#Region "Class variables and instance properties"

#End Region
#Region "Perf counter stuff"
#End Region

#Region "Data grid management"

    ''' <summary>
    ''' Moves a grid row to a new key when its user's file has been renamed with
    ''' BottomOfQueuePrefix, and keeps the row's cells and the grid sort in line with the new name.
    ''' </summary>
    Private Sub DoCheckForQueueMovement(ByVal FileNameWOExt As String, ByVal FullPAth As String)
        If Me.UltraGrid1.InvokeRequired = True Then
            ' Invoke waits for the UI thread, so the caller's next DataRows lookup sees the re-keyed row.
            Me.UltraGrid1.Invoke(New Delagate_DoCheckForQueueMovement(AddressOf DoCheckForQueueMovement), New Object() {FileNameWOExt, FullPAth})
            Return
        End If

        ' Acts only when the prefixed name is not yet a key. For example, if BottomOfQueuePrefix
        ' followed by userA arrives while userA is already a key, that row is moved; a second call
        ' with the same name does nothing.
        If FileNameWOExt.StartsWith(BottomOfQueuePrefix) = True And DataRows.ContainsKey(FileNameWOExt) = False Then
            If DataRows.ContainsKey(FileNameWOExt.Replace(BottomOfQueuePrefix, String.Empty)) = True Then
                Dim Datarow = DataRows(FileNameWOExt.Replace(BottomOfQueuePrefix, String.Empty))
                ' Remove and Add run under DataRowsSynchlock together, so code that locks on it
                ' never sees the row missing from both keys.
                SyncLock DataRowsSynchlock
                    DataRows.Remove(FileNameWOExt.Replace(BottomOfQueuePrefix, String.Empty))
                    ' FileKey is rebuilt from Workingpath rather than from FullPAth, and it now
                    ' carries the prefix, so later .dat lookups use the prefixed name.
                    Datarow.SetCellValue("FileKey", Workingpath & "\" & FileNameWOExt, True)
                    DataRows.Add(FileNameWOExt, Datarow)
                End SyncLock
                ' Only in the View All view is the sort reset to FileKey ascending, with no
                ' grouping, so the re-keyed row moves to its place under the new name.
                If _lastProcessedView = "View All" Then
                    Me.UltraGrid1.DisplayLayout.Bands(0).SortedColumns.Clear()
                    Me.UltraGrid1.DisplayLayout.Bands(0).SortedColumns.Add(Me.UltraGrid1.DisplayLayout.Bands(0).Columns("FileKey"), False, False)
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Adds or refreshes the grid row for one user file. The row's fields come from the arguments
    ''' and from the user's .dat properties file; EndTime is not read here.
    ''' </summary>
    Private Sub MakeDataRow(ByVal GridState As GridState, ByVal FileNameWOExt As String, ByVal FileExtension As String, ByVal State As String, ByVal FullPAth As String, ByVal Status As String, ByVal RowImage As System.Drawing.Image, Optional ByVal EndTime As Date = Nothing)
        Dim DebugLogging As Boolean = False

        ' The debug setting is read again on every call, so changing it takes effect without a
        ' restart.
        If ObtainAppSetting("EnableConsoleDebugLoggingInDataRows", AppSettingType.Control, "Control", False, "") = True Then
            DebugLogging = True
        End If

        ' This has to run before the ContainsKey check. Otherwise a prefixed name would not match
        ' its old row and a second row would be added.
        DoCheckForQueueMovement(FileNameWOExt, FullPAth)

        ' New-row path: the row is filled in completely and then registered in DataRows.
        If DataRows.ContainsKey(FileNameWOExt) = False Then
            Dim Datarow As Infragistics.Win.UltraWinDataSource.UltraDataRow
            Datarow = FileDB.Rows.Add()

            Datarow.SetCellValue("State", State)
            Datarow("gridstate") = GridState
            Datarow.SetCellValue("Status", Status)
            Datarow.SetCellValue("Tag", FullPAth)
            Datarow.SetCellValue("Icon", RowImage)
            Datarow.SetCellValue("FileKey", Path.GetDirectoryName(FullPAth) & "\" & FileNameWOExt)

            Using fp As New Ellerix.TORRADORCommon.FileProps(Datarow.GetCellValue("FileKey") & ".dat", True)
                fp.GetDatafromFile(False)
                ' Error details are shown only for rows in the Failed grid state; every other
                ' state leaves both error cells empty.
                If GridState = FrmNewConsole.GridState.Failed = True Then

                    If fp.HasProp("LastErrorMessage") = True Then
                        Datarow.SetCellValue("LastErrorMessage", fp.GetProp("LastErrorMessage"))
                    End If
                    If fp.HasProp("LastErrorTime") = True Then
                        Datarow.SetCellValue("LastErrorTime", fp.GetProp("LastErrorTime"))
                    End If
                Else
                    Datarow.SetCellValue("LastErrorTime", Nothing)
                    Datarow.SetCellValue("LastErrorMessage", Nothing)
                End If

                If fp.HasProp("displayname") = True Then
                    Datarow.SetCellValue("Display Name", fp.GetProp("displayname"))
                End If
                If fp.HasProp("smtp") = True Then
                    Datarow.SetCellValue("Email Address", fp.GetProp("smtp"))
                End If


                ' Completed Time is skipped for Provisioned and Pending; Start Time, just below,
                ' is skipped only for Pending.
                If State <> "Provisioned" Then
                    If State <> "Pending" Then
                        Datarow.SetCellValue("Completed Time", fp.GetProp("CompletedTime"))
                    End If
                End If

                If State <> "Pending" Then
                    Datarow.SetCellValue("Start Time", fp.GetProp("StartTime"))
                End If

                ' Counts, sizes and throughput are loaded only for the two finished states; other
                ' states leave these cells unset.
                If State = "MigrationCompleted" OrElse State = "Cutover stage complete, ready for backfill pass" Then
                    If fp.HasProp("BytesMigrated") Then
                        Datarow.SetCellValue("Bytes Migrated", fp.GetProp("BytesMigrated"))
                    End If
                    If fp.HasProp("ItemsMigrated") Then
                        Datarow.SetCellValue("Items Migrated", fp.GetProp("ItemsMigrated"))
                    End If

                    If fp.HasProp("ItemsSkipped") Then
                        Datarow.SetCellValue("Items Skipped", fp.GetProp("ItemsSkipped"))
                    End If

                    If fp.HasProp("TotalItems") Then
                        Datarow.SetCellValue("Total Active Items", fp.GetProp("TotalItems"))
                    End If
                    If fp.HasProp("TotalMailboxSize") Then
                        Datarow.SetCellValue("Total Mailbox Size", fp.GetProp("TotalMailboxSize"))
                    End If

                    If fp.HasProp("MaxBPS") Then
                        ' DirectCast succeeds only if the stored value is already a Double, and
                        ' the value is copied into the MBPS columns without any unit change.
                        Datarow("MaxMBPS") = DirectCast(fp.GetProp("MaxBPS"), Double)
                    End If

                    If fp.HasProp("AvgBPS") Then
                        Datarow("AvgMBPS") = DirectCast(fp.GetProp("AvgBPS"), Double)
                    End If

                    ' A duration is computed only when both times are present and neither is
                    ' DBNull.
                    If Not Datarow.GetCellValue("Start Time") Is Nothing AndAlso Not Datarow.GetCellValue("Completed Time") Is Nothing AndAlso Not IsDBNull(Datarow.GetCellValue("Start Time")) AndAlso Not IsDBNull(Datarow.GetCellValue("Completed Time")) Then
                        Dim d1 As System.DateTime = CType(Datarow.GetCellValue("Start Time"), Date)
                        Dim d2 As System.DateTime = CType(Datarow.GetCellValue("Completed Time"), Date)

                        Dim tempTime As System.TimeSpan = d2.Subtract(d1)
                        ' Hours come from TotalHours, so durations longer than a day are not
                        ' wrapped. For example, 1 day 2 h 5 m 3 s is shown as 26:05:03.
                        Datarow.SetCellValue("Total Migration Time", String.Format("{0:00}:{1:00}:{2:00}", Math.Floor(tempTime.TotalHours), tempTime.Minutes, tempTime.Seconds))

                    End If

                    ' The info icon marks finished rows that have skipped items but a nonzero
                    ' migrated count.
                    If Not Datarow.GetCellValue("Items Skipped") Is Nothing AndAlso Not Datarow.GetCellValue("Items Migrated") Is Nothing Then
                        If Datarow.GetCellValue("Items Skipped") > 0 AndAlso Datarow.GetCellValue("Items Migrated") <> 0 Then
                            If fp.HasProp("MetricsSourceCountAfter") Then
                                ' The icon is set when the source count after migration is below
                                ' skipped plus migrated. For example, 90 < 5 + 100 sets it; when
                                ' MetricsSourceCountAfter is absent, the icon is set without this
                                ' check.
                                If fp.GetProp("MetricsSourceCountAfter") < Datarow.GetCellValue("Items Skipped") + Datarow.GetCellValue("Items Migrated") Then
                                    Datarow.SetCellValue("Icon", My.Resources.Info)
                                End If
                            Else

                                Datarow.SetCellValue("Icon", My.Resources.Info)

                            End If

                        End If
                    End If

                    ' In background mode, a row at the cutover stage shows the backfill ratio in
                    ' place of the passed status.
                    If _IsBackGround = True AndAlso State = "Cutover stage complete, ready for backfill pass" Then
                        Try
                            Dim Processed As Integer = 0
                            Dim ItemSkipped As Integer = 0
                            Dim TotalItems As Integer = 0

                            If fp.HasProp("ItemsMigrated") Then Processed = fp.GetProp("ItemsMigrated")
                            If fp.HasProp("ItemsSkipped") Then ItemSkipped = fp.GetProp("ItemsSkipped")
                            If fp.HasProp("TotalItems") Then TotalItems = fp.GetProp("TotalItems")
                            If TotalItems <> 0 Then
                                ' CType rounds the percentage. For example, 75 migrated of 300
                                ' total with 5 skipped gives "Backfill ratio 25%/75% Items: 75/5",
                                ' and 2 of 3 gives 66.67, which becomes 67%.
                                Dim PctCompled As Integer = CType(((Processed / TotalItems) * 100), Integer)
                                Datarow.SetCellValue("Status", "Backfill ratio " & PctCompled.ToString & "%/" & (100 - PctCompled).ToString & "% Items: " & Processed.ToString & "/" & ItemSkipped.ToString)
                            Else
                                Datarow.SetCellValue("Status", Status)
                            End If

                        Catch ex As Exception
                            ' Any failure while reading or converting these values falls back to
                            ' the status text that was passed in.
                            Datarow.SetCellValue("Status", Status)
                        End Try
                    End If
                End If
            End Using

            ' The row is registered only after it is fully populated.
            DataRows.Add(FileNameWOExt, Datarow)
        Else
            ' Existing-row path: the common cells are refreshed first, and then work that depends
            ' on the extension runs.
            Dim Datarow As Infragistics.Win.UltraWinDataSource.UltraDataRow
            Datarow = DataRows(FileNameWOExt)
            Datarow.SetCellValue("Tag", FullPAth)
            Datarow.SetCellValue("Status", Status)
            Datarow.SetCellValue("Icon", RowImage)
            ' Error cells are cleared on every update; the failed branch below fills them again
            ' from the .dat file.
            Datarow.SetCellValue("LastErrorTime", Nothing)
            Datarow.SetCellValue("LastErrorMessage", Nothing)

            Dim OldState As String = Datarow.GetCellValue("State")
            Datarow.SetCellValue("State", State)

            ' Compares the old state, lowercased and trimmed, with the new state, trimmed. The
            ' result decides whether the completed branch re-reads the .dat file.
            Dim IsDiskWriteRequired As Boolean = False
            If OldState.ToLower.Trim <> State.ToString.Trim Then
                IsDiskWriteRequired = True

            End If

            If DebugLogging = True Then
                ' Appends to MigConsoleDebug.txt in the application folder; the file grows with
                ' each call while the setting is on.
                FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\MigConsoleDebug.txt", "Process info for user " & Convert.ToString(Datarow.GetCellValue("Display Name")) & " DiskIORequired:" & IsDiskWriteRequired.ToString & " Current State: " & OldState.ToLower.Trim & " New State:" & State.ToString.Trim & vbCrLf & vbCrLf, True)
            End If


            ' The extension must match exactly, including its case; any unlisted extension gets
            ' only the common updates above and below.
            Select Case FileExtension
                Case ".MigrationCompleted", ".StageOneCompleted"
                    If DebugLogging = True Then
                        FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\MigConsoleDebug.txt", "Process running for Completed and Stage One Completed" & vbCrLf & vbCrLf, True)

                    End If

                    ' The .dat file is re-read only when the state has changed, so repeated calls
                    ' with the same completed state do not reopen it.
                    If IsDiskWriteRequired = True Then
                        If DebugLogging = True Then
                            FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\MigConsoleDebug.txt", "Process if attempting to open .dat file name:" & Datarow.GetCellValue("FileKey") & ".dat" & vbCrLf & vbCrLf, True)
                        End If

                        If DebugLogging = True Then
                            If File.Exists(Datarow.GetCellValue("FileKey") & ".dat") = False Then
                                FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\MigConsoleDebug.txt", ".dat file name:" & Datarow.GetCellValue("FileKey") & ".dat does not exist!!!!!!" & vbCrLf & vbCrLf, True)
                            End If

                        End If

                        Using fp As New Ellerix.TORRADORCommon.FileProps(Datarow.GetCellValue("FileKey") & ".dat", True)
                            fp.GetDatafromFile(False)
                            If fp.HasProp("ItemsMigrated") Then
                                Datarow.SetCellValue("Items Migrated", fp.GetProp("ItemsMigrated"))
                            End If

                            If fp.HasProp("ItemsSkipped") Then
                                Datarow.SetCellValue("Items Skipped", fp.GetProp("ItemsSkipped"))
                            End If

                            If fp.HasProp("TotalItems") Then
                                Datarow.SetCellValue("Total Active Items", fp.GetProp("TotalItems"))
                            End If

                            If fp.HasProp("BytesMigrated") Then
                                Datarow.SetCellValue("Bytes Migrated", fp.GetProp("BytesMigrated"))
                            End If
                            If fp.HasProp("TotalMailboxSize") Then
                                Datarow.SetCellValue("Total Mailbox Size", fp.GetProp("TotalMailboxSize"))
                            End If

                            If fp.HasProp("MaxBPS") Then
                                Datarow.SetCellValue("MaxMBPS", fp.GetProp("MaxBPS"))
                            End If

                            If fp.HasProp("AvgBPS") Then
                                Datarow.SetCellValue("AvgMBPS", fp.GetProp("AvgBPS"))
                            End If


                            ' With the background migrator, reaching stage one sets the
                            ' StageOneCompleted property on the props object, but only if it is
                            ' not already present.
                            If _MigrationPackage.UseBackgroundMigrator = True Then
                                If FileExtension = ".StageOneCompleted" Then
                                    If fp.HasProp("StageOneCompleted") = False Then
                                        fp.SetProp("StageOneCompleted", True)
                                    End If
                                End If
                            End If


                            If _IsBackGround = True AndAlso State = "Cutover stage complete, ready for backfill pass" Then
                                Try
                                    Dim Processed As Integer = 0
                                    Dim ItemSkipped As Integer = 0
                                    Dim TotalItems As Integer = 0

                                    If fp.HasProp("ItemsMigrated") Then Processed = fp.GetProp("ItemsMigrated")
                                    If fp.HasProp("ItemsSkipped") Then ItemSkipped = fp.GetProp("ItemsSkipped")
                                    If fp.HasProp("TotalItems") Then TotalItems = fp.GetProp("TotalItems")
                                    If TotalItems <> 0 Then
                                        Dim PctCompled As Integer = CType(((Processed / TotalItems) * 100), Integer)
                                        Datarow.SetCellValue("Status", "Backfill ratio " & PctCompled.ToString & "%/" & (100 - PctCompled).ToString & "% Items: " & Processed.ToString & "/" & ItemSkipped.ToString)
                                    Else
                                        Datarow.SetCellValue("Status", Status)
                                    End If

                                Catch ex As Exception
                                    Datarow.SetCellValue("Status", Status)
                                End Try
                            End If
                        End Using
                    End If

                    ' A completed user no longer needs live progress counters, so they are flagged
                    ' for removal.
                    DoRemoveUserPctCompletePerfCounter(FileNameWOExt)

                Case ".Provisioned"
                    ' Clearing Completed Time means no Total Migration Time is computed below for
                    ' a provisioned row.
                    Datarow.SetCellValue("Completed Time", Nothing)

                ' Processing needs nothing beyond the common updates.
                Case ".Processing"

                ' All three failure extensions reload the error details that were cleared above,
                ' then flag the perf counters.
                Case ".MigrationFailed", ".MigrationFailed_NoLicense", ".MigrationFailed_WithRollBack"
                    Using fp As New Ellerix.TORRADORCommon.FileProps(Datarow.GetCellValue("FileKey") & ".dat", True)
                        fp.GetDatafromFile(False)
                        If fp.HasProp("LastErrorMessage") = True Then
                            Datarow.SetCellValue("LastErrorMessage", fp.GetProp("LastErrorMessage"))
                        End If

                        If fp.HasProp("LastErrorTime") = True Then
                            Datarow.SetCellValue("LastErrorTime", fp.GetProp("LastErrorTime"))
                        End If
                    End Using

                    DoRemoveUserPctCompletePerfCounter(FileNameWOExt)
            End Select

            ' The duration is recomputed on every update, from whatever Start Time and Completed
            ' Time the row now holds.
            If Not Datarow.GetCellValue("Start Time") Is Nothing AndAlso Not Datarow.GetCellValue("Completed Time") Is Nothing AndAlso Not IsDBNull(Datarow.GetCellValue("Start Time")) AndAlso Not IsDBNull(Datarow.GetCellValue("Completed Time")) Then
                Dim d1 As System.DateTime = CType(Datarow.GetCellValue("Start Time"), Date)
                Dim d2 As System.DateTime = CType(Datarow.GetCellValue("Completed Time"), Date)

                Dim tempTime As System.TimeSpan = d2.Subtract(d1)
                Datarow.SetCellValue("Total Migration Time", String.Format("{0:00}:{1:00}:{2:00}", Math.Floor(tempTime.TotalHours), tempTime.Minutes, tempTime.Seconds))

            End If

            ' gridstate is set last, after all other cells are final.
            Datarow("gridstate") = GridState

        End If

    End Sub
#End Region

    ''' <summary>
    ''' Flags each of the user's per-user performance counters for removal. The counters stay in
    ''' their dictionaries; only PendingRemoval is set.
    ''' </summary>
    Private Sub DoRemoveUserPctCompletePerfCounter(ByVal FileNameWOExt As String)
        ' fix up PCT complete perf counters
        If _PctPerfCounters.ContainsKey(FileNameWOExt) = True Then
            Try
                Dim pc As UserPerfCounterUpdates = CType(_PctPerfCounters(FileNameWOExt), UserPerfCounterUpdates)
                If Not pc.Counter Is Nothing Then
                    ' The flag is set inside a Using block on an EllerixMutex named from the
                    ' counter instance, and each counter gets its own name.
                    Using pm As New EllerixMutex("Ellerix.Remove." & pc.Counter.InstanceName)

                        pc.PendingRemoval = True

                    End Using
                End If

            Catch ex As Exception

            End Try
        End If

        ' fix up Total Msgs Processed/sec perf counters
        Try
            ' This block has an extra outer Try, so a failure in ContainsKey is also swallowed.
            ' Each block catches its own errors, so one failure does not stop the counters after
            ' it.
            If _MsgPerSecPerfCounters.ContainsKey(FileNameWOExt) = True Then
                Try
                    Dim pc As UserPerfCounterUpdates = CType(_MsgPerSecPerfCounters(FileNameWOExt), UserPerfCounterUpdates)
                    If Not pc.Counter Is Nothing Then
                        Using pm As New EllerixMutex("Ellerix.Remove." & pc.Counter.InstanceName)

                            pc.PendingRemoval = True

                        End Using
                    End If

                Catch ex As Exception

                End Try
            End If
        Catch ex As Exception
        End Try

        ' fix up Total Msgs  perf counters
        If _TotalMessagesPerfCounters.ContainsKey(FileNameWOExt) = True Then
            Try
                ' Entries whose Counter is Nothing are left unflagged.
                Dim pc As UserPerfCounterUpdates = CType(_TotalMessagesPerfCounters(FileNameWOExt), UserPerfCounterUpdates)
                If Not pc.Counter Is Nothing Then
                    Using pm As New EllerixMutex("Ellerix.Remove." & pc.Counter.InstanceName)

                        pc.PendingRemoval = True

                    End Using
                End If

            Catch ex As Exception

            End Try
        End If

        ' fix up Messages Processed Perf counters
        If _TotalProcessedPerfCounters.ContainsKey(FileNameWOExt) = True Then
            Try
                ' Same pattern for the processed-messages counter.
                Dim pc As UserPerfCounterUpdates = CType(_TotalProcessedPerfCounters(FileNameWOExt), UserPerfCounterUpdates)
                If Not pc.Counter Is Nothing Then
                    Using pm As New EllerixMutex("Ellerix.Remove." & pc.Counter.InstanceName)
                        pc.PendingRemoval = True

                    End Using
                End If

            Catch ex As Exception

            End Try
        End If

        'Fix up Messages Skipped Perf counters
        If _TotalSkippedPerfCounters.ContainsKey(FileNameWOExt) = True Then
            Try
                ' Same pattern for the skipped-messages counter; this is the last of the five
                ' dictionaries checked.
                Dim pc As UserPerfCounterUpdates = CType(_TotalSkippedPerfCounters(FileNameWOExt), UserPerfCounterUpdates)
                If Not pc.Counter Is Nothing Then
                    Using pm As New EllerixMutex("Ellerix.Remove." & pc.Counter.InstanceName)

                        pc.PendingRemoval = True

                    End Using
                End If

            Catch ex As Exception

            End Try
        End If
    End Sub

End Class
