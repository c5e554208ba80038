' Wires the Exchange migration option controls on this form and moves their state into
' migrationPack. Radio-set and checkbox handlers switch ReadOnly or Enabled on the inputs that
' depend on them, and paired enable/disable checkboxes uncheck each other. The policy buttons open
' a FrmPolicyBrowser against migrationPack.TargetEnvironment and copy the chosen policy into a
' text box. SaveMigrationOptionsUIData copies the control values into migrationPack, and it calls
' getMigrationStartTime and GetCountryCode to do so. CheckStorageSettings enforces the order of
' the three storage thresholds and stops at the first broken rule. The explorer-bar handlers share
' the UpdatingExplorerbarUI flag so that their own group changes are not handled again.
Imports System.ComponentModel
Imports System.Text.RegularExpressions


Imports System.Security
Imports Infragistics.Win.UltraWinTree
Imports System.Security.Principal
Imports UI.ConfigSettingsManager
Imports Microsoft.Win32
Imports UI.Active_directory
Imports Galtelor.Utilities.PSGraph
Imports MigWiz.UI.Ad.Browser

Partial Public Class FormMigrationLight
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the trimmed text before the first hyphen of the selected location. For example, "US
    ''' - United States" gives "US", and "A-B-C" gives "A". An item that has no hyphen, or an empty
    ''' selection, gives String.Empty. SaveMigrationOptionsUIData stores this result as the default
    ''' Office 365 usage location.
    ''' </summary>
    Public Function GetCountryCode() As String
        If Not cboUserLocation.SelectedItem = String.Empty Then
            If cboUserLocation.SelectedItem.Contains("-") Then
                ' Split("-")(0) keeps only the first segment, so any later hyphens in the item
                ' have no effect.
                Return (cboUserLocation.SelectedItem.Split("-")(0).Trim())
            End If


        End If
        Return String.Empty
    End Function
    ''' <summary>
    ''' Copies the migration options page into migrationPack without validating anything. Any checks
    ''' on these values have to be done before this method is called.
    ''' </summary>
    Private Sub SaveMigrationOptionsUIData()


        ' The flag depends on an exact match with the checked item's DataValue text. If that
        ' string is reworded in the designer, the flag always becomes False.
        If rdoMigStartTime.CheckedItem.DataValue = "Begin at the time and date specified below" Then
            migrationPack.UISettings.UIMigrationOptions.MigrationStartTimeSet = True
        Else
            migrationPack.UISettings.UIMigrationOptions.MigrationStartTimeSet = False
        End If

        ' The start time is stored even when the flag above is False. getMigrationStartTime picks
        ' between Now and the chosen date and time by CheckedIndex, not by the DataValue text.
        migrationPack.UISettings.UIMigrationOptions.MigrationStartTime = getMigrationStartTime()

        migrationPack.UISettings.UIMigrationOptions.InstallPerformanceCounter = chkInstallPerformanceCounters.Checked
        migrationPack.UISettings.UIMigrationOptions.PreserveTargetPrimaryEmailAddress = chkPreserveExistingPrimaryAddresses.Checked
        ' This value goes into TargetOffice365Info rather than UISettings. An unparsable location
        ' is saved as String.Empty.
        migrationPack.TargetOffice365Info.DefaultOffice365UsageLocation = GetCountryCode()


        'Prescript

        migrationPack.UISettings.UIMigrationOptions.PreMailboxScript.RunScript = chkRunPreScript.Checked
        ' The pre, post and finalization script blocks use the same pattern: run flag, wait flag,
        ' file, engine, parameter text, then the form-level parameter collection.
        migrationPack.UISettings.UIMigrationOptions.PreMailboxScript.WaitForScript = chkWaitForPreScripting.Checked
        migrationPack.UISettings.UIMigrationOptions.PreMailboxScript.ScriptFile = txtPreScriptFile.OptionValue
        migrationPack.UISettings.UIMigrationOptions.PreMailboxScript.ScriptEngine = txtPreScriptEngine.OptionValue
        migrationPack.UISettings.UIMigrationOptions.PreMailboxScript.ScriptParameters = txtPreScriptParameters.OptionValue
        ' preScriptCollection is a form-level field, so it must already be filled before this
        ' method runs.
        migrationPack.UISettings.UIMigrationOptions.PreMailboxScript.ScriptParameterCollection = preScriptCollection


        'postscript

        migrationPack.UISettings.UIMigrationOptions.PostMailboxScript.RunScript = chkRunPostScript.Checked
        migrationPack.UISettings.UIMigrationOptions.PostMailboxScript.WaitForScript = chkWaitforPostScript.Checked
        migrationPack.UISettings.UIMigrationOptions.PostMailboxScript.ScriptFile = txtPostScriptFile.OptionValue
        migrationPack.UISettings.UIMigrationOptions.PostMailboxScript.ScriptEngine = txtPostScriptEngine.OptionValue
        migrationPack.UISettings.UIMigrationOptions.PostMailboxScript.ScriptParameters = txtPostScriptParameters.OptionValue
        migrationPack.UISettings.UIMigrationOptions.PostMailboxScript.ScriptParameterCollection = postScriptCollection


        'Finalize script

        migrationPack.UISettings.UIMigrationOptions.FinalizationScript.RunScript = chkRunFinalizeScript.Checked
        migrationPack.UISettings.UIMigrationOptions.FinalizationScript.WaitForScript = chkWaitforFinalizeScript.Checked
        migrationPack.UISettings.UIMigrationOptions.FinalizationScript.ScriptFile = txtFinalizeScriptFile.OptionValue
        migrationPack.UISettings.UIMigrationOptions.FinalizationScript.ScriptEngine = txtFinalizeScriptEngine.OptionValue
        migrationPack.UISettings.UIMigrationOptions.FinalizationScript.ScriptParameters = txtFinalizeScriptParameters.OptionValue
        migrationPack.UISettings.UIMigrationOptions.FinalizationScript.ScriptParameterCollection = finalizeScriptCollection


        'ADD Pre batch script
        migrationPack.UISettings.UIMigrationOptions.PreBatchScript.RunScript = chkrunprebatchscript.Checked
        ' The pre-batch script is always stored with WaitForScript = True, because this method
        ' reads no wait checkbox for it.
        migrationPack.UISettings.UIMigrationOptions.PreBatchScript.WaitForScript = True
        migrationPack.UISettings.UIMigrationOptions.PreBatchScript.ScriptFile = txtprebatchscriptScriptFile.OptionValue
        migrationPack.UISettings.UIMigrationOptions.PreBatchScript.ScriptEngine = txtprebatchscriptEngine.OptionValue
        migrationPack.UISettings.UIMigrationOptions.PreBatchScript.ScriptParameters = txtprebatchScriptParameters.OptionValue
        ' PreBatchScriptCollection comes from a form-level field, the same way the other three
        ' script collections do.
        migrationPack.UISettings.UIMigrationOptions.PreBatchScript.ScriptParameterCollection = PreBatchScriptCollection


    End Sub
    ''' <summary>
    ''' Index 0 returns the current time. Any other CheckedIndex, including -1 when nothing is
    ''' checked, builds the time from two pickers. Year, month and day come from cboMigStartDate,
    ''' and hour, minute and second come from cboMigStarttime. Milliseconds are always zero.
    ''' </summary>
    Private Function getMigrationStartTime() As DateTime
        If rdoMigStartTime.CheckedIndex = 0 Then
            Return Now()
        Else
            ' An invalid combination cannot reach this point, because each part is read from an
            ' existing DateTime value.
            Return New DateTime(cboMigStartDate.Value.Year, cboMigStartDate.Value.Month, cboMigStartDate.Value.Day, cboMigStarttime.Value.Hour, cboMigStarttime.Value.Minute, cboMigStarttime.Value.Second)
        End If
    End Function
    ''' <summary>
    ''' Cancelling the event stops the explorer bar from showing its built-in context menu. The
    ''' three handlers below do the same for the other bars.
    ''' </summary>
    Private Sub UltraExplorerBar2_ContextMenuInitializing(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinExplorerBar.CancelableContextMenuInitializingEventArgs) Handles UltraExplorerBar2.ContextMenuInitializing
        e.Cancel = True
    End Sub

    Private Sub UltraExplorerBar3_ContextMenuInitializing(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinExplorerBar.CancelableContextMenuInitializingEventArgs) Handles UltraExplorerBar3.ContextMenuInitializing
        e.Cancel = True
    End Sub

    Private Sub UltraExplorerBar4_ContextMenuInitializing(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinExplorerBar.CancelableContextMenuInitializingEventArgs) Handles UltraExplorerBar4.ContextMenuInitializing
        e.Cancel = True
    End Sub


    Private Sub exbrADOptions_ContextMenuInitializing(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinExplorerBar.CancelableContextMenuInitializingEventArgs) Handles exbrADOptions.ContextMenuInitializing
        e.Cancel = True
    End Sub
    ''' <summary>
    ''' Gives every explorer bar accordion behaviour: expanding one group collapses its siblings.
    ''' Collapsing a sibling can raise the bar's events again. UpdatingExplorerbarUI is set first so
    ''' that a nested call skips the loop, and it is cleared afterwards so the next user click is
    ''' handled.
    ''' </summary>
    Private Sub ExplorerBars_GroupExpanding(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinExplorerBar.CancelableGroupEventArgs) Handles exbrADOptions.GroupExpanding, UltraExplorerBar2.GroupExpanding, UltraExplorerBar3.GroupExpanding, UltraExplorerBar4.GroupExpanding

        'NOTE: This sub handles events from all of the Explorerbars used on this form

        If UpdatingExplorerbarUI = False Then
            UpdatingExplorerbarUI = True

            ' sender is an Object, so Groups is resolved at run time. This handler only works for
            ' senders that have a Groups collection of UltraExplorerBarGroup items.
            For Each ExbGrp As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup In sender.Groups
                ' The group that is expanding is skipped. Only the other expanded groups are
                ' collapsed.
                If Not ExbGrp.Equals(e.Group) Then
                    If ExbGrp.Expanded = True Then
                        ExbGrp.Expanded = False
                    End If
                End If
            Next

            ' If the loop throws, this reset is never reached. Every later GroupExpanding call
            ' would then skip the accordion logic.
            UpdatingExplorerbarUI = False
        End If
    End Sub
    ''' <summary>
    ''' Only the third option (index 2) makes the size box editable. Index 0 or 1, or no selection
    ''' (-1), locks it. The two handlers below follow the same rule for their own radio sets.
    ''' </summary>
    Private Sub SendingMessageSizeLimitOption_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SendingMessageSizeLimitOption.ValueChanged
        If SendingMessageSizeLimitOption.CheckedIndex <> -1 Then
            If SendingMessageSizeLimitOption.CheckedIndex = 2 Then
                txtMessageSizeLimit.ReadOnly = False
            Else
                txtMessageSizeLimit.ReadOnly = True
            End If
        Else
            txtMessageSizeLimit.ReadOnly = True
        End If
    End Sub


    Private Sub ReceivingMessageSizeLimit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReceivingMessageSizeLimit.ValueChanged
        If ReceivingMessageSizeLimit.CheckedIndex <> -1 Then
            If ReceivingMessageSizeLimit.CheckedIndex = 2 Then
                txtReceivingMessageSizeLimit.ReadOnly = False
            Else
                txtReceivingMessageSizeLimit.ReadOnly = True
            End If
        Else
            txtReceivingMessageSizeLimit.ReadOnly = True
        End If
    End Sub


    ''' <summary>
    ''' Same rule: the recipient limit text box is editable only when option index 2 is checked.
    ''' </summary>
    Private Sub ExchangeRecipientLimit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExchangeRecipientLimit.ValueChanged
        If ExchangeRecipientLimit.CheckedIndex <> -1 Then
            If ExchangeRecipientLimit.CheckedIndex = 2 Then
                txtReceipientLimit.ReadOnly = False
            Else
                txtReceipientLimit.ReadOnly = True
            End If
        Else
            txtReceipientLimit.ReadOnly = True
        End If
    End Sub
    ''' <summary>
    ''' No selection (-1) or index 2 enables the three threshold checkboxes. DoSendlimitchecks then
    ''' sets each text box's ReadOnly from its checkbox. Any other option disables the checkboxes
    ''' and locks the text boxes but leaves their checked state unchanged, so the old checks come
    ''' back when index 2 is chosen again. CheckStorageSettings validates only for index 2, not for
    ''' -1.
    ''' </summary>
    Private Sub ExchangeStorageLimits_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExchangeStorageLimits.ValueChanged
        If ExchangeStorageLimits.CheckedIndex = -1 OrElse ExchangeStorageLimits.CheckedIndex = 2 Then
            chkIssueWarningatKB.Enabled = True
            chkProhibitSendAtKB.Enabled = True
            chkProhibitSendnRreceiveAtKB.Enabled = True
            ' The checkboxes may already be checked, so their text boxes must be unlocked here.
            ' Their CheckedChanged events will not fire again.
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
    ''' Enable and disable UM are mutually exclusive. Clearing chkDisableUMUsers raises its handler,
    ''' but that handler acts only when the box is checked, so the two handlers do not loop.
    ''' Unchecking enable does not check disable.
    ''' </summary>
    Private Sub chkEnableUMUsers_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEnableUMUsers.CheckedChanged

        If chkEnableUMUsers.Checked = True Then
            chkDisableUMUsers.Checked = False
            chkAssignUMMailboxExtension.Enabled = True
            chkGenerateUMExtension.Enabled = True
            txtUMMailBoxPolicy.Enabled = True
            butUMMailBoxPolicy.Enabled = True
            ' When the group is enabled, DoUMChecks rebuilds the phone-value and extension
            ' controls from the current sub-checkbox states, instead of turning all of them on.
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
    ''' Only checking this box has an effect. Unchecking it leaves all UM controls as they are until
    ''' chkEnableUMUsers is checked.
    ''' </summary>
    Private Sub chkDisableUMUsers_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDisableUMUsers.CheckedChanged

        If chkDisableUMUsers.Checked = True Then
            chkEnableUMUsers.Checked = False
            'If this fucking disable checkbox is checked then make sure we can not assign Exchange UM features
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
    ''' Assigning an extension and generating one are mutually exclusive. Clearing
    ''' chkGenerateUMExtension raises its handler, which also disables txtUMExtension and
    ''' chkExtensionLogFile. The lines that follow make that result explicit.
    ''' </summary>
    Private Sub chkAssignUMMailboxExtension_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAssignUMMailboxExtension.CheckedChanged
        If chkAssignUMMailboxExtension.Checked = True Then
            rdoUMPhoneValue.Enabled = True
            chkGenerateUMExtension.Checked = False
            txtUMExtension.Enabled = False
            chkExtensionLogFile.Enabled = False
        Else
            If chkAssignUMMailboxExtension.Checked = False Then
                rdoUMPhoneValue.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' This mirrors the assign handler. Checking it clears the assign box, which then disables
    ''' rdoUMPhoneValue through its own handler.
    ''' </summary>
    Private Sub chkGenerateUMExtension_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGenerateUMExtension.CheckedChanged
        If chkGenerateUMExtension.Checked = True Then
            chkAssignUMMailboxExtension.Checked = False
            txtUMExtension.Enabled = True
            chkExtensionLogFile.Enabled = True
        Else
            If chkGenerateUMExtension.Checked = False Then
                txtUMExtension.Enabled = False
                chkExtensionLogFile.Enabled = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets the enabled state of the dependent UM controls from the assign and generate checkboxes.
    ''' The generate block runs last. If both boxes are somehow checked, txtUMExtension and
    ''' chkExtensionLogFile end up enabled, because generate wins.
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
    ''' Each of the three threshold checkboxes reruns the full sync instead of updating only its own
    ''' text box.
    ''' </summary>
    Private Sub chkIssueWarningatKB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkIssueWarningatKB.CheckedChanged
        DoSendlimitchecks()
    End Sub

    Private Sub chkProhibitSendAtKB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkProhibitSendAtKB.CheckedChanged
        DoSendlimitchecks()
    End Sub

    Private Sub chkProhibitSendnRreceiveAtKB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkProhibitSendnRreceiveAtKB.CheckedChanged
        DoSendlimitchecks()
    End Sub

    ''' <summary>
    ''' Each threshold text box is editable exactly when its checkbox is checked. This method does
    ''' not check whether the checkboxes are enabled. Its callers handle that:
    ''' ExchangeStorageLimits_ValueChanged calls it only in the enabled branch.
    ''' </summary>
    Private Sub DoSendlimitchecks()
        If chkProhibitSendnRreceiveAtKB.Checked = True Then
            txtProhibitSendnRreceiveAtKB.ReadOnly = False
        ElseIf chkProhibitSendnRreceiveAtKB.Checked = False Then
            txtProhibitSendnRreceiveAtKB.ReadOnly = True
        End If

        If chkProhibitSendAtKB.Checked = True Then
            txtProhibitSendAtKB.ReadOnly = False
        ElseIf chkProhibitSendAtKB.Checked = False Then
            txtProhibitSendAtKB.ReadOnly = True
        End If

        If chkIssueWarningatKB.Checked = True Then
            txtIssueWarningAtKB.ReadOnly = False
        ElseIf chkIssueWarningatKB.Checked = False Then
            txtIssueWarningAtKB.ReadOnly = True
        End If
    End Sub

    ''' <summary>
    ''' Opens the policy browser in UM policy mode against the target environment. OK copies the
    ''' selection's Value into Text and its Tag into Tag. Cancel clears both, so Cancel removes an
    ''' earlier choice. Abort leaves the field unchanged. Errors are shown in a message box, and the
    ''' dialog is always disposed.
    ''' </summary>
    Private Sub butUMMailBoxPolicy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butUMMailBoxPolicy.Click
        Dim frmADobjectSelecter As New FrmPolicyBrowser
        frmADobjectSelecter.Mode = FrmPolicyBrowser.DialogMode.UMPolicys
        frmADobjectSelecter.ADInfo = migrationPack.TargetEnvironment
        frmADobjectSelecter.Text = "Select UM Policy"
        Try
            Select Case frmADobjectSelecter.ShowDialog()
                Case Windows.Forms.DialogResult.OK
                    txtUMMailBoxPolicy.Text = frmADobjectSelecter.Selection.Value
                    txtUMMailBoxPolicy.Tag = frmADobjectSelecter.Selection.Tag
                Case Windows.Forms.DialogResult.Cancel
                    txtUMMailBoxPolicy.Text = String.Empty
                    txtUMMailBoxPolicy.Tag = Nothing
                Case Windows.Forms.DialogResult.Abort

            End Select
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        Finally
            frmADobjectSelecter.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same pattern for ActiveSync policies. The local variable has the same name as its
    ''' type, so FrmPolicyBrowser on the lines below refers to this instance.
    ''' </summary>
    Private Sub butActiveSyncMailBoxPolicy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butActiveSyncMailBoxPolicy.Click
        Dim FrmPolicyBrowser As New FrmPolicyBrowser
        FrmPolicyBrowser.Mode = FrmPolicyBrowser.DialogMode.ASPolicys
        FrmPolicyBrowser.ADInfo = migrationPack.TargetEnvironment
        FrmPolicyBrowser.Text = "Select ActiveSynch Policy"
        Try
            Select Case FrmPolicyBrowser.ShowDialog()
                Case Windows.Forms.DialogResult.OK
                    txtActiveSyncMailboxPolicy.Text = FrmPolicyBrowser.Selection.Value
                    txtActiveSyncMailboxPolicy.Tag = FrmPolicyBrowser.Selection.Tag
                Case Windows.Forms.DialogResult.Cancel
                    txtActiveSyncMailboxPolicy.Text = String.Empty
                    txtActiveSyncMailboxPolicy.Tag = Nothing

                Case Windows.Forms.DialogResult.Abort

            End Select
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        Finally
            FrmPolicyBrowser.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same pattern for MRM policies: OK sets the field, Cancel clears it, Abort keeps it.
    ''' </summary>
    Private Sub butMRMMailboxPolicy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butMRMMailboxPolicy.Click
        Dim FrmPolicyBrowser As New FrmPolicyBrowser
        FrmPolicyBrowser.Mode = FrmPolicyBrowser.DialogMode.MRMPolicys
        FrmPolicyBrowser.ADInfo = migrationPack.TargetEnvironment
        FrmPolicyBrowser.Text = "Select MRM Policy"
        Try
            Select Case FrmPolicyBrowser.ShowDialog()
                Case Windows.Forms.DialogResult.OK
                    txtMRMMailboxPolicy.Text = FrmPolicyBrowser.Selection.Value
                    txtMRMMailboxPolicy.Tag = FrmPolicyBrowser.Selection.Tag
                Case Windows.Forms.DialogResult.Cancel
                    txtMRMMailboxPolicy.Text = String.Empty
                    txtMRMMailboxPolicy.Tag = Nothing

                Case Windows.Forms.DialogResult.Abort

            End Select
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        Finally
            FrmPolicyBrowser.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Checking disable clears enable and disables the policy controls. Unchecking it changes
    ''' nothing, so the controls stay disabled until enable is checked.
    ''' </summary>
    Private Sub chkDisableActiveSyncSupport_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDisableActiveSyncSupport.CheckedChanged
        If chkDisableActiveSyncSupport.Checked = True Then
            chkEnableActiveSyncSupport.Checked = False
            chkAssignActiveSyncMailboxPolicy.Enabled = False
            txtActiveSyncMailboxPolicy.Enabled = False
            butActiveSyncMailBoxPolicy.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Checking enable clears disable and enables the assign checkbox, the policy text box and the
    ''' browse button. Unchecking it leaves them as they are.
    ''' </summary>
    Private Sub chkEnableActiveSyncSupport_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEnableActiveSyncSupport.CheckedChanged
        If chkEnableActiveSyncSupport.Checked = True Then
            chkDisableActiveSyncSupport.Checked = False
            chkAssignActiveSyncMailboxPolicy.Enabled = True
            txtActiveSyncMailboxPolicy.Enabled = True
            butActiveSyncMailBoxPolicy.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Unlike the ActiveSync pair, there is no assign checkbox here. Only the text box and browse
    ''' button are toggled.
    ''' </summary>
    Private Sub chkDisableMRMMailboxPolicy_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDisableMRMMailboxPolicy.CheckedChanged
        If chkDisableMRMMailboxPolicy.Checked = True Then
            chkEnableMRMMailboxPolicy.Checked = False

            txtMRMMailboxPolicy.Enabled = False
            butMRMMailboxPolicy.Enabled = False
        End If
    End Sub

    Private Sub chkEnableMRMMailboxPolicy_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEnableMRMMailboxPolicy.CheckedChanged
        If chkEnableMRMMailboxPolicy.Checked = True Then
            chkDisableMRMMailboxPolicy.Checked = False
            txtMRMMailboxPolicy.Enabled = True
            butMRMMailboxPolicy.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' The size box is editable only while the checkbox is checked.
    ''' </summary>
    Private Sub chkDoNotMigOverMSGSize_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDoNotMigOverMSGSize.CheckedChanged
        If chkDoNotMigOverMSGSize.Checked = True Then
            txtMessageSize.ReadOnly = False
        Else
            If chkDoNotMigOverMSGSize.Checked = False Then
                txtMessageSize.ReadOnly = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' The days box, the background migrator checkbox, its configure button and its label all
    ''' follow this checkbox. Unchecking it also clears chkUseBackgroundMigrator, so that option
    ''' cannot stay selected while its control is disabled.
    ''' </summary>
    Private Sub chkDoNotMigOverMSGDays_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDoNotMigOverMSGDays.CheckedChanged
        txtMessageDays.Enabled = chkDoNotMigOverMSGDays.Checked
        chkUseBackgroundMigrator.Enabled = chkDoNotMigOverMSGDays.Checked
        If chkDoNotMigOverMSGDays.Checked = False Then
            chkUseBackgroundMigrator.Checked = False
        End If
        btnConfigureBackgroundMigrator.Enabled = chkDoNotMigOverMSGDays.Checked
        lblBackgroundMIgrator.Enabled = chkDoNotMigOverMSGDays.Checked
    End Sub


    ''' <summary>
    ''' Pausing enables the Back button again and changes nothing else.
    ''' </summary>
    Private Sub butPause_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        butBack.Enabled = True

    End Sub

    ''' <summary>
    ''' Returns True without checking anything unless storage option index 2 is checked. Otherwise
    ''' it requires warning ≤ send, warning ≤ send &amp; receive, and send ≤ send &amp; receive.
    ''' Only pairs where both checkboxes are checked are compared. The first failure shows a message
    ''' and returns False. Example: warning 500, send 400, send &amp; receive 600 fails the first
    ''' rule.
    ''' </summary>
    Public Function CheckStorageSettings() As Boolean

        If ExchangeStorageLimits.CheckedIndex <> 2 Then

            Return True

        End If

        ' An unchecked threshold stays 0. This zero is never compared, because every comparison
        ' below needs both boxes checked.
        Dim issuewarning As Integer = 0
        Dim prohibitSendValue As Integer = 0
        Dim prohibitSendresiveValue As Integer = 0

        If chkIssueWarningatKB.Checked = True Then

            ' An empty editor is treated as 0, and that 0 is written back, so the user sees the
            ' value that was validated.
            If txtIssueWarningAtKB.Value IsNot Nothing Then

                issuewarning = txtIssueWarningAtKB.Value

            Else

                txtIssueWarningAtKB.Value = issuewarning

            End If

        End If
        If chkProhibitSendAtKB.Checked = True Then

            If txtProhibitSendAtKB.Value IsNot Nothing Then

                prohibitSendValue = txtProhibitSendAtKB.Value

            Else

                txtProhibitSendAtKB.Value = prohibitSendValue

            End If

        End If
        If chkProhibitSendnRreceiveAtKB.Checked = True Then

            If txtProhibitSendnRreceiveAtKB.Value IsNot Nothing Then

                prohibitSendresiveValue = txtProhibitSendnRreceiveAtKB.Value

            Else

                txtProhibitSendnRreceiveAtKB.Value = prohibitSendresiveValue

            End If

        End If
        ' The nested branches cover the combinations of checked boxes. Each branch runs only the
        ' rules whose two thresholds are both checked.
        If chkIssueWarningatKB.Checked = True Then

            If chkProhibitSendAtKB.Checked = True Then
                If chkProhibitSendnRreceiveAtKB.Checked = True Then
                    'Storage values - issue warning : prohibit send : prohibit send and receive
                    If issuewarning > prohibitSendValue Then
                        'the Prohibit Sendvalue <= issuewarning
                        MsgBox("The value of Issue warning must be less than or equal to the value of Prohibit Send", MsgBoxStyle.Exclamation, "Error")
                        Return False

                    Else
                        ' This check is reached only when warning ≤ send.
                        If issuewarning > prohibitSendresiveValue Then
                            MsgBox("The value of Issue warning must be less than or equal to the value of Prohibit Send & Receive", MsgBoxStyle.Exclamation, "Error")
                            Return False

                        Else
                            If prohibitSendValue > prohibitSendresiveValue Then
                                MsgBox("The value of Prohibit Send must be less than or equal to the value of Prohibit Send & Receive", MsgBoxStyle.Exclamation, "Error")
                                Return False

                            End If

                        End If
                    End If
                Else
                    ' Only warning and send are checked. Equal values pass, because the rule is
                    ' less than or equal.
                    If issuewarning <= prohibitSendValue Then
                        'good to go
                    Else
                        'the Prohibit Sendvalue <= issuewarning
                        MsgBox("The value of Issue warning must be less than or equal to the value of Prohibit Send", MsgBoxStyle.Exclamation, "Error")
                        Return False
                    End If
                End If
            Else

                ' Only warning and send & receive are checked.
                If chkProhibitSendnRreceiveAtKB.Checked = True Then

                    If issuewarning > prohibitSendresiveValue Then

                        MsgBox("The value of Issue warning must be less than or equal to the value of Prohibit Send & Receive", MsgBoxStyle.Exclamation, "Error")
                        Return False

                    End If

                End If

            End If

        Else

            ' Warning is unchecked, so only the send versus send & receive rule can apply.
            If chkProhibitSendAtKB.Checked = True Then

                If chkProhibitSendnRreceiveAtKB.Checked = True Then

                    If prohibitSendValue > prohibitSendresiveValue Then

                        MsgBox("The value of Prohibit Send must be less than or equal to the value of Prohibit Send & Receive", MsgBoxStyle.Exclamation, "Error")
                        Return False

                    End If

                End If

            End If

        End If

        ' Every checked pair is in order, or fewer than two thresholds are checked.
        Return True

    End Function

End Class
