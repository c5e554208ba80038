Imports Ellerix
Imports Ellerix.CommonClasses.LDAP
Imports Ellerix.Components
Imports ComponentFactory.Krypton.Toolkit
Imports Xunit

' 001 setup wizard on 017's paging (next page bound to the chosen option): the target on-premises pages against the
' directory stand-in, moved on by the wizard's Next.
Public Class SetupTests
    Const Org = "CN=TargetOrg,CN=Microsoft Exchange,CN=Services,CN=Configuration,DC=target,DC=local"

    ' "Not Office 365" leads through the option-bound pages to the credentials page. Next there stays while the password
    ' is empty (the bind would be anonymous and still read the directory); filled, it reads the target environment and
    ' moves on. Next on the container page then creates CN=Ellerix under the Exchange organization.
    <Fact>
    Sub TheTargetPagesRefuseAnEmptyPasswordThenCreateTheEllerixContainer()
        Dim container = "LDAP://127.0.0.3/CN=Ellerix," & Org
        Dim existed = Common.GetAdObject(container, "TARGET", "Administrator", "P@ssw0rd") IsNot Nothing
        Dim wiz As New frmSetupAndConfig
        Try
            wiz.Show()
            Dim panel = Field(Of KryptonHeaderGroup)(wiz, "_grpMain").Panel, nextButton = Field(Of ButtonSpecHeaderGroup)(wiz, "_btnNext")
            Field(Of KryptonRadioButton)(ctlPageTemplate.ShowPage(Of pageTargetOffice365EnvironmentType)(panel), "_optNO").Checked = True
            nextButton.PerformClick()
            nextButton.PerformClick()
            Dim creds = Assert.IsType(Of pageTargetOnPremEnvironmentCredentials)(ctlPageTemplate.CurrentPage)
            Dim sel = Field(Of ADCredentialSelector)(creds, "_credsOnPrem")
            sel.Server = "127.0.0.3" : sel.Account = "TARGET\Administrator" : sel.Password = ""
            nextButton.PerformClick()
            Assert.Same(creds, ctlPageTemplate.CurrentPage)
            Assert.Equal("The server, account and password must all be entered.", creds.ValidatorError.GetError(sel))

            sel.Password = "P@ssw0rd"
            nextButton.PerformClick()
            Assert.IsType(Of pageTargetOnPremCacheLDAPAccount)(ctlPageTemplate.CurrentPage)

            ctlPageTemplate.ShowPage(Of pageTargetOnPremCreateEllerixContainer)(panel)
            nextButton.PerformClick()
            Assert.IsType(Of pageTargetOnPremExchangeVersions)(ctlPageTemplate.CurrentPage)
            Assert.Equal("container", Common.GetAdObject(container, "TARGET", "Administrator", "P@ssw0rd").SchemaClassName)
        Finally
            wiz.Close()
            If Not existed Then Ldif.DeleteTree("127.0.0.3", "DC=target,DC=local", "CN=Ellerix," & Org)
        End Try
    End Sub
End Class
