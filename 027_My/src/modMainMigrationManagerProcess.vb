' Runs one migration package in its own process. Main may first pin the process to the processor
' shared by the fewest processes with the same name. It then gets the package path from the
' command line or a browse dialog and claims the file by renaming it from .NextItem to
' .Processing. Next it starts the form on a second thread, polls until the form raises UIReady,
' and runs the migration on its own thread; the migration object's events reach the form through
' DoStatus. Module fields such as _mp, Filepath, _UI and WaitingForUI carry state between these
' threads, so _mp and Filepath must be set before StartUI runs.
Imports System.Runtime.InteropServices
Imports System.Threading

Imports Ellerix.CommonClasses
Imports Ellerix.CommonClasses.MailSlots
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.DomainObjects

Module modMainMigrationManagerProcess

    ''' <summary>
    ''' Loaded from Filepath in Main before the UI thread starts; StartUI and StartMigration both
    ''' read only its first MigrationSelection.
    ''' </summary>
    Private _mp As MigrationPackage
    ''' <summary>
    ''' Created on the UI thread in StartUI; other threads reach it through Invoke or BeginInvoke,
    ''' and its UIReady and CancelRequested events drive the startup wait and cancellation.
    ''' </summary>
    Private WithEvents _UI As FrmUI
    ''' <summary>
    ''' Set True once the package is loaded, and back to False at SkipMigration, at the end of Main
    ''' and by the exit monitor just before it forces termination.
    ''' </summary>
    Private _isMigrating As Boolean
    ''' <summary>
    ''' WithEvents binds its Migration_* events to the handlers in the Migration Class region; it is
    ''' created and disposed within StartMigration.
    ''' </summary>
    Private WithEvents MigClass As Ellerix.TORRADORMigration.Base.Migration
    ''' <summary>
    ''' Named after the package file name without extension; if it cannot be created, Main jumps to
    ''' SkipMigration and no migration runs.
    ''' </summary>
    Private WithEvents _slotReader As MailSlotReader

    ''' <summary>
    ''' The Win32 LoadLibrary returns IntPtr.Zero on failure, and SetLastError lets
    ''' Marshal.GetLastWin32Error report why.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="LoadLibrary", CharSet:=CharSet.Unicode, SetLastError:=True)>
    Public Function LoadLibrary(ByVal libFilename As String) As IntPtr
    End Function

    ''' <summary>
    ''' Holds the package path as it moves from the command-line name to its .Processing (or
    ''' tick-suffixed) claim name; StartUI, RenameMP and both exception handlers all read the
    ''' current value.
    ''' </summary>
    Private Filepath As String = String.Empty
    ''' <summary>
    ''' A plain Boolean shared across threads: the UIReady handler clears it on the UI thread while
    ''' Main polls it every 10 ms.
    ''' </summary>
    Private WaitingForUI As Boolean = True
    ''' <summary>
    ''' Keys are lower-cased simple assembly names, so LoadReferences visits each name once whatever
    ''' its casing or version.
    ''' </summary>
    Private _loadedReferences As New Dictionary(Of String, System.Reflection.AssemblyName)


    ''' <summary>
    ''' Loads an assembly's reference graph depth-first. A name is recorded before it is loaded, so
    ''' reference cycles end. A name that fails to load stays recorded and is not retried, and its
    ''' own references are never walked.
    ''' </summary>
    Private Sub LoadReferences(a As System.Reflection.Assembly)
        For Each assemName As System.Reflection.AssemblyName In a.GetReferencedAssemblies
            If Not _loadedReferences.ContainsKey(assemName.Name.ToLower) Then
                _loadedReferences.Add(assemName.Name.ToLower, assemName)
                Try
                    ' A load failure is swallowed so that one missing dependency does not stop the
                    ' walk over the remaining references.
                    LoadReferences(System.AppDomain.CurrentDomain.Load(assemName))
                Catch ex As Exception

                End Try
            End If
        Next
    End Sub

    ''' <summary>
    ''' Entry point. The browse dialog therefore gets its own thread set to STA, and the form runs
    ''' on its own thread so that this thread can run the migration.
    ''' </summary>
    <MTAThread>
    Friend Sub Main()
        'Handled Exceptions


        Dim chosenProcessor As Integer

        ' The handlers are attached before anything else, so later exceptions that reach them are
        ' logged and rename the package to .MigrationFailed.
        Try
            AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf UHEX
            AddHandler Application.ThreadException, AddressOf THEX

            '--- Find a processor that is lighty loaded.
            If HelperClass.ObtainAppSetting("UseSingleProcessorAffinity", HelperClass.AppSettingType.Registry, "Control", False, "") = True Then
                ' Counts how many running processes with this executable's name, this one
                ' included, allow each CPU in their affinity mask. The process is then pinned to
                ' the CPU with the lowest count.
                Try
                    If Environment.ProcessorCount > 1 Then
                        Dim processCounts(Environment.ProcessorCount - 1) As Integer
                        Dim leastCount As Integer
                        ' Reading another process's ProcessorAffinity can throw, so each bit test
                        ' is guarded; such a process adds nothing to any CPU's count.
                        For Each myprc As System.Diagnostics.Process In System.Diagnostics.Process.GetProcessesByName(System.Diagnostics.Process.GetCurrentProcess.ProcessName)
                            For i As Integer = 0 To Environment.ProcessorCount - 1
                                Try
                                    ' Bit i of the mask selects CPU i. For example, mask 6 (binary
                                    ' 110) passes for i=1 and i=2 but not for i=0.
                                    If (myprc.ProcessorAffinity.ToInt32 And CLng((2 ^ i))) = 2 ^ i Then
                                        processCounts(i) += 1
                                    End If
                                Catch
                                End Try
                            Next
                        Next

                        '-- Find the processor with lease amount of workload
                        leastCount = Integer.MaxValue
                        ' The strict less-than sends ties to the lowest index. For example, counts
                        ' {3,1,1,2} set leastCount to 1 at i=1, and i=2 does not replace it.
                        For i As Integer = 0 To processCounts.GetUpperBound(0)
                            If processCounts(i) < leastCount Then
                                leastCount = processCounts(i)
                                chosenProcessor = i
                            End If
                        Next

                        ' Pins this process to the chosen processor, e.g. chosenProcessor 2 gives mask 4.
                        System.Diagnostics.Process.GetCurrentProcess.ProcessorAffinity = CType(CLng(2 ^ chosenProcessor), IntPtr)

                    Else
                        ' With a single processor the mask simply selects CPU 0.
                        System.Diagnostics.Process.GetCurrentProcess.ProcessorAffinity = CType(1, IntPtr)
                    End If
                Catch ex As Exception
                    Try
                        ' Affinity errors are only logged; the migration still goes ahead without
                        ' the pinning.
                        FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\MigProcessExceptions.txt", $"{Now:s} - {ex.Message}{vbNewLine}{ex.StackTrace}{vbNewLine}{vbNewLine}", True)
                    Catch ex1 As Exception

                    End Try
                End Try
            End If
            Try
                ' Preloads the whole reference graph before any package or UI code runs; any error
                ' here is ignored.
                LoadReferences(GetType(modMainMigrationManagerProcess).Assembly)
            Catch ex2 As Exception

            End Try

            ' The path arrives as $$=<path>. Every marker and every double quote is stripped, so
            ' $$="D:\q\a.NextItem" becomes D:\q\a.NextItem.
            If Command.Contains("$$=") Then 'WithFilePath
                Filepath = Command.Replace("$$=", "")
                If Filepath.Contains(Chr(34)) Then Filepath = Filepath.Replace(Chr(34), "")
            ElseIf Command.ToLower.StartsWith("/profilestartup") Then
                Return 'exit because we aren't doing a migration.
            End If

            ' The dialog is offered only when the setting equals 1 and no path came from the
            ' command line.
            If HelperClass.ObtainAppSetting("AllowBrowseForMigrationPackage", HelperClass.AppSettingType.AppSetting, "Control", False, "") = 1 AndAlso
               String.IsNullOrEmpty(Filepath) AndAlso
               Filepath = String.Empty Then

                Try
                    ' Main blocks on this event until the dialog thread has stored its result. A
                    ' cancelled dialog leaves Filepath empty, which falls through to the
                    ' invalid-path log below.
                    Dim MRE As Threading.ManualResetEventSlim = New Threading.ManualResetEventSlim(False)
                    Dim OpenDlg As New Threading.Thread(Sub()
                                                            Dim ofd As New System.Windows.Forms.OpenFileDialog
                                                            ofd.Filter = "*.nextitem|*.nextitem"
                                                            ofd.FilterIndex = 0
                                                            ofd.ShowDialog()
                                                            Filepath = ofd.FileName
                                                            MRE.Set()
                                                        End Sub)
                    OpenDlg.IsBackground = True
                    OpenDlg.Name = "MigrationManagerProcess.modMainMigrationManagerProcess.FileBrowse"
                    ' OpenFileDialog needs a single-threaded apartment, and Main runs as MTA.
                    OpenDlg.SetApartmentState(Threading.ApartmentState.STA)
                    OpenDlg.Start()
                    MRE.Wait()
                Catch ex As Exception

                End Try
            End If

            ' Everything below requires an existing file; otherwise only the path and the command
            ' line are logged.
            If Not String.IsNullOrEmpty(Filepath) AndAlso System.IO.File.Exists(Filepath) Then
                Try
                    Dim mre As ManualResetEventSlim

                    ' The package is read from the pre-claim path; the renames below do not reload
                    ' it.
                    _mp = MigrationPackage.LoadFromFile(Filepath)

                    ' MAPI is initialised here and again in StartMigration; each call has a
                    ' matching Uninitialize(False).
                    Mapi.NET.Utils.Utils.Initialize(False, False)

                    _isMigrating = True

                    Dim uiWaitStart As DateTime

                    Try
                        ' A failure jumps straight to SkipMigration, leaving the file under its
                        ' unclaimed name.
                        _slotReader = New MailSlotReader(New SlotName(System.IO.Path.GetFileNameWithoutExtension(Filepath)))

                    Catch ex As Exception
                        GoTo SkipMigration
                    End Try
                    ' Passing True appends this process's id to the mutex name, so the lock only
                    ' orders code inside this process.
                    Using New MutexThis("Ellerix.Migrator.GetNextItem", True)
                        Try

                            ' If a .Processing file with the same name is already there, the claim
                            ' gets a hex tick suffix so the move does not fail on an existing
                            ' target, e.g. "pkg.NextItem" becomes
                            ' "pkg(8D9C1A2B3E4F5A6).Processing", and the MP path follows it.
                            If System.IO.File.Exists(Filepath.Replace(".NextItem", ".Processing")) Then
                                Dim claimedPath As String = Filepath.Replace(".NextItem", String.Format("({0:X}).Processing", Now.Ticks))
                                System.IO.File.Move(Filepath, claimedPath)
                                Filepath = claimedPath

                            Else
                                ' Normal claim: X.NextItem becomes X.Processing; Filepath itself
                                ' is updated after the Using block.
                                System.IO.File.Move(Filepath, Filepath.Replace(".NextItem", ".Processing"))
                            End If
                        Catch ex As Exception
                            ' The failed claim is logged, then the package is parked under another
                            ' name and the migration is skipped.
                            Try
                                System.IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\MigProcessExceptions.txt",
                                                         Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - Current Method: .Main" & vbNewLine & vbTab & ex.Message & vbNewLine & Replace(ex.StackTrace, "Ellerix", "Application", 1, -1, vbTextCompare) & vbNewLine & vbNewLine)
                            Catch
                            End Try

                            ' If the .Failed rename also throws, that error is logged and the full
                            ' exception type name is appended instead, e.g.
                            ' a.NextItem.System.IO.IOException.
                            Try
                                System.IO.File.Move(Filepath, Filepath.Replace(".NextItem", ".Failed"))
                            Catch ex2 As Exception
                                Try
                                    System.IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - Current Method: .Main" & vbNewLine & vbTab & ex2.Message & vbNewLine & Replace(ex2.StackTrace, "Ellerix", "Application", 1, -1, vbTextCompare) & vbNewLine & vbNewLine)
                                Catch
                                End Try
                                Try
                                    System.IO.File.Move(Filepath, Filepath & "." & ex2.GetType.FullName)
                                Catch ex3 As Exception
                                    Try
                                        System.IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - Current Method: .Main" & vbNewLine & vbTab & ex3.Message & vbNewLine & Replace(ex3.StackTrace, "Ellerix", "Application", 1, -1, vbTextCompare) & vbNewLine & vbNewLine)
                                    Catch
                                    End Try
                                End Try
                            End Try
                            '--- Abort, it is Failed.NextItem or was already deleted.
                            GoTo SkipMigration
                        End Try
                        '--- Ok, We are processing, lets update the MP Path
                        Filepath = Filepath.Replace(".NextItem", ".Processing")
                    End Using
                    ' As a background thread, the UI thread cannot keep the process alive once
                    ' Main returns.
                    Dim uiThread As New System.Threading.Thread(AddressOf StartUI)
                    uiThread.IsBackground = True
                    uiThread.Name = "UI thread"
                    uiThread.Start()

                    uiWaitStart = Date.Now
                    ' Polls every 10 ms until the form raises UIReady. After five minutes it
                    ' throws, and the outer catch logs the error and renames the package to
                    ' .MigrationFailed.
                    While WaitingForUI
                        Threading.Thread.Sleep(10)
                        If Date.Now.Subtract(uiWaitStart).Minutes >= 5 Then
                            Throw New Exception("The UI thread did not start within the maximum time allowed.")
                        End If
                    End While

                    ' Runs on this thread and returns only after the form reports _CanClose.
                    StartMigration()
' Reached normally and also by the GoTo jumps. After a jump the UI thread never started, so _UI is
' Nothing and only the MAPI shutdown below runs.
SkipMigration:
                    _isMigrating = False
                    If _UI IsNot Nothing AndAlso
                       _UI.Disposing = False AndAlso
                       _UI.IsDisposed = False Then
                        ' The form belongs to the UI thread, so Close is marshalled with Invoke;
                        ' an exception from a form that is already going away is ignored.
                        If _UI.InvokeRequired Then
                            Try
                                _UI.Invoke(Sub()
                                               _UI.Close()
                                           End Sub)
                            Catch ex As Exception

                            End Try
                        Else
                            _UI.Close()
                        End If
                    End If
                    'Outlook can crash when MAPIUninitialize is called, so uninitialize is called with False
                    'to keep the enumeration information, and a monitor thread forces the exit if it hangs.

                    mre = New ManualResetEventSlim(False)

                    ' The monitor waits on mre in 100 ms steps. If Uninitialize has not returned
                    ' and set mre within 15 seconds, the monitor ends the process with exit code
                    ' 0.
                    Dim ExitMonitor As New Threading.Thread(Sub()
                                                                Dim GracePeriodStartTime As DateTime = DateTime.Now '--- It can take up to 15 seconds to shut down (this is a really bad worst case answer)
                                                                While Not mre.Wait(100)
                                                                    'Slow Exit and it has been 15 Seconds.
                                                                    If Now.Subtract(GracePeriodStartTime).TotalSeconds > 15D Then
                                                                        _isMigrating = False
                                                                        System.Environment.Exit(0)
                                                                    End If
                                                                End While
                                                            End Sub) With {.IsBackground = True,
                                                                           .Name = "MigrationManagerProcess.modMainMigrationManagerProcess.ExitHangMonitor"}
                    ExitMonitor.Start()

                    ' This is the call the monitor guards; setting mre straight after it lets the
                    ' monitor loop end.
                    Mapi.NET.Utils.Utils.Uninitialize(False)

                    mre.Set()

                Catch ex As Exception
                    ' Any failure after the claim, including the UI wait timeout, is logged and
                    ' the .Processing file is moved aside.
                    Try
                        FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\MigProcessExceptions.txt", Now.ToString("s") & " - " & ex.Message & vbCrLf & ex.StackTrace & vbCrLf & vbCrLf, True)
                    Catch
                    End Try

                    Try
                        ' If this rename fails, the exception type name is appended directly with
                        ' no separating dot, e.g. a.ProcessingSystem.Exception.
                        System.IO.File.Move(Filepath, Filepath.Replace(".Processing", ".MigrationFailed"))
                    Catch wx As Exception
                        System.IO.File.Move(Filepath, Filepath & ex.GetType.FullName)
                    End Try
                End Try

            Else
                ' The path is invalid or missing: only a log line is written, with the path and
                ' the raw command line.
                Try
                    FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\MigProcessExceptions.txt", Now.ToString("s") & " - " & $"The file path {Filepath} is not valid and the command line was:{Command()}", True)
                Catch
                End Try
            End If

        Catch ex As Exception
            Try
                ' A last-resort log for anything that escapes the blocks above; the package file
                ' is not renamed here.
                FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\MigProcessExceptions.txt", Now.ToString("s") & " - " & ex.Message & vbCrLf & ex.StackTrace & vbCrLf & vbCrLf, True)
            Catch
            End Try
        End Try

        _isMigrating = False
    End Sub


    ''' <summary>
    ''' Reads the consolidated-log settings for this executable's product name from the target
    ''' domain controller's solution settings and copies them onto the form. A missing key gives an
    ''' empty path or False. With no target environment or domain controller, or on any failure, the
    ''' form's fields are left alone.
    ''' </summary>
    Private Sub LoadEnterpriseWideSettings(ByRef Frm As FrmUI)
        Try
            If _mp.TargetEnvironment IsNot Nothing AndAlso _mp.TargetEnvironment.DomainController IsNot Nothing Then

                Using ssm As New SolutionSettingsManager.SolutionSettings(_mp.TargetEnvironment.DomainController.DomainControllerName,
                                                                          CInt(_mp.TargetEnvironment.DomainController.LdapPort),
                                                                          _mp.TargetEnvironment.DomainController.UserName,
                                                                          _mp.TargetEnvironment.DomainController.Domain,
                                                                          _mp.TargetEnvironment.DomainController.Password)
                    Dim enterprisewide As SolutionSettingsManager.SolutionSettings.SettingsManager = ssm.Products.Product(Process.GetCurrentProcess.MainModule.FileVersionInfo.ProductName).Settings
                    If enterprisewide IsNot Nothing Then
                        If enterprisewide.ContainsKey("ConsolidatedLogsLocation") Then
                            Frm._EnterpriseLogsPath = enterprisewide.Value("ConsolidatedLogsLocation")
                        Else
                            Frm._EnterpriseLogsPath = String.Empty
                        End If
                        If enterprisewide.ContainsKey("ConsolidatedLogsEnabled") Then
                            ' A value that cannot convert to Boolean throws into the empty catch,
                            ' leaving _UseEnterpriseLogsPath unset after _EnterpriseLogsPath was
                            ' already assigned.
                            Frm._UseEnterpriseLogsPath = CType(enterprisewide.Value("ConsolidatedLogsEnabled"), Boolean)
                        Else
                            Frm._UseEnterpriseLogsPath = False
                        End If
                    End If
                End Using
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Runs on the UI thread. It builds the form, names its performance counters after the first
    ''' selection's source recipient, hands over the package and its current path, then runs the
    ''' message loop until the form closes. An exception before Application.Run goes unhandled on
    ''' this thread, which raises UHEX.
    ''' </summary>
    <MTAThread>
    Private Sub StartUI()
        _UI = New FrmUI

        LoadEnterpriseWideSettings(_UI)
        Dim ms As MigrationSelection

        Dim instanceName As String

        ' Only the first selection is used; an empty selection list throws here.
        ms = _mp.MigrationSelections(0)
        instanceName = ms.SourceRecipient.DisplayName
        If String.IsNullOrEmpty(instanceName) Then instanceName = ms.SourceRecipient.PrimarySmtp(False)
        If String.IsNullOrEmpty(instanceName) Then instanceName = ms.SourceRecipient.DN
        ' Falls back from the display name to the primary SMTP address and then the DN.
        ' Parentheses become square brackets, and #, \ and / become underscores, so "Team (A)/B"
        ' becomes "Team [A]_B".
        If instanceName.Contains("(") Then instanceName = instanceName.Replace("(", "[")
        If instanceName.Contains(")") Then instanceName = instanceName.Replace(")", "]")
        If instanceName.Contains("#") Then instanceName = instanceName.Replace("#", "_")
        If instanceName.Contains("\") Then instanceName = instanceName.Replace("\", "_")
        If instanceName.Contains("/") Then instanceName = instanceName.Replace("/", "_")

        ' The counters are created under the cleaned name, which the form also keeps as
        ' InstanceName.
        _UI.PerfCounters = Ellerix.TORRADORMigration.Base.Migration.GetPerfCounters(instanceName, EnumAndConstant.GetOEMStatus, "", False)
        _UI.InstanceName = instanceName


        _UI.MigPackage = _mp
        ' This thread starts after the claim, so the form receives the .Processing path.
        _UI.MigPackageFileLocation = Filepath
        _UI.Start()

        Try

            ' Blocks until the form closes; an exception escaping the loop is appended to
            ' UnhandledExceptions.txt before the form is disposed.
            Application.Run(_UI)
        Catch ex As Exception
            IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - Current Method: .StartUI" & vbNewLine & vbTab & ex.ToString & vbNewLine & vbNewLine & vbNewLine)
        End Try

        _UI.Dispose()
    End Sub

#Region " Start Migration "
    ''' <summary>
    ''' Migrates the first selection on the calling thread. If that throws, the form gets an
    ''' ErrorOccured status. The method then disposes the migration object and waits for the form's
    ''' _CanClose flag. Only then does it clean the .dat file and release MAPI.
    ''' </summary>
    Private Sub StartMigration()

        Mapi.NET.Utils.Utils.Initialize(False, False)

        If _mp IsNot Nothing Then
            ' A file named after the executable plus .stopfordebug, placed beside it, pauses here
            ' on a message box before the migration starts.
            If System.IO.File.Exists(Process.GetCurrentProcess.MainModule.FileName & ".stopfordebug") Then
                MsgBox("Stopped for Debug")
            End If
            Try
                MigClass = New Ellerix.TORRADORMigration.Base.Migration(_mp, False, Filepath)

                Dim ms As MigrationSelection = _mp.MigrationSelections(0)
                ' A selection without a MigratedState gets a fresh one. Only a selection already
                ' in the Migrated state passes True as MigrateSelection's second argument.
                If ms.MigratedState Is Nothing Then ms.MigratedState = New MigratedState
                If ms.MigratedState.CurrentState = EnumAndConstant.MigrationState.Migrated Then
                    MigClass.MigrateSelection(ms.SourceRecipient.DN, True)
                Else
                    MigClass.MigrateSelection(ms.SourceRecipient.DN, False)
                End If


            Catch ex As Exception
                ' The synthetic status is marked ErrorOccured, so the form shows a failure even
                ' though no migration event was raised.
                Dim errorStatus As New MigrationEventStatus With {.StatusType = MigrationEventStatus.StatusEventType.ErrorOccured}
                Try
                    FileIO.FileSystem.WriteAllText(System.AppDomain.CurrentDomain.SetupInformation.ApplicationBase & "MigProcessExceptions.txt", $"{Now:s} - {ex.Message}{vbNewLine}{ex.StackTrace}{vbNewLine}{vbNewLine}", True)
                    If ex.InnerException IsNot Nothing Then
                        FileIO.FileSystem.WriteAllText(System.AppDomain.CurrentDomain.SetupInformation.ApplicationBase & "MigProcessExceptions.txt", $"     - {ex.InnerException.Message}{vbNewLine}{ex.InnerException.StackTrace}{vbNewLine}{vbNewLine}", True)
                    End If
                Catch

                End Try

                ' DoStatus needs _UI; it is set because Main calls StartMigration only after
                ' UIReady.
                DoStatus(errorStatus)
            End Try

            Try
                ' Disposal errors are only logged, so the wait for the form and the .dat cleanup
                ' still run.
                If MigClass IsNot Nothing Then MigClass.Dispose()
            Catch ex As Exception
                Try
                    FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\MigProcessExceptions.txt", $"{Now:s} - {ex.Message}{vbNewLine}{ex.StackTrace}{vbNewLine}{vbNewLine}", True)
                Catch ex1 As Exception

                End Try
            End Try

            ' Polls every 100 ms with no timeout; until the form sets _CanClose, this thread never
            ' reaches MigrationComplete.
            Do Until _UI._CanClose
                Threading.Thread.Sleep(100)
            Loop

            MigrationComplete()
            ' Pairs with the Initialize at the start of this method; Main makes its own
            ' Uninitialize call under the exit monitor.
            Mapi.NET.Utils.Utils.Uninitialize(False)

        End If


    End Sub


#End Region

#Region " Migration Complete "

    ''' <summary>
    ''' Removes the per-run properties from the .dat file beside the package, then asks the form to
    ''' close. The two steps have separate try blocks, so a .dat failure still closes the form.
    ''' </summary>
    Private Sub MigrationComplete()

        Try

            Dim packagepath As String = _UI.MigPackageFileLocation
            ' Same folder and base name as the package, with a .dat extension: D:\q\a.Processing
            ' maps to D:\q\a.dat.
            Dim FileName As String = String.Format("{0}\{1}.dat", IO.Path.GetDirectoryName(packagepath),
                                                   IO.Path.GetFileNameWithoutExtension(packagepath))
            Using fp As New FileProps(FileName, False)
                fp.GetDatafromFile(False)
                ' Each property is removed only if present, and the file is rewritten even when
                ' none were found.
                If fp.HasProp("WinHandle") Then fp.RemoveProp("WinHandle")
                If fp.HasProp("ProcessPID") Then fp.RemoveProp("ProcessPID")
                If fp.HasProp("ProcessStartTime") Then fp.RemoveProp("ProcessStartTime")
                If fp.HasProp("PerfCounterInstanceName") Then fp.RemoveProp("PerfCounterInstanceName")
                fp.WriteDataToFIle()
            End Using
        Catch ex As Exception
            Try
                IO.File.AppendAllText($"{My.Application.Info.DirectoryPath}\UnhandledExceptions.txt", String.Format("{0:s}:: {1} - {2}{3}{4}{3}{3}",
                                                                                                               Now, Process.GetCurrentProcess.ProcessName, ex.Message,
                                                                                                               vbNewLine, Replace(ex.StackTrace, "Ellerix", "Application", 1, -1, vbTextCompare)))
            Catch
            End Try
        End Try

        Try
            ' BeginInvoke queues the close without waiting; Main later calls Close again only if
            ' the form is not yet disposed.
            _UI.BeginInvoke(Sub()
                                _UI.Close()
                            End Sub)
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "Invokes"
    ''' <summary>
    ''' Called from the migration's event handlers. BeginInvoke queues each status on the UI thread
    ''' without waiting, so the migration is never blocked by the form. _UI must already exist.
    ''' </summary>
    Private Sub DoStatus(status As MigrationEventStatus)
        If _UI.lblstatus.InvokeRequired Then
            _UI.BeginInvoke(New Action(Of MigrationEventStatus)(AddressOf _UI.DoThreadProgress), status)
        Else
            _UI.DoThreadProgress(status)
        End If
    End Sub

#End Region

#Region "Thread Unhandled Exception"

    ' Application Thread Exception
    Private Sub THEX(ByVal sender As System.Object, ByVal e As System.Threading.ThreadExceptionEventArgs)
        ' Logs the exception, then renames the package to .MigrationFailed in Filepath's folder.
        ' The base name comes from the form's MigPackageFileLocation when the form has one, else
        ' from Filepath.
        Try
            Try
                FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\MigProcessExceptions.txt", $"{Now.ToString("s")} - {e.Exception.Message}{vbNewLine}{e.Exception.StackTrace}{vbNewLine}{vbNewLine}", True)
            Catch
            End Try

            Dim fnm As String = IO.Path.GetFileNameWithoutExtension(Filepath)
            If _UI IsNot Nothing AndAlso
                _UI.MigPackageFileLocation <> String.Empty Then
                fnm = IO.Path.GetFileNameWithoutExtension(_UI.MigPackageFileLocation)
            End If

            ' For example, Filepath D:\q\a.Processing gives D:\q\a.MigrationFailed.
            fnm = IO.Path.GetDirectoryName(Filepath) & "\" & fnm
            RenameMP(fnm & ".MigrationFailed")

        Catch exp As Exception

        End Try
    End Sub

    ' UnHandled Exceptions
    Private Sub UHEX(ByVal sender As Object, ByVal e As UnhandledExceptionEventArgs)
        ' ExceptionObject is typed Object, so Message and StackTrace bind late. If they cannot be
        ' read, the catch skips the rest of the handler, rename included.
        Try
            FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\MigProcessExceptions.txt", Now.ToString("s") & " - " & e.ExceptionObject.Message & vbCrLf & e.ExceptionObject.StackTrace & vbCrLf & vbCrLf, True)
            Dim fnm As String = IO.Path.GetFileNameWithoutExtension(Filepath)
            If _UI IsNot Nothing AndAlso
               _UI.MigPackageFileLocation <> String.Empty Then
                fnm = IO.Path.GetFileNameWithoutExtension(_UI.MigPackageFileLocation)
            End If

            fnm = IO.Path.GetDirectoryName(Filepath) & "\" & fnm
            RenameMP(fnm & ".MigrationFailed")
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "MPFailedRename"

    ''' <summary>
    ''' Moves the package to FileName after deleting any old .bak and any file already at
    ''' FileName. If that fails it tries deleting the package, then moving it to FileName, and
    ''' gives up if both fail.
    ''' </summary>
    Private Sub RenameMP(FileName As String)
        ' An empty FileName does nothing.
        If FileName <> String.Empty Then

            ' Bound to the current Filepath, so whatever name the package has now, e.g.
            ' .Processing, is what gets moved.
            Dim packageFile = New System.IO.FileInfo(Filepath)
            Try
                ' A stale .bak beside the package and any file already at the target are deleted
                ' first, so MoveTo does not fail on an existing target.
                If System.IO.File.Exists(Filepath & ".bak") Then System.IO.File.Delete(Filepath & ".bak")
                If System.IO.File.Exists(FileName) Then System.IO.File.Delete(FileName)
                packageFile.MoveTo(FileName)
            Catch
                Try
                    ' Fallback order: delete the package, and try the move again only if the
                    ' delete throws. After a successful delete, SetLastWriteTime finds no file,
                    ' and its error is ignored.
                    packageFile.Delete()
                Catch
                    Try
                        packageFile.MoveTo(FileName)
                    Catch
                        'give up
                        Exit Sub
                    End Try
                End Try

            End Try

            Try
                ' Stamps the renamed file with the current time.
                System.IO.File.SetLastWriteTime(FileName, Now)
            Catch

            End Try
        End If
    End Sub

#End Region

#Region "Migration Class"

    ''' <summary>
    ''' Each migration event is passed unchanged to the form through DoStatus.
    ''' </summary>
    Private Sub MigClass_Migration_Completed(status As MigrationEventStatus) Handles MigClass.Migration_Completed
        DoStatus(status)
    End Sub
    ''' <summary>
    ''' CancelMigration is never set here, so a reported error does not stop the migration from this
    ''' handler.
    ''' </summary>
    Private Sub MigClass_Migration_Error(Status As MigrationEventStatus, ByRef CancelMigration As Boolean) Handles MigClass.Migration_Error
        DoStatus(Status)
    End Sub
    Private Sub MigClass_Migration_Failed(status As MigrationEventStatus) Handles MigClass.Migration_Failed
        DoStatus(status)
    End Sub
    Private Sub MigClass_Migration_Progress(status As MigrationEventStatus) Handles MigClass.Migration_Progress
        DoStatus(status)
        ' Runs after the status has been queued for the form.
        cleardata(status)
    End Sub
    Private Sub MigClass_Migration_Started(status As MigrationEventStatus) Handles MigClass.Migration_Started
        DoStatus(status)
    End Sub
    ''' <summary>
    ''' Clears a Hashtable carried in Tag only when StatusType equals the numbers of ItemSkipped and
    ''' ItemMigrated joined as text; if those were 3 and 4, it would compare against 34.
    ''' </summary>
    Private Sub cleardata(Status As MigrationEventStatus)
        If Status.StatusType = (CInt(MigrationEventStatus.StatusEventType.ItemSkipped).ToString & CInt(MigrationEventStatus.StatusEventType.ItemMigrated).ToString) Then
            If Status.Tag IsNot Nothing AndAlso TypeOf (Status.Tag) Is Hashtable Then
                CType(Status.Tag, Hashtable).Clear()
            End If

            ' Status is passed ByVal, so this clears only the local reference.
            Status = Nothing
        End If
    End Sub
#End Region

#Region "MailSlot Events"
    ''' <summary>
    ''' Runs for each string that arrives on the mail slot named after the package.
    ''' </summary>
    Private Sub _slotReader_DataStringArrived(Data As String) Handles _slotReader.DataStringArrived
        If Data.StartsWith("showform") Then
        End If

    End Sub
#End Region

#Region "UI Events"
    ''' <summary>
    ''' Cancellation only sets a flag on the running migration object; when it takes effect is up to
    ''' that object.
    ''' </summary>
    Private Sub _UI_CancelRequested() Handles _UI.CancelRequested
        MigClass.CancelMigration = True
    End Sub

    ''' <summary>
    ''' Runs on the UI thread and ends Main's 10 ms polling loop.
    ''' </summary>
    Private Sub _UI_UIReady() Handles _UI.UIReady
        WaitingForUI = False
    End Sub

#End Region

    ''' <summary>
    ''' A scoped lock on a named mutex. The constructor blocks until it owns the mutex, and Dispose
    ''' releases and closes it, so a Using block holds the lock for exactly its body.
    ''' </summary>
    Private Class MutexThis
        Implements IDisposable

        ''' <summary>
        ''' Makes a second Dispose a no-op.
        ''' </summary>
        Private disposedValue As Boolean = False        ' To detect redundant calls
        Private _mux As Threading.Mutex

#Region " IDisposable Support "
        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) below.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing AndAlso _mux IsNot Nothing Then
                    Try
                        ' ReleaseMutex throws if this thread does not own the mutex; that is
                        ' ignored so Close still runs.
                        _mux.ReleaseMutex()
                    Catch
                    End Try
                    _mux.Close()

                End If
            End If
            Me.disposedValue = True
        End Sub

        Public Sub New(Name As String, Optional ThisProcessOnly As Boolean = True)
            Try
                ' In mutex names a backslash separates a kernel namespace prefix, so backslashes
                ' and colons are flattened to underscores.
                Name = Name.Replace(":", "_").Replace("\", "_")
                If ThisProcessOnly Then
                    ' With ThisProcessOnly the current process id is appended to the name, e.g.
                    ' "Ellerix.Migrator.GetNextItem.4120".
                    Name = Name & "." & Process.GetCurrentProcess.Id
                End If
                ' Created unowned; ownership comes from WaitOne, which waits with no timeout.
                _mux = New Threading.Mutex(False, Name)
                If _mux IsNot Nothing Then
                    ' An abandoned mutex still passes ownership to the waiter, so the swallowed
                    ' AbandonedMutexException leaves this instance holding the lock.
                    _mux.WaitOne()
                End If
            Catch ex As Threading.AbandonedMutexException
            End Try

        End Sub

    End Class

End Module
