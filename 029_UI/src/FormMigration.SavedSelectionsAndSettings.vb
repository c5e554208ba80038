Imports System.Drawing.Printing
Imports System.Net.Mail
Imports System.DirectoryServices
Imports System.Xml
Imports System.IO
Imports System.Collections
Imports System.ComponentModel
Imports System.Security.Principal
Imports Microsoft.Win32
Imports System.ServiceProcess

Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win.UltraWinGrid

Imports Ellerix.TORRADORAdBrowser.AdBrowser
Imports Ellerix.MigrationBase.Mapi
Imports Ellerix.TORRADORCommon
Imports EllerixAutoDiscoverHelper
Imports Ellerix.MigrationBase
Imports Ellerix.TORRADORCommon.EnumAndConstant
Imports Ellerix.TORRADORCommon.EllerixADHelperClass
Imports ElleRix.Utils.Wrapper
Imports System.Runtime.Serialization.Formatters.Binary
Imports Ellerix.TORRADORCommon.DomainObjects

Partial Public Class FormMigration
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the current source selections to a .PMSM file chosen by the user, using
    ''' BinaryFormatter; the load handler below reads the same format back.
    ''' </summary>
    Private Sub CmdSaveSourceAndTargetSelections_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butSaveSourceAndTargetSelections.Click
        Dim saveDialog As SaveFileDialog
        Dim formatter As BinaryFormatter
        Dim tempFilePath As String
        Dim packageCopy As MigrationPackage

        ' The confirmation appears only in dry-run or Office 365 mode, because the short-circuit
        ' skips MsgBox otherwise; any answer other than No goes on to save.
        If (Not migrationPack.IsDryRunMode AndAlso Not migrationPack.IsOffice365BasedTarget) OrElse MsgBox("Using this feature in Office 365 or dry run mode will save all the source selections, however, any target matching and/or database selections will be discarded. Would you like to continue and save the source selections?", MsgBoxStyle.YesNo, "Save Selections") <> MsgBoxResult.No Then
            saveDialog = New SaveFileDialog
            saveDialog.AddExtension = True
            ' The suggested file name is built from the source server: intra-org uses only the
            ' source, Office 365 adds "to Office365", and otherwise the target server is appended,
            ' e.g. "Recipient Selections dc1 to dc2.PMSM".
            If chkIntraOrgMigration.Checked Then
                saveDialog.FileName = "Recipient Selections " & credsSourceAD.Server & ".PMSM"
            ElseIf migrationPack.IsOffice365BasedTarget Then
                saveDialog.FileName = "Recipient Selections " & credsSourceAD.Server & " to Office365.PMSM"
            Else
                saveDialog.FileName = "Recipient Selections " & credsSourceAD.Server & " to " & credsTargetAD.Server & ".PMSM"
            End If
            saveDialog.DefaultExt = "PMSM"
            ' The filter text comes from a helper keyed on the OEM flag, so the dialog wording can
            ' differ in OEM builds.
            saveDialog.Filter = STR_EllerixMigrationSelectionsManifestFilesPMSMPMSM(My.Application.IsOem)
            Try
                If saveDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    formatter = New BinaryFormatter
                    ' FileMode.Create truncates an existing file, so saving over an earlier
                    ' selections file replaces it entirely.
                    Using selectionsStream As FileStream = System.IO.File.Open(saveDialog.FileName, System.IO.FileMode.Create)
                        If migrationPack.IsDryRunMode OrElse migrationPack.IsOffice365BasedTarget Then
                            ' In dry-run or Office 365 mode the package is saved to a temporary
                            ' file and loaded back, and the matching data is cleared on that
                            ' reloaded package rather than on migrationPack itself; the temp file
                            ' is deleted straight after loading.
                            tempFilePath = Path.GetTempFileName()
                            migrationPack.SaveToFile(tempFilePath)
                            packageCopy = MigrationPackage.LoadFromFile(tempFilePath)
                            System.IO.File.Delete(tempFilePath)
                            For Each selection As MigrationSelection In packageCopy.MigrationSelections
                                ' For each matched selection the match flag, every target
                                ' placement field and the merge state are reset, so the file holds
                                ' source choices only; unmatched selections are written unchanged.
                                If selection.Matched Then
                                    selection.Matched = False
                                    selection.TargetRecipient.TargetStorageGroup = String.Empty
                                    selection.TargetRecipient.TargetServerName = String.Empty
                                    selection.TargetRecipient.TargetMailStore = String.Empty
                                    selection.TargetRecipient.TargetMailStoreDN = String.Empty
                                    selection.TargetRecipient.TargetDN = String.Empty
                                    selection.MailboxMergeState = MailboxState.NotMerged
                                End If
                            Next
                            ' Only the selections collection is serialized, not the whole package,
                            ' which is what the load handler expects to cast back to
                            ' MigrationSelections.
                            formatter.Serialize(selectionsStream, packageCopy.MigrationSelections)
                        Else
                            formatter.Serialize(selectionsStream, migrationPack.MigrationSelections)
                        End If
                        selectionsStream.Flush()
                        selectionsStream.Close()
                        selectionsStream.Dispose()
                    End Using
                End If
            Catch ex As Exception
                ' Any failure while choosing, opening or serializing is shown to the user and not
                ' rethrown; a partly written file may remain on disk.
                MessageBox.Show(ex.Message, "Save source and target recipient selections", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Imports selections from a .PMSM file written by the save handler above, merges them into
    ''' migrationPack after confirmation, and rebuilds the source selections list view from the
    ''' merged result.
    ''' </summary>
    Private Sub CmdLoadSourceObjectsFromSavedSelections_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butLoadSourceObjectsFromSavedSelections.Click
        If (Not migrationPack.IsDryRunMode AndAlso Not migrationPack.IsOffice365BasedTarget) OrElse MsgBox("Using this feature in dry run mode or Office 365 will load all the source selections, however, all target matching and database selections within this file will be discarded, if any. Would you like to continue?", MsgBoxStyle.YesNo, "Unsupported Mode") <> MsgBoxResult.No Then
            Dim openDialog As New OpenFileDialog
            openDialog.InitialDirectory = _appDir
            openDialog.Filter = "PMSM files (*.PMSM)|*.PMSM"
            openDialog.FilterIndex = 1
            openDialog.RestoreDirectory = True
            Try
                If openDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Dim selectionsStream As Stream = openDialog.OpenFile()
                    ' Deserialization goes through the ExpectedTypesBinder set on the formatter,
                    ' and the result must cast to MigrationSelections.
                    Dim formatter As New BinaryFormatter With {.Binder = New ExpectedTypesBinder}
                    Dim loadedSelections As MigrationSelections = Nothing
                    Dim listItems As Infragistics.Win.UltraWinListView.UltraListViewItem()
                    Try
                        loadedSelections = CType(formatter.Deserialize(selectionsStream), MigrationSelections)
                    Catch ex As UnauthorizedAccessException
                        MessageBox.Show(ex.Message, "Access denied", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Catch ex As Exception
                        ' Any other deserialization failure, including a cast to the wrong type,
                        ' is treated as an invalid file: the stream is closed and the handler
                        ' exits before touching the package or the list view.
                        MessageBox.Show(InvalidPmsmFile, "Invalid PMSM file", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        selectionsStream.Close()
                        Exit Sub
                    End Try
                    selectionsStream.Close()
                    selectionsStream.Dispose()

                    If Not loadedSelections Is Nothing Then
                        If loadedSelections.Count <> 0 Then
                            ' In dry-run or Office 365 mode the loaded selections lose their
                            ' target matching, placement and merge state, mirroring what the save
                            ' handler strips, so files saved in normal mode still load as
                            ' source-only.
                            If migrationPack.IsDryRunMode OrElse migrationPack.IsOffice365BasedTarget Then
                                For Each selection As MigrationSelection In loadedSelections
                                    selection.Matched = False
                                    selection.TargetRecipient.TargetStorageGroup = String.Empty
                                    selection.TargetRecipient.TargetServerName = String.Empty
                                    selection.TargetRecipient.TargetMailStore = String.Empty
                                    selection.TargetRecipient.TargetMailStoreDN = String.Empty
                                    selection.TargetRecipient.TargetDN = String.Empty
                                    selection.MailboxMergeState = MailboxState.NotMerged
                                Next
                            End If
                            ' When selections already exist, Yes calls AddRange with True (the
                            ' prompt offers replacing duplicates with the file's entries), No
                            ' calls it without the flag, and any other result abandons the import.
                            If migrationPack.MigrationSelections.Count <> 0 Then
                                Select Case MsgBox("You have " & migrationPack.MigrationSelections.Count.ToString() & " existing selections already specified. If a selection in this file is the same as an already selected object, do you want to replace the existing selection with the one from the file?", MsgBoxStyle.YesNoCancel, "Confirm Import of " & CStr(loadedSelections.Count) & " selections")
                                    Case MsgBoxResult.Yes
                                        migrationPack.MigrationSelections.AddRange(loadedSelections, True)
                                    Case MsgBoxResult.No
                                        migrationPack.MigrationSelections.AddRange(loadedSelections)
                                    Case MsgBoxResult.Cancel, MsgBoxResult.Abort, MsgBoxResult.Retry, MsgBoxResult.Ignore
                                        Exit Sub
                                End Select
                            Else
                                ' With an empty package, only an explicit Yes imports; No and
                                ' Cancel both leave the package untouched.
                                Select Case MsgBox("Are you sure you want to import this file with " & CStr(loadedSelections.Count) & " selections?", MsgBoxStyle.YesNoCancel, "Confirm Import of " & CStr(loadedSelections.Count) & " selections")
                                    Case MsgBoxResult.Yes
                                        migrationPack.MigrationSelections.AddRange(loadedSelections)
                                    Case MsgBoxResult.Cancel, MsgBoxResult.Abort, MsgBoxResult.Retry, MsgBoxResult.Ignore, MsgBoxResult.No
                                        Exit Sub
                                End Select
                            End If
                        Else
                            MsgBox("This file does not contain any valid selections", MsgBoxStyle.Information, "No valid selections")
                            Exit Sub
                        End If
                    Else
                        MsgBox("There was a problem with the file. I could be corrupted", MsgBoxStyle.Critical, "Import Failed")
                        Exit Sub
                    End If

                    ' The list view is rebuilt from the whole package rather than only the new
                    ' items, so it reflects both previous and imported selections; BeginUpdate and
                    ' EndUpdate suppress redraw while items are replaced.
                    Me.Cursor = Cursors.WaitCursor
                    lstvSourceSelectionsLV.BeginUpdate()
                    lstvSourceSelectionsLV.Items.Clear()
                    listItems = migrationPack.MigrationSelections.GetListViewItems_SourceSelections()
                    lstvSourceSelectionsLV.Items.AddRange(listItems)
                    lstvSourceSelectionsLV.EndUpdate()
                    UpdateSelectedMBLabel(listItems)
                    GroupSourceRecipientScreen()
                End If

                ' This runs even when the open dialog was cancelled, so Next and the report button
                ' always follow the list view's current item count.
                If lstvSourceSelectionsLV.Items.Count <> 0 Then
                    btnNext.Enabled = True
                    butReportSourceObjects.Enabled = True
                Else
                    btnNext.Enabled = False
                    butReportSourceObjects.Enabled = False
                End If
                lblRecipisSelectedforMig.Text = String.Format(RecipientSelectedForMigration, lstvSourceSelectionsLV.Items.Count)
            Catch ex As Exception
                ' On an error the cursor is restored and EndUpdate is called in case the failure
                ' happened between BeginUpdate and EndUpdate.
                Me.Cursor = Cursors.Default
                lstvSourceSelectionsLV.EndUpdate()
                MessageBox.Show(ex.Message, "PMSM File", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
            Me.Cursor = Cursors.Default
        End If
    End Sub

#Region " Settings Read and Write "

    ''' <summary>
    ''' Rebuilds the source and target environments from the serialized credential strings kept in
    ''' user settings, assigns them into migrationPack and returns that same package instance.
    ''' </summary>
    Public Function ReadFromSettings() As MigrationPackage
        Me.migrationPack.SourceEnvironment = Me.migrationPack.SourceEnvironment.FromSerializedString(My.Settings.sourceCredentials)
        Me.migrationPack.TargetEnvironment = Me.migrationPack.TargetEnvironment.FromSerializedString(My.Settings.targetCredentials)
        Return Me.migrationPack
    End Function

    ''' <summary>
    ''' Saves the settings file path and flags to user settings and writes the UI configuration to
    ''' fileName through ConfigSettingsManager1.
    ''' </summary>
    Public Sub WriteToSettings(ByVal fileName As String)
        Try
            ' The batch, pre- and post-migration script fields and their run checkboxes are
            ' cleared on the form before saving, so they are never written to the settings file
            ' and are also blank in the UI afterwards.
            txtprebatchscriptEngine.OptionValue = ""
            txtprebatchscriptScriptFile.OptionValue = ""
            txtprebatchScriptParameters.OptionValue = ""
            chkrunprebatchscript.Checked = False


            txtPreScriptEngine.OptionValue = ""
            txtPreScriptFile.OptionValue = ""
            txtPreScriptParameters.OptionValue = ""
            chkRunPreScript.Checked = False

            txtPostScriptEngine.OptionValue = ""
            txtPostScriptFile.OptionValue = ""
            txtPostScriptParameters.OptionValue = ""
            chkRunPostScript.Checked = False
            My.Settings.useDefaultFile = chkAlwaysUseSettings.Checked
            My.Settings.settingsFilePath = fileName
            My.Settings.UseSettingsFile = chkUseSettingsFile.Checked
            My.Settings.Save()
            ' The config file is pointed at fileName before the additional configs are set and
            ' SaveConfig is called, so both target the same file.
            ConfigSettingsManager1.ConfigFile = fileName
            'save contact creation settings as additional configs

            If Me.rdoCoexistoptions.CheckedIndex = 1 Then
                'Save the contact settings
                If Not ConfigSettingsManager1.AdditionalConfigs.Contains("ContactOptions") Then
                    ' Contact creation options are stored under "ContactOptions" only when the
                    ' coexistence option at index 1 is selected; resetDataAndSettings reads this
                    ' key back from the default config.
                    ConfigSettingsManager1.AdditionalConfigs("ContactOptions") = contactsCreationSettings
                Else
                    ConfigSettingsManager1.AdditionalConfigs("ContactOptions") = contactsCreationSettings
                End If

            End If
            ConfigSettingsManager1.SaveConfig(fileName)

        Catch ex As Exception
            ' Errors are rethrown to the caller.
            Throw ex
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Binary-serializes the whole migration package to the given path and then records it in the
    ''' XML control file named in settings as a scheduled, not yet executed package.
    ''' </summary>
    Private Sub SaveMigrationPackage(ByVal migrationPackageFilePath As String)

        Dim xmlDoc As New XmlDocument
        Dim binFormatter As New BinaryFormatter
        Dim fs As FileStream = System.IO.File.Open(migrationPackageFilePath, System.IO.FileMode.Create)
        ' A package without a batch id gets a new GUID before serialization, so every saved
        ' package file carries a non-empty BatchGUID.
        If migrationPack.BatchGUID = Guid.Empty Then
            migrationPack.BatchGUID = Guid.NewGuid
        End If
        binFormatter.Serialize(fs, Me.migrationPack)

        fs.Flush()
        fs.Close()


        Dim controlFilePath As String = My.Settings.controlFile
        ' When the control file does not exist it is created with an empty MigrationPackages root
        ' first, so the Load below always finds a document element to append to.
        If System.IO.File.Exists(controlFilePath) = False Then
            Dim str As Stream = File.Create(controlFilePath)
            Dim sr As New StreamWriter(str)
            sr.Write("<MigrationPackages></MigrationPackages>")
            sr.Close()
            str.Close()
            xmlDoc.Load(controlFilePath)
        Else
            xmlDoc.Load(controlFilePath)
        End If

        ' The path is escaped with SecurityElement.Escape before being placed into InnerXml, e.g.
        ' "C:\a&b.pkg" becomes "C:\a&amp;b.pkg", so special characters don't break the fragment.
        Dim xmlStr As String = "<filepath>" & System.Security.SecurityElement.Escape(migrationPackageFilePath) & "</filepath>"
        ' Execution date and time come from the two separate start date and start time pickers,
        ' written as short-date and long-time strings in the current culture.
        xmlStr += "<executiondate>" & Me.cboMigStartDate.Value.Date.ToShortDateString() & "</executiondate>" & _
                "<executiontime>" & CDate(Me.cboMigStarttime.Value).ToLongTimeString() & "</executiontime>"
        xmlStr += "<executed>False</executed>"
        Dim elem As XmlElement = xmlDoc.CreateElement("MigrationPackage")
        elem.InnerXml = xmlStr
        Dim bt As XmlNode = xmlDoc.DocumentElement.AppendChild(elem)
        xmlDoc.DocumentElement.AppendChild(bt)
        xmlDoc.Save(controlFilePath)
    End Sub

    ''' <summary>
    ''' Returns the wizard to an empty state: it clears all four list views, discards the migration
    ''' package and the Office 365, Exchange and AD LDS helpers, and reloads the default UI
    ''' configuration.
    ''' </summary>
    Private Sub resetDataAndSettings()

        lstvSourceSelectionsLV.Items.Clear()
        lstvMatchedRecipientsLV.Items.Clear()
        lstvUnmatchedRecipients.Items.Clear()
        lstvMailStoreAssigments.Items.Clear()

        Me.picCloudAni.Visible = False
        lblO365Status.Visible = False
        _office365UsersCollected = False
        lblCreatingSAs.Visible = False
        lblCreatingSAs2.Visible = False

        ResetContactCreationOptions()
        migrationPack.MigrationSelections.Clear()
        ' The migration type is captured before migrationPack is replaced, and it is reassigned to
        ' the new package at the end so a reset keeps the chosen migration type.
        Dim migrationType As MigrationType = Nothing
        If Not migrationPack.MigrationType Is Nothing Then
            migrationType = migrationPack.MigrationType
        End If
        Me.migrationPack = New MigrationPackage
        ' The version comes from the constant on the newly created package, and the new batch and
        ' the workstation GUID are assigned straight away.
        Me.migrationPack.PackageVersion = migrationPack.PackageVersionConstantInternal
        Me.migrationPack.BatchGUID = Guid.NewGuid()
        Me.migrationPack.WorkstationGuid = My.Application._MyWorkstationGuid
        _Office365ServiceAccountsCollected = False
        _office365UsersCollected = False
        _Office365SecurityGroupAddedToJumpMailboxOnce = False
        _Office365ServiceAccountsAddedToSecurityGroupOnce = False
        ' Clearing the domain list and shutting down the Office 365 proxies are each wrapped in an
        ' empty Catch, so a failure there never stops the rest of the reset.
        Try
            Me._office365Domains.Clear()
        Catch ex As Exception

        End Try

        Try
            If Not Me._Office365Helper Is Nothing Then
                Me._Office365Helper.ShutdownProxys()
                Me._Office365Helper = Nothing
            End If

        Catch ex As Exception

        End Try

        Me._Exchange2010OrHigherPowerShellInstance = Nothing

        Me._Exchange2010Servers = Nothing
        Me._Exchange2010Databases = Nothing
        ' A fresh AD LDS helper is created and its connection info is copied into the new
        ' package's AD LDS settings.
        Me._ADLds = New EllerixADHelper.ADLds
        Me.migrationPack.ADLDSSettings.ADLDSConnectionInfo = Me._ADLds.GetADLDSConnectInfo()
        Me._TargetExchServers = New ArrayList
        Me.SourceOrgInCloud = False
        Me.TargetOrgInCLoud = False

        ' When a default UI config is loaded, the contact creation settings are restored from its
        ' "ContactOptions" entry, the key WriteToSettings stores, before the control values are
        ' restored.
        If (Not (Me._DefaultUISettingsConFig Is Nothing)) Then
            ConfigSettingsManager1.LoadConfig(Me._DefaultUISettingsConFig)
            If (ConfigSettingsManager1.AdditionalConfigs.Contains("ContactOptions")) Then
                Me.contactsCreationSettings = ConfigSettingsManager1.AdditionalConfigs.Item("ContactOptions")
            End If
            ConfigSettingsManager1.RestoreValues()
        End If
        If Not migrationType Is Nothing Then
            Me.migrationPack.MigrationType = migrationType
        End If
        Me.smtpNamespaceOpt = Nothing
        Me.warnResetSettings = False

    End Sub

    ''' <summary>
    ''' Refreshes the matched and unmatched target lists and sets the buttons and tab for the
    ''' matching step; Next is enabled only when source selections exist and no recipient is left
    ''' unmatched.
    ''' </summary>
    Private Sub ShowRecipientsInGrid(ByVal MatchRemoved As Boolean)

        ' With no source selections there is nothing to match, so Next is disabled and the lists
        ' are not rebuilt.
        If lstvSourceSelectionsLV.Items.Count = 0 Then
            btnNext.Enabled = False
            Exit Sub
        Else
            btnNext.Enabled = True
        End If
        Try
            ' The matched list is populated before the unmatched one, and grouping runs after both
            ' lists are filled.
            DoPopulateTargetMatchingLV(MatchRemoved)
            DoPopulateTargetUnmatchedLV()


            GroupingUnmatchedScreen()
            GroupTargetMatchingSelection(True, MatchRemoved)
            GroupingUnmatchedScreen()
            '//disable some controls and enable others in the RHS area of screen


            If lstvUnmatchedRecipients.Items.Count = 0 Then
                ' When every recipient is matched, the matching and export actions are disabled
                ' and Next is enabled; otherwise Next stays disabled and those actions are
                ' enabled.
                butCreateADAccountForSelected.Enabled = False
                btnNext.Enabled = True

                btnAutoMatch.Enabled = False
                butExportUnmatched.Enabled = False
                butRemoveSelectedFromMigration.Enabled = False
                btnFindMatch.Enabled = False
                butBrowseForMatch.Enabled = False

            Else

                btnNext.Enabled = False
                butCreateADAccountForSelected.Enabled = False
                btnAutoMatch.Enabled = True
                butExportUnmatched.Enabled = True
                butRemoveSelectedFromMigration.Enabled = True
                btnFindMatch.Enabled = True
                butBrowseForMatch.Enabled = True
            End If

            If lstvMatchedRecipientsLV.Items.Count = 0 Then
                ' The matched tab (index 0) is shown whenever any matched recipient exists;
                ' otherwise the unmatched tab (index 1) is selected.
                Me.tabMatchedRecipients.SelectedTab = Me.tabMatchedRecipients.Tabs(1)
                butReportMatched.Enabled = False
            Else
                Me.tabMatchedRecipients.SelectedTab = Me.tabMatchedRecipients.Tabs(0)
                butReportMatched.Enabled = True
            End If

            ' Auto-match and the unmatched combo are visible only on the unmatched tab, and the
            ' matching combo only on the matched tab.
            If Me.tabMatchedRecipients.SelectedTab.Index = 0 Then
                btnAutoMatch.Visible = False
                cboUnmatched.Visible = False
                cboMatching.Visible = True
            Else
                btnAutoMatch.Visible = True
                cboUnmatched.Visible = True
                cboMatching.Visible = False
            End If

            ' Tab captions are formatted with the current item counts of each list.
            tabMatchedRecipients.Tabs(0).Text = String.Format(MatchedRecipients, lstvMatchedRecipientsLV.Items.Count)
            tabMatchedRecipients.Tabs(1).Text = String.Format(UnmatchedRecipients, lstvUnmatchedRecipients.Items.Count)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Matched/Unmatched Recipient", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Counts matched selections that already have a target mail store DN, shows that count in the
    ''' label, and enables Next only when it equals the number of rows in the mail store assignment
    ''' list.
    ''' </summary>
    Private Sub DoWizardSourceTargetMatching()

        Try
            Dim iAssignedCount As String = "0"
            lblAssignedRecipientsCount.Text = "0 recipients assigned"
            Dim migrationSelection As MigrationSelection
            Dim i As Integer
            For i = 0 To Me.migrationPack.MigrationSelections.Count - 1
                migrationSelection = Me.migrationPack.MigrationSelections.Item(i)

                If migrationSelection.Matched Then
                    ' In Visual Basic a Nothing string compares equal to "", so a selection whose
                    ' DN is Nothing is counted as unassigned.
                    If migrationSelection.TargetRecipient.TargetMailStoreDN <> "" Then
                        ' The running count is kept in the label text itself: the number before
                        ' the first space is parsed and incremented, e.g. "3 recipients assigned"
                        ' gives IndexOf(" ") = 1, "3", then 4; this relies on RecipientsAssigned
                        ' starting with the number followed by a space.
                        Dim iIndx As Integer = lblAssignedRecipientsCount.Text.IndexOf(" ")
                        iAssignedCount = lblAssignedRecipientsCount.Text.Substring(0, iIndx)
                        iAssignedCount = Convert.ToInt32(iAssignedCount) + 1
                        lblAssignedRecipientsCount.Text = String.Format(RecipientsAssigned, iAssignedCount)
                    End If

                    ' Null target store fields on matched selections are normalised to empty
                    ' strings after counting, so later code sees "" rather than Nothing.
                    If migrationSelection.TargetRecipient.TargetMailStoreDN Is Nothing Then
                        migrationSelection.TargetRecipient.TargetMailStoreDN = String.Empty
                    End If
                    If migrationSelection.TargetRecipient.TargetMailStore Is Nothing Then
                        migrationSelection.TargetRecipient.TargetMailStore = String.Empty
                    End If
                    If migrationSelection.TargetRecipient.TargetStorageGroup Is Nothing Then
                        migrationSelection.TargetRecipient.TargetStorageGroup = String.Empty
                    End If
                End If
            Next
            GroupMailStorreAssignmentScreen(True)
            ' Next is enabled only when the assigned count equals the number of items in the mail
            ' store assignment list, e.g. 4 assigned against 5 rows leaves it disabled.
            If Convert.ToInt32(iAssignedCount) = lstvMailStoreAssigments.Items.Count Then
                btnNext.Enabled = True
            Else
                btnNext.Enabled = False
            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Mail Store Assigned Recipient", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Opens the AD browser bound to the given environment's domain controller and returns the
    ''' chosen object's DN or container path, depending on selectedObject.
    ''' </summary>
    Private Function ShowTreeView(ByVal allowedObject As AdBrowser.AllowedObjectTypes, ByVal oDomainCredentials As ADEnvironment, ByVal allowedContainerSelection As Boolean, ByVal selectedObject As String, ByVal allowMultiSelection As Boolean, Optional ByVal DialogTitle As String = "Select an object") As String

        Dim ouBrowser As New FormBrowseAD
        Dim pack As New Ellerix.TORRADORAdBrowser.ADBrowserAuthPackage
        Dim retDN As String = String.Empty
        ouBrowser.AllowContainerSelection = allowedContainerSelection
        ouBrowser.AllowedObjectTypes = allowedObject
        ouBrowser.AllowMultiSelection = allowMultiSelection
        ouBrowser.DialogTitle = DialogTitle
        ' The browser authenticates with the domain controller's own user name, password, domain
        ' and LDAP port, using FastBind together with ServerBind.
        pack.authenticationType = AuthenticationTypes.FastBind Or AuthenticationTypes.ServerBind
        pack.Domain = oDomainCredentials.DomainController.Domain
        pack.Password = oDomainCredentials.DomainController.Password
        pack.ServerName = oDomainCredentials.DomainController.DomainControllerName
        pack.UserName = oDomainCredentials.DomainController.UserName
        pack.Port = CInt(oDomainCredentials.DomainController.LdapPort)
        ouBrowser.AuthPackage = pack
        ouBrowser.ShowDialog()
        Try
            If ouBrowser.DialogResult = Windows.Forms.DialogResult.OK Then
                ' Only "DN" and "ContainerPath" are recognised; any other selectedObject value, or
                ' a dialog closed without OK, returns an empty string.
                If selectedObject = "DN" Then
                    retDN = ouBrowser.DN
                ElseIf selectedObject = "ContainerPath" Then
                    retDN = ouBrowser.SelectedObjectDN
                End If
            End If

            ouBrowser.Dispose()
            Return retDN
        Catch ex As Exception

            Throw ex

        End Try
    End Function


End Class
