<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class pageTargetOnPremEnvironmentCredentials
    Inherits Ellerix.ctlPageTemplate

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.credsOnPrem = New Ellerix.Components.ADCredentialSelector()
        Me.SuspendLayout()
        Me.pnlMain.Controls.Add(Me.credsOnPrem)
        Me.credsOnPrem.AccountNullText = "   enter DOM\user or user@domain.com"
        Me.credsOnPrem.CenterControls = True
        Me.credsOnPrem.CredentialUseText = "Active Directory (LDAP)"
        Me.credsOnPrem.HeaderCaption = "Domain Controller and Account"
        Me.credsOnPrem.Location = New System.Drawing.Point(129, 6)
        Me.credsOnPrem.Name = "credsOnPrem"
        Me.credsOnPrem.Size = New System.Drawing.Size(398, 197)
        Me.credsOnPrem.TabIndex = 0
        Me.Name = "pageTargetOnPremEnvironmentCredentials"
        Me.NextPageType = GetType(Ellerix.pageTargetOnPremCacheLDAPAccount)
        Me.PageDescription = "The wizard reads the domain controllers and the Exchange organization with this account"
        Me.lblDescription.Text = "The wizard reads the domain controllers and the Exchange organization with this account"
        Me.PageHeader = "Enter Credentials to access the target Active Directory"
        Me.ShowShowMoreButton = False
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents credsOnPrem As Components.ADCredentialSelector
End Class
