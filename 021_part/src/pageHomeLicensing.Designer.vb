<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class pageHomeLicensing
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(pageHomeLicensing))
        Me.grpLicensing = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me.grpHostKey = New ComponentFactory.Krypton.Toolkit.KryptonGroupBox()
        Me.txtHostKey = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.btnHostKeyCopy = New ComponentFactory.Krypton.Toolkit.ButtonSpecAny()
        Me.lblHostKey = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonBorderEdge2 = New ComponentFactory.Krypton.Toolkit.KryptonBorderEdge()
        Me.btnImportLicense = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.btnExportLicense = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.KryptonBorderEdge1 = New ComponentFactory.Krypton.Toolkit.KryptonBorderEdge()
        Me.btnViewLicenses = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.edgeSpacer1 = New ComponentFactory.Krypton.Toolkit.KryptonBorderEdge()
        Me.btnInstallLicense = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.btnCreateLicenseRequest = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.grpInstalledLicenses = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me.btnCloseLicenseViewer = New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup()
        Me.grpNewLicenseRequest = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me.btnCloseRequestForm = New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup()
        Me.lblNOTEAllFieldsAreRequired = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.pnlRequestDetail = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.pnlCompany = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.txtRequestCompanyName = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.lblCompanyName = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.btnRequestCreateKey = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.KryptonPanel4 = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.txtRequestContactEmail = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.KryptonLabel4 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonPanel3 = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.txtRequestContactPhone = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.KryptonLabel3 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonPanel2 = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.txtRequestContactName = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.KryptonLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonPanel1 = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.txtRequestCompanyAddress = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.grpRequestKey = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me.btnCopyRequestKey = New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup()
        Me.txtRequestKey = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.KryptonWrapLabelCopyAndUseThisRequestKeyWhenPurchasingPurchasesCanBeMadeOnlineAtHttpswwwellerixcompurchasepfat = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.grpInstallLicense = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me.btnCancelLicenseInstall = New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup()
        Me.pnlInstallLicenseKey = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.btnVerifyLicenseKey = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.txtLicenseKeyToInstall = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.lbl = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.btnInstallThisLicense = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.grpImportLicensePreview = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me.btnImportCancel = New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup()
        Me.btnImportOk = New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup()
        Me.grpExportLicense = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me.btnExportCancel = New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup()
        Me.lblQuantityMax = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblQuantityZero = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.trackQuantityToExport = New ComponentFactory.Krypton.Toolkit.KryptonTrackBar()
        Me.txtQuantityToExport = New ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown()
        Me.KryptonLabel5 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.btnExportLicenseNow = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.txtExportToHostKey = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.lblHostKeyOfDestinationHost = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonWrapLabelLicensesAreHostspecificInOrderToExportTheLicenseFromThisHostThehostkeyOfTheDestinationIsRequired = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.pnlImportLicenseDetail = New pnlLicenseDetail()
        Me.pnlInstallThisLicenseDetail = New pnlLicenseDetail()
        Me.pnlInstalledLicenseDetail = New pnlLicenseDetail()
        CType(Me.grpLicensing, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpLicensing.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpLicensing.Panel.SuspendLayout()
        Me.grpLicensing.SuspendLayout()
        CType(Me.grpHostKey, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpHostKey.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpHostKey.Panel.SuspendLayout()
        Me.grpHostKey.SuspendLayout()
        CType(Me.grpInstalledLicenses, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpInstalledLicenses.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpInstalledLicenses.Panel.SuspendLayout()
        Me.grpInstalledLicenses.SuspendLayout()
        CType(Me.grpNewLicenseRequest, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpNewLicenseRequest.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpNewLicenseRequest.Panel.SuspendLayout()
        Me.grpNewLicenseRequest.SuspendLayout()
        CType(Me.pnlRequestDetail, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlRequestDetail.SuspendLayout()
        CType(Me.pnlCompany, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlCompany.SuspendLayout()
        CType(Me.KryptonPanel4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonPanel4.SuspendLayout()
        CType(Me.KryptonPanel3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonPanel3.SuspendLayout()
        CType(Me.KryptonPanel2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonPanel2.SuspendLayout()
        CType(Me.KryptonPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonPanel1.SuspendLayout()
        CType(Me.grpRequestKey, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpRequestKey.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpRequestKey.Panel.SuspendLayout()
        Me.grpRequestKey.SuspendLayout()
        CType(Me.grpInstallLicense, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpInstallLicense.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpInstallLicense.Panel.SuspendLayout()
        Me.grpInstallLicense.SuspendLayout()
        CType(Me.pnlInstallLicenseKey, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlInstallLicenseKey.SuspendLayout()
        CType(Me.grpImportLicensePreview, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpImportLicensePreview.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpImportLicensePreview.Panel.SuspendLayout()
        Me.grpImportLicensePreview.SuspendLayout()
        CType(Me.grpExportLicense, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpExportLicense.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpExportLicense.Panel.SuspendLayout()
        Me.grpExportLicense.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpLicensing
        '
        Me.grpLicensing.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.grpLicensing.Cursor = System.Windows.Forms.Cursors.Default
        Me.grpLicensing.Location = New System.Drawing.Point(25, 47)
        Me.grpLicensing.Name = "grpLicensing"
        '
        'grpLicensing.Panel
        '
        Me.grpLicensing.Panel.Controls.Add(Me.grpHostKey)
        Me.grpLicensing.Panel.Controls.Add(Me.KryptonBorderEdge2)
        Me.grpLicensing.Panel.Controls.Add(Me.btnImportLicense)
        Me.grpLicensing.Panel.Controls.Add(Me.btnExportLicense)
        Me.grpLicensing.Panel.Controls.Add(Me.KryptonBorderEdge1)
        Me.grpLicensing.Panel.Controls.Add(Me.btnViewLicenses)
        Me.grpLicensing.Panel.Controls.Add(Me.edgeSpacer1)
        Me.grpLicensing.Panel.Controls.Add(Me.btnInstallLicense)
        Me.grpLicensing.Panel.Controls.Add(Me.btnCreateLicenseRequest)
        Me.grpLicensing.Panel.Padding = New System.Windows.Forms.Padding(32)
        Me.grpLicensing.PrimaryHeaderCursor = System.Windows.Forms.Cursors.Default
        Me.grpLicensing.SecondaryHeaderCursor = System.Windows.Forms.Cursors.Default
        Me.grpLicensing.Size = New System.Drawing.Size(387, 377)
        Me.grpLicensing.TabIndex = 4
        Me.grpLicensing.ValuesPrimary.Heading = "Licensing - Mailbox Migration Manager"
        Me.grpLicensing.ValuesPrimary.Image = Nothing
        Me.grpLicensing.ValuesSecondary.Heading = "No licenses are installed"
        '
        'grpHostKey
        '
        Me.grpHostKey.CaptionStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.ToolTip
        Me.grpHostKey.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpHostKey.GroupBackStyle = ComponentFactory.Krypton.Toolkit.PaletteBackStyle.GroupPanelBreadCrumb
        Me.grpHostKey.Location = New System.Drawing.Point(32, 266)
        Me.grpHostKey.Name = "grpHostKey"
        '
        'grpHostKey.Panel
        '
        Me.grpHostKey.Panel.Controls.Add(Me.txtHostKey)
        Me.grpHostKey.Panel.Controls.Add(Me.lblHostKey)
        Me.grpHostKey.Size = New System.Drawing.Size(321, 28)
        Me.grpHostKey.TabIndex = 9
        Me.grpHostKey.Values.Heading = ""
        '
        'txtHostKey
        '
        Me.txtHostKey.ButtonSpecs.AddRange(New ComponentFactory.Krypton.Toolkit.ButtonSpecAny() {Me.btnHostKeyCopy})
        Me.txtHostKey.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtHostKey.Location = New System.Drawing.Point(58, 0)
        Me.txtHostKey.Name = "txtHostKey"
        Me.txtHostKey.NullText = Nothing
        Me.txtHostKey.NullTextAlignment = System.Drawing.StringAlignment.Near
        Me.txtHostKey.NullTextColor = System.Drawing.Color.Empty
        Me.txtHostKey.NullTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtHostKey.NullTextVerticalAlignment = System.Drawing.StringAlignment.Near
        Me.txtHostKey.ReadOnly = True
        Me.txtHostKey.Size = New System.Drawing.Size(259, 22)
        Me.txtHostKey.StateCommon.Content.Font = New System.Drawing.Font("Segoe UI Light", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtHostKey.StateCommon.Content.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Inherit
        Me.txtHostKey.TabIndex = 1
        '
        'btnHostKeyCopy
        '
        Me.btnHostKeyCopy.Image = Global.My.Resources.Resources.copy
        Me.btnHostKeyCopy.Style = ComponentFactory.Krypton.Toolkit.PaletteButtonStyle.PanelClient
        Me.btnHostKeyCopy.ToolTipBody = "Copy the HostKey of this host to the windows clipboard"
        Me.btnHostKeyCopy.ToolTipTitle = "Copy"
        Me.btnHostKeyCopy.UniqueName = "ca8acce73edd4fa39d50708bcece555d"
        '
        'lblHostKey
        '
        Me.lblHostKey.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblHostKey.Location = New System.Drawing.Point(0, 0)
        Me.lblHostKey.Name = "lblHostKey"
        Me.lblHostKey.Size = New System.Drawing.Size(58, 22)
        Me.lblHostKey.TabIndex = 0
        Me.lblHostKey.Values.Text = "HostKey:"
        '
        'KryptonBorderEdge2
        '
        Me.KryptonBorderEdge2.AutoSize = False
        Me.KryptonBorderEdge2.Dock = System.Windows.Forms.DockStyle.Top
        Me.KryptonBorderEdge2.Location = New System.Drawing.Point(32, 258)
        Me.KryptonBorderEdge2.Name = "KryptonBorderEdge2"
        Me.KryptonBorderEdge2.Size = New System.Drawing.Size(321, 8)
        Me.KryptonBorderEdge2.StateCommon.Color1 = System.Drawing.Color.White
        '
        'btnImportLicense
        '
        Me.btnImportLicense.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnImportLicense.Location = New System.Drawing.Point(32, 216)
        Me.btnImportLicense.Name = "btnImportLicense"
        Me.btnImportLicense.Size = New System.Drawing.Size(321, 42)
        Me.btnImportLicense.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.btnImportLicense.TabIndex = 4
        Me.btnImportLicense.Values.Image = CType(resources.GetObject("btnImportLicense.Values.Image"), System.Drawing.Image)
        Me.btnImportLicense.Values.Text = "Import License"
        '
        'btnExportLicense
        '
        Me.btnExportLicense.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnExportLicense.Location = New System.Drawing.Point(32, 174)
        Me.btnExportLicense.Name = "btnExportLicense"
        Me.btnExportLicense.Size = New System.Drawing.Size(321, 42)
        Me.btnExportLicense.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.btnExportLicense.TabIndex = 3
        Me.btnExportLicense.Values.Image = CType(resources.GetObject("btnExportLicense.Values.Image"), System.Drawing.Image)
        Me.btnExportLicense.Values.Text = "Export License"
        '
        'KryptonBorderEdge1
        '
        Me.KryptonBorderEdge1.AutoSize = False
        Me.KryptonBorderEdge1.Dock = System.Windows.Forms.DockStyle.Top
        Me.KryptonBorderEdge1.Location = New System.Drawing.Point(32, 166)
        Me.KryptonBorderEdge1.Name = "KryptonBorderEdge1"
        Me.KryptonBorderEdge1.Size = New System.Drawing.Size(321, 8)
        Me.KryptonBorderEdge1.StateCommon.Color1 = System.Drawing.Color.White
        '
        'btnViewLicenses
        '
        Me.btnViewLicenses.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnViewLicenses.Location = New System.Drawing.Point(32, 124)
        Me.btnViewLicenses.Name = "btnViewLicenses"
        Me.btnViewLicenses.Size = New System.Drawing.Size(321, 42)
        Me.btnViewLicenses.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.btnViewLicenses.TabIndex = 2
        Me.btnViewLicenses.Values.Image = CType(resources.GetObject("btnViewLicenses.Values.Image"), System.Drawing.Image)
        Me.btnViewLicenses.Values.Text = "View Installed License"
        '
        'edgeSpacer1
        '
        Me.edgeSpacer1.AutoSize = False
        Me.edgeSpacer1.Dock = System.Windows.Forms.DockStyle.Top
        Me.edgeSpacer1.Location = New System.Drawing.Point(32, 116)
        Me.edgeSpacer1.Name = "edgeSpacer1"
        Me.edgeSpacer1.Size = New System.Drawing.Size(321, 8)
        Me.edgeSpacer1.StateCommon.Color1 = System.Drawing.Color.White
        '
        'btnInstallLicense
        '
        Me.btnInstallLicense.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnInstallLicense.Location = New System.Drawing.Point(32, 74)
        Me.btnInstallLicense.Name = "btnInstallLicense"
        Me.btnInstallLicense.Size = New System.Drawing.Size(321, 42)
        Me.btnInstallLicense.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.btnInstallLicense.TabIndex = 1
        Me.btnInstallLicense.Values.Image = CType(resources.GetObject("btnInstallLicense.Values.Image"), System.Drawing.Image)
        Me.btnInstallLicense.Values.Text = "Install License"
        '
        'btnCreateLicenseRequest
        '
        Me.btnCreateLicenseRequest.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnCreateLicenseRequest.Location = New System.Drawing.Point(32, 32)
        Me.btnCreateLicenseRequest.Name = "btnCreateLicenseRequest"
        Me.btnCreateLicenseRequest.Size = New System.Drawing.Size(321, 42)
        Me.btnCreateLicenseRequest.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.btnCreateLicenseRequest.TabIndex = 0
        Me.btnCreateLicenseRequest.Values.Image = CType(resources.GetObject("btnCreateLicenseRequest.Values.Image"), System.Drawing.Image)
        Me.btnCreateLicenseRequest.Values.Text = "Create New License Request"
        '
        'grpInstalledLicenses
        '
        Me.grpInstalledLicenses.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.grpInstalledLicenses.ButtonSpecs.AddRange(New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup() {Me.btnCloseLicenseViewer})
        Me.grpInstalledLicenses.Cursor = System.Windows.Forms.Cursors.Default
        Me.grpInstalledLicenses.Location = New System.Drawing.Point(3, 31)
        Me.grpInstalledLicenses.Name = "grpInstalledLicenses"
        '
        'grpInstalledLicenses.Panel
        '
        Me.grpInstalledLicenses.Panel.AutoScroll = True
        Me.grpInstalledLicenses.Panel.Controls.Add(Me.pnlInstalledLicenseDetail)
        Me.grpInstalledLicenses.Panel.Padding = New System.Windows.Forms.Padding(8)
        Me.grpInstalledLicenses.PrimaryHeaderCursor = System.Windows.Forms.Cursors.Default
        Me.grpInstalledLicenses.SecondaryHeaderCursor = System.Windows.Forms.Cursors.Default
        Me.grpInstalledLicenses.Size = New System.Drawing.Size(430, 409)
        Me.grpInstalledLicenses.TabIndex = 0
        Me.grpInstalledLicenses.ValuesPrimary.Heading = "Installed Licenses"
        Me.grpInstalledLicenses.ValuesPrimary.Image = Nothing
        Me.grpInstalledLicenses.ValuesSecondary.Heading = ""
        Me.grpInstalledLicenses.Visible = False
        '
        'btnCloseLicenseViewer
        '
        Me.btnCloseLicenseViewer.Text = "Close"
        Me.btnCloseLicenseViewer.Type = ComponentFactory.Krypton.Toolkit.PaletteButtonSpecStyle.FormClose
        Me.btnCloseLicenseViewer.UniqueName = "32a21f3765fb483abe47ff78ac84fc7f"
        '
        'grpNewLicenseRequest
        '
        Me.grpNewLicenseRequest.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.grpNewLicenseRequest.ButtonSpecs.AddRange(New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup() {Me.btnCloseRequestForm})
        Me.grpNewLicenseRequest.Cursor = System.Windows.Forms.Cursors.Default
        Me.grpNewLicenseRequest.Location = New System.Drawing.Point(3, 10)
        Me.grpNewLicenseRequest.Name = "grpNewLicenseRequest"
        '
        'grpNewLicenseRequest.Panel
        '
        Me.grpNewLicenseRequest.Panel.Controls.Add(Me.lblNOTEAllFieldsAreRequired)
        Me.grpNewLicenseRequest.Panel.Controls.Add(Me.pnlRequestDetail)
        Me.grpNewLicenseRequest.Panel.Controls.Add(Me.grpRequestKey)
        Me.grpNewLicenseRequest.Panel.Padding = New System.Windows.Forms.Padding(24)
        Me.grpNewLicenseRequest.PrimaryHeaderCursor = System.Windows.Forms.Cursors.Default
        Me.grpNewLicenseRequest.SecondaryHeaderCursor = System.Windows.Forms.Cursors.Default
        Me.grpNewLicenseRequest.Size = New System.Drawing.Size(430, 450)
        Me.grpNewLicenseRequest.TabIndex = 1
        Me.grpNewLicenseRequest.ValuesPrimary.Heading = "New License Request"
        Me.grpNewLicenseRequest.ValuesPrimary.Image = Nothing
        Me.grpNewLicenseRequest.ValuesSecondary.Heading = ""
        Me.grpNewLicenseRequest.Visible = False
        '
        'btnCloseRequestForm
        '
        Me.btnCloseRequestForm.Text = "Close"
        Me.btnCloseRequestForm.Type = ComponentFactory.Krypton.Toolkit.PaletteButtonSpecStyle.FormClose
        Me.btnCloseRequestForm.UniqueName = "094701e548644513878761f915f9fd87"
        '
        'lblNOTEAllFieldsAreRequired
        '
        Me.lblNOTEAllFieldsAreRequired.Location = New System.Drawing.Point(135, 2)
        Me.lblNOTEAllFieldsAreRequired.Name = "lblNOTEAllFieldsAreRequired"
        Me.lblNOTEAllFieldsAreRequired.Size = New System.Drawing.Size(171, 17)
        Me.lblNOTEAllFieldsAreRequired.StateCommon.ShortText.Color1 = System.Drawing.Color.OrangeRed
        Me.lblNOTEAllFieldsAreRequired.StateCommon.ShortText.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNOTEAllFieldsAreRequired.TabIndex = 0
        Me.lblNOTEAllFieldsAreRequired.Values.Text = "NOTE:  All fields are required"
        '
        'pnlRequestDetail
        '
        Me.pnlRequestDetail.Controls.Add(Me.pnlCompany)
        Me.pnlRequestDetail.Controls.Add(Me.btnRequestCreateKey)
        Me.pnlRequestDetail.Controls.Add(Me.KryptonPanel4)
        Me.pnlRequestDetail.Controls.Add(Me.KryptonPanel3)
        Me.pnlRequestDetail.Controls.Add(Me.KryptonPanel2)
        Me.pnlRequestDetail.Controls.Add(Me.KryptonPanel1)
        Me.pnlRequestDetail.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlRequestDetail.Location = New System.Drawing.Point(24, 24)
        Me.pnlRequestDetail.Name = "pnlRequestDetail"
        Me.pnlRequestDetail.PanelBackStyle = ComponentFactory.Krypton.Toolkit.PaletteBackStyle.InputControlStandalone
        Me.pnlRequestDetail.Size = New System.Drawing.Size(380, 367)
        Me.pnlRequestDetail.TabIndex = 2
        '
        'pnlCompany
        '
        Me.pnlCompany.Controls.Add(Me.txtRequestCompanyName)
        Me.pnlCompany.Controls.Add(Me.lblCompanyName)
        Me.pnlCompany.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlCompany.Location = New System.Drawing.Point(0, 122)
        Me.pnlCompany.Name = "pnlCompany"
        Me.pnlCompany.Size = New System.Drawing.Size(380, 20)
        Me.pnlCompany.TabIndex = 0
        '
        'txtRequestCompanyName
        '
        Me.txtRequestCompanyName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtRequestCompanyName.Location = New System.Drawing.Point(140, 0)
        Me.txtRequestCompanyName.MaxLength = 64
        Me.txtRequestCompanyName.Name = "txtRequestCompanyName"
        Me.txtRequestCompanyName.NullText = Nothing
        Me.txtRequestCompanyName.NullTextAlignment = System.Drawing.StringAlignment.Near
        Me.txtRequestCompanyName.NullTextColor = System.Drawing.Color.Empty
        Me.txtRequestCompanyName.NullTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRequestCompanyName.NullTextVerticalAlignment = System.Drawing.StringAlignment.Near
        Me.txtRequestCompanyName.Size = New System.Drawing.Size(240, 22)
        Me.txtRequestCompanyName.StateCommon.Border.DrawBorders = CType(((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.txtRequestCompanyName.TabIndex = 1
        '
        'lblCompanyName
        '
        Me.lblCompanyName.AutoSize = False
        Me.lblCompanyName.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblCompanyName.Location = New System.Drawing.Point(0, 0)
        Me.lblCompanyName.Name = "lblCompanyName"
        Me.lblCompanyName.Size = New System.Drawing.Size(140, 20)
        Me.lblCompanyName.TabIndex = 0
        Me.lblCompanyName.Values.Text = "Company Name:"
        '
        'btnRequestCreateKey
        '
        Me.btnRequestCreateKey.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnRequestCreateKey.Enabled = False
        Me.btnRequestCreateKey.Location = New System.Drawing.Point(102, 336)
        Me.btnRequestCreateKey.Name = "btnRequestCreateKey"
        Me.btnRequestCreateKey.Size = New System.Drawing.Size(176, 25)
        Me.btnRequestCreateKey.TabIndex = 9
        Me.btnRequestCreateKey.Values.Text = "Generate Request Key"
        '
        'KryptonPanel4
        '
        Me.KryptonPanel4.Controls.Add(Me.txtRequestContactEmail)
        Me.KryptonPanel4.Controls.Add(Me.KryptonLabel4)
        Me.KryptonPanel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.KryptonPanel4.Location = New System.Drawing.Point(0, 101)
        Me.KryptonPanel4.Name = "KryptonPanel4"
        Me.KryptonPanel4.Size = New System.Drawing.Size(380, 21)
        Me.KryptonPanel4.TabIndex = 4
        '
        'txtRequestContactEmail
        '
        Me.txtRequestContactEmail.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtRequestContactEmail.Location = New System.Drawing.Point(140, 0)
        Me.txtRequestContactEmail.MaxLength = 64
        Me.txtRequestContactEmail.Name = "txtRequestContactEmail"
        Me.txtRequestContactEmail.NullText = Nothing
        Me.txtRequestContactEmail.NullTextAlignment = System.Drawing.StringAlignment.Near
        Me.txtRequestContactEmail.NullTextColor = System.Drawing.Color.Empty
        Me.txtRequestContactEmail.NullTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRequestContactEmail.NullTextVerticalAlignment = System.Drawing.StringAlignment.Near
        Me.txtRequestContactEmail.Size = New System.Drawing.Size(240, 23)
        Me.txtRequestContactEmail.TabIndex = 1
        '
        'KryptonLabel4
        '
        Me.KryptonLabel4.AutoSize = False
        Me.KryptonLabel4.Dock = System.Windows.Forms.DockStyle.Left
        Me.KryptonLabel4.Location = New System.Drawing.Point(0, 0)
        Me.KryptonLabel4.Name = "KryptonLabel4"
        Me.KryptonLabel4.Size = New System.Drawing.Size(140, 21)
        Me.KryptonLabel4.TabIndex = 0
        Me.KryptonLabel4.Values.Text = "Contact Email:"
        '
        'KryptonPanel3
        '
        Me.KryptonPanel3.Controls.Add(Me.txtRequestContactPhone)
        Me.KryptonPanel3.Controls.Add(Me.KryptonLabel3)
        Me.KryptonPanel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.KryptonPanel3.Location = New System.Drawing.Point(0, 81)
        Me.KryptonPanel3.Name = "KryptonPanel3"
        Me.KryptonPanel3.Size = New System.Drawing.Size(380, 20)
        Me.KryptonPanel3.TabIndex = 3
        '
        'txtRequestContactPhone
        '
        Me.txtRequestContactPhone.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtRequestContactPhone.Location = New System.Drawing.Point(140, 0)
        Me.txtRequestContactPhone.MaxLength = 64
        Me.txtRequestContactPhone.Name = "txtRequestContactPhone"
        Me.txtRequestContactPhone.NullText = Nothing
        Me.txtRequestContactPhone.NullTextAlignment = System.Drawing.StringAlignment.Near
        Me.txtRequestContactPhone.NullTextColor = System.Drawing.Color.Empty
        Me.txtRequestContactPhone.NullTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRequestContactPhone.NullTextVerticalAlignment = System.Drawing.StringAlignment.Near
        Me.txtRequestContactPhone.Size = New System.Drawing.Size(240, 22)
        Me.txtRequestContactPhone.StateCommon.Border.DrawBorders = CType(((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.txtRequestContactPhone.TabIndex = 1
        '
        'KryptonLabel3
        '
        Me.KryptonLabel3.AutoSize = False
        Me.KryptonLabel3.Dock = System.Windows.Forms.DockStyle.Left
        Me.KryptonLabel3.Location = New System.Drawing.Point(0, 0)
        Me.KryptonLabel3.Name = "KryptonLabel3"
        Me.KryptonLabel3.Size = New System.Drawing.Size(140, 20)
        Me.KryptonLabel3.TabIndex = 0
        Me.KryptonLabel3.Values.Text = "Contact Phone:"
        '
        'KryptonPanel2
        '
        Me.KryptonPanel2.Controls.Add(Me.txtRequestContactName)
        Me.KryptonPanel2.Controls.Add(Me.KryptonLabel2)
        Me.KryptonPanel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.KryptonPanel2.Location = New System.Drawing.Point(0, 61)
        Me.KryptonPanel2.Name = "KryptonPanel2"
        Me.KryptonPanel2.Size = New System.Drawing.Size(380, 20)
        Me.KryptonPanel2.TabIndex = 2
        '
        'txtRequestContactName
        '
        Me.txtRequestContactName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtRequestContactName.Location = New System.Drawing.Point(140, 0)
        Me.txtRequestContactName.MaxLength = 64
        Me.txtRequestContactName.Name = "txtRequestContactName"
        Me.txtRequestContactName.NullText = Nothing
        Me.txtRequestContactName.NullTextAlignment = System.Drawing.StringAlignment.Near
        Me.txtRequestContactName.NullTextColor = System.Drawing.Color.Empty
        Me.txtRequestContactName.NullTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRequestContactName.NullTextVerticalAlignment = System.Drawing.StringAlignment.Near
        Me.txtRequestContactName.Size = New System.Drawing.Size(240, 22)
        Me.txtRequestContactName.StateCommon.Border.DrawBorders = CType(((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.txtRequestContactName.TabIndex = 1
        '
        'KryptonLabel2
        '
        Me.KryptonLabel2.AutoSize = False
        Me.KryptonLabel2.Dock = System.Windows.Forms.DockStyle.Left
        Me.KryptonLabel2.Location = New System.Drawing.Point(0, 0)
        Me.KryptonLabel2.Name = "KryptonLabel2"
        Me.KryptonLabel2.Size = New System.Drawing.Size(140, 20)
        Me.KryptonLabel2.TabIndex = 0
        Me.KryptonLabel2.Values.Text = "Contact Name:"
        '
        'KryptonPanel1
        '
        Me.KryptonPanel1.Controls.Add(Me.txtRequestCompanyAddress)
        Me.KryptonPanel1.Controls.Add(Me.KryptonLabel1)
        Me.KryptonPanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.KryptonPanel1.Location = New System.Drawing.Point(0, 0)
        Me.KryptonPanel1.Name = "KryptonPanel1"
        Me.KryptonPanel1.Size = New System.Drawing.Size(380, 61)
        Me.KryptonPanel1.TabIndex = 1
        '
        'txtRequestCompanyAddress
        '
        Me.txtRequestCompanyAddress.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtRequestCompanyAddress.Location = New System.Drawing.Point(140, 0)
        Me.txtRequestCompanyAddress.MaxLength = 256
        Me.txtRequestCompanyAddress.Multiline = True
        Me.txtRequestCompanyAddress.Name = "txtRequestCompanyAddress"
        Me.txtRequestCompanyAddress.NullText = Nothing
        Me.txtRequestCompanyAddress.NullTextAlignment = System.Drawing.StringAlignment.Near
        Me.txtRequestCompanyAddress.NullTextColor = System.Drawing.Color.Empty
        Me.txtRequestCompanyAddress.NullTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRequestCompanyAddress.NullTextVerticalAlignment = System.Drawing.StringAlignment.Near
        Me.txtRequestCompanyAddress.Size = New System.Drawing.Size(240, 61)
        Me.txtRequestCompanyAddress.StateCommon.Border.DrawBorders = CType(((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.txtRequestCompanyAddress.TabIndex = 1
        '
        'KryptonLabel1
        '
        Me.KryptonLabel1.AutoSize = False
        Me.KryptonLabel1.Dock = System.Windows.Forms.DockStyle.Left
        Me.KryptonLabel1.Location = New System.Drawing.Point(0, 0)
        Me.KryptonLabel1.Name = "KryptonLabel1"
        Me.KryptonLabel1.Size = New System.Drawing.Size(140, 61)
        Me.KryptonLabel1.StateCommon.LongText.Font = New System.Drawing.Font("Segoe UI Light", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonLabel1.StateCommon.LongText.MultiLine = ComponentFactory.Krypton.Toolkit.InheritBool.False
        Me.KryptonLabel1.StateCommon.LongText.MultiLineH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.KryptonLabel1.StateCommon.LongText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.KryptonLabel1.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.KryptonLabel1.StateCommon.ShortText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.KryptonLabel1.TabIndex = 0
        Me.KryptonLabel1.Values.ExtraText = "(4 lines max)"
        Me.KryptonLabel1.Values.Text = "Company Address:"
        '
        'grpRequestKey
        '
        Me.grpRequestKey.ButtonSpecs.AddRange(New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup() {Me.btnCopyRequestKey})
        Me.grpRequestKey.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpRequestKey.HeaderStylePrimary = ComponentFactory.Krypton.Toolkit.HeaderStyle.Secondary
        Me.grpRequestKey.Location = New System.Drawing.Point(24, 24)
        Me.grpRequestKey.Name = "grpRequestKey"
        '
        'grpRequestKey.Panel
        '
        Me.grpRequestKey.Panel.Controls.Add(Me.txtRequestKey)
        Me.grpRequestKey.Panel.Controls.Add(Me.KryptonWrapLabelCopyAndUseThisRequestKeyWhenPurchasingPurchasesCanBeMadeOnlineAtHttpswwwellerixcompurchasepfat)
        Me.grpRequestKey.PrimaryHeaderCursor = System.Windows.Forms.Cursors.Default
        Me.grpRequestKey.SecondaryHeaderCursor = System.Windows.Forms.Cursors.Default
        Me.grpRequestKey.Size = New System.Drawing.Size(380, 367)
        Me.grpRequestKey.StateCommon.HeaderPrimary.Back.Color1 = System.Drawing.Color.WhiteSmoke
        Me.grpRequestKey.StateCommon.HeaderPrimary.Back.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.Linear
        Me.grpRequestKey.StateCommon.HeaderPrimary.ButtonPadding = New System.Windows.Forms.Padding(0)
        Me.grpRequestKey.StateCommon.HeaderPrimary.HeaderPadding = New System.Windows.Forms.Padding(0)
        Me.grpRequestKey.TabIndex = 1
        Me.grpRequestKey.ValuesPrimary.Heading = "Request Key"
        Me.grpRequestKey.ValuesPrimary.Image = Nothing
        Me.grpRequestKey.ValuesSecondary.Heading = ""
        Me.grpRequestKey.Visible = False
        '
        'btnCopyRequestKey
        '
        Me.btnCopyRequestKey.Style = ComponentFactory.Krypton.Toolkit.PaletteButtonStyle.PanelClient
        Me.btnCopyRequestKey.Text = "Copy"
        Me.btnCopyRequestKey.UniqueName = "afee6b0ec30a4694917b4786978305f0"
        '
        'txtRequestKey
        '
        Me.txtRequestKey.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtRequestKey.Location = New System.Drawing.Point(0, 45)
        Me.txtRequestKey.MaxLength = 327670
        Me.txtRequestKey.Multiline = True
        Me.txtRequestKey.Name = "txtRequestKey"
        Me.txtRequestKey.NullText = Nothing
        Me.txtRequestKey.NullTextAlignment = System.Drawing.StringAlignment.Near
        Me.txtRequestKey.NullTextColor = System.Drawing.Color.Empty
        Me.txtRequestKey.NullTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRequestKey.NullTextVerticalAlignment = System.Drawing.StringAlignment.Near
        Me.txtRequestKey.ReadOnly = True
        Me.txtRequestKey.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtRequestKey.Size = New System.Drawing.Size(378, 296)
        Me.txtRequestKey.StateCommon.Content.Font = New System.Drawing.Font("Lucida Console", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRequestKey.StateCommon.Content.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Inherit
        Me.txtRequestKey.TabIndex = 0
        Me.txtRequestKey.WordWrap = False
        '
        'KryptonWrapLabelCopyAndUseThisRequestKeyWhenPurchasingPurchasesCanBeMadeOnlineAtHttpswwwellerixcompurchasepfat
        '
        Me.KryptonWrapLabelCopyAndUseThisRequestKeyWhenPurchasingPurchasesCanBeMadeOnlineAtHttpswwwellerixcompurchasepfat.AutoSize = False
        Me.KryptonWrapLabelCopyAndUseThisRequestKeyWhenPurchasingPurchasesCanBeMadeOnlineAtHttpswwwellerixcompurchasepfat.Dock = System.Windows.Forms.DockStyle.Top
        Me.KryptonWrapLabelCopyAndUseThisRequestKeyWhenPurchasingPurchasesCanBeMadeOnlineAtHttpswwwellerixcompurchasepfat.Font = New System.Drawing.Font("Segoe UI Semilight", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabelCopyAndUseThisRequestKeyWhenPurchasingPurchasesCanBeMadeOnlineAtHttpswwwellerixcompurchasepfat.ForeColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.KryptonWrapLabelCopyAndUseThisRequestKeyWhenPurchasingPurchasesCanBeMadeOnlineAtHttpswwwellerixcompurchasepfat.Location = New System.Drawing.Point(0, 0)
        Me.KryptonWrapLabelCopyAndUseThisRequestKeyWhenPurchasingPurchasesCanBeMadeOnlineAtHttpswwwellerixcompurchasepfat.Name = "KryptonWrapLabelCopyAndUseThisRequestKeyWhenPurchasingPurchasesCanBeMadeOnlineAtHttpswwwellerixcompurchasepfat"
        Me.KryptonWrapLabelCopyAndUseThisRequestKeyWhenPurchasingPurchasesCanBeMadeOnlineAtHttpswwwellerixcompurchasepfat.Size = New System.Drawing.Size(378, 45)
        Me.KryptonWrapLabelCopyAndUseThisRequestKeyWhenPurchasingPurchasesCanBeMadeOnlineAtHttpswwwellerixcompurchasepfat.Text = "Send the following request key to sales@vendor.example in order to complete a previo" &
    "us puchase of the software."
        Me.KryptonWrapLabelCopyAndUseThisRequestKeyWhenPurchasingPurchasesCanBeMadeOnlineAtHttpswwwellerixcompurchasepfat.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'grpInstallLicense
        '
        Me.grpInstallLicense.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.grpInstallLicense.ButtonSpecs.AddRange(New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup() {Me.btnCancelLicenseInstall})
        Me.grpInstallLicense.Cursor = System.Windows.Forms.Cursors.Default
        Me.grpInstallLicense.Location = New System.Drawing.Point(3, 4)
        Me.grpInstallLicense.Name = "grpInstallLicense"
        '
        'grpInstallLicense.Panel
        '
        Me.grpInstallLicense.Panel.Controls.Add(Me.pnlInstallThisLicenseDetail)
        Me.grpInstallLicense.Panel.Controls.Add(Me.pnlInstallLicenseKey)
        Me.grpInstallLicense.Panel.Controls.Add(Me.btnInstallThisLicense)
        Me.grpInstallLicense.Panel.Padding = New System.Windows.Forms.Padding(24)
        Me.grpInstallLicense.PrimaryHeaderCursor = System.Windows.Forms.Cursors.Default
        Me.grpInstallLicense.SecondaryHeaderCursor = System.Windows.Forms.Cursors.Default
        Me.grpInstallLicense.Size = New System.Drawing.Size(430, 462)
        Me.grpInstallLicense.TabIndex = 3
        Me.grpInstallLicense.ValuesPrimary.Heading = "Install License"
        Me.grpInstallLicense.ValuesPrimary.Image = Nothing
        Me.grpInstallLicense.ValuesSecondary.Heading = ""
        Me.grpInstallLicense.Visible = False
        '
        'btnCancelLicenseInstall
        '
        Me.btnCancelLicenseInstall.HeaderLocation = ComponentFactory.Krypton.Toolkit.HeaderLocation.SecondaryHeader
        Me.btnCancelLicenseInstall.Text = "Cancel"
        Me.btnCancelLicenseInstall.UniqueName = "9d5b2c677c3d42349e9331e42542c322"
        '
        'pnlInstallLicenseKey
        '
        Me.pnlInstallLicenseKey.Controls.Add(Me.btnVerifyLicenseKey)
        Me.pnlInstallLicenseKey.Controls.Add(Me.txtLicenseKeyToInstall)
        Me.pnlInstallLicenseKey.Controls.Add(Me.lbl)
        Me.pnlInstallLicenseKey.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlInstallLicenseKey.Location = New System.Drawing.Point(24, 24)
        Me.pnlInstallLicenseKey.Name = "pnlInstallLicenseKey"
        Me.pnlInstallLicenseKey.Padding = New System.Windows.Forms.Padding(4)
        Me.pnlInstallLicenseKey.Size = New System.Drawing.Size(380, 307)
        Me.pnlInstallLicenseKey.TabIndex = 6
        '
        'btnVerifyLicenseKey
        '
        Me.btnVerifyLicenseKey.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnVerifyLicenseKey.Enabled = False
        Me.btnVerifyLicenseKey.Location = New System.Drawing.Point(283, 272)
        Me.btnVerifyLicenseKey.Name = "btnVerifyLicenseKey"
        Me.btnVerifyLicenseKey.Size = New System.Drawing.Size(90, 25)
        Me.btnVerifyLicenseKey.TabIndex = 2
        Me.btnVerifyLicenseKey.Values.Text = "Verify"
        '
        'txtLicenseKeyToInstall
        '
        Me.txtLicenseKeyToInstall.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtLicenseKeyToInstall.Location = New System.Drawing.Point(4, 24)
        Me.txtLicenseKeyToInstall.Multiline = True
        Me.txtLicenseKeyToInstall.Name = "txtLicenseKeyToInstall"
        Me.txtLicenseKeyToInstall.NullText = Nothing
        Me.txtLicenseKeyToInstall.NullTextAlignment = System.Drawing.StringAlignment.Near
        Me.txtLicenseKeyToInstall.NullTextColor = System.Drawing.Color.Empty
        Me.txtLicenseKeyToInstall.NullTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLicenseKeyToInstall.NullTextVerticalAlignment = System.Drawing.StringAlignment.Near
        Me.txtLicenseKeyToInstall.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtLicenseKeyToInstall.Size = New System.Drawing.Size(372, 241)
        Me.txtLicenseKeyToInstall.TabIndex = 1
        '
        'lbl
        '
        Me.lbl.Dock = System.Windows.Forms.DockStyle.Top
        Me.lbl.Location = New System.Drawing.Point(4, 4)
        Me.lbl.Name = "lbl"
        Me.lbl.Size = New System.Drawing.Size(372, 20)
        Me.lbl.TabIndex = 0
        Me.lbl.Values.Text = "Paste License Key Below:"
        '
        'btnInstallThisLicense
        '
        Me.btnInstallThisLicense.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnInstallThisLicense.Location = New System.Drawing.Point(252, 361)
        Me.btnInstallThisLicense.Name = "btnInstallThisLicense"
        Me.btnInstallThisLicense.Size = New System.Drawing.Size(157, 25)
        Me.btnInstallThisLicense.TabIndex = 7
        Me.btnInstallThisLicense.Values.Text = "Install this license"
        Me.btnInstallThisLicense.Visible = False
        '
        'grpImportLicensePreview
        '
        Me.grpImportLicensePreview.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.grpImportLicensePreview.ButtonSpecs.AddRange(New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup() {Me.btnImportCancel, Me.btnImportOk})
        Me.grpImportLicensePreview.Cursor = System.Windows.Forms.Cursors.Default
        Me.grpImportLicensePreview.Location = New System.Drawing.Point(3, 26)
        Me.grpImportLicensePreview.Name = "grpImportLicensePreview"
        '
        'grpImportLicensePreview.Panel
        '
        Me.grpImportLicensePreview.Panel.Controls.Add(Me.pnlImportLicenseDetail)
        Me.grpImportLicensePreview.Panel.Padding = New System.Windows.Forms.Padding(8)
        Me.grpImportLicensePreview.PrimaryHeaderCursor = System.Windows.Forms.Cursors.Default
        Me.grpImportLicensePreview.SecondaryHeaderCursor = System.Windows.Forms.Cursors.Default
        Me.grpImportLicensePreview.Size = New System.Drawing.Size(430, 418)
        Me.grpImportLicensePreview.TabIndex = 2
        Me.grpImportLicensePreview.ValuesPrimary.Heading = "Import License Preview"
        Me.grpImportLicensePreview.ValuesPrimary.Image = Nothing
        Me.grpImportLicensePreview.ValuesSecondary.Heading = ""
        Me.grpImportLicensePreview.Visible = False
        '
        'btnImportCancel
        '
        Me.btnImportCancel.HeaderLocation = ComponentFactory.Krypton.Toolkit.HeaderLocation.SecondaryHeader
        Me.btnImportCancel.Style = ComponentFactory.Krypton.Toolkit.PaletteButtonStyle.PanelClient
        Me.btnImportCancel.Text = "Cancel"
        Me.btnImportCancel.UniqueName = "f06d4e0714334af4aee2164584cbe170"
        '
        'btnImportOk
        '
        Me.btnImportOk.HeaderLocation = ComponentFactory.Krypton.Toolkit.HeaderLocation.SecondaryHeader
        Me.btnImportOk.Style = ComponentFactory.Krypton.Toolkit.PaletteButtonStyle.PanelClient
        Me.btnImportOk.Text = "Import"
        Me.btnImportOk.UniqueName = "1c23b84ce673444bba33868811d014b6"
        '
        'grpExportLicense
        '
        Me.grpExportLicense.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.grpExportLicense.ButtonSpecs.AddRange(New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup() {Me.btnExportCancel})
        Me.grpExportLicense.Cursor = System.Windows.Forms.Cursors.Default
        Me.grpExportLicense.Location = New System.Drawing.Point(25, 63)
        Me.grpExportLicense.Name = "grpExportLicense"
        '
        'grpExportLicense.Panel
        '
        Me.grpExportLicense.Panel.Controls.Add(Me.lblQuantityMax)
        Me.grpExportLicense.Panel.Controls.Add(Me.lblQuantityZero)
        Me.grpExportLicense.Panel.Controls.Add(Me.trackQuantityToExport)
        Me.grpExportLicense.Panel.Controls.Add(Me.txtQuantityToExport)
        Me.grpExportLicense.Panel.Controls.Add(Me.KryptonLabel5)
        Me.grpExportLicense.Panel.Controls.Add(Me.btnExportLicenseNow)
        Me.grpExportLicense.Panel.Controls.Add(Me.txtExportToHostKey)
        Me.grpExportLicense.Panel.Controls.Add(Me.lblHostKeyOfDestinationHost)
        Me.grpExportLicense.Panel.Controls.Add(Me.KryptonWrapLabelLicensesAreHostspecificInOrderToExportTheLicenseFromThisHostThehostkeyOfTheDestinationIsRequired)
        Me.grpExportLicense.PrimaryHeaderCursor = System.Windows.Forms.Cursors.Default
        Me.grpExportLicense.SecondaryHeaderCursor = System.Windows.Forms.Cursors.Default
        Me.grpExportLicense.Size = New System.Drawing.Size(386, 345)
        Me.grpExportLicense.StateCommon.HeaderSecondary.ButtonPadding = New System.Windows.Forms.Padding(0)
        Me.grpExportLicense.TabIndex = 5
        Me.grpExportLicense.ValuesPrimary.Heading = "Export License"
        Me.grpExportLicense.ValuesPrimary.Image = Nothing
        Me.grpExportLicense.ValuesSecondary.Heading = ""
        Me.grpExportLicense.Visible = False
        '
        'btnExportCancel
        '
        Me.btnExportCancel.HeaderLocation = ComponentFactory.Krypton.Toolkit.HeaderLocation.SecondaryHeader
        Me.btnExportCancel.Style = ComponentFactory.Krypton.Toolkit.PaletteButtonStyle.PanelClient
        Me.btnExportCancel.Text = "Cancel"
        Me.btnExportCancel.UniqueName = "63a92e21d65549338750bb49cfeb5bd1"
        '
        'lblQuantityMax
        '
        Me.lblQuantityMax.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblQuantityMax.Location = New System.Drawing.Point(326, 103)
        Me.lblQuantityMax.Name = "lblQuantityMax"
        Me.lblQuantityMax.Size = New System.Drawing.Size(37, 20)
        Me.lblQuantityMax.TabIndex = 10
        Me.lblQuantityMax.Values.Text = "1000"
        '
        'lblQuantityZero
        '
        Me.lblQuantityZero.Location = New System.Drawing.Point(21, 104)
        Me.lblQuantityZero.Name = "lblQuantityZero"
        Me.lblQuantityZero.Size = New System.Drawing.Size(17, 20)
        Me.lblQuantityZero.TabIndex = 9
        Me.lblQuantityZero.Values.Text = "0"
        '
        'trackQuantityToExport
        '
        Me.trackQuantityToExport.DrawBackground = True
        Me.trackQuantityToExport.LargeChange = 10
        Me.trackQuantityToExport.Location = New System.Drawing.Point(21, 128)
        Me.trackQuantityToExport.Maximum = 100
        Me.trackQuantityToExport.Name = "trackQuantityToExport"
        Me.trackQuantityToExport.Size = New System.Drawing.Size(342, 27)
        Me.trackQuantityToExport.TabIndex = 8
        Me.trackQuantityToExport.TickFrequency = 10
        '
        'txtQuantityToExport
        '
        Me.txtQuantityToExport.Location = New System.Drawing.Point(150, 101)
        Me.txtQuantityToExport.Name = "txtQuantityToExport"
        Me.txtQuantityToExport.Size = New System.Drawing.Size(85, 22)
        Me.txtQuantityToExport.StateCommon.Content.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
        Me.txtQuantityToExport.TabIndex = 7
        Me.txtQuantityToExport.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtQuantityToExport.ThousandsSeparator = True
        '
        'KryptonLabel5
        '
        Me.KryptonLabel5.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.KryptonLabel5.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitlePanel
        Me.KryptonLabel5.Location = New System.Drawing.Point(105, 69)
        Me.KryptonLabel5.Name = "KryptonLabel5"
        Me.KryptonLabel5.Size = New System.Drawing.Size(175, 29)
        Me.KryptonLabel5.TabIndex = 5
        Me.KryptonLabel5.Values.Text = "Quantity to Export"
        '
        'btnExportLicenseNow
        '
        Me.btnExportLicenseNow.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExportLicenseNow.Location = New System.Drawing.Point(111, 247)
        Me.btnExportLicenseNow.Name = "btnExportLicenseNow"
        Me.btnExportLicenseNow.Size = New System.Drawing.Size(163, 37)
        Me.btnExportLicenseNow.TabIndex = 3
        Me.btnExportLicenseNow.Values.Text = "Export License"
        '
        'txtExportToHostKey
        '
        Me.txtExportToHostKey.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtExportToHostKey.Location = New System.Drawing.Point(21, 208)
        Me.txtExportToHostKey.Name = "txtExportToHostKey"
        Me.txtExportToHostKey.NullText = Nothing
        Me.txtExportToHostKey.NullTextAlignment = System.Drawing.StringAlignment.Near
        Me.txtExportToHostKey.NullTextColor = System.Drawing.Color.Empty
        Me.txtExportToHostKey.NullTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtExportToHostKey.NullTextVerticalAlignment = System.Drawing.StringAlignment.Near
        Me.txtExportToHostKey.Size = New System.Drawing.Size(342, 25)
        Me.txtExportToHostKey.StateCommon.Content.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtExportToHostKey.StateCommon.Content.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Inherit
        Me.txtExportToHostKey.TabIndex = 2
        '
        'lblHostKeyOfDestinationHost
        '
        Me.lblHostKeyOfDestinationHost.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblHostKeyOfDestinationHost.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitlePanel
        Me.lblHostKeyOfDestinationHost.Location = New System.Drawing.Point(62, 178)
        Me.lblHostKeyOfDestinationHost.Name = "lblHostKeyOfDestinationHost"
        Me.lblHostKeyOfDestinationHost.Size = New System.Drawing.Size(261, 29)
        Me.lblHostKeyOfDestinationHost.TabIndex = 1
        Me.lblHostKeyOfDestinationHost.Values.Text = "HostKey of destination host:"
        '
        'KryptonWrapLabelLicensesAreHostspecificInOrderToExportTheLicenseFromThisHostThehostkeyOfTheDestinationIsRequired
        '
        Me.KryptonWrapLabelLicensesAreHostspecificInOrderToExportTheLicenseFromThisHostThehostkeyOfTheDestinationIsRequired.AutoSize = False
        Me.KryptonWrapLabelLicensesAreHostspecificInOrderToExportTheLicenseFromThisHostThehostkeyOfTheDestinationIsRequired.Dock = System.Windows.Forms.DockStyle.Top
        Me.KryptonWrapLabelLicensesAreHostspecificInOrderToExportTheLicenseFromThisHostThehostkeyOfTheDestinationIsRequired.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.KryptonWrapLabelLicensesAreHostspecificInOrderToExportTheLicenseFromThisHostThehostkeyOfTheDestinationIsRequired.ForeColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.KryptonWrapLabelLicensesAreHostspecificInOrderToExportTheLicenseFromThisHostThehostkeyOfTheDestinationIsRequired.Location = New System.Drawing.Point(0, 0)
        Me.KryptonWrapLabelLicensesAreHostspecificInOrderToExportTheLicenseFromThisHostThehostkeyOfTheDestinationIsRequired.Name = "KryptonWrapLabelLicensesAreHostspecificInOrderToExportTheLicenseFromThisHostThehostkeyOfTheDestinationIsRequired"
        Me.KryptonWrapLabelLicensesAreHostspecificInOrderToExportTheLicenseFromThisHostThehostkeyOfTheDestinationIsRequired.Padding = New System.Windows.Forms.Padding(8)
        Me.KryptonWrapLabelLicensesAreHostspecificInOrderToExportTheLicenseFromThisHostThehostkeyOfTheDestinationIsRequired.Size = New System.Drawing.Size(384, 65)
        Me.KryptonWrapLabelLicensesAreHostspecificInOrderToExportTheLicenseFromThisHostThehostkeyOfTheDestinationIsRequired.Text = "Licenses are host-specific.  In order to export licenses from this host, the ""hostkey"" of the destination host is required." &
    Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "The ""hostkey"" can be seen and copied from the initial pane of this dialog."
        '
        'pnlImportLicenseDetail
        '
        Me.pnlImportLicenseDetail.Address = "100 Sample Street" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Suite 100" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Sample City, 00000" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "USA"
        Me.pnlImportLicenseDetail.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlImportLicenseDetail.Company = "Contoso"
        Me.pnlImportLicenseDetail.ContactEmail = "sam.sample@contoso.example"
        Me.pnlImportLicenseDetail.ContactName = "Sam Sample"
        Me.pnlImportLicenseDetail.ContactPhone = "555-000-0000"
        Me.pnlImportLicenseDetail.ExpireDate = New Date(2020, 12, 26, 0, 0, 0, 0)
        Me.pnlImportLicenseDetail.LicenseID = "00000000-0000-0000-0000-000000000000"
        Me.pnlImportLicenseDetail.LicenseType = ""
        Me.pnlImportLicenseDetail.Location = New System.Drawing.Point(14, 40)
        Me.pnlImportLicenseDetail.MaximumSize = New System.Drawing.Size(0, 281)
        Me.pnlImportLicenseDetail.MinimumSize = New System.Drawing.Size(400, 281)
        Me.pnlImportLicenseDetail.Name = "pnlImportLicenseDetail"
        Me.pnlImportLicenseDetail.PurchaseDate = New Date(2019, 12, 26, 0, 0, 0, 0)
        Me.pnlImportLicenseDetail.Size = New System.Drawing.Size(400, 281)
        Me.pnlImportLicenseDetail.TabIndex = 6
        '
        'pnlInstallThisLicenseDetail
        '
        Me.pnlInstallThisLicenseDetail.Address = "100 Sample Street" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Suite 100" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Sample City, 00000" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "USA"
        Me.pnlInstallThisLicenseDetail.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlInstallThisLicenseDetail.Company = "Contoso"
        Me.pnlInstallThisLicenseDetail.ContactEmail = "sam.sample@contoso.example"
        Me.pnlInstallThisLicenseDetail.ContactName = "Sam Sample"
        Me.pnlInstallThisLicenseDetail.ContactPhone = "555-000-0000"
        Me.pnlInstallThisLicenseDetail.ExpireDate = New Date(2020, 12, 26, 0, 0, 0, 0)
        Me.pnlInstallThisLicenseDetail.LicenseID = "00000000-0000-0000-0000-000000000000"
        Me.pnlInstallThisLicenseDetail.LicenseType = ""
        Me.pnlInstallThisLicenseDetail.Location = New System.Drawing.Point(14, 61)
        Me.pnlInstallThisLicenseDetail.MaximumSize = New System.Drawing.Size(0, 281)
        Me.pnlInstallThisLicenseDetail.MinimumSize = New System.Drawing.Size(400, 281)
        Me.pnlInstallThisLicenseDetail.Name = "pnlInstallThisLicenseDetail"
        Me.pnlInstallThisLicenseDetail.PurchaseDate = New Date(2019, 12, 26, 0, 0, 0, 0)
        Me.pnlInstallThisLicenseDetail.Size = New System.Drawing.Size(400, 281)
        Me.pnlInstallThisLicenseDetail.TabIndex = 5
        '
        'pnlInstalledLicenseDetail
        '
        Me.pnlInstalledLicenseDetail.Address = "100 Sample Street" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Suite 100" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Sample City, 00000" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "USA"
        Me.pnlInstalledLicenseDetail.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.pnlInstalledLicenseDetail.Company = "Contoso"
        Me.pnlInstalledLicenseDetail.ContactEmail = "sam.sample@contoso.example"
        Me.pnlInstalledLicenseDetail.ContactName = "Sam Sample"
        Me.pnlInstalledLicenseDetail.ContactPhone = "555-000-0000"
        Me.pnlInstalledLicenseDetail.ExpireDate = New Date(2020, 12, 26, 0, 0, 0, 0)
        Me.pnlInstalledLicenseDetail.LicenseID = "00000000-0000-0000-0000-000000000000"
        Me.pnlInstalledLicenseDetail.LicenseType = ""
        Me.pnlInstalledLicenseDetail.Location = New System.Drawing.Point(14, 47)
        Me.pnlInstalledLicenseDetail.MaximumSize = New System.Drawing.Size(0, 281)
        Me.pnlInstalledLicenseDetail.MinimumSize = New System.Drawing.Size(400, 281)
        Me.pnlInstalledLicenseDetail.Name = "pnlInstalledLicenseDetail"
        Me.pnlInstalledLicenseDetail.PurchaseDate = New Date(2019, 12, 26, 0, 0, 0, 0)
        Me.pnlInstalledLicenseDetail.Size = New System.Drawing.Size(400, 281)
        Me.pnlInstalledLicenseDetail.TabIndex = 0
        '
        'pageHomeLicensing
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.grpLicensing)
        Me.Controls.Add(Me.grpImportLicensePreview)
        Me.Controls.Add(Me.grpInstallLicense)
        Me.Controls.Add(Me.grpNewLicenseRequest)
        Me.Controls.Add(Me.grpInstalledLicenses)
        Me.Controls.Add(Me.grpExportLicense)
        Me.MinimumSize = New System.Drawing.Size(436, 470)
        Me.Name = "pageHomeLicensing"
        Me.Size = New System.Drawing.Size(436, 470)
        CType(Me.grpLicensing.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpLicensing.Panel.ResumeLayout(False)
        CType(Me.grpLicensing, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpLicensing.ResumeLayout(False)
        CType(Me.grpHostKey.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpHostKey.Panel.ResumeLayout(False)
        Me.grpHostKey.Panel.PerformLayout()
        CType(Me.grpHostKey, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpHostKey.ResumeLayout(False)
        CType(Me.grpInstalledLicenses.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpInstalledLicenses.Panel.ResumeLayout(False)
        CType(Me.grpInstalledLicenses, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpInstalledLicenses.ResumeLayout(False)
        CType(Me.grpNewLicenseRequest.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpNewLicenseRequest.Panel.ResumeLayout(False)
        Me.grpNewLicenseRequest.Panel.PerformLayout()
        CType(Me.grpNewLicenseRequest, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpNewLicenseRequest.ResumeLayout(False)
        CType(Me.pnlRequestDetail, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlRequestDetail.ResumeLayout(False)
        CType(Me.pnlCompany, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlCompany.ResumeLayout(False)
        Me.pnlCompany.PerformLayout()
        CType(Me.KryptonPanel4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonPanel4.ResumeLayout(False)
        Me.KryptonPanel4.PerformLayout()
        CType(Me.KryptonPanel3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonPanel3.ResumeLayout(False)
        Me.KryptonPanel3.PerformLayout()
        CType(Me.KryptonPanel2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonPanel2.ResumeLayout(False)
        Me.KryptonPanel2.PerformLayout()
        CType(Me.KryptonPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonPanel1.ResumeLayout(False)
        Me.KryptonPanel1.PerformLayout()
        CType(Me.grpRequestKey.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpRequestKey.Panel.ResumeLayout(False)
        Me.grpRequestKey.Panel.PerformLayout()
        CType(Me.grpRequestKey, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpRequestKey.ResumeLayout(False)
        CType(Me.grpInstallLicense.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpInstallLicense.Panel.ResumeLayout(False)
        CType(Me.grpInstallLicense, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpInstallLicense.ResumeLayout(False)
        CType(Me.pnlInstallLicenseKey, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlInstallLicenseKey.ResumeLayout(False)
        Me.pnlInstallLicenseKey.PerformLayout()
        CType(Me.grpImportLicensePreview.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpImportLicensePreview.Panel.ResumeLayout(False)
        CType(Me.grpImportLicensePreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpImportLicensePreview.ResumeLayout(False)
        CType(Me.grpExportLicense.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpExportLicense.Panel.ResumeLayout(False)
        Me.grpExportLicense.Panel.PerformLayout()
        CType(Me.grpExportLicense, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpExportLicense.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents grpLicensing As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Private WithEvents btnImportLicense As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents btnExportLicense As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents KryptonBorderEdge1 As ComponentFactory.Krypton.Toolkit.KryptonBorderEdge
    Private WithEvents btnViewLicenses As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents edgeSpacer1 As ComponentFactory.Krypton.Toolkit.KryptonBorderEdge
    Private WithEvents btnInstallLicense As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents btnCreateLicenseRequest As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents grpInstalledLicenses As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Friend WithEvents btnCloseLicenseViewer As ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup
    Private WithEvents grpNewLicenseRequest As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Private WithEvents KryptonPanel4 As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Private WithEvents txtRequestContactEmail As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Private WithEvents KryptonLabel4 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonPanel3 As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Private WithEvents txtRequestContactPhone As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Private WithEvents KryptonLabel3 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonPanel2 As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Private WithEvents txtRequestContactName As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Private WithEvents KryptonLabel2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonPanel1 As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Private WithEvents txtRequestCompanyAddress As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Private WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents pnlCompany As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Private WithEvents txtRequestCompanyName As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Private WithEvents lblCompanyName As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents btnRequestCreateKey As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents btnCloseRequestForm As ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup
    Private WithEvents grpInstallLicense As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Friend WithEvents btnCancelLicenseInstall As ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup
    Private WithEvents grpImportLicensePreview As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Friend WithEvents btnImportCancel As ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup
    Friend WithEvents btnImportOk As ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup
    Private WithEvents pnlRequestDetail As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Private WithEvents grpRequestKey As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Friend WithEvents btnCopyRequestKey As ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup
    Private WithEvents txtRequestKey As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Private WithEvents lblNOTEAllFieldsAreRequired As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonWrapLabelCopyAndUseThisRequestKeyWhenPurchasingPurchasesCanBeMadeOnlineAtHttpswwwellerixcompurchasepfat As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
    Private WithEvents grpExportLicense As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Friend WithEvents btnExportCancel As ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup
    Private WithEvents btnExportLicenseNow As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents txtExportToHostKey As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Private WithEvents lblHostKeyOfDestinationHost As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonWrapLabelLicensesAreHostspecificInOrderToExportTheLicenseFromThisHostThehostkeyOfTheDestinationIsRequired As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
    Private WithEvents grpHostKey As ComponentFactory.Krypton.Toolkit.KryptonGroupBox
    Private WithEvents txtHostKey As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents btnHostKeyCopy As ComponentFactory.Krypton.Toolkit.ButtonSpecAny
    Private WithEvents lblHostKey As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonBorderEdge2 As ComponentFactory.Krypton.Toolkit.KryptonBorderEdge
    Friend WithEvents pnlInstallThisLicenseDetail As pnlLicenseDetail
    Private WithEvents pnlInstallLicenseKey As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Private WithEvents btnVerifyLicenseKey As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents txtLicenseKeyToInstall As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Private WithEvents lbl As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents btnInstallThisLicense As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents pnlInstalledLicenseDetail As pnlLicenseDetail
    Private WithEvents KryptonLabel5 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents lblQuantityMax As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents lblQuantityZero As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents trackQuantityToExport As ComponentFactory.Krypton.Toolkit.KryptonTrackBar
    Private WithEvents txtQuantityToExport As ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown
    Friend WithEvents pnlImportLicenseDetail As pnlLicenseDetail
End Class
