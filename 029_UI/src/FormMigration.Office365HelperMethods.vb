' Handles the Office 365 side of the migration form. It reacts to the PowerShell proxy exiting,
' keeps the pool of Office 365 migration service accounts in line with the concurrency spinner,
' creates the licensed system mailbox, checks for a running migration console and offers dry-run
' purges. Service-account changes start in the spinner's change handler, which enables the apply
' button. The apply handler then refuses while a console is running, and otherwise either creates
' accounts through remote PowerShell scripts or removes them one at a time through the proxy. The
' account list in migrationPack.TargetOffice365Info is shared state: creation appends to it,
' removal takes from its front, and the spinner and count label are reset from its size
' afterwards.
Option Strict Off
Imports System.IO
Imports Ellerix
Imports Ellerix.Components
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.MSOL
Imports Ellerix.SolutionSettingsManager
Imports Microsoft.Win32

Partial Public Class FormMigration
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Runs when the proxy raises ProxyExited, which may be on a non-UI thread, so the handler
    ''' first re-posts itself to the UI thread before showing any dialog. Every path ends either
    ''' with a new proxy in the field or with _PromptFormClose cleared and Application.Exit called.
    ''' </summary>
    Private Sub Ellerix365Proxy_ProxyExited() Handles Ellerix365Proxy.ProxyExited
        If Me.InvokeRequired Then
            ' BeginInvoke queues the call and returns at once, so the thread that raised the event
            ' is not held up by the message box.
            Me.BeginInvoke(Sub() Ellerix365Proxy_ProxyExited)
            Exit Sub
        Else
            If MsgBox("The Ellerix Office 365 proxy, required for Office 365 based migrations, has exited unexpectedly and is required to continue this session. If you choose NO, the Migration Wizard will close or YES to restart the proxy. Would you like to restart it?", MsgBoxStyle.YesNo, "Proxy has exited unexpectedly") = MsgBoxResult.Yes Then
                'Restart the proxy
                Try
                    ' Because the field is wired with a Handles clause, assigning a new instance
                    ' to it moves the ProxyExited subscription to the new proxy.
                    Ellerix365Proxy = New PowershellProxyInstance
                Catch ex As Exception
                    ' A failure to start a new proxy is treated as fatal: after the error is
                    ' shown, the application exits.
                    MsgBox($"An error occurred trying to restart the proxy service and the Migration Wizard will not close. The Error was: {ex.ToString}", MsgBoxStyle.Critical, "Could not restart")
                    _PromptFormClose = False
                    Application.Exit()
                End Try
            Else
                'restart is no
                _PromptFormClose = False
                Application.Exit()

            End If

        End If


    End Sub


#Region "Implements for Office 365 proxy"
    ''' <summary>
    ''' Returns the name of the first domain flagged IsInitial in the cached _office365Domains list.
    ''' If the list is Nothing or has no initial domain, it returns an empty string. Both the
    ''' service-account UPNs and the system mailbox UPN are built on this name, so an empty result
    ''' leaves nothing after the @.
    ''' </summary>
    Private Function GetInitialOffice365Domain() As String
        Dim defaultDomain As String = String.Empty
        If _office365Domains IsNot Nothing Then
            For Each ODom As MSOLDomain In _office365Domains
                If ODom.IsInitial Then
                    defaultDomain = ODom.Name
                    Exit For
                End If
            Next
        End If
        Return defaultDomain
    End Function

    ''' <summary>
    ''' Reconciles the Office 365 service accounts with the TotalMigrationProcesses spinner,
    ''' compared against MaxServiceAccounts. A higher value creates the difference, a lower non-zero
    ''' value removes the difference from the front of the list, and zero removes every account.
    ''' Each path asks for confirmation first. For example, with MaxServiceAccounts at 4, a spinner
    ''' value of 6 creates 2 accounts and a value of 1 removes 3.
    ''' </summary>
    Private Sub cmdApplyOffice365SAChanges_Click(sender As Object, e As EventArgs) Handles cmdApplyOffice365SAChanges.Click
        Dim errorCount As Integer = 0

        ' The running-console check comes before any comparison and leaves the button enabled, so
        ' the change can be applied later.
        If DoCheckForRunningConsole() Then
            MsgBox("A Migration Console is currently running. You must wait until it completes or close it to adjust the concurrency value for Office 365.", vbOKOnly, "A Migration Console is running")
            Return
        End If

        If TotalMigrationProcesses.Value <> 0 Then
            ' Equal values mean there is nothing to change, so the button is only disabled.
            If TotalMigrationProcesses.Value = migrationPack.TargetOffice365Info.MaxServiceAccounts Then
                cmdApplyOffice365SAChanges.Enabled = False
                Exit Sub
            End If

            If TotalMigrationProcesses.Value > migrationPack.TargetOffice365Info.MaxServiceAccounts Then
                If MsgBox("Are you sure you would like to add " & (TotalMigrationProcesses.Value - migrationPack.TargetOffice365Info.MaxServiceAccounts).ToString & " migration service account(s) to Office 365?", MsgBoxStyle.YesNo, "Confirm addition") = MsgBoxResult.Yes Then
                    ' The spinner's Decimal difference is converted to Integer for the loop count
                    ' and the progress text.
                    Dim createCount As Integer = CType(TotalMigrationProcesses.Value - migrationPack.TargetOffice365Info.MaxServiceAccounts, Integer)
                    Try
                        'Create
                        lblCreatingSAs.Visible = True
                        ' Each Refresh repaints at once, because the account work that follows
                        ' runs on the UI thread and would otherwise delay painting of the labels.
                        Me.Refresh()
                        lblCreatingSAs2.Visible = True
                        lblCreatingSAs2.Text = "Please wait...."
                        Me.Refresh()
                        ' The callback sets the label for each iteration. Each account is added to
                        ' ServiceAccounts as soon as it is created, so if creation throws partway,
                        ' the accounts already created in Office 365 are still recorded.
                        CreateOffice365MEUServiceAccounts(createCount, Sub(Iter As Integer) lblCreatingSAs2.Text = $"Creating Service Account {Iter.ToString()} of {createCount.ToString()}")
                    Catch ex As Exception
                        MsgBox("An Error occurred attempting to create the new Office 365 service accounts. The error was: " & ex.ToString, MsgBoxStyle.Critical, "Error during SA create operation")
                    Finally
                        lblCreatingSAs.Visible = False
                        Me.Refresh()
                        lblCreatingSAs2.Visible = False
                        Me.Refresh()
                        Me.Cursor = Cursors.Default

                    End Try
                    If errorCount <> 0 Then
                        MsgBox("Errors occurred while attempting to create the new Office 365 service account(s). Of the total requested, " & errorCount.ToString() & " failed to be created..", MsgBoxStyle.Critical, "Error during SA create operation")
                    Else
                        cmdApplyOffice365SAChanges.Enabled = False
                    End If
                    ' The spinner is reset to the number of accounts actually recorded, which can
                    ' be lower than requested after a failure. When this changes the value, it
                    ' fires the change handler, which re-evaluates the apply button.
                    TotalMigrationProcesses.Value = migrationPack.TargetOffice365Info.ServiceAccounts.Count
                End If

            Else
                'Attempt to remove
                If MsgBox("Are you sure you would like to remove " & (migrationPack.TargetOffice365Info.MaxServiceAccounts - TotalMigrationProcesses.Value).ToString & " migration service account(s) from Office 365?" & vbCrLf & vbCrLf & "Note: If you are just setting the initial maximum concurrency lower and want the ability to raise the concurrency during the migration answer no to this dialog.", MsgBoxStyle.YesNo, "Confirm removal") = MsgBoxResult.Yes Then
                    lblCreatingSAs.Visible = True
                    Me.Refresh()
                    lblCreatingSAs2.Visible = True
                    Me.Refresh()
                    ' The number to remove is MaxServiceAccounts minus the spinner value; for
                    ' example, 5 - 2 gives 3 passes.
                    Dim loopMax As Integer = CType(migrationPack.TargetOffice365Info.MaxServiceAccounts - TotalMigrationProcesses.Value, Integer)
                    For I = 1 To loopMax
                        Try
                            lblCreatingSAs2.Text = "Removing Service Account " & I.ToString & " of " & loopMax.ToString
                            lblCreatingSAs2.Refresh()
                            ' Each pass takes the current first account and removes its mail user
                            ' through the proxy. It then drops the account from the list, so the
                            ' next pass sees a new first entry.
                            Dim saToRemove As EllerixOffice365ServiceAccount = migrationPack.TargetOffice365Info.ServiceAccounts.First
                            If saToRemove IsNot Nothing Then
                                Ellerix365Proxy.RemoveMailUser(migrationPack.TargetOffice365Info.Office365UserName,
                                                                migrationPack.TargetOffice365Info.Office365Password,
                                                                saToRemove.UPN)
                            End If
                            ' The list entry is dropped only when RemoveMailUser did not throw. On
                            ' an exception the same account stays first and is tried again on the
                            ' next pass, while errorCount grows.
                            migrationPack.TargetOffice365Info.ServiceAccounts.Remove(saToRemove)

                        Catch ex As Exception
                            MsgBox("An Error occurred attempting to remove the Office 365 service accounts. The error was: " & ex.ToString, MsgBoxStyle.Critical, "Error during SA remove operation")
                            errorCount += 1
                        End Try
                    Next
                    lblCreatingSAs.Visible = False
                    Me.Refresh()
                    lblCreatingSAs2.Visible = False
                    Me.Refresh()


                    ' Resetting the spinner from the remaining count reflects any removals that
                    ' did not go through.
                    TotalMigrationProcesses.Value = migrationPack.TargetOffice365Info.ServiceAccounts.Count
                End If
            End If
        Else

            'Setting the count to zero. Just remove all. Its zero, we can set to zero even if there are still unlicensed accounts.
            If migrationPack.TargetOffice365Info.ServiceAccounts.Count = 0 Then
                cmdApplyOffice365SAChanges.Enabled = False
                Exit Sub
            End If
            If MsgBox("You have set the concurrent count to zero. All migration service accounts will be deleted from Office 365 and you will not be able to move next unless you create more. Are you sure you want to remove all service accounts?", MsgBoxStyle.YesNo, "Confirm Removal") = MsgBoxResult.Yes Then
                ' Runs MaxServiceAccounts passes, taking the first entry each time, in the same
                ' remove-then-drop order as the partial removal above.
                For I = 1 To migrationPack.TargetOffice365Info.MaxServiceAccounts
                    Try
                        lblCreatingSAs.Visible = True
                        Me.Refresh()
                        lblCreatingSAs2.Visible = True
                        Me.Refresh()
                        Dim saToRemove As EllerixOffice365ServiceAccount = migrationPack.TargetOffice365Info.ServiceAccounts.First
                        If saToRemove IsNot Nothing Then
                            lblCreatingSAs2.Text = "Removing Service Account " & saToRemove.UPN
                            lblCreatingSAs2.Refresh()
                            Ellerix365Proxy.RemoveMailUser(migrationPack.TargetOffice365Info.Office365UserName,
                                                            migrationPack.TargetOffice365Info.Office365Password,
                                                            saToRemove.UPN)
                        End If
                        migrationPack.TargetOffice365Info.ServiceAccounts.Remove(saToRemove)

                    Catch ex As Exception
                        MsgBox("An Error occurred attempting to remove the Office 365 service accounts. The error was: " & ex.ToString, MsgBoxStyle.Critical, "Error during SA remove operation")
                        errorCount += 1
                    End Try
                Next
                lblCreatingSAs.Visible = False
                Me.Refresh()
                lblCreatingSAs2.Visible = False
                Me.Refresh()

            End If
            ' The label's Tag holds a format string, which is filled with the current account
            ' count.
            lblO365TotalServiceAccounts.Text = String.Format(CStr(lblO365TotalServiceAccounts.Tag), migrationPack.TargetOffice365Info.ServiceAccounts.Count)
        End If
        ' This update runs on every path that reaches the end of the handler, so the label follows
        ' the list after creation or removal.
        lblO365TotalServiceAccounts.Text = String.Format(CStr(lblO365TotalServiceAccounts.Tag), migrationPack.TargetOffice365Info.ServiceAccounts.Count)
    End Sub

    ''' <summary>
    ''' Creates count mail users through the proxy's Exchange PowerShell session and appends each
    ''' one to ServiceAccounts. Shared session variables ($pw, $defDom, $uName, $lName, $CA1) are
    ''' set once, and each per-account script reads them, so the setup must run before the loop.
    ''' statusUpdate is called late-bound with the 1-based iteration number before each account is
    ''' created.
    ''' </summary>
    Private Sub CreateOffice365MEUServiceAccounts(ByVal count As Integer, ByVal statusUpdate As [Delegate])
        Dim defaultDomain As String = GetInitialOffice365Domain()
        Dim pwSecure As New Security.SecureString
        ' The password is computed from the Exchange organization GUID and placed in the session
        ' as the SecureString variable $pw, so it does not appear in any script text.
        For Each _char As Char In PowershellProxyInstance.Office365CalculatedPassword(New Guid(migrationPack.TargetEnvironment.ExchangeOrgInfo.OrgGUID))
            pwSecure.AppendChar(_char)
        Next

        Ellerix365Proxy.ProxyClient.SetVariable(Ellerix365Proxy.ExchSessionID,
                                                 "pw",
                                                 pwSecure)

        ' The XML literal's .Value yields the script text, and the embedded expressions insert the
        ' initial domain and display strings as PowerShell string literals. Every '0' character in
        ' the display-name constant is replaced by the workstation GUID.
        Dim startScript As String = <script>
                                        $defDom = "<%= defaultDomain %>"
                                        $uName = "<%= EnumAndConstant.Office365MailboxServiceAccountDisplayName.Replace("0", migrationPack.WorkstationGuid.ToString()) %>"
                                        $lName = "<%= EnumAndConstant.Office365ServiceAccountWarning %>"
                                        $CA1 = "Service account owned by host: " + [Environment]::MachineName
                                    </script>.Value

        ' The setup script's result is kept only in lastRet, which the first account's call then
        ' replaces.
        Dim lastRet As Proxies.Powershell.Return = Ellerix365Proxy.ProxyClient.CallExchangePowershellScript(Ellerix365Proxy.ExchSessionID, startScript, True)
        For I = 1 To count

            ' DynamicInvoke calls the delegate late-bound, so the delegate's single parameter must
            ' accept the Integer iteration number.
            statusUpdate.DynamicInvoke(I)
            ' Each account gets a UPN made from a six-character GUID fragment on the initial
            ' domain, such as EllerixSAa1b2c3@<initial domain>.
            Dim scriptLine As String = <script>
                                           $upnName = "EllerixSA" + [Guid]::NewGuid().ToString().Substring(0,6)
                                           $upn = "$upnName@$defdom"
                                           $xadr = "$upnName@ellerix.com"
                                           $newUser = new-MailUser -MicrosoftOnlineServicesID $upn -password $pw -ExternalEmailAddress $xadr -Name $upnName -Alias $upnName -DisplayName $uName -RemotePowershellEnabled $true
                                           set-MailUser -Identity $newUser.Identity  -HiddenFromAddressListsEnabled $true -CustomAttribute1 $CA1
                                           $newUser = $newUser|Select -Property Id, DisplayName, UserPrincipalName, ExternalDirectoryObjectID
                                       </script>.Value

            ' Each script creates the user, hides it from address lists and writes the host name
            ' to CustomAttribute1. It then trims $newUser to four properties for GetVariable to
            ' return.
            lastRet = Ellerix365Proxy.ProxyClient.CallExchangePowershellScript(Ellerix365Proxy.ExchSessionID,
                                                                                scriptLine,
                                                                                True)

            ' Only an OK result reads back $newUser. A non-OK result that does not carry an
            ' Exception adds nothing, so fewer than count accounts can be added.
            If lastRet.Code = Net.HttpStatusCode.OK Then
                ' The trimmed $newUser comes back as a ComplexType whose Properties are read by
                ' name. These names must match the Select -Property list in the script.
                lastRet = Ellerix365Proxy.ProxyClient.GetVariable(Ellerix365Proxy.ExchSessionID,
                                                                   "newUser",
                                                                   Nothing)
                Dim newUser As Proxies.ComplexType = lastRet.Value
                Dim id As Proxies.CoreType = newUser.Properties("Id")
                Dim displayName As Proxies.CoreType = newUser.Properties("DisplayName")
                Dim upn As Proxies.CoreType = newUser.Properties("UserPrincipalName")
                Dim exid As Proxies.CoreType = newUser.Properties("ExternalDirectoryObjectID")
                ' The stored account keeps the calculated password alongside the identifiers that
                ' Exchange returned.
                Dim serviceAccount As New EllerixOffice365ServiceAccount(id.Value,
                                                                            displayName.Value,
                                                                            upn.Value,
                                                                            exid.Value,
                                                                            PowershellProxyInstance.Office365CalculatedPassword(New Guid(migrationPack.TargetEnvironment.ExchangeOrgInfo.OrgGUID)))
                migrationPack.TargetOffice365Info.ServiceAccounts.Add(serviceAccount)

            ElseIf lastRet.ValueType Is GetType(Exception) Then
                ' An error result carries the exception inside a CoreType. It is rethrown, ending
                ' the loop with the earlier accounts already in the list.
                Dim cV As Proxies.CoreType = lastRet.Value
                Dim ex As Exception = cV.Value
                Throw ex

            End If
        Next
        ' Clears the named variables, including the password, from the shared PowerShell session
        ' after the loop.
        Ellerix365Proxy.ProxyClient.ClearVariables(Ellerix365Proxy.ExchSessionID,
                                                    New String() {"defDom", "uName", "lName", "pw", "CA1", "upnName", "upn", "newUser"})
    End Sub

    ''' <summary>
    ''' Creates the licensed system mailbox in Office 365 and returns its MsolUser. Both dialogs go
    ''' through Me.Invoke, so they are shown on the UI thread. The user is created, updated, given a
    ''' password and mailbox-enabled in that order. Any failure in these steps deletes the user, if
    ''' it exists, and then rethrows the error.
    ''' </summary>
    Private Function CreateOffice365ServiceAccount_JumpMailbox() As MsolUser
        Me.Invoke(Sub() ComponentFactory.Krypton.Toolkit.KryptonMessageBox.Show(Me.FindForm(), $"The migration process requires a single Ellerix mailbox to exist in Office 365.{vbCrLf}This mailbox is created and managed by the Ellerix migration tools.{vbCrLf}After clicking OK, you will be presented with a list of possible licenses that can be assigned to the Ellerix account to give it a mailbox.{vbCrLf}Note that the license selected must allow for MAPI connections - K1/F1/G1 license types will not work.", "Ellerix System Mailbox", MessageBoxButtons.OK, MessageBoxIcon.Information))

        Dim licenseSkuForMedia As String = Me.Invoke(Function() GetOffice365SKUforAssignemnt())

        ' An empty SKU means no license was chosen or none is available, so nothing is created.
        If licenseSkuForMedia = String.Empty Then
            Throw New Exception("You do not have sufficient Office 365 licenses available to create the required Ellerix Office 365 Service Mailbox. Please check you settings and try again.")
        End If

        Dim newJumpMailbox As MsolUser = Nothing
        Try
            'Ok, found a license to assign - now create the MSOL User.
            Dim upn As String = EnumAndConstant.Office365JumpMailboxUserName & "@" & GetInitialOffice365Domain()
            Dim displayname = EnumAndConstant.Office365JumpMailboxDisplayName
            Dim pw = PowershellProxyInstance.Office365CalculatedPassword(New Guid(migrationPack.TargetEnvironment.ExchangeOrgInfo.OrgGUID))
            ' An optional per-user registry value switches to an alternate password, in which the
            ' symbols listed below are swapped for letters or digits. If the key or the value is
            ' missing, the calculated password is used unchanged.
            Using hkcu As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Ellerix\Mailbox Migration Manager 6.7\Control")
                If hkcu IsNot Nothing Then
                    If CBool(hkcu.GetValue("UseAlternateO365CalculatedPassword", False)) Then
                        Dim alternatePW As New System.Text.StringBuilder(pw)
                        ' Walks the characters from the end. Only the listed symbols are replaced;
                        ' every other character is kept by Continue For.
                        For I As Integer = pw.Length - 1 To 0 Step -1
                            Select Case alternatePW(I)
                                Case "%"c, "/"c, "<"c, ">"c, "["c, "\"c, "]"c, "{"c, "}"c
                                    ' The character code modulo 62 picks a replacement from A–Z
                                    ' (0–25), 0–9 (26–35) or a–z (36–61). For example, '%' is 37,
                                    ' giving 37 - 36 + &H61 = 'b'. '[' is 91, and 91 mod 62 = 29
                                    ' gives '3'. '{' is 123, and 123 mod 62 = 61 gives 'z'.
                                    Dim ind As Integer = Asc(alternatePW(I)) Mod 62
                                    If ind < 26 Then
                                        alternatePW(I) = Chr(ind + &H41)
                                    ElseIf ind >= 36 Then
                                        alternatePW(I) = Chr(ind - 36 + &H61)
                                    Else
                                        alternatePW(I) = Chr(ind - 26 + &H30)
                                    End If
                                Case Else
                                    Continue For
                            End Select
                        Next
                        pw = alternatePW.ToString()
                    End If
                End If
            End Using

            ' newJumpMailbox is assigned here so that the catch block can delete the user if any
            ' later step fails.
            newJumpMailbox = _Office365Helper.NewMsolUser(upn,
                                                          displayname,
                                                          "US",
                                                          Nothing,
                                                          False,
                                                          True,
                                                          pw,
                                                          False)
            ' Waits a fixed five seconds before the new user is updated through the proxy.
            Threading.Thread.Sleep(5000)
            Dim newUser As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
            newUser.Add("GivenName", displayname)
            newUser.Add("Surname", EnumAndConstant.Office365ServiceAccountWarning)
            newUser.Add("PasswordPolicies", "DisablePasswordExpiration")
            ' This entry carries both the switch and its value in the key, with Nothing as the
            ' dictionary value.
            newUser.Add("AccountEnabled:$true", Nothing)
            newJumpMailbox = Ellerix365Proxy.SetMsolUser(migrationPack.TargetOffice365Info.Office365UserName,
                                                          migrationPack.TargetOffice365Info.Office365Password,
                                                          upn,
                                                          newUser,
                                                          True)
            ' Sets the same password again through the proxy, using the object ID returned by
            ' SetMsolUser.
            Ellerix365Proxy.SetMsolUserPassword(migrationPack.TargetOffice365Info.Office365UserName,
                                                 migrationPack.TargetOffice365Info.Office365Password,
                                                 newJumpMailbox.ID,
                                                 pw,
                                                 False)
            ' Assigning the chosen license SKU gives the user a mailbox, and this is the last step
            ' before the user is returned.
            Ellerix365Proxy.EnableMsOlMailbox(migrationPack.TargetOffice365Info.Office365UserName,
                                               migrationPack.TargetOffice365Info.Office365Password,
                                               newJumpMailbox.UserPrincipalName,
                                               licenseSkuForMedia,
                                               "US")

            Return newJumpMailbox
        Catch ex As Exception
            ' DoCleanUp acts only if newJumpMailbox was assigned. Throw without an argument keeps
            ' the original exception and its stack trace.
            DoCleanUp(newJumpMailbox)
            Throw
        End Try


    End Function

    ''' <summary>
    ''' Removes a half-created user by its ID. Errors here are appended to UnhandledExceptions.txt
    ''' in the application folder instead of being raised, so the caller's original exception is the
    ''' one that propagates.
    ''' </summary>
    Private Sub DoCleanUp(NewUser As MsolUser)
        Try
            If NewUser IsNot Nothing Then
                Ellerix365Proxy.RemoveMsolUser(migrationPack.TargetOffice365Info.Office365UserName,
                                                      migrationPack.TargetOffice365Info.Office365Password,
                                                      NewUser.ID)
            End If
        Catch ex As Exception
            ' Each entry records a sortable timestamp, the process name, the message and the stack
            ' trace, with the namespace prefix in the trace replaced case-insensitively.
            File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & System.Diagnostics.Process.GetCurrentProcess().ProcessName & " - " & "Current Method: FrmMig.CreateNewOffice365ServiceAccount" & vbCrLf &
                        vbTab & ex.Message & vbCrLf &
                        Replace(ex.StackTrace, "Ellerix", "Application", 1, -1, vbTextCompare) & vbCrLf & vbCrLf)
        End Try
    End Sub


#End Region

#Region "Checks against running consoles"

    ''' <summary>
    ''' Reports whether a migration console is running. A process counts only if its name is
    ''' "migconsole" or the name HelperClass.GetShortName gives for MigConsole.exe in the
    ''' application folder, and its main window title contains " :: ". A process that matches by
    ''' name but lacks that title is not counted.
    ''' </summary>
    Private Function DoCheckForRunningConsole() As Boolean
        Dim consoleRunning As Boolean = False
        Dim processesNow() As Process = Process.GetProcesses()
        Dim migConsolePath As String = HelperClass.GetShortName(AppDomain.CurrentDomain.SetupInformation.ApplicationBase & "MigConsole.exe")
        ' An empty short name falls back to "MigConsole", which then only repeats the fixed name
        ' check.
        If migConsolePath = "" Then
            migConsolePath = "MigConsole"
        Else
            migConsolePath = Path.GetFileNameWithoutExtension(migConsolePath)
        End If
        If processesNow IsNot Nothing AndAlso IsArray(processesNow) Then
            For Each foundProc As System.Diagnostics.Process In processesNow
                If foundProc.ProcessName.Equals("migconsole", StringComparison.OrdinalIgnoreCase) OrElse foundProc.ProcessName.Equals(migConsolePath, StringComparison.OrdinalIgnoreCase) Then
                    If foundProc.MainWindowTitle.Contains(" :: ") Then
                        consoleRunning = True
                        Exit For
                    End If
                End If
            Next
        End If
        Return consoleRunning
    End Function


#End Region

    Private Sub TotalMigrationProcesses_MouseUp(sender As Object, e As MouseEventArgs) Handles TotalMigrationProcesses.MouseUp

    End Sub
    ''' <summary>
    ''' Handles both ValueChanged and TextChanged, so typing in the spinner also re-evaluates the
    ''' button. Only for Office 365 targets, the final state comes from the second comparison: the
    ''' button is enabled whenever the value differs from MaxServiceAccounts, including when it is
    ''' zero.
    ''' </summary>
    Private Sub TotalMigrationProcesses_ValueChanged(sender As Object, e As EventArgs) Handles TotalMigrationProcesses.ValueChanged, TotalMigrationProcesses.TextChanged
        If migrationPack.IsOffice365BasedTarget Then
            If TotalMigrationProcesses.Value <> 0 Then
                cmdApplyOffice365SAChanges.Enabled = True
            End If

            If TotalMigrationProcesses.Value <> migrationPack.TargetOffice365Info.MaxServiceAccounts Then
                cmdApplyOffice365SAChanges.Enabled = True
            Else
                cmdApplyOffice365SAChanges.Enabled = False
            End If

        End If
    End Sub


    ''' <summary>
    ''' Offers to purge dry-run users when purging is allowed and DryRunUsers has a non-zero count.
    ''' After confirmation in FrmPurgeDryRun, dry-run mode first selects and unmatches every matched
    ''' recipient. FormProgressBar then performs the purge with the target Office 365 credentials.
    ''' DryRunUsers is cleared and set to Nothing only when the progress form returns without
    ''' throwing.
    ''' </summary>
    Private Sub ProcessOffice365DryRunUsers()
        'This routine allows the opportunity to purge (remove the mailbox for) users flagged as dry runs.
        If Not DontAllowOffice365DryRunPurge AndAlso DryRunUsers.Count Then
            Using purgeDryRunForm As New FrmPurgeDryRun()
                purgeDryRunForm.DryRunUsers = DryRunUsers
                If purgeDryRunForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    If migrationPack.IsDryRunMode Then
                        ' Selecting every item before DoUnmatchSelected unmatches the whole list.
                        lstvMatchedRecipientsLV.SelectedItems.Clear()
                        For Each customLV As Infragistics.Win.UltraWinListView.UltraListViewItem In lstvMatchedRecipientsLV.Items
                            lstvMatchedRecipientsLV.SelectedItems.Add(customLV)
                        Next
                        DoUnmatchSelected()
                    End If
                    Try
                        Using purgeProgressForm As New FormProgressBar
                            With purgeProgressForm
                                .TargetEnvironment = migrationPack.TargetEnvironment
                                .DryRunUsers = DryRunUsers
                                .ActionToPerform = FormProgressBar.RequiredOperation.PurgeDryRunUser
                                .SetDryRunState = migrationPack.IsDryRunMode
                                .IsOffice365 = migrationPack.IsOffice365BasedTarget
                                .Office365Helper = _Office365Helper
                                .Office365Password = credsTargetOffice365.Password
                                .Office365UserName = credsTargetOffice365.Account
                                If .ShowDialog = Windows.Forms.DialogResult.OK Then
                                    .Close()
                                End If

                            End With
                        End Using
                        'Now we are done, clean up the collection
                        DryRunUsers.Clear()
                        DryRunUsers = Nothing

                    Catch ex As Exception
                        ' A failure leaves DryRunUsers in place, so a later call can offer the
                        ' purge again.
                        Me.Cursor = Cursors.Default
                        MessageBox.Show(ex.Message, "Purge dry run users", MessageBoxButtons.OK, MessageBoxIcon.Error)

                    End Try
                End If
            End Using
        End If
    End Sub


    ''' <summary>
    ''' Copies the chosen account and password into the target Office 365 credentials only when the
    ''' dialog returns OK.
    ''' </summary>
    Private Sub butSelectCredentials_Click(sender As Object, e As EventArgs)
        Using dlgPickCred As New Ellerix.Components.frmCredentials()
            If dlgPickCred.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                credsTargetOffice365.Account = dlgPickCred.SelectedUsername
                credsTargetOffice365.Password = dlgPickCred.SelectedPassword
            End If
        End Using
    End Sub

    Private Sub OpenOffice365Portal_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel4.LinkClicked
        Try
            ' Opens the Office 365 portal with the default handler, and any failure to launch is
            ' ignored.
            System.Diagnostics.Process.Start("https://portal.office.com")
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Lists each cached domain with its status, separated by a tab. Nothing is shown if the domain
    ''' list has not been loaded.
    ''' </summary>
    Private Sub lblShowOffice365Domains_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lblShowOffice365Domains.LinkClicked
        If _office365Domains IsNot Nothing Then
            Dim domToShow As New System.Text.StringBuilder
            domToShow.AppendLine("The following domains are configured in Office 365")
            domToShow.AppendLine("")
            domToShow.AppendLine("Name" & vbTab & "Status")
            domToShow.AppendLine("")
            For Each Dom In _office365Domains
                domToShow.AppendLine(Dom.Name & vbTab & Dom.Status.ToString())
            Next
            MsgBox(domToShow.ToString(), MsgBoxStyle.Information, "Domain List")
        End If
    End Sub

    ''' <summary>
    ''' Counts selections whose Office 365 target holds an MsolUser under "MsolUserData" with no
    ''' assigned licenses. Targets without that entry, or with Nothing stored in it, are not
    ''' counted.
    ''' </summary>
    Private Function GetOffice365UnlicensedCount() As Integer
        Dim unlicensedCnt As Integer = 0
        For Each MigSelection As MigrationSelection In migrationPack.MigrationSelections
            If MigSelection.TargetRecipient.IsOffice365Based AndAlso MigSelection.TargetRecipient.AdditionalProperties.ContainsKey("MsolUserData") Then
                Dim existingUser As MsolUser = CType(MigSelection.TargetRecipient.AdditionalProperties("MsolUserData"), MsolUser)
                If existingUser IsNot Nothing AndAlso existingUser.AssignedLicenses.Count = 0 Then
                    unlicensedCnt += 1
                End If
            End If

        Next
        Return unlicensedCnt
    End Function


End Class
