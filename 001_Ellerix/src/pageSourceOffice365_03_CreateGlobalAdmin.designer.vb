<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class pageSourceOffice365_03_CreateGlobalAdmin
    Inherits Ellerix.ctlPageTemplate

    'Form overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(pageSourceOffice365_03_CreateGlobalAdmin))
        Me.optNoNewAdmin = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.optCreateAdmin = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.btnCreateGlobalAdmin = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.pnlCreateProgress = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.lblAddingOrgMgmt = New Ellerix.IconLabel()
        Me.lblSettingExpire = New Ellerix.IconLabel()
        Me.lblSettingPass = New Ellerix.IconLabel()
        Me.lblCreating = New Ellerix.IconLabel()
        Me.lblSearching = New Ellerix.IconLabel()
        Me.lblRecommended = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        CType(Me.pnlDescription, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlDescription.SuspendLayout()
        CType(Me.pnlMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMain.SuspendLayout()
        CType(Me.ValidatorError, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ValidatorOK, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlCreateProgress, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlCreateProgress.SuspendLayout()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlDescription
        '
        Me.ContolPageExtender.SetAssociatedWizardPage(Me.pnlDescription, Nothing)
        Me.pnlDescription.Size = New System.Drawing.Size(656, 64)
        '
        'lblDescription
        '
        Me.ContolPageExtender.SetAssociatedWizardPage(Me.lblDescription, Nothing)
        Me.lblDescription.Size = New System.Drawing.Size(632, 52)
        Me.lblDescription.StateCommon.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescription.Text = resources.GetString("lblDescription.Text")
        '
        'linkShowMore
        '
        Me.ContolPageExtender.SetAssociatedWizardPage(Me.linkShowMore, Nothing)
        Me.linkShowMore.Location = New System.Drawing.Point(571, 40)
        Me.linkShowMore.OverrideNotVisited.ShortText.Color1 = System.Drawing.Color.Gray
        Me.linkShowMore.OverrideNotVisited.ShortText.Font = New System.Drawing.Font("Segoe UI Light", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.linkShowMore.OverrideVisited.ShortText.Color1 = System.Drawing.Color.Gray
        Me.linkShowMore.OverrideVisited.ShortText.Font = New System.Drawing.Font("Segoe UI Light", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.linkShowMore.StateCommon.ShortText.Color1 = System.Drawing.Color.Gray
        Me.linkShowMore.Values.Text = "show more..."
        '
        'pnlMain
        '
        Me.ContolPageExtender.SetAssociatedWizardPage(Me.pnlMain, Nothing)
        Me.pnlMain.Controls.Add(Me.pnlCreateProgress)
        Me.pnlMain.Controls.Add(Me.btnCreateGlobalAdmin)
        Me.pnlMain.Controls.Add(Me.optCreateAdmin)
        Me.pnlMain.Controls.Add(Me.optNoNewAdmin)
        Me.pnlMain.Controls.Add(Me.lblRecommended)
        Me.pnlMain.Location = New System.Drawing.Point(4, 68)
        Me.pnlMain.Size = New System.Drawing.Size(656, 228)
        Me.pnlMain.Controls.SetChildIndex(Me.lblRecommended, 0)
        Me.pnlMain.Controls.SetChildIndex(Me.optNoNewAdmin, 0)
        Me.pnlMain.Controls.SetChildIndex(Me.optCreateAdmin, 0)
        Me.pnlMain.Controls.SetChildIndex(Me.btnCreateGlobalAdmin, 0)
        Me.pnlMain.Controls.SetChildIndex(Me.pnlCreateProgress, 0)
        '
        'optNoNewAdmin
        '
        Me.ContolPageExtender.SetAssociatedWizardPage(Me.optNoNewAdmin, Nothing)
        Me.optNoNewAdmin.Location = New System.Drawing.Point(12, 32)
        Me.optNoNewAdmin.Name = "optNoNewAdmin"
        Me.optNoNewAdmin.Size = New System.Drawing.Size(230, 20)
        Me.optNoNewAdmin.TabIndex = 0
        Me.optNoNewAdmin.Values.Text = "Prepare/Update current Global Admin"
        '
        'optCreateAdmin
        '
        Me.ContolPageExtender.SetAssociatedWizardPage(Me.optCreateAdmin, Nothing)
        Me.optCreateAdmin.Checked = True
        Me.optCreateAdmin.Location = New System.Drawing.Point(12, 58)
        Me.optCreateAdmin.Name = "optCreateAdmin"
        Me.optCreateAdmin.Size = New System.Drawing.Size(235, 20)
        Me.optCreateAdmin.TabIndex = 1
        Me.optCreateAdmin.Values.Text = "Create/Update a Ellerix Global Admin"
        '
        'btnCreateGlobalAdmin
        '
        Me.ContolPageExtender.SetAssociatedWizardPage(Me.btnCreateGlobalAdmin, Nothing)
        Me.btnCreateGlobalAdmin.Location = New System.Drawing.Point(30, 103)
        Me.btnCreateGlobalAdmin.Name = "btnCreateGlobalAdmin"
        Me.btnCreateGlobalAdmin.Size = New System.Drawing.Size(192, 73)
        Me.btnCreateGlobalAdmin.StateCommon.Content.LongText.MultiLine = ComponentFactory.Krypton.Toolkit.InheritBool.[True]
        Me.btnCreateGlobalAdmin.StateCommon.Content.LongText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.btnCreateGlobalAdmin.StateCommon.Content.LongText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.btnCreateGlobalAdmin.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCreateGlobalAdmin.StateCommon.Content.ShortText.MultiLine = ComponentFactory.Krypton.Toolkit.InheritBool.[True]
        Me.btnCreateGlobalAdmin.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.btnCreateGlobalAdmin.StateCommon.Content.ShortText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.btnCreateGlobalAdmin.TabIndex = 2
        Me.btnCreateGlobalAdmin.Values.Text = "&Click to create/update"
        '
        'pnlCreateProgress
        '
        Me.ContolPageExtender.SetAssociatedWizardPage(Me.pnlCreateProgress, Nothing)
        Me.pnlCreateProgress.Controls.Add(Me.lblAddingOrgMgmt)
        Me.pnlCreateProgress.Controls.Add(Me.lblSettingExpire)
        Me.pnlCreateProgress.Controls.Add(Me.lblSettingPass)
        Me.pnlCreateProgress.Controls.Add(Me.lblCreating)
        Me.pnlCreateProgress.Controls.Add(Me.lblSearching)
        Me.pnlCreateProgress.Location = New System.Drawing.Point(253, 0)
        Me.pnlCreateProgress.Name = "pnlCreateProgress"
        Me.pnlCreateProgress.Padding = New System.Windows.Forms.Padding(0, 25, 22, 0)
        Me.pnlCreateProgress.PanelBackStyle = ComponentFactory.Krypton.Toolkit.PaletteBackStyle.PanelStandalone
        Me.pnlCreateProgress.Size = New System.Drawing.Size(390, 215)
        Me.pnlCreateProgress.TabIndex = 3
        '
        'lblAddingOrgMgmt
        '
        Me.ContolPageExtender.SetAssociatedWizardPage(Me.lblAddingOrgMgmt, Nothing)
        Me.lblAddingOrgMgmt.AutoSize = True
        Me.lblAddingOrgMgmt.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.lblAddingOrgMgmt.BackColor = System.Drawing.Color.White
        Me.lblAddingOrgMgmt.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblAddingOrgMgmt.Image = Global.Ellerix.My.Resources.Resources.question
        Me.lblAddingOrgMgmt.LabelText = "Add/validate membership in Organization Management..."
        Me.lblAddingOrgMgmt.Location = New System.Drawing.Point(0, 153)
        Me.lblAddingOrgMgmt.MinimumSize = New System.Drawing.Size(0, 30)
        Me.lblAddingOrgMgmt.Name = "lblAddingOrgMgmt"
        Me.lblAddingOrgMgmt.Padding = New System.Windows.Forms.Padding(4)
        Me.lblAddingOrgMgmt.Size = New System.Drawing.Size(368, 32)
        Me.lblAddingOrgMgmt.TabIndex = 4
        Me.lblAddingOrgMgmt.TabStop = False
        '
        'lblSettingExpire
        '
        Me.ContolPageExtender.SetAssociatedWizardPage(Me.lblSettingExpire, Nothing)
        Me.lblSettingExpire.AutoSize = True
        Me.lblSettingExpire.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.lblSettingExpire.BackColor = System.Drawing.Color.White
        Me.lblSettingExpire.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblSettingExpire.Image = Global.Ellerix.My.Resources.Resources.question
        Me.lblSettingExpire.LabelText = "Setting account to never expire..."
        Me.lblSettingExpire.Location = New System.Drawing.Point(0, 121)
        Me.lblSettingExpire.MinimumSize = New System.Drawing.Size(0, 30)
        Me.lblSettingExpire.Name = "lblSettingExpire"
        Me.lblSettingExpire.Padding = New System.Windows.Forms.Padding(4)
        Me.lblSettingExpire.Size = New System.Drawing.Size(368, 32)
        Me.lblSettingExpire.TabIndex = 3
        Me.lblSettingExpire.TabStop = False
        '
        'lblSettingPass
        '
        Me.ContolPageExtender.SetAssociatedWizardPage(Me.lblSettingPass, Nothing)
        Me.lblSettingPass.AutoSize = True
        Me.lblSettingPass.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.lblSettingPass.BackColor = System.Drawing.Color.White
        Me.lblSettingPass.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblSettingPass.Image = Global.Ellerix.My.Resources.Resources.question
        Me.lblSettingPass.LabelText = "Setting password..."
        Me.lblSettingPass.Location = New System.Drawing.Point(0, 89)
        Me.lblSettingPass.MinimumSize = New System.Drawing.Size(0, 30)
        Me.lblSettingPass.Name = "lblSettingPass"
        Me.lblSettingPass.Padding = New System.Windows.Forms.Padding(4)
        Me.lblSettingPass.Size = New System.Drawing.Size(368, 32)
        Me.lblSettingPass.TabIndex = 2
        Me.lblSettingPass.TabStop = False
        Me.lblSettingPass.Visible = False
        '
        'lblCreating
        '
        Me.ContolPageExtender.SetAssociatedWizardPage(Me.lblCreating, Nothing)
        Me.lblCreating.AutoSize = True
        Me.lblCreating.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.lblCreating.BackColor = System.Drawing.Color.White
        Me.lblCreating.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblCreating.Image = Global.Ellerix.My.Resources.Resources.question
        Me.lblCreating.LabelText = "Retreiving account details..."
        Me.lblCreating.Location = New System.Drawing.Point(0, 57)
        Me.lblCreating.MinimumSize = New System.Drawing.Size(0, 30)
        Me.lblCreating.Name = "lblCreating"
        Me.lblCreating.Padding = New System.Windows.Forms.Padding(4)
        Me.lblCreating.Size = New System.Drawing.Size(368, 32)
        Me.lblCreating.TabIndex = 1
        Me.lblCreating.TabStop = False
        '
        'lblSearching
        '
        Me.ContolPageExtender.SetAssociatedWizardPage(Me.lblSearching, Nothing)
        Me.lblSearching.AutoSize = True
        Me.lblSearching.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.lblSearching.BackColor = System.Drawing.Color.White
        Me.lblSearching.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblSearching.Image = Global.Ellerix.My.Resources.Resources.question
        Me.lblSearching.LabelText = "Searching for pre-existing account..."
        Me.lblSearching.Location = New System.Drawing.Point(0, 25)
        Me.lblSearching.MinimumSize = New System.Drawing.Size(0, 30)
        Me.lblSearching.Name = "lblSearching"
        Me.lblSearching.Padding = New System.Windows.Forms.Padding(4)
        Me.lblSearching.Size = New System.Drawing.Size(368, 32)
        Me.lblSearching.TabIndex = 0
        Me.lblSearching.TabStop = False
        '
        'lblRecommended
        '
        Me.ContolPageExtender.SetAssociatedWizardPage(Me.lblRecommended, Nothing)
        Me.lblRecommended.Location = New System.Drawing.Point(22, 74)
        Me.lblRecommended.Name = "lblRecommended"
        Me.lblRecommended.Size = New System.Drawing.Size(97, 20)
        Me.lblRecommended.StateCommon.ShortText.Color1 = System.Drawing.Color.Green
        Me.lblRecommended.TabIndex = 9
        Me.lblRecommended.Values.Text = "(recommended)"
        '
        'pageSourceOffice365_03_CreateGlobalAdmin
        '
        Me.DescriptionSize = New System.Drawing.Size(656, 64)
        Me.DescriptionSizeMore = New System.Drawing.Size(656, 265)
        Me.Name = "pageSourceOffice365_03_CreateGlobalAdmin"
        Me.NextPageType = GetType(Ellerix.pageSourceOffice365_04_CreateServiceAccounts)
        Me.PageDescription = "The previously entered account, or a new Ellerix specific one can be used"
        Me.PageHeader = "A Global Administrator is needed for migration"
        Me.ProgressPanelInFront = False
        CType(Me.pnlDescription, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlDescription.ResumeLayout(False)
        Me.pnlDescription.PerformLayout()
        CType(Me.pnlMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMain.ResumeLayout(False)
        Me.pnlMain.PerformLayout()
        CType(Me.ValidatorError, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ValidatorOK, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlCreateProgress, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlCreateProgress.ResumeLayout(False)
        Me.pnlCreateProgress.PerformLayout()
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents optCreateAdmin As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
    Private WithEvents optNoNewAdmin As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
    Private WithEvents btnCreateGlobalAdmin As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents pnlCreateProgress As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Friend WithEvents lblSearching As IconLabel
    Friend WithEvents lblAddingOrgMgmt As IconLabel
    Friend WithEvents lblSettingExpire As IconLabel
    Friend WithEvents lblSettingPass As IconLabel
    Friend WithEvents lblCreating As IconLabel
    Private WithEvents lblRecommended As ComponentFactory.Krypton.Toolkit.KryptonLabel
End Class
