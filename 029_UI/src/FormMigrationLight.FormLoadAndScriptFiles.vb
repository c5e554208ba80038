' Handles the Express migrator form's script-file choosers, the report previews, form load and
' close, detection of a running console process, and the matching and mailbox-store tabs. The
' browse handlers fill a script file field, look up the program associated with that file, and
' when it exists they fill the engine field and turn on the matching run check box. Every report
' and the merge/reprovision logic read the shared migrationPack.MigrationSelections. Load fills
' migrationPack and the form's state before the user can act. Closing reads _PromptFormClose and
' releases the Office 365 helpers and MAPI objects that other parts of the class create.
Imports UI.Wizard
Imports UI.UControls
Imports Almevan.Migration.SourceEnvironment
Imports Almevan.Migration.TargetEnvironment
Imports Almevan.Migration
Imports Almevan.BaseClasses
Imports UI.Interface
Imports PScommands = UI.Interface.PowershellCommands
Imports psms = UI.Interface.PowerShellMigrationScripts
Imports Exbms = UI.Interface.Exchange2007MigrationScripts
Imports System.ServiceProcess
Imports System.IO
imports ProfConfig
imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.Enums
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon.Common
Imports Ellerix.TORRADORCommon.Security.Crypto
Imports Ellerix.TORRADORCommon.UI.WinForm
imports Ellerix.TORRADORCommon.Helper
Imports ExchangeDelegatesProcessor
Imports Ellerix.TORRADORCommon.UI.WPF
Imports Ellerix.TORRADORCommon.DelegatesPermissions
Imports Infragistics.Win.UltraWinListView

Partial Public Class FormMigrationLight
    Inherits System.Windows.Forms.Form

#Region "Script handling "
#Region "Script file chooser Events"
    ''' <summary>
    ''' Only the pre-script chooser filters by extension. The extension is upper-cased before the
    ''' comparison, so "report.Pdf" gives ".PDF", shows the format error and leaves every field
    ''' unchanged.
    ''' </summary>
    Private Sub butPreScriptBrowseFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butPreScriptBrowseFile.Click
        'open file dialog box  - open
        Dim Path As String = GetFileNameFromOpenFileDialog()
        ' A Nothing path and an empty path both leave the form untouched, so closing the dialog
        ' without a choice changes nothing.
        If Not Path Is Nothing Then
            If Path <> String.Empty Then
                Dim vstr As String = IO.Path.GetExtension(Path)
                If vstr.ToUpper.Equals(".DOC") Or _
                   vstr.ToUpper.Equals(".XLS") Or _
                   vstr.ToUpper.Equals(".PPT") Or _
                   vstr.ToUpper.Equals(".PDF") Or _
                   vstr.ToUpper.Equals(".XML") Or _
                   vstr.ToUpper.Equals(".WP") Or _
                   vstr.ToUpper.Equals(".MDB") Or _
                   vstr.ToUpper.Equals(".MPP") Then
                    MessageBox.Show("Selected file is not in supported format", "Invalid file format", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    ' The file path is stored before the engine lookup, so if FindExecutable
                    ' throws, the new file stays in place while the engine field and the check box
                    ' keep their previous values.
                    txtPreScriptFile.OptionValue = Path
                    Dim preScriptEngine As String
                    Try
                        preScriptEngine = Ellerix.TORRADORCommon.NativeMethods.FindExecutable(Path)
                    Catch ex As Ellerix.TORRADORCommon.ExceptionHandling.TorradorException
                        MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return
                    End Try
                    ' An empty lookup result ends the handler silently: no message is shown and
                    ' the engine field stays as it was.
                    If preScriptEngine <> String.Empty Then
                        ' The last character of the returned engine path is dropped before
                        ' validation, so a 40-character result is checked and stored as 39
                        ' characters.
                        preScriptEngine = preScriptEngine.Remove(preScriptEngine.Length - 1, 1)
                        ' On a valid path the run check box is both checked and enabled. On an
                        ' invalid one the user is told, and the engine field is enabled so the
                        ' engine can be entered by hand.
                        If HelperClass.IsPathValid(preScriptEngine) Then
                            txtPreScriptEngine.OptionValue = preScriptEngine
                            chkRunPreScript.Checked = True
                            chkRunPreScript.Enabled = True
                        Else
                            MessageBox.Show(EnumAndConstant.UnableToFindScriptApplication, "Unable to find script engine", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            txtPreScriptEngine.Enabled = True
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Works the same way as the pre-script chooser, except that any extension is accepted and no
    ''' message is shown when the engine path fails validation; the engine field is simply enabled.
    ''' </summary>
    Private Sub butBrowsePostScriptFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butBrowsePostScriptFile.Click
        'open file dialog box  - open
        Dim Path As String = GetFileNameFromOpenFileDialog()
        If Not Path Is Nothing Then
            If Path <> String.Empty Then
                txtPostScriptFile.OptionValue = Path
                Dim PostScriptEngine As String = String.Empty
                Try
                    PostScriptEngine = Ellerix.TORRADORCommon.NativeMethods.FindExecutable(Path)
                Catch ex As Ellerix.TORRADORCommon.ExceptionHandling.TorradorException
                    MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return
                End Try
                If PostScriptEngine <> String.Empty Then
                    ' Like the pre-script case, one trailing character is removed before
                    ' IsPathValid sees the engine path.
                    PostScriptEngine = PostScriptEngine.Remove(PostScriptEngine.Length - 1, 1)
                    If HelperClass.IsPathValid(PostScriptEngine) Then
                        txtPostScriptEngine.OptionValue = PostScriptEngine
                        chkRunPostScript.Checked = True
                        chkRunPostScript.Enabled = True
                    Else
                        txtPostScriptEngine.Enabled = True
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Works the same way as the post-script chooser, then also decides whether the parameter
    ''' button can be used.
    ''' </summary>
    Private Sub butBrowseFinalizeScriptFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butBrowseFinalizeScriptFile.Click
        'open file dialog box  - open
        Dim Path As String = GetFileNameFromOpenFileDialog()
        If Not Path Is Nothing Then
            If Path <> String.Empty Then
                txtFinalizeScriptFile.OptionValue = Path
                Dim FinalizeScriptEngine As String

                Try
                    FinalizeScriptEngine = Ellerix.TORRADORCommon.NativeMethods.FindExecutable(Path)
                Catch ex As Ellerix.TORRADORCommon.ExceptionHandling.TorradorException
                    MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return
                End Try
                If FinalizeScriptEngine <> String.Empty Then
                    ' One trailing character is trimmed here too, so all three choosers store
                    ' engine paths the same way.
                    FinalizeScriptEngine = FinalizeScriptEngine.Remove(FinalizeScriptEngine.Length - 1, 1)
                    If HelperClass.IsPathValid(FinalizeScriptEngine) Then
                        txtFinalizeScriptEngine.OptionValue = FinalizeScriptEngine
                        chkRunFinalizeScript.Checked = True
                        chkRunFinalizeScript.Enabled = True
                    Else
                        txtFinalizeScriptEngine.Enabled = True
                    End If
                End If
            End If
        End If
        ' This check sits outside the path checks, so it also runs when the dialog returns
        ' nothing, using whatever the fields already hold. The early Return in the Catch skips it.
        ' The button is only ever enabled here, never disabled.
        If txtFinalizeScriptFile.OptionValue <> "" And txtFinalizeScriptEngine.OptionValue <> "" Then
            butFinalizeScriptParameter.Enabled = True
        End If
    End Sub
#End Region

#End Region

#Region "Report Scripts"

    ''' <summary>
    ''' Each report handler follows one pattern: build a DevExpress preview form, point its print
    ''' control at the report's PrintingSystem, hand the report the current selections, build the
    ''' document, then show it modally.
    ''' </summary>
    Private Sub butReportSourceObjects_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butReportSourceObjects.Click
        Cursor = Cursors.WaitCursor
        Try
            Dim objPrintPreviewFormEx As New DevExpress.XtraPrinting.Preview.PrintPreviewFormEx
            Dim objSource As New RptSourceRecipientCollection()
            ' The preview must share the report's PrintingSystem before CreateDocument runs, so
            ' the generated pages appear in this preview window.
            objPrintPreviewFormEx.PrintControl.PrintingSystem = objSource.PrintingSystem
            objPrintPreviewFormEx.PrintControl.ShowPageMargins = False
            objPrintPreviewFormEx.Text = "Ellerix Source Recipients Report"

            objSource.SourceRecipients = migrationPack.MigrationSelections
            objSource.CreateDocument()
            ' ShowDialog blocks until the preview closes, so the Dispose calls run only after the
            ' user is done with the report.
            objPrintPreviewFormEx.ShowDialog()
            objPrintPreviewFormEx.Dispose()
            objSource.Dispose()
        Catch ex As Exception
            ' Any failure, including one inside CreateDocument, is shown as a message. The Dispose
            ' calls after the failing line are then skipped.
            MessageBox.Show(ex.Message, "Report", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' The cursor reset sits after the Try block, so it runs on both the success path and the
        ' error path.
        Cursor = Cursors.Default
    End Sub


    ''' <summary>
    ''' Shows the matched-recipients report by the same steps, fed from the same MigrationSelections
    ''' collection.
    ''' </summary>
    Private Sub butReportMatched_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butReportMatched.Click
        Cursor = Cursors.WaitCursor
        Try
            Dim objPrintPreviewFormEx As New DevExpress.XtraPrinting.Preview.PrintPreviewFormEx
            Dim ObjMatchedRepiCollectionRpt As New RptMatchedRecipientCollection
            objPrintPreviewFormEx.PrintControl.PrintingSystem = ObjMatchedRepiCollectionRpt.PrintingSystem
            objPrintPreviewFormEx.PrintControl.ShowPageMargins = False

            objPrintPreviewFormEx.Text = "Ellerix Matched Recipients Report"
            ObjMatchedRepiCollectionRpt.MatchedRecipient = migrationPack.MigrationSelections
            ObjMatchedRepiCollectionRpt.CreateDocument()
            objPrintPreviewFormEx.ShowDialog()
            objPrintPreviewFormEx.Dispose()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Report", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Shows the storage group and mailstore assignment report by the same steps, again from
    ''' MigrationSelections.
    ''' </summary>
    Private Sub butReportMailStore_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butReportMailStore.Click
        Cursor = Cursors.WaitCursor
        Try
            Dim objPrintPreviewFormEx As New DevExpress.XtraPrinting.Preview.PrintPreviewFormEx
            Dim ObjMatchedRepiCollectionRpt As New RptMailStoreAssignmentRecipientCollection
            objPrintPreviewFormEx.PrintControl.PrintingSystem = ObjMatchedRepiCollectionRpt.PrintingSystem
            objPrintPreviewFormEx.PrintControl.ShowPageMargins = False
            objPrintPreviewFormEx.Text = "Ellerix Storage Group & Mailstore Assignments Report"
            ObjMatchedRepiCollectionRpt.MailStoreAssignedRecipient = migrationPack.MigrationSelections
            ObjMatchedRepiCollectionRpt.CreateDocument()
            objPrintPreviewFormEx.ShowDialog()
            objPrintPreviewFormEx.Dispose()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Report", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Cursor = Cursors.Default

    End Sub

#End Region

#Region "Main Form Handler"

    ''' <summary>
    ''' The confirmation is asked only while _PromptFormClose is set. Answering No cancels the close
    ''' and skips all cleanup, so the helpers stay alive for further work.
    ''' </summary>
    Private Sub FormMigrationLight_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If _PromptFormClose Then
            If MsgBox(EnumAndConstant.STR_AreYouSureYouWantToCloseTheApplicationAnyUnsaved, MsgBoxStyle.YesNo, EnumAndConstant.STR_ConfirmClose) = MsgBoxResult.No Then
                e.Cancel = True
                Return
            End If
        End If
        Try
            ' The target and source proxies are shut down only for sides that are Office 365
            ' based. Each helper is set to Nothing after shutdown so it is not used again.
            If migrationPack.IsOffice365BasedTarget Then
                If Not _Office365Helper_Target Is Nothing Then
                    _Office365Helper_Target.ShutdownProxys()
                    _Office365Helper_Target = Nothing
                End If
            End If
            If migrationPack.IsOffice365BasedSource Then
                If Not _Office365Helper_Source Is Nothing Then
                    _Office365Helper_Source.ShutdownProxys()
                    _Office365Helper_Source = Nothing
                End If
            End If

        Catch ex As Exception
            'Can not dipose remote objects make sure gargabge collection does not throw an Invalid Cast Exception.
        End Try
        ' MAPI disposal has its own Try, so a failure while shutting down the Office 365 proxies
        ' does not stop these objects from being disposed.
        Try
            MapiObjects_Source.Dispose()
            MapiObjects_Target.Dispose()
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Load order matters. Startup checks can end the application with Exit Sub before the list
    ''' views and script fields are set up. The UI settings snapshot is taken last, so it captures
    ''' every default set here.
    ''' </summary>
    Private Sub FrmMig_Load(ByVal sender As Object, ByVal e1 As System.EventArgs) Handles MyBase.Load
        Try
            ' The queue folder is created when it is missing. A failure is only logged and loading
            ' goes on.
            If Not Directory.Exists(queueLoc) Then
                Directory.CreateDirectory(queueLoc)
            End If
        Catch ex As Exception
            Try
                ' Failure to create the queue folder is appended to UnhandledExceptions.txt beside
                ' the executable. Every "Ellerix" in the stack trace is replaced
                ' case-insensitively (count -1, vbTextCompare), and load continues.
                System.IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Diagnostics.Process.GetCurrentProcess.ProcessName & " - Current Method: FormMigrationLight.FrmMig_Load" & vbNewLine & vbTab & ex.Message & vbNewLine & Replace(ex.StackTrace, "Ellerix", "Application", , -1, vbTextCompare) & vbNewLine & vbNewLine)
            Catch
            End Try
        End Try

        ' The version label shows the executable's file version resource.
        Dim appInterface As FileVersionInfo = FileVersionInfo.GetVersionInfo(Application.ExecutablePath)
        lblFileVersion.Text = appInterface.FileVersion


        migrationPack.PackageVersion = migrationPack.PackageVersionConstantInternal
        migrationPack.IsExpress = True

        ' The update check runs on a background worker so that loading is not held up.
        BGwCheckForUpdates.RunWorkerAsync()

        ' Format "N0" shows mailbox sizes as whole numbers with group separators; in an English
        ' culture 1234567 displays as "1,234,567".
        lstvSourceSelectionsLV.SubItemColumns("mbsize").Format = "N0"
        lstvSourceSelectionsLV.SubItemColumns("mbsize").Text = "Mailbox Size (bytes)"
        If Not My.Application.SplashScreen Is Nothing Then
            If My.Application.SplashScreen.Visible = True Then
                ' If closing the splash screen throws, hiding it is tried instead. Both failures
                ' are ignored so that loading continues.
                Try
                    My.Application.SplashScreen.Close()
                Catch ex As Exception
                    Try
                        My.Application.SplashScreen.Hide()
                    Catch
                    End Try
                End Try
            End If
        End If

        If My.Application.ExecutingUserDomain = String.Empty Then
            If My.Application.ExecutingUser <> String.Empty Then
                Text = "Ellerix Express Migrator"
                Text = Text & " - " & EnumAndConstant.RunAS & My.Application.ExecutingUser
                migrationPack.CreatedBy = My.Application.ExecutingUser
            Else
                Text = "Ellerix Express Migrator"
            End If
        ElseIf My.Application.ExecutingUser = String.Empty Then
            Text = "Ellerix Express Migrator"
        Else
            Text = "Ellerix Express Migrator"
            Text = Text & " - " & EnumAndConstant.RunAS & My.Application.ExecutingUserDomain & "\" & My.Application.ExecutingUser
            migrationPack.CreatedBy = My.Application.ExecutingUserDomain & "\" & My.Application.ExecutingUser
        End If


        ' Only exactly one argument is inspected. With no arguments or with several, the window is
        ' made normal. A single argument without "enableadlds" leaves the window state as
        ' designed.
        If My.Application.CommandLineArgs.Count = 1 Then

            ' The check is a case-sensitive substring match, so an argument such as "/enableadlds"
            ' also runs the setup wizard instead of the migrator.
            If My.Application.CommandLineArgs(0).Contains("enableadlds") Then
                Me.WindowState = FormWindowState.Minimized
                Me.Hide()
                Dim ADLDSwizard As New ADLDSSetup

                ADLDSwizard.ShowDialog(Me)

                Me.Visible = False
                ' Clearing _PromptFormClose before Close stops FormClosing from asking for
                ' confirmation when the wizard-only run ends.
                _PromptFormClose = False
                Me.Close()
                Application.Exit()
                Exit Sub
            End If
        Else
            Me.WindowState = FormWindowState.Normal
        End If

        ' The minimum-CPU check is skipped when the SkipCPUMinCheck setting is True. Otherwise a
        ' count of one or fewer ends the application.
        Dim CPUCount As Integer = Environment.ProcessorCount
        ' Application.Exit returns to this method, so Exit Sub ends the load there.
        If HelperClass.ObtainAppSetting("SkipCPUMinCheck", HelperClass.AppSettingType.Control, "Control", False, "") = False AndAlso CPUCount <= 1 Then
            MsgBox("The current host has a single CPU and this application requires a minimum CPU, vCPU, or core " & _
                   "count of two in order to execute. Please select another host or if this host is virtual add at " & _
                   "least one more CPU.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "System requirements not met")
            Me.Hide()
            Application.Exit()
            Exit Sub
        End If

        ' HideSelection is turned off so that selected rows stay highlighted while another control
        ' has focus.
        lstvSourceSelectionsLV.ItemSettings.HideSelection = False
        lstvMatchedRecipientsLV.ItemSettings.HideSelection = False
        lstvMailStoreAssigments.ItemSettings.HideSelection = False
        lstvUnmatchedRecipients.ItemSettings.HideSelection = False

        ' Only the inner "OValue" child of each script and engine field is disabled, so these
        ' values come from the browse handlers rather than from typing.
        txtPreScriptFile.Controls("OValue").Enabled = False
        txtPreScriptEngine.Controls("OValue").Enabled = False

        txtPostScriptFile.Controls("OValue").Enabled = False
        txtPostScriptEngine.Controls("OValue").Enabled = False

        txtFinalizeScriptFile.Controls("OValue").Enabled = False
        txtFinalizeScriptEngine.Controls("OValue").Enabled = False

        txtprebatchscriptScriptFile.Controls("OValue").Enabled = False
        txtprebatchscriptEngine.Controls("OValue").Enabled = False

        exbrADOptions.Groups(0).Expanded = True
        UltraExplorerBar4.Groups(0).Expanded = True

        ' Each recipient list view holds the other in its Tag, linking the matched and unmatched
        ' lists in both directions.
        lstvMatchedRecipientsLV.Tag = lstvUnmatchedRecipients
        lstvUnmatchedRecipients.Tag = lstvMatchedRecipientsLV

        ' A legacy registry flag is only reported here. The dry-run option itself is set in the
        ' wizard.
        If HelperClass.ObtainAppSetting("EnableDryRunMode", HelperClass.AppSettingType.Control, "Control", False, "") = True Then
            MsgBox("The dry run feature is now a setting from within the migration wizard and is no " & _
                   "longer required to be set in the registry. To enable dry run mode, use the check " & _
                   "box on the Migration Platforms screen. This setting will now be removed from the " & _
                   "registry.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Feature change")
        End If

        ' The legacy value is deleted whether or not it was set. Any exception from the lookup or
        ' the deletion is swallowed, so loading continues when the value is absent.
        Try
            HelperClass.GetAppSettingContainerFromRegistry("Control", False, "").DeleteValue("EnableDryRunMode")
        Catch ex As Exception

        End Try


        ' The steps bar and the whole form are invalidated and repainted so the load-time changes
        ' show at once.
        UltraBar_MigSteps.Invalidate()
        UltraBar_MigSteps.Update()
        UltraBar_MigSteps.Refresh()

        Me.Invalidate(True)
        Me.Update()
        ' Tab changes are blocked at startup through AllowTabChange.
        AllowTabChange = False
        ' Saving the configuration at the very end records the default UI settings after all
        ' load-time adjustments.
        _DefaultUISettingsConFig = ConfigSettingsManager1.SaveConfig()
    End Sub

    'If IsConsoleRunning returns true then MigConsole is running in background
    Private Function IsConsoleRunning() As Boolean
        ' Returns True only when a process matching the console's name has a main window title
        ' containing " :: ". Any exception also yields True, so a failed check is treated as a
        ' running console.
        Dim retVal As Boolean = False

        Try
            Dim processlist As Process() = Process.GetProcesses
            Dim cPath As String = HelperClass.GetShortName(AppDomain.CurrentDomain.SetupInformation.ApplicationBase & "MigConsole.exe")
            Dim cname As String = String.Empty

            ' When GetShortName returns an empty string, the plain name "MigConsole" is used.
            ' Otherwise the file name of the short path, without its extension, is used.
            If cPath = "" Then
                cname = "MigConsole"
            Else
                cname = IO.Path.GetFileNameWithoutExtension(cPath)
            End If

            If Not processlist Is Nothing AndAlso IsArray(processlist) Then
                For Each proc As Process In processlist
                    ' Both names are compared case-insensitively, so a process named "MIGCONSOLE"
                    ' matches either way.
                    If proc.ProcessName.Equals("migconsole", StringComparison.OrdinalIgnoreCase) OrElse _
                        proc.ProcessName.Equals(cname, StringComparison.OrdinalIgnoreCase) Then
                        ' A matching process name alone is not enough; the window title must also
                        ' contain " :: ".
                        If proc.MainWindowTitle.Contains(" :: ") Then
                            retVal = True
                            Exit For
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            retVal = True
        End Try

        Return retVal
    End Function

#End Region


    ''' <summary>
    ''' Runs the pre-script engine once for each migration selection, in order, waiting for each run
    ''' to finish before starting the next. Nothing runs when preScriptCollection is Nothing.
    ''' </summary>
    Private Sub butTestScript_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'per each user on the assigned list get the value for each parameter 
        Dim preScriptParameter As String = String.Empty
        Dim preScriptScriptFile As String = txtPreScriptFile.OptionValue
        Dim preScriptScriptEngine As String = txtPreScriptEngine.OptionValue
        Dim ps As New Process()
        If Not preScriptCollection Is Nothing Then
            For Each Sr As MigrationSelection In migrationPack.MigrationSelections
                ' The script path is reset on every pass so that one selection's parameters do not
                ' pile up on the next. GetParameterValues' text is appended straight to the path
                ' with no separator added.
                preScriptScriptFile = txtPreScriptFile.OptionValue
                preScriptParameter = Sr.GetParameterValues(preScriptCollection)
                preScriptScriptFile &= preScriptParameter
                Dim pInfo As New ProcessStartInfo(preScriptScriptEngine, preScriptScriptFile)
                ' One Process object is reused: each pass gives it new StartInfo and starts it
                ' again only after the previous run has exited.
                ps.StartInfo = pInfo
                ps.Start()
                ps.WaitForExit()
            Next
        End If

    End Sub

    Private Sub tabMatchedRecipients_SelectedTabChanged(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinTabControl.SelectedTabChangedEventArgs) Handles tabMatchedRecipients.SelectedTabChanged
        ' The auto-match button is only ever enabled here, when unmatched recipients exist;
        ' emptying the list does not disable it on this path.
        If lstvUnmatchedRecipients.Items.Count <> 0 Then btnAutoMatch.Enabled = True

        ' The first tab shows only the matching combo box. Any other tab shows the auto-match
        ' button and the unmatched combo box instead.
        If tabMatchedRecipients.SelectedTab.Index = 0 Then
            btnAutoMatch.Visible = False
            cboUnmatched.Visible = False
            cboMatching.Visible = True
        Else
            btnAutoMatch.Visible = True
            cboUnmatched.Visible = True
            cboMatching.Visible = False
        End If
    End Sub

    Private Sub butReprovisionMailbox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butReprovisionMailbox.Click
        ' The button's text selects its mode: the reprovision text opens the target store choice,
        ' and the merge text undoes a reprovision for the selected rows.
        If butReprovisionMailbox.Text = EnumAndConstant.txtRepromailbox Then
            Try
                ' Reprovisioning is refused for Office 365 targets. Errors from ShowTargetStore
                ' are shown under the reprovision caption.
                If migrationPack.IsOffice365BasedTarget Then
                    MsgBox("This is not supported for Office 365 based mailboxes.", MsgBoxStyle.Exclamation, "Not supported")
                Else
                    ShowTargetStore()
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, EnumAndConstant.txtRepromailbox, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        ElseIf butReprovisionMailbox.Text = EnumAndConstant.strmerge Then
            If MsgBox(EnumAndConstant.STR_AreYouSureThatYouWantToChangeTheStateBackToMerge, MsgBoxStyle.YesNo, EnumAndConstant.STR_ChangeState) = MsgBoxResult.Yes Then
                Try
                    Dim srlic As UltraListViewSelectedItemsCollection = lstvMailStoreAssigments.SelectedItems
                    Dim item As UltraListViewItem
                    Dim m As MigrationSelection

                    ' For each selected row, the selection whose source DN equals the row's
                    ' SourceDN is found. The row's target columns are restored from the original
                    ' target fields, and the reprovision fields are cleared. Only the first match
                    ' is updated, and rows without a match are left as they are.
                    For i As Integer = 0 To lstvMailStoreAssigments.SelectedItems.Count - 1
                        item = srlic(i)
                        For j As Integer = 0 To migrationPack.MigrationSelections.Count - 1
                            m = migrationPack.MigrationSelections.Item(j)

                            If srlic(i).SubItems("SourceDN").Value = m.SourceRecipient.DN Then  'update selected items
                                item.SubItems("TargetMailStoreDN").Value = m.TargetRecipient.TargetMailStoreDN
                                item.SubItems("TargetServerName").Value = m.TargetRecipient.TargetServerName
                                item.SubItems("TargetStorageGroup").Value = m.TargetRecipient.TargetStorageGroup
                                item.SubItems("TargetMailboxStore").Value = m.TargetRecipient.TargetMailStore
                                item.SubItems("State").Value = "Merge"
                                m.TargetRecipient.TargetReprovisionMailStore = String.Empty
                                m.TargetRecipient.TargetReprovisionMailStoreDN = String.Empty
                                m.TargetRecipient.TargetReprovisionServerName = String.Empty
                                m.TargetRecipient.TargetReprovisionStorageGroup = String.Empty
                                m.MailboxMergeState = EnumAndConstant.MailboxState.Merge
                                Exit For
                            End If
                        Next
                    Next
                    ' The button goes back to reprovision mode only when the loop finishes. An
                    ' exception leaves the merge text in place, along with any rows already
                    ' reverted.
                    butReprovisionMailbox.Text = EnumAndConstant.txtRepromailbox
                Catch ex As Exception
                    MessageBox.Show(ex.Message, EnumAndConstant.strmerge, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If
        End If
    End Sub

    Private Sub lstvMatchedRecipientsLV_ItemSelectionChanged(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinListView.ItemSelectionChangedEventArgs) Handles lstvMatchedRecipientsLV.ItemSelectionChanged
        ' Unmatching is possible only while at least one matched row is selected.
        If lstvMatchedRecipientsLV.SelectedItems.Count > 0 Then
            btnUnmatchSelected.Enabled = True
        Else
            btnUnmatchSelected.Enabled = False
        End If
    End Sub

    Private Sub cboMatching_SelectionChanged(sender As Object, e As EventArgs) Handles cboMatching.SelectionChanged
        Try
            ' Regrouping runs only when the matched list has items. Focus goes back to the list
            ' either way, so keyboard navigation continues there after the combo box changes.
            If lstvMatchedRecipientsLV.Items.Count > 0 Then
                GroupTargetMatchingSelection(False, False)
            End If
            lstvMatchedRecipientsLV.Focus()
        Catch ex As Exception
            MessageBox.Show(ex.Message, EnumAndConstant.STR_MatchedUsersGroupingError, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
