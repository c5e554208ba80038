<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class pageTargetOffice365EnvironmentCredentials
    Inherits ctlPageTemplate

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(pageTargetOffice365EnvironmentCredentials))
        Me.credsOffice365 = New Ellerix.Components.ADCredentialSelector()
        CType(Me.pnlDescription, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlDescription.SuspendLayout()
        CType(Me.pnlMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMain.SuspendLayout()
        CType(Me.ValidatorError, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ValidatorOK, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlDescription
        '
        ContolPageExtender.SetAssociatedWizardPage(Me.pnlDescription, Nothing)
        Me.pnlDescription.Size = New System.Drawing.Size(656, 80)
        '
        'lblDescription
        '
        ContolPageExtender.SetAssociatedWizardPage(Me.lblDescription, Nothing)
        Me.lblDescription.Size = New System.Drawing.Size(632, 68)
        Me.lblDescription.StateCommon.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescription.Text = resources.GetString("lblDescription.Text")
        '
        'linkShowMore
        '
        ContolPageExtender.SetAssociatedWizardPage(Me.linkShowMore, Nothing)
        Me.linkShowMore.Location = New System.Drawing.Point(571, 56)
        Me.linkShowMore.OverrideNotVisited.ShortText.Color1 = System.Drawing.Color.Gray
        Me.linkShowMore.OverrideNotVisited.ShortText.Font = New System.Drawing.Font("Segoe UI Light", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.linkShowMore.OverrideVisited.ShortText.Color1 = System.Drawing.Color.Gray
        Me.linkShowMore.OverrideVisited.ShortText.Font = New System.Drawing.Font("Segoe UI Light", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.linkShowMore.StateCommon.ShortText.Color1 = System.Drawing.Color.Gray
        Me.linkShowMore.TabIndex = 0
        Me.linkShowMore.Values.Text = "show more..."
        '
        'pnlMain
        '
        ContolPageExtender.SetAssociatedWizardPage(Me.pnlMain, Nothing)
        Me.pnlMain.Controls.Add(Me.credsOffice365)
        Me.pnlMain.Location = New System.Drawing.Point(4, 84)
        Me.pnlMain.Size = New System.Drawing.Size(656, 212)
        Me.pnlMain.Controls.SetChildIndex(Me.credsOffice365, 0)
        '
        'credsOffice365
        '
        Me.credsOffice365.Account = ""
        Me.credsOffice365.AccountNullText = "   enter DOM\user or user@domain.com"
        Me.credsOffice365.AlternateServerNameLabel = "Tenant Name"
        ContolPageExtender.SetAssociatedWizardPage(Me.credsOffice365, Nothing)
        Me.credsOffice365.CenterControls = True
        Me.credsOffice365.CredentialUseText = "Office 365"
        Me.credsOffice365.DefaultPort = CType(389, Short)
        Me.credsOffice365.Domain = ""
        Me.credsOffice365.Font = New System.Drawing.Font("Segoe UI Light", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.credsOffice365.HeaderCaption = "Office 365 Account"
        Me.credsOffice365.HideSaveCredentialsButton = False
        Me.credsOffice365.HideSelectCredentialButton = False
        Me.credsOffice365.HideWebRequestOption = False
        Me.credsOffice365.Location = New System.Drawing.Point(129, 6)
        Me.credsOffice365.Name = "credsOffice365"
        Me.credsOffice365.Password = ""
        Me.credsOffice365.Port = CType(389, Short)
        Me.credsOffice365.RequireDomainAndUserForWebRequest = True
        Me.credsOffice365.Server = Nothing
        Me.credsOffice365.ServerControlEnabled = True
        Me.credsOffice365.Size = New System.Drawing.Size(398, 197)
        Me.credsOffice365.TabIndex = 0
        Me.credsOffice365.Username = ""
        '
        'pageTargetOffice365EnvironmentCredentials
        '
        Me.DescriptionSize = New System.Drawing.Size(656, 80)
        Me.DescriptionSizeMore = New System.Drawing.Size(656, 146)
        Me.Name = "pageTargetOffice365EnvironmentCredentials"
        Me.NextPageType = GetType(pageTargetOffice365CreateGlobalAdmin)
        Me.PageDescription = "The wizard will use the credentials to create service accounts used by Ellerix's" &
    " solutions"
        Me.PageHeader = "Enter Credentials to access the Office 365 Tenant"
        Me.ProgressPanelInFront = False
        CType(Me.pnlDescription, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlDescription.ResumeLayout(False)
        Me.pnlDescription.PerformLayout()
        CType(Me.pnlMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMain.ResumeLayout(False)
        CType(Me.ValidatorError, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ValidatorOK, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents credsOffice365 As Components.ADCredentialSelector
End Class
