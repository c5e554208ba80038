' Event handlers and helpers of the migration wizard form for Office 365 licensing, service
' accounts, cached-credential checks, mailbox store unassignment and script package buttons. Most
' handlers read or change the MigrationSelection objects kept in migrationPack or in the Tag of
' each lstvMailStoreAssigments item. They pass per-recipient data through the
' TargetRecipient.AdditionalProperties keys, such as "MsolUserData", "O365LicenseToAssign" and the
' "TargetSysMbx..." entries. Ellerix365Proxy is shared by the license chooser, both service
' account dialogs and the domain lookups, so replacing it after an exit affects all of them.
' Handlers that can be raised off the UI thread marshal back to it before touching controls.
Imports Ellerix.Components
Imports Ellerix.AD
Imports Ellerix.MSOL
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon.EnumAndConstant
Imports System.DirectoryServices.AccountManagement
Imports Ellerix.TORRADORCommon.Utility
Imports Microsoft.Win32
Imports ComponentFactory.Krypton.Toolkit

Partial Public Class FormMigrationLight
    Inherits System.Windows.Forms.Form

#Region "Partial Control declarations"

#End Region

    ''' <summary>
    ''' Counts selections whose target is Office 365 based and whose cached MsolUser under
    ''' "MsolUserData" has zero assigned licenses. Targets without that key, or with a Nothing
    ''' entry, are not counted. For example, with three selections, two carrying MsolUserData and
    ''' one of those having no licenses, the result is 1.
    ''' </summary>
    Private Function GetOffice365UnlicensedCount() As Integer
        Dim i As Integer = 0
        For Each migSel As MigrationSelection In migrationPack.MigrationSelections

            If migSel.TargetRecipient.IsOffice365Based AndAlso migSel.TargetRecipient.AdditionalProperties.ContainsKey("MsolUserData") Then
                ' CType to the class type throws an InvalidCastException if the stored value is
                ' not an MsolUser.
                Dim MSOLUserObj As MsolUser = CType(migSel.TargetRecipient.AdditionalProperties("MsolUserData"), MsolUser)
                If MSOLUserObj IsNot Nothing AndAlso MSOLUserObj.AssignedLicenses.Count = 0 Then
                    i += 1
                End If
            End If

        Next
        Return i
    End Function


    Private Sub Ellerix365Proxy_ProxyExited() Handles Ellerix365Proxy.ProxyExited


        ' The exit event may arrive on a non-UI thread. The handler re-posts itself with
        ' BeginInvoke so the message box is shown on the form's thread without blocking the
        ' raising thread. On that second run InvokeRequired is False.
        If InvokeRequired Then
            BeginInvoke(New MethodInvoker(Sub() Ellerix365Proxy_ProxyExited()))
            Return
        End If

        Dim Result As MsgBoxResult = MsgBox("The Ellerix Office 365 proxy, required for Office 365 based migrations, has exited unexpectedly and is required to continue this session. If you choose NO, the Migration Wizard will close or YES to restart the proxy. Would you like to restart it?", MsgBoxStyle.YesNo, "Proxy has exited unexpectedly")

        If Result = MsgBoxResult.Yes Then

            Try

                ' Because the field is bound with a Handles clause, assigning a new instance moves
                ' this ProxyExited subscription onto the new proxy, so a later exit is caught
                ' again.
                Ellerix365Proxy = New Ellerix.MSOL.PowershellProxyInstance

            Catch ex As Exception
                MsgBox("An error occurred trying to restart the proxy service and the Migration Wizard will not close. The Error was: " & ex.ToString, MsgBoxStyle.Critical, "Could not restart")
                ' The flag is cleared before every Application.Exit call in this handler, both on
                ' a failed restart and when the user answers No.
                _PromptFormClose = False
                Application.Exit()
            End Try

        Else

            _PromptFormClose = False
            Application.Exit()

        End If

    End Sub



    Private Sub lblO365Status_LinkClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblO365Status.LinkClicked

        ' RunWorkerAsync throws InvalidOperationException on a busy BackgroundWorker, so a second
        ' click during a collection only shows a message.
        If BgwOffice365UserCollection.IsBusy Then
            MsgBox("A data collection is currently in process. Please wait for it to complete and try again.", MsgBoxStyle.Exclamation, "Data collection running")
            Return
        End If

        BgwOffice365UserCollection.RunWorkerAsync()

    End Sub

    Private Sub picCloudAni_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles picCloudAni.VisibleChanged
        ' Fixed pixel offsets: the label moves right to 36 while the cloud animation is visible
        ' and returns to 7 when it is hidden.
        If picCloudAni.Visible Then
            lblO365Status.Left = 36
        Else
            lblO365Status.Left = 7
        End If
    End Sub

    Private Sub credsSourceMAPI_CredentialsSelectedFromCache(ByVal serverName As String, ByVal cred As System.Net.NetworkCredential, ByRef cancel As Boolean) Handles credsSourceMAPI.CredentialsSelectedFromCache

        ' Only cached entries whose name starts with "SourceMapi", in any letter case, are
        ' accepted, for example "sourcemapi-ex01". Setting the ByRef cancel flag rejects the
        ' selection back in the picker.
        If Not serverName.StartsWith("SourceMapi", StringComparison.OrdinalIgnoreCase) Then

            KryptonMessageBox.Show(Me, "The selected credential is not a SourceMAPI credential.  Please choose a credential from the cache with a name that starts with 'SourceMAPI'", "Invalid Credential Selected", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            cancel = True

        End If

    End Sub

    Private Sub credsTargetMapi_CredentialsSelectedFromCache(ByVal serverName As String, ByVal cred As System.Net.NetworkCredential, ByRef cancel As Boolean) Handles credsTargetMapi.CredentialsSelectedFromCache

        ' Same rule as the source MAPI picker, but with the "TargetMapi" prefix.
        If Not serverName.StartsWith("TargetMapi", StringComparison.OrdinalIgnoreCase) Then

            KryptonMessageBox.Show(Me, "The selected credential is not a TargetMAPI credential.  Please choose a credential from the cache with a name that starts with 'TargetMAPI'", "Invalid Credential Selected", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            cancel = True

        End If

    End Sub

    Private Sub credsSourceAD_CredentialsSelectedFromCache(ByVal serverName As String, ByVal cred As System.Net.NetworkCredential, ByRef cancel As Boolean) Handles credsSourceAD.CredentialsSelectedFromCache

        ' The AD pickers apply the reverse of the MAPI rule. Any name starting with either MAPI
        ' prefix is refused, and every other cached entry is accepted. The target AD handler below
        ' uses the identical test.
        If serverName.StartsWith("SourceMapi", StringComparison.OrdinalIgnoreCase) OrElse serverName.StartsWith("TargetMapi", StringComparison.OrdinalIgnoreCase) Then

            KryptonMessageBox.Show(Me, "The selected credential is a MAPI credential.  Please choose a credential from the cache with a name that does not start with 'SourceMAPI' or 'TargetMAPI'", "Invalid Credential Selected", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            cancel = True

        End If

    End Sub

    Private Sub credsTargetAD_CredentialsSelectedFromCache(ByVal serverName As String, ByVal cred As System.Net.NetworkCredential, ByRef cancel As Boolean) Handles credsTargetAD.CredentialsSelectedFromCache

        If serverName.StartsWith("SourceMapi", StringComparison.OrdinalIgnoreCase) OrElse serverName.StartsWith("TargetMapi", StringComparison.OrdinalIgnoreCase) Then

            KryptonMessageBox.Show(Me, "The selected credential is a MAPI credential.  Please choose a credential from the cache with a name that does not start with 'SourceMAPI' or 'TargetMAPI'", "Invalid Credential Selected", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            cancel = True

        End If

    End Sub

    Private Sub TsUnassignUsers_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TsUnassignUsers.Click


        Dim Iter As Infragistics.Win.UltraWinListView.UltraListViewStateSpecificItemsCollectionBase.UltraListViewItemEnumerator = Me.lstvMailStoreAssigments.SelectedItems.GetEnumerator

        While Iter.MoveNext

            ' Only selections in the Forbidden state are reset. The context menu enables this
            ' command only when every selected item is in that state.
            If CType(Iter.Current.Tag, MigrationSelection).MailboxMergeState = MailboxState.Forbidden Then

                ' Each key removal has its own Try, so a failure on one key does not stop the rest
                ' from being cleared.
                Try
                    CType(Iter.Current.Tag, MigrationSelection).TargetRecipient.AdditionalProperties.Remove("TargetSysMbxServer")
                Catch
                End Try

                Try
                    CType(Iter.Current.Tag, MigrationSelection).TargetRecipient.AdditionalProperties.Remove("TargetSysMbxDN")
                Catch

                End Try

                Try
                    CType(Iter.Current.Tag, MigrationSelection).TargetRecipient.AdditionalProperties.Remove("TargetSysMbxServerDN")
                Catch

                End Try

                Try
                    CType(Iter.Current.Tag, MigrationSelection).TargetRecipient.AdditionalProperties.Remove("TargetSysMbxServerSite")
                Catch

                End Try

                Try
                    CType(Iter.Current.Tag, MigrationSelection).TargetRecipient.AdditionalProperties.Remove("TargetSysMbxServerDistinguishedName")
                Catch

                End Try

                Try
                    CType(Iter.Current.Tag, MigrationSelection).TargetRecipient.AdditionalProperties.Remove("TargetSysMbxDatabaseDistinguishedName")
                Catch

                End Try

                ' After the server and database keys, the plain target mail store fields are
                ' blanked, and the state returns to UnassignedMailbox.
                CType(Iter.Current.Tag, MigrationSelection).MailboxMergeState = MailboxState.UnassignedMailbox
                CType(Iter.Current.Tag, MigrationSelection).TargetRecipient.TargetMailStore = ""
                CType(Iter.Current.Tag, MigrationSelection).TargetRecipient.TargetMailStoreDN = ""
                CType(Iter.Current.Tag, MigrationSelection).TargetRecipient.TargetServerName = ""
                CType(Iter.Current.Tag, MigrationSelection).TargetRecipient.TargetStorageGroup = ""
                CType(Iter.Current.Tag, MigrationSelection).TargetRecipient.TargetServeraddresses = Nothing
            End If

        End While

        Dim Assigned As Integer = GetMBXAssignedCount()

        lblAssignedRecipientsCount.Text = String.Format(RecipientsAssigned, Assigned)

        ' Next is enabled only when every list item is assigned, for example 10 assigned out of 10
        ' items. A single unassigned item disables it.
        If Assigned = lstvMailStoreAssigments.Items.Count Then
            btnNext.Enabled = True
        Else
            btnNext.Enabled = False
        End If

        GroupMailStorreAssignmentScreen(True)


    End Sub


    Private Sub ContextMenuStorageGroup_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStorageGroup.Opening

        ' With no selection the menu is cancelled. The counting below then runs over zero items.
        If Me.lstvMailStoreAssigments.SelectedItems.Count = 0 Then
            e.Cancel = True
        End If

        Dim UnassignedCount As Integer = 0

        Dim Iter As Infragistics.Win.UltraWinListView.UltraListViewStateSpecificItemsCollectionBase.UltraListViewItemEnumerator = Me.lstvMailStoreAssigments.SelectedItems.GetEnumerator

        While Iter.MoveNext

            ' Counts selected items that are not Forbidden. Unassign is enabled only when this
            ' count is zero, so one mixed selection disables it.
            If CType(Iter.Current.Tag, MigrationSelection).MailboxMergeState <> MailboxState.Forbidden Then
                UnassignedCount += 1
            End If
        End While

        If UnassignedCount <> 0 Then
            TsUnassignUsers.Enabled = False
        Else
            TsUnassignUsers.Enabled = True
        End If


    End Sub

    Private Sub ButSelectO365License_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButSelectO365License.Click

        Try

            ' The chooser is given the shared proxy and the target Office 365 credentials. The
            ' selections are changed only if it closes with OK.
            Using frm As New FrmO365LicChooser

                frm.PowershellProxy = Ellerix365Proxy
                frm.PSUserName = credsTargetOffice365.Account
                frm.PSPassword = credsTargetOffice365.Password

                frm.ShowDialog(Me)

                If frm.DialogResult = System.Windows.Forms.DialogResult.OK Then

                    Dim Iter As Infragistics.Win.UltraWinListView.UltraListViewSelectedItemsCollection = Me.lstvMailStoreAssigments.SelectedItems

                    Dim Selection As MigrationSelection

                    Me.Cursor = Cursors.WaitCursor

                    Me.Refresh()

                    For i As Integer = 0 To Iter.Count - 1

                        Selection = DirectCast(Iter.Item(i).Tag, MigrationSelection)

                        ' The existing value is overwritten through the indexer, and Add is used
                        ' only for a new key. Choosing a license twice for the same recipient
                        ' replaces the earlier choice.
                        If Selection.TargetRecipient.AdditionalProperties.ContainsKey("O365LicenseToAssign") Then

                            Selection.TargetRecipient.AdditionalProperties("O365LicenseToAssign") = frm.SelectedLicense

                        Else

                            Selection.TargetRecipient.AdditionalProperties.Add("O365LicenseToAssign", frm.SelectedLicense)

                        End If

                    Next

                    ' The selection is cleared once every selected item has the license, so a
                    ' later command starts from an empty selection.
                    Iter.Clear()

                    GroupMailStorreAssignmentScreen(True)

                End If

            End Using

        Catch ex As Exception

            lstvMailStoreAssigments.EndUpdate()
            ' Throw without an argument rethrows the original exception with its stack. Finally
            ' restores the default cursor on success, cancel and error alike.
            Throw
        Finally
            Me.Cursor = Cursors.Default
        End Try


    End Sub

    ''' <summary>
    ''' Returns one of three results. Valid credentials give (True, False, ""), rejected credentials
    ''' give (False, False, ""), and any exception gives (False, True, exception text). ServerBind
    ''' makes the check go to the named DcName instead of locating a domain controller.
    ''' </summary>
    Private Function CheckLogin(DcName As String, UserName As String, Password As String) As LoginResult
        Try
            Using t_AdContext As New PrincipalContext(ContextType.Domain, DcName)
                If t_AdContext.ValidateCredentials(UserName, Password, ContextOptions.Negotiate Or ContextOptions.ServerBind) Then
                    Return New LoginResult(True, False, "")
                Else
                    Return New LoginResult(False, False, "")
                End If
            End Using
        Catch ex As Exception
            Return New LoginResult(False, True, ex.ToString())
        End Try
    End Function

#Region "Office 365"

    Private Sub PSC_DataCollectionStatus(ByRef Status As String) Handles _Office365Helper_Target.DataCollectionStatus

        ' The ByRef parameter is copied into a local because Visual Basic does not let a lambda
        ' capture a ByRef parameter.
        Dim CurrentStatus As String = Status

        If lblO365Status.InvokeRequired Then
            ' Invoke is synchronous, so the collecting thread waits until the label text has been
            ' updated.
            lblO365Status.Invoke(New MethodInvoker(Sub() PSC_DataCollectionStatus(CurrentStatus)))
            Return
        End If

        lblO365Status.Text = "Office 365 data collection running - " & CurrentStatus

    End Sub

    ''' <summary>
    ''' Opens the service account dialog for the source tenant with the source account list, the
    ''' shared proxy and the source helper. The dialog is shown even if the domain lookup fails; in
    ''' that case no default domain is set.
    ''' </summary>
    Private Sub DoSourceO365ServiceAccounts()

        Try

            Using FORM As New FrmManageO365ServiceAccounts

                FORM.ServiceAccounts = migrationPack.SourceOffice365Info.ServiceAccounts
                FORM.Proxy = Ellerix365Proxy
                FORM.Office365Helper = _Office365Helper_Source
                Dim O365Domains As List(Of MSOLDomain) = Nothing

                Try
                    O365Domains = Ellerix365Proxy.GetMSOLDomains(credsSourceOffice365.Account, credsSourceOffice365.Password)
                Catch ex As Exception
                    MsgBox("Error connecting to Office 365 Exchange Powershell to get list of accepted Domains. The error was: " & ex.Message, MsgBoxStyle.Critical, "Error connecting")
                    lblpowershell2010.Visible = False
                    Me.Refresh()
                End Try

                If O365Domains IsNot Nothing Then
                    For Each O365Domain As MSOLDomain In O365Domains
                        ' DefaultDomain becomes the domain flagged IsInitial. If several were
                        ' flagged, the last one in the list would win.
                        If O365Domain.IsInitial = True Then
                            FORM.DefaultDomain = O365Domain.Name
                        End If
                    Next
                End If

                FORM.WorkstationGUID = migrationPack.WorkstationGuid

                FORM.ShowDialog(Me)

            End Using

            ' The label's Tag holds the format string. The count is read after the dialog closes,
            ' so changes made in the dialog are shown.
            lblO365TotalServiceAccounts_Source.Text = String.Format(CStr(lblO365TotalServiceAccounts_Source.Tag), migrationPack.SourceOffice365Info.ServiceAccounts.Count)

        Catch ex As Exception
            MsgBox("An error occurred trying to display the Office 365 service accounts management dialog. The error was: " & ex.ToString, MsgBoxStyle.Critical, "Error")
        End Try

    End Sub

    ''' <summary>
    ''' Mirror of the source version that uses the target account list, the target helper, the
    ''' target credentials and the target count label.
    ''' </summary>
    Private Sub DoTargetO365ServiceAccounts()

        Try

            Using FORM As New FrmManageO365ServiceAccounts

                FORM.ServiceAccounts = migrationPack.TargetOffice365Info.ServiceAccounts
                FORM.Proxy = Ellerix365Proxy
                FORM.Office365Helper = _Office365Helper_Target
                Dim O365Domains As List(Of MSOLDomain) = Nothing

                Try
                    O365Domains = Ellerix365Proxy.GetMSOLDomains(credsTargetOffice365.Account, credsTargetOffice365.Password)
                Catch ex As Exception
                    MsgBox("Error connecting to Office 365 Exchange Powershell to get list of accepted Domains. The error was: " & ex.Message, MsgBoxStyle.Critical, "Error connecting")
                    lblpowershell2010.Visible = False
                    Me.Refresh()
                End Try

                If O365Domains IsNot Nothing Then
                    For Each O365Domain As MSOLDomain In O365Domains
                        If O365Domain.IsInitial = True Then
                            FORM.DefaultDomain = O365Domain.Name
                        End If
                    Next
                End If

                FORM.WorkstationGUID = migrationPack.WorkstationGuid

                FORM.ShowDialog(Me)

            End Using

            lblO365TotalServiceAccounts.Text = String.Format(CStr(lblO365TotalServiceAccounts.Tag), migrationPack.TargetOffice365Info.ServiceAccounts.Count)

        Catch ex As Exception
            MsgBox("An error occurred trying to display the Office 365 service accounts management dialog. The error was: " & ex.ToString, MsgBoxStyle.Critical, "Error")
        End Try

    End Sub

#End Region

    Private Sub UltraLabel8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles UltraLabel8.Click

    End Sub

    Private Sub cmdAddTargetO365SAs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAddTargetO365SAs.Click

        DoTargetO365ServiceAccounts()

    End Sub

    Private Sub cmdAddSourceO365SAs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAddSourceO365SAs.Click

        DoSourceO365ServiceAccounts()

    End Sub

    Private Sub TotalMigrationProcesses_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TotalMigrationProcesses.ValueChanged

        ' This only warns. The new concurrency value is not reverted when a Migration Console is
        ' running.
        If migrationPack.IsOffice365BasedSource OrElse migrationPack.IsOffice365BasedTarget Then

            If DoCheckForRunningConsole() Then
                MsgBox("A Migration Console is currently running. You must wait until it completes or close it to adjust the concurrency value for Office 365.", MsgBoxStyle.OkOnly, "A Migration Console is running")
            End If

        End If

    End Sub

    Private Sub btnScriptingClickForMoreDetail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        My.Forms.frmScriptingDescription.ShowDialog(Me)
    End Sub

    Private Sub ScriptPickerControl_Locked() Handles ScriptPickerControl.Locked
        ' Once the script picker is locked, loading another event package is blocked.
        btnLoadEventPackage.Enabled = False
    End Sub

    Private Sub ScriptPickerControl_ScriptChanged(ByVal ScriptName As String) Handles ScriptPickerControl.ScriptChanged

        ' Save and clear are enabled only while the picker's persisted storage file exists on
        ' disk, so both are disabled when there is nothing stored.
        If System.IO.File.Exists(ScriptPickerControl.PersistedStorageFileLocation) Then
            Me.btnSaveEventPackage.Enabled = True
            Me.btnClearEventPackage.Enabled = True
        Else
            Me.btnSaveEventPackage.Enabled = False
            Me.btnClearEventPackage.Enabled = False
        End If

    End Sub

End Class
