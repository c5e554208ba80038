Imports Ellerix
Imports Ellerix.Components
Imports ComponentFactory.Krypton.Toolkit
Imports Microsoft.Win32
Imports Xunit

' 001 setup wizard: where the target pages differ from their source twins, against the target directory stand-in, moved on by the wizard's Next.
Public Class SetupTargetTests
    Inherits SetupWizardTest

    Sub New()
        Wiz.Show()
    End Sub

    ' With an Office 365 target the on-premises target may be declined (NO is enabled only then), which ends the wizard.
    <Fact>
    Sub ATenantTargetMayDeclineTheOnPremisesTarget()
        Const ControlKey = "Software\Ellerix\Mailbox Migration Manager 6.7\Control"
        Dim stamp = Registry.GetValue("HKEY_CURRENT_USER\" & ControlKey, "SetupRanToCompletion", Nothing)
        ctlPageTemplate.PageData("TargetToOffice365") = True
        Try
            Dim no = Field(Of KryptonRadioButton)(ctlPageTemplate.ShowPage(Of pageTargetOnPremEnvironmentType)(Panel), "_optNO")
            Assert.True(no.Enabled)
            no.Checked = True
            NextButton.PerformClick()
            Assert.IsType(Of pageCompleted)(ctlPageTemplate.CurrentPage)
        Finally
            ctlPageTemplate.PageData.Remove("TargetToOffice365")
            ' The completion page closes its handle of the key, which under Mono spoils every other open handle of it: open it anew.
            Using key = Registry.CurrentUser.CreateSubKey(ControlKey)
                If stamp Is Nothing Then key.DeleteValue("SetupRanToCompletion", False) Else key.SetValue("SetupRanToCompletion", stamp, RegistryValueKind.QWord)
            End Using
        End Try
    End Sub

    ' A source set up for public folders needs them in the target too: with none there, Next stays with the reason.
    <Fact>
    Sub TheVersionsPageRefusesATargetWithoutPublicFoldersWhenTheSourceHasThem()
        Dim sel = Field(Of ADCredentialSelector)(ctlPageTemplate.ShowPage(Of pageTargetOnPremEnvironmentCredentials)(Panel), "_credsOnPrem")
        sel.Server = "127.0.0.3" : sel.Account = "TARGET\Administrator" : sel.Password = "P@ssw0rd"
        NextButton.PerformClick()
        ctlPageTemplate.PageData("SourceSetupForPublicFolders") = True
        Try
            Dim page = ctlPageTemplate.ShowPage(Of pageTargetOnPremExchangeVersions)(Panel)
            Field(Of KryptonCheckBox)(page, "_chkExchange2016").Checked = True
            NextButton.PerformClick()
            Assert.Same(page, ctlPageTemplate.CurrentPage)
            Assert.StartsWith("The source environment has Public Folders", page.ValidatorError.GetError(Field(Of Control)(page, "_lblNoPfs")))
        Finally
            ctlPageTemplate.PageData.Remove("SourceSetupForPublicFolders")
        End Try
    End Sub

    ' Unticking the only version and going back with Prev leaves the versions page passable when Next reaches it again.
    <Fact>
    Sub TheVersionsPageOffersTheFoundVersionsAgainAfterPrev()
        Const Org = "CN=TargetOrg,CN=Microsoft Exchange,CN=Services,CN=Configuration,DC=target,DC=local"
        Dim sel = Field(Of ADCredentialSelector)(ctlPageTemplate.ShowPage(Of pageTargetOnPremEnvironmentCredentials)(Panel), "_credsOnPrem")
        sel.Server = "127.0.0.3" : sel.Account = "TARGET\Administrator" : sel.Password = "P@ssw0rd"
        NextButton.PerformClick()
        Dim existed = CommonClasses.LDAP.Common.GetAdObject("LDAP://127.0.0.3/CN=Ellerix," & Org, "TARGET", "Administrator", "P@ssw0rd") IsNot Nothing
        Try
            ctlPageTemplate.ShowPage(Of pageTargetOnPremCreateEllerixContainer)(Panel)
            NextButton.PerformClick()
            Dim page = Assert.IsType(Of pageTargetOnPremExchangeVersions)(ctlPageTemplate.CurrentPage), box = Field(Of KryptonCheckBox)(page, "_chkExchange2016")
            box.Checked = True
            box.Checked = False
            Field(Of ButtonSpecHeaderGroup)(Wiz, "_btnPrev").PerformClick()
            NextButton.PerformClick()
            Assert.Same(page, ctlPageTemplate.CurrentPage)
            Assert.True(box.Visible)
        Finally
            If Not existed Then Ldif.DeleteTree("127.0.0.3", "DC=target,DC=local", "CN=Ellerix," & Org)
        End Try
    End Sub
End Class

' 001 setup wizard: the Office 365 target pages against the tenant stand-in through the PowerShell proxy (one for the class, with no tenant session yet).
Public Class SetupTargetOffice365Tests
    Inherits SetupWizardTest
    Implements IClassFixture(Of ProxyFixture)

    Sub New(f As ProxyFixture)
        Wiz.Show()
    End Sub

    ' YES for Office 365 leads to the target credentials page; its Next signs in to the tenant, and the global admin page
    ' it opens works on that target session (under the keys the source page reads).
    <Fact>
    Sub TheTenantTargetSignsInAndTheGlobalAdminPageUsesItsSession()
        Field(Of KryptonRadioButton)(ctlPageTemplate.ShowPage(Of pageTargetOffice365EnvironmentType)(Panel), "_optYES").Checked = True
        NextButton.PerformClick()
        Dim sel = Field(Of ADCredentialSelector)(Assert.IsType(Of pageTargetOffice365EnvironmentCredentials)(ctlPageTemplate.CurrentPage), "_credsOffice365")
        sel.Account = "administrator@tenant.local" : sel.Password = "P@ssw0rd"
        Using New DialogAnswerer("OK")
            NextButton.PerformClick()
        End Using
        Assert.IsType(Of pageTargetOffice365CreateGlobalAdmin)(ctlPageTemplate.CurrentPage)
        Assert.True(CBool(ctlPageTemplate.PageData("TargetToOffice365")))
        Assert.Equal("Tenant Org", CStr(ctlPageTemplate.PageData("TargetO365TenantName")))
        Assert.Same(ctlPageTemplate.PageData("TargetPowershellProxy"), ctlPageTemplate.PageData("SourcePowershellProxy"))
        Assert.Equal(ctlPageTemplate.PageData("TargetPowershellSessionID"), ctlPageTemplate.PageData("SourcePowershellSessionID"))
    End Sub
End Class
