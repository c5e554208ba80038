' Runs one mailbox migration from a source MAPI store to a target store. It checks for cancel and
' logon, opens both stores and their IPM subtrees, and lets optional scripts inspect each store.
' It records owner and root-folder IDs in class fields and builds a fingerprint of the source's
' standard folder names. It then initialises the message processors, copies the out-of-office
' state, delegates and associated items, copies the root's messages and walks its subfolders, and
' finishes with the deferred new-message, delegate-options and rules steps. Each step is gated on
' the shared OperationResult and on CancelOperations, so the first failure or cancel skips the
' rest, while the outer Finally turns the outcome into an error event or completion status and the
' final result.
Imports ImSOnlineProxy
Imports Restrictions = Mapi.NET.Restrictions
Imports EIDS = Mapi.NET.EIDs
Imports System.Threading
Imports System.IO
Imports Microsoft.Win32.SafeHandles
Imports Microsoft.Win32
Imports Microsoft.VisualBasic.FileIO
Imports Ellerix.TORRADORCommon

Partial Public Class MailboxMigration
    Implements IDisposable

    ''' <summary>
    ''' Migrates Source into Target and returns the final OperationResult. It needs loggedOn set
    ''' beforehand; otherwise it returns a failure carrying a NotLoggedOnException. LowerDate and
    ''' UpperDate bound the messages handed to CopyMessages and EnumerateFolders. DoMessages gates
    ''' root and deferred message copying, and DoAssociatedMessages gates associated items and
    ''' rules. SkipWellKnownFolders is only stored in a field here. A run that is cancelled at any
    ''' point returns "The migration was canceled".
    ''' </summary>
    Public Function MigrateNow(ByVal Source As Mailbox, ByVal Target As Mailbox, ByVal LowerDate As Date, _
                               ByVal UpperDate As Date, ByVal DoMessages As Boolean, ByVal DoAssociatedMessages As Boolean,
                               ParamArray SkipWellKnownFolders() As Integer) As OperationResult

        Dim OperationResult As OperationResult
        Try

            ' The arguments go into class fields so other members of this class can read them.
            ' newMessagesToCopy is also replaced with an empty list on every call, so no entries
            ' carry over from an earlier call.
            _sourceMailbox = Source
            _targetMailbox = Target
            _doMessageCopy = DoMessages
            _doAssociatedMessageCopy = DoAssociatedMessages
            skipTheseWellKnownFolders = SkipWellKnownFolders

            'Create new array of KeyValuePairs to contain the EIDs of new messages
            'that have not been properly processed.
            newMessagesToCopy = New List(Of KeyValuePair(Of Mapi.NET.EntryID, Mapi.NET.EntryID))

            ' Both early checks assign a failed result and leave by Exit Try, which still runs the
            ' Finally. There the cancel case becomes the canceled result, while the not-logged-on
            ' case carries an exception and so raises the error event.
            If Me.CancelOperations Then
                OperationResult = New OperationResult(False, "MigrateNow", "The operations has been canceled.", Nothing)
                Exit Try
            End If

            If Not loggedOn Then
                OperationResult = New OperationResult(False, "MigrateNow", "Cannot migrate until MAPI has been logged on", New NotLoggedOnException("Not Logged On To MAPI"))
                Exit Try
            End If

            'Open the source store
            OperationResult = GetMailboxStore(sourceSession, Source, sourceStore, Not SourceIsOffice365)
            RaiseErrorEvent(OperationResult)

            If OperationResult.Success Then
                SourceMailboxEntryID = sourceStore.EntryID

                ' This optional hook runs only when a script engine is attached and its
                ' OpenSourceMailboxStore script exists and is enabled. It never changes
                ' OperationResult, so a failing script does not stop the migration.
                If Not (ScriptEngine Is Nothing) Then
                    Dim scriptInfo As Ellerix.CommonClasses.Scripting.OneOffEventScript = Me.ScriptEngine.Script("OpenSourceMailboxStore")
                    If Not (scriptInfo Is Nothing) AndAlso scriptInfo.EventEnabled Then
                        Dim srcStoreInfo As New ScriptRunnerMapiUtils.EllerixScripting.MapiStoreUtils(sourceStore)
                        ' Each variable the script declares under one of these names is filled in.
                        For Each vItem In scriptInfo.AppVariables
                            ' Lowering the name makes the match case-insensitive, so a variable
                            ' called MbxInfo is filled too. Variables with any other name are left
                            ' as the script set them.
                            Select Case vItem.Name.ToLower
                                Case "mbxinfo"
                                    'Create a hashtable to hold all the items in the mailbox info
                                    Dim propInfo As New Hashtable(StringComparer.OrdinalIgnoreCase)
                                    ' Each store property becomes entries in a case-insensitive
                                    ' table keyed by the tag, written as 0x plus eight upper-case
                                    ' hex digits, and by every alternate name the tag carries.
                                    ' Property types not listed below are left out.
                                    For Each pVal As Mapi.NET.Wrappers.PropValue In sourceStore
                                        Select Case pVal.PropTag.Type
                                            ' A string value is stored under its own tag and under
                                            ' the tag plus one. PT_STRING8 and PT_UNICODE differ
                                            ' by one in MAPI, so a script can ask for either form.
                                            ' For example, &H37001E gives the keys 0x0037001E and
                                            ' 0x0037001F.
                                            Case Mapi.NET.Enums.PROP_TYPE.PT_STRING8
                                                propInfo(String.Format("0x{0:X8}", CUInt(pVal.PropTag.ID))) = pVal.Value
                                                propInfo(String.Format("0x{0:X8}", pVal.PropTag.ID + 1)) = pVal.Value
                                                For Each s In pVal.PropTag.AlternateNames
                                                    propInfo(s) = pVal.Value
                                                Next

                                            ' This mirrors the case above by subtracting one, so
                                            ' &H37001F is also found under 0x0037001E. If a store
                                            ' held both forms, whichever the enumeration yields
                                            ' later overwrites the shared keys.
                                            Case Mapi.NET.Enums.PROP_TYPE.PT_UNICODE
                                                propInfo(String.Format("0x{0:X8}", CUInt(pVal.PropTag.ID))) = pVal.Value
                                                propInfo(String.Format("0x{0:X8}", pVal.PropTag.ID - 1)) = pVal.Value
                                                For Each s In pVal.PropTag.AlternateNames
                                                    propInfo(s) = pVal.Value
                                                Next

                                            ' Numeric, Boolean and time values have no second
                                            ' string form, so they get only their own hex key and
                                            ' alternate names.
                                            Case Mapi.NET.Enums.PROP_TYPE.PT_I2, Mapi.NET.Enums.PROP_TYPE.PT_LONG, Mapi.NET.Enums.PROP_TYPE.PT_BOOLEAN, Mapi.NET.Enums.PROP_TYPE.PT_I8,
                                                Mapi.NET.Enums.PROP_TYPE.PT_SYSTIME
                                                propInfo(String.Format("0x{0:X8}", CUInt(pVal.PropTag.ID))) = pVal.Value
                                                For Each s In pVal.PropTag.AlternateNames
                                                    propInfo(s) = pVal.Value
                                                Next

                                        End Select
                                    Next
                                    vItem.Value = propInfo

                                Case "mbxutils"
                                    ' Every mbxutils variable receives the single wrapper built
                                    ' before the loop around the open source store.
                                    vItem.Value = srcStoreInfo

                                ' Friendly names are listed alongside their hex tags, and both the
                                ' 001E and 001F forms of each string tag are included, so a script
                                ' can match any spelling.
                                Case "itempropnames"
                                    Dim propInfo As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
                                    propInfo.Add("PR_SUBJECT")
                                    propInfo.Add("PR_MESSAGE_CLASS")
                                    propInfo.Add("PR_LAST_MODIFICATION_TIME")
                                    propInfo.Add(String.Format("0x{0:X8}", &H37001EUI)) 'PR_SUBJECT
                                    propInfo.Add(String.Format("0x{0:X8}", &H37001FL)) 'PR_SUBJECT
                                    propInfo.Add(String.Format("0x{0:X8}", &H1A001EUI)) 'PR_MESSAGE_CLASS
                                    propInfo.Add(String.Format("0x{0:X8}", &H1A001FUI)) 'PR_MESSAGE_CLASS
                                    propInfo.Add(String.Format("0x{0:X8}", &H30080040UI)) 'PR_LAST_MODIFICATION_TIME

                                    vItem.Value = propInfo
                                    ' The set is also kept in itemPropNameForScripts for other
                                    ' members of the class. Only the source hook assigns it, so
                                    ' the field keeps its earlier value when no script declares
                                    ' this variable.
                                    itemPropNameForScripts = propInfo

                            End Select


                        Next

                        ' A script error is only appended, with the full exception text, to
                        ' ScriptErrors.txt beside the executable, and the migration carries on.
                        Try
                            scriptInfo.Run()
                        Catch ex As Exception
                            File.AppendAllText(String.Format("{0}\ScriptErrors.txt", My.Application.Info.DirectoryPath), _
                                                   String.Format("{0:s}:: {1} - {2}{3}{4}{5}", Now, Process.GetCurrentProcess().ProcessName, _
                                                   ex.ToString, vbCrLf, vbCrLf, vbCrLf))
                        End Try

                    End If

                End If

            End If

            ' Reads UsedThreadedEventsForMessageTracking from the application's Control key. A
            ' missing value defaults to 1, which CBool turns into True. The flag and the current
            ' result are passed to EnableNewMessageTracking, even when the source store failed to
            ' open.
            Using AppVersionKey As Microsoft.Win32.RegistryKey = HelperClass.GetRegistrySettingsKey(EnumAndConstant.ApplicationName, _
                                EnumAndConstant.ApplicationDisplayVersion, EnumAndConstant.CompnayName, "Control", _
                                False)

                Me.EnableNewMessageTracking(OperationResult, _
                                            CBool(AppVersionKey.GetValue("UsedThreadedEventsForMessageTracking", 1)))

            End Using

            ' This test relies on OperationResult converting to Boolean. A failed source open
            ' jumps to label_exit, passing through the Finally.
            If OperationResult Then

                ' The subtree opened here only supplies the size, expanded item count and creation
                ' time for the SourceMailboxOpened event, and it is disposed straight afterwards.
                Using ipmSubtree = sourceStore.WellKnonwFolder(Mapi.NET.Store.WellKnownFolderTypes.ipm_subtree)
                    DoStatusEvent(MailboxMigration.EventTypes.SourceMailboxOpened, OperationResult.ResultMessage, CancelOperations, New System.Collections.DictionaryEntry("mailboxsize", ipmSubtree.SubtreeSize), New System.Collections.DictionaryEntry("messagecount", ipmSubtree.ExpandedContentCount), New System.Collections.DictionaryEntry("createddate", ipmSubtree.CreationTime))
                End Using

            Else
                GoTo label_exit
            End If

            ' Cancellation is polled between each group of steps. The GoTo leaves the Try, so the
            ' Finally still builds the canceled result.
            If Me.CancelOperations Then
                GoTo label_exit
            End If

            ' An exception while reading the owner or root-folder IDs becomes a failed result that
            ' carries the exception. That blocks every later Success-gated step and makes the
            ' Finally raise the error event, while the ID fields keep whatever they held before.
            Try
                'Get and set the source mailbox store's owner entryid
                If Not Me.CancelOperations AndAlso OperationResult.Success Then
                    sourceMailboxOwnerEntryID = sourceStore.MailboxOwnerEntryID
                End If

                'Get the source folder's EntryID
                If Not Me.CancelOperations AndAlso OperationResult.Success Then
                    SourceIPMSubtreeEntryID = sourceStore.GetWellknownFolderID(Mapi.NET.Store.WellKnownFolderTypes.ipm_subtree)
                End If

            Catch ex As Exception
                OperationResult = New OperationResult(False, "GetSourceMailboxOwnerEntryID", "Failed to get the source mailbox's Owner EntryID", ex)
            End Try

            If Me.CancelOperations Then
                GoTo label_exit
            End If

            ' This is skipped when the block above already failed, so the first error is the one
            ' reported.
            Try
                'Get and set the source mailbox store's owner display name
                If Not Me.CancelOperations AndAlso OperationResult.Success Then
                    sourceMailboxOwnerDisplayName = sourceStore.MailboxOwnerName
                End If

            Catch ex As Exception
                OperationResult = New OperationResult(False, "GetSourceMailboxOwnerDisplayName", "Failed to get the source mailbox's Owner Display Name", ex)
            End Try

            ' The target store is opened only when every source step succeeded, and
            ' GetMailboxStore fills targetStore the same way it filled sourceStore.
            If Not Me.CancelOperations AndAlso OperationResult.Success Then
                'Open the target store
                OperationResult = GetMailboxStore(targetSession, Target, targetStore, Not TargetIsOffice365)
                RaiseErrorEvent(OperationResult)
            End If

            If OperationResult.Success Then
                DoStatusEvent(MailboxMigration.EventTypes.TargetMailboxOpened, OperationResult.ResultMessage, CancelOperations, New System.Collections.DictionaryEntry("mailboxsize", targetStore.StoreSize), New System.Collections.DictionaryEntry("messagecount", targetStore.ContentCount))

                ' The target hook works like the source one but offers only mbxinfo and mbxutils.
                ' Its log entry keeps only the exception message, not the full exception text.
                If Not (ScriptEngine Is Nothing) Then
                    Dim scriptInfo As Ellerix.CommonClasses.Scripting.OneOffEventScript = Me.ScriptEngine.Script("OpenTargetMailboxStore")
                    If Not (scriptInfo Is Nothing) AndAlso scriptInfo.EventEnabled Then
                        For Each vItem In scriptInfo.AppVariables

                            Select Case vItem.Name.ToLower
                                Case "mbxinfo"
                                    'Create a hashtable to hold all the items in the mailbox info
                                    Dim propInfo As New Hashtable(StringComparer.OrdinalIgnoreCase)
                                    For Each pVal As Mapi.NET.Wrappers.PropValue In targetStore
                                        Select Case pVal.PropTag.Type
                                            Case Mapi.NET.Enums.PROP_TYPE.PT_STRING8
                                                propInfo(String.Format("0x{0:X8}", CUInt(pVal.PropTag.ID))) = pVal.Value
                                                propInfo(String.Format("0x{0:X8}", pVal.PropTag.ID + 1)) = pVal.Value
                                                For Each s In pVal.PropTag.AlternateNames
                                                    propInfo(s) = pVal.Value
                                                Next

                                            Case Mapi.NET.Enums.PROP_TYPE.PT_UNICODE
                                                propInfo(String.Format("0x{0:X8}", CUInt(pVal.PropTag.ID))) = pVal.Value
                                                propInfo(String.Format("0x{0:X8}", pVal.PropTag.ID - 1)) = pVal.Value
                                                For Each s In pVal.PropTag.AlternateNames
                                                    propInfo(s) = pVal.Value
                                                Next

                                            Case Mapi.NET.Enums.PROP_TYPE.PT_I2, Mapi.NET.Enums.PROP_TYPE.PT_LONG, Mapi.NET.Enums.PROP_TYPE.PT_BOOLEAN, Mapi.NET.Enums.PROP_TYPE.PT_I8,
                                                Mapi.NET.Enums.PROP_TYPE.PT_SYSTIME
                                                propInfo(String.Format("0x{0:X8}", CUInt(pVal.PropTag.ID))) = pVal.Value
                                                For Each s In pVal.PropTag.AlternateNames
                                                    propInfo(s) = pVal.Value
                                                Next

                                        End Select
                                    Next
                                    vItem.Value = propInfo

                                Case "mbxutils"
                                    Dim trgStoreInfo As New ScriptRunnerMapiUtils.EllerixScripting.MapiStoreUtils(targetStore)
                                    vItem.Value = trgStoreInfo


                            End Select


                        Next

                        Try
                            scriptInfo.Run()
                        Catch ex As Exception
                            File.AppendAllText(String.Format("{0}\ScriptErrors.txt", My.Application.Info.DirectoryPath), _
                                                   String.Format("{0:s}:: {1} - {2}{3}{4}{5}", Now, Process.GetCurrentProcess().ProcessName, _
                                                   ex.Message, vbCrLf, vbCrLf, vbCrLf))
                        End Try


                    End If

                End If

            End If

            'Set the target mailbox store's EntryID
            If OperationResult.Success Then
                TargetMailboxEntryID = targetStore.EntryID
            End If

            ' DelegateCache is replaced only on an uncancelled, successful run; otherwise it keeps
            ' any earlier value.
            If OperationResult.Success AndAlso Not Me.CancelOperations Then
                DelegateCache = New DelegateCacheManager(targetStore)
            End If

            If Me.CancelOperations Then
                GoTo label_exit
            End If

            Try
                'Get and set the target mailbox store's owner entryid
                If Not Me.CancelOperations AndAlso OperationResult.Success Then
                    targetMailboxOwnerEntryID = targetStore.MailboxOwnerEntryID
                End If

                'Get the target folder's EntryID
                If Not Me.CancelOperations AndAlso OperationResult.Success Then
                    TargetIPMSubTreeEntryID = targetStore.GetWellknownFolderID(Mapi.NET.Store.WellKnownFolderTypes.ipm_subtree)
                End If

            Catch ex As Exception
                OperationResult = New OperationResult(False, "GetTargetMailboxOwnerEntryID", "Failed to get the target mailbox's Owner EntryID", ex)
            End Try

            If Me.CancelOperations Then
                GoTo label_exit
            End If

            Try
                'Get and set the target mailbox store's owner display name
                If Not Me.CancelOperations AndAlso OperationResult.Success Then
                    targetMailboxOwnerDisplayName = targetStore.MailboxOwnerName
                End If

            Catch ex As Exception
                OperationResult = New OperationResult(False, "GetTargetMailboxOwnerDisplayName", "Failed to get the target mailbox's Owner Display Name", ex)
            End Try

            ' The source and target IPM subtrees are opened into fields that the copy block below
            ' uses and disposes. Each FolderOpened event reports the folder's own counts, expanded
            ' counts and size.
            If Not Me.CancelOperations AndAlso OperationResult.Success Then
                'Open the source IPM_Subtree folder
                OperationResult = GetIPMSubtree(sourceStore, sourceIPMSubTree)
                RaiseErrorEvent(OperationResult)
            End If

            If OperationResult Then
                DoStatusEvent(MailboxMigration.EventTypes.FolderOpened, OperationResult.ResultMessage, CancelOperations, _
                              New System.Collections.DictionaryEntry("totalfoldercount", sourceIPMSubTree.ExpandedSubfolderCount), _
                              New System.Collections.DictionaryEntry("messagecount", sourceIPMSubTree.ContentCount), _
                              New System.Collections.DictionaryEntry("foldercount", sourceIPMSubTree.ImmediateSubfolderCount), _
                              New System.Collections.DictionaryEntry("foldersize", sourceIPMSubTree.Size))
            End If

            If Not Me.CancelOperations AndAlso OperationResult.Success Then
                'Open the target IPM_Subtree folder
                OperationResult = GetIPMSubtree(targetStore, targetIPMSubTree)
                RaiseErrorEvent(OperationResult)
            End If

            If OperationResult Then
                DoStatusEvent(MailboxMigration.EventTypes.FolderOpened, OperationResult.ResultMessage, CancelOperations, _
                             New System.Collections.DictionaryEntry("totalfoldercount", targetIPMSubTree.ExpandedSubfolderCount), _
                             New System.Collections.DictionaryEntry("messagecount", targetIPMSubTree.ContentCount), _
                             New System.Collections.DictionaryEntry("foldercount", targetIPMSubTree.ImmediateSubfolderCount), _
                             New System.Collections.DictionaryEntry("foldersize", targetIPMSubTree.Size))
            End If

            'Get the immediate standard folder names in source mailbox
            Dim immediateSubfolderNames() As String = New String() {"", "", "", "", "", "", "", "", "", ""}
            ' Any failure so far exits here, before the folder-name scan reads sourceIPMSubTree.
            If Not OperationResult.Success Then
                GoTo label_exit
            End If
            ' Each immediate child of the source root is compared by EntryID with the ten
            ' well-known folders, and its name is stored in that folder's slot. Children that
            ' match none are ignored, and a missing folder leaves its slot empty. Each comparison
            ' asks the store for the well-known ID again.
            For Each fld As KeyValuePair(Of String, Mapi.NET.EntryID) In sourceIPMSubTree.ChildFolderList
                Dim eid = fld.Value
                If eid = sourceStore.GetWellknownFolderID(Mapi.NET.Store.WellKnownFolderTypes.inbox) Then
                    immediateSubfolderNames(4) = fld.Key
                ElseIf eid = sourceStore.GetWellknownFolderID(Mapi.NET.Store.WellKnownFolderTypes.deleted_items) Then
                    immediateSubfolderNames(3) = fld.Key
                ElseIf eid = sourceStore.GetWellknownFolderID(Mapi.NET.Store.WellKnownFolderTypes.outbox) Then
                    immediateSubfolderNames(7) = fld.Key
                ElseIf eid = sourceStore.GetWellknownFolderID(Mapi.NET.Store.WellKnownFolderTypes.sent_items) Then
                    immediateSubfolderNames(6) = fld.Key
                ElseIf eid = sourceStore.GetWellknownFolderID(Mapi.NET.Store.WellKnownFolderTypes.calendar) Then
                    immediateSubfolderNames(0) = fld.Key
                ElseIf eid = sourceStore.GetWellknownFolderID(Mapi.NET.Store.WellKnownFolderTypes.journal) Then
                    immediateSubfolderNames(8) = fld.Key
                ElseIf eid = sourceStore.GetWellknownFolderID(Mapi.NET.Store.WellKnownFolderTypes.notes) Then
                    immediateSubfolderNames(5) = fld.Key
                ElseIf eid = sourceStore.GetWellknownFolderID(Mapi.NET.Store.WellKnownFolderTypes.tasks) Then
                    immediateSubfolderNames(9) = fld.Key
                ElseIf eid = sourceStore.GetWellknownFolderID(Mapi.NET.Store.WellKnownFolderTypes.drafts) Then
                    immediateSubfolderNames(2) = fld.Key
                ElseIf eid = sourceStore.GetWellknownFolderID(Mapi.NET.Store.WellKnownFolderTypes.contacts) Then
                    immediateSubfolderNames(1) = fld.Key
                End If
            Next
            ' The ten slots are joined with ";" in the order of the culture table keys (Calendar;Contacts;
            ' Drafts;Deleted Items;Inbox;Notes;Sent Items;Outbox;Journal;Tasks); empty slots keep their positions.
            Dim companiesFoldername As String = String.Format("{0}", String.Join(";", immediateSubfolderNames))
            ' Handlers receive the joined names and the source mailbox DN. For example, a source
            ' whose only recognised children are a calendar named Kalender and an inbox named
            ' Inbox sends "Kalender;;;;Inbox;;;;;".
            RaiseEvent CreatedSourceMailboxFolderHash(companiesFoldername, Source.MailboxDN, CancelOperations)
            ' A cancel seen right after the event is treated as an unrecognised folder language.
            ' The names are reported as a warning, saved to the registry, and the result becomes a
            ' failure without an exception.
            If Me.CancelOperations Then
                DoStatusEvent(MailboxMigration.EventTypes.Warning, String.Format("Source mailbox's standard folder names are: {0}{1}Note that the list of folder names may not be properly formatted if names contain accented characters.  Note that the conversion of the folder names to HTML sometimes causes issues and should not be copied or used.  The folder names have been set in the 'Control\FolderLanguages\Unknown or Undetermined Names' registry key for your convenience.", companiesFoldername, vbCrLf), False)
                Using HKEY_CURRENT_USER As RegistryKey = Ellerix.TORRADORCommon.HelperClass.GetAppSettingContainerFromRegistry("Control\FolderLanguages\Unknown or Undetermined Names", False)
                    Dim foldernames As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
                    Dim keyCount As Integer = 1
                    ' Finds the first unused "Unknown Language #n" value, starting at 1; a missing
                    ' value reads as "NotFound" and ends the search. The counter never passes 101,
                    ' so when #1 to #101 all exist, #101 is overwritten.
                    Do While HKEY_CURRENT_USER.GetValue(String.Format("Unknown Language #{0}", keyCount), "NotFound") <> "NotFound"
                        If keyCount > 100 Then
                            Exit Do
                        End If
                        keyCount += 1
                    Loop
                    HKEY_CURRENT_USER.SetValue(String.Format("Unknown Language #{0}", keyCount), companiesFoldername)
                End Using
                ' This failure carries no exception, so the Finally sends the completion status
                ' rather than the error event. Because CancelOperations is set, the Finally then
                ' replaces this message with the canceled one.
                OperationResult = New OperationResult(False, "Source Mailbox Language Check", "Migration failed because the application was unable to determine the language of the source mailbox's standard folders.  Please contact support@vendor.example for help with this issue.", Nothing)
            End If

            ' The copy runs only when not cancelled and the source root is open. The Using blocks
            ' dispose both root folders when they end, so nothing after them may use
            ' sourceIPMSubTree or targetIPMSubTree.
            Try
                'Copies the contents and sub-folders from the source IPM_SubTree to the target IPM_SubTree
                If Not Me.CancelOperations AndAlso Not (sourceIPMSubTree Is Nothing) Then
                    Using sourceIPMSubTree

                        'Create a connection to the target source folder
                        If Not (targetIPMSubTree Is Nothing) Then

                            ' folderMap links source folder EntryID strings to target EntryIDs and
                            ' is seeded with the two roots before any subfolder is walked. The
                            ' folder history is keyed by the source store's record-key GUID and
                            ' starts with the root, recorded with Date.MinValue.
                            Using targetIPMSubTree
                                'Create a connection to the target source folder
                                folderMap.Add(sourceIPMSubTree.EntryID.ToString, targetIPMSubTree.EntryID)
                                _currentFolderStructure = New FolderStructureHistory(sourceStore.RecordKey.Guid)
                                _currentFolderStructure.Set(sourceIPMSubTree.EntryID, Date.MinValue, sourceIPMSubTree.ParentEntryID, targetIPMSubTree.EntryID)

                                If OperationResult.Success Then

                                    ' If one processor throws, the loop ends and the error
                                    ' becomes a failed result, so the later steps are skipped.
                                    Try
                                        'Initialize all source and target-based migration items handled by handlers
                                        For Each item In MessageProcessors.Values
                                            ' A processor is initialised for the source or target
                                            ' only when its MethodsToCall array lists the matching
                                            ' flag; Array.IndexOf returns -1 when the flag is
                                            ' absent.
                                            If Array.IndexOf(item.MethodsToCall, Global.Migration.CallableMethods.InitSourceMapiStoreData) >= 0 Then
                                                item.InitializeSource(sourceSession, sourceStore)
                                            End If

                                            If Array.IndexOf(item.MethodsToCall, Global.Migration.CallableMethods.InitTargetMapiStoreData) >= 0 Then
                                                item.InitializeTarget(targetSession, targetStore)
                                            End If
                                        Next
                                    Catch ex As Exception
                                        OperationResult = New OperationResult(False, "InitializeMessageProcessors", "Failed to initialize the message processors", ex)
                                    End Try

                                    'migrate user preferences between store props
                                    If Not Me.CancelOperations AndAlso Not Me.IsBackfillPass AndAlso OperationResult.Success Then
                                        ' Skipped on backfill passes, like the delegate,
                                        ' associated-item, delegate-options and rules steps below,
                                        ' so a backfill pass only copies messages and folders.
                                        CopyMailboxProperties(sourceStore, targetStore, CType(&H661D000BUI, Mapi.NET.Tags)) 'PR_OOF_STATE
                                    End If

                                    ' Read regardless of the result or cancel state, so
                                    ' SourceMailboxIsOOF reflects the source even when later steps
                                    ' are skipped.
                                    SourceMailboxIsOOF = sourceStore.OutOfOffice

                                    'Persist Delegates
                                    If Not Me.CancelOperations AndAlso Not Me.IsBackfillPass AndAlso Not Me.IsSameForestMigration AndAlso OperationResult.Success Then
                                        ' Delegates are persisted only outside backfill and
                                        ' same-forest runs. A SuppressDelegatePersistence value
                                        ' under the per-user Control key turns it off; the value
                                        ' defaults to False when absent, and CreateSubKey creates
                                        ' the key if it does not exist.
                                        Using AppVersionKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Ellerix\Mailbox Migration Manager 6.7\Control")
                                            If Not CBool(AppVersionKey.GetValue("SuppressDelegatePersistence", False)) Then
                                                PersistDelegatesOnFolder(sourceIPMSubTree, sourceSession, targetIPMSubTree, targetSession)
                                            End If
                                        End Using
                                    End If

                                    ' Runs only on a non-backfill pass with associated copying on.
                                    ' The message classes listed are handed to
                                    ' CopyAssociatedMessages for the root folder.
                                    If Not Me.CancelOperations AndAlso Not Me.IsBackfillPass AndAlso Me.DoAssociatedMessageCopy AndAlso OperationResult.Success Then
                                        'copy the folders associated data
                                        CopyAssociatedMessages(sourceIPMSubTree, targetIPMSubTree, _
                                                               "IPM.Note.Rules.ReplyTemplate.Microsoft", _
                                                                "IPM.Sharing.Binding.In", _
                                                               "IPM.Sharing.Index.In", _
                                                               "IPM.Configuration.RssRule", _
                                                               "IPM.Note.Rules.OofTemplate.Microsoft", _
                                                               "IPM.RuleOrganizer", _
                                                               "MSFT:TDX OOF Rules", _
                                                               "IPM.Configuration.AutoComplete")
                                    End If


                                    ' Metrics.Add comes first so Metrics.Current refers to a fresh
                                    ' entry. The before snapshots come from the roots' expanded
                                    ' counts and subtree sizes.
                                    If OperationResult.Success Then
                                        Metrics.Add()
                                        Dim currentMetrics As FolderMetricsDetail = Metrics.Current
                                        currentMetrics.AddSource(sourceIPMSubTree.EntryID.ToString, sourceIPMSubTree.DisplayName).InitMetrics(sourceIPMSubTree.ContentCount, sourceIPMSubTree.ContentCount, sourceIPMSubTree.Size)
                                        currentMetrics.AddTarget(targetIPMSubTree.EntryID.ToString, targetIPMSubTree.DisplayName).InitMetrics(targetIPMSubTree.ContentCount, targetIPMSubTree.Size)
                                        currentMetrics.SrcMailboxItemCount_Before = sourceIPMSubTree.ExpandedContentCount
                                        currentMetrics.SrcMailboxSize_Before = sourceIPMSubTree.SubtreeSize
                                        currentMetrics.TrgMailboxItemCount_Before = targetIPMSubTree.ExpandedContentCount
                                        currentMetrics.TrgMailboxSize_Before = targetIPMSubTree.SubtreeSize

                                        If Not Me.CancelOperations Then
                                            ' CopyMessages handles only the root's own messages
                                            ' within the date bounds. Its result replaces
                                            ' OperationResult, so a failure stops subfolder
                                            ' enumeration; with DoMessages off, the result stays
                                            ' as it was.
                                            If DoMessages Then
                                                'Copy the messages and sub-associated messages associated with IPM_SubTree
                                                OperationResult = CopyMessages(sourceIPMSubTree, targetIPMSubTree, LowerDate, UpperDate)
                                            End If
                                        End If

                                        If Not Me.CancelOperations AndAlso OperationResult.Success Then
                                            ' After a successful root copy, the indexer sets the
                                            ' map entry again, overwriting the value seeded above.
                                            folderMap(sourceIPMSubTree.EntryID.ToString) = targetIPMSubTree.EntryID
                                        End If

                                        ' EnumerateFolders walks the subfolders with the same date
                                        ' bounds, and its result gates every later step.
                                        If Not Me.CancelOperations AndAlso OperationResult.Success Then
                                            'Enumerate sub-folders of the IPM_SubTree
                                            OperationResult = EnumerateFolders(sourceIPMSubTree, targetIPMSubTree, LowerDate, UpperDate)
                                        End If

                                        ' The limit message is matched exactly, so it must match
                                        ' the text the copy methods return. The limit is shown in
                                        ' KB; under a comma-grouping culture, a
                                        ' MaxSizeBeforeFailure of 2097152 shows as 2,048 KB.
                                        If Not OperationResult.Success AndAlso
                                            OperationResult.ResultMessage = "CopyMessages: Mailbox Limit Reached" Then
                                            DoStatusEvent(MailboxMigration.EventTypes.MailboxLimitReached, _
                                                String.Format("Target mailbox limit ({0:N0} KB) has been reached.  Please remove or adjust the mailbox limit for this mailbox and retry.", TargetMailbox.MaxSizeBeforeFailure / 1024), _
                                                CancelOperations, Nothing)
                                        End If

                                        ' Reported even when copying failed, so the counts show
                                        ' partial progress.
                                        DoStatusEvent(MailboxMigration.EventTypes.DetailedInformation, String.Format("Copied {0} messages; Skipped {1} messages due to failures.", msgCopySuccessCounter, msgCopyFailedCounter), CancelOperations, Nothing)

                                        ' Errors from the delegate-options step are logged to
                                        ' UnhandledExceptions.txt with their message and stack
                                        ' trace, but they leave OperationResult unchanged.
                                        Try
                                            If Not Me.CancelOperations AndAlso Not Me.IsBackfillPass AndAlso OperationResult.Success Then

                                                DoToolsOptionsDelegatesData()

                                            End If
                                        Catch ex As Exception
                                            ' CompareMethod.Text makes the "Ellerix" replacement
                                            ' ignore case.
                                            File.AppendAllText(String.Format("{0}\UnhandledExceptions.txt", My.Application.Info.DirectoryPath), _
                                                                    String.Format("{0:s}:: {1} - Current Method: MailboxMigration.MigrateNow{2}{3}{4}{5}{6}{7}{8}", Now, Process.GetCurrentProcess().ProcessName, vbCrLf, vbTab, ex.Message, vbCrLf, Replace(ex.StackTrace, "Ellerix", "Application", 1, -1, CompareMethod.Text), vbCrLf, vbCrLf))
                                        End Try

                                        ' The deferred new-message pass runs only after the folder
                                        ' walk and the delegate-options step, and only when
                                        ' DoMessages is on. DoNewMessageCopy receives the current
                                        ' result.
                                        If Not Me.CancelOperations AndAlso OperationResult.Success Then
                                            If DoMessages Then
                                                'Try copying each item in the new items list
                                                DoNewMessageCopy(OperationResult)

                                            End If

                                        End If


                                        ' Rule errors become an Error status event without failing
                                        ' the migration. Rules are skipped on backfill passes or
                                        ' when associated copying is off.
                                        If Not Me.CancelOperations AndAlso Not Me.IsBackfillPass AndAlso _doAssociatedMessageCopy AndAlso OperationResult.Success Then
                                            Try
                                                DoRulesMigration()
                                            Catch ex As Exception
                                                DoStatusEvent(MailboxMigration.EventTypes.Error, String.Format("Rule Migration Error: {0}", ex.Message), False)
                                            End Try

                                        End If

                                        ' Runs even when a step after the root copy failed. The
                                        ' cumulative count adds this run's source and new-item
                                        ' copies to its existing value, and the after snapshots
                                        ' are read while both roots are still open.
                                        currentMetrics.CummulativeItemCopyCount += (currentMetrics.Source.TotalItemsCopied + currentMetrics.NewItemCopyCount)
                                        currentMetrics.SrcMailboxItemCount_After = sourceIPMSubTree.ExpandedContentCount
                                        currentMetrics.SrcMailboxSize_After = sourceIPMSubTree.SubtreeSize

                                        currentMetrics.TrgMailboxItemCount_After = targetIPMSubTree.ExpandedContentCount
                                        currentMetrics.TrgMailboxSize_After = targetIPMSubTree.SubtreeSize

                                    End If


                                End If
                            End Using

                        End If

                    End Using

                End If
            Catch ex As Exception
                ' An unexpected error in the copy phase is logged and becomes a failed result
                ' carrying the exception, so the Finally raises the error event and nothing is
                ' thrown.
                File.AppendAllText(String.Format("{0}\UnhandledExceptions.txt", My.Application.Info.DirectoryPath), _
                String.Format("{0:s}:: {1} - Current Method: MailboxMigration.MigrateNow{2}{3}{4}{5}{6}{7}{8}", Now, Process.GetCurrentProcess().ProcessName, vbCrLf, vbTab, ex.Message, vbCrLf, Replace(ex.StackTrace, "Ellerix", "Application", 1, -1, CompareMethod.Text), vbCrLf, vbCrLf))
                OperationResult = New OperationResult(success:=False, operationName:="MigrateNow", resultMessage:=ex.Message, operationException:=ex)

            End Try

            ' Jumps past the outer Catch; the Finally still runs before label_exit.
            GoTo label_exit

        Catch ex As Exception
            ' Errors outside the inner Try, such as from the registry read or the script hooks'
            ' setup, are logged with the full exception and rethrown. The Finally still runs, but
            ' label_exit is never reached.
            File.AppendAllText(String.Format("{0}\UnhandledExceptions.txt", My.Application.Info.DirectoryPath), _
                 String.Format("{0} - Current Method: MailboxMigration.MigrateNow{1}", String.Format("{0:s}:: {1}", Now, Process.GetCurrentProcess().ProcessName), _
                                    String.Format("{0}{1}{2}{3}{4}{5}", vbCrLf, vbTab, ex, vbCrLf, vbCrLf, vbCrLf)))
            Throw
        Finally
            ' A failure that carries an exception raises the error event. Every other outcome,
            ' including a failure without an exception, sends ActionComplete with bytes copied,
            ' items copied, and failed plus skipped items.
            If Not OperationResult.Success AndAlso Not (OperationResult.OperationException Is Nothing) Then
                RaiseErrorEvent(OperationResult)
            Else
                DoStatusEvent(MailboxMigration.EventTypes.ActionComplete, "Migration Completed", False, New System.Collections.DictionaryEntry("bytescopied", TotalBytesCopied), New System.Collections.DictionaryEntry("itemscopied", msgCopySuccessCounter), New System.Collections.DictionaryEntry("itemsskipped", msgCopyFailedCounter + msgCopySkipCounter))
            End If
            ' A successful, uncancelled run gets a new result naming the source mailbox DN. A
            ' cancel overrides any result, and an uncancelled failure is returned unchanged.
            If (Not Me.CancelOperations) And OperationResult.Success Then
                OperationResult = New OperationResult(success:=True, operationName:="MailboxMigration", resultMessage:=String.Format("Successfully Migrated the mailbox: {0}", SourceMailbox.MailboxDN), operationException:=Nothing)
            ElseIf Me.CancelOperations Then
                OperationResult = New OperationResult(False, "MigrateNow", "The migration was canceled", Nothing)
            End If

        End Try
' Every GoTo and Exit Try arrives here only after the Finally has run, so the value returned is
' the one the Finally settled on.
label_exit:
        Return OperationResult
    End Function


End Class
