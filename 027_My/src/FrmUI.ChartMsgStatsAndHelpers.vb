' Handles housekeeping for the migration form: tearing down the shared performance counters,
' writing log lines locally and optionally mirroring them to an enterprise path, and replacing the
' migration package file on disk behind a backup copy. It also refreshes a progress pie chart from
' item counts and lets the borderless window be dragged by its header. A background worker samples
' the messages-per-second and kbits-per-second counters once a second and passes the rates to the
' UI thread through progress codes 565 and 566. The perf-counter methods share the _PerfCounters
' dictionary, and RenameMP updates _MigPackageFileLocation for later calls.
Imports ComponentFactory.Krypton.Toolkit

Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.IO
Imports System.Threading
Imports Ellerix
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon.EnumAndConstant
Imports System.Collections.Generic
Imports Infragistics.Win.UltraWinChart
Imports Infragistics.Win.UltraWinStatusBar

''' <summary>
''' Main UI of Application
''' </summary>
Partial Public Class FrmUI
    Inherits KryptonForm

    Public Delegate Sub CancelRequestedEventHandler()

    Public Delegate Sub UIReadyEventHandler()

    Public Enum QsEventTypes
        Initialized
        SourceProfileCreated
        TargetProfileCreated
        SourceExchangeLoggedOn
        TargetExchangeLoggedOn
        SourceMailboxConnected
        TargetMailboxConnected
        ChangedFolder
        CopiedMessage
        SkippedMessageDueToFilter
        CopiedAssociatedMessage
        ScrubbedTargetMessage
        SourceSessionCreated
        TargetSessionCreated
        ProcessingDelegate
        CopiedMailboxProperty
        CopiedFolderProperty
        CopiedSearchFolder
        BitsPerSecond
        MigrationCompleted
        RuleMigrationStatus
        FixCalendarItemError
        MailboxChangedRestart
    End Enum

    ''' <summary>
    ''' Walks _PerfCounters and removes each named instance other than "_Total" while holding an
    ''' EllerixMutex keyed by that instance name; any error during enumeration ends the walk
    ''' silently.
    ''' </summary>
    Private Sub CleanUpPerfCounters()
        Try
            Dim ht As IDictionaryEnumerator = _PerfCounters.GetEnumerator()
            While ht.MoveNext()
                Dim de As DictionaryEntry = ht.Current
                Dim pc As PerformanceCounter = de.Value
                If pc IsNot Nothing Then
                    Try
                        If pc.InstanceName <> String.Empty AndAlso pc.InstanceName <> "_Total" Then
                            Using mx As New EllerixMutex("Ellerix.Remove." & pc.InstanceName)
                                pc.RemoveInstance()
                            End Using
                        End If
                    Catch
                    End Try
                    ' Close and Dispose still run when RemoveInstance fails, because the inner Try
                    ' swallows that error.
                    pc.Close()
                    pc.Dispose()
                End If
            End While
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The local log file is always written first; mirroring runs only when enterprise logging is
    ''' on and the path is set. With a remote filename the line is appended there; otherwise the
    ''' whole local log is copied over its counterpart in "Migration Logs", overwriting it.
    ''' </summary>
    Private Sub WriteToLog(Message As String)
        Try
            File.AppendAllText(logFileName, Message & vbCrLf)
        Catch
        End Try

        If _UseEnterpriseLogsPath Then
            If _EnterpriseLogsPath <> String.Empty Then
                Try
                    If _RemoteLogFilename <> String.Empty Then
                        File.AppendAllText(_RemoteLogFilename, Message & vbCrLf)
                    Else
                        File.Copy(logFileName, _EnterpriseLogsPath & "\Migration Logs\" & Path.GetFileName(logFileName), True)
                    End If
                Catch ex As Exception
                    File.AppendAllText(logFileName, "Could not copy log entry to " & _RemoteLogFilename & ". Error: " & ex.ToString & vbCrLf)
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Saves _Migpackage under FileName while keeping the current package as a ".bak" until the new
    ''' save succeeds. An empty FileName does nothing.
    ''' </summary>
    Private Sub RenameMP(FileName As String, ForceToBottomOfQueue As Boolean)

        If FileName <> String.Empty Then
            Dim fi As New FileInfo(_MigPackageFileLocation)

            'Rename the original MP file so we are not corrupting the original in case the save fails
            Try
                If File.Exists(_MigPackageFileLocation & ".bak") Then
                    File.Delete(_MigPackageFileLocation & ".bak")
                End If
                If File.Exists(FileName) Then
                    File.Delete(FileName)
                End If
                ' If the backup move fails, the fallback saves first and only then deletes the
                ' source, or else just renames the source to FileName. The save below then runs
                ' again, and deleting a missing ".bak" does not throw.
                fi.MoveTo(_MigPackageFileLocation & ".bak")
            Catch ex As Exception
                'Bad thing happened.  So what do we do?
                Try
                    'no backup could be made, so save first and only then delete the source file
                    _Migpackage.SaveToFile(FileName)
                    fi.Delete()
                Catch ex1 As Exception
                    Try
                        'still couldn't delete it?  ok, then rename it directly to the new filename.
                        fi.MoveTo(FileName)
                    Catch ex2 As Exception
                        'Ok, can't do anything now, the file is locked and this shouldn't happen.
                        Exit Sub
                    End Try
                End Try
            End Try

            'now write the new file to disk
            Try
                _Migpackage.SaveToFile(FileName)
                File.Delete(_MigPackageFileLocation & ".bak")
            Catch ex As Exception
                'Ok, save failed, so we rename the original back to what it was and then stop
                Try
                    Dim fi2 As New FileInfo(_MigPackageFileLocation & ".bak")
                    ' The backup is restored under FileName rather than the old location, so the
                    ' package ends up under the new name either way.
                    fi2.MoveTo(FileName)
                Catch ex2 As Exception
                    Exit Sub
                End Try
            End Try

            'Try to touch the file to set its last modified time so it doesn't get picked right back up again
            Try
                File.SetLastWriteTime(FileName, DateTime.Now)
            Catch
            End Try

            If ForceToBottomOfQueue Then
                Dim justFilename As String = Path.GetFileName(FileName)
                ' The prefix check stops repeated calls from stacking the prefix. Example:
                ' "C:\q\pkg.mp" becomes "C:\q\" & prefix & "pkg.mp", and "pkg.dat" moves to the
                ' matching prefixed ".dat".
                If Not justFilename.StartsWith(BottomOfQueuePrefix) Then
                    Dim botQueueFileName As String = Path.GetDirectoryName(FileName) & "\" & BottomOfQueuePrefix & justFilename
                    ' The companion ".dat" is moved first and must exist, or File.Move throws
                    ' before the package itself is renamed.
                    File.Move(Path.ChangeExtension(FileName, "dat"), Path.ChangeExtension(botQueueFileName, "dat"))
                    File.Move(FileName, botQueueFileName)
                    _MigPackageFileLocation = botQueueFileName
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the three-row Label/Value table in place. Example: 200 total, 150 processed and 10
    ''' skipped give 75, 5 and a remaining 20, and the percent-complete counter gets 80.
    ''' </summary>
    Private Sub DoChart(TotalItems As Integer, ItemsProcessed As Integer, ItemsSkipped As Integer)
        Try
            StatsChart.SuspendLayout()
            statsChartData.Rows.Clear()
            If Not statsChartData.Columns.Contains("Label") Then statsChartData.Columns.Add("Label", GetType(String))
            If Not statsChartData.Columns.Contains("Value") Then statsChartData.Columns.Add("Value", GetType(Integer))
            ' A zero TotalItems yields NaN or Infinity here instead of an exception. Converting
            ' that to Long or into the Integer column throws, so the Catch path charts zeros.
            Dim migPer As Double = CDbl(ItemsProcessed) / CDbl(TotalItems) * 100.0R
            Dim SkpPer As Double = 0 ' = ItemsSkipped/CDouble(TotalItems) * 100
            ' Not has lower precedence than =, so this reads as Not (CBool(x) = False) and is true
            ' only for a nonzero skip count.
            If Not CBool(ItemsSkipped) = False Then
                SkpPer = CDbl(ItemsSkipped) / CDbl(TotalItems) * 100.0R
            End If
            Dim rempercent = 100 - (migPer + SkpPer) ' = 100-(migrated+skipped)
            If _PerfcountersInstalled AndAlso _PerfCounters IsNot Nothing AndAlso _PerfCounters.ContainsKey(PerfCounter_PercentComplete) Then
                CType(_PerfCounters(PerfCounter_PercentComplete), PerformanceCounter).RawValue = CLng(migPer + SkpPer)
            End If

            statsChartData.Rows.Add(MigPct, migPer)
            statsChartData.Rows.Add(RemPct, rempercent)
            statsChartData.Rows.Add(SkpPct, SkpPer)

            ' Zero stops small slices, such as a few skipped items, from being folded into an
            ' Others category.
            StatsChart.PieChart.OthersCategoryPercent = 0

            ' Binding happens only on the first call. Later calls refill the same bound table, so
            ' the chart follows without rebinding.
            If StatsChart.DataSource Is Nothing Then
                StatsChart.DataSource = statsChartData
                StatsChart.DataBind()
                StatsChart.TitleBottom.Text = String.Empty
            End If

        Catch
            statsChartData.Rows.Add(MigPct, 0)
            statsChartData.Rows.Add(RemPct, 0)
            statsChartData.Rows.Add(SkpPct, 0)


            StatsChart.PieChart.OthersCategoryPercent = 0

            If StatsChart.DataSource Is Nothing Then
                StatsChart.DataSource = statsChartData
                StatsChart.DataBind()
                StatsChart.TitleBottom.Text = String.Empty
            End If

        Finally
            StatsChart.ResumeLayout()
        End Try
    End Sub

    Private Sub StatsChart_ChartDrawItem(sender As Object, e As Infragistics.UltraChart.Shared.Events.ChartDrawItemEventArgs) Handles StatsChart.ChartDrawItem
    End Sub

    ''' <summary>
    ''' Releasing capture and sending a non-client left-button-down on the caption makes Windows
    ''' drag the borderless form as if its title bar was grabbed. Clicks on header ButtonSpecAny
    ''' buttons are excluded so those buttons still work.
    ''' </summary>
    Private Sub headerMain_MouseDown(sender As Object, e As MouseEventArgs) Handles headerMain.MouseDown
        If e.Button = MouseButtons.Left Then
            If Not (TypeOf (sender) Is ButtonSpecAny) Then
                ReleaseCapture()
                SendMessage(Me.Handle, WM_NCLBUTTONDOWN, HT_CAPTION, 0)
            End If

        End If
    End Sub

    ''' <summary>
    ''' "Min" hides the form and stores False in the AppDomain's "Ellerix.MailboxUI.Present" slot,
    ''' and "pin" toggles TopMost.
    ''' </summary>
    Private Sub UltraStatusBar1_ButtonClick(sender As Object, e As PanelEventArgs) Handles UltraStatusBar1.ButtonClick
        Select Case e.Panel.Key
            Case "Min"
                Visible = False
                AppDomain.CurrentDomain.SetData("Ellerix.MailboxUI.Present", False)

            Case "pin"
                If TopMost Then
                    TopMost = False
                Else
                    TopMost = True
                End If
        End Select

    End Sub

    Private Sub MsgPerSec_DoWork(sender As Object, e As DoWorkEventArgs) Handles MsgPerSec.DoWork
        'Note that this thread by its nature is Thread Safe
        Thread.CurrentThread.Name = "MSGperSec Thread"
        Call DoMsgStats(CType(sender, BackgroundWorker))
    End Sub

    ''' <summary>
    ''' Loops until cancellation. Each pass takes two samples one second apart and reports the rate,
    ''' using 565 and 566 as channel tags rather than percentages. The kbits sample pair spans the
    ''' first report as well, so its window is slightly over a second. When either counter is
    ''' missing, zeros are reported once a second.
    ''' </summary>
    Private Sub DoMsgStats(bgw As BackgroundWorker)
        Do Until bgw.CancellationPending
            If PerfCounters.ContainsKey(PerfCounterMessagesPerSec) AndAlso PerfCounters.ContainsKey(PerfCounterKBitsPerSec) Then
                Dim MS As CounterSample = PerfCounters(PerfCounterMessagesPerSec).NextSample
                Dim KB As CounterSample = PerfCounters(PerfCounterKBitsPerSec).NextSample
                System.Threading.Thread.Sleep(1000)
                Dim MS2 As CounterSample = PerfCounters(PerfCounterMessagesPerSec).NextSample
                ' CounterSample.Calculate is Shared, so the extra NextSample only supplies the
                ' call expression; the rate comes from MS and MS2.
                bgw.ReportProgress(565, PerfCounters(PerfCounterMessagesPerSec).NextSample.Calculate(MS, MS2))
                Dim KB2 As CounterSample = PerfCounters(PerfCounterKBitsPerSec).NextSample
                bgw.ReportProgress(566, PerfCounters(PerfCounterKBitsPerSec).NextSample.Calculate(KB, KB2))
            Else
                bgw.ReportProgress(565, 0)
                bgw.ReportProgress(566, 0)
                Thread.Sleep(1000)
            End If
            ' Sleep(0) yields the rest of the time slice before the cancellation check.
            Thread.Sleep(0)
        Loop
    End Sub

    ''' <summary>
    ''' Runs on the UI thread. It keeps the highest rates seen in MsgSecHigh and BtSecHigh and
    ''' drives the two gauges through SetPoint.
    ''' </summary>
    Private Sub MsgPerSec_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles MsgPerSec.ProgressChanged
        Select Case e.ProgressPercentage
            Case 565
                If MsgSecHigh < e.UserState Then
                    MsgSecHigh = CSng(e.UserState)
                End If
                MessagePerSec.SetPoint = CType(e.UserState, Int32)

            Case 566
                If BtSecHigh < e.UserState Then
                    BtSecHigh = CSng(e.UserState)
                End If
                kbitspersec.SetPoint = CType(e.UserState, Int32)
        End Select
    End Sub

    ''' <summary>
    ''' Acquires a named system mutex in its constructor and releases it on Dispose, so a Using
    ''' block serialises its body across threads and processes that use the same name.
    ''' </summary>
    Private Class MutexThis
        Implements IDisposable
        Private disposedValue As Boolean = False        ' To detect redundant calls

        Private m As Mutex

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    If m IsNot Nothing Then
                        Try
                            ' ReleaseMutex throws if this thread does not own the mutex; the error
                            ' is swallowed so Close still runs.
                            m.ReleaseMutex()
                        Catch
                        End Try
                        m.Close()
                    End If
                End If
            End If
            Me.disposedValue = True
        End Sub

#Region " IDisposable Support "
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

        Public Sub New(Name As String)
            Try
                ' Backslash separates kernel-object namespaces in mutex names, so both ":" and "\"
                ' become "_"; for example "C:\a" becomes "C__a".
                Name = Name.Replace(":", "_").Replace("\", "_")
                m = New Mutex(False, Name)
                If m IsNot Nothing Then
                    ' WaitOne blocks until the mutex is free. When it throws
                    ' AbandonedMutexException, the mutex has still been acquired, so swallowing it
                    ' leaves this instance as the owner.
                    m.WaitOne()
                End If
            Catch ex As AbandonedMutexException
            End Try
        End Sub

    End Class

End Class
