' Starts or reuses the external migration console for the job configured in this form. It also
' handles the wizard step that sets up the source and target platforms, loads and saves the
' performance settings, and checks Office 365 licences before a migration. StartMigrationConsole
' looks for a running console process and may wait for a scheduled start time. It then writes
' migrationPack to a temp file and hands the reloaded package to DoExtraction, and on success
' closes the form. The other methods read or set migrationPack flags and app settings, and report
' failure to their caller through a ByRef shouldReturn.
Imports System.IO
Imports System.Text.RegularExpressions
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon.EnumAndConstant
Imports Ellerix.TORRADORCommon.HelperClass
Imports Ellerix.MSOL

Partial Public Class FormMigrationLight
    Inherits System.Windows.Forms.Form

#Region " Migration Start Console code"


    ''' <summary>
    ''' UseExistingConsole can also be set by the process scan below. Controls are reset on each
    ''' exit path so the user can go Back or Next again.
    ''' </summary>
    Private Sub StartMigrationConsole(ByVal UseExistingConsole As Boolean)
        migrationPack.IsOem = My.Application.IsOem

        Dim MigrationBatches As String = String.Empty
        Dim MigrationBaseFolder As String = String.Empty

        Try
            Dim processes() As Process = Process.GetProcesses()
            ' GetShortName's result only supplies a second process name to match besides
            ' "migconsole". If it returns empty, the plain name "MigConsole" is used instead.
            Dim exeName As String = GetShortName(AppDomain.CurrentDomain.SetupInformation.ApplicationBase & "MigConsole.exe")
            If exeName = "" Then exeName = "MigConsole" Else exeName = IO.Path.GetFileNameWithoutExtension(exeName)
            If (Not processes Is Nothing AndAlso IsArray(processes)) Then
                For Each ProcessNow As Process In processes
                    If (ProcessNow.ProcessName.Equals("migconsole", StringComparison.OrdinalIgnoreCase) OrElse
                        ProcessNow.ProcessName.Equals(exeName, StringComparison.OrdinalIgnoreCase)) Then
                        ' A running console is recognised by a " :: " in its window title. A
                        ' matching process whose title lacks it ends the scan without a prompt.
                        Dim mainWindowTitle As String = ProcessNow.MainWindowTitle
                        If Not mainWindowTitle.Contains(" :: ") Then Exit For
                        If MsgBox("A Migration Console is already running. You must wait until it completes or close it to start a new console. You cannot have more than one migration console active at a time.", MsgBoxStyle.OkOnly, "A Migration Console is already running") = MsgBoxResult.Ok Then
                            Me.butBack.Enabled = True
                            Me.btnNext.Enabled = True
                            picWaitTests.Hide()
                            btnCancelTests.Hide()
                            btnCancelTests.Text = "Cancel Tests"
                            tabsReviewAndMigrate.SelectedTab = pageReview.Tab
                            lblMapiWait.Hide()
                            lblMigStart_StartTime_Deatil.Hide()
                            pbjobstart.Hide()
                            Return
                        Else
                            UseExistingConsole = True
                            ' The batch folder name is the title text after " :: ". For the title
                            ' "Console :: Batch7", IndexOf finds the separator, +4 skips it, and
                            ' "Batch7" is appended under MigrationBatches. The two
                            ' GetDirectoryName calls drop the product and version folders from
                            ' CommonAppDataPath.
                            MigrationBaseFolder = System.IO.Path.GetDirectoryName(System.IO.Path.GetDirectoryName(Application.CommonAppDataPath)) &
                            "\MigrationBatches\" & mainWindowTitle.Substring(mainWindowTitle.IndexOf(" :: ") + 4)
                            Exit For
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
        End Try

        Me.butBack.Enabled = True
        Me.btnNext.Enabled = True
        picWaitTests.Hide()
        btnCancelTests.Hide()
        btnCancelTests.Text = "Cancel Tests"
        lblMapiWait.Hide()
        lblMigStart_StartTime_Deatil.Show()
        pbjobstart.Hide()
        Dim span As TimeSpan = New TimeSpan()

        ' With a scheduled start, Back and Next stay disabled while waiting and remain so after
        ' the wait ends. Only Cancel re-enables them.
        If migrationPack.UISettings.UIMigrationOptions.MigrationStartTimeSet Then
            Me.butBack.Enabled = False
            Me.btnNext.Enabled = False
            lblMigStart_CopyFiles.Visible = False
            If (DateTime.Now <= migrationPack.UISettings.UIMigrationOptions.MigrationStartTime) Then
                lblMigStart_StartTime_ButGoNow.Visible = True
                lblMigStart_StartTime_ButCancel.Visible = True
                span = migrationPack.UISettings.UIMigrationOptions.MigrationStartTime.Subtract(DateTime.Now)
                lblMigStart_StartTime_Deatil.Text = "Start in " & span.ToString()


                ' Both flags are reset before the loop so that a Go Now or Cancel left over from
                ' an earlier wait is not acted on.
                _Delay_Cancel = False
                _Delay_GONOW = False

                ' The wait runs on the UI thread. DoEvents is the only point where other handlers
                ' can run and change _Delay_Cancel or _Delay_GONOW, so each flag is read at most
                ' about half a second late because of the Sleep.
                Do While DateTime.Now < migrationPack.UISettings.UIMigrationOptions.MigrationStartTime
                    If _Delay_Cancel Then
                        pbjobstart.Visible = False
                        lblMigStart_CopyFiles.Visible = False
                        lblMigStart_Environ.Visible = False
                        lblMigStart_Environ_Deatil.Visible = False
                        lblMigStart_StartTime.Visible = False
                        lblMigStart_StartTime_Deatil.Visible = False
                        lblMigStart_StartTime_ButGoNow.Visible = False
                        lblMigStart_StartTime_ButCancel.Visible = False
                        Me.butBack.Enabled = True
                        Me.btnNext.Enabled = True
                        Exit Sub
                    End If
                    If _Delay_GONOW Then
                        lblMigStart_StartTime_Deatil.Text = "Starting now.."
                        Exit Do
                    End If
                    Application.DoEvents()
                    span = migrationPack.UISettings.UIMigrationOptions.MigrationStartTime.Subtract(DateTime.Now)
                    ' For a remaining span of 1 day, 2 h, 3 min and 4 s, this shows "Start in 1
                    ' D:2 H:3 M:4 Sec". The first label set above used TimeSpan.ToString instead.
                    lblMigStart_StartTime_Deatil.Text = "Start in " & span.Days.ToString() & " D:" & span.Hours.ToString() & " H:" & span.Minutes.ToString() & " M:" & span.Seconds.ToString() & " Sec"
                    System.Threading.Thread.Sleep(500)
                Loop
            Else
                ' The start time has already passed, so no countdown is shown and the migration
                ' proceeds at once.
                lblMigStart_StartTime_Deatil.Text = "Starting now.."
            End If
        End If
        ' The per-batch folder is used only when a running console supplied one. Otherwise jobs go
        ' to the common MigrationBatches root.
        If UseExistingConsole AndAlso Not String.IsNullOrEmpty(MigrationBaseFolder) Then
            MigrationBatches = MigrationBaseFolder
        Else
            MigrationBatches = System.IO.Path.GetDirectoryName(System.IO.Path.GetDirectoryName(Application.CommonAppDataPath)) & "\MigrationBatches"
        End If

        ' Everything from here to the end of the Try is guarded, so a failure in the save, the
        ' reload, the extraction or the console launch removes this temp file before the error
        ' message.
        Dim tempMigrationFile As String = System.IO.Path.GetTempFileName()
        Try
            Me.Refresh()
            ' First dump the LanguageupMapping File Path to migrationPack.
            migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.Exch2013LanguageMappingFile = txtExch2013LanguageMappingFile.Text
            ' First save the MigrationPack to the Junk temp file.
            migrationPack.SaveToFile(tempMigrationFile)
            ' Next Load the migrationPack again from the tempFile.

            If UseExistingConsole Then
                ' For an existing console, DoExtraction is called with the flags reversed and no
                ' new process is started. This presumes the running console picks up files placed
                ' in its batch folder.
                DoExtraction(Ellerix.TORRADORCommon.DomainObjects.MigrationPackage.LoadFromFile(tempMigrationFile), MigrationBatches, False, True)
            Else
                ' A new console is launched maximised using whatever DoExtraction returns. In both
                ' branches the package passed in is the one LoadFromFile reads back from the temp
                ' file, not the live migrationPack reference.
                ExecuteMigrationConsole(DoExtraction(Ellerix.TORRADORCommon.DomainObjects.MigrationPackage.LoadFromFile(tempMigrationFile), MigrationBatches, True, False), ProcessWindowStyle.Maximized)
            End If
            File.Delete(tempMigrationFile)
        Catch exCloudError As CloudError
            ' CloudError is caught before the general Exception handler, so cloud failures get
            ' their own message. Both handlers leave the form open on the connection test results
            ' tab.
            If File.Exists(tempMigrationFile) Then File.Delete(tempMigrationFile)
            MsgBox("Failed to contact the reporting server at metrics.ellerix.com. Please make sure you have Internet access and try again.", MsgBoxStyle.Critical, "Failed to talk to metrics.ellerix.com")

            picWaitTests.Hide()
            btnCancelTests.Hide()
            btnCancelTests.Text = "Cancel Tests"
            pageConnectTestResults.Tab.Visible = True
            tabsReviewAndMigrate.SelectedTab = pageConnectTestResults.Tab
            lblMapiWait.Hide()
            lblMigStart_StartTime_Deatil.Hide()
            pbjobstart.Visible = False
            lblMigStart_CopyFiles.Visible = False
            lblMigStart_Environ.Visible = False
            lblMigStart_Environ_Deatil.Visible = False
            lblMigStart_StartTime.Visible = False
            lblMigStart_StartTime_Deatil.Visible = False
            lblMigStart_StartTime_ButGoNow.Visible = False
            lblMigStart_StartTime_ButCancel.Visible = False

            Me.butBack.Enabled = True
            Me.btnNext.Enabled = True

            Exit Sub
        Catch ex As Exception
            If File.Exists(tempMigrationFile) Then File.Delete(tempMigrationFile)
            MsgBox("Could not save migration job files in " & MigrationBatches & ". Please make sure you have permissions to read and write to this directory and try again. The error was: " & ex.ToString, MsgBoxStyle.Exclamation, "Access error")

            picWaitTests.Hide()
            btnCancelTests.Hide()
            btnCancelTests.Text = "Cancel Tests"
            pageConnectTestResults.Tab.Visible = True
            tabsReviewAndMigrate.SelectedTab = pageConnectTestResults.Tab
            lblMapiWait.Hide()
            lblMigStart_StartTime_Deatil.Hide()
            pbjobstart.Visible = False
            lblMigStart_CopyFiles.Visible = False
            lblMigStart_Environ.Visible = False
            lblMigStart_Environ_Deatil.Visible = False
            lblMigStart_StartTime.Visible = False
            lblMigStart_StartTime_Deatil.Visible = False
            lblMigStart_StartTime_ButGoNow.Visible = False
            lblMigStart_StartTime_ButCancel.Visible = False

            Me.butBack.Enabled = True
            Me.btnNext.Enabled = True

            Exit Sub
        End Try

        ' Reached only when extraction and launch succeeded. _PromptFormClose is cleared before
        ' Close so any closing logic that reads it sees False.
        Me.Visible = False
        _PromptFormClose = False
        Me.Close()


    End Sub

#End Region
    ''' <summary>
    ''' Sets shouldReturn True when a MAPI check or an RPC-over-HTTPS configuration check fails, so
    ''' the caller can stay on this step. All platform flags are written before those checks run.
    ''' </summary>
    Private Sub DoWizardMigrationType(ByRef shouldReturn As Boolean)
        shouldReturn = False

        ' Adding 1 and comparing with 0 is a test for SelectedIndex not being -1, so Next is
        ' enabled only when both version lists have a selection. This line never disables it.
        If (cboSourceExchangeVersion.SelectedIndex + 1 <> 0 AndAlso cbotargetExchangeVersion.SelectedIndex + 1 <> 0) Then
            btnNext.Enabled = True
        End If

        If _
            (migrationPack.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.Exchange5_5) Then
            DoExchange55UIMods()
        Else
            lblActiveDirectoryCredentials.Text = "active directory credentials"
            lblSourceValidate.Text = "Please wait, validating domain, Exchange configuration, and credentials"
        End If

        ' The credential tabs are rebuilt from scratch each time. An Office 365 source gets only
        ' its own page; any other source gets both the LDAP and MAPI pages.
        tabsSourceCreds.TabPages.Clear()

        If migrationPack.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.Exchange365 Then
            tabsSourceCreds.TabPages.Add(pageCredsSourceOffice365)
        Else
            tabsSourceCreds.TabPages.Add(pageCredsSourceLDAP)
            tabsSourceCreds.TabPages.Add(pageCredsSourceMapi)
        End If

        migrationPack.IsDryRunMode = False

        If (migrationPack.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.Exchange365) Then
            migrationPack.IsOffice365BasedSource = True
        Else
            migrationPack.IsOffice365BasedSource = False
        End If

        If (migrationPack.MigrationType.TargetExchangeVersion = MigrationType.ExchangeVersion.Exchange365) Then
            migrationPack.IsOffice365BasedTarget = True
        Else
            migrationPack.IsOffice365BasedTarget = False
        End If


        If (migrationPack.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.Exchange5_5) Then
            If Not IsMapiOK(True, 8, 11) Then
                shouldReturn = True
                Exit Sub

            End If
        Else
            ' The enum name is matched, so any name ending in 2010, 2013, 2016, 2019 or 365 takes
            ' the first pair of limits. A name ending in 2007 takes the second pair.
            If Regex.IsMatch(migrationPack.MigrationType.TargetExchangeVersion.ToString(), "201[0369]$|365$") Then
                If Not IsMapiOK(True, 11, 16) Then
                    shouldReturn = True
                    Exit Sub
                End If
            Else
                If Not IsMapiOK(True, 10, 16) Then
                    shouldReturn = True
                    Exit Sub
                End If
            End If
        End If

        If (chkUseROHforSource.Visible AndAlso chkUseROHforSource.Checked) Then
            ' The Tag holds the configured RPC-over-HTTPS settings as a string, and a Nothing or
            ' empty Tag stops the step. The check applies only when the checkbox is both visible
            ' and checked.
            If (String.IsNullOrEmpty(CType(btnConfigureROHSource.Tag, String))) Then
                MsgBox("Option to use RPC-over-HTTPS is enabled but no settings are configured; cannot continue.", MsgBoxStyle.Information, "Source Platform Validation Failed")
                shouldReturn = True
                Exit Sub
            End If
        End If

        If (chkUseROHforTarget.Visible AndAlso chkUseROHforTarget.Checked) Then
            If (String.IsNullOrEmpty(CType(btnConfigureROHTarget.Tag, String))) Then
                MsgBox("Option to use RPC-over-HTTPS is enabled but no settings are configured; cannot continue.", MsgBoxStyle.Information, "Target Platform Validation Failed")
                shouldReturn = True
                Exit Sub
            End If
        End If
    End Sub


    'Sub For Load Performance Settings 
    Private Sub LoadPerfSettings()
        'load ChkUsefilebackedforDupeTables
        ChkUseFileBackingforDupeTables.Checked = CBool(ObtainAppSetting("UseFileBackingForDupeTable", AppSettingType.BooleanSetting, "Control", False, ""))

        'find number of logical processor in the machine
        Dim TotalProcessors As Integer = 0
        Try
            TotalProcessors = Environment.ProcessorCount
        Catch ex As Exception
            ' -1 marks an unknown processor count, and the label then shows "?" through the format
            ' held in the label's Tag.
            TotalProcessors = -1
        End Try

        lbltotalInstalledProcessors.Text = String.Format(lbltotalInstalledProcessors.Tag, IIf(TotalProcessors = -1, "?", TotalProcessors.ToString()))
        'add number processes needs to be run for a total migration

        'if it is default = not Office365
        If Not migrationPack.IsOffice365BasedTarget AndAlso Not migrationPack.IsOffice365BasedSource Then
            ' An out-of-range stored value is first reset to -1, and -1 is then replaced by 4 and
            ' persisted. A stored 6000 therefore becomes -1 and then 4, and 4 is what the control
            ' shows.
            If ObtainAppSetting("ConsoleTotalWorkProcesses", AppSettingType.IntegerSetting, "Control", False, "") > 5000 Then
                PersistAppSetting("ConsoleTotalWorkProcesses", -1, False, "")
            End If

            If ObtainAppSetting("ConsoleTotalWorkProcesses", AppSettingType.IntegerSetting, "Control", False, "") = -1 Then
                PersistAppSetting("ConsoleTotalWorkProcesses", 4, False, "")

                'Store it in the currentsession in the disk. so it doesn't set back to -1 next time
            End If
            TotalMigrationProcesses.Value = CDec(ObtainAppSetting("ConsoleTotalWorkProcesses", AppSettingType.IntegerSetting, "Control", False, ""))
        ElseIf migrationPack.IsOffice365BasedTarget Then
            'if it is Office365 -1 than set processes with total service account available
            If migrationPack.TargetOffice365Info.ServiceAccounts.Count() Then
                ' For Office 365, -1 means "use one process per service account". Unlike the
                ' non-Office 365 path, that default is not persisted here.
                If ObtainAppSetting("ConsoleTotalWorkProcesses", AppSettingType.IntegerSetting, "Control", False, "") = -1 Then
                    TotalMigrationProcesses.Value = migrationPack.TargetOffice365Info.ServiceAccounts.Count()
                Else
                    TotalMigrationProcesses.Value = CDec(ObtainAppSetting("ConsoleTotalWorkProcesses", AppSettingType.IntegerSetting, "Control", False, ""))
                End If
            Else
                TotalMigrationProcesses.Value = migrationPack.TargetOffice365Info.ServiceAccounts.Count()
            End If


        End If

        ' This block runs after the target block. When both source and target are Office 365, the
        ' source account count or stored setting decides the final value.
        If migrationPack.IsOffice365BasedSource Then
            If migrationPack.SourceOffice365Info.ServiceAccounts.Count() Then
                If ObtainAppSetting("ConsoleTotalWorkProcesses", AppSettingType.IntegerSetting, "Control", False, "") = -1 Then
                    TotalMigrationProcesses.Value = migrationPack.SourceOffice365Info.ServiceAccounts.Count()
                Else
                    TotalMigrationProcesses.Value = CDec(ObtainAppSetting("ConsoleTotalWorkProcesses", AppSettingType.IntegerSetting, "Control", False, ""))
                End If
            Else
                TotalMigrationProcesses.Value = migrationPack.SourceOffice365Info.ServiceAccounts.Count()
            End If
        End If

        'disply in Office365 if selected
        If migrationPack.IsOffice365BasedTarget Then
            lblO365TotalServiceAccounts.Text = String.Format(CType(lblO365TotalServiceAccounts.Tag, String), migrationPack.TargetOffice365Info.ServiceAccounts.Count())
        End If

        If migrationPack.IsOffice365BasedSource Then
            lblO365TotalServiceAccounts_Source.Text = String.Format(CType(lblO365TotalServiceAccounts_Source.Tag, String), migrationPack.SourceOffice365Info.ServiceAccounts.Count())
        End If

    End Sub


    ''' <summary>
    ''' Writes back what LoadPerfSettings shows. Once saved, ConsoleTotalWorkProcesses is no longer
    ''' -1, so later Office 365 loads use the stored number instead of the service account count.
    ''' </summary>
    Private Sub SavePerfSettings()
        PersistAppSetting("UseFileBackingForDupeTable", ChkUseFileBackingforDupeTables.Checked, False, "")
        PersistAppSetting("ConsoleTotalWorkProcesses", TotalMigrationProcesses.Value, False, "")
    End Sub

    'sub to show hide a custom matching rule
    Private Sub DoShowHideCustomMatchLabel()
        ' The label is shown only when custom matching is switched on and its parameter string is
        ' not empty. Either condition alone hides it.
        If CBool(ObtainAppSetting("UseCustomAutoMatch", AppSettingType.BooleanSetting, "Control", False, "")) AndAlso ObtainAppSetting("CustomAutoMatchParams", AppSettingType.StringSetting, "Control", False, "") <> String.Empty Then
            lblcustommatchenabled.Visible = True
        Else
            lblcustommatchenabled.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Applies only to Office 365 targets. Selections whose target user has no assigned licences
    ''' are counted in totalFailed, and the step is blocked when that count exceeds the licences
    ''' reported as available.
    ''' </summary>
    Private Sub DoOffice365LicenseCheck(ByRef shouldReturn As Boolean)
        shouldReturn = False
        If migrationPack.IsOffice365BasedTarget Then
            Me.Cursor = Cursors.WaitCursor
            Dim mrTotalNoChangeSelections As Integer = 0
            Dim totalFailed As Integer = 0
            Dim totalUnlicensed As Integer = 0
            Dim totalLicensed As Integer = 0
            For Each selection As MigrationSelection In migrationPack.MigrationSelections
                If selection.TargetRecipient.IsOffice365Based Then
                    ' Selections that need no mailbox changes are counted without any licence
                    ' check.
                    If selection.MailboxMergeState <> MailboxState.Mailbox_No_Changes_Needed Then
                        ' Selections without MsolUserData data, or where it is Nothing, are
                        ' counted in neither total and so never block the migration.
                        If selection.TargetRecipient.AdditionalProperties.ContainsKey("MsolUserData") Then
                            Dim currentUser As Ellerix.MSOL.MsolUser = CType(selection.TargetRecipient.AdditionalProperties("MsolUserData"), Ellerix.MSOL.MsolUser)
                            If Not currentUser Is Nothing Then
                                If currentUser.AssignedLicenses.Count > 0 Then
                                    Dim userSkus As List(Of MSOLAccountSKU) = currentUser.AccountSkus
                                    For Each plan As AssignedPlan In currentUser.AssignedPlans
                                        ' For each plan assigned to the user, the same-named
                                        ' service plan is looked up across all of the user's SKUs.
                                        ' The SKU that contains it is then found so its
                                        ' CapabilityStatus can be checked.
                                        Dim mapiPlan As MSOLServicePlan = userSkus.SelectMany(Function(__) __.ServicePlans).Distinct().FirstOrDefault(Function(__) __.ServicePlanName.Equals(plan.ServicePlanName, StringComparison.OrdinalIgnoreCase))
                                        Dim sku As MSOLAccountSKU = userSkus.FirstOrDefault(Function(__) __.ServicePlans.Any(Function(___) ___.ServicePlanName.Equals(mapiPlan.ServicePlanName, StringComparison.OrdinalIgnoreCase)))
                                        ' The pattern needs "exchange" at the start and rejects a
                                        ' name if "archive", "foundation" or "analytics" appears
                                        ' anywhere after its first following character.
                                        ' "EXCHANGE_S_STANDARD" passes, while
                                        ' "EXCHANGE_S_ARCHIVE_ADDON" and a bare "EXCHANGE" fail.
                                        If Not sku Is Nothing AndAlso sku.CapabilityStatus.Equals("enabled", StringComparison.OrdinalIgnoreCase) AndAlso
                                    Regex.IsMatch(mapiPlan.ServicePlanName, "^exchange(?:.(?!archive|foundation|analytics))+$", RegexOptions.IgnoreCase) Then
                                            mrTotalNoChangeSelections += 1
                                        End If
                                    Next
                                Else
                                    totalFailed += 1
                                End If
                            End If
                        End If
                    Else
                        mrTotalNoChangeSelections += 1
                    End If
                End If
            Next
            If Not totalFailed = 0 Then
                ' Licence availability is fetched only when at least one selected user lacks
                ' licences, and the result is returned through the two ByRef counters.
                GetOffice365ExchangeLicenses(totalLicensed, totalUnlicensed)
                Me.Cursor = Cursors.Default
                ' With 12 unlicensed users selected and 10 licences available, 12 <= 10 is false,
                ' so the message is shown and shouldReturn stops the step. Exactly 10 users would
                ' pass.
                If Not totalFailed <= totalLicensed Then
                    MsgBox(String.Format("You have a total of {0} users selected for migration, however, you only have {1} available licenses out of {2} across all valid Office 365 SKU's. You will need to remove some users from this batch or purchase additional Office 365 licenses from Microsoft.", totalFailed, totalLicensed, totalUnlicensed), MsgBoxStyle.Exclamation, "Insufficient licenses")
                    shouldReturn = True
                    Exit Sub
                End If
            End If
        End If
    End Sub
End Class
