' Handles forward navigation in the migration wizard. One Next-button handler reads the name of
' the selected tab page, then validates and saves that page's input and prepares controls that
' later pages use. Only after that does it advance the tab control. Any branch that returns early
' leaves the wizard on the current page. A branch that falls through to the IgnoreTabSwap label
' instead pushes the current page onto wizardStack and selects the next tab, provided moveNext is
' set. Pages share state through migrationPack and through settings read with
' HelperClass.ObtainAppSetting, so later branches depend on what earlier pages stored, such as the
' target version, the credential tabs, the service accounts and the jump mailbox.
#Region "Imports"

Imports System.IO
Imports System.Text
Imports System.Globalization
Imports System.Threading
Imports System.Text.RegularExpressions
Imports System.ServiceProcess
Imports System.Net
Imports Microsoft.Win32
Imports ComponentFactory.Krypton.Toolkit

Imports Mapi.NET
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.Proxies
Imports Ellerix.MSOL

#End Region 'Imports

Partial Public Class FormMigration
    Inherits System.Windows.Forms.Form

#Region "   Event      --------------------------------------------------------------------------------------"

    ''' <summary>
    ''' Runs once per click. Each Case matches one wizard page by name and runs that page's checks,
    ''' and an Exit Sub anywhere keeps the user on the page. Only falling out of the Select reaches
    ''' IgnoreTabSwap, where the page change actually happens.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNext.Click

        Dim TabNextPage As Integer = CInt(Me.UltraTab_Wizard.SelectedTab.TabPage.Tag)
        Dim hasNextPage As Boolean = True
        ' The Select below compares page names rather than control references, so every Case must
        ' use a distinct page name; the first matching Case wins and the others are skipped.
        Dim currentPage As Infragistics.Win.UltraWinTabControl.UltraTabPageControl = Me.UltraTab_Wizard.SelectedTab.TabPage
        ' Both navigation buttons are re-enabled on every click before any page check runs, so a
        ' branch that disabled them on an earlier pass does not leave them disabled.
        Me.btnNext.Enabled = True
        Me.butBack.Enabled = True
        Dim cancel As Boolean

        'Gather, validate and setup user data for migration...

        Select Case currentPage.Name

            Case Me.pageWelcome.Name

                ' DoWizardWelcomeScreen can veto navigation through the ByRef cancel flag before
                ' any dry-run or service checks run on this page.
                DoWizardWelcomeScreen(cancel)

                If cancel Then
                    Exit Sub
                End If

                ' Dry run is forced only when DontForceDryRunDuringEval is false and the
                ' application reports an evaluation copy; the box is then checked and locked. In
                ' every other case the box is just enabled and keeps whatever check state it
                ' already had.
                If HelperClass.ObtainAppSetting("DontForceDryRunDuringEval", HelperClass.AppSettingType.Bool, "Control", False, "") = False Then

                    If My.Application.IsEvalutation = True Then
                        'Force the check box...
                        Me.chkDryRun.Checked = True
                        Me.chkDryRun.Enabled = False
                    Else
                        Me.chkDryRun.Enabled = True
                    End If
                Else
                    Me.chkDryRun.Enabled = True
                End If


                'make suer the supfetch service is enabled. Helps to optimize resource usage
                Try
                    'if it's not windows 2012 
                    If Environment.OSVersion.Version.Major <> 6 OrElse Environment.OSVersion.Version.Minor <> 2 Then  ' This catches Windows 2012 Server
                        ' Any failure while opening or querying the service is swallowed by the
                        ' empty outer Catch, so a missing service never blocks the wizard. Only
                        ' the Stopped state prompts the user, and answering No simply moves on.
                        Using sc As New ServiceController("SysMain")
                            If sc.Status = ServiceControllerStatus.Stopped Then
                                Dim result As MsgBoxResult = MsgBox("The Windows Superfetch service is stopped on this host. It's recommended that you enable this service as it can improve system performance during the migration. Would you like us to attempt to start it now?", MsgBoxStyle.YesNo, "Superfetch not running..")
                                If result = MsgBoxResult.Yes Then
                                    Try
                                        ' Start asks the service to start and returns without
                                        ' waiting for it to reach Running. A failure, such as a
                                        ' disabled service, is shown in its own message box and
                                        ' navigation still continues.
                                        sc.Start()
                                    Catch ex As Exception
                                        MsgBox("We were unable to start the service on this host. If could be disabled. Please see the error below and try to start the service yourself. Error: " & ex.Message.ToString, MsgBoxStyle.Critical, "Cant start service")
                                    End Try
                                End If
                            End If
                        End Using
                    End If
                    'look for more so that I can wrap it in try / catch for safety.
                Catch ex As Exception

                End Try

                'Once we past the welcome step we can assume the user is fine so we can allow the cancel migration dialog to process.
                SupressAllDryRunWarnings = True

            ' This page fixes the source and target versions. Later pages read
            ' migrationPack.MigrationType and IsOffice365BasedTarget, so this branch decides which
            ' credential tabs, option groups and buttons exist for the rest of the wizard.
            Case Me.pagePlatformSelections.Name

                'Cleans up the saying with the 'click here to use the credentials picker'. No need to keep bugging the admin to do this once the applciation reloads becasue the first source and target creds are loaded autoamtically at startup.....
                If CBool(HelperClass.ObtainAppSetting("SourceADCredsPickedOnce", HelperClass.AppSettingType.Bool, "Control", False, "")) = True Then
                    ' When a flag is already true it is written back unchanged and the matching
                    ' hint label is hidden. When it is false the label is left as it is. The same
                    ' pattern repeats for each of the five credential sets below.
                    HelperClass.PersistAppSetting("SourceADCredsPickedOnce", True, False, "")
                    Me.lblUseCredPickerSourceLdap.Visible = False
                End If
                If CBool(HelperClass.ObtainAppSetting("SourceMapiCredsPickedOnce", HelperClass.AppSettingType.Bool, "Control", False, "")) = True Then
                    HelperClass.PersistAppSetting("SourceMapiCredsPickedOnce", True, False, "")
                    Me.lblUseCredPickerSourceMapi.Visible = False
                End If
                If CBool(HelperClass.ObtainAppSetting("TargetADCredsPickedOnce", HelperClass.AppSettingType.Bool, "Control", False, "")) = True Then
                    HelperClass.PersistAppSetting("TargetADCredsPickedOnce", True, False, "")
                    Me.lblUseCredPickerTargetLdap.Visible = False
                End If
                If CBool(HelperClass.ObtainAppSetting("TargetMapiCredsPickedOnce", HelperClass.AppSettingType.Bool, "Control", False, "")) = True Then
                    HelperClass.PersistAppSetting("TargetMapiCredsPickedOnce", True, False, "")
                    Me.lblUseCredPickerTargetMapi.Visible = False
                End If
                If CBool(HelperClass.ObtainAppSetting("TargetO365CredsPickedOnce", HelperClass.AppSettingType.Bool, "Control", False, "")) = True Then
                    HelperClass.PersistAppSetting("TargetO365CredsPickedOnce", True, False, "")
                    Me.lblUseCredPickerTargetO365.Visible = False
                End If


                'This is where the process would normally set all tooltips etc for the individual wizard tab.. 
                'Instead all tooltips have been set at design time for each control. Reuse this method to load the config
                'file which specifices what tooltips are displayed. (and also which tooltips are displayed in normal english, 
                'and which tooltips can be modified (additional text added) by the central administrators!!!
                If LoadMigrationTypeSettingsObject() = False Then

                    ' This is the only branch in this handler that assigns moveNext. Setting it to
                    ' false and jumping to IgnoreTabSwap skips the rest of the branch and performs
                    ' no tab change. The value stays in the field, so later pages reach the label
                    ' with whatever this branch last stored.
                    moveNext = False
                    GoTo IgnoreTabSwap

                Else
                    moveNext = True
                End If


                'This method performs the following to prepare this page:
                '   -   Handles showing and hiding the target pages
                '   -   Loads the existing dry run data (if any) into the tree.
                DoWizardMigrationType(cancel)

                ' A cancel from DoWizardMigrationType returns before the UI rebuild below, so the
                ' credential tabs keep the layout from the previous pass.
                If cancel Then
                    Exit Sub
                End If

                Me.DoDryRunUI()

                ' The target credential tabs are cleared and rebuilt on every pass, so switching
                ' between an Office 365 and an Exchange target never leaves both sets. Office 365
                ' gets one tab; Exchange gets the LDAP and MAPI tabs, in that order.
                Me.tabsTargetCreds.TabPages.Clear()

                If Me.migrationPack.IsOffice365BasedTarget Then

                    ' Office 365 is accepted as a target only while Office365StillInBeta is false.
                    ' When it is true the user is told, and navigation is refused through
                    ' moveNext.
                    If HelperClass.ObtainAppSetting("Office365StillInBeta", HelperClass.AppSettingType.Bool, "Control", False, "") = False Then


                        ' A 32-bit operating system refuses navigation here, before any control is
                        ' changed, so the page keeps the layout it had before this click.
                        If Not HelperClass.Is64BitOperatingSystem Then
                            MsgBox("In order to migrate to Office 365 you must run the Ellerix Migration Suite for Exchange on a 64bit version of Windows.", MsgBoxStyle.Exclamation, "64bit OS required")

                            moveNext = False
                            GoTo IgnoreTabSwap
                        End If


                        ' The Office 365 branch disables the message-size, recipient, storage and
                        ' X.400 option groups. It also hides the live-migration buttons, the third
                        ' target-properties tab and the EWS option tab. The Else branch restores
                        ' each of these, so a control toggled here needs a matching change there.
                        Me.grpMessageSizeLimit.Enabled = False
                        Me.grpReceivingMessageSizeLimit.Enabled = False
                        Me.grpReceipientLimits.Enabled = False
                        Me.grpStorageLimit.Enabled = False
                        Me.DownGradeX400.Enabled = False
                        Me.optsOA.Enabled = False

                        Me.lblCreatingSAs.Visible = False
                        Me.lblCreatingSAs2.Visible = False


                        Me.tabsTargetCreds.TabPages.Add(Me.pageCredsTargetOffice365)


                        'Remove the buttons for a live migration.
                        Me.ButAutoAssignExchangeDatabase.Visible = False
                        Me.butReportMailStore.Visible = False
                        Me.butReprovisionMailbox.Visible = False
                        Me.butSetTargetStoreforSelected.Visible = False
                        Me.butReportMatched.Visible = False

                        Me.tabTargetProperties.Tabs(2).Visible = False

                        'Disable the EWS option 
                        Me.MigOptions.Tabs("EWS").Visible = False

                        Me.UltraLabel35.Visible = False

                        Me.chkPreserveExistingPrimaryAddresses.Visible = False
                        Me.chkDonotAllowOutOfOfficeMessage.Visible = False

                        'Office 365 Label page tabs
                        Me.lblShowOffice365Domains.Visible = True
                        Me.lblO365TotalServiceAccounts.Visible = True
                        ' The performance label switches between two constant messages depending
                        ' on the target type; the Else branch sets the other one.
                        Me.lblPerformance.Text = EnumAndConstant.Office365ConcurrentMessage
                        Me.cmdApplyOffice365SAChanges.Visible = True
                        Me.gbExchange2010MailboxType.Visible = False

                        'Show the license button...
                        Me.ButSelectO365License.Visible = True
                        'And change the column header....
                        Me.lstvMailStoreAssigments.SubItemColumns("Office365License").VisibleInDetailsView = Infragistics.Win.DefaultableBoolean.True
                        ' The store-assignment page headings are reworded for license assignment
                        ' here. The Else branch sets them back to storage-group wording, so the
                        ' two texts must be maintained together.
                        Me.UltraLabel18.Text = "Office 365 license assignments"
                        Me.UltraLabel14.Text = "Specify the Office 365 Exchange license to be assigned to users"


                        'Disable some of the target AD replication properties.....
                        Me.lblAssignedRecipientsCount.Visible = False
                        Me.chkAssignWindowAccountRights.Enabled = False
                        Me.ChkCreateLinkEdMailboxesEx2007.Enabled = False
                        Me.ChkUseExistingAssocAccount.Enabled = False
                        Me.lblO365Usage.Visible = True
                        Me.cboUserLocation.Visible = True
                        Me.lblOffice365UsageText.Visible = True

                        ' Display-property replication is unchecked as well as disabled for Office
                        ' 365, so a choice made on an earlier pass does not carry into this
                        ' target.
                        Me.chkMigADDisplayProps.Enabled = False
                        Me.chkMigADDisplayProps.Checked = False

                        ' Country codes are loaded only on the Office 365 path, after the
                        ' usage-location controls have been made visible.
                        Me.DoOffice365CountryCodes()


                    Else
                        MsgBox("Office 365 is not available as a target option at this time, please contact Ellerix support if you have questions on Office 365", MsgBoxStyle.Exclamation, "Invalid selection")
                        moveNext = False
                        GoTo IgnoreTabSwap
                    End If
                Else
                    ' Exchange targets restore every control the Office 365 branch changed, show
                    ' the license column as hidden, and add the LDAP and MAPI credential tabs.
                    Me.lblAssignedRecipientsCount.Visible = True
                    Me.UltraLabel18.Text = "Storage Group and mail store assignments"
                    Me.UltraLabel14.Text = "Specify storage group and mailbox store assignments for each migrating recipient"

                    Me.lstvMailStoreAssigments.SubItemColumns("Office365License").VisibleInDetailsView = Infragistics.Win.DefaultableBoolean.False
                    Me.ButSelectO365License.Visible = False


                    Me.tabsTargetCreds.TabPages.Add(Me.pageCredsTargetLDAP)
                    Me.tabsTargetCreds.TabPages.Add(Me.pageCredsTargetMapi)

                    Me.chkMigADDisplayProps.Enabled = True
                    Me.chkAssignWindowAccountRights.Enabled = True
                    Me.ChkCreateLinkEdMailboxesEx2007.Enabled = True
                    Me.ChkUseExistingAssocAccount.Enabled = True

                    Me.grpMessageSizeLimit.Enabled = True
                    Me.grpReceivingMessageSizeLimit.Enabled = True
                    Me.grpReceipientLimits.Enabled = True
                    Me.grpStorageLimit.Enabled = True
                    Me.DownGradeX400.Enabled = True
                    Me.optsOA.Enabled = True

                    'Add the buttons for a live migration.
                    Me.ButAutoAssignExchangeDatabase.Visible = True
                    Me.butReportMailStore.Visible = True
                    Me.butReprovisionMailbox.Visible = True
                    Me.butSetTargetStoreforSelected.Visible = True
                    Me.butReportMatched.Visible = True

                    Me.tabTargetProperties.Tabs(2).Visible = True

                    'Enable the EWS option 
                    Me.MigOptions.Tabs("EWS").Visible = True

                    Me.UltraLabel35.Visible = True

                    Me.chkPreserveExistingPrimaryAddresses.Visible = True
                    Me.chkDonotAllowOutOfOfficeMessage.Visible = True


                    Me.lblO365Status.Visible = False
                    'Office 365 Label page tabs
                    Me.lblShowOffice365Domains.Visible = False
                    Me.lblPerformance.Text = EnumAndConstant.ConcurrentMessage
                    Me.cmdApplyOffice365SAChanges.Visible = False
                    Me.lblO365TotalServiceAccounts.Visible = False
                    Me.gbExchange2010MailboxType.Visible = True
                    Me.lblO365Usage.Visible = False
                    Me.cboUserLocation.Visible = False
                    Me.lblOffice365UsageText.Visible = False

                End If

                'Moved below o365 so i can capture the target exch version on the label...
                If Regex.IsMatch(Me.migrationPack.MigrationType.SourceExchangeVersion.ToString, "201[0369]$") Then
                    ' The pattern matches enum names ending in 2010, 2013, 2016 or 2019.
                    ' Exchange2016 matches, while Exchange2003 and Office365 do not, so the CAS
                    ' exclusion buttons appear only for the four later versions.
                    Me.btnManageSourceCASExclusions.Show()
                Else
                    Me.btnManageSourceCASExclusions.Hide()
                End If

                If Regex.IsMatch(Me.migrationPack.MigrationType.TargetExchangeVersion.ToString, "201[0369]$") Then
                    Me.btnManageTargetCASExclusions.Show()
                Else
                    Me.btnManageTargetCASExclusions.Hide()
                End If

                With Me.migrationPack.MigrationType

                    ' For an Office 365 source, missing mapiHTTP support in the installed Outlook
                    ' stops navigation unless AllowOutlookAnywhere is set. For Exchange 2016 and
                    ' 2019 the same condition only produces a warning, and the wizard continues.
                    Select Case .SourceExchangeVersion
                        Case Is = DomainObjects.MigrationType.ExchangeVersion.Office365

                            If Not Mapi.NET.AutoDiscoverUtils.OutlookSupportsMapiHttp() AndAlso Not HelperClass.ObtainAppSetting("AllowOutlookAnywhere", HelperClass.AppSettingType.Bool, "Control", False, "") Then
                                KryptonMessageBox.Show(Me, "Office 365 exclusively uses mapiHTTP for mailbox connections. This requires a compatible version of Outlook to be installed. " & ControlChars.NewLine & "Current Outlook version is: " & Mapi.NET.AutoDiscoverUtils.OutlookExe.Item2.ToString & ControlChars.NewLine & "MapiHttpDisabled in registry = " & Mapi.NET.AutoDiscoverUtils.MapiHttpDisabled.ToString & ControlChars.NewLine & "Minimum required is: Outlook 2010 (32bit) - version 14.0.7140.0, Outlook 2013 (32bit) 15.0.4569.0", "Outlook version requirement not met.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                ' This Exit Sub bypasses IgnoreTabSwap, so the page does not
                                ' change even though moveNext was already set to true earlier in
                                ' this branch.
                                Exit Sub
                            End If

                        Case Is = DomainObjects.MigrationType.ExchangeVersion.Exchange2016

                            If Not Mapi.NET.AutoDiscoverUtils.OutlookSupportsMapiHttp() AndAlso Not HelperClass.ObtainAppSetting("AllowOutlookAnywhere", HelperClass.AppSettingType.Bool, "Control", False, "") Then
                                KryptonMessageBox.Show(Me, "Exchange 2016 prefers the use of mapiHTTP for mailbox connections. MapiHTTP requires a compatible version of Outlook to be installed. Migrations can still continue, but the older RPC-over-HTTP (Outlook Anywhere) protocol may be deprecated in a future update to Exchange 2016." & ControlChars.NewLine & "Current Outlook version is: " & Mapi.NET.AutoDiscoverUtils.OutlookExe.Item2.ToString & ControlChars.NewLine & "MapiHttpDisabled in registry = " & Mapi.NET.AutoDiscoverUtils.MapiHttpDisabled.ToString & ControlChars.NewLine & "Minimum required for mapiHTTP is: Outlook 2010 (32bit) - version 14.0.7140.0, Outlook 2013 (32bit) 15.0.4569.0" & "", "Outlook version requirement.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                            End If

                        Case Is = DomainObjects.MigrationType.ExchangeVersion.Exchange2019

                            If Not Mapi.NET.AutoDiscoverUtils.OutlookSupportsMapiHttp() AndAlso Not HelperClass.ObtainAppSetting("AllowOutlookAnywhere", HelperClass.AppSettingType.Bool, "Control", False, "") Then
                                KryptonMessageBox.Show(Me, "Exchange 2019 prefers the use of mapiHTTP for mailbox connections. MapiHTTP requires a compatible version of Outlook to be installed. Migrations can still continue, but the older RPC-over-HTTP (Outlook Anywhere) protocol may be deprecated in a future update to Exchange 2019." & ControlChars.NewLine & "Current Outlook version is: " & Mapi.NET.AutoDiscoverUtils.OutlookExe.Item2.ToString & ControlChars.NewLine & "MapiHttpDisabled in registry = " & Mapi.NET.AutoDiscoverUtils.MapiHttpDisabled.ToString & ControlChars.NewLine & "Minimum required for mapiHTTP is: Outlook 2010 (32bit) - version 14.0.7140.0, Outlook 2013 (32bit) 15.0.4569.0" & "", "Outlook version requirement.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                            End If
                            'Enable TLS1.2 for binary connections to Office 365

                            Dim wr As RegistryKey = Registry.LocalMachine.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Internet Settings\WinHttp")
                            ' Only the Exchange 2019 case writes these machine-wide values, and it
                            ' does so whether or not the warning was shown. The same
                            ' DefaultSecureProtocols value goes to both the native and the
                            ' Wow6432Node WinHttp keys, and DisabledByDefault is cleared for the
                            ' TLS 1.1 and 1.2 client keys. Writing under the local machine hive
                            ' needs administrative rights.
                            wr.SetValue("DefaultSecureProtocols", &HA80)
                            wr.Close()
                            Registry.LocalMachine.CreateSubKey("Software\Wow6432Node\Microsoft\Windows\CurrentVersion\Internet Settings\WinHttp").SetValue("DefaultSecureProtocols", &HA80)
                            Registry.LocalMachine.CreateSubKey("SYSTEM\CurrentControlSet\Control\SecurityProviders\SCHANNEL\Protocols\TLS 1.1\Client").SetValue("DisabledByDefault", 0)
                            Registry.LocalMachine.CreateSubKey("SYSTEM\CurrentControlSet\Control\SecurityProviders\SCHANNEL\Protocols\TLS 1.2\Client").SetValue("DisabledByDefault", 0)

                    End Select

                    ' The target checks mirror the source checks. With Office 365 on both sides
                    ' the source check already exits, so the target check only runs once the
                    ' source check has passed.
                    Select Case .TargetExchangeVersion
                        Case Is = DomainObjects.MigrationType.ExchangeVersion.Office365

                            If Not Mapi.NET.AutoDiscoverUtils.OutlookSupportsMapiHttp() AndAlso Not HelperClass.ObtainAppSetting("AllowOutlookAnywhere", HelperClass.AppSettingType.Bool, "Control", False, "") Then
                                KryptonMessageBox.Show(Me, "Office 365 exclusively uses mapiHTTP for mailbox connections. This requires a compatible version of Outlook to be installed. " & ControlChars.NewLine & "Current Outlook version is: " & Mapi.NET.AutoDiscoverUtils.OutlookExe.Item2.ToString & ControlChars.NewLine & "MapiHttpDisabled in registry = " & Mapi.NET.AutoDiscoverUtils.MapiHttpDisabled.ToString & ControlChars.NewLine & "Minimum required is: Outlook 2010 (32bit) - version 14.0.7140.0, Outlook 2013 (32bit) 15.0.4569.0" & "", "Outlook version requirement not met.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Exit Sub
                            End If


                        Case Is = DomainObjects.MigrationType.ExchangeVersion.Exchange2016

                            If Not Mapi.NET.AutoDiscoverUtils.OutlookSupportsMapiHttp() AndAlso Not HelperClass.ObtainAppSetting("AllowOutlookAnywhere", HelperClass.AppSettingType.Bool, "Control", False, "") Then
                                KryptonMessageBox.Show(Me, "Exchange 2016 prefers the use of mapiHTTP for mailbox connections. MapiHTTP requires a compatible version of Outlook to be installed. Migrations can still continue, but the older RPC-over-HTTP (Outlook Anywhere) protocol may be deprecated in a future update to Exchange 2016." & ControlChars.NewLine & "Current Outlook version is: " & Mapi.NET.AutoDiscoverUtils.OutlookExe.Item2.ToString & ControlChars.NewLine & "MapiHttpDisabled in registry = " & Mapi.NET.AutoDiscoverUtils.MapiHttpDisabled.ToString & ControlChars.NewLine & "Minimum required for mapiHTTP is: Outlook 2010 (32bit) - version 14.0.7140.0, Outlook 2013 (32bit) 15.0.4569.0" & "", "Outlook version requirement.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                            End If

                        Case Is = DomainObjects.MigrationType.ExchangeVersion.Exchange2019

                            If Not Mapi.NET.AutoDiscoverUtils.OutlookSupportsMapiHttp() AndAlso Not HelperClass.ObtainAppSetting("AllowOutlookAnywhere", HelperClass.AppSettingType.Bool, "Control", False, "") Then
                                KryptonMessageBox.Show(Me, "Exchange 2019 prefers the use of mapiHTTP for mailbox connections. MapiHTTP requires a compatible version of Outlook to be installed. Migrations can still continue, but the older RPC-over-HTTP (Outlook Anywhere) protocol may be deprecated in a future update to Exchange 2019." & ControlChars.NewLine & "Current Outlook version is: " & Mapi.NET.AutoDiscoverUtils.OutlookExe.Item2.ToString & ControlChars.NewLine & "MapiHttpDisabled in registry = " & Mapi.NET.AutoDiscoverUtils.MapiHttpDisabled.ToString & ControlChars.NewLine & "Minimum required for mapiHTTP is: Outlook 2010 (32bit) - version 14.0.7140.0, Outlook 2013 (32bit) 15.0.4569.0" & "", "Outlook version requirement.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            End If
                            'Enable TLS1.2 for binary connections to Office 365

                            Dim wr As RegistryKey = Registry.LocalMachine.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Internet Settings\WinHttp")
                            ' These are the same registry writes as for an Exchange 2019 source;
                            ' when both sides are 2019 they run twice with identical values.
                            wr.SetValue("DefaultSecureProtocols", &HA80)
                            wr.Close()
                            Registry.LocalMachine.CreateSubKey("Software\Wow6432Node\Microsoft\Windows\CurrentVersion\Internet Settings\WinHttp").SetValue("DefaultSecureProtocols", &HA80)
                            Registry.LocalMachine.CreateSubKey("SYSTEM\CurrentControlSet\Control\SecurityProviders\SCHANNEL\Protocols\TLS 1.1\Client").SetValue("DisabledByDefault", 0)
                            Registry.LocalMachine.CreateSubKey("SYSTEM\CurrentControlSet\Control\SecurityProviders\SCHANNEL\Protocols\TLS 1.2\Client").SetValue("DisabledByDefault", 0)

                    End Select

                End With
                ' Enum.GetName turns the stored versions into member names. For example,
                ' Exchange2016 to Office365 shows "Migration type: [Exchange2016 to Office365]".
                Me.lblMode.Text = "Migration type: [" & _
                        System.Enum.GetName(GetType(DomainObjects.MigrationType.ExchangeVersion), Me.migrationPack.MigrationType.SourceExchangeVersion) & _
                        " to " & _
                        System.Enum.GetName(GetType(DomainObjects.MigrationType.ExchangeVersion), Me.migrationPack.MigrationType.TargetExchangeVersion) & "]"

                Me.lblMode.Visible = True

            ' Source credentials are validated here. An exception from DoWizardSourceCredentials
            ' is handled like a cancel: the validation label is hidden, the cursor is reset and
            ' the wizard stays on this page, with the exception also appended to
            ' UnhandledExceptions.txt in the application folder.
            Case Me.pageSourceEnvironment.Name

                'This is the first time we check creds so supress all warnings.
                SupressAllDryRunWarnings = False

                Try
                    DoWizardSourceCredentials(cancel)

                    If cancel = True Then
                        Me.lblSourceValidate.Visible = False
                        Cursor.Current = System.Windows.Forms.Cursors.Default
                        Exit Sub
                    End If

                Catch ex As Exception

                    Try
                        ' Each log entry holds the sortable "s" timestamp, the message, the stack
                        ' trace and then a blank line. The append flag keeps earlier entries, and
                        ' a failure to write the log is ignored so it cannot replace the original
                        ' error.
                        FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & " - " & ex.Message & ControlChars.NewLine & ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine, True)
                    Catch
                    End Try

                    Me.lblSourceValidate.Visible = False
                    Cursor.Current = System.Windows.Forms.Cursors.Default

                    Exit Sub

                End Try

                ' The CAS controls are shown first and then hidden again in the same-forest
                ' branch, so their final state always follows chkIntraOrgMigration.
                Me.btnShowConfigEditor.Visible = True
                Me.RdoCasDefault.Visible = True
                Me.RdoUseThisCas.Visible = True
                Me.txtCasArrayName.Visible = True

                ' Same-forest migrations copy the source directory and MAPI credentials into the
                ' target controls and lock them. Cross-forest options such as account rights,
                ' linked mailboxes, external accounts and the replication groups are disabled. The
                ' Profile Update Manager is checked and locked on, since the profile page requires
                ' it for this mode.
                If Me.chkIntraOrgMigration.Checked Then

                    Me.credsTargetAD.Server = Me.credsSourceAD.Server
                    Me.credsTargetAD.Port = Me.credsSourceAD.Port
                    Me.credsTargetAD.Domain = Me.credsSourceAD.Domain
                    Me.credsTargetAD.Password = Me.credsSourceAD.Password
                    Me.credsTargetAD.Username = Me.credsSourceAD.Username
                    Me.credsTargetAD.Enabled = False


                    Me.credsTargetMapi.Server = Me.credsSourceMAPI.Server
                    Me.credsTargetMapi.Port = Me.credsSourceMAPI.Port
                    Me.credsTargetMapi.Domain = Me.credsSourceMAPI.Domain
                    Me.credsTargetMapi.Password = Me.credsSourceMAPI.Password
                    Me.credsTargetMapi.Username = Me.credsSourceMAPI.Username
                    Me.credsTargetMapi.Enabled = False


                    Me.UltraTabPageControl21.Enabled = False
                    Me.chkMigADDisplayProps.Enabled = False
                    Me.chkMigADDisplayProps.Checked = False
                    Me.txtLoginScript.Enabled = False
                    Me.txtProfilePath.Enabled = False
                    Me.chkMigADMailboxRights.Enabled = False
                    Me.chkMigrateSendAs.Enabled = False
                    Me.chkDisableSourceWindowsAccount.Enabled = False
                    Me.chkAssignWindowAccountRights.Enabled = False
                    Me.ChkCreateLinkEdMailboxesEx2007.Enabled = False
                    Me.ChkCreateAssociatedExternalAccount.Enabled = False
                    Me.btnChangeLinkedCreds.Enabled = False
                    Me.ChkUseExistingAssocAccount.Enabled = False
                    Me.CmdAssocSelectCredentials.Enabled = False
                    Me.chkUseProfileManager.Enabled = False

                    Me.chkUseProfileManager.Checked = True

                    Me.btnShowConfigEditor.Visible = False
                    Me.RdoCasDefault.Visible = False
                    Me.RdoUseThisCas.Visible = False
                    Me.txtCasArrayName.Visible = False

                    'Disables the replication options for same forest migrations
                    Me.tabTargetProperties.Tabs(1).Visible = False
                    Me.UltraExplorerBar4.Groups(0).Enabled = False
                    Me.UltraExplorerBar4.Groups(1).Enabled = False


                Else
                    ' In a cross-forest migration the target directory credentials and general AD
                    ' options are unlocked. Options that apply only to Exchange targets are
                    ' re-enabled only when the target is not Office 365, which matches the state
                    ' the platform page gave them.
                    Me.credsTargetAD.Enabled = True
                    Me.UltraTabPageControl21.Enabled = True
                    Me.chkMigADDisplayProps.Enabled = True
                    Me.txtLoginScript.Enabled = True
                    Me.txtProfilePath.Enabled = True

                    If Not Me.migrationPack.IsOffice365BasedTarget Then
                        Me.chkMigADMailboxRights.Enabled = True
                        Me.chkMigrateSendAs.Enabled = True
                    End If

                    Me.chkDisableSourceWindowsAccount.Enabled = True
                    If Not Me.migrationPack.IsOffice365BasedTarget Then
                        Me.chkAssignWindowAccountRights.Enabled = True
                    End If
                    If Not Me.migrationPack.IsOffice365BasedTarget Then
                        Me.ChkCreateLinkEdMailboxesEx2007.Enabled = True
                    End If
                    If Not Me.migrationPack.IsOffice365BasedTarget Then
                        Me.ChkCreateAssociatedExternalAccount.Enabled = True
                    End If
                    If Not Me.migrationPack.IsOffice365BasedTarget Then
                        Me.btnChangeLinkedCreds.Enabled = True
                    End If

                    If Not Me.migrationPack.IsOffice365BasedTarget Then
                        Me.ChkUseExistingAssocAccount.Enabled = True
                    End If
                    If Not Me.migrationPack.IsOffice365BasedTarget Then
                        Me.CmdAssocSelectCredentials.Enabled = True
                    End If
                    Me.chkUseProfileManager.Enabled = True

                    'Enables the replication options for cross forest migrations
                    Me.UltraExplorerBar4.Groups(0).Enabled = True
                    Me.UltraExplorerBar4.Groups(1).Enabled = True
                    Me.tabTargetProperties.Tabs(1).Visible = True

                End If


            ' Target credentials get the same handling as the source page. An exception is logged,
            ' the check labels are hidden, the cursor is reset and the page is kept.
            Case Me.pageTargetEnvironment.Name

                Try

                    DoWizardTargetCredentials(cancel)
                    If cancel = True Then
                        Me.lbltargetChecks.Visible = False
                        Me.lblpowershell2010.Visible = False
                        Cursor.Current = System.Windows.Forms.Cursors.Default
                        Exit Sub
                    End If
                Catch ex As Exception

                    Try
                        FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & " - " & ex.Message & ControlChars.NewLine & ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine, True)
                    Catch
                    End Try

                    Me.lbltargetChecks.Visible = False
                    Me.lblpowershell2010.Visible = False
                    Cursor.Current = System.Windows.Forms.Cursors.Default
                    Exit Sub

                End Try

                ' Office 365 dry run uses option index 0 with no mode, and both stay editable.
                ' Office 365 production uses option 1 and mode 0, locked unless
                ' CoexistenceOptionEnabledForO365 is set. Other targets are reset to index 0 with
                ' no mode only when no settings file is in use, so loaded settings survive.
                If Me.migrationPack.MigrationType.TargetExchangeVersion = DomainObjects.MigrationType.ExchangeVersion.Office365 Then
                    If Me.migrationPack.IsDryRunMode Then
                        Me.rdoCoexistoptions.CheckedIndex = 0
                        Me.rdoCoexistenceMode.CheckedIndex = -1
                        Me.rdoCoexistoptions.Enabled = True
                        Me.rdoCoexistenceMode.Enabled = True
                    Else
                        Me.rdoCoexistoptions.CheckedIndex = 1
                        Me.rdoCoexistenceMode.CheckedIndex = 0
                        If CBool(HelperClass.ObtainAppSetting("CoexistenceOptionEnabledForO365", HelperClass.AppSettingType.Bool, "Control", False, "")) Then
                            Me.rdoCoexistoptions.Enabled = True
                            Me.rdoCoexistenceMode.Enabled = True
                        Else
                            Me.rdoCoexistoptions.Enabled = False
                            Me.rdoCoexistenceMode.Enabled = False
                        End If
                    End If
                Else
                    If Not Me.chkUseSettingsFile.Checked Then
                        Me.rdoCoexistoptions.CheckedIndex = 0
                        Me.rdoCoexistenceMode.CheckedIndex = -1
                        Me.rdoCoexistoptions.Enabled = True
                        Me.rdoCoexistenceMode.Enabled = True
                    End If
                End If

                ' When AD LDS integration is on, org records are written for the source and then
                ' the target. A failure turns integration off for the session. The second update
                ' still runs after a first failure, because the enclosing If was evaluated once
                ' beforehand.
                If Me.migrationPack.ADLDSSettings.ADLDSConnectionInfo.Enabled Then

                    Try
                        _ADLds.UpdateExchangeOrgObject(Me.migrationPack.ADLDSSettings.ADLDSConnectionInfo, Me.migrationPack.SourceEnvironment.ExchangeOrgInfo, Me.migrationPack.SourceEnvironment.DomainController, Me.migrationPack.ADLDSSettings.ADLDS_SourceORGDN(False), Me.migrationPack.ADLDSSettings.ADLDS_SourceADDn(False))

                    Catch ex As Exception
                        MsgBox(String.Format("AD LDS (ADAM) integration is enabled, however, a source Org entry could not be created in the application partition. This partition is created during the enablement process. Make sure the AD LDS instance is running on {0} using port {1}. AD LDS integration will be disabled during this session.", Me.migrationPack.ADLDSSettings.ADLDSConnectionInfo.ServerName, Me.migrationPack.ADLDSSettings.ADLDSConnectionInfo.Port), MsgBoxStyle.Critical, "AD LDS - Cant create org record")
                        Me.migrationPack.ADLDSSettings.ADLDSConnectionInfo.Enabled = False
                    End Try

                    Try
                        _ADLds.UpdateExchangeOrgObject(Me.migrationPack.ADLDSSettings.ADLDSConnectionInfo, Me.migrationPack.TargetEnvironment.ExchangeOrgInfo, Me.migrationPack.TargetEnvironment.DomainController, Me.migrationPack.ADLDSSettings.ADLDS_TargetOrgDN(False), Me.migrationPack.ADLDSSettings.ADLDS_TargetADDn(False))
                    Catch ex As Exception
                        MsgBox("AD LDS (ADAM) integration is enabled, however, a source Org entry could not be created in the application partition. This partition is created during the enablement process. Make sure the AD LDS instance is running on " & Me.migrationPack.ADLDSSettings.ADLDSConnectionInfo.ServerName & " using port " & Me.migrationPack.ADLDSSettings.ADLDSConnectionInfo.Port.ToString & ". AD LDS integration will be disabled during this session.", MsgBoxStyle.Critical, "AD LDS - Cant create org record")
                        Me.migrationPack.ADLDSSettings.ADLDSConnectionInfo.Enabled = False
                    End Try

                End If

                'Must wait until the after the target version is set before we can use this
                If Regex.IsMatch(Me.migrationPack.MigrationType.TargetExchangeVersion.ToString, "201[0369]$") Then
                    Me.ButAutoAssignExchangeDatabase.Visible = True
                Else
                    Me.ButAutoAssignExchangeDatabase.Visible = False
                End If


            ' DoWizardCoexistence may set cancel itself, and the check that follows can also set
            ' it. Both are honoured by the single test at the end of this branch.
            Case Me.pageCoexistence.Name

                'Do the page prep # This sets the coexistence options if configured
                DoWizardCoexistence(cancel)
                'Do not allow the user to create a backfill (contact) object if this option is disabled
                If Not Me.migrationPack.IsDryRunMode AndAlso Not Me.rdoCoexistoptions.CheckedIndex = 0 AndAlso Me.rdoCoexistenceMode.CheckedItem IsNot Nothing AndAlso Me.rdoCoexistenceMode.CheckedItem.DataValue <> "Backup" Then
                    ' Legacy contact mode is recognised as a production coexistence run (option
                    ' index other than 0) with a selected mode whose DataValue is not "Backup". It
                    ' is refused unless AllowContactOption is true.
                    If HelperClass.ObtainAppSetting("AllowContactOption", HelperClass.AppSettingType.Bool, "Control", False, "") = False Then
                        MsgBox("The legacy contact option is has been deprecated and can no longer be used. Please use the Backup object feature when doing coexisted migrations.", MsgBoxStyle.Information, "Feature deprecated")
                        cancel = True
                        Me.btnNext.Enabled = True
                    End If
                End If
                If cancel Then Exit Sub

            ' Before source selection, dry-run objects left in the target directory can be purged.
            ' They are looked up only for non-Office 365 targets, so for Office 365 the list stays
            ' empty and no purge dialog appears.
            Case Me.pageSourceSelections.Name

                Dim dryRunUsers As New System.Collections.Generic.List(Of EllerixADHelperClass.EllerixADHelper.DryRunUser)

                If Not Me.migrationPack.IsOffice365BasedTarget Then
                    dryRunUsers = EllerixADHelperClass.EllerixADHelper.GetExistingDryRunObjects(Me.migrationPack.TargetEnvironment.DomainController.DomainControllerName, Me.migrationPack.TargetEnvironment.DomainController.LdapPort, Me.migrationPack.TargetEnvironment.DomainController.Domain, Me.migrationPack.TargetEnvironment.DomainController.UserName, Me.migrationPack.TargetEnvironment.DomainController.Password)
                End If

                Dim deleteExistingUsers As Boolean = False
                ' The purge dialog appears only for a non-empty list. Closing it with anything but
                ' OK leaves deleteExistingUsers false, so nothing is purged.
                If dryRunUsers Is Nothing = False AndAlso dryRunUsers.Count <> 0 Then
                    Dim frm As New FrmPurgeDryRun

                    frm.DryRunUsers = dryRunUsers

                    If frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

                        Select Case frm.OperationRequested
                            Case FrmPurgeDryRun.Operation.AllObjects
                                'Continue after cleaning up
                                deleteExistingUsers = True
                            Case FrmPurgeDryRun.Operation.None
                                deleteExistingUsers = False
                            ' ThisHostOnly drops from the list every object whose HostName is
                            ' empty or differs from this computer's name, ignoring case. On a
                            ' computer named HOSTA, entries tagged "hosta" stay in the list and
                            ' are purged, while "HOSTB" and empty entries remain in the directory.
                            ' In VB a Nothing HostName compares equal to String.Empty, so it takes
                            ' the first path.
                            Case FrmPurgeDryRun.Operation.ThisHostOnly

                                deleteExistingUsers = True
                                'Silently remove the user items we don't want to delete...
                                Dim otherHostUsers = New List(Of EllerixADHelperClass.EllerixADHelper.DryRunUser)

                                For Each item In dryRunUsers
                                    If item.HostName = String.Empty Then
                                        otherHostUsers.Add(item)
                                    Else
                                        If item.HostName.ToLower <> My.Computer.Name.ToLower Then
                                            otherHostUsers.Add(item)
                                        End If
                                    End If
                                Next

                                'Remove the other hosts' objects from the purge list....
                                If otherHostUsers.Count <> 0 Then
                                    ' Removal happens in a second loop because the list cannot be
                                    ' changed while the first For Each is still enumerating it.
                                    For Each item In otherHostUsers
                                        dryRunUsers.Remove(item)
                                    Next
                                End If


                        End Select

                    End If
                End If


                ' After filtering the list may be empty, and then no purge runs. In dry-run mode
                ' every matched recipient is selected and passed to DoUnmatchSelected before the
                ' purge starts.
                If deleteExistingUsers AndAlso dryRunUsers.Count <> 0 Then

                    'Update the UI only if we are doing a dry run...
                    If Me.migrationPack.IsDryRunMode Then
                        Me.lstvMatchedRecipientsLV.SelectedItems.Clear()
                        For Each item In Me.lstvMatchedRecipientsLV.Items
                            Me.lstvMatchedRecipientsLV.SelectedItems.Add(item)
                        Next
                        DoUnmatchSelected()
                    End If

                    Try
                        ' The purge runs in the modal progress form, which receives the target
                        ' environment, the filtered list, the operation, the dry-run state and the
                        ' target type. An error is shown in a message box, and the wizard still
                        ' goes on to source selection.
                        Dim frmb As New FormProgressBar

                        frmb.TargetEnvironment = Me.migrationPack.TargetEnvironment
                        frmb.DryRunUsers = dryRunUsers
                        frmb.ActionToPerform = FormProgressBar.RequiredOperation.PurgeDryRunUser
                        frmb.SetDryRunState = Me.migrationPack.IsDryRunMode
                        frmb.IsOffice365 = Me.migrationPack.IsOffice365BasedTarget

                        If frmb.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            frmb.Close()
                        End If
                        frmb.Dispose()

                    Catch ex As Exception
                        MessageBox.Show(ex.Message, "Purge dry run users", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try

                End If

                DoShowHideCustomMatchLabel()

                '   -   Handles setup of the wiazrd page for the user.
                DoWizardSourceSelections(cancel)

                ' Only a cancel from DoWizardSourceSelections holds the wizard on this page; purge
                ' results and purge errors never do.
                If cancel Then
                    Exit Sub
                End If

            Case Me.pageTargetMatching.Name

                ' This flag is set on leaving the matching page and is not reset anywhere in this
                ' handler. Matching runs only while the store-assignment tab is visible.
                DontAllowOffice365DryRunPurge = True

                If pageStoreAssignments.Tab.Visible Then DoWizardSourceTargetMatching()

            Case pageStoreAssignments.Name

                ' For Office 365, every selection in Create state needs a non-empty
                ' O365LicenseToAssign entry in its target recipient's AdditionalProperties. A
                ' missing key and an empty value both stop navigation at the first offending
                ' selection. Selections in other states are not checked.
                If Me.migrationPack.IsOffice365BasedTarget Then
                    'Stop the naveigation if not all users have a license assignment.....
                    For Each selection As MigrationSelection In Me.migrationPack.MigrationSelections
                        If selection.MailboxMergeState = EnumAndConstant.MailboxState.Create Then
                            If selection.TargetRecipient.AdditionalProperties.ContainsKey("O365LicenseToAssign") Then
                                'Ok this exists....
                                If Not selection.TargetRecipient.AdditionalProperties("O365LicenseToAssign") = String.Empty Then
                                    'Good to go
                                Else
                                    'Dude you don't have a license on all users in this batch please don't move next...
                                    MsgBox("All users in this batch must have a valid Office 365 license assigned in order to move next. Please make sure all users have been assigned a license and try again.", MsgBoxStyle.Information, "Missing license assignment")
                                    Exit Sub
                                End If

                            Else
                                'Dude you don't have a license on all users in this batch please don't move next...
                                MsgBox("All users in this batch must have a valid Office 365 license assigned in order to move next. Please make sure all users have been assigned a license and try again.", MsgBoxStyle.Information, "Missing license assignment")
                                Exit Sub
                            End If

                        End If
                    Next
                End If


                ' A non-empty MessageClassesToIgnore array shows the exclusions-in-use label,
                ' while Nothing or an empty array hides it. The data-options page repeats the same
                ' check.
                Dim exclusionList As String() = CType(HelperClass.ObtainAppSetting("MessageClassesToIgnore", HelperClass.AppSettingType.StringArray, "Control", False, ""), String())

                If exclusionList IsNot Nothing AndAlso exclusionList.Length > 0 Then
                    Me.lblMessageClassExclusionsAreInUse.Show()
                Else
                    Me.lblMessageClassExclusionsAreInUse.Hide()
                End If

                ' The language panel follows the text of the target version combo rather than the
                ' enum. It is shown at height 180 for names ending in 2010, 2013, 2016 or 2019,
                ' and collapsed to height 0 otherwise.
                If Regex.IsMatch(Me.cbotargetExchangeVersion.Text, "201[0369]$") Then
                    Me.pnlEx2013Language.Visible = True
                    Me.pnlEx2013Language.Height = 180

                    ' The language list is built once, on the first visit that finds it empty, and
                    ' neutral or unnamed cultures are skipped. The SortedDictionary keys on
                    ' display name ignoring case, so items come out alphabetically and a repeated
                    ' display name keeps the last culture seen. Each item stores the culture name
                    ' as its value and shows, for example, "English (United States) [en-US]".
                    If cboExch2013Languages.Items.Count = 0 Then
                        Dim cult As CultureInfo() = System.Globalization.CultureInfo.GetCultures(CultureTypes.AllCultures)
                        Dim cultureNames As New SortedDictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

                        For Each ci In cult
                            If Not ci.IsNeutralCulture Then
                                If Not String.IsNullOrEmpty(ci.Name) Then
                                    cultureNames(ci.DisplayName) = ci.Name
                                End If
                            End If
                        Next

                        For Each line In cultureNames
                            cboExch2013Languages.Items.Add(line.Value, line.Key & " [" & line.Value & "]")
                        Next
                    End If

                Else
                    Me.pnlEx2013Language.Visible = False
                    Me.pnlEx2013Language.Height = 0
                End If


                ' Store assignment setup runs last, after the license and language preparation,
                ' and it can still cancel navigation.
                DoWizardSetMailboxStore(cancel)

                If cancel Then Exit Sub

            Case Me.pageMailDataOptions.Name

                ' The Office 365 license check runs first. The cursor returns to default whether
                ' or not the check cancels, and data settings are saved only when it passes.
                DoOffice365LicenseCheck(cancel)
                Me.Cursor = System.Windows.Forms.Cursors.Default
                If cancel Then
                    Exit Sub
                End If

                SaveDataMigrationSettingsUIData()


                ' This pattern also accepts names ending in 2007. Both branches leave the UM and
                ' AS tabs hidden; the branch only decides which is visible, the linked-mailbox
                ' option or the associated-external-account option. The linked option appears only
                ' when the source is not Exchange 2003.
                If Regex.IsMatch(Me.migrationPack.MigrationType.TargetExchangeVersion.ToString, "2007$|201[0369]$") Then
                    Me.tabTargetProperties.Tabs("UM").Visible = False
                    Me.tabTargetProperties.Tabs("AS").Visible = False

                    If Me.migrationPack.MigrationType.SourceExchangeVersion <> DomainObjects.MigrationType.ExchangeVersion.Exchange2003 Then
                        Me.ChkCreateLinkEdMailboxesEx2007.Visible = True
                    End If

                    Me.ChkCreateAssociatedExternalAccount.Visible = False
                Else
                    Me.tabTargetProperties.Tabs("UM").Visible = False
                    Me.tabTargetProperties.Tabs("AS").Visible = False

                    Me.ChkCreateLinkEdMailboxesEx2007.Visible = False
                    Me.ChkCreateAssociatedExternalAccount.Visible = True
                End If

                Dim exclusionList As String() = CType(HelperClass.ObtainAppSetting("MessageClassesToIgnore", HelperClass.AppSettingType.StringArray, "Control", False, ""), String())
                If exclusionList IsNot Nothing AndAlso exclusionList.Length > 0 Then
                    Me.lblMessageClassExclusionsAreInUse.Show()
                Else
                    Me.lblMessageClassExclusionsAreInUse.Hide()
                End If

            ' Two pages share this branch. Checks run in order (UM, ActiveSync, MRM, storage, then
            ' language), and the first failure shows its message and keeps the page. The settings
            ' are saved only after every check passes.
            Case Me.pageADProperties.Name, Me.pageTargetProperties.Name

                'We make sure the user has selected a UM policy. 
                If Me.chkEnableUMUsers.Checked Then

                    If Me.txtUMMailBoxPolicy.Value = String.Empty Then
                        MsgBox("You must provide a Unified Message Mailbox Policy. Please browse for a valid policy.", MsgBoxStyle.Exclamation, "No UM Policy selected")
                        Exit Sub
                    End If

                    If Me.chkAssignUMMailboxExtension.Checked = False AndAlso Me.chkGenerateUMExtension.Checked = False Then
                        MsgBox("You must specify an extension assignment option to use the Unified Messaging features. Please select an assignment option.", MsgBoxStyle.Exclamation, "No UM assignment specified")
                        Exit Sub
                    End If
                    If Me.chkAssignUMMailboxExtension.Checked AndAlso Me.rdoUMPhoneValue.Text = String.Empty Then
                        MsgBox("You must select one of the options to specify which number value to use for the source or target option.", MsgBoxStyle.Exclamation, "No UM option selected")
                        Exit Sub
                    End If

                    ' A starting extension of zero counts as not provided.
                    If Me.chkGenerateUMExtension.Checked AndAlso Me.txtUMExtension.Value = 0 Then
                        MsgBox("You must provide a value for the starting extension to use when enabling UM for target mailboxes", MsgBoxStyle.Exclamation, "No starting UM extension specified")
                        Exit Sub
                    End If

                End If

                If Me.chkEnableActiveSyncSupport.Checked Then
                    If Me.chkAssignActiveSyncMailboxPolicy.Checked AndAlso Me.txtActiveSyncMailboxPolicy.Text = String.Empty Then
                        MsgBox("You must specify an ActiveSynch Mailbox Policy to assign to target mailboxes.", MsgBoxStyle.Exclamation, "No ActiveSynch Policy specified")
                        Exit Sub
                    End If
                End If

                If Me.chkEnableMRMMailboxPolicy.Checked AndAlso Me.txtMRMMailboxPolicy.Text = String.Empty Then
                    MsgBox("You must specify an existing Messaging Records Management Policy to assign to target mailboxes in order to use this feature. Please use the browse button to select a policy.", MsgBoxStyle.Exclamation, "No MRM policy specified")
                    Exit Sub
                End If

                If CheckStorageSettings() = False Then
                    Exit Sub
                End If

                'Validate language options...
                If Regex.IsMatch(Me.cbotargetExchangeVersion.Text, "201[0369]$") Then
                    ' With the batch language option on, a language must be selected. If the
                    ' mapping-file option is also on, its path must be non-empty and must exist on
                    ' disk.
                    If Me.chkApplyLanguageSettingToBatch.Checked = True Then
                        If Me.cboExch2013Languages.SelectedIndex = -1 Then
                            MsgBox("You must select the Language Code for the batch under the Account Options section of the Active Directory Properties tab.", MsgBoxStyle.Critical, "No Language Selected")
                            Exit Sub
                        Else
                            If Me.chkUseExch2013LanguageMappingFile.Checked = True Then
                                If Me.txtExch2013LanguageMappingFile.Text = "" Then
                                    MsgBox("You must enter the path to an existing mapping file to use this feature.", MsgBoxStyle.Critical, "File Not Selected")
                                    Exit Sub
                                ElseIf File.Exists(Me.txtExch2013LanguageMappingFile.Text) = False Then
                                    MsgBox("There is no file at the location specified for the mapping file.  Please select an existing file", MsgBoxStyle.Critical, "No File")
                                    Exit Sub
                                End If
                            End If
                        End If
                    End If
                End If


                'Save the Active Directory Creatioin options.....
                SaveActiveDirectorySettingsUIData()
                ' After both saves, the schedule controls are reset on every pass: the earliest
                ' start date becomes now and the start time is set to now.
                SaveExchangeSettingsUIData()
                Me.cboMigStartDate.MinDate = System.DateTime.Now
                Me.cboMigStarttime.Value = System.DateTime.Now

                ' Office 365: the existing service accounts are collected once, on the first pass.
                If migrationPack.IsOffice365BasedTarget AndAlso Not _Office365ServiceAccountsCollected Then

                    Try

                        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

                        ' The list is cleared before filling, so a retry after a failed pass does
                        ' not add duplicate accounts.
                        migrationPack.TargetOffice365Info.ServiceAccounts.Clear()

                        ' The search name is the Office365MailboxServiceAccountDisplayName format
                        ' filled with this workstation's GUID in braces. It is escaped for the
                        ' single-quoted PowerShell literal before being passed to -ANR.
                        Dim userToFind As String = String.Format(EnumAndConstant.Office365MailboxServiceAccountDisplayName, "{" & migrationPack.WorkstationGuid.ToString & "}")

                        Dim command As String = "get-MailUser -ANR '" & userToFind.EscapePSSingleQuotes & "'|select -property ID, DisplayName, UserPrincipalName, ExternalDirectoryObjectID"

                        Dim output = Ellerix365Proxy.ProxyClient.CallExchangePowershellScript(Ellerix365Proxy.ExchSessionID, command, True)

                        ' Only an OK status that carries a ComplexList adds accounts. Any other
                        ' reply adds none, yet the collection is still marked done below. Each
                        ' account gets a password from Office365CalculatedPassword, based on the
                        ' target org GUID.
                        If output.Code = HttpStatusCode.OK AndAlso TypeOf (output.Value) Is Ellerix.Proxies.ComplexList Then

                            For Each user As ComplexType In CType(output.Value, ComplexList)

                                Dim id As Ellerix.Proxies.CoreType = CType(user.Property("ID"), Ellerix.Proxies.CoreType)
                                Dim displayName As Ellerix.Proxies.CoreType = CType(user.Property("DisplayName"), Ellerix.Proxies.CoreType)
                                Dim upn As Ellerix.Proxies.CoreType = CType(user.Property("UserPrincipalName"), Ellerix.Proxies.CoreType)
                                Dim extID As Ellerix.Proxies.CoreType = CType(user.Property("ExternalDirectoryObjectID"), Ellerix.Proxies.CoreType)


                                migrationPack.TargetOffice365Info.ServiceAccounts.Add(New EllerixOffice365ServiceAccount(id.Value, displayName.Value, upn.Value, extID.Value, PowershellProxyInstance.Office365CalculatedPassword(New Guid(Me.migrationPack.TargetEnvironment.ExchangeOrgInfo.OrgGUID))))

                            Next

                        End If

                        _Office365ServiceAccountsCollected = True

                    Catch ex As Exception
                        ' On an exception the flag stays false, so the next visit queries again.
                        ' The Finally restores the cursor on every path, including the early exit.
                        _Office365ServiceAccountsCollected = False
                        MsgBox("Could not query Office 365 for service account objects. The error was: " & ex.ToString, MsgBoxStyle.Critical, "Error searching for existing service accounts")
                        Exit Sub
                    Finally
                        Me.Cursor = System.Windows.Forms.Cursors.Default
                    End Try

                End If


                ' These load calls fill the next page from stored settings after the current
                ' page's data has been saved above.
                LoadPerfSettings()

                LoadDryRunSettings()

                LoadEnterpriseWideSettings()

                DoLoadNotifySettings()

                ' Each script picker that has a file configured is reopened with its engine, file,
                ' parameters and run flag. The pre-batch script always passes False for the wait
                ' argument.
                If Not String.IsNullOrEmpty(Me.txtprebatchscriptScriptFile.OptionValue) Then
                    frmOrigScript.ShowForm(Me, "Pre-Batch Script", Me.txtprebatchscriptEngine.OptionValue, Me.txtprebatchscriptScriptFile.OptionValue, Me.txtprebatchScriptParameters.OptionValue, chkrunprebatchscript.Checked, False)
                End If

                If Not String.IsNullOrEmpty(Me.txtPreScriptFile.OptionValue) Then

                    frmOrigScript.ShowForm(Me, "Pre-Mailbox Script", Me.txtPreScriptEngine.OptionValue, Me.txtPreScriptFile.OptionValue, Me.txtPreScriptParameters.OptionValue, chkRunPreScript.Checked, chkWaitForPreScripting.Checked)

                End If

                If Not String.IsNullOrEmpty(Me.txtPostScriptFile.OptionValue) Then

                    frmOrigScript.ShowForm(Me, "Post-Mailbox Script", Me.txtPostScriptEngine.OptionValue, Me.txtPostScriptFile.OptionValue, Me.txtPostScriptParameters.OptionValue, chkRunPostScript.Checked, chkWaitforPostScript.Checked)

                End If

                ' The event-package buttons are enabled exactly when the persisted script storage
                ' file exists.
                If System.IO.File.Exists(ScriptPickerControl.PersistedStorageFileLocation) Then
                    Me.btnSaveEventPackage.Enabled = True
                    Me.btnClearEventPackage.Enabled = True
                Else
                    Me.btnSaveEventPackage.Enabled = False
                    Me.btnClearEventPackage.Enabled = False
                End If

            Case Me.pageMigrationOptions.Name

                ' Office 365 migrations need at least one service account per concurrent process.
                ' For example, a concurrency of 10 with 8 accounts is blocked here.
                If Me.migrationPack.IsOffice365BasedTarget AndAlso Me.TotalMigrationProcesses.Value > Me.migrationPack.TargetOffice365Info.ServiceAccounts.Count Then
                    MsgBox("You have specified a maximum concurrency of " & Me.TotalMigrationProcesses.Value.ToString & ", however, you only have " & Me.migrationPack.TargetOffice365Info.ServiceAccounts.Count.ToString & " Office 365 service account(s) configured. On the Performance Tab, either lower the concurrency or use the apply button to correct this.", MsgBoxStyle.Exclamation, "Service account discrepancy")
                    Exit Sub
                End If

                ' The loop stops at the first selection in Merge state, because only whether one
                ' exists matters.
                Dim mergeUsersExist As Boolean = False
                For Each sel As MigrationSelection In Me.migrationPack.MigrationSelections
                    If sel.MailboxMergeState = EnumAndConstant.MailboxState.Merge Then
                        mergeUsersExist = True
                        Exit For
                    End If
                Next

                If Me.ChkCreateLinkEdMailboxesEx2007.Checked Then

                    If mergeUsersExist Then
                        ' The merge-with-linked warning is shown once and then suppressed by
                        ' clearing WarnAboutLinkedMailboxes, so later passes do not repeat it.
                        If Me.WarnAboutLinkedMailboxes = True Then
                            MsgBox("You have target mailboxes that are set to 'Merge' and have enabled the Linked Mailboxes option. Note: Mailboxes that are set to 'merge' will not be linked by this application in the target as the mailbox has already been created outside this application. If this is expected you can ignore this dialog..", MsgBoxStyle.Exclamation, "Warning: Merge Mailboxes with Linked Mailbox Option Enabled")
                            Me.WarnAboutLinkedMailboxes = False
                        End If
                    End If
                End If

                ' The options are verified before any of the saves below run, so a failed check
                ' leaves the page without saving.
                If Not VerifyMigrationOptions() Then
                    Exit Sub
                End If

                SaveMigrationOptionsUIData()

                SavePerfSettings()

                SaveDryRunSettings()
                DoSaveNotifySettings()

                Me.DoExchange2010CASArrayConfig()

                ' Consolidated logging needs a non-empty UNC path, starting with two backslashes,
                ' with write access. A local path such as C:\Logs is refused even when it is
                ' writable.
                If Me.chkConsolidateLogs.Checked Then

                    If Me.txtConsolidatedLogsPath.Text = String.Empty Then
                        MsgBox("The option to consolidate logs is enabled, however, the location is not set. Please specify and location or clear the option.", MsgBoxStyle.Information, "Missing location")
                        Exit Sub
                    End If

                    If txtConsolidatedLogsPath.Text.StartsWith("\\") = False Then
                        MsgBox("The Consolidated Logs Path selected is a local file system path and is not valid. Valid paths point to shares on the network i.e. \\host\Share\. Please select a valid path and try again.", MsgBoxStyle.Exclamation, "Local Path selected")
                        Exit Sub
                    End If

                    If HelperClass.VerifyWriteAccessToDir(Me.txtConsolidatedLogsPath.Text) = False Then
                        MsgBox("The Consolidated Logs Path you selected is not valid or you do not have write access to it. Please select a valid directory", MsgBoxStyle.Critical, "Invalid directory")
                        Exit Sub
                    End If

                End If

                ' Enterprise-wide settings are saved only after the log path checks pass. A save
                ' error shows the exception and keeps the page.
                Try
                    SaveEnterpriseWideSettings()

                Catch ex As Exception
                    MsgBox("Error saving Enterprise Wide settings. Please check the error and try again. The error was: " & ex.ToString, MsgBoxStyle.Critical, "Error saving settings")
                    Exit Sub
                End Try


                'Make sure our jumpmailbox is task ready before we move on.
                If migrationPack.IsOffice365BasedTarget Then

                    ' The jump mailbox counts as ready once one of its proxy addresses starts with
                    ' "SMTP:", in uppercase, since StartsWith is case-sensitive here. If none is
                    ' found, the user is refreshed from the cache once and checked again. If there
                    ' is still none, the page is kept.
                    Try

                        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
                        'Re-get...... more accurate
                        If migrationPack.TargetOffice365Info.JumpMailbox.JumpMailbox.ProxyAddresses.FirstOrDefault(Function(proxyAddress) proxyAddress.StartsWith("SMTP:")) = Nothing Then

                            migrationPack.TargetOffice365Info.JumpMailbox.JumpMailbox = _Office365Helper.RefreshMSOLUserInCache(migrationPack.TargetOffice365Info.JumpMailbox.JumpMailbox.ID)

                            If migrationPack.TargetOffice365Info.JumpMailbox.JumpMailbox.ProxyAddresses.FirstOrDefault(Function(proxyAddress) proxyAddress.StartsWith("SMTP:")) = Nothing Then

                                MsgBox("The Ellerix 'jump' mailbox has recently been created and is not ready yet to proceed with the migration. Please wait for the object to fully replicate within Exchange on-line and try again.", MsgBoxStyle.Exclamation, "New Ellerix 'jump' mailbox is not ready yet")
                                Exit Sub

                            End If

                        End If

                    Catch ex As Exception
                        MsgBox("Error testing if the Ellerix 'jump' mailbox is ready for migration. Please wait and try again. The error was: " & ex.ToString, MsgBoxStyle.Critical, "Error")
                        Exit Sub
                    Finally
                        Me.Cursor = System.Windows.Forms.Cursors.Default
                    End Try

                    ' Granting the security group full access on the jump mailbox is attempted on
                    ' every pass. A failure is only logged to UnhandledExceptions.txt and does not
                    ' stop navigation.
                    Try
                        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor


                        'Add the security group permissions to the first account..
                        Ellerix365Proxy.AddFullAccessMailboxPermission(migrationPack.TargetOffice365Info.Office365UserName, migrationPack.TargetOffice365Info.Office365Password, migrationPack.TargetOffice365Info.JumpMailbox.JumpMailbox.ID, migrationPack.TargetOffice365Info.Office365SecurityGroup.Group.Guid.ToString)

                    Catch ex As Exception
                        Try
                            FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & " - " & ex.Message & ControlChars.NewLine & ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine, True)
                        Catch
                        End Try
                    Finally
                        Me.Cursor = System.Windows.Forms.Cursors.Default
                    End Try

                End If

                Try
                    Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

                    ' Autodiscover data for the jump mailbox is fetched only while it is still
                    ' Nothing, so later passes skip all the queries below.
                    If Me.migrationPack.IsOffice365BasedTarget AndAlso migrationPack.TargetOffice365Info.JumpMailbox.AutoDiscoverInfo Is Nothing Then

                        Dim command As String = "get-OrganizationConfig | select -expandproperty guid"
                        Dim output = Ellerix365Proxy.ProxyClient.CallExchangePowershellScript(Ellerix365Proxy.ExchSessionID, command, True)

                        Dim orgGuid As Guid
                        ' The org GUID may arrive as a String or as a Guid. Any other reply leaves
                        ' it at Guid.Empty, which throws below and lands in the outer Catch,
                        ' keeping the page.
                        If output.Code = HttpStatusCode.OK AndAlso TypeOf (output.Value) Is Ellerix.Proxies.CoreType Then

                            If output.Value.ToCoreType.BaseType Is GetType(String) Then
                                orgGuid = New Guid(output.Value.ToCoreType.ToString)
                            ElseIf output.Value.ToCoreType.BaseType Is GetType(Guid) Then
                                orgGuid = CType(output.Value.ToCoreType.Value, Guid)
                            End If

                        End If
                        If orgGuid = Guid.Empty Then Throw New InvalidOperationException("The organization GUID could not be read from Office 365.")
                        'Guids are 16 bytes long, we're only using 8.....

                        Dim defaultAccount As String = PowershellProxyInstance.Office365CalculatedPassword(orgGuid)

                        ' An opt-in value in the current user's Control key switches to an
                        ' alternate form of the computed password. The loop walks from the last
                        ' character to the first and replaces each listed symbol using its code
                        ' modulo 62. Indexes 0-25 become A-Z, 26-35 become 0-9 and 36-61 become
                        ' a-z; all other characters are kept as they are.
                        Using controlKey As RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Ellerix\Mailbox Migration Manager 6.7\Control")
                            If controlKey IsNot Nothing AndAlso CBool(controlKey.GetValue("UseAlternateO365CalculatedPassword", False)) = True Then
                                Dim defaultAccountStringBuilder As New StringBuilder(defaultAccount)
                                For i As Integer = defaultAccount.Length - 1 To 0 Step -1


                                    'Don't know why from 48-122 works for windows o365 login, but not for migrationwiz one.

                                    Select Case defaultAccountStringBuilder.Chars(i)
                                        ' Worked values: "<" is 60, giving index 60 and "y". "["
                                        ' is 91, 91 mod 62 = 29, giving "3". "{" is 123, giving 61
                                        ' and "z". ">" is 62, giving 0 and "A". "%" is 37, giving
                                        ' "b".
                                        Case "<"c, ">"c, "/"c, "\"c, "%"c, "["c, "]"c, "{"c, "}"c 'Add more if you discover more that don't work....
                                            Dim CharIndex As Integer = Asc(defaultAccountStringBuilder.Chars(i)) Mod 62
                                            If CharIndex < 26 Then
                                                defaultAccountStringBuilder.Chars(i) = Chr(65 + CharIndex)
                                            ElseIf CharIndex >= 36 Then
                                                defaultAccountStringBuilder.Chars(i) = Chr(97 + CharIndex - 36)
                                            Else
                                                defaultAccountStringBuilder.Chars(i) = Chr(48 + CharIndex - 26)
                                            End If

                                    End Select

                                Next

                                defaultAccount = defaultAccountStringBuilder.ToString

                            End If
                        End Using

                        ' The token is requested with the jump mailbox UPN and the computed
                        ' password, and the autodiscover helper is built from that token.
                        Dim azureADToken = Mapi.NET.AutoDiscoverUtils.GetModernAuthToken(migrationPack.TargetOffice365Info.JumpMailbox.JumpMailbox.UserPrincipalName, defaultAccount, Nothing)
                        Dim apInstance As New ExchangeAutoDiscover.Ellerix.Exchange.AutoDiscoverHelper(azureADToken.AuthToken)

                        ' The address to resolve is the primary SMTP entry with its five-character
                        ' "SMTP:" prefix removed. If that leaves an empty string, the UPN is used
                        ' instead.
                        Dim upn As String = migrationPack.TargetOffice365Info.JumpMailbox.JumpMailbox.ProxyAddresses.FirstOrDefault(Function(proxyAddress) proxyAddress.StartsWith("SMTP:"))
                        If upn.StartsWith("SMTP:") Then upn = upn.Substring(5)
                        If String.IsNullOrEmpty(upn) Then upn = migrationPack.TargetOffice365Info.JumpMailbox.JumpMailbox.UserPrincipalName

                        ' The retry count is held as an Object and tested through VB conversion.
                        ' Any non-zero count allows another attempt after a one-second pause and
                        ' is then decremented, while zero or Nothing converts to False and the
                        ' error is rethrown. A setting of 3 therefore allows up to four calls in
                        ' total.
                        Dim tryCount As Object = HelperClass.ObtainAppSetting("AutoDiscoverRetryCountBeforeFail", HelperClass.AppSettingType.Number, "Control", False, "")
                        Do
                            Try
                                apInstance.ResolveUser(upn, True)

                                Exit Do
                            Catch ex As Exception
                                ' Only this message text, in any letter case, is retried. Any
                                ' other exception leaves the loop at once and reaches the outer
                                ' Catch, which keeps the wizard on this page.
                                If ex.Message.IndexOf("the underlying connection was closed", StringComparison.OrdinalIgnoreCase) >= 0 Then
                                    If tryCount Then
                                        Thread.Sleep(1000)
                                        tryCount -= 1
                                    Else
                                        Throw
                                    End If
                                Else
                                    Throw
                                End If
                            End Try
                        Loop

                        ' CAS information is looked up by UPN, not by the SMTP address used above.
                        ' It is stored so that the If at the top of this block skips the work next
                        ' time.
                        migrationPack.TargetOffice365Info.JumpMailbox.AutoDiscoverInfo = apInstance.GetOffice365CasInfo(migrationPack.TargetOffice365Info.JumpMailbox.JumpMailbox.UserPrincipalName)

                    End If
                Catch ex As Exception
                    ' Any failure in this block, including the GUID check and exhausted retries,
                    ' shows this message and keeps the page. The cursor is reset in Finally.
                    MsgBox("Could not get Auto Discover information from Office 365 for the Ellerix Service Account Mailbox " & migrationPack.TargetOffice365Info.JumpMailbox.JumpMailbox.UserPrincipalName & ". Please try again....  The error was: " & ex.ToString, MsgBoxStyle.Critical, "Error during Auto Discover Query to Office 365")
                    Exit Sub
                Finally
                    Me.Cursor = System.Windows.Forms.Cursors.Default
                End Try

            Case Me.pageProfileManager.Name

                ' This page now hosts the Change Direction Options UI.  Enable the file location controls for profile files, etc.
                If Me.chkUseProfileManager.Checked = True Then

                    ' An empty control-file path stops navigation, with a message that depends on
                    ' whether the migration is same-forest.
                    If Me.txtProfileControlFileLocation.Text = String.Empty Then
                        If Me.chkIntraOrgMigration.Checked Then
                            MsgBox("Same-Forest migrations require the use of the Profile Update Manager.  Please select a network location at which this application can create and append to the Profile Update File (*.puf).  End users will need to run the ProfileManager.exe application from this location to reconfigure profiles for the new mailbox.", MsgBoxStyle.Information, "Profile Updates")
                            Exit Sub
                        Else
                            MsgBox(EnumAndConstant.ControlFileLocation, MsgBoxStyle.Information, "Profile Control File")
                            Exit Sub
                        End If
                    Else
                        Dim profileFolder As String = Path.GetDirectoryName(Me.txtProfileControlFileLocation.Text)

                        ' Only a writable folder proceeds. CheckDeployedProfileManagerVersion is
                        ' called, a logs folder is created if missing, and an empty control file
                        ' is created if it does not yet exist.
                        If HelperClass.VerifyWriteAccessToDir(profileFolder) Then
                            CheckDeployedProfileManagerVersion(profileFolder)
                            Try

                                If Directory.Exists(profileFolder & "\Logs") = False Then
                                    IO.Directory.CreateDirectory(profileFolder & "\logs")
                                End If

                            Catch ex As Exception
                                MsgBox("The profile manager location " & profileFolder & " does not contain a logs directory and one could not be created for you. The error was: " & ex.Message.ToString, MsgBoxStyle.Exclamation, "Logs directory not present")
                                Exit Sub
                            End Try

                            If Not File.Exists(Me.txtProfileControlFileLocation.Text) Then
                                File.WriteAllText(Me.txtProfileControlFileLocation.Text, "")

                            End If

                            'We never need to load this screen during a same-forest migration.... the profile manager configration should be called programaticlly before the user goes any further. If it failes we will error the process....
                            If Not File.Exists(profileFolder & "\prof.config") Then
                                ' With no prof.config present, same-forest runs write one directly
                                ' with a fresh update GUID, while cross-forest runs open the
                                ' configuration UI. When the file already exists, the UI opens
                                ' with False as its last argument. A False result from the UI
                                ' keeps the page.
                                If Me.chkIntraOrgMigration.Checked Then
                                    ' The XElement serves only as a text buffer, because its Value
                                    ' joins the added strings. The first regex strips the
                                    ' whitespace before each line that starts with a letter or
                                    ' "[", and the second turns line feeds into CR LF. The result
                                    ' has lines such as "[Profile Update Manager]", "puffile="
                                    ' plus the control file name, "showdialog=yes" and
                                    ' "IsSameForest=yes".
                                    Dim profileConfig As New XElement("profconfig")
                                    profileConfig.Add(vbLf & "                                                  [Profile Update Manager]" & vbLf & "                                                  puffile=")
                                    profileConfig.Add(IO.Path.GetFileName(Me.txtProfileControlFileLocation.Text))
                                    profileConfig.Add(vbLf & "                                                  showdialog=yes" & vbLf & "                                                  IsSameForest=yes" & vbLf & "                                                  SameForestUpdateGuid=")
                                    profileConfig.Add(System.Guid.NewGuid.ToString)
                                    profileConfig.Add(vbLf & vbLf & "                                                  [Reports and Logs]" & vbLf & "                                                  logpath=logs" & vbLf & vbLf & "                                                  [ROH Config]" & vbLf & vbLf & "                                              ")

                                    Dim config As String = profileConfig.Value
                                    config = Regex.Replace(config, "^\s*(?=[a-z[])", String.Empty, RegexOptions.Multiline Or RegexOptions.IgnoreCase Or RegexOptions.Compiled) 'Remove leading white space
                                    config = Regex.Replace(config, "(?!\r)\n", vbCrLf, RegexOptions.Multiline) 'Ensure consistent line termination

                                    Try
                                        File.WriteAllText(profileFolder & "\prof.config", config)
                                    Catch ex As Exception
                                        ' A write failure is reported but does not return, so
                                        ' navigation still proceeds.
                                        MsgBox("An error occurred when trying to save the profile update configuration to: " & profileFolder & ControlChars.Cr & "Error: " & ex.Message, MsgBoxStyle.Critical, "Save Config Error")
                                    End Try
                                Else

                                    If ShowProfileConfigUI(profileFolder, True, True) = False Then
                                        Exit Sub
                                    End If

                                End If
                            Else
                                If ShowProfileConfigUI(profileFolder, True, False) = False Then
                                    Exit Sub
                                End If

                            End If
                        Else
                            MsgBox("The profile manager location provided " & Me.txtProfileControlFileLocation.Text & " cannot be written to. Please check your permissions or choose another location.", MsgBoxStyle.Critical, "Can't write to directory")
                            Exit Sub
                        End If
                    End If


                End If

                ' For targets ending in 2010, 2013, 2016 or 2019, the CAS array name is persisted.
                ' It is stored as empty when the default is chosen and as the typed name
                ' otherwise. A blank custom name keeps the page.
                If Regex.IsMatch(Me.migrationPack.MigrationType.TargetExchangeVersion.ToString, "201[0369]$") Then

                    If Me.RdoCasDefault.Checked = True Then
                        HelperClass.PersistAppSetting("ClientAccessArrayName", String.Empty, False, "")
                    Else
                        If Me.txtCasArrayName.Text <> String.Empty Then
                            HelperClass.PersistAppSetting("ClientAccessArrayName", Me.txtCasArrayName.Text, False, "")

                        Else
                            MsgBox("The CAS array name cannot be empty. Please specify a CAS array name and try again.", MsgBoxStyle.Critical, "CAS array blank")
                            Exit Sub
                        End If
                    End If
                End If

                SaveProfileManagerOptionsUIData()


                ' After saving, the summary labels on the next page are filled. Booleans assigned
                ' to ExtraText appear in their text form, for example "True".
                Me.lblIsBackFill.Values.ExtraText = Me.chkUseBackgroundMigrator.Checked
                If chkIntraOrgMigration.Checked Then
                    Me.lblMigrationType.Values.ExtraText = "Mixed-Mode"
                Else
                    Me.lblMigrationType.Values.ExtraText = "Cross-Forest"
                End If

                If Me.chkDryRun.Checked Then
                    Me.lbloperatingmode.Values.ExtraText = "Dry Run Mode"
                Else
                    Me.lbloperatingmode.Values.ExtraText = "Production Mode"
                End If

                Me.LblProfileManagerEnabled.Values.ExtraText = Me.chkUseProfileManager.Checked
                ' The namespace label shows the SMTP namespace only when coexistence is on, and
                ' "N/A" otherwise.
                Me.lblCoexistanceEnabled.Values.ExtraText = Me.migrationPack.UISettings.UICOExistenceSettings.IsCoexistence
                If Me.migrationPack.UISettings.UICOExistenceSettings.IsCoexistence = True Then
                    Me.lblCoexistanceNameSapce.Values.ExtraText = Me.migrationPack.UISettings.UICOExistenceSettings.ContactCreationOptions.SmtpNamespaceOption.SmtpNamespace
                Else
                    Me.lblCoexistanceNameSapce.Values.ExtraText = "N/A"
                End If

                Me.lblTotalRecipientsinBatch.Values.ExtraText = Me.migrationPack.MigrationSelections.Count.ToString
                Me.lblNotifyEnabled.Values.ExtraText = Me.ChkSendNotications.Checked
                Me.lblCreateLinked.Values.ExtraText = Me.ChkCreateLinkEdMailboxesEx2007.Checked


            ' The last page starts the migration console and always returns, so the tab control is
            ' never advanced past it.
            Case Me.pageLast.Name


                DoWizardStartMigrationConsole(cancel)

                If cancel Then Exit Sub

                Exit Sub


        End Select


' Every branch that finishes without returning lands here, including the GoTo jumps from the
' platform page.
IgnoreTabSwap:

        If moveNext Then
            If hasNextPage Then

                ' The current page is pushed onto wizardStack before the switch. AllowTabChange is
                ' raised only around the programmatic SelectNextTab call and lowered straight
                ' after it. On the last page nothing is pushed and a beep sounds instead.
                If currentPage IsNot Me.pageLast Then

                    wizardStack.Push(currentPage)
                    Me.AllowTabChange = True
                    Me.UltraTab_Wizard.PerformAction(Infragistics.Win.UltraWinTabControl.UltraTabControlAction.SelectNextTab)
                    Me.AllowTabChange = False
                Else
                    Beep()
                End If
            End If
        End If

    End Sub


#End Region ' Events

End Class 'FormMigration
