' Holds the state for copying one mailbox from a source MAPI store to a target store: profiles,
' sessions, stores, counters, filter settings and bookkeeping for threaded copies. The constructor
' reads app settings and registry values (message classes to ignore, well-known folders to skip,
' per-folder restrictions and the failure tolerance) and loads the message processors. Each
' folder's duplicate table is kept as XML in the body of an associated message. GetDupeTable reads
' it through GetDupeTableFromFolder and merges it into a fresh collection, and SetDupeTable writes
' it back. A one-second timer reports approximate throughput from byte and tick counters, which it
' resets after each report.
Option Explicit On

Imports Mapi.NET
Imports Mapi.NET.V1
Imports Mapi.NET.Wrappers
Imports System.DirectoryServices
Imports Ellerix.CommonClasses.Exchange.Migration.CalenderItemUtilities
Imports Ellerix.TORRADORCommon
Imports Migration.ActionsTaken
Imports System.Threading
Imports System.Runtime.InteropServices
Imports Mapi.NET.IDsAndFlags
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Xml.Serialization

Partial Public Class MailboxMigration
    Implements System.IDisposable

    Private _Metrics As New MigrationMetrics
    Public ReadOnly Property Metrics As MigrationMetrics
        Get
            Return _Metrics
        End Get
    End Property
    Public DiffCopyMetrics As New MigrationMetrics2

    Public SourceMailboxIsOOF As Boolean
    Public TargetMailboxHasOOFRules As Boolean
    Public sourceProfile As Mapi.NET.Profiles.Profile
    Public targetProfile As Mapi.NET.Profiles.Profile
    Public sourceSession As Mapi.NET.Session
    Public targetSession As Mapi.NET.Session
    Private WithEvents sourceStore As Mapi.NET.Store
    Private targetStore As Mapi.NET.Store
    Private sourceIPMSubTree As Folder
    Private targetIPMSubTree As Folder
    Private sourceExchangeServerDN As String
    Private targetExchangeServerDN As String
    Public targetExchangeServer As String
    Public serviceMailboxDN As String
    Private sourceMailboxOwnerEntryID As Mapi.NET.EIDs.AddressBookEntryID
    Private targetMailboxOwnerEntryID As Mapi.NET.EIDs.AddressBookEntryID
    Private sourceMailboxOwnerDisplayName As String
    Private targetMailboxOwnerDisplayName As String
    ''' <summary>
    ''' Stays Nothing unless the WellKnownFoldersToSkip setting comes back as a string array.
    ''' </summary>
    Private skipTheseWellKnownFolders() As Mapi.NET.Store.WellKnownFolderTypes
    Private maxMessageAgeInDays As Integer
    Private maxMessageSizeInBytes As Long
    Private customFolderRestrictions As Dictionary(Of String, FolderRestriction)
    Private threadedInstance As Boolean
    Private folderMap As Dictionary(Of EntryID, EntryID)
    Private profileKey As Microsoft.Win32.RegistryKey
    Private _cancelOperations As Boolean
    Public ScriptEngine As PowershellScriptExcecutor.ScriptExecutor
    Private _useRohProfileSource As Boolean
    Private _useRohProfileTarget As Boolean
    ''' <summary>
    ''' Keys are compared case-insensitively, so "Alice" and "ALICE" refer to the same delegate
    ''' record.
    ''' </summary>
    Private _delegateDetail As New Dictionary(Of String, DelegateDetailRecord)(StringComparer.OrdinalIgnoreCase)
    Private _msgCounter As Integer

#Region "Threaded Copy variables"
    'These variables are necessary for the threaded copy.
    Private threadedCopyCount As Integer
    Private threadedCopySkip As Integer
    Private copyMessageResults As Dictionary(Of String, Queue(Of CopyMessageResult))
    Private kbCopied As Int64
    Private currentWorkFolder As Folder
    Private _currentFolderStructure As FolderStructureHistory
#End Region

    Private WithEvents _DNSHijacker As DnsShim
    Private _sourceMailbox, _targetMailbox As Mailbox

#Region "Bits Per Second variables"
    Private bpsTimeOfLastSample As DateTime
    ''' <summary>
    ''' Treated as 100-nanosecond ticks: bpsTimer_Elapsed divides it by 10,000,000 to get seconds.
    ''' </summary>
    Private bpsTicks As Long
    Private bpsTargetMailboxSizeOfLastSample As UInt64
    Private bpsTotalBytesCopied As UInt64
    Private WithEvents bpsTimer As System.Timers.Timer
#End Region

    Dim _doAssociatedMessageCopy, _doMessageCopy, _hasDelegates As Boolean
    Public msgCopySkipCounter As Integer
    Public msgCopySuccessCounter As Integer
    Public msgCopyFailedCounter As Integer
    Public numMsgFailedBeforeMailboxFailure As Integer
    Dim _hijackMessageAlreadyReported As Boolean
    Private _isOffice365 As Boolean = False

    Private ruleTargets As New List(Of EntryID)
    Public GetNewMessagesAfterThisDate, MaxAgeStartDate As DateTime
    Public DelegateCache As DelegateCacheManager

    Public CopyDefaultMessageTypes, CopySpecificMessageTypesOnly As Boolean
    Public OnlyCopyMessagesOfTheseTypes() As String
    Public CopyXPercentOfEachFolder As Single = 1.0
    Public IsSameForestMigration As Boolean
    Public IsBackfillPass As Boolean
    Public SourceIPMSubtreeEntryID As String
    Public TargetIPMSubTreeEntryID As String
    Public UseGetSetPropAfterCopyTo As Boolean = False

    Private break As Boolean
    Private classesToIgnore() As String
    Private disposedValue As Boolean = False
    Private dStatusEventDelegate As StatusEventDelegate
    Private eventDataTable As Hashtable
    Private FolderHasCalendarItems As Boolean = False
    Private itemPropNameForScripts As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
    Private loggedOn As Boolean = False
    Private MessageClassesAlwaysCopied As String
    Private MessageCopyProcessorRequiresTargetEID As Boolean
    Private MessageProcessors As SortedList(Of Integer, Global.Migration.IMessageProcessor)
    Private newMessagesToCopy As List(Of KeyValuePair(Of EntryID, EntryID))
    Private newMessageTrackingSink As AdviseSink
    Private sourceROH As Mapi.Net.Profiles.OutlookAnywereSettings
    Private targetROH As Mapi.Net.Profiles.OutlookAnywereSettings
    Private ThreadedMessageCopyMaxThreads As Integer
    Private TotalBytesCopied As ULong
    Private UseThreadedMessageCopy As Boolean

    Public SourceIsOffice365 As Boolean = False
    Public SourceMailboxEntryID As Mapi.NET.EIDs.MailboxStoreEntryID
    Public TargetDCFromWizard As String = ""
    Public TargetIsExchange2013 As Boolean = False
    Public TargetIsOffice365 As Boolean = False
    Public TargetMailboxEntryID As Mapi.NET.EIDs.MailboxStoreEntryID

    Public Event CreatedSourceMailboxFolderHash As CreatedSourceMailboxFolderHashEventHandler
    Public Event OperationException As OperationExceptionEventHandler
    Public Event StatusEvent As StatusEventEventHandler

    Private Declare Ansi Function SetFreeBusyIDs Lib "fbid.dll" (ByRef folderPtr As IntPtr, ByVal id1 As Byte(), ByVal id1Len As Integer, ByVal id2 As Byte(), ByVal id2len As Integer) As Integer

    ''' <summary>
    ''' Shared, so every MailboxMigration instance in the process appends to the same builder.
    ''' </summary>
    Public Shared ConnectionTestLog As New System.Text.StringBuilder

    ''' <summary>
    ''' Writes only when the folder already holds an associated message of class
    ''' IPM.Ellerix.DupeTable.1. No such message is created here.
    ''' </summary>
    Public Function SetDupeTable(ByVal folder As Folder, ByVal value As IDictionary(Of String, DupeTableItem)) As Boolean
        ' Only the first associated message matching the class is used, so a second copy of the
        ' table in the same folder is ignored.
        Dim dupeRow As MessageRow = folder.SearchAssociated("pr_message_class -eq IPM.Ellerix.DupeTable.1", False, New Tags() {}).FirstOrDefault()
        Dim serializer As XmlSerializer
        Dim items As List(Of SerializableDupeTableItem)
        If dupeRow IsNot Nothing Then
            Using dupeMessage As Message = folder.ItemFromID(DirectCast(dupeRow, MapiProps).EntryID, Mapi.NET.Flags.ContainerOpenEntryFlags.MAPI_BEST_ACCESS Or Mapi.NET.Flags.ContainerOpenEntryFlags.MAPI_MODIFY)
                ' The root namespace must match the one in GetDupeTableFromFolder, or the stored
                ' XML will not deserialize there.
                serializer = New XmlSerializer(GetType(SerializableDupeTableItem()), "MAPI.FolderClass.DupeItemTable")
                items = New List(Of SerializableDupeTableItem)
                For Each entry As KeyValuePair(Of String, DupeTableItem) In value
                    ' The dictionary key goes into the serializable item as well, so the reader
                    ' can rebuild the key from each row.
                    items.Add(New SerializableDupeTableItem(entry.Value, entry.Key))
                Next
                ' PR_BODY is overwritten in place. SetLength at the current position cuts off any
                ' bytes left from a longer earlier table, which would otherwise remain after the
                ' new XML and make it invalid.
                Using stream As MapiStream = DirectCast(dupeMessage, MapiProps).PropStream(Tags.PR_BODY, False)
                    serializer.Serialize(stream, items.ToArray())
                    stream.SetLength(stream.Position)
                End Using
                ' The rewritten body is only committed to the store by this call.
                dupeMessage.SaveChanges(False)
                Return True
            End Using
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns an empty dictionary when the folder has no table message, and also when reading
    ''' fails. A duplicate SourceEntryID makes Add throw, so the Catch logs to
    ''' UnhandledExceptions.txt and the whole stored table is discarded.
    ''' </summary>
    Friend Function GetDupeTableFromFolder(ByVal folder As Folder) As Dictionary(Of String, DupeTableItem)
        Dim serializer As New XmlSerializer(GetType(SerializableDupeTableItem()), "MAPI.FolderClass.DupeItemTable")
        Dim dupeRow As MessageRow = folder.SearchAssociated("pr_message_class -eq IPM.Ellerix.DupeTable.1", False, New Tags() {}).FirstOrDefault()
        If dupeRow IsNot Nothing Then
            Using dupeMessage As Message = folder.ItemFromID(DirectCast(dupeRow, MapiProps).EntryID, Mapi.NET.Flags.ContainerOpenEntryFlags.MAPI_BEST_ACCESS Or Mapi.NET.Flags.ContainerOpenEntryFlags.MAPI_MODIFY)
                Try
                    Dim items As SerializableDupeTableItem() = Nothing
                    Using stream As MapiStream = DirectCast(dupeMessage, MapiProps).PropStream(Tags.PR_BODY, False)
                        items = CType(serializer.Deserialize(stream), SerializableDupeTableItem())
                    End Using
                    Dim table As New Dictionary(Of String, DupeTableItem)
                    For Each item As SerializableDupeTableItem In items
                        table.Add(item.SourceEntryID, New DupeTableItem(item.Modified, item.Subject, item.ParentFolderEntryID, item.SourceEntryID, item.TargetEntryID))
                    Next
                    Return table
                Catch ex As Exception
                    IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess().ProcessName & " - Current Method: FolderClass.GetDupeTable" & vbCrLf & vbTab & ex.Message & vbCrLf & vbCrLf & vbCrLf)
                    Return New Dictionary(Of String, DupeTableItem)
                End Try
            End Using
        End If
        Return New Dictionary(Of String, DupeTableItem)
    End Function

    ''' <summary>
    ''' Returns Nothing for a folder without an EntryID. Otherwise the new collection is named from
    ''' two hex hashes: one of the lowercased display name and one of the entry ID text.
    ''' </summary>
    Public Function GetDupeTable(ByVal folder As Folder) As DupeItemCollection
        If folder.EntryID Is Nothing Then
            Return Nothing
        Else
            Dim newTable As IDictionary(Of String, DupeTableItem) = New DupeItemCollection(folder.DisplayName.ToLower().GetHashCode().ToString("X") & folder.EntryID.ToString().GetHashCode().ToString("X"))
            Dim storedTable As New Dictionary(Of String, DupeTableItem)
            Try
                storedTable = GetDupeTableFromFolder(folder)
            Catch ex As Exception
                Try
                    IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess().ProcessName & " - " & ex.Message & vbCrLf & Replace(ex.StackTrace, "Ellerix", "Application", 1, -1, CompareMethod.Text) & vbCrLf & vbCrLf)
                Catch
                End Try
            End Try
            ' If both tables hold an "id" row with the same TargetEntryID, the stored rows are not
            ' merged. In every other case, including when either side lacks "id", they are merged.
            If storedTable.ContainsKey("id") AndAlso newTable.ContainsKey("id") AndAlso newTable("id").TargetEntryID = storedTable("id").TargetEntryID Then
                Return CType(newTable, DupeItemCollection)
            Else
                MergeDupeTables(storedTable, newTable)
                Return CType(newTable, DupeItemCollection)
            End If
        End If
    End Function

    ''' <summary>
    ''' Adds only keys that are missing from mergeInto, so on a conflict the entry already in
    ''' mergeInto wins and the mergeFrom value is dropped.
    ''' </summary>
    Private Sub MergeDupeTables(ByVal mergeFrom As IDictionary(Of String, DupeTableItem), ByVal mergeInto As IDictionary(Of String, DupeTableItem))
        For Each key As String In mergeFrom.Keys
            If Not mergeInto.ContainsKey(key) Then
                mergeInto.Add(key, mergeFrom(key))
            End If
        Next
    End Sub

    Public Property CancelOperations As Boolean
        Get
            ' Each read appends a full stack trace to CancelMigrationLogging.txt, but only if that
            ' file already exists. Creating the file therefore turns on tracing of every
            ' cancellation check.
            If IO.File.Exists(My.Application.Info.DirectoryPath & "\CancelMigrationLogging.txt") Then
                IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\CancelMigrationLogging.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess().ProcessName & " - Migration cancellation check: " & CStr(_cancelOperations) & vbCrLf & (New StackTrace(True)).ToString() & vbCrLf & vbCrLf & vbCrLf)
            End If
            Return _cancelOperations
        End Get
        Set(ByVal value As Boolean)
            _cancelOperations = value
            ' Setting True logs the calling stack and raises MigrationCanceled, and does so again
            ' on every True assignment. Setting False only clears the flag.
            If value Then
                IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess().ProcessName & " - Current Method: MailboxMigration" & vbCrLf & vbTab & "The migration was canceled.  Stacktrace that caused the cancel is as follows: " & (New StackTrace(True)).ToString() & vbCrLf & vbCrLf & vbCrLf)
                DoStatusEvent(EventTypes.MigrationCanceled, "The migration was canceled.", True, New DictionaryEntry() {})
            End If
        End Set
    End Property

    Public Property UseROHProfileSource As Boolean
        Get
            Return _useRohProfileSource
        End Get
        Set(ByVal value As Boolean)
            ' Setting True replaces any earlier Outlook Anywhere settings with a new object.
            ' Setting False keeps the existing object but clears the flag.
            If value Then
                sourceROH = New Mapi.Net.Profiles.OutlookAnywereSettings
            End If
            _useRohProfileSource = value
        End Set
    End Property

    Public Property UseROHProfileTarget As Boolean
        Get
            Return _useRohProfileTarget
        End Get
        Set(ByVal value As Boolean)
            If value Then
                targetROH = New Mapi.Net.Profiles.OutlookAnywereSettings
            End If
            _useRohProfileTarget = value
        End Set
    End Property

    Public Sub New(ByVal IsOffice365 As Boolean, Optional ByVal CalledFromOtherThanMainThread As Boolean = False)
        itemPropNameForScripts.Add("PR_SUBJECT")
        itemPropNameForScripts.Add("PR_MESSAGE_CLASS")
        itemPropNameForScripts.Add("PR_LAST_MODIFICATION_TIME")
        ' Formats each tag as 0x plus eight hex digits, for example &H1A001EUI becomes
        ' "0x001A001E". Both the 001E and the 001F type suffix are listed so that either string
        ' form of a tag is found.
        itemPropNameForScripts.Add(String.Format("0x{0:X8}", &H37001EUI))
        itemPropNameForScripts.Add(String.Format("0x{0:X8}", &H37001FL))
        itemPropNameForScripts.Add(String.Format("0x{0:X8}", &H1A001EUI))
        itemPropNameForScripts.Add(String.Format("0x{0:X8}", &H1A001FUI))
        itemPropNameForScripts.Add(String.Format("0x{0:X8}", &H30080040UI))
        _isOffice365 = IsOffice365
        Mapi.NET.Utils.Utils.Initialize(True, False)
        classesToIgnore = CType(HelperClass.ObtainAppSetting("MessageClassesToIgnore", HelperClass.AppSettingType.StringArray, "Control", False, ""), String())
        Dim foldersToSkipSetting As Object = HelperClass.ObtainAppSetting("WellKnownFoldersToSkip", HelperClass.AppSettingType.StringArray, "Control", False, "")
        Dim foldersToSkip As New HashSet(Of Mapi.NET.Store.WellKnownFolderTypes)
        Dim settingsKey As Microsoft.Win32.RegistryKey
        ' Names that Enum.Parse rejects are skipped silently, including any that differ only in
        ' case. The HashSet drops repeated names.
        If TypeOf foldersToSkipSetting Is String() Then
            For Each folderName As String In CType(foldersToSkipSetting, String())
                Try
                    foldersToSkip.Add(CType([Enum].Parse(GetType(Mapi.NET.Store.WellKnownFolderTypes), folderName), Mapi.NET.Store.WellKnownFolderTypes))
                Catch ex As Exception
                End Try
            Next
            skipTheseWellKnownFolders = foldersToSkip.ToArray()
        End If
        threadedInstance = CalledFromOtherThanMainThread
        eventDataTable = System.Collections.Specialized.CollectionsUtil.CreateCaseInsensitiveHashtable()
        folderMap = New Dictionary(Of EntryID, EntryID)
        customFolderRestrictions = New Dictionary(Of String, FolderRestriction)
        settingsKey = HelperClass.GetRegistrySettingsKey(EnumAndConstant.ApplicationName(EnumAndConstant.GetOEMStatus), EnumAndConstant.ApplicationDisplayVersion, EnumAndConstant.CompnayName(EnumAndConstant.GetOEMStatus), "Control", False, "")
        If settingsKey IsNot Nothing Then
            ' CreateSubKey opens the FolderRestrictions subkey or creates it if missing. Each
            ' value name is stored lowercased, so lookups in customFolderRestrictions need
            ' lowercase keys.
            settingsKey = settingsKey.CreateSubKey("FolderRestrictions")
            If settingsKey IsNot Nothing Then
                For Each valueName As String In settingsKey.GetValueNames()
                    customFolderRestrictions.Add(valueName.ToLower(), New FolderRestriction(CStr(settingsKey.GetValue(valueName, "0,0"))))
                Next
            End If
        End If
        MessageClassIsAlwaysCopied("")
        dStatusEventDelegate = New StatusEventDelegate(AddressOf StatusEventDelegateHandler)
        ' Applies to the whole process. The runtime ignores the call and keeps the old limits if
        ' either value is below the processor count.
        ThreadPool.SetMaxThreads(25, 4)
        ' The timer is created stopped with a 1000 ms interval, and its Elapsed event is handled
        ' by bpsTimer_Elapsed through WithEvents.
        bpsTimer = New System.Timers.Timer(1000)
        bpsTimeOfLastSample = Now
        LoadProcessors()
        ' One processor that lists PostMessageCopy is enough to set the flag, so the loop stops at
        ' the first match.
        For Each processor As Global.Migration.IMessageProcessor In MessageProcessors.Values
            If Array.IndexOf(processor.MethodsToCall, Global.Migration.CallableMethods.PostMessageCopy) >= 0 Then
                MessageCopyProcessorRequiresTargetEID = True
                Exit For
            End If
        Next
        ' Negative settings are clamped to 0, so the tolerated failure count is never below zero.
        numMsgFailedBeforeMailboxFailure = CInt(HelperClass.ObtainAppSetting("maxMsgCpyFailuresTolerated", HelperClass.AppSettingType.Int, "Control", False, ""))
        If numMsgFailedBeforeMailboxFailure < 0 Then
            numMsgFailedBeforeMailboxFailure = 0
        End If
    End Sub

    Private Sub _DNSHijacker_Status(ByVal message As String) Handles _DNSHijacker.Status
        ' The flag is never reset here, so only the first status message from the DNS shim is
        ' reported for the life of this instance.
        If Not _hijackMessageAlreadyReported Then
            DoStatusEvent(EventTypes.Information, message, False, New DictionaryEntry() {})
            _hijackMessageAlreadyReported = True
        End If
    End Sub

    Private Sub AppendFolderDetailLog(ByVal msg As String)
        If Not IO.Directory.Exists(String.Format("{0}\Folder Detail Logs", Environment.GetFolderPath(Environment.SpecialFolder.Personal))) Then
            IO.Directory.CreateDirectory(String.Format("{0}\Folder Detail Logs", Environment.GetFolderPath(Environment.SpecialFolder.Personal)))
        End If
        ' The file goes under the user's Documents folder and is named after the mailbox owner
        ' with "DRYRUNUSER_" removed, so dry runs and real runs append to the same log. No line
        ' break is added to msg.
        IO.File.AppendAllText(String.Format("{0}\Folder Detail Logs\{1} - Folder Detail.log", Environment.GetFolderPath(Environment.SpecialFolder.Personal), sourceStore.MailboxOwnerName.Replace("DRYRUNUSER_", "")), msg)
    End Sub

    Private Sub bpsTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles bpsTimer.Elapsed
        ' Stopping the timer while the handler runs stops a slow report from overlapping the next
        ' tick.
        bpsTimer.Stop()
        ' Skipping when either counter is zero avoids dividing by zero ticks and avoids reporting
        ' an empty interval.
        If bpsTicks = 0 OrElse bpsTotalBytesCopied = 0 Then
            bpsTimer.Start()
            Exit Sub
        End If
        ' VB's / is floating division, so bpsTicks / 1000 / 1000 / 10 gives seconds without
        ' truncation. For example, 1,250,000 bytes over 10,000,000 ticks is 10,000,000 bits over 1
        ' second, or 10,000,000 bits/second. Reading CancelOperations here may also write a trace
        ' line every second.
        DoBitsPerSecondEvent("Approximate bits/second", CancelOperations, New DictionaryEntry() {New DictionaryEntry("bitspersecond", bpsTotalBytesCopied * 8L / (bpsTicks / 1000 / 1000 / 10))})
        bpsTicks = 0
        bpsTotalBytesCopied = 0
        bpsTimer.Start()
    End Sub

End Class
