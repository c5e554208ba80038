Imports System.ComponentModel
Imports System.Threading
Imports ComponentFactory.Krypton.Toolkit
Imports Ellerix.Components

Public Class pageSourceOffice365_03_CreateGlobalAdmin

    ''' <summary>
    ''' Cleared at the start of each click and set to True only when a worker run finishes
    ''' successfully; the Validating handler reads it to decide whether the page may be left.
    ''' </summary>
    Private _validated As Boolean
    ''' <summary>
    ''' Cancels validation until _validated is True, so a container that honours Validating cannot
    ''' move past this page before the account step succeeds; the designer is exempt so the page can
    ''' still be edited.
    ''' </summary>
    Private Sub pageSourceOffice365_03_CreateGlobalAdmin_Validating(sender As Object, e As CancelEventArgs) Handles Me.Validating
        If Not Me.DesignMode AndAlso Not _validated Then
            e.Cancel = True
        End If
    End Sub

    Private Sub btnCreateGlobalAdmin_Click(sender As Object, e As EventArgs) Handles btnCreateGlobalAdmin.Click
        ' Reset before any work so an earlier success cannot let the page validate while a new run
        ' is still in progress or after that run fails.
        _validated = False
        ' Locks the button and both options so a second worker cannot start and the chosen branch
        ' cannot change mid-run; the Finally block of DoCreateGlobalAdmin unlocks them on every
        ' exit.
        btnCreateGlobalAdmin.Enabled = False
        optCreateAdmin.Enabled = False
        optNoNewAdmin.Enabled = False
        ' Every step label goes back to the pending icon; the worker then moves each one through
        ' loading to a check or a warning.
        lblAddingOrgMgmt.Image = My.Resources.question
        lblCreating.Image = My.Resources.question
        lblSearching.Image = My.Resources.question
        lblSettingExpire.Image = My.Resources.question
        lblSettingPass.Image = My.Resources.question

        If optNoNewAdmin.Checked Then
            ' The update-existing path changes the supplied account, so the user must confirm the
            ' listed changes before anything is sent.
            If New KryptonTaskDialog() With {
                                            .MainInstruction = "Confirm Changes to Global Administrator",
                                             .Content = "Clicking OK on this dialog will cause the wizard to update the currently supplied Global Administrator account with the following characteristics:" &
                                             vbCrLf & " - Membership in Organization Management " &
                                          vbCrLf & " - Set to have password never expire " &
                                             vbCrLf & " - Set to not be disabled by policy " &
                                             vbCrLf & " - Set to not require a new password on next logon" & vbCrLf & vbCrLf & "Click OK to accept these changes (if necessary) to the existing account.",
                                           .Icon = MessageBoxIcon.Question,
                                           .CommonButtons = TaskDialogButtons.OK Or TaskDialogButtons.Cancel
            }.ShowDialog(Me) = DialogResult.Cancel Then
                ' The worker has not been queued on Cancel, so its Finally block will not run; the
                ' controls must be unlocked here or the page would stay locked.
                btnCreateGlobalAdmin.Enabled = True
                optCreateAdmin.Enabled = True
                optNoNewAdmin.Enabled = True
                Exit Sub
            End If
        End If
        OnPageBusy(Me, False)
        ' The PowerShell calls block, so they run on a thread-pool thread; from here on every
        ' control change inside DoCreateGlobalAdmin is marshalled back to the UI thread through
        ' Invoke.
        ThreadPool.QueueUserWorkItem(Sub() DoCreateGlobalAdmin())
    End Sub

    ''' <summary>
    ''' Runs one of two paths, chosen by optNoNewAdmin: verify and adjust the account supplied
    ''' earlier, or find or create a dedicated admin account, set its password and role, and store
    ''' it as the tenant's saved credential. Every exit, whether normal, Exit Sub or exception,
    ''' passes through the Finally block.
    ''' </summary>
    Private Sub DoCreateGlobalAdmin()
        Invoke(Sub() lblSearching.Image = My.Resources.loadinfo)

        ' The proxy and both session IDs come from the shared PageData; psSessionID is used for
        ' the Graph/MSOL scripts and exSessionId only for the Exchange organization lookup in the
        ' create path.
        Dim sourceProxy As Proxies.Powershell.ProxyClient = CType(PageData("SourcePowershellProxy"), Proxies.Powershell.ProxyClient)
        Dim psSessionID As Guid = PageData("SourcePowershellSessionID")

        Dim exSessionId As Guid = PageData("SourceExchangeSessionID")

        Try
            If optNoNewAdmin.Checked Then

                ' Looks up the object ID of the account named in PageData; single quotes in the
                ' name are escaped so the name cannot end the PowerShell string literal.
                Dim res = sourceProxy.CallMSOLPowershellScript(psSessionID, String.Format("get-MgUser -UserId '{0}'|select -ExpandProperty ID", PageData("SourcePowershellUsername").ToString.EscapePSSingleQuotes), True)
                If res.Code = System.Net.HttpStatusCode.OK Then
                    Invoke(Sub() lblSearching.Image = My.Resources.GreenCheck)
                    Invoke(Sub() lblCreating.Image = My.Resources.loadinfo)
                    Dim globalAdminUser As Proxies.ComplexType = TryCast(sourceProxy.GetVariable(psSessionID, "gauser", Nothing).Value, Proxies.ComplexType)
                    Dim oid As String = res.Value.ToCoreType.Value

                    ' Doubled braces in the interpolated string become literal PowerShell
                    ' script-block braces; the script prints $true only if the ID is among the
                    ' members of the role picked by its template ID, the role the next error
                    ' message calls Global Administrator.
                    res = sourceProxy.CallMSOLPowershellScript(psSessionID, $"if(Get-MgDirectoryRoleMember -DirectoryRoleId (Get-MgDirectoryRole|?{{$_.RoleTemplateId -eq '62e90394-69f5-4237-9190-012177145e10'}}).Id|?{{$_.id -eq '{oid.EscapePSSingleQuotes}'}}){{$true}}else{{$false}}", True)
                    If res.Code = System.Net.HttpStatusCode.OK Then
                        ' An account that is not in that role cannot be used, so the run stops
                        ' with _validated still False and the user is pointed back to the previous
                        ' page.
                        If Not res.Value.ToCoreType.Value Then
                            Invoke(Sub() lblSearching.Image = My.Resources.warning)
                            Invoke(Sub() ValidatorError.SetError(lblSearching, "The account entered on the previous page is not a member of the Company Administrator (Global Administrator) role group and cannot be used.  Please go back to the previous screen and use a different account."))
                            OnPageNotification("BackButton", True)
                            Exit Sub
                        End If
                    Else
                        Invoke(Sub() KryptonMessageBox.Show(Me, "An error occurred communicating with Office365. ", "Communication Error", MessageBoxButtons.OK, MessageBoxIcon.Error))
                        OnPageNotification("BackButton", True)
                        Exit Sub
                    End If

                    ' In this path nothing is created or added; these steps are marked done
                    ' because the role membership was just confirmed.
                    Invoke(Sub() lblCreating.Image = My.Resources.GreenCheck)
                    Invoke(Sub() lblAddingOrgMgmt.Image = My.Resources.GreenCheck)
                    Invoke(Sub() lblSettingExpire.Image = My.Resources.loadinfo)

                    ' The reply to this update is not checked; the read-back below decides whether
                    ' the password-expiry setting took effect.
                    sourceProxy.CallMSOLPowershellScript(psSessionID, $"update-MgUser -UserID '{oid.EscapePSSingleQuotes}' -AccountEnabled:$true -PasswordPolicies 'DisablePasswordExpiration'", False)

                    res = sourceProxy.CallMSOLPowershellScript(psSessionID, "get-MgUser -UserID '" & oid.ToString.EscapePSSingleQuotes & "' -property id, AccountEnabled, PasswordPolicies|select -property Id, AccountEnabled, PasswordPolicies", {"id",
                                                                                                                                                                                      "accountEnabled",
                                                                                                                                                                                      "passwordPolicies"})

                    If res.Code = System.Net.HttpStatusCode.OK Then
                        ' The match is a case-insensitive substring search, so
                        ' "DisablePasswordExpiration, DisableStrongPassword" passes and "None"
                        ' fails. If the reply is not a ComplexType, the check is skipped and the
                        ' step counts as passed.
                        If TypeOf res.Value Is Proxies.ComplexType AndAlso Not System.Text.RegularExpressions.Regex.IsMatch(CType(res.Value, Proxies.ComplexType).Property("PasswordPolicies"), "DisablePasswordExpiration", System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                            Invoke(Sub() lblSettingExpire.Image = My.Resources.warning)
                            Invoke(Sub() ValidatorError.SetError(lblSettingExpire, "The account is set with 'PasswordNeverExpires' as False, meaning that the password on the account WILL expire at some point.  Migrations should use an account who's password does not expire.  Please click the back button and choose a different account."))
                            OnPageNotification("BackButton", True)
                            Exit Sub
                        End If
                        Invoke(Sub() lblSettingExpire.Image = My.Resources.GreenCheck)
                        ' A non-OK reply to the read-back skips this line, which leaves _validated
                        ' False without showing an error.
                        _validated = True
                    End If
                End If
            Else
                Invoke(Sub() lblSearching.Image = My.Resources.loadinfo)
                Dim newUserUserName As String = "Ellerix-GA"
                ' The login name is the fixed user name at the tenant's initial domain, so every
                ' run targets the same account.
                Dim newUserLoginEmail As String = newUserUserName & "@" & frmSetupAndConfig.GetInitialOffice365Domain(sourceProxy, psSessionID)
                Dim newUserPassword As String = "PASSWORD_PREFIX_PLACEHOLDER"
                ' The organization GUID seeds the password suffix, so the same tenant and prefix
                ' give the same password on each run.
                Dim orgConfigResult = sourceProxy.CallExchangePowershellScript(exSessionId, "get-OrganizationConfig | select -expandproperty Guid", True)
                Dim orgGuid As Guid
                If orgConfigResult.Code = Net.HttpStatusCode.OK Then
                    If TypeOf orgConfigResult.Value Is Proxies.CoreType Then
                        ' The proxy may return the GUID either as a string or as a Guid, and both
                        ' forms are accepted; any other reply leaves orgGuid at its default value.
                        If orgConfigResult.Value.ToCoreType.BaseType Is GetType(String) Then
                            orgGuid = New Guid(orgConfigResult.Value.ToCoreType.ToString)
                        ElseIf orgConfigResult.Value.ToCoreType.BaseType Is GetType(Guid) Then
                            orgGuid = orgConfigResult.Value.ToCoreType.Value
                        End If
                    End If
                End If

                ' Each GUID byte is pushed into 33..127 and the first 8 become characters. For
                ' example, byte 10 becomes 43 ('+'), byte 200 becomes 100 ('d') and byte 65 stays
                ' 'A'. The Replace calls then swap out the quote and backtick characters that
                ' carry meaning inside PowerShell strings.
                newUserPassword = newUserPassword & System.Text.Encoding.Default.GetString(orgGuid.ToByteArray.Select(Function(__) As Byte
                                                                                                                 If __ < 33 Then
                                                                                                                     Return CByte(__ + 33)
                                                                                                                 ElseIf __ > 127 Then
                                                                                                                     Return CByte(__ \ 2)
                                                                                                                 End If
                                                                                                                 Return CByte(__)
                                                                                                             End Function).ToArray(), 0, 8).Replace(vbNullChar, "!").Replace(Chr(127), "?").Replace("'", "&").Replace("""", "#").Replace("`", "T")

                ' This is an opt-in per-user registry value; when the key is missing or the value
                ' is False, the password is kept as computed above.
                Using AdvancedKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Ellerix\Mailbox Migration Manager 6.7\Control")
                    If AdvancedKey IsNot Nothing AndAlso
                            CBool(AdvancedKey.GetValue("UseAlternateO365CalculatedPassword", False)) Then

                        Dim passwordBuilder As New System.Text.StringBuilder(newUserPassword)

                        ' Each listed symbol is swapped for a letter or digit chosen by its code
                        ' Mod 62: 0-25 give 'A'-'Z', 26-35 give '0'-'9' and 36-61 give 'a'-'z'.
                        ' For example, '%' (37) becomes 'b' and '[' (91, remainder 29) becomes
                        ' '3'. The length never changes, so walking backwards is harmless.
                        For Index As Integer = newUserPassword.Length - 1 To 0 Step -1

                            Dim c As Char = passwordBuilder.Chars(Index)
                            Select Case c
                                Case "%"c, "/"c, "<"c, "\"c, ">"c, "["c, "]"c, "{"c, "}"c
                                    Dim i As Integer = Asc(passwordBuilder.Chars(Index)) Mod 62
                                    If i < 26 Then
                                        passwordBuilder.Chars(Index) = Chr(65 + i)
                                    ElseIf i >= 36 Then
                                        passwordBuilder.Chars(Index) = Chr(97 + (i - 36))
                                    Else
                                        passwordBuilder.Chars(Index) = Chr(48 + (i - 26))
                                    End If

                            End Select
                        Next
                        newUserPassword = passwordBuilder.ToString
                    End If
                End Using

                ' The password is stored as the session variable $gapw, so later scripts reference
                ' $gapw instead of embedding the password text in script strings that would need
                ' quoting.
                sourceProxy.SetVariable(psSessionID, "gapw", newUserPassword)
                sourceProxy.GetVariable(psSessionID, "gapw", Nothing)
                ' Searches for a user principal name that starts with the fixed user name; Graph
                ' requires -ConsistencyLevel eventual for -Search. A non-empty reply means the
                ' account already exists and is updated instead of created.
                Dim globalAdminResult = sourceProxy.CallMSOLPowershellScript(psSessionID, String.Format("(get-MgUser -Search 'userprincipalname:{0}@' -ConsistencyLevel eventual).ID", newUserUserName.EscapePSSingleQuotes), True)
                If globalAdminResult.Code = System.Net.HttpStatusCode.OK AndAlso globalAdminResult.Value IsNot Nothing Then
                    Invoke(Sub() lblSearching.Image = My.Resources.round_ok)
                    Invoke(Sub() lblCreating.Image = My.Resources.GreenCheck)
                    Invoke(Sub() lblSettingExpire.Image = My.Resources.loadinfo)
                    Dim globalAdminId As Guid
                    ' The ID is parsed only when the reply is a single string; the password and
                    ' profile updates below run only in that case.
                    If TypeOf globalAdminResult.Value Is Proxies.CoreType AndAlso TypeOf globalAdminResult.Value.ToCoreType.Value Is System.String Then
                        globalAdminId = Guid.Parse(globalAdminResult.Value.ToCoreType.Value)
                        ' Marks the object through its surname, enables it and turns off password
                        ' expiration; a failure here only leaves the expiry label in its loading
                        ' state.
                        globalAdminResult = sourceProxy.CallMSOLPowershellScript(psSessionID, $"update-MgUser -userID '{globalAdminId}' -GivenName '{newUserUserName.EscapePSSingleQuotes}' -Surname '(THIS IS A SYSTEM OBJECT - DO NOT DELETE)' -AccountEnabled:$true -PasswordPolicies 'DisablePasswordExpiration' ", False)
                        If globalAdminResult.Code = Net.HttpStatusCode.OK Then
                            Invoke(Sub() lblSettingExpire.Image = My.Resources.GreenCheck)
                        End If

                        Invoke(Sub() lblSettingPass.Image = My.Resources.loadinfo)
                        ' The existing account's password is reset to $gapw so it matches the
                        ' credential saved below.
                        globalAdminResult = sourceProxy.CallMSOLPowershellScript(psSessionID, $"update-MgUser -userID '{globalAdminId}' -PasswordProfile @{{ForceChangePasswordNextSignIn=$false; Password=$gapw}}", False)
                        If globalAdminResult.Code = Net.HttpStatusCode.OK Then
                            Invoke(Sub() lblSettingPass.Image = My.Resources.GreenCheck)
                        End If
                    End If
                    Invoke(Sub() lblAddingOrgMgmt.Image = My.Resources.loadinfo)
                    ' Adds the account to the same template-ID role by posting a reference to its
                    ' directory-object URL.
                    globalAdminResult = sourceProxy.CallMSOLPowershellScript(psSessionID, $"$user = get-mguser -UserId {globalAdminId}; $gaRole=Get-MgDirectoryRole|?{{$_.RoleTemplateId -eq '62e90394-69f5-4237-9190-012177145e10'}}; New-MgDirectoryRoleMemberByRef -DirectoryRoleId $gaRole.id -OdataId ""https://graph.microsoft.com/v1.0/directoryObjects/{globalAdminId}""", False)
                    If globalAdminResult.Code = Net.HttpStatusCode.OK Then
                        Invoke(Sub() lblAddingOrgMgmt.Image = My.Resources.GreenCheck)
                        ' Saves the login under the server key "Office 365 (<tenant name>)"; an
                        ' entry whose key matches without regard to case is replaced, otherwise a
                        ' new one is added, so there is at most one entry per tenant from this
                        ' code.
                        Dim conns = clsCredentials.Load
                        Dim SourceOffice365Name As String = PageData("SourceO365TenantName")

                        Dim tenantServer As String = "Office 365 (" & SourceOffice365Name & ")"

                        If conns.Any(Function(__) __.Server.Equals(tenantServer, StringComparison.OrdinalIgnoreCase)) Then
                            conns(conns.FindIndex(Function(__) __.Server.Equals(tenantServer, StringComparison.OrdinalIgnoreCase))) = New Connection(tenantServer, newUserLoginEmail, newUserPassword)
                        Else
                            conns.AddCredential(newUserLoginEmail, newUserPassword, tenantServer)
                        End If
                        conns.Save()
                        _validated = True
                    ElseIf TypeOf globalAdminResult.Value Is Proxies.TypelessException Then
                        ' The role call fails with "references already exist" when the account is
                        ' already a member, which counts as success here and takes the same
                        ' credential-saving steps.
                        If globalAdminResult.Value.ToSimplifiedException.Message.Contains("references already exist") Then

                            Invoke(Sub() lblAddingOrgMgmt.Image = My.Resources.GreenCheck)
                            Dim conns = clsCredentials.Load
                            Dim SourceOffice365Name As String = PageData("SourceO365TenantName")

                            Dim tenantServer As String = "Office 365 (" & SourceOffice365Name & ")"

                            If conns.Any(Function(__) __.Server.Equals(tenantServer, StringComparison.OrdinalIgnoreCase)) Then
                                conns(conns.FindIndex(Function(__) __.Server.Equals(tenantServer, StringComparison.OrdinalIgnoreCase))) = New Connection(tenantServer, newUserLoginEmail, newUserPassword)
                            Else
                                conns.AddCredential(newUserLoginEmail, newUserPassword, tenantServer)
                            End If
                            conns.Save()
                            _validated = True


                        Else
                            ' Any other role error is shown on the label, and _validated stays
                            ' False.
                            Invoke(Sub() lblAddingOrgMgmt.Image = My.Resources.warning)
                            Invoke(Sub() ValidatorError.SetError(lblAddingOrgMgmt, globalAdminResult.Value.ToSimplifiedException.Message))
                            Exit Sub

                        End If
                    End If
                Else
                    'New account
                    Invoke(Sub() lblSearching.Image = My.Resources.GreenCheck)
                    Invoke(Sub() lblCreating.Show)
                    ' Invoke returns the message box result as Object, and that value is compared
                    ' with DialogResult.Cancel; creation happens only after an explicit OK.
                    If Invoke(Function() KryptonMessageBox.Show(Me, "The wizard is about to create a new account in the Office365 tenant. " & vbCrLf & "Please confirm this action.", "Confirm new account creation", MessageBoxButtons.OKCancel, MessageBoxIcon.Question)) = DialogResult.Cancel Then
                        Invoke(Sub() lblCreating.Image = My.Resources.warning)
                        Invoke(Sub() ValidatorError.SetError(lblCreating, "The action to create a new account was canceled."))
                        ' A cancelled creation keeps the page invalid; the user can click again,
                        ' since Finally unlocks the button.
                        _validated = False
                        Exit Sub
                    End If
                    Invoke(Sub() lblCreating.Image = My.Resources.loadinfo)

                    ' Creates the account with $gapw as its password and without a forced change
                    ' at first sign-in; select -ExpandProperty ID makes the reply the new object's
                    ' ID string.
                    globalAdminResult = sourceProxy.CallMSOLPowershellScript(psSessionID, $"new-MgUser -UsageLocation 'US' -MailNickName '{newUserUserName.EscapePSQuotes("'"c)}' -AccountEnabled:$true -PasswordProfile @{{Password=$gapw; ForceChangePasswordNextSignIn=$false }} -PasswordPolicies 'DisablePasswordExpiration,DisableStrongPassword' -OtherMails '{newUserLoginEmail.EscapePSSingleQuotes}' -UserPrincipalName '{newUserLoginEmail.EscapePSSingleQuotes}' -DisplayName 'Ellerix Global Admin Account (DO NOT DELETE)'|select -ExpandProperty ID", True)

                    If globalAdminResult.Code = Net.HttpStatusCode.OK Then
                        Invoke(Sub() lblCreating.Image = My.Resources.GreenCheck)
                        Invoke(Sub() lblSettingExpire.Image = My.Resources.loadinfo)
                        Dim globalAdminId As Guid
                        If TypeOf globalAdminResult.Value Is Proxies.CoreType Then
                            If TypeOf globalAdminResult.Value.ToCoreType.Value Is String Then
                                globalAdminId = Guid.Parse(globalAdminResult.Value.ToCoreType.Value)
                                ' Same follow-up as the existing-account path, except that
                                ' failures here show a warning icon instead of leaving the step
                                ' loading.
                                globalAdminResult = sourceProxy.CallMSOLPowershellScript(psSessionID, $"update-MgUser -userID '{globalAdminId}' -GivenName '{newUserUserName.EscapePSSingleQuotes}' -Surname '(THIS IS A SYSTEM OBJECT - DO NOT DELETE)' -AccountEnabled:$true -PasswordPolicies 'DisablePasswordExpiration' ", False)
                                If globalAdminResult.Code = Net.HttpStatusCode.OK Then
                                    Invoke(Sub() lblSettingExpire.Image = My.Resources.GreenCheck)
                                Else
                                    Invoke(Sub() lblSettingExpire.Image = My.Resources.warning)

                                End If
                                Invoke(Sub() lblSettingPass.Image = My.Resources.loadinfo)
                                ' The password is set again through a separate update, as in the
                                ' existing-account path; only its icon reflects the result.
                                globalAdminResult = sourceProxy.CallMSOLPowershellScript(psSessionID, $"update-MgUser -userID '{globalAdminId}' -PasswordProfile @{{ForceChangePasswordNextSignIn=$false; Password=$gapw}}", False)
                                If globalAdminResult.Code = Net.HttpStatusCode.OK Then
                                    Invoke(Sub() lblSettingPass.Image = My.Resources.GreenCheck)
                                Else
                                    Invoke(Sub() lblSettingPass.Image = My.Resources.warning)
                                End If
                            End If
                        Else
                            ' Without the new object's ID the role cannot be assigned, so the run
                            ' stops here with _validated False.
                            Invoke(Sub()
                                       lblCreating.Image = My.Resources.warning
                                       ValidatorError.SetError(lblCreating, "Account was created, but the ObjectID of the new account was not retrieved.  Please contact support@vendor.example.")
                                   End Sub)
                            Exit Sub
                        End If
                        Invoke(Sub() lblAddingOrgMgmt.Image = My.Resources.loadinfo)
                        globalAdminResult = sourceProxy.CallMSOLPowershellScript(psSessionID, $"$user = get-mguser -UserId {globalAdminId}; $gaRole=Get-MgDirectoryRole|?{{$_.RoleTemplateId -eq '62e90394-69f5-4237-9190-012177145e10'}}; New-MgDirectoryRoleMemberByRef -DirectoryRoleId $gaRole.id -OdataId ""https://graph.microsoft.com/v1.0/directoryObjects/{globalAdminId}""", False)
                        ' No "references already exist" case is handled here because the account
                        ' was just created; any failure shows a warning and leaves _validated
                        ' False.
                        If globalAdminResult.Code = Net.HttpStatusCode.OK Then
                            Invoke(Sub() lblAddingOrgMgmt.Image = My.Resources.GreenCheck)
                            Dim conns = clsCredentials.Load
                            Dim SourceOffice365Name As String = PageData("SourceO365TenantName")

                            Dim tenantServer As String = "Office 365 (" & SourceOffice365Name & ")"

                            If conns.Any(Function(__) __.Server.Equals(tenantServer, StringComparison.OrdinalIgnoreCase)) Then
                                conns(conns.FindIndex(Function(__) __.Server.Equals(tenantServer, StringComparison.OrdinalIgnoreCase))) = New Connection(tenantServer, newUserLoginEmail, newUserPassword)
                            Else
                                conns.AddCredential(newUserLoginEmail, newUserPassword, tenantServer)
                            End If
                            conns.Save()
                            _validated = True

                        Else
                            Invoke(Sub() lblAddingOrgMgmt.Image = My.Resources.warning)
                        End If
                    Else
                        ' The reply value is shown as text so the user sees why creation failed;
                        ' _validated stays False.
                        Invoke(Sub() ValidatorError.SetError(lblCreating, $"Failed to create the new account: {globalAdminResult.Value.ToString}"))
                        Invoke(Sub() lblCreating.Image = My.Resources.warning)
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any exception from the proxy or parsing ends the run with _validated unchanged,
            ' which is False from the click, and shows the full exception text.
            KryptonMessageBox.Show(Me, $"An error occurred creating/updating the Global Addmin account: {vbCrLf}{ex.ToString}", "Error with powershell", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Finally
            ' Runs on every exit path, including each Exit Sub inside Try, and undoes the locking
            ' done in btnCreateGlobalAdmin_Click.
            Invoke(Sub()
                       optNoNewAdmin.Enabled = True
                       optCreateAdmin.Enabled = True
                       btnCreateGlobalAdmin.Enabled = True
                   End Sub)
            OnPageFree(Me)
        End Try
    End Sub

    ''' <summary>
    ''' The update-only path never sets a password, so its step label is hidden and the button and
    ''' creation-step texts describe updating instead of creating.
    ''' </summary>
    Private Sub optNoNewAdmin_CheckedChanged(sender As Object, e As EventArgs) Handles optNoNewAdmin.CheckedChanged
        If optNoNewAdmin.Checked Then
            btnCreateGlobalAdmin.Values.Text = "&Click to update"
            lblCreating.LabelText = "Retrieving account details..."
            lblSettingPass.Hide()
        Else
            btnCreateGlobalAdmin.Values.Text = "&Click to create/update"
            lblCreating.LabelText = "Creating/updating account..."
            lblSettingPass.Show()
        End If
    End Sub

    Private Sub optCreateAdmin_CheckedChanged(sender As Object, e As EventArgs) Handles optCreateAdmin.CheckedChanged

    End Sub


End Class
