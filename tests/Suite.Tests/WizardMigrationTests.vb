Imports System.IO
Imports Ellerix.CommonClasses.LDAP
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Infragistics.Win.UltraWinTree
Imports UI
Imports Xunit

' Each wizard from its start, source 2010 -> target 2016: Review & Migrate's Next tests the connections and names, writes the batch
' and starts the console, which moves each mailbox's own message. The full wizard on Alice (merged into her target's existing mailbox)
' and Hana (a new source mailbox whose target account is made on Target Matching and given a store by automatic distribution); the
' light wizard on Alice.
Public Class WizardMigrationTests
    Implements IDisposable

    Sub Dispose() Implements IDisposable.Dispose
        ConsoleBatch.ResetDirectories()
    End Sub

    <Fact>
    Sub AMergedAndACreatedMailboxMoveThroughTheConsoleTheWizardStarts()
        Ldif.Add("127.0.0.2", "DC=source,DC=local", "dn: CN=Hana Hill,OU=Staff,DC=source,DC=local
objectClass: user
objectCategory: person
cn: Hana Hill
sAMAccountName: hana
displayName: Hana Hill
givenName: Hana
sn: Hill
mail: hana@source.local
mailNickname: hana
proxyAddresses: SMTP:hana@source.local
legacyExchangeDN: /o=SourceOrg/ou=Exchange Administrative Group (FYDIBOHF23SPDLT)/cn=Recipients/cn=hana
homeMDB: CN=DB01,CN=Databases,CN=Exchange Administrative Group (FYDIBOHF23SPDLT),CN=Administrative Groups,CN=SourceOrg,CN=Microsoft Exchange,CN=Services,CN=Configuration,DC=source,DC=local
msExchHomeServerName: /o=SourceOrg/ou=Exchange Administrative Group (FYDIBOHF23SPDLT)/cn=Configuration/cn=Servers/cn=EX1
msExchRecipientTypeDetails: 1

")
        AsWizardProcess(Sub()
            Using f = Open(lastPage:="pageSourceSelections"), ok As New DialogAnswerer("OK"), close As New DialogAnswerer("Close")
                Import(f, "Alice Able", "Hana Hill")
                OwnMessages(f)
                MoveTo(f, "pageTargetMatching")
                Invoke(f, "btnAutoMatch_Click", Nothing, EventArgs.Empty)
                Dim tm = Field(Of Infragistics.Win.UltraWinTabControl.UltraTabControl)(f, "_tabMatchedRecipients")
                tm.SelectedTab = tm.Tabs(1)
                SelectRows(ListView(f, "lstvUnmatchedRecipients"), "Hana Hill")
                Using OnDialog(Function(d) TypeOf d Is FormBrowseAD, Sub(d)
                                                                         Dim tree = Field(Of UltraTree)(Field(Of Object)(d, "_AdBrowser1"), "_treeview2")
                                                                         tree.SelectedNode = tree.Nodes(0).Nodes.Cast(Of UltraTreeNode).Single(Function(n) n.Text = "Staff")
                                                                         Invoke(d, "CmdSelect_Click", Nothing, EventArgs.Empty)
                                                                     End Sub)
                    Invoke(f, "butCreateADAccountForSelected_Click", Nothing, EventArgs.Empty)
                End Using
                ' Hana's new account starts with a password of its own, not one written in the code.
                Using hana = Common.GetAdObject("LDAP://127.0.0.3/CN=Hana Hill,OU=Staff,DC=target,DC=local", "TARGET", "Administrator", "P@ssw0rd")
                    Assert.NotEqual("Initial-Password-Placeholder1", Text.Encoding.UTF8.GetString(CType(hana.Properties("userPassword").Value, Byte())))
                End Using
                NextPage(f)
                SelectRows(ListView(f, "lstvMailStoreAssigments"), "Hana Hill")
                Invoke(f, "ButAutoAssignExchangeDatabase_Click", Nothing, EventArgs.Empty)
                For i = 1 To 8
                    If Page(f) = "pageTargetProperties" Then Field(Of Infragistics.Win.UltraWinEditors.UltraCheckEditor)(f, "_chkApplyLanguageSettingToBatch").Checked = False
                    If Page(f) = "pageProfileManager" Then Field(Of CheckBox)(f, "_chkUseProfileManager").Checked = False
                    If Page(f) <> "pageLast" Then NextPage(f)
                Next
                NextOnReview(f)
            End Using
        End Sub)
        ConsoleMoves({"Alice Able", "alice"}, {"Hana Hill", "hana"})
        ' The Exchange options' default, "Copy setting from source", keeps the mailbox as visible in the address book as its source.
        Using target = Common.GetAdObject("LDAP://127.0.0.3/CN=Alice Able,OU=Staff,DC=target,DC=local", "TARGET", "Administrator", "P@ssw0rd")
            Assert.NotEqual("TRUE", Common.GetStringProp(target, "msExchHideFromAddressLists"))
        End Using
    End Sub

    <Fact>
    Sub TheLightWizardsMergedMailboxMovesThroughTheConsoleItStarts()
        AsWizardProcess(Sub()
            Using f = OpenLight(), close As New DialogAnswerer("Close")
                ' Next with nothing selected (the licence count passes at 0) fills the page's Exchange 2016 language list.
                NextPage(f)
                Assert.Equal("pageTargetMatching", Page(f))
                Invoke(f, "butBack_Click", Nothing, EventArgs.Empty)
                Import(f, "Alice Able")
                OwnMessages(f)
                MoveTo(f, "pageTargetMatching")
                Invoke(f, "btnAutoMatch_Click", Nothing, EventArgs.Empty)
                For i = 1 To 5
                    If Page(f) <> "pageLast" Then NextPage(f)
                Next
                NextOnReview(f)
            End Using
        End Sub)
        ConsoleMoves({"Alice Able", "alice"})
    End Sub

    ' Review & Migrate's Next: the connection and name tests, the batch and the console it starts.
    Private Shared Sub NextOnReview(f As Form)
        Assert.Equal("pageLast", Page(f))
        NextPage(f)
        ConsoleBatch.WaitFor(Function() ConsoleBatch.StartedConsole() IsNot Nothing, 120)
    End Sub

    ' Each selected source mailbox gets a message of its own.
    Private Shared Sub OwnMessages(f As Form)
        For Each s In Pack(f).MigrationSelections.Cast(Of MigrationSelection).Select(Function(m) m.SourceRecipient)
            Dim m = Office365MigrationTests.Mailbox(s.SourceServerName, s.LegacyExchangeDN).GetInboxFolder().NewItem(0, 0, "IPM.Note")
            m.Subject = s.DisplayName & "'s own"
            m.SaveChanges()
        Next
    End Sub

    ' The console the wizard started runs each mailbox (display name, target nickname) of its batch to MigrationCompleted, with its
    ' source's message in its target store; the console is then stopped.
    Private Shared Sub ConsoleMoves(ParamArray users As String()())
        Dim console = ConsoleBatch.StartedConsole()
        Assert.NotNull(console)
        Dim batch = ConsoleBatch.BatchOf(console)
        ConsoleBatch.WaitFor(Function() Directory.GetFiles(batch, "*.MigrationCompleted").Length + Directory.GetFiles(batch, "*.*Failed*").Length = users.Length, 400)
        If Not console.HasExited Then console.Kill()
        console.WaitForExit()
        Assert.Equal(users.Length, Directory.GetFiles(batch, "*.MigrationCompleted").Length)
        For Each m In users
            Dim inbox = Office365MigrationTests.Mailbox("EX1", "/o=TargetOrg/ou=Exchange Administrative Group (FYDIBOHF23SPDLT)/cn=Recipients/cn=" & m(1)).GetInboxFolder()
            Assert.Contains(m(0) & "'s own", inbox.IterateContents().Select(Function(r) inbox.ItemFromID(r.EntryID).Subject))
        Next
    End Sub
End Class
