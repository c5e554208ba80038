' Copies the migration wizard's option controls into the shared migrationPack settings object, and
' keeps the controls on the options pages enabled, read-only or cleared in step with one another.
' SaveMigrationOptionsUIData and SaveProfileManagerOptionsUIData are the write paths: they read
' the controls and assign the values into migrationPack.UISettings, and GetCountryCode and
' getMigrationStartTime derive two of those values along the way. The remaining handlers react to
' check-box, option-set and explorer-bar events. Several pairs of check boxes uncheck each other,
' and the storage-limit and unified-messaging handlers go through DoSendlimitchecks and DoUMChecks
' so that the same read-only rules apply whichever control changed. The policy buttons open a
' policy browser against migrationPack.TargetEnvironment and store the choice in a text box's Text
' and Tag.
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon.Processors


Partial Public Class FormMigration
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the trimmed text before the first hyphen of the selected location, so an item such
    ''' as "US - United States" gives "US". A selection that compares equal to the empty string, or
    ''' one with no hyphen, gives the empty string.
    ''' </summary>
    Function GetCountryCode() As String
        If cboUserLocation.SelectedItem <> String.Empty Then
            ' Split takes the first segment only, so any later hyphens in the item are ignored.
            ' For example, "AB-CD - Name" yields "AB".
            If cboUserLocation.SelectedItem.Contains("-") Then
                Return cboUserLocation.SelectedItem.Split("-")(0).Trim
            Else
                Return String.Empty
            End If
        Else
            Return String.Empty
        End If

    End Function

    ''' <summary>
    ''' Writes every migration option from the controls into
    ''' migrationPack.UISettings.UIMigrationOptions. ProvisionandPause and the default usage
    ''' location are written onto migrationPack and its target info instead. The method only assigns
    ''' values, so it can be called more than once and each call overwrites the earlier values with
    ''' the current control state.
    ''' </summary>
    Private Sub SaveMigrationOptionsUIData()
        migrationPack.UISettings.UIMigrationOptions.DisableSourceWindowsAccountPostMigration() = chkDisableSourceWindowsAccount.Checked
        ' The start-time flag is decided by matching the checked item's DataValue text exactly. If
        ' that option's text is changed, the comparison fails and the flag is always saved as
        ' False.
        If rdoMigStartTime.CheckedItem.DataValue = "Begin at the time and date specified below" Then
            migrationPack.UISettings.UIMigrationOptions.MigrationStartTimeSet = True
        Else
            migrationPack.UISettings.UIMigrationOptions.MigrationStartTimeSet = False
        End If
        ' The start time is stored whether or not the flag is set. getMigrationStartTime picks its
        ' branch by CheckedIndex rather than by the DataValue text used above, so the two checks
        ' must stay in agreement if the options are reordered.
        migrationPack.UISettings.UIMigrationOptions.MigrationStartTime = getMigrationStartTime()
        migrationPack.UISettings.UIMigrationOptions.PreserveExchangeDNonTargetObject() = chkPreserveLegacyDN.Checked
        migrationPack.UISettings.UIMigrationOptions.MigrateMailboxAccessRights() = chkMigADMailboxRights.Checked
        migrationPack.UISettings.UIMigrationOptions.MigrateSendAsPermissions() = chkMigrateSendAs.Checked
        migrationPack.UISettings.UIMigrationOptions.InstallPerformanceCounter() = chkInstallPerformanceCounters.Checked
        migrationPack.UISettings.UIMigrationOptions.AssignSourceWindowsAccountRighttoTarget() = chkAssignWindowAccountRights.Checked
        migrationPack.UISettings.UIMigrationOptions.CreateAssociatedMailboxes() = Me.ChkCreateAssociatedExternalAccount.Checked
        migrationPack.UISettings.UIMigrationOptions.CreateLinkedMailboxes = Me.ChkCreateLinkEdMailboxesEx2007.Checked

        migrationPack.UISettings.UIMigrationOptions.UseExistingAssociatedExternalAccount() = Me.ChkUseExistingAssocAccount.Checked
        migrationPack.UISettings.UIMigrationOptions.PreserveTargetPrimaryEmailAddress() = Me.chkPreserveExistingPrimaryAddresses.Checked
        migrationPack.ProvisionandPause = chkProvisionandpause.Checked
        ' The usage location comes from the country-code prefix of the location combo. It is the
        ' empty string when no hyphenated location is chosen.
        migrationPack.TargetOffice365Info.DefaultOffice365UsageLocation = GetCountryCode()

        ' The combo's item order maps to the enum by position, so indexes 0 to 3 must stay in this
        ' order. Any other index, such as -1 when nothing is selected, leaves CreateMailboxAsType
        ' at whatever value it already held.
        Select Case cboTargetmailboxtype.SelectedIndex

            Case 0
                migrationPack.UISettings.UIMigrationOptions.CreateMailboxAsType() = MigrationOptions.MailboxCreateType.MailEnabledUser
            Case 1
                migrationPack.UISettings.UIMigrationOptions.CreateMailboxAsType() = MigrationOptions.MailboxCreateType.MailEnabledContact
            Case 2
                migrationPack.UISettings.UIMigrationOptions.CreateMailboxAsType() = MigrationOptions.MailboxCreateType.MailboxEnabledUser
            Case 3
                migrationPack.UISettings.UIMigrationOptions.CreateMailboxAsType() = MigrationOptions.MailboxCreateType.None
        End Select
        ' When no coexistence option is checked, reading DataValue from CheckedItem can throw. The
        ' empty Catch absorbs that, and ModifySourceLegacyDNWhenCoexisting keeps its previous
        ' value. A DataValue that matches neither text also leaves it unchanged.
        Try
            Select Case rdoCoexistoptions.CheckedItem.DataValue

                Case "Perform One Time Migration"
                    migrationPack.UISettings.UIMigrationOptions.ModifySourceLegacyDNWhenCoexisting() = False

                Case "Create Contacts in Source Directory"
                    migrationPack.UISettings.UIMigrationOptions.ModifySourceLegacyDNWhenCoexisting() = True
            End Select
        Catch ex As Exception
        End Try
        ' The four script blocks (pre-mailbox, post-mailbox, finalization and pre-batch) each
        ' receive the same six fields. Their parameter collections come from form-level fields
        ' rather than from controls, so those fields must already be filled when this method runs.
        migrationPack.UISettings.UIMigrationOptions.PreMailboxScript().RunScript = chkRunPreScript.Checked
        migrationPack.UISettings.UIMigrationOptions.PreMailboxScript().WaitForScript = chkWaitForPreScripting.Checked
        migrationPack.UISettings.UIMigrationOptions.PreMailboxScript().ScriptFile = txtPreScriptFile.OptionValue
        migrationPack.UISettings.UIMigrationOptions.PreMailboxScript().ScriptEngine = txtPreScriptEngine.OptionValue
        migrationPack.UISettings.UIMigrationOptions.PreMailboxScript().ScriptParameters = txtPreScriptParameters.OptionValue
        migrationPack.UISettings.UIMigrationOptions.PreMailboxScript().ScriptParameterCollection = preScriptCollection
        migrationPack.UISettings.UIMigrationOptions.PostMailboxScript().RunScript = chkRunPostScript.Checked
        migrationPack.UISettings.UIMigrationOptions.PostMailboxScript().WaitForScript = chkWaitforPostScript.Checked
        migrationPack.UISettings.UIMigrationOptions.PostMailboxScript().ScriptFile = txtPostScriptFile.OptionValue
        migrationPack.UISettings.UIMigrationOptions.PostMailboxScript().ScriptEngine = txtPostScriptEngine.OptionValue
        migrationPack.UISettings.UIMigrationOptions.PostMailboxScript().ScriptParameters = txtPostScriptParameters.OptionValue
        migrationPack.UISettings.UIMigrationOptions.PostMailboxScript().ScriptParameterCollection = postScriptCollection
        migrationPack.UISettings.UIMigrationOptions.FinalizationScript().RunScript = chkRunFinalizeScript.Checked
        migrationPack.UISettings.UIMigrationOptions.FinalizationScript().WaitForScript = chkWaitforFinalizeScript.Checked
        migrationPack.UISettings.UIMigrationOptions.FinalizationScript().ScriptFile = txtFinalizeScriptFile.OptionValue
        migrationPack.UISettings.UIMigrationOptions.FinalizationScript().ScriptEngine = txtFinalizeScriptEngine.OptionValue
        migrationPack.UISettings.UIMigrationOptions.FinalizationScript().ScriptParameters = txtFinalizeScriptParameters.OptionValue
        migrationPack.UISettings.UIMigrationOptions.FinalizationScript().ScriptParameterCollection = finalizeScriptCollection
        migrationPack.UISettings.UIMigrationOptions.PreBatchScript().RunScript = chkrunprebatchscript.Checked
        ' The pre-batch script is always saved with WaitForScript set to True, because no check
        ' box feeds that setting.
        migrationPack.UISettings.UIMigrationOptions.PreBatchScript().WaitForScript = True
        migrationPack.UISettings.UIMigrationOptions.PreBatchScript().ScriptFile = txtprebatchscriptScriptFile.OptionValue
        migrationPack.UISettings.UIMigrationOptions.PreBatchScript().ScriptEngine = txtprebatchscriptEngine.OptionValue
        migrationPack.UISettings.UIMigrationOptions.PreBatchScript().ScriptParameters = txtprebatchScriptParameters.OptionValue
        migrationPack.UISettings.UIMigrationOptions.PreBatchScript().ScriptParameterCollection = PreBatchScriptCollection

        ' DefaultLanguage receives the combo's selected item exactly as shown, with no parsing of
        ' the kind GetCountryCode applies to the location combo.
        migrationPack.UISettings.UIMigrationOptions.DefaultLanguage = cboDefaultLanguage.SelectedItem
    End Sub

    ''' <summary>
    ''' Copies the profile-manager page into UIClientProfileProvision. The control file location is
    ''' saved as the raw text box text, with no check on the path.
    ''' </summary>
    Private Sub SaveProfileManagerOptionsUIData()
        migrationPack.UISettings.UIClientProfileProvision.UseEllerixProfileManager = chkUseProfileManager.Checked
        migrationPack.UISettings.UIClientProfileProvision.ProfileControlFileLocation = txtProfileControlFileLocation.Text
        migrationPack.UISettings.UIClientProfileProvision.HidePMSplashScreen = chkHideProfileManagerUI.Checked
        migrationPack.UISettings.UIClientProfileProvision.ShutdownOutlookClient = chkShutDownOutlookClient.Checked
        migrationPack.UISettings.UIClientProfileProvision.OutlookToPopulateInfo = chkRunFreeBusySwitch.Checked
        migrationPack.UISettings.UIClientProfileProvision.OutlookToUpdateReminderDB = chkRunCleanReminderSwitch.Checked

    End Sub

    ''' <summary>
    ''' Index 0 returns the current moment. Any other index joins the year, month and day of the
    ''' date picker with the hour, minute and second of the time picker, so milliseconds are dropped
    ''' and the date part of the time picker is ignored.
    ''' </summary>
    Private Function getMigrationStartTime() As DateTime
        If rdoMigStartTime.CheckedIndex = 0 Then
            Return Now
        Else
            Return New Date(cboMigStartDate.Value.Year, cboMigStartDate.Value.Month, cboMigStartDate.Value.Day, cboMigStarttime.Value.Hour, cboMigStarttime.Value.Minute, cboMigStarttime.Value.Second)
        End If
    End Function

    ''' <summary>
    ''' In dry run mode, turning on the settings file is refused. One of two messages is shown,
    ''' depending on whether always-use was also set, and then both check boxes and the path are
    ''' cleared. Setting Checked to False here raises this handler again: the re-entry skips the dry
    ''' run block, runs the unchecked branch below and re-enables Next. The outer call then resumes
    ''' its clearing and exits.
    ''' </summary>
    Private Sub chkUseSettingsFile_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseSettingsFile.CheckedChanged
        'check to see if we are in dry run mode
        If (migrationPack.IsDryRunMode = True) Then
            If (chkUseSettingsFile.Checked = True) Then
                If (chkAlwaysUseSettings.Checked = True) Then
                    MsgBox("You have a settings file set to be used by default and you cannot use this feature in Dry Run Mode. The setting will be cleared.", MsgBoxStyle.Information)
                Else
                    MsgBox("You cannot use this feature in Dry Run Mode.", MsgBoxStyle.Information)
                End If
                chkUseSettingsFile.Checked = False
                chkAlwaysUseSettings.Checked = False
                txtSettingsFileLocation.Text = String.Empty
                Exit Sub
            End If
        End If
        ' The path box, the browse button and the always-use box are usable only while a settings
        ' file is in use. Turning it off also unchecks always-use and blanks the path, so no stale
        ' path stays behind.
        If chkUseSettingsFile.Checked = True Then
            txtSettingsFileLocation.Enabled = True
            btnBrowseforSettingsFile.Enabled = True
            chkAlwaysUseSettings.Enabled = True
        ElseIf chkUseSettingsFile.Checked = False Then
            txtSettingsFileLocation.Enabled = False
            btnBrowseforSettingsFile.Enabled = False
            chkAlwaysUseSettings.Enabled = False
            chkAlwaysUseSettings.Checked = False
            txtSettingsFileLocation.Text = String.Empty
        End If
        ' Next is blocked while a settings file is on but no path is entered. For example, with
        ' the box checked and the path "", Next is disabled; once a path is present, or the box is
        ' off, Next is enabled.
        If txtSettingsFileLocation.Text = String.Empty And chkUseSettingsFile.Checked = True Then
            btnNext.Enabled = False

        ElseIf txtSettingsFileLocation.Text <> "" And chkUseSettingsFile.Checked = True Then
            btnNext.Enabled = True
        ElseIf chkUseSettingsFile.Checked = False Then
            btnNext.Enabled = True

        End If
    End Sub

    Private Sub UltraExplorerBar2_ContextMenuInitializing(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinExplorerBar.CancelableContextMenuInitializingEventArgs) Handles UltraExplorerBar2.ContextMenuInitializing
        ' remove the context menu because the expandall is showing on the old scheme but it works in the new scheme
        e.Cancel = True
    End Sub

    Private Sub UltraExplorerBar3_ContextMenuInitializing(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinExplorerBar.CancelableContextMenuInitializingEventArgs) Handles UltraExplorerBar3.ContextMenuInitializing
        ' remove the context menu because the expandall is showing on the old scheme but it works in the new scheme
        e.Cancel = True
    End Sub

    Private Sub UltraExplorerBar4_ContextMenuInitializing(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinExplorerBar.CancelableContextMenuInitializingEventArgs) Handles UltraExplorerBar4.ContextMenuInitializing
        ' remove the context menu because the expandall is showing on the old scheme but it works in the new scheme
        e.Cancel = True
    End Sub

    Private Sub exbrADOptions_ContextMenuInitializing(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinExplorerBar.CancelableContextMenuInitializingEventArgs) Handles exbrADOptions.ContextMenuInitializing
        ' remove the context menu because the expandall is showing on the old scheme but it works in the new scheme
        e.Cancel = True
    End Sub
    ''' <summary>
    ''' Gives the four explorer bars accordion behaviour: expanding one group collapses every other
    ''' expanded group in the same bar. The shared UpdatingExplorerbarUI flag stops re-entry while
    ''' the groups are being collapsed. Groups is read late-bound from sender, so a single handler
    ''' serves every bar it is attached to.
    ''' </summary>
    Private Sub ExplorerBars_GroupExpanding(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinExplorerBar.CancelableGroupEventArgs) Handles exbrADOptions.GroupExpanding, UltraExplorerBar2.GroupExpanding, UltraExplorerBar3.GroupExpanding, UltraExplorerBar4.GroupExpanding
        If Not UpdatingExplorerbarUI Then
            UpdatingExplorerbarUI = True
            For Each _group As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup In sender.Groups
                If Not (_group.Equals(e.Group)) Then
                    If _group.Expanded Then
                        _group.Expanded = False
                    End If
                End If
            Next
            UpdatingExplorerbarUI = False
        End If
    End Sub

    ''' <summary>
    ''' The size text box can be edited only when option index 2 is checked. No selection (-1) and
    ''' every other index make it read-only.
    ''' </summary>
    Private Sub SendingMessageSizeLimitOption_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SendingMessageSizeLimitOption.ValueChanged
        If SendingMessageSizeLimitOption.CheckedIndex = -1 Then
            txtMessageSizeLimit.ReadOnly = True
        ElseIf SendingMessageSizeLimitOption.CheckedIndex = 2 Then
            txtMessageSizeLimit.ReadOnly = False
        Else
            txtMessageSizeLimit.ReadOnly = True
        End If
    End Sub

    ''' <summary>
    ''' Follows the same rule as the sending limit: only option index 2 makes the receiving-limit
    ''' box editable.
    ''' </summary>
    Private Sub ReceivingMessageSizeLimit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReceivingMessageSizeLimit.ValueChanged
        If ReceivingMessageSizeLimit.CheckedIndex = -1 Then
            txtReceivingMessageSizeLimit.ReadOnly = True
        ElseIf ReceivingMessageSizeLimit.CheckedIndex = 2 Then
            txtReceivingMessageSizeLimit.ReadOnly = False
        Else
            txtReceivingMessageSizeLimit.ReadOnly = True
        End If
    End Sub

    ''' <summary>
    ''' Follows the same rule for the recipient limit: the box is editable only at option index 2.
    ''' </summary>
    Private Sub ExchangeRecipientLimit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExchangeRecipientLimit.ValueChanged
        If ExchangeRecipientLimit.CheckedIndex = -1 Then
            txtReceipientLimit.ReadOnly = True
        ElseIf ExchangeRecipientLimit.CheckedIndex = 2 Then
            txtReceipientLimit.ReadOnly = False
        Else
            txtReceipientLimit.ReadOnly = True
        End If
    End Sub


    ''' <summary>
    ''' Index -1 or 2 enables the three quota check boxes and lets DoSendlimitchecks set each text
    ''' box from its check state. Any other index disables the check boxes and makes all three boxes
    ''' read-only, but leaves the boxes' checked states as they are, so the same choices return when
    ''' index 2 is picked again.
    ''' </summary>
    Private Sub ExchangeStorageLimits_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExchangeStorageLimits.ValueChanged
        If ExchangeStorageLimits.CheckedIndex = -1 Then
            chkIssueWarningatKB.Enabled = True
            chkProhibitSendAtKB.Enabled = True
            chkProhibitSendnRreceiveAtKB.Enabled = True
            DoSendlimitchecks()

        ElseIf ExchangeStorageLimits.CheckedIndex = 2 Then
            chkIssueWarningatKB.Enabled = True
            chkProhibitSendAtKB.Enabled = True
            chkProhibitSendnRreceiveAtKB.Enabled = True
            DoSendlimitchecks()
        Else
            chkIssueWarningatKB.Enabled = False
            txtIssueWarningAtKB.ReadOnly = True
            chkProhibitSendAtKB.Enabled = False
            txtProhibitSendAtKB.ReadOnly = True
            chkProhibitSendnRreceiveAtKB.Enabled = False
            txtProhibitSendnRreceiveAtKB.ReadOnly = True
        End If
    End Sub
    ''' <summary>
    ''' Checking Enable unchecks Disable; that raises Disable's handler, whose unchecked path does
    ''' nothing. It then enables the policy and extension choices and calls DoUMChecks, so the
    ''' phone-value and extension controls follow the sub-options' current check states. Unchecking
    ''' disables every unified-messaging sub-control regardless of those states.
    ''' </summary>
    Private Sub chkEnableUMUsers_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkEnableUMUsers.CheckedChanged
        If chkEnableUMUsers.Checked = True Then
            chkDisableUMUsers.Checked = False
            chkAssignUMMailboxExtension.Enabled = True
            chkGenerateUMExtension.Enabled = True
            txtUMMailBoxPolicy.Enabled = True
            butUMMailBoxPolicy.Enabled = True
            DoUMChecks()

        ElseIf chkEnableUMUsers.Checked = False Then
            chkAssignUMMailboxExtension.Enabled = False
            chkGenerateUMExtension.Enabled = False
            txtUMMailBoxPolicy.Enabled = False
            butUMMailBoxPolicy.Enabled = False
            rdoUMPhoneValue.Enabled = False
            txtUMExtension.Enabled = False
            chkExtensionLogFile.Enabled = False

        End If

    End Sub
    ''' <summary>
    ''' Checking Disable unchecks Enable, which raises Enable's handler and runs its unchecked
    ''' branch, so the same controls are disabled twice. Unchecking Disable changes nothing here.
    ''' </summary>
    Private Sub chkDisableUMUsers_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkDisableUMUsers.CheckedChanged
        If chkDisableUMUsers.Checked = True Then
            chkEnableUMUsers.Checked = False
            chkAssignUMMailboxExtension.Enabled = False
            chkGenerateUMExtension.Enabled = False
            txtUMMailBoxPolicy.Enabled = False
            butUMMailBoxPolicy.Enabled = False
            rdoUMPhoneValue.Enabled = False
            txtUMExtension.Enabled = False
            chkExtensionLogFile.Enabled = False
        ElseIf chkDisableUMUsers.Enabled = False Then


        End If
    End Sub

    ''' <summary>
    ''' Assign and Generate exclude each other. Checking Assign unchecks Generate, and Generate's
    ''' handler then also disables the extension box and the log-file box.
    ''' </summary>
    Private Sub chkAssignUMMailboxExtension_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkAssignUMMailboxExtension.CheckedChanged
        If chkAssignUMMailboxExtension.Checked = True Then
            rdoUMPhoneValue.Enabled = True
            chkGenerateUMExtension.Checked = False
            txtUMExtension.Enabled = False
            chkExtensionLogFile.Enabled = False
        ElseIf chkAssignUMMailboxExtension.Checked = False Then
            rdoUMPhoneValue.Enabled = False

        End If
    End Sub

    ''' <summary>
    ''' Checking Generate unchecks Assign, and Assign's handler then disables the phone-value
    ''' option. Unchecking Generate locks the extension box and the log-file box again.
    ''' </summary>
    Private Sub chkGenerateUMExtension_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkGenerateUMExtension.CheckedChanged
        If chkGenerateUMExtension.Checked = True Then
            chkAssignUMMailboxExtension.Checked = False
            txtUMExtension.Enabled = True
            chkExtensionLogFile.Enabled = True
        ElseIf chkGenerateUMExtension.Checked = False Then
            txtUMExtension.Enabled = False
            chkExtensionLogFile.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Applies the same enable rules as the Assign and Generate handlers without changing any check
    ''' state. This restores the sub-controls after the feature is re-enabled. If both boxes were
    ''' checked, the Generate block runs last and its state wins for the extension controls.
    ''' </summary>
    Private Sub DoUMChecks()
        If chkAssignUMMailboxExtension.Checked = True Then
            rdoUMPhoneValue.Enabled = True
            txtUMExtension.Enabled = False
            chkExtensionLogFile.Enabled = False
        ElseIf chkAssignUMMailboxExtension.Checked = False Then
            rdoUMPhoneValue.Enabled = False

        End If

        If chkGenerateUMExtension.Checked = True Then
            txtUMExtension.Enabled = True
            chkExtensionLogFile.Enabled = True
        ElseIf chkGenerateUMExtension.Checked = False Then
            txtUMExtension.Enabled = False
            chkExtensionLogFile.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Each of the three quota check boxes reruns the full check, so every text box's read-only
    ''' state always mirrors its own check box.
    ''' </summary>
    Private Sub chkIssueWarningatKB_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkIssueWarningatKB.CheckedChanged
        DoSendlimitchecks()
    End Sub

    Private Sub chkProhibitSendAtKB_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkProhibitSendAtKB.CheckedChanged
        DoSendlimitchecks()
    End Sub

    Private Sub chkProhibitSendnRreceiveAtKB_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkProhibitSendnRreceiveAtKB.CheckedChanged
        DoSendlimitchecks()
    End Sub

    ''' <summary>
    ''' Each quota text box is editable exactly when its check box is ticked. The method does not
    ''' look at whether the check boxes are enabled, so the storage-limit handler decides when it
    ''' applies.
    ''' </summary>
    Private Sub DoSendlimitchecks()
        If chkProhibitSendnRreceiveAtKB.Checked Then

            txtProhibitSendnRreceiveAtKB.ReadOnly = False
        ElseIf chkProhibitSendnRreceiveAtKB.Checked = False Then
            txtProhibitSendnRreceiveAtKB.ReadOnly = True
        End If

        If chkProhibitSendAtKB.Checked Then

            txtProhibitSendAtKB.ReadOnly = False
        ElseIf chkProhibitSendAtKB.Checked = False Then
            txtProhibitSendAtKB.ReadOnly = True
        End If


        If chkIssueWarningatKB.Checked Then

            txtIssueWarningAtKB.ReadOnly = False
        ElseIf chkIssueWarningatKB.Checked = False Then
            txtIssueWarningAtKB.ReadOnly = True
        End If
    End Sub

    ''' <summary>
    ''' The browser needs its Mode and ADInfo set before ShowDialog so that it lists UM policies
    ''' from the target environment. Dispose comes after the Try block, so the dialog is released
    ''' even when an exception was caught and shown.
    ''' </summary>
    Private Sub butUMMailBoxPolicy_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles butUMMailBoxPolicy.Click
        Dim umPolicy As New FrmPolicyBrowser
        umPolicy.Mode = FrmPolicyBrowser.DialogMode.UMPolicys
        umPolicy.ADInfo = migrationPack.TargetEnvironment
        umPolicy.Text = "Select UM Policy"
        Try
            ' OK stores both the display value and the selection's tag. Cancel clears any earlier
            ' choice, and Abort keeps it. Any exception from the dialog is shown in a message box.
            Select Case umPolicy.ShowDialog
                Case DialogResult.OK
                    txtUMMailBoxPolicy.Text = umPolicy.Selection.Value
                    txtUMMailBoxPolicy.Tag = umPolicy.Selection.Tag
                Case DialogResult.Cancel
                    txtUMMailBoxPolicy.Text = String.Empty
                    txtUMMailBoxPolicy.Tag = Nothing
                Case DialogResult.Abort

            End Select
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        End Try
        umPolicy.Dispose()

    End Sub

    ''' <summary>
    ''' Follows the same pattern for ActiveSync policies: OK stores the selection's Value and Tag,
    ''' Cancel clears both, Abort keeps the earlier choice, and errors are shown before the dialog
    ''' is disposed.
    ''' </summary>
    Private Sub butActiveSyncMailBoxPolicy_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles butActiveSyncMailBoxPolicy.Click
        Dim aSPolicy As New FrmPolicyBrowser
        aSPolicy.Mode = FrmPolicyBrowser.DialogMode.ASPolicys
        aSPolicy.ADInfo = migrationPack.TargetEnvironment
        aSPolicy.Text = "Select ActiveSynch Policy"
        Try
            Select Case aSPolicy.ShowDialog
                Case DialogResult.OK
                    txtActiveSyncMailboxPolicy.Text = aSPolicy.Selection.Value
                    txtActiveSyncMailboxPolicy.Tag = aSPolicy.Selection.Tag
                Case DialogResult.Cancel
                    txtActiveSyncMailboxPolicy.Text = String.Empty
                    txtActiveSyncMailboxPolicy.Tag = Nothing
                Case DialogResult.Abort

            End Select
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        End Try
        aSPolicy.Dispose()
    End Sub

    ''' <summary>
    ''' Follows the same pattern for MRM policies, with the same handling of OK, Cancel, Abort and
    ''' exceptions.
    ''' </summary>
    Private Sub butMRMMailboxPolicy_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles butMRMMailboxPolicy.Click
        Dim mrmPolicy As New FrmPolicyBrowser
        mrmPolicy.Mode = FrmPolicyBrowser.DialogMode.MRMPolicys
        mrmPolicy.ADInfo = migrationPack.TargetEnvironment
        mrmPolicy.Text = "Select MRM Policy"
        Try
            Select Case mrmPolicy.ShowDialog
                Case DialogResult.OK
                    txtMRMMailboxPolicy.Text = mrmPolicy.Selection.Value
                    txtMRMMailboxPolicy.Tag = mrmPolicy.Selection.Tag
                Case DialogResult.Cancel
                    txtMRMMailboxPolicy.Text = String.Empty
                    txtMRMMailboxPolicy.Tag = Nothing
                Case DialogResult.Abort

            End Select
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        End Try
        mrmPolicy.Dispose()
    End Sub

    ''' <summary>
    ''' Checking Disable unchecks Enable and locks the policy controls. Unchecking either box exits
    ''' without changes, so when both are unchecked the controls keep the state set by whichever box
    ''' was checked last.
    ''' </summary>
    Private Sub chkDisableActiveSyncSupport_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkDisableActiveSyncSupport.CheckedChanged
        If chkDisableActiveSyncSupport.Checked = True Then
            chkEnableActiveSyncSupport.Checked = False
            chkAssignActiveSyncMailboxPolicy.Enabled = False
            txtActiveSyncMailboxPolicy.Enabled = False
            butActiveSyncMailBoxPolicy.Enabled = False
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Checking Enable clears Disable, whose handler then exits because it sees itself unchecked.
    ''' It also unlocks the policy check box, the text box and the browse button.
    ''' </summary>
    Private Sub chkEnableActiveSyncSupport_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkEnableActiveSyncSupport.CheckedChanged
        If chkEnableActiveSyncSupport.Checked = True Then
            chkDisableActiveSyncSupport.Checked = False
            chkAssignActiveSyncMailboxPolicy.Enabled = True
            txtActiveSyncMailboxPolicy.Enabled = True
            butActiveSyncMailBoxPolicy.Enabled = True
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Follows the same mutual exclusion for MRM: checking Disable unchecks Enable and locks the
    ''' policy box and its button, and unchecking does nothing.
    ''' </summary>
    Private Sub chkDisableMRMMailboxPolicy_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkDisableMRMMailboxPolicy.CheckedChanged
        If chkDisableMRMMailboxPolicy.Checked = True Then
            chkEnableMRMMailboxPolicy.Checked = False
            txtMRMMailboxPolicy.Enabled = False
            butMRMMailboxPolicy.Enabled = False
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Checking Enable clears Disable and unlocks the MRM policy box and its browse button.
    ''' Unchecking leaves them as they are.
    ''' </summary>
    Private Sub chkEnableMRMMailboxPolicy_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkEnableMRMMailboxPolicy.CheckedChanged
        If chkEnableMRMMailboxPolicy.Checked = True Then
            chkDisableMRMMailboxPolicy.Checked = False
            txtMRMMailboxPolicy.Enabled = True
            butMRMMailboxPolicy.Enabled = True
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' The size threshold can be edited only while the check box is ticked.
    ''' </summary>
    Private Sub chkDoNotMigOverMSGSize_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkDoNotMigOverMSGSize.CheckedChanged
        If chkDoNotMigOverMSGSize.Checked = True Then
            txtMessageSize.ReadOnly = False
        ElseIf chkDoNotMigOverMSGSize.Checked = False Then
            txtMessageSize.ReadOnly = True
        End If
    End Sub

    ''' <summary>
    ''' The days box, the background-migrator check box, its configure button and its label are all
    ''' tied to this box. Unchecking also clears the background migrator, so it cannot stay on while
    ''' its controls are disabled.
    ''' </summary>
    Private Sub chkDoNotMigOverMSGDays_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkDoNotMigOverMSGDays.CheckedChanged
        txtMessageDays.Enabled = chkDoNotMigOverMSGDays.Checked
        chkUseBackgroundMigrator.Enabled = chkDoNotMigOverMSGDays.Checked
        If chkDoNotMigOverMSGDays.Checked = False Then
            chkUseBackgroundMigrator.Checked = False
        End If
        btnConfigureBackgroundMigrator.Enabled = chkDoNotMigOverMSGDays.Checked
        lblBackgroundMIgrator.Enabled = chkDoNotMigOverMSGDays.Checked


    End Sub


    Private Sub butPause_Click(ByVal sender As System.Object, ByVal e As EventArgs)
        butBack.Enabled = True
    End Sub


End Class
