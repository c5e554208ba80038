' Shuts the console down when its form closes. It hides the window, clears the batch values in the
' registry, stops the latency pings, closes the WCF host and cancels the background workers, then
' may offer to run the delegate processor. It then saves settings, waits a bounded time for the
' dispatcher, and closes the performance counters. Last, it unregisters the batch in AD, signs off
' the AD LDS console object, closes the mail slot and waits for pending asynchronous calls.
' StartFSW watches the working folder for file name changes, and SpinUpFileDB types the FileDB
' columns and adds them to its band.
Imports System.Data.SqlClient
Imports System.DirectoryServices
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.ServiceModel
Imports System.Security
Imports System.Security.Principal
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinDataSource
Imports Infragistics.Win.UltraWinToolbars
Imports Microsoft.Win32
Imports Ellerix.Logging
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.Constants
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.UI.Controls.Common
Imports ComponentFactory.Krypton.Toolkit
Imports Microsoft.Reporting.WinForms
Imports System.Globalization.CultureInfo
Imports System.Threading
Imports System.DirectoryServices.Protocols
Imports Ellerix.CommonClasses.MailSlots
Imports Ellerix.TORRADORCommon.DomainObjects.SecurePasswordObjects


Partial Public Class FrmNewConsole
    Inherits ComponentFactory.Krypton.Toolkit.KryptonForm

    ''' <summary>
    ''' Each value has its own Try, so a value that is already missing, which makes DeleteValue
    ''' throw, does not stop the later values from being cleared. CreateSubKey opens the key, or
    ''' creates it if it does not exist.
    ''' </summary>
    Private Sub DoRegistryDePopulation()
        Try
            Using regKey As RegistryKey = Registry.LocalMachine.CreateSubKey(EnumAndConstant.ConsoleRegPath)
                regKey.DeleteValue("ActiveBatch")
            End Using
        Catch ex As Exception
        End Try
        Try
            Using regKey As RegistryKey = Registry.LocalMachine.CreateSubKey(EnumAndConstant.ConsoleRegPath)
                regKey.DeleteValue("ActiveBatchPID")
            End Using
        Catch ex As Exception
        End Try
        Try
            Using regKey As RegistryKey = Registry.LocalMachine.CreateSubKey(EnumAndConstant.ConsoleRegPath)
                regKey.DeleteValue("ActiveBatchStartTime")
            End Using
        Catch ex As Exception
        End Try

        Try
            ' OpenSubKey returns Nothing when the key is absent, so SetValue then throws and the
            ' error is swallowed. These two resets therefore never create the key.
            Using regKey As RegistryKey = Registry.LocalMachine.OpenSubKey(EnumAndConstant.ConsoleRegPath, True)
                ' A Boolean is not a registry type, so SetValue stores its text form, "False", as
                ' a string value.
                regKey.SetValue("ConsolePaused", False)
            End Using
        Catch ex As Exception
        End Try

        Try
            Using regKey As RegistryKey = Registry.LocalMachine.OpenSubKey(EnumAndConstant.ConsoleRegPath, True)
                regKey.SetValue("ConsoleText", String.Empty)
            End Using
        Catch ex As Exception
        End Try

    End Sub


    Private Sub DoFormClose_Closedown()

        ' The form is hidden and pending messages are pumped first, so the window disappears while
        ' the slower teardown below runs.
        Me.Hide()

        System.Windows.Forms.Application.DoEvents()

        Try
            DoRegistryDePopulation()
        Catch ex As Exception
        End Try

        Try

            If Not _hosts Is Nothing Then
                ' Each monitored host has its ICMP pinging stopped before the other shutdown
                ' steps.
                For Each Host As KeyValuePair(Of String, Ellerix.UI.Controls.CtlNetLatency.NetControl) In _hosts
                    Host.Value.stopICMP()
                Next
            End If

        Catch ex As Exception

        End Try

        Try
            'Make Sure The WCF Service Is Closed Before Us!! and Set it to nothing
            If Not serviceHost Is Nothing Then
                ' Close is called only when the host is Opened, but the reference is cleared in
                ' every state.
                If serviceHost.State = CommunicationState.Opened Then serviceHost.Close()
                serviceHost = Nothing
            End If

        Catch ex As Exception

        End Try


        Try

            ' CancelAsync only requests a stop, and the workers must notice it themselves. Any
            ' exception in this block jumps to the log below and skips the remaining steps,
            ' including saving settings and closing counters.
            BGWDispatcher.CancelAsync()
            BGWStats.CancelAsync()
            BGWUserProgress.CancelAsync()

            MsgPerSec.CancelAsync()

            ' When _NoPromptClose is set, the delegate-processor prompt is never shown, even for a
            ' cross-organisation migration.
            If Not _NoPromptClose Then

                ' AndAlso stops at the first False operand, so _MigrationPackage is read only when
                ' it is set.
                If Not _DelegateProcessKickedOffOnce AndAlso Not _DryRunModeEnabled AndAlso Not _MigrationPackage Is Nothing AndAlso Not _MigrationPackage.MigrationType.IntraOrgMigration Then
                    Dim result = MsgBox("You are closing the application and have not run the Delegate Processor. Would you like to run the delegate processor prior to closing the application to restore any delegates for migrated mailboxes?", MsgBoxStyle.YesNo, "Delegate Processor")
                    If result = MsgBoxResult.Yes Then
                        KickoffDelegateProcessor(True)
                    End If
                End If

            End If

            ' Settings are written before the object is disposed, because they cannot be saved
            ' afterwards.
            _ConsoleSettings.WriteDataToFIle()
            _ConsoleSettings.Dispose()

            'We need to wait for all threads to finish before closing the app
            Dim TimeTobail As DateTime = DateTime.Now
            ' The wait polls every 500 ms and ends when the dispatcher is idle, when DispatchTimer
            ' is running, or after one minute. It uses the Minutes component of the elapsed time:
            ' at 61 s, Minutes is 1, so the loop exits.
            Do While BGWDispatcher.IsBusy
                'Check if its paused
                If DispatchTimer.Enabled Then Exit Do
                Thread.Sleep(500)
                If DateTime.Now.Subtract(TimeTobail).Minutes >= 1 Then Exit Do
            Loop

            Dim PerfCounter As PerformanceCounter

            ' The counters are closed only if they were installed, so PerfCounters is not read
            ' otherwise.
            If PerfCountersInstaled Then
                For Each PerfCounter In PerfCounters.Values
                    PerfCounter.Close()
                    PerfCounter.Dispose()
                Next
            End If

        Catch ex As Exception

            Try
                ' The log line starts with a sortable timestamp and the process name. In the stack
                ' trace, the namespace prefix is replaced case-insensitively by "Application". If
                ' the log write itself fails, it is ignored.
                IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - " & ex.Message & vbNewLine & Replace(ex.StackTrace, "Ellerix", "Application", , , vbTextCompare) & vbNewLine + vbNewLine)
            Catch
            End Try

        End Try

        ' The batch is unregistered from AD unless DontUpdateComputerObject is true (the default
        ' is False). This call has no Try, so its exceptions reach the caller.
        If Not _MigrationPackage Is Nothing AndAlso HelperClass.ObtainAppSetting("DontUpdateComputerObject", HelperClass.AppSettingType.Boolean, "Control", False, "") = False Then
            'Dont unregister if dont update is enabled
            DoUnRegisterBatchInAD(_MigrationPackage.WizardHostDNPath, _MigrationPackage.TargetEnvironment.DomainController)
        End If


        ' Dry-run packages never touch AD LDS, so the console object is left as it is.
        If Not _MigrationPackage Is Nothing AndAlso Not _MigrationPackage.IsDryRunMode Then

            Try

                If Not _MigrationPackage.ADLDSSettings Is Nothing AndAlso Not _MigrationPackage.ADLDSSettings.ADLDSConnectionInfo Is Nothing _
                    AndAlso _MigrationPackage.ADLDSSettings.ADLDSConnectionInfo.Enabled = True Then

                    'Sign off the console AD_LDS Object
                    If Not ADLDSConsole Is Nothing Then
                        ' The paused and active flags and the active batch are cleared in memory,
                        ' and CommitChanges then writes them to the directory before the entry is
                        ' closed.
                        EllerixADHelperClass.SetProp(ADLDSConsole, "PS-IsPaused", False, False)
                        EllerixADHelperClass.SetProp(ADLDSConsole, "PS-IsActive", False, False)
                        ADLDSConsole.Properties("PS-ActiveBatch").Clear()
                        ADLDSConsole.CommitChanges()

                        ADLDSConsole.Close()
                        ADLDSConsole.Dispose()
                    End If

                    ADLDSBatch.Close()
                    ADLDSBatch.Dispose()
                End If

            Catch ex As Exception
                'Disable it so we don't try again next time
                If Not _MigrationPackage.ADLDSSettings Is Nothing AndAlso Not _MigrationPackage.ADLDSSettings.ADLDSConnectionInfo Is Nothing Then _
                    _MigrationPackage.ADLDSSettings.ADLDSConnectionInfo.Enabled = False

                Try
                    ' The final True makes the exception text append to MigConsoleExceptions.txt
                    ' instead of overwriting it.
                    FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\MigConsoleExceptions.txt", Now.ToString("s") & " - " & ex.Message & vbNewLine & ex.StackTrace & vbNewLine & vbNewLine, True)
                Catch
                End Try

            End Try

        End If

        If Not _MigProcessSlot Is Nothing Then
            Try
                ' The slot is stopped before its handle is closed; any failure here is ignored.
                _MigProcessSlot.Stop()
                _MigProcessSlot.CloseMailSlot()

            Catch

            End Try
        End If

        Try
            If Not searchHelper Is Nothing Then searchHelper.Dispose()
        Catch ex As Exception

        End Try

        Dim TimeTobail2 As DateTime = DateTime.Now
        ' This wait uses TotalMinutes, so it ends at 90 seconds (1.5), or earlier once every
        ' outstanding asynchronous call has decremented the counter to zero.
        Do While AsynchCallsCounter > 0
            Thread.Sleep(500)
            If DateTime.Now.Subtract(TimeTobail2).TotalMinutes >= 1.5 Then Exit Do
        Loop

        ' A diagnostic switch: a non-zero count shown here means the wait above timed out with
        ' calls still pending.
        If HelperClass.ObtainAppSetting("ShowConsoleMsgBox", HelperClass.AppSettingType.Boolean, "Control", False, "") = True Then
            MsgBox("The asynch call count is " & AsynchCallsCounter.ToString)
        End If

    End Sub


    Private Sub StartFSW()
        ' Only file name changes raise events, such as creations, deletions and renames in
        ' Workingpath. Events start flowing once EnableRaisingEvents is set after the filter.
        fsw = New System.IO.FileSystemWatcher(Workingpath)
        fsw.NotifyFilter = NotifyFilters.FileName
        fsw.EnableRaisingEvents = True
    End Sub

    ''' <summary>
    ''' This field is closed and cleared to Nothing by DoFormClose_Closedown.
    ''' </summary>
    Private WithEvents serviceHost As ServiceModel.ServiceHost


#Region "Bind ADSI Record to UI"

    ''' <summary>
    ''' Sets the data types and defaults so that new rows start with zero counters and a
    ''' "Calculating..." placeholder. The columns given no DataType here (2, 3, 4, 7, 9, 14, 23 and
    ''' 24) keep whatever type they already have. AddRange then fixes the band's column order as 1
    ''' through 25.
    ''' </summary>
    Private Sub SpinUpFileDB()

        UltraDataColumn1.DataType = GetType(Bitmap)

        UltraDataColumn5.DataType = GetType(DateTime)
        UltraDataColumn6.DataType = GetType(DateTime)

        UltraDataColumn8.DataType = GetType(Object)
        UltraDataColumn10.DataType = GetType(ULong)
        ' The 0UL suffix makes each default a ULong, matching the column type. The Long columns
        ' below use 0L in the same way.
        UltraDataColumn10.DefaultValue = 0UL

        UltraDataColumn11.DataType = GetType(ULong)
        UltraDataColumn11.DefaultValue = 0UL
        UltraDataColumn12.DataType = GetType(ULong)
        UltraDataColumn12.DefaultValue = 0UL
        UltraDataColumn13.DataType = GetType(ULong)
        UltraDataColumn13.DefaultValue = 0UL

        UltraDataColumn14.DefaultValue = ""

        UltraDataColumn15.DataType = GetType(Double)
        UltraDataColumn15.DefaultValue = 0

        UltraDataColumn16.DataType = GetType(Double)
        UltraDataColumn16.DefaultValue = 0

        UltraDataColumn17.DataType = GetType(Integer)
        UltraDataColumn18.DataType = GetType(Long)
        UltraDataColumn18.DefaultValue = 0L

        UltraDataColumn19.DataType = GetType(Long)
        UltraDataColumn19.DefaultValue = 0L

        UltraDataColumn20.DataType = GetType(ULong)
        UltraDataColumn20.DefaultValue = 0UL

        UltraDataColumn21.DataType = GetType(Double)
        UltraDataColumn21.DefaultValue = 0

        UltraDataColumn22.DataType = GetType(Double)
        UltraDataColumn22.DefaultValue = 0

        UltraDataColumn23.DefaultValue = "Calculating..."

        UltraDataColumn25.DataType = GetType(DateTime)

        FileDB.Band.Columns.AddRange(New Object() _
            {UltraDataColumn1, UltraDataColumn2, UltraDataColumn3, UltraDataColumn4, UltraDataColumn5, UltraDataColumn6,
             UltraDataColumn7, UltraDataColumn8, UltraDataColumn9, UltraDataColumn10, UltraDataColumn11, UltraDataColumn12,
             UltraDataColumn13, UltraDataColumn14, UltraDataColumn15, UltraDataColumn16, UltraDataColumn17, UltraDataColumn18,
             UltraDataColumn19, UltraDataColumn20, UltraDataColumn21, UltraDataColumn22, UltraDataColumn23, UltraDataColumn24,
             UltraDataColumn25})

    End Sub


#End Region

End Class
