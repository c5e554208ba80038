' Handles the script-event part of the migration form: finding the scripting access level of both
' environments, moving event package files in and out of the script picker's persisted storage
' file, and starting a change of the target's access level. A source or target that is not Office
' 365 reads its level from the "SAL" directory setting; an Office 365 one gets it from a
' PowerShell query through the Office 365 helpers. The unlock handler hands the lower of the two
' levels back to the picker, and the Load button requires that level to be High. Save, Clear and
' Load all work on the one file at ScriptPickerControl.PersistedStorageFileLocation.
' LockPageForScriptAccessChange and UnlockPageForScriptAccessChange switch the page between normal
' use and an access-level change.
Imports Ellerix.CommonClasses.Wrappers
Imports Ellerix.TORRADORCommon.Consts
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon.Exceptions
Imports Ellerix.TORRADORCommon.Schedule
Imports System.Net
Imports System.Runtime.InteropServices
Imports Ellerix.Components
Imports System.Text.RegularExpressions
Imports System.Security.Cryptography
Imports System.IO
Imports ExchangeDelegatesProcessor

Imports Infragistics.Win.Misc
Imports Infragistics.Win.UltraWinExplorerBar
Imports Infragistics.Win.UltraWinDock
Imports Infragistics.Win.UltraWinTabControl
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Shared
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinListView
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win.UltraWinStatusBar
Imports System.ServiceProcess
Imports Migration.Common.ConfigurationSettingsFolder
Imports System.Configuration
Imports PowershellScriptingConfigurator
Imports DevExpress.XtraReports.UI
Imports ComponentFactory.Krypton.Toolkit
Imports Ellerix.Proxies.Powershell
Imports System.ComponentModel

Partial Public Class FormMigrationLight
    Inherits System.Windows.Forms.Form

#Region "Event Handlers"
    ''' <summary>
    ''' Answers the picker's unlock request through its two ByRef arguments: the level granted is
    ''' the lower of the source and target levels. If either query throws, the handler exits early,
    ''' so Success and ScriptingLevel keep whatever values the caller passed in.
    ''' </summary>
    Private Sub ScriptPickerControl_UnlockRequested(ByRef Success As Boolean, ByRef ScriptingLevel As PowershellScriptExcecutor.ScriptingLevels) Handles ScriptPickerControl.UnlockRequested
        Dim lsourceScriptAccessLevel As String = ""
        Dim ltargetScriptAccessLevel As String = ""

        ' The Save and Clear buttons only make sense when the persisted file exists. Their state
        ' is set here before any query runs, so it is updated even when a query fails below.
        If System.IO.File.Exists(ScriptPickerControl.PersistedStorageFileLocation) Then
            btnSaveEventPackage.Enabled = True
            btnClearEventPackage.Enabled = True
        Else
            btnSaveEventPackage.Enabled = False
            btnClearEventPackage.Enabled = False
        End If

        ' Directory environments keep the level as the "SAL" value in the settings container, read
        ' with the source credentials. Office 365 tenants hold it in the identifier URIs
        ' of an application.
        If migrationPack.MigrationType.SourceExchangeVersion <> MigrationType.ExchangeVersion.Office365 Then
            Try
                ' Both Using blocks dispose the settings container and the settings object as soon
                ' as the one value has been read.
                Using lSettings As New Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings(credsSourceAD.Server, credsSourceAD.Port,
                                                                                                           credsSourceAD.Username, credsSourceAD.Domain, credsSourceAD.Password)
                    Using lContainer = lSettings.EllerixContainer
                        lsourceScriptAccessLevel = lContainer.Settings.Value("SAL")
                    End Using
                End Using 'dispose the settings class

            Catch ex As Exception
                ' Exiting here skips the defaulting and comparison below, so a failed source
                ' lookup never grants any level.
                ComponentFactory.Krypton.Toolkit.KryptonMessageBox.Show(Me, "Error when querying for Source Environment's Script Access Level: " & vbCrLf & vbCrLf & ex.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try
        Else

            Try
                ' Only the three known identifier URI endings map to a level. Any other name, or
                ' no application, yields nothing, which later falls back to Low.
                Dim lCallResult = _Office365Helper_Source.MSOLProxy.CallMSOLPowershellScript(_Office365Helper_Source.MSOLSessionGuid, "$appLevel = Get-MgApplication -Search 'displayname:ellerix script access level' -ConsistencyLevel eventual|select -exp IdentifierUris; switch -Wildcard($appLevel){ '*/ScriptAccessLevel-Low' {'Low'} '*/ScriptAccessLevel-Medium'{'Medium'} '*/ScriptAccessLevel-High'{'High'} }", True)

                ' Only an OK result holding a core-type value is used. Anything else leaves the
                ' string empty, and it becomes "Low" further down.
                If lCallResult.Code = HttpStatusCode.OK AndAlso lCallResult.Value.IsCoreType Then
                    lsourceScriptAccessLevel = lCallResult.Value.ToCoreType.Value
                End If

            Catch ex As Exception
                ComponentFactory.Krypton.Toolkit.KryptonMessageBox.Show(Me, "Error when querying for Source Environment's Script Access Level: " & vbCrLf & vbCrLf & ex.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try
        End If

        ' Same lookup for the target side, choosing directory or Office 365 by the target Exchange
        ' version.
        If migrationPack.MigrationType.TargetExchangeVersion <> MigrationType.ExchangeVersion.Office365 Then
            Try
                Using lSettings As New Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings(credsTargetAD.Server, credsTargetAD.Port,
                                                                                                           credsTargetAD.Username, credsTargetAD.Domain, credsTargetAD.Password)
                    Using lContainer = lSettings.EllerixContainer
                        ltargetScriptAccessLevel = lContainer.Settings.Value("SAL")
                    End Using
                End Using 'dispose the settings class

            Catch ex As Exception
                ComponentFactory.Krypton.Toolkit.KryptonMessageBox.Show(Me, "Error when querying for Target Environment's Script Access Level: " & vbCrLf & vbCrLf & ex.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try
        Else
            Try
                Dim lCallResult = _Office365Helper_Source.MSOLProxy.CallMSOLPowershellScript(_Office365Helper_Target.MSOLSessionGuid, "$appLevel = Get-MgApplication -Search 'displayname:ellerix script access level' -ConsistencyLevel eventual|select -exp IdentifierUris; switch -Wildcard($appLevel){ '*/ScriptAccessLevel-Low' {'Low'} '*/ScriptAccessLevel-Medium'{'Medium'} '*/ScriptAccessLevel-High'{'High'} }", True)

                If lCallResult.Code = HttpStatusCode.OK AndAlso lCallResult.Value.IsCoreType Then
                    ltargetScriptAccessLevel = lCallResult.Value.ToCoreType.Value
                End If
            Catch ex As Exception
                ComponentFactory.Krypton.Toolkit.KryptonMessageBox.Show(Me, "Error when querying for the Target Environment's Script Access Level: " & vbCrLf & vbCrLf & ex.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try
        End If


        ' A null or empty level, including an Office 365 tenant with no matching application, is
        ' treated as "Low" before parsing.
        If String.IsNullOrEmpty(lsourceScriptAccessLevel) Then lsourceScriptAccessLevel = "Low"
        If String.IsNullOrEmpty(ltargetScriptAccessLevel) Then ltargetScriptAccessLevel = "Low"

        ' Starting both levels at the enum's zero value means a string that fails to parse below
        ' stays at zero instead of raising an error.
        Dim lScripting_Source As PowershellScriptExcecutor.ScriptingLevels = 0
        Dim lScripting_Target As PowershellScriptExcecutor.ScriptingLevels = 0

        Try
            ' Parsing ignores case, so "high" and "High" give the same member. Enum.Parse also
            ' accepts a numeric string, which maps straight to that underlying value.
            lScripting_Source = [Enum].Parse(GetType(PowershellScriptExcecutor.ScriptingLevels), lsourceScriptAccessLevel, True)
        Catch ex As Exception
            'do nothing    
        End Try

        Try
            lScripting_Target = [Enum].Parse(GetType(PowershellScriptExcecutor.ScriptingLevels), ltargetScriptAccessLevel, True)
        Catch ex As Exception
            'do nothing    
        End Try

        lblScriptingAccessLevelSource.Text = "Access: "
        lblScriptingAccessLevelTarget.Text = "Access: "
        ' The labels and the Load button are reset first. Both branches below then fill the labels
        ' and enable Load again.
        btnLoadEventPackage.Enabled = False

        ' The comparison uses the enums' numeric values, so the smaller one wins. For example,
        ' source 1 and target 2 give ScriptingLevel 1. On a tie the target's value is taken, which
        ' equals the source's.
        If lScripting_Source < lScripting_Target Then
            ScriptingLevel = lScripting_Source
            ' Once both queries have returned without throwing, Success is always True, even if a
            ' parse fell back to zero.
            Success = True
            lblScriptingAccessLevelSource.Text = "Access: " & lScripting_Source.ToString
            lblScriptingAccessLevelTarget.Text = "Access: " & lScripting_Target.ToString
            btnLoadEventPackage.Enabled = True
        Else
            ScriptingLevel = lScripting_Target
            Success = True
            btnLoadEventPackage.Enabled = True
            lblScriptingAccessLevelSource.Text = "Access: " & lScripting_Source.ToString
            lblScriptingAccessLevelTarget.Text = "Access: " & lScripting_Target.ToString
        End If

    End Sub

    ''' <summary>
    ''' Replaces the picker's scripts with an event package file the user picks, but only while the
    ''' picker is unlocked at High.
    ''' </summary>
    Private Sub btnLoadEventPackage_Click(sender As Object, e As EventArgs) Handles btnLoadEventPackage.Click
        If ScriptPickerControl.Unlocked = False Then
            ComponentFactory.Krypton.Toolkit.KryptonMessageBox.Show(Me, "The script events must be unlocked with 'HIGH' access to load events.", "Unlock required", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' Being unlocked is not enough: a lower unlocked level is refused and reported to the
        ' user.
        If ScriptPickerControl.Unlocked AndAlso ScriptPickerControl.UnlockedScriptLevel <> PowershellScriptExcecutor.ScriptingLevels.High Then
            ComponentFactory.Krypton.Toolkit.KryptonMessageBox.Show(Me, "The script events must be unlocked with 'HIGH' access to load events.  Current script access is: " & ScriptPickerControl.UnlockedScriptLevel.ToString, "High access required", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' The confirmation comes before the file dialog, so answering No leaves the current
        ' scripts untouched.
        If ComponentFactory.Krypton.Toolkit.KryptonMessageBox.Show(Me, "This action will replace the current set of script events. " & vbCrLf & "Continue?", "Confirm replace", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then Exit Sub

        Dim ofdBox As New OpenFileDialog
        ofdBox.Title = "Select a script event package file"
        ofdBox.AddExtension = True
        ofdBox.AutoUpgradeEnabled = True
        ofdBox.CheckFileExists = True
        ofdBox.CheckPathExists = True
        ofdBox.DefaultExt = ".evtscripts"
        ofdBox.DereferenceLinks = True
        ofdBox.Filter = "Ellerix Event Script Files (*.evtscripts)|*.evtscripts|All files (*.*)|*.*"
        ofdBox.FilterIndex = 0
        ofdBox.Multiselect = False

        If ofdBox.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Try
                ' The chosen file overwrites the persisted storage, and LoadScripts then reloads
                ' the picker from it. If the copy throws, LoadScripts is not reached.
                System.IO.File.Copy(ofdBox.FileName, ScriptPickerControl.PersistedStorageFileLocation, True)

                ScriptPickerControl.LoadScripts(Nothing)
            Catch ex As Exception
                KryptonMessageBox.Show(Me, ex.Message, "Failed to load the file.", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If

        ' The dialog is disposed on every path, whether the user picked a file or cancelled.
        ofdBox.Dispose()
        ofdBox = Nothing

    End Sub

    ''' <summary>
    ''' Exports the persisted storage file to a location the user chooses. If the file has gone
    ''' missing, the button is disabled instead.
    ''' </summary>
    Private Sub btnSaveEventPackage_Click(sender As Object, e As EventArgs) Handles btnSaveEventPackage.Click
        If File.Exists(ScriptPickerControl.PersistedStorageFileLocation) Then
            Dim lSaveDlg As New SaveFileDialog

            lSaveDlg.Title = "Select where to save the event scripts"
            lSaveDlg.AddExtension = True
            lSaveDlg.AutoUpgradeEnabled = True
            lSaveDlg.CheckFileExists = False
            lSaveDlg.CheckPathExists = True
            lSaveDlg.DefaultExt = ".evtscripts"
            lSaveDlg.DereferenceLinks = True
            lSaveDlg.Filter = "Ellerix Event Scripts Files (*.evtscripts)|*.evtscripts|All files (*.*)|*.*"
            lSaveDlg.FilterIndex = 0

            If lSaveDlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                ' File.Copy without the overwrite flag throws when the destination exists, so an
                ' existing file is deleted first.
                If System.IO.File.Exists(lSaveDlg.FileName) Then
                    Try
                        System.IO.File.Delete(lSaveDlg.FileName)
                    Catch ex As Exception
                        'ignore, the copy below reports any problem
                    End Try
                End If
                Try
                    ' If the earlier delete failed, this copy throws and the user sees that error.
                    System.IO.File.Copy(ScriptPickerControl.PersistedStorageFileLocation, lSaveDlg.FileName)
                Catch ex As Exception
                    ComponentFactory.Krypton.Toolkit.KryptonMessageBox.Show(Me, ex.Message, "Failed to save the file.", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try

            End If

            lSaveDlg.Dispose()
            lSaveDlg = Nothing
        Else
            ' The button was enabled while the file was absent, so its state is corrected here.
            btnSaveEventPackage.Enabled = False

        End If
    End Sub

    ''' <summary>
    ''' Deletes the persisted storage file and empties the picker after the user confirms. If there
    ''' is no file, the button is disabled instead.
    ''' </summary>
    Private Sub btnClearEventPackage_Click(sender As Object, e As EventArgs) Handles btnClearEventPackage.Click
        If System.IO.File.Exists(ScriptPickerControl.PersistedStorageFileLocation) Then
            If ComponentFactory.Krypton.Toolkit.KryptonMessageBox.Show(Me, "This action clear all configured events. " & vbCrLf & "Continue?", "Confirm clearing of events", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then Exit Sub
            Try
                ' The file is deleted before ClearScripts runs. If the delete throws, the picker
                ' keeps its scripts, still matching the file on disk.
                System.IO.File.Delete(ScriptPickerControl.PersistedStorageFileLocation)
                ScriptPickerControl.ClearScripts()
            Catch ex As Exception
                ComponentFactory.Krypton.Toolkit.KryptonMessageBox.Show(Me, ex.Message, "Failed to clear the events", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        Else
            btnClearEventPackage.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Prompts for a credential, reads the target's current level with it, and locks the page so
    ''' the change group can be used. The Office 365 path first checks the credential and requires
    ''' the account to show up in a directory role lookup.
    ''' </summary>
    Private Sub btnScriptingTargetAccessLevel_Click(sender As Object, e As EventArgs) Handles btnScriptingTargetAccessLevel.Click
        If migrationPack.MigrationType.TargetExchangeVersion <> MigrationType.ExchangeVersion.Office365 Then
            Try
                ' A Nothing credential skips all of the work, so nothing changes on the page.
                Dim lCredential = frmCreds.GetCredential(Me.FindForm, "")

                If lCredential IsNot Nothing Then
                    Dim lUsername As String = ""
                    Dim lDomainName As String = ""

                    If lCredential.UserName.Contains("\") Then
                        lUsername = lCredential.UserName.Split("\"c)(1)
                        lDomainName = lCredential.UserName.Split("\"c)(0)
                    ElseIf lCredential.UserName.Contains("@") Then
                        lUsername = lCredential.UserName.Split("@"c)(0)
                        lDomainName = lCredential.UserName.Split("@"c)(1)
                    Else
                        lUsername = lCredential.UserName
                        lDomainName = credsTargetAD.Domain
                    End If
                    ' This settings object is not in a Using block because it must outlive the
                    ' handler. It is kept on the button's Tag below for the later change.
                    Dim lSettings As New Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings(credsTargetAD.Server, credsTargetAD.Port, lUsername, lDomainName, lCredential.Password)
                    Try
                        Dim lScriptAccessLevel As String = ""
                        Using lContainer = lSettings.EllerixContainer
                            lScriptAccessLevel = lContainer.Settings.Value("SAL")
                            If String.IsNullOrEmpty(lScriptAccessLevel) Then lScriptAccessLevel = "Low"
                            ' Assigning the value back means an empty SAL entry is written as
                            ' "Low".
                            lContainer.Settings.Value("SAL") = lScriptAccessLevel
                        End Using
                        lblScriptingAccessLevelTarget.Text = "Access: " & lScriptAccessLevel
                        cboScriptingTargetLevel.SelectedItem = lScriptAccessLevel
                        'lock all the things
                        LockPageForScriptAccessChange({btnScriptingTargetAccessLevel}, {grpScriptingTargetLevel})
                        ' From here on, the open settings object is held only by the Tag. Nothing
                        ' in this file disposes it on the success path.
                        btnScriptingTargetAccessLevel.Tag = lSettings
                    Catch
                        ' If any step before the Tag assignment fails, the object is disposed and
                        ' the exception is rethrown to the typed handlers below.
                        lSettings.Dispose()
                        Throw
                    End Try
                End If
            Catch ex As System.DirectoryServices.DirectoryServicesCOMException
                ' This one directory error code gets the account and permission message. Any other
                ' code falls back to the generic error text.
                If ex.ErrorCode = -2147463159 Then
                    KryptonMessageBox.Show(Me, "Unable to access the Ellerix container in the directory.  This is most likely a permission and access issue.  Try a different account.", "Access check failed", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    KryptonMessageBox.Show(Me, "Error when querying/setting Script Access Level: " & vbCrLf & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            Catch ex As System.Runtime.InteropServices.COMException
                If ex.ErrorCode = -2147463159 Then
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
            Try
                Dim lCredential = frmCreds.GetCredential(Me.FindForm, "")
                Dim targetid As String = ""

                If lCredential IsNot Nothing Then
                    'test if it's a valid credential.
                    Try
                        ' The autodiscover lookup for the target jump mailbox serves only as a
                        ' check that the entered credential authenticates.
                        Mapi.NET.AutoDiscoverUtils.GetO365AutodiscoverXML(migrationPack.TargetOffice365Info.JumpMailbox.JumpMailbox.UserPrincipalName, New NetworkCredential(lCredential.UserName, lCredential.Password), False)
                    Catch ex As Exception
                        KryptonMessageBox.Show(Me, "Failed to authenticate to Office 365 with the provided credential.", "Authentication Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    End Try

                    'determine if person is a global admin.
                    Dim lCallResult = _Office365Helper_Target.MSOLProxy.CallMSOLPowershellScript(
                        _Office365Helper_Target.MSOLSessionGuid, $"get-MgUser -UserId '{lCredential.UserName.EscapePSSingleQuotes}'|select -ExpandProperty ID", True)
                    ' Looks up the entered account's ID through the already-open target session.
                    ' If that call fails, targetid stays empty.
                    If lCallResult.Code = HttpStatusCode.OK AndAlso lCallResult.Value.IsCoreType Then
                        targetid = lCallResult.Value.ToCoreType.Value.ToString

                        ' Keeps only the first GUID-shaped substring of the output. If nothing
                        ' matches, targetid keeps the whole output text.
                        Dim lMatch = Regex.Match(targetid, "[a-f0-9]{8}-[a-f0-9]{4}-[a-f0-9]{4}-[a-f0-9]{4}-[a-f0-9]{12}", RegexOptions.IgnoreCase)
                        If lMatch.Success Then
                            targetid = lMatch.Value
                        End If
                    End If

                    ' Lists members of the directory role with the fixed template ID and filters
                    ' them to the account's ID. A member is expected to print as text starting
                    ' with "User".
                    lCallResult = _Office365Helper_Target.MSOLProxy.CallMSOLPowershellScript(
                        _Office365Helper_Target.MSOLSessionGuid, $"$user = get-mguser -UserId '{targetid.EscapePSSingleQuotes}'; $gaRole=Get-MgDirectoryRole|?{{$_.RoleTemplateId -eq '62e90394-69f5-4237-9190-012177145e10'}}; get-MgDirectoryRoleMember -DirectoryRoleId $gaRole.id | where-object {{$_.id -eq '{targetid.EscapePSSingleQuotes}'}} ", True)
                    ' Any non-OK result, or output not starting with "User" (case ignored), is
                    ' treated as insufficient privilege and stops the handler.
                    If lCallResult.Code <> HttpStatusCode.OK OrElse Not lCallResult.Value.ToString.StartsWith("User", StringComparison.OrdinalIgnoreCase) Then
                        KryptonMessageBox.Show(Me, "Only Global Administrators can modify the Scripting Access Level.", "Insufficient Privilege", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    End If


                    Dim lScriptAccessLevel As String = ""
                    ' Same level query as in the unlock handler, run against the target session.
                    lCallResult = _Office365Helper_Source.MSOLProxy.CallMSOLPowershellScript(_Office365Helper_Target.MSOLSessionGuid, "$appLevel = Get-MgApplication -Search 'displayname:ellerix script access level' -ConsistencyLevel eventual|select -exp IdentifierUris; switch -Wildcard($appLevel){ '*/ScriptAccessLevel-Low' {'Low'} '*/ScriptAccessLevel-Medium'{'Medium'} '*/ScriptAccessLevel-High'{'High'} }", True)
                    If lCallResult.Code = HttpStatusCode.OK AndAlso lCallResult.Value.IsCoreType Then
                        lScriptAccessLevel = lCallResult.Value.ToCoreType.Value
                    End If

                    ' No matching application or a failed query gives "Low", as for the directory
                    ' path.
                    If String.IsNullOrEmpty(lScriptAccessLevel) Then lScriptAccessLevel = "Low"

                    ' Unlike the directory path, nothing is stored on the button's Tag here.
                    lblScriptingAccessLevelTarget.Text = "Access: " & lScriptAccessLevel
                    cboScriptingTargetLevel.SelectedItem = lScriptAccessLevel
                    'lock all the things
                    LockPageForScriptAccessChange({btnScriptingTargetAccessLevel}, {grpScriptingTargetLevel})
                End If
            Catch ex As Exception
                KryptonMessageBox.Show(Me, "Error when querying/setting Script Access Level: " & vbCrLf & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Puts the page into access-change mode: disables the shared controls, hides both level
    ''' groups, disables the three package buttons and locks the picker.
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
        ' The caller's lists are applied after the blanket hiding above, so a group named in
        ' ctlsToShow is shown again even though it was just hidden. A Nothing array is skipped.
        If ctlsToHide IsNot Nothing Then
            For Each lctl In ctlsToHide
                lctl.Visible = False
            Next
        End If
        If ctlsToShow IsNot Nothing Then
            For Each lctl In ctlsToShow
                lctl.Visible = True
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns the page to normal use: both access-level buttons are enabled and visible again, and
    ''' both change groups are hidden.
    ''' </summary>
    Private Sub UnlockPageForScriptAccessChange()
        UltraGroupBox11.Enabled = True
        btnScriptingSourceAccessLevel.Enabled = True
        btnScriptingTargetAccessLevel.Enabled = True
        btnScriptingSourceAccessLevel.Visible = True
        btnScriptingTargetAccessLevel.Visible = True
        grpScriptingSourceLevel.Visible = False
        grpScriptingTargetLevel.Visible = False
        ' Save and Clear are enabled without checking for the persisted file. Their click handlers
        ' disable them again if the file is missing.
        btnSaveEventPackage.Enabled = True
        btnClearEventPackage.Enabled = True
        ' Load stays disabled and the picker stays locked, so a new unlock request, which
        ' re-enables Load, is needed before events can be loaded.
        btnLoadEventPackage.Enabled = False
        ScriptPickerControl.LockControl()
    End Sub
#End Region

End Class
