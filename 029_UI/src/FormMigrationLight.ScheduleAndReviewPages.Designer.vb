Partial Class FormMigrationLight
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart7()
        Dim UltraTab88 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab94 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab99 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab89 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim ValueListItem7 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem8 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim Appearance63 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance64 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance80 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance81 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraToolTipInfo11 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Stop waiting and start now...", Infragistics.Win.ToolTipImage.Info, Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance68 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraToolTipInfo2 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Cancel Start and return to wizard", Infragistics.Win.ToolTipImage.Info, Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance65 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance66 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance69 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance70 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance71 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance72 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraListViewSubItemColumn8 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("site")
        Dim UltraListViewSubItemColumn9 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("success")
        Dim UltraListViewSubItemColumn10 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("errortext")
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraListViewSubItemColumn5 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("site")
        Dim UltraListViewSubItemColumn6 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("success")
        Dim UltraListViewSubItemColumn7 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("errortext")
        Dim UltraListViewSubItemColumn4 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("name")
        Dim Appearance79 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance82 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance85 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraExplorerBarGroup4 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup
        Dim Appearance300 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance83 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance84 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance86 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance87 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraExplorerBarGroup39 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup
        Dim ScrollBarLook11 As Infragistics.Win.UltraWinScrollBar.ScrollBarLook = New Infragistics.Win.UltraWinScrollBar.ScrollBarLook
        Dim Appearance301 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraExplorerBarGroup5 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup
        Dim Appearance88 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance89 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance90 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance91 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance92 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraExplorerBarGroup40 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMigrationLight))
        Me.UltraTabControl4.Controls.Add(Me.UltraTabPageControl24)
        Me.UltraTabControl4.Controls.Add(Me.UltraTabPageControl25)
        Me.UltraTabControl4.Controls.Add(Me.UltraTabPageControl7)
        Me.ConfigSettingsManager1.SetKey(Me.UltraTabControl4, "")
        Me.UltraTabControl4.Location = New System.Drawing.Point(622, 290)
        Me.UltraTabControl4.Name = "UltraTabControl4"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraTabControl4, Nothing)
        Me.UltraTabControl4.SharedControlsPage = Me.UltraTabSharedControlsPage5
        Me.UltraTabControl4.Size = New System.Drawing.Size(675, 329)
        Me.UltraTabControl4.TabIndex = 0
        UltraTab88.TabPage = Me.UltraTabPageControl7
        UltraTab88.Text = "Pre-Batch script"
        UltraTab94.TabPage = Me.UltraTabPageControl23
        UltraTab94.Text = "Pre-mailbox script"
        UltraTab99.TabPage = Me.UltraTabPageControl24
        UltraTab99.Text = "Post-mailbox script"
        UltraTab89.TabPage = Me.UltraTabPageControl25
        UltraTab89.Text = "Finalization Script"
        UltraTab89.Visible = False
        Me.UltraTabControl4.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab88, UltraTab94, UltraTab99, UltraTab89})
        Me.UltraTabControl4.Visible = False
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraTabSharedControlsPage5, "")
        Me.ConfigSettingsManager1.SetKey(Me.UltraTabSharedControlsPage5, "")
        Me.UltraTabSharedControlsPage5.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabSharedControlsPage5.Name = "UltraTabSharedControlsPage5"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraTabSharedControlsPage5, Nothing)
        Me.UltraTabSharedControlsPage5.Size = New System.Drawing.Size(671, 303)
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraTabPageControl6, "")
        Me.UltraTabPageControl6.Controls.Add(Me.Label6)
        Me.UltraTabPageControl6.Controls.Add(Me.Label5)
        Me.UltraTabPageControl6.Controls.Add(Me.cboMigStartDate)
        Me.UltraTabPageControl6.Controls.Add(Me.cboMigStarttime)
        Me.UltraTabPageControl6.Controls.Add(Me.rdoMigStartTime)
        Me.ConfigSettingsManager1.SetKey(Me.UltraTabPageControl6, "")
        Me.UltraTabPageControl6.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl6.Name = "UltraTabPageControl6"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraTabPageControl6, Nothing)
        Me.UltraTabPageControl6.Size = New System.Drawing.Size(689, 348)
        Me.ConfigSettingsManager1.SetControlGroup(Me.Label6, "")
        Me.ConfigSettingsManager1.SetKey(Me.Label6, "")
        Me.Label6.Location = New System.Drawing.Point(25, 38)
        Me.Label6.Name = "Label6"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.Label6, Nothing)
        Me.Label6.Size = New System.Drawing.Size(498, 39)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "Below you can schedule a start date and time for the migration. If set, to migra" & _
            "tion tool will wait for this time and being migration operations."
        Me.Label5.AutoSize = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.Label5, "")
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.Label5, "")
        Me.Label5.Location = New System.Drawing.Point(16, 21)
        Me.Label5.Name = "Label5"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.Label5, Nothing)
        Me.Label5.Size = New System.Drawing.Size(125, 13)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Migration Start time:"
        Me.ConfigSettingsManager1.SetControlGroup(Me.cboMigStartDate, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.cboMigStartDate, True)
        Me.ConfigSettingsManager1.SetKey(Me.cboMigStartDate, "")
        Me.cboMigStartDate.Location = New System.Drawing.Point(143, 102)
        Me.cboMigStartDate.MinDate = New Date(2007, 1, 31, 0, 0, 0, 0)
        Me.cboMigStartDate.Name = "cboMigStartDate"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.cboMigStartDate, New String() {"value"})
        Me.cboMigStartDate.Size = New System.Drawing.Size(200, 20)
        Me.cboMigStartDate.TabIndex = 3
        Me.cboMigStartDate.Value = New Date(2007, 2, 9, 0, 0, 0, 0)
        Me.ConfigSettingsManager1.SetControlGroup(Me.cboMigStarttime, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.cboMigStarttime, True)
        Me.cboMigStarttime.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.ConfigSettingsManager1.SetKey(Me.cboMigStarttime, "")
        Me.cboMigStarttime.Location = New System.Drawing.Point(363, 102)
        Me.cboMigStarttime.MinDate = New Date(2007, 1, 31, 0, 0, 0, 0)
        Me.cboMigStarttime.Name = "cboMigStarttime"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.cboMigStarttime, New String() {"value"})
        Me.cboMigStarttime.ShowUpDown = True
        Me.cboMigStarttime.Size = New System.Drawing.Size(97, 20)
        Me.cboMigStarttime.TabIndex = 4
        Me.cboMigStarttime.Value = New Date(2007, 1, 31, 0, 0, 0, 0)
        Me.rdoMigStartTime.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.rdoMigStartTime.CheckedIndex = 0
        Me.ConfigSettingsManager1.SetControlGroup(Me.rdoMigStartTime, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.rdoMigStartTime, True)
        ValueListItem7.DataValue = "Begin now"
        ValueListItem7.DisplayText = "Begin now"
        ValueListItem8.DataValue = "Begin at the time and date specified below"
        ValueListItem8.DisplayText = "Begin at the time and date specified below:"
        Me.rdoMigStartTime.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem7, ValueListItem8})
        Me.rdoMigStartTime.ItemSpacingHorizontal = 7
        Me.ConfigSettingsManager1.SetKey(Me.rdoMigStartTime, "")
        Me.rdoMigStartTime.Location = New System.Drawing.Point(43, 83)
        Me.rdoMigStartTime.Name = "rdoMigStartTime"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.rdoMigStartTime, New String() {"checkedIndex"})
        Me.rdoMigStartTime.Size = New System.Drawing.Size(417, 20)
        Me.rdoMigStartTime.TabIndex = 2
        Me.rdoMigStartTime.Text = "Begin now"
        Me.ConfigSettingsManager1.SetControlGroup(Me.pageReview, "")
        Me.pageReview.Controls.Add(Me.btnCancelTests)
        Me.pageReview.Controls.Add(Me.UltraLabel7)
        Me.pageReview.Controls.Add(Me.UltraGroupBox9)
        Me.pageReview.Controls.Add(Me.lblcurrentTask)
        Me.pageReview.Controls.Add(Me.pbjobstart)
        Me.pageReview.Controls.Add(Me.lblMigStart_StartTime)
        Me.pageReview.Controls.Add(Me.lblMigStart_StartTime_ButGoNow)
        Me.pageReview.Controls.Add(Me.lblMigStart_CopyFiles)
        Me.pageReview.Controls.Add(Me.lblMigStart_StartTime_ButCancel)
        Me.pageReview.Controls.Add(Me.lblMigStart_Environ)
        Me.pageReview.Controls.Add(Me.lblMigStart_Environ_Deatil)
        Me.pageReview.Controls.Add(Me.lblMigStart_StartTime_Deatil)
        Me.pageReview.Controls.Add(Me.picWaitTests)
        Me.pageReview.Controls.Add(Me.lblMapiWait)
        Me.ConfigSettingsManager1.SetKey(Me.pageReview, "")
        Me.pageReview.Location = New System.Drawing.Point(1, 23)
        Me.pageReview.Name = "pageReview"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.pageReview, Nothing)
        Me.pageReview.Size = New System.Drawing.Size(687, 388)
        Me.ConfigSettingsManager1.SetControlGroup(Me.btnCancelTests, "")
        Me.ConfigSettingsManager1.SetKey(Me.btnCancelTests, "")
        Me.btnCancelTests.Location = New System.Drawing.Point(525, 283)
        Me.btnCancelTests.Name = "btnCancelTests"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.btnCancelTests, Nothing)
        Me.btnCancelTests.Size = New System.Drawing.Size(90, 25)
        Me.btnCancelTests.TabIndex = 7
        Me.btnCancelTests.Values.Text = "Cancel Tests"
        Me.btnCancelTests.Visible = False
        Appearance63.FontData.Name = "Segoe UI"
        Appearance63.FontData.SizeInPoints = 8.0!
        Appearance63.ForeColor = System.Drawing.Color.Black
        Me.UltraLabel7.Appearance = Appearance63
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel7, "")
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel7, "")
        Me.UltraLabel7.Location = New System.Drawing.Point(73, 19)
        Me.UltraLabel7.Name = "UltraLabel7"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel7, Nothing)
        Me.UltraLabel7.Size = New System.Drawing.Size(541, 58)
        Me.UltraLabel7.TabIndex = 0
        Me.UltraLabel7.Text = resources.GetString("UltraLabel7.Text")
        Me.UltraLabel7.TextRenderingMode = Infragistics.Win.TextRenderingMode.GdiPlus
        Appearance64.FontData.Name = "Segoe UI"
        Appearance64.FontData.SizeInPoints = 8.0!
        Me.UltraGroupBox9.Appearance = Appearance64
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraGroupBox9, "")
        Me.UltraGroupBox9.Controls.Add(Me.lblNotifyEnabled)
        Me.UltraGroupBox9.Controls.Add(Me.lbloperatingmode)
        Me.UltraGroupBox9.Controls.Add(Me.lblIsBackFill)
        Me.UltraGroupBox9.Controls.Add(Me.lblMigrationType)
        Me.UltraGroupBox9.Controls.Add(Me.lblTotalRecipientsinBatch)
        Me.ConfigSettingsManager1.SetKey(Me.UltraGroupBox9, "")
        Me.UltraGroupBox9.Location = New System.Drawing.Point(72, 85)
        Me.UltraGroupBox9.Name = "UltraGroupBox9"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraGroupBox9, Nothing)
        Me.UltraGroupBox9.Size = New System.Drawing.Size(543, 160)
        Me.UltraGroupBox9.TabIndex = 1
        Me.UltraGroupBox9.Text = "Review Key Migration Settings"
        Me.UltraGroupBox9.TextRenderingMode = Infragistics.Win.TextRenderingMode.GdiPlus
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblNotifyEnabled, "")
        Me.ConfigSettingsManager1.SetKey(Me.lblNotifyEnabled, "")
        Me.lblNotifyEnabled.Location = New System.Drawing.Point(308, 58)
        Me.lblNotifyEnabled.Name = "lblNotifyEnabled"
        Me.lblNotifyEnabled.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2007Blue
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblNotifyEnabled, Nothing)
        Me.lblNotifyEnabled.Size = New System.Drawing.Size(111, 18)
        Me.lblNotifyEnabled.StateNormal.LongText.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNotifyEnabled.StateNormal.ShortText.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNotifyEnabled.TabIndex = 7
        Me.lblNotifyEnabled.Values.Text = "Notification enabled:"
        Me.ConfigSettingsManager1.SetControlGroup(Me.lbloperatingmode, "")
        Me.ConfigSettingsManager1.SetKey(Me.lbloperatingmode, "")
        Me.lbloperatingmode.Location = New System.Drawing.Point(10, 33)
        Me.lbloperatingmode.Name = "lbloperatingmode"
        Me.lbloperatingmode.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2007Blue
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lbloperatingmode, Nothing)
        Me.lbloperatingmode.Size = New System.Drawing.Size(93, 18)
        Me.lbloperatingmode.StateNormal.LongText.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbloperatingmode.StateNormal.ShortText.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbloperatingmode.TabIndex = 0
        Me.lbloperatingmode.Values.Text = "Operating mode:"
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblIsBackFill, "")
        Me.ConfigSettingsManager1.SetKey(Me.lblIsBackFill, "")
        Me.lblIsBackFill.Location = New System.Drawing.Point(10, 58)
        Me.lblIsBackFill.Name = "lblIsBackFill"
        Me.lblIsBackFill.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2007Blue
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblIsBackFill, Nothing)
        Me.lblIsBackFill.Size = New System.Drawing.Size(89, 18)
        Me.lblIsBackFill.StateNormal.LongText.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIsBackFill.StateNormal.ShortText.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIsBackFill.TabIndex = 2
        Me.lblIsBackFill.Values.Text = "Is Backfill based:"
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblMigrationType, "")
        Me.ConfigSettingsManager1.SetKey(Me.lblMigrationType, "")
        Me.lblMigrationType.Location = New System.Drawing.Point(308, 33)
        Me.lblMigrationType.Name = "lblMigrationType"
        Me.lblMigrationType.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2007Blue
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblMigrationType, Nothing)
        Me.lblMigrationType.Size = New System.Drawing.Size(84, 18)
        Me.lblMigrationType.StateNormal.LongText.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMigrationType.StateNormal.ShortText.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMigrationType.TabIndex = 1
        Me.lblMigrationType.Values.Text = "Migration type:"
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblTotalRecipientsinBatch, "")
        Me.ConfigSettingsManager1.SetKey(Me.lblTotalRecipientsinBatch, "")
        Me.lblTotalRecipientsinBatch.Location = New System.Drawing.Point(10, 82)
        Me.lblTotalRecipientsinBatch.Name = "lblTotalRecipientsinBatch"
        Me.lblTotalRecipientsinBatch.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2007Blue
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblTotalRecipientsinBatch, Nothing)
        Me.lblTotalRecipientsinBatch.Size = New System.Drawing.Size(128, 18)
        Me.lblTotalRecipientsinBatch.StateNormal.LongText.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTotalRecipientsinBatch.StateNormal.ShortText.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTotalRecipientsinBatch.TabIndex = 5
        Me.lblTotalRecipientsinBatch.Values.Text = "Total recipients in batch:"
        Appearance80.TextVAlignAsString = "Middle"
        Me.lblcurrentTask.Appearance = Appearance80
        Me.lblcurrentTask.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.None
        Me.lblcurrentTask.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.None
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblcurrentTask, "")
        Me.ConfigSettingsManager1.SetKey(Me.lblcurrentTask, "")
        Me.lblcurrentTask.Location = New System.Drawing.Point(72, 283)
        Me.lblcurrentTask.Name = "lblcurrentTask"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblcurrentTask, Nothing)
        Me.lblcurrentTask.Size = New System.Drawing.Size(434, 25)
        Me.lblcurrentTask.TabIndex = 6
        Me.ConfigSettingsManager1.SetControlGroup(Me.pbjobstart, "")
        Me.ConfigSettingsManager1.SetKey(Me.pbjobstart, "")
        Me.pbjobstart.Location = New System.Drawing.Point(288, 354)
        Me.pbjobstart.Name = "pbjobstart"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.pbjobstart, Nothing)
        Me.pbjobstart.Size = New System.Drawing.Size(326, 20)
        Me.pbjobstart.TabIndex = 12
        Me.pbjobstart.Text = "[Formatted]"
        Me.pbjobstart.Visible = False
        Appearance81.FontData.BoldAsString = "False"
        Appearance81.FontData.Name = "Segoe UI"
        Appearance81.ForeColor = System.Drawing.Color.Black
        Appearance81.ImageHAlign = Infragistics.Win.HAlign.Center
        Appearance81.TextVAlignAsString = "Middle"
        Me.lblMigStart_StartTime.Appearance = Appearance81
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblMigStart_StartTime, "")
        Me.ConfigSettingsManager1.SetKey(Me.lblMigStart_StartTime, "")
        Me.lblMigStart_StartTime.Location = New System.Drawing.Point(73, 251)
        Me.lblMigStart_StartTime.Name = "lblMigStart_StartTime"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblMigStart_StartTime, Nothing)
        Me.lblMigStart_StartTime.Size = New System.Drawing.Size(77, 24)
        Me.lblMigStart_StartTime.TabIndex = 2
        Me.lblMigStart_StartTime.Text = "Delayed Start:"
        Me.lblMigStart_StartTime.TextRenderingMode = Infragistics.Win.TextRenderingMode.GdiPlus
        Me.lblMigStart_StartTime.Visible = False
        Me.lblMigStart_StartTime_ButGoNow.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.lblMigStart_StartTime_ButGoNow.BackColor = System.Drawing.Color.Transparent
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblMigStart_StartTime_ButGoNow, "")
        Me.lblMigStart_StartTime_ButGoNow.Image = Global.UI.My.Resources.Resources.Right_Arrow_blue
        Me.ConfigSettingsManager1.SetKey(Me.lblMigStart_StartTime_ButGoNow, "")
        Me.lblMigStart_StartTime_ButGoNow.Location = New System.Drawing.Point(585, 250)
        Me.lblMigStart_StartTime_ButGoNow.Name = "lblMigStart_StartTime_ButGoNow"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblMigStart_StartTime_ButGoNow, Nothing)
        Me.lblMigStart_StartTime_ButGoNow.Size = New System.Drawing.Size(29, 27)
        Me.lblMigStart_StartTime_ButGoNow.TabIndex = 5
        UltraToolTipInfo11.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        UltraToolTipInfo11.ToolTipText = "Stop waiting and start now..."
        Me.MainUIToolTipManager.SetUltraToolTip(Me.lblMigStart_StartTime_ButGoNow, UltraToolTipInfo11)
        Me.lblMigStart_StartTime_ButGoNow.UseVisualStyleBackColor = False
        Me.lblMigStart_StartTime_ButGoNow.Visible = False
        Appearance68.FontData.BoldAsString = "False"
        Appearance68.FontData.Name = "Segoe UI"
        Appearance68.ForeColor = System.Drawing.Color.Black
        Appearance68.TextVAlignAsString = "Middle"
        Me.lblMigStart_CopyFiles.Appearance = Appearance68
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblMigStart_CopyFiles, "")
        Me.ConfigSettingsManager1.SetKey(Me.lblMigStart_CopyFiles, "")
        Me.lblMigStart_CopyFiles.Location = New System.Drawing.Point(72, 351)
        Me.lblMigStart_CopyFiles.Name = "lblMigStart_CopyFiles"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblMigStart_CopyFiles, Nothing)
        Me.lblMigStart_CopyFiles.Size = New System.Drawing.Size(197, 23)
        Me.lblMigStart_CopyFiles.TabIndex = 11
        Me.lblMigStart_CopyFiles.Text = "Setting up migration batch:"
        Me.lblMigStart_CopyFiles.TextRenderingMode = Infragistics.Win.TextRenderingMode.GdiPlus
        Me.lblMigStart_CopyFiles.Visible = False
        Me.lblMigStart_StartTime_ButCancel.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.lblMigStart_StartTime_ButCancel.BackColor = System.Drawing.Color.Transparent
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblMigStart_StartTime_ButCancel, "")
        Me.lblMigStart_StartTime_ButCancel.Image = Global.UI.My.Resources.Resources.RemoveALLIcon
        Me.ConfigSettingsManager1.SetKey(Me.lblMigStart_StartTime_ButCancel, "")
        Me.lblMigStart_StartTime_ButCancel.Location = New System.Drawing.Point(544, 250)
        Me.lblMigStart_StartTime_ButCancel.Name = "lblMigStart_StartTime_ButCancel"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblMigStart_StartTime_ButCancel, Nothing)
        Me.lblMigStart_StartTime_ButCancel.Size = New System.Drawing.Size(29, 27)
        Me.lblMigStart_StartTime_ButCancel.TabIndex = 4
        UltraToolTipInfo2.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        UltraToolTipInfo2.ToolTipText = "Cancel Start and return to wizard"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.lblMigStart_StartTime_ButCancel, UltraToolTipInfo2)
        Me.lblMigStart_StartTime_ButCancel.UseVisualStyleBackColor = False
        Me.lblMigStart_StartTime_ButCancel.Visible = False
        Appearance65.FontData.BoldAsString = "False"
        Appearance65.FontData.Name = "Segoe UI"
        Appearance65.ForeColor = System.Drawing.Color.Black
        Appearance65.TextVAlignAsString = "Middle"
        Me.lblMigStart_Environ.Appearance = Appearance65
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblMigStart_Environ, "")
        Me.ConfigSettingsManager1.SetKey(Me.lblMigStart_Environ, "")
        Me.lblMigStart_Environ.Location = New System.Drawing.Point(73, 288)
        Me.lblMigStart_Environ.Name = "lblMigStart_Environ"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblMigStart_Environ, Nothing)
        Me.lblMigStart_Environ.Size = New System.Drawing.Size(197, 23)
        Me.lblMigStart_Environ.TabIndex = 8
        Me.lblMigStart_Environ.Text = "Environment readiness:"
        Me.lblMigStart_Environ.TextRenderingMode = Infragistics.Win.TextRenderingMode.GdiPlus
        Me.lblMigStart_Environ.Visible = False
        Appearance66.FontData.BoldAsString = "False"
        Appearance66.FontData.Name = "Segoe UI"
        Appearance66.ForeColor = System.Drawing.Color.Black
        Appearance66.ImageHAlign = Infragistics.Win.HAlign.Center
        Appearance66.TextVAlignAsString = "Middle"
        Me.lblMigStart_Environ_Deatil.Appearance = Appearance66
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblMigStart_Environ_Deatil, "")
        Me.ConfigSettingsManager1.SetKey(Me.lblMigStart_Environ_Deatil, "")
        Me.lblMigStart_Environ_Deatil.Location = New System.Drawing.Point(288, 288)
        Me.lblMigStart_Environ_Deatil.Name = "lblMigStart_Environ_Deatil"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblMigStart_Environ_Deatil, Nothing)
        Me.lblMigStart_Environ_Deatil.Size = New System.Drawing.Size(326, 23)
        Me.lblMigStart_Environ_Deatil.TabIndex = 9
        Me.lblMigStart_Environ_Deatil.Text = "Waiting.."
        Me.lblMigStart_Environ_Deatil.TextRenderingMode = Infragistics.Win.TextRenderingMode.GdiPlus
        Me.lblMigStart_Environ_Deatil.Visible = False
        Appearance69.FontData.BoldAsString = "False"
        Appearance69.FontData.Name = "Segoe UI"
        Appearance69.ForeColor = System.Drawing.Color.Firebrick
        Appearance69.ImageHAlign = Infragistics.Win.HAlign.Center
        Appearance69.TextVAlignAsString = "Middle"
        Me.lblMigStart_StartTime_Deatil.Appearance = Appearance69
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblMigStart_StartTime_Deatil, "")
        Me.ConfigSettingsManager1.SetKey(Me.lblMigStart_StartTime_Deatil, "")
        Me.lblMigStart_StartTime_Deatil.Location = New System.Drawing.Point(156, 251)
        Me.lblMigStart_StartTime_Deatil.Name = "lblMigStart_StartTime_Deatil"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblMigStart_StartTime_Deatil, Nothing)
        Me.lblMigStart_StartTime_Deatil.Size = New System.Drawing.Size(322, 24)
        Me.lblMigStart_StartTime_Deatil.TabIndex = 3
        Me.lblMigStart_StartTime_Deatil.Text = "Start immediately"
        Me.lblMigStart_StartTime_Deatil.TextRenderingMode = Infragistics.Win.TextRenderingMode.GdiPlus
        Me.lblMigStart_StartTime_Deatil.Visible = False
        Me.ConfigSettingsManager1.SetControlGroup(Me.picWaitTests, "")
        Me.picWaitTests.Image = CType(resources.GetObject("picWaitTests.Image"), System.Drawing.Image)
        Me.ConfigSettingsManager1.SetKey(Me.picWaitTests, "")
        Me.picWaitTests.Location = New System.Drawing.Point(445, 313)
        Me.picWaitTests.Name = "picWaitTests"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.picWaitTests, Nothing)
        Me.picWaitTests.Size = New System.Drawing.Size(171, 28)
        Me.picWaitTests.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picWaitTests.TabIndex = 29
        Me.picWaitTests.TabStop = False
        Me.picWaitTests.Visible = False
        Appearance70.FontData.ItalicAsString = "False"
        Appearance70.FontData.Name = "Segoe UI"
        Appearance70.FontData.SizeInPoints = 7.5!
        Appearance70.ForeColor = System.Drawing.Color.DimGray
        Appearance70.TextVAlignAsString = "Middle"
        Me.lblMapiWait.Appearance = Appearance70
        Me.lblMapiWait.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.None
        Me.lblMapiWait.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.None
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblMapiWait, "")
        Me.ConfigSettingsManager1.SetKey(Me.lblMapiWait, "")
        Me.lblMapiWait.Location = New System.Drawing.Point(72, 317)
        Me.lblMapiWait.Name = "lblMapiWait"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblMapiWait, Nothing)
        Me.lblMapiWait.Size = New System.Drawing.Size(367, 21)
        Me.lblMapiWait.TabIndex = 10
        Me.lblMapiWait.Text = "(Note: If a server is offline it can take up to 2 minutes for MAPI/TCP to timeou" & _
            "t.)"
        Me.lblMapiWait.Visible = False
        Me.lblMapiWait.WrapText = False
        Me.ConfigSettingsManager1.SetControlGroup(Me.pageConnectTestResults, "")
        Me.pageConnectTestResults.Controls.Add(Me.btnStartMigration)
        Me.pageConnectTestResults.Controls.Add(Me.lblFailedServersWarning)
        Me.pageConnectTestResults.Controls.Add(Me.lvDatabaseConnectionTestResults)
        Me.pageConnectTestResults.Controls.Add(Me.lvServerConnectionTestResults)
        Me.pageConnectTestResults.Controls.Add(Me.lblFailedDatabases)
        Me.pageConnectTestResults.Controls.Add(Me.UltraLabel93)
        Me.pageConnectTestResults.Controls.Add(Me.UltraLabel89)
        Me.pageConnectTestResults.Controls.Add(Me.lblFailedServers)
        Me.ConfigSettingsManager1.SetKey(Me.pageConnectTestResults, "")
        Me.pageConnectTestResults.Location = New System.Drawing.Point(-10000, -10000)
        Me.pageConnectTestResults.Name = "pageConnectTestResults"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.pageConnectTestResults, Nothing)
        Me.pageConnectTestResults.Size = New System.Drawing.Size(687, 388)
        Me.ConfigSettingsManager1.SetControlGroup(Me.btnStartMigration, "")
        Me.ConfigSettingsManager1.SetKey(Me.btnStartMigration, "")
        Me.btnStartMigration.Location = New System.Drawing.Point(571, 141)
        Me.btnStartMigration.Name = "btnStartMigration"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.btnStartMigration, Nothing)
        Me.btnStartMigration.Size = New System.Drawing.Size(100, 43)
        Me.btnStartMigration.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnStartMigration.TabIndex = 3
        Me.btnStartMigration.Values.Text = "Start Migration"
        Appearance71.ForeColor = System.Drawing.Color.BlueViolet
        Me.lblFailedServersWarning.Appearance = Appearance71
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblFailedServersWarning, "")
        Me.lblFailedServersWarning.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.ConfigSettingsManager1.SetKey(Me.lblFailedServersWarning, "")
        Me.lblFailedServersWarning.Location = New System.Drawing.Point(15, 141)
        Me.lblFailedServersWarning.Name = "lblFailedServersWarning"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblFailedServersWarning, Nothing)
        Me.lblFailedServersWarning.Size = New System.Drawing.Size(550, 43)
        Me.lblFailedServersWarning.TabIndex = 2
        Me.lblFailedServersWarning.Text = resources.GetString("lblFailedServersWarning.Text")
        Me.lblFailedServersWarning.Visible = False
        Me.ConfigSettingsManager1.SetControlGroup(Me.lvDatabaseConnectionTestResults, "")
        Me.ConfigSettingsManager1.SetKey(Me.lvDatabaseConnectionTestResults, "")
        Me.lvDatabaseConnectionTestResults.Location = New System.Drawing.Point(19, 211)
        Appearance72.Image = Global.UI.My.Resources.Resources.database_2______16_x_16_x_32
        Me.lvDatabaseConnectionTestResults.MainColumn.ItemAppearance = Appearance72
        Me.lvDatabaseConnectionTestResults.MainColumn.Key = "name"
        Me.lvDatabaseConnectionTestResults.MainColumn.Text = "Database Name"
        Me.lvDatabaseConnectionTestResults.MainColumn.VisiblePositionInDetailsView = 1
        Me.lvDatabaseConnectionTestResults.MainColumn.Width = 120
        Me.lvDatabaseConnectionTestResults.Name = "lvDatabaseConnectionTestResults"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lvDatabaseConnectionTestResults, Nothing)
        Me.lvDatabaseConnectionTestResults.Size = New System.Drawing.Size(652, 139)
        UltraListViewSubItemColumn8.Key = "site"
        UltraListViewSubItemColumn8.Text = "Database Site"
        UltraListViewSubItemColumn8.VisiblePositionInDetailsView = 3
        UltraListViewSubItemColumn9.AllowMoving = Infragistics.Win.DefaultableBoolean.[False]
        UltraListViewSubItemColumn9.AllowSizing = Infragistics.Win.DefaultableBoolean.[False]
        UltraListViewSubItemColumn9.DataType = GetType(System.Drawing.Bitmap)
        UltraListViewSubItemColumn9.Key = "success"
        UltraListViewSubItemColumn9.Text = " "
        UltraListViewSubItemColumn9.VisiblePositionInDetailsView = 0
        UltraListViewSubItemColumn9.Width = 24
        UltraListViewSubItemColumn10.Key = "errortext"
        UltraListViewSubItemColumn10.Text = "Test Result Info"
        UltraListViewSubItemColumn10.VisiblePositionInDetailsView = 4
        UltraListViewSubItemColumn10.Width = 500
        Me.lvDatabaseConnectionTestResults.SubItemColumns.AddRange(New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn() {UltraListViewSubItemColumn8, UltraListViewSubItemColumn9, UltraListViewSubItemColumn10})
        Me.lvDatabaseConnectionTestResults.TabIndex = 6
        Me.lvDatabaseConnectionTestResults.View = Infragistics.Win.UltraWinListView.UltraListViewStyle.Details
        Me.ConfigSettingsManager1.SetControlGroup(Me.lvServerConnectionTestResults, "")
        Me.ConfigSettingsManager1.SetKey(Me.lvServerConnectionTestResults, "")
        Me.lvServerConnectionTestResults.Location = New System.Drawing.Point(19, 25)
        Appearance11.Image = Global.UI.My.Resources.Resources.server
        Me.lvServerConnectionTestResults.MainColumn.ItemAppearance = Appearance11
        Me.lvServerConnectionTestResults.MainColumn.Key = "type"
        Me.lvServerConnectionTestResults.MainColumn.Text = "Server Type"
        Me.lvServerConnectionTestResults.MainColumn.VisiblePositionInDetailsView = 1
        Me.lvServerConnectionTestResults.MainColumn.Width = 80
        Me.lvServerConnectionTestResults.Name = "lvServerConnectionTestResults"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lvServerConnectionTestResults, Nothing)
        Me.lvServerConnectionTestResults.Size = New System.Drawing.Size(652, 110)
        UltraListViewSubItemColumn5.Key = "site"
        UltraListViewSubItemColumn5.Text = "Server Site"
        UltraListViewSubItemColumn5.VisiblePositionInDetailsView = 4
        UltraListViewSubItemColumn6.AllowMoving = Infragistics.Win.DefaultableBoolean.[False]
        UltraListViewSubItemColumn6.AllowSizing = Infragistics.Win.DefaultableBoolean.[False]
        UltraListViewSubItemColumn6.DataType = GetType(System.Drawing.Bitmap)
        UltraListViewSubItemColumn6.Key = "success"
        UltraListViewSubItemColumn6.Text = " "
        UltraListViewSubItemColumn6.VisiblePositionInDetailsView = 0
        UltraListViewSubItemColumn6.Width = 24
        UltraListViewSubItemColumn7.Key = "errortext"
        UltraListViewSubItemColumn7.Text = "Test Result Info"
        UltraListViewSubItemColumn7.VisiblePositionInDetailsView = 5
        UltraListViewSubItemColumn7.Width = 500
        UltraListViewSubItemColumn4.Key = "name"
        UltraListViewSubItemColumn4.Text = "Server Name"
        UltraListViewSubItemColumn4.VisiblePositionInDetailsView = 3
        Me.lvServerConnectionTestResults.SubItemColumns.AddRange(New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn() {UltraListViewSubItemColumn5, UltraListViewSubItemColumn6, UltraListViewSubItemColumn7, UltraListViewSubItemColumn4})
        Me.lvServerConnectionTestResults.TabIndex = 1
        Me.lvServerConnectionTestResults.View = Infragistics.Win.UltraWinListView.UltraListViewStyle.Details
        Appearance79.ForeColor = System.Drawing.Color.Red
        Me.lblFailedDatabases.Appearance = Appearance79
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblFailedDatabases, "")
        Me.lblFailedDatabases.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.ConfigSettingsManager1.SetKey(Me.lblFailedDatabases, "")
        Me.lblFailedDatabases.Location = New System.Drawing.Point(15, 356)
        Me.lblFailedDatabases.Name = "lblFailedDatabases"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblFailedDatabases, Nothing)
        Me.lblFailedDatabases.Size = New System.Drawing.Size(656, 27)
        Me.lblFailedDatabases.TabIndex = 7
        Me.lblFailedDatabases.Text = resources.GetString("lblFailedDatabases.Text")
        Me.lblFailedDatabases.Visible = False
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel93, "")
        Me.UltraLabel93.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel93, "")
        Me.UltraLabel93.Location = New System.Drawing.Point(16, 194)
        Me.UltraLabel93.Name = "UltraLabel93"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel93, Nothing)
        Me.UltraLabel93.Size = New System.Drawing.Size(463, 15)
        Me.UltraLabel93.TabIndex = 5
        Me.UltraLabel93.Text = "The following are the Database connection results"
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel89, "")
        Me.UltraLabel89.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel89, "")
        Me.UltraLabel89.Location = New System.Drawing.Point(16, 9)
        Me.UltraLabel89.Name = "UltraLabel89"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel89, Nothing)
        Me.UltraLabel89.Size = New System.Drawing.Size(463, 16)
        Me.UltraLabel89.TabIndex = 0
        Me.UltraLabel89.Text = "The following are the Server connection results"
        Appearance82.ForeColor = System.Drawing.Color.Red
        Me.lblFailedServers.Appearance = Appearance82
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblFailedServers, "")
        Me.lblFailedServers.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.ConfigSettingsManager1.SetKey(Me.lblFailedServers, "")
        Me.lblFailedServers.Location = New System.Drawing.Point(15, 143)
        Me.lblFailedServers.Name = "lblFailedServers"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblFailedServers, Nothing)
        Me.lblFailedServers.Size = New System.Drawing.Size(656, 27)
        Me.lblFailedServers.TabIndex = 4
        Me.lblFailedServers.Text = resources.GetString("lblFailedServers.Text")
        Me.lblFailedServers.Visible = False
        Me.pageADProperties.Controls.Add(Me.exbrADOptions)
        Me.pageADProperties.Location = New System.Drawing.Point(1, 23)
        Me.pageADProperties.Name = "pageADProperties"
        Me.pageADProperties.Size = New System.Drawing.Size(688, 383)
        Appearance85.BackColor = System.Drawing.Color.White
        Me.exbrADOptions.Appearance = Appearance85
        Me.exbrADOptions.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.exbrADOptions.Controls.Add(Me.UltraExplorerBarContainerControl1)
        Me.exbrADOptions.Controls.Add(Me.UltraExplorerBarContainerControl2)
        Me.exbrADOptions.Dock = System.Windows.Forms.DockStyle.Fill
        UltraExplorerBarGroup4.Container = Me.UltraExplorerBarContainerControl1
        Appearance300.BackColor = System.Drawing.Color.White
        UltraExplorerBarGroup4.Settings.AppearancesLarge.ActiveAppearance = Appearance300
        Appearance83.BackColor = System.Drawing.Color.White
        UltraExplorerBarGroup4.Settings.AppearancesLarge.Appearance = Appearance83
        Appearance84.BackColor = System.Drawing.Color.White
        UltraExplorerBarGroup4.Settings.AppearancesLarge.HeaderAppearance = Appearance84
        Appearance86.BackColor = System.Drawing.Color.White
        UltraExplorerBarGroup4.Settings.AppearancesLarge.ItemAreaAppearance = Appearance86
        Appearance87.BackColor = System.Drawing.Color.White
        UltraExplorerBarGroup4.Settings.AppearancesSmall.ActiveAppearance = Appearance87
        UltraExplorerBarGroup4.Settings.ContainerHeight = 255
        UltraExplorerBarGroup4.Text = "Account Options"
        UltraExplorerBarGroup39.Container = Me.UltraExplorerBarContainerControl2
        UltraExplorerBarGroup39.Expanded = False
        UltraExplorerBarGroup39.Settings.ContainerHeight = 56
        UltraExplorerBarGroup39.Text = "User AD Profile Options"
        Me.exbrADOptions.Groups.AddRange(New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup() {UltraExplorerBarGroup4, UltraExplorerBarGroup39})
        Me.exbrADOptions.GroupSettings.AllowDrag = Infragistics.Win.DefaultableBoolean.[False]
        Me.exbrADOptions.GroupSettings.AllowEdit = Infragistics.Win.DefaultableBoolean.[False]
        Me.exbrADOptions.GroupSettings.AllowItemDrop = Infragistics.Win.DefaultableBoolean.[False]
        Me.exbrADOptions.GroupSettings.AllowItemUncheck = Infragistics.Win.DefaultableBoolean.[False]
        Me.exbrADOptions.GroupSettings.BorderStyleItemArea = Infragistics.Win.UIElementBorderStyle.Etched
        Me.exbrADOptions.GroupSettings.HeaderButtonStyle = Infragistics.Win.UIElementButtonStyle.Button3D
        Me.exbrADOptions.GroupSettings.Style = Infragistics.Win.UltraWinExplorerBar.GroupStyle.ControlContainer
        Me.exbrADOptions.Location = New System.Drawing.Point(0, 0)
        Me.exbrADOptions.Name = "exbrADOptions"
        Me.exbrADOptions.NavigationMaxGroupHeaders = 2
        ScrollBarLook11.ViewStyle = Infragistics.Win.UltraWinScrollBar.ScrollBarViewStyle.VisualStudio2005
        Me.exbrADOptions.ScrollBarLook = ScrollBarLook11
        Me.exbrADOptions.Size = New System.Drawing.Size(688, 383)
        Me.exbrADOptions.TabIndex = 0
        Me.exbrADOptions.TextRenderingMode = Infragistics.Win.TextRenderingMode.GdiPlus
        Me.exbrADOptions.UseAppStyling = False
        Me.exbrADOptions.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.exbrADOptions.ViewStyle = Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarViewStyle.XP
        Me.UltraTabPageControl18.Controls.Add(Me.UltraExplorerBar4)
        Me.UltraTabPageControl18.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl18.Name = "UltraTabPageControl18"
        Me.UltraTabPageControl18.Size = New System.Drawing.Size(688, 383)
        Appearance301.BackColor = System.Drawing.Color.White
        Me.UltraExplorerBar4.Appearance = Appearance301
        Me.UltraExplorerBar4.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.UltraExplorerBar4.Controls.Add(Me.UltraExplorerBarContainerControl7)
        Me.UltraExplorerBar4.Controls.Add(Me.UltraExplorerBarContainerControl8)
        Me.UltraExplorerBar4.Dock = System.Windows.Forms.DockStyle.Fill
        UltraExplorerBarGroup5.Container = Me.UltraExplorerBarContainerControl7
        Appearance88.BackColor = System.Drawing.Color.White
        UltraExplorerBarGroup5.Settings.AppearancesLarge.ActiveAppearance = Appearance88
        Appearance89.BackColor = System.Drawing.Color.White
        UltraExplorerBarGroup5.Settings.AppearancesLarge.Appearance = Appearance89
        Appearance90.BackColor = System.Drawing.Color.White
        UltraExplorerBarGroup5.Settings.AppearancesLarge.HeaderAppearance = Appearance90
        Appearance91.BackColor = System.Drawing.Color.White
        UltraExplorerBarGroup5.Settings.AppearancesLarge.ItemAreaAppearance = Appearance91
        Appearance92.BackColor = System.Drawing.Color.White
        UltraExplorerBarGroup5.Settings.AppearancesSmall.ActiveAppearance = Appearance92
        UltraExplorerBarGroup5.Settings.ContainerHeight = 862
        UltraExplorerBarGroup5.Text = "Exchange General Settings"
        UltraExplorerBarGroup40.Container = Me.UltraExplorerBarContainerControl8
        UltraExplorerBarGroup40.Settings.ContainerHeight = 55
        UltraExplorerBarGroup40.Text = "Exchange Advanced"
        Me.UltraExplorerBar4.Groups.AddRange(New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup() {UltraExplorerBarGroup5, UltraExplorerBarGroup40})
        Me.UltraExplorerBar4.GroupSettings.AllowDrag = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraExplorerBar4.GroupSettings.AllowEdit = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraExplorerBar4.GroupSettings.AllowItemDrop = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraExplorerBar4.GroupSettings.AllowItemUncheck = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraExplorerBar4.GroupSettings.BorderStyleItemArea = Infragistics.Win.UIElementBorderStyle.Etched
        Me.UltraExplorerBar4.GroupSettings.HeaderButtonStyle = Infragistics.Win.UIElementButtonStyle.Button3D
        Me.UltraExplorerBar4.GroupSettings.Style = Infragistics.Win.UltraWinExplorerBar.GroupStyle.ControlContainer
        Me.UltraExplorerBar4.Location = New System.Drawing.Point(0, 0)
    End Sub

End Class
