' Event handlers for a migration form: managing CAS exclusions for the source and target sides,
' dry-run and script options, and a background worker that prepares an Office 365 tenant. The
' worker thread builds a fresh helper, collects tenant data, gathers dry-run users, makes sure a
' service security group and a 'jump' mailbox exist, and hands its results back as ReportProgress
' codes. ProgressChanged runs on the UI thread; it stores those results in migrationPack and form
' fields and sets or clears _office365UsersCollected. RunWorkerCompleted then reads that flag and
' the helper to show the final status. The two CAS handlers follow one pattern and differ only in
' credentials, environment, version and label.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports System.Threading
Imports ComponentFactory.Krypton.Toolkit
Imports Mapi.NET.Utils
Imports Ellerix.CommonClasses
Imports Ellerix.CommonClasses.SolutionSettingsManager
Imports Ellerix.Components
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon.ExceptionHandling
Imports Ellerix.TORRADORCommon.EllerixADHelperClass
Imports Ellerix.MSOL

Partial Public Class FormMigration
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "
#End Region



    Private Sub btnManageSourceCASExclusions_Click(sender As Object, e As EventArgs) Handles btnManageSourceCASExclusions.Click
        If Not frmCASSelector.ShowDialog(Me, LDAP.Common.GetDirectoryEntry(credsSourceAD.Server & ":" & CInt(credsSourceAD.Port), credsSourceAD.Domain & "\" & credsSourceAD.Username, credsSourceAD.Password, "/RootDSE"), migrationPack.MigrationType.SourceExchangeVersion) = DialogResult.Cancel Then
            ' The label is hidden first so that it only reappears if the settings re-read below
            ' still contain an exclusion.
            Me.lblSourceCASExclusionsExist.Hide()

            Using s As New SolutionSettings(migrationPack.SourceEnvironment.DomainController.GetDirObject(False))
                ' The settings are keyed by the running executable's ProductName, so this reads
                ' the current host's CAS container for this product only.
                Dim excludedContainer As SolutionSettings.CASLoadBalancingContainer = s.Products.Product(Process.GetCurrentProcess.MainModule.FileVersionInfo.ProductName).ThisHost.CASContainer
                Dim excludedCasEntries As IEnumerator(Of SolutionSettings.CASLoadBalancedEntry)
                Try
                    ' The enumerator starts out as Nothing, so if Where or GetEnumerator throws,
                    ' the Finally block skips Dispose.
                    excludedCasEntries = excludedContainer.AllCASs.Where(Function(cas) cas.Settings.Value("excluded") = Boolean.TrueString).GetEnumerator
                    While excludedCasEntries.MoveNext
                        If excludedCasEntries.Current.Settings.Value("excluded") = Boolean.TrueString Then
                            Me.lblSourceCASExclusionsExist.Show()
                            ' Exit Try leaves at the first excluded CAS found, and still runs the
                            ' Finally block that disposes the enumerator.
                            Exit Try
                        End If
                    End While
                Finally
                    If excludedCasEntries IsNot Nothing Then excludedCasEntries.Dispose()
                End Try
                ' Excluded certificate names count only when the version's enum text ends in 2013,
                ' 2016 or 2019. For example, a name ending in 2016 shows the label, while one
                ' ending in 2010 leaves it hidden unless a CAS was excluded above.
                If excludedContainer.CertificateNamesContainer.AllExcludedNames.Length <> 0 Then
                    If Regex.IsMatch(Me.migrationPack.MigrationType.SourceExchangeVersion.ToString, "201[369]$") Then
                        Me.lblSourceCASExclusionsExist.Show()
                    End If
                End If
            End Using

        End If
    End Sub
    ''' <summary>
    ''' Mirror of the source handler, using the target AD credentials, target environment, target
    ''' Exchange version and target label.
    ''' </summary>
    Private Sub btnManageTargetCASExclusions_Click(sender As Object, e As EventArgs) Handles btnManageTargetCASExclusions.Click
        If Not frmCASSelector.ShowDialog(Me, LDAP.Common.GetDirectoryEntry(credsTargetAD.Server & ":" & CInt(credsTargetAD.Port), credsTargetAD.Domain & "\" & credsTargetAD.Username, credsTargetAD.Password, "/RootDSE"), migrationPack.MigrationType.TargetExchangeVersion) = DialogResult.Cancel Then
            Me.lblTargetCASExclusionsExist.Hide()
            Using s As New SolutionSettings(migrationPack.TargetEnvironment.DomainController.GetDirObject(False))
                Dim excludedContainer As SolutionSettings.CASLoadBalancingContainer = s.Products.Product(Process.GetCurrentProcess.MainModule.FileVersionInfo.ProductName).ThisHost.CASContainer
                Dim excludedCasEntries As IEnumerator(Of SolutionSettings.CASLoadBalancedEntry)
                Try
                    excludedCasEntries = excludedContainer.AllCASs.Where(Function(cas) cas.Settings.Value("excluded") = Boolean.TrueString).GetEnumerator
                    While excludedCasEntries.MoveNext
                        If excludedCasEntries.Current.Settings.Value("excluded") = Boolean.TrueString Then
                            Me.lblTargetCASExclusionsExist.Show()
                            Exit Try
                        End If
                    End While
                Finally
                    If excludedCasEntries IsNot Nothing Then excludedCasEntries.Dispose()
                End Try
                If excludedContainer.CertificateNamesContainer.AllExcludedNames.Length <> 0 Then
                    If Regex.IsMatch(Me.migrationPack.MigrationType.TargetExchangeVersion.ToString, "201[369]$") Then
                        Me.lblTargetCASExclusionsExist.Show()
                    End If
                End If
            End Using
        End If
    End Sub
    Private Sub lblcurrentTask_TextChanged(sender As Object, e As EventArgs) Handles lblcurrentTask.TextChanged
        ' Forces an immediate repaint so the new task text appears even while the UI thread is
        ' busy.
        Me.Refresh()
    End Sub
    Private Sub btnStartMigration_Click(sender As Object, e As EventArgs) Handles btnStartMigration.Click

        Utils.Uninitialize(True)
        ' The flag is set before StartMigrationConsole runs, so that call already sees the
        ' connection results as reviewed.
        Me.connectingResultsReviewed = True
        Me.StartMigrationConsole(False)

    End Sub
    Private Sub btnCancelTests_Click(sender As Object, e As EventArgs) Handles btnCancelTests.Click
        If KryptonMessageBox.Show(Me, "If you cancel the tests they will have to be run again from the beginning.  Are you sure you want to cancel? " & vbCrLf & vbCrLf & "Also, it may take a minute or so for the thread to finish, especially if a server is down. You'll be able to move back or next after the thread exits.", "Confirm Cancel", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            ' This handler only raises the flag; the running tests are not stopped here. Disabling
            ' the button keeps the request from being made twice.
            Me.cancelMapiTests = True
            Me.btnCancelTests.Text = "Cancel Requested"
            Me.btnCancelTests.Enabled = False
        End If
    End Sub
    Private Sub UltraFormattedLinkLabel1_LinkClicked(sender As Object, e As Infragistics.Win.FormattedLinkLabel.LinkClickedEventArgs) Handles UltraFormattedLinkLabel1.LinkClicked
        Try
            Process.Start("http://download.example/docs/profilemanager.pdf")
        Catch ex As Exception

        End Try

    End Sub
    Private Sub chkDryRun_Click(sender As Object, e As EventArgs) Handles chkDryRun.Click
        ' In VB, comparing a String with Nothing treats Nothing as an empty string, so this test
        ' means "the trimmed path is non-empty". A blank or whitespace-only path lets Dry Run stay
        ' checked.
        If chkUseSettingsFile.Checked AndAlso txtSettingsFileLocation.Text.Trim <> Nothing Then
            MsgBox("You cannot use a settings file and also enable Dry Run Mode (DRM) as this could cause potential problems with settings compatibility. In order to use DRM you must clear the Use settings file option on the first screen.")
            Me.chkDryRun.Checked = False
        End If
    End Sub
    Private Sub lblClearPostMailboxScriptValues_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lblClearPostMailboxScriptValues.LinkClicked
        ' Clears every post-mailbox script field and unchecks both the run and wait options, so no
        ' partial configuration is left behind.
        Me.txtPostScriptEngine.OptionValue = String.Empty
        Me.txtPostScriptFile.OptionValue = String.Empty
        Me.txtPostScriptParameters.OptionValue = String.Empty
        Me.chkWaitforPostScript.Checked = False
        Me.chkRunPostScript.Checked = False
    End Sub
    Private Sub lblClearPreMailboxScriptValues_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lblClearPreMailboxScriptValues.LinkClicked
        Me.txtPreScriptEngine.OptionValue = String.Empty
        Me.txtPreScriptFile.OptionValue = String.Empty
        Me.txtPreScriptParameters.OptionValue = String.Empty
        Me.chkWaitForPreScripting.Checked = False
        Me.chkRunPreScript.Checked = False
    End Sub
    Private Sub lblClearPreBatchScriptValues_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lblClearPreBatchScriptValues.LinkClicked
        ' The pre-batch script has no wait option, so only its three fields and the run checkbox
        ' are reset.
        Me.txtprebatchscriptEngine.OptionValue = String.Empty
        Me.txtprebatchScriptParameters.OptionValue = String.Empty
        Me.txtprebatchscriptScriptFile.OptionValue = String.Empty
        Me.chkrunprebatchscript.Checked = False
    End Sub
    Private Sub butprebatchscriptfile_Click(sender As Object, e As EventArgs) Handles butprebatchscriptfile.Click
        Dim scriptFile As String = GetFileNameFromOpenFileDialog()
        If scriptFile IsNot Nothing AndAlso scriptFile <> String.Empty Then
            ' The extension is taken from the last dot in the whole path and includes the dot.
            ' "run.ps1" gives ".ps1", a name with no dot gives an empty string, and
            ' "C:\dir.v2\script" gives ".v2\script". Any of these passes the check below.
            Dim ext As String = If(scriptFile.LastIndexOf(".") >= 0, scriptFile.Substring(scriptFile.LastIndexOf(".")), String.Empty)
            ' Document-type extensions are rejected, compared case-insensitively through ToUpper.
            ' Every other extension is accepted.
            If ext.ToUpper().Equals(".DOC") Or
               ext.ToUpper().Equals(".XLS") Or
               ext.ToUpper().Equals(".PPT") Or
               ext.ToUpper().Equals(".PDF") Or
               ext.ToUpper().Equals(".XML") Or
                ext.ToUpper().Equals(".WP") Or
               ext.ToUpper().Equals(".MDB") Or
               ext.ToUpper().Equals(".MPP") Then
                MessageBox.Show("Selected file is not in supported format", "Invalid file format",
                    MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                ' The file is stored before the engine lookup, so if FindExecutable throws, the
                ' file path stays set while the engine field is left unchanged.
                Me.txtprebatchscriptScriptFile.OptionValue = scriptFile
                Dim associatedApp As String
                Try
                    associatedApp = NativeMethods.FindExecutable(scriptFile)
                Catch ex As TorradorException
                    MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End Try
                ' A Nothing result also compares equal to String.Empty here. In that case the
                ' engine field and the run checkbox keep their previous values.
                If associatedApp <> String.Empty Then
                    Dim enginePath As String = associatedApp
                    ' The last character of the associated-application string is dropped before
                    ' the path is validated.
                    enginePath = enginePath.Remove(enginePath.Length - 1, 1)
                    If HelperClass.IsPathValid(enginePath) Then
                        Me.txtprebatchscriptEngine.OptionValue = enginePath
                        Me.chkrunprebatchscript.Checked = True
                        Me.chkrunprebatchscript.Enabled = True
                    Else
                        MessageBox.Show(EnumAndConstant.UnableToFindScriptApplication, "Unable to find script engine",
                                    MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ' When the associated path fails validation, the engine box is enabled so
                        ' the user can type the engine in by hand.
                        Me.txtprebatchscriptEngine.Enabled = True
                    End If
                End If
            End If
        End If
    End Sub

#Region "Office 365 worker"
    Private Sub BgwOffice365UserCollection_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BgwOffice365UserCollection.DoWork
        Office365DataStartTime = DateTime.Now
        ' A thread's Name can be set only once, and a pooled worker thread may already carry a
        ' name from an earlier run. Assigning it again would throw, hence the check.
        If Thread.CurrentThread.Name Is Nothing Then
            Thread.CurrentThread.Name = "Office365_DataCollection"
        End If
        ' With Option Strict Off, the Object sender is converted implicitly to the
        ' BackgroundWorker parameter.
        DoTargetOffice365TenantCollection(sender, credsTargetOffice365.Account, credsTargetOffice365.Password)
    End Sub
    ''' <summary>
    ''' Runs on the worker thread and reports through codes that ProgressChanged handles: 1 start, 2
    ''' status text, 44 tenant data in, 40 jump mailbox, 999 error. Any exception ends the sequence
    ''' at code 999, so a failure in the group or mailbox steps still marks collection as failed.
    ''' </summary>
    Private Sub DoTargetOffice365TenantCollection(ByVal bgw As System.ComponentModel.BackgroundWorker, ByVal UserName As String, ByVal Password As String)
        Dim jumpMailbox As MsolUser
        bgw.ReportProgress(1)
        Try
            ' Any previous helper has its proxies shut down before it is replaced, so each run
            ' starts from a new helper and a new tenant collection.
            If _Office365Helper IsNot Nothing Then
                _Office365Helper.ShutdownProxys()
                _Office365Helper = Nothing
            End If

            _Office365Helper = New Office365Helper(UserName, Password, True)
            _Office365Helper.DoTenantCollection()
            ' Once tenant data is in, code 44 sets the flag on the UI thread. Any later failure in
            ' this method clears it again, in the Catch block and in the 999 handler.
            bgw.ReportProgress(44)
            bgw.ReportProgress(2, "Scanning for Dry Run Users..")
            Me.FindOffice365DryRunUsers()
            bgw.ReportProgress(2, "Checking Office 365 Security")
            DoOffice365SecurityGroup(bgw, UserName, Password)
            bgw.ReportProgress(2, "Scanning for Ellerix 'jump' mailbox.")
            jumpMailbox = Nothing
            ' The search may return users whose names are close but not equal, so only an exact
            ' DisplayName match below is used. A Nothing result is treated as an empty list.
            Dim jumpMailboxCandidates As List(Of MsolUser) = _Office365Helper.FindUserBasedOnDisplayName(EnumAndConstant.Office365JumpMailboxDisplayName)
            If jumpMailboxCandidates Is Nothing Then jumpMailboxCandidates = New List(Of MsolUser)
            If jumpMailboxCandidates.Count <> 0 Then
                For Each user As MsolUser In jumpMailboxCandidates
                    If user.DisplayName = EnumAndConstant.Office365JumpMailboxDisplayName Then
                        ' The mailbox needs a license before it can be used. The message box and
                        ' the SKU picker must run on the UI thread, which is why Invoke is used.
                        If user.AssignedLicenses.Count = 0 Then
                            'Need to assign a license to the user
                            Me.Invoke(New System.Action(Sub()
                                                            KryptonMessageBox.Show(Me.FindForm(), String.Format("The migration process requires a single Ellerix mailbox to exist in Office 365.{0}This mailbox is created and managed by the Ellerix migration tools.{1}After clicking OK, you will be presented with a list of possible licenses that can be assigned to the Ellerix account to give it a mailbox.{2}Note that the license selected must allow for MAPI connections - K1/F1/G1 license types will not work.", vbCrLf, vbCrLf, vbCrLf), "Ellerix System Mailbox", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                        End Sub))
                            ' Invoke returns Object; Option Strict Off turns it into a String
                            ' implicitly.
                            Dim sku As String = Me.Invoke(New Func(Of String)(AddressOf GetOffice365SKUforAssignemnt))
                            If String.IsNullOrEmpty(sku) Then
                                ' Answering No stops the whole collection, through the Catch block
                                ' and code 999. Answering Yes carries on to the enable call with
                                ' the empty SKU.
                                If Me.Invoke(New Func(Of DialogResult)(Function() KryptonMessageBox.Show(Me.FindForm(), "The Ellerix 'jump' mailbox requires an Exchange Online license.  Migrations cannot continue without this critical resource.", "Ellerix Mailbox License", MessageBoxButtons.YesNo, MessageBoxIcon.Warning))) = Windows.Forms.DialogResult.No Then
                                    Throw New ApplicationException("Missing Ellerix mailbox license assignment")
                                End If
                            End If
                            Ellerix365Proxy.EnableMsOlMailbox(migrationPack.TargetOffice365Info.Office365UserName, migrationPack.TargetOffice365Info.Office365Password, user.UserPrincipalName, sku, "US")
                        End If
                        jumpMailbox = user
                        ' The password is derived from the target org GUID, so a malformed OrgGUID
                        ' string makes New Guid throw, which ends at code 999.
                        Ellerix365Proxy.SetMsolUserPassword(migrationPack.TargetOffice365Info.Office365UserName, migrationPack.TargetOffice365Info.Office365Password, user.ID, PowershellProxyInstance.Office365CalculatedPassword(New Guid(migrationPack.TargetEnvironment.ExchangeOrgInfo.OrgGUID)), False)
                        Dim opts As New Dictionary(Of String, Object)
                        opts.Add("PasswordPolicies", "DisablePasswordExpiration")
                        opts.Add("AccountEnabled:$true", Nothing)
                        Ellerix365Proxy.SetMsolUser(migrationPack.TargetOffice365Info.Office365UserName, migrationPack.TargetOffice365Info.Office365Password, user.UserPrincipalName, opts, True)
                        ' Only the first exact match is used; any later users with the same name
                        ' are ignored.
                        Exit For
                    End If
                Next
            End If
            ' The mailbox is created when the search returned no users, or when users came back but
            ' none matched exactly.
            If jumpMailbox Is Nothing Then
                bgw.ReportProgress(2, "Creating Ellerix 'jump' mailbox.")
                jumpMailbox = CreateOffice365ServiceAccount_JumpMailbox()
            End If
            ' Code 40 makes ProgressChanged store the mailbox in migrationPack, on the UI thread.
            bgw.ReportProgress(40, jumpMailbox)
        Catch ex As Exception
            _office365UsersCollected = False
            bgw.ReportProgress(999, ex.ToString)
        End Try
    End Sub

    Private Sub BgwOffice365UserCollection_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles BgwOffice365UserCollection.ProgressChanged
        ' Runs on the UI thread, so the shared fields and migrationPack are only written here and
        ' not from the worker thread.
        Select Case e.ProgressPercentage
            Case 40
                migrationPack.TargetOffice365Info.JumpMailbox.JumpMailbox = CType(e.UserState, MsolUser)
            Case 41
                migrationPack.TargetOffice365Info.Office365SecurityGroup.Group = CType(e.UserState, Office365ExchangeGroup)
            Case 42
                _office365Domains = CType(e.UserState, List(Of MSOLDomain))
            Case 44
                _office365UsersCollected = True
            Case 999
                MsgBox("Error collecting data from Office 365. The error was: " & e.UserState.ToString)
                _office365UsersCollected = False
            Case 2
                lblO365Status.Text = "Office 365 data collection running - " & e.UserState.ToString
            Case 1
                Me.picCloudAni.Visible = True
                ' Code 1 clears the flag at the start of every run, so a stale success from an
                ' earlier run cannot survive a failed run.
                _office365UsersCollected = False
                lblO365Status.Text = "Office 365 data collection running.."
                lblO365Status.Values.ExtraText = String.Empty
                lblO365Status.Visible = True
        End Select
    End Sub
    ''' <summary>
    ''' Finds the service security group by exact display name. If the lookup returns Nothing or no
    ''' exact match, it creates the group, hides it from address lists through its LegacyExchangeDN,
    ''' and reports it with code 41.
    ''' </summary>
    Private Sub DoOffice365SecurityGroup(ByVal bgw As System.ComponentModel.BackgroundWorker, ByVal UserName As String, ByVal Password As String)
        Dim found As Boolean = False
        Dim securityGroup As List(Of Office365ExchangeGroup) = Ellerix365Proxy.GetExchangeGroup(UserName, Password, String.Empty, EnumAndConstant.Office365ServiceAccountGroupDisplayName, True)
        If Not securityGroup Is Nothing Then 'Null means we can just create a new group
            For Each g As Office365ExchangeGroup In securityGroup
                If g.DisplayName = EnumAndConstant.Office365ServiceAccountGroupDisplayName Then
                    found = True
                    bgw.ReportProgress(41, g)
                    Exit For
                End If
            Next
            If found Then Exit Sub 'We've found the group and everything is swell.
        End If
        Dim newGroup As Office365ExchangeGroup = Ellerix365Proxy.NewDistributionGroup(UserName, Password, EnumAndConstant.Office365ServiceAccountGroupDisplayName,
                                                         EnumAndConstant.Office365ServiceAccountGroupUserName, EnumAndConstant.Office365ServiceAccountGroupDisplayName,
                                                         NewGroupType.Security)
        ' Waits one second between creating the group and updating it.
        Threading.Thread.Sleep(1000)
        Dim opt As New Dictionary(Of String, Object)
        opt.Add("HiddenFromAddressListsEnabled", True)
        If newGroup IsNot Nothing Then
            Ellerix365Proxy.SetDistributionGroup(UserName, Password, newGroup.LegacyExchangeDN, opt)
            bgw.ReportProgress(41, newGroup)
        Else
            ' The exception reaches the caller's Catch block, which reports code 999.
            Throw New Exception("Error creating required Security Group needed to support Office 365 based migration. No specific error is available. Please try again.")
        End If
    End Sub

    Private Sub BgwOffice365UserCollection_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BgwOffice365UserCollection.RunWorkerCompleted
        lblO365Status.Visible = True
        Me.picCloudAni.Visible = False
        ' The flag reflects the codes handled in ProgressChanged: 44 sets it, while 1 and 999
        ' clear it. The helper's collection date, duration and user count are read only on
        ' success.
        If _office365UsersCollected Then
            lblO365Status.Text = "Office 365 Data Last Collected " & _Office365Helper.DateDataCollected.ToString & " (" & _Office365Helper.DataCollectionTime.ToString & ") - Click to refresh"
            lblO365Status.Values.ExtraText = "(MSOL Users: " & _Office365Helper.MSOLUserCount.ToString & ")"
            ProcessOffice365DryRunUsers()
            ' The user count is written again after ProcessOffice365DryRunUsers, so the label
            ' shows the count as read after that call.
            lblO365Status.Values.ExtraText = "(MSOL Users: " & _Office365Helper.MSOLUserCount.ToString & ")"
        Else
            lblO365Status.Text = "Office 365 Data Collection Error - Click to Try Again"
            lblO365Status.Values.ExtraText = String.Empty
        End If
    End Sub
    ''' <summary>
    ''' Called from the worker thread. It rebuilds the shared DryRunUsers list in place, or creates
    ''' it if it does not exist yet.
    ''' </summary>
    Private Sub FindOffice365DryRunUsers()
        If DryRunUsers Is Nothing Then
            DryRunUsers = New List(Of EllerixADHelper.DryRunUser)
        Else
            DryRunUsers.Clear()
        End If
        For Each u As MsolUser In _Office365Helper.FindDryRunUsers
            ' Both the display name and the UPN must start with "DRU_". A user with only one of
            ' them prefixed is skipped.
            If u.DisplayName.StartsWith("DRU_") AndAlso u.UserPrincipalName.StartsWith("DRU_") Then
                Dim newDRU As New EllerixADHelper.DryRunUser
                newDRU.Dn = u.ID
                ' HostName is set to this computer's name only when the display name contains this
                ' workstation's GUID; other dry-run users get an empty HostName. IIf evaluates
                ' both branches either way.
                newDRU.HostName = CStr(IIf(u.DisplayName.Contains(Me.migrationPack.WorkstationGuid.ToString), My.Computer.Name, String.Empty))
                newDRU.Name = u.DisplayName
                newDRU.Tag = u
                newDRU.O365UserID = u.ID
                DryRunUsers.Add(newDRU)
            End If
        Next
    End Sub

#End Region

End Class
