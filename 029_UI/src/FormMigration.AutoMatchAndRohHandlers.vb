' Handles a group of migration-form events: selecting mail store assignments by state, starting an
' automatic account match with an optional OU as the search root, exporting unmatched recipients
' to a tab-separated file, and collecting credentials, RPC-over-HTTPS settings, contact-address
' options and a consolidated log location. Most handlers either read or write the shared
' migrationPack settings object or copy a dialog's result into a control. The form fields
' _AdvancedButtonClicked, _Delay_Cancel and _Delay_GONOW are flags that one handler sets for other
' code to read. The RPC-over-HTTPS buttons keep their settings string in their Tag, and their
' paint handlers read it to show whether settings exist. Option Strict Off lets the Object-typed
' subitem values and Tags be compared with strings directly.
Option Strict Off
Option Explicit On

Imports Ellerix.Components.UI
Imports System.DirectoryServices
Imports System.Runtime.InteropServices

Imports Migration.Common
Imports Migration.Common.PSExectuor
Imports Migration.Common.PSExectuor.ADObjectBrowser
Imports System.IO
Imports System.ServiceProcess
Imports Migration.Common.Migration
Imports WindowsEnvironmentPickers
Imports Ellerix.TORRADORAdBrowser
Imports Ellerix.Migration.Extensions.Reporting.Commands
Imports DevExpress.XtraReports.UI

Imports Ellerix.Kit.ExtensionsAndUtils
Imports Infragistics.Win.UltraWinListView
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.ExchangeDelegatesProcessor

Partial Public Class FormMigration
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Selects store assignment rows grouped by their State subitem. If rows of more than one of
    ''' the four known states exist, a dialog shows a count per state and lets the user pick which
    ''' states to select. Rows whose State is none of the four are never selected. For example, 3
    ''' Merge rows and 2 Assigned rows give a flag sum of 2, so the dialog appears. Five Merge rows
    ''' alone give a sum of 1, and all five are selected without asking.
    ''' </summary>
    Private Sub cmdmailstoneselectall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdmailstoneselectall.Click
        ' Returning before BeginUpdate means no matching EndUpdate call is owed on an empty list.
        If lstvMailStoreAssigments.Items.Count = 0 Then
            Exit Sub
        End If
        Try
            lstvMailStoreAssigments.BeginUpdate()
            Dim selectedSafeItems As New List(Of UltraListViewItem)
            Dim mergeList As New List(Of UltraListViewItem)
            Dim unassignedList As New List(Of UltraListViewItem)
            Dim reProvisionedList As New List(Of UltraListViewItem)
            Dim assignedList As New List(Of UltraListViewItem)
            ' Each flag is set to 1 when at least one row of its state is seen, so their sum
            ' counts the distinct states present, not the rows.
            Dim mergeEx As Integer
            Dim reProvisionedEx As Integer
            Dim assignedEx As Integer
            Dim unAssignedEx As Integer
            For Each item As UltraListViewItem In lstvMailStoreAssigments.Items
                If item.SubItems("State").Value = "Merge" Then
                    mergeList.Add(item)
                    mergeEx = 1
                ElseIf item.SubItems("State").Value = "Reprovision" Then
                    reProvisionedList.Add(item)
                    reProvisionedEx = 1

                ElseIf item.SubItems("State").Value = "Assigned" Then
                    assignedList.Add(item)
                    assignedEx = 1

                ElseIf item.SubItems("State").Value = "Unassigned" Then
                    unassignedList.Add(item)
                    unAssignedEx = 1
                End If
            Next
            ' This clears the earlier selection in the store assignment list that is filled
            ' below.
            lstvMailStoreAssigments.SelectedItems.Clear()


            If mergeEx + reProvisionedEx + assignedEx + unAssignedEx > 1 Then

                Dim selector As New frmSelectTypeForStoreAssignment
                selector.lblAssigned.Text = "Total: " & assignedList.Count
                selector.lblMerge.Text = "Total: " & mergeList.Count
                selector.lblReprovisioned.Text = "Total: " & reProvisionedList.Count
                selector.lblUnassigned.Text = "Total: " & unassignedList.Count
                ' On OK, only the checked states are selected. Cancelling or closing the dialog
                ' falls through to selecting every known state.
                If selector.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

                    ' Rows are added by state in a fixed order: assigned, merge, reprovisioned,
                    ' then unassigned. Unchecked states are skipped.
                    If selector.chkAssigned.Checked Then selectedSafeItems.AddRange(assignedList.ToArray)
                    If selector.chkMerge.Checked Then selectedSafeItems.AddRange(mergeList.ToArray)
                    If selector.chkReprovisioned.Checked Then selectedSafeItems.AddRange(reProvisionedList.ToArray)
                    If selector.chkUnassigned.Checked Then selectedSafeItems.AddRange(unassignedList.ToArray)
                Else
                    selectedSafeItems.AddRange(assignedList.ToArray)
                    selectedSafeItems.AddRange(mergeList.ToArray)
                    selectedSafeItems.AddRange(reProvisionedList.ToArray)
                    selectedSafeItems.AddRange(unassignedList.ToArray)

                End If
                selector = Nothing
            Else
                selectedSafeItems.AddRange(assignedList.ToArray)
                selectedSafeItems.AddRange(mergeList.ToArray)
                selectedSafeItems.AddRange(reProvisionedList.ToArray)
                selectedSafeItems.AddRange(unassignedList.ToArray)

            End If
            ' The selection was cleared above, so it ends up holding exactly the chosen rows.
            lstvMailStoreAssigments.SelectedItems.AddRange(selectedSafeItems.ToArray)
            lstvMailStoreAssigments.EndUpdate()
        Catch ex As Exception
            ' EndUpdate is repeated here so the list resumes drawing after a failure. The
            ' exception itself is dropped without a message.
            lstvMailStoreAssigments.EndUpdate()
        End Try


    End Sub

    ''' <summary>
    ''' Rejects dry-run and intra-org migrations, then scans with an empty root, meaning no OU was
    ''' picked. In dry-run mode the handler still exits when the warning is suppressed; only the
    ''' message is skipped. Unlike the ClosedUp handler, this path does not check for an Office 365
    ''' based target.
    ''' </summary>
    Private Sub btnAutoMatch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAutoMatch.Click
        DoShowHideCustomMatchLabel()
        If Me.migrationPack.IsDryRunMode Then
            If SupressAllDryRunWarnings Then
            Else
                MsgBox("You cannot use this feature in Dry Run Mode. You must use the create accounts button.", MsgBoxStyle.Information)
            End If
            Exit Sub
        End If
        If Me.migrationPack.MigrationType.IntraOrgMigration Then
            MsgBox("You cannot use this feature in intra-org (Mixed Mode) migrations. You must use the create accounts button.", MsgBoxStyle.Information)
            Exit Sub
        End If

        Try
            StartAutoScan("")
        Catch ex As Exception
            MessageBox.Show(ex.Message, "AutoScan Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Only raises the flag and closes the drop-down. The ClosedUp handler reads the flag to decide
    ''' whether to ask for an OU before scanning.
    ''' </summary>
    Private Sub AutoMatchByContainer_Click(sender As Object, e As EventArgs) Handles AutoMatchByContainer.Click
        _AdvancedButtonClicked = True
        btnAutoMatch.CloseUp()
    End Sub
    ''' <summary>
    ''' Runs whenever the drop-down closes and applies three mode checks, one more than the button
    ''' click does. An OU browse and scan happen only when the container item set the flag.
    ''' </summary>
    Private Sub btnAutoMatch_ClosedUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAutoMatch.ClosedUp


        If Me.migrationPack.IsDryRunMode Then
            If SupressAllDryRunWarnings Then
            Else
                MsgBox("You cannot use this feature in Dry Run Mode. You must use the create accounts button.", MsgBoxStyle.Information)
            End If
            Exit Sub
        End If
        If Me.migrationPack.MigrationType.IntraOrgMigration Then
            MsgBox("You cannot use this feature in intra-org (Mixed Mode) migrations. You must use the create accounts button.", MsgBoxStyle.Information)
            Exit Sub
        End If
        If migrationPack.IsOffice365BasedTarget Then
            MsgBox("You cannot use this feature in Office 365 based migrations.", MsgBoxStyle.Information)
            Exit Sub
        End If
        If _AdvancedButtonClicked Then
            ' The flag is cleared before browsing, so a later close of the drop-down does not
            ' reopen the OU browser, even if browsing throws.
            _AdvancedButtonClicked = False
            Try


                Dim SearchRoot As String = ShowTreeView(AdBrowser.AllowedObjectTypes.OrganizationalUnit, Me.migrationPack.TargetEnvironment, True, "ContainerPath", False, "Select OU as search root")
                ' An empty result is treated as a cancelled browse, and no scan starts.
                If SearchRoot = String.Empty Then Exit Sub

                StartAutoScan(SearchRoot)
            Catch ex As Exception
                MessageBox.Show(ex.Message, "AutoScan Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub
    Private Sub txtContactAddressCreationType_TextChanged(sender As Object, e As EventArgs) Handles txtContactAddressCreationType.TextChanged
        ' Matches only the exact lowercase words listed. Only the matching option is set to True;
        ' the other three options are not touched here.
        Select Case txtContactAddressCreationType.Text

            Case "samaccount"
                migrationPack.UISettings.UICOExistenceSettings.ContactCreationOptions.SmtpNamespaceOption.UseTargetSamAccountName = True
            Case "guid"
                migrationPack.UISettings.UICOExistenceSettings.ContactCreationOptions.SmtpNamespaceOption.GenerateNewGuid = True
            Case "sameassource"
                migrationPack.UISettings.UICOExistenceSettings.ContactCreationOptions.SmtpNamespaceOption.SameAsSource = True
            Case "alias"
                migrationPack.UISettings.UICOExistenceSettings.ContactCreationOptions.SmtpNamespaceOption.SourceAlias = True
            Case Else
                'nothing to do
        End Select
        ' Set on every text change, whatever the text is, including unmatched values.
        migrationPack.UISettings.UICOExistenceSettings.ContactCreationOptions.SmtpNamespaceOption.AddTargetAddressAsSecondaryEmail = True

    End Sub

    Private Sub txtSMTPNamespace_TextChanged(sender As Object, e As EventArgs) Handles txtSMTPNamespace.TextChanged
        ' Stored as typed on each keystroke, with no check on the format.
        migrationPack.UISettings.UICOExistenceSettings.ContactCreationOptions.SmtpNamespaceOption.SmtpNamespace = txtSMTPNamespace.Text
    End Sub


    Private Sub chkUseBackgroundMigrator_CheckedChanged(sender As Object, e As EventArgs) Handles chkUseBackgroundMigrator.CheckedChanged
        ' The stage-two auto-start box is usable only with the background migrator. Unchecking the
        ' migrator disables that box but leaves its checked state as it was.
        Me.chkAutoStartStageTwo.Enabled = chkUseBackgroundMigrator.Checked
        Me.migrationPack.UseBackgroundMigrator = Me.chkUseBackgroundMigrator.Checked
    End Sub

    Private Sub txtMessageDays_ValueChanged(sender As Object, e As EventArgs) Handles txtMessageDays.ValueChanged


    End Sub

    Private Sub lstvUnmatchedRecipients_ItemActivated(sender As Object, e As Infragistics.Win.UltraWinListView.ItemActivatedEventArgs) Handles lstvUnmatchedRecipients.ItemActivated


    End Sub

    ''' <summary>
    ''' Runs MBMM.exe from the application base directory with /configure and waits for it to exit.
    ''' The form stays disabled during the wait so the user cannot change anything meanwhile.
    ''' </summary>
    Private Sub btnConfigureBackgroundMigrator_Click(sender As Object, e As EventArgs) Handles btnConfigureBackgroundMigrator.Click
        Dim prc As New Process
        ' Start comes before disabling the form, so if the executable cannot be started the form
        ' never gets disabled and the error is shown to the user.
        prc.StartInfo = New ProcessStartInfo(Path.Combine(AppDomain.CurrentDomain.SetupInformation.ApplicationBase, "MBMM.exe"), "/configure")
        Try
            prc.Start()
            Me.Enabled = False
            ' Polls every 250 ms and pumps messages, so the disabled form still repaints while the
            ' child process runs.
            While Not prc.HasExited
                Threading.Thread.Sleep(250)
                Application.DoEvents()
            End While
            Me.Enabled = True
            Me.BringToFront()
            ' Toggling TopMost on and off pulls the window back to the foreground without leaving
            ' it permanently on top.
            TopMost = True
            TopMost = False
        Catch ex As Exception
            ' Re-enables the form if a failure happens after it was disabled, so it is never left
            ' locked.
            Me.Enabled = True
            MessageBox.Show(ex.Message, "Configuration Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    ''' <summary>
    ''' Writes the unmatched recipients to a tab-separated file, with a header line followed by one
    ''' line per row. Each line holds the display name and the DN subitem, each wrapped in double
    ''' quotes. For example, a row with text Room 12 gives "Room 12", a tab, then its quoted DN. An
    ''' empty list only beeps.
    ''' </summary>
    Private Sub butExportUnmatched_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butExportUnmatched.Click
        If lstvUnmatchedRecipients.Items.Count = 0 Then
            Beep()
            Exit Sub
        End If

        Try
            With SFD_Tab
                .InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments
                ' The suggested file name embeds the enum name of the source Exchange version.
                .FileName = "Unmatched recipients from " & System.Enum.GetName(GetType(MigrationType.ExchangeVersion), migrationPack.MigrationType.SourceExchangeVersion) & ".TAB"
                ' Cancelling exits before the wait cursor is set, so there is no cursor state to
                ' restore.
                If .ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
                If IO.File.Exists(.FileName) Then IO.File.Delete(.FileName)
                Using sw As StreamWriter = IO.File.CreateText(.FileName)
                    sw.WriteLine("DISPLAYNAME" & vbTab & "DISTINGUISHEDNAME")
                    Me.Cursor = Cursors.WaitCursor
                    For Each unmatched As UltraListViewItem In lstvUnmatchedRecipients.Items
                        sw.WriteLine(ControlChars.Quote & unmatched.Text & ControlChars.Quote & vbTab & ControlChars.Quote & unmatched.SubItems("DN").Value.ToString & ControlChars.Quote)
                    Next
                End Using

            End With
        Catch ex As Exception
            MsgBox("Error exporting list of unmatched recipients. The error was: " & ex.ToString, MsgBoxStyle.Critical, "Error during export")
        End Try
        ' Reached after both a successful export and a caught error, so the wait cursor is always
        ' reset once it was set.
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub btnSelectSourceCredentials_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Using f As New Ellerix.Components.frmCredentials

            If f.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

                credsSourceAD.Server = f.SelectedServer


                credsSourceAD.Username = f.SelectedUsername

                If credsSourceAD.Username.Contains("\") Then
                    credsSourceAD.Domain = credsSourceAD.Username.Split("\"c)(0)
                    credsSourceAD.Username = credsSourceAD.Username.Split("\"c)(1)
                ElseIf credsSourceAD.Username.Contains("@") Then
                    credsSourceAD.Domain = credsSourceAD.Username.Split("@"c)(1)
                    credsSourceAD.Username = credsSourceAD.Username.Split("@"c)(0)
                End If

                credsSourceAD.Password = f.SelectedPassword

            End If
            f.Close()
        End Using
    End Sub
    Private Sub btnSelectTargetCreds_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Same split rules as the source handler, applied to credsTargetAD.
        Using f As New Ellerix.Components.frmCredentials

            If f.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                credsTargetAD.Server = f.SelectedServer
                credsTargetAD.Username = f.SelectedUsername
                If credsTargetAD.Username.Contains("\") Then
                    credsTargetAD.Domain = credsTargetAD.Username.Split("\"c)(0)
                    credsTargetAD.Username = credsTargetAD.Username.Split("\"c)(1)
                ElseIf credsTargetAD.Username.Contains("@") Then
                    credsTargetAD.Domain = credsTargetAD.Username.Split("@"c)(1)
                    credsTargetAD.Username = credsTargetAD.Username.Split("@"c)(0)
                End If



                credsTargetAD.Password = f.SelectedPassword
            End If


        End Using
    End Sub

    Private Sub lblMigStart_StartTime_ButCancel_Click(sender As Object, e As EventArgs) Handles lblMigStart_StartTime_ButCancel.Click
        ' Only raises the cancel flag for the delayed start; nothing here acts on it or resets it.
        _Delay_Cancel = True
    End Sub

    Private Sub lblMigStart_StartTime_ButGoNow_Click(sender As Object, e As EventArgs) Handles lblMigStart_StartTime_ButGoNow.Click
        ' Only raises the start-now flag; nothing here acts on it or resets it.
        _Delay_GONOW = True
    End Sub

    Private Sub btnConfigureROHSource_Click(sender As Object, e As EventArgs) Handles btnConfigureROHSource.Click
        ' The dialog is seeded with the current Tag. On OK, its ToString result replaces the Tag,
        ' and the paint handler is called directly so the status text updates at once.
        Dim f As frmROHSettings = New frmROHSettings(btnConfigureROHSource.Tag, "Configure RPC-over-HTTPs settings for the source environment")
        f.StartPosition = FormStartPosition.CenterParent
        If f.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            'update setting
            btnConfigureROHSource.Tag = f.ToString
            btnConfigureROHSource_Paint(sender, Nothing)

        End If

        ' Runs even when the dialog was cancelled, so the picker buttons always match the current
        ' Tag. A settings string containing "usingpwf=true", in any case, shows the password-list
        ' picker in place of the address-book picker.
        If Me.chkNoLDAP_Source.Checked Then
            If TypeOf (btnConfigureROHSource.Tag) Is String AndAlso btnConfigureROHSource.Tag.ToString.IndexOf("usingpwf=true", StringComparison.OrdinalIgnoreCase) >= 0 Then
                btnPickFromPasswordList.Visible = True

                btnPickSourceFromAB.Visible = False
            Else
                btnPickFromPasswordList.Visible = False

                btnPickSourceFromAB.Visible = True
            End If
        End If
        f = Nothing
    End Sub

    Private Sub btnConfigureROHSource_Paint(sender As Object, e As EventArgs) Handles btnConfigureROHSource.Paint, btnConfigureROHSource.MouseMove

        ' The button counts as configured only when its Tag is a string longer than 5 characters.
        ' Nothing or a shorter value shows "not configured". The handler also runs on MouseMove,
        ' so the text is refreshed as the pointer moves over the button.
        If TypeOf (btnConfigureROHSource.Tag) Is String AndAlso btnConfigureROHSource.Tag.ToString.Length > 5 Then
            btnConfigureROHSource.Values.ExtraText = "settings are configured"
            btnConfigureROHSource.StateCommon.Content.LongText.Color1 = Color.Green
        Else
            btnConfigureROHSource.Values.ExtraText = "settings are not configured"

            btnConfigureROHSource.StateCommon.Content.LongText.Color1 = Color.Maroon
        End If

    End Sub

    Private Sub btnConfigureROHTarget_Click(sender As Object, e As EventArgs) Handles btnConfigureROHTarget.Click
        ' Same flow as the source button, except that no picker buttons are switched afterwards.
        Dim f As frmROHSettings = New frmROHSettings(btnConfigureROHTarget.Tag, "Configure RPC-over-HTTPs settings for the target environment")
        f.StartPosition = FormStartPosition.CenterParent
        If f.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            'update setting
            btnConfigureROHTarget.Tag = f.ToString
            btnConfigureROHTarget_Paint(sender, Nothing)
        End If
        f = Nothing
    End Sub


    ''' <summary>
    ''' Uses the same configured rule as the source button: the Tag must be a string longer than 5
    ''' characters.
    ''' </summary>
    Private Sub btnConfigureROHTarget_Paint(sender As Object, e As EventArgs) Handles btnConfigureROHTarget.Paint, btnConfigureROHTarget.MouseMove

        If TypeOf (btnConfigureROHTarget.Tag) Is String AndAlso btnConfigureROHTarget.Tag.ToString.Length > 5 Then
            btnConfigureROHTarget.Values.ExtraText = "settings are configured"
            btnConfigureROHTarget.StateCommon.Content.LongText.Color1 = Color.Green
        Else
            btnConfigureROHTarget.Values.ExtraText = "settings are not configured"

            btnConfigureROHTarget.StateCommon.Content.LongText.Color1 = Color.Maroon


        End If

    End Sub

    Private Sub chkUseROHforSource_CheckedChanged(sender As Object, e As EventArgs) Handles chkUseROHforSource.CheckedChanged

        ' The settings button is usable only while RPC-over-HTTPS is ticked for the source.
        btnConfigureROHSource.Enabled = chkUseROHforSource.Checked

    End Sub

    Private Sub chkUseROHfortarget_CheckedChanged(sender As Object, e As EventArgs) Handles chkUseROHforTarget.CheckedChanged
        ' The settings button is usable only while RPC-over-HTTPS is ticked for the target.
        btnConfigureROHTarget.Enabled = chkUseROHforTarget.Checked


    End Sub

    Private Sub chkUseROHforSource_Click(sender As Object, e As EventArgs) Handles chkUseROHforSource.Click
        ' A Nothing Tag marks the first click. The MAPI version check runs once, and the Tag is
        ' set to "OK" afterwards whatever the outcome. A file major version of 10 or lower unticks
        ' and disables the box for the rest of the form's life. Version 11 or higher passes the
        ' check.
        If chkUseROHforSource.Tag Is Nothing Then
            Dim Vers As FileVersionInfo = Ellerix.TORRADORCommon.HelperClass.MapiVersion
            If Vers.FileMajorPart <= 10 Then
                MsgBox("RPC-Over-HTTPs is only supported by Microsoft Outlook 2003 and later.  The current version of mapi, " & Vers.ToString & ", is not supported for this option.", MsgBoxStyle.Information, "No Support")
                chkUseROHforSource.Checked = False
                chkUseROHforSource.Enabled = False
            Else
                ' This raises a machine-wide value under HKLM to 2 only when it is lower, so it
                ' affects every process on the host; a failed write is reported.
                FormMigrationLight.EnsureLmCompatibilityLevel()
            End If
        End If
        chkUseROHforSource.Tag = "OK"
    End Sub

    Private Sub chkUseROHforTarget_Click(sender As Object, e As EventArgs) Handles chkUseROHforTarget.Click
        ' Same one-time check as the source box. The Tag is marked "OK" after either outcome, so
        ' the check is not repeated.
        If chkUseROHforTarget.Tag Is Nothing Then
            Dim Vers As FileVersionInfo = Ellerix.TORRADORCommon.HelperClass.MapiVersion
            If Vers.FileMajorPart <= 10 Then
                MsgBox("RPC-Over-HTTPs is only supported by Microsoft Outlook 2003 and later.  The current version of mapi, " & Vers.ToString & ", is not supported for this option.", MsgBoxStyle.Information, "No Support")
                chkUseROHforTarget.Checked = False
                chkUseROHforTarget.Enabled = False
            Else
                FormMigrationLight.EnsureLmCompatibilityLevel()
            End If
        End If
        chkUseROHforTarget.Tag = "OK"
    End Sub

    Private Sub cboTargetmailboxtype_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTargetmailboxtype.SelectedIndexChanged


        ' Index 0 re-enables only the account-rights box. Indexes 1 through 3 clear and disable
        ' three options. Any other index, such as -1 with no selection, changes nothing. The
        ' linked-mailbox and existing-account boxes stay disabled when switching back to index 0.
        Select Case cboTargetmailboxtype.SelectedIndex

            Case 0

                chkAssignWindowAccountRights.Enabled = True
            Case 1 To 3

                chkAssignWindowAccountRights.Checked = False
                chkAssignWindowAccountRights.Enabled = False
                ChkCreateLinkEdMailboxesEx2007.Checked = False
                ChkCreateLinkEdMailboxesEx2007.Enabled = False
                ChkUseExistingAssocAccount.Checked = False
                ChkUseExistingAssocAccount.Enabled = False

        End Select
    End Sub

    Private Sub chkDisableSourceWindowsAccount_CheckedChanged(sender As Object, e As EventArgs) Handles chkDisableSourceWindowsAccount.CheckedChanged
        ' Checking this box in dry-run mode is reverted at once. The revert raises this event
        ' again, but the unchecked state passes the test, so the handler does not loop.
        If migrationPack.IsDryRunMode AndAlso chkDisableSourceWindowsAccount.Checked Then
            If SupressAllDryRunWarnings Then
            Else
                MsgBox("You cannot use this feature in Dry Run Mode.", MsgBoxStyle.Information)
            End If
            chkDisableSourceWindowsAccount.Checked = False
        End If

    End Sub

    Private Sub ChkUseExistingAssocAccount_CheckedChanged(sender As Object, e As EventArgs) Handles ChkUseExistingAssocAccount.CheckedChanged
        CmdAssocSelectCredentials.Enabled = ChkUseExistingAssocAccount.Checked
        ' Unchecking discards the stored domain controller, so an earlier choice is not reused
        ' once the option is turned off.
        If Not ChkUseExistingAssocAccount.Checked Then
            migrationPack.UISettings.UIMigrationOptions.AssociatedExternalAccountDomainInfo.DomainController = Nothing
        End If
    End Sub

    Private Sub CmdAssocSelectCredentials_Click(sender As Object, e As EventArgs) Handles CmdAssocSelectCredentials.Click
        Using f As New FrmAssocExternalCredentials
            With f
                ' The dialog starts from the stored domain controller when one exists. Only OK
                ' writes the dialog's value back.
                If migrationPack.UISettings.UIMigrationOptions.AssociatedExternalAccountDomainInfo.DomainController IsNot Nothing Then .Dc = migrationPack.UISettings.UIMigrationOptions.AssociatedExternalAccountDomainInfo.DomainController
                .MigrationPackage = migrationPack
                If .ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    migrationPack.UISettings.UIMigrationOptions.AssociatedExternalAccountDomainInfo.DomainController = .Dc
                End If
            End With

        End Using
    End Sub

    Private Sub btnChangeLinkedCreds_Click(sender As Object, e As EventArgs) Handles btnChangeLinkedCreds.Click

        ' Shows the default form instance modally, so any state kept on that instance carries over
        ' between opens.
        frmLinkedCredentials.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Uses a save dialog with a placeholder file name to pick a folder, keeping only its directory
    ''' part. For example, picking \\host\Share\Sample.txt stores \\host\Share. The path must start
    ''' with \\ and must pass a write-access check. Migration Logs and Migration Summaries
    ''' subfolders are then created if they are missing.
    ''' </summary>
    Private Sub cmdBrowseForConsolidatedLogsPath_Click(sender As Object, e As EventArgs) Handles cmdBrowseForConsolidatedLogsPath.Click
        Dim dlg As New SaveFileDialog
        With dlg
            .AddExtension = True
            .CheckPathExists = True
            .OverwritePrompt = False
            .Filter = "Migration Log Files (*.txt)|*.txt|All Files (*.*)|*.*"
            .FilterIndex = 0
            .Title = "Select logs location (Must be a UNC path)"
            .FileName = "Sample.txt"
            If dlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                ' A local path is rejected. The path box is cleared and consolidation is unticked,
                ' so no invalid location is kept.
                If Not .FileName.StartsWith("\\") Then
                    MsgBox("The path selected is a local file system path and is not valid. Valid paths point to shares on the network i.e. \\host\Share\. Please select a valid path and try again.", MsgBoxStyle.Exclamation, "Local Path selected")
                    txtConsolidatedLogsPath.Text = String.Empty
                    chkConsolidateLogs.Checked = False
                    Exit Sub
                End If

                If Ellerix.TORRADORCommon.HelperClass.VerifyWriteAccessToDir(Path.GetDirectoryName(.FileName)) Then
                    txtConsolidatedLogsPath.Text = Path.GetDirectoryName(.FileName)
                Else
                    MsgBox("The directory you selected is not valid or you do not have write access to it. Please select a valid directory", MsgBoxStyle.Critical, "Invalid directory")
                    txtConsolidatedLogsPath.Text = String.Empty
                    chkConsolidateLogs.Checked = False
                    Exit Sub
                End If
                dlg = Nothing
                ' Failing to create the logs folder clears the path and stops before the summaries
                ' folder is attempted. Unlike the earlier failures, it leaves the consolidation
                ' box ticked.
                If System.IO.Directory.Exists(Me.txtConsolidatedLogsPath.Text & "\Migration Logs") = False Then
                    Try
                        IO.Directory.CreateDirectory(Me.txtConsolidatedLogsPath.Text & "\Migration Logs")
                    Catch ex As Exception
                        MsgBox("Could not create a Migration Logs directory under " & Me.txtConsolidatedLogsPath.Text & " Error: " & ex.ToString, MsgBoxStyle.Critical, "Cant create directory")
                        txtConsolidatedLogsPath.Text = String.Empty
                        Exit Sub
                    End Try
                End If
                If System.IO.Directory.Exists(Me.txtConsolidatedLogsPath.Text & "\Migration Summaries") = False Then

                    Try
                        IO.Directory.CreateDirectory(Me.txtConsolidatedLogsPath.Text & "\Migration Summaries")
                    Catch ex As Exception
                        MsgBox("Could not create a Migration Summaries directory under " & Me.txtConsolidatedLogsPath.Text & " Error: " & ex.ToString, MsgBoxStyle.Critical, "Cant create directory")
                        ' Failing to create the summaries folder clears the path, which was
                        ' already set above. The logs folder that was just created is left in
                        ' place.
                        txtConsolidatedLogsPath.Text = String.Empty

                    End Try
                End If
            End If

        End With
    End Sub

    Private Sub chkConsolidateLogs_CheckedChanged(sender As Object, e As EventArgs) Handles chkConsolidateLogs.CheckedChanged
        ' The browse button is usable only while log consolidation is ticked.
        cmdBrowseForConsolidatedLogsPath.Enabled = chkConsolidateLogs.Checked
    End Sub

    ''' <summary>
    ''' Runs on the background worker's thread, not the UI thread, so code reached from here cannot
    ''' touch controls directly. The worker itself is passed along as sender.
    ''' </summary>
    Private Sub BGwCheckForUpdates_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BGwCheckForUpdates.DoWork
        CheckForUpdates(sender)

    End Sub


End Class
