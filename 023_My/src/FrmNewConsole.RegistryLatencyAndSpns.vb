Option Explicit On
Option Infer Off

Imports Infragistics.Win
Imports Infragistics.Win.UltraWinToolbars
Imports System.Threading
Imports System.Text.RegularExpressions
Imports PowershellScriptingConfigurator
Imports PSProxyClient
Imports Migration.Common
Imports Mapi.NET
Imports System.DirectoryServices
Imports System.Security.Principal
Imports Ellerix.UI.Controls
Imports Ellerix.UI.Controls.CtlNetLatency
Imports ElleRix.Logging
Imports System.IO
Imports Microsoft.Win32
Imports Ellerix.TORRADORCommon
Imports Ellerix.CommonClasses.LDAP
Imports Ellerix.TORRADORCommon.DomainObjects
Imports ellerix.mailkeystats
Imports Ellerix.TORRADORCommon.Enumerations
Imports Migration.JSO
Imports Migration.JSO.DomainObjects
Imports ellerix.office365
Imports System.ServiceModel
Imports o365enpointtesting

Partial Public Class FrmNewConsole
    Inherits ComponentFactory.Krypton.Toolkit.KryptonForm

#Region "Support Routines for splash form"

    Private Sub _O365Tests_ProcessCompleted() Handles _O365Tests.ProcessCompleted
        ' Readers poll this flag; the event carries no data.
        _O365TestsCompleted = True
    End Sub

    Private Sub _O365Tests_StatusChanged(Status As String) Handles _O365Tests.StatusChanged
        ' Requires the splash screen to be a frmSplash that is still present. Refresh repaints the
        ' label at once instead of waiting for the next paint.
        With CType(My.Application.SplashScreen, frmSplash)
            .lblStatus.Text = Status
            .lblStatus.Refresh()
        End With
    End Sub
#End Region

#Region "Working Variables & Common Properties"

#Region "Network Control Room"

    'after testing the limits of using a window for each endpoint/host test, this method and associate classes 
    'have been replaced with by a control room display.  This speeds up processing allowing the testing of 
    'external and globally hosted systems in realtime while the migration runs.  As control room avoids certain
    'windows about they became a bottle neck.
#End Region


#End Region

#Region "Support Routines"

    ''' <summary>
    ''' The backfill-only menu items and the ViewStageOne tool are shown only when _IsBackGround is
    ''' set, and that tool key must exist in the toolbar manager.
    ''' </summary>
    Private Sub ShowHideBackfill()

        'toggles the visibility of the backfill specific tools
        If _IsBackGround Then
            ToolStripMenuItemBeginsecondstagepass.Visible = True
            UltraToolbarsManager1.Tools("ViewStageOne").SharedProps.Visible = True
            BeginsecondStagePassToolStripMenuItem.Visible = True
        Else
            ToolStripMenuItemBeginsecondstagepass.Visible = False
            UltraToolbarsManager1.Tools("ViewStageOne").SharedProps.Visible = False
            BeginsecondStagePassToolStripMenuItem.Visible = False
        End If

    End Sub

    Private Sub DoRegistryPopulation(StartTime As DateTime)
        'ghost record values to the local machine's Registry for local and WMI based monitoring solutions
        'this data is volitile and is removed on tear down of migration
        Dim btchName As String
        ' The batch name is the last path segment, e.g. "C:\Batches\Batch01" gives "Batch01". A
        ' path ending in a backslash gives an empty name.
        btchName = System.IO.Path.GetFileName(Workingpath)
        ' Each step rethrows, so a failure stops the later steps and the key permissions are set
        ' only after every value is written.
        Try
            'Marshal batch specific registry volitile entries
            DoRemoteRegistry(btchName, StartTime)
        Catch ex As Exception
            Throw ex
        End Try
        Try
            'push batch specific global entries if any are found
            DoRemoteRegistryBatchSpecific(btchName, StartTime)
        Catch ex As Exception
            Throw ex
        End Try
        Try
            'push batch specific exclude paths if any are found
            DoRemoteRegistryExcludePaths(btchName)
        Catch ex As Exception
            Throw ex
        End Try
        Try
            'Set the perminssions on the current registry key
            SetRegKeyPermissionsForCurrentLoginUser(btchName)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    'Pushes batch based entries for external utilities and remote monitoring
    Private Sub DoRemoteRegistry(ByVal BatchName As String, ByVal starttime As DateTime)
        'see: http://msdn.microsoft.com/en-us/library/aa908531(v=VS.71).aspx

        'this routine prevents the need in remote tools for additional registry path info
        'instead of coping the value of path into a registry key - as path is not always deterministic, this can cause problems.
        'So instead - migration console will ghost this information for use by remote tools
        'This data is used by remote migration monitoring tools to locate log files of interest.
        'The Ellerix Migration Package Shell Extension module uses this information determine current working directory
        ' Bypass PerUserRoamingAndLocal...  stay in HKEY_LOCAL_Machine

        Try
            ' Every value goes under HKEY_LOCAL_MACHINE, which normally needs administrator
            ' rights. A refused write throws and is rethrown, so the remaining values are not
            ' written.
            Registry.LocalMachine.CreateSubKey(EnumAndConstant.ConsoleRegPath).SetValue("ActiveBatch", BatchName, RegistryValueKind.String)
            Registry.LocalMachine.CreateSubKey(EnumAndConstant.ConsoleRegPath).SetValue("ActiveBatchPID", Process.GetCurrentProcess().Id.ToString, RegistryValueKind.String)
            Registry.LocalMachine.CreateSubKey(EnumAndConstant.ConsoleRegPath).SetValue("HostName", My.Computer.Name, RegistryValueKind.String)
            Registry.LocalMachine.CreateSubKey(EnumAndConstant.ConsoleRegPath).SetValue("InstallPath", My.Application.Info.DirectoryPath, RegistryValueKind.String)
            Registry.LocalMachine.CreateSubKey(EnumAndConstant.ConsoleRegPath).SetValue("LogsPath", My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Migration Logs", RegistryValueKind.String)
            ' Reads _MigrationPackage, which must be set before this runs. In dry run this gives
            ' "...\Migration Logs\DryRun\Data Detail Logs".
            Registry.LocalMachine.CreateSubKey(EnumAndConstant.ConsoleRegPath).SetValue("DetailsLogsPath", My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Migration Logs\" & IIf(_MigrationPackage.IsDryRunMode, "DryRun\", "Production\") & "Data Detail Logs", RegistryValueKind.String)
            Registry.LocalMachine.CreateSubKey(EnumAndConstant.ConsoleRegPath).SetValue("Summariespath", My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Migration Summaries", RegistryValueKind.String)
            ' ToBinary gives a Long, and SetValue without a kind stores any number other than
            ' Int32 as REG_SZ. Readers get the number as text and must parse it before passing it
            ' to DateTime.FromBinary.
            Registry.LocalMachine.CreateSubKey(EnumAndConstant.ConsoleRegPath).SetValue("ActiveBatchStartTime", starttime.ToBinary())
            Registry.LocalMachine.CreateSubKey(EnumAndConstant.ConsoleRegPath).SetValue("HostOSVersion", My.Computer.Info.OSVersion, RegistryValueKind.String)
            Registry.LocalMachine.CreateSubKey(EnumAndConstant.ConsoleRegPath).SetValue("HostOSName", My.Computer.Info.OSFullName, RegistryValueKind.String)
            ' TotalPhysicalMemory is a ULong, so it is also written as text.
            Registry.LocalMachine.CreateSubKey(EnumAndConstant.ConsoleRegPath).SetValue("HostPhyMem", My.Computer.Info.TotalPhysicalMemory)
            ' LCID is an Integer, so it is written as REG_DWORD.
            Registry.LocalMachine.CreateSubKey(EnumAndConstant.ConsoleRegPath).SetValue("LCID", My.Application.Culture.LCID)
            Registry.LocalMachine.CreateSubKey(EnumAndConstant.ConsoleRegPath).SetValue("LCIDDisplayName", My.Application.Culture.DisplayName)
            Registry.LocalMachine.CreateSubKey(EnumAndConstant.ConsoleRegPath).SetValue("LCIDDisplayName", My.Application.Culture.DisplayName)
        Catch ex As Exception
            Throw ex
        End Try

    End Sub

#End Region

#Region "Office 365 Testing with a happy server"


    ''' <summary>
    ''' process the gathered office 365 endpoint tests collected by _O365Tests and select the top X quickest and public facing endpoints
    ''' </summary>
    ''' <remarks>this is agressive, but we don't want to acumulate a bunch of endpoints and they might be faults
    ''' x is defined as a setting Office365FastHostsToUse in the configuration file</remarks>
    Private Sub DoProcessOffice365EndPoints()
        Dim hostsPerDataCenter As ClsOffice365DataCenters = _O365Tests.GetOffice365DataCenters
        Dim outputHosts As New SortedList(Of Double, Office365HostInfo)
        Dim localLatencys As New List(Of Double)()

        'first get the fastest host from each data center
        For Each keyvaluepair As KeyValuePair(Of String, List(Of Office365HostInfo)) In hostsPerDataCenter
            For Each host As Office365HostInfo In keyvaluepair.Value
                If host.HostReachable = True Then
                    localLatencys.Clear()
                    For Each time As Double In host.HostTCPPingResponceTimes
                        localLatencys.Add(time)
                    Next
                    'is this host's latency higher then the current fastest host for this location?
                    If localLatencys.DefaultIfEmpty().Average > 0 Then
                        Try
                            ' The list is keyed by average latency, so hosts with an equal average
                            ' collide. The second one gets the average plus 0.000003, e.g. 24.5
                            ' and 24.500003. A third host with the same average collides again,
                            ' throws, and is dropped by the empty Catch.
                            If outputHosts.ContainsKey(localLatencys.DefaultIfEmpty().Average) Then
                                'latency is average! add an arbitrary increment to force in a unique entry in to the list without over-riding the existing host
                                outputHosts.Add(localLatencys.DefaultIfEmpty().Average + 0.000003, host)
                            Else
                                outputHosts.Add(localLatencys.DefaultIfEmpty().Average, host)
                            End If
                        Catch
                            'cudnt add a duplicate entry - this code will handle the exception of same timing measured for the endpoint.
                        End Try

                    End If
                End If
            Next
        Next
        'now select so many of the hosts
        Dim CulledHosts As Double = outputHosts.Keys.FirstOrDefault * HelperClass.ObtainAppSetting("Office365FastHostsNotExceed", HelperClass.AppSettingType.Control, "Control", False, "") + outputHosts.Keys.FirstOrDefault
        ' SortedList enumerates keys in ascending order, so Take returns the lowest-latency hosts
        ' first. The count comes from the Office365FastHostsToUse setting, and CInt throws if that
        ' setting is not numeric.
        For Each quicksrv As Object In outputHosts.Take(CInt(HelperClass.ObtainAppSetting("Office365FastHostsToUse", HelperClass.AppSettingType.Control, "Control", False, "")))
            Try
                Dim host As Office365HostInfo = quicksrv.value
                ' The stored latency is the list key, which may include the 0.000003 offset.
                ' Office365EndPoints must already exist, and a failure for one host is swallowed
                ' so that host is left out.
                Office365EndPoints.Add(New O365EndPoint(host.HostName, quicksrv.key, host.HostAName, True))
                host = Nothing
            Catch
            End Try
        Next
        ' Set even when no endpoint was added.
        UseOffice365FastestEndPoints = True
        outputHosts.Clear()
        hostsPerDataCenter.Clear()
        localLatencys.Clear()

    End Sub


#End Region

#Region "Endpoint Testing & Control Room Adders / Removers"

    Private Sub AddLatencyHost(ByVal Hostname As String, Optional ByVal OverrideIPAddress As Boolean = False, Optional IPAddress As System.Net.IPAddress = Nothing)
        'control room implimentation 
        Dim keyname As String
        If _UsingHostPannel = True Then
            'This global will only be falsed when the GUI is disposing.
            'When the control room window is disposed - it will atempt to shutdown the pings but this routine will atempt to repopulate it and the system will error as it cleans up.
            'hence the command to to make sure that the control room still exists befor trying to add latency monitoring pannels.
            If _HostPannel Is Nothing Then
                _HostPannel = New NetControlHost
                keystatsPanel.Controls.Add(_HostPannel)
                _HostPannel.Height = 100
                _HostPannel.Dock = DockStyle.Bottom
                _HostPannel.SendToBack()
            End If
        End If

        If OverrideIPAddress = False Then
            keyname = Hostname
        Else
            keyname = Hostname & " {" & IPAddress.ToString & "}"
        End If
        If OverrideIPAddress = False AndAlso Hostname.Contains(".") Then
            keyname = Split(Hostname, ".")(0)
            If keyname.ToLower = "www" Then
                keyname = Split(Hostname, ".")(1)
            End If
        End If
        'add to hosts
        If _hosts.ContainsKey(keyname.ToLower) = False Then
            If _UsingHostPannel = True Then
                If OverrideIPAddress = False Then
                    _hosts.Add(keyname.ToLower, _HostPannel.AddHost(Hostname, False, Nothing))
                Else
                    ' In override mode the panel receives the composite key as the display name,
                    ' not the bare host name.
                    _hosts.Add(keyname.ToLower, _HostPannel.AddHost(keyname, True, IPAddress))
                End If
            Else
                Dim addr As New NetControl
                addr.Hostname = Hostname
                addr.Dock = DockStyle.Bottom
                If OverrideIPAddress = True Then
                    addr.UseThisIP = IPAddress
                End If
                addr.SendToBack()
                ' Outside the panel, each monitor starts pinging as soon as it is created.
                addr.startICMP()
                keystatsPanel.Controls.Add(addr)
                _hosts.Add(keyname.ToLower, addr)
            End If
        End If
    End Sub

    Private Sub RemoveLatencyHost(ByVal Hostname As String)
        'handle the .nl but not the nl
        Dim keyname As String = Hostname
        If Hostname.Contains(".") Then
            ' Only the first-label form of the key is derived here, e.g. "outlook.office365.com"
            ' gives "outlook".
            keyname = Split(Hostname, ".")(0)
        End If
        If _hosts.ContainsKey(keyname.ToLower) Then
            ' Pinging stops before the control is detached and forgotten.
            _hosts(keyname.ToLower).stopICMP()
            If _UsingHostPannel = True Then
                _HostPannel.Controls.Remove(_hosts(keyname.ToLower))
            Else
                keystatsPanel.Controls.Remove(_hosts(keyname.ToLower))
            End If
            _hosts.Remove(keyname.ToLower)
        End If
    End Sub

#End Region

    Public Sub checkforDupeSPN(ByVal Spn As String, ByVal DirEntry As DirectoryEntry)
        Dim searcher As DirectorySearcher
        Dim SearchResults As SearchResultCollection
        Dim useGC As Boolean = False
        Dim DomainController As String = _MigrationPackage.TargetEnvironment.DomainController.DomainControllerName
        Dim Credentials As System.Net.NetworkCredential = _MigrationPackage.TargetEnvironment.DomainController.Credentials
        Dim useSSL As Boolean = True
        Dim Port As Integer = CInt(_MigrationPackage.TargetEnvironment.DomainController.LdapPort)
        Dim authtype As Integer = AuthenticationTypes.ServerBind Or AuthenticationTypes.Secure
        Dim errmsg As String = Nothing
        ' The filter wraps Spn in wildcards, so it also matches objects whose SPN merely contains
        ' the value. RemoveSPNFromUser removes exact matches only, so those objects stay
        ' unchanged.
        searcher = Common.CreateDirectorySearcher(useGC,
                                     Ellerix.CommonClasses.LDAP.ActiveDirectory.GetFirstGCInDomain(DomainController, Credentials, useSSL, Port, authtype, errmsg),
                                     SearchScope.Subtree,
                                     "(&(objectClass=*)(servicePrincipalName=*" & Spn & "*))",
                                     {"cn", "distinguishedName", "dNSHostName"})
        If searcher IsNot Nothing Then
            SearchResults = searcher.FindAll()
        Else
            ' Without a searcher no check is made, and the caller goes on silently.
            Exit Sub
        End If
        If SearchResults Is Nothing Then
            Exit Sub
        End If
        ' A count of 0 falls through to the loop, which then does nothing.
        If SearchResults.Count = 1 Then
            ' Distinguished names are compared as case-sensitive strings, and only objects other
            ' than DirEntry lose the SPN.
            If EllerixADHelperClass.GetSRStringProp(SearchResults(0), "distinguishedName", vbCr) <> EllerixADHelperClass.GetStringProp(DirEntry, "distinguishedName", vbCr) Then
                Using ldapUser As DirectoryEntry = SearchResults(0).GetDirectoryEntry
                    RemoveSPNFromUser(ldapUser, Spn)
                End Using
            End If
        Else
            For Each result As SearchResult In SearchResults
                If EllerixADHelperClass.GetSRStringProp(result, "distinguishedName", vbCr) <> EllerixADHelperClass.GetStringProp(DirEntry, "distinguishedName", vbCr) Then
                    Using ldapUser As DirectoryEntry = result.GetDirectoryEntry
                        RemoveSPNFromUser(ldapUser, Spn)
                    End Using
                End If
            Next
        End If
    End Sub

    Private Sub RemoveSPNFromUser(ByVal user As DirectoryEntry, ByVal SPN As String)
        Dim currentSpns As String = EllerixADHelperClass.GetStringProp(user, "servicePrincipalName", "|")
        Dim Spns As New List(Of String)
        If currentSpns = String.Empty Then
            'nothing to do here
        Else
            If currentSpns.Contains("|") Then
                Spns.AddRange(currentSpns.Split("|"c))
            Else
                Spns.Add(currentSpns)
            End If
        End If
        ' Contains and Remove are exact and case-sensitive, and Remove drops only the first
        ' occurrence. If this was the only SPN, an empty array is written.
        If Spns.Contains(SPN) Then
            Spns.Remove(SPN)
            EllerixADHelperClass.SetProp(user, "servicePrincipalName", Spns.ToArray, True)
        End If

    End Sub

    Private Sub AddSpnToCurrentUser(ByVal SPN As String)
        ' SPNs are managed only for targets other than Office 365, and only for an authenticated
        ' principal with a non-empty SPN.
        If MigPackage.IsOffice365BasedTarget = False Then
            If Thread.CurrentPrincipal.Identity.IsAuthenticated AndAlso SPN <> String.Empty Then
                Dim wi As WindowsIdentity = WindowsIdentity.GetCurrent()
                ' Binds to the current Windows account by its SID, so no distinguished name lookup
                ' is needed.
                Dim user As New DirectoryEntry("LDAP://<SID=" & wi.User.Value & ">")
                ' Runs before the add, so any other object holding the same SPN loses it first.
                Call checkforDupeSPN(SPN, user)
                Dim spns As String = EllerixADHelperClass.GetStringProp(user, "servicePrincipalName", "|")
                Dim SpnsList As New List(Of String)
                If spns = String.Empty Then
                    'skipit we already have a built list
                Else
                    If spns.Contains("|") Then
                        SpnsList.AddRange(spns.Split("|"c))
                    Else
                        SpnsList.Add(spns)
                    End If
                End If
                If SpnsList.Contains(SPN) Then
                    'skipit
                Else
                    SpnsList.Add(SPN)
                    Try

                        EllerixADHelperClass.SetProp(user, "servicePrincipalName", SpnsList.ToArray, True)
                    Catch ex As Exception When Not ex.Message.IndexOf("Access is denied", StringComparison.OrdinalIgnoreCase) < 0


                        'Access is denied due to an acl's violation on attr servicePrincipalName (AttributeModifyDenied)

                        'Should never kill a buisness app for a non-critical error even if it is a bit annoying.

                    End Try

                End If
            End If
        Else
            'Do nothing, SPNs are not supported.
        End If
    End Sub


    ''' <summary>
    ''' Strips only %, { and }, e.g. "{abc}" gives "abc". The parameter is untyped, so the call is
    ''' late-bound.
    ''' </summary>
    Private Function NormalizeSid(ByVal strSidToNormalize) As Object 'removes invalid characters from a sid sring so a valid binary sid can be constructed for it.
        Dim pattern As New Regex("(%|{|})", RegexOptions.IgnoreCase)
        Return pattern.Replace(strSidToNormalize, "")
    End Function

#Region "Shortcutter"

    ''' <summary>
    ''' Builds Programs\Ellerix\Migration Batches\&lt;Dry Run|Production&gt;\&lt;BackFill
    ''' Based|Non-Backfill Based&gt;\&lt;month&gt; - &lt;year&gt; under the user's Start menu and
    ''' places &lt;BatchName&gt;.lnk in it. Any failure returns False instead of throwing.
    ''' </summary>
    Public Function CreateShortCut(ByVal BatchPath As String, ByVal BatchName As String) As Boolean

        Try
            'Create and save in the users start menu a shortcut to the batch
            'Get special folders obj handle
            Dim wshshell As New IWshRuntimeLibrary.WshShell
            'Get the desktop path
            Dim SpecialFolders As IWshRuntimeLibrary.IWshCollection = wshshell.SpecialFolders
            Dim Desktop As String = CStr(SpecialFolders.Item("Desktop"))
            ' The per-user Start menu replaces the WSH desktop value, so shortcuts never go to the
            ' desktop.
            Desktop = Environment.GetFolderPath(Environment.SpecialFolder.StartMenu) & ("\Programs")
            'Check for Ellerix dir if one exists use it else create it.
            If IO.Directory.Exists(Desktop) = True Then
                'Check for created folder
                If IO.Directory.Exists(Desktop & "\Ellerix") Then
                Else
                    'Doesn't exist so create it
                    IO.Directory.CreateDirectory(Desktop & "\Ellerix")
                End If
                'Check for usage folder 
                If IO.Directory.Exists(Desktop & "\Ellerix\Migration Batches") Then
                Else
                    'Doesn't exist so create it
                    IO.Directory.CreateDirectory(Desktop & "\Ellerix\Migration Batches")
                End If
            Else
                ' A missing Programs folder is not created; the method gives up instead.
                Return False
            End If
            'Got down to the folder level without problems and the folder exists.
            Desktop = Desktop & "\Ellerix\Migration Batches"
            If _DryRunModeEnabled = True Then
                'Check/create dryrun folder 
                If IO.Directory.Exists(Desktop & "\Dry Run") Then
                Else
                    'Doesn't exist so create it
                    IO.Directory.CreateDirectory(Desktop & "\Dry Run")
                End If
                Desktop = Desktop & "\Dry Run"
            Else
                'check/create production folder
                If IO.Directory.Exists(Desktop & "\Production") Then
                Else
                    'Doesn't exist so create it
                    IO.Directory.CreateDirectory(Desktop & "\Production")
                End If
                Desktop = Desktop & "\Production"
            End If
            If _IsBackGround = True Then
                'Backfill folder
                If IO.Directory.Exists(Desktop & "\BackFill Based") Then
                Else
                    'Doesn't exist so create it
                    IO.Directory.CreateDirectory(Desktop & "\BackFill Based")
                End If
                Desktop = Desktop & "\BackFill Based"
            Else
                'non-backfill folder
                If IO.Directory.Exists(Desktop & "\Non-Backfill Based") Then
                Else
                    'Doesn't exist so create it
                    IO.Directory.CreateDirectory(Desktop & "\Non-Backfill Based")
                End If
                Desktop = Desktop & "\Non-Backfill Based"
            End If

            'Month Year folder
            If IO.Directory.Exists(Desktop & "\" & DateTime.Now.Month.ToString & " - " & DateTime.Now.Year.ToString) Then
            Else
                'Doesn't exist so create it
                IO.Directory.CreateDirectory(Desktop & "\" & DateTime.Now.Month.ToString & " - " & DateTime.Now.Year.ToString)
            End If
            'Set the shortcut path
            Desktop = Desktop & "\" & DateTime.Now.Month.ToString & " - " & DateTime.Now.Year.ToString
            'can't find the grouping Dir so cant create a shortcut.
            If IO.Directory.Exists(Desktop) Then
            Else
                Return False
            End If
            'Already exists no need to re-create
            If IO.File.Exists(Desktop & "\" & BatchName & ".lnk") Then
                ' An existing shortcut is kept as it is, even if BatchPath has changed since.
                Return True
            End If
            'Create the init
            Dim windows_shortcut As IWshRuntimeLibrary.IWshShortcut = CType(wshshell.CreateShortcut(Desktop & "\" & BatchName & ".lnk"), IWshRuntimeLibrary.IWshShortcut)
            'setup the init
            'the batch instance
            windows_shortcut.TargetPath = My.Application.Info.DirectoryPath & "\Migconsole.exe"
            'Display normaly
            windows_shortcut.WindowStyle = 1
            'Apply a description
            windows_shortcut.Description = "Run Migration Console for batch: " & BatchName
            'Set the working dir of the shortcut instance to the batch path
            windows_shortcut.WorkingDirectory = BatchPath
            'Set the short cut icon location 
            windows_shortcut.IconLocation = My.Application.Info.DirectoryPath & "\Migconsole.exe, 0"
            'Set the batch to run.
            windows_shortcut.Arguments = """$$=" & BatchPath & """"
            ' Save the init
            windows_shortcut.Save()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function


#End Region

End Class
