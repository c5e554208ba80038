Partial Class FormMigrationLight
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart12()
        Dim appearance114 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim appearance272 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim ultraTab5 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim ultraTab6 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim appearance94 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim appearance102 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim appearance170 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim appearance171 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim appearance172 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim appearance187 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim appearance188 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim appearance190 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim appearance193 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraToolTipInfo1 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Select None", CType(2, Infragistics.Win.ToolTipImage), Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim appearance192 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraToolTipInfo2 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Select All", CType(2, Infragistics.Win.ToolTipImage), Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim appearance180 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim appearance169 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim appearance178 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraToolTipInfo3 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("", CType(3, Infragistics.Win.ToolTipImage), Nothing, Infragistics.Win.DefaultableBoolean.[False])
        Dim appearance175 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim appearance176 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim appearance177 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraToolTipInfo4 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Saves source and target matching, and any storage group assignments, to a f" & _
                "ile for later use.", CType(3, Infragistics.Win.ToolTipImage), Nothing, Infragistics.Win.DefaultableBoolean.[True])
        Dim appearance181 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim appearance182 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim appearance183 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim appearance184 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim appearance185 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim appearance186 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraToolTipInfo5 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Use this feature to generate reports showing storage group assignments.", CType(3, Infragistics.Win.ToolTipImage), Nothing, Infragistics.Win.DefaultableBoolean.[True])
        Dim appearance179 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim appearance173 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim appearance174 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraListViewSubItemColumn1 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("SourceServer")
        Dim UltraListViewSubItemColumn2 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("SourceDN")
        Dim UltraListViewSubItemColumn3 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("Department")
        Dim UltraListViewSubItemColumn4 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("manager")
        Dim UltraListViewSubItemColumn5 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("Office")
        Dim UltraListViewSubItemColumn6 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("TargetMailstoreDN")
        Dim UltraListViewSubItemColumn7 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("TargetServerName")
        Dim UltraListViewSubItemColumn8 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("TargetMailboxStore")
        Dim UltraListViewSubItemColumn9 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("TargetStorageGroup")
        Dim UltraListViewSubItemColumn10 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("State")
        Dim appearance189 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraListViewSubItemColumn11 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("IsVIP")
        Dim UltraListViewSubItemColumn12 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("SourceDataBase")
        Dim UltraListViewSubItemColumn13 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("Office365License")
        Dim appearance196 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim appearance199 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim appearance191 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim ValueListItem1 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem2 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem3 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem4 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem5 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem6 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem7 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem8 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem9 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem10 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem11 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem12 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim appearance20 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim appearance41 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim appearance197 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim ultraTab8 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim ultraTab9 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim ultraTab10 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim ultraTab7 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim appearance198 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim appearance195 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMigrationLight))

        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel26, Nothing)
        Me.UltraLabel26.Size = New System.Drawing.Size(712, 6)
        Me.UltraLabel26.TabIndex = 5

        appearance114.ForeColor = System.Drawing.Color.White
        appearance114.TextVAlignAsString = "Bottom"
        Me.UltraLabel78.Appearance = appearance114
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel78, "")
        Me.UltraLabel78.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraLabel78.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel78, "")
        Me.UltraLabel78.Location = New System.Drawing.Point(0, 23)
        Me.UltraLabel78.Name = "UltraLabel78"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel78, Nothing)
        Me.UltraLabel78.Size = New System.Drawing.Size(712, 14)
        Me.UltraLabel78.TabIndex = 2
        Me.UltraLabel78.Text = "Please review and continue when ready"

        appearance272.ForeColor = System.Drawing.Color.White
        appearance272.TextVAlignAsString = "Bottom"
        Me.UltraLabel79.Appearance = appearance272
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel79, "")
        Me.UltraLabel79.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraLabel79.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel79, "")
        Me.UltraLabel79.Location = New System.Drawing.Point(0, 0)
        Me.UltraLabel79.Name = "UltraLabel79"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel79, Nothing)
        Me.UltraLabel79.Size = New System.Drawing.Size(712, 23)
        Me.UltraLabel79.TabIndex = 0
        Me.UltraLabel79.Text = "Ready to migrate"

        Me.UltraPictureBox11.BorderShadowColor = System.Drawing.Color.Empty
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraPictureBox11, "")
        Me.UltraPictureBox11.Image = CType(resources.GetObject("UltraPictureBox11.Image"), Object)
        Me.ConfigSettingsManager1.SetKey(Me.UltraPictureBox11, "")
        Me.UltraPictureBox11.Location = New System.Drawing.Point(-10, 24)
        Me.UltraPictureBox11.MaintainAspectRatio = False
        Me.UltraPictureBox11.Name = "UltraPictureBox11"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraPictureBox11, Nothing)
        Me.UltraPictureBox11.Size = New System.Drawing.Size(627, 36)
        Me.UltraPictureBox11.TabIndex = 3

        Me.ConfigSettingsManager1.SetControlGroup(Me.tabsReviewAndMigrate, "")
        Me.tabsReviewAndMigrate.Controls.Add(Me.UltraTabSharedControlsPage7)
        Me.tabsReviewAndMigrate.Controls.Add(Me.pageReview)
        Me.tabsReviewAndMigrate.Controls.Add(Me.pageConnectTestResults)
        Me.ConfigSettingsManager1.SetKey(Me.tabsReviewAndMigrate, "")
        Me.tabsReviewAndMigrate.Location = New System.Drawing.Point(11, 66)
        Me.tabsReviewAndMigrate.Name = "tabsReviewAndMigrate"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.tabsReviewAndMigrate, Nothing)
        Me.tabsReviewAndMigrate.SharedControlsPage = Me.UltraTabSharedControlsPage7
        Me.tabsReviewAndMigrate.Size = New System.Drawing.Size(691, 414)
        Me.tabsReviewAndMigrate.TabIndex = 7
        ultraTab5.TabPage = Me.pageReview
        ultraTab5.Text = "Review"
        ultraTab6.TabPage = Me.pageConnectTestResults
        ultraTab6.Text = "Connection Test Results"
        ultraTab6.Visible = False
        Me.tabsReviewAndMigrate.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {ultraTab5, ultraTab6})

        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraTabSharedControlsPage7, "")
        Me.ConfigSettingsManager1.SetKey(Me.UltraTabSharedControlsPage7, "")
        Me.UltraTabSharedControlsPage7.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabSharedControlsPage7.Name = "UltraTabSharedControlsPage7"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraTabSharedControlsPage7, Nothing)
        Me.UltraTabSharedControlsPage7.Size = New System.Drawing.Size(687, 388)
        Me.pageProfileManager.Location = New System.Drawing.Point(-10000, -10000)
        Me.pageProfileManager.Name = "pageProfileManager"
        Me.pageProfileManager.Size = New System.Drawing.Size(712, 519)
        Me.pageProfileManager.Tag = "11"
        Me.pageMailboxOwnership.Location = New System.Drawing.Point(-10000, -10000)
        Me.pageMailboxOwnership.Name = "pageMailboxOwnership"
        Me.pageMailboxOwnership.Size = New System.Drawing.Size(689, 387)
        Me.UltraTabPageControl4.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl4.Name = "UltraTabPageControl4"
        Me.UltraTabPageControl4.Size = New System.Drawing.Size(689, 367)
        Me.UltraTabPageControl26.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl26.Name = "UltraTabPageControl26"
        Me.UltraTabPageControl26.Size = New System.Drawing.Size(689, 367)
        Me.UltraTabPageControl2.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl2.Name = "UltraTabPageControl2"
        Me.UltraTabPageControl2.Size = New System.Drawing.Size(689, 367)
        Me.UltraTabPageControl3.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl3.Name = "UltraTabPageControl3"
        Me.UltraTabPageControl3.Padding = New System.Windows.Forms.Padding(3)
        Me.UltraTabPageControl3.Size = New System.Drawing.Size(689, 367)
        Me.pageCoexistence.Controls.Add(Me.UltraPictureBox6)
        Me.pageCoexistence.Controls.Add(Me.UltraLabel15)
        Me.pageCoexistence.Controls.Add(Me.UltraLabel16)
        Me.pageCoexistence.Location = New System.Drawing.Point(-10000, -10000)
        Me.pageCoexistence.Name = "pageCoexistence"
        Me.pageCoexistence.Size = New System.Drawing.Size(712, 519)
        Me.pageCoexistence.Tag = "4"

        Me.UltraPictureBox6.AutoSize = True
        Me.UltraPictureBox6.BorderShadowColor = System.Drawing.Color.Empty
        Me.UltraPictureBox6.Image = CType(resources.GetObject("UltraPictureBox6.Image"), Object)
        Me.UltraPictureBox6.Location = New System.Drawing.Point(653, 7)
        Me.UltraPictureBox6.Name = "UltraPictureBox6"
        Me.UltraPictureBox6.Size = New System.Drawing.Size(48, 48)
        Me.UltraPictureBox6.TabIndex = 1

        appearance94.FontData.Name = "Segoe UI"
        appearance94.ForeColor = System.Drawing.Color.Black
        appearance94.TextVAlignAsString = "Bottom"
        Me.UltraLabel15.Appearance = appearance94
        Me.UltraLabel15.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraLabel15.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UltraLabel15.Location = New System.Drawing.Point(0, 36)
        Me.UltraLabel15.Name = "UltraLabel15"
        Me.UltraLabel15.Size = New System.Drawing.Size(712, 16)
        Me.UltraLabel15.TabIndex = 2
        Me.UltraLabel15.Text = "Please specify the coexistence options you would like to use during the migration" & _
            "."
        Me.UltraLabel15.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI

        appearance102.FontData.Name = "Segoe UI"
        appearance102.ForeColor = System.Drawing.Color.FromArgb(CType(CType(8, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        appearance102.TextVAlignAsString = "Bottom"
        Me.UltraLabel16.Appearance = appearance102
        Me.UltraLabel16.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraLabel16.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UltraLabel16.Location = New System.Drawing.Point(0, 0)
        Me.UltraLabel16.Name = "UltraLabel16"
        Me.UltraLabel16.Size = New System.Drawing.Size(712, 36)
        Me.UltraLabel16.TabIndex = 0
        Me.UltraLabel16.Text = "Coexistence Options"
        Me.UltraLabel16.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI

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
        Me.pageStoreAssignments.Location = New System.Drawing.Point(-10000, -10000)
        Me.pageStoreAssignments.Name = "pageStoreAssignments"
        Me.pageStoreAssignments.Size = New System.Drawing.Size(712, 519)
        Me.pageStoreAssignments.Tag = "7"

        Me.ButSelectO365License.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        appearance170.AlphaLevel = CType(56, Short)
        appearance170.BorderColor = System.Drawing.Color.RoyalBlue
        appearance170.FontData.BoldAsString = "False"
        appearance170.FontData.UnderlineAsString = "True"
        appearance170.ForeColor = System.Drawing.Color.Black
        appearance170.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        appearance170.Image = Global.UI.My.Resources.Resources.licenses_small
        appearance170.ImageAlpha = Infragistics.Win.Alpha.Opaque
        appearance170.ImageHAlign = Infragistics.Win.HAlign.Right
        appearance170.ImageVAlign = Infragistics.Win.VAlign.Middle
        appearance170.TextHAlignAsString = "Center"
        Me.ButSelectO365License.Appearance = appearance170
        Me.ButSelectO365License.ButtonStyle = CType(3, Infragistics.Win.UIElementButtonStyle)
        Me.ButSelectO365License.Enabled = False
        appearance171.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        appearance171.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        appearance171.BackGradientStyle = CType(2, Infragistics.Win.GradientStyle)
        Me.ButSelectO365License.HotTrackAppearance = appearance171
        Me.ButSelectO365License.Location = New System.Drawing.Point(612, 458)
        Me.ButSelectO365License.Name = "ButSelectO365License"
        appearance172.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        appearance172.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        appearance172.BackGradientStyle = CType(2, Infragistics.Win.GradientStyle)
        Me.ButSelectO365License.PressedAppearance = appearance172
        Me.ButSelectO365License.ShowFocusRect = False
        Me.ButSelectO365License.ShowOutline = False
        Me.ButSelectO365License.Size = New System.Drawing.Size(91, 22)
        Me.ButSelectO365License.TabIndex = 12
        Me.ButSelectO365License.Text = "Set License"
        Me.ButSelectO365License.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.ButSelectO365License.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.ButSelectO365License.Visible = False

        Me.ButAutoAssignExchangeDatabase.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        appearance187.AlphaLevel = CType(58, Short)
        appearance187.BorderColor = System.Drawing.Color.RoyalBlue
        appearance187.FontData.BoldAsString = "False"
        appearance187.FontData.UnderlineAsString = "True"
        appearance187.ForeColor = System.Drawing.Color.Black
        appearance187.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        appearance187.Image = Global.UI.My.Resources.Resources.SG
        appearance187.ImageAlpha = Infragistics.Win.Alpha.Opaque
        appearance187.ImageHAlign = Infragistics.Win.HAlign.Right
        appearance187.ImageVAlign = Infragistics.Win.VAlign.Middle
        appearance187.TextHAlignAsString = "Center"
        Me.ButAutoAssignExchangeDatabase.Appearance = appearance187
        Me.ButAutoAssignExchangeDatabase.ButtonStyle = CType(3, Infragistics.Win.UIElementButtonStyle)
        appearance188.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        appearance188.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        appearance188.BackGradientStyle = CType(2, Infragistics.Win.GradientStyle)
        Me.ButAutoAssignExchangeDatabase.HotTrackAppearance = appearance188
        Me.ButAutoAssignExchangeDatabase.Location = New System.Drawing.Point(67, 458)
        Me.ButAutoAssignExchangeDatabase.Name = "ButAutoAssignExchangeDatabase"
        appearance190.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        appearance190.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        appearance190.BackGradientStyle = CType(2, Infragistics.Win.GradientStyle)
        Me.ButAutoAssignExchangeDatabase.PressedAppearance = appearance190
        Me.ButAutoAssignExchangeDatabase.ShowFocusRect = False
        Me.ButAutoAssignExchangeDatabase.ShowOutline = False
        Me.ButAutoAssignExchangeDatabase.Size = New System.Drawing.Size(176, 22)
        Me.ButAutoAssignExchangeDatabase.TabIndex = 7
        Me.ButAutoAssignExchangeDatabase.Text = "Automatic mailbox distribution"
        Me.ButAutoAssignExchangeDatabase.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.ButAutoAssignExchangeDatabase.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.ButAutoAssignExchangeDatabase.Visible = False

        Me.cmdmailstoreselectnone.AcceptsFocus = False
        appearance193.AlphaLevel = CType(56, Short)
        appearance193.BorderColor = System.Drawing.Color.RoyalBlue
        appearance193.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        appearance193.Image = Global.UI.My.Resources.Resources.clear_all_16
        appearance193.ImageAlpha = Infragistics.Win.Alpha.Opaque
        appearance193.ImageHAlign = Infragistics.Win.HAlign.Center
        appearance193.ImageVAlign = Infragistics.Win.VAlign.Middle
        Me.cmdmailstoreselectnone.Appearance = appearance193
        Me.cmdmailstoreselectnone.ButtonStyle = CType(3, Infragistics.Win.UIElementButtonStyle)
        Me.cmdmailstoreselectnone.Location = New System.Drawing.Point(37, 458)
        Me.cmdmailstoreselectnone.Name = "cmdmailstoreselectnone"
        Me.cmdmailstoreselectnone.Size = New System.Drawing.Size(25, 22)
        Me.cmdmailstoreselectnone.TabIndex = 6
        UltraToolTipInfo1.ToolTipImage = CType(2, Infragistics.Win.ToolTipImage)
        UltraToolTipInfo1.ToolTipText = "Select None"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.cmdmailstoreselectnone, UltraToolTipInfo1)

        appearance192.AlphaLevel = CType(56, Short)
        appearance192.BorderColor = System.Drawing.Color.RoyalBlue
        appearance192.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        appearance192.Image = Global.UI.My.Resources.Resources.selectall
        appearance192.ImageAlpha = Infragistics.Win.Alpha.Opaque
        appearance192.ImageHAlign = Infragistics.Win.HAlign.Center
        appearance192.ImageVAlign = Infragistics.Win.VAlign.Middle
        Me.cmdmailstoneselectall.Appearance = appearance192
        Me.cmdmailstoneselectall.ButtonStyle = CType(3, Infragistics.Win.UIElementButtonStyle)
        Me.cmdmailstoneselectall.Location = New System.Drawing.Point(6, 458)
        Me.cmdmailstoneselectall.Name = "cmdmailstoneselectall"
        Me.cmdmailstoneselectall.Size = New System.Drawing.Size(25, 22)
        Me.cmdmailstoneselectall.TabIndex = 5
        UltraToolTipInfo2.ToolTipImage = CType(2, Infragistics.Win.ToolTipImage)
        UltraToolTipInfo2.ToolTipText = "Select All"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.cmdmailstoneselectall, UltraToolTipInfo2)

        Me.butReprovisionMailbox.AcceptsFocus = False
        Me.butReprovisionMailbox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        appearance180.AlphaLevel = CType(56, Short)
        appearance180.BorderColor = System.Drawing.Color.RoyalBlue
        appearance180.FontData.BoldAsString = "False"
        appearance180.FontData.UnderlineAsString = "True"
        appearance180.ForeColor = System.Drawing.Color.Black
        appearance180.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        appearance180.Image = Global.UI.My.Resources.Resources.SG
        appearance180.ImageAlpha = Infragistics.Win.Alpha.Opaque
        appearance180.ImageHAlign = Infragistics.Win.HAlign.Right
        appearance180.ImageVAlign = Infragistics.Win.VAlign.Middle
        appearance180.TextHAlignAsString = "Center"
        Me.butReprovisionMailbox.Appearance = appearance180
        Me.butReprovisionMailbox.ButtonStyle = CType(3, Infragistics.Win.UIElementButtonStyle)
        Me.butReprovisionMailbox.Enabled = False
        appearance169.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        appearance169.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        appearance169.BackGradientStyle = CType(2, Infragistics.Win.GradientStyle)
        Me.butReprovisionMailbox.HotTrackAppearance = appearance169
        Me.butReprovisionMailbox.Location = New System.Drawing.Point(452, 458)
        Me.butReprovisionMailbox.Name = "butReprovisionMailbox"
        appearance178.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        appearance178.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        appearance178.BackGradientStyle = CType(2, Infragistics.Win.GradientStyle)
        Me.butReprovisionMailbox.PressedAppearance = appearance178
        Me.butReprovisionMailbox.ShowFocusRect = False
        Me.butReprovisionMailbox.ShowOutline = False
        Me.butReprovisionMailbox.Size = New System.Drawing.Size(130, 22)
        Me.butReprovisionMailbox.TabIndex = 10
        Me.butReprovisionMailbox.Text = "Reprovision mailbox"
        UltraToolTipInfo3.Enabled = Infragistics.Win.DefaultableBoolean.[False]
        UltraToolTipInfo3.ToolTipImage = CType(3, Infragistics.Win.ToolTipImage)
        Me.MainUIToolTipManager.SetUltraToolTip(Me.butReprovisionMailbox, UltraToolTipInfo3)
        Me.butReprovisionMailbox.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.butReprovisionMailbox.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]

        Me.butSaveSourceAndTargetSelections.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        appearance175.AlphaLevel = CType(56, Short)
        appearance175.BorderColor = System.Drawing.Color.RoyalBlue
        appearance175.FontData.BoldAsString = "False"
        appearance175.FontData.UnderlineAsString = "True"
        appearance175.ForeColor = System.Drawing.Color.Black
        appearance175.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        appearance175.Image = Global.UI.My.Resources.Resources.Selections
        appearance175.ImageAlpha = Infragistics.Win.Alpha.Opaque
        appearance175.ImageHAlign = Infragistics.Win.HAlign.Right
        appearance175.ImageVAlign = Infragistics.Win.VAlign.Middle
        appearance175.TextHAlignAsString = "Center"
        Me.butSaveSourceAndTargetSelections.Appearance = appearance175
        Me.butSaveSourceAndTargetSelections.ButtonStyle = CType(3, Infragistics.Win.UIElementButtonStyle)
        appearance176.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        appearance176.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        appearance176.BackGradientStyle = CType(2, Infragistics.Win.GradientStyle)
        Me.butSaveSourceAndTargetSelections.HotTrackAppearance = appearance176
        Me.butSaveSourceAndTargetSelections.Location = New System.Drawing.Point(264, 458)
        Me.butSaveSourceAndTargetSelections.Name = "butSaveSourceAndTargetSelections"
        appearance177.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        appearance177.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        appearance177.BackGradientStyle = CType(2, Infragistics.Win.GradientStyle)
        Me.butSaveSourceAndTargetSelections.PressedAppearance = appearance177
        Me.butSaveSourceAndTargetSelections.ShowFocusRect = False
        Me.butSaveSourceAndTargetSelections.ShowOutline = False
        Me.butSaveSourceAndTargetSelections.Size = New System.Drawing.Size(112, 22)
        Me.butSaveSourceAndTargetSelections.TabIndex = 8
        Me.butSaveSourceAndTargetSelections.Text = "Save selections"
        UltraToolTipInfo4.Enabled = Infragistics.Win.DefaultableBoolean.[True]
        UltraToolTipInfo4.ToolTipImage = CType(3, Infragistics.Win.ToolTipImage)
        UltraToolTipInfo4.ToolTipText = "Saves source and target matching, and any storage group assignments, to a file f" & _
            "or later use."
        Me.MainUIToolTipManager.SetUltraToolTip(Me.butSaveSourceAndTargetSelections, UltraToolTipInfo4)
        Me.butSaveSourceAndTargetSelections.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.butSaveSourceAndTargetSelections.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]

        Me.butSetTargetStoreforSelected.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        appearance181.AlphaLevel = CType(56, Short)
        appearance181.BorderColor = System.Drawing.Color.RoyalBlue
        appearance181.FontData.BoldAsString = "False"
        appearance181.FontData.UnderlineAsString = "True"
        appearance181.ForeColor = System.Drawing.Color.Black
        appearance181.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        appearance181.Image = Global.UI.My.Resources.Resources.SG
        appearance181.ImageAlpha = Infragistics.Win.Alpha.Opaque
        appearance181.ImageHAlign = Infragistics.Win.HAlign.Right
        appearance181.ImageVAlign = Infragistics.Win.VAlign.Middle
        appearance181.TextHAlignAsString = "Center"
        Me.butSetTargetStoreforSelected.Appearance = appearance181
        Me.butSetTargetStoreforSelected.ButtonStyle = CType(3, Infragistics.Win.UIElementButtonStyle)
        Me.butSetTargetStoreforSelected.Enabled = False
        appearance182.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        appearance182.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        appearance182.BackGradientStyle = CType(2, Infragistics.Win.GradientStyle)
        Me.butSetTargetStoreforSelected.HotTrackAppearance = appearance182
        Me.butSetTargetStoreforSelected.Location = New System.Drawing.Point(587, 458)
        Me.butSetTargetStoreforSelected.Name = "butSetTargetStoreforSelected"
        appearance183.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        appearance183.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        appearance183.BackGradientStyle = CType(2, Infragistics.Win.GradientStyle)
        Me.butSetTargetStoreforSelected.PressedAppearance = appearance183
        Me.butSetTargetStoreforSelected.ShowFocusRect = False
        Me.butSetTargetStoreforSelected.ShowOutline = False
        Me.butSetTargetStoreforSelected.Size = New System.Drawing.Size(117, 22)
        Me.butSetTargetStoreforSelected.TabIndex = 11
        Me.butSetTargetStoreforSelected.Text = "Set target store"
        Me.butSetTargetStoreforSelected.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.butSetTargetStoreforSelected.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]

        Me.butReportMailStore.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        appearance184.AlphaLevel = CType(56, Short)
        appearance184.BorderColor = System.Drawing.Color.RoyalBlue
        appearance184.FontData.BoldAsString = "False"
        appearance184.FontData.UnderlineAsString = "True"
        appearance184.ForeColor = System.Drawing.Color.Black
        appearance184.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        appearance184.Image = Global.UI.My.Resources.Resources.report_button_small
        appearance184.ImageAlpha = Infragistics.Win.Alpha.Opaque
        appearance184.ImageHAlign = Infragistics.Win.HAlign.Right
        appearance184.ImageVAlign = Infragistics.Win.VAlign.Middle
        appearance184.TextHAlignAsString = "Center"
        Me.butReportMailStore.Appearance = appearance184
        Me.butReportMailStore.ButtonStyle = CType(3, Infragistics.Win.UIElementButtonStyle)
        appearance185.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        appearance185.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        appearance185.BackGradientStyle = CType(2, Infragistics.Win.GradientStyle)
        Me.butReportMailStore.HotTrackAppearance = appearance185
        Me.butReportMailStore.Location = New System.Drawing.Point(380, 458)
        Me.butReportMailStore.Name = "butReportMailStore"
        appearance186.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        appearance186.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        appearance186.BackGradientStyle = CType(2, Infragistics.Win.GradientStyle)
        Me.butReportMailStore.PressedAppearance = appearance186
        Me.butReportMailStore.ShowFocusRect = False
        Me.butReportMailStore.ShowOutline = False
        Me.butReportMailStore.Size = New System.Drawing.Size(67, 22)
        Me.butReportMailStore.TabIndex = 9
        Me.butReportMailStore.Text = "Report"
        UltraToolTipInfo5.Enabled = Infragistics.Win.DefaultableBoolean.[True]
        UltraToolTipInfo5.ToolTipImage = CType(3, Infragistics.Win.ToolTipImage)
        UltraToolTipInfo5.ToolTipText = "Use this feature to generate reports showing storage group assignments."
        Me.MainUIToolTipManager.SetUltraToolTip(Me.butReportMailStore, UltraToolTipInfo5)
        Me.butReportMailStore.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.butReportMailStore.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]

        appearance179.Image = Global.UI.My.Resources.Resources.AddrBookIcon
        Me.lstvMailStoreAssigments.Appearance = appearance179
        Me.lstvMailStoreAssigments.ContextMenuStrip = Me.ContextMenuStorageGroup
        Me.lstvMailStoreAssigments.ItemSettings.HideSelection = False
        Me.lstvMailStoreAssigments.Location = New System.Drawing.Point(7, 83)
        appearance173.BackGradientStyle = CType(1, Infragistics.Win.GradientStyle)
        Me.lstvMailStoreAssigments.MainColumn.HeaderAppearance = appearance173
        appearance174.Image = Global.UI.My.Resources.Resources.UserIcon
        Me.lstvMailStoreAssigments.MainColumn.ItemAppearance = appearance174
        Me.lstvMailStoreAssigments.MainColumn.Key = "DisplayName"
        Me.lstvMailStoreAssigments.MainColumn.ShowSortIndicators = Infragistics.Win.DefaultableBoolean.[True]
        Me.lstvMailStoreAssigments.MainColumn.Sorting = CType(1, Infragistics.Win.UltraWinListView.Sorting)
        Me.lstvMailStoreAssigments.MainColumn.Text = "Display Name"
        Me.lstvMailStoreAssigments.MainColumn.VisiblePositionInDetailsView = 0
        Me.lstvMailStoreAssigments.Name = "lstvMailStoreAssigments"
        Me.lstvMailStoreAssigments.Size = New System.Drawing.Size(693, 369)
        UltraListViewSubItemColumn1.Key = "SourceServer"
        UltraListViewSubItemColumn1.Text = "Source server"
        UltraListViewSubItemColumn1.VisiblePositionInDetailsView = 7
        UltraListViewSubItemColumn2.Key = "SourceDN"
        UltraListViewSubItemColumn2.Text = "Source DN"
        UltraListViewSubItemColumn2.VisiblePositionInDetailsView = 13
        UltraListViewSubItemColumn3.Key = "Department"
        UltraListViewSubItemColumn3.Text = "Department"
        UltraListViewSubItemColumn3.VisiblePositionInDetailsView = 10
        UltraListViewSubItemColumn4.Key = "manager"
        UltraListViewSubItemColumn4.Text = "Manager"
        UltraListViewSubItemColumn4.VisiblePositionInDetailsView = 11
        UltraListViewSubItemColumn5.Key = "Office"
        UltraListViewSubItemColumn5.Text = "Office"
        UltraListViewSubItemColumn5.VisiblePositionInDetailsView = 12
        UltraListViewSubItemColumn6.Key = "TargetMailstoreDN"
        UltraListViewSubItemColumn6.Text = "Target Mail Store DN"
        UltraListViewSubItemColumn6.VisiblePositionInDetailsView = 9
        UltraListViewSubItemColumn7.Key = "TargetServerName"
        UltraListViewSubItemColumn7.Text = "Target Server Name"
        UltraListViewSubItemColumn7.VisiblePositionInDetailsView = 4
        UltraListViewSubItemColumn8.Key = "TargetMailboxStore"
        UltraListViewSubItemColumn8.Text = "Target Mailbox Store"
        UltraListViewSubItemColumn8.VisiblePositionInDetailsView = 6
        UltraListViewSubItemColumn9.Key = "TargetStorageGroup"
        UltraListViewSubItemColumn9.Text = "Target Storage Group"
        UltraListViewSubItemColumn9.VisiblePositionInDetailsView = 5
        UltraListViewSubItemColumn10.Key = "State"
        appearance189.FontData.BoldAsString = "True"
        UltraListViewSubItemColumn10.SubItemAppearance = appearance189
        UltraListViewSubItemColumn10.Text = "State"
        UltraListViewSubItemColumn10.VisiblePositionInDetailsView = 2
        UltraListViewSubItemColumn11.DataType = GetType(Boolean)
        UltraListViewSubItemColumn11.Key = "IsVIP"
        UltraListViewSubItemColumn11.Text = "Is VIP"
        UltraListViewSubItemColumn11.VisiblePositionInDetailsView = 1
        UltraListViewSubItemColumn11.Width = 50
        UltraListViewSubItemColumn12.Key = "SourceDataBase"
        UltraListViewSubItemColumn12.Text = "Source Database"
        UltraListViewSubItemColumn12.VisiblePositionInDetailsView = 8
        UltraListViewSubItemColumn13.Key = "Office365License"
        UltraListViewSubItemColumn13.Text = "Assigned License"
        UltraListViewSubItemColumn13.VisibleInDetailsView = Infragistics.Win.DefaultableBoolean.[False]
        UltraListViewSubItemColumn13.VisiblePositionInDetailsView = 3
        Me.lstvMailStoreAssigments.SubItemColumns.AddRange(New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn() {UltraListViewSubItemColumn1, UltraListViewSubItemColumn2, UltraListViewSubItemColumn3, UltraListViewSubItemColumn4, UltraListViewSubItemColumn5, UltraListViewSubItemColumn6, UltraListViewSubItemColumn7, UltraListViewSubItemColumn8, UltraListViewSubItemColumn9, UltraListViewSubItemColumn10, UltraListViewSubItemColumn11, UltraListViewSubItemColumn12, UltraListViewSubItemColumn13})
        Me.lstvMailStoreAssigments.TabIndex = 4
        Me.lstvMailStoreAssigments.Text = "UltraListView1"
        Me.lstvMailStoreAssigments.View = CType(0, Infragistics.Win.UltraWinListView.UltraListViewStyle)
        Me.lstvMailStoreAssigments.ViewSettingsDetails.FullRowSelect = True

        Me.ContextMenuStorageGroup.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.ContextMenuStorageGroup.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TsUnassignUsers})
        Me.ContextMenuStorageGroup.Name = "ContextMenuStorageGroup"
        Me.ContextMenuStorageGroup.Size = New System.Drawing.Size(199, 26)
        Me.TsUnassignUsers.Image = Global.UI.My.Resources.Resources.options
        Me.TsUnassignUsers.Name = "TsUnassignUsers"
        Me.TsUnassignUsers.Size = New System.Drawing.Size(198, 22)
        Me.TsUnassignUsers.Text = "Unassign selected users"

        appearance196.FontData.Name = "Segoe UI"
        appearance196.ForeColor = System.Drawing.Color.Black
        appearance196.TextVAlignAsString = "Bottom"
        Me.UltraLabel14.Appearance = appearance196
        Me.UltraLabel14.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraLabel14.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UltraLabel14.Location = New System.Drawing.Point(0, 30)
        Me.UltraLabel14.Name = "UltraLabel14"
        Me.UltraLabel14.Size = New System.Drawing.Size(712, 16)
        Me.UltraLabel14.TabIndex = 1
        Me.UltraLabel14.Text = "Specify storage group and mailbox store assignments for each migrating recipient"
        Me.UltraLabel14.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI

        appearance199.FontData.Name = "Segoe UI"
        appearance199.ForeColor = System.Drawing.Color.FromArgb(CType(CType(8, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        appearance199.TextVAlignAsString = "Bottom"
        Me.UltraLabel18.Appearance = appearance199
        Me.UltraLabel18.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraLabel18.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UltraLabel18.Location = New System.Drawing.Point(0, 0)
        Me.UltraLabel18.Name = "UltraLabel18"
        Me.UltraLabel18.Size = New System.Drawing.Size(712, 30)
        Me.UltraLabel18.TabIndex = 0
        Me.UltraLabel18.Text = "Storage Group and mail store assignments"
        Me.UltraLabel18.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI

        appearance191.FontData.BoldAsString = "True"
        appearance191.Image = Global.UI.My.Resources.Resources.SelectedIconSmall
        appearance191.ImageHAlign = Infragistics.Win.HAlign.Left
        appearance191.TextHAlignAsString = "Left"
        appearance191.TextVAlignAsString = "Middle"
        Me.lblAssignedRecipientsCount.Appearance = appearance191
        Me.lblAssignedRecipientsCount.Location = New System.Drawing.Point(397, 53)
        Me.lblAssignedRecipientsCount.Name = "lblAssignedRecipientsCount"
        Me.lblAssignedRecipientsCount.Padding = New System.Drawing.Size(3, 3)
        Me.lblAssignedRecipientsCount.Size = New System.Drawing.Size(258, 23)
        Me.lblAssignedRecipientsCount.TabIndex = 3
        Me.lblAssignedRecipientsCount.Text = "0 recipients assigned"
        Me.lblAssignedRecipientsCount.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI

        Me.cboGroupByMailStore.BorderStyle = Infragistics.Win.UIElementBorderStyle.Dotted
        Me.cboGroupByMailStore.DropDownStyle = CType(1, Infragistics.Win.DropDownStyle)
        ValueListItem1.DataValue = "NoGrouping"
        ValueListItem1.DisplayText = "No Grouping"
        ValueListItem2.DataValue = "DisplayName"
        ValueListItem2.DisplayText = "Display Name"
        ValueListItem3.DataValue = "State"
        ValueListItem3.DisplayText = "State"
        ValueListItem4.DataValue = "TargetServerName"
        ValueListItem4.DisplayText = "Target Server Name"
        ValueListItem5.DataValue = "TargetStorgeGroup"
        ValueListItem5.DisplayText = "Target Storage Group"
        ValueListItem6.DataValue = "TargetMailStore"
        ValueListItem6.DisplayText = "Target Mail Store"
        ValueListItem7.DataValue = "TargetMailStoreDN"
        ValueListItem7.DisplayText = "Target Mail Store DN"
        ValueListItem8.DataValue = "SourceServer"
        ValueListItem8.DisplayText = "Source Server"
        ValueListItem9.DataValue = "Department"
        ValueListItem9.DisplayText = "Department"
        ValueListItem10.DataValue = "Manager"
        ValueListItem10.DisplayText = "Manager"
        ValueListItem11.DataValue = "Office"
        ValueListItem11.DisplayText = "Office"
        ValueListItem12.DataValue = "SourceDN"
        ValueListItem12.DisplayText = "Source DN"
        Me.cboGroupByMailStore.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem1, ValueListItem2, ValueListItem3, ValueListItem4, ValueListItem5, ValueListItem6, ValueListItem7, ValueListItem8, ValueListItem9, ValueListItem10, ValueListItem11, ValueListItem12})
        Me.cboGroupByMailStore.Location = New System.Drawing.Point(7, 55)
        Me.cboGroupByMailStore.Name = "cboGroupByMailStore"
        Me.cboGroupByMailStore.NullText = "Group selections by"
        Me.cboGroupByMailStore.Size = New System.Drawing.Size(248, 19)
        Me.cboGroupByMailStore.TabIndex = 2

        Me.pageTargetProperties.Controls.Add(Me.tabTargetProperties)
        Me.pageTargetProperties.Controls.Add(Me.UltraLabel55)
        Me.pageTargetProperties.Controls.Add(Me.UltraLabel56)
        Me.pageTargetProperties.Location = New System.Drawing.Point(-10000, -10000)
        Me.pageTargetProperties.Name = "pageTargetProperties"
        Me.pageTargetProperties.Size = New System.Drawing.Size(712, 519)
        Me.pageTargetProperties.Tag = "9"

        appearance20.BackColor = System.Drawing.Color.White
        Me.tabTargetProperties.ActiveTabAppearance = appearance20
        appearance41.BackColor = System.Drawing.Color.White
        Me.tabTargetProperties.Appearance = appearance41
        appearance197.BackColor = System.Drawing.Color.White
        appearance197.FontData.Name = "Segoe UI"
        Me.tabTargetProperties.ClientAreaAppearance = appearance197
        Me.tabTargetProperties.Controls.Add(Me.UltraTabSharedControlsPage4)
        Me.tabTargetProperties.Controls.Add(Me.pageADProperties)
        Me.tabTargetProperties.Controls.Add(Me.UltraTabPageControl18)
        Me.tabTargetProperties.Controls.Add(Me.UltraTabPageControl9)
        Me.tabTargetProperties.Controls.Add(Me.UltraTabPageControl17)
        Me.tabTargetProperties.Location = New System.Drawing.Point(10, 70)
        Me.tabTargetProperties.Name = "tabTargetProperties"
        Me.tabTargetProperties.SharedControlsPage = Me.UltraTabSharedControlsPage4
        Me.tabTargetProperties.Size = New System.Drawing.Size(692, 409)
        Me.tabTargetProperties.TabIndex = 2
        ultraTab8.TabPage = Me.pageADProperties
        ultraTab8.Text = "Active Directory properties"
        ultraTab9.TabPage = Me.UltraTabPageControl18
        ultraTab9.Text = "Exchange mailbox settings"
        ultraTab10.Key = "UM"
        ultraTab10.TabPage = Me.UltraTabPageControl9
        ultraTab10.Tag = "UM"
        ultraTab10.Text = "Exchange 2007 UM Options"
        ultraTab10.Visible = False
        ultraTab7.Key = "AS"
        ultraTab7.TabPage = Me.UltraTabPageControl17
        ultraTab7.Tag = "AS"
        ultraTab7.Text = "Exchange 2007 ActiveSync/MRM"
        ultraTab7.Visible = False
        Me.tabTargetProperties.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {ultraTab8, ultraTab9, ultraTab10, ultraTab7})
        Me.tabTargetProperties.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI

        Me.UltraTabSharedControlsPage4.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabSharedControlsPage4.Name = "UltraTabSharedControlsPage4"
        Me.UltraTabSharedControlsPage4.Size = New System.Drawing.Size(688, 383)

        appearance198.FontData.Name = "Segoe UI"
        appearance198.ForeColor = System.Drawing.Color.Black
        appearance198.TextVAlignAsString = "Bottom"
        Me.UltraLabel55.Appearance = appearance198
        Me.UltraLabel55.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraLabel55.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UltraLabel55.Location = New System.Drawing.Point(0, 36)
        Me.UltraLabel55.Name = "UltraLabel55"
        Me.UltraLabel55.Size = New System.Drawing.Size(712, 16)
        Me.UltraLabel55.TabIndex = 1
        Me.UltraLabel55.Text = "Please specify Active Directory and Exchange provisioning options for target obje" & _
            "cts"
        Me.UltraLabel55.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI

        appearance195.FontData.Name = "Segoe UI"
        appearance195.ForeColor = System.Drawing.Color.FromArgb(CType(CType(8, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        appearance195.TextVAlignAsString = "Bottom"
        Me.UltraLabel56.Appearance = appearance195
        Me.UltraLabel56.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraLabel56.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UltraLabel56.Location = New System.Drawing.Point(0, 0)
        Me.UltraLabel56.Name = "UltraLabel56"
        Me.UltraLabel56.Size = New System.Drawing.Size(712, 36)
    End Sub

End Class
