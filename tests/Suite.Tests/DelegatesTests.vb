Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports Ellerix.CommonClasses.Exchange.Migration
Imports Ellerix.CommonClasses.LDAP
Imports Ellerix.ExchangeDelegatesProcessor
Imports Ellerix.ExchangeDelegatesProcessor.Ellerix.CommonClasses.Exchange.Migration
Imports Mapi.NET
Imports Xunit

' Adds and removes test entries in the directory stand-in with the OpenLDAP tools, bound as the domain's Administrator.
Friend Module Ldif
    Private Sub Run(tool As String, host As String, domain As String, args As String, input As String)
        Dim p = Process.Start(New ProcessStartInfo(tool, $"-x -H ldap://{host} -D ""CN=Administrator,CN=Users,{domain}"" -w P@ssw0rd {args}") With {.UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True, .RedirectStandardError = True})
        p.StandardInput.Write(input)
        p.StandardInput.Close()
        p.StandardOutput.ReadToEnd()
        Dim err = p.StandardError.ReadToEnd()
        p.WaitForExit()
        If p.ExitCode <> 0 AndAlso p.ExitCode <> 32 Then Throw New InvalidOperationException(tool & ": " & err)
    End Sub

    Sub Add(host As String, domain As String, text As String)
        Run("ldapadd", host, domain, "", text.Replace(vbCrLf, vbLf))
    End Sub

    Sub DeleteTree(host As String, domain As String, dn As String)
        Run("ldapdelete", host, domain, $"-r ""{dn}""", "")
    End Sub
End Module

' 020: the delegates processor resolves the folder delegates the engine left in the target stores.
Public Class DelegatesTests
    Implements IDisposable
    Const Domain = "DC=target,DC=local", Ou = "OU=DelegatesTest," & Domain
    Const Tgt = "/o=TargetOrg/ou=Exchange Administrative Group (FYDIBOHF23SPDLT)"
    Const Src = "/o=SourceOrg/ou=Exchange Administrative Group (FYDIBOHF23SPDLT)/cn=Recipients/cn="
    ' Each case keeps its mail stores in a folder of its own.
    ReadOnly Stores As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "dlg-" & Guid.NewGuid().ToString("N"))).FullName
    ReadOnly OldStores As String = Environment.GetEnvironmentVariable("MAPI_STORES_ROOT")

    Sub New()
        Environment.SetEnvironmentVariable("MAPI_STORES_ROOT", Stores)
    End Sub

    Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("MAPI_STORES_ROOT", OldStores)
        Directory.Delete(Stores, True)
    End Sub

    Private Shared Function Mailbox(cn As String, nick As String, Optional extra As String = "") As String
        Return $"dn: CN={cn},{Ou}
objectClass: user
objectCategory: person
objectCategory: user
cn: {cn}
sAMAccountName: {nick}
displayName: {cn}
legacyExchangeDN: {Tgt}/cn=Recipients/cn={nick}
homeMDB: CN=DB01,CN=Databases,CN=Exchange Administrative Group (FYDIBOHF23SPDLT),CN=Administrative Groups,CN=TargetOrg,CN=Microsoft Exchange,CN=Services,CN=Configuration,{Domain}
msExchHomeServerName: {Tgt}/cn=Configuration/cn=Servers/cn=EX1
proxyAddresses: SMTP:{nick}@target.local
proxyAddresses: X500:{Src}{nick}
{extra}

"
    End Function

    Private Shared Function OpenStore(nick As String) As Store
        Dim p = Profiles.Profiles.GetOrCreateProfile("test " & nick)
        p.AddExchangeMailbox("EX1", Tgt & "/cn=Configuration/cn=Servers/cn=EX1", Tgt & "/cn=Recipients/cn=" & nick, Nothing)
        Dim s = p.CreateSession()
        s.Logon(0)
        Return s.OpenExchangeMailbox(Tgt & "/cn=Recipients/cn=" & nick, "EX1", 0, 0, True)
    End Function

    ' Two mailboxes marked HASDELEG, whose calendar/inbox carry delegates from the source: one resolves in each,
    ' "zed" has no target object and "shared" is carried by two; the second is also marked for send-on-behalf.
    <Fact>
    Sub APackagesMailboxesGetTheirDelegatesResolvedInTheTargetStores()
        Try
            Ldif.Add("127.0.0.3", Domain, $"dn: {Ou}
objectClass: organizationalUnit
ou: DelegatesTest

" & Mailbox("Dee One", "dlg1", "proxyAddresses: HASDELEG:TRUE@1") & Mailbox("Dee Two", "dlg2", $"proxyAddresses: HASDELEG:TRUE@2
proxyAddresses: HASSOBD:TRUE@3
otherMailbox: SOBD:{Src}dlg1") & Mailbox("Dee Shared", "dlgs", $"proxyAddresses: X500:{Src}shared") & $"dn: CN=Shared Group,{Ou}
objectClass: group
objectCategory: group
cn: Shared Group
legacyExchangeDN: {Tgt}/cn=Recipients/cn=sharedgroup
proxyAddresses: X500:{Src}shared
")
            For Each m In {({"dlg1", "Dee One", "calendar", "dlg2", "zed", "shared"}), ({"dlg2", "Dee Two", "inbox", "dlg1"})}
                Using st = OpenStore(m(0)), f = If(m(2) = "calendar", st.GetCalendarFolder(), st.GetInboxFolder())
                    Dim dc As New DelegateCacheManager(st)
                    dc.LoadCache()
                    dc.AddDelegates(f.EntryID, m.Skip(3).Select(Function(d) New DelegateCacheItem With {.OriginalDelegateID = Src & d, .Rights = 1275}).ToArray())
                    dc.SaveChanges()
                End Using
            Next

            Dim pkg = DelegateResolverInstructionPackage.GetInstructionString(New DelegateResolverInstructionPackage("LDAP://127.0.0.3/" & Ou, "TARGET", "Administrator", "P@ssw0rd"))
            Dim frm As New FrmDelegate With {.infopkg = DelegateResolverInstructionPackage.GetInstructionPackage(pkg)}
            Dim log = Field(Of TextBox)(frm, "txtLog")
            frm.Show()
            Dim until = Now.AddSeconds(60)
            While Not log.Text.Contains("Done.") AndAlso Now < until
                Application.DoEvents()
                Threading.Thread.Sleep(20)
            End While
            frm.Close()

            Using st = OpenStore("dlg1"), f = st.GetCalendarFolder()
                Assert.Equal({Tgt & "/cn=Recipients/cn=dlg2"}, f.IteratePermissions().Select(Function(a) a.X500).ToArray())
            End Using
            Using st = OpenStore("dlg2"), f = st.GetInboxFolder()
                Assert.Equal({Tgt & "/cn=Recipients/cn=dlg1"}, f.IteratePermissions().Select(Function(a) a.X500).ToArray())
            End Using
            Assert.Equal({"Dee One: " & (Src & "zed").ToLower()}, frm.Unresolvable.ToArray())
            Assert.Equal({"LDAP://127.0.0.3/CN=Dee Shared," & Ou, "LDAP://127.0.0.3/CN=Shared Group," & Ou}, frm.Ambiguous.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("windowsdn"))).OrderBy(Function(s) s).ToArray())
            Dim two = Common.GetAdObject("LDAP://127.0.0.3/CN=Dee Two," & Ou, "TARGET", "Administrator", "P@ssw0rd")
            Assert.Equal("CN=Dee One," & Ou, Common.GetStringProp(two, "publicDelegates"))
        Finally
            Ldif.DeleteTree("127.0.0.3", Domain, Ou)
            Dim logs = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "Migration Logs", "Production", "Delegates")
            If Directory.Exists(logs) Then Array.ForEach(Directory.GetFiles(logs, "Dee *"), AddressOf File.Delete)
        End Try
    End Sub

    ' A caller that cancels on the first error: a later logon is skipped and says so, rather than reporting the logon it skipped.
    <Fact>
    Sub ALogonAfterACancelIsNotReportedAsDone()
        Dim serverDN = Tgt & "/cn=Configuration/cn=Servers/cn=EX9"
        Dim dm As New DelegateMigration(serverDN, New List(Of String))
        AddHandler dm.OperationException, Sub(res, ByRef cancel) cancel = True
        Dim info As New DelegateMigration.MapiLogonInfo(serverDN & "/cn=Microsoft System Attendant", "EX9", serverDN)
        Assert.False(dm.Logon(info).Success)
        Assert.False(dm.Logon(info).Success)
    End Sub

    ' The start dialog saves the package its fields hold now, also when they were edited after an earlier save,
    ' with the root DN in the directory path.
    <Fact>
    Sub TheStartDialogSavesThePackageOfItsCurrentFields()
        Using frm As New frmMain, save As New DialogAnswerer("Save"), ok As New DialogAnswerer("OK")
            frm.Show()
            Dim sfd = Field(Of SaveFileDialog)(frm, "_SFD")
            ' A folder that stays: Mono's file dialogs reopen the last one, and fall back to a missing Desktop when it is gone.
            sfd.InitialDirectory = Path.GetTempPath()
            Dim saved = Function(dc As String, rootDN As String, domain As String)
                            Field(Of TextBox)(frm, "_txtDomainController").Text = dc
                            Field(Of TextBox)(frm, "_txtRootDN").Text = rootDN
                            Field(Of TextBox)(frm, "_txtDomainName").Text = domain
                            Field(Of Button)(frm, "_btnSaveInfo").PerformClick()
                            Dim pkg = DelegateResolverInstructionPackage.GetInstructionPackage(File.ReadAllText(sfd.FileName))
                            File.Delete(sfd.FileName)
                            Return pkg.RootDirectoryEntryPath & "|" & pkg.AuthDomainName
                        End Function
            Field(Of TextBox)(frm, "_txtUsername").Text = "Administrator"
            Field(Of TextBox)(frm, "_txtPassword").Text = "P@ssw0rd"
            Assert.Equal("LDAP://127.0.0.2|SOURCE", saved("127.0.0.2", "", "SOURCE"))
            Assert.Equal("LDAP://127.0.0.3/" & Ou & "|TARGET", saved("127.0.0.3", Ou, "TARGET"))
        End Using
    End Sub

    ' The processor's start-up takes a package from the command line and ends with exit code 1 when it does not
    ' parse; that path opens a message box first, so the reader it calls is checked here: text that is not Base64
    ' throws, and a serialized object of another type reads back as Nothing.
    <Fact>
    Sub APackageThatDoesNotParseIsRefused()
        Assert.Throws(Of FormatException)(Function() DelegateResolverInstructionPackage.GetInstructionPackage("not a package"))
        Using ms As New MemoryStream
            Call New BinaryFormatter().Serialize(ms, New List(Of String) From {"LDAP://127.0.0.3"})
            Assert.Null(DelegateResolverInstructionPackage.GetInstructionPackage(Convert.ToBase64String(ms.ToArray())))
        End Using
    End Sub
End Class
