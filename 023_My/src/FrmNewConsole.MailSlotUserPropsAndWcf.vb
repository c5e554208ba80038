' Gives the console's per-user status grid its live data from the migration processes and runs its
' user-details panel and remote-management host. Each message on the mail slot is decoded, written
' into the user's grid row, and queued as up to five performance-counter readers. A background
' worker turns queued samples into a per-second average and a time-to-finish estimate. The details
' panel reloads from the grid row and the user's .dat file each time it is shown. Remote
' management first registers an SPN on a worker, then opens a ServiceHost whose Opened and Closed
' events drive the status icon and menu text.
Imports System.Threading
Imports SolutionSettingsManager
Imports System.Runtime.InteropServices
Imports Ellerix.TORRADORCommon
Imports System.ServiceModel
Imports System.IO
Imports System.Net.Mail
Imports PSProxyClient
Imports PowershellScriptExcecutor

Partial Public Class FrmNewConsole
    Inherits ComponentFactory.Krypton.Toolkit.KryptonForm

    ''' <summary>
    ''' Handles one mail slot message, probably on the slot's listener thread. The payload is Base64
    ''' of UTF-8 text with four fields split on "↓": a type code, display name, user id and a size
    ''' value. Only type "01" is acted on. For example, a decoded "01↓A↓B↓300000" writes 300000 to
    ''' row B's "Total Active Size" and, since 300000 &gt; 262144, queues counters for B. Any other
    ''' field count, type code or a missing row is ignored. Any exception, including a bad Base64
    ''' string or a non-numeric value, is appended to the exception log.
    ''' </summary>
    Private Sub _MigProcessSlot_DataStringArrived(ByVal Data As String) Handles _MigProcessSlot.DataStringArrived
        Try
            Dim DataBtyes As Byte() = Convert.FromBase64String(Data)
            Dim Original As String = System.Text.Encoding.UTF8.GetString(DataBtyes)
            If Original.Contains("↓") Then
                Dim DataPacket As String() = Original.Split("↓")
                If (Not DataPacket Is Nothing) AndAlso (DataPacket.Length = 4) Then
                    Select Case DataPacket(0).Trim
                        Case "01"
                            ' The empty checks run before Trim, so a whitespace-only name gets
                            ' through here and is stopped by the later UserDisplayName tests
                            ' instead.
                            If (DataPacket(1) = String.Empty) Then
                                Exit Sub
                            End If
                            If (DataPacket(2) = String.Empty) Then
                                Exit Sub
                            End If

                            Dim UserDisplayName As String = DataPacket(1).Trim
                            Dim UserId As String = DataPacket(2).Trim
                            Dim PctValue As Long = Long.Parse(DataPacket(3))

                            Dim DataRow As Infragistics.Win.UltraWinDataSource.UltraDataRow = Nothing
                            ' DataRows maps user id to grid row. A message for an id with no row
                            ' leaves DataRow as Nothing and does nothing visible.
                            If DataRows.ContainsKey(UserId) Then
                                DataRow = DataRows(UserId)
                                ' Grid cells must be written on the UI thread. BeginInvoke posts
                                ' the write without blocking the slot thread, so the cell update
                                ' happens after this handler moves on.
                                If UltraGrid1.InvokeRequired Then
                                    UltraGrid1.BeginInvoke(New InvokeActiveSizeChange(AddressOf DoInvokeActiveSizeChange), New Object() {DataRow, PctValue})
                                Else
                                    DataRow.SetCellValue("Total Active Size", PctValue, True)
                                End If
                                ' Counters are only set up once the value is above 262144 (256 *
                                ' 1024). Smaller values take the Else branch below instead.
                                If (PctValue > 256 * 1024) Then
                                    ' The Using releases the mutex on every way out of the block,
                                    ' including the Exit Sub just below.
                                    Using Sync As New Ellerix.TORRADORCommon.EllerixMutex("Ellerix.Console.CounterLock")
                                        ' Once a percent counter exists for this user id, the
                                        ' method returns, so none of the other four counters are
                                        ' looked at either.
                                        If _PctPerfCounters.ContainsKey(UserId) Then
                                            Exit Sub
                                        End If
                                        If UserDisplayName <> String.Empty Then
                                            If Not _PctPerfCounters.ContainsKey(UserId) Then
                                                ' Pending counters are keyed "kind↓display name",
                                                ' while live counter tables are keyed by user id. A
                                                ' reader is queued only if neither table has it yet.
                                                If Not UserCountersToAdd.ContainsKey("Percent↓" & UserDisplayName) Then
                                                    Dim TempCounterThing As New UserPerfCounterUpdates
                                                    TempCounterThing.DataRow = DataRow
                                                    TempCounterThing.InstanceName = UserDisplayName
                                                    Try
                                                        ' The last argument False opens the counter as
                                                        ' writable. If construction throws, for example
                                                        ' because the instance or category is missing,
                                                        ' nothing is queued and the next message tries
                                                        ' again.
                                                        TempCounterThing.Counter = New System.Diagnostics.PerformanceCounter(EnumAndConstant.PerfCategory_Performance(EnumAndConstant.GetOEMStatus), EnumAndConstant.PerfCounter_PercentComplete, TempCounterThing.InstanceName, False)
                                                        TempCounterThing.KeyName = UserId
                                                        UserCountersToAdd.Add("Percent↓" & UserDisplayName, TempCounterThing)
                                                    Catch ex As Exception
                                                    End Try
                                                End If
                                            End If
                                        End If
                                        If UserDisplayName <> String.Empty Then
                                            If Not _TotalMessagesPerfCounters.ContainsKey(UserId) Then
                                                If Not UserCountersToAdd.ContainsKey("Message↓" & UserDisplayName) Then
                                                    Dim TempCounterThing As New UserPerfCounterUpdates
                                                    TempCounterThing.DataRow = DataRow
                                                    TempCounterThing.InstanceName = UserDisplayName
                                                    Try
                                                        TempCounterThing.Counter = New System.Diagnostics.PerformanceCounter(EnumAndConstant.PerfCategory_Performance(EnumAndConstant.GetOEMStatus), EnumAndConstant.PerfCounter_TotalItems, TempCounterThing.InstanceName, False)
                                                        TempCounterThing.KeyName = UserId
                                                        UserCountersToAdd.Add("Message↓" & UserDisplayName, TempCounterThing)
                                                    Catch ex As Exception
                                                    End Try
                                                End If
                                            End If
                                        End If
                                        If UserDisplayName <> String.Empty Then
                                            ' Unlike the other four checks, the
                                            ' messages-per-second table is read under a lock on
                                            ' its SyncRoot, so this test cannot overlap other code
                                            ' that locks the same object.
                                            SyncLock _MsgPerSecPerfCounters.SyncRoot
                                                If Not _MsgPerSecPerfCounters.ContainsKey(UserId) Then
                                                    If Not UserCountersToAdd.ContainsKey("MsgPerSec↓" & UserDisplayName) Then
                                                        Dim TempCounterThing As New UserPerfCounterUpdates
                                                        TempCounterThing.DataRow = DataRow
                                                        TempCounterThing.InstanceName = UserDisplayName
                                                        Try
                                                            TempCounterThing.Counter = New System.Diagnostics.PerformanceCounter(EnumAndConstant.PerfCategory_Performance(EnumAndConstant.GetOEMStatus), EnumAndConstant.PerfCounterMessagesPerSec, TempCounterThing.InstanceName, False)
                                                            TempCounterThing.KeyName = UserId
                                                            UserCountersToAdd.Add("MsgPerSec↓" & UserDisplayName, TempCounterThing)
                                                        Catch ex As Exception
                                                        End Try
                                                    End If
                                                End If
                                            End SyncLock
                                        End If
                                        If UserDisplayName <> String.Empty Then
                                            If Not _TotalProcessedPerfCounters.ContainsKey(UserId) Then
                                                If Not UserCountersToAdd.ContainsKey("Processed↓" & UserDisplayName) Then
                                                    Dim TempCounterThing As New UserPerfCounterUpdates
                                                    TempCounterThing.DataRow = DataRow
                                                    TempCounterThing.InstanceName = UserDisplayName
                                                    Try
                                                        TempCounterThing.Counter = New System.Diagnostics.PerformanceCounter(EnumAndConstant.PerfCategory_Performance(EnumAndConstant.GetOEMStatus), EnumAndConstant.PerfCounter_MessagesMigrated, TempCounterThing.InstanceName, False)
                                                        TempCounterThing.KeyName = UserId
                                                        UserCountersToAdd.Add("Processed↓" & UserDisplayName, TempCounterThing)
                                                    Catch ex As Exception
                                                    End Try
                                                End If
                                            End If
                                        End If
                                        If UserDisplayName <> String.Empty Then
                                            If Not _TotalSkippedPerfCounters.ContainsKey(UserId) Then
                                                If Not UserCountersToAdd.ContainsKey("Skip↓" & UserDisplayName) Then
                                                    Dim TempCounterThing As New UserPerfCounterUpdates
                                                    TempCounterThing.DataRow = DataRow
                                                    TempCounterThing.InstanceName = UserDisplayName
                                                    Try
                                                        TempCounterThing.Counter = New System.Diagnostics.PerformanceCounter(EnumAndConstant.PerfCategory_Performance(EnumAndConstant.GetOEMStatus), EnumAndConstant.PerfCounter_MessagesSkipped, TempCounterThing.InstanceName, False)
                                                        TempCounterThing.KeyName = UserId
                                                        UserCountersToAdd.Add("Skip↓" & UserDisplayName, TempCounterThing)
                                                    Catch ex As Exception
                                                    End Try
                                                End If
                                            End If
                                        End If
                                    End Using
                                Else
                                    ' For values at or below the threshold, a reset is posted only
                                    ' when running off the UI thread: Percent Complete becomes 1
                                    ' and both active counters become 0. Because DataRow is set on
                                    ' this path, the reset reaches the row.
                                    If UltraGrid1.InvokeRequired Then
                                        UltraGrid1.BeginInvoke(New InvokeDataChangeFromMailSlotThread(AddressOf DoInvokeDataChangeFromMailSlotThread), New Object() {DataRow, 1})
                                    End If
                                End If
                            End If

                    End Select
                End If
            End If
        Catch Ex As Exception
            Try
                ' Log lines carry a sortable ("s") timestamp, message and stack trace and are
                ' appended to MigConsoleExceptions.txt beside the executable. A failure to write
                ' the log is swallowed, so the handler never throws.
                FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\MigConsoleExceptions.txt", Now.ToString("s") & " - " & Ex.Message & vbCrLf & Ex.StackTrace & vbCrLf & vbCrLf, True)
            Catch
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Signature matches DoInvokeActiveSizeChange so the slot thread can hand it to BeginInvoke
    ''' with a row and a Long.
    ''' </summary>
    Private Delegate Sub InvokeActiveSizeChange(ByVal Row As Infragistics.Win.UltraWinDataSource.UltraDataRow, ByVal PctValue As Long)

    Private Sub DoInvokeActiveSizeChange(ByVal Row As Infragistics.Win.UltraWinDataSource.UltraDataRow, ByVal PctValue As Long)
        If Row IsNot Nothing Then
            Row.SetCellValue("Total Active Size", PctValue, True)
        End If
    End Sub

    ''' <summary>
    ''' Despite its parameter name, the value is written to "Percent Complete". The two active
    ''' counters are zeroed at the same time. A Nothing row is ignored.
    ''' </summary>
    Private Sub DoInvokeDataChangeFromMailSlotThread(ByVal Row As Infragistics.Win.UltraWinDataSource.UltraDataRow, ByVal PctValue As Integer)
        If Row IsNot Nothing Then
            Row.SetCellValue("Percent Complete", PctValue, True)
            Row.SetCellValue("Total Active Processed", 0, True)
            Row.SetCellValue("Total Active Items", 0, True)
        End If
    End Sub

    Private Sub BgwUserActiveMsgAndTimeCalcs_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BgwUserActiveMsgAndTimeCalcs.DoWork
        ' The worker itself is passed on, so the calculation routine can report progress through
        ' it. Results come back through ProgressChanged, code 55.
        DOUserActiveMsgPerSecCalcs(sender)
    End Sub

    ''' <summary>
    ''' Each code 55 report carries one user's counter object. Its Tag holds the recent ULong
    ''' samples and LastValue the newest reading. These are turned into the average, current rate
    ''' and time estimate shown in the row.
    ''' </summary>
    Private Sub BgwUserActiveMsgAndTimeCalcs_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BgwUserActiveMsgAndTimeCalcs.ProgressChanged
        Select Case e.ProgressPercentage
            Case 55 ' Updating MsgPerSec Item
                Try
                    Dim CounterUpdateObject As UserPerfCounterUpdates = e.UserState
                    If CounterUpdateObject.Tag IsNot Nothing Then
                        Dim Items As Integer = 0
                        Dim RunningTotal As ULong = 0

                        For Each Value As ULong In CounterUpdateObject.Tag
                            Items += 1
                            RunningTotal += Value
                        Next

                        Dim Result As Integer = 0

                        Try
                            ' "/" gives a Double that is rounded on assignment: samples 3, 4 and 6
                            ' give 13 / 3 = 4.33, so Result is 4. With no samples, 0 / 0 is NaN,
                            ' the conversion throws, and Result stays 0.
                            Result = RunningTotal / Items
                        Catch
                        End Try

                        ' Integer rounding can turn a trickle such as samples 0, 0, 1 into an
                        ' average of 0. When the newest reading is 1, the average is shown as 1
                        ' instead.
                        If CounterUpdateObject.LastValue = 1 And Result = 0 Then
                            Result = 1
                        End If

                        CounterUpdateObject.DataRow.SetCellValue("MSGPerSecAVG", Result, True)
                        CounterUpdateObject.DataRow.SetCellValue("MsgPerSec", CounterUpdateObject.LastValue, True)

                        ' An estimate needs a non-zero rate and both active totals present (not
                        ' DBNull) and non-zero. Otherwise the row shows "Calculating...".
                        If ((Result <> 0) AndAlso (Not DBNull.Value.Equals(CounterUpdateObject.DataRow.GetCellValue("Total Active Items"))) AndAlso (Not DBNull.Value.Equals(CounterUpdateObject.DataRow.GetCellValue("Total Active Processed")))) AndAlso CounterUpdateObject.DataRow.GetCellValue("Total Active Items") <> 0 AndAlso CounterUpdateObject.DataRow.GetCellValue("Total Active Processed") <> 0 Then
                            Dim TotalActiveItems As ULong = CounterUpdateObject.DataRow.GetCellValue("Total Active Items")
                            Dim TotalActiveProcessed As ULong = CounterUpdateObject.DataRow.GetCellValue("Total Active Processed")

                            Try
                                ' Remaining items divided by the average rate give seconds: 1000
                                ' items, 400 processed and rate 4 give 600 / 4 = 150, shown as
                                ' 00:02:30. If processed exceeds items, the ULong subtraction
                                ' overflows. A count too large for TimeSpan's Integer seconds also
                                ' throws. Both fall to "Calculating...".
                                Dim TotalRemainingSeconds As ULong = (TotalActiveItems - TotalActiveProcessed) / Result
                                Dim TimeToComplete As New TimeSpan(0, 0, TotalRemainingSeconds)
                                CounterUpdateObject.DataRow.SetCellValue("EstTimeToComplete", TimeToComplete.ToString, True)
                            Catch ex As Exception
                                CounterUpdateObject.DataRow.SetCellValue("EstTimeToComplete", "Calculating...", True)
                            End Try
                        Else
                            CounterUpdateObject.DataRow.SetCellValue("EstTimeToComplete", "Calculating...", True)
                        End If
                    End If
                    CounterUpdateObject = Nothing
                Catch Ex As Exception

                End Try

        End Select
    End Sub

    ''' <summary>
    ''' An enabled DispatchTimer is taken to mean the batch is still running, so the user must
    ''' confirm before a report of partial results is opened.
    ''' </summary>
    Private Sub MigrationBatchDetailReportToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MigrationBatchDetailReportToolStripMenuItem.Click
        If DispatchTimer.Enabled = True Then
            If MsgBox("This migration batch has not yet completed. Are you sure you would still like to run this report?", MsgBoxStyle.YesNo, "Batch still running") = MsgBoxResult.No Then
                Exit Sub
            End If
        End If

        Dim ReportForm As New FrmReport
        ' FileDB is handed to the report form through its three-argument default property,
        ' together with the dry-run flag, background flag and migration package.
        ReportForm(_DryRunModeEnabled, _IsBackGround, _MigrationPackage) = FileDB
        ReportForm.ReportViewer1.LocalReport.ReportEmbeddedResource = ("RptDetail.rdlc")
        ' The report is modal, so the console waits here until it is closed.
        ReportForm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Every time the panel is shown it is wiped and reloaded, and the Hide menu item is enabled
    ''' only while it is visible. DoUserProps hides the panel when loading fails, which runs the
    ''' hidden branch here and disables the item again.
    ''' </summary>
    Private Sub UserProps_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UserProps.VisibleChanged
        If UserProps.Visible Then
            ClearUserPropsUIFields()
            DoUserProps()
            HideUserPropertiesToolStripMenuItem.Enabled = True
        Else
            ClearUserPropsUIFields()
            HideUserPropertiesToolStripMenuItem.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Resets every label to its bare caption or N/A text and empties the instance label's Tag.
    ''' This keeps one user's values from remaining on screen after another user's load fails
    ''' partway.
    ''' </summary>
    Private Sub ClearUserPropsUIFields()
        UserProps_DisplayName.Text = "Display Name: " 'clear existing values
        UserProps_SourceSvr.Text = "Source server: "
        UserProps_TargetSvr.Text = "Target server: "
        UserProps_TargetMailboxStore.Text = "Target mailbox store: "
        UserProps_IsDryRun.Text = "Is Dry Run: "
        UserProps_StartTime.Text = "Start Time: "
        UserProps_CompletedTime.Text = "Completed Time: "
        UserProps_Status.Text = "State: "
        UserProps_TotalItems.Text = "Total Items: N/A"
        UserProps_TotalSize.Text = "Total Size: N/A"
        UserProps_SkipCount.Text = "Items Skipped: N/A"
        UserProps_PID.Text = "Active Process PID: Not Active"
        UserProps_ActiveStartTime.Text = "Active Process Start: N/A"
        UserProps_UserFileName.Text = "Instance ID: N/A"
        UserProps_UserFileName.Tag = String.Empty
        UserProps_SourceMailboxStore.Text = "Source Mailbox Store: N/A"
    End Sub

    ''' <summary>
    ''' Fills the details panel for the selected grid row. Live grid values are combined with the
    ''' fields saved in that user's .dat file. The panel is hidden when nothing is selected, the
    ''' file gives no data, or anything throws.
    ''' </summary>
    Private Sub DoUserProps()
        ClearUserPropsUIFields()
        Try
            If _UserPropsSelectedItem IsNot Nothing Then
                Dim UserPropsData As Dictionary(Of String, Object) = Nothing
                ' The row's "Tag" cell is taken from FileDB at the grid row's ListIndex. It holds
                ' the user's file path, whose name also serves as the instance id.
                Dim FileTag As String = FileDB.Rows(_UserPropsSelectedItem.ListIndex).GetCellValue("Tag")
                ' The row reload and the file read share DataRowsSynchlock, so other code that
                ' takes this lock cannot work on the row list during them.
                SyncLock DataRowsSynchlock
                    _UserPropsSelectedItem.Refresh(Infragistics.Win.UltraWinGrid.RefreshRow.ReloadData) ' RefreshRowFromDB
                    ' Path.ChangeExtension swaps the Tag's extension, so "abc.xyz" is read as
                    ' "abc.dat". The values are copied into a plain dictionary before the
                    ' FileProps object is disposed.
                    Using UserFile As New Ellerix.TORRADORCommon.FileProps(Path.ChangeExtension(FileDB.Rows(_UserPropsSelectedItem.ListIndex).GetCellValue("Tag"), ".dat"), True)
                        UserFile.GetDatafromFile(False)
                        UserPropsData = UserFile.CopyAllDataToNewDictionary
                    End Using

                End SyncLock

                If (Not UserPropsData Is Nothing) AndAlso (UserPropsData.Count <> 0) Then
                    UserProps_UserFileName.Text = "Instance ID: " & Path.GetFileNameWithoutExtension(FileTag)
                    UserProps_UserFileName.Tag = FileTag
                    If UserPropsData.ContainsKey("SourceMailboxStore") Then
                        UserProps_SourceMailboxStore.Text = "Source Mailbox Store: " & UserPropsData("SourceMailboxStore")
                    End If
                    If UserPropsData.ContainsKey("displayname") Then
                        ' A "!" anywhere in the Tag path marks the user as VIP in the display name
                        ' label.
                        If FileTag.Contains("!") Then
                            UserProps_DisplayName.Text = "Display Name: " & UserPropsData("displayname") & " (VIP USER)"
                        Else
                            UserProps_DisplayName.Text = "Display Name: " & UserPropsData("displayname")
                        End If
                    End If
                    If UserPropsData.ContainsKey("SourceServer") Then
                        UserProps_SourceSvr.Text = "Source server: " & UserPropsData("SourceServer")
                    End If
                    If UserPropsData.ContainsKey("TargetExchServer") Then
                        UserProps_TargetSvr.Text = "Target server: " & UserPropsData("TargetExchServer")
                    End If
                    If UserPropsData.ContainsKey("TargetMailboxStore") Then
                        UserProps_TargetMailboxStore.Text = "Target mailbox store: " & UserPropsData("TargetMailboxStore")
                    End If
                    If UserPropsData.ContainsKey("IsDryRun") Then
                        UserProps_IsDryRun.Text = "Is Dry Run: " & UserPropsData("IsDryRun")
                    Else
                        ' Files without an IsDryRun entry fall back to the console's current
                        ' dry-run setting.
                        UserProps_IsDryRun.Text = "Is Dry Run: " & _DryRunModeEnabled.ToString
                    End If
                    If UserPropsData.ContainsKey("StartTime") Then
                        UserProps_StartTime.Text = "Start Time: " & UserPropsData("StartTime")
                    End If

                    UserProps_Status.Text = "State: " & _UserPropsSelectedItem.Cells("State").Value

                    ' Any state text containing "Active" counts as running. A running user shows
                    ' process PID and start time (time of day only), while any other state shows
                    ' the completed time, if one was saved.
                    If _UserPropsSelectedItem.Cells("State").Value.ToString.Contains("Active") Then
                        If UserPropsData.ContainsKey("ProcessPID") Then
                            UserProps_PID.Text = "Active Process PID: " & UserPropsData("ProcessPID").ToString
                        Else
                            UserProps_PID.Text = "Active Process PID: Not ready (Refresh)"
                        End If

                        If UserPropsData.ContainsKey("ProcessStartTime") Then
                            UserProps_ActiveStartTime.Text = "Active Process Start: " & CDate(UserPropsData("ProcessStartTime")).ToShortTimeString
                        Else
                            UserProps_ActiveStartTime.Text = "Active Process Start: " & " Not ready (Refresh)"
                        End If

                    Else
                        If UserPropsData.ContainsKey("CompletedTime") Then
                            UserProps_CompletedTime.Text = "Completed Time: " & UserPropsData("CompletedTime")
                        End If
                    End If

                    ' A zero in the grid's active item count is taken to mean the user is not
                    ' running, and the saved total is used. Otherwise the live grid count wins.
                    If _UserPropsSelectedItem.Cells("Total Active Items").Value = 0 AndAlso UserPropsData.ContainsKey("TotalItems") Then 'Not currently running get value from User's dat file
                        UserProps_TotalItems.Text = "Total Items: " & UserPropsData("TotalItems")
                    Else 'Currently running get value from live data in grid
                        UserProps_TotalItems.Text = "Total Items: " & _UserPropsSelectedItem.Cells("Total Active Items").Value
                    End If
                    ' The mailbox size column is preferred. The active size reported over the mail
                    ' slot is used only while it is still 0.
                    If _UserPropsSelectedItem.Cells("Total Mailbox Size").Value = 0 Then
                        UserProps_TotalSize.Text = "Total Size: " & _UserPropsSelectedItem.Cells("Total Active Size").Value
                    Else
                        UserProps_TotalSize.Text = "Total Size: " & _UserPropsSelectedItem.Cells("Total Mailbox Size").Value
                    End If

                    ' Background mode changes only the label text to "(BackFill)". In both modes a
                    ' zero grid count falls back to the file's saved value.
                    If _IsBackGround = True Then
                        If _UserPropsSelectedItem.Cells("Items Skipped").Value = 0 AndAlso UserPropsData.ContainsKey("ItemsSkipped") Then
                            UserProps_SkipCount.Text = "Items Skipped(BackFill): " & UserPropsData("ItemsSkipped")
                        Else
                            UserProps_SkipCount.Text = "Items Skipped(BackFill): " & _UserPropsSelectedItem.Cells("Items Skipped").Value
                        End If
                    Else
                        If _UserPropsSelectedItem.Cells("Items Skipped").Value = 0 AndAlso UserPropsData.ContainsKey("ItemsSkipped") Then
                            UserProps_SkipCount.Text = "Items Skipped: " & UserPropsData("ItemsSkipped")
                        Else
                            UserProps_SkipCount.Text = "Items Skipped: " & _UserPropsSelectedItem.Cells("Items Skipped").Value
                        End If
                    End If

                    UserPropsData.Clear()
                    UserPropsData = Nothing
                Else
                    UserProps.Visible = False
                End If
            Else
                UserProps.Visible = False
            End If
        Catch ex As Exception
            UserProps.Visible = False
            Try
                FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\MigConsoleExceptions.txt", Now.ToString("s") & " - " & ex.Message & vbCrLf & ex.StackTrace & vbCrLf & vbCrLf, True)
            Catch
            End Try
        End Try

    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' The link forces a fresh reload of the panel, for example after the PID showed "Not ready
        ' (Refresh)".
        DoUserProps()
    End Sub

    Private Sub ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem2.Click
        ' Toggles whether the console stays above other windows and keeps the menu check mark in
        ' step with TopMost.
        If Me.TopMost Then
            Me.TopMost = False
            ToolStripMenuItem2.Checked = False
        Else
            Me.TopMost = True
            ToolStripMenuItem2.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' The menu text names the action now available, so a closed host offers Enable and an opened
    ''' one offers Disable.
    ''' </summary>
    Private Sub serviceHost_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles serviceHost.Closed
        WCFServerStatus.Image = My.Resources.Resources.offline
        WCFServerStatus.ToolTipText = "Remote console management is off-line"
        TSRemoteManagement.Text = "Enable Remote Management"
    End Sub

    Private Sub serviceHost_Opened(ByVal sender As Object, ByVal e As System.EventArgs) Handles serviceHost.Opened
        WCFServerStatus.Image = My.Resources.Resources.online
        WCFServerStatus.ToolTipText = "Remote console management is on-line"
        TSRemoteManagement.Text = "Disable Remote Management"
    End Sub

#Region "Remote Management"
    ''' <summary>
    ''' Replaces the host with a new one for ConsoleManager and opens it. Closing an opened old host
    ''' first raises its Closed handler. Because serviceHost is the field these handlers are wired
    ''' to, assigning the new instance moves Opened and Closed to it. Open failures, such as a busy
    ''' endpoint, are logged and leave the new host unopened.
    ''' </summary>
    Private Sub DoSetupWCF()
        Try
            If serviceHost IsNot Nothing Then
                If serviceHost.State = CommunicationState.Opened Then
                    serviceHost.Close()
                End If
            End If

            serviceHost = New ServiceHost(GetType(ConsoleManager))
            serviceHost.Open()

        Catch ex As Exception
            Try
                FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\MigConsoleExceptions.txt", Now.ToString("s") & " - " & ex.Message & vbCrLf & ex.StackTrace & vbCrLf & vbCrLf, True)
            Catch
            End Try
        End Try
    End Sub

    Private Sub BGWWCF_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BGWWCF.DoWork
        Try
            ' The SPN is registered on a worker thread. Failure is only logged, so the host is
            ' still opened when the worker completes.
            AddSpnToCurrentUser(EnumAndConstant.MigConsoleWCFSPN)
        Catch ex As Exception
            Try
                FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\MigConsoleExceptions.txt", Now.ToString("s") & " - " & ex.Message & vbCrLf & ex.StackTrace & vbCrLf & vbCrLf, True)
            Catch
            End Try
        End Try
    End Sub

    Private Sub BGWWCF_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BGWWCF.RunWorkerCompleted
        ' The host is opened only after the SPN step has finished, whether or not it succeeded.
        DoSetupWCF()
    End Sub

    Private Sub TSRemoteManagement_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSRemoteManagement.Click

        If serviceHost IsNot Nothing Then
            ' Only Opened, Closed and Faulted are acted on; a faulted host is aborted and replaced,
            ' and a host in any other state is left as it is by the click.
            Select Case serviceHost.State
                Case CommunicationState.Opened
                    If (MsgBox("Are you sure you want to disable remote management? If disabled, no remote management tasks will be available and anyone already connected will be dropped.", MsgBoxStyle.YesNo, "Confirm") = MsgBoxResult.Yes) Then
                        serviceHost.Close()
                    End If
                Case CommunicationState.Closed
                    DoSetupWCF()
                Case CommunicationState.Faulted
                    ' A faulted ServiceHost cannot be closed normally, so it is aborted before a
                    ' new one is built.
                    serviceHost.Abort()
                    DoSetupWCF()
            End Select
        Else
            DoSetupWCF()
        End If
    End Sub
#End Region

    Private Sub TransferUsersBetweenMigrationConsolesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TransferUsersBetweenMigrationConsolesToolStripMenuItem.Click
        Dim NeedtoStartRemoteManagement As Boolean = False

        ' Check to see if we have remote management up and running
        'If So Start up Transfer Dialog
        'If Not then ask if remote management should be started
        'If yes start remote management    
        If serviceHost IsNot Nothing Then
            If serviceHost.State <> ServiceModel.CommunicationState.Opened Then
                NeedtoStartRemoteManagement = True
            End If
        Else
            NeedtoStartRemoteManagement = True
        End If

        ' Answering Yes runs the same logic as the remote-management menu item. The wizard is
        ' started after that call, whatever state the host reaches. Answering No cancels the
        ' transfer.
        If NeedtoStartRemoteManagement Then
            If MsgBox("Remote management on this host is not enabled. In order to transfer users between consoles this feature must be enabled. Would you like to enabled it now?", MsgBoxStyle.YesNo, "Remote Management not enabled") = MsgBoxResult.Yes Then
                TSRemoteManagement_Click(Me, Nothing)
            Else
                Exit Sub
            End If
        End If

        ' start tranfer dailog
        Dim RemoteProcess As New Process
        ' RemoteConsole.exe is expected beside this executable. Its "/transfer" argument is
        ' followed by the working path wrapped in double quotes (Chr(34)), so a path with spaces
        ' stays one argument.
        RemoteProcess.StartInfo = New ProcessStartInfo(My.Application.Info.DirectoryPath & "\RemoteConsole.exe")
        RemoteProcess.StartInfo.WindowStyle = ProcessWindowStyle.Normal
        RemoteProcess.StartInfo.Arguments = "/transfer" & " " & Chr(34) & Workingpath & Chr(34)

        Try
            RemoteProcess.Start()
        Catch ex As Exception
            ' Start failures, such as a missing executable, are reported to the user with the full
            ' exception text rather than logged.
            MsgBox("Error starting Transfer User Wizard. The error was: " & ex.ToString, MsgBoxStyle.Critical, "Can't start Trnasfer User Wizard")
        End Try

    End Sub


End Class
