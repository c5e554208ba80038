Imports Ellerix.TORRADORCommon.EnumAndConstant
Imports Infragistics.Win.UltraWinListView
Imports Infragistics.Win.UltraWinTree
Imports Xunit

' Page 7, Storage Groups/Mailstore: the target database of each matched mailbox.
Public Class WizardLaterStoreTests
    ''' <summary>
    ''' Full DN of the target database that the store browser offers. Tests compare
    ''' TargetMailStoreDN with it, and they also set it on a selection before unassigning or
    ''' toggling that selection.
    ''' </summary>
    Private Const DB01 = "CN=DB01,CN=Databases,CN=Exchange Administrative Group (FYDIBOHF23SPDLT),CN=Administrative Groups,CN=TargetOrg,CN=Microsoft Exchange,CN=Services,CN=Configuration,DC=target,DC=local"

    ' The page as Next on Target Matching leaves it, with the one row selected.
    Private Shared Function Assignment(f As UI.FormMigration, state As MailboxState) As Ellerix.TORRADORCommon.DomainObjects.MigrationSelection
        ' Called on pageStoreAssignments. The store and merge state are fixed before
        ' DoWizardSourceTargetMatching fills the assignment list, so the list shows the row in the
        ' given state.
        Environments(f)
        Dim ms = Matched(f, "alice")
        ms.MailboxMergeState = state
        Invoke(f, "DoWizardSourceTargetMatching")
        ' Selects the single row, so handlers that act on the selected mailboxes act on this one.
        Field(Of UltraListView)(f, "_lstvMailStoreAssigments").Items(0).Selected = True
        Return ms
    End Function

    ' In the store browser: expand the server and its storage group, select DB01, Select.
    Private Shared Sub PickDB01(b As Form)
        ' The browser is a control inside the dialog. Its tree and its Select button are reached
        ' through the browser's own fields.
        Dim browser = Field(Of Object)(b, "_EllerixADStorageGroupBrowser1")
        Dim tree As TreeView = Field(Of UltraTree)(browser, "_TvSGMS")
        ' Under the root, the first child is the server and that node's first child is the storage
        ' group. Each is expanded before its children are read, as a user would open them. If no
        ' node under the group starts with DB01, First throws.
        Dim server = tree.Nodes(0).Nodes(0)
        server.Expand()
        server.Nodes(0).Expand()
        tree.SelectedNode = server.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(n) n.Text.StartsWith("DB01"))
        Field(Of Button)(browser, "_CmdSelect").PerformClick()
    End Sub

    <Fact>
    Sub SetTargetStorePicksADatabaseOfTheTargetOrganisation()
        ' The browse watcher waits for the FormStorageBrowse dialog that the handler opens and
        ' picks DB01 in it once. The handler is then called directly with a null sender.
        Using f = AtPage("pageStoreAssignments"), browse = OnDialog(Function(d) TypeOf d Is UI.FormStorageBrowse, AddressOf PickDB01)
            Dim ms = Assignment(f, MailboxState.Unassigned)
            Invoke(f, "butSetTargetStoreforSelected_Click", Nothing, EventArgs.Empty)
            ' Picking a store sets the state to Assigned, records the database DN and its server,
            ' and enables Next.
            Assert.Equal(MailboxState.Assigned, ms.MailboxMergeState)
            Assert.Equal(DB01, ms.TargetRecipient.TargetMailStoreDN)
            Assert.Equal("EX1", ms.TargetRecipient.TargetServerName)
            Assert.True(Field(Of Button)(f, "_btnNext").Enabled)
        End Using
    End Sub

    <Fact>
    Sub MergeMailboxTurnsAReprovisionBackToMerge()
        ' The Yes answerer accepts the confirmation that the toggle asks for.
        Using f = AtPage("pageStoreAssignments"), yes As New DialogAnswerer("Yes")
            Dim ms = Assignment(f, MailboxState.Reprovision)
            ms.TargetRecipient.TargetReprovisionMailStoreDN = DB01
            Dim toggle = Field(Of Button)(f, "_butReprovisionMailbox")
            ' While the selection is in Reprovision, the toggle reads strmerge. Clicking it turns
            ' the state to Merge, empties the reprovision store DN, and changes the label to
            ' txtRepromailbox.
            Assert.Equal(strmerge, toggle.Text)
            toggle.PerformClick()
            Assert.Equal(MailboxState.Merge, ms.MailboxMergeState)
            Assert.Equal("", ms.TargetRecipient.TargetReprovisionMailStoreDN)
            Assert.Equal(txtRepromailbox, toggle.Text)
        End Using
    End Sub

    <Fact>
    Sub UnassignClearsTheStoreOfAnAssignedMailbox()
        Using f = AtPage("pageStoreAssignments")
            Dim ms = Assignment(f, MailboxState.Assigned)
            ms.TargetRecipient.TargetMailStoreDN = DB01
            ' Unassign runs from the context-menu item. The count label formats RecipientsAssigned
            ' with 0, and Next stays disabled while no mailbox is assigned.
            Field(Of ToolStripMenuItem)(f, "_TsUnassignUsers").PerformClick()
            Assert.Equal(MailboxState.Unassigned, ms.MailboxMergeState)
            Assert.Equal("", ms.TargetRecipient.TargetMailStoreDN)
            Assert.Equal(String.Format(RecipientsAssigned, 0), Field(Of Control)(f, "_lblAssignedRecipientsCount").Text)
            Assert.False(Field(Of Button)(f, "_btnNext").Enabled)
        End Using
    End Sub

    <Fact>
    Sub AutomaticDistributionPutsUnassignedMailboxesOnAnIncludedDatabase()
        Using f = AtPage("pageStoreAssignments"), ok As New DialogAnswerer("OK")
            Dim ms = Assignment(f, MailboxState.Unassigned)
            ' Connects to the target through PowerShell with the package's target DC credentials.
            ' The databases and servers it returns are put into the two form fields that automatic
            ' distribution reads.
            Dim ps As New Ellerix.TORRADORMigration.Base.PowerShellHelper(Tgt, Pack(f).TargetEnvironment.DomainController.Credentials)
            ps.Connect()
            SetField(f, "_Exchange2010Databases", ps.GetDatabases())
            SetField(f, "_Exchange2010Servers", ps.GetServers())
            ' With DB01 the only included database, the one unassigned mailbox lands on it and
            ' becomes Assigned.
            Invoke(f, "ButAutoAssignExchangeDatabase_Click", Nothing, EventArgs.Empty)
            Assert.Equal(MailboxState.Assigned, ms.MailboxMergeState)
            Assert.Equal(DB01, ms.TargetRecipient.TargetMailStoreDN)
            Assert.True(Field(Of Button)(f, "_btnNext").Enabled)
        End Using
    End Sub

    ' Two matched users whose target mailboxes exist: Next on Target Matching lists both, counted as assigned.
    <Fact>
    Sub NextOnTargetMatchingListsEveryMatchedMailbox()
        Using f = AtPage("pageTargetMatching"), ok As New DialogAnswerer("OK")
            Environments(f)
            Matched(f, "alice")
            Matched(f, "bob")
            ' Clicking Next runs the matching step. Both matched rows appear, and because both
            ' target mailboxes exist, the label counts 2 as assigned and no OK prompt is shown.
            Field(Of Button)(f, "_btnNext").PerformClick()
            Assert.Equal("pageStoreAssignments", Page(f))
            Assert.Equal(2, Field(Of UltraListView)(f, "_lstvMailStoreAssigments").Items.Count)
            Assert.Equal(String.Format(RecipientsAssigned, 2), Field(Of Control)(f, "_lblAssignedRecipientsCount").Text)
            Assert.Empty(ok.Seen)
        End Using
    End Sub

    ' A target user without a mailbox (as a created account is) waits for a store, and automatic distribution gives it one.
    <Fact>
    Sub AMailboxlessTargetWaitsForAStoreUntilAutomaticDistributionGivesOne()
        Using f = AtPage("pageStoreAssignments"), ok As New DialogAnswerer("OK")
            Environments(f)
            ' The dan target has no mailbox, so after matching it counts as 0 assigned. Once it is
            ' selected and distributed, it gets DB01 and the count rises to 1.
            Dim ms = Matched(f, "dan")
            Invoke(f, "DoWizardSourceTargetMatching")
            Assert.Equal(String.Format(RecipientsAssigned, 0), Field(Of Control)(f, "_lblAssignedRecipientsCount").Text)
            Field(Of UltraListView)(f, "_lstvMailStoreAssigments").Items(0).Selected = True
            Dim ps As New Ellerix.TORRADORMigration.Base.PowerShellHelper(Tgt, Pack(f).TargetEnvironment.DomainController.Credentials)
            ps.Connect()
            SetField(f, "_Exchange2010Databases", ps.GetDatabases())
            SetField(f, "_Exchange2010Servers", ps.GetServers())
            Invoke(f, "ButAutoAssignExchangeDatabase_Click", Nothing, EventArgs.Empty)
            Assert.Equal(DB01, ms.TargetRecipient.TargetMailStoreDN)
            Assert.Equal(String.Format(RecipientsAssigned, 1), Field(Of Control)(f, "_lblAssignedRecipientsCount").Text)
            Assert.True(Field(Of Button)(f, "_btnNext").Enabled)
        End Using
    End Sub

    <Fact>
    Sub NextChecksTheAssignmentsAndMovesToTheDataOptions()
        Using f = AtPage("pageStoreAssignments")
            ' A row in Merge state passes Next's assignment check and goes straight on to
            ' pageMailDataOptions.
            Assignment(f, MailboxState.Merge)
            Field(Of Button)(f, "_btnNext").PerformClick()
            Assert.Equal("pageMailDataOptions", Page(f))
        End Using
    End Sub
End Class
