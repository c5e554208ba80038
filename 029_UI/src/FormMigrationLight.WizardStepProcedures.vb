' Holds the wizard's step handlers, each of which checks one page and prepares shared state before
' the wizard goes on. Each handler resets its ByRef shouldReturn flag to False and sets it to True
' when a check fails, usually returning at once; the welcome step also sets the moveNext field.
' The handlers share the migrationPack object: the welcome step fills in its AD LDS connection
' info and workstation GUID, the credential steps copy the MAPI accounts into the source and
' target environments, and the later steps read migrationPack.MigrationSelections. The credential
' steps also set up the source and target directory browser dialogs from the credentials that
' passed validation.
Imports System.ComponentModel
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.DomainObjects
Imports System.DirectoryServices
Imports System.DirectoryServices.AccountManagement
Imports System.Text
Imports Ellerix.TORRADORCommon.HelperClass.PasswordHandling
Imports Ellerix.Classes
Imports ComponentFactory.Krypton.Toolkit

Partial Public Class FormMigrationLight
    Inherits System.Windows.Forms.Form

#Region "Wizard Progress procedures - Progress Step UI updates"

    ''' <summary>
    ''' Welcome step: sets up the event log and performance counters, creates the log folders,
    ''' checks AD LDS integration and records the workstation GUID. Only a failure while creating
    ''' the performance counters, or an exception reaching the outer catch, stops the step through
    ''' shouldReturn.
    ''' </summary>
    Private Sub DoWizardWelcomeScreen(ByRef shouldReturn As Boolean)
        shouldReturn = False

        Try
            Try
                Try
                    Dim recreatePerfCounters As Boolean = False
                    Dim lastCursor As Cursor

                    ' If event log setup fails, the error is written to UnhandledExceptions.txt in
                    ' the application folder and the user is told to run as Administrator, but
                    ' execution carries on to the counter step.
                    Try
                        Using Logger.SetupEventLog(EnumAndConstant.EventLogName(My.Application.IsOem), EnumAndConstant.EventLogName(My.Application.IsOem))
                        End Using
                    Catch ex As Exception
                        Try
                            ' Writing the crash file has its own empty catch, so an error while
                            ' logging, such as no write access to the application folder, cannot
                            ' replace the original exception.
                            FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & " - " & ex.Message & vbCrLf & ex.StackTrace & vbCrLf & vbCrLf, True)
                        Catch
                        End Try
                        MsgBox("You need to be a local Administrator of this workstation in order to execute this application. Please logon as a local administrator, on Windows Vista, 7, and Server 8 the application must be run as Administrator.", MsgBoxStyle.Critical, ex.Message)
                    End Try

                    Try
                        ' A stored value of 1 is a one-shot request: it is set back to 0 at once,
                        ' so the counters are rebuilt on this start only and not on every launch.
                        If HelperClass.ObtainAppSetting("RecreatePerfCounters", HelperClass.AppSettingType.Standard, "Control", False, "") = 1 Then
                            recreatePerfCounters = True
                            HelperClass.PersistAppSetting("RecreatePerfCounters", 0, False, "")
                        End If
                    Catch ex As Exception
                        Try
                            FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & " - " & ex.Message & vbCrLf & ex.StackTrace & vbCrLf & vbCrLf, True)
                        Catch
                        End Try
                    End Try

                    ' The wait cursor is shown only while counters are being recreated; the saved
                    ' cursor is restored afterwards, and the Finally below also resets the form
                    ' cursor.
                    lastCursor = Cursor.Current
                    If recreatePerfCounters Then
                        Me.Cursor = Cursors.WaitCursor
                    End If
                    Ellerix.TORRADORMigration.Base.Migration.CreatePerfCounters(My.Application.IsOem, recreatePerfCounters)
                    Me.Cursor = lastCursor
                Catch ex As Exception
                    Try
                        FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & " - " & ex.Message & vbCrLf & ex.StackTrace & vbCrLf & vbCrLf, True)
                    Catch
                    End Try
                    MsgBox("You need to be a local Administrator of this workstation in order to execute this application. Please logon as a local administrator, on Windows Vista, 7, and Server 8 the application must be run as Administrator.", MsgBoxStyle.Critical, ex.Message)
                    ' Unlike an event log failure, a failure creating the performance counters
                    ' ends the step here, before the log folders or AD LDS are touched.
                    shouldReturn = True
                    Return
                End Try
            Finally
                ' The Finally also runs on the early Return above, so the form cursor never stays
                ' as the wait cursor.
                Cursor = Cursors.Default
            End Try

            ' Builds Migration Logs under My Documents, then its Production and DryRun subfolders;
            ' each folder is created only when it is missing.
            If Not IO.Directory.Exists(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Migration Logs") Then
                IO.Directory.CreateDirectory(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Migration Logs")
            End If

            If Not IO.Directory.Exists(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Migration Logs\Production") Then
                IO.Directory.CreateDirectory(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Migration Logs\Production")
            End If

            If Not IO.Directory.Exists(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Migration Logs\DryRun") Then
                IO.Directory.CreateDirectory(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Migration Logs\DryRun")
            End If

            ' The connection info is read again from _ADLds on each pass, so Enabled starts from
            ' the stored value before the checks below can switch it off.
            migrationPack.ADLDSSettings.ADLDSConnectionInfo = _ADLds.GetADLDSConnectInfo

            'If we are disabled then we skip the below code
            Try
                ' Three checks run in order: the application partition must exist, its root must
                ' bind to a DirectoryEntry, and the container structure must build. Each failure
                ' shows a message and clears Enabled in memory only, so integration is off for
                ' this session alone.
                If migrationPack.ADLDSSettings.ADLDSConnectionInfo.Enabled Then
                    If Not _ADLds.DoesApplicationContainerExist(migrationPack.ADLDSSettings.ADLDSConnectionInfo) Then
                        MsgBox("AD LDS (ADAM) integration is enabled, however, the required application partition does not exist or the server hosting the instance cannot be reached. This partition is created during the enablement process. " &
                            "Make sure the AD LDS instance is running on " & migrationPack.ADLDSSettings.ADLDSConnectionInfo.ServerName & " using port " & migrationPack.ADLDSSettings.ADLDSConnectionInfo.Port.ToString &
                            ". AD LDS integration will be disabled during this session.",
                            MsgBoxStyle.Critical,
                            "AD LDS - Cant locate the application partition")
                        migrationPack.ADLDSSettings.ADLDSConnectionInfo.Enabled = False
                    Else
                        Dim dsKey As System.DirectoryServices.DirectoryEntry = _ADLds.GetApplicationRoot(migrationPack.ADLDSSettings.ADLDSConnectionInfo, "")
                        If dsKey Is Nothing Then
                            MsgBox("AD LDS (ADAM) integration is enabled, however, the required application partition could not be bound to. This partition is created during the enablement process. " &
                                "Make sure the AD LDS instance is running on " & migrationPack.ADLDSSettings.ADLDSConnectionInfo.ServerName & " using port " & migrationPack.ADLDSSettings.ADLDSConnectionInfo.Port.ToString &
                                ". AD LDS integration will be disabled during this session.",
                                MsgBoxStyle.Critical,
                                "AD LDS - Cant locate the application partition")
                            migrationPack.ADLDSSettings.ADLDSConnectionInfo.Enabled = False
                        Else
                            'Test if the containers exist and create them...
                            Try
                                _ADLds.BuildContainerStructure(migrationPack.ADLDSSettings.ADLDSConnectionInfo)
                            Catch ex As Exception
                                MsgBox("AD LDS (ADAM) integration is enabled, however, the required application OU structure could not be created in the application partition. This partition is created during the enablement process. " &
                                    "Make sure the AD LDS instance is running on " & migrationPack.ADLDSSettings.ADLDSConnectionInfo.ServerName & " using port " & migrationPack.ADLDSSettings.ADLDSConnectionInfo.Port.ToString &
                                    ". AD LDS integration will be disabled during this session.",
                                    MsgBoxStyle.Critical,
                                    "AD LDS - Cant locate the application partition")
                                migrationPack.ADLDSSettings.ADLDSConnectionInfo.Enabled = False
                            End Try
                            ' The catch around BuildContainerStructure does not leave this block,
                            ' so dsKey is closed and disposed whether or not the build succeeded.
                            dsKey.Close()
                            dsKey.Dispose()
                        End If
                    End If
                End If
            Catch ex As Exception
                ' An unexpected error in any of the checks above lands here and is treated the
                ' same way as a failed bind.
                MsgBox("AD LDS (ADAM) integration is enabled, however, the required application partition could not be bound to. This partition is created during the enablement process. " &
                    "Make sure the AD LDS instance is running on " & migrationPack.ADLDSSettings.ADLDSConnectionInfo.ServerName & " using port " & migrationPack.ADLDSSettings.ADLDSConnectionInfo.Port.ToString &
                    ". AD LDS integration will be disabled during this session.",
                    MsgBoxStyle.Critical,
                    "AD LDS - Cant locate the application partition")
                migrationPack.ADLDSSettings.ADLDSConnectionInfo.Enabled = False
            End Try

            'Create/update a console record...
            If migrationPack.ADLDSSettings.ADLDSConnectionInfo.Enabled Then
                Try
                    Dim lst As New List(Of String)
                    lst.Add("IsEval:" & My.Application.IsEvalutation)
                    lst.Add("IsComponetLicensed:" & My.Application.IsComponetLicensed)
                    lst.Add("TORRADORLicCount:" & licCount)
                    _ADLds.UpdateConsoleObject(migrationPack.ADLDSSettings.ADLDSConnectionInfo,
                                               New System.Version(lblFileVersion.Text.Trim).ToString(),
                                               IIf(My.Application.IsEvalutation, False, True),
                                               lst.ToArray,
                                               IO.Path.GetDirectoryName(IO.Path.GetDirectoryName(Application.CommonAppDataPath)),
                                               CType(licCount, Integer),
                                               migrationPack.ADLDSSettings.ADLDS_ConsoleDN(False))
                Catch ex As Exception
                    MsgBox("AD LDS (ADAM) integration is enabled, however, a console entry could not be created in the application partition. This partition is created during the enablement process. " &
                        "Make sure the AD LDS instance is running on " & migrationPack.ADLDSSettings.ADLDSConnectionInfo.ServerName & " using port " & migrationPack.ADLDSSettings.ADLDSConnectionInfo.Port.ToString &
                        ". AD LDS integration will be disabled during this session.",
                        MsgBoxStyle.Critical,
                        "AD LDS - Cant create console record")
                    ' A failed console record also turns integration off, so later code in this
                    ' session sees Enabled as False.
                    migrationPack.ADLDSSettings.ADLDSConnectionInfo.Enabled = False
                End Try
            End If

            'Write this workstation id to the migration settings
            migrationPack.WorkstationGuid = My.Application._MyWorkstationGuid

            ' This is the only place the method sets moveNext, and it is reached only if no
            ' exception escaped to the outer catch.
            moveNext = True
        Catch ex As Exception
            ' Any exception that gets here, for example from creating the folders or reading the
            ' AD LDS settings, is reported as an invalid settings file. The log entry replaces a
            ' namespace prefix in the stack trace with "Application", ignoring case.
            MessageBox.Show(EnumAndConstant.InvalidSettingFile, "Invalid setting file", MessageBoxButtons.OK, MessageBoxIcon.Error)

            Try
                System.IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Diagnostics.Process.GetCurrentProcess.ProcessName & " - Current Method: FormMigrationLight.butNext_Click" & vbCrLf & vbTab & ex.Message & vbCrLf & Replace(ex.StackTrace, "Ellerix", "Application", , , CompareMethod.Text) & vbCrLf & vbCrLf)
            Catch
            End Try

            'If this is the case of a bad settings file then don't let the user use the console.
            shouldReturn = True
        End Try
    End Sub

    ''' <summary>
    ''' Writes this host's console details into the workstation entry named after the computer,
    ''' under the product entry in the solution settings store, connecting with the given server,
    ''' port and credentials. LastUpdateUTC uses the current culture's date format. If the DNS
    ''' lookup for ConsoleFQDN fails, the exception leaves the method, though the Using block still
    ''' disposes the settings object.
    ''' </summary>
    Private Sub DoHostUpdateToAD(ByVal DC As String, ByVal port As Integer, ByVal UserName As String, ByVal Domain As String, ByVal Password As String)
        Using SolutionSettings As New Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings(DC, port, UserName, Domain, Password)
            Dim pathSuffix As Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings.SettingsManager

            pathSuffix = SolutionSettings.Products.Product("Mailbox Migration Manager").Workstations.Workstation(My.Computer.Name).Settings
            With pathSuffix
                .Value("Type") = "Console"
                .Value("ConsoleVersion") = FileVersionInfo.GetVersionInfo(Application.ExecutablePath).FileVersion.ToString
                .Value("OSFullName") = My.Computer.Info.OSFullName
                .Value("OSVersion") = My.Computer.Info.OSVersion
                .Value("OSTotalPhysicalMemory") = My.Computer.Info.TotalPhysicalMemory.ToString
                .Value("OSProcessorCount") = System.Environment.ProcessorCount
                .Value("LastUpdateUTC") = Date.UtcNow.ToString
                .Value("ConsoleFQDN") = System.Net.Dns.GetHostEntry(My.Computer.Name).HostName
            End With
        End Using
    End Sub

    ''' <summary>
    ''' Checks the source credentials. For on-premises sources the MAPI domain, user name and
    ''' password are checked in that order, and the first missing one selects the MAPI tab, marks it
    ''' red and stops the step. For Office 365 sources only the account and password are checked,
    ''' and moveNext is also cleared.
    ''' </summary>
    Private Sub DoWizardSourceCredentials(ByRef shouldReturn As Boolean)
        shouldReturn = False

        Cursor.Current = Cursors.WaitCursor
        Dim isOk As Boolean = False

        If migrationPack.IsOffice365BasedSource = False Then

            ' The caption comes from the AD domain: a domain of "corp" gives "SourceMAPI (corp)".
            ' The border colour is reset so that a red mark from an earlier failed attempt goes
            ' away.
            credsSourceMAPI.Server = "SourceMAPI (" & credsSourceAD.Domain & ")"
            credsSourceMAPI.grpMain.StateCommon.Border.Color1 = Nothing

            ' IsNullOrEmpty treats Nothing and "" the same; a value made only of spaces passes.
            If String.IsNullOrEmpty(credsSourceMAPI.Domain) = True Then
                tabsSourceCreds.SelectedTab = pageCredsSourceMapi
                credsSourceMAPI.grpMain.StateCommon.Border.Color1 = Color.Red
                KryptonMessageBox.Show(Me, "MAPI credentials must be provided. The account value entered is missing a domain value.", "Invalid MAPI Credentials", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                shouldReturn = True
                Exit Sub
            End If

            If String.IsNullOrEmpty(credsSourceMAPI.Username) = True Then
                tabsSourceCreds.SelectedTab = pageCredsSourceMapi
                credsSourceMAPI.grpMain.StateCommon.Border.Color1 = Color.Red
                KryptonMessageBox.Show(Me, "MAPI credentials must be provided. The account value entered is missing a user name value.", "Invalid MAPI Credentials", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                shouldReturn = True
                Exit Sub
            End If

            If String.IsNullOrEmpty(credsSourceMAPI.Password) = True Then
                tabsSourceCreds.SelectedTab = pageCredsSourceMapi
                credsSourceMAPI.grpMain.StateCommon.Border.Color1 = Color.Red
                KryptonMessageBox.Show(Me, "MAPI credentials must be provided. The account value entered is missing a password value.", "Invalid MAPI Credentials", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                shouldReturn = True
                Exit Sub
            End If

        Else
            ' In Visual Basic, comparing a string with "=" treats Nothing as equal to
            ' String.Empty, so both a null and an empty account fail here.
            If credsSourceOffice365.Account = String.Empty Then
                MsgBox("You must specify a Office 365 user name.", MsgBoxStyle.Exclamation, "User name not provided")
                moveNext = False

                shouldReturn = True
                Exit Sub
            End If

            If credsSourceOffice365.Password = String.Empty Then
                MsgBox("You have not specified a password for the office 365 user " & credsSourceOffice365.Account & ". It's not supported to have a blank password.", MsgBoxStyle.Exclamation, "No password?")
                moveNext = False

                shouldReturn = True
                Exit Sub
            End If

        End If

        Try

            ' Sources on Exchange 2003 are checked with VerifySource55; every other version value,
            ' Office 365 sources included, goes to VerifySourceAD.
            If migrationPack.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.E2003 Then
                isOk = VerifySource55()
            Else
                isOk = VerifySourceAD()
            End If

            ' On failure the tab chosen depends on the source type: the Office 365 page for cloud
            ' sources, otherwise the LDAP page.
            If isOk = False Then
                If migrationPack.IsOffice365BasedSource Then
                    tabsSourceCreds.SelectedTab = pageCredsSourceOffice365
                    shouldReturn = True
                    Exit Sub
                End If

                tabsSourceCreds.SelectedTab = pageCredsSourceLDAP
                shouldReturn = True
                Exit Sub
            End If

            ' The MAPI account and password are stored in the source environment only after
            ' verification has passed.
            migrationPack.SourceEnvironment.MapiAccount = credsSourceMAPI.Account
            migrationPack.SourceEnvironment.MapiPassword = credsSourceMAPI.Password

        Catch ex As Exception
            ' The exception text is shown only when ShowExceptionDetail is set; otherwise the step
            ' stops with nothing shown after the validation label is hidden.
            lblSourceValidate.Visible = False
            Refresh()

            If CBool(HelperClass.ObtainAppSetting("ShowExceptionDetail", HelperClass.AppSettingType.Standard, "Control", False, "")) = True Then
                MsgBox("Error connecting to source domain controller. The error was: " & ex.ToString(), MsgBoxStyle.Critical, "Error")
            End If

            shouldReturn = True
            Exit Sub
        End Try

        If migrationPack.IsOffice365BasedSource = False Then

            ' PrepUI is called only when sourceBrowser has not been created yet; after this,
            ' sourceBrowser is used without checking it for Nothing again.
            If sourceBrowser Is Nothing Then
                PrepUI()
            End If

            ' The root is built as "server:port", so dc1 and 389 give "dc1:389". The source
            ' browser allows several selections and enables users, and the group and contact types
            ' are ORed onto the available flags, so flags that are already set stay.
            sourceBrowser._PublicItems.SetRoot(credsSourceAD.Server & ":" & credsSourceAD.Port.ToString, credsSourceAD.Username, credsSourceAD.Domain, credsSourceAD.Password, "", False)
            sourceBrowser._PublicItems.AllowMultiSelect = True
            sourceBrowser._PublicItems.EnabledObjectTypes = ADObjectBrowser.frmObjectTypes.DefaultType.USER
            sourceBrowser._PublicItems.AvailableObjectTypes = sourceBrowser._PublicItems.AvailableObjectTypes Or ADObjectBrowser.frmObjectTypes.DefaultType.GROUP_UNIVERSAL Or ADObjectBrowser.frmObjectTypes.DefaultType.GROUP_GLOBAL Or ADObjectBrowser.frmObjectTypes.DefaultType.GROUP_DOMAIN_LOCAL Or ADObjectBrowser.frmObjectTypes.DefaultType.CONTACT
            ' This extra LDAP filter hides objects whose mailnickname or uid starts with MIG$.
            sourceBrowser._PublicItems.AdditionalFilter = "(!(mailnickname=MIG$*))(!(uid=MIG$*))"
            sourceBrowser.ShowInTaskbar = True
        End If

        lblSourceValidate.Hide()

        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Checks the target directory credentials and stores the target MAPI account. It then starts
    ''' or offers to refresh the background Office 365 user collection for cloud targets, or sets up
    ''' the target browser for on-premises targets.
    ''' </summary>
    Private Sub DoWizardTargetCredentials(ByRef shouldReturn As Boolean)
        shouldReturn = False

        Cursor.Current = Cursors.WaitCursor

        ' The checks label is hidden and the form repainted before the result is used, so the
        ' label does not stay visible after a failure.
        Dim isValid As Boolean = VerifyTargetAD()
        lbltargetChecks.Visible = False
        Refresh()

        If isValid = False Then
            shouldReturn = True
            Exit Sub
        End If

        migrationPack.TargetEnvironment.MapiAccount = credsTargetMapi.Account
        migrationPack.TargetEnvironment.MapiPassword = credsTargetMapi.Password

        If migrationPack.IsOffice365BasedTarget Then

            If _office365UsersCollected = False Then
                ' The worker is started only when it is idle, because calling RunWorkerAsync on a
                ' busy BackgroundWorker throws InvalidOperationException.
                If BgwOffice365UserCollection.IsBusy = False Then
                    BgwOffice365UserCollection.RunWorkerAsync()
                End If
            Else
                If _Office365Helper_Target IsNot Nothing Then
                    ' The age of the collected data is measured in minutes, and anything over 60
                    ' prompts the user. Data collected at 09:00 and checked at 10:30 is 90 minutes
                    ' old and prompts; at 09:30 it is 30 minutes old and does not.
                    Dim elapsedTime As Double = Now.Subtract(_Office365Helper_Target.DateDataCollected).TotalMinutes

                    If elapsedTime > 60 Then
                        Dim isOk As MsgBoxResult = MsgBox("The Office 365 user collection was last collected on " & _Office365Helper_Target.DateDataCollected.ToString & " and may be out of date. Would you like to collect this info again?", MsgBoxStyle.YesNo, "Data may be out of date")

                        If isOk = MsgBoxResult.Yes Then
                            If BgwOffice365UserCollection.IsBusy = False Then
                                BgwOffice365UserCollection.RunWorkerAsync()
                            End If
                        End If
                    End If
                End If

            End If

        Else

            ' The target browser allows a single selection, and its available types are replaced
            ' outright rather than ORed onto the current flags as on the source side; no extra
            ' filter is set.
            targetBrowser._PublicItems.SetRoot(credsTargetAD.Server & ":" & credsTargetAD.Port.ToString, credsTargetAD.Username, credsTargetAD.Domain, credsTargetAD.Password, "", False)
            targetBrowser._PublicItems.AllowMultiSelect = False
            targetBrowser._PublicItems.EnabledObjectTypes = ADObjectBrowser.frmObjectTypes.DefaultType.USER
            targetBrowser._PublicItems.AvailableObjectTypes = ADObjectBrowser.frmObjectTypes.DefaultType.USER Or ADObjectBrowser.frmObjectTypes.DefaultType.CONTACT Or ADObjectBrowser.frmObjectTypes.DefaultType.GROUP_GLOBAL Or ADObjectBrowser.frmObjectTypes.DefaultType.GROUP_UNIVERSAL Or ADObjectBrowser.frmObjectTypes.DefaultType.GROUP_DOMAIN_LOCAL
            targetBrowser.ShowInTaskbar = True
        End If

        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Checks the number of licenses and the free disk space for the selected objects, then fills
    ''' the recipients grid.
    ''' </summary>
    Private Sub DoWizardSourceSelections(ByRef shouldReturn As Boolean)
        shouldReturn = False

        ' Integer.Parse throws if licCount is not numeric. A selection is rejected only when its
        ' count exceeds both the parsed licCount and the licCount value stored in the application
        ' domain data.
        If migrationPack.MigrationSelections.Count > Integer.Parse(licCount) Then
            If migrationPack.MigrationSelections.Count > AppDomain.CurrentDomain.GetData("licCount") Then
                MsgBox("You have selected too many source objects.  Your current license count only allows you to migrate a total of " & licCount & " objects." & Chr(13) & "Please contact sales if you need more licenses.", MsgBoxStyle.Information, "Not Enough Licenses!")
                shouldReturn = True
                Exit Sub
            End If
        End If

        'Check disk space to ensure we aren't going to have any problems attempting to migrate more objects then we have disk space to track...
        Dim noDiskSpace_TotalBytesCalculated As Long = CLng(15 * 1024) * migrationPack.MigrationSelections.Count
        Dim noDiskSpace_Drive As IO.DriveInfo = Nothing
        Dim isOK As Boolean = HelperClass.DoesMigrationServerHaveFreeDiskSpace(noDiskSpace_Drive, noDiskSpace_TotalBytesCalculated) 'Check if we are good on tracking log. A freespace of 15 KB per object is required.

        ' The warning needs both a False result and a drive reported by the helper; a False result
        ' with no drive lets the step go on.
        If isOK = False AndAlso noDiskSpace_Drive IsNot Nothing Then
            MsgBox("The current migration console hard disk drive (" & noDiskSpace_Drive.Name & ") has a total of " & noDiskSpace_Drive.AvailableFreeSpace.ToString & " bytes free. Based on the total number of selected objects this host needs at a minimum " & noDiskSpace_TotalBytesCalculated.ToString & " bytes free to track migration progress and state. Please free up some disk space and try again.", MsgBoxStyle.Critical, "Disk space too low")
            shouldReturn = True
            Exit Sub
        End If

        ' This is reached only when the license check and the disk check have both passed.
        ShowRecipientsInGrid(False)
    End Sub

    ''' <summary>
    ''' Checks the target mailbox selections. Any selection still connected to the source or the
    ''' target ends the step with just a beep. After that, the duplicate-target, Exchange server,
    ''' CAS server and database checks all add to one warning list, and any warning stops the step.
    ''' </summary>
    Private Sub DoWizardSetMailboxStore(ByRef shouldReturn As Boolean)
        shouldReturn = False
        Dim warningList As New List(Of String)

        Dim lastCursor As Cursor = Cursor.Current

        For Each item As MigrationSelection In migrationPack.MigrationSelections
            ' The first selection in either connected state ends the step at once; no message is
            ' shown and no other check runs.
            If item.MailboxMergeState = EnumAndConstant.MailboxState.ConnectedToSource Or item.MailboxMergeState = EnumAndConstant.MailboxState.ConnectedToTarget Then
                Beep()
                shouldReturn = True
                Exit Sub
            End If
        Next

        If migrationPack.IsOffice365BasedTarget = False Then
            ' Keys are the target's GUID property. The first matched selection claiming a GUID is
            ' stored, and each later one adds a warning that names both source mailboxes. If A, B
            ' and C all match one target, you get two warnings: B against A and C against A. This
            ' check is skipped for Office 365 targets.
            Dim TargetAlreadyAssigned As New Collections.Hashtable
            For Each item As Ellerix.TORRADORCommon.DomainObjects.MigrationSelection In migrationPack.MigrationSelections
                If item.Matched = True Then
                    If TargetAlreadyAssigned.ContainsKey(item.TargetRecipient.AdditionalProperties("GUID")) Then
                        Dim existingItem As MigrationSelection = DirectCast(TargetAlreadyAssigned.Item(item.TargetRecipient.AdditionalProperties("GUID")), MigrationSelection)
                        warningList.Add("The mailbox " & item.SourceRecipient.DisplayName & " is matched to a duplicate target windows account with mailbox " & existingItem.SourceRecipient.DisplayName & ". This needs to be corrected to avoid issues post migration.")
                    Else
                        TargetAlreadyAssigned.Add(item.TargetRecipient.AdditionalProperties("GUID"), item)
                    End If
                End If
            Next
            TargetAlreadyAssigned.Clear()
        End If

        ' These three checks run in order and all add to warningList. Only the database check
        ' returns a value, which decides whether the re-query offer is made.
        DoExchangeServerResolve(warningList)

        DoExch2010CASServerResolve(warningList)

        Dim hasFoundUnavailableDatabases As Boolean = DoExch2010DatabaseChecks(warningList)

        Cursor.Current = lastCursor


        ' Count is an Integer used as a Boolean, so any non-zero count shows the warning and fails
        ' the step.
        If warningList.Count Then
            Dim msg As New StringBuilder

            For Each msgLine As String In warningList
                msg.AppendLine(msgLine)
            Next

            MsgBox("The Following issues have been discovered with the target mailbox selections and need to be resolved in order to move forward:" & vbCrLf & vbCrLf & msg.ToString, MsgBoxStyle.Exclamation, "Target Mailbox Selections")

            'Perform a requery of the database state...
            If hasFoundUnavailableDatabases = True AndAlso MsgBox("Would you like the wizard to re-query the status of the databases?", MsgBoxStyle.YesNo, "Re-query?") = MsgBoxResult.Yes Then
                Dim lastCursor2 As Cursor = Cursor.Current
                Me.Cursor = Cursors.WaitCursor
                Dim exch2010List As String = ""
                Dim flag As Boolean

                ' The list and flag are throwaway locals; the call is made only to refresh the
                ' database state for the next attempt.
                DoGetExchange2010DataBases(exch2010List, flag)
                Me.Cursor = lastCursor2
            End If

            ' shouldReturn is set even after a re-query, so the step does not pass until the
            ' checks run again with no warnings.
            shouldReturn = True
        End If
    End Sub

#End Region

End Class
