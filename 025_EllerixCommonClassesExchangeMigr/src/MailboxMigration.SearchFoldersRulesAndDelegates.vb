' Moves the remaining parts of a mailbox between two MAPI stores: search folders with their
' criteria, recently arrived messages, free/busy data references and rules, and it builds the
' System Attendant profile and session used to reach a server. Most steps read from sourceStore,
' write to targetStore and translate folder IDs through folderMap, so folderMap must already hold
' the copied folders before search folders or new messages are handled. Progress reaches the
' caller through the StatusEvent event, while most failures are appended to text files beside the
' application. Option Compare Text makes String comparisons with =, <> and Like in this file
' case-insensitive.
Option Compare Text

Imports Mapi.NET
Imports System.IO
Imports System.Text.RegularExpressions

Partial Public Class MailboxMigration
    Implements IDisposable


    ''' <summary>
    ''' Copies only the messages dated from NewestMessagesDate up to DateTime.MaxValue, so every
    ''' message at or after that date is included.
    ''' </summary>
    Private Function CopyRecentMessages(ByVal SourceFolder As Mapi.NET.Folder, ByVal TargetFolder As Mapi.NET.Folder, ByVal NewestMessagesDate As DateTime) As OperationResult
        Return CopyMessages(SourceFolder, TargetFolder, NewestMessagesDate, DateTime.MaxValue, True)
    End Function

    ''' <summary>
    ''' Recreates each source search folder under the target's search root. It rewrites the folder's
    ''' scope so that it points at the target copies of the searched folders.
    ''' </summary>
    Private Sub CopySearchFolders()
        Dim SourceSearchRoot As Folder = Me.sourceStore.WellKnonwFolder(Store.WellKnownFolderTypes.SearchFolders, Flags.StoreOpenEntryFlags.BestAccess)
        Dim TargetSearchRoot As Folder = Me.targetStore.WellKnonwFolder(Store.WellKnownFolderTypes.SearchFolders, Flags.StoreOpenEntryFlags.BestAccess Or Flags.StoreOpenEntryFlags.Modify)

        Using SourceSearchRoot
            Using TargetSearchRoot
                For Each SourceSearchFolder As Folder In SourceSearchRoot.Subfolders
                    If SourceSearchFolder IsNot Nothing Then
                        Using SourceSearchFolder
                            Try
                                Dim Criteria As SearchFolderCriteria = SourceSearchFolder.GetSearchCriteria()
                                ' A source folder that searched recursively gets RecursiveSearch,
                                ' which replaces any flags the criteria already carried.
                                ' BackgroundSearch is then added in every case.
                                If (Criteria.SearchState And Flags.SearchStateFlags.Recursive) <> 0 Then
                                    Criteria.SearchFlags = Flags.SetSearchCriteriaFlags.RecursiveSearch
                                End If
                                Criteria.SearchFlags = Criteria.SearchFlags Or Flags.SetSearchCriteriaFlags.BackgroundSearch

                                ' A search folder with no containers has no scope to map, so it is
                                ' skipped and nothing is created in the target.
                                If Criteria.Containers IsNot Nothing AndAlso Criteria.Containers.Length <> 0 Then
                                    ' OpenIfExists makes a rerun reuse a search folder of the same
                                    ' display name rather than fail on the duplicate.
                                    Using NewSearchFolder As Folder = TargetSearchRoot.NewSearchFolder(SourceSearchFolder.DisplayName, Flags.CreateFolderFlags.OpenIfExists Or Flags.CreateFolderFlags.Unicode, SourceSearchFolder.ContainerClass, Nothing)
                                        ' Each container ID is swapped for its target ID by
                                        ' scanning folderMap's keys. A container missing from the
                                        ' map keeps its source ID. For example, containers {A, B}
                                        ' with only A mapped to A' become {A', B}.
                                        For i As Integer = 0 To Criteria.Containers.Length - 1
                                            For Each SourceID As EntryID In Me.folderMap.Keys
                                                If SourceID = Criteria.Containers(i) Then
                                                    Criteria.Containers(i) = Me.folderMap(SourceID)
                                                    Exit For
                                                End If
                                            Next
                                        Next

                                        ' The status event is raised only when the target accepts
                                        ' the criteria. A False result is passed over without any
                                        ' report.
                                        If NewSearchFolder.SetSearchCriteria(Criteria) Then
                                            Me.DoStatusEvent(EventTypes.SearchFolderMigration, String.Format("Copied the Search Folder: {0} to the target store", SourceSearchFolder.DisplayName), CancelOperations, New Collections.DictionaryEntry("displayname", SourceSearchFolder.DisplayName))
                                        End If
                                    End Using
                                End If
                            Catch ex As Exception
                                Throw ex
                            End Try
                        End Using
                    End If
                Next
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Finds or builds a profile that opens the server's System Attendant mailbox, returning it
    ''' through the ByRef Profile argument. The outcome is reported as an OperationResult rather
    ''' than thrown.
    ''' </summary>
    Private Function CreateProfile(ByVal ExchangeServerDN As String, ByRef Profile As Mapi.NET.Profiles.Profile, Optional ByVal UseRpcEncryption As Boolean = True, Optional ByVal ROH As Mapi.NET.Profiles.OutlookAnywereSettings = Nothing) As OperationResult
        If String.IsNullOrEmpty(ExchangeServerDN) Then
            Return New OperationResult(False, "CreateProfile", "Parameter ExcahngeServerDN is null.  Cannot create profile.", New ArgumentNullException("ExchangeServerDN"))
        End If

        Try
            ' The DN must contain the configuration/servers path, because the server name below is
            ' cut from the text that follows it.
            If Not Regex.IsMatch(ExchangeServerDN, "/cn=Configuration/cn=Servers/cn=", RegexOptions.IgnoreCase) Then
                Throw New MapiException(String.Format("Cannot create a system attendant profile.  The Exchange Server DN is not formatted correctly: {0}", ExchangeServerDN), Enums.Mapi_Error.MAPI_E_INVALID_PARAMETER)
            End If

            ' The lookbehind starts the match right after "cn=Servers/cn=" and .+$ takes the rest
            ' of the DN. For example, "/o=Org/ou=Site/cn=Configuration/cn=Servers/cn=MAIL01" gives
            ' "MAIL01".
            Dim ServerName As String = Regex.Match(ExchangeServerDN, "(?<=cn=servers/cn=).+$", RegexOptions.IgnoreCase).Value
            ' Doubled braces print literal braces around the hex hash of the upper-cased DN,
            ' giving a name such as "System Attendant: MAIL01 {1A2B3C4D}". DNs that differ only in
            ' case therefore map to the same profile name.
            Dim ProfileName As String = String.Format("System Attendant: {0} {{{1:X}}}", ServerName, ExchangeServerDN.ToUpper.GetHashCode)

            ' A profile of the same name is reused as it stands, so its mailbox settings are not
            ' added again.
            If Mapi.NET.Profiles.Profiles.ProfileExists(ProfileName) Then
                Profile = Mapi.NET.Profiles.Profiles.GetProfile(ProfileName)
                Return New OperationResult(True, "CreateProfile", "Created a new SystemAttendant Profile using the supplied ExchangeServerDN", Nothing)
            End If

            Try
                Profile = Mapi.NET.Profiles.Profiles.CreateProfile(ProfileName)
                ' The mailbox DN is the server DN with "/cn=Microsoft System Attendant" appended.
                ' ROH and UseRpcEncryption are passed straight through to the mailbox settings.
                Profile.AddExchangeMailbox(ServerName, ExchangeServerDN, String.Format("{0}/cn=Microsoft System Attendant", ExchangeServerDN), ROH, UseRpcEncryption, Nothing, True, False, True, "", "")
            Catch ex As Exception
                Return New OperationResult(False, "CreateProfile", String.Format("Could not create the SystemAttendant Profile using the supplied ExchangeServerDN. {0}", ex.Message), ex)
            End Try
        Catch ex As Exception
            Return New OperationResult(False, "CreateProfile", "An exception occurred when trying to create the profile", ex)
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Opens a MAPI session from the given profile and returns it through the ByRef Session
    ''' argument. A null profile is reported as a failed result instead of an exception.
    ''' </summary>
    Private Function CreateSession(ByVal Profile As Mapi.NET.Profiles.Profile, ByRef Session As Mapi.NET.Session) As OperationResult
        If Profile Is Nothing Then
            Return New OperationResult(False, "CreateSession", "Cannot create a session when the Profile is null", New ArgumentNullException("Profile"))
        End If

        Try
            Session = Profile.CreateSession()
            Return New OperationResult(True, "CreateSession", "Created a new Session object using the supplied profile", Nothing)
        Catch ex As Exception
            Return New OperationResult(False, "CreateSession", "An exception occurred when trying to create the session object", ex)
        End Try
    End Function

    ''' <summary>
    ''' Reports transfer throughput through StatusEvent with the BitsPerSecond type. A fresh
    ''' Hashtable is built on each call, so this event never shares the table used by DoStatusEvent.
    ''' </summary>
    Private Sub DoBitsPerSecondEvent(ByVal EventMessage As String, ByRef cancelOperation As Boolean, ByVal ParamArray EventData() As Collections.DictionaryEntry)

        Try
            ' Logging happens only when a marker file named exchange.migration.dll.dbg sits in the
            ' application folder. Any error while writing the log is swallowed so the event still
            ' fires.
            If System.IO.File.Exists(String.Format("{0}\exchange.migration.dll.dbg", My.Application.Info.DirectoryPath)) Then
                System.IO.File.AppendAllText(String.Format("{0}\exchange.migration.dll.dbg.txt", My.Application.Info.DirectoryPath), String.Format("{0:s} - BitsPerSecond:{1}{2}", Now, EventMessage, vbNewLine))
            End If
        Catch

        End Try

        Dim RaiseEventData As New Hashtable
        If Not EventData Is Nothing Then
            For Each DO_Entry As Collections.DictionaryEntry In EventData
                ' Hashtable.Add throws on a duplicate key, so the EventData entries must have
                ' distinct keys.
                RaiseEventData.Add(DO_Entry.Key, DO_Entry.Value)
            Next
        End If
        ' cancelOperation is ByRef, so a handler that sets it passes the cancel request back to
        ' the caller.
        RaiseEvent StatusEvent(EventTypes.BitsPerSecond, EventMessage, RaiseEventData, cancelOperation)
    End Sub

    ''' <summary>
    ''' Copies the messages that arrived in the source store during the migration, using the NewMail
    ''' notifications collected by newMessageTrackingSink.
    ''' </summary>
    Private Sub DoNewMessageCopy(ByVal MigrateNow As OperationResult)
        Dim SourceFolder As Mapi.NET.Folder = Nothing
        Dim TargetFolder As Mapi.NET.Folder = Nothing

        Try
            ' The subscription is ended before the collected notifications are read. A failure to
            ' end it is ignored so the copy still runs.
            Me.sourceStore.EndNotification(Me.newMessageTrackingSink)

        Catch ex As Exception

        End Try


        Try
            ' Only NewMail notifications are used, grouped by parent folder, so each source and
            ' target folder pair is opened once per group.
            For Each FolderMessages As IGrouping(Of EntryID, Structs.NOTIFICATION) In Me.newMessageTrackingSink.Notifications.Where(Function(n) n.EventType = Flags.AdviseFlags.NewMail).GroupBy(Function(n) n.AsNewMail.ParentID)
                Try
                    If SourceFolder Is Nothing OrElse SourceFolder.EntryID <> FolderMessages.Key Then
                        ' The previous group's folders are disposed before the next pair is
                        ' opened, which keeps only one pair of folder handles open at a time.
                        If SourceFolder IsNot Nothing Then SourceFolder.Dispose()
                        If TargetFolder IsNot Nothing Then TargetFolder.Dispose()
                        SourceFolder = Nothing
                        TargetFolder = Nothing

                        SourceFolder = Me.sourceStore.FolderFromID(FolderMessages.Key, Flags.StoreOpenEntryFlags.BestAccess)
                        ' A new message in a folder missing from folderMap throws here. The
                        ' group's Catch logs it and copying goes on with the next group.
                        TargetFolder = Me.targetStore.FolderFromID(Me.folderMap(FolderMessages.Key), Flags.StoreOpenEntryFlags.BestAccess Or Flags.StoreOpenEntryFlags.Modify)
                    End If

                    For Each NewMessage As Structs.NOTIFICATION In FolderMessages
                        Try
                            ' Each message is copied alone, so one failure is logged and the rest
                            ' of the group still copies. The counter rises only when the first
                            ' verification entry has a non-null value.
                            If SourceFolder.CopyItemsWithVerification(New EntryID() {NewMessage.AsNewMail.EntryID}, TargetFolder, True).First.Value IsNot Nothing Then
                                Metrics.Current.NewItemCopyCount += 1
                            End If
                        Catch ex As Exception
                            File.AppendAllText(String.Format("{0}\UnhandledExceptions.txt", My.Application.Info.DirectoryPath), String.Format("{0:s}:: {1} - Current Method: MailboxMigration.DoNewMessageCopy{2}{3}{4}{5}", Now, Process.GetCurrentProcess.ProcessName, vbCrLf, vbTab, ex.ToString, vbCrLf))
                        End Try
                    Next
                Catch ex As Exception
                    File.AppendAllText(String.Format("{0}\UnhandledExceptions.txt", My.Application.Info.DirectoryPath), String.Format("{0:s}:: {1} - Current Method: MailboxMigration.DoNewMessageCopy{2}{3}{4}{5}", Now, Process.GetCurrentProcess.ProcessName, vbCrLf, vbTab, ex.ToString, vbCrLf))
                End Try
            Next
        Catch ex As Exception

        Finally
            ' Disposes the last pair of folders opened, including after a failure.
            If SourceFolder IsNot Nothing Then SourceFolder.Dispose()
            If TargetFolder IsNot Nothing Then TargetFolder.Dispose()

        End Try
    End Sub

    ''' <summary>
    ''' Runs the rules migration with DoStatusEvent as its progress callback. Any exception is
    ''' appended to RulesMigrationExceptions.txt, and the function returns Nothing in every case.
    ''' </summary>
    Private Function DoRulesMigration() As OperationResult

        Try
            RulesMigration.DoRulesMigration(Me.sourceStore, Me.targetStore, AddressOf Me.DoStatusEvent)
        Catch ex As Exception
            IO.File.AppendAllText(String.Format("{0}\RulesMigrationExceptions.txt", My.Application.Info.DirectoryPath), String.Format("{0} - Current Method: MailboxMigration.DoRulesMigration{1}", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName, vbCrLf & vbTab & ex.ToString & vbCrLf & vbCrLf & vbCrLf))
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Raises StatusEvent through one shared eventDataTable that is cleared and refilled on each
    ''' call. A handler that keeps the table will see its contents replaced by the next event.
    ''' </summary>
    Private Sub DoStatusEvent(ByVal EventType As EventTypes, ByVal EventMessage As String, ByRef cancelOperation As Boolean, ByVal ParamArray EventData() As Collections.DictionaryEntry)


        Me.eventDataTable.Clear()
        If Not EventData Is Nothing Then
            For Each DO_Entry As Collections.DictionaryEntry In EventData
                Me.eventDataTable.Add(DO_Entry.Key, DO_Entry.Value)
            Next
        End If
        ' String.Copy hands handlers a separate string instance rather than the caller's message.
        RaiseEvent StatusEvent(EventType, String.Copy(EventMessage), Me.eventDataTable, cancelOperation)
    End Sub

    Private Function DoToolsOptionsDelegatesData() As Boolean
        ' A literal False passed to a ByRef parameter goes through a temporary, so a cancel set by
        ' a handler here is discarded.
        Me.DoStatusEvent(EventTypes.FreeBusyMigration, "Starting Free/Busy Folder remediations...", False)
        ' Copies the source free/busy data message into the target and records its new location in
        ' the target's PR_FREEBUSY_ENTRYIDS arrays. It returns True once those arrays are written.
        ' It returns False when opening the message fails, and it also returns False, the default
        ' for a Boolean function that reaches End Function, when the source has no entry.
        Try
            Dim FreeBusyLocationEntryID As Mapi.NET.EntryID = Nothing
            Dim FreeBusyMessageEntryID As Mapi.NET.EntryID = Nothing
            Dim FreeBusyFolder As Mapi.NET.Folder = Nothing

            Using LocalFreeBusyFolder As Folder = sourceStore.WellKnownFolder(Store.WellKnownFolderTypes.FreeBusy, Flags.StoreOpenEntryFlags.BestAccess)
                Dim freeBusyEntryIDs As Byte()() = LocalFreeBusyFolder.BinaryArrayProp(Tags.PR_FREEBUSY_ENTRYIDS)
                If freeBusyEntryIDs IsNot Nothing Then
                    ' Element 1 of the source free/busy folder's array is read as the entry ID of
                    ' the free/busy data message.
                    FreeBusyLocationEntryID = freeBusyEntryIDs(1)

                End If

            End Using

            If Not (FreeBusyLocationEntryID Is Nothing) AndAlso FreeBusyLocationEntryID.Length > 0 Then
                Try
                    Using LocalFreeBusyDataMessage As Message = sourceStore.ItemFromID(FreeBusyLocationEntryID, Flags.StoreOpenEntryFlags.BestAccess Or Flags.StoreOpenEntryFlags.Modify)
                        If LocalFreeBusyDataMessage IsNot Nothing Then
                            Try
                                Using TargetInbox As Folder = targetStore.GetInboxFolder(Flags.StoreOpenEntryFlags.BestAccess Or Flags.StoreOpenEntryFlags.Modify)
                                    If TargetInbox.HasProp(Tags.PR_FREEBUSY_ENTRYIDS) Then
                                        Dim freeBusyEntryIDs As Byte()() = TargetInbox.BinaryArrayProp(Tags.PR_FREEBUSY_ENTRYIDS)

                                        ' Element 3 of the target Inbox's array is read as the
                                        ' target free/busy folder, and only when the array has at
                                        ' least four elements.
                                        If Not freeBusyEntryIDs Is Nothing AndAlso freeBusyEntryIDs.Length >= 4 Then
                                            FreeBusyMessageEntryID = freeBusyEntryIDs(3)
                                        End If
                                    End If

                                    If Not (FreeBusyMessageEntryID Is Nothing) AndAlso FreeBusyMessageEntryID.Length > 0 Then
                                        Try
                                            FreeBusyFolder = targetStore.FolderFromID(FreeBusyMessageEntryID, Flags.StoreOpenEntryFlags.BestAccess Or Flags.StoreOpenEntryFlags.Modify)

                                        Catch ex As Exception

                                            Using TargetRoot As Folder = targetStore.GetNonIPMSubTreeFolder(Flags.StoreOpenEntryFlags.BestAccess Or Flags.StoreOpenEntryFlags.Modify)
                                                ' If the recorded folder cannot be opened, a
                                                ' "Freebusy Data" folder is opened or created under
                                                ' the non-IPM subtree instead.
                                                FreeBusyFolder = TargetRoot.NewFolder("Freebusy Data", Flags.CreateFolderFlags.OpenIfExists Or Flags.CreateFolderFlags.Unicode, "IPF.Note", Nothing, False)

                                            End Using

                                        End Try
                                    Else
                                        Using TargetRoot As Folder = targetStore.GetNonIPMSubTreeFolder(Flags.StoreOpenEntryFlags.BestAccess Or Flags.StoreOpenEntryFlags.Modify)
                                            FreeBusyFolder = TargetRoot.NewFolder("Freebusy Data", Flags.CreateFolderFlags.OpenIfExists Or Flags.CreateFolderFlags.Unicode, "IPF.Note", Nothing, False)
                                        End Using
                                    End If

                                    Using FreeBusyFolder
                                        Using NewFreeBusyMessageEntryID As Message = LocalFreeBusyDataMessage.CopyToFolder(FreeBusyFolder, False)
                                            Dim PropValues As New List(Of Byte())
                                            ' The four-element array keeps slots 0 and 2 empty,
                                            ' places the copied message in slot 1 and the folder
                                            ' in slot 3, matching the indexes read above.
                                            PropValues.Add(New Byte() {})
                                            PropValues.Add(NewFreeBusyMessageEntryID.EntryID)
                                            PropValues.Add(New Byte() {})
                                            PropValues.Add(FreeBusyFolder.EntryID)

                                            TargetInbox.BinaryArrayProp(Tags.PR_FREEBUSY_ENTRYIDS) = PropValues.ToArray

                                            Using TargetRoot As Folder = targetStore.GetNonIPMSubTreeFolder(Flags.StoreOpenEntryFlags.BestAccess Or Flags.StoreOpenEntryFlags.Modify)
                                                ' The same array is written to both the target Inbox
                                                ' and the non-IPM root.
                                                TargetRoot.BinaryArrayProp(Tags.PR_FREEBUSY_ENTRYIDS) = PropValues.ToArray
                                            End Using
                                        End Using
                                    End Using
                                End Using
                                Return True
                            Catch ex As Exception
                                File.AppendAllText(String.Format("{0}\UnhandledExceptions.txt", My.Application.Info.DirectoryPath), String.Format("{0:s}:: {1} - Current Method: MailboxMigration.DoToolsOptionsDelegatesData{2}{3}{4}{5}{6}{7}{8}", Now, Process.GetCurrentProcess.ProcessName, vbCrLf, vbTab, ex.Message, vbCrLf, Replace(ex.StackTrace, "Ellerix", "Application"), vbCrLf, vbCrLf))
                            End Try
                        End If
                    End Using

                Catch ex As Exception
                    File.AppendAllText(String.Format("{0}\UnhandledExceptions.txt", My.Application.Info.DirectoryPath), String.Format("{0:s}:: {1} - Current Method: MailboxMigration.DoToolsOptionsDelegatesData{2}{3}{4}{5}{6}{7}{8}", Now, Process.GetCurrentProcess.ProcessName, vbCrLf, vbTab, ex.Message, vbCrLf, Replace(ex.StackTrace, "Ellerix", "Application"), vbCrLf, vbCrLf))
                    Return False

                End Try
            End If

        Catch ex As Exception
            IO.File.AppendAllText(String.Format("{0}\UnhandledExceptions.txt", My.Application.Info.DirectoryPath), String.Format("{0:s}:: {1} - Current Method: MailboxMigration.DoToolsOptionsDelegatesData{2}{3}{4}{5}{6}{7}{8}", Now, Process.GetCurrentProcess.ProcessName, vbCrLf, vbTab, ex.Message, vbCrLf, Replace(ex.StackTrace, "Ellerix", "Application"), vbCrLf, vbCrLf))
        End Try

    End Function


End Class
