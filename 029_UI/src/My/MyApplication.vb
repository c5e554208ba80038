' Holds process-wide state for the UI (the executing user, network status, workstation identity,
' edition and license flags) and fills most of it in the Startup handler before the main form
' appears. Startup raises process priority, then resolves or creates the persistent workstation
' GUID. It reads command-line switches and checks for an express DLL to pick the edition,
' optionally pins the process to the least-shared processor, and queries ModiOti.Dmett for that
' edition's license. Startup seeds the network status, and the NetworkAvailabilityChanged handler
' keeps it current and relays it through NetWorkStatusChanged. Unhandled exceptions are ignored,
' shown or logged to a file according to a setting, and none of them ends the application.
Imports migrationCommon = Ellerix.TORRADORCommon
Imports ProfConfig = Ellerix.ProfileConfig.CommonTypes
Imports System.Text.RegularExpressions


Namespace My

    Partial Friend Class MyApplication
        ''' <summary>
        ''' Flags the currently logged in ID
        ''' </summary>
        ''' <remarks>Added in v2.8 to keep record of the Username currently using the software</remarks>
        Public ExecutingUser As String = String.Empty
        ''' <summary>
        ''' Filled in Startup together with ExecutingUser; stays empty if reading the environment
        ''' throws.
        ''' </summary>
        Public ExecutingUserDomain As String = String.Empty
        ''' <summary>
        ''' Set in Startup from GetOEMStatus; stays False if creating the splash screen throws
        ''' first, because both share one Try block.
        ''' </summary>
        Public IsOem As Boolean = False

        Public Event NetWorkStatusChanged(Status As Boolean)
        ''' <summary>
        ''' Cached availability, seeded in Startup and then updated by the change handler; callers
        ''' read it through IsNetworkUP.
        ''' </summary>
        Private _networkUP As Boolean = False
        Private Sub MyApplication_NetworkAvailabilityChanged(sender As Object, e As Microsoft.VisualBasic.Devices.NetworkAvailableEventArgs) Handles Me.NetworkAvailabilityChanged
            _networkUP = e.IsNetworkAvailable

            ' A subscriber that throws is silently ignored, and the cached status has already been
            ' updated before the event is raised.
            Try
                RaiseEvent NetWorkStatusChanged(_networkUP)
            Catch
            End Try
        End Sub
        Public ReadOnly Property IsNetworkUP As Boolean
            Get
                Return _networkUP
            End Get
        End Property


        ''' <summary>
        ''' Set True in Startup only when the license object reports MaxCount &gt; 0; IsEvalutation
        ''' can only become True in that same case.
        ''' </summary>
        Public IsComponetLicensed As Boolean = False
        Public IsEvalutation As Boolean = False

        ''' <summary>
        ''' Stays Nothing until Startup creates it, with a product name that depends on
        ''' IsDataOnlyVersion.
        ''' </summary>
        Public ЛИСЭНСЬ As ModiOti.Dmett

        Public ЛИСЭНСЬKey As ModiOti.LicenseResponse

        Public _MyWorkstationGuid As Guid

        ''' <summary>
        ''' Defaults to True; DoWorkstationGUID sets it False only when a stored GUID is found.
        ''' </summary>
        Public _IsNewInstallation As Boolean = True
        ''' <summary>
        ''' Looks for the GUID in the app setting first, then in a read-only HKLM key, copying any
        ''' registry value into the app setting. If both are empty, it generates a new GUID,
        ''' persists it, flags a new installation and stores NewO365PatternPromptedOnce as True.
        ''' </summary>
        Private Sub DoWorkstationGUID()
            Dim _strValue As String = migrationCommon.HelperClass.ObtainAppSetting("WorkstationGuid", migrationCommon.HelperClass.AppSettingType.String, "Control", True, "")
            If String.IsNullOrEmpty(_strValue) Then
                Try
                    ' A missing key gives Nothing, which leaves the value empty and leads to a new
                    ' GUID below.
                    Using oreg As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Ellerix\Mailbox Migration Manager 6.7\Control", False)
                        If Not oreg Is Nothing Then
                            _strValue = oreg.GetValue("WorkstationGuid", String.Empty)
                        End If
                    End Using
                    ' Runs even when the registry had no value; the empty setting is then
                    ' overwritten with the generated GUID.
                    migrationCommon.HelperClass.PersistAppSetting("WorkstationGuid", _strValue, True, "")
                Catch ex As Exception
                End Try
            End If
            If String.IsNullOrEmpty(_strValue) Then
                _IsNewInstallation = True
                migrationCommon.HelperClass.PersistAppSetting("NewO365PatternPromptedOnce", True, False, "")
                _MyWorkstationGuid = Guid.NewGuid
                migrationCommon.HelperClass.PersistAppSetting("WorkstationGuid", _MyWorkstationGuid.ToString, True, "")
            Else
                _IsNewInstallation = False
                ' The stored text must parse as a GUID; New Guid throws otherwise, and this method
                ' has no handler around it.
                _MyWorkstationGuid = New Guid(_strValue)
            End If
        End Sub


        ''' <summary>
        ''' True when the single argument is "LightEnabled" or when UI.DATA.Express.dll sits beside
        ''' the executable; it selects the license product name.
        ''' </summary>
        Public IsDataOnlyVersion As Boolean = False

        Public IsO365SourceEnabledInExpress As Boolean = False

        Private Sub MyApplication_Startup(sender As Object, e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
            Try
                ' Failure to raise priority is ignored. The Process object is disposed because it
                ' is only used to set the priority.
                Dim myProcess As Process = Process.GetCurrentProcess
                myProcess.PriorityClass = ProcessPriorityClass.High
                myProcess.Dispose()
            Catch ex As Exception

            End Try
            DoWorkstationGUID()

            Dim IsConfigOnly As Boolean = False
            Dim IsLightEnabled As Boolean = False

            ' Switches are recognised only when exactly one argument is given; with two or more,
            ' both flags stay False.
            If My.Application.CommandLineArgs.Count = 1 Then
                If My.Application.CommandLineArgs.Item(0) = "ConfigOnly" Then
                    IsConfigOnly = True
                End If
                If My.Application.CommandLineArgs.Item(0) = "LightEnabled" Then
                    IsLightEnabled = True
                    IsDataOnlyVersion = True
                End If
            End If
            ' The DLL enables the light edition whatever the arguments say.
            If IO.File.Exists(My.Application.Info.DirectoryPath & "\UI.DATA.Express.dll") Then
                IsLightEnabled = True
                IsDataOnlyVersion = True
            End If
            ' Set True on every startup, independent of edition or license.
            IsO365SourceEnabledInExpress = True
            ' For each CPU, counts the running processes with this name (this one included) whose
            ' affinity mask covers it, then pins this process to the CPU with the lowest count.
            ' For example, with 4 CPUs, instances pinned to CPU 0 and CPU 1, and this process
            ' unpinned, the counts are [2,2,1,1], so CPU 2 (mask 4) is chosen.
            If migrationCommon.HelperClass.ObtainAppSetting("UseSingleProcessorAffinity", migrationCommon.HelperClass.AppSettingType.Boolean, "Control", False, "") = True Then
                If Environment.ProcessorCount > 1 Then
                    Dim _ProcessorAffinityArray As Int32() = CType(Array.CreateInstance(GetType(Int32), Environment.ProcessorCount), Int32())
                    For Each OProcessID As Process In Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName)
                        For Jx As Int32 = 0 To Environment.ProcessorCount - 1
                            If ((CLng(OProcessID.ProcessorAffinity.ToInt32) And Math.Pow(2, Jx)) = Math.Pow(2, Jx)) Then
                                _ProcessorAffinityArray(Jx) = _ProcessorAffinityArray(Jx) + 1
                            End If
                        Next
                    Next
                    'determine next assignment
                    Dim _currentVal As Int32 = Int32.MaxValue
                    Dim _currentOrdinal As Int32

                    For Itx As Int32 = 0 To _ProcessorAffinityArray.GetUpperBound(0)
                        ' The strict comparison makes ties go to the lowest-numbered CPU.
                        If _ProcessorAffinityArray(Itx) < _currentVal Then
                            _currentVal = _ProcessorAffinityArray(Itx)
                            _currentOrdinal = Itx
                        End If
                    Next
                    Process.GetCurrentProcess.ProcessorAffinity = Math.Pow(2, _currentOrdinal)
                Else
                    ' With a single CPU, the mask 1 selects it directly.
                    Process.GetCurrentProcess.ProcessorAffinity = 1
                End If
            End If
            ' Both branches are the same except for the product name passed to Dmett.
            If IsDataOnlyVersion Then
                My.Application.ЛИСЭНСЬ = New ModiOti.Dmett("Ellerix", "ExpressMigrationManager")
                My.Application.ЛИСЭНСЬKey = ЛИСЭНСЬ.GetCurrentLicense
                If ЛИСЭНСЬ.MaxCount > 0 Then
                    IsComponetLicensed = True
                    ' Matches any substring without regard to case, so a LicenseType such as
                    ' "Trial-30" marks an evaluation.
                    If Regex.IsMatch(My.Application.ЛИСЭНСЬKey.LicenseType, "evalutation|eval|trial|test|demo", RegexOptions.IgnoreCase) Then
                        IsEvalutation = True
                    End If

                End If
            Else
                My.Application.ЛИСЭНСЬ = New ModiOti.Dmett("Ellerix", "MailboxMigrationManager")
                My.Application.ЛИСЭНСЬKey = ЛИСЭНСЬ.GetCurrentLicense
                If ЛИСЭНСЬ.MaxCount > 0 Then
                    IsComponetLicensed = True
                    If Regex.IsMatch(My.Application.ЛИСЭНСЬKey.LicenseType, "evalutation|eval|trial|test|demo", RegexOptions.IgnoreCase) Then
                        IsEvalutation = True
                    End If

                End If
            End If

            ' Errors creating the splash screen or reading the OEM status are shown in a message
            ' box and are not fatal.
            Try
                My.Application.SplashScreen = New UI.SplashScreen1
                IsOem = migrationCommon.EnumAndConstant.GetOEMStatus

            Catch ex As Exception
                MsgBox(ex.ToString)
            End Try
            If Not My.Application.SplashScreen Is Nothing Then
                ' The splash appears only with no arguments or with a recognised switch, so an
                ' unrecognised single argument suppresses it.
                If My.Application.CommandLineArgs.Count = 0 OrElse IsConfigOnly OrElse IsLightEnabled Then
                    My.Application.SplashScreen.Show()
                    My.Application.SplashScreen.Refresh()
                End If
            End If
            Try
                ' Swaps the main form during Startup, before the application shows it.
                If IsLightEnabled Then
                    My.Application.MainForm = My.Forms.FormMigrationLight
                End If
            Catch ex As Exception
                MsgBox(ex.ToString)
            End Try
            Try
                ExecutingUser = Environment.UserName
                ExecutingUserDomain = Environment.UserDomainName
                ' Seeds the status at startup because the change handler runs only when
                ' availability changes.
                _networkUP = System.Net.NetworkInformation.NetworkInterface.GetIsNetworkAvailable
                Dim _frm As UI.SplashScreen1 = Me.SplashScreen
            Catch ex As Exception
                MsgBox(ex.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' Acts on the UnhandledExceptionTracking setting: 0 ignores the exception, 1 shows it in a
        ''' message box, 2 appends it to UnhandledExceptions.txt in the application folder, and any
        ''' other value does nothing extra.
        ''' </summary>
        Private Sub MyApplication_UnhandledException(sender As Object, e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
            Try
                Select Case CType(migrationCommon.HelperClass.ObtainAppSetting("UnhandledExceptionTracking", migrationCommon.HelperClass.AppSettingType.Int32, "Control", False, ""), Int32)
                    Case 0
                        e.ExitApplication = False
                    Case 1
                        MsgBox(e.Exception.ToString)
                        e.ExitApplication = False
                    Case 2
                        Try
                            ' Each entry has a sortable timestamp, the process name, the message
                            ' and the stack trace. Replace swaps every occurrence of the namespace
                            ' prefix, ignoring case, for "Application".
                            IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - " & e.Exception.Message & ControlChars.NewLine & Replace(e.Exception.StackTrace, "Ellerix", "Application", 1, -1, CompareMethod.Text) & ControlChars.NewLine & ControlChars.NewLine)
                            ' Only one level of inner exception is logged.
                            If Not e.Exception.InnerException Is Nothing Then
                                IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - " & e.Exception.InnerException.Message & ControlChars.NewLine & Replace(e.Exception.InnerException.StackTrace, "Ellerix", "Application", 1, -1, CompareMethod.Text) & ControlChars.NewLine & ControlChars.NewLine)
                            End If
                        Catch
                        End Try
                        e.ExitApplication = False
                End Select
            Catch
            End Try
            ' Runs whatever the setting or any failure reading it, so the application keeps
            ' running after every unhandled exception.
            e.ExitApplication = False
        End Sub
    End Class


End Namespace
