' Handles the recipient-matching and target mail-store assignment steps of the migration wizard.
' All methods read and write the shared migrationPack.MigrationSelections and the form's list
' views. ShowRecipientsInGrid and StartAutoScan rebuild the matched and unmatched lists, then set
' the wizard buttons from the item counts. ShowTargetStore writes a browsed database onto the
' selected mail-store rows and recounts them with GetMBXAssignedCount.
' DoWizardSourceTargetMatching recounts assignments and normalizes empty target fields. In every
' path, btnNext is enabled only when no unmatched recipients remain or when every mail-store row
' is assigned.
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinListView
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.CommonClasses.LDAP
Imports System.DirectoryServices
Imports Ellerix.TORRADORCommon.EnumAndConstant
Imports System.Threading
Imports Ellerix.CommonClasses.Common
Imports Microsoft.Office.Interop
Imports ElleRix.SCAPI
Imports OP = ElleRix.ScriptProgrammingAPI
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORZimbraCommon
Imports Ellerix.MMMGWCommon
Imports Ellerix.TORRADORAdBrowser
Imports Infragistics.Win

Partial Public Class FormMigrationLight
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the matched and unmatched views and then sets button, tab and caption state from
    ''' the resulting item counts. MatchRemoved is passed to both the matching population and the
    ''' matching grouping. With no source selections it disables Next and returns without touching
    ''' the grids.
    ''' </summary>
    Private Sub ShowRecipientsInGrid(ByVal MatchRemoved As Boolean)
        If lstvSourceSelectionsLV.Items.Count = 0 Then
            btnNext.Enabled = False
            Return
        End If
        btnNext.Enabled = True
        Try
            DoPopulateTargetMatchingLV(MatchRemoved)
            DoPopulateTargetUnmatchedLV()
            GroupingUnmatchedScreen()
            GroupTargetMatchingSelection(True, MatchRemoved)
            GroupingUnmatchedScreen()
            ' Next is allowed only when nothing is left unmatched, and the matching tools are
            ' turned off because they have nothing to act on.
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
            ' An empty matched list switches the view to the unmatched tab (index 1), so the user
            ' lands where work remains.
            If lstvMatchedRecipientsLV.Items.Count = 0 Then
                tabMatchedRecipients.SelectedTab = tabMatchedRecipients.Tabs(1)
                butReportMatched.Enabled = False
            Else
                tabMatchedRecipients.SelectedTab = tabMatchedRecipients.Tabs(0)
                butReportMatched.Enabled = True
            End If
            ' Control visibility follows whichever tab was just selected: auto-match and the
            ' unmatched combo appear only on the unmatched tab.
            If tabMatchedRecipients.SelectedTab.Index = 0 Then
                btnAutoMatch.Visible = False
                cboUnmatched.Visible = False
                cboMatching.Visible = True
            Else
                btnAutoMatch.Visible = True
                cboUnmatched.Visible = True
                cboMatching.Visible = False
            End If
            ' The tab captions are format strings filled with the live counts, so they must be
            ' refreshed after every rebuild.
            tabMatchedRecipients.Tabs(0).Text = String.Format(EnumAndConstant.MatchedRecipients, lstvMatchedRecipientsLV.Items.Count)
            tabMatchedRecipients.Tabs(1).Text = String.Format(EnumAndConstant.UnmatchedRecipients, lstvUnmatchedRecipients.Items.Count)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Matched/Unmatched Recipient", MessageBoxButtons.OK, MessageBoxIcon.Hand)
        End Try
    End Sub

    ''' <summary>
    ''' Counts matched selections that already have a target store DN and replaces Nothing target
    ''' fields with empty strings. It then enables Next only if that count equals the number of rows
    ''' in the mail-store list.
    ''' </summary>
    Private Sub DoWizardSourceTargetMatching()
        Try
            Dim assignedCount As String = "0"
            lblAssignedRecipientsCount.Text = "0 recipients assigned"
            Dim selection As MigrationSelection
            For i As Integer = 0 To migrationPack.MigrationSelections.Count - 1
                selection = migrationPack.MigrationSelections.Item(i)
                If selection.Matched Then
                    ' A Nothing string compares equal to "" in VB, so a selection whose DN is
                    ' still Nothing is not counted here before it is normalized below.
                    If selection.TargetRecipient.TargetMailStoreDN <> "" Then
                        ' The running count is kept in the label text and parsed back each time.
                        ' It starts as "0 recipients assigned", the text before the first space
                        ' gives "0", and adding one gives "1". This depends on the
                        ' RecipientsAssigned format starting with the number followed by a space.
                        Dim spaceIndex As Integer = lblAssignedRecipientsCount.Text.IndexOf(" ")
                        assignedCount = lblAssignedRecipientsCount.Text.Substring(0, spaceIndex)
                        assignedCount = CStr(Convert.ToInt32(assignedCount) + 1)
                        lblAssignedRecipientsCount.Text = String.Format(EnumAndConstant.RecipientsAssigned, assignedCount)
                    End If
                    ' Null store fields are replaced with empty strings so that later string
                    ' comparisons and assignments do not meet Nothing.
                    If selection.TargetRecipient.TargetMailStoreDN Is Nothing Then
                        selection.TargetRecipient.TargetMailStoreDN = String.Empty
                    End If
                    If selection.TargetRecipient.TargetMailStore Is Nothing Then
                        selection.TargetRecipient.TargetMailStore = String.Empty
                    End If
                    If selection.TargetRecipient.TargetStorageGroup Is Nothing Then
                        selection.TargetRecipient.TargetStorageGroup = String.Empty
                    End If
                End If
            Next
            GroupMailStorreAssignmentScreen(True)
            ' For example, 5 assigned with 5 rows in the list enables Next, while 4 of 5 disables
            ' it.
            If Convert.ToInt32(assignedCount) = lstvMailStoreAssigments.Items.Count Then
                btnNext.Enabled = True
            Else
                btnNext.Enabled = False
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Mail Store Assigned Recipient", MessageBoxButtons.OK, MessageBoxIcon.Hand)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the AD browser modally, bound to the domain controller in oDomainCredentials. When the
    ''' dialog returns OK, selectedObject picks the result: "DN" returns the browser's DN and
    ''' "ContainerPath" returns SelectedObjectDN. Any other value, or a non-OK result, returns an
    ''' empty string.
    ''' </summary>
    Private Function ShowTreeView(ByVal allowedObject As AdBrowser.AllowedObjectTypes, ByVal oDomainCredentials As ADEnvironment, ByVal allowedContainerSelection As Boolean, ByVal selectedObject As String, ByVal allowMultiSelection As Boolean, Optional ByVal DialogTitle As String = "Select an object") As String
        Dim frmBrowse As New FormBrowseAD()
        Dim authPackage As New ADBrowserAuthPackage()
        Dim selectedValue As String = String.Empty
        frmBrowse.AllowContainerSelection = allowedContainerSelection
        frmBrowse.AllowedObjectTypes = allowedObject
        frmBrowse.AllowMultiSelection = allowMultiSelection
        frmBrowse.DialogTitle = DialogTitle
        ' FastBind skips the objectClass lookup on bind, and ServerBind tells ADSI that ServerName
        ' names a specific server.
        authPackage.authenticationType = AuthenticationTypes.FastBind Or AuthenticationTypes.ServerBind
        authPackage.Domain = oDomainCredentials.DomainController.Domain
        authPackage.Password = oDomainCredentials.DomainController.Password
        authPackage.ServerName = oDomainCredentials.DomainController.DomainControllerName
        authPackage.UserName = oDomainCredentials.DomainController.UserName
        ' The port is converted with CInt, so a non-numeric LdapPort throws here before the dialog
        ' opens.
        authPackage.Port = CInt(oDomainCredentials.DomainController.LdapPort)
        frmBrowse.AuthPackage = authPackage
        frmBrowse.ShowDialog()
        Try
            If frmBrowse.DialogResult = DialogResult.OK Then
                If selectedObject = "DN" Then
                    selectedValue = frmBrowse.DN
                ElseIf selectedObject = "ContainerPath" Then
                    selectedValue = frmBrowse.SelectedObjectDN
                End If
            End If
            frmBrowse.Dispose()
            Return selectedValue
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Opens the storage browser with the target domain controller's credentials and the target
    ''' Exchange version. If the user confirms a store that has a DN, that store is applied to every
    ''' selected row of the mail-store list. Afterwards the assignment count, Next button and
    ''' grouping are refreshed.
    ''' </summary>
    Private Sub ShowTargetStore()
        Dim assignedCount As Integer = 0
        Dim frmStorage As New FormStorageBrowse()
        frmStorage.DomainController = migrationPack.TargetEnvironment.DomainController.DomainControllerName
        frmStorage.Domain = migrationPack.TargetEnvironment.DomainController.Domain
        frmStorage.LdapPort = migrationPack.TargetEnvironment.DomainController.LdapPort
        frmStorage.UserName = migrationPack.TargetEnvironment.DomainController.UserName
        frmStorage.Password = migrationPack.TargetEnvironment.DomainController.Password
        ' For intra-org moves the version comes from the org info. Otherwise it is the last four
        ' characters of the version combo text, so "Exchange 2016" gives "2016".
        If migrationPack.MigrationType.IntraOrgMigration Then
            frmStorage.TargetVersion = migrationPack.TargetEnvironment.ExchangeOrgInfo.ExchangeVersionString
        Else
            frmStorage.TargetVersion = cbotargetExchangeVersion.Text.Substring(cbotargetExchangeVersion.Text.Length - 4)
        End If
        Dim selection As MigrationSelection
        Dim oldCursor As Cursor = Cursor.Current
        Try
            frmStorage.ShowDialog(Me)
            If frmStorage.DialogResult = DialogResult.OK Then
                If frmStorage.Store.DistinguishedName <> "" Then
                    WarnAboutLinkedMailboxes = True
                    Dim selectedItems As UltraListViewSelectedItemsCollection = lstvMailStoreAssigments.SelectedItems
                    Me.Cursor = Cursors.WaitCursor
                    Me.Refresh()
                    Using storeEntry As DirectoryEntry = Ellerix.CommonClasses.LDAP.Common.GetDirectoryEntry(migrationPack.TargetEnvironment.DomainController.DomainControllerName & ":" & migrationPack.TargetEnvironment.DomainController.LdapPort, migrationPack.TargetEnvironment.DomainController.Domain & "\" & migrationPack.TargetEnvironment.DomainController.UserName, migrationPack.TargetEnvironment.DomainController.Password, frmStorage.Store.DistinguishedName)
                        For i As Integer = 0 To selectedItems.Count - 1
                            Dim item As UltraListViewItem = selectedItems(i)
                            selection = CType(item.Tag, MigrationSelection)
                            ' A row is processed only when its SourceDN cell matches the source DN
                            ' of the selection in its Tag.
                            If item.SubItems("SourceDN").Value = selection.SourceRecipient.DN Then
                                ' If the system mailbox lookup reports an error, that error is
                                ' thrown, which ends the loop. Rows already processed keep their
                                ' new values, and the exception goes to the outer handler.
                                Dim sysMbx As Ellerix.CommonClasses.LDAP.Utilities.SystemMailboxDetails = Ellerix.CommonClasses.LDAP.Utilities.SystemMailboxDetailsFromDatabase(storeEntry, migrationPack.IsOffice365BasedTarget)
                                If sysMbx.HadError Then
                                    Throw sysMbx.Lasterror
                                End If
                                ' The system mailbox details are stored on the target recipient
                                ' under these fixed AdditionalProperties keys.
                                selection.TargetRecipient.AdditionalProperties("TargetSysMbxServer") = Ellerix.CommonClasses.LDAP.Common.GetFQDNFromNetworkAddress(sysMbx.SystemMailboxServer)
                                selection.TargetRecipient.AdditionalProperties("TargetSysMbxDN") = sysMbx.SystemMailboxLegDn
                                selection.TargetRecipient.AdditionalProperties("TargetSysMbxServerDN") = sysMbx.SystemMailboxServerLegDN
                                selection.TargetRecipient.AdditionalProperties("TargetSysMbxServerSite") = sysMbx.SystemMailboxServerSite
                                selection.TargetRecipient.AdditionalProperties("TargetSysMbxServerDistinguishedName") = sysMbx.SystemMailboxServerDistinguishedName
                                selection.TargetRecipient.AdditionalProperties("TargetSysMbxDatabaseDistinguishedName") = sysMbx.SystemMailboxDatabaseDistinguishedName
                                sysMbx = Nothing
                                ' Merge becomes Reprovision and fills the reprovision fields.
                                ' Unassigned or Assigned becomes Assigned and fills the normal
                                ' target fields, with "CN=" prefixed to the store and group names.
                                ' Any other state keeps its state and gets only the system mailbox
                                ' properties above.
                                If selection.MailboxMergeState = EnumAndConstant.MailboxState.Merge Then
                                    selection.MailboxMergeState = EnumAndConstant.MailboxState.Reprovision
                                    selection.TargetRecipient.TargetReprovisionMailStore = frmStorage.MailStore
                                    selection.TargetRecipient.TargetReprovisionMailStoreDN = frmStorage.Store.DistinguishedName
                                    selection.TargetRecipient.TargetReprovisionServerName = frmStorage.Server
                                    selection.TargetRecipient.TargetReprovisionStorageGroup = frmStorage.Group
                                    selection.TargetRecipient.TargetServeraddresses = frmStorage.Exserver.NetworkAddress
                                ElseIf selection.MailboxMergeState = EnumAndConstant.MailboxState.Unassigned Or selection.MailboxMergeState = EnumAndConstant.MailboxState.Assigned Then
                                    selection.MailboxMergeState = EnumAndConstant.MailboxState.Assigned
                                    selection.TargetRecipient.TargetMailStore = "CN=" & frmStorage.MailStore
                                    selection.TargetRecipient.TargetMailStoreDN = frmStorage.Store.DistinguishedName
                                    selection.TargetRecipient.TargetServerName = frmStorage.Server
                                    selection.TargetRecipient.TargetStorageGroup = "CN=" & frmStorage.Group
                                    selection.TargetRecipient.TargetServeraddresses = frmStorage.Exserver.NetworkAddress
                                End If
                            End If
                            ' Adds the chosen database to the target database list once, keyed by
                            ' DN; later iterations find it through Any. An ArgumentException from
                            ' Add is ignored.
                            If Not migrationPack.TargetEnvironment.ExchangeOrgInfo.ExchangeTargetDatabases.Any(Function(db) db.DistinguishedName = frmStorage.Store.DistinguishedName) Then
                                Try
                                    migrationPack.TargetEnvironment.ExchangeOrgInfo.ExchangeTargetDatabases.Add(frmStorage.Store)
                                Catch argEx As ArgumentException
                                End Try
                            End If
                        Next
                    End Using
                    ' Clearing the selection means the next browse starts with no rows chosen.
                    selectedItems.Clear()
                End If
                ' This caption reset runs on every OK, including when the chosen store has no DN.
                butReprovisionMailbox.Text = EnumAndConstant.strmerge
            ElseIf frmStorage.DialogResult = DialogResult.Cancel Then
                Return
            End If
            ' The count is rebuilt from the selections' states here, not parsed from the label.
            assignedCount = GetMBXAssignedCount()
            lblAssignedRecipientsCount.Text = String.Format(EnumAndConstant.RecipientsAssigned, assignedCount)
            If assignedCount = lstvMailStoreAssigments.Items.Count Then
                btnNext.Enabled = True
            Else
                btnNext.Enabled = False
            End If
            GroupMailStorreAssignmentScreen(True)
        Catch ex As Exception
            ' Appends a sortable ("s" format) timestamp, the message and the stack trace to
            ' UnhandledExceptions.txt in the application folder. A failure to write is ignored so
            ' the original exception is rethrown unchanged by the bare Throw.
            Try
                FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & " - " & ex.Message & vbCrLf & ex.StackTrace & vbCrLf & vbCrLf, True)
            Catch writeEx As Exception
            End Try
            lstvMailStoreAssigments.EndUpdate()
            Throw
        Finally
            Me.Cursor = oldCursor
            frmStorage.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Counts selections whose state is neither Unassigned nor None. For example, Assigned, Merge,
    ''' Unassigned and Reprovision give 3.
    ''' </summary>
    Private Function GetMBXAssignedCount() As Integer
        Dim assignedCount As Integer
        For Each selection As MigrationSelection In migrationPack.MigrationSelections
            If selection.MailboxMergeState <> EnumAndConstant.MailboxState.Unassigned AndAlso selection.MailboxMergeState <> EnumAndConstant.MailboxState.None Then
                assignedCount += 1
            End If
        Next
        Return assignedCount
    End Function

    ''' <summary>
    ''' Does not start while Office 365 user data is still being collected, shown by
    ''' _office365UsersCollected. Otherwise it runs the progress form in AutoScan mode over all
    ''' selections, passing SearchRoot through (empty by default). It then rebuilds the grids and
    ''' sets the buttons and captions.
    ''' </summary>
    Private Sub StartAutoScan(Optional ByVal SearchRoot As String = "")
        If migrationPack.IsOffice365BasedTarget AndAlso Not _office365UsersCollected Then
            MsgBox("Office 365 user data is still being collected on a background thread. You cannot use this feature until data collection has completed. Please wait for data collection to complete and try again.", MsgBoxStyle.Information, "Data collection has not completed")
            Return
        End If
        Try
            Dim frmProgress As New FormProgressBar()
            frmProgress.SourceAccounts = migrationPack.MigrationSelections
            frmProgress.SourceEnvironment = migrationPack.SourceEnvironment
            frmProgress.TargetEnvironment = migrationPack.TargetEnvironment
            frmProgress.ActionToPerform = FormProgressBar.RequiredOperation.AutoScan
            frmProgress.SearchRoot = SearchRoot
            frmProgress.MigrationType = migrationPack.MigrationType.SourceExchangeVersion
            frmProgress.SetDryRunState = migrationPack.IsDryRunMode
            frmProgress.IsOffice365 = migrationPack.IsOffice365BasedTarget
            ' Office 365 targets also get the target helper, the credentials and data-only mode.
            If migrationPack.IsOffice365BasedTarget Then
                frmProgress.Office365Helper = _Office365Helper_Target
                frmProgress.Office365UserName = credsTargetOffice365.Account
                frmProgress.Office365Password = credsTargetOffice365.Password
                frmProgress.DataOnlyMode = True
            End If
            If frmProgress.ShowDialog() = DialogResult.OK Then
                ' DontPromptClose is set before Close so that closing after a successful scan does
                ' not ask the user again.
                frmProgress.DontPromptClose = True
                frmProgress.Close()
                Me.Refresh()
            End If
            ' The grids are rebuilt whatever the dialog returned, including on cancel.
            frmProgress.Dispose()
            Me.Cursor = Cursors.WaitCursor
            ' This rebuild skips DoPopulateTargetMatchingLV and refreshes only the unmatched list
            ' and the groupings.
            PopulateMatchUnmatchedGrid(False)
            If lstvUnmatchedRecipients.Items.Count = 0 Then
                btnNext.Enabled = True
            Else
                btnNext.Enabled = False
            End If
            If lstvUnmatchedRecipients.Items.Count = 0 Then
                btnAutoMatch.Enabled = False
            Else
                btnAutoMatch.Enabled = True
            End If
            If lstvMatchedRecipientsLV.Items.Count = 0 Then
                butReportMatched.Enabled = False
            Else
                butReportMatched.Enabled = True
            End If
            ' Find and browse depend on whether anything is selected in the unmatched list, not on
            ' its item count as in ShowRecipientsInGrid.
            If lstvUnmatchedRecipients.SelectedItems.Count = 0 Then
                btnFindMatch.Enabled = False
                butBrowseForMatch.Enabled = False
            Else
                btnFindMatch.Enabled = True
                butBrowseForMatch.Enabled = True
            End If
            tabMatchedRecipients.Tabs(0).Text = String.Format(EnumAndConstant.MatchedRecipients, lstvMatchedRecipientsLV.Items.Count)
            tabMatchedRecipients.Tabs(1).Text = String.Format(EnumAndConstant.UnmatchedRecipients, lstvUnmatchedRecipients.Items.Count)
            ' autoScanDone is set only once the scan and the refresh finish without an exception.
            autoScanDone = True
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            ' The cursor is reset before rethrowing so a failed scan does not leave the wait
            ' cursor showing.
            Me.Cursor = Cursors.Default
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the unmatched list and its grouping, then regroups the matched selection using
    ''' MatchRemoved. Exceptions are rethrown to the caller.
    ''' </summary>
    Private Sub PopulateMatchUnmatchedGrid(Optional ByVal MatchRemoved As Boolean = False)
        Try
            DoPopulateTargetUnmatchedLV()
            GroupingUnmatchedScreen()
            GroupTargetMatchingSelection(True, MatchRemoved)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
End Class
