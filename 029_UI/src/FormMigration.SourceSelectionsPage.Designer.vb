Partial Class FormMigration
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponentPart13()
        Dim Appearance14 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance34 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraToolTipInfo5 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Size information is available when profile manager has been installed in the " &
        "environment and is configured to collect mailbox statistics.", Infragistics.Win.ToolTipImage.Info, Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance35 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraToolTipInfo2 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Toggle the selected user(s) as VIP. A VIP user will migrate first (moved to top " &
        "of the queue) above all other users in the batch.", Infragistics.Win.ToolTipImage.Info, "Toggle VIP", Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance33 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance18 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance16 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraToolTipInfo1 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Use this button to batch select recipients for migration from a file", Infragistics.Win.ToolTipImage.Info, "Import from a file containing a list of mailbox names", Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance37 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraToolTipInfo13 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Select None", Infragistics.Win.ToolTipImage.[Default], Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraToolTipInfo12 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Select All", Infragistics.Win.ToolTipImage.[Default], Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance42 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance43 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance23 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraToolTipInfo4 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Use this button to remove one or more selected recipients from the selection", Infragistics.Win.ToolTipImage.Info, "Remove selected recipients", Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance49 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance50 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraListViewSubItemColumn1 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("HomeServer")
        Dim UltraListViewSubItemColumn9 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("DN")
        Dim UltraListViewSubItemColumn2 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("FirstName")
        Dim UltraListViewSubItemColumn3 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("LastName")
        Dim UltraListViewSubItemColumn10 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("Department")
        Dim UltraListViewSubItemColumn8 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("Manager")
        Dim UltraListViewSubItemColumn11 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("Office")
        Dim UltraListViewSubItemColumn4 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("HasDelegates")
        Dim UltraListViewSubItemColumn7 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("mbsize")
        Dim UltraListViewSubItemColumn6 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("ISVIP")
        Dim UltraListViewSubItemColumn5 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("SourceDB")
        Dim Appearance22 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraToolTipInfo14 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Displays the number of recipients selected for migration in the view", Infragistics.Win.ToolTipImage.Info, "Recipient count", Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance15 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraToolTipInfo15 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Use this button to import selections from a saved Ellerix recipient selection package", Infragistics.Win.ToolTipImage.Info, "Load recipients", Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance51 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance52 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance39 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraToolTipInfo7 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Use this button to browse for source recipients to migrate", Infragistics.Win.ToolTipImage.Info, "Browse for recipients", Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance20 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance27 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance25 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraToolTipInfo8 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Use this button to batch select recipients for migration from a file", Infragistics.Win.ToolTipImage.Info, "Import from TAB delimited file", Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance53 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance17 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraToolTipInfo10 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Use this button to generate a report of the selected recipients in the view", Infragistics.Win.ToolTipImage.Info, "Recipient report", Infragistics.Win.DefaultableBoolean.[Default])
        Dim ValueListItem3 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem11 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem4 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem10 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem7 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem9 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem6 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem8 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem5 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim UltraToolTipInfo11 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("This will group the selections by the selected column", Infragistics.Win.ToolTipImage.Info, "Group selections by", Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance44 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance45 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance10 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraToolTipInfo6 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Select recipients from the password list", Infragistics.Win.ToolTipImage.Info, "Select recipients", Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance26 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Me.lblSourceSelections.AutoSize = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblSourceSelections, "")
        Me.lblSourceSelections.Font = New System.Drawing.Font("Segoe UI", 6.75!)
        Me.ConfigSettingsManager1.SetKey(Me.lblSourceSelections, "")
        Me.lblSourceSelections.Location = New System.Drawing.Point(14, 465)
        Me.lblSourceSelections.Name = "lblSourceSelections"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblSourceSelections, Nothing)
        Me.lblSourceSelections.Size = New System.Drawing.Size(156, 14)
        Me.lblSourceSelections.TabIndex = 4
        Me.lblSourceSelections.Text = "Selection details are being gathered..."
        Me.lblSourceSelections.Visible = False
        Appearance14.BackColor = System.Drawing.Color.FromArgb(CType(CType(129, Byte), Integer), CType(CType(171, Byte), Integer), CType(CType(213, Byte), Integer))
        Appearance14.BackColor2 = System.Drawing.Color.WhiteSmoke
        Appearance14.BackGradientStyle = CType(13, Infragistics.Win.GradientStyle)
        Appearance14.BorderColor = System.Drawing.Color.FromArgb(CType(CType(129, Byte), Integer), CType(CType(171, Byte), Integer), CType(CType(213, Byte), Integer))
        Appearance14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(8, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.pbarSourceSelections.Appearance = Appearance14
        Me.pbarSourceSelections.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.ConfigSettingsManager1.SetControlGroup(Me.pbarSourceSelections, "")
        Appearance34.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance34.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(159, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance34.BackGradientStyle = Infragistics.Win.GradientStyle.VisualStudio2008ToolBarGradient
        Me.pbarSourceSelections.FillAppearance = Appearance34
        Me.ConfigSettingsManager1.SetKey(Me.pbarSourceSelections, "")
        Me.pbarSourceSelections.Location = New System.Drawing.Point(179, 465)
        Me.pbarSourceSelections.Name = "pbarSourceSelections"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.pbarSourceSelections, Nothing)
        Me.pbarSourceSelections.Size = New System.Drawing.Size(522, 13)
        Me.pbarSourceSelections.Style = Infragistics.Win.UltraWinProgressBar.ProgressBarStyle.Continuous
        Me.pbarSourceSelections.TabIndex = 5
        Me.pbarSourceSelections.Text = "[Formatted]"
        Me.pbarSourceSelections.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.pbarSourceSelections.Visible = False
        Me.lblSelectedSize.AutoSize = False
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblSelectedSize, "")
        Me.ConfigSettingsManager1.SetKey(Me.lblSelectedSize, "")
        Me.lblSelectedSize.Location = New System.Drawing.Point(319, 30)
        Me.lblSelectedSize.Name = "lblSelectedSize"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblSelectedSize, Nothing)
        Me.lblSelectedSize.Size = New System.Drawing.Size(249, 24)
        Me.lblSelectedSize.StateCommon.Image.ImageV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.lblSelectedSize.StateCommon.LongText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.lblSelectedSize.StateCommon.LongText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.lblSelectedSize.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.lblSelectedSize.StateCommon.ShortText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.lblSelectedSize.TabIndex = 2
        Me.lblSelectedSize.Tag = "Approx. selected size {0} MB"
        UltraToolTipInfo5.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        UltraToolTipInfo5.ToolTipText = "Size information is available when profile manager has been installed in the env" &
    "ironment and is configured to collect mailbox statistics."
        Me.MainUIToolTipManager.SetUltraToolTip(Me.lblSelectedSize, UltraToolTipInfo5)
        Me.lblSelectedSize.Values.Image = My.Resources.Resources.FindFolderIcon
        Me.lblSelectedSize.Values.Text = "Approx. selected size 0 MB"
        Me.lblSelectedSize.Visible = False
        Appearance2.BackColor = System.Drawing.Color.White
        Me.UltraGroupBox12.Appearance = Appearance2
        Appearance3.AlphaLevel = CType(27, Short)
        Appearance3.BackColor = System.Drawing.Color.White
        Appearance3.BackGradientStyle = Infragistics.Win.GradientStyle.BackwardDiagonal
        Me.UltraGroupBox12.ContentAreaAppearance = Appearance3
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraGroupBox12, "")
        Me.UltraGroupBox12.Controls.Add(Me.BtnMarkASVIP)
        Me.UltraGroupBox12.Controls.Add(Me.btnImportFromEmailList)
        Me.UltraGroupBox12.Controls.Add(Me.cmdrecipselectnone)
        Me.UltraGroupBox12.Controls.Add(Me.CmdRecipSelectall)
        Me.UltraGroupBox12.Controls.Add(Me.butRemoveSelected)
        Me.UltraGroupBox12.Controls.Add(Me.lstvSourceSelectionsLV)
        Me.UltraGroupBox12.Controls.Add(Me.lblRecipisSelectedforMig)
        Me.UltraGroupBox12.Controls.Add(Me.butLoadSourceObjectsFromSavedSelections)
        Me.UltraGroupBox12.Controls.Add(Me.butBrowseForSourceObjects)
        Me.UltraGroupBox12.Controls.Add(Me.butImportSourceObjectsFromCVS)
        Me.UltraGroupBox12.Controls.Add(Me.butReportSourceObjects)
        Me.UltraGroupBox12.Controls.Add(Me.cboGroupRecipSelectionsBy)
        Me.UltraGroupBox12.Controls.Add(Me.btnPickFromPasswordList)
        Me.UltraGroupBox12.Controls.Add(Me.btnPickSourceFromAB)
        Me.UltraGroupBox12.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraGroupBox12, "")
        Me.UltraGroupBox12.Location = New System.Drawing.Point(7, 51)
        Me.UltraGroupBox12.Name = "UltraGroupBox12"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraGroupBox12, Nothing)
        Me.UltraGroupBox12.Size = New System.Drawing.Size(694, 407)
        Me.UltraGroupBox12.TabIndex = 3
        Me.UltraGroupBox12.UseAppStyling = False
        Me.BtnMarkASVIP.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance35.AlphaLevel = CType(56, Short)
        Appearance35.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance35.FontData.BoldAsString = "False"
        Appearance35.FontData.UnderlineAsString = "True"
        Appearance35.ForeColor = System.Drawing.Color.Black
        Appearance35.ForegroundAlpha = Infragistics.Win.Alpha.OutsideOpaque
        Appearance35.Image = My.Resources.Resources.exportrecips
        Appearance35.ImageAlpha = Infragistics.Win.Alpha.OutsideOpaque
        Appearance35.ImageHAlign = Infragistics.Win.HAlign.Left
        Appearance35.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance35.TextHAlignAsString = "Center"
        Me.BtnMarkASVIP.Appearance = Appearance35
        Me.BtnMarkASVIP.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Flat
        Me.ConfigSettingsManager1.SetControlGroup(Me.BtnMarkASVIP, "")
        Me.BtnMarkASVIP.Enabled = False
        Appearance13.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Appearance13.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance13.BackGradientStyle = Infragistics.Win.GradientStyle.ForwardDiagonal
        Me.BtnMarkASVIP.HotTrackAppearance = Appearance13
        Me.ConfigSettingsManager1.SetKey(Me.BtnMarkASVIP, "")
        Me.BtnMarkASVIP.Location = New System.Drawing.Point(55, 377)
        Me.BtnMarkASVIP.Margin = New System.Windows.Forms.Padding(1)
        Me.BtnMarkASVIP.Name = "BtnMarkASVIP"
        Appearance1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance1.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Appearance1.BackGradientStyle = Infragistics.Win.GradientStyle.ForwardDiagonal
        Me.BtnMarkASVIP.PressedAppearance = Appearance1
        Me.ConfigSettingsManager1.SetPropertyNames(Me.BtnMarkASVIP, Nothing)
        Me.BtnMarkASVIP.ShowFocusRect = False
        Me.BtnMarkASVIP.ShowOutline = False
        Me.BtnMarkASVIP.Size = New System.Drawing.Size(81, 26)
        Me.BtnMarkASVIP.TabIndex = 5
        Me.BtnMarkASVIP.Text = "Toggle VIP"
        UltraToolTipInfo2.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        UltraToolTipInfo2.ToolTipText = "Toggle the selected user(s) as VIP. A VIP user will migrate first (moved to top of" &
    " the queue) above all other users in the batch."
        UltraToolTipInfo2.ToolTipTitle = "Toggle VIP"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.BtnMarkASVIP, UltraToolTipInfo2)
        Me.BtnMarkASVIP.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.BtnMarkASVIP.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.btnImportFromEmailList.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance33.AlphaLevel = CType(56, Short)
        Appearance33.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance33.FontData.BoldAsString = "False"
        Appearance33.FontData.UnderlineAsString = "True"
        Appearance33.ForeColor = System.Drawing.Color.Black
        Appearance33.ForegroundAlpha = Infragistics.Win.Alpha.OutsideOpaque
        Appearance33.Image = My.Resources.Resources.import_selections_from_file
        Appearance33.ImageAlpha = Infragistics.Win.Alpha.OutsideOpaque
        Appearance33.ImageHAlign = Infragistics.Win.HAlign.Right
        Appearance33.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance33.TextHAlignAsString = "Center"
        Me.btnImportFromEmailList.Appearance = Appearance33
        Me.btnImportFromEmailList.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Flat
        Me.ConfigSettingsManager1.SetControlGroup(Me.btnImportFromEmailList, "")
        Appearance18.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Appearance18.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance18.BackGradientStyle = Infragistics.Win.GradientStyle.ForwardDiagonal
        Me.btnImportFromEmailList.HotTrackAppearance = Appearance18
        Me.ConfigSettingsManager1.SetKey(Me.btnImportFromEmailList, "")
        Me.btnImportFromEmailList.Location = New System.Drawing.Point(524, 377)
        Me.btnImportFromEmailList.Margin = New System.Windows.Forms.Padding(1)
        Me.btnImportFromEmailList.Name = "btnImportFromEmailList"
        Appearance16.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance16.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Appearance16.BackGradientStyle = Infragistics.Win.GradientStyle.ForwardDiagonal
        Me.btnImportFromEmailList.PressedAppearance = Appearance16
        Me.ConfigSettingsManager1.SetPropertyNames(Me.btnImportFromEmailList, Nothing)
        Me.btnImportFromEmailList.ShowFocusRect = False
        Me.btnImportFromEmailList.ShowOutline = False
        Me.btnImportFromEmailList.Size = New System.Drawing.Size(65, 26)
        Me.btnImportFromEmailList.TabIndex = 10
        Me.btnImportFromEmailList.Text = "Import"
        UltraToolTipInfo1.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        UltraToolTipInfo1.ToolTipText = "Use this button to batch select recipients for migration from a file"
        UltraToolTipInfo1.ToolTipTitle = "Import from a file containing a list of mailbox names"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.btnImportFromEmailList, UltraToolTipInfo1)
        Me.btnImportFromEmailList.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.btnImportFromEmailList.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.btnImportFromEmailList.Visible = False
        Me.cmdrecipselectnone.AcceptsFocus = False
        Appearance37.AlphaLevel = CType(56, Short)
        Appearance37.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance37.Image = My.Resources.Resources.clear_all_16
        Appearance37.ImageAlpha = Infragistics.Win.Alpha.OutsideOpaque
        Appearance37.ImageBackgroundAlpha = Infragistics.Win.Alpha.OutsideOpaque
        Appearance37.ImageHAlign = Infragistics.Win.HAlign.Center
        Appearance37.ImageVAlign = Infragistics.Win.VAlign.Middle
        Me.cmdrecipselectnone.Appearance = Appearance37
        Me.cmdrecipselectnone.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Flat
        Me.ConfigSettingsManager1.SetControlGroup(Me.cmdrecipselectnone, "")
        Me.ConfigSettingsManager1.SetKey(Me.cmdrecipselectnone, "")
        Me.cmdrecipselectnone.Location = New System.Drawing.Point(25, 375)
        Me.cmdrecipselectnone.Margin = New System.Windows.Forms.Padding(1)
        Me.cmdrecipselectnone.Name = "cmdrecipselectnone"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.cmdrecipselectnone, Nothing)
        Me.cmdrecipselectnone.Size = New System.Drawing.Size(25, 28)
        Me.cmdrecipselectnone.TabIndex = 4
        UltraToolTipInfo13.ToolTipImage = Infragistics.Win.ToolTipImage.Default
        UltraToolTipInfo13.ToolTipText = "Select None"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.cmdrecipselectnone, UltraToolTipInfo13)
        Appearance4.AlphaLevel = CType(56, Short)
        Appearance4.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance4.Image = My.Resources.Resources.selectall
        Appearance4.ImageAlpha = Infragistics.Win.Alpha.OutsideOpaque
        Appearance4.ImageBackgroundAlpha = Infragistics.Win.Alpha.OutsideOpaque
        Appearance4.ImageHAlign = Infragistics.Win.HAlign.Center
        Appearance4.ImageVAlign = Infragistics.Win.VAlign.Middle
        Me.CmdRecipSelectall.Appearance = Appearance4
        Me.CmdRecipSelectall.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Flat
        Me.ConfigSettingsManager1.SetControlGroup(Me.CmdRecipSelectall, "")
        Me.ConfigSettingsManager1.SetKey(Me.CmdRecipSelectall, "")
        Me.CmdRecipSelectall.Location = New System.Drawing.Point(0, 375)
        Me.CmdRecipSelectall.Margin = New System.Windows.Forms.Padding(1)
        Me.CmdRecipSelectall.Name = "CmdRecipSelectall"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.CmdRecipSelectall, Nothing)
        Me.CmdRecipSelectall.Size = New System.Drawing.Size(25, 28)
        Me.CmdRecipSelectall.TabIndex = 3
        UltraToolTipInfo12.ToolTipImage = Infragistics.Win.ToolTipImage.Default
        UltraToolTipInfo12.ToolTipText = "Select All"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.CmdRecipSelectall, UltraToolTipInfo12)
        Me.butRemoveSelected.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance42.AlphaLevel = CType(56, Short)
        Appearance42.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance42.FontData.BoldAsString = "False"
        Appearance42.FontData.UnderlineAsString = "True"
        Appearance42.ForeColor = System.Drawing.Color.Black
        Appearance42.ForegroundAlpha = Infragistics.Win.Alpha.OutsideOpaque
        Appearance42.Image = My.Resources.Resources.removefolericon
        Appearance42.ImageAlpha = Infragistics.Win.Alpha.OutsideOpaque
        Appearance42.ImageHAlign = Infragistics.Win.HAlign.Right
        Appearance42.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance42.TextHAlignAsString = "Center"
        Me.butRemoveSelected.Appearance = Appearance42
        Me.butRemoveSelected.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Flat
        Me.ConfigSettingsManager1.SetControlGroup(Me.butRemoveSelected, "")
        Me.butRemoveSelected.Enabled = False
        Appearance43.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Appearance43.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance43.BackGradientStyle = Infragistics.Win.GradientStyle.ForwardDiagonal
        Me.butRemoveSelected.HotTrackAppearance = Appearance43
        Me.ConfigSettingsManager1.SetKey(Me.butRemoveSelected, "")
        Me.butRemoveSelected.Location = New System.Drawing.Point(271, 377)
        Me.butRemoveSelected.Margin = New System.Windows.Forms.Padding(1)
        Me.butRemoveSelected.Name = "butRemoveSelected"
        Appearance23.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance23.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Appearance23.BackGradientStyle = Infragistics.Win.GradientStyle.ForwardDiagonal
        Me.butRemoveSelected.PressedAppearance = Appearance23
        Me.ConfigSettingsManager1.SetPropertyNames(Me.butRemoveSelected, Nothing)
        Me.butRemoveSelected.ShowFocusRect = False
        Me.butRemoveSelected.ShowOutline = False
        Me.butRemoveSelected.Size = New System.Drawing.Size(120, 26)
        Me.butRemoveSelected.TabIndex = 7
        Me.butRemoveSelected.Text = "Remove Selected"
        UltraToolTipInfo4.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        UltraToolTipInfo4.ToolTipText = "Use this button to remove one or more selected recipients from the selection"
        UltraToolTipInfo4.ToolTipTitle = "Remove selected recipients"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.butRemoveSelected, UltraToolTipInfo4)
        Me.butRemoveSelected.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.butRemoveSelected.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Appearance9.ImageBackgroundStyle = CType(1, Infragistics.Win.ImageBackgroundStyle)
        Me.lstvSourceSelectionsLV.Appearance = Appearance9
        Me.lstvSourceSelectionsLV.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.ConfigSettingsManager1.SetControlGroup(Me.lstvSourceSelectionsLV, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.lstvSourceSelectionsLV, True)
        Appearance6.Image = My.Resources.Resources.Right_Arrow_blue
        Me.lstvSourceSelectionsLV.GroupAppearance = Appearance6
        Me.lstvSourceSelectionsLV.ItemSettings.AllowEdit = Infragistics.Win.DefaultableBoolean.[False]
        Me.lstvSourceSelectionsLV.ItemSettings.HideSelection = False
        Me.ConfigSettingsManager1.SetKey(Me.lstvSourceSelectionsLV, "")
        Me.lstvSourceSelectionsLV.Location = New System.Drawing.Point(1, 32)
        Me.lstvSourceSelectionsLV.MainColumn.AllowSorting = Infragistics.Win.DefaultableBoolean.[True]
        Appearance50.BackGradientStyle = Infragistics.Win.GradientStyle.None
        Me.lstvSourceSelectionsLV.MainColumn.HeaderAppearance = Appearance50
        Appearance49.Image = My.Resources.Resources.Mail_queue
        Me.lstvSourceSelectionsLV.MainColumn.ItemAppearance = Appearance49
        Me.lstvSourceSelectionsLV.MainColumn.ShowSortIndicators = Infragistics.Win.DefaultableBoolean.[True]
        Me.lstvSourceSelectionsLV.MainColumn.Sorting = Infragistics.Win.UltraWinListView.Sorting.Ascending
        Me.lstvSourceSelectionsLV.MainColumn.Text = "Display Name"
        Me.lstvSourceSelectionsLV.MainColumn.VisiblePositionInDetailsView = 0
        Me.lstvSourceSelectionsLV.Name = "lstvSourceSelectionsLV"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lstvSourceSelectionsLV, New String() {"items + Text"})
        Me.lstvSourceSelectionsLV.Size = New System.Drawing.Size(693, 339)
        UltraListViewSubItemColumn1.Key = "HomeServer"
        UltraListViewSubItemColumn1.Text = "Home server"
        UltraListViewSubItemColumn1.VisiblePositionInDetailsView = 4
        UltraListViewSubItemColumn9.Key = "DN"
        UltraListViewSubItemColumn9.Text = "DN"
        UltraListViewSubItemColumn9.VisiblePositionInDetailsView = 10
        UltraListViewSubItemColumn2.Key = "FirstName"
        UltraListViewSubItemColumn2.Text = "First Name"
        UltraListViewSubItemColumn2.VisiblePositionInDetailsView = 2
        UltraListViewSubItemColumn3.Key = "LastName"
        UltraListViewSubItemColumn3.Text = "Last Name"
        UltraListViewSubItemColumn3.VisiblePositionInDetailsView = 3
        UltraListViewSubItemColumn10.Key = "Department"
        UltraListViewSubItemColumn10.Text = "Department"
        UltraListViewSubItemColumn10.VisiblePositionInDetailsView = 7
        UltraListViewSubItemColumn8.Key = "Manager"
        UltraListViewSubItemColumn8.Text = "Manager"
        UltraListViewSubItemColumn8.VisiblePositionInDetailsView = 8
        UltraListViewSubItemColumn11.Key = "Office"
        UltraListViewSubItemColumn11.Text = "Office"
        UltraListViewSubItemColumn11.VisiblePositionInDetailsView = 9
        UltraListViewSubItemColumn4.Key = "HasDelegates"
        UltraListViewSubItemColumn4.Text = "Has Delegates"
        UltraListViewSubItemColumn4.VisiblePositionInDetailsView = 6
        UltraListViewSubItemColumn7.DataType = GetType(Long)
        UltraListViewSubItemColumn7.Key = "mbsize"
        UltraListViewSubItemColumn7.Text = "Mailbox Size (MB)"
        UltraListViewSubItemColumn7.VisiblePositionInDetailsView = 11
        UltraListViewSubItemColumn6.DataType = GetType(Boolean)
        UltraListViewSubItemColumn6.Key = "ISVIP"
        UltraListViewSubItemColumn6.Text = "Is VIP user"
        UltraListViewSubItemColumn6.VisiblePositionInDetailsView = 1
        UltraListViewSubItemColumn6.Width = 70
        UltraListViewSubItemColumn5.Key = "SourceDB"
        UltraListViewSubItemColumn5.Text = "Source Database"
        UltraListViewSubItemColumn5.VisiblePositionInDetailsView = 5
        Me.lstvSourceSelectionsLV.SubItemColumns.AddRange(New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn() {UltraListViewSubItemColumn1, UltraListViewSubItemColumn9, UltraListViewSubItemColumn2, UltraListViewSubItemColumn3, UltraListViewSubItemColumn10, UltraListViewSubItemColumn8, UltraListViewSubItemColumn11, UltraListViewSubItemColumn4, UltraListViewSubItemColumn7, UltraListViewSubItemColumn6, UltraListViewSubItemColumn5})
        Me.lstvSourceSelectionsLV.TabIndex = 2
        Me.lstvSourceSelectionsLV.Text = "UltraListView1"
        Me.lstvSourceSelectionsLV.View = Infragistics.Win.UltraWinListView.UltraListViewStyle.Details
        Me.lstvSourceSelectionsLV.ViewSettingsDetails.FullRowSelect = True
        Appearance22.BackColor = System.Drawing.Color.Transparent
        Appearance22.FontData.BoldAsString = "True"
        Appearance22.Image = My.Resources.Resources.SelectedIconSmall
        Appearance22.ImageHAlign = Infragistics.Win.HAlign.Left
        Appearance22.TextHAlignAsString = "Left"
        Appearance22.TextVAlignAsString = "Middle"
        Me.lblRecipisSelectedforMig.Appearance = Appearance22
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblRecipisSelectedforMig, "")
        Me.ConfigSettingsManager1.SetKey(Me.lblRecipisSelectedforMig, "")
        Me.lblRecipisSelectedforMig.Location = New System.Drawing.Point(314, 3)
        Me.lblRecipisSelectedforMig.Name = "lblRecipisSelectedforMig"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblRecipisSelectedforMig, Nothing)
        Me.lblRecipisSelectedforMig.Size = New System.Drawing.Size(323, 22)
        Me.lblRecipisSelectedforMig.TabIndex = 1
        Me.lblRecipisSelectedforMig.Text = "0 selected for migration"
        Me.lblRecipisSelectedforMig.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        UltraToolTipInfo14.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        UltraToolTipInfo14.ToolTipText = "Displays the number of recipients selected for migration in the view"
        UltraToolTipInfo14.ToolTipTitle = "Recipient count"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.lblRecipisSelectedforMig, UltraToolTipInfo14)
        Me.butLoadSourceObjectsFromSavedSelections.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance7.AlphaLevel = CType(56, Short)
        Appearance7.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance7.FontData.BoldAsString = "False"
        Appearance7.FontData.UnderlineAsString = "True"
        Appearance7.ForeColor = System.Drawing.Color.Black
        Appearance7.ForegroundAlpha = Infragistics.Win.Alpha.OutsideOpaque
        Appearance7.Image = My.Resources.Resources.exportrecips
        Appearance7.ImageAlpha = Infragistics.Win.Alpha.OutsideOpaque
        Appearance7.ImageHAlign = Infragistics.Win.HAlign.Left
        Appearance7.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance7.TextHAlignAsString = "Center"
        Me.butLoadSourceObjectsFromSavedSelections.Appearance = Appearance7
        Me.butLoadSourceObjectsFromSavedSelections.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Flat
        Me.ConfigSettingsManager1.SetControlGroup(Me.butLoadSourceObjectsFromSavedSelections, "")
        Appearance15.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Appearance15.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance15.BackGradientStyle = Infragistics.Win.GradientStyle.ForwardDiagonal
        Me.butLoadSourceObjectsFromSavedSelections.HotTrackAppearance = Appearance15
        Me.ConfigSettingsManager1.SetKey(Me.butLoadSourceObjectsFromSavedSelections, "")
        Me.butLoadSourceObjectsFromSavedSelections.Location = New System.Drawing.Point(160, 377)
        Me.butLoadSourceObjectsFromSavedSelections.Margin = New System.Windows.Forms.Padding(1)
        Me.butLoadSourceObjectsFromSavedSelections.Name = "butLoadSourceObjectsFromSavedSelections"
        Appearance8.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance8.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Appearance8.BackGradientStyle = Infragistics.Win.GradientStyle.ForwardDiagonal
        Me.butLoadSourceObjectsFromSavedSelections.PressedAppearance = Appearance8
        Me.ConfigSettingsManager1.SetPropertyNames(Me.butLoadSourceObjectsFromSavedSelections, Nothing)
        Me.butLoadSourceObjectsFromSavedSelections.ShowFocusRect = False
        Me.butLoadSourceObjectsFromSavedSelections.ShowOutline = False
        Me.butLoadSourceObjectsFromSavedSelections.Size = New System.Drawing.Size(109, 26)
        Me.butLoadSourceObjectsFromSavedSelections.TabIndex = 6
        Me.butLoadSourceObjectsFromSavedSelections.Text = "Load Selections"
        UltraToolTipInfo15.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        UltraToolTipInfo15.ToolTipText = "Use this button to import selections from a saved Ellerix recipient selection pa" & _
    "ckage"
        UltraToolTipInfo15.ToolTipTitle = "Load recipients"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.butLoadSourceObjectsFromSavedSelections, UltraToolTipInfo15)
        Me.butLoadSourceObjectsFromSavedSelections.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.butLoadSourceObjectsFromSavedSelections.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.butBrowseForSourceObjects.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance51.AlphaLevel = CType(56, Short)
        Appearance51.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance51.FontData.BoldAsString = "False"
        Appearance51.FontData.UnderlineAsString = "True"
        Appearance51.ForeColor = System.Drawing.Color.Black
        Appearance51.ForegroundAlpha = Infragistics.Win.Alpha.OutsideOpaque
        Appearance51.Image = My.Resources.Resources.browse
        Appearance51.ImageAlpha = Infragistics.Win.Alpha.OutsideOpaque
        Appearance51.ImageHAlign = Infragistics.Win.HAlign.Right
        Appearance51.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance51.TextHAlignAsString = "Center"
        Me.butBrowseForSourceObjects.Appearance = Appearance51
        Me.butBrowseForSourceObjects.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Flat
        Me.ConfigSettingsManager1.SetControlGroup(Me.butBrowseForSourceObjects, "")
        Appearance39.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Appearance39.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance39.BackGradientStyle = Infragistics.Win.GradientStyle.ForwardDiagonal
        Me.butBrowseForSourceObjects.HotTrackAppearance = Appearance39
        Me.ConfigSettingsManager1.SetKey(Me.butBrowseForSourceObjects, "")
        Me.butBrowseForSourceObjects.Location = New System.Drawing.Point(598, 377)
        Me.butBrowseForSourceObjects.Margin = New System.Windows.Forms.Padding(1)
        Me.butBrowseForSourceObjects.Name = "butBrowseForSourceObjects"
        Appearance25.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance25.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Appearance25.BackGradientStyle = Infragistics.Win.GradientStyle.ForwardDiagonal
        Me.butBrowseForSourceObjects.PressedAppearance = Appearance25
        Me.ConfigSettingsManager1.SetPropertyNames(Me.butBrowseForSourceObjects, Nothing)
        Me.butBrowseForSourceObjects.ShowFocusRect = False
        Me.butBrowseForSourceObjects.ShowOutline = False
        Me.butBrowseForSourceObjects.Size = New System.Drawing.Size(85, 26)
        Me.butBrowseForSourceObjects.TabIndex = 13
        Me.butBrowseForSourceObjects.Text = "Browse AD"
        UltraToolTipInfo7.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        UltraToolTipInfo7.ToolTipText = "Use this button to browse for source recipients to migrate"
        UltraToolTipInfo7.ToolTipTitle = "Browse for recipients"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.butBrowseForSourceObjects, UltraToolTipInfo7)
        Me.butBrowseForSourceObjects.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.butBrowseForSourceObjects.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.butImportSourceObjectsFromCVS.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance20.AlphaLevel = CType(56, Short)
        Appearance20.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance20.FontData.BoldAsString = "False"
        Appearance20.FontData.UnderlineAsString = "True"
        Appearance20.ForeColor = System.Drawing.Color.Black
        Appearance20.ForegroundAlpha = Infragistics.Win.Alpha.OutsideOpaque
        Appearance20.Image = My.Resources.Resources.import_selections_from_file
        Appearance20.ImageAlpha = Infragistics.Win.Alpha.OutsideOpaque
        Appearance20.ImageHAlign = Infragistics.Win.HAlign.Right
        Appearance20.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance20.TextHAlignAsString = "Center"
        Me.butImportSourceObjectsFromCVS.Appearance = Appearance20
        Me.butImportSourceObjectsFromCVS.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Flat
        Me.ConfigSettingsManager1.SetControlGroup(Me.butImportSourceObjectsFromCVS, "")
        Appearance27.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Appearance27.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance27.BackGradientStyle = Infragistics.Win.GradientStyle.ForwardDiagonal
        Me.butImportSourceObjectsFromCVS.HotTrackAppearance = Appearance27
        Me.ConfigSettingsManager1.SetKey(Me.butImportSourceObjectsFromCVS, "")
        Me.butImportSourceObjectsFromCVS.Location = New System.Drawing.Point(458, 377)
        Me.butImportSourceObjectsFromCVS.Margin = New System.Windows.Forms.Padding(1)
        Me.butImportSourceObjectsFromCVS.Name = "butImportSourceObjectsFromCVS"
        Appearance17.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance17.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Appearance17.BackGradientStyle = Infragistics.Win.GradientStyle.ForwardDiagonal
        Me.butImportSourceObjectsFromCVS.PressedAppearance = Appearance17
        Me.ConfigSettingsManager1.SetPropertyNames(Me.butImportSourceObjectsFromCVS, Nothing)
        Me.butImportSourceObjectsFromCVS.ShowFocusRect = False
        Me.butImportSourceObjectsFromCVS.ShowOutline = False
        Me.butImportSourceObjectsFromCVS.Size = New System.Drawing.Size(65, 26)
        Me.butImportSourceObjectsFromCVS.TabIndex = 9
        Me.butImportSourceObjectsFromCVS.Text = "Import"
        UltraToolTipInfo8.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        UltraToolTipInfo8.ToolTipText = "Use this button to batch select recipients for migration from a file"
        UltraToolTipInfo8.ToolTipTitle = "Import from TAB delimited file"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.butImportSourceObjectsFromCVS, UltraToolTipInfo8)
        Me.butImportSourceObjectsFromCVS.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.butImportSourceObjectsFromCVS.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.butImportSourceObjectsFromCVS.Visible = False
        Me.butReportSourceObjects.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance53.AlphaLevel = CType(56, Short)
        Appearance53.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance53.FontData.BoldAsString = "False"
        Appearance53.FontData.UnderlineAsString = "True"
        Appearance53.ForeColor = System.Drawing.Color.Black
        Appearance53.ForegroundAlpha = Infragistics.Win.Alpha.OutsideOpaque
        Appearance53.Image = My.Resources.Resources.report_button_small
        Appearance53.ImageAlpha = Infragistics.Win.Alpha.OutsideOpaque
        Appearance53.ImageHAlign = Infragistics.Win.HAlign.Right
        Appearance53.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance53.TextHAlignAsString = "Center"
        Me.butReportSourceObjects.Appearance = Appearance53
        Me.butReportSourceObjects.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Flat
        Me.ConfigSettingsManager1.SetControlGroup(Me.butReportSourceObjects, "")
        Me.butReportSourceObjects.Enabled = False
        Appearance5.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Appearance5.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance5.BackGradientStyle = Infragistics.Win.GradientStyle.ForwardDiagonal
        Me.butReportSourceObjects.HotTrackAppearance = Appearance5
        Me.ConfigSettingsManager1.SetKey(Me.butReportSourceObjects, "")
        Me.butReportSourceObjects.Location = New System.Drawing.Point(392, 377)
        Me.butReportSourceObjects.Margin = New System.Windows.Forms.Padding(1)
        Me.butReportSourceObjects.Name = "butReportSourceObjects"
        Appearance52.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance52.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Appearance52.BackGradientStyle = Infragistics.Win.GradientStyle.ForwardDiagonal
        Me.butReportSourceObjects.PressedAppearance = Appearance52
        Me.ConfigSettingsManager1.SetPropertyNames(Me.butReportSourceObjects, Nothing)
        Me.butReportSourceObjects.ShowFocusRect = False
        Me.butReportSourceObjects.ShowOutline = False
        Me.butReportSourceObjects.Size = New System.Drawing.Size(64, 26)
        Me.butReportSourceObjects.TabIndex = 8
        Me.butReportSourceObjects.Text = "Report"
        UltraToolTipInfo10.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        UltraToolTipInfo10.ToolTipText = "Use this button to generate a report of the selected recipients in the view"
        UltraToolTipInfo10.ToolTipTitle = "Recipient report"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.butReportSourceObjects, UltraToolTipInfo10)
        Me.butReportSourceObjects.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.butReportSourceObjects.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.cboGroupRecipSelectionsBy.BorderStyle = Infragistics.Win.UIElementBorderStyle.Dotted
        Me.ConfigSettingsManager1.SetControlGroup(Me.cboGroupRecipSelectionsBy, "FrmMig")
        Me.cboGroupRecipSelectionsBy.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList
        Me.ConfigSettingsManager1.SetEnabled(Me.cboGroupRecipSelectionsBy, True)
        ValueListItem3.DataValue = "NoGrouping"
        ValueListItem3.DisplayText = "No Grouping"
        ValueListItem11.DataValue = "DisplayName"
        ValueListItem11.DisplayText = "Display Name"
        ValueListItem4.DataValue = "FirstName"
        ValueListItem4.DisplayText = "First Name"
        ValueListItem10.DataValue = "LastName"
        ValueListItem10.DisplayText = "Last Name"
        ValueListItem7.DataValue = "HomeServer"
        ValueListItem7.DisplayText = "Home Server"
        ValueListItem9.DataValue = "HasDelegates"
        ValueListItem9.DisplayText = "Has delegates"
        ValueListItem6.DataValue = "Department"
        ValueListItem6.DisplayText = "Department"
        ValueListItem8.DataValue = "Manager"
        ValueListItem8.DisplayText = "Manager"
        ValueListItem5.DataValue = "Office"
        ValueListItem5.DisplayText = "Office"
        Me.cboGroupRecipSelectionsBy.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem3, ValueListItem11, ValueListItem4, ValueListItem10, ValueListItem7, ValueListItem9, ValueListItem6, ValueListItem8, ValueListItem5})
        Me.ConfigSettingsManager1.SetKey(Me.cboGroupRecipSelectionsBy, "")
        Me.cboGroupRecipSelectionsBy.Location = New System.Drawing.Point(1, 5)
        Me.cboGroupRecipSelectionsBy.Name = "cboGroupRecipSelectionsBy"
        Me.cboGroupRecipSelectionsBy.NullText = "Group selections by"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.cboGroupRecipSelectionsBy, New String() {"Text"})
        Me.cboGroupRecipSelectionsBy.Size = New System.Drawing.Size(248, 20)
        Me.cboGroupRecipSelectionsBy.TabIndex = 0
        UltraToolTipInfo11.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        UltraToolTipInfo11.ToolTipText = "This will group the selections by the selected column"
        UltraToolTipInfo11.ToolTipTitle = "Group selections by"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.cboGroupRecipSelectionsBy, UltraToolTipInfo11)
        Me.btnPickFromPasswordList.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance44.AlphaLevel = CType(56, Short)
        Appearance44.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance44.FontData.BoldAsString = "False"
        Appearance44.FontData.UnderlineAsString = "True"
        Appearance44.ForeColor = System.Drawing.Color.Black
        Appearance44.ForegroundAlpha = Infragistics.Win.Alpha.OutsideOpaque
        Appearance44.Image = My.Resources.Resources.browse
        Appearance44.ImageAlpha = Infragistics.Win.Alpha.OutsideOpaque
        Appearance44.ImageHAlign = Infragistics.Win.HAlign.Right
        Appearance44.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance44.TextHAlignAsString = "Center"
        Me.btnPickFromPasswordList.Appearance = Appearance44
        Me.btnPickFromPasswordList.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Flat
        Me.ConfigSettingsManager1.SetControlGroup(Me.btnPickFromPasswordList, "")
        Appearance45.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Appearance45.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance45.BackGradientStyle = Infragistics.Win.GradientStyle.ForwardDiagonal
        Me.btnPickFromPasswordList.HotTrackAppearance = Appearance45
        Me.ConfigSettingsManager1.SetKey(Me.btnPickFromPasswordList, "")
        Me.btnPickFromPasswordList.Location = New System.Drawing.Point(533, 377)
        Me.btnPickFromPasswordList.Margin = New System.Windows.Forms.Padding(1)
        Me.btnPickFromPasswordList.Name = "btnPickFromPasswordList"
        Appearance10.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance10.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Appearance10.BackGradientStyle = Infragistics.Win.GradientStyle.ForwardDiagonal
        Me.btnPickFromPasswordList.PressedAppearance = Appearance10
        Me.ConfigSettingsManager1.SetPropertyNames(Me.btnPickFromPasswordList, Nothing)
        Me.btnPickFromPasswordList.ShowFocusRect = False
        Me.btnPickFromPasswordList.ShowOutline = False
        Me.btnPickFromPasswordList.Size = New System.Drawing.Size(150, 26)
        Me.btnPickFromPasswordList.TabIndex = 11
        Me.btnPickFromPasswordList.Text = "Pick from Password List"
        UltraToolTipInfo6.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        UltraToolTipInfo6.ToolTipText = "Select recipients from the password list"
        UltraToolTipInfo6.ToolTipTitle = "Select recipients"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.btnPickFromPasswordList, UltraToolTipInfo6)
        Me.btnPickFromPasswordList.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.btnPickFromPasswordList.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.btnPickFromPasswordList.Visible = False
        Me.btnPickSourceFromAB.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance26.AlphaLevel = CType(56, Short)
        Appearance26.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance26.FontData.BoldAsString = "False"
        Appearance26.FontData.UnderlineAsString = "True"
        Appearance26.ForeColor = System.Drawing.Color.Black
        Appearance26.ForegroundAlpha = Infragistics.Win.Alpha.OutsideOpaque
        Appearance26.Image = My.Resources.Resources.browse
        Appearance26.ImageAlpha = Infragistics.Win.Alpha.OutsideOpaque
        Appearance26.ImageHAlign = Infragistics.Win.HAlign.Right
        Appearance26.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance26.TextHAlignAsString = "Center"
        Me.btnPickSourceFromAB.Appearance = Appearance26
        Me.btnPickSourceFromAB.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Flat
        Me.ConfigSettingsManager1.SetControlGroup(Me.btnPickSourceFromAB, "")
    End Sub

End Class
