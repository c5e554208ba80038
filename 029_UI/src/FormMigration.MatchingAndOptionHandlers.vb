' Event handlers for the migration form that keep its controls in step with user choices and with
' the shared migrationPack object. Most handlers switch related controls on or off from a checkbox
' state, a combo choice or a list's selection count. Some handlers read or change
' migrationPack.MigrationSelections. The unmatched-recipient removal path rebuilds the grids from
' the package, then recomputes button states and tab captions from the new list counts. A separate
' check looks for a running console process by its name and a marker in its window title.
Imports Infragistics.Win.Misc
Imports Infragistics.Win.UltraWinListView
Imports Infragistics.Win.UltraWinTabControl
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon.EnumAndConstant
Imports System.Text.RegularExpressions

Partial Public Class FormMigration
    Inherits Form

    ''' <summary>
    ''' Determines whether the console is already running.
    ''' </summary>
    ''' <returns>True if console is running, False otherwise</returns>
    Private Function IsConsoleRunning() As Boolean
        ' Stays False unless a process matches both by name and by window title.
        Dim blnReturn As Boolean = False

        Try
            ' Look for running processes that match the console executable.
            Dim procRunningProcesses As Process() = Process.GetProcesses()
            ' The console path is built from the application base folder. If
            ' HelperClass.GetShortName returns an empty string, the literal name is used instead.
            Dim strExeToLookFor As String = HelperClass.GetShortName(AppDomain.CurrentDomain.SetupInformation.ApplicationBase & "MigConsole.exe")
            If strExeToLookFor = "" Then
                strExeToLookFor = "MigConsole"
            Else
                ' Process.ProcessName carries no extension, so the resolved file name is reduced
                ' to its bare name before comparing.
                strExeToLookFor = IO.Path.GetFileNameWithoutExtension(strExeToLookFor)
            End If
            ' This is to make sure that the running process is the console (exe filename is "MigConsole.exe")
            If Not (procRunningProcesses Is Nothing) Then
                If (IsArray(procRunningProcesses)) Then
                    For Each processObj As Process In procRunningProcesses
                        ' Either the fixed name or the resolved name counts, compared without
                        ' regard to case, so both forms of the executable name are recognised.
                        If (processObj.ProcessName.Equals("migconsole", StringComparison.OrdinalIgnoreCase) OrElse processObj.ProcessName.Equals(strExeToLookFor, StringComparison.OrdinalIgnoreCase)) Then
                            'Looks for the " :: " in the console window title to distinguish a running console app.
                            If (processObj.MainWindowTitle.Contains(" :: ")) Then
                                blnReturn = True
                                ' The first console found is enough.
                                Exit For
                            End If
                        End If
                    Next
                End If
            End If
        Catch exp As Exception
            ' Any failure while listing processes or reading their window titles is reported as a
            ' running console. Callers therefore lean toward assuming it is already open.
            blnReturn = True
        End Try

        Return blnReturn
    End Function

    Private Sub cboDefaultLanguage_SelectedValueChanged(sender As Object, e As EventArgs) _
    Handles cboDefaultLanguage.SelectedValueChanged
        ' Selections whose text begins with "en" turn the language map button off. For example,
        ' "en-US" disables it and "fr-FR" enables it.
        If cboDefaultLanguage.SelectedItem.ToString.StartsWith("en") Then
            butLanguageMap.Enabled = False
        Else
            butLanguageMap.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Runs the pre-script engine once for each migration selection, one after another. The
    ''' arguments are the pre-script file option followed by that selection's parameter values.
    ''' </summary>
    Private Sub butTestScript_Click(sender As Object, e As EventArgs)
        'to test if the script changes are forwarded
        Dim selectionParameterValues As String = String.Empty
        Dim strExecutableParamaters As String = txtPreScriptFile.OptionValue
        Dim strExecutablePreEngine As String = txtPreScriptEngine.OptionValue
        Dim ps As New Process
        Dim psi As ProcessStartInfo

        ' Nothing runs when no pre-script parameter collection exists.
        If Not preScriptCollection Is Nothing Then
            For Each mMig As MigrationSelection In migrationPack.MigrationSelections
                strExecutableParamaters = txtPreScriptFile.OptionValue
                selectionParameterValues = mMig.GetParameterValues(preScriptCollection)

                ' The two strings are joined directly, so any separating space must already be in
                ' the option value or in GetParameterValues' result.
                strExecutableParamaters = strExecutableParamaters & selectionParameterValues

                psi = New ProcessStartInfo(strExecutablePreEngine, strExecutableParamaters)
                ps.StartInfo = psi
                ps.Start()
                ' Waiting for exit keeps the runs in sequence. The same Process object then
                ' receives the next StartInfo.
                ps.WaitForExit()
            Next
        End If
    End Sub

    Private Sub tabMatchedRecipients_SelectedTabChanged(sender As Object, e As Infragistics.Win.UltraWinTabControl.SelectedTabChangedEventArgs) Handles tabMatchedRecipients.SelectedTabChanged
        ' This only ever enables auto-match; it is never disabled here.
        If lstvUnmatchedRecipients.Items.Count <> 0 Then
            btnAutoMatch.Enabled = True
        End If
        ' Tab 0 holds matched recipients and gets the matching grouping combo. The other tab gets
        ' auto-match and the unmatched grouping combo.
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

    ''' <summary>
    ''' Provides functionality for re-provisioning a mailbox to a different mail store or changing its state back to merge
    ''' </summary>
    Private Sub butReprovisionMailbox_Click(sender As Object, e As EventArgs) Handles butReprovisionMailbox.Click
        ' The button caption acts as the mode. A caption equal to txtRepromailbox picks a target
        ' store, and one equal to strmerge reverts the selected rows to Merge. Any other caption
        ' does nothing.
        If butReprovisionMailbox.Text = txtRepromailbox Then
            Try
                'call function designed for use when presenting list of master accounts.
                If migrationPack.IsOffice365BasedTarget = False Then
                    ShowTargetStore()
                Else
                    MsgBox("This is not supported for Office 365 based mailboxes.", MsgBoxStyle.Exclamation, "Not supported")
                End If

            Catch exp As Exception
                MessageBox.Show(exp.Message, txtRepromailbox, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        ElseIf butReprovisionMailbox.Text = strmerge Then
            Dim lit As UltraListViewItem
            Dim moMig As MigrationSelection

            ' Reverting needs an explicit Yes.
            If MsgBox(STR_AreYouSureThatYouWantToChangeTheStateBackToMerge, MsgBoxStyle.YesNo, STR_ChangeState) = MsgBoxResult.Yes Then
                Try
                    With lstvMailStoreAssigments.SelectedItems
                        'get the selected mailboxes in the reprovision listview
                        'loop through each one and get all the properties to be assigned to the mig obj
                        For i As Integer = 0 To lstvMailStoreAssigments.SelectedItems.Count - 1
                            lit = .Item(i)
                            For y As Integer = 0 To migrationPack.MigrationSelections.Count - 1
                                moMig = migrationPack.MigrationSelections.Item(y)
                                If .Item(i).SubItems("SourceDN").Value = moMig.SourceRecipient.DN Then
                                    ' The displayed target columns go back to the selection's
                                    ' original target store values. The reprovision fields are
                                    ' then cleared so only the original store remains.
                                    lit.SubItems("TargetMailStoreDN").Value = moMig.TargetRecipient.TargetMailStoreDN
                                    lit.SubItems("TargetServerName").Value = moMig.TargetRecipient.TargetServerName
                                    lit.SubItems("TargetStorageGroup").Value = moMig.TargetRecipient.TargetStorageGroup
                                    lit.SubItems("TargetMailboxStore").Value = moMig.TargetRecipient.TargetMailStore
                                    lit.SubItems("State").Value = "Merge"
                                    moMig.TargetRecipient.TargetReprovisionMailStore = String.Empty
                                    moMig.TargetRecipient.TargetReprovisionMailStoreDN = String.Empty
                                    moMig.TargetRecipient.TargetReprovisionServerName = String.Empty
                                    moMig.TargetRecipient.TargetReprovisionStorageGroup = String.Empty
                                    moMig.MailboxMergeState = MailboxState.Merge
                                    ' Only the first selection with that DN is updated.
                                    Exit For
                                End If
                            Next
                        Next
                    End With
                    ' The caption returns to reprovision mode only after every row is processed.
                    ' If an exception occurs partway, the rows before it stay reverted and the
                    ' caption is not changed.
                    butReprovisionMailbox.Text = txtRepromailbox
                Catch exp As Exception
                    MessageBox.Show(exp.Message, strmerge, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If
        End If
    End Sub

    Private Sub lstvMatchedRecipientsLV_ItemSelectionChanged(sender As Object, e As ItemSelectionChangedEventArgs) _
    Handles lstvMatchedRecipientsLV.ItemSelectionChanged

        ' Unmatching needs at least one selected row.
        If lstvMatchedRecipientsLV.SelectedItems.Count > 0 Then
            btnUnmatchSelected.Enabled = True
        Else
            btnUnmatchSelected.Enabled = False
        End If
    End Sub

    Private Sub cboMatching_SelectionChanged(sender As Object, e As EventArgs) Handles cboMatching.SelectionChanged
        Try
            ' Grouping is skipped on an empty list, but focus still moves to the list.
            If lstvMatchedRecipientsLV.Items.Count > 0 Then
                GroupTargetMatchingSelection(False, False)
            End If
            lstvMatchedRecipientsLV.Focus()
        Catch ex As Exception
            MessageBox.Show(ex.Message, STR_MatchedUsersGroupingError, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub cboUnmatched_SelectionChanged(sender As Object, e As EventArgs) Handles cboUnmatched.SelectionChanged
        Try
            If lstvUnmatchedRecipients.Items.Count > 0 Then
                ' Same pattern as the matching combo: group only when the unmatched list has rows,
                ' then focus it.
                GroupingUnmatchedScreen()
            End If
            lstvUnmatchedRecipients.Focus()
        Catch ex As Exception
            MessageBox.Show(ex.Message, STR_UnmatchedUsersGroupingError, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub chkMigFoldersAndData_CheckedChanged(sender As Object, e As EventArgs) _
    Handles chkMigFoldersAndData.CheckedChanged
        ' The rule, delegate, send-on-behalf and size/age limit options depend on migrating
        ' folders and data.
        If chkMigFoldersAndData.Checked Then
            chkMigRules.Enabled = True
            chkMigDelegates.Enabled = True
            chkMigSendOnBehalfOF.Enabled = True
            chkDoNotMigOverMSGSize.Enabled = True
            chkDoNotMigOverMSGDays.Enabled = True
        Else
            ' Unchecking also clears these options so none stays checked while disabled.
            ' Re-checking enables them but does not restore their earlier values.
            chkMigRules.Enabled = False
            chkMigDelegates.Enabled = False
            chkMigSendOnBehalfOF.Enabled = False
            chkDoNotMigOverMSGSize.Enabled = False
            chkDoNotMigOverMSGDays.Enabled = False
            chkMigRules.Checked = False
            chkMigDelegates.Checked = False
            chkMigSendOnBehalfOF.Checked = False
            chkDoNotMigOverMSGSize.Checked = False
            chkDoNotMigOverMSGDays.Checked = False
        End If

    End Sub

    Private Sub butPreRemoveParameters_Click(sender As Object, e As EventArgs)
        txtPreScriptParameters.OptionValue = String.Empty
    End Sub

    Private Sub butPostRemoveParameters_Click(sender As Object, e As EventArgs)
        txtPostScriptParameters.OptionValue = String.Empty
    End Sub

    Private Sub butFinalizeRemoveParameters_Click(sender As Object, e As EventArgs) _
    Handles butFinalizeRemoveParameters.Click
        txtFinalizeScriptParameters.OptionValue = String.Empty
        ' Unlike the pre and post versions, this one also hides its own button after clearing.
        butFinalizeRemoveParameters.Visible = False
    End Sub

    ''' <summary>
    ''' One handler serves all three show-parameter buttons. Each click opens a new non-modal
    ''' parameters window.
    ''' </summary>
    Private Sub butShowParameters_Click(sender As Object, e As EventArgs) _
    Handles butPreShowParameters.Click, butPostShowParameters.Click, butFinalizeScriptParameter.Click
        Dim frmParameters As FormScriptParameters = New FormScriptParameters()
        frmParameters.StartPosition = FormStartPosition.CenterParent
        frmParameters.Show()
    End Sub

    ''' <summary>
    ''' Runs after the settings manager restores a control property, to bring dependent UI state in
    ''' line with the restored value.
    ''' </summary>
    Private Sub ConfigSettingsManager1_AfterRestoreProperty(theControl As Object, PropertyName As String, _
                                                            RestoredValue As Object, _
                                                            PropertiesAlreadyRestored() As String) _
    Handles ConfigSettingsManager1.AfterRestoreProperty
        Try
            ' For the three run-script checkboxes, a restored True re-enables the box. A restored
            ' False leaves Enabled as it was.
            If PropertyName.StartsWith("Checked", StringComparison.InvariantCultureIgnoreCase) Then
                'when restoring the these values to the mcs ensure that they are restored to the appropriate UI objects as well
                Select Case theControl.name
                    Case "chkRunFinalizeScript"
                        If RestoredValue = True Then
                            chkRunFinalizeScript.Enabled = True
                        End If
                    Case "chkRunPostScript"
                        If RestoredValue = True Then
                            chkRunPostScript.Enabled = True
                        End If
                    Case "chkRunPreScript"
                        If RestoredValue = True Then
                            chkRunPreScript.Enabled = True
                        End If
                End Select

            ElseIf PropertyName.Equals("tag", StringComparison.OrdinalIgnoreCase) Then
                Select Case theControl.name
                    Case btnConfigureROHSource.Name
                        btnConfigureROHSource_Paint(btnConfigureROHSource, Nothing)
                        ' With no-LDAP source checked, the Tag decides which picker is shown. A
                        ' Tag string containing "usingpwf=true" in any case, such as
                        ' "a;UsingPWF=True", shows the password-list picker and hides the
                        ' address-book picker. Any other Tag does the reverse.
                        If chkNoLDAP_Source.Checked Then
                            If TypeOf btnConfigureROHSource.Tag Is String AndAlso btnConfigureROHSource.Tag.ToString().IndexOf("usingpwf=true", StringComparison.OrdinalIgnoreCase) >= 0 Then
                                btnPickFromPasswordList.Visible = True
                                btnPickSourceFromAB.Visible = False
                            Else
                                btnPickFromPasswordList.Visible = False
                                btnPickSourceFromAB.Visible = True
                            End If
                        End If
                    Case btnConfigureROHTarget.Name
                        btnConfigureROHTarget_Paint(btnConfigureROHSource, Nothing)
                End Select
            End If
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' All three edit-mode events apply one rule: the report button is enabled exactly when the
    ''' source list has items.
    ''' </summary>
    Private Sub lstvSourceSelectionsLV_ItemEnteredEditMode(sender As Object, e As ItemEnteredEditModeEventArgs) _
        Handles lstvSourceSelectionsLV.ItemEnteredEditMode
        If lstvSourceSelectionsLV.Items.Count = 0 Then
            butReportSourceObjects.Enabled = False
        Else
            butReportSourceObjects.Enabled = True
        End If
    End Sub

    Private Sub lstvSourceSelectionsLV_ItemExitedEditMode(sender As Object, e As ItemExitedEditModeEventArgs) _
        Handles lstvSourceSelectionsLV.ItemExitedEditMode
        If lstvSourceSelectionsLV.Items.Count = 0 Then
            butReportSourceObjects.Enabled = False
        Else
            butReportSourceObjects.Enabled = True
        End If
    End Sub

    Private Sub lstvSourceSelectionsLV_ItemEnteringEditMode(sender As Object, e As ItemEnteringEditModeEventArgs) _
        Handles lstvSourceSelectionsLV.ItemEnteringEditMode
        If lstvSourceSelectionsLV.Items.Count = 0 Then
            butReportSourceObjects.Enabled = False
        Else
            butReportSourceObjects.Enabled = True
        End If
    End Sub

    Private Sub chkUseProfileManager_CheckedChanged(sender As Object, e As EventArgs) _
        Handles chkUseProfileManager.CheckedChanged
        ' The profile manager's dependent options are usable only while it is checked. The CAS
        ' array name box also needs the "use this" radio to be checked.
        If chkUseProfileManager.Checked Then
            chkHideProfileManagerUI.Enabled = True
            chkShutDownOutlookClient.Enabled = True
            chkRunFreeBusySwitch.Enabled = True
            chkRunCleanReminderSwitch.Enabled = True
            txtProfileControlFileLocation.Enabled = True
            butBrowseforProfileControlLocation.Enabled = True
            RdoCasDefault.Enabled = True
            RdoUseThisCas.Enabled = True
            txtCasArrayName.Enabled = RdoUseThisCas.Checked
        Else
            chkHideProfileManagerUI.Enabled = False
            chkShutDownOutlookClient.Enabled = False
            chkRunFreeBusySwitch.Enabled = False
            chkRunCleanReminderSwitch.Enabled = False
            txtProfileControlFileLocation.Enabled = False
            butBrowseforProfileControlLocation.Enabled = False
            RdoCasDefault.Enabled = False
            RdoUseThisCas.Enabled = False
            txtCasArrayName.Enabled = False
        End If
    End Sub

    'to enalbe / disable relevant options based on choice made
    Private Sub rdoMigStartTime_ValueChanged(sender As Object, e As EventArgs) _
        Handles rdoMigStartTime.ValueChanged
        ' The checked item's DataValue is compared with exact literal text. Any other value leaves
        ' both date and time pickers as they were.
        Select Case rdoMigStartTime.CheckedItem.DataValue
            Case "Begin now"
                cboMigStartDate.Enabled = False
                cboMigStarttime.Enabled = False
            Case "Begin at the time and date specified below"
                cboMigStartDate.Enabled = True
                cboMigStarttime.Enabled = True
        End Select
    End Sub

    Private Sub chkAssignWindowAccountRights_CheckedChanged(sender As Object, e As EventArgs) _
        Handles chkAssignWindowAccountRights.CheckedChanged
        If chkAssignWindowAccountRights.Checked Then
            ' The enum name is tested for a suffix of 2007, 2010, 2013, 2016 or 2019. For those
            ' versions the linked-mailbox option is shown, and the associated external account
            ' option is disabled and cleared, so the two are never both set.
            If Regex.IsMatch(migrationPack.MigrationType.SourceExchangeVersion.ToString, "2007$|201[0369]$") Then
                ChkCreateLinkEdMailboxesEx2007.Visible = True
                ChkCreateAssociatedExternalAccount.Enabled = False
                ChkCreateAssociatedExternalAccount.Checked = False
                ChkCreateLinkEdMailboxesEx2007.Enabled = True
            Else
                ChkCreateLinkEdMailboxesEx2007.Visible = False
                ' For other versions the linked-mailbox option is hidden. Its checked state is
                ' cleared unless the version is none.
                If migrationPack.MigrationType.SourceExchangeVersion <> MigrationType.ExchangeVersion.none Then
                    ChkCreateLinkEdMailboxesEx2007.Checked = False
                End If
                ChkCreateAssociatedExternalAccount.Enabled = True
            End If
        Else
            ' Turning account rights off disables and clears both account options and also clears
            ' the use-existing-account option.
            ChkCreateAssociatedExternalAccount.Enabled = False
            ChkCreateLinkEdMailboxesEx2007.Enabled = False
            ChkCreateAssociatedExternalAccount.Checked = False
            ChkCreateLinkEdMailboxesEx2007.Checked = False
            ChkUseExistingAssocAccount.Checked = False
        End If
    End Sub

    Private Sub btnSaveMigrationPackage_Click(sender As Object, e As EventArgs) Handles btnSaveMigrationPackage.Click

        ' In dry run mode no package is saved and no dialog is shown.
        If migrationPack.IsDryRunMode Then
            ' saving a dry run migration package could be confusing to the user
            MsgBox("You cannot use this feature in Dry Run Mode.", MsgBoxStyle.Information)
            Exit Sub
        End If

        Dim dlgSaveFileDialog As New SaveFileDialog
        ' The default name is "MigrationPackage", and the MMP extension is appended when the user
        ' omits it. The filter text depends on My.Application.IsOem.
        dlgSaveFileDialog.AddExtension = True
        dlgSaveFileDialog.FileName = "MigrationPackage"
        dlgSaveFileDialog.DefaultExt = "MMP"
        dlgSaveFileDialog.Filter = STR_EllerixMigrationsPackageFilesMMPMMP(My.Application.IsOem)
        Try
            If dlgSaveFileDialog.ShowDialog() = DialogResult.OK Then
                ' The package is written only when the dialog returns OK; cancelling does nothing.
                Call WriteToSettings(dlgSaveFileDialog.FileName)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub lstvUnmatchedRecipients_ItemSelectionChanged(sender As Object, e As ItemSelectionChangedEventArgs) _
    Handles lstvUnmatchedRecipients.ItemSelectionChanged

        Try
            ' Removing and creating accounts need at least one selected row, while find and browse
            ' need exactly one. For example, two selected rows enable remove but disable find.
            If lstvUnmatchedRecipients.SelectedItems.Count = 0 Then
                butCreateADAccountForSelected.Enabled = False
                butRemoveSelectedFromMigration.Enabled = False
            Else
                butCreateADAccountForSelected.Enabled = True
                butRemoveSelectedFromMigration.Enabled = True
            End If

            If lstvUnmatchedRecipients.SelectedItems.Count = 1 Then
                butBrowseForMatch.Enabled = True
                btnFindMatch.Enabled = True
            Else
                btnFindMatch.Enabled = False
                butBrowseForMatch.Enabled = False
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub butRemoveSelectedFromMigration_Click(sender As Object, e As EventArgs) _
    Handles butRemoveSelectedFromMigration.Click

        DoShowHideCustomMatchLabel()

        Me.Cursor = Cursors.WaitCursor

        Try
            With lstvUnmatchedRecipients.SelectedItems
                ' Each row's Tag holds its MigrationSelection, which is removed from the package.
                ' The grid is then rebuilt from the package, so the rows disappear.
                For Each uitem As UltraListViewItem In lstvUnmatchedRecipients.SelectedItems
                    migrationPack.MigrationSelections.Remove(uitem.Tag)
                Next
                PopulateMatchUnmatchedGrid(False)
            End With
        Catch exp As Exception
            ' On error the cursor is reset here. The button and caption updates below still run.
            Me.Cursor = Cursors.Default
            MessageBox.Show(exp.Message, STR_UnmatchedRecipientRemovedFromMigration, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        'if the lstVUnmatchedRecipients has no items thern don't allow buttons used to process unmatched items to be engaged
        If lstvUnmatchedRecipients.Items.Count = 0 Then
            btnAutoMatch.Enabled = False
            butCreateADAccountForSelected.Enabled = False
            butExportUnmatched.Enabled = False
        Else
            btnAutoMatch.Enabled = True
            butCreateADAccountForSelected.Enabled = True
            butExportUnmatched.Enabled = True
        End If

        ' Next is allowed only when nothing is left unmatched and something is matched. For
        ' example, 0 unmatched with 5 matched enables it, while 0 with 0 does not.
        If lstvUnmatchedRecipients.Items.Count = 0 And lstvMatchedRecipientsLV.Items.Count <> 0 Then
            btnNext.Enabled = True
        Else
            btnNext.Enabled = False
        End If

        'correct the grid headers to correctly report the new unmatched and matched recipient contents

        If lstvMatchedRecipientsLV.Items.Count = 0 Then
            butReportMatched.Enabled = False
        Else
            butReportMatched.Enabled = True
        End If

        ' Tab captions are refreshed from format strings with the current counts. Tab 0 shows
        ' matched recipients and tab 1 shows unmatched ones.
        tabMatchedRecipients.Tabs(0).Text = String.Format(MatchedRecipients, lstvMatchedRecipientsLV.Items.Count)
        tabMatchedRecipients.Tabs(1).Text = String.Format(UnmatchedRecipients, lstvUnmatchedRecipients.Items.Count)

        Me.Cursor = Cursors.Default
    End Sub

End Class
