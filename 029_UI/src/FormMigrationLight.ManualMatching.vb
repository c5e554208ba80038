' Implements the manual matching step of the migration form: selected matched recipients are
' unmatched, an unmatched source recipient is linked to a target picked from an Office 365 mailbox
' picker or an on-premises directory browser, and several buttons are switched on or off from list
' selections. Each matching action changes the MigrationSelection held in a list item's Tag and
' then calls PopulateMatchUnmatchedGrid to rebuild the matched and unmatched lists. Button states
' and tab captions are then recomputed from the rebuilt item counts. In these handlers, Next is
' enabled only when the unmatched list is empty. The handlers share the migrationPack mode flags
' and selections, the _office365UsersCollected flag and the autoScanDone flag.
Imports ADROBProxy.Business
Imports ADROBProxy.Business.Classes.Entities
Imports System.Collections.Generic
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports System.IO.Path
Imports System.Security
Imports System.DirectoryServices
Imports System.DirectoryServices.AccountManagement

Imports SolutionSettingsManager
Imports System.Xml.XPath
Imports Ellerix.MSOL
Imports Ellerix.TORRADORCommon.DomainObjects.MigrationType
Imports Ellerix.AutoDiscoverHelper
Imports Ellerix.TORRADORCommon
Imports Ellerix.EWSProc
Imports Ellerix.TORRADORCommon.XmlParserHelper
Imports Ellerix.TORRADORCommon.EllerixADHelperClass
Imports Ellerix.ResolveNameHelper
Imports LDAP
Imports System.Linq
Imports PowershellScriptExcecutor
Imports PowerShellModioti.helpers
Imports System.Data.SqlClient
Imports Ellerix.AdWizard
Imports PowerShellModioti

Partial Public Class FormMigrationLight
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reverses a match for every item selected in the matched list by resetting target placement
    ''' fields and marking the selection Unassigned. The lists are then rebuilt, so the items move
    ''' back to the unmatched list.
    ''' </summary>
    Private Sub DoUnmatchSelected()
        Try
            Dim selItems As Infragistics.Win.UltraWinListView.UltraListViewSelectedItemsCollection = lstvMatchedRecipientsLV.SelectedItems
            Dim li As Infragistics.Win.UltraWinListView.UltraListViewItem
            For i As Integer = 0 To selItems.Count - 1
                li = selItems(i)
                ' Tag is typed as Object, so these member accesses are resolved late-bound at run
                ' time against the MigrationSelection it holds. Only the cast on the merge state
                ' below is checked at compile time.
                li.Tag.matched = False
                li.Tag.TargetRecipient.TargetStorageGroup = String.Empty
                li.Tag.TargetRecipient.TargetServerName = String.Empty
                li.Tag.TargetRecipient.TargetMailStore = String.Empty
                li.Tag.TargetRecipient.TargetMailStoreDN = String.Empty
                li.Tag.TargetRecipient.TargetDN = String.Empty
                ' Unassigned is the counterpart of the Reprovisioned state that an Office 365
                ' manual match sets.
                CType(li.Tag, Ellerix.TORRADORCommon.DomainObjects.MigrationSelection).MailboxMergeState = Ellerix.TORRADORCommon.EnumAndConstant.MailboxState.Unassigned
            Next
            ' The wait cursor covers the rebuild. It is reset both in the Catch block and after
            ' the Try block, so it never stays on after an error.
            Cursor = Cursors.WaitCursor
            ' The lists must be rebuilt before the counts below are read, because every enable
            ' decision and caption depends on the new item counts.
            PopulateMatchUnmatchedGrid(True)

            ' Gestion du bouton next et y du bouton créer des comptes
            If lstvUnmatchedRecipients.Items.Count = 0 Then
                btnNext.Enabled = True
            Else
                btnNext.Enabled = False
            End If

            ' With nothing left unmatched, every tool that acts on unmatched items is switched
            ' off. For example, unmatching 2 of 5 matched items with 0 unmatched leaves 2
            ' unmatched, so these buttons turn on and Next turns off.
            If lstvUnmatchedRecipients.Items.Count = 0 Then
                btnAutoMatch.Enabled = False
                butExportUnmatched.Enabled = False
                btnFindMatch.Enabled = False
                butBrowseForMatch.Enabled = False
            Else
                btnAutoMatch.Enabled = True
                butExportUnmatched.Enabled = True
                btnFindMatch.Enabled = True
                butBrowseForMatch.Enabled = True
            End If

            If lstvMatchedRecipientsLV.Items.Count = 0 Then
                butReportMatched.Enabled = False
            Else
                butReportMatched.Enabled = True
            End If
            ' Fin Gestion du bouton next et y du bouton créer des comptes

            If tabMatchedRecipients.SelectedTab.Index = 0 Then
                btnAutoMatch.Enabled = False
            Else
                btnAutoMatch.Enabled = True
            End If
            ' Both captions are format strings that take the current item count of their list.
            tabMatchedRecipients.Tabs(0).Text = String.Format(Ellerix.TORRADORCommon.EnumAndConstant.MatchedRecipients, lstvMatchedRecipientsLV.Items.Count)
            tabMatchedRecipients.Tabs(1).Text = String.Format(Ellerix.TORRADORCommon.EnumAndConstant.UnmatchedRecipients, lstvUnmatchedRecipients.Items.Count)
            ' Clearing the selected-items collection leaves nothing selected in the matched list
            ' after the rebuild.
            selItems.Clear()
        Catch myError As Exception
            Cursor = Cursors.Default
            MessageBox.Show(myError.Message, "Unmatched Selected Users Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Cursor = Cursors.Default
    End Sub

    Private Sub cboGroupRecipSelectionsBy_SelectionChanged(sender As Object, e As EventArgs) Handles cboGroupRecipSelectionsBy.SelectionChanged
        Try
            ' Grouping is skipped when the source list is empty. Focus still returns to the list
            ' either way.
            If lstvSourceSelectionsLV.Items.Count > 0 Then
                GroupSourceRecipientScreen()
            End If

            lstvSourceSelectionsLV.Focus()
        Catch myError As Exception
            MessageBox.Show(myError.Message, "Source Recipients Grouping Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' One handler serves both buttons, and sender tells them apart. In the Office 365 branch only
    ''' butBrowseForMatch opens a picker. In the directory branch a btnFindMatch click leaves
    ''' strTargetDN empty, so the method exits at the emptiness check.
    ''' </summary>
    Private Sub butBrowseForMatch_Click(sender As Object, e As EventArgs) Handles butBrowseForMatch.Click, btnFindMatch.Click
        ' Dry-run mode and intra-org migrations are refused before any picker opens. The message
        ' points the user to account creation instead.
        If migrationPack.IsDryRunMode Then
            MsgBox("You cannot use this feature in Dry Run Mode. You must use the create accounts button.",
                   MsgBoxStyle.Information)
            Exit Sub
        End If
        If migrationPack.MigrationType.IntraOrgMigration Then
            MsgBox("You cannot use this feature in intra-org (Mixed Mode) migrations. You must use the create accounts button.",
                   MsgBoxStyle.Information)
            Exit Sub
        End If
        If migrationPack.IsOffice365BasedTarget Then

            ' Office 365 matching depends on the collected target user data, so it is blocked
            ' until that collection has finished.
            If _office365UsersCollected = False Then
                MsgBox("You must wait for the Office 365 Data Collection to complete before you can use this feature.",
                       MsgBoxStyle.Exclamation, "Data Collection not Completed")
                Exit Sub
            End If

            If sender Is butBrowseForMatch Then
                ' With no unmatched item selected there is nothing to match, so the browse button
                ' is disabled and the method ends without opening the picker.
                If lstvUnmatchedRecipients.SelectedItems.Count = 0 Then
                    butBrowseForMatch.Enabled = False
                Else
                    Try
                        'Show the search dialog
                        Using o365Searchform As New FrmBrowseForMatch_o365
                            ' The picker searches through the target-side Office 365 helper and
                            ' only in Exchange mailbox browse mode.
                            o365Searchform.Office365Helper = _Office365Helper_Target
                            o365Searchform.OperatingMode = FrmBrowseForMatch_o365.Mode.BrowseForExchangeMailbox
                            If o365Searchform.ShowDialog(Me) = DialogResult.OK Then
                                If o365Searchform.SelectedItems IsNot Nothing Then
                                    If migrationPack.MigrationSelections IsNot Nothing Then
                                        For Each ms As Ellerix.TORRADORCommon.DomainObjects.MigrationSelection In _
                                            migrationPack.MigrationSelections

                                            ' Lower-casing both sides makes the duplicate check
                                            ' case-insensitive. It runs only against matched
                                            ' selections in the package that have a UPN set.
                                            If ms.Matched AndAlso ms.TargetRecipient.TargetUpn IsNot Nothing AndAlso _
                                               ms.TargetRecipient.TargetUpn.ToLower = _
                                               o365Searchform.SelectedItem.UserPrincipalName.ToLower Then
                                                MessageBox.Show(
                                                    String.Format(Ellerix.TORRADORCommon.EnumAndConstant.AlreadyMatchedUserError,
                                                                  ms.SourceRecipient.DisplayName),
                                                    "User already matched", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                ' This Exit Sub, like the two further down, still
                                                ' runs the Finally block, so the grid is rebuilt and
                                                ' the buttons and tab captions are recomputed even
                                                ' when no match was made.
                                                Exit Sub
                                            End If

                                        Next
                                    End If
                                    'o = o365 mailbox
                                    Dim o = _
                                        o365Searchform.SelectedItems.ElementAtOrDefault(0).Value.Mailbox
                                    If o IsNot Nothing Then
                                        Dim ms As Ellerix.TORRADORCommon.DomainObjects.MigrationSelection
                                        ' Only the first selected unmatched item receives the
                                        ' match, even if several items are selected.
                                        ms = CType(lstvUnmatchedRecipients.SelectedItems(0).Tag,
                                                   Ellerix.TORRADORCommon.DomainObjects.MigrationSelection)
                                        ms.Matched = True
                                        ' Identity fields come from the picked user
                                        ' (SelectedItem). Mailbox placement fields come from its
                                        ' mailbox object o further down.
                                        ms.TargetRecipient.TargetDisplayName = o365Searchform.SelectedItem.DisplayName

                                        ms.TargetRecipient.TargetUpn = o365Searchform.SelectedItem.UserPrincipalName

                                        ms.TargetRecipient.TargetUserNativeADGuid = o365Searchform.SelectedItem.ID

                                        ms.TargetRecipient.IsOffice365Based = True

                                        ' Removing an existing key before Add lets a repeated
                                        ' match on the same selection replace the stored user data
                                        ' instead of hitting a key that is already present.
                                        If ms.TargetRecipient.AdditionalProperties.ContainsKey("MsolUserData") Then
                                            ms.TargetRecipient.AdditionalProperties.Remove("MsolUserData")
                                        End If
                                        ms.TargetRecipient.AdditionalProperties.Add("MsolUserData",
                                                                                    o365Searchform.SelectedItem)

                                        ms.TargetRecipient.TargetProxyAddresses = _
                                            o365Searchform.SelectedItem.ProxyAddresses.ToArray

                                        ' Whether the target counts as mail-enabled is taken from
                                        ' the picked user's license flag.
                                        ms.TargetRecipient.TargetMailEnabled = o365Searchform.SelectedItem.IsLicensed
                                        'Add the msexchangemailbox
                                        If ms.TargetRecipient.AdditionalProperties.ContainsKey("MsOLMailbox") Then
                                            ms.TargetRecipient.AdditionalProperties.Remove("MsOLMailbox")
                                        End If

                                        ' The target container, server and legacy DN values are
                                        ' copied from the Office 365 mailbox so later steps can
                                        ' address it.
                                        ms.TargetRecipient.TargetContainer = o.OrganizationalUnit
                                        ms.TargetRecipient.TargetExchangeServerDN = o.ServerLegacyDN
                                        ms.TargetRecipient.TargetLegacyExchangeDN = o.LegacyExchangeDN
                                        ms.TargetRecipient.TargetMailboxAlias = o.MailAlias
                                        ms.TargetRecipient.TargetServerName = o.ServerName

                                        ms.TargetRecipient.TargetSamAccount = o.SamAccountName

                                        ms.TargetRecipient.MailboxGuid = o.ExchangeGuid.ToString
                                        ms.TargetRecipient.TargetMailStore = o.Database
                                        ' Office 365 targets have no storage groups, so a fixed
                                        ' label is stored. The mail store DN reuses the server
                                        ' legacy DN.
                                        ms.TargetRecipient.TargetStorageGroup = "All Databases"
                                        ms.TargetRecipient.TargetMailStoreDN = o.ServerLegacyDN
                                        ' This is safe to Add because any earlier MsOLMailbox
                                        ' entry was removed above.
                                        ms.TargetRecipient.AdditionalProperties.Add("MsOLMailbox", o)

                                        ' A manual Office 365 match always lands in the
                                        ' Reprovisioned state, whatever state the selection had
                                        ' before.
                                        ms.MailboxMergeState = Ellerix.TORRADORCommon.EnumAndConstant.MailboxState.Reprovisioned
                                        ' The selection has no on-premises DN, so a fixed marker
                                        ' text fills TargetDN. DoUnmatchSelected resets it to
                                        ' empty.
                                        ms.TargetRecipient.TargetDN = "Office 365 Based Object"
                                        ' Jumping to the label skips the Exit Sub below. The label
                                        ' sits just before Catch, so control leaves the Try
                                        ' normally and the Finally refresh runs.
                                        GoTo done_o365
                                    Else

                                        ' A picked user without a mailbox object cannot be
                                        ' matched. The user is told so and nothing on the
                                        ' selection is changed.
                                        MessageBox.Show(String.Format( _
                                                                       Ellerix.TORRADORCommon.EnumAndConstant.UnmatchedFromOpenPickerError),
                                                        "Selected user not exchange licensed", MessageBoxButtons.OK,
                                                        MessageBoxIcon.Information)
                                        Exit Sub
                                    End If

                                End If
                            End If
                        End Using
                        ' This is reached when the dialog is cancelled or returns no selection.
                        ' Finally still rebuilds the lists and buttons.
                        Exit Sub
done_o365:
                    Catch ex As Exception
                        ' ex.ToString shows the exception type and stack trace as well as the
                        ' message.
                        MsgBox("Error browsing for match. The Error was: " & ex.ToString,
                               MsgBoxStyle.Critical, "Error")
                    Finally
                        'Matching is complete
                        PopulateMatchUnmatchedGrid(False)


                        'Dont allow moving on unless all records are matched
                        If lstvUnmatchedRecipients.Items.Count = 0 Then
                            btnNext.Enabled = True
                            btnAutoMatch.Enabled = False
                            butExportUnmatched.Enabled = False
                            butRemoveSelectedFromMigration.Enabled = False
                            btnFindMatch.Enabled = False
                            butBrowseForMatch.Enabled = False
                        Else
                            btnNext.Enabled = False
                            btnAutoMatch.Enabled = True
                            butExportUnmatched.Enabled = True
                            butRemoveSelectedFromMigration.Enabled = True
                            btnFindMatch.Enabled = True
                            butBrowseForMatch.Enabled = True
                        End If
                        If lstvMatchedRecipientsLV.Items.Count = 0 Then
                            butReportMatched.Enabled = False
                        Else
                            butReportMatched.Enabled = True
                        End If

                        tabMatchedRecipients.Tabs(0).Text = _
                            String.Format(Ellerix.TORRADORCommon.EnumAndConstant.MatchedRecipients,
                                          lstvMatchedRecipientsLV.Items.Count)
                        tabMatchedRecipients.Tabs(1).Text = _
                            String.Format(Ellerix.TORRADORCommon.EnumAndConstant.UnmatchedRecipients,
                                          lstvUnmatchedRecipients.Items.Count)
                    End Try
                End If
            End If
        Else

            Call DoShowHideCustomMatchLabel()

            Try
                Dim strTargetDN As String = String.Empty
                If sender Is butBrowseForMatch Then
                    ' On-premises targets come from the directory browser. Only the
                    ' distinguishedName of the first selected row is used.
                    If targetBrowser.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                        Dim dt As DataTable = targetBrowser._PublicItems.SelectedRows("distinguishedName")
                        strTargetDN = CType(dt.Rows(0)("distinguishedName"), String)
                    End If
                End If
                ' Is compares references, so this is true while strTargetDN still holds the
                ' String.Empty instance it was given at the start, meaning no DN was read. Or
                ' evaluates both sides.
                If strTargetDN Is String.Empty Or lstvUnmatchedRecipients.SelectedItems.Count = 0 Then
                    Exit Sub
                Else

                    If migrationPack.MigrationSelections IsNot Nothing Then
                        For Each ms As Ellerix.TORRADORCommon.DomainObjects.MigrationSelection In _
                            migrationPack.MigrationSelections

                            ' The on-premises duplicate check compares TargetDN on every selection
                            ' in the package, matched or not. The Office 365 check compares UPNs
                            ' only on matched selections.
                            If ms.TargetRecipient.TargetDN = strTargetDN Then
                                MessageBox.Show(
                                    String.Format(Ellerix.TORRADORCommon.EnumAndConstant.AlreadyMatchedUserError,
                                                  ms.SourceRecipient.DisplayName),
                                    "User already matched", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Exit Sub
                            End If

                        Next
                    End If
                End If
                ' The chosen DN is resolved to a directory entry in the target environment. If
                ' that yields Nothing, no match is made, but the lists and buttons are still
                ' refreshed below.
                Dim o As DirectoryEntry = _
                    MigWizard.SearchObjectFromDirectory( _
                        strTargetDN, migrationPack.TargetEnvironment)

                Dim selItems As Infragistics.Win.UltraWinListView.UltraListViewSelectedItemsCollection = _
                    lstvUnmatchedRecipients.SelectedItems
                If o IsNot Nothing Then

                    ' Using disposes the entry when the block ends, including on the early exit
                    ' below.
                    Using lDENtry As DirectoryEntry = o

                        Dim li As Infragistics.Win.UltraWinListView.UltraListViewItem = selItems(0)

                        ' If the first selected item is no longer selected, the entry is closed
                        ' and released, and the method exits without refreshing the lists. Close
                        ' and dispose errors are ignored here.
                        If li.IsSelected = False Then

                            Try
                                lDENtry.Close()
                                lDENtry.Dispose()
                            Catch ex As Exception
                            End Try

                            Exit Sub

                        End If

                        Dim ms As Ellerix.TORRADORCommon.DomainObjects.MigrationSelection
                        ms = CType(li.Tag, Ellerix.TORRADORCommon.DomainObjects.MigrationSelection)

                        ' The two MatchUser calls differ only in the fifth argument: True when the
                        ' source is Exchange 2000, False for any other version.
                        If migrationPack.MigrationType.SourceExchangeVersion = Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.Exchange2000 Then

                            EllerixADHelper.MatchUser(migrationPack.IsOffice365BasedTarget, migrationPack.SourceEnvironment,
                                      migrationPack.TargetEnvironment,
                                      ms,
                                      True, lDENtry, "", Nothing, False)
                        Else

                            EllerixADHelper.MatchUser(migrationPack.IsOffice365BasedTarget, migrationPack.SourceEnvironment,
                                      migrationPack.TargetEnvironment,
                                      ms,
                                      False, lDENtry, "", Nothing, False)

                        End If

                    End Using

                End If

                ' Rebuilding the lists moves the newly matched selection out of the unmatched
                ' list, so the counts below reflect the match.
                PopulateMatchUnmatchedGrid(False)

                'Disable all buttons except next if there are no unmatched records at this point
                If lstvUnmatchedRecipients.Items.Count = 0 Then
                    btnNext.Enabled = True
                    btnAutoMatch.Enabled = False
                    butExportUnmatched.Enabled = False
                    butRemoveSelectedFromMigration.Enabled = False
                    btnFindMatch.Enabled = False
                    butBrowseForMatch.Enabled = False
                Else
                    btnNext.Enabled = False
                    btnAutoMatch.Enabled = True
                    butExportUnmatched.Enabled = True
                    butRemoveSelectedFromMigration.Enabled = True
                    btnFindMatch.Enabled = True
                    butBrowseForMatch.Enabled = True
                End If

                If lstvMatchedRecipientsLV.Items.Count = 0 Then
                    butReportMatched.Enabled = False
                Else
                    butReportMatched.Enabled = True
                End If
                tabMatchedRecipients.Tabs(0).Text = _
                    String.Format(Ellerix.TORRADORCommon.EnumAndConstant.MatchedRecipients, lstvMatchedRecipientsLV.Items.Count)
                tabMatchedRecipients.Tabs(1).Text = _
                    String.Format(Ellerix.TORRADORCommon.EnumAndConstant.UnmatchedRecipients,
                                  lstvUnmatchedRecipients.Items.Count)


                ' Clearing the selection prevents a second click from reusing the previous
                ' unmatched item.
                If selItems IsNot Nothing Then selItems.Clear()

            Catch myError As Exception

                MessageBox.Show(myError.Message, "Manually Match Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

            End Try

        End If
    End Sub

    ''' <summary>
    ''' Routes the create-accounts action. Dry-run and intra-org migrations skip the pre-scan prompt
    ''' by marking the auto-scan as done. That flag is a form field and stays set for later clicks.
    ''' </summary>
    Private Sub butCreateADAccountForSelected_Click(sender As Object, e As EventArgs)

        If migrationPack.IsDryRunMode OrElse migrationPack.MigrationType.IntraOrgMigration Then
            autoScanDone = True
        End If

        Call DoShowHideCustomMatchLabel()

        ' Until an auto-scan has run, the user is asked first. Yes starts the scan and No does
        ' nothing. Accounts are created directly only after the scan flag is set.
        If autoScanDone = False Then
            If _
                MessageBox.Show(
                    Ellerix.TORRADORCommon.EnumAndConstant.CreateUsersPreMessage, "Create users",
                    MessageBoxButtons.YesNo) = DialogResult.Yes Then
                StartAutoScan("")
                Exit Sub
            End If
        Else
            CreateAccounts()
        End If

    End Sub

    ''' <summary>
    ''' Remove and Mark as VIP act on the selection, so both are enabled only while at least one
    ''' source item is selected.
    ''' </summary>
    Private Sub lstvSourceSelectionsLV_SelectionChanged(sender As Object,
                                                        e As Infragistics.Win.UltraWinListView.ItemSelectionChangedEventArgs) _
        Handles lstvSourceSelectionsLV.ItemSelectionChanged
        If lstvSourceSelectionsLV.SelectedItems.Count > 0 Then
            butRemoveSelected.Enabled = True
            BtnMarkASVIP.Enabled = True
        Else
            butRemoveSelected.Enabled = False
            BtnMarkASVIP.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Counts the selected mail store rows by their State sub-item to decide which actions the
    ''' selection allows.
    ''' </summary>
    Private Sub lstvMailStoreAssigments_SelectionChanged(sender As Object,
                                                         e As Infragistics.Win.UltraWinListView.ItemSelectionChangedEventArgs) _
        Handles lstvMailStoreAssigments.ItemSelectionChanged
        If lstvMailStoreAssigments.SelectedItems.Count >= 1 Then
            butSetTargetStoreforSelected.Enabled = True
        Else
            butSetTargetStoreforSelected.Enabled = False
        End If

        Dim itemsColl As Infragistics.Win.UltraWinListView.UltraListViewSelectedItemsCollection
        itemsColl = lstvMailStoreAssigments.SelectedItems
        Dim li As Infragistics.Win.UltraWinListView.UltraListViewItem
        Dim MergeCount As Integer = 0
        Dim ReprovisionedCount As Integer = 0
        Dim AssignedCount As Integer = 0
        Dim UnassignedCount As Integer = 0

        ' States other than the four named ones are counted nowhere. A selection made only of such
        ' rows leaves all counts at zero and falls to the final Else.
        For i As Integer = 0 To lstvMailStoreAssigments.SelectedItems.Count - 1

            li = itemsColl(i)
            ' Value is an Object, so each comparison with a string is resolved late-bound.
            If li.SubItems("State").Value = "Merge" Then

                MergeCount += 1
            ElseIf li.SubItems("State").Value = "Reprovision" Then
                ReprovisionedCount += 1
            ElseIf li.SubItems("State").Value = "Assigned" Then
                AssignedCount += 1
            ElseIf li.SubItems("State").Value = "Unassigned" Then
                UnassignedCount += 1
            End If
        Next
        ' The button offers the opposite of the shared state. Two Merge rows give MergeCount 2 and
        ' other counts 0, so the text becomes Reprovision Mailbox, and all-Reprovision rows give
        ' Merge Mailbox. Any mix with other states disables the button.
        If MergeCount > 0 And ReprovisionedCount = 0 And AssignedCount = 0 And UnassignedCount = 0 Then
            butReprovisionMailbox.Text = "Reprovision Mailbox"
            butReprovisionMailbox.Enabled = True
            butSetTargetStoreforSelected.Enabled = False
        ElseIf MergeCount = 0 And ReprovisionedCount > 0 And AssignedCount = 0 And UnassignedCount = 0 Then
            butReprovisionMailbox.Text = "Merge Mailbox"
            butReprovisionMailbox.Enabled = True
            butSetTargetStoreforSelected.Enabled = False
        ElseIf MergeCount = 0 And ReprovisionedCount = 0 And (AssignedCount > 0 Or UnassignedCount > 0) Then
            butReprovisionMailbox.Enabled = False
            butSetTargetStoreforSelected.Enabled = True
        Else
            butSetTargetStoreforSelected.Enabled = False
            butReprovisionMailbox.Enabled = False
        End If

        ' For Office 365 targets, the license button needs at least one Assigned row and no Merge
        ' rows. For other targets the button is left as it was.
        If migrationPack.IsOffice365BasedTarget Then
            If AssignedCount <> 0 AndAlso MergeCount = 0 Then
                ButSelectO365License.Enabled = True
            Else
                ButSelectO365License.Enabled = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Regroups the mail store list whenever the grouping choice changes.
    ''' ArgumentOutOfRangeException is caught before the general case, so it is shown under its own
    ''' title.
    ''' </summary>
    Private Sub cboGroupByMailStore_SelectionChanged(sender As Object, e As EventArgs) _
        Handles cboGroupByMailStore.SelectionChanged
        Try
            GroupMailStorreAssignmentScreen(False)
            lstvMailStoreAssigments.Focus()
        Catch AOREx As ArgumentOutOfRangeException

            MessageBox.Show(AOREx.Message, "Grouping Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Catch myError As Exception
            MessageBox.Show(myError.Message, "Mail Store Assigned Users Grouping Error", MessageBoxButtons.OK,
                            MessageBoxIcon.Error)
        End Try
    End Sub
End Class
