' Runs the connection tests that gate the start of a migration, then either opens the results tab
' or starts the migration console. The source side runs first. An Office 365 source first gets its
' service accounts put into the security group, full access granted on the jump mailbox and a
' password set, and then its MAPI connections are checked; any other source is checked directly.
' If the target is Office 365 the same setup runs for it, and then the target connections are
' always checked. Every UI change goes through Me.Invoke, the cancelMapiTests flag is polled
' between steps, and every exit path ends at the leave label, which picks the outcome from
' hasErrors and the cancel flag.
Imports System.IO
Imports System.Xml.Serialization
Imports System.Threading
Imports System.DirectoryServices
Imports ComponentFactory.Krypton.Toolkit
Imports UI.Console.Command
Imports Migration.Common
Imports Migration.Common.Log
Imports System.ServiceProcess
Imports System.Text.RegularExpressions
Imports System.Security.Cryptography
Imports Microsoft.Win32
Imports UI.Console
Imports System.Runtime.Serialization.Formatters.Binary
Imports Ellerix.MSOL

Partial Public Class FormMigrationLight
    Inherits Form

    ''' <summary>
    ''' Sets up, tests and reports source and target connections, then starts the migration only
    ''' when nothing failed and nothing was canceled. The "Once" fields live on the form, so setup
    ''' steps that succeeded are skipped when the tests run again.
    ''' </summary>
    Private Sub StartConsole_MapiTests()
        ' Any failure or missing prerequisite sets this flag. At leave it keeps the automatic
        ' start from running and brings the results tab forward.
        Dim hasErrors As Boolean = False
        ' Set only by a failed source database. The target partial-failure branch reads it so that
        ' it does not show a start button which the source database check already hid.
        Dim sourceDatabaseFailed As Boolean = False
        ' Shared by the source and target site loops. Once any site has failed on every server, a
        ' later partly failed site, even on the target side, does not bring the start button back.
        Dim siteFailed As Boolean = False

        ' The source kind picks the branch. A non-Office 365 source goes straight to the
        ' connection check, while an Office 365 source needs account and permission setup first.
        If Not migrationPack.IsOffice365BasedSource Then
            Try
                ' The start button stays hidden while the tests run. Only the partial-failure
                ' branches below show it again.
                Me.Invoke(New EmptyDelegate(Sub()
                                                btnStartMigration.Hide()
                                            End Sub))

                ' The results hold two lists of Info entries, servers and databases. Each entry
                ' carries a Success flag, and the code below also reads its Site and Name.
                Dim result As MapiConnectionResults = CheckSourceMapiConnections()

                ' The check can take a while, so the cancel flag is read straight after it, before
                ' any result is acted on.
                If cancelMapiTests Then
                    GoTo leave
                End If

                ' The cancel flag is read after each server entry, so a cancel stops the walk
                ' between entries and goes to leave.
                For Each Server In result.ServerList
                    Dim server_map As MapiConnectionResults.Info = Server
                    If server_map.Success = True Then
                        Me.Invoke(New EmptyDelegate(Sub()

                                                    End Sub))
                    Else
                        Me.Invoke(New EmptyDelegate(Sub()

                                                    End Sub))
                    End If

                    If cancelMapiTests Then
                        GoTo leave
                    End If
                Next

                ' Databases are walked the same way as servers, with a cancel check after each
                ' entry.
                For Each Database In result.DBList
                    Dim db_map As MapiConnectionResults.Info = Database
                    If db_map.Success = True Then
                        Me.Invoke(New EmptyDelegate(Sub()

                                                    End Sub))
                    Else
                        Me.Invoke(New EmptyDelegate(Sub()

                                                    End Sub))
                    End If

                    If cancelMapiTests Then
                        GoTo leave
                    End If
                Next

                ' An empty server list is handled first. It is reported as one synthetic row with
                ' a fresh GUID key, an error icon and the text "<All Servers>", because All over
                ' an empty list would return True and land in the all-failed branch instead.
                If result.ServerList.Count = 0 Then
                    hasErrors = True
                    Me.Invoke(New EmptyDelegate(Sub()

                                                    Dim item = lvServerConnectionTestResults.Items.Add(Guid.NewGuid.ToString)
                                                    item.SubItems.Item("success").Value = My.Resources.NotOK16
                                                    item.SubItems.Item("name").Value = "<All Servers>"
                                                    item.SubItems.Item("site").Value = ""
                                                    item.Value = "ERROR"
                                                    item.SubItems.Item("errortext").Value = "All connection types have been excluded.  Please review the source CAS exclusions and ensure there is at least one available connection point."

                                                End Sub))
                Else

                    ' The list is known to be non-empty here, so All(Success = False) means every
                    ' candidate server failed. That shows the blocking label rather than the
                    ' warning, and the start button stays hidden.
                    If (Aggregate sr In result.ServerList Into All(sr.Success = False)) Then

                        hasErrors = True

                        Me.Invoke(New EmptyDelegate(Sub()
                                                        'All migration candidate servers have failed.
                                                        lblFailedServers.Show()
                                                        lblFailedServersWarning.Hide()

                                                    End Sub))

                    Else

                        ' Sorting and then grouping by Site judges each site on its own. If every
                        ' server in a site failed, the blocking label is shown. If only some
                        ' failed, the warning and the start button are shown so the user can go on
                        ' by hand, but hasErrors still stops the automatic start. A site with no
                        ' failures changes nothing, and once a site has failed fully a partly
                        ' failed one changes nothing either, so the start button stays hidden.
                        For Each r In result.ServerList.OrderBy(Function(s) s.Site).GroupBy(Function(s) s.Site)
                            If cancelMapiTests Then
                                GoTo leave
                            End If
                            ' Example: site "A" has one working and one failed server, and site
                            ' "B" has two failed servers. Sorting visits A first, which shows the
                            ' button and the warning. B then hides the button and shows the
                            ' blocking label. If the names were reversed, B would come first, set
                            ' siteFailed, and A would be skipped, so the button ends up hidden
                            ' either way.
                            If (Aggregate sr In r Into All(sr.Success = False)) Then
                                hasErrors = True
                                ' Checking All over the group before Any lets a fully failed site
                                ' win over the partial test in the branch below.
                                siteFailed = True
                                Me.Invoke(New EmptyDelegate(Sub()
                                                                'All servers of a site have failed
                                                                btnStartMigration.Hide()
                                                                lblFailedServers.Show()
                                                                lblFailedServersWarning.Hide()

                                                            End Sub))
                            ElseIf Not (From sr In r
                            Where sr.Success = False).Any Then

                            ElseIf Not siteFailed Then
                                ' A partly failed site still counts as an error, so the migration
                                ' does not start by itself. The button shown here lets the user
                                ' start it by hand from the results tab.
                                hasErrors = True
                                Me.Invoke(New EmptyDelegate(Sub()
                                                                'One or more servers of a site have failed.

                                                                btnStartMigration.Show()
                                                                lblFailedServersWarning.Show()
                                                                lblFailedServers.Hide()

                                                            End Sub))
                            End If
                        Next
                    End If
                End If

                ' Runs after the server evaluation so its Hide calls override whatever labels and
                ' button the site loop left. A single failed source database blocks the start
                ' whatever the servers did.
                If (From sr In result.DBList
                        Where sr.Success = False).Any Then

                    hasErrors = True
                    sourceDatabaseFailed = True

                    Me.Invoke(New EmptyDelegate(Sub()
                                                    'One Database failed and therefore all values whould be disabled to go to the next step.

                                                    btnStartMigration.Hide()
                                                    lblFailedServersWarning.Hide()
                                                    lblFailedServers.Hide()
                                                    lblFailedDatabases.Show()
                                                End Sub))

                End If

            Catch ex As Exception
                ' Appends the message and stack trace to UnhandledExceptions.txt in the
                ' application folder, stamped with the sortable "s" time format. A vendor-named
                ' token in the stack trace is replaced case-insensitively with "Application".
                System.IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - Current Method: FormMigration.DoWizardStartMigrationConsole" & vbNewLine & vbTab & ex.Message & vbNewLine & Replace(ex.StackTrace, "Ellerix", "Application", , , vbTextCompare) & vbNewLine & vbNewLine)
                ' MsgBox is modal, so this thread waits until the user closes the dialog before
                ' hasErrors is set and the method goes on to the target side.
                MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "Error while testing source connections:")
                hasErrors = True

            End Try
        Else
            ' The Office 365 source branch does its setup first and then repeats the same
            ' connection evaluation as the other branch.
            Try
                Me.Invoke(New EmptyDelegate(Sub()
                                                btnStartMigration.Hide()
                                            End Sub))

                '' Add all source Office 365 service accounts to the Ellerix Security group
                If migrationPack.SourceOffice365Info.ServiceAccounts Is Nothing Then
                    ' Each missing prerequisite sets hasErrors and jumps straight to leave. That
                    ' skips the rest of the source work, the target setup and the target check,
                    ' and the wrap-up then opens the results tab.
                    hasErrors = True
                    GoTo leave
                End If
                ' The empty-list check also guarantees that ServiceAccounts.Item(0) exists for the
                ' password step below.
                If migrationPack.SourceOffice365Info.ServiceAccounts.Count = 0 Then
                    hasErrors = True
                    GoTo leave
                End If
                If migrationPack.SourceOffice365Info.JumpMailbox Is Nothing Then
                    hasErrors = True
                    GoTo leave
                End If
                If migrationPack.SourceOffice365Info.JumpMailbox.AutoDiscoverInfo Is Nothing Then
                    hasErrors = True
                    GoTo leave
                End If
                If migrationPack.SourceOffice365Info.Office365SecurityGroup Is Nothing Then
                    hasErrors = True
                    GoTo leave
                End If

                ' The flag is a form field, so it carries over to the next run. It is set only
                ' after the proxy call returns without throwing, so a failed attempt is tried
                ' again next time.
                If _Office365SourceServiceAccountsAddedToSecurityGroupOnce = False Then

                    Try
                        Me.Invoke(New EmptyDelegate(Sub()
                                                        lblCurrentTask_Text = "Adding all Source service accounts to the Ellerix Office 365 Security Group"

                                                    End Sub))

                        ' Passes the source admin credentials, the security group GUID as a
                        ' string, and the list that GetListOFServiceAccountForGroupMembership
                        ' builds from the source settings.
                        Ellerix365Proxy.AppendDistributionGroupMembership(migrationPack.SourceOffice365Info.Office365UserName,
                                                                           migrationPack.SourceOffice365Info.Office365Password, migrationPack.SourceOffice365Info.Office365SecurityGroup.Group.Guid.ToString, migrationPack.SourceOffice365Info.GetListOFServiceAccountForGroupMembership)

                        _Office365SourceServiceAccountsAddedToSecurityGroupOnce = True

                    Catch ex As Exception
                        ' A failure is logged and shown but does not leave, so the full-access and
                        ' password steps still run and hasErrors decides the outcome at the end.
                        System.IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - Current Method: FormMigration.DoWizardStartMigrationConsole" & vbNewLine & vbTab & ex.Message & vbNewLine & Replace(ex.StackTrace, "Ellerix", "Application", , , vbTextCompare) & vbNewLine & vbNewLine)
                        MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "Error while updating the Source Ellerix Office 365 Security Group.")
                        hasErrors = True

                    End Try
                End If
                ' A cancel requested during the group update stops the setup here, before any
                ' mailbox permission changes.
                If cancelMapiTests Then
                    GoTo leave
                End If

                'Give Ellerix Office 365 Service mailbox isFullAccess Permission for Source Office 365 security group
                If _Office365SourceSecurityGroupAddedToJumpMailboxOnce = False Then
                    ' Guarded by its own form field, separate from the group-membership flag, so a
                    ' run where only this step failed retries just this step.
                    Try
                        Me.Invoke(New EmptyDelegate(Sub()
                                                        lblCurrentTask_Text = "Granting FullAccess to the Source Ellerix Office 365 Security Group.."

                                                    End Sub))

                        ' Grants full access on the jump mailbox, identified by its ID, to the
                        ' security group, identified by its GUID string.
                        Ellerix365Proxy.AddFullAccessMailboxPermission(migrationPack.SourceOffice365Info.Office365UserName,
                                                                           migrationPack.SourceOffice365Info.Office365Password, migrationPack.SourceOffice365Info.JumpMailbox.JumpMailbox.ID, migrationPack.SourceOffice365Info.Office365SecurityGroup.Group.Guid.ToString)

                        _Office365SourceSecurityGroupAddedToJumpMailboxOnce = True

                    Catch ex As Exception
                        System.IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - Current Method: FormMigration.DoWizardStartMigrationConsole" & vbNewLine & vbTab & ex.Message & vbNewLine & Replace(ex.StackTrace, "Ellerix", "Application", , , vbTextCompare) & vbNewLine & vbNewLine)
                        MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "Error while updating the Ellerix Office 365 Service Mailbox.")
                        hasErrors = True

                    End Try
                End If
                If cancelMapiTests Then
                    GoTo leave
                End If

                'Set password for Source Office 365 service account.
                Try
                    ' The password step has no "Once" flag and runs on every call, and only the
                    ' first service account in the list gets the password.
                    Me.Invoke(New EmptyDelegate(Sub()
                                                    lblCurrentTask_Text = "Setting password for Source Office 365 service account.." & migrationPack.SourceOffice365Info.ServiceAccounts.Item(0).DispalyName

                                                End Sub))

                    ' The password comes from Office365CalculatedPassword applied to the source
                    ' organisation GUID. New Guid throws if OrgGUID is not in GUID format, which
                    ' lands in the catch below and sets hasErrors.
                    Ellerix365Proxy.SetMsolUserPassword(migrationPack.SourceOffice365Info.Office365UserName,
                                                                               migrationPack.SourceOffice365Info.Office365Password, migrationPack.SourceOffice365Info.ServiceAccounts.Item(0).Guid, PowershellProxyInstance.Office365CalculatedPassword(New Guid(migrationPack.SourceEnvironment.ExchangeOrgInfo.OrgGUID)), False)

                Catch ex As Exception
                    System.IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - Current Method: FormMigration.DoWizardStartMigrationConsole" & vbNewLine & vbTab & ex.Message & vbNewLine & Replace(ex.StackTrace, "Ellerix", "Application", , , vbTextCompare) & vbNewLine & vbNewLine)
                    MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "Error while setting password on the Ellerix Office 365 Service account.")
                    hasErrors = True

                End Try
                If cancelMapiTests Then
                    GoTo leave
                End If

                ' The connection check runs after all three setup steps whether or not they
                ' succeeded, because their catches set hasErrors but do not leave.
                Dim result As MapiConnectionResults = CheckSourceMapiConnections()

                If cancelMapiTests Then
                    GoTo leave
                End If

                ' As in the non-Office 365 branch, the cancel flag is read after each server
                ' entry.
                For Each Server In result.ServerList
                    Dim server_map As MapiConnectionResults.Info = Server
                    If server_map.Success = True Then
                        Me.Invoke(New EmptyDelegate(Sub()

                                                    End Sub))
                    Else
                        Me.Invoke(New EmptyDelegate(Sub()

                                                    End Sub))
                    End If

                    If cancelMapiTests Then
                        GoTo leave
                    End If
                Next

                For Each Database In result.DBList
                    Dim db_map As MapiConnectionResults.Info = Database
                    If db_map.Success = True Then
                        Me.Invoke(New EmptyDelegate(Sub()

                                                    End Sub))
                    Else
                        Me.Invoke(New EmptyDelegate(Sub()

                                                    End Sub))
                    End If

                    If cancelMapiTests Then
                        GoTo leave
                    End If
                Next

                ' An empty server list gets the same synthetic "<All Servers>" row before any All
                ' test, for the same empty-list reason.
                If result.ServerList.Count = 0 Then
                    hasErrors = True
                    Me.Invoke(New EmptyDelegate(Sub()

                                                    Dim item = lvServerConnectionTestResults.Items.Add(Guid.NewGuid.ToString)
                                                    item.SubItems.Item("success").Value = My.Resources.NotOK16
                                                    item.SubItems.Item("name").Value = "<All Servers>"
                                                    item.SubItems.Item("site").Value = ""
                                                    item.Value = "ERROR"
                                                    item.SubItems.Item("errortext").Value = "All connection types have been excluded.  Please review the source CAS exclusions and ensure there is at least one available connection point."

                                                End Sub))
                Else

                    ' The list is non-empty here, so this is True only when every server failed.
                    If (Aggregate sr In result.ServerList Into All(sr.Success = False)) Then

                        hasErrors = True

                        Me.Invoke(New EmptyDelegate(Sub()
                                                        'All migration candidate servers have failed.
                                                        lblFailedServers.Show()
                                                        lblFailedServersWarning.Hide()

                                                    End Sub))

                    Else

                        ' Sites are judged one by one, as in the non-Office 365 branch; after a
                        ' fully failed site a partly failed one changes nothing.
                        For Each r In result.ServerList.OrderBy(Function(s) s.Site).GroupBy(Function(s) s.Site)
                            If cancelMapiTests Then
                                GoTo leave
                            End If
                            ' A fully failed site sets siteFailed, which also blocks the button in
                            ' the target loop later in this call.
                            If (Aggregate sr In r Into All(sr.Success = False)) Then
                                hasErrors = True
                                siteFailed = True
                                Me.Invoke(New EmptyDelegate(Sub()
                                                                'All servers of a site have failed
                                                                btnStartMigration.Hide()
                                                                lblFailedServers.Show()
                                                                lblFailedServersWarning.Hide()

                                                            End Sub))
                            ElseIf Not (From sr In r
                            Where sr.Success = False).Any Then

                            ElseIf Not siteFailed Then
                                ' Still an error, so there is no automatic start, but the button
                                ' lets the user continue by hand.
                                hasErrors = True
                                Me.Invoke(New EmptyDelegate(Sub()
                                                                'One or more servers of a site have failed.

                                                                btnStartMigration.Show()
                                                                lblFailedServersWarning.Show()
                                                                lblFailedServers.Hide()

                                                            End Sub))
                            End If
                        Next
                    End If
                End If

                ' Evaluated after the servers so the database outcome has the final say over the
                ' button and labels.
                If (From sr In result.DBList
                        Where sr.Success = False).Any Then

                    hasErrors = True
                    sourceDatabaseFailed = True

                    Me.Invoke(New EmptyDelegate(Sub()
                                                    'One Database failed and therefore all values whould be disabled to go to the next step.

                                                    btnStartMigration.Hide()
                                                    lblFailedServersWarning.Hide()
                                                    lblFailedServers.Hide()
                                                    lblFailedDatabases.Show()
                                                End Sub))

                End If

            Catch ex As Exception
                ' Same logging as the other catches. An exception anywhere in this branch skips
                ' its remaining steps but still falls through to the target setup.
                System.IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - Current Method: FormMigration.DoWizardStartMigrationConsole" & vbNewLine & vbTab & ex.Message & vbNewLine & Replace(ex.StackTrace, "Ellerix", "Application", , , vbTextCompare) & vbNewLine & vbNewLine)
                MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "Error while testing source connections:")
                hasErrors = True

            End Try

        End If

        'Office 365 based Target Environment setup 
        If migrationPack.IsOffice365BasedTarget = True AndAlso Not cancelMapiTests Then
            '   All Ellerix Security group and service account Setup for Office 365 based Target

            ' Add all target Office 365 service accounts to the Office 365 Security group
            If migrationPack.TargetOffice365Info.ServiceAccounts Is Nothing Then
                ' Target setup is skipped entirely when the target is not Office 365 or a cancel
                ' is already pending. A missing target prerequisite here ends the run without
                ' testing target connections.
                hasErrors = True
                GoTo leave
            End If
            ' Guarantees that ServiceAccounts.Item(0) exists for the target password step.
            If migrationPack.TargetOffice365Info.ServiceAccounts.Count = 0 Then
                hasErrors = True
                GoTo leave
            End If
            If migrationPack.TargetOffice365Info.JumpMailbox Is Nothing Then
                hasErrors = True
                GoTo leave
            End If
            If migrationPack.TargetOffice365Info.JumpMailbox.AutoDiscoverInfo Is Nothing Then
                hasErrors = True
                GoTo leave
            End If
            If migrationPack.TargetOffice365Info.Office365SecurityGroup Is Nothing Then
                hasErrors = True
                GoTo leave
            End If

            ' The target "Once" flags are separate fields from the source ones, so source and
            ' target each get their group set up exactly once per form.
            If _Office365ServiceAccountsAddedToSecurityGroupOnce = False Then
                Try
                    Me.Invoke(New EmptyDelegate(Sub()
                                                    lblCurrentTask_Text = "Adding all Target service accounts to the Ellerix Office 365 Security Group"
                                                End Sub))

                    ' Uses the target admin credentials and the target security group GUID. The
                    ' account list comes from GetListOFServiceAccountForGroupMembership on the
                    ' target settings.
                    Ellerix365Proxy.AppendDistributionGroupMembership(migrationPack.TargetOffice365Info.Office365UserName,
                                                                       migrationPack.TargetOffice365Info.Office365Password, migrationPack.TargetOffice365Info.Office365SecurityGroup.Group.Guid.ToString, migrationPack.TargetOffice365Info.GetListOFServiceAccountForGroupMembership)

                    ' Set only when the call returned without an exception.
                    _Office365ServiceAccountsAddedToSecurityGroupOnce = True
                Catch ex As Exception
                    System.IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - Current Method: FormMigration.DoWizardStartMigrationConsole" & vbNewLine & vbTab & ex.Message & vbNewLine & Replace(ex.StackTrace, "Ellerix", "Application", , , vbTextCompare) & vbNewLine & vbNewLine)
                    MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "Error while updating the Target Ellerix Office 365 Security Group.")
                    hasErrors = True

                End Try
            End If
            ' A cancel during the group update stops here, before the mailbox permission step.
            If cancelMapiTests Then
                GoTo leave
            End If

            'Give Ellerix Office 365 Service mailbox isFullAccess Permission for target Office 365 security group
            If _Office365SecurityGroupAddedToJumpMailboxOnce = False Then
                Try
                    Me.Invoke(New EmptyDelegate(Sub()
                                                    lblCurrentTask_Text = "Granting FullAccess to the Target Ellerix Office 365 Security Group.."

                                                End Sub))

                    ' Grants full access on the target jump mailbox to the target security group.
                    Ellerix365Proxy.AddFullAccessMailboxPermission(migrationPack.TargetOffice365Info.Office365UserName,
                                                                       migrationPack.TargetOffice365Info.Office365Password, migrationPack.TargetOffice365Info.JumpMailbox.JumpMailbox.ID, migrationPack.TargetOffice365Info.Office365SecurityGroup.Group.Guid.ToString)

                    ' Marked done only after success, so a failure is retried on the next run.
                    _Office365SecurityGroupAddedToJumpMailboxOnce = True
                Catch ex As Exception
                    System.IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - Current Method: FormMigration.DoWizardStartMigrationConsole" & vbNewLine & vbTab & ex.Message & vbNewLine & Replace(ex.StackTrace, "Ellerix", "Application", , , vbTextCompare) & vbNewLine & vbNewLine)
                    MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "Error while updating the Ellerix Office 365 Service Mailbox.")
                    hasErrors = True

                End Try
            End If

            ' Checked again so a cancel during the permission step skips the password change.
            If cancelMapiTests Then
                GoTo leave
            End If

            'Set password for Target Office 365 service account.
            Try
                ' Runs on every call and touches only the first target service account.
                Me.Invoke(New EmptyDelegate(Sub()
                                                lblCurrentTask_Text = "Setting password for Target Office 365 service account.." & migrationPack.TargetOffice365Info.ServiceAccounts.Item(0).DispalyName

                                            End Sub))

                ' The password comes from Office365CalculatedPassword applied to the target
                ' organisation GUID. A malformed OrgGUID makes New Guid throw, and the catch
                ' handles it.
                Ellerix365Proxy.SetMsolUserPassword(migrationPack.TargetOffice365Info.Office365UserName,
                                                                           migrationPack.TargetOffice365Info.Office365Password, migrationPack.TargetOffice365Info.ServiceAccounts.Item(0).Guid, PowershellProxyInstance.Office365CalculatedPassword(New Guid(migrationPack.TargetEnvironment.ExchangeOrgInfo.OrgGUID)), False)

            Catch ex As Exception
                System.IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - Current Method: FormMigration.DoWizardStartMigrationConsole" & vbNewLine & vbTab & ex.Message & vbNewLine & Replace(ex.StackTrace, "Ellerix", "Application", , , vbTextCompare) & vbNewLine & vbNewLine)
                MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "Error while setting password on the Ellerix Office 365 Service account.")
                hasErrors = True

            End Try

            ' A cancel here skips the target connection check and goes straight to the wrap-up.
            If cancelMapiTests Then
                GoTo leave
            End If

        End If

        ' The target connection check runs for every target kind. It appends to the same list
        ' views the source check filled.
        Try

            ' The cancel flag is read right after the check returns, before any result is used.
            Dim result As MapiConnectionResults = CheckTargetMapiConnections()

            If cancelMapiTests Then
                GoTo leave
            End If

            For Each Server In result.ServerList
                Dim server_map As MapiConnectionResults.Info = Server
                ' Entries whose Name is already a key in the server list view are skipped, so a
                ' server seen on both sides appears once.
                If lvServerConnectionTestResults.Items.Exists(server_map.Name) Then

                Else
                    ' In this loop the cancel flag is read only for servers not already listed.
                    If cancelMapiTests Then
                        GoTo leave
                    End If
                    If server_map.Success = True Then
                        Me.Invoke(New EmptyDelegate(Sub()

                                                    End Sub))
                    Else
                        Me.Invoke(New EmptyDelegate(Sub()

                                                    End Sub))
                    End If
                End If

            Next

            For Each Database In result.DBList
                Dim db_map As MapiConnectionResults.Info = Database
                ' Here the cancel check comes before the name test, so it runs for every database,
                ' including ones already listed.
                If cancelMapiTests Then
                    GoTo leave
                End If
                ' Databases already in the list view by name are skipped, as for servers.
                If lvDatabaseConnectionTestResults.Items.Exists(db_map.Name) Then

                Else
                    If db_map.Success = True Then
                        Me.Invoke(New EmptyDelegate(Sub()

                                                    End Sub))
                    Else
                        Me.Invoke(New EmptyDelegate(Sub()

                                                    End Sub))
                    End If
                End If

            Next

            ' An empty target server list gets the same synthetic error row as the source side,
            ' before the All test.
            If result.ServerList.Count = 0 Then
                hasErrors = True
                Me.Invoke(New EmptyDelegate(Sub()

                                                Dim item = lvServerConnectionTestResults.Items.Add(Guid.NewGuid.ToString)
                                                item.SubItems.Item("success").Value = My.Resources.NotOK16
                                                item.SubItems.Item("name").Value = "<All Servers>"
                                                item.SubItems.Item("site").Value = ""
                                                item.Value = "ERROR"
                                                item.SubItems.Item("errortext").Value = "All connection types have been excluded.  Please review the source CAS exclusions and ensure there is at least one available connection point."

                                            End Sub))
            Else

                ' Non-empty here, so this is True only when every target server failed.
                If (Aggregate sr In result.ServerList Into All(sr.Success = False)) Then

                    hasErrors = True

                    Me.Invoke(New EmptyDelegate(Sub()
                                                    'All migration candidate servers have failed.
                                                    lblFailedServers.Show()
                                                    lblFailedServersWarning.Hide()

                                                End Sub))
                Else

                    ' Per-site evaluation as on the source side; a partial failure shows the start
                    ' button, unless a site failed fully, but keeps hasErrors set.
                    For Each r In result.ServerList.OrderBy(Function(s) s.Site).GroupBy(Function(s) s.Site)
                        If cancelMapiTests Then
                            GoTo leave
                        End If
                        ' A fully failed target site sets siteFailed and hides the button,
                        ' whatever the source side showed.
                        If (Aggregate sr In r Into All(sr.Success = False)) Then
                            hasErrors = True
                            siteFailed = True
                            Me.Invoke(New EmptyDelegate(Sub()
                                                            'All servers of a site have failed
                                                            btnStartMigration.Hide()
                                                            lblFailedServers.Show()
                                                            lblFailedServersWarning.Hide()

                                                        End Sub))
                        ElseIf Not (From sr In r
                      Where sr.Success = False).Any Then

                        ElseIf Not siteFailed Then
                            ' siteFailed may already be True from the source loop, in which case
                            ' this partial branch never runs.
                            hasErrors = True
                            Me.Invoke(New EmptyDelegate(Sub()
                                                            'One or more servers of a site have failed.

                                                            If Not sourceDatabaseFailed Then
                                                                btnStartMigration.Show()
                                                            End If
                                                            lblFailedServersWarning.Show()
                                                            lblFailedServers.Hide()

                                                        End Sub))
                        End If
                    Next
                End If
            End If

            ' Any failed target database hides the button and shows the database label. It runs
            ' after the site loop so it overrides it.
            If (From sr In result.DBList
                    Where sr.Success = False).Any Then

                ' sourceDatabaseFailed is not set here because nothing after this point reads it.
                hasErrors = True

                Me.Invoke(New EmptyDelegate(Sub()
                                                'One Database failed and therefore all values whould be disabled to go to the next step.

                                                btnStartMigration.Hide()
                                                lblFailedServersWarning.Hide()
                                                lblFailedServers.Hide()
                                                lblFailedDatabases.Show()
                                            End Sub))

            End If

        Catch ex As Exception
            ' A failure in the target check is logged and shown. hasErrors then sends the wrap-up
            ' to the results tab.
            System.IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - Current Method: FormMigration.DoWizardStartMigrationConsole" & vbNewLine & vbTab & ex.Message & vbNewLine & Replace(ex.StackTrace, "Ellerix", "Application", , , vbTextCompare) & vbNewLine & vbNewLine)
            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "Error while testing target connections:")
            hasErrors = True

        End Try
' Reached by falling through or by any GoTo above. The current-task label is always cleared here
' before the outcome is chosen.
leave:
        Me.Invoke(New EmptyDelegate(Sub()
                                        lblcurrentTask.Text = ""

                                    End Sub))
        ' hasErrors is tested before the cancel flag. A run that had an error and was then
        ' canceled shows the results tab, not the cancel message.
        If hasErrors = True Then

            Me.Invoke(New EmptyDelegate(Sub()
                                            ' Back and Next are enabled again so the user can
                                            ' leave the review step or move on after reading the
                                            ' results.
                                            butBack.Enabled = True
                                            btnNext.Enabled = True

                                            picWaitTests.Hide()

                                            btnCancelTests.Hide()
                                            ' The cancel button's text is reset, ready for the
                                            ' next test run.
                                            btnCancelTests.Text = "Cancel Tests"

                                            ' The results tab is made visible and selected, so the
                                            ' failed rows and labels set above are what the user
                                            ' sees.
                                            pageConnectTestResults.Tab.Visible = True
                                            tabsReviewAndMigrate.SelectedTab = pageConnectTestResults.Tab

                                            lblMapiWait.Hide()
                                            lblMigStart_StartTime_Deatil.Hide()
                                            lblMigStart_StartTime.Hide()
                                            lblMigStart_CopyFiles.Hide()
                                            pbjobstart.Hide()
                                        End Sub))

        Else
            ' A canceled run with no errors resets the same controls but leaves the results tab as
            ' it was, and reports the cancel in a message box instead.
            If cancelMapiTests = True Then
                Me.Invoke(New EmptyDelegate(Sub()
                                                butBack.Enabled = True
                                                btnNext.Enabled = True

                                                picWaitTests.Hide()
                                                btnCancelTests.Hide()
                                                btnCancelTests.Text = "Cancel Tests"

                                                lblMapiWait.Hide()
                                                lblMigStart_StartTime_Deatil.Hide()
                                                lblMigStart_StartTime.Hide()
                                                lblMigStart_CopyFiles.Hide()
                                                pbjobstart.Hide()

                                                ' The Krypton message box is owned by the form, so
                                                ' it shows over it while this delegate runs on the
                                                ' UI thread.
                                                KryptonMessageBox.Show(Me, "Mapi test thread has been canceled and exited.", "Cancel Complete", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                                            End Sub))
            Else

                Me.Invoke(New EmptyDelegate(Sub()
                                                ' Reached only when no step set hasErrors and no
                                                ' cancel was requested. The migration console starts
                                                ' on the UI thread with False as its argument.
                                                StartMigrationConsole(False)

                                            End Sub))

            End If
        End If

    End Sub
End Class
