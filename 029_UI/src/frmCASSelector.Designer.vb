Partial Class frmCASSelector
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCASSelector))
        Dim UltraTreeNode1 As Infragistics.Win.UltraWinTree.UltraTreeNode = New Infragistics.Win.UltraWinTree.UltraTreeNode
        Dim UltraTreeNode2 As Infragistics.Win.UltraWinTree.UltraTreeNode = New Infragistics.Win.UltraWinTree.UltraTreeNode
        Dim UltraTreeNode3 As Infragistics.Win.UltraWinTree.UltraTreeNode = New Infragistics.Win.UltraWinTree.UltraTreeNode
        Dim UltraTreeNode4 As Infragistics.Win.UltraWinTree.UltraTreeNode = New Infragistics.Win.UltraWinTree.UltraTreeNode
        Dim UltraTreeNode5 As Infragistics.Win.UltraWinTree.UltraTreeNode = New Infragistics.Win.UltraWinTree.UltraTreeNode
        Dim Override1 As Infragistics.Win.UltraWinTree.Override = New Infragistics.Win.UltraWinTree.Override
        Dim UltraTreeNode6 As Infragistics.Win.UltraWinTree.UltraTreeNode = New Infragistics.Win.UltraWinTree.UltraTreeNode
        Dim UltraTreeNode7 As Infragistics.Win.UltraWinTree.UltraTreeNode = New Infragistics.Win.UltraWinTree.UltraTreeNode
        Dim UltraTreeNode8 As Infragistics.Win.UltraWinTree.UltraTreeNode = New Infragistics.Win.UltraWinTree.UltraTreeNode
        Dim Override2 As Infragistics.Win.UltraWinTree.Override = New Infragistics.Win.UltraWinTree.Override
        Dim Override3 As Infragistics.Win.UltraWinTree.Override = New Infragistics.Win.UltraWinTree.Override
        Dim UltraTreeNode9 As Infragistics.Win.UltraWinTree.UltraTreeNode = New Infragistics.Win.UltraWinTree.UltraTreeNode
        Dim UltraTreeNode10 As Infragistics.Win.UltraWinTree.UltraTreeNode = New Infragistics.Win.UltraWinTree.UltraTreeNode
        Dim UltraTreeNode11 As Infragistics.Win.UltraWinTree.UltraTreeNode = New Infragistics.Win.UltraWinTree.UltraTreeNode
        Dim UltraTreeNode12 As Infragistics.Win.UltraWinTree.UltraTreeNode = New Infragistics.Win.UltraWinTree.UltraTreeNode
        Dim Override4 As Infragistics.Win.UltraWinTree.Override = New Infragistics.Win.UltraWinTree.Override
        Dim UltraTreeNode13 As Infragistics.Win.UltraWinTree.UltraTreeNode = New Infragistics.Win.UltraWinTree.UltraTreeNode
        Dim Override5 As Infragistics.Win.UltraWinTree.Override = New Infragistics.Win.UltraWinTree.Override
        Dim UltraTreeNode14 As Infragistics.Win.UltraWinTree.UltraTreeNode = New Infragistics.Win.UltraWinTree.UltraTreeNode
        Dim UltraTreeNode15 As Infragistics.Win.UltraWinTree.UltraTreeNode = New Infragistics.Win.UltraWinTree.UltraTreeNode
        Dim Override6 As Infragistics.Win.UltraWinTree.Override = New Infragistics.Win.UltraWinTree.Override
        Dim UltraTreeNode16 As Infragistics.Win.UltraWinTree.UltraTreeNode = New Infragistics.Win.UltraWinTree.UltraTreeNode
        Dim Override7 As Infragistics.Win.UltraWinTree.Override = New Infragistics.Win.UltraWinTree.Override
        Dim Override8 As Infragistics.Win.UltraWinTree.Override = New Infragistics.Win.UltraWinTree.Override
        Dim UltraTreeNode17 As Infragistics.Win.UltraWinTree.UltraTreeNode = New Infragistics.Win.UltraWinTree.UltraTreeNode
        Dim UltraTreeNode18 As Infragistics.Win.UltraWinTree.UltraTreeNode = New Infragistics.Win.UltraWinTree.UltraTreeNode
        Dim UltraTreeNode19 As Infragistics.Win.UltraWinTree.UltraTreeNode = New Infragistics.Win.UltraWinTree.UltraTreeNode
        Dim UltraTreeNode20 As Infragistics.Win.UltraWinTree.UltraTreeNode = New Infragistics.Win.UltraWinTree.UltraTreeNode
        Dim UltraTreeNode21 As Infragistics.Win.UltraWinTree.UltraTreeNode = New Infragistics.Win.UltraWinTree.UltraTreeNode
        Dim Override9 As Infragistics.Win.UltraWinTree.Override = New Infragistics.Win.UltraWinTree.Override
        Dim UltraTreeNode22 As Infragistics.Win.UltraWinTree.UltraTreeNode = New Infragistics.Win.UltraWinTree.UltraTreeNode
        Dim UltraTreeNode23 As Infragistics.Win.UltraWinTree.UltraTreeNode = New Infragistics.Win.UltraWinTree.UltraTreeNode
        Dim UltraTreeNode24 As Infragistics.Win.UltraWinTree.UltraTreeNode = New Infragistics.Win.UltraWinTree.UltraTreeNode
        Dim Override10 As Infragistics.Win.UltraWinTree.Override = New Infragistics.Win.UltraWinTree.Override
        Dim Override11 As Infragistics.Win.UltraWinTree.Override = New Infragistics.Win.UltraWinTree.Override
        Dim UltraTreeNode25 As Infragistics.Win.UltraWinTree.UltraTreeNode = New Infragistics.Win.UltraWinTree.UltraTreeNode
        Dim UltraTreeNode26 As Infragistics.Win.UltraWinTree.UltraTreeNode = New Infragistics.Win.UltraWinTree.UltraTreeNode
        Dim UltraTreeNode27 As Infragistics.Win.UltraWinTree.UltraTreeNode = New Infragistics.Win.UltraWinTree.UltraTreeNode
        Dim UltraTreeNode28 As Infragistics.Win.UltraWinTree.UltraTreeNode = New Infragistics.Win.UltraWinTree.UltraTreeNode
        Dim Override12 As Infragistics.Win.UltraWinTree.Override = New Infragistics.Win.UltraWinTree.Override
        Dim UltraTreeNode29 As Infragistics.Win.UltraWinTree.UltraTreeNode = New Infragistics.Win.UltraWinTree.UltraTreeNode
        Dim Override13 As Infragistics.Win.UltraWinTree.Override = New Infragistics.Win.UltraWinTree.Override
        Dim UltraTreeNode30 As Infragistics.Win.UltraWinTree.UltraTreeNode = New Infragistics.Win.UltraWinTree.UltraTreeNode
        Dim UltraTreeNode31 As Infragistics.Win.UltraWinTree.UltraTreeNode = New Infragistics.Win.UltraWinTree.UltraTreeNode
        Dim Override14 As Infragistics.Win.UltraWinTree.Override = New Infragistics.Win.UltraWinTree.Override
        Dim UltraTreeNode32 As Infragistics.Win.UltraWinTree.UltraTreeNode = New Infragistics.Win.UltraWinTree.UltraTreeNode
        Dim Override15 As Infragistics.Win.UltraWinTree.Override = New Infragistics.Win.UltraWinTree.Override
        Dim Override16 As Infragistics.Win.UltraWinTree.Override = New Infragistics.Win.UltraWinTree.Override
        Me.lblMain = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
        Me.KryptonWrapLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
        Me.pnl2010 = New ComponentFactory.Krypton.Toolkit.KryptonPanel
        Me.lblSearchingAD = New System.Windows.Forms.Label
        Me.picSearchingAD = New System.Windows.Forms.PictureBox
        Me.pnl2013 = New ComponentFactory.Krypton.Toolkit.KryptonPanel
        Me.pnlExcludedHosts = New ComponentFactory.Krypton.Toolkit.KryptonPanel
        Me.grp2013Selector = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
        Me.btn2013SelectorOk = New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup
        Me.btn2013SelectorCancel = New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup
        Me.btnGet2013ExclusionsFromOtherHost = New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup
        Me.grp2013OtherHosts = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
        Me.list2013OtherHosts = New ComponentFactory.Krypton.Toolkit.KryptonListBox
        Me.tv2013 = New Infragistics.Win.UltraWinTree.UltraTree
        Me.grp2010Selector = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
        Me.btn2010SelectorOK = New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup
        Me.btn2010SelectorCancel = New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup
        Me.btnGet2010ExclusionsFromOtherHost = New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup
        Me.grp2010OtherHosts = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
        Me.list2010OtherHosts = New ComponentFactory.Krypton.Toolkit.KryptonListBox
        Me.tv2010 = New Infragistics.Win.UltraWinTree.UltraTree
        Me.grpExcludedHosts = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
        Me.btnRemoveSelected = New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup
        Me.lvExcluded = New System.Windows.Forms.ListView
        Me.colExcludedName = New System.Windows.Forms.ColumnHeader
        Me.colExcludedSite = New System.Windows.Forms.ColumnHeader
        Me.colExcludedMigHost = New System.Windows.Forms.ColumnHeader
        Me.colExcludedDate = New System.Windows.Forms.ColumnHeader
        Me.colExcludedVersion = New System.Windows.Forms.ColumnHeader
        Me.images16 = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlExcludeDesc = New ComponentFactory.Krypton.Toolkit.KryptonPanel
        Me.btnChooseHost = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.KryptonWrapLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
        Me.hdrNav = New ComponentFactory.Krypton.Toolkit.KryptonHeader
        Me.btnCancel = New ComponentFactory.Krypton.Toolkit.ButtonSpecAny
        Me.btnPrev = New ComponentFactory.Krypton.Toolkit.ButtonSpecAny
        Me.btnNext = New ComponentFactory.Krypton.Toolkit.ButtonSpecAny
        Me.btnSave = New ComponentFactory.Krypton.Toolkit.ButtonSpecAny
        Me.pnlStart = New ComponentFactory.Krypton.Toolkit.KryptonPanel
        Me.KryptonWrapLabel3 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
        CType(Me.pnl2010, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnl2010.SuspendLayout()
        CType(Me.picSearchingAD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnl2013, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnl2013.SuspendLayout()
        CType(Me.pnlExcludedHosts, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlExcludedHosts.SuspendLayout()
        CType(Me.grp2013Selector, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grp2013Selector.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grp2013Selector.Panel.SuspendLayout()
        Me.grp2013Selector.SuspendLayout()
        CType(Me.grp2013OtherHosts, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grp2013OtherHosts.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grp2013OtherHosts.Panel.SuspendLayout()
        Me.grp2013OtherHosts.SuspendLayout()
        CType(Me.tv2013, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grp2010Selector, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grp2010Selector.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grp2010Selector.Panel.SuspendLayout()
        Me.grp2010Selector.SuspendLayout()
        CType(Me.grp2010OtherHosts, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grp2010OtherHosts.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grp2010OtherHosts.Panel.SuspendLayout()
        Me.grp2010OtherHosts.SuspendLayout()
        CType(Me.tv2010, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpExcludedHosts, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpExcludedHosts.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpExcludedHosts.Panel.SuspendLayout()
        Me.grpExcludedHosts.SuspendLayout()
        CType(Me.pnlExcludeDesc, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlExcludeDesc.SuspendLayout()
        CType(Me.pnlStart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlStart.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblMain
        '
        Me.lblMain.AutoSize = False
        Me.lblMain.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMain.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.lblMain.Location = New System.Drawing.Point(5, 4)
        Me.lblMain.Name = "lblMain"
        Me.lblMain.Size = New System.Drawing.Size(787, 335)
        Me.lblMain.StateCommon.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMain.Text = resources.GetString("lblMain.Text")
        '
        'KryptonWrapLabel1
        '
        Me.KryptonWrapLabel1.AutoSize = False
        Me.KryptonWrapLabel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.KryptonWrapLabel1.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.KryptonWrapLabel1.Location = New System.Drawing.Point(0, 0)
        Me.KryptonWrapLabel1.Name = "KryptonWrapLabel1"
        Me.KryptonWrapLabel1.Size = New System.Drawing.Size(795, 395)
        Me.KryptonWrapLabel1.StateCommon.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel1.Text = resources.GetString("KryptonWrapLabel1.Text")
        '
        'pnl2010
        '
        Me.pnl2010.Controls.Add(Me.lblMain)
        Me.pnl2010.Location = New System.Drawing.Point(11, 5)
        Me.pnl2010.Name = "pnl2010"
        Me.pnl2010.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.ProfessionalSystem
        Me.pnl2010.PanelBackStyle = ComponentFactory.Krypton.Toolkit.PaletteBackStyle.PanelAlternate
        Me.pnl2010.Size = New System.Drawing.Size(795, 396)
        Me.pnl2010.TabIndex = 2
        '
        'lblSearchingAD
        '
        Me.lblSearchingAD.AutoEllipsis = True
        Me.lblSearchingAD.BackColor = System.Drawing.Color.FromArgb(CType(CType(232, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.lblSearchingAD.Font = New System.Drawing.Font("Segoe UI", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSearchingAD.Location = New System.Drawing.Point(77, 250)
        Me.lblSearchingAD.Name = "lblSearchingAD"
        Me.lblSearchingAD.Size = New System.Drawing.Size(639, 25)
        Me.lblSearchingAD.TabIndex = 2
        Me.lblSearchingAD.Text = "Please wait...searching AD"
        Me.lblSearchingAD.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'picSearchingAD
        '
        Me.picSearchingAD.Image = CType(resources.GetObject("picSearchingAD.Image"), System.Drawing.Image)
        Me.picSearchingAD.Location = New System.Drawing.Point(72, 234)
        Me.picSearchingAD.Name = "picSearchingAD"
        Me.picSearchingAD.Size = New System.Drawing.Size(651, 105)
        Me.picSearchingAD.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picSearchingAD.TabIndex = 1
        Me.picSearchingAD.TabStop = False
        '
        'pnl2013
        '
        Me.pnl2013.Controls.Add(Me.KryptonWrapLabel1)
        Me.pnl2013.Location = New System.Drawing.Point(9, 5)
        Me.pnl2013.Name = "pnl2013"
        Me.pnl2013.PanelBackStyle = ComponentFactory.Krypton.Toolkit.PaletteBackStyle.PanelAlternate
        Me.pnl2013.Size = New System.Drawing.Size(795, 396)
        Me.pnl2013.TabIndex = 3
        '
        'pnlExcludedHosts
        '
        Me.pnlExcludedHosts.Controls.Add(Me.grp2013Selector)
        Me.pnlExcludedHosts.Controls.Add(Me.grp2010Selector)
        Me.pnlExcludedHosts.Controls.Add(Me.grpExcludedHosts)
        Me.pnlExcludedHosts.Controls.Add(Me.pnlExcludeDesc)
        Me.pnlExcludedHosts.Location = New System.Drawing.Point(9, 5)
        Me.pnlExcludedHosts.Name = "pnlExcludedHosts"
        Me.pnlExcludedHosts.PanelBackStyle = ComponentFactory.Krypton.Toolkit.PaletteBackStyle.PanelAlternate
        Me.pnlExcludedHosts.Size = New System.Drawing.Size(795, 396)
        Me.pnlExcludedHosts.TabIndex = 4
        '
        'grp2013Selector
        '
        Me.grp2013Selector.AutoCollapseArrow = False
        Me.grp2013Selector.ButtonSpecs.AddRange(New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup() {Me.btn2013SelectorOk, Me.btn2013SelectorCancel, Me.btnGet2013ExclusionsFromOtherHost})
        Me.grp2013Selector.Location = New System.Drawing.Point(104, 57)
        Me.grp2013Selector.Name = "grp2013Selector"
        Me.grp2013Selector.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2010Silver
        '
        'grp2013Selector.Panel
        '
        Me.grp2013Selector.Panel.Controls.Add(Me.grp2013OtherHosts)
        Me.grp2013Selector.Panel.Controls.Add(Me.tv2013)
        Me.grp2013Selector.Size = New System.Drawing.Size(586, 282)
        Me.grp2013Selector.TabIndex = 6
        Me.grp2013Selector.ValuesPrimary.Heading = "Select a CAS or Certificate Host name to exclude"
        Me.grp2013Selector.ValuesPrimary.Image = Nothing
        Me.grp2013Selector.ValuesSecondary.Heading = ""
        Me.grp2013Selector.Visible = False
        '
        'btn2013SelectorOk
        '
        Me.btn2013SelectorOk.Enabled = ComponentFactory.Krypton.Toolkit.ButtonEnabled.Container
        Me.btn2013SelectorOk.HeaderLocation = ComponentFactory.Krypton.Toolkit.HeaderLocation.SecondaryHeader
        Me.btn2013SelectorOk.Text = "&OK"
        Me.btn2013SelectorOk.UniqueName = "B6B2D437C0814E4B7493BAD24674C72A"
        '
        'btn2013SelectorCancel
        '
        Me.btn2013SelectorCancel.HeaderLocation = ComponentFactory.Krypton.Toolkit.HeaderLocation.SecondaryHeader
        Me.btn2013SelectorCancel.Text = "&Cancel"
        Me.btn2013SelectorCancel.UniqueName = "5DFAF0C4738D4ABB51B9A083ACAC09DB"
        '
        'btnGet2013ExclusionsFromOtherHost
        '
        Me.btnGet2013ExclusionsFromOtherHost.Edge = ComponentFactory.Krypton.Toolkit.PaletteRelativeEdgeAlign.Near
        Me.btnGet2013ExclusionsFromOtherHost.HeaderLocation = ComponentFactory.Krypton.Toolkit.HeaderLocation.SecondaryHeader
        Me.btnGet2013ExclusionsFromOtherHost.Style = ComponentFactory.Krypton.Toolkit.PaletteButtonStyle.Standalone
        Me.btnGet2013ExclusionsFromOtherHost.Text = "Select exclusions from another migration host"
        Me.btnGet2013ExclusionsFromOtherHost.Type = ComponentFactory.Krypton.Toolkit.PaletteButtonSpecStyle.ArrowUp
        Me.btnGet2013ExclusionsFromOtherHost.UniqueName = "66D067703E6649C73195C57BD54948CF"
        '
        'grp2013OtherHosts
        '
        Me.grp2013OtherHosts.HeaderVisibleSecondary = False
        Me.grp2013OtherHosts.Location = New System.Drawing.Point(1, 93)
        Me.grp2013OtherHosts.Name = "grp2013OtherHosts"
        '
        'grp2013OtherHosts.Panel
        '
        Me.grp2013OtherHosts.Panel.Controls.Add(Me.list2013OtherHosts)
        Me.grp2013OtherHosts.Size = New System.Drawing.Size(261, 128)
        Me.grp2013OtherHosts.TabIndex = 2
        Me.grp2013OtherHosts.ValuesPrimary.Heading = "Select a migration host"
        Me.grp2013OtherHosts.ValuesPrimary.Image = Nothing
        Me.grp2013OtherHosts.Visible = False
        '
        'list2013OtherHosts
        '
        Me.list2013OtherHosts.Dock = System.Windows.Forms.DockStyle.Fill
        Me.list2013OtherHosts.Location = New System.Drawing.Point(0, 0)
        Me.list2013OtherHosts.Name = "list2013OtherHosts"
        Me.list2013OtherHosts.Size = New System.Drawing.Size(259, 96)
        Me.list2013OtherHosts.TabIndex = 0
        '
        'tv2013
        '
        Me.tv2013.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tv2013.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.tv2013.Location = New System.Drawing.Point(0, 0)
        Me.tv2013.Name = "tv2013"
        Me.tv2013.NodeConnectorColor = System.Drawing.SystemColors.ControlDark
        UltraTreeNode3.CheckedState = System.Windows.Forms.CheckState.Checked
        UltraTreeNode4.Text = "CAS1.cool.com"
        UltraTreeNode5.Text = "CAS2.cool.com"
        UltraTreeNode3.Nodes.AddRange(New Infragistics.Win.UltraWinTree.UltraTreeNode() {UltraTreeNode4, UltraTreeNode5})
        Override1.NodeStyle = Infragistics.Win.UltraWinTree.NodeStyle.Standard
        UltraTreeNode3.Override = Override1
        UltraTreeNode3.Text = "mail.west.cool.com"
        UltraTreeNode7.Text = "CAS3.cool.com"
        UltraTreeNode8.Text = "CAS4.cool.com"
        UltraTreeNode6.Nodes.AddRange(New Infragistics.Win.UltraWinTree.UltraTreeNode() {UltraTreeNode7, UltraTreeNode8})
        Override2.NodeStyle = Infragistics.Win.UltraWinTree.NodeStyle.Standard
        UltraTreeNode6.Override = Override2
        UltraTreeNode6.Text = "mail.east.cool.com"
        UltraTreeNode2.Nodes.AddRange(New Infragistics.Win.UltraWinTree.UltraTreeNode() {UltraTreeNode3, UltraTreeNode6})
        Override3.NodeStyle = Infragistics.Win.UltraWinTree.NodeStyle.Standard
        UltraTreeNode2.Override = Override3
        UltraTreeNode2.Text = "CAS Array Names"
        Override4.NodeStyle = Infragistics.Win.UltraWinTree.NodeStyle.Standard
        UltraTreeNode12.Override = Override4
        UltraTreeNode12.Text = "CAS1.cool.com"
        Override5.NodeStyle = Infragistics.Win.UltraWinTree.NodeStyle.Standard
        UltraTreeNode13.Override = Override5
        UltraTreeNode13.Text = "CAS2.cool.com"
        UltraTreeNode11.Nodes.AddRange(New Infragistics.Win.UltraWinTree.UltraTreeNode() {UltraTreeNode12, UltraTreeNode13})
        UltraTreeNode11.Text = "Default First Site"
        UltraTreeNode15.CheckedState = System.Windows.Forms.CheckState.Checked
        Override6.NodeStyle = Infragistics.Win.UltraWinTree.NodeStyle.Standard
        UltraTreeNode15.Override = Override6
        UltraTreeNode15.Text = "CAS3.cool.com"
        Override7.NodeStyle = Infragistics.Win.UltraWinTree.NodeStyle.Standard
        UltraTreeNode16.Override = Override7
        UltraTreeNode16.Text = "CAS4.cool.com"
        UltraTreeNode14.Nodes.AddRange(New Infragistics.Win.UltraWinTree.UltraTreeNode() {UltraTreeNode15, UltraTreeNode16})
        UltraTreeNode14.Text = "Site 2"
        UltraTreeNode10.Nodes.AddRange(New Infragistics.Win.UltraWinTree.UltraTreeNode() {UltraTreeNode11, UltraTreeNode14})
        UltraTreeNode10.Text = "Sites"
        UltraTreeNode9.Nodes.AddRange(New Infragistics.Win.UltraWinTree.UltraTreeNode() {UltraTreeNode10})
        Override8.NodeStyle = Infragistics.Win.UltraWinTree.NodeStyle.Standard
        UltraTreeNode9.Override = Override8
        UltraTreeNode9.Text = "CAS Role Servers"
        UltraTreeNode1.Nodes.AddRange(New Infragistics.Win.UltraWinTree.UltraTreeNode() {UltraTreeNode2, UltraTreeNode9})
        UltraTreeNode1.Text = "Exchange 2013"
        Me.tv2013.Nodes.AddRange(New Infragistics.Win.UltraWinTree.UltraTreeNode() {UltraTreeNode1})
        Me.tv2013.Size = New System.Drawing.Size(584, 221)
        Me.tv2013.TabIndex = 0
        '
        'grp2010Selector
        '
        Me.grp2010Selector.AutoCollapseArrow = False
        Me.grp2010Selector.ButtonSpecs.AddRange(New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup() {Me.btn2010SelectorOK, Me.btn2010SelectorCancel, Me.btnGet2010ExclusionsFromOtherHost})
        Me.grp2010Selector.Location = New System.Drawing.Point(104, 57)
        Me.grp2010Selector.Name = "grp2010Selector"
        Me.grp2010Selector.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2010Silver
        '
        'grp2010Selector.Panel
        '
        Me.grp2010Selector.Panel.Controls.Add(Me.grp2010OtherHosts)
        Me.grp2010Selector.Panel.Controls.Add(Me.tv2010)
        Me.grp2010Selector.Size = New System.Drawing.Size(586, 282)
        Me.grp2010Selector.TabIndex = 7
        Me.grp2010Selector.ValuesPrimary.Heading = "Select a CAS or CAS Array Name to exclude"
        Me.grp2010Selector.ValuesPrimary.Image = Nothing
        Me.grp2010Selector.ValuesSecondary.Heading = ""
        Me.grp2010Selector.Visible = False
        '
        'btn2010SelectorOK
        '
        Me.btn2010SelectorOK.Enabled = ComponentFactory.Krypton.Toolkit.ButtonEnabled.Container
        Me.btn2010SelectorOK.HeaderLocation = ComponentFactory.Krypton.Toolkit.HeaderLocation.SecondaryHeader
        Me.btn2010SelectorOK.Text = "&OK"
        Me.btn2010SelectorOK.UniqueName = "B6B2D437C0814E4B7493BAD24674C72A"
        '
        'btn2010SelectorCancel
        '
        Me.btn2010SelectorCancel.HeaderLocation = ComponentFactory.Krypton.Toolkit.HeaderLocation.SecondaryHeader
        Me.btn2010SelectorCancel.Text = "&Cancel"
        Me.btn2010SelectorCancel.UniqueName = "5DFAF0C4738D4ABB51B9A083ACAC09DB"
        '
        'btnGet2010ExclusionsFromOtherHost
        '
        Me.btnGet2010ExclusionsFromOtherHost.Edge = ComponentFactory.Krypton.Toolkit.PaletteRelativeEdgeAlign.Near
        Me.btnGet2010ExclusionsFromOtherHost.HeaderLocation = ComponentFactory.Krypton.Toolkit.HeaderLocation.SecondaryHeader
        Me.btnGet2010ExclusionsFromOtherHost.Style = ComponentFactory.Krypton.Toolkit.PaletteButtonStyle.Standalone
        Me.btnGet2010ExclusionsFromOtherHost.Text = "Select exclusions from another migration host"
        Me.btnGet2010ExclusionsFromOtherHost.Type = ComponentFactory.Krypton.Toolkit.PaletteButtonSpecStyle.ArrowUp
        Me.btnGet2010ExclusionsFromOtherHost.UniqueName = "949B009AE0E6468ACFB43A1C96448E0B"
        '
        'grp2010OtherHosts
        '
        Me.grp2010OtherHosts.HeaderVisibleSecondary = False
        Me.grp2010OtherHosts.Location = New System.Drawing.Point(1, 93)
        Me.grp2010OtherHosts.Name = "grp2010OtherHosts"
        '
        'grp2010OtherHosts.Panel
        '
        Me.grp2010OtherHosts.Panel.Controls.Add(Me.list2010OtherHosts)
        Me.grp2010OtherHosts.Size = New System.Drawing.Size(261, 128)
        Me.grp2010OtherHosts.TabIndex = 1
        Me.grp2010OtherHosts.ValuesPrimary.Heading = "Select a migration host"
        Me.grp2010OtherHosts.ValuesPrimary.Image = Nothing
        Me.grp2010OtherHosts.Visible = False
        '
        'list2010OtherHosts
        '
        Me.list2010OtherHosts.Dock = System.Windows.Forms.DockStyle.Fill
        Me.list2010OtherHosts.Location = New System.Drawing.Point(0, 0)
        Me.list2010OtherHosts.Name = "list2010OtherHosts"
        Me.list2010OtherHosts.Size = New System.Drawing.Size(259, 96)
        Me.list2010OtherHosts.TabIndex = 0
        '
        'tv2010
        '
        Me.tv2010.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tv2010.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.tv2010.Location = New System.Drawing.Point(0, 0)
        Me.tv2010.Name = "tv2010"
        Me.tv2010.NodeConnectorColor = System.Drawing.SystemColors.ControlDark
        UltraTreeNode19.CheckedState = System.Windows.Forms.CheckState.Checked
        UltraTreeNode20.Text = "CAS1.cool.com"
        UltraTreeNode21.Text = "CAS2.cool.com"
        UltraTreeNode19.Nodes.AddRange(New Infragistics.Win.UltraWinTree.UltraTreeNode() {UltraTreeNode20, UltraTreeNode21})
        Override9.NodeStyle = Infragistics.Win.UltraWinTree.NodeStyle.Standard
        UltraTreeNode19.Override = Override9
        UltraTreeNode19.Text = "mail.west.cool.com"
        UltraTreeNode23.Text = "CAS3.cool.com"
        UltraTreeNode24.Text = "CAS4.cool.com"
        UltraTreeNode22.Nodes.AddRange(New Infragistics.Win.UltraWinTree.UltraTreeNode() {UltraTreeNode23, UltraTreeNode24})
        Override10.NodeStyle = Infragistics.Win.UltraWinTree.NodeStyle.Standard
        UltraTreeNode22.Override = Override10
        UltraTreeNode22.Text = "mail.east.cool.com"
        UltraTreeNode18.Nodes.AddRange(New Infragistics.Win.UltraWinTree.UltraTreeNode() {UltraTreeNode19, UltraTreeNode22})
        Override11.NodeStyle = Infragistics.Win.UltraWinTree.NodeStyle.Standard
        UltraTreeNode18.Override = Override11
        UltraTreeNode18.Text = "CAS Array Names"
        Override12.NodeStyle = Infragistics.Win.UltraWinTree.NodeStyle.Standard
        UltraTreeNode28.Override = Override12
        UltraTreeNode28.Text = "CAS1.cool.com"
        Override13.NodeStyle = Infragistics.Win.UltraWinTree.NodeStyle.Standard
        UltraTreeNode29.Override = Override13
        UltraTreeNode29.Text = "CAS2.cool.com"
        UltraTreeNode27.Nodes.AddRange(New Infragistics.Win.UltraWinTree.UltraTreeNode() {UltraTreeNode28, UltraTreeNode29})
        UltraTreeNode27.Text = "Default First Site"
        UltraTreeNode31.CheckedState = System.Windows.Forms.CheckState.Checked
        Override14.NodeStyle = Infragistics.Win.UltraWinTree.NodeStyle.Standard
        UltraTreeNode31.Override = Override14
        UltraTreeNode31.Text = "CAS3.cool.com"
        Override15.NodeStyle = Infragistics.Win.UltraWinTree.NodeStyle.Standard
        UltraTreeNode32.Override = Override15
        UltraTreeNode32.Text = "CAS4.cool.com"
        UltraTreeNode30.Nodes.AddRange(New Infragistics.Win.UltraWinTree.UltraTreeNode() {UltraTreeNode31, UltraTreeNode32})
        UltraTreeNode30.Text = "Site 2"
        UltraTreeNode26.Nodes.AddRange(New Infragistics.Win.UltraWinTree.UltraTreeNode() {UltraTreeNode27, UltraTreeNode30})
        UltraTreeNode26.Text = "Sites"
        UltraTreeNode25.Nodes.AddRange(New Infragistics.Win.UltraWinTree.UltraTreeNode() {UltraTreeNode26})
        Override16.NodeStyle = Infragistics.Win.UltraWinTree.NodeStyle.Standard
        UltraTreeNode25.Override = Override16
        UltraTreeNode25.Text = "CAS Role Servers"
        UltraTreeNode17.Nodes.AddRange(New Infragistics.Win.UltraWinTree.UltraTreeNode() {UltraTreeNode18, UltraTreeNode25})
        UltraTreeNode17.Text = "Exchange 2010"
        Me.tv2010.Nodes.AddRange(New Infragistics.Win.UltraWinTree.UltraTreeNode() {UltraTreeNode17})
        Me.tv2010.Size = New System.Drawing.Size(584, 221)
        Me.tv2010.TabIndex = 0
        '
        'grpExcludedHosts
        '
        Me.grpExcludedHosts.ButtonSpecs.AddRange(New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup() {Me.btnRemoveSelected})
        Me.grpExcludedHosts.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpExcludedHosts.Location = New System.Drawing.Point(288, 0)
        Me.grpExcludedHosts.Name = "grpExcludedHosts"
        Me.grpExcludedHosts.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2010Silver
        '
        'grpExcludedHosts.Panel
        '
        Me.grpExcludedHosts.Panel.Controls.Add(Me.lvExcluded)
        Me.grpExcludedHosts.Size = New System.Drawing.Size(507, 396)
        Me.grpExcludedHosts.TabIndex = 4
        Me.grpExcludedHosts.ValuesPrimary.Heading = "Excluded CASs and InteralHostNames"
        Me.grpExcludedHosts.ValuesPrimary.Image = CType(resources.GetObject("grpExcludedHosts.ValuesPrimary.Image"), System.Drawing.Image)
        Me.grpExcludedHosts.ValuesSecondary.Heading = "= not found and will be removed on save"
        Me.grpExcludedHosts.ValuesSecondary.Image = My.Resources.Resources.Warning_4______16_x_16_x_32
        '
        'btnRemoveSelected
        '
        Me.btnRemoveSelected.Enabled = ComponentFactory.Krypton.Toolkit.ButtonEnabled.Container
        Me.btnRemoveSelected.HeaderLocation = ComponentFactory.Krypton.Toolkit.HeaderLocation.SecondaryHeader
        Me.btnRemoveSelected.Image = My.Resources.Resources.removefolericon
        Me.btnRemoveSelected.Text = "Remove Selected"
        Me.btnRemoveSelected.UniqueName = "0C425FC1471F4443B3A89ED225A75B66"
        '
        'lvExcluded
        '
        Me.lvExcluded.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colExcludedName, Me.colExcludedSite, Me.colExcludedMigHost, Me.colExcludedDate, Me.colExcludedVersion})
        Me.lvExcluded.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvExcluded.FullRowSelect = True
        Me.lvExcluded.HideSelection = False
        Me.lvExcluded.Location = New System.Drawing.Point(0, 0)
        Me.lvExcluded.Name = "lvExcluded"
        Me.lvExcluded.Size = New System.Drawing.Size(505, 337)
        Me.lvExcluded.SmallImageList = Me.images16
        Me.lvExcluded.TabIndex = 3
        Me.lvExcluded.UseCompatibleStateImageBehavior = False
        Me.lvExcluded.View = System.Windows.Forms.View.Details
        '
        'colExcludedName
        '
        Me.colExcludedName.Text = "Name"
        Me.colExcludedName.Width = 121
        '
        'colExcludedSite
        '
        Me.colExcludedSite.Text = "Site"
        Me.colExcludedSite.Width = 113
        '
        'colExcludedMigHost
        '
        Me.colExcludedMigHost.Text = "Responsible Migration Host"
        Me.colExcludedMigHost.Width = 249
        '
        'colExcludedDate
        '
        Me.colExcludedDate.Text = "Date Excluded"
        '
        'colExcludedVersion
        '
        Me.colExcludedVersion.Text = "Exchange Version"
        '
        'images16
        '
        Me.images16.ImageStream = CType(resources.GetObject("images16.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.images16.TransparentColor = System.Drawing.Color.Transparent
        Me.images16.Images.SetKeyName(0, "ok 3  --  16 x 16 x 32.png")
        Me.images16.Images.SetKeyName(1, "Warning 4  --  16 x 16 x 32.png")
        '
        'pnlExcludeDesc
        '
        Me.pnlExcludeDesc.Controls.Add(Me.btnChooseHost)
        Me.pnlExcludeDesc.Controls.Add(Me.KryptonWrapLabel2)
        Me.pnlExcludeDesc.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlExcludeDesc.Location = New System.Drawing.Point(0, 0)
        Me.pnlExcludeDesc.Name = "pnlExcludeDesc"
        Me.pnlExcludeDesc.PanelBackStyle = ComponentFactory.Krypton.Toolkit.PaletteBackStyle.GridBackgroundSheet
        Me.pnlExcludeDesc.Size = New System.Drawing.Size(288, 396)
        Me.pnlExcludeDesc.StateCommon.Color1 = System.Drawing.SystemColors.Control
        Me.pnlExcludeDesc.TabIndex = 5
        '
        'btnChooseHost
        '
        Me.btnChooseHost.Location = New System.Drawing.Point(7, 360)
        Me.btnChooseHost.Name = "btnChooseHost"
        Me.btnChooseHost.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2010Silver
        Me.btnChooseHost.Size = New System.Drawing.Size(274, 28)
        Me.btnChooseHost.TabIndex = 3
        Me.btnChooseHost.Values.Text = "Browse for CAS or InternalHostName"
        '
        'KryptonWrapLabel2
        '
        Me.KryptonWrapLabel2.AutoSize = False
        Me.KryptonWrapLabel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.KryptonWrapLabel2.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.KryptonWrapLabel2.Location = New System.Drawing.Point(0, 0)
        Me.KryptonWrapLabel2.Name = "KryptonWrapLabel2"
        Me.KryptonWrapLabel2.Size = New System.Drawing.Size(288, 231)
        Me.KryptonWrapLabel2.StateCommon.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel2.Text = resources.GetString("KryptonWrapLabel2.Text")
        '
        'hdrNav
        '
        Me.hdrNav.AutoSize = False
        Me.hdrNav.ButtonSpecs.AddRange(New ComponentFactory.Krypton.Toolkit.ButtonSpecAny() {Me.btnCancel, Me.btnPrev, Me.btnNext, Me.btnSave})
        Me.hdrNav.Location = New System.Drawing.Point(9, 406)
        Me.hdrNav.Name = "hdrNav"
        Me.hdrNav.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2010Silver
        Me.hdrNav.Size = New System.Drawing.Size(795, 34)
        Me.hdrNav.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.hdrNav.StateCommon.Border.Rounding = 4
        Me.hdrNav.StateCommon.ButtonPadding = New System.Windows.Forms.Padding(6, -1, 6, -1)
        Me.hdrNav.TabIndex = 6
        Me.hdrNav.Values.Description = ""
        Me.hdrNav.Values.Heading = ""
        Me.hdrNav.Values.Image = Nothing
        '
        'btnCancel
        '
        Me.btnCancel.Edge = ComponentFactory.Krypton.Toolkit.PaletteRelativeEdgeAlign.Near
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UniqueName = "9C7F3BF1C5B441DCE9AF84B91205EA2B"
        '
        'btnPrev
        '
        Me.btnPrev.Enabled = ComponentFactory.Krypton.Toolkit.ButtonEnabled.Container
        Me.btnPrev.Text = "<&Prev"
        Me.btnPrev.UniqueName = "CBB4AF3A8375470A80832F2AFDE86835"
        '
        'btnNext
        '
        Me.btnNext.Enabled = ComponentFactory.Krypton.Toolkit.ButtonEnabled.Container
        Me.btnNext.Text = "&Next>"
        Me.btnNext.UniqueName = "D27A6B0C5F1E43F0F6B402A40B7F7E7A"
        '
        'btnSave
        '
        Me.btnSave.Text = "&Save and Close"
        Me.btnSave.UniqueName = "638D7C6298B041F1AFA42C78A121B79B"
        Me.btnSave.Visible = False
        '
        'pnlStart
        '
        Me.pnlStart.Controls.Add(Me.lblSearchingAD)
        Me.pnlStart.Controls.Add(Me.picSearchingAD)
        Me.pnlStart.Controls.Add(Me.KryptonWrapLabel3)
        Me.pnlStart.Location = New System.Drawing.Point(11, 5)
        Me.pnlStart.Name = "pnlStart"
        Me.pnlStart.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.ProfessionalSystem
        Me.pnlStart.PanelBackStyle = ComponentFactory.Krypton.Toolkit.PaletteBackStyle.PanelAlternate
        Me.pnlStart.Size = New System.Drawing.Size(795, 396)
        Me.pnlStart.TabIndex = 7
        '
        'KryptonWrapLabel3
        '
        Me.KryptonWrapLabel3.AutoSize = False
        Me.KryptonWrapLabel3.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.KryptonWrapLabel3.Location = New System.Drawing.Point(5, 4)
        Me.KryptonWrapLabel3.Name = "KryptonWrapLabel3"
        Me.KryptonWrapLabel3.Size = New System.Drawing.Size(787, 218)
        Me.KryptonWrapLabel3.StateCommon.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel3.Text = resources.GetString("KryptonWrapLabel3.Text")
        '
        'frmCASSelector
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(816, 449)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlExcludedHosts)
        Me.Controls.Add(Me.pnlStart)
        Me.Controls.Add(Me.pnl2013)
        Me.Controls.Add(Me.pnl2010)
        Me.Controls.Add(Me.hdrNav)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmCASSelector"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Exchange 2010/2013/2016/2019 CAS Selector"
        CType(Me.pnl2010, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnl2010.ResumeLayout(False)
        CType(Me.picSearchingAD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnl2013, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnl2013.ResumeLayout(False)
        CType(Me.pnlExcludedHosts, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlExcludedHosts.ResumeLayout(False)
        CType(Me.grp2013Selector.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grp2013Selector.Panel.ResumeLayout(False)
        CType(Me.grp2013Selector, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grp2013Selector.ResumeLayout(False)
        CType(Me.grp2013OtherHosts.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grp2013OtherHosts.Panel.ResumeLayout(False)
        CType(Me.grp2013OtherHosts, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grp2013OtherHosts.ResumeLayout(False)
        CType(Me.tv2013, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grp2010Selector.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grp2010Selector.Panel.ResumeLayout(False)
        CType(Me.grp2010Selector, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grp2010Selector.ResumeLayout(False)
        CType(Me.grp2010OtherHosts.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grp2010OtherHosts.Panel.ResumeLayout(False)
        CType(Me.grp2010OtherHosts, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grp2010OtherHosts.ResumeLayout(False)
        CType(Me.tv2010, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpExcludedHosts.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpExcludedHosts.Panel.ResumeLayout(False)
        CType(Me.grpExcludedHosts, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpExcludedHosts.ResumeLayout(False)
        CType(Me.pnlExcludeDesc, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlExcludeDesc.ResumeLayout(False)
        CType(Me.pnlStart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlStart.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
