<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class pageSourceOnPremThrotllingPolicy
    Inherits ctlPageTemplate

    'Descriptor de componentes reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de componentes
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de componentes necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de componentes.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(pageSourceOnPremThrotllingPolicy))
        Me.btnCreateUpdateThrottlingPolicy = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.lblPolicyName = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.pnlProgress = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.lblAssigningMAPI = New Ellerix.IconLabel()
        Me.lblAssigningLDAP = New Ellerix.IconLabel()
        Me.lblUpdating = New Ellerix.IconLabel()
        Me.lblCreating = New Ellerix.IconLabel()
        Me.lblSearching = New Ellerix.IconLabel()
        Me.lblGlobalSettings = New Ellerix.IconLabel()
        CType(Me.pnlDescription, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlDescription.SuspendLayout()
        CType(Me.pnlMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMain.SuspendLayout()
        CType(Me.ValidatorError, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ValidatorOK, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlProgress, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlProgress.SuspendLayout()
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
        Me.lblDescription.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescription.Size = New System.Drawing.Size(632, 68)
        Me.lblDescription.StateCommon.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescription.Text = resources.GetString("lblDescription.Text")
        '
        'linkShowMore
        '
        ContolPageExtender.SetAssociatedWizardPage(Me.linkShowMore, Nothing)
        Me.linkShowMore.Location = New System.Drawing.Point(562, 56)
        Me.linkShowMore.OverrideNotVisited.ShortText.Color1 = System.Drawing.Color.Gray
        Me.linkShowMore.OverrideNotVisited.ShortText.Font = New System.Drawing.Font("Segoe UI Light", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.linkShowMore.OverrideVisited.ShortText.Color1 = System.Drawing.Color.Gray
        Me.linkShowMore.OverrideVisited.ShortText.Font = New System.Drawing.Font("Segoe UI Light", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.linkShowMore.StateCommon.ShortText.Color1 = System.Drawing.Color.Gray
        Me.linkShowMore.Values.Text = "show more..."
        '
        'pnlMain
        '
        ContolPageExtender.SetAssociatedWizardPage(Me.pnlMain, Nothing)
        Me.pnlMain.Controls.Add(Me.pnlProgress)
        Me.pnlMain.Controls.Add(Me.lblPolicyName)
        Me.pnlMain.Controls.Add(Me.btnCreateUpdateThrottlingPolicy)
        Me.pnlMain.Location = New System.Drawing.Point(4, 84)
        Me.pnlMain.Padding = New System.Windows.Forms.Padding(4)
        Me.pnlMain.Size = New System.Drawing.Size(656, 212)
        Me.pnlMain.Controls.SetChildIndex(Me.btnCreateUpdateThrottlingPolicy, 0)
        Me.pnlMain.Controls.SetChildIndex(Me.lblPolicyName, 0)
        Me.pnlMain.Controls.SetChildIndex(Me.pnlProgress, 0)
        '
        'btnCreateUpdateThrottlingPolicy
        '
        ContolPageExtender.SetAssociatedWizardPage(Me.btnCreateUpdateThrottlingPolicy, Nothing)
        Me.btnCreateUpdateThrottlingPolicy.Location = New System.Drawing.Point(54, 76)
        Me.btnCreateUpdateThrottlingPolicy.Name = "btnCreateUpdateThrottlingPolicy"
        Me.btnCreateUpdateThrottlingPolicy.Size = New System.Drawing.Size(229, 61)
        Me.btnCreateUpdateThrottlingPolicy.TabIndex = 0
        Me.btnCreateUpdateThrottlingPolicy.Values.Text = "&Create/Update Throttling Policy"
        '
        'lblPolicyName
        '
        ContolPageExtender.SetAssociatedWizardPage(Me.lblPolicyName, Nothing)
        Me.lblPolicyName.Location = New System.Drawing.Point(54, 141)
        Me.lblPolicyName.Name = "lblPolicyName"
        Me.lblPolicyName.Size = New System.Drawing.Size(81, 20)
        Me.lblPolicyName.TabIndex = 1
        Me.lblPolicyName.Values.Text = "Policy Name:"
        Me.lblPolicyName.Visible = False
        '
        'pnlProgress
        '
        ContolPageExtender.SetAssociatedWizardPage(Me.pnlProgress, Nothing)
        Me.pnlProgress.Controls.Add(Me.lblAssigningMAPI)
        Me.pnlProgress.Controls.Add(Me.lblAssigningLDAP)
        Me.pnlProgress.Controls.Add(Me.lblUpdating)
        Me.pnlProgress.Controls.Add(Me.lblCreating)
        Me.pnlProgress.Controls.Add(Me.lblSearching)
        Me.pnlProgress.Controls.Add(Me.lblGlobalSettings)
        Me.pnlProgress.Location = New System.Drawing.Point(330, 9)
        Me.pnlProgress.Name = "pnlProgress"
        Me.pnlProgress.Padding = New System.Windows.Forms.Padding(0, 0, 24, 0)
        Me.pnlProgress.PanelBackStyle = CType(20, ComponentFactory.Krypton.Toolkit.PaletteBackStyle)
        Me.pnlProgress.Size = New System.Drawing.Size(326, 194)
        Me.pnlProgress.TabIndex = 2
        '
        'lblAssigningMAPI
        '
        ContolPageExtender.SetAssociatedWizardPage(Me.lblAssigningMAPI, Nothing)
        Me.lblAssigningMAPI.AutoSize = True
        Me.lblAssigningMAPI.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.lblAssigningMAPI.BackColor = System.Drawing.Color.White
        Me.lblAssigningMAPI.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblAssigningMAPI.Image = CType(resources.GetObject("lblAssigningMAPI.Image"), System.Drawing.Image)
        Me.lblAssigningMAPI.LabelText = "Assigning PS-MAPI account to policy..."
        Me.lblAssigningMAPI.Location = New System.Drawing.Point(0, 160)
        Me.lblAssigningMAPI.MinimumSize = New System.Drawing.Size(0, 24)
        Me.lblAssigningMAPI.Name = "lblAssigningMAPI"
        Me.lblAssigningMAPI.Padding = New System.Windows.Forms.Padding(4)
        Me.lblAssigningMAPI.Size = New System.Drawing.Size(302, 32)
        Me.lblAssigningMAPI.TabIndex = 4
        Me.lblAssigningMAPI.TabStop = False
        '
        'lblAssigningLDAP
        '
        ContolPageExtender.SetAssociatedWizardPage(Me.lblAssigningLDAP, Nothing)
        Me.lblAssigningLDAP.AutoSize = True
        Me.lblAssigningLDAP.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.lblAssigningLDAP.BackColor = System.Drawing.Color.White
        Me.lblAssigningLDAP.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblAssigningLDAP.Image = CType(resources.GetObject("lblAssigningLDAP.Image"), System.Drawing.Image)
        Me.lblAssigningLDAP.LabelText = "Assigning PS-LDAP account to policy..."
        Me.lblAssigningLDAP.Location = New System.Drawing.Point(0, 128)
        Me.lblAssigningLDAP.MinimumSize = New System.Drawing.Size(0, 24)
        Me.lblAssigningLDAP.Name = "lblAssigningLDAP"
        Me.lblAssigningLDAP.Padding = New System.Windows.Forms.Padding(4)
        Me.lblAssigningLDAP.Size = New System.Drawing.Size(302, 32)
        Me.lblAssigningLDAP.TabIndex = 3
        Me.lblAssigningLDAP.TabStop = False
        '
        'lblUpdating
        '
        ContolPageExtender.SetAssociatedWizardPage(Me.lblUpdating, Nothing)
        Me.lblUpdating.AutoSize = True
        Me.lblUpdating.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.lblUpdating.BackColor = System.Drawing.Color.White
        Me.lblUpdating.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblUpdating.Image = CType(resources.GetObject("lblUpdating.Image"), System.Drawing.Image)
        Me.lblUpdating.LabelText = "Updating policy attributes..."
        Me.lblUpdating.Location = New System.Drawing.Point(0, 96)
        Me.lblUpdating.MinimumSize = New System.Drawing.Size(0, 24)
        Me.lblUpdating.Name = "lblUpdating"
        Me.lblUpdating.Padding = New System.Windows.Forms.Padding(4)
        Me.lblUpdating.Size = New System.Drawing.Size(302, 32)
        Me.lblUpdating.TabIndex = 2
        Me.lblUpdating.TabStop = False
        '
        'lblCreating
        '
        ContolPageExtender.SetAssociatedWizardPage(Me.lblCreating, Nothing)
        Me.lblCreating.AutoSize = True
        Me.lblCreating.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.lblCreating.BackColor = System.Drawing.Color.White
        Me.lblCreating.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblCreating.Image = Global.Ellerix.My.Resources.Resources.question
        Me.lblCreating.LabelText = "Creating new policy object..."
        Me.lblCreating.Location = New System.Drawing.Point(0, 64)
        Me.lblCreating.MinimumSize = New System.Drawing.Size(0, 24)
        Me.lblCreating.Name = "lblCreating"
        Me.lblCreating.Padding = New System.Windows.Forms.Padding(4)
        Me.lblCreating.Size = New System.Drawing.Size(302, 32)
        Me.lblCreating.TabIndex = 1
        Me.lblCreating.TabStop = False
        Me.lblCreating.Visible = False
        '
        'lblSearching
        '
        ContolPageExtender.SetAssociatedWizardPage(Me.lblSearching, Nothing)
        Me.lblSearching.AutoSize = True
        Me.lblSearching.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.lblSearching.BackColor = System.Drawing.Color.White
        Me.lblSearching.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblSearching.Image = CType(resources.GetObject("lblSearching.Image"), System.Drawing.Image)
        Me.lblSearching.LabelText = "Searching for Existing 'no-limits' policy..."
        Me.lblSearching.Location = New System.Drawing.Point(0, 32)
        Me.lblSearching.MinimumSize = New System.Drawing.Size(0, 24)
        Me.lblSearching.Name = "lblSearching"
        Me.lblSearching.Padding = New System.Windows.Forms.Padding(4)
        Me.lblSearching.Size = New System.Drawing.Size(302, 32)
        Me.lblSearching.TabIndex = 0
        Me.lblSearching.TabStop = False
        '
        'lblGlobalSettings
        '
        ContolPageExtender.SetAssociatedWizardPage(Me.lblGlobalSettings, Nothing)
        Me.lblGlobalSettings.AutoSize = True
        Me.lblGlobalSettings.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.lblGlobalSettings.BackColor = System.Drawing.Color.White
        Me.lblGlobalSettings.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblGlobalSettings.Image = CType(resources.GetObject("lblGlobalSettings.Image"), System.Drawing.Image)
        Me.lblGlobalSettings.LabelText = "Binding to Global Settings object..."
        Me.lblGlobalSettings.Location = New System.Drawing.Point(0, 0)
        Me.lblGlobalSettings.MinimumSize = New System.Drawing.Size(0, 24)
        Me.lblGlobalSettings.Name = "lblGlobalSettings"
        Me.lblGlobalSettings.Padding = New System.Windows.Forms.Padding(4)
        Me.lblGlobalSettings.Size = New System.Drawing.Size(302, 32)
        Me.lblGlobalSettings.TabIndex = 5
        Me.lblGlobalSettings.TabStop = False
        '
        'pageSourceOnPremThrotllingPolicy
        '
        Me.DescriptionSize = New System.Drawing.Size(656, 80)
        Me.DescriptionSizeMore = New System.Drawing.Size(656, 277)
        Me.Name = "pageSourceOnPremThrotllingPolicy"
        Me.NextPageType = GetType(pageCompleted)
        Me.PageDescription = "The wizard will create (or update) a policy and assign to it the LDAP and MAPI ac" &
    "counts"
        Me.PageHeader = "A ""no limits"" throttling policy is required for migrations"
        Me.ProgressPanelInFront = False
        CType(Me.pnlDescription, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlDescription.ResumeLayout(False)
        Me.pnlDescription.PerformLayout()
        CType(Me.pnlMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMain.ResumeLayout(False)
        Me.pnlMain.PerformLayout()
        CType(Me.ValidatorError, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ValidatorOK, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlProgress, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlProgress.ResumeLayout(False)
        Me.pnlProgress.PerformLayout()
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents pnlProgress As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Friend WithEvents lblAssigningMAPI As Ellerix.IconLabel
    Friend WithEvents lblAssigningLDAP As Ellerix.IconLabel
    Friend WithEvents lblUpdating As Ellerix.IconLabel
    Friend WithEvents lblCreating As Ellerix.IconLabel
    Friend WithEvents lblSearching As Ellerix.IconLabel
    Private WithEvents lblPolicyName As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents btnCreateUpdateThrottlingPolicy As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents lblGlobalSettings As Ellerix.IconLabel
End Class
