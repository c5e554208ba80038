' Handles button, list and form events of the migration window: creating accounts or running a
' scan first, enabling buttons from the current list selections, picking pre-, post- and
' finalize-script files and their engines, and opening print previews of the migration selections.
' The load handler prepares registry values, the queue folder, the window title and control
' defaults. It may instead hand the run to the ADLDS setup dialog or stop on a single-CPU host,
' and it ends by saving a snapshot of the default settings. The closing handler asks for
' confirmation when _PromptFormClose is set, then shuts down Office 365 proxies and disposes the
' MAPI objects. Most handlers share migrationPack, and all three reports read its
' MigrationSelections.
Imports Mapi.NET
Imports Infragistics
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinListView
Imports Infragistics.Win.UltraWinDock
Imports UI.ConfigSettingsManager
Imports UI.Helper
Imports Ellerix.Common.Object
Imports System.Runtime.InteropServices
Imports Microsoft.Win32.SafeHandles
Imports Ellerix.ADGlobalCatalogConnection.ADGC
Imports Ellerix.Common.ADGC
Imports PowerShellScripting
Imports Ellerix.Common
Imports Ellerix.TORRADORCommon
Imports System.Text.RegularExpressions
Imports System.ServiceProcess
Imports System.Runtime.InteropServices.Marshal
Imports DevExpress.XtraPrinting.Preview
Imports Ellerix.Common.Droplets
Imports System.Xml
Imports Ellerix.Wizard.ConnectionSelection
Imports ImSOnlineProxy
Imports System.DirectoryServices.ActiveDirectory
Imports System.Globalization.CultureInfo
Imports System.Globalization.RegionInfo
Imports Microsoft.Win32


Partial Public Class FormMigration
    Inherits System.Windows.Forms.Form

    Private Sub butCreateADAccountForSelected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCreateADAccountForSelected.Click
        ' Dry-run and intra-org migrations mark the scan as already done, and this state is kept
        ' in the autoScanDone field, so in those modes accounts are created straight away without
        ' the scan prompt.
        If migrationPack.IsDryRunMode OrElse migrationPack.MigrationType.IntraOrgMigration Then autoScanDone = True
        DoShowHideCustomMatchLabel()
        If autoScanDone = False Then
            ' If the user answers No, nothing happens. Yes only starts the scan; accounts are not
            ' created in this click.
            If MessageBox.Show(EnumAndConstant.CreateUsersPreMessage, "Create users", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                StartAutoScan("")
            End If
        Else
            CreateAccounts()
        End If
    End Sub

    Private Sub lstvSourceSelectionsLV_SelectionChanged(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinListView.ItemSelectionChangedEventArgs) Handles lstvSourceSelectionsLV.ItemSelectionChanged
        ' The remove and VIP buttons are usable only while at least one source item is selected.
        If lstvSourceSelectionsLV.SelectedItems.Count > 0 Then
            butRemoveSelected.Enabled = True
            BtnMarkASVIP.Enabled = True
        Else
            butRemoveSelected.Enabled = False
            BtnMarkASVIP.Enabled = False
        End If
    End Sub

    Private Sub lstvMailStoreAssigments_SelectionChanged(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinListView.ItemSelectionChangedEventArgs) Handles lstvMailStoreAssigments.ItemSelectionChanged

        ' This is only a first setting. The state checks below overwrite the store button in every
        ' branch.
        If lstvMailStoreAssigments.SelectedItems.Count >= 1 Then
            butSetTargetStoreforSelected.Enabled = True
        Else
            butSetTargetStoreforSelected.Enabled = False
        End If

        Dim i As UltraWinListView.UltraListViewItem


        Dim countSetToMerge As Integer = 0
        Dim countReprovision As Integer = 0
        Dim countAssigned As Integer = 0
        Dim countUnassign As Integer = 0

        ' Counts the selected items by the text in their State sub-item. Items with any other
        ' state fall into none of the four counters.
        For iCount As Integer = 0 To lstvMailStoreAssigments.SelectedItems.Count - 1

            i = lstvMailStoreAssigments.SelectedItems(iCount)

            If i.SubItems("State").Value = "Merge" Then

                countSetToMerge += 1

            ElseIf i.SubItems("State").Value = "Reprovision" Then

                countReprovision += 1

            ElseIf i.SubItems("State").Value = "Assigned" Then

                countAssigned += 1

            ElseIf i.SubItems("State").Value = "Unassigned" Then

                countUnassign += 1

            End If

        Next


        ' Example: two Merge items give counts 2,0,0,0, so this branch runs. One Merge plus one
        ' Assigned item matches no earlier branch and reaches Else, which disables both buttons.
        ' An empty selection also reaches Else, because the Assigned or Unassigned test is false.
        If countSetToMerge > 0 And countReprovision = 0 And countAssigned = 0 And countUnassign = 0 Then

            'All set to merge then disable assign
            butReprovisionMailbox.Text = "Reprovision Mailbox"
            butReprovisionMailbox.Enabled = True
            butSetTargetStoreforSelected.Enabled = False

        ElseIf countSetToMerge = 0 And countReprovision > 0 And countAssigned = 0 And countUnassign = 0 Then


            'All set to reprovision
            butReprovisionMailbox.Text = "Merge Mailbox"
            butReprovisionMailbox.Enabled = True
            butSetTargetStoreforSelected.Enabled = False

        ElseIf countSetToMerge = 0 And countReprovision = 0 And (countAssigned > 0 Or countUnassign > 0) Then

            'Some mixture of assigned, unassigned
            butReprovisionMailbox.Enabled = False
            butSetTargetStoreforSelected.Enabled = True

        Else
            'selection is mixture - which would mess up the SG, Store and Reprovision options - so disable them

            butSetTargetStoreforSelected.Enabled = False
            butReprovisionMailbox.Enabled = False

        End If

        ' The license button is left untouched for other targets.
        If migrationPack.IsOffice365BasedTarget() Then
            ' The button is enabled when at least one Assigned item and no Merge item is selected.
            ' Reprovision or Unassigned items in the same selection do not disable it.
            If countAssigned <> 0 AndAlso countSetToMerge = 0 Then
                'ALL Selected items are in the correct state. enable the license selector.
                ButSelectO365License.Enabled = True
            Else
                'One or more items are not in the correct state.  Disable the license selector 
                ButSelectO365License.Enabled = False
            End If
        End If

    End Sub


    Private Sub cboGroupByMailStore_SelectionChanged(sender As Object, e As EventArgs) Handles cboGroupByMailStore.SelectionChanged
        Try
            ' Regrouping rebuilds the list, so focus is returned to it afterwards. An
            ' ArgumentOutOfRangeException is reported under its own shorter title.
            GroupMailStorreAssignmentScreen(False)
            lstvMailStoreAssigments.Focus()

        Catch axE As ArgumentOutOfRangeException
            MessageBox.Show(axE.Message, "Grouping Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Mail Store Assigned Users Grouping Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    Private Sub butPreScriptBrowseFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butPreScriptBrowseFile.Click
        Dim scriptApp As String
        Dim localFilePath As String = GetFileNameFromOpenFileDialog()
        ' A cancelled dialog gives Nothing or an empty string, and then every field is left as it
        ' was.
        If localFilePath IsNot Nothing AndAlso localFilePath <> String.Empty Then
            Dim ext As String = IO.Path.GetExtension(localFilePath)
            ' The check ignores case because of ToUpper, so "Plan.Pdf" is rejected. Only these
            ' document extensions are refused; any other extension is accepted as a script.
            If ext.ToUpper.Equals(".DOC") Or ext.ToUpper.Equals(".XLS") Or ext.ToUpper.Equals(".PPT") Or _
                ext.ToUpper.Equals(".PDF") Or ext.ToUpper.Equals(".XML") Or ext.ToUpper.Equals(".WP") Or _
                ext.ToUpper.Equals(".MDB") Or ext.ToUpper.Equals(".MPP") Then
                MessageBox.Show("Selected file is not in supported format", "Invalid file format", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End If
            ' The path is stored before the engine lookup. If the lookup throws, the file path
            ' stays set but the engine and the run checkbox are not touched.
            txtPreScriptFile.OptionValue = localFilePath
            Try
                scriptApp = NativeMethods.FindExecutable(localFilePath)
            Catch mEx As ExceptionHandling.TorradorException
                MessageBox.Show(mEx.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try
            If scriptApp <> String.Empty Then
                ' The final character of the returned engine path is dropped before it is
                ' validated and stored.
                scriptApp = scriptApp.Remove(scriptApp.Length - 1, 1)
                If HelperClass.IsPathValid(scriptApp) Then
                    txtPreScriptEngine.OptionValue = scriptApp
                    Me.chkRunPreScript.Checked = True
                    Me.chkRunPreScript.Enabled = True
                Else
                    ' When no valid engine is found, the engine box is enabled so one can be
                    ' entered by hand.
                    MessageBox.Show(EnumAndConstant.UnableToFindScriptApplication, "Unable to find script engine", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    txtPreScriptEngine.Enabled = True
                End If
            End If

        End If
    End Sub

    Private Sub butBrowsePostScriptFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butBrowsePostScriptFile.Click

        Dim scriptApp As String = String.Empty
        Dim localFilePath As String = GetFileNameFromOpenFileDialog()
        ' Works like the pre-script browse handler, except that no extension is refused and no
        ' message is shown when the engine path is invalid.
        If localFilePath IsNot Nothing AndAlso localFilePath <> String.Empty Then
            txtPostScriptFile.OptionValue = localFilePath
            Try
                scriptApp = NativeMethods.FindExecutable(localFilePath)
            Catch mEx As ExceptionHandling.TorradorException
                MessageBox.Show(mEx.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try
            If scriptApp <> String.Empty Then
                scriptApp = scriptApp.Remove(scriptApp.Length - 1, 1)
                If HelperClass.IsPathValid(scriptApp) Then
                    txtPostScriptEngine.OptionValue = scriptApp
                    Me.chkRunPostScript.Checked = True
                    Me.chkRunPostScript.Enabled = True
                Else
                    txtPostScriptEngine.Enabled = True
                End If
            End If

        End If
    End Sub

    Private Sub butBrowseFinalizeScriptFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butBrowseFinalizeScriptFile.Click
        Dim scriptApp As String
        Dim localFilePath As String = GetFileNameFromOpenFileDialog()
        If localFilePath IsNot Nothing AndAlso localFilePath <> String.Empty Then
            txtFinalizeScriptFile.OptionValue = localFilePath
            Try
                scriptApp = NativeMethods.FindExecutable(localFilePath)
            Catch mEx As ExceptionHandling.TorradorException
                MessageBox.Show(mEx.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try
            If scriptApp <> String.Empty Then
                scriptApp = scriptApp.Remove(scriptApp.Length - 1, 1)
                If HelperClass.IsPathValid(scriptApp) Then
                    txtFinalizeScriptEngine.OptionValue = scriptApp
                    Me.chkRunFinalizeScript.Checked = True
                    Me.chkRunFinalizeScript.Enabled = True
                Else
                    txtFinalizeScriptEngine.Enabled = True
                End If
            End If
        End If
        ' This runs even after a cancelled dialog, so the parameter button is enabled whenever
        ' both values are already set. This handler never disables it.
        If txtFinalizeScriptFile.OptionValue <> "" And txtFinalizeScriptEngine.OptionValue <> "" Then
            butFinalizeScriptParameter.Enabled = True
        End If
    End Sub

    Private Sub butReportSourceObjects_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butReportSourceObjects.Click

        Me.Cursor = Cursors.WaitCursor

        Try

            ' Each report handler follows the same order: bind the preview to the report's
            ' printing system, give the report its data, build the pages with CreateDocument, then
            ' show the preview modally. The form and the report are disposed after the dialog
            ' closes.
            Dim ppFrm As New DevExpress.XtraPrinting.Preview.PrintPreviewFormEx
            Dim rptSourceObjects As New RptSourceRecipientCollection
            ppFrm.PrintControl.PrintingSystem = rptSourceObjects.PrintingSystem
            ppFrm.PrintControl.ShowPageMargins = False
            ppFrm.Text = "Ellerix Source Recipients Report"

            ' This is the same MigrationSelections collection that the matched and mail-store
            ' reports receive. Each report class decides what part of it to print.
            rptSourceObjects.SourceRecipients = migrationPack.MigrationSelections

            rptSourceObjects.CreateDocument()

            ppFrm.ShowDialog()
            ppFrm.Dispose()
            rptSourceObjects.Dispose()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Report", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        ' The cursor is restored after the Try block, so it returns to normal whether the report
        ' succeeds or fails.
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub butReportMatched_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butReportMatched.Click

        Me.Cursor = Cursors.WaitCursor

        Try
            Dim ppFrm As New DevExpress.XtraPrinting.Preview.PrintPreviewFormEx
            Dim rptMatchedSources As New RptMatchedRecipientCollection
            ppFrm.PrintControl.PrintingSystem = rptMatchedSources.PrintingSystem
            ppFrm.PrintControl.ShowPageMargins = False
            ppFrm.Text = "Ellerix Matched Recipients Report"

            ' CreateDocument must come after this assignment so the pages are built from the
            ' current selections.
            rptMatchedSources.MatchedRecipient = migrationPack.MigrationSelections

            rptMatchedSources.CreateDocument()

            ppFrm.ShowDialog()
            ppFrm.Dispose()
            rptMatchedSources.Dispose()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Report", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Me.Cursor = Cursors.Default

    End Sub

    Private Sub butReportMailStore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butReportMailStore.Click

        Me.Cursor = Cursors.WaitCursor

        Try

            Dim ppFrm As New DevExpress.XtraPrinting.Preview.PrintPreviewFormEx
            Dim rptMailStoreAssignedUsers As New RptMailStoreAssignmentRecipientCollection
            ppFrm.PrintControl.PrintingSystem = rptMailStoreAssignedUsers.PrintingSystem
            ppFrm.PrintControl.ShowPageMargins = False
            ppFrm.Text = "Ellerix Storage Group & Mailstore Assignments Report"

            ' The mail-store report uses the same selections collection, under a different
            ' property.
            rptMailStoreAssignedUsers.MailStoreAssignedRecipient = migrationPack.MigrationSelections

            rptMailStoreAssignedUsers.CreateDocument()
            ppFrm.ShowDialog()
            ppFrm.Dispose()
            rptMailStoreAssignedUsers.Dispose()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Report", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub FormMigration_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' With _PromptFormClose False, as the ADLDS path in the load handler sets it, the form
        ' closes without asking. Answering No cancels the close and skips all cleanup below.
        If _PromptFormClose = True Then
            If (MsgBox(EnumAndConstant.STR_AreYouSureYouWantToCloseTheApplicationAnyUnsaved, MsgBoxStyle.YesNo, EnumAndConstant.STR_ConfirmClose) = MsgBoxResult.No) Then
                e.Cancel = True
                Exit Sub
            End If

        End If
        Try
            ' Proxy shutdown errors are swallowed so the close continues. The reference is cleared
            ' so a later close cannot shut down the proxies twice.
            If migrationPack.IsOffice365BasedTarget Then
                If _Office365Helper IsNot Nothing Then
                    _Office365Helper.ShutdownProxys()
                    _Office365Helper = Nothing
                End If
            End If
        Catch ex As Exception

        End Try

        ' This block is separate from the Office 365 one, so the MAPI objects are disposed even
        ' when the proxy shutdown fails.
        Try
            'dispose of the MAPI objects
            MapiObjects_Source.Dispose()
            MapiObjects_Target.Dispose()
        Catch ex As Exception

        End Try


    End Sub

    Private Sub FrmMig_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Any exception not caught further down ends the load through the Return below after
        ' an error message, so every later step, including the default settings snapshot, is
        ' skipped.
        Try
            'We are force saving the default value to prevent the setvalue error from the native API
            Using regKey As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Ellerix\AutoDiscover")
                ' Reads the current value, or the fixed default pattern when none exists, and
                ' writes it back. After this the value always exists under the key, which
                ' CreateSubKey opens or creates.
                Dim existingValue As String = regKey.GetValue("ForceOutlookAnywhereHostNamePattern", "^BOGUS-`214C1666-A276-44FA-BBD9-9E6146F0D703$")
                regKey.SetValue("ForceOutlookAnywhereHostNamePattern", existingValue)
            End Using

            'Hide Notification and SharePoint tabs
            Dim notificationTab As UltraWinTabControl.UltraTab
            ' Each lookup finds the tab whose page is the named tab page and hides that tab.
            notificationTab = MigOptions.Tabs.OfType(Of UltraWinTabControl.UltraTab)().FirstOrDefault(Function(__) __.TabPage Is tabPageNotificationSettings)
            notificationTab.Visible = False

            Dim sharePointTab As UltraWinTabControl.UltraTab
            sharePointTab = MigOptions.Tabs.OfType(Of UltraWinTabControl.UltraTab)().FirstOrDefault(Function(__) __.TabPage Is tabPageSharePoint)
            sharePointTab.Visible = False

            Dim outlookExe As Tuple(Of String, Version) = AutoDiscoverUtils.OutlookExe

            ' Example: an Outlook major version of 16 opens
            ' "Software\Microsoft\Office\16.0\Common\Identity". These keys are only opened for
            ' writing and changed when they already exist; missing keys are not created.
            If outlookExe.Item2.Major >= 15 Then
                'Extra Login Prompts when running ADLDS Setup Tool
                'ADLDS Setup tool will not run unless space in the name 
                '.. Disable ADAL see https://technet.microsoft.com/en-us/library/dn720473(v=office.16).aspx
                'MS Branding Guidelines does not allow us to disable ADAL. This may change.


                Using MapiBauteruUnlockerSubKey As RegistryKey = Registry.CurrentUser.OpenSubKey($"Software\Microsoft\Office\{outlookExe.Item2.Major}.0\Common\Identity", True)
                    If MapiBauteruUnlockerSubKey IsNot Nothing Then
                        MapiBauteruUnlockerSubKey.SetValue("EnableADAL", 0)

                        MapiBauteruUnlockerSubKey.SetValue("DisableADALatopWAMOverride", 0)
                        MapiBauteruUnlockerSubKey.SetValue("DisableAADWAM", 1) 'remove pop up with to add a work or school account.
                        MapiBauteruUnlockerSubKey.SetValue("DisableADALaptopWAMOverride", 0)
                    End If

                End Using

                'AutoDiscover Error when passing wrong credentials
                Using MapiBauteruUnlockerSubKey As RegistryKey = Registry.CurrentUser.OpenSubKey($"Software\Microsoft\Exchange", True)
                    If MapiBauteruUnlockerSubKey IsNot Nothing Then
                        MapiBauteruUnlockerSubKey.SetValue("AlwaysUseMSOAuthForAutoDiscover", 1)
                    End If
                End Using
            End If

            Try
                ' A failure here is written to UnhandledExceptions.txt in the application folder
                ' and the load goes on. The entry has a sortable timestamp, the process name, the
                ' message and the stack trace with one namespace word replaced by "Application". A
                ' failure while writing the log is ignored.
                If IO.Directory.Exists(queueLoc) = False Then
                    IO.Directory.CreateDirectory(queueLoc)
                End If
            Catch ex As Exception
                Try
                    IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - " & "Current Method: FormMigration.FrmMig_Load" & vbNewLine & vbTab & ex.Message & vbNewLine & Replace(ex.StackTrace, "Ellerix", "Application") & vbNewLine & vbNewLine)
                Catch
                End Try
            End Try

            ' The version shown on the label and in the title comes from the running executable's
            ' file version.
            Dim myFileVersionInfo As FileVersionInfo = FileVersionInfo.GetVersionInfo(Application.ExecutablePath)
            lblFileVersion.Text = myFileVersionInfo.FileVersion

            migrationPack.PackageVersion = migrationPack.PackageVersionConstantInternal
            ' The update check runs on a background worker, at the same time as the rest of this
            ' load.
            BGwCheckForUpdates.RunWorkerAsync()

            With UltraLabel9
                .Text = .Text + " " + myFileVersionInfo.FileMajorPart.ToString() + "." + myFileVersionInfo.FileMinorPart.ToString()
                ' The N0 format shows sizes with group separators and no decimals, so 1234567
                ' appears as 1,234,567 in a culture that uses commas.
                lstvSourceSelectionsLV.SubItemColumns("mbsize").Format = "N0"
                lstvSourceSelectionsLV.SubItemColumns("mbsize").Text = "Mailbox Size (bytes)"
                rdoCoexistenceMode.CheckedIndex = 1

                If My.Application.SplashScreen IsNot Nothing AndAlso My.Application.SplashScreen.Visible Then
                    Try
                        ' If Close fails, the splash screen is hidden instead. Errors from both
                        ' are ignored.
                        My.Application.SplashScreen.Close()
                    Catch
                        Try
                            My.Application.SplashScreen.Hide()
                        Catch
                        End Try
                    End Try
                End If


                ' Select Case True takes the first case that is true. A user with no domain gives
                ' "Name vX.Y - RunAs user". With no user, only the name and version are shown and
                ' CreatedBy is left unchanged. Otherwise domain DOM and user admin give
                ' "DOM\admin" in both the title and CreatedBy.
                Select Case True
                    Case My.Application.ExecutingUserDomain = String.Empty AndAlso My.Application.ExecutingUser <> String.Empty
                        Me.Text = EnumAndConstant.ApplicationName(My.Application.IsOem) & " v" & myFileVersionInfo.FileMajorPart.ToString() + "." + myFileVersionInfo.FileMinorPart.ToString()
                        Me.Text += " - " & EnumAndConstant.RunAS & My.Application.ExecutingUser
                        migrationPack.CreatedBy = My.Application.ExecutingUser

                    Case My.Application.ExecutingUser = String.Empty
                        Me.Text = EnumAndConstant.ApplicationName(My.Application.IsOem) & " v" & myFileVersionInfo.FileMajorPart.ToString() + "." + myFileVersionInfo.FileMinorPart.ToString()
                    Case Else
                        Me.Text = EnumAndConstant.ApplicationName(My.Application.IsOem) & " v" & myFileVersionInfo.FileMajorPart.ToString() + "." + myFileVersionInfo.FileMinorPart.ToString()
                        Me.Text += " - " & EnumAndConstant.RunAS & My.Application.ExecutingUserDomain & "\" & My.Application.ExecutingUser
                        migrationPack.CreatedBy = My.Application.ExecutingUserDomain & "\" & My.Application.ExecutingUser
                End Select

                ' Only exactly one argument that contains "enableadlds" (the match is
                ' case-sensitive) starts the setup path. With any other argument count the window
                ' is set to Normal. A single argument without that text leaves the window state
                ' unchanged.
                If My.Application.CommandLineArgs.Count = 1 Then
                    If My.Application.CommandLineArgs(0).Contains("enableadlds") Then
                        Me.WindowState = FormWindowState.Minimized
                        Me.Hide()
                        Dim frm As New ADLDSSetup
                        frm.ShowDialog(Me)
                        Me.Visible = False
                        ' Clearing the flag before Close lets the closing handler skip its
                        ' confirmation prompt and go straight to cleanup.
                        _PromptFormClose = False
                        Me.Close()
                        System.Windows.Forms.Application.Exit()
                        Exit Sub
                    End If
                Else
                    Me.WindowState = FormWindowState.Normal
                End If

                ' ProcessorCount counts logical processors, so a single core that exposes two
                ' hardware threads reports 2 and passes the check.
                Dim coreCount As Integer = Environment.ProcessorCount
                ' Application.Exit returns to this method, so Exit Sub ends the load there.
                ' Setting SkipCPUMinCheck to True skips the core
                ' check entirely.
                If HelperClass.ObtainAppSetting("SkipCPUMinCheck", HelperClass.AppSettingType.ControlOnly, "Control", False, "") = False AndAlso coreCount <= 1 Then
                    MsgBox("The current host has a single CPU and this application requires a minimum CPU, vCPU, or core count of two in order to execute. Please select another host or if this host is virtual add at least one more CPU.", vbExclamation + vbOKOnly, "System requirements not met")
                    Me.Hide()
                    System.Windows.Forms.Application.Exit()
                    Exit Sub
                End If

                ' With HideSelection off, selected items stay highlighted while the lists do not
                ' have focus, so the selection-based button states above stay visible.
                Me.lstvSourceSelectionsLV.ItemSettings.HideSelection = False
                Me.lstvMatchedRecipientsLV.ItemSettings.HideSelection = False
                Me.lstvMailStoreAssigments.ItemSettings.HideSelection = False
                Me.lstvUnmatchedRecipients.ItemSettings.HideSelection = False

                ' The inner OValue editors are disabled, so these paths are filled by the browse
                ' handlers instead of typing.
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

                Me.rdoContactCreationOptions.CheckedIndex = 0
                ' Each list's Tag holds the other list, so the matched and unmatched lists are
                ' linked in both directions.
                lstvMatchedRecipientsLV.Tag = lstvUnmatchedRecipients
                lstvUnmatchedRecipients.Tag = lstvMatchedRecipientsLV

                ' The legacy dry-run setting only causes a notice. It does not turn dry-run mode
                ' on.
                If HelperClass.ObtainAppSetting("EnableDryRunMode", HelperClass.AppSettingType.ControlOnly, "Control", False, "") = True Then
                    MsgBox("The dry run feature is now a setting from within the migration wizard and is no longer required to be set in the registry. To enable dry run mode, use the check box on the Migration Platforms screen. This setting will now be removed from the registry.", vbInformation, "Feature change")
                End If
                Try
                    ' "NoValue" tells an absent value apart from a present one. The value is
                    ' deleted whatever it holds, and errors here are ignored.
                    If HelperClass.GetAppSettingContainerFromRegistry("Control", False, "").GetValue("EnableDryRunMode", "NoValue") <> "NoValue" Then
                        HelperClass.GetAppSettingContainerFromRegistry("Control", False, "").DeleteValue("EnableDryRunMode")
                    End If

                Catch ex As Exception

                End Try
                ' The step bar and the whole form are repainted at once, before the load finishes.
                UltraBar_MigSteps.Invalidate()
                UltraBar_MigSteps.Update()
                UltraBar_MigSteps.Refresh()
                Me.Invalidate(True)
                Me.Update()

                AllowTabChange = False
                ' This is the last step, so the snapshot captures the control defaults set above
                ' rather than the designer values.
                _DefaultUISettingsConFig = ConfigSettingsManager1.SaveConfig
            End With

        Catch ex As Exception
            ' The message is shown and the load ends there, but the form itself still opens.
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End Try
    End Sub
End Class
