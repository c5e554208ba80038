Partial Class FormMigration
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart14()
        Dim appearance60 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim appearance61 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraToolTipInfo8 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Use this button to browse for source recipients to migrate", Infragistics.Win.ToolTipImage.Info, "Browse for recipients", Infragistics.Win.DefaultableBoolean.[Default])
        Dim appearance62 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim appearance63 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim appearance64 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ValueListItem1 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem2 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem3 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem4 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem5 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem6 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem7 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem8 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem9 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem10 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem11 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem12 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem13 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem14 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem15 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem16 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem17 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem18 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim appearance65 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim appearance66 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim appearance67 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraTab17 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim appearance68 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraTab18 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim appearance69 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim appearance70 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim appearance71 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim appearance72 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim appearance73 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim appearance74 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim appearance75 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim appearance76 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim appearance77 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim appearance78 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraToolTipInfo9 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Select None", Infragistics.Win.ToolTipImage.Custom, Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim appearance79 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraToolTipInfo10 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Select All", Infragistics.Win.ToolTipImage.Custom, Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim appearance80 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim appearance81 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim appearance82 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraToolTipInfo11 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("", Infragistics.Win.ToolTipImage.Info, Nothing, Infragistics.Win.DefaultableBoolean.[False])
        Dim appearance83 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim appearance84 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim appearance85 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraToolTipInfo12 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Saves source and target matching, and any storage group assignments, to a file fo" & _
                "r later use.", Infragistics.Win.ToolTipImage.Info, Nothing, Infragistics.Win.DefaultableBoolean.[True])
        Dim appearance86 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim appearance87 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim appearance88 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim appearance89 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim appearance90 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim appearance91 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraToolTipInfo13 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Use this feature to generate reports showing storage group assignments.", Infragistics.Win.ToolTipImage.Info, Nothing, Infragistics.Win.DefaultableBoolean.[True])
        Dim appearance92 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim appearance93 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim appearance94 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraListViewSubItemColumn113 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("SourceServer")
        Dim UltraListViewSubItemColumn114 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("SourceDN")
        Dim UltraListViewSubItemColumn115 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("Department")
        Dim UltraListViewSubItemColumn116 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("manager")
        Dim UltraListViewSubItemColumn117 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("Office")
        Dim UltraListViewSubItemColumn118 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("TargetMailstoreDN")
        Dim UltraListViewSubItemColumn119 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("TargetServerName")
        Dim UltraListViewSubItemColumn120 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("TargetMailboxStore")
        Dim UltraListViewSubItemColumn121 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("TargetStorageGroup")
        Dim UltraListViewSubItemColumn122 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("State")
        Dim appearance95 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraListViewSubItemColumn123 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("IsVIP")
        Dim UltraListViewSubItemColumn124 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("SourceDataBase")
        Dim UltraListViewSubItemColumn125 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("Office365License")
        Dim appearance96 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        appearance60.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        appearance60.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        appearance60.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.btnPickSourceFromAB.HotTrackAppearance = appearance60
        Me.ConfigSettingsManager1.SetKey(Me.btnPickSourceFromAB, "")
        Me.btnPickSourceFromAB.Location = New System.Drawing.Point(533, 377)
        Me.btnPickSourceFromAB.Margin = New System.Windows.Forms.Padding(1)
        Me.btnPickSourceFromAB.Name = "btnPickSourceFromAB"
        appearance61.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        appearance61.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        appearance61.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.btnPickSourceFromAB.PressedAppearance = appearance61
        Me.ConfigSettingsManager1.SetPropertyNames(Me.btnPickSourceFromAB, Nothing)
        Me.btnPickSourceFromAB.ShowFocusRect = False
        Me.btnPickSourceFromAB.ShowOutline = False
        Me.btnPickSourceFromAB.Size = New System.Drawing.Size(150, 26)
        Me.btnPickSourceFromAB.TabIndex = 12
        Me.btnPickSourceFromAB.Text = "Pick from Address Book"
        UltraToolTipInfo8.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        UltraToolTipInfo8.ToolTipText = "Use this button to browse for source recipients to migrate"
        UltraToolTipInfo8.ToolTipTitle = "Browse for recipients"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.btnPickSourceFromAB, UltraToolTipInfo8)
        Me.btnPickSourceFromAB.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.btnPickSourceFromAB.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.btnPickSourceFromAB.Visible = False
        appearance62.FontData.Name = "Segoe UI"
        appearance62.ForeColor = System.Drawing.Color.Black
        appearance62.TextVAlignAsString = "Bottom"
        Me.UltraLabel46.Appearance = appearance62
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel46, "")
        Me.UltraLabel46.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraLabel46.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel46, "")
        Me.UltraLabel46.Location = New System.Drawing.Point(0, 30)
        Me.UltraLabel46.Name = "UltraLabel46"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel46, Nothing)
        Me.UltraLabel46.Size = New System.Drawing.Size(712, 18)
        Me.UltraLabel46.TabIndex = 1
        Me.UltraLabel46.Text = "Specify the source objects you would like to migrate"
        Me.UltraLabel46.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        appearance63.FontData.Name = "Segoe UI"
        appearance63.ForeColor = System.Drawing.Color.FromArgb(CType(CType(8, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        appearance63.TextVAlignAsString = "Bottom"
        Me.UltraLabel47.Appearance = appearance63
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel47, "")
        Me.UltraLabel47.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraLabel47.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel47, "")
        Me.UltraLabel47.Location = New System.Drawing.Point(0, 0)
        Me.UltraLabel47.Name = "UltraLabel47"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel47, Nothing)
        Me.UltraLabel47.Size = New System.Drawing.Size(712, 30)
        Me.UltraLabel47.TabIndex = 0
        Me.UltraLabel47.Text = "Source recipient selections"
        Me.UltraLabel47.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        Me.ConfigSettingsManager1.SetControlGroup(Me.pageTargetMatching, "")
        Me.pageTargetMatching.Controls.Add(Me.lblcustommatchenabled)
        Me.pageTargetMatching.Controls.Add(Me.cboUnmatched)
        Me.pageTargetMatching.Controls.Add(Me.cboMatching)
        Me.pageTargetMatching.Controls.Add(Me.tabMatchedRecipients)
        Me.pageTargetMatching.Controls.Add(Me.UltraLabel4)
        Me.pageTargetMatching.Controls.Add(Me.UltraLabel5)
        Me.ConfigSettingsManager1.SetKey(Me.pageTargetMatching, "")
        Me.pageTargetMatching.Location = New System.Drawing.Point(-10000, -10000)
        Me.pageTargetMatching.Name = "pageTargetMatching"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.pageTargetMatching, Nothing)
        Me.pageTargetMatching.Size = New System.Drawing.Size(712, 519)
        Me.pageTargetMatching.Tag = "6"
        appearance64.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblcustommatchenabled.Appearance = appearance64
        Me.lblcustommatchenabled.AutoSize = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblcustommatchenabled, "")
        Me.ConfigSettingsManager1.SetKey(Me.lblcustommatchenabled, "")
        Me.lblcustommatchenabled.Location = New System.Drawing.Point(361, 33)
        Me.lblcustommatchenabled.Name = "lblcustommatchenabled"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblcustommatchenabled, Nothing)
        Me.lblcustommatchenabled.Size = New System.Drawing.Size(217, 15)
        Me.lblcustommatchenabled.TabIndex = 2
        Me.lblcustommatchenabled.Text = "Note: Custom matching enabled via registry"
        Me.lblcustommatchenabled.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        Me.lblcustommatchenabled.Visible = False
        Me.cboUnmatched.BorderStyle = Infragistics.Win.UIElementBorderStyle.Etched
        Me.ConfigSettingsManager1.SetControlGroup(Me.cboUnmatched, "FrmMig")
        Me.cboUnmatched.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList
        Me.ConfigSettingsManager1.SetEnabled(Me.cboUnmatched, True)
        ValueListItem1.DataValue = "NoGrouping"
        ValueListItem1.DisplayText = "No Grouping"
        ValueListItem2.DataValue = "DisplayName"
        ValueListItem2.DisplayText = "Display Name"
        ValueListItem3.DataValue = "FirstName"
        ValueListItem3.DisplayText = "First Name"
        ValueListItem4.DataValue = "LastName"
        ValueListItem4.DisplayText = "Last Name"
        ValueListItem5.DataValue = "HomeServer"
        ValueListItem5.DisplayText = "Home Server"
        ValueListItem6.DataValue = "HasDelegates"
        ValueListItem6.DisplayText = "Has delegates"
        ValueListItem7.DataValue = "Department"
        ValueListItem7.DisplayText = "Department"
        ValueListItem8.DataValue = "Manager"
        ValueListItem8.DisplayText = "Manager"
        ValueListItem9.DataValue = "Office"
        ValueListItem9.DisplayText = "Office"
        Me.cboUnmatched.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem1, ValueListItem2, ValueListItem3, ValueListItem4, ValueListItem5, ValueListItem6, ValueListItem7, ValueListItem8, ValueListItem9})
        Me.ConfigSettingsManager1.SetKey(Me.cboUnmatched, "")
        Me.cboUnmatched.Location = New System.Drawing.Point(360, 53)
        Me.cboUnmatched.Name = "cboUnmatched"
        Me.cboUnmatched.NullText = "Group selections by"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.cboUnmatched, New String() {"Text"})
        Me.cboUnmatched.Size = New System.Drawing.Size(218, 20)
        Me.cboUnmatched.TabIndex = 3
        Me.cboMatching.BorderStyle = Infragistics.Win.UIElementBorderStyle.Etched
        Me.ConfigSettingsManager1.SetControlGroup(Me.cboMatching, "FrmMig")
        Me.cboMatching.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList
        Me.ConfigSettingsManager1.SetEnabled(Me.cboMatching, True)
        ValueListItem10.DataValue = "NoGrouping"
        ValueListItem10.DisplayText = "No Grouping"
        ValueListItem11.DataValue = "DisplayName"
        ValueListItem11.DisplayText = "Display Name"
        ValueListItem12.DataValue = "SourceServer"
        ValueListItem12.DisplayText = "Source Server"
        ValueListItem13.DataValue = "TargetDisplayName"
        ValueListItem13.DisplayText = "Target Display Name"
        ValueListItem14.DataValue = "TargetSamAccount"
        ValueListItem14.DisplayText = "Target SamAccount"
        ValueListItem15.DataValue = "IsTargetMailEnabled"
        ValueListItem15.DisplayText = "Is Target Mail Enabled"
        ValueListItem16.DataValue = "TargetDN"
        ValueListItem16.DisplayText = "Target DN"
        ValueListItem17.DataValue = "TargetContainer"
        ValueListItem17.DisplayText = "Target Container"
        ValueListItem18.DataValue = "TargetUPN"
        ValueListItem18.DisplayText = "Target UPN"
        Me.cboMatching.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem10, ValueListItem11, ValueListItem12, ValueListItem13, ValueListItem14, ValueListItem15, ValueListItem16, ValueListItem17, ValueListItem18})
        Me.ConfigSettingsManager1.SetKey(Me.cboMatching, "")
        Me.cboMatching.Location = New System.Drawing.Point(361, 53)
        Me.cboMatching.Name = "cboMatching"
        Me.cboMatching.NullText = "Group selections by"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.cboMatching, New String() {"Text"})
        Me.cboMatching.Size = New System.Drawing.Size(200, 20)
        Me.cboMatching.TabIndex = 4
        appearance65.BackColor = System.Drawing.Color.White
        appearance65.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(212, Byte), Integer), CType(CType(248, Byte), Integer))
        appearance65.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        appearance65.BackGradientStyle = Infragistics.Win.GradientStyle.GlassTop50
        Me.tabMatchedRecipients.ActiveTabAppearance = appearance65
        appearance66.BackColor = System.Drawing.Color.White
        Me.tabMatchedRecipients.Appearance = appearance66
        appearance67.BackColor = System.Drawing.Color.White
        Me.tabMatchedRecipients.ClientAreaAppearance = appearance67
        Me.ConfigSettingsManager1.SetControlGroup(Me.tabMatchedRecipients, "")
        Me.tabMatchedRecipients.Controls.Add(Me.UltraTabSharedControlsPage3)
        Me.tabMatchedRecipients.Controls.Add(Me.pageMatchedRecipients)
        Me.tabMatchedRecipients.Controls.Add(Me.UltraTabPageControl15)
        Me.ConfigSettingsManager1.SetKey(Me.tabMatchedRecipients, "")
        Me.tabMatchedRecipients.Location = New System.Drawing.Point(8, 58)
        Me.tabMatchedRecipients.Name = "tabMatchedRecipients"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.tabMatchedRecipients, Nothing)
        Me.tabMatchedRecipients.SharedControlsPage = Me.UltraTabSharedControlsPage3
        Me.tabMatchedRecipients.Size = New System.Drawing.Size(693, 422)
        Me.tabMatchedRecipients.TabIndex = 5
        Me.tabMatchedRecipients.TabOrientation = Infragistics.Win.UltraWinTabs.TabOrientation.TopLeft
        UltraTab17.AllowMoving = Infragistics.Win.DefaultableBoolean.[False]
        appearance68.BackColor = System.Drawing.Color.White
        appearance68.BackGradientStyle = Infragistics.Win.GradientStyle.None
        UltraTab17.ClientAreaAppearance = appearance68
        UltraTab17.TabPage = Me.pageMatchedRecipients
        UltraTab17.Text = "Matched recipients {0}"
        UltraTab18.AllowMoving = Infragistics.Win.DefaultableBoolean.[False]
        appearance69.BackColor = System.Drawing.Color.White
        appearance69.BackGradientStyle = Infragistics.Win.GradientStyle.None
        UltraTab18.ClientAreaAppearance = appearance69
        UltraTab18.TabPage = Me.UltraTabPageControl15
        UltraTab18.Text = "Unmatched recipients {0}"
        Me.tabMatchedRecipients.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab17, UltraTab18})
        Me.tabMatchedRecipients.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraTabSharedControlsPage3, "")
        Me.ConfigSettingsManager1.SetKey(Me.UltraTabSharedControlsPage3, "")
        Me.UltraTabSharedControlsPage3.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabSharedControlsPage3.Name = "UltraTabSharedControlsPage3"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraTabSharedControlsPage3, Nothing)
        Me.UltraTabSharedControlsPage3.Size = New System.Drawing.Size(689, 396)
        appearance70.FontData.Name = "Segoe UI"
        appearance70.ForeColor = System.Drawing.Color.Black
        appearance70.TextVAlignAsString = "Bottom"
        Me.UltraLabel4.Appearance = appearance70
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel4, "")
        Me.UltraLabel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraLabel4.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel4, "")
        Me.UltraLabel4.Location = New System.Drawing.Point(0, 30)
        Me.UltraLabel4.Name = "UltraLabel4"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel4, Nothing)
        Me.UltraLabel4.Size = New System.Drawing.Size(712, 22)
        Me.UltraLabel4.TabIndex = 1
        Me.UltraLabel4.Text = "Resolve source recipients to target Windows accounts"
        Me.UltraLabel4.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        appearance71.FontData.Name = "Segoe UI"
        appearance71.ForeColor = System.Drawing.Color.FromArgb(CType(CType(8, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        appearance71.TextVAlignAsString = "Bottom"
        Me.UltraLabel5.Appearance = appearance71
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel5, "")
        Me.UltraLabel5.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraLabel5.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel5, "")
        Me.UltraLabel5.Location = New System.Drawing.Point(0, 0)
        Me.UltraLabel5.Name = "UltraLabel5"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel5, Nothing)
        Me.UltraLabel5.Size = New System.Drawing.Size(712, 30)
        Me.UltraLabel5.TabIndex = 0
        Me.UltraLabel5.Text = "Target matching"
        Me.UltraLabel5.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        Me.ConfigSettingsManager1.SetControlGroup(Me.pageStoreAssignments, "")
        Me.pageStoreAssignments.Controls.Add(Me.ButSelectO365License)
        Me.pageStoreAssignments.Controls.Add(Me.ButAutoAssignExchangeDatabase)
        Me.pageStoreAssignments.Controls.Add(Me.cmdmailstoreselectnone)
        Me.pageStoreAssignments.Controls.Add(Me.cmdmailstoneselectall)
        Me.pageStoreAssignments.Controls.Add(Me.butReprovisionMailbox)
        Me.pageStoreAssignments.Controls.Add(Me.butSaveSourceAndTargetSelections)
        Me.pageStoreAssignments.Controls.Add(Me.butSetTargetStoreforSelected)
        Me.pageStoreAssignments.Controls.Add(Me.butReportMailStore)
        Me.pageStoreAssignments.Controls.Add(Me.lstvMailStoreAssigments)
        Me.pageStoreAssignments.Controls.Add(Me.UltraLabel14)
        Me.pageStoreAssignments.Controls.Add(Me.UltraLabel18)
        Me.pageStoreAssignments.Controls.Add(Me.lblAssignedRecipientsCount)
        Me.pageStoreAssignments.Controls.Add(Me.cboGroupByMailStore)
        Me.ConfigSettingsManager1.SetKey(Me.pageStoreAssignments, "")
        Me.pageStoreAssignments.Location = New System.Drawing.Point(-10000, -10000)
        Me.pageStoreAssignments.Name = "pageStoreAssignments"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.pageStoreAssignments, Nothing)
        Me.pageStoreAssignments.Size = New System.Drawing.Size(712, 519)
        Me.pageStoreAssignments.Tag = "7"
        Me.ButSelectO365License.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        appearance72.AlphaLevel = CType(56, Short)
        appearance72.BorderColor = System.Drawing.Color.RoyalBlue
        appearance72.FontData.BoldAsString = "False"
        appearance72.FontData.UnderlineAsString = "True"
        appearance72.ForeColor = System.Drawing.Color.Black
        appearance72.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        appearance72.Image = Global.UI.My.Resources.Resources.licenses_small
        appearance72.ImageAlpha = Infragistics.Win.Alpha.Opaque
        appearance72.ImageHAlign = Infragistics.Win.HAlign.Right
        appearance72.ImageVAlign = Infragistics.Win.VAlign.Middle
        appearance72.TextHAlignAsString = "Center"
        Me.ButSelectO365License.Appearance = appearance72
        Me.ButSelectO365License.ButtonStyle = Infragistics.Win.UIElementButtonStyle.FlatBorderless
        Me.ConfigSettingsManager1.SetControlGroup(Me.ButSelectO365License, "")
        Me.ButSelectO365License.Enabled = False
        appearance73.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        appearance73.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        appearance73.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.ButSelectO365License.HotTrackAppearance = appearance73
        Me.ConfigSettingsManager1.SetKey(Me.ButSelectO365License, "")
        Me.ButSelectO365License.Location = New System.Drawing.Point(607, 458)
        Me.ButSelectO365License.Name = "ButSelectO365License"
        appearance74.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        appearance74.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        appearance74.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.ButSelectO365License.PressedAppearance = appearance74
        Me.ConfigSettingsManager1.SetPropertyNames(Me.ButSelectO365License, Nothing)
        Me.ButSelectO365License.ShowFocusRect = False
        Me.ButSelectO365License.ShowOutline = False
        Me.ButSelectO365License.Size = New System.Drawing.Size(92, 22)
        Me.ButSelectO365License.TabIndex = 12
        Me.ButSelectO365License.Text = "Set License"
        Me.ButSelectO365License.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.ButSelectO365License.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.ButSelectO365License.Visible = False
        Me.ButAutoAssignExchangeDatabase.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        appearance75.AlphaLevel = CType(58, Short)
        appearance75.BorderColor = System.Drawing.Color.RoyalBlue
        appearance75.FontData.BoldAsString = "False"
        appearance75.FontData.UnderlineAsString = "True"
        appearance75.ForeColor = System.Drawing.Color.Black
        appearance75.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        appearance75.Image = Global.UI.My.Resources.Resources.SG
        appearance75.ImageAlpha = Infragistics.Win.Alpha.Opaque
        appearance75.ImageHAlign = Infragistics.Win.HAlign.Right
        appearance75.ImageVAlign = Infragistics.Win.VAlign.Middle
        appearance75.TextHAlignAsString = "Center"
        Me.ButAutoAssignExchangeDatabase.Appearance = appearance75
        Me.ButAutoAssignExchangeDatabase.ButtonStyle = Infragistics.Win.UIElementButtonStyle.FlatBorderless
        Me.ConfigSettingsManager1.SetControlGroup(Me.ButAutoAssignExchangeDatabase, "")
        appearance76.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        appearance76.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        appearance76.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.ButAutoAssignExchangeDatabase.HotTrackAppearance = appearance76
        Me.ConfigSettingsManager1.SetKey(Me.ButAutoAssignExchangeDatabase, "")
        Me.ButAutoAssignExchangeDatabase.Location = New System.Drawing.Point(62, 458)
        Me.ButAutoAssignExchangeDatabase.Name = "ButAutoAssignExchangeDatabase"
        appearance77.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        appearance77.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        appearance77.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.ButAutoAssignExchangeDatabase.PressedAppearance = appearance77
        Me.ConfigSettingsManager1.SetPropertyNames(Me.ButAutoAssignExchangeDatabase, Nothing)
        Me.ButAutoAssignExchangeDatabase.ShowFocusRect = False
        Me.ButAutoAssignExchangeDatabase.ShowOutline = False
        Me.ButAutoAssignExchangeDatabase.Size = New System.Drawing.Size(177, 22)
        Me.ButAutoAssignExchangeDatabase.TabIndex = 7
        Me.ButAutoAssignExchangeDatabase.Text = "Automatic mailbox distribution"
        Me.ButAutoAssignExchangeDatabase.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.ButAutoAssignExchangeDatabase.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.ButAutoAssignExchangeDatabase.Visible = False
        Me.cmdmailstoreselectnone.AcceptsFocus = False
        appearance78.AlphaLevel = CType(56, Short)
        appearance78.BorderColor = System.Drawing.Color.RoyalBlue
        appearance78.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        appearance78.Image = Global.UI.My.Resources.Resources.clear_all_16
        appearance78.ImageAlpha = Infragistics.Win.Alpha.Opaque
        appearance78.ImageHAlign = Infragistics.Win.HAlign.Center
        appearance78.ImageVAlign = Infragistics.Win.VAlign.Middle
        Me.cmdmailstoreselectnone.Appearance = appearance78
        Me.cmdmailstoreselectnone.ButtonStyle = Infragistics.Win.UIElementButtonStyle.FlatBorderless
        Me.ConfigSettingsManager1.SetControlGroup(Me.cmdmailstoreselectnone, "")
        Me.ConfigSettingsManager1.SetKey(Me.cmdmailstoreselectnone, "")
        Me.cmdmailstoreselectnone.Location = New System.Drawing.Point(34, 458)
        Me.cmdmailstoreselectnone.Name = "cmdmailstoreselectnone"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.cmdmailstoreselectnone, Nothing)
        Me.cmdmailstoreselectnone.Size = New System.Drawing.Size(25, 22)
        Me.cmdmailstoreselectnone.TabIndex = 6
        UltraToolTipInfo9.ToolTipImage = Infragistics.Win.ToolTipImage.Custom
        UltraToolTipInfo9.ToolTipText = "Select None"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.cmdmailstoreselectnone, UltraToolTipInfo9)
        appearance79.AlphaLevel = CType(56, Short)
        appearance79.BorderColor = System.Drawing.Color.RoyalBlue
        appearance79.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        appearance79.Image = Global.UI.My.Resources.Resources.selectall
        appearance79.ImageAlpha = Infragistics.Win.Alpha.Opaque
        appearance79.ImageHAlign = Infragistics.Win.HAlign.Center
        appearance79.ImageVAlign = Infragistics.Win.VAlign.Middle
        Me.cmdmailstoneselectall.Appearance = appearance79
        Me.cmdmailstoneselectall.ButtonStyle = Infragistics.Win.UIElementButtonStyle.FlatBorderless
        Me.ConfigSettingsManager1.SetControlGroup(Me.cmdmailstoneselectall, "")
        Me.ConfigSettingsManager1.SetKey(Me.cmdmailstoneselectall, "")
        Me.cmdmailstoneselectall.Location = New System.Drawing.Point(6, 458)
        Me.cmdmailstoneselectall.Name = "cmdmailstoneselectall"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.cmdmailstoneselectall, Nothing)
        Me.cmdmailstoneselectall.Size = New System.Drawing.Size(25, 22)
        Me.cmdmailstoneselectall.TabIndex = 5
        UltraToolTipInfo10.ToolTipImage = Infragistics.Win.ToolTipImage.Custom
        UltraToolTipInfo10.ToolTipText = "Select All"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.cmdmailstoneselectall, UltraToolTipInfo10)
        Me.butReprovisionMailbox.AcceptsFocus = False
        Me.butReprovisionMailbox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        appearance80.AlphaLevel = CType(56, Short)
        appearance80.BorderColor = System.Drawing.Color.RoyalBlue
        appearance80.FontData.BoldAsString = "False"
        appearance80.FontData.UnderlineAsString = "True"
        appearance80.ForeColor = System.Drawing.Color.Black
        appearance80.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        appearance80.Image = Global.UI.My.Resources.Resources.SG
        appearance80.ImageAlpha = Infragistics.Win.Alpha.Opaque
        appearance80.ImageHAlign = Infragistics.Win.HAlign.Right
        appearance80.ImageVAlign = Infragistics.Win.VAlign.Middle
        appearance80.TextHAlignAsString = "Center"
        Me.butReprovisionMailbox.Appearance = appearance80
        Me.butReprovisionMailbox.ButtonStyle = Infragistics.Win.UIElementButtonStyle.FlatBorderless
        Me.ConfigSettingsManager1.SetControlGroup(Me.butReprovisionMailbox, "")
        Me.butReprovisionMailbox.Enabled = False
        appearance81.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        appearance81.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        appearance81.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butReprovisionMailbox.HotTrackAppearance = appearance81
        Me.ConfigSettingsManager1.SetKey(Me.butReprovisionMailbox, "")
        Me.butReprovisionMailbox.Location = New System.Drawing.Point(447, 458)
        Me.butReprovisionMailbox.Name = "butReprovisionMailbox"
        appearance82.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        appearance82.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        appearance82.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butReprovisionMailbox.PressedAppearance = appearance82
        Me.ConfigSettingsManager1.SetPropertyNames(Me.butReprovisionMailbox, Nothing)
        Me.butReprovisionMailbox.ShowFocusRect = False
        Me.butReprovisionMailbox.ShowOutline = False
        Me.butReprovisionMailbox.Size = New System.Drawing.Size(130, 22)
        Me.butReprovisionMailbox.TabIndex = 10
        Me.butReprovisionMailbox.Text = "Reprovision mailbox"
        UltraToolTipInfo11.Enabled = Infragistics.Win.DefaultableBoolean.[False]
        UltraToolTipInfo11.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        Me.MainUIToolTipManager.SetUltraToolTip(Me.butReprovisionMailbox, UltraToolTipInfo11)
        Me.butReprovisionMailbox.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.butReprovisionMailbox.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.butSaveSourceAndTargetSelections.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        appearance83.AlphaLevel = CType(56, Short)
        appearance83.BorderColor = System.Drawing.Color.RoyalBlue
        appearance83.FontData.BoldAsString = "False"
        appearance83.FontData.UnderlineAsString = "True"
        appearance83.ForeColor = System.Drawing.Color.Black
        appearance83.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        appearance83.Image = Global.UI.My.Resources.Resources.Selections
        appearance83.ImageAlpha = Infragistics.Win.Alpha.Opaque
        appearance83.ImageHAlign = Infragistics.Win.HAlign.Right
        appearance83.ImageVAlign = Infragistics.Win.VAlign.Middle
        appearance83.TextHAlignAsString = "Center"
        Me.butSaveSourceAndTargetSelections.Appearance = appearance83
        Me.butSaveSourceAndTargetSelections.ButtonStyle = Infragistics.Win.UIElementButtonStyle.FlatBorderless
        Me.ConfigSettingsManager1.SetControlGroup(Me.butSaveSourceAndTargetSelections, "")
        appearance84.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        appearance84.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        appearance84.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butSaveSourceAndTargetSelections.HotTrackAppearance = appearance84
        Me.ConfigSettingsManager1.SetKey(Me.butSaveSourceAndTargetSelections, "")
        Me.butSaveSourceAndTargetSelections.Location = New System.Drawing.Point(260, 458)
        Me.butSaveSourceAndTargetSelections.Name = "butSaveSourceAndTargetSelections"
        appearance85.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        appearance85.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        appearance85.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butSaveSourceAndTargetSelections.PressedAppearance = appearance85
        Me.ConfigSettingsManager1.SetPropertyNames(Me.butSaveSourceAndTargetSelections, Nothing)
        Me.butSaveSourceAndTargetSelections.ShowFocusRect = False
        Me.butSaveSourceAndTargetSelections.ShowOutline = False
        Me.butSaveSourceAndTargetSelections.Size = New System.Drawing.Size(111, 22)
        Me.butSaveSourceAndTargetSelections.TabIndex = 8
        Me.butSaveSourceAndTargetSelections.Text = "Save selections"
        UltraToolTipInfo12.Enabled = Infragistics.Win.DefaultableBoolean.[True]
        UltraToolTipInfo12.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        UltraToolTipInfo12.ToolTipText = "Saves source and target matching, and any storage group assignments, to a file fo" & _
            "r later use."
        Me.MainUIToolTipManager.SetUltraToolTip(Me.butSaveSourceAndTargetSelections, UltraToolTipInfo12)
        Me.butSaveSourceAndTargetSelections.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.butSaveSourceAndTargetSelections.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.butSetTargetStoreforSelected.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        appearance86.AlphaLevel = CType(56, Short)
        appearance86.BorderColor = System.Drawing.Color.RoyalBlue
        appearance86.FontData.BoldAsString = "False"
        appearance86.FontData.UnderlineAsString = "True"
        appearance86.ForeColor = System.Drawing.Color.Black
        appearance86.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        appearance86.Image = Global.UI.My.Resources.Resources.SG
        appearance86.ImageAlpha = Infragistics.Win.Alpha.Opaque
        appearance86.ImageHAlign = Infragistics.Win.HAlign.Right
        appearance86.ImageVAlign = Infragistics.Win.VAlign.Middle
        appearance86.TextHAlignAsString = "Center"
        Me.butSetTargetStoreforSelected.Appearance = appearance86
        Me.butSetTargetStoreforSelected.ButtonStyle = Infragistics.Win.UIElementButtonStyle.FlatBorderless
        Me.ConfigSettingsManager1.SetControlGroup(Me.butSetTargetStoreforSelected, "")
        Me.butSetTargetStoreforSelected.Enabled = False
        appearance87.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        appearance87.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        appearance87.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butSetTargetStoreforSelected.HotTrackAppearance = appearance87
        Me.ConfigSettingsManager1.SetKey(Me.butSetTargetStoreforSelected, "")
        Me.butSetTargetStoreforSelected.Location = New System.Drawing.Point(582, 459)
        Me.butSetTargetStoreforSelected.Name = "butSetTargetStoreforSelected"
        appearance88.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        appearance88.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        appearance88.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butSetTargetStoreforSelected.PressedAppearance = appearance88
        Me.ConfigSettingsManager1.SetPropertyNames(Me.butSetTargetStoreforSelected, Nothing)
        Me.butSetTargetStoreforSelected.ShowFocusRect = False
        Me.butSetTargetStoreforSelected.ShowOutline = False
        Me.butSetTargetStoreforSelected.Size = New System.Drawing.Size(118, 22)
        Me.butSetTargetStoreforSelected.TabIndex = 11
        Me.butSetTargetStoreforSelected.Text = "Set target store"
        Me.butSetTargetStoreforSelected.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.butSetTargetStoreforSelected.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.butReportMailStore.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        appearance89.AlphaLevel = CType(56, Short)
        appearance89.BorderColor = System.Drawing.Color.RoyalBlue
        appearance89.FontData.BoldAsString = "False"
        appearance89.FontData.UnderlineAsString = "True"
        appearance89.ForeColor = System.Drawing.Color.Black
        appearance89.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        appearance89.Image = Global.UI.My.Resources.Resources.report_button_small
        appearance89.ImageAlpha = Infragistics.Win.Alpha.Opaque
        appearance89.ImageHAlign = Infragistics.Win.HAlign.Right
        appearance89.ImageVAlign = Infragistics.Win.VAlign.Middle
        appearance89.TextHAlignAsString = "Center"
        Me.butReportMailStore.Appearance = appearance89
        Me.butReportMailStore.ButtonStyle = Infragistics.Win.UIElementButtonStyle.FlatBorderless
        Me.ConfigSettingsManager1.SetControlGroup(Me.butReportMailStore, "")
        appearance90.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        appearance90.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        appearance90.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butReportMailStore.HotTrackAppearance = appearance90
        Me.ConfigSettingsManager1.SetKey(Me.butReportMailStore, "")
        Me.butReportMailStore.Location = New System.Drawing.Point(376, 458)
        Me.butReportMailStore.Name = "butReportMailStore"
        appearance91.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        appearance91.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        appearance91.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butReportMailStore.PressedAppearance = appearance91
        Me.ConfigSettingsManager1.SetPropertyNames(Me.butReportMailStore, Nothing)
        Me.butReportMailStore.ShowFocusRect = False
        Me.butReportMailStore.ShowOutline = False
        Me.butReportMailStore.Size = New System.Drawing.Size(66, 22)
        Me.butReportMailStore.TabIndex = 9
        Me.butReportMailStore.Text = "Report"
        UltraToolTipInfo13.Enabled = Infragistics.Win.DefaultableBoolean.[True]
        UltraToolTipInfo13.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        UltraToolTipInfo13.ToolTipText = "Use this feature to generate reports showing storage group assignments."
        Me.MainUIToolTipManager.SetUltraToolTip(Me.butReportMailStore, UltraToolTipInfo13)
        Me.butReportMailStore.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.butReportMailStore.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        appearance92.Image = Global.UI.My.Resources.Resources.AddrBookIcon
        Me.lstvMailStoreAssigments.Appearance = appearance92
        Me.lstvMailStoreAssigments.ContextMenuStrip = Me.ContextMenuStorageGroup
        Me.ConfigSettingsManager1.SetControlGroup(Me.lstvMailStoreAssigments, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.lstvMailStoreAssigments, True)
        Me.lstvMailStoreAssigments.ItemSettings.HideSelection = False
        Me.ConfigSettingsManager1.SetKey(Me.lstvMailStoreAssigments, "")
        Me.lstvMailStoreAssigments.Location = New System.Drawing.Point(7, 83)
        appearance93.BackGradientStyle = Infragistics.Win.GradientStyle.None
        Me.lstvMailStoreAssigments.MainColumn.HeaderAppearance = appearance93
        appearance94.Image = Global.UI.My.Resources.Resources.UserIcon
        Me.lstvMailStoreAssigments.MainColumn.ItemAppearance = appearance94
        Me.lstvMailStoreAssigments.MainColumn.Key = "DisplayName"
        Me.lstvMailStoreAssigments.MainColumn.ShowSortIndicators = Infragistics.Win.DefaultableBoolean.[True]
        Me.lstvMailStoreAssigments.MainColumn.Sorting = Infragistics.Win.UltraWinListView.Sorting.Ascending
        Me.lstvMailStoreAssigments.MainColumn.Text = "Display Name"
        Me.lstvMailStoreAssigments.MainColumn.VisiblePositionInDetailsView = 0
        Me.lstvMailStoreAssigments.Name = "lstvMailStoreAssigments"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lstvMailStoreAssigments, New String() {"items + text"})
        Me.lstvMailStoreAssigments.Size = New System.Drawing.Size(693, 369)
        UltraListViewSubItemColumn113.Key = "SourceServer"
        UltraListViewSubItemColumn113.Text = "Source server"
        UltraListViewSubItemColumn113.VisiblePositionInDetailsView = 7
        UltraListViewSubItemColumn114.Key = "SourceDN"
        UltraListViewSubItemColumn114.Text = "Source DN"
        UltraListViewSubItemColumn114.VisiblePositionInDetailsView = 13
        UltraListViewSubItemColumn115.Key = "Department"
        UltraListViewSubItemColumn115.Text = "Department"
        UltraListViewSubItemColumn115.VisiblePositionInDetailsView = 10
        UltraListViewSubItemColumn116.Key = "manager"
        UltraListViewSubItemColumn116.Text = "Manager"
        UltraListViewSubItemColumn116.VisiblePositionInDetailsView = 11
        UltraListViewSubItemColumn117.Key = "Office"
        UltraListViewSubItemColumn117.Text = "Office"
        UltraListViewSubItemColumn117.VisiblePositionInDetailsView = 12
        UltraListViewSubItemColumn118.Key = "TargetMailstoreDN"
        UltraListViewSubItemColumn118.Text = "Target Mail Store DN"
        UltraListViewSubItemColumn118.VisiblePositionInDetailsView = 9
        UltraListViewSubItemColumn119.Key = "TargetServerName"
        UltraListViewSubItemColumn119.Text = "Target Server Name"
        UltraListViewSubItemColumn119.VisiblePositionInDetailsView = 4
        UltraListViewSubItemColumn120.Key = "TargetMailboxStore"
        UltraListViewSubItemColumn120.Text = "Target Mailbox Store"
        UltraListViewSubItemColumn120.VisiblePositionInDetailsView = 6
        UltraListViewSubItemColumn121.Key = "TargetStorageGroup"
        UltraListViewSubItemColumn121.Text = "Target Storage Group"
        UltraListViewSubItemColumn121.VisiblePositionInDetailsView = 5
        UltraListViewSubItemColumn122.Key = "State"
        appearance95.FontData.BoldAsString = "True"
        UltraListViewSubItemColumn122.SubItemAppearance = appearance95
        UltraListViewSubItemColumn122.Text = "State"
        UltraListViewSubItemColumn122.VisiblePositionInDetailsView = 2
        UltraListViewSubItemColumn123.DataType = GetType(Boolean)
        UltraListViewSubItemColumn123.Key = "IsVIP"
        UltraListViewSubItemColumn123.Text = "Is VIP"
        UltraListViewSubItemColumn123.VisiblePositionInDetailsView = 1
        UltraListViewSubItemColumn123.Width = 50
        UltraListViewSubItemColumn124.Key = "SourceDataBase"
        UltraListViewSubItemColumn124.Text = "Source Database"
        UltraListViewSubItemColumn124.VisiblePositionInDetailsView = 8
        UltraListViewSubItemColumn125.Key = "Office365License"
        UltraListViewSubItemColumn125.Text = "Assigned License"
        UltraListViewSubItemColumn125.VisibleInDetailsView = Infragistics.Win.DefaultableBoolean.[False]
        UltraListViewSubItemColumn125.VisiblePositionInDetailsView = 3
        Me.lstvMailStoreAssigments.SubItemColumns.AddRange(New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn() {UltraListViewSubItemColumn113, UltraListViewSubItemColumn114, UltraListViewSubItemColumn115, UltraListViewSubItemColumn116, UltraListViewSubItemColumn117, UltraListViewSubItemColumn118, UltraListViewSubItemColumn119, UltraListViewSubItemColumn120, UltraListViewSubItemColumn121, UltraListViewSubItemColumn122, UltraListViewSubItemColumn123, UltraListViewSubItemColumn124, UltraListViewSubItemColumn125})
        Me.lstvMailStoreAssigments.TabIndex = 4
        Me.lstvMailStoreAssigments.Text = "UltraListView1"
        Me.lstvMailStoreAssigments.View = Infragistics.Win.UltraWinListView.UltraListViewStyle.Details
        Me.lstvMailStoreAssigments.ViewSettingsDetails.FullRowSelect = True
        Me.ContextMenuStorageGroup.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.ContextMenuStorageGroup.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TsUnassignUsers})
        Me.ContextMenuStorageGroup.Name = "ContextMenuStorageGroup"
        Me.ContextMenuStorageGroup.Size = New System.Drawing.Size(199, 26)
        Me.TsUnassignUsers.Image = Global.UI.My.Resources.Resources.options
        Me.TsUnassignUsers.Name = "TsUnassignUsers"
        Me.TsUnassignUsers.Size = New System.Drawing.Size(198, 22)
        Me.TsUnassignUsers.Text = "Unassign selected users"
        appearance96.FontData.Name = "Segoe UI"
        appearance96.ForeColor = System.Drawing.Color.Black
        appearance96.TextVAlignAsString = "Bottom"
        Me.UltraLabel14.Appearance = appearance96
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel14, "")
        Me.UltraLabel14.Dock = System.Windows.Forms.DockStyle.Top
    End Sub

End Class
