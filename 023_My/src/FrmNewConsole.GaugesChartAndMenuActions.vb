' Drives the migration console's live dashboard and its menu commands. Background workers sample
' performance counters and pass results to the UI thread through ReportProgress. The gauge methods
' format counter totals and rates for display, and the chart handler colours pie slices by state
' label. The menu handlers act on queued objects through files next to each object: a ".Cancel"
' marker file requests cancellation, and renaming a package to ".Provisioned" restarts it. These
' paths share the counter dictionary, the rate high-water marks, _GBperHourStartTime and the
' DataChanged flag.
Imports System.Diagnostics
Imports System.ServiceModel
Imports System.Threading
Imports System.IO
Imports System.Linq
Imports System.ComponentModel
Imports Microsoft.Win32
Imports Ellerix.TORRADORCommon.EnumAndConstant
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.Logging
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon.HelperClass
Imports Ellerix.PowerShellScriting
Imports ElleRix.PowerShellScriptingConfigurator
Imports System.Collections.Generic
Imports Infragistics.Win.UltraWinDataSource
Imports Infragistics.Win.UltraWinGrid

Partial Public Class FrmNewConsole
    Inherits ComponentFactory.Krypton.Toolkit.KryptonForm

#Region "Members"


#End Region

#Region "Controls"
#End Region

#Region "UI Update Methods Threaded"
    ''' <summary>
    ''' Runs on a background worker. Each entry flagged PendingRemoval is torn down. Every other
    ''' entry is sampled twice, one second apart, and the rate is added to a history list in Tag.
    ''' The entry is then passed to the UI thread through ReportProgress. Sampling sleeps one second
    ''' per counter, so a pass over N counters takes about N seconds.
    ''' </summary>
    Private Sub DOUserActiveMsgPerSecCalcs(ByVal Bgw As BackgroundWorker)
        ' Keys are only collected during the loop and removed after it ends, because deleting from
        ' the dictionary while enumerating it would break the enumerator.
        Dim RemovedKeys As New List(Of Object)
        If _MsgPerSecPerfCounters IsNot Nothing Then
            Try
                ' Any exception ends the whole pass. Keys already collected are still removed
                ' below.
                For Each Keys As DictionaryEntry In _MsgPerSecPerfCounters
                    If Keys.Value Is Nothing Then Continue For
                    If DirectCast(Keys.Value, UserPerfCounterUpdates).Counter Is Nothing Then Continue For
                    ' The lock is named after the counter instance and is held for the entire
                    ' sample or teardown of this entry.
                    Using New EllerixMutex("Ellerix.Remove." & DirectCast(Keys.Value, UserPerfCounterUpdates).Counter.InstanceName)
                        With DirectCast(Keys.Value, UserPerfCounterUpdates)
                            ' A flagged entry is closed, disposed and its key queued. Teardown
                            ' errors are ignored so the remaining entries are still processed.
                            If .PendingRemoval Then
                                Try
                                    RemovedKeys.Add(Keys.Key)
                                    .Counter.Close()
                                    .Counter.Dispose()
                                    ' Tag holds either a CtlMessagePerSec control, which is
                                    ' disposed here, or the history list used below.
                                    If .Tag IsNot Nothing AndAlso TypeOf .Tag Is CtlMessagePerSec Then
                                        DirectCast(.Tag, CtlMessagePerSec).Dispose()
                                        .Tag = Nothing
                                    End If
                                Catch ex As Exception

                                End Try
                                ' Removed entries are not sampled.
                                Continue For
                            End If
                            ' The history list is created the first time an entry is sampled.
                            If .Tag Is Nothing Then .Tag = New List(Of UInt64)
                            ' Keeps a sliding window of at most 20 readings. When 20 are already
                            ' stored, the oldest is dropped before the new one is appended, so the
                            ' count stays at 20.
                            If CType(.Tag, List(Of ULong)).Count >= 20 Then CType(.Tag, List(Of ULong)).RemoveAt(0)
                            ' A rate needs two samples, because Calculate uses the raw difference
                            ' over the elapsed time. For example, raw counts 1000 and 1150 taken
                            ' one second apart give 150 per second.
                            Dim c1 As CounterSample = .Counter.NextSample
                            Thread.Sleep(1000)
                            Dim C2 As CounterSample = .Counter.NextSample
                            .LastValue = CounterSample.Calculate(c1, C2)
                            CType(.Tag, List(Of ULong)).Add(.LastValue)
                            ' The entry itself is the UserState, so the UI-thread handler can read
                            ' both LastValue and the history.
                            Bgw.ReportProgress(&H37, Keys.Value)
                        End With
                    End Using
                Next

            Catch ex As Exception

            End Try
        End If

        ' A nonzero count converts to True.
        If RemovedKeys.Count Then
            ' Removal happens under SyncRoot so it is serialised with other code that locks the
            ' same root.
            SyncLock _MsgPerSecPerfCounters.SyncRoot
                For Each rk In RemovedKeys
                    _MsgPerSecPerfCounters.Remove(rk)
                Next
            End SyncLock
            RemovedKeys.Clear()
        End If

    End Sub

#End Region

#Region "Chart Methods"

    ''' <summary>
    ''' OthersCategoryPercent 0 keeps every row as its own slice instead of merging small ones into
    ''' an "Others" slice. StatsChart_ChartDrawItem colours each slice as it is drawn.
    ''' </summary>
    Private Sub DoChart(ByVal data As Data.DataTable)
        StatsChart.PieChart.OthersCategoryPercent = 0
        StatsChart.DataSource = data
        StatsChart.DataBind()
        StatsChart.TitleBottom.Text = String.Empty
        StatsChart.Refresh()

    End Sub

#End Region

#Region "Size Methods"
    ''' <summary>
    ''' Shows two running totals: total messages on stats_MsgMig and total skipped messages on
    ''' Stats_GBPerHr. "N0" with the invariant culture formats 12345 as "12,345".
    ''' </summary>
    Private Sub DoMsgMigGauge()
        Dim lngcommitValue As Single = PerfCounters.Item(PerfCounter_TotalMessages).nextvalue
        Me.stats_MsgMig.Values.Description = lngcommitValue.ToString("N0", System.Globalization.CultureInfo.InvariantCulture)

        Dim lngTotalSkippedValue As Single = PerfCounters.Item(PerfCounter_TotalSkipMessages).nextvalue
        Me.Stats_GBPerHr.Values.Description = lngTotalSkippedValue.ToString("N0", System.Globalization.CultureInfo.InvariantCulture)

    End Sub

    ''' <summary>
    ''' Holds the last total-size value that was displayed. The MB gauge and the GB/hr figure are
    ''' only recomputed when the counter value changes.
    ''' </summary>
    Private g As Single
    Private Sub DoMBMigGauge()
        Dim lngcommitValue As Single = CType(PerfCounters.Item(PerfCounter_TotalSize), PerformanceCounter).NextValue()
        If g <> lngcommitValue Then
            ' Divides by 1024 twice to get MB. Values under 1 keep two decimals so they don't show
            ' as 0: 524288 becomes "0.50MB", while 3221225472 becomes "3,072MB".
            Dim kbValue As Single = lngcommitValue / 1024 / 1024
            Dim desc As String
            If kbValue < 1 Then
                desc = "N2"
            Else
                desc = "N0"
            End If

            Me.stats_MBMig.Values.Description = kbValue.ToString(desc, System.Globalization.CultureInfo.InvariantCulture) & "MB"

            g = lngcommitValue
            Dim gperHourValue As Double = 0
            ' Converts MB to GB and divides by the hours since _GBperHourStartTime, which
            ' MsgPerSec_ProgressChanged resets once. For example, 3072 MB after 2 hours gives 3 /
            ' 2 = 1.5. Just after the start time the hours are near zero, so the result can be
            ' very large.
            gperHourValue = (kbValue / 1024) / Date.Now.Subtract(_GBperHourStartTime).TotalHours
            ' The rate is written only when counters are installed and the GB/hr counter is
            ' registered. A write error is appended to MigConsoleExceptions.txt in the application
            ' folder, and any failure to log it is ignored.
            If PerfCountersInstaled AndAlso PerfCounters.ContainsKey(PerfCounterGBperHr) Then
                Try
                    PerfCounters.Item(PerfCounterGBperHr).rawvalue = gperHourValue
                Catch ex As Exception
                    Try
                        FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\MigConsoleExceptions.txt", DateAndTime.Now.ToString("s") & " - " & ex.Message & vbNewLine & ex.StackTrace & vbNewLine & vbNewLine, True)
                    Catch

                    End Try
                End Try
            End If

        End If

    End Sub


    ''' <summary>
    ''' The text shows Value2 first, then Value. Only Value sets the alert: 80 or more turns the
    ''' back colour red, and lower values assign Nothing, which is Color.Empty.
    ''' </summary>
    Private Sub DophysicalMemoryGauge(ByVal Value As Long, ByVal Value2 As Long, ByVal Desc As String)
        Me.memorypercentTotal.Values.Description = Value2.ToString & "% / " & Value.ToString & "%"
        If Value >= 80 Then
            Me.memorypercentTotal.StateNormal.Back.Color1 = System.Drawing.Color.Red
        Else
            Me.memorypercentTotal.StateNormal.Back.Color1 = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Uses the same 80-percent red threshold as the physical memory gauge.
    ''' </summary>
    Private Sub DoMemgauge(ByVal value As Long, ByVal Message As String)
        Me.MemCommitChr.Values.Description = value.ToString & "%"
        If value >= 80 Then
            Me.MemCommitChr.StateNormal.Back.Color1 = System.Drawing.Color.Red
        Else
            Me.MemCommitChr.StateNormal.Back.Color1 = Nothing
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Any rename in the watched folder marks the data as changed.
    ''' </summary>
    Private Sub fsw_Renamed(ByVal sender As Object, ByVal e As System.IO.RenamedEventArgs) Handles fsw.Renamed
        DataChanged = True
    End Sub

#Region "Chart Event"
    ''' <summary>
    ''' Only data primitives are styled: HasData skips axes and labels. Each of the six known state
    ''' labels gets its own horizontal gradient and increments chartItemsDrawn. Any other label
    ''' keeps the default look and is not counted.
    ''' </summary>
    Private Sub StatsChart_ChartDrawItem(sender As Object, e As Infragistics.UltraChart.Shared.Events.ChartDrawItemEventArgs) Handles StatsChart.ChartDrawItem
        If e.HasData Then
            Select Case e.Primitive.DataPoint.Label
                Case "Pending"
                    e.Primitive.PE.Fill = System.Drawing.Color.RoyalBlue
                    e.Primitive.PE.FillStopColor = System.Drawing.Color.CornflowerBlue
                    e.Primitive.PE.FillGradientStyle = Infragistics.UltraChart.Shared.Styles.GradientStyle.Horizontal
                    chartItemsDrawn += 1

                Case "Completed"
                    e.Primitive.PE.Fill = System.Drawing.Color.DarkGreen
                    e.Primitive.PE.FillStopColor = System.Drawing.Color.Green
                    e.Primitive.PE.FillGradientStyle = Infragistics.UltraChart.Shared.Styles.GradientStyle.Horizontal
                    chartItemsDrawn += 1
                Case "Failed"
                    e.Primitive.PE.Fill = System.Drawing.Color.Red
                    e.Primitive.PE.FillStopColor = System.Drawing.Color.Maroon
                    e.Primitive.PE.FillGradientStyle = Infragistics.UltraChart.Shared.Styles.GradientStyle.Horizontal
                    chartItemsDrawn += 1

                Case "Provisioned"
                    e.Primitive.PE.Fill = System.Drawing.Color.Yellow
                    e.Primitive.PE.FillStopColor = System.Drawing.Color.YellowGreen
                    e.Primitive.PE.FillGradientStyle = Infragistics.UltraChart.Shared.Styles.GradientStyle.Horizontal
                    chartItemsDrawn += 1


                Case "Active"
                    e.Primitive.PE.Fill = System.Drawing.Color.DarkOrange
                    e.Primitive.PE.FillStopColor = System.Drawing.Color.Orange
                    e.Primitive.PE.FillGradientStyle = Infragistics.UltraChart.Shared.Styles.GradientStyle.Horizontal
                    chartItemsDrawn += 1
                Case "StageOneComplete"
                    e.Primitive.PE.Fill = System.Drawing.Color.LightGreen
                    e.Primitive.PE.FillStopColor = System.Drawing.Color.Green
                    e.Primitive.PE.FillGradientStyle = Infragistics.UltraChart.Shared.Styles.GradientStyle.Horizontal
                    chartItemsDrawn += 1

            End Select
        End If
    End Sub

#End Region

#Region "Generic Menu Events"
    Private Sub OpenLogsDirectoryToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenLogsDirectoryToolStripMenuItem.Click
        Dim LogsDir As String = String.Empty
        ' The folder depends on the dry-run flag: Documents\Migration Logs\DryRun\ or
        ' Documents\Migration Logs\Production\. The path is quoted so spaces survive the explorer
        ' command line. A missing folder or a launch failure only beeps.
        LogsDir = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Migration Logs\" & IIf(_MigrationPackage.IsDryRunMode = True, "DryRun\", "Production\")
        If Directory.Exists(LogsDir) Then
            Try
                Process.Start("explorer.exe", """" & LogsDir & """")
            Catch ex As Exception
                Beep()
            End Try
        Else
            Beep()
        End If

    End Sub


#End Region

#Region "Text Changed"
    ''' <summary>
    ''' Every status change is saved as ConsoleText under ConsoleRegPath in HKLM, and CreateSubKey
    ''' creates the key if it is missing. Failures, such as having no write access to HKLM, are
    ''' ignored.
    ''' </summary>
    Private Sub lblStatus_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblStatus.TextChanged
        Try
            Using RegPath As RegistryKey = Registry.LocalMachine.CreateSubKey(ConsoleRegPath, True)
                RegPath.SetValue("ConsoleText", lblStatus.Text)
            End Using
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "Background Workers"

    ''' <summary>
    ''' A thread's Name can be set only once, and pool threads are reused, so the name is set only
    ''' when it is empty.
    ''' </summary>
    Private Sub MsgPerSec_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles MsgPerSec.DoWork
        If Thread.CurrentThread.Name Is Nothing Then Thread.CurrentThread.Name = "MSGperSec Thread"
        Me.DoMsgStats(CType(sender, System.ComponentModel.BackgroundWorker))
    End Sub

    ''' <summary>
    ''' Code &amp;H235 carries the message rate and &amp;H236 the bit rate. Each raises its
    ''' high-water mark and moves its gauge's set point. The first new message-rate high also resets
    ''' _GBperHourStartTime to now, once only, so DoMBMigGauge measures GB/hr from that moment.
    ''' </summary>
    Private Sub MsgPerSec_ProgressChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles MsgPerSec.ProgressChanged
        If e.ProgressPercentage = &H235 Then
            If MsgSecHigh < e.UserState Then
                MsgSecHigh = CType(e.UserState, Single)
                If _GBperHourStartTimeSetAtStartOfMAPIOperations = False Then
                    _GBperHourStartTime = Date.Now
                    _GBperHourStartTimeSetAtStartOfMAPIOperations = True
                End If
            End If
            Me.MessagePerSec.SetPoint = CInt(e.UserState)
        ElseIf e.ProgressPercentage = &H236 Then
            If BtSecHigh < e.UserState Then BtSecHigh = CType(e.UserState, Single)
            Me.kbitspersec.SetPoint = CInt(e.UserState)
        End If
    End Sub


#End Region

#Region "Popuup Menu Actions"
    ''' <summary>
    ''' With one selected row, the base path comes from the menu item's Tag. With several rows, it
    ''' comes from each row's Tag cell. Cancelling means creating an empty "&lt;base&gt;.Cancel"
    ''' file, but only when the object's .dat file has a WinHandle property. An existing marker is
    ''' left as it is.
    ''' </summary>
    Private Sub CancelMigrationToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelMigrationToolStripMenuItem.Click
        If Me.UltraGrid1.Selected.Rows.Count = 0 Then Return
        If Me.UltraGrid1.Selected.Rows.Count = 1 Then
            If Me.CancelMigrationToolStripMenuItem.Tag Is Nothing Then Beep() : Return
            If MsgBox("Are you sure you want to cancel this active object?", MsgBoxStyle.ApplicationModal + MsgBoxStyle.YesNo, "Confirm Cancel") = MsgBoxResult.No Then Return
            Dim EditingMailbox As Boolean = False
            ' The Tag path has no extension, so ".dat" is appended to it.
            If Not File.Exists(CType(Me.CancelMigrationToolStripMenuItem.Tag, String) & ".dat") Then Beep() : Return
            Using mb As New FileProps(CType(Me.CancelMigrationToolStripMenuItem.Tag, String) & ".dat", True)
                mb.GetDatafromFile(False)
                If mb.HasProp("WinHandle") Then

                    EditingMailbox = True
                Else

                    EditingMailbox = False
                End If

            End Using

            If EditingMailbox Then
                If Not File.Exists(CType(Me.CancelMigrationToolStripMenuItem.Tag, String) & ".Cancel") Then
                    Try
                        ' Close releases the handle at once, leaving only the empty marker file.
                        File.Create(CType(Me.CancelMigrationToolStripMenuItem.Tag, String) & ".Cancel").Close()
                    Catch ex As Exception
                        MsgBox("Could not cancel the object. Make sure it's still active and try again.", MsgBoxStyle.Critical, "Cant cancel")
                    End Try
                End If
            End If
        Else
            ' Failures from all rows are collected and reported together after the loop.
            Dim cancelExceptions As New List(Of Exception)
            If MsgBox("Are you sure you want to cancel the " & Me.UltraGrid1.Selected.Rows.Count.ToString & " active object(s)?", MsgBoxStyle.ApplicationModal + MsgBoxStyle.YesNo, "Confirm cancel active objects") = MsgBoxResult.No Then Return

            Dim MyCursor As Cursor = Cursor.Current
            Cursor.Current = Cursors.WaitCursor
            For Each uRow As UltraGridRow In Me.UltraGrid1.Selected.Rows
                Dim EditingMailbox As Boolean = False
                If Not File.Exists(Path.GetDirectoryName(uRow.Cells("Tag").Value.ToString) & "\" & Path.GetFileNameWithoutExtension(uRow.Cells("Tag").Value.ToString) & ".dat") Then
                    cancelExceptions.Add(New Exception("The objects dat file is missing."))
                    Continue For
                End If
                Using mb As New FileProps(Path.GetDirectoryName(uRow.Cells("Tag").Value.ToString) & "\" & Path.GetFileNameWithoutExtension(uRow.Cells("Tag").Value.ToString) & ".dat", True)
                    mb.GetDatafromFile(False)
                    If mb.HasProp("WinHandle") Then

                        EditingMailbox = True
                    Else

                        EditingMailbox = False
                    End If

                End Using

                If EditingMailbox Then
                    If Not File.Exists(Path.GetDirectoryName(uRow.Cells("Tag").Value.ToString) & "\" & Path.GetFileNameWithoutExtension(uRow.Cells("Tag").Value.ToString) & ".Cancel") Then
                        Try
                            File.Create(Path.GetDirectoryName(uRow.Cells("Tag").Value.ToString) & "\" & Path.GetFileNameWithoutExtension(uRow.Cells("Tag").Value.ToString) & ".Cancel").Close()
                        Catch ex As Exception
                            cancelExceptions.Add(New Exception("Could not cancel the object. Make sure it's still active and try again. " & ex.ToString()))
                        End Try
                    End If
                End If
            Next

            Me.Cursor = MyCursor

            If cancelExceptions.Count Then

                ' When ShowDetailedIssues is off (the default is False), only the failure count is
                ' shown. Otherwise each exception's text is added to the message.
                If ObtainAppSetting("ShowDetailedIssues", HelperClass.AppSettingType.Boolean, "Control", False, "") = False Then
                    MsgBox(cancelExceptions.Count.ToString & " active object(s) could not be canceled. Please try the operation again.", MsgBoxStyle.ApplicationModal + MsgBoxStyle.Exclamation, "Some objects did not cancel")
                    Exit Sub
                End If

                Dim strException As String = String.Empty
                For Each ex In cancelExceptions
                    strException &= ex.ToString() & vbCrLf
                Next
                MsgBox(cancelExceptions.Count.ToString & " active object could not be canceled. Please try the operation again." & vbCrLf & strException, MsgBoxStyle.ApplicationModal + MsgBoxStyle.Exclamation, "Some objects did not cancel")
            End If
        End If

    End Sub
#End Region

#Region "Menu Actions"
    Private Sub OpenSummaryToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenSummaryToolStripMenuItem.Click
        Dim SummaryDir As String = String.Empty
        SummaryDir = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Migration Summaries\"
        If Directory.Exists(SummaryDir) Then
            Try
                Process.Start("explorer.exe", """" & SummaryDir & """")
            Catch ex As Exception
                Beep()
            End Try
        Else
            Beep()
        End If
    End Sub

    ''' <summary>
    ''' For each selected row, the package is loaded, its first selection is set to
    ''' StateProvisioned, and it is saved and renamed to ".Provisioned". Rows whose file is missing
    ''' are skipped and not counted as failures. Afterwards the console is unpaused, the registry
    ''' flag is cleared, DelegateProcessKickedOffOnce is removed, and the dispatch timer is
    ''' re-armed.
    ''' </summary>
    Private Sub RestartcompletedMailboxToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RestartcompletedMailboxToolStripMenuItem.Click
        Dim MyCursor As Cursor = Cursor.Current
        Cursor = Cursors.WaitCursor
        Dim RestartExceptions As New List(Of Exception)
        For Each uRow As UltraGridRow In Me.UltraGrid1.Selected.Rows
            Try
                ' The base file name is also the key into DataRows, which is used to clear the
                ' row's times.
                Dim FYLF As String = Path.GetFileNameWithoutExtension(CType(uRow.Cells("Tag").Value, String))
                If Not IO.File.Exists(CType(uRow.Cells("Tag").Value, String)) Then Continue For
                Dim mp As MigrationPackage = MigrationPackage.LoadFromFile(CType(uRow.Cells("Tag").Value, String))
                mp.MigrationSelections(0).MigratedState.CurrentState = MigrationState.StateProvisioned
                ' The package is saved before the move, so the renamed file already holds the
                ' Provisioned state.
                mp.SaveToFile(CType(uRow.Cells("Tag").Value, String))
                File.Move(CType(uRow.Cells("Tag").Value, String), Path.GetDirectoryName(CType(uRow.Cells("Tag").Value, String)) & "\" & FYLF & ".Provisioned")
                If DataRows.ContainsKey(FYLF) Then
                    Dim dr As UltraDataRow = DataRows(FYLF)
                    dr.SetCellValue("Start Time", Nothing)
                    dr.SetCellValue("Completed Time", Nothing)
                End If
            Catch ex As Exception
                RestartExceptions.Add(New Exception("The objects could not be restarted. " & ex.ToString()))
            End Try
        Next
        Me.Cursor = MyCursor
        DataChanged = True
        DoUIViews(Refreshmode.ModeDefault, "", Nothing)
        PauseMigrationToolStripMenuItem.Text = "&Pause Migration"
        UltraToolbarsManager1.Tools.Item("Pause").SharedProps.Caption = "&Pause"
        Try
            ' If the key is missing, OpenSubKey returns Nothing, and the resulting exception is
            ' swallowed by the catch below.
            Using RegPath As RegistryKey = Registry.LocalMachine.OpenSubKey(ConsoleRegPath, True)
                RegPath.SetValue("ConsolePaused", False)
            End Using

        Catch ex As Exception

        End Try
        ' The settings file is re-read before the property is removed and written back, so other
        ' values in the file are kept.
        _ConsoleSettings.GetDatafromFile(False)
        _ConsoleSettings.RemoveProp("DelegateProcessKickedOffOnce")
        _ConsoleSettings.WriteDataToFIle()
        ' A short interval makes the next dispatch tick come soon after the restart.
        Me.DispatchTimer.Interval = 60
        Me.DispatchTimer.Enabled = True
        _MigPaused = False
        _MigPaused_Remotely = False
        Me.lblStatus.Text = "Idle - Waiting for next dispatch session"
        ' Failures are reported whenever at least one selected row could not be restarted.
        If RestartExceptions.Count > 0 Then

            ' Uses the same ShowDetailedIssues choice as the cancel action.
            If ObtainAppSetting("ShowDetailedIssues", HelperClass.AppSettingType.Boolean, "Control", False, "") = False Then
                MsgBox(RestartExceptions.Count.ToString & " completed object(s) could not be restarted. Please try the operation again.", MsgBoxStyle.ApplicationModal + MsgBoxStyle.Exclamation, "Some objects did not restart")
                Exit Sub
            End If


            Dim strException As String = String.Empty
            For Each ex In RestartExceptions
                strException &= ex.ToString() & vbCrLf
            Next
            MsgBox(RestartExceptions.Count.ToString & " completed object(s) could not be restarted. Please try the operation again." & vbCrLf & strException, MsgBoxStyle.ApplicationModal + MsgBoxStyle.Exclamation, "Some objects did not restart")

        End If

    End Sub

    ''' <summary>
    ''' Both stage-two menu entries run the same DoStageTwo routine.
    ''' </summary>
    Private Sub BeginsecondStagePassToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BeginsecondStagePassToolStripMenuItem.Click
        Me.DoStageTwo()
    End Sub

    Private Sub ToolStripMenuItemBeginsecondstagepass_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemBeginsecondstagepass.Click
        Me.DoStageTwo()
    End Sub
#End Region

#Region "UserProgress Thread Background Workers"

    ''' <summary>
    ''' The thread is named only if it has no name yet, as in MsgPerSec_DoWork.
    ''' </summary>
    Private Sub BGWUserProgress_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BGWUserProgress.DoWork
        If Thread.CurrentThread.Name Is Nothing Then Thread.CurrentThread.Name = "UserProgress Thread"
        Me.DoUserPercentageUpdate(CType(sender, System.ComponentModel.BackgroundWorker))
    End Sub

    Private Sub BGWUserProgress_ProgressChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BGWUserProgress.ProgressChanged

        ' Codes 22, 23 and 24 write the entry's LastValue into the Percent Complete, Total Active
        ' Items and Total Active Processed columns. Other codes change no cell.
        Select Case e.ProgressPercentage
            Case 22
                If e.UserState IsNot Nothing Then
                    CType(e.UserState, UserPerfCounterUpdates).DataRow.SetCellValue("Percent Complete", CType(e.UserState, UserPerfCounterUpdates).LastValue, True)
                End If

            Case 23
                If e.UserState IsNot Nothing Then
                    CType(e.UserState, UserPerfCounterUpdates).DataRow.SetCellValue("Total Active Items", CType(e.UserState, UserPerfCounterUpdates).LastValue, True)
                End If
            Case 24
                If e.UserState IsNot Nothing Then
                    CType(e.UserState, UserPerfCounterUpdates).DataRow.SetCellValue("Total Active Processed", CType(e.UserState, UserPerfCounterUpdates).LastValue, True)
                End If
        End Select
        ' Binding notifications on FileDB are resumed after every report, whatever the code.
        Me.FileDB.ResumeBindingNotifications(True)


    End Sub

#End Region

End Class
