' Runs the wizard's pre-start checks on the UI thread, then hands off to a background MAPI
' connection test. It shows the review tab and locks navigation. It verifies that five required
' files sit beside the application. Unless the SkipHostNameTests control setting is true, it
' gathers server host names from matched selections and resolves them with HostPing, polling for
' up to 120 seconds. A missing file, a failed resolution, or a warning the user chooses to inspect
' restores the form controls and sets shouldReturn to True so the caller stops; otherwise Mapi.NET
' is initialized and StartConsole_MapiTests starts on its own thread.
Imports System.Threading
Imports Modioti
Imports PSProxyClient.ImSOnlineProxy
Imports Mapi.NET
Imports System.Security.Principal
Imports Infragistics.Win.UltraWinTabControl
Imports Infragistics.Win
Imports UI.Ad.Browser

Partial Public Class FormMigration
    Inherits System.Windows.Forms.Form

#Region "Console Starter"
    ''' <summary>
    ''' shouldReturn tells the caller whether to stop. It is set to False early and becomes True
    ''' only on the three abort paths, each of which first hides the progress labels and re-enables
    ''' Back and Next.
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
        ' Back and Next stay disabled while checks run, so the user cannot leave the page midway;
        ' every abort path turns both back on.
        butBack.Enabled = False

        pbjobstart.Visible = True


        btnNext.Enabled = False

        lblMigStart_Environ_Deatil.Text = "Waiting.."

        ' Each name is looked up only in the application's install directory, so a copy elsewhere
        ' on the machine does not satisfy the check.
        Dim filesTocheck() = {"ExchangeDelegatesProcessor.exe", "MigConsole.exe", "MigrationManagerProcess.exe", "Migration.Base.dll", "Migration.Common.dll"}

        For Each mFile In filesTocheck
            lblMigStart_Environ_Deatil.Text = "Checking " & mFile
            ' The Then branch is empty; only a missing file triggers the abort below.
            If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\" & mFile) = True Then
            Else
                MsgBox("A key file " & mFile & ", required by the application, is missing. Please restore this file or reinstall the application.", vbCritical, "Ready Check Failed")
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
            ' The loop runs on the UI thread, so DoEvents lets the "Checking ..." label repaint
            ' between files.
            Application.DoEvents()
        Next

        lblMigStart_Environ_Deatil.Text = "File check's OK.."
        lblMigStart_Environ_Deatil.Refresh()
        Application.DoEvents()
        ' Any exception from the setting lookup, the host list build or the ping is swallowed by
        ' this Try, and the method continues to the MAPI stage.
        Try
            ' The default passed is False, so host tests run unless the setting resolves to True.
            If Ellerix.TORRADORCommon.HelperClass.ObtainAppSetting(Ellerix.TORRADORCommon.KeySetting.SkipHostNameTests.ToString, Ellerix.TORRADORCommon.HelperClass.AppSettingType.Control, "Control", False, "") = False Then
                Dim nhList As New List(Of String)
                ' Only matched selections contribute. Names are lowercased before the duplicate
                ' check, so "EX01" and "ex01" are resolved once.
                For Each msel As Ellerix.TORRADORCommon.DomainObjects.MigrationSelection In migrationPack.MigrationSelections
                    If msel.Matched = True Then
                        If nhList.Contains(msel.SourceRecipient.SourceServerName.ToLower) = False Then
                            nhList.Add(msel.SourceRecipient.SourceServerName.ToLower)
                        End If
                        ' For an Exchange2016 target only the source server is added; no target or
                        ' CAS host is tested.
                        If migrationPack.MigrationType.TargetExchangeVersion <> Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.Exchange2016 Then
                            If nhList.Contains(msel.TargetRecipient.TargetServerName.ToLower) = False Then
                                nhList.Add(msel.TargetRecipient.TargetServerName.ToLower)
                                ' The pattern is anchored at the end of the enum name, so only
                                ' versions ending in 2010, 2013, 2016 or 2019 go on to the CAS
                                ' lookup.
                                If System.Text.RegularExpressions.Regex.IsMatch(migrationPack.MigrationType.TargetExchangeVersion.ToString, "201[0369]$") = True Then
                                    ' If the target is a CAS server, that host is added. Otherwise
                                    ' the CAS server of the same AD site is found in
                                    ' _Exchange2010Servers and added, so client access name
                                    ' resolution is also tested.
                                    Dim ts As Ellerix.TORRADORCommon.EllerixADHelperClass.EllerixADHelper.EX2010Server = Ellerix.TORRADORCommon.EllerixADHelperClass.EllerixADHelper.Get2010OrHigherServer(msel.TargetRecipient.TargetServerName, _Exchange2010Servers)
                                    If ts IsNot Nothing Then
                                        If ts.IsCASServer = True Then
                                            If nhList.Contains(ts.ServerName.ToLower) = False Then
                                                nhList.Add(ts.ServerName)
                                            End If
                                        Else
                                            Dim tsc As Ellerix.TORRADORCommon.EllerixADHelperClass.EllerixADHelper.EX2010Server = Ellerix.TORRADORCommon.EllerixADHelperClass.EllerixADHelper.Get2010CASServerbySite(ts.MemberofADSite, _Exchange2010Servers)
                                            If tsc IsNot Nothing AndAlso nhList.Contains(tsc.ServerName.ToLower) = False Then
                                                nhList.Add(tsc.ServerName.ToLower)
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
                ' With an empty list no HostPing is created and resolution is skipped.
                If nhList.Count <> 0 Then
                    Dim hp As New Ellerix.TORRADORCommon.EllerixADHelperClass.HostPing
                    hp.ResolveHosts(nhList)
                    Dim hpTime As DateTime = DateTime.Now
                    ' Polls every 100 ms while pumping UI messages and gives up after 120 seconds,
                    ' so a resolution still running at 120.1 s leaves IsRunning True.
                    While hp.IsRunning = True AndAlso DateTime.Now.Subtract(hpTime).TotalSeconds <= 120
                        Application.DoEvents()
                        Threading.Thread.Sleep(100)
                    End While

                    ' If the wait timed out, IsRunning is still True, the results are not
                    ' inspected, and the start goes ahead.
                    If hp.IsRunning = False Then
                        If hp.Results.TotalFailed <> 0 Then
                            If hp.Results.TotalFailed <> 0 Then
                                ' A failure aborts whichever answer is given; Yes only adds the
                                ' report.
                                If MsgBox("A problem was detected while testing name resolution that prevents this batch from being started. Show resolution results now?", vbYesNo, "Name resolution Failed") = vbYes Then
                                    Try
                                        ' The report goes to a temp file opened in Notepad. If
                                        ' writing or launching throws, the same text is shown in a
                                        ' message box instead.
                                        Dim reportFile = System.IO.Path.GetTempFileName
                                        System.IO.File.WriteAllText(reportFile, hp.UI_Results)
                                        Process.Start("notepad.exe", reportFile)
                                    Catch ex As Exception
                                        MsgBox(hp.UI_Results, MsgBoxStyle.Exclamation, "Could not create report file, data is below.")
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
                        ElseIf hp.Results.TotalWarning <> 0 Then
                            ' Warnings abort only on Yes; No lets the batch start despite them.
                            If MsgBox("During name resolution tests " & hp.Results.TotalWarning.ToString & " host(s) had warnings. You can continue and ignore this or stop and view the resolution results. You would you like to stop and view the resolution results before starting this migration batch?", vbYesNo, "Name resolution warnings.") = vbYes Then
                                Try
                                    Dim reportFile = System.IO.Path.GetTempFileName
                                    System.IO.File.WriteAllText(reportFile, hp.UI_Results)
                                    Process.Start("notepad.exe", reportFile)
                                Catch ex As Exception
                                    MsgBox(hp.UI_Results, MsgBoxStyle.Exclamation, "Could not create report file, data is below.")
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

                End If
            End If
        Catch ex As Exception
        End Try

        ' The cancel flag is cleared and the cancel button enabled before the new test run begins.
        cancelMapiTests = False
        Me.btnCancelTests.Show()
        Me.btnCancelTests.Enabled = True

        Me.picWaitTests.Show()
        Me.lblcurrentTask.Show()
        Me.lblcurrentTask.BringToFront()
        Me.lblMapiWait.Show()
        Me.lblFailedDatabases.Hide()
        Me.lblFailedServers.Hide()
        Me.lblFailedServersWarning.Hide()
        Try
            ' Results from an earlier run are cleared; any exception here is ignored.
            Me.lvServerConnectionTestResults.Items.Clear()
            Me.lvDatabaseConnectionTestResults.Items.Clear()
        Catch ex As Exception

        End Try
        Me.btnStartMigration.Hide()
        ' A delayed start is reported only when a start time is set and not yet reached. For
        ' example, with 22:00 set, it applies at 21:30; at 22:01, or with no time set, the label
        ' says immediate start.
        If migrationPack.UISettings.UIMigrationOptions.MigrationStartTimeSet = True Then
            If DateTime.Now <= migrationPack.UISettings.UIMigrationOptions.MigrationStartTime Then
                Me.lblMigStart_StartTime_Deatil.Text = "Delayed Start Active, after MAPI tests."
            Else
                Me.lblMigStart_StartTime_Deatil.Text = "Start immediately, after MAPI tests."
            End If
        Else
            Me.lblMigStart_StartTime_Deatil.Text = "Start immediately, after MAPI tests."
        End If
        ' Mapi.NET is initialized here on the UI thread, before the test thread is created.
        Mapi.NET.Utils.Utils.Initialize(True, False)
        Me.thMapiTests = New Thread(New ThreadStart(AddressOf StartConsole_MapiTests))
        Me.thMapiTests.Name = "Mapi Connection Test Thread"
        ' As a background thread it does not keep the process alive after the form's foreground
        ' threads end.
        Me.thMapiTests.IsBackground = True
        Me.thMapiTests.Start()
    End Sub
#End Region
End Class
