' Holds the migration console form's state, its constructor, and the actions that send selected
' mailbox packages back into the work queue. Each grid row's Tag cell holds the path of a package
' file in the queue folder. Restart and stage-two actions rewrite that file or its .dat sidecar,
' rename it with a new extension (.mp or .Provisioned), and clear the row's timing cells through
' the DataRows lookup, which is keyed by file name. While they work, the dispatch timer is
' stopped; afterwards both clear the paused flags and registry value and restart the timer at 60
' ms. Log viewing opens a text or HTA log for the first failed selection, and a background loop
' keeps a rolling CPU average until the form closes.
Imports Microsoft.Win32
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports System.IO
Imports System.Drawing.Printing
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.UltraWinGrid
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon.BaseReportInfo
Imports Ellerix.TORRADORCommon.EnumAndConstant
Imports System.Exception
Imports System.Data
Imports O365EndpointTesting
Imports System.Net.Sockets
Imports System.ServiceModel
Imports System.Threading
Imports Ellerix.UI.Controls
Imports System.Management
Imports System.ServiceProcess
Imports Ellerix.TORRADORCommon.PowerShellScriptExecutorConfiguration
Imports Microsoft.Win32.TaskScheduler
Imports System.Globalization.CultureInfo
Partial Public Class FrmNewConsole
    Inherits ComponentFactory.Krypton.Toolkit.KryptonForm

    ''' <summary>
    ''' Queue folder under the user's local application data, so each Windows user gets a separate
    ''' queue; the constructor places the Console.Running marker file inside it.
    ''' </summary>
    Private queueLoc As String = IO.Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Ellerix\MBMM\WorkQueue")
    Private Workingpath As String = String.Empty
    Private Workers As New List(Of Process)
    Private PerfCounters As New Hashtable
    Private PerfCountersInstaled As Boolean = False
    Private DoRefreshFromGridTimer As Boolean = False
    ''' <summary>
    ''' Rows collected before a restart or log view. DoRestartFailed walks every entry, while
    ''' ViewLog reads only index 0.
    ''' </summary>
    Private FailedSelections As New List(Of Infragistics.Win.UltraWinGrid.UltraGridRow)
    ''' <summary>
    ''' Rows that DoStageTwo moves to the Provisioned state; nothing here clears this list after
    ''' use.
    ''' </summary>
    Private StageOneSelections As New List(Of Infragistics.Win.UltraWinGrid.UltraGridRow)
    Private _DelegateProcessKickedOffOnce As Boolean = False

    'state stuff
    Dim DataRows As New Dictionary(Of String, Infragistics.Win.UltraWinDataSource.UltraDataRow)(StringComparer.OrdinalIgnoreCase)

    Private DelayedStartRunOnce As Boolean = False

    Private _IsBackGround As Boolean = False

    Private _DryRunModeEnabled As Boolean = False

    Private StartedFromBrowsedPackage As Boolean = False



    ''' <summary>
    ''' Counter paired with the lock object on the next line, so that threads can share it.
    ''' </summary>
    Private AsynchCallsCounter As Integer = 0
    Private AsynchWebServiceCallsLock As New Object

    Private _WaitTimeBetweenNewProcesses As Integer = 500

    'email vars
    Private _SendEmails As Boolean = False
    Private _ListOfRecipientsToSendEmailTo As New List(Of String)
    Private _NumberOfMinToSendEmails As Integer = 15
    ''' <summary>
    ''' MinValue marks that no email has been sent yet.
    ''' </summary>
    Private _LastEmailSent As DateTime = DateTime.MinValue
    Private _CompletedEmailDelayTime As DateTime = DateTime.MinValue
    Private _MigPaused As Boolean = False
    Private _MigPaused_Remotely As Boolean = False
    Private _RemoteUserMoveInProcess As Boolean = False
    Private _RemoteUserMoveRequestedBy As String = ""
    Private _RemoteUserMoveRequestedByHost As String = ""

    Private _BatchHasAlreadyBeenStartedOnce As Boolean = False

    Private Office365EndPoints As List(Of O365EndPoint) = New List(Of O365EndPoint)
    Private UseOffice365FastestEndPoints As Boolean = False
    Private FileDB As Infragistics.Win.UltraWinDataSource.UltraDataSource = New Infragistics.Win.UltraWinDataSource.UltraDataSource() 'our data model

    ''' <summary>
    ''' Column set for the grid's data model. "Tag" holds the full path of the row's package file,
    ''' which the restart, stage-two and log actions read back through row.Cells("Tag").
    ''' </summary>
    Dim UltraDataColumn1 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("Icon")
    Dim UltraDataColumn2 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("Display Name")
    Dim UltraDataColumn3 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("Email Address")
    Dim UltraDataColumn4 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("State")
    Dim UltraDataColumn5 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("Start Time")
    Dim UltraDataColumn6 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("Completed Time")
    Dim UltraDataColumn7 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("Status")
    Dim UltraDataColumn8 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("Tag")
    Dim UltraDataColumn9 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("FileKey")
    Dim UltraDataColumn10 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("Total Mailbox Size")
    Dim UltraDataColumn11 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("Items Migrated")
    Dim UltraDataColumn12 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("Items Skipped")
    Dim UltraDataColumn13 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("Bytes Migrated")
    Dim UltraDataColumn14 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("Total Migration Time")
    Dim UltraDataColumn15 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("MaxMBPS")
    Dim UltraDataColumn16 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("AvgMBPS")

    Dim UltraDataColumn17 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("Percent Complete")
    Dim UltraDataColumn18 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("Total Active Items")
    Dim UltraDataColumn19 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("Total Active Processed")
    Dim UltraDataColumn20 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("Total Active Size")
    Dim UltraDataColumn21 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("MsgPerSec")
    Dim UltraDataColumn22 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("MsgPerSecAVG")
    Dim UltraDataColumn23 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("EstTimeToComplete")
    Dim UltraDataColumn24 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("LastErrorMessage")
    Dim UltraDataColumn25 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("LastErrorTime")


    Dim _NoPromptClose As Boolean = False

    'the host that clients connect to wcf service

    Private _O365TestsCompleted As Boolean = False

    Private _hosts As New Dictionary(Of String, Ellerix.UI.Controls.CtlNetLatency.NetControl)

    Private _UsingHostPannel As Boolean = False

    Private _RegisterString As String = String.Empty


    ''' <summary>
    ''' Marks every row in StageOneSelections as Provisioned and puts it back in the queue. Nothing
    ''' happens unless there are stage-one rows and the grid still has a selection.
    ''' </summary>
    Private Sub DoStageTwo()
        If StageOneSelections.Count <> 0 Then
            ' Stops the dispatcher so it cannot pick up a package while its file is being
            ' rewritten and renamed.
            DispatchTimer.Enabled = False
            If UltraGrid1.Selected.Rows.Count <> 0 Then
                StageTwoKickoffOnce = True
                Dim oldCursor As Cursor = Cursor.Current
                Cursor.Current = Cursors.WaitCursor
                For Each row As UltraGridRow In StageOneSelections
                    Try
                        ' The file key must match the DataRows key, so the extension is stripped:
                        ' "C:\Q\abc.mp" gives "abc".
                        Dim fileKey As String = Path.GetFileNameWithoutExtension(CStr(row.Cells("Tag").Value))
                        ' The package may already have been moved by the dispatcher; such rows are
                        ' skipped, not treated as errors.
                        If Not File.Exists(CStr(row.Cells("Tag").Value)) Then
                            Continue For
                        End If
                        Dim pkg As MigrationPackage = MigrationPackage.LoadFromFile(CStr(row.Cells("Tag").Value))
                        ' Only the first selection in the package is changed. Each package file is
                        ' handled as a single mailbox.
                        pkg.MigrationSelections(0).MigratedState.CurrentState = MigrationState.Provisioned
                        ' The new state is saved before the rename, so the renamed .Provisioned
                        ' file already carries it.
                        pkg.SaveToFile(CStr(row.Cells("Tag").Value))
                        File.Move(CStr(row.Cells("Tag").Value), Path.GetDirectoryName(CStr(row.Cells("Tag").Value)) & "\" & fileKey & ".Provisioned")
                        ' The cells are reset only when the row is known, so a stale selection
                        ' cannot add a new row.
                        If DataRows.ContainsKey(fileKey) Then
                            Dim dataRow As Infragistics.Win.UltraWinDataSource.UltraDataRow = DataRows(fileKey)
                            dataRow.SetCellValue("Start Time", Nothing)
                            dataRow.SetCellValue("Completed Time", Nothing)
                            dataRow.SetCellValue("EstTimeToComplete", "")
                            dataRow.SetCellValue("MsgPerSecAVG", Nothing)
                            dataRow.SetCellValue("MsgPerSec", Nothing)
                            dataRow.SetCellValue("Total Active Size", Nothing)
                            dataRow.SetCellValue("Total Active processed", Nothing)
                            dataRow.SetCellValue("Total Active Items", Nothing)
                            dataRow.SetCellValue("Percent Complete", Nothing)
                        End If
                    Catch ex As Exception
                    End Try
                Next
                ' Clears the selection so that a second click cannot process the same rows again.
                UltraGrid1.Selected.Rows.Clear()
                Cursor.Current = oldCursor
                RefreshAllViews(False)
                PauseMigrationToolStripMenuItem.Text = "&Pause Migration"
                UltraToolbarsManager1.Tools("Pause").SharedProps.Caption = "&Pause"
                Try
                    ' Saves the unpaused state, so a later console start does not come up paused.
                    ' A missing key or denied write is ignored.
                    Registry.LocalMachine.OpenSubKey(EnumAndConstant.ConsoleRegPath, True).SetValue("ConsolePaused", False)
                Catch ex As Exception
                End Try
                ' A 60 ms interval makes the dispatcher run almost at once, instead of waiting a
                ' full cycle.
                DispatchTimer.Interval = 60
                DispatchTimer.Enabled = True
                _MigPaused = False
                _MigPaused_Remotely = False
                lblStatus.Text = "Idle - Waiting for next dispatch session"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Puts failed rows back in the queue. For each one it resets the .dat property file and
    ''' renames the package to .mp so it is dispatched again.
    ''' </summary>
    Private Sub DoRestartFailed()
        If FailedSelections.Count <> 0 Then
            DispatchTimer.Enabled = False
            If UltraGrid1.Selected.Rows.Count <> 0 Then
                Dim oldCursor As Cursor = Cursor.Current
                Cursor.Current = Cursors.WaitCursor
                For Each row As UltraGridRow In FailedSelections
                    Try
                        Dim fileKey As String = Path.GetFileNameWithoutExtension(CStr(row.Cells("Tag").Value))
                        ' The sidecar sits next to the package and has the same base name:
                        ' "C:\Q\abc.failed" gives "C:\Q\abc.dat".
                        Dim datPath As String = Path.GetDirectoryName(CStr(row.Cells("Tag").Value)) & "\" & Path.GetFileNameWithoutExtension(CStr(row.Cells("Tag").Value)) & ".dat"
                        If Not File.Exists(datPath) Then
                            Continue For
                        End If
                        Dim threshold As Integer = 0
                        ' The threshold depends on the form's own MigPackage, not on the row, so
                        ' every row gets the same value. If the setting is empty, CInt throws and
                        ' the row is skipped by the catch.
                        If MigPackage.MigrationType.SourceExchangeVersion = DomainObjects.MigrationType.ExchangeVersion.Office365 OrElse MigPackage.MigrationType.TargetExchangeVersion = DomainObjects.MigrationType.ExchangeVersion.Office365 Then
                            threshold = CInt(HelperClass.ObtainAppSetting("FailedMailboxRestartThresholdO365", HelperClass.AppSettingType.User, "Control", False, ""))
                        Else
                            threshold = CInt(HelperClass.ObtainAppSetting("FailedMailboxRestartThreshold", HelperClass.AppSettingType.User, "Control", False, ""))
                        End If
                        Using props As New FileProps(datPath, False)
                            props.GetDatafromFile(False)
                            ' Process and window data from the earlier run is removed so that no
                            ' stale PID or handle is taken as a live worker.
                            If props.HasProp("WinHandle") Then
                                props.RemoveProp("WinHandle")
                            End If
                            If props.HasProp("ProcessPID") Then
                                props.RemoveProp("ProcessPID")
                            End If
                            If props.HasProp("ProcessStartTime") Then
                                props.RemoveProp("ProcessStartTime")
                            End If
                            If props.HasProp("PerfCounterInstanceName") Then
                                props.RemoveProp("PerfCounterInstanceName")
                            End If
                            ' The restart counter goes back to zero, and the threshold is stored
                            ' per file, so each failed mailbox gets a full new set of automatic
                            ' retries.
                            props.SetProp("FailedMailboxRestartCount", 0)
                            props.SetProp("FailedMailboxRestartThreshold", threshold)
                            If props.HasProp("LASTNOTREADYDATETIME") Then
                                props.RemoveProp("LASTNOTREADYDATETIME")
                            End If
                            ' The .dat file is written before the package is renamed; once the .mp
                            ' file appears, the dispatcher will read the cleaned data.
                            props.WriteDataToFIle()
                        End Using
                        ' The new .mp extension puts the package back among the files to dispatch.
                        ' If the move fails, the .dat reset above stays in place.
                        File.Move(CStr(row.Cells("Tag").Value), Path.GetDirectoryName(CStr(row.Cells("Tag").Value)) & "\" & fileKey & ".mp")
                        If DataRows.ContainsKey(fileKey) Then
                            Dim dataRow As Infragistics.Win.UltraWinDataSource.UltraDataRow = DataRows(fileKey)
                            dataRow.SetCellValue("Start Time", Nothing)
                            dataRow.SetCellValue("Completed Time", Nothing)
                        End If
                    Catch ex As Exception
                    End Try
                Next
                Me.Cursor = oldCursor
                ' Rebuilds the current view with the forced flag set, so that rows whose state has
                ' changed move to the right place.
                DoGridLayout(_currentView, True)
                PauseMigrationToolStripMenuItem.Text = "&Pause Migration"
                UltraToolbarsManager1.Tools("Pause").SharedProps.Caption = "&Pause"
                Try
                    Registry.LocalMachine.OpenSubKey(EnumAndConstant.ConsoleRegPath, True).SetValue("ConsolePaused", False)
                Catch ex As Exception
                End Try
                ' The console settings are read again before removing the property, so changes
                ' other code made to the file are kept when it is written back.
                _ConsoleSettings.GetDatafromFile(False)
                _ConsoleSettings.RemoveProp("DelegateProcessKickedOffOnce")
                _ConsoleSettings.WriteDataToFIle()
                DispatchTimer.Interval = 60
                DispatchTimer.Enabled = True
                _MigPaused = False
                _MigPaused_Remotely = False
                lblStatus.Text = "Idle - Waiting for next dispatch session"
            End If
        End If
    End Sub

    Private Sub RestartToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RestartToolStripMenuItem.Click
        DoRestartFailed()
    End Sub

    ''' <summary>
    ''' Opens the log of the first failed selection. If that list is empty, it falls back to the row
    ''' stored in TSViewLog.Tag and removes that temporary entry afterwards.
    ''' </summary>
    Private Sub ViewLog()
        Dim addedFromTag As Boolean = False
        If FailedSelections.Count <> 0 OrElse TSViewLog.Tag IsNot Nothing Then
            If FailedSelections.Count = 0 AndAlso TSViewLog.Tag IsNot Nothing Then
                FailedSelections.Add(CType(TSViewLog.Tag, UltraGridRow))
                addedFromTag = True
            End If
            ' Keeps the timer's earlier state, so viewing a log from a paused console does not
            ' start dispatching again.
            Dim timerWasEnabled As Boolean = DispatchTimer.Enabled
            DispatchTimer.Enabled = False
            Try
                ' The folder under My Documents depends on the form's package, not the row's, so
                ' dry-run and production logs are kept apart.
                Dim logDir As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Migration Logs\" & IIf(_MigrationPackage.IsDryRunMode, "DryRun\", "Production\") & ""
                Dim pkg As MigrationPackage = MigrationPackage.LoadFromFile(FailedSelections(0).Cells("Tag").Value.ToString())
                If pkg IsNot Nothing Then
                    Dim selection As MigrationSelection = pkg.MigrationSelections(0)
                    ' The plain-text setting picks a .txt log that is built from the package on
                    ' demand. Otherwise an existing .hta log is opened.
                    If CBool(HelperClass.ObtainAppSetting("UsePlainTextLogging", HelperClass.AppSettingType.System, "Control", False, "")) Then
                        Dim logFileName As String = DirectCast(selection.SourceRecipient, Recipient).DisplayName & " (" & DirectCast(selection.SourceRecipient, Recipient).PrimarySmtp(False) & ").txt"
                        If Not File.Exists(Path.Combine(logDir, logFileName)) Then
                            ' BuildLogFile takes the folder by reference and turns it into the
                            ' full file path. If it returns False early, logDir stays a folder,
                            ' File.Exists fails, and the warning is shown.
                            BuildLogFile(logDir, pkg.MigrationSelections(0))
                        Else
                            ' logDir already ends in a backslash, so appending the name gives the
                            ' full path.
                            logDir &= logFileName
                        End If
                        If File.Exists(logDir) Then
                            Process.Start("notepad.exe", """" & logDir & """")
                        Else
                            MsgBox("Could not display the migration log. The object may be transitioning from one state to another. Please try again...", MsgBoxStyle.Exclamation, "Display Log")
                        End If
                    Else
                        Dim htaPath As String = Path.Combine(logDir, DirectCast(selection.SourceRecipient, Recipient).DisplayName & " (" & DirectCast(selection.SourceRecipient, Recipient).PrimarySmtp(False) & ").hta")
                        If File.Exists(htaPath) Then
                            Process.Start(htaPath)
                        Else
                            MsgBox("Could not display the migration log. The object may be transitioning from one state to another. Please try again...", MsgBoxStyle.Exclamation, "Display Log")
                        End If
                    End If
                Else
                    Beep()
                End If
            Catch ex As Exception
                MsgBox("Could not display the migration log. The object may be transitioning from one state to another. Please try again...", MsgBoxStyle.Exclamation, "Display Log")
            End Try
            If addedFromTag Then
                TSViewLog.Tag = Nothing
                FailedSelections.Clear()
            End If
            DispatchTimer.Enabled = timerWasEnabled
        End If
    End Sub

    Private Sub ViewLogToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ViewLogToolStripMenuItem.Click
        ViewLog()
    End Sub

    ''' <summary>
    ''' Writes the selection's migration log entries to a .txt file. Strings are written as they are
    ''' and exceptions through ToString; other entry types are left out. It returns False when there
    ''' is no selection or no entries, or when writing fails.
    ''' </summary>
    Private Function BuildLogFile(ByRef LogDir As String, ByVal Selection As MigrationSelection, Optional ByRef EError As String = "") As Boolean
        Try
            If Selection Is Nothing Then
                Return False
            End If
            If Selection.MigratedState.MigrationLogs Is Nothing Then
                Return False
            End If
            If Selection.MigratedState.MigrationLogs.Count = 0 Then
                Return False
            End If
            Dim fileName As String = DirectCast(Selection.SourceRecipient, Recipient).DisplayName & " (" & DirectCast(Selection.SourceRecipient, Recipient).PrimarySmtp(False) & ").txt"
            ' Replaces every character that is not allowed in a file name, such as ":" or "?" from
            ' a display name, with a space.
            For Each invalidChar As Char In Path.GetInvalidFileNameChars()
                fileName = fileName.Replace(CStr(invalidChar), " ")
            Next
            ' Cuts characters from the front of the name so the path fits the 260-character limit
            ' and the ".txt" ending is kept. For example, a 200-character folder and a
            ' 70-character name give 275, so 15 characters go and the total is 260. If the
            ' overflow reaches the name's length, Substring throws and the function returns False.
            If LogDir.Length + fileName.Length + 5 > 260 Then
                Dim overflow As Integer = LogDir.Length + 5 + fileName.Length - 260
                fileName = fileName.Substring(overflow)
            End If
            LogDir = Path.Combine(LogDir, fileName)
            Using writer As New StreamWriter(LogDir, False)
                For Each entry As Object In Selection.MigratedState.MigrationLogs
                    If TypeOf entry Is String Then
                        writer.WriteLine(entry)
                    ElseIf TypeOf entry Is Exception Then
                        writer.WriteLine(CType(entry, Exception).ToString())
                    End If
                Next
            End Using
        Catch ex As Exception
            ' EError is set only when a message exists; callers that leave out the argument get
            ' the empty default.
            If EError IsNot Nothing AndAlso ex.Message IsNot Nothing Then
                EError = ex.Message
            End If
            Return False
        End Try
        Return True
    End Function

    Private Sub ExitToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Cancels logoff and shutdown requests while the console is running. It is Shared, so the
    ''' static SystemEvents subscription does not keep a form instance alive.
    ''' </summary>
    Protected Shared Sub OnSessionEnding(sender As Object, ea As SessionEndingEventArgs)

        ea.Cancel = True

    End Sub

    Public Sub New()

        MyBase.New()

        'this is the designers initiate component thing - assured as they do...
        InitializeComponent()

        'this brings the whole thing into memory as the file loads
        SpinUpFileDB()

        ' The data model is loaded before binding, so the grid's first layout already shows the
        ' queued rows.
        UltraGrid1.DataSource = FileDB

        'register a system event handler
        AddHandler SystemEvents.SessionEnding, New SessionEndingEventHandler(AddressOf OnSessionEnding)


        c_pdSetup = New PrintDocument
        ' Landscape with zero margins gives printed grids the widest page.
        c_pdSetup.DefaultPageSettings.Landscape = True
        ' Mono's page margins need an installed printer.
        If c_pdSetup.PrinterSettings.IsValid Then
        c_pdSetup.DefaultPageSettings.Margins.Bottom = 0
        c_pdSetup.DefaultPageSettings.Margins.Left = 0
        c_pdSetup.DefaultPageSettings.Margins.Right = 0
        c_pdSetup.DefaultPageSettings.Margins.Top = 0
        End If

        'get proc count
        procCount = Environment.ProcessorCount

        'at startup, add a column to the data model that represents the current state of a datarow

        'so do we have the gridstate
        If FileDB.Band.Columns.Contains("gridstate") = False Then
            ' New rows start in the New state. The column is added only once, because the loaded
            ' model may already contain it.
            FileDB.Band.Columns.Add("gridstate", GetType(GridState)).DefaultValue = GridState.[New]
        End If

        _consoleRunningFile = New FileInfo(queueLoc & "\Console.Running")

        ' The column is found by key, so it has to be added to the model first. It stays hidden
        ' because it holds internal state, not data for the user.
        UltraGrid1.DisplayLayout.Bands(0).Columns("gridstate").Hidden = True

    End Sub

    ''' <summary>
    ''' Keeps _cpuPercent up to date as the average of the last 10 samples, taken every half second.
    ''' It blocks until FormIsClosing is set, so it has to run off the UI thread. It returns at once
    ''' when the skip setting is on or no "CPU" counter is installed.
    ''' </summary>
    Private Sub CalcCPU()
        Try
            If HelperClass.ObtainAppSetting("SkipCpuCounterInConsole", HelperClass.AppSettingType.System, "Control", False, "") Then Return
            If PerfCounters.ContainsKey("CPU") Then
                Dim cpupercent As New List(Of Single)(16)

                While Not FormIsClosing
                    'update every half-second
                    Threading.Thread.Sleep(500)

                    'grap last 10 values
                    While cpupercent.Count >= 10
                        cpupercent.RemoveAt(0)
                    End While
                    cpupercent.Add(PerfCounters("CPU").nextvalue)

                    'get raw integer percentage value
                    Dim cpu As Single = 0
                    For Each val As Single In cpupercent
                        cpu += val
                    Next

                    ' The count check avoids dividing by zero. For example, samples 20, 30 and 40
                    ' give 90 / 3 = 30.
                    If cpupercent.Count Then
                        _cpuPercent = cpu / cpupercent.Count
                    End If

                End While
            End If

        Catch ex As System.Exception
            ' The error is appended to UnhandledExceptions.txt in the application folder, with a
            ' sortable timestamp and the process name.
            System.IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & System.Diagnostics.Process.GetCurrentProcess.ProcessName & " - Current Method: FrmNewConsole.CalcCPU" & vbNewLine & vbTab & ex.ToString & vbNewLine & vbNewLine & vbNewLine)
            ' The message box is shown on a thread-pool thread, so this method ends without
            ' waiting for the user.
            ThreadPool.QueueUserWorkItem(Sub() System.Windows.Forms.MessageBox.Show("An unhandled error occurred while working with class (FrmNewConsole.CalcCPU). This error has been writen to the UnhandledExcpetions.txt file. It is recommended that you reboot to ensure data integrity."))
        End Try
    End Sub


End Class
