' Handles two jobs for the migration form: creating target accounts for the selected unmatched
' recipients, and copying settings between the shared migrationPack object and the form's
' controls. Account creation picks one of three routes (on-premises directory, Office 365 dry run,
' or Office 365 live). Each route fills a FormProgressBar with the same core properties and shows
' it modally. After any route, the matched/unmatched lists, the Next and report buttons and the
' tab captions are refreshed from the list counts. The loaders read migrationPack and write
' controls; SaveSettingsFromGUIToObjects runs the opposite direction. The loaders depend on each
' enum's value order matching its option control's item order.
Option Explicit On
Option Infer On
Imports Migration.Common
Imports Migration.Common.Log
Imports Migration.Common.Base.Mapi
Imports PSProxy
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.VisualBasic.FileIO
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win
Imports System.Security
Imports Infragistics.Win.UltraWinToolTip
Imports Infragistics.Win.UltraWinStatusBar

Imports Ellerix.ExtensionsAndUtils.Extensions
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon.DomainObjects.General
Imports Ellerix.TORRADORCommon.DomainObjects.MigrationUserAccounts
Imports Ellerix.TORRADORCommon
Imports Ellerix.AutoDiscoverHelper
Imports Ellerix.MSOL
Imports Ellerix.TORRADORAdBrowser
Imports Ellerix.TORRADORAdBrowser.UI.Helper
Imports System.Resources
Imports Ellerix.BLL
Imports Ellerix.TORRADORCommon.Factory.General
Imports Ellerix.TORRADORCommon.DomainObjects.MigrationLogDb
Imports Infragistics.Win.UltraWinGrid.ExcelExport
Imports System.IO.File
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Ellerix.TORRADORCommon.DomainObjects.MigrationBatches
Imports Ellerix.TORRADORCommon.DomainObjects.Credentials
Partial Class FormMigrationLight
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Creates accounts for the recipients currently selected in lstvUnmatchedRecipients, then
    ''' always runs the shared refresh at the end, even when a branch returns nothing or the user
    ''' cancels. The early Return statements in the Office 365 branches skip that refresh and the
    ''' cursor reset entirely.
    ''' </summary>
    Private Sub CreateAccounts()
        'Call the common create account dialog
        'Off365 only logic for create USER migration
        Dim newContainerPath As String = String.Empty
        ' For non-Office 365 targets the user must first pick an OU in the target directory; the
        ' picker title changes with dry run mode only.
        If (migrationPack.IsOffice365BasedTarget = False) Then
            newContainerPath = ShowTreeView(Ellerix.TORRADORAdBrowser.AdBrowser.AllowedObjectTypes.OU, migrationPack.TargetEnvironment, True, "ContainerPath", False, IIf(migrationPack.IsDryRunMode = True, "Select location to create dry run objects", "Select location to create users"))
            ' An empty path from the picker means no OU was chosen, so nothing is created and the
            ' method falls through to the refresh code.
            If newContainerPath <> "" Then
                Try
                    Dim newdialog As New FormProgressBar()
                    newdialog.SourceEnvironment = migrationPack.SourceEnvironment
                    newdialog.TargetEnvironment = migrationPack.TargetEnvironment
                    ' The picked OU is where the progress dialog creates the new objects; the
                    ' Office 365 branches leave this value empty because no container is picked
                    ' for them.
                    newdialog.TargetContainer = newContainerPath
                    ' Assign the selected migration objects to the progress dialog
                    newdialog.SourceAccounts = migrationPack.MigrationSelections
                    'Assign the selected unmatched objects to the progress dialog
                    newdialog.UnmatchedRecipients = lstvUnmatchedRecipients.SelectedItems
                    newdialog.ActionToPerform = FormProgressBar.RequiredOperation.CreateUsers
                    newdialog.MigrationType = migrationPack.MigrationType.SourceExchangeVersion
                    newdialog.SetDryRunState = migrationPack.IsDryRunMode
                    newdialog.SetIntraOrgState = migrationPack.MigrationType.IntraOrgMigration
                    newdialog.IsOffice365 = migrationPack.IsOffice365BasedTarget
                    'added for logging purpose
                    newdialog.WorkstationGUID = migrationPack.WorkstationGuid
                    ' Only an OK result re-reads the lists; any other result skips the grid
                    ' refresh, but the dialog is still disposed below.
                    If newdialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        ' The wait cursor stays on through the repopulation and is put back to
                        ' Default at the end of the method.
                        Cursor = Windows.Forms.Cursors.WaitCursor
                        PopulateMatchUnmatchedGrid(False)
                        ' DontPromptClose is set before Close only in this branch; the Office 365
                        ' branches call Close without setting it.
                        newdialog.DontPromptClose = True
                        newdialog.Close()
                    End If
                    newdialog.Dispose()
                Catch ex As Exception
                    ' On any exception the cursor is reset here, and the error text is shown with
                    ' this caption. Execution then continues to the shared refresh code.
                    Cursor = Cursors.Default
                    MessageBox.Show(ex.Message, "Create Accounts For Selected Unmatched Recipients", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If
        Else ' This is an Office365 to Office365 migration
            ' Office 365 targets split on dry run mode. Both routes refuse to start while the
            ' background user collection is busy, because they rely on _Office365Helper_Target and
            ' _office365Domains.
            If migrationPack.IsDryRunMode Then
                'THIS IS A DRY RUN CREATE
                If BgwOffice365UserCollection.IsBusy Then
                    MsgBox("You must wait for the Office 365 data collection process to complete before using this feature.", vbOKOnly Or vbInformation, "Data collection still running")
                    Return
                End If
                ' This check repeats the outer condition, so inside the Else branch it is always
                ' True.
                If migrationPack.IsOffice365BasedTarget = True Then
                    Dim newdialog As New FormProgressBar()
                    newdialog.SourceEnvironment = migrationPack.SourceEnvironment
                    newdialog.TargetEnvironment = migrationPack.TargetEnvironment
                    newdialog.TargetContainer = newContainerPath
                    ' Assign the selected migration objects to the progress dialog
                    newdialog.SourceAccounts = migrationPack.MigrationSelections
                    'Assign the selected unmatched objects to the progress dialog
                    newdialog.UnmatchedRecipients = lstvUnmatchedRecipients.SelectedItems
                    newdialog.ActionToPerform = FormProgressBar.RequiredOperation.CreateUsers
                    newdialog.MigrationType = migrationPack.MigrationType.SourceExchangeVersion
                    newdialog.SetDryRunState = migrationPack.IsDryRunMode
                    newdialog.SetIntraOrgState = migrationPack.MigrationType.IntraOrgMigration
                    newdialog.IsOffice365 = migrationPack.IsOffice365BasedTarget
                    ' Office 365 routes also pass the target helper and the target credentials, so
                    ' the progress dialog can connect to the tenant itself.
                    newdialog.Office365Helper = _Office365Helper_Target
                    ' The source helper is passed only when the source is Office 365 as well.
                    If migrationPack.IsOffice365BasedSource = True Then
                        newdialog._Office365Helper_Source = _Office365Helper_Source
                    End If
                    newdialog.Office365Password = credsTargetOffice365.Password
                    newdialog.Office365UserName = credsTargetOffice365.Account
                    'added for logging purpose
                    newdialog.WorkstationGUID = migrationPack.WorkstationGuid
                    'SET CREATE OPTIONS HERE
                    Dim dryrunOptions As New Office365UserCreateOptions
                    dryrunOptions.CountryCode = "US - United States"
                    dryrunOptions.MakeUserChangePassword = False
                    dryrunOptions.UseAutoPassword = True
                    ' Picks the UPN domain for dry run accounts. A non-empty app setting
                    ' "o365UseThisUPNForDryRunCreate" in section "Control" wins. It is read inside
                    ' the loop, so it only takes effect when at least one domain is listed, and it
                    ' is written again on each pass.
                    For Each domain As Ellerix.MSOL.MSOLDomain In _office365Domains
                        If Ellerix.TORRADORCommon.HelperClass.ObtainAppSetting("o365UseThisUPNForDryRunCreate", Ellerix.TORRADORCommon.HelperClass.AppSettingType.String_Value, "Control", False, "") <> String.Empty Then
                            dryrunOptions.Office365SelectedUPNDomain = CStr(Ellerix.TORRADORCommon.HelperClass.ObtainAppSetting("o365UseThisUPNForDryRunCreate", Ellerix.TORRADORCommon.HelperClass.AppSettingType.String_Value, "Control", False, ""))
                        Else
                            ' Without the setting, the first domain that meets all three tests is
                            ' used: its name ends in onmicrosoft.com (case ignored), its status is
                            ' Verified, and its Capabilities flags include Email. For example,
                            ' Capabilities = Email Or another flag, masked with Email, leaves
                            ' Email, so the domain passes. Exit For makes the first match win.
                            If (domain.Name.EndsWith("onmicrosoft.com", StringComparison.InvariantCultureIgnoreCase) = True _
                                AndAlso domain.Status = Ellerix.MSOL.MSOLDomain.DomainStatus.Verified _
                                AndAlso (domain.Capabilities And Ellerix.MSOL.MSOLDomain.DomainCapabilities.Email) = Ellerix.MSOL.MSOLDomain.DomainCapabilities.Email) Then
                                dryrunOptions.Office365SelectedUPNDomain = domain.Name
                                Exit For
                            End If
                        End If
                    Next
                    ' This also catches the case where no domain matched and no override was
                    ' applied, since in VB a Nothing string compares equal to String.Empty. The
                    ' method then returns before any dialog is shown.
                    If dryrunOptions.Office365SelectedUPNDomain = String.Empty Then
                        MsgBox("Could not locate a suitable domain namespace for use when creating dry run objects. Please verify that a valid *onmicrosoft.com domain exists and that it has the email capability and try again.", vbOKOnly Or vbCritical, "Domain not found")
                        Return
                    End If
                    newdialog.Office365UserCreateOptions = dryrunOptions
                    ' The refresh here runs only on OK, as in the directory route.
                    If newdialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        Cursor = Windows.Forms.Cursors.WaitCursor
                        PopulateMatchUnmatchedGrid(False)
                        newdialog.Close()
                    End If
                    newdialog.Dispose()
                    ' Shows the target helper's MSOL user count whether or not the dialog returned
                    ' OK, so the label reflects any accounts already made.
                    lblO365Status.Values.ExtraText = "(MSOL Users: " & _Office365Helper_Target.MSOLUserCount.ToString & ")"
                End If
            Else
                'THIS IS NOT A DRY RUN CREATE
                If BgwOffice365UserCollection.IsBusy Then
                    MsgBox("You must wait for the Office 365 data collection process to complete before using this feature.", vbOKOnly Or vbInformation, "Data collection still running")
                    Return
                Else
                    ' Live creation asks for confirmation and names the number of selected rows;
                    ' any answer other than Yes leaves the method through the shared refresh.
                    If MsgBox("Are you sure you would like to create the " & lstvUnmatchedRecipients.SelectedItems.Count.ToString & " selected user(s) in Office 365?", MsgBoxStyle.YesNo Or MsgBoxStyle.OkOnly, "Confirm user create") = MsgBoxResult.Yes Then
                        'Need to invoke the user options form
                        Using sfrmn As New FrmNewOffice365UserOptions
                            ' The options form receives the tenant's domain list, so the user can
                            ' choose create options. Those options replace the fixed dry run
                            ' defaults.
                            sfrmn.Office365Domains = _office365Domains
                            ' Any result other than Cancel counts as acceptance and goes on to
                            ' creation.
                            If sfrmn.ShowDialog(Me) <> DialogResult.Cancel Then
                                Dim newdialog As New FormProgressBar()
                                newdialog.SourceEnvironment = migrationPack.SourceEnvironment
                                newdialog.TargetEnvironment = migrationPack.TargetEnvironment
                                newdialog.TargetContainer = newContainerPath
                                ' Assign the selected migration objects to the progress dialog
                                newdialog.SourceAccounts = migrationPack.MigrationSelections
                                'Assign the selected unmatched objects to the progress dialog
                                newdialog.UnmatchedRecipients = lstvUnmatchedRecipients.SelectedItems
                                newdialog.ActionToPerform = FormProgressBar.RequiredOperation.CreateUsers
                                newdialog.MigrationType = migrationPack.MigrationType.SourceExchangeVersion
                                newdialog.SetDryRunState = migrationPack.IsDryRunMode
                                newdialog.SetIntraOrgState = migrationPack.MigrationType.IntraOrgMigration
                                newdialog.IsOffice365 = migrationPack.IsOffice365BasedTarget
                                newdialog.Office365Helper = _Office365Helper_Target
                                newdialog.Office365Password = credsTargetOffice365.Password
                                newdialog.Office365UserName = credsTargetOffice365.Account
                                ' The options come from the options form, which is still open
                                ' inside the Using block; it is disposed only after the progress
                                ' dialog has finished.
                                newdialog.Office365UserCreateOptions = sfrmn.Office365UserCreateOptions
                                If newdialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                                    Cursor = Windows.Forms.Cursors.WaitCursor
                                    PopulateMatchUnmatchedGrid(False)
                                    newdialog.Close()
                                End If
                                newdialog.Dispose()
                                ' Updates the count label as in the dry run route, after the
                                ' progress dialog is disposed.
                                lblO365Status.Values.ExtraText = "(MSOL Users: " & _Office365Helper_Target.MSOLUserCount.ToString & ")"
                            End If
                        End Using
                    End If
                End If
            End If
        End If

        ' An empty unmatched list lets the user move on. The button is never disabled here, so a
        ' non-empty list leaves its current state as it was.
        If lstvUnmatchedRecipients.Items.Count = 0 Then
            btnNext.Enabled = True
        End If

        ' The matched report button follows the matched list: on when the list has any rows, off
        ' when it is empty.
        If lstvMatchedRecipientsLV.Items.Count = 0 Then
            butReportMatched.Enabled = False
        Else
            butReportMatched.Enabled = True
        End If

        ' Tab captions are built by formatting the item counts into shared format strings; tab 0
        ' is matched and tab 1 is unmatched.
        tabMatchedRecipients.Tabs(0).Text = String.Format(Ellerix.TORRADORCommon.EnumAndConstant.MatchedRecipients, lstvMatchedRecipientsLV.Items.Count)
        tabMatchedRecipients.Tabs(1).Text = String.Format(Ellerix.TORRADORCommon.EnumAndConstant.UnmatchedRecipients, lstvUnmatchedRecipients.Items.Count)

        ' Final cursor reset, covering the paths that set the wait cursor after an OK dialog
        ' result.
        Cursor = Windows.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' Shows a modal open dialog for choosing a script file and returns the chosen full path.
    ''' Cancel and every other result return an empty string, which callers can treat as "nothing
    ''' chosen".
    ''' </summary>
    Private Function GetFileNameFromOpenFileDialog() As String
        Dim returnFilePath As String = String.Empty
        Dim oFileDialog As New System.Windows.Forms.OpenFileDialog
        Dim oResult As System.Windows.Forms.DialogResult
        Dim vbsFilter As String = Ellerix.TORRADORCommon.EnumAndConstant.STR_ScriptDialogFilter

        ' With AddExtension and DefaultExt set, a name typed without an extension gets .vbs added.
        oFileDialog.AddExtension = True
        oFileDialog.DefaultExt = "vbs"
        oFileDialog.Filter = vbsFilter
        ' FilterIndex is one-based, so this selects the eleventh description/pattern pair in the
        ' filter constant.
        oFileDialog.FilterIndex = 11
        'The above line 11 is for All Files.
        'used by MSF "activescriptengine.version.filename.ext.ext <-- no spaces

        oResult = oFileDialog.ShowDialog
        ' Cancel and Case Else give the same empty result. They are listed apart, but either one
        ' has the same effect.
        Select Case oResult
            Case Windows.Forms.DialogResult.OK
                returnFilePath = oFileDialog.FileName
            Case Windows.Forms.DialogResult.Cancel
                returnFilePath = String.Empty
            Case Else
                returnFilePath = String.Empty
        End Select
        Return returnFilePath

    End Function

#Region "Settings Load Save Methods"
    ''' <summary>
    ''' Pushes the whole migrationPack state into the form controls. ReadFromSettings runs first;
    ''' every loader after it reads only from migrationPack. The source and target credential
    ''' controls are filled here, but the save path below has no matching step for them.
    ''' </summary>
    Private Sub LoadSettingsToGUIFromObjects()
        'Get the sub styles from the objects
        ReadFromSettings()

        'Get the major storage from the main form vars
        LoadFromMigrationTypeSettingsObject()
        ' Source and target credentials are loaded by two separate, parallel methods, so a change
        ' to one usually needs the same change to the other.
        LoadFromSourceCredentialObject()
        LoadFromTargetCredentialObject()
        LoadFromDataMigrationSettingsObject()
        LoadFromActiveDirectorySettingsObject()
        LoadFromExchangeSettingsObject()
        LoadFromMigrationOptionsObject()
    End Sub

    ''' <summary>
    ''' Sets the combo text to the enum member name of the stored Exchange version. Enum.GetName
    ''' returns Nothing for a value that is not a defined member.
    ''' </summary>
    Private Sub LoadFromMigrationTypeSettingsObject()
        cboSourceExchangeVersion.SelectedText = [Enum].GetName(GetType(Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion), migrationPack.MigrationType.SourceExchangeVersion)
        cbotargetExchangeVersion.SelectedText = [Enum].GetName(GetType(Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion), migrationPack.MigrationType.TargetExchangeVersion)
    End Sub

    Private Sub LoadFromSourceCredentialObject()
        credsSourceAD.Server = migrationPack.SourceEnvironment.DomainController.DomainControllerName
        ' CShort throws OverflowException above 32767, so the stored LDAP port must fit in a
        ' Short. Usual ports such as 389 or 636 fit.
        credsSourceAD.Port = CShort(migrationPack.SourceEnvironment.DomainController.LdapPort)
        credsSourceAD.Username = migrationPack.SourceEnvironment.DomainController.UserName
        credsSourceAD.Domain = migrationPack.SourceEnvironment.DomainController.Domain
        ' The stored password is copied into the credential control as-is.
        credsSourceAD.Password = migrationPack.SourceEnvironment.DomainController.Password
    End Sub

    Private Sub LoadFromTargetCredentialObject()
        credsTargetAD.Server = migrationPack.TargetEnvironment.DomainController.DomainControllerName
        credsTargetAD.Port = CShort(migrationPack.TargetEnvironment.DomainController.LdapPort)
        credsTargetAD.Username = migrationPack.TargetEnvironment.DomainController.UserName
        credsTargetAD.Domain = migrationPack.TargetEnvironment.DomainController.Domain
        credsTargetAD.Password = migrationPack.TargetEnvironment.DomainController.Password
    End Sub

    Private Sub LoadFromDataMigrationSettingsObject()
        ' Each data migration check box mirrors one Boolean in UIDataMigrationOptions. The two
        ' size/age limits are loaded even when their check boxes are off.
        chkMigFoldersAndData.Checked = migrationPack.UISettings.UIDataMigrationOptions.MigrateMailboxFoldersAndData
        chkMigRules.Checked = migrationPack.UISettings.UIDataMigrationOptions.MigrateMailboxRules
        chkMigDelegates.Checked = migrationPack.UISettings.UIDataMigrationOptions.MigrateAndTranslateMailboxDelegates
        chkMigSendOnBehalfOF.Checked = migrationPack.UISettings.UIDataMigrationOptions.MigrateAndTranslateSendOnBehalfRights
        chkDoNotMigOverMSGSize.Checked = migrationPack.UISettings.UIDataMigrationOptions.DoNotMigrateOverMsgSize
        txtMessageSize.Value = migrationPack.UISettings.UIDataMigrationOptions.RestrictedMessagesSize
        chkDoNotMigOverMSGDays.Checked = migrationPack.UISettings.UIDataMigrationOptions.DoNotMigrateMsgOverDays
        txtMessageDays.Value = migrationPack.UISettings.UIDataMigrationOptions.RestrictedMessagesLifeDays
        ' The background migrator flag sits directly on migrationPack, not under UISettings.
        chkUseBackgroundMigrator.Checked = migrationPack.UseBackgroundMigrator
    End Sub

    Private Sub LoadFromActiveDirectorySettingsObject()
        ' Only the display attribute flag and the logon script and profile path values are loaded
        ' from the directory settings.
        chkMigADDisplayProps.Checked = migrationPack.UISettings.UITargetProperties.ActiveDirectorySettings.AccountOptions.MigrateDisplayAttributes
        txtLoginScript.OptionValue = migrationPack.UISettings.UITargetProperties.ActiveDirectorySettings.UserADProfileOptions.LogOnScript
        txtProfilePath.OptionValue = migrationPack.UISettings.UITargetProperties.ActiveDirectorySettings.UserADProfileOptions.ProfilePath
    End Sub

    ''' <summary>
    ''' Loads the Exchange general settings into option groups by casting each stored enum to an
    ''' item index. Reordering either the enum or the control items would change which option shows
    ''' as checked.
    ''' </summary>
    Private Sub LoadFromExchangeSettingsObject()
        'Message size limits
        SendingMessageSizeLimitOption.CheckedIndex = CInt(migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.SendingMessageSizeLimit.UISetting)
        ' The limit value is shown only when the option is Custom; other options show 0. For
        ' example, Custom with Maximum 10240 shows 10240, while any other option shows 0.
        If migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.SendingMessageSizeLimit.UISetting = UISizeLimitOption.Custom Then
            txtMessageSizeLimit.Value = migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.SendingMessageSizeLimit.Maximum
        Else
            txtMessageSizeLimit.Value = 0
        End If

        ReceivingMessageSizeLimit.CheckedIndex = CInt(migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.ReceivingMessageSizeLimit.UISetting)
        If migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.ReceivingMessageSizeLimit.UISetting = UISizeLimitOption.Custom Then
            txtReceivingMessageSizeLimit.Value = migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.ReceivingMessageSizeLimit.Maximum
        Else
            txtReceivingMessageSizeLimit.Value = 0
        End If

        'Recipient limits
        ExchangeRecipientLimit.CheckedIndex = CInt(migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.RecipientLimit.UISetting)
        If migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.RecipientLimit.UISetting = UISizeLimitOption.Custom Then
            txtReceipientLimit.Value = migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.RecipientLimit.Maximum
        Else
            txtReceipientLimit.Value = 0
        End If

        'Storage limits
        ExchangeStorageLimits.CheckedIndex = CInt(migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.StorageLimits.UISetting)
        ' Storage limits follow the same Custom rule. When the option is not Custom, all three
        ' warning and prohibit check boxes are cleared and their values set to 0, rather than
        ' keeping the stored ones.
        If migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.StorageLimits.UISetting = UISizeLimitOption.Custom Then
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

        'Address Book
        HideFromAddressBook.CheckedIndex = CInt(migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.HideFromExchangeAddressList)

        DownGradeX400.CheckedIndex = CInt(migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.DowngradeHighPriorityMailBound)

        'Protocols
        SetOutlookWebAccess.CheckedIndex = CInt(migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.SetOWAAccess)
        ' The protocol access settings are each cast to an item index in the same way as the OWA
        ' option above.
        optsEAS.CheckedIndex = CInt(migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.SetEASAccess)
        optsMAPIAccess.CheckedIndex = CInt(migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.SetMapiAccess)
        optsOA.CheckedIndex = CInt(migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.SetOutlookAnywhere)
        optsIMAP4.CheckedIndex = CInt(migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.SetIMAP4Access)
        optsPOP3.CheckedIndex = CInt(migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.SetPOP3Access)

        ' Exchange 2007 specific options are loaded last, through their own chain of loaders.
        LoadFromExchange2007SettingsObject()
    End Sub

    Private Sub LoadFromExchange2007SettingsObject()
        'Out of office check
        chkDonotAllowOutOfOfficeMessage.Checked = migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExternalOutOfOfficeMessagesAllowed
        LoadFromExchange2007UMSettingsObject()
        LoadFromExchange2007ActiveSyncSettingsObject()
        LoadFromExchange2007MRMSettingsObject()
    End Sub

    ''' <summary>
    ''' Loads the unified messaging options; each policy text box also keeps the policy object
    ''' itself in its Tag.
    ''' </summary>
    Private Sub LoadFromExchange2007UMSettingsObject()
        chkDisableUMUsers.Checked = migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeUMOptions.DisableMigratedUsersForUM
        chkEnableUMUsers.Checked = migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeUMOptions.EnableMigratedUsersForUM
        chkAssignUMMailboxExtension.Checked = migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeUMOptions.AssignMailboxExtensions
        ' The source business field takes priority if both flags are set. If neither is set,
        ' CheckedIndex is not touched and keeps its earlier selection.
        If migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeUMOptions.UsePhoneValueFromSourceBusinessField = True Then
            rdoUMPhoneValue.CheckedIndex = 0
        ElseIf migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeUMOptions.UsePhoneValueFromTargetBusinessField = True Then
            rdoUMPhoneValue.CheckedIndex = 1
        End If
        chkGenerateUMExtension.Checked = migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeUMOptions.GenerateMailboxExtensions
        txtUMExtension.Value = migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeUMOptions.BaseNumbersForExtensions
        chkExtensionLogFile.Checked = migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeUMOptions.LogAssignedExtensions
        txtUMMailBoxPolicy.Value = migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeUMOptions.UMMailboxPolicy
        ' Tag holds the policy object next to the displayed value, so both must be saved back
        ' together.
        txtUMMailBoxPolicy.Tag = migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeUMOptions.UMMailboxPolicyObject
    End Sub

    ''' <summary>
    ''' ActiveSync options follow the UM pattern: enable/disable flags, a policy flag, and a policy
    ''' value with its object kept in Tag.
    ''' </summary>
    Private Sub LoadFromExchange2007ActiveSyncSettingsObject()
        chkDisableActiveSyncSupport.Checked = migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeActiveSyncOptions.DisableActiveSyncSupportForTarget
        chkEnableActiveSyncSupport.Checked = migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeActiveSyncOptions.EnableActiveSyncSupportForTarget
        chkAssignActiveSyncMailboxPolicy.Checked = migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeActiveSyncOptions.AssignMailboxPolicy
        txtActiveSyncMailboxPolicy.Value = migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeActiveSyncOptions.ActiveMailboxPolicy
        txtActiveSyncMailboxPolicy.Tag = migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeActiveSyncOptions.ActiveSynchMailboxPolicyObject
    End Sub

    ''' <summary>
    ''' MRM options load the same way, with the policy object stored in the text box Tag.
    ''' </summary>
    Private Sub LoadFromExchange2007MRMSettingsObject()
        chkDisableMRMMailboxPolicy.Checked = migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.MrmOptions.DisableMrmForAllRecipients
        chkEnableMRMMailboxPolicy.Checked = migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.MrmOptions.EnableMrmForAllRecipients
        txtMRMMailboxPolicy.Value = migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.MrmOptions.MrmPolicy
        txtMRMMailboxPolicy.Tag = migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.MrmOptions.MrMPolicyObject
    End Sub

    Private Sub LoadFromMigrationOptionsObject()
        ' The date picker gets only the date part (midnight), while the time picker gets the full
        ' stored DateTime. Both come from the same MigrationStartTime.
        cboMigStartDate.Value = migrationPack.UISettings.UIMigrationOptions.MigrationStartTime.Date
        cboMigStarttime.Value = migrationPack.UISettings.UIMigrationOptions.MigrationStartTime
        chkInstallPerformanceCounters.Checked = migrationPack.UISettings.UIMigrationOptions.InstallPerformanceCounter
        chkPreserveExistingPrimaryAddresses.Checked = migrationPack.UISettings.UIMigrationOptions.PreserveTargetPrimaryEmailAddress

        ' Pre, post and finalize mailbox scripts each load five values: run flag, wait flag, file,
        ' engine and parameters.
        chkRunPreScript.Checked = migrationPack.UISettings.UIMigrationOptions.PreMailboxScript.RunScript
        chkWaitForPreScripting.Checked = migrationPack.UISettings.UIMigrationOptions.PreMailboxScript.WaitForScript
        txtPreScriptFile.OptionValue = migrationPack.UISettings.UIMigrationOptions.PreMailboxScript.ScriptFile
        txtPreScriptEngine.OptionValue = migrationPack.UISettings.UIMigrationOptions.PreMailboxScript.ScriptEngine
        txtPreScriptParameters.OptionValue = migrationPack.UISettings.UIMigrationOptions.PreMailboxScript.ScriptParameters

        chkRunPostScript.Checked = migrationPack.UISettings.UIMigrationOptions.PostMailboxScript.RunScript
        chkWaitforPostScript.Checked = migrationPack.UISettings.UIMigrationOptions.PostMailboxScript.WaitForScript
        txtPostScriptFile.OptionValue = migrationPack.UISettings.UIMigrationOptions.PostMailboxScript.ScriptFile
        txtPostScriptEngine.OptionValue = migrationPack.UISettings.UIMigrationOptions.PostMailboxScript.ScriptEngine
        txtPostScriptParameters.OptionValue = migrationPack.UISettings.UIMigrationOptions.PostMailboxScript.ScriptParameters

        chkRunFinalizeScript.Checked = migrationPack.UISettings.UIMigrationOptions.FinalizationScript.RunScript
        chkWaitforFinalizeScript.Checked = migrationPack.UISettings.UIMigrationOptions.FinalizationScript.WaitForScript
        txtFinalizeScriptFile.OptionValue = migrationPack.UISettings.UIMigrationOptions.FinalizationScript.ScriptFile
        txtFinalizeScriptEngine.OptionValue = migrationPack.UISettings.UIMigrationOptions.FinalizationScript.ScriptEngine
        txtFinalizeScriptParameters.OptionValue = migrationPack.UISettings.UIMigrationOptions.FinalizationScript.ScriptParameters

        ' The pre-batch script loads four values and no wait flag.
        chkrunprebatchscript.Checked = migrationPack.UISettings.UIMigrationOptions.PreBatchScript.RunScript
        txtprebatchscriptEngine.OptionValue = migrationPack.UISettings.UIMigrationOptions.PreBatchScript.ScriptEngine
        txtprebatchscriptScriptFile.OptionValue = migrationPack.UISettings.UIMigrationOptions.PreBatchScript.ScriptFile
        txtprebatchScriptParameters.OptionValue = migrationPack.UISettings.UIMigrationOptions.PreBatchScript.ScriptParameters
    End Sub


    ''' <summary>
    ''' Copies control values back into migrationPack, in roughly the reverse order of
    ''' LoadSettingsToGUIFromObjects. It has no step for ReadFromSettings or the credential
    ''' controls, and the first call, despite its Load name, runs as the first save step.
    ''' </summary>
    Private Sub SaveSettingsFromGUIToObjects()
        LoadMigrationTypeSettingsObject()
        SaveDataMigrationSettingsUIData()
        SaveActiveDirectorySettingsUIData()
        SaveExchangeSettingsUIData()
        SaveMigrationOptionsUIData()
    End Sub
#End Region

End Class
