Imports System.IO
Imports Ellerix.TORRADORCommon.DomainObjects
Imports UI
Imports Xunit

' A batch to the Office 365 tenant stand-in written by the wizard (Office 365 target credentials, a tenant user chosen as the match,
' a licence from the licence chooser, the service accounts applied) and run by the console: the tenant user gets its mailbox
' and the source's message, and a mailbox event script sees the tenant user and the Office 365 runner.
Public Class Office365MigrationTests
    Implements IClassFixture(Of ProxyFixture), IDisposable
    Public Sub New(p As ProxyFixture)
    End Sub

    ' The migration changed the source, target and tenant directories: the next classes start from the seed.
    Sub Dispose() Implements IDisposable.Dispose
        ConsoleBatch.ResetDirectories()
    End Sub

    <Fact>
    Sub AMailboxMovesToATenantUserAndItsEventScriptSeesTheTenant()
        Dim work = Directory.CreateDirectory(Path.Combine(Path.GetTempPath, "o365-" & Guid.NewGuid.ToString("N"))).FullName
        Dim log = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "Migration Logs", "Production", "Alice Able (alice@source.local).hta")
        If File.Exists(log) Then File.Delete(log)
        Dim batch As String
        Dim licence As New Timer With {.Interval = 200}
        AddHandler licence.Tick, Sub()
                                     Dim d = Application.OpenForms.OfType(Of FrmO365LicChooser).FirstOrDefault(Function(x) x.Visible)
                                     If d Is Nothing OrElse Field(Of ListView)(d, "_LVLicenses").Items.Count = 0 Then Return
                                     Field(Of ListView)(d, "_LVLicenses").Items(0).Selected = True
                                     Invoke(d, "OK_Button_Click", Nothing, EventArgs.Empty)
                                 End Sub
        licence.Start()
        Using f = Open("Microsoft Office 365", "pageTargetEnvironment"), yes As New DialogAnswerer("Yes"), ok As New DialogAnswerer("OK"), close As New DialogAnswerer("Close")
            NextPage(f)
            Field(Of Infragistics.Win.UltraWinEditors.UltraOptionSet)(f, "_rdoCoexistoptions").CheckedIndex = 0
            NextPage(f)
            Import(f, "Alice Able")
            Dim s = Pack(f).MigrationSelections.Cast(Of MigrationSelection).Single.SourceRecipient
            Mapi.NET.Store.CreateMailboxStore(s.LegacyExchangeDN, Guid.Empty, s.SourceServerName, s.PrimarySmtp, s.DisplayName)
            ' The source's system mailbox and the suite's template mailbox (made on the source page) get their stores.
            For Each sys As DirectoryServices.SearchResult In New DirectoryServices.DirectorySearcher(Ellerix.CommonClasses.LDAP.Common.GetAdObject("LDAP://dc1.source.local/DC=source,DC=local", "SOURCE", "Administrator", "P@ssw0rd"), "(|(cn=Ellerix2010SystemMailbox*)(objectClass=msExchSystemMailbox))").FindAll()
                Dim v = Function(n As String) Ellerix.CommonClasses.LDAP.Common.GetSRStringProp(sys, n, vbCr, False)
                Mapi.NET.Store.CreateMailboxStore(v("legacyExchangeDN"), Guid.Empty, s.SourceServerName, v("mail"), v("displayName"))
            Next
            Dim m = Mailbox(s.SourceServerName, s.LegacyExchangeDN).GetInboxFolder().NewItem(0, 0, "IPM.Note")
            m.Subject = "Tenant bound"
            m.SaveChanges()
            MoveTo(f, "pageTargetMatching")
            ConsoleBatch.WaitFor(Function() Not Field(Of System.ComponentModel.BackgroundWorker)(f, "_BgwOffice365UserCollection").IsBusy, 60)
            Invoke(f, "btnAutoMatch_Click", Nothing, EventArgs.Empty)
            Dim tm = Field(Of Infragistics.Win.UltraWinTabControl.UltraTabControl)(f, "_tabMatchedRecipients")
            tm.SelectedTab = tm.Tabs(1)
            ListView(f, "lstvUnmatchedRecipients").SelectedItems.Add(ListView(f, "lstvUnmatchedRecipients").Items(0))
            Using OnDialog(Function(d) TypeOf d Is FrmBrowseForMatch_o365, Sub(d)
                                                                               Field(Of Control)(d, "_SSearchString").Text = "Gina"
                                                                               Field(Of ComboBox)(d, "_Sfilter").SelectedIndex = 0
                                                                               Invoke(d, "cmdSearch_Click", Nothing, EventArgs.Empty)
                                                                               Field(Of ListView)(d, "_LvSearchResults").Items(0).Selected = True
                                                                               Invoke(d, "OK_Button_Click", Nothing, EventArgs.Empty)
                                                                           End Sub)
                Invoke(f, "butBrowseForMatch_Click", Field(Of Object)(f, "_butBrowseForMatch"), EventArgs.Empty)
            End Using
            NextPage(f)
            SelectRows(ListView(f, "lstvMailStoreAssigments"), "Alice Able")
            Invoke(f, "ButSelectO365License_Click", Nothing, EventArgs.Empty)
            For i = 1 To 14
                If Page(f) = "pageMigrationOptions" AndAlso Pack(f).TargetOffice365Info.ServiceAccounts.Count = 0 Then
                    Field(Of NumericUpDown)(f, "_TotalMigrationProcesses").Value = 1
                    Invoke(f, "cmdApplyOffice365SAChanges_Click", Nothing, EventArgs.Empty)
                End If
                If Page(f) = "pageProfileManager" Then Field(Of CheckBox)(f, "_chkUseProfileManager").Checked = False
                If Page(f) = "pageLast" Then Exit For
                NextPage(f)
            Next
            Assert.Equal("pageLast", Page(f))
            batch = CStr(Invoke(f, "DoExtraction", Pack(f), Path.Combine(work, "batch"), True, False))
            GetType(FormMigration).GetProperty("Ellerix365Proxy", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(f, Nothing)
        End Using
        licence.Dispose()

        EngineTests.SaveMailboxEventScript(batch, "$cancelMigration = $dstMbxInfo['DisplayName'] -ne 'Gina Gray'; if (-not $o365exo) { $cancelMigration = $true }")
        ' The console (at the concurrency the wizard set, one) runs the provisioning pass, the data pass (which grants the service
        ' account access and queues the package again) and the copy.
        Dim key = Path.GetFileNameWithoutExtension(Directory.GetFiles(batch, "*.mp").Single)
        Dim console = ConsoleBatch.StartConsole(batch)
        ConsoleBatch.WaitFor(Function() File.Exists(Path.Combine(batch, "zzz_" & key & ".MigrationCompleted")) OrElse Directory.GetFiles(batch, "*.*Failed*").Any, 300)
        If Not console.HasExited Then console.Kill()
        console.WaitForExit()
        Ellerix.TORRADORCommon.HelperClass.PersistAppSetting("ConsoleTotalWorkProcesses", -1)
        Assert.True(File.Exists(Path.Combine(batch, "zzz_" & key & ".MigrationCompleted")))
        Dim inbox = Mailbox("TNTEX01", "/o=TenantOrg/ou=Exchange Administrative Group (FYDIBOHF23SPDLT)/cn=Recipients/cn=gina").GetInboxFolder()
        Assert.Contains("Tenant bound", inbox.IterateContents().Select(Function(r) inbox.ItemFromID(r.EntryID).Subject))
        Assert.Contains("Before mailbox: Executing configured script", File.ReadAllText(log))
    End Sub

    Friend Shared Function Mailbox(server As String, dn As String) As Mapi.NET.Store
        Dim p = Mapi.NET.Profiles.Profiles.GetOrCreateProfile("o365 " & dn)
        p.AddExchangeMailbox(server, "", dn, Nothing)
        Dim s = p.CreateSession()
        s.Logon(0)
        Return s.OpenExchangeMailbox(dn, server, 0, 0, True)
    End Function
End Class
