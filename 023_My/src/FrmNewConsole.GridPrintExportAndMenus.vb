' These are the console form's grid handlers. They print the grid through a preview with a custom
' header and footer, export it to a file, show a right-click menu and select all rows on Ctrl+A.
' They also route toolbar clicks to pause, refresh, concurrency changes or a named view layout.
' Print, page setup and export each save DispatchTimer's Enabled state, turn the timer off while
' their dialog runs, and put the saved state back in Finally. Show detail hands the selected row's
' Tag value to a background thread through the shared _ShowUIItem field. Concurrency changes read
' and persist the "ConsoleTotalWorkProcesses" setting while holding NumOfWorkersLock.
#Region "Imports"

Imports System
Imports System.IO
Imports System.Net.Mail
Imports System.Collections.Generic
Imports Procurios.Public
Imports Ellerix.TORRADORCommon
Imports System.Threading
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports System.Diagnostics
Imports Microsoft.Reporting.WinForms
Imports System.Drawing
Imports Ellerix.DbUtils
Imports Infragistics
Imports Infragistics.Win
Imports Infragistics.Win.UIElementDrawParams
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.Misc
Imports Infragistics.Shared
Imports Ellerix.Dotnet.EmailController
Imports Migration.Common
Imports Migration.Base
Imports Infragistics.Win.UltraWinGrid.ExcelExport
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.PowerShellExecutor
#End Region

Partial Public Class FrmNewConsole
    Inherits ComponentFactory.Krypton.Toolkit.KryptonForm

#Region "Global declarations"

    'Printing variables




#End Region

#Region "DB update functions"


#End Region

#Region "Grid Print"

    ''' <summary>
    ''' Raised when the grid builds its preview. The dialog fills the screen's working area, which
    ''' excludes the taskbar, at 100% zoom. FitWidthToPages = 1 scales all columns onto one page
    ''' width, while the rows may still run onto further pages.
    ''' </summary>
    Private Sub UltraGrid1_InitializePrintPreview(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CancelablePrintPreviewEventArgs) Handles UltraGrid1.InitializePrintPreview
        e.PrintPreviewSettings.Zoom = 1.0F
        e.PrintPreviewSettings.DialogLeft = Windows.Forms.SystemInformation.WorkingArea.X
        e.PrintPreviewSettings.DialogTop = Windows.Forms.SystemInformation.WorkingArea.Y
        e.PrintPreviewSettings.DialogWidth = Windows.Forms.SystemInformation.WorkingArea.Width
        e.PrintPreviewSettings.DialogHeight = Windows.Forms.SystemInformation.WorkingArea.Height
        ' Set the page to fit across.

        e.DefaultLogicalPageLayoutInfo.FitWidthToPages = 1
        ' The timestamp is taken once, when the preview is built, so every page carries the same
        ' time and it does not change while the preview stays open.
        e.DefaultLogicalPageLayoutInfo.PageHeader = Me.Text & " View - " & DateTime.Now.ToString()
        e.DefaultLogicalPageLayoutInfo.PageHeaderHeight = 30
        e.DefaultLogicalPageLayoutInfo.PageHeaderAppearance.FontData.SizeInPoints = 12
        e.DefaultLogicalPageLayoutInfo.PageHeaderAppearance.TextHAlign = HAlign.Left
        e.DefaultLogicalPageLayoutInfo.PageHeaderBorderStyle = UIElementBorderStyle.None
        e.DefaultLogicalPageLayoutInfo.PageHeaderAppearance.ForeColor = Color.DimGray

        ' Specify a page footer - the <#> here indicates the current page.

        e.DefaultLogicalPageLayoutInfo.PageFooter = "Page <#>."
        e.DefaultLogicalPageLayoutInfo.PageFooterHeight = 30
        e.DefaultLogicalPageLayoutInfo.PageFooterAppearance.TextHAlign = HAlign.Right
        e.DefaultLogicalPageLayoutInfo.PageFooterAppearance.FontData.Italic = DefaultableBoolean.True

        e.DefaultLogicalPageLayoutInfo.PageFooterBorderStyle = UIElementBorderStyle.None
        ' Reusing the form's icon keeps the preview window visually tied to this console.
        e.PrintPreviewSettings.DialogIcon = Me.Icon
        ' Set the PrintDocument.DocumentName  
        ' property on the Print Preview dialog's   
        ' PrintDocument to a custom value.   
        e.PrintDocument.DocumentName = "Migration Console View"
    End Sub

    ''' <summary>
    ''' The selection is cleared first, so rows selected before filtering do not stay selected.
    ''' GetFilteredInNonGroupByRows then adds only rows that pass the current filter, leaving out
    ''' group-by header rows.
    ''' </summary>
    Private Sub UltraGrid1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles UltraGrid1.KeyUp
        If e.Control AndAlso e.KeyCode = Keys.A Then
            UltraGrid1.Selected.Rows.Clear()
            UltraGrid1.Selected.Rows.AddRange(UltraGrid1.Rows.GetFilteredInNonGroupByRows())
        End If
    End Sub

    ''' <summary>
    ''' The menu is placed at the click point relative to the grid. Any exception while showing it
    ''' is swallowed.
    ''' </summary>
    Private Sub UltraGrid1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles UltraGrid1.MouseClick
        Try
            If e.Button = MouseButtons.Right Then
                ContextMenuStrip_working.Show(UltraGrid1, e.Location, ToolStripDropDownDirection.Default)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Status is hidden and State is auto-sized only for the printout. When there are no rows the
    ''' Return still runs Finally, so Status is unhidden on every path, including errors.
    ''' </summary>
    Private Sub PrintViewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintViewToolStripMenuItem.Click
        ' The prior timer state is saved so that Finally restores it, rather than forcing the
        ' timer back on after printing.
        Dim status As Boolean = DispatchTimer.Enabled
        Try
            DispatchTimer.Enabled = False
            Me.UltraGrid1.DisplayLayout.Bands(0).Columns("Status").Hidden = True
            Me.UltraGrid1.DisplayLayout.Bands(0).Columns("State").PerformAutoResize()
            If Me.UltraGrid1.Rows.Count = 0 Then
                Return
            End If
            ' c_pdSetup is the same PrintDocument edited by page setup, so the paper and margin
            ' choices made there apply here.
            Me.UltraGrid1.PrintPreview(Me.UltraGrid1.DisplayLayout, Me.c_pdSetup)
        Catch ex As Exception
            MsgBox("Error printing view", MsgBoxStyle.Exclamation, "Print error")
        Finally
            Me.UltraGrid1.DisplayLayout.Bands(0).Columns("Status").Hidden = False
            DispatchTimer.Enabled = status
        End Try
    End Sub

    ''' <summary>
    ''' The dialog edits c_pdSetup in place, so its settings stay in effect for later print previews
    ''' until changed again.
    ''' </summary>
    Private Sub PageSetupToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PageSetupToolStripMenuItem.Click
        Dim status As Boolean = DispatchTimer.Enabled
        Try
            DispatchTimer.Enabled = False
            Me.PageSetupDialog.Document = c_pdSetup
            Me.PageSetupDialog.ShowDialog(Me)
        Catch ex As Exception
            MsgBox("Error displaying page setup", MsgBoxStyle.Exclamation, "Page setup error")
        Finally
            DispatchTimer.Enabled = status
        End Try
    End Sub


#End Region

#Region "Grid Export"

    ''' <summary>
    ''' The Icon column is hidden only when the user confirms the file dialog, but Finally sets it
    ''' visible on every path, including cancel.
    ''' </summary>
    Private Sub ExportViewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportViewToolStripMenuItem.Click
        Dim status As Boolean = DispatchTimer.Enabled
        Try
            DispatchTimer.Enabled = False
            With Me.FSD
                If .ShowDialog() = DialogResult.OK Then
                    Me.UltraGrid1.DisplayLayout.Bands(0).Columns("Icon").Hidden = True
                    Me.UltraGridExcelExporter.Export(Me.UltraGrid1, .FileName)
                End If
            End With
        Catch ex As Exception
            MsgBox("Error exporting view to file", MsgBoxStyle.Exclamation, "Save error")
        Finally
            Me.UltraGrid1.DisplayLayout.Bands(0).Columns("Icon").Hidden = False
            DispatchTimer.Enabled = status
        End Try
    End Sub

#End Region

#Region "Popup menu functions"

    ''' <summary>
    ''' ExpandAll(True) expands rows recursively, including child bands. Then each column of band 0
    ''' is adjusted by its key. The statistics columns show "0" for null values. Status is
    ''' auto-sized to the visible rows, and any width under 200 is then set to 150: 120 becomes 150,
    ''' 180 also becomes 150, and 250 stays 250. All remaining columns are auto-sized to the visible
    ''' rows only.
    ''' </summary>
    Private Sub DoGridAutoCellExpand()

        UltraGrid1.Rows.ExpandAll(True)

        Dim UltraGridEn As ColumnEnumerator = UltraGrid1.DisplayLayout.Bands(0).Columns.GetEnumerator()
        While UltraGridEn.MoveNext()
            Dim col As Infragistics.Win.UltraWinGrid.UltraGridColumn = UltraGridEn.Current
            Select Case col.Key
                Case "Total Mailbox Size", "AvgMBPS", "MaxMBPS", "Bytes Migrated", "Items Skipped", "Items Migrated"
                    col.NullText = CStr(0)
                Case "Status"
                    col.PerformAutoResize(PerformAutoSizeType.VisibleRows)
                    If Not (col.Width >= 200) Then
                        col.Width = 150
                    End If
                Case "Total Active Items", "Total Active Processed"
                    col.Width = 150
                Case Else
                    col.PerformAutoResize(PerformAutoSizeType.VisibleRows)
            End Select
        End While

    End Sub

#End Region


#Region "Show Migration Detail"

    ''' <summary>
    ''' The detail window is opened only when exactly one row is selected; any other count clears
    ''' _ShowUIItem. The work runs on a new thread, so reading the file and calling the window APIs
    ''' does not block the UI thread.
    ''' </summary>
    Private Sub ShowDetailStatusToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowDetailStatusToolStripMenuItem.Click
        If Me.UltraGrid1.Selected.Rows.Count = 1 Then 'make sure on one selected Item to avoid opening too many windows
            _ShowUIItem = Me.UltraGrid1.Selected.Rows(0).Cells("Tag").Value.ToString
            Dim thShowDetail As New Threading.Thread(AddressOf ShowUIDetail)
            thShowDetail.Start()
        Else
            _ShowUIItem = String.Empty
        End If
    End Sub

    ''' <summary>
    ''' The item is copied into a local at once, so a later change to _ShowUIItem from the UI thread
    ''' does not affect this run. The item's properties file is read, and if it holds a WinHandle
    ''' property, that window is restored and raised above other windows.
    ''' </summary>
    Private Sub ShowUIDetail()
        Dim fgPath As String
        Dim item As String = _ShowUIItem
        If Not String.IsNullOrEmpty(item) Then
            fgPath = Path.GetDirectoryName(item) & "\" & Path.GetFileNameWithoutExtension(item) & ".dat"
            If System.IO.File.Exists(fgPath) Then
                Using dat As FileProps = New FileProps(fgPath, True)
                    dat.GetDatafromFile(False)
                    If dat.HasProp("WinHandle") Then
                        Try
                            ' The handle is stored as text and converted with CLng. A non-numeric
                            ' value throws here and is logged by the Catch below.
                            Dim WinHandle As System.IntPtr = New System.IntPtr(CLng(dat.GetProp("WinHandle")))
                            ' SW_RESTORE restores a minimized window before it is raised.
                            ShowWindow(WinHandle, SW_RESTORE)
                            ShowWindow(WinHandle, SW_RESTORE)
                            ' SWP_NOMOVE and SWP_NOSIZE make SetWindowPos ignore the zero position
                            ' and size arguments.
                            SetWindowPos(WinHandle, HWND_.HWND_TOPMOST, 0, 0, 0, 0, SWP_.SWP_SHOWWINDOW Or SWP_.SWP_NOMOVE Or SWP_.SWP_NOSIZE)
                        Catch ex As Exception
                            Try
                                ' Errors are appended to UnhandledExceptions.txt in the
                                ' application folder. Each entry has a sortable timestamp, the
                                ' process name, the message, and the stack trace with one
                                ' namespace name replaced by "Application", matched
                                ' case-insensitively. The inner Catch keeps a logging failure from
                                ' escaping this background thread, where an unhandled exception
                                ' would end the process.
                                System.IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", _
                                                          Now.ToString("s") & _
                                                                ":: " & _
                                                          Process.GetCurrentProcess.ProcessName & _
                                                           " - " _
                                                           & ex.Message & _
                                                           vbCrLf & _
                                                           Replace(ex.StackTrace, "Ellerix", "Application", , , vbTextCompare) & _
                                                           vbCrLf & vbCrLf)
                            Catch exx As Exception
                            End Try
                        End Try
                    End If
                End Using
            End If
        End If
    End Sub
#End Region

#Region "Restart failed"

    Private Sub TSRestartFailed_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSRestartFailed.Click
        DoRestartFailed()
    End Sub

#End Region


#Region "View log"


    ''' <summary>
    ''' The Tag of TSViewLog is cleared only after ViewLog returns.
    ''' </summary>
    Private Sub TSViewLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSViewLog.Click
        ViewLog()
        TSViewLog.Tag = Nothing
    End Sub

#End Region


#Region "Menu Strip Act on Menus"

    ''' <summary>
    ''' The item states are recomputed each time the menu opens, so they follow the current row
    ''' count without watching the grid for changes.
    ''' </summary>
    Private Sub MenuStrip1_MenuActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuStrip1.MenuActivate
        If UltraGrid1.Rows.Count = 0 Then
            PrintViewToolStripMenuItem.Enabled = False
            PageSetupToolStripMenuItem.Enabled = False
            ExportViewToolStripMenuItem.Enabled = False
        Else
            PrintViewToolStripMenuItem.Enabled = True
            PageSetupToolStripMenuItem.Enabled = True
            ExportViewToolStripMenuItem.Enabled = True
        End If
    End Sub

#End Region


#Region "UltraToolbarsManager1_ToolClick"

    ''' <summary>
    ''' Tool keys are matched as exact literal strings, including spaces. Any key that matches none
    ''' of the named cases is treated as a view name and laid out.
    ''' </summary>
    Private Sub UltraToolbarsManager1_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles UltraToolbarsManager1.ToolClick
        Select Case e.Tool.Key
            Case "Pause"
                CleanActive()
                PauseMigration()
            Case "RefreshAllViews"
                ' Only this case clears _lastProcessedView before refreshing; the concurrency
                ' cases refresh without clearing it.
                _lastProcessedView = String.Empty
                CleanActive()
                RefreshAllViews(False)
            Case "Increase max concurrency by 1"
                CleanActive()
                RefreshAllViews(False)
                SyncLock NumOfWorkersLock
                    ' The stored setting is converted with CInt. Non-Office 365 targets have no
                    ' upper limit. Office 365 targets are capped at MaxServiceAccounts: with a
                    ' current value of 4 and a cap of 5, the value 5 is saved, and at 5 the call
                    ' only beeps.
                    Dim maxConnected As Integer = CInt(HelperClass.ObtainAppSetting("ConsoleTotalWorkProcesses", HelperClass.AppSettingType.Number, "Control", False, ""))
                    If Not MigPackage.IsOffice365BasedTarget Then
                        maxConnected += 1
                        HelperClass.PersistAppSetting("ConsoleTotalWorkProcesses", maxConnected, False, "")
                        ToolStripStatusLabel1.Text = "Concurrency maximum: " & maxConnected.ToString
                    Else
                        If maxConnected < MigPackage.TargetOffice365Info.MaxServiceAccounts Then
                            maxConnected += 1
                            HelperClass.PersistAppSetting("ConsoleTotalWorkProcesses", maxConnected, False, "")
                            ToolStripStatusLabel1.Text = "Concurrency maximum: " & maxConnected.ToString
                        Else
                            Beep()
                        End If
                    End If
                End SyncLock
            Case "Decrease max concurrency by 1"
                CleanActive()
                RefreshAllViews(False)
                SyncLock NumOfWorkersLock
                    Dim maxConnected As Integer = CInt(HelperClass.ObtainAppSetting("ConsoleTotalWorkProcesses", HelperClass.AppSettingType.Number, "Control", False, ""))
                    ' The lowest value that can be kept is 1. With a current value of 1, the
                    ' result is 0, so the call beeps and returns without saving. Return inside
                    ' SyncLock still releases the lock.
                    maxConnected -= 1
                    If maxConnected <= 0 Then
                        Beep()
                        Return
                    End If
                    HelperClass.PersistAppSetting("ConsoleTotalWorkProcesses", maxConnected, False, "")
                    ToolStripStatusLabel1.Text = "Concurrency maximum: " & maxConnected.ToString
                End SyncLock
            Case Else
                ' _currentView is recorded before the layout runs.
                _currentView = e.Tool.Key
                DoGridLayout(e.Tool.Key, True)
        End Select
    End Sub

#End Region

#Region "DoGridLayout"

    ''' <summary>
    ''' A call from a worker thread is posted to the UI thread with BeginInvoke and returns at once,
    ''' so the layout finishes later. While _doingGridLayout is set, a new call is dropped rather
    ''' than queued. DataChanged is set before DoUIViews and DoGridLayoutActual run.
    ''' </summary>
    Private Sub DoGridLayout(ByVal View As String, Optional ByVal DataHasChanged As Boolean = True)
        If Me.UltraGrid1.InvokeRequired Then
            BeginInvoke(New System.Action(Of String, Boolean)(AddressOf DoGridLayout), View, DataHasChanged)
            Return
        End If
        If _doingGridLayout Then
            Return
        End If
        DataChanged = DataHasChanged
        DoUIViews(Refreshmode.ModeDefault, "", Nothing)
        DoGridLayoutActual(View)
    End Sub

#End Region

    ''' <summary>
    ''' A filter row is placed above the grid, and filters are applied on every keystroke rather
    ''' than when the cell is left.
    ''' </summary>
    Private Sub EnableGridFiltering()
        Me.UltraGrid1.DisplayLayout.Override.AllowRowFiltering = DefaultableBoolean.True
        Me.UltraGrid1.DisplayLayout.Override.AllowRowFiltering = DefaultableBoolean.True

        ' Set the FilterUIType to display a single filter input cell
        Me.UltraGrid1.DisplayLayout.Override.FilterUIType = FilterUIType.FilterRow

        ' Set the filter evaluation trigger so that the grid checks
        ' for filter changes as you type
        Me.UltraGrid1.DisplayLayout.Override.FilterEvaluationTrigger = FilterEvaluationTrigger.OnCellValueChange

        ' Customize the prompt that displays in the filter cell
        Me.UltraGrid1.DisplayLayout.Override.FilterRowPrompt = "Click here to filter rows..."

    End Sub


End Class
