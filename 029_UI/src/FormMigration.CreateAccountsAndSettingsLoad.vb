' Creates target accounts for the unmatched recipients selected in the grid, and copies the
' settings held in the shared `migrationPack` object into the wizard's controls. `CreateAccounts`
' takes one of three paths. For an Active Directory target, the user picks an organizational unit.
' For an Office 365 dry run, an onmicrosoft.com UPN domain is chosen automatically. For any other
' Office 365 run, `FrmNewOffice365UserOptions` supplies the options. Each path configures a
' `FormProgressBar` for `RequiredOperation.CreateUsers` and refreshes the grid when it returns OK,
' after which the button states and tab captions are recomputed from the list counts.
' `LoadSettingsToGUIFromObjects` calls `ReadFromSettings` and then one loader per settings section
' in a fixed order; the Exchange loader chains on to the Exchange 2007 loaders.
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon.EnumAndConstant
Imports Ellerix.TORRADORAdBrowser
Imports Ellerix.MSOL

Partial Public Class FormMigration
    Inherits Form
#Region "Button Handlers UnMatched User's Grid in Manual Match Wizard"
    ''' <summary>
    ''' Creates user accounts in the target environment according to unmatched accounts in the grid selection.
    ''' </summary>
    Private Sub CreateAccounts()
        ' Stays empty on both Office 365 paths and is still passed to the progress form as
        ' `TargetContainer` there; only the Active Directory path fills it from the tree picker.
        Dim strContainerPath As String = String.Empty
        ' The picker is limited to organizational units in the target environment, and its caption
        ' changes with dry run mode so the user knows whether real users or dry run objects will
        ' be created.
        If Not migrationPack.IsOffice365BasedTarget Then 'call the tree selector form to select destination for new user accounts.
            strContainerPath = ShowTreeView(AdBrowser.AllowedObjectTypes.OrganizationalUnit, migrationPack.TargetEnvironment, True, "ContainerPath", False, CStr(IIf(migrationPack.IsDryRunMode, "Select location to create dry run objects", "Select location to create users")))
            ' An empty result from the picker skips creation entirely, but control still reaches
            ' the button and tab refresh at the end of the method.
            If strContainerPath <> "" Then
                Try
                    ' The progress form receives everything it needs for the `CreateUsers`
                    ' operation: both environments, the container, the migration selections and
                    ' the list view's current selection.
                    Dim frmProgress As New FormProgressBar
                    With frmProgress
                        'Enable account creation in target
                        .SourceEnvironment = migrationPack.SourceEnvironment
                        .TargetEnvironment = migrationPack.TargetEnvironment
                        .TargetContainer = strContainerPath
                        .SourceAccounts = migrationPack.MigrationSelections
                        .UnmatchedRecipients = lstvUnmatchedRecipients.SelectedItems
                        .ActionToPerform = FormProgressBar.RequiredOperation.CreateUsers
                        .MigrationType = migrationPack.MigrationType.SourceExchangeVersion
                        .SetDryRunState = migrationPack.IsDryRunMode
                        .SetIntraOrgState = migrationPack.MigrationType.IntraOrgMigration
                        .IsOffice365 = migrationPack.IsOffice365BasedTarget
                        .WorkstationGUID = migrationPack.WorkstationGuid
                    End With
                    ' The grid is repopulated only on OK; any other result just disposes the form.
                    ' This path alone sets `DontPromptClose` before `Close`, while the Office 365
                    ' paths call `Close` without it.
                    If frmProgress.ShowDialog = Windows.Forms.DialogResult.OK Then
                        ' The wait cursor set here stays on until the reset at the end of the
                        ' method.
                        Me.Cursor = Cursors.WaitCursor
                        'Display newly created Unmatched Recipients.
                        PopulateMatchUnmatchedGrid(False)
                        frmProgress.DontPromptClose = True
                        frmProgress.Close()
                    End If
                    frmProgress.Dispose()
                Catch ex As Exception
                    ' The cursor is reset here because the exception may arrive after the wait
                    ' cursor was set, and the end of the method that normally resets it is still
                    ' reached after the message box.
                    Me.Cursor = Cursors.Default
                    MessageBox.Show(ex.Message, "Create Accounts For Selected Unmatched Recipients", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If
        Else 'Lets say in Office365
            ' Office 365 target: dry run mode creates placeholder accounts with fixed options, and
            ' real mode asks the user for creation options.
            If migrationPack.IsDryRunMode Then 'Handle Dry Run Mode
                ' Creation is refused while the background Office 365 user collection is still
                ' running. `Exit Sub` also skips the button and tab refresh at the end, so the UI
                ' is left exactly as it was.
                If BgwOffice365UserCollection.IsBusy = True Then
                    MsgBox("You must wait for the Office 365 data collection process to complete before using this feature.", MsgBoxStyle.Information, "Data collection still running")
                    Exit Sub
                End If
                If migrationPack.IsOffice365BasedTarget Then
                    Dim frmProgress As New FormProgressBar
                    With frmProgress
                        'Enable account creation in target

                        .SourceEnvironment = migrationPack.SourceEnvironment
                        .TargetEnvironment = migrationPack.TargetEnvironment
                        .TargetContainer = strContainerPath
                        .SourceAccounts = migrationPack.MigrationSelections
                        .UnmatchedRecipients = lstvUnmatchedRecipients.SelectedItems
                        .ActionToPerform = FormProgressBar.RequiredOperation.CreateUsers
                        .MigrationType = migrationPack.MigrationType.SourceExchangeVersion
                        .SetDryRunState = migrationPack.IsDryRunMode
                        .SetIntraOrgState = migrationPack.MigrationType.IntraOrgMigration
                        .IsOffice365 = migrationPack.IsOffice365BasedTarget
                        ' The already connected Office 365 helper and the target Office 365
                        ' credentials are handed over so the progress form can create the
                        ' accounts.
                        .Office365Helper = _Office365Helper                           'Already previously connected, set it to the FormProgressbar
                        .Office365Password = credsTargetOffice365.Password
                        .Office365UserName = credsTargetOffice365.Account
                        .WorkstationGUID = migrationPack.WorkstationGuid
                        ' Dry run accounts always get the same fixed options: the listed country
                        ' value, no forced password change, and an automatically generated
                        ' password.
                        Dim o365CreateOptions As New Office365UserCreateOptions
                        o365CreateOptions.CountryCode = "US - United States"
                        o365CreateOptions.MakeUserChangePassword = False
                        o365CreateOptions.UseAutoPassword = True

                        'INSTEAD OF GENERATING RANDOM UPN_ONMICROSOFT, I CHOOSE THESE DRY RUN ACCOUNTS TO BE BASED ON THE DEFAULT SP ONMICROSOFT
                        For Each O365SelectedDomain As Ellerix.MSOL.MSOLDomain In _office365Domains
                            If HelperClass.ObtainAppSetting("o365UseThisUPNForDryRunCreate", HelperClass.AppSettingType.ControlSetting, "Control", False, "") <> String.Empty Then
                                'Initial setting takes priority
                                o365CreateOptions.Office365SelectedUPNDomain = CStr(HelperClass.ObtainAppSetting("o365UseThisUPNForDryRunCreate", HelperClass.AppSettingType.ControlSetting, "Control", False, ""))
                            Else
                                'Else lets pick the first *.onmicrosoft.com value...usually the more strict one.
                                If O365SelectedDomain.Name.EndsWith("onmicrosoft.com", StringComparison.InvariantCultureIgnoreCase) Then
                                    ' `Capabilities` is tested with a bitwise `And`, so a domain
                                    ' qualifies as long as its Email flag is set, whatever other
                                    ' capability flags it also has.
                                    If O365SelectedDomain.Status = MSOLDomain.DomainStatus.Verified AndAlso (O365SelectedDomain.Capabilities And MSOLDomain.DomainCapabilities.Email) = MSOLDomain.DomainCapabilities.Email Then
                                        o365CreateOptions.Office365SelectedUPNDomain = O365SelectedDomain.Name
                                        Exit For
                                    End If
                                End If
                            End If
                        Next

                        ' VB's string `=` treats `Nothing` as equal to an empty string, so this
                        ' catches both an unset property and an empty value. Exiting here skips
                        ' the progress dialog and the final refresh.
                        If o365CreateOptions.Office365SelectedUPNDomain = String.Empty Then
                            MsgBox("Could not locate a suitable domain namespace for use when creating dry run objects. Please verify that a valid *onmicrosoft.com domain exists and that it has the email capability and try again.", MsgBoxStyle.Critical, "Domain not found")
                            Exit Sub
                        End If
                        ' The options are assigned only after a usable domain has been found.
                        .Office365UserCreateOptions = o365CreateOptions
                    End With
                    If frmProgress.ShowDialog = Windows.Forms.DialogResult.OK Then
                        Me.Cursor = Cursors.WaitCursor
                        'Display newly created Unmatched Recipients.
                        PopulateMatchUnmatchedGrid(False)

                        frmProgress.Close()
                    End If
                    frmProgress.Dispose()
                    ' The status label is refreshed with the helper's current MSOL user count
                    ' after the dialog, whatever result the dialog returned.
                    lblO365Status.Values.ExtraText = "(MSOL Users: " & _Office365Helper.MSOLUserCount.ToString & ")"
                End If

            Else 'Create New Office365 account using External source
                ' Real Office 365 creation path; it is guarded by the same background collection
                ' check as the dry run path.
                If BgwOffice365UserCollection.IsBusy = True Then
                    MsgBox("You must wait for the Office 365 data collection process to complete before using this feature.", MsgBoxStyle.Information, "Data collection still running")
                    Exit Sub
                End If
                ' The confirmation message shows how many users are selected. Answering No skips
                ' creation but still runs the refresh at the end.
                If MsgBox("Are you sure you would like to create the " & lstvUnmatchedRecipients.SelectedItems.Count.ToString & " selected user(s) in Office 365?", vbYesNo, "Confirm user create") = MsgBoxResult.Yes Then
                    ' The `Using` block disposes the options form. Any result other than Cancel
                    ' counts as acceptance, and the options the user chose are read from
                    ' `frm.Office365UserCreateOptions`.
                    Using frm As New FrmNewOffice365UserOptions
                        frm.Office365Domains = _office365Domains
                        If frm.ShowDialog(Me) <> DialogResult.Cancel Then
                            Dim frmProgress As New FormProgressBar
                            With frmProgress
                                'Enable account creation in target
                                .SourceEnvironment = migrationPack.SourceEnvironment
                                .TargetEnvironment = migrationPack.TargetEnvironment
                                .TargetContainer = strContainerPath
                                .SourceAccounts = migrationPack.MigrationSelections
                                .UnmatchedRecipients = lstvUnmatchedRecipients.SelectedItems
                                .ActionToPerform = FormProgressBar.RequiredOperation.CreateUsers
                                .MigrationType = migrationPack.MigrationType.SourceExchangeVersion
                                .SetDryRunState = migrationPack.IsDryRunMode
                                .SetIntraOrgState = migrationPack.MigrationType.IntraOrgMigration
                                .IsOffice365 = migrationPack.IsOffice365BasedTarget
                                .Office365Helper = _Office365Helper                           'Already previously connected, set it to the FormProgressbar
                                .Office365Password = credsTargetOffice365.Password
                                .Office365UserName = credsTargetOffice365.Account
                                ' Unlike the dry run path, the creation options come from the
                                ' user's choices in the options form rather than fixed values.
                                .Office365UserCreateOptions = frm.Office365UserCreateOptions
                            End With
                            If frmProgress.ShowDialog = Windows.Forms.DialogResult.OK Then
                                Me.Cursor = Cursors.WaitCursor
                                'Display newly created Unmatched Recipients.
                                PopulateMatchUnmatchedGrid(False)

                                frmProgress.Close()
                            End If
                            frmProgress.Dispose()
                            lblO365Status.Values.ExtraText = "(MSOL Users: " & _Office365Helper.MSOLUserCount.ToString & ")"
                        End If
                    End Using 'frm User Options

                End If 'Confirm create
            End If ' Not Dry Run
        End If 'isOffice365
        ' Reached after every path except the early `Exit Sub` returns. `btnNext` is enabled once
        ' no unmatched recipients remain, but this code never disables it.
        If lstvUnmatchedRecipients.Items.Count = 0 Then
            btnNext.Enabled = True
        End If
        ' The create button follows the current selection, so it is disabled again when the
        ' refresh leaves nothing selected.
        If lstvUnmatchedRecipients.SelectedItems.Count = 0 Then
            butCreateADAccountForSelected.Enabled = False
        Else
            butCreateADAccountForSelected.Enabled = True
        End If
        ' The matched report button is enabled only when the matched list has at least one item.
        If lstvMatchedRecipientsLV.Items.Count = 0 Then
            butReportMatched.Enabled = False
        Else
            butReportMatched.Enabled = True
        End If
        ' The captions are built from the `MatchedRecipients` and `UnmatchedRecipients` format
        ' strings filled with the current list counts, so they reflect any accounts just created.
        tabMatchedRecipients.Tabs(0).Text = String.Format(MatchedRecipients, lstvMatchedRecipientsLV.Items.Count)
        tabMatchedRecipients.Tabs(1).Text = String.Format(UnmatchedRecipients, lstvUnmatchedRecipients.Items.Count)

        ' Restores the cursor on every path that reaches this point, including after the error
        ' message box.
        Me.Cursor = Cursors.Default
    End Sub

#End Region

    ''' <summary>
    ''' This Subrotine is generic to get the file name.
    ''' </summary>
    ''' <returns>The selected file name.</returns>
    Private Function GetFileNameFromOpenFileDialog() As String
        ' Returns the chosen path, or an empty string if the user does not confirm a file.
        Dim strFilePath As String
        strFilePath = String.Empty
        Dim objOpenDialog As OpenFileDialog = New OpenFileDialog()
        Dim strOpenFileFilter As String
        strOpenFileFilter = STR_ScriptDialogFilter
        ' With `AddExtension` on and `DefaultExt` set to "vbs", a name typed without an extension
        ' gets .vbs appended.
        objOpenDialog.AddExtension = True
        objOpenDialog.DefaultExt = "vbs"
        objOpenDialog.Filter = strOpenFileFilter
        ' `FilterIndex` is one-based, so the eleventh description and pattern pair in
        ' `STR_ScriptDialogFilter` is the one initially selected.
        objOpenDialog.FilterIndex = 11
        ' Every result other than OK yields an empty string, so callers must treat empty as "no
        ' file chosen".
        Select Case objOpenDialog.ShowDialog()
            Case DialogResult.OK
                strFilePath = objOpenDialog.FileName
            Case DialogResult.Cancel
                strFilePath = String.Empty
            Case Else
                strFilePath = String.Empty
        End Select
        Return strFilePath
    End Function

#Region "Settings File"

    ''' <summary>
    ''' Runs `ReadFromSettings` first and then the section loaders in this order. Every loader reads
    ''' from `migrationPack`, and `LoadFromExchangeSettingsObject` itself chains on to the Exchange
    ''' 2007 loaders.
    ''' </summary>
    Private Sub LoadSettingsToGUIFromObjects()
        ReadFromSettings()
        LoadFromMigrationTypeSettingsObject()
        LoadFromCoexistanceSettingsObject()
        LoadFromSourceCredentialObject()
        LoadFromTargetCredentialObject()
        LoadFromDataMigrationSettingsObject()
        LoadFromActiveDirectorySettingsObject()
        LoadFromExchangeSettingsObject()
        LoadFromMigrationOptionsObject()
        LoadFromClientProfileProvisioningObject()
    End Sub

    Private Sub LoadFromMigrationTypeSettingsObject()

        ' `Enum.GetName` turns the stored version into its member name for the combo text; it
        ' returns `Nothing` for a value that is not a defined member.
        cboSourceExchangeVersion.SelectedText = [Enum].GetName(GetType(MigrationType.ExchangeVersion), migrationPack.MigrationType.SourceExchangeVersion)
        chkIntraOrgMigration.Checked = migrationPack.MigrationType.IntraOrgMigration

        cbotargetExchangeVersion.SelectedText = [Enum].GetName(GetType(MigrationType.ExchangeVersion), migrationPack.MigrationType.TargetExchangeVersion)

        ' The intra-org checkbox is shown only when the source is Online and the target is not
        ' Exchange2007; for example, an Online source with an Exchange2007 target hides it. Its
        ' checked state is loaded above either way.
        If migrationPack.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.Online And migrationPack.MigrationType.TargetExchangeVersion <> MigrationType.ExchangeVersion.Exchange2007 Then
            chkIntraOrgMigration.Visible = True
        Else
            chkIntraOrgMigration.Visible = False
        End If
    End Sub

    Private Sub LoadFromCoexistanceSettingsObject()
        ' Coexistence maps to option index 1 and no coexistence to index 0.
        If migrationPack.UISettings.UICOExistenceSettings.IsCoexistence Then
            rdoCoexistoptions.CheckedIndex = 1
        Else
            rdoCoexistoptions.CheckedIndex = 0
        End If
        ' The mapping here is the other way round: legacy contact mode maps to index 0.
        If migrationPack.UISettings.UICOExistenceSettings.UseLegacyContactModeForCoexistance Then
            rdoCoexistenceMode.CheckedIndex = 0
        Else
            rdoCoexistenceMode.CheckedIndex = 1
        End If
        ' Creating contacts in the same location as the source maps to index 0; otherwise index 1
        ' is selected and the location text below applies.
        If migrationPack.UISettings.UICOExistenceSettings.ContactCreationOptions.SameLocationAsSource Then
            rdoContactCreationOptions.CheckedIndex = 0
        Else
            rdoContactCreationOptions.CheckedIndex = 1
        End If
        txtContactCreateoption.Text = migrationPack.UISettings.UICOExistenceSettings.ContactCreationOptions.ContactLocationInSource
        chkDelivertoSourceAndForward.Checked = migrationPack.UISettings.UICOExistenceSettings.ContactCreationOptions.DeliverMailtoSourceAndTarget
        chkHideContactObject.Checked = migrationPack.UISettings.UICOExistenceSettings.ContactCreationOptions.HideContactFromAddressBook
        chkAddContactoDLs.Checked = migrationPack.UISettings.UICOExistenceSettings.ContactCreationOptions.AddContactToDistribution
        ' The ADC tab is visible only for an Online source, but the two ADC checkboxes are loaded
        ' from the settings regardless.
        If migrationPack.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.Online Then
            UltraTab_Coexistence.Tabs("ADC").Visible = True
        Else
            UltraTab_Coexistence.Tabs("ADC").Visible = False
        End If
        chkHasADC.Checked = migrationPack.UISettings.UICOExistenceSettings.HasADC
        chkClearADCGlobalNames.Checked = migrationPack.UISettings.UICOExistenceSettings.ClearADCAttributes
    End Sub

    ''' <summary>
    ''' Sets the coexistence option back to index 0, which `LoadFromCoexistanceSettingsObject` uses
    ''' for "no coexistence", and clears the SMTP namespace and address creation text boxes.
    ''' </summary>
    Private Sub ResetContactCreationOptions()
        rdoCoexistoptions.CheckedIndex = 0
        txtSMTPNamespace.Text = String.Empty
        txtSMTPNamespace.Text = String.Empty
        txtContactAddressCreationType.Text = String.Empty
    End Sub

    ''' <summary>
    ''' Copies the source domain controller's connection details into the source credential control.
    ''' </summary>
    Private Sub LoadFromSourceCredentialObject()
        credsSourceAD.Server = migrationPack.SourceEnvironment.DomainController.DomainControllerName
        ' `CShort` narrows the stored LDAP port. A value such as 389 passes through unchanged,
        ' while anything above 32767 raises an `OverflowException`.
        credsSourceAD.Port = CShort(migrationPack.SourceEnvironment.DomainController.LdapPort)
        credsSourceAD.Username = migrationPack.SourceEnvironment.DomainController.UserName
        credsSourceAD.Domain = migrationPack.SourceEnvironment.DomainController.Domain
        credsSourceAD.Password = migrationPack.SourceEnvironment.DomainController.Password

    End Sub

    ''' <summary>
    ''' Same mapping as the source credentials, but reading from the target environment's domain
    ''' controller into `credsTargetAD`.
    ''' </summary>
    Private Sub LoadFromTargetCredentialObject()
        credsTargetAD.Server = migrationPack.TargetEnvironment.DomainController.DomainControllerName
        credsTargetAD.Port = CShort(migrationPack.TargetEnvironment.DomainController.LdapPort)
        credsTargetAD.Username = migrationPack.TargetEnvironment.DomainController.UserName
        credsTargetAD.Domain = migrationPack.TargetEnvironment.DomainController.Domain
        credsTargetAD.Password = migrationPack.TargetEnvironment.DomainController.Password

    End Sub

    ''' <summary>
    ''' The size and day limits are loaded even when their checkboxes are cleared, so the stored
    ''' numbers are kept in the controls.
    ''' </summary>
    Private Sub LoadFromDataMigrationSettingsObject()
        chkMigFoldersAndData.Checked = migrationPack.UISettings.UIDataMigrationOptions.MigrateMailboxFoldersAndData
        chkMigRules.Checked = migrationPack.UISettings.UIDataMigrationOptions.MigrateMailboxRules
        chkMigDelegates.Checked = migrationPack.UISettings.UIDataMigrationOptions.MigrateAndTranslateMailboxDelegates
        chkMigSendOnBehalfOF.Checked = migrationPack.UISettings.UIDataMigrationOptions.MigrateAndTranslateSendOnBehalfRights
        chkDoNotMigOverMSGSize.Checked = migrationPack.UISettings.UIDataMigrationOptions.DoNotMigrateOverMsgSize
        txtMessageSize.Value = migrationPack.UISettings.UIDataMigrationOptions.RestrictedMessagesSize
        chkDoNotMigOverMSGDays.Checked = migrationPack.UISettings.UIDataMigrationOptions.DoNotMigrateMsgOverDays
        txtMessageDays.Value = migrationPack.UISettings.UIDataMigrationOptions.RestrictedMessagesLifeDays
        ' Unlike the other options here, this flag comes straight from `migrationPack` rather than
        ' from its `UIDataMigrationOptions`.
        chkUseBackgroundMigrator.Checked = migrationPack.UseBackgroundMigrator
    End Sub

    Private Sub LoadFromActiveDirectorySettingsObject()
        ' Loads the display attribute option together with the logon script and profile path for
        ' new accounts.
        chkMigADDisplayProps.Checked = migrationPack.UISettings.UITargetProperties.ActiveDirectorySettings.AccountOptions.MigrateDisplayAttributes
        txtLoginScript.OptionValue = migrationPack.UISettings.UITargetProperties.ActiveDirectorySettings.UserADProfileOptions.LogOnScript
        txtProfilePath.OptionValue = migrationPack.UISettings.UITargetProperties.ActiveDirectorySettings.UserADProfileOptions.ProfilePath
    End Sub

    Private Sub LoadFromExchangeSettingsObject()

        ' The `UISetting` enum value is used directly as the option index, so the option buttons
        ' must be in the same order as the `UISizeLimitOption` members. The maximum is loaded only
        ' for `SizeCommand`; any other choice shows 0.
        SendingMessageSizeLimitOption.CheckedIndex = migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.SendingMessageSizeLimit.UISetting
        If migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.SendingMessageSizeLimit.UISetting = UISizeLimitOption.SizeCommand Then
            txtMessageSizeLimit.Value = migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.SendingMessageSizeLimit.Maximum
        Else
            txtMessageSizeLimit.Value = 0
        End If
        ' Same rule as the sending limit: the stored maximum appears only when `SizeCommand` is
        ' chosen.
        ReceivingMessageSizeLimit.CheckedIndex = migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.ReceivingMessageSizeLimit.UISetting
        If migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.ReceivingMessageSizeLimit.UISetting = UISizeLimitOption.SizeCommand Then
            txtReceivingMessageSizeLimit.Value = migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.ReceivingMessageSizeLimit.Maximum
        Else
            txtReceivingMessageSizeLimit.Value = 0
        End If
        ' Same rule again for the recipient limit.
        ExchangeRecipientLimit.CheckedIndex = migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.RecipientLimit.UISetting
        If migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.RecipientLimit.UISetting = UISizeLimitOption.SizeCommand Then
            txtReceipientLimit.Value = migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.RecipientLimit.Maximum
        Else
            txtReceipientLimit.Value = 0
        End If
        ' The three storage thresholds and their checkboxes are filled from the settings only for
        ' `SizeCommand`; otherwise they are cleared to unchecked and 0.
        ExchangeStorageLimits.CheckedIndex = migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.StorageLimits.UISetting
        If migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.StorageLimits.UISetting = UISizeLimitOption.SizeCommand Then
            chkIssueWarningatKB.Checked = migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.StorageLimits.IssueWarning
            txtIssueWarningAtKB.Value = migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.StorageLimits.IssueWarningAtKB
            chkProhibitSendAtKB.Checked = migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.StorageLimits.ProhibitSend
            txtProhibitSendAtKB.Value = migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.StorageLimits.ProhibitSendAtKB
            chkProhibitSendnRreceiveAtKB.Checked = migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.StorageLimits.ProhibitSendAndReceive
            txtProhibitSendnRreceiveAtKB.Value = migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.StorageLimits.ProhibitSendAndReceiveAtKB
        Else
            chkIssueWarningatKB.Checked = False
            txtIssueWarningAtKB.Value = 0
            chkProhibitSendAtKB.Checked = False
            txtProhibitSendAtKB.Value = 0
            chkProhibitSendnRreceiveAtKB.Checked = False
            txtProhibitSendnRreceiveAtKB.Value = 0
        End If
        ' These stored values are also assigned directly as option indexes, so each option set
        ' must follow the order of its stored values.
        HideFromAddressBook.CheckedIndex = migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.HideFromExchangeAddressList
        DownGradeX400.CheckedIndex = migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.DowngradeHighPriorityMailBound
        SetOutlookWebAccess.CheckedIndex = migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.SetOWAAccess
        optsEAS.CheckedIndex = migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.SetEASAccess
        optsMAPIAccess.CheckedIndex = migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.SetMapiAccess
        optsOA.CheckedIndex = migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.SetOutlookAnywhere
        optsIMAP4.CheckedIndex = migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.SetIMAP4Access
        optsPOP3.CheckedIndex = migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.SetPOP3Access


        ' Exchange 2007 specific options are loaded as part of every Exchange settings load.
        LoadFromExchange2007SettingsObject()
    End Sub

    Private Sub LoadFromExchange2007SettingsObject()

        chkDonotAllowOutOfOfficeMessage.Checked = migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExternalOutOfOfficeMessagesAllowed

        ' Unified messaging, ActiveSync and MRM options are loaded in this order after the
        ' out-of-office flag.
        LoadFromExchange2007UMSettingsObject()
        LoadFromExchange2007ActiveSyncSettingsObject()
        LoadFromExchange2007MRMSettingsObject()
    End Sub

    Private Sub LoadFromExchange2007UMSettingsObject()
        chkDisableUMUsers.Checked = migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeUMOptions.DisableMigratedUsersForUM
        chkEnableUMUsers.Checked = migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeUMOptions.EnableMigratedUsersForUM
        chkAssignUMMailboxExtension.Checked = migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeUMOptions.AssignMailboxExtensions
        ' If both phone source flags are set, the source business field wins. If neither is set,
        ' the option keeps whatever index it already had.
        If migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeUMOptions.UsePhoneValueFromSourceBusinessField Then
            rdoUMPhoneValue.CheckedIndex = 0
        ElseIf migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeUMOptions.UsePhoneValueFromTargetBusinessField Then
            rdoUMPhoneValue.CheckedIndex = 1
        End If

        chkGenerateUMExtension.Checked = migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeUMOptions.GenerateMailboxExtensions
        ' Loads the extension generation settings: the base number used for extensions and whether
        ' assigned extensions are logged.
        txtUMExtension.Value = migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeUMOptions.BaseNumbersForExtensions
        chkExtensionLogFile.Checked = migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeUMOptions.LogAssignedExtensions
        txtUMMailBoxPolicy.Value = migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeUMOptions.UMMailboxPolicy
        ' The control's value holds the stored policy value, and its `Tag` carries the stored
        ' policy object alongside it.
        txtUMMailBoxPolicy.Tag = migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeUMOptions.UMMailboxPolicyObject
    End Sub

    Private Sub LoadFromExchange2007ActiveSyncSettingsObject()
        ' Loads the disable and enable support flags independently; this code does not enforce any
        ' link between them.
        chkDisableActiveSyncSupport.Checked = migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeActiveSyncOptions.DisableActiveSyncSupportForTarget
        chkEnableActiveSyncSupport.Checked = migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeActiveSyncOptions.EnableActiveSyncSupportForTarget
        chkAssignActiveSyncMailboxPolicy.Checked = migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeActiveSyncOptions.AssignMailboxPolicy
        txtActiveSyncMailboxPolicy.Value = migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeActiveSyncOptions.ActiveMailboxPolicy
        ' As with the UM policy, `Tag` keeps the stored policy object next to the displayed value.
        txtActiveSyncMailboxPolicy.Tag = migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeActiveSyncOptions.ActiveSynchMailboxPolicyObject
    End Sub

    Private Sub LoadFromExchange2007MRMSettingsObject()
        ' Loads the disable and enable MRM flags independently, like the ActiveSync pair.
        chkDisableMRMMailboxPolicy.Checked = migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.MrmOptions.DisableMrmForAllRecipients
        chkEnableMRMMailboxPolicy.Checked = migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.MrmOptions.EnableMrmForAllRecipients
        txtMRMMailboxPolicy.Value = migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.MrmOptions.MrmPolicy
        ' `Tag` keeps the stored MRM policy object alongside the displayed policy value.
        txtMRMMailboxPolicy.Tag = migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.MrmOptions.MrMPolicyObject
    End Sub

#End Region


End Class
