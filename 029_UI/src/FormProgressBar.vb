Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.EnumAndConstant
Imports Ellerix.TORRADORCommon.EllerixADHelperClass
Imports Ellerix.TORRADORCommon.EllerixADHelperClass.EllerixADHelper
Imports Ellerix.AutoDiscoverHelper.AdConnectionHelper
Imports System.DirectoryServices
Imports Ellerix.ExchangeDelegatesProcessor
Imports Infragistics.Win.UltraWinListView
Imports System.Data
Imports UI.CliXml

Imports Ellerix.AutoDiscoverHelper
Imports System.IO
Imports System.Collections.Generic
Imports Ellerix.CommonClasses.LDAP
Imports Ellerix.TORRADORCommon.ExceptionHandling
Imports System.Text.RegularExpressions
Imports System.ComponentModel
Imports Ellerix.MSOL
Imports System.Linq
Imports ComponentFactory.Krypton.Toolkit
''' <summary>
''' Progress dialog that runs one of three BackgroundWorker jobs, chosen by ActionToPerform:
''' matching source accounts to target accounts, creating target users in Active Directory or Office
''' 365, or purging dry-run users. The caller sets the environments, selections and options through
''' the properties before showing the form. Load starts the matching worker, and each worker's
''' ProgressChanged handler turns string tags into label and bar updates. Results are written back
''' into the shared MigrationSelection objects, so the caller reads them after the dialog closes.
''' </summary>
Public Class FormProgressBar

#Region "Declarations"
    ''' <summary>
    ''' Set by the Cancel button and by the closing prompt, then read by every RunWorkerCompleted
    ''' handler to choose the "canceled" text. Each handler resets it to False, so a later run does
    ''' not inherit the state.
    ''' </summary>
    Private _UserCanceled As Boolean = False
    Private oThread As Threading.Thread = Nothing
    Private unMatchedUsers As MigrationSelections = Nothing

    Private totalUnmatchUsersForUserCreationProcess As Integer = 0
    ''' <summary>
    ''' Plain-text log in the application folder. The user-creation job appends to it, StartAutoScan
    ''' rewrites it, and the View log button opens it in Notepad.
    ''' </summary>
    Private logFilePath As String = Application.StartupPath & "\UserCreationLog.txt"
    ''' <summary>
    ''' Tab-separated file of created Office 365 accounts. The header row is written only when the
    ''' file does not yet exist, so rows from successive runs pile up under one header.
    ''' </summary>
    Private O365UserCreateLogFilePath As String = Application.StartupPath & "\New_Created_Office365_Users.tab"

    ''' <summary>
    ''' List view items picked by the user. The creation job reads each item's Tag as a
    ''' MigrationSelection, and StartAutoScan reads its "DN" subitem as a key into SourceAccounts.
    ''' </summary>
    Private oUnmatchedRecipients As UltraListViewSelectedItemsCollection
    ''' <summary>
    ''' The auto-scan worker walks this by index and changes each entry in place (Matched,
    ''' TargetRecipient, MailboxMergeState), which is how the caller sees the match results.
    ''' </summary>
    Private oSourceAccounts As MigrationSelections
    Private oTargetCredentials As ADEnvironment
    Private oSourceCredentials As ADEnvironment
    Private oTargetContainer As String
    ''' <summary>
    ''' Chooses which worker Load starts and which worker the cancel and close paths stop. None and
    ''' ImportCsv start nothing and never prompt.
    ''' </summary>
    Private oActionToPerform As RequiredOperation
    Private _MigrationType As MigrationType.ExchangeVersion
    ''' <summary>
    ''' Passed to MatchUser as the search root during scans. The user-creation job passes an empty
    ''' string instead.
    ''' </summary>
    Private _SearchRoot As String = String.Empty
    Private _DryRunUsers As List(Of EllerixADHelper.DryRunUser) = Nothing
    ''' <summary>
    ''' When True, the scan skips the cached match file, and user creation adds the DRU_ prefix,
    ''' sets no alternate email and writes no password log row.
    ''' </summary>
    Private _isdryrun As Boolean

    ''' <summary>
    ''' Passed to CreateUser2 for AD creation and picks the "placeholder users" caption in Load.
    ''' </summary>
    Private _IsIntraOrgBased As Boolean
    Private _IsOffice365 As Boolean = False
    Private _WorkstationGUID As Guid
    ''' <summary>
    ''' LDAP attribute searched for the "O365OID:" value during Office 365 matching. The constructor
    ''' replaces this default with the configured value.
    ''' </summary>
    Private _ObjectIDSourceLDAPAttributeName As String = "proxyAddresses"

    Private _office365UserName As String
    Private _Office365Password As String
    ''' <summary>
    ''' Supplies the UPN domain, country code and password choices for Office 365 creation. When it
    ''' is Nothing, each user's creation throws inside its Try and is counted as a failure.
    ''' </summary>
    Private _office365UserCreateOptions As Office365UserCreateOptions = Nothing
    ''' <summary>
    ''' In the Office 365 match path, True means a user counts as matched only when a mailbox is
    ''' found for it. The value is also passed through to MatchUser.
    ''' </summary>
    Private _DataOnlyMode As Boolean = False
    ''' <summary>
    ''' Filled only by the Office 365 purge path and created on the first success. It stays Nothing
    ''' when nothing was purged.
    ''' </summary>
    Private _Office365DryRunPurgeSuccess As List(Of EllerixADHelper.DryRunUser) = Nothing

    ''' <summary>
    ''' Used for every Office 365 lookup, creation and removal. It must be set before any job runs
    ''' with IsOffice365 True.
    ''' </summary>
    Private _Office365Helper As Office365Helper = Nothing
    ''' <summary>
    ''' When True, FormClosing neither prompts nor cancels a running worker, so the form can close
    ''' in the middle of a job.
    ''' </summary>
    Private _DontPromptClose As Boolean = False
    Friend _Office365Helper_Source As Office365Helper

    ''' <summary>
    ''' Guards each RunWorkerAsync call in Load, so a worker is started at most once for the life of
    ''' this form instance.
    ''' </summary>
    Private ProgressRunOnce As Boolean = False
#End Region


    Public Property DataOnlyMode As Boolean
        Get
            Return _DataOnlyMode
        End Get
        Set(value As Boolean)
            _DataOnlyMode = value
        End Set
    End Property
    Public Property DontPromptClose As Boolean
        Get
            Return _DontPromptClose
        End Get
        Set(value As Boolean)
            _DontPromptClose = value
        End Set
    End Property
    Public Property Office365Helper() As Office365Helper
        Get
            Return _Office365Helper
        End Get
        Set(ByVal value As Office365Helper)
            _Office365Helper = value
        End Set
    End Property
    Public Property WorkstationGUID As Guid
        Get
            Return _WorkstationGUID
        End Get
        Set(value As Guid)
            _WorkstationGUID = value
        End Set
    End Property

    ''' <summary>
    ''' Read-only for callers, because only the purge worker fills this list.
    ''' </summary>
    Public ReadOnly Property Office365DryRunPurgeSuccess() As List(Of EllerixADHelper.DryRunUser)
        Get
            Return _Office365DryRunPurgeSuccess
        End Get
    End Property

    Public Property Office365UserCreateOptions() As Office365UserCreateOptions
        Get
            Return _office365UserCreateOptions
        End Get
        Set(ByVal value As Office365UserCreateOptions)
            _office365UserCreateOptions = value
        End Set
    End Property

    Public Property Office365UserName() As String
        Get
            Return _office365UserName
        End Get
        Set(ByVal value As String)
            _office365UserName = value
        End Set
    End Property
    Public Property Office365Password() As String
        Get
            Return _Office365Password
        End Get
        Set(ByVal value As String)
            _Office365Password = value
        End Set
    End Property

    ''' <summary>
    ''' An ordinary read/write property despite its name; Load and both creation paths read it back.
    ''' </summary>
    Public Property SetIntraOrgState() As Boolean
        Get
            Return _IsIntraOrgBased
        End Get
        Set(ByVal value As Boolean)
            _IsIntraOrgBased = value
        End Set
    End Property

    Public Property IsOffice365() As Boolean
        Get
            Return _IsOffice365
        End Get
        Set(ByVal value As Boolean)
            _IsOffice365 = value
        End Set
    End Property
    ''' <summary>
    ''' An ordinary read/write property despite its name. It is read by the scan, creation and
    ''' completion code, each in the way described at _isdryrun.
    ''' </summary>
    Public Property SetDryRunState() As Boolean
        Get
            Return _isdryrun
        End Get
        Set(ByVal value As Boolean)
            _isdryrun = value
        End Set
    End Property

    ''' <summary>
    ''' Users that the purge job deletes. In AD mode each Dn is bound as a target LDAP path; in
    ''' Office 365 mode it is handed to the Office 365 helper's removal calls.
    ''' </summary>
    Public Property DryRunUsers() As List(Of EllerixADHelper.DryRunUser)
        Get
            Return _DryRunUsers
        End Get
        Set(ByVal value As List(Of EllerixADHelper.DryRunUser))
            _DryRunUsers = value
        End Set
    End Property

    Public Property MigrationType() As MigrationType.ExchangeVersion
        Get
            Return _MigrationType
        End Get
        Set(ByVal value As MigrationType.ExchangeVersion)
            _MigrationType = value
        End Set
    End Property
    Public Property SearchRoot() As String
        Get
            Return _SearchRoot
        End Get
        Set(ByVal value As String)
            _SearchRoot = value
        End Set
    End Property
    Public Property SourceEnvironment() As ADEnvironment
        Get
            Return oSourceCredentials
        End Get
        Set(ByVal value As ADEnvironment)
            oSourceCredentials = value
        End Set
    End Property
    ''' <summary>
    ''' Its Count sets the total and the bar maximum for user creation, and each item's Tag is the
    ''' selection to create.
    ''' </summary>
    Public Property UnmatchedRecipients() As UltraListViewSelectedItemsCollection
        Get
            Return oUnmatchedRecipients
        End Get
        Set(ByVal Value As UltraListViewSelectedItemsCollection)
            oUnmatchedRecipients = Value
        End Set
    End Property
    Public Property SourceAccounts() As MigrationSelections
        Get
            Return oSourceAccounts
        End Get
        Set(ByVal Value As MigrationSelections)
            oSourceAccounts = Value
        End Set
    End Property
    Public Property TargetEnvironment() As ADEnvironment
        Get
            Return oTargetCredentials
        End Get
        Set(ByVal value As ADEnvironment)
            oTargetCredentials = value
        End Set
    End Property
    Public Property TargetContainer() As String
        Get
            Return oTargetContainer
        End Get
        Set(ByVal value As String)
            oTargetContainer = value
        End Set
    End Property
    Public Property ActionToPerform() As RequiredOperation
        Get
            Return oActionToPerform
        End Get
        Set(ByVal value As RequiredOperation)
            oActionToPerform = value
        End Set
    End Property
    ''' <summary>
    ''' PurgeDryRunUser and CreateUsers each map to their own worker, and AutoScan maps to
    ''' BackgroundWorker1.
    ''' </summary>
    Public Enum RequiredOperation
        None
        AutoScan
        ImportCsv
        CreateUsers
        PurgeDryRunUser
    End Enum

#Region "Methods"
    ''' <summary>
    ''' Matches only the selected recipients. It reads the existing log into memory, truncates the
    ''' file, writes this run's success lines, and then appends the old text. Example: old log "A",
    ''' new line "B" gives a file reading "B" then "A", so the newest entries come first.
    ''' </summary>
    Private Sub StartAutoScan(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs, ByVal totalUsers As Integer)
        Dim logCache As String = Nothing
        Dim logReader As StreamReader = Nothing
        Dim logWriter As StreamWriter = Nothing

        Try
            ' The False argument turns off byte-order-mark encoding detection. A missing or locked
            ' file raises an IOException subclass, which is reported, and the DialogResult is set
            ' to OK.
            logReader = New StreamReader(logFilePath, False)
            logCache = logReader.ReadToEnd()
            logReader.Close()
        Catch ex As IO.IOException
            MessageBox.Show(ex.Message, "File access error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Catch au As UnauthorizedAccessException
            MessageBox.Show("Please make sure that following logging file for user creation feature is not marked as read only. User creation feature requires this file for logging" & Environment.NewLine & logFilePath, "Unauthorized access on logging file", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End Try

        Try
            ' Opening with append False truncates the file. The text cached above is restored at
            ' the end of the loop.
            logWriter = New StreamWriter(logFilePath, False)
        Catch ex As IO.IOException
            MessageBox.Show(ex.Message, "File access error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Catch au As UnauthorizedAccessException
            MessageBox.Show("Please make sure that following logging file for user creation feature is not marked as read only. User creation feature requires this file for logging" & Environment.NewLine & logFilePath, "Unauthorized access on logging file", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End Try

        Try
            Dim objUserState As Object = Nothing
            Dim logMsg As String = String.Empty
            Dim bgWorker As System.ComponentModel.BackgroundWorker = DirectCast(sender, System.ComponentModel.BackgroundWorker)
            Dim i As Integer = 0
            Dim j As Integer = 0
            Dim sa As MigrationSelection
            Dim successCount As Integer = 0
            Dim failureCount As Integer = 0

            objUserState = "AUTOSCANTOTAL"
            ' ReportProgress's first argument arrives as ProgressPercentage, and the handlers use
            ' it as a plain count rather than a percentage.
            bgWorker.ReportProgress(totalUsers, objUserState)

            ' Ends when every selected item has been visited or cancellation is requested.
            ' Cancellation is checked only between items, so a MatchUser call in progress always
            ' finishes.
            Do Until j = Me.UnmatchedRecipients.Count Or bgWorker.CancellationPending
                ' The DN subitem is the key into SourceAccounts, so the list view and the
                ' selections must share the same DN values.
                sa = CType(SourceAccounts.Item(Me.UnmatchedRecipients.Item(j).SubItems("DN").Value), MigrationSelection)
                If sa.Matched = False Then
                    ' Version _4 passes True as MatchUser's fifth argument; every other version
                    ' passes False.
                    If MigrationType = Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion._4 Then
                        'test Exchange
                        EllerixADHelperClass.EllerixADHelper.MatchUser(_IsOffice365, Me.SourceEnvironment, Me.TargetEnvironment, sa, True, Nothing, _SearchRoot, Nothing, False)
                    Else
                        EllerixADHelperClass.EllerixADHelper.MatchUser(_IsOffice365, Me.SourceEnvironment, Me.TargetEnvironment, sa, False, Nothing, _SearchRoot, Nothing, False)
                    End If

                    If sa.Matched = True Then
                        successCount += 1
                        objUserState = "AUTOSCANSUCCESS"
                        bgWorker.ReportProgress(successCount, objUserState)
                        logMsg = "[" & DateTime.Now & "] '" & CType(sa.SourceRecipient, Ellerix.TORRADORCommon.DomainObjects.Recipient).DN & "' successfully matched"
                        logWriter.WriteLine(logMsg)
                        logWriter.Flush()
                    Else
                        failureCount += 1
                        objUserState = "AUTOSCANFAIL"
                        logMsg = "[" & DateTime.Now & "] Unable to match recipient '" & CType(sa.SourceRecipient, Ellerix.TORRADORCommon.DomainObjects.Recipient).DN & "' in target domain"
                        bgWorker.ReportProgress(failureCount, objUserState)
                    End If
                End If
                ' Sent after every selected item, including ones already matched, so the bar
                ' advances once per list entry.
                objUserState = "COUNTER"
                i = j
                bgWorker.ReportProgress(i, objUserState)
                j += 1
                Threading.Thread.Sleep(2)
            Loop
            ' Puts the previous log contents after this run's lines before closing the writer.
            logWriter.Write(logCache)
            logWriter.Close()
        Catch ex As Exception
            Throw ex

        End Try
    End Sub

    ''' <summary>
    ''' With prompting on and the operation's worker busy, Yes requests cancellation but still keeps
    ''' the form open. The user then closes it with OK once the completion handler enables that
    ''' button. No keeps the form open, and an idle worker lets the close go ahead.
    ''' </summary>
    Private Sub FormProgressBar_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not _DontPromptClose Then
            Select Case Me.ActionToPerform
                Case RequiredOperation.ImportCsv
                Case RequiredOperation.AutoScan
                    If BackgroundWorker1.IsBusy = True Then
                        Select Case MessageBox.Show("Are you sure you want to cancel?", "Cancel", MessageBoxButtons.YesNo)
                            Case MsgBoxResult.Yes
                                _UserCanceled = True
                                BackgroundWorker1.CancelAsync()
                                e.Cancel = True
                            Case MsgBoxResult.No
                                e.Cancel = True
                        End Select
                    End If
                Case RequiredOperation.CreateUsers
                    If bwCreateUsers.IsBusy = True Then
                        Select Case MessageBox.Show("Are you sure you want to cancel?", "Cancel", MessageBoxButtons.YesNo)
                            Case MsgBoxResult.Yes
                                _UserCanceled = True
                                bwCreateUsers.CancelAsync()
                                e.Cancel = True
                            Case MsgBoxResult.No
                                e.Cancel = True
                        End Select
                    End If
                Case RequiredOperation.PurgeDryRunUser
                    If bwPurgeUsers.IsBusy = True Then
                        Select Case MessageBox.Show("Are you sure you want to cancel?", "Cancel", MessageBoxButtons.YesNo)
                            Case MsgBoxResult.Yes
                                _UserCanceled = True
                                bwPurgeUsers.CancelAsync()
                                e.Cancel = True
                            Case MsgBoxResult.No
                                e.Cancel = True
                        End Select
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Sets the caption and zeroed counters for the chosen operation, then starts that operation's
    ''' worker once, guarded by ProgressRunOnce.
    ''' </summary>
    Private Sub FormProgressBar_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If My.Application.IsOem Then
            Me.Icon = My.Resources.NP_32x32
        End If

        butOk.Enabled = False
        butCancel.Enabled = True
        butCancel.Visible = True

        Select Case Me.ActionToPerform
            Case RequiredOperation.AutoScan
                UltraLabel2.Text = "Matching users..."
                ProgressBar1.Value = 0
                If ProgressRunOnce = False Then
                    ProgressRunOnce = True
                    BackgroundWorker1.RunWorkerAsync()
                End If
            Case RequiredOperation.ImportCsv
            Case RequiredOperation.CreateUsers
                ' Caption precedence is dry run, then intra-org placeholder, then Office 365, then
                ' plain user creation.
                If Me.SetDryRunState Then
                    UltraLabel2.Text = "Creating dry run users..."
                Else
                    If _IsIntraOrgBased Then
                        UltraLabel2.Text = "Creating placeholder users..."
                    Else
                        If Me.IsOffice365 Then
                            UltraLabel2.Text = "Creating Office 365 users..."
                        Else
                            UltraLabel2.Text = "Creating users..."
                        End If
                    End If
                End If
                ProgressBar1.Value = 0
                ' The zero counts are formatted from the shared format strings. The worker later
                ' overwrites them with its own text.
                lblFailure.Text = String.Format(ProgressBarUserFailureCount, 0)
                lblSuccess.Text = String.Format(ProgressBarUsersSuccessCount, 0)
                If ProgressRunOnce = False Then
                    ProgressRunOnce = True
                    bwCreateUsers.RunWorkerAsync()
                End If
            Case RequiredOperation.PurgeDryRunUser
                UltraLabel2.Text = "Purging dry run users..."
                ProgressBar1.Value = 0
                lblFailure.Text = String.Format(ProgressBarUserFailurePurge, 0)
                lblSuccess.Text = String.Format(ProgressBarUsersSuccessPurge, 0)
                If ProgressRunOnce = False Then
                    ProgressRunOnce = True
                    bwPurgeUsers.RunWorkerAsync()
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Yes hides Cancel and enables OK at once, before the worker actually stops. The worker stops
    ''' at its next CancellationPending check, and its completion handler then shows the canceled
    ''' text. Any exception here is swallowed.
    ''' </summary>
    Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click
        Try
            Select Case MessageBox.Show("Are you sure you want to cancel?", "Cancel", MessageBoxButtons.YesNo)
                Case MsgBoxResult.Yes
                    butCancel.Enabled = False
                    butCancel.Visible = False
                    butOk.Enabled = True
                    Select Case Me.ActionToPerform
                        Case RequiredOperation.AutoScan
                            If BackgroundWorker1.IsBusy = True Then
                                _UserCanceled = True
                                BackgroundWorker1.CancelAsync()
                            End If
                        Case RequiredOperation.CreateUsers
                            If bwCreateUsers.IsBusy = True Then
                                _UserCanceled = True
                                bwCreateUsers.CancelAsync()
                            End If
                        Case RequiredOperation.PurgeDryRunUser
                            If bwPurgeUsers.IsBusy = True Then
                                _UserCanceled = True
                                bwPurgeUsers.CancelAsync()
                            End If
                    End Select
                Case MsgBoxResult.No
            End Select
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Setting DialogResult ends a ShowDialog call, and Hide also covers a modeless Show.
    ''' </summary>
    Private Sub butOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOk.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub


#Region "Auto -Scan Background worker"

#Region "Auto Scan backgroundworker --events"
    ''' <summary>
    ''' Matches every not-yet-matched source account. It tries a cached match file first, then
    ''' either the AD helper's MatchUser or a direct Office 365 lookup, and reports success, failure
    ''' and COUNTER tags to BackgroundWorker1_ProgressChanged.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Try
            Dim objUserState As Object = Nothing
            Dim bgWorker As System.ComponentModel.BackgroundWorker = DirectCast(sender, System.ComponentModel.BackgroundWorker)
            Dim i As Integer = 0
            Dim j As Integer = 0
            Threading.Interlocked.Exchange(i, j)
            Dim sa As MigrationSelection
            Dim successCount As Integer = 0
            Dim failureCount As Integer = 0
            Dim totalMatchableUsers As Integer = 0

            ' The bar maximum equals the number of unmatched accounts because only those emit
            ' COUNTER below. Example: 10 accounts with 3 already matched give a maximum of 7, and
            ' 7 COUNTER reports fill the bar.
            For Each sr As MigrationSelection In SourceAccounts
                If sr.Matched = False Then
                    totalMatchableUsers += 1
                End If
            Next

            ' Two reports are needed: AUTOSCANTOTAL only sets the total label, while
            ' PROGRESSBARMAXIMUM zeroes the bar and sets its maximum.
            objUserState = "AUTOSCANTOTAL"
            bgWorker.ReportProgress(totalMatchableUsers, objUserState)
            objUserState = "PROGRESSBARMAXIMUM"
            bgWorker.ReportProgress(totalMatchableUsers, objUserState)


            Dim successFallBackQuery As Boolean = False
            Dim fileDs As DataSet = Nothing
            ' The cached match file is consulted only on real runs. Dry runs always match live.
            If Me.SetDryRunState = False Then
                Try
                    ' Application.CommonAppDataPath ends in company, product and version folders.
                    ' The two GetDirectoryName calls drop the last two of these, so the file sits
                    ' in MatchUserData under the company folder and is named after the source
                    ' organisation GUID.
                    Dim savedFile As String = Path.GetDirectoryName(Path.GetDirectoryName(Application.CommonAppDataPath)) & "\MatchUserData\" & Me.SourceEnvironment.ExchangeOrgInfo.OrgGUID & ".xml"
                    If File.Exists(savedFile) Then
                        fileDs = EllerixADHelperClass.LoadSynchTable(savedFile)
                        ' The cache is used only when it loaded and its match table has rows. Any
                        ' error while loading leaves it off, so every account is matched live.
                        If fileDs IsNot Nothing AndAlso fileDs.Tables(EnumAndConstant.MatchUsersDataSetName).Rows.Count <> 0 Then
                            successFallBackQuery = True
                        End If
                    End If
                Catch ex As Exception
                    successFallBackQuery = False
                End Try
            End If

            ' VB reads this as (j = SourceAccounts.Count) = True, an ordinary end-of-list test,
            ' combined with the cancellation check.
            Do Until j = SourceAccounts.Count = True Or bgWorker.CancellationPending = True
                sa = CType(SourceAccounts.Item(j), MigrationSelection)
                If sa.Matched = False Then
                    Dim sourceUserADObject As DirectoryEntry = Nothing
                    Dim foundDt As DataRow = Nothing
                    If successFallBackQuery Then
                        ' For version _4 the cache key is the source DN; otherwise it is the
                        ' source's "GUID" additional property. A recipient without that property
                        ' gets no cache hit.
                        If MigrationType = Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion._4 Then
                            foundDt = EllerixADHelperClass.FindMatchInDS(fileDs, MigrationType, CType(sa.SourceRecipient, Recipient).DN, Me.TargetEnvironment.ExchangeOrgInfo.OrgGUID)
                        Else
                            If CType(sa.SourceRecipient, Recipient).AdditionalProperties.ContainsKey("GUID") Then
                                foundDt = EllerixADHelperClass.FindMatchInDS(fileDs, MigrationType, CType(CType(sa.SourceRecipient, Recipient).AdditionalProperties("GUID"), String), Me.TargetEnvironment.ExchangeOrgInfo.OrgGUID)
                            Else
                                foundDt = Nothing
                            End If
                        End If
                    End If

                    Try
                        If foundDt IsNot Nothing AndAlso IsDBNull(foundDt("TargetDistinguishedName")) = False Then
                            sourceUserADObject = EllerixADHelperClass.EllerixADHelper.GetAdObject("LDAP://" & Me.TargetEnvironment.DomainController.DomainControllerName & ":" & Me.TargetEnvironment.DomainController.LdapPort & "/" & foundDt("TargetDistinguishedName"), Me.TargetEnvironment.DomainController.Domain, Me.TargetEnvironment.DomainController.UserName, Me.TargetEnvironment.DomainController.Password, False, False, Nothing)
                        End If
                    Catch ex As Exception

                    End Try


                    If MigrationType = Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion._4 Then
                        EllerixADHelperClass.EllerixADHelper.MatchUser(_IsOffice365, Me.SourceEnvironment, Me.TargetEnvironment, sa, True, sourceUserADObject, _SearchRoot, Nothing, DataOnlyMode)
                    Else
                        ' The Office 365 target path bypasses MatchUser and fills the selection's
                        ' target fields itself.
                        If _IsOffice365 Then
                            Dim sourceMsolUser As MsolUser = Nothing
                            Dim targetMsolUsers As List(Of MsolUser) = Nothing

                            ' For an on-premises source, the source AD entry supplies the
                            ' object-id attribute and the UPN and mailNickName used in the lookup.
                            If Not CType(sa.SourceRecipient, Recipient).IsSourceOffice365based Then
                                Dim sourceAdEntry As DirectoryEntry = Ellerix.CommonClasses.LDAP.Common.GetDirectoryEntry(Me.SourceEnvironment.DomainController.DomainControllerFQDN, Me.SourceEnvironment.DomainController.Domain & "\" & Me.SourceEnvironment.DomainController.UserName, Me.SourceEnvironment.DomainController.Password, CType(sa.SourceRecipient, Recipient).DN)
                                Dim objectGuid As Guid = Guid.Empty

                                Try
                                    For Each pProxyValue As String In Ellerix.CommonClasses.LDAP.Common.GetProp(sourceAdEntry, _ObjectIDSourceLDAPAttributeName, True)
                                        ' "O365OID:" is 8 characters, and a hyphenated GUID is 36,
                                        ' giving 44 in total. Substring(8) therefore yields
                                        ' exactly the GUID text. This test is case-sensitive, the
                                        ' last matching value wins, and a parse error leaves
                                        ' Guid.Empty.
                                        If pProxyValue.StartsWith("O365OID:") AndAlso pProxyValue.Length = 44 Then
                                            objectGuid = New Guid(pProxyValue.Substring(8))
                                        End If
                                    Next
                                Catch ex As Exception

                                End Try

                                Try
                                    ' The lookup receives the parsed object id, which may be
                                    ' Guid.Empty, along with the primary SMTP address, every email
                                    ' address as text, the sAMAccountName, the UPN and the
                                    ' mailNickName. A failure is appended to
                                    ' UnhandledExceptions.txt beside the executable, and the user
                                    ' then counts as unmatched.
                                    sourceMsolUser = _Office365Helper.FindO365User(objectGuid, CType(sa.SourceRecipient, Recipient).PrimarySmtp, (From pr In CType(sa.SourceRecipient, Recipient).EmailAddresses.ToArray Select s = pr.ToString).ToArray, CType(sa.SourceRecipient, Recipient).SamAccountName, Ellerix.CommonClasses.LDAP.Common.GetProp(sourceAdEntry, "userPrincipalName", False), Ellerix.CommonClasses.LDAP.Common.GetProp(sourceAdEntry, "mailNickName", False))
                                Catch ex As Exception
                                    Dim errLogFile As String = My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt"
                                    IO.File.AppendAllText(errLogFile, Date.Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - Current Method: FindO365User" & vbCrLf & vbTab & ex.ToString & vbCrLf & vbCrLf & vbCrLf)
                                End Try
                            Else
                                ' For a source that is already in Office 365, the object id comes
                                ' from the recipient's own address list rather than from AD.
                                Dim objectGuid As Guid = Guid.Empty

                                For Each pProxyValue As String In CType(sa.SourceRecipient, Recipient).EmailAddresses.OfType(Of String)()
                                    If pProxyValue.StartsWith("O365OID:", StringComparison.OrdinalIgnoreCase) Then
                                        Try
                                            objectGuid = New Guid(pProxyValue.Substring(8))
                                        Catch ex As Exception

                                        End Try
                                    ElseIf pProxyValue.StartsWith("smtp:TargetUserOID.") Then
                                        Try
                                            objectGuid = New Guid(pProxyValue.Substring(19).Split("@"c)(0))
                                        Catch ex As Exception

                                        End Try
                                    End If
                                Next

                                Try
                                    ' Here the UPN comes from the source MSOL user and the last
                                    ' argument is the source mailbox's display name, where the AD
                                    ' branch passes mailNickName.
                                    sourceMsolUser = _Office365Helper.FindO365User(objectGuid, CType(sa.SourceRecipient, Recipient).PrimarySmtp, (From pr In CType(sa.SourceRecipient, Recipient).EmailAddresses.ToArray Select s = pr.ToString).ToArray, CType(sa.SourceRecipient, Recipient).SamAccountName, CType(sa.SourceRecipient, Recipient).SourceMSOLUser.UserPrincipalName, CType(sa.SourceRecipient, Recipient).SourceMailboxUser.DisplayName)
                                Catch ex As Exception
                                    Dim errLogFile As String = My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt"
                                    IO.File.AppendAllText(errLogFile, Date.Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - Current Method: FindO365User" & vbCrLf & vbTab & ex.ToString & vbCrLf & vbCrLf & vbCrLf)
                                End Try
                            End If

                            ' Accounts whose UPN starts with DRU_ (any case) are rejected. That is
                            ' the prefix the creation job gives dry-run users, so those users are
                            ' never accepted as matches.
                            If sourceMsolUser Is Nothing OrElse (sourceMsolUser IsNot Nothing AndAlso sourceMsolUser.UserPrincipalName.StartsWith("DRU_", StringComparison.OrdinalIgnoreCase)) Then
                                targetMsolUsers = Nothing
                            Else
                                targetMsolUsers = New List(Of MsolUser)({sourceMsolUser})
                            End If

                            ' When non-Nothing, the list always holds exactly the one user found
                            ' above.
                            If targetMsolUsers IsNot Nothing AndAlso targetMsolUsers.Count = 1 Then
                                Dim TargetMailbox As Office365Mailbox = Nothing
                                ' A mailbox is looked up only for licensed users (a non-empty
                                ' AssignedLicenses), or for any user in DataOnlyMode.
                                If targetMsolUsers(0).AssignedLicenses IsNot Nothing AndAlso targetMsolUsers(0).AssignedLicenses.Count <> 0 Then
                                    TargetMailbox = _Office365Helper.FindMailboxByObjectID_Live(targetMsolUsers(0).ID)
                                ElseIf _DataOnlyMode Then
                                    TargetMailbox = _Office365Helper.FindMailboxByObjectID_Live(targetMsolUsers(0).ID)
                                End If

                                ' Outside DataOnlyMode a found user always matches, with or
                                ' without a mailbox. In DataOnlyMode a user without a mailbox
                                ' stays unmatched and is counted as a failure.
                                If _DataOnlyMode = False OrElse TargetMailbox IsNot Nothing Then
                                    'Match sucessful
                                    sa.Matched = True

                                    sa.TargetRecipient.TargetDisplayName = targetMsolUsers(0).DisplayName
                                    sa.TargetRecipient.TargetUpn = targetMsolUsers(0).UserPrincipalName

                                    sa.TargetRecipient.TargetUserNativeADGuid = targetMsolUsers(0).ID
                                    sa.TargetRecipient.IsOffice365Based = True
                                    ' Removing before adding means a rescan replaces the stored
                                    ' MSOL user instead of colliding with the earlier entry.
                                    If CType(sa.TargetRecipient, Recipient).AdditionalProperties.ContainsKey("MsolUserData") Then
                                        CType(sa.TargetRecipient, Recipient).AdditionalProperties.Remove("MsolUserData")
                                    End If

                                    CType(sa.TargetRecipient, Recipient).AdditionalProperties.Add("MsolUserData", targetMsolUsers(0))
                                    sa.TargetRecipient.TargetProxyAddresses = targetMsolUsers(0).ProxyAddresses.ToArray
                                    ' Starts from IsLicensed; the no-mailbox branch below sets it
                                    ' back to False.
                                    sa.TargetRecipient.TargetMailEnabled = targetMsolUsers(0).IsLicensed

                                    ' Check if its important
                                    If CType(sa.TargetRecipient, Recipient).AdditionalProperties.ContainsKey("MsOLMailbox") Then
                                        ' Cleared for every match, so a stale mailbox from an
                                        ' earlier scan never survives when none is found now.
                                        CType(sa.TargetRecipient, Recipient).AdditionalProperties.Remove("MsOLMailbox")
                                    End If

                                    ' With a mailbox, the target takes its location details and is
                                    ' marked ready for merge. Without one, "Auto-Assignment"
                                    ' placeholders are stored and no mailbox action is required.
                                    If TargetMailbox IsNot Nothing Then
                                        sa.TargetRecipient.TargetContainer = TargetMailbox.OrganizationalUnit
                                        sa.TargetRecipient.TargetExchangeServerDN = TargetMailbox.ServerLegacyDN
                                        sa.TargetRecipient.TargetLegacyExchangeDN = TargetMailbox.LegacyExchangeDN
                                        sa.TargetRecipient.TargetMailboxAlias = TargetMailbox.MailAlias
                                        sa.TargetRecipient.TargetServerName = TargetMailbox.ServerName
                                        sa.TargetRecipient.TargetSamAccount = TargetMailbox.SamAccountName
                                        sa.TargetRecipient.MailboxGuid = TargetMailbox.ExchangeGuid.ToString
                                        sa.TargetRecipient.TargetMailStore = TargetMailbox.Database
                                        sa.TargetRecipient.TargetStorageGroup = "All Databases"

                                        ' Check if its important
                                        sa.TargetRecipient.TargetMailStoreDN = TargetMailbox.ServerLegacyDN
                                        CType(sa.TargetRecipient, Recipient).AdditionalProperties.Add("MsOLMailbox", TargetMailbox)
                                        sa.MailboxMergeState = Ellerix.TORRADORCommon.EnumAndConstant.MailboxState.MailboxReadyForMerge
                                    Else
                                        sa.TargetRecipient.TargetMailEnabled = False
                                        sa.TargetRecipient.TargetMailStoreDN = "Auto-Assignment"
                                        sa.TargetRecipient.TargetServerName = "Auto-Assignment"
                                        sa.TargetRecipient.TargetMailStore = "Auto-Assignment"
                                        sa.TargetRecipient.TargetStorageGroup = "All Databases"
                                        sa.MailboxMergeState = Ellerix.TORRADORCommon.EnumAndConstant.MailboxState.NoActionRequired
                                    End If

                                    ' This literal stands in for a DN on every Office 365 target.
                                    ' The creation job writes the same value.
                                    sa.TargetRecipient.TargetDN = "Office 365 Based Object"

                                End If
                            End If


                        Else
                            EllerixADHelperClass.EllerixADHelper.MatchUser(_IsOffice365, Me.SourceEnvironment, Me.TargetEnvironment, sa, False, sourceUserADObject, _SearchRoot, Nothing, DataOnlyMode)
                        End If
                    End If
                    ' Success, failure and COUNTER are reported only for accounts that were
                    ' unmatched, which keeps the counts in line with the maximum set earlier.
                    If sa.Matched = True Then
                        successCount += 1
                        objUserState = "AUTOSCANSUCCESS"
                        bgWorker.ReportProgress(successCount, objUserState)
                    Else
                        failureCount += 1
                        objUserState = "AUTOSCANFAIL"
                        bgWorker.ReportProgress(failureCount, objUserState)
                    End If
                    objUserState = "COUNTER"
                    i = j
                    bgWorker.ReportProgress(i, objUserState)
                End If
                j += 1
                Threading.Thread.Sleep(2)
            Loop
            ' The cached dataset is disposed only when it was actually used for lookups.
            If successFallBackQuery Then fileDs.Dispose()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
#End Region

#Region "Auto Scan Progress Changed"
    ''' <summary>
    ''' Tags arrive as strings in UserState. Every tag not listed, COUNTER in practice, advances the
    ''' bar by one.
    ''' </summary>
    Private Sub BackgroundWorker1_ProgressChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged
        Dim state As Object = e.UserState
        Select Case state
            Case "PROGRESSBARMAXIMUM"
                ProgressBar1.Value = 0
                ProgressBar1.Maximum = e.ProgressPercentage
            Case "AUTOSCANTOTAL"
                lblTotal.Text = String.Format(ProgressBarAutoScanTotal, e.ProgressPercentage)
            Case "AUTOSCANFAIL"
                lblFailure.Text = String.Format(ProgressBarAutoScanFailureCount, e.ProgressPercentage)
            Case "AUTOSCANSUCCESS"
                lblSuccess.Text = String.Format(ProgressBarAutoScanSuccessCount, e.ProgressPercentage)
            Case Else
                ProgressBar1.Value += 1
        End Select
    End Sub
#End Region

#Region "AutoScan RunWorkerCompleted "
    ''' <summary>
    ''' A worker exception is shown in a message box and treated as a cancel, so the caption reads
    ''' "Scan canceled". The flag is reset afterwards.
    ''' </summary>
    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        If e.Error IsNot Nothing Then
            KryptonMessageBox.Show(Me, "An error occurred during processing. " & vbCrLf & e.Error.ToString(), "Error during processing.", MessageBoxButtons.OK, MessageBoxIcon.Error, Nothing)
            _UserCanceled = True
        End If
        If Not _UserCanceled Then
            UltraLabel2.Text = "Scan completed"
        Else
            UltraLabel2.Text = "Scan canceled"
            _UserCanceled = False
        End If

        butCancel.Enabled = False
        butCancel.Visible = False
        butOk.Enabled = True


    End Sub
#End Region

#End Region

#Region "Create Users Background worker"

#Region "Create User backgroundWorker -- DoWork"
    ''' <summary>
    ''' Creates a target account for each selected unmatched recipient, in AD or in Office 365, and
    ''' records the result on its MigrationSelection. Every item ends in exactly one COUNTER report,
    ''' whatever its outcome, so the bar reaches UnmatchedRecipients.Count. The outer Try swallows
    ''' all errors, so RunWorkerCompleted never sees e.Error.
    ''' </summary>
    Private Sub bwCreateUsers_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bwCreateUsers.DoWork
        Dim objUserState As Object = Nothing
        Dim bgWorker As System.ComponentModel.BackgroundWorker = DirectCast(sender, System.ComponentModel.BackgroundWorker)
        Dim i As Integer = 0
        Dim successCount As Integer = 0
        Dim failureCount As Integer = 0
        Dim sa As MigrationSelection = Nothing
        Dim sourceADObject As DirectoryEntry = Nothing
        Dim errMsg As String
        Dim logFileWritable As Boolean = False


        Try
            ' This first write also tests whether the log can be written. If it throws,
            ' logFileWritable stays False, every later log write is skipped, and the job still
            ' runs.
            IO.File.AppendAllText(logFilePath, String.Concat(Date.Now.ToString, " - User creation started." & vbNewLine))
            ' The header row is written only on the first Office 365 creation run that finds no
            ' existing file.
            If IsOffice365 Then If Not IO.File.Exists(O365UserCreateLogFilePath) Then IO.File.AppendAllText(O365UserCreateLogFilePath, "DATE_TIME" & vbTab & "UPN" & vbTab & "PASSWORD" & vbTab & "AUTO_GENERATED" & vbNewLine)
            logFileWritable = True
        Catch ex As Exception


        End Try


        objUserState = "USERCREATIONTOTAL"
        ' Sets both the total label and the bar maximum to the selected item count.
        bgWorker.ReportProgress(UnmatchedRecipients.Count, objUserState)

        Try
            If Not IsOffice365 Then
                ' The target container is bound once for the whole run and disposed in the Finally
                ' below.
                Dim targetParent As DirectoryEntry = EllerixADHelperClass.EllerixADHelper.GetAdObject("LDAP://" & Me.TargetEnvironment.DomainController.DomainControllerName & ":" & Me.TargetEnvironment.DomainController.LdapPort & "/" & TargetContainer, Me.TargetEnvironment.DomainController.Domain, Me.TargetEnvironment.DomainController.UserName, Me.TargetEnvironment.DomainController.Password, False, False, Nothing)
                Dim fakeFlag As Boolean = Me.SetDryRunState
                Dim targetEntry As DirectoryEntry
                Try
                    ' Ends when every item has been processed or cancellation is requested.
                    ' Cancellation is checked only between users.
                    While i <> UnmatchedRecipients.Count And Not bgWorker.CancellationPending
                        sa = CType(Me.UnmatchedRecipients.Item(i).Tag, MigrationSelection)
                        If logFileWritable Then
                            IO.File.AppendAllText(logFilePath, String.Concat(Date.Now.ToString, " - Creating new target Windows account for source user: ", CType(sa.SourceRecipient, Recipient).DN, vbNewLine))
                        End If


                        ' Get original sourceADobject
                        ' We are going to replace its container with the target container

                        If Me.MigrationType = Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion._4 Then
                            ' Version _4 passes True as GetAdObject's fifth argument; other
                            ' versions pass False.
                            sourceADObject = EllerixADHelperClass.EllerixADHelper.GetAdObject("LDAP://" & Me.SourceEnvironment.DomainController.DomainControllerName & ":" & Me.SourceEnvironment.DomainController.LdapPort & "/" & CType(sa.SourceRecipient, Recipient).DN, Me.SourceEnvironment.DomainController.Domain, Me.SourceEnvironment.DomainController.UserName, Me.SourceEnvironment.DomainController.Password, True, False, Nothing)
                        Else
                            sourceADObject = EllerixADHelperClass.EllerixADHelper.GetAdObject("LDAP://" & Me.SourceEnvironment.DomainController.DomainControllerName & ":" & Me.SourceEnvironment.DomainController.LdapPort & "/" & CType(sa.SourceRecipient, Recipient).DN, Me.SourceEnvironment.DomainController.Domain, Me.SourceEnvironment.DomainController.UserName, Me.SourceEnvironment.DomainController.Password, False, False, Nothing)
                        End If

                        If Not sourceADObject Is Nothing Then

                            Try

                                ' CreateUser2 reports success through its return value and hands
                                ' back the new entry in targetEntry. The Using block disposes that
                                ' entry after MatchUser has linked it to the selection with an
                                ' empty search root.
                                If EllerixADHelperClass.EllerixADHelper.CreateUser2(Me.TargetEnvironment, targetParent, sourceADObject, _IsIntraOrgBased, fakeFlag, IIf(Me.MigrationType = Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion._4, True, False), targetEntry) = True Then

                                    Using targetEntry
                                        successCount += 1
                                        objUserState = "USERCREATIONSUCCESS"
                                        bgWorker.ReportProgress(successCount, objUserState)

                                        'match the created user
                                        If Me.MigrationType = Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion._4 Then
                                            EllerixADHelperClass.EllerixADHelper.MatchUser(_IsOffice365, Me.SourceEnvironment, Me.TargetEnvironment, sa, True, targetEntry, "", Nothing, False)
                                        Else
                                            EllerixADHelperClass.EllerixADHelper.MatchUser(_IsOffice365, Me.SourceEnvironment, Me.TargetEnvironment, sa, False, targetEntry, "", Nothing, False)
                                        End If


                                    End Using
                                    If logFileWritable Then
                                        IO.File.AppendAllText(logFilePath, String.Concat(Date.Now.ToString, " - Successfully created new target Windows account for source user: ", CType(sa.SourceRecipient, Recipient).DN, vbNewLine))
                                    End If

                                Else
                                    failureCount += 1
                                    objUserState = "USERCREATIONSFAIL"
                                    bgWorker.ReportProgress(failureCount, objUserState)
                                End If
                                objUserState = "COUNTER"
                                i += 1
                                Threading.Thread.Sleep(2)
                                bgWorker.ReportProgress(successCount, objUserState)
                            Catch torradorE As TorradorException
                                errMsg = "[" & DateTime.Now & "] " & torradorE.ToString & vbNewLine
                                If logFileWritable Then

                                    IO.File.AppendAllText(logFilePath, String.Concat(errMsg, vbNewLine))
                                End If
                                failureCount += 1
                                objUserState = "USERCREATIONSFAIL"
                                bgWorker.ReportProgress(failureCount, objUserState)
                                objUserState = "COUNTER"
                                i += 1
                                Threading.Thread.Sleep(2)
                                bgWorker.ReportProgress(successCount, objUserState)
                            Catch ex As Exception
                                failureCount += 1
                                objUserState = "USERCREATIONSFAIL"
                                bgWorker.ReportProgress(failureCount, objUserState)
                                objUserState = "COUNTER"
                                i += 1
                                bgWorker.ReportProgress(successCount, objUserState)
                            End Try

                            ' The source entry is closed after every user, whatever the outcome,
                            ' and errors from closing are ignored.
                            Try
                                If Not sourceADObject Is Nothing Then
                                    sourceADObject.Close()
                                    sourceADObject.Dispose()
                                End If
                            Catch ex As Exception

                            End Try

                        Else
                            ' Log Error for this user
                            If logFileWritable Then
                                ' The source object could not be bound, so the user is counted as
                                ' a failure without any attempt to create it.
                                IO.File.AppendAllText(logFilePath, String.Concat(Date.Now.ToString, " - Unknown error Creating new target Windows account for source user: ", CType(sa.SourceRecipient, Recipient).DN, vbNewLine))
                            End If
                            failureCount += 1
                            objUserState = "USERCREATIONSFAIL"
                            bgWorker.ReportProgress(failureCount, objUserState)
                            objUserState = "COUNTER"
                            i += 1
                            bgWorker.ReportProgress(successCount, objUserState)
                        End If
                    End While
                Finally
                    ' Runs even if the loop throws, so the container binding is always released
                    ' before the outer Catch swallows the error.
                    If targetParent IsNot Nothing Then targetParent.Dispose()
                End Try
            Else
                ' The Office 365 creation loop has the same count and cancellation rules as the AD
                ' loop.
                While i <> UnmatchedRecipients.Count And Not bgWorker.CancellationPending
                    sa = CType(Me.UnmatchedRecipients.Item(i).Tag, MigrationSelection)
                    If logFileWritable Then
                        IO.File.AppendAllText(logFilePath, String.Concat(Date.Now.ToString, " - Creating new target Office 365 account for source user: ", CType(sa.SourceRecipient, Recipient).DN, vbNewLine))
                    End If


                    ' Get original sourceADobject
                    ' We are going to replace its container with the target container

                    If Me.MigrationType = Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion._4 Then
                        sourceADObject = EllerixADHelperClass.EllerixADHelper.GetAdObject("LDAP://" & Me.SourceEnvironment.DomainController.DomainControllerName & ":" & Me.SourceEnvironment.DomainController.LdapPort & "/" & CType(sa.SourceRecipient, Recipient).DN, Me.SourceEnvironment.DomainController.Domain, Me.SourceEnvironment.DomainController.UserName, Me.SourceEnvironment.DomainController.Password, True, False, Nothing)
                    Else
                        sourceADObject = EllerixADHelperClass.EllerixADHelper.GetAdObject("LDAP://" & Me.SourceEnvironment.DomainController.DomainControllerName & ":" & Me.SourceEnvironment.DomainController.LdapPort & "/" & CType(sa.SourceRecipient, Recipient).DN, Me.SourceEnvironment.DomainController.Domain, Me.SourceEnvironment.DomainController.UserName, Me.SourceEnvironment.DomainController.Password, False, False, Nothing)
                    End If

                    If sourceADObject IsNot Nothing Then
                        Dim targetUpnPrefix As String = String.Empty
                        Dim SourceSamAccount As String = EllerixADHelperClass.GetStringProp(sourceADObject, "mail", vbCr)
                        If SourceSamAccount <> String.Empty AndAlso SourceSamAccount.Contains("@") Then
                            targetUpnPrefix = SourceSamAccount.Split("@"c)(0).Trim.Replace(" ", "")
                        End If

                        ' Falls back to sAMAccountName when mail is empty or has no "@".
                        If targetUpnPrefix = String.Empty Then
                            targetUpnPrefix = EllerixADHelperClass.GetStringProp(sourceADObject, "sAMAccountName", vbCr)
                        End If

                        If SetDryRunState Then
                            ' The DRU_ prefix is what the scan's Office 365 path and the purge
                            ' rely on to recognise dry-run accounts.
                            targetUpnPrefix = String.Concat("DRU_", targetUpnPrefix)
                        End If

                        Try
                            Dim alternateEmailAddresses As New List(Of String)

                            ' The source primary SMTP address becomes the alternate email only on
                            ' real runs, and only when the DontSetAlternateEmailAddressInOffice365
                            ' setting is not on.
                            If Not SetDryRunState Then
                                If (Not HelperClass.ObtainAppSetting("DontSetAlternateEmailAddressInOffice365", HelperClass.AppSettingType.IsBoolean, "Control", False, "")) Then
                                    alternateEmailAddresses.Add(CType(sa.SourceRecipient, Recipient).PrimarySmtp)
                                End If
                            End If


                            Dim targetDisplayName As String = Ellerix.CommonClasses.LDAP.Common.GetStringProp(sourceADObject, "DisplayName", vbCr)
                            If SetDryRunState Then
                                ' Example: display name "Jane Doe" becomes "DRU_Jane Doe
                                ' {<workstation GUID>}", which ties the dry-run user to this
                                ' workstation.
                                targetDisplayName = String.Concat("DRU_", targetDisplayName, " {", _WorkstationGUID.ToString, "}")
                            End If

                            ' The UPN is the prefix, then "@", then the selected domain. The sixth
                            ' argument is always the opposite of MakeUserChangePassword.
                            Dim newUser As MsolUser = _Office365Helper.NewMsolUser(String.Concat(targetUpnPrefix, "@", _office365UserCreateOptions.Office365SelectedUPNDomain), targetDisplayName, _office365UserCreateOptions.GetCountryCode, alternateEmailAddresses.ToArray, _office365UserCreateOptions.MakeUserChangePassword, IIf(_office365UserCreateOptions.MakeUserChangePassword, False, True), _office365UserCreateOptions.NewPassword, False)

                            ' The new user is recorded as matched with placeholder mailbox values,
                            ' as in the scan's no-mailbox case. A Nothing result is turned into an
                            ' exception so that the Catch counts a failure.
                            If newUser IsNot Nothing Then
                                sa.Matched = True

                                sa.TargetRecipient.TargetDisplayName = newUser.DisplayName
                                sa.TargetRecipient.TargetUpn = newUser.UserPrincipalName

                                sa.TargetRecipient.TargetUserNativeADGuid = newUser.ID
                                sa.TargetRecipient.IsOffice365Based = True
                                If CType(sa.TargetRecipient, Recipient).AdditionalProperties.ContainsKey("MsolUserData") Then
                                    CType(sa.TargetRecipient, Recipient).AdditionalProperties.Remove("MsolUserData")
                                End If

                                CType(sa.TargetRecipient, Recipient).AdditionalProperties.Add("MsolUserData", newUser)
                                sa.TargetRecipient.TargetProxyAddresses = newUser.ProxyAddresses.ToArray
                                sa.TargetRecipient.TargetMailEnabled = False

                                sa.TargetRecipient.TargetServerName = "Auto-Assignment"
                                sa.TargetRecipient.TargetMailStore = "Auto-Assignment"
                                sa.TargetRecipient.TargetStorageGroup = "All Databases"
                                sa.TargetRecipient.TargetMailStoreDN = "Auto-Assignment"
                                sa.MailboxMergeState = Ellerix.TORRADORCommon.EnumAndConstant.MailboxState.NoActionRequired

                                sa.TargetRecipient.TargetDN = "Office 365 Based Object"
                            Else
                                Throw New Exception("Could not create new Office 365 based user.")
                            End If


                            ' Success and COUNTER are reported before the password log writes, so
                            ' a user shows as created even if those writes come after.
                            successCount += 1
                            objUserState = "USERCREATIONSUCCESS"
                            bgWorker.ReportProgress(successCount, objUserState)

                            objUserState = "COUNTER"
                            i += 1
                            Threading.Thread.Sleep(2)
                            bgWorker.ReportProgress(successCount, objUserState)

                            ' Dry runs write no password row. For real runs, the AUTO_GENERATED
                            ' column is TRUE when UseAutoPassword is set.
                            If Not SetDryRunState Then
                                If _office365UserCreateOptions.UseAutoPassword Then
                                    If logFileWritable Then
                                        IO.File.AppendAllText(logFilePath, String.Concat(Date.Now.ToString, " - Successfully created new target Windows account for source user: ", CType(sa.SourceRecipient, Recipient).DN, ". The new user ", newUser.UserPrincipalName, " has been set with a new auto-password.", vbNewLine))
                                    End If
                                    If logFileWritable Then IO.File.AppendAllText(O365UserCreateLogFilePath, String.Concat(Date.Now.ToString, vbTab, newUser.UserPrincipalName, vbTab, newUser.Password, vbTab, "TRUE", vbNewLine))
                                Else
                                    If logFileWritable Then
                                        IO.File.AppendAllText(logFilePath, String.Concat(Date.Now.ToString, " - Successfully created new target Windows account for source user: ", CType(sa.SourceRecipient, Recipient).DN, ". The new user ", newUser.UserPrincipalName, " has been set with a user defined password.", vbNewLine))
                                    End If
                                    If logFileWritable Then IO.File.AppendAllText(O365UserCreateLogFilePath, String.Concat(Date.Now.ToString, vbTab, newUser.UserPrincipalName, vbTab, newUser.Password, vbTab, "FALSE", vbNewLine))
                                End If
                            End If
                        Catch ex As Exception
                            ' Any failure in this user's creation is logged with its full
                            ' exception text, then counted, and the loop moves to the next item.
                            errMsg = "[" & DateTime.Now & "] " & ex.ToString & vbNewLine
                            If logFileWritable Then
                                IO.File.AppendAllText(logFilePath, String.Concat(errMsg, vbNewLine))
                            End If
                            failureCount += 1
                            objUserState = "USERCREATIONSFAIL"
                            bgWorker.ReportProgress(failureCount, objUserState)
                            objUserState = "COUNTER"
                            i += 1
                            Threading.Thread.Sleep(2)
                            bgWorker.ReportProgress(successCount, objUserState)
                        End Try

                        Try
                            If Not sourceADObject Is Nothing Then
                                sourceADObject.Close()
                                sourceADObject.Dispose()
                            End If
                        Catch ex As Exception

                        End Try

                    Else
                        ' Log Error for this user
                        If logFileWritable Then
                            ' The source entry could not be bound, so no Office 365 account is
                            ' attempted for this user.
                            IO.File.AppendAllText(logFilePath, String.Concat(Date.Now.ToString, " - Unknown error Creating new target Windows account for source user: ", CType(sa.SourceRecipient, Recipient).DN, vbNewLine))

                        End If
                        failureCount += 1
                        objUserState = "USERCREATIONSFAIL"
                        bgWorker.ReportProgress(failureCount, objUserState)
                        objUserState = "COUNTER"
                        i += 1
                        bgWorker.ReportProgress(successCount, objUserState)
                    End If
                End While


            End If


        Catch ex As Exception


        End Try

    End Sub
#End Region

#Region "Create User backgroundWorker -- ProgressChanged"
    ''' <summary>
    ''' Uses fixed label texts for the creation counts. The bar advances only on COUNTER, which is
    ''' checked separately after the Select.
    ''' </summary>
    Private Sub bwCreateUsers_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles bwCreateUsers.ProgressChanged
        Dim state As Object = e.UserState
        Select Case state
            Case "USERCREATIONTOTAL"
                lblTotal.Text = String.Format(ProgressBarUserCreationTotal, e.ProgressPercentage)
                ProgressBar1.Maximum = e.ProgressPercentage
            Case "USERCREATIONSFAIL"
                ' The View log button appears on the first creation failure and stays visible.
                butViewLog.Visible = True
                lblFailure.Text = "Total users that could not be created : " & e.ProgressPercentage
            Case "USERCREATIONSUCCESS"
                lblSuccess.Text = "Total users that created successfully : " & e.ProgressPercentage
            Case "AUTOSCANTOTAL"
                lblTotal.Text = "Total recipients :" & e.ProgressPercentage
                ProgressBar1.Maximum = UnmatchedRecipients.Count
            Case "AUTOSCANFAIL"
                lblFailure.Text = "Total users that could not be automatically matched : " & e.ProgressPercentage
            Case "AUTOSCANSUCCESS"
                lblSuccess.Text = "Total users that matched successfully : " & e.ProgressPercentage
            ' These reset tags zero the bar and relabel both counters, using the creation format
            ' strings for one and the auto-scan format strings for the other.
            Case "AUTOSCAN_END_RESETPROGRESSBAR"
                ProgressBar1.Value = 0
                ProgressBar1.Maximum = e.ProgressPercentage
                lblFailure.Text = String.Format(ProgressBarUserFailureCount, 0)
                lblSuccess.Text = String.Format(ProgressBarUsersSuccessCount, 0)
            Case "RESETPROGRESSBAR"
                ProgressBar1.Value = 0
                ProgressBar1.Maximum = e.ProgressPercentage
                lblFailure.Text = String.Format(ProgressBarAutoScanFailureCount, 0)
                lblSuccess.Text = String.Format(ProgressBarAutoScanSuccessCount, 0)
            Case Else

        End Select
        If state = "COUNTER" Then
            ProgressBar1.Value += 1
        End If
    End Sub
#End Region

#Region "Create User backgroundWorker -- BackgroundWorkerCompleted"
    ''' <summary>
    ''' The password-log link is shown only after an Office 365 run that is not a dry run and whose
    ''' log file exists.
    ''' </summary>
    Private Sub bwCreateUsers_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bwCreateUsers.RunWorkerCompleted
        If Not _UserCanceled Then
            UltraLabel2.Text = "User creation completed"

        Else
            UltraLabel2.Text = "User creation canceled"
            _UserCanceled = False
        End If

        If Me.IsOffice365 Then
            If IO.File.Exists(O365UserCreateLogFilePath) Then
                If Not _isdryrun Then
                    lblO365UserPasswordLog.Visible = True
                Else
                    lblO365UserPasswordLog.Visible = False
                End If
            Else
                lblO365UserPasswordLog.Visible = False
            End If
        Else
            lblO365UserPasswordLog.Visible = False
        End If

        butCancel.Enabled = False
        butCancel.Visible = False
        butOk.Enabled = True


    End Sub

    ''' <summary>
    ''' WaitForExit keeps this handler, and so the dialog, waiting until Notepad is closed.
    ''' </summary>
    Private Sub butViewLog_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butViewLog.Click
        With New Process
            .StartInfo = New ProcessStartInfo("notepad.exe", logFilePath)
            .Start()
            .WaitForExit()
        End With

    End Sub
#End Region
#End Region

#Region "Purge dry run users"
    ''' <summary>
    ''' Deletes each dry-run user, from AD by removing it from its parent, or from Office 365
    ''' through the helper. The inner For Each makes one pass, adding 1 to i per user, so after one
    ''' full pass i equals Count and the outer loop ends. Example: 3 users give i = 1, 2, 3, then
    ''' stop. An empty list never enters the loop.
    ''' </summary>
    Private Sub bwPurgeUsers_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bwPurgeUsers.DoWork
        Dim objUserState As Object = Nothing
        Dim bgWorker As System.ComponentModel.BackgroundWorker = DirectCast(sender, System.ComponentModel.BackgroundWorker)
        Dim i As Integer = 0
        Dim successCount As Integer = 0
        Dim failureCount As Integer = 0

        ' With no target environment set, nothing is purged, in either mode. The completion
        ' handler still reports "completed".
        If Not oTargetCredentials Is Nothing Then
            If Not _DryRunUsers Is Nothing Then
                objUserState = "USERPURGETOTAL"
                bgWorker.ReportProgress(_DryRunUsers.Count, objUserState)
            End If

            Do Until i = _DryRunUsers.Count Or bgWorker.CancellationPending
                For Each fakeUser As DryRunUser In _DryRunUsers
                    If bgWorker.CancellationPending Then Exit For

                    Try
                        If Not IsOffice365 Then
                            Dim targetEntry As DirectoryEntry = EllerixADHelperClass.EllerixADHelper.GetAdObject("LDAP://" & Me.TargetEnvironment.DomainController.DomainControllerName & ":" & Me.TargetEnvironment.DomainController.LdapPort & "/" & fakeUser.Dn, Me.TargetEnvironment.DomainController.Domain, Me.TargetEnvironment.DomainController.UserName, Me.TargetEnvironment.DomainController.Password, False, False, Nothing)
                            ' A DN that no longer binds counts as neither success nor failure, but
                            ' still advances the bar.
                            If Not targetEntry Is Nothing Then
                                Dim parent As DirectoryEntry = targetEntry.Parent()
                                parent.Children.Remove(targetEntry)
                                parent.CommitChanges()

                                targetEntry.Dispose()
                                parent.Dispose()

                                successCount += 1
                                objUserState = "USERPURGESUCCESS"
                                bgWorker.ReportProgress(successCount, objUserState)
                            End If
                        Else
                            ' Remove either preset or live data from MSOL
                            _Office365Helper.RemoveMsolUser(fakeUser.Dn)
                            ' Purge errors are ignored, so the user counts as a success once
                            ' RemoveMsolUser has returned.
                            Try
                                _Office365Helper.PurgeDeletedMSOLUser(fakeUser.Dn)
                            Catch ex As Exception
                            End Try
                            _Office365Helper.RemoveMSOLUserFromCollection(fakeUser.Dn)

                            ' Add user to purge success list 
                            If _Office365DryRunPurgeSuccess Is Nothing Then
                                ' Created on the first success, so callers see Nothing when
                                ' nothing was purged.
                                _Office365DryRunPurgeSuccess = New List(Of EllerixADHelper.DryRunUser)

                            End If
                            _Office365DryRunPurgeSuccess.Add(fakeUser)
                            successCount += 1
                            objUserState = "USERPURGESUCCESS"
                            bgWorker.ReportProgress(successCount, objUserState)
                        End If


                    Catch ex As Exception
                        ' Any error for this user counts as a failure, and the pass moves on to
                        ' the next user.
                        failureCount += 1
                        objUserState = "USERPURGEFAIL"
                        bgWorker.ReportProgress(failureCount, objUserState)
                    End Try

                    objUserState = "COUNTER"
                    i += 1
                    Threading.Thread.Sleep(2)
                    bgWorker.ReportProgress(successCount, objUserState)
                Next
            Loop
        End If

    End Sub

    ''' <summary>
    ''' The bar advances only on COUNTER, which is sent once per dry-run user.
    ''' </summary>
    Private Sub bwPurgeUsers_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles bwPurgeUsers.ProgressChanged
        Dim state As Object = e.UserState
        Select Case state
            Case "USERPURGETOTAL"
                lblTotal.Text = String.Format(ProgressBarUserPurgeTotal, e.ProgressPercentage)
                ProgressBar1.Maximum = e.ProgressPercentage
            Case "USERPURGESUCCESS"
                lblSuccess.Text = "Total users that purged successfully : " & e.ProgressPercentage
            Case "USERPURGEFAIL"
                butViewLog.Visible = True
                lblFailure.Text = "Total users that could not be purged : " & e.ProgressPercentage
            Case Else
        End Select
        If state = "COUNTER" Then
            ProgressBar1.Value += 1
        End If
    End Sub

    ''' <summary>
    ''' Unlike the scan handler, this one does not check e.Error; only the cancel flag chooses the
    ''' caption.
    ''' </summary>
    Private Sub bwPurgeUsers_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bwPurgeUsers.RunWorkerCompleted
        If Not _UserCanceled Then
            UltraLabel2.Text = "Dry run purge completed"
        Else
            UltraLabel2.Text = "Dry run purge canceled"
            _UserCanceled = False
        End If

        butCancel.Enabled = False
        butCancel.Visible = False
        butOk.Enabled = True
    End Sub
#End Region

    ''' <summary>
    ''' After InitializeComponent, the object-id attribute name is read from the "Control" settings
    ''' container. When it is empty, "proxyAddresses" is used and written back, so later runs find a
    ''' stored value.
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _ObjectIDSourceLDAPAttributeName = CStr(HelperClass.ObtainAppSetting("ObjectIDSourceLDAPAttributeName", HelperClass.AppSettingType.IsString, "Control", False, ""))
        If String.IsNullOrEmpty(_ObjectIDSourceLDAPAttributeName) = True Then
            _ObjectIDSourceLDAPAttributeName = "proxyAddresses"
            HelperClass.GetAppSettingContainerFromRegistry("Control", False, "").SetValue("ObjectIDSourceLDAPAttributeName", _ObjectIDSourceLDAPAttributeName)
        End If
    End Sub

    Private Sub lblO365UserPasswordLog_LinkClicked(ByVal sender As Object, ByVal e As Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblO365UserPasswordLog.LinkClicked
        Try
            ' "/select," opens Explorer with the password log highlighted. The quotes keep a path
            ' with spaces as one argument.
            Process.Start("explorer.exe", "/select,""" & O365UserCreateLogFilePath & """")
        Catch ex As Exception
            MsgBox("Could not open Microsoft Explorer to the following file: " & O365UserCreateLogFilePath, MsgBoxStyle.Exclamation, "Cant open Explorer to loction")
        End Try
    End Sub

#End Region

End Class
