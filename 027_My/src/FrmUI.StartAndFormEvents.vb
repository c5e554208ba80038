' Runs the on-screen side of a single mailbox migration and its automatic retry decision. Start
' must run after the package and its file location are set: it reads the logging mode, deletes a
' leftover ".Cancel" file, fills the labels from the first migration selection, creates the local
' and optional enterprise log folders, builds the HTML loggers, minimizes the form and raises
' UIReady last. The form events control visibility, pinning and size, block closing until
' _CanClose is set, and write the window handle into the ".dat" property file that sits beside the
' package. DoMigrationFailedAutoRestartTest uses the same ".dat" file to count retries, and reads
' the cancel flags that btnCancel sets, to choose the status passed to DoFileRename.
Imports Ellerix.CommonClasses.Logging.HTML
Imports Microsoft.VisualBasic.Logging
Imports System.ComponentModel
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.DomainObjects
Imports System.IO

Partial Public Class FrmUI
    Inherits ComponentFactory.Krypton.Toolkit.KryptonForm

    ''' <summary>
    ''' Decides between an automatic retry and the given failure status; a retry is possible only
    ''' when the run was not counted as canceled and the ".dat" file allows another attempt.
    ''' </summary>
    Private Sub DoMigrationFailedAutoRestartTest(Status As MigrationEventStatus.StatusEventType)
        'Here we check to see if this failed/incomplete mailbox migration should be automatically retried.
        Dim ShouldRetry As Boolean = False
        Dim ThresholdCount As Integer = 0
        Dim CurrentRetryCount As Integer = 0
        Dim WasCanceled As Boolean = False

        ' Not requested means not canceled. A requested cancel counts as canceled unless it came
        ' from message exceptions without the database-size-too-small flag, so that case can still
        ' be retried.
        If _CancelRequested Then
            If _CancelDueToMessageExceptions Then
                If Not _CancelDueToDataBaseSizeTooSmall Then
                    WasCanceled = False
                Else
                    WasCanceled = True
                End If
            Else
                WasCanceled = True
            End If
        End If

        If Not WasCanceled Then
            'See if this mailbox has the appropriate retry thresholds/enabled.
            Dim PropFileName As String = System.IO.Path.GetDirectoryName(_MigPackageFileLocation) & "\" & System.IO.Path.GetFileNameWithoutExtension(_MigPackageFileLocation) & ".dat"
            Using PropsFile As New Ellerix.TORRADORCommon.FileProps(PropFileName, False)
                PropsFile.GetDatafromFile(False)
                ' Both properties must be present; if either is missing, ShouldRetry stays False
                ' and the plain failure status is used.
                If PropsFile.HasProp("FailedMailboxRestartThreshold") AndAlso _
                    PropsFile.HasProp("FailedMailboxRestartCount") Then
                    ThresholdCount = PropsFile.GetProp("FailedMailboxRestartThreshold")
                    CurrentRetryCount = PropsFile.GetProp("FailedMailboxRestartCount")
                    ' The threshold caps the number of automatic retries. With threshold 3 and
                    ' count 2 the count becomes 3, is saved and a retry follows; on the next
                    ' failure 3 < 3 is false, so no retry. The file is written only when the count
                    ' changed, so the new count holds for the next run.
                    If CurrentRetryCount < ThresholdCount Then
                        CurrentRetryCount = CurrentRetryCount + 1
                        PropsFile.SetProp("FailedMailboxRestartCount", CurrentRetryCount)
                        ShouldRetry = True
                        PropsFile.WriteDataToFIle()
                    End If
                End If
            End Using
        End If

        If ShouldRetry Then
            Dim RetryMessage As String = "This mailbox will be automatically retried again. The current retry threshold is " & ThresholdCount.ToString & " and this will be attempt number " & CurrentRetryCount.ToString
            ' Plain-text mode writes to WriteToLog only; otherwise the local HTML log always gets
            ' the message and the enterprise copy gets it only when that logger was created in
            ' Start.
            If _UsePlainTextLogging Then
                WriteToLog(String.Format("[{0}] {1}", System.DateTime.Now, RetryMessage))
            Else
                Me.htmlLogger.LogError(RetryMessage)
                If Me.remoteHtmlLogger IsNot Nothing Then Me.remoteHtmlLogger.LogError(RetryMessage)
            End If
            ' On a retry the file is renamed with the dedicated auto-retry status instead of the
            ' status passed in.
            DoFileRename(MigrationEventStatus.StatusEventType.FailedPreDeathbitAutoRetry, True, False)
        Else
            DoFileRename(Status, False, False)
        End If
    End Sub

    ''' <summary>
    ''' Reads MigrationSelections(0) throughout, so a package with no selections throws here. The
    ''' logging mode is read first because it decides whether the HTML loggers are built further
    ''' down.
    ''' </summary>
    Public Sub Start()
        Me._UsePlainTextLogging = HelperClass.ObtainAppSetting("UsePlainTextLogging", HelperClass.AppSettingType.Control, "Control", False, "")

        ' A ".Cancel" file left from an earlier run is removed before starting; a failed delete is
        ' ignored and start-up goes on.
        If System.IO.File.Exists(System.IO.Path.GetDirectoryName(_MigPackageFileLocation) & "\" & System.IO.Path.GetFileNameWithoutExtension(_MigPackageFileLocation) & ".Cancel") Then
            Try
                System.IO.File.Delete(System.IO.Path.GetDirectoryName(_MigPackageFileLocation) & "\" & System.IO.Path.GetFileNameWithoutExtension(_MigPackageFileLocation) & ".Cancel")
            Catch ex As Exception
            End Try
        End If

        'Update the UI based off the current migration package
        If Me._Migpackage.IsDryRunMode Then
            Me.lblDryRunMode.Values.ExtraText = "Dry Run Mode"
            Me._IsDryRun = True
        End If
        If Me._Migpackage.MigrationType.IntraOrgMigration Then
            Me.lblMigType.Values.ExtraText = "Mixed-Mode"
        Else
            Me.lblMigType.Values.ExtraText = "Cross-Forest"
        End If

        ' Export-based merge states take the reprovision server and store, CSV-onboarded mailboxes
        ' have no server data and show "Unknown", and every other state uses the normal target
        ' server and store.
        Select Case _Migpackage.MigrationSelections(0).MailboxMergeState
            Case EnumAndConstant.MailboxState.UseExportInfo, EnumAndConstant.MailboxState.UsePSTExportInfo
                Me.SourceExchangesvr.Values.ExtraText = _Migpackage.MigrationSelections(0).SourceRecipient.SourceServerName
                Me.TargetExchangeSvr.Values.ExtraText = _Migpackage.MigrationSelections(0).TargetRecipient.TargetReprovisionServerName
                Me.lblTargetDataBase.Values.ExtraText = _Migpackage.MigrationSelections(0).TargetRecipient.TargetReprovisionMailStore
            Case EnumAndConstant.MailboxState.AddedViaCsvOnBoarding
                Me.SourceExchangesvr.Values.ExtraText = "Unknown"
                Me.TargetExchangeSvr.Values.ExtraText = "Unknown"
                Me.lblTargetDataBase.Values.ExtraText = "Unknown"
            Case Else
                Me.SourceExchangesvr.Values.ExtraText = _Migpackage.MigrationSelections(0).SourceRecipient.SourceServerName
                Me.TargetExchangeSvr.Values.ExtraText = _Migpackage.MigrationSelections(0).TargetRecipient.TargetServerName
                Me.lblTargetDataBase.Values.ExtraText = _Migpackage.MigrationSelections(0).TargetRecipient.TargetMailStore
        End Select

        ' Shows the enum member's name as text, so the label matches the MailboxState member
        ' exactly.
        Me.lblMergeType.Values.ExtraText = System.Enum.GetName(GetType(EnumAndConstant.MailboxState), _Migpackage.MigrationSelections(0).MailboxMergeState)

        ' The local summary folder is created without a Try block, so a failure here ends Start
        ' before UIReady is raised.
        _migrationSummaries = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Migration Summaries"
        If Not Directory.Exists(_migrationSummaries) Then
            Directory.CreateDirectory(_migrationSummaries)
        End If

        'if enterprise logging is enabled, create migration summary directories
        If _UseEnterpriseLogsPath AndAlso (_EnterpriseLogsPath <> String.Empty) Then
            Try
                If Not Directory.Exists(_EnterpriseLogsPath & "\Migration Summaries") Then
                    Directory.CreateDirectory(_EnterpriseLogsPath & "\Migration Summaries")
                End If
            Catch ex As Exception
                Try
                    IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", DateAndTime.Now.ToString("s") & ":: " & Process.GetCurrentProcess().ProcessName & " - " & ex.Message & vbCrLf & Replace(ex.StackTrace, "Ellerix", "Application", , , CompareMethod.Text) & vbCrLf & vbCrLf)
                Catch e As Exception

                End Try
            End Try

        End If

        Dim sel As MigrationSelection = _Migpackage.MigrationSelections(0)

        Me.headerMain.Text = sel.SourceRecipient.DisplayName
        Me.lblStartTime.Text = String.Format("{0} {1}", Date.Now.ToLongDateString, Date.Now.ToLongTimeString)

        ' Bare file name built from display name and primary SMTP address, e.g. "Display
        ' (addr).txt"; the folder is added later.
        Me.logFileName = String.Format("{0} ({1}).txt", sel.SourceRecipient.DisplayName, sel.SourceRecipient.PrimarySmtp(False))
        Dim myDocumentsPath As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments
        If _UseEnterpriseLogsPath AndAlso (_EnterpriseLogsPath <> String.Empty) Then
            Try
                If Not Directory.Exists(_EnterpriseLogsPath & "\Migration Logs") Then
                    Directory.CreateDirectory(_EnterpriseLogsPath & "\Migration Logs")
                End If
                ' IIf returns Object, and & turns it into text, giving either DryRun\ or
                ' Production\ under Migration Logs.
                If Not Directory.Exists(_EnterpriseLogsPath & "\Migration Logs\" & IIf(Me.MigPackage.IsDryRunMode, "DryRun\", "Production\") & "Data Detail Logs") Then
                    Directory.CreateDirectory(_EnterpriseLogsPath & "\Migration Logs\" & IIf(Me.MigPackage.IsDryRunMode, "DryRun\", "Production\") & "Data Detail Logs")
                End If
            Catch ex As Exception
                Try
                    IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", DateAndTime.Now.ToString("s") & ":: " & Process.GetCurrentProcess().ProcessName & " - " & ex.Message & vbCrLf & Replace(ex.StackTrace, "Ellerix", "Application", , , CompareMethod.Text) & vbCrLf & vbCrLf)
                Catch e As Exception

                End Try
            End Try
        End If

        If Not Directory.Exists(myDocumentsPath & "\Migration Logs") Then
            Directory.CreateDirectory(myDocumentsPath & "\Migration Logs")
        End If
        If Not Directory.Exists(myDocumentsPath & "\Migration Logs\" & IIf(Me.MigPackage.IsDryRunMode, "DryRun\", "Production\") & "Data Detail Logs") Then
            Directory.CreateDirectory(myDocumentsPath & "\Migration Logs\" & IIf(Me.MigPackage.IsDryRunMode, "DryRun\", "Production\") & "Data Detail Logs")
        End If

        ' Invalid characters are replaced while the name is still bare. Doing this after the
        ' folder is added would also replace the backslashes in the path.
        For Each c As Char In System.IO.Path.GetInvalidFileNameChars
            Me.logFileName = Me.logFileName.Replace(c, " ")
        Next

        Dim SourceName As String = String.Format("{0} ({1})", sel.SourceRecipient.DisplayName, sel.SourceRecipient.PrimarySmtp(False))
        ' All three conditions must hold, so no enterprise copy is made in plain-text mode. Unlike
        ' the local log, the remote log goes straight into the DryRun or Production folder rather
        ' than Data Detail Logs.
        If _UseEnterpriseLogsPath AndAlso (_EnterpriseLogsPath <> String.Empty) And Not _UsePlainTextLogging Then
            _RemoteLogFilename = String.Format("{0}\Migration Logs\" & IIf(Me.MigPackage.IsDryRunMode, "DryRun\", "Production\") & "{1}", Me._EnterpriseLogsPath, Me.logFileName)
            remoteHtmlLogger = New htmlLogger("---- ==== ELLERIX MAILBOX MIGRATION MANAGER LOG ==== ----", "Migration Detail Log: " & SourceName, Me._RemoteLogFilename.Replace(".txt", ".hta"), My.Resources.Resources.HTMLLog_CSS, My.Resources.Resources.HTMLLog_JavaScript, My.Resources.Resources.HTMLLog_RunAfterJS)
        End If

        ' Full local log path; the HTML logger swaps .txt for .hta, while plain-text logging keeps
        ' this .txt name.
        Me.logFileName = String.Format("{0}\Migration Logs\" & IIf(Me.MigPackage.IsDryRunMode, "DryRun\", "Production\") & "{1}", myDocumentsPath, Me.logFileName)
        'Set up the logger(s) here
        If Not _UsePlainTextLogging Then
            Me.htmlLogger = New htmlLogger("---- ==== ELLERIX MAILBOX MIGRATION MANAGER LOG ==== ----", "Migration Detail Log: " & SourceName, Me.logFileName.Replace(".txt", ".hta"), My.Resources.Resources.HTMLLog_CSS, My.Resources.Resources.HTMLLog_JavaScript, My.Resources.Resources.HTMLLog_RunAfterJS)
        End If

        ' Keeps the form out of the taskbar and minimized at a fixed size; CreateControl is called
        ' before start-up is marked done.
        Me.ShowInTaskbar = False
        Me.Size = New Size(453, 400)
        Me.WindowState = FormWindowState.Minimized
        Me.CreateControl()

        ' _startingUp is cleared before UIReady is raised, so handlers of that event see start-up
        ' as finished.
        _startingUp = False

        'INdicate that this UI is ready and running.
        RaiseEvent UIReady()
    End Sub

    ''' <summary>
    ''' Appends the selection's migration log entries to the file and returns True. It returns False
    ''' when the selection is Nothing or its log list is Nothing or empty. Any exception, including
    ''' a Nothing MigratedState, is caught, and its message is placed in EError when one is passed.
    ''' </summary>
    Private Shared Function BuildLogFile(ByVal FileNameOnly As String, ByVal Selection As MigrationSelection, Optional ByRef EError As String = "") As Boolean
        Try
            If Not Selection Is Nothing AndAlso _
                Not Selection.MigratedState.MigrationLogs Is Nothing AndAlso _
                Selection.MigratedState.MigrationLogs.Count <> 0 Then

                ' Opens in append mode, so an existing file keeps its content and a missing one is
                ' created.
                Using LogFile As New StreamWriter(FileNameOnly, True)
                    ' Strings are written as they are, exceptions through ToString, and entries of
                    ' any other type are skipped.
                    For Each LogItem As Object In Selection.MigratedState.MigrationLogs
                        If TypeOf LogItem Is String Then
                            LogFile.WriteLine(LogItem)
                        ElseIf TypeOf LogItem Is System.Exception Then
                            LogFile.WriteLine(DirectCast(LogItem, System.Exception).ToString)
                        End If
                    Next
                End Using
            Else
                Return False
            End If
        Catch ex As Exception
            If EError IsNot Nothing AndAlso _
                ex.Message IsNot Nothing Then EError = ex.Message
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Hides the form on load and pumps messages so the hide takes effect before it is minimized
    ''' and set topmost.
    ''' </summary>
    Private Sub FrmUI_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        MyBase.Hide()
        Me.Visible = False
        Application.DoEvents()
        Me.WindowState = FormWindowState.Minimized
        Me.TopMost = True

        ' Reading Handle makes WinForms create the MessagePerSec control's window before
        ' DoChart(1, 0, 0) runs.
        Dim MPSHandle As IntPtr = Me.MessagePerSec.Handle
        Me.DoChart(1, 0, 0)
    End Sub

    Private Sub FrmUI_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated
        Me.headerMain.StateCommon.Back.Color2 = Color.FromArgb(187, 206, 230)
        ' Sets a domain-wide flag marking the UI as shown; btnHideForm_Click clears it again.
        AppDomain.CurrentDomain.SetData("Ellerix.MailboxUI.Present", True)
        Me.TopMost = True
    End Sub

    ''' <summary>
    ''' Closing is blocked whenever _CanClose is False, whatever the reason. A Windows shutdown or a
    ''' Task Manager close only adds a log line first.
    ''' </summary>
    Private Sub FrmUI_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.WindowsShutDown OrElse _
            e.CloseReason = CloseReason.TaskManagerClosing Then
            'Catch the close request for the OS
            If Not Me._CanClose Then
                If _UsePlainTextLogging Then
                    WriteToLog(String.Format("[{0}] {1}", System.DateTime.Now, "The OS is attempting to shutdown, attempting to send cancel to OS"))
                ElseIf Not Me.htmlLogger Is Nothing Then
                    Me.htmlLogger.LogError("The OS is attempting to shutdown, attempting to send cancel to OS")
                End If
            End If
        End If
        If Not Me._CanClose Then
            e.Cancel = True
        End If

        ' MsgPerSec.CancelAsync is called on every close attempt, including ones that were just
        ' canceled.
        Me.MsgPerSec.CancelAsync()

    End Sub

    ''' <summary>
    ''' HandleCreated can fire again if the handle is recreated; the _handleCreated guard means only
    ''' the first handle is saved, as an Int64, into the ".dat" file.
    ''' </summary>
    Private Sub FrmUI_HandleCreated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.HandleCreated
        If _handleCreated = False Then
            Dim PropFileName As String = System.IO.Path.GetDirectoryName(_MigPackageFileLocation) & "\" & System.IO.Path.GetFileNameWithoutExtension(_MigPackageFileLocation) & ".dat"
            Using PropsFile As New Ellerix.TORRADORCommon.FileProps(PropFileName, False)
                PropsFile.GetDatafromFile(False)
                PropsFile.SetProp("WinHandle", Me.Handle.ToInt64)
                PropsFile.WriteDataToFIle()
            End Using

            _handleCreated = True
        End If
    End Sub

    Private Sub FrmUI_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles Me.LostFocus
        Me.headerMain.StateCommon.Back.Color2 = Color.FromArgb(223, 235, 247)
    End Sub

    ''' <summary>
    ''' Only hides the window; the migration keeps running and the form stays open.
    ''' </summary>
    Private Sub btnHideForm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHideForm.Click
        Me.Visible = False
        AppDomain.CurrentDomain.SetData("Ellerix.MailboxUI.Present", False)
    End Sub

    Private Sub btnTopMost_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTopMost.Click
        Dim btn As ComponentFactory.Krypton.Toolkit.ButtonSpecAny = Me.btnTopMost

        ' The pin icon also holds the state: the horizontal pin means not topmost, so a click
        ' turns topmost on and shows the vertical pin, and a second click reverses both.
        If btn.Type = ComponentFactory.Krypton.Toolkit.PaletteButtonSpecStyle.PinHorizontal Then
            btn.Type = ComponentFactory.Krypton.Toolkit.PaletteButtonSpecStyle.PinVertical
            Me.TopMost = True
        ElseIf btn.Type = ComponentFactory.Krypton.Toolkit.PaletteButtonSpecStyle.PinVertical Then
            btn.Type = ComponentFactory.Krypton.Toolkit.PaletteButtonSpecStyle.PinHorizontal
            Me.TopMost = False
        End If
    End Sub

    Private Sub btnExpandShrink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExpandShrink.Click
        Dim btn As ComponentFactory.Krypton.Toolkit.ButtonSpecAny = Me.btnExpandShrink
        ' Collapsing lowers MinimumSize before setting Height, since the old 535-pixel minimum
        ' would otherwise stop the form shrinking to 50 pixels.
        If btn.Type = ComponentFactory.Krypton.Toolkit.PaletteButtonSpecStyle.ArrowUp Then
            btn.Type = ComponentFactory.Krypton.Toolkit.PaletteButtonSpecStyle.ArrowDown
            Me.MinimumSize = New Size(Me.Width, 50)
            Me.Height = 50
        ElseIf btn.Type = ComponentFactory.Krypton.Toolkit.PaletteButtonSpecStyle.ArrowDown Then
            btn.Type = ComponentFactory.Krypton.Toolkit.PaletteButtonSpecStyle.ArrowUp
            Me.MinimumSize = New Size(Me.Width, 535)
            Me.Height = 535
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Any answer other than No goes ahead. The button is disabled so the cancel is raised only
        ' once, and _CancelRequested is later read by DoMigrationFailedAutoRestartTest.
        If MsgBox("Are you sure you would like to cancel the migration of this user?", MsgBoxStyle.YesNo, "Cancel?") <> MsgBoxResult.No Then
            Me.btnCancel.Enabled = False
            Me.btnCancel.Text = "Canceled...please wait..."
            _CancelRequested = True
            RaiseEvent CancelRequested()
        End If
    End Sub

    ''' <summary>
    ''' Finds a target database by distinguished name, ignoring case, and returns the first match.
    ''' It returns Nothing when the database list is Nothing or nothing matches.
    ''' </summary>
    Private Function FindMailboxStoreObject(ByVal StoreDN As String) As Ellerix.TORRADORCommon.EllerixADHelperClass.EllerixADHelper.EXStore
        Dim outObject As Ellerix.TORRADORCommon.EllerixADHelperClass.EllerixADHelper.EXStore = Nothing
        If _Migpackage.TargetEnvironment.ExchangeOrgInfo.ExchangeTargetDatabases IsNot Nothing Then
            For Each DBObject As Ellerix.TORRADORCommon.EllerixADHelperClass.EllerixADHelper.EXStore In _Migpackage.TargetEnvironment.ExchangeOrgInfo.ExchangeTargetDatabases
                If DBObject.DistinguishedName.ToLower = StoreDN.ToString().ToLower Then
                    outObject = DBObject
                    Exit For
                End If
            Next
        End If
        Return outObject
    End Function
End Class
