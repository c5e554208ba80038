' Reads and writes the scripting access level for a migration's source and target. For any
' Exchange version other than Online, the level is kept as the "SAL" setting of a directory
' settings container. For Office 365, it is kept as the identifier URI of an app registration
' named for the access level. The read handler asks for a credential, shows the current level and
' locks the page; for directory sources it also leaves the opened SolutionSettings in the button's
' Tag. The save handlers take that object back, write the combo box choice and unlock the page, as
' the cancel handlers do. Nested helpers carry connection-test results, an error type and
' disposable wrappers for a MAPI session and a mutex.
Imports ProfConfig
Imports Ellerix.Components
Imports System.Security.Cryptography.X509Certificates
Imports Resources
Imports System.Runtime.CompilerServices
Imports ComponentFactory.Krypton.Toolkit


Partial Public Class FormMigrationLight
    Inherits System.Windows.Forms.Form

#Region "Controls"

#End Region

#Region "Control Events"


    ''' <summary>
    ''' Used to report incorrect connection types per CAS in TESTING pane
    ''' </summary>
    Private Class MapiConnectionResults
        ''' <summary>
        ''' One result row: the object's type, name and site, whether the check passed, and error
        ''' text that defaults to an empty string when the caller gives none.
        ''' </summary>
        Public Class Info
            Public [Type] As String
            Public Name As String
            Public Site As String
            Public Success As Boolean
            Public ErrorText As String

            Public Sub New([type] As String, name As String, site As String, success As Boolean, Optional ByVal errorText As String = "")
                Me.Type = [type]
                Me.Name = name
                Me.Site = site
                Me.Success = success
                Me.ErrorText = errorText
            End Sub
        End Class

        ''' <summary>
        ''' ReadOnly fixes only the list references; rows can still be added or removed.
        ''' </summary>
        Public ReadOnly ServerList As New List(Of Info)
        Public ReadOnly DBList As New List(Of Info)
    End Class

    ''' <summary>
    ''' Exception type with only a parameterless constructor, so it carries the default message and
    ''' no inner exception.
    ''' </summary>
    Public Class CloudError
        Inherits Exception

        Public Sub New()
        End Sub
    End Class

    ''' <summary>
    ''' Reads the current source scripting access level, shows it and locks the page for editing.
    ''' Directory sources read it from the Ellerix container; Office 365 sources read it from an app
    ''' registration, and only after a global administrator check.
    ''' </summary>
    Private Sub btnScriptingSourceAccessLevel_Click(sender As Object, e As EventArgs) Handles btnScriptingSourceAccessLevel.Click
        'set source script access level

        If migrationPack.MigrationType.SourceExchangeVersion <> Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.VersionOnline Then


            Try
                ' A Nothing result means the dialog gave no credential, and the handler then does
                ' nothing.
                Dim creds = UI.frmCreds.GetCredential(Me.FindForm, "")
                If creds IsNot Nothing Then

                    Dim domain = ""
                    Dim uid = ""

                    ' The user name is split into user and domain: "CORP\jdoe" gives domain "CORP"
                    ' and uid "jdoe", while "jdoe@corp" gives uid "jdoe" and domain "corp". A
                    ' backslash wins over "@", and for "A\B\C" only "B" is kept as uid. A bare
                    ' name takes its domain from credsSourceAD.
                    If creds.UserName.Contains("\") Then
                        uid = creds.UserName.Split("\")(1)
                        domain = creds.UserName.Split("\")(0)
                    ElseIf creds.UserName.Contains("@") Then
                        uid = creds.UserName.Split("@")(0)
                        domain = creds.UserName.Split("@")(1)
                    Else
                        uid = creds.UserName
                        domain = credsSourceAD.Domain
                    End If

                    ' Server and port come from the source directory connection; only the account
                    ' is taken from the dialog.
                    Dim s As New Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings(credsSourceAD.Server, credsSourceAD.Port, uid, domain, creds.Password)
                    Try
                        Using c = s.EllerixContainer
                            With c
                                ' An empty or missing setting is read as "Low".
                                Dim currLevel = .Settings.Value("SAL")
                                If String.IsNullOrEmpty(currLevel) Then
                                    currLevel = "Low"
                                End If
                                ' Writing the value back stores "Low" when nothing was set. It
                                ' also makes this read touch the container for writing, so a
                                ' refused write with UnauthorizedAccessException goes to the
                                ' insufficient-access message below.
                                .Settings.Value("SAL") = currLevel

                                lblScriptingAccessLevelSource.Text = "Access: " & currLevel
                                cboScriptingSourceLevel.SelectedItem = currLevel

                                ' The page is locked only after the level has been read and shown,
                                ' so any failure above leaves the page unlocked.
                                Me.LockPageForScriptAccessChange(New Control() {btnScriptingSourceAccessLevel}, New Control() {grpScriptingSourceLevel})
                                ' The SolutionSettings is kept undisposed for the Save handler,
                                ' which reads it back from this Tag; only the container opened
                                ' here is disposed.
                                btnScriptingSourceAccessLevel.Tag = s

                            End With
                        End Using
                    Catch
                        ' On failure the settings object is released before rethrowing, so no
                        ' stale object reaches the Tag, and the outer handlers report the error.
                        s.Dispose()
                        Throw
                    End Try

                End If

            Catch ex As DirectoryServices.DirectoryServicesCOMException
                ' DirectoryServicesCOMException derives from COMException, so it must be caught
                ' first. For both types, this one error code is shown as an access problem
                ' suggesting another account, and any other code shows the raw message.
                If ex.ErrorCode = -2147463159 Then
                    KryptonMessageBox.Show(Me, "Unable to access the Ellerix container in the directory.  This is most likely a permission and access issue.  Try a different account.", "Access check failed", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    KryptonMessageBox.Show(Me, "Error when querying/setting Script Access Level: " & vbCrLf & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            Catch w32 As System.Runtime.InteropServices.COMException
                If w32.ErrorCode = -2147463159 Then
                    KryptonMessageBox.Show(Me, "Unable to access the Ellerix container in the directory.  This is most likely a permission and access issue.  Try a different account.", "Access check failed", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    KryptonMessageBox.Show(Me, "Error when querying/setting Script Access Level: " & vbCrLf & vbCrLf & w32.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If


            Catch ex As UnauthorizedAccessException
                KryptonMessageBox.Show(Me, "The account provided does not have sufficient access to modify the script access level.  Please use a different account with sufficient permission.", "Access check failed", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
                KryptonMessageBox.Show(Me, "Error when querying/setting Script Access Level: " & vbCrLf & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Else
            Try
                Dim creds = UI.frmCreds.GetCredential(Me.FindForm, "")
                If creds IsNot Nothing Then

                    Try
                        ' This call serves only as a credential check against the jump mailbox's
                        ' autodiscover. Its result is ignored, and any exception ends the handler.
                        Mapi.NET.AutoDiscoverUtils.GetO365AutodiscoverXML(migrationPack.SourceOffice365Info.JumpMailbox.JumpMailbox.UserPrincipalName, New System.Net.NetworkCredential(creds.UserName, creds.Password), False)
                    Catch ex As Exception
                        KryptonMessageBox.Show(Me, "Failed to authenticate to Office 365 with the provided credential.", "Authentication Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return
                    End Try

                    ' Single quotes in the user name are escaped because the name is placed inside
                    ' a single-quoted PowerShell string.
                    Dim ret = _Office365Helper_Source.MSOLProxy.CallMSOLPowershellScript(_Office365Helper_Source.MSOLSessionGuid, String.Format("get-MgUser -UserID '{0}'|select -ExpandProperty Id", MiscExtensions.EscapePSSingleQuotes(creds.UserName)), True)
                    Dim userguid As String
                    ' On a non-OK or non-scalar reply, userguid stays Nothing.
                    If ret.Code = Net.HttpStatusCode.OK AndAlso ret.Value.IsCoreType Then
                        userguid = ret.Value.ToCoreType.Value.ToString
                    End If

                    'ensure global admin
                    ret = _Office365Helper_Source.MSOLProxy.CallMSOLPowershellScript(_Office365Helper_Source.MSOLSessionGuid, String.Format("$user = get-mguser -UserId {0}; $gaRole=Get-MgDirectoryRole|?{{$_.RoleTemplateId -eq '62e90394-69f5-4237-9190-012177145e10'}}; get-MgDirectoryRoleMember -DirectoryRoleId $gaRole.id | where-object {{$_.id -eq '{1}'}} ", userguid, userguid), True)
                    ' The role-member query returns output only when the user is a member of the
                    ' role with the fixed template id. Output that does not start with "User"
                    ' (case-insensitive), or a non-OK reply, stops the change.
                    If ret.Code <> Net.HttpStatusCode.OK OrElse Not ret.Value.ToString.StartsWith("User", StringComparison.OrdinalIgnoreCase) Then
                        KryptonMessageBox.Show(Me, "Only Global Administrators can modify the Scripting Access Level.", "Insufficient Privilege", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return
                    End If


                    Dim currLevel = ""
                    ' The switch turns the app's identifier URI into Low, Medium or High.
                    ' No app or an unmatched name gives empty output, which falls back to Low
                    ' below.
                    ret = _Office365Helper_Source.MSOLProxy.CallMSOLPowershellScript(_Office365Helper_Source.MSOLSessionGuid, "$appLevel = Get-MgApplication -Search 'displayname:ellerix script access level' -ConsistencyLevel eventual|select -exp IdentifierUris; switch -Wildcard($appLevel){ '*/ScriptAccessLevel-Low' {'Low'} '*/ScriptAccessLevel-Medium'{'Medium'} '*/ScriptAccessLevel-High'{'High'} }", True)
                    If ret.Code = Net.HttpStatusCode.OK AndAlso ret.Value.IsCoreType Then
                        currLevel = CStr(ret.Value.ToCoreType.Value)
                    End If
                    If String.IsNullOrEmpty(currLevel) Then
                        currLevel = "Low"
                    End If


                    lblScriptingAccessLevelSource.Text = "Access: " & currLevel
                    cboScriptingSourceLevel.SelectedItem = currLevel

                    Me.LockPageForScriptAccessChange(New Control() {btnScriptingSourceAccessLevel}, New Control() {grpScriptingSourceLevel})

                End If

            Catch ex As Exception
                KryptonMessageBox.Show(Me, "Error when querying/setting Script Access Level: " & vbCrLf & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If

    End Sub

    Private Sub btnScriptingSourceLevelSave_Click(sender As Object, e As EventArgs) Handles btnScriptingSourceLevelSave.Click
        'save source script access level

        If migrationPack.MigrationType.SourceExchangeVersion <> Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.VersionOnline Then

            ' This is the object the read handler stored. Without it, the click behaves like
            ' Cancel and just unlocks the page.
            Dim s As Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings = btnScriptingSourceAccessLevel.Tag
            If s Is Nothing Then
                btnScriptingSourceLevelCancel.PerformClick()
                Exit Sub
            End If

            ' A fresh container is opened from the stored settings for each save and disposed
            ' right after the write.
            Using sp = s.EllerixContainer
                sp.Settings.Value("SAL") = cboScriptingSourceLevel.SelectedItem.ToString
            End Using

            lblScriptingAccessLevelSource.Text = "Access: " & cboScriptingSourceLevel.SelectedItem.ToString

        Else

            Dim ret = _Office365Helper_Source.MSOLProxy.CallMSOLPowershellScript(_Office365Helper_Source.MSOLSessionGuid, "get-MgDomain|?{$_.isInitial -eq $true}|select -exp id", True)
            Dim d = ret.Value.ToCoreType.Value

            ' The script prints $true or $false depending on whether an app with that display name
            ' exists. This chooses between updating and creating.
            ret = _Office365Helper_Source.MSOLProxy.CallMSOLPowershellScript(_Office365Helper_Source.MSOLSessionGuid, "if(!(get-MgApplication -SearchString 'DisplayName:Ellerix Script Access Level')){$false}else{$true}", True)
            ' If this check fails, nothing is written and the label keeps its old value, but the
            ' page is still unlocked below.
            If ret.Code = Net.HttpStatusCode.OK Then
                If ret.Value.IsCoreType AndAlso ret.Value.ToCoreType.Value = True Then
                    ' The existing app's identifier URIs are replaced with a single URI carrying
                    ' the chosen level.
                    ret = _Office365Helper_Source.MSOLProxy.CallMSOLPowershellScript(_Office365Helper_Source.MSOLSessionGuid, String.Format("$app = Get-MgApplication -SearchString 'DisplayName:Ellerix Script Access Level'; update-MgApplication -ApplicationId $app.id -IdentifierUris @('https://{0}/ScriptAccessLevel-{1}')", d, cboScriptingSourceLevel.SelectedItem), True)
                    If ret.Code = Net.HttpStatusCode.OK Then
                        lblScriptingAccessLevelSource.Text = "Access: " & cboScriptingSourceLevel.SelectedItem.ToString
                    End If
                Else
                    ' The app is created with the same URI layout that the update branch writes.
                    ' The label changes only when the call reports OK.
                    ret = _Office365Helper_Source.MSOLProxy.CallMSOLPowershellScript(_Office365Helper_Source.MSOLSessionGuid, String.Format("New-MgApplication -DisplayName 'Ellerix Script Access Level' -IdentifierUris @('https://{0}/ScriptAccessLevel-", d) & cboScriptingSourceLevel.SelectedItem.ToString & "')", False)
                    If ret.Code = Net.HttpStatusCode.OK Then
                        lblScriptingAccessLevelSource.Text = "Access: " & cboScriptingSourceLevel.SelectedItem.ToString
                    End If
                End If
            End If

        End If

        ' Reached on every path through the handler without an exception, including the Online
        ' branches whose calls did not report OK.
        Me.UnlockPageForScriptAccessChange()
    End Sub

    Private Sub btnScriptingSourceLevelCancel_Click(sender As Object, e As EventArgs) Handles btnScriptingSourceLevelCancel.Click
        Me.UnlockPageForScriptAccessChange()
    End Sub


    ''' <summary>
    ''' Same flow as the source save, using the target button's Tag, the target combo box and label,
    ''' and the target Office 365 helper.
    ''' </summary>
    Private Sub btnScriptingTargetLevelSave_Click(sender As Object, e As EventArgs) Handles btnScriptingTargetLevelSave.Click
        'save target script access level

        If migrationPack.MigrationType.TargetExchangeVersion <> Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.VersionOnline Then

            ' The stored settings object must come from the target access-level button's Tag. When
            ' it is absent, the click acts as Cancel.
            Dim s As Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings = btnScriptingTargetAccessLevel.Tag
            If s Is Nothing Then
                btnScriptingTargetLevelCancel.PerformClick()
                Exit Sub
            End If

            Using sp = s.EllerixContainer
                sp.Settings.Value("SAL") = cboScriptingTargetLevel.SelectedItem.ToString
            End Using

            lblScriptingAccessLevelTarget.Text = "Access: " & cboScriptingTargetLevel.SelectedItem.ToString

        Else

            ' The target tenant's initial domain supplies the host part of the identifier URI, as
            ' on the source side.
            Dim ret = _Office365Helper_Target.MSOLProxy.CallMSOLPowershellScript(_Office365Helper_Target.MSOLSessionGuid, "get-MgDomain|?{$_.isInitial -eq $true}|select -exp id", True)
            Dim d = ret.Value.ToCoreType.Value

            ret = _Office365Helper_Target.MSOLProxy.CallMSOLPowershellScript(_Office365Helper_Target.MSOLSessionGuid, "if(!(get-MgApplication -SearchString 'DisplayName:Ellerix Script Access Level')){$false}else{$true}", True)
            If ret.Code = Net.HttpStatusCode.OK Then
                If ret.Value.IsCoreType AndAlso ret.Value.ToCoreType.Value = True Then
                    ret = _Office365Helper_Target.MSOLProxy.CallMSOLPowershellScript(_Office365Helper_Target.MSOLSessionGuid, String.Format("$app = Get-MgApplication -SearchString 'DisplayName:Ellerix Script Access Level'; update-MgApplication -ApplicationId $app.id -IdentifierUris @('https://{0}/ScriptAccessLevel-{1}')", d, cboScriptingTargetLevel.SelectedItem), True)
                    If ret.Code = Net.HttpStatusCode.OK Then
                        lblScriptingAccessLevelTarget.Text = "Access: " & cboScriptingTargetLevel.SelectedItem.ToString
                    End If
                Else
                    ret = _Office365Helper_Target.MSOLProxy.CallMSOLPowershellScript(_Office365Helper_Target.MSOLSessionGuid, String.Format("New-MgApplication -DisplayName 'Ellerix Script Access Level' -IdentifierUris @('https://{0}/ScriptAccessLevel-", d) & cboScriptingTargetLevel.SelectedItem.ToString & "')", False)
                    If ret.Code = Net.HttpStatusCode.OK Then
                        lblScriptingAccessLevelTarget.Text = "Access: " & cboScriptingTargetLevel.SelectedItem.ToString
                    End If
                End If
            End If

        End If

        Me.UnlockPageForScriptAccessChange()
    End Sub

    ''' <summary>
    ''' Cancel only unlocks the page; nothing is written and the stored Tag is left as it is.
    ''' </summary>
    Private Sub btnScriptingTargetLevelCancel_Click(sender As Object, e As EventArgs) Handles btnScriptingTargetLevelCancel.Click
        Me.UnlockPageForScriptAccessChange()
    End Sub

    Private Sub KryptonLinkLabel1_LinkClicked(sender As Object, e As EventArgs) Handles KryptonLinkLabel1.LinkClicked
        ' Shown modally with this form as owner, so the form waits until the description dialog
        ' closes.
        frmScriptingDescription.ShowDialog(Me)
    End Sub

#End Region

#Region "Property Executions"


    'page executions


#End Region

    ''' <summary>
    ''' Owns an optional MAPI session and releases it through the standard dispose pattern.
    ''' </summary>
    Private Class MapiObjects
        Implements IDisposable

        Dim disposedValue As Boolean = False

        ' Create your managed objects
        Public session As Mapi.NET.Session

        ''' <summary>
        ''' The session is disposed only on an explicit Dispose call (disposing True) and only once.
        ''' The flag is set on every path, so any later call does nothing.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    If session IsNot Nothing Then
                        session.Dispose()
                    End If
                End If
            End If
            Me.disposedValue = True
        End Sub

#Region "IDisposable Support"
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            ' Finalization is suppressed because the session has already been released.
            GC.SuppressFinalize(Me)
        End Sub
#End Region
    End Class

    Partial Private Class MutexThis
        Implements IDisposable

        ''' <summary>
        ''' The mutex this wrapper holds for its owner.
        ''' </summary>
        Private m As System.Threading.Mutex

        ''' <summary>
        ''' Forwards to the Boolean overload with True, then suppresses finalization.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            Me.Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
    End Class

End Class
