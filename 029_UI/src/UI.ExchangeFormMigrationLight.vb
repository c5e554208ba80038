' Drives forward navigation of a migration wizard. Each Next click looks up the name of the tab
' page now shown, runs that page's checks and setup, and then either stays put or moves the tab
' control on one page. Checks cancel the move through the abortmove flag or an early Exit Sub, and
' both leave the wizard on the current page. Along the way the code sets up controls on later
' pages for the chosen source and target platforms, caches Office 365 service accounts and
' autodiscover data on migrationPack, and saves UI settings. Later arms read state that earlier
' arms load, so pages are meant to be passed in order. Only the NoMove block at the end advances
' the wizard, pushing the page onto wizardStack first.
Imports System.ServiceProcess
Imports System.Net
Imports System.Threading
Imports System.IO
Imports System.Text
Imports Microsoft.Win32.Registry
Imports System.Text.RegularExpressions
Imports ImSOnline.PrivateLabel
Imports ImSOnline.CoreExchange
Imports ImSOnline.Languages
Imports Infragistics.Shared
Imports System.Globalization
Imports Ellerix.Proxies
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Mapi.NET
Imports ComponentFactory.Krypton.Toolkit


Partial Public Class FormMigrationLight
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Runs once per Next click. Each Case arm handles the page being left. An Exit Sub anywhere
    ''' keeps the wizard on that page. Falling out of the Select reaches NoMove, where MoveNext
    ''' decides whether the tab changes.
    ''' </summary>
    Private Sub butNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNext.Click
        Dim iCurrentTab As Integer = CType(DirectCast(UltraTab_Wizard.SelectedTab.TabPage, Control).Tag, Integer)
        Dim MovetoNext As Boolean = True

        ' abortmove starts False on every click and is read after each DoWizard* call and the
        ' license check, so only a routine that sets it can cancel the move.
        Dim abortmove As Boolean
        ' Pages are matched by their control Name against the known page controls, so renaming a
        ' page in the designer changes which arm runs for it.
        Dim currentpage As Infragistics.Win.UltraWinTabControl.UltraTabPageControl = UltraTab_Wizard.SelectedTab.TabPage
        ' Both navigation buttons are enabled again at the start of every click, before any page
        ' check runs.
        btnNext.Enabled = True
        butBack.Enabled = True
        Select Case DirectCast(currentpage, Control).Name
            Case pageWelcome.Name
                DoWizardWelcomeScreen(abortmove)
                If abortmove Then Exit Sub

                'Check and dump a warning about 2008 and SuperFetch
                Try
                    ' The SysMain check is skipped only when the OS reports version 6.2. On any
                    ' other version a stopped service prompts the user, who may ask for it to be
                    ' started. A failure to start is shown. Any other failure, such as querying
                    ' Status on a host without that service, is swallowed by the outer Catch, so
                    ' the move still goes ahead.
                    If Environment.OSVersion.Version.Major <> 6 OrElse Environment.OSVersion.Version.Minor <> 2 Then ' then it is not 2012
                        Using scSuperFetch As New ServiceController("SysMain")
                            If scSuperFetch.Status = ServiceProcess.ServiceControllerStatus.Stopped Then
                                Dim result As MsgBoxResult = MsgBox("The Windows Superfetch service is stopped on this host. It's recommended that you enable this service as it can improve system performance during the migration." &
                                                                    " Would you like us to attempt to start it now?", MsgBoxStyle.YesNo, "Superfetch not running..")
                                If result = MsgBoxResult.Yes Then
                                    Try
                                        ' Start only sends the start request; nothing here waits
                                        ' for the service to reach Running before the wizard moves
                                        ' on.
                                        scSuperFetch.Start()
                                    Catch ex As Exception
                                        MsgBox("We were unable to start the service on this host. If could be disabled. Please see the error below and try to" &
                                               " start the service yourself. Error: " & ex.Message.ToString, MsgBoxStyle.Critical, "Cant start service")
                                    End Try

                                End If

                            End If
                        End Using
                    End If

                Catch ex As Exception

                End Try

                ' Dry-run warnings stay suppressed from here until the source environment page is
                ' passed, where the flag is set back to False.
                SupressAllDryRunWarnings = True

            ' MoveNext is a member, not a local. This is the only arm in this method that assigns
            ' it, so the value set here is also the one NoMove checks when later pages are left. A
            ' False from LoadMigrationTypeSettingsObject jumps straight to NoMove, and that False
            ' skips navigation.
            Case pagePlatformSelections.Name
                ' 1: Validate Migration Type has been selected, if so save to migration settings...
                If LoadMigrationTypeSettingsObject() Then
                    MoveNext = True
                Else
                    MoveNext = False
                    GoTo NoMove ' leave without adjusting the navigation buttons!
                End If


                ' Runs only after the settings object has loaded, so the IsOffice365Based* flags
                ' read below reflect the selection just made.
                DoWizardMigrationType(abortmove)
                If abortmove Then Exit Sub
                DoDryRunUI()
                ' configure UI elements based on Migration Type..

                tabsTargetCreds.TabPages.Clear()

                ' tabsTargetCreds was emptied just above and each branch adds its own pages, so
                ' revisiting this page never stacks duplicate credential tabs. An Office 365
                ' target gets one tab; every other target gets the LDAP and MAPI tabs.
                If (migrationPack.IsOffice365BasedTarget OrElse migrationPack.IsOffice365BasedSource) Then

                    ' An Office 365 source or target blocks the move on a 32-bit OS unless the
                    ' Office365StillInBeta setting reads True.
                    If HelperClass.ObtainAppSetting("Office365StillInBeta", HelperClass.AppSettingType.[Boolean], "Control", False, "") = False AndAlso Not HelperClass.Is64BitOperatingSystem() Then
                        MsgBox("In order to migrate to Office 365 you must run the Ellerix Migration Suite for Exchange on a 64bit version of Windows.", MsgBoxStyle.Exclamation, "64bit OS required")
                        MoveNext = False
                        GoTo NoMove
                    End If
                    ' An Office 365 source shows the source service account count and Add button
                    ' and asks for Global Administrator credentials. An on-premises source asks
                    ' for LDAP and MAPI credentials instead.
                    If migrationPack.IsOffice365BasedSource Then
                        lblO365TotalServiceAccounts_Source.Visible = True
                        cmdAddSourceO365SAs.Visible = True

                        lblTabDescription_SourceServer.Text = "Mailbox migrations require Global Administrator Access.  Please enter credentials below."

                        lblPerformance.Text = EnumAndConstant.Office365ConcurrentMessage
                    Else
                        lblO365TotalServiceAccounts_Source.Visible = False
                        cmdAddSourceO365SAs.Visible = False
                        lblTabDescription_SourceServer.Text = "Mailbox migrations require access via LDAP and MAPI.  Please enter credentials for both below."
                    End If

                    ' Target-side text and service account controls follow the same split as the
                    ' source side above.
                    If migrationPack.IsOffice365BasedTarget Then
                        cmdAddTargetO365SAs.Visible = True
                        lblO365TotalServiceAccounts.Visible = True
                        lblPerformance.Text = EnumAndConstant.Office365ConcurrentMessage
                        UltraLabel22.Text = "Mailbox migrations require Global Administrator Access.  Please enter credentials below."
                    Else
                        cmdAddTargetO365SAs.Visible = False
                        lblO365TotalServiceAccounts.Visible = False
                        UltraLabel22.Text = "Specify the target domain controller and credentials to use"

                    End If

                    If migrationPack.IsOffice365BasedSource Then  ' We want to change the button text on the AD Browse for source
                        butBrowseForSourceObjects.Text = "Browse"
                    Else
                        butBrowseForSourceObjects.Text = "Browse AD"
                    End If
                    ' For an Office 365 target, the on-premises limit groups, store assignment
                    ' buttons and related options are disabled or hidden, and license selection
                    ' and the usage location list take their place. Both on-premises layouts below
                    ' restore each of these, so they must stay mirror images of this branch.
                    If migrationPack.IsOffice365BasedTarget Then
                        grpMessageSizeLimit.Enabled = False
                        grpReceivingMessageSizeLimit.Enabled = False
                        grpReceipientLimits.Enabled = False
                        grpStorageLimit.Enabled = False
                        DownGradeX400.Enabled = False
                        optsOA.Enabled = False  'option of allowing outlook anywhere configuration disabled
                        tabsTargetCreds.TabPages.Add(pageCredsTargetOffice365)
                        ButAutoAssignExchangeDatabase.Visible = False
                        butReportMailStore.Visible = False
                        butReprovisionMailbox.Visible = False
                        butSetTargetStoreforSelected.Visible = False
                        butReportMatched.Visible = False
                        ' Tabs(2) is the third tab of the target properties control. It is hidden
                        ' only for an Office 365 target and shown again in both on-premises
                        ' layouts.
                        tabTargetProperties.Tabs(2).Visible = False
                        UltraLabel35.Visible = False
                        chkPreserveExistingPrimaryAddresses.Visible = False
                        chkDonotAllowOutOfOfficeMessage.Visible = False

                        lblO365TotalServiceAccounts.Visible = True
                        cmdAddTargetO365SAs.Visible = True
                        lblPerformance.Text = EnumAndConstant.Office365ConcurrentMessage
                        ButSelectO365License.Visible = True
                        ' The Office365License column of the store assignment list is shown only
                        ' here. Both on-premises layouts hide it again.
                        lstvMailStoreAssigments.SubItemColumns("Office365License").VisibleInDetailsView = Infragistics.Win.DefaultableBoolean.True
                        UltraLabel18.Text = "Office 365 license assignments"
                        UltraLabel14.Text = "Specify the Office 365 Exchange license to be assigned to users"
                        lblAssignedRecipientsCount.Visible = False
                        lblO365Usage.Visible = True
                        cboUserLocation.Visible = True
                        lblOffice365UsageText.Visible = True
                        DoOffice365CountryCodes()

                    Else
                        lblAssignedRecipientsCount.Visible = True
                        UltraLabel18.Text = "Storage Group and mail store assignments"
                        UltraLabel14.Text = "Specify storage group and mailbox store assignments for each migrating recipient"
                        lstvMailStoreAssigments.SubItemColumns("Office365License").VisibleInDetailsView = Infragistics.Win.DefaultableBoolean.False
                        ButSelectO365License.Visible = False
                        tabsTargetCreds.TabPages.Add(pageCredsTargetLDAP)
                        tabsTargetCreds.TabPages.Add(pageCredsTargetMapi)



                        grpMessageSizeLimit.Enabled = True
                        grpReceivingMessageSizeLimit.Enabled = True
                        grpReceipientLimits.Enabled = True
                        grpStorageLimit.Enabled = True
                        DownGradeX400.Enabled = True
                        optsOA.Enabled = True  'option of allowing outlook anywhere configuration enabled
                        ButAutoAssignExchangeDatabase.Visible = True
                        butReportMailStore.Visible = True
                        butReprovisionMailbox.Visible = True
                        butSetTargetStoreforSelected.Visible = True
                        butReportMatched.Visible = True
                        tabTargetProperties.Tabs(2).Visible = True
                        UltraLabel35.Visible = True
                        chkPreserveExistingPrimaryAddresses.Visible = True
                        chkDonotAllowOutOfOfficeMessage.Visible = True
                        lblO365Status.Visible = False
                        ' The target is on-premises in this branch, so the concurrency text
                        ' depends only on whether the source is Office 365.
                        lblPerformance.Text = If(migrationPack.IsOffice365BasedSource, EnumAndConstant.Office365ConcurrentMessage, EnumAndConstant.ConcurrentMessage)
                        lblO365TotalServiceAccounts.Visible = False
                        ' With an on-premises target, the service account controls follow the
                        ' source side alone, and the target Add button stays hidden.
                        lblO365TotalServiceAccounts_Source.Visible = migrationPack.IsOffice365BasedSource
                        cmdAddSourceO365SAs.Visible = migrationPack.IsOffice365BasedSource
                        cmdAddTargetO365SAs.Visible = False
                        lblO365Usage.Visible = False
                        cboUserLocation.Visible = False
                        lblOffice365UsageText.Visible = False
                    End If

                Else

                    ' Neither side is Office 365. This is the same on-premises layout as the
                    ' branch above, with every Office 365 service account control hidden and the
                    ' plain concurrency message.
                    lblAssignedRecipientsCount.Visible = True
                    UltraLabel18.Text = "Storage Group and mail store assignments"
                    UltraLabel14.Text = "Specify storage group and mailbox store assignments for each migrating recipient"
                    lstvMailStoreAssigments.SubItemColumns("Office365License").VisibleInDetailsView = Infragistics.Win.DefaultableBoolean.False
                    ButSelectO365License.Visible = False
                    tabsTargetCreds.TabPages.Add(pageCredsTargetLDAP)
                    tabsTargetCreds.TabPages.Add(pageCredsTargetMapi)


                    grpMessageSizeLimit.Enabled = True
                    grpReceivingMessageSizeLimit.Enabled = True
                    grpReceipientLimits.Enabled = True
                    grpStorageLimit.Enabled = True
                    DownGradeX400.Enabled = True
                    optsOA.Enabled = True  'option of allowing outlook anywhere configuration enabled
                    ButAutoAssignExchangeDatabase.Visible = True
                    butReportMailStore.Visible = True
                    butReprovisionMailbox.Visible = True
                    butSetTargetStoreforSelected.Visible = True
                    butReportMatched.Visible = True
                    tabTargetProperties.Tabs(2).Visible = True
                    UltraLabel35.Visible = True
                    chkPreserveExistingPrimaryAddresses.Visible = True
                    chkDonotAllowOutOfOfficeMessage.Visible = True
                    lblO365Status.Visible = False
                    lblPerformance.Text = EnumAndConstant.ConcurrentMessage
                    lblO365TotalServiceAccounts.Visible = False
                    lblO365TotalServiceAccounts_Source.Visible = False
                    cmdAddSourceO365SAs.Visible = False
                    cmdAddTargetO365SAs.Visible = False
                    lblO365Usage.Visible = False
                    cboUserLocation.Visible = False
                    lblOffice365UsageText.Visible = False

                End If


                ' The test runs on the enum name, not its value. Names ending in 2010, 2013, 2016
                ' or 2019 match, so Exchange2016 shows the CAS exclusion button while Office365
                ' hides it.
                If System.Text.RegularExpressions.Regex.IsMatch(migrationPack.MigrationType.SourceExchangeVersion.ToString(), "201[0369]$") Then
                    btnManageSourceCASExclusions.Show()
                Else
                    btnManageSourceCASExclusions.Hide()
                End If
                If System.Text.RegularExpressions.Regex.IsMatch(migrationPack.MigrationType.TargetExchangeVersion.ToString(), "201[0369]$") Then
                    btnManageTargetCASExclusions.Show()
                Else
                    btnManageTargetCASExclusions.Hide()
                End If

                ' Office 365 on either side stops the move after a warning when Outlook lacks MAPI
                ' over HTTP support and the AllowOutlookAnywhere override is not set. Exchange
                ' 2016 or 2019 shows a warning only, and the move continues. The source is checked
                ' first, so a blocked source means the target is not checked on this click.
                With migrationPack.MigrationType
                    If .SourceExchangeVersion = MigrationType.ExchangeVersion.Office365 Then
                        If Not AutoDiscoverUtils.OutlookSupportsMapiHttp() AndAlso Not HelperClass.ObtainAppSetting("AllowOutlookAnywhere", HelperClass.AppSettingType.[Boolean], "Control", False, "") Then
                            KryptonMessageBox.Show(Me, "Office 365 exclusively uses mapiHTTP for mailbox connections. This requires a compatible version of Outlook to be installed. " & vbCrLf & "Current Outlook version is: " & AutoDiscoverUtils.OutlookExe.Item2.ToString & vbCrLf & "MapiHttpDisabled in registry = " & AutoDiscoverUtils.MapiHttpDisabled.ToString & vbCrLf & "Minimum required is: Outlook 2010 (32bit) - version 14.0.7140.0", "Outlook version requirement not met.",
                                                                MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            Exit Sub
                        End If

                    ElseIf .SourceExchangeVersion = MigrationType.ExchangeVersion.Exchange2016 Then
                        If Not AutoDiscoverUtils.OutlookSupportsMapiHttp() AndAlso Not HelperClass.ObtainAppSetting("AllowOutlookAnywhere", HelperClass.AppSettingType.[Boolean], "Control", False, "") Then
                            KryptonMessageBox.Show(Me, "Exchange 2016 prefers the use of mapiHTTP for mailbox connections. MapiHTTP requires a compatible version of Outlook to be installed. Migrations can still continue, but the older RPC-over-HTTP (Outlook Anywhere) protocol may be deprecated in a future update to Exchange 2016." & vbCrLf &
                                                   "Current Outlook version is: " & AutoDiscoverUtils.OutlookExe.Item2.ToString & vbCrLf &
                                                   "MapiHttpDisabled in registry = " & AutoDiscoverUtils.MapiHttpDisabled.ToString & vbCrLf &
                                                   "Minimum required for mapiHTTP is: Outlook 2010 (32bit) - version 14.0.7140.0",
                                                   "Outlook version requirement.",
                                                                MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End If
                    ElseIf .SourceExchangeVersion = MigrationType.ExchangeVersion.Exchange2019 Then
                        If Not AutoDiscoverUtils.OutlookSupportsMapiHttp() AndAlso Not HelperClass.ObtainAppSetting("AllowOutlookAnywhere", HelperClass.AppSettingType.[Boolean], "Control", False, "") Then
                            KryptonMessageBox.Show(Me, "Exchange 2019 prefers the use of mapiHTTP for mailbox connections. MapiHTTP requires a compatible version of Outlook to be installed. Migrations can still continue, but the older RPC-over-HTTP (Outlook Anywhere) protocol may be deprecated in a future update to Exchange 2019." & vbCrLf &
                                                   "Current Outlook version is: " & AutoDiscoverUtils.OutlookExe.Item2.ToString & vbCrLf &
                                                   "MapiHttpDisabled in registry = " & AutoDiscoverUtils.MapiHttpDisabled.ToString & vbCrLf &
                                                   "Minimum required for mapiHTTP is: Outlook 2010 (32bit) - version 14.0.7140.0",
                                                   "Outlook version requirement.",
                                                                MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End If
                    End If

                    ' Target checks follow the same rules as the source checks. A blocked Office
                    ' 365 target exits before lblMode is updated.
                    If .TargetExchangeVersion = MigrationType.ExchangeVersion.Office365 Then
                        If Not AutoDiscoverUtils.OutlookSupportsMapiHttp() AndAlso Not HelperClass.ObtainAppSetting("AllowOutlookAnywhere", HelperClass.AppSettingType.[Boolean], "Control", False, "") Then
                            KryptonMessageBox.Show(Me, "Office 365 exclusively uses mapiHTTP for mailbox connections. This requires a compatible version of Outlook to be installed. " & vbCrLf & "Current Outlook version is: " & AutoDiscoverUtils.OutlookExe.Item2.ToString & vbCrLf & "MapiHttpDisabled in registry = " & AutoDiscoverUtils.MapiHttpDisabled.ToString & vbCrLf & "Minimum required is: Outlook 2010 (32bit) - version 14.0.7140.0", "Outlook version requirement not met.",
                                                                MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            Exit Sub
                        End If

                    ElseIf .TargetExchangeVersion = MigrationType.ExchangeVersion.Exchange2016 Then
                        If Not AutoDiscoverUtils.OutlookSupportsMapiHttp() AndAlso Not HelperClass.ObtainAppSetting("AllowOutlookAnywhere", HelperClass.AppSettingType.[Boolean], "Control", False, "") Then
                            KryptonMessageBox.Show(Me, "Exchange 2016 prefers the use of mapiHTTP for mailbox connections. MapiHTTP requires a compatible version of Outlook to be installed. Migrations can still continue, but the older RPC-over-HTTP (Outlook Anywhere) protocol may be deprecated in a future update to Exchange 2016." & vbCrLf &
                                                   "Current Outlook version is: " & AutoDiscoverUtils.OutlookExe.Item2.ToString & vbCrLf &
                                                   "MapiHttpDisabled in registry = " & AutoDiscoverUtils.MapiHttpDisabled.ToString & vbCrLf &
                                                   "Minimum required for mapiHTTP is: Outlook 2010 (32bit) - version 14.0.7140.0",
                                                   "Outlook version requirement.",
                                                                MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End If
                    ElseIf .TargetExchangeVersion = MigrationType.ExchangeVersion.Exchange2019 Then
                        If Not AutoDiscoverUtils.OutlookSupportsMapiHttp() AndAlso Not HelperClass.ObtainAppSetting("AllowOutlookAnywhere", HelperClass.AppSettingType.[Boolean], "Control", False, "") Then
                            KryptonMessageBox.Show(Me, "Exchange 2019 prefers the use of mapiHTTP for mailbox connections. MapiHTTP requires a compatible version of Outlook to be installed. Migrations can still continue, but the older RPC-over-HTTP (Outlook Anywhere) protocol may be deprecated in a future update to Exchange 2019." & vbCrLf &
                                                   "Current Outlook version is: " & AutoDiscoverUtils.OutlookExe.Item2.ToString & vbCrLf &
                                                   "MapiHttpDisabled in registry = " & AutoDiscoverUtils.MapiHttpDisabled.ToString & vbCrLf &
                                                   "Minimum required for mapiHTTP is: Outlook 2010 (32bit) - version 14.0.7140.0",
                                                   "Outlook version requirement.",
                                                                MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End If
                    End If

                End With
                '' Set the mode of migration
                lblMode.Text = "Migration type: [" & [Enum].GetName(GetType(MigrationType.ExchangeVersion), migrationPack.MigrationType.SourceExchangeVersion) & " to " & [Enum].GetName(GetType(MigrationType.ExchangeVersion), migrationPack.MigrationType.TargetExchangeVersion) & "]"

                ' lblMode, built just above from the two enum names (e.g. Migration type:
                ' [Exchange2016 to Office365]), is shown only after both Outlook checks pass.
                lblMode.Visible = True
            Case pageSourceEnvironment.Name
                ' Dry-run warnings become active again once the source environment page is being
                ' left.
                SupressAllDryRunWarnings = False

                ' 2: Test & Validate source credentials
                Try
                    ' Exceptions from the source credential check are not shown to the user here.
                    ' They are appended to UnhandledExceptions.txt in the application folder, the
                    ' validation label is hidden, the cursor is reset, and the wizard stays on
                    ' this page.
                    DoWizardSourceCredentials(abortmove)
                    If abortmove Then
                        lblSourceValidate.Visible = False
                        System.Windows.Forms.Cursor.Current = Cursors.Default()
                        Exit Sub
                    End If

                Catch ex As Exception
                    Try
                        ' Each log entry holds a sortable timestamp, the message and the stack
                        ' trace. A failure to write the log is ignored so the rest of the failure
                        ' handling still runs.
                        FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & " - " & ex.Message & vbCrLf & ex.StackTrace & vbCr & vbLf & vbCrLf, True)
                    Catch
                    End Try
                    lblSourceValidate.Visible = False
                    System.Windows.Forms.Cursor.Current = Cursors.Default()

                    Exit Sub

                End Try

                ' Reached only when the source check passed. The target AD property controls and
                ' the first two explorer groups become usable, and the second target properties
                ' tab is shown.
                credsTargetAD.Enabled = True
                chkMigADDisplayProps.Enabled = True
                txtLoginScript.Enabled = True
                txtProfilePath.Enabled = True

                UltraExplorerBar4.Groups(0).Enabled = True
                UltraExplorerBar4.Groups(1).Enabled = True

                tabTargetProperties.Tabs(1).Visible = True


            Case pageTargetEnvironment.Name

                Try
                    ' Same handling as the source step. A cancel or an exception hides the target
                    ' check labels, resets the cursor and keeps the wizard here; exceptions are
                    ' also logged to UnhandledExceptions.txt.
                    DoWizardTargetCredentials(abortmove)

                    If abortmove Then
                        lbltargetChecks.Visible = False
                        lblpowershell2010.Visible = False

                        System.Windows.Forms.Cursor.Current = Cursors.Default()
                        Exit Sub
                    End If

                Catch ex As Exception
                    Try
                        FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & " - " & ex.Message & vbCrLf & ex.StackTrace & vbCr & vbLf & vbCrLf, True)
                    Catch
                    End Try
                    lbltargetChecks.Visible = False
                    lblpowershell2010.Visible = False

                    System.Windows.Forms.Cursor.Current = Cursors.Default()
                    Exit Sub


                End Try
                ' Same name test as on the platform page. The auto-assign database button appears
                ' only for a target version ending in 2010, 2013, 2016 or 2019, which keeps it
                ' hidden for an Office 365 target.
                If System.Text.RegularExpressions.Regex.IsMatch(migrationPack.MigrationType.TargetExchangeVersion.ToString(), "201[0369]$") Then
                    ButAutoAssignExchangeDatabase.Visible = True
                Else
                    ButAutoAssignExchangeDatabase.Visible = False
                End If
                migrationPack.CurrentMigrationScenario = EnumAndConstant.MigrationScenario.Staged 'make staged the default in light UI as we can call up an ExMerge as needed and leave live user in-tact.

            Case pageSourceSelections.Name
                ' Runs before DoWizardSourceSelections, so its label update stands even when
                ' selection validation cancels the move.
                DoShowHideCustomMatchLabel()
                DoWizardSourceSelections(abortmove)

                If abortmove Then Exit Sub

                ' Set only after the source selections pass; nothing in this method clears it
                ' again.
                DontAllowOffice365DryRunPurge = True

                ' The exclusions label shows when the MessageClassesToIgnore setting has at least
                ' one entry; Nothing or an empty array hides it. The same check runs again when
                ' the mail data options page is left.
                Dim messageClassesToIgnore() As String = CType(HelperClass.ObtainAppSetting("MessageClassesToIgnore", HelperClass.AppSettingType.StringArray, "Control", False, ""), String())
                If messageClassesToIgnore IsNot Nothing AndAlso messageClassesToIgnore.Length > 0 Then
                    lblMessageClassExclusionsAreInUse.Show()
                Else
                    lblMessageClassExclusionsAreInUse.Hide()
                End If
                ' Reads the target version combo box text rather than migrationPack. A match shows
                ' the language panel at a fixed height of 180; otherwise the panel is hidden and
                ' collapsed to height 0.
                If System.Text.RegularExpressions.Regex.IsMatch(cbotargetExchangeVersion.Text, "201[0369]$") Then   '  exchange 2013 scenario...

                    pnlEx2013Language.Visible = True
                    pnlEx2013Language.Height = 180
                    ' The language list is built only once. Later visits find Items already filled
                    ' and skip the build.
                    If cboExch2013Languages.Items.Count = 0 Then

                        Dim cultureInfoSet As CultureInfo() = CultureInfo.GetCultures(CultureTypes.AllCultures)
                        ' Sorted by display name ignoring case.
                        Dim lookUp As New SortedDictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                        For Each info In cultureInfoSet
                            ' Neutral cultures and the invariant culture, whose name is empty, are
                            ' skipped, which leaves specific cultures such as en-US.
                            If info.IsNeutralCulture OrElse String.IsNullOrEmpty(info.Name) Then
                                Continue For
                            End If

                            ' Keying by display name gives a case-insensitive sort by that name.
                            ' If two cultures share a display name, only the last one's culture
                            ' name is kept.
                            lookUp(info.DisplayName) = info.Name
                        Next

                        For Each dic As KeyValuePair(Of String, String) In lookUp
                            ' Each item's value is the culture name, and its text shows both
                            ' parts, e.g. English (United States) [en-US] on an English system.
                            cboExch2013Languages.Items.Add(dic.Value, $"{dic.Key} [{dic.Value}]")
                        Next
                    End If
                Else

                    pnlEx2013Language.Visible = False
                    pnlEx2013Language.Height = 0

                End If


            Case pageTargetMatching.Name
                ' Every selection is checked and all problems are gathered first, so one dialog
                ' lists each unmatched source user and each match whose merge state is not
                ' Mailboxenabled.
                Dim FailedSelections As New ArrayList

                For Each ms As MigrationSelection In migrationPack.MigrationSelections
                    If ms.Matched Then
                        ' A matched selection is accepted only when its merge state is
                        ' Mailboxenabled.
                        If ms.MailboxMergeState <> EnumAndConstant.MailboxState.Mailboxenabled Then
                            FailedSelections.Add(
                                String.Concat("The target matching user ", ms.TargetRecipient.TargetDisplayName,
                                              " matched to source user ",
                                              ms.SourceRecipient.DisplayName,
                                              " is not mailbox enabled. You must match the source mailbox to an existing mailbox enabled target in order to move next. Please correct this error and try again."))
                        End If
                    Else
                        FailedSelections.Add(
                            String.Concat("The source user ", ms.SourceRecipient.DisplayName,
                                          " is not matched to a target mailbox enabled user. Please correct this error and try again."))

                    End If
                Next

                ' Any failure keeps the wizard on this page. With none, the arm falls through to
                ' NoMove.
                If FailedSelections.Count > 0 Then
                    Using Formvalid As New FrmFailedValidation
                        Formvalid.FailedSelections = FailedSelections
                        Formvalid.AltLableText = "The following users failed selection validation"
                        Formvalid.ShowDialog(Me)
                    End Using

                    Exit Sub ' keep the ui where it is...
                End If



            Case pageMailDataOptions.Name

                ' The license check runs first, and the cursor is reset to default whether or not
                ' the check cancels the move.
                DoOffice365LicenseCheck(abortmove)

                Cursor = Cursors.Default()

                If abortmove = True Then
                    Exit Sub
                End If

                ' This page's settings are saved before the service account queries below, so they
                ' persist even if a query fails and the wizard stays here.
                SaveDataMigrationSettingsUIData()

                Dim messageClassesToIgnore() As String = CType(HelperClass.ObtainAppSetting("MessageClassesToIgnore", HelperClass.AppSettingType.StringArray, "Control", False, ""), String())
                If messageClassesToIgnore IsNot Nothing AndAlso messageClassesToIgnore.Length > 0 Then
                    lblMessageClassExclusionsAreInUse.Show()
                Else
                    lblMessageClassExclusionsAreInUse.Hide()
                End If
                'set default for migrations to current date
                cboMigStartDate.MinDate = DateTime.Now
                ' Together with the MinDate line above, the earliest start date and the default
                ' start time are both set to the moment this page is left.
                cboMigStarttime.Value = DateTime.Now

                ' Service accounts are fetched from Office 365 at most once per side. The flag
                ' stays True after a query completes, so later visits reuse the list. An exception
                ' sets it back to False, so the next Next click tries again.
                If migrationPack.IsOffice365BasedTarget AndAlso Not _TargetOffice365ServiceAccountsCollected Then
                    Try
                        Me.Cursor = Cursors.WaitCursor
                        ' The list is cleared first so that a retry does not append duplicates.
                        migrationPack.TargetOffice365Info.ServiceAccounts.Clear()
                        ' The search key is the service account display-name pattern filled with
                        ' this workstation's GUID in braces. The ANR search matches mail users
                        ' against that key.
                        Dim searchkey As String = String.Format(EnumAndConstant.Office365MailboxServiceAccountDisplayName, "{" & migrationPack.WorkstationGuid.ToString & "}")

                        ' The key sits inside single quotes in the PowerShell command, hence
                        ' EscapePSSingleQuotes; only the four properties read below are selected.
                        Dim strQueryOffice365 As String =
                            "get-MailUser -ANR '" & searchkey.EscapePSSingleQuotes() & "'|select -property ID, DisplayName, UserPrincipalName, ExternalDirectoryObjectID"
                        Dim upnResult As Ellerix.Proxies.Powershell.Return = Ellerix365Proxy.ProxyClient.CallExchangePowershellScript(_Office365Helper_Target.ExchSessionGuid, strQueryOffice365, True)
                        ' Accounts are added only from an OK result carrying a ComplexList. Any
                        ' other result leaves the list empty but still marks the side as
                        ' collected.
                        If upnResult.Code = Net.HttpStatusCode.OK AndAlso TypeOf (upnResult.Value) Is ComplexList Then
                            For Each mailuser As ComplexType In CType(upnResult.Value, ComplexList)
                                Dim MailBoxID As CoreType = mailuser.Property("ID")
                                Dim sampleDN As CoreType = mailuser.Property("DisplayName")
                                Dim UserPrincipalName As CoreType = mailuser.Property("UserPrincipalName")
                                Dim GuidID As CoreType = mailuser.Property("ExternalDirectoryObjectID")
                                ' Each account's password is derived from the target organization
                                ' GUID, not read from Office 365.
                                migrationPack.TargetOffice365Info.ServiceAccounts.Add(New EllerixOffice365ServiceAccount(CStr(MailBoxID.Value), CStr(sampleDN.Value), CStr(UserPrincipalName.Value), CStr(GuidID.Value), Ellerix.MSOL.PowershellProxyInstance.Office365CalculatedPassword(New Guid(migrationPack.TargetEnvironment.ExchangeOrgInfo.OrgGUID))))
                            Next
                        End If

                        _TargetOffice365ServiceAccountsCollected = True
                    Catch ex As Exception
                        _TargetOffice365ServiceAccountsCollected = False
                        ' A failure shows the full exception text and keeps the wizard on this
                        ' page.
                        MsgBox("Could not query Target Office 365 for service account objects. The error was: " & ex.ToString, MsgBoxStyle.Critical, "Error searching for existing service accounts")
                        Exit Sub
                    Finally
                        Cursor = Cursors.Default()
                    End Try
                End If
                ' The same collection for the source side, using the source helper's proxy and
                ' session and the source organization GUID.
                If migrationPack.IsOffice365BasedSource AndAlso Not _SourceOffice365ServiceAccountsCollected Then
                    Try
                        Me.Cursor = Cursors.WaitCursor
                        migrationPack.SourceOffice365Info.ServiceAccounts.Clear()
                        Dim searchkey As String = String.Format(EnumAndConstant.Office365MailboxServiceAccountDisplayName, "{" & migrationPack.WorkstationGuid.ToString & "}")

                        Dim strQueryOffice365 As String =
                            "get-MailUser -ANR '" & searchkey.EscapePSSingleQuotes() & "'|select -property ID, DisplayName, UserPrincipalName, ExternalDirectoryObjectID"
                        Dim upnResult As Ellerix.Proxies.Powershell.Return =
                            _Office365Helper_Source.ExchangeProxy.CallExchangePowershellScript(_Office365Helper_Source.ExchSessionGuid, strQueryOffice365, True)
                        If upnResult.Code = Net.HttpStatusCode.OK AndAlso TypeOf (upnResult.Value) Is ComplexList Then
                            For Each mailuser As ComplexType In CType(upnResult.Value, ComplexList)
                                Dim MailBoxID As CoreType = mailuser.Property("ID")
                                Dim sampleDN As CoreType = mailuser.Property("DisplayName")
                                Dim UserPrincipalName As CoreType = mailuser.Property("UserPrincipalName")
                                Dim GuidID As CoreType = mailuser.Property("ExternalDirectoryObjectID")
                                migrationPack.SourceOffice365Info.ServiceAccounts.Add(
                                    New EllerixOffice365ServiceAccount(CStr(MailBoxID.Value), CStr(sampleDN.Value), CStr(UserPrincipalName.Value), CStr(GuidID.Value),
                                                                        Ellerix.MSOL.PowershellProxyInstance.Office365CalculatedPassword(
                                                                            New Guid(migrationPack.SourceEnvironment.ExchangeOrgInfo.OrgGUID))))
                            Next
                        End If

                        _SourceOffice365ServiceAccountsCollected = True
                    Catch ex As Exception
                        _SourceOffice365ServiceAccountsCollected = False
                        MsgBox("Could not query Source Office 365 for service account objects. The error was: " & ex.ToString, MsgBoxStyle.Critical, "Error searching for existing service accounts")
                        Exit Sub
                    Finally
                        Cursor = Cursors.Default()
                    End Try
                End If

                ' Performance and notification settings are loaded only after both service account
                ' lists are in place.
                LoadPerfSettings()

                DoLoadNotifySettings()
                If migrationPack.IsOffice365BasedSource Then
                    lblO365TotalServiceAccounts_Source.Visible = True
                    cmdAddSourceO365SAs.Visible = True

                Else

                    lblO365TotalServiceAccounts_Source.Visible = False
                    cmdAddSourceO365SAs.Visible = False
                End If
                If migrationPack.IsOffice365BasedTarget Then
                    cmdAddTargetO365SAs.Visible = True
                    lblO365TotalServiceAccounts.Visible = True

                Else

                    cmdAddTargetO365SAs.Visible = False
                    lblO365TotalServiceAccounts.Visible = False


                End If

                ' The event package can be saved or cleared only when the script picker's
                ' persisted storage file already exists.
                If File.Exists(ScriptPickerControl.PersistedStorageFileLocation) Then
                    btnSaveEventPackage.Enabled = True
                    btnClearEventPackage.Enabled = True
                Else
                    btnSaveEventPackage.Enabled = False
                    btnClearEventPackage.Enabled = False
                End If

            Case pageMigrationOptions.Name

                ' Concurrency may not exceed the number of service accounts on any Office 365
                ' side. For example, a TotalMigrationProcesses of 5 with 3 target accounts stops
                ' here with a message, while 3 with 3 passes. When both sides are Office 365, the
                ' target count is checked before the source count.
                If migrationPack.IsOffice365BasedTarget AndAlso Not migrationPack.IsOffice365BasedSource Then
                    If TotalMigrationProcesses.Value > migrationPack.TargetOffice365Info.ServiceAccounts.Count Then
                        MsgBox("You have specified a maximum concurrency of " & TotalMigrationProcesses.Value.ToString & ", however, you only have " & migrationPack.TargetOffice365Info.ServiceAccounts.Count.ToString & " Target Office 365 service account(s) configured." &
                               " On the Performance Tab, either lower the concurrency or use the Add Button to correct this.", MsgBoxStyle.Exclamation, "Service account discrepancy")

                        Exit Sub
                    End If
                ElseIf migrationPack.IsOffice365BasedTarget AndAlso migrationPack.IsOffice365BasedSource Then

                    If TotalMigrationProcesses.Value > migrationPack.TargetOffice365Info.ServiceAccounts.Count Then
                        MsgBox("You have specified a maximum concurrency of " & TotalMigrationProcesses.Value.ToString & ", however, you only have " & migrationPack.TargetOffice365Info.ServiceAccounts.Count.ToString & " Target Office 365 service account(s) configured." &
                               " On the Performance Tab, either lower the concurrency or use the Add Button to correct this.", MsgBoxStyle.Exclamation, "Service account discrepancy")

                        Exit Sub
                    End If
                    If TotalMigrationProcesses.Value > migrationPack.SourceOffice365Info.ServiceAccounts.Count Then
                        MsgBox("You have specified a maximum concurrency of " & TotalMigrationProcesses.Value.ToString & ", however, you only have " & migrationPack.SourceOffice365Info.ServiceAccounts.Count.ToString & " Source Office 365 service account(s) configured." &
                               " On the Performance Tab, either lower the concurrency or use the Add Button to correct this.", MsgBoxStyle.Exclamation, "Service account discrepancy")

                        Exit Sub
                    End If
                ElseIf migrationPack.IsOffice365BasedSource AndAlso Not migrationPack.IsOffice365BasedTarget Then

                    If TotalMigrationProcesses.Value > migrationPack.SourceOffice365Info.ServiceAccounts.Count Then
                        MsgBox("You have specified a maximum concurrency of " & TotalMigrationProcesses.Value.ToString & ", however, you only have " & migrationPack.SourceOffice365Info.ServiceAccounts.Count.ToString & " Source Office 365 service account(s) configured." &
                               " On the Performance Tab, either lower the concurrency or use the Add Button to correct this.", MsgBoxStyle.Exclamation, "Service account discrepancy")

                        Exit Sub
                    End If
                End If

                For Each secheck As MigrationSelection In migrationPack.MigrationSelections
                    If secheck.MailboxMergeState = EnumAndConstant.MailboxState.Mailboxenabled Then
                        Exit For
                    End If
                Next


                ' Options are checked before anything on this page is saved. A failed check leaves
                ' the saved settings as they were.
                If Not VerifyMigrationOptions() Then Exit Sub

                ' These saves happen before the Office 365 checks below, so they stand even if a
                ' jump mailbox or autodiscover check then keeps the wizard here.
                SaveMigrationOptionsUIData()
                SavePerfSettings()
                DoSaveNotifySettings()


                ' A jump mailbox counts as ready once it has a proxy address starting with
                ' uppercase SMTP:. StartsWith compares case here, so lowercase smtp: entries do
                ' not count. If the cached user has no such address, it is refreshed once through
                ' the helper. If the address is still missing, the move stops so replication can
                ' finish.
                If migrationPack.IsOffice365BasedTarget Then
                    Try
                        Me.Cursor = Cursors.WaitCursor

                        If migrationPack.TargetOffice365Info.JumpMailbox.JumpMailbox.ProxyAddresses.FirstOrDefault(Function(a) a.StartsWith("SMTP:")) Is Nothing Then
                            migrationPack.TargetOffice365Info.JumpMailbox.JumpMailbox = _Office365Helper_Target.RefreshMSOLUserInCache(migrationPack.TargetOffice365Info.JumpMailbox.JumpMailbox.ID)
                            If migrationPack.TargetOffice365Info.JumpMailbox.JumpMailbox.ProxyAddresses.FirstOrDefault(Function(a) a.StartsWith("SMTP:")) Is Nothing Then
                                MsgBox("The Ellerix Target 'jump' mailbox has recently been created and is not ready yet to proceed with the migration. Please wait for the object to fully replicate within Exchange on-line and try again.", MsgBoxStyle.Exclamation, "New Ellerix 'jump' mailbox is not ready yet")

                                Exit Sub
                            End If

                        End If
                    Catch ex As Exception
                        MsgBox("Error testing if the Ellerix Target 'jump' mailbox is ready for migration. Please wait and try again. The error was: " & ex.ToString, MsgBoxStyle.Critical, "Error")
                        Exit Sub
                    Finally
                        Me.Cursor = Cursors.Default
                    End Try

                    ' The full-access grant with the security group's GUID is attempted on each
                    ' pass through this page. A failure is only logged and does not stop the move.
                    Try
                        Me.Cursor = Cursors.WaitCursor
                        Ellerix365Proxy.AddFullAccessMailboxPermission(migrationPack.TargetOffice365Info.Office365UserName, migrationPack.TargetOffice365Info.Office365Password, migrationPack.TargetOffice365Info.JumpMailbox.JumpMailbox.ID, migrationPack.TargetOffice365Info.Office365SecurityGroup.Group.Guid.ToString)
                    Catch ex As Exception
                        Try
                            FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & " - " & ex.Message & vbCrLf & ex.StackTrace & vbCr & vbLf & vbCrLf, True)
                        Catch
                        End Try
                    Finally
                        Me.Cursor = Cursors.Default()
                    End Try

                End If
                ' Same readiness check and permission grant for the source jump mailbox, using the
                ' source helper and the source credentials.
                If migrationPack.IsOffice365BasedSource Then
                    Try
                        Me.Cursor = Cursors.WaitCursor

                        If migrationPack.SourceOffice365Info.JumpMailbox.JumpMailbox.ProxyAddresses.FirstOrDefault(Function(a) a.StartsWith("SMTP:")) Is Nothing Then
                            migrationPack.SourceOffice365Info.JumpMailbox.JumpMailbox = _Office365Helper_Source.RefreshMSOLUserInCache(migrationPack.SourceOffice365Info.JumpMailbox.JumpMailbox.ID)
                            If migrationPack.SourceOffice365Info.JumpMailbox.JumpMailbox.ProxyAddresses.FirstOrDefault(Function(a) a.StartsWith("SMTP:")) Is Nothing Then
                                MsgBox("The Ellerix Source 'jump' mailbox has recently been created and is not ready yet to proceed with the migration. Please wait for the object to fully replicate within Exchange on-line and try again.", MsgBoxStyle.Exclamation, "New Ellerix 'jump' mailbox is not ready yet")
                                Exit Sub
                            End If
                        End If
                    Catch ex As Exception
                        MsgBox("Error testing if the Ellerix Source 'jump' mailbox is ready for migration. Please wait and try again. The error was: " & ex.ToString, MsgBoxStyle.Critical, "Error")
                        Exit Sub
                    Finally
                        Me.Cursor = Cursors.Default
                    End Try
                    Try
                        Me.Cursor = Cursors.WaitCursor
                        Ellerix365Proxy.AddFullAccessMailboxPermission(migrationPack.SourceOffice365Info.Office365UserName, migrationPack.SourceOffice365Info.Office365Password, migrationPack.SourceOffice365Info.JumpMailbox.JumpMailbox.ID, migrationPack.SourceOffice365Info.Office365SecurityGroup.Group.Guid.ToString)
                    Catch ex As Exception
                        Try
                            FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & " - " & ex.Message & vbCrLf & ex.StackTrace & vbCr & vbLf & vbCrLf, True)
                        Catch
                        End Try
                    Finally
                        Me.Cursor = Cursors.Default()
                    End Try

                End If

                ' Autodiscover runs only while no AutoDiscoverInfo is cached for the jump mailbox,
                ' so a successful lookup is reused on later visits. Any exception, including one
                ' rethrown from the retry loop, shows a message and keeps the wizard here.
                Try
                    If migrationPack.IsOffice365BasedTarget Then
                        Me.Cursor = Cursors.WaitCursor


                        If migrationPack.TargetOffice365Info.JumpMailbox.AutoDiscoverInfo Is Nothing Then
                            'now autodiscover....
                            Dim o365DefaultPassword As String = "<O365_PASSWORD_PREFIX>"

                            ' The password is the fixed prefix plus eight characters made from the
                            ' first eight bytes of the organization GUID's byte array. A byte
                            ' under 0x21 gets 0x21 added, and a byte above 0x7F is halved, so
                            ' every byte lands in 0x21..0x7F. For example, 0x05 becomes 0x26 (&)
                            ' and 0xC8 becomes 0x64 (d). Then 0x7F is replaced by ?, and single
                            ' quote, double quote and backtick become &, # and T.
                            o365DefaultPassword &= Encoding.Default.GetString(New Guid(migrationPack.TargetEnvironment.ExchangeOrgInfo.OrgGUID).ToByteArray().Select(
                            Function(b)
                                Return CByte(If(b < &H21, b + &H21, If(b > &H7F, b \ 2, b)))
                            End Function).ToArray(), 0, 8).Replace(vbNullChar, "!").Replace(ChrW(&H7F), "?").Replace("'"c, "&"c).Replace("""", "#"c).Replace("`"c, "T"c)

                            ' A true UseAlternateO365CalculatedPassword value under the current
                            ' user's Control key switches to the alternate form. A missing key or
                            ' value keeps the default password.
                            Using registryKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Ellerix\Mailbox Migration Manager 6.7\Control")
                                If registryKey IsNot Nothing Then
                                    Dim AlternateOffice365Password As Boolean = registryKey.GetValue("UseAlternateO365CalculatedPassword", False)
                                    If AlternateOffice365Password Then
                                        Dim pwd As New StringBuilder(o365DefaultPassword)
                                        For i = o365DefaultPassword.Length - 1 To 0 Step -1 'just to be safe we want to go backwards so we dont get caught up in a loop.
                                            ' Each of < > % \ / [ ] { } anywhere in the password,
                                            ' prefix included, becomes a letter or digit from its
                                            ' code mod 62: under 26 gives A..Z, 36 and up gives
                                            ' a..z, and the rest give 0..9. For example, < (60)
                                            ' becomes y, [ (91 mod 62 = 29) becomes 3, and } (125
                                            ' mod 62 = 1) becomes B.
                                            Select Case pwd.Chars(i)
                                                Case "<"c, ">"c, "%"c, "\"c, "/"c, "["c, "]"c, "{"c, "}"c
                                                    Select Case Asc(pwd.Chars(i)) Mod 62
                                                        Case Is < 26
                                                            pwd.Chars(i) = Chr(65 + Asc(pwd.Chars(i)) Mod 62)
                                                        Case Is >= 36
                                                            pwd.Chars(i) = Chr(97 + Asc(pwd.Chars(i)) Mod 62 - 36)
                                                        Case Else
                                                            pwd.Chars(i) = Chr(48 + Asc(pwd.Chars(i)) Mod 62 - 26)
                                                    End Select
                                            End Select
                                        Next
                                        o365DefaultPassword = pwd.ToString
                                    End If

                                End If
                            End Using

                            ' The helper signs in as the jump mailbox's UPN with the derived
                            ' password, in Office 365 mode.
                            Dim ad As New ExchangeAutoDiscover.Ellerix.Exchange.AutoDiscoverHelper(New NetworkCredential(migrationPack.TargetOffice365Info.JumpMailbox.JumpMailbox.UserPrincipalName, o365DefaultPassword), ExchangeAutoDiscover.Ellerix.Exchange.AutoDiscoverHelper.Mode.Office365)

                            ' The readiness check above has already ensured an SMTP: address
                            ' exists. Its five-character prefix is stripped, and an address that
                            ' is only SMTP: with nothing after it falls back to the UPN.
                            Dim Office365MailBoxName = migrationPack.TargetOffice365Info.JumpMailbox.JumpMailbox.ProxyAddresses.FirstOrDefault(Function(x) x.StartsWith("SMTP:"))

                            If Office365MailBoxName.StartsWith("SMTP:") Then
                                Office365MailBoxName = Office365MailBoxName.Substring(5)
                            End If
                            If String.IsNullOrEmpty(Office365MailBoxName) Then
                                Office365MailBoxName = migrationPack.TargetOffice365Info.JumpMailbox.JumpMailbox.UserPrincipalName
                            End If
                            Dim RetryCount = HelperClass.ObtainAppSetting("AutoDiscoverRetryCountBeforeFail", HelperClass.AppSettingType.[Integer], "Control", False, "")
                            ' Only a failure whose message contains "the underlying connection was
                            ' closed" is retried. The match ignores case, and every other
                            ' error is rethrown at once. Each retry waits one second. With a
                            ' setting of 3 there are up to 4 attempts and about 3 seconds of
                            ' waiting; with 0 the first such failure is rethrown.
                            While True
                                Try
                                    ad.ResolveUser(Office365MailBoxName, True)
                                    Exit While
                                Catch exep As Exception
                                    If exep.Message.IndexOf("the underlying connection was closed", StringComparison.OrdinalIgnoreCase) >= 0 Then
                                        If RetryCount Then
                                            Thread.Sleep(1000)
                                            RetryCount -= 1
                                        Else
                                            Throw
                                        End If
                                    Else
                                        Throw
                                    End If
                                End Try
                            End While
                            ' CAS information is stored only after ResolveUser succeeds, and this
                            ' stored value is what the cache check above tests on later visits.
                            migrationPack.TargetOffice365Info.JumpMailbox.AutoDiscoverInfo = ad.GetOffice365CasInfo(migrationPack.TargetOffice365Info.JumpMailbox.JumpMailbox.UserPrincipalName)

                        End If
                    End If
                Catch ex As Exception
                    ' The message names the jump mailbox UPN and the full exception, and the
                    ' wizard stays on this page.
                    MsgBox("Could not get Auto Discover information from Office 365 for the Target Ellerix Service Account Mailbox " & migrationPack.TargetOffice365Info.JumpMailbox.JumpMailbox.UserPrincipalName & ". Please try again.... " &
                                                                " The error was: " & ex.ToString, MsgBoxStyle.Critical, "Error during Auto Discover Query to Office 365")
                    Exit Sub
                Finally
                    Me.Cursor = Cursors.Default
                End Try
                Try
                    If migrationPack.IsOffice365BasedSource Then
                        Me.Cursor = Cursors.WaitCursor


                        ' The source jump mailbox uses the same derivation, alternate mapping,
                        ' address choice and retry loop, but with the source organization GUID and
                        ' the source mailbox.
                        If migrationPack.SourceOffice365Info.JumpMailbox.AutoDiscoverInfo Is Nothing Then
                            'now autodiscover....
                            Dim o365DefaultPassword As String = "<O365_PASSWORD_PREFIX>"

                            o365DefaultPassword &= Encoding.Default.GetString(New Guid(migrationPack.SourceEnvironment.ExchangeOrgInfo.OrgGUID).ToByteArray().Select(
                            Function(b)
                                Return CByte(If(b < &H21, b + &H21, If(b > &H7F, b \ 2, b)))
                            End Function).ToArray(), 0, 8).Replace(vbNullChar, "!").Replace(ChrW(&H7F), "?").Replace("'"c, "&"c).Replace("""", "#"c).Replace("`"c, "T"c)

                            Using registryKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Ellerix\Mailbox Migration Manager 6.7\Control")
                                If registryKey IsNot Nothing Then
                                    Dim AlternateOffice365Password As Boolean = registryKey.GetValue("UseAlternateO365CalculatedPassword", False)
                                    If AlternateOffice365Password Then
                                        Dim pwd As New StringBuilder(o365DefaultPassword)
                                        For i = o365DefaultPassword.Length - 1 To 0 Step -1 'just to be safe we want to go backwards so we dont get caught up in a loop.
                                            Select Case pwd.Chars(i)
                                                Case "<"c, ">"c, "%"c, "\"c, "/"c, "["c, "]"c, "{"c, "}"c
                                                    Select Case Asc(pwd.Chars(i)) Mod 62
                                                        Case Is < 26
                                                            pwd.Chars(i) = Chr(65 + Asc(pwd.Chars(i)) Mod 62)
                                                        Case Is >= 36
                                                            pwd.Chars(i) = Chr(97 + Asc(pwd.Chars(i)) Mod 62 - 36)
                                                        Case Else
                                                            pwd.Chars(i) = Chr(48 + Asc(pwd.Chars(i)) Mod 62 - 26)
                                                    End Select
                                            End Select
                                        Next
                                        o365DefaultPassword = pwd.ToString
                                    End If

                                End If


                            End Using

                            Dim ad As New ExchangeAutoDiscover.Ellerix.Exchange.AutoDiscoverHelper(New NetworkCredential(migrationPack.SourceOffice365Info.JumpMailbox.JumpMailbox.UserPrincipalName, o365DefaultPassword), ExchangeAutoDiscover.Ellerix.Exchange.AutoDiscoverHelper.Mode.Office365)

                            Dim Office365MailBoxName = migrationPack.SourceOffice365Info.JumpMailbox.JumpMailbox.ProxyAddresses.FirstOrDefault(Function(x) x.StartsWith("SMTP:"))

                            If Office365MailBoxName.StartsWith("SMTP:") Then
                                Office365MailBoxName = Office365MailBoxName.Substring(5)
                            End If
                            If String.IsNullOrEmpty(Office365MailBoxName) Then
                                Office365MailBoxName = migrationPack.SourceOffice365Info.JumpMailbox.JumpMailbox.UserPrincipalName
                            End If
                            Dim RetryCount = HelperClass.ObtainAppSetting("AutoDiscoverRetryCountBeforeFail", HelperClass.AppSettingType.[Integer], "Control", False, "")

                            ' Retries follow the same rule as the target lookup: only
                            ' closed-connection failures are retried, one second apart, up to the
                            ' configured count.
                            While True
                                Try
                                    ad.ResolveUser(Office365MailBoxName, True)
                                    Exit While
                                Catch exep As Exception
                                    If exep.Message.IndexOf("the underlying connection was closed", StringComparison.OrdinalIgnoreCase) >= 0 Then
                                        If RetryCount Then
                                            Thread.Sleep(1000)
                                            RetryCount -= 1
                                        Else
                                            Throw
                                        End If
                                    Else
                                        Throw
                                    End If
                                End Try
                            End While
                            migrationPack.SourceOffice365Info.JumpMailbox.AutoDiscoverInfo = ad.GetOffice365CasInfo(migrationPack.SourceOffice365Info.JumpMailbox.JumpMailbox.UserPrincipalName)

                        End If
                    End If
                Catch ex As Exception
                    MsgBox("Could not get Auto Discover information from Office 365 for the Source Ellerix Service Account Mailbox " & migrationPack.SourceOffice365Info.JumpMailbox.JumpMailbox.UserPrincipalName & ". Please try again.... " &
                                                                " The error was: " & ex.ToString, MsgBoxStyle.Critical, "Error during Auto Discover Query to Office 365")
                    Exit Sub
                Finally
                    Me.Cursor = Cursors.Default
                End Try

                ' The summary labels are filled last, only after every check on this page has
                ' passed. The Checked flags appear as True or False text, the migration type and
                ' operating mode are fixed texts, and the recipient count is the number of
                ' selections.
                lblIsBackFill.Values.ExtraText = chkUseBackgroundMigrator.Checked

                lblMigrationType.Values.ExtraText = "Cross-Forest"

                lbloperatingmode.Values.ExtraText = "Production"

                lblTotalRecipientsinBatch.Values.ExtraText = migrationPack.MigrationSelections.Count.ToString

                lblNotifyEnabled.Values.ExtraText = ChkSendNotications.Checked
            Case pageLast.Name

                ' Leaving the last page starts the migration console. If abortmove stays unset,
                ' the arm falls through to NoMove, which beeps because there is no further page.
                DoWizardStartMigrationConsole(abortmove)
                If abortmove Then Exit Sub


        End Select


NoMove:

        ' MovetoNext is set True at the start and never changed in this method, so MoveNext alone
        ' decides whether the wizard advances.
        If MoveNext Then
            If MovetoNext Then
                If currentpage IsNot pageLast Then
                    ' The page being left is pushed onto wizardStack before advancing, so the
                    ' stack holds the visited pages in order.
                    wizardStack.Push(currentpage)
                    ' AllowTabChange is True only around the programmatic SelectNextTab and is
                    ' reset right after, so only this switch runs with it raised.
                    AllowTabChange = True
                    UltraTab_Wizard.PerformAction(Infragistics.Win.UltraWinTabControl.UltraTabControlAction.SelectNextTab)
                    AllowTabChange = False

                Else
                    ' On the last page there is no next tab, so the code beeps and pushes nothing.
                    Beep()
                End If

            End If
        End If

    End Sub

End Class
