' Handles the buttons on the source-selection and matching screens of the migration form. A
' tab-delimited file can be imported into the pack's migration selections, and each selection then
' gets its source system-mailbox details. Matched recipients can be moved back to unmatched, the
' source list can be regrouped, and one unmatched recipient can be matched by hand. A manual match
' uses either an Office 365 browse dialog or the target directory browser. All of these handlers
' share migrationPack.MigrationSelections: each one changes the selections first, then rebuilds
' the list views from them and recomputes button states and tab captions from the list counts.
Imports System
Imports System.IO
Imports System.IO.Path
Imports System.Data.DataTable
Imports System.Data.DataSet
Imports System.Environment
Imports System.DirectoryServices
Imports System.Runtime
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.ComponentModel

Imports Microsoft.Win32

Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinStatusBar
Imports Infragistics.Win.UltraWinListView
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinExplorerBar
Imports Infragistics.Win.Misc
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win.UltraWinTabControl
Imports Infragistics.Win.UltraWinDataSource

Imports ADObjectBrowserDef
Imports UI.BaseForm

Imports System.Reflection.Assembly
Imports System.Collections.Generic
Imports System.ServiceProcess

Imports System.Text.RegularExpressions
Imports System.Text.RegularExpressions.Regex

Imports System.Security.Permissions

Imports SolutionSettingsManager
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.ExceptionHandling
Imports Ellerix.TORRADORCommon.EnumAndConstant
Imports Ellerix.TORRADORCommon.Common
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.CommonClasses.LDAP
Imports Ellerix.CommonClasses.LDAP.Common
Imports Ellerix.CommonClasses._CommonGeneral
Imports Ellerix.MSOL

Imports SpinForms.SpinProgress

Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports MsExchangePowerShellProxy
Imports Classes.Common

Partial Public Class FormMigration
    Inherits System.Windows.Forms.Form

#Region "Button Events for left hand select users screen"
    '************************************************************************************************
    '* Handle the ImportUsersFromCVS button click
    '************************************************************************************************
    Private Sub butImportSourceObjectsFromCVS_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butImportSourceObjectsFromCVS.Click
        ' The import dialog gets the source list view and the pack now, and the file name and
        ' selection collection later, before it is shown. The Finally below disposes it on every
        ' path, including a cancelled file dialog.
        Dim formImportObjs As New FormImportUserBar
        Dim itmx() As UltraListViewItem
        formImportObjs.ListViewSource = lstvSourceSelectionsLV
        formImportObjs.MigrationPack = migrationPack
        ' AddExtension with DefaultExt "TAB" appends ".TAB" when the user types a name without an
        ' extension, and the filter offers only *.TAB files.
        Dim dlg As New OpenFileDialog
        dlg.AddExtension = True
        dlg.DefaultExt = "TAB"
        dlg.Filter = "Tab Delimeted File (*.TAB)|*.TAB"
        Try
            ' Cancelling the file dialog skips the import, but the button states and count label
            ' at the end of this handler are still refreshed from whatever the list already holds.
            If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                formImportObjs.FileName = dlg.FileName

                ' Open the TAB file and add the recipients listed in the file
                ' for Migration
                formImportObjs.SourceRecipients = migrationPack.MigrationSelections
                ' Open Account Selection Form
                formImportObjs.ShowDialog()

                ' This inner Try keeps a failure while filling in system-mailbox details from
                ' leaving the list view stuck inside BeginUpdate. Its Catch ends the update and
                ' reports the error, so the outer handlers only see failures from the dialogs
                ' themselves.
                Try
                    ' Repopulate the listview
                    lstvSourceSelectionsLV.BeginUpdate()
                    lstvSourceSelectionsLV.Items.Clear()
                    ' Items are taken before the system-mailbox details are filled in. They are
                    ' added to the list after the loop, or by the Catch below if the rebuild fails.
                    itmx = migrationPack.MigrationSelections.GetListViewItems_SourceSelections()
                    ' Every selection gets system-mailbox values written into its
                    ' SourceRecipient.AdditionalProperties. Which source is used depends on the
                    ' source Exchange version combo.
                    For Each sourceEntry As MigrationSelection In migrationPack.MigrationSelections
                        ' Index 0 derives the values from the recipient's own home-mdb attribute.
                        ' Any other index asks Utilities for the details of the recipient's source
                        ' mail store, passing whether the source is Office 365 based.
                        If cboSourceExchangeVersion.SelectedIndex = 0 Then
                            ' The server is the directory server the source browser is bound to.
                            ' It is set even when the home-mdb value has no slash and the two DN
                            ' properties stay unset.
                            sourceEntry.SourceRecipient.AdditionalProperties.Item("SourceSysMbxServer") = sourceBrowser._PublicItems.DirectoryServer

                            ' CloneDirEntry binds to the recipient's DN from the browser's root
                            ' entry, and Using disposes the entry before the next recipient.
                            Using de As DirectoryServices.DirectoryEntry = Common.CloneDirEntry(sourceBrowser._PublicItems.RootEntry, sourceEntry.SourceRecipient.DN, String.Empty)
                                Dim strX500 As String = Common.GetStringProp(de, "home-mdb", vbCr)
                                strX500 = EllerixADHelperClass.DNtoX500(strX500)
                                ' Keeps everything before the last "/". For example,
                                ' "/o=Org/cn=SRV1/cn=DB" gives "/o=Org/cn=SRV1", so the line below
                                ' stores "/o=Org/cn=SRV1/cn=Microsoft System Attendant". A value
                                ' with no "/" leaves these two properties unset.
                                Dim slashPos As Integer = strX500.LastIndexOf("/")
                                If slashPos >= 0 Then
                                    strX500 = strX500.Substring(0, slashPos)
                                    sourceEntry.SourceRecipient.AdditionalProperties.Item("SourceSysMbxDN") = strX500 + "/cn=Microsoft System Attendant"
                                    sourceEntry.SourceRecipient.AdditionalProperties.Item("SourceSysMbxServerDN") = strX500
                                End If

                            End Using
                        Else
                            ' This branch binds to the recipient's SourceMailStoreDN rather than
                            ' to the recipient's own DN.
                            Using sourceEntry_SourceMailStoreDirEnt As DirectoryServices.DirectoryEntry = Common.CloneDirEntry(sourceBrowser._PublicItems.RootEntry, sourceEntry.SourceRecipient.SourceMailStoreDN, String.Empty)
                                Dim migwizSystemMailboxDetails As Utilities.SystemMailboxDetails = Utilities.SystemMailboxDetailsFromDatabase(sourceEntry_SourceMailStoreDirEnt, migrationPack.IsOffice365BasedSource)
                                ' A lookup error is rethrown and ends the whole loop at the inner
                                ' Catch. Recipients before the failing one keep their new values,
                                ' and those after it are left as they were.
                                If migwizSystemMailboxDetails.HadError Then
                                    Throw migwizSystemMailboxDetails.Lasterror
                                Else
                                    ' The server name is turned into an FQDN from the network
                                    ' address. The site and the two distinguished-name keys are
                                    ' only written in this branch, so index-0 imports never set
                                    ' them.
                                    sourceEntry.SourceRecipient.AdditionalProperties.Item("SourceSysMbxServer") = Common.GetFQDNFromNetworkAddress(migwizSystemMailboxDetails.SystemMailboxServer)
                                    sourceEntry.SourceRecipient.AdditionalProperties.Item("SourceSysMbxDN") = migwizSystemMailboxDetails.SystemMailboxLegDn
                                    sourceEntry.SourceRecipient.AdditionalProperties.Item("SourceSysMbxServerDN") = migwizSystemMailboxDetails.SystemMailboxServerLegDN
                                    sourceEntry.SourceRecipient.AdditionalProperties.Item("SourceSysMbxServerSite") = migwizSystemMailboxDetails.SystemMailboxServerSite
                                    sourceEntry.SourceRecipient.AdditionalProperties.Item("SourceSysMbxServerDistinguishedName") = migwizSystemMailboxDetails.SystemMailboxServerDistinguishedName
                                    sourceEntry.SourceRecipient.AdditionalProperties.Item("SourceSysMbxDatabaseDistinguishedName") = migwizSystemMailboxDetails.SystemMailboxDatabaseDistinguishedName

                                End If
                            End Using

                        End If
                    Next
                    ' Grouping runs before EndUpdate, so the list redraws once with the new items
                    ' already grouped.
                    lstvSourceSelectionsLV.Items.AddRange(itmx)
                    GroupSourceRecipientScreen()
                    lstvSourceSelectionsLV.EndUpdate()
                    ' The label update is given the imported item array, not the list view.
                    UpdateSelectedMBLabel(itmx)
                Catch updateEx As Exception
                    ' Items are re-added only when the list is still empty, meaning the failure
                    ' came before AddRange. A failure after AddRange leaves the list alone, so
                    ' nothing is added twice. If GetListViewItems_SourceSelections itself threw,
                    ' itmx is Nothing and the list stays empty.
                    If itmx IsNot Nothing AndAlso lstvSourceSelectionsLV.Items.Count = 0 Then
                        lstvSourceSelectionsLV.Items.AddRange(itmx)
                    End If
                    lstvSourceSelectionsLV.EndUpdate()
                    MessageBox.Show(updateEx.Message, "TAB File", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If
        Catch uae As UnauthorizedAccessException
            ' The specific exception types are caught first. Only the access error gets its own
            ' caption; TorradorException and any other error are shown under "TAB File".
            MessageBox.Show(uae.Message, "Access denied", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch tabEx As TorradorException
            MessageBox.Show(tabEx.Message, "TAB File", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "TAB File", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            formImportObjs.Dispose()
        End Try

        ' Next and the source report are enabled only while the list holds at least one item,
        ' whatever the outcome of the import. For example, a cancelled dialog with three items
        ' already loaded leaves both buttons enabled.
        If lstvSourceSelectionsLV.Items.Count <> 0 Then
            btnNext.Enabled = True
            butReportSourceObjects.Enabled = True
        Else
            btnNext.Enabled = False
            butReportSourceObjects.Enabled = False
        End If

        ' The label text comes from the RecipientSelectedForMigration format string, with the
        ' current item count as its argument.
        lblRecipisSelectedforMig.Text = String.Format(RecipientSelectedForMigration, lstvSourceSelectionsLV.Items.Count)
    End Sub

    '************************************************************************************************
    '* Handle the AutoScan button click
    '************************************************************************************************
    Private Sub butAutoScan_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' An empty string is passed to StartAutoScan. Any exception is shown in a message box
        ' instead of escaping the click handler.
        Try
            StartAutoScan("")
        Catch ex As Exception
            MessageBox.Show(ex.Message, "AutoScan Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    '************************************************************************************************
    '* Handle the Unmatched selected button click
    '************************************************************************************************
    Private Sub btnUnmatchSelected_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUnmatchSelected.Click
        ' Dry-run and intra-org migrations refuse manual unmatching and return before any
        ' selection or button changes; the user is sent to the create accounts button instead.
        If migrationPack.IsDryRunMode Then
            MsgBox("You cannot use this feature in Dry Run Mode. You must use the create accounts button.", MsgBoxStyle.Information)
            Return
        End If
        If migrationPack.MigrationType.IntraOrgMigration Then
            MsgBox("You cannot use this feature in intra-org (Mixed Mode) migrations. You must use the create accounts button.", MsgBoxStyle.Information)
            Return
        End If

        ' The custom-match label is shown or hidden before the selections are changed.
        DoShowHideCustomMatchLabel()
        DoUnmatchSelected()
    End Sub
    ''' <summary>
    ''' Resets every selected item in the matched list to unmatched and clears its target placement.
    ''' It then rebuilds both lists, recomputes the button states and tab captions, and finally
    ''' clears the selection. Matched and TargetRecipient are reached late-bound through Tag, while
    ''' MailboxMergeState is set after a DirectCast to MigrationSelection.
    ''' </summary>
    Private Sub DoUnmatchSelected()
        Try
            With lstvMatchedRecipientsLV.SelectedItems
                Dim itm As UltraListViewItem


                ' The loop walks SelectedItems by index. That selection is cleared only at the end
                ' of the With block, after the grid rebuild has used the new states.
                For count As Integer = 0 To .Count - 1
                    itm = .Item(count)

                    itm.Tag.matched = False

                    ' Only the storage group, server, store, store DN and target DN are blanked.
                    ' Other target fields, such as the display name, keep their earlier values.
                    itm.Tag.TargetRecipient.TargetStorageGroup = String.Empty
                    itm.Tag.TargetRecipient.TargetServerName = String.Empty
                    itm.Tag.TargetRecipient.TargetMailStore = String.Empty
                    itm.Tag.TargetRecipient.TargetMailStoreDN = String.Empty
                    itm.Tag.TargetRecipient.TargetDN = String.Empty

                    DirectCast(itm.Tag, MigrationSelection).MailboxMergeState = MailboxState.Unmatched
                Next

                ' The wait cursor is set after the loop and reset both in the Catch and after the
                ' Try, so an error path also restores it.
                Me.Cursor = Cursors.WaitCursor

                PopulateMatchUnmatchedGrid(True)

                ' Next is enabled only when no unmatched recipients remain. For example,
                ' unmatching 2 recipients when none were unmatched before gives 2 unmatched, so
                ' Next is disabled.
                If lstvUnmatchedRecipients.Items.Count = 0 Then
                    btnNext.Enabled = True
                Else
                    btnNext.Enabled = False
                End If

                If lstvUnmatchedRecipients.Items.Count = 0 Then
                    btnAutoMatch.Enabled = False
                    butCreateADAccountForSelected.Enabled = False
                    butExportUnmatched.Enabled = False
                    btnFindMatch.Enabled = False
                    butBrowseForMatch.Enabled = False
                Else
                    btnAutoMatch.Enabled = True
                    ' The create-account button stays disabled in both branches here. The match
                    ' handler, by contrast, enables it when unmatched recipients remain.
                    butCreateADAccountForSelected.Enabled = False
                    butExportUnmatched.Enabled = True
                    btnFindMatch.Enabled = True
                    butBrowseForMatch.Enabled = True
                End If

                If lstvMatchedRecipientsLV.Items.Count = 0 Then
                    butReportMatched.Enabled = False
                Else
                    butReportMatched.Enabled = True
                End If

                ' This tab check runs after the count check and overrides btnAutoMatch. On tab 0
                ' it is disabled; on any other tab it is enabled, even with zero unmatched
                ' recipients.
                If tabMatchedRecipients.SelectedTab.Index = 0 Then
                    btnAutoMatch.Enabled = False
                Else
                    btnAutoMatch.Enabled = True
                End If

                ' Update the Matched/Unmatched counts
                tabMatchedRecipients.Tabs(0).Text = String.Format(MatchedRecipients, lstvMatchedRecipientsLV.Items.Count)
                ' Both tab captions are rebuilt from their format strings with the current counts,
                ' so they follow the grid rebuild above.
                tabMatchedRecipients.Tabs(1).Text = String.Format(UnmatchedRecipients, lstvUnmatchedRecipients.Items.Count)

                ' Inside the With block, this clears the matched list's selected-items collection.
                .Clear()
            End With
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MessageBox.Show(ex.Message, "Unmatched Selected Users Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Me.Cursor = Cursors.Default
    End Sub

    '************************************************************************************************
    '* Handle the Source Recipient screen group selected changed event
    '************************************************************************************************
    Private Sub cboGroupRecipSelectionsBy_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboGroupRecipSelectionsBy.SelectionChanged
        Try
            ' Regrouping is skipped for an empty list, but focus returns to the list view either
            ' way.
            If lstvSourceSelectionsLV.Items.Count > 0 Then
                GroupSourceRecipientScreen()
            End If
            lstvSourceSelectionsLV.Focus()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Source Recipients Grouping Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    '************************************************************************************************
    '* Handle the Browse for Match button click
    '************************************************************************************************
    Private Sub butBrowseForMatch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butBrowseForMatch.Click, btnFindMatch.Click
        ' One handler serves both Browse for Match and Find Match, and sender chooses the
        ' behaviour. Dry-run and intra-org migrations are refused first, exactly as in the unmatch
        ' handler.
        If migrationPack.IsDryRunMode Then
            MsgBox("You cannot use this feature in Dry Run Mode. You must use the create accounts button.", MsgBoxStyle.Information)
            Return
        End If
        If migrationPack.MigrationType.IntraOrgMigration Then
            MsgBox("You cannot use this feature in intra-org (Mixed Mode) migrations. You must use the create accounts button.", MsgBoxStyle.Information)
            Return
        End If

        ' Office 365 targets take their own path and always leave at the Exit Sub below. Nothing
        ' can happen until _office365UsersCollected is set, and Find Match does nothing on this
        ' path.
        If migrationPack.IsOffice365BasedTarget Then
            If Not _office365UsersCollected Then
                MsgBox("You must wait for the Office 365 Data Collection to complete before you can use this feature.", MsgBoxStyle.Exclamation, "Data Collection not Completed")
                Exit Sub
            End If

            If sender Is butBrowseForMatch Then
                ' With nothing selected, the browse button disables itself instead of opening the
                ' dialog.
                If lstvUnmatchedRecipients.SelectedItems.Count = 0 Then
                    butBrowseForMatch.Enabled = False
                    Return
                End If
                Using frm As New FrmBrowseForMatch_o365
                    frm.Office365Helper = _Office365Helper
                    frm.OperatingMode = FrmBrowseForMatch_o365.Mode.BrowseForMatch
                    If frm.ShowDialog(Me) = DialogResult.OK Then
                        ' OK without a chosen entry leaves the source selection untouched.
                        If frm.SelectedItem Is Nothing Then
                            Return ' the user probably did not correctly select an entry in the list, so let's just leave
                        End If
                        ' Only the first selected unmatched item is matched, even if several are
                        ' selected.
                        Dim sourceEntry As MigrationSelection = DirectCast(lstvUnmatchedRecipients.SelectedItems(0).Tag, MigrationSelection)
                        sourceEntry.Matched = True
                        ' Populate the target fields
                        sourceEntry.TargetRecipient.TargetDisplayName = frm.SelectedItem.DisplayName
                        sourceEntry.TargetRecipient.TargetUpn = frm.SelectedItem.UserPrincipalName
                        sourceEntry.TargetRecipient.TargetUserNativeADGuid = frm.SelectedItem.ID

                        sourceEntry.TargetRecipient.IsOffice365Based = True
                        ' Removing the earlier MsolUserData entry before adding lets a repeated
                        ' match of the same source replace it.
                        If sourceEntry.TargetRecipient.AdditionalProperties.ContainsKey("MsolUserData") Then
                            sourceEntry.TargetRecipient.AdditionalProperties.Remove("MsolUserData")
                        End If
                        sourceEntry.TargetRecipient.AdditionalProperties.Add("MsolUserData", frm.SelectedItem)
                        sourceEntry.TargetRecipient.TargetProxyAddresses = frm.SelectedItem.ProxyAddresses.ToArray()

                        ' Mail-enabled starts from the licence flag and is forced to False below
                        ' when no mailbox is found.
                        sourceEntry.TargetRecipient.TargetMailEnabled = frm.SelectedItem.IsLicensed

                        ' The live mailbox lookup by object ID decides which of the two branches
                        ' below fills the placement and the merge state.
                        Dim assignedMailbox As Office365Mailbox = _Office365Helper.FindMailboxByObjectID_Live(frm.SelectedItem.ID)
                        ' The old MsOLMailbox entry is removed whether or not a mailbox is found
                        ' now, so a rematch to an unlicensed user drops the earlier mailbox.
                        If sourceEntry.TargetRecipient.AdditionalProperties.ContainsKey("MsOLMailbox") Then
                            sourceEntry.TargetRecipient.AdditionalProperties.Remove("MsOLMailbox")
                        End If
                        ' With a mailbox, the real placement is copied and the state becomes
                        ' AutoAssign. Without one, the placement fields get "Auto-Assignment"
                        ' placeholders and the state becomes AutoAssignPendingO365Licence.
                        If assignedMailbox IsNot Nothing Then
                            sourceEntry.TargetRecipient.TargetContainer = assignedMailbox.OrganizationalUnit
                            sourceEntry.TargetRecipient.TargetExchangeServerDN = assignedMailbox.ServerLegacyDN
                            sourceEntry.TargetRecipient.TargetLegacyExchangeDN = assignedMailbox.LegacyExchangeDN
                            sourceEntry.TargetRecipient.TargetMailboxAlias = assignedMailbox.MailAlias
                            sourceEntry.TargetRecipient.TargetServerName = assignedMailbox.ServerName
                            sourceEntry.TargetRecipient.TargetSamAccount = assignedMailbox.SamAccountName
                            sourceEntry.TargetRecipient.MailboxGuid = assignedMailbox.ExchangeGuid.ToString

                            sourceEntry.TargetRecipient.TargetMailStore = assignedMailbox.Database
                            sourceEntry.TargetRecipient.TargetStorageGroup = "All Databases"
                            ' For Office 365 mailboxes, the store DN is filled with the server
                            ' legacy DN.
                            sourceEntry.TargetRecipient.TargetMailStoreDN = assignedMailbox.ServerLegacyDN
                            sourceEntry.TargetRecipient.AdditionalProperties.Add("MsOLMailbox", assignedMailbox)
                            sourceEntry.MailboxMergeState = MailboxState.AutoAssign
                        Else
                            sourceEntry.TargetRecipient.TargetMailEnabled = False
                            sourceEntry.TargetRecipient.TargetMailStoreDN = "Auto-Assignment"
                            sourceEntry.TargetRecipient.TargetServerName = "Auto-Assignment"
                            sourceEntry.TargetRecipient.TargetMailStore = "Auto-Assignment"
                            sourceEntry.TargetRecipient.TargetStorageGroup = "All Databases"
                            sourceEntry.MailboxMergeState = MailboxState.AutoAssignPendingO365Licence
                        End If
                        ' Both branches get the same fixed TargetDN text. The already-matched
                        ' check further down, which compares TargetDN values, is not run on this
                        ' path.
                        sourceEntry.TargetRecipient.TargetDN = "Office 365 Based Object"



                        ' The grid rebuild and button refresh below run only when the dialog
                        ' returned OK. They use the same rules as the directory path.
                        Me.PopulateMatchUnmatchedGrid(False)

                        If lstvUnmatchedRecipients.Items.Count = 0 Then
                            btnNext.Enabled = True

                            btnAutoMatch.Enabled = False
                            butCreateADAccountForSelected.Enabled = False
                            butExportUnmatched.Enabled = False
                            butRemoveSelectedFromMigration.Enabled = False
                            btnFindMatch.Enabled = False
                            butBrowseForMatch.Enabled = False
                        Else
                            btnNext.Enabled = False
                            butCreateADAccountForSelected.Enabled = True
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

                        tabMatchedRecipients.Tabs(0).Text = String.Format(MatchedRecipients, lstvMatchedRecipientsLV.Items.Count)
                        tabMatchedRecipients.Tabs(1).Text = String.Format(UnmatchedRecipients, lstvUnmatchedRecipients.Items.Count)
                    End If


                End Using

            End If
            Exit Sub
        End If

        ' From here on, the match is against the on-premises target directory.
        DoShowHideCustomMatchLabel()

        ' Perform a manual match
        Try
            ' Find Match leaves targetDnValue unchanged, so the check below exits for it.
            Dim targetDnValue As String = String.Empty
            If sender Is butBrowseForMatch Then
                If targetBrowser.ShowDialog(Me) = DialogResult.OK Then
                    ' The DN is taken from the first row of the browser's "distinguishedName"
                    ' selection table.
                    targetDnValue = CStr(targetBrowser._PublicItems.SelectedRows("distinguishedName").Rows.Item(0)("distinguishedName"))
                End If
            ElseIf sender Is btnFindMatch Then

            End If
            ' Is compares references, so this is true while targetDnValue still holds the
            ' String.Empty it was initialised with. Or evaluates both sides.
            If targetDnValue Is String.Empty Or lstvUnmatchedRecipients.SelectedItems.Count = 0 Then Exit Sub

            ' Check if the selected target account has already been matched
            If Not migrationPack.MigrationSelections Is Nothing Then
                ' Any selection already pointing at the chosen target DN blocks the match, and the
                ' message names that selection's source recipient.
                For Each match As MigrationSelection In migrationPack.MigrationSelections
                    If match.TargetRecipient.TargetDN = targetDnValue Then
                        MessageBox.Show(String.Format(AlreadyMatchedUserError, match.SourceRecipient.DisplayName), "User already matched", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                Next
            End If
            ' When the directory search returns Nothing, no match is made, but the grid and
            ' buttons are still refreshed below.
            Dim objTarget As DirectoryEntry = MigWizard.SearchObjectFromDirectory(targetDnValue, migrationPack.TargetEnvironment)
            Dim listOfSelectedItems As UltraListViewSelectedItemsCollection = lstvUnmatchedRecipients.SelectedItems
            If Not objTarget Is Nothing Then
                Using objTarget
                    Dim unmatchedItem As UltraListViewItem = listOfSelectedItems(0)
                    ' If the first selected item is no longer selected, the entry is closed and
                    ' the handler returns without rebuilding the grid.
                    If Not unmatchedItem.IsSelected Then
                        Try : objTarget.Close() : objTarget.Dispose()
                        Catch ex As Exception
                        End Try
                        Return
                    End If
                    Dim unmatchedSelection As MigrationSelection = DirectCast(unmatchedItem.Tag, MigrationSelection)
                    ' Only an Exchange 2007 source passes True as the fifth argument of MatchUser;
                    ' every other source version passes False.
                    If migrationPack.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.Exchange2007 Then
                        EllerixADHelperClass.EllerixADHelper.MatchUser(migrationPack.IsOffice365BasedTarget, migrationPack.SourceEnvironment, migrationPack.TargetEnvironment, unmatchedSelection, True, objTarget, "", Nothing, False)
                    Else
                        EllerixADHelperClass.EllerixADHelper.MatchUser(migrationPack.IsOffice365BasedTarget, migrationPack.SourceEnvironment, migrationPack.TargetEnvironment, unmatchedSelection, False, objTarget, "", Nothing, False)
                    End If
                End Using
            End If


            ' After the rebuild, the button states follow the same rule as the Office 365 path:
            ' everything match-related is disabled and Next enabled once nothing remains
            ' unmatched.
            PopulateMatchUnmatchedGrid(False)

            If lstvUnmatchedRecipients.Items.Count = 0 Then


                btnNext.Enabled = True

                btnAutoMatch.Enabled = False
                butCreateADAccountForSelected.Enabled = False
                butExportUnmatched.Enabled = False
                butRemoveSelectedFromMigration.Enabled = False
                btnFindMatch.Enabled = False
                butBrowseForMatch.Enabled = False
            Else
                btnNext.Enabled = False

                butCreateADAccountForSelected.Enabled = True
                btnAutoMatch.Enabled = True
                butExportUnmatched.Enabled = True
                butRemoveSelectedFromMigration.Enabled = True
                btnFindMatch.Enabled = True
                butBrowseForMatch.Enabled = True
            End If


            ' The matched-recipients report is enabled only while the matched list holds at least
            ' one item.
            If lstvMatchedRecipientsLV.Items.Count = 0 Then
                butReportMatched.Enabled = False
            Else
                butReportMatched.Enabled = True
            End If

            ' Update the Matched/Unmatched counts
            tabMatchedRecipients.Tabs(0).Text = String.Format(MatchedRecipients, lstvMatchedRecipientsLV.Items.Count)
            tabMatchedRecipients.Tabs(1).Text = String.Format(UnmatchedRecipients, lstvUnmatchedRecipients.Items.Count)
            ' The unmatched selection is cleared only after the rebuild and caption updates have
            ' used it.
            If listOfSelectedItems IsNot Nothing Then listOfSelectedItems.Clear()

        Catch ex As Exception
            ' Errors from the browser, the directory search or MatchUser are shown here and leave
            ' the lists as the last completed step left them.
            MessageBox.Show(ex.Message, "Manually Match Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region
End Class
