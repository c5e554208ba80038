Imports UI.UserControls
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon.EllerixADHelperClass.EllerixADHelper
Imports System.Text.RegularExpressions
Imports Migration.Common
Imports System.IO
Imports System.Collections.Generic
Imports System.DirectoryServices
Imports UI.Ad.Browser
Imports UI.SharedControls
Imports System.DirectoryServices.ActiveDirectory
Imports Ellerix.TORRADORCommon.EllerixADHelperClass
Imports UI.RecipientPropertyForm
Imports Ellerix.TORRADORCommon.Storage
Imports System.Linq
Imports Ellerix.TORRADORCommon.LogEngine
Imports System.Reflection
Imports UI.TORRADORManagedCredsManagerUI
Imports Ellerix.TORRADORCommon.Extensions
Imports Ellerix.TORRADORCommon.WMIClasses

Imports Ellerix.CommonClasses.PSGraphs
Imports Ellerix.MSOL

Partial Public Class FormMigration
    Inherits System.Windows.Forms.Form



#Region "Properties"




#End Region

#Region "Ellerix Storage Clients Variables"


#End Region


    ''' <summary>
    ''' Used to do 2010 Cas array config pages. Runs on old style 2003 / 2007 type config
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DoExchange2010CASArrayConfig()
        'Check for exchange 2010 CAS array settings on target - this should only show up if the type is Exchange 2010 or higher
        If migrationPack.MigrationType.TargetExchangeVersion = MigrationType.ExchangeVersion.Exchange2010 Then

            'check the app.config - ClientAccessArrayName 
            Dim casarrayname As String = CStr(Ellerix.TORRADORCommon.HelperClass.ObtainAppSetting("ClientAccessArrayName", Ellerix.TORRADORCommon.HelperClass.AppSettingType.StringType, "Control", False, ""))
            RdoCasDefault.Visible = True
            RdoUseThisCas.Visible = True
            txtCasArrayName.Visible = True
            ' A stored array name selects the explicit CAS option. An empty setting falls back to
            ' the default.
            If casarrayname <> String.Empty Then
                RdoUseThisCas.Checked = True
                txtCasArrayName.Text = casarrayname
            Else
                RdoCasDefault.Checked = True
                txtCasArrayName.Text = String.Empty
            End If
        Else
            DoNot2010CasArrayDisableControls()
        End If
    End Sub

    ''' <summary>
    ''' Used to disable 2010 CAS array config pages. Runs on old style 2003 / 2007 type config
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DoNot2010CasArrayDisableControls()

        RdoCasDefault.Visible = False
        ' Forces the default choice and an empty name while hidden, so nothing later reads a stale
        ' array name.
        RdoCasDefault.Checked = True
        RdoUseThisCas.Visible = False
        txtCasArrayName.Visible = False
        txtCasArrayName.Text = String.Empty
    End Sub

    Private Sub DoSaveNotifySettings()

        Ellerix.TORRADORCommon.HelperClass.PersistAppSetting("SendBatchNotications", ChkSendNotications.Checked, False, "")
        ' Stored as a string array. The load reads it back through the EmailSendList setting type.
        Ellerix.TORRADORCommon.HelperClass.PersistAppSetting("NoticationEmailList", _listOfEmailAddressesToSendTo.ToArray, False, "")
        Ellerix.TORRADORCommon.HelperClass.PersistAppSetting("NotifyTimeInMin", NumNotifyEveryXMins.Value, False, "")

    End Sub

    ''' <summary>
    ''' Adds to both ByRef counters instead of setting them, so callers must pass them in as zero or
    ''' the result includes their old values. It sums enabled Exchange units across all SKUs of the
    ''' target tenant.
    ''' </summary>
    Private Sub GetOffice365ExchangeLicenses(ByRef TotalExchangeLicensesAvailable As Integer,
                                             ByRef TotalExchangeLicenses As Integer)

        'Total all the free license not assigned
        'only feature exchange based license (no auto archive they excluded the w/o archive sku as all mailboxes are targeted
        'We want to know how many they can generate form this mailbox perspective.
        'Available license could be use for reprovision
        Dim licence As List(Of MSOLAccountSKU) = Ellerix365Proxy.GetMsolMSOLAccountSKUs(credsTargetOffice365.Account, credsTargetOffice365.Password, False)

        For Each item As MSOLAccountSKU In licence

            Dim isExchangeSKU As Boolean = False
            For Each serviceplan As MSOLServicePlan In item.ServicePlans
                ' A plan counts only if its provisioning status is "success" (any case) and its
                ' name starts with "exchange" followed by at least one more character. The
                ' lookahead runs after every character past "exchange", so a name fails if
                ' "archive", "foundation" or "analytics" appears anywhere after that first extra
                ' character. For example "EXCHANGE_S_ENTERPRISE" counts and
                ' "EXCHANGE_S_ARCHIVE_ADDON" does not. A bare "EXCHANGE" never counts.
                If serviceplan.ProvisioningStatus.ToLower = "success" AndAlso             'Only enable service that are enabled
                    Regex.IsMatch(serviceplan.ServicePlanName, "^exchange(?:.(?!archive|foundation|analytics))+$", RegexOptions.IgnoreCase) Then     'Include only exchange but exclude exchange archive
                    isExchangeSKU = True
                    ' One qualifying plan is enough, so each SKU is added at most once, however
                    ' many Exchange plans it holds.
                    Exit For
                End If
            Next


            ' SKUs with no enabled units add nothing. Example: Enabled 100, ConsumedUnits 60,
            ' LockedOut 5 adds 100 to the total and 35 to the available count.
            If isExchangeSKU AndAlso item.PrepaidUnits.Enabled > 0 Then
                TotalExchangeLicenses += item.PrepaidUnits.Enabled
                TotalExchangeLicensesAvailable += item.PrepaidUnits.Enabled - item.ConsumedUnits - item.PrepaidUnits.LockedOut
            End If
        Next

    End Sub

    ''' <summary>
    ''' Returns an empty string unless the user confirms a licence with OK.
    ''' </summary>
    Private Function GetOffice365SKUforAssignemnt() As String

        Dim license As String = String.Empty

        Using chooser As New FrmO365LicChooser
            chooser.PowershellProxy = Ellerix365Proxy
            chooser.PSUserName = credsTargetOffice365.Account
            chooser.PSPassword = credsTargetOffice365.Password
            chooser.ShowDialog(Me)
            If chooser.DialogResult = Windows.Forms.DialogResult.OK Then
                license = chooser.SelectedLicense
            End If
        End Using

        Return license

    End Function

    Private Sub DoLoadNotifySettings()

        ' Settings load only once per form. Later calls leave the values the user has since
        ' changed untouched.
        If Not LoadedFromRegistryOnce Then
            ChkSendNotications.Checked = CBool(Ellerix.TORRADORCommon.HelperClass.ObtainAppSetting("SendBatchNotications", Ellerix.TORRADORCommon.HelperClass.AppSettingType.BooleanType, "Control", False, ""))
            ' Cleared first so that a load never appends the stored list onto entries already
            ' held. The list must already exist.
            _listOfEmailAddressesToSendTo.Clear()
            _listOfEmailAddressesToSendTo.AddRange(CType(Ellerix.TORRADORCommon.HelperClass.ObtainAppSetting("NoticationEmailList", Ellerix.TORRADORCommon.HelperClass.AppSettingType.EmailSendList, "Control", False, ""), IEnumerable(Of String)))
            ' The stored value may not convert, or may fall outside the control's Minimum/Maximum,
            ' and NumericUpDown throws in that case. Either way the interval falls back to 15
            ' minutes.
            Try
                NumNotifyEveryXMins.Value = CDec(Ellerix.TORRADORCommon.HelperClass.ObtainAppSetting("NotifyTimeInMin", Ellerix.TORRADORCommon.HelperClass.AppSettingType.IntegerType, "Control", False, ""))
            Catch ex As Exception
                NumNotifyEveryXMins.Value = 15
            End Try
            LoadedFromRegistryOnce = True
            FillEmailList()
            ' Setting Checked raises CheckedChanged only when the value changes. Calling the
            ' handler directly makes the dependent controls follow the loaded state even when it
            ' did not change.
            ChkSendNotications_CheckedChanged(Nothing, Nothing)
        End If
    End Sub

    Private Sub SaveEnterpriseWideSettings()

        ' Only written for on-premises targets. The values live with the target domain controller
        ' under the running product's name, so every host of this product using that directory
        ' shares them.
        If Not migrationPack.IsOffice365BasedTarget Then
            Using s As New Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings(migrationPack.TargetEnvironment.DomainController.DomainControllerName, _
                                                                                           CInt(migrationPack.TargetEnvironment.DomainController.LdapPort), _
                                                                                           migrationPack.TargetEnvironment.DomainController.UserName, _
                                                                                           migrationPack.TargetEnvironment.DomainController.Domain, _
                                                                                           migrationPack.TargetEnvironment.DomainController.Password)
                Dim settings As Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings.SettingsManager = s.Products.Product(Process.GetCurrentProcess.MainModule.FileVersionInfo.ProductName).Settings
                If settings IsNot Nothing Then
                    settings.Value("ConsolidatedLogsLocation") = txtConsolidatedLogsPath.Text
                    settings.Value("ConsolidatedLogsEnabled") = chkConsolidateLogs.Checked.ToString
                End If
            End Using
        End If
    End Sub

    Private Sub LoadEnterpriseWideSettings()

        ' Any failure reaching the directory or reading the values is swallowed. The log controls
        ' then keep whatever they held before.
        Try

            If migrationPack.TargetEnvironment IsNot Nothing AndAlso migrationPack.TargetEnvironment.DomainController IsNot Nothing Then

                Using s As New Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings(migrationPack.TargetEnvironment.DomainController.DomainControllerName, _
                                                                                               CInt(migrationPack.TargetEnvironment.DomainController.LdapPort), _
                                                                                                migrationPack.TargetEnvironment.DomainController.UserName, _
                                                                                                migrationPack.TargetEnvironment.DomainController.Domain, _
                                                                                                migrationPack.TargetEnvironment.DomainController.Password)
                    Dim settings As Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings.SettingsManager = s.Products.Product(Process.GetCurrentProcess.MainModule.FileVersionInfo.ProductName).Settings
                    If settings IsNot Nothing Then
                        If settings.ContainsKey("ConsolidatedLogsLocation") Then
                            txtConsolidatedLogsPath.Text = settings.Value("ConsolidatedLogsLocation")
                        End If
                        If settings.ContainsKey("ConsolidatedLogsEnabled") Then
                            ' Reads back the "True"/"False" text written by the save.
                            chkConsolidateLogs.Checked = CBool(settings.Value("ConsolidatedLogsEnabled"))
                        Else
                            ' A missing key means consolidation is off.
                            chkConsolidateLogs.Checked = False
                        End If
                    End If
                End Using
            End If

        Catch ex As Exception

        End Try


    End Sub

    Private Function GetFileVersion(ByVal FileName As String) As String
        ' An empty name fails before any file access.
        If String.IsNullOrEmpty(FileName) Then
            Throw New NotSupportedException("A valid file name and path must be provided.")
        End If
        Try
            If File.Exists(FileName) Then
                Dim item As System.Diagnostics.FileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(FileName)
                Return If(item.FileVersion, String.Empty).Replace(",", ".").Replace(" ", "")
            Else
                ' The caller treats FileNotFoundException as the sign that the tool is not
                ' deployed and offers to copy it.
                Throw New FileNotFoundException("The file " & FileName & " could not be found.")
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns False only when the file is missing and the copy is declined or fails, when the
    ''' deployed version cannot be read, or when the installed copy cannot be read. Every other path
    ''' returns True, including when the user declines to replace an older copy.
    ''' </summary>
    Private Function CheckDeployedProfileManagerVersion(ByVal TargetLocation As String) As Boolean

        'we need to the version of the deployed PM.exe
        'compare this to the version of PM.exe found in C:\Program Files (x86)\Mailbox Migration Manager\ProfileManager

        Dim ExecutableName As String = "profilemanager.exe"
        Dim PSourceLocation = AppDomain.CurrentDomain.SetupInformation.ApplicationBase & "ProfileManager\" & ExecutableName
        Dim profilemanagerVersion As String = String.Empty
        Dim currentversion As String = String.Empty
        Try
            profilemanagerVersion = GetFileVersion(TargetLocation & "\" & ExecutableName)
        Catch ex As FileNotFoundException
            'The app doesn't exist , we should deploy it via a copy from within the Profile manager folder in the bin directory into the solution
            If MsgBox("The location specified does not contain the required " & ExecutableName & " file. Would you like to copy this file from the installation binary’s to " & TargetLocation & " ?", MsgBoxStyle.YesNo, "Missing file") = MsgBoxResult.Yes Then
                ' we do the copy
                Try
                    ' This copy does not overwrite. It only runs after the file was reported
                    ' missing.
                    File.Copy(PSourceLocation, TargetLocation & "\" & ExecutableName)
                    Return True
                Catch e As Exception
                    MsgBox("Could not copy " & PSourceLocation & " to " & TargetLocation & ". The error was: " & e.Message.ToString, MsgBoxStyle.Critical, "Failed to copy file")
                    Return False
                End Try
            Else
                'we do not wish to copy the file, the possibility exists that the file exists, but rather in a different location

                Return False
            End If
        Catch nse As NotSupportedException
            Return True
        Catch ex As Exception
            MsgBox("An error occurred trying to check the installed version of " & ExecutableName & ". The error was: " & ex.Message.ToString, MsgBoxStyle.Critical, "Error")
            Return False
        End Try

        If profilemanagerVersion <> String.Empty Then
            'we have a file
            ' now we try to get its version info
            Try
                currentversion = GetFileVersion(PSourceLocation)
            Catch ex As Exception
                MsgBox("A required system file is missing from this installation. Please reinstall the application or replace the " & ExecutableName & " file in the following location " & AppDomain.CurrentDomain.SetupInformation.ApplicationBase & "ProfileManager\", MsgBoxStyle.Critical, "Missing key file")
                Return False
            End Try
        Else
            'we should not get this error since we are checking valid file existence in the above try , catch
            Return True
        End If
        'check the two versions for minor,, major , and build - if either of these is off then do a check
        Dim bIsDeployedVersionOlder As Boolean = False
        If Not String.IsNullOrEmpty(profilemanagerVersion) AndAlso profilemanagerVersion.Contains("."c) AndAlso _
            currentversion.Contains("."c) Then
            ' Versions are compared only when both strings have exactly four dot-separated parts.
            ' In any other case the deployed copy is never treated as older and no replacement is
            ' offered.
            Dim profilemanagerVersionParts() As String = profilemanagerVersion.Split("."c)
            Dim currentversionParts() As String = currentversion.Split("."c)
            If (profilemanagerVersionParts.Length = 4) AndAlso (currentversionParts.Length = 4) Then
                For i As Integer = 0 To 3
                    If Int(profilemanagerVersionParts(i)) <> Int(currentversionParts(i)) Then
                        bIsDeployedVersionOlder = Int(profilemanagerVersionParts(i)) < Int(currentversionParts(i))
                        Exit For
                    End If
                Next
            End If
        End If

        If bIsDeployedVersionOlder Then
            'Deployed copy is older, prompt to ask if we should replace it
            If MsgBox("The version of " & ExecutableName & " deployed at " & TargetLocation & " is older than the version installed on this host. Would you like to replace the deployed version " & profilemanagerVersion.ToString & " with the version " & currentversion.ToString & " installed on this host?", MsgBoxStyle.YesNo, "Deployed version is out of date") = MsgBoxResult.Yes Then
                ' we do the copy
                Try
                    ' Overwrite is needed here because a deployed copy is known to exist at this
                    ' path.
                    File.Copy(PSourceLocation, TargetLocation & "\" & ExecutableName, True)
                    Return True
                Catch e As Exception
                    MsgBox("Could not copy " & PSourceLocation & " to " & TargetLocation & ". The error was: " & e.Message.ToString, MsgBoxStyle.Critical, "Failed to copy file")
                    ' A failed replacement still returns True, so the older deployed copy stays in
                    ' use after the error message.
                    Return True
                End Try
            Else
                'we do not wish to copy the file, the possibility exists that the file exists, but rather in a different location
                ' so we will return true here and hope that the file is actually present.
                Return True
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns False for Nothing or an empty array, since reading element 0 then throws. It returns
    ''' True when at least one element exists.
    ''' </summary>
    Private Function IsArrayValid(ByVal a As Array) As Boolean
        Try
            Dim obj As Object = a(0)
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' A series of checks to see if the target databases of the selected mailboxes are mounted and not being backed up
    ''' </summary>
    ''' <remarks></remarks>

    Private Function DoExch2010DatabaseChecks(ByVal Issues As List(Of String)) As Boolean

        Dim issueFound As Boolean = False
        'only for 2010
        If Regex.IsMatch(migrationPack.MigrationType.TargetExchangeVersion.ToString, "201[0369]$") Then


            If _Exchange2010Databases Is Nothing OrElse _Exchange2010Databases.Count = 0 Then
                ' With no known databases nothing can be checked, and the function returns False
                ' with no issues.
                Exit Function
            End If

            Windows.Forms.Cursor.Current = Cursors.WaitCursor


            For Each sel As MigrationSelection In migrationPack.MigrationSelections
                If sel.Matched Then

                    'Ensure we are trying to only resolve any Databases for newly provisioned Mailboxes (ie; new or re-provisioned mailboxes)
                    If sel.MailboxMergeState = EnumAndConstant.MailboxState.FreshProvision OrElse sel.MailboxMergeState = EnumAndConstant.MailboxState.reprovision Then

                        ' we only want to do this for mailboxes which will be newly provisioned.
                        ' Do the DB resolve
                        ' Retrieve the desired Exchange2010Database by name (From User selection)
                        Dim selectedTargetDatabase As Ex2010Database = Nothing

                        Select Case sel.MailboxMergeState
                            Case EnumAndConstant.MailboxState.reprovision

                                ' Reprovisioned mailboxes use the reprovision store, not
                                ' TargetMailStore. A name not found in the list adds no issue.
                                selectedTargetDatabase = GetExchange2010OrHigherDatabaseByName(sel.TargetRecipient.TargetReprovisionMailStore, _Exchange2010Databases)
                                If Not selectedTargetDatabase Is Nothing Then
                                    If Not selectedTargetDatabase.IsMounted Then
                                        Issues.Add("SOURCE ENVIRONMENT: The Source mailbox " & sel.SourceRecipient.DisplayName & " has an Exchange target database of " & sel.TargetRecipient.TargetReprovisionMailStore & " and this database is not currently mounted. Please mount this database or select another and try again.")
                                        issueFound = True
                                    End If
                                    ' Not exclusive with the mount check, so one mailbox can add
                                    ' two issues.
                                    If selectedTargetDatabase.BackupInProgress Then
                                        Issues.Add("SOURCE ENVIRONMENT: The Source mailbox " & sel.SourceRecipient.DisplayName & " has an Exchange target database of " & sel.TargetRecipient.TargetReprovisionMailStore & " and this database is currently being backed up. Please wait for this database backup to complete or select another and try again.")
                                        issueFound = True
                                    End If
                                End If
                            Case EnumAndConstant.MailboxState.FreshProvision
                                selectedTargetDatabase = GetExchange2010OrHigherDatabaseByName(sel.TargetRecipient.TargetMailStore, _Exchange2010Databases)
                                If Not selectedTargetDatabase Is Nothing Then
                                    If Not selectedTargetDatabase.IsMounted Then
                                        Issues.Add("SOURCE ENVIRONMENT: The Source mailbox " & sel.SourceRecipient.DisplayName & " has an Exchange target database of " & sel.TargetRecipient.TargetMailStore & " and this database is not currently mounted. Please mount this database or select another and try again.")
                                        issueFound = True

                                    End If
                                    If selectedTargetDatabase.BackupInProgress Then
                                        Issues.Add("SOURCE ENVIRONMENT: The Source mailbox " & sel.SourceRecipient.DisplayName & " has an Exchange target database of " & sel.TargetRecipient.TargetMailStore & " and this database is currently being backed up. Please wait for this database backup to complete or select another and try again.")
                                        issueFound = True

                                    End If
                                End If

                        End Select
                    End If

                End If

            Next
        End If


        Return issueFound
    End Function

    ''' <summary>
    ''' Perform checks for server objects outside of the target domain but ensure objects are talking to the correct CAS.
    ''' </summary>
    ''' <remarks></remarks>

    Private Sub DoExch2010CASServerResolve(ByVal Issues As List(Of String))

        'only for 2010
        If Regex.IsMatch(migrationPack.MigrationType.TargetExchangeVersion.ToString, "201[0369]$") Then

            If _Exchange2010Servers IsNot Nothing AndAlso _Exchange2010Servers.Count <> 0 Then

                Windows.Forms.Cursor.Current = Cursors.WaitCursor

                If Regex.IsMatch(migrationPack.MigrationType.TargetExchangeVersion.ToString, "201[0369]$") Then

                    For Each sel As MigrationSelection In migrationPack.MigrationSelections

                        ' Selections without a target server name are skipped and get no CAS
                        ' assigned.
                        If sel.Matched AndAlso (sel.TargetRecipient.TargetServerName <> String.Empty) Then
                            'Perform a check of the target server we have looked up where we have already pre-emptibly looked it up.

                            If Ellerix.TORRADORCommon.EllerixADHelperClass.EllerixADHelper.IS2010CasServer(sel.TargetRecipient.TargetServerName, _Exchange2010Servers) Then
                                ' If the target server holds the CAS role itself, it serves as its
                                ' own CAS.
                                sel.TargetRecipient.CASServer = Ellerix.TORRADORCommon.EllerixADHelperClass.EllerixADHelper.Get2010OrHigherServer(sel.TargetRecipient.TargetServerName, _Exchange2010Servers)
                                sel.TargetRecipient.Is2010OrHigherTarget = True
                            Else
                                'If we have set the CAS server but the target server does not resolve into our target Ex2010 server list
                                ' there is most likely a violation for this scenario, 
                                ' we must now do some larger checks to ensure the server exists even though it has not been discoverd as a server with the 
                                'Get-ExchangeServer cmd let , we run a check here to see if it exists by other means. 
                                'We can get hold of both the CAS server and the target server and obtain the correct Site. 
                                Dim Ex2010TargetServer As EX2010Server = Ellerix.TORRADORCommon.EllerixADHelperClass.EllerixADHelper.Get2010OrHigherServer(sel.TargetRecipient.TargetServerName, _Exchange2010Servers)

                                If Not Ex2010TargetServer Is Nothing Then
                                    'Get the ADSite of the the target server and check if it has a CAS server in the same site.
                                    Dim Ex2010CasServer As EX2010Server = Ellerix.TORRADORCommon.EllerixADHelperClass.EllerixADHelper.Get2010CASServerbySite(Ex2010TargetServer.MemberofADSite, _Exchange2010Servers)

                                    'If we have a CAS server then its ok to use it, if not we should again warn the user - change the target server of this record.
                                    If Not Ex2010CasServer Is Nothing Then
                                        sel.TargetRecipient.CASServer = Ex2010CasServer
                                        sel.TargetRecipient.Is2010OrHigherTarget = True
                                    Else
                                        ' This path adds to Issues but returns no flag, so callers
                                        ' must inspect the list.
                                        Issues.Add("SOURCE ENVIRONMENT: The Source mailbox " & sel.SourceRecipient.DisplayName & " has an Exchange 2010 target server of " & sel.TargetRecipient.TargetServerName & " and no Client Access Server exists in the Active Directory Site of the target Exchange server. You will need to add the CAS role to the server or install a CAS server is the same AD site as the mailbox server.")
                                    End If
                                Else
                                    Issues.Add("SOURCE ENVIRONMENT: The Source mailbox " & sel.SourceRecipient.DisplayName & " has an Exchange 2010 target server of " & sel.TargetRecipient.TargetServerName & " and no valid Exchange 2010 server by this name was discovered during the Get-MailboxServer discovery. You may need to restart the UI or select another target mailbox server.")
                                End If
                            End If
                        End If

                    Next
                End If
            End If
        End If

    End Sub

    Private Sub DoExchangeServerResolve(ByVal Issues As List(Of String))

        If _TargetExchServers IsNot Nothing AndAlso _TargetExchServers.Count <> 0 Then
            ' Applies only to targets that are not 2010/2013/2016/2019, and only to smart-matched
            ' mailboxes.
            If Not Regex.IsMatch(migrationPack.MigrationType.TargetExchangeVersion.ToString, "201[0369]$") Then

                Windows.Forms.Cursor.Current = Cursors.WaitCursor

                For Each sel As MigrationSelection In migrationPack.MigrationSelections

                    If sel.Matched = True AndAlso sel.MailboxMergeState = EnumAndConstant.MailboxState.SmartMatched AndAlso sel.TargetRecipient.TargetServerName <> String.Empty Then
                        Dim itemFound As Boolean = False
                        ' Each entry is cast to EXServerInfo. The loop does not stop at a match,
                        ' so if several entries share the name, the last one's address is kept.
                        For Each target As EllerixADHelper.EXServerInfo In _TargetExchServers
                            If String.Compare(target.ServerName, sel.TargetRecipient.TargetServerName, StringComparison.OrdinalIgnoreCase) = 0 Then
                                sel.TargetRecipient.TargetServeraddresses = target.NetworkAddress
                                itemFound = True
                            End If
                        Next
                        If itemFound = False Then
                            Issues.Add("SOURCE ENVIRONMENT: The Source mailbox " & sel.SourceRecipient.DisplayName & " has an Exchange target server of " & sel.TargetRecipient.TargetServerName & " and no target Exchange Server exists by this name . You may need to restart the UI or select another target mailbox server.")
                        End If
                    End If

                Next
            End If

        End If

    End Sub

End Class
