' Collects target Office 365 tenant data on a BackgroundWorker and makes sure the migration
' service security group and the "jump" mailbox exist, creating either one when no exact
' display-name match is found. The worker method touches no controls. It passes each result
' through ReportProgress, and the ProgressChanged handler stores that result in migrationPack and
' in the shared _office365UsersCollected flag on the UI thread. RunWorkerCompleted then reads that
' flag to show either a status line or an error prompt, and it offers to purge the "DRU_" dry run
' users gathered during collection. The source-side methods do the same group and mailbox work
' directly, without a worker, using source credentials. Smaller helpers list domains, pick the
' initial domain, take credentials, open the portal and detect a busy console process.
Imports Infragistics.Win.UltraWinListView
Imports Infragistics.Win.UltraWinTree

Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.EnumAndConstant
Imports UI.Ad.Browser
Imports System.ComponentModel

Imports System.Text
Imports Ellerix.TORRADORCommon.ActiveDirectoryHelper

Imports Ellerix.MSOL
Imports ComponentFactory.Krypton.Toolkit
Imports Infragistics.Win.UltraWinExplorerBar
Imports Ellerix.TORRADORCommon.EllerixADHelperClass
Imports Microsoft.Win32
Imports System.IO
Imports System.Security.AccessControl
Imports ExchangeDelegatesProcessor
Imports Infragistics.Win.UltraWinToolTip
Imports Infragistics.Win

Partial Public Class FormMigrationLight
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' This runs on the BackgroundWorker thread. It touches no controls and passes every result to
    ''' the UI thread as a ReportProgress code: 1 start, 2 status text, 40 jump mailbox, 41 security
    ''' group, 44 collected, 999 error.
    ''' </summary>
    Private Sub DoTargetOffice365TenantCollection(ByVal bgw As BackgroundWorker, ByVal UserName As String, ByVal Password As String)
        ' Code 1 is sent first so the UI clears the collected flag and shows the animation before
        ' any remote call can fail and send code 999.
        bgw.ReportProgress(1)
        Try
            ' A new target helper replaces any earlier one on every run, and RunWorkerCompleted
            ' later reads its collection date, duration and user count.
            _Office365Helper_Target = New Office365Helper(UserName, Password, True)
            ' Tenant collection runs before every later step that calls into the same helper,
            ' namely the dry run scan and the display name search.
            _Office365Helper_Target.DoTenantCollection()
            ' Code 44 sets the flag on the UI thread after code 1 has cleared it, before the dry
            ' run scan, the security group and the jump mailbox steps. If any of these throws,
            ' the catch resets it, so the whole collection counts as failed.
            bgw.ReportProgress(44)

            'Check for the DryRun users
            bgw.ReportProgress(2, "Scanning for Dry Run Users..")
            FindOffice365DryRunUsers()
            bgw.ReportProgress(2, "Checking Target Office 365 Security")
            ' Any exception from the group step, including its "could not create" exception, skips
            ' the jump mailbox step and reaches the catch below.
            DoOffice365SecurityGroup(bgw, UserName, Password)

            bgw.ReportProgress(2, "Scanning for Target Ellerix 'jump' mailbox.")
            Dim JumpMbx As MsolUser = Nothing
            ' The search result is filtered again by exact display name in the loop below, so a
            ' list that only holds near matches still leads to creation. A Nothing result is
            ' replaced with an empty list so the loop simply runs zero times.
            Dim jumpMailboxMatches As List(Of MsolUser) = _Office365Helper_Target.FindUserBasedOnDisplayName(EnumAndConstant.Office365JumpMailboxDisplayName)
            If jumpMailboxMatches Is Nothing Then
                jumpMailboxMatches = New List(Of MsolUser)
            End If
            For Each p As MsolUser In jumpMailboxMatches
                If p.DisplayName = EnumAndConstant.Office365JumpMailboxDisplayName Then
                    JumpMbx = p
                    ' An existing jump mailbox gets its password reset to the value calculated
                    ' from the target Exchange organisation GUID. A GUID string that New Guid
                    ' cannot parse throws here and ends the collection as failed.
                    Ellerix365Proxy.SetMsolUserPassword(migrationPack.TargetOffice365Info.Office365UserName, migrationPack.TargetOffice365Info.Office365Password, p.ID, PowershellProxyInstance.Office365CalculatedPassword(New Guid(migrationPack.TargetEnvironment.ExchangeOrgInfo.OrgGUID)), False)
                    ' The settings dictionary disables password expiry and enables the account.
                    ' "AccountEnabled:$true" carries its value inside the key, so its dictionary
                    ' value is Nothing.
                    Dim rr As New Dictionary(Of String, Object)
                    rr.Add("PasswordPolicies", "DisablePasswordExpiration")
                    rr.Add("AccountEnabled:$true", Nothing)
                    Ellerix365Proxy.SetMsolUser(migrationPack.TargetOffice365Info.Office365UserName, migrationPack.TargetOffice365Info.Office365Password, p.UserPrincipalName, rr, True)
                    ' Only the first exact match is used; any further mailboxes with the same
                    ' display name are left untouched.
                    Exit For
                End If

            Next

            ' The mailbox is created when the search returned no candidates, or when candidates
            ' exist but none matches exactly.
            If JumpMbx Is Nothing Then
                bgw.ReportProgress(2, "Creating Ellerix 'jump' mailbox.")
                JumpMbx = CreateOffice365ServiceAccount_JumpMailbox()
            End If
            ' The found or newly created MsolUser is handed to the UI thread, where it is stored
            ' in migrationPack.TargetOffice365Info.JumpMailbox.
            bgw.ReportProgress(40, JumpMbx)

        Catch ex As Exception
            ' The flag is cleared here on the worker thread as well as by the code 999 handler, so
            ' RunWorkerCompleted sees False on every failure path.
            _office365UsersCollected = False
            bgw.ReportProgress(999, ex.Message)
        End Try

    End Sub

    Private Sub BgwOffice365UserCollection_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BgwOffice365UserCollection.ProgressChanged
        ' Dispatches on the progress code and treats UserState as the payload for that code. Codes
        ' 43, 45, 46 and 47 are accepted and ignored, and any other unlisted code falls through
        ' with no effect.
        Select Case e.ProgressPercentage
            Case 40 : migrationPack.TargetOffice365Info.JumpMailbox.JumpMailbox = e.UserState
            Case 41 : migrationPack.TargetOffice365Info.Office365SecurityGroup.Group = e.UserState
            ' Code 42 fills _office365Domains, which GetDefaultOffice365Domain and the domain list
            ' link read; both do nothing useful while it is Nothing.
            Case 42 : _office365Domains = e.UserState
            Case 44 : _office365UsersCollected = True
            Case 999 : MsgBox("Error collecting data from Office 365. The error was: " & e.UserState.ToString) : _office365UsersCollected = False
            Case 2 : CType(lblO365Status, KryptonLabel).Text = "Office 365 data collection running - " & e.UserState.ToString
            ' Code 1 resets the flag and the status label, including ExtraText, so a previous
            ' run's user count or error text does not linger while this run is in progress.
            Case 1 : picCloudAni.Visible = True : _office365UsersCollected = False : CType(lblO365Status, KryptonLabel).Text = "Office 365 data collection running.." : CType(lblO365Status, KryptonLabel).Values.ExtraText = String.Empty : lblO365Status.Visible = True
            Case 43, 45, 46, 47
                'nothing required - calls back from powershell proxy and trully not needed here.
        End Select

    End Sub

    ''' <summary>
    ''' Ensures the target tenant has the service account security group and reports it with code
    ''' 41. The search results are checked for an exact display-name match, and the first match ends
    ''' the method. Only when no match exists is a new security group created.
    ''' </summary>
    Private Sub DoOffice365SecurityGroup(ByVal bgw As BackgroundWorker, ByVal UserName As String, ByVal Password As String)
        Dim found As Boolean = False
        ' The empty third argument and the display name are passed as the search criteria; the
        ' loop below still insists on exact equality.
        Dim GroupList As List(Of Office365ExchangeGroup) = Ellerix365Proxy.GetExchangeGroup(UserName, Password, "", EnumAndConstant.Office365ServiceAccountGroupDisplayName, True)
        If GroupList IsNot Nothing Then
            For Each d As Office365ExchangeGroup In GroupList
                If d.DisplayName = EnumAndConstant.Office365ServiceAccountGroupDisplayName Then
                    'An entry!
                    found = True
                    bgw.ReportProgress(41, d)
                    Exit For
                End If
            Next d
            If found = True Then
                Exit Sub
            End If
        End If


        'At this point, there was no entry..
        Dim m As Office365ExchangeGroup = Ellerix365Proxy.NewDistributionGroup(UserName, Password, EnumAndConstant.Office365ServiceAccountGroupDisplayName, EnumAndConstant.Office365ServiceAccountGroupUserName, EnumAndConstant.Office365ServiceAccountGroupDisplayName, NewGroupType.Security)
        ' Waits one second after creation before the new group is modified through its
        ' LegacyExchangeDN.
        Threading.Thread.Sleep(1000)
        Dim rr As New Dictionary(Of String, Object)
        ' The new group is hidden from address lists. An existing group found by the search is
        ' reported as is, without this setting being applied.
        rr.Add("HiddenFromAddressListsEnabled", True)

        If m IsNot Nothing Then
            Ellerix365Proxy.SetDistributionGroup(UserName, Password, m.LegacyExchangeDN, rr)
            bgw.ReportProgress(41, m)
        Else
            ' A Nothing result from creation becomes an exception, which the caller turns into
            ' progress code 999.
            Throw New Exception("Error creating required Security Group needed to support Office 365 based migration. No specific error is available. Please try again.")
        End If
    End Sub
    ''' <summary>
    ''' Performs the same find-or-create logic as DoOffice365SecurityGroup, but for the source
    ''' tenant. It runs on the calling thread and writes the group straight into
    ''' migrationPack.SourceOffice365Info instead of reporting progress, so it must not be run from
    ''' a worker thread.
    ''' </summary>
    Private Sub DoSourceOffice365SecurityGroup(ByVal UserName As String, ByVal Password As String)
        Dim found As Boolean = False
        Dim GroupList As List(Of Office365ExchangeGroup) = Ellerix365Proxy.GetExchangeGroup(UserName, Password, "", EnumAndConstant.Office365ServiceAccountGroupDisplayName, True)
        If GroupList IsNot Nothing Then
            For Each d As Office365ExchangeGroup In GroupList
                If d.DisplayName = EnumAndConstant.Office365ServiceAccountGroupDisplayName Then
                    'An entry!
                    found = True
                    migrationPack.SourceOffice365Info.Office365SecurityGroup.Group = d
                    Exit For
                End If
            Next d
            If found = True Then
                Exit Sub
            End If
        End If

        'At this point, there was no entry..
        Dim m As Office365ExchangeGroup = Ellerix365Proxy.NewDistributionGroup(UserName, Password, EnumAndConstant.Office365ServiceAccountGroupDisplayName, EnumAndConstant.Office365ServiceAccountGroupUserName, EnumAndConstant.Office365ServiceAccountGroupDisplayName, NewGroupType.Security)
        ' Waits one second after creation before the new group is modified through its
        ' LegacyExchangeDN, as the target version does.
        Threading.Thread.Sleep(1000)
        Dim rr As New Dictionary(Of String, Object)
        rr.Add("HiddenFromAddressListsEnabled", True)

        If m IsNot Nothing Then
            Ellerix365Proxy.SetDistributionGroup(UserName, Password, m.LegacyExchangeDN, rr)
            migrationPack.SourceOffice365Info.Office365SecurityGroup.Group = m
        Else
            Throw New Exception("Error creating required Source Security Group needed to support Office 365 based migration. No specific error is available. Please try again or run the Ellerix setup utility.")
        End If

    End Sub

    ''' <summary>
    ''' Runs on the UI thread after the worker ends. It relies on _office365UsersCollected, which
    ''' codes 1, 44 and 999 set during the run.
    ''' </summary>
    Private Sub BgwOffice365UserCollection_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BgwOffice365UserCollection.RunWorkerCompleted
        lblO365Status.Visible = True
        picCloudAni.Visible = False
        If _office365UsersCollected = True Then
            ' On success the label shows when the helper collected its data and how long the
            ' collection took.
            CType(lblO365Status, KryptonLabel).Text = "Office 365 Data Last Collected " & _Office365Helper_Target.DateDataCollected.ToString & " (" & _Office365Helper_Target.DataCollectionTime.ToString & ") - Click to refresh"
            CType(lblO365Status, KryptonLabel).Values.ExtraText = "(MSOL Users: " & _Office365Helper_Target.MSOLUserCount.ToString & ")"
            ' The purge dialog gets the same target helper. ExtraText is written again after it
            ' returns, so the user count is read afresh once any purge has run.
            ProcessOffice365DryRunUsers()
            CType(lblO365Status, KryptonLabel).Values.ExtraText = "(MSOL Users: " & _Office365Helper_Target.MSOLUserCount.ToString & ")"
        Else
            CType(lblO365Status, KryptonLabel).Text = "Office 365 Data Collection Error - Click to Try Again"
            CType(lblO365Status, KryptonLabel).Values.ExtraText = String.Empty
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds DryRunUsers from the target helper's dry run search. An existing list object is
    ''' cleared and reused rather than replaced.
    ''' </summary>
    Private Sub FindOffice365DryRunUsers()

        If DryRunUsers Is Nothing Then
            DryRunUsers = New List(Of EllerixADHelper.DryRunUser)
        Else
            DryRunUsers.Clear()
        End If

        For Each cloudUser As MsolUser In _Office365Helper_Target.FindDryRunUsers
            ' A cloud user is kept only when both its display name and its UPN start with "DRU_".
            ' The comparison is the default culture-sensitive and case-sensitive StartsWith.
            If cloudUser.DisplayName.StartsWith("DRU_") AndAlso cloudUser.UserPrincipalName.StartsWith("DRU_") Then
                'It is unlikely that the users will be on the same machine, let's check now
                Dim p As New EllerixADHelper.DryRunUser
                ' Both Dn and O365UserID hold the cloud object ID, and Tag keeps the whole
                ' MsolUser for the purge form.
                p.Dn = cloudUser.ID
                ' HostName is set to this computer's name only when the display name contains this
                ' workstation's GUID; otherwise it stays empty. For example, a user created from
                ' another machine gets an empty HostName.
                p.HostName = IIf(cloudUser.DisplayName.Contains(migrationPack.WorkstationGuid.ToString), My.Computer.Name, String.Empty)
                p.Name = cloudUser.DisplayName
                p.Tag = cloudUser
                p.O365UserID = cloudUser.ID
                DryRunUsers.Add(p)
            End If
        Next

    End Sub
    ''' <summary>
    ''' Asks the user whether to purge the collected dry run users and, on OK, runs the purge
    ''' through FormProgressBar. It is skipped when purging is disallowed or when the list is empty.
    ''' </summary>
    Private Sub ProcessOffice365DryRunUsers()
        If DontAllowOffice365DryRunPurge = False AndAlso
                DryRunUsers.Count > 0 Then
            Using purgeForm As New FrmPurgeDryRun
                purgeForm.DryRunUsers = DryRunUsers
                If purgeForm.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                    ' In dry run mode every matched recipient is selected and unmatched before the
                    ' purge, so no matched item is left pointing at a purged account.
                    If migrationPack.IsDryRunMode Then
                        'Unmatch things
                        'ADMatching until we say enough
                        lstvMatchedRecipientsLV.SelectedItems.Clear()
                        For Each uli As UltraListViewItem In lstvMatchedRecipientsLV.Items
                            lstvMatchedRecipientsLV.SelectedItems.Add(uli)
                        Next uli
                        DoUnmatchSelected()

                    End If
                    Try
                        Using ProgressBarToShow As New FormProgressBar
                            ProgressBarToShow.TargetEnvironment = migrationPack.TargetEnvironment
                            ProgressBarToShow.DryRunUsers = DryRunUsers
                            ProgressBarToShow.ActionToPerform = FormProgressBar.RequiredOperation.PurgeDryRunUser
                            ProgressBarToShow.SetDryRunState = migrationPack.IsDryRunMode
                            ProgressBarToShow.IsOffice365 = migrationPack.IsOffice365BasedTarget
                            ProgressBarToShow.Office365Helper = _Office365Helper_Target
                            ' The purge uses the credentials currently held in
                            ' credsTargetOffice365, not the ones stored in migrationPack.
                            ProgressBarToShow.Office365Password = credsTargetOffice365.Password
                            ProgressBarToShow.Office365UserName = credsTargetOffice365.Account

                            If ProgressBarToShow.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                                ProgressBarToShow.Close()
                            End If
                        End Using
                        ' After a purge the list is set to Nothing; FindOffice365DryRunUsers
                        ' creates a new list at the next collection.
                        DryRunUsers.Clear()
                        DryRunUsers = Nothing
                        Exit Try

                    Catch ex As System.Exception
                        ' A purge failure restores the cursor and shows the error, leaving
                        ' DryRunUsers intact.
                        Me.Cursor = Cursors.Default
                        MessageBox.Show(ex.Message, "Purge dry run users", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Copies the chosen account and password into credsTargetOffice365 only when the dialog
    ''' returns OK; cancelling keeps the old values.
    ''' </summary>
    Private Sub butSelectCredentials_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Using f As New Ellerix.Components.frmCredentials
            If DirectCast(f, Form).ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                credsTargetOffice365.Account = f.SelectedUsername
                credsTargetOffice365.Password = f.SelectedPassword
            End If
        End Using

    End Sub

    ''' <summary>
    ''' Opens the portal in the default browser; any failure to start the process is silently
    ''' ignored.
    ''' </summary>
    Private Sub OpenOffice365Portal_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel4.LinkClicked, lnkSourceHelpSignIn.LinkClicked
        Try
            Process.Start("https://portal.office.com")
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Shows one tab-separated name and status line per collected domain. It shows nothing when
    ''' domains have not been collected.
    ''' </summary>
    Private Sub lblShowOffice365Domains_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        If _office365Domains IsNot Nothing Then
            Dim sb As New StringBuilder
            sb.AppendLine("The following domains are configured in Office 365")
            sb.AppendLine("")
            sb.AppendLine("Name" & vbTab & "Status")
            sb.AppendLine("")
            For Each y As MSOLDomain In _office365Domains
                sb.AppendLine(y.Name & vbTab & y.Status.ToString)
            Next
            MsgBox(sb.ToString, MsgBoxStyle.Information, "Domain List")
        End If
    End Sub

    ''' <summary>
    ''' Returns the name of the first domain flagged IsInitial, or an empty string when none is
    ''' flagged or no domains were collected.
    ''' </summary>
    Private Function GetDefaultOffice365Domain() As String
        Dim Office365Domain As String = String.Empty
        If _office365Domains IsNot Nothing Then
            For Each d As MSOLDomain In _office365Domains
                If d.IsInitial = True Then
                    Office365Domain = d.Name
                    Exit For
                End If
            Next d
        End If

        Return Office365Domain

    End Function

    ''' <summary>
    ''' Creates the target jump mailbox account. It sets the account's attributes, resets its
    ''' password to the value calculated from the target organisation GUID, and then enables a
    ''' mailbox under the chosen license plan. On any failure it removes what it has created so far
    ''' and then rethrows.
    ''' </summary>
    Private Function CreateOffice365ServiceAccount_JumpMailbox() As MsolUser

        ' An empty SKU means no license plan is available, so the method stops before any account
        ' is created.
        Dim licensePlan As String = GetOffice365SKUforAssignemnt()
        If licensePlan = String.Empty Then
            Throw New Exception("You do not have sufficient Office 365 licenses available to create the required Ellerix Office 365 Service Mailbox. Please check you settings and try again.")
        End If

        Dim NewUser As MsolUser = Nothing

        Try

            Dim UserPrincipalName As String = EnumAndConstant.Office365JumpMailboxUserName & "@" & GetDefaultOffice365Domain()
            Dim DisplayName As String = EnumAndConstant.Office365JumpMailboxDisplayName
            Dim Password As String = "PASSWORD_PREFIX"
            ' Takes the first 8 bytes of the organisation GUID and shifts each byte into 33..127:
            ' values below 33 get 33 added, and values above 127 are halved with integer division.
            ' For example, 10 becomes 43, 200 becomes 100 and 255 becomes 127. The character for
            ' 127, quote, apostrophe and backtick are then replaced so the result has no such
            ' characters.
            Dim Random8CharPart As String = Password & System.Text.Encoding.Default.GetString(New Guid(migrationPack.TargetEnvironment.ExchangeOrgInfo.OrgGUID).ToByteArray.Select(Function(__) CByte(If(__ < 33, __ + 33, If(__ > 127, __ \ 2, __)))).ToArray(), 0, 8).Replace(vbNullChar, "!").Replace(Chr(127), "?").Replace("'", "&").Replace(ControlChars.Quote, "#").Replace("`", "T")
            Using k As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Ellerix\Mailbox Migration Manager 6.7\Control")
                If k IsNot Nothing Then
                    ' The registry value is optional; a missing key or value leaves the password
                    ' part unchanged.
                    If CBool(k.GetValue("UseAlternateO365CalculatedPassword", False)) = True Then
                        'tweak the password part (random for brute force attack protection)
                        Dim sb As New StringBuilder(Random8CharPart)
                        ' Every character of the string, the prefix included, is checked. Each
                        ' listed symbol is replaced by an alphanumeric chosen from its code mod
                        ' 62: 0..25 map to A..Z, 26..35 map to 0..9, and 36..61 map to a..z. For
                        ' example, "%" (37) becomes "b", "[" (91 mod 62 = 29) becomes "3" and "{"
                        ' (123 mod 62 = 61) becomes "z".
                        For n As Integer = Random8CharPart.Length - 1 To 0 Step -1
                            Select Case sb(n)
                                Case "%", "/", "<", ">", "[", "\", "]", "{", "}"
                                    Dim x As Integer = Asc(sb(n)) Mod 62

                                    If x < 26 Then
                                        sb(n) = Chr(Asc("A") + x)
                                    ElseIf x >= 36 Then
                                        sb(n) = Chr(Asc("a") + x - 36)
                                    Else
                                        sb(n) = Chr(Asc("0") + (x - 26))
                                    End If
                                Case Else
                                    'nothing!
                            End Select

                        Next
                        Random8CharPart = sb.ToString
                    End If
                End If
            End Using
            NewUser = _Office365Helper_Target.NewMsolUser(UserPrincipalName, DisplayName, "US", Nothing, False, True, Random8CharPart, False)
            ' Gives the newly created account five seconds before it is looked up by UPN and
            ' modified.
            Threading.Thread.Sleep(5000)

            Dim rr As New Dictionary(Of String, Object)
            rr.Add("GivenName", DisplayName)
            rr.Add("Surname", EnumAndConstant.Office365ServiceAccountWarning)
            rr.Add("PasswordPolicies", "DisablePasswordExpiration")

            rr.Add("AccountEnabled:$true", Nothing)
            ' NewUser is replaced by the object SetMsolUser returns, and its ID is used for the
            ' password reset below.
            NewUser = Ellerix365Proxy.SetMsolUser(migrationPack.TargetOffice365Info.Office365UserName, migrationPack.TargetOffice365Info.Office365Password, UserPrincipalName, rr, True)

            ' The initial password is replaced with the calculated one here. This is the same
            ' value that the collection step sets on an existing jump mailbox, so both paths end
            ' with the same password.
            Ellerix365Proxy.SetMsolUserPassword(migrationPack.TargetOffice365Info.Office365UserName, migrationPack.TargetOffice365Info.Office365Password, NewUser.ID, PowershellProxyInstance.Office365CalculatedPassword(New Guid(migrationPack.TargetEnvironment.ExchangeOrgInfo.OrgGUID)), False)
            Ellerix365Proxy.EnableMsOlMailbox(migrationPack.TargetOffice365Info.Office365UserName, migrationPack.TargetOffice365Info.Office365Password, NewUser.UserPrincipalName, licensePlan, "US")
            Return NewUser

        Catch ex As Exception
            ' Cleanup removes whatever NewUser holds at the moment of failure; if no account
            ' object has been returned yet, nothing is removed. Rethrow keeps the original
            ' exception for the caller.
            DoCleanUp(NewUser)
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Performs the source-tenant version of CreateOffice365ServiceAccount_JumpMailbox. It reads
    ''' the domain list itself with the credsSourceOffice365 credentials and fails before creating
    ''' anything when no initial domain is found.
    ''' </summary>
    Private Function CreateSourceOffice365ServiceAccount_JumpMailbox() As MsolUser

        Dim licensePlan As String = GetSourceOffice365SKUforAssignemnt()
        If licensePlan = String.Empty Then
            Throw New Exception("You do not have sufficient source Office 365 licenses available to create the required Ellerix Office 365 Service Mailbox. Please check you settings and try again.")
        End If

        Dim NewUser As MsolUser = Nothing

        Try

            Dim Domains As List(Of MSOLDomain) = Ellerix365Proxy.GetMSOLDomains(credsSourceOffice365.Account, credsSourceOffice365.Password)
            Dim DefaultDomain As String = String.Empty
            If Domains IsNot Nothing Then
                ' The loop does not stop at the first match, so if several domains are flagged
                ' IsInitial the last one wins.
                For Each msolDomain As MSOLDomain In Domains
                    If msolDomain.IsInitial = True Then
                        DefaultDomain = msolDomain.Name
                    End If
                Next
            End If
            If DefaultDomain = String.Empty Then
                Throw New Exception("Could not retrieve the list of domains from the source environment. Please check your permissions and try again.")
            End If

            Dim UserPrincipalName As String = EnumAndConstant.Office365JumpMailboxUserName & "@" & DefaultDomain
            Dim DisplayName As String = EnumAndConstant.Office365JumpMailboxDisplayName
            Dim Password As String = "PASSWORD_PREFIX"
            ' Derives the password part from the source organisation GUID in the same way as the
            ' target version.
            Dim Random8CharPart As String = Password & System.Text.Encoding.Default.GetString(New Guid(migrationPack.SourceEnvironment.ExchangeOrgInfo.OrgGUID).ToByteArray.Select(Function(__) CByte(If(__ < 33, __ + 33, If(__ > 127, __ \ 2, __)))).ToArray(), 0, 8).Replace(vbNullChar, "!").Replace(Chr(127), "?").Replace("'", "&").Replace(ControlChars.Quote, "#").Replace("`", "T")
            Using k As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Ellerix\Mailbox Migration Manager 6.7\Control")
                If k IsNot Nothing Then
                    If CBool(k.GetValue("UseAlternateO365CalculatedPassword", False)) = True Then
                        'tweak the password part (random for brute force attack protection)
                        Dim sb As New StringBuilder(Random8CharPart)
                        For n As Integer = Random8CharPart.Length - 1 To 0 Step -1
                            Select Case sb(n)
                                Case "%", "/", "<", ">", "[", "\", "]", "{", "}"
                                    Dim x As Integer = Asc(sb(n)) Mod 62

                                    If x < 26 Then
                                        sb(n) = Chr(Asc("A") + x)
                                    ElseIf x >= 36 Then
                                        sb(n) = Chr(Asc("a") + x - 36)
                                    Else
                                        sb(n) = Chr(Asc("0") + (x - 26))
                                    End If
                                Case Else
                                    'nothing!
                            End Select

                        Next
                        Random8CharPart = sb.ToString
                    End If
                End If
            End Using
            NewUser = _Office365Helper_Source.NewMsolUser(UserPrincipalName, DisplayName, "US", Nothing, False, True, Random8CharPart, True)
            ' Gives the newly created source account five seconds before it is looked up by UPN
            ' and modified.
            Threading.Thread.Sleep(5000)

            Dim rr As New Dictionary(Of String, Object)
            rr.Add("GivenName", DisplayName)
            rr.Add("Surname", EnumAndConstant.Office365ServiceAccountWarning)
            rr.Add("PasswordPolicies", "DisablePasswordExpiration")

            rr.Add("AccountEnabled:$true", Nothing)
            NewUser = Ellerix365Proxy.SetMsolUser(credsSourceOffice365.Account, credsSourceOffice365.Password, UserPrincipalName, rr, True)


            Ellerix365Proxy.SetMsolUserPassword(credsSourceOffice365.Account, credsSourceOffice365.Password, NewUser.ID, PowershellProxyInstance.Office365CalculatedPassword(New Guid(migrationPack.SourceEnvironment.ExchangeOrgInfo.OrgGUID)), False)
            Ellerix365Proxy.EnableMsOlMailbox(credsSourceOffice365.Account, credsSourceOffice365.Password, NewUser.UserPrincipalName, licensePlan, "US")
            Return NewUser

        Catch ex As Exception
            DoSourceCleanUp(NewUser)
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Removes a partly created target account with the credentials stored in migrationPack. A
    ''' failure here is only appended to UnhandledExceptions.txt, so it never hides the exception
    ''' being rethrown by the caller.
    ''' </summary>
    Private Sub DoCleanUp(ByVal NewUser As MsolUser)
        Try
            If NewUser IsNot Nothing Then
                Ellerix365Proxy.RemoveMsolUser(migrationPack.TargetOffice365Info.Office365UserName, migrationPack.TargetOffice365Info.Office365Password, NewUser.ID)
            End If
        Catch ex As Exception
            ' Each entry has a sortable timestamp, the process name, the message and the stack
            ' trace, with "Ellerix" replaced by "Application" case-insensitively. It is followed
            ' by a blank line.
            System.IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - Current Method: FrmMig.CreateNewOffice365ServiceAccount" & vbNewLine & vbTab & ex.Message & vbNewLine & Replace(ex.StackTrace, "Ellerix", "Application", 1, -1, CompareMethod.Text) & vbNewLine & vbNewLine)
        End Try
    End Sub
    ''' <summary>
    ''' Removes a partly created source account; a failure is logged to the same file and otherwise
    ''' ignored.
    ''' </summary>
    Private Sub DoSourceCleanUp(ByVal NewUser As MsolUser)
        Try
            If NewUser IsNot Nothing Then
                Ellerix365Proxy.RemoveMsolUser(migrationPack.SourceOffice365Info.Office365UserName, migrationPack.SourceOffice365Info.Office365Password, NewUser.ID)
            End If
        Catch ex As Exception
            System.IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - Current Method: FrmMig.CreateNewOffice365ServiceAccount" & vbNewLine & vbTab & ex.Message & vbNewLine & Replace(ex.StackTrace, "Ellerix", "Application", 1, -1, CompareMethod.Text) & vbNewLine & vbNewLine)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when a console process is found whose main window title contains " :: ". A
    ''' console that is running but has no such title does not count.
    ''' </summary>
    Private Function DoCheckForRunningConsole() As Boolean
        'Last method wasn't going to fly.
        'this one deffo will!
        Dim _answer As Boolean = False

        'Get all running processes...
        Dim _all_process() As Process = Process.GetProcesses()

        ' The helper's short name of MigConsole.exe, with its extension removed, is matched
        ' alongside "migconsole". An empty result falls back to "MigConsole".
        Dim _exe As String = HelperClass.GetShortName(System.AppDomain.CurrentDomain.SetupInformation.ApplicationBase & "MigConsole.exe")
        If _exe = "" Then
            _exe = "MigConsole"
        Else
            _exe = System.IO.Path.GetFileNameWithoutExtension(_exe)
        End If


        If _all_process IsNot Nothing AndAlso IsArray(_all_process) Then
            For Each _p As Process In _all_process
                With _p
                    If .ProcessName.Equals("migconsole", StringComparison.OrdinalIgnoreCase) OrElse .ProcessName.Equals(_exe, StringComparison.OrdinalIgnoreCase) Then
                        'OK we have a win, there is migconsole running..
                        'cross-check if the console is actually doing anything..
                        If .MainWindowTitle.Contains(" :: ") Then
                            '"Mailbox Migration Manager Processing Engine 6.4 :: {0} to {1} :: {2}
                            _answer = True
                            ' The first qualifying process is enough, so the scan stops there.
                            Exit For
                        End If
                    End If
                End With
            Next
        End If

        Return _answer
    End Function

#Region "Office 365 Stuff"


#End Region

End Class
