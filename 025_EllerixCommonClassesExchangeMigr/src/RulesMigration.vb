' Copies the Inbox server-side rules of a source MAPI mailbox store into a destination store and
' rewrites the parts of each rule that point into the source mailbox. DoRulesMigration opens both
' inboxes and address books into module fields. It tags each migrated rule name with its source
' rule ID, so a rerun updates the earlier copy instead of adding a second one. Each action goes to
' a Translate helper that re-targets folders, reply templates or recipients. Out-of-office rules
' are gathered separately and handed to DoOutOfOfficeRuleMigration, which also rewrites the
' destination's OOF settings message and template items.
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports Mapi.NET
Imports Mapi.NET.Enums
Imports Mapi.NET.Flags
Imports Mapi.NET.Wrappers

''' <summary>
''' State lives in module-level fields that DoRulesMigration fills and every private helper reads,
''' so the helpers only work while a DoRulesMigration call is running. A second call running at the
''' same time would overwrite the first call's stores, inboxes and callback.
''' </summary>
Public Module RulesMigration
#Region "Properties"
    ''' <summary>
    ''' Supplied by the caller and never disposed here; the Finally block in DoRulesMigration
    ''' releases only the inboxes and address books.
    ''' </summary>
    Private _srcMailboxStore As Store
    ''' <summary>
    ''' Opened by DoRulesMigration with Modify and BestAccess and used as the source of rules to
    ''' copy; disposed and cleared when DoRulesMigration ends.
    ''' </summary>
    Private _srcInbox As Folder
    ''' <summary>
    ''' Used by TranslateForwardAction to resolve address-book recipients against the source
    ''' session.
    ''' </summary>
    Private _srcAB As COM.IAddrBook
    Private _dstAB As COM.IAddrBook
    ''' <summary>
    ''' Destination store; the OOF helpers write its OutOfOffice flag, its settings message and its
    ''' non-IPM subtree items.
    ''' </summary>
    Private _dstMailboxStore As Store
    ''' <summary>
    ''' Receives every saved rule, every copied reply or OOF template and every associated-item
    ''' deletion made through RemoveRuleMessages.
    ''' </summary>
    Private _dstInbox As Folder
    Private _outOfOfficeScriptFile As String
    Private _logFileName As String
    Public Enum SourceOrDestination
        Unknown
        Source
        Destination
    End Enum
    ''' <summary>
    ''' Progress callback; every call in this module passes RuleMigration as the event type, a
    ''' literal False for the cancel flag and Nothing for the event data.
    ''' </summary>
    Public Delegate Sub StatusEvent(ByVal EventType As MailboxMigration.EventTypes, ByVal EventMessage As String, ByRef cancelOperation As Boolean, ByVal EventData() As DictionaryEntry)
    ''' <summary>
    ''' Set on each DoRulesMigration call and left in place after it returns, so the helpers can
    ''' report through it.
    ''' </summary>
    Private _statusEvent As StatusEvent
#End Region
#Region "Public interface"

    ''' <summary>
    ''' Caller must pass open stores that both have a Session, and a non-null statusEvent, because
    ''' the callback is invoked without a null check. A failure outside the per-action and per-save
    ''' handlers propagates to the caller after the Finally block has released the inboxes and
    ''' address books.
    ''' </summary>
    Public Sub DoRulesMigration(ByVal srcStore As Store, ByVal dstStore As Store, ByVal statusEvent As StatusEvent)
        _statusEvent = statusEvent
        Try
            _srcMailboxStore = srcStore
            _dstMailboxStore = dstStore
            ' Address books are opened with NoDialog so the session never prompts; only _srcAB is
            ' read later, by the forward translation.
            _srcAB = srcStore.Session.GetAddrBook(OpenAddressBookFlags.NoDialog, IntPtr.Zero)
            _dstAB = dstStore.Session.GetAddrBook(OpenAddressBookFlags.NoDialog, IntPtr.Zero)

            ' Both inboxes are opened with the same Modify and BestAccess flags: rules are read
            ' from the source inbox and saved into the destination inbox.
            _srcInbox = srcStore.GetInboxFolder(StoreOpenEntryFlags.Modify Or StoreOpenEntryFlags.BestAccess)
            _dstInbox = dstStore.GetInboxFolder(StoreOpenEntryFlags.Modify Or StoreOpenEntryFlags.BestAccess)

            ' Rules bound for the destination, already rewritten, in source order.
            Dim rulesToSave As New List(Of Rule)
            ' Maps a source rule ID, taken from a destination rule name's migration tag, to the ID
            ' that rule has in the destination.
            Dim MigToDstMap As New Dictionary(Of Long, Long)
            ' Out-of-office rules are kept apart because they are saved by
            ' DoOutOfOfficeRuleMigration, not by the general save loop.
            Dim OofRules As New List(Of Rule)

            ' Matches the tag appended to migrated names, such as
            ' "[MigratedID:0x000000000000001A]", and captures the 16 hex digits as the group "id";
            ' IgnoreCase also accepts lower-case hex.
            Dim rx As New Regex("\[MigratedID:0x(?<id>[0-9a-f]{16})\]", RegexOptions.Compiled Or RegexOptions.IgnoreCase)

            _statusEvent.Invoke(MailboxMigration.EventTypes.RuleMigration, "Checking target mailbox for previously migrated rules...", False, Nothing)
            Dim DstRuleCount As Integer = 0
            ' Scans the destination before any change so that rules copied by an earlier run can
            ' be found again by their tag.
            For Each dstRule In _dstInbox.IterateRules()
                DstRuleCount += 1
                Dim ma As Match = rx.Match(dstRule.Name)
                If ma.Success Then
                    _statusEvent.Invoke(MailboxMigration.EventTypes.RuleMigration, "**** Found previously migrated rule: " & dstRule.Name, False, Nothing)
                    ' For a tag of 000000000000001A, Long.Parse with HexNumber gives 26, so source
                    ' rule 26 maps to this destination rule's ID. Sixteen digits with the top bit
                    ' set parse to a negative Long, and "X16" below writes the same digits back,
                    ' so the round trip holds. If two destination rules carry the same tag, the
                    ' one seen last wins.
                    MigToDstMap(Long.Parse(ma.Groups("id").Value, NumberStyles.HexNumber)) = dstRule.ID
                End If
            Next
            _statusEvent.Invoke(MailboxMigration.EventTypes.RuleMigration, String.Format("A total of {0} rules were found on the target mailbox.", DstRuleCount), False, Nothing)
            _statusEvent.Invoke(MailboxMigration.EventTypes.RuleMigration, "Collecting source rules for migration...", False, Nothing)
            Dim RuleCount As Integer = 0
            ' Only rules whose provider name starts with "RuleOrganizer" are rewritten and saved;
            ' the two OOF providers are collected; rules of any other provider are counted and
            ' then ignored.
            For Each rule As Rule In _srcInbox.IterateRules()
                RuleCount += 1
                ' The legacy OOF provider must match exactly, ignoring case, while the modern one
                ' only has to end with the assistant name.
                If rule.ProviderName.Equals("MSFT:TDX OOF Rules", StringComparison.OrdinalIgnoreCase) Then
                    ' OOF rules are collected only while the source store reports OutOfOffice as
                    ' on; otherwise they are reported and dropped.
                    If _srcMailboxStore.OutOfOffice Then
                        _statusEvent.Invoke(MailboxMigration.EventTypes.RuleMigration, "Found legacy Out-of-office rule.", False, Nothing)

                        OofRules.Add(rule)
                    Else
                        _statusEvent.Invoke(MailboxMigration.EventTypes.RuleMigration, "The source mailbox is not currently enabled for Out-of-office. Legacy OOF Rule will be skiped.", False, Nothing)
                    End If
                ElseIf rule.ProviderName.EndsWith("Microsoft Exchange OOF Assistant", StringComparison.OrdinalIgnoreCase) Then
                    If _srcMailboxStore.OutOfOffice Then
                        _statusEvent.Invoke(MailboxMigration.EventTypes.RuleMigration, "Found modern Out-of-office rule.", False, Nothing)

                        OofRules.Add(rule)
                    Else
                        _statusEvent.Invoke(MailboxMigration.EventTypes.RuleMigration, "The source mailbox is not currently enabled for Out-of-office. Modern OOF Rule will be skiped.", False, Nothing)
                    End If
                ElseIf rule.ProviderName.StartsWith("RuleOrganizer", StringComparison.OrdinalIgnoreCase) Then
                    ' A rule with no actions gets an empty array so that the Length in the message
                    ' below and the action loop both work.
                    If rule.RuleActions Is Nothing Then rule.RuleActions = New RuleAction() {}
                    _statusEvent.Invoke(MailboxMigration.EventTypes.RuleMigration, String.Format("Found Rule: {0} with {1} action{2}", rule.Name, rule.RuleActions.Length, If(rule.RuleActions.Length = 1, "", "s")), False, Nothing)
                    For Each ra In rule.RuleActions
                        Try
                            ' Each translate helper changes the action object in place, so the
                            ' rule saved later carries the rewritten references.
                            Select Case ra.ActionType
                                Case ActionType.MoveToFolder
                                    _statusEvent.Invoke(MailboxMigration.EventTypes.RuleMigration, "Translating Move-To-Folder action of rule...", False, Nothing)
                                    TranslateMoveAction(ra)
                                Case ActionType.CopyToFolder
                                    _statusEvent.Invoke(MailboxMigration.EventTypes.RuleMigration, "Translating Copy-To-Folder action of rule...", False, Nothing)
                                    TranslateCopyAction(ra)
                                Case ActionType.ForwardTo
                                    _statusEvent.Invoke(MailboxMigration.EventTypes.RuleMigration, "Translating Forward-To action of rule...", False, Nothing)
                                    TranslateForwardAction(ra, rule.ProviderName)
                                Case ActionType.Reply
                                    _statusEvent.Invoke(MailboxMigration.EventTypes.RuleMigration, "Translating Reply-To action of rule...", False, Nothing)
                                    TranslateReplyAction(ra)
                                Case ActionType.Defer
                                    ' Deferred actions are left untouched; the message warns that
                                    ' the user may need to adjust them.
                                    _statusEvent.Invoke(MailboxMigration.EventTypes.RuleMigration, "This is a client-only rule.  It will be copied as-is.  User may need to make updates after copy.", False, Nothing)
                                Case ActionType.OofReply
                                    ' Continue For moves on to the next action, so an OofReply
                                    ' action inside a RuleOrganizer rule is saved unchanged.
                                    Continue For
                                Case Else
                                    _statusEvent.Invoke(MailboxMigration.EventTypes.RuleMigration, String.Format("{0} action will be copied as-is and should work without issue or user action.", (ra.ActionType.ToString)), False, Nothing)
                            End Select
                        Catch ex As Exception
                            ' A failure in one action is reported with its full exception text,
                            ' and the loop continues, so the rule is still saved with that action
                            ' as it stood.
                            _statusEvent.Invoke(MailboxMigration.EventTypes.RuleMigration, String.Format("Failed to process rule action.  User may be required to fix manually: {0}", ex.ToString), False, Nothing)
                        End Try
                    Next
                    ' A source ID found in the map means an earlier run already created this rule,
                    ' so the destination copy is modified in place instead of a duplicate being
                    ' made.
                    If MigToDstMap.ContainsKey(rule.ID) Then
                        rule.RuleUpdateOperation = RuleUpdateOperation.ModifyRuleOrDeleteAndReaddRule
                        ' Any earlier migration tag is stripped and the name trimmed before the
                        ' new tag is added, so names never collect several tags.
                        rule.Name = rx.Replace(rule.Name, "").Trim
                        ' The name is padded with spaces to 80 characters and then tagged. For
                        ' example, "Invoices" with source ID 26 becomes "Invoices" plus 72 spaces
                        ' followed by "[MigratedID:0x000000000000001A]". A name longer than 80
                        ' characters is not padded or cut.
                        rule.Name = String.Format("{0}[MigratedID:0x{1}]", rule.Name.PadRight(80, " "c), rule.ID.Value.ToString("X16"))
                        ' The source ID was already written into the tag above, so it can now be
                        ' swapped for the destination ID that the modify operation targets.
                        rule.ID = MigToDstMap(rule.ID)
                        ' The instance key belongs to the source store, so it is cleared in both
                        ' branches.
                        rule.InstanceKey = Nothing
                    Else
                        rule.RuleUpdateOperation = RuleUpdateOperation.CreateNewRule
                        rule.Name = rx.Replace(rule.Name, "").Trim
                        rule.Name = String.Format("{0}[MigratedID:0x{1}]", rule.Name.PadRight(80, " "c), rule.ID.Value.ToString("X16"))
                        ' New rules carry no ID, so the destination assigns one.
                        rule.ID = Nothing
                        rule.InstanceKey = Nothing
                    End If
                    If rule.Condition IsNot Nothing Then
                        _statusEvent.Invoke(MailboxMigration.EventTypes.RuleMigration, String.Format("Processing rule conditions for rule {0}: {1}{2}", rule.Name, vbCrLf, rule.Condition), False, Nothing)
                        ' Rewrites the condition tree in place, starting at its root node, before
                        ' the rule is queued for saving.
                        ProcessRuleCondition(rule.Condition.FirstNode)
                    End If
                    rulesToSave.Add(rule)
                End If
            Next
            _statusEvent.Invoke(MailboxMigration.EventTypes.RuleMigration, String.Format("A total of {0} rules were found on the source mailbox.", RuleCount), False, Nothing)
            ' With no RuleOrganizer rules, the destination's rule-organizer messages are left
            ' alone as well.
            If rulesToSave.Count = 0 Then
                'nothing to do
            Else
                _statusEvent.Invoke(MailboxMigration.EventTypes.RuleMigration, "A total of " & rulesToSave.Count & " rules will be applied to the target mailbox.", False, Nothing)
                ' Existing associated messages of these two classes in the destination inbox are
                ' deleted before any rule is written.
                RemoveRuleMessages("IPM.RuleOrganizer", "Schedule+ EMS Interface")
                For Each rule In rulesToSave
                    _statusEvent.Invoke(MailboxMigration.EventTypes.RuleMigration, "Attempting to save the rule, " & rule.Name & " to the target mailbox...", False, Nothing)
                    Try
                        ' Rules are saved one per call, so a rejected rule is reported and skipped
                        ' while the others are still saved.
                        _dstInbox.SaveRules(New Rule() {rule})
                        _statusEvent.Invoke(MailboxMigration.EventTypes.RuleMigration, "Rule saved successfully.", False, Nothing)
                    Catch ex As Exception
                        _statusEvent.Invoke(MailboxMigration.EventTypes.RuleMigration, "Unable to save the rule: " & ex.Message, False, Nothing)
                        _statusEvent.Invoke(MailboxMigration.EventTypes.RuleMigration, ex.ToString.Replace(vbCrLf, vbCrLf & vbTab), False, Nothing)
                    End Try
                Next
            End If
            ' OOF rules are handled only after the regular rules have been saved.
            If OofRules.Count <> 0 Then DoOutOfOfficeRuleMigration(OofRules)

            _statusEvent.Invoke(MailboxMigration.EventTypes.RuleMigration, "Rule migration completed.", False, Nothing)
        Finally
            ' Disposes only what this method opened; the stores belong to the caller. Fields are
            ' cleared so that no helper can reach a disposed object after the run.
            _srcInbox?.Dispose()
            _dstInbox?.Dispose()
            _srcAB?.Dispose()
            _dstAB?.Dispose()
            _srcInbox = Nothing
            _dstInbox = Nothing
            _srcAB = Nothing
            _dstAB = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Takes the OOF rules collected from the source inbox and decides by count and name which
    ''' translation applies. The helpers append delete-rule entries to the same list, and every
    ''' entry is then saved in list order.
    ''' </summary>
    Private Sub DoOutOfOfficeRuleMigration(ByVal oofRules As List(Of Rule))
        ' Checked again here so the method does nothing when the source store is not out of
        ' office.
        If _srcMailboxStore.OutOfOffice = False Then Exit Sub
        _statusEvent.Invoke(MailboxMigration.EventTypes.RuleMigration, "Starting Out-of-office rule migration...", False, Nothing)
        ' Filled by the translate helpers with destination OOF template items to delete once
        ' translation is done.
        Dim OofTemplatesToDelete As New List(Of EntryID)

        ' Runs before the count checks, so existing legacy OOF rule messages and OOF template
        ' items are removed from the destination inbox even when the method exits below.
        RemoveRuleMessages("MSFT:TDX OOF Rules", "IPM.Note.Rules.OofTemplate.Microsoft")
        ' More than two OOF rules fit neither known layout, so nothing more is done.
        If oofRules.Count > 2 Then Exit Sub
        If oofRules.Count = 2 Then
            ' The two names are joined and must contain both sender kinds in either order. For
            ' example, "Microsoft.Exchange.OOF.InternalSenders.Global" joined with
            ' "Microsoft.Exchange.OOF.AllExternalSenders.Global" matches the first alternative;
            ' any other pair ends the method.
            If Regex.IsMatch(oofRules(0).Name & oofRules(1).Name, "(?:InternalSenders.+ExternalSenders|ExternalSenders.+InternalSenders)", RegexOptions.IgnoreCase) = False Then Exit Sub
            _statusEvent.Invoke(MailboxMigration.EventTypes.RuleMigration, "Translating modern OOF rules...", False, Nothing)

            'Modern OOF Setup
            If Regex.IsMatch(oofRules(0).Name, "InternalSenders", RegexOptions.IgnoreCase) Then
                ' Whichever rule's name contains InternalSenders is passed as the internal rule,
                ' whatever order the source listed them in.
                TranslateModernOOFActions(oofRules(0), oofRules(1), oofRules, OofTemplatesToDelete)
            Else
                TranslateModernOOFActions(oofRules(1), oofRules(0), oofRules, OofTemplatesToDelete)
            End If
        ElseIf oofRules.Count = 1 Then
            ' A single rule from the legacy provider is converted by TranslateLegacyOOFAction.
            If oofRules(0).ProviderName.Equals("MSFT:TDX OOF Rules", StringComparison.OrdinalIgnoreCase) Then
                'Legacy OOF
                _statusEvent.Invoke(MailboxMigration.EventTypes.RuleMigration, "Translating legacy OOF rule...", False, Nothing)
                TranslateLegacyOOFAction(oofRules(0), oofRules, OofTemplatesToDelete)
            ElseIf oofRules(0).Name.Equals("Microsoft.Exchange.OOF.InternalSenders.Global", StringComparison.OrdinalIgnoreCase) Then
                'Modern OOF, internal senders only
                Dim placeholder As Rule = Nothing
                _statusEvent.Invoke(MailboxMigration.EventTypes.RuleMigration, "Translating modern, internal senders only rule...", False, Nothing)
                ' The placeholder stands in for the missing external rule, passed ByRef. It is
                ' appended only if it comes back set.
                TranslateModernOOFActions(oofRules(0), placeholder, oofRules, OofTemplatesToDelete)
                If placeholder IsNot Nothing Then oofRules.Add(placeholder)
            Else
                'oof rule is disabled
                Exit Sub
            End If
        Else
            Exit Sub
        End If

        ' A nonzero count converts to True.
        If OofTemplatesToDelete.Count Then
            Using nonIpm As Folder = _dstMailboxStore.GetNonIPMSubTreeFolder(StoreOpenEntryFlags.Modify Or StoreOpenEntryFlags.BestAccess)
                For Each eid In OofTemplatesToDelete
                    nonIpm.DeleteItem(eid, DeleteMsgFlags.HardDelete, IntPtr.Zero)
                Next
            End Using
        End If

        _statusEvent.Invoke(MailboxMigration.EventTypes.RuleMigration, "Attempting to set OOF rules on target mailbox...", False, Nothing)
        ' Saves each entry in order. For a modern pair, the two new rules are created first and
        ' the delete entries for the old global rules appended by the helper run after them.
        For Each rule In oofRules
            _dstInbox.SaveRules(New Rule() {rule})
        Next
        _statusEvent.Invoke(MailboxMigration.EventTypes.RuleMigration, "Completed.", False, Nothing)

    End Sub

    ''' <summary>
    ''' Walks a rule's restriction tree recursively and blanks out address-book entry IDs stored in
    ''' comment restrictions, because those IDs come from the source address book. Nothing is
    ''' returned; the PropValue arrays are changed in place.
    ''' </summary>
    Private Sub ProcessRuleCondition(ByVal res As TreeNode(Of RestrictionTypes))
        If res Is Nothing Then Exit Sub
        Select Case res.Value
            ' AND, OR and NOT nodes only group other restrictions, so their children are visited.
            Case Enums.RestrictionTypes.[AND], Enums.RestrictionTypes.[OR], Enums.RestrictionTypes.[NOT]
                If res.Count Then
                    For Each child In res
                        ProcessRuleCondition(child)
                    Next
                End If
            ' Only recipient subrestrictions are descended into; subrestrictions of any other
            ' subtype, and their children, are left as they are.
            Case Enums.RestrictionTypes.SUBRESTRICTION
                If res.Properties("subtype") = "recip" Then
                    For Each child In res
                        ProcessRuleCondition(child)
                    Next
                End If
            ' Comment nodes keep their property values in the "comments" entry and may also have
            ' child restrictions.
            Case Enums.RestrictionTypes.COMMENT
                If res.Properties.Count Then
                    If res.Properties.ContainsKey("comments") Then
                        Dim proparray As PropValue() = res.Properties("comments")
                        If proparray IsNot Nothing Then
                            For i As Integer = 0 To proparray.Length - 1
                                ' Only binary values are tried as entry IDs; other property types
                                ' are skipped.
                                If proparray(i).PropTag.Type = MAPITypes.PT_BINARY Then
                                    Try
                                        ' Parse failures are swallowed, so a binary value that is
                                        ' not an entry ID stays unchanged.
                                        Dim eid As EntryID = EntryID.FromBytes(proparray(i).Bytes)
                                        If eid IsNot Nothing AndAlso eid.EntryIDType = EIDs.EntryIDTypes.AddressBookEID OrElse eid.EntryIDType = EIDs.EntryIDTypes.ContactAddressBookEID Then
                                            ' The value is replaced by an empty byte array rather
                                            ' than removed, so the array keeps its length and
                                            ' order.
                                            proparray(i).Bytes = New Byte() {}
                                        End If
                                    Catch ex As Exception
                                    End Try
                                End If
                            Next
                        End If
                    End If
                End If
                ' Children of a comment node are visited whether or not its properties were
                ' changed.
                If res.Count Then
                    For Each child In res
                        ProcessRuleCondition(child)
                    Next
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Deletes every associated (hidden) item in the destination inbox whose message class equals
    ''' any of the given classes, ignoring case. Rows without a message class are skipped. Deletion
    ''' uses flag 0, unlike the HardDelete used for the non-IPM subtree.
    ''' </summary>
    Private Sub RemoveRuleMessages(ByVal ParamArray MessageClasses() As String)
        _dstInbox.ProcessAssociatedContents(
            Sub(ByVal row As Wrappers.TableRow, ByVal tag As Object, ByRef cancel As Boolean)
                If row.HasPropID(Tags.PR_MESSAGE_CLASS) Then
                    Dim messageClass As String = row.TextProp(TagTypes.Strings.PR_MESSAGE_CLASS)
                    If MessageClasses.Any(
                            Function(__ As String) As Boolean
                                Return __.Equals(messageClass, StringComparison.OrdinalIgnoreCase)
                            End Function
                        ) Then
                        _dstInbox.DeleteItem(row.EntryIDProp(TagTypes.EntryIDs.PR_ENTRYID), 0, IntPtr.Zero)
                    End If
                End If
            End Sub,
            20,
            New Tags() {Tags.PR_NULL, Tags.PR_ENTRYID, Tags.PR_MESSAGE_CLASS}
        )
    End Sub
    ''' <summary>
    ''' Copies the reply template named by the action from the source store into the destination
    ''' inbox and points the action at the copy. If the source template cannot be opened, the action
    ''' is left unchanged.
    ''' </summary>
    Private Sub TranslateReplyAction(ByVal reply As ReplyAction)
        Using msg As Message = _srcMailboxStore.ItemFromID(reply.ReplyID, StoreOpenEntryFlags.BestAccess Or StoreOpenEntryFlags.EmsABOneOffMap)
            If msg Is Nothing Then Exit Sub
            ' ReplyID is updated inside the Using block so the copy's entry ID is read before the
            ' copy is disposed.
            Using msg2 As Message = msg.CopyToFolder(_dstInbox, True)
                reply.ReplyID = msg2.EntryID
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Prepares a modern internal/external OOF rule pair for creation in the destination. It queues
    ''' delete entries for any destination rules that already use the two global names, queues
    ''' existing OOF template items for deletion, copies each reply template, and writes the OOF
    ''' settings message. The passed rule objects are changed in place; new entries are appended to
    ''' rules.
    ''' </summary>
    Private Sub TranslateModernOOFActions(ByVal internal As Rule, ByRef external As Rule, ByVal rules As List(Of Rule), ByVal OofTemplatesToDelete As List(Of EntryID))
        Dim InternalOOFRules As New List(Of Long)
        Dim ExternalOOFRules As New List(Of Long)
        ' The IDs are collected first so that the matching destination rules can be deleted
        ' through the caller's save loop.
        For Each rule In _dstInbox.IterateRules
            If rule.Name.Equals("Microsoft.Exchange.OOF.InternalSenders.Global", StringComparison.OrdinalIgnoreCase) Then
                InternalOOFRules.Add(rule.ID)
            ElseIf rule.Name.Equals("Microsoft.Exchange.OOF.AllExternalSenders.Global", StringComparison.OrdinalIgnoreCase) Then
                ExternalOOFRules.Add(rule.ID)
            End If
        Next
        ' The templates are listed before the copies below are made, so the new copies never end
        ' up in the deletion list.
        _dstInbox.ProcessAssociatedContents(
            Sub(ByVal row As Wrappers.TableRow, ByVal tag As Object, ByRef cancel As Boolean)
                If row.TextProp(TagTypes.Strings.PR_MESSAGE_CLASS).Equals("IPM.Note.Rules.OofTemplate.Microsoft", StringComparison.OrdinalIgnoreCase) Then
                    OofTemplatesToDelete.Add(row.EntryID)
                End If
            End Sub, 1,
                New Tags() {Tags.PR_NULL, Tags.PR_MESSAGE_CLASS, Tags.PR_ENTRYID})
        ' A delete entry needs only the ID and the DeleteRule operation.
        If InternalOOFRules.Count Then
            For Each id In InternalOOFRules
                Dim rule As New Rule
                rule.ID = id
                rule.RuleUpdateOperation = RuleUpdateOperation.DeleteRule
                rules.Add(rule)
            Next
        End If
        ' The source rule is recreated in the destination, so its source ID and instance key are
        ' dropped.
        internal.RuleUpdateOperation = RuleUpdateOperation.CreateNewRule
        internal.ID = Nothing
        internal.InstanceKey = Nothing
        ' Only the first OofReply action is handled; a rule without one still gets created, but no
        ' template is copied.
        Dim OutOfOffice As OOFReplyAction = internal.RuleActions.FirstOrDefault(Function(__) (__.ActionType = ActionType.OofReply))
        If OutOfOffice IsNot Nothing Then
            Using in_msg As Message = _srcMailboxStore.ItemFromID(OutOfOffice.ReplyID, StoreOpenEntryFlags.Modify Or StoreOpenEntryFlags.BestAccess)
                If in_msg IsNot Nothing Then
                    Using out_msg As Message = in_msg.CopyToFolder(_dstInbox, True)
                        ' The copied template is stamped with the action's ReplyTemplateID GUID
                        ' bytes, which is how the template and the rule action are paired.
                        out_msg.BinaryProp(TagTypes.Binaries.PR_OOF_TEMPLATE) = OutOfOffice.ReplyTemplateID.ToByteArray
                        out_msg.SaveChanges(False)
                    End Using
                End If
            End Using
        End If
        ' Without an external rule, any external global rule already in the destination is still
        ' queued for deletion, so only the internal rule remains.
        If external IsNot Nothing Then
            If ExternalOOFRules.Count Then
                For Each id In ExternalOOFRules
                    Dim rule As New Rule
                    rule.ID = id
                    rule.RuleUpdateOperation = RuleUpdateOperation.DeleteRule
                    rules.Add(rule)
                Next
            End If
            external.RuleUpdateOperation = RuleUpdateOperation.CreateNewRule
            external.ID = Nothing
            external.InstanceKey = Nothing
            Dim ExternalOutOfOffice As OOFReplyAction = external.RuleActions.FirstOrDefault(Function(__) (__.ActionType = ActionType.OofReply))
            If ExternalOutOfOffice IsNot Nothing Then
                Using in_msg As Message = _srcMailboxStore.ItemFromID(ExternalOutOfOffice.ReplyID, StoreOpenEntryFlags.Modify Or StoreOpenEntryFlags.BestAccess)
                    If in_msg IsNot Nothing Then
                        Using out_msg As Message = in_msg.CopyToFolder(_dstInbox, True)
                            out_msg.BinaryProp(TagTypes.Binaries.PR_OOF_TEMPLATE) = ExternalOutOfOffice.ReplyTemplateID.ToByteArray
                            out_msg.SaveChanges(False)
                        End Using
                    End If
                End Using
            End If
        Else
            If ExternalOOFRules.Count Then
                For Each id In ExternalOOFRules
                    Dim rule As New Rule
                    rule.ID = id
                    rule.RuleUpdateOperation = RuleUpdateOperation.DeleteRule
                    rules.Add(rule)
                Next
            End If
        End If
        ' The OOF settings XML is read from the message named by the source store's
        ' PR_FREEBUSY_ENTRYIDS and written to the destination's counterpart, or to a new item in
        ' the destination non-IPM subtree.
        Using nonIpm As Folder = _dstMailboxStore.GetNonIPMSubTreeFolder(StoreOpenEntryFlags.Modify Or StoreOpenEntryFlags.BestAccess)
            ' The null-conditional operators leave the entry ID Nothing when the store lacks the
            ' property.
            Dim srcEID As EntryID = _srcMailboxStore.Prop(Tags.PR_FREEBUSY_ENTRYIDS)?.AsEntryID
            Dim dstEID As EntryID = _dstMailboxStore.Prop(Tags.PR_FREEBUSY_ENTRYIDS)?.AsEntryID
            Dim oofSettingsXml As String = ""
            If srcEID IsNot Nothing Then
                Using msg As Message = _srcMailboxStore.ItemFromID(srcEID, StoreOpenEntryFlags.BestAccess)
                    If msg IsNot Nothing Then
                        oofSettingsXml = msg.Body
                    End If
                End Using
            End If
            ' A missing or blank source body is replaced by generated default settings: enabled,
            ' external audience All, and generic internal and external replies.
            If String.IsNullOrWhiteSpace(oofSettingsXml) Then
                ' The start is now and the end one day later, both written in the "s" sortable
                ' format with a separate "Z" text node appended, so the value reads as UTC.
                Dim t As Date = Date.UtcNow
                Dim userOOFSettings As New Xml.Linq.XDocument(New Xml.Linq.XDeclaration("1.0", "utf-16", Nothing))
                userOOFSettings.Add(
                    New Xml.Linq.XElement(Xml.Linq.XName.Get("UserOofSettings", ""),
                                          New Xml.Linq.XAttribute(Xml.Linq.XName.Get("xsd", "http://www.w3.org/2000/xmlns/"),
                                                                  "http://www.w3.org/2001/XMLSchema"),
                                          New Xml.Linq.XAttribute(Xml.Linq.XName.Get("xsi", "http://www.w3.org/2000/xmlns/"),
                                                                  "http://www.w3.org/2001/XMLSchema-instance"),
                                                        New Xml.Linq.XElement(Xml.Linq.XName.Get("Duration", ""),
                                                                 New Xml.Linq.XElement(Xml.Linq.XName.Get("StartTime", "http://schemas.microsoft.com/exchange/services/2006/types"),
                                                                                        New Xml.Linq.XAttribute(Xml.Linq.XName.Get("xmlns", ""),
                                                                                                                "http://schemas.microsoft.com/exchange/services/2006/types"),
                                                                                        t.ToString("s"), "Z"
                                                                                        ),
                                                                 New Xml.Linq.XElement(Xml.Linq.XName.Get("EndTime", "http://schemas.microsoft.com/exchange/services/2006/types"),
                                                                                        New Xml.Linq.XAttribute(Xml.Linq.XName.Get("xmlns", ""),
                                                                                                                "http://schemas.microsoft.com/exchange/services/2006/types"),
                                                                                                            t.AddDays(1).ToString("s"), "Z"
                                                                                        )
                                                                 ),
                                                        New Xml.Linq.XElement(Xml.Linq.XName.Get("OofState", ""),
                                                                                "Enabled"
                                                                ),
                                                        New Xml.Linq.XElement(Xml.Linq.XName.Get("ExternalAudience", ""),
                                                                                "All"
                                                                ),
                                                        New Xml.Linq.XElement(Xml.Linq.XName.Get("InternalReply", ""),
                                                                            New Xml.Linq.XElement(Xml.Linq.XName.Get("Message", ""),
                                                                                "Out of the office." & vbLf & "                                                    "
                                                                                )
                                                                ),
                                                        New Xml.Linq.XElement(Xml.Linq.XName.Get("ExternalReply", ""),
                                                                            New Xml.Linq.XElement(Xml.Linq.XName.Get("Message", ""),
                                                                                "Out of the office." & vbLf & "                                                    "
                                                                                )
                                                                ),
                                                        New Xml.Linq.XElement(Xml.Linq.XName.Get("SetByLegacyClient", ""),
                                                                                "false"
                                                                ),
                                                        New Xml.Linq.XElement(Xml.Linq.XName.Get("UserChangeTime", ""),
                                                                                 "9999-12-31T23:59:59.9999999"
                                                                             )
                    )
                )
                ' ToString on the XDocument yields the element tree as text; the XML declaration
                ' is not part of that string.
                oofSettingsXml = userOOFSettings.ToString
            End If
            Dim oofSettingsMessage As Message = Nothing
            If dstEID IsNot Nothing Then
                ' The existing destination settings message is reused when the store points to one
                ' and it opens.
                oofSettingsMessage = _dstMailboxStore.ItemFromID(dstEID, StoreOpenEntryFlags.Modify Or StoreOpenEntryFlags.DeferredErrors Or StoreOpenEntryFlags.BestAccess Or StoreOpenEntryFlags.NoCache)
            End If
            Try
                ' A new settings message is created in the non-IPM subtree only when no existing
                ' one could be opened.
                If oofSettingsMessage Is Nothing Then oofSettingsMessage = nonIpm.NewItem(0, PR_MESSAGE_FLAGS.MSGFLAG_READ Or PR_MESSAGE_FLAGS.MSGFLAG_UNSENT Or PR_MESSAGE_FLAGS.MSGFLAG_EVERREAD, "IPM.Microsoft.OOF.UserOofSettings", "")
                If oofSettingsMessage IsNot Nothing Then
                    oofSettingsMessage.Body = oofSettingsXml
                    oofSettingsMessage.SaveChanges(False)
                    ' The lambda below reads dstEID when it runs, so reassigning it here to the
                    ' saved message's ID keeps that message out of the deletion list.
                    dstEID = oofSettingsMessage.EntryID
                    Dim nonipmMessages As New List(Of EntryID)
                    ' Other settings messages in the non-IPM subtree are hard-deleted, leaving the
                    ' one just saved.
                    nonIpm.ProcessContents(
                        Sub(ByVal row As Wrappers.TableRow, ByVal tag As Object, ByRef cancel As Boolean)
                            If row.EntryID <> dstEID AndAlso row.TextProp(TagTypes.Strings.PR_MESSAGE_CLASS).Equals("IPM.Microsoft.OOF.UserOofSettings", StringComparison.OrdinalIgnoreCase) Then
                                nonipmMessages.Add(row.EntryID)
                            End If
                        End Sub, 1,
                        New Tags() {Tags.PR_NULL, Tags.PR_ENTRYID, Tags.PR_MESSAGE_CLASS}
)
                    ' Deletions happen after the contents scan finishes, not inside the callback
                    ' that walks the table.
                    For Each eid In nonipmMessages
                        nonIpm.DeleteItem(eid, DeleteMsgFlags.HardDelete, IntPtr.Zero)
                    Next
                End If
            Finally
                ' The settings message is released even if saving or the cleanup throws; nonIpm is
                ' released by its Using block.
                If oofSettingsMessage IsNot Nothing Then oofSettingsMessage.Dispose()
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Converts a legacy OOF rule for the destination. It copies the store's OutOfOffice flag and
    ''' the reply template and points the action at the copy. When the destination server's major
    ''' version is 15 or higher, it also rebuilds the rule as the internal and external global rule
    ''' pair and writes matching OOF settings XML.
    ''' </summary>
    Private Sub TranslateLegacyOOFAction(ByVal rule As Rule, ByVal rules As List(Of Rule), ByVal OofTemplatesToDelete As List(Of EntryID))
        'Get the script and convert as necessary. Also get the template eid.
        Dim OutOfOffice As OOFReplyAction = rule.RuleActions.FirstOrDefault(Function(__) (__.ActionType = ActionType.OofReply))
        If OutOfOffice IsNot Nothing Then
            ' The flag is copied and saved before the template work, so it is set even if the
            ' template cannot be found.
            _dstMailboxStore.OutOfOffice = _srcMailboxStore.OutOfOffice
            _dstMailboxStore.SaveChanges(False)
            ' Existing templates are listed before the copies below are made, so only the earlier
            ' templates end up in the deletion list.
            _dstInbox.ProcessAssociatedContents(
                Sub(ByVal row As Wrappers.TableRow, ByVal tag As Object, ByRef cancel As Boolean)
                    If row.TextProp(TagTypes.Strings.PR_MESSAGE_CLASS).Equals("IPM.Note.Rules.OofTemplate.Microsoft", StringComparison.OrdinalIgnoreCase) Then
                        OofTemplatesToDelete.Add(row.EntryID)
                    End If
                End Sub, 1,
                    New Tags() {Tags.PR_NULL, Tags.PR_MESSAGE_CLASS, Tags.PR_ENTRYID})

            ' If the source template cannot be opened, the rule is marked UnmodifiedRule so that
            ' saving it changes nothing.
            Dim in_msg As Message = _srcMailboxStore.ItemFromID(OutOfOffice.ReplyID, StoreOpenEntryFlags.BestAccess Or StoreOpenEntryFlags.Modify Or StoreOpenEntryFlags.EmsABOneOffMap)
            If in_msg Is Nothing Then
                rule.RuleUpdateOperation = RuleUpdateOperation.UnmodifiedRule
                Exit Sub
            End If
            Dim out_msg As Message = in_msg.CopyToFolder(_dstInbox, True)
            ' The copy is stamped with the action's own template GUID, which keeps the existing
            ' action and its template paired.
            out_msg.BinaryProp(TagTypes.Binaries.PR_OOF_TEMPLATE) = OutOfOffice.ReplyTemplateID.ToByteArray
            out_msg.SaveChanges(False)

            Try
                ' From here on the action refers to the destination copy instead of the source
                ' message.
                OutOfOffice.ReplyID = out_msg.EntryID
                Dim version As Version = _dstMailboxStore.ServerVersion
                ' A fresh GUID links the new external rule's action to the separate external
                ' template created below.
                Dim TemplatePerSenders As Guid = Guid.NewGuid
                ' Below this major version, the legacy rule is saved with only its ReplyID
                ' rewritten.
                If version.Major >= 15 Then
                    Dim InternalOOFRules As New List(Of Long)
                    Dim ExternalOOFRules As New List(Of Long)
                    For Each dstRule In _dstInbox.IterateRules
                        If dstRule.Name.Equals("Microsoft.Exchange.OOF.InternalSenders.Global", StringComparison.OrdinalIgnoreCase) Then
                            InternalOOFRules.Add(dstRule.ID)
                        ElseIf dstRule.Name.Equals("Microsoft.Exchange.OOF.AllExternalSenders.Global", StringComparison.OrdinalIgnoreCase) Then
                            ExternalOOFRules.Add(dstRule.ID)
                        End If
                    Next
                    ' HTML is preferred for the reply text; the plain body is used only when HTML
                    ' is empty. The same text goes into both the internal and external replies.
                    Dim replyText As String = in_msg.HTML
                    If String.IsNullOrEmpty(replyText) Then replyText = in_msg.Body
                    Dim t As Date = Date.UtcNow
                    Dim userOOFSettings As New Xml.Linq.XDocument(New Xml.Linq.XDeclaration("1.0", "utf-16", Nothing))
                    userOOFSettings.Add(
                        New Xml.Linq.XElement(Xml.Linq.XName.Get("UserOofSettings", ""),
                                          New Xml.Linq.XAttribute(Xml.Linq.XName.Get("xsd", "http://www.w3.org/2000/xmlns/"),
                                                                  "http://www.w3.org/2001/XMLSchema"),
                                          New Xml.Linq.XAttribute(Xml.Linq.XName.Get("xsi", "http://www.w3.org/2000/xmlns/"),
                                                                  "http://www.w3.org/2001/XMLSchema-instance"),
                                                        New Xml.Linq.XElement(Xml.Linq.XName.Get("Duration", ""),
                                                                 New Xml.Linq.XElement(Xml.Linq.XName.Get("StartTime", "http://schemas.microsoft.com/exchange/services/2006/types"),
                                                                                        New Xml.Linq.XAttribute(Xml.Linq.XName.Get("xmlns", ""),
                                                                                                                "http://schemas.microsoft.com/exchange/services/2006/types"),
                                                                                        t.ToString("s"), "Z"
                                                                                        ),
                                                                 New Xml.Linq.XElement(Xml.Linq.XName.Get("EndTime", "http://schemas.microsoft.com/exchange/services/2006/types"),
                                                                                        New Xml.Linq.XAttribute(Xml.Linq.XName.Get("xmlns", ""),
                                                                                                                "http://schemas.microsoft.com/exchange/services/2006/types"),
                                                                                                            t.AddDays(1).ToString("s"), "Z"
                                                                                        )
                                                                 ),
                                                        New Xml.Linq.XElement(Xml.Linq.XName.Get("OofState", ""),
                                                                                "Enabled"
                                                                ),
                                                        New Xml.Linq.XElement(Xml.Linq.XName.Get("ExternalAudience", ""),
                                                                                "All"
                                                                ),
                                                        New Xml.Linq.XElement(Xml.Linq.XName.Get("InternalReply", ""),
                                                                            New Xml.Linq.XElement(Xml.Linq.XName.Get("Message", ""),
                                                                                replyText
                                                                                )
                                                                ),
                                                        New Xml.Linq.XElement(Xml.Linq.XName.Get("ExternalReply", ""),
                                                                            New Xml.Linq.XElement(Xml.Linq.XName.Get("Message", ""),
                                                                                replyText
                                                                                )
                                                                ),
                                                        New Xml.Linq.XElement(Xml.Linq.XName.Get("SetByLegacyClient", ""),
                                                                                "false"
                                                                ),
                                                        New Xml.Linq.XElement(Xml.Linq.XName.Get("UserChangeTime", ""),
                                                                                 "9999-12-31T23:59:59.9999999"
                                                                             )
                        )
                    )
                    Dim oofSettingsXml As String = userOOFSettings.ToString
                    Dim OofMsgEid As EntryID = Nothing
                    ' A second copy of the source template becomes the external template, tagged
                    ' with the fresh GUID. Its entry ID is kept for the external rule's action.
                    Using externalTemplate = in_msg.CopyToFolder(_dstInbox, True)
                        externalTemplate.MessageClass = "IPM.Note.Rules.ExternalOofTemplate.Microsoft"
                        externalTemplate.BinaryProp(TagTypes.Binaries.PR_OOF_TEMPLATE) = TemplatePerSenders.ToByteArray
                        OofMsgEid = externalTemplate.EntryID
                        externalTemplate.SaveChanges(False)
                    End Using
                    Using nonIpm As Folder = _dstMailboxStore.GetNonIPMSubTreeFolder(StoreOpenEntryFlags.Modify Or StoreOpenEntryFlags.BestAccess)
                        ' Same settings-message handling as in TranslateModernOOFActions: reuse
                        ' the message the store points to or create one, write the XML, then
                        ' hard-delete every other settings message in the non-IPM subtree.
                        Dim dstEID As EntryID = _dstMailboxStore.Prop(Tags.PR_FREEBUSY_ENTRYIDS)?.AsEntryID
                        Dim oofSettingsMessage As Message = Nothing
                        If dstEID IsNot Nothing Then
                            oofSettingsMessage = _dstMailboxStore.ItemFromID(dstEID, StoreOpenEntryFlags.Modify Or StoreOpenEntryFlags.BestAccess)
                        End If
                        Try
                            If oofSettingsMessage Is Nothing Then oofSettingsMessage = nonIpm.NewItem(0, PR_MESSAGE_FLAGS.MSGFLAG_READ Or PR_MESSAGE_FLAGS.MSGFLAG_UNSENT Or PR_MESSAGE_FLAGS.MSGFLAG_EVERREAD, "IPM.Microsoft.OOF.UserOofSettings", "")
                            If oofSettingsMessage IsNot Nothing Then
                                oofSettingsMessage.Body = oofSettingsXml
                                oofSettingsMessage.SaveChanges(False)
                                dstEID = oofSettingsMessage.EntryID
                                Dim nonipmMessages As New List(Of EntryID)
                                nonIpm.ProcessContents(
                                    Sub(ByVal row As Wrappers.TableRow, ByVal tag As Object, ByRef cancel As Boolean)
                                        If row.TextProp(TagTypes.Strings.PR_MESSAGE_CLASS).Equals("IPM.Microsoft.OOF.UserOofSettings", StringComparison.OrdinalIgnoreCase) AndAlso row.EntryID <> dstEID Then
                                            nonipmMessages.Add(row.EntryID)
                                        End If
                                    End Sub, 1,
                                    New Tags() {Tags.PR_NULL, Tags.PR_ENTRYID, Tags.PR_MESSAGE_CLASS}
)
                                For Each eid In nonipmMessages
                                    nonIpm.DeleteItem(eid, DeleteMsgFlags.HardDelete, IntPtr.Zero)
                                Next
                            End If
                        Finally
                            If oofSettingsMessage IsNot Nothing Then oofSettingsMessage.Dispose()
                        End Try
                    End Using
                    ' The legacy rule object is reused as the new internal global rule: renamed,
                    ' moved to the modern provider, and given fixed sequence, state and flags.
                    rule.Name = "Microsoft.Exchange.OOF.InternalSenders.Global"
                    rule.ProviderName = "Microsoft Exchange OOF Assistant"
                    rule.SequenceNumber = 8
                    rule.State = 264
                    rule.UserFlags = 0
                    rule.ID = Nothing
                    rule.InstanceKey = Nothing
                    rule.RuleUpdateOperation = RuleUpdateOperation.CreateNewRule
                    ' Destination rules already holding the internal global name are queued for
                    ' deletion after this rule, which sits earlier in the list, has been created.
                    If InternalOOFRules.Count Then
                        For Each id In InternalOOFRules
                            Dim obsoleteRule As New Rule
                            obsoleteRule.ID = id
                            obsoleteRule.RuleUpdateOperation = RuleUpdateOperation.DeleteRule
                            rules.Add(obsoleteRule)
                        Next
                    End If
                    ' The external rule copies state, flags and level from the internal rule and
                    ' takes the next sequence number, 9 after 8.
                    Dim otherRule As New Rule
                    otherRule.SequenceNumber = rule.SequenceNumber + 1
                    otherRule.ProviderName = "Microsoft Exchange OOF Assistant"
                    otherRule.State = rule.State
                    otherRule.UserFlags = rule.UserFlags
                    otherRule.Level = rule.Level
                    otherRule.Name = "Microsoft.Exchange.OOF.AllExternalSenders.Global"
                    otherRule.RuleActions = New RuleAction(0) {}
                    ' The single action copies flavor, flags, restriction and properties from the
                    ' legacy action, but points to the external template copy and its fresh GUID.
                    Dim otherAction As New OOFReplyAction
                    otherAction.ActionFlavor = OutOfOffice.ActionFlavor
                    otherAction.ReplyID = OofMsgEid
                    otherAction.Flags = OutOfOffice.Flags
                    otherAction.ReplyTemplateID = TemplatePerSenders
                    otherAction.ActionRestriction = OutOfOffice.ActionRestriction
                    otherAction.ActionProps = OutOfOffice.ActionProps
                    otherRule.RuleActions(0) = otherAction
                    otherRule.RuleUpdateOperation = RuleUpdateOperation.CreateNewRule
                    If ExternalOOFRules.Count Then
                        For Each id In ExternalOOFRules
                            Dim obsoleteRule As New Rule
                            obsoleteRule.ID = id
                            obsoleteRule.RuleUpdateOperation = RuleUpdateOperation.DeleteRule
                            rules.Add(obsoleteRule)
                        Next
                    End If
                    ' The external rule is appended after its own delete entries, so the old
                    ' external rules are removed before it is created.
                    rules.Add(otherRule)
                End If
            Finally
                ' Both messages are released here whichever branch ran; the early exit above
                ' happens before this Try, when out_msg does not exist yet.
                in_msg?.Dispose()
                out_msg?.Dispose()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Replaces each forward recipient's entry ID with a one-off entry ID built from a plain
    ''' address, so the rule no longer depends on source address-book or contact entries. Recipients
    ''' of other entry ID types keep their entry ID. The record key is removed from every recipient
    ''' whose loop pass reaches the end.
    ''' </summary>
    Private Sub TranslateForwardAction(ByVal forward As ForwardAction, ByVal ruleProvider As String, Optional ByVal GetSmtpForRecipeint As Boolean = False)
        For Each r In forward.Addresses
            Dim addressEid As New EIDs.OneOffAddressEntryID
            ' Address-book recipients are resolved through the source address book only when
            ' GetSmtpForRecipeint is True; otherwise the recipient row's own display name, address
            ' and type are used.
            If r.EntryID.EntryIDType = EIDs.EntryIDTypes.AddressBookEID Then
                If GetSmtpForRecipeint Then
                    Using baseRecip As Recipient = _srcMailboxStore.Session.GetRecipient(_srcAB, r.EntryID)
                        addressEid.DisplayName = baseRecip.DisplayName
                        ' Takes the first proxy address that starts with the upper-case "SMTP:"
                        ' prefix, compared case-sensitively; a store without proxy addresses gives
                        ' Nothing.
                        addressEid.Address = baseRecip.StringArrayProp(TagTypes.MV_Uni.PR_EMS_AB_PROXY_ADDRESSES)?.FirstOrDefault(Function(__) (__.StartsWith("SMTP:")))
                        addressEid.AddressType = "SMTP"
                        ' With no SMTP proxy, the recipient's own address and address type are
                        ' used instead.
                        If String.IsNullOrEmpty(addressEid.Address) Then
                            addressEid.Address = r.EmailAddress
                            addressEid.AddressType = r.AddressType
                        End If
                        r.EntryIDProp(TagTypes.EntryIDs.PR_ENTRYID) = addressEid
                    End Using
                Else
                    addressEid.DisplayName = r.DisplayName
                    addressEid.Address = r.EmailAddress
                    addressEid.AddressType = r.AddressType
                    r.EntryIDProp(TagTypes.EntryIDs.PR_ENTRYID) = addressEid
                End If
            ElseIf r.EntryID.EntryIDType = EIDs.EntryIDTypes.ContactAddressBookEID Then
                ' Contact recipients are looked up through the contact item that their entry ID
                ' names.
                Using Contact As Message = _srcMailboxStore.ItemFromID(r.EntryID.Converters.AsContactAddressBookEntryID.ContactObjectEntryID, StoreOpenEntryFlags.BestAccess Or StoreOpenEntryFlags.EmsABOneOffMap)
                    ' A contact that cannot be opened leaves that recipient's entry ID and record
                    ' key unchanged; Continue For still disposes the Using block.
                    If Contact Is Nothing Then Continue For
                    Dim addressTag As Structs.PropTag
                    Dim addressTypeTag As Structs.PropTag
                    If Contact.HasPropID(Tags.PR_DISPLAY_NAME) Then
                        addressEid.DisplayName = Contact.TextProp(TagTypes.Strings.PR_DISPLAY_NAME)
                    Else
                        addressEid.DisplayName = r.DisplayName
                    End If
                    ' The email index picks the pair of named properties in the address property
                    ' set to read. Names are resolved without creating them, and the first value
                    ' of each pair holds the address type.
                    Select Case r.EntryID.Converters.AsContactAddressBookEntryID.EmailAddressIndex
                        Case Enums.ContactAddressBookEntryIDEmailIndex.Email1
                            addressTypeTag = Contact.GetIDFromName(MapiGuids.Guids.PropSet_Address, &H8082, PROP_TYPE.PT_STRING8, False) 'PR_EMAIL1_ADDRTYPE
                            addressTag = Contact.GetIDFromName(MapiGuids.Guids.PropSet_Address, &H8083, PROP_TYPE.PT_STRING8, False) 'PR_EMAIL1_EMAIL_ADDRESS
                        Case Enums.ContactAddressBookEntryIDEmailIndex.Email2
                            addressTypeTag = Contact.GetIDFromName(MapiGuids.Guids.PropSet_Address, &H8092, PROP_TYPE.PT_STRING8, False) 'PR_EMAIL2_ADDRTYPE
                            addressTag = Contact.GetIDFromName(MapiGuids.Guids.PropSet_Address, &H8093, PROP_TYPE.PT_STRING8, False) 'PR_EMAIL2_EMAIL_ADDRESS
                        Case Enums.ContactAddressBookEntryIDEmailIndex.Email3
                            addressTypeTag = Contact.GetIDFromName(MapiGuids.Guids.PropSet_Address, &H80A2, PROP_TYPE.PT_STRING8, False) 'PR_EMAIL3_ADDRTYPE
                            addressTag = Contact.GetIDFromName(MapiGuids.Guids.PropSet_Address, &H80A3, PROP_TYPE.PT_STRING8, False) 'PR_EMAIL3_EMAIL_ADDRESS
                        Case Enums.ContactAddressBookEntryIDEmailIndex.FaxBusiness
                            addressTypeTag = Contact.GetIDFromName(MapiGuids.Guids.PropSet_Address, &H80B2, PROP_TYPE.PT_STRING8, False)
                            addressTag = Contact.GetIDFromName(MapiGuids.Guids.PropSet_Address, &H80B3, PROP_TYPE.PT_STRING8, False)
                        Case Enums.ContactAddressBookEntryIDEmailIndex.FaxHome
                            addressTypeTag = Contact.GetIDFromName(MapiGuids.Guids.PropSet_Address, &H80C2, PROP_TYPE.PT_STRING8, False)
                            addressTag = Contact.GetIDFromName(MapiGuids.Guids.PropSet_Address, &H80C3, PROP_TYPE.PT_STRING8, False)
                        Case Enums.ContactAddressBookEntryIDEmailIndex.FaxOther
                            addressTypeTag = Contact.GetIDFromName(MapiGuids.Guids.PropSet_Address, &H80D2, PROP_TYPE.PT_STRING8, False)
                            addressTag = Contact.GetIDFromName(MapiGuids.Guids.PropSet_Address, &H80D3, PROP_TYPE.PT_STRING8, False)
                    End Select
                    ' The contact's stored address wins; otherwise the recipient's own address is
                    ' used if it is non-empty. If neither is available, the one-off ID carries
                    ' only the display name.
                    If Contact.HasPropID(addressTag) Then
                        addressEid.Address = Contact.PropByID(addressTag).String
                        addressEid.AddressType = Contact.PropByID(addressTypeTag).String
                    ElseIf Not String.IsNullOrEmpty(r.EmailAddress) Then
                        addressEid.Address = r.EmailAddress
                        addressEid.AddressType = r.AddressType
                    End If
                    r.EntryIDProp(TagTypes.EntryIDs.PR_ENTRYID) = addressEid
                End Using
            End If
            ' The source record key is dropped so it does not travel with the recipient's new
            ' one-off entry ID.
            If r.HasProp(Tags.PR_RECORD_KEY, False) Then r.DeleteProps(Tags.PR_RECORD_KEY)
        Next
    End Sub

    ''' <summary>
    ''' Re-targets a move action at the destination folder with the same well-known type or the same
    ''' full path. Any lookup failure returns and leaves the action pointing at the source folder.
    ''' </summary>
    Private Sub TranslateMoveAction(ByVal move As MoveAction)
        ' A source folder that cannot be opened leaves the action as it is.
        Using ofolder As Folder = _srcMailboxStore.FolderFromID(move.FolderID, StoreOpenEntryFlags.BestAccess Or StoreOpenEntryFlags.EmsABOneOffMap)
            If ofolder Is Nothing Then Exit Sub
            ' The path is joined with carriage returns, and the same separator is passed to
            ' FolderFromPath below.
            Dim path As String = ofolder.FullPath(vbCr, 0, True)
            Dim nfolder As Folder = Nothing
            ' Well-known folders are matched by type rather than by path, because their names can
            ' differ between mailboxes.
            If ofolder.IsWellKnownFolder Then
                Try
                    nfolder = _dstMailboxStore.WellKnonwFolder(ofolder.WellKnownType, StoreOpenEntryFlags.BestAccess)
                Catch ex As Exception
                    Exit Sub
                End Try
            Else
                Try
                    nfolder = _dstMailboxStore.FolderFromPath(path, vbCr, SessionOpenEntryFlags.BestAccess, True)
                Catch ex As MapiException
                    Exit Sub
                End Try
            End If
            If nfolder IsNot Nothing Then
                Using nfolder
                    ' The entry ID is taken before the folder is disposed at the end of the Using
                    ' block.
                    move.FolderID = nfolder.EntryID
                End Using
                ' A store ID of mailbox type is kept and a public-folder store ID is kept; any
                ' other store ID type is replaced with the destination store's entry ID.
                If move.StoreID.EntryIDType <> EIDs.EntryIDTypes.MailboxEntryID Then
                    If move.StoreID.EntryIDType = EIDs.EntryIDTypes.PublicFolderEntryID Then
                        Exit Sub
                    Else
                        move.StoreID = _dstMailboxStore.EntryID
                    End If
                End If
            Else
                ' When no destination folder was found, the action is left as it is in every case.
                If move.StoreID.EntryIDType <> EIDs.EntryIDTypes.MailboxEntryID Then
                    If move.StoreID.EntryIDType = EIDs.EntryIDTypes.PublicFolderEntryID Then
                        Exit Sub
                    End If
                End If
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Same folder and store re-targeting as TranslateMoveAction, applied to a copy action. The
    ''' source folder is released in a Finally block instead of a Using block.
    ''' </summary>
    Private Sub TranslateCopyAction(ByVal copy As CopyAction)
        ' The folder is opened before the Try, so the Finally below disposes it on every exit
        ' path, including the early returns.
        Dim ofolder As Folder = _srcMailboxStore.FolderFromID(copy.FolderID, StoreOpenEntryFlags.BestAccess Or StoreOpenEntryFlags.EmsABOneOffMap)
        Try
            If ofolder Is Nothing Then Exit Sub
            Dim path As String = ofolder.FullPath(vbCr, 0, True)
            Dim nfolder As Folder = Nothing
            If ofolder.IsWellKnownFolder Then
                Try
                    nfolder = _dstMailboxStore.WellKnonwFolder(ofolder.WellKnownType, StoreOpenEntryFlags.BestAccess)
                Catch ex As Exception
                    Exit Sub
                End Try
            Else
                Try
                    nfolder = _dstMailboxStore.FolderFromPath(path, vbCr, SessionOpenEntryFlags.BestAccess, True)
                Catch ex As MapiException
                    Exit Sub
                End Try
            End If
            If nfolder IsNot Nothing Then
                Using nfolder
                    copy.FolderID = nfolder.EntryID
                End Using
                If copy.StoreID.EntryIDType <> EIDs.EntryIDTypes.MailboxEntryID Then
                    If copy.StoreID.EntryIDType = EIDs.EntryIDTypes.PublicFolderEntryID Then
                        Exit Sub
                    Else
                        copy.StoreID = _dstMailboxStore.EntryID
                    End If
                End If
            Else
                If copy.StoreID.EntryIDType <> EIDs.EntryIDTypes.MailboxEntryID Then
                    If copy.StoreID.EntryIDType = EIDs.EntryIDTypes.PublicFolderEntryID Then
                        Exit Sub
                    End If
                End If
            End If
        Finally
            ' The null-conditional call covers the case where the source folder could not be
            ' opened.
            ofolder?.Dispose()
        End Try
    End Sub
#End Region
End Module
