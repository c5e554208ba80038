' Validates the target side of a migration wizard and, when every check passes, records the target
' environment in migrationPack and lets the wizard advance. VerifyTargetAD takes one of two paths.
' For an Active Directory target it checks the AD and MAPI credential fields, probes the domain
' controller, reads the Exchange organization, and registers this workstation under its computer
' object. For an Office 365 target it starts a PowerShell proxy and reads tenant, organization and
' domain data. The paths then join: a source/target organization comparison, Exchange
' 2010-or-later server and database discovery, a server-list confirmation dialog, and credential
' persistence. On failure a step shows a message and returns False, usually also clearing moveNext
' and hiding lbltargetChecks.
Imports UI.EnvironmentPickers
Imports System.DirectoryServices
Imports System.ServiceProcess
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon.EllerixADHelperClass
Imports Ellerix.CommonClasses

Partial Public Class FormMigrationLight
    Inherits System.Windows.Forms.Form

    Private Function VerifyTargetAD() As Boolean

        ' Set on entry, before any check runs, so it is already True even when validation fails
        ' further down.
        warnResetSettings = True

        ' Filled only on the Office 365 path; for an AD target it stays Nothing and the manual
        ' organization build below is skipped.
        Dim _office365OrgInfo As Ellerix.MSOL.Office365OrgInfo = Nothing

        ' credentials checks
        If migrationPack.IsOffice365BasedTarget = False Then

            ' Comparing with Nothing treats an unset port as missing, so the LDAP probe below is
            ' never tried without a port.
            If credsTargetAD.Port = Nothing Then
                MsgBox("you must specify the LDAP port in order to move next, the LDAP port cannot be empty", MsgBoxStyle.Information, "LDAP Port")
                moveNext = False
                lbltargetChecks.Visible = False
                Return False
            End If

            ' The three fields are tested together, so any one empty value stops the step with the
            ' same message before any network call is made.
            If credsTargetAD.Domain = String.Empty OrElse _
               credsTargetAD.Username = String.Empty OrElse _
               credsTargetAD.Password = "" Then

                MsgBox(Ellerix.TORRADORCommon.EnumAndConstant.VerifyUserNameandDomainError, _
                       MsgBoxStyle.Information, "Domain and Username")

                moveNext = False
                lbltargetChecks.Visible = False
                Return False
            End If

            ' The server must answer as an AD-based LDAP server before the host-name test runs, so
            ' an unreachable address fails here rather than at the IP check.
            If Not DomainObjects.EllerixDomainController.IsAdBasedLdapServer(credsTargetAD.Server, CStr(credsTargetAD.Port), credsTargetAD.Username, credsTargetAD.Domain, credsTargetAD.Password, False) Then

                MsgBox(Ellerix.TORRADORCommon.EnumAndConstant.ValidationChecked, _
                       MsgBoxStyle.Information, "DC failed checks")

                moveNext = False
                lbltargetChecks.Visible = False
                Return False
            End If

            ' A literal IP address is refused even after the probe succeeded; only a host name is
            ' accepted for the target domain controller.
            If EllerixADHelper.IsIpAddress(credsTargetAD.Server) Then
                MsgBox("You must use a host name and not an IP address when specifying the target domain controller.", MsgBoxStyle.Exclamation, "Host name not provided")
                moveNext = False
                lbltargetChecks.Visible = False
                Return False
            End If

            ' The MAPI label is derived from the AD domain; for example, domain CORP gives
            ' "TargetMAPI (CORP)", the same text saved to settings at the end.
            credsTargetMapi.Server = "TargetMAPI " & "(" & credsTargetAD.Domain & ")"

            ' Clears the red border left by an earlier failed attempt, so it shows only for the
            ' current problem.
            credsTargetMapi.grpMain.StateCommon.Border.Color1 = Nothing

            ' The three MAPI checks switch to the MAPI tab and outline the group in red before
            ' warning, and they stop at the first missing value: domain, then username, then
            ' password.
            If String.IsNullOrEmpty(credsTargetMapi.Domain) Then
                Me.tabsTargetCreds.SelectedTab = Me.pageCredsTargetMapi
                Me.credsTargetMapi.grpMain.StateCommon.Border.Color1 = System.Drawing.Color.Red
                ComponentFactory.Krypton.Toolkit.KryptonMessageBox.Show(Me, "The account entered is missing a domain value.  Please enter a valid account name.", "Invalid Account Name", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            Else

                If String.IsNullOrEmpty(credsTargetMapi.Username) Then
                    Me.tabsTargetCreds.SelectedTab = Me.pageCredsTargetMapi
                    Me.credsTargetMapi.grpMain.StateCommon.Border.Color1 = System.Drawing.Color.Red
                    ComponentFactory.Krypton.Toolkit.KryptonMessageBox.Show(Me, "The account entered is missing a username value.  Please enter a valid account name.", "Invalid Account Name", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False
                ElseIf String.IsNullOrEmpty(credsTargetMapi.Password) Then
                    Me.tabsTargetCreds.SelectedTab = Me.pageCredsTargetMapi
                    Me.credsTargetMapi.grpMain.StateCommon.Border.Color1 = System.Drawing.Color.Red
                    ComponentFactory.Krypton.Toolkit.KryptonMessageBox.Show(Me, "The account entered is missing a password value.  Please enter a valid password.", "Invalid Password", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False
                End If
            End If

        Else

            ' On the Office 365 path only the account and password fields are checked here; the
            ' real sign-in test happens in the connection loops below.
            If credsTargetOffice365.Account = String.Empty Then
                MsgBox("You must specify a Office 365 user name.", MsgBoxStyle.Exclamation, "User name not provided")
                moveNext = False
                lbltargetChecks.Visible = False
                Return False
            End If

            If credsTargetOffice365.Password = String.Empty Then
                MsgBox("You have not specified a password for the office 365 user " & _
                       credsTargetOffice365.Account & ". It's not supported to have a blank password.", MsgBoxStyle.Exclamation, "No password?")
                moveNext = False
                lbltargetChecks.Visible = False
                Return False
            End If

        End If
        ' end of credential checks

        lbltargetChecks.Visible = True
        ' Repaints at once so the checks label is visible before the long, blocking network calls
        ' that follow.
        Me.Refresh()

        If migrationPack.IsOffice365BasedTarget Then

            ' Verify that Office 365 can be accessed using the provided customer domain administrator account that is validated already.

            Const MAX_RETRY_COUNT As Integer = 3
            ' Count is raised before each attempt. The catch retries while 3 >= Count, so failures
            ' at counts 1, 2 and 3 retry, and the fourth failure reports the error: up to four
            ' attempts in all.
            Dim Count As Integer = 0

            Do

                Try
                    Count += 1
                    ' The proxy is stored in a field because the company, organization and domain
                    ' queries below all go through it.
                    Ellerix365Proxy = New Ellerix.MSOL.PowershellProxyInstance
                    Exit Do
                Catch ex As Exception
                    If MAX_RETRY_COUNT >= Count Then
                        Continue Do
                    Else
                        MsgBox("Could not launch the executable Ellerix.MSOLProxy.exe. The error was: " & ex.ToString, MsgBoxStyle.Critical, "Cant launch executable")
                        Return False
                    End If
                End Try
            Loop

            Const MAX_CONNECTION_RETRY_COUNT As Integer = 2
            Dim companyInfoRetries As Integer = 0

            ' Try to get basic company info as this uses the offline cached credentials for Office 365 and verifies that the passed credentials can get a hold of Office 365
            Do

                ' The counter rises only in the catch, so the limit of 2 allows three attempts:
                ' failures at 0 and 1 retry, and a failure at 2 reports the error.
                Try
                    ' An empty list makes companyInfo(0) throw, and a Nothing list throws at the
                    ' Else below; both reach the catch and count as a retry.
                    Dim companyInfo As List(Of Ellerix.MSOL.MSOLCompanyInfo) = Ellerix365Proxy.GetMsolCompanyInformation(credsTargetOffice365.Account, credsTargetOffice365.Password)

                    If Not companyInfo Is Nothing Then
                        ' Answering No returns False straight out of the loop without a retry,
                        ' because the return happens inside the Try.
                        If MsgBox("Please confirm tenant company information for this Office 365 session." & vbCrLf & vbCrLf _
                                  & "Is the information below correct? " & vbCrLf & companyInfo(0).ToString, MsgBoxStyle.YesNo, "Confirm Office 365 connection") = MsgBoxResult.No Then
                            Return False
                        Else

                            ' The scenario is switched to Office 365 only after the user confirms
                            ' that the tenant shown is the right one.
                            migrationPack.CurrentMigrationScenario = Ellerix.TORRADORCommon.EnumAndConstant.MigrationScenario.Office365

                        End If
                    Else
                        Throw New Exception("No MSOL Company Information was returned from Office 365")
                    End If

                    Exit Do
                Catch ex As Exception
                    If companyInfoRetries >= MAX_CONNECTION_RETRY_COUNT Then
                        MsgBox("Error connecting to Office 365 subscription. The error was: " & ex.Message, MsgBoxStyle.Critical, "Error connecting")
                        Return False
                    Else
                        companyInfoRetries += 1
                        Continue Do
                    End If
                End Try
            Loop

            ' Try to get list of accepted domains and actually get the organization object where the migration will occur.
            Try
                ' Kept in a local variable so the target organization can be built from it after
                ' the domain-controller step.
                _office365OrgInfo = Ellerix365Proxy.GetExchangeOrgDetails(credsTargetOffice365.Account, credsTargetOffice365.Password)

            Catch ex As Exception
                MsgBox("Error connecting to Office 365 Exchange Powershell. The error was: " & ex.Message, MsgBoxStyle.Critical, "Error connecting")
                Return False
            End Try

            ' Get list of domains in office 365 for the admin to pick from if required.
            Try

                ' Stored in a field for later use; failing here also hides lblpowershell2010
                ' before returning.
                _office365Domains = Ellerix365Proxy.GetMSOLDomains(credsTargetOffice365.Account, credsTargetOffice365.Password)

            Catch ex As Exception
                MsgBox("Error connecting to Office 365 Exchange Powershell to get list of accepted Domains. The error was: " & ex.Message, MsgBoxStyle.Critical, "Error connecting")
                lblpowershell2010.Visible = False
                Me.Refresh()
                Return False
            End Try

        End If

        ' Assigned only on the AD path; for an Office 365 target it stays Nothing and is stored
        ' that way in TargetEnvironment below.
        Dim newdc As EllerixDomainController

        Try

            'Create the target domain controller object using gathered information
            If Not migrationPack.IsOffice365BasedTarget Then
                ' Any exception while building the domain controller object is reported as a
                ' credential failure by the shared catch.
                newdc = New EllerixDomainController(credsTargetAD.Server, CStr(credsTargetAD.Port), credsTargetAD.Username, credsTargetAD.Domain, credsTargetAD.Password, True, False, False)
            Else
                migrationPack.TargetOffice365Info.Office365UserName = credsTargetOffice365.Account
                ' The password goes through a setter method, while the user name is assigned
                ' directly.
                migrationPack.TargetOffice365Info.SetOffice365Password(credsTargetOffice365.Password)
            End If

        Catch ex As Exception

            'Invalid Credentials
            MsgBox(Ellerix.TORRADORCommon.EnumAndConstant.ValidationChecked, MsgBoxStyle.Information, "Domain and User name")
            moveNext = False
            lbltargetChecks.Visible = False
            Return False

        End Try

        Dim appenv As New ADEnvironment
        Dim TargetOrg As EllerixADHelper.EXOrgInfo

        If Not migrationPack.IsOffice365BasedTarget Then
            ' Reads the Exchange organization from the AD forest; a Nothing result is caught by
            ' the check below.
            TargetOrg = EllerixADHelper.GetExchangeOrgInfoFromForest(credsTargetAD.Server, credsTargetAD.Port, credsTargetAD.Domain, credsTargetAD.Username, credsTargetAD.Password, False)
        Else ' building this manually
            ' A new, empty instance is created even when no Office 365 organization data came
            ' back, so the Nothing check below never fires on this path.
            TargetOrg = New EllerixADHelper.EXOrgInfo
            If _office365OrgInfo IsNot Nothing Then
                TargetOrg.OrgGUID = _office365OrgInfo.Guid.ToString
                TargetOrg.LegacyExchangeDN = _office365OrgInfo.LegacyExchangeDN
                TargetOrg.WhenCreated = _office365OrgInfo.WhenCreatedUTC
                TargetOrg.WhenChanged = _office365OrgInfo.WhenChangedUTC
                TargetOrg.Name = _office365OrgInfo.Name
                TargetOrg.DistinguishedName = _office365OrgInfo.DistinguishedName
            End If
        End If

        ' Without organization data the later GUID comparison and server discovery cannot run, so
        ' the step stops here.
        If IsNothing(TargetOrg) Then
            MsgBox(Ellerix.TORRADORCommon.EnumAndConstant.CouldNotGetExchangeOrgInfo, MsgBoxStyle.Critical, "Org Info failed")
            lbltargetChecks.Visible = False
            moveNext = False
            Return False
        End If

        If Not migrationPack.IsOffice365BasedTarget Then
            'Verify that we can read and write to the global config container
            Try
                ' Opening the settings store with the target credentials and reading this
                ' product's settings is the access test; any exception means the credentials lack
                ' access to the organization container.
                Using solset As New SolutionSettingsManager.SolutionSettings(credsTargetAD.Server, credsTargetAD.Port, credsTargetAD.Username, credsTargetAD.Domain, credsTargetAD.Password)
                    Dim ht2 = solset.Products.Product(Process.GetCurrentProcess().MainModule.FileVersionInfo.ProductName).Settings
                End Using
            Catch ex As Exception
                MsgBox("Could not read/write to the global settings container. Make sure the target user credentials has full access to the Exchange organization container and try again. The error was: " & ex.Message.ToString, MsgBoxStyle.Critical, "Error")
                moveNext = False
                Return False
            End Try

            ' Runs only after the settings-container access test succeeds, using the same AD
            ' credentials.
            DoHostUpdateToAD(credsTargetAD.Server, credsTargetAD.Port, credsTargetAD.Username, credsTargetAD.Domain, credsTargetAD.Password)

        End If

        ' The org comparison runs only when every condition holds: the source version is not Exchange55,
        ' source LDAP is not turned off, the migration is not intra-org, and ForceIntraOrg is off.
        If migrationPack.MigrationType.SourceExchangeVersion <> DomainObjects.MigrationType.ExchangeVersion.Exchange55 Then

            If chkNoLDAP_Source.Checked = False Then
                If Not migrationPack.MigrationType.IntraOrgMigration Then

                    If HelperClass.ObtainAppSetting("ForceIntraOrg", HelperClass.AppSettingType.TypeBoolean, "Control", False, "") = False Then

                        ' Both GUIDs must be non-empty, so a missing GUID on either side skips the
                        ' comparison rather than blocking.
                        If migrationPack.SourceEnvironment.ExchangeOrgInfo.OrgGUID <> String.Empty AndAlso _
                            TargetOrg.OrgGUID <> String.Empty Then
                            ' The comparison ignores case; for example, "ab12" and "AB12" count as
                            ' the same organization, and the step is refused.
                            If migrationPack.SourceEnvironment.ExchangeOrgInfo.OrgGUID.ToUpper = TargetOrg.OrgGUID.ToUpper Then
                                ' Only when both source and target are Office 365 is the Office
                                ' 365-specific message shown; any other pairing gets the general
                                ' one.
                                If migrationPack.IsOffice365BasedSource AndAlso migrationPack.IsOffice365BasedTarget Then
                                    MsgBox(Ellerix.TORRADORCommon.EnumAndConstant.SourceAndTargetOrgsMatchErrorO365, MsgBoxStyle.Critical, "Org validation failed")
                                Else
                                    MsgBox(Ellerix.TORRADORCommon.EnumAndConstant.SourceAndTargetOrgsMatchError, MsgBoxStyle.Critical, "Org validation failed")
                                End If

                                lbltargetChecks.Visible = False
                                moveNext = False
                                Return False
                            End If
                        End If
                    End If

                End If
            End If

        End If

        ' Creates the target environment if it has not been set yet, so the two assignments below
        ' never run against Nothing.
        If IsNothing(migrationPack.TargetEnvironment) Then
            migrationPack.TargetEnvironment = New ADEnvironment
        End If

        migrationPack.TargetEnvironment.DomainController = newdc
        migrationPack.TargetEnvironment.ExchangeOrgInfo = TargetOrg

        'Now we update this computers object so that we can push down application settings to these types of machines
        If HelperClass.ObtainAppSetting("DontUpdateComputerObject", HelperClass.AppSettingType.TypeBoolean, "Control", False, "") = False AndAlso Not migrationPack.IsOffice365BasedTarget Then
            Dim nosearchGC As Boolean = False
            Dim ldpserver As String = newdc.DomainControllerName
            Dim ldapcreds As System.Net.NetworkCredential = newdc.Credentials
            Dim ssltls As Boolean = True
            Dim ldapport As Integer = newdc.LdapPort
            ' Secure and ServerBind are OR-ed into a single flags value for the global catalog
            ' lookup.
            Dim authtype As Integer = AuthenticationTypes.Secure Or AuthenticationTypes.ServerBind
            Dim gcError As String = Nothing

            ' For a computer named PC1 this builds the filter "(&(objectClass=Computer)(cn=PC1))".
            Dim myCompObjCn As New Text.StringBuilder
            With myCompObjCn
                .Append("(&(objectClass=Computer)(cn=")
                .Append(My.Computer.Name)
                .Append("))")
            End With
            Dim compPropNames() As String = New String() {"cn", "distinguishedName", "dNSHostName"}
            ' The search root is the first global catalog found in the domain; if none is found
            ' the searcher is Nothing, which is handled just below.
            Dim myCompObjSearch As DirectorySearcher = Ellerix.CommonClasses.LDAP.Common.CreateDirectorySearcher(nosearchGC, Ellerix.CommonClasses.LDAP.ActiveDirectory.GetFirstGCInDomain(ldpserver, ldapcreds, ssltls, ldapport, authtype, gcError), SearchScope.Subtree, myCompObjCn.ToString, compPropNames)
            Dim myCompObject As SearchResult
            Try
                If Not myCompObjSearch Is Nothing Then
                    ' FindOne returns only the first match, and Nothing when this computer has no
                    ' object in the target directory.
                    myCompObject = myCompObjSearch.FindOne
                Else
                    MsgBox("Could not get a reference to a GC in the target domain to update console settings. Please make sure a GC is configured and that the GC host server is available.", vbExclamation, "Cant search GC")
                    Return False
                End If
            Catch ex As Exception
                MsgBox("Could not get a reference to the GC " & myCompObjSearch.SearchRoot.Path & " in the target domain to update console settings. Please make sure this GC is configured and that the host server is available.", vbExclamation, "Cant search GC")
                myCompObjSearch.Dispose()
                Return False
            End Try

            If myCompObject IsNot Nothing Then

                ' The computer object's distinguished name is both the write-access target and,
                ' below, the parent of the new settings container.
                Dim compObjPath As String = EllerixADHelperClass.GetSRProp(myCompObject, "distinguishedName", False)
                Dim adError As Exception = Nothing

                Dim writeCheckEntry As DirectoryEntry = EllerixADHelper.GetAdObject(compObjPath, newdc.Domain, newdc.UserName, newdc.Password, False, True, adError)
                ' Write access is tested before any attribute is prepared, so a denied user gets
                ' the local-administrator message instead of a failed create.
                Dim canWrite As Boolean = EllerixADHelperClass.VerifyWriteContainer(writeCheckEntry, False)
                If writeCheckEntry IsNot Nothing Then writeCheckEntry.Dispose()
                If canWrite Then

                    Dim htAppSettings As New Hashtable

                    'Default to a per OEM container name
                    htAppSettings.Item("adminDisplayName") = lblFileVersion.Text
                    htAppSettings.Item("adminDescription") = "Used to host application settings for " & Ellerix.TORRADORCommon.EnumAndConstant.ApplicationName(My.Application.IsOem)
                    htAppSettings.Item("description") = "Used to host application settings for " & Ellerix.TORRADORCommon.EnumAndConstant.ApplicationName(My.Application.IsOem)
                    ' Builds a UNC path from the host name and the data folder two levels above
                    ' CommonAppDataPath, with the drive colon replaced by "$". For example, host
                    ' pc1.example.local and C:\ProgramData\CompanyName\Product\1.0 give
                    ' \\pc1.example.local\C$\ProgramData\CompanyName.
                    htAppSettings.Item("msExchESEParamSystemPath") = "\\" & EllerixADHelperClass.GetSRProp(myCompObject, "dNSHostName", False) & "\" & System.IO.Path.GetDirectoryName(System.IO.Path.GetDirectoryName(Windows.Forms.Application.CommonAppDataPath)).Replace(":", "$")

                    ' The licence count is stored as an integer in containerInfo.
                    htAppSettings.Item("containerInfo") = CInt(licCount)
                    htAppSettings.Item("displayName") = EllerixADHelperClass.GetSRProp(myCompObject, "dNSHostName", False)

                    adError = Nothing
                    Dim cont As DirectoryEntry = EllerixADHelper.GetAdObject(EllerixADHelperClass.GetSRProp(myCompObject, "distinguishedName", False), newdc.Domain, newdc.UserName, newdc.Password, False, True, adError)
                    Dim contname As String = Ellerix.TORRADORCommon.EnumAndConstant.ApplicationName(My.Application.IsOem)

                    Dim mask As EllerixADHelperClass.CreateObject_ConfigFlags = CType(1644167168, EllerixADHelperClass.CreateObject_ConfigFlags)

                    ' Creates a child container named after the application, of class
                    ' msExchStorageGroup, under the computer object, with the attributes collected
                    ' above; the parent entry is disposed right after.
                    Dim DirEntry As DirectoryEntry = EllerixADHelperClass.CreateContainer(cont, contname, mask, htAppSettings, Nothing, "msExchStorageGroup")
                    If cont IsNot Nothing Then cont.Dispose()

                    ' A Nothing result means creation failed, so the searcher is disposed before
                    ' returning.
                    If DirEntry Is Nothing Then
                        MsgBox("Could not update the directory with application information. Please make sure you have the required permissions in the domain and that this computer is a member of the target domain you are migrating to.", MsgBoxStyle.Critical, "Cant update application information")
                        myCompObjSearch.Dispose()
                        Return False
                    End If

                    ' The path of the created container is kept in migrationPack for later steps;
                    ' the entry itself is then closed and disposed.
                    migrationPack.WizardHostDNPath = DirEntry.Path

                    DirEntry.Close()
                    DirEntry.Dispose()

                    myCompObjSearch.Dispose()

                Else
                    MsgBox("Could not create application settings object on object " & EllerixADHelperClass.GetSRProp(myCompObject, "distinguishedName", False) & ". Please make sure the user " & newdc.Domain & "\" & newdc.UserName & " is a local administrator of this workstation and has rights to this computers object in the directory. Please make sure you have the required permissions in the domain and that this computer is a member of the target domain you are migrating to.", MsgBoxStyle.Critical, "Cant update application information")
                    myCompObjSearch.Dispose()
                    Return False
                End If
            Else
                MsgBox("Could not locate this computers directory entry in the target domain. Please make sure you have the required permissions in the domain and that this computer is a member of the target domain you are migrating to.", MsgBoxStyle.Critical, "Cant update application information")
                myCompObjSearch.Dispose()
                Return False
            End If
        End If

        ' get exchange 2010 or higher servers
        If (System.Text.RegularExpressions.Regex.IsMatch(cbotargetExchangeVersion.Text, "201[0369]$")) Then

            ' get exchange 2010 servers
            Dim exchservers As ArrayList = EllerixADHelper.GetExchangeServers(migrationPack.TargetEnvironment.ExchangeOrgInfo, credsTargetAD.Server, CType(credsTargetAD.Port, Integer), credsTargetAD.Domain, credsTargetAD.Username, credsTargetAD.Password)
            ' A new list is made on each run so repeated validation does not add servers twice.
            _Exchange2010Servers = (New List(Of EllerixADHelper.EX2010Server)())
            For Each ex2010 As EllerixADHelper.EXServerInfo In exchservers
                Dim newex As New EllerixADHelper.EX2010Server
                newex.DN = ex2010.DistinguishedName
                newex.LegDN = ex2010.LegacyExchangeDN
                newex.ServerName = ex2010.ServerName
                newex.IsValid = True
                newex.AdminDisplayVersion = ex2010.VersionInformation
                newex.MemberofADSite = ex2010.ServerSite
                ' Each role flag comes from one bit of ServerRoles; for example, a value of 6 (2 +
                ' 4) sets IsMailboxServer and IsCASServer and leaves IsHUBTransport and IsUMServer
                ' False.
                newex.IsCASServer = If(CBool((ex2010.ServerRoles And 4)), True, False)
                newex.IsHUBTransport = If(CBool((ex2010.ServerRoles And 16)), True, False)
                newex.IsMailboxServer = If(CBool((ex2010.ServerRoles And 2)), True, False)
                newex.IsUMServer = If(CBool((ex2010.ServerRoles And 32)), True, False)
                _Exchange2010Servers.Add(newex)
            Next

            Dim mScope As String = String.Empty
            ' A Boolean set to Nothing starts as False. The database result is returned only when
            ' the call sets shouldReturn to True; otherwise DbResults is ignored and the step carries on.
            Dim shouldReturn As Boolean = Nothing

            ' mScope starts empty and is passed together with shouldReturn into the database
            ' lookup.
            Dim DbResults As Boolean = DoGetExchange2010DataBases(mScope, shouldReturn)
            If shouldReturn = True Then
                Return DbResults
            End If

        End If

        ' When the 2010-or-later block was skipped, these fields keep whatever values they held
        ' before this call.
        migrationPack.TargetEnvironment.ExchangeOrgInfo.Exchange2010OrHigherSevers = _Exchange2010Servers
        migrationPack.TargetEnvironment.ExchangeOrgInfo.Exchange2010OrHigher_Databases = _Exchange2010Databases
        lblpowershell2010.Visible = False
        Me.Refresh()

        ' The server list below is read over the port entered by the user.
        If migrationPack.IsOffice365BasedTarget = False Then

            'Populate the exchange servers in the domain
            _TargetExchServers = EllerixADHelper.GetExchangeServers(migrationPack.TargetEnvironment.ExchangeOrgInfo, migrationPack.TargetEnvironment.DomainController.DomainControllerName, migrationPack.TargetEnvironment.DomainController.LdapPort, migrationPack.TargetEnvironment.DomainController.Domain, migrationPack.TargetEnvironment.DomainController.UserName, migrationPack.TargetEnvironment.DomainController.Password)

            ' Each branch shows the server-list dialog for the chosen version. Cancel aborts the
            ' step; any other result stores that version. Text matching none of the exact strings
            ' shows no dialog and leaves the stored version unchanged.
            If cbotargetExchangeVersion.Text = "Microsoft Exchange 2000" Then
                Dim exCollect As New frmTargetServerListVerify(_TargetExchServers, ExchangeVersions.Ex2000)
                Dim ex2kres = exCollect.ShowDialog(Me)
                exCollect.Dispose()
                If ex2kres = Windows.Forms.DialogResult.Cancel Then
                    Return False
                End If
                migrationPack.MigrationType.TargetExchangeVersion = DomainObjects.MigrationType.ExchangeVersion.Exchange2000
            ElseIf cbotargetExchangeVersion.Text = "Microsoft Exchange 2003" Then
                Dim exCollect As New frmTargetServerListVerify(_TargetExchServers, ExchangeVersions.Ex2003)
                Dim ex2kres = exCollect.ShowDialog(Me)
                exCollect.Dispose()
                If ex2kres = Windows.Forms.DialogResult.Cancel Then
                    Return False
                End If
                migrationPack.MigrationType.TargetExchangeVersion = DomainObjects.MigrationType.ExchangeVersion.Exchange2003
            ElseIf cbotargetExchangeVersion.Text = "Microsoft Exchange 2007" Then
                Dim exCollect As New frmTargetServerListVerify(_TargetExchServers, ExchangeVersions.Ex2007)
                Dim ex2kres = exCollect.ShowDialog(Me)
                exCollect.Dispose()
                If ex2kres = Windows.Forms.DialogResult.Cancel Then
                    Return False
                End If
                migrationPack.MigrationType.TargetExchangeVersion = DomainObjects.MigrationType.ExchangeVersion.Exchange2007

            ElseIf cbotargetExchangeVersion.Text = "Microsoft Exchange 2010" Then

                'Populate the exchange servers in the domain
                Dim exCollect As New frmTargetServerListVerify(_TargetExchServers, ExchangeVersions.Ex2010)
                Dim ex2kres = exCollect.ShowDialog(Me)
                exCollect.Dispose()
                If ex2kres = Windows.Forms.DialogResult.Cancel Then
                    Return False
                End If

                migrationPack.MigrationType.TargetExchangeVersion = DomainObjects.MigrationType.ExchangeVersion.Exchange2010
            ElseIf cbotargetExchangeVersion.Text = "Microsoft Exchange 2013" Then

                'Populate the exchange servers in the domain
                Dim exCollect As New frmTargetServerListVerify(_TargetExchServers, ExchangeVersions.Ex2013)
                Dim ex2kres = exCollect.ShowDialog(Me)
                exCollect.Dispose()
                If ex2kres = Windows.Forms.DialogResult.Cancel Then
                    Return False
                End If

                migrationPack.MigrationType.TargetExchangeVersion = DomainObjects.MigrationType.ExchangeVersion.Exchange2013
            ElseIf cbotargetExchangeVersion.Text = "Microsoft Exchange 2016" Then

                'Populate the exchange servers in the domain
                Dim exCollect As New frmTargetServerListVerify(_TargetExchServers, ExchangeVersions.Ex2016)
                Dim ex2kres = exCollect.ShowDialog(Me)
                exCollect.Dispose()
                If ex2kres = Windows.Forms.DialogResult.Cancel Then
                    Return False
                End If

                migrationPack.MigrationType.TargetExchangeVersion = DomainObjects.MigrationType.ExchangeVersion.Exchange2016

            ElseIf cbotargetExchangeVersion.Text = "Microsoft Exchange 2019" Then
                ' get 2019 servers
                'Populate the exchange servers in the domain
                Dim exCollect As New frmTargetServerListVerify(_TargetExchServers, ExchangeVersions.Ex2019)
                Dim ex2kres = exCollect.ShowDialog(Me)
                exCollect.Dispose()
                If ex2kres = Windows.Forms.DialogResult.Cancel Then
                    Return False
                End If

                migrationPack.MigrationType.TargetExchangeVersion = DomainObjects.MigrationType.ExchangeVersion.Exchange2019
            End If

        End If

        ' Tested against the enum name, for example "Exchange2019". For an Office 365 target the
        ' version chain above is skipped, so the value tested is whatever was already stored.
        If System.Text.RegularExpressions.Regex.IsMatch(migrationPack.MigrationType.TargetExchangeVersion.ToString, "201[0369]$") Then
            'Publish CAS servers to solutions container
            PublishCASsToSolutionsContainer(migrationPack.MigrationType.TargetExchangeVersion, _
                                            migrationPack.TargetEnvironment.DomainController.GetDirObject(False), _
                                            ArrowDirection.Right)
        End If

        'Save the users credentials to settings only if the user is not using the settings file
        If My.Settings.UseSettingsFile = False Then
            ' For an AD target the string is "server|username|domain|port", for example
            ' "dc1.example.local|admin|CORP|389"; no password is part of either saved string.
            If migrationPack.IsOffice365BasedTarget = False Then
                My.Settings.targetCredentials = credsTargetAD.Server & _
                                                  "|" & _
                                                  credsTargetAD.Username & _
                                                  "|" & _
                                                  credsTargetAD.Domain & _
                                                  "|" & _
                                                  credsTargetAD.Port.ToString

                ' Stores the MAPI label built earlier together with the MAPI account, separated by
                ' "|".
                My.Settings.targetMapiCredentials = "TargetMAPI " & _
                                             "(" & credsTargetAD.Domain & _
                                             ")|" & _
                                             credsTargetMapi.Account
            Else
                ' The "OFFICE_365" prefix takes the place of the server field, so the saved string
                ' tells an Office 365 target apart from an AD one.
                My.Settings.targetCredentials = "OFFICE_365|" & _
                                                  credsTargetOffice365.Account
            End If

            ' Save is called only when no settings file is in use, so the saved credentials change
            ' only in that mode.
            My.Settings.Save()
        End If

        lbltargetChecks.Visible = False
        ' moveNext is set True only here, after every check has passed.
        moveNext = True
        Return True

    End Function

End Class
