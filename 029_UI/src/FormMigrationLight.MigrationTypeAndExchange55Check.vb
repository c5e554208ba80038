' Maps the source and target version combo choices onto the migration pack, pre-fills saved
' credentials, and checks an Exchange 5.5 source over LDAP before the wizard moves on.
' LoadMigrationTypeSettingsObject sets SourceExchangeVersion, which VerifySource55 later reads to
' choose its error message. Both methods share the form's credential objects and migrationPack,
' and VerifySource55 also sets the moveNext flag. Saved credentials are pipe-delimited strings in
' My.Settings: they are read when loading and written back once the user confirms the
' organization. VerifySource55 sets moveNext True only on that confirmed path; every other outcome
' shows a message box and returns False.
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon.EllerixADHelperClass

Partial Public Class FormMigrationLight
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True on every path, so callers cannot use the result to detect missing version
    ''' choices.
    ''' </summary>
    Private Function LoadMigrationTypeSettingsObject() As Boolean
        Dim success As Boolean

        ' Both branches enable btnNext and set success, so empty combo text does not change the
        ' outcome.
        If cboSourceExchangeVersion.Text <> "" And cbotargetExchangeVersion.Text <> "" Then
            btnNext.Enabled = True
            success = True
        Else
            btnNext.Enabled = True
            success = True
        End If
        ' Convert.ToString of a Nothing SelectedItem gives an empty string, which matches no Case,
        ' so SourceExchangeVersion keeps its previous value; any unlisted text does the same.
        Dim sourceVersion As String = Convert.ToString(cboSourceExchangeVersion.SelectedItem)

        Select Case sourceVersion
            Case "Microsoft Exchange 2010"
                migrationPack.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.Exchange2010
            Case "Microsoft Exchange 2013"
                migrationPack.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.Exchange2013
            Case "Microsoft Exchange 2016"
                migrationPack.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.Exchange2016
            Case "Microsoft Exchange 2019"
                migrationPack.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.Exchange2019
            Case "Microsoft Exchange 2000"
                migrationPack.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.Exchange2000
            Case "Microsoft Exchange 2003"
                migrationPack.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.Exchange2003
            Case "Microsoft Exchange 2007"
                migrationPack.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.Exchange2007
            Case "Microsoft Exchange 5.5"
                migrationPack.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.Exchange55
            Case "Microsoft Office 365"
                migrationPack.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.O365
        End Select

        Dim targetVersion As String = Convert.ToString(cbotargetExchangeVersion.SelectedItem)

        ' The target list has no 5.5 entry, so choosing that text as target leaves
        ' TargetExchangeVersion unchanged.
        Select Case targetVersion
            Case "Microsoft Exchange 2000"
                migrationPack.MigrationType.TargetExchangeVersion = MigrationType.ExchangeVersion.Exchange2000
            Case "Microsoft Exchange 2003"
                migrationPack.MigrationType.TargetExchangeVersion = MigrationType.ExchangeVersion.Exchange2003
            Case "Microsoft Exchange 2007"
                migrationPack.MigrationType.TargetExchangeVersion = MigrationType.ExchangeVersion.Exchange2007
            Case "Microsoft Exchange 2010"
                migrationPack.MigrationType.TargetExchangeVersion = MigrationType.ExchangeVersion.Exchange2010
            Case "Microsoft Exchange 2013"
                migrationPack.MigrationType.TargetExchangeVersion = MigrationType.ExchangeVersion.Exchange2013
            Case "Microsoft Exchange 2016"
                migrationPack.MigrationType.TargetExchangeVersion = MigrationType.ExchangeVersion.Exchange2016
            Case "Microsoft Exchange 2019"
                migrationPack.MigrationType.TargetExchangeVersion = MigrationType.ExchangeVersion.Exchange2019
            Case "Microsoft Office 365"
                migrationPack.MigrationType.TargetExchangeVersion = MigrationType.ExchangeVersion.O365
        End Select

        ' Two separate Try blocks let the MAPI credentials load even when parsing the AD
        ' credentials throws.
        If migrationPack.MigrationType.SourceExchangeVersion <> MigrationType.ExchangeVersion.O365 Then

            '
            ' try to populate credentials from settings
            ' if we are not migrating from Office 365.
            '
            Try
                ' When a settings file is in use, Exit Try skips the AD prefill; the MAPI block
                ' below has no such check.
                If My.Settings.UseSettingsFile = True Then Exit Try
                ' Expects "server|username|domain|port" with no password, e.g.
                ' "srv1|admin|CORP|389" sets Port to 389. A port that is not numeric or exceeds
                ' the Int16 range throws after the first three fields are assigned, and the empty
                ' Catch keeps them.
                Dim creds As String() = My.Settings.sourceCredentials.Split("|"c)
                If creds.Length = 4 Then
                    credsSourceAD.Server = creds(0)
                    credsSourceAD.Username = creds(1)
                    credsSourceAD.Domain = creds(2)
                    credsSourceAD.Port = CType(creds(3), Int16)
                End If
            Catch
            End Try

            Try
                Dim credsMAPI As String() = My.Settings.sourceMapiCredentials.Split("|"c)
                ' Splitting an empty string yields one empty element, so this skips it; a value
                ' with no "|" sets Server and then throws at index 1, which is swallowed.
                If credsMAPI(0) <> String.Empty Then
                    credsSourceMAPI.Server = credsMAPI(0)
                    credsSourceMAPI.Account = credsMAPI(1)
                End If
            Catch
            End Try

        Else

            ' For an Office 365 source only the account is restored, from a two-field value such
            ' as "OFFICE_365|name".
            Dim creds As String() = My.Settings.sourceCredentials.Split("|"c)

            If migrationPack.MigrationType.SourceExchangeVersion <> MigrationType.ExchangeVersion.NA AndAlso My.Settings.sourceCredentials.StartsWith("OFFICE_365") AndAlso creds.Length = 2 Then
                credsSourceOffice365.Account = creds(1)
            End If

        End If

        Return success
    End Function

    ''' <summary>
    ''' Checks the port first, then domain, username and password, then binds to rootDSE and asks
    ''' the user to confirm the organization before storing environment details.
    ''' </summary>
    Private Function VerifySource55() As Boolean

        '
        ' Source Credentials Required here
        '
        If credsSourceAD.Port = Nothing OrElse credsSourceAD.Port = 0 Then
            ' An unset Int16 port equals zero, so this catches both a missing and an explicit zero
            ' port.
            MsgBox("you must specify LDAP port in order to move next, LDAP port can't be empty", MsgBoxStyle.Information, "LDAP Port")
            moveNext = False
            Return False
        ElseIf credsSourceAD.Domain = String.Empty OrElse _
            credsSourceAD.Username = String.Empty OrElse credsSourceAD.Password = "" Then
            ' The message depends on the source version set earlier by
            ' LoadMigrationTypeSettingsObject.
            If migrationPack.MigrationType.SourceExchangeVersion <> MigrationType.ExchangeVersion.Exchange55 Then
                MsgBox(EnumAndConstant.VerifyUserNameandDomainError, MsgBoxStyle.Information, "Domain and Username")
            Else
                MsgBox(EnumAndConstant.VerifyUserNameandDomainErrorEx55, MsgBoxStyle.Information, "Exchange 5.5 server and Username")
            End If


            moveNext = False
            Return False
        Else

            Dim srcNode As DirectoryServices.DirectoryEntry = Nothing
            lblSourceValidate.Visible = True
            ' Repaints so the validating label shows before the blocking LDAP bind.
            Me.Refresh()

            srcNode = EllerixADHelper.GetAdObject( _
              "LDAP://" & credsSourceAD.Server & ":" & credsSourceAD.Port.ToString & "/rootDSE", credsSourceAD.Domain, _
              credsSourceAD.Username _
              , credsSourceAD.Password, False, False, Nothing)

            ' A failed bind (Nothing) or an empty defaultnamingcontext both fall through to the
            ' generic connection message.
            If Not srcNode Is Nothing AndAlso EllerixADHelperClass.GetStringProp(srcNode, "defaultnamingcontext", vbCr) <> "" Then

                ' first, verify that we are not dealing with an Active Directory domain controller.
                If EllerixADHelperClass.GetStringProp(srcNode, "defaultnamingcontext", vbCr).StartsWith("dc=", StringComparison.OrdinalIgnoreCase) Then
                    ' The code treats a naming context beginning with "dc=" as an Active Directory
                    ' domain and stops, telling the user to use the 5.5 LDAP port instead.
                    MsgBox("The server name you specified appears to be an Active Directory Domain Controller for the " & EllerixADHelperClass.GetStringProp(srcNode, "defaultnamingcontext", vbCr) & " domain.  If the Domain controller also has Exchange 5.5 installed then you will need to specify the LDAP port that Exchange 5.5 is listening on.", _
                        MsgBoxStyle.Critical, "Active Directory DC Found")
                    lblSourceValidate.Visible = False
                    moveNext = False
                    Return False
                End If

                ' Replace removes every "o=" and is case-sensitive by default, so "o=Sales" shows
                ' as "Sales" but "O=Sales" is shown unchanged.
                Dim answer = MsgBox("The source server, " & credsSourceAD.Server.ToUpper & ", is a member of the " _
                    & Replace(EllerixADHelperClass.GetStringProp(srcNode, "defaultnamingcontext", vbCr), "o=", "") & _
                    " Organization." & Chr(13) & "Is this the correct Organization Name?" _
                    , MsgBoxStyle.YesNo, "Verify Organization Name")

                If answer = MsgBoxResult.Yes Then

                    ' Try to detect domain controllers
                    Try
                        ' Constructing the domain controller object can throw; the Catch below
                        ' reports that and blocks moving on.
                        Dim srcDC As New EllerixDomainController(credsSourceAD.Server, credsSourceAD.Port.ToString, credsSourceAD.Username, credsSourceAD.Domain, credsSourceAD.Password, False, True, False)
                        migrationPack.SourceEnvironment.DomainController = srcDC

                        migrationPack.SourceEnvironment.ExchangeOrgInfo = New EllerixADHelperClass.EllerixADHelper.EXOrgInfo
                        migrationPack.SourceEnvironment.ExchangeOrgInfo.ExchangeVersionCode = "5.5"
                        migrationPack.SourceEnvironment.ExchangeOrgInfo.ExchangeVersionString = "Exchange 5.5"
                        migrationPack.SourceEnvironment.ExchangeOrgInfo.LegacyExchangeDN = EllerixADHelperClass.GetStringProp(srcNode, "defaultnamingcontext", vbCr)


                        ' The naming context is the registry key for the organization GUID, so the
                        ' same organization gets the same OrgGUID on every run.
                        If HelperClass.ObtainAppSetting(migrationPack.SourceEnvironment.ExchangeOrgInfo.LegacyExchangeDN, HelperClass.AppSettingType.Registry, "Exchange55", True, "") _
                            <> String.Empty Then
                            migrationPack.SourceEnvironment.ExchangeOrgInfo.OrgGUID = CStr(HelperClass.ObtainAppSetting(migrationPack.SourceEnvironment.ExchangeOrgInfo.LegacyExchangeDN, _
                                HelperClass.AppSettingType.Registry, "Exchange55", True, ""))
                        Else
                            ' On first sight a new GUID is created and persisted so later runs
                            ' read it back instead of generating another.
                            migrationPack.SourceEnvironment.ExchangeOrgInfo.OrgGUID = Guid.NewGuid.ToString


                            ' The registry path depends on the OEM-specific company and
                            ' application names and the display version, so a different
                            ' ApplicationDisplayVersion reads and writes a different key.
                            HelperClass.PersistAppSetting( _
                                    migrationPack.SourceEnvironment.ExchangeOrgInfo.LegacyExchangeDN _
                                    , migrationPack.SourceEnvironment.ExchangeOrgInfo.OrgGUID, _
                                    True, "SOFTWARE\" & EnumAndConstant.CompnayName(EnumAndConstant.GetOEMStatus) & "\" & EnumAndConstant.ApplicationName(EnumAndConstant.GetOEMStatus) & " " & EnumAndConstant.ApplicationDisplayVersion & "\Exchange55")
                        End If

                        ' Uses the same case-sensitive "o=" stripping as the confirmation prompt.
                        migrationPack.SourceEnvironment.ExchangeOrgInfo.Name = Replace(EllerixADHelperClass.GetStringProp(srcNode, "defaultnamingcontext", vbCr), "o=", "")

                    Catch ex As Exception
                        ' The ShowExceptionDetail config flag decides whether the full exception
                        ' text is appended to the message.
                        Dim showdetail As Boolean = CBool(HelperClass.ObtainAppSetting("ShowExceptionDetail", HelperClass.AppSettingType.ConfigFile, "Control", False, ""))
                        MsgBox(EnumAndConstant.ValidationChecked55 & IIf(showdetail, vbCr & ex.ToString, ""), MsgBoxStyle.Information, "Domain and Username")
                        lblSourceValidate.Visible = False
                        moveNext = False
                        Return False
                    End Try

                    ' check if credentials file is used or not
                    Try
                        ' With a settings file in use, both saving the source credentials and
                        ' prefilling the target are skipped, but validation still succeeds.
                        If My.Settings.UseSettingsFile = True Then Exit Try

                        ' Written in the four-field format LoadMigrationTypeSettingsObject parses;
                        ' the password is never stored.
                        My.Settings.sourceCredentials = credsSourceAD.Server & "|" & _
                            credsSourceAD.Username & "|" & _
                            credsSourceAD.Domain & "|" & _
                            credsSourceAD.Port.ToString

                        My.Settings.Save()

                        ' Prefills the target from settings: an Office 365 target expects
                        ' "OFFICE_365|account|password", and any other target expects the
                        ' four-field AD format. Parse failures are ignored and do not affect the
                        ' True result.
                        Dim creds As String() = My.Settings.targetCredentials.Split("|"c)
                        If migrationPack.IsOffice365BasedTarget AndAlso My.Settings.targetCredentials.StartsWith("OFFICE_365") Then

                            If creds.Length = 3 Then
                                credsTargetOffice365.Account = creds(1)
                                credsTargetOffice365.Password = creds(2)
                            End If

                        Else

                            If creds.Length = 4 Then
                                credsTargetAD.Server = creds(0)
                                credsTargetAD.Username = creds(1)
                                credsTargetAD.Domain = creds(2)
                                credsTargetAD.Port = CType(creds(3), Int16)
                            End If

                        End If
                    Catch
                        'doing nothing
                    End Try

                    lblSourceValidate.Visible = False
                    moveNext = True
                    Return True
                Else
                    ' Answering No leaves the environment details already built unsaved to
                    ' settings and keeps the wizard on this page.
                    moveNext = False
                    lblSourceValidate.Visible = False
                    Return False
                End If
            Else
                ' One generic message covers every bind failure and an empty naming context, since
                ' the code cannot tell them apart here.
                Dim defaultMsg As String = "There was a problem when trying to connect to the directory.  Please be sure that the server you have specified is configured to accept LDAP connections, that a directory service has been installed, your account is not locked out, and that the username, domain, and password is correct."
                Dim answer = MsgBox(defaultMsg, MsgBoxStyle.Exclamation, "CONNECTION PROBLEM:")
                moveNext = False
                lblSourceValidate.Visible = False
                Return False
            End If

        End If

    End Function


End Class
