' Moves migration settings between this form's controls and the shared migrationPack object, and
' checks an Exchange 5.5 source before the wizard may advance. Two loaders copy saved migration
' and profile options into check boxes and text fields, while SaveSettingsFromGUIToObjects reads
' controls back into the pack's migration type, coexistence and option objects in a fixed order.
' The coexistence step reads the source version that the migration type step has just written, so
' it must run second. VerifySource55 checks credsSourceAD against the directory's rootDSE, fills
' migrationPack.SourceEnvironment and stores credentials in user settings. All of them share
' migrationPack, the credential controls, btnNext and the moveNext flag.
Imports System.IO
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win.UltraWinExplorerBar
Imports Infragistics.Win.UltraWinListView
Imports ADObjectBrowser.vb
Imports UI.Ad.Browser
Imports Infragistics.Win.UltraWinTree
Imports System.DirectoryServices
Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinGrid
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.DomainObjects


Partial Public Class FormMigration
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Copies the pack's migration options into the form's controls without validating them. Both
    ''' date and time pickers read the same MigrationStartTime: the date picker gets only the date
    ''' part, so a start of 14:30 on a given day shows that day at midnight there, and the time
    ''' picker shows the full value.
    ''' </summary>
    Private Sub LoadFromMigrationOptionsObject()
        cboMigStartDate.Value = migrationPack.UISettings.UIMigrationOptions.MigrationStartTime.Date
        cboMigStarttime.Value = migrationPack.UISettings.UIMigrationOptions.MigrationStartTime
        chkDisableSourceWindowsAccount.Checked = migrationPack.UISettings.UIMigrationOptions.DisableSourceWindowsAccountPostMigration
        chkPreserveLegacyDN.Checked = migrationPack.UISettings.UIMigrationOptions.PreserveExchangeDNonTargetObject
        ' ProvisionandPause is read from the pack itself, not from UISettings like the other
        ' options.
        chkProvisionandpause.Checked = migrationPack.ProvisionandPause
        chkMigADMailboxRights.Checked = migrationPack.UISettings.UIMigrationOptions.MigrateMailboxAccessRights
        chkMigrateSendAs.Checked = migrationPack.UISettings.UIMigrationOptions.MigrateSendAsPermissions
        chkInstallPerformanceCounters.Checked = migrationPack.UISettings.UIMigrationOptions.InstallPerformanceCounter
        chkAssignWindowAccountRights.Checked = migrationPack.UISettings.UIMigrationOptions.AssignSourceWindowsAccountRighttoTarget
        ChkCreateAssociatedExternalAccount.Checked = migrationPack.UISettings.UIMigrationOptions.CreateAssociatedMailboxes
        ChkCreateLinkEdMailboxesEx2007.Checked = migrationPack.UISettings.UIMigrationOptions.CreateLinkedMailboxes
        ChkUseExistingAssocAccount.Checked = migrationPack.UISettings.UIMigrationOptions.UseExistingAssociatedExternalAccount
        chkPreserveExistingPrimaryAddresses.Checked = migrationPack.UISettings.UIMigrationOptions.PreserveTargetPrimaryEmailAddress

        ' Each script group copies the same five fields: run flag, wait flag, file, engine and
        ' parameters.
        chkRunPreScript.Checked = migrationPack.UISettings.UIMigrationOptions.PreMailboxScript.RunScript
        chkWaitForPreScripting.Checked = migrationPack.UISettings.UIMigrationOptions.PreMailboxScript.WaitForScript
        txtPreScriptFile.OptionValue = migrationPack.UISettings.UIMigrationOptions.PreMailboxScript.ScriptFile
        txtPreScriptEngine.OptionValue = migrationPack.UISettings.UIMigrationOptions.PreMailboxScript.ScriptEngine
        txtPreScriptParameters.OptionValue = migrationPack.UISettings.UIMigrationOptions.PreMailboxScript.ScriptParameters

        chkRunPostScript.Checked = migrationPack.UISettings.UIMigrationOptions.PostMailboxScript.RunScript
        chkWaitforPostScript.Checked = migrationPack.UISettings.UIMigrationOptions.PostMailboxScript.WaitForScript
        txtPostScriptFile.OptionValue = migrationPack.UISettings.UIMigrationOptions.PostMailboxScript.ScriptFile
        txtPostScriptEngine.OptionValue = migrationPack.UISettings.UIMigrationOptions.PostMailboxScript.ScriptEngine
        txtPostScriptParameters.OptionValue = migrationPack.UISettings.UIMigrationOptions.PostMailboxScript.ScriptParameters

        chkRunFinalizeScript.Checked = migrationPack.UISettings.UIMigrationOptions.FinalizationScript.RunScript
        chkWaitforFinalizeScript.Checked = migrationPack.UISettings.UIMigrationOptions.FinalizationScript.WaitForScript
        txtFinalizeScriptFile.OptionValue = migrationPack.UISettings.UIMigrationOptions.FinalizationScript.ScriptFile
        txtFinalizeScriptEngine.OptionValue = migrationPack.UISettings.UIMigrationOptions.FinalizationScript.ScriptEngine
        txtFinalizeScriptParameters.OptionValue = migrationPack.UISettings.UIMigrationOptions.FinalizationScript.ScriptParameters

        ' The pre-batch script group has no wait flag, so only four of its fields are copied.
        chkrunprebatchscript.Checked = migrationPack.UISettings.UIMigrationOptions.PreBatchScript.RunScript
        txtprebatchscriptEngine.OptionValue = migrationPack.UISettings.UIMigrationOptions.PreBatchScript.ScriptEngine
        txtprebatchscriptScriptFile.OptionValue = migrationPack.UISettings.UIMigrationOptions.PreBatchScript.ScriptFile
        txtprebatchScriptParameters.OptionValue = migrationPack.UISettings.UIMigrationOptions.PreBatchScript.ScriptParameters

    End Sub

    ''' <summary>
    ''' Copies the client profile provisioning options into their controls. The control file
    ''' location goes to the plain Text property, unlike the OptionValue script fields.
    ''' </summary>
    Private Sub LoadFromClientProfileProvisioningObject()
        chkUseProfileManager.Checked = migrationPack.UISettings.UIClientProfileProvision.UseEllerixProfileManager

        txtProfileControlFileLocation.Text = migrationPack.UISettings.UIClientProfileProvision.ProfileControlFileLocation
        chkHideProfileManagerUI.Checked = migrationPack.UISettings.UIClientProfileProvision.HidePMSplashScreen
        chkShutDownOutlookClient.Checked = migrationPack.UISettings.UIClientProfileProvision.ShutdownOutlookClient

        chkRunFreeBusySwitch.Checked = migrationPack.UISettings.UIClientProfileProvision.OutlookToPopulateInfo
        chkRunCleanReminderSwitch.Checked = migrationPack.UISettings.UIClientProfileProvision.OutlookToUpdateReminderDB
    End Sub

    ''' <summary>
    ''' Reads the form into the pack. LoadMigrationTypeSettingsObject must run before
    ''' LoadCoexistenceSettingsObject, which branches on the SourceExchangeVersion it sets. It must
    ''' also run before the empty source list check that can disable btnNext again. Its Boolean
    ''' result is ignored here.
    ''' </summary>
    Private Sub SaveSettingsFromGUIToObjects()

        LoadMigrationTypeSettingsObject()
        LoadCoexistenceSettingsObject()
        SaveDataMigrationSettingsUIData()  'This only saves the UI Data not object data - the object data is saved elsewhere
        SaveActiveDirectorySettingsUIData()  'This only saves the UI Data not object data - the object data is saved elsewhere
        SaveExchangeSettingsUIData() 'This only saves the UI Data not object data - the object data is saved elsewhere
        SaveMigrationOptionsUIData() 'This only saves the UI Data not object data - the object data is saved elsewhere

    End Sub

    ''' <summary>
    ''' Sets btnNext enabled and the result True whatever the two version boxes hold, then maps both
    ''' combo selections to ExchangeVersion values and reloads default credentials from user
    ''' settings.
    ''' </summary>
    Private Function LoadMigrationTypeSettingsObject() As Boolean
        '--- Source ---

        If cboSourceExchangeVersion.Text <> "" And cbotargetExchangeVersion.Text <> "" Then
            btnNext.Enabled = True
            LoadMigrationTypeSettingsObject = True

        Else

            btnNext.Enabled = True

            LoadMigrationTypeSettingsObject = True

        End If


        ' Convert.ToString turns a missing selection into an empty string, which matches no case.
        ' Text that matches no case leaves the previously stored version unchanged.
        Select Case Convert.ToString(cboSourceExchangeVersion.SelectedItem)
            Case Is = "Microsoft Exchange 2010"
                migrationPack.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.Exchange2010
            Case Is = "Microsoft Exchange 2013"
                migrationPack.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.Exchange2013
            Case Is = "Microsoft Exchange 2016"
                migrationPack.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.Exchange2016

            Case Is = "Microsoft Exchange 2019"
                migrationPack.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.Exchange2019
            Case Is = "Microsoft Exchange 2000"
                migrationPack.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.Exchange2000
            Case Is = "Microsoft Exchange 2003"
                migrationPack.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.Exchange2003
            Case Is = "Microsoft Exchange 2007"
                migrationPack.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.Exchange2007
            Case Is = "Microsoft Exchange 5.5"
                migrationPack.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.Exchange55
        End Select
        'Intra-Organization Switch
        migrationPack.MigrationType.IntraOrgMigration = chkIntraOrgMigration.Checked


        '--- Target ---
        Select Case Convert.ToString(cbotargetExchangeVersion.SelectedItem)
            Case Is = "Microsoft Exchange 2000"
                migrationPack.MigrationType.TargetExchangeVersion = MigrationType.ExchangeVersion.Exchange2000
            Case Is = "Microsoft Exchange 2003"
                migrationPack.MigrationType.TargetExchangeVersion = MigrationType.ExchangeVersion.Exchange2003
            Case Is = "Microsoft Exchange 2007"
                migrationPack.MigrationType.TargetExchangeVersion = MigrationType.ExchangeVersion.Exchange2007
            Case Is = "Microsoft Exchange 2010"
                migrationPack.MigrationType.TargetExchangeVersion = MigrationType.ExchangeVersion.Exchange2010
            Case Is = "Microsoft Exchange 2013"
                migrationPack.MigrationType.TargetExchangeVersion = MigrationType.ExchangeVersion.Exchange2013
            Case Is = "Microsoft Exchange 2016"
                migrationPack.MigrationType.TargetExchangeVersion = MigrationType.ExchangeVersion.Exchange2016

            Case Is = "Microsoft Exchange 2019"
                migrationPack.MigrationType.TargetExchangeVersion = MigrationType.ExchangeVersion.Exchange2019
            Case Is = "Microsoft Office 365"
                migrationPack.MigrationType.TargetExchangeVersion = MigrationType.ExchangeVersion.Office365
        End Select

        'Update the Your Credentials
        Try
            ' Only reads sourceCredentials when settings are not taken from a settings file.
            ' Defaults come from the "server|user|domain|port" string that VerifySource55 writes,
            ' and the password is never part of it.
            If My.Settings.UseSettingsFile = False Then
                Dim strCredentialsParts() As String = My.Settings.sourceCredentials.Split(CChar("|"))
                ' The string must split into exactly four parts. For example
                ' "srv01|admin|corp|389" sets Server srv01, Username admin, Domain corp and Port
                ' 389.
                If strCredentialsParts.Length = 4 Then ' Making sure It has all the Values
                    Me.credsSourceAD.Server = strCredentialsParts(0)
                    Me.credsSourceAD.Username = strCredentialsParts(1)
                    Me.credsSourceAD.Domain = strCredentialsParts(2)
                    ' A port that CShort cannot convert throws into the empty Catch after Server,
                    ' Username and Domain are already assigned, so those three keep their new
                    ' values.
                    Me.credsSourceAD.Port = CShort(strCredentialsParts(3))
                End If
            Else
                ' No defaulting

            End If

        Catch ex As Exception

        End Try

        ' The MAPI defaults are read whether or not UseSettingsFile is set. A string with only one
        ' part sets Server, then throws on index 1 and is silently caught, leaving Account
        ' unchanged.
        Try
            Dim strCredentialsParts() As String = My.Settings.sourceMapiCredentials.Split(CChar("|"))
            If strCredentialsParts(0) <> String.Empty Then
                credsSourceMAPI.Server = strCredentialsParts(0)
                credsSourceMAPI.Account = strCredentialsParts(1)
            End If
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Writes the coexistence choices into UICOExistenceSettings. The ADC options apply only to an
    ''' Exchange 5.5 source. For any other source HasADC is forced False, and ClearADCAttributes
    ''' keeps whatever value it already had.
    ''' </summary>
    Private Sub LoadCoexistenceSettingsObject()

        'Coexistence Settings 
        If migrationPack.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.Exchange55 Then
            migrationPack.UISettings.UICOExistenceSettings.HasADC = chkHasADC.Checked
            migrationPack.UISettings.UICOExistenceSettings.ClearADCAttributes = chkClearADCGlobalNames.Checked
        Else
            migrationPack.UISettings.UICOExistenceSettings.HasADC = False
        End If

        ' Radio index 0 means no coexistence. ModifySourceLegacyDNWhenCoexisting always follows
        ' IsCoexistence, and in the index 0 case no contact option is touched.
        If rdoCoexistoptions.CheckedIndex = 0 Then
            migrationPack.UISettings.UICOExistenceSettings.IsCoexistence = False
            migrationPack.UISettings.UIMigrationOptions.ModifySourceLegacyDNWhenCoexisting = False
        Else
            migrationPack.UISettings.UICOExistenceSettings.IsCoexistence = True
            migrationPack.UISettings.UIMigrationOptions.ModifySourceLegacyDNWhenCoexisting = True

            ' The contact location is written only when index 0 is not chosen. Choosing "same
            ' location as source" leaves any earlier ContactLocationInSource value in place.
            If rdoContactCreationOptions.CheckedIndex = 0 Then
                migrationPack.UISettings.UICOExistenceSettings.ContactCreationOptions.SameLocationAsSource = True
            Else
                migrationPack.UISettings.UICOExistenceSettings.ContactCreationOptions.SameLocationAsSource = False
                migrationPack.UISettings.UICOExistenceSettings.ContactCreationOptions.ContactLocationInSource = CStr(txtContactCreateoption.Value)
            End If

            ' Index 0 clears the three legacy contact flags. Otherwise each flag comes from its
            ' check box, so they matter only in legacy contact mode.
            If rdoCoexistenceMode.CheckedIndex = 0 Then
                migrationPack.UISettings.UICOExistenceSettings.UseLegacyContactModeForCoexistance = False
                migrationPack.UISettings.UICOExistenceSettings.ContactCreationOptions.DeliverMailtoSourceAndTarget = False
                migrationPack.UISettings.UICOExistenceSettings.ContactCreationOptions.HideContactFromAddressBook = False
                migrationPack.UISettings.UICOExistenceSettings.ContactCreationOptions.AddContactToDistribution = False
            Else
                migrationPack.UISettings.UICOExistenceSettings.UseLegacyContactModeForCoexistance = True
                migrationPack.UISettings.UICOExistenceSettings.ContactCreationOptions.DeliverMailtoSourceAndTarget = chkDelivertoSourceAndForward.Checked
                migrationPack.UISettings.UICOExistenceSettings.ContactCreationOptions.HideContactFromAddressBook = chkHideContactObject.Checked
                migrationPack.UISettings.UICOExistenceSettings.ContactCreationOptions.AddContactToDistribution = chkAddContactoDLs.Checked
            End If
        End If

        ' Runs after LoadMigrationTypeSettingsObject enabled btnNext, and disables it again when
        ' no source objects are selected. This method never re-enables the button.
        If lstvSourceSelectionsLV.Items.Count = 0 Then
            btnNext.Enabled = False
        End If

    End Sub


    ''' <summary>
    ''' Seeds the contact options dialog with the current address type and namespace, then shows it
    ''' modally. Only an OK result writes anything back.
    ''' </summary>
    Private Sub ObtainAdvancedContactSMTPOptionsFromUI()

        FormContactOptions.SetSMTPOptions(txtContactAddressCreationType.Text, txtSMTPNamespace.Text)

        If FormContactOptions.ShowDialog() = Windows.Forms.DialogResult.OK Then

            ' The flags are tested in a fixed priority: guid, then alias, then samaccount, then
            ' sameassource, and the first true one wins. If none is true, the address type text
            ' keeps its old value.
            If FormContactOptions.GetSmtpOptions.GenerateNewGuid Then
                Me.txtContactAddressCreationType.Text = "guid"

            Else
                If FormContactOptions.GetSmtpOptions.SourceAlias Then
                    Me.txtContactAddressCreationType.Text = "alias"

                Else
                    If FormContactOptions.GetSmtpOptions.UseTargetSamAccountName Then
                        Me.txtContactAddressCreationType.Text = "samaccount"

                    Else
                        If FormContactOptions.GetSmtpOptions.SameAsSource Then
                            Me.txtContactAddressCreationType.Text = "sameassource"
                        End If
                    End If
                End If
            End If


            ' On OK the namespace is always overwritten, even when no address type flag was set.
            Me.txtSMTPNamespace.Text = FormContactOptions.GetSmtpOptions.SmtpNamespace
        End If
    End Sub

    ''' <summary>
    ''' Validates the source credentials for an Exchange 5.5 source. Every path that returns also
    ''' sets moveNext to the same value as the result, so callers may read either one.
    ''' </summary>
    Private Function VerifySource55() As Boolean
        ' Checked before any connection attempt so the LDAP URL is never built with port 0. A port
        ' that failed CShort while loading defaults stays 0 and stops the user here.
        If credsSourceAD.Port = 0 Then
            MsgBox("you must specify LDAP port in order to move next, LDAP port can't be empty", MsgBoxStyle.Information, "LDAP Port")
            moveNext = False
            Return False
        End If
        ' Any one empty value among domain, username and password blocks the move. The message
        ' wording depends on whether the chosen source version is 5.5.
        If (credsSourceAD.Domain = String.Empty) OrElse (credsSourceAD.Username = String.Empty) OrElse (credsSourceAD.Password = "") Then
            If migrationPack.MigrationType.SourceExchangeVersion <> MigrationType.ExchangeVersion.Exchange55 Then
                MsgBox(EnumAndConstant.VerifyUserNameandDomainError, MsgBoxStyle.Information, "Domain and Username")
            Else
                MsgBox(EnumAndConstant.VerifyUserNameandDomainErrorEx55, MsgBoxStyle.Information, "Exchange 5.5 server and Username")
            End If
            moveNext = False
            Return False

        Else

            'DOING SOURCE EX 5.5 VALIDATION HERE

            Dim TempAdObject As DirectoryEntry = Nothing
            ' Refresh forces the "validating" label to paint before the connection call below,
            ' which blocks the UI thread.
            Me.lblSourceValidate.Visible = True
            Me.Refresh()


            ' Binds to rootDSE on the given server and port with the typed credentials. Both a
            ' Nothing result and an empty defaultnamingcontext are treated as a failed connection
            ' by the Else branch.
            TempAdObject = EllerixADHelperClass.EllerixADHelper.GetAdObject("LDAP://" & credsSourceAD.Server & ":" & credsSourceAD.Port.ToString & "/rootDSE", credsSourceAD.Domain, credsSourceAD.Username, credsSourceAD.Password, False, False, Nothing)
            If (Not TempAdObject Is Nothing) AndAlso EllerixADHelperClass.GetStringProp(TempAdObject, "defaultnamingcontext", vbCr) <> "" Then

                ' An Active Directory naming context starts with "dc=", so a match means the port
                ' reached a domain controller rather than an Exchange 5.5 directory. For example
                ' "DC=corp,DC=local" is rejected here.
                If EllerixADHelperClass.GetStringProp(TempAdObject, "defaultnamingcontext", vbCr).StartsWith("dc=", StringComparison.OrdinalIgnoreCase) Then

                    MsgBox("The server name you specified appears to be an Active Directory Domain Controller for the " & EllerixADHelperClass.GetStringProp(TempAdObject, "defaultnamingcontext", vbCr) & " domain.  If the Domain controller also has Exchange 5.5 installed then you will need to specify the LDAP port that Exchange 5.5 is listening on.", MsgBoxStyle.Critical, "Active Directory DC Found")

                    Me.lblSourceValidate.Visible = False
                    moveNext = False
                    Return False
                End If
            Else
                MsgBox("There was a problem when trying to connect to the directory.  Please be sure that the server you have specified is configured to accept LDAP connections, that a directory service has been installed, your account is not locked out, and that the username, domain, and password is correct.", MsgBoxStyle.Exclamation, "CONNECTION PROBLEM:")
                moveNext = False
                Me.lblSourceValidate.Visible = False
                Return False
            End If


            ' Asks the user to confirm the organization name, taken from the naming context with
            ' every "o=" removed. For example "o=Sales" is shown as "Sales", and answering No
            ' cancels the move.
            If MsgBox("The source server, " & credsSourceAD.Server.ToUpper & ", is a member of the " & Replace(EllerixADHelperClass.GetStringProp(TempAdObject, "defaultnamingcontext", vbCr), "o=", "") & " Organization." & vbCr & "Is this the correct Organization Name?", MsgBoxStyle.YesNo, "Verify Organization Name") = MsgBoxResult.No Then
                moveNext = False
                Me.lblSourceValidate.Visible = False
                Return False

            End If

            Try

                ' Builds the domain controller object from the validated credentials. Any
                ' exception from here to the GUID storage is reported through the Catch below and
                ' blocks the move.
                Dim pDomainController As EllerixDomainController = New EllerixDomainController(credsSourceAD.Server, credsSourceAD.Port.ToString, credsSourceAD.Username, credsSourceAD.Domain, credsSourceAD.Password, False, True, False)
                migrationPack.SourceEnvironment.DomainController = pDomainController
                migrationPack.SourceEnvironment.ExchangeOrgInfo = New EllerixADHelperClass.EllerixADHelper.EXOrgInfo()
                migrationPack.SourceEnvironment.ExchangeOrgInfo.ExchangeVersionCode = "5.5"
                migrationPack.SourceEnvironment.ExchangeOrgInfo.ExchangeVersionString = "Exchange 5.5"
                ' The naming context string becomes the LegacyExchangeDN. It is also the registry
                ' value name under which the organization's GUID is stored.
                migrationPack.SourceEnvironment.ExchangeOrgInfo.LegacyExchangeDN = EllerixADHelperClass.GetStringProp(TempAdObject, "defaultnamingcontext", vbCr)

                ' The registry is read once to test the value and a second time to fetch it, so a
                ' GUID saved by an earlier run is reused for the same organization.
                If HelperClass.ObtainAppSetting(migrationPack.SourceEnvironment.ExchangeOrgInfo.LegacyExchangeDN, HelperClass.AppSettingType.Registry, "Exchange55", True, "") <> String.Empty Then
                    migrationPack.SourceEnvironment.ExchangeOrgInfo.OrgGUID = CStr(HelperClass.ObtainAppSetting(migrationPack.SourceEnvironment.ExchangeOrgInfo.LegacyExchangeDN, HelperClass.AppSettingType.Registry, "Exchange55", True, ""))
                Else
                    'To Create A new GUID the first time & store in reg
                    'Do parse the same Guid for the same OrgName
                    migrationPack.SourceEnvironment.ExchangeOrgInfo.OrgGUID = Guid.NewGuid.ToString
                    HelperClass.PersistAppSetting(migrationPack.SourceEnvironment.ExchangeOrgInfo.LegacyExchangeDN, migrationPack.SourceEnvironment.ExchangeOrgInfo.OrgGUID, True, "SOFTWARE\" & EnumAndConstant.CompnayName(EnumAndConstant.GetOEMStatus) & "\" & EnumAndConstant.ApplicationName(EnumAndConstant.GetOEMStatus) & " " & EnumAndConstant.ApplicationDisplayVersion & "\Exchange55")
                End If
                migrationPack.SourceEnvironment.ExchangeOrgInfo.Name = Replace(EllerixADHelperClass.GetStringProp(TempAdObject, "defaultnamingcontext", vbCr), "o=", "")

            Catch ex As Exception
                ' Exception detail is appended to the message only when the ShowExceptionDetail
                ' config value converts to True.
                Dim showdet As Boolean = CBool(HelperClass.ObtainAppSetting("ShowExceptionDetail", HelperClass.AppSettingType.ExeConfig, "Control", False, ""))
                MsgBox(EnumAndConstant.ValidationChecked55 & IIf(showdet, vbCr & ex.ToString, ""), MsgBoxStyle.Information, "Domain and Username")

                Me.lblSourceValidate.Visible = False
                moveNext = False

                Return False
            End Try


            'To Store Source
            Try
                ' Remembers the validated source credentials without the password, in the
                ' four-part format that LoadMigrationTypeSettingsObject reads back. Any error here
                ' is swallowed, so the check still succeeds.
                If My.Settings.UseSettingsFile = False Then

                    ' Save the Credentials
                    My.Settings.sourceCredentials = credsSourceAD.Server & "|" & credsSourceAD.Username & "|" & credsSourceAD.Domain & "|" & credsSourceAD.Port.ToString
                    My.Settings.Save()

                    ' Update the Target On Premise AD and Target Office 365 AD
                    Dim strItems() As String = My.Settings.targetCredentials.Split(CChar("|"))

                    ' An Office 365 target expects "OFFICE_365|account|password" in three parts.
                    ' Any other target expects the same four-part server|user|domain|port format
                    ' as the source. Strings with any other part count are ignored.
                    If (migrationPack.IsOffice365BasedTarget = True AndAlso My.Settings.targetCredentials.StartsWith("OFFICE_365") = True) Then
                        ' Make sure It has all the Values
                        If strItems.Length = 3 Then
                            credsTargetOffice365.Account = strItems(1)
                            credsTargetOffice365.Password = strItems(2)
                        End If
                    Else
                        ' Make sure It has all the Values
                        If strItems.Length = 4 Then

                            credsTargetAD.Server = strItems(0)
                            credsTargetAD.Username = strItems(1)
                            credsTargetAD.Domain = strItems(2)
                            ' As in the source case, a non-numeric port throws after server,
                            ' username and domain are assigned, and the empty Catch hides it.
                            credsTargetAD.Port = CShort(strItems(3))
                        End If
                    End If
                Else
                    ' No defaulting

                End If

            Catch ex As Exception
            End Try

            ' The success path hides the label again and sets moveNext, matching the True result.
            Me.lblSourceValidate.Visible = False
            moveNext = True
            Return True
        End If
    End Function


End Class
