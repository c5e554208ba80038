' Builds the console's migration grid from the per-item state files in the working folder, and
' drives the periodic dispatch cycle. Each item's stage is read from its file extension, and
' DoUIViews turns each recognised file into a grid row through MakeDataRow before redrawing with
' DoGridLayoutActual. DispatchTimer_Tick stops the timer, refreshes the rows, and then either
' pauses or starts BGWDispatcher. It pauses when the network is down, when provision-and-pause is
' on, when nothing is pending, or when disk space is low. Both methods send stale .NextItem claims
' back to the queue by renaming them to .mp.
Imports System.IO
Imports ComponentFactory.Krypton.Toolkit
Imports Infragistics.Win.UltraWinToolbars
Imports PowershellScriptExcecutor
Imports Ellerix.TORRADORCommon
Imports Microsoft.Win32

Partial Public Class FrmNewConsole
    Inherits KryptonForm




    ''' <summary>
    ''' Refreshes grid rows for a chosen set of state files. ModeDefault takes every file in
    ''' Workingpath, ModeDispatch takes only .Pending and .mp files, SingleItem takes files whose
    ''' names start with SingleItemPattern, and SpecficListOfItems uses the given paths as they are.
    ''' </summary>
    Private Sub DoUIViews(Optional ByVal Mode As Refreshmode = Refreshmode.ModeDefault, Optional ByVal SingleItemPattern As String = "", Optional ByVal ListOfObjectsToProcess As String() = Nothing)
        ' A SingleItem call with an empty pattern, or a list call with no list, would have nothing
        ' to match, so it returns before the DataChanged flag is touched.
        If Mode = Refreshmode.SingleItem AndAlso SingleItemPattern = String.Empty Then Exit Sub
        If (Mode = Refreshmode.SpecficListOfItems AndAlso ListOfObjectsToProcess Is Nothing) Then Exit Sub

        If Mode = Refreshmode.SingleItem Then DataChanged = True
        If Mode = Refreshmode.SpecficListOfItems Then DataChanged = True

        ' ModeDefault and ModeDispatch run only if DataChanged was already set elsewhere. Each
        ' call that passes this check clears the flag, so a second call straight afterwards does
        ' nothing unless the flag is set again.
        If DataChanged = False Then Exit Sub
        DataChanged = False

        Dim files As String() = Nothing
        Dim m As EllerixMutex = Nothing
        Dim GmMutex As Boolean = False
        ' The named mutex is skipped when the DontUseConsoleGridUpdateMutex setting is true.
        ' Otherwise it is created here and disposed on every exit path below, and GmMutex records
        ' whether there is one to dispose.
        If HelperClass.ObtainAppSetting("DontUseConsoleGridUpdateMutex", HelperClass.AppSettingType.Control, "Control", False, "") = False Then
            m = New EllerixMutex("Ellerix.Console.GridUpdate.DoUIViews")
            GmMutex = True
        End If


        Try
            If Mode = Refreshmode.ModeDefault Then 'Every Item in the working path
                files = Directory.GetFiles(Workingpath)
            ElseIf Mode = Refreshmode.ModeDispatch Then

                'Only update the items in the Pending stage 
                'During the dispatch process, many files are migrated and get a *.mp exension the mp extension is looked for in the loop
                Dim pendingFiles As List(Of String) = New List(Of String)
                ' Dispatch mode needs only the queued items, so only the .Pending and .mp files
                ' are listed, not the whole folder.
                pendingFiles.AddRange(Directory.GetFiles(Workingpath, "*.Pending", SearchOption.TopDirectoryOnly))
                pendingFiles.AddRange(Directory.GetFiles(Workingpath, "*.mp", SearchOption.TopDirectoryOnly))
                ' When both searches come back empty, files stays Nothing and the method leaves
                ' early below, without redrawing the grid.
                If pendingFiles.Count <> 0 Then 'If there are no pending items, then there is no need for the rest of the subroutine to refresh the forms
                    files = pendingFiles.ToArray
                    pendingFiles.Clear()
                End If
            ElseIf Mode = Refreshmode.SingleItem Then
                ' The trailing wildcard matches every stage of one item. For example, the pattern
                ' 123 picks up 123.Pending, and also 123.dat.
                files = Directory.GetFiles(Workingpath, SingleItemPattern & "*", SearchOption.TopDirectoryOnly)
            ElseIf Mode = Refreshmode.SpecficListOfItems Then
                files = ListOfObjectsToProcess
            End If
        Catch ex As Exception
            Try
                Microsoft.VisualBasic.FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\MigConsoleExceptions.txt", Now.ToString("s") & " - " & ex.Message & vbCrLf & ex.StackTrace & vbCrLf & vbCrLf, True)
            Catch
            End Try
            Try
                If GmMutex Then m.Dispose()
            Catch
            End Try
            Exit Sub
        End Try

        ' An empty or missing file set also returns early, so DoGridLayoutActual runs only after
        ' the row loop has been entered.
        If files Is Nothing = True Then
            Try
                If GmMutex Then m.Dispose()
            Catch
            End Try
            Exit Sub
        End If
        If files.Length = 0 = True Then
            Try
                If GmMutex Then m.Dispose()
            Catch
            End Try
            Exit Sub
        End If


        Try


            For Each fi As String In files
                Dim justitemid As String = Path.GetFileNameWithoutExtension(fi)
                ' The extension is taken from the last dot onward, so
                ' 123.MigrationFailed_WithRollBack gives .MigrationFailed_WithRollBack. A path
                ' with no dot makes Substring throw, which ends the loop through the catch below.
                Dim ext As String = fi.Substring(fi.LastIndexOf("."))
                ' Files whose extension matches none of the cases, such as the .dat property
                ' files, produce no row.
                Select Case ext
                    Case ".NextItem" 'Check to see if they are stale files
                        Dim nextItemFile As New FileInfo(fi)
                        If nextItemFile.Exists = True Then
                            ' A claim written less than five minutes ago is left alone and gets no
                            ' row. For example, a file last written 3 minutes ago is skipped,
                            ' while one written 7 minutes ago is checked for a live owner.
                            If Now.Subtract(nextItemFile.LastWriteTime).TotalMinutes < 5 Then Continue For

                            Dim PSFileProps As Dictionary(Of String, Object)
                            'Get the file data
                            Using MFile As FileProps = New FileProps(Path.ChangeExtension(fi, ".dat"), True)
                                MFile.GetDatafromFile(False)
                                PSFileProps = MFile.CopyAllDataToNewDictionary
                            End Using
                            ' The claim's .dat file is read for the PID of the worker that took
                            ' the item. With no PID recorded, the claim is requeued at once.
                            If PSFileProps.ContainsKey("ProcessPID") Then
                                Try
                                    Dim txt As String = System.Diagnostics.Process.GetProcessById(CInt(PSFileProps.Item("ProcessPID"))).MainModule.ModuleName
                                    ' A claim is only kept when its recorded PID belongs to a
                                    ' process whose main module is the worker, MigrationManagerProcess.exe.
                                    If txt = "MigrationManagerProcess.exe" Then Continue For ' The file is not stale.
                                Catch exa As ArgumentException
                                Catch ssx As Exception
                                    Continue For
                                End Try
                                ' Path.ChangeExtension swaps only the last extension, so
                                ' C:\work\123.NextItem becomes C:\work\123.mp.
                                File.Move(fi, Path.ChangeExtension(fi, "mp"))
                            Else
                                File.Move(fi, Path.ChangeExtension(fi, "mp"))
                            End If

                            Dim requeuedFile As New FileInfo(Path.ChangeExtension(fi, "mp"))
                            ' The renamed file's write time is set to the moment it went back to
                            ' the queue.
                            requeuedFile.LastWriteTime = DateTime.Now


                            ' The requeued item is shown as pending with the .mp extension.
                            MakeDataRow(GridState.Pending, justitemid, ".mp", "Pending", fi, "Pending Migration Start", mailboxIcon, Nothing)
                        End If

                    Case ".Pending"
                        MakeDataRow(GridState.Pending, justitemid, ext, "Pending", fi, "Pending Migration Start", mailboxIcon, Nothing)
                    Case ".mp"
                        MakeDataRow(GridState.Pending, justitemid, ext, "Pending", fi, "Pending Migration Start", mailboxIcon, Nothing)
                    Case ".MigrationCompleted"
                        MakeDataRow(GridState.Completed, justitemid, ext, "MigrationCompleted", fi, String.Empty, exportlisticon, Now)
                    Case ".MigrationFailed"
                        MakeDataRow(GridState.Failed, justitemid, ext, "Migration Failed, No Rollback", fi, String.Empty, _error, Now)
                    Case ".MigrationFailed_WithRollBack"
                        MakeDataRow(GridState.Failed, justitemid, ext, "Failed With Rollback", fi, String.Empty, _error, Now)
                    Case ".MigrationFailed_NoLicense"
                        MakeDataRow(GridState.Failed, justitemid, ext, "Failed No License", fi, String.Empty, _error, Now)
                    Case ".Provisioned"
                        MakeDataRow(GridState.Provisioned, justitemid, ext, "Provisioned", fi, "Mailbox Provisioned, waiting for replication", information_store_16, Nothing)
                    Case ".Processing"
                        MakeDataRow(GridState.Active, justitemid, ext, "Active", fi, String.Empty, clock_run, Nothing)
                    Case ".StageOneCompleted"
                        MakeDataRow(GridState.StageOneComplete, justitemid, ext, "Cutover stage complete, ready for backfill pass", fi, String.Empty, StageOneComplete, Nothing)
                    Case ".RemovedFromMigration"
                        MakeDataRow(GridState.Removed, justitemid, ext, "Removed From Migration", fi, String.Empty, mailboxIcon, Nothing)
                End Select
            Next
            files = Nothing
        Catch ex As Exception
            Try
                ' A failure inside the loop is logged. The Finally block still disposes the mutex
                ' before the jump, so the rows added so far are laid out.
                Microsoft.VisualBasic.FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\MigConsoleExceptions.txt", Now.ToString("s") & " - " & ex.Message & vbCrLf & ex.StackTrace & vbCrLf & vbCrLf, True)
            Catch
            End Try
            GoTo endfunc
        Finally
            Try
                If GmMutex Then m.Dispose()
            Catch
            End Try
        End Try
endfunc:

        ' The layout pass is reached only after the row loop, whether it finished or failed part
        ' way.
        DoGridLayoutActual(_currentView)


    End Sub

    ''' <summary>
    ''' Runs one dispatch cycle. The timer is stopped first so that a slow cycle cannot overlap the
    ''' next tick, and nothing in this method starts it again.
    ''' </summary>
    Private Sub DispatchTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DispatchTimer.Tick

        DispatchTimer.Stop()

        ' Nothing happens while the migration is paused either locally or remotely.
        If _MigPaused = False AndAlso _MigPaused_Remotely = False = True Then

            RefreshAllViewsToolStripMenuItem.Enabled = False
            RefreshAllViewsToolStripMenuItem.Enabled = False
            ' The short start-up intervals of 60 ms and 1500 ms are raised to one minute for later
            ' ticks. Any other interval is kept.
            If DispatchTimer.Interval = 60 Then DispatchTimer.Interval = 60000
            If DispatchTimer.Interval = 1500 Then DispatchTimer.Interval = 60000


            '*
            '* ModeDispatch = Uses a filter to only load items that are pending.
            '* The listfiles function has to enumerate all files in order to find the pending files.
            '* Due to the processes constantly moving the files during phases of the migration.
            '*
            Try
                ' Refreshes the pending rows first, so the counts used below come from the current
                ' folder contents.
                DoUIViews(Refreshmode.ModeDispatch)
            Catch ex As Exception
                Try
                    Microsoft.VisualBasic.FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\MigConsoleExceptions.txt", Now.ToString("s") & " - " & ex.Message & vbCrLf & ex.StackTrace & vbCrLf & vbCrLf, True)
                Catch
                End Try
            End Try

            '*
            '* -- Check to see if the network is down
            '*
            If My.Application.NetAvailable = False = True Then
                ' PauseMigration handles the pause in this case. The method returns before any
                ' item is dispatched.
                lblStatus.Text = "Network is down. Pausing - Once network is restored you can select resume migration from the tools menu."
                PauseMigration()
                Exit Sub
            End If

            '*
            '* -- Verify that the provision and pause functionality is running
            '*
            If _MigrationPackage.ProvisionandPause AndAlso GetPendingOnlyCount = 0 = True Then
                _MigPaused = True
                lblStatus.Text = "Dispatcher Paused, Provision and pause feature enabled."
                DoRefreshFromGridTimer = True
                PauseMigrationToolStripMenuItem.Text = "&Resume Migration"
                CType(UltraToolbarsManager1.Tools("Pause").SharedProps, ToolPropsBase).Caption = "&Resume Migration"
                MainProgressBar.Visible = False
                RefreshAllViewsToolStripMenuItem.Enabled = True

                Try
                    'Tell the dispatcher to pause
                    Dim rKey As RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(EnumAndConstant.ConsoleRegPath, True)
                    ' If the key is missing, OpenSubKey returns Nothing, and the call that follows
                    ' throws. The catch then leaves the registry value unset, although the local
                    ' pause has already taken effect.
                    rKey.SetValue("ConsolePaused", True)
                Catch ex As Exception
                    'We just ignore it.
                End Try

                '-- This flag only stops the putsomeworkin sub routine and the RebuildMaster sub, I found it more appropriate to add this information to this flag
                _MigrationPackage.ProvisionandPause = False
                _MigrationPackage.SaveToFile(Workingpath & "\Master.dat")
                Exit Sub
            End If


            '*
            '* Checker: check for any items that have the *.NextItem still in place
            '* To ensure that items are not left in this state. 
            '*
            Using New MutexThis("Ellerix.Migrator.GetNextItem")
                If Directory.GetFiles(Workingpath, "*.NextItem").Length = 0 = False Then
                    For Each fi As String In Directory.GetFiles(Workingpath, "*.NextItem")
                        Dim PSFileProps As Dictionary(Of String, Object)
                        'Get the file data
                        Using MFile As FileProps = New FileProps(Path.ChangeExtension(fi, ".dat"), True)
                            MFile.GetDatafromFile(False)
                            PSFileProps = MFile.CopyAllDataToNewDictionary
                        End Using
                        If PSFileProps.ContainsKey("ProcessPID") Then
                            Try
                                Dim txt As String = System.Diagnostics.Process.GetProcessById(CInt(PSFileProps.Item("ProcessPID"))).MainModule.ModuleName
                                If txt = "MigrationManagerProcess.exe" OrElse txt Like "mono*" Then Continue For ' The file is not stale (under Mono a worker's main module is the runtime, mono-sgen).
                            Catch exa As ArgumentException
                            Catch ssx As Exception
                                ' Only a missing process, signalled by ArgumentException, or a
                                ' process that is not the worker, leads to the requeue. Any other
                                ' error keeps the claim.
                                Continue For
                            End Try
                            File.Move(fi, Path.ChangeExtension(fi, "mp"))
                        Else
                            File.Move(fi, Path.ChangeExtension(fi, "mp"))
                        End If

                        Dim requeuedFile As FileInfo = New FileInfo(Path.ChangeExtension(fi, "mp"))
                        requeuedFile.LastWriteTime = System.DateTime.Now
                    Next
                End If
            End Using

            ' A full refresh, which still depends on the DataChanged flag described in DoUIViews.
            DoUIViews()

            Dim pendingcount As Integer = GetPendingCount

            ' With nothing left to do, the console marks itself stopped, adds one to its idle
            ' count, sets the registry pause flag and runs the AfterBatchIdle script.
            If pendingcount = 0 = True Then

                lblStatus.Text = "Dispatcher Stopped, no more pending items."
                DoRefreshFromGridTimer = True
                PauseMigrationToolStripMenuItem.Text = "&Resume Migration"
                CType(UltraToolbarsManager1.Tools("Pause").SharedProps, ToolPropsBase).Caption = "&Resume Migration"


                'Update the consoles idle count
                _ConsoleSettings.GetDatafromFile(False)
                Dim idlecount As Integer = 0
                If _ConsoleSettings.HasProp("BatchIdleCount") Then
                    idlecount = CInt(_ConsoleSettings.GetProp("BatchIdleCount"))
                End If
                idlecount += 1
                _ConsoleSettings.SetProp("BatchIdleCount", idlecount)
                _ConsoleSettings.WriteDataToFIle()


                MainProgressBar.Visible = False
                RefreshAllViewsToolStripMenuItem.Enabled = True

                Try
                    'Tell the dispatcher to pause
                    Dim rKey As RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(EnumAndConstant.ConsoleRegPath, True)
                    rKey.SetValue("ConsolePaused", True)
                Catch ex As Exception
                    'We just ignore it.
                End Try

                _MigPaused = True

                'Run this script because there are no staged items left to process and ALL batches of mailboxes are idle.

                Dim script As PowershellScriptExcecutor.ScriptEvent = ScriptEngine.Script("AfterBatchIdle")
                If script Is Nothing = False AndAlso script.EventEnabled = True Then
                    ' Only variables with these four names, compared case-insensitively, are
                    ' filled in. Other variables, and variables with no name, are left as they
                    ' are.
                    For Each psVar As ScriptVariable In (From psTmpVar As ScriptVariable In script.AppVariables Where psTmpVar.Name IsNot Nothing AndAlso (psTmpVar.Name.ToLower = "countcomplete" OrElse psTmpVar.Name.ToLower = "countbackfillready" OrElse psTmpVar.Name.ToLower = "countfailed" OrElse psTmpVar.Name.ToLower = "isfirstoccurence"))

                        Select Case psVar.Name.ToLower
                            Case "countcomplete"
                                psVar.Value = GetCompletedCount()
                            Case "countbackfillready"
                                psVar.Value = GetBackfillReadyCount()
                            Case "countfailed"
                                psVar.Value = GetFailedCount()
                            Case "isfirstoccurence"
                                ' isfirstoccurence is True only when this idle pass brought the
                                ' stored count to 1.
                                If idlecount = 1 Then
                                    psVar.Value = True
                                Else
                                    psVar.Value = False
                                End If
                        End Select

                    Next
                    '-- Execute the selected script
                    Try
                        script.Run()
                    Catch ss As Exception
                        ' A script failure is reported in a dialog box. The dispatcher stays
                        ' paused all the same.
                        KryptonMessageBox.Show(Me, "An error occurred during script processing.  " & vbCrLf & vbCrLf & ss.Message, "Script error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End Try
                End If
                Exit Sub
            End If


            '
            ' Check for hard disk free space
            '   Calculate the free space about 10 KB per file in the staged state
            '
            If (pendingcount = 0) = False = True Then
                ' The space needed is 10 KB for each pending item. For example, 250 pending items
                ' need 10240 × 250 = 2,560,000 bytes free.
                Dim pendingspacelimit As Long = 1024 * 10

                pendingspacelimit *= pendingcount


                Dim hdd As IO.DriveInfo = Nothing


                ' The pause happens only when the check fails and also returns the drive. If the
                ' check fails with hdd still Nothing, dispatch goes ahead.
                If HelperClass.DoesMigrationServerHaveFreeDiskSpace(hdd, pendingspacelimit) = False AndAlso Not hdd Is Nothing = True Then
                    lblStatus.Text = "Hard disk drive (" & hdd.Name & ") has a total of " & hdd.AvailableFreeSpace.ToString & " bytes free. This host needs at a minimum " & pendingspacelimit.ToString & " bytes free to continue."
                    DoRefreshFromGridTimer = True
                    PauseMigrationToolStripMenuItem.Text = "&Resume Migration"
                    CType(UltraToolbarsManager1.Tools("Pause").SharedProps, ToolPropsBase).Caption = "&Resume Migration"
                    MainProgressBar.Visible = False
                    RefreshAllViewsToolStripMenuItem.Enabled = True
                    Try
                        'Tell the dispatcher to pause
                        Dim rKey As RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(EnumAndConstant.ConsoleRegPath, True)
                        rKey.SetValue("ConsolePaused", True)
                    Catch ex As Exception
                        'We just ignore it.
                    End Try
                    _MigPaused = True 'Pauses the migration
                    Exit Sub

                End If

            End If
            ' End of calculation

            Try
                ' The exception is swallowed. BackgroundWorker.RunWorkerAsync throws when the
                ' worker is still busy, and this tick then simply starts no new dispatch.
                BGWDispatcher.RunWorkerAsync()
            Catch
            End Try
        End If


    End Sub

End Class
