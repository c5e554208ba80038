Imports System.IO
Imports Ellerix.TORRADORCommon.DomainObjects
Imports UI
Imports Xunit

' The full wizard to the Office 365 tenant stand-in (Office 365 target credentials, coexistence as the page presets it, a TAB-imported
' source user matched by Browse for Match to a tenant user, a licence from the licence chooser, the service accounts applied):
' Review & Migrate's Next tests names and connections, writes the batch and starts the console, which runs it: the tenant user
' gets its mailbox and the source's message, and the mailbox event script in the wizard's script file (which it copies into the
' batch) sees the tenant user and the Office 365 runner.
Public Class Office365MigrationTests
    Implements IClassFixture(Of ProxyFixture), IDisposable
    Public Sub New(p As ProxyFixture)
    End Sub

    ' The wizard's script file, which the test wrote.
    Private scripts As String

    ' The migration changed the source, target and tenant directories, and the wizard stored the worker count chosen on Migration
    ' Options: the next classes start from the seed, the count unset and no event script.
    Sub Dispose() Implements IDisposable.Dispose
        If scripts IsNot Nothing Then File.Delete(scripts)
        ConsoleBatch.ResetDirectories()
        Using key = Ellerix.TORRADORCommon.HelperClass.GetAppSettingContainerFromRegistry("Control")
            key.DeleteValue("ConsoleTotalWorkProcesses", False)
        End Using
    End Sub

    <Fact>
    Sub TheWizardsBatchMovesAMailboxToATenantUser()
        Dim log = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "Migration Logs", "Production", "Alice Able (alice@source.local).hta")
        If File.Exists(log) Then File.Delete(log)
        AsWizardProcess(Sub()
            Dim licence As New Timer With {.Interval = 200}
            AddHandler licence.Tick, Sub()
                                         Dim d = Application.OpenForms.OfType(Of FrmO365LicChooser).FirstOrDefault(Function(x) x.Visible)
                                         If d Is Nothing OrElse Field(Of ListView)(d, "_LVLicenses").Items.Count = 0 Then Return
                                         Field(Of ListView)(d, "_LVLicenses").Items(0).Selected = True
                                         Invoke(d, "OK_Button_Click", Nothing, EventArgs.Empty)
                                     End Sub
            licence.Start()
            ' Coexistence is preset for a tenant (contacts, backup objects); its Next asks for the contacts' SMTP namespace.
            Using f = Open("Microsoft Office 365", "pageTargetEnvironment"), yes As New DialogAnswerer("Yes"), ok As New DialogAnswerer("OK"), close As New DialogAnswerer("Close"),
                  contacts = OnDialog(Function(d) TypeOf d Is FormContactOptions, Sub(d)
                                                                                       Dim c = Field(Of ContactsOptionCtl)(d, "_ContactsControl")
                                                                                       Field(Of Infragistics.Win.UltraWinEditors.UltraOptionSet)(c, "_rdoListNamingOptions").CheckedIndex = 1
                                                                                       Field(Of Control)(c, "_txttargetNamespace").Text = "@tenant.local"
                                                                                       Field(Of Button)(c, "_cmdDOne").PerformClick()
                                                                                   End Sub)
                NextPage(f)
                NextPage(f)
                Assert.Equal("pageSourceSelections", Page(f))
                Import(f, "Alice Able")
                Dim s = Pack(f).MigrationSelections.Cast(Of MigrationSelection).Single.SourceRecipient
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
                ' The Scripting tab of Migration Options, as a user opens it: its script picker loads the wizard's script file.
                Dim picker = Field(Of PowershellScriptingConfigurator.ctlScriptPicker)(f, "_ScriptPickerControl"), options = Field(Of Infragistics.Win.UltraWinTabControl.UltraTabControl)(f, "_MigOptions")
                options.SelectedTab = options.Tabs.Cast(Of Infragistics.Win.UltraWinTabControl.UltraTab).First(Function(t) t.TabPage Is picker.Parent)
                Application.DoEvents()
                scripts = picker.PersistedStorageFileLocation
                EngineTests.SaveMailboxEventScript(scripts, "$cancelMigration = $dstMbxInfo['DisplayName'] -ne 'Gina Gray'; if (-not $o365exo) { $cancelMigration = $true }")
                ' Review & Migrate's Next: name and connection tests, then the batch is written and the console started on it.
                NextPage(f)
                Dim tests = Function() Field(Of Threading.Thread)(f, "thMapiTests")
                ConsoleBatch.WaitFor(Function() Not f.Visible OrElse (Field(Of Button)(f, "_btnNext").Enabled AndAlso (tests() Is Nothing OrElse Not tests().IsAlive)), 300)
                Assert.False(f.Visible, String.Join(" | ", yes.Seen.Concat(ok.Seen).Concat({"lvServerConnectionTestResults", "lvDatabaseConnectionTestResults"}.SelectMany(Function(l) ListView(f, l).Items.Cast(Of Infragistics.Win.UltraWinListView.UltraListViewItem)).Select(Function(r) r.Text & ": " & CStr(r.SubItems("errortext").Value)))))
                GetType(FormMigration).GetProperty("Ellerix365Proxy", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(f, Nothing)
            End Using
            licence.Dispose()
        End Sub)

        Dim console = ConsoleBatch.StartedConsole()
        Dim batch = ConsoleBatch.BatchOf(console)
        Dim ended = Function() Directory.GetFiles(batch).Where(Function(n) n.EndsWith(".MigrationCompleted") OrElse n.Contains(".MigrationFailed")).ToArray
        ConsoleBatch.WaitFor(Function() ended().Any, 300)
        console.Kill()
        Assert.EndsWith(".MigrationCompleted", ended().Single)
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
