' Validates the source Active Directory credentials entered in the migration form and, if they
' pass, stores the source environment on the shared migrationPack. VerifySourceAD runs its checks
' in a fixed order: port, required fields, host name versus IP, an AD-based LDAP server, a domain
' controller connection, Exchange organization info and settings-container access. It stops with a
' message at the first failure. Every return sets the moveNext field to match its result. For
' Exchange 2010, 2013, 2016 and 2019 sources it then calls PublishCASsToSolutionsContainer, which
' also sets the CAS-exclusion labels. DoGetExchange2010DataBases loads the database list through
' the PowerShell instance and tells its caller to stop through a ByRef flag.
Imports Ellerix.Components
Imports System.Text.RegularExpressions
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.EnumAndConstant
Imports Ellerix.TORRADORCommon.MigWizard
Imports Ellerix.TORRADORCommon.EllerixADHelperClass
Imports Ellerix.TORRADORCommon.EllerixADHelperClass.EllerixADHelper
Imports Ellerix.TORRADORCommon.DomainObjects
Imports System.ServiceProcess

Imports Ellerix.CommonClasses
Imports Ellerix.CommonClasses.SolutionSettingsManager
Imports Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings
Imports Ellerix.CommonClasses.LDAP
Imports System.DirectoryServices

Partial Public Class FormMigration
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns True only after all checks pass and the source state is saved. Each earlier return
    ''' leaves moveNext False and may switch the credentials tab to the LDAP page so the user can
    ''' correct the input.
    ''' </summary>
    Private Function VerifySourceAD() As Boolean

        Dim sourceDc As EllerixDomainController

        ' A port of zero means the LDAP port was never set, so no connection is tried.
        If credsSourceAD.Port = 0 Then
            Me.tabsSourceCreds.SelectedTab = Me.pageCredsSourceLDAP
            MsgBox(EnumAndConstant.LDAPIncorrectlySet, MsgBoxStyle.Information, EnumAndConstant.LDAPPortCaption)
            moveNext = False
            Return False
        End If
        If (String.IsNullOrEmpty(Me.credsSourceAD.Username) OrElse String.IsNullOrEmpty(Me.credsSourceAD.Domain) OrElse String.IsNullOrEmpty(Me.credsSourceAD.Password)) Then
            Me.tabsSourceCreds.SelectedTab = Me.pageCredsSourceLDAP
            ' The same missing-field case has its own message and caption when the source is
            ' Exchange 2000.
            If migrationPack.MigrationType.SourceExchangeVersion <> DomainObjects.MigrationType.ExchangeVersion.Exchange2000 Then
                MsgBox(EnumAndConstant.VerifyUserNameandDomainError, MsgBoxStyle.Information, EnumAndConstant.VerifyUserNameandDomainCaption)
            Else
                MsgBox(EnumAndConstant.VerifyUserNameandDomainErrorEx55, MsgBoxStyle.Information, EnumAndConstant.VerifyUserNameandDomainCaptionEx55)
            End If
            moveNext = False
            Return False
        End If

        ' Only a host name is accepted. An IP address in Server is rejected before any directory
        ' call.
        If (EllerixADHelper.IsIpAddress(credsSourceAD.Server)) Then
            MsgBox(EnumAndConstant.UseHostNameInsteadOfIPAddress, MsgBoxStyle.Exclamation, EnumAndConstant.HostNameNotProvidedCaption)
            moveNext = False
            Return False
        End If

        ' This cheap probe runs before the domain controller is built, so a server that is not
        ' AD-based fails with the general validation message instead of an exception.
        If (Not DomainObjects.EllerixDomainController.IsAdBasedLdapServer(credsSourceAD.Server, CInt(credsSourceAD.Port), credsSourceAD.Username, credsSourceAD.Domain, credsSourceAD.Password)) Then
            MsgBox(EnumAndConstant.ValidationChecked, MsgBoxStyle.Information, EnumAndConstant.ValidationCheckedCaption)
            moveNext = False
            Return False
        End If
        ' The label is shown, and Refresh paints it now, because the calls below block the UI
        ' thread. Every failure return after this point hides it again.
        lblSourceValidate.Visible = True
        Me.Refresh()
        Try
            sourceDc = New EllerixDomainController(credsSourceAD.Server, CInt(credsSourceAD.Port), credsSourceAD.Username, credsSourceAD.Domain, credsSourceAD.Password,
                                                    True)
        Catch ex As Exception
            ' The ShowExceptionDetail app setting defaults to False. When it is True, the full
            ' exception text is added after a carriage return. Otherwise only the generic
            ' validation message is shown.
            Dim showExcepDetails As Boolean = CType(HelperClass.ObtainAppSetting(AppSettingName:="ShowExceptionDetail", AppSetType:=HelperClass.AppSettingType.Control, DefaultValue:=False), Boolean)
            MsgBox(EnumAndConstant.ValidationChecked & IIf(showExcepDetails, vbCr & ex.ToString, ""),
                   MsgBoxStyle.Information, EnumAndConstant.VerifyUserNameandDomainCaption)
            lblSourceValidate.Visible = False
            moveNext = False
            Return False
        End Try

        ' use55Methods is False, so the forest lookup uses the non-5.5 query path even when the
        ' source is Exchange 2000.
        Dim exOrgInfo As EllerixADHelperClass.EllerixADHelper.EXOrgInfo = EllerixADHelperClass.EllerixADHelper.GetExchangeOrgInfoFromForest(credsSourceAD.Server, CInt(credsSourceAD.Port), credsSourceAD.Domain, credsSourceAD.Username, credsSourceAD.Password, use55Methods:=False)

        If IsNothing(exOrgInfo) Then
            MsgBox(EnumAndConstant.CouldNotGetExchangeOrgInfo, MsgBoxStyle.Critical, "Org Info failed")
            lblSourceValidate.Visible = False
            moveNext = False
            Return False
        End If

        ' The old domain controller name is captured before the assignment below replaces it.
        ' Later it decides whether the contact settings tied to the old source must be cleared.
        Dim previousDcName As String = String.Empty
        If migrationPack.SourceEnvironment.DomainController IsNot Nothing AndAlso Not migrationPack.SourceEnvironment.DomainController.DomainControllerName Is Nothing Then
            previousDcName = migrationPack.SourceEnvironment.DomainController.DomainControllerName
        End If
        migrationPack.SourceEnvironment.ExchangeOrgInfo = exOrgInfo
        migrationPack.SourceEnvironment.DomainController = sourceDc

        Try
            ' Opening the solution settings and resolving this product's Settings container acts
            ' as an access check. Any exception, whether from the constructor or the product
            ' lookup, aborts validation. Disposal happens through Using.
            Using _solSets As New SolutionSettings(credsSourceAD.Server, CInt(credsSourceAD.Port), credsSourceAD.Username, credsSourceAD.Domain, credsSourceAD.Password)
                With _solSets.Products.Product(System.Diagnostics.Process.GetCurrentProcess.MainModule.FileVersionInfo.ProductName).Settings
                End With
            End Using
        Catch ex As Exception
            MsgBox("Could not read/write to the global settings container. Make sure the target user credentials has full access to the Exchange organization container and try again. The error was: " & ex.Message.ToString, MsgBoxStyle.Critical, "Error")
            lblSourceValidate.Visible = False
            moveNext = False
            Return False
        End Try

        ' DoHostUpdateToAD runs only after the settings container has proved reachable.
        DoHostUpdateToAD(credsSourceAD.Server, credsSourceAD.Port, credsSourceAD.Username, credsSourceAD.Domain, credsSourceAD.Password)

        lblSourceValidate.Visible = False

        ' For an intra-organization migration, this flag makes a later step warn before settings
        ' are reset.
        If chkIntraOrgMigration.Checked Then
            warnResetSettings = True
        End If


        ' Reset happens only when a previous name existed and differs. For example, a previous
        ' "DC1" and a new "DC2" clear the contact location, SMTP namespace options and cached
        ' contact settings, and select option 0. On the first validation, previousDcName is empty,
        ' so nothing is reset.
        If previousDcName <> String.Empty AndAlso Not migrationPack.SourceEnvironment.DomainController.DomainControllerName.Equals(previousDcName) Then
            migrationPack.UISettings.UICOExistenceSettings.ContactCreationOptions.ContactLocationInSource = String.Empty
            migrationPack.UISettings.UICOExistenceSettings.ContactCreationOptions.SmtpNamespaceOption = New SmtpNamespaceOptions
            contactsCreationSettings = Nothing
            rdoCoexistoptions.CheckedIndex = 0
            txtContactCreateoption.Text = String.Empty

        End If



        Try
            ' Credentials are saved to user settings only when no settings file is in use. The
            ' password is never written.
            If My.Settings.UseSettingsFile = False Then
                ' The format is "server|user|domain|port". The target block below reads its own
                ' credentials back in the same four-field layout.
                My.Settings.sourceCredentials = String.Concat(credsSourceAD.Server, "|", credsSourceAD.Username, "|", credsSourceAD.Domain, "|", credsSourceAD.Port.ToString)
                My.Settings.sourceMapiCredentials = String.Concat("SourceMAPI (", credsSourceAD.Domain, ")|", credsSourceMAPI.Account)
                My.Settings.Save()
                Dim itms = My.Settings.targetCredentials.Split("|"c)
                ' An Office 365 target is stored as two fields, "OFFICE_365|account", so only the
                ' account is restored.
                If migrationPack.IsOffice365BasedTarget AndAlso My.Settings.targetCredentials.StartsWith("OFFICE_365") Then
                    If itms.Length = 2 Then
                        credsTargetOffice365.Account = itms(1)
                    End If
                Else
                    ' A value with any other field count is ignored. If the port field is not
                    ' numeric, CShort throws into the empty outer Catch, and Server, Username and
                    ' Domain stay assigned.
                    If itms.Length = 4 Then
                        credsTargetAD.Server = itms(0)
                        credsTargetAD.Username = itms(1)
                        credsTargetAD.Domain = itms(2)
                        credsTargetAD.Port = CShort(itms(3))
                    End If
                    Try
                        ' If the stored value has only one field, t(1) throws after Server has
                        ' been set. The inner Catch then leaves Account unchanged.
                        Dim t = My.Settings.targetMapiCredentials.Split("|"c)
                        If t(0) <> String.Empty Then
                            credsTargetMapi.Server = t(0)
                            credsTargetMapi.Account = t(1)
                        End If
                    Catch ex As Exception

                    End Try

                End If
            End If

        Catch ex As Exception

        End Try

        ' The unlock attempt is best effort. Any failure is swallowed and does not affect the
        ' result.
        Try
            Dim als As New AcctLockout(credsSourceAD.Username, credsSourceAD.Domain, credsSourceAD.Password)
            als.UnlockAccount()
        Catch
        End Try
        ' The pattern tests the end of the enum name. "Exchange2016" matches, but
        ' "Exchange2010SP2" and "Exchange2010SP3" end in "SP2"/"SP3" and do not, so those sources
        ' skip CAS publishing and mailbox creation.
        If System.Text.RegularExpressions.Regex.IsMatch(migrationPack.MigrationType.SourceExchangeVersion.ToString, "201[0369]$") Then
            PublishCASsToSolutionsContainer(migrationPack.MigrationType.SourceExchangeVersion, migrationPack.SourceEnvironment.DomainController.GetDirObject(False), ArrowDirection.Left)
            ' The version number is the first run of digits in the combo box text. For example,
            ' "Exchange 2016" gives 2016. Text with no digits makes CInt fail on an empty string.
            Dim iver = CInt(System.Text.RegularExpressions.Regex.Match(cboSourceExchangeVersion.Text, "[0-9]+").Value)
            LDAP.Utilities.CreateEllerixSystemMailbox(migrationPack.SourceEnvironment.DomainController.GetDirObject(False), iver, "")
        End If


        moveNext = True


        Return True

    End Function


    ''' <summary>
    ''' focus selects which labels are updated: Left for the source labels, Right for the target
    ''' labels.
    ''' </summary>
    Private Function PublishCASsToSolutionsContainer(exVersion As DomainObjects.MigrationType.ExchangeVersion, _config As DirectoryEntry, Optional focus As ArrowDirection = Nothing) As Boolean
        Dim sourceExchangeVersion As Utility.ExServerVersion
        Select Case exVersion
            Case DomainObjects.MigrationType.ExchangeVersion.Exchange2007 : sourceExchangeVersion = Utility.ExServerVersion.Exchange2007
            Case DomainObjects.MigrationType.ExchangeVersion.Exchange2010 : sourceExchangeVersion = Utility.ExServerVersion.Exchange2010
            Case DomainObjects.MigrationType.ExchangeVersion.Exchange2013 : sourceExchangeVersion = Utility.ExServerVersion.Exchange2013
            Case DomainObjects.MigrationType.ExchangeVersion.Exchange2016 : sourceExchangeVersion = Utility.ExServerVersion.Exchange2016
            Case DomainObjects.MigrationType.ExchangeVersion.Exchange2019 : sourceExchangeVersion = Utility.ExServerVersion.Exchange2019
            Case DomainObjects.MigrationType.ExchangeVersion.Exchange2010SP2 : sourceExchangeVersion = Utility.ExServerVersion.Exchange2010SP2
            Case DomainObjects.MigrationType.ExchangeVersion.Exchange2010SP3 : sourceExchangeVersion = Utility.ExServerVersion.Exchange2010SP3
            Case DomainObjects.MigrationType.ExchangeVersion.Exchange2003 : sourceExchangeVersion = Utility.ExServerVersion.Exchange2003
            ' The Exchange2000 case assigns nothing, so sourceExchangeVersion keeps its default
            ' value.
            Case DomainObjects.MigrationType.ExchangeVersion.Exchange2000
        End Select

        ' The publish runs before the settings are opened, so the CAS list read below includes
        ' what was just written.
        SolutionSettings.Utility.PublishCASsToSolutionsContainer(sourceExchangeVersion, _config)
        Using _solSets As New SolutionSettings(_config)
            Dim prodCont As SolutionSettings.ProductContainer = _solSets.Products.Product(System.Diagnostics.Process.GetCurrentProcess.MainModule.FileVersionInfo.ProductName)
            _config = LDAP.Common.GetConfigContainer(_config, "")
            ' The label is hidden first, so an exclusion found by an earlier run does not stay
            ' visible when none exist now.
            If focus = ArrowDirection.Left Then
                lblSourceCASExclusionsExist.Hide()
            ElseIf focus = ArrowDirection.Right Then
                lblTargetCASExclusionsExist.Hide()
            End If
            ' A CAS counts as excluded when its "excluded" setting equals Boolean.TrueString
            ' ("True"). The loop exits at the first match, because one excluded CAS is enough to
            ' show the label.
            For Each cas In (From d In prodCont.ThisHost.CASContainer.AllCASs Where d.Settings.Value("excluded") = Boolean.TrueString)
                If focus = ArrowDirection.Left Then
                    lblSourceCASExclusionsExist.Show()
                    Exit For
                ElseIf focus = ArrowDirection.Right Then
                    lblTargetCASExclusionsExist.Show()
                    Exit For
                End If
            Next
            If focus = ArrowDirection.Left Then
                ' Excluded certificate names are checked only for 2013, 2016 and 2019. "201[369]$"
                ' leaves out 2010. A non-empty AllExcludedNames array shows the label even when no
                ' CAS is excluded.
                If System.Text.RegularExpressions.Regex.IsMatch(migrationPack.MigrationType.SourceExchangeVersion.ToString, "201[369]$") Then
                    If prodCont.ThisHost.CASContainer.CertificateNamesContainer.AllExcludedNames.Length > 0 Then
                        lblSourceCASExclusionsExist.Show()
                    End If
                End If

            ElseIf focus = ArrowDirection.Right Then
                If System.Text.RegularExpressions.Regex.IsMatch(migrationPack.MigrationType.TargetExchangeVersion.ToString, "201[369]$") Then
                    If prodCont.ThisHost.CASContainer.CertificateNamesContainer.AllExcludedNames.Length > 0 Then
                        lblTargetCASExclusionsExist.Show()
                    End If
                End If
            End If
        End Using


    End Function


    ''' <summary>
    ''' shouldReturn is False unless the query fails. The caller uses it to tell a failed lookup
    ''' from a normal return. Err is the caller's error text, which is appended to the message.
    ''' </summary>
    Private Function DoGetExchange2010DataBases(Err As String, ByRef shouldReturn As Boolean) As Boolean
        shouldReturn = False
        ' The field is cleared first, so if GetDatabases throws, no stale list from an earlier
        ' query stays in it.
        _Exchange2010Databases = Nothing
        _Exchange2010Databases = _Exchange2010OrHigherPowerShellInstance.GetDatabases()
        ' Both a null result and an empty collection are treated as failure, because the target
        ' database information cannot be used in either case.
        If _Exchange2010Databases Is Nothing OrElse _Exchange2010Databases.Count = 0 Then
            MsgBox("Failed to query target Database information using Remote Powershell (WinRM). Please make sure the account you provided has rights, Powershell 2.0 and WinRm are installed, and this host is a member of the Exchange forest." & vbCrLf & vbCrLf & Err, MsgBoxStyle.Exclamation, "Exchange Requirements")
            ' The PowerShell progress label is hidden, and the form is refreshed, before control
            ' goes back to the caller.
            lblpowershell2010.Visible = False
            Me.Refresh()
            shouldReturn = True
            Return False

        End If
    End Function


End Class
