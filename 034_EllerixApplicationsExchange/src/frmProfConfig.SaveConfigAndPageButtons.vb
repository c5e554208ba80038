' Builds an INI-style profile update configuration from the form's controls and writes it to a
' file. It also handles the form's tab navigation, the close prompt, loading a file named on the
' command line, and choosing pre-update scripts. The save handler reads every page's controls into
' three sections: [Profile Update Manager], [Reports and Logs] and [ROH Config]. It then writes
' the text to the loaded path or to a path picked in a save dialog. Only a successful write sets
' _DontPromptClose before closing, so FormClosing skips its warning. Script browsing resolves a
' non-exe file through GetVerbsForDocument and splits the chosen verb's command line with regular
' expressions into the engine path and its parameters.
Imports System.Text.RegularExpressions
Imports ComponentFactory.Krypton.Toolkit

Partial Public Class frmProfConfig
    Inherits ComponentFactory.Krypton.Toolkit.KryptonForm

    ''' <summary>
    ''' All keys are collected in a StringBuilder before any file is touched, so a cancelled dialog
    ''' or failed write leaves the form and its edits untouched. Most keys are written only when
    ''' their control holds a value, so a blank field leaves its key out entirely rather than
    ''' writing an empty value.
    ''' </summary>
    Private Sub btnSaveConfig_Click(sender As Object, e As EventArgs) Handles btnSaveConfig.Click
        Dim strBuilder As New System.Text.StringBuilder
        strBuilder.AppendLine("[Profile Update Manager]")

        ' The PUF path key is omitted when the box is empty.
        If Not String.IsNullOrEmpty(txtPUFFile.Text) Then strBuilder.AppendLine("puffile=" & txtPUFFile.Text)

        If chkShowUpdateWindow.Checked Then
            strBuilder.AppendLine("showdialog=YES")
            ' Custom text is tested first, so at most one of dialogtext and dialogbitmap is
            ' written. If the selected option's field is empty, neither key appears, even though
            ' showdialog=YES is still written.
            If optUseCustomText.Checked AndAlso Not String.IsNullOrEmpty(txtCustomText.Text) Then
                strBuilder.AppendLine("dialogtext=" & txtCustomText.Text)
            ElseIf optUseBitmap.Checked AndAlso Not String.IsNullOrEmpty(txtBitmapLocation.Text) Then
                strBuilder.AppendLine("dialogbitmap=" & txtBitmapLocation.Text)
            End If
        Else
            strBuilder.AppendLine("showdialog=NO")
        End If

        If chkRenameProfileAfterUpdate.Checked Then
            strBuilder.AppendLine("renameProfileAfterUpdate=YES")
        Else
            strBuilder.AppendLine("renameProfileAfterUpdate=NO")
        End If

        ' The combo index maps by position to a fixed value, for example index 2 writes
        ' cachedmode=FORCEOFF. An index of -1 (nothing selected) matches no case and writes no
        ' key.
        Select Case cboUpdateMode.SelectedIndex
            Case 0
                strBuilder.AppendLine("cachedmode=PRESERVEEXISTING")
            Case 1
                strBuilder.AppendLine("cachedmode=FORCEON")
            Case 2
                strBuilder.AppendLine("cachedmode=FORCEOFF")
            Case 3
                strBuilder.AppendLine("cachedmode=FORCEREMOVE")
        End Select

        ' Same positional mapping as the cached mode combo: index 1 writes HeadersOnly, and no
        ' selection writes nothing.
        Select Case cboHeaderMode.SelectedIndex
            Case 0
                strBuilder.AppendLine("cachedModeDownloadOption=Default")
            Case 1
                strBuilder.AppendLine("cachedModeDownloadOption=HeadersOnly")
            Case 2
                strBuilder.AppendLine("cachedModeDownloadOption=HeadersThenFull")
            Case 3
                strBuilder.AppendLine("cachedModeDownloadOption=Full")
        End Select

        Select Case cboPFFavorites.SelectedIndex
            Case 0
                strBuilder.AppendLine("cachedModePFFavs=Default")
            Case 1
                strBuilder.AppendLine("cachedModePFFavs=YES")
            Case 2
                strBuilder.AppendLine("cachedModePFFavs=NO")
        End Select

        ' Only the YES form is ever written; an unchecked box simply omits the key.
        If chkOSTLocationUseCurrent.Checked Then strBuilder.AppendLine("UseCurrentOSTPathFirst=YES")

        ' The custom path is written even if the box is empty. The default option writes the key
        ' behind a leading # so it is present but inactive. If neither option is checked, no OST
        ' path line appears.
        If optOSTLocationCustom.Checked Then
            strBuilder.AppendLine("CachedModeOSTPath=" & txtOSTLocation.Text)
        ElseIf optOSTLocationDefault.Checked Then
            strBuilder.AppendLine("#CachedModeOSTPath=<Option is commented out and will use a default location under user's non-roaming profile>")
        End If

        ' Anonymous MAPI auth replaces the RPC encryption keys entirely. When neither force option
        ' is checked, no enableRPCEncryption key is written.
        If chkMapiAuthAnon.Checked Then
            strBuilder.AppendLine("mapiAuthAnon=YES")
        Else
            If optRPCEncryptForceOff.Checked Then strBuilder.AppendLine("enableRPCEncryption=NO")
            If optRPCEncryptForceOn.Checked Then strBuilder.AppendLine("enableRPCEncryption=YES")
        End If

        If Not String.IsNullOrEmpty(txtPSTLocation.Text) Then
            strBuilder.AppendLine("pstReconnectLoc=" & txtPSTLocation.Text)
            ' The copy-local flag is only written inside this block, so it never appears without a
            ' reconnect location.
            If chkCopyPSTLocallyBeforeReconnect.Checked Then strBuilder.AppendLine("pstReconnectCopyLocal=YES")
        End If

        ' These two backup flags use 1 rather than the YES/NO form used elsewhere.
        If chkDoMapiBackup.Checked Then strBuilder.AppendLine("DoMapiBackup=1")
        If chkDoRegBackup.Checked Then strBuilder.AppendLine("DoRegistryBackup=1")

        If txtServicesToRemove.Text <> "" Then strBuilder.AppendLine("ServicesToRemove=" & txtServicesToRemove.Text)

        ' The value is three pipe-separated parts: wait mode, script path, parameters. For
        ' example, a path C:\s\pre.cmd with parameters /q and Wait checked gives
        ' PreMigrationScript=WAIT|C:\s\pre.cmd|/q. Empty parameters still leave the trailing pipe.
        If txtPreScript.Text <> "" Then
            If chkPreScriptWait.Checked Then
                strBuilder.AppendLine("PreMigrationScript=WAIT|" & txtPreScript.Text & "|" & txtPreScriptParameters.Text)
            Else
                strBuilder.AppendLine("PreMigrationScript=NOWAIT|" & txtPreScript.Text & "|" & txtPreScriptParameters.Text)
            End If
        End If

        ' Same WAIT|path|params layout as the pre-migration script.
        If txtPostScript.Text <> "" Then
            If chkPostScriptWait.Checked Then
                strBuilder.AppendLine("PostMigrationScript=WAIT|" & txtPostScript.Text & "|" & txtPostScriptParameters.Text)
            Else
                strBuilder.AppendLine("PostMigrationScript=NOWAIT|" & txtPostScript.Text & "|" & txtPostScriptParameters.Text)
            End If
        End If

        'Sync Age (2013)
        Select Case trkOstAge2013.Value
            ' Trackbar positions 1 to 6 map to the listed periods. Any other value writes no key.
            Case 1 : strBuilder.AppendLine("CachedModeSyncAge2013=1 month")
            Case 2 : strBuilder.AppendLine("CachedModeSyncAge2013=3 months")
            Case 3 : strBuilder.AppendLine("CachedModeSyncAge2013=6 months")
            Case 4 : strBuilder.AppendLine("CachedModeSyncAge2013=1 year")
            Case 5 : strBuilder.AppendLine("CachedModeSyncAge2013=2 years")
            Case 6 : strBuilder.AppendLine("CachedModeSyncAge2013=entire mailbox")
        End Select

        'Sync Age (2016)
        Select Case trkOstAge2016.Value
            ' This trackbar has nine positions. Position 4 here means 1 month, whereas position 4
            ' on the other trackbar means 1 year.
            Case 1 : strBuilder.AppendLine("CachedModeSyncAge2016=3 days")
            Case 2 : strBuilder.AppendLine("CachedModeSyncAge2016=1 week")
            Case 3 : strBuilder.AppendLine("CachedModeSyncAge2016=2 weeks")
            Case 4 : strBuilder.AppendLine("CachedModeSyncAge2016=1 month")
            Case 5 : strBuilder.AppendLine("CachedModeSyncAge2016=3 months")
            Case 6 : strBuilder.AppendLine("CachedModeSyncAge2016=6 months")
            Case 7 : strBuilder.AppendLine("CachedModeSyncAge2016=1 year")
            Case 8 : strBuilder.AppendLine("CachedModeSyncAge2016=2 years")
            Case 9 : strBuilder.AppendLine("CachedModeSyncAge2016=entire mailbox")
        End Select

        ' Always written. Boolean.ToString gives True or False, in mixed case, unlike the YES/NO
        ' keys.
        strBuilder.AppendLine("CachedModeSyncAgePreserveExisting=" & chkPreserveExistingValueFirst.Checked.ToString)

        ' At most one of the three close behaviours is written, tested in order.
        ' ReopenOutlookAfterClose is written whenever this block runs, even if no option is
        ' checked.
        If chkOutlookRunning.Checked Then
            If optOutlookRunningCloseWithoutPrompt.Checked Then
                strBuilder.AppendLine("ForceCloseOutlook=TRUE")
            ElseIf optOutlookRunningPromptAndClose.Checked Then
                ' The numeric control's value becomes the delay, for example 30 gives
                ' ForceCloseOutlookAfterPromptDelaySeconds=30.
                strBuilder.AppendLine("ForceCloseOutlookAfterPromptDelaySeconds=" & txtOutlookRunningDelayValue.Value.ToString)
            ElseIf optOutlookRunningPromptAndWait.Checked Then
                strBuilder.AppendLine("PromptCloseOutlook=TRUE")
            End If
            strBuilder.AppendLine("ReopenOutlookAfterClose=" & chkOutlookRunningReopenAfterForceClose.Checked.ToString)
        End If

        If Not String.IsNullOrEmpty(txtOL2016Autodiscover.Text) Then strBuilder.AppendLine("TargetAutoDiscoverURL=" & txtOL2016Autodiscover.Text)

        ' When the label is empty, a fresh GUID is generated on every save. It is not stored back
        ' into the label, so two saves of a new configuration write different GUIDs.
        If Not String.IsNullOrEmpty(lblSourceOrgGuid.Text) Then
            strBuilder.AppendLine("SourceEnvironmentGuid=" & lblSourceOrgGuid.Text)
        Else
            strBuilder.AppendLine("SourceEnvironmentGuid=" & Guid.NewGuid.ToString)
        End If

        ' A blank line separates each section from the next.
        strBuilder.AppendLine()


        strBuilder.AppendLine("[Reports and Logs]")

        If Not String.IsNullOrEmpty(txtLogsPath.Text) Then
            strBuilder.AppendLine("logpath=" & txtLogsPath.Text)
        End If

        ' The timeout key is written only together with GetMailboxDetails=1.
        If optGatherMailboxDetails.Checked Then
            strBuilder.AppendLine("GetMailboxDetails=1")
            If Not String.IsNullOrEmpty(txtTimeout.Text) Then strBuilder.AppendLine("GetMailboxDetailsTimeout=" & txtTimeout.Text)
        End If

        strBuilder.AppendLine()

        strBuilder.AppendLine("[ROH Config]")

        ' The [ROH Config] header is always written. Index 0 leaves the section empty, which
        ' matches cboROHUpdateMode_SelectedIndexChanged disabling the ROH group at index 0.
        If cboROHUpdateMode.SelectedIndex <> 0 Then
            Select Case cboROHUpdateMode.SelectedIndex
                Case 1
                    strBuilder.AppendLine("ROHUpdateMode=ForceROH")
                Case 2
                    strBuilder.AppendLine("ROHUpdateMode=ForceStandard")
                Case 3
                    strBuilder.AppendLine("ROHUpdateMode=OnlyIfROH")
                Case 4
                    strBuilder.AppendLine("ROHUpdateMode=SkipIfROH")
            End Select

            If chkROHModeEnabled.Checked Then
                strBuilder.AppendLine("UseRPConHTTPS=YES")
            Else
                strBuilder.AppendLine("UseRPConHTTPS=NO")
            End If

            ' Written even when the proxy server box is empty.
            strBuilder.AppendLine("ExchangeProxyServer=" & txtExchangeProxyServer.Text)

            If chkUseSSLOnly.Checked Then
                strBuilder.AppendLine("UseSSLonly=YES")
            Else
                strBuilder.AppendLine("UseSSLonly=NO")
            End If

            If chkUseExchangePrincipalName.Checked Then
                strBuilder.AppendLine("AuthenticatePrincipalName=YES")
            Else
                strBuilder.AppendLine("AuthenticatePrincipalName=NO")
            End If

            ' The msstd: prefix is added unless already present, checked case-insensitively. For
            ' example, server1 becomes msstd:server1, while MSSTD:server1 is kept as typed.
            If txtExchangePrincipalName.Text.StartsWith("msstd:", StringComparison.OrdinalIgnoreCase) Then
                strBuilder.AppendLine("ExchangePrincipalName=" & txtExchangePrincipalName.Text)
            Else
                strBuilder.AppendLine("ExchangePrincipalName=msstd:" & txtExchangePrincipalName.Text)
            End If


            If chkHTTPonFast.Checked Then
                strBuilder.AppendLine("HttpFirstOnFast=YES")
            Else
                strBuilder.AppendLine("HttpFirstOnFast=NO")
            End If

            If chkHTTPonSlow.Checked Then
                strBuilder.AppendLine("HttpFirstOnSlow=YES")
            Else
                strBuilder.AppendLine("HttpFirstOnSlow=NO")
            End If

            Select Case cboROHAuthenticationMode.SelectedIndex
                Case 0
                    strBuilder.AppendLine("ProxyAuthStyle=Basic")
                Case 1
                    strBuilder.AppendLine("ProxyAuthStyle=NTLM")
                Case 2
                    strBuilder.Append("ProxyAuthStyle=Negotiate")
            End Select

        End If

        ' Three routes lead to a write. A loaded file that still exists can be overwritten after a
        ' Yes. A No answer opens a save dialog. A path that is empty or no longer exists also goes
        ' straight to the save dialog.
        If Not String.IsNullOrEmpty(txtConfigFilePath.Text) Then
            If IO.File.Exists(txtConfigFilePath.Text) Then
                Dim ans As MsgBoxResult = MsgBox("Do you wish to overwrite the loaded config file, " & txtConfigFilePath.Text & " ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo)
                If ans = MsgBoxResult.Yes Then
                    Try
                        ' The existing file is deleted and recreated, so the new text fully
                        ' replaces the old contents.
                        IO.File.Delete(txtConfigFilePath.Text)
                        Dim sw As IO.StreamWriter = IO.File.CreateText(txtConfigFilePath.Text)
                        sw.Write(strBuilder.ToString)
                        sw.Close()
                        ' The viewer box is refreshed with exactly what was written.
                        txtConfigFile.Text = strBuilder.ToString
                    Catch ex As Exception
                        ' The form then stays open, so the edits are not lost.
                        MsgBox("Could not overwrite the existing file, " & txtConfigFilePath.Text & vbCr & "Exception: " & ex.Message, MsgBoxStyle.Information, "Overwrite Failed")
                        ' Exit Sub skips the close at the end, so the form stays open with its
                        ' edits.
                        Exit Sub
                    End Try
                Else
                    Dim sfd As New SaveFileDialog
                    sfd.AddExtension = True
                    sfd.AutoUpgradeEnabled = True
                    ' The dialog is seeded with the loaded path so the user starts from the
                    ' current name.
                    sfd.FileName = txtConfigFilePath.Text
                    sfd.Filter = "Profile Config Files (*.config)|*.config|All Files (*.*)|*.*"
                    sfd.FilterIndex = 0
                    ' The dialog itself asks before an existing name is chosen. The code then
                    ' deletes that file before writing.
                    sfd.OverwritePrompt = True
                    sfd.Title = "Select a new filename for the config file"

                    If sfd.ShowDialog(Me) = DialogResult.OK Then
                        Try
                            If IO.File.Exists(sfd.FileName) Then IO.File.Delete(sfd.FileName)
                            Dim sw As IO.StreamWriter = IO.File.CreateText(sfd.FileName)
                            sw.Write(strBuilder.ToString)
                            sw.Close()
                            txtConfigFile.Text = strBuilder.ToString
                        Catch ex As Exception
                            MsgBox("The selected file name existed but could not be overwritten, " & txtConfigFilePath.Text & vbCr & "Exception: " & ex.Message, MsgBoxStyle.Information, "Overwrite Failed")
                            Exit Sub
                        End Try
                    Else
                        ' Cancelling the dialog returns without writing or closing.
                        Exit Sub
                    End If
                    sfd = Nothing

                End If
            Else
                'Open file dialog for save

                Dim sfd As New SaveFileDialog
                sfd.AddExtension = True
                sfd.AutoUpgradeEnabled = True
                ' Same dialog setup as the No branch above. Here the loaded path no longer exists
                ' on disk, so the user must pick where to write.
                sfd.FileName = txtConfigFilePath.Text
                sfd.Filter = "Profile Config Files (*.config)|*.config|All Files (*.*)|*.*"
                sfd.FilterIndex = 0
                sfd.OverwritePrompt = True
                sfd.Title = "Select a new filename for the config file"

                If sfd.ShowDialog(Me) = DialogResult.OK Then
                    Try
                        If IO.File.Exists(sfd.FileName) Then IO.File.Delete(sfd.FileName)
                        Dim sw As IO.StreamWriter = IO.File.CreateText(sfd.FileName)
                        sw.Write(strBuilder.ToString)
                        sw.Close()
                        txtConfigFile.Text = strBuilder.ToString
                    Catch ex As Exception
                        MsgBox("The selected file name existed but could not be overwritten, " & txtConfigFilePath.Text & vbCr & "Exception: " & ex.Message, MsgBoxStyle.Information, "Overwrite Failed")
                        Exit Sub
                    End Try
                Else
                    ' A cancel here also keeps the form open.
                    Exit Sub
                End If
                sfd = Nothing
            End If
        Else
            'Open file dialog for save

            Dim sfd As New SaveFileDialog
            sfd.AddExtension = True
            sfd.AutoUpgradeEnabled = True
            ' With no loaded path, the dialog opens with an empty file name.
            sfd.FileName = txtConfigFilePath.Text
            sfd.Filter = "Profile Config Files (*.config)|*.config|All Files (*.*)|*.*"
            sfd.FilterIndex = 0
            sfd.OverwritePrompt = True
            sfd.Title = "Select a new filename for the config file"

            If sfd.ShowDialog(Me) = DialogResult.OK Then
                Try
                    If IO.File.Exists(sfd.FileName) Then IO.File.Delete(sfd.FileName)
                    Dim sw As IO.StreamWriter = IO.File.CreateText(sfd.FileName)
                    sw.Write(strBuilder.ToString)
                    sw.Close()
                    txtConfigFile.Text = strBuilder.ToString
                Catch ex As Exception
                    MsgBox("The selected file name existed but could not be overwritten, " & txtConfigFilePath.Text & vbCr & "Exception: " & ex.Message, MsgBoxStyle.Information, "Overwrite Failed")
                    Exit Sub
                End Try
            Else
                ' A cancel leaves the form open, and _DontPromptClose stays unset.
                Exit Sub
            End If
            sfd = Nothing
        End If

        ' This runs only once a file was written. The form then closes without the unsaved-changes
        ' prompt.
        _DontPromptClose = True
        ' The companion frmParams window is closed first. Me.Close then raises FormClosing, which
        ' sees _DontPromptClose set, skips the prompt and closes frmParams again.
        frmParams.Close()
        Me.Close()
    End Sub

    Private Sub btnConfigFile_Click(sender As Object, e As EventArgs) Handles btnConfigFile.Click
        ' This button only switches tabsMain to a page. The page's controls are what the save
        ' handler reads, so navigation changes no configuration state.
        tabsMain.SelectedTab = page_ConfigFile.Tab
    End Sub

    Private Sub btnProfileUpdateFilepuf_Click(sender As Object, e As EventArgs) Handles btnProfileUpdateFilepuf.Click
        tabsMain.SelectedTab = page_PUFFile.Tab
    End Sub

    Private Sub btnStartupDialog_Click(sender As Object, e As EventArgs) Handles btnStartupDialog.Click
        tabsMain.SelectedTab = page_ShowDialog.Tab
    End Sub

    Private Sub btnRPCEncryption_Click(sender As Object, e As EventArgs) Handles btnRPCEncryption.Click
        tabsMain.SelectedTab = page_RPCEncryption.Tab
    End Sub

    Private Sub btnProfileRename_Click(sender As Object, e As EventArgs) Handles btnProfileRename.Click
        tabsMain.SelectedTab = page_RenameProfile.Tab
    End Sub

    Private Sub btnCachedMode_Click(sender As Object, e As EventArgs) Handles btnCachedMode.Click
        tabsMain.SelectedTab = page_CachedMode.Tab
    End Sub

    Private Sub btnPSTReconnect_Click(sender As Object, e As EventArgs) Handles btnPSTReconnect.Click
        tabsMain.SelectedTab = page_PSTReconnect.Tab
    End Sub

    Private Sub btnLogsFolder_Click(sender As Object, e As EventArgs) Handles btnLogsFolder.Click
        tabsMain.SelectedTab = page_Logs.Tab
    End Sub

    Private Sub btnMailboxDetails_Click(sender As Object, e As EventArgs)
        tabsMain.SelectedTab = page_MailboxDetails.Tab
    End Sub

    Private Sub btnRPCoverHTTPs_Click(sender As Object, e As EventArgs) Handles btnRPCoverHTTPs.Click
        tabsMain.SelectedTab = page_ROH.Tab
    End Sub

    Private Sub frmProfConfig_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' AndAlso ensures the warning is shown only when no save has happened. Choosing Cancel
        ' sets e.Cancel so the form stays open. Any other outcome also closes frmParams.
        If _DontPromptClose = False AndAlso (MsgBox("Closing this window does not automatically save changes.  If you have made changes that you have not saved, you should Cancel this dialog and click 'Save config file and close'.", MsgBoxStyle.OkCancel + MsgBoxStyle.Information, "Confirm Close") = MsgBoxResult.Cancel) Then
            e.Cancel = True
        Else
            frmParams.Close()
        End If
    End Sub

    Private Sub frmProfConfig_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Empties the group's secondary heading text at startup.
        grpConfigurableItems.ValuesSecondary.Heading = "" 'Clear the secondary heading of the configurable items box

        'Check if a file was passed in the commmand line.

        If Command.Length <> 0 AndAlso IO.File.Exists(Command.Trim) Then
            Dim strContents As String = IO.File.ReadAllText(Command.Trim)
            txtConfigFile.Text = strContents
            txtConfigFilePath.Text = Command.Trim
            ' The raw text is shown in the viewer, and the same text is passed to LoadConfig to
            ' fill the controls.
            LoadConfig(strContents)
            ' With a file supplied on the command line, the browse buttons and label are hidden
            ' and the path box is read-only, so a save targets that file unless the user declines
            ' the overwrite.
            btnBrowseConfigFile.Visible = False
            txtConfigFilePath.TextBox.ReadOnly = True
            lblConfigFile.Visible = False
            btnBrowsePUFFile.Visible = False
        End If

    End Sub

    Private Sub cboROHUpdateMode_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboROHUpdateMode.SelectedIndexChanged
        ' Index 0 disables the ROH settings, since the save handler writes no ROH keys at that
        ' index.
        grpROHSettings.Enabled = cboROHUpdateMode.SelectedIndex > 0
    End Sub

    Private Sub btnBrowseBitmap_Click(sender As Object, e As EventArgs) Handles btnBrowseBitmap.Click
        Dim ofd As New OpenFileDialog
        ofd.Title = "Select a windows bitmap file"
        ofd.AddExtension = True
        ' Only an existing .bmp file can be chosen. Cancelling leaves the current path unchanged.
        ofd.CheckFileExists = True
        ofd.CheckPathExists = True
        ofd.DefaultExt = ".bmp"
        ofd.DereferenceLinks = True
        ofd.Filter = "Windows Bitmaps (*.bmp)|*.bmp"
        ofd.FilterIndex = 0
        ofd.Multiselect = False
        If ofd.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            txtBitmapLocation.Text = ofd.FileName
        End If
        ofd = Nothing
    End Sub

    Private Sub optOSTLocationCustom_CheckedChanged(sender As Object, e As EventArgs) Handles optOSTLocationCustom.CheckedChanged
        ' The path box is editable only while the custom option is checked, matching the save
        ' handler, which writes CachedModeOSTPath only for that option.
        txtOSTLocation.Enabled = optOSTLocationCustom.Checked
    End Sub

    ''' <summary>
    ''' Clicking the checkbox also toggles it, and navigates to the OST page at the same time.
    ''' </summary>
    Private Sub chkOSTFileLocation_Click(sender As Object, e As EventArgs) Handles chkOSTFileLocation.Click
        tabsMain.SelectedTab = page_OSTLocation.Tab
    End Sub

    Private Sub btnOpenPreDialog_Click(sender As Object, e As EventArgs) Handles btnOpenPreDialog.Click
        ' Before the script runs, only the "will update" copy controls and labels are relevant, so
        ' the "was updated" set is hidden and the other set shown.
        frmParams.copyPrimaryMailboxWasUpdated.Hide()
        frmParams.copySecondaryMailboxesUpdatedProviderUIDs.Hide()
        frmParams.copySecondaryMailboxesUpdatedX500.Hide()
        frmParams.lblPriMbxWasUpdated.Hide()
        frmParams.lblSecMbxsUpdatedPvdrUIDs.Hide()
        frmParams.lblSecMbxsUpdatedX500.Hide()

        frmParams.copyPrimaryMailboxWillUpdate.Show()
        frmParams.copySecondaryMailboxesWillUpdateProviderUIDs.Show()
        frmParams.copySecondaryMailboxesWillUpdateX500.Show()
        frmParams.lblPriMbxWillUpdate.Show()
        frmParams.lblSecMbxsWillUpdateUIDs.Show()
        frmParams.lblSecMbxsWillUpdateX500s.Show()
        frmParams.Show()
    End Sub

    Private Sub btnOpenPostDialog_Click(sender As Object, e As EventArgs) Handles btnOpenPostDialog.Click
        ' The post-script view is the mirror image: the "was updated" controls are shown and the
        ' "will update" set is hidden.
        frmParams.copyPrimaryMailboxWasUpdated.Show()
        frmParams.copySecondaryMailboxesUpdatedProviderUIDs.Show()
        frmParams.copySecondaryMailboxesUpdatedX500.Show()
        frmParams.lblPriMbxWasUpdated.Show()
        frmParams.lblSecMbxsUpdatedPvdrUIDs.Show()
        frmParams.lblSecMbxsUpdatedX500.Show()

        frmParams.copyPrimaryMailboxWillUpdate.Hide()
        frmParams.copySecondaryMailboxesWillUpdateProviderUIDs.Hide()
        frmParams.copySecondaryMailboxesWillUpdateX500.Hide()
        frmParams.lblPriMbxWillUpdate.Hide()
        frmParams.lblSecMbxsWillUpdateUIDs.Hide()
        frmParams.lblSecMbxsWillUpdateX500s.Hide()
        frmParams.Show()
    End Sub

    Private Sub btnRemoveOutlookServices_Click(sender As Object, e As EventArgs) Handles btnRemoveOutlookServices.Click
        tabsMain.SelectedTab = page_Remove_Outlook_Services.Tab
    End Sub

    Private Sub chkProfileBackup_Click(sender As Object, e As EventArgs) Handles chkProfileBackup.Click
        tabsMain.SelectedTab = page_Profile_Backup.Tab
    End Sub

    Private Sub btnPreScript_Click(sender As Object, e As EventArgs) Handles btnPreScript.Click
        tabsMain.SelectedTab = page_Pre_Update_Script.Tab
    End Sub

    Private Sub btnPostScript_Click(sender As Object, e As EventArgs) Handles btnPostScript.Click
        tabsMain.SelectedTab = page_Post_Update_Script.Tab
    End Sub


    Private Sub tabsMain_SelectedTabChanged(sender As Object, e As Infragistics.Win.UltraWinTabControl.SelectedTabChangedEventArgs) Handles tabsMain.SelectedTabChanged
        ' The parameter window stays visible only while a pre- or post-script page is selected.
        ' Any other tab hides it.
        If e.Tab IsNot page_Pre_Update_Script.Tab AndAlso e.Tab IsNot page_Post_Update_Script.Tab Then
            frmParams.Hide()
        End If
    End Sub


    Private Sub btnBrowsePreScript_Click(sender As Object, e As EventArgs) Handles btnBrowsePreScript.Click
        ' A new selection rebuilds the parameters from the chosen verb, so existing text would be
        ' replaced. Answering No leaves both fields unchanged.
        If txtPreScriptParameters.Text <> "" Then
            Dim answer As DialogResult = KryptonMessageBox.Show(Me, "Your existing script parameters will be removed if you select a different script.  Are you sure you want to do this?", "Select script/exe", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

            If answer = DialogResult.No Then Exit Sub

            txtPreScriptParameters.Text = ""
        End If

        Dim ofd As New OpenFileDialog
        ofd.Title = "Select a script or program"
        ofd.AddExtension = True
        ofd.AutoUpgradeEnabled = True
        ofd.CheckFileExists = True
        ofd.CheckPathExists = True
        ofd.DefaultExt = ".exe"
        ofd.DereferenceLinks = True
        ' The script filter comes first. FilterIndex 0 is passed as set here.
        ofd.Filter = "Script Files|*.vbs;*.wsh;*.bat;*.cmd;*.ps1|Executable Files (*.exe)|*.exe|All files (*.*)|*.*"
        ofd.FilterIndex = 0
        ofd.Multiselect = False
        If ofd.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' An .exe is used directly as the pre-script with no parameters. Any other file goes
            ' through the verb lookup so its handling program can be found.
            If Not ofd.FileName.EndsWith(".exe", StringComparison.OrdinalIgnoreCase) Then
                'It's not an exe, but a script.
                'Determine the handler (VERB).

                Dim scriptFile As String = ofd.FileName

                'Get the verbs registered for this file type
                Dim verbs As Dictionary(Of String, String) = GetVerbsForDocument(scriptFile)

                ' With several verbs, the user picks one in a task dialog. Exactly one verb is
                ' used without asking, and zero verbs ends with a message.
                If verbs.Count > 1 Then
                    Dim td As New KryptonTaskDialog
                    td.CommonButtons = TaskDialogButtons.OK
                    td.Content = "Select the verb to use to execute the script:"
                    td.Icon = MessageBoxIcon.Question

                    For Each vKVP As KeyValuePair(Of String, String) In verbs
                        ' Only verbs whose command text contains .exe, in any case, become
                        ' choices. The verb name is the radio text, and the full command is the
                        ' extra text parsed below.
                        If Not String.IsNullOrEmpty(vKVP.Value) AndAlso vKVP.Value.ToLower.Contains(".exe") Then
                            td.RadioButtons.Add(New KryptonTaskDialogCommand With {.Text = vKVP.Key, .ExtraText = vKVP.Value})
                        End If
                    Next

                    td.WindowTitle = "Choose verb"
                    ' The dialog has just an OK button. Afterwards, DefaultRadioButton holds the
                    ' chosen entry, or Nothing if none was picked.
                    td.ShowDialog(Me)

                    'Determine the selected verb exe
                    If td.DefaultRadioButton IsNot Nothing Then
                        'Here we can assume that the verb is being handled by an executable named in the value.
                        Dim match As Match = Regex.Match(td.DefaultRadioButton.ExtraText, """?(?<exe>(?:[^!/<>?*""]+\\)?[^:\\!/<>?*""]+\.[^:\\!/<>?*""]+)""?\s*(?<args>.+$)", RegexOptions.Compiled)


                        ' The pattern allows an optional quote, then an optional folder part
                        ' ending in a backslash, then a file name containing a dot, then an
                        ' optional quote. Whitespace follows, and the rest of the line becomes
                        ' args. For example, "C:\Tools\Engine.exe" "%1" %* gives exe
                        ' C:\Tools\Engine.exe and args "%1" %*. If nothing matches, both groups
                        ' are empty strings, so both boxes are cleared.
                        txtPreScript.Text = match.Groups("exe").Value

                        Dim tmpArgs As String = match.Groups("args").Value
                        ' %1 becomes the selected script path and %* is dropped. With script
                        ' D:\s\a.vbs, the args "%1" %* become "D:\s\a.vbs" followed by a trailing
                        ' space.
                        tmpArgs = tmpArgs.Replace("%1", scriptFile)
                        tmpArgs = tmpArgs.Replace("%*", "")
                        txtPreScriptParameters.Text = tmpArgs
                        ' Only leading whitespace is trimmed. A trailing space left by removing %*
                        ' remains.
                        txtPreScriptParameters.Text = Regex.Replace(txtPreScriptParameters.Text, "^\s+", "")
                    Else
                        ' Any earlier parameters were already cleared before browsing, while the
                        ' script path box keeps its old value.
                        KryptonMessageBox.Show(Me, "No verb was selected.  Please browse for the script again and choose an appropriate verb.", "Verb required", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        ofd.Dispose()
                        Exit Sub
                    End If
                    td = Nothing
                ElseIf verbs.Count = 1 Then
                    'If there is only one verb, then we can assume that the exe that it names is the engine that will run it.  Presumably...
                    Dim match As Match = Regex.Match((New List(Of String)(verbs.Values))(0), """(?<exe>[^!:/<>?*""].+?)""\s*(?<args>.+$)", RegexOptions.Compiled)

                    ' This pattern requires the engine path to be quoted and a non-empty argument
                    ' part to follow. For example, "C:\Tools\Engine.exe" "%1" gives exe
                    ' C:\Tools\Engine.exe and args "%1". An unquoted command, or one with no
                    ' arguments, matches nothing and leaves both boxes empty.
                    txtPreScript.Text = match.Groups("exe").Value

                    Dim tmpArgs As String = match.Groups("args").Value
                    ' The same placeholder substitution and leading-space trim are applied as in
                    ' the multi-verb branch.
                    tmpArgs = tmpArgs.Replace("%1", scriptFile)
                    tmpArgs = tmpArgs.Replace("%*", "")
                    txtPreScriptParameters.Text = tmpArgs
                    txtPreScriptParameters.Text = Regex.Replace(txtPreScriptParameters.Text, "^\s+", "")
                Else
                    'Could not determine the exe that handles that file type.
                    KryptonMessageBox.Show(Me, "Unable to determine the engine associated with the selected file.  Try browsing for the script engine EXE and making your script file the first parameter.", "Associated exe not found", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    ' The dialog is disposed before every early exit, as well as at the normal
                    ' end.
                    ofd.Dispose()
                    Exit Sub
                End If
            Else
                'It's an exe.
                txtPreScript.Text = ofd.FileName
            End If
        End If

        ' Reached after an exe choice, a completed verb choice or a cancelled dialog.
        ofd.Dispose()
        ofd = Nothing

    End Sub

End Class
