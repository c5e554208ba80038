Imports System.DirectoryServices
Imports System.IO
Imports Ellerix.Components
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Infragistics.Win.UltraWinTabControl
Imports UI
Imports Xunit

' Brings the full wizard (FormMigration) to a page as a user would, through its own Next handler, against
' the directory stand-in: source Exchange 2010 at dc1.source.local, target Exchange 2016 at dc1.target.local
' (host names for 127.0.0.2/.3 in /etc/hosts; the wizard refuses IP addresses).
Module WizardSteps
    Function Page(f As Form) As String
        ' Returns the name of the TabPage behind the selected wizard tab, such as "pageLast",
        ' which is what the tests compare pages by.
        Return Field(Of UltraTabControl)(f, "_UltraTab_Wizard").SelectedTab.TabPage.Name
    End Function

    Function Creds(f As Form, name As String, Optional domain As String = "", Optional server As String = "") As ADCredentialSelector
        ' The selector is found by its control field, which is the given name with a leading
        ' underscore. The selector gets port 389 and the administrator account. The server stays
        ' empty unless one is given, which is how the MAPI selectors are filled: with a domain
        ' only.
        Dim c = Field(Of ADCredentialSelector)(f, "_" & name)
        c.Server = server : c.Port = 389 : c.Domain = domain : c.Username = "Administrator" : c.Password = "P@ssw0rd"
        Return c
    End Function

    Sub NextPage(f As Form)
        ' The full wizard's Next handler is btnNext_Click, and every other form here uses
        ' butNext_Click.
        Invoke(f, If(TypeOf f Is FormMigration, "btnNext_Click", "butNext_Click"), Nothing, EventArgs.Empty)
    End Sub

    ' Next on the target environment page with this computer joined to the target domain: its computer object, and the stand-in's
    ' DC for server-less paths (ELLERIX_DEFAULT_DC) while the page checks.
    Sub NextAsTargetDomainMember(f As Form)
        ' Find throws when the Users container has no object named after this machine. The catch
        ' then creates a computer with sAMAccountName set to the name plus "$" and with its DNS
        ' host name. Later runs find the object already there and reuse it.
        Dim users = Ellerix.CommonClasses.LDAP.Common.GetAdObject("LDAP://dc1.target.local/CN=Users,DC=target,DC=local", "TARGET", "Administrator", "P@ssw0rd")
        Try
            users.Children.Find("CN=" & Environment.MachineName)
        Catch ex As Exception
            Dim pc = users.Children.Add("CN=" & Environment.MachineName, "computer")
            pc.Properties("sAMAccountName").Value = Environment.MachineName & "$"
            pc.Properties("dNSHostName").Value = Environment.MachineName
            pc.CommitChanges()
        End Try
        ' Set only around this one Next. Finally clears it even when Next throws, so later tests
        ' do not inherit it.
        Environment.SetEnvironmentVariable("ELLERIX_DEFAULT_DC", "127.0.0.3")
        Try
            NextPage(f)
        Finally
            Environment.SetEnvironmentVariable("ELLERIX_DEFAULT_DC", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' By default, Open stops after the target page's Next, on pageCoexistence, with a 2016 target.
    ''' </summary>
    Function Open(Optional target As String = "Microsoft Exchange 2016", Optional lastPage As String = "pageCoexistence") As FormMigration
        Return CType(FromStart(New FormMigration(), target, lastPage), FormMigration)
    End Function

    ' The light wizard from its start to Source Selections (its page after the target's).
    Function OpenLight(Optional target As String = "Microsoft Exchange 2016") As FormMigrationLight
        Return CType(FromStart(New FormMigrationLight(), target, "pageSourceSelections"), FormMigrationLight)
    End Function

    Private Function FromStart(f As Form, target As String, lastPage As String) As Form
        ' Shown first so that the handlers run against a visible form.
        f.Show()
        ' The OK, Yes and Continue answerers only live through setup, so they cannot answer a
        ' prompt that the test itself raises later.
        Using ok As New DialogAnswerer("OK"), yes As New DialogAnswerer("Yes"), go As New DialogAnswerer("Continue")
            ' The first Next leaves Welcome for the platform page, where the source is always
            ' Exchange 2010.
            NextPage(f)
            Field(Of ComboBox)(f, "_cboSourceExchangeVersion").SelectedItem = "Microsoft Exchange 2010"
            Dim targets = Field(Of ComboBox)(f, "_cbotargetExchangeVersion")
            ' The light wizard's choice of Office 365 checks for the Windows WinRM service, which Mono's ServiceController can't list (NotImplementedException).
            If TypeOf f Is FormMigrationLight AndAlso target.Contains("Office 365") Then targets.GetType.GetEvent("SelectedIndexChanged").RemoveEventHandler(targets, [Delegate].CreateDelegate(GetType(EventHandler), f, "cbotargetExchangeVersion_SelectedIndexChanged"))
            ' For the light wizard with an Office 365 target, the selection-changed handler has
            ' already been removed, so setting the item here skips its service check.
            targets.SelectedItem = target
            ' Each lastPage stop returns after that page's fields are filled but before its Next,
            ' so the test presses Next itself. For example, "pageSourceEnvironment" returns with
            ' the source AD and MAPI credentials filled in.
            If lastPage = "pagePlatformSelections" Then Return f
            NextPage(f)
            Creds(f, "credsSourceAD", "SOURCE", "dc1.source.local")
            Creds(f, "credsSourceMAPI", "SOURCE")
            If lastPage = "pageSourceEnvironment" Then Return f
            NextPage(f)
            ' An Office 365 target takes an account and password on its own selector. Any other
            ' target gets the AD and MAPI selectors for the TARGET domain.
            If target.Contains("Office 365") Then
                Dim o = Field(Of ADCredentialSelector)(f, "_credsTargetOffice365")
                o.Account = "administrator@tenant.local" : o.Password = "P@ssw0rd"
            Else
                Creds(f, "credsTargetAD", "TARGET", "dc1.target.local")
                Creds(f, "credsTargetMapi", "TARGET")
            End If
            If lastPage = "pageTargetEnvironment" Then Return f
            NextAsTargetDomainMember(f)
            ' The light wizard returns here because its next page is Source Selections. The full
            ' wizard returns here only for pageCoexistence. Any other lastPage, such as
            ' "pageSourceSelections", gets one more Next, from Coexistence to Source Selections.
            If lastPage = "pageCoexistence" OrElse TypeOf f Is FormMigrationLight Then Return f
            NextPage(f)
        End Using
        Return f
    End Function

    ' Beyond the licence count on Source Selections' Next: the page is brought up as the wizard's own move does.
    Sub MoveTo(f As Form, pageName As String)
        Dim tabs = Field(Of UltraTabControl)(f, "_UltraTab_Wizard")
        ' AllowTabChange is a private instance field. It is set to True only while the tab is
        ' selected and then set back to False, so the wizard's own buttons keep guarding later
        ' moves. If no tab has the given page name, First throws.
        Dim allow = f.GetType().GetField("AllowTabChange", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        allow.SetValue(f, True)
        tabs.SelectedTab = tabs.Tabs.Cast(Of UltraTab).First(Function(t) t.TabPage.Name = pageName)
        allow.SetValue(f, False)
    End Sub

    Function Pack(f As Form) As MigrationPackage
        ' The form's migrationPack field is the package whose selections the tests read and
        ' change.
        Return Field(Of MigrationPackage)(f, "migrationPack")
    End Function

    ' Does what a user does in the first dialog of the given kind that opens (fills it in, clicks), once.
    Function OnDialog(match As Func(Of Form, Boolean), act As Action(Of Form)) As IDisposable
        ' A WinForms timer ticks on the UI thread, so it runs only while messages are pumped, for
        ' example inside a modal dialog's loop or during DoEvents.
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               ' Takes the first visible open form that passes match. When there
                               ' is none, the tick returns and the timer keeps polling every 200
                               ' ms.
                               Dim d = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.Visible AndAlso match(x))
                               If d Is Nothing Then Return
                               ' The timer is stopped before act runs, so act runs once even if it
                               ' opens another dialog or pumps messages. Disposing the returned
                               ' timer ends the polling when no dialog ever appeared.
                               t.Stop()
                               act(d)
                           End Sub
        t.Start()
        Return t
    End Function

    ' A file dialog answered with a path typed into its name box.
    Function OnFileDialog(path As String) As IDisposable
        ' The file dialog is found by its type name. Its name box is the first plain ComboBox in
        ' DropDown style; the exact type check excludes derived combo boxes. The Open or Save
        ' button is matched with its "&" mnemonic removed.
        Return OnDialog(Function(d) d.GetType().Name = "DialogForm",
                        Sub(d)
                            All(d).OfType(Of ComboBox).First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = path
                            All(d).OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "Open" OrElse b.Text.Replace("&", "") = "Save").PerformClick()
                        End Sub)
    End Function

    ' Source selections from a TAB file (display name, DN) through the page's Import button.
    Sub Import(f As Form, ParamArray names() As String)
        ' GetTempFileName creates an empty file, and adding .TAB gives a new path beside it. The
        ' file holds a header row, then one row per name N: N, a tab, then
        ' "CN=N,OU=Staff,DC=source,DC=local".
        Dim tab = Path.GetTempFileName() & ".TAB"
        File.WriteAllLines(tab, {"DISPLAYNAME" & vbTab & "DISTINGUISHEDNAME"}.Concat(names.Select(Function(n) n & vbTab & "CN=" & n & ",OU=Staff,DC=source,DC=local")))
        ' One watcher types the TAB path into the file dialog. The other waits for the import bar
        ' that carries the completed title and closes it through its butPause handler. Both
        ' watchers live only for the import click.
        Using fd = OnFileDialog(tab), done = OnDialog(Function(d) TypeOf d Is FormImportUserBar AndAlso d.Text = "Importing from TAB completed", Sub(d) Invoke(d, "butPause_Click", Nothing, EventArgs.Empty))
            Invoke(f, "butImportSourceObjectsFromCVS_Click", Nothing, EventArgs.Empty)
        End Using
    End Sub

    Function Selected(f As FormMigration) As String()
        ' The sam account names are sorted, so a comparison does not depend on the order of the
        ' selections.
        Return Pack(f).MigrationSelections.Cast(Of MigrationSelection).Select(Function(m) m.SourceRecipient.SamAccountName).OrderBy(Function(n) n).ToArray
    End Function

    Function ListView(f As FormMigration, name As String) As Infragistics.Win.UltraWinListView.UltraListView
        Return Field(Of Infragistics.Win.UltraWinListView.UltraListView)(f, "_" & name)
    End Function

    Sub SelectRows(lv As Infragistics.Win.UltraWinListView.UltraListView, ParamArray names() As String)
        ' Clearing first leaves only the named rows selected. Rows are matched by the display name
        ' of the MigrationSelection in their Tag. A row whose Tag is not a MigrationSelection
        ' makes CType throw.
        lv.SelectedItems.Clear()
        For Each i As Infragistics.Win.UltraWinListView.UltraListViewItem In lv.Items
            If names.Contains(CType(i.Tag, MigrationSelection).SourceRecipient.DisplayName) Then lv.SelectedItems.Add(i)
        Next
    End Sub

    Sub WaitFor(done As Func(Of Boolean))
        ' Polls up to 100 times, 50 ms apart (about 5 s), and pumps messages each round. On
        ' timeout it returns without failing, so a caller must assert afterwards if it needs the
        ' result.
        For i = 1 To 100
            If done() Then Return
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Next
    End Sub

    Function All(c As Control) As IEnumerable(Of Control)
        ' Lists each child control followed by all of its descendants, depth first, at every
        ' level.
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(All(x)))
    End Function
End Module

Public Class WizardSetupTests
    ' The Licensing group shows the count the wizard read at start (the licence stand-in refuses every licence).
    <Fact>
    Sub TheLicensingGroupShowsTheLicenceCount()
        Using f As New FormMigration
            SetField(f, "_PromptFormClose", False)
            f.Show()
            ' The licensing group's licencecount item text must appear among the LinkLabels that
            ' the explorer bar holds as controls.
            Dim item = Field(Of Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar)(f, "_UltraBar_MigSteps").Groups("licensing").Items("licensecount")
            Assert.Contains(item.Text, Field(Of Control)(f, "_UltraBar_MigSteps").Controls.OfType(Of LinkLabel).Select(Function(l) l.Text))
        End Using
    End Sub

    ' Source RPC-over-HTTP settings whose password holds a "|" open again for a change.
    <Fact>
    Sub RohSettingsWithABarInThePasswordOpenAgain()
        Using f As New FormMigration
            SetField(f, "_PromptFormClose", False)
            f.Show()
            ' The first dialog is filled with a proxy, shared access, a user and a password
            ' containing "|", then confirmed with OK.
            Using OnDialog(Function(d) TypeOf d Is frmROHSettings, Sub(d)
                                                                      Field(Of Control)(d, "_txtProxyServer").Text = "mail.source.local"
                                                                      Field(Of RadioButton)(d, "_optSharedAccess").Checked = True
                                                                      Field(Of Control)(d, "_txtUsername").Text = "SOURCE\Administrator"
                                                                      Field(Of Control)(d, "_txtPassword").Text = "P@ss|w0rd"
                                                                      Field(Of Button)(d, "_btnOK").PerformClick()
                                                                  End Sub)
                Invoke(f, "btnConfigureROHSource_Click", Nothing, EventArgs.Empty)
            End Using
            Dim proxy = ""
            ' The second opening of the same dialog reads back the proxy box and cancels, so the
            ' saved settings stay unchanged. The value is captured in a local and checked after
            ' the watcher is disposed.
            Using OnDialog(Function(d) TypeOf d Is frmROHSettings, Sub(d)
                                                                      proxy = Field(Of Control)(d, "_txtProxyServer").Text
                                                                      Field(Of Button)(d, "_btnCancel").PerformClick()
                                                                  End Sub)
                Invoke(f, "btnConfigureROHSource_Click", Nothing, EventArgs.Empty)
            End Using
            Assert.Equal("mail.source.local", proxy)
        End Using
    End Sub

    <Fact>
    Sub PlatformChoiceSetsTheMigrationTypeAndTheTargetCredentialTabs()
        ' The "pagePlatformSelections" stop returns right after Office 365 is chosen. This test's
        ' own Next therefore sets the migration type, the mode label, and the single Office 365
        ' credentials tab.
        Using f = Open("Microsoft Office 365", "pagePlatformSelections")
            NextPage(f)
            Assert.Equal("pageSourceEnvironment", Page(f))
            Assert.True(Pack(f).IsOffice365BasedTarget)
            Assert.Equal("Migration type: [Exchange2010 to Office365]", Field(Of Control)(f, "_lblMode").Text)
            Assert.Equal({"pageCredsTargetOffice365"}, Field(Of TabControl)(f, "_tabsTargetCreds").TabPages.Cast(Of TabPage).Select(Function(p) p.Name))
        End Using
    End Sub

    <Fact>
    Sub AWrongSourcePasswordIsReportedAndKeepsThePage()
        Using f = Open(lastPage:="pageSourceEnvironment"), d As New DialogAnswerer("OK")
            ' Creds returns the selector, so the password can be replaced after the normal fill.
            ' The OK answerer records the DC failure message, and the page does not move.
            Creds(f, "credsSourceAD", "SOURCE", "dc1.source.local").Password = "wrong"
            NextPage(f)
            Assert.Equal("pageSourceEnvironment", Page(f))
            Assert.Contains("DC failed checks: The domain controller failed the validation checks.", d.Seen)
        End Using
    End Sub

    Private Shared Function Find(dc As String, domain As String, filter As String) As SearchResult
        ' Binds at the domain root of dc1.<dc>.local and returns the first entry that passes the
        ' filter, or Nothing.
        Dim root = Ellerix.CommonClasses.LDAP.Common.GetAdObject("LDAP://dc1." & dc & ".local/DC=" & dc & ",DC=local", domain, "Administrator", "P@ssw0rd")
        Return New DirectorySearcher(root, filter).FindOne()
    End Function

    <Fact>
    Sub SourceCredentialsAreCheckedAgainstTheSourceForestAndItsSystemMailboxIsMade()
        Using f = Open(lastPage:="pageSourceEnvironment")
            NextPage(f)
            Assert.Equal("pageTargetEnvironment", Page(f))
            Assert.Equal("dc1.source.local", Pack(f).SourceEnvironment.DomainController.DomainControllerName)
            ' The cn filter ends in "*", so any system mailbox name with that prefix counts.
            Assert.NotNull(Find("source", "SOURCE", "(cn=Ellerix2010SystemMailbox*)"))
        End Using
    End Sub

    <Fact>
    Sub OnPremisesTargetCredentialsRecordThisHostAndFindTheExchangeServer()
        Using f = Open(lastPage:="pageTargetEnvironment"), go As New DialogAnswerer("Continue")
            NextAsTargetDomainMember(f)
            Assert.Equal("pageCoexistence", Page(f))
            Assert.Equal("EX1", Pack(f).TargetEnvironment.DomainController.Exchange2010OrHigher_PowerShellRemoteHost.ServerName)
            ' The storage group is found by its cn. Its DN must lie under this machine's computer
            ' object in Users, compared case-insensitively. That object is the one
            ' NextAsTargetDomainMember makes sure exists.
            Dim host = Find("target", "TARGET", "(&(objectClass=msExchStorageGroup)(cn=Mailbox Migration Manager))")
            Assert.Contains("CN=" & Environment.MachineName & ",CN=Users", CStr(host.Properties("distinguishedName")(0)), StringComparison.OrdinalIgnoreCase)
        End Using
    End Sub

    <Fact>
    Sub CoexistenceWithBackupObjectsTakesTheForwardingNamespace()
        Using f = Open(), answer = OnDialog(Function(d) TypeOf d Is FormContactOptions,
                                            Sub(d)
                                                ' In the contact options dialog, the second naming
                                                ' option is chosen and a namespace is typed before
                                                ' Done. These must come back as SourceAlias and
                                                ' SmtpNamespace.
                                                Dim c = Field(Of ContactsOptionCtl)(d, "_ContactsControl")
                                                Field(Of Infragistics.Win.UltraWinEditors.UltraOptionSet)(c, "_rdoListNamingOptions").CheckedIndex = 1
                                                Field(Of Control)(c, "_txttargetNamespace").Text = "@target.local"
                                                Field(Of Button)(c, "_cmdDOne").PerformClick()
                                            End Sub)
            ' Index 1 on the coexistence options and index 0 on the mode are set before the
            ' advanced button opens the dialog that the watcher answers.
            Field(Of Infragistics.Win.UltraWinEditors.UltraOptionSet)(f, "_rdoCoexistoptions").CheckedIndex = 1
            Field(Of Infragistics.Win.UltraWinEditors.UltraOptionSet)(f, "_rdoCoexistenceMode").CheckedIndex = 0
            Field(Of Button)(f, "_butAdvancedOptions_CRs").PerformClick()
            NextPage(f)
            Assert.Equal("pageSourceSelections", Page(f))
            With Pack(f).UISettings.UICOExistenceSettings
                Assert.True(.IsCoexistence)
                Assert.Equal("@target.local", .ContactCreationOptions.SmtpNamespaceOption.SmtpNamespace)
                Assert.True(.ContactCreationOptions.SmtpNamespaceOption.SourceAlias)
            End With
        End Using
    End Sub
End Class

' The Office 365 target signs in through the PowerShell proxy (started beside the tests, as a program starts it).
Public Class WizardOffice365TargetTests
    Implements IClassFixture(Of ProxyFixture)
    ''' <summary>
    ''' Taking the fixture makes xUnit create one ProxyFixture for the class. The constructor keeps
    ''' no reference to it.
    ''' </summary>
    Public Sub New(p As ProxyFixture)
    End Sub

    <Fact>
    Sub TheTenantIsConfirmedAndItsDomainsRead()
        Using f = Open("Microsoft Office 365", "pageTargetEnvironment"), yes As New DialogAnswerer("Yes")
            NextPage(f)
            Assert.Equal("pageCoexistence", Page(f))
            ' The Yes answerer records the confirmation text, which must carry the tenant's
            ' organisation name.
            Assert.Contains(yes.Seen, Function(s) s.StartsWith("Confirm Office 365 connection:") AndAlso s.Contains("Tenant Org"))
            Assert.Contains("tenant.local", Field(Of IEnumerable)(f, "_office365Domains").Cast(Of Ellerix.MSOL.MSOLDomain).Select(Function(m) m.Name))
            ' The wizard's process ends with its window; here the proxy outlives it, so its exit event is let go.
            GetType(FormMigration).GetProperty("Ellerix365Proxy", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(f, Nothing)
        End Using
    End Sub
End Class

' Source Selections (page 5). Its Next stops at the licence count (the licence stand-in refuses every licence).
Public Class WizardSourceSelectionsTests
    <Fact>
    Sub ATabFileImportsItsUsers()
        Using f = Open(lastPage:="pageSourceSelections")
            Import(f, "Alice Able", "Bob Baker")
            ' Each TAB row becomes a selection whose sam name is read from the source directory.
            Assert.Equal({"alice", "bob"}, Selected(f))
            Assert.Equal(2, ListView(f, "lstvSourceSelectionsLV").Items.Count)
            Assert.True(Field(Of Button)(f, "_btnNext").Enabled)
        End Using
    End Sub

    ' A user whose publicDelegates holds several values keeps each as a delegate of its own.
    <Fact>
    Sub ATabImportKeepsEachOfAUsersDelegates()
        ' Written to the source user before the wizard opens, so the import reads both values.
        ' They are compared sorted.
        Dim delegates = {"CN=Bob Baker,OU=Staff,DC=source,DC=local", "CN=Carol Cole,OU=Staff,DC=source,DC=local"}
        Dim alice = Ellerix.CommonClasses.LDAP.Common.GetAdObject("LDAP://dc1.source.local/CN=Alice Able,OU=Staff,DC=source,DC=local", "SOURCE", "Administrator", "P@ssw0rd")
        alice.Properties("publicDelegates").Value = delegates
        alice.CommitChanges()
        Using f = Open(lastPage:="pageSourceSelections")
            Import(f, "Alice Able")
            Assert.Equal(delegates, Pack(f).MigrationSelections.Cast(Of MigrationSelection).Single.SourceRecipient.Delegates.Cast(Of String).OrderBy(Function(d) d))
        End Using
    End Sub

    <Fact>
    Sub ATabFileWithoutItsHeaderRowIsRefusedAndTheWizardStaysUsable()
        Dim tab = Path.GetTempFileName() & ".TAB"
        ' The file has only a data row and no DISPLAYNAME header.
        File.WriteAllLines(tab, {"Alice Able" & vbTab & "CN=Alice Able,OU=Staff,DC=source,DC=local"})
        Using f = Open(lastPage:="pageSourceSelections"), fd = OnFileDialog(tab), ok As New DialogAnswerer("OK")
            Invoke(f, "butImportSourceObjectsFromCVS_Click", Nothing, EventArgs.Empty)
            Assert.Contains(ok.Seen, Function(m) m.StartsWith("Import file error:"))
            ' After the import error, the form must still be enabled.
            Assert.True(f.Enabled)
        End Using
    End Sub

    <Fact>
    Sub SavedSelectionsLoadIntoANewWizard()
        ' The first wizard saves to the file and is disposed before a second wizard loads it,
        ' answering Yes to its prompt.
        Dim pmsm = Path.GetTempFileName() & ".PMSM"
        Using f = Open(lastPage:="pageSourceSelections")
            Import(f, "Carol Cole")
            Using fd = OnFileDialog(pmsm)
                Invoke(f, "CmdSaveSourceAndTargetSelections_Click", Nothing, EventArgs.Empty)
            End Using
        End Using
        Using f = Open(lastPage:="pageSourceSelections"), fd = OnFileDialog(pmsm), yes As New DialogAnswerer("Yes")
            Invoke(f, "CmdLoadSourceObjectsFromSavedSelections_Click", Nothing, EventArgs.Empty)
            Assert.Equal({"carol"}, Selected(f))
        End Using
    End Sub

    ' A selections file holding a type the wizard never writes there (a Uri as a selection's tag) is an invalid PMSM file.
    <Fact>
    Sub ASelectionsFileWithAnUnexpectedTypeIsRefused()
        Using f = Open(lastPage:="pageSourceSelections"), fd = OnFileDialog(ForeignSelections()), ok As New DialogAnswerer("OK"), yes As New DialogAnswerer("Yes")
            Invoke(f, "CmdLoadSourceObjectsFromSavedSelections_Click", Nothing, EventArgs.Empty)
            Assert.Contains(ok.Seen, Function(m) m.StartsWith("Invalid PMSM file"))
            Assert.Empty(Selected(f))
        End Using
    End Sub

    ''' <summary>
    ''' Serializes a MigrationSelections holding one selection whose Tag is a Uri. Both wizards'
    ''' load tests use this file.
    ''' </summary>
    Friend Shared Function ForeignSelections() As String
        Dim pmsm = Path.GetTempFileName() & ".PMSM"
        Using fs = File.Create(pmsm)
            Call New Runtime.Serialization.Formatters.Binary.BinaryFormatter().Serialize(fs, New MigrationSelections From {New MigrationSelection With {.Tag = New Uri("http://example.invalid/")}})
        End Using
        Return pmsm
    End Function

    <Fact>
    Sub RemoveSelectedDropsOnlyTheChosenUsers()
        Using f = Open(lastPage:="pageSourceSelections")
            Import(f, "Alice Able", "Bob Baker")
            SelectRows(ListView(f, "lstvSourceSelectionsLV"), "Alice Able")
            Invoke(f, "butRemoveSelected_Click", Nothing, EventArgs.Empty)
            Assert.Equal({"bob"}, Selected(f))
        End Using
    End Sub

    <Fact>
    Sub ToggleVipMarksTheChosenUser()
        Using f = Open(lastPage:="pageSourceSelections")
            Import(f, "Alice Able", "Bob Baker")
            SelectRows(ListView(f, "lstvSourceSelectionsLV"), "Bob Baker")
            Invoke(f, "BtnMarkASVIP_Click", Nothing, EventArgs.Empty)
            ' Only the selected row is marked, so exactly one sam name appears among the VIP
            ' users.
            Assert.Equal({"bob"}, Pack(f).MigrationSelections.Cast(Of MigrationSelection).Where(Function(m) m.SourceRecipient.ISVIPUser).Select(Function(m) m.SourceRecipient.SamAccountName))
        End Using
    End Sub

    <Fact>
    Sub NextStopsForWantOfALicence()
        Using f = Open(lastPage:="pageSourceSelections"), ok As New DialogAnswerer("OK")
            Import(f, "Alice Able")
            NextPage(f)
            Assert.Equal("pageSourceSelections", Page(f))
            ' With one selection, Next shows the licence message and stays on Source Selections.
            Assert.Contains(ok.Seen, Function(m) m.StartsWith("Not Enough Licenses!:"))
        End Using
    End Sub
End Class

' Target Matching (page 6), brought up behind the licence stop as the wizard's own move does.
Public Class WizardTargetMatchingTests
    Private Shared Function Matching(ParamArray names() As String) As FormMigration
        ' The page is reached through MoveTo because Next would stop at the licence count. The
        ' caller owns the returned form and disposes it.
        Dim f = Open(lastPage:="pageSourceSelections")
        Import(f, names)
        MoveTo(f, "pageTargetMatching")
        Return f
    End Function

    Private Shared Function TargetOf(f As FormMigration, sam As String) As String
        Dim m = Pack(f).MigrationSelections.Cast(Of MigrationSelection).First(Function(s) s.SourceRecipient.SamAccountName = sam)
        ' Returns the target DN only for a matched selection, and Nothing otherwise. An unknown
        ' sam name makes First throw.
        Return If(m.Matched, m.TargetRecipient.TargetDN, Nothing)
    End Function

    <Fact>
    Sub AutoMatchFindsTheTargetUsers()
        Using f = Matching("Alice Able", "Bob Baker"), close As New DialogAnswerer("Close")
            Invoke(f, "btnAutoMatch_Click", Nothing, EventArgs.Empty)
            ' The DN is compared case-insensitively.
            Assert.Equal("CN=Alice Able,OU=Staff,DC=target,DC=local", TargetOf(f, "alice"), ignoreCase:=True)
        End Using
    End Sub

    <Fact>
    Sub UnmatchSelectedFreesOnlyTheChosenUser()
        Using f = Matching("Alice Able", "Bob Baker"), close As New DialogAnswerer("Close")
            Invoke(f, "btnAutoMatch_Click", Nothing, EventArgs.Empty)
            SelectRows(ListView(f, "lstvMatchedRecipientsLV"), "Alice Able")
            Invoke(f, "btnUnmatchSelected_Click", Nothing, EventArgs.Empty)
            Assert.Null(TargetOf(f, "alice"))
            Assert.NotNull(TargetOf(f, "bob"))
        End Using
    End Sub

    <Fact>
    Sub ExportUnmatchedWritesTheUnmatchedToATabFile()
        Dim tab = Path.GetTempFileName() & ".TAB"
        Using f = Matching("Carol Cole"), close As New DialogAnswerer("Close")
            Invoke(f, "btnAutoMatch_Click", Nothing, EventArgs.Empty)
            SelectRows(ListView(f, "lstvMatchedRecipientsLV"), "Carol Cole")
            ' Unmatching the only matched user leaves the TAB export with one row.
            Invoke(f, "btnUnmatchSelected_Click", Nothing, EventArgs.Empty)
            Using fd = OnFileDialog(tab)
                Invoke(f, "butExportUnmatched_Click", Nothing, EventArgs.Empty)
            End Using
        End Using
        ' The export quotes each field of a data row but leaves the header row unquoted.
        Assert.Equal({"DISPLAYNAME" & vbTab & "DISTINGUISHEDNAME", """Carol Cole""" & vbTab & """CN=Carol Cole,OU=Staff,DC=source,DC=local"""}, File.ReadAllLines(tab))
    End Sub
End Class

' The light wizard (FormMigrationLight): its shared Back/Next bar lies on the page, and Next leaves Welcome.
Public Class WizardLightTests
    <Fact>
    Sub TheNextBarIsOnThePageAndNextMovesOn()
        Using f As New FormMigrationLight()
            f.Show()
            Dim tabs = Field(Of UltraTabControl)(f, "_UltraTab_Wizard"), bar = Field(Of Control)(f, "_UltraGroupBox11")
            ' The bar's bounds, which are relative to its parent, must fall inside the selected
            ' page's client rectangle.
            Assert.True(tabs.SelectedTab.TabPage.ClientRectangle.Contains(bar.Bounds))
            Using ok As New DialogAnswerer("OK")
                NextPage(f)
            End Using
            Assert.Equal("pagePlatformSelections", Page(f))
        End Using
    End Sub

    ' Target Environment passes (the app settings it reads as Boolean), and a mailbox matched to a mailbox-enabled target passes Target Matching into the batch.
    <Fact>
    Sub TheTargetPagePassesAndAMatchedMailboxIsWrittenToABatch()
        Using f = OpenLight(), ok As New DialogAnswerer("OK"), go As New DialogAnswerer("Continue"), close As New DialogAnswerer("Close")
            Assert.Equal("pageSourceSelections", Page(f))
            Import(f, "Alice Able")
            MoveTo(f, "pageTargetMatching")
            Invoke(f, "btnAutoMatch_Click", Nothing, EventArgs.Empty)
            ' From Target Matching, this Next goes straight to pageMailDataOptions.
            NextPage(f)
            Assert.Equal("pageMailDataOptions", Page(f))
            ' Writes a batch directly to a fresh folder. Its single .mp holds the matched pair of
            ' source sam name and target DN.
            Dim batch = CStr(Invoke(f, "DoExtraction", Pack(f), Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString), True, False))
            Dim sel = CType(MigrationPackage.LoadFromFile(Directory.GetFiles(batch, "*.mp").Single).MigrationSelections.Cast(Of MigrationSelection).Single, MigrationSelection)
            Assert.Equal({"alice", "CN=Alice Able,OU=Staff,DC=target,DC=local"}, {sel.SourceRecipient.SamAccountName, sel.TargetRecipient.TargetDN})
        End Using
    End Sub

    ' Grouping Source Selections by Manager puts each user under a group keyed by the user's own manager.
    <Fact>
    Sub GroupingSelectionsByManagerKeysEachGroupByItsManager()
        ' Each pair is a user's display name and the DN of that user's manager.
        Dim managers = {({"Alice Able", "CN=Carol Cole,OU=Staff,DC=source,DC=local"}), ({"Bob Baker", "CN=Dan Dunn,OU=Staff,DC=source,DC=local"})}
        ' The managers are written to the source before the import. Finally clears them even when
        ' an assertion fails.
        SetManagers(managers, True)
        Try
            Using f = OpenLight()
                Import(f, "Alice Able", "Bob Baker")
                Dim groupBy = Field(Of ComboBox)(f, "_cboGroupRecipSelectionsBy")
                ' The group-by item is chosen by its ToString text.
                groupBy.SelectedItem = groupBy.Items.Cast(Of Object).First(Function(i) i.ToString = "Manager")
                Dim items = Field(Of Infragistics.Win.UltraWinListView.UltraListView)(f, "_lstvSourceSelectionsLV").Items.Cast(Of Infragistics.Win.UltraWinListView.UltraListViewItem)
                For Each m In managers
                    ' Each row's group key is compared with its own manager's DN,
                    ' case-insensitively.
                    Assert.Equal(m(1), items.Single(Function(i) i.Text = m(0)).Group.Key, ignoreCase:=True)
                Next
            End Using
        Finally
            SetManagers(managers, False)
        End Try
    End Sub

    Private Shared Sub SetManagers(managers As String()(), assign As Boolean)
        For Each m In managers
            Using u = Ellerix.CommonClasses.LDAP.Common.GetAdObject("LDAP://dc1.source.local/CN=" & m(0) & ",OU=Staff,DC=source,DC=local", "SOURCE", "Administrator", "P@ssw0rd")
                ' With assign set, the manager is written; otherwise the attribute is cleared.
                ' Either way the change is committed.
                If assign Then u.Properties("manager").Value = m(1) Else u.Properties("manager").Clear()
                u.CommitChanges()
            End Using
        Next
    End Sub

    ' Saved selections load into a new light wizard; a file holding a type the wizard never writes there is an invalid PMSM file.
    <Fact>
    Sub SavedSelectionsLoadAndAFileWithAnUnexpectedTypeIsRefused()
        Dim pmsm = Path.GetTempFileName() & ".PMSM"
        Using f = OpenLight()
            Import(f, "Carol Cole")
            Using fd = OnFileDialog(pmsm)
                Invoke(f, "CmdSaveSourceAndTargetSelections_Click", Nothing, EventArgs.Empty)
            End Using
        End Using
        Using f = OpenLight(), ok As New DialogAnswerer("OK"), yes As New DialogAnswerer("Yes")
            ' The foreign file is loaded first and refused, then the saved file is loaded. Only
            ' carol ends up selected.
            For Each file In {WizardSourceSelectionsTests.ForeignSelections(), pmsm}
                Using fd = OnFileDialog(file)
                    Invoke(f, "CmdLoadSourceObjectsFromSavedSelections_Click", Nothing, EventArgs.Empty)
                End Using
            Next
            Assert.Contains(ok.Seen, Function(m) m.StartsWith("Invalid PMSM file"))
            Assert.Equal({"carol"}, Pack(f).MigrationSelections.Cast(Of MigrationSelection).Select(Function(m) m.SourceRecipient.SamAccountName))
        End Using
    End Sub

    ' Migration Options' pre-batch script: a script file whose name has no extension is taken, and a shell script gets
    ' its engine.
    <Fact>
    Sub APreBatchScriptWithoutAnExtensionIsTaken()
        Dim script = Path.Combine(Path.GetTempPath, "prebatch" & Guid.NewGuid.ToString("N"))
        ' An empty file with no extension is enough for the picker to take it.
        File.WriteAllText(script, "")
        Using f As New FormMigrationLight(), fd = OnFileDialog(script)
            f.Show()
            Invoke(f, "butprebatchscriptfile_Click", Nothing, EventArgs.Empty)
            ' The script option holds the exact path that was picked.
            Assert.Equal(script, Field(Of EllerixOptionsSet)(f, "_txtprebatchscriptScriptFile").OptionValue)
        End Using
        ' Renamed to .cmd, the same file is picked again, and the engine becomes /bin/sh.
        File.Move(script, script & ".cmd")
        Using f As New FormMigrationLight(), fd = OnFileDialog(script & ".cmd"), ok As New DialogAnswerer("OK")
            f.Show()
            Invoke(f, "butprebatchscriptfile_Click", Nothing, EventArgs.Empty)
            Assert.Equal("/bin/sh", Field(Of EllerixOptionsSet)(f, "_txtprebatchscriptEngine").OptionValue)
        End Using
        File.Delete(script & ".cmd")
    End Sub
End Class

' The light wizard with an Office 365 target: a TAB-imported on-premises source gets its source system mailbox.
Public Class WizardLightOffice365TargetTests
    Implements IClassFixture(Of ProxyFixture)
    Public Sub New(p As ProxyFixture)
    End Sub

    <Fact>
    Sub ATabImportFindsTheSourceSystemMailbox()
        Using f = OpenLight("Microsoft Office 365")
            Assert.Equal("pageSourceSelections", Page(f))
            Import(f, "Alice Able")
            Dim s = Pack(f).MigrationSelections.Cast(Of MigrationSelection).Single.SourceRecipient
            ' The source system mailbox DN found for the imported user is kept under the
            ' SourceSysMbxDN property.
            Assert.Equal("/o=SourceOrg/ou=Exchange Administrative Group (FYDIBOHF23SPDLT)/cn=Recipients/cn=SystemMailbox{ac42ff6e-5569-4d00-9366-a980bac66ada}", s.AdditionalProperties("SourceSysMbxDN"))
            ' The proxy property is set to Nothing before the form is disposed, so the proxy's
            ' exit event is released.
            GetType(FormMigrationLight).GetProperty("Ellerix365Proxy", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(f, Nothing)
        End Using
    End Sub
End Class
