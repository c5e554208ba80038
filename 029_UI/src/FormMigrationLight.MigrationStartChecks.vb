' Runs the ready checks that must pass before a migration console batch starts. The routine first
' confirms that four required files sit beside the executable. Unless a setting turns it off, it
' then resolves every source and target server host name through HostPing and waits at most two
' minutes for the result. After that it resets the MAPI test controls, sets the start-time label,
' initializes Mapi.NET and hands off to StartConsole_MapiTests on a background thread. Callers
' must check shouldReturn: when it is True, the wizard controls have been restored and the start
' was abandoned.
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Mapi.NET
Imports Ellerix.TORRADORCommon.HelperClass
Imports System.DirectoryServices.ActiveDirectory
Imports Ellerix.TORRADORCommon.DomainObjects.MigrationType.Additions
Imports UI.Helper.CEM.Management_Cem_Helper
Imports Ellerix.TORRADORCommon.Printers
Imports System.Threading
Imports System.IO
Imports Infragistics.Win.UltraWinListView
Imports Microsoft.Win32
Imports Infragistics.Win
Imports System.Text.RegularExpressions
Imports Infragistics.Win.UltraWinStatusBar
Imports Infragistics.Win.UltraWinTree
Imports Ellerix.TORRADORCommon.EllerixADHelperClass
Imports Ellerix.TORRADORCommon.EllerixADHelperClass.EllerixADHelper
Imports PowershellScriptingConfigurator
Imports Modioti

Partial Public Class FormMigrationLight
    Inherits System.Windows.Forms.Form

#Region " Member Variables "

#End Region

#Region "Migration Console Start Checks"
    ''' <summary>
    ''' shouldReturn is set to True on each early exit path, after the progress labels are hidden
    ''' and Back/Next are re-enabled. It stays False when the routine reaches the point of launching
    ''' the MAPI test thread.
    ''' </summary>
    Private Sub DoWizardStartMigrationConsole(ByRef shouldReturn As Boolean)
        tabsReviewAndMigrate.SelectedTab = pageReview.Tab
        Thread.CurrentThread.Join(0)
        shouldReturn = False

        migrationPack.IsDryRunMode = migrationPack.IsDryRunMode
        lblMigStart_CopyFiles.Visible = True
        lblMigStart_Environ.Visible = True
        lblMigStart_Environ_Deatil.Visible = True
        lblMigStart_StartTime.Visible = True
        lblMigStart_StartTime_Deatil.Visible = True
        butBack.Enabled = False
        pbjobstart.Visible = True
        btnNext.Enabled = False
        lblMigStart_Environ_Deatil.Text = "Waiting.."

        ' Each name is checked in My.Application.Info.DirectoryPath, the folder the application
        ' runs from. The first missing file stops the whole start.
        Dim fileList() As String = New String() {"MigConsole.exe", "MigrationManagerProcess.exe",
                                                 "Migration.Base.dll", "Migration.Common.dll"}

        For Each mcFile As String In fileList

            lblMigStart_Environ_Deatil.Text = "Checking " & mcFile

            ' This failure branch undoes the visibility changes made above, so the page looks as
            ' it did before the start attempt.
            If Not System.IO.File.Exists(My.Application.Info.DirectoryPath & "\" & mcFile) Then
                MsgBox("A key file " & mcFile & ", required by the application, is missing. Please restore this file or reinstall the application.", MsgBoxStyle.Critical, "Ready Check Failed")
                pbjobstart.Visible = False
                lblMigStart_CopyFiles.Visible = False
                lblMigStart_Environ.Visible = False
                lblMigStart_Environ_Deatil.Visible = False
                lblMigStart_StartTime.Visible = False
                lblMigStart_StartTime_Deatil.Visible = False
                lblMigStart_StartTime_ButGoNow.Visible = False
                lblMigStart_StartTime_ButCancel.Visible = False
                butBack.Enabled = True
                btnNext.Enabled = True
                shouldReturn = True
                Return
            End If

            ' Pumping messages between checks lets the "Checking ..." label repaint while the form
            ' stays on the UI thread.
            Application.DoEvents()
        Next mcFile

        lblMigStart_Environ_Deatil.Text = "File check's OK.."
        lblMigStart_Environ_Deatil.Refresh()

        Application.DoEvents()


        ' An exception anywhere in the host-name stage is swallowed by the empty Catch. Execution
        ' then carries on to the MAPI test setup as though the host tests had passed.
        Try

            ' Host tests run only when SkipHostNameTests reads as False. The default passed here
            ' is False, so a missing setting still runs the tests.
            If ObtainAppSetting("SkipHostNameTests", AppSettingType.Control, "Control", False, "") = False Then
                ' Names are stored in lower case so case variants collapse into one entry. For
                ' example, "EXCH01" and "exch01" produce a single host to resolve.
                Dim hostnames As List(Of String) = New List(Of String)
                'everything here needs name resolution
                'validate all server network names resolve
                For Each ms As MigrationSelection In migrationPack.MigrationSelections
                    ' Only matched selections contribute host names. Unmatched ones are ignored
                    ' entirely.
                    If ms.Matched Then
                        If Not hostnames.Contains(ms.SourceRecipient.SourceServerName.ToLower()) Then
                            hostnames.Add(ms.SourceRecipient.SourceServerName.ToLower())
                        End If

                        ' For an Exchange2019 target, target server names are never added, so only
                        ' source servers are resolved.
                        If migrationPack.MigrationType.TargetExchangeVersion = MigrationType.ExchangeVersion.Exchange2019 Then
                            'skip host check 2019 DRI but not 365
                        Else
                            If Not hostnames.Contains(ms.TargetRecipient.TargetServerName.ToLower()) Then
                                hostnames.Add(ms.TargetRecipient.TargetServerName.ToLower())

                                ' The regex matches an enum name ending in 2010, 2013, 2016 or
                                ' 2019. Because Exchange2019 is already excluded above, this
                                ' effectively covers 2010, 2013 and 2016. For example,
                                ' "Exchange2016" matches, while a name ending in "2007" does not.
                                If Regex.IsMatch(migrationPack.MigrationType.TargetExchangeVersion.ToString(), "201[0369]$") Then
                                    ' When the target server is found in _Exchange2010Servers, a
                                    ' CAS host is also added. That is either the server itself or,
                                    ' if it is not a CAS, a CAS in the same AD site. If no CAS is
                                    ' found, nothing extra is added.
                                    Dim ex2010Result As EX2010Server = Get2010OrHigherServer(ms.TargetRecipient.TargetServerName, _Exchange2010Servers)

                                    If ex2010Result IsNot Nothing Then
                                        If ex2010Result.IsCASServer Then
                                            If Not hostnames.Contains(ex2010Result.ServerName.ToLower()) Then
                                                hostnames.Add(ex2010Result.ServerName.ToLower())
                                            End If
                                        Else
                                            Dim ex2010Result_CAS As EX2010Server = Get2010CASServerbySite(ex2010Result.MemberofADSite, _Exchange2010Servers)

                                            If ex2010Result_CAS IsNot Nothing Then
                                                If Not hostnames.Contains(ex2010Result_CAS.ServerName.ToLower()) Then
                                                    hostnames.Add(ex2010Result_CAS.ServerName.ToLower())
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next


                lblMigStart_Environ_Deatil.Text = "Doing host tests..."
                Me.Refresh()

                ' An empty list skips HostPing entirely and counts as a pass.
                If hostnames.Count > 0 Then
                    Dim hping As New HostPing()
                    hping.ResolveHosts(hostnames)
                    ' The loop below polls every 100 ms and pumps messages, giving up after 120
                    ' seconds.
                    Dim startTime As DateTime = DateTime.Now

                    '2 minutes for large amount of servers.
                    Do While hping.IsRunning AndAlso DateTime.Now.Subtract(startTime).TotalSeconds <= 120
                        Application.DoEvents()
                        Threading.Thread.Sleep(100)
                    Loop


                    ' If resolution is still running when the wait expires, no results are
                    ' examined and the start goes ahead.
                    If Not hping.IsRunning Then
                        ' Any failure blocks the batch. The user can only decide whether to view
                        ' the report before the start is cancelled.
                        If hping.Results.TotalFailed <> 0 Then
                            'failure isn't ok
                            If hping.Results.TotalFailed <> 0 Then
                                If MsgBox("A problem was detected while testing name resolution that prevents this batch from being started. Show resolution results now?", MsgBoxStyle.YesNo, "Name resolution Failed") = MsgBoxResult.Yes Then
                                    Try
                                        ' The report goes to a new temp file opened in Notepad. If
                                        ' writing or launching throws, the same text is shown in a
                                        ' message box instead.
                                        Dim xfn As String = Path.GetTempFileName()
                                        File.WriteAllText(xfn, hping.UI_Results)

                                        System.Diagnostics.Process.Start("notepad.exe", xfn)
                                    Catch ex As Exception
                                        MsgBox(hping.UI_Results, MsgBoxStyle.Exclamation, "Could not create report file, data is below.")

                                    End Try
                                End If
                                pbjobstart.Visible = False
                                lblMigStart_CopyFiles.Visible = False
                                lblMigStart_Environ.Visible = False
                                lblMigStart_Environ_Deatil.Visible = False
                                lblMigStart_StartTime.Visible = False
                                lblMigStart_StartTime_Deatil.Visible = False
                                lblMigStart_StartTime_ButGoNow.Visible = False
                                lblMigStart_StartTime_ButCancel.Visible = False
                                butBack.Enabled = True
                                btnNext.Enabled = True
                                shouldReturn = True
                                Return
                            End If
                        Else
                            ' Warnings block only when the user answers Yes. Answering No
                            ' continues to the MAPI tests.
                            If hping.Results.TotalWarning <> 0 Then
                                'warnings  aren't ok
                                If MsgBox("During name resolution tests " & hping.Results.TotalWarning.ToString() & " host(s) had warnings. You can continue and ignore this or stop and view the resolution results. You would you like to stop and view the resolution results before starting this migration batch?", MsgBoxStyle.YesNo, "Name resolution warnings.") = MsgBoxResult.Yes Then
                                    Try
                                        Dim xfn As String = Path.GetTempFileName()
                                        File.WriteAllText(xfn, hping.UI_Results)

                                        System.Diagnostics.Process.Start("notepad.exe", xfn)
                                    Catch ex As Exception
                                        MsgBox(hping.UI_Results, MsgBoxStyle.Exclamation, "Could not create report file, data is below.")

                                    End Try
                                    pbjobstart.Visible = False
                                    lblMigStart_CopyFiles.Visible = False
                                    lblMigStart_Environ.Visible = False
                                    lblMigStart_Environ_Deatil.Visible = False
                                    lblMigStart_StartTime.Visible = False
                                    lblMigStart_StartTime_Deatil.Visible = False
                                    lblMigStart_StartTime_ButGoNow.Visible = False
                                    lblMigStart_StartTime_ButCancel.Visible = False
                                    butBack.Enabled = True
                                    btnNext.Enabled = True
                                    shouldReturn = True
                                    Return
                                End If
                            End If
                        End If
                    End If                                'end not running
                End If
            End If
        Catch
        End Try


        ' The cancel flag is cleared before the new test thread starts, so a cancel from an
        ' earlier run does not stop this one.
        cancelMapiTests = False
        btnCancelTests.Show()
        btnCancelTests.Enabled = True
        picWaitTests.Show()
        lblcurrentTask.Show()
        lblcurrentTask.BringToFront()
        lblMapiWait.Show()
        lblFailedDatabases.Hide()
        lblFailedServers.Hide()
        lblFailedServersWarning.Hide()
        ' Clearing the result lists is wrapped so that an error there cannot stop the test thread
        ' from launching.
        Try
            lvServerConnectionTestResults.Items.Clear()
            lvDatabaseConnectionTestResults.Items.Clear()
        Catch
        End Try

        ' The start button stays hidden while MAPI tests run, so the batch cannot be started by
        ' hand mid-test.
        btnStartMigration.Hide()

        If migrationPack.UISettings.UIMigrationOptions.MigrationStartTimeSet Then

            ' A result of zero or less means now is at or before the configured time. For example,
            ' with a start time of 14:00 and now at 13:30, the delayed-start text is shown. At
            ' 14:05 the immediate text is shown instead.
            If Date.Compare(Date.Now, migrationPack.UISettings.UIMigrationOptions.MigrationStartTime) <= 0 Then
                lblMigStart_StartTime_Deatil.Text = "Delayed Start Active, after MAPI tests."

            Else
                lblMigStart_StartTime_Deatil.Text = "Start immediately, after MAPI tests."

            End If

        Else
            lblMigStart_StartTime_Deatil.Text = "Start immediately, after MAPI tests."
        End If


        ' Mapi.NET is initialized here on the UI thread, before the test thread is created.
        Mapi.NET.Utils.Utils.Initialize(True, False)

        ' The routine returns as soon as the thread starts, and test results arrive through
        ' StartConsole_MapiTests. Because the thread is a background thread, it does not keep the
        ' process alive when the form closes.
        thMapiTests = New Thread(AddressOf StartConsole_MapiTests)
        thMapiTests.Name = "Mapi Connection Test Thread"
        thMapiTests.IsBackground = True
        thMapiTests.Start()
    End Sub

#End Region

End Class
