' Runs the pre-migration connection checks: it tests source and then target server and database
' connections, lists each result in the form's result views and uses the outcomes to decide
' whether the migration console starts. Every control change goes through Me.Invoke, and the
' shared cancelMapiTests flag is checked between steps, with a jump to the single skipout label
' when it is set. For Office 365 targets, the service account access is prepared between the
' source tests and the target tests. Two form-level flags stop the group membership and mailbox
' permission steps from repeating once they have succeeded. A local needToCancel flag collects
' every failure, and at the exit the form returns to the results tab, reports the cancel or calls
' StartMigrationConsole(False).
Imports Migration.Common
Imports Migration.Common.Interfaces
Imports Migration.Common.DB
Imports System.DirectoryServices.ActiveDirectory
Imports Ellerix.Common.Base
Imports System.Management
Imports Infragistics.Win
Imports Migration.Base.Environment
Imports System.IO
Imports System.IO.Compression
Imports Migration.Common.DB.DomainObjects
Imports Ellerix.Common.Base.ExecuteProcess
Imports Ellerix.TORRADORCommon.DomainObjects
Imports System.Text.RegularExpressions
Imports Ellerix.Migration.Base.MAPI
Imports System.Runtime.InteropServices
Imports System.ServiceProcess
Imports System.DirectoryServices.AccountManagement
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Threading
Imports UI.Helper.CEM
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinGrid
Imports System.Net.Mail
Imports Ellerix.DomainObjects.WindowEnvironment
Imports PowerShellScriptingConfigurator
Imports System.Management.Automation
Imports System.Security.Cryptography.X509Certificates
Imports Ellerix.MSOL
Imports Ellerix.TORRADORCommon.CustomEventArgs
Imports PSGraph
Imports System.Configuration
Imports Microsoft.Win32
Imports System.Reflection.Emit
Imports MigWizNew.Client
Imports UI.Helper
Imports UI.Helper.FileAndFolder
Imports ComponentFactory.Krypton.Toolkit

Partial Public Class FormMigration
    Inherits System.Windows.Forms.Form

#Region " Console Runner Functions "
    ''' <summary>
    ''' Each GoTo skipout leaves its Try block for the shared exit code, so the buttons and wait
    ''' indicators are restored on every path, including a cancel.
    ''' </summary>
    Private Sub StartConsole_MapiTests()
        ' This flag is set by any failure, including a partial one, and is never cleared. Once it
        ' is True, the method returns to the results tab instead of starting the migration.
        Dim needToCancel As Boolean = False
        ' This is set only when a source database test fails. It later stops a partly failed
        ' target site from showing the start button again.
        Dim sourceDatabaseFailed As Boolean = False
        ' This is set by the first site whose servers all failed, in either the source loop or the
        ' target loop. The target loop reads it, so a source site failure still counts there.
        Dim siteFailed As Boolean = False
        Dim sourceResults As MapiConnectionResults
        Try
            ' The start button stays hidden while the tests run, and only the site and database
            ' rules below can show it again.
            Me.Invoke(Sub() btnStartMigration.Hide())
            ' If this throws, the Catch below logs the error and sets needToCancel, and the method
            ' then goes on to the Office 365 and target steps.
            sourceResults = CheckSourceMapiConnections()
            If cancelMapiTests Then
                GoTo skipout
            End If
            For Each server As MapiConnectionResults.Info In sourceResults.ServerList
                If cancelMapiTests Then
                    GoTo skipout
                End If
                If server.Success Then
                    Me.Invoke(Sub() Me.AddMapiSourceServerConnectionResults(server))
                Else
                    Me.Invoke(Sub() Me.AddMapiSourceServerConnectionResults(server))
                End If
            Next

            For Each dbInfo As MapiConnectionResults.Info In sourceResults.DBList
                If cancelMapiTests Then
                    GoTo skipout
                End If
                If dbInfo.Success Then
                    Me.Invoke(Sub() Me.AddMapiSourceDBConnectionResults(dbInfo))
                Else
                    Me.Invoke(Sub() Me.AddMapiSourceDBConnectionResults(dbInfo))
                End If
            Next
            ' An empty server list gets a single error row with a random GUID key, so it can't
            ' clash with any server name key.
            If sourceResults.ServerList.Count = 0 Then
                needToCancel = True
                Me.Invoke(Sub()
                              Dim NewServerItem = Me.lvServerConnectionTestResults.Items.Add(System.Guid.NewGuid.ToString())
                              NewServerItem.SubItems("success").Value = My.Resources.NotOK16
                              NewServerItem.SubItems("name").Value = "<All Servers>"
                              NewServerItem.SubItems("site").Value = ""
                              NewServerItem.Value = "ERROR"
                              NewServerItem.SubItems("errortext").Value = "All connection types have been excluded.  Please review the source CAS exclusions and ensure there is at least one available connection point."
                          End Sub)
            Else
                ' This happens only when the list is not empty. For example, three servers that
                ' all failed show the failed-servers label, while two failed out of three leave it
                ' to the per-site rules.
                If sourceResults.ServerList.All(Function(__) Not __.Success) Then
                    needToCancel = True

                    Me.Invoke(Sub()
                                  Me.lblFailedServers.Show()
                                  Me.lblFailedServersWarning.Hide()
                              End Sub)
                End If
                ' The servers are ordered by site before grouping, so the sites are checked in
                ' site order. A site whose servers all failed hides the start button; a site with
                ' some failures shows it with the warning only while no site has failed fully.
                For Each byServer In sourceResults.ServerList.OrderBy(Function(__) __.Site).GroupBy(Function(__) __.Site)
                    If cancelMapiTests Then
                        GoTo skipout
                    End If
                    ' Example with sites "A" and "B": if A's servers all fail and B fails only in
                    ' part, A is handled first, so the button is hidden and B's branch is skipped.
                    ' If instead A fails in part and B fails fully, A shows the button, then B
                    ' hides it again.
                    If byServer.All(Function(__) Not __.Success) Then
                        needToCancel = True
                        siteFailed = True

                        Me.Invoke(Sub()
                                      Me.btnStartMigration.Hide()
                                      Me.lblFailedServers.Show()
                                      Me.lblFailedServersWarning.Hide()
                                  End Sub)

                    ElseIf Not siteFailed AndAlso byServer.Any(Function(__) Not __.Success) Then
                        ' A partial failure still cancels the automatic start, so the user has to
                        ' press the visible start button to go on.
                        needToCancel = True
                        Me.Invoke(Sub()
                                      Me.btnStartMigration.Show()
                                      Me.lblFailedServersWarning.Show()
                                      Me.lblFailedServers.Hide()
                                  End Sub)
                    End If
                Next

                ' Any single failed source database hides the start button and all the server
                ' labels, whatever the server results were.
                If sourceResults.DBList.Any(Function(__) Not __.Success) Then
                    needToCancel = True
                    sourceDatabaseFailed = True
                    Me.Invoke(Sub()
                                  Me.btnStartMigration.Hide()
                                  Me.lblFailedServersWarning.Hide()
                                  Me.lblFailedServers.Hide()
                                  Me.lblFailedDatabases.Show()
                              End Sub)
                End If
            End If

        Catch ex As Exception
            ' The log line has a sortable timestamp, the process name and a fixed method name. It
            ' also holds the message and the stack trace, with every "Ellerix" replaced by
            ' "Application" ignoring case (start 1, count -1 means all matches).
            File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", String.Concat(Now.ToString("s"), ":: ", Process.GetCurrentProcess().ProcessName, " - Current Method: FormMigration.DoWizardStartMigrationConsole", vbCrLf, vbTab, ex.Message, vbCrLf, Replace(ex.StackTrace, "Ellerix", "Application", 1, -1, CompareMethod.Text), vbCrLf, vbCrLf))
            MsgBox(String.Concat(ex.Message, vbCrLf, vbCrLf, ex.StackTrace), MsgBoxStyle.Critical, "Error while testing source connections:")
            needToCancel = True
        End Try

        ' This part is skipped after a cancel, but it still runs after a source failure, so the
        ' target tests run in that case as well.
        If Me.migrationPack.IsOffice365BasedTarget AndAlso cancelMapiTests = False Then
            ' Each missing Office 365 prerequisite jumps straight to the exit without a message
            ' and without any target tests. These checks also ensure that ServiceAccounts has at
            ' least one item for the password step below.
            If Me.migrationPack.TargetOffice365Info.ServiceAccounts Is Nothing Then
                needToCancel = True
                GoTo skipout

            ElseIf Me.migrationPack.TargetOffice365Info.ServiceAccounts.Count = 0 Then

                needToCancel = True
                GoTo skipout
            ElseIf Me.migrationPack.TargetOffice365Info.JumpMailbox Is Nothing Then
                needToCancel = True
                GoTo skipout
            ElseIf Me.migrationPack.TargetOffice365Info.JumpMailbox.AutoDiscoverInfo Is Nothing Then
                needToCancel = True
                GoTo skipout

            ElseIf Me.migrationPack.TargetOffice365Info.Office365SecurityGroup Is Nothing Then
                needToCancel = True
                GoTo skipout
            End If

            ' The flag is set only after the call returns, so a failed attempt is retried the next
            ' time the tests run on this form.
            If Me._Office365ServiceAccountsAddedToSecurityGroupOnce = False Then
                Try
                    Me.Invoke(Sub() Me.lblCurrentTask_Text = "Adding all service accounts to the Ellerix Office 365 Security Group")
                    ' All service accounts from GetListOFServiceAccountForGroupMembership are
                    ' added to the security group, which is identified by its group GUID as text,
                    ' using the stored Office 365 credentials.
                    Ellerix365Proxy.AppendDistributionGroupMembership(Me.migrationPack.TargetOffice365Info.Office365UserName, Me.migrationPack.TargetOffice365Info.Office365Password, Me.migrationPack.TargetOffice365Info.Office365SecurityGroup.Group.Guid.ToString, Me.migrationPack.TargetOffice365Info.GetListOFServiceAccountForGroupMembership)
                    Me._Office365ServiceAccountsAddedToSecurityGroupOnce = True
                Catch ex As Exception
                    File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", String.Concat(Now.ToString("s"), ":: ", Process.GetCurrentProcess().ProcessName, " - Current Method: FormMigration.DoWizardStartMigrationConsole", vbCrLf, vbTab, ex.Message, vbCrLf, Replace(ex.StackTrace, "Ellerix", "Application", 1, -1, CompareMethod.Text), vbCrLf, vbCrLf))

                    MsgBox(String.Concat(ex.Message, vbCrLf, vbCrLf, ex.StackTrace), MsgBoxStyle.Critical, "Error while updating the Ellerix Office 365 Security Group.")
                    needToCancel = True
                End Try

            End If

            If Me.cancelMapiTests Then
                GoTo skipout
            End If
            ' This grants the security group FullAccess on the jump mailbox. Like the step above,
            ' it runs until it succeeds once per form instance.
            If Me._Office365SecurityGroupAddedToJumpMailboxOnce = False Then
                Try
                    Me.Invoke(Sub() Me.lblCurrentTask_Text = "Granting FullAccess to the Ellerix Office 365 Security Group..")
                    Ellerix365Proxy.AddFullAccessMailboxPermission(migrationPack.TargetOffice365Info.Office365UserName, migrationPack.TargetOffice365Info.Office365Password, Me.migrationPack.TargetOffice365Info.JumpMailbox.JumpMailbox.ID, Me.migrationPack.TargetOffice365Info.Office365SecurityGroup.Group.Guid.ToString)
                    Me._Office365SecurityGroupAddedToJumpMailboxOnce = True
                Catch ex As Exception
                    File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", String.Concat(Now.ToString("s"), ":: ", Process.GetCurrentProcess().ProcessName, " - Current Method: FormMigration.DoWizardStartMigrationConsole", vbCrLf, vbTab, ex.Message, vbCrLf, Replace(ex.StackTrace, "Ellerix", "Application", 1, -1, CompareMethod.Text), vbCrLf, vbCrLf))

                    MsgBox(String.Concat(ex.Message, vbCrLf, vbCrLf, ex.StackTrace), MsgBoxStyle.Critical, "Error while updating the Ellerix Office 365 Service Mailbox.")
                    needToCancel = True
                End Try
            End If
            If Me.cancelMapiTests Then
                GoTo skipout
            End If
            Try
                ' Unlike the two steps above, the password is set on every run, and only on the
                ' first service account.
                Me.Invoke(Sub() Me.lblCurrentTask_Text = "Setting password for Office 365 service account.." & Me.migrationPack.TargetOffice365Info.ServiceAccounts.Item(0).DispalyName)
                ' The password is derived from the target Exchange organisation GUID. A missing or
                ' badly formatted OrgGUID makes New Guid throw, which the Catch below treats as a
                ' failure.
                Ellerix365Proxy.SetMsolUserPassword(Me.migrationPack.TargetOffice365Info.Office365UserName, Me.migrationPack.TargetOffice365Info.Office365Password, Me.migrationPack.TargetOffice365Info.ServiceAccounts.Item(0).Guid, PowershellProxyInstance.Office365CalculatedPassword(New Guid(Me.migrationPack.TargetEnvironment.ExchangeOrgInfo.OrgGUID)), False)
            Catch ex As Exception
                File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", String.Concat(Now.ToString("s"), ":: ", Process.GetCurrentProcess().ProcessName, " - Current Method: FormMigration.DoWizardStartMigrationConsole", vbCrLf, vbTab, ex.Message, vbCrLf, Replace(ex.StackTrace, "Ellerix", "Application", 1, -1, CompareMethod.Text), vbCrLf, vbCrLf))

                MsgBox(String.Concat(ex.Message, vbCrLf, vbCrLf, ex.StackTrace), MsgBoxStyle.Critical, "Error while setting password on the Ellerix Office 365 Service account.")
                needToCancel = True
            End Try
            If Me.cancelMapiTests Then
                GoTo skipout
            End If
            If Me.cancelMapiTests Then
                GoTo skipout
            End If
        End If

        Try
            ' The target tests run even after source or Office 365 failures, so that the results
            ' page shows both sides.
            Dim destResults = CheckTargetMapiConnections()
            If cancelMapiTests Then
                GoTo skipout
            End If
            For Each server As MapiConnectionResults.Info In destResults.ServerList
                ' A server whose name is already a key in the server results view is skipped, so
                ' target entries don't add a second row under a name that is already listed.
                If Me.lvServerConnectionTestResults.Items.Exists(server.Name) Then
                    Continue For
                End If
                If cancelMapiTests Then
                    GoTo skipout
                End If
                If server.Success Then
                    Me.Invoke(Sub() Me.AddMapiDestServerConnectionResults(server))
                Else
                    Me.Invoke(Sub() Me.AddMapiDestServerConnectionResults(server))
                End If
            Next

            For Each dbInfo As MapiConnectionResults.Info In destResults.DBList
                If cancelMapiTests Then
                    GoTo skipout
                End If
                ' The database list uses the same name-key rule, although here the cancel check
                ' comes before the duplicate check.
                If Me.lvDatabaseConnectionTestResults.Items.Exists(dbInfo.Name) Then
                    Continue For
                End If
                If dbInfo.Success Then
                    Me.Invoke(Sub() Me.AddMapiDestDBConnectionResults(dbInfo))
                Else
                    Me.Invoke(Sub() Me.AddMapiDestDBConnectionResults(dbInfo))
                End If
            Next
            ' This is the same empty-list error row as for the source, with the same message text.
            If destResults.ServerList.Count = 0 Then
                needToCancel = True
                Me.Invoke(Sub()
                              Dim NewServerItem = Me.lvServerConnectionTestResults.Items.Add(System.Guid.NewGuid.ToString())
                              NewServerItem.SubItems("success").Value = My.Resources.NotOK16
                              NewServerItem.SubItems("name").Value = "<All Servers>"
                              NewServerItem.SubItems("site").Value = ""
                              NewServerItem.Value = "ERROR"
                              NewServerItem.SubItems("errortext").Value = "All connection types have been excluded.  Please review the source CAS exclusions and ensure there is at least one available connection point."
                          End Sub)
            Else
                ' Target results share the labels with the source, so a fully failed target list
                ' shows lblFailedServers even if the source servers passed.
                If destResults.ServerList.All(Function(__) Not __.Success) Then
                    needToCancel = True

                    Me.Invoke(Sub()
                                  Me.lblFailedServers.Show()
                                  Me.lblFailedServersWarning.Hide()
                              End Sub)
                End If
                ' This uses the same per-site rules as for the source servers. Because the
                ' labels are shared, the target outcome overwrites the label state left by the
                ' source tests, except that a fully failed source site keeps the start button hidden.
                For Each byServer In destResults.ServerList.OrderBy(Function(__) __.Site).GroupBy(Function(__) __.Site)
                    If cancelMapiTests Then
                        GoTo skipout
                    End If
                    If byServer.All(Function(__) Not __.Success) Then
                        needToCancel = True
                        siteFailed = True

                        Me.Invoke(Sub()
                                      Me.btnStartMigration.Hide()
                                      Me.lblFailedServers.Show()
                                      Me.lblFailedServersWarning.Hide()
                                  End Sub)

                    ElseIf Not siteFailed AndAlso byServer.Any(Function(__) Not __.Success) Then
                        ' The partial-failure warning cancels the automatic start in the same way
                        ' as for the source sites.
                        needToCancel = True
                        Me.Invoke(Sub()
                                      If Not sourceDatabaseFailed Then
                                          Me.btnStartMigration.Show()
                                      End If
                                      Me.lblFailedServersWarning.Show()
                                      Me.lblFailedServers.Hide()
                                  End Sub)
                    End If
                Next

                ' A failed target database hides the start button whatever the source outcome was.
                ' It doesn't set sourceDatabaseFailed, which only the source check sets.
                If destResults.DBList.Any(Function(__) Not __.Success) Then
                    needToCancel = True
                    Me.Invoke(Sub()
                                  Me.btnStartMigration.Hide()
                                  Me.lblFailedServersWarning.Hide()
                                  Me.lblFailedServers.Hide()
                                  Me.lblFailedDatabases.Show()
                              End Sub)
                End If
            End If

        Catch ex As Exception
            File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", String.Concat(Now.ToString("s"), ":: ", Process.GetCurrentProcess().ProcessName, " - Current Method: FormMigration.DoWizardStartMigrationConsole", vbCrLf, vbTab, ex.Message, vbCrLf, Replace(ex.StackTrace, "Ellerix", "Application", 1, -1, CompareMethod.Text), vbCrLf, vbCrLf))
            MsgBox(String.Concat(ex.Message, vbCrLf, vbCrLf, ex.StackTrace), MsgBoxStyle.Critical, "Error while testing target connections:")
            needToCancel = True
        End Try

skipout:
        ' The task label is cleared on every path, including a cancel and a jump for a missing
        ' prerequisite.
        Me.Invoke(Sub() Me.lblcurrentTask.Text = "")
        ' needToCancel takes priority over a cancel request, so a user who cancels after a failure
        ' lands on the results tab without the cancel message.
        If needToCancel Then
            Me.Invoke(Sub()
                          Me.butBack.Enabled = True
                          Me.btnNext.Enabled = True
                          Me.picWaitTests.Hide()
                          Me.btnCancelTests.Hide()
                          Me.btnCancelTests.Text = "Cancel Tests"
                          Me.pageConnectTestResults.Tab.Visible = True
                          ' The results tab is shown and selected so the user can read the
                          ' failures. Back and Next are enabled again so they can change the
                          ' settings and rerun the tests.
                          Me.tabsReviewAndMigrate.SelectedTab = Me.pageConnectTestResults.Tab

                          Me.lblMapiWait.Hide()
                          Me.lblMigStart_StartTime_Deatil.Hide()
                          Me.lblMigStart_StartTime.Hide()
                          Me.lblMigStart_CopyFiles.Hide()
                          Me.pbjobstart.Hide()
                      End Sub)
            Return
        Else
            ' This is reached only when no failure was recorded. It restores the same controls but
            ' stays on the current tab and only confirms the cancel.
            If Me.cancelMapiTests Then
                Me.Invoke(Sub()
                              Me.butBack.Enabled = True
                              Me.btnNext.Enabled = True
                              Me.picWaitTests.Hide()
                              Me.btnCancelTests.Hide()
                              Me.btnCancelTests.Text = "Cancel Tests"
                              Me.lblMapiWait.Hide()
                              Me.lblMigStart_StartTime_Deatil.Hide()
                              Me.lblMigStart_StartTime.Hide()
                              Me.lblMigStart_CopyFiles.Hide()
                              Me.pbjobstart.Hide()
                              KryptonMessageBox.Show(Me, "Mapi test thread has been canceled and exited.", "Cancel Complete", MessageBoxButtons.OK, MessageBoxIcon.Information)

                          End Sub)
            Else

                ' The migration console starts only when every source and target server and
                ' database test passed, no Office 365 step failed and nothing was canceled.
                Me.Invoke(Sub() Me.StartMigrationConsole(False))

            End If

        End If


    End Sub


#End Region


End Class
