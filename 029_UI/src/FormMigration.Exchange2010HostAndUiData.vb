' Supports the migration form in two ways: it picks Exchange 2010-or-later databases and
' PowerShell hosts, and it copies option controls into migrationPack. For auto-provisioning,
' GetListOf2010oRHigherDataBaseServersForAutoProvision filters _Exchange2010Databases, and
' SelectNewRandomDBServerForAutoProvision then draws from that list while avoiding a repeat of
' LastRandomIndex. DoGetExchange2010oRHigherPowerShell discovers servers through the domain
' controller, keeps those whose version matches the selected version text, and stops at the first
' one it can connect to. VerifyMigrationOptions gates the Save methods, which write control values
' into migrationPack.UISettings; SaveExchangeSettingsUIData finishes by running the Exchange 2007
' loaders.
#Region "References"
Imports System.DirectoryServices
Imports MigWiz.UI.Helper.GMM
Imports Infragistics.Win.UltraWinTree
Imports System.Runtime.InteropServices
Imports Ellerix.TORRADORCommon.EllerixADHelperClass.EllerixADHelper
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon
Imports MigWiz.UI.Ad.Browser
Imports System.Drawing.Drawing2D
Imports DevExpress.XtraReports.UI
Imports System.IO
Imports System.Text.RegularExpressions
Imports ADPanel.Helper.ADPanelHelper
Imports ElleRix.UI.ADDS.Panels
Imports MigWiz.UI.Helper.ADPanel
Imports MigWiz.UI.Helper.DirectoryServicesHelper
Imports MigWiz.UI.Helper
Imports Microsoft.Win32
#End Region

Partial Public Class FormMigration
    Inherits System.Windows.Forms.Form
#Region "Form Methods and functions"

    Private Function GetListOf2010oRHigherDataBaseServersForAutoProvision() As List(Of Ex2010Database)

        ' The function name doubles as the result variable, so a new empty list is always returned
        ' and never Nothing.
        GetListOf2010oRHigherDataBaseServersForAutoProvision = New List(Of Ex2010Database)

        ' With no database list loaded yet, callers get an empty list rather than a null
        ' reference.
        If Me._Exchange2010Databases Is Nothing Then
            Return GetListOf2010oRHigherDataBaseServersForAutoProvision
        Else
            With Me._Exchange2010Databases
                For Each db As Ex2010Database In Me._Exchange2010Databases
                    ' Only databases that report themselves usable for automatic selection are
                    ' copied, in their original order.
                    If db.CanBeUsedAsAutoSeletedMailboxDataBase Then
                        GetListOf2010oRHigherDataBaseServersForAutoProvision.Add(db)
                    End If
                Next
            End With
        End If

    End Function

    ''' <summary>
    ''' Picks one database at random from the list, avoiding the index returned by the previous
    ''' call. LastRandomIndex is form state shared by all calls, and -1 means no pick has been made
    ''' yet.
    ''' </summary>
    Private Function SelectNewRandomDBServerForAutoProvision(ByVal ListOfValidServers As List(Of Ex2010Database)) As Ex2010Database


        ' A null list yields Nothing; the caller must check for it before using the result.
        If ListOfValidServers Is Nothing Then
            SelectNewRandomDBServerForAutoProvision = Nothing
            Exit Function
        End If

        ' A single-entry list returns that entry directly and leaves LastRandomIndex unchanged, so
        ' no retry loop can arise from a one-item list.
        If ListOfValidServers.Count = 1 Then
            'Return first and the only one in the list then
            Return ListOfValidServers(0)
        Else
            'Gen random number based on list count and take that object
            Dim rndIndex As Integer = Rnd.Next(0, ListOfValidServers.Count)


            'Check if it is not the same as before and if yes set and return it
            'otherwise recall this Function recursive!
            If LastRandomIndex <> -1 Then
                ' A differing index is recorded and used. For example, with three databases and
                ' LastRandomIndex = 1, a draw of 2 sets LastRandomIndex to 2 and returns the third
                ' database.
                If LastRandomIndex <> rndIndex Then
                    LastRandomIndex = rndIndex
                    Return ListOfValidServers(rndIndex)
                Else
                    ' A repeated index makes the function call itself and draw again. With two or
                    ' more entries, each retry has a chance of a different index, so the recursion
                    ' ends after a number of draws that cannot be fixed in advance.
                    Return SelectNewRandomDBServerForAutoProvision(ListOfValidServers)
                End If
            Else
                'This is the first time so no comparison 
                'at last set and use this one then
                LastRandomIndex = rndIndex
                ' The first pick ever made is stored so that the next call can avoid repeating it.
                Return ListOfValidServers(rndIndex)
            End If

        End If


    End Function


    ''' <summary>
    ''' Copies the jump mailbox's identity into the target environment's jump-mailbox recipient.
    ''' JumpMailbox is late-bound: element 0 must expose a members collection with DisplayName,
    ''' DistinguishedName, LegacyExchangeDN, Alias and Database, and a missing name fails only at
    ''' run time.
    ''' </summary>
    Private Sub doGetJumpProps(ByVal JumpMailbox As Object, ByVal Svr As EX2010Server)
        ' The CAS server is resolved from the AD site of the mailbox's server, looked up in
        ' _Exchange2010Servers, not from the mailbox itself.
        migrationPack.TargetEnvironment.DomainController.Exchange2010OrHigher_JumpMailbox.TargetRecipient.CASServer = Get2010CASServerbySite(Svr.MemberofADSite, _Exchange2010Servers)
        migrationPack.TargetEnvironment.DomainController.Exchange2010OrHigher_JumpMailbox.TargetRecipient.TargetDisplayName = JumpMailbox(0).members("DisplayName").value
        migrationPack.TargetEnvironment.DomainController.Exchange2010OrHigher_JumpMailbox.TargetRecipient.TargetDN = JumpMailbox(0).members("DistinguishedName").value
        ' The server-side fields (DN and ServerName) come from Svr, and the rest come from the
        ' mailbox object.
        migrationPack.TargetEnvironment.DomainController.Exchange2010OrHigher_JumpMailbox.TargetRecipient.TargetExchangeServerDN = Svr.DN
        migrationPack.TargetEnvironment.DomainController.Exchange2010OrHigher_JumpMailbox.TargetRecipient.TargetLegacyExchangeDN = JumpMailbox(0).members("LegacyExchangeDN").value
        migrationPack.TargetEnvironment.DomainController.Exchange2010OrHigher_JumpMailbox.TargetRecipient.TargetMailboxAlias = JumpMailbox(0).members("Alias").value
        migrationPack.TargetEnvironment.DomainController.Exchange2010OrHigher_JumpMailbox.TargetRecipient.TargetMailStore = JumpMailbox(0).members("Database").value
        migrationPack.TargetEnvironment.DomainController.Exchange2010OrHigher_JumpMailbox.TargetRecipient.TargetServerName = Svr.ServerName
    End Sub

    ''' <summary>
    ''' Finds and connects an Exchange 2010-or-later PowerShell host for the target environment, or
    ''' for the source environment when IsSourceEvironment is True. Ex10CheckOK stays unchanged when
    ''' the version text does not match, when no servers are found, or when every Connect fails.
    ''' </summary>
    Private Sub DoGetExchange2010oRHigherPowerShell(ByVal TempDc As EllerixDomainController, ByVal Exinfo As EXOrgInfo, ByRef Ex10CheckOK As Boolean, Optional IsSourceEvironment As Boolean = False)

        Dim ExchangeVersion As String = ""
        ' The version to match comes from the target or source version combo, depending on which
        ' environment is being set up.
        If Not IsSourceEvironment Then
            ExchangeVersion = cbotargetExchangeVersion.Text
        Else
            ExchangeVersion = cboSourceExchangeVersion.Text
        End If

        ' The pattern requires the text to end in 2010, 2013, 2016 or 2019; any other selection
        ' skips discovery entirely.
        If Regex.IsMatch(ExchangeVersion, "201[0369]$") Then
            Dim ExchangeEnvironmentVersion As Integer = CInt(Regex.Match(ExchangeVersion, "[0-9]+").Value)

            ' Server discovery uses the given domain controller's name, port, domain and
            ' credentials, with the port converted from its stored form by CInt.
            Dim Exchange2010ServersInsideSourceDomain As ArrayList = GetExchangeServers(Exinfo, TempDc.DomainControllerName, CInt(TempDc.LdapPort), TempDc.Domain, TempDc.UserName,
                                                                       TempDc.Password)

            'Determine Powershell remote host, quickly ...
            Dim regKey As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Ellerix\Mailbox Migration Manager 6.7\ExchangeServers")
            ' CreateSubKey opens the key or creates it if missing; it is closed straight away
            ' without any values being read or written here.
            If regKey IsNot Nothing Then regKey.Close()
            lblpowershell2010.Visible = True
            ' Refresh repaints the form at once, so the label shows before the blocking discovery
            ' and connection work below.
            Me.Refresh()

            If Not Exchange2010ServersInsideSourceDomain Is Nothing AndAlso Exchange2010ServersInsideSourceDomain.Count <> 0 Then

                For Each srv As EXServerInfo In Exchange2010ServersInsideSourceDomain

                    ' Pre-2010 servers are skipped before any version matching.
                    If srv.ServerIs2010() OrElse srv.ServerIs2013() OrElse srv.ServerIs2016() OrElse srv.ServerIs2019() Then

                        Dim canUseThisExchHost As Boolean = False
                        ' The Case labels are exact strings, so text such as "Exchange 2016"
                        ' passes the pattern above but matches no Case, and no host is connected.
                        Select Case ExchangeVersion

                            Case "Microsoft Exchange 2010"
                                If srv.ServerIs2010() Then
                                    canUseThisExchHost = True
                                End If

                            Case "Microsoft Exchange 2013"
                                If srv.ServerIs2013() Then
                                    canUseThisExchHost = True
                                End If

                            Case "Microsoft Exchange 2016"
                                If srv.ServerIs2016() Then
                                    canUseThisExchHost = True
                                End If

                                'If Exchange 2016 is still on Beta then check the status of registry key
                                If HelperClass.ObtainAppSetting("Exchange2016StillInBeta", HelperClass.AppSettingType.Registry, "Control", False, "") = True Then
                                    If srv.ServerIs2016() Then
                                        canUseThisExchHost = True
                                    End If
                                End If

                            Case "Microsoft Exchange 2019"
                                If srv.ServerIs2019() Then
                                    canUseThisExchHost = True
                                End If

                                'If Exchange 2019 is still on Beta then check the status of registry key
                                If HelperClass.ObtainAppSetting("Exchange2019StillInBeta", HelperClass.AppSettingType.Registry, "Control", False, "") = True Then
                                    If srv.ServerIs2019() Then
                                        canUseThisExchHost = True
                                    End If
                                End If



                        End Select
                        'don't change it to elseif!!!! that structure above has  to run always completely 
                        If canUseThisExchHost Then
                            'Powershell can only be used via the AD discovery method!
                            'connect to Exchagne 2010+ powershell host
                            Try

                                'checks all ip addr and tries to get the        
                                'correct ip addr of the calling exch server
                                'from here then these vars must be set blank
                                'otherwise during second call its fills with previous values
                                Dim serversIPAddress As String = String.Empty
                                ' When several addresses start with the TCP prefix, the last one
                                ' wins. Split takes the text between the first and second colon,
                                ' so "ncacn_ip_tcp:EXCH01" yields "EXCH01".
                                For Each IpAddresses As String In srv.NetworkAddress
                                    If IpAddresses.StartsWith("ncacn_ip_tcp:") Then
                                        serversIPAddress = IpAddresses.Split(":"c)(1)
                                    End If
                                Next

                                ' With no TCP address, the server name is used as the host to
                                ' connect to.
                                If String.IsNullOrEmpty(serversIPAddress) Then
                                    serversIPAddress = srv.ServerName
                                End If

                                ' Ex10CheckOK is only ever set to True, after Connect succeeds, and
                                ' never reset, so the caller must pass it in as False. If Connect
                                ' throws, the remote host and shell helper assigned below are
                                ' cleared while the loop moves on to the next matching server.
                                If Not IsSourceEvironment Then
                                    ' The host is stored before Connect, so the Catch block must
                                    ' clear it again if the connection fails.
                                    migrationPack.TargetEnvironment.DomainController.Exchange2010OrHigher_PowerShellRemoteHost = srv
                                    _Exchange2010OrHigherPowerShellInstance = New PowerShellHelper(serversIPAddress, migrationPack.TargetEnvironment.DomainController.Credentials)
                                    _Exchange2010OrHigherPowerShellInstance.Connect()
                                Else
                                    migrationPack.SourceEnvironment.DomainController.Exchange2010OrHigher_PowerShellRemoteHost = srv
                                    _SourceExchange2010OrHigherPowerShellInstance = New PowerShellHelper(serversIPAddress, migrationPack.SourceEnvironment.DomainController.Credentials)
                                    _SourceExchange2010OrHigherPowerShellInstance.Connect()
                                End If

                                ' The first server that connects ends the whole method; any
                                ' matching servers after it are never tried.
                                Ex10CheckOK = True
                                Exit Sub

                            Catch ex As Exception

                                ' A failed connection is appended to UnhandledExceptions.txt in
                                ' the application folder with a sortable timestamp. "Ellerix" in
                                ' the stack trace is replaced case-insensitively.
                                File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt",
                                                   DateAndTime.Now.ToString("s") & ":: " _
                                                   & Process.GetCurrentProcess.ProcessName & " - Current Method: " _
                                                   & "FormMigration.FrmMig_Load" & vbNewLine &
                                                   vbTab & ex.Message & vbNewLine & Replace(ex.StackTrace, "Ellerix", "Application", 1, -1, CompareMethod.Text) _
                                                   & vbNewLine & vbNewLine)

                                ' Clearing both fields means that, after the loop, the host and
                                ' helper are set only if their Connect succeeded.
                                If Not IsSourceEvironment Then
                                    migrationPack.TargetEnvironment.DomainController.Exchange2010OrHigher_PowerShellRemoteHost = Nothing
                                    _Exchange2010OrHigherPowerShellInstance = Nothing
                                Else
                                    migrationPack.SourceEnvironment.DomainController.Exchange2010OrHigher_PowerShellRemoteHost = Nothing
                                    _SourceExchange2010OrHigherPowerShellInstance = Nothing
                                End If


                            End Try
                        End If
                    End If
                Next

            End If

        End If
    End Sub
    ''' <summary>
    ''' Returns True only when every check passes. Each Exit Function returns the default False,
    ''' whichever MsgBox button is clicked.
    ''' </summary>
    Private Function VerifyMigrationOptions() As Boolean
        Dim MigDate As Date = cboMigStartDate.Value
        Dim MigTime As Date = cboMigStarttime.Value
        ' The time check runs only when both pickers are enabled and the chosen date is today;
        ' other dates are not compared here.
        If cboMigStartDate.Enabled And cboMigStarttime.Enabled Then
            If Date.Compare(MigDate.Date, Date.Now.Date) = 0 Then

                ' The chosen time is compared with the current time field by field. For example,
                ' at 14:30:10 a start of 14:29:59 fails on the minute test, because the hours are
                ' equal and 29 < 30.
                If MigTime.Hour < Date.Now.Hour Then
                    MsgBox(EnumAndConstant.TimePassed, MsgBoxStyle.OkCancel, "Migration Option")
                    Exit Function
                ElseIf MigTime.Hour = Date.Now.Hour And MigTime.Minute < Date.Now.Minute Then
                    MsgBox(EnumAndConstant.TimePassed, MsgBoxStyle.OkCancel, "Migration Option")
                    Exit Function
                ElseIf MigTime.Hour = Date.Now.Hour And MigTime.Minute = Date.Now.Minute And MigTime.Second < Date.Now.Second Then
                    MsgBox(EnumAndConstant.TimePassed, MsgBoxStyle.OkCancel, "Migration Option")
                    Exit Function
                End If
            End If
        End If

        ' A concurrency limit of zero or less would let no migration process run, so saving is
        ' refused.
        If TotalMigrationProcesses.Value <= 0 Then
            MsgBox("The value for total number of concurrent users cannot be less then 1. Please return to the performance tab and adjust the concurrency maximum value.", MsgBoxStyle.Exclamation, "Concurrency maximum on the performance tab is zero")

            Return False
        End If

        ' An associated external account needs a domain controller for the remote account domain;
        ' the check uses the stored settings, not a control.
        If ChkUseExistingAssocAccount.Checked AndAlso migrationPack.UISettings.UIMigrationOptions.AssociatedExternalAccountDomainInfo.DomainController Is Nothing Then
            MsgBox("You must specify a domain controller and credentials for the remote account domain when the 'Use existing associated account on source object - not the windows account hosting the mailbox.' option is enabled.", MsgBoxStyle.Exclamation, "credentials not provided")

            Return False
        End If

        ' Enabled notifications with an empty recipient list are refused; a disabled checkbox
        ' skips the check whatever the list holds.
        If ChkSendNotications.Checked AndAlso _listOfEmailAddressesToSendTo.Count = 0 Then
            MsgBox("You have enabled email Notification Settings, however, you have not specified any SMTP addresses to send notifications to. Please disabled this feature or add at least one SMTP address to the list.", MsgBoxStyle.Exclamation, "Missing SMTP addresses")

            Return False
        End If

        Return True
    End Function
    ''' <summary>
    ''' Copies the data-migration controls into UIDataMigrationOptions and the background-migrator
    ''' flag into migrationPack.
    ''' </summary>
    Private Sub SaveDataMigrationSettingsUIData()
        migrationPack.UISettings.UIDataMigrationOptions.MigrateMailboxFoldersAndData = chkMigFoldersAndData.Checked
        migrationPack.UISettings.UIDataMigrationOptions.MigrateMailboxRules = chkMigRules.Checked
        migrationPack.UISettings.UIDataMigrationOptions.MigrateAndTranslateMailboxDelegates = chkMigDelegates.Checked
        migrationPack.UISettings.UIDataMigrationOptions.MigrateAndTranslateSendOnBehalfRights = chkMigSendOnBehalfOF.Checked

        migrationPack.UISettings.UIDataMigrationOptions.DoNotMigrateOverMsgSize = chkDoNotMigOverMSGSize.Checked
        ' The size and day limits are stored even when their checkboxes are off; the Do-Not flags
        ' decide whether they apply.
        migrationPack.UISettings.UIDataMigrationOptions.RestrictedMessagesSize = txtMessageSize.Value
        migrationPack.UISettings.UIDataMigrationOptions.DoNotMigrateMsgOverDays = chkDoNotMigOverMSGDays.Checked
        migrationPack.UISettings.UIDataMigrationOptions.RestrictedMessagesLifeDays = txtMessageDays.Value

        migrationPack.UseBackgroundMigrator = chkUseBackgroundMigrator.Checked
    End Sub
    ''' <summary>
    ''' Stores the display-attribute flag and the logon-script and profile-path values from their
    ''' option controls.
    ''' </summary>
    Private Sub SaveActiveDirectorySettingsUIData()
        migrationPack.UISettings.UITargetProperties.ActiveDirectorySettings.AccountOptions.MigrateDisplayAttributes = chkMigADDisplayProps.Checked

        migrationPack.UISettings.UITargetProperties.ActiveDirectorySettings.UserADProfileOptions.LogOnScript = txtLoginScript.OptionValue
        migrationPack.UISettings.UITargetProperties.ActiveDirectorySettings.UserADProfileOptions.ProfilePath = txtProfilePath.OptionValue

    End Sub
    ''' <summary>
    ''' Copies the general Exchange limits and protocol options into GeneralSettings, then fills the
    ''' Exchange 2007 properties. Each option set read here must have a checked item, or the
    ''' DataValue access fails.
    ''' </summary>
    Private Sub SaveExchangeSettingsUIData()

        migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.SendingMessageSizeLimit.UISetting = CInt(SendingMessageSizeLimitOption.CheckedItem.DataValue)
        ' Sending and receiving limits test the radio position (index 2), while recipient and
        ' storage limits test the stored value against UISizeLimitOption.Custom. Reordering items
        ' or changing DataValues therefore affects the two pairs differently.
        If SendingMessageSizeLimitOption.CheckedIndex = 2 Then
            migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.SendingMessageSizeLimit.Maximum = txtMessageSizeLimit.Value
        Else
            ' Any non-custom choice clears the maximum, so a stale custom value is not saved with
            ' a preset setting.
            migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.SendingMessageSizeLimit.Maximum = Nothing
        End If


        migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.ReceivingMessageSizeLimit.UISetting = CInt(ReceivingMessageSizeLimit.CheckedItem.DataValue)
        If ReceivingMessageSizeLimit.CheckedIndex = 2 Then
            migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.ReceivingMessageSizeLimit.Maximum = txtReceivingMessageSizeLimit.Value
        Else
            migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.ReceivingMessageSizeLimit.Maximum = Nothing
        End If

        migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.RecipientLimit.UISetting = CInt(ExchangeRecipientLimit.CheckedItem.DataValue)
        ' Here the maximum is kept only when the stored setting is Custom (the third option).
        If migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.RecipientLimit.UISetting = UISizeLimitOption.Custom Then
            migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.RecipientLimit.Maximum = txtReceipientLimit.Value
        Else
            migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.RecipientLimit.Maximum = Nothing
        End If

        ' The storage setting is stored first, so the test below reads the converted DataValue.
        migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.StorageLimits.UISetting = CInt(ExchangeStorageLimits.CheckedItem.DataValue)
        If migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.StorageLimits.UISetting = UISizeLimitOption.Custom Then
            migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.StorageLimits.IssueWarning = chkIssueWarningatKB.Checked
            migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.StorageLimits.IssueWarningAtKB = txtIssueWarningAtKB.Value
            migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.StorageLimits.ProhibitSend = chkProhibitSendAtKB.Checked
            migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.StorageLimits.ProhibitSendAtKB = txtProhibitSendAtKB.Value
            migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.StorageLimits.ProhibitSendAndReceive = chkProhibitSendnRreceiveAtKB.Checked
            migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.StorageLimits.ProhibitSendAndReceiveAtKB = txtProhibitSendnRreceiveAtKB.Value
        Else
            ' Non-custom storage settings reset all three flags to False and all three thresholds
            ' to 0.
            migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.StorageLimits.IssueWarning = False
            migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.StorageLimits.IssueWarningAtKB = 0
            migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.StorageLimits.ProhibitSend = False
            migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.StorageLimits.ProhibitSendAtKB = 0
            migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.StorageLimits.ProhibitSendAndReceive = False
            migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.StorageLimits.ProhibitSendAndReceiveAtKB = 0
        End If


        ' Each of these settings takes the checked item's DataValue, converted to Integer, as its
        ' stored option code.
        migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.HideFromExchangeAddressList = CInt(HideFromAddressBook.CheckedItem.DataValue)
        migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.DowngradeHighPriorityMailBound = CInt(DownGradeX400.CheckedItem.DataValue)
        migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.SetOWAAccess = CInt(SetOutlookWebAccess.CheckedItem.DataValue)
        migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.SetOutlookAnywhere = CInt(optsOA.CheckedItem.DataValue)
        migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.SetMapiAccess = CInt(optsMAPIAccess.CheckedItem.DataValue)
        migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.SetEASAccess = CInt(optsEAS.CheckedItem.DataValue)
        migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.SetPOP3Access = CInt(optsPOP3.CheckedItem.DataValue)
        migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.SetIMAP4Access = CInt(optsIMAP4.CheckedItem.DataValue)

        ' Saving Exchange settings also fills the Exchange 2007 properties, so callers need not
        ' invoke the loaders themselves.
        LoadExchange2007SettingsObject()
    End Sub
    ''' <summary>
    ''' Stores the out-of-office flag, then runs the UM, ActiveSync and MRM loaders in turn; each
    ''' writes its own sub-object of Exchange2007RelatedProperties.
    ''' </summary>
    Private Sub LoadExchange2007SettingsObject()
        migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExternalOutOfOfficeMessagesAllowed = chkDonotAllowOutOfOfficeMessage.Checked
        LoadExchange2007UMSettingsObject()
        LoadExchange2007ActiveSyncSettingsObject()
        LoadExchange2007MRMSettingsObject()
    End Sub
    ''' <summary>
    ''' Copies the UM checkboxes, phone-value source, extension generation and UM mailbox policy
    ''' into ExchangeUMOptions.
    ''' </summary>
    Private Sub LoadExchange2007UMSettingsObject()
        migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeUMOptions.DisableMigratedUsersForUM = chkDisableUMUsers.Checked
        migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeUMOptions.EnableMigratedUsersForUM = chkEnableUMUsers.Checked
        migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeUMOptions.AssignMailboxExtensions = chkAssignUMMailboxExtension.Checked


        ' Index 0 or 1 sets its own flag to True and clears the other. Any other index
        ' leaves both as they were.
        If rdoUMPhoneValue.CheckedIndex = 0 Then
            migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeUMOptions.UsePhoneValueFromSourceBusinessField = True
            migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeUMOptions.UsePhoneValueFromTargetBusinessField = False
        ElseIf rdoUMPhoneValue.CheckedIndex = 1 Then
            migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeUMOptions.UsePhoneValueFromTargetBusinessField = True
            migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeUMOptions.UsePhoneValueFromSourceBusinessField = False
        End If

        migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeUMOptions.GenerateMailboxExtensions = chkGenerateUMExtension.Checked

        ' The base extension number is stored as an Integer converted from the editor value by
        ' CInt.
        migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeUMOptions.BaseNumbersForExtensions = CInt(txtUMExtension.Value)
        migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeUMOptions.LogAssignedExtensions = chkExtensionLogFile.Checked
        migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeUMOptions.UMMailboxPolicy = CStr(txtUMMailBoxPolicy.Value)
        ' The policy object travels in the text box's Tag; Nothing stays Nothing, but any object
        ' other than ExUMmBxPolicy raises an InvalidCastException.
        migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeUMOptions.UMMailboxPolicyObject = CType(txtUMMailBoxPolicy.Tag, ExUMmBxPolicy)
    End Sub
    ''' <summary>
    ''' Stores the ActiveSync enable and disable flags, the policy-assignment flag, and the policy
    ''' name and object.
    ''' </summary>
    Private Sub LoadExchange2007ActiveSyncSettingsObject()
        migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeActiveSyncOptions.DisableActiveSyncSupportForTarget = chkDisableActiveSyncSupport.Checked
        migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeActiveSyncOptions.EnableActiveSyncSupportForTarget = chkEnableActiveSyncSupport.Checked
        migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeActiveSyncOptions.AssignMailboxPolicy = chkAssignActiveSyncMailboxPolicy.Checked
        migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeActiveSyncOptions.ActiveMailboxPolicy = CStr(txtActiveSyncMailboxPolicy.Value)
        ' As with UM, the Tag must hold an ExActiveSyncPolicy or Nothing for this cast to succeed.
        migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeActiveSyncOptions.ActiveSynchMailboxPolicyObject = CType(txtActiveSyncMailboxPolicy.Tag, ExActiveSyncPolicy)
    End Sub
    ''' <summary>
    ''' Stores the MRM enable and disable flags with the policy name and object.
    ''' </summary>
    Private Sub LoadExchange2007MRMSettingsObject()
        migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.MrmOptions.DisableMrmForAllRecipients = chkDisableMRMMailboxPolicy.Checked
        migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.MrmOptions.EnableMrmForAllRecipients = chkEnableMRMMailboxPolicy.Checked
        migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.MrmOptions.MrmPolicy = CStr(txtMRMMailboxPolicy.Value)
        ' The Tag must hold an ExMgmtPolicy or Nothing; any other object makes the cast throw.
        migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.MrmOptions.MrMPolicyObject = CType(txtMRMMailboxPolicy.Tag, ExMgmtPolicy)
    End Sub

#End Region


End Class
