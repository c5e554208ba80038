' Handles the migration wizard's Back button, the source Exchange version choice and the
' select-all and select-none buttons of the recipient and store-assignment list views. Back pops
' the previous page from wizardStack and switches to it, with AllowTabChange set True only around
' each programmatic tab switch. It then rebuilds the lists tied to the page being left from
' migrationPack.MigrationSelections and sets Next and the report buttons from the item counts.
' Going back from pageSourceSelections to pageTargetEnvironment can instead restart the whole
' program. Choosing Office 365 as the source first checks for PowerShell modules, the PowerShell
' engine and the WinRM service before the target version can be picked.
Imports System.ServiceProcess
Imports System.DirectoryServices
Imports UI.Ad.Browser
Imports System.Net.Mail
Imports Infragistics.Win.UltraWinListView
Imports System.Configuration
Imports Ellerix.TORRADORCommon
Imports Microsoft.Win32
Imports Infragistics.Win.UltraWinGrid
Imports Ellerix.TORRADORCommon.DomainObjects
Imports System.Data.SqlTypes
Imports System.Security.Cryptography.X509Certificates
Imports ComponentFactory.Krypton.Toolkit

Partial Public Class FormMigrationLight
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Tab is captured before any navigation, so every later "If Tab Is" test below refers to the
    ''' page being left, not the page shown after the pop. Any exception in the handler is caught by
    ''' the outer Catch and ends it with no message.
    ''' </summary>
    Private Sub butBack_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butBack.Click
        Try
            Dim Tab As Infragistics.Win.UltraWinTabControl.UltraTabPageControl = UltraTab_Wizard.SelectedTab.TabPage

            ' Pages whose Tag converts to 0 or less cannot go back; the user only hears a beep.
            If CType(Tab.Tag, Integer) > 0 Then

                ' Peek reads the page below the current one without removing it. All three
                ' conditions must hold for the reset path, so leaving pageSourceSelections without
                ' warnResetSettings pops normally.
                If wizardStack.Peek Is pageTargetEnvironment And Tab Is pageSourceSelections And warnResetSettings = True Then
                    If MessageBox.Show(My.Resources.WIZARD_BACK_WARNING, "Warning", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.OK Then

                        If migrationPack.MigrationType.TargetExchangeVersion = MigrationType.ExchangeVersion.Office365 Then
                            ' This check only runs after the user has accepted the reset warning.
                            ' A running Office 365 collection then blocks the restart, and the
                            ' form stays on the current page.
                            If BgwOffice365UserCollection.IsBusy Then
                                MsgBox("An Office 365 data collection is currently active. You must wait until this completes in order to move back.", MsgBoxStyle.Exclamation, "Still Busy")
                                Exit Sub
                            End If
                        End If

                        ' The form is hidden before the new process starts so two wizards are not
                        ' shown at once. _PromptFormClose is cleared before the Close in the
                        ' Finally block below.
                        Me.Hide()
                        _PromptFormClose = False
                        Try
                            Try
                                ' CodeBase is a URI, so it is turned into a local file path before
                                ' the running executable is started again with the "LightEnabled"
                                ' argument. If the start fails, the user is told to restart by
                                ' hand, and the form still closes.
                                Process.Start(New Uri(System.Reflection.Assembly.GetExecutingAssembly().CodeBase).LocalPath, "LightEnabled")
                            Catch ex As Exception
                                MsgBox("Could not automatically restart the Migration Wizard.. Please restart manually.", MsgBoxStyle.Exclamation, "Cant restart")
                            End Try
                        Finally
                            Me.Close()
                        End Try

                        ' This still runs after Close and moves the wizard back to its first tab.
                        AllowTabChange = True
                        UltraTab_Wizard.SelectedTab = UltraTab_Wizard.Tabs(0)
                        AllowTabChange = False
                    Else
                        Exit Sub
                    End If
                Else


                    If Tab Is pageSourceEnvironment Then

                        ' Only leaving the source environment page hides lblMode; otherwise the
                        ' pop is the same as in the branch below.
                        lblMode.Visible = False

                        AllowTabChange = True
                        UltraTab_Wizard.SelectedTab = wizardStack.Pop().Tab
                        AllowTabChange = False

                    Else
                        If Tab Is pageMigrationOptions Then
                            ' Performance settings are saved before the pop, while the migration
                            ' options page is still the selected tab.
                            Me.SavePerfSettings()
                        End If


                        AllowTabChange = True
                        UltraTab_Wizard.SelectedTab = wizardStack.Pop().Tab
                        AllowTabChange = False
                    End If
                End If

                ' Leaving the review page resets the review-and-migrate tabs. The connection test
                ' results tab, the start button and the failure labels are hidden and both result
                ' lists are emptied, so the next visit to this page starts fresh.
                If Tab Is pageReview Then
                    tabsReviewAndMigrate.SelectedTab = pageReview.Tab
                    pageConnectTestResults.Tab.Visible = False
                    Me.btnStartMigration.Hide()
                    Me.lblFailedDatabases.Hide()
                    Me.lblFailedServers.Hide()
                    Me.lblFailedServersWarning.Hide()
                    Me.lvServerConnectionTestResults.Items.Clear()
                    Me.lvDatabaseConnectionTestResults.Items.Clear()
                    ' The Office 365 status label is only shown again for Office 365 based
                    ' targets; it is never hidden here.
                    If migrationPack.IsOffice365BasedTarget Then Me.lblO365Status.Visible = True
                End If

                ' Leaving the store assignments page reloads the matched recipients list from the
                ' current selections, replacing whatever it held.
                If Tab Is pageStoreAssignments Then
                    lstvMatchedRecipientsLV.Items.Clear()
                    Dim Items() As UltraListViewItem = migrationPack.MigrationSelections.GetListViewItems_MatchedView()

                    lstvMatchedRecipientsLV.Items.AddRange(Items)

                    'show or hide empty screen
                    If lstvMatchedRecipientsLV.Items.Count = 0 Then
                        ' Tabs(1) is the empty screen; with no matched items the matched report
                        ' cannot be run.
                        tabMatchedRecipients.SelectedTab = tabMatchedRecipients.Tabs(1)
                        butReportMatched.Enabled = False
                    Else
                        tabMatchedRecipients.SelectedTab = tabMatchedRecipients.Tabs(0)
                        butReportMatched.Enabled = True
                    End If

                End If
                ' Leaving the target matching page reloads the source selections list and
                ' refreshes its size label and type grouping. BeginUpdate and EndUpdate bracket
                ' the whole rebuild.
                If Tab Is pageTargetMatching Then
                    Dim ItemCount As Integer
                    Try
                        lstvSourceSelectionsLV.BeginUpdate()
                        lstvSourceSelectionsLV.Items.Clear()
                        Dim Items() As UltraListViewItem = migrationPack.MigrationSelections.GetListViewItems_SourceSelections()
                        lstvSourceSelectionsLV.Items.AddRange(Items)

                        'add selected size
                        UpdateSelectedMBLabel(Items)

                        ''code to generate counts by type
                        GroupSourceRecipientScreen()
                        lstvSourceSelectionsLV.EndUpdate()
                    Catch ex As Exception
                        ' EndUpdate is repeated in the Catch so a failure during the reload does
                        ' not leave the list view suspended. The count below is still taken from
                        ' whatever items made it in.
                        lstvSourceSelectionsLV.EndUpdate()
                    End Try

                    'to activate/disable next button according to target mailbox count
                    ItemCount = lstvSourceSelectionsLV.Items.Count
                    ' EnumAndConstant.RecipientSelectedForMigration is used as a format string
                    ' whose placeholder takes the item count.
                    lblRecipisSelectedforMig.Text = String.Format(EnumAndConstant.RecipientSelectedForMigration, ItemCount)

                    ''disable next page if no recipients selected
                    If ItemCount = 0 Then
                        btnNext.Enabled = False
                        butReportSourceObjects.Enabled = False
                        ' Leaving with zero recipients disables Next and the source report. The
                        ' method returns before Next is enabled again below.
                        Exit Sub
                    End If

                End If
                ' Every path that reaches this line re-enables Next, including the restart path
                ' and pages with no list refresh.
                btnNext.Enabled = True

                'For Office 365 Pre Migration Purge
                'Setting false on Store assignment page
                If Tab Is pageStoreAssignments Then
                    ' Reached only after leaving the store assignments page with a non-empty or
                    ' unchecked list, which clears DontAllowOffice365DryRunPurge.
                    DontAllowOffice365DryRunPurge = False
                End If

            Else
                Beep()

            End If


        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Adds up the "mbsize" subitem of the given items and writes the total, in units of 1024 ×
    ''' 1024, into lblSelectedSize. It is called with the same array that was just added to the
    ''' source selections list.
    ''' </summary>
    Private Sub UpdateSelectedMBLabel(Items() As UltraListViewItem)

        ' The total starts at 0 and only items with a size of zero or more are counted, so an
        ' empty list, or one whose items all have negative sizes, shows the no-data text.
        ' For example, 5,242,880 and 3,145,728 give 8,388,608, which shows as "8".
        Dim TotalMBsize As Long = 0
        ' SelectedCount starts at 0 by default and counts only the items that added to the total.
        Dim SelectedCount As Integer
        For Each lvi As UltraListViewItem In Items
            If lvi.SubItems("mbsize").Value >= 0 Then
                TotalMBsize += lvi.SubItems("mbsize").Value
                SelectedCount += 1
            End If
        Next

        If SelectedCount > 0 Then

            ' lblSelectedSize.Tag must hold the format string, whose first placeholder takes the
            ' number. Dividing with / gives a Double, and "N0" rounds it to a whole number with
            ' group separators, e.g. 1,610,612,736 shows as 1,536.
            lblSelectedSize.Values.Text = String.Format(lblSelectedSize.Tag.ToString, (TotalMBsize / 1024 / 1024).ToString("N0"))
        Else
            lblSelectedSize.Values.Text = "No size data available"
        End If

    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it only runs where it is attached with AddHandler. Pressing Enter
    ''' in a credential field goes through btnNext's click handling as if the button had been
    ''' clicked.
    ''' </summary>
    Private Sub SourceAndTargetCredentials_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            Me.btnNext.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Any tab change in UltraTabControl4 turns both parameter-display buttons back on.
    ''' </summary>
    Private Sub UltraTabControl4_SelectedTabChanged(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTabControl.SelectedTabChangedEventArgs) Handles UltraTabControl4.SelectedTabChanged
        Me.butPostShowParameters.Enabled = True
        Me.butPreShowParameters.Enabled = True
    End Sub

    ''' <summary>
    ''' The branch is chosen by the combo's display text, so the Case strings must match the list
    ''' entries exactly. Any other text, including the empty text left when SelectedIndex is -1,
    ''' goes to Case Else and disables the target version combo.
    ''' </summary>
    Private Sub cboSourceExchangeVersion_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSourceExchangeVersion.SelectedIndexChanged
        'check if powershell installed
        'check also winrm installed
        'Check for version also

        Me.butBrowseForSourceObjects.Text = "AD Browse"

        Select Case cboSourceExchangeVersion.Text
            Case "Microsoft Exchange 2000"
                Me.cbotargetExchangeVersion.Enabled = True

                'do hide and reset the powershell credentials options as not usable
                Me.chkUseROHforSource.Checked = False
                ' For Exchange 2000 and 5.5 the RPC-over-HTTP and no-LDAP options are both
                ' unchecked and hidden, so their earlier state cannot carry over. The newer
                ' versions do not show them again here.
                Me.chkNoLDAP_Source.Hide()
                Me.chkNoLDAP_Source.Checked = False
                Me.chkUseROHforSource.Hide()
                Me.btnConfigureROHSource.Hide()

            Case "Microsoft Exchange 2010"
                Me.cbotargetExchangeVersion.Enabled = True

            Case "Microsoft Exchange 2013"
                Me.cbotargetExchangeVersion.Enabled = True

            Case "Microsoft Exchange 2016"
                Me.cbotargetExchangeVersion.Enabled = True

            Case "Microsoft Exchange 2019"
                Me.cbotargetExchangeVersion.Enabled = True

            Case "Microsoft Exchange 2003"
                Me.cbotargetExchangeVersion.Enabled = True

            Case "Microsoft Exchange 2007"
                Me.cbotargetExchangeVersion.Enabled = True

            Case "Microsoft Exchange 5.5"
                Me.cbotargetExchangeVersion.Enabled = True
                Me.butBrowseForSourceObjects.Text = "Browse"
                Me.chkUseROHforSource.Hide()
                Me.chkNoLDAP_Source.Hide()
                Me.chkNoLDAP_Source.Checked = False
                Me.chkUseROHforSource.Checked = False
                Me.btnConfigureROHSource.Hide()

            Case "Microsoft Office 365"

                Dim cur As System.Windows.Forms.Cursor = System.Windows.Forms.Cursor.Current()
                Try
                    ' The wait cursor covers the module check. The Finally block restores the
                    ' earlier cursor even when the failure path exits.
                    System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

                    Try
                        Powershell.PSGraph.Powershell.CheckModule()
                    Catch ex As Exception
                        KryptonMessageBox.Show(Me.FindForm, ex.Message, "Powershell Graph Modules Check Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    End Try
                Finally
                    System.Windows.Forms.Cursor.Current() = cur
                End Try

                cur = System.Windows.Forms.Cursor.Current()
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                Dim regkey As Microsoft.Win32.RegistryKey = Nothing
                Try
                    ' The key is opened read-only. If it is missing, regkey stays Nothing and
                    ' runtimeVersion stays empty, which fails the check below.
                    regkey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\PowerShell\1\PowerShellEngine", False)
                    Dim runtimeVersion As String = String.Empty
                    If (Not regkey Is Nothing) Then
                        runtimeVersion = regkey.GetValue("RuntimeVersion", "")
                    End If

                    ' Only a RuntimeVersion beginning with "v2.0.50" passes; any other value, or
                    ' none, rejects the choice.
                    If String.IsNullOrEmpty(runtimeVersion) OrElse Not runtimeVersion.StartsWith("v2.0.50") Then
                        System.Windows.Forms.Cursor.Current() = cur
                        ' Setting SelectedIndex to -1 raises this handler again with empty text,
                        ' so the nested call disables the target version combo before the message
                        ' box appears.
                        Me.cboSourceExchangeVersion.SelectedIndex = -1
                        MsgBox("Microsoft Windows Powershell V2.0 or later is required for Exchange 2010/2013/2016/2019/Office 365 based migrations. Please verify install and try again.", MsgBoxStyle.Exclamation, "Exchange Requirements Not Met:")
                        Exit Sub
                    End If

                    Dim servicesCol As New List(Of ServiceController)
                    ' Only whether a service named winrm exists is checked, compared without
                    ' regard to case; whether it is running is not tested.
                    servicesCol.AddRange(ServiceController.GetServices())

                    Dim foundWinMgmt As Boolean = False
                    For Each winrm As ServiceController In servicesCol
                        If winrm.ServiceName.ToLower = "winrm" Then
                            foundWinMgmt = True
                            Exit For
                        End If
                    Next

                    servicesCol.Clear()

                    If Not foundWinMgmt Then
                        System.Windows.Forms.Cursor.Current() = cur
                        Me.cboSourceExchangeVersion.SelectedIndex = -1
                        MsgBox("Microsoft Windows Remote Management (WinRM) is required for Exchange 2010/2013/2016/2019/Office 365 based migrations. Please verify it's installed and try again. Also see: http://support.microsoft.com/kb/968929", MsgBoxStyle.Exclamation, "Exchange Requirements Not Met:")
                        Exit Sub
                    End If
                Catch ex As Exception
                    ' Any error while reading the registry or listing services also clears the
                    ' selection and shows the full exception text.
                    Me.cboSourceExchangeVersion.SelectedIndex = -1
                    MsgBox("Could not verify Microsoft Windows Powershell V2.0 or WinRM as installed. The error was: " & ex.ToString, MsgBoxStyle.Exclamation, "Exchange Requirements Not Met:")
                    Exit Sub
                Finally
                    System.Windows.Forms.Cursor.Current() = cur
                    ' The registry key is closed on every exit path, including the early Exit Sub
                    ' calls inside the Try.
                    If regkey IsNot Nothing Then regkey.Close()
                End Try

                ' The target version combo is only enabled once the module, PowerShell and WinRM
                ' checks have all passed.
                Me.cbotargetExchangeVersion.Enabled = True

            Case Else
                Me.cbotargetExchangeVersion.Enabled = False

        End Select
    End Sub

    Private Sub CmdRecipSelectall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRecipSelectall.Click

        ' With an empty list there is nothing to select, so BeginUpdate is never called.
        If lstvSourceSelectionsLV.Items.Count = 0 Then Exit Sub

        Try
            lstvSourceSelectionsLV.BeginUpdate()
            Dim Items As New ArrayList
            ' Every item is copied into an ArrayList through the enumerator, and the whole set is
            ' then added to the selection in one AddRange call.
            Dim itemEnumerator As UltraListViewItemsCollection.UltraListViewItemEnumerator = Me.lstvSourceSelectionsLV.Items.GetEnumerator
            Do While itemEnumerator.MoveNext
                Dim listItem As UltraListViewItem = itemEnumerator.Current

                Items.Add(listItem)
            Loop
            Me.lstvSourceSelectionsLV.SelectedItems.AddRange(Items.ToArray(GetType(UltraListViewItem)))

            lstvSourceSelectionsLV.EndUpdate()

        Catch ex As Exception
            ' EndUpdate is called on the error path too, so the list view does not stay in update
            ' mode.
            lstvSourceSelectionsLV.EndUpdate()
        End Try

    End Sub

    Private Sub cmdrecipselectnone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdrecipselectnone.Click
        Try
            lstvSourceSelectionsLV.BeginUpdate()

            ' Clearing the selection is wrapped in BeginUpdate and EndUpdate in the same way as
            ' the select-all handlers.
            lstvSourceSelectionsLV.SelectedItems.Clear()

            lstvSourceSelectionsLV.EndUpdate()

        Catch ex As Exception
            lstvSourceSelectionsLV.EndUpdate()
        End Try
    End Sub



    Private Sub cmdMatchedSelectNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMatchedSelectNone.Click
        Try
            lstvMatchedRecipientsLV.BeginUpdate()

            lstvMatchedRecipientsLV.SelectedItems.Clear()
            lstvMatchedRecipientsLV.EndUpdate()

        Catch ex As Exception
            lstvMatchedRecipientsLV.EndUpdate()
        End Try
    End Sub

    Private Sub cmdMatchedSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMatchedSelectAll.Click

        ' The matched recipients select-all works in the same way as the source selections one,
        ' but on lstvMatchedRecipientsLV.
        If lstvMatchedRecipientsLV.Items.Count = 0 Then Exit Sub

        Try
            lstvMatchedRecipientsLV.BeginUpdate()
            Dim Items As New ArrayList
            Dim itemEnumerator As UltraListViewItemsCollection.UltraListViewItemEnumerator = Me.lstvMatchedRecipientsLV.Items.GetEnumerator
            Do While itemEnumerator.MoveNext
                Dim listItem As UltraListViewItem = itemEnumerator.Current

                Items.Add(listItem)

            Loop

            lstvMatchedRecipientsLV.SelectedItems.AddRange(Items.ToArray(GetType(UltraListViewItem)))

            lstvMatchedRecipientsLV.EndUpdate()

        Catch ex As Exception
            lstvMatchedRecipientsLV.EndUpdate()
        End Try


    End Sub

    ''' <summary>
    ''' Clears only the unmatched recipients selection; the other lists keep theirs.
    ''' </summary>
    Private Sub cmdUnmatchedselectnone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUnmatchedselectnone.Click
        Try
            lstvUnmatchedRecipients.BeginUpdate()

            lstvUnmatchedRecipients.SelectedItems.Clear()
            lstvUnmatchedRecipients.EndUpdate()

        Catch ex As Exception
            lstvUnmatchedRecipients.EndUpdate()
        End Try
    End Sub

    Private Sub cmdunmatchedSelectall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdunmatchedSelectall.Click
        ' With no unmatched recipients the handler returns at once.
        If lstvUnmatchedRecipients.Items.Count = 0 Then Exit Sub

        Try
            lstvUnmatchedRecipients.BeginUpdate()
            Dim Items As New ArrayList
            Dim itemEnumerator As UltraListViewItemsCollection.UltraListViewItemEnumerator = Me.lstvUnmatchedRecipients.Items.GetEnumerator
            Do While itemEnumerator.MoveNext
                Dim listItem As UltraListViewItem = itemEnumerator.Current

                Items.Add(listItem)

            Loop

            lstvUnmatchedRecipients.SelectedItems.AddRange(Items.ToArray(GetType(UltraListViewItem)))

            lstvUnmatchedRecipients.EndUpdate()

        Catch ex As Exception
            lstvUnmatchedRecipients.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' Clears only the store-assignment selection.
    ''' </summary>
    Private Sub cmdmailstoreselectnone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdmailstoreselectnone.Click
        Try
            lstvMailStoreAssigments.BeginUpdate()

            lstvMailStoreAssigments.SelectedItems.Clear()
            lstvMailStoreAssigments.EndUpdate()

        Catch ex As Exception
            lstvMailStoreAssigments.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' Sorts the store-assignment items into four lists by their "State" subitem. If more than one
    ''' state is present, the user chooses which states to select. Items whose State is none of the
    ''' four values are never selected.
    ''' </summary>
    Private Sub cmdmailstoneselectall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdmailstoneselectall.Click
        If lstvMailStoreAssigments.Items.Count = 0 Then Exit Sub

        Try
            lstvMailStoreAssigments.BeginUpdate()
            Dim itemsToSelect As New List(Of UltraListViewItem)
            Dim toMergeMailboxList As New List(Of UltraListViewItem)
            Dim unAssignedMailboxList As New List(Of UltraListViewItem)
            Dim reprovisionedList As New List(Of UltraListViewItem)
            Dim assignedMailboxList As New List(Of UltraListViewItem)



            ' Each flag is set to 1, not incremented, so their sum below is the number of
            ' different states present, from 0 to 4.
            Dim assignedSerected As Integer
            Dim unassignedSelected As Integer
            Dim tomergeselected As Integer
            Dim reprovsionedSelected As Integer

            Dim itemEnumerator As UltraListViewItemsCollection.UltraListViewItemEnumerator = Me.lstvMailStoreAssigments.Items.GetEnumerator
            Do While itemEnumerator.MoveNext
                Dim listItem As UltraListViewItem = itemEnumerator.Current
                'Check type
                If listItem.SubItems("State").Value = "Merge" Then
                    toMergeMailboxList.Add(listItem)
                    tomergeselected = 1
                ElseIf listItem.SubItems("State").Value = "Reprovision" Then
                    reprovisionedList.Add(listItem)
                    reprovsionedSelected = 1
                ElseIf listItem.SubItems("State").Value = "Assigned" Then
                    assignedMailboxList.Add(listItem)
                    assignedSerected = 1
                ElseIf listItem.SubItems("State").Value = "Unassigned" Then
                    unAssignedMailboxList.Add(listItem)
                    unassignedSelected = 1
                End If

            Loop

            'De-Select Previously selected items in matched
            'recipients tab
            lstvMatchedRecipientsLV.SelectedItems.Clear()

            'show dialog if more than one type
            If (tomergeselected + reprovsionedSelected + assignedSerected + unassignedSelected) > 1 Then
                Dim frm As New frmSelectTypeForStoreAssignment
                frm.lblAssigned.Text = "Total: " & assignedMailboxList.Count
                frm.lblMerge.Text = "Total: " & toMergeMailboxList.Count
                frm.lblReprovisioned.Text = "Total: " & reprovisionedList.Count
                frm.lblUnassigned.Text = "Total: " & unAssignedMailboxList.Count

                ' OK selects only the checked states. Any other dialog result selects all four
                ' lists, just like the single-state case.
                If frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

                    If frm.chkAssigned.Checked = True Then
                        itemsToSelect.AddRange(assignedMailboxList.ToArray)
                    End If

                    If frm.chkMerge.Checked = True Then
                        itemsToSelect.AddRange(toMergeMailboxList.ToArray)
                    End If

                    If frm.chkReprovisioned.Checked = True Then
                        itemsToSelect.AddRange(reprovisionedList.ToArray)
                    End If

                    If frm.chkUnassigned.Checked = True Then
                        itemsToSelect.AddRange(unAssignedMailboxList.ToArray)
                    End If
                Else
                    itemsToSelect.AddRange(assignedMailboxList.ToArray)
                    itemsToSelect.AddRange(toMergeMailboxList.ToArray)
                    itemsToSelect.AddRange(reprovisionedList.ToArray)
                    itemsToSelect.AddRange(unAssignedMailboxList.ToArray)
                End If

                ' The dialog is disposed after its checkbox values have been read.
                frm.Dispose()
                frm = Nothing
            Else
                itemsToSelect.AddRange(assignedMailboxList.ToArray)
                itemsToSelect.AddRange(toMergeMailboxList.ToArray)
                itemsToSelect.AddRange(reprovisionedList.ToArray)
                itemsToSelect.AddRange(unAssignedMailboxList.ToArray)
            End If

            ' Selected items are added in the order assigned, merge, reprovisioned, unassigned,
            ' whichever lists were picked.
            Me.lstvMailStoreAssigments.SelectedItems.AddRange(itemsToSelect.ToArray)

            lstvMailStoreAssigments.EndUpdate()

        Catch ex As Exception
            lstvMailStoreAssigments.EndUpdate()
        End Try
    End Sub

End Class
