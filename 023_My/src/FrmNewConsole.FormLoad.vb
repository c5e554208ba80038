' Runs the migration console's whole startup inside the form's Load handler, from finding a batch
' folder to the point where the dispatcher either starts or stays paused. The batch folder comes
' from a "$$=" command-line argument or a folder dialog. Every later step reads files under it:
' Master.dat for the migration package, console.dat for per-batch console state, and
' EventScripts.sdf for event scripts. In between it claims the console mailslot, sets up memory
' management and performance counters, starts the Office 365 proxy, prepares service accounts,
' runs endpoint tests, writes ADLDS status and adds latency hosts, updating the splash label
' before each stage. A fatal stage sets _NoPromptClose, closes the form and returns, so later
' stages can rely on earlier ones having succeeded; non-fatal failures are appended to
' MigConsoleExceptions.txt beside the executable.
Imports System.IO
Imports System.Threading
Imports Microsoft.Win32
Imports Infragistics.Shared
Imports Infragistics.Win
Imports ComponentFactory.Krypton.Toolkit
Imports Infragistics.Win.UltraWinGrid
Imports Ellerix.office365
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.DomainObjects
Imports PowershellScriptExcecutor

Partial Public Class FrmNewConsole
    Inherits KryptonForm

#Region "Form Events"

    ''' <summary>
    ''' The stages run in a fixed order because each one depends on earlier results. WorkingPath
    ''' must be known before Master.dat, EventScripts.sdf and console.dat can be read, and the
    ''' package must be loaded before worker counts, version checks and Office 365 setup consult it.
    ''' Every early exit sets _NoPromptClose before closing. MenuStrip1 is only re-enabled at the
    ''' very end, so it stays disabled on each early exit.
    ''' </summary>
    Private Sub FrmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Disabled for the whole load so menu commands cannot act on a half-initialised console;
        ' it is re-enabled near the end of this handler.
        MenuStrip1.Enabled = False

        'kill the log file
        Try
            ' Each session starts with a fresh Log.txt in the queue's local log folder. Any delete
            ' failure, such as a locked file, is swallowed so logging problems do not block
            ' startup.
            System.IO.File.Delete(CloundStatsQueue._LocalLoglocation & "\Log.txt")
        Catch ex As Exception

        End Try

        ' Names this thread so it can be told apart from the "CPU Calculator" and
        ' "FileSystemWatch" threads started later in this method.
        Thread.CurrentThread.Name = "UI Thread"

        HelperClass.MapiDelay = 0

        ' Cached once from the Control settings section. The Object result is cast to Integer
        ' here, so a non-numeric setting would throw out of Load at this point.
        _WaitTimeBetweenNewProcesses = CType(HelperClass.ObtainAppSetting("WaitTimeBetweenNewProcesses", HelperClass.AppSettingType.Integer, "Control", False, ""), Integer)

        ' The per-user feature-control write runs only when UsePlainTextLogging is False.
        ' CreateSubKey opens the key or creates it if absent, and any registry failure is ignored
        ' so a restricted profile does not stop the load.
        If HelperClass.ObtainAppSetting("UsePlainTextLogging", HelperClass.AppSettingType.[Boolean], "Control", False, "") = False Then
            Try
                Dim keyCurrentUser As RegistryKey =
    Registry.CurrentUser.CreateSubKey("Software\Microsoft\Internet Explorer\Main\FeatureControl\FEATURE_LOCALMACHINE_LOCKDOWN", RegistryKeyPermissionCheck.ReadWriteSubTree)
                ' Writes 0 for iexplore.exe under the lockdown feature key; the value is stored as
                ' a DWORD because it is an Integer.
                keyCurrentUser.SetValue("iexplore.exe", 0)
                ' Close the key that we opened
                keyCurrentUser.Close()
            Catch ex As Exception

            End Try
        End If

        ' When Me.Tag is set, it is used as the format string for the application name; otherwise
        ' "{0}" passes the name through unchanged. For example, a Tag of "{0} Pro" with name X
        ' gives "X Pro Migration Console". The express branch further down replaces this title
        ' entirely.
        Me.Text = String.Format(If(Me.Tag, "{0}"), EnumAndConstant.ApplicationName(EnumAndConstant.GetOEMStatus)) & " Migration Console"

        If System.Environment.UserDomainName = String.Empty AndAlso System.Environment.UserName <> String.Empty Then
            Me.TextExtra = EnumAndConstant.RunAS & System.Environment.UserName
        Else
            Me.TextExtra = EnumAndConstant.RunAS & System.Environment.UserDomainName & "\" & System.Environment.UserName
        End If

        UltraToolbarsManager1.Visible = True


        ' Global handlers for unhandled exceptions on any thread (UHEX) and on Windows Forms UI
        ' threads (THEX) are attached here, before the background threads and timers below start.
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf UHEX
        AddHandler Application.ThreadException, AddressOf THEX


        ' There are three ways in. A "$$=" argument supplies the batch folder; no arguments at all
        ' opens a folder picker; arguments without that prefix leave WorkingPath empty, so the
        ' guard below refuses to run. If CommandLineArgs were Nothing, WorkingPath is left as it
        ' was and the same guard decides.
        If My.Application.CommandLineArgs IsNot Nothing Then
            ' Command() returns the raw command-line tail, so this branch is also taken when the
            ' parsed list is empty but raw text is present.
            If My.Application.CommandLineArgs.Count <> 0 OrElse Command() <> String.Empty Then
                Try
                    Dim resultis As String = String.Empty
                    ' Only the first argument starting with "$$=" is used, with the prefix
                    ' stripped: "$$=D:\Batches\Batch01" yields D:\Batches\Batch01. ToLower cannot
                    ' affect the prefix match because the prefix has no letters.
                    Dim prefix As String = "$$="
                    For Each arg As String In My.Application.CommandLineArgs
                        If arg.ToLower.StartsWith(prefix) Then
                            resultis = arg.Remove(0, prefix.Length)
                            Exit For
                        End If
                    Next
                    ' An empty result (no matching argument) is assigned as well, which sends
                    ' startup to the "cannot be run directly" exit below.
                    WorkingPath = resultis
                Catch ex As Exception
                    MsgBox(ex.ToString)
                    _NoPromptClose = True
                    Exit Sub
                End Try
            Else
                'No command line args, get user to browse for path
                FolderBrowserDialog1.SelectedPath = ""
                FolderBrowserDialog1.Description = "Please select the batch directory to open."
                ' Roots the dialog's tree at the common application data folder so the default
                ' MigrationBatches location set next is reachable from that root.
                FolderBrowserDialog1.RootFolder = Environment.SpecialFolder.CommonApplicationData
                FolderBrowserDialog1.SelectedPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Ellerix\MigrationBatches"
                If FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    WorkingPath = FolderBrowserDialog1.SelectedPath
                    ' Marks the batch as opened by hand. Near the end of Load this keeps the
                    ' dispatcher paused when items are pending, so the operator must resume it
                    ' deliberately.
                    StartedFromBrowsedPackage = True
                Else
                    ' Cancelling the picker is fatal: the user is told, the close prompt is
                    ' suppressed and the application exits before anything else is initialised.
                    MsgBox("You must select a path", MsgBoxStyle.Information, "Missing path")
                    _NoPromptClose = True
                    Application.Exit()
                    Exit Sub
                End If


            End If
        End If

        ' This guard covers every entry path. It stops the console when WorkingPath is empty (no
        ' "$$=" argument) or names a folder that does not exist. The form is hidden first so the
        ' message box does not sit over a blank console window.
        If WorkingPath = String.Empty OrElse Not Directory.Exists(WorkingPath) Then
            Me.Visible = False
            MsgBox("The migration console cannot be run directly. Please run the migration wizard to migrate mailboxes", MsgBoxStyle.Information, "Stop!")
            _NoPromptClose = True
            Me.Close()
            Exit Sub
        End If

        ' The script picker and the ScriptExecutor created later for the pre-batch script both use
        ' the same EventScripts.sdf path inside the batch folder.
        ScriptPickerControl.PersistedStorageFileLocation = WorkingPath & "\EventScripts.sdf"

        'Preload the system icons to speed up display (make sure resource editor has "Save" mode for performance!)
        My.Application.SplashScreen.Show()
        ' Splash labels are refreshed explicitly because the UI thread stays busy for the rest of
        ' Load; without these repaints the status text would not change until loading ended.
        CType(My.Application.SplashScreen, frmSplash).Refresh()
        My.Application.DoEvents()
        CType(My.Application.SplashScreen, frmSplash).lblStatus.Text = "Preloading Images...."
        CType(My.Application.SplashScreen, frmSplash).lblStatus.Refresh()
        ' Icons are loaded into fields once here so later rendering can reuse these instances.
        ' clock_run is converted to a Bitmap; the others are kept in their resource form.
        _error = My.Resources.Resources._error
        mailboxIcon = My.Resources.Resources.mailboxIcon
        exportlisticon = My.Resources.Resources.exportlisticon
        information_store_16 = My.Resources.Resources.information_store_16
        clock_run = My.Resources.Resources.clock_run.ToBitmap()
        StageOneComplete = My.Resources.Resources.StageOneComplete

        'open mailslots
        CType(My.Application.SplashScreen, frmSplash).lblStatus.Text = "Initializing mailslots...."
        CType(My.Application.SplashScreen, frmSplash).lblStatus.Refresh()
        Try
            ' Opens a reader on the console's fixed slot name and asks for data as strings. Any
            ' exception is treated as the slot being held by another console, so this step acts as
            ' the single-instance check and aborts the load.
            _MigProcessSlot = New Ellerix.CommonClasses.MailSlots.MailSlotReader(New Ellerix.CommonClasses.MailSlots.SlotName(EnumAndConstant.ConsoleSlotReaderName))
            _MigProcessSlot.ReturnDataAsString = True
            _MigProcessSlot.Start()
        Catch ex As Exception
            MsgBox("Another Migration Console is already running on this host. Only one Migration Console can be running at any one time.", MsgBoxStyle.Critical, "Slot in use error")
            _NoPromptClose = True
            Me.Close()
            Exit Sub
        End Try


        'Cleanup cloudstatsQueue
        CType(My.Application.SplashScreen, frmSplash).lblStatus.Text = "Cleaning up disk queues...."
        CType(My.Application.SplashScreen, frmSplash).lblStatus.Refresh()
        Try
            ' Clears leftover entries from the disk-based stats queue. A failure is only appended
            ' to MigConsoleExceptions.txt with a sortable "s" timestamp, and loading continues.
            Dim dq As New CloundStatsQueue
            dq.CleanUpQueue()
        Catch ex As Exception
            Try
                FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\MigConsoleExceptions.txt", Now.ToString("s") & " - " & ex.Message & vbNewLine & ex.StackTrace & vbNewLine & vbNewLine, True)
            Catch

            End Try
        End Try

        'Start ellerix memory manager
        CType(My.Application.SplashScreen, frmSplash).lblStatus.Text = "Initializing Ellerix Memory Manager...."
        CType(My.Application.SplashScreen, frmSplash).lblStatus.Refresh()
        ' A "~" in the process name is handled as the short (8.3) file name case. The watched name
        ' list then also gets the short-name form of MigrationManagerProcess.exe when one can be
        ' obtained, plus the "MP" pattern entry. Every branch lists "MigrationManagerProcess"
        ' first.
        If Process.GetCurrentProcess.ProcessName.Contains("~") Then
            Dim ShortName As String = GetShortName(AppDomain.CurrentDomain.SetupInformation.ApplicationBase & "MigrationManagerProcess.exe")
            If Not String.IsNullOrEmpty(ShortName) Then
                ' Example: if GetShortName returns a path ending in MIGRAT~1.EXE, the list becomes
                ' MigrationManagerProcess, MIGRAT~1 and the "MP" pattern, because
                ' GetFileNameWithoutExtension strips both folder and extension.
                _MemManager = New ProcessMemManager(New String() {"MigrationManagerProcess", IO.Path.GetFileNameWithoutExtension(ShortName), "MP" & ChrW(160) & "*"}, 60, 0.15)
            Else
                _MemManager = New ProcessMemManager(New String() {"MigrationManagerProcess", "MP" & ChrW(160) & "*"}, 60, 0.15)
            End If

        Else
            ' Normal launches watch only the full process name.
            _MemManager = New ProcessMemManager(New String() {"MigrationManagerProcess"}, 60, 0.15)
        End If


        CType(My.Application.SplashScreen, frmSplash).lblStatus.Text = "Initializing performance counters...."
        CType(My.Application.SplashScreen, frmSplash).lblStatus.Refresh()
        ' When the counter category exists, counters are rebuilt only if the probe below fails or
        ' the ResetPerCounter setting is 1. When the category does not exist, creation is always
        ' attempted.
        If PerformanceCounterCategory.Exists(EnumAndConstant.PerfCategory_Performance(EnumAndConstant.GetOEMStatus)) Then
            'reset perfmon
            Dim badperm As Boolean = False

            ' badperm ends True when NextSample on the total-licenses counter succeeds and False
            ' when it throws; only a False value leads to CreatePerfCounters below.
            Try
                Dim pc As New PerformanceCounter(EnumAndConstant.PerfCategory_General(EnumAndConstant.GetOEMStatus), EnumAndConstant.PerfCounter_TotalLicenses, False)
                pc.NextSample()
                badperm = True
            Catch ex As Exception
                badperm = False
            End Try

            ' A reset request of 1 forces recreation even if the probe succeeded. It is then
            ' written back as 0, so the reset happens on this launch only.
            If HelperClass.ObtainAppSetting(EnumAndConstant.RegSetting_ResetPerCounter, HelperClass.AppSettingType.Integer, "Control", False, "") = 1 Then
                badperm = False
                'remove the value
                HelperClass.PersistAppSetting(EnumAndConstant.RegSetting_ResetPerCounter, 0, False, "")
            End If

            If Not badperm Then
                'reset perf counters

                Try
                    ' Creation errors are ignored here; GetPerfCounters below decides whether
                    ' counters are usable.
                    Ellerix.TORRADORMigration.Base.Migration.CreatePerfCounters(EnumAndConstant.GetOEMStatus, True)

                Catch

                End Try

            End If
        Else
            Try
                Ellerix.TORRADORMigration.Base.Migration.CreatePerfCounters(EnumAndConstant.GetOEMStatus, True)
            Catch

            End Try
        End If


        Try
            ' Unless NoPerformanceCounters is True, the "_Total" instance counters are fetched. A
            ' non-empty set marks counters as installed and enables StatsTimer.
            If CType(HelperClass.ObtainAppSetting("NoPerformanceCounters", HelperClass.AppSettingType.Boolean, "Control", False, ""), Boolean) = False Then
                PerfCounters = Ellerix.TORRADORMigration.Base.Migration.GetPerfCounters("_Total", EnumAndConstant.GetOEMStatus, "", False)
                If Not PerfCounters Is Nothing Then
                    If PerfCounters.Count <> 0 Then
                        PerfCountersInstaled = True
                        StatsTimer.Enabled = True

                        ' Each fetched counter is zeroed for this session. A counter that rejects
                        ' the write is skipped instead of ending the loop.
                        For Each val As DictionaryEntry In PerfCounters
                            Try
                                DirectCast(val.Value, PerformanceCounter).RawValue = 0
                            Catch
                                Continue For
                            End Try
                        Next

                        ' The memory and CPU counters are added after the reset loop, so the reset
                        ' does not touch them; the three memory counters are opened read-only. Add
                        ' throws on an existing key, and the outer catch turns that into
                        ' PerfCountersInstaled = False.
                        PerfCounters.Add("CommitLimit", New PerformanceCounter("Memory", "Commit Limit", True))
                        PerfCounters.Add("CommitBytes", New PerformanceCounter("Memory", "Committed Bytes", True))
                        PerfCounters.Add("Mem", New PerformanceCounter("Memory", "Available MBytes", True))
                        PerfCounters.Add("CPU", New PerformanceCounter("Processor", "% Processor Time", "_Total", My.Computer.Name))

                    End If
                End If


            End If

        Catch ex As Exception
            Try
                FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\MigConsoleExceptions.txt", Now.ToString("s") & " - " & ex.Message & vbNewLine & ex.StackTrace & vbNewLine & vbNewLine, True)
            Catch

            End Try
            ' Any failure while fetching or extending the set leaves the console running without
            ' counters.
            PerfCountersInstaled = False
        End Try


        'start CPU thread
        Dim cpuThread As New Thread(AddressOf CalcCPU)
        ' Background, so this calculator thread does not keep the process alive after the form
        ' closes.
        cpuThread.IsBackground = True
        cpuThread.Name = "CPU Calculator"
        cpuThread.Start()


        'Load master
        CType(My.Application.SplashScreen, frmSplash).lblStatus.Text = "Initializing Master.dat...."
        CType(My.Application.SplashScreen, frmSplash).lblStatus.Refresh()
        Try
            ' Two fatal cases are reported separately: a Master.dat that exists but fails to load
            ' is reported as corrupt, and a missing one as missing. The outer catch shows the raw
            ' exception text for anything else thrown in this block.
            If File.Exists(WorkingPath & "\" & "Master.dat") Then
                Try
                    _MigrationPackage = DomainObjects.MigrationPackage.LoadFromFile(WorkingPath & "\" & "Master.dat")
                Catch ex As Exception
                    MsgBox("A file required by the application is corrupt or invalid. Please contact support for assistance.", MsgBoxStyle.Critical, "Master Settings File")
                    _NoPromptClose = True
                    Me.Close()
                    Exit Sub
                End Try
            Else
                MsgBox("A file required by the application is missing. Please contact support for assistance.", MsgBoxStyle.Critical, "Master Settings File")
                _NoPromptClose = True
                Me.Close()
                Exit Sub
            End If
        Catch ex As Exception
            MsgBox("Could not start the Migration Console. Please check the error and try again. The error was: " + ex.ToString, MsgBoxStyle.Critical, "Cant start Migration Console")
            _NoPromptClose = True
            Me.Close()
            Exit Sub
        End Try

        ' Express packages use a separate script package identifier in the script picker.
        If MigPackage.IsExpress = True Then
            ScriptPickerControl.ScriptPackageIdentifier = "TORRADORExpress"
        End If

        CType(My.Application.SplashScreen, frmSplash).lblStatus.Text = "Initializing Ellerix Lockout API...."
        CType(My.Application.SplashScreen, frmSplash).lblStatus.Refresh()
        Try
            ' Builds the lockout helper from the source domain controller credentials stored in
            ' the package. A failure is ignored and leaves lockout unchanged.
            lockout = New AcctLockout(_MigrationPackage.SourceEnvironment.DomainController.UserName, _MigrationPackage.SourceEnvironment.DomainController.Domain, _MigrationPackage.SourceEnvironment.DomainController.Password)
        Catch
        End Try

        ' The configured worker count is read under NumOfWorkersLock; a value of 0 or less is
        ' replaced by a default below.
        SyncLock NumOfWorkersLock
            NumOfWorkers = CType(HelperClass.ObtainAppSetting("ConsoleTotalWorkProcesses", HelperClass.AppSettingType.Integer, "Control", False, ""), Integer)
        End SyncLock

        If MigPackage.IsExpress = False Then
            Me.Text = Me.Text & " :: " & IO.Path.GetFileName(WorkingPath)
        Else
            Me.Text = "Express Migrator Console" & " :: " & IO.Path.GetFileName(WorkingPath)
        End If


        ' Default concurrency applies when the setting is 0 or negative. It is 5 when neither side
        ' is Office 365; otherwise it is the MaxServiceAccounts of the Office 365 side. When both
        ' sides are Office 365 the last branch picks the source, e.g. 4 source accounts and 10
        ' target accounts give 4. A positive setting is kept as configured.
        If MigPackage.IsOffice365BasedTarget = False AndAlso
            MigPackage.IsOffice365BasedSource = False Then
            If NumOfWorkers <= 0 Then
                NumOfWorkers = 5
            End If

        ElseIf MigPackage.IsOffice365BasedTarget = True AndAlso
            MigPackage.IsOffice365BasedSource = False Then
            If NumOfWorkers <= 0 Then
                NumOfWorkers = MigPackage.TargetOffice365Info.MaxServiceAccounts
            End If

        ElseIf MigPackage.IsOffice365BasedTarget = False AndAlso
            MigPackage.IsOffice365BasedSource = True Then
            If NumOfWorkers <= 0 Then
                NumOfWorkers = MigPackage.SourceOffice365Info.MaxServiceAccounts
            End If

        Else
            If NumOfWorkers <= 0 Then
                If MigPackage.IsOffice365BasedSource Then
                    NumOfWorkers = MigPackage.SourceOffice365Info.MaxServiceAccounts
                ElseIf MigPackage.IsOffice365BasedTarget Then
                    NumOfWorkers = MigPackage.TargetOffice365Info.MaxServiceAccounts
                Else
                    NumOfWorkers = 5
                End If
            End If
        End If


        ' The Tag keeps the numeric limit next to the displayed text.
        ToolStripStatusLabel1.Text = "Concurrency maximum: " & NumOfWorkers.ToString
        ToolStripStatusLabel1.Tag = NumOfWorkers

        CType(My.Application.SplashScreen, frmSplash).lblStatus.Text = "Preforming version Checks...."
        CType(My.Application.SplashScreen, frmSplash).lblStatus.Refresh()
        'Version checking - do not proceed if versions do not match (not backwards compatiable)
        If HelperClass.ObtainAppSetting("SkipBatchConsoleVersionChecks", HelperClass.AppSettingType.[Boolean], "Control", False, "") = False Then
            Try
                ' The running version comes from a freshly constructed MigrationPackage, not from
                ' the loaded one.
                Dim curmasterversion As Version = New MigrationPackage().PackageVersionConstantInternal
                'OK, if we have a corrupt file.. we just dont have a version at all
                If MigPackage.PackageVersion IsNot Nothing Then
                    If curmasterversion IsNot Nothing Then
                        If curmasterversion.CompareTo(MigPackage.PackageVersion) <> 0 Then
                            MsgBox("This migration batch was created on " & MigPackage.DateCreatedUTC.ToLocalTime.ToString & " using version " & MigPackage.PackageVersion.ToString & " and the current version is " & curmasterversion.ToString & ". This is not supported due to possible missing settings and/or features that may not function correctly due to version compatibility. Please run the Migration Wizard again to build a new batch.", MsgBoxStyle.Critical, "Master Settings File Version Mismatch")
                            _NoPromptClose = True
                            Me.Close()
                            Exit Sub

                        End If
                    End If

                Else
                    MsgBox("This migration batch was created on " & MigPackage.DateCreatedUTC.ToLocalTime.ToString & " using an unknown version and you are running version " & curmasterversion.ToString.ToString & ". This is not supported due to possible missing settings and/or features that may not function correctly due to version compatibility. Please run the Migration Wizard again to build a new batch.", MsgBoxStyle.Critical, "Master Settings File Version Mismatch")
                    _NoPromptClose = True
                    Me.Close()
                    Exit Sub
                End If
            Catch ex As Exception
                ' Errors during the version check are logged and startup continues as if the check
                ' had passed.
                Try
                    FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\MigConsoleExceptions.txt", Now.ToString("s") & " - " & ex.Message & vbNewLine & ex.StackTrace & vbNewLine & vbNewLine, True)
                Catch

                End Try
            End Try
        End If

        ' Office 365 setup runs only when either side is Office 365. It needs the proxy, so a
        ' failure to start it leads to a Yes/No retry prompt.
        If MigPackage.IsOffice365BasedTarget = True OrElse MigPackage.IsOffice365BasedSource = True Then
            Dim startedps As Boolean = False
            ' Each pass tries to create the proxy. Yes on the prompt jumps back with Continue Do;
            ' success or No falls through to Exit Do. startedps then tells those two outcomes
            ' apart: after No it is False and the form closes below.
            Do
                CType(My.Application.SplashScreen, frmSplash).lblStatus.Refresh()
                startedps = False
                CType(My.Application.SplashScreen, frmSplash).lblStatus.Text = "Getting Office 365 Powershell instance...."
                CType(My.Application.SplashScreen, frmSplash).lblStatus.Refresh()
                Try
                    Ellerix365Proxy = New ellerix.MSOL.PowershellProxyInstance
                    startedps = True
                Catch ex As Exception
                    startedps = False
                    Try
                        FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\MigConsoleExceptions.txt", Now.ToString("s") & " -- Could not launch the executable PowershellProxy.exe. The error was: " & ex.ToString & vbNewLine & ex.StackTrace & vbNewLine & vbNewLine, True)
                    Catch
                    End Try

                    If MsgBox("Cant connect to the Ellerix Powershell proxy. The Proxy is required in order to continue with this migration batch. Would you like to try to connect again?", MsgBoxStyle.YesNo, "Cant connect to proxy") = MsgBoxResult.Yes Then
                        Continue Do
                    End If
                End Try
                Exit Do
            Loop

            ' On each Office 365 side, service accounts and the jump mailbox are enabled and given
            ' passwords, using that side's administrator credentials held in the package.
            If startedps Then

                'unlock and set password for Service Account
                If MigPackage.IsOffice365BasedSource = True Then
                    If MigPackage.SourceOffice365Info.ServiceAccounts IsNot Nothing Then

                        ' For each source service account, SetMsolUser disables password expiry
                        ' and enables the account. The password is then set from a value derived
                        ' from the source Exchange org GUID, but only when the account has a Guid.
                        ' After each call the proxy's session IDs are stored for the source side.
                        ' A failure for one account is logged and the loop moves on to the next.
                        For Each acct As EllerixOffice365ServiceAccount In MigPackage.SourceOffice365Info.ServiceAccounts
                            Try
                                Dim passwordcreateoptions As New Dictionary(Of String, Object)
                                ' Options are passed as name/value pairs; the
                                ' "AccountEnabled:$true" entry carries its value inside the name
                                ' and passes Nothing as the value.
                                passwordcreateoptions.Add("PasswordPolicies", "DisablePasswordExpiration")
                                passwordcreateoptions.Add("AccountEnabled:$true", Nothing)
                                CType(My.Application.SplashScreen, frmSplash).lblStatus.Text = String.Format("Unlocking / Checking Ellerix service account {0}", acct.UPN)
                                CType(My.Application.SplashScreen, frmSplash).lblStatus.Refresh()
                                Ellerix365Proxy.SetMsolUser(MigPackage.SourceOffice365Info.Office365UserName, MigPackage.SourceOffice365Info.Office365Password, acct.UPN, passwordcreateoptions, False)
                                SourceO365EXOSessionID = Ellerix365Proxy.ExchSessionID
                                SourceO365MSOSessionID = Ellerix365Proxy.MsolSessionID
                                CType(My.Application.SplashScreen, frmSplash).lblStatus.Text = String.Format("Setting / Checking password for Ellerix service account {0}", acct.UPN)
                                CType(My.Application.SplashScreen, frmSplash).lblStatus.Refresh()
                                If acct.Guid <> String.Empty Then
                                    Ellerix365Proxy.SetMsolUserPassword(MigPackage.SourceOffice365Info.Office365UserName, MigPackage.SourceOffice365Info.Office365Password, acct.Guid, ellerix.MSOL.PowershellProxyInstance.Office365CalculatedPassword(New Guid(MigPackage.SourceEnvironment.ExchangeOrgInfo.OrgGUID)), False)
                                End If
                            Catch ex As Exception
                                Try
                                    FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\MigConsoleExceptions.txt", Now.ToString("s") & " - " & ex.Message & vbNewLine & ex.StackTrace & vbNewLine & vbNewLine, True)
                                Catch

                                End Try
                            End Try
                        Next
                    End If

                    ' The service mailbox gets the same org-GUID-derived password, addressed by
                    ' its ID. Errors are logged and do not stop the load.
                    If MigPackage.SourceOffice365Info.JumpMailbox.JumpMailbox IsNot Nothing Then
                        ' unlock Jump Mailbox, set password
                        Try
                            CType(My.Application.SplashScreen, frmSplash).lblStatus.Text = String.Format("Setting password for Ellerix Service Mailbox {0}", MigPackage.SourceOffice365Info.JumpMailbox.JumpMailbox.DisplayName)
                            CType(My.Application.SplashScreen, frmSplash).lblStatus.Refresh()
                            Ellerix365Proxy.SetMsolUserPassword(MigPackage.SourceOffice365Info.Office365UserName, MigPackage.SourceOffice365Info.Office365Password, MigPackage.SourceOffice365Info.JumpMailbox.JumpMailbox.ID, ellerix.MSOL.PowershellProxyInstance.Office365CalculatedPassword(New Guid(MigPackage.SourceEnvironment.ExchangeOrgInfo.OrgGUID)), False)
                            SourceO365EXOSessionID = Ellerix365Proxy.ExchSessionID
                            SourceO365MSOSessionID = Ellerix365Proxy.MsolSessionID
                        Catch ex As Exception
                            Try
                                FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\MigConsoleExceptions.txt", Now.ToString("s") & " - " & ex.Message & vbNewLine & ex.StackTrace & vbNewLine & vbNewLine, True)
                            Catch
                            End Try
                        End Try


                    End If

                End If

                ' The target side repeats the source steps with target credentials and the target
                ' org GUID. Its session IDs go into the Target fields, so a package with both
                ' sides on Office 365 keeps a separate pair for each.
                If MigPackage.IsOffice365BasedTarget = True Then
                    If MigPackage.TargetOffice365Info.ServiceAccounts IsNot Nothing Then

                        For Each acct As EllerixOffice365ServiceAccount In MigPackage.TargetOffice365Info.ServiceAccounts
                            Try
                                Dim passwordcreateoptions As New Dictionary(Of String, Object)
                                passwordcreateoptions.Add("PasswordPolicies", "DisablePasswordExpiration")
                                passwordcreateoptions.Add("AccountEnabled:$true", Nothing)
                                CType(My.Application.SplashScreen, frmSplash).lblStatus.Text = String.Format("Unlocking / Checking Ellerix service account {0}", acct.UPN)
                                CType(My.Application.SplashScreen, frmSplash).lblStatus.Refresh()
                                Ellerix365Proxy.SetMsolUser(MigPackage.TargetOffice365Info.Office365UserName, MigPackage.TargetOffice365Info.Office365Password, acct.UPN, passwordcreateoptions, False)
                                TargetO365EXOSessionID = Ellerix365Proxy.ExchSessionID
                                TargetO365MSOSessionID = Ellerix365Proxy.MsolSessionID
                                CType(My.Application.SplashScreen, frmSplash).lblStatus.Text = String.Format("Setting / Checking password for Ellerix service account {0}", acct.UPN)
                                CType(My.Application.SplashScreen, frmSplash).lblStatus.Refresh()
                                If acct.Guid <> String.Empty Then
                                    Ellerix365Proxy.SetMsolUserPassword(MigPackage.TargetOffice365Info.Office365UserName, MigPackage.TargetOffice365Info.Office365Password, acct.Guid, ellerix.MSOL.PowershellProxyInstance.Office365CalculatedPassword(New Guid(MigPackage.TargetEnvironment.ExchangeOrgInfo.OrgGUID)), False)
                                End If
                            Catch ex As Exception
                                Try
                                    FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\MigConsoleExceptions.txt", Now.ToString("s") & " - " & ex.Message & vbNewLine & ex.StackTrace & vbNewLine & vbNewLine, True)
                                Catch

                                End Try
                            End Try
                        Next
                    End If

                    If MigPackage.TargetOffice365Info.JumpMailbox.JumpMailbox IsNot Nothing Then
                        ' unlock Jump Mailbox, set password
                        Try
                            CType(My.Application.SplashScreen, frmSplash).lblStatus.Text = String.Format("Setting password for Ellerix Service Mailbox {0}", MigPackage.TargetOffice365Info.JumpMailbox.JumpMailbox.DisplayName)
                            CType(My.Application.SplashScreen, frmSplash).lblStatus.Refresh()
                            Ellerix365Proxy.SetMsolUserPassword(MigPackage.TargetOffice365Info.Office365UserName, MigPackage.TargetOffice365Info.Office365Password, MigPackage.TargetOffice365Info.JumpMailbox.JumpMailbox.ID, ellerix.MSOL.PowershellProxyInstance.Office365CalculatedPassword(New Guid(MigPackage.TargetEnvironment.ExchangeOrgInfo.OrgGUID)), False)
                            TargetO365EXOSessionID = Ellerix365Proxy.ExchSessionID
                            TargetO365MSOSessionID = Ellerix365Proxy.MsolSessionID
                        Catch ex As Exception
                            Try
                                FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\MigConsoleExceptions.txt", Now.ToString("s") & " - " & ex.Message & vbNewLine & ex.StackTrace & vbNewLine & vbNewLine, True)
                            Catch
                            End Try
                        End Try


                    End If
                End If
            Else
                ' Reached only when the operator declined to retry the proxy; the batch cannot run
                ' without it.
                _NoPromptClose = True
                Me.Close()
                Exit Sub

            End If

            'Check the Office365 Endpoints
            Do
                ' Endpoint tests repeat for as long as the operator asks to retry, and
                ' _O365TestsCompleted is reset at the start of each pass. With
                ' SkipO365FASTHOSTChecks set, the whole pass is skipped and
                ' UseOffice365FastestEndPoints keeps its current value.
                _O365TestsCompleted = False
                If HelperClass.ObtainAppSetting("SkipO365FASTHOSTChecks", HelperClass.AppSettingType.[Boolean], "Control", False, "") = False Then
                    Try

                        If MigPackage.IsOffice365BasedSource Then
                            ' Source credentials are preferred when both sides are Office 365.
                            _O365Tests = New ellerix.office365.O365tests(MigPackage.SourceOffice365Info.Office365UserName, MigPackage.SourceOffice365Info.Office365Password)
                        ElseIf MigPackage.IsOffice365BasedTarget Then
                            _O365Tests = New ellerix.office365.O365tests(MigPackage.TargetOffice365Info.Office365UserName, MigPackage.TargetOffice365Info.Office365Password)
                        End If

                        ' The loop below pumps messages with DoEvents, keeping the window and
                        ' splash responsive, until _O365TestsCompleted becomes True; this method
                        ' itself never sets it True.
                        _O365Tests.RunEndpointTests(2)
                        While _O365TestsCompleted = False
                            CType(My.Application.SplashScreen, frmSplash).lblStatus.Refresh()
                            Application.DoEvents()

                        End While
                        Thread.Sleep(1000)
                        DoProcessOffice365EndPoints()

                        ' When ExportEndPointLogs is True, the test log overwrites
                        ' EndpointLogs.txt beside the executable; write errors are swallowed by
                        ' the inner catch.
                        If CType(HelperClass.ObtainAppSetting("ExportEndPointLogs", HelperClass.AppSettingType.[Boolean], "Control", False, ""), Boolean) = True Then
                            Try
                                Try
                                    FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\EndpointLogs.txt", _O365Tests.Logs, False)
                                Catch
                                End Try
                            Catch ex As Exception
                                Try
                                    FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\MigConsoleExceptions.txt", Now.ToString("s") & " - " & ex.Message & vbNewLine & ex.StackTrace & vbNewLine & vbNewLine, True)
                                Catch
                                End Try
                            End Try
                        End If


                    Catch ex As Exception
                        Try
                            FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\MigConsoleExceptions.txt", Now.ToString("s") & " - " & ex.Message & vbNewLine & ex.StackTrace & vbNewLine & vbNewLine, True)
                        Catch

                        End Try
                        ' Any failure in the tests turns fastest-endpoint use off for this
                        ' session.
                        UseOffice365FastestEndPoints = False
                    End Try

                    ' Cleared after each pass so a retry builds a fresh tester.
                    _O365Tests = Nothing

                    ' A missing endpoint collection turns the feature off. Fewer endpoints than
                    ' Office365FastHostsToUse prompts the operator: with 3 wanted and 2 found, Yes
                    ' clears the list and reruns the tests, and No continues with fastest
                    ' endpoints off. The splash is hidden around the prompt so it cannot cover the
                    ' message box.
                    If Office365EndPoints Is Nothing Then
                        UseOffice365FastestEndPoints = False
                    Else
                        If Office365EndPoints.Count < HelperClass.ObtainAppSetting("Office365FastHostsToUse", HelperClass.AppSettingType.Integer, "Control", False, "") Then

                            My.Application.SplashScreen.Hide()
                            If MsgBox("There seems to have been a problem collecting the fastest Office 365 endpoints. Would you like to try again or continue without and use Office 365 GEO DNS?", MsgBoxStyle.YesNo, "Some Endpoints not found") = MsgBoxResult.Yes Then
                                My.Application.SplashScreen.Show()
                                Office365EndPoints.Clear()
                                Continue Do

                            End If

                            My.Application.SplashScreen.Show()

                            UseOffice365FastestEndPoints = False
                        End If
                    End If
                End If
                Exit Do
            Loop

        End If

        'Run pre batch start here
        CType(My.Application.SplashScreen, frmSplash).lblStatus.Text = "Running pre-batch script, If any...."
        CType(My.Application.SplashScreen, frmSplash).lblStatus.Refresh()
        Try
            Dim PreBatchScript_Script As PowershellScriptExcecutor.ScriptEvent
            ' The engine is kept in ScriptEngine. Only the PreBatchStart event runs here, and only
            ' when it exists and is enabled.
            ScriptEngine = New PowershellScriptExcecutor.ScriptExecutor(WorkingPath & "\EventScripts.sdf")

            PreBatchScript_Script = ScriptEngine.Script("PreBatchStart")
            If PreBatchScript_Script IsNot Nothing Then
                If PreBatchScript_Script.EventEnabled Then
                    For Each var As ScriptVariable In PreBatchScript_Script.AppVariables
                        ' Known app variables are filled before the run, matched
                        ' case-insensitively. batchid gets the batch name, batchpath the folder,
                        ' and countmailboxes the number of *.dat files minus two. Master.dat and
                        ' console.dat also match that pattern; for example, 12 .dat files give 10.
                        Select Case var.Name.ToLower
                            Case "batchid"
                                var.Value = GetBatchName
                            Case "batchpath"
                                var.Value = WorkingPath
                            Case "countmailboxes"
                                var.Value = Directory.GetFiles(WorkingPath, "*.dat").Length - 2
                        End Select
                    Next
                    Try
                        ' A script error is shown to the operator and appended to
                        ' ScriptErrors.txt, and startup continues.
                        PreBatchScript_Script.Run()
                    Catch ex As Exception
                        KryptonMessageBox.Show(Me, "An error occurred when processing the PreBatch script. " & vbCrLf & vbCrLf & ex.Message, "Script error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        File.AppendAllText(My.Application.Info.DirectoryPath & "\ScriptErrors.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - Current Method: FrmNewConsole.FrmMain_Load" & vbCrLf & vbTab & ex.Message & vbCrLf & vbCrLf & vbCrLf)
                    End Try


                    ' After the run, a cancelstart variable holding a Boolean True puts the
                    ' console into the same paused state used at the end of Load. That means the
                    ' status text, the Resume captions, ConsolePaused in the console's registry
                    ' key under HKLM, and _MigPaused. A non-Boolean value, such as the string
                    ' "true", is ignored. With _MigPaused True, the dispatch decision later in
                    ' Load is skipped entirely.
                    For Each var As ScriptVariable In PreBatchScript_Script.AppVariables.Where(Function(p) p.Name.ToLower = "cancelstart")
                        If var.Name.ToLower = "cancelstart" AndAlso TypeOf var.Value Is Boolean Then
                            If CBool(var.Value) Then
                                lblStatus.Text = "Dispatcher Stopped, un-pause to resume if required."
                                DoRefreshFromGridTimer = True
                                PauseMigrationToolStripMenuItem.Text = "&Resume Migration"
                                UltraToolbarsManager1.Tools("Pause").SharedProps.Caption = "&Resume Migration"
                                Using pausedKey As RegistryKey = Registry.LocalMachine.OpenSubKey(EnumAndConstant.ConsoleRegPath, True)
                                    pausedKey.SetValue("ConsolePaused", True)
                                End Using
                                _MigPaused = True

                                KryptonMessageBox.Show(Me, "The batch start has been canceled by an event script.", "Batch start canceled.", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        End If

                    Next

                End If

            End If

        Catch ex As Exception
            ' Errors outside the script run itself, such as opening the script store or writing
            ' the paused flag, are only logged to ScriptErrors.txt.
            File.AppendAllText(My.Application.Info.DirectoryPath & "\ScriptErrors.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - Current Method: FrmNewConsole.FrmMain_Load" & vbCrLf & vbTab & ex.Message & vbCrLf & vbCrLf & vbCrLf)
        End Try


        ' Cached for the header text built below.
        _DryRunModeEnabled = _MigrationPackage.IsDryRunMode

        ' console.dat holds per-batch console state between launches and is read right after
        ' construction.
        _ConsoleSettings = New FileProps(WorkingPath & "\console.dat", False)
        _ConsoleSettings.GetDatafromFile(False)

        If _ConsoleSettings IsNot Nothing Then
            ' UseBackgroundMigrator is copied only when present, so a console.dat without it
            ' leaves _IsBackGround unchanged.
            If _ConsoleSettings.HasProp("UseBackgroundMigrator") Then
                _IsBackGround = _ConsoleSettings.GetProp("UseBackgroundMigrator")
            End If
        End If

        ' Check if batch has already been started at least once
        If _ConsoleSettings IsNot Nothing Then
            ' This is the first-launch marker. If BatchHasAlreadyBeenStartedOnce is absent, it is
            ' written as True and the file is reloaded, but _BatchHasAlreadyBeenStartedOnce is not
            ' assigned. This launch therefore still creates the desktop shortcut and may start
            ' dispatching. On the next launch the stored True is read: the shortcut step is
            ' skipped and pending work starts paused.
            If _ConsoleSettings.HasProp("BatchHasAlreadyBeenStartedOnce") Then
                _BatchHasAlreadyBeenStartedOnce = _ConsoleSettings.GetProp("BatchHasAlreadyBeenStartedOnce")
            Else
                _ConsoleSettings.SetProp("BatchHasAlreadyBeenStartedOnce", True)
                _ConsoleSettings.WriteDataToFIle()
                _ConsoleSettings.GetDatafromFile(False)
            End If
        End If

        CType(My.Application.SplashScreen, frmSplash).lblStatus.Text = "Creating batch shortcuts...."
        CType(My.Application.SplashScreen, frmSplash).lblStatus.Refresh()
        'Create shortcurt for the batch on the desktop
        If _BatchHasAlreadyBeenStartedOnce = False Then
            ' Created on a first start only, so relaunches do not recreate it; it receives the
            ' batch folder and the package's batch name.
            CreateShortCut(WorkingPath, _MigrationPackage.BatchName)
        End If


        DataChanged = True
        DoUIViews(FrmNewConsole.Refreshmode.ModeDefault, "", Nothing)

        _DelegateProcessKickedOffOnce = False

        BabySitter.Enabled = True

        CType(My.Application.SplashScreen, frmSplash).lblStatus.Text = "Initializing queue and checking for orphaned objects...."
        ' CleanActive runs before the first full RefreshAllViews and before the pending count used
        ' in the dispatch decision below.
        CType(My.Application.SplashScreen, frmSplash).lblStatus.Refresh()
        'Check and clean up queue
        CleanActive()


        RefreshAllViews(True)
        ' StartTime is local time taken now and also seeds _GBperHourStartTime. The header names
        ' the source and target Exchange versions by their MigrationType enum names.
        StartTime = DateTime.Now
        If _DryRunModeEnabled Then
            Me.MainHeader.Values.Description = "Started (Dry Run Mode): " & StartTime.ToShortDateString & " " & StartTime.ToLocalTime.ToLongTimeString & " - Type: [" & System.Enum.GetName(GetType(DomainObjects.MigrationType.ExchangeVersion), _MigrationPackage.MigrationType.SourceExchangeVersion) & " to " & System.Enum.GetName(GetType(DomainObjects.MigrationType.ExchangeVersion), _MigrationPackage.MigrationType.TargetExchangeVersion) & "]"
        Else
            Me.MainHeader.Values.Description = "Started (Production Mode): " & StartTime.ToShortDateString & " " & StartTime.ToLocalTime.ToLongTimeString & " - Type: [" & System.Enum.GetName(GetType(DomainObjects.MigrationType.ExchangeVersion), _MigrationPackage.MigrationType.SourceExchangeVersion) & " to " & System.Enum.GetName(GetType(DomainObjects.MigrationType.ExchangeVersion), _MigrationPackage.MigrationType.TargetExchangeVersion) & "]"
        End If

        _GBperHourStartTime = StartTime


        'Set up the ad-lds paths
        If _MigrationPackage.IsDryRunMode = False Then
            Try
                If _MigrationPackage.ADLDSSettings.ADLDSConnectionInfo.Enabled Then
                    If _MigrationPackage.ADLDSSettings.ADLDS_BatchDN(False) <> String.Empty Then
                        With _MigrationPackage.ADLDSSettings
                            ADLDSBatch = EllerixADHelperClass.EllerixADHelper.GetAdObject(.ADLDS_BatchDN(True), .ADLDSConnectionInfo.Domain, .ADLDSConnectionInfo.UserName, .ADLDSConnectionInfo.Password, False, False, Nothing)
                            ADLDSConsole = EllerixADHelperClass.EllerixADHelper.GetAdObject(.ADLDS_ConsoleDN(True), .ADLDSConnectionInfo.Domain, .ADLDSConnectionInfo.UserName, .ADLDSConnectionInfo.Password, False, False, Nothing)
                        End With

                        If ADLDSConsole IsNot Nothing Then
                            EllerixADHelperClass.SetProp(ADLDSConsole, "PS-IsPaused", CObj(False), False)
                            EllerixADHelperClass.SetProp(ADLDSConsole, "PS-IsActive", CObj(True), False)
                            EllerixADHelperClass.SetProp(ADLDSConsole, "PS-ActiveBatch", CObj(_MigrationPackage.ADLDSSettings.ADLDS_BatchDN(False)), True)
                        End If

                        If ADLDSBatch IsNot Nothing Then
                            EllerixADHelperClass.SetProp(ADLDSBatch, "PS-HasStarted", CObj(True), False)
                            EllerixADHelperClass.SetProp(ADLDSBatch, "PS-WhenStarted", StartTime.ToUniversalTime, True)
                        End If


                    End If
                End If
            Catch ex As Exception
                ' Any ADLDS failure disables ADLDS in the loaded package for the rest of this
                ' session and is logged.
                _MigrationPackage.ADLDSSettings.ADLDSConnectionInfo.Enabled = False
                Try
                    FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\MigConsoleExceptions.txt", Now.ToString("s") & " - " & ex.Message & vbNewLine & ex.StackTrace & vbNewLine & vbNewLine, True)
                Catch

                End Try
            End Try
        End If

        ShowHideBackfill()

        'Make sure MyDcouments\Migration Logs exists and sub dir's
        CType(My.Application.SplashScreen, frmSplash).lblStatus.Text = "Initializing file-system directory's...."
        CType(My.Application.SplashScreen, frmSplash).lblStatus.Refresh()
        ' Log folders under My Documents: Migration Logs with Production and DryRun subfolders,
        ' each created only if missing.
        If Not Directory.Exists(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Migration Logs") Then
            Directory.CreateDirectory(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Migration Logs")
        End If
        If Not Directory.Exists(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Migration Logs\Production") Then
            Directory.CreateDirectory(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Migration Logs\Production")
        End If
        If Not Directory.Exists(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Migration Logs\DryRun") Then
            Directory.CreateDirectory(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Migration Logs\DryRun")
        End If

        'load blank grid
        _currentView = "View All"
        DoGridLayout("View All", False)

        ' This is the dispatch decision, skipped when a pre-batch script already paused the
        ' console. With pending items, a browsed batch starts paused, a first start enables
        ' DispatchTimer, and a relaunched batch starts paused. With no pending items the console
        ' starts paused as finished. For example, a batch launched for the first time with a "$$="
        ' argument and 10 pending items begins dispatching at once; the same batch relaunched
        ' later waits for Resume.
        If _MigPaused = False Then
            If GetPendingCount() <> 0 Then
                'dont resume automatically for browsed packages, this way they have to acknowledge it
                If StartedFromBrowsedPackage = True Then
                    lblStatus.Text = "Dispatcher Stopped, un-pause to resume if required."
                    DoRefreshFromGridTimer = True
                    PauseMigrationToolStripMenuItem.Text = "&Resume Migration"
                    UltraToolbarsManager1.Tools("Pause").SharedProps.Caption = "&Resume Migration"
                    ' Each paused path writes ConsolePaused = True to the console's registry key
                    ' under HKLM, which needs write access to that key.
                    Using pausedKey As RegistryKey = Registry.LocalMachine.OpenSubKey(EnumAndConstant.ConsoleRegPath, True)
                        pausedKey.SetValue("ConsolePaused", True)
                    End Using
                    _MigPaused = True
                Else
                    If _BatchHasAlreadyBeenStartedOnce = False Then

                        DispatchTimer.Enabled = True


                    Else
                        'Paused RegSet
                        lblStatus.Text = "Dispatcher Stopped, un-pause to resume if required."
                        DoRefreshFromGridTimer = True
                        PauseMigrationToolStripMenuItem.Text = "&Resume Migration"
                        UltraToolbarsManager1.Tools("Pause").SharedProps.Caption = "&Resume Migration"
                        Using pausedKey As RegistryKey = Registry.LocalMachine.OpenSubKey(EnumAndConstant.ConsoleRegPath, True)
                            pausedKey.SetValue("ConsolePaused", True)
                        End Using
                        _MigPaused = True

                    End If
                End If
            Else
                'start paused, end of batch
                lblStatus.Text = "Dispatcher Stopped, no more pending items."
                DoRefreshFromGridTimer = True
                PauseMigrationToolStripMenuItem.Text = "&Resume Migration"
                UltraToolbarsManager1.Tools("Pause").SharedProps.Caption = "&Resume Migration"
                Using pausedKey As RegistryKey = Registry.LocalMachine.OpenSubKey(EnumAndConstant.ConsoleRegPath, True)
                    pausedKey.SetValue("ConsolePaused", True)
                End Using
                _MigPaused = True

            End If
        End If

        'start the file system watcher
        Dim FSWatch As New Thread(AddressOf StartFSW)
        FSWatch.Name = "FileSystemWatch"
        FSWatch.Start()
        Try
            ' Notification e-mail stays on only when SendBatchNotications is True and the
            ' recipient list is non-empty. Any failure reading the list or the interval switches
            ' it off.
            _SendEmails = CType(HelperClass.ObtainAppSetting("SendBatchNotications", HelperClass.AppSettingType.Boolean, "Control", False, ""), Boolean)

            If _SendEmails Then
                _ListOfRecipientsToSendEmailTo.AddRange(CType(HelperClass.ObtainAppSetting("NoticationEmailList", HelperClass.AppSettingType.ArrayList, "Control", False, ""), IEnumerable(Of String)))
                _NumberOfMinToSendEmails = CType(HelperClass.ObtainAppSetting("NotifyTimeInMin", HelperClass.AppSettingType.[Integer], "Control", False, ""), Integer)
                If _ListOfRecipientsToSendEmailTo.Count = 0 Then
                    _SendEmails = False
                End If
            End If
        Catch ex As Exception
            _SendEmails = False
        End Try

        ' The presence of CompletedMessageSent in console.dat, whatever its value, turns
        ' notifications off and records that the completion message was already sent.
        If _ConsoleSettings IsNot Nothing Then
            If _ConsoleSettings.HasProp("CompletedMessageSent") Then
                _SendEmails = False
                CompletedMessageSent = True
            End If
        End If

        ' The splash is closed before latency hosts are added.
        My.Application.SplashScreen.Hide()
        My.Application.SplashScreen.Close()

        'adds hosts to latency chart for migration pkg objects tagged for latency testing.
        If HelperClass.ObtainAppSetting("SkipLatencyHostTests", HelperClass.AppSettingType.[Boolean], "Control", False, "") = False Then

            If _MigrationPackage.ExchangeServersForLatencyTests IsNot Nothing Then
                If _MigrationPackage.ExchangeServersForLatencyTests.Count > 4 Then
                    _UsingHostPannel = True
                Else
                    _UsingHostPannel = False
                End If
            End If

            If MigPackage.IsOffice365BasedTarget OrElse MigPackage.IsOffice365BasedSource Then
                ' these are special case o365 tests as they come from grouped endpoints
                If UseOffice365FastestEndPoints = False Then
                    AddLatencyHost("outlook.office365.com", False, Nothing)
                Else
                    _UsingHostPannel = True
                    For Each ep As FrmNewConsole.O365EndPoint In Office365EndPoints
                        Try
                            ' An endpoint whose IpAddress does not parse is logged and skipped;
                            ' the remaining endpoints are still added.
                            AddLatencyHost(ep.Cname, True, System.Net.IPAddress.Parse(ep.IpAddress))
                        Catch ex As Exception
                            Try
                                FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\MigConsoleExceptions.txt", Now.ToString("s") & " - " & ex.Message & vbNewLine & ex.StackTrace & vbNewLine & vbNewLine, True)
                            Catch

                            End Try
                        End Try
                    Next

                End If

            Else
                If MigPackage.IsOffice365BasedTarget = False Then
                    AddLatencyHost(_MigrationPackage.TargetEnvironment.DomainController.DomainControllerName, False, Nothing)
                End If
            End If

            If MigPackage.IsOffice365BasedSource = False Then
                AddLatencyHost(_MigrationPackage.SourceEnvironment.DomainController.DomainControllerName, False, Nothing)
            End If


            If _MigrationPackage.ExchangeServersForLatencyTests IsNot Nothing Then
                For Each val As String In _MigrationPackage.ExchangeServersForLatencyTests
                    AddLatencyHost(val, False, Nothing)
                Next
            End If

        End If

        ' Menus become usable only after every startup stage has finished.
        MenuStrip1.Enabled = True

        ' Remote management is shown as off-line before the BGWWCF worker is started
        ' asynchronously.
        WCFServerStatus.Image = My.Resources.offline
        WCFServerStatus.ToolTipText = "Remote console management is off-line"
        BGWWCF.RunWorkerAsync()


        ' The keyboard search helper is attached to UltraGrid1 last, after the grid layout above
        ' has been applied.
        searchHelper = New WinGridKeyboardSearchHelper(UltraGrid1)
    End Sub


#End Region


End Class
