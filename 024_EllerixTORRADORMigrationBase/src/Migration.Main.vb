Imports System.DirectoryServices
Imports System.IO
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon.EnumAndConstant
Imports Ellerix.Exchange2003

Partial Public Class Migration

    ' One job per package file: UseEventLog also writes the statuses to the Application event log.
    Public Sub New(ByVal Package As MigrationPackage, ByVal UseEventLog As Boolean, ByVal PackageFileLocation As String)
        _MigrationPackage = Package
        _MigPackageFileLocation = PackageFileLocation
        ' The task ID is the package file name without its folder and extension, so
        ' "D:\Jobs\4711.xml" gives "4711"; it also prefixes every line that ReturnCleanArraylist
        ' builds.
        _TaskID = Path.GetFileNameWithoutExtension(PackageFileLocation)
        _Exceptions = New List(Of Exception)
        _RollBackProps = New Stack(Of RollBackProp)
        ' Database names are looked up in this table without regard to case.
        _ExDataBases = New Hashtable(StringComparer.OrdinalIgnoreCase)
        _PerfCounters = New Hashtable
        _SobDelegates = New List(Of String)
        _Office365SOBs = New List(Of String)
        _Ex2003Helper = New Exchange2003Administration
        ' The script store is the EventScripts.sdf file beside the package file, so a package at
        ' "D:\Jobs\4711.xml" uses "D:\Jobs\EventScripts.sdf".
        ScriptEngine = New PowershellScriptExcecutor.ScriptExecutor(Path.GetDirectoryName(PackageFileLocation) & "\EventScripts.sdf")
        ThisMigrationEventSource = ApplicationName(Package.IsOem)
        If UseEventLog Then
            Try
                ' Checking for or creating the source can throw, for example without the rights to
                ' do so; the catch keeps the error in _Exceptions and construction goes on without
                ' the log, _ApplicationLogInstalled not being set True.
                If Not EventLog.SourceExists(ThisMigrationEventSource) Then EventLog.CreateEventSource(ThisMigrationEventSource, "Application")
                _ApplicationLog = New EventLog("Application", ".", ThisMigrationEventSource)
                _ApplicationLogInstalled = True
            Catch ex As Exception
                _Exceptions.Add(ex)
            End Try
        End If
        ' Counters are set up for this task unless the NoPerformanceCounters setting reads True.
        If Not CBool(HelperClass.ObtainAppSetting("NoPerformanceCounters", HelperClass.AppSettingType.Boolean, "Control", False, "")) Then GetCounters(_TaskID, Package.IsOem)
    End Sub

    ' Migrates the package's selection whose source DN matches; RestartingMapi repeats only the data copy of a migrated mailbox,
    ' as does the pass after a provisioning pass (recorded in the package's .dat by MigrateObject).
    Public Sub MigrateSelection(ByVal SourceDN As String, ByVal RestartingMapi As Boolean)
        ' The job's state file shares the package's name with a .dat extension, so
        ' "D:\Jobs\4711.xml" reads "D:\Jobs\4711.dat".
        Using fp As New FileProps(Path.ChangeExtension(_MigPackageFileLocation, ".dat"), True)
            fp.GetDatafromFile(False)
            ' A recorded provisioning pass forces the data-copy-only run even when the caller
            ' passed False; a caller's True is never turned back to False here.
            If fp.HasProp("ProvisioningPassCompletedTime") Then RestartingMapi = True
        End Using
        Dim selection As MigrationSelection = Nothing
        For Each s As MigrationSelection In _MigrationPackage.MigrationSelections
            ' The Exit For sits inside the single-line If, so the loop stops only on a match; with
            ' duplicate source DNs the first selection in package order wins.
            If String.Equals(s.SourceRecipient.DN, SourceDN, StringComparison.OrdinalIgnoreCase) Then selection = s : Exit For
        Next
        ' With no matching selection no Started event is raised, yet MigrateObject below is still
        ' called, then with Nothing.
        If selection IsNot Nothing Then
            Dim started As New MigrationEventStatus
            started.Status = STR_MigrationJobHasStarted
            started.StatusType = MigrationEventStatus.StatusEventType.Normal
            started.User_Details.UserDisplayName = selection.SourceRecipient.DisplayName
            started.User_Details.UserSourceDN = selection.SourceRecipient.DN
            RaiseEvent Migration_Started(started)
        End If
        MigrateObject(selection, RestartingMapi)
    End Sub

    ' Creates the General (console totals) and Performance (per mailbox) counter categories when missing, or anew when Recreate.
    Public Shared Sub CreatePerfCounters(ByVal IsOem As Boolean, ByVal Recreate As Boolean)
        ' The named mutex is held for the whole loop, so the existence check, delete and create of
        ' each category run as one step against other holders of the same name.
        Using mtx As New EllerixMutex("Ellerix.Install.PerfCounters")
            ' Each tuple is (category name, instance type, counter names): General holds one set
            ' of totals, Performance one instance per mailbox.
            For Each cat In {(PerfCategory_General(IsOem), PerformanceCounterCategoryType.SingleInstance, New String() {PerfCounter_TotalUsers, PerfCounter_TotalFailed, PerfCounter_TotalMessages, PerfCounter_TotalThreads, PerfCounter_TotalSize, PerfCounter_TotalScripts, PerfCounterGBperHr, PerfCounter_TotalSkipMessages, PerfCounter_TotalPending, PerfCounter_TotalProvisioned, PerfCounter_TotalLicenses}),
                             (PerfCategory_Performance(IsOem), PerformanceCounterCategoryType.MultiInstance, New String() {PerfCounterMessagesPerSec, PerfCounter_MessagesMigrated, PerfCounter_MessagesSkipped, PerfCounter_TotalItems, PerfCounterMbitsrSec, PerfCounter_TotalSizeBytes, PerfCounter_TotalSizeMB, PerfCounter_TotalSizeMBMigrated, PerfCounter_TotalSizeBytesMigrated, PerfCounterKBitsPerSec, PerfCounterBitsPerSec, PerfCounter_PercentComplete})}
                If PerformanceCounterCategory.Exists(cat.Item1) Then
                    ' An existing category is kept as it is when Recreate is False, so counters
                    ' later added to these lists only appear after a run with Recreate set.
                    If Not Recreate Then Continue For
                    ' Deleting a category removes all its counters at once; they are rebuilt from
                    ' the list below.
                    PerformanceCounterCategory.Delete(cat.Item1)
                End If
                Dim counters As New CounterCreationDataCollection
                For Each name In cat.Item3
                    ' Every counter is a 64-bit item count and uses its own name as help text.
                    counters.Add(New CounterCreationData(name, name, PerformanceCounterType.NumberOfItems64))
                Next
                PerformanceCounterCategory.Create(cat.Item1, cat.Item1, cat.Item2, counters)
            Next
        End Using
    End Sub

    ' The job's exceptions as "<task>: <message>" lines, each once.
    Private Shared Function ReturnCleanArraylist(ByVal Exceptions As List(Of Exception), ByVal TaskID As String) As ArrayList
        ' Distinct compares the whole line, so two exceptions with the message "Access denied" in
        ' task "4711" give the single line "4711: Access denied"; an empty list gives an empty
        ' ArrayList.
        Return New ArrayList(Exceptions.Select(Function(e) TaskID & ": " & e.Message).Distinct().ToList())
    End Function

    ' A value kept for the mailbox under AdditionalProperties, or "".
    Private Function GetAdditionalData(ByVal Key As Object) As String
        Dim value As Object = Nothing
        ' "" is returned when no mailbox is being processed, the key is absent or its value is
        ' Nothing; the key is always looked up by its ToString text.
        If _CurrentSelection IsNot Nothing AndAlso _CurrentSelection.TargetRecipient.AdditionalProperties.TryGetValue(Key.ToString(), value) AndAlso value IsNot Nothing Then Return value.ToString()
        Return ""
    End Function

    Private Sub StatusEvent(ByVal selection As MigrationSelection, ByVal status As String)
        ' Shorthand that passes True as the third argument of the three-argument overload.
        StatusEvent(selection, status, True)
    End Sub

    ' Event log IDs of the inspection and set-up steps.
    Public Enum InformationalEventID
        Inspection = 300
        AdditionalInspection = 301
        InitPowerShell = 302
        ErrorOccured = 303
        BeforeSourceAccountState = 304
        BeforeTargetAccountState = 305
    End Enum

    Public Delegate Sub Migration_CompletedEventHandler(ByVal status As MigrationEventStatus)
    Public Delegate Sub Migration_FailedEventHandler(ByVal status As MigrationEventStatus)
    Public Delegate Sub Migration_StartedEventHandler(ByVal status As MigrationEventStatus)
    Public Delegate Sub Migration_ProgressEventHandler(ByVal status As MigrationEventStatus)
    ''' <summary>
    ''' A handler sets CancelMigration to True to hand a request to stop back to the raiser.
    ''' </summary>
    Public Delegate Sub Migration_ErrorEventHandler(ByVal status As MigrationEventStatus, ByRef CancelMigration As Boolean)

    ' Outcome of a migration step; the first member is the default of an unset result.
    Public Enum RunState
        ''' <summary>
        ''' OK has the value 0, which is why an unset RunState reads as OK.
        ''' </summary>
        OK
        Failed
        Failed_RollBack
        TargetMailboxNotReady
        RemotePowerShellNotReady
        CanceledByScript
        Provision2010Only
        Ex2007EnvironmentNotReadyForMailbox
        NoLicense
        Failed_FolderLanguageUndetermined
    End Enum

    Public Enum FocusObject
        Source
        Target
    End Enum

    Public Enum ScriptMode
        PreBatchScript
        PreMailboxScript
        PostMailboxScript
        PostMigrationScript
    End Enum

    Public Enum PropsResult
        OK
        Failed
        SomeErrors
    End Enum

    Public Enum WindowsAccountState
        Unknown
        Connected
    End Enum

    Public Enum VerifiedState
        Verified
        Inconsistent
        HadError
    End Enum

    Private Class MutexThis
        Inherits EllerixMutex
        Public Sub New(name As String)
            MyBase.New(name)
        End Sub
    End Class

    ' Matches a certificate subject alternative name against one address (a host name, "*." wildcards allowed).
    Private Class AddressClosure
        Public Address As String
        Public Function MatchesAddress(san As String) As Boolean
            ' A wildcard entry matches any name ending in the part after the asterisk:
            ' "*.corp.local" gives ".corp.local", which "mail.corp.local" and "a.mail.corp.local"
            ' end with but "corp.local" does not.
            Return String.Equals(san, Address, StringComparison.OrdinalIgnoreCase) OrElse
                (san.StartsWith("*.") AndAlso Address.EndsWith(san.Substring(1), StringComparison.OrdinalIgnoreCase))
        End Function
    End Class

    ' One directory value to put back on the source or target object when the migration is rolled back.
    Public Class RollBackProp
        ''' <summary>
        ''' Owner decides whether the value is written back to the source or the target object.
        ''' </summary>
        Public Owner As FocusObject
        Public PropName As String
        Public Value As Object

            ''' <summary>
            ''' Fields left unset here keep their defaults, so Owner is Source, the first member of
            ''' FocusObject.
            ''' </summary>
            Public Sub New()
        End Sub

        Public Sub New(propName As String, value As Object, owner As FocusObject)
            Me.PropName = propName
            Me.Value = value
            Me.Owner = owner
        End Sub
    End Class

End Class

' An Exchange mailbox database as read from the configuration partition.
Public Class ExStoreDB
    Public Name As String
    Public LegacyExchangeDn As String
    Public DataBaseLocation As String
    Public ResolvedDBLocation As String
    Public msExchOwningServer As String
    Public msExchMailboxRetentionPeriod As Integer
    Public msExchDatabaseBeingRestored As Boolean
    Public msExchPatchMDB As Boolean
    Public Installed As String
    Public IsStore2010 As Boolean
    Public DatabaseOffLine As Boolean
    Public HostHasBeenResolved As Boolean
    Public DirectoryEntry As DirectoryEntry
    Public ParentStorageGroup As ExaStorageGroup
    Public DBDiskFreeSpacePCTCounter As PerformanceCounter
    Public DBDiskFreeSpaceMegsCounter As PerformanceCounter

    Public ReadOnly Property DBDiskFreeSpacePerfPCTInstalled As Boolean
        Get
            ' A database counts as having the counter only once a counter object has been assigned
            ' to the field.
            Return DBDiskFreeSpacePCTCounter IsNot Nothing
        End Get
    End Property

    Public ReadOnly Property DBDiskFreeSpaceMegsInstalled As Boolean
        Get
            Return DBDiskFreeSpaceMegsCounter IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' A missing database converts to Nothing, and a database without a directory entry gets an
    ''' empty distinguished name.
    ''' </summary>
    Public Shared Widening Operator CType(db As ExStoreDB) As EllerixADHelperClass.EllerixADHelper.EXStore
        If db Is Nothing Then Return Nothing
        Return New EllerixADHelperClass.EllerixADHelper.EXStore With {.Name = db.Name, .DistinguishedName = If(db.DirectoryEntry Is Nothing, "", CStr(db.DirectoryEntry.Properties("distinguishedName").Value))}
    End Operator

    ' The owning server's entry, bound like the database entry.
    Public Function GetStoreOwningServer_DirectoryEntry() As DirectoryEntry
        Return Ellerix.CommonClasses.LDAP.Common.CloneDirEntry(DirectoryEntry, msExchOwningServer, "")
    End Function

    ' "CN=EX1,CN=Servers,..." gives "EX1".
    Public Function GetDBHostServerName() As String
        ' Only the first comma-separated part is kept, and only the exact prefixes "CN=" and "cn="
        ' are removed, so a mixed-case prefix such as "Cn=" stays in the result.
        Return msExchOwningServer.Split(","c)(0).Replace("CN=", "").Replace("cn=", "")
    End Function
End Class

' The storage group (before 2010) or database (2010 on) holding a database's transaction logs.
Public Class ExaStorageGroup
    Public StorageGroupName As String
    Public StorageGroupDN As String
    Public Is2010StorageGroup As Boolean
    Public StorageGroupCircularLoggingEnabled As Boolean
    Public msExchESEParamEventSource As String
    Public msExchESEParamLogFilePath As String
    Public msExchESEParamLogFileSize As Integer
    Public msExchESEParamSystemPath As String
    Public LogFreeDiskSpacePC As PerformanceCounter
    Public DirectoryEntry As DirectoryEntry

    Public ReadOnly Property LogFreeDiskSpacePCInstalled As Boolean
        Get
            ' True only when a log-disk counter object has been assigned.
            Return LogFreeDiskSpacePC IsNot Nothing
        End Get
    End Property
End Class

Public Class FailedVerifyException
    Inherits Exception
    Public Sub New(message As String)
        MyBase.New(message)
    End Sub
End Class

' A directory property that could not be written, with the error.
Public Class FailedProperty
    Public ReadOnly [Property] As EllerixADHelperClass.EllerixADHelper.DirectoryProperty
    Public ReadOnly [Error] As Exception
    Public Sub New(prop As EllerixADHelperClass.EllerixADHelper.DirectoryProperty, ex As Exception)
        [Property] = prop
        [Error] = ex
    End Sub
End Class

' A profile control (PUF) line that could not be written.
Public Class WritePUFException
    Inherits Exception
    ''' <summary>
    ''' The failing line is kept apart from the message so the caller can report or retry exactly
    ''' that line.
    ''' </summary>
    Public ReadOnly PufLine As String
    Public Sub New(message As String, inner As Exception, pufLine As String)
        MyBase.New(message, inner)
        Me.PufLine = pufLine
    End Sub
End Class

' Runs the enclosed code as another Windows account until disposed.
Public Class ImpersonatedUser
    Implements IDisposable
    Private Declare Auto Function LogonUser Lib "advapi32.dll" (user As String, domain As String, password As String, logonType As Integer, provider As Integer, ByRef token As IntPtr) As Boolean
    Private ReadOnly _context As System.Security.Principal.WindowsImpersonationContext

    Public Sub New(user As String, domain As String, password As String)
        Dim token As IntPtr
        ' A failed logon throws before any impersonation begins, so there is nothing to undo in
        ' that case.
        If Not LogonUser(user, domain, password, 9, 3, token) Then Throw New System.ComponentModel.Win32Exception()
        ' The impersonation lasts until Dispose; wrapping the object in Using makes sure the
        ' thread returns to its own identity even when the enclosed code throws.
        _context = System.Security.Principal.WindowsIdentity.Impersonate(token)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Undo puts the thread back on the identity it had before the constructor ran.
        _context.Undo()
    End Sub
End Class
