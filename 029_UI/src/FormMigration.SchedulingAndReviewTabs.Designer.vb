Partial Class FormMigration
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart10()
        Dim ValueListItem1 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem2 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraToolTipInfo1 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Stop waiting and start now...", Infragistics.Win.ToolTipImage.Info, Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraToolTipInfo2 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Cancel Start and return to wizard", Infragistics.Win.ToolTipImage.Info, Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance10 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraListViewSubItemColumn1 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("site")
        Dim UltraListViewSubItemColumn2 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("success")
        Dim UltraListViewSubItemColumn3 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("errortext")
        Dim Appearance12 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraListViewSubItemColumn4 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("site")
        Dim UltraListViewSubItemColumn5 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("success")
        Dim UltraListViewSubItemColumn6 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("errortext")
        Dim UltraListViewSubItemColumn7 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("name")
        Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMigration))
        Me.ConfigSettingsManager1.SetPropertyNames(Me.cmdRemoveEmail, Nothing)
        Me.cmdRemoveEmail.Size = New System.Drawing.Size(86, 29)
        Me.cmdRemoveEmail.TabIndex = 8
        Me.cmdRemoveEmail.Text = "&Remove email"
        Me.cmdRemoveEmail.UseVisualStyleBackColor = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.cmdAddEmailAddress, "")
        Me.ConfigSettingsManager1.SetKey(Me.cmdAddEmailAddress, "")
        Me.cmdAddEmailAddress.Location = New System.Drawing.Point(519, 137)
        Me.cmdAddEmailAddress.Name = "cmdAddEmailAddress"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.cmdAddEmailAddress, Nothing)
        Me.cmdAddEmailAddress.Size = New System.Drawing.Size(86, 29)
        Me.cmdAddEmailAddress.TabIndex = 7
        Me.cmdAddEmailAddress.Text = "&Add email"
        Me.cmdAddEmailAddress.UseVisualStyleBackColor = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.Label3, "")
        Me.ConfigSettingsManager1.SetKey(Me.Label3, "")
        Me.Label3.Location = New System.Drawing.Point(259, 96)
        Me.Label3.Name = "Label3"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.Label3, Nothing)
        Me.Label3.Size = New System.Drawing.Size(255, 18)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Specify in minutes how often to send notifications:"
        Me.ConfigSettingsManager1.SetControlGroup(Me.NumNotifyEveryXMins, "")
        Me.ConfigSettingsManager1.SetKey(Me.NumNotifyEveryXMins, "")
        Me.NumNotifyEveryXMins.Location = New System.Drawing.Point(519, 96)
        Me.NumNotifyEveryXMins.Maximum = New Decimal(New Integer() {120, 0, 0, 0})
        Me.NumNotifyEveryXMins.Minimum = New Decimal(New Integer() {15, 0, 0, 0})
        Me.NumNotifyEveryXMins.Name = "NumNotifyEveryXMins"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.NumNotifyEveryXMins, Nothing)
        Me.NumNotifyEveryXMins.Size = New System.Drawing.Size(85, 20)
        Me.NumNotifyEveryXMins.TabIndex = 4
        Me.NumNotifyEveryXMins.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.NumNotifyEveryXMins.Value = New Decimal(New Integer() {15, 0, 0, 0})
        Me.lvEmailAddresses.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Email})
        Me.ConfigSettingsManager1.SetControlGroup(Me.lvEmailAddresses, "")
        Me.lvEmailAddresses.FullRowSelect = True
        Me.lvEmailAddresses.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ConfigSettingsManager1.SetKey(Me.lvEmailAddresses, "")
        Me.lvEmailAddresses.Location = New System.Drawing.Point(90, 137)
        Me.lvEmailAddresses.MultiSelect = False
        Me.lvEmailAddresses.Name = "lvEmailAddresses"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lvEmailAddresses, Nothing)
        Me.lvEmailAddresses.Size = New System.Drawing.Size(424, 166)
        Me.lvEmailAddresses.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvEmailAddresses.TabIndex = 6
        Me.lvEmailAddresses.UseCompatibleStateImageBehavior = False
        Me.lvEmailAddresses.View = System.Windows.Forms.View.Details
        Me.Email.Text = "Email Address"
        Me.Email.Width = 600
        Me.ChkSendNotications.AutoSize = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.ChkSendNotications, "")
        Me.ConfigSettingsManager1.SetKey(Me.ChkSendNotications, "")
        Me.ChkSendNotications.Location = New System.Drawing.Point(90, 95)
        Me.ChkSendNotications.Name = "ChkSendNotications"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.ChkSendNotications, Nothing)
        Me.ChkSendNotications.Size = New System.Drawing.Size(156, 17)
        Me.ChkSendNotications.TabIndex = 2
        Me.ChkSendNotications.Text = "Send Notifications via email"
        Me.ChkSendNotications.UseVisualStyleBackColor = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel49, "")
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel49, "")
        Me.UltraLabel49.Location = New System.Drawing.Point(12, 39)
        Me.UltraLabel49.Name = "UltraLabel49"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel49, Nothing)
        Me.UltraLabel49.Size = New System.Drawing.Size(529, 31)
        Me.UltraLabel49.TabIndex = 1
        Me.UltraLabel49.Text = "You can configure Notification settings to send you migration batch updates via email at regular intervals while the batch is active. (This feature requires Internet Access)"
        Me.UltraLabel49.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel50, "")
        Me.UltraLabel50.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel50, "")
        Me.UltraLabel50.Location = New System.Drawing.Point(11, 22)
        Me.UltraLabel50.Name = "UltraLabel50"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel50, Nothing)
        Me.UltraLabel50.Size = New System.Drawing.Size(209, 22)
        Me.UltraLabel50.TabIndex = 0
        Me.UltraLabel50.Text = "Notification Settings"
        Me.UltraLabel50.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraTabPageControl6, "")
        Me.UltraTabPageControl6.Controls.Add(Me.Label7)
        Me.UltraTabPageControl6.Controls.Add(Me.Label8)
        Me.UltraTabPageControl6.Controls.Add(Me.chkProvisionandpause)
        Me.UltraTabPageControl6.Controls.Add(Me.Label6)
        Me.UltraTabPageControl6.Controls.Add(Me.Label5)
        Me.UltraTabPageControl6.Controls.Add(Me.cboMigStartDate)
        Me.UltraTabPageControl6.Controls.Add(Me.cboMigStarttime)
        Me.UltraTabPageControl6.Controls.Add(Me.rdoMigStartTime)
        Me.ConfigSettingsManager1.SetKey(Me.UltraTabPageControl6, "")
        Me.UltraTabPageControl6.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl6.Name = "UltraTabPageControl6"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraTabPageControl6, Nothing)
        Me.UltraTabPageControl6.Size = New System.Drawing.Size(689, 367)
        Me.ConfigSettingsManager1.SetControlGroup(Me.Label7, "")
        Me.ConfigSettingsManager1.SetKey(Me.Label7, "")
        Me.Label7.Location = New System.Drawing.Point(16, 159)
        Me.Label7.Name = "Label7"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.Label7, Nothing)
        Me.Label7.Size = New System.Drawing.Size(633, 55)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = resources.GetString("Label7.Text")
        Me.Label8.AutoSize = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.Label8, "")
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.Label8, "")
        Me.Label8.Location = New System.Drawing.Point(7, 142)
        Me.Label8.Name = "Label8"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.Label8, Nothing)
        Me.Label8.Size = New System.Drawing.Size(123, 13)
        Me.Label8.TabIndex = 5
        Me.Label8.Text = "Provision and pause:"
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkProvisionandpause, "")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkProvisionandpause, True)
        Me.ConfigSettingsManager1.SetKey(Me.chkProvisionandpause, "")
        Me.chkProvisionandpause.Location = New System.Drawing.Point(19, 217)
        Me.chkProvisionandpause.Name = "chkProvisionandpause"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkProvisionandpause, New String() {"Checked"})
        Me.chkProvisionandpause.Size = New System.Drawing.Size(240, 20)
        Me.chkProvisionandpause.TabIndex = 7
        Me.chkProvisionandpause.Text = "Enable Provision and pause for this batch"
        Me.ConfigSettingsManager1.SetControlGroup(Me.Label6, "")
        Me.ConfigSettingsManager1.SetKey(Me.Label6, "")
        Me.Label6.Location = New System.Drawing.Point(25, 38)
        Me.Label6.Name = "Label6"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.Label6, Nothing)
        Me.Label6.Size = New System.Drawing.Size(498, 39)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "Below you can schedule a start date and time for the migration. If set, to migration tool will wait for this time and being migration operations."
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
        ValueListItem1.DataValue = "Begin now"
        ValueListItem1.DisplayText = "Begin now"
        ValueListItem2.DataValue = "Begin at the time and date specified below"
        ValueListItem2.DisplayText = "Begin at the time and date specified below:"
        Me.rdoMigStartTime.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem1, ValueListItem2})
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
        Appearance1.FontData.Name = "Segoe UI"
        Appearance1.FontData.SizeInPoints = 8.0!
        Appearance1.ForeColor = System.Drawing.Color.Black
        Me.UltraLabel7.Appearance = Appearance1
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel7, "")
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel7, "")
        Me.UltraLabel7.Location = New System.Drawing.Point(73, 19)
        Me.UltraLabel7.Name = "UltraLabel7"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel7, Nothing)
        Me.UltraLabel7.Size = New System.Drawing.Size(541, 58)
        Me.UltraLabel7.TabIndex = 0
        Me.UltraLabel7.Text = resources.GetString("UltraLabel7.Text")
        Me.UltraLabel7.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        Appearance2.FontData.Name = "Segoe UI"
        Appearance2.FontData.SizeInPoints = 8.0!
        Me.UltraGroupBox9.Appearance = Appearance2
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraGroupBox9, "")
        Me.UltraGroupBox9.Controls.Add(Me.lblCoexistanceNameSapce)
        Me.UltraGroupBox9.Controls.Add(Me.lblCreateLinked)
        Me.UltraGroupBox9.Controls.Add(Me.LblProfileManagerEnabled)
        Me.UltraGroupBox9.Controls.Add(Me.lblNotifyEnabled)
        Me.UltraGroupBox9.Controls.Add(Me.lbloperatingmode)
        Me.UltraGroupBox9.Controls.Add(Me.lblIsBackFill)
        Me.UltraGroupBox9.Controls.Add(Me.lblMigrationType)
        Me.UltraGroupBox9.Controls.Add(Me.lblCoexistanceEnabled)
        Me.UltraGroupBox9.Controls.Add(Me.lblTotalRecipientsinBatch)
        Me.ConfigSettingsManager1.SetKey(Me.UltraGroupBox9, "")
        Me.UltraGroupBox9.Location = New System.Drawing.Point(72, 85)
        Me.UltraGroupBox9.Name = "UltraGroupBox9"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraGroupBox9, Nothing)
        Me.UltraGroupBox9.Size = New System.Drawing.Size(543, 160)
        Me.UltraGroupBox9.TabIndex = 1
        Me.UltraGroupBox9.Text = "Review Key Migration Settings"
        Me.UltraGroupBox9.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblCoexistanceNameSapce, "")
        Me.ConfigSettingsManager1.SetKey(Me.lblCoexistanceNameSapce, "")
        Me.lblCoexistanceNameSapce.Location = New System.Drawing.Point(10, 105)
        Me.lblCoexistanceNameSapce.Name = "lblCoexistanceNameSapce"
        Me.lblCoexistanceNameSapce.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2010Blue
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblCoexistanceNameSapce, Nothing)
        Me.lblCoexistanceNameSapce.Size = New System.Drawing.Size(128, 18)
        Me.lblCoexistanceNameSapce.StateNormal.LongText.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCoexistanceNameSapce.StateNormal.ShortText.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCoexistanceNameSapce.TabIndex = 6
        Me.lblCoexistanceNameSapce.Values.Text = "Coexistence namespace:"
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblCreateLinked, "")
        Me.ConfigSettingsManager1.SetKey(Me.lblCreateLinked, "")
        Me.lblCreateLinked.Location = New System.Drawing.Point(308, 128)
        Me.lblCreateLinked.Name = "lblCreateLinked"
        Me.lblCreateLinked.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2010Blue
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblCreateLinked, Nothing)
        Me.lblCreateLinked.Size = New System.Drawing.Size(131, 18)
        Me.lblCreateLinked.StateNormal.LongText.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCreateLinked.StateNormal.ShortText.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCreateLinked.TabIndex = 8
        Me.lblCreateLinked.Values.Text = "Create Linked Mailboxes:"
        Me.ConfigSettingsManager1.SetControlGroup(Me.LblProfileManagerEnabled, "")
        Me.ConfigSettingsManager1.SetKey(Me.LblProfileManagerEnabled, "")
        Me.LblProfileManagerEnabled.Location = New System.Drawing.Point(308, 58)
        Me.LblProfileManagerEnabled.Name = "LblProfileManagerEnabled"
        Me.LblProfileManagerEnabled.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2010Blue
        Me.ConfigSettingsManager1.SetPropertyNames(Me.LblProfileManagerEnabled, Nothing)
        Me.LblProfileManagerEnabled.Size = New System.Drawing.Size(132, 18)
        Me.LblProfileManagerEnabled.StateNormal.LongText.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblProfileManagerEnabled.StateNormal.ShortText.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblProfileManagerEnabled.TabIndex = 3
        Me.LblProfileManagerEnabled.Values.Text = "Profile Manager enabled:"
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblNotifyEnabled, "")
        Me.ConfigSettingsManager1.SetKey(Me.lblNotifyEnabled, "")
        Me.lblNotifyEnabled.Location = New System.Drawing.Point(10, 128)
        Me.lblNotifyEnabled.Name = "lblNotifyEnabled"
        Me.lblNotifyEnabled.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2010Blue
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
        Me.lbloperatingmode.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2010Blue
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
        Me.lblIsBackFill.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2010Blue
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
        Me.lblMigrationType.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2010Blue
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblMigrationType, Nothing)
        Me.lblMigrationType.Size = New System.Drawing.Size(84, 18)
        Me.lblMigrationType.StateNormal.LongText.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMigrationType.StateNormal.ShortText.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMigrationType.TabIndex = 1
        Me.lblMigrationType.Values.Text = "Migration type:"
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblCoexistanceEnabled, "")
        Me.ConfigSettingsManager1.SetKey(Me.lblCoexistanceEnabled, "")
        Me.lblCoexistanceEnabled.Location = New System.Drawing.Point(10, 82)
        Me.lblCoexistanceEnabled.Name = "lblCoexistanceEnabled"
        Me.lblCoexistanceEnabled.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2010Blue
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblCoexistanceEnabled, Nothing)
        Me.lblCoexistanceEnabled.Size = New System.Drawing.Size(112, 18)
        Me.lblCoexistanceEnabled.StateNormal.LongText.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCoexistanceEnabled.StateNormal.ShortText.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCoexistanceEnabled.TabIndex = 4
        Me.lblCoexistanceEnabled.Values.Text = "Coexistence enabled:"
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblTotalRecipientsinBatch, "")
        Me.ConfigSettingsManager1.SetKey(Me.lblTotalRecipientsinBatch, "")
        Me.lblTotalRecipientsinBatch.Location = New System.Drawing.Point(308, 82)
        Me.lblTotalRecipientsinBatch.Name = "lblTotalRecipientsinBatch"
        Me.lblTotalRecipientsinBatch.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2010Blue
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblTotalRecipientsinBatch, Nothing)
        Me.lblTotalRecipientsinBatch.Size = New System.Drawing.Size(128, 18)
        Me.lblTotalRecipientsinBatch.StateNormal.LongText.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTotalRecipientsinBatch.StateNormal.ShortText.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTotalRecipientsinBatch.TabIndex = 5
        Me.lblTotalRecipientsinBatch.Values.Text = "Total recipients in batch:"
        Appearance3.TextVAlignAsString = "Middle"
        Me.lblcurrentTask.Appearance = Appearance3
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
        Appearance4.FontData.BoldAsString = "False"
        Appearance4.FontData.Name = "Segoe UI"
        Appearance4.ForeColor = System.Drawing.Color.Black
        Appearance4.ImageHAlign = Infragistics.Win.HAlign.Center
        Appearance4.TextVAlignAsString = "Middle"
        Me.lblMigStart_StartTime.Appearance = Appearance4
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblMigStart_StartTime, "")
        Me.ConfigSettingsManager1.SetKey(Me.lblMigStart_StartTime, "")
        Me.lblMigStart_StartTime.Location = New System.Drawing.Point(73, 251)
        Me.lblMigStart_StartTime.Name = "lblMigStart_StartTime"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblMigStart_StartTime, Nothing)
        Me.lblMigStart_StartTime.Size = New System.Drawing.Size(77, 24)
        Me.lblMigStart_StartTime.TabIndex = 2
        Me.lblMigStart_StartTime.Text = "Delayed Start:"
        Me.lblMigStart_StartTime.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        Me.lblMigStart_StartTime.Visible = False
        Me.lblMigStart_StartTime_ButGoNow.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.lblMigStart_StartTime_ButGoNow.BackColor = System.Drawing.Color.Transparent
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblMigStart_StartTime_ButGoNow, "")
        Me.lblMigStart_StartTime_ButGoNow.Image = My.Resources.Resources.Right_Arrow_blue
        Me.ConfigSettingsManager1.SetKey(Me.lblMigStart_StartTime_ButGoNow, "")
        Me.lblMigStart_StartTime_ButGoNow.Location = New System.Drawing.Point(585, 250)
        Me.lblMigStart_StartTime_ButGoNow.Name = "lblMigStart_StartTime_ButGoNow"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblMigStart_StartTime_ButGoNow, Nothing)
        Me.lblMigStart_StartTime_ButGoNow.Size = New System.Drawing.Size(29, 27)
        Me.lblMigStart_StartTime_ButGoNow.TabIndex = 5
        UltraToolTipInfo1.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        UltraToolTipInfo1.ToolTipText = "Stop waiting and start now..."
        Me.MainUIToolTipManager.SetUltraToolTip(Me.lblMigStart_StartTime_ButGoNow, UltraToolTipInfo1)
        Me.lblMigStart_StartTime_ButGoNow.UseVisualStyleBackColor = False
        Me.lblMigStart_StartTime_ButGoNow.Visible = False
        Appearance5.FontData.BoldAsString = "False"
        Appearance5.FontData.Name = "Segoe UI"
        Appearance5.ForeColor = System.Drawing.Color.Black
        Appearance5.TextVAlignAsString = "Middle"
        Me.lblMigStart_CopyFiles.Appearance = Appearance5
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblMigStart_CopyFiles, "")
        Me.ConfigSettingsManager1.SetKey(Me.lblMigStart_CopyFiles, "")
        Me.lblMigStart_CopyFiles.Location = New System.Drawing.Point(72, 351)
        Me.lblMigStart_CopyFiles.Name = "lblMigStart_CopyFiles"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblMigStart_CopyFiles, Nothing)
        Me.lblMigStart_CopyFiles.Size = New System.Drawing.Size(197, 23)
        Me.lblMigStart_CopyFiles.TabIndex = 11
        Me.lblMigStart_CopyFiles.Text = "Setting up migration batch:"
        Me.lblMigStart_CopyFiles.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        Me.lblMigStart_CopyFiles.Visible = False
        Me.lblMigStart_StartTime_ButCancel.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.lblMigStart_StartTime_ButCancel.BackColor = System.Drawing.Color.Transparent
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblMigStart_StartTime_ButCancel, "")
        Me.lblMigStart_StartTime_ButCancel.Image = My.Resources.Resources.RemoveALLIcon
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
        Appearance6.FontData.BoldAsString = "False"
        Appearance6.FontData.Name = "Segoe UI"
        Appearance6.ForeColor = System.Drawing.Color.Black
        Appearance6.TextVAlignAsString = "Middle"
        Me.lblMigStart_Environ.Appearance = Appearance6
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblMigStart_Environ, "")
        Me.ConfigSettingsManager1.SetKey(Me.lblMigStart_Environ, "")
        Me.lblMigStart_Environ.Location = New System.Drawing.Point(73, 288)
        Me.lblMigStart_Environ.Name = "lblMigStart_Environ"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblMigStart_Environ, Nothing)
        Me.lblMigStart_Environ.Size = New System.Drawing.Size(197, 23)
        Me.lblMigStart_Environ.TabIndex = 8
        Me.lblMigStart_Environ.Text = "Environment readiness:"
        Me.lblMigStart_Environ.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        Me.lblMigStart_Environ.Visible = False
        Appearance7.FontData.BoldAsString = "False"
        Appearance7.FontData.Name = "Segoe UI"
        Appearance7.ForeColor = System.Drawing.Color.Black
        Appearance7.ImageHAlign = Infragistics.Win.HAlign.Center
        Appearance7.TextVAlignAsString = "Middle"
        Me.lblMigStart_Environ_Deatil.Appearance = Appearance7
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblMigStart_Environ_Deatil, "")
        Me.ConfigSettingsManager1.SetKey(Me.lblMigStart_Environ_Deatil, "")
        Me.lblMigStart_Environ_Deatil.Location = New System.Drawing.Point(288, 288)
        Me.lblMigStart_Environ_Deatil.Name = "lblMigStart_Environ_Deatil"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblMigStart_Environ_Deatil, Nothing)
        Me.lblMigStart_Environ_Deatil.Size = New System.Drawing.Size(326, 23)
        Me.lblMigStart_Environ_Deatil.TabIndex = 9
        Me.lblMigStart_Environ_Deatil.Text = "Waiting.."
        Me.lblMigStart_Environ_Deatil.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        Me.lblMigStart_Environ_Deatil.Visible = False
        Appearance8.FontData.BoldAsString = "False"
        Appearance8.FontData.Name = "Segoe UI"
        Appearance8.ForeColor = System.Drawing.Color.Firebrick
        Appearance8.ImageHAlign = Infragistics.Win.HAlign.Center
        Appearance8.TextVAlignAsString = "Middle"
        Me.lblMigStart_StartTime_Deatil.Appearance = Appearance8
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblMigStart_StartTime_Deatil, "")
        Me.ConfigSettingsManager1.SetKey(Me.lblMigStart_StartTime_Deatil, "")
        Me.lblMigStart_StartTime_Deatil.Location = New System.Drawing.Point(156, 251)
        Me.lblMigStart_StartTime_Deatil.Name = "lblMigStart_StartTime_Deatil"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblMigStart_StartTime_Deatil, Nothing)
        Me.lblMigStart_StartTime_Deatil.Size = New System.Drawing.Size(322, 24)
        Me.lblMigStart_StartTime_Deatil.TabIndex = 3
        Me.lblMigStart_StartTime_Deatil.Text = "Start immediately"
        Me.lblMigStart_StartTime_Deatil.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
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
        Appearance9.FontData.ItalicAsString = "False"
        Appearance9.FontData.Name = "Segoe UI"
        Appearance9.FontData.SizeInPoints = 7.5!
        Appearance9.ForeColor = System.Drawing.Color.DimGray
        Appearance9.TextVAlignAsString = "Middle"
        Me.lblMapiWait.Appearance = Appearance9
        Me.lblMapiWait.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.None
        Me.lblMapiWait.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.None
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblMapiWait, "")
        Me.ConfigSettingsManager1.SetKey(Me.lblMapiWait, "")
        Me.lblMapiWait.Location = New System.Drawing.Point(72, 317)
        Me.lblMapiWait.Name = "lblMapiWait"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblMapiWait, Nothing)
        Me.lblMapiWait.Size = New System.Drawing.Size(367, 21)
        Me.lblMapiWait.TabIndex = 10
        Me.lblMapiWait.Text = "(Note: If a server is offline it can take up to 2 minutes for MAPI/TCP to timeout.)"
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
        Appearance10.ForeColor = System.Drawing.Color.BlueViolet
        Me.lblFailedServersWarning.Appearance = Appearance10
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
        Appearance11.Image = My.Resources.Resources.database_2______16_x_16_x_32
        Me.lvDatabaseConnectionTestResults.MainColumn.ItemAppearance = Appearance11
        Me.lvDatabaseConnectionTestResults.MainColumn.Key = "name"
        Me.lvDatabaseConnectionTestResults.MainColumn.Text = "Database Name"
        Me.lvDatabaseConnectionTestResults.MainColumn.VisiblePositionInDetailsView = 1
        Me.lvDatabaseConnectionTestResults.MainColumn.Width = 120
        Me.lvDatabaseConnectionTestResults.Name = "lvDatabaseConnectionTestResults"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lvDatabaseConnectionTestResults, Nothing)
        Me.lvDatabaseConnectionTestResults.Size = New System.Drawing.Size(652, 139)
        UltraListViewSubItemColumn1.Key = "site"
        UltraListViewSubItemColumn1.Text = "Database Site"
        UltraListViewSubItemColumn1.VisiblePositionInDetailsView = 3
        UltraListViewSubItemColumn2.AllowMoving = Infragistics.Win.DefaultableBoolean.[False]
        UltraListViewSubItemColumn2.AllowSizing = Infragistics.Win.DefaultableBoolean.[False]
        UltraListViewSubItemColumn2.DataType = GetType(System.Drawing.Bitmap)
        UltraListViewSubItemColumn2.Key = "success"
        UltraListViewSubItemColumn2.Text = " "
        UltraListViewSubItemColumn2.VisiblePositionInDetailsView = 0
        UltraListViewSubItemColumn2.Width = 24
        UltraListViewSubItemColumn3.Key = "errortext"
        UltraListViewSubItemColumn3.Text = "Test Result Info"
        UltraListViewSubItemColumn3.VisiblePositionInDetailsView = 4
        UltraListViewSubItemColumn3.Width = 500
        Me.lvDatabaseConnectionTestResults.SubItemColumns.AddRange(New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn() {UltraListViewSubItemColumn1, UltraListViewSubItemColumn2, UltraListViewSubItemColumn3})
        Me.lvDatabaseConnectionTestResults.TabIndex = 6
        Me.lvDatabaseConnectionTestResults.View = Infragistics.Win.UltraWinListView.UltraListViewStyle.Details
        Me.ConfigSettingsManager1.SetControlGroup(Me.lvServerConnectionTestResults, "")
        Me.ConfigSettingsManager1.SetKey(Me.lvServerConnectionTestResults, "")
        Me.lvServerConnectionTestResults.Location = New System.Drawing.Point(19, 25)
        Appearance12.Image = My.Resources.Resources.server
        Me.lvServerConnectionTestResults.MainColumn.ItemAppearance = Appearance12
        Me.lvServerConnectionTestResults.MainColumn.Key = "type"
        Me.lvServerConnectionTestResults.MainColumn.Text = "Server Type"
        Me.lvServerConnectionTestResults.MainColumn.VisiblePositionInDetailsView = 1
        Me.lvServerConnectionTestResults.MainColumn.Width = 80
        Me.lvServerConnectionTestResults.Name = "lvServerConnectionTestResults"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lvServerConnectionTestResults, Nothing)
        Me.lvServerConnectionTestResults.Size = New System.Drawing.Size(652, 110)
        UltraListViewSubItemColumn4.Key = "site"
        UltraListViewSubItemColumn4.Text = "Server Site"
        UltraListViewSubItemColumn4.VisiblePositionInDetailsView = 4
        UltraListViewSubItemColumn5.AllowMoving = Infragistics.Win.DefaultableBoolean.[False]
        UltraListViewSubItemColumn5.AllowSizing = Infragistics.Win.DefaultableBoolean.[False]
        UltraListViewSubItemColumn5.DataType = GetType(System.Drawing.Bitmap)
        UltraListViewSubItemColumn5.Key = "success"
        UltraListViewSubItemColumn5.Text = " "
        UltraListViewSubItemColumn5.VisiblePositionInDetailsView = 0
        UltraListViewSubItemColumn5.Width = 24
        UltraListViewSubItemColumn6.Key = "errortext"
        UltraListViewSubItemColumn6.Text = "Test Result Info"
        UltraListViewSubItemColumn6.VisiblePositionInDetailsView = 5
        UltraListViewSubItemColumn6.Width = 500
        UltraListViewSubItemColumn7.Key = "name"
        UltraListViewSubItemColumn7.Text = "Server Name"
        UltraListViewSubItemColumn7.VisiblePositionInDetailsView = 3
        Me.lvServerConnectionTestResults.SubItemColumns.AddRange(New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn() {UltraListViewSubItemColumn4, UltraListViewSubItemColumn5, UltraListViewSubItemColumn6, UltraListViewSubItemColumn7})
        Me.lvServerConnectionTestResults.TabIndex = 1
        Me.lvServerConnectionTestResults.View = Infragistics.Win.UltraWinListView.UltraListViewStyle.Details
        Appearance13.ForeColor = System.Drawing.Color.Red
        Me.lblFailedDatabases.Appearance = Appearance13
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblFailedDatabases, "")
        Me.lblFailedDatabases.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.ConfigSettingsManager1.SetKey(Me.lblFailedDatabases, "")
        Me.lblFailedDatabases.Location = New System.Drawing.Point(15, 356)
        Me.lblFailedDatabases.Name = "lblFailedDatabases"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblFailedDatabases, Nothing)
        Me.lblFailedDatabases.Size = New System.Drawing.Size(656, 27)
        Me.lblFailedDatabases.TabIndex = 7
        Me.lblFailedDatabases.Text = resources.GetString("lblFailedDatabases.Text")
        Me.lblFailedDatabases.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
    End Sub
End Class
