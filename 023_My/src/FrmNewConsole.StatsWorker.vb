' Runs the form's statistics refresh cycle. StatsTimer starts BGWStats only when it is idle, and
' BGWStats re-arms the timer when it completes, so only one stats pass runs at a time. BGWStats
' sends numbered progress codes, and the ProgressChanged handler turns each code into a UI update:
' CPU text, dispatch start, cloud worker, progress bar, performance counters, gauges, chart and
' grid cells. DoMsgStats is a separate loop that samples two rate counters once a second until its
' worker is cancelled. Exceptions are appended to a text file next to the executable and otherwise
' ignored.
Imports System.ComponentModel
Imports System.Threading
Imports System.Data.SqlClient
Imports Ellerix.TORRADORCommon.EnumAndConstant
Imports Ellerix.TORRADORHelper.Mailslots
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Shared
Imports System.Data.OleDb

Partial Public Class FrmNewConsole
    Inherits ComponentFactory.Krypton.Toolkit.KryptonForm


#Region "Background Workers"

#Region "StatsWorker"


    ''' <summary>
    ''' Every report first restarts MsgPerSec and BGWUserProgress if they are idle. It then routes
    ''' on the progress code, and e.UserState is read late-bound by member name, so each code
    ''' expects its own shape of state object. Codes 3, 4, 7 and 10 do nothing.
    ''' </summary>
    Private Sub BGWStats_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BGWStats.ProgressChanged
        Try

            If Not MsgPerSec.IsBusy Then
                MsgPerSec.RunWorkerAsync()
            End If

            If Not BGWUserProgress.IsBusy Then
                BGWUserProgress.RunWorkerAsync()
            End If

            ' A value of zero or below keeps the previous text. N0 rounds, so 42.7 shows " | CPU:
            ' 43%".
            If _cpuPercent > 0 Then

                statCPU.Text = " | CPU: " & _cpuPercent.ToString("N0") & "%"

            End If

            Select Case e.ProgressPercentage
                Case Is = 1

                    ' Dispatch is switched on only when the timer is off, the dispatcher is idle,
                    ' both Provisioned and Pending are nonzero and migration is not paused.
                    If Not DispatchTimer.Enabled AndAlso Not BGWDispatcher.IsBusy Then
                        If e.UserState.Provisioned <> 0 AndAlso e.UserState.Pending <> 0 Then

                            If Not _MigPaused Then

                                DispatchTimer.Enabled = True


                            End If


                        End If
                    End If
                    ' The same state object goes to the cloud worker, whatever the dispatch
                    ' decision was.
                    If Not BGWCCloud.IsBusy Then
                        BGWCCloud.RunWorkerAsync(e.UserState)
                    End If

                Case Is = 2
                    ' The bar is recomputed only when the status message has changed since the
                    ' last report.
                    If e.UserState.StatsMsg <> StatCounts.Text Then

                        ' Maximum is the sum of all six counts and Value is the finished ones. For
                        ' example, Pending 10, Processing 5, Provisioned 5, Completed 20, Failed 3
                        ' and stage one 7 give Maximum 50 and Value 30. A Value outside the range
                        ' raises, which jumps to the outer Catch and skips the rest of this case.
                        MainProgressBar.Maximum = (e.UserState.Pending + e.UserState.Processing + e.UserState.Provisioned + e.UserState.MigrationCompleted + e.UserState.Failed + e.UserState.stageOneComplete)
                        MainProgressBar.Value = (e.UserState.MigrationCompleted + e.UserState.Failed + e.UserState.stageOneComplete)

                    End If

                    ' Each counter is written in its own Try, so one failing counter does not stop
                    ' the others from updating. A counter that is not in the dictionary is
                    ' skipped.
                    If Me.PerfCountersInstaled Then

                        If Me.PerfCounters.ContainsKey(PerfCounter_TotalPending) Then

                            Try

                                Me.PerfCounters.Item(PerfCounter_TotalPending).rawvalue = e.UserState.Pending


                            Catch ex As Exception
                                Try
                                    FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\MigConsoleExceptions.txt", Now.ToString("s") & " - " & ex.Message & vbCrLf & ex.StackTrace & vbCrLf & vbCrLf, True)

                                Catch ex2 As Exception

                                End Try
                            End Try

                        End If

                        If Me.PerfCounters.ContainsKey(PerfCounter_TotalProvisioned) Then

                            Try

                                Me.PerfCounters.Item(PerfCounter_TotalProvisioned).rawvalue = e.UserState.Provisioned

                            Catch ex As Exception
                                Try
                                    FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\MigConsoleExceptions.txt", Now.ToString("s") & " - " & ex.Message & vbCrLf & ex.StackTrace & vbCrLf & vbCrLf, True)

                                Catch ex2 As Exception

                                End Try
                            End Try

                        End If

                        If Me.PerfCounters.ContainsKey(PerfCounter_TotalUsers) Then

                            Try

                                ' The TotalUsers counter carries the completed-migration count,
                                ' not a user total.
                                Me.PerfCounters.Item(PerfCounter_TotalUsers).rawvalue = e.UserState.MigrationCompleted

                            Catch ex As Exception
                                Try
                                    FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\MigConsoleExceptions.txt", Now.ToString("s") & " - " & ex.Message & vbCrLf & ex.StackTrace & vbCrLf & vbCrLf, True)

                                Catch ex2 As Exception

                                End Try
                            End Try

                        End If

                        If Me.PerfCounters.ContainsKey(PerfCounter_TotalFailed) Then

                            Try

                                Me.PerfCounters.Item(PerfCounter_TotalFailed).rawvalue = e.UserState.Failed

                            Catch ex As Exception
                                Try
                                    FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\MigConsoleExceptions.txt", Now.ToString("s") & " - " & ex.Message & vbCrLf & ex.StackTrace & vbCrLf & vbCrLf, True)

                                Catch ex2 As Exception

                                End Try
                            End Try

                        End If


                        If Me.PerfCounters.ContainsKey(PerfCounter_TotalThreads) Then

                            Try

                                ' The TotalThreads counter carries the Processing count.
                                Me.PerfCounters.Item(PerfCounter_TotalThreads).rawvalue = e.UserState.Processing

                            Catch ex As Exception
                                Try
                                    FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\MigConsoleExceptions.txt", Now.ToString("s") & " - " & ex.Message & vbCrLf & ex.StackTrace & vbCrLf & vbCrLf, True)

                                Catch ex2 As Exception

                                End Try
                            End Try

                        End If

                    End If

                    ' Stored after the comparison above, so a repeat of the same message skips the
                    ' bar update next time.
                    StatCounts.Text = e.UserState.StatsMsg

                    StatsChart.TitleBottom.Text = String.Empty


                Case Is = 5

                    DoMemgauge(e.UserState.Value, e.UserState.Desc)

                Case Is = 6

                    DophysicalMemoryGauge(e.UserState.Value, e.UserState.Value2, e.UserState.Desc)

                Case Is = 7

                Case Is = 8

                    DoMBMigGauge()

                Case Is = 9

                    DoMsgMigGauge()

                Case Is = 10

                Case Is = 11

                    ' For code 11, UserState must be a DataTable, or the cast fails into the outer
                    ' Catch.
                    DoChart(CType(e.UserState, System.Data.DataTable))

                Case Is = 22

                    If e.UserState IsNot Nothing Then


                        ' Codes 22 to 24 each write LastValue into a named cell of the grid row
                        ' that the update object carries. A Nothing state is ignored.
                        CType(e.UserState, UserPerfCounterUpdates).DataRow.SetCellValue("Percent Complete", CType(e.UserState, UserPerfCounterUpdates).LastValue)

                    End If

                Case Is = 23

                    If e.UserState IsNot Nothing Then


                        CType(e.UserState, UserPerfCounterUpdates).DataRow.SetCellValue("Total Active Items", CType(e.UserState, UserPerfCounterUpdates).LastValue)

                    End If

                Case Is = 24

                    If e.UserState IsNot Nothing Then


                        CType(e.UserState, UserPerfCounterUpdates).DataRow.SetCellValue("Total Active Processed", CType(e.UserState, UserPerfCounterUpdates).LastValue)

                    End If


                Case Is = 3

                Case Is = 4

            End Select


        Catch ex As Exception
            ' Each entry is a sortable timestamp, the message and the stack trace, followed by a
            ' blank line. A failure to write the log is swallowed.
            Try
                FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\MigConsoleExceptions.txt", Now.ToString("s") & " - " & ex.Message & vbCrLf & ex.StackTrace & vbCrLf & vbCrLf, True)

            Catch ex2 As Exception

            End Try

        End Try

    End Sub

    Private Sub BGWStats_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BGWStats.RunWorkerCompleted

        ' The timer is re-armed only here, so the next tick cannot come before this pass finishes.
        StatsTimer.Enabled = True

    End Sub

    Private Sub StatsTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles StatsTimer.Tick
        ' The timer is disabled first so that ticks do not pile up while the worker starts. Every
        ' later tick then uses a one-second interval.
        StatsTimer.Enabled = False

        StatsTimer.Interval = 1000

        If Not BGWStats.IsBusy Then

            BGWStats.RunWorkerAsync()

        Else
            ' If the worker is still busy, the timer is re-armed so the start is retried on the
            ' next tick.
            StatsTimer.Enabled = True
        End If

    End Sub

#End Region

#Region "Messages/Sec"

    ''' <summary>
    ''' Loops until cancellation is requested on the given worker, reporting code 565 for messages
    ''' per second and 566 for kilobits per second. Cancellation is checked once per pass, so
    ''' stopping can take about a second. The worker must report progress, or ReportProgress raises.
    ''' </summary>
    Private Sub DoMsgStats(ByVal bgw As System.ComponentModel.BackgroundWorker)


        While Not bgw.CancellationPending

            ' Both counters must be present. Otherwise zeros are reported for both codes.
            If Me.PerfCounters.ContainsKey(PerfCounterMessagesPerSec) AndAlso Me.PerfCounters.ContainsKey(PerfCounterKBitsPerSec) Then

                Dim sampleBeforeMessage As System.Diagnostics.CounterSample = Me.PerfCounters.Item(PerfCounterMessagesPerSec).NextSample

                Dim sampleBeforeKilo As System.Diagnostics.CounterSample = Me.PerfCounters.Item(PerfCounterKBitsPerSec).NextSample

                ' Both before-samples are taken, then one second passes, and each rate is computed
                ' from the change between its two samples.
                Thread.Sleep(1000)

                Dim sampleAfterMessage As System.Diagnostics.CounterSample = Me.PerfCounters.Item(PerfCounterMessagesPerSec).NextSample

                ' CounterSample.Calculate is shared, so the instance it is called through plays no
                ' part in the result.
                bgw.ReportProgress(565, Me.PerfCounters.Item(PerfCounterMessagesPerSec).NextSample.Calculate(sampleBeforeMessage, sampleAfterMessage))

                ' This after-sample is taken after the message report, so the kilobit window is
                ' slightly longer than one second.
                Dim sampleAfterKilo As System.Diagnostics.CounterSample = Me.PerfCounters.Item(PerfCounterKBitsPerSec).NextSample

                bgw.ReportProgress(566, Me.PerfCounters.Item(PerfCounterKBitsPerSec).NextSample.Calculate(sampleBeforeKilo, sampleAfterKilo))

                sampleBeforeMessage = New System.Diagnostics.CounterSample

                sampleAfterKilo = New System.Diagnostics.CounterSample

            Else

                bgw.ReportProgress(565, 0)

                bgw.ReportProgress(566, 0)

                ' Keeps the one-second pace when the counters are missing, so the loop does not
                ' spin.
                Thread.Sleep(1000)

            End If

            ' Yields the rest of the time slice before cancellation is checked again.
            Thread.Sleep(0)

        End While

    End Sub

#End Region


#End Region


End Class
