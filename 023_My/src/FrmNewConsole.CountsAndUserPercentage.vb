' Counts the workload files in the working folder by their extension and turns the totals into a
' status line, a statsData record, a progress bar, a chart table and memory and throughput gauges.
' Separately, it runs a polling loop over per-user performance counters. DoCountsAndStats works
' either on the UI thread, where it updates controls directly, or with a BackgroundWorker, where
' each result is sent through ReportProgress with a numeric code in the percentage argument.
' DoUserPercentageUpdate runs until its worker is cancelled. Each pass merges counters queued in
' UserCountersToAdd into per-kind dictionaries, samples or releases them, and starts
' BgwUserActiveMsgAndTimeCalcs if it is idle.
Option Explicit On
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports Ellerix.TORRADORCommon

Partial Public Class FrmNewConsole
    Inherits ComponentFactory.Krypton.Toolkit.KryptonForm
#Region "Private"
#End Region

    ''' <summary>
    ''' Takes one snapshot of the working folder. When BGW is given, the method touches no control
    ''' and every result goes out as ReportProgress(code, payload); otherwise the same values go
    ''' straight into the form's controls. DoPerf also turns on the gauge and memory work, but only
    ''' when PerfCounters holds entries.
    ''' </summary>
    Private Sub DoCountsAndStats(ByVal DoPerf As Boolean, Optional ByVal BGW As BackgroundWorker = Nothing)
        Try
            Dim FileCol As New List(Of String)
            ' Only files directly in Workingpath are counted; subfolders are not searched.
            FileCol.AddRange(Directory.GetFiles(Workingpath))
            Dim DiscoveredCount As Integer
            Dim MigratingCount As Integer
            Dim ProvisionedCount As Integer
            Dim CompletedCount As Integer
            Dim FailedCount As Integer
            Dim stageOneCount As Integer
            Dim removedCount As Integer
            For Each myFile As String In FileCol

                ' GetExtension returns the last dot-suffix with its dot, so "job.x.Pending" counts
                ' as Pending. Files with any other extension match no case and are counted
                ' nowhere. The three failure suffixes share one Failed total.
                Select Case System.IO.Path.GetExtension(myFile)
                    Case ".Pending", ".mp"
                        DiscoveredCount += 1
                    Case ".Processing"
                        MigratingCount += 1
                    Case ".MigrationCompleted"
                        CompletedCount += 1
                    Case ".MigrationFailed", ".MigrationFailed_WithRollBack", ".MigrationFailed_NoLicense"
                        FailedCount += 1
                    Case ".Provisioned"
                        ProvisionedCount += 1
                    Case ".StageOneCompleted"
                        stageOneCount += 1
                    Case ".RemovedFromMigration"
                        removedCount += 1

                End Select
                ' Sleep(0) gives up the rest of the time slice after each file, letting other
                ' ready threads run while a large folder is counted.
                Thread.Sleep(0)
            Next
            FileCol.Clear()
            ' The placeholders are ordered by meaning, not position: argument 5 (stage-one) comes
            ' before argument 4 (failed). For example, counts 3,1,2,10,0,4 give "Pending 3, Active
            ' 1, Provisioned 2, Completed 10, Ready to Backfill 4, Failed 0". N0 with the
            ' invariant culture groups thousands, so 1234 shows as "1,234".
            Dim StatsMsg As String = String.Format("Pending {0}, Active {1}, Provisioned {2}, Completed {3}, Ready to Backfill {5}, Failed {4}",
                                        DiscoveredCount.ToString("N0", CultureInfo.InvariantCulture),
                                        MigratingCount.ToString("N0", CultureInfo.InvariantCulture),
                                        ProvisionedCount.ToString("N0", CultureInfo.InvariantCulture),
                                        CompletedCount.ToString("N0", CultureInfo.InvariantCulture),
                                        FailedCount.ToString("N0", CultureInfo.InvariantCulture),
                                        stageOneCount.ToString("N0", CultureInfo.InvariantCulture))
            ' The backfill figure is shown only when _IsBackGround is set; otherwise the message
            ' is rebuilt without it.
            If _IsBackGround = False Then
                StatsMsg = String.Format("Pending {0}, Active {1}, Provisioned {2}, Completed {3}, Failed {4}",
                            DiscoveredCount.ToString("N0", CultureInfo.InvariantCulture),
                            MigratingCount.ToString("N0", CultureInfo.InvariantCulture),
                            ProvisionedCount.ToString("N0", CultureInfo.InvariantCulture),
                            CompletedCount.ToString("N0", CultureInfo.InvariantCulture),
                            FailedCount.ToString("N0", CultureInfo.InvariantCulture))
            End If
            ' Removed appears only when non-zero and uses plain ToString, so 1500 shows as "1500"
            ' rather than "1,500".
            If removedCount <> 0 Then
                StatsMsg &= ", Removed " & removedCount.ToString()
            End If
            Dim stats As New statsData()
            stats.Failed = FailedCount
            stats.MigrationCompleted = CompletedCount
            stats.Pending = DiscoveredCount
            stats.Processing = MigratingCount
            stats.Provisioned = ProvisionedCount
            stats.stageOneComplete = stageOneCount
            stats.StatsMsg = StatsMsg
            ' CountData keeps the latest snapshot for the rest of the form; the removed count is
            ' not part of it.
            CountData = stats

            ' With a worker, code 1 hands out the snapshot. Without one, the dispatch timer is
            ' started here, but only when it is off, BGWDispatcher is idle and there is both
            ' provisioned and pending work. For example, 3 pending with 0 provisioned leaves it
            ' off.
            If BGW IsNot Nothing Then
                BGW.ReportProgress(1, stats)
            Else
                If DispatchTimer.Enabled = False AndAlso BGWDispatcher.IsBusy = False Then
                    If ProvisionedCount <> 0 AndAlso DiscoveredCount <> 0 Then
                        DispatchTimer.Enabled = True
                    End If
                End If
            End If
            ' Code 2 carries the same snapshot for the display update that the else-branch does
            ' directly.
            If BGW IsNot Nothing Then
                BGW.ReportProgress(2, stats)
            Else
                ' The progress bar is reset only when the status text changes. Its maximum is
                ' every counted file except stage-one and removed ones, and its value is finished
                ' work. For example, 3 pending, 1 active, 2 provisioned, 10 completed and 0 failed
                ' give 10 of 16.
                If StatsMsg <> StatCounts.Text Then
                    MainProgressBar.Maximum = DiscoveredCount + MigratingCount + ProvisionedCount + CompletedCount + FailedCount
                    MainProgressBar.Value = CompletedCount + FailedCount
                End If
                StatCounts.Text = StatsMsg
                StatsChart.TitleBottom.Text = String.Empty
            End If
            ' Gauges run only with DoPerf set and a non-empty PerfCounters. Codes 8 and 9 carry no
            ' payload and stand for the two migration gauge updates that the UI path makes
            ' directly.
            If PerfCounters Is Nothing = False Then
                If DoPerf = True AndAlso PerfCounters.Count <> 0 Then
                    If BGW IsNot Nothing Then
                        BGW.ReportProgress(8)
                    Else
                        DoMBMigGauge()
                    End If
                    If BGW IsNot Nothing Then
                        BGW.ReportProgress(9)
                    Else
                        DoMsgMigGauge()
                    End If
                    ' Both counter readings are bytes converted to megabytes; CLng rounds each to
                    ' a whole number.
                    Dim CommittedMemory As Long = CLng(PerfCounters.Item("CommitBytes").nextvalue / 1024 / 1024)
                    Dim CommitLimit As Long = CLng(PerfCounters.Item("CommitLimit").nextvalue / 1024 / 1024)
                    ' Mono has no Memory counters (they read 0): physical memory stands in for the limit.
                    If CommitLimit = 0 Then CommitLimit = CLng(My.Computer.Info.TotalPhysicalMemory / 1024 / 1024)
                    Dim psValues As New GaugeValue
                    ' This is the percent of the commit limit in use: 8,192 MB committed of 16,384
                    ' MB gives 50, and Desc reads "8,192/16,384" in the current culture. Value2 is
                    ' the share of the same limit taken by the byte total from GetEllerixAppsMem.
                    ' Code 6 carries both values.
                    psValues.Value = CLng(CommittedMemory / CommitLimit * 100)
                    Dim EllerixAPPsmem As Double = GetEllerixAppsMem()
                    psValues.Value2 = CLng(EllerixAPPsmem / 1024 / 1024 / CommitLimit * 100)
                    psValues.Desc = CommittedMemory.ToString("N0") & "/" & CommitLimit.ToString("N0")
                    If BGW IsNot Nothing Then
                        BGW.ReportProgress(6, psValues)
                    Else
                        DophysicalMemoryGauge(psValues.Value, psValues.Value2, psValues.Desc)
                    End If
                    ' The physical memory gauge works in megabytes: 16,384 total with 4,096
                    ' available gives 12,288 used and 75 percent, sent with code 5.
                    Dim TotalMem As Integer = CInt(My.Computer.Info.TotalPhysicalMemory / 1024 / 1024)
                    Dim UsedMem As Long = CLng(TotalMem - (My.Computer.Info.AvailablePhysicalMemory / 1024 / 1024))

                    psValues = New GaugeValue
                    psValues.Value = CLng(UsedMem / TotalMem * 100)
                    psValues.Desc = UsedMem.ToString("N0") & "/" & TotalMem.ToString("N0")
                    If BGW IsNot Nothing Then
                        BGW.ReportProgress(5, psValues)
                    Else
                        DoMemgauge(psValues.Value, psValues.Desc)
                    End If

                    ' Throughput is sampled only on the worker path; the UI path does nothing
                    ' here. Two samples taken one second apart go to Calculate to get a per-second
                    ' rate, and the Sleep blocks the worker for that second on every call. Code
                    ' 566 carries the rate, or 0 when that counter key is not registered.
                    If BGW Is Nothing Then
                    ElseIf PerfCounters.ContainsKey(EnumAndConstant.PerfCounterKBitsPerSec) Then
                        Dim currSample As CounterSample = PerfCounters.Item(EnumAndConstant.PerfCounterKBitsPerSec).NextSample()
                        Thread.Sleep(1000)
                        Dim NextSample As CounterSample = PerfCounters.Item(EnumAndConstant.PerfCounterKBitsPerSec).NextSample()
                        BGW.ReportProgress(566, PerfCounters.Item(EnumAndConstant.PerfCounterKBitsPerSec).NextSample().Calculate(currSample, NextSample))
                    Else
                        BGW.ReportProgress(566, 0)
                    End If
                End If
            End If

            ' Chart data is built only while the key-stats panel is visible. Rows are label/count
            ' pairs, and the backfill row follows the same _IsBackGround rule as the status text.
            ' Code 11 carries the table.
            If keystatsPanel.Visible = True Then
                Dim dStatsTable As New DataTable
                dStatsTable.Columns.Add("Label", GetType(String))
                dStatsTable.Columns.Add("Value", GetType(Integer))
                dStatsTable.Rows.Add("Pending", DiscoveredCount)
                dStatsTable.Rows.Add("Completed", CompletedCount)
                dStatsTable.Rows.Add("Failed", FailedCount)
                dStatsTable.Rows.Add("Provisioned", ProvisionedCount)
                dStatsTable.Rows.Add("Active", MigratingCount)
                If _IsBackGround = True Then
                    dStatsTable.Rows.Add("Ready To Backfill", stageOneCount)
                End If
                If BGW IsNot Nothing Then
                    BGW.ReportProgress(11, dStatsTable)
                Else
                    DoChart(dStatsTable)
                End If
            End If

        Catch ex As Exception
            ' Logging failures are swallowed so the outer handler never throws. Stack traces are
            ' written with "Ellerix" replaced by "Application", matched case-insensitively.
            Try
                ' Each entry is stamped with the current time in the sortable "s" format and the
                ' process name, followed by the message, the stack trace and a blank line.
                File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", DateAndTime.Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - " & ex.Message & vbCrLf & Replace(ex.StackTrace, "Ellerix", "Application", , , CompareMethod.Text) & vbCrLf & vbCrLf)
            Catch
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Loops until the worker is cancelled, roughly twice a second plus sampling time. Cancellation
    ''' is checked only at the top of each pass, so a stop request waits for the current pass and
    ''' its half-second sleep.
    ''' </summary>
    Private Sub DoUserPercentageUpdate(ByVal bgw As BackgroundWorker)
        While bgw.CancellationPending = False
            ' The merge and the Clear that follows happen in one named-lock section, so anything
            ' queued under the same lock is either merged in this pass or left for the next.
            Using ApplicationMutex As New EllerixMutex("Ellerix.Console.CounterLock")
                If UserCountersToAdd.Count Then
                    For Each Counter As KeyValuePair(Of String, UserPerfCounterUpdates) In UserCountersToAdd
                        ' Queue keys look like "Kind↓rest", and only the text before the first ↓
                        ' picks the dictionary; the entry itself is stored under its own KeyName.
                        ' Keys without ↓, or with an unknown kind, are dropped by the Clear below.
                        ' A KeyName already present keeps its first entry, so "Percent↓a" goes
                        ' into _PctPerfCounters only if its KeyName is not there yet.
                        If Counter.Key.Contains("↓") Then
                            Select Case Counter.Key.Split("↓"c)(0)
                                Case "Percent"
                                    If _PctPerfCounters.ContainsKey(Counter.Value.KeyName) = False Then
                                        _PctPerfCounters.Add(Counter.Value.KeyName, Counter.Value)
                                    End If

                                Case "Message"
                                    If _TotalMessagesPerfCounters.ContainsKey(Counter.Value.KeyName) = False Then
                                        _TotalMessagesPerfCounters.Add(Counter.Value.KeyName, Counter.Value)
                                    End If

                                Case "Processed"
                                    If _TotalProcessedPerfCounters.ContainsKey(Counter.Value.KeyName) = False Then
                                        _TotalProcessedPerfCounters.Add(Counter.Value.KeyName, Counter.Value)
                                    End If

                                Case "Skip"
                                    If _TotalSkippedPerfCounters.ContainsKey(Counter.Value.KeyName) = False Then
                                        _TotalSkippedPerfCounters.Add(Counter.Value.KeyName, Counter.Value)
                                    End If
                                ' MsgPerSec entries are stored here, but this loop never samples
                                ' them.
                                Case "MsgPerSec"
                                    Try
                                        If _MsgPerSecPerfCounters.ContainsKey(Counter.Value.KeyName) = False Then
                                            _MsgPerSecPerfCounters.Add(Counter.Value.KeyName, Counter.Value)
                                        End If
                                    Catch ex As Exception
                                        'Capturing all the errors as we should keep the service running for other Displays
                                    End Try
                            End Select
                        End If
                    Next
                    UserCountersToAdd.Clear()
                End If
            End Using
            ' Keys of counters marked for removal are collected during the loops and removed
            ' afterwards, because a collection cannot be changed while For Each is walking it.
            Dim TobedeletedInstances As New List(Of Object)

            ' All the sampling below, including message, skipped and processed counters, sits
            ' inside this check, so nothing is sampled while _PctPerfCounters is Nothing. Entries
            ' with no value or no Counter are skipped.
            If _PctPerfCounters IsNot Nothing Then
                For Each Counter As DictionaryEntry In _PctPerfCounters
                    If Counter.Value Is Nothing OrElse CType(Counter.Value, UserPerfCounterUpdates).Counter Is Nothing Then Continue For
                    ' Each counter is handled inside a lock named after its instance, which covers
                    ' the choice between releasing and sampling it.
                    Using ApplicationMutex As New EllerixMutex("Ellerix.Remove." & CType(Counter.Value, UserPerfCounterUpdates).Counter.InstanceName)
                        Dim perfcounter = CType(Counter.Value, UserPerfCounterUpdates)
                        ' A counter marked PendingRemoval is closed and disposed, and its key is
                        ' queued for removal. Failures are ignored so that one bad counter does
                        ' not stop the pass.
                        If perfcounter.PendingRemoval = True Then
                            Try
                                TobedeletedInstances.Add(Counter.Key)
                                perfcounter.Counter.Close()
                                perfcounter.Counter.Dispose()
                            Catch ex As Exception
                            End Try
                        Else
                            Try
                                ' Otherwise, its current raw value becomes LastValue and code 22
                                ' carries the whole entry. Message counters use code 23 and
                                ' processed ones use code 24.
                                perfcounter.LastValue = perfcounter.Counter.NextSample.RawValue
                                bgw.ReportProgress(22, Counter.Value)
                            Catch ex As Exception
                            End Try
                        End If
                        perfcounter = Nothing
                    End Using
                Next
                Dim TobedeletedMessagesInstances As New List(Of Object)
                If _TotalMessagesPerfCounters IsNot Nothing Then
                    For Each Counter As DictionaryEntry In _TotalMessagesPerfCounters
                        If Counter.Value Is Nothing OrElse CType(Counter.Value, UserPerfCounterUpdates).Counter Is Nothing Then Continue For
                        Using ApplicationMutex As New EllerixMutex("Ellerix.Remove." & CType(Counter.Value, UserPerfCounterUpdates).Counter.InstanceName)
                            Dim perfcounter = CType(Counter.Value, UserPerfCounterUpdates)
                            If perfcounter.PendingRemoval = True Then
                                Try
                                    TobedeletedMessagesInstances.Add(Counter.Key)
                                    perfcounter.Counter.Close()
                                    perfcounter.Counter.Dispose()
                                Catch ex As Exception
                                End Try
                            Else
                                Try
                                    perfcounter.LastValue = perfcounter.Counter.NextSample.RawValue
                                    bgw.ReportProgress(23, Counter.Value)
                                Catch ex As Exception

                                End Try
                            End If
                            perfcounter = Nothing
                        End Using
                    Next
                End If

                ' Skipped counters are sampled before processed ones and are not reported on their
                ' own; the processed loop below reads their LastValue.
                Dim TobedeletedSkippedInstances As New List(Of Object)
                If _TotalSkippedPerfCounters IsNot Nothing Then
                    For Each Counter As DictionaryEntry In _TotalSkippedPerfCounters
                        If Counter.Value Is Nothing OrElse CType(Counter.Value, UserPerfCounterUpdates).Counter Is Nothing Then Continue For
                        Using ApplicationMutex As New EllerixMutex("Ellerix.Remove." & CType(Counter.Value, UserPerfCounterUpdates).Counter.InstanceName)
                            Dim perfcounter = CType(Counter.Value, UserPerfCounterUpdates)
                            If perfcounter.PendingRemoval = True Then
                                Try
                                    TobedeletedSkippedInstances.Add(Counter.Key)
                                    perfcounter.Counter.Close()
                                    perfcounter.Counter.Dispose()
                                Catch ex As Exception
                                End Try
                            Else
                                Try
                                    perfcounter.LastValue = perfcounter.Counter.NextSample.RawValue
                                Catch ex As Exception
                                End Try
                            End If
                            perfcounter = Nothing
                        End Using
                    Next
                End If
                Dim TobedeletedProcessedInstances As New List(Of Object)

                If _TotalProcessedPerfCounters IsNot Nothing Then
                    For Each Counter As DictionaryEntry In _TotalProcessedPerfCounters
                        If Counter.Value Is Nothing OrElse CType(Counter.Value, UserPerfCounterUpdates).Counter Is Nothing Then Continue For

                        Using ApplicationMutex As New EllerixMutex("Ellerix.Remove." & CType(Counter.Value, UserPerfCounterUpdates).Counter.InstanceName)
                            Dim perfcounter = CType(Counter.Value, UserPerfCounterUpdates)
                            If perfcounter.PendingRemoval = True Then
                                Try
                                    TobedeletedProcessedInstances.Add(Counter.Key)
                                    ' Only processed counters also have their instance removed
                                    ' before being closed.
                                    perfcounter.Counter.RemoveInstance()
                                    perfcounter.Counter.Close()
                                    perfcounter.Counter.Dispose()
                                Catch ex As Exception
                                End Try
                            Else
                                Try
                                    ' A processed total includes the skipped items of the same key
                                    ' from this pass, so a raw value of 90 processed plus 10
                                    ' skipped stores 100.
                                    If _TotalSkippedPerfCounters.ContainsKey(Counter.Key) Then
                                        perfcounter.LastValue = perfcounter.Counter.NextSample.RawValue + CType(_TotalSkippedPerfCounters.Item(Counter.Key), UserPerfCounterUpdates).LastValue
                                    Else
                                        perfcounter.LastValue = perfcounter.Counter.NextSample.RawValue
                                    End If
                                    bgw.ReportProgress(24, Counter.Value)
                                Catch ex As Exception
                                End Try
                            End If
                            perfcounter = Nothing
                        End Using
                    Next
                End If

                ' Keys are now removed from each dictionary, outside any enumeration.
                If TobedeletedInstances.Count Then
                    For Each ikey In TobedeletedInstances
                        _PctPerfCounters.Remove(ikey)
                    Next
                    TobedeletedInstances.Clear()
                End If
                If TobedeletedMessagesInstances.Count Then
                    For Each ikey In TobedeletedMessagesInstances
                        _TotalMessagesPerfCounters.Remove(ikey)
                    Next
                    TobedeletedMessagesInstances.Clear()
                End If
                If TobedeletedProcessedInstances.Count Then
                    For Each ikey In TobedeletedProcessedInstances
                        _TotalProcessedPerfCounters.Remove(ikey)
                    Next
                    TobedeletedProcessedInstances.Clear()
                End If
                If TobedeletedSkippedInstances.Count Then
                    For Each ikey In TobedeletedSkippedInstances
                        _TotalSkippedPerfCounters.Remove(ikey)
                    Next
                    TobedeletedSkippedInstances.Clear()
                End If
            End If

            ' Each pass starts BgwUserActiveMsgAndTimeCalcs if it is idle, then waits half a
            ' second.
            If BgwUserActiveMsgAndTimeCalcs.IsBusy = False Then
                BgwUserActiveMsgAndTimeCalcs.RunWorkerAsync()
            End If
            Thread.Sleep(500)
        End While
    End Sub
End Class
