' Code-behind for the migration wizard form, covering five areas: a background update check,
' dry-run switching, the notification email list, assorted option handlers, and automatic
' assignment of unassigned users to mailbox databases. CheckForUpdates runs with a
' BackgroundWorker and hands any update data to the ProgressChanged handler, which compares
' versions and may exit the application. The email handlers keep _listOfEmailAddressesToSendTo as
' the source of truth and rebuild the list view from it. ButAutoAssignExchangeDatabase_Click
' checks the selection, lets the user pick databases, then calls SetRandomStore for each selected
' item and shows any failures afterwards.
Imports System.ComponentModel
Imports System.DirectoryServices
Imports Infragistics.Win.UltraWinListView
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.EnumAndConstant
Imports Ellerix.TORRADORCommon.EllerixADHelperClass.EllerixADHelper
Imports Ellerix.CommonClasses.LDAP.Common

Partial Public Class FormMigration
    Inherits Form

    ''' <summary>
    ''' Receives the update data that CheckForUpdates reports, on the thread that created the
    ''' worker, so controls and dialogs can be touched here directly.
    ''' </summary>
    Private Sub BGwCheckForUpdates_ProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs) Handles BGwCheckForUpdates.ProgressChanged
        ' The value 12 is used as a message code shared with CheckForUpdates rather than as a real
        ' percentage; other progress values are ignored by this branch.
        If e.ProgressPercentage = 12 Then
            If e.UserState IsNot Nothing Then
                Dim UpdateData As Hashtable = CType(e.UserState, Hashtable)
                ' Both version strings must contain a dot before they are parsed as Version
                ' objects; otherwise the update check is silently dropped.
                If Not String.IsNullOrEmpty(lblFileVersion.Text) AndAlso lblFileVersion.Text.Contains(".") AndAlso UpdateData.Item("Version").ToString.Contains(".") Then
                    Dim InstalledVersion As Version = New Version(lblFileVersion.Text.Trim())
                    Dim AvailableVersion As Version = New Version(UpdateData.Item("Version").ToString.Trim())
                    Dim ShowUpdate As Boolean = False

                    ' Version comparison is numeric per component. For example, installed 2.1.0
                    ' against available 2.10.0 compares 1 with 10, so the update is offered,
                    ' whereas a plain string comparison would not see it as newer.
                    If InstalledVersion.CompareTo(AvailableVersion) < 0 Then
                        ShowUpdate = True
                    End If

                    If ShowUpdate Then
                        'Show Update Dialog
                        If UpdateData.ContainsKey("DownloadURL") Then
                            ' If the data has no download key, DownloadUrl keeps whatever value it
                            ' already held, and the scheme check below then decides whether
                            ' anything is opened.
                            DownloadUrl = UpdateData.Item("DownloadURL").ToString
                        End If

                        Dim Updater As New UpdateDialog
                        Updater.UpdateData = UpdateData
                        Updater.InstalledVersion = lblFileVersion.Text.Trim()

                        ' The application only exits when the user answers Yes and the URL passes
                        ' the check below. Any other answer leaves the form running.
                        If Updater.ShowDialog(Me) = Windows.Forms.DialogResult.Yes Then
                            Dim DownloadUri As Uri = Nothing
                            ' Only absolute http or https addresses are handed to Process.Start.
                            ' Any other or unparsable value does nothing, and the application
                            ' keeps running.
                            If Uri.TryCreate(DownloadUrl, UriKind.Absolute, DownloadUri) AndAlso
                                (DownloadUri.Scheme = Uri.UriSchemeHttp OrElse DownloadUri.Scheme = Uri.UriSchemeHttps) Then
                                Process.Start(DownloadUri.AbsoluteUri)
                                ' The flag is cleared before Application.Exit so the close path
                                ' that reads _PromptFormClose sees it already set to False.
                                _PromptFormClose = False
                                Application.Exit()
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Meant to run on the worker thread. Any exception, including one from the remote lookup, is
    ''' swallowed, so a failed check simply produces no report.
    ''' </summary>
    Private Sub CheckForUpdates(ByVal Bgw As BackgroundWorker)
        Try
            ' The version label is read through Me.Invoke because a control's properties must be
            ' accessed on the thread that created it.
            Dim UpdateData As Hashtable = HelperClass.CheckForUpdates("https://downloads.example/products/updates/CurrentPMSEVersion.txt", CStr(Me.Invoke(New Func(Of String)(Function() lblFileVersion.Text))))
            If UpdateData IsNot Nothing AndAlso UpdateData.ContainsKey("Version") Then
                ' Data is reported only when it carries a Version key, which the ProgressChanged
                ' handler relies on when it reads Item("Version").
                Bgw.ReportProgress(12, UpdateData)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the dry-run switch, its indicator, its sub-options and the migration settings in step.
    ''' It is called from the checkbox handler.
    ''' </summary>
    Private Sub DoDryRunUI()
        If chkDryRun.Checked Then
            migrationPack.IsDryRunMode = True
            lblDryRun.Visible = True
            gbDryRun.Enabled = True
            ChkDryRun_ExcludeEmailPols.Enabled = True
            chkDryRun_HidefromAB.Enabled = True
            ChkDryRun_UniqueEmails.Enabled = True
            ' Turning dry run on forces the coexistence choice back to the first option and clears
            ' IsCoexistence, so the two modes are never both set. Turning dry run off does not
            ' restore the earlier coexistence choice.
            rdoCoexistoptions.CheckedIndex = 0
            migrationPack.UISettings.UICOExistenceSettings.IsCoexistence = False
        Else
            ' Turning dry run off disables its sub-options but leaves their checked state as it
            ' was.
            migrationPack.IsDryRunMode = False
            lblDryRun.Visible = False
            gbDryRun.Enabled = False
            migrationPack.IsDryRunMode = False
            ChkDryRun_ExcludeEmailPols.Enabled = False
            chkDryRun_HidefromAB.Enabled = False
            ChkDryRun_UniqueEmails.Enabled = False
        End If
    End Sub

    Private Sub chkDryRun_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkDryRun.CheckedChanged
        DoDryRunUI()
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Try
            Dim p As Process = Process.Start("http://downloads.example/docs/drm.pdf")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Adds the address entered in the dialog only when the dialog returns OK and the address is
    ''' not already in the list, so duplicates are never stored.
    ''' </summary>
    Private Sub cmdAddEmailAddress_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAddEmailAddress.Click
        Using myForm As New FrmNewEmailAddress
            If myForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                If Not _listOfEmailAddressesToSendTo.Contains(myForm.EmailAddress) Then
                    _listOfEmailAddressesToSendTo.Add(myForm.EmailAddress)
                    FillEmailList()
                End If
            End If
        End Using
    End Sub


    ''' <summary>
    ''' Rebuilds the list view from _listOfEmailAddressesToSendTo. BeginUpdate and EndUpdate bracket
    ''' the rebuild so the control redraws once.
    ''' </summary>
    Private Sub FillEmailList()
        lvEmailAddresses.BeginUpdate()
        lvEmailAddresses.Items.Clear()
        For Each myEMailAddress As String In _listOfEmailAddressesToSendTo
            lvEmailAddresses.Items.Add(myEMailAddress)
        Next
        lvEmailAddresses.EndUpdate()
        ' Rebuilding the list drops any selection, so Remove is disabled until the user clicks a
        ' single item again.
        cmdRemoveEmail.Enabled = False
        ' Test is enabled only when at least one address exists. For example, removing the last of
        ' one address leaves a count of 0 and disables it.
        If _listOfEmailAddressesToSendTo.Count = 0 Then
            cmdTestEmail.Enabled = False
        Else
            cmdTestEmail.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Remove is enabled only when exactly one item is selected after the click; zero or several
    ''' selected items keep it disabled.
    ''' </summary>
    Private Sub lvEmailAddresses_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles lvEmailAddresses.MouseClick
        If lvEmailAddresses.SelectedItems.Count = 1 Then
            cmdRemoveEmail.Enabled = True
        Else
            cmdRemoveEmail.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The selection is checked again here because Remove may still be enabled when the selection
    ''' no longer holds exactly one item.
    ''' </summary>
    Private Sub cmdRemoveEmail_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdRemoveEmail.Click
        If lvEmailAddresses.SelectedItems.Count <> 1 Then
            cmdRemoveEmail.Enabled = False
            Exit Sub
        End If
        ' The address is removed by its displayed text, which matches the list entry because
        ' FillEmailList adds each address verbatim.
        If _listOfEmailAddressesToSendTo.Contains(lvEmailAddresses.SelectedItems(0).Text) Then
            _listOfEmailAddressesToSendTo.Remove(lvEmailAddresses.SelectedItems(0).Text)
            FillEmailList()
        End If
    End Sub

    ''' <summary>
    ''' Guards against an empty list because ChkSendNotications_CheckedChanged enables this button
    ''' without checking the count.
    ''' </summary>
    Private Sub cmdTestEmail_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdTestEmail.Click
        If _listOfEmailAddressesToSendTo.Count = 0 Then
            cmdTestEmail.Enabled = False
            Exit Sub
        End If

        Try
            ' Fills the "{{0}}" placeholder in the HTML body resource with a description of who
            ' enabled notifications, from which host, and what the messages are for.
            Dim Message As String = My.Resources.HTML_BODY.Replace("{{0}}", "The administrator " & My.Application.ExecutingUserDomain & "\" & My.Application.ExecutingUser & " on host " & My.Computer.Name & " has setup automatic Status Notification Settings." & _
            "<br/><br/>" & _
            "With Status Notification Settings enabled, the Ellerix Migration Suite for Exchange will automatically send you migration status messages at regular intervals which allows you to track the progress of migration activities without the need to physically monitor the migration console." & _
            "<br/><br/>" & _
            "If you believe you should not be included in this distribution please notify the email administrator.")

            MsgBox("A test email has been sent to the list of email addresses provided. Please verify receipt.", MsgBoxStyle.Information, "Message sent!")
        Catch ex As Exception
            ' When the failure wraps an inner exception, its full text is appended to the message
            ' shown to the user; otherwise only the generic explanation is shown.
            If ex.InnerException IsNot Nothing Then
                MsgBox("The test message has failed. This feature requires Internet access from this host in order to function. Messages are sent secure to the Ellerix private cloud and then distributed to email recipients. The error was: " & ex.InnerException.ToString, MsgBoxStyle.Critical, "Email test failed")
            Else
                MsgBox("The test message has failed. This feature requires Internet access from this host in order to function. Messages are sent secure to the Ellerix private cloud and then distributed to email recipients.", MsgBoxStyle.Critical, "Email test failed")
            End If
        End Try
        Exit Sub

    End Sub


    ''' <summary>
    ''' Enables or disables the notification controls together. Remove always starts disabled
    ''' because it depends on a single list selection.
    ''' </summary>
    Private Sub ChkSendNotications_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ChkSendNotications.CheckedChanged
        If ChkSendNotications.Checked = True Then
            NumNotifyEveryXMins.Enabled = True
            cmdAddEmailAddress.Enabled = True
            cmdRemoveEmail.Enabled = False
            ' Test is enabled even when no addresses are listed; cmdTestEmail_Click handles that
            ' case by disabling itself and returning.
            cmdTestEmail.Enabled = True
        Else
            NumNotifyEveryXMins.Enabled = False
            cmdAddEmailAddress.Enabled = False
            cmdRemoveEmail.Enabled = False
            cmdTestEmail.Enabled = False
        End If
    End Sub

    Private Sub UltraTab_Wizard_ActiveTabChanging(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTabControl.ActiveTabChangingEventArgs) Handles UltraTab_Wizard.ActiveTabChanging
        ' Every tab switch, whether by the user or by code, is cancelled unless AllowTabChange is
        ' True, so wizard navigation has to set that flag before it changes the active tab.
        If Not AllowTabChange Then
            e.Cancel = True
        End If
    End Sub
    Private Sub RdoUseThisCas_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RdoUseThisCas.CheckedChanged
        txtCasArrayName.Enabled = RdoUseThisCas.Checked
    End Sub

    Private Sub chkIntraOrgMigration_CheckStateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkIntraOrgMigration.CheckStateChanged
        DoIntaorgUIWork()
    End Sub

    Private Sub LinkLabel2_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked, LinkLabel3.LinkClicked, LinkLabel5.LinkClicked, LinkLabel7.LinkClicked, LinkLabel6.LinkClicked
        Try
            Dim p As Process = Process.Start("http://downloads.example/Docs/Ellerix-Cached-Credential-Manger.pdf")
        Catch ex As Exception

        End Try
    End Sub

    Private Sub LinkLabel4_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
    End Sub

    Private Sub lnk365Account_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
        Try
            Dim p As Process = Process.Start("https://portal.microsoftonline.com")
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The setting is read again after the dialog closes so the indicator label reflects whatever
    ''' the dialog saved.
    ''' </summary>
    Private Sub btnCustomMessageTypeExclusions_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCustomMessageTypeExclusions.Click
        Using myForm As New frmMessageClassExclusions
            myForm.ShowDialog(Me)
        End Using

        ' A missing setting and an empty array are treated the same way: both hide the "exclusions
        ' in use" label.
        Dim ExcludedMessageClasses As String() = CType(HelperClass.ObtainAppSetting("MessageClassesToIgnore", HelperClass.AppSettingType.MSS, "Control", False, ""), String())
        If ExcludedMessageClasses Is Nothing OrElse ExcludedMessageClasses.Length = 0 Then
            lblMessageClassExclusionsAreInUse.Hide()
        Else
            lblMessageClassExclusionsAreInUse.Show()
        End If
    End Sub

    Private Sub btnShowConfigEditor_Click(sender As Object, e As EventArgs) Handles btnShowConfigEditor.Click
        Try
            If Me.chkUseProfileManager.Checked Then
                ' The editor receives the folder that contains the control file, not the file path
                ' itself.
                If txtProfileControlFileLocation.Text <> "" Then
                    Me.ShowProfileConfigUI((System.IO.Path.GetDirectoryName(txtProfileControlFileLocation.Text)), False, True)
                Else
                    MsgBox("You must provide a profile control file location in order to use the Profile Config Editor", MsgBoxStyle.Exclamation, "Missing control file location")
                End If
            Else
                MsgBox("You must enable the Use Profile Manager Feature prior to trying to use the Profile Config Editor.", MsgBoxStyle.Exclamation, "Feature not enabled")
            End If
        Catch ex As Exception
            MsgBox("Error launching the Profile Config Editor. The error was: " & ex.ToString, MsgBoxStyle.Critical, "Error")
            Exit Sub
        End Try
    End Sub

    Private Sub chkApplyLanguageSettingToBatch_CheckedChanged(sender As Object, e As EventArgs) Handles chkApplyLanguageSettingToBatch.CheckedChanged
        ' The checkbox both enables the language panel and writes the flag straight into the
        ' target general settings, so the settings always mirror the control.
        pnlEx2013LanguageSettings.Enabled = chkApplyLanguageSettingToBatch.Checked
        migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.ExchApplyLanguageToBatch = chkApplyLanguageSettingToBatch.Checked
    End Sub

    Private Sub chkUseExch2013LanguageMappingFile_CheckedChanged(sender As Object, e As EventArgs) Handles chkUseExch2013LanguageMappingFile.CheckedChanged
        txtExch2013LanguageMappingFile.Enabled = chkUseExch2013LanguageMappingFile.Checked
        migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.Exch2013UseLanguageMappingFile = chkUseExch2013LanguageMappingFile.Checked
    End Sub

    Private Sub btnExch2013LanguageMappingFile_Click(sender As Object, e As EventArgs) Handles btnExch2013LanguageMappingFile.Click
        Dim myOpenFileDialog As OpenFileDialog = New OpenFileDialog
        myOpenFileDialog.Title = "Select a Language Mapping File"
        myOpenFileDialog.AddExtension = True
        myOpenFileDialog.AutoUpgradeEnabled = True
        myOpenFileDialog.CheckFileExists = True
        myOpenFileDialog.CheckPathExists = True
        myOpenFileDialog.DefaultExt = ".lang"
        myOpenFileDialog.DereferenceLinks = True
        myOpenFileDialog.Filter = "Language Mapping Files (*.lang)|*.lang|All files (*.*)|*.*"
        myOpenFileDialog.FilterIndex = 0
        myOpenFileDialog.Multiselect = False
        ' The chosen path is written to the text box and to the settings only on OK; a cancelled
        ' dialog leaves both unchanged.
        If myOpenFileDialog.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            txtExch2013LanguageMappingFile.Text = myOpenFileDialog.FileName
            migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.Exch2013LanguageMappingFile = txtExch2013LanguageMappingFile.Text
        End If
        myOpenFileDialog.Dispose()
        myOpenFileDialog = Nothing
    End Sub

    Private Sub cboExch2013Languages_BeforeDropDown(sender As Object, e As CancelEventArgs) Handles cboExch2013Languages.BeforeDropDown
    End Sub

    Private Sub cboExch2013Languages_SelectionChanged(sender As Object, e As EventArgs) Handles cboExch2013Languages.SelectionChanged
        migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.ExchSelectedBatchLanguage = cboExch2013Languages.SelectedItem.DataValue.ToString
    End Sub

    Private Sub lblMsExchUserCulture_Click(sender As Object, e As EventArgs) Handles lblMsExchUserCulture.LinkClicked
        Try
            Dim p As Process = Process.Start("http://blogs.technet.com/b/exchange/archive/2009/01/28/3406832.aspx")
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "Error")
        End Try
    End Sub

    Private Sub txtProfileControlFileLocation_TextChanged(sender As Object, e As EventArgs) Handles txtProfileControlFileLocation.TextChanged
        ' The editor button is enabled for any non-empty path. The click handler still checks the
        ' profile manager switch and the path itself.
        btnShowConfigEditor.Enabled = txtProfileControlFileLocation.Text.Length > 0
    End Sub

    ''' <summary>
    ''' Assigns a mailbox database to each selected user by running a fixed sequence of checks, a
    ''' database picker, the per-item assignment, a recount, and finally a failure report.
    ''' </summary>
    Private Sub ButAutoAssignExchangeDatabase_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButAutoAssignExchangeDatabase.Click

        ' A missing database collection and an empty one give the same message and stop the
        ' operation before anything else is checked.
        If _Exchange2010Databases Is Nothing Then
            MsgBox("No Exchange databases could be found using remote powershell. Make sure you have rights and try again.", MsgBoxStyle.Exclamation, "No suitable Exchange databases")
            Return
        Else
            If _Exchange2010Databases.Count = 0 Then
                MsgBox("No Exchange databases could be found using remote powershell. Make sure you have rights and try again.", MsgBoxStyle.Exclamation, "No suitable Exchange databases")
                Return
            End If
        End If

        ' At least one list item has to be selected, because only selected items are processed.
        If lstvMailStoreAssigments.SelectedItems.Count = 0 Then
            MsgBox("You must select one or more unassigned users in order to use this feature. Please select one or more unassigned users and try again.", MsgBoxStyle.Information, "No users selected")
            Exit Sub
        End If

        ' One selected user that is not Unassigned aborts the whole operation. For example, if
        ' five users are selected and one is Assigned, StateErrors becomes 1 and none of the five
        ' is changed.
        Dim StateErrors As Integer = 0
        For Each i As UltraListViewItem In lstvMailStoreAssigments.SelectedItems
            If CType(i.Tag, DomainObjects.MigrationSelection).MailboxMergeState <> EnumAndConstant.MailboxState.Unassigned Then StateErrors += 1
        Next

        ' Users in any other state have to be deselected before this feature will run.
        If StateErrors <> 0 Then
            MsgBox("This feature only works for users in the unassigned state. You have one of more users selected that are not in the unassigned state, please review your selections and try again.", MsgBoxStyle.Information, "Incorrect state")
            Exit Sub
        End If


        Dim includedDatabases As List(Of EX2010Database)

        ' The eligible database list is checked before the picker opens, so the dialog never
        ' appears with nothing to choose from.
        If GetListOf2010oRHigherDataBaseServersForAutoProvision.Count = 0 Then
            MsgBox("No suitable Exchange databases could be determined from the known list of Exchange databases. Make sure the databases are not excluded from Automatic Distribution by having 'IsSuspendedFromProvisioning' and 'IsExcludedFromInitialProvisioning' set to TRUE and try again.", MsgBoxStyle.Exclamation, "No suitable Exchange databases")
            Exit Sub
        End If

        ' The picker receives the eligible databases and the known servers. Its IncludedDataBases
        ' becomes the pool that each user's database is drawn from.
        Using myForm As New FrmAutomaticmailboxdistribution
            myForm.DbList = GetListOf2010oRHigherDataBaseServersForAutoProvision()
            myForm.ServerList = _Exchange2010Servers
            myForm.ShowDialog(Me)
            If myForm.DialogResult <> Windows.Forms.DialogResult.OK Then
                Exit Sub
            Else
                ' includedDatabases is assigned only on OK; every other dialog result returns
                ' before the loop that uses it.
                includedDatabases = myForm.IncludedDataBases
            End If
        End Using

        ' Failures are collected rather than shown one by one, so a single bad item does not stop
        ' the remaining users from being processed.
        Dim myFailedList As New List(Of FailedAutoAssign)
        WarnAboutLinkedMailboxes = True
        Dim CursorReset As Cursor = Cursor.Current

        Me.Cursor = Cursors.WaitCursor
        ' Each selected item is handled independently; an exception from selecting or applying a
        ' database affects only that item.
        For Each myItem As UltraListViewItem In lstvMailStoreAssigments.SelectedItems
            If CType(myItem.Tag, DomainObjects.MigrationSelection).MailboxMergeState = EnumAndConstant.MailboxState.Unassigned Then
                Try
                    ' SetRandomStore throws when system mailbox details cannot be read, which
                    ' lands in this Catch and leaves that user unassigned.
                    SetRandomStore(myItem, SelectNewRandomDBServerForAutoProvision(includedDatabases))
                Catch ex As Exception
                    Try
                        ' Appends the failure to UnhandledExceptions.txt in the application
                        ' folder. Errors while writing the log are ignored so the loop can
                        ' continue.
                        FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & " - " & ex.Message & vbNewLine & ex.StackTrace & vbNewLine & vbNewLine, True)
                    Catch
                    End Try

                    Try
                        ' Records the user's display name together with the exception for the
                        ' summary dialog shown after the loop.
                        myFailedList.Add(
                            New FailedAutoAssign(
                                CType(CType(myItem.Tag, DomainObjects.MigrationSelection).SourceRecipient, DomainObjects.Recipient).DisplayName, ex))
                    Catch ex1 As Exception
                        Try
                            ' Reached only if the failure record itself could not be built. The
                            ' original exception is appended to the same log file, with part of
                            ' the stack trace text replaced case-insensitively.
                            IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Diagnostics.Process.GetCurrentProcess.ProcessName & " - Current Method: FormMigration.New" & vbNewLine & vbTab & ex.Message & vbNewLine & Replace(ex.StackTrace, "Ellerix", "Application", Compare:=CompareMethod.Text) & vbNewLine & vbNewLine)
                        Catch : End Try
                    End Try
                End Try
            End If
        Next
        ' The count is taken over the whole list, not just the selection, so the summary label
        ' reflects every assigned recipient.
        Dim TotalAssigned As Integer = Me.GetMBXAssignedCount()
        lblAssignedRecipientsCount.Text = (String.Format(RecipientsAssigned, TotalAssigned))
        ' Next is enabled only when every item is assigned. For example, 40 assigned out of 40
        ' enables it, while 39 out of 40 disables it.
        If TotalAssigned = lstvMailStoreAssigments.Items.Count Then
            btnNext.Enabled = True
        Else
            btnNext.Enabled = False
        End If

        GroupMailStorreAssignmentScreen(True)

        Me.Cursor = CursorReset


        ' The failure dialog lists one line per failed user, giving the name and the exception
        ' message.
        If myFailedList IsNot Nothing AndAlso myFailedList.Count <> 0 Then
            Using FailedScreen As New FrmFailedValidation
                FailedScreen.AltDialogName = "Failed Automatic mailbox distribution items"
                FailedScreen.AltLableText = "The following list of items failed Automatic mailbox distribution"
                FailedScreen.FailedSelections = New ArrayList

                For Each Failitem In myFailedList
                    FailedScreen.FailedSelections.Add("The User " & Failitem.Name & " has failed Automatic mailbox distribution for the following reason:" & Failitem.ExMessage)
                Next
                FailedScreen.ShowDialog(Me)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Sets a randomly selected mailstore
    ''' </summary>
    Private Sub SetRandomStore(ByVal oListView As UltraListViewItem, ByVal Database As Ellerix.TORRADORCommon.EllerixADHelperClass.EllerixADHelper.Ex2010Database)
        ' The selection object stored in the list item's Tag is the object whose target recipient
        ' receives the database details below.
        Dim MigSelection As DomainObjects.MigrationSelection = CType(oListView.Tag, DomainObjects.MigrationSelection)


        Using myDatabaseEntry As DirectoryEntry = GetDirectoryEntry(migrationPack.TargetEnvironment.DomainController.DomainControllerName & ":" & _
                                    migrationPack.TargetEnvironment.DomainController.LdapPort, _
                                 migrationPack.TargetEnvironment.DomainController.Domain & "\" & _
                                  migrationPack.TargetEnvironment.DomainController.UserName, _
                                     migrationPack.TargetEnvironment.DomainController.Password, _
                                     Database.Dn)


            Dim NewStoreEx2010 As New EXStore
            ' The lambda captures NewStoreEx2010 and is evaluated only later by Any, after Name
            ' has been set, so it compares existing entries against the chosen database's name.
            Dim hasSameStoreName As New Func(Of EXStore, Boolean)(Function(xx As EXStore) xx.Name = NewStoreEx2010.Name)
            NewStoreEx2010.DistinguishedName = Database.Dn
            NewStoreEx2010.LegacyExchangeDN = Database.LegDN
            NewStoreEx2010.Name = Database.Name
            NewStoreEx2010.DatabaseOffline = CStr(False)
            NewStoreEx2010.Installed = CStr(True)
            ' Quota limits are read from the database object: mDBStorageQuota gives the warning
            ' limit, mDBOverHardQuotaLimit the send-and-receive limit, and mDBOverQuotaLimit the
            ' send limit.
            NewStoreEx2010.IssueWarningLimitKB = EllerixADHelperClass.GetInt32Prop(myDatabaseEntry, "mDBStorageQuota")
            NewStoreEx2010.ProhibitSendAndReceiveLimitKB = EllerixADHelperClass.GetInt32Prop(myDatabaseEntry, "mDBOverHardQuotaLimit")
            NewStoreEx2010.ProhibitSendLimitKB = EllerixADHelperClass.GetInt32Prop(myDatabaseEntry, "mDBOverQuotaLimit")

            NewStoreEx2010.DirectoryEntry = myDatabaseEntry

            ' The recipient is updated only when the item's SourceDN column matches the source
            ' recipient's DN. Otherwise only the organization database list below may change.
            If oListView.SubItems("SourceDN").Value = CType(MigSelection.SourceRecipient, DomainObjects.Recipient).DN Then
                Dim mySysMbxDetails As Ellerix.CommonClasses.LDAP.Utilities.SystemMailboxDetails =
                    Ellerix.CommonClasses.LDAP.Utilities.SystemMailboxDetailsFromDatabase(myDatabaseEntry, migrationPack.IsOffice365BasedTarget)

                ' The error is thrown before any recipient property or the Assigned state is set,
                ' so a failed lookup leaves the user unassigned, and the caller reports the
                ' failure.
                If mySysMbxDetails.HadError Then Throw mySysMbxDetails.Lasterror
                CType(MigSelection.TargetRecipient, DomainObjects.Recipient).AdditionalProperties.Item("TargetSysMbxServer") =
                    GetFQDNFromNetworkAddress(mySysMbxDetails.SystemMailboxServer)
                CType(MigSelection.TargetRecipient, DomainObjects.Recipient).AdditionalProperties.Item("TargetSysMbxDN") =
                    mySysMbxDetails.SystemMailboxLegDn
                CType(MigSelection.TargetRecipient, DomainObjects.Recipient).AdditionalProperties.Item("TargetSysMbxServerDN") =
                    mySysMbxDetails.SystemMailboxServerLegDN
                CType(MigSelection.TargetRecipient, DomainObjects.Recipient).AdditionalProperties.Item("TargetSysMbxServerSite") =
                    mySysMbxDetails.SystemMailboxServerSite
                CType(MigSelection.TargetRecipient, DomainObjects.Recipient).AdditionalProperties.Item("TargetSysMbxServerDistinguishedName") =
                    mySysMbxDetails.SystemMailboxServerDistinguishedName
                CType(MigSelection.TargetRecipient, DomainObjects.Recipient).AdditionalProperties.Item("TargetSysMbxDatabaseDistinguishedName") =
                    mySysMbxDetails.SystemMailboxDatabaseDistinguishedName
                mySysMbxDetails = Nothing

                ' The state becomes Assigned only after all system mailbox properties have been
                ' stored on the target recipient.
                MigSelection.MailboxMergeState = EnumAndConstant.MailboxState.Assigned
                CType(MigSelection.TargetRecipient, DomainObjects.Recipient).TargetMailStore = "CN=" & Database.Name
                CType(MigSelection.TargetRecipient, DomainObjects.Recipient).TargetMailStoreDN = Database.Dn
                CType(MigSelection.TargetRecipient, DomainObjects.Recipient).TargetServerName = Database.Server
                ' The storage group value is built as "CN=All Databases on " followed by the
                ' server name rather than being read from the directory.
                CType(MigSelection.TargetRecipient, DomainObjects.Recipient).TargetStorageGroup = "CN=All Databases on " & Database.Server

                'Since AD LDS stuff is being set here, we need to set a few TargetServeraddresses attributes.
                If Database.TargetServerAddresses Is Nothing Then
                    Using myServerObject As DirectoryEntry = GetDirectoryEntry(migrationPack.TargetEnvironment.DomainController.DomainControllerName & ":" & migrationPack.TargetEnvironment.DomainController.LdapPort,
                                                                                                  migrationPack.TargetEnvironment.DomainController.Domain & "\" & migrationPack.TargetEnvironment.DomainController.UserName,
                                                                                                  migrationPack.TargetEnvironment.DomainController.Password,
                                                                                                  CStr(myDatabaseEntry.Properties("msExchOwningServer")(0)))
                        If myServerObject.Properties.Contains("networkAddress") Then
                            ' The array is sized to the number of networkAddress values. For
                            ' example, three values give ReDim(2), which holds three elements, and
                            ' CopyTo then fills them starting at index 0.
                            ReDim CType(MigSelection.TargetRecipient, DomainObjects.Recipient).TargetServeraddresses(myServerObject.Properties("networkAddress").Count - 1)
                            myServerObject.Properties("networkAddress").CopyTo(CType(MigSelection.TargetRecipient, DomainObjects.Recipient).TargetServeraddresses, 0)
                            ' The addresses are cached on the database object, so later users
                            ' assigned to the same database reuse them without another directory
                            ' lookup. If the server has no networkAddress, nothing is cached, and
                            ' the next user queries again.
                            Database.TargetServerAddresses = CType(MigSelection.TargetRecipient, DomainObjects.Recipient).TargetServeraddresses
                        End If
                    End Using
                Else
                    ' Assigns the cached array itself, so every recipient given this database
                    ' shares one array instance.
                    CType(MigSelection.TargetRecipient, DomainObjects.Recipient).TargetServeraddresses = Database.TargetServerAddresses
                End If
            End If

            'Set the Target Exchange organization ExchangeTargetDatabases
            If migrationPack.TargetEnvironment.ExchangeOrgInfo.ExchangeTargetDatabases.Any(hasSameStoreName) = False Then
                ' A store is added only when no existing entry has the same name. An
                ' ArgumentException from Add is ignored, leaving the list as it was.
                Try
                    migrationPack.TargetEnvironment.ExchangeOrgInfo.ExchangeTargetDatabases.Add(NewStoreEx2010)
                Catch ex As ArgumentException
                End Try
            End If
        End Using
    End Sub

End Class
