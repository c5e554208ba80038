' Handles several steps of the migration form: automatic mailbox-database assignment, the
' CAS-exclusion dialogs, script-file settings, test cancellation and the start of the migration.
' Auto-assignment checks that databases are known, that a selection exists and that every selected
' user is Unassigned. It then lets the user narrow the database list in a dialog and calls
' SetRandomStore once per selected item. SetRandomStore reads the database and its owning server
' from the target directory, writes target-mailbox details onto the selection, and registers the
' store in the migration pack's target database list. Failures are collected per user and shown in
' a summary dialog after the counts and the Next button are updated.
Imports System.DirectoryServices
Imports System.Data

Imports UI.Ad.Browser.MsADBrowser
Imports ADObjectBrowser.vb


Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinListView

Imports Microsoft.Win32
Imports System.ComponentModel

Imports System.Net.NetworkInformation
Imports UI.ConfigSettingsManager
Imports System.Threading
Imports System.IO

Imports ADObjectBrowser.Browser
Imports WindowsEnvironmentPickers
Imports System.DirectoryServices.AccountManagement
Imports DevExpress.XtraPrinting
Imports Infragistics.Shared
Imports PowershellScriptingConfigurator
Imports System.Text.RegularExpressions
Imports Infragistics.Win.Misc
Imports PowerShellScriptExcecutor
Imports ComponentFactory.Krypton.Toolkit

Partial Public Class FormMigrationLight
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Checks run in a fixed order and each one returns before anything changes, so an aborted run
    ''' leaves every selection untouched.
    ''' </summary>
    Private Sub ButAutoAssignExchangeDatabase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButAutoAssignExchangeDatabase.Click

        ' A Nothing list and an empty list get the same message.
        If _Exchange2010Databases Is Nothing Then
            MsgBox("No Exchange databases could be found using remote powershell. Make sure you have rights and try again.", MsgBoxStyle.Exclamation, "No suitable Exchange databases")
            Return
        End If
        If _Exchange2010Databases.Count = 0 Then
            MsgBox("No Exchange databases could be found using remote powershell. Make sure you have rights and try again.", MsgBoxStyle.Exclamation, "No suitable Exchange databases")
            Return
        End If
        ' Only the selected list items are processed, not every item in the list.
        If lstvMailStoreAssigments.SelectedItems.Count = 0 Then
            MsgBox("You must select one or more unassigned users in order to use this feature. Please select one or more unassigned users and try again.", MsgBoxStyle.Information, "No users selected")
            Return
        End If


        Dim _incorrectStateCount As Integer = 0
        Dim DatabasesToIncludeinAutomaticDistribution As List(Of Ellerix.TORRADORCommon.EllerixADHelperClass.EllerixADHelper.Ex2010Database)
        Dim FailedAutoAssign As List(Of FailedAutoAssign)

        ' A single selected item that is not Unassigned aborts the whole run, even if every other
        ' selection is valid.
        For Each _listviewitem As UltraListViewItem In lstvMailStoreAssigments.SelectedItems
            Dim _tempmSelection As Ellerix.TORRADORCommon.DomainObjects.MigrationSelection = DirectCast(_listviewitem.Tag, Ellerix.TORRADORCommon.DomainObjects.MigrationSelection)
            If _tempmSelection.MailboxMergeState <> Ellerix.TORRADORCommon.EnumAndConstant.MailboxState.Unassigned Then
                _incorrectStateCount += 1
            End If
        Next
        If _incorrectStateCount <> 0 Then
            MsgBox("This feature only works for users in the unassigned state. You have one of more users selected that are not in the unassigned state, please review your selections and try again.", MsgBoxStyle.Information, "Incorrect state")
            Return
        End If


        ' The filtered database list is built here only to detect an empty result, and is built
        ' again for the dialog below.
        If GetListOf2010oRHigherDataBaseServersForAutoProvision().Count = 0 Then
            MsgBox("No suitable Exchange databases could be determined from the known list of Exchange databases. Make sure the databases are not excluded from Automatic Distribution by having 'IsSuspendedFromProvisioning' and 'IsExcludedFromInitialProvisioning' set to TRUE and try again.", MsgBoxStyle.Exclamation, "No suitable Exchange databases")
            Return
        End If

        ' Cancelling the distribution dialog returns before any cursor change or assignment.
        Using fams As New FrmAutomaticmailboxdistribution
            fams.DbList = GetListOf2010oRHigherDataBaseServersForAutoProvision()
            fams.ServerList = _Exchange2010Servers
            fams.ShowDialog(Me)
            If fams.DialogResult <> DialogResult.OK Then
                Return
            End If

            ' Only the databases the user kept in the dialog are passed on to the per-item
            ' selection below.
            DatabasesToIncludeinAutomaticDistribution = fams.IncludedDataBases

        End Using

        FailedAutoAssign = New List(Of FailedAutoAssign)


        ' The flag is set before any assignment starts.
        WarnAboutLinkedMailboxes = True
        ' The cursor is restored only after the counts and Next button have been updated.
        Dim SavedCursor As Cursor = Cursor.Current
        Me.Cursor = Cursors.WaitCursor
        For Each _listviewitem As UltraListViewItem In lstvMailStoreAssigments.SelectedItems
            ' The state is checked again for each item, so only Unassigned selections reach
            ' SetRandomStore.
            If DirectCast(_listviewitem.Tag, Ellerix.TORRADORCommon.DomainObjects.MigrationSelection).MailboxMergeState = Ellerix.TORRADORCommon.EnumAndConstant.MailboxState.Unassigned Then

                Try

                    ' The database is chosen afresh for each item from the included list, so users
                    ' in one run can land on different databases.
                    SetRandomStore(_listviewitem, SelectNewRandomDBServerForAutoProvision(DatabasesToIncludeinAutomaticDistribution))

                Catch ex As Exception

                    'this shouldn't happen - but we handled the obvious 
                    'reason above.  This catch should
                    'handle any other unforseen reasons.
                    'write the error to the exception log file.
                    Try
                        ' The entry is appended with a sortable "s" timestamp, message and stack
                        ' trace, and any failure to write the log is ignored so the loop
                        ' continues.
                        FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & " - " & ex.Message & vbNewLine & ex.StackTrace & vbNewLine & vbNewLine, True)
                    Catch
                    End Try

                    'capture the error so we can display a summary to the user at the end of assignments
                    Try
                        ' The record pairs the user's display name with the exception. Its message
                        ' is shown in the summary once the loop ends.
                        FailedAutoAssign.Add(New FailedAutoAssign(DirectCast(_listviewitem.Tag, Ellerix.TORRADORCommon.DomainObjects.MigrationSelection).SourceRecipient.DisplayName, ex))
                    Catch ex1 As Exception
                        ' Reached only if building the failure record itself throws. That user
                        ' then gets a second log entry but no line in the summary.
                        Try
                            ' The stack trace is written with "Ellerix" replaced by "Application",
                            ' compared case-insensitively.
                            File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Diagnostics.Process.GetCurrentProcess.ProcessName & " - Current Method: FormMigration.New" & vbNewLine & vbTab & ex.Message & vbNewLine & Replace(ex.StackTrace, "Ellerix", "Application", , , vbTextCompare) & vbNewLine & vbNewLine)
                        Catch
                        End Try
                    End Try

                End Try

            End If
        Next

        ' The count covers the whole list, not just the selection.
        Dim CheckedCount As Integer = GetMBXAssignedCount()

        lblAssignedRecipientsCount.Text = String.Format(Ellerix.TORRADORCommon.EnumAndConstant.RecipientsAssigned, CheckedCount)

        ' Next is enabled only when every item is assigned; for example, with 10 items and 9
        ' assigned, it stays disabled.
        If CheckedCount = lstvMailStoreAssigments.Items.Count Then
            btnNext.Enabled = True
        Else
            btnNext.Enabled = False
        End If
        GroupMailStorreAssignmentScreen(True)
        Me.Cursor = SavedCursor

        ' Each failed user produces one line of text in the summary dialog, which is shown only
        ' when at least one assignment failed.
        If FailedAutoAssign IsNot Nothing Then
            If FailedAutoAssign.Count <> 0 Then
                Using ffv As New FrmFailedValidation
                    ffv.AltDialogName = "Failed Automatic mailbox distribution items"
                    ffv.AltLableText = "The following list of items failed Automatic mailbox distribution"
                    ffv.FailedSelections = New ArrayList
                    For Each FailedItem As FailedAutoAssign In FailedAutoAssign
                        ffv.FailedSelections.Add("The User " & FailedItem.Name & " has failed Automatic mailbox distribution for the following reason:" & FailedItem.ExMessage)
                    Next
                    ffv.ShowDialog(Me)
                End Using
            End If
        End If


    End Sub

    Private Sub SetRandomStore(ByVal oListView As UltraListViewItem, ByVal Database As Ellerix.TORRADORCommon.EllerixADHelperClass.EllerixADHelper.Ex2010Database)
        Dim mSelection As Ellerix.TORRADORCommon.DomainObjects.MigrationSelection
        mSelection = oListView.Tag

        Using dirEntry As DirectoryEntry = Ellerix.CommonClasses.LDAP.Common.GetDirectoryEntry(migrationPack.TargetEnvironment.DomainController.DomainControllerName & ":" & migrationPack.TargetEnvironment.DomainController.LdapPort, migrationPack.TargetEnvironment.DomainController.Domain & "\" & migrationPack.TargetEnvironment.DomainController.UserName, migrationPack.TargetEnvironment.DomainController.Password, Database.Dn)

            Dim _TargetMailStore As New Ellerix.TORRADORCommon.EllerixADHelperClass.EllerixADHelper.EXStore

            ' The store record is marked online and installed without reading either value from
            ' the directory.
            _TargetMailStore.DistinguishedName = Database.Dn
            _TargetMailStore.LegacyExchangeDN = Database.LegDN
            _TargetMailStore.Name = Database.Name
            _TargetMailStore.DatabaseOffline = False
            _TargetMailStore.Installed = True
            ' The three quota attributes are mapped to warning (mDBStorageQuota), send/receive
            ' (mDBOverHardQuotaLimit) and send (mDBOverQuotaLimit) limits.
            _TargetMailStore.IssueWarningLimitKB = Ellerix.TORRADORCommon.EllerixADHelperClass.GetInt32Prop(dirEntry, "mDBStorageQuota")
            _TargetMailStore.ProhibitSendAndReceiveLimitKB = Ellerix.TORRADORCommon.EllerixADHelperClass.GetInt32Prop(dirEntry, "mDBOverHardQuotaLimit")
            _TargetMailStore.ProhibitSendLimitKB = Ellerix.TORRADORCommon.EllerixADHelperClass.GetInt32Prop(dirEntry, "mDBOverQuotaLimit")
            _TargetMailStore.DirectoryEntry = dirEntry

            ' The assignment only happens when the item's SourceDN column equals the selection's
            ' source DN. Otherwise the selection stays Unassigned, and only the store is
            ' registered below.
            If oListView.SubItems("SourceDN").Value = mSelection.SourceRecipient.DN Then
                Dim SysMBxDetails As Ellerix.CommonClasses.LDAP.Utilities.SystemMailboxDetails = Ellerix.CommonClasses.LDAP.Utilities.SystemMailboxDetailsFromDatabase(dirEntry, migrationPack.IsOffice365BasedTarget)

                If SysMBxDetails.HadError Then
                    ' Throwing here happens before the state is set to Assigned, so a failed
                    ' lookup leaves the user Unassigned and counted as a failure by the caller.
                    Throw (SysMBxDetails.Lasterror)
                End If

                ' The system-mailbox server's network address is resolved to an FQDN and stored
                ' along with the other system-mailbox values as named additional properties on the
                ' target recipient.
                mSelection.TargetRecipient.AdditionalProperties.Item("TargetSysMbxServer") = Ellerix.CommonClasses.LDAP.Common.GetFQDNFromNetworkAddress(SysMBxDetails.SystemMailboxServer)
                mSelection.TargetRecipient.AdditionalProperties.Item("TargetSysMbxDN") = SysMBxDetails.SystemMailboxLegDn
                mSelection.TargetRecipient.AdditionalProperties.Item("TargetSysMbxServerDN") = SysMBxDetails.SystemMailboxServerLegDN
                mSelection.TargetRecipient.AdditionalProperties.Item("TargetSysMbxServerSite") = SysMBxDetails.SystemMailboxServerSite
                mSelection.TargetRecipient.AdditionalProperties.Item("TargetSysMbxServerDistinguishedName") = SysMBxDetails.SystemMailboxServerDistinguishedName
                mSelection.TargetRecipient.AdditionalProperties.Item("TargetSysMbxDatabaseDistinguishedName") = SysMBxDetails.SystemMailboxDatabaseDistinguishedName
                SysMBxDetails = Nothing

                mSelection.MailboxMergeState = Ellerix.TORRADORCommon.EnumAndConstant.MailboxState.Assigned
                ' The names are derived from the database; for example, database DB01 on server
                ' EX1 gives "CN=DB01" and the storage group "CN=All Databases on EX1".
                mSelection.TargetRecipient.TargetMailStore = "CN=" & Database.Name
                mSelection.TargetRecipient.TargetMailStoreDN = Database.Dn
                mSelection.TargetRecipient.TargetServerName = Database.Server
                mSelection.TargetRecipient.TargetStorageGroup = "CN=All Databases on " & Database.Server
                ' Server addresses are cached on the database object. Later items assigned to the
                ' same database reuse them instead of binding to the server again.
                If Database.TargetServerAddresses Is Nothing Then
                    ' Binds to the first value of msExchOwningServer, which is read as the owning
                    ' server's DN.
                    Using direntryServer As DirectoryEntry = Ellerix.CommonClasses.LDAP.Common.GetDirectoryEntry(migrationPack.TargetEnvironment.DomainController.DomainControllerName & ":" & migrationPack.TargetEnvironment.DomainController.LdapPort, migrationPack.TargetEnvironment.DomainController.Domain & "\" & migrationPack.TargetEnvironment.DomainController.UserName, migrationPack.TargetEnvironment.DomainController.Password, dirEntry.Properties("msExchOwningServer")(0))
                        If direntryServer.Properties.Contains("networkAddress") = True Then
                            ' The array is sized to the number of networkAddress values. If the
                            ' attribute is absent, nothing is set and the cache stays Nothing, so
                            ' the next item queries again.
                            mSelection.TargetRecipient.TargetServeraddresses = New String(direntryServer.Properties("networkAddress").Count - 1) {}
                            direntryServer.Properties("networkAddress").CopyTo(mSelection.TargetRecipient.TargetServeraddresses, 0)
                            Database.TargetServerAddresses = mSelection.TargetRecipient.TargetServeraddresses
                        End If
                    End Using
                Else
                    mSelection.TargetRecipient.TargetServeraddresses = Database.TargetServerAddresses
                End If
            End If

            ' Stores are matched by Name; an ArgumentException from Add is also treated as the
            ' store already being present.
            If Not migrationPack.TargetEnvironment.ExchangeOrgInfo.ExchangeTargetDatabases.Any(Function(x) x.Name = _TargetMailStore.Name) Then
                Try
                    migrationPack.TargetEnvironment.ExchangeOrgInfo.ExchangeTargetDatabases.Add(_TargetMailStore)
                Catch ex As ArgumentException
                    'The database is already in the list no need to do it again
                End Try
            End If

        End Using
    End Sub


    ''' <summary>
    ''' Opens the CAS selector against the source directory's RootDSE. Unless it is cancelled, the
    ''' handler recomputes whether the "exclusions exist" label should show.
    ''' </summary>
    Private Sub btnManageSourceCASExclusions_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnManageSourceCASExclusions.Click
        ' The port is converted through CInt and CStr before being joined as "server:port".
        If frmCASSelector.ShowDialog(Me, Ellerix.CommonClasses.LDAP.Common.GetDirectoryEntry(String.Concat(credsSourceAD.Server, ":", CStr(CInt(credsSourceAD.Port))), String.Concat(credsSourceAD.Domain, "\", credsSourceAD.Username), credsSourceAD.Password, "/RootDSE"), migrationPack.MigrationType.SourceExchangeVersion) <> DialogResult.Cancel Then
            ' The label is hidden first and shown again only if one of the checks below finds an
            ' exclusion.
            lblSourceCASExclusionsExist.Hide()
            Using settings As New Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings(migrationPack.SourceEnvironment.DomainController.GetDirObject(False))
                Dim serverVersion As Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings.Utility.ExServerVersion
                ' The settings product is looked up by the running process's product name, and
                ' this host's CAS container is used.
                Dim hostname As Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings.CASLoadBalancingContainer = settings.Products.Product(Diagnostics.Process.GetCurrentProcess.MainModule.FileVersionInfo.ProductName).ThisHost.CASContainer
                ' Maps the migration's Exchange version onto the settings library's version enum,
                ' so only CAS entries of the same version are checked.
                Select Case migrationPack.MigrationType.SourceExchangeVersion
                    Case Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.exchange2003
                        serverVersion = Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings.Utility.ExServerVersion.Exchange2003
                    Case Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.exchange2007
                        serverVersion = Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings.Utility.ExServerVersion.Exchange2007
                    Case Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.exchange2010
                        serverVersion = Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings.Utility.ExServerVersion.Exchange2010
                    Case Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.exchange2013
                        serverVersion = Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings.Utility.ExServerVersion.Exchange2013
                    Case Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.exchange2016
                        serverVersion = Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings.Utility.ExServerVersion.Exchange2016
                    Case Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.exchange2019
                        serverVersion = Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings.Utility.ExServerVersion.Exchange2019
                    Case Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.exchangeSE
                        serverVersion = Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings.Utility.ExServerVersion.ExchangeSE
                    Case Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.ExchangeOnline
                        serverVersion = Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings.Utility.ExServerVersion.ExchangeOnline
                    Case Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.Exchange2010SP2orhigher
                End Select
                ' The first matching CAS whose "excluded" setting equals Boolean.TrueString shows
                ' the label and ends the scan.
                For Each excludedServer As Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings.CASLoadBalancedEntry In hostname.AllCASs.Where(Function(ser) ser.Version = serverVersion)
                    If excludedServer.Settings.Value("excluded") = Boolean.TrueString Then
                        lblSourceCASExclusionsExist.Show()
                        Exit For
                    End If
                Next
                If hostname.CertificateNamesContainer.AllExcludedNames.Length <> 0 Then
                    ' Excluded certificate names count only for versions whose enum name ends in
                    ' 2013, 2016 or 2019; for example, "exchange2016" matches, while
                    ' "exchange2010" and "exchangeSE" do not.
                    If Regex.IsMatch(migrationPack.MigrationType.SourceExchangeVersion.ToString, "201[369]$") Then
                        lblSourceCASExclusionsExist.Show()
                    End If
                End If

            End Using
        End If
    End Sub
    ''' <summary>
    ''' Same logic as the source handler, but it uses the target credentials, target domain
    ''' controller, target version and target label.
    ''' </summary>
    Private Sub btnManageTargetCASExclusions_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnManageTargetCASExclusions.Click
        If frmCASSelector.ShowDialog(Me, Ellerix.CommonClasses.LDAP.Common.GetDirectoryEntry(String.Concat(credsTargetAD.Server, ":", CStr(CInt(credsTargetAD.Port))), String.Concat(credsTargetAD.Domain, "\", credsTargetAD.Username), credsTargetAD.Password, "/RootDSE"), migrationPack.MigrationType.TargetExchangeVersion) <> DialogResult.Cancel Then
            lblTargetCASExclusionsExist.Hide()

            Using settings As New Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings(migrationPack.TargetEnvironment.DomainController.GetDirObject(False))
                Dim serverVersion As Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings.Utility.ExServerVersion
                Dim hostname As Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings.CASLoadBalancingContainer = settings.Products.Product(Diagnostics.Process.GetCurrentProcess.MainModule.FileVersionInfo.ProductName).ThisHost.CASContainer
                Select Case migrationPack.MigrationType.TargetExchangeVersion
                    Case Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.exchange2003
                        serverVersion = Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings.Utility.ExServerVersion.Exchange2003
                    Case Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.exchange2007
                        serverVersion = Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings.Utility.ExServerVersion.Exchange2007
                    Case Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.exchange2010
                        serverVersion = Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings.Utility.ExServerVersion.Exchange2010
                    Case Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.exchange2013
                        serverVersion = Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings.Utility.ExServerVersion.Exchange2013
                    Case Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.exchange2016
                        serverVersion = Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings.Utility.ExServerVersion.Exchange2016
                    Case Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.exchange2019
                        serverVersion = Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings.Utility.ExServerVersion.Exchange2019
                    Case Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.exchangeSE
                        serverVersion = Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings.Utility.ExServerVersion.ExchangeSE
                    Case Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.ExchangeOnline
                        serverVersion = Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings.Utility.ExServerVersion.ExchangeOnline
                    Case Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.Exchange2010SP2orhigher
                End Select

                For Each excludedServer As Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings.CASLoadBalancedEntry In hostname.AllCASs.Where(Function(ser) ser.Version = serverVersion)
                    If excludedServer.Settings.Value("excluded") = Boolean.TrueString Then
                        lblTargetCASExclusionsExist.Show()
                        Exit For
                    End If
                Next
                If hostname.CertificateNamesContainer.AllExcludedNames.Length <> 0 Then
                    If Regex.IsMatch(migrationPack.MigrationType.TargetExchangeVersion.ToString, "201[369]$") Then
                        lblTargetCASExclusionsExist.Show()
                    End If
                End If
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Repaints the whole form on every text change so the new task text is drawn at once.
    ''' </summary>
    Private Sub lblcurrentTask_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblcurrentTask.TextChanged
        Me.Refresh()

    End Sub

    ''' <summary>
    ''' MAPI is uninitialized and the connecting results are flagged as reviewed before the console
    ''' starts.
    ''' </summary>
    Private Sub btnStartMigration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStartMigration.Click
        Mapi.NET.Utils.Utils.Uninitialize(True)
        connectingResultsReviewed = True
        StartMigrationConsole(False)
    End Sub

    ''' <summary>
    ''' Cancellation only sets cancelMapiTests. The button is disabled and relabelled so it cannot
    ''' be requested twice while the running tests finish.
    ''' </summary>
    Private Sub btnCancelTests_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancelTests.Click
        Dim ReturnCode As DialogResult
        ReturnCode = KryptonMessageBox.Show(Me, "If you cancel the tests they will have to be run again from the beginning.  Are you sure you want to cancel? " & vbCrLf & vbCrLf & "Also, it may take a minute or so for the thread to finish, especially if a server is down. You'll be able to move back or next after the thread exits.", "Confirm Cancel", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If ReturnCode = DialogResult.Yes Then
            cancelMapiTests = True
            btnCancelTests.Text = "Cancel Requested"
            btnCancelTests.Enabled = False
        End If
    End Sub


    ''' <summary>
    ''' Starts the document through the shell and silently ignores any failure to open it.
    ''' </summary>
    Private Sub UltraFormattedLinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As Infragistics.Win.FormattedLinkLabel.LinkClickedEventArgs)
        Try
            System.Diagnostics.Process.Start("http://download.example/docs/profilemanager.pdf")
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Clears the post-mailbox script engine, file and parameters and unchecks both its wait and
    ''' run options.
    ''' </summary>
    Private Sub lblClearPostMailboxScriptValues_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblClearPostMailboxScriptValues.LinkClicked
        txtPostScriptEngine.OptionValue = String.Empty
        txtPostScriptFile.OptionValue = String.Empty
        txtPostScriptParameters.OptionValue = String.Empty
        chkWaitforPostScript.Checked = False
        chkRunPostScript.Checked = False
    End Sub

    Private Sub lblClearPreMailboxScriptValues_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblClearPreMailboxScriptValues.LinkClicked
        txtPreScriptEngine.OptionValue = String.Empty
        txtPreScriptFile.OptionValue = String.Empty
        txtPreScriptParameters.OptionValue = String.Empty
        chkWaitForPreScripting.Checked = False
        chkRunPreScript.Checked = False
    End Sub

    ''' <summary>
    ''' The pre-batch script has no wait option, so only its run checkbox is cleared.
    ''' </summary>
    Private Sub lblClearPreBatchScriptValues_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblClearPreBatchScriptValues.LinkClicked
        txtprebatchscriptEngine.OptionValue = String.Empty
        txtprebatchScriptParameters.OptionValue = String.Empty
        txtprebatchscriptScriptFile.OptionValue = String.Empty
        chkrunprebatchscript.Checked = False
    End Sub

    ''' <summary>
    ''' Lets the user pick a pre-batch script file, stores it, and tries to fill in the program that
    ''' opens it as the script engine.
    ''' </summary>
    Private Sub butprebatchscriptfile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butprebatchscriptfile.Click
        Dim FileName As String = GetFileNameFromOpenFileDialog()
        Dim ScriptOrExecuteableFileEngine As String

        ' A Nothing or empty file name leaves every field unchanged.
        If FileName IsNot Nothing AndAlso FileName <> String.Empty Then
            ' The extension is taken from the last dot onward; for example, "run.ps1" gives
            ' ".ps1", and a name with no dot gives an empty string.
            Dim FileNameExtension As String = If(FileName.LastIndexOf(".") >= 0, FileName.Substring(FileName.LastIndexOf(".")), String.Empty)
            'This check is needed only in the case of Non Executable/Script Applications
            If FileNameExtension.ToUpper.Equals(".DOC") _
            Or FileNameExtension.ToUpper.Equals(".XLS") _
            Or FileNameExtension.ToUpper.Equals(".PPT") _
            Or FileNameExtension.ToUpper.Equals(".PDF") _
            Or FileNameExtension.ToUpper.Equals(".XML") _
            Or FileNameExtension.ToUpper.Equals(".WP") _
            Or FileNameExtension.ToUpper.Equals(".MDB") _
            Or FileNameExtension.ToUpper.Equals(".MPP") Then

                ' The comparison is case-insensitive through ToUpper but matches exact extensions,
                ' so ".docx" (".DOCX") is not rejected.
                MessageBox.Show("Selected file is not in supported format", "Invalid file format", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                ' The file is stored before the engine lookup, so it stays set even when the
                ' lookup fails below.
                txtprebatchscriptScriptFile.OptionValue = FileName
                Try
                    ScriptOrExecuteableFileEngine = Ellerix.TORRADORCommon.NativeMethods.FindExecutable(FileName)
                Catch ex As Ellerix.TORRADORCommon.ExceptionHandling.TorradorException
                    MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End Try
                ' An empty engine result leaves the engine field and run checkbox as they were.
                If ScriptOrExecuteableFileEngine <> String.Empty Then
                    ' The final character of the returned path is dropped before validation; for
                    ' example, a 30-character result becomes 29 characters.
                    ScriptOrExecuteableFileEngine = ScriptOrExecuteableFileEngine.Remove(ScriptOrExecuteableFileEngine.Length - 1, 1)
                    If Ellerix.TORRADORCommon.HelperClass.IsPathValid(ScriptOrExecuteableFileEngine) = True Then
                        txtprebatchscriptEngine.OptionValue = ScriptOrExecuteableFileEngine
                        chkrunprebatchscript.Checked = True
                        chkrunprebatchscript.Enabled = True

                    Else
                        MessageBox.Show(Ellerix.TORRADORCommon.EnumAndConstant.UnableToFindScriptApplication, "Unable to find script engine", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ' When the engine path is not valid, the engine box is enabled so the user
                        ' can enter it by hand.
                        txtprebatchscriptEngine.Enabled = True
                        Exit Sub
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs on the worker's thread: it records the start time and then hands the worker itself and
    ''' the target tenant credentials to the collection routine.
    ''' </summary>
    Private Sub BgwOffice365UserCollection_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BgwOffice365UserCollection.DoWork
        Office365DataStartTime = Now   ''Capture the start time of retrieving Office365 Data
        ' A thread's Name can be set only once, so it is assigned only while still unnamed.
        If System.Threading.Thread.CurrentThread.Name Is Nothing Then System.Threading.Thread.CurrentThread.Name = "Office365_DataCollection"
        DoTargetOffice365TenantCollection(DirectCast(sender, System.ComponentModel.BackgroundWorker), credsTargetOffice365.Account, credsTargetOffice365.Password)
    End Sub

End Class
