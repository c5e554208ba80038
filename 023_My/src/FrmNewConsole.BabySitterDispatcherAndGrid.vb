Imports Ellerix.TORRADORCommon.EllerixADHelperClass
Imports System.DirectoryServices.AccountManagement
Imports System.Threading
Imports System.IO
Imports Ellerix.TORRADORCommon.EnumAndConstant
Imports Ellerix.TORRADORCommon
Imports System.Net.Mail
Imports System.Web
Imports System.Collections.Concurrent
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinDataSource
Imports Microsoft.Win32

Partial Public Class FrmNewConsole
    Inherits ComponentFactory.Krypton.Toolkit.KryptonForm



#Region "Backsitter Routines"


    Private Sub BabySitter_Tick(sender As Object, e As EventArgs) Handles BabySitter.Tick


        ' The timer stays off for the whole tick so a slow tick cannot overlap the next one. It is
        ' turned back on in the Finally block at the end, so it is restored even when an exception
        ' escapes.
        BabySitter.Enabled = False
        Try

            If ToolTip1.Active Then
                ToolTip1.RemoveAll()
                ToolTip1.Active = False
            End If
            ' UnlockAccount is retried on every tick while lockout is set. Failures are ignored so the
            ' tick continues.
            If Not lockout Is Nothing Then
                Try
                    lockout.UnlockAccount()
                Catch ex As Exception

                End Try
            End If


            ' The memory manager runs only when EnableMemoryManager is True; the setting defaults to
            ' False.
            If HelperClass.ObtainAppSetting("EnableMemoryManager", HelperClass.AppSettingType.SystemEnv, "Control", False, "") = True Then

                Try
                    'MemMgr -----------------------------------Do memory check on workers
                    If Not Workers Is Nothing Then
                        For Each Worker As System.Diagnostics.Process In Workers
                            ' Each worker has its own Try so an exited or inaccessible process does
                            ' not stop checks on the rest.
                            Try
                                If Worker.HasExited = False Then


                                    ' Each worker PID is checked at most once every 20 minutes. A PID
                                    ' seen for the first time is checked at once. Example: first seen
                                    ' at 10:00, checked, next check due at 10:20; ticks before 10:20
                                    ' skip it, and the check at 10:20 moves the due time to 10:40.
                                    Dim CheckThis As Boolean = False
                                    If WorkerMemHelper.ContainsKey(Worker.Id) Then
                                        If DateTime.Now >= WorkerMemHelper(Worker.Id) Then
                                            ' WorkingSet64 is in bytes, so _max is compared as a byte
                                            ' count.
                                            If Worker.WorkingSet64 > _max Then
                                                CheckThis = True
                                            End If
                                            WorkerMemHelper(Worker.Id) = DateTime.Now.AddMinutes(20)
                                        End If
                                    Else
                                        If Worker.WorkingSet64 > _max Then
                                            CheckThis = True
                                        End If
                                        WorkerMemHelper.Add(Worker.Id, DateTime.Now.AddMinutes(20))

                                    End If

                                    If System.Environment.OSVersion.Platform = System.PlatformID.Win32NT Then
                                        'MemMgr
                                        If CheckThis Then
                                            ' Passing -1 for both sizes asks Windows to trim the
                                            ' process's working set as far as it can. A zero return
                                            ' means failure, and the Win32 error code is appended to
                                            ' MemMgr.txt next to the executable.
                                            If SetProcessWorkingSetSize(Worker.Handle, -1, -1) = 0 Then
                                                Dim err As Integer = System.Runtime.InteropServices.Marshal.GetLastWin32Error()
                                                File.AppendAllText(My.Application.Info.DirectoryPath + "\MemMgr.txt", "Error on setprocessworkingset on PID:" + Worker.Id.ToString + " = " + err.ToString)
                                            End If

                                        End If

                                    End If

                                End If
                            Catch ex As Exception

                            End Try
                        Next

                    End If
                Catch ex As Exception

                End Try
            End If


            ' Views are refreshed only when the dispatcher is neither scheduled nor running, so a
            ' refresh does not compete with a dispatch cycle. The grid-timer flag is cleared only once
            ' nothing is pending and no workers remain.
            If DispatchTimer.Enabled = False Then
                If BGWDispatcher.IsBusy = False Then
                    If DoRefreshFromGridTimer OrElse RefreshNeeded Then
                        DataChanged = True

                        DoUIViews(Refreshmode.ModeDefault, "", Nothing)
                        If GetPendingCount() = 0 AndAlso Workers.Count = 0 Then
                            DoRefreshFromGridTimer = False
                        End If
                    End If
                End If
            End If

            If GetPendingCount() = 0 AndAlso Workers.Count = 0 AndAlso _DelegateProcessKickedOffOnce = False Then
                'ok, we have just restored all the pending items, set flag to kick off the delegate rerun
                _DelegateProcessKickedOffOnce = False

                ' FileInfo caches Exists from its first read, so Refresh is needed before each test.
                ' The _consoleRunningFile file is deleted only when nothing is pending, no workers run and
                ' delegate processing has not been flagged. In every other case it is created empty if
                ' absent.
                _consoleRunningFile.Refresh()

                If _consoleRunningFile.Exists = True Then
                    _consoleRunningFile.Delete()
                End If
            Else
                _consoleRunningFile.Refresh()
                If _consoleRunningFile.Exists = False Then
                    _consoleRunningFile.Create().Close()
                End If
            End If


            ' This is called on every tick; the method itself checks the pending and worker counts and
            ' its once flag.
            KickoffDelegateProcessor()

            ' Stage two starts automatically at most once per console run. It needs background mode,
            ' AutoStartStageTwo, an idle batch and a stopped dispatch timer. The selection is replaced
            ' with exactly the StageOneComplete rows before DoStageTwo runs.
            If _IsBackGround = True AndAlso StageTwoKickoffOnce = False Then

                If _ConsoleSettings.HasProp("AutoStartStageTwo") AndAlso _ConsoleSettings.GetProp("AutoStartStageTwo") = True Then
                    If GetPendingCount() = 0 AndAlso Workers.Count = 0 AndAlso DispatchTimer.Enabled = False Then
                        UltraGrid1.Selected.Rows.Clear()
                        For Each row As UltraGridRow In UltraGrid1.Rows
                            If row.Cells("gridstate").Value = GridState.StageOneComplete Then
                                row.Selected = True
                            End If
                        Next
                        DoStageTwo()
                        StageTwoKickoffOnce = True
                    End If
                End If
            End If

        Finally
            BabySitter.Enabled = True
        End Try
    End Sub


#End Region

#Region "Stage One Dispatching done here"


    Private Sub KickoffDelegateProcessor(Optional ByRef Force As Boolean = False)

        ' Intra-org migrations and the KeepMailboxButConvertToUser scenario mark delegate
        ' processing done without ever launching the resolver.
        If _MigrationPackage.MigrationType.IntraOrgMigration Then
            _DelegateProcessKickedOffOnce = True
            'do not rerun, this is an intraorg migration or we are doign type c migration
            Exit Sub
        End If

        If _MigrationPackage.CurrentMigrationScenario = MigrationScenario.KeepMailboxButConvertToUser Then
            _DelegateProcessKickedOffOnce = True
            Exit Sub
        End If


        'this is responsible for re-running delegate processing once the batch completes
        'it checks to ensure the continue flag is false 
        '(only when continue flag is false that we know that the operator expressly indicated that we should delete delegations after a cutover for this batch)

        Try
            If (GetPendingCount() = 0 AndAlso Workers.Count = 0) OrElse Force = True Then
                If Force Then
                    _DelegateProcessKickedOffOnce = False
                End If
                If _DelegateProcessKickedOffOnce = False Then
                    'this code runs whenever a migration that has continue set to false has completed and there is no ongoing migrations (pending or processing)
                    'therefore it needs only run once after each completed batch.
                    'it will be called in this way repeatedly until the "force" argument is used in cases where the delegate process needs to be initiated for other reasons.
                    _ConsoleSettings.GetDatafromFile(False)
                    ' This persisted property is the real once-per-batch guard. The settings are
                    ' re-read from file first, and once the property exists nothing below runs
                    ' again. Force only resets the in-memory flag, so after a finished batch Force
                    ' = True still launches nothing while the file holds
                    ' DelegateProcessKickedOffOnce.
                    If Not _ConsoleSettings.HasProp("DelegateProcessKickedOffOnce") Then
                        _ConsoleSettings.SetProp("DelegateProcessKickedOffOnce", True)
                        _ConsoleSettings.WriteDataToFIle()
                        ' In dry-run mode the property is written and the flag set, but no
                        ' resolver is launched.
                        If _DryRunModeEnabled Then
                            _DelegateProcessKickedOffOnce = True

                            Exit Sub
                        End If
                        'update whenchanged attribute to trigger that the batch is done so services can process due deleted removals
                        If _MigrationPackage.IsDryRunMode = False Then
                            Try
                                If _MigrationPackage.ADLDSSettings.ADLDSConnectionInfo.Enabled = True Then
                                    If Not ADLDSBatch Is Nothing Then


                                        ' The completion time is stored in UTC.
                                        SetProp(ADLDSBatch, "PS-WhenCompleted", Date.Now.ToUniversalTime, True)
                                    End If
                                End If
                            Catch ex As Exception
                                ' Any failure turns ADLDS off for the rest of this session and is
                                ' logged to MigConsoleExceptions.txt. Failures while logging are
                                ' ignored.
                                _MigrationPackage.ADLDSSettings.ADLDSConnectionInfo.Enabled = False
                                Try

                                    My.Computer.FileSystem.WriteAllText(My.Application.Info.DirectoryPath + "\MigConsoleExceptions.txt", Now.ToString("s") + " - " + ex.Message + vbCrLf + ex.StackTrace + vbCrLf + vbCrLf, True)

                                Catch ex1 As Exception

                                End Try
                            End Try

                        End If
                        If _MigrationPackage.IsDryRunMode = False Then
                            RerunExchangeDelegatesProcessorToolStripMenuItem.Enabled = True
                        End If

                        ' One ExchangeDelegatesProcessor.exe is started per *.drpkg file in
                        ' Workingpath, with the package path as its argument. With no package
                        ' files nothing starts and the in-memory flag stays False, but the
                        ' settings file was already written above, so later calls will not retry.
                        Dim delegatepackagelist() As String = Directory.GetFiles(Workingpath, "*.drpkg")
                        If IsArrayValid(delegatepackagelist) Then
                            For Each drpkg In delegatepackagelist
                                Dim nextmp As New Process
                                nextmp.StartInfo = New ProcessStartInfo("ExchangeDelegatesProcessor.exe")
                                nextmp.StartInfo.Arguments = drpkg
                                nextmp.StartInfo.WorkingDirectory = Workingpath
                                nextmp.StartInfo.UseShellExecute = False

                                ' If the start fails, a message is shown and the resolver is
                                ' started again with no arguments so the operator can fill in its
                                ' dialog. The message box is modal and appears once per failing
                                ' package.
                                Try
                                    nextmp.Start()
                                Catch
                                    MsgBox("A problem occurred when trying to execute the delegate resolver.  You will need to fill out the information on the following dialog in order to resolve delegates in for the target accounts.", MsgBoxStyle.Information, "Delegate Resolver")
                                    Try
                                        nextmp.StartInfo.Arguments = ""
                                        nextmp.Start()
                                    Catch

                                    End Try
                                End Try

                                nextmp.Dispose()
                                ' Set even when both start attempts failed.
                                _DelegateProcessKickedOffOnce = True
                            Next
                        End If


                    End If
                End If


            End If
        Catch ex As Exception
            Try
                My.Computer.FileSystem.WriteAllText(My.Application.Info.DirectoryPath + "\MigConsoleExceptions.txt", Now.ToString("s") + " - " + ex.Message + vbCrLf + ex.StackTrace + vbCrLf + vbCrLf, True)
            Catch ex4 As Exception

            End Try

        End Try
    End Sub


    Private Sub KickOffBackgroundMigrator(Optional ByRef Force As Boolean = False, Optional CalledFrom_Close As Boolean = False)

    End Sub


    Private Sub BGWDispatcher_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BGWDispatcher.DoWork
        If Thread.CurrentThread.Name Is Nothing Then Thread.CurrentThread.Name = "Dispatch Thread"
        'always execute the following code if we end up calling this again or not
        'so that we re-evaluate all items that need to be back fresh when they complete, 
        SyncLock DispathcedObjectLocker
            ' A new list is made at the start of every cycle so RunWorkerCompleted refreshes only
            ' the items dispatched in this cycle. The lock is shared with the ProgressChanged and
            ' RunWorkerCompleted handlers.
            ListOfDispatchedObjects = New List(Of String)
        End SyncLock
        Dispatch(sender)

    End Sub

    ''' <summary>
    ''' Progress codes: 1 and 33 set the status text, 2 marks a row dispatched, 3 calls Update on
    ''' the object passed, 65 records a dispatched file and writes its PID and start times, and 3333
    ''' shows the concurrency maximum.
    ''' </summary>
    Private Sub BGWDispatcher_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles BGWDispatcher.ProgressChanged
        'this is the status bar / status bar label under the grid that updates to show what the current state of the console is and updates
        'this is implemented now as a labed next to the end of the grid with background event change  - A simple label.

        Select Case e.ProgressPercentage
            Case 1
                lblStatus.Text = e.UserState.ToString
            Case 2
                Dim dr As UltraDataRow = CType(e.UserState, UltraDataRow)
                dr.SetCellValue("Status", "Dispatched", True)
                dr.SetCellValue("State", "Active", True)
                dr("gridstate") = GridState.Active
                dr.SetCellValue("Start Time", Date.Now)
                dr.SetCellValue("Icon", clock_run)
                'trying to update that quickly during a disptacher run - caused hang needed a refresh to show that.
                DoGridLayoutActual(_currentView)
                'use this event in this thread fine
            Case 3
                'this is the properties that when a new migration is dispatched will store the name of the console run in which the migration has been dispatched
                'These properties if found will be updated each time the console runs and will be used to track closed items that were not properly closed because of a console crash etc
                'So, this update sub is executed in a safe way that will ensure the thread is not being used by any other external source when being updated
                e.UserState.Update()
                'have seen issue where entire migration can be dispatched before the grid can actually be updated
                'also have and issue where grid takes longer to update the older it gets and I have seen that a dispatch may be very quick when the grid ahs more than 1K items in memory.
            Case 33
                'raised after dispatch process has started a worker, update status bar with dispatch list
                'use this events to update a grid that displays the status of the dispatchers and workers to the user so they get feedback on whether it's working or not
                lblStatus.Text = e.UserState.ToString
            Case 65

                'sent at end of dispatch cycle-stage one
                Dim p As Proc = e.UserState
                SyncLock DispathcedObjectLocker
                    ' Files added here are refreshed individually once the worker completes.
                    ListOfDispatchedObjects.Add(p._DispatchFileName)
                End SyncLock
                Using dispatchedprops As New FileProps(p._Filename, False)
                    dispatchedprops.GetDatafromFile(False)
                    dispatchedprops.SetProp("ProcessStartTime", p._StartTime)
                    dispatchedprops.SetProp("ProcessPID", p._PID)
                    dispatchedprops.SetProp("StartTime", p._StartTime)
                    dispatchedprops.WriteDataToFIle()

                End Using
            Case 3333
                'this is the limit of the # of processes that the console will start up, or the maximum # it will run at the same time.
                ToolStripStatusLabel1.Text = "Concurrency maximum: " + e.UserState.ToString
                ' The Tag keeps the raw concurrency maximum next to the display text.
                ToolStripStatusLabel1.Tag = e.UserState

        End Select
    End Sub


    Private Sub BGWDispatcher_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BGWDispatcher.RunWorkerCompleted
        'Process any refresh requests that are pending refreshes that came up while in a busy thread state or that overlapped during a dispatch
        SyncLock DispathcedObjectLocker
            If Not ListOfDispatchedObjects Is Nothing Then
                If ListOfDispatchedObjects.Count <> 0 Then
                    'send list and do specific list refresh
                    DoUIViews(Refreshmode.SpecficListOfItems, "", ListOfDispatchedObjects.ToArray)
                End If
            End If

        End SyncLock
        RefreshAllViewsToolStripMenuItem.Enabled = True

        If GetPendingCount() <> 0 Then
            'check each migration again

            If PauseMigrationToolStripMenuItem.Text = "&Resume Migration" OrElse UltraToolbarsManager1.Tools("Pause").SharedProps.Caption = "&Resume Migration" Then

                'do nothing, stop the dispatcher from running again
                If Not lblStatus.Text.Contains("A required file, MigrationManagerProcess.exe, is missing. Please replace this file or reinstall the application.") Then
                    lblStatus.Text = "Migration Paused"
                End If
                ' OpenSubKey returns Nothing when the key does not exist, so the ConsolePaused
                ' write needs the key under ConsoleRegPath to exist already and to be writable.
                Registry.LocalMachine.OpenSubKey(ConsoleRegPath, True).SetValue("ConsolePaused", True)

                _MigPaused = True

            Else
                If Not lblStatus.Text.Contains(MemTooHighMessage) Then
                    ' The next dispatch time is now plus DispatchTimer.Interval in milliseconds,
                    ' e.g. an interval of 30000 shows a time 30 seconds ahead. A memory warning
                    ' already on the label is left in place.
                    lblStatus.Text = "Dispatcher Idle - next dispatch at " + Date.Now.Add(New TimeSpan(0, 0, 0, 0, DispatchTimer.Interval)).ToLongTimeString
                End If
                DispatchTimer.Start()

            End If
        Else
            ' With nothing pending, the console is put into the paused state.
            ' DoRefreshFromGridTimer is set so BabySitter keeps refreshing views until the
            ' remaining workers finish.
            lblStatus.Text = "Dispatcher Stopped, no more pending items."
            DoRefreshFromGridTimer = True
            PauseMigrationToolStripMenuItem.Text = "&Resume Migration"
            UltraToolbarsManager1.Tools("Pause").SharedProps.Caption = "&Resume Migration"
            Registry.LocalMachine.OpenSubKey(ConsoleRegPath, True).SetValue("ConsolePaused", True)
            _MigPaused = True

        End If


    End Sub
#End Region

    Private Sub UltraGrid1_AfterCellUpdate(sender As Object, e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles UltraGrid1.AfterCellUpdate

        'redraw the rows
        UltraGrid1.Refresh()


    End Sub


    Private Sub UltraGrid1_AfterColRegionSize(sender As Object, e As Infragistics.Win.UltraWinGrid.ColScrollRegionEventArgs) Handles UltraGrid1.AfterColRegionSize

    End Sub

    ''' <summary>
    ''' Changing a filter clears the selection so rows hidden by the filter cannot stay selected.
    ''' </summary>
    Private Sub UltraGrid1_AfterRowFilterChanged(ByVal sender As Object, e As Infragistics.Win.UltraWinGrid.AfterRowFilterChangedEventArgs) Handles UltraGrid1.AfterRowFilterChanged
        If Not String.IsNullOrEmpty(e.NewColumnFilter.ToString) Then
            _IsGridFiltered = True
        Else
            _IsGridFiltered = False
        End If


        UltraGrid1.Selected.Rows.Clear()
        DoSelectedLabelUpdate()

    End Sub


    Private Sub DoSelectedLabelUpdate()
        lblSelectedRows.Text = UltraGrid1.Selected.Rows.Count.ToString + " row(s) selected"
        If _IsGridFiltered = True Then
            lblSelectedRows.Text = lblSelectedRows.Text + " (View Filtered)"
        End If
    End Sub

    Private Sub UltraGrid1_AfterSelectChange(ByVal sender As Object, e As Infragistics.Win.UltraWinGrid.AfterSelectChangeEventArgs) Handles UltraGrid1.AfterSelectChange
        ' Action rules: restart needs every selected row Failed, second stage needs every row
        ' StageOneComplete, and the log viewer needs exactly one such row. Any mix disables them.
        FailedSelections.Clear()
        StageOneSelections.Clear()
        If UltraGrid1.Selected.Rows.Count = 0 Then
            ViewLogToolStripMenuItem.Enabled = False
            RestartToolStripMenuItem.Enabled = False
            ToolStripMenuItemBeginsecondstagepass.Enabled = False
            UserProps.Visible = False

        Else
            For Each r As UltraGridRow In UltraGrid1.Selected.Rows
                If r.Cells("gridstate").Value = GridState.Failed Then
                    FailedSelections.Add(r)
                End If
                If r.Cells("gridstate").Value = GridState.StageOneComplete Then
                    StageOneSelections.Add(r)
                End If
            Next
            If UltraGrid1.Selected.Rows.Count = FailedSelections.Count Then
                ToolStripMenuItemBeginsecondstagepass.Enabled = False

                If FailedSelections.Count = 1 Then
                    ViewLogToolStripMenuItem.Enabled = True
                    RestartToolStripMenuItem.Enabled = True
                Else
                    ViewLogToolStripMenuItem.Enabled = False
                    RestartToolStripMenuItem.Enabled = True
                End If


            ElseIf UltraGrid1.Selected.Rows.Count = StageOneSelections.Count Then

                If StageOneSelections.Count = 1 Then
                    ViewLogToolStripMenuItem.Enabled = True
                    ToolStripMenuItemBeginsecondstagepass.Enabled = True
                    RestartToolStripMenuItem.Enabled = False
                Else
                    ViewLogToolStripMenuItem.Enabled = False
                    ToolStripMenuItemBeginsecondstagepass.Enabled = True
                    RestartToolStripMenuItem.Enabled = False
                End If

            Else
                ViewLogToolStripMenuItem.Enabled = False
                RestartToolStripMenuItem.Enabled = False
                ToolStripMenuItemBeginsecondstagepass.Enabled = False
            End If

            'update userprops object if visible only 1 row selection.

            If UltraGrid1.Selected.Rows.Count = 1 Then

                ' The user props panel follows single selections only. Its contents are redrawn
                ' immediately only if it was already showing.
                _UserPropsSelectedItem = UltraGrid1.Selected.Rows(0)

                If UserProps.Visible = True Then
                    DoUserProps()
                End If

                UserProps.Visible = True


            Else
                UserProps.Visible = False
            End If

        End If


        DoSelectedLabelUpdate()
        lblSelectedRows.Text = UltraGrid1.Selected.Rows.Count.ToString + " row(s) selected"

        If _IsGridFiltered Then
            lblSelectedRows.Text = lblSelectedRows.Text + " (Filtered)"
        End If
    End Sub


    Private Sub ContextMenuStrip_working_Closed(ByVal sender As Object, e As System.Windows.Forms.ToolStripDropDownClosedEventArgs) Handles ContextMenuStrip_working.Closed
        ' Clears the detail item's Tag on close so a later open cannot reuse a stale value.
        ShowDetailStatusToolStripMenuItem.Tag = Nothing
    End Sub


    Private Sub ContextMenuStrip_working_Opening(ByVal sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip_working.Opening
        If UltraGrid1.Selected.Rows.Count = 0 Then
            'don't allow this context menu when no mailbox is selected.
            e.Cancel = True

            Exit Sub
        End If

        If UltraGrid1.Selected.Rows.Count = 1 Then
            ' The row is reloaded first so the Tag and State text tested below is current.
            UltraGrid1.Selected.Rows(0).Refresh(RefreshRow.ReloadData)

            ' The props file is the Tag path with its extension replaced by .dat in the same
            ' folder, e.g. dir\name.pkg gives dir\name.dat.
            Dim _propsfile As String = System.IO.Path.GetDirectoryName(UltraGrid1.Selected.Rows(0).Cells("Tag").Value.ToString) + "\" + System.IO.Path.GetFileNameWithoutExtension(UltraGrid1.Selected.Rows(0).Cells("Tag").Value.ToString) + ".dat"
            If Not File.Exists(_propsfile) Then
                ShowDetailStatusToolStripMenuItem.Enabled = False
            Else
                Using fp As New FileProps(_propsfile, True)
                    ' A file that cannot be read (a worker writing it) reads as one without a window.
                    Try
                        fp.GetDatafromFile(False)
                    Catch ex As Exception
                    End Try
                    If fp.HasProp("WinHandle") Then
                        ShowDetailStatusToolStripMenuItem.Enabled = True
                    Else
                        ShowDetailStatusToolStripMenuItem.Enabled = False
                        ShowDetailStatusToolStripMenuItem.Tag = Nothing
                    End If
                End Using
            End If

            RestartcompletedMailboxToolStripMenuItem.Enabled = False
            BeginsecondStagePassToolStripMenuItem.Enabled = False

            ' Failed and completed are told apart by substrings of the Tag path.
            ' "StageOneCompleted" also contains "Completed", so it is tested inside the Completed
            ' branch.
            If UltraGrid1.Selected.Rows(0).Cells("Tag").Value.ToString.Contains("Failed") Then


                TSRestartFailed.Enabled = True

                TSViewLog.Enabled = True


            ElseIf UltraGrid1.Selected.Rows(0).Cells("Tag").Value.ToString.Contains("Completed") Then
                TSViewLog.Enabled = True
                TSRestartFailed.Enabled = False
                TSViewLog.Tag = UltraGrid1.Selected.Rows(0)


                If UltraGrid1.Selected.Rows(0).Cells("Tag").Value.ToString.Contains("StageOneCompleted") Then
                    BeginsecondStagePassToolStripMenuItem.Enabled = True
                Else

                    ' A completed mailbox can be restarted only when items were skipped and some
                    ' were migrated. AllowAllCompletedRestarts overrides both conditions.
                    If UltraGrid1.Selected.Rows(0).Cells("Items Skipped").Value > 0 Then

                        If UltraGrid1.Selected.Rows(0).Cells("Items Migrated").Value <> 0 Then
                            RestartcompletedMailboxToolStripMenuItem.Enabled = True

                        End If

                    Else
                        RestartcompletedMailboxToolStripMenuItem.Enabled = False

                    End If
                    If HelperClass.ObtainAppSetting("AllowAllCompletedRestarts", HelperClass.AppSettingType.SystemEnv, "Control", False, "") = True Then
                        RestartcompletedMailboxToolStripMenuItem.Enabled = True
                    End If
                End If
            Else
                TSRestartFailed.Enabled = False
                TSViewLog.Enabled = True
                TSViewLog.Tag = UltraGrid1.Selected.Rows(0)

            End If
            CancelMigrationToolStripMenuItem.Enabled = False

            If UltraGrid1.Selected.Rows(0).Cells("State").Value.ToString.Contains("Active") Then

                CancelMigrationToolStripMenuItem.Enabled = True
                ' The cancel target is the Tag path without its extension.
                CancelMigrationToolStripMenuItem.Tag = System.IO.Path.GetDirectoryName(UltraGrid1.Selected.Rows(0).Cells("Tag").Value.ToString) + "\" + System.IO.Path.GetFileNameWithoutExtension(UltraGrid1.Selected.Rows(0).Cells("Tag").Value.ToString)
            Else
                CancelMigrationToolStripMenuItem.Enabled = False
                CancelMigrationToolStripMenuItem.Tag = Nothing
            End If


            Select Case UltraGrid1.Selected.Rows(0).Cells("State").Value.ToString
                ' These State strings must match the displayed text exactly.
                Case "Provisioned", "Pending", "Migration Failed, No Rollback", "Failed With Rollback", "Failed No License", "Cutover stage complete, ready for backfill pass"
                    TSRemoveFromMigrationToolStripMenuItem.Enabled = True
                Case Else
                    TSRemoveFromMigrationToolStripMenuItem.Enabled = False
            End Select


            Select Case UltraGrid1.Selected.Rows(0).Cells("State").Value.ToString
                Case "Removed From Migration"
                    RestoreRemovedToolStripMenuItem.Enabled = True

                Case Else
                    RestoreRemovedToolStripMenuItem.Enabled = False

            End Select

        Else
            If UltraGrid1.Selected.Rows.Count > 1 Then

                'check if all selected rows are of the same grid state

                'if all selected rows have a grid state of failed - enable the restart process number (selected rows)
                'if all selected row (count > 1) all have a grid state of stageonecompleted, enable the begin secondstagepass items.
                'if all selected rows (count > 1) have grid state != failed or != StageOneComplete, disable all menu items.

                Dim changedtofalse As Boolean = False
                ' If any selected row is filtered out, the menu is cancelled outright.
                For Each item As UltraGridRow In UltraGrid1.Selected.Rows
                    If item.IsFilteredOut = True Then
                        changedtofalse = True
                        Exit For
                    End If
                Next

                If changedtofalse Then
                    'this logic cancels the context menu display when the selection includes 1 or more rows that are filtered out or invisible no rows actually selected
                    'if the selected rows ocunt =1 or more/ selected but are in fact invisible because they are filtered out - then the context menu cancelled correctly 
                    e.Cancel = True 'This will cancel context menu popup when a selected row is filtered out. Or selected 2 rows and they are filtered out.

                Else

                    RestartcompletedMailboxToolStripMenuItem.Enabled = False
                    BeginsecondStagePassToolStripMenuItem.Enabled = False
                    TSRemoveFromMigrationToolStripMenuItem.Enabled = False
                    TSRestartFailed.Enabled = False
                    TSViewLog.Enabled = False
                    ShowDetailStatusToolStripMenuItem.Enabled = False
                    RestoreRemovedToolStripMenuItem.Enabled = False
                    CancelMigrationToolStripMenuItem.Enabled = False

                    ' All actions are disabled first. The menu opens only if every selected row
                    ' shares the first row's grid state, and that state decides which actions come
                    ' back on.
                    Dim referencestate As GridState = CType(UltraGrid1.Selected.Rows(0).Cells("gridstate").Value, GridState)
                    Dim ok As Boolean = True
                    For Each ritem As UltraGridRow In UltraGrid1.Selected.Rows
                        If ritem.Cells("gridstate").Value <> referencestate Then
                            ok = False
                            Exit For
                        End If
                    Next
                    If ok = False Then
                        e.Cancel = True
                        Exit Sub
                    End If

                    Select Case referencestate
                        Case GridState.Failed
                            TSRestartFailed.Enabled = True
                            'add in	restart failed only action
                            TSRemoveFromMigrationToolStripMenuItem.Enabled = True

                        Case GridState.StageOneComplete

                            TSRemoveFromMigrationToolStripMenuItem.Enabled = True
                            BeginsecondStagePassToolStripMenuItem.Enabled = True


                        Case GridState.Pending, GridState.Provisioned
                            TSRemoveFromMigrationToolStripMenuItem.Enabled = True

                        Case GridState.Active
                            CancelMigrationToolStripMenuItem.Enabled = True

                        Case GridState.Completed
                            If HelperClass.ObtainAppSetting("AllowAllCompletedRestarts", HelperClass.AppSettingType.SystemEnv, "Control", False, "") = True Then
                                RestartcompletedMailboxToolStripMenuItem.Enabled = True
                            End If

                        Case GridState.Removed
                            RestoreRemovedToolStripMenuItem.Enabled = True

                    End Select

                End If

            End If



        End If

    End Sub

    Private Sub UltraGrid1_DoubleClickRow(ByVal sender As Object, e As Infragistics.Win.UltraWinGrid.DoubleClickRowEventArgs) Handles UltraGrid1.DoubleClickRow

        If e.Row.ListObject("gridstate") = GridState.Active Then
            ' PerformClick has no effect while the item is disabled, so this depends on the
            ' enabled state left by the last context menu opening.
            ShowDetailStatusToolStripMenuItem.PerformClick()
        End If
    End Sub

    Private Sub UltraGrid1_InitializeLayout(ByVal sender As Object, e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles UltraGrid1.InitializeLayout
        ' Percent Complete is drawn as a progress bar limited to 0 through 100.
        e.Layout.Bands(0).Columns("Percent Complete").EditorControl = New Infragistics.Win.UltraWinProgressBar.UltraProgressBar()
        e.Layout.Bands(0).Columns("Percent Complete").MaxValue = 100
        e.Layout.Bands(0).Columns("Percent Complete").MinValue = 0


    End Sub

End Class
