' Builds or checks the profile-update configuration file (prof.config) for the migration wizard,
' and handles the source-selection list, the side-panel links and picking a settings package file.
' ShowProfileConfigUI assembles prof.config text from XML literal templates chosen by the target
' Exchange version and writes it to disk, or validates an existing file. It then opens an editor
' dialog on the result. The list-view handlers change migrationPack.MigrationSelections and the
' SourceRecipient objects held in item tags, so the package and the list stay in step. Both
' list-view handlers end the list's batch update in Finally blocks.
Imports System.IO
Imports System.Text.RegularExpressions
Imports ComponentFactory.Krypton.Toolkit
Imports Infragistics.Win.Misc
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win.UltraWinListView
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.DomainObjects
Imports CommonClasses = Ellerix.CommonClasses
Imports MigTypes = Ellerix.TORRADORCommon.DomainObjects.MigrationType


Partial Public Class FormMigration
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns False only when generation, the Office 365 certificate lookup, the file write or the
    ''' dialog launch throws. Declining to create a missing file still returns True. With
    ''' ShowMsgBoxAlert False, a missing file is generated without asking. ShowIfConfigFileExists
    ''' controls whether an existing file that passes validation is still opened in the editor.
    ''' </summary>
    Private Function ShowProfileConfigUI(ProfileManagerPath As String, Optional ShowMsgBoxAlert As Boolean = True, Optional ShowIfConfigFileExists As Boolean = True) As Boolean
        Dim RetVal As Boolean = True
        Try

            'Step One:  Check if the path we are sending has a prof.config.. If it doesd, show a config dialog
            If Not File.Exists(ProfileManagerPath & "\prof.config") Then
                ' Generation runs when the caller suppressed the prompt or the user answers Yes. A
                ' No falls through to the Else branch, which opens an empty editor.
                If Not ShowMsgBoxAlert OrElse MsgBox("A Profile Manager configuration file is required and the location provided does not contain one. Would you like to launch the Profile Manager Configuration Editor to build one?", MsgBoxStyle.YesNo, "Missing Profile Manager Config settings") = MsgBoxResult.Yes Then
' Jump target for the existing-file branch below, so an invalid config can be overwritten by a
' freshly generated template.
TryAgain:
                    'Look up the suggested "template" from the Target Office 365/Exchange Version and Ellerix Service Mailbox
                    Dim AutodiscoverTemplateXML As XElement

                    Dim ExchOnPremTemplateEXCH15 As XElement
                    Dim ExchOnPremTemplateEXCH16 As XElement
                    Dim ExchOnPremTemplateEXCH18 As XElement
                    ' Only O365, 2013, 2016 and 2019 targets get an autodiscover line. Each
                    ' on-premises version reads its external Outlook Anywhere proxy from the
                    ' target domain controller through LDAP. The url element is later flattened by
                    ' .Value, so its text becomes one line of the form
                    ' TargetAutoDiscoverURL=<proxy>.
                    If Me.migrationPack.MigrationType.TargetExchangeVersion > MigTypes.ExchangeVersion.Exch2007 AndAlso Me.migrationPack.MigrationType.TargetExchangeVersion <> MigTypes.ExchangeVersion.Exch2010 Then
                        If Me.migrationPack.MigrationType.TargetExchangeVersion = MigTypes.ExchangeVersion.O365 Then
                            ' Office 365 uses a fixed autodiscover host rather than an LDAP
                            ' lookup.
                            ExchOnPremTemplateEXCH16 = New XElement("url")
                            ExchOnPremTemplateEXCH16.Add("TargetAutoDiscoverURL=autodiscover-s.outlook.com")
                            AutodiscoverTemplateXML = ExchOnPremTemplateEXCH16
                        ElseIf Me.migrationPack.MigrationType.TargetExchangeVersion = MigTypes.ExchangeVersion.Exch2013 Then
                            Dim oaSettings As CommonClasses.LDAP.Utilities.OutlookAnywhereSettings = Ellerix.CommonClasses.LDAP.Utilities.GetExchangeExternalOutlookAnywhereSettings(Me.migrationPack.TargetEnvironment.DomainController.GetDirObject(False), CommonClasses.LDAP.Utilities.ModernExchangeVersions.Exch2013)
                            ExchOnPremTemplateEXCH15 = New XElement("url")
                            ExchOnPremTemplateEXCH15.Add("TargetAutoDiscoverURL=")
                            ExchOnPremTemplateEXCH15.Add(oaSettings.ProxyServer)
                            AutodiscoverTemplateXML = ExchOnPremTemplateEXCH15

                        ElseIf Me.migrationPack.MigrationType.TargetExchangeVersion = MigTypes.ExchangeVersion.Exch2016 Then
                            Dim oaSettings As CommonClasses.LDAP.Utilities.OutlookAnywhereSettings = Ellerix.CommonClasses.LDAP.Utilities.GetExchangeExternalOutlookAnywhereSettings(Me.migrationPack.TargetEnvironment.DomainController.GetDirObject(False), CommonClasses.LDAP.Utilities.ModernExchangeVersions.Exch2016)
                            ExchOnPremTemplateEXCH16 = New XElement("url")
                            ExchOnPremTemplateEXCH16.Add("TargetAutoDiscoverURL=")
                            ExchOnPremTemplateEXCH16.Add(oaSettings.ProxyServer)
                            AutodiscoverTemplateXML = ExchOnPremTemplateEXCH16
                        ElseIf Me.migrationPack.MigrationType.TargetExchangeVersion = MigTypes.ExchangeVersion.Exch2019 Then
                            Dim oaSettings As CommonClasses.LDAP.Utilities.OutlookAnywhereSettings = Ellerix.CommonClasses.LDAP.Utilities.GetExchangeExternalOutlookAnywhereSettings(Me.migrationPack.TargetEnvironment.DomainController.GetDirObject(False), CommonClasses.LDAP.Utilities.ModernExchangeVersions.Exch2019)
                            ExchOnPremTemplateEXCH18 = New XElement("url")
                            ExchOnPremTemplateEXCH18.Add("TargetAutoDiscoverURL=")
                            ExchOnPremTemplateEXCH18.Add(oaSettings.ProxyServer)
                            AutodiscoverTemplateXML = ExchOnPremTemplateEXCH18
                        End If
                    End If


                    ' Embedded expressions fill in the control-file name, taken without its folder
                    ' from the wizard textbox, and the source organisation GUID. The auth line
                    ' depends on the target: mapiAuthAnon for Office 365, RPC encryption for
                    ' everything else. The [ROH Config] header is left empty here, and the
                    ' RPC-over-HTTP keys are appended below it in the next step.
                    Dim templateXML As XElement = <profconfig>
                                                    [Profile Update Manager]
                                                    puffile=<%= System.IO.Path.GetFileName(Me.txtProfileControlFileLocation.Text) %>
                                                    showdialog=YES
                                                    renameProfileAfterUpdate=YES
                                                    cachedmode = PreserveExisting
                                                    cachedModeDownloadOption=Default
                                                    cachedModePFFavs=Default
                                                    DoMapiBackup=1
                                                    DoRegistryBackup=1
                                                    <%= If(Me.migrationPack.MigrationType.TargetExchangeVersion = MigTypes.ExchangeVersion.O365, "mapiAuthAnon=YES", "enableRPCEncryption=YES") %>
                                                    SourceEnvironmentGuid=<%= Me.migrationPack.SourceEnvironment.ExchangeOrgInfo.OrgGUID %>
                                                    PromptCloseOutlook=True
                                                   <%= AutodiscoverTemplateXML %>

                                                    [Reports and Logs]
                                                    logpath=logs

                                                    [ROH Config]

                                                      </profconfig>


                    ' .Value concatenates every text node, the nested url element included, and
                    ' drops the element tags, which leaves plain INI-style text.
                    Dim newFileToBeWritten As String = templateXML.Value

                    ' On-premises 2013 and later always get a forced RPC-over-HTTPS block. The
                    ' Outlook Anywhere version is mapped from the migration enum to the LDAP
                    ' utility's enum before the lookup.
                    If Me.migrationPack.MigrationType.TargetExchangeVersion >= MigTypes.ExchangeVersion.Exch2013 AndAlso Me.migrationPack.MigrationType.TargetExchangeVersion <> MigTypes.ExchangeVersion.O365 Then
                        Dim oaSettings As CommonClasses.LDAP.Utilities.OutlookAnywhereSettings

                        Dim OAExchangeVersion As Int32

                        If Me.migrationPack.MigrationType.TargetExchangeVersion = MigTypes.ExchangeVersion.Exch2013 Then
                            OAExchangeVersion = CommonClasses.LDAP.Utilities.ModernExchangeVersions.Exch2013
                        ElseIf Me.migrationPack.MigrationType.TargetExchangeVersion = MigTypes.ExchangeVersion.Exch2016 Then
                            OAExchangeVersion = CommonClasses.LDAP.Utilities.ModernExchangeVersions.Exch2016
                        ElseIf Me.migrationPack.MigrationType.TargetExchangeVersion = MigTypes.ExchangeVersion.Exch2019 Then
                            OAExchangeVersion = CommonClasses.LDAP.Utilities.ModernExchangeVersions.Exch2019
                        End If

                        oaSettings = Ellerix.CommonClasses.LDAP.Utilities.GetExchangeExternalOutlookAnywhereSettings(Me.migrationPack.TargetEnvironment.DomainController.GetDirObject(False), OAExchangeVersion)

                        ' AuthenticatePrincipalName is YES only when LDAP returned a principal
                        ' name. Otherwise it is NO, and ExchangePrincipalName is written as a bare
                        ' msstd: prefix.
                        Dim OAxml As XElement = <roh>
                                                ROHUpdateMode=ForceROH
                                                UseRPConHTTPS=YES
                                                ExchangeProxyServer=<%= oaSettings.ProxyServer %>
                                                UseSSLonly=YES
                                                AuthenticatePrincipalName=<%= If(String.IsNullOrEmpty(oaSettings.PrincipalName), "NO", "YES") %>
                                                ExchangePrincipalName=msstd:<%= oaSettings.PrincipalName %>
                                                HttpFirstOnFast=YES
                                                HttpFirstOnSlow=YES
                                                ProxyAuthStyle=<%= oaSettings.AuthenticationType.ToString %></roh>

                        ' Appending after the template puts these keys under the trailing [ROH
                        ' Config] header.
                        newFileToBeWritten = newFileToBeWritten & OAxml.Value

                    ElseIf Me.migrationPack.MigrationType.TargetExchangeVersion = MigTypes.ExchangeVersion.O365 Then
                        Try

                            Dim OArpconfig As Ellerix.TORRADORCommon.HelperClass.SANinfo = Ellerix.TORRADORCommon.HelperClass.GetSANsFromCert("https://" & Me.migrationPack.TargetOffice365Info.JumpMailbox.AutoDiscoverInfo.RPCoverHTTPExchangeProxyServer & "/rpc")

                            Dim OAxml As XElement = <roh>
                                                ROHUpdateMode=ForceROH
                                                UseRPConHTTPS=YES
                                                ExchangeProxyServer=<%= Me.migrationPack.TargetOffice365Info.JumpMailbox.AutoDiscoverInfo.RPCoverHTTPExchangeProxyServer %>
                                                UseSSLonly=YES
                                                AuthenticatePrincipalName=<%= If(String.IsNullOrEmpty(OArpconfig.CertificatePrincipalName), "NO", "YES") %>
                                                ExchangePrincipalName=msstd:<%= OArpconfig.CertificatePrincipalName %>
                                                HttpFirstOnFast=YES
                                                HttpFirstOnSlow=YES
                                                ProxyAuthStyle=<%= Me.migrationPack.TargetOffice365Info.JumpMailbox.AutoDiscoverInfo.RPCoverHTTPProxyAuthticationMode %></roh>
                            newFileToBeWritten = newFileToBeWritten & OAxml.Value
                        Catch ex As Exception
                            ' The failure is appended to UnhandledExceptions.txt beside the
                            ' executable, with a timestamp, the process name and the stack trace,
                            ' in which one namespace word is replaced. Then the method returns
                            ' False without writing any file.
                            File.AppendAllText(My.Application.Info.DirectoryPath & "\" & "UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - Current Method: FormMigration.DoWizardStartMigrationConsole" & vbCrLf & vbTab & ex.Message & vbCrLf & Replace(ex.StackTrace, "Ellerix", "Application", , , CompareMethod.Text) & vbCrLf & vbCrLf)

                            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "Error while updating the Ellerix Office 365 Service Mailbox.")
                            Return False
                        End Try


                    End If


                    'Now remove extra whitespaces from our config file, if there are any.
                    newFileToBeWritten = Regex.Replace(newFileToBeWritten, "^\s*(?=[a-z[])", String.Empty, RegexOptions.IgnoreCase Or RegexOptions.Multiline Or RegexOptions.Compiled)
                    ' The replace above strips indentation before any line starting with a letter
                    ' or '['. Because \s also matches line breaks, it removes blank lines too:
                    ' "YES\n   \n   [Reports" becomes "YES\n[Reports". This replace turns each LF
                    ' into CRLF, giving the file Windows line endings.
                    newFileToBeWritten = Regex.Replace(newFileToBeWritten, "(?!\r)\n", vbCrLf, RegexOptions.Multiline)

                    Try
                        ' The file is written before the editor opens, so the generated config
                        ' exists on disk even if the user closes the dialog without changes.
                        File.WriteAllText(ProfileManagerPath & "\prof.config", newFileToBeWritten)
                        ' The editor gets both the raw text and a parsed copy through LoadConfig.
                        ' Browsing is hidden and the path is read-only, so edits stay tied to this
                        ' folder's prof.config.
                        Dim prcfg As New Ellerix.Applications.Exchange.frmProfConfig
                        prcfg.txtConfigFile.Text = newFileToBeWritten
                        prcfg.txtConfigFilePath.Text = ProfileManagerPath & "\prof.config"
                        prcfg.LoadConfig(newFileToBeWritten)
                        prcfg.btnBrowseConfigFile.Visible = False
                        prcfg.txtConfigFilePath.TextBox.ReadOnly = True
                        prcfg.lblConfigFile.Visible = False
                        prcfg.ShowDialog(Me)
                        prcfg.Dispose()
                    Catch ex As Exception
                        MsgBox("Could not build the Profile Manager configuration file. The error was: " & ex.Message.ToLower, MsgBoxStyle.Critical, "Error creating file")
                        Return False
                    End Try
                Else
                    ' Reached when the user declines generation. The editor opens with no content
                    ' or path.
                    Dim prcfg As New Ellerix.Applications.Exchange.frmProfConfig
                    prcfg.txtConfigFilePath.TextBox.ReadOnly = True
                    prcfg.ShowDialog(Me)
                    prcfg.Dispose()
                End If
            Else
                ' The loop leaves only through Exit Do or the GoTo. Each pass re-reads the file,
                ' so changes saved in the editor are checked again.
                Dim DoTryAgain As Boolean = True
                Do Until DoTryAgain = False
                    Dim ExistingPrfConfigFileContents As String = File.ReadAllText(ProfileManagerPath & "\prof.config")
                    If Me.migrationPack.MigrationType.TargetExchangeVersion = MigTypes.ExchangeVersion.O365 Then
                        ' The key must start a line and its value must begin with y. "mapiAuthAnon
                        ' = YES" passes, while "  mapiAuthAnon=YES" with leading spaces fails, and
                        ' so does "mapiAuthAnon=NO".
                        If Not Regex.IsMatch(ExistingPrfConfigFileContents, "^mapiauthanon\s*=\s*y", RegexOptions.Multiline Or RegexOptions.IgnoreCase) Then
                            ' OK discards the existing file by regenerating from the template.
                            ' Cancel forces the editor open so the user can fix it by hand.
                            If KryptonMessageBox.Show(Me, "The existing config file is not configured correctly for Office 365.  MAPI Anonymous Authentication is required.  Press cancel to edit the config as-is, or OK to overwrite the current config with a standard Office 365 template. " & vbCrLf & "Overwrite the config?", "Config file issue", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) = DialogResult.OK Then
                                GoTo TryAgain
                            Else
                                ShowIfConfigFileExists = True
                            End If
                        End If
                    ElseIf Me.migrationPack.MigrationType.TargetExchangeVersion >= MigTypes.ExchangeVersion.Exch2013 Then
                        ' Checks only that an ExchangeProxyServer key starts some line. Its value
                        ' may even be empty.
                        If Not Regex.IsMatch(ExistingPrfConfigFileContents, "^exchangeproxyserver\s*=\s*", RegexOptions.IgnoreCase Or RegexOptions.Multiline) Then
                            If KryptonMessageBox.Show(Me, "The existing config file is not configured correctly for Exchange 2013 and higher.  RPC-over-HTTP is required.  Press cancel to edit the config as-is, or OK to overwrite the current config with a standard Exchange2013/2016/2019 template. " & vbCrLf & "Overwrite the config?", "Config file issue", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) = DialogResult.OK Then
                                GoTo TryAgain
                            Else
                                ShowIfConfigFileExists = True
                            End If
                        End If
                    End If

                    ' A file that passed validation, with the caller not asking to show existing
                    ' files, ends the loop without opening the editor.
                    If Not ShowIfConfigFileExists Then Exit Do
                    Dim prcfg As New Ellerix.Applications.Exchange.frmProfConfig
                    Dim existingPrfConfigFile As String = File.ReadAllText(ProfileManagerPath & "\prof.config")
                    prcfg.txtConfigFile.Text = existingPrfConfigFile
                    prcfg.txtConfigFilePath.Text = ProfileManagerPath & "\prof.config"
                    prcfg.LoadConfig(existingPrfConfigFile)
                    prcfg.btnBrowseConfigFile.Visible = False
                    prcfg.txtConfigFilePath.TextBox.ReadOnly = True
                    prcfg.lblConfigFile.Visible = False
                    prcfg.ShowDialog(Me)
                    prcfg.Dispose()
                    ' Cleared after the dialog, so the next pass opens the editor again only if
                    ' the file still fails validation and the user picks Cancel.
                    ShowIfConfigFileExists = False
                Loop
            End If


        Catch ex As Exception
            ' Errors from the outer block, including LDAP lookups, template building and file
            ' reads, end here with False.
            MsgBox("Could not launch the Profile Manager configuration wizard. The error was: " & ex.Message.ToLower, MsgBoxStyle.Critical, "Error creating file")
            Return False
        End Try

        Return RetVal
    End Function

    ''' <summary>
    ''' Toggles the VIP flag of each selected item on its own, so a mixed selection is flipped item
    ''' by item and not made uniform. For example, two VIP items and one non-VIP item become two
    ''' non-VIP and one VIP.
    ''' </summary>
    Private Sub BtnMarkASVIP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnMarkASVIP.Click
        Dim li As UltraListViewItem
        If Me.lstvSourceSelectionsLV.SelectedItems.Count <> 0 Then
            Dim rec As Ellerix.TORRADORCommon.DomainObjects.SourceRecipient
            Try
                Me.Cursor = Cursors.WaitCursor
                Me.lstvSourceSelectionsLV.SuspendLayout()
                Me.lstvSourceSelectionsLV.BeginUpdate()
                For Each li In Me.lstvSourceSelectionsLV.SelectedItems
                    ' The tag is accessed late-bound. Each tag is expected to expose a
                    ' SourceRecipient, whose flag is the value the migration package uses.
                    rec = li.Tag.SourceRecipient
                    If rec.ISVIPUser = True Then
                        rec.ISVIPUser = False
                        ' Sub-item 9 is the list column that mirrors ISVIPUser, and it is updated
                        ' together with the recipient so the display matches the data.
                        li.SubItems(9).Value = False
                    Else
                        rec.ISVIPUser = True
                        li.SubItems(9).Value = True
                    End If

                Next
            Catch ex As Exception
            Finally
                Me.Cursor = Cursors.Default
                Me.lstvSourceSelectionsLV.EndUpdate()
                Me.lstvSourceSelectionsLV.ResumeLayout()

            End Try
        Else
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Removes the selected entries from the migration package and then rebuilds the whole list
    ''' from the package, so the list view reflects exactly what remains.
    ''' </summary>
    Private Sub butRemoveSelected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butRemoveSelected.Click
        Me.Cursor = Cursors.WaitCursor

        Try

            Dim lstvselitems As UltraListViewSelectedItemsCollection = Me.lstvSourceSelectionsLV.SelectedItems

            ' An empty selection returns early. The Finally still runs EndUpdate, even though
            ' BeginUpdate has not been called yet.
            If lstvselitems.Count = 0 Then
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
            'Do removal
            Me.lstvSourceSelectionsLV.BeginUpdate()
            Dim sourceItems As UltraListViewItem()
            For Each uc As UltraListViewItem In lstvselitems
                ' Each item's tag is the selection object stored in MigrationSelections, so it is
                ' removed from the package by that reference.
                migrationPack.MigrationSelections.Remove(uc.Tag)
            Next

            ' Clearing and re-adding from GetListViewItems_SourceSelections avoids removing items
            ' one at a time from the collection being iterated.
            Me.lstvSourceSelectionsLV.Items.Clear()

            sourceItems = migrationPack.MigrationSelections.GetListViewItems_SourceSelections
            Me.lstvSourceSelectionsLV.Items.AddRange(sourceItems)
            UpdateSelectedMBLabel(sourceItems)
            ' The count label is formatted with the rebuilt list's item count.
            Me.lblRecipisSelectedforMig.Text = String.Format(EnumAndConstant.RecipientSelectedForMigration, lstvSourceSelectionsLV.Items.Count)
            lstvselitems.Clear()
            ' Next and the source report are enabled only while at least one recipient remains
            ' selected for migration.
            If lstvSourceSelectionsLV.Items.Count = 0 Then
                Me.btnNext.Enabled = False
                Me.butReportSourceObjects.Enabled = False
            Else
                Me.btnNext.Enabled = True
                Me.butReportSourceObjects.Enabled = True
            End If

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            Me.lstvSourceSelectionsLV.EndUpdate()
            MessageBox.Show(ex.Message, "Error During Remove", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Me.lstvSourceSelectionsLV.EndUpdate()

        End Try

        Me.Cursor = Cursors.Default
    End Sub


    ''' <summary>
    ''' Side-panel links are dispatched by item key. Keys that match no case are ignored.
    ''' </summary>
    Private Sub UltraBar_MigSteps_ItemClick(sender As Object, e As Infragistics.Win.UltraWinExplorerBar.ItemEventArgs) Handles UltraBar_MigSteps.ItemClick
        Select Case e.Item.Key
            ' Launches the licence wizard from the application folder only if its executable
            ' exists there. A failed start only beeps.
            Case "LIC"
                'Launch InfoManger Wizard to add a new license key
                If IO.File.Exists(My.Application.Info.DirectoryPath & "\LicenseWizard-torrador.exe") Then
                    Try
                        System.Diagnostics.Process.Start(My.Application.Info.DirectoryPath & "\LicenseWizard-torrador.exe")
                    Catch ex As Exception
                        Beep()
                    End Try

                End If

            Case "Refresh"
                ' Passes True when recomputing the licence counts.
                DoLicenseCounts(True)
            Case "KnowledgeDatabase"

                Try
                    System.Diagnostics.Process.Start("http://www.ellerix.com/knowledge-database/")
                Catch ex As Exception
                    MsgBox("Could not open URL http://www.ellerix.com/knowledge-database/ .. Please check your Internet connection and try again.", MsgBoxStyle.Exclamation, "Cant open URL")
                End Try
        End Select
    End Sub

    Private Sub butSetTargetStoreforSelected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butSetTargetStoreforSelected.Click
        Try
            ' Office 365 targets are rejected before the store picker opens, because mailbox
            ' databases cannot be chosen there.
            If Me.migrationPack.IsOffice365BasedTarget Then
                MsgBox("It's not necessary to set a target mailbox store when moving to Office 365. This option is supported for on-premise based migrations. Databases are assigned automatically by Office 365.", MsgBoxStyle.Information, "Not supported")
                Exit Sub
            End If
            ShowTargetStore()

        Catch ex As Exception
            MessageBox.Show(ex.ToString(), "Set Target Store", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Lets the user pick a single existing migration package file, defaulting to MigrationPackage
    ''' with the MMP extension.
    ''' </summary>
    Private Sub btnBrowseforSettingsFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowseforSettingsFile.Click
        Dim OFD As New System.Windows.Forms.OpenFileDialog
        OFD.AddExtension = True
        OFD.Multiselect = False
        OFD.CheckFileExists = True
        OFD.Title = EnumAndConstant.SettingsFileDialogTitle
        OFD.FileName = "MigrationPackage"
        OFD.DefaultExt = "MMP"
        ' The filter text depends on whether the application runs as an OEM build.
        OFD.Filter = EnumAndConstant.STR_EllerixMigrationsPackageFilesMMPMMP(My.Application.IsOem)
        Try
            If OFD.ShowDialog(Me) = DialogResult.OK Then
                Me.txtSettingsFileLocation.Text = OFD.FileName
                ' Settings are saved after the path is stored, and Next becomes available only
                ' once a file has been chosen.
                My.Settings.Save()
                Me.btnNext.Enabled = True
            End If
        Catch ex As Exception
            ' Any failure leaves the path box empty rather than holding a partial value. The
            ' dialog is disposed either way.
            Me.txtSettingsFileLocation.Text = String.Empty
        Finally
            OFD.Dispose()
        End Try
    End Sub
End Class
