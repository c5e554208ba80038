' Part of the main console form: it lays out the migration grid for each named view, toggles the
' key statistics panel, refreshes the views, removes selected objects from the migration and runs
' the counts-and-stats background work. A view change hides or shows columns and puts a single
' condition on the "gridstate" column filter, so each view is a filtered slice of the same rows.
' Removal and refresh both pause DispatchTimer and restore its saved state afterwards, so its tick
' cannot run while object files are being marked, renamed or rebound. Removal ends with a full
' refresh, so renamed objects reappear under their new state. Background failures go to
' MigConsoleExceptions.txt beside the executable instead of being raised.
Imports System.ComponentModel
Imports System.ServiceModel
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.IO
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.Utilities
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win
Imports Infragistics.Documents.Excel
Imports Infragistics.Win.UltraWinToolbars
Imports Ellerix.TORRADORCommon.DistributedMigration.Logging
Imports PSProxyClient
Imports System.Threading
Imports Ellerix.O365.ImSOnlineProxy
Imports Infragistics.Win.UltraWinChart
Imports Infragistics.UltraChart.Resources.Appearance
Imports Infragistics.UltraChart.Shared.Styles
Imports Ellerix.TORRADORCommon.DistributedMigration
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports ComponentFactory.Krypton.Toolkit
Imports System.Drawing.Design
Imports Infragistics.Win.UltraWinDataSource
Imports System.Drawing.Drawing2D

Partial Public Class FrmNewConsole
    Inherits KryptonForm

    ''' <summary>
    ''' Rebuilds the grid only when View differs from the last view laid out; a repeat call for the
    ''' same view just re-sorts and re-filters. _doingGridLayout is True for the whole call and is
    ''' cleared in Finally, even when the empty Catch swallows an exception.
    ''' </summary>
    Private Sub DoGridLayoutActual(View As String)
        Try
            _doingGridLayout = True
            Me.UltraGrid1.SuspendLayout()
            Me.UltraGrid1.SuspendRowSynchronization()
            ' A new view first resets to a baseline: "Start Time" shown, every statistics column
            ' hidden, selection cleared, single-column header sorting, row filtering off and user
            ' filters cleared. The Select Case then shows only the columns that view needs.
            If View <> _lastProcessedView Then

                DoGridAutoCellExpand()
                UltraGrid1.DisplayLayout.Bands(0).Columns("Start Time").Hidden = False

                UltraGrid1.DisplayLayout.Bands(0).Columns("Bytes Migrated").Hidden = True
                UltraGrid1.DisplayLayout.Bands(0).Columns("Items Migrated").Hidden = True
                UltraGrid1.DisplayLayout.Bands(0).Columns("Items Skipped").Hidden = True
                UltraGrid1.DisplayLayout.Bands(0).Columns("Total Mailbox Size").Hidden = True
                UltraGrid1.DisplayLayout.Bands(0).Columns("Status").Hidden = True
                UltraGrid1.DisplayLayout.Bands(0).Columns("Total Migration Time").Hidden = True
                UltraGrid1.DisplayLayout.Bands(0).Columns("Completed Time").Hidden = True
                UltraGrid1.DisplayLayout.Bands(0).Columns("MaxMBPS").Hidden = True
                UltraGrid1.DisplayLayout.Bands(0).Columns("AvgMBPS").Hidden = True
                UltraGrid1.DisplayLayout.Bands(0).Columns("Percent Complete").Hidden = True
                UltraGrid1.DisplayLayout.Bands(0).Columns("Total Active Items").Hidden = True
                UltraGrid1.DisplayLayout.Bands(0).Columns("Total Active Processed").Hidden = True
                UltraGrid1.DisplayLayout.Bands(0).Columns("Total Active Size").Hidden = True
                UltraGrid1.DisplayLayout.Bands(0).Columns("EstTimeToComplete").Hidden = True
                UltraGrid1.DisplayLayout.Bands(0).Columns("MsgPerSecAVG").Hidden = True
                UltraGrid1.DisplayLayout.Bands(0).Columns("MsgPerSec").Hidden = True
                UltraGrid1.DisplayLayout.Bands(0).Columns("LastErrorTime").Hidden = True
                UltraGrid1.DisplayLayout.Bands(0).Columns("LastErrorMessage").Hidden = True

                UltraGrid1.Selected.Rows.Clear()
                DoSelectedLabelUpdate()
                Me.UserProps.Visible = False
                Me.UltraGrid1.DisplayLayout.Override.HeaderClickAction = HeaderClickAction.SortSingle
                Me.UltraGrid1.DisplayLayout.Override.AllowRowFiltering = DefaultableBoolean.False
                Me.UltraGrid1.DisplayLayout.Bands(0).ColumnFilters.ClearAllFilters()
                _IsGridFiltered = False


                ' _ViewActiveEnabled is True only after "View Active" is laid out. Clearing the
                ' gridstate conditions here leaves exactly one condition once a case adds its own.
                Me._ViewActiveEnabled = False
                Me.UltraGrid1.Rows.ColumnFilters("gridstate").FilterConditions.Clear()
                Select Case View
                    ' "View All" is the only view that keeps every state except Removed, using
                    ' DoesNotContain rather than Equals. It sorts ascending on FileKey without
                    ' grouping, and header clicks select columns instead of sorting.
                    Case "View All"
                        UltraGrid1.DisplayLayout.Bands(0).Columns("Status").Hidden = False
                        Me.MainHeader.Text = "Management View (All)"
                        Me.UltraGrid1.DisplayLayout.Override.HeaderClickAction = HeaderClickAction.Select
                        UltraGrid1.DisplayLayout.Bands(0).SortedColumns.Clear()
                        UltraGrid1.DisplayLayout.Bands(0).SortedColumns.Add(Me.UltraGrid1.DisplayLayout.Bands(0).Columns("FileKey"), False, False)
                        Me.UltraGrid1.Rows.ColumnFilters("gridstate").FilterConditions.Add(FilterComparisionOperator.DoesNotContain, GridState.Removed)
                    Case "View Active"
                        MainHeader.Text = "Management View (Active)"
                        ' Active rows show progress and throughput columns; the auto-resize calls
                        ' fit each column to its current cell text, which changes as live values
                        ' update.
                        UltraGrid1.DisplayLayout.Bands(0).Columns("Percent Complete").Hidden = False

                        UltraGrid1.DisplayLayout.Bands(0).Columns("Total Active Items").Hidden = False
                        UltraGrid1.DisplayLayout.Bands(0).Columns("Total Active Processed").Hidden = False

                        UltraGrid1.DisplayLayout.Bands(0).Columns("EstTimeToComplete").Hidden = False
                        UltraGrid1.DisplayLayout.Bands(0).Columns("EstTimeToComplete").PerformAutoResize()

                        UltraGrid1.DisplayLayout.Bands(0).Columns("MsgPerSecAVG").Hidden = False
                        UltraGrid1.DisplayLayout.Bands(0).Columns("MsgPerSecAVG").PerformAutoResize()

                        UltraGrid1.DisplayLayout.Bands(0).Columns("MsgPerSec").Hidden = False
                        UltraGrid1.DisplayLayout.Bands(0).Columns("MsgPerSec").PerformAutoResize()

                        UltraGrid1.DisplayLayout.Bands(0).Columns("Total Active Size").Hidden = False
                        UltraGrid1.DisplayLayout.Bands(0).Columns("Total Active Size").PerformAutoResize()
                        Me.UltraGrid1.Rows.ColumnFilters("gridstate").FilterConditions.Add(FilterComparisionOperator.Equals, GridState.Active)
                        Me._ViewActiveEnabled = True
                    ' Like every view except "View All" and "View Active", the views from here on
                    ' call EnableGridFiltering after setting the gridstate condition.
                    Case "View Completed"
                        MainHeader.Text = "Management View (Completed)"
                        UltraGrid1.DisplayLayout.Bands(0).Columns("Bytes Migrated").Hidden = False
                        UltraGrid1.DisplayLayout.Bands(0).Columns("Items Migrated").Hidden = False
                        UltraGrid1.DisplayLayout.Bands(0).Columns("Items Skipped").Hidden = False
                        UltraGrid1.DisplayLayout.Bands(0).Columns("Total Active Items").Hidden = False
                        UltraGrid1.DisplayLayout.Bands(0).Columns("Total Migration Time").Hidden = False
                        UltraGrid1.DisplayLayout.Bands(0).Columns("Completed Time").Hidden = False
                        UltraGrid1.DisplayLayout.Bands(0).Columns("MaxMBPS").Hidden = False
                        UltraGrid1.DisplayLayout.Bands(0).Columns("AvgMBPS").Hidden = False
                        Me.UltraGrid1.Rows.ColumnFilters("gridstate").FilterConditions.Add(FilterComparisionOperator.Equals, GridState.Completed)
                        EnableGridFiltering()
                    Case "View Failed"
                        MainHeader.Text = "Management View (Failed)"

                        UltraGrid1.DisplayLayout.Bands(0).Columns("Completed Time").Hidden = False

                        UltraGrid1.DisplayLayout.Bands(0).Columns("LastErrorTime").Hidden = False
                        UltraGrid1.DisplayLayout.Bands(0).Columns("LastErrorMessage").Hidden = False
                        UltraGrid1.Rows.ColumnFilters("gridstate").FilterConditions.Add(FilterComparisionOperator.Equals, GridState.Failed)
                        EnableGridFiltering()
                    Case "Provisioned"
                        MainHeader.Text = "Management View (Provisioned)"
                        Me.UltraGrid1.Rows.ColumnFilters("gridstate").FilterConditions.Add(FilterComparisionOperator.Equals, GridState.Provisioned)
                        EnableGridFiltering()
                    Case "View Pending"
                        MainHeader.Text = "Management View (Pending)"
                        Me.UltraGrid1.Rows.ColumnFilters("gridstate").FilterConditions.Add(FilterComparisionOperator.Equals, GridState.Pending)
                        EnableGridFiltering()
                    ' Rows whose gridstate is StageOneComplete are listed under the "Backfill
                    ' Ready" header with the same completion columns as "View Completed", plus
                    ' Status.
                    Case "ViewStageOne"
                        MainHeader.Text = "Management View (Backfill Ready)"

                        UltraGrid1.DisplayLayout.Bands(0).Columns("Bytes Migrated").Hidden = False
                        UltraGrid1.DisplayLayout.Bands(0).Columns("Items Migrated").Hidden = False
                        UltraGrid1.DisplayLayout.Bands(0).Columns("Items Skipped").Hidden = False
                        UltraGrid1.DisplayLayout.Bands(0).Columns("Status").Hidden = False
                        UltraGrid1.DisplayLayout.Bands(0).Columns("Total Migration Time").Hidden = False
                        UltraGrid1.DisplayLayout.Bands(0).Columns("Completed Time").Hidden = False
                        UltraGrid1.DisplayLayout.Bands(0).Columns("MaxMBPS").Hidden = False
                        UltraGrid1.DisplayLayout.Bands(0).Columns("AvgMBPS").Hidden = False
                        Me.UltraGrid1.Rows.ColumnFilters("gridstate").FilterConditions.Add(FilterComparisionOperator.Equals, GridState.StageOneComplete)
                        EnableGridFiltering()
                    ' This case string must match the caller's text exactly as spelled. A View
                    ' that matches no case keeps the baseline columns with no gridstate condition
                    ' and is still recorded below.
                    Case "View Rmoved"
                        MainHeader.Text = "Management View (Removed from migration)"
                        UltraGrid1.DisplayLayout.Bands(0).Columns("Start Time").Hidden = True
                        Me.UltraGrid1.Rows.ColumnFilters("gridstate").FilterConditions.Add(FilterComparisionOperator.Equals, GridState.Removed)
                        EnableGridFiltering()
                End Select
                ' Reached only if the layout steps did not throw. After an exception the old view
                ' stays recorded, so the next call for the same view redoes the full layout.
                _lastProcessedView = View
            Else
                ' Same view again: rows whose gridstate changed move in or out of the view without
                ' resetting columns. "View All" also re-applies its FileKey sort,
                ' RefreshSort(False) leaving the sort columns themselves unchanged.
                If View = "View All" Then
                    UltraGrid1.DisplayLayout.Bands(0).SortedColumns.RefreshSort(False)
                    UltraGrid1.DisplayLayout.RefreshFilters()

                Else
                    UltraGrid1.DisplayLayout.RefreshFilters()
                End If
            End If
        Catch Ex As Exception
        Finally
            ' Runs on every path, so layout and row synchronization are always resumed after the
            ' Suspend calls at the top.
            Me.UltraGrid1.ResumeLayout()
            Me.UltraGrid1.ResumeRowSynchronization()
            _doingGridLayout = False
        End Try
    End Sub

    Private Sub HideKeyStatisticsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles HideKeyStatisticsToolStripMenuItem.Click
        DoHideKeyStats()
    End Sub

    ''' <summary>
    ''' The menu item's text is the only record of the panel's state, so the compared string and
    ''' both assigned strings must stay identical, including the "&amp;" mnemonic.
    ''' </summary>
    Private Sub DoHideKeyStats()
        If Me.HideKeyStatisticsToolStripMenuItem.Text = "&Hide Key Statistics" Then
            Me.keystatsPanel.Visible = False
            Me.HideKeyStatisticsToolStripMenuItem.Text = "&Show Key Statistics"
        Else
            Me.keystatsPanel.Visible = True
            Me.HideKeyStatisticsToolStripMenuItem.Text = "&Hide Key Statistics"
        End If
    End Sub

    ''' <summary>
    ''' Saves the timer's Enabled value instead of forcing it on afterwards, so a caller that
    ''' already paused the timer keeps it paused until it restores its own saved value. With doFull
    ''' the grid is also rebound to its data source after DoUIViews.
    ''' </summary>
    Private Sub RefreshAllViews(Optional doFull As Boolean = False)
        Dim Timer2TickEnableState As Boolean = Me.DispatchTimer.Enabled
        Me.DispatchTimer.Enabled = False
        Me.DataChanged = True


        Me.DoUIViews(Refreshmode.ModeDefault, "", Nothing)

        If doFull Then
            Me.UltraGrid1.DataBind()
        End If
        Me.DispatchTimer.Enabled = Timer2TickEnableState
        DoSelectedLabelUpdate()
    End Sub
    ''' <summary>
    ''' A manual refresh runs CleanActive before the full refresh and rebind.
    ''' </summary>
    Private Sub RefreshAllViews_Click(sender As Object, e As EventArgs) Handles RefreshAllViewsToolStripMenuItem.Click
        CleanActive()
        RefreshAllViews(True)
    End Sub
    ''' <summary>
    ''' Opens the Event Viewer console with "/s". Dispose releases only this Process object; the
    ''' viewer itself keeps running.
    ''' </summary>
    Private Sub LaunchWindowsEventViewerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LaunchWindowsEventViewerToolStripMenuItem.Click
        Dim proc = New System.Diagnostics.Process()
        proc.StartInfo.Arguments = "/s"
        proc.StartInfo.FileName = "eventvwr.msc"
        proc.Start()
        proc.Dispose()
    End Sub


    ''' <summary>
    ''' The If relies on a nonzero row count converting to True, so nothing happens with no
    ''' selection. The warning prompt is chosen from the first selected row's State only, and
    ''' answering No exits before the timer or any file is touched.
    ''' </summary>
    Private Sub TSRemoveFromMigrationToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TSRemoveFromMigrationToolStripMenuItem.Click
        If UltraGrid1.Selected.Rows.Count Then
            Dim errors As New List(Of Exception)

            Select Case Me.UltraGrid1.Selected.Rows(0).Cells("State").Value.ToString
                Case "Provisioned"
                    If MsgBox("The following " & UltraGrid1.Selected.Rows.Count.ToString & " object(s) have already been provisioned on the target Exchange system. Are you sure you want to remove object(s) from the batch?", MsgBoxStyle.YesNo, "Remove from batch warning") = vbNo Then
                        Exit Sub
                    End If
                Case "Cutover stage complete, ready for backfill pass"
                    If MsgBox("The following " & UltraGrid1.Selected.Rows.Count.ToString & " object(s) are pending a backfill of it's remaining mailbox content, if you remove object(s) from the batch now, any mailbox content that was not part of the cutover pass will not be migrated to the target. Are you sure you want to remove object(s) from the batch?", MsgBoxStyle.YesNo, "Remove from batch warning") = vbNo Then
                        Exit Sub
                    End If
            End Select
            ' The timer is paused for the whole removal and restored at the very end, after the
            ' refresh.
            Dim Timer2TickEnableState As Boolean = Me.DispatchTimer.Enabled


            Me.DispatchTimer.Enabled = False
            ' With one row, errors are shown at once in message boxes; with several, they are
            ' collected in errors and reported once as a count.
            If UltraGrid1.Selected.Rows.Count = 1 Then

                'All Good lets kick it.
                Dim removedFlagWritten As Boolean = False
                Dim JustFileName As String = String.Empty
                Try
                    ' The Tag cell holds the object's file path, and its extension is the object's
                    ' current state. Example: Tag "D:\batch\obj1.q" gives the properties file
                    ' "D:\batch\obj1.dat", stored original state ".q", and the new name
                    ' "D:\batch\obj1.RemovedFromMigration".
                    JustFileName = System.IO.Path.GetFileNameWithoutExtension(CType(UltraGrid1.Selected.Rows(0).Cells("Tag").Value, String))
                    ' If the file no longer exists under its current name, nothing is marked or
                    ' renamed and only the warning is shown.
                    If File.Exists(CType(UltraGrid1.Selected.Rows(0).Cells("Tag").Value, String)) Then
                        Using P As New FileProps(Path.GetDirectoryName(CType(UltraGrid1.Selected.Rows(0).Cells("Tag").Value, String)) & "\" & JustFileName & ".dat", False)

                            ' The .dat is marked and written before the rename. removedFlagWritten records that the
                            ' write succeeded, so a failed rename can undo the marks.
                            P.GetDatafromFile(False)
                            P.SetProp("RemovedFromMigration", True)
                            P.SetProp("RemovedFromMigrationOriginalState", Path.GetExtension(CType(UltraGrid1.Selected.Rows(0).Cells("Tag").Value, String)))
                            P.WriteDataToFIle()
                            removedFlagWritten = True
                        End Using
                        ' The rename runs after the Using block has disposed the FileProps. If
                        ' File.Move throws, for example because the target name already exists,
                        ' the Catch below removes the marks written above.
                        File.Move(CType(UltraGrid1.Selected.Rows(0).Cells("Tag").Value, String), Path.GetDirectoryName(CType(UltraGrid1.Selected.Rows(0).Cells("Tag").Value, String)) & "\" & JustFileName & ".RemovedFromMigration")
                    Else
                        MsgBox("The user could not be removed from the migration. It may have already been dispatched or started.", MsgBoxStyle.Exclamation, "Cant remove from migration")
                    End If
                Catch ex As Exception
                    ' Rollback reloads the .dat and removes each mark only if present, then
                    ' rewrites it. If the rollback itself fails, the original exception ex, not
                    ' ex2, is appended to the log file with a sortable timestamp, and a failure to
                    ' log is ignored.
                    If removedFlagWritten = True Then
                        Try
                            Using P As New FileProps(Path.GetDirectoryName(CType(UltraGrid1.Selected.Rows(0).Cells("Tag").Value, String)) & "\" & JustFileName & ".dat", False)
                                P.GetDatafromFile(False)
                                If P.HasProp("RemovedFromMigration") = True Then
                                    P.RemoveProp("RemovedFromMigration")
                                End If
                                If P.HasProp("RemovedFromMigrationOriginalState") = True Then
                                    P.RemoveProp("RemovedFromMigrationOriginalState")
                                End If
                                P.WriteDataToFIle()

                            End Using
                        Catch ex2 As Exception
                            Try
                                FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\MigConsoleExceptions.txt", Now.ToString("s") & " - " & ex.Message & vbCrLf & ex.StackTrace & vbCrLf & vbCrLf, True)
                            Catch
                            End Try
                        End Try
                    End If
                    ' Shown whether or not the rollback succeeded, so the .dat may still carry the
                    ' marks when this appears.
                    MsgBox("The user could not be removed from the migration due to an error: " & ex.ToString, MsgBoxStyle.Critical, "Error removing user")
                End Try

            Else
                ' Each row is handled in its own Try, so one failing row does not stop the rest.
                ' The cursor read from Cursor.Current is restored to the form after the loop.
                Dim originalCursor As System.Windows.Forms.Cursor
                originalCursor = System.Windows.Forms.Cursor.Current
                Me.Cursor = Cursors.WaitCursor
                For Each row As UltraGridRow In UltraGrid1.Selected.Rows
                    Dim removedFlagWritten As Boolean = False
                    Dim JustFileName As String = String.Empty
                    Try
                        JustFileName = System.IO.Path.GetFileNameWithoutExtension(CType(row.Cells("Tag").Value, String))
                        If File.Exists(CType(row.Cells("Tag").Value, String)) Then
                            Using P As New FileProps(Path.GetDirectoryName(CType(row.Cells("Tag").Value, String)) & "\" & JustFileName & ".dat", False)

                                P.GetDatafromFile(False)
                                P.SetProp("RemovedFromMigration", True)
                                P.SetProp("RemovedFromMigrationOriginalState", Path.GetExtension(CType(row.Cells("Tag").Value, String)))
                                P.WriteDataToFIle()
                                removedFlagWritten = True
                            End Using
                            File.Move(CType(row.Cells("Tag").Value, String), Path.GetDirectoryName(CType(row.Cells("Tag").Value, String)) & "\" & JustFileName & ".RemovedFromMigration")
                        Else
                            ' A missing file counts as one failed object in the summary instead of
                            ' opening a message box per row.
                            errors.Add(New Exception("The user could not be removed from the migration. It may have already been dispatched or started."))
                        End If
                    Catch ex As Exception
                        If removedFlagWritten = True Then
                            Try
                                Using P As New FileProps(Path.GetDirectoryName(CType(row.Cells("Tag").Value, String)) & "\" & JustFileName & ".dat", False)
                                    P.GetDatafromFile(False)
                                    If P.HasProp("RemovedFromMigration") = True Then
                                        P.RemoveProp("RemovedFromMigration")
                                    End If
                                    If P.HasProp("RemovedFromMigrationOriginalState") = True Then
                                        P.RemoveProp("RemovedFromMigrationOriginalState")
                                    End If
                                    P.WriteDataToFIle()

                                End Using
                            Catch ex2 As Exception
                                Try
                                    FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\MigConsoleExceptions.txt", Now.ToString("s") & " - " & ex.Message & vbCrLf & ex.StackTrace & vbCrLf & vbCrLf, True)
                                Catch
                                End Try
                            End Try
                        End If
                        errors.Add(New Exception("The user could not be removed from the migration due to an error: " & ex.ToString))
                    End Try
                Next
                Me.Cursor = originalCursor
            End If
            ' Only multi-row removals get the summary; single-row failures were already reported
            ' above.
            If UltraGrid1.Selected.Rows.Count > 1 Then


                If errors.Count Then
                    MsgBox("A total of " & errors.Count.ToString() & " object(s) could not be removed from the migration batch. The object(s) may have already been dispatched or started already. Please review and try again.", MsgBoxStyle.Critical, "Remove objects from migration")
                End If
            End If
            ' The rebind picks up the renamed files. Since RefreshAllViews saved and restored a
            ' disabled timer, the timer is re-enabled only here, from the value saved before any
            ' file was changed.
            RefreshAllViews(True)
            Me.DispatchTimer.Enabled = Timer2TickEnableState
        End If
    End Sub

    ''' <summary>
    ''' Runs on a BackgroundWorker thread. The thread is named only when unnamed because a Thread's
    ''' Name can be set once, and pool threads may be reused. Exceptions are logged and not
    ''' rethrown, so the worker's completion sees no error.
    ''' </summary>
    Private Sub BGWStats_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BGWStats.DoWork
        Try
            If Thread.CurrentThread.Name Is Nothing Then Thread.CurrentThread.Name = "CountsAndStats Thread"
            DoCountsAndStats(True, sender)
        Catch ex As Exception
            Try
                FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\MigConsoleExceptions.txt", Now.ToString("s") & " - " & ex.Message & vbCrLf & ex.StackTrace & vbCrLf & vbCrLf, True)
            Catch
            End Try
        End Try
    End Sub

End Class
