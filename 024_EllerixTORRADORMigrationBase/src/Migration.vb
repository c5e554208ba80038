' Holds the state of one migration run: the migration package, source and target credentials,
' PowerShell helpers, service watchers, performance counters, rollback entries and logging
' settings, plus the started, completed and failed events. Callers can stop a run through
' CancelMigration, which also logs where the cancel came from, and can check IsDisposed. The
' shared GetPerfCounters opens the counter set for an instance on this machine or on a remote
' host, and rebuilds the local categories when they are missing. Remote PowerShell URI formats and
' Office 365 host names are kept here as constants.
Imports System.ComponentModel
Imports System.Net
Imports System.Net.Sockets
Imports System.DirectoryServices
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.HelperClass
Imports System.Management.Automation
Imports System.Management.Automation.Runspaces
Imports System.Runtime.InteropServices
Imports System.IO
Imports Ellerix.CommonClasses.MapiFolder.FolderItemAPI
Imports System.Security
Imports Microsoft.Exchange.WebServices.Data
Imports Ellerix.Exchange2012SP1.MigrationModule
Imports Ellerix.CommonClasses.Exchange.Migration
Imports Ellerix.CommonClasses.SolutionSettingsManager
Imports Ellerix.TORRADORCommon.EllerixADHelperClass
Imports Ellerix.TORRADORCommon.EllerixADHelperClass.EllerixADHelper
Imports Ellerix.CommonClasses.SQL.MigrationDB.tblSelectionListMembers
Imports PowershellScriptExcecutor
Imports Microsoft.Win32
Imports Ellerix.CommonClasses
Imports Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings.CASLoadBalancedEntry
Imports Ellerix.Exchange2003
Imports Ellerix.CommonClasses.Domino
Imports [Namespace] = Ellerix.TORRADORCommon.EnumAndConstant.[Namespace]
Imports DevExpress.CodeParser
Imports System.Threading.Thread


Partial Public Class Migration
    Implements IDisposable

    Public WithEvents _MapiClass As Ellerix.CommonClasses.Exchange.Migration.MailboxMigration
    Private _sourceMapiCreds As NetworkCredential
    Private _targetMapiCreds As NetworkCredential
    Private WithEvents _TargetCASSvrMonitor As ServiceWatcher
    Private WithEvents _TargetExSvrMonitor As ServiceWatcher
    Private ScriptEngine As ScriptExecutor
    Private cachedAutoDiscoverHostEntries As Dictionary(Of String, IPAddress)
    Private sourceSANs As Helperclass.SANinfo
    Private targetSANs As Helperclass.SANinfo

    ''' <summary>
    ''' The {0} placeholder takes a host name, and serializationLevel=Full asks the remote
    ''' PowerShell endpoint for fully serialized objects. The Germany form differs only in using the
    ''' PowerShell-liveid path.
    ''' </summary>
    Private Const _StrUri As String = "https://{0}/PowerShell/?serializationLevel=Full"
    Private Const _StrUriGermany As String = "https://{0}/PowerShell-liveid/?serializationLevel=Full"

    ''' <summary>
    ''' Office 365 PowerShell host names for the worldwide, Germany and China clouds. They are bare
    ''' host names with no scheme or path, the same shape as the {0} slot in the URI formats above.
    ''' </summary>
    Private Const _Str365URL As String = "ps.outlook.com"
    Private Const _Str365URLGermany As String = "outlook.office.de"
    Private Const _Str365URLChina As String = "partner.outlook.cn"

    ''' <summary>
    ''' Setting True stores the flag first and then appends an entry to UnhandledExceptions.txt in
    ''' the application folder. The entry holds a sortable timestamp, the process name and the
    ''' caller's stack trace, with file details where symbols allow. Setting False only clears the
    ''' flag, and setting True twice writes two entries.
    ''' </summary>
    Property CancelMigration As Boolean
        Get
            Return _cancelMigration
        End Get
        Set(value As Boolean)
            _cancelMigration = value

            If value Then
                File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess().ProcessName & " - Current Method: Migration" & vbCrLf & vbTab & "The migration was canceled.  Stacktrace that caused the cancel is as follows: " & New StackTrace(True).ToString & vbCrLf & vbCrLf & vbCrLf)
            End If


        End Set
    End Property

    Private _cancelMigration As Boolean

    Event Migration_Completed As Migration_CompletedEventHandler
    Event Migration_Failed As Migration_FailedEventHandler
    Event Migration_Started As Migration_StartedEventHandler


#Region " IDisposable Support "
    ' IDisposable
    Private disposedValue As Boolean
    ''' <summary>
    ''' Reports disposedValue, which stays False until that flag is set.
    ''' </summary>
    Public ReadOnly Property IsDisposed() As Boolean
        Get
            Return disposedValue
        End Get
    End Property


#End Region

    Private _MigrationPackage As MigrationPackage
    Private _Exceptions As List(Of Exception)
    Private _ExDataBases As Hashtable
    Private _PerfCountersInstalled As Boolean
    Private _PerfCounters As Hashtable
    ''' <summary>
    ''' Because this is a Stack, entries come back in the reverse of the order they were pushed: the
    ''' last rollback entry added is the first one popped.
    ''' </summary>
    Private _RollBackProps As Stack(Of Migration.RollBackProp)
    Private _Ex2003Helper As Exchange2003Administration
    Private _Ex2007TargetHelper As Object
    Private _TaskID As String
    Private _ApplicationLog As EventLog
    Private _ApplicationLogInstalled As Boolean
    Private _SobDelegates As List(Of String)
    Private _CurrentSelection As MigrationSelection
    Private _EventCategoryID As Integer
    Private ThisMigrationEventSource As String

    Private _Exchange10Helper As PowerShellHelper
    Private _Exchange10SourceHelper As PowerShellHelper

    Private _MigPackageFileLocation As String

    Public GlobalLinkAttribute As String

    Public SourceAndTargetAreLinkedByCA As Boolean

    Private _LastErrorMessage As String
    Private _LastErrorTime As Date

    Private IntraOrgMailboxGUIDsFlipped As Boolean
    Private IntraOrgMailboxGUIDFlippedTime As Date
    Private IntraOrgTestEntryID As String
    Private SourceCASEntry As Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings.CASLoadBalancedEntry
    Private TargetCASEntry As Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings.CASLoadBalancedEntry

    Private Ellerix365Proxy As Ellerix.MSOL.PowershellProxyInstance
    Private _Office365SOBs As List(Of String)

    Private SkipLicense As Boolean

    Private Shared _culturesHashTable As Dictionary(Of String, String)

    Private _EnterpriseLogsPath As String
    Private _UseEnterpriseLogsPath As Boolean

    Public ReadOnly Property MigrationPackage As MigrationPackage
        Get
            Try
                Return _MigrationPackage
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Returns the counter table for InstanceName, or Nothing on any failure, so callers must check
    ''' for Nothing. IsOem selects the category names through EnumAndConstant, and an empty
    ''' RemoteHost means this machine.
    ''' </summary>
    Public Shared Function GetPerfCounters(ByVal InstanceName As String, ByVal IsOem As Boolean, Optional RemoteHost As String = "", Optional AsReadOnly As Boolean = False) As Hashtable
        Try
            ' When the general category exists locally, it is read directly. Otherwise both the
            ' general and the performance categories are deleted, each delete ignoring its own
            ' error (for example, one that is already absent), and then recreated with
            ' CreatePerfCounters before reading.
            If RemoteHost = String.Empty Then
                If Diagnostics.PerformanceCounterCategory.Exists(EnumAndConstant.PerfCategory_General(IsOem)) Then
                    Return ReturnCounters(InstanceName, IsOem, "", AsReadOnly)
                Else
                    Try
                        Try
                            PerformanceCounterCategory.Delete(EnumAndConstant.PerfCategory_General(IsOem))
                        Catch
                        End Try
                        Try
                            PerformanceCounterCategory.Delete(EnumAndConstant.PerfCategory_Performance(IsOem))
                        Catch
                        End Try
                        CreatePerfCounters(IsOem, True)
                        Return ReturnCounters(InstanceName, IsOem, "", AsReadOnly)
                    Catch ex As Exception
                        Return Nothing
                    End Try

                End If
            Else
                ' The remote path never creates categories: if the general category is missing on
                ' RemoteHost, the result is Nothing. For example, RemoteHost "" with no category
                ' rebuilds the categories locally, while a named host with none simply returns
                ' Nothing.
                If Diagnostics.PerformanceCounterCategory.Exists(EnumAndConstant.PerfCategory_General(IsOem), RemoteHost) Then
                    Return ReturnCounters(InstanceName, IsOem, RemoteHost, AsReadOnly)
                Else
                    Return Nothing
                End If
            End If
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
End Class
