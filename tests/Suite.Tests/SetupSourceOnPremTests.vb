Imports System.Security.AccessControl
Imports System.Security.Principal
Imports Ellerix
Imports Ellerix.CommonClasses.LDAP
Imports Ellerix.Components
Imports ComponentFactory.Krypton.Toolkit
Imports Microsoft.Win32
Imports Xunit

' The setup wizard's window as the setup page tests open it (each shows it), closed after each test.
Public MustInherit Class SetupWizardTest
    Implements IDisposable
    ''' <summary>
    ''' Each test gets its own wizard, and Dispose closes it.
    ''' </summary>
    Protected ReadOnly Wiz As New frmSetupAndConfig

    ''' <summary>
    ''' This is the header group's panel, where ShowPage puts each page.
    ''' </summary>
    Protected ReadOnly Property Panel As Control
        Get
            Return Field(Of KryptonHeaderGroup)(Wiz, "_grpMain").Panel
        End Get
    End Property

    Protected ReadOnly Property NextButton As ButtonSpecHeaderGroup
        Get
            Return Field(Of ButtonSpecHeaderGroup)(Wiz, "_btnNext")
        End Get
    End Property

    Sub Dispose() Implements IDisposable.Dispose
        Wiz.Close()
    End Sub
End Class

' 001 setup wizard: the source on-premises pages against the source directory stand-in, moved on by the wizard's Next.
Public Class SetupSourceOnPremTests
    Inherits SetupWizardTest
    ''' <summary>
    ''' An environment variable can point the tests at another directory server.
    ''' </summary>
    Shared ReadOnly Dc As String = If(Environment.GetEnvironmentVariable("ELLERIX_SOURCE_IP"), "127.0.0.2")
    Const Domain = "DC=source,DC=local", Org = "CN=SourceOrg,CN=Microsoft Exchange,CN=Services,CN=Configuration," & Domain
    ''' <summary>
    ''' Db01 is the mailbox database object whose security descriptor the MAPI test changes and
    ''' restores.
    ''' </summary>
    Const Db01 = "CN=DB01,CN=Databases,CN=Exchange Administrative Group (FYDIBOHF23SPDLT),CN=Administrative Groups," & Org

    Sub New()
        Wiz.Show()
    End Sub

    ' The source credentials page reads the environment the later pages use.
    Private Sub ReadSource()
        Dim sel = Field(Of ADCredentialSelector)(ctlPageTemplate.ShowPage(Of pageSourceOnPremEnvironmentCredentials)(Panel), "_credsOnPrem")
        sel.Server = Dc : sel.Account = "SOURCE\Administrator" : sel.Password = "P@ssw0rd"
        NextButton.PerformClick()
        Assert.IsType(Of pageSourceOnPremCacheLDAPAccount)(ctlPageTemplate.CurrentPage)
    End Sub

    Private Shared Function Entry(dn As String) As DirectoryServices.DirectoryEntry
        Return Common.GetAdObject($"LDAP://{Dc}/{dn}", "SOURCE", "Administrator", "P@ssw0rd")
    End Function

    <Fact>
    Sub TheSetupTypeOpensTheChosenPathAndPrevComesBackWithItsHeader()
        Dim page = ctlPageTemplate.ShowPage(Of pageSetupType)(Panel)
        Field(Of KryptonRadioButton)(page, "_optSourceOffice365").Checked = True
        NextButton.PerformClick()
        Assert.IsType(Of pageSourceOffice365_02_EnvironmentCredentials)(ctlPageTemplate.CurrentPage)
        Field(Of ButtonSpecHeaderGroup)(Wiz, "_btnPrev").PerformClick()
        Assert.Same(page, ctlPageTemplate.CurrentPage)
        Assert.Equal(page.PageHeader, Field(Of KryptonHeader)(Wiz, "_hdrMain").Values.Heading)
    End Sub

    <Fact>
    Sub SameForestGoesStraightToTheTargetCredentials()
        ' Ticking same-forest skips the remaining source pages and is recorded as SameForest.
        Dim page = ctlPageTemplate.ShowPage(Of pageSourceOnPremEnvironmentType)(Panel)
        Field(Of KryptonCheckBox)(page, "_chkSameForest").Checked = True
        NextButton.PerformClick()
        Assert.IsType(Of pageTargetOnPremEnvironmentCredentials)(ctlPageTemplate.CurrentPage)
        Assert.True(CBool(ctlPageTemplate.PageData("SameForest")))
    End Sub

    ' With no DC ticked Next stays; a ticked DC caches NETBIOS\account with its password for that DC.
    <Fact>
    Sub TheCachePageStoresTheAccountForTheTickedDc()
        ReadSource()
        Dim page = ctlPageTemplate.CurrentPage, grid = Field(Of DataGridView)(page, "_gridDCs")
        ' With no row ticked, the page refuses to move on.
        NextButton.PerformClick()
        Assert.Same(page, ctlPageTemplate.CurrentPage)
        grid.CurrentCell = grid.Rows(0).Cells(1)
        grid.Rows(0).Cells(0).Value = True
        Try
            NextButton.PerformClick()
            Assert.IsType(Of pageSourceOnPremCreateEllerixContainer)(ctlPageTemplate.CurrentPage)
            ' Single requires exactly one cached credential for the ticked DC's name in column 1.
            Dim cached = clsCredentials.Load.Single(Function(c) c.Server = CStr(grid.Rows(0).Cells(1).Value))
            Assert.Equal({"SOURCE\Administrator", "P@ssw0rd"}, {cached.Username, cached.Password})
        Finally
            ' The credential is removed again so the store ends as it began.
            Dim all = clsCredentials.Load
            all.RemoveAll(Function(c) c.Server = CStr(grid.Rows(0).Cells(1).Value))
            all.Save()
        End Try
    End Sub

    <Fact>
    Sub TheVersionsPageNeedsATickAndKeepsTheTickedVersions()
        ReadSource()
        Dim page = ctlPageTemplate.ShowPage(Of pageSourceOnPremExchangeVersions)(Panel)
        NextButton.PerformClick()
        Assert.Same(page, ctlPageTemplate.CurrentPage)
        Field(Of KryptonCheckBox)(page, "_chkExchange2010").Checked = True
        NextButton.PerformClick()
        Assert.IsType(Of pageSourceOnPremSetMAPIPermissions)(ctlPageTemplate.CurrentPage)
        ' Each ticked version is kept as its year in a set.
        Assert.Equal({2010}, CType(ctlPageTemplate.PageData("SourceExchangeVersions"), HashSet(Of Integer)))
    End Sub

    <Fact>
    Sub TheMapiPageGrantsReceiveAsOnTheDatabase()
        ' The descriptor is captured before any page runs so that Finally can restore it exactly.
        Dim sdBefore = Entry(Db01).Properties("nTSecurityDescriptor").Value
        ReadSource()
        Field(Of KryptonCheckBox)(ctlPageTemplate.ShowPage(Of pageSourceOnPremExchangeVersions)(Panel), "_chkExchange2010").Checked = True
        NextButton.PerformClick()
        Field(Of KryptonTextBox)(ctlPageTemplate.CurrentPage, "_txtMapiAccount").Text = "dan"
        Try
            NextButton.PerformClick()
            Assert.IsType(Of pageSourceOnPremThrotllingPolicy)(ctlPageTemplate.CurrentPage)
            ' Dan's SID comes from his objectSid bytes. Offset 0 is the start of the array.
            Dim dan As New SecurityIdentifier(CType(Entry("CN=Dan Dunn,OU=Staff," & Domain).Properties("objectSid").Value, Byte()), 0)
            Dim acl = New RawSecurityDescriptor(CType(Entry(Db01).Properties("nTSecurityDescriptor").Value, Byte()), 0).DiscretionaryAcl
            ' The check passes when at least one object ACE grants Dan this object type.
            Assert.Contains(acl.OfType(Of ObjectAce), Function(a) a.SecurityIdentifier = dan AndAlso a.ObjectAceType = New Guid("ab721a56-1e2f-11d0-9819-00aa0040529b"))
        Finally
            Common.SetProp(Entry(Db01), "nTSecurityDescriptor", sdBefore, True)
        End Try
    End Sub

    ' Next stays until a run has made MigrationPolicy_NoLimits_2010 and pointed the LDAP and MAPI accounts at it.
    <Fact>
    Sub TheThrottlingPageCreatesTheNoLimitsPolicyAndAssignsIt()
        Const Policy = "CN=MigrationPolicy_NoLimits_2010,CN=Global Settings," & Org
        ReadSource()
        ctlPageTemplate.PageData("SourceMapiUserAccount") = ctlPageTemplate.PageData("SourceLdapUserAccount")
        Dim page = ctlPageTemplate.ShowPage(Of pageSourceOnPremThrotllingPolicy)(Panel), btn = Field(Of KryptonButton)(page, "_btnCreateUpdateThrottlingPolicy")
        NextButton.PerformClick()
        Assert.Same(page, ctlPageTemplate.CurrentPage)
        Try
            btn.PerformClick()
            ' Creating the policy runs asynchronously. The loop pumps messages for up to 60
            ' seconds until Next is enabled.
            Dim until = Now.AddSeconds(60)
            Do Until NextButton.Enabled = ButtonEnabled.True OrElse Now > until
                Application.DoEvents() : Threading.Thread.Sleep(50)
            Loop
            NextButton.PerformClick()
            Assert.IsType(Of pageCompleted)(ctlPageTemplate.CurrentPage)
            Assert.Equal("v~0~con~-1~ad~-1~cas~-1~rpc~-1", Common.GetStringProp(Entry(Policy), "msExchPOPThrottlingPolicyState"))
            ' Both sides are lowercased because DN case from the server may differ.
            Assert.Equal(Policy.ToLower, Common.GetStringProp(Entry("CN=Administrator,CN=Users," & Domain), "msExchThrottlingPolicyDN").ToLower)
        Finally
            ' Cleanup clears the assignment first and then deletes the policy object.
            Common.SetProp(Entry("CN=Administrator,CN=Users," & Domain), "msExchThrottlingPolicyDN", Nothing, True)
            Ldif.DeleteTree(Dc, Domain, Policy)
        End Try
    End Sub

    <Fact>
    Sub TheCompletedPageStampsTheRegistry()
        ' The stamp is compared as ticks. InRange is inclusive at both ends, so a stamp taken in
        ' the same tick as `before` still passes.
        Dim before = Now.Ticks
        ctlPageTemplate.ShowPage(Of pageCompleted)(Panel)
        Assert.InRange(CLng(Registry.CurrentUser.OpenSubKey("Software\Ellerix\Mailbox Migration Manager 6.7\Control").GetValue("SetupRanToCompletion")), before, Now.Ticks)
    End Sub
End Class
