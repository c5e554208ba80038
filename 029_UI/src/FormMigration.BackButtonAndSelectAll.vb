' Drives the migration wizard form's Back button, its per-version control adjustments, the
' checkbox interlocks between account and linked-mailbox options, and the select all / select none
' buttons of the recipient and mail store list views. Back navigation reads the current page's Tag
' as its position, pops the previous page from wizardStack and then refreshes whatever the page
' being left needs, using migrationPack.MigrationSelections to rebuild list views. Every
' programmatic tab switch sets AllowTabChange to True just before assigning SelectedTab and back
' to False right after. ExecuteMigrationConsole patches the console's config file through
' UpdateMigConsoleSPN before starting MigConsole.exe.
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.DomainObjects

Partial Public Class FormMigration
    Inherits System.Windows.Forms.Form

#Region " Back Button, Page Events and Select All/None Handlers "

    ''' <summary>
    ''' Relabels source-side controls for an Exchange 5.5 source, turns off the option to disable
    ''' source Windows accounts and shows the ADC coexistence tab.
    ''' </summary>
    Private Sub DoExchange55UIMods()
        lblSourceValidate.Text = "Please wait, validating server, Exchange configuration, and credentials"
        lblActiveDirectoryCredentials.Text = "exchange 5.5 LDAP credentials"
        chkAssignWindowAccountRights.Text = "Assign each Associated NT account Full Mailbox Rights to logon to the target mailbox object"
        ChkCreateAssociatedExternalAccount.Text = "Set targets as Associated External mailboxes using Associated NT account (This will disable the target windows account)"
        UltraLabel83.Text = "A linked (Exchange 2007/2010) or an Associated External (Exchange 2000 and 2003) mailbox is a mailbox that is associated with an external windows account.  You must associate these disabled user accounts in the Exchange forest with enabled user objects in the external accounts forest/domain."
        chkDisableSourceWindowsAccount.Enabled = False
        chkDisableSourceWindowsAccount.Checked = False
        lblDisbaleSourceWindowsAccount.Enabled = False
        UltraTab_Coexistence.Tabs("ADC").Visible = True
        ChkUseExistingAssocAccount.Visible = False
        chkMigADMailboxRights.Enabled = False
        chkMigrateSendAs.Enabled = False
        CmdAssocSelectCredentials.Visible = False


        ' The enum's text is matched on its ending, so any target version name ending in 2007,
        ' 2010, 2013, 2016, 2019 or 365 hides both the associated-external and linked-mailbox
        ' options; a name ending in 2003 does not match and keeps them visible.
        If System.Text.RegularExpressions.Regex.IsMatch(Me.migrationPack.MigrationType.TargetExchangeVersion.ToString(), "2007$|201[0369]$|365$") _
            Then
            ChkCreateAssociatedExternalAccount.Visible = False
            ChkCreateLinkEdMailboxesEx2007.Visible = False
        End If

        ' An intra-org migration from 5.5 forces the ADC option on and locks it, and hides the
        ' contacts tab; any other case restores the tab and unlocks both ADC checkboxes without
        ' changing chkHasADC's checked state.
        If Me.chkIntraOrgMigration.Checked AndAlso Me.migrationPack.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.Ex55 Then
            UltraTab_Coexistence.Tabs("contacts").Visible = False
            UltraTab_Coexistence.Tabs("ADC").Text = "Active Directory Connector (ADC) - (Mixed Mode Enabled)"
            chkHasADC.Checked = True
            chkHasADC.Enabled = False
            chkClearADCGlobalNames.Enabled = False
        Else
            UltraTab_Coexistence.Tabs("contacts").Visible = True
            UltraTab_Coexistence.Tabs("ADC").Text = "Active Directory Connector (ADC)"
            chkHasADC.Enabled = True
            chkClearADCGlobalNames.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Replaces the literal placeholder "Service/HostName" in MigConsole.exe.config, in the
    ''' application folder, with EnumAndConstant.MigConsoleWCFSPN. Nothing happens if the file is
    ''' missing, and the file is rewritten only when the placeholder is found, so once it has been
    ''' replaced later calls leave the file untouched.
    ''' </summary>
    Private Sub UpdateMigConsoleSPN()

        If IO.File.Exists(My.Application.Info.DirectoryPath & "\MigConsole.exe.config") Then

            Dim ConfigContents As String = IO.File.ReadAllText(My.Application.Info.DirectoryPath & "\MigConsole.exe.config")

            If ConfigContents.Contains("Service/HostName") Then
                ConfigContents = ConfigContents.Replace("Service/HostName", EnumAndConstant.MigConsoleWCFSPN)
                IO.File.WriteAllText(My.Application.Info.DirectoryPath & "\MigConsole.exe.config", ConfigContents)

            End If
        End If

    End Sub
    ''' <summary>
    ''' Starts MigConsole.exe from the startup folder with the package path. Any failure while
    ''' patching the config is swallowed, so the console is still launched with the config as it
    ''' stands.
    ''' </summary>
    Private Sub ExecuteMigrationConsole(ByVal migrationPackagePath As String, Optional ByVal WinStyle As System.Diagnostics.ProcessWindowStyle = ProcessWindowStyle.Maximized)
        Try
            Me.UpdateMigConsoleSPN()
        Catch ex As Exception
        End Try
        Dim p As New Process()
        ' The path is wrapped in quotes after a $$= prefix, so a package at C:\Packs\a b.pack
        ' becomes the single argument $$="C:\Packs\a b.pack" even though it contains a space.
        p.StartInfo.Arguments = "$$=""" + migrationPackagePath + """"
        p.StartInfo.ErrorDialog = False
        p.StartInfo.FileName = IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "MigConsole.exe")
        p.StartInfo.LoadUserProfile = True
        p.StartInfo.UseShellExecute = True
        p.StartInfo.WindowStyle = WinStyle
        p.Start()
        ' Blocks the calling thread, normally the UI thread, for 7.5 seconds after the process
        ' starts.
        Threading.Thread.Sleep(7500)
    End Sub
    ''' <summary>
    ''' Any exception during back navigation is caught and discarded, so a failure leaves the wizard
    ''' on whatever page it had reached.
    ''' </summary>
    Private Sub butBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butBack.Click
        Try


            ' Each page's Tag holds its position; a Tag of 0 marks the first page, where the
            ' handler only beeps.
            Dim CurrentTabPage As Infragistics.Win.UltraWinTabControl.UltraTabPageControl = Me.UltraTab_Wizard.SelectedTab.TabPage
            'Check if we even have another page to go to
            If CInt(CurrentTabPage.Tag) > 0 Then
                'Handle the special case where the user has selected a migration profile and definitely wants to drop that profile
                If (wizardStack.Peek Is pageTargetEnvironment AndAlso CurrentTabPage Is pageCoexistence) And warnResetSettings Then
                    ' Going back from the coexistence page to the target environment page while
                    ' warnResetSettings is set discards the chosen profile. After confirmation,
                    ' the wizard restarts as a new process instead of popping the stack; Cancel
                    ' leaves the page unchanged.
                    If MessageBox.Show(My.Resources.WIZARD_BACK_WARNING, "Warning", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.OK Then
                        ' The restart is refused while an Office 365 target's background
                        ' collection worker is still running.
                        If Me.migrationPack.MigrationType.TargetExchangeVersion = MigrationType.ExchangeVersion.O365 AndAlso _
                            Me.BgwOffice365UserCollection.IsBusy Then
                            MsgBox("An Office 365 data collection is currently active. You must wait until this completes in order to move back.", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "Still Busy")
                            Exit Sub
                        End If

                        Me.Hide()

                        ' Cleared after hiding and before the form is closed below.
                        Me._PromptFormClose = False


                        Try
                            ' CodeBase is a file URI, so LocalPath turns it into a normal path
                            ' that Process.Start can launch as a fresh copy of this executable.
                            Process.Start(New Uri(System.Reflection.Assembly.GetExecutingAssembly.CodeBase).LocalPath)
                        Catch anyEx As Exception
                            MsgBox("Could not automatically restart the Migration Wizard.. Please restart manually.", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "Cant restart")
                        Finally
                            ' The Finally closes this form whether or not the new instance
                            ' started.
                            Me.Close()
                        End Try

                        ' Runs after Close and still selects the first wizard tab on this form.
                        Me.AllowTabChange = True
                        Me.UltraTab_Wizard.SelectedTab = Me.UltraTab_Wizard.Tabs(0)
                        Me.AllowTabChange = False
                    Else
                        Exit Sub
                    End If
                ElseIf CurrentTabPage Is pageTargetEnvironment And Me.chkIntraOrgMigration.Checked Then
                    ' For an intra-org migration, Back from the target environment page goes
                    ' straight to the platform selections page, and wizardStack is not popped on
                    ' this path.
                    Me.AllowTabChange = True
                    Me.UltraTab_Wizard.SelectedTab = pagePlatformSelections.Tab
                    Me.AllowTabChange = False
                ElseIf CurrentTabPage Is pageSourceEnvironment Then
                    Me.lblMode.Visible = False

                    Me.AllowTabChange = True
                    ' Leaving the source environment page also hides the mode label before
                    ' returning to the previous page.
                    Me.UltraTab_Wizard.SelectedTab = Me.wizardStack.Pop.Tab
                    Me.AllowTabChange = False
                Else
                    If CurrentTabPage Is pageMigrationOptions Then
                        ' Dry-run and performance settings are saved before leaving the migration
                        ' options page, so values entered there persist when the user moves back.
                        Me.SaveDryRunSettings()
                        Me.SavePerfSettings()
                    End If

                    Me.AllowTabChange = True
                    Me.UltraTab_Wizard.SelectedTab = Me.wizardStack.Pop.Tab
                    Me.AllowTabChange = False
                End If


                ' Leaving the last page resets it for the next visit: the review tab is selected,
                ' the start button is hidden and earlier server and database connection test
                ' results are cleared.
                If CurrentTabPage Is pageLast Then

                    Me.tabsReviewAndMigrate.SelectedTab = Me.pageReview.Tab

                    Me.btnStartMigration.Hide()


                    Me.lblFailedDatabases.Hide()
                    Me.lblFailedServers.Hide()
                    Me.lblFailedServersWarning.Hide()
                    Me.lvServerConnectionTestResults.Items.Clear()
                    Me.lvDatabaseConnectionTestResults.Items.Clear()

                    If Me.migrationPack.IsOffice365BasedTarget Then
                        lblO365Status.Visible = True
                    End If

                End If

                ' Coming back from store assignments rebuilds the matched recipients list from the
                ' current selections. When no recipients match, the unmatched tab (index 1) is
                ' shown and the matched report is disabled.
                If CurrentTabPage Is Me.pageStoreAssignments Then
                    Me.lstvMatchedRecipientsLV.Items.Clear()
                    Me.lstvMatchedRecipientsLV.Items.AddRange(Me.migrationPack.MigrationSelections.GetListViewItems_MatchedView())
                    If Me.lstvMatchedRecipientsLV.Items.Count = 0 Then
                        'No items, switch to unmatched view
                        Me.tabMatchedRecipients.SelectedTab = Me.tabMatchedRecipients.Tabs(1)
                        Me.butReportMatched.Enabled = False
                    Else
                        'there are items, so we need to go back to the beginning/first view
                        Me.tabMatchedRecipients.SelectedTab = Me.tabMatchedRecipients.Tabs(0)
                        Me.butReportMatched.Enabled = True
                    End If


                End If

                ' Coming back from target matching rebuilds the source selections list and its
                ' size label and grouping. EndUpdate is called on both the success and the
                ' exception path so the list view resumes drawing either way.
                If CurrentTabPage Is Me.pageTargetMatching Then

                    Try
                        Me.lstvSourceSelectionsLV.BeginUpdate()
                        Me.lstvSourceSelectionsLV.Items.Clear()
                        Dim ALLItems As Infragistics.Win.UltraWinListView.UltraListViewItem() = Me.migrationPack.MigrationSelections.GetListViewItems_SourceSelections()
                        Me.lstvSourceSelectionsLV.Items.AddRange(ALLItems)


                        Me.UpdateSelectedMBLabel(ALLItems)
                        Me.GroupSourceRecipientScreen()

                        Me.lstvSourceSelectionsLV.EndUpdate()
                    Catch ex As Exception
                        Me.lstvSourceSelectionsLV.EndUpdate()
                    End Try


                    ' With zero source recipients, Next and the source report are disabled and the
                    ' handler exits before the line below re-enables Next.
                    Dim iSelected As Integer = Me.lstvSourceSelectionsLV.Items.Count

                    lblRecipisSelectedforMig.Text = String.Format(EnumAndConstant.RecipientSelectedForMigration, iSelected)

                    If iSelected = 0 Then
                        Me.btnNext.Enabled = False
                        Me.butReportSourceObjects.Enabled = False
                        Exit Sub
                    End If
                End If

                Me.btnNext.Enabled = True

                If CurrentTabPage Is pageStoreAssignments Then
                    ' Cleared only when stepping back from the store assignments page.
                    Me.DontAllowOffice365DryRunPurge = False
                End If

            Else
                Beep()
            End If

        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Totals the "mbsize" sub-item of the given items. The total starts at -1 to mean "no size
    ''' data", and only items with a size of 0 or more count toward it.
    ''' </summary>
    Private Sub UpdateSelectedMBLabel(ByVal Items() As Infragistics.Win.UltraWinListView.UltraListViewItem)

        Dim allMBSize As Long = -1

        For Each selitem As Infragistics.Win.UltraWinListView.UltraListViewItem In Items
            If selitem.SubItems.Item("mbsize").Value >= 0 Then
                ' The first item with a usable size lifts the total from -1 to 0 before adding.
                ' For sizes -1, 2097152 and 1048576 the total is 3145728, which divided by 1024
                ' twice formats as "3".
                If allMBSize < 0 Then allMBSize = 0
                allMBSize += selitem.SubItems.Item("mbsize").Value
            End If
        Next

        ' An empty array, or one where every size is negative, leaves the total at -1 and shows
        ' the fallback text; otherwise the label's Tag supplies the format string.
        If allMBSize >= 0 Then
            Me.lblSelectedSize.Values.Text = String.Format(lblSelectedSize.Tag.ToString(), (allMBSize / 1024 / 1024).ToString("N0"))
        Else
            Me.lblSelectedSize.Values.Text = "No size data available"
        End If


    End Sub
    ''' <summary>
    ''' Pressing Enter in a credentials box acts like clicking Next.
    ''' </summary>
    Private Sub SourceAndTargetCredentials_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        If e.KeyCode = Keys.Enter Then
            Me.btnNext.PerformClick()
        End If

    End Sub
    ''' <summary>
    ''' Runs before the check state changes, so Checked = False here means the user is about to
    ''' check the box.
    ''' </summary>
    Private Sub chkDisableSourceWindowsAccount_BeforeCheckStateChanged(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles chkDisableSourceWindowsAccount.BeforeCheckStateChanged

        If chkDisableSourceWindowsAccount.Checked = False Then
            ' Disabling the source account conflicts with any of the three target-permission
            ' options. If one is checked the change is cancelled; otherwise all three are cleared
            ' and locked.
            If ChkCreateAssociatedExternalAccount.Checked OrElse chkAssignWindowAccountRights.Checked OrElse ChkCreateLinkEdMailboxesEx2007.Checked Then
                ' VB strings have no escape sequences, so the literal \n is replaced with a
                ' carriage return to split the message.
                MsgBox("The option to disable the source account cannot used when the option to assign target mailbox rights is used.\nPlease uncheck the option(s) for target mailbox permissions before setting this option".Replace("\n", Chr(13)), MsgBoxStyle.Information, "Option Conflict:")
                e.Cancel = True
                Exit Sub
            Else
                ChkCreateLinkEdMailboxesEx2007.Enabled = False
                chkAssignWindowAccountRights.Enabled = False
                ChkCreateAssociatedExternalAccount.Enabled = False
                ChkCreateLinkEdMailboxesEx2007.Checked = False
                chkAssignWindowAccountRights.Checked = False
                ChkCreateAssociatedExternalAccount.Checked = False
            End If
        Else
            ' Unchecking unlocks the three options again but does not restore their previous
            ' checked states.
            ChkCreateLinkEdMailboxesEx2007.Enabled = True
            chkAssignWindowAccountRights.Enabled = True
            ChkCreateAssociatedExternalAccount.Enabled = True
        End If

    End Sub
    Private Sub UltraTabControl4_SelectedTabChanged(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTabControl.SelectedTabChangedEventArgs) Handles UltraTabControl4.SelectedTabChanged
        ' Any tab change in this control re-enables both show-parameters buttons.
        butPostShowParameters.Enabled = True
        butPreShowParameters.Enabled = True
    End Sub

    Private Sub MigOptions_SelectedTabChanging(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTabControl.SelectedTabChangingEventArgs) Handles MigOptions.SelectedTabChanging
        ' Linked and associated-external mailbox options depend on assigning Windows account
        ' rights; without it they are unchecked and locked each time the options tab changes.
        If chkAssignWindowAccountRights.Checked = False Then
            ChkCreateAssociatedExternalAccount.Enabled = False : ChkCreateAssociatedExternalAccount.Checked = False
            ChkCreateLinkEdMailboxesEx2007.Enabled = False : ChkCreateLinkEdMailboxesEx2007.Checked = False
        Else
            ChkCreateAssociatedExternalAccount.Enabled = True
            ChkCreateLinkEdMailboxesEx2007.Enabled = True
        End If

        ' The button is shown only when the AllowAdvancedLinkedMailboxCredentials setting is true;
        ' False is passed as the fallback.
        btnChangeLinkedCreds.Visible = CBool(HelperClass.ObtainAppSetting("AllowAdvancedLinkedMailboxCredentials", HelperClass.AppSettingType.Boolean, "Control", False, ""))

    End Sub

    Private Sub chkHasADC_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkHasADC.CheckedChanged

        If chkHasADC.Checked = False Then
            chkClearADCGlobalNames.Enabled = False
        Else

            ' The ADC filter reminder appears only the first time the box is checked while
            ' _HasWarnedOnce is False, then the flag suppresses it.
            If _HasWarnedOnce = False Then
                MsgBox(EnumAndConstant.STR_PleaseMakeSureThatTheADCFilterStringsHaveBeenImp, MsgBoxStyle.Exclamation, "ADC filter strings reminder")
                _HasWarnedOnce = True
            End If

            chkClearADCGlobalNames.Enabled = True

        End If

    End Sub

    ''' <summary>
    ''' Adjusts the source-dependent controls each time the source version changes, and always
    ''' resets the browse button label first.
    ''' </summary>
    Private Sub cboSourceExchangeVersion_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSourceExchangeVersion.SelectedIndexChanged
        butBrowseForSourceObjects.Text = "AD Browse"

        Select Case Me.cboSourceExchangeVersion.Text

            ' Exchange 2000 sources hide and clear the RPC-over-HTTP and no-LDAP options.
            Case "Microsoft Exchange 2000"
                Me.chkIntraOrgMigration.Visible = True
                Me.cbotargetExchangeVersion.Enabled = True
                chkUseROHforSource.Checked = False
                chkNoLDAP_Source.Hide()
                chkNoLDAP_Source.Checked = False
                chkUseROHforSource.Hide()
                btnConfigureROHSource.Hide()

            Case "Microsoft Exchange 2010"
                Me.cbotargetExchangeVersion.Enabled = True
                Me.chkIntraOrgMigration.Visible = True

            Case "Microsoft Exchange 2016"
                Me.cbotargetExchangeVersion.Enabled = True
                Me.chkIntraOrgMigration.Visible = True

            Case "Microsoft Exchange 2019"
                Me.cbotargetExchangeVersion.Enabled = True
                Me.chkIntraOrgMigration.Visible = True


            Case "Microsoft Exchange 2013"
                Me.cbotargetExchangeVersion.Enabled = True
                Me.chkIntraOrgMigration.Visible = True

            Case "Microsoft Exchange 2003"
                Me.cbotargetExchangeVersion.Enabled = True
                Me.chkIntraOrgMigration.Visible = True

            Case "Microsoft Exchange 2007"
                Me.cbotargetExchangeVersion.Enabled = True
                Me.chkIntraOrgMigration.Visible = True

            ' A 5.5 source uses the plain Browse label, hides RPC-over-HTTP and no-LDAP, and
            ' unchecks and hides intra-org migration.
            Case "Microsoft Exchange 5.5"
                Me.cbotargetExchangeVersion.Enabled = True
                butBrowseForSourceObjects.Text = "Browse"
                chkUseROHforSource.Hide()
                chkNoLDAP_Source.Hide()
                chkNoLDAP_Source.Checked = False
                chkUseROHforSource.Checked = False
                btnConfigureROHSource.Hide()
                Me.chkIntraOrgMigration.Checked = False
                Me.chkIntraOrgMigration.Visible = False

            ' Unlisted text, such as no selection, disables the target version combo.
            Case Else
                Me.cbotargetExchangeVersion.Enabled = False
                Me.chkIntraOrgMigration.Visible = True

        End Select

        ' Overrides the visibility set in the Select: a target ending in 365 or a source ending in
        ' 5.5 unchecks and hides intra-org migration, and every other combination shows it.
        If cbotargetExchangeVersion.Text.EndsWith("365") OrElse Me.cboSourceExchangeVersion.Text.EndsWith("5.5") Then
            Me.chkIntraOrgMigration.Checked = False
            Me.chkIntraOrgMigration.Visible = False
        Else
            Me.chkIntraOrgMigration.Visible = True
        End If

        ' Runs after the visibility of intra-org migration has been settled above.
        Call DoIntaorgUIWork()

    End Sub

    Private Sub ChkCreateLinkEdMailboxesEx2007_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ChkCreateLinkEdMailboxesEx2007.CheckedChanged
        ' Checking linked mailboxes allows use of existing associated accounts, forces the target
        ' mailbox type to its first entry and locks that combo.
        If ChkCreateLinkEdMailboxesEx2007.Checked = True Then
            ChkUseExistingAssocAccount.Enabled = True
            cboTargetmailboxtype.SelectedIndex = 0
            cboTargetmailboxtype.Enabled = False
            btnChangeLinkedCreds.Enabled = True

        Else
            ' Unchecking also clears use of existing associated accounts, so it cannot remain set
            ' without a linked or associated option.
            ChkUseExistingAssocAccount.Enabled = False
            ChkUseExistingAssocAccount.Checked = False

            cboTargetmailboxtype.Enabled = True

            btnChangeLinkedCreds.Enabled = False
        End If
    End Sub

    Private Sub ChkCreateAssociatedExternalAccount_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ChkCreateAssociatedExternalAccount.CheckedChanged
        ' Use of existing associated accounts is available only while this option is checked, and
        ' it is cleared when this option is unchecked.
        If ChkCreateAssociatedExternalAccount.Checked = True Then
            ChkUseExistingAssocAccount.Enabled = True
        Else
            ChkUseExistingAssocAccount.Enabled = False
            ChkUseExistingAssocAccount.Checked = False
        End If
    End Sub

    Private Sub CmdRecipSelectall_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdRecipSelectall.Click
        ' An empty list exits before any update begins.
        If lstvSourceSelectionsLV.Items.Count = 0 Then Exit Sub

        Try
            Me.lstvSourceSelectionsLV.BeginUpdate()

            Dim tempListItems As New ArrayList

            ' The items are copied through the enumerator into an ArrayList so they can be passed
            ' to SelectedItems.AddRange as one typed array.
            Dim LVIE As Infragistics.Win.UltraWinListView.UltraListViewItemsCollection.UltraListViewItemEnumerator = Me.lstvSourceSelectionsLV.Items.GetEnumerator
            While LVIE.MoveNext
                tempListItems.Add(LVIE.Current)
            End While

            Me.lstvSourceSelectionsLV.SelectedItems.AddRange(CType(tempListItems.ToArray(GetType(Infragistics.Win.UltraWinListView.UltraListViewItem)), Infragistics.Win.UltraWinListView.UltraListViewItem()))

            Me.lstvSourceSelectionsLV.EndUpdate()


        Catch ex As Exception
            ' EndUpdate is repeated in the Catch so an exception does not leave the list view
            ' stuck in update mode.
            Me.lstvSourceSelectionsLV.EndUpdate()
        End Try

    End Sub

    Private Sub cmdrecipselectnone_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdrecipselectnone.Click

        Try
            Me.lstvSourceSelectionsLV.BeginUpdate()
            ' Clears the selection only; the items stay in the list.
            Me.lstvSourceSelectionsLV.SelectedItems.Clear()
            Me.lstvSourceSelectionsLV.EndUpdate()

        Catch ex As Exception
            Me.lstvSourceSelectionsLV.EndUpdate()
        End Try

    End Sub

    Private Sub cmdMatchedSelectNone_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdMatchedSelectNone.Click
        Try
            Me.lstvMatchedRecipientsLV.BeginUpdate()
            ' Same pattern as the source list: the selection is cleared between BeginUpdate and
            ' EndUpdate, with EndUpdate repeated in the Catch.
            Me.lstvMatchedRecipientsLV.SelectedItems.Clear()
            Me.lstvMatchedRecipientsLV.EndUpdate()

        Catch ex As Exception
            Me.lstvMatchedRecipientsLV.EndUpdate()
        End Try
    End Sub

    Private Sub cmdMatchedSelectAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdMatchedSelectAll.Click

        ' Selecting all in the matched list follows the source list's approach, with the same
        ' early exit when the list is empty.
        If lstvMatchedRecipientsLV.Items.Count = 0 Then Exit Sub

        Try
            Me.lstvMatchedRecipientsLV.BeginUpdate()

            Dim tempListItems As New ArrayList

            Dim LVIE As Infragistics.Win.UltraWinListView.UltraListViewItemsCollection.UltraListViewItemEnumerator = Me.lstvMatchedRecipientsLV.Items.GetEnumerator
            While LVIE.MoveNext
                tempListItems.Add(LVIE.Current)
            End While

            ' AddRange receives every item in the matched list in one call.
            Me.lstvMatchedRecipientsLV.SelectedItems.AddRange(CType(tempListItems.ToArray(GetType(Infragistics.Win.UltraWinListView.UltraListViewItem)), Infragistics.Win.UltraWinListView.UltraListViewItem()))

            Me.lstvMatchedRecipientsLV.EndUpdate()


        Catch ex As Exception
            Me.lstvMatchedRecipientsLV.EndUpdate()
        End Try
    End Sub

    Private Sub cmdUnmatchedselectnone_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdUnmatchedselectnone.Click
        Try
            ' Clears the unmatched list's selection without removing its items.
            Me.lstvUnmatchedRecipients.BeginUpdate()
            Me.lstvUnmatchedRecipients.SelectedItems.Clear()
            Me.lstvUnmatchedRecipients.EndUpdate()

        Catch ex As Exception
            Me.lstvUnmatchedRecipients.EndUpdate()
        End Try

    End Sub

    Private Sub cmdunmatchedSelectall_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdunmatchedSelectall.Click
        ' An empty unmatched list exits before BeginUpdate.
        If lstvUnmatchedRecipients.Items.Count = 0 Then Exit Sub
        Try
            Me.lstvUnmatchedRecipients.BeginUpdate()

            Dim tempListItems As New ArrayList

            Dim LVIE As Infragistics.Win.UltraWinListView.UltraListViewItemsCollection.UltraListViewItemEnumerator = Me.lstvUnmatchedRecipients.Items.GetEnumerator
            While LVIE.MoveNext
                tempListItems.Add(LVIE.Current)
            End While

            ' Every item in the unmatched list is added to the selection at once.
            Me.lstvUnmatchedRecipients.SelectedItems.AddRange(CType(tempListItems.ToArray(GetType(Infragistics.Win.UltraWinListView.UltraListViewItem)), Infragistics.Win.UltraWinListView.UltraListViewItem()))

            Me.lstvUnmatchedRecipients.EndUpdate()


        Catch ex As Exception
            Me.lstvUnmatchedRecipients.EndUpdate()
        End Try

    End Sub

    Private Sub cmdmailstoreselectnone_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdmailstoreselectnone.Click
        Try
            ' Only a select none handler is present for the mail store list; its selection is
            ' cleared the same way as in the other lists.
            Me.lstvMailStoreAssigments.BeginUpdate()
            Me.lstvMailStoreAssigments.SelectedItems.Clear()
            Me.lstvMailStoreAssigments.EndUpdate()

        Catch ex As Exception
            Me.lstvMailStoreAssigments.EndUpdate()
        End Try

    End Sub

#End Region


End Class
