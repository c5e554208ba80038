<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class pageSetupType
    Inherits Ellerix.ctlPageTemplate

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.optSourceOnPrem = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.optSourceOffice365 = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.optTarget = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.SuspendLayout()
        Me.pnlMain.Controls.Add(Me.optSourceOnPrem)
        Me.pnlMain.Controls.Add(Me.optSourceOffice365)
        Me.pnlMain.Controls.Add(Me.optTarget)
        Me.ContolPageExtender.SetAssociatedWizardPage(Me.optSourceOnPrem, GetType(Ellerix.pageSourceOnPremEnvironmentType))
        Me.optSourceOnPrem.Checked = True
        Me.optSourceOnPrem.Location = New System.Drawing.Point(70, 20)
        Me.optSourceOnPrem.Name = "optSourceOnPrem"
        Me.optSourceOnPrem.Size = New System.Drawing.Size(532, 49)
        Me.optSourceOnPrem.TabIndex = 0
        Me.optSourceOnPrem.Values.Text = "Source: Exchange On-Premises"
        Me.optSourceOnPrem.Values.ExtraText = "Cache the LDAP account, prepare the Ellerix container, MAPI permissions and throttling policy"
        Me.ContolPageExtender.SetAssociatedWizardPage(Me.optSourceOffice365, GetType(Ellerix.pageSourceOffice365_02_EnvironmentCredentials))
        Me.optSourceOffice365.Location = New System.Drawing.Point(70, 80)
        Me.optSourceOffice365.Name = "optSourceOffice365"
        Me.optSourceOffice365.Size = New System.Drawing.Size(532, 49)
        Me.optSourceOffice365.TabIndex = 1
        Me.optSourceOffice365.Values.Text = "Source: Office 365"
        Me.optSourceOffice365.Values.ExtraText = "Check the tenant credentials, prepare the global admin and the service accounts"
        Me.ContolPageExtender.SetAssociatedWizardPage(Me.optTarget, GetType(Ellerix.pageTargetOffice365EnvironmentType))
        Me.optTarget.Location = New System.Drawing.Point(70, 140)
        Me.optTarget.Name = "optTarget"
        Me.optTarget.Size = New System.Drawing.Size(532, 49)
        Me.optTarget.TabIndex = 2
        Me.optTarget.Values.Text = "Target environment"
        Me.optTarget.Values.ExtraText = "Office 365 and/or Exchange On-Premises"
        For Each opt In {Me.optSourceOnPrem, Me.optSourceOffice365, Me.optTarget}
            opt.StateCommon.ShortText.Font = New System.Drawing.Font("Segoe UI", 14.25!)
            opt.StateCommon.LongText.Font = New System.Drawing.Font("Segoe UI", 9.75!)
        Next
        Me.Name = "pageSetupType"
        Me.NextPageType = GetType(Ellerix.pageSourceOnPremEnvironmentType)
        Me.PageDescription = "This helps guide the wizard as to what items to configure in the environment"
        Me.lblDescription.Text = "This helps guide the wizard as to what items to configure in the environment"
        Me.PageHeader = "Select what to set up"
        Me.ShowShowMoreButton = False
        Me.ResumeLayout(False)
    End Sub

    Private WithEvents optSourceOnPrem As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
    Private WithEvents optSourceOffice365 As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
    Private WithEvents optTarget As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
End Class
