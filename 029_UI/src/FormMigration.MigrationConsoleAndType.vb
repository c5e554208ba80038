' Runs the final steps of the migration wizard and applies the chosen migration type to its
' controls. StartMigrationConsole looks for a console process that is already running and can
' wait, with a live countdown, until a scheduled start time. It then saves migrationPack to a
' temporary file, reloads it into DoExtraction under the MigrationBatches folder, and either
' launches a new console or hands the job to the existing one before closing the form.
' DoWizardMigrationType and DoOffice365LicenseCheck return failure through a ByRef shouldReturn
' flag, which the caller reads to stop advancing the wizard. The remaining methods move dry-run,
' performance and custom-match options between the controls and HelperClass app settings, using
' the same key names on both sides.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.DirectoryServices
Imports System.DirectoryServices.ActiveDirectory
Imports System.IO
Imports System.Security.Principal
Imports System.ServiceProcess
Imports System.Text.RegularExpressions
Imports System.Threading
Imports ADObjectBrowser
Imports Infragistics.Designers.SqlEditor
Imports Infragistics.Win.UltraWinTree
Imports Microsoft.Exchange.WebServices.Data
Imports Microsoft.Win32
Imports Mig.MigrationSelectionHelper
Imports Migration.Common
Imports Migration.Common.AppLib
Imports Migration.Common.migrationserver
Imports Migration.Common.migrationserver.Exchange2010PowerShellService
Imports Microsoft.Management.Infrastructure
Imports Modioti
Imports Modioti.Accounts
Imports MODTECHLib
Imports PowershellScriptExcecutor
Imports Ellerix
Imports Ellerix.AutoDiscoverHelper
Imports Ellerix.ExchangeWebServices
Imports Ellerix.ExchangeWebServices.EnumAndConstants
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.AppLib
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon.JobProcessors
Imports Ellerix.TORRADORCommon.EnumAndConstant
Imports Ellerix.MSOL
Imports Ellerix.Office365ManagementService
Imports PSGraph
Imports System.DirectoryServices.AccountManagement
Imports System.Management
Imports System.Runtime.InteropServices
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Security.Cryptography
Imports Infragistics.Excel
Imports Infragistics.Views.UI
Imports Infragistics.Win
Imports Mapi.NET
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraReports.UI
Imports ExtensionsAndUtils
Imports ImSOnlineProxy
Imports LDAP
Imports ProfConfig
Imports ProxyAddress = Mig.ProxyAddress
Imports SolutionSettingsManager
Imports TypelessObject
Imports UI.Ad.Browser
Imports WindowsEnvironmentPickers
Imports WindowsEnvironmentPickers.downloadsettings
Imports System.Configuration
Imports Pipelines

Partial Public Class FormMigration
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Ends by hiding and closing the form once extraction succeeds. If the save or the extraction
    ''' fails, it resets the wizard controls and leaves the form open. When UseExistingConsole is
    ''' True, DoExtraction is called with the flags False, True and no new console process is
    ''' started.
    ''' </summary>
    Private Sub StartMigrationConsole(ByVal UseExistingConsole As Boolean)
        ' move this inside so it gets correctly set in the saved file for later re-use
        migrationPack.IsOem = My.Application.IsOem
        Dim newPath As String = ""
        Dim firstExistingConsolePath As String = ""

        Try
            ' Any exception during this process scan is caught and ignored, so startup carries on
            ' as if no console were running.
            Dim processes() As Process = Process.GetProcesses()
            ' The exe name is matched both as the fixed name "migconsole" and as the name derived
            ' from HelperClass.GetShortName. If that helper returns an empty string, the plain
            ' name "MigConsole" is used instead.
            Dim MigConsolePath As String = HelperClass.GetShortName(AppDomain.CurrentDomain.SetupInformation.ApplicationBase & "MigConsole.exe")
            If (MigConsolePath = "") Then
                MigConsolePath = "MigConsole"
            Else
                MigConsolePath = Path.GetFileNameWithoutExtension(MigConsolePath)
            End If

            If (Not processes Is Nothing AndAlso IsArray(processes)) Then

                For Each p As Process In processes
                    ' Both comparisons ignore case. The first process whose name matches ends the
                    ' scan, whether or not its window title passes the test below.
                    If (p.ProcessName.Equals("migconsole", StringComparison.OrdinalIgnoreCase) OrElse p.ProcessName.Equals(MigConsolePath, StringComparison.OrdinalIgnoreCase)) Then
                        Dim s As String = p.MainWindowTitle
                        If (s.Contains(" :: ")) Then 'this is something our console's main window always has, not really sure if an another console will ever have this pattern but this is a decent heuristic
                            ' The dialog has only an OK button. In that branch the navigation
                            ' buttons are re-enabled, the Review tab is selected and the method
                            ' exits without saving or launching anything.
                            If MsgBox("A Migration Console is already running. You must wait until it completes or close it to start a new console. You cannot have more than one migration console active at a time.", MsgBoxStyle.OkOnly, "A Migration Console is already running") = MsgBoxResult.Ok Then
                                butBack.Enabled = True
                                btnNext.Enabled = True
                                picWaitTests.Hide()
                                btnCancelTests.Hide()
                                btnCancelTests.Text = "Cancel Tests"
                                tabsReviewAndMigrate.SelectedTab = pageReview.Tab
                                lblMapiWait.Hide()
                                lblMigStart_StartTime_Deatil.Hide()
                                pbjobstart.Hide()
                                Exit Sub
                            Else
                                ' The batch folder name is the window-title text that follows the
                                ' first " :: ". For a title "X :: Batch7", the path ends in
                                ' \MigrationBatches\Batch7.
                                UseExistingConsole = True
                                ' so there is an existing console. determine a path from this
                                firstExistingConsolePath = Path.GetDirectoryName(Path.GetDirectoryName(Application.CommonAppDataPath)) & "\MigrationBatches\" & s.Substring(s.IndexOf(" :: ") + 4)
                            End If
                        End If

                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
        End Try

        ' Resets the waiting indicators left over from the connection tests before the optional
        ' scheduled wait begins.
        butBack.Enabled = True
        btnNext.Enabled = True
        picWaitTests.Hide()
        btnCancelTests.Hide()
        btnCancelTests.Text = "Cancel Tests"
        lblMapiWait.Hide()
        lblMigStart_StartTime_Deatil.Show()
        pbjobstart.Hide()
        Dim timeUntilStart As New TimeSpan
        ' While a scheduled start is pending, Back and Next stay disabled, so the only ways out
        ' are the Go Now and Cancel labels.
        If migrationPack.UISettings.UIMigrationOptions.MigrationStartTimeSet Then
            butBack.Enabled = False
            btnNext.Enabled = False
            lblMigStart_CopyFiles.Visible = False
            ' If the scheduled time has already passed, no wait happens and the launch goes ahead
            ' at once.
            If System.DateTime.Now <= migrationPack.UISettings.UIMigrationOptions.MigrationStartTime Then
                lblMigStart_StartTime_ButGoNow.Visible = True
                lblMigStart_StartTime_ButCancel.Visible = True
                timeUntilStart = migrationPack.UISettings.UIMigrationOptions.MigrationStartTime.Subtract(System.DateTime.Now)
                lblMigStart_StartTime_Deatil.Text = "Start in " & timeUntilStart.ToString
                ' Both flags are cleared here so that clicks left over from an earlier wait cannot
                ' cancel or skip this one. Other handlers set them while the loop below is pumping
                ' messages.
                _Delay_Cancel = False
                _Delay_GONOW = False
                ' Waits on the UI thread. DoEvents lets clicks reach the handlers that set the
                ' delay flags, and the 500 ms sleep refreshes the countdown about twice a second.
                While (System.DateTime.Now < migrationPack.UISettings.UIMigrationOptions.MigrationStartTime)
                    ' Cancel hides all scheduling controls, re-enables navigation and returns
                    ' before anything is saved or launched.
                    If _Delay_Cancel Then
                        pbjobstart.Visible = False
                        lblMigStart_CopyFiles.Visible = False
                        lblMigStart_Environ.Visible = False
                        lblMigStart_Environ_Deatil.Visible = False
                        lblMigStart_StartTime.Visible = False
                        lblMigStart_StartTime_Deatil.Visible = False
                        lblMigStart_StartTime_ButGoNow.Visible = False
                        lblMigStart_StartTime_ButCancel.Visible = False
                        butBack.Enabled = True
                        btnNext.Enabled = True
                        Return
                    Else
                        ' Go Now leaves the loop early and goes straight on to saving and
                        ' launching.
                        If _Delay_GONOW Then
                            lblMigStart_StartTime_Deatil.Text = "Starting now.."
                            Exit While
                        Else
                            Application.DoEvents()
                            timeUntilStart = migrationPack.UISettings.UIMigrationOptions.MigrationStartTime.Subtract(System.DateTime.Now)
                            ' For example, a start 1 day, 2 hours, 3 minutes and 4 seconds away is
                            ' shown as "Start in 1 D:2 H:3 M:4 Sec".
                            lblMigStart_StartTime_Deatil.Text = "Start in " & timeUntilStart.Days.ToString & " D:" & timeUntilStart.Hours.ToString & " H:" & timeUntilStart.Minutes.ToString & " M:" & timeUntilStart.Seconds.ToString & " Sec"
                            System.Threading.Thread.Sleep(500)
                        End If
                    End If
                End While
            Else
                lblMigStart_StartTime_Deatil.Text = "Starting now.."
            End If
        End If

        ' okay. what is the file now? use exisitng or new?
        If (UseExistingConsole AndAlso Not String.IsNullOrEmpty(firstExistingConsolePath)) Then
            newPath = firstExistingConsolePath
        Else
            ' The two GetDirectoryName calls strip the last two segments of CommonAppDataPath,
            ' which are the product name and version folders, before MigrationBatches is appended.
            newPath = Path.GetDirectoryName(Path.GetDirectoryName(Application.CommonAppDataPath)) & "\MigrationBatches"
        End If

        ' GetTempFileName creates an empty file and returns its path. Every branch of the
        ' following Try deletes that file again.
        Dim newFile As String = Path.GetTempFileName

        Try
            Me.Refresh()
            ' The language mapping file is copied into the package before saving, so the saved job
            ' carries it.
            migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.Exch2013LanguageMappingFile = txtExch2013LanguageMappingFile.Text
            ' DoExtraction receives what LoadFromFile returns for the file just written, not the
            ' migrationPack field.
            migrationPack.SaveToFile(newFile)
            If (UseExistingConsole) Then
                DoExtraction(MigrationPackage.LoadFromFile(newFile), newPath, False, True)
            Else
                ' For a new console, whatever DoExtraction returns is passed to
                ' ExecuteMigrationConsole, which starts the console maximized.
                ExecuteMigrationConsole(DoExtraction(MigrationPackage.LoadFromFile(newFile), newPath, True, False), ProcessWindowStyle.Maximized)
            End If
            File.Delete(newFile)
        Catch ex As CloudError
            If File.Exists(newFile) Then
                File.Delete(newFile)
            End If
            MsgBox("Failed to contact the reporting server at metrics.example. Please make sure you have Internet access and try again.", MsgBoxStyle.Critical, "Failed to talk to metrics.example")
            picWaitTests.Hide()
            btnCancelTests.Hide()
            btnCancelTests.Text = "Cancel Tests"
            pageConnectTestResults.Tab.Visible = True
            tabsReviewAndMigrate.SelectedTab = pageConnectTestResults.Tab
            lblMapiWait.Hide()
            lblMigStart_StartTime_Deatil.Hide()
            pbjobstart.Visible = False
            lblMigStart_CopyFiles.Visible = False
            lblMigStart_Environ.Visible = False
            lblMigStart_Environ_Deatil.Visible = False
            lblMigStart_StartTime.Visible = False
            lblMigStart_StartTime_Deatil.Visible = False
            lblMigStart_StartTime_ButGoNow.Visible = False
            lblMigStart_StartTime_ButCancel.Visible = False
            butBack.Enabled = True
            btnNext.Enabled = True
            Exit Sub
        Catch ex As Exception
            If File.Exists(newFile) Then
                File.Delete(newFile)
            End If
            MsgBox("Could not save migration job files in " & newPath & ". Please make sure you have permissions to read and write to this directory and try again.", MsgBoxStyle.Exclamation, "Access error")
            picWaitTests.Hide()
            btnCancelTests.Hide()
            btnCancelTests.Text = "Cancel Tests"
            pageConnectTestResults.Tab.Visible = True
            tabsReviewAndMigrate.SelectedTab = pageConnectTestResults.Tab
            lblMapiWait.Hide()
            lblMigStart_StartTime_Deatil.Hide()
            pbjobstart.Visible = False
            lblMigStart_CopyFiles.Visible = False
            lblMigStart_Environ.Visible = False
            lblMigStart_Environ_Deatil.Visible = False
            lblMigStart_StartTime.Visible = False
            lblMigStart_StartTime_Deatil.Visible = False
            lblMigStart_StartTime_ButGoNow.Visible = False
            lblMigStart_StartTime_ButCancel.Visible = False
            butBack.Enabled = True
            btnNext.Enabled = True
            Exit Sub
        End Try

        ' release the controlling instance now
        If Not _Exchange2010OrHigherPowerShellInstance Is Nothing Then
            Try
                _Exchange2010OrHigherPowerShellInstance.Dispose()
            Catch ex As Exception

            End Try

        End If

        ' The form is hidden first, and _PromptFormClose is cleared before Close is called.
        Visible = False
        _PromptFormClose = False
        Me.Close()
    End Sub


    ''' <summary>
    ''' Sets shouldReturn to True and exits early when a MAPI check fails or an RPC-over-HTTPS
    ''' option is checked without settings. All the control and package changes made before that
    ''' point stay in place.
    ''' </summary>
    Private Sub DoWizardMigrationType(ByRef shouldReturn As Boolean)
        shouldReturn = False
        ' SelectedIndex is -1 when nothing is chosen, so the +1 test enables Next only when both
        ' version combos have a selection. This method never disables Next.
        If cboSourceExchangeVersion.SelectedIndex + 1 <> 0 AndAlso cbotargetExchangeVersion.SelectedIndex + 1 <> 0 Then btnNext.Enabled = True
        ' An Exchange55 source shows the ADC tab and applies DoExchange55UIMods. Every other
        ' source restores the standard texts and re-enables the account options.
        If migrationPack.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.Exchange55 Then

            DoExchange55UIMods()

            UltraTab_Coexistence.Tabs("ADC").Visible = True
        Else
            UltraTab_Coexistence.Tabs("ADC").Visible = False
            UltraLabel83.Text = "A linked (Exchange 2007) or an Associated External (Exchange 2000 and 2003) mailbox is a mailbox that is associated with an external windows account.  You must associate these disabled user accounts in the Exchange forest with enabled user objects in the external accounts forest."
            ChkCreateAssociatedExternalAccount.Text = "Set targets as Associated External mailboxes (This will disable the target windows account)"
            chkAssignWindowAccountRights.Text = "Assign each source windows account Full Mailbox Rights to logon to the target mailbox object"
            lblActiveDirectoryCredentials.Text = "AD / LDAP Credentials"
            lblSourceValidate.Text = "Please wait, validating domain, Exchange configuration, and credentials"

            chkDisableSourceWindowsAccount.Enabled = True
            lblDisbaleSourceWindowsAccount.Enabled = True
            UltraTab_Coexistence.Tabs("ADC").Visible = False
            UltraTab_Coexistence.Tabs("contacts").Visible = True
            ChkUseExistingAssocAccount.Visible = True
            chkMigADMailboxRights.Enabled = True
            chkMigrateSendAs.Enabled = True
            CmdAssocSelectCredentials.Visible = True
        End If

        ' The credential tabs are rebuilt from scratch each time. An Office365 source gets a
        ' single page, and every other source gets the LDAP and MAPI pages.
        tabsSourceCreds.TabPages.Clear()
        If migrationPack.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.Office365 Then
            tabsSourceCreds.TabPages.Add(pageCredsSourceOffice365)
        Else
            tabsSourceCreds.TabPages.Add(pageCredsSourceLDAP)
            tabsSourceCreds.TabPages.Add(pageCredsSourceMapi)
        End If

        ' An Office365 target locks the disable-source-account option off. A non-Exchange55 source
        ' unchecks it but leaves it enabled. An Exchange55 source with a non-Office365 target
        ' keeps whatever DoExchange55UIMods set.
        If migrationPack.MigrationType.TargetExchangeVersion = MigrationType.ExchangeVersion.Office365 Then
            chkDisableSourceWindowsAccount.Enabled = False
            chkDisableSourceWindowsAccount.Checked = False
            lblDisbaleSourceWindowsAccount.Enabled = False
            chkMigADMailboxRights.Enabled = True
            chkMigrateSendAs.Enabled = True
        ElseIf migrationPack.MigrationType.SourceExchangeVersion <> MigrationType.ExchangeVersion.Exchange55 Then
            chkDisableSourceWindowsAccount.Enabled = True
            chkDisableSourceWindowsAccount.Checked = False
            lblDisbaleSourceWindowsAccount.Enabled = True
            chkMigADMailboxRights.Enabled = True
            chkMigrateSendAs.Enabled = True
        End If

        'ALL target versions support the MailUser.
        'But only Exchange 2000/2003 target support both. Target Exchange 2007 has to go for Linked mailbox.
        Select Case migrationPack.UISettings.UIMigrationOptions.CreateMailboxAsType
            ' The combo order does not follow the enum: MailUser maps to index 2 and
            ' LinkedMailboxDisabledAccount to index 3. Any other value leaves the current
            ' selection unchanged.
            Case MigrationOptions.MailboxCreateType.MailboxEnabledUser
                cboTargetmailboxtype.SelectedIndex = 0
            Case MigrationOptions.MailboxCreateType.AssociatedExternalMailbox
                cboTargetmailboxtype.SelectedIndex = 1
            Case MigrationOptions.MailboxCreateType.LinkedMailboxDisabledAccount
                cboTargetmailboxtype.SelectedIndex = 3
            Case MigrationOptions.MailboxCreateType.MailUser
                cboTargetmailboxtype.SelectedIndex = 2
        End Select

        ' These two package flags are rewritten from the current UI every time this method runs.
        If chkDryRun.Checked = True Then
            migrationPack.IsDryRunMode = True
        Else
            migrationPack.IsDryRunMode = False
        End If

        If migrationPack.MigrationType.TargetExchangeVersion = MigrationType.ExchangeVersion.Office365 Then
            migrationPack.IsOffice365BasedTarget = True
        Else
            migrationPack.IsOffice365BasedTarget = False
        End If

        ' Tests the version enum name with "201[0369]$". A name ending in 2013 shows the
        ' mailbox-type group, and one ending in 2007 hides it.
        If Regex.IsMatch(migrationPack.MigrationType.TargetExchangeVersion.ToString, "201[0369]$") Then
            gbExchange2010MailboxType.Visible = True
        Else
            gbExchange2010MailboxType.Visible = False
        End If

        'Need to make sure that the Outlook is installed in the Control Machine

        If migrationPack.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.Exchange55 Then

            ' The source version is checked first, so an Exchange55 source uses its own bounds
            ' whatever the target is. Otherwise the target version, tested with the same regex as
            ' above, selects between the other two pairs of bounds.
            If HelperClass.IsMapiOK(True, 8, 11) = False Then
                shouldReturn = True
                Exit Sub
            End If
        ElseIf Regex.IsMatch(migrationPack.MigrationType.TargetExchangeVersion.ToString, "201[0369]$") = True Then
            If HelperClass.IsMapiOK(True, 11, 16) = False Then
                shouldReturn = True
                Exit Sub
            End If
        Else
            If HelperClass.IsMapiOK(True, 10, 16) = False Then
                shouldReturn = True
                Exit Sub
            End If
        End If

        ' The RPC-over-HTTPS settings live in the configure button's Tag. The check blocks only
        ' when the checkbox is both visible and checked and the Tag is Nothing or empty.
        If chkUseROHforSource.Visible = True AndAlso chkUseROHforSource.Checked AndAlso String.IsNullOrEmpty(btnConfigureROHSource.Tag) Then
            MsgBox("Option to use RPC-over-HTTPS is enabled but no settings are configured; cannot continue.", MsgBoxStyle.Information, "Source Platform Validation Failed")
            shouldReturn = True
            Exit Sub
        End If

        If chkUseROHforTarget.Visible = True AndAlso chkUseROHforTarget.Checked AndAlso String.IsNullOrEmpty(btnConfigureROHTarget.Tag) Then
            MsgBox("Option to use RPC-over-HTTPS is enabled but no settings are configured; cannot continue.", MsgBoxStyle.Information, "Target Platform Validation Failed")
            shouldReturn = True
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' The keys here must match those read in LoadDryRunSettings, or the options will not
    ''' round-trip.
    ''' </summary>
    Private Sub SaveDryRunSettings()

        HelperClass.PersistAppSetting("DryRunExcludeFromEmailPolicies", ChkDryRun_ExcludeEmailPols.Checked, False, "")
        HelperClass.PersistAppSetting("DryRunHideFromAB", chkDryRun_HidefromAB.Checked, False, "")
        HelperClass.PersistAppSetting("DryRunUniqueEmailAddresses", ChkDryRun_UniqueEmails.Checked, False, "")

    End Sub

    ''' <summary>
    ''' Reads each key as a Boolean from the "Control" section, using the same three keys that
    ''' SaveDryRunSettings writes.
    ''' </summary>
    Private Sub LoadDryRunSettings()
        ChkDryRun_ExcludeEmailPols.Checked = HelperClass.ObtainAppSetting("DryRunExcludeFromEmailPolicies", HelperClass.AppSettingType.[Boolean], "Control", False, "")
        chkDryRun_HidefromAB.Checked = HelperClass.ObtainAppSetting("DryRunHideFromAB", HelperClass.AppSettingType.[Boolean], "Control", False, "")
        ChkDryRun_UniqueEmails.Checked = HelperClass.ObtainAppSetting("DryRunUniqueEmailAddresses", HelperClass.AppSettingType.[Boolean], "Control", False, "")
    End Sub

    ''' <summary>
    ''' The label text is built by using the label's Tag as a format string. A core count that could
    ''' not be read is held as -1 and shown as "?".
    ''' </summary>
    Private Sub LoadPerfSettings()
        ChkUseFileBackingforDupeTables.Checked = HelperClass.ObtainAppSetting("UseFileBackingForDupeTable", HelperClass.AppSettingType.[Boolean], "Control", False, "")

        Dim coreCount As Integer = 0
        Try
            coreCount = Environment.ProcessorCount
        Catch ex As Exception
            coreCount = -1
        End Try
        lbltotalInstalledProcessors.Text = String.Format(lbltotalInstalledProcessors.Tag, IIf(coreCount = -1, "?", coreCount.ToString))
        ' For non-Office365 targets, a stored worker count above 5000 is first reset to -1, and -1
        ' is then replaced by 4 and saved. A stored 9000 therefore ends up as 4.
        If (migrationPack.IsOffice365BasedTarget = False) Then

            If HelperClass.ObtainAppSetting("ConsoleTotalWorkProcesses", HelperClass.AppSettingType.[Integer], "Control", False, "") > 5000 Then
                HelperClass.PersistAppSetting("ConsoleTotalWorkProcesses", -1, False, "")
            End If
            If HelperClass.ObtainAppSetting("ConsoleTotalWorkProcesses", HelperClass.AppSettingType.[Integer], "Control", False, "") = -1 Then
                HelperClass.PersistAppSetting("ConsoleTotalWorkProcesses", 4, False, "")
            End If
            TotalMigrationProcesses.Value = HelperClass.ObtainAppSetting("ConsoleTotalWorkProcesses", HelperClass.AppSettingType.[Integer], "Control", False, "")
        Else

            ' For Office365 targets, a stored -1 means the count follows the number of service
            ' accounts. Any other stored value is used as is and enables the apply button. With no
            ' service accounts the count is set to zero.
            If (migrationPack.TargetOffice365Info.ServiceAccounts.Count <> 0) Then
                If (HelperClass.ObtainAppSetting("ConsoleTotalWorkProcesses", HelperClass.AppSettingType.[Integer], "Control", False, "") = -1) Then
                    TotalMigrationProcesses.Value = migrationPack.TargetOffice365Info.ServiceAccounts.Count
                Else
                    TotalMigrationProcesses.Value = HelperClass.ObtainAppSetting("ConsoleTotalWorkProcesses", HelperClass.AppSettingType.[Integer], "Control", False, "")
                    cmdApplyOffice365SAChanges.Enabled = True
                End If
            Else
                TotalMigrationProcesses.Value = migrationPack.TargetOffice365Info.ServiceAccounts.Count
            End If
            ' The label's Tag is used as the format string for the service account count.
            lblO365TotalServiceAccounts.Text = String.Format(lblO365TotalServiceAccounts.Tag, migrationPack.TargetOffice365Info.ServiceAccounts.Count)
        End If
    End Sub

    ''' <summary>
    ''' Whatever value is on the control is saved, so it replaces any -1 previously stored for
    ''' ConsoleTotalWorkProcesses.
    ''' </summary>
    Private Sub SavePerfSettings()
        HelperClass.PersistAppSetting("UseFileBackingForDupeTable", ChkUseFileBackingforDupeTables.Checked, False, "")
        HelperClass.PersistAppSetting("ConsoleTotalWorkProcesses", TotalMigrationProcesses.Value, False, "")
    End Sub


    ''' <summary>
    ''' The label appears only when custom auto-match is switched on and its parameter string is
    ''' non-empty.
    ''' </summary>
    Private Sub DoShowHideCustomMatchLabel()
        If HelperClass.ObtainAppSetting("UseCustomAutoMatch", HelperClass.AppSettingType.[Boolean], "Control", False, "") AndAlso HelperClass.ObtainAppSetting("CustomAutoMatchParams", HelperClass.AppSettingType.[String], "Control", False, "") <> String.Empty Then
            lblcustommatchenabled.Visible = True
        Else
            lblcustommatchenabled.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Runs only for Office365 targets. It counts the selected users whose target has no assigned
    ''' licenses and compares that number with the tenant's free Exchange licenses, setting
    ''' shouldReturn when there are not enough.
    ''' </summary>
    Private Sub DoOffice365LicenseCheck(ByRef shouldReturn As Boolean)
        shouldReturn = False
        ' [START] License checker
        ' we need to make sure users have enough licenses in the given 365 tenant
        ' Check if 365 target
        If migrationPack.IsOffice365BasedTarget Then
            Me.Cursor = Cursors.WaitCursor
            Dim validLicenseCount As Integer = 0
            Dim noLicenseCount As Integer = 0
            Dim totalLicenseCount As Integer = 0
            Dim totalAvailable As Integer = 0
            ' check if the users have enough available licenses
            For Each s As MigrationSelection In migrationPack.MigrationSelections
                ' Only selections whose target is Office365 based are looked at. Targets without
                ' "MsolUserData" are not counted at all.
                If s.TargetRecipient.IsOffice365Based Then
                    ' skip those already merged
                    If s.MailboxMergeState <> MailboxState.AlreadyMerged Then
                        If s.TargetRecipient.AdditionalProperties.ContainsKey("MsolUserData") Then
                            ' ideally there should be license available
                            Dim u As MsolUser = CType(s.TargetRecipient.AdditionalProperties("MsolUserData"), MsolUser)
                            If Not u Is Nothing Then
                                ' A user with zero assigned licenses is counted in noLicenseCount,
                                ' which is the only figure compared against the available licenses
                                ' below.
                                If u.AssignedLicenses.Count = 0 Then
                                    noLicenseCount += 1
                                Else
                                    ' Our Pool fo SKUs
                                    Dim pool As List(Of MSOLAccountSKU) = u.AccountSkus
                                    ' For a licensed user, each assigned plan is matched by
                                    ' ServicePlanId to the first service plan found in the user's
                                    ' SKU pool.
                                    For Each aplan As AssignedPlan In u.AssignedPlans
                                        ' Look into Pool of SKUs
                                        ' Retrieve the full list of servicePlans that matches the serviceplan guid
                                        Dim servicePlan As MSOLServicePlan = pool.SelectMany(Function(__) __.ServicePlans).Distinct().FirstOrDefault(Function(slicePlan) slicePlan.ServicePlanId = aplan.ServicePlanId)
                                        ' The SKU is the first in the pool that contains that
                                        ' plan. It counts as valid only if its CapabilityStatus is
                                        ' "enabled" and the plan name starts with "exchange", has
                                        ' more text after it, and has no later position beginning
                                        ' with archive, foundation or analytics. So
                                        ' "EXCHANGE_S_STANDARD" counts and "EXCHANGE_S_ARCHIVE"
                                        ' does not.
                                        Dim accountSku As MSOLAccountSKU = pool.FirstOrDefault(Function(__) __.ServicePlans.Contains(servicePlan))
                                        ' Check if serviceplan is enabled and service starts with Exchange
                                        If Not accountSku Is Nothing AndAlso accountSku.CapabilityStatus.Equals("enabled", StringComparison.OrdinalIgnoreCase) _
                                            AndAlso Regex.IsMatch(servicePlan.ServicePlanName, "^exchange(?:.(?!archive|foundation|analytics))+$", RegexOptions.IgnoreCase) Then
                                            ' Valid Office365 serviceplan
                                            validLicenseCount += 1
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    Else
                        ' Selections already merged are counted as valid without any license
                        ' lookup.
                        validLicenseCount += 1
                    End If
                End If
            Next

            ' The available and total counts are fetched only when some user lacks a license. The
            ' check fails only when the unlicensed count is strictly greater than the available
            ' count: 12 unlicensed against 10 available blocks, while 10 against 10 passes.
            If Not noLicenseCount = 0 Then
                GetOffice365ExchangeLicenses(totalAvailable, totalLicenseCount)
                Me.Cursor = Cursors.Default
                If (noLicenseCount > totalAvailable) Then
                    MsgBox(String.Format("You have a total of {0} users selected for migration, however, you only have {1} available licenses out of {2} across all valid Office 365 SKU's. You will need to remove some users from this batch or purchase additional Office 365 licenses from Microsoft.", noLicenseCount, totalAvailable, totalLicenseCount), MsgBoxStyle.Exclamation, "Insufficient licenses")
                    shouldReturn = True
                    Exit Sub
                End If
            End If
        End If
        ' [END] license checker

    End Sub

End Class
