' Validates the target environment entered on a migration wizard page and, when every check
' passes, stores the target domain controller, Exchange organisation and server data on
' migrationPack. An on-premises target gets its LDAP and MAPI credentials checked and probed. An
' Office 365 target starts a PowerShell proxy, reads tenant company information on a pool thread
' while the form keeps pumping messages, chooses the migration scenario, and loads domains and
' organisation details. Both paths then build org info, reject migrations whose source and target
' share an organisation, and may write a settings container under this computer's directory
' object. They open remote PowerShell for Exchange 2010-or-later targets, confirm the target
' version in a dialog, and save credentials. Each failure shows a message and returns False, and
' moveNext is set True only on the last success path.
Option Explicit On

Imports System.IO

Imports System.Collections.Generic
Imports Infragistics.Win.UltraWinGrid
Imports Microsoft.Win32


Imports System.Xml
Imports System.Threading
Imports System.Reflection
Imports System.Text.RegularExpressions

Imports ComponentFactory.Krypton.Toolkit
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon.DomainObjects.MigrationType
Imports Ellerix.TORRADORCommon.EllerixADHelperClass
Imports Ellerix.MSOL

Imports System.DirectoryServices
Imports System.Security.AccessControl

Partial Public Class FormMigration
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns True only after all target checks pass and migrationPack.TargetEnvironment holds
    ''' this run's values; on any failure it shows a message and returns False. Many failures also
    ''' set moveNext False and hide lbltargetChecks before returning.
    ''' </summary>
    Private Function VerifyTargetAD() As Boolean

        ' Set before any check runs, so it stays True even when validation fails later. Clearing
        ' the Office 365 org details ensures targetOrgInfo can only be filled from this run's
        ' lookup and never from an earlier attempt.
        warnResetSettings = True
        _targetOffice365OrgDetails = Nothing

        ' The on-premises checks run cheapest first: port, required fields, a live LDAP probe
        ' against the server, then the host-name form of the server value.
        If migrationPack.IsOffice365BasedTarget = False Then

            ' A port of 0 is treated as an empty field.
            If credsTargetAD.Port = 0 Then
                MsgBox("you must specify the LDAP port in order to move next, the LDAP port cannot be empty", MsgBoxStyle.Information, "LDAP Port")
                moveNext = False
                lbltargetChecks.Visible = False
                Return False
            End If
            ' Under VB string equality a Nothing value also equals String.Empty and "", so blank
            ' and unset fields are both rejected here.
            If credsTargetAD.Domain = String.Empty OrElse credsTargetAD.Username = String.Empty OrElse credsTargetAD.Password = "" Then
                MsgBox(EnumAndConstant.VerifyUserNameandDomainError, MsgBoxStyle.Information, "Domain and Username")
                moveNext = False
                lbltargetChecks.Visible = False
                Return False
            End If

            ' This probe contacts the server with the entered credentials. A server that fails it
            ' stops the wizard before any other directory work is done.
            If Not EllerixDomainController.IsAdBasedLdapServer(credsTargetAD.Server, credsTargetAD.Port.ToString(), credsTargetAD.Username, credsTargetAD.Domain, credsTargetAD.Password, False) Then
                MsgBox(EnumAndConstant.ValidationChecked, MsgBoxStyle.Information, "DC failed checks")
                moveNext = False
                lbltargetChecks.Visible = False
                Return False
            End If

            ' This test runs only after the probe has succeeded, so an IP address that does reach
            ' a domain controller is still rejected.
            If EllerixADHelper.IsIpAddress(credsTargetAD.Server) Then
                MsgBox("You must use a host name and not an IP address when specifying the target domain controller.", MsgBoxStyle.Exclamation, "Host name not provided")
                moveNext = False
                lbltargetChecks.Visible = False
                Return False
            End If

            'Verify the credentials entered for the target MAPI account
            credsTargetMapi.Server = "TargetMAPI" & " (" & credsTargetAD.Domain & ")"
            ' The Server label above is built from the AD domain. For example, domain CORP gives
            ' "TargetMAPI (CORP)", the same prefix saved in targetMapiCredentials at the end.
            ' Resetting the border first clears a red highlight left by an earlier failed attempt.
            credsTargetMapi.grpMain.StateCommon.Border.Color1 = Nothing
            ' Domain, username and password are checked in that order, and the first missing value
            ' stops the method. Each case switches to the MAPI tab and outlines its group in red.
            ' These returns leave moveNext and lbltargetChecks as they were.
            If String.IsNullOrEmpty(credsTargetMapi.Domain) Then
                tabsTargetCreds.SelectedTab = pageCredsTargetMapi
                credsTargetMapi.grpMain.StateCommon.Border.Color1 = Color.Red
                KryptonMessageBox.Show(Me, "The account entered is missing a domain value.  Please enter a valid account name.", "Invalid Account Name", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            ElseIf String.IsNullOrEmpty(credsTargetMapi.Username) Then
                tabsTargetCreds.SelectedTab = pageCredsTargetMapi
                credsTargetMapi.grpMain.StateCommon.Border.Color1 = Color.Red
                KryptonMessageBox.Show(Me, "The account entered is missing a username value.  Please enter a valid account name.", "Invalid Account Name", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            ElseIf String.IsNullOrEmpty(credsTargetMapi.Password) Then
                tabsTargetCreds.SelectedTab = pageCredsTargetMapi
                credsTargetMapi.grpMain.StateCommon.Border.Color1 = Color.Red
                KryptonMessageBox.Show(Me, "The account entered is missing a password value.  Please enter a valid password.", "Invalid Password", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
        Else
            ' For Office 365 only the account and password are required here. The tenant itself is
            ' contacted after the progress label is shown.
            If credsTargetOffice365.Account = String.Empty Then
                MsgBox("You must specify a Office 365 user name.", vbExclamation, "User name not provided")
                moveNext = False
                lbltargetChecks.Visible = False
                Return False
            End If
            If credsTargetOffice365.Password = String.Empty Then
                MsgBox("You have not specified a password for the office 365 user " & credsTargetOffice365.Account & ". It's not supported to have a blank password.", vbExclamation, "No password?")
                moveNext = False
                lbltargetChecks.Visible = False
                Return False
            End If
        End If

        ' Refresh repaints the label immediately, because most of the calls that follow block the
        ' UI thread.
        lbltargetChecks.Visible = True
        Me.Refresh()

        ' The tenant is interrogated in two loops: one creates the proxy process, and the other
        ' reads company information and chooses the scenario.
        If migrationPack.IsOffice365BasedTarget = True Then
            ' -- need to validate domain name
            Dim cInfo As List(Of EllerixDomainController.CompanyInfo) = Nothing
            ' The worker sets this event when the company lookup has finished, whether it
            ' succeeded or failed. The event is not used to cancel anything.
            Dim cancelEvent As ManualResetEvent = Nothing
            ' must run in background

            Dim retryCount As Integer = 3
            ' Counts proxy creation attempts so they can be compared with retryCount in the Catch
            ' block.
            Dim connectCount As Integer = 0

            While True

                Try
                    ' The counter is incremented before the attempt, so the first attempt counts
                    ' as 1.
                    connectCount += 1  ' first go will be 1

                    ' create new process
                    Ellerix365Proxy = New PowershellProxyInstance()

                Catch ex As Exception

                    ' Trace: attempts 1, 2 and 3 fail with 3 >= connectCount true, so the loop
                    ' continues. Attempt 4 fails with 3 >= 4 false, so the error is shown. That
                    ' allows four attempts in total.
                    If retryCount >= connectCount Then
                        Continue While
                    End If

                    MsgBox("Could not launch the executable Ellerix.MSOLProxy.exe. The error was: " & ex.ToString(), MsgBoxStyle.Critical, "Cant launch executable")
                    Return False

                End Try

                ' Reached only when construction succeeded, leaving the proxy field set for the
                ' calls below.
                Exit While
            End While


            ' WE NEED TO RETRY A FEW TIMES, AND FAIL THE MIGRATION SO WE CAN DIAGNOSE WHICH ERRORS APPEAR IN EVENT LOG
            ' THIS IS AN OBSERVED BEHAVIOUR MOSTLY WHEN SIMPLE EMS PROVIDER INSTALLED
            connectCount = 0
            ' The whole tenant interrogation is retried. Trace: the first failure has connectCount
            ' 0, and 0 >= 2 is false, so it becomes 1 and retries. The next failure raises it to
            ' 2. The third failure meets 2 >= 2 and shows the error. Only exceptions reaching the
            ' outer Catch are retried; a Return inside the Try leaves at once.
            Dim retryTimes As Integer = 2         ' two retries.
            While True
                ' A fresh event is needed on each pass because the previous one is closed after
                ' waiting.
                cancelEvent = New System.Threading.ManualResetEvent(False)
                Try     ' try to connect NTIMES
                    ' The cursor is saved so the inner Finally can restore it, together with the
                    ' disabled controls, even if waiting throws.
                    Dim oldcur As Cursor = Cursor.Current
                    Try
                        ' These controls are disabled because DoEvents below processes user input.
                        ' Otherwise the credentials could be edited, or the page acted on again,
                        ' while the lookup runs.
                        tabsTargetCreds.Enabled = False
                        UltraGroupBox11.Enabled = False

                        Cursor.Current = Cursors.WaitCursor

                        ' The lambda captures the local variables cInfo and cancelEvent. The
                        ' worker writes cInfo, and the UI thread reads it only after the event has
                        ' been set.
                        ThreadPool.QueueUserWorkItem(Sub(state As Object)
                                                         Try
                                                             ' Only the first returned entry is used below: it is
                                                             ' shown for confirmation and its sync fields drive
                                                             ' the scenario choice.
                                                             cInfo = Ellerix365Proxy.GetCompanyInformation(credsTargetOffice365.Account, credsTargetOffice365.Password)
                                                         Catch ex As Exception
                                                             ' A proxy exception becomes Nothing here and is
                                                             ' later turned into the "no company information"
                                                             ' exception, so it is retried like any other
                                                             ' failure.
                                                             cInfo = Nothing
                                                         Finally
                                                             ' Setting the event in Finally guarantees that the
                                                             ' wait loop below ends, whether the call returned or
                                                             ' threw.
                                                             cancelEvent.Set()
                                                         End Try
                                                     End Sub)

                        ' Polls every 100 ms and pumps the message queue so the form keeps
                        ' repainting. There is no time limit, so it waits for as long as the proxy
                        ' call takes.
                        While Not cancelEvent.WaitOne(100, False)
                            Application.DoEvents()
                        End While
                        ' Closed only after the worker has set the event, which is the worker's
                        ' last use of it.
                        cancelEvent.Close()
                    Finally
                        Cursor.Current = oldcur
                        UltraGroupBox11.Enabled = True
                        tabsTargetCreds.Enabled = True
                    End Try

                    ' -- should have data now.
                    If cInfo IsNot Nothing AndAlso cInfo.Count <> 0 Then

                        ' got company info
                        If MsgBox("Please confirm tenant company information for this Office 365 session." & vbCrLf & vbCrLf & "Is the information below correct? " & vbCrLf & cInfo.Item(0).ToString(), MsgBoxStyle.YesNo, "Confirm Office 365 connection") = MsgBoxResult.No Then
                            ' Answering No aborts without retrying, and lbltargetChecks stays
                            ' visible.
                            Return False
                        End If

                        ' Scenario choice: a tenant with sync enabled follows the dry-run, new or
                        ' legacy rules. A tenant that synced in the past asks the user. A tenant
                        ' that never synced uses MailContactBased unless ForceNewO365Pattern is
                        ' set.
                        If cInfo.Item(0).OnPremisesSyncEnabled Then
                            'AADC tools is configured for this o365 tenant

                            If False = My.Application._IsNewInstallation AndAlso HelperClass.ObtainAppSetting("NewO365DirSynchScenerioStillInBeta", HelperClass.AppSettingType.Control, "Control", False, "") = False AndAlso HelperClass.ObtainAppSetting("NewO365PatternPromptedOnce", HelperClass.AppSettingType.Control, "Control", False, "") = False Then

                                'ASK TO USE NEW AADC PATTERN
                                Dim res As MsgBoxResult = MsgBox("This build of Ellerix Migration Suite for Exchange contains a new migration pattern for Office 365 based targets running the Microsoft AADC. This new pattern allows the migration to execute without the need to stop DirSynch." & vbCrLf & vbCrLf & "Please Note: This new pattern is not exactly the same as the legacy pattern and should be evaluated if you are already running production migrations prior to implementation. If you do not wish to use this new pattern please answer no.", MsgBoxStyle.YesNo, "Use new Office 365 migration pattern?")

                                ' The prompt appears only on an existing installation, while both
                                ' the beta flag and the prompted flag are False. Yes records only
                                ' that the prompt was shown, so the beta flag stays False and the
                                ' new pattern is chosen below. No also sets the beta flag, which
                                ' routes to the legacy branch and its stop-sync error.
                                If res = MsgBoxResult.Yes Then
                                    'dont show the msg again
                                    HelperClass.PersistAppSetting("NewO365PatternPromptedOnce", True, False, "")
                                Else
                                    'Set Wizard to use legacy pattern
                                    HelperClass.PersistAppSetting("NewO365PatternPromptedOnce", True, False, "")
                                    'also set the wizard to never ask again
                                    HelperClass.PersistAppSetting("NewO365DirSynchScenerioStillInBeta", True, False, "")
                                End If
                            End If

                            ' Checked first, so a dry run with SkipO365DirSyncCheckInDryRun set
                            ' always takes the contact-based scenario and never reaches the
                            ' stop-sync error.
                            If migrationPack.IsDryRunMode AndAlso HelperClass.ObtainAppSetting("SkipO365DirSyncCheckInDryRun", HelperClass.AppSettingType.Control, "Control", False, "") Then
                                ' Chosen even though sync is enabled, which lets a dry run
                                ' continue without deactivating synchronisation.
                                migrationPack.CurrentMigrationScenario = EnumAndConstant.MigrationScenario.MailContactBased
                            ElseIf HelperClass.ObtainAppSetting("NewO365DirSynchScenerioStillInBeta", HelperClass.AppSettingType.Control, "Control", False, "") = False Then
                                'NEW Pattern to be used
                                migrationPack.CurrentMigrationScenario = EnumAndConstant.MigrationScenario.DirSyncBased
                            Else
                                'OLD (Legacy) pattern to be used
                                migrationPack.CurrentMigrationScenario = EnumAndConstant.MigrationScenario.MailContactBased
                                ' With the legacy pattern and sync active, the user must
                                ' deactivate sync before continuing. The Return below leaves the
                                ' retry loop without retrying.
                                MsgBox("This tenant account has Directory Synchronization Enabled via the Azure Active Directory Sync tool. You must stop and deactivate synchronization in order for Ellerix to manage the migration process." & vbCrLf & vbCrLf & "Note: If you need assistance or have questions please contact our support team at support@ellerix.com", MsgBoxStyle.Information, "Directory Synchronization Enabled")

                                ' CurrentMigrationScenario stays MailContactBased after this
                                ' return.
                                Return False
                            End If
                        ElseIf cInfo.Item(0).OnPremisesLastSyncDateTime.HasValue Then
                            'old DirSync method appears to have been disabled on this tenant
                            If HelperClass.ObtainAppSetting("NewO365DirSynchScenerioStillInBeta", HelperClass.AppSettingType.Control, "Control", False, "") = False Then
                                'Preference will likely be to use new pattern but warn them if old setting was detected, and show when that was last used
                                Dim res As MsgBoxResult = MsgBox("The current Office 365 tenant currently has dirsync disabled, however, it appears that Dirsync has been used against this tenant with a 'LastDirSyncTime' of " & cInfo.Item(0).OnPremisesLastSyncDateTime.ToString() & ". Do you plan to use / enable dirsync with this tenant during this migration?", MsgBoxStyle.YesNo, "Is Dirsync being used?")

                                ' Yes means sync will be used during the migration, so the new
                                ' pattern is taken. No falls back to contacts.
                                If res = MsgBoxResult.Yes Then
                                    migrationPack.CurrentMigrationScenario = EnumAndConstant.MigrationScenario.DirSyncBased
                                Else
                                    migrationPack.CurrentMigrationScenario = EnumAndConstant.MigrationScenario.MailContactBased
                                End If

                            Else
                                'if the legacy old setting is still in play, stick with legacy method because it was being used.
                                migrationPack.CurrentMigrationScenario = EnumAndConstant.MigrationScenario.MailContactBased
                            End If

                        Else
                            ' The default for a tenant with no sync history. The override below
                            ' lets a setting force the new pattern anyway.
                            migrationPack.CurrentMigrationScenario = EnumAndConstant.MigrationScenario.MailContactBased

                            ' ForceNewO365Pattern is consulted only for tenants with no sync
                            ' history. The two sync branches above ignore it.
                            If HelperClass.ObtainAppSetting("ForceNewO365Pattern", HelperClass.AppSettingType.Control, "Control", False, "") = True Then
                                migrationPack.CurrentMigrationScenario = EnumAndConstant.MigrationScenario.DirSyncBased
                            End If


                        End If

                        ' The explanatory dialog is modal, its result is ignored, and
                        ' DoNotShowAADCInfo suppresses it.
                        If migrationPack.CurrentMigrationScenario = EnumAndConstant.MigrationScenario.DirSyncBased AndAlso Not HelperClass.ObtainAppSetting("DoNotShowAADCInfo", HelperClass.AppSettingType.Control, "Control", False, "") Then

                            frmNewMigBehaviorAADC.ShowDialog(Me)

                        End If


                        'SETTING FORWARDS
                        If migrationPack.CurrentMigrationScenario = EnumAndConstant.MigrationScenario.DirSyncBased Then

                            'ALLOW THEM TO CONFIGURE MOVE
                            Me.chkMigADDisplayProps.Enabled = False
                            ' For DirSyncBased the display-property option is forced off and
                            ' locked, and the label explains why forward configuration is
                            ' unavailable.
                            Me.chkMigADDisplayProps.Checked = False

                            Me.lblForwardConfigDisabled.Visible = True

                            ' The source remote PowerShell check applies only to source versions
                            ' whose enum name ends in 2010, 2013, 2016 or 2019. For example,
                            ' Microsoft_Exchange_2013 matches "201[0369]$", while 2007 is excluded
                            ' both by the explicit test and by the pattern.
                            If Not (migrationPack.MigrationType.SourceExchangeVersion = ExchangeVersion.Microsoft_Exchange_2007) Then

                                If Regex.IsMatch(migrationPack.MigrationType.SourceExchangeVersion.ToString, "201[0369]$") Then

                                    'Launch Remote Powershell
                                    Dim isSourceExchRemoteShellAvailable As Boolean = False
                                    ' Opens a session to a source Exchange server and reports
                                    ' success through the flag argument. The session is then read
                                    ' through _SourceExchange2010OrHigherPowerShellInstance.
                                    DoGetExchange2010oRHigherPowerShell(migrationPack.SourceEnvironment.DomainController, migrationPack.SourceEnvironment.ExchangeOrgInfo, isSourceExchRemoteShellAvailable, True)

                                    ' A session failure hides the PowerShell label and aborts.
                                    ' Because the Return is inside the Try, there is no retry.
                                    If isSourceExchRemoteShellAvailable = False Then
                                        'FAILED TO OPEN SESSION WITH UH ON SOURCE
                                        MsgBox("Failed to get/open Remote Powershell (WinRM) session with an Exchange server on the source. Please make sure the source domain account you provided has rights and that Powershell 2.0 or greater and WinRm are installed and enabled on this host.", MsgBoxStyle.Exclamation, title:="Source Exchange Remote Powershell")
                                        Me.lblpowershell2010.Visible = False
                                        Me.Refresh()
                                        Return False
                                    Else
                                        'Dispose Remote Powershell Instance, will be regenerated as needed during the migration on the appropriate servers
                                        Try


                                            Dim advsrcRemotePwsError As String = String.Empty
                                            ' Listing servers serves as a test that the session
                                            ' works. The list itself is not kept, and
                                            ' advsrcRemotePwsError stays empty, so the message
                                            ' adds no extra detail.
                                            Dim sourceServers As List(Of EllerixADHelper.EX2010Server) = _SourceExchange2010OrHigherPowerShellInstance.GetServers
                                            If sourceServers Is Nothing OrElse sourceServers.Count = 0 Then
                                                'FAILED TO GET LIST OF SERVERS FROM A EX 2010 FOREST.
                                                MsgBox("Failed to return a list of servers using Remote Powershell (WinRM) command Get-ExchangeServer. Please make sure the account you provided has rights, Powershell 2.0 and WinRm are installed, and this host is a member of the Exchange forest." & vbCrLf & vbCrLf & advsrcRemotePwsError, MsgBoxStyle.Exclamation, title:="Exchange Requirements")
                                                Me.lblpowershell2010.Visible = False
                                                Me.Refresh()
                                                Return False
                                            End If


                                        Catch ex As Exception
                                            'FAILED TO OPEN SESSION WITH UH ON SOURCE
                                            MsgBox("Error trying get/open Remote Powershell (WinRM) session with an Exchange server on the source. Please make sure the source domain account you provided has rights and that Powershell 2.0 or greater and WinRm are installed and enabled on this host. The error was: " & ex.ToString, MsgBoxStyle.Exclamation, title:="Source Exchange Remote Powershell")
                                            Me.lblpowershell2010.Visible = False
                                            Me.Refresh()
                                            Return False
                                        Finally
                                            ' Runs on every path, including the Return False ones
                                            ' above, so the source session never outlives this
                                            ' check. Errors raised while disposing are ignored.
                                            Try
                                                _SourceExchange2010OrHigherPowerShellInstance.Dispose()
                                                _SourceExchange2010OrHigherPowerShellInstance = Nothing
                                            Catch ex As Exception
                                            End Try
                                        End Try

                                    End If

                                End If


                            End If

                        Else
                            ' Non-DirSync scenarios re-enable and re-check the option. This undoes
                            ' a lock left by an earlier DirSync run when the user goes back and
                            ' switches tenant.
                            Me.chkMigADDisplayProps.Enabled = True
                            Me.chkMigADDisplayProps.Checked = True

                            Me.lblForwardConfigDisabled.Visible = False

                        End If


                        ' Accepted domains are read on each pass and kept in _office365Domains,
                        ' which the DirSync branch below scans.
                        Try
                            'SET THE CREDENTIALS HERE WITH CREDENTIALS ENTERED IN PROFILE
                            _office365Domains = Ellerix365Proxy.GetMSOLDomains(credsTargetOffice365.Account, credsTargetOffice365.Password)
                        Catch ex As Exception
                            ' This Return leaves the retry loop directly, unlike exceptions that
                            ' reach the outer Catch.
                            MsgBox("Error connecting to Office 365 Exchange Powershell to get list of accepted Domains. The error was: " & ex.Message, MsgBoxStyle.Critical, "Error connecting")
                            Me.lblpowershell2010.Visible = False
                            Me.Refresh()
                            Return False
                        End Try


                        ' DirSyncBased needs an onmicrosoft.com SMTP namespace and GUID contact
                        ' addresses. Other scenarios re-enable the advanced options button
                        ' instead.
                        If migrationPack.CurrentMigrationScenario = EnumAndConstant.MigrationScenario.DirSyncBased Then
                            'SET THE FIRST ONMICROSOFT DOMAIN NAME WITH SMTP
                            Me.butAdvancedOptions_CRs.Enabled = False

                            ' Cleared first, so an empty value after the loop means that no domain
                            ' qualified.
                            txtSMTPNamespace.Text = String.Empty
                            For Each onMSOFTDom As Ellerix.MSOL.MSOLDomain In _office365Domains
                                ' Takes the first domain, in returned order, that ends in
                                ' onmicrosoft.com ignoring case, is Verified, and has the Email
                                ' bit set in its Capabilities flags. For example, a verified
                                ' "example.onmicrosoft.com" with Email gives
                                ' "@example.onmicrosoft.com".
                                If onMSOFTDom.Name.EndsWith("onmicrosoft.com", StringComparison.InvariantCultureIgnoreCase) AndAlso onMSOFTDom.Status = Ellerix.MSOL.MSOLDomain.DomainStatus.Verified AndAlso (onMSOFTDom.Capabilities And Ellerix.MSOL.MSOLDomain.ServiceCapabilities.Email) = Ellerix.MSOL.MSOLDomain.ServiceCapabilities.Email Then
                                    txtSMTPNamespace.Text = "@" & onMSOFTDom.Name

                                    ' GUID creation type is set together with the namespace. Both
                                    ' stay unchanged when no domain matches.
                                    txtContactAddressCreationType.Text = "GUID"

                                    Exit For
                                End If
                            Next

                            ' No qualifying domain aborts without retrying, because the Return is
                            ' inside the Try.
                            If txtSMTPNamespace.Text = String.Empty Then
                                MsgBox("Error getting a list of domains from Office 365. Please make sure you are still connected and that you have provided a Global Admin account when connecting.", MsgBoxStyle.Critical, title:="Error getting domain list")
                                Me.lblpowershell2010.Visible = False
                                Me.Refresh()
                                Return False
                            End If
                        Else
                            Me.butAdvancedOptions_CRs.Enabled = True
                        End If


                        ' Repaints so the changed option states are visible before the org details
                        ' call blocks the UI.
                        Me.Refresh()

                    Else
                        ' Missing or empty company data becomes an exception, so the outer Catch
                        ' retries it like a connection error.
                        Throw New Exception("No MSOL Company Information was returned from Office 365")
                    End If

                Catch ex As Exception
                    ' Only the final failure shows the message; earlier failures loop again with a
                    ' new event.
                    If connectCount >= retryTimes Then
                        MsgBox("Error connecting to Office 365 subscription. The error was: " & ex.ToString, vbCritical, "Error connecting")
                        Return False
                    End If
                    connectCount += 1
                    Continue While
                End Try

                ' -- break out of while loop
                Exit While
            End While

            ' Org details are read once after the loop, with no retry. Their values fill
            ' targetOrgInfo further down.
            Try
                'SET THE CREDENTIALS HERE WITH CREDENTIALS ENTERED IN PROFILE
                _targetOffice365OrgDetails = Ellerix365Proxy.GetExchangeOrgDetails(credsTargetOffice365.Account, credsTargetOffice365.Password)
            Catch ex As Exception
                MsgBox("Error connecting to Office 365 Exchange Powershell. The error was: " & ex.Message, MsgBoxStyle.Critical, title:="Error connecting")
                Return False
            End Try


        End If

        ' targetDc is assigned only for on-premises targets. For Office 365 it stays Nothing and
        ' is stored that way in TargetEnvironment.
        Dim targetDc As EllerixDomainController
        Try
            If (migrationPack.IsOffice365BasedTarget = False) Then
                ' Any exception from building the domain controller object with the entered
                ' credentials is reported as a validation failure.
                targetDc = New EllerixDomainController(credsTargetAD.Server, credsTargetAD.Port.ToString, credsTargetAD.Username, credsTargetAD.Domain, credsTargetAD.Password, True, False, False)
            Else
                'DO NO CHECKS JUST SET VARIABLES
                migrationPack.TargetOffice365Info.Office365UserName = credsTargetOffice365.Account
                ' For Office 365 nothing is contacted here; the account and password are copied
                ' into the migration pack.
                migrationPack.TargetOffice365Info.SetOffice365Password(credsTargetOffice365.Password)
            End If

        Catch ex As Exception
            MsgBox(EnumAndConstant.ValidationChecked, MsgBoxStyle.Information, title:="Domain and User name")
            moveNext = False
            lbltargetChecks.Visible = False
            Return False
        End Try

        'GET THE TARGET ORG INFO
        Dim targetOrgInfo As EllerixADHelper.EXOrgInfo

        If migrationPack.IsOffice365BasedTarget = False Then
            ' May return Nothing, which the IsNothing check below reports. The port is passed as a
            ' number here, while the domain controller constructor received it as text.
            targetOrgInfo = EllerixADHelper.GetExchangeOrgInfoFromForest(credsTargetAD.Server, credsTargetAD.Port, credsTargetAD.Domain, credsTargetAD.Username, credsTargetAD.Password, False)
        Else
            ' Office 365 always receives a new, non-Nothing EXOrgInfo, so the IsNothing check
            ' below can fail only for on-premises targets. Its fields stay unset when no org
            ' details were returned.
            targetOrgInfo = New EllerixADHelper.EXOrgInfo

            If _targetOffice365OrgDetails IsNot Nothing Then
                targetOrgInfo.OrgGUID = _targetOffice365OrgDetails.Guid.ToString
                targetOrgInfo.LegacyExchangeDN = _targetOffice365OrgDetails.LegacyExchangeDN
                targetOrgInfo.WhenCreated = _targetOffice365OrgDetails.WhenCreatedUTC
                targetOrgInfo.WhenChanged = _targetOffice365OrgDetails.WhenChangedUTC
                targetOrgInfo.Name = _targetOffice365OrgDetails.Name
                targetOrgInfo.DistinguishedName = _targetOffice365OrgDetails.DistinguishedName


            End If

        End If


        If IsNothing(targetOrgInfo) Then
            MsgBox(EnumAndConstant.CouldNotGetExchangeOrgInfo, MsgBoxStyle.Critical, "Org Info failed")
            lbltargetChecks.Visible = False
            moveNext = False
            Return False
        End If

        ' Acts as an access check: any exception from opening the solution settings container, or
        ' from reading the entry named after this process's ProductName, stops the wizard.
        If migrationPack.IsOffice365BasedTarget = False Then
            Try
                Using settingsManager As New Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings(credsTargetAD.Server, credsTargetAD.Port, credsTargetAD.Username, credsTargetAD.Domain, credsTargetAD.Password)
                    Dim productSettings = settingsManager.Products.Product(Process.GetCurrentProcess().MainModule.FileVersionInfo.ProductName).Settings
                End Using
            Catch ex As Exception
                MsgBox("Could not read/write to the global settings container. Make sure the target user credentials has full access to the Exchange organization container and try again. The error was: " & ex.Message.ToString(), MsgBoxStyle.Critical, "Error")
                moveNext = False
                Return False
            End Try

            ' Runs only after the settings container check has passed.
            DoHostUpdateToAD(credsTargetAD.Server, credsTargetAD.Port, credsTargetAD.Username, credsTargetAD.Domain, credsTargetAD.Password)
        End If

        'DONT ALLOW IF SOURCE AND TARGET ARE IN SAME ORG
        If migrationPack.MigrationType.SourceExchangeVersion <> ExchangeVersion.OfficeS_Exchange_Online AndAlso Not chkNoLDAP_Source.Checked AndAlso Not migrationPack.MigrationType.IntraOrgMigration AndAlso HelperClass.ObtainAppSetting("ForceIntraOrg", HelperClass.AppSettingType.Control, "Control", False, "") = False AndAlso migrationPack.SourceEnvironment.ExchangeOrgInfo.OrgGUID <> String.Empty AndAlso targetOrgInfo.OrgGUID <> String.Empty AndAlso migrationPack.SourceEnvironment.ExchangeOrgInfo.OrgGUID.ToUpper() = targetOrgInfo.OrgGUID.ToUpper() Then
            ' Blocks only when all of these hold: the source is not Exchange Online, source LDAP
            ' is not turned off, the migration is not intra-org, ForceIntraOrg is off, and both
            ' org GUIDs are non-empty and equal ignoring case. For example, "ab12" and "AB12"
            ' count as the same organisation.
            MsgBox(EnumAndConstant.SourceAndTargetOrgsMatchError, MsgBoxStyle.Critical, "Org validation failed")
            Me.lbltargetChecks.Visible = False
            moveNext = False
            Return False
        End If

        ' Created on the first pass and reused afterwards; both fields below are overwritten on
        ' every successful run.
        If IsNothing(migrationPack.TargetEnvironment) Then
            migrationPack.TargetEnvironment = New ADEnvironment
        End If

        migrationPack.TargetEnvironment.DomainController = targetDc
        migrationPack.TargetEnvironment.ExchangeOrgInfo = targetOrgInfo

        'IF WE ARE NOT MIGRATING OFFICE 365
        If HelperClass.ObtainAppSetting("DontUpdateComputerObject", HelperClass.AppSettingType.Control, "Control", False, "") = False AndAlso migrationPack.IsOffice365BasedTarget = False Then

            ' The computer-object update runs only for on-premises targets and only when
            ' DontUpdateComputerObject is off. These locals are the inputs to the global catalog
            ' lookup.
            Dim invokedGC As Boolean = False
            Dim gcHostName As String = targetDc.DomainControllerName
            Dim gcCredential As Net.NetworkCredential = targetDc.Credentials
            Dim useSllIfAvailable As Boolean = True
            ' The global catalog port starts from the domain controller's LDAP port.
            Dim gcGlobalCatalogPort As Integer = CInt(targetDc.LdapPort)
            Dim gcauthType As Integer = 513
            Dim gcErrorMessage As String = Nothing

            ' Finds the first global catalog in the target domain and prepares a subtree search
            ' for a computer whose cn equals this machine's name. It loads cn, distinguishedName
            ' and dNSHostName. A Nothing searcher is handled just below.
            Dim objTARGETGC As DirectorySearcher = Ellerix.CommonClasses.LDAP.Common.CreateDirectorySearcher(invokedGC, Ellerix.CommonClasses.LDAP.ActiveDirectory.GetFirstGCInDomain(gcHostName, gcCredential, useSllIfAvailable, gcGlobalCatalogPort, gcauthType, gcErrorMessage), System.DirectoryServices.SearchScope.Subtree, "(&(objectClass=Computer)(cn=" & My.Computer.Name & "))", New String() {"cn", "distinguishedName", "dNSHostName"})

            Dim srWorkstationObject As SearchResult

            ' FindOne returns the first match or Nothing. An exception is reported with the
            ' searcher's root path.
            Try
                If Not objTARGETGC Is Nothing Then
                    srWorkstationObject = objTARGETGC.FindOne
                Else
                    'This is instead of throwing an error
                    MsgBox("Could not get a reference to a GC in the target domain to update console settings. Please make sure a GC is configured and that the GC host server is available.", MsgBoxStyle.Exclamation, title:="Cant search GC")
                    Return False
                End If

            Catch ex As Exception
                'This is instead of throwing an error
                MsgBox("Could not get a reference to the GC " & objTARGETGC.SearchRoot.Path & " in the target domain to update console settings. Please make sure this GC is configured and that the host server is available.", MsgBoxStyle.Exclamation, title:="Cant search GC")
                Return False
            End Try

            ' Nothing here means this computer has no object in the target domain, so the wizard
            ' stops.
            If Not srWorkstationObject Is Nothing Then

                'TARGET WORKSTATION CONTAINER HAS A VALID PATH FOR THE SPECIFIED TYPE
                If EllerixADHelperClass.VerifyWriteContainer(EllerixADHelper.GetAdObject(EllerixADHelperClass.GetSRProp(srWorkstationObject, "distinguishedName", False), targetDc.Domain, targetDc.UserName, targetDc.Password, False, True, Nothing), False) Then

                    ' Attribute values for the new container: the file version text, two
                    ' descriptions, a share path for the data folder, the license count, and this
                    ' host's DNS name.
                    Dim targetMigrationHostNameHt As New Hashtable

                    targetMigrationHostNameHt.Item("adminDisplayName") = lblFileVersion.Text
                    targetMigrationHostNameHt.Item("adminDescription") = "Used to host application settings for " & EnumAndConstant.ApplicationName(My.Application.IsOem)
                    targetMigrationHostNameHt.Item("description") = "Used to host application settings for " & EnumAndConstant.ApplicationName(My.Application.IsOem)
                    ' Example: a CommonAppDataPath of C:\ProgramData\Vendor\App\1.0 loses two
                    ' levels to become C:\ProgramData\Vendor. The ":" becomes "$", and with
                    ' dNSHostName host.corp.local the result is
                    ' \\host.corp.local\C$\ProgramData\Vendor.
                    targetMigrationHostNameHt.Item("msExchESEParamSystemPath") = "\\" & EllerixADHelperClass.GetSRProp(srWorkstationObject, "dNSHostName", False) & "\" & IO.Path.GetDirectoryName(IO.Path.GetDirectoryName(Application.CommonAppDataPath)).Replace(":", "$")
                    targetMigrationHostNameHt.Item("containerInfo") = CInt(licCount)

                    targetMigrationHostNameHt.Item("displayName") = EllerixADHelperClass.GetSRProp(srWorkstationObject, "dNSHostName", False)

                    ' A second entry is opened for the same distinguished name and becomes the
                    ' parent of the new container.
                    Dim dirEntryTarget As DirectoryEntry = EllerixADHelper.GetAdObject(EllerixADHelperClass.GetSRProp(srWorkstationObject, "distinguishedName", False), targetDc.Domain, targetDc.UserName, targetDc.Password, False, True, Nothing)

                    'THIS IS WHERE IT CREATES THE EXCHANGE CONFIG CONTAINER UNDER THIS TARGET WORKSTATIONS OBJECT
                    Dim createdWorkstationTreeDirectoryEntry As DirectoryEntry = EllerixADHelperClass.CreateContainer(dirEntryTarget, EnumAndConstant.ApplicationName(My.Application.IsOem), EllerixADHelperClass.CreateObject_ConfigFlags.AllFlags, targetMigrationHostNameHt, Nothing, "msExchStorageGroup")
                    ' The parent entry is disposed right after the create call, whatever its
                    ' result.
                    If dirEntryTarget IsNot Nothing Then dirEntryTarget.Dispose()

                    ' A Nothing result means the container could not be created under the computer
                    ' object.
                    If Not createdWorkstationTreeDirectoryEntry Is Nothing Then
                        ' -- this path is used in XML
                        migrationPack.WizardHostDNPath = createdWorkstationTreeDirectoryEntry.Path
                        ' The path string is kept in WizardHostDNPath before the entry is closed
                        ' and disposed.
                        createdWorkstationTreeDirectoryEntry.Close()
                        createdWorkstationTreeDirectoryEntry.Dispose()

                        ' The searcher is disposed on this success path and on each failure path
                        ' below.
                        objTARGETGC.Dispose()

                    Else
                        MsgBox("Could not update the directory with application information. Please make sure you have the required permissions in the domain and that this computer is a member of the target domain you are migrating to.", MsgBoxStyle.Critical, title:="Cant update application information")
                        objTARGETGC.Dispose()
                        Return False
                    End If
                Else
                    MsgBox("Could not create application settings object on object " & EllerixADHelperClass.GetSRProp(srWorkstationObject, "distinguishedName", False) & ". Please make sure the user " & targetDc.Domain & "\" & targetDc.UserName & " is a local administrator of this workstation and has rights to this computers object in the directory. Please make sure you have the required permissions in the domain and that this computer is a member of the target domain you are migrating to.", MsgBoxStyle.Critical, title:="Cant update application information")
                    objTARGETGC.Dispose()
                    Return False
                End If
            Else
                MsgBox("Could not locate this computers directory entry in the target domain. Please make sure you have the required permissions in the domain and that this computer is a member of the target domain you are migrating to.", MsgBoxStyle.Critical, title:="Cant update application information")
                objTARGETGC.Dispose()
                Return False
            End If
        End If

        ' The connection call runs for both kinds of target and fills isExecuted. For Office 365
        ' targets, targetDc is Nothing at this point.
        Dim isExecuted As Boolean = False

        'TRY TO OPEN A POWERSHELL CONNECTION TO AN EX SERVER

        DoGetExchange2010oRHigherPowerShell(targetDc, targetOrgInfo, isExecuted, False)

        ' Servers and databases are collected only when the chosen version text ends in 2010,
        ' 2013, 2016 or 2019. For example, "Microsoft Exchange 2016" matches, but "Microsoft
        ' Exchange 2007" does not, and then the server and database fields keep their previous
        ' values.
        If Regex.IsMatch(cbotargetExchangeVersion.Text, "201[0369]$") Then
            If isExecuted = True Then
                Dim batchError As String = String.Empty
                ' Cleared before the call so a failed query cannot leave the last run's list in
                ' place.
                _Exchange2010Servers = Nothing
                _Exchange2010Servers = _Exchange2010OrHigherPowerShellInstance.GetServers
                If _Exchange2010Servers Is Nothing OrElse _Exchange2010Servers.Count = 0 Then
                    'FAILED TO GET LIST OF SERVERS FROM A EX 2010 FOREST.
                    MsgBox("Failed to return a list of servers using Remote Powershell (WinRM) command Get-ExchangeServer. Please make sure the account you provided has rights, Powershell 2.0 and WinRm are installed, and this host is a member of the Exchange forest." & vbCrLf & vbCrLf & batchError, MsgBoxStyle.Exclamation, title:="Exchange Requirements")
                    Me.lblpowershell2010.Visible = False
                    Me.Refresh()
                    Return False
                Else
                    'GET 2010 DB'S
                    Dim exitAfterDbCheck As Boolean
                    ' Reports both a success value and whether to stop. When exitAfterDbCheck is
                    ' set, that success value becomes this method's result, and the mailbox,
                    ' version dialog and settings steps are skipped.
                    Dim succeeded As Boolean = DoGetExchange2010DataBases(batchError, exitAfterDbCheck)

                    If exitAfterDbCheck Then
                        Return succeeded
                    End If
                    'END GET 2010 DBS

                    Dim exVersion As Integer = Regex.Match(cbotargetExchangeVersion.Text, "[0-9]+").Value

                    ' Takes the first digit run of the version text, so "Microsoft Exchange 2013"
                    ' gives 2013. It then creates the system mailbox through the target domain
                    ' controller's directory object.
                    Ellerix.CommonClasses.LDAP.Utilities.CreateEllerixSystemMailbox(migrationPack.TargetEnvironment.DomainController.GetDirObject(False), exVersion, "")

                End If
            Else
                MsgBox("Failed to get/open Remote Powershell (WinRM) session with an Exchange server. Please make sure the account you provided has rights, the computer is a member of the same domain as the Exchange server, and that Powershell 2.0 and WinRm are installed and enabled on this host.", MsgBoxStyle.Exclamation, title:="Exchange Remote Powershell")
                Me.lblpowershell2010.Visible = False
                Me.Refresh()
                Return False
            End If
        End If


        'UPDATES 
        'TARGET EX ORG INFO
        'TARGET 2010 SERVER LIST
        'TARGET 2010 DATABASE LIST

        migrationPack.TargetEnvironment.ExchangeOrgInfo.Exchange2010OrHigherSevers = _Exchange2010Servers
        ' The server and database lists are copied onto the stored org info only after the
        ' PowerShell step has refreshed them.
        migrationPack.TargetEnvironment.ExchangeOrgInfo.Exchange2010OrHigher_Databases = _Exchange2010Databases
        Me.lblpowershell2010.Visible = False
        Me.Refresh()

        If migrationPack.IsOffice365BasedTarget = False Then
            ' Reads the servers with the stored domain controller's name, domain and account, but
            ' with the port from the credentials control.
            _TargetExchServers = EllerixADHelper.GetExchangeServers(migrationPack.TargetEnvironment.ExchangeOrgInfo, migrationPack.TargetEnvironment.DomainController.DomainControllerName, credsTargetAD.Port, migrationPack.TargetEnvironment.DomainController.Domain, migrationPack.TargetEnvironment.DomainController.UserName, migrationPack.TargetEnvironment.DomainController.Password)

            ' Each recognised version text opens the server-list confirmation dialog for that
            ' version. Cancel aborts; any other result sets TargetExchangeVersion. Text that
            ' matches none of these leaves TargetExchangeVersion unchanged.
            If cbotargetExchangeVersion.Text = "Microsoft Exchange 2000" Then
                If New frmTargetServerListVerify(_TargetExchServers, ExchangeVersions.Ex2000).ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then
                    Return False
                Else
                    'Set target version information
                    migrationPack.MigrationType.TargetExchangeVersion = ExchangeVersion.Microsoft_Exchange_2000
                End If

            ElseIf cbotargetExchangeVersion.Text = "Microsoft Exchange 2003" Then
                If New frmTargetServerListVerify(_TargetExchServers, ExchangeVersions.Ex2003).ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then
                    Return False
                Else
                    'Set target version information
                    migrationPack.MigrationType.TargetExchangeVersion = ExchangeVersion.Microsoft_Exchange_2003
                End If

            ElseIf cbotargetExchangeVersion.Text = "Microsoft Exchange 2007" Then
                If New frmTargetServerListVerify(_TargetExchServers, ExchangeVersions.Ex2007).ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then
                    Return False
                Else
                    'Set target version information
                    migrationPack.MigrationType.TargetExchangeVersion = ExchangeVersion.Microsoft_Exchange_2007
                End If
            ElseIf cbotargetExchangeVersion.Text = "Microsoft Exchange 2010" Then
                If New frmTargetServerListVerify(_TargetExchServers, ExchangeVersions.Ex2010).ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then
                    Return False
                Else
                    'Set target version information
                    migrationPack.MigrationType.TargetExchangeVersion = ExchangeVersion.Microsoft_Exchange_2010
                End If

            ElseIf cbotargetExchangeVersion.Text = "Microsoft Exchange 2013" Then
                If New frmTargetServerListVerify(_TargetExchServers, ExchangeVersions.Ex2013).ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then
                    Return False
                Else
                    'Set target version information
                    migrationPack.MigrationType.TargetExchangeVersion = ExchangeVersion.Microsoft_Exchange_2013
                End If

            ElseIf cbotargetExchangeVersion.Text = "Microsoft Exchange 2016" Then
                If New frmTargetServerListVerify(_TargetExchServers, ExchangeVersions.Ex2016).ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then
                    Return False
                Else
                    'Set target version information
                    migrationPack.MigrationType.TargetExchangeVersion = ExchangeVersion.Microsoft_Exchange_2016
                End If

            ElseIf cbotargetExchangeVersion.Text = "Microsoft Exchange 2019" Then
                If New frmTargetServerListVerify(_TargetExchServers, ExchangeVersions.Ex2019).ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then
                    Return False
                Else
                    'Set target version information
                    migrationPack.MigrationType.TargetExchangeVersion = ExchangeVersion.Microsoft_Exchange_2019
                End If
            End If
        End If

        'ONLY EMS IF TARGET IS 2010
        If Regex.IsMatch(migrationPack.MigrationType.TargetExchangeVersion.ToString, "201[0369]$") Then
            ' This tests the stored TargetExchangeVersion enum name, not the combo text, against
            ' the same 2010/2013/2016/2019 pattern before publishing the CAS servers.
            PublishCASsToSolutionsContainer(migrationPack.MigrationType.TargetExchangeVersion, migrationPack.TargetEnvironment.DomainController.GetDirObject(False), ArrowDirection.Right)
        End If

        ' Remembered only when no settings file is in use, and no password is stored.
        If My.Settings.UseSettingsFile = False Then

            If migrationPack.IsOffice365BasedTarget = False Then
                ' Example: server dc1, user admin, domain CORP and port 389 give
                ' "dc1|admin|CORP|389". The MAPI entry becomes "TargetMAPI (CORP)|" followed by
                ' the account.
                My.Settings.targetCredentials = credsTargetAD.Server + "|" + credsTargetAD.Username + "|" + credsTargetAD.Domain + "|" + credsTargetAD.Port.ToString
                My.Settings.targetMapiCredentials = "TargetMAPI (" + credsTargetAD.Domain + ")|" + credsTargetMapi.Account
            Else
                ' Office 365 is stored with the fixed OFFICE_365 marker followed by the account
                ' name.
                My.Settings.targetCredentials = "OFFICE_365|" & credsTargetOffice365.Account
            End If
            ' Persists the user settings so the next session can pre-fill these fields.
            My.Settings.Save()

        End If

        Me.lbltargetChecks.Visible = False
        ' The only place in this method that sets moveNext to True.
        moveNext = True

        Return True

    End Function


End Class
