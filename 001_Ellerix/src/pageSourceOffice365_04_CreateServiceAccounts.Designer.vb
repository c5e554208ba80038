<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class pageSourceOffice365_04_CreateServiceAccounts
    Inherits Ellerix.ctlPageTemplate

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.btnLicense = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.lblLicensing = New Ellerix.IconLabel()
        Me.SuspendLayout()
        Me.pnlMain.Controls.Add(Me.btnLicense)
        Me.pnlMain.Controls.Add(Me.lblLicensing)
        Me.btnLicense.Location = New System.Drawing.Point(70, 30)
        Me.btnLicense.Name = "btnLicense"
        Me.btnLicense.Size = New System.Drawing.Size(260, 30)
        Me.btnLicense.TabIndex = 0
        Me.btnLicense.Values.Text = "&Choose and assign a license"
        Me.lblLicensing.Image = My.Resources.question
        Me.lblLicensing.Location = New System.Drawing.Point(70, 75)
        Me.lblLicensing.Name = "lblLicensing"
        Me.lblLicensing.Size = New System.Drawing.Size(520, 26)
        Me.lblLicensing.Text = "Licensing the migration account"
        Me.Name = "pageSourceOffice365_04_CreateServiceAccounts"
        Me.NextPageType = GetType(Ellerix.pageCompleted)
        Me.PageDescription = "The migration account needs an Exchange Online license to open mailboxes"
        Me.lblDescription.Text = "The migration account needs an Exchange Online license to open mailboxes"
        Me.PageHeader = "License the Office 365 migration account"
        Me.ShowShowMoreButton = False
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents btnLicense As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents lblLicensing As Ellerix.IconLabel
End Class
