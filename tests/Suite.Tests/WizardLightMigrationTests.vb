Imports System.IO
Imports Ellerix.TORRADORCommon.DomainObjects
Imports UI
Imports Xunit

' The light wizard from its start, source 2010 -> target 2016, on a batch of Alice merged into her target's existing mailbox:
' Review & Migrate's Next tests the connections and names, writes the batch and starts the console, which moves her message.
Public Class WizardLightMigrationTests
    Implements IDisposable

    Private ReadOnly _runner As String() = Environment.GetCommandLineArgs()

    Sub Dispose() Implements IDisposable.Dispose
        SetProcessArgs(_runner.Length, _runner)
        Using reset = Process.Start(New ProcessStartInfo("bash", "stubs/directory/directory.sh reset") With {.UseShellExecute = False, .WorkingDirectory = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(WizardLightMigrationTests).Assembly.Location), ".."))})
            reset.WaitForExit()
        End Using
    End Sub

    <Fact>
    Sub AMergedMailboxMovesThroughTheConsoleTheWizardStarts()
        AsWizardExe()
        ' The folder the wizard starts MigConsole.exe from, as when it runs as MigrationWizard.exe.
        SetProcessArgs(_runner.Length, {GetType(FormMigration).Assembly.Location}.Concat(_runner.Skip(1)).ToArray)
        Using f = OpenLight(), close As New DialogAnswerer("Close")
            ' Next with nothing selected (the licence count passes at 0) fills the page's Exchange 2016 language list.
            NextPage(f)
            Assert.Equal("pageTargetMatching", Page(f))
            Invoke(f, "butBack_Click", Nothing, EventArgs.Empty)
            Import(f, "Alice Able")
            Dim s = Pack(f).MigrationSelections.Cast(Of MigrationSelection).Single.SourceRecipient
            Dim m = Office365MigrationTests.Mailbox(s.SourceServerName, s.LegacyExchangeDN).GetInboxFolder().NewItem(0, 0, "IPM.Note")
            m.Subject = "Alice's own"
            m.SaveChanges()
            MoveTo(f, "pageTargetMatching")
            Invoke(f, "btnAutoMatch_Click", Nothing, EventArgs.Empty)
            For i = 1 To 5
                If Page(f) = "pageLast" Then Exit For
                NextPage(f)
            Next
            Assert.Equal("pageLast", Page(f))
            NextPage(f)
            ConsoleBatch.WaitFor(Function() ConsoleBatch.StartedConsole() IsNot Nothing, 120)
        End Using
        Dim console = ConsoleBatch.StartedConsole()
        Assert.NotNull(console)
        Dim batch = ConsoleBatch.BatchOf(console)
        ConsoleBatch.WaitFor(Function() Directory.GetFiles(batch, "*.MigrationCompleted").Any OrElse Directory.GetFiles(batch, "*.*Failed*").Any, 180)
        If Not console.HasExited Then console.Kill()
        console.WaitForExit()
        Assert.Single(Directory.GetFiles(batch, "*.MigrationCompleted"))
        Dim inbox = Office365MigrationTests.Mailbox("EX1", "/o=TargetOrg/ou=Exchange Administrative Group (FYDIBOHF23SPDLT)/cn=Recipients/cn=alice").GetInboxFolder()
        Assert.Contains("Alice's own", inbox.IterateContents().Select(Function(r) inbox.ItemFromID(r.EntryID).Subject))
    End Sub
End Class
