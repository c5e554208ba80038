Imports System.IO
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Xunit

' Page 12, Review & Migrate: the MAPI connection tests and the batch folder the console reads.
Public Class WizardLaterReviewTests
    ''' <summary>
    ''' Runs the environment setup and then matches the alice selection. It returns that
    ''' MigrationSelection so a caller can compare its source display name with what the batch
    ''' writes for it.
    ''' </summary>
    Private Shared Function Ready(f As UI.FormMigration) As MigrationSelection
        Environments(f)
        Return Matched(f, "alice")
    End Function

    <Fact>
    Sub MapiTestsReachTheServerAndDatabaseOfEachMailbox()
        Using f = AtPage("pageLast")
            Ready(f)
            For Each side In {"Source", "Target"}
                ' The handler name is built from the side, so the loop calls
                ' CheckSourceMapiConnections and then CheckTargetMapiConnections. Each result's
                ' ServerList and DBList are read late-bound, and every entry is turned into "Name
                ' Success". One equality then checks both the name reached and whether the test
                ' passed.
                Dim r = Invoke(f, "Check" & side & "MapiConnections")
                Assert.Equal({"EX1 True"}, CType(r.ServerList, IEnumerable(Of Object)).Select(Function(i) i.Name & " " & i.Success))
                Assert.Equal({"CN=DB01 True"}, CType(r.DBList, IEnumerable(Of Object)).Select(Function(i) i.Name & " " & i.Success))
            Next
        End Using
    End Sub

    <Fact>
    Sub TheSourceMapiTestReachesTheDatabaseOfTabImportedMailboxes()
        ' The selections come from a TAB import rather than from Matched. This checks that the
        ' source test also finds the database for mailboxes that entered through the import path.
        Using f = Open(lastPage:="pageSourceSelections")
            Import(f, "Alice Able", "Bob Baker")
            MoveTo(f, "pageLast")
            Dim r = Invoke(f, "CheckSourceMapiConnections")
            Assert.Equal({"CN=DB01 True"}, CType(r.DBList, IEnumerable(Of Object)).Select(Function(i) i.Name & " " & i.Success))
        End Using
    End Sub

    ' Next on the page: the key files are found and the mailboxes' Exchange server resolves, so the MAPI tests start.
    <Fact>
    Sub StartFindsTheKeyFilesAndResolvesTheExchangeServer()
        AsWizardExe()
        ' The No and OK answerers record every message box they answer. The assertion after Next
        ' requires both records to be empty, meaning Next showed no prompt.
        Using f = AtPage("pageLast"), no As New DialogAnswerer("No"), ok As New DialogAnswerer("OK")
            Environments(f)
            Matched(f, "alice")
            NextPage(f)
            Assert.Empty(no.Seen.Concat(ok.Seen))
            ' thMapiTests is the thread that Next starts for the MAPI tests. The test waits for it
            ' to end before Using disposes the form. WaitFor stops after about 5 s and does not
            ' fail on its own.
            Dim tests = Field(Of Threading.Thread)(f, "thMapiTests")
            WaitFor(Function() Not tests.IsAlive)
        End Using
    End Sub

    <Fact>
    Sub TheLightWizardsStartFindsTheKeyFiles()
        AsWizardExe()
        ' Nothing is selected here. MoveTo jumps from Welcome straight to pageLast, so Next runs
        ' with the light wizard's empty package.
        Using f As New UI.FormMigrationLight(), ok As New DialogAnswerer("OK")
            f.Show()
            MoveTo(f, "pageLast")
            NextPage(f)
            Assert.Empty(ok.Seen)
            Dim tests = Field(Of Threading.Thread)(f, "thMapiTests")
            WaitFor(Function() Not tests.IsAlive)
        End Using
    End Sub

    <Fact>
    Sub TheBatchFolderHoldsTheMasterAndOnePackagePerMailbox()
        Using f = AtPage("pageLast")
            Dim ms = Ready(f)
            ' DoExtraction gets the package, a folder path made unique by a new GUID under the
            ' temp path, and two Booleans. It returns the path of the batch folder it wrote.
            Dim batch = CStr(Invoke(f, "DoExtraction", Pack(f), Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString), True, False))
            ' Master.dat holds no selections and carries the package's current version. Each
            ' mailbox gets its own .mp key file instead.
            Dim master = MigrationPackage.LoadFromFile(Path.Combine(batch, "Master.dat"))
            Assert.Empty(master.MigrationSelections)
            Assert.Equal(master.PackageVersionConstantInternal, master.PackageVersion)
            Dim key = Directory.GetFiles(batch, "*.mp").Single
            Assert.Equal("alice", MigrationPackage.LoadFromFile(key).MigrationSelections.Single.SourceRecipient.SamAccountName)
            ' The .dat file beside the .mp key is read by property name. Its display name must
            ' match the selection, EX1 must be both the source and the target server, and DB01
            ' must be the target store.
            Using dat As New FileProps(Path.ChangeExtension(key, "dat"))
                dat.GetDatafromFile()
                Assert.Equal({ms.SourceRecipient.DisplayName, "EX1", "EX1", "CN=DB01"}, {dat.GetProp("displayname"), dat.GetProp("SourceServer"), dat.GetProp("TargetExchServer"), dat.GetProp("TargetMailboxStore")})
            End Using
            Assert.True(File.Exists(Path.Combine(batch, "console.dat")))
            Assert.Single(Directory.GetFiles(batch, "*.drpkg"))
        End Using
    End Sub

    ' Review & Migrate with an existing console: the added mailbox's package joins that console's batch folder.
    <Fact>
    Sub AppendingToAnExistingBatchWritesThePackageOfTheAddedMailbox()
        Using f = AtPage("pageLast")
            Ready(f)
            Dim batch = CStr(Invoke(f, "DoExtraction", Pack(f), Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString), True, False))
            Matched(f, "bob")
            ' The second call passes the existing folder with the two Booleans reversed. It must
            ' return that same folder, which is where the bob package is written.
            Assert.Equal(batch, CStr(Invoke(f, "DoExtraction", Pack(f), batch, False, True)))
            ' The names are read from every .mp file in the folder and sorted, so the order in
            ' which the files are listed does not matter.
            Assert.Equal({"alice", "bob"}, Directory.GetFiles(batch, "*.mp").Select(Function(k) MigrationPackage.LoadFromFile(k).MigrationSelections.Single.SourceRecipient.SamAccountName).OrderBy(Function(n) n))
        End Using
    End Sub
End Class
