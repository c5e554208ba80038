Imports Mapi.NET

Partial Public Class MailboxMigration

    ' Values are event IDs: 024 reports 9900 + value (027 reads 9905 mailbox totals, 9907 folder start,
    ' 9908 item copied, 9918 bits/second, 9919 copy totals) and 24 to 33 as errors.
    Public Enum EventTypes
        Information = 0
        DetailedInformation = 1
        Warning = 2
        SourceProfileCreated = 3
        TargetProfileCreated = 4
        SourceMailboxOpened = 5
        TargetMailboxOpened = 6
        FolderOpened = 7
        MessageCopied = 8
        SourceSessionCreated = 9
        TargetSessionCreated = 10
        SourceExchangeLoggedOn = 11
        TargetExchangeLoggedOn = 12
        MailboxPropertyCopied = 13
        CopyAssociatedMessage = 14
        SkippedMessageDueToFilter = 15
        SearchFolderMigration = 16
        FreeBusyMigration = 17
        BitsPerSecond = 18
        ActionComplete = 19
        RuleMigration = 20
        ''' <summary>
        ''' CopyMessages never raises this; EnumerateFolders raises it once, after it has walked the
        ''' subfolders of the folder whose EntryID equals SourceIPMSubtreeEntryID.
        ''' </summary>
        FolderCopyCompletionInformationEvent = 21
        InternalInformationEvent = 22
        ItemCopyError = 23
        [Error] = 24
        MailboxLimitReached = 25
        MigrationCanceled = 26
        NoItemCopyError = 27
        CalendarItemInvalidDataError = 28
    End Enum

    Public Enum Focus
        Source
        Target
    End Enum

    ' Values of PR_ROH_PROXY_AUTH_SCHEME.
    Public Enum ROHAuthMode
        Basic = 1
        NTLM = 2
        Negotiate = &H10
    End Enum

    ''' <summary>
    ''' Because CancelFurtherOperations is ByRef, a handler can set it to stop further work, and the
    ''' raiser sees the new value once the handler returns.
    ''' </summary>
    Public Delegate Sub StatusEventEventHandler(ByVal EventType As EventTypes, ByVal EventMessage As String, ByVal EventData As Hashtable, ByRef CancelFurtherOperations As Boolean)
    Public Delegate Sub OperationExceptionEventHandler(ByVal Result As OperationResult, ByRef CancelOperation As Boolean)
    Public Delegate Sub CreatedSourceMailboxFolderHashEventHandler(ByVal folderPattern As String, ByVal sourceMailboxDN As String, ByRef cancel As Boolean)
    ''' <summary>
    ''' This private form has no cancel flag, so a handler called through it cannot stop the
    ''' operation.
    ''' </summary>
    Private Delegate Sub StatusEventDelegate(ByVal EventType As EventTypes, ByVal EventMessage As String, ByVal EventData As Hashtable)

    ''' <summary>
    ''' Failures come back as an unsuccessful OperationResult that carries the exception; nothing is
    ''' thrown. If opening fails, Folder is never assigned and keeps the value the caller passed in.
    ''' </summary>
    Private Function GetIPMSubtree(ByVal Store As Store, ByRef Folder As Folder) As OperationResult
        Try
            Folder = Store.GetIPMSubtreeFolder(Flags.StoreOpenEntryFlags.BestAccess Or Flags.StoreOpenEntryFlags.Modify)
            Return New OperationResult(True, "GetIPMSubtree", String.Format("Opened the IPM subtree of {0}", Store.DisplayName))
        Catch ex As Exception
            Return New OperationResult(False, "GetIPMSubtree", String.Format("Could not open the IPM subtree of {0}", Store.DisplayName), ex)
        End Try
    End Function

    ''' <summary>
    ''' Copies the messages of one folder whose last modification lies in LowerDate..UpperDate
    ''' (Date.MinValue leaves that end open). Filters, dupe table and processors decide per message.
    ''' </summary>
    Private Function CopyMessages(ByVal SourceFolder As Folder, ByVal TargetFolder As Folder, ByVal LowerDate As Date, ByVal UpperDate As Date, Optional ByVal RecentOnly As Boolean = False) As OperationResult
        ' Both folders are registered in Metrics before any message is read. FinalMetrics and the
        ' folder log line run only on the normal exit, so the early returns below skip them.
        Dim sourceFolderMetrics = Metrics.Current.AddSource(SourceFolder.EntryID.ToString, SourceFolder.DisplayName)
        Dim targetFolderMetrics = Metrics.Current.AddTarget(TargetFolder.EntryID.ToString, TargetFolder.DisplayName)
        Dim restriction As FolderRestriction = Nothing
        ' Restrictions are keyed by the lower-cased display name. When no key matches, restriction
        ' stays Nothing and the folder has no extra restriction.
        customFolderRestrictions.TryGetValue(SourceFolder.DisplayName.ToLower(), restriction)
        DoStatusEvent(EventTypes.FolderOpened, "Current Folder is: " & SourceFolder.DisplayName, CancelOperations, New DictionaryEntry("messagecount", SourceFolder.ContentCount), New DictionaryEntry("foldersize", SourceFolder.Size))
        bpsTimer.Start()
        ' There is one dupe table per target folder. Using disposes it on every exit, including
        ' the early Returns inside the loop.
        Using dupes = GetDupeTable(TargetFolder)
            ' Each row is reopened as a full Message and disposed at the end of its iteration, so
            ' only one message is open at a time.
            For Each row As Wrappers.MessageRow In SourceFolder.IterateContents()
                If CancelOperations Then Exit For
                Using msg As Message = SourceFolder.ItemFromID(row.EntryID, Flags.ContainerOpenEntryFlags.BestAccess)
                    Dim cls As String = msg.MessageClass
                    Dim modified As Date = msg.LastModificationTime
                    ' Classes for which MessageClassIsAlwaysCopied is true bypass every other
                    ' test, including the date window and the folder restriction. Otherwise all
                    ' tests must pass. Class lists compare without regard to case, and both date
                    ' bounds are inclusive. For example, "IPM.Note" is skipped when
                    ' classesToIgnore holds "ipm.note".
                    Dim allowed As Boolean = MessageClassIsAlwaysCopied(cls) OrElse
                        (CopyDefaultMessageTypes AndAlso
                         (classesToIgnore Is Nothing OrElse Not classesToIgnore.Contains(cls, StringComparer.OrdinalIgnoreCase)) AndAlso
                         (Not CopySpecificMessageTypesOnly OrElse (OnlyCopyMessagesOfTheseTypes IsNot Nothing AndAlso OnlyCopyMessagesOfTheseTypes.Contains(cls, StringComparer.OrdinalIgnoreCase))) AndAlso
                         (LowerDate = Date.MinValue OrElse modified >= LowerDate) AndAlso (UpperDate = Date.MinValue OrElse modified <= UpperDate) AndAlso
                         (restriction Is Nothing OrElse restriction.Allows(msg)))
                    ' Only processors that list AllowCopy in MethodsToCall are asked. Once allowed
                    ' is False, later processors are not called. A processor can veto a message
                    ' that passed the filters but can never re-admit one that failed them.
                    For Each p In MessageProcessors.Values
                        If allowed AndAlso Array.IndexOf(p.MethodsToCall, Global.Migration.CallableMethods.AllowCopy) >= 0 Then allowed = p.AllowCopy(SourceFolder, msg)
                    Next
                    ' Filter skips and previous-copy skips go to different folder counters but
                    ' share msgCopySkipCounter.
                    If Not allowed Then
                        sourceFolderMetrics.IncrementFilterSkipCount()
                        msgCopySkipCounter += 1
                        Continue For
                    End If
                    If Not DupeCheckAllowCopy(dupes, msg, TargetFolder) Then
                        sourceFolderMetrics.IncrementPreviousCopyCount()
                        msgCopySkipCounter += 1
                        Continue For
                    End If
                    ' The check runs before the copy, and a MaxSizeBeforeFailure of 0 turns it
                    ' off. For example, with a limit of 1000, a current size of 950 and a message
                    ' of 60, the sum is 1010 > 1000, so the rest of the folder is abandoned. A sum
                    ' exactly equal to the limit still copies.
                    If TargetMailbox IsNot Nothing AndAlso TargetMailbox.MaxSizeBeforeFailure > 0 AndAlso TargetMailboxSize + msg.MessageSize > TargetMailbox.MaxSizeBeforeFailure Then
                        Return New OperationResult(False, "CopyMessages", "CopyMessages: Mailbox Limit Reached")
                    End If
                    ' The timing covers only the copy and its bookkeeping, and only for messages
                    ' that succeed, so bpsTicks excludes skipped and failed messages.
                    Dim started As Date = Now
                    Try
                        ' One EntryID goes in, so First.Value is that message's new EntryID in the
                        ' target. A Nothing result is turned into a MAPI not-found exception so
                        ' that it takes the failure path below.
                        Dim newID As EntryID = SourceFolder.CopyItemsWithVerification(New EntryID() {msg.EntryID}, TargetFolder, True).First.Value
                        If newID Is Nothing Then Throw New MapiException("The copied message was not found in the target folder", Enums.Mapi_Error.MAPI_E_NOT_FOUND)
                        ' The dupe row is written only after a verified copy. It goes through the
                        ' Item setter to Add, which upserts by the item's SourceEntryID, the same
                        ' string used as the key here.
                        dupes(msg.EntryID.ToString) = New DupeTableItem(modified, msg.Subject, SourceFolder.EntryID.ToString, msg.EntryID.ToString, newID)
                        msgCopySuccessCounter += 1
                        sourceFolderMetrics.IncrementCopyCount()
                        sourceFolderMetrics.IncrementCopySize(msg.MessageSize)
                        TotalBytesCopied += CULng(msg.MessageSize)
                        bpsTotalBytesCopied += CULng(msg.MessageSize)
                        bpsTicks += (Now - started).Ticks
                        DoStatusEvent(EventTypes.MessageCopied, String.Format("Copied: {0}", msg.Subject), CancelOperations, New DictionaryEntry("messagesize", msg.MessageSize), New DictionaryEntry("messageclass", cls))
                    Catch ex As Exception
                        ' A failed message is counted and reported but gets no dupe row.
                        msgCopyFailedCounter += 1
                        sourceFolderMetrics.IncrementFailCount()
                        DoStatusEvent(EventTypes.ItemCopyError, String.Format("Failed to copy the message '{0}' in folder {1}: {2}", msg.Subject, SourceFolder.DisplayName, ex.Message), CancelOperations, New DictionaryEntry("messagesubject", msg.Subject), New DictionaryEntry("messageclass", cls))
                        ' msgCopyFailedCounter is not reset in this method, so the threshold
                        ' counts failures across folders, and a value of 0 turns it off. For
                        ' example, with a threshold of 5, the fifth failure ends the folder with a
                        ' failed result.
                        If numMsgFailedBeforeMailboxFailure > 0 AndAlso msgCopyFailedCounter >= numMsgFailedBeforeMailboxFailure Then
                            Return New OperationResult(False, "CopyMessages", String.Format("CopyMessages: {0} messages failed to copy", msgCopyFailedCounter), ex)
                        End If
                    End Try
                End Using
            Next
        End Using
        ' A cancel leaves the loop through Exit For and still reaches this point, so a canceled
        ' folder returns a successful result.
        sourceFolderMetrics.FinalMetrics(SourceFolder.ContentCount, SourceFolder.Size)
        targetFolderMetrics.FinalMetrics(TargetFolder.ContentCount, TargetFolder.Size)
        ' "skipped" adds the filter skips and the previously copied skips together.
        WriteFolderDetailLog(String.Format("{0}: {1} copied, {2} skipped, {3} failed", SourceFolder.DisplayName, sourceFolderMetrics.CopyCount, sourceFolderMetrics.FilterSkipCount + sourceFolderMetrics.PreviouslyCopiedCount, sourceFolderMetrics.FailCount))
        Return New OperationResult(True, "CopyMessages", String.Format("Copied the messages of {0}", SourceFolder.DisplayName))
    End Function

    ''' <summary>
    ''' Walks the subfolders of SourceFolder: well-known folders map to the target's folder of the same
    ''' kind, others are opened or created by name; then delegates, associated items and messages are
    ''' copied and the walk goes down.
    ''' </summary>
    Private Function EnumerateFolders(ByVal SourceFolder As Folder, ByVal TargetFolder As Folder, ByVal LowerDate As Date, ByVal UpperDate As Date) As OperationResult
        ' result starts as successful. The first failing child ends the walk at the next
        ' iteration, and that failure is returned.
        Dim result As New OperationResult(True, "EnumerateFolders", String.Format("Copied the subfolders of {0}", SourceFolder.DisplayName))
        For Each child As Folder In SourceFolder.Subfolders
            Using child
                ' The checks sit inside Using child, so a child that ends the loop is still
                ' disposed.
                If CancelOperations OrElse Not result.Success Then Exit For
                ' A skipped well-known folder is passed over together with its whole subtree.
                If child.IsWellKnownFolder AndAlso skipTheseWellKnownFolders IsNot Nothing AndAlso skipTheseWellKnownFolders.Contains(child.WellKnownType) Then Continue For
                Try
                    ' A well-known folder maps to the target's folder of the same kind, wherever
                    ' it sits. Any other folder is created under TargetFolder with OpenIfExists,
                    ' so a rerun reuses the folder it created before.
                    Using target As Folder = If(child.IsWellKnownFolder,
                                                targetStore.WellKnownFolder(child.WellKnownType, Flags.StoreOpenEntryFlags.BestAccess Or Flags.StoreOpenEntryFlags.Modify),
                                                TargetFolder.NewFolder(child.DisplayName, Flags.CreateFolderFlags.OpenIfExists, child.ContainerClass))
                        folderMap(child.EntryID) = target.EntryID
                        _currentFolderStructure.Set(child.EntryID, Now, child.ParentEntryID, target.EntryID)
                        Metrics.Current.AddSource(child.EntryID.ToString, child.DisplayName, SourceFolder.EntryID.ToString).InitMetrics(child.ContentCount, child.ContentCount, child.Size)
                        Metrics.Current.AddTarget(target.EntryID.ToString, target.DisplayName, TargetFolder.EntryID.ToString).InitMetrics(target.ContentCount, target.Size)
                        CopyFolderProperties(child, target)
                        ' A missing registry key or value reads as False, so delegates are
                        ' persisted unless SuppressDelegatePersistence is set, this is a backfill
                        ' pass, or the migration is same-forest.
                        If Not IsBackfillPass AndAlso Not IsSameForestMigration AndAlso Not CBool(Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\Ellerix\Mailbox Migration Manager 6.7\Control", "SuppressDelegatePersistence", False)) Then
                            PersistDelegatesOnFolder(child, sourceSession, target, targetSession)
                        End If
                        If Not IsBackfillPass AndAlso DoAssociatedMessageCopy Then CopyAssociatedMessages(child, target)
                        ' With DoMessageCopy off, result keeps its success and the walk still goes
                        ' down.
                        If DoMessageCopy Then result = CopyMessages(child, target, LowerDate, UpperDate)
                        ' The walk is depth-first, and a subtree is entered only after its own
                        ' folder copied cleanly.
                        If result.Success Then result = EnumerateFolders(child, target, LowerDate, UpperDate)
                    End Using
                Catch ex As Exception
                    ' An exception opening or creating the target folder becomes a failed result
                    ' instead of propagating, and the walk stops at the next child.
                    result = New OperationResult(False, "EnumerateFolders", String.Format("Failed to copy the folder {0}: {1}", child.DisplayName, ex.Message), ex)
                End Try
            End Using
        Next
        ' Only the call at the IPM subtree level raises the completion event, so a walk started
        ' lower down never raises it.
        If SourceFolder.EntryID.ToString = SourceIPMSubtreeEntryID Then
            DoStatusEvent(EventTypes.FolderCopyCompletionInformationEvent, "Folder copy completed", CancelOperations)
        End If
        Return result
    End Function

    Partial Public Class DupeItemCollection

        Default Public Property Item(key As String) As DupeTableItem Implements IDictionary(Of String, DupeTableItem).Item
            Get
                ' "id" in any casing is built on the fly from LastUpdateID. Format "N" gives 32
                ' hex digits, which Guid.Parse in Add accepts, so reading "id" and adding it back
                ' leaves LastUpdateID unchanged.
                If key.Equals("id", StringComparison.OrdinalIgnoreCase) Then Return New DupeTableItem(Date.MinValue, "", "", "id", store.GetSetting(Of Guid)("LastUpdateID").ToString("N"))
                ' Keys are source EntryID strings, looked up through the SourceEntryID index.
                Dim v = dupeTable.FindObject("SourceEntryID", key)
                If v Is Nothing Then Throw New KeyNotFoundException(key)
                Return v
            End Get
            Set(value As DupeTableItem)
                ' Assigning "id" sets LastUpdateID. Any other assignment upserts by
                ' value.SourceEntryID, so the key given here is not stored.
                Add(key, value)
            End Set
        End Property

        Public Function ContainsKey(key As String) As Boolean Implements IDictionary(Of String, DupeTableItem).ContainsKey
            ' "id" counts as present even though it has no row.
            Return key.Equals("id", StringComparison.OrdinalIgnoreCase) OrElse dupeTable.ObjectExists("SourceEntryID", key)
        End Function

        Public Function Remove(key As String) As Boolean Implements IDictionary(Of String, DupeTableItem).Remove
            ' An ID of 0 or less means no row matched, so False is returned without touching the
            ' table.
            Dim id = dupeTable.FindObjectID("SourceEntryID", key)
            Return id > 0 AndAlso dupeTable.Remove(id)
        End Function

        Public Function TryGetValue(key As String, ByRef value As DupeTableItem) As Boolean Implements IDictionary(Of String, DupeTableItem).TryGetValue
            ' This takes two lookups, and Item throws KeyNotFoundException only when the row
            ' vanishes between them.
            If Not ContainsKey(key) Then Return False
            value = Item(key)
            Return True
        End Function

        Public ReadOnly Property Keys As ICollection(Of String) Implements IDictionary(Of String, DupeTableItem).Keys
            Get
                ' The list is built by enumeration and includes "id", so Keys.Count is always one
                ' more than Count. For example, 3 stored rows give 4 keys.
                Return Me.Select(Function(kv) kv.Key).ToList()
            End Get
        End Property

        Public ReadOnly Property Values As ICollection(Of DupeTableItem) Implements IDictionary(Of String, DupeTableItem).Values
            Get
                Return Me.Select(Function(kv) kv.Value).ToList()
            End Get
        End Property

        ' The "id" entry (LastUpdateID) comes first, then one entry per stored row.
        Public Iterator Function GetEnumerator() As IEnumerator(Of KeyValuePair(Of String, DupeTableItem)) Implements IEnumerable(Of KeyValuePair(Of String, DupeTableItem)).GetEnumerator
            ' LastUpdateID is read again on each enumeration, so it reflects any Add made earlier
            ' through this instance.
            Yield New KeyValuePair(Of String, DupeTableItem)("id", Item("id"))
            For Each row In dupeTable.Iterate()
                ' Each pair's key is the row's own SourceEntryID.
                Yield New KeyValuePair(Of String, DupeTableItem)(row.Item2.SourceEntryID, row.Item2)
            Next
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

End Class
