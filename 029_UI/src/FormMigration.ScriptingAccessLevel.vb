' Lets the user view and change the scripting access level for the source and target sides of a
' migration, using a directory settings container for on-premises Exchange and proxied Microsoft
' Graph PowerShell calls for an Office 365 target. A level button reads the current level, locks
' the rest of the page and shows that side's level editor; Save writes the chosen level and Cancel
' only unlocks. On the on-premises path the level button keeps the SolutionSettings handler it
' opened in its Tag, so Save must follow a successful level-button click on the same side. In
' Office 365 the level lives in the identifier URI of a named application rather than in the "SAL"
' setting.
Imports UI.ExtensionsAndUtils
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinTree
Imports System.Data.SqlClient
Imports Ellerix.Migration.Common.Proxy
Imports System.Net
Imports ComponentFactory.Krypton.Toolkit
Imports Ellerix.TORRADORCommon.DomainObjects
Imports System.IO
Imports Ellerix.Mapi.Common
Imports Ellerix.Migration.Common
Imports UI.Ad.Browser
Imports System.Configuration
Imports System.ServiceProcess
Imports Ellerix.AutoDiscoverHelper
Imports System.Linq
Imports Ellerix.Database
Imports UI.ConfigSettingsManager

Partial Public Class FormMigration
    Inherits System.Windows.Forms.Form

#Region "Scripting Access Level"

    ''' <summary>
    ''' Reads the source side's current level with a credential the user types in, then opens the
    ''' source level editor. For an Office 365 source no level is read and the user only gets a
    ''' notice.
    ''' </summary>
    Private Sub btnScriptingSourceAccessLevel_Click(sender As Object, e As System.EventArgs) Handles btnScriptingSourceAccessLevel.Click
        If migrationPack.MigrationType.SourceExchangeVersion <> MigrationType.ExchangeVersion.ExchangeO365 Then
            ' DirectoryServicesCOMException derives from COMException, so it has to be caught
            ' first or its handler would never run; UnauthorizedAccessException and the general
            ' handler come after.
            Try

                ' A Nothing credential means the dialog was dismissed, and the handler then does
                ' nothing.
                Dim c = frmCreds.GetCredential(Me.FindForm(), "")

                If c IsNot Nothing Then
                    Dim username As String = ""
                    Dim domain As String = ""

                    If c.UserName.Contains("\") Then
                        username = c.UserName.Split("\")(1)
                        domain = c.UserName.Split("\")(0)
                    ElseIf c.UserName.Contains("@") Then
                        username = c.UserName.Split("@")(0)
                        domain = c.UserName.Split("@")(1)
                    Else
                        username = c.UserName
                        domain = credsSourceAD.Domain
                    End If

                    ' Server and port come from the stored source directory settings; only the
                    ' account is the one just entered.
                    Dim settingsHandler As New Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings(credsSourceAD.Server, credsSourceAD.Port, username, domain, c.Password)
                    Try
                        Using container = settingsHandler.EllerixContainer
                            Dim accessLevel As String = container.Settings.Value("SAL")

                            If String.IsNullOrEmpty(accessLevel) Then
                                accessLevel = "Low"
                            End If

                            ' Writing the value straight back makes an account that cannot modify
                            ' the container fail here, before the editor is shown, and it also
                            ' stores "Low" when the setting was empty.
                            container.Settings.Value("SAL") = accessLevel
                            lblScriptingAccessLevelSource.Text = "Access: " & accessLevel
                            ' The combo must contain the exact strings "Low", "Medium" and "High"
                            ' for this selection to take effect.
                            cboScriptingSourceLevel.SelectedItem = accessLevel
                            ' Hides this side's level button and shows only this side's level
                            ' group, keeping the other side's controls disabled until Save or
                            ' Cancel.
                            LockPageForScriptAccessChange({btnScriptingSourceAccessLevel}, {grpScriptingSourceLevel})

                        End Using
                        ' On success the handler is kept in the button's Tag for the Save handler;
                        ' on any failure it is disposed and the exception is rethrown to the outer
                        ' handlers.
                        btnScriptingSourceAccessLevel.Tag = settingsHandler
                    Catch
                        settingsHandler.Dispose()
                        Throw
                    End Try
                End If

            Catch ex As DirectoryServices.DirectoryServicesCOMException
                ' &H80005009 is a negative Integer literal, so it compares directly with the
                ' Integer ErrorCode; this one code is reported as an access problem, any other as
                ' a general error.
                If ex.ErrorCode = &H80005009 Then
                    KryptonMessageBox.Show(Me, "Unable to access the Ellerix container in the directory.  This is most likely a permission and access issue.  Try a different account.", "Access check failed", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    KryptonMessageBox.Show(Me, "Error when querying/setting Script Access Level: " & vbCrLf & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            Catch ex As Runtime.InteropServices.COMException
                If ex.ErrorCode = &H80005009 Then
                    KryptonMessageBox.Show(Me, "Unable to access the Ellerix container in the directory.  This is most likely a permission and access issue.  Try a different account.", "Access check failed", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    KryptonMessageBox.Show(Me, "Error when querying/setting Script Access Level: " & vbCrLf & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            Catch ex As UnauthorizedAccessException
                KryptonMessageBox.Show(Me, "The account provided does not have sufficient access to modify the script access level.  Please use a different account with sufficient permission.", "Access check failed", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
                KryptonMessageBox.Show(Me, "Error when querying/setting Script Access Level: " & vbCrLf & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Else
            KryptonMessageBox.Show(Me, "This feature is not yet implemented", "Not Implemented", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' Reads the target side's level: on-premises targets follow the same steps as the source
    ''' button, while an Office 365 target first checks the entered credential and its directory
    ''' role, then reads the level through the proxy.
    ''' </summary>
    Private Sub btnScriptingTargetAccessLevel_Click(sender As Object, e As System.EventArgs) Handles btnScriptingTargetAccessLevel.Click
        If migrationPack.MigrationType.TargetExchangeVersion <> MigrationType.ExchangeVersion.ExchangeO365 Then
            Try
                Dim c = frmCreds.GetCredential(Me.FindForm(), "")

                If c IsNot Nothing Then
                    Dim username As String = ""
                    Dim domain As String = ""

                    If c.UserName.Contains("\") Then
                        username = c.UserName.Split("\")(1)
                        domain = c.UserName.Split("\")(0)
                    ElseIf c.UserName.Contains("@") Then
                        username = c.UserName.Split("@")(0)
                        domain = c.UserName.Split("@")(1)
                    Else
                        username = c.UserName
                        ' A bare user name takes its domain from the stored target directory
                        ' settings, not the source ones.
                        domain = credsTargetAD.Domain
                    End If

                    Dim settingsHandler As New Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings(credsTargetAD.Server, credsTargetAD.Port, username, domain, c.Password)
                    Try
                        Using container = settingsHandler.EllerixContainer
                            Dim accessLevel As String = container.Settings.Value("SAL")

                            If String.IsNullOrEmpty(accessLevel) Then
                                accessLevel = "Low"
                            End If

                            container.Settings.Value("SAL") = accessLevel
                            lblScriptingAccessLevelTarget.Text = "Access: " & accessLevel
                            cboScriptingTargetLevel.SelectedItem = accessLevel
                            LockPageForScriptAccessChange({btnScriptingTargetAccessLevel}, {grpScriptingTargetLevel})

                        End Using
                        btnScriptingTargetAccessLevel.Tag = settingsHandler
                    Catch
                        settingsHandler.Dispose()
                        Throw
                    End Try
                End If

            Catch ex As DirectoryServices.DirectoryServicesCOMException
                If ex.ErrorCode = &H80005009 Then
                    KryptonMessageBox.Show(Me, "Unable to access the Ellerix container in the directory.  This is most likely a permission and access issue.  Try a different account.", "Access check failed", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    KryptonMessageBox.Show(Me, "Error when querying/setting Script Access Level: " & vbCrLf & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            Catch ex As System.Runtime.InteropServices.COMException
                If ex.ErrorCode = &H80005009 Then
                    KryptonMessageBox.Show(Me, "Unable to access the Ellerix container in the directory.  This is most likely a permission and access issue.  Try a different account.", "Access check failed", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    KryptonMessageBox.Show(Me, "Error when querying/setting Script Access Level: " & vbCrLf & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            Catch ex As UnauthorizedAccessException
                KryptonMessageBox.Show(Me, "The account provided does not have sufficient access to modify the script access level.  Please use a different account with sufficient permission.", "Access check failed", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
                KryptonMessageBox.Show(Me, "Error when querying/setting Script Access Level: " & vbCrLf & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Else
            ' Office 365 target path, where all failures fall through to one general error
            ' message.
            Try
                Dim c = frmCreds.GetCredential(Me.FindForm(), "")

                If c IsNot Nothing Then
                    Try
                        ' Any exception from the autodiscover lookup for the jump mailbox with the
                        ' entered credential counts as failed authentication and ends the handler
                        ' before any proxy script runs.
                        Mapi.NET.AutoDiscoverUtils.GetO365AutodiscoverXML(migrationPack.TargetOffice365Info.JumpMailbox.JumpMailbox.UserPrincipalName, New NetworkCredential(c.UserName, c.Password), False)
                    Catch ex As Exception
                        KryptonMessageBox.Show(Me, "Failed to authenticate to Office 365 with the provided credential.", "Authentication Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return
                    End Try

                    ' The name is escaped because it sits inside a single-quoted PowerShell
                    ' string; the script returns only the user's ID.
                    Dim chk = Ellerix365Proxy.ProxyClient.CallMSOLPowershellScript(Ellerix365Proxy.MsolSessionID, $"get-MgUser -UserID '{MiscExtensions.EscapePSSingleQuotes(c.UserName)}'|select -ExpandProperty ID", True)
                    Dim scriptUser As String

                    If chk.Code = HttpStatusCode.OK AndAlso chk.Value.IsCoreType Then
                        scriptUser = chk.Value.ToCoreType.Value.ToString
                        ' Keeps the first 36-character run of hex digits and hyphens from the
                        ' returned text, dropping anything around it; with no match the whole text
                        ' is used.
                        Dim RE = System.Text.RegularExpressions.Regex.Match(scriptUser, "[0-9a-f-]{36}", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                        If RE.Success Then scriptUser = RE.Value
                    End If

                    ' Doubled braces in the interpolated string produce literal PowerShell
                    ' script-block braces; the script lists the members of the role chosen by the
                    ' fixed template ID and keeps only this user's entry.
                    chk = Ellerix365Proxy.ProxyClient.CallMSOLPowershellScript(Ellerix365Proxy.MsolSessionID, $"$user = get-mguser -UserId {scriptUser}; $gaRole=Get-MgDirectoryRole|?{{$_.RoleTemplateId -eq '62e90394-69f5-4237-9190-012177145e10'}}; get-MgDirectoryRoleMember -DirectoryRoleId $gaRole.id | where-object {{$_.id -eq '{scriptUser}'}} ", True)

                    ' Membership counts as proven only when the result's text, or its enum name,
                    ' starts with "User"; any other OK result, and any non-OK code, stops with the
                    ' privilege message.
                    If chk.Code = HttpStatusCode.OK AndAlso (Not chk.Value.ToString.StartsWith("User", StringComparison.OrdinalIgnoreCase)) AndAlso (Not (TypeOf chk.Value Is Ellerix.Proxies.EnumType AndAlso chk.Value.ToEnumType.EnumName.StartsWith("User", StringComparison.OrdinalIgnoreCase))) Then
                        KryptonMessageBox.Show(Me, "Only Global Administrators can modify the Scripting Access Level.", "Insufficient Privilege", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return
                    ElseIf chk.Code <> HttpStatusCode.OK Then
                        KryptonMessageBox.Show(Me, "Only Global Administrators can modify the Scripting Access Level.", "Insufficient Privilege", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return
                    End If

                    ' The handler is built from the stored source directory settings and kept in
                    ' the target button's Tag, as on the on-premises path, even though here the
                    ' level is read through the proxy.
                    Dim settingsHandler As New Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings(credsSourceAD.Server, credsSourceAD.Port, credsSourceAD.Username, credsSourceAD.Domain, credsSourceAD.Password)
                    Try
                        Using container = settingsHandler.EllerixContainer
                            Dim accessLevel As String = ""

                            ' The switch maps the identifier URI written on Save to Low, Medium or High. With
                            ' no match nothing is output, so the level falls back to Low below.
                            chk = Ellerix365Proxy.ProxyClient.CallMSOLPowershellScript(Ellerix365Proxy.MsolSessionID, "$appLevel = Get-MgApplication -Search 'displayname:ellerix script access level' -ConsistencyLevel eventual|select -exp IdentifierUris; switch -Wildcard($appLevel){ '*/ScriptAccessLevel-Low' {'Low'} '*/ScriptAccessLevel-Medium'{'Medium'} '*/ScriptAccessLevel-High'{'High'} }", True)
                            If chk.Code = HttpStatusCode.OK Then

                                If chk.Value.IsCoreType Then
                                    accessLevel = CStr(chk.Value.ToCoreType.Value)
                                End If

                            End If

                            ' A failed call, a non-core result or an empty string all show as
                            ' "Low".
                            If (String.IsNullOrEmpty(accessLevel)) Then
                                accessLevel = "Low"
                            End If

                            lblScriptingAccessLevelTarget.Text = "Access: " & accessLevel
                            cboScriptingTargetLevel.SelectedItem = accessLevel
                            LockPageForScriptAccessChange({btnScriptingTargetAccessLevel}, {grpScriptingTargetLevel})

                        End Using

                        btnScriptingTargetAccessLevel.Tag = settingsHandler
                    Catch
                        settingsHandler.Dispose()
                        Throw
                    End Try


                End If
            Catch ex As Exception
                KryptonMessageBox.Show(Me, "Error when querying/setting Script Access Level: " & vbCrLf & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Cancel discards the edit by unlocking the page; nothing is written.
    ''' </summary>
    Private Sub btnScriptingSourceLevelCancel_Click(sender As Object, e As System.EventArgs) Handles btnScriptingSourceLevelCancel.Click
        UnlockPageForScriptAccessChange()
    End Sub

    Private Sub btnScriptingTargetLevelCancel_Click(sender As Object, e As System.EventArgs) Handles btnScriptingTargetLevelCancel.Click
        UnlockPageForScriptAccessChange()
    End Sub

    ''' <summary>
    ''' Disables the shared page controls and hides both level groups first, so only the group
    ''' passed in ctlsToShow ends up visible; a Nothing array is skipped.
    ''' </summary>
    Private Sub LockPageForScriptAccessChange(ctlsToHide As Control(), ctlsToShow As Control())

        UltraGroupBox11.Enabled = False
        btnScriptingSourceAccessLevel.Enabled = False
        btnScriptingTargetAccessLevel.Enabled = False
        grpScriptingSourceLevel.Visible = False
        grpScriptingTargetLevel.Visible = False
        btnSaveEventPackage.Enabled = False
        btnClearEventPackage.Enabled = False
        btnLoadEventPackage.Enabled = False
        ScriptPickerControl.LockControl()

        If ctlsToHide IsNot Nothing Then
            For Each _ctl As Control In ctlsToHide
                _ctl.Visible = False
            Next
        End If

        If ctlsToShow IsNot Nothing Then
            For Each _ctl As Control In ctlsToShow
                _ctl.Visible = True
            Next
        End If

    End Sub

    ''' <summary>
    ''' Restores both level buttons to visible and enabled and hides both level editors, whichever
    ''' side was open.
    ''' </summary>
    Private Sub UnlockPageForScriptAccessChange()

        UltraGroupBox11.Enabled = True
        btnScriptingSourceAccessLevel.Enabled = True
        btnScriptingTargetAccessLevel.Enabled = True
        btnScriptingSourceAccessLevel.Visible = True
        btnScriptingTargetAccessLevel.Visible = True
        grpScriptingSourceLevel.Visible = False
        grpScriptingTargetLevel.Visible = False

        btnSaveEventPackage.Enabled = True
        btnClearEventPackage.Enabled = True
        btnLoadEventPackage.Enabled = False
        ScriptPickerControl.LockControl()

    End Sub

    ''' <summary>
    ''' Writes the chosen source level to the "SAL" setting through the handler the level button
    ''' stored, then unlocks the page.
    ''' </summary>
    Private Sub btnScriptingSourceLevelSave_Click(sender As Object, e As System.EventArgs) Handles btnScriptingSourceLevelSave.Click
        If migrationPack.MigrationType.SourceExchangeVersion <> MigrationType.ExchangeVersion.ExchangeO365 Then
            Dim settingsHandler As Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings = CType(btnScriptingSourceAccessLevel.Tag, Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings)
            ' With no stored handler the Cancel click does the unlock, so the handler returns
            ' early rather than reaching the final unlock.
            If settingsHandler Is Nothing Then
                btnScriptingSourceLevelCancel.PerformClick()
                Return
            End If

            Using _o = settingsHandler.EllerixContainer()
                ' SelectedItem is read without a Nothing check, so the editor relies on the level
                ' button having selected a value.
                _o.Settings.Value("SAL") = cboScriptingSourceLevel.SelectedItem.ToString
            End Using

            lblScriptingAccessLevelSource.Text = "Access: " & cboScriptingSourceLevel.SelectedItem.ToString
        Else
            KryptonMessageBox.Show(Me, "This feature is not yet implemented.", "Not Implemented", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If


        UnlockPageForScriptAccessChange()

    End Sub

    ''' <summary>
    ''' Saves the target level, either to the "SAL" setting through the stored handler or, for
    ''' Office 365, as the identifier URI of the access-level application.
    ''' </summary>
    Private Sub btnScriptingTargetLevelSave_Click(sender As Object, e As System.EventArgs) Handles btnScriptingTargetLevelSave.Click
        If migrationPack.MigrationType.TargetExchangeVersion <> MigrationType.ExchangeVersion.ExchangeO365 Then
            Dim settingsHandler As Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings = CType(btnScriptingTargetAccessLevel.Tag, Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings)
            If settingsHandler Is Nothing Then
                btnScriptingTargetLevelCancel.PerformClick()
                Return
            End If

            Using _o = settingsHandler.EllerixContainer()
                _o.Settings.Value("SAL") = cboScriptingTargetLevel.SelectedItem.ToString
            End Using

            lblScriptingAccessLevelTarget.Text = "Access: " & cboScriptingTargetLevel.SelectedItem.ToString
        Else

            Dim result As Ellerix.Proxies.Powershell.Return

            ' The initial domain becomes the host part of the identifier URI.
            result = Ellerix365Proxy.ProxyClient.CallMSOLPowershellScript(Ellerix365Proxy.MsolSessionID, "get-MgDomain|?{$_.isInitial -eq $true}|select -exp id", True)
            Dim rootDomain = result.Value.ToCoreType.Value

            ' The script prints True or False according to whether an application with that
            ' display name already exists.
            result = Ellerix365Proxy.ProxyClient.CallMSOLPowershellScript(Ellerix365Proxy.MsolSessionID, "if(!(get-MgApplication -SearchString 'DisplayName:Ellerix Script Access Level')){$false}else{$true}", True)
            If result.Code = HttpStatusCode.OK Then
                If result.Value.IsCoreType AndAlso result.Value.ToCoreType.Value = True Then
                    result = Ellerix365Proxy.ProxyClient.CallMSOLPowershellScript(Ellerix365Proxy.MsolSessionID, $"$app = Get-MgApplication -SearchString 'DisplayName:Ellerix Script Access Level'; update-MgApplication -ApplicationId $app.id -IdentifierUris @('https://{rootDomain}/ScriptAccessLevel-{cboScriptingTargetLevel.SelectedItem}')", True)
                    If result.Code = HttpStatusCode.OK Then
                        lblScriptingAccessLevelTarget.Text = "Access: " & cboScriptingTargetLevel.SelectedItem.ToString
                    End If
                Else
                    ' With no application found, a new one is created under the same display name
                    ' and URI pattern, so later reads and updates can find it.
                    result = Ellerix365Proxy.ProxyClient.CallMSOLPowershellScript(Ellerix365Proxy.MsolSessionID, $"New-MgApplication -DisplayName 'Ellerix Script Access Level' -IdentifierUris @('https://{rootDomain}/ScriptAccessLevel-" & cboScriptingTargetLevel.SelectedItem.ToString & "')", False)
                    If result.Code = HttpStatusCode.OK Then
                        lblScriptingAccessLevelTarget.Text = "Access: " & cboScriptingTargetLevel.SelectedItem.ToString
                    End If
                End If

            End If
        End If

        ' The page is unlocked whether or not the write succeeded; only the label depends on an OK
        ' result.
        UnlockPageForScriptAccessChange()

    End Sub

    Private Sub UltraFormattedLinkLabel2_Click(sender As Object, e As EventArgs) Handles UltraFormattedLinkLabel2.Click
        ' Opens the dialog modally, owned by this form.
        frmNewMigBehaviorAADC.ShowDialog(Me)
    End Sub

    Private Sub KryptonLinkLabel1_LinkClicked(sender As Object, e As EventArgs) Handles KryptonLinkLabel1.LinkClicked
        ' Opens the scripting description dialog modally, owned by this form.
        frmScriptingDescription.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Drag-enter on the form takes no action here.
    ''' </summary>
    Private Sub FormMigration_DragEnter(sender As Object, e As DragEventArgs) Handles Me.DragEnter

    End Sub

#End Region

End Class
