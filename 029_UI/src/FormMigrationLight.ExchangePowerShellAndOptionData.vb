' Partial form code that prepares an Exchange 2010-or-higher migration: it opens a remote
' PowerShell session, chooses mailbox databases for auto provisioning, validates the migration
' options and copies the option controls into migrationPack.UISettings.
' DoGetExchange2010oRHigherPowerShell lists the organisation's Exchange servers and connects to
' the first one that matches the chosen version, for either the source or the target side.
' GetListOf2010oRHigherDataBaseServersForAutoProvision and SelectNewRandomDBServerForAutoProvision
' work as a pair: the first filters _Exchange2010Databases and the second picks from that list.
' The random pick is remembered in LastRandomIndex so that two picks in a row differ.
' SaveExchangeSettingsUIData runs LoadExchange2007SettingsObject last, so one call also fills the
' UM, ActiveSync and MRM sub-objects.
Option Strict Off
Option Explicit On
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Text
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon.EllerixADHelperClass
Imports Ellerix.TORRADORCommon
Imports System.Security.Permissions
Imports Ellerix.Common
Imports System.Reflection
Imports Ellerix.TORRADORCommon.EnumAndConstant


Partial Public Class FormMigrationLight
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' Keeps only the databases whose CanBeUsedAsAutoSeletedMailboxDataBase flag is set, in
        ''' their original order. Callers can iterate the result without a null check, because a
        ''' Nothing _Exchange2010Databases gives an empty list rather than Nothing.
        ''' </summary>
        Private Function GetListOf2010oRHigherDataBaseServersForAutoProvision() As List(Of EllerixADHelper.Ex2010Database)
            Dim retList As New List(Of EllerixADHelper.Ex2010Database)
            If _Exchange2010Databases IsNot Nothing Then
                For Each item In _Exchange2010Databases
                    If item.CanBeUsedAsAutoSeletedMailboxDataBase Then
                        retList.Add(item)
                    End If
                Next
            End If
            ' May be empty when the field is Nothing or no database qualifies.
            Return retList
        End Function

        ''' <summary>
        ''' A Nothing list gives Nothing. A one-entry list returns that entry and leaves
        ''' LastRandomIndex untouched. Longer lists draw an index with Rnd.Next(0, Count) and
        ''' compare it with LastRandomIndex, which is shared across calls and holds -1 before the
        ''' first pick. A repeat of the previous index causes a recursive redraw, so consecutive
        ''' picks always land on different entries.
        ''' </summary>
        Private Function SelectNewRandomDBServerForAutoProvision(ByVal ListOfValidServers As List(Of EllerixADHelper.Ex2010Database)) As EllerixADHelper.Ex2010Database
            If ListOfValidServers Is Nothing Then
                Return Nothing
            ElseIf ListOfValidServers.Count = 1 Then
                Return ListOfValidServers(0)
            Else
                Dim retVal As EllerixADHelper.Ex2010Database
                ' Example: with three databases and LastRandomIndex at 1, a draw of 1 recurses,
                ' and a following draw of 2 returns entry 2 and stores 2.
                Dim Index = Rnd.Next(0, ListOfValidServers.Count)
                ' A value of -1 means no earlier pick exists, so any drawn index is accepted.
                If LastRandomIndex <> -1 Then
                    If LastRandomIndex <> Index Then
                        LastRandomIndex = Index
                        retVal = ListOfValidServers(Index)
                    Else
                        ' The recursion is what enforces the no-repeat rule. It only ends once the
                        ' draw differs from LastRandomIndex, which requires at least two entries;
                        ' the one-entry case is handled above.
                        retVal = SelectNewRandomDBServerForAutoProvision(ListOfValidServers)
                    End If
                Else
                    ' The first pick is stored so the next call can avoid repeating it.
                    LastRandomIndex = Index
                    retVal = ListOfValidServers(Index)
                End If
                Return retVal
            End If
        End Function

        ''' <summary>
        ''' Copies the jump mailbox identity into migrationPack's target-side
        ''' Exchange2010OrHigher_JumpMailbox.TargetRecipient. The name, DN, legacy DN, alias and
        ''' database come from the first element of JumpMailbox; server fields come from Svr.
        ''' JumpMailbox is late bound (Option Strict Off), so each property is read by name through
        ''' members(...).value. The call fails at run time if the object has no element 0 or lacks
        ''' one of these member names.
        ''' </summary>
        Private Sub doGetJumpProps(ByVal JumpMailbox As Object, ByVal Svr As EllerixADHelper.EX2010Server)
            ' The CAS server is the one that Get2010CASServerbySite returns for Svr's Active
            ' Directory site from the _Exchange2010Servers list, so it depends on that list being
            ' loaded first.
            migrationPack.TargetEnvironment.DomainController.Exchange2010OrHigher_JumpMailbox.TargetRecipient.CASServer = EllerixADHelper.Get2010CASServerbySite(Svr.MemberofADSite, _Exchange2010Servers)
            migrationPack.TargetEnvironment.DomainController.Exchange2010OrHigher_JumpMailbox.TargetRecipient.TargetDisplayName = JumpMailbox(0).members("DisplayName").value
            migrationPack.TargetEnvironment.DomainController.Exchange2010OrHigher_JumpMailbox.TargetRecipient.TargetDN = JumpMailbox(0).members("DistinguishedName").value
            migrationPack.TargetEnvironment.DomainController.Exchange2010OrHigher_JumpMailbox.TargetRecipient.TargetExchangeServerDN = Svr.DN
            migrationPack.TargetEnvironment.DomainController.Exchange2010OrHigher_JumpMailbox.TargetRecipient.TargetLegacyExchangeDN = JumpMailbox(0).members("LegacyExchangeDN").value
            migrationPack.TargetEnvironment.DomainController.Exchange2010OrHigher_JumpMailbox.TargetRecipient.TargetMailboxAlias = JumpMailbox(0).members("Alias").value
            migrationPack.TargetEnvironment.DomainController.Exchange2010OrHigher_JumpMailbox.TargetRecipient.TargetMailStore = JumpMailbox(0).members("Database").value
            migrationPack.TargetEnvironment.DomainController.Exchange2010OrHigher_JumpMailbox.TargetRecipient.TargetServerName = Svr.ServerName
        End Sub

        ''' <summary>
        ''' Connects a remote PowerShell session for the target side, or for the source side when
        ''' IsSourceEvironment is True. The version is read from the matching combo box. Ex10CheckOK
        ''' is ByRef and is only ever set to True, so the caller should pass False in and read it
        ''' afterwards to learn whether any server connected.
        ''' </summary>
        Private Sub DoGetExchange2010oRHigherPowerShell(ByVal TempDc As EllerixDomainController, ByVal Exinfo As EllerixADHelper.EXOrgInfo, ByRef Ex10CheckOK As Boolean, Optional ByVal IsSourceEvironment As Boolean = False)

            Dim Ex2010OrHiger As String = ""
            If IsSourceEvironment = False Then
                Ex2010OrHiger = cbotargetExchangeVersion.Text
            Else
                Ex2010OrHiger = cboSourceExchangeVersion.Text
            End If

            ' Only text ending in 2010, 2013, 2016 or 2019 goes any further. For any other version
            ' the method does nothing, and Ex10CheckOK keeps its incoming value.
            If System.Text.RegularExpressions.Regex.IsMatch(Ex2010OrHiger, "201[0369]$") Then
                Dim Ver As Integer = System.Text.RegularExpressions.Regex.Match(Ex2010OrHiger, "[0-9]+").Value
                ' The server list is read through the given domain controller's name, LDAP path
                ' value, domain and credentials. A Nothing or empty result skips the connection
                ' loop below.
                Dim Exservers As ArrayList = EllerixADHelper.GetExchangeServers(Exinfo, TempDc.DomainControllerName, CInt(TempDc.LDAPPath), TempDc.Domain, TempDc.UserName, TempDc.Password)
                Dim dummy As Microsoft.Win32.RegistryKey
                ' CreateSubKey opens the key under HKEY_CURRENT_USER, or creates it if absent. The
                ' handle is closed at once, so only the key's existence is affected.
                dummy = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Ellerix\Mailbox Migration Manager 6.7\ExchangeServers")
                If dummy IsNot Nothing Then dummy.Close()
                ' Showing the label and calling Refresh repaints the form before the blocking
                ' connection loop starts; without the Refresh the label might not appear until the
                ' loop has finished.
                lblpowershell2010.Visible = True
                Me.Refresh()
                If Exservers IsNot Nothing AndAlso Exservers.Count <> 0 Then
                    For Each item As EllerixADHelper.EXServerInfo In Exservers
                        ' Servers older than 2010 are skipped before the exact version comparison.
                        If (item.ServerIs2010 OrElse item.ServerIs2013 OrElse item.ServerIs2016 OrElse item.ServerIs2019) Then
                            Dim okToAdd As Boolean = False
                            ' The comparison is against the exact combo text. Text that passes the
                            ' regex but is not one of these four strings leaves okToAdd False for
                            ' every server.
                            Select Case Ex2010OrHiger
                                Case "Microsoft Exchange 2010"
                                    If (item.ServerIs2010) Then okToAdd = True
                                Case "Microsoft Exchange 2013"
                                    If (item.ServerIs2013) Then okToAdd = True
                                Case "Microsoft Exchange 2016"
                                    If (item.ServerIs2016) Then okToAdd = True
                                    If HelperClass.ObtainAppSetting("Exchange2016StillInBeta") = True AndAlso item.ServerIs2016 Then okToAdd = True
                                Case "Microsoft Exchange 2019"
                                    If (item.ServerIs2019) Then okToAdd = True
                                    If HelperClass.ObtainAppSetting("Exchange2019StillInBeta") = True AndAlso item.ServerIs2019 Then okToAdd = True
                            End Select
                            ' The Try covers one server. A failure there is logged, and the loop
                            ' moves on to the next matching server.
                            If okToAdd = True Then
                                Try
                                    Dim SvrFqdn As String = ""
                                    Dim Credentials As Object() = {String.Empty, New Object()}
                                    ' The FQDN is the text after the first colon of a
                                    ' "ncacn_ip_tcp:" network address. For example,
                                    ' "ncacn_ip_tcp:host.example.local" gives
                                    ' "host.example.local". The loop does not stop early, so the
                                    ' last such entry wins.
                                    For Each strCreds As String In item.NetworkAddress()
                                        If strCreds.StartsWith("ncacn_ip_tcp:") Then SvrFqdn = strCreds.Split(":"c)(1)
                                    Next
                                    ' When no TCP address is found, the plain server name is used
                                    ' as the host.
                                    If String.IsNullOrEmpty(SvrFqdn) Then SvrFqdn = item.ServerName
                                    ' Each side has its own PowerShell instance field and uses the
                                    ' credentials of its own migrationPack environment. A success
                                    ' on one side leaves the other side's instance as it was.
                                    If IsSourceEvironment = False Then
                                        _Exchange2010OrHigherPowerShellInstance = New PowerShellHelper(SvrFqdn, migrationPack.TargetEnvironment.DomainController.Credentials)
                                        _Exchange2010OrHigherPowerShellInstance.Connect()
                                        migrationPack.TargetEnvironment.DomainController.Exchange2010OrHigher_PowerShellRemoteHost = item
                                    Else
                                        _SourceExchange2010OrHigherPowerShellInstance = New PowerShellHelper(SvrFqdn, migrationPack.SourceEnvironment.DomainController.Credentials)
                                        _SourceExchange2010OrHigherPowerShellInstance.Connect()
                                        migrationPack.SourceEnvironment.DomainController.Exchange2010OrHigher_PowerShellRemoteHost = item
                                    End If
                                    ' Set to True only after Connect succeeds. This is the only
                                    ' assignment, so otherwise the caller's value is left as
                                    ' passed in.
                                    Ex10CheckOK = True
                                    ' The first server that connects ends the search. A failure
                                    ' drops into the Catch, and the loop goes on to the next
                                    ' matching server. The remote host field is assigned only
                                    ' after Connect succeeds.
                                    Exit For
                                Catch ex As Exception
                                    ' The failure is appended to UnhandledExceptions.txt in the
                                    ' application folder with a sortable timestamp. "Ellerix" in
                                    ' the stack trace is replaced by "Application", ignoring case.
                                    IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & _
                                    System.Diagnostics.Process.GetCurrentProcess.ProcessName & " - Current Method: FormMigration.FrmMig_Load" & ControlChars.NewLine & ControlChars.Tab & _
                                    ex.Message & ControlChars.NewLine & Replace(ex.StackTrace, "Ellerix", "Application", , , vbTextCompare) & ControlChars.NewLine & ControlChars.NewLine)
                                End Try
                            End If
                        End If
                    Next
                End If
            End If


        End Sub

        ''' <summary>
        ''' Returns False at the first failed check, after showing a message, and True only when
        ''' every check passes. The MsgBox result is ignored, so OK and Cancel both end in False.
        ''' </summary>
        Private Function VerifyMigrationOptions() As Boolean
            ' d supplies only the date and T supplies only the time of day. The two pickers are
            ' compared against the clock separately.
            Dim d As DateTime = cboMigStartDate.Value
            Dim T As DateTime = cboMigStarttime.Value

            'enabled date and time values
            Dim DateEnabled As Boolean = cboMigStartDate.Enabled
            Dim TimeEnabled As Boolean = cboMigStarttime.Enabled

            'if dates are enabled means check if time has passed better say alert the user
            If DateEnabled And TimeEnabled Then
                'if time selected is today
                If d.Date = DateTime.Now.Date Then 'using date from date time picker make sure today
                    ' also confirmed today means check the time and alert the user if time has passed
                    If T.Hour < DateTime.Now.Hour Then
                        MsgBox(EnumAndConstant.TimePassed, MsgBoxStyle.OkCancel, "Migration Option")
                        Return False
                    End If
                    'ok hour equal current time check minutes
                    If T.Hour = DateTime.Now.Hour And T.Minute < DateTime.Now.Minute Then
                        MsgBox(EnumAndConstant.TimePassed, MsgBoxStyle.OkCancel, "Migration Option")
                        Return False
                    End If
                    'ok hour and minutes equal checks seconds
                    If T.Hour = DateTime.Now.Hour And T.Minute = DateTime.Now.Minute And T.Second < DateTime.Now.Second Then
                        MsgBox(EnumAndConstant.TimePassed, MsgBoxStyle.OkCancel, "Migration Option")
                        Return False
                    End If
                End If
            End If

            ' The concurrency control must be at least 1; zero or a negative value is rejected
            ' before the notification check runs.
            If TotalMigrationProcesses.Value <= CDec(0) Then
                MsgBox("The value for total number of concurrent users cannot be less then 1. Please return to the performance tab and adjust the concurrency maximum value.", MsgBoxStyle.Exclamation, "Concurrency maximum on the performance tab is zero")
                Return False
            End If

            ' With notifications turned on, the address list must hold at least one entry.
            If ChkSendNotications.Checked = True Then
                If _listOfEmailAddressesToSendTo.Count = 0 Then
                    MsgBox("You have enabled email Notification Settings, however, you have not specified any SMTP addresses to send notifications to. Please disabled this feature or add at least one SMTP address to the list.", MsgBoxStyle.Exclamation, "Missing SMTP addresses")
                    Return False
                End If
            End If

            Return True

        End Function


        ''' <summary>
        ''' Copies the data migration check boxes and limits into UIDataMigrationOptions, plus the
        ''' background migrator flag on migrationPack itself. The size and day limits are stored
        ''' even when their check boxes are cleared, so readers must check the Do-Not-Migrate flags
        ''' before using them.
        ''' </summary>
        Private Sub SaveDataMigrationSettingsUIData()

            migrationPack.UISettings.UIDataMigrationOptions.MigrateMailboxFoldersAndData = chkMigFoldersAndData.Checked
            migrationPack.UISettings.UIDataMigrationOptions.MigrateMailboxRules = chkMigRules.Checked
            migrationPack.UISettings.UIDataMigrationOptions.MigrateAndTranslateMailboxDelegates = chkMigDelegates.Checked
            migrationPack.UISettings.UIDataMigrationOptions.MigrateAndTranslateSendOnBehalfRights = chkMigSendOnBehalfOF.Checked
            migrationPack.UISettings.UIDataMigrationOptions.DoNotMigrateOverMsgSize = chkDoNotMigOverMSGSize.Checked
            migrationPack.UISettings.UIDataMigrationOptions.RestrictedMessagesSize = txtMessageSize.Value
            migrationPack.UISettings.UIDataMigrationOptions.DoNotMigrateMsgOverDays = chkDoNotMigOverMSGDays.Checked
            ' CInt converts the day control's value to the integer the property holds.
            migrationPack.UISettings.UIDataMigrationOptions.RestrictedMessagesLifeDays = CInt(txtMessageDays.Value)
            ' make sure the check box value of use background migrator is saved 
            migrationPack.UseBackgroundMigrator = chkUseBackgroundMigrator.Checked
        End Sub

        ''' <summary>
        ''' Stores the display attribute choice and the logon script and profile path. The path
        ''' values come from the controls' OptionValue rather than their text.
        ''' </summary>
        Private Sub SaveActiveDirectorySettingsUIData()
            migrationPack.UISettings.UITargetProperties.ActiveDirectorySettings.AccountOptions.MigrateDisplayAttributes = chkMigADDisplayProps.Checked
            migrationPack.UISettings.UITargetProperties.ActiveDirectorySettings.UserADProfileOptions.LogOnScript = txtLoginScript.OptionValue
            migrationPack.UISettings.UITargetProperties.ActiveDirectorySettings.UserADProfileOptions.ProfilePath = txtProfilePath.OptionValue
        End Sub

        ''' <summary>
        ''' For each limit, UISetting is the integer DataValue of the checked option. Maximum keeps
        ''' the typed value only for the maximum option and is zeroed otherwise, so a number left
        ''' over in a hidden text box is never saved.
        ''' </summary>
        Private Sub SaveExchangeSettingsUIData()
            migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.SendingMessageSizeLimit.UISetting = CInt(SendingMessageSizeLimitOption.CheckedItem.DataValue)
            ' Sending and receiving pick out the maximum option by its position (CheckedIndex 2).
            ' The recipient and storage limits below compare the stored UISetting with
            ' UISizeLimitOption.Maximum instead.
            If SendingMessageSizeLimitOption.CheckedIndex = 2 Then
                migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.SendingMessageSizeLimit.Maximum = txtMessageSizeLimit.Value
            Else
                migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.SendingMessageSizeLimit.Maximum = 0
            End If

            migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.ReceivingMessageSizeLimit.UISetting = CInt(ReceivingMessageSizeLimit.CheckedItem.DataValue)
            If ReceivingMessageSizeLimit.CheckedIndex = 2 Then
                migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.ReceivingMessageSizeLimit.Maximum = txtReceivingMessageSizeLimit.Value
            Else
                migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.ReceivingMessageSizeLimit.Maximum = 0
            End If

            migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.RecipientLimit.UISetting = CInt(ExchangeRecipientLimit.CheckedItem.DataValue)
            If migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.RecipientLimit.UISetting = UISizeLimitOption.Maximum Then
                migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.RecipientLimit.Maximum = txtReceipientLimit.Value
            Else
                migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.RecipientLimit.Maximum = 0
            End If

            migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.StorageLimits.UISetting = CInt(ExchangeStorageLimits.CheckedItem.DataValue)
            ' When storage limits are set to maximum, the three warning and prohibit flags are
            ' copied with their KB thresholds. Any other setting clears all three flags to False
            ' and their thresholds to 0.
            If migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.StorageLimits.UISetting = UISizeLimitOption.Maximum Then
                migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.StorageLimits.IssueWarning = chkIssueWarningatKB.Checked
                migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.StorageLimits.IssueWarningAtKB = txtIssueWarningAtKB.Value

                migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.StorageLimits.ProhibitSend = chkProhibitSendAtKB.Checked
                migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.StorageLimits.ProhibitSendAtKB = txtProhibitSendAtKB.Value

                migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.StorageLimits.ProhibitSendAndReceive = chkProhibitSendnRreceiveAtKB.Checked
                migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.StorageLimits.ProhibitSendAndReceiveAtKB = txtProhibitSendnRreceiveAtKB.Value
            Else
                migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.StorageLimits.IssueWarning = False
                migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.StorageLimits.IssueWarningAtKB = 0

                migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.StorageLimits.ProhibitSend = False
                migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.StorageLimits.ProhibitSendAtKB = 0

                migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.StorageLimits.ProhibitSendAndReceive = False
                migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.StorageLimits.ProhibitSendAndReceiveAtKB = 0
            End If

            ' Address list, X.400 priority and protocol access settings are stored as the integer
            ' DataValue of each group's checked option.
            migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.HideFromExchangeAddressList = CInt(HideFromAddressBook.CheckedItem.DataValue)
            migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.DowngradeHighPriorityMailBound = CInt(DownGradeX400.CheckedItem.DataValue)
            migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.SetOWAAccess = CInt(SetOutlookWebAccess.CheckedItem.DataValue)
            migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.SetOutlookAnywhere = CInt(optsOA.CheckedItem.DataValue)
            migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.SetMapiAccess = CInt(optsMAPIAccess.CheckedItem.DataValue)
            migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.SetEASAccess = CInt(optsEAS.CheckedItem.DataValue)
            migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.SetPOP3Access = CInt(optsPOP3.CheckedItem.DataValue)
            migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.SetIMAP4Access = CInt(optsIMAP4.CheckedItem.DataValue)

            ' Running this call last means one call to SaveExchangeSettingsUIData also fills the
            ' Exchange2007RelatedProperties sub-objects.
            LoadExchange2007SettingsObject()
        End Sub

        ''' <summary>
        ''' Stores the out-of-office flag, then fills the UM, ActiveSync and MRM option objects in
        ''' that order. Each loader writes a separate sub-object, so their order does not change the
        ''' result.
        ''' </summary>
        Private Sub LoadExchange2007SettingsObject()
            migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExternalOutOfOfficeMessagesAllowed = chkDonotAllowOutOfOfficeMessage.Checked
            LoadExchange2007UMSettingsObject()
            LoadExchange2007ActiveSyncSettingsObject()
            LoadExchange2007MRMSettingsObject()
        End Sub

        ''' <summary>
        ''' Copies the unified messaging choices into ExchangeUMOptions: the enable and disable
        ''' flags, how extensions are assigned or generated, the phone value source and the mailbox
        ''' policy.
        ''' </summary>
        Private Sub LoadExchange2007UMSettingsObject()
            migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeUMOptions.DisableMigratedUsersForUM = chkDisableUMUsers.Checked
            migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeUMOptions.EnableMigratedUsersForUM = chkEnableUMUsers.Checked
            migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeUMOptions.AssignMailboxExtensions = chkAssignUMMailboxExtension.Checked

            ' The flag for the chosen button is set to True and the other flag is cleared. An
            ' index other than 0 or 1, such as no button checked, sets nothing.
            If rdoUMPhoneValue.CheckedIndex = 0 Then
                migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeUMOptions.UsePhoneValueFromSourceBusinessField = True
                migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeUMOptions.UsePhoneValueFromTargetBusinessField = False
            ElseIf rdoUMPhoneValue.CheckedIndex = 1 Then
                'This is when the other radio button is choosen
                migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeUMOptions.UsePhoneValueFromTargetBusinessField = True
                migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeUMOptions.UsePhoneValueFromSourceBusinessField = False
            End If

            migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeUMOptions.GenerateMailboxExtensions = chkGenerateUMExtension.Checked
            ' The base number for generated extensions is converted to an integer with CInt.
            migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeUMOptions.BaseNumbersForExtensions = CInt(txtUMExtension.Value)
            migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeUMOptions.LogAssignedExtensions = chkExtensionLogFile.Checked

            migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeUMOptions.UMMailboxPolicy = CStr(txtUMMailBoxPolicy.Value)
            ' The policy object is whatever was left in the text box's Tag. A Tag holding another
            ' type makes CType throw InvalidCastException. The policy name above is read from
            ' Value separately, so the name and the object each reflect what was stored in that
            ' control.
            migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeUMOptions.UMMailboxPolicyObject = CType(txtUMMailBoxPolicy.Tag, EllerixADHelper.ExUMmBxPolicy)
        End Sub

        ''' <summary>
        ''' Copies the ActiveSync enable, disable and assign-policy flags, then the policy name from
        ''' the text box Value and the policy object from its Tag.
        ''' </summary>
        Private Sub LoadExchange2007ActiveSyncSettingsObject()
            migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeActiveSyncOptions.DisableActiveSyncSupportForTarget = chkDisableActiveSyncSupport.Checked
            migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeActiveSyncOptions.EnableActiveSyncSupportForTarget = chkEnableActiveSyncSupport.Checked
            migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeActiveSyncOptions.AssignMailboxPolicy = chkAssignActiveSyncMailboxPolicy.Checked

            migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeActiveSyncOptions.ActiveMailboxPolicy = CStr(txtActiveSyncMailboxPolicy.Value)
            ' As with the UM policy, a Tag holding anything other than an ExActiveSyncPolicy
            ' throws InvalidCastException here.
            migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.ExchangeActiveSyncOptions.ActiveSynchMailboxPolicyObject = CType(txtActiveSyncMailboxPolicy.Tag, EllerixADHelper.ExActiveSyncPolicy)
        End Sub

        ''' <summary>
        ''' Copies the MRM enable and disable flags for all recipients, along with the MRM policy
        ''' name and object.
        ''' </summary>
        Private Sub LoadExchange2007MRMSettingsObject()
            migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.MrmOptions.DisableMrmForAllRecipients = chkDisableMRMMailboxPolicy.Checked
            migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.MrmOptions.EnableMrmForAllRecipients = chkEnableMRMMailboxPolicy.Checked

            migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.MrmOptions.MrmPolicy = CStr(txtMRMMailboxPolicy.Value)
            ' The policy object comes from the text box Tag, and a Tag of any other type makes the
            ' CType conversion fail.
            migrationPack.UISettings.UITargetProperties.ExchangeSettings.Exchange2007RelatedProperties.MrmOptions.MrMPolicyObject = CType(txtMRMMailboxPolicy.Tag, EllerixADHelper.ExMgmtPolicy)
        End Sub

End Class
