' Registers a running migration batch so other processes can find it, and launches and tracks
' migration worker processes. The registry helpers write the batch settings under HKLM, add those
' keys to the remote-registry allowed paths and grant the current identity full control; the batch
' key must exist before its permissions are set. The AD helpers add, and later remove, this
' console's entry in an object's multi-valued url attribute, using _RegisterString as the match
' key. Worker progress is tracked by the extensions of package files in Workingpath, which the
' count functions and CleanActive read. KickOffProcess starts each worker after choosing an Office
' 365 endpoint and passing it on through inherited environment variables.
Imports System.Threading
Imports System.ServiceModel
Imports Ellerix.TORRADORCommon
Imports Ellerix.TimeZoneHelper
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports SolutionSettingsManager
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinToolbars
Imports System.Security.Cryptography
Imports Ellerix.CommonClasses
Imports Ellerix.TORRADORCommon.DomainObjects
Imports System.DirectoryServices
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.TaskbarClock
Imports Microsoft.Office.Interop
Imports Ellerix.CommonClasses.MailSlots
Imports Infragistics.Win.UltraWinDataSource
Imports Infragistics.Win.UltraWinGrid.ExcelExport
Imports Infragistics.Excel
Imports System.Web
Imports System.Security
Imports System.Security.Permissions
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Principal
Imports System.Security.AccessControl
Imports Microsoft.Win32

Partial Public Class FrmNewConsole
    Inherits Global.ComponentFactory.Krypton.Toolkit.KryptonForm

#Region "Code Migrated from Old Console"

#Region "Ftp"
#End Region

#Region "SharePoint"

#End Region

#Region "EFS"

#End Region


#End Region


    ''' <summary>
    ''' Writes the batch's settings as values of HKLM\ConsoleRegBatchPath\BatchName. CreateSubKey
    ''' opens the key if it already exists, so repeated calls overwrite values instead of failing.
    ''' Values passed without a kind get one inferred by SetValue from their .NET type. The start
    ''' time is stored as a QWORD from Date.ToBinary, which keeps the Kind, so readers must decode
    ''' it with Date.FromBinary.
    ''' </summary>
    Private Sub DoRemoteRegistryBatchSpecific(ByVal BatchName As String, starttime As Date)
        Try
            'create registry under hklm in Batch Path specfic to console run.....
            Registry.LocalMachine.CreateSubKey(ConsoleRegBatchPath & "\" & BatchName).SetValue("ActiveBatchStartTime", starttime.ToBinary(), RegistryValueKind.QWord)
            Registry.LocalMachine.CreateSubKey(ConsoleRegBatchPath & "\" & BatchName).SetValue("BatchPath", Workingpath, RegistryValueKind.String)
            Registry.LocalMachine.CreateSubKey(ConsoleRegBatchPath & "\" & BatchName).SetValue("LoginUser", My.User.Name, RegistryValueKind.String)
            Registry.LocalMachine.CreateSubKey(ConsoleRegBatchPath & "\" & BatchName).SetValue("IsBackGroundEnabled", _MigrationPackage.UseBackgroundMigrator)
            Registry.LocalMachine.CreateSubKey(ConsoleRegBatchPath & "\" & BatchName).SetValue("UseProfileManager", _MigrationPackage.UISettings.UIClientProfileProvision.UseEllerixProfileManager)
            Registry.LocalMachine.CreateSubKey(ConsoleRegBatchPath & "\" & BatchName).SetValue("ProfileManagerControlFile", _MigrationPackage.UISettings.UIClientProfileProvision.ProfileControlFileLocation)
            ' Points at Master.dat inside Workingpath. For example, D:\Batches\B1 gives
            ' D:\Batches\B1\Master.dat.
            Registry.LocalMachine.CreateSubKey(ConsoleRegBatchPath & "\" & BatchName).SetValue("MigrationPackage", Workingpath & "\Master.dat")
            Registry.LocalMachine.CreateSubKey(ConsoleRegBatchPath & "\" & BatchName).SetValue("SourceExchangeVersion", _MigrationPackage.MigrationType.SourceExchangeVersion)
            Registry.LocalMachine.CreateSubKey(ConsoleRegBatchPath & "\" & BatchName).SetValue("TargetExchangeVersion", _MigrationPackage.MigrationType.TargetExchangeVersion)
            Registry.LocalMachine.CreateSubKey(ConsoleRegBatchPath & "\" & BatchName).SetValue("IsIntraOrgMigration", _MigrationPackage.MigrationType.IntraOrgMigration)
            Registry.LocalMachine.CreateSubKey(ConsoleRegBatchPath & "\" & BatchName).SetValue("TargetExchangeOrg", HelperClass.Serialize(_MigrationPackage.TargetEnvironment.ExchangeOrgInfo))
            Registry.LocalMachine.CreateSubKey(ConsoleRegBatchPath & "\" & BatchName).SetValue("SourceExchangeOrg", HelperClass.Serialize(_MigrationPackage.SourceEnvironment.ExchangeOrgInfo))
            Registry.LocalMachine.CreateSubKey(ConsoleRegBatchPath & "\" & BatchName).SetValue("TargetAD", HelperClass.Serialize(_MigrationPackage.TargetEnvironment.DomainController))
            Registry.LocalMachine.CreateSubKey(ConsoleRegBatchPath & "\" & BatchName).SetValue("SourceAD", HelperClass.Serialize(_MigrationPackage.SourceEnvironment.DomainController))
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Adds the console root, the batch root and this batch's key to the Machine value under
    ''' Winreg\AllowedPaths. That REG_MULTI_SZ value lists the HKLM paths that remote registry
    ''' clients may read without access to the Winreg key itself.
    ''' </summary>
    Private Sub DoRemoteRegistryExcludePaths(ByVal BatchName As String)
        Try
            Dim allowedPaths As New List(Of String)
            Dim pathvalue As Object = Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\Control\SecurePipeServers\Winreg\AllowedPaths", False).GetValue("Machine", String.Empty)
            allowedPaths.AddRange(pathvalue)
            ' Contains is an exact, case-sensitive match, so each path is appended only when that
            ' string is absent, and existing entries keep their order.
            If Not allowedPaths.Contains(ConsoleRegPath) Then allowedPaths.Add(ConsoleRegPath)
            If Not allowedPaths.Contains(ConsoleRegBatchPath) Then allowedPaths.Add(ConsoleRegBatchPath)
            If Not allowedPaths.Contains(ConsoleRegBatchPath & "\" & BatchName) Then allowedPaths.Add(ConsoleRegBatchPath & "\" & BatchName)
            ' The key is reopened writable and the whole list is written back; a String array is
            ' stored as REG_MULTI_SZ.
            Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\Control\SecurePipeServers\Winreg\AllowedPaths", True).SetValue("Machine", allowedPaths.ToArray)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Grants FullControl to the current Windows identity on each key from the root down to the
    ''' batch key. The batch key must already exist (DoRemoteRegistryBatchSpecific creates it),
    ''' because OpenSubKey returns Nothing for a missing key.
    ''' </summary>
    Private Sub SetRegKeyPermissionsForCurrentLoginUser(ByVal BatchName As String)
        Dim KeyAcl As RegistryAccessRule
        'We need this rule to ensure the current user has all rights indirect.
        KeyAcl = Nothing
        Try
            ' The rule names the Windows identity running this process and is applied to each
            ' level from ConsoleRegPathRoot down to the batch key.
            KeyAcl = New RegistryAccessRule(WindowsIdentity.GetCurrent.Name, RegistryRights.FullControl, AccessControlType.Allow)
        Catch ex As Exception
            Throw ex
        End Try
        If KeyAcl IsNot Nothing Then
            Try
                Dim rs As RegistrySecurity
                ' Each level is read and then written back through a separately opened writable
                ' handle.
                rs = Registry.LocalMachine.OpenSubKey(ConsoleRegPathRoot, True).GetAccessControl()
                ' SetAccessRule replaces any existing rules for this identity on the key with this
                ' single Allow FullControl rule.
                rs.SetAccessRule(KeyAcl)
                Registry.LocalMachine.OpenSubKey(ConsoleRegPathRoot, True).SetAccessControl(rs)
                rs = Nothing
            Catch ex As Exception
                Throw ex
            End Try
            Try
                Dim rs As RegistrySecurity
                rs = Registry.LocalMachine.OpenSubKey(ConsoleRegPath, True).GetAccessControl()
                rs.SetAccessRule(KeyAcl)
                Registry.LocalMachine.OpenSubKey(ConsoleRegPath, True).SetAccessControl(rs)
                rs = Nothing
            Catch ex As Exception
                Throw ex
            End Try
            Try
                Dim rs As RegistrySecurity
                rs = Registry.LocalMachine.OpenSubKey(ConsoleRegBatchPath, True).GetAccessControl()
                rs.SetAccessRule(KeyAcl)
                Registry.LocalMachine.OpenSubKey(ConsoleRegBatchPath, True).SetAccessControl(rs)
                rs = Nothing
            Catch ex As Exception
                Throw ex
            End Try
            Try
                Dim rs As RegistrySecurity
                rs = Registry.LocalMachine.OpenSubKey(ConsoleRegBatchPath & "\" & BatchName, True).GetAccessControl()
                rs.SetAccessRule(KeyAcl)
                Registry.LocalMachine.OpenSubKey(ConsoleRegBatchPath & "\" & BatchName, True).SetAccessControl(rs)
                rs = Nothing
            Catch ex As Exception
                Throw ex
            End Try
        End If
    End Sub
    ''' <summary>
    ''' The loop runs from 0 to 100 inclusive, so the messages-per-second counter is incremented 101
    ''' times. Only the messages key is checked, so if the Mbits key is missing the lookup throws,
    ''' and the empty Catch ends the loop silently.
    ''' </summary>
    Private Sub BumpMessagePerSecCounter()
        Try
            For i As Integer = 0 To 100
                If PerfCounters.ContainsKey(EnumAndConstant.PerfCounterMessagesPerSec) Then
                    PerfCounters(EnumAndConstant.PerfCounterMessagesPerSec).Increment()
                    PerfCounters(EnumAndConstant.PerfCounterMbitsrSec).rawvalue = 1.3
                End If
            Next
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Appends this console's identity to the url attribute of the AD object at path, binding with
    ''' the target domain controller's credentials. If GetAdObject returns Nothing, nothing is
    ''' written and _RegisterString keeps its previous value.
    ''' </summary>
    Private Sub DoRegisterBatchInAD(ByVal path As String, ByVal TDC As EllerixDomainController)
        Dim hostEntry As DirectoryServices.DirectoryEntry = EllerixADHelperClass.EllerixADHelper.GetAdObject(path, TDC.Domain, TDC.UserName, TDC.Password, False, True, Nothing)
        If Not hostEntry Is Nothing Then
            Try
                'Write url in console regkey to ad object, so that external scripts can query ad reg and get the url for active console
                _RegisterString = Process.GetCurrentProcess.Id & "|" & Process.GetCurrentProcess.ProcessName & "|" & Workingpath
                Dim coll As Array = EllerixADHelperClass.GetProp(hostEntry, "url", True)
                ' A missing or empty attribute makes IsArrayValid return False, so the single
                ' value is written directly.
                If Not IsArrayValid(coll) Then
                    EllerixADHelperClass.SetProp(hostEntry, "url", _RegisterString, True)
                Else
                    Dim UrlList = New List(Of String)
                    For Each cc In coll
                        UrlList.Add(cc.ToString)
                    Next
                    UrlList.Add(_RegisterString)
                    ' Existing values are copied and the attribute is cleared and committed. The
                    ' old values plus the new one are then written back as one list. Duplicates
                    ' are not filtered, so registering twice in the same process leaves two equal
                    ' entries.
                    hostEntry.Properties("url").Clear()
                    hostEntry.CommitChanges()
                    EllerixADHelperClass.SetProp(hostEntry, "url", UrlList.ToArray, True)
                End If
            Catch
                ' On any failure the key string is cleared, so a later unregister in this process
                ' matches no registered value.
                _RegisterString = String.Empty
            Finally
                Try
                    ' Close and Dispose run whether or not the update succeeded, and any error
                    ' they raise is ignored.
                    hostEntry.Close()
                    hostEntry.Dispose()
                Catch
                End Try
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the url attribute without any value equal to _RegisterString, so it depends on
    ''' DoRegisterBatchInAD having set that field in the same process. Every equal copy is removed,
    ''' and entries from other consoles stay in their original order.
    ''' </summary>
    Private Sub DoUnRegisterBatchInAD(ByVal path As String, ByVal TDC As EllerixDomainController)
        Dim hostEntry As DirectoryServices.DirectoryEntry = EllerixADHelperClass.EllerixADHelper.GetAdObject(path, TDC.Domain, TDC.UserName, TDC.Password, False, True, Nothing)
        If Not hostEntry Is Nothing Then
            Try
                Dim coll As Array = EllerixADHelperClass.GetProp(hostEntry, "url", True)
                If IsArrayValid(coll) Then
                    Dim UrlList = New List(Of String)
                    For Each cc In coll
                        If Not cc.ToString.Equals(_RegisterString) Then
                            UrlList.Add(cc.ToString)
                        End If
                    Next
                    ' If nothing matched, the attribute is still cleared and rewritten with the
                    ' same values.
                    hostEntry.Properties("url").Clear()
                    hostEntry.CommitChanges()
                    EllerixADHelperClass.SetProp(hostEntry, "url", UrlList.ToArray, True)
                End If
            Catch
            Finally
                Try
                    hostEntry.Close()
                    hostEntry.Dispose()
                Catch
                End Try
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Returns True when element 0 can be read. A Nothing or zero-length array throws on the read
    ''' and yields False, which the AD helpers treat as an attribute with no values.
    ''' </summary>
    Private Function IsArrayValid(ByVal arr As Array) As Boolean
        Try
            Dim dummy = arr(0)
            Return True
        Catch
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Thread exception handler. It appends a timestamped message and stack trace to
    ''' MigConsoleExceptions.txt in the application folder. The "s" format gives a sortable stamp,
    ''' and a failed write is swallowed so the handler itself does not throw.
    ''' </summary>
    Private Sub THEX(ByVal sender As Object, ByVal e As System.Threading.ThreadExceptionEventArgs)
        Try
            FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\MigConsoleExceptions.txt", Now.ToString("s") & " - " & e.Exception.Message & vbCrLf & e.Exception.StackTrace & vbCrLf & vbCrLf, True)
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Uses the same log format for exceptions that reach the AppDomain handler. ExceptionObject is
    ''' typed Object, so Message and StackTrace are resolved late-bound at run time.
    ''' </summary>
    Private Sub UHEX(ByVal sender As Object, ByVal e As UnhandledExceptionEventArgs)
        Try
            FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\MigConsoleExceptions.txt", Now.ToString("s") & " - " & e.ExceptionObject.Message & vbCrLf & e.ExceptionObject.StackTrace & vbCrLf & vbCrLf, True)
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Sweeps packages left in the .Processing state. Each file name without its extension names a
    ''' mail slot. When SlotExists reports no slot under that name, the grid row with the same key
    ''' is marked Failed and the file is renamed, so GetFailedCount counts it and GetActiveCount no
    ''' longer does.
    ''' </summary>
    Private Sub CleanActive()
        Dim files() As String = System.IO.Directory.GetFiles(Workingpath, "*.Processing")
        For Each afile In files
            Try
                Dim repName = Path.GetFileNameWithoutExtension(afile)
                Dim MSW As New MailSlotWriter(New SlotName(repName), 0)
                If Not MSW.SlotExists Then
                    DataRows.Item(Path.GetFileNameWithoutExtension(afile)).Item("gridstate") = GridState.Failed
                    Try
                        File.Move(afile, Path.ChangeExtension(afile, "MigrationFailed"))
                    Catch ex As Exception
                        Try
                            File.Move(afile, Path.ChangeExtension(afile, "MigrationFailed." & DateTime.Now.Ticks.ToString))
                        Catch

                        End Try
                    End Try
                End If
            Catch ex As Exception
                ' Any other error for this file, such as no grid row keyed by its name, also moves
                ' the file to the failed state with the same two-step rename.
                Try
                    File.Move(afile, Path.ChangeExtension(afile, "MigrationFailed"))
                Catch ex2 As Exception
                    Try
                        File.Move(afile, Path.ChangeExtension(afile, "MigrationFailed." & DateTime.Now.Ticks.ToString))
                    Catch

                    End Try
                End Try
            End Try
        Next
    End Sub
    ''' <summary>
    ''' Each count lists the directory again on every call, so each result is a snapshot. A file
    ''' renamed between two calls can appear in neither count or in both.
    ''' </summary>
    Private Function GetPendingOnlyCount() As Integer
        Return System.IO.Directory.GetFiles(Workingpath, "*.mp").Length
    End Function
    Private Function GetRemovedCount() As Integer
        Return System.IO.Directory.GetFiles(Workingpath, "*.RemovedFromMigration").Length
    End Function
    Private Function GetProvisionedCount() As Integer
        Return System.IO.Directory.GetFiles(Workingpath, "*.ProvisioningCompleted").Length
    End Function
    Private Function GetPendingCount() As Integer
        ' Pending is the sum of Provisioned, .mp, claimed (.NextItem) and .processing files, so it
        ' overlaps GetPendingOnlyCount and GetActiveCount. A package claimed by a worker that has not
        ' started yet is still pending: the dispatcher must not stop on it.
        Return System.IO.Directory.GetFiles(Workingpath, "*.Provisioned").Length + System.IO.Directory.GetFiles(Workingpath, "*.mp").Length + System.IO.Directory.GetFiles(Workingpath, "*.NextItem").Length + System.IO.Directory.GetFiles(Workingpath, "*.Processing").Length
    End Function
    Private Function GetBackfillReadyCount() As Integer
        Return System.IO.Directory.GetFiles(Workingpath, "*.StageOneCompleted").Length
    End Function
    Private Function GetCompletedCount() As Integer
        Return System.IO.Directory.GetFiles(Workingpath, "*.MigrationCompleted").Length
    End Function
    Private Function GetFailedCount() As Integer
        ' The wildcard matches any extension that contains Failed, including the tick-suffixed
        ' names written by CleanActive.
        Return System.IO.Directory.GetFiles(Workingpath, "*.*Failed*").Length
    End Function
    Private Function GetActiveCount() As Integer
        ' Matches any extension that contains Processing, so this count overlaps the .Processing
        ' part of GetPendingCount.
        Return System.IO.Directory.GetFiles(Workingpath, "*.*Processing*").Length
    End Function
    ''' <summary>
    ''' Starts MigrationManagerProcess.exe from the application folder with the given command line
    ''' and returns its Process.
    ''' </summary>
    Private Function SetupWorker(Optional ByVal CommandLine As String = "") As Process
        ' Path.Combine: Mono takes the exe's folder from the last "/", so a "\" path would start the worker outside bin.
        Dim p As Process = KickOffProcess(IO.Path.Combine(My.Application.Info.DirectoryPath, "MigrationManagerProcess.exe"), AppWinStyle.NormalNoFocus, CommandLine)
        ' GetProcessById does not fill StartInfo, so the arguments are stored on the returned
        ' object here.
        p.StartInfo.Arguments = CommandLine
        Return p
    End Function
    'used to identify next Office365 host endpoint to connect to based on RoundRobin and its validity
    Private Function GetNextO365Host() As O365EndPoint
        ' Walks Office365EndPoints round-robin from NextHostIndex. A valid endpoint is returned
        ' and the index advances. An invalid one is returned only once its
        ' DateTimeNextCheckIfInvalid has passed; its recheck time is cleared and the index does
        ' not move. Any other invalid endpoint is skipped.
        Dim endPoint As O365EndPoint = Nothing
        Dim attempts As Integer = 0
        While True
            attempts += 1
            ' Bounds the search. With 3 endpoints that are all invalid and not yet due, starting
            ' at 0, attempts 1 to 3 step the index to 3, and attempt 4 exceeds the count and
            ' returns Nothing. An empty list returns Nothing on the first pass.
            If attempts > Office365EndPoints.Count Then Return Nothing
            Try
                endPoint = Office365EndPoints(NextHostIndex)
                If Not endPoint.IsValid Then
                    If endPoint.DateTimeNextCheckIfInvalid <= Date.Now Then
                        endPoint.DateTimeNextCheckIfInvalid = Nothing
                        Return endPoint
                    Else
                        NextHostIndex += 1
                        Continue While
                    End If
                Else
                    ' Example with 3 endpoints: if index 2 is valid, that endpoint is returned and
                    ' the index wraps to 0.
                    If NextHostIndex + 1 >= Office365EndPoints.Count Then
                        NextHostIndex = 0
                    Else
                        NextHostIndex += 1
                    End If
                End If
            Catch ex As Exception
                ' An index past the end throws on the lookup, and resetting to 0 wraps the walk at
                ' the cost of one attempt.
                NextHostIndex = 0
                Continue While
            End Try
            '*************Be sure to breakout after initial run of while loop set for initial if condition
            Exit While
        End While
        Return endPoint
    End Function
    ''' <summary>
    ''' Starts FileName through Shell and returns its Process. It returns Nothing when Shell returns
    ''' 0 or when no process can be found by the returned id, for example because it has already
    ''' exited.
    ''' </summary>
    Private Function KickOffProcess(ByVal FileName As String, ByVal WinStyle As AppWinStyle, Optional ByVal CommandLine As String = "") As Process
        Dim myP As Process
        Dim shellCommand As String = String.Empty
        If Not String.IsNullOrEmpty(CommandLine) Then
            ' Both parts are quoted so paths with spaces survive. FileName C:\Mig\W.exe with
            ' CommandLine abc gives "C:\Mig\W.exe" "abc", passing the whole command line as one
            ' argument.
            shellCommand = """" & FileName & """ """ & CommandLine & """"
        Else
            shellCommand = FileName
        End If
        'here we select office365 endpoint either in round robin or latency based
        If MigPackage.IsOffice365BasedTarget OrElse MigPackage.IsOffice365BasedSource Then
            ' Process-scope variables are inherited by the child started by Shell below, so they
            ' must be set before that call. Each worker therefore sees the endpoint chosen at its
            ' launch.
            If Me.UseOffice365FastestEndPoints Then
                Dim EndPoint As O365EndPoint = GetNextO365Host()
                If EndPoint IsNot Nothing Then
                    'set two environment variables.. host dns name and ip address of the endpoint
                    System.Environment.SetEnvironmentVariable("Office365HostIP", EndPoint.IpAddress, EnvironmentVariableTarget.Process)
                    System.Environment.SetEnvironmentVariable("Office365HostDNSName", EndPoint.Cname, EnvironmentVariableTarget.Process)
                    System.Environment.SetEnvironmentVariable("UseOffice365HostIP", "TRUE", EnvironmentVariableTarget.Process)
                Else
                    ' Only the flag is reset on this path; Office365HostIP and
                    ' Office365HostDNSName keep any values set by an earlier launch.
                    System.Environment.SetEnvironmentVariable("UseOffice365HostIP", "FALSE", EnvironmentVariableTarget.Process)
                End If
            Else
                System.Environment.SetEnvironmentVariable("UseOffice365HostIP", "FALSE", EnvironmentVariableTarget.Process)
            End If
        End If
        ' Shell returns the new process id, or 0 if nothing was started.
        Dim workerPid As Integer = Shell(shellCommand, WinStyle)
        If workerPid <> 0 Then
            Try
                myP = Process.GetProcessById(workerPid)
            Catch ex As Exception

            End Try
        Else
            myP = Nothing
        End If
        Return myP
    End Function
End Class
