' Event status passed from a migration to its listeners, the event/file logger, named locks, the per-batch property files, the metrics queue and small wizard helpers.
Imports System.IO
Imports System.DirectoryServices
Imports Ellerix.TORRADORCommon.DomainObjects

''' <summary>
''' Errors and User_Details are created with each instance, so listeners can read their members
''' without a null check.
''' </summary>
Public Class MigrationEventStatus
    Public Enum StatusEventType
        Normal
        [Error]
        ErrorOccured
        UserWarning
        ItemSkipped
        ItemMigrated
        FailedPreDeathbitAutoRetry
        MigrationFailed
        MigrationFailed_WithRollBack
        MigrationFailed_NoLicense
        RemoveOnly
        MigrationComplete
        ProvisioningPassComplete
        ProvisionedandReady
        onHoldforSystemCriteria
        DBBackupSuccess
        EllerixMoved
        EnableAlias
        EnableMapi
        ExportRecordData
        MailboxPermissionsGranted
        MailboxPermissionsRetracted
        MailboxSentItemsDeleted
        ManualRenameFolderPermission
        ManualSourceRemove
        NicknameRetracted
        NicknameRetrieved
        NicknameSet
        Microsoft_Management_Release_Projects_Mail_Exchange_IntSiteEndpoint_Add
        Microsoft_Management_Release_Projects_Mail_Exchange_IntSiteEndpoint_Change
        microsoft_RPC_Message_MAPI_E_CALL_FAILED
        microsoft_RPC_Message_MAPI_E_INTERFACE_NOT_SUPPORTED
        microsoft_rpc_Message_MAPI_E_MESSAGE_IN_MISSING_DOC
        microsoft_rpc_Message_MAPI_E_NOT_FOUND
        microsoft_rpc_Message_MAPI_E_NO_ACCESS
        microsoft_rpc_Message_MAPI_E_UNKNOWN_ENTRYID
    End Enum

    Public Class ErrorList
        Public AllErrors As New ArrayList
        Public Error_ex As Exception
    End Class

    Public Class UserDetails
        Public UserDisplayName, UserSourceDN, SourceServerLegacyExchangeDN, SourceUserLegacyExchangeDN, TargetServerLegacyExchangeDN, TargetUserLegacyExchangeDN As String
    End Class

    Public StatusType As StatusEventType
    Public Status As String = ""
    Public HasError, HasExtendedData As Boolean
    Public Tag As Object
    Public Errors As New ErrorList
    Public User_Details As New UserDetails
End Class

Public Class Logger
    Private Shared _Source As String = "", _LogFile As String

    ''' <summary>
    ''' Creating a source needs administrative rights. When that or the existence check throws, a
    ''' LogName.log path under local application data is kept in a shared field, and every later
    ''' Write goes to that file. The EventLog is returned either way.
    ''' </summary>
    Public Shared Function SetupEventLog(Source As String, LogName As String) As EventLog
        _Source = Source
        Try
            If Not EventLog.SourceExists(Source) Then EventLog.CreateEventSource(Source, LogName)
        Catch ex As Exception
            _LogFile = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), LogName & ".log")
        End Try
        Return New EventLog(LogName, ".", Source)
    End Function

    ''' <summary>
    ''' Uses the passed EventLog if there is one, else the event log under the stored source or the
    ''' application name. Once a file path is set, or after any failed event-log write, the line is
    ''' appended to the file instead. An EventLog passed as Category is taken as Log.
    ''' </summary>
    Public Shared Sub Write(Message As String, EntryType As EventLogEntryType, EventID As Integer, Optional Category As Object = Nothing, Optional Log As Object = Nothing)
        If TypeOf Category Is EventLog Then Log = Category : Category = Nothing
        Try
            If TypeOf Log Is EventLog Then
                ' A category outside the Short range throws here and sends the entry to the file.
                DirectCast(Log, EventLog).WriteEntry(Message, EntryType, EventID, CShort(If(Category, 0)))
                Return
            End If
            If _LogFile Is Nothing Then
                EventLog.WriteEntry(If(_Source = "", ApplicationName(), _Source), Message, EntryType, EventID)
                Return
            End If
        Catch ex As Exception
            ' The file name then comes from EventLogName(), not from the LogName given to
            ' SetupEventLog.
            If _LogFile Is Nothing Then _LogFile = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), EventLogName() & ".log")
        End Try
        File.AppendAllText(_LogFile, String.Format("{0:s} {1} {2}: {3}{4}", Date.Now, EntryType, EventID, Message, Environment.NewLine))
    End Sub
End Class

Public Class EllerixMutex
    Implements IDisposable
    Private ReadOnly _M As Threading.Mutex

    Public Sub New(Name As String)
        ' The Global\ prefix shares the name across sessions. Later backslashes are not allowed in
        ' the name, so "Batch\1" becomes Global\Batch_1.
        _M = New Threading.Mutex(False, "Global\" & Name.Replace("\", "_"))
        Try
            ' Waits with no timeout. An abandoned mutex is still acquired by this thread, so the
            ' exception is ignored and the lock counts as taken.
            _M.WaitOne()
        Catch ex As Threading.AbandonedMutexException
        End Try
    End Sub

    ''' <summary>
    ''' Must run on the constructing thread, since only the owning thread may release a mutex.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        _M.ReleaseMutex()
        _M.Dispose()
    End Sub
End Class

''' <summary>
''' Get, Set, Has and Remove touch only the in-memory set; the disk changes only through
''' GetDatafromFile and WriteDataToFIle.
''' </summary>
Public Class FileProps
    Implements IDisposable
    Private ReadOnly _Path As String
    Private ReadOnly _ReadOnly As Boolean
    Private _Data As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

    Public Sub New(FilePath As String, Optional IsReadOnly As Boolean = False)
        _Path = FilePath : _ReadOnly = IsReadOnly
    End Sub

    ' The worker's window and its migration thread read and write the same file at once: one at a time in a process.
    Private Shared ReadOnly FileLock As New Object

    ''' <summary>
    ''' Replaces the whole set with the file's contents, or empties it when the file is missing or
    ''' zero-length.
    ''' </summary>
    Public Sub GetDatafromFile(Optional Lock As Boolean = False)
        SyncLock FileLock
            If Not File.Exists(_Path) Then _Data.Clear() : Return
            Using fs As New FileStream(_Path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                If fs.Length = 0 Then _Data.Clear() : Return
                ' The file holds a dictionary with the default comparer, so it is rewrapped here
                ' to keep name lookups case-insensitive.
                _Data = New Dictionary(Of String, Object)(DirectCast(New Runtime.Serialization.Formatters.Binary.BinaryFormatter().Deserialize(fs), Dictionary(Of String, Object)), StringComparer.OrdinalIgnoreCase)
            End Using
        End SyncLock
    End Sub

    Public Function HasProp(Name As String) As Boolean
        Return _Data.ContainsKey(Name)
    End Function

    ''' <summary>
    ''' Gives Nothing both for an unknown name and for a stored Nothing; HasProp tells them apart.
    ''' </summary>
    Public Function GetProp(Name As String) As Object
        Dim v As Object = Nothing
        _Data.TryGetValue(Name, v)
        Return v
    End Function

    Public Sub SetProp(Name As String, Value As Object)
        _Data(Name) = Value
    End Sub

    Public Sub RemoveProp(Name As String)
        _Data.Remove(Name)
    End Sub

    Public Function CopyAllDataToNewDictionary() As Dictionary(Of String, Object)
        Return New Dictionary(Of String, Object)(_Data, StringComparer.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Rewrites the whole file from memory, replacing anything another writer saved there since
    ''' this object's last read.
    ''' </summary>
    Public Sub WriteDataToFIle()
        If _ReadOnly Then Throw New InvalidOperationException("The property file " & _Path & " was opened read-only.")
        SyncLock FileLock
            Using fs As New FileStream(_Path, FileMode.Create, FileAccess.Write, FileShare.Read)
                Call New Runtime.Serialization.Formatters.Binary.BinaryFormatter().Serialize(fs, New Dictionary(Of String, Object)(_Data))
            End Using
        End SyncLock
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class

Public Class CloundStatsQueue
    Public Shared ReadOnly _LocalLoglocation As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), CompnayName(), "StatsQueue")

    Public Function SaveMetricsToQueue(Stats As EllerixADHelperClass.EllerixADHelper.MigStats) As Boolean
        Try
            IO.Directory.CreateDirectory(_LocalLoglocation)
            ' A new GUID per file keeps concurrent saves apart. Any failure returns False instead
            ' of throwing.
            File.WriteAllBytes(Path.Combine(_LocalLoglocation, Guid.NewGuid.ToString & ".stat"), Serialize(Stats))
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Deletes .stat files last written more than 30 days ago (UTC); newer files and other file
    ''' types stay.
    ''' </summary>
    Public Sub CleanUpQueue()
        If Not IO.Directory.Exists(_LocalLoglocation) Then Return
        For Each f In IO.Directory.GetFiles(_LocalLoglocation, "*.stat")
            If File.GetLastWriteTimeUtc(f) < Date.UtcNow.AddDays(-30) Then File.Delete(f)
        Next
    End Sub
End Class

Public Enum KeySetting
    SkipHostNameTests
End Enum

Public Class MigWizard
    ''' <summary>
    ''' True means the recipient failed and one message was added. The first failing check wins, and
    ''' False lets the selection proceed.
    ''' </summary>
    Public Shared Function ValidateSourceSelections(Selection As MigrationSelection, FailedValidation As ArrayList) As Boolean
        Dim r = Selection.SourceRecipient
        If r.PrimarySmtp.Length = 0 Then
            FailedValidation.Add("The following user, " & r.DisplayName & ", failed validation and cannot be selected for migration because it does not have a primary SMTP address. Please correct and try again")
            Return True
        ElseIf r.PrimarySmtp.IndexOf("HasBeenMigratedTo.", StringComparison.OrdinalIgnoreCase) >= 0 Then
            FailedValidation.Add("The following user, " & r.DisplayName & ", failed validation and cannot be selected for migration because it has already been migrated.")
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Environment is late-bound and only needs a DomainController member carrying the name, port,
    ''' domain and credentials used below.
    ''' </summary>
    Public Shared Function SearchObjectFromDirectory(DN As String, Environment As Object) As DirectoryEntry
        Dim dc = Environment.DomainController
        Try
            Dim de = EllerixADHelperClass.EllerixADHelper.GetAdObject("LDAP://" & dc.DomainControllerName & ":" & dc.LdapPort & "/" & DN, dc.Domain, dc.UserName, dc.Password)
            ' A missing entry, one whose distinguishedName reads empty, or any lookup error all
            ' give Nothing.
            Return If(de IsNot Nothing AndAlso GetStringProp(de, "distinguishedName") <> "", de, Nothing)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
End Class

Public Class NativeMethods
    ' An engine path ends with the terminating NUL of the native result buffer; callers drop it.
    Public Shared Function FindExecutable(FilePath As String) As String
        ' The extension match ignores case, so Run.PS1 is treated as a .ps1 script. Any other
        ' extension gives "" with no NUL.
        Select Case Path.GetExtension(FilePath).ToLowerInvariant
            Case ".ps1" : Return If(File.Exists("/usr/bin/pwsh"), "/usr/bin/pwsh", "powershell.exe") & vbNullChar
            Case ".vbs", ".js" : Return "cscript.exe" & vbNullChar
            Case ".bat", ".cmd" : Return If(Environment.OSVersion.Platform = PlatformID.Win32NT, "cmd.exe", "/bin/sh") & vbNullChar
            Case ".exe" : Return FilePath & vbNullChar
        End Select
        Return ""
    End Function
End Class

Namespace Directory
Public Class DistinguishedName
    Public ReadOnly Value As String
    Public Sub New(Dn As String)
        Value = If(Dn, "").Trim
    End Sub
    Public Function ContainsChild(Child As DistinguishedName) As Boolean
        ' Containment is strictly below and by text only. "CN=u,OU=A,DC=x" is inside "OU=A,DC=x",
        ' a DN is not inside itself, and the comma makes the parent start at a component boundary.
        ' Case is ignored but spacing is not.
        Return Child.Value.Length > Value.Length AndAlso Child.Value.EndsWith("," & Value, StringComparison.OrdinalIgnoreCase)
    End Function
    Public Overrides Function ToString() As String
        Return Value
    End Function
End Class
End Namespace
