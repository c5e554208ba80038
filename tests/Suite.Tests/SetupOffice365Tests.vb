Imports System.IO
Imports System.Threading
Imports Ellerix
Imports Ellerix.CommonClasses.LDAP
Imports Ellerix.CommonClasses.MailSlots
Imports Ellerix.Components
Imports Ellerix.Proxies.Powershell
Imports ComponentFactory.Krypton.Toolkit
Imports Xunit

' Starts PowershellProxy.exe from the tests' folder when none runs, connects once through the credentials page as a user
' would (one tenant session for the class), and at the end shuts the proxy it started down with its MSOL workers, or else leaves it.
Public Class SetupProxyFixture
    Implements IDisposable
    Private ReadOnly _proxy As Process
    Public ReadOnly Reached As ctlPageTemplate
    Public ReadOnly Session As New Dictionary(Of String, Object)

    Public Sub New()
        _proxy = ProxyFixture.StartProxy()
        Using wiz As New frmSetupAndConfig
            wiz.Show()
            Dim sel = Field(Of ADCredentialSelector)(ctlPageTemplate.ShowPage(Of pageSourceOffice365_02_EnvironmentCredentials)(Field(Of KryptonHeaderGroup)(wiz, "_grpMain").Panel), "_credsOffice365")
            sel.Account = "administrator@tenant.local" : sel.Password = "P@ssw0rd"
            Using New DialogAnswerer("OK")
                Field(Of ButtonSpecHeaderGroup)(wiz, "_btnNext").PerformClick()
            End Using
            Reached = ctlPageTemplate.CurrentPage
        End Using
        For Each key In ctlPageTemplate.PageData.Keys.Where(Function(k) k.StartsWith("Source"))
            Session(key) = ctlPageTemplate.PageData(key)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dim client = TryCast(If(Session.ContainsKey("SourcePowershellProxy"), Session("SourcePowershellProxy"), Nothing), ProxyClient)
        ' The proxy drops requests from a caller that has disconnected, so a Shutdown must come before any disconnect.
        If _proxy Is Nothing OrElse client Is Nothing Then client?.DisconnectFromProxy() : Return
        ProxyFixture.StopProxy(_proxy, client.CallerID)
    End Sub
End Class

' 001 setup wizard: the Office 365 source pages against the tenant stand-in through the PowerShell proxy, moved on by the wizard's Next.
Public Class SetupOffice365Tests
    Inherits SetupWizardTest
    Implements IClassFixture(Of SetupProxyFixture)
    Shared ReadOnly Tenant As String = If(Environment.GetEnvironmentVariable("ELLERIX_TENANT_IP"), "127.0.0.4")
    Const TenantServer = "Office 365 (Tenant Org)"
    Private ReadOnly F As SetupProxyFixture

    Sub New(f As SetupProxyFixture)
        Me.F = f
        For Each kv In f.Session
            ctlPageTemplate.PageData(kv.Key) = kv.Value
        Next
        Wiz.Show()
    End Sub

    Private Shared Function Entry(dn As String) As DirectoryServices.DirectoryEntry
        Return Common.GetAdObject($"LDAP://{Tenant}/{dn}", "", "administrator@tenant.local", "P@ssw0rd")
    End Function

    Private Shared Sub Uncache()
        Dim all = clsCredentials.Load
        all.RemoveAll(Function(c) c.Server = TenantServer)
        all.Save()
    End Sub

    ' The fixture's Next on the credentials page checked the account through the proxy and read the tenant.
    <Fact>
    Sub TheCredentialsPageConnectsThroughTheProxyAndNamesTheTenant()
        Assert.IsType(Of pageSourceOffice365_03_CreateGlobalAdmin)(F.Reached)
        Assert.Equal("Tenant Org", CStr(F.Session("SourceO365TenantName")))
    End Sub

    ' Next stays until the run has made Ellerix-GA a Global Administrator and cached its credential.
    <Fact>
    Sub TheGlobalAdminPageCreatesEllerixGAInTheRole()
        Const Role = "CN=Global Administrator,CN=Tenant Directory,DC=tenant,DC=local"
        Dim page = ctlPageTemplate.ShowPage(Of pageSourceOffice365_03_CreateGlobalAdmin)(Panel), btn = Field(Of KryptonButton)(page, "_btnCreateGlobalAdmin")
        NextButton.PerformClick()
        Assert.Same(page, ctlPageTemplate.CurrentPage)
        Try
            Using New DialogAnswerer("OK")
                Invoke(page, "btnCreateGlobalAdmin_Click", btn, EventArgs.Empty)
                Dim until = Now.AddSeconds(60)
                Do Until NextButton.Enabled = ButtonEnabled.True OrElse Now > until
                    Application.DoEvents() : Thread.Sleep(50)
                Loop
            End Using
            NextButton.PerformClick()
            Assert.IsType(Of pageSourceOffice365_04_CreateServiceAccounts)(ctlPageTemplate.CurrentPage)
            Assert.Contains(Entry(Role).Properties("member").Cast(Of String), Function(m) m.StartsWith("cn=Ellerix-GA,", StringComparison.OrdinalIgnoreCase))
            Assert.Equal("Ellerix-GA@tenant.local", clsCredentials.Load.Single(Function(c) c.Server = TenantServer).Username)
        Finally
            Dim r = Entry(Role), ga = r.Properties("member").Cast(Of String).FirstOrDefault(Function(m) m.StartsWith("cn=Ellerix-GA,", StringComparison.OrdinalIgnoreCase))
            If ga IsNot Nothing Then r.Properties("member").Remove(ga) : r.CommitChanges()
            Ldif.DeleteTree(Tenant, "DC=tenant,DC=local", "CN=Ellerix-GA,OU=Users,DC=tenant,DC=local")
            Uncache()
        End Try
    End Sub

    ' The licence page gives the migration account (with no global admin cached: the entered admin) the Exchange licence picked in the chooser.
    <Fact>
    Sub TheLicencePageAssignsTheChosenLicenceToTheMigrationAccount()
        Const Admin = "CN=Administrator,CN=Users,DC=tenant,DC=local"
        Uncache()
        Dim page = ctlPageTemplate.ShowPage(Of pageSourceOffice365_04_CreateServiceAccounts)(Panel)
        NextButton.PerformClick()
        Assert.Same(page, ctlPageTemplate.CurrentPage)
        Try
            Using New DialogAnswerer("Close and Select")
                Invoke(page, "btnLicense_Click", Nothing, EventArgs.Empty)
            End Using
            NextButton.PerformClick()
            Assert.IsType(Of pageCompleted)(ctlPageTemplate.CurrentPage)
            Assert.Equal("8f0c5670-4e56-4892-b06d-91c085d7004f", Common.GetStringProp(Entry(Admin), "assignedLicense"))
        Finally
            Common.SetProp(Entry(Admin), "assignedLicense", Nothing, True)
        End Try
    End Sub
End Class

' A new wizard run against the proxy that still holds the fixture's tenant session: its credentials page closes that session and signs in anew.
Public Class SetupOffice365SignInAgainTests
    Inherits SetupWizardTest
    Implements IClassFixture(Of SetupProxyFixture)

    Sub New(f As SetupProxyFixture)
        Wiz.Show()
    End Sub

    <Fact>
    Sub ASecondSignInReplacesTheSessionAndNamesTheTenant()
        Dim sel = Field(Of ADCredentialSelector)(ctlPageTemplate.ShowPage(Of pageSourceOffice365_02_EnvironmentCredentials)(Panel), "_credsOffice365")
        sel.Account = "administrator@tenant.local" : sel.Password = "P@ssw0rd"
        Using answer As New DialogAnswerer("OK")
            NextButton.PerformClick()
            Assert.IsType(Of pageSourceOffice365_03_CreateGlobalAdmin)(ctlPageTemplate.CurrentPage)
            Assert.Contains(answer.Seen, Function(s) s.Contains("Name: Tenant Org"))
        End Using
    End Sub
End Class
