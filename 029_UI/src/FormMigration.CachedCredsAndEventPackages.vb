' Event handlers for the migration form. They restart the Office 365 data collection and show its
' progress, check that credentials picked from the cache match the field they were picked for,
' undo mailbox-store assignments and set Office 365 licenses on the selected list items, and
' import, export or clear the event script package. The script package file at
' ScriptPickerControl.PersistedStorageFileLocation is the shared state: whether it exists decides
' if Save and Clear are enabled. Load is enabled only after UnlockRequested has found the source
' and target script access levels, and it also needs the High level.
Imports system.IO
Imports Ellerix.TORRADORCommon.CoreMigrationDirectoryFunctions
Imports Ellerix.TORRADORCommon
Imports ComponentFactory.Krypton.Toolkit
Imports Ellerix.CommonClasses.SolutionSettingsManager

Partial Public Class FormMigration
    Inherits System.Windows.Forms.Form

    Private Sub lblO365Status_LinkClicked(ByVal sender As Object, ByVal e As EventArgs) Handles lblO365Status.LinkClicked
        ' RunWorkerAsync throws if the worker is still running, so a click during a collection
        ' only warns the user and starts nothing.
        If BgwOffice365UserCollection.IsBusy = True Then
            MsgBox("A data collection is currently in process. Please wait for it to complete and try again.", MsgBoxStyle.Exclamation, "Data collection running")
            Exit Sub
        End If
        ' Any existing helper has its proxies shut down and is dropped before the worker starts,
        ' so no earlier helper stays alive alongside the new run.
        If _Office365Helper IsNot Nothing Then
            _Office365Helper.ShutdownProxys()
            _Office365Helper = Nothing
        End If

        BgwOffice365UserCollection.RunWorkerAsync()


    End Sub

    Private Sub picCloudAni_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles picCloudAni.VisibleChanged
        ' Shifts the status label 29 pixels to the right (from 7 to 36) while the animation is
        ' visible, so the label does not sit under it.
        If picCloudAni.Visible Then
            lblO365Status.Left = 36
        Else
            lblO365Status.Left = 7
        End If
    End Sub

    Private Sub credsSourceMAPI_CredentialsSelectedFromCache(ByVal serverName As String, ByVal cred As System.Net.NetworkCredential, ByRef cancel As Boolean) Handles credsSourceMAPI.CredentialsSelectedFromCache

        ' The picked-once flag is saved and the hint label hidden before the name check, so a pick
        ' that is then rejected still counts as picked.
        Ellerix.TORRADORCommon.HelperClass.PersistAppSetting("SourceMapiCredsPickedOnce", True, False, "")
        lblUseCredPickerSourceMapi.Visible = False

        ' The prefix check ignores case, so a cache entry named "SOURCEMAPI-srv1" passes and
        ' "TargetMapi-srv1" is rejected. Setting cancel tells the picker to refuse the selection.
        If serverName.StartsWith("SourceMapi", StringComparison.OrdinalIgnoreCase) = False Then
            KryptonMessageBox.Show(Me, "The selected credential is not a SourceMAPI credential.  Please choose a credential from the cache with a name that starts with 'SourceMAPI'", "Invalid Credential Selected", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            cancel = True
        End If

    End Sub

    Private Sub credsTargetMapi_CredentialsSelectedFromCache(ByVal serverName As String, ByVal cred As System.Net.NetworkCredential, ByRef cancel As Boolean) Handles credsTargetMapi.CredentialsSelectedFromCache

        Ellerix.TORRADORCommon.HelperClass.PersistAppSetting("TargetMapiCredsPickedOnce", True, False, "")
        lblUseCredPickerTargetMapi.Visible = False

        ' Same rule as the source MAPI picker, but the name must start with "TargetMapi" (any
        ' case).
        If serverName.StartsWith("TargetMapi", StringComparison.OrdinalIgnoreCase) = False Then
            KryptonMessageBox.Show(Me, "The selected credential is not a TargetMAPI credential.  Please choose a credential from the cache with a name that starts with 'TargetMAPI'", "Invalid Credential Selected", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            cancel = True
        End If

    End Sub

    Private Sub credsSourceAD_CredentialsSelectedFromCache(ByVal serverName As String, ByVal cred As System.Net.NetworkCredential, ByRef cancel As Boolean) Handles credsSourceAD.CredentialsSelectedFromCache

        Ellerix.TORRADORCommon.HelperClass.PersistAppSetting("SourceADCredsPickedOnce", True, False, "")
        lblUseCredPickerSourceLdap.Visible = False

        ' The AD pickers use the opposite rule: any name is accepted unless it starts with either
        ' MAPI prefix, so a MAPI credential cannot be used for directory access.
        If serverName.StartsWith("SourceMapi", StringComparison.OrdinalIgnoreCase) OrElse serverName.StartsWith("TargetMapi", StringComparison.OrdinalIgnoreCase) Then
            KryptonMessageBox.Show(Me, "The selected credential is a MAPI credential.  Please choose a credential from the cache with a name that does not start with 'SourceMAPI' or 'TargetMAPI'", "Invalid Credential Selected", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            cancel = True
        End If
    End Sub

    Private Sub credsTargetAD_CredentialsSelectedFromCache(ByVal serverName As String, ByVal cred As System.Net.NetworkCredential, ByRef cancel As Boolean) Handles credsTargetAD.CredentialsSelectedFromCache

        Ellerix.TORRADORCommon.HelperClass.PersistAppSetting("TargetADCredsPickedOnce", True, False, "")
        lblUseCredPickerTargetLdap.Visible = False

        ' Same exclusion as the source AD picker, so "targetmapi-x" is refused here as well.
        If serverName.StartsWith("SourceMapi", StringComparison.OrdinalIgnoreCase) OrElse serverName.StartsWith("TargetMapi", StringComparison.OrdinalIgnoreCase) Then
            KryptonMessageBox.Show(Me, "The selected credential is a MAPI credential.  Please choose a credential from the cache with a name that does not start with 'SourceMAPI' or 'TargetMAPI'", "Invalid Credential Selected", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            cancel = True
        End If
    End Sub

    Private Sub credsTargetOffice365_CredentialsSelectedFromCache(ByVal serverName As String, ByVal cred As System.Net.NetworkCredential, ByRef cancel As Boolean) Handles credsTargetOffice365.CredentialsSelectedFromCache

        ' The Office 365 picker only records the flag and hides the hint; it does not check the
        ' name.
        Ellerix.TORRADORCommon.HelperClass.PersistAppSetting("TargetO365CredsPickedOnce", True, False, "")
        lblUseCredPickerTargetO365.Visible = False

    End Sub

    Private Sub TsUnassignUsers_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TsUnassignUsers.Click
        ' Only items whose merge state is MailboxMerged are changed; other selected items are
        ' skipped.
        For Each litm As Infragistics.Win.UltraWinListView.UltraListViewItem In lstvMailStoreAssigments.SelectedItems
            If CType(litm.Tag, Ellerix.TORRADORCommon.DomainObjects.MigrationSelection).MailboxMergeState = EnumAndConstant.MailboxState.MailboxMerged Then
                'Unassigne it only
                Try
                    CType(litm.Tag, Ellerix.TORRADORCommon.DomainObjects.MigrationSelection).TargetRecipient.AdditionalProperties.Remove("TargetSysMbxServer")
                Catch
                End Try
                Try
                    CType(litm.Tag, Ellerix.TORRADORCommon.DomainObjects.MigrationSelection).TargetRecipient.AdditionalProperties.Remove("TargetSysMbxDN")
                Catch
                End Try
                Try
                    CType(litm.Tag, Ellerix.TORRADORCommon.DomainObjects.MigrationSelection).TargetRecipient.AdditionalProperties.Remove("TargetSysMbxServerDN")
                Catch
                End Try
                Try
                    CType(litm.Tag, Ellerix.TORRADORCommon.DomainObjects.MigrationSelection).TargetRecipient.AdditionalProperties.Remove("TargetSysMbxServerSite")
                Catch
                End Try
                Try
                    CType(litm.Tag, Ellerix.TORRADORCommon.DomainObjects.MigrationSelection).TargetRecipient.AdditionalProperties.Remove("TargetSysMbxServerDistinguishedName")
                Catch
                End Try
                Try
                    CType(litm.Tag, Ellerix.TORRADORCommon.DomainObjects.MigrationSelection).TargetRecipient.AdditionalProperties.Remove("TargetSysMbxDatabaseDistinguishedName")
                Catch
                End Try

                ' With the target-system keys gone, the state goes back to NotSelected and the
                ' target store, server and storage group fields are blanked, so the item appears
                ' unassigned.
                CType(litm.Tag, Ellerix.TORRADORCommon.DomainObjects.MigrationSelection).MailboxMergeState = EnumAndConstant.MailboxState.NotSelected
                CType(litm.Tag, Ellerix.TORRADORCommon.DomainObjects.MigrationSelection).TargetRecipient.TargetMailStore = ""
                CType(litm.Tag, Ellerix.TORRADORCommon.DomainObjects.MigrationSelection).TargetRecipient.TargetMailStoreDN = ""
                CType(litm.Tag, Ellerix.TORRADORCommon.DomainObjects.MigrationSelection).TargetRecipient.TargetServerName = ""
                CType(litm.Tag, Ellerix.TORRADORCommon.DomainObjects.MigrationSelection).TargetRecipient.TargetStorageGroup = ""
                CType(litm.Tag, Ellerix.TORRADORCommon.DomainObjects.MigrationSelection).TargetRecipient.TargetServeraddresses = Nothing

            End If
        Next
        ' Next is enabled only when every item in the list is assigned. For example, with 5 items
        ' and 4 assigned after unassigning one, Next is disabled.
        Dim assignedCount As Integer = GetMBXAssignedCount()
        lblAssignedRecipientsCount.Text = String.Format(EnumAndConstant.RecipientsAssigned, assignedCount)
        If assignedCount = lstvMailStoreAssigments.Items.Count Then
            btnNext.Enabled = True
        Else
            btnNext.Enabled = False
        End If
        Me.GroupMailStorreAssignmentScreen(True)
    End Sub

    Private Sub ContextMenuStorageGroup_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStorageGroup.Opening
        ' With nothing selected the menu is cancelled. The loop below then runs over an empty
        ' selection.
        If lstvMailStoreAssigments.SelectedItems.Count = 0 Then
            e.Cancel = True
        End If
        Dim notMergedCount As Integer = 0

        For Each litm As Infragistics.Win.UltraWinListView.UltraListViewItem In lstvMailStoreAssigments.SelectedItems
            If CType(litm.Tag, Ellerix.TORRADORCommon.DomainObjects.MigrationSelection).MailboxMergeState <> EnumAndConstant.MailboxState.MailboxMerged Then
                notMergedCount += 1
            End If
        Next
        ' A nonzero Integer counts as True here, so Unassign is enabled only when every selected
        ' item is merged. For example, one unmerged item among three disables it.
        If notMergedCount Then
            TsUnassignUsers.Enabled = False
        Else
            TsUnassignUsers.Enabled = True
        End If

    End Sub


    Private Sub ButSelectO365License_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButSelectO365License.Click
        Try
            Dim o365user As DomainObjects.MigrationSelection
            ' The license chooser gets the PowerShell proxy and the target Office 365 credentials,
            ' so it can list the available licenses.
            Using frmo365seatselector As New FrmO365LicChooser
                'Firing up the windows
                frmo365seatselector.PowershellProxy = Me.Ellerix365Proxy
                frmo365seatselector.PSUserName = credsTargetOffice365.Account
                frmo365seatselector.PSPassword = credsTargetOffice365.Password
                frmo365seatselector.ShowDialog(Me)
                ' Nothing changes unless the chooser returns OK. Then each selected item's
                ' O365LicenseToAssign entry is overwritten or added with the chosen license.
                If frmo365seatselector.DialogResult = DialogResult.OK Then
                    Dim selectedItems As Infragistics.Win.UltraWinListView.UltraListViewSelectedItemsCollection = Me.lstvMailStoreAssigments.SelectedItems
                    Me.Cursor = Cursors.WaitCursor
                    Me.Refresh()
                    For i As Integer = 0 To selectedItems.Count - 1
                        o365user = DirectCast(selectedItems(i).Tag, Ellerix.TORRADORCommon.DomainObjects.MigrationSelection)
                        ' The key is checked first so that an existing entry is overwritten and no
                        ' duplicate key is added.
                        If o365user.TargetRecipient.AdditionalProperties.ContainsKey("O365LicenseToAssign") Then
                            o365user.TargetRecipient.AdditionalProperties.Item("O365LicenseToAssign") = frmo365seatselector.SelectedLicense
                        Else
                            o365user.TargetRecipient.AdditionalProperties.Add("O365LicenseToAssign", frmo365seatselector.SelectedLicense)
                        End If

                    Next
                    'Update screen
                    selectedItems.Clear()
                    Me.GroupMailStorreAssignmentScreen(True)
                End If
            End Using
        Catch ex As Exception
            ' On any failure the list's update mode is ended and the exception is rethrown to the
            ' caller. Finally still resets the cursor.
            Me.lstvMailStoreAssigments.EndUpdate()
            Throw
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Binds to the given domain controller with ServerBind and Negotiate. The first LoginResult
    ''' argument is True only when ValidateCredentials succeeds. If an exception is thrown, the
    ''' second argument is True and the third holds the full exception text, so a connection failure
    ''' can be told apart from a wrong password.
    ''' </summary>
    Private Function CheckLogin(ByVal DcName As String, ByVal UserName As String, ByVal Password As String) As LoginResult
        Try
            Using pc As System.DirectoryServices.AccountManagement.PrincipalContext = New System.DirectoryServices.AccountManagement.PrincipalContext(System.DirectoryServices.AccountManagement.ContextType.Domain, DcName)
                If pc.ValidateCredentials(UserName, Password, System.DirectoryServices.AccountManagement.ContextOptions.ServerBind Or System.DirectoryServices.AccountManagement.ContextOptions.Negotiate) Then
                    Return New LoginResult(True, False, "")
                Else
                    Return New LoginResult(False, False, "")
                End If
            End Using

        Catch ex As Exception
            Return New LoginResult(False, True, ex.ToString)
        End Try
    End Function

    Private Sub lblFileVersion_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lblFileVersion.Click

    End Sub

    Private Sub PSC_DataCollectionStatus(ByRef Status As String) Handles _Office365Helper.DataCollectionStatus
        ' VB does not allow a ByRef parameter inside a lambda, so the status is copied to a local
        ' before it is captured.
        Dim statusText As String = Status
        ' The event can be raised off the UI thread. In that case the label update is marshalled
        ' through Invoke; otherwise it is set directly.
        If lblO365Status.InvokeRequired = True Then
            lblO365Status.Invoke(New MethodInvoker(Sub()
                                                       lblO365Status.Text = "Office 365 data collection running - " & statusText
                                                   End Sub))
        Else
            lblO365Status.Text = "Office 365 data collection running - " & statusText

        End If

    End Sub

    Private Sub btnScriptingClickForMoreDetail_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        UI.frmScriptingDescription.ShowDialog(Me)
    End Sub


    Private Sub btnSaveEventPackage_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSaveEventPackage.Click
        ' If the persisted script file no longer exists, nothing is saved and the Save button is
        ' disabled.
        If File.Exists(ScriptPickerControl.PersistedStorageFileLocation) Then
            Dim objSaveFileDialog As New SaveFileDialog()
            objSaveFileDialog.Title = "Select where to save the event scripts"
            objSaveFileDialog.AddExtension = True
            objSaveFileDialog.AutoUpgradeEnabled = True
            objSaveFileDialog.CheckFileExists = False
            objSaveFileDialog.CheckPathExists = True
            objSaveFileDialog.DefaultExt = ".evtscripts"
            objSaveFileDialog.DereferenceLinks = True
            objSaveFileDialog.Filter = "Ellerix Event Scripts Files (*.evtscripts)|*.evtscripts|All files (*.*)|*.*"
            objSaveFileDialog.FilterIndex = 0
            If objSaveFileDialog.ShowDialog(Me) = DialogResult.OK Then
                ' File.Copy without overwrite throws when the destination exists, so an existing
                ' file is deleted first. A failed delete is ignored, and the copy below then
                ' reports the error.
                If File.Exists(objSaveFileDialog.FileName) Then
                    Try
                        File.Delete(objSaveFileDialog.FileName)
                    Catch ex As Exception
                        'Eat it
                    End Try
                End If
                Try
                    File.Copy(ScriptPickerControl.PersistedStorageFileLocation, objSaveFileDialog.FileName)
                Catch ex As Exception
                    KryptonMessageBox.Show(Me, ex.Message, "Failed to save the file.", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try

            End If
            objSaveFileDialog.Dispose()
            objSaveFileDialog = Nothing
        Else
            btnSaveEventPackage.Enabled = False
        End If
    End Sub

    Private Sub btnLoadEventPackage_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnLoadEventPackage.Click
        ' Loading needs an unlocked control at the High level. A locked control and a lower level
        ' each get their own message.
        If ScriptPickerControl.Unlocked = False Then
            Kryptonmessagebox.Show(Me, "The script events must be unlocked with 'HIGH' access to load events.", "Unlock required", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        If ScriptPickerControl.Unlocked = True AndAlso ScriptPickerControl.UnlockedScriptLevel <> PowershellScriptExcecutor.ScriptingLevels.High Then
            KryptonMessageBox.Show(Me, "The script events must be unlocked with 'HIGH' access to load events.  Current script access is: " & ScriptPickerControl.UnlockedScriptLevel.ToString(), "High access required", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' Answering No leaves the current scripts as they are.
        If KryptonMessageBox.Show(Me, "This action will replace the current set of script events. " & vbCrLf & "Continue?", "Confirm replace", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
            Exit Sub
        End If

        Dim objOpenFileDialog As New OpenFileDialog
        objOpenFileDialog.Title = "Select a script event package file"
        objOpenFileDialog.AddExtension = True
        objOpenFileDialog.AutoUpgradeEnabled = True
        objOpenFileDialog.CheckFileExists = True
        objOpenFileDialog.CheckPathExists = True
        objOpenFileDialog.DefaultExt = ".evtscripts"
        objOpenFileDialog.DereferenceLinks = True
        objOpenFileDialog.Filter = "Ellerix Event Script Files (*.evtscripts)|*.evtscripts|All files (*.*)|*.*"
        objOpenFileDialog.FilterIndex = 0
        objOpenFileDialog.Multiselect = False
        If objOpenFileDialog.ShowDialog(Me) = DialogResult.OK Then
            Try
                ' Copies over the persisted file with overwrite on, then reloads the control from
                ' it. A failure in either step is shown to the user, and the old scripts may
                ' already have been replaced.
                File.Copy(objOpenFileDialog.FileName, ScriptPickerControl.PersistedStorageFileLocation, True)
                ScriptPickerControl.LoadScripts(Nothing)
            Catch ex As Exception
                KryptonMessageBox.Show(Me, ex.Message, "Failed to load the file.", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If

        objOpenFileDialog.Dispose()
        objOpenFileDialog = Nothing
    End Sub

    Private Sub btnClearEventPackage_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClearEventPackage.Click
        ' If there is no persisted file, nothing is cleared and the Clear button is disabled.
        If File.Exists(ScriptPickerControl.PersistedStorageFileLocation) Then
            If KryptonMessageBox.Show(Me, "This action will clear all configured events. " & vbCrLf & "Continue?", "Confirm clearing of events", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                Exit Sub
            End If
            Try
                ' The file is deleted before the in-memory scripts are cleared and the control is
                ' locked. If the delete fails, the scripts stay loaded and the error is shown.
                File.Delete(ScriptPickerControl.PersistedStorageFileLocation)
                ScriptPickerControl.ClearScripts()
                ScriptPickerControl.LockControl()
            Catch ex As Exception
                KryptonMessageBox.Show(Me, ex.Message, "Failed to clear the events", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        Else
            btnClearEventPackage.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' When the control reports that it is locked, Load is disabled until an unlock finds the
    ''' script access levels again.
    ''' </summary>
    Private Sub ScriptPickerControl_Locked() Handles ScriptPickerControl.Locked
        btnLoadEventPackage.Enabled = False
    End Sub

    Private Sub ScriptPickerControl_ScriptChanged(ScriptName As String) Handles ScriptPickerControl.ScriptChanged
        ' After each script change, Save and Clear follow whether the persisted file exists.
        If File.Exists(ScriptPickerControl.PersistedStorageFileLocation) Then
            btnSaveEventPackage.Enabled = True
            btnClearEventPackage.Enabled = True
        Else
            btnSaveEventPackage.Enabled = False
            btnClearEventPackage.Enabled = False
        End If
    End Sub

    Private Sub ScriptPickerControl_UnlockRequested(ByRef Success As Boolean, ByRef ScriptingLevel As PowershellScriptExcecutor.ScriptingLevels) Handles ScriptPickerControl.UnlockRequested
        Dim sourceScriptAccessLevel As String = ""
        Dim targetScriptAccessLevel As String = ""

        '1. Set this to enabled
        If File.Exists(ScriptPickerControl.PersistedStorageFileLocation) Then
            btnSaveEventPackage.Enabled = True
            btnClearEventPackage.Enabled = True
        Else
            btnSaveEventPackage.Enabled = False
            btnClearEventPackage.Enabled = False
        End If

        '2. Get the source/target script level from the hidden setting, do not change settings for Office365.
        If migrationPack.MigrationType.SourceExchangeVersion <> Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.office365 Then
            Try
                Using solsettingsman As SolutionSettings = New SolutionSettings(credsSourceAD.Server, CInt(credsSourceAD.Port), credsSourceAD.Username, credsSourceAD.Domain, credsSourceAD.Password)
                    Using EllerixContainer As SolutionSettings.Container = solsettingsman.EllerixContainer()
                        sourceScriptAccessLevel = EllerixContainer.Settings.Value("SAL")
                    End Using
                End Using
            Catch ex As Exception
                ' Any error while reading the source level ends the handler, so Success is not set
                ' and Load keeps its current state.
                KryptonMessageBox.Show(Me, "Error when querying for Source Environment's Script Access Level: " & vbCrLf & vbCrLf & ex.ToString(), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try

        Else
            KryptonMessageBox.Show(Me, "This feature is not yet implemented.", "Not Implemented", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' An on-premises target reads SAL the same way, using the target AD credentials. An Office
        ' 365 target is queried through the PowerShell proxy instead.
        If migrationPack.MigrationType.TargetExchangeVersion <> Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.office365 Then
            Try
                Using solsettingsman As SolutionSettings = New SolutionSettings(credsTargetAD.Server, CInt(credsTargetAD.Port), credsTargetAD.Username, credsTargetAD.Domain, credsTargetAD.Password)
                    Using EllerixContainer As SolutionSettings.Container = solsettingsman.EllerixContainer()
                        targetScriptAccessLevel = EllerixContainer.Settings.Value("SAL")
                    End Using
                End Using
            Catch ex As Exception
                KryptonMessageBox.Show(Me, "Error when querying for Target Environment's Script Access Level: " & vbCrLf & vbCrLf & ex.ToString(), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try
        Else
            Try
                ' The script finds the application by display name and maps its identifier URI to
                ' the text Low, Medium or High. Any other URI returns nothing.
                Dim valuerestuls As Ellerix.Proxies.Powershell.Return = Ellerix365Proxy.ProxyClient.CallMSOLPowershellScript(Ellerix365Proxy.MsolSessionID, "$appLevel = Get-MgApplication -Search 'displayname:ellerix script access level' -ConsistencyLevel eventual|select -exp IdentifierUris; switch($appLevel){ 'Ellerix/ScriptAccessLevel-Low' {'Low'} 'Ellerix/ScriptAccessLevel-Medium'{'Medium'} 'Ellerix/ScriptAccessLevel-High'{'High'} }", True)
                ' The level is used only for an OK response that holds a core-type value; any
                ' other result leaves the text empty, and it becomes Low below.
                If valuerestuls.Code = System.Net.HttpStatusCode.OK AndAlso valuerestuls.Value.IsCoreType = True Then
                    targetScriptAccessLevel = valuerestuls.Value.ToCoreType.Value
                End If
            Catch ex As Exception
                KryptonMessageBox.Show(Me, "Error when querying for the Target Environment's Script Access Level: " & vbCrLf & vbCrLf & ex.ToString(), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try
        End If

        ' A missing or empty setting is treated as Low. For example, an empty SAL value gives
        ' "Low", which is then parsed.
        If String.IsNullOrEmpty(sourceScriptAccessLevel) Then sourceScriptAccessLevel = "Low" 'Low is the default
        If String.IsNullOrEmpty(targetScriptAccessLevel) Then targetScriptAccessLevel = "Low" 'Low is the default

        Dim sourceScriptAccess As PowershellScriptExcecutor.ScriptingLevels = Nothing
        Dim targetScriptAccess As PowershellScriptExcecutor.ScriptingLevels = Nothing

        ' Parsing ignores case, so "high" parses as High. If parsing fails, the value stays at the
        ' enum's zero value.
        Try
            sourceScriptAccess = [Enum].Parse(GetType(PowershellScriptExcecutor.ScriptingLevels), sourceScriptAccessLevel, True)
        Catch ex As Exception
            'Ignore it
        End Try

        Try
            targetScriptAccess = [Enum].Parse(GetType(PowershellScriptExcecutor.ScriptingLevels), targetScriptAccessLevel, True)
        Catch ex As Exception
            'Ignore it
        End Try
        lblScriptingAccessLevelSource.Text = "Access: "
        lblScriptingAccessLevelTarget.Text = "Access: "
        btnLoadEventPackage.Enabled = False
        ' The level with the lower underlying value wins; when they are equal, the target's level
        ' is used. Both branches report success, enable Load and show both levels on the labels.
        If sourceScriptAccess < targetScriptAccess Then
            ScriptingLevel = sourceScriptAccess
            Success = True
            lblScriptingAccessLevelSource.Text = "Access: " & sourceScriptAccess.ToString
            lblScriptingAccessLevelTarget.Text = "Access: " & targetScriptAccess.ToString

            btnLoadEventPackage.Enabled = True
        Else
            ScriptingLevel = targetScriptAccess
            Success = True
            btnLoadEventPackage.Enabled = True
            lblScriptingAccessLevelSource.Text = "Access: " & sourceScriptAccess.ToString
            lblScriptingAccessLevelTarget.Text = "Access: " & targetScriptAccess.ToString

        End If


    End Sub

End Class
