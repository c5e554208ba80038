' Drives the first three steps of the migration wizard: the welcome page, source credentials and
' target credentials, plus a check of custom mailbox storage limits. Each DoWizard step sets its
' ByRef shouldReturn flag to True when the caller must stay on the current page. When a step
' succeeds, it writes its results into the shared migrationPack and the object browsers. The
' welcome step must run first. It loads the settings file and sets up AD LDS integration, event
' logging and performance counters that later steps rely on. Source credentials must be validated
' before the source browser is rooted.
Imports System.DirectoryServices.ActiveDirectory
Imports System.Net
Imports System.ServiceProcess
Imports System.Windows.Forms
Imports System.Diagnostics
Imports System.IO
Imports System.Security
Imports System.Security.Principal
Imports System.ComponentModel
Imports System.DirectoryServices
Imports ComponentFactory.Krypton.Toolkit
Imports ExtensionsAndUtils.ExtensionsAndUtils
Imports Infragistics.Win.UltraWinGrid
Imports Microsoft.Win32
Imports Ellerix.AutoDiscoverHelper
Imports Ellerix.CommonClasses.SolutionSettingsManager
Imports Ellerix.Mapi
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon.EnumAndConstant
Imports Ellerix.TORRADORCommon.WindowsEnvironmentDataTypes
Imports Ellerix.TORRADORMigration
Imports Ellerix.TORRADORMigration.Base
Imports Ellerix.TORRADORMigration.Base.Common
Imports Ellerix.TORRADORMigration.Base.Office365Pst
Imports Ellerix.TORRADORMigration.CommonUi
Imports Ellerix.Mapi.Utilities
Imports Ellerix.Mapi.mapiex
Imports System.Runtime.InteropServices
Imports System.Xml.Serialization
Imports System.Reflection
Imports UI.MailboxExportEngine
Imports UI.MapiSourceAccountSelector
Imports Ellerix.AutoDiscoverHelper.AutoDiscoverHelper
Imports DevExpress.XtraReports.UI
Imports Ellerix.TORRADORCommon.Office365Pst
Imports Ellerix.TORRADORMigration.Base.HybridBase
Imports System.CodeDom.Compiler
Imports ExchangeDelegatesProcessor
Imports Ellerix.TORRADORMigration.Base.PublicFolders


Partial Public Class FormMigration
    Inherits Form


    ''' <summary>
    ''' Returns True when the custom storage limits are consistent, or when custom limits are not
    ''' selected. Checking is done only when ExchangeStorageLimits has its third option (index 2)
    ''' chosen. Each enabled limit must not exceed the enabled limits above it: warning ≤ prohibit
    ''' send ≤ prohibit send and receive. Disabled limits are skipped. For example, warning 500 and
    ''' prohibit send 400 shows a message and returns False.
    ''' </summary>
    Public Function CheckStorageSettings() As Boolean
        Dim warningKB As Integer
        Dim prohibitSendKB As Integer
        Dim prohibitSendReceiveKB As Integer
        If ExchangeStorageLimits.CheckedIndex = 2 Then
            'Check that custom values validate
            warningKB = 0
            prohibitSendKB = 0
            prohibitSendReceiveKB = 0

            If chkIssueWarningatKB.Checked = True Then
                ' An empty but enabled box is filled with 0, so the screen shows the value that is
                ' actually compared.
                If (txtIssueWarningAtKB.Value Is Nothing) = False Then

                    warningKB = txtIssueWarningAtKB.Value

                Else
                    txtIssueWarningAtKB.Value = warningKB

                End If

            End If
            If chkProhibitSendAtKB.Checked = True Then
                If (txtProhibitSendAtKB.Value Is Nothing) = False Then

                    prohibitSendKB = txtProhibitSendAtKB.Value

                Else
                    txtProhibitSendAtKB.Value = prohibitSendKB

                End If

            End If
            If chkProhibitSendnRreceiveAtKB.Checked = True Then
                If (txtProhibitSendnRreceiveAtKB.Value Is Nothing) = False Then

                    prohibitSendReceiveKB = txtProhibitSendnRreceiveAtKB.Value

                Else
                    txtProhibitSendnRreceiveAtKB.Value = prohibitSendReceiveKB

                End If

            End If
            ' Each combination of enabled checkboxes compares only the limits that are active. If
            ' all three are enabled, all three pairs are checked, in order, and the first
            ' violation wins.
            If chkIssueWarningatKB.Checked = True Then
                If chkProhibitSendAtKB.Checked = True Then
                    If chkProhibitSendnRreceiveAtKB.Checked = True Then
                        If warningKB > prohibitSendKB Then
                            MsgBox("The value of Issue warning must be less than or equal to the value of Prohibit Send", MsgBoxStyle.Exclamation, "Error")
                            Return False
                        End If
                        If warningKB > prohibitSendReceiveKB Then
                            MsgBox("The value of Issue warning must be less than or equal to the value of Prohibit Send & Receive", MsgBoxStyle.Exclamation, "Error")
                            Return False
                        End If
                        If prohibitSendKB > prohibitSendReceiveKB Then
                            MsgBox("The value of Prohibit Send must be less than or equal to the value of Prohibit Send & Receive", MsgBoxStyle.Exclamation, "Error")
                            Return False
                        End If
                    Else
                        ' Prohibit send and receive is disabled here, so only warning against
                        ' prohibit send is compared.
                        If warningKB > prohibitSendKB Then
                            MsgBox("The value of Issue warning must be less than or equal to the value of Prohibit Send", MsgBoxStyle.Exclamation, "Error")
                            Return False
                        End If
                    End If
                Else
                    ' Prohibit send is disabled here, so warning is compared straight against
                    ' prohibit send and receive. For example, warning 800 and send and receive 600
                    ' fails.
                    If chkProhibitSendnRreceiveAtKB.Checked = True Then
                        If warningKB > prohibitSendReceiveKB Then
                            MsgBox("The value of Issue warning must be less than or equal to the value of Prohibit Send & Receive", MsgBoxStyle.Exclamation, "Error")
                            Return False
                        End If
                    End If
                End If
            Else
                ' No warning limit is set, so only the two prohibit limits are compared against
                ' each other.
                If chkProhibitSendAtKB.Checked = True Then
                    If chkProhibitSendnRreceiveAtKB.Checked = True Then
                        If prohibitSendKB > prohibitSendReceiveKB Then
                            MsgBox("The value of Prohibit Send must be less than or equal to the value of Prohibit Send & Receive", MsgBoxStyle.Exclamation, "Error")
                            Return False
                        End If
                    End If
                End If
            End If

        End If
        Return True
    End Function
    ''' <summary>
    ''' Runs when the user leaves the welcome page. It saves preferences, prepares logging,
    ''' performance counters and AD LDS, then loads the chosen settings file. The field moveNext
    ''' records whether the settings file step allowed the wizard to advance. shouldReturn becomes
    ''' True only when counter setup fails or an exception escapes the main block.
    ''' </summary>
    Private Sub DoWizardWelcomeScreen(ByRef shouldReturn As Boolean)
        shouldReturn = False
        Try
            SaveSettingsFilePrefs()

            Try
                Dim bolRecreatePerformanceCounters As Boolean = False

                Try

                    ' Opening and disposing the event log is used only to make sure the log is set
                    ' up. A failure here is logged and reported, but setup continues to the
                    ' counter step.
                    Using el = Logger.SetupEventLog(EventLogName(My.Application.IsOem), EventLogName(My.Application.IsOem))
                    End Using

                Catch ex As Exception

                    Try
                        ' Logging to the text file has its own empty catch, so a failure to write
                        ' the log cannot hide the original error.
                        FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & " - " & ex.Message & ControlChars.CrLf & ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf, True)

                    Catch
                    End Try
                    MsgBox("You need to be a local Administrator of this workstation in order to execute this application. Please logon as a local administrator, on Windows Vista, 7, and Server 8 the application must be run as Administrator.", MsgBoxStyle.Critical, ex.Message)

                End Try


                Try
                    ' A stored value of 1 requests a one-time rebuild of the counters. The setting
                    ' is reset to 0 right away, so later launches only create missing counters.
                    If HelperClass.ObtainAppSetting("RecreatePerfCounters", HelperClass.AppSettingType.Control, "Control", False) = 1 Then
                        bolRecreatePerformanceCounters = True
                        ' reset back
                        HelperClass.PersistAppSetting("RecreatePerfCounters", 0)
                    End If
                Catch ex As Exception
                    Try
                        FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & " - " & ex.Message & ControlChars.CrLf & ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf, True)

                    Catch
                    End Try

                End Try
                Dim cur As Cursor = Windows.Forms.Cursor.Current
                ' Only a rebuild is slow enough to need the wait cursor. Creating counters without
                ' a rebuild keeps the current cursor.
                If bolRecreatePerformanceCounters Then
                    Me.Cursor = Cursors.WaitCursor
                End If
                ' Unlike the event log setup, a failure here reaches the outer catch. That catch
                ' aborts the step with shouldReturn True.
                Ellerix.TORRADORMigration.Base.Migration.CreatePerfCounters(My.Application.IsOem, bolRecreatePerformanceCounters) 'recreation only when needed
                Me.Cursor = cur


            Catch ex As Exception

                Try
                    FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & " - " & ex.Message & ControlChars.CrLf & ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf, True)

                Catch
                End Try
                MsgBox("You need to be a local Administrator of this workstation in order to execute this application. Please logon as a local administrator, on Windows Vista, 7, and Server 8 the application must be run as Administrator.", MsgBoxStyle.Critical, ex.Message)
                shouldReturn = True
                Return

            Finally
                ' The cursor is set to Default on both success and failure, overriding the earlier
                ' restore to the saved cursor.
                Me.Cursor = Cursors.Default
            End Try
            ' The log folders are created parent first: Migration Logs, then its Production and
            ' DryRun subfolders. Existing folders are left alone.
            If Not Directory.Exists(My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\Migration Logs") Then
                Directory.CreateDirectory(My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\Migration Logs")
            End If
            If Not Directory.Exists(My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\Migration Logs\Production") Then
                Directory.CreateDirectory(My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\Migration Logs\Production")
            End If
            If Not Directory.Exists(My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\Migration Logs\DryRun") Then
                Directory.CreateDirectory(My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\Migration Logs\DryRun")
            End If

            ' Connection info is read fresh each time. Disabling it below only affects the current
            ' session, not stored configuration.
            migrationPack.ADLDSSettings.ADLDSConnectionInfo = _ADLds.GetADLDSConnectInfo

            Try
                ' Three checks run in order: the application partition exists, its root can be
                ' bound, and the container structure can be built. Any failure, including an
                ' exception, shows a message and sets Enabled to False so later code skips AD LDS.
                If migrationPack.ADLDSSettings.ADLDSConnectionInfo.Enabled Then
                    'First check that the application partition exists,now during consoel startup we need to check if exists. If not exist we are going to show a warning message and deactivate ADLDS communication.
                    If _ADLds.DoesApplicationContainerExist(migrationPack.ADLDSSettings.ADLDSConnectionInfo) = False Then
                        MsgBox($"AD LDS (ADAM) integration is enabled, however, the required application partition does not exist or the server hosting the instance cannot be reached. This partition is created during the enablement process. Make sure the AD LDS instance is running on {migrationPack.ADLDSSettings.ADLDSConnectionInfo.ServerName} using port {migrationPack.ADLDSSettings.ADLDSConnectionInfo.Port.ToString}. AD LDS integration will be disabled during this session.", MsgBoxStyle.Critical, "AD LDS - Cant locate the application partition")
                        migrationPack.ADLDSSettings.ADLDSConnectionInfo.Enabled = False
                    Else
                        Dim appRoot As DirectoryEntry = _ADLds.GetApplicationRoot(migrationPack.ADLDSSettings.ADLDSConnectionInfo)
                        If appRoot Is Nothing Then
                            MsgBox($"AD LDS (ADAM) integration is enabled, however, the required application partition could not be bound to. This partition is created during the enablement process. Make sure the AD LDS instance is running on {migrationPack.ADLDSSettings.ADLDSConnectionInfo.ServerName} using port {migrationPack.ADLDSSettings.ADLDSConnectionInfo.Port.ToString}. AD LDS integration will be disabled during this session.", MsgBoxStyle.Critical, "AD LDS - Cant locate the application partition")
                            migrationPack.ADLDSSettings.ADLDSConnectionInfo.Enabled = False
                        Else
                            'create container structure
                            Try
                                ' A failure to build the containers disables AD LDS, but the bound
                                ' root is still closed and disposed afterwards.
                                _ADLds.BuildContainerStructure(migrationPack.ADLDSSettings.ADLDSConnectionInfo)
                            Catch ex As Exception
                                MsgBox($"AD LDS (ADAM) integration is enabled, however, the required application OU structure could not be created in the application partition. This partition is created during the enablement process. Make sure the AD LDS instance is running on {migrationPack.ADLDSSettings.ADLDSConnectionInfo.ServerName} using port {migrationPack.ADLDSSettings.ADLDSConnectionInfo.Port.ToString}. AD LDS integration will be disabled during this session.", MsgBoxStyle.Critical, "AD LDS - Cant locate the application partition")
                                migrationPack.ADLDSSettings.ADLDSConnectionInfo.Enabled = False
                            End Try


                            appRoot.Close()
                            appRoot.Dispose()
                        End If
                    End If
                End If
            Catch ex As Exception
                MsgBox($"AD LDS (ADAM) integration is enabled, however, the required application partition could not be bound to. This partition is created during the enablement process. Make sure the AD LDS instance is running on {migrationPack.ADLDSSettings.ADLDSConnectionInfo.ServerName} using port {migrationPack.ADLDSSettings.ADLDSConnectionInfo.Port.ToString}. AD LDS integration will be disabled during this session.", MsgBoxStyle.Critical, "AD LDS - Cant locate the application partition")
                migrationPack.ADLDSSettings.ADLDSConnectionInfo.Enabled = False
            End Try
            ' Only runs if AD LDS is still enabled after the checks above. It publishes this
            ' console's version, evaluation state, license count and data folder to the partition.
            If migrationPack.ADLDSSettings.ADLDSConnectionInfo.Enabled Then
                Try
                    Dim availableLicenses As New List(Of String)
                    availableLicenses.Add("IsEval:" & My.Application.IsEvalutation)
                    availableLicenses.Add("IsComponetLicensed:" & My.Application.IsComponetLicensed)
                    availableLicenses.Add("TORRADORLicCount:" & licCount)
                    ' The text of lblFileVersion must parse as a Version. A parse failure is
                    ' caught below and disables AD LDS like any other publish error. The data
                    ' folder passed is two levels above the common application data path.
                    _ADLds.UpdateConsoleObject(migrationPack.ADLDSSettings.ADLDSConnectionInfo, New Version(lblFileVersion.Text.Trim).ToString(), IIf(My.Application.IsEvalutation, False, True), availableLicenses.ToArray, System.IO.Path.GetDirectoryName(System.IO.Path.GetDirectoryName(Application.CommonAppDataPath)), licCount, migrationPack.ADLDSSettings.ADLDS_ConsoleDN)
                Catch ex As Exception
                    MsgBox($"AD LDS (ADAM) integration is enabled, however, a console entry could not be created in the application partition. This partition is created during the enablement process. Make sure the AD LDS instance is running on {migrationPack.ADLDSSettings.ADLDSConnectionInfo.ServerName} using port {migrationPack.ADLDSSettings.ADLDSConnectionInfo.Port.ToString}. AD LDS integration will be disabled during this session.", MsgBoxStyle.Critical, "AD LDS - Cant create console record")
                    migrationPack.ADLDSSettings.ADLDSConnectionInfo.Enabled = False
                End Try

            End If
            migrationPack.WorkstationGuid = My.Application._MyWorkstationGuid

            ' A settings file is loaded only when the box is checked and the path is not blank.
            ' Otherwise the wizard moves on with the current values.
            If Me.chkUseSettingsFile.Checked = True AndAlso Me.txtSettingsFileLocation.Text.Trim <> "" Then
                ConfigSettingsManager1.ConfigFile = Me.txtSettingsFileLocation.Text

                If HelperClass.IsPathValid(ConfigSettingsManager1.ConfigFile) = True Then
                    migrationPack.SettingFilePath = Me.txtSettingsFileLocation.Text
                    migrationPack.UseDefaultSettingsOnEachLoad = Me.chkAlwaysUseSettings.Checked
                    ' Settings are loaded before RestoreValues applies them to the controls.
                    ' Contact options are taken from the extra configuration data only when that
                    ' key exists.
                    ConfigSettingsManager1.LoadConfig()
                    If ConfigSettingsManager1.AdditionalConfigs.Contains("ContactOptions") Then
                        contactsCreationSettings = ConfigSettingsManager1.AdditionalConfigs.Item("ContactOptions")
                    End If

                    ConfigSettingsManager1.RestoreValues()
                    moveNext = True
                Else
                    ' An invalid path keeps the wizard on this page: Next stays enabled so the
                    ' user can correct the path, and Back is disabled.
                    moveNext = False
                    Me.btnNext.Enabled = True
                    Me.butBack.Enabled = False
                    MessageBox.Show(String.Format(EnumAndConstant.UnableToLocateSettingFile, ConfigSettingsManager1.ConfigFile))
                End If
            Else
                moveNext = True

            End If



        Catch ex As Exception
            ' Any exception escaping the steps above lands here, not only exceptions from the
            ' settings file. The user sees the invalid settings file message, and the exception is
            ' appended to the log file. In the logged stack trace, one namespace prefix is
            ' replaced by a generic word.
            MessageBox.Show(EnumAndConstant.InvalidSettingFile, "Invalid setting file", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Try
                IO.File.AppendAllText(
                        My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt",
                        String.Concat(
                            Now.ToString("s"),
                            ":: ", Process.GetCurrentProcess().ProcessName, " - Current Method: FormMigration.butNext_Click",
                            ControlChars.CrLf, vbTab, ex.Message,
                            ControlChars.CrLf, Replace(ex.StackTrace, "Ellerix", "Application", 1, -1, CompareMethod.Text), ControlChars.CrLf, ControlChars.CrLf))
            Catch
            End Try
            shouldReturn = True
            Return
        End Try


        ' If a settings file path was used before but the box is now unchecked, data and settings
        ' are reset so values from that file do not carry over.
        If migrationPack.SettingFilePath <> String.Empty AndAlso Me.chkUseSettingsFile.Checked = False Then
            resetDataAndSettings()
        End If

    End Sub
    ''' <summary>
    ''' Writes this console's host details into shared solution settings under the product's entry
    ''' for this computer's name. It connects with the given server, port and credentials. The
    ''' settings object is disposed when the Using block ends. Any exception, for example from the
    ''' DNS lookup of the host name, reaches the caller.
    ''' </summary>
    Private Sub DoHostUpdateToAD(DC As String, port As Integer, UserName As String, Domain As String, Password As String)
        Using HubSettings As New SolutionSettings(DC, port, UserName, Domain, Password)
            With HubSettings.Products("Mailbox Migration Manager").Workstations(My.Computer.Name).Settings

                ' Values are stored as text keys. The processor count is an Integer given to the
                ' same Value indexer, and the update time is written in UTC.
                .Value("Type") = "Console"
                .Value("ConsoleVersion") = System.Diagnostics.FileVersionInfo.GetVersionInfo(Application.ExecutablePath).FileVersion.ToString
                .Value("OSFullName") = My.Computer.Info.OSFullName
                .Value("OSVersion") = My.Computer.Info.OSVersion
                .Value("OSTotalPhysicalMemory") = My.Computer.Info.TotalPhysicalMemory().ToString
                .Value("OSProcessorCount") = System.Environment.ProcessorCount
                .Value("LastUpdateUTC") = DateTime.UtcNow.ToString
                .Value("ConsoleFQDN") = System.Net.Dns.GetHostEntry(My.Computer.Name).HostName

            End With
        End Using
    End Sub


    ''' <summary>
    ''' Validates the source credentials before the wizard continues. The MAPI account must have a
    ''' domain, a user name and a password, checked in that order. After that, the source directory
    ''' is verified. On success, the MAPI account is stored in migrationPack and the source object
    ''' browser is rooted at the verified server.
    ''' </summary>
    Private Sub DoWizardSourceCredentials(ByRef shouldReturn As Boolean)
        shouldReturn = False
        Cursor.Current = Cursors.WaitCursor

        Dim checkSucceeded As Boolean = False
        Try
            ' The MAPI panel's label is taken from the source directory domain. The red border
            ' from any earlier failed attempt is cleared before checking again.
            credsSourceMAPI.Server = "SourceMAPI (" & credsSourceAD.Domain & ")"
            credsSourceMAPI.grpMain.StateCommon.Border.Color1 = Nothing
            ' Only the first missing MAPI value is reported. The MAPI tab is brought forward and
            ' its border turned red so the user sees which panel to fix.
            If String.IsNullOrEmpty(credsSourceMAPI.Domain) Then
                tabsSourceCreds.SelectedTab = pageCredsSourceMapi
                credsSourceMAPI.grpMain.StateCommon.Border.Color1 = Color.Red
                KryptonMessageBox.Show(Me, "MAPI credentials must be provided. The account value entered is missing a domain value.", "Invalid MAPI Credentials", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                shouldReturn = True
                Return
            End If
            If String.IsNullOrEmpty(credsSourceMAPI.Username) Then
                tabsSourceCreds.SelectedTab = pageCredsSourceMapi
                credsSourceMAPI.grpMain.StateCommon.Border.Color1 = Color.Red
                KryptonMessageBox.Show(Me, "MAPI credentials must be provided. The account value entered is missing a user name value.", "Invalid MAPI Credentials", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                shouldReturn = True
                Return
            End If
            If String.IsNullOrEmpty(credsSourceMAPI.Password) Then
                tabsSourceCreds.SelectedTab = pageCredsSourceMapi
                credsSourceMAPI.grpMain.StateCommon.Border.Color1 = Color.Red
                KryptonMessageBox.Show(Me, "MAPI credentials must be provided. The account value entered is missing a password value.", "Invalid MAPI Credentials", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                shouldReturn = True
                Return
            End If


            ' Exchange 2000/2003 sources are checked with VerifySource55. Every other source
            ' version is checked with VerifySourceAD.
            If migrationPack.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.Exchange2000_2003 Then
                checkSucceeded = VerifySource55()
            Else
                checkSucceeded = VerifySourceAD()
            End If

            ' On failure the directory tab is shown. This assumes the verify method has already
            ' told the user what went wrong.
            If checkSucceeded = False Then
                tabsSourceCreds.SelectedTab = pageCredsSourceLDAP
                shouldReturn = True
                Return
            End If

            ' The MAPI account and password are saved only after every check has passed, so
            ' migrationPack never holds credentials that failed validation.
            migrationPack.SourceEnvironment.MapiAccount = credsSourceMAPI.Account
            migrationPack.SourceEnvironment.MapiPassword = credsSourceMAPI.Password

        Catch ex As Exception
            lblSourceValidate.Visible = False
            Me.Refresh()

            ' Exception details are shown only when the ShowExceptionDetail app setting is on.
            ' Otherwise the step silently stays on the page.
            If HelperClass.ObtainAppSetting("ShowExceptionDetail", HelperClass.AppSettingType.Control, "Control", False) Then
                MsgBox("Error connecting to source domain controller. The error was: " & ex.ToString(), MsgBoxStyle.Critical, "Error")
            End If
            shouldReturn = True
            Return
        End Try

        ' update the browser now
        If sourceBrowser Is Nothing Then PrepUI()

        ' The browser root is "server:port", for example dc01:389, built from the verified
        ' directory credentials. The last argument is True only when the first source version
        ' entry is selected.
        sourceBrowser._PublicItems.SetRoot(credsSourceAD.Server & ":" & credsSourceAD.Port.ToString(), credsSourceAD.Username, credsSourceAD.Domain, credsSourceAD.Password, , cboSourceExchangeVersion.SelectedIndex = 0)
        sourceBrowser._PublicItems.AllowMultiSelect = True
        ' The first version entry makes users selectable and adds distribution list types. Other
        ' versions enable organizational units and add site, public folder and folder types.
        If cboSourceExchangeVersion.SelectedIndex = 0 Then
            sourceBrowser._PublicItems.EnabledObjectTypes = Ellerix.Classes.ADObjectBrowser.frmObjectTypes.DefaultType.UserObjects
            sourceBrowser._PublicItems.AvailableObjectTypes = sourceBrowser._PublicItems.AvailableObjectTypes Or Ellerix.Classes.ADObjectBrowser.frmObjectTypes.DefaultType.DistributionListObjects Or Ellerix.Classes.ADObjectBrowser.frmObjectTypes.DefaultType.DynamicDistributionObjects

        Else
            sourceBrowser._PublicItems.EnabledObjectTypes = Ellerix.Classes.ADObjectBrowser.frmObjectTypes.DefaultType.OrganizationalUnit
            sourceBrowser._PublicItems.AvailableObjectTypes = sourceBrowser._PublicItems.AvailableObjectTypes Or Ellerix.Classes.ADObjectBrowser.frmObjectTypes.DefaultType.SiteUbox Or Ellerix.Classes.ADObjectBrowser.frmObjectTypes.DefaultType.BuiltInPFContainer Or Ellerix.Classes.ADObjectBrowser.frmObjectTypes.DefaultType.PublicFolder Or Ellerix.Classes.ADObjectBrowser.frmObjectTypes.DefaultType.Folder
        End If
        ' This LDAP filter fragment hides objects whose mailnickname or uid starts with MIG$. For
        ' example, MIG$user1 is never offered for selection.
        sourceBrowser._PublicItems.AdditionalFilter = "(!(mailnickname=MIG$*))(!(uid=MIG$*))"
        sourceBrowser.ShowInTaskbar = True
        lblSourceValidate.Hide()
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Validates the target directory and stores the target MAPI credentials. A saved contact
    ''' creation path is cleared if ValidateOuWritablePath rejects it. Office 365 targets start or
    ''' refresh a background user collection. Other targets get the target browser rooted at the
    ''' target directory.
    ''' </summary>
    Private Sub DoWizardTargetCredentials(ByRef shouldReturn As Boolean)
        shouldReturn = False
        ' With no settings file loaded, the contact creation option falls back to its first
        ' choice.
        If ConfigSettingsManager1.ConfigFile Is Nothing Then
            rdoContactCreationOptions.CheckedIndex = 0
        End If
        Cursor.Current = Cursors.WaitCursor


        ' The checks label is hidden and the form refreshed whatever the result, before a failed
        ' check keeps the wizard on this page.
        Dim checksSucceeded As Boolean = VerifyTargetAD()
        lbltargetChecks.Visible = False
        Me.Refresh()

        If checksSucceeded = False Then
            shouldReturn = True
            Return
        End If

        migrationPack.TargetEnvironment.MapiAccount = credsTargetMapi.Account
        migrationPack.TargetEnvironment.MapiPassword = credsTargetMapi.Password

        If txtContactCreateoption.Value Is Nothing = False Then
            ' The path is validated against migrationPack.SourceEnvironment, with a flag for
            ' Exchange 2000/2003 sources. A path that fails is cleared rather than kept.
            If ValidateOuWritablePath(txtContactCreateoption.Value, migrationPack.SourceEnvironment, migrationPack.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.Exchange2000_2003) = False Then
                txtContactCreateoption.Value = String.Empty
            End If
        End If
        If migrationPack.IsOffice365BasedTarget Then
            ' The first visit starts the background collection. Each check of IsBusy stops a
            ' second run from starting while one is already in progress.
            If Not _office365UsersCollected Then
                If Not BgwOffice365UserCollection.IsBusy Then
                    BgwOffice365UserCollection.RunWorkerAsync()

                End If
            Else
                If Not _Office365Helper Is Nothing Then
                    ' Data older than 60 minutes asks the user before collecting again. For
                    ' example, collected at 09:00 and viewed at 10:05 is 65 minutes, so the prompt
                    ' appears.
                    If DateTime.Now.Subtract(_Office365Helper.DateDataCollected).TotalMinutes > 60 Then
                        If MsgBox($"The Office 365 user collection was last collected on {_Office365Helper.DateDataCollected.ToString} and may be out of date. Would you like to collect this info again?", MsgBoxStyle.YesNo, "Data may be out of date") = MsgBoxResult.Yes Then
                            If Not BgwOffice365UserCollection.IsBusy Then

                                BgwOffice365UserCollection.RunWorkerAsync()
                            End If
                        End If

                    End If
                End If
            End If
        Else
            ' The target browser is rooted at "server:port" from the target directory credentials
            ' and allows a single selection. Domain objects are enabled, and container, OU, site
            ' and public folder types are added.
            targetBrowser._PublicItems.SetRoot(credsTargetAD.Server & ":" & credsTargetAD.Port.ToString(), credsTargetAD.Username, credsTargetAD.Domain, credsTargetAD.Password, , False)
            targetBrowser._PublicItems.AllowMultiSelect = False
            targetBrowser._PublicItems.EnabledObjectTypes = Ellerix.Classes.ADObjectBrowser.frmObjectTypes.DefaultType.DomainObjects
            targetBrowser._PublicItems.AvailableObjectTypes = targetBrowser._PublicItems.AvailableObjectTypes Or Ellerix.Classes.ADObjectBrowser.frmObjectTypes.DefaultType.SiteUbox Or Ellerix.Classes.ADObjectBrowser.frmObjectTypes.DefaultType.BuiltInPFContainer Or Ellerix.Classes.ADObjectBrowser.frmObjectTypes.DefaultType.Container Or Ellerix.Classes.ADObjectBrowser.frmObjectTypes.DefaultType.OrganizationalUnit Or Ellerix.Classes.ADObjectBrowser.frmObjectTypes.DefaultType.Folder Or Ellerix.Classes.ADObjectBrowser.frmObjectTypes.DefaultType.PublicFolder
            targetBrowser.ShowInTaskbar = True
        End If
        Cursor.Current = Cursors.Default
    End Sub
End Class
