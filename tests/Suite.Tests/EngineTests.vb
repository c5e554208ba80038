Imports System.ComponentModel
Imports System.IO
Imports Ellerix.CommonClasses.LDAP
Imports Ellerix.TORRADORCommon
Imports Mapi.NET
Imports PowershellScriptExcecutor
Imports PowershellScriptingConfigurator
Imports Xunit

' 024/027: alice moved from the source org (127.0.0.2) to the target org (127.0.0.3) by the worker, MigrationManagerProcess.exe,
' started on her package as the console starts it; the batch is made as the wizard makes it (stubs/directory/mkbatch.sh: 3 folders,
' 5 messages, one attachment in her source store). Each test has its own stores and home folder and resets the directory before and after.
Public Class EngineTests
    Implements IDisposable
    Const Recip = "/ou=Exchange Administrative Group (FYDIBOHF23SPDLT)/cn=Recipients/cn=alice"
    Const SrcDN = "CN=Alice Able,OU=Staff,DC=source,DC=local", TgtDN = "CN=Alice Able,OU=Staff,DC=target,DC=local"
    Shared ReadOnly Seeded As String() = {"Inbox: Seed message 1", "Inbox: Seed message 2", "Inbox\Archive: Seed message 5", "Inbox\Projects: Seed message 3", "Inbox\Projects\Reports: Seed message 4 report.txt"}
    ReadOnly Root As String = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(EngineTests).Assembly.Location), ".."))
    ReadOnly Work As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "engine-" & Guid.NewGuid().ToString("N"))).FullName
    ReadOnly Batch As String = Path.Combine(Work, "batch"), Stores As String = Path.Combine(Work, "stores")
    ReadOnly OldStores As String = Environment.GetEnvironmentVariable("MAPI_STORES_ROOT")

    ' The test process keeps a connection to the display, as a desktop session does (with none, a worker's window now and then
    ' failed to open the display).
    Sub New()
        Assert.NotEqual(Rectangle.Empty, SystemInformation.WorkingArea)
        Run("bash", "stubs/directory/directory.sh reset")
        Environment.SetEnvironmentVariable("MAPI_STORES_ROOT", Stores)
    End Sub

    Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("MAPI_STORES_ROOT", OldStores)
        Run("bash", "stubs/directory/directory.sh reset")
        Directory.Delete(Work, True)
    End Sub

    ' Runs a tool from the repository root with this test's stores, home folder (the worker's logs and settings) and temp folder (its mailslot).
    Private Function Start(file As String, args As String, Optional merge As String = "0") As Process
        Dim psi As New ProcessStartInfo(file, args) With {.UseShellExecute = False, .WorkingDirectory = Root, .RedirectStandardOutput = True, .RedirectStandardError = True}
        psi.EnvironmentVariables("MAPI_STORES_ROOT") = Stores
        psi.EnvironmentVariables("HOME") = Directory.CreateDirectory(Path.Combine(Work, "home")).FullName
        psi.EnvironmentVariables("TMPDIR") = Work
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        psi.EnvironmentVariables("MERGE") = merge
        Dim p = Process.Start(psi)
        p.BeginOutputReadLine()
        p.BeginErrorReadLine()
        Return p
    End Function

    Private Sub Run(file As String, args As String, Optional merge As String = "0")
        Using p = Start(file, args, merge)
            If Not p.WaitForExit(120000) Then p.Kill()
            Assert.Equal(0, p.ExitCode)
        End Using
    End Sub

    ' The console's claim of a queued package (<KEY>.<state> -> .NextItem) and the worker run on it.
    Private Function Claim(state As String) As Process
        File.Move(Path.Combine(Batch, "ALICE." & state), Path.Combine(Batch, "ALICE.NextItem"))
        Return Start("mono", $"bin/MigrationManagerProcess.exe ""$$={Batch}/ALICE.NextItem""")
    End Function

    ' The state the worker renamed the package to.
    Private Function Outcome(worker As Process) As String
        Assert.True(worker.WaitForExit(120000))
        worker.Dispose()
        Return Path.GetExtension(Directory.GetFiles(Batch, "ALICE.*").Single(Function(f) Not f.EndsWith(".dat") AndAlso Not f.EndsWith(".ProvisioningCompleted")))
    End Function

    Private Function Dat(name As String) As Object
        Using fp As New FileProps(Path.Combine(Batch, "ALICE.dat"), True)
            fp.GetDatafromFile()
            Return fp.GetProp(name)
        End Using
    End Function

    Private Shared Function Mailbox(org As String) As Store
        Dim p = Profiles.Profiles.GetOrCreateProfile("engine " & org)
        p.AddExchangeMailbox("EX1", "", "/o=" & org & Recip, Nothing)
        Dim s = p.CreateSession()
        s.Logon(0)
        Return s.OpenExchangeMailbox("/o=" & org & Recip, "EX1", 0, 0, True)
    End Function

    ' "<folder under the Inbox>: <subject> <attachment names>" for each message of the target mailbox's Inbox tree.
    Private Shared Function TargetInbox() As String()
        Dim walk As Func(Of Folder, String, IEnumerable(Of String)) = Nothing
        walk = Function(f, name) f.IterateContents().Select(Function(r) f.ItemFromID(r.EntryID)).Select(Function(m) String.Join(" ", {name & ": " & m.Subject}.Concat(m.Attachments.Select(Function(a) a.FileName)))) _
            .Concat(f.Subfolders.SelectMany(Function(c) walk(c, name & "\" & c.DisplayName)))
        Return walk(Mailbox("TargetOrg").GetInboxFolder(), "Inbox").OrderBy(Function(s) s, StringComparer.Ordinal).ToArray()
    End Function

    Private Shared Function Entry(dn As String) As DirectoryServices.DirectoryEntry
        Return If(dn = SrcDN, Common.GetAdObject("LDAP://127.0.0.2/" & dn, "SOURCE", "Administrator", "P@ssw0rd"), Common.GetAdObject("LDAP://127.0.0.3/" & dn, "TARGET", "Administrator", "P@ssw0rd"))
    End Function

    ' The target account has no mailbox: the provisioning pass mailbox-enables it and is recorded in the package's .dat, so the
    ' next pass copies the data and the source's sending size limit (the package's "copy from source" choice); the source account
    ' is left marked as migrated, and the rollback utility then finds it and puts its addresses back.
    <Fact>
    Sub ACrossOrgMigrationMailboxEnablesTheTargetAndCopiesTheMailbox()
        Dim target = Entry(TgtDN), source = Entry(SrcDN)
        Dim addresses = Function(e As DirectoryServices.DirectoryEntry) {"mailNickname", "mail", "legacyExchangeDN", "proxyAddresses", "msExchPoliciesExcluded"}.Select(Function(a) String.Join("|", Common.GetStringArray(e, a))).ToArray()
        Dim before = addresses(source)
        For Each a In {"homeMDB", "homeMTA", "msExchHomeServerName", "msExchMailboxGuid", "legacyExchangeDN", "msExchRecipientTypeDetails", "msExchRecipientDisplayType", "msExchVersion", "mail", "mailNickname", "proxyAddresses", "showInAddressBook"}
            target.Properties(a).Clear()
        Next
        target.CommitChanges()
        source.Properties("submissionContLength").Value = 10240
        source.CommitChanges()
        Run("bash", $"stubs/directory/mkbatch.sh {Batch} alice")

        Assert.Equal(".Provisioned", Outcome(Claim("mp")))
        Assert.IsType(Of Date)(Dat("ProvisioningPassCompletedTime"))
        Assert.Empty(TargetInbox())
        Assert.Equal(".MigrationCompleted", Outcome(Claim("Provisioned")))

        Assert.Equal(Seeded, TargetInbox())
        target = Entry(TgtDN)
        Assert.Equal("CN=DB01,CN=Databases,CN=Exchange Administrative Group (FYDIBOHF23SPDLT),CN=Administrative Groups,CN=TargetOrg,CN=Microsoft Exchange,CN=Services,CN=Configuration,DC=target,DC=local", Common.GetStringProp(target, "homeMDB"), ignoreCase:=True)
        Assert.Contains("X500:/o=SourceOrg" & Recip, Common.GetStringArray(target, "proxyAddresses"))
        Assert.Equal(10240, CInt(target.Properties("submissionContLength").Value))
        source = Entry(SrcDN)
        Assert.Equal("MIG$alice", Common.GetStringProp(source, "mailNickname"))
        Assert.Contains("MIGRATED:" & TgtDN, Common.GetStringArray(source, "proxyAddresses"))

        Dim f As New ellerix.utils.FrmRollBack
        Try
            Assert.Contains("Completed rollback of mailbox Alice Able - " & SrcDN, File.ReadAllText(RollbackTests.SearchAndRollBack(f, SrcDN, SrcDN & "|InterOrg")))
        Finally
            f.Close()
        End Try
        Assert.Equal(before, addresses(Entry(SrcDN)))
    End Sub

    ' The target keeps its mailbox (the same mailbox GUID) and what it held; the source data is added to it.
    <Fact>
    Sub AMergeAddsTheSourceDataToTheExistingTargetMailbox()
        Dim mailboxGuid = Common.GetBinaryProp(Entry(TgtDN), "msExchMailboxGuid")
        Run("bash", $"stubs/directory/mkbatch.sh {Batch} alice", merge:="1")
        Dim kept = Mailbox("TargetOrg").GetInboxFolder().NewItem(0, 0, "IPM.Note")
        kept.Subject = "Already in the target"
        kept.SaveChanges()

        Assert.Equal(".Provisioned", Outcome(Claim("mp")))
        Assert.Equal(".MigrationCompleted", Outcome(Claim("Provisioned")))

        Assert.Equal(Seeded.Concat({"Inbox: Already in the target"}).OrderBy(Function(s) s, StringComparer.Ordinal).ToArray(), TargetInbox())
        Assert.Equal(mailboxGuid, Common.GetBinaryProp(Entry(TgtDN), "msExchMailboxGuid"))
    End Sub

    ' The source account was deleted after the batch was made.
    <Fact>
    Sub AMissingSourceUserFailsTheMailboxWithTheReason()
        Run("bash", $"stubs/directory/mkbatch.sh {Batch} alice")
        Ldif.DeleteTree("127.0.0.2", "DC=source,DC=local", SrcDN)

        Assert.Equal(".MigrationFailed", Outcome(Claim("mp")))
        Assert.StartsWith("Failed to connect to the source Windows account. Please make sure it exists", CStr(Dat("LastErrorMessage")))
    End Sub

    ' A package still claimed (ALICE.Processing, left by a worker that went) beside the new claim: the worker claims its package under
    ' a tick-suffixed name and gives that file its outcome, leaving the other one alone.
    <Fact>
    Sub AClaimBesideAnOlderProcessingFileGetsItsOwnOutcome()
        Run("bash", $"stubs/directory/mkbatch.sh {Batch} alice")
        File.Copy(Path.Combine(Batch, "ALICE.mp"), Path.Combine(Batch, "ALICE.Processing"))

        Assert.True(Claim("mp").WaitForExit(120000))
        Dim names = Directory.GetFiles(Batch, "ALICE*").Select(Function(f) Path.GetFileName(f)).ToArray()
        Assert.Contains("ALICE.Processing", names)
        Assert.Single(names, Function(n) n.StartsWith("ALICE(") AndAlso n.EndsWith(").Provisioned"))
    End Sub

    ' The batch takes its language from a mapping file (the wizard's language mapping option): a line on an attribute alice lacks
    ' (department) and a blank line come before the line on her address, which still gives the new target mailbox its culture.
    <Fact>
    Sub ALanguageMappingFileSetsTheTargetCulture()
        Run("bash", $"stubs/directory/mkbatch.sh {Batch} alice")
        Dim map = Path.Combine(Work, "languages.txt"), package = Path.Combine(Batch, "ALICE.mp")
        File.WriteAllLines(map, {"de-DE;department:sales*", "", "fr-FR;MailboxID=alice@*"})
        Dim mp = DomainObjects.MigrationPackage.LoadFromFile(package)
        With mp.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings
            .ExchApplyLanguageToBatch = True
            .ExchSelectedBatchLanguage = "en-US"
            .Exch2013UseLanguageMappingFile = True
            .Exch2013LanguageMappingFile = map
        End With
        mp.SaveToFile(package)

        Assert.Equal(".Provisioned", Outcome(Claim("mp")))
        Assert.Equal("fr-FR", Common.GetStringProp(Entry(TgtDN), "msExchUserCulture"))
    End Sub

    ' The wizard's "Enable on target" choice for Outlook Anywhere: the data pass gives the target mailbox's MAPI protocol setting
    ' field 5 = 1, the value that "copy from source" reads as enabled.
    <Fact>
    Sub OutlookAnywhereEnabledOnTheTargetIsWrittenAsEnabled()
        Run("bash", $"stubs/directory/mkbatch.sh {Batch} alice")
        Dim package = Path.Combine(Batch, "ALICE.mp"), mp = DomainObjects.MigrationPackage.LoadFromFile(package)
        mp.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.SetOutlookAnywhere = DomainObjects.UIOptionsSet.Enable_on_target
        mp.SaveToFile(package)

        Assert.Equal(".Provisioned", Outcome(Claim("mp")))
        Assert.Equal(".MigrationCompleted", Outcome(Claim("Provisioned")))
        Assert.Equal("1", Common.GetStringArray(Entry(TgtDN), "protocolSettings").Single(Function(p) p.StartsWith("MAPI")).Split("§"c)(5))
    End Sub

    ' Provisions alice, adds `count` bulk messages to her source inbox, and drops a .Cancel file beside the package once ten
    ' messages reached the target (past the engine's one-message write test); gives the target's message count once the worker stopped.
    Private Function CopyAndCancel(count As Integer) As Integer
        Run("bash", $"stubs/directory/mkbatch.sh {Batch} alice")
        Assert.Equal(".Provisioned", Outcome(Claim("mp")))
        Dim inbox = Mailbox("SourceOrg").GetInboxFolder()
        For i = 1 To count
            Dim m = inbox.NewItem(0, 0, "IPM.Note")
            m.Subject = "Bulk " & i
            m.SaveChanges()
        Next
        Dim target = Mailbox("TargetOrg"), worker = Claim("Provisioned")
        While target.ContentCount < 10 AndAlso Not worker.HasExited
            Threading.Thread.Sleep(10)
        End While
        File.WriteAllText(Path.Combine(Batch, "ALICE.Cancel"), "")
        Assert.Equal(".MigrationFailed", Outcome(worker))
        Return target.ContentCount
    End Function

    ' A .Cancel file beside the package, dropped once ten messages reached the target (past the engine's one-message write test), stops the copy of 1005.
    <Fact>
    Sub ACancelFileStopsTheDataCopy()
        Assert.InRange(CopyAndCancel(1000), 10, 500)
        Assert.Contains("The migration was canceled", File.ReadAllText(Path.Combine(Work, "home", "Migration Logs", "Production", "Alice Able (alice@source.local).hta")))
    End Sub

    ' A data copy cancelled part way and restarted as the console restarts a failed mailbox: the rerun copies only what the copy history
    ' lacks, so each message is in the target once, and the detail log's totals count the rest as previously copied.
    <Fact>
    Sub ARestartAfterACancelCopiesOnlyTheMissingMessages()
        Dim copied = CopyAndCancel(60)
        Assert.InRange(copied, 10, 64)
        File.Delete(Path.Combine(Batch, "ALICE.Cancel"))
        File.Move(Path.Combine(Batch, "ALICE.MigrationFailed"), Path.Combine(Batch, "ALICE.mp"))

        Assert.Equal(".MigrationCompleted", Outcome(Claim("mp")))
        Assert.Equal(Seeded.Concat(Enumerable.Range(1, 60).Select(Function(i) "Inbox: Bulk " & i)).OrderBy(Function(s) s, StringComparer.Ordinal).ToArray(), TargetInbox())
        Dim totals = File.ReadAllLines(Path.Combine(Work, "home", "Migration Logs", "Production", "Data Detail Logs", "Alice Able (alice@source.local).detail.txt")).Single(Function(l) l.StartsWith("Totals")).Split({vbTab}, StringSplitOptions.RemoveEmptyEntries)
        Assert.Equal({(65 - copied).ToString(), "0", copied.ToString()}, totals.Skip(3).Take(3).ToArray())
    End Sub

    ' A mailbox event script run before each mailbox, with the target mailbox ($dstMbxInfo), the Office 365 runner ($o365exo) and
    ' the cancel flag as its variables, saved as a script picker saves it (a batch's EventScripts.sdf, or the wizard's own file).
    Friend Shared Sub SaveMailboxEventScript(file As String, script As String)
        Dim ev As New ScriptEvent With {.EventName = "Before mailbox", .EventID = "PreMailboxStart", .EventDescription = "", .EventEnabled = True, .AppVariables = New ScriptVariableCollection, .EventScript = script}
        ev.AppVariables.Add("dstMbxInfo", "target mailbox", Nothing, "Hashtable", ScriptingLevels.Low)
        ev.AppVariables.Add("o365exo", "runner", Nothing, "EllerixEXOProxyScriptRunner", ScriptingLevels.Advanced)
        ev.AppVariables.Add("cancelMigration", "cancel", False, "bool", ScriptingLevels.Low)
        Call New ctlScriptPicker With {.ScriptPackageIdentifier = "TORRADOR", .PersistedStorageFileLocation = file, .DesignerEventsList = New BindingList(Of ScriptEvent) From {ev}}.SaveScripts()
    End Sub

    ' A mailbox event script in the batch folder that reads the target mailbox ($dstMbxInfo) and the Office 365 runner ($o365exo)
    ' runs in a migration to the on-premises 2016 target: it sees the target user and no runner, and the mailbox completes.
    <Fact>
    Sub AMailboxEventScriptRunsInAMigrationToAnOnPremisesTarget()
        Run("bash", $"stubs/directory/mkbatch.sh {Batch} alice")
        SaveMailboxEventScript(Path.Combine(Batch, "EventScripts.sdf"), "$cancelMigration = $dstMbxInfo['DisplayName'] -ne 'Alice Able'; if ($o365exo) { $cancelMigration = $true }")

        Assert.Equal(".Provisioned", Outcome(Claim("mp")))
        Assert.Equal(".MigrationCompleted", Outcome(Claim("Provisioned")))
        Assert.Contains("Before mailbox: Executing configured script", File.ReadAllText(Path.Combine(Work, "home", "Migration Logs", "Production", "Alice Able (alice@source.local).hta")))
    End Sub

    ' A script on the engine's "after open source mailbox store" event, saved as the wizard's script picker saves it with the
    ' event's own variables (no values yet), is handed the source store's properties ($mbxInfo) and the store ($mbxUtils); a
    ' script that fails is logged to ScriptErrors.txt beside the worker.
    <Fact>
    Sub AStoreOpenEventScriptGetsTheSourceMailboxInfo()
        Run("bash", $"stubs/directory/mkbatch.sh {Batch} alice")
        Dim ev As New ScriptEvent With {.EventName = "After open source mailbox store", .EventID = "OpenSourceMailboxStore", .EventDescription = "", .EventEnabled = True, .AppVariables = New ScriptVariableCollection,
            .EventScript = "if ($mbxInfo['0x3001001F'] -ne 'Mailbox - Alice Able' -or $mbxUtils -eq $null) { throw 'no mailbox info' }"}
        ev.AppVariables.Add("mbxInfo", "mailbox info", Nothing, "System.Collections.Hashtable", ScriptingLevels.Low)
        ev.AppVariables.Add("mbxUtils", "store", Nothing, "EllerixScripting.MapiStoreUtils", ScriptingLevels.Medium)
        Call New ctlScriptPicker With {.ScriptPackageIdentifier = "TORRADOR", .PersistedStorageFileLocation = Path.Combine(Batch, "EventScripts.sdf"), .DesignerEventsList = New BindingList(Of ScriptEvent) From {ev}}.SaveScripts()
        Dim errors = Path.Combine(Root, "bin", "ScriptErrors.txt")
        File.Delete(errors)

        Assert.Equal(".Provisioned", Outcome(Claim("mp")))
        Assert.Equal(".MigrationCompleted", Outcome(Claim("Provisioned")))
        Assert.False(File.Exists(errors), If(File.Exists(errors), File.ReadAllText(errors), ""))
    End Sub
End Class
