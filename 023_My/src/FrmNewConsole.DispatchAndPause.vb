' Dispatches queued migration items from the working folder to separate worker processes, records
' their exits, and toggles pausing. Dispatch runs on a BackgroundWorker and reports UI changes
' only through ReportProgress codes. Each item moves through file extensions: a ".mp" or
' ".Provisioned" package is renamed to ".NextItem" when claimed, its grid row Tag is set to a
' ".Processing" name, and it becomes ".MigrationFailed" on timeout or unexpected exit. The Workers
' list and DataRows link the two sides: Dispatch adds each launched process, and WorkerComplete
' removes it on the UI thread when it exits. PauseMigration flips _MigPaused, which Dispatch polls
' between its steps.
Imports System.Runtime.InteropServices
Imports System.Threading
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinGrid.ExcelExport
Imports Infragistics.Win.UltraWinDataSource
Imports Infragistics.Excel
Imports Infragistics.Shared
Imports Infragistics.Win
Imports System.Windows.Forms.DataVisualization
Imports System.IO
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon
Imports System.ServiceModel
Imports Infragistics.Win.UltraWinToolbars

Partial Public Class FrmNewConsole
    Inherits ComponentFactory.Krypton.Toolkit.KryptonForm


    ''' <summary>
    ''' Runs one dispatch session: it launches workers until the worker limit is reached, no package
    ''' is waiting, or the session passes 15 seconds after a launch. It also stops as soon as the
    ''' console is paused, cancelled, low on memory or off the network.
    ''' </summary>
    Private Sub Dispatch(ByVal BGW As System.ComponentModel.BackgroundWorker)
        ' Only one session runs at a time, because _dispatching stays set until the Finally block
        ' clears it.
        If _dispatching Then Return
        If BGW IsNot Nothing AndAlso BGW.CancellationPending Then Return
        Dim DispatchStartTime As DateTime
        Try
            _dispatching = True
            ' Without the worker executable nothing can be launched, so the console pauses itself
            ' and records the paused state in the registry.
            If File.Exists(My.Application.Info.DirectoryPath & "\MigrationManagerProcess.exe") = False Then
                BGW.ReportProgress(33, "A required file, MigrationManagerProcess.exe, is missing. Please replace this file or reinstall the application. Migration Paused..")
                DispatchTimer.Enabled = False
                PauseMigrationToolStripMenuItem.Text = "&Resume Migration"
                UltraToolbarsManager1.Tools("Pause").SharedProps.Caption = "&Resume Migration"
                Try
                    ' Registry failures, such as a missing key or no write access to LocalMachine,
                    ' are ignored, so the UI still shows the paused state.
                    Dim RegKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(Ellerix.TORRADORCommon.EnumAndConstant.ConsoleRegPath, True)
                    RegKey.SetValue("ConsolePaused", True)
                Catch ex As Exception

                End Try
                Return
            End If
            ' The startup-profile process is only prepared here; it is built once and reused by
            ' later sessions.
            If _DelayCheckProcess Is Nothing Then
                _DelayCheckProcess = New Process
                _DelayCheckProcess.StartInfo = New ProcessStartInfo(My.Application.Info.DirectoryPath & "\MigrationManagerProcess.exe", "/profilestartup")
            End If
            DispatchStartTime = DateTime.Now
            SyncLock NumOfWorkersLock
                ' The limit is re-read on every session, so a changed setting takes effect without
                ' a restart; a value of zero or less falls back to the defaults below.
                NumOfWorkers = HelperClass.ObtainAppSetting("ConsoleTotalWorkProcesses", HelperClass.AppSettingType.Number, "Control", False, "")
            End SyncLock
            If Not MigPackage.IsOffice365BasedTarget Then
                If NumOfWorkers <= 0 Then NumOfWorkers = 5
            Else
                ' For Office 365 targets the fallback is one worker per allowed service account
                ' instead of the fixed 5.
                If NumOfWorkers <= 0 Then NumOfWorkers = MigPackage.TargetOffice365Info.MaxServiceAccounts
            End If
            ' Code 3333 carries the worker limit, and code 33 carries the status text shown to the
            ' user.
            BGW.ReportProgress(3333, NumOfWorkers)

            BGW.ReportProgress(33, "Inspecting system")

            Dim ConsoleDispatchLoopDelay As Integer
            ' A new Integer starts at 0, so this always sets the 1000 ms default; only the
            ' Dispatch.Delay.txt file can change it.
            If ConsoleDispatchLoopDelay < 250 Then ConsoleDispatchLoopDelay = 1000
            Try
                If File.Exists(AppDomain.CurrentDomain.SetupInformation.ApplicationBase + "Dispatch.Delay.txt") Then
                    ' An unreadable or non-numeric file is ignored, and the 1000 ms default stays.
                    ConsoleDispatchLoopDelay = Integer.Parse(File.ReadAllText(AppDomain.CurrentDomain.SetupInformation.ApplicationBase + "Dispatch.Delay.txt"))
                End If
            Catch

            End Try

            Dim PauseCounter As Integer = 0
            ' The pause flag is checked again after every slow step, because the UI thread can set
            ' it at any time while this loop sleeps or scans folders.
            Do While _MemManager.AvailableToStart AndAlso _MigPaused = False
                Threading.Thread.Sleep(ConsoleDispatchLoopDelay)
                If _MigPaused Then
                    Exit Sub
                End If
                If Workers.Count >= NumOfWorkers Then
                    Exit Sub
                End If

                If BGW.CancellationPending Then Exit Sub
                If My.Application.NetAvailable = False Then
                    Exit Sub
                End If
                If _MigPaused Then
                    Exit Sub
                End If

                Dim FoundFiles() As String
                ' A leftover ".NextItem" file means the last claimed item has not been picked up
                ' by its worker yet, so no new item is claimed until it clears.
                Using New MutexThis("Ellerix.Migrator.GetNextItem")
                    Dim pendingNextItems() As String = Directory.GetFiles(Workingpath, "*.NextItem")
                    If pendingNextItems.Length <> 0 Then
                        PauseCounter += 1
                        BGW.ReportProgress(33, "Waiting for dispatched item to startup...")
                        ' PauseCounter counts consecutive waits, so the timeout is 60 loop delays;
                        ' at the default of 1000 ms that is about a minute before the item is
                        ' given up.
                        If PauseCounter < 60 Then Continue Do
                        PauseCounter = 0
                        BGW.ReportProgress(33, "Canceling NextItem due to timeout...")
                        Dim fi As New IO.FileInfo(pendingNextItems(0))
                        If fi.Exists Then
                            ' The new timestamp stays on the file after the rename, so the failed
                            ' file carries the time it was cancelled.
                            fi.LastWriteTime = DateTime.Now
                        End If
                        Try
                            My.Computer.FileSystem.RenameFile(pendingNextItems(0), IO.Path.GetFileNameWithoutExtension(pendingNextItems(0)) & ".MigrationFailed")
                        Catch ex As Exception
                            ' If the plain rename fails, for example because that name already
                            ' exists, the exception type and current tick count are added to make
                            ' the name unique.
                            My.Computer.FileSystem.RenameFile(pendingNextItems(0), IO.Path.GetFileNameWithoutExtension(pendingNextItems(0)) & ".MigrationFailed." & ex.GetType().Name & "." & DateTime.Now.Ticks)
                        End Try
                        If IO.File.Exists(IO.Path.GetFileNameWithoutExtension(pendingNextItems(0)) & ".Cancel") Then
                            Try
                                IO.File.Delete(IO.Path.GetFileNameWithoutExtension(pendingNextItems(0)) & ".Cancel")
                            Catch ex As Exception
                                Try
                                    IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess().ProcessName & " - " & ex.Message & vbNewLine & Replace(ex.StackTrace, "Ellerix", "Application", 1, -1, CompareMethod.Text) & vbNewLine + vbNewLine)
                                Catch

                                End Try
                            End Try
                        End If
                        ' After a timeout the loop starts over, and the next pass finds the queue
                        ' clear.
                        Continue Do
                    End If
                End Using
                PauseCounter = 0
                Dim pfp As String = ""
                Dim ProvisionAndPause As Boolean = False
                If _MigPaused Then
                    Exit Sub
                End If
                ' Packages waiting as ".mp" are always dispatched before any ".Provisioned" item.
                FoundFiles = Directory.GetFiles(Workingpath, "*.mp") 'find a package file
                If FoundFiles.Length <> 0 Then
                    pfp = FoundFiles(0)
                Else
                    If _MigrationPackage.ProvisionandPause Then Exit Sub 'do not dispatch no migration packages if in provision and pause mode
                    Dim ProvisionCheckFiles() As String = Directory.GetFiles(Workingpath, "*.Provisioned")
                    Dim bottomofqueuecount As Integer = 0
                    If ProvisionCheckFiles.Length <> 0 Then
                        For Each provisionedfile As String In ProvisionCheckFiles
                            If IO.Path.GetFileNameWithoutExtension(provisionedfile).StartsWith(Ellerix.TORRADORCommon.EnumAndConstant.BottomOfQueuePrefix) Then
                                bottomofqueuecount += 1
                            End If
                        Next
                        ' If every provisioned file has the bottom-of-queue prefix, the first one
                        ' is taken. Otherwise the first file without the prefix wins; for example,
                        ' with A.Provisioned and a prefixed B.Provisioned, 1 of 2 files is
                        ' bottom-of-queue, so A is chosen.
                        If bottomofqueuecount >= ProvisionCheckFiles.Length Then
                            ProvisionAndPause = False
                        Else
                            ProvisionAndPause = True
                        End If
                    End If
                    If ProvisionCheckFiles.Length <> 0 Then
                        If ProvisionAndPause Then
                            For Each provisionedfile As String In ProvisionCheckFiles
                                If IO.Path.GetFileNameWithoutExtension(provisionedfile).StartsWith(Ellerix.TORRADORCommon.EnumAndConstant.BottomOfQueuePrefix) Then
                                    Continue For
                                Else
                                    pfp = provisionedfile
                                    Exit For
                                End If
                            Next
                        Else
                            pfp = ProvisionCheckFiles(0)
                        End If
                    End If
                End If
                Dim RowToUpdate As UltraDataRow = Nothing
                ' An empty path means nothing is ready, so control skips to the one-second sleep
                ' and the loop ends.
                If Not String.IsNullOrEmpty(pfp) Then 'check to see if we need to dispatch
                    Dim NextItemPath As String = Path.GetFileNameWithoutExtension(pfp)
                    Dim PackageExt As String = Path.GetExtension(pfp)
                    If PerfCountersInstaled Then
                        BGW.ReportProgress(44, _cpuPercent)
                        BGW.ReportProgress(33, "Inspecting CPU resources")
                        Dim MaxCPUPct As Integer = HelperClass.ObtainAppSetting("ConsoleCPUMaxPct", HelperClass.AppSettingType.Number, "Control", False, "")
                        ' While the CPU is above the configured limit, the item is left unclaimed
                        ' and the loop waits another delay before checking again.
                        If _cpuPercent > MaxCPUPct Then
                            'cpu is high pause the disaptching process
                            BGW.ReportProgress(33, "CPU resources High (> " & MaxCPUPct.ToString & "%) - Waiting...")
                            Continue Do
                        End If

                    End If

                    Using New MutexThis("Ellerix.Migrator.GetNextItem")
                        ' Path.Combine: the worker takes its key (and mailslot) from this path's file name, which a "\" would break on Mono.
                        NextItemPath = Path.Combine(Path.GetDirectoryName(pfp), NextItemPath & ".NextItem")
                        ' The file is claimed under the same named lock used for the pending check
                        ' above, so two dispatchers cannot both see an empty queue and claim items
                        ' at once.
                        Dim claimedFile As New FileInfo(pfp)
                        Try
                            If claimedFile.Exists Then
                                claimedFile.MoveTo(NextItemPath)
                                claimedFile = New FileInfo(NextItemPath)
                                ' Updating the write time marks when the item was claimed.
                                claimedFile.LastWriteTime = DateTime.Now
                            End If
                        Catch ex As Exception
                            Try
                                IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess().ProcessName & " - " & ex.Message & vbNewLine & Replace(ex.StackTrace, "Ellerix", "Application", 1, -1, CompareMethod.Text) & vbNewLine + vbNewLine)
                            Catch

                            End Try
                            ' If the claim fails, the error is logged and the session ends; the
                            ' package keeps its old name and can be tried again.
                            Exit Do
                        End Try
                    End Using
                    Dim processCheck As Process = Nothing
                    Try
                        ' Queue movement is checked for the item before its grid row is read.
                        DoCheckForQueueMovement(IO.Path.GetFileNameWithoutExtension(pfp), Path.GetDirectoryName(pfp))
                        RowToUpdate = DataRows(Path.GetFileNameWithoutExtension(pfp))
                        ' Code 3 updates the row's Tag to the ".Processing" name. The failure path
                        ' below uses that Tag to rename the file back to its package extension.
                        BGW.ReportProgress(3, New BGWRowUpdate(RowToUpdate, NextItemPath.Replace(".NextItem", ".Processing"), "Tag"))
                        BGW.ReportProgress(1, "Dispatching " & RowToUpdate("Display Name"))
                        BGW.ReportProgress(2, RowToUpdate)
                        If IO.File.Exists(IO.Path.GetFileNameWithoutExtension(pfp) & ".Cancel") Then
                            Try
                                IO.File.Delete(IO.Path.GetFileNameWithoutExtension(pfp) & ".Cancel")
                            Catch ex As Exception
                                Try
                                    IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess().ProcessName & " - " & ex.Message & vbNewLine & Replace(ex.StackTrace, "Ellerix", "Application", 1, -1, CompareMethod.Text) & vbNewLine + vbNewLine)
                                Catch

                                End Try
                            End Try
                        End If
                        ' WorkerComplete later reads the item path back from the "$$=" argument,
                        ' so the argument format has to stay the same.
                        processCheck = SetupWorker("$$=" + NextItemPath)

                        ' The process is registered and its Exited handler attached before any
                        ' other step, so WorkerComplete can remove it from Workers when it exits.
                        Workers.Add(processCheck)
                        processCheck.EnableRaisingEvents = True
                        AddHandler processCheck.Exited, AddressOf WorkerComplete
                        processCheck.PriorityClass = ProcessPriorityClass.AboveNormal
                        ' Code 65 passes the new worker's id, start time and item path.
                        BGW.ReportProgress(65, New Proc(processCheck.Id, processCheck.StartTime, NextItemPath))
                        ' A pause after each launch spreads out the workers' startup load.
                        Threading.Thread.Sleep(_WaitTimeBetweenNewProcesses)
                        If _MigPaused Then Exit Sub
                    Catch ex As Exception
                        Try
                            IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess().ProcessName & " - Current Method: FrmNewConsole.Dispatch" & vbNewLine & vbTab & ex.Message & vbNewLine & Replace(ex.StackTrace, "Ellerix", "Application", 1, -1, CompareMethod.Text) & vbNewLine + vbNewLine)
                        Catch

                        End Try
                        Try
                            ' If any step of the launch fails, the file named in the row's Tag is
                            ' renamed back to its package extension so it can be dispatched again,
                            ' and the worker is unregistered.
                            File.Move(CType(RowToUpdate("Tag"), String), Path.ChangeExtension(CType(RowToUpdate("Tag"), String), PackageExt))
                            BGW.ReportProgress(3, New BGWRowUpdate(RowToUpdate, Path.ChangeExtension(CType(RowToUpdate("Tag"), String), PackageExt), "Tag"))
                        Catch

                        End Try
                        Workers.Remove(processCheck)
                        RemoveHandler processCheck.Exited, AddressOf WorkerComplete
                    End Try
                    ' The time limit only applies after a launch: a session that starts at 0 s and
                    ' finishes a launch at 16 s ends, while a launch at 10 s lets the loop try
                    ' another item.
                    If DateTime.Now.Subtract(DispatchStartTime).TotalSeconds > 15 Then
                        Exit Do
                    End If
                    If Workers.Count >= NumOfWorkers Then
                        Exit Do
                    End If
                    Continue Do
                End If
                ' With no package to dispatch, the session waits one second and ends; the next
                ' session starts on a later timer tick.
                Thread.Sleep(1000)
                Exit Do
            Loop
            ' If the loop ended because the memory manager refused new starts, the user is told
            ' why.
            If _MemManager.AvailableToStart = False Then
                BGW.ReportProgress(33, MemTooHighMessage)
            End If
        Catch ex As Exception
            Try
                IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess().ProcessName & " - Current Method: FrmNewConsole.Dispatch" & vbNewLine & vbTab & ex.Message & vbNewLine & Replace(ex.StackTrace, "Ellerix", "Application", 1, -1, CompareMethod.Text) & vbNewLine + vbNewLine)
            Catch

            End Try

        Finally
            _dispatching = False
        End Try
    End Sub
    ''' <summary>
    ''' Returns the worker processid.
    ''' </summary>
    ''' <param name="FullPathtoEngine"></param>
    ''' <param name="FullPathToPackage"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DoKickOffEngine(ByVal FullPathtoEngine As String, ByVal FullPathToPackage As String) As Process
        ' Shell returns the new process id, which GetProcessById wraps in a Process. The engine
        ' and package paths are quoted so spaces survive, and the window is hidden.
        Dim workerProcess = Process.GetProcessById(Shell("""" + FullPathtoEngine + """" + " $$=" + """" + FullPathToPackage + """", AppWinStyle.Hide, False, -1))
        workerProcess.EnableRaisingEvents = True
        Return workerProcess
    End Function
    ''' <summary>
    ''' Tracks worker compeletions
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub WorkerComplete(ByVal sender As Object, ByVal e As System.EventArgs)
        If sender Is Nothing Then Return
        If Me.InvokeRequired Then
            Me.BeginInvoke(New TwoParamDelegate(Of Object, System.EventArgs)(AddressOf WorkerComplete), sender, e)
            Return
        End If
        Dim caller As Process = CType(sender, Process)
        ' Once a worker has exited, its memory-tracking entry is no longer needed.
        If WorkerMemHelper.ContainsKey(caller.Id) Then WorkerMemHelper.Remove(caller.Id)
        Dim ct As DateTime = DateTime.Now
        Try
            ' The item path is taken from the "$$=" argument that Dispatch passed at launch, with
            ' any quotes removed.
            Dim theprocessfile As String = caller.StartInfo.Arguments.Replace("$$=", "").Replace("""", "")
            Dim MigItemName As String = Path.GetFileNameWithoutExtension(theprocessfile)
            ' The leading wildcard also matches renamed variants. For example, for item X, the
            ' files X.dat and a prefixed X.Processing are exactly two matches, and the prefixed
            ' name then becomes the item name.
            Dim itemFiles() As String = Directory.GetFiles(Path.GetDirectoryName(theprocessfile), "*" + MigItemName + ".*")
            If itemFiles IsNot Nothing Then
                If itemFiles.Length = 2 Then
                    For Each foundfile As String In itemFiles
                        If foundfile.EndsWith(".dat") Then Continue For
                        If Path.GetFileNameWithoutExtension(foundfile).StartsWith(Ellerix.TORRADORCommon.EnumAndConstant.BottomOfQueuePrefix) Then

                            MigItemName = Path.GetFileNameWithoutExtension(foundfile)
                            DoCheckForQueueMovement(MigItemName, Path.GetDirectoryName(theprocessfile))
                        End If
                    Next
                End If
            End If
            If DataRows.ContainsKey(MigItemName) Then
                Dim targetrow As UltraDataRow = DataRows(MigItemName)
                Dim PendingFailedMove As Boolean = False
                ' The short sleep gives the exiting worker time to finish writing its data file
                ' before it is read here.
                Threading.Thread.Sleep(40)
                Using propu As New FileProps(Path.GetDirectoryName(theprocessfile) & "\" & MigItemName & ".dat", False)
                    propu.GetDatafromFile(False)
                    ' A worker that finishes normally does not leave WinHandle and ProcessPID
                    ' behind. If both are still present, the exit counts as unexpected: they are
                    ' removed and the item is marked to fail.
                    If propu.HasProp("WinHandle") AndAlso propu.HasProp("ProcessPID") Then
                        ''Process hasn't set the completed flag yet, it seems to have exited unexpectedly
                        propu.RemoveProp("WinHandle")
                        propu.RemoveProp("ProcessPID")
                        If propu.HasProp("ProcessStartTime") Then propu.RemoveProp("ProcessStartTime")
                        PendingFailedMove = True
                    End If
                    propu.SetProp("CompletedTime", ct)
                    ' The completion time is saved to the data file and shown in the grid, so both
                    ' record the same moment.
                    propu.WriteDataToFIle()
                End Using
                targetrow.SetCellValue("Completed Time", ct)
                targetrow.SetCellValue("State", "Process stage Complete, pending status..", True)
                targetrow.SetCellValue("Status", String.Empty, True)

                targetrow("gridstate") = GridState.Completed

                ' The worker list is updated under a named lock, and the process is disposed once
                ' its handler is removed.
                Using New MutexThis("Ellerix.FrmNewConsole.WorkerComplete")
                    Workers.Remove(caller)
                    RemoveHandler caller.Exited, AddressOf WorkerComplete
                    caller.Dispose()
                    caller = Nothing
                    DataChanged = True
                    DoUIViews(Refreshmode.SingleItem, MigItemName, Nothing)
                    If PendingFailedMove Then
                        ' On an unexpected exit, every ".Processing" file whose name contains the
                        ' row's FileKey is renamed to ".MigrationFailed". An IOException, such as
                        ' a file already moved, skips that file.
                        Dim filestomove() As String = Directory.GetFiles(Workingpath, "*.Processing")
                        For Each foundFile As String In filestomove
                            If foundFile.Contains(targetrow.GetCellValue("FileKey")) Then
                                Try
                                    File.Move(foundFile, Path.ChangeExtension(foundFile, "MigrationFailed"))
                                Catch ex As IOException

                                End Try
                            End If
                        Next
                    End If
                End Using

            End If
            ' A 60 ms interval makes the dispatch timer fire again almost at once, so a free
            ' worker slot is filled quickly.
            DispatchTimer.Interval = 60
        Catch ex As Exception
            Try
                FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\MigConsoleExceptions.txt", Now.ToString("s") & " - " & ex.Message & vbCrLf & ex.StackTrace & vbCrLf & vbCrLf, True)
            Catch

            End Try
        Finally
            ' Whether or not the steps above succeed, the active list is cleaned and all views are
            ' refreshed.
            CleanActive()
            RefreshAllViews(True)
        End Try
    End Sub


    ''' <summary>
    ''' The remote flag stays set until the next resume clears it. A console already paused stays
    ''' paused: PauseMigration toggles.
    ''' </summary>
    Public Sub PauseMigrationFromRemoteHost()
        _MigPaused_Remotely = True
        If PauseMigrationToolStripMenuItem.Text = "&Pause Migration" OrElse UltraToolbarsManager1.Tools("Pause").SharedProps.Caption = "&Pause" Then PauseMigration()

    End Sub
    ''' <summary>
    ''' The captions of the menu item and toolbar button hold the pause state: a "Pause" caption
    ''' means running, so the call pauses, and a "Resume" caption means paused, so the call resumes.
    ''' </summary>
    Private Sub PauseMigration()
        ' Because this return comes first, resume is blocked as well as pause while the remote
        ' move runs.
        If _RemoteUserMoveInProcess Then
            'Do not pause migration - a mailbox move from a remote console is in progress.
            Return
        End If
        If PauseMigrationToolStripMenuItem.Text = "&Pause Migration" OrElse UltraToolbarsManager1.Tools("Pause").SharedProps.Caption = "&Pause" Then
            _MigPaused = True
            ' Stopping the timer prevents new Dispatch sessions; a session already running stops
            ' at its next check of _MigPaused.
            DispatchTimer.Enabled = False
            PauseMigrationToolStripMenuItem.Text = "&Resume Migration"
            UltraToolbarsManager1.Tools("Pause").SharedProps.Caption = "&Resume Migration"
            If Not My.Application.NetAvailable Then
                lblStatus.Text = "Network is down. Pausing - Once network is restored you can select resume migration from the tools menu."
                DoUIViews(Refreshmode.ModeDefault, "", Nothing)
            Else
                lblStatus.Text = "Migration Paused"
            End If
            ' Dry runs never write the pause state to the directory.
            If _MigrationPackage.IsDryRunMode = False Then
                Try
                    If _MigrationPackage.ADLDSSettings IsNot Nothing AndAlso _MigrationPackage.ADLDSSettings.ADLDSConnectionInfo IsNot Nothing AndAlso _MigrationPackage.ADLDSSettings.ADLDSConnectionInfo.Enabled AndAlso ADLDSConsole IsNot Nothing Then
                        Dim IsPaused As Boolean = True


                        ' The PS-IsPaused attribute on the console's directory object publishes
                        ' the pause state outside this console.
                        EllerixADHelperClass.SetProp(ADLDSConsole, "PS-IsPaused", IsPaused, True)
                    End If
                Catch ex As Exception
                    ' After any directory error the ADLDS connection is turned off, so later pause
                    ' and resume calls skip the directory.
                    _MigrationPackage.ADLDSSettings.ADLDSConnectionInfo.Enabled = False

                    Try
                        FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\MigConsoleExceptions.txt", Now.ToString("s") & " - " & ex.Message & vbCrLf & ex.StackTrace & vbCrLf & vbCrLf, True)
                    Catch

                    End Try
                End Try
            End If
        ElseIf PauseMigrationToolStripMenuItem.Text = "&Resume Migration" OrElse UltraToolbarsManager1.Tools("Pause").SharedProps.Caption = "&Resume Migration" Then
            _MigPaused = False
            DispatchTimer.Enabled = True
            ' The delay-check time is cleared on resume, so that check starts fresh.
            _DelayCheckTime = Nothing
            PauseMigrationToolStripMenuItem.Text = "&Pause Migration"
            UltraToolbarsManager1.Tools("Pause").SharedProps.Caption = "&Pause"
            lblStatus.Text = "Idle - Waiting for next dispatch session"
            Dim rk1 As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(Ellerix.TORRADORCommon.EnumAndConstant.ConsoleRegPath, True)
            ' ConsolePaused is cleared in the registry, reversing the value set when the worker
            ' executable was missing.
            rk1.SetValue("ConsolePaused", False)
            If _MigrationPackage.IsDryRunMode = False Then
                Try
                    If _MigrationPackage.ADLDSSettings.ADLDSConnectionInfo.Enabled AndAlso ADLDSConsole IsNot Nothing Then
                        Dim IsPaused As Boolean = False

                        EllerixADHelperClass.SetProp(ADLDSConsole, "PS-IsPaused", IsPaused, True)
                    End If
                Catch ex As Exception
                    _MigrationPackage.ADLDSSettings.ADLDSConnectionInfo.Enabled = False
                    Try
                        FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\MigConsoleExceptions.txt", Now.ToString("s") & " - " & ex.Message & vbCrLf & ex.StackTrace & vbCrLf & vbCrLf, True)
                    Catch

                    End Try
                End Try
            End If
            ' Only a resume clears the remote flag that PauseMigrationFromRemoteHost set.
            If _MigPaused_Remotely Then _MigPaused_Remotely = False
        End If
    End Sub

    Private Sub PauseMigrationToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PauseMigrationToolStripMenuItem.Click
        PauseMigration()
        Return
    End Sub
    ''' <summary>
    ''' Adds up the private memory of the console and its worker processes. A process counts if its
    ''' name matches the full executable name, the 8.3 short name, or starts with "mp" plus a
    ''' no-break space.
    ''' </summary>
    Private Function GetEllerixAppsMem() As Long
        Dim accumulatedMemUsage As Long = 0
        Dim processes() As Process = Process.GetProcesses
        Try


            Dim consoleShortName As String = HelperClass.GetShortName(AppDomain.CurrentDomain.SetupInformation.ApplicationBase + "MigConsole.exe")
            ' If no short name can be found, the plain executable name is used, so the comparison
            ' still has a valid name.
            If consoleShortName = "" Then
                consoleShortName = "MigConsole"
            Else
                consoleShortName = Path.GetFileNameWithoutExtension(consoleShortName)
            End If
            Dim workerShortName As String = HelperClass.GetShortName(AppDomain.CurrentDomain.SetupInformation.ApplicationBase + "MigrationManagerProcess.exe")
            If workerShortName = "" Then
                workerShortName = "MigrationManagerProcess"
            Else
                workerShortName = Path.GetFileNameWithoutExtension(workerShortName)
            End If
            For Each thisProcess As Process In processes

                If thisProcess.ProcessName.Equals("MigConsole", StringComparison.OrdinalIgnoreCase) OrElse thisProcess.ProcessName.Equals(consoleShortName, StringComparison.OrdinalIgnoreCase) OrElse _
                    thisProcess.ProcessName.Equals("MigrationManagerProcess", StringComparison.OrdinalIgnoreCase) OrElse thisProcess.ProcessName.Equals(workerShortName, StringComparison.OrdinalIgnoreCase) _
                    OrElse thisProcess.ProcessName.ToLower Like "mp" & ChrW(160) & "*" Then
                    ' PrivateMemorySize64 counts only memory private to each process, so shared
                    ' pages are not added more than once.
                    accumulatedMemUsage = accumulatedMemUsage + thisProcess.PrivateMemorySize64
                End If
            Next
            Return accumulatedMemUsage
        Catch ex As Exception
            ' Any error, for example from a process that exits during the scan, returns 0 instead
            ' of a partial total.
            Return 0
        End Try
    End Function

    Private Sub RefreshAllViewsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The timer is stopped so no dispatch session starts during the full refresh; afterwards
        ' it is set back to its earlier state.
        Dim resetTimer As Boolean = DispatchTimer.Enabled
        DispatchTimer.Enabled = False
        DataChanged = True
        DoUIViews(Refreshmode.ModeDefault, "", Nothing)
        DispatchTimer.Enabled = resetTimer

    End Sub
    Private Sub FrmMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize


    End Sub

    ''' <summary>
    ''' Restart is available for any number of failed selections, but View Log only when exactly one
    ''' is selected, since only one log can be shown.
    ''' </summary>
    Private Sub DoToolBar()
        ' A count above zero is treated as True.
        If FailedSelections.Count Then
            If FailedSelections.Count = 1 Then
                RestartToolStripMenuItem.Enabled = True
                ViewLogToolStripMenuItem.Enabled = True
            Else
                RestartToolStripMenuItem.Enabled = True
                ViewLogToolStripMenuItem.Enabled = False
            End If
        Else
            RestartToolStripMenuItem.Enabled = False

            ViewLogToolStripMenuItem.Enabled = False
        End If

    End Sub

End Class
