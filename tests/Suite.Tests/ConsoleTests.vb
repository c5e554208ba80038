Imports System.IO
Imports System.Linq
Imports Ellerix.CommonClasses.MailSlots
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.DomainObjects
Imports PowershellScriptExcecutor
Imports PowershellScriptingConfigurator
Imports Xunit

' The migration console (023, MigConsole.exe) on batches the tests write, driven through its own handlers.
Public Class ConsoleTests
    ''' <summary>
    ''' The batch counts as started before, so the console opens paused and dispatches nothing while
    ''' the states are read.
    ''' </summary>
    <Fact>
    Sub OpensABatchAndShowsItsMailboxes()
        ConsoleBatch.Run(Sub()
            ' Each file's extension sets that mailbox's state. ConsoleBatch gives each key a .dat
            ' whose displayname is the lowercased key, and that name is the grid key used below.
            Using b As New ConsoleBatch(True, "ALICE.mp", "BOB.MigrationFailed", "CAROL.MigrationCompleted")
                Dim f = b.Open()
                ' The window title ends with " :: " and the batch folder's name.
                Assert.EndsWith(" :: " & Path.GetFileName(b.Folder), f.Text)
                ' The keys are sorted because the grid's row order is not what is tested.
                Assert.Equal({"alice", "bob", "carol"}, b.States.Keys.OrderBy(Function(k) k))
                Assert.Equal("Pending", b.States("alice"))
                ' The grid text is not always the extension: a .MigrationFailed package shows
                ' "Migration Failed, No Rollback", while .MigrationCompleted shows as it stands.
                Assert.Equal("Migration Failed, No Rollback", b.States("bob"))
                Assert.Equal("MigrationCompleted", b.States("carol"))
            End Using
                         End Sub)
    End Sub

    <Fact>
    Sub AFolderThatIsNotABatchIsRefused()
        ConsoleBatch.Run(Sub()
            ' DialogAnswerer answers "OK" and records each message text in Seen.
            Using b As New ConsoleBatch(False), answer As New DialogAnswerer("OK")
                File.Delete(Path.Combine(b.Folder, "Master.dat"))
                ' The console disposes itself during load; Open catches the
                ' ObjectDisposedException from Show and still returns the form.
                Dim f = b.Open()
                Assert.Contains(answer.Seen, Function(s) s.Contains("A file required by the application is missing"))
                Assert.True(f.IsDisposed)
                Field(Of MailSlotReader)(f, "__MigProcessSlot").CloseMailSlot() ' as the process exit would
            End Using
                         End Sub)
    End Sub

    ' MigConsole.exe started on a new batch dispatches its two mailboxes to real MigrationManagerProcess.exe workers,
    ' no more at a time than the concurrency setting allows; opened again, its grid shows the outcome each worker left.
    <Fact>
    Sub DispatchesMailboxesToWorkersWithinTheConcurrencyAndShowsTheirOutcomes()
        ' The console runs as its own process and reads this setting from the persisted app
        ' settings, so it must be set before the start.
        HelperClass.PersistAppSetting("ConsoleTotalWorkProcesses", 2)
        Using b As New ConsoleBatch(False, "ALICE.mp", "BOB.mp")
            ' MigConsole.exe runs out of process so real worker processes are spawned; the test
            ' only watches the batch folder's file names.
            Dim console = ConsoleBatch.StartConsole(b.Folder)
            Dim most = 0
            ' Polls every 50 ms for up to 180 s. A package moves through extensions: .mp, then
            ' .NextItem when claimed, then .Processing, then an outcome.
            Dim done = ConsoleBatch.WaitFor(Function()
                                                Dim files = b.Files
                                                ' most is the largest count of claimed or running
                                                ' packages seen in any one poll. Short states can
                                                ' fall between polls, so the check asks only for at
                                                ' least one and at most the limit of 2.
                                                most = Math.Max(most, files.Count(Function(n) n.EndsWith(".NextItem") OrElse n.EndsWith(".Processing")))
                                                Return Not files.Any(Function(n) n.EndsWith(".mp") OrElse n.EndsWith(".NextItem") OrElse n.EndsWith(".Processing"))
                                            End Function, 180)
            Threading.Thread.Sleep(3000)
            ' The process must have exited before the batch is reopened in-process below.
            console.Kill()
            console.WaitForExit()
            Assert.True(done, String.Join(" ", b.Files))
            Assert.InRange(most, 1, 2)
            ' Maps each outcome extension to the text the grid shows for it.
            Dim shown = New Dictionary(Of String, String) From {{".MigrationCompleted", "MigrationCompleted"}, {".MigrationFailed", "Migration Failed, No Rollback"}, {".MigrationFailed_WithRollBack", "Failed With Rollback"}, {".MigrationFailed_NoLicense", "Failed No License"}, {".StageOneCompleted", "Cutover stage complete, ready for backfill pass"}, {".Provisioned", "Provisioned"}}
            ConsoleBatch.Run(Sub()
                                 b.Open()
                                 For Each user In {"alice", "bob"}
                                     ' The outcome is the one file for the key other than .dat and
                                     ' .ProvisioningCompleted; Single fails if a mailbox has none
                                     ' or several.
                                     Dim outcome = b.Files.Single(Function(n) n.StartsWith(user.ToUpper & ".") AndAlso Not n.EndsWith(".dat") AndAlso Not n.EndsWith(".ProvisioningCompleted"))
                                     ' Path.GetExtension takes the part from the last dot, so
                                     ' "BOB.MigrationFailed" gives ".MigrationFailed".
                                     Assert.Equal(shown(Path.GetExtension(outcome)), b.States(user))
                                 Next
                                 b.Close()
                             End Sub)
            HelperClass.PersistAppSetting("ConsoleTotalWorkProcesses", 0)
        End Using
    End Sub

    ' With one worker at a time, MigConsole.exe dispatches the second provisioned mailbox once the first one's
    ' worker is done: the dispatch pass that stopped at the limit starts the dispatch timer again.
    <Fact>
    Sub KeepsDispatchingQueuedMailboxesPastTheConcurrencyLimit()
        HelperClass.PersistAppSetting("ConsoleTotalWorkProcesses", 1)
        Using b As New ConsoleBatch(False, "ALICE.Provisioned", "BOB.Provisioned")
            Dim console = ConsoleBatch.StartConsole(b.Folder)
            ' Done once both .Provisioned packages have gone through claimed and running to an
            ' outcome.
            Dim done = ConsoleBatch.WaitFor(Function() Not b.Files.Any(Function(n) n.EndsWith(".Provisioned") OrElse n.EndsWith(".NextItem") OrElse n.EndsWith(".Processing")), 120)
            console.Kill()
            console.WaitForExit()
            ' The setting is reset before the assert, so a timed-out wait does not leave a limit
            ' of 1 behind.
            HelperClass.PersistAppSetting("ConsoleTotalWorkProcesses", 0)
            Assert.True(done, String.Join(" ", b.Files))
        End Using
    End Sub

    ' A package claimed by a worker that has not yet taken it (a live MigrationManagerProcess.exe, held before it
    ' starts) stays claimed when MigConsole.exe starts on the batch: the dispatcher waits for it instead of queueing it again.
    <Fact>
    Sub LeavesAPackageClaimedByAStartingWorker()
        Using b As New ConsoleBatch(False, "ALICE.mp", "BOB.NextItem")
            Dim bin = Path.GetDirectoryName(GetType(FrmNewConsole).Assembly.Location)
            ' The worker is started on the claimed package's path, in the same "$$=" form the
            ' console uses.
            Dim worker = Process.Start(New ProcessStartInfo("mono", $"""{Path.Combine(bin, "MigrationManagerProcess.exe")}"" ""$$={Path.Combine(b.Folder, "BOB.NextItem")}""") With {.UseShellExecute = False})
            ' SIGSTOP freezes the worker at once, so it stays alive without ever taking the
            ' package.
            Process.Start("kill", "-STOP " & worker.Id).WaitForExit()
            ' ProcessPID in the key's .dat points the console at that live, frozen process.
            b.Dat("BOB", "ProcessPID", worker.Id)
            Dim console = ConsoleBatch.StartConsole(b.Folder)
            ' requeued turns True only if the claimed file changes name within 15 s; the test
            ' expects it to stay.
            Dim requeued = ConsoleBatch.WaitFor(Function() Not b.Files.Contains("BOB.NextItem"), 15)
            console.Kill()
            ' Process.Kill sends SIGKILL, which ends even a stopped process.
            worker.Kill()
            Assert.False(requeued, String.Join(" ", b.Files))
            ' The unclaimed package is still pending when the console is killed.
            Assert.Contains("ALICE.mp", b.Files)
        End Using
    End Sub

    ' Two mailboxes another console moves in (through ConsoleManager.ProcessUsersForBatchMove) under a key this batch already holds (JDOE) each get files of their own,
    ' JDOEXO and JDOEXOXO: the second does not overwrite the first.
    <Fact>
    Sub MailboxesMovedInUnderATakenKeyKeepTheirOwnFiles()
        ' other only supplies file bytes; b is the receiving batch and already holds the key JDOE.
        ConsoleBatch.Run(Sub()
            Using other As New ConsoleBatch(False, "ANN.mp", "BEN.mp"), b As New ConsoleBatch(True, "JDOE.mp")
                b.Open()
                ' Each MoveUser names the taken key JDOE and carries the raw .dat and .mp bytes of
                ' one of other's mailboxes.
                Dim moved = {"ANN", "BEN"}.Select(Function(k) New ConsoleManager.MoveUser With {.FileNameWoExt = "JDOE", .ConfigFile = File.ReadAllBytes(Path.Combine(other.Folder, k & ".dat")), .MigPackage = File.ReadAllBytes(Path.Combine(other.Folder, k & ".mp"))}).ToList
                Assert.Empty(b.Console.DoProcessUsersForBatchMove(moved))
                ' The first moved mailbox lands as JDOEXO and the second as JDOEXOXO, each
                ' byte-for-byte equal to its source package.
                Assert.Equal(File.ReadAllBytes(Path.Combine(other.Folder, "ANN.mp")), File.ReadAllBytes(Path.Combine(b.Folder, "JDOEXO.mp")))
                Assert.Equal(File.ReadAllBytes(Path.Combine(other.Folder, "BEN.mp")), File.ReadAllBytes(Path.Combine(b.Folder, "JDOEXOXO.mp")))
                ' Grid keys come from each .dat's displayname, so the moved mailboxes show under
                ' their own names, not JDOE's.
                Assert.Equal({"ann", "ben", "jdoe"}, b.States.Keys.OrderBy(Function(k) k))
            End Using
                         End Sub)
    End Sub

    ''' <summary>
    ''' console.dat marks the batch as started before, so it opens paused and the menu offers
    ''' Resume.
    ''' </summary>
    <Fact>
    Sub PausesAndResumesDispatching()
        ConsoleBatch.Run(Sub()
            Using b As New ConsoleBatch(True, "CAROL.MigrationCompleted")
                b.Open()
                Dim menu = Field(Of ToolStripMenuItem)(b.Console, "_PauseMigrationToolStripMenuItem")
                Dim timer = Field(Of Timer)(b.Console, "_DispatchTimer")
                Assert.Equal("&Resume Migration", menu.Text)
                ' A remote pause on a console that is already paused changes neither the menu nor
                ' the timer.
                b.Console.PauseMigrationFromRemoteHost() ' a remote host's pause (ConsoleManager.PauseMigration) leaves a paused console paused
                Assert.Equal("&Resume Migration", menu.Text)
                Assert.False(timer.Enabled)
                ' The first click resumes: the dispatch timer runs and _MigPaused is False. The
                ' second click pauses again.
                menu.PerformClick()
                Assert.True(timer.Enabled)
                Assert.Equal("&Pause Migration", menu.Text)
                Assert.False(Field(Of Boolean)(b.Console, "_MigPaused"))
                menu.PerformClick()
                Assert.False(timer.Enabled)
                Assert.True(Field(Of Boolean)(b.Console, "_MigPaused"))
            End Using
                         End Sub)
    End Sub

    ' A running mailbox (its worker holds the mailbox's mailslot and has written its window handle) is
    ' cancelled by the <key>.Cancel marker the worker polls.
    <Fact>
    Sub CancelsARunningMailbox()
        ' This mailslot, opened before the console, plays the part of the running worker; it is
        ' closed at the end.
        ConsoleBatch.Run(Sub()
            Dim worker As New MailSlotReader(New SlotName("ALICE"))
            Using b As New ConsoleBatch(True, "ALICE.Processing")
                ' The WinHandle in the key's .dat is the worker's written window handle.
                b.Dat("ALICE", "WinHandle", 1234)
                b.Open()
                ' A .Processing package shows as Active.
                Assert.Equal("Active", b.States("alice"))
                b.SelectRow("alice")
                ' "Yes" answers the console's confirmation before cancelling.
                Using New DialogAnswerer("Yes")
                    b.ContextClick("Cancel Migration")
                End Using
                Assert.True(File.Exists(Path.Combine(b.Folder, "ALICE.Cancel")))
                worker.CloseMailSlot()
            End Using
                         End Sub)
    End Sub

    <Fact>
    Sub RestartsAFailedMailbox()
        ConsoleBatch.Run(Sub()
            Using b As New ConsoleBatch(True, "BOB.MigrationFailed")
                ' ProcessPID and a nonzero restart count are set so the restart's reset of both
                ' can be seen.
                b.Dat("BOB", "ProcessPID", 99999, "FailedMailboxRestartCount", 3)
                b.Open()
                b.SelectRow("bob")
                b.ContextClick("Restart failed mailbox")
                ' The timer is stopped at once so the requeued package stays .mp until it is
                ' checked.
                Field(Of Timer)(b.Console, "_DispatchTimer").Enabled = False
                Assert.Contains("BOB.mp", b.Files)
                Using fp As New FileProps(Path.Combine(b.Folder, "BOB.dat"))
                    fp.GetDatafromFile()
                    Assert.Equal(0, fp.GetProp("FailedMailboxRestartCount"))
                    Assert.False(fp.HasProp("ProcessPID"))
                End Using
            End Using
                         End Sub)
    End Sub

    ''' <summary>
    ''' A remove-and-restore round trip, followed by a restore that fails for one mailbox.
    ''' </summary>
    <Fact>
    Sub RemovesAndRestoresAMailbox()
        ConsoleBatch.Run(Sub()
            Using b As New ConsoleBatch(True, "ALICE.mp")
                b.Open()
                b.SelectRow("alice")
                ' Removing renames the package to .RemovedFromMigration, which the grid shows as
                ' "Removed From Migration".
                b.ContextClick("Remove from migration")
                Assert.Contains("ALICE.RemovedFromMigration", b.Files)
                Assert.Equal("Removed From Migration", b.States("alice"))
                b.SelectRow("alice")
                b.ContextClick("Restore Removed")
                Assert.Contains("ALICE.mp", b.Files)
                Assert.Equal("Pending", b.States("alice"))
                ' A removed mailbox whose .dat cannot be read is counted as not restored; the others go on.
                b.SelectRow("alice")
                b.ContextClick("Remove from migration")
                ' The .dat no longer parses as a property file, so restoring this mailbox fails.
                File.WriteAllText(Path.Combine(b.Folder, "ALICE.dat"), "not a property file")
                b.SelectRow("alice")
                Using answer As New DialogAnswerer("OK")
                    b.ContextClick("Restore Removed")
                    ' The message counts the failure, and the package keeps its removed extension.
                    Assert.Contains(answer.Seen, Function(s) s.Contains("1 removed object(s) could not be restored"))
                End Using
                Assert.Contains("ALICE.RemovedFromMigration", b.Files)
            End Using
                         End Sub)
    End Sub

    <Fact>
    Sub TheBackfillPassQueuesACutoverMailboxAsProvisioned()
        ConsoleBatch.Run(Sub()
            Using b As New ConsoleBatch(True, "ALICE.StageOneCompleted")
                b.Open()
                b.SelectRow("alice")
                b.ContextClick("Begin backfill pass")
                ' As in the restart test, dispatch is stopped so the .Provisioned file stays in
                ' place.
                Field(Of Timer)(b.Console, "_DispatchTimer").Enabled = False
                Assert.Contains("ALICE.Provisioned", b.Files)
                ' The package's first selection must carry the Provisioned state as well as the
                ' file extension.
                Dim sel = CType(MigrationPackage.LoadFromFile(Path.Combine(b.Folder, "ALICE.Provisioned")).MigrationSelections(0), MigrationSelection)
                Assert.Equal(MigrationState.Provisioned, sel.MigratedState.CurrentState)
            End Using
                         End Sub)
    End Sub

    ' With plain-text logging the console writes the mailbox's log from its package and opens it in notepad.exe
    ' (a stand-in on PATH records the file it was given).
    <Fact>
    Sub ViewsAMailboxLog()
        ConsoleBatch.Run(Sub()
            Dim bin = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString("N"))
            Directory.CreateDirectory(bin)
            Dim opened = Path.Combine(bin, "opened.txt")
            ' A shell script named notepad.exe writes its first argument to opened.txt, so the
            ' test learns which log file the console opened.
            File.WriteAllText(Path.Combine(bin, "notepad.exe"), "#!/bin/sh" & vbLf & "printf '%s' ""$1"" > " & opened & vbLf)
            Process.Start("chmod", "+x " & Path.Combine(bin, "notepad.exe")).WaitForExit()
            Dim path0 = Environment.GetEnvironmentVariable("PATH")
            ' The temporary folder goes first in PATH so this script is found before any other
            ' notepad.exe.
            Environment.SetEnvironmentVariable("PATH", bin & ":" & path0)
            HelperClass.PersistAppSetting("UsePlainTextLogging", True)
            Try
                Using b As New ConsoleBatch(True, "BOB.MigrationFailed"), answer As New DialogAnswerer("OK")
                    b.Open()
                    b.SelectRow("bob")
                    b.ContextClick("View mailbox migration log")
                    ' No message box means the log was written and opened without error.
                    Assert.Empty(answer.Seen)
                    Assert.True(ConsoleBatch.WaitFor(Function() File.Exists(opened), 10))
                    Dim log = File.ReadAllText(opened)
                    Assert.EndsWith("bob (bob@source.local).txt", log)
                    ' The log's text comes from the package's MigrationLogs entry that
                    ' ConsoleBatch wrote.
                    Assert.Contains("Migration of bob started.", File.ReadAllText(log))
                    File.Delete(log)
                End Using
            Finally
                Environment.SetEnvironmentVariable("PATH", path0)
                HelperClass.PersistAppSetting("UsePlainTextLogging", False)
            End Try
                         End Sub)
    End Sub

    <Fact>
    Sub ExportsTheGridView()
        ConsoleBatch.Run(Sub()
            Dim target = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString("N") & ".csv")
            Using b As New ConsoleBatch(True, "ALICE.mp", "BOB.MigrationCompleted")
                b.Open()
                ' The private SaveFileDialog gets a preset file name, and "Save" accepts the
                ' dialog.
                Field(Of SaveFileDialog)(b.Console, "_FSD").FileName = target
                Using New DialogAnswerer("Save")
                    Field(Of ToolStripMenuItem)(b.Console, "_ExportViewToolStripMenuItem").PerformClick()
                End Using
            End Using
            ' The CSV lives in the temp folder, outside the batch folder, so it survives the Using
            ' that closes the console and deletes the batch.
            Dim lines = File.ReadAllLines(target)
            Assert.Contains("Display Name", lines(0))
            Assert.Contains(lines, Function(l) l.Contains("alice@source.local") AndAlso l.Contains("Pending"))
            Assert.Contains(lines, Function(l) l.Contains("bob@source.local") AndAlso l.Contains("MigrationCompleted"))
                         End Sub)
    End Sub

    <Fact>
    Sub TheBatchReportListsEveryMailbox()
        ConsoleBatch.Run(Sub()
            ' The report opens modally from the menu click. A 200 ms timer, ticking in the
            ' report's message loop, reads its rows and closes it so PerformClick can return.
            Using b As New ConsoleBatch(True, "ALICE.mp", "BOB.MigrationFailed", "CAROL.MigrationCompleted"), t As New Timer With {.Interval = 200}
                b.Open()
                Dim rows As String() = Nothing
                AddHandler t.Tick, Sub()
                                       Dim r = Application.OpenForms.OfType(Of FrmReport).FirstOrDefault
                                       If r Is Nothing OrElse Not r.Visible Then Return
                                       t.Stop()
                                       ' Rows become sorted "name=status" pairs. The report's
                                       ' status wording (Failed, Completed) differs from the
                                       ' grid's.
                                       rows = Field(Of DataSet)(r, "_DsMigData").Tables("DsDetail").Rows.Cast(Of DataRow).Select(Function(d) CStr(d("Display Name")) & "=" & CStr(d("Status"))).OrderBy(Function(s) s).ToArray
                                       r.Close()
                                   End Sub
                t.Start()
                Field(Of ToolStripMenuItem)(b.Console, "_MigrationBatchDetailReportToolStripMenuItem").PerformClick()
                Assert.Equal({"alice=Pending", "bob=Failed", "carol=Completed"}, rows)
            End Using
                         End Sub)
    End Sub

    ' The console probes the batch's domain controllers (hosts on this machine) from the start.
    <Fact>
    Sub ProbesTheLatencyOfTheBatchHosts()
        ConsoleBatch.Run(Sub()
            Using b As New ConsoleBatch(True, "ALICE.mp")
                b.Open()
                ' _hosts holds one latency probe per batch host. The first probe is for the target
                ' domain controller's host set in ConsoleBatch.
                Dim hosts = Field(Of Dictionary(Of String, Ellerix.UI.Controls.CtlNetLatency.NetControl))(b.Console, "_hosts")
                Dim probe = hosts.Values.First
                Assert.Equal("127.0.0.3", probe.Hostname)
                ' Waits up to 20 s for at least two ping tests, which shows probing runs on its
                ' own from the open.
                Assert.True(ConsoleBatch.WaitFor(Function() probe.TotalPingTests >= 2, 20))
            End Using
                         End Sub)
    End Sub

    ' A PreBatchStart script written in the console's script editor runs at the next start and cancels it.
    <Fact>
    Sub AnEventScriptEditedInTheConsoleRunsAtTheNextStart()
        ' Two in-process runs share batch b: the first edits the script, the second reopens the
        ' batch and starts it.
        Using b As New ConsoleBatch(True, "ALICE.mp")
            ConsoleBatch.Run(Sub()
                                 b.Open()
                                 ' Checking this menu item shows the script picker, which must be
                                 ' unlocked before a script can be edited.
                                 Field(Of ToolStripMenuItem)(b.Console, "_menuitemShowScriptEditor").Checked = True
                                 Dim picker = Field(Of PowershellScriptingConfigurator.ctlScriptPicker)(b.Console, "_ScriptPickerControl")
                                 Assert.True(picker.Visible)
                                 Invoke(picker, "btnUnlock_Click", Nothing, EventArgs.Empty)
                                 Dim events = Field(Of ComboBox)(picker, "_cboEvent")
                                 ' The script is attached to the PreBatchStart event, which runs
                                 ' when the batch starts.
                                 events.SelectedItem = events.Items.Cast(Of ScriptEvent).Single(Function(ev) ev.EventID = "PreBatchStart")
                                 ' The editor opens modally from btnCreateEditScript_Click, so a
                                 ' timer finds it, appends the line that sets $cancelStart, and
                                 ' presses OK.
                                 Using t As New Timer With {.Interval = 200}
                                     AddHandler t.Tick, Sub()
                                                            Dim ed = Application.OpenForms.OfType(Of frmScriptEditor).FirstOrDefault
                                                            If ed Is Nothing OrElse Not ed.Visible Then Return
                                                            t.Stop()
                                                            Field(Of Control)(ed, "_txtScript").Text &= "$cancelStart = $true" & vbCrLf
                                                            Invoke(ed, "btnOk_Click", Nothing, EventArgs.Empty)
                                                        End Sub
                                     t.Start()
                                     Using New DialogAnswerer("Yes")
                                         Invoke(picker, "btnCreateEditScript_Click", Nothing, EventArgs.Empty)
                                     End Using
                                 End Using
                                 b.Close()
                             End Sub)
            ' Without console.dat the batch counts as never started, so the second open starts it
            ' and runs PreBatchStart.
            File.Delete(Path.Combine(b.Folder, "console.dat"))
            ConsoleBatch.Run(Sub()
                                 Using answer As New DialogAnswerer("OK")
                                     b.Open()
                                     ' The script's cancel leaves the console paused and the
                                     ' package still pending.
                                     Assert.Contains(answer.Seen, Function(s) s.Contains("canceled by an event script"))
                                 End Using
                                 Assert.True(Field(Of Boolean)(b.Console, "_MigPaused"))
                                 Assert.Contains("ALICE.mp", b.Files)
                                 b.Close()
                             End Sub)
        End Using
    End Sub

    ' An Office 365 batch opened where no Office 365 endpoint answers (no DNS here) exports the endpoint tests' log, as the
    ' ExportEndPointLogs setting asks, and asks whether to test the endpoints again; No goes on with GEO DNS.
    <Fact>
    Sub AnOffice365BatchWithNoReachableEndpointExportsTheTestLogAndAsksWhetherToRetry()
        ' The log sits next to the console assembly and is deleted first, so its existence
        ' afterwards shows this run wrote it.
        Dim logs = Path.Combine(Path.GetDirectoryName(GetType(FrmNewConsole).Assembly.Location), "EndpointLogs.txt")
        File.Delete(logs)
        HelperClass.PersistAppSetting("Office365FastHostsToUse", 2)
        HelperClass.PersistAppSetting("ExportEndPointLogs", True)
        ' caller is read from the console's proxy client so the Finally block can stop the proxy
        ' for that caller.
        Dim proxy = ProxyFixture.StartProxy(), caller As Guid
        Try
            ConsoleBatch.Run(Sub()
                ' The batch holds no mailboxes; "No" declines to test the endpoints again.
                Using b As New ConsoleBatch(True), answer As New DialogAnswerer("No")
                    Dim master = Path.Combine(b.Folder, "Master.dat"), mp = MigrationPackage.LoadFromFile(master)
                    ' Master.dat is rewritten with an Office 365 target before Open reads it.
                    mp.MigrationType.TargetExchangeVersion = MigrationType.ExchangeVersion.Office365
                    mp.TargetOffice365Info.Office365UserName = "administrator@tenant.local"
                    mp.TargetOffice365Info.SetOffice365Password("P@ssw0rd")
                    mp.SaveToFile(master)
                    b.Open()
                    caller = Field(Of Ellerix.MSOL.PowershellProxyInstance)(b.Console, "Ellerix365Proxy").ProxyClient.CallerID
                    Assert.Contains(answer.Seen, Function(s) s.Contains("problem collecting the fastest Office 365 endpoints"))
                    Assert.True(File.Exists(logs))
                End Using
                             End Sub)
        Finally
            If proxy IsNot Nothing Then ProxyFixture.StopProxy(proxy, caller)
            ' Both settings are deleted from the "Control" container; the False argument makes a
            ' missing value no error.
            Using key = HelperClass.GetAppSettingContainerFromRegistry("Control")
                key.DeleteValue("Office365FastHostsToUse", False)
                key.DeleteValue("ExportEndPointLogs", False)
            End Using
        End Try
    End Sub
End Class
