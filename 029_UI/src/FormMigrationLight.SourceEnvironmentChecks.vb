' Validates the migration source before the wizard moves on, along one of two paths. For an
' on-premises Active Directory source it checks the LDAP fields and host name, probes the server,
' builds the domain controller object and reads the Exchange organisation from the forest. It then
' proves access to the global settings container and caches the domain controller. For an Office
' 365 source it starts the PowerShell proxy, has the user confirm the tenant, reads the org
' details, handles the security group and updates or creates the jump mailbox account. Both paths
' store results on migrationPack and set the moveNext field. PublishCASsToSolutionsContainer needs
' the cached domain controller, and DoGetExchange2010DataBases builds the target database list
' from LDAP.
Imports System.Collections.Generic
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.DirectoryServices
Imports Microsoft.Win32.Registry


Imports System.Configuration
Imports System.Data.SqlClient

Imports Ellerix
Imports Ellerix.CommonClasses
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.HelperClass
Imports Ellerix.TORRADORCommon.EllerixADHelperClass
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon.MigWizard

Partial Public Class FormMigrationLight
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "


#End Region

#Region "Source Controls"
#End Region

#Region "Target Controls"

#End Region

#Region "Office365 Components"
#End Region

    ''' <summary>
    ''' Returns True, and sets moveNext True, only after every step passes. Each failing step shows
    ''' a message box and returns False, so the order of the checks decides which message the user
    ''' sees first.
    ''' </summary>
    Private Function VerifySourceAD() As Boolean
        ' CDC is only assigned on the Active Directory path, so it stays Nothing for an Office 365
        ' source when it is cached into SourceEnvironment.
        Dim CDC As EllerixDomainController = Nothing


        ' These pre-checks run in the order port, credential fields, host-not-IP, LDAP probe; the
        ' first failure stops validation, and for the first two the LDAP credentials tab is
        ' brought forward.
        If Not migrationPack.IsOffice365BasedSource Then
            ' A port of 0 is treated as not entered.
            If credsSourceAD.Port = 0 Then
                tabsSourceCreds.SelectedTab = Me.pageCredsSourceLDAP
                MsgBox("you must specify LDAP port in order to move next, LDAP port can't be empty", MsgBoxStyle.Information, "LDAP Port")
                moveNext = False
                Return moveNext
            End If

            If (String.IsNullOrEmpty(credsSourceAD.Username) OrElse String.IsNullOrEmpty(credsSourceAD.Domain) OrElse String.IsNullOrEmpty(credsSourceAD.Password)) Then
                tabsSourceCreds.SelectedTab = Me.pageCredsSourceLDAP
                ' The message text depends on the source version, with a separate variant only for
                ' Exchange 5.5.
                If migrationPack.MigrationType.SourceExchangeVersion <> MigrationType.ExchangeVersion.Exchange55 Then
                    MsgBox(EnumAndConstant.VerifyUserNameandDomainError, MsgBoxStyle.Information, "Domain and Username")
                Else
                    MsgBox(EnumAndConstant.VerifyUserNameandDomainErrorEx55, MsgBoxStyle.Information, "Exchange 5.5 server and Username")
                End If
                moveNext = False
                Return moveNext
            End If

            Dim ds As String = credsSourceAD.Port.ToString


            ' An IP address is rejected here before any network probe is made.
            If EllerixADHelper.IsIpAddress(credsSourceAD.Server) Then
                MsgBox("You must use a host name and not an IP address when specifying the source domain controller.", MsgBoxStyle.Exclamation, "Host name not provided")
                moveNext = False
                Return moveNext
            End If

            ' A server that fails this probe stops validation before any domain controller object
            ' is built.
            If Not EllerixDomainController.IsAdBasedLdapServer(credsSourceAD.Server, credsSourceAD.Port, credsSourceAD.Username, credsSourceAD.Domain, credsSourceAD.Password, False) Then
                MsgBox(EnumAndConstant.ValidationChecked, MsgBoxStyle.Information, "DC failed checks")
                moveNext = False
                Return moveNext
            End If
        End If
        ' The label stays visible during the slower calls below, and Refresh repaints the form
        ' before they block it.
        lblSourceValidate.Visible = True
        Me.Refresh()

        ' ordr is filled either from the forest (AD) or from orgInfo (Office 365), then checked
        ' for Nothing before it is stored.
        Dim ordr As EllerixADHelperClass.EllerixADHelper.EXOrgInfo

        Dim orgInfo As MSOL.Office365OrgInfo = Nothing
        If migrationPack.IsOffice365BasedSource Then
            ' currentAttempt rises before each try and the Catch retries while it is at most 3, so
            ' the proxy is created up to four times: failures on attempts 1, 2 and 3 loop, and a
            ' failure on attempt 4 shows the error.
            Dim maxAttempts As Integer = 3
            Dim currentAttempt As Integer = 0
            While True
                Try
                    currentAttempt += 1
                    ' Ellerix365Proxy is a form field reused below for company info, org details,
                    ' the password reset and the user update.
                    Ellerix365Proxy = New Ellerix.MSOL.PowershellProxyInstance
                    Exit While
                Catch ex As Exception
                    If currentAttempt <= maxAttempts Then
                        Continue While
                    End If

                    ' ex.ToString puts the full exception, stack trace included, into the dialog.
                    MsgBox("Could not launch the executable Ellerix.MSOLProxy.exe. The error was: " & ex.ToString, MsgBoxStyle.Critical, "Cant launch executable")
                    Return False
                End Try
            End While


            Dim maxCompanyInfoRetries As Integer = 2
            Dim companyInfoRetries As Integer = 0

            ' Up to three calls are tried: companyInfoRetries goes 0→1→2 in the Catch, and the third
            ' failure shows the error. A "No" from the user returns at once without a retry.
            While True
                Dim CompInfo As List(Of MSOL.MSOLCompanyInfo)
                Try
                    CompInfo = Ellerix365Proxy.GetMsolCompanyInformation(Me.credsSourceOffice365.Account, Me.credsSourceOffice365.Password)
                    ' An empty but non-Nothing list makes CompInfo(0) throw, and that failure goes
                    ' through the same retry path as a failed call.
                    If CompInfo IsNot Nothing Then
                        Dim resp As MsgBoxResult = MsgBox("Please confirm tenant company information for this Office 365 session." & vbCrLf & vbCrLf & "Is the information below correct? " & vbCrLf & CompInfo(0).ToString, MsgBoxStyle.YesNo, "Confirm Office 365 connection")
                        If resp = MsgBoxResult.No Then
                            Return False
                        End If
                        ' The scenario is only switched to Office365 after the user answers Yes.
                        migrationPack.CurrentMigrationScenario = EnumAndConstant.MigrationScenario.Office365
                    Else
                        ' A Nothing result is turned into an exception so that it is retried like
                        ' a failed call.
                        Throw New Exception("No MSOL Company Information was returned from Office 365")
                    End If
                    Exit While
                Catch ex As Exception
                    If companyInfoRetries < maxCompanyInfoRetries Then
                        companyInfoRetries += 1
                        Continue While
                    Else
                        MsgBox("Error connecting to Office 365 subscription. The error was: " & ex.Message, MsgBoxStyle.Critical, "Error connecting")
                        Return False

                    End If
                End Try
            End While

            Try
                ' orgInfo is only read later when building ordr; _Office365Helper_Source created
                ' here is the helper used for the jump mailbox search, and a failure of either
                ' call stops validation.
                orgInfo = Ellerix365Proxy.GetExchangeOrgDetails(Me.credsSourceOffice365.Account, Me.credsSourceOffice365.Password)
                Me._Office365Helper_Source = New Office365Helper(credsSourceOffice365.Account, credsSourceOffice365.Password, False)
            Catch ex As Exception
                MsgBox("Error connecting to Office 365 Exchange Powershell. The error was: " & ex.Message, MsgBoxStyle.Critical, "Error connecting")
                Return False
            End Try


            Try
                ' Any exception from DoSourceOffice365SecurityGroup stops validation and shows the
                ' full exception text.
                DoSourceOffice365SecurityGroup(Me.credsSourceOffice365.Account, Me.credsSourceOffice365.Password)
            Catch ex As Exception
                MsgBox("Error getting / creating required Office 365 Security Group. The Error was: " & ex.ToString, MsgBoxStyle.Critical, "Error")
                Return False
            End Try

        End If


        ' On the AD path CDC is built from the credentials already checked above; on the Office
        ' 365 path only the account and password are stored on migrationPack.
        Try
            If Not migrationPack.IsOffice365BasedSource Then
                CDC = New EllerixDomainController(credsSourceAD.Server, credsSourceAD.Port, credsSourceAD.Username, credsSourceAD.Domain, credsSourceAD.Password, True, False, False)

            Else
                migrationPack.SourceOffice365Info.Office365UserName = Me.credsSourceOffice365.Account
                migrationPack.SourceOffice365Info.SetOffice365Password(Me.credsSourceOffice365.Password)
            End If
        Catch ex As Exception
            ' The ShowExceptionDetail app setting decides whether the full exception text is
            ' appended to the standard message.
            Dim showDetail As Boolean = CType(ObtainAppSetting("ShowExceptionDetail"), Boolean)
            MsgBox(EnumAndConstant.ValidationChecked & IIf(showDetail, vbCr & ex.ToString, ""), MsgBoxStyle.Information, "Domain and Username")
            moveNext = False
            Return False
        End Try


        Dim myADBrowser As New ADEnvironment

        If Not migrationPack.IsOffice365BasedSource Then
            ' The forest lookup may return Nothing, which is caught by the check below.
            ordr = EllerixADHelper.GetExchangeOrgInfoFromForest(credsSourceAD.Server, credsSourceAD.Port, credsSourceAD.Domain, credsSourceAD.Username, credsSourceAD.Password, False)
        Else
            ' On the Office 365 path ordr is always a new object, so the Nothing check below
            ' cannot fail there; if orgInfo is Nothing, its fields keep their defaults.
            ordr = New EllerixADHelperClass.EllerixADHelper.EXOrgInfo
            If orgInfo IsNot Nothing Then
                ordr.OrgGUID = orgInfo.Guid.ToString
                ordr.LegacyExchangeDN = orgInfo.LegacyExchangeDN
                ordr.WhenCreated = orgInfo.WhenCreatedUTC
                ordr.WhenChanged = orgInfo.WhenChangedUTC
                ordr.Name = orgInfo.Name
                ordr.DistinguishedName = orgInfo.DistinguishedName
            End If
        End If

        If IsNothing(ordr) Then
            MsgBox(EnumAndConstant.CouldNotGetExchangeOrgInfo, MsgBoxStyle.Critical, "Org Info failed")
            lblSourceValidate.Visible = False
            moveNext = False
            Return False
        Else
            ' Later steps read the org info from migrationPack.SourceEnvironment, not from ordr.
            Me.migrationPack.SourceEnvironment.ExchangeOrgInfo = ordr


            'go get the jump mailbox for the source:
            If migrationPack.IsOffice365BasedSource Then
                'Added this code in so I can proactively update the jumpmailbox password on the source https://support.office.com/en-us/article/sign-in-problems-for-users-created-by-dirsync-or-azure-ad-sync-in-office-365-77cd053f-e868-4bd7-9797-8e8261771383?ui=en-US&rs=en-US&ad=US
                Try
                    ' foundUser ends up as either the exact-name match or a newly created account,
                    ' and that user is stored as the jump mailbox.
                    Dim foundUser As MSOL.MsolUser = Nothing

                    ' The display-name search can return several users, so only an exact
                    ' DisplayName match is updated. If none matches exactly, an account is created.
                    Dim usrList As List(Of MSOL.MsolUser) = Me._Office365Helper_Source.FindUserBasedOnDisplayName_Live(EnumAndConstant.Office365JumpMailboxDisplayName)

                    ' A Nothing result is turned into an empty list, so the no-match case falls
                    ' through to account creation.
                    If usrList Is Nothing Then usrList = New List(Of MSOL.MsolUser)

                    'The find user function with try too, so the number of users returned could be zero or greater than zero. For now we assume all is well if at least one user
                    'is returned. But of course we need to check on the LocalDisplayName to make sure this is the same:
                    If usrList.Count <> 0 Then
                        For Each usr As MSOL.MsolUser In usrList
                            If usr.DisplayName = EnumAndConstant.Office365JumpMailboxDisplayName Then
                                foundUser = usr
                                ' The service mailbox password is derived from the organisation
                                ' GUID, so ExchangeOrgInfo must already be stored above. An
                                ' OrgGUID that is not a valid GUID makes New Guid throw, and the
                                ' Catch below then stops validation.
                                Ellerix365Proxy.SetMsolUserPassword(Me.credsSourceOffice365.Account, Me.credsSourceOffice365.Password, usr.ID, MSOL.PowershellProxyInstance.Office365CalculatedPassword(New Guid(Me.migrationPack.SourceEnvironment.ExchangeOrgInfo.OrgGUID)), False)

                                ' The keys are passed to SetMsolUser as they stand; the second
                                ' carries its value inside the key text and has Nothing as its
                                ' dictionary value.
                                Dim moreProps As New Dictionary(Of String, Object)
                                moreProps.Add("PasswordPolicies", "DisablePasswordExpiration")
                                moreProps.Add("AccountEnabled:$true", Nothing)
                                Ellerix365Proxy.SetMsolUser(Me.credsSourceOffice365.Account, Me.credsSourceOffice365.Password, usr.UserPrincipalName, moreProps, True)
                                ' Only the first exact DisplayName match is updated.
                                Exit For
                            End If
                        Next
                    End If
                    If foundUser Is Nothing Then
                        ' Creation is reached both when the search returns nothing and when no
                        ' result matches the display name exactly.
                        foundUser = Me.CreateSourceOffice365ServiceAccount_JumpMailbox()
                    End If
                    migrationPack.SourceOffice365Info.JumpMailbox.JumpMailbox = foundUser

                Catch ex As Exception
                    MsgBox("Error getting / updating the Office 365 jump mailbox. The error was: " & ex.Message, MsgBoxStyle.Critical, "Error")
                    lblSourceValidate.Visible = False
                    moveNext = False
                    Return False
                End Try

            End If

            If Not migrationPack.IsOffice365BasedSource Then
                ' PreviousDC keeps the name of the domain controller from an earlier validation so
                ' that a change can be detected once CDC replaces it.
                Dim PreviousDC As String = String.Empty

                If Me.migrationPack.SourceEnvironment.DomainController IsNot Nothing AndAlso Me.migrationPack.SourceEnvironment.DomainController.DomainControllerName IsNot Nothing Then
                    PreviousDC = Me.migrationPack.SourceEnvironment.DomainController.DomainControllerName
                End If

                ' caching the Domain Controller
                Me.migrationPack.SourceEnvironment.DomainController = CDC


                'load settings:
                Try
                    ' Opening the settings container and reading this product's entry serves as
                    ' the access check; the value read is discarded, and any exception stops
                    ' validation.
                    Using setMgr As New CommonClasses.SolutionSettingsManager.SolutionSettings(credsSourceAD.Server, credsSourceAD.Port, credsSourceAD.Username, credsSourceAD.Domain, credsSourceAD.Password)
                        ' Product settings are keyed by the running executable's ProductName.
                        Dim settings = setMgr.Products(Process.GetCurrentProcess().MainModule.FileVersionInfo.ProductName).Settings
                    End Using
                Catch ex As Exception
                    MsgBox("Could not read/write to the global settings container. Make sure the target user credentials has full access to the Exchange organization container and try again. The error was: " & ex.Message.ToString, MsgBoxStyle.Critical, "Error")
                    moveNext = False
                    Return False
                End Try

                Me.DoHostUpdateToAD(credsSourceAD.Server, credsSourceAD.Port, credsSourceAD.Username, credsSourceAD.Domain, credsSourceAD.Password)


                Me.lblSourceValidate.Visible = False

                ' On a first validation PreviousDC is empty and nothing is cleared; when a
                ' different DC is chosen, the contact location, the SMTP namespace options and the
                ' shared contactsCreationSettings are reset because they were chosen against the
                ' old source.
                If PreviousDC <> String.Empty AndAlso Not Me.migrationPack.SourceEnvironment.DomainController.DomainControllerName.Equals(PreviousDC) Then
                    migrationPack.UISettings.UICOExistenceSettings.ContactCreationOptions.ContactLocationInSource = String.Empty
                    migrationPack.UISettings.UICOExistenceSettings.ContactCreationOptions.SmtpNamespaceOption = New SmtpNamespaceOptions
                    FormMigrationLight.contactsCreationSettings = Nothing
                End If
            End If


            ' Any exception in this block is swallowed, so saving or loading credentials never
            ' stops validation.
            Try
                If Not migrationPack.IsOffice365BasedSource Then
                    ordr = EllerixADHelper.GetExchangeOrgInfoFromForest(credsSourceAD.Server, credsSourceAD.Port, credsSourceAD.Domain, credsSourceAD.Username, credsSourceAD.Password, False)
                End If
                ' Credentials are saved to and loaded from user settings only when UseSettingsFile
                ' is False.
                If My.Settings.UseSettingsFile = False Then
                    If Not migrationPack.IsOffice365BasedSource Then
                        ' Stored as server|user|domain|port with no password, e.g. dc1, admin,
                        ' corp, 389 gives "dc1|admin|corp|389"; the Office 365 form is
                        ' "OFFICE_365|account".
                        My.Settings.sourceCredentials = Me.credsSourceAD.Server & "|" & Me.credsSourceAD.Username & "|" & Me.credsSourceAD.Domain & "|" & Me.credsSourceAD.Port.ToString
                        My.Settings.sourceMapiCredentials = "SourceMAPI (" & Me.credsSourceAD.Domain & ")|" & Me.credsSourceMAPI.Account
                        My.Settings.Save()
                    Else
                        My.Settings.sourceCredentials = "OFFICE_365|" & Me.credsSourceOffice365.Account
                        My.Settings.Save()
                    End If

                    ' try to populate target credentials
                    ' load target credentials
                    Dim targetCredentials() As String = My.Settings.targetCredentials.Split("|"c)

                    ' The saved target string is recognised by part count: two parts for the
                    ' Office 365 form, four for the AD form; any other count leaves the target
                    ' fields unchanged.
                    If migrationPack.IsOffice365BasedTarget AndAlso My.Settings.targetCredentials.StartsWith("OFFICE_365") Then
                        If targetCredentials.Length = 2 Then
                            Me.credsTargetOffice365.Account = targetCredentials(1)
                        End If
                    Else
                        If targetCredentials.Length = 4 Then
                            Me.credsTargetAD.Server = targetCredentials(0)
                            Me.credsTargetAD.Username = targetCredentials(1)
                            Me.credsTargetAD.Domain = targetCredentials(2)
                            ' A non-numeric port makes CShort throw into the outer Catch, leaving
                            ' server, user and domain already assigned.
                            Me.credsTargetAD.Port = CShort(targetCredentials(3))
                        End If

                        ' load mapi target credentials
                        Try
                            ' A saved string with fewer than two parts makes the (1) index throw,
                            ' and the empty Catch leaves the MAPI fields as they were, except
                            ' Server if it was already set.
                            Dim targetMapiCredentials() As String = My.Settings.targetMapiCredentials.Split("|"c)
                            If targetMapiCredentials(0) <> String.Empty Then
                                Me.credsTargetMapi.Server = targetMapiCredentials(0)
                                Me.credsTargetMapi.Account = targetMapiCredentials(1)
                            End If
                        Catch ex As Exception
                        End Try
                    End If


                End If
            Catch ex As Exception

            End Try


            ' An unlock of the source account is attempted, and any failure is ignored.
            If Not migrationPack.IsOffice365BasedSource Then
                Try
                    Dim locked As New AcctLockout(credsSourceAD.Username, credsSourceAD.Domain, credsSourceAD.Password)
                    locked.UnlockAccount()
                Catch ex As Exception
                End Try
            End If

            ' The pattern matches version names ending in 2010, 2013, 2016 or 2019; ExchangeSE,
            ' 2003, 2007 and 5.5 skip publishing. It reads the domain controller cached above.
            If Regex.IsMatch(migrationPack.MigrationType.SourceExchangeVersion.ToString, "201[0369]$") Then
                ' check exclusions
                Me.PublishCASsToSolutionsContainer(migrationPack.MigrationType.SourceExchangeVersion, migrationPack.SourceEnvironment.DomainController.GetDirObject(False), ArrowDirection.Left)
            End If

            moveNext = True
            Return True
        End If

    End Function


    ''' <summary>
    ''' Maps the wizard's Exchange version to the settings enum, publishes CAS servers, then shows
    ''' the exclusions label for the side given by focus: Left for source, Right for target.
    ''' </summary>
    Private Function PublishCASsToSolutionsContainer(ByVal exVersion As MigrationType.ExchangeVersion, ByVal _config As System.DirectoryServices.DirectoryEntry, ByVal focus As System.Windows.Forms.ArrowDirection) As Boolean
        ' For a version with no matching Case, exsver keeps its default enum value when it is
        ' passed to the publish call.
        Dim exsver As CommonClasses.SolutionSettingsManager.SolutionSettings.Utility.ExServerVersion
        Select Case exVersion
            Case MigrationType.ExchangeVersion.Exchange2003 : exsver = CommonClasses.SolutionSettingsManager.SolutionSettings.Utility.ExServerVersion.Exchange2003
            Case MigrationType.ExchangeVersion.Exchange2007 : exsver = CommonClasses.SolutionSettingsManager.SolutionSettings.Utility.ExServerVersion.Exchange2007
            Case MigrationType.ExchangeVersion.Exchange2010 : exsver = CommonClasses.SolutionSettingsManager.SolutionSettings.Utility.ExServerVersion.Exchange2010
            Case MigrationType.ExchangeVersion.Exchange2013 : exsver = CommonClasses.SolutionSettingsManager.SolutionSettings.Utility.ExServerVersion.Exchange2013
            Case MigrationType.ExchangeVersion.Exchange2016 : exsver = CommonClasses.SolutionSettingsManager.SolutionSettings.Utility.ExServerVersion.Exchange2016
            Case MigrationType.ExchangeVersion.Exchange2019 : exsver = CommonClasses.SolutionSettingsManager.SolutionSettings.Utility.ExServerVersion.Exchange2019
            Case MigrationType.ExchangeVersion.ExchangeSE : exsver = CommonClasses.SolutionSettingsManager.SolutionSettings.Utility.ExServerVersion.ExchangeSE
            Case MigrationType.ExchangeVersion.Exchange55 : exsver = CommonClasses.SolutionSettingsManager.SolutionSettings.Utility.ExServerVersion.Exchange55

            Case Else
        End Select

        ' Publishing runs before the settings are read, so the CAS container read below includes
        ' what was just published.
        CommonClasses.SolutionSettingsManager.SolutionSettings.Utility.PublishCASsToSolutionsContainer(exsver, _config)
        Using sett As CommonClasses.SolutionSettingsManager.SolutionSettings = New CommonClasses.SolutionSettingsManager.SolutionSettings(_config)
            Dim productSetting = sett.Products(Process.GetCurrentProcess().MainModule.FileVersionInfo.ProductName)

            _config = CommonClasses.LDAP.Common.GetConfigContainer(_config, "")


            ' The label is hidden first and only shown again if an exclusion is found, so a state
            ' left from an earlier run is cleared.
            Select Case focus
                Case ArrowDirection.Left
                    Me.lblSourceCASExclusionsExist.Hide()
                Case ArrowDirection.Right
                    Me.lblTargetCASExclusionsExist.Hide()
            End Select


            Dim casContainer As CommonClasses.SolutionSettingsManager.SolutionSettings.CASLoadBalancingContainer = productSetting.ThisHost.CASContainer

            ' The query already keeps only CASs whose "excluded" value equals Boolean.TrueString
            ' ("True", a case-sensitive string match), and Exit For stops at the first one.
            For Each cas In (From c In casContainer.AllCASs Where c.Settings.Value("excluded") = Boolean.TrueString)

                If cas.Settings.Value("excluded") = Boolean.TrueString Then
                    Select Case focus
                        Case ArrowDirection.Left
                            Me.lblSourceCASExclusionsExist.Show()
                            Exit For
                        Case ArrowDirection.Right
                            Me.lblTargetCASExclusionsExist.Show()
                            Exit For
                        Case Else
                            Exit For
                    End Select
                End If


            Next


            ' Excluded certificate names also raise the label, but only for 2013, 2016 or 2019
            ' ("201[369]$" leaves out 2010); Left tests the source version and Right tests the
            ' target version.
            Select Case focus
                Case ArrowDirection.Left
                    If Regex.IsMatch(migrationPack.MigrationType.SourceExchangeVersion.ToString, "201[369]$") AndAlso casContainer.CertificateNamesContainer.AllExcludedNames.Length > 0 Then
                        Me.lblSourceCASExclusionsExist.Show()
                    End If
                Case ArrowDirection.Right

                    If Regex.IsMatch(migrationPack.MigrationType.TargetExchangeVersion.ToString, "201[369]$") AndAlso casContainer.CertificateNamesContainer.AllExcludedNames.Length > 0 Then
                        Me.lblTargetCASExclusionsExist.Show()
                    End If
            End Select


        End Using
    End Function

    ''' <summary>
    ''' Builds _Exchange2010Databases for 2010 and later targets from the first server's first
    ''' storage group. The failure case is reported through shouldReturn, which is set True only
    ''' when the list ends up Nothing or empty.
    ''' </summary>
    Private Function DoGetExchange2010DataBases(ByVal Err As String, ByRef shouldReturn As Boolean) As Boolean

        ' For other target versions nothing is queried, and the check below tests whatever
        ' _Exchange2010Databases held from before.
        If Regex.IsMatch(migrationPack.MigrationType.TargetExchangeVersion.ToString, "201[0369]$") Then
            Dim exServers As ArrayList
            Dim exStores As ArrayList
            Dim exStoregrp As ArrayList

            exServers = EllerixADHelperClass.EllerixADHelper.GetExchangeServers(Me.migrationPack.TargetEnvironment.ExchangeOrgInfo, credsTargetAD.Server, credsTargetAD.Port, credsTargetAD.Domain, credsTargetAD.Username, credsTargetAD.Password)
            ' Only exServers(0) and exStoregrp(0) are used, and an empty ArrayList at either step
            ' throws ArgumentOutOfRangeException, which this method does not catch.
            exStoregrp = EllerixADHelperClass.EllerixADHelper.GetExchangeStorageGroups(exServers(0), credsTargetAD.Server, credsTargetAD.Port, credsTargetAD.Domain, credsTargetAD.Username, credsTargetAD.Password, True)
            exStores = EllerixADHelperClass.EllerixADHelper.GetExchangeStores(exStoregrp(0), credsTargetAD.Server, credsTargetAD.Port, credsTargetAD.Domain, credsTargetAD.Username, credsTargetAD.Password, True)

            ' The list is replaced on each call, so databases from an earlier target are
            ' discarded.
            _Exchange2010Databases = New List(Of EllerixADHelperClass.EllerixADHelper.Ex2010Database)
            For Each db As EllerixADHelperClass.EllerixADHelper.EXStore In exStores
                ' MsExchOwningServer is stored under both MountedOnServer and Server, and every
                ' database is marked IsValid True.
                Dim dbProperty As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
                With db
                    dbProperty.Add("MountedOnServer", .MsExchOwningServer)
                    dbProperty.Add("Name", .Name)
                    dbProperty.Add("ExchangeLegacyDN", .LegacyExchangeDN)
                    dbProperty.Add("Server", .MsExchOwningServer)
                    dbProperty.Add("IsValid", True)
                    dbProperty.Add("DistinguishedName", .DistinguishedName)
                End With
                Me._Exchange2010Databases.Add(New EllerixADHelperClass.EllerixADHelper.Ex2010Database(dbProperty))
            Next
        End If
        ' The caller's Err text is appended after a blank line, and the PowerShell label is hidden
        ' before returning.
        If _Exchange2010Databases Is Nothing OrElse (_Exchange2010Databases.Count = 0) Then
            MsgBox("Failed to query target Database information using LDAP to the configuration container. Please make sure the account you provided has rights." & vbCrLf & vbCrLf & Err, MsgBoxStyle.Exclamation, "Exchange Requirements")
            lblpowershell2010.Visible = False
            Me.Refresh()
            shouldReturn = True
            Return False

        End If
    End Function


End Class
