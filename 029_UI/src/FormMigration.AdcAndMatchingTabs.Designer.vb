Partial Class FormMigration
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart6()
        Dim ValueListItem7 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem8 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim Appearance255 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance256 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance257 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance258 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraToolTipInfo14 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Select None", Infragistics.Win.ToolTipImage.Custom, Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance181 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance182 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance183 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraToolTipInfo15 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Use the advanced search to select the starting OU to search within..", Infragistics.Win.ToolTipImage.Info, "Advanced", Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance116 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraToolTipInfo16 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Select All", Infragistics.Win.ToolTipImage.Custom, Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance117 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance118 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance119 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraToolTipInfo17 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Use this button to un-match one or more selected recipients. Once un-matched, t" & _
                "he recipient will be move back to the un-matched recipients tab", Infragistics.Win.ToolTipImage.Info, "Unmatch Recipients", Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance120 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance121 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance122 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraToolTipInfo18 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Use this button to generate a matched recipients report", Infragistics.Win.ToolTipImage.Info, "Matched Recipients Report", Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance244 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraListViewSubItemColumn8 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("SourceServer")
        Dim UltraListViewSubItemColumn9 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("TargetSamAccountName")
        Dim UltraListViewSubItemColumn10 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("TargetDisplayName")
        Dim UltraListViewSubItemColumn11 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("IsTargetMailEnabled")
        Dim UltraListViewSubItemColumn12 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("TargetDN")
        Dim UltraListViewSubItemColumn13 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("TargetContainer")
        Dim UltraListViewSubItemColumn14 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("TargetUPN")
        Dim Appearance87 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance88 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance89 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraToolTipInfo19 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Use the export accounts button to export a tab file of the unmatched users list " & _
                "that can then be used to import on the source selections screen.", Infragistics.Win.ToolTipImage.Info, "Export list button", Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance90 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraToolTipInfo20 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Use the Auto Match button to search the target domain for a matching windows acco" & _
                "unt automatically.", Infragistics.Win.ToolTipImage.Info, Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance91 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraToolTipInfo21 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Select None", Infragistics.Win.ToolTipImage.Custom, Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance92 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraToolTipInfo22 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Select All", Infragistics.Win.ToolTipImage.Custom, Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance93 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance94 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance95 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraToolTipInfo23 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Use the create accounts button to create windows accounts in the target domain for t" & _
                "he migrating recipients.", Infragistics.Win.ToolTipImage.Info, "Create accounts button", Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance96 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance97 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance98 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraToolTipInfo24 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Use the browse for match button to manually match a recipient to an existing windows acc" & _
                "ount in the target domain", Infragistics.Win.ToolTipImage.Info, "Browse for match", Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance99 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance100 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance101 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraToolTipInfo25 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Use the Remove from migration button to remove one or more selected recipients fr" & _
                "om the migration", Infragistics.Win.ToolTipImage.Info, "Remove from migration", Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance102 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance103 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraListViewSubItemColumn15 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("HomeServer")
        Dim UltraListViewSubItemColumn16 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("DN")
        Dim UltraListViewSubItemColumn17 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("FirstName")
        Dim UltraListViewSubItemColumn18 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("LastName")
        Dim UltraListViewSubItemColumn19 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("Department")
        Dim UltraListViewSubItemColumn20 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("Manager")
        Dim UltraListViewSubItemColumn21 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("Office")
        Dim UltraListViewSubItemColumn22 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("HasDelegates")
        Dim Appearance104 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance105 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMigration))
        ValueListItem7.DataValue = "Create contacts in the same location"
        ValueListItem7.DisplayText = "Create all contacts/custom recipients in the same location as the source object"
        ValueListItem8.DataValue = "create contacts in the specified location"
        ValueListItem8.DisplayText = "Create all contacts/custom recipients in the specified location:"
        Me.rdoContactCreationOptions.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem7, ValueListItem8})
        Me.ConfigSettingsManager1.SetKey(Me.rdoContactCreationOptions, "")
        Me.rdoContactCreationOptions.Location = New System.Drawing.Point(8, 24)
        Me.rdoContactCreationOptions.Name = "rdoContactCreationOptions"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.rdoContactCreationOptions, New String() {"CheckedIndex"})
        Me.rdoContactCreationOptions.Size = New System.Drawing.Size(452, 37)
        Me.rdoContactCreationOptions.TabIndex = 0
        Me.rdoContactCreationOptions.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'UltraTabPageControl27
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraTabPageControl27, "")
        Me.UltraTabPageControl27.Controls.Add(Me.UltraLabel25)
        Me.UltraTabPageControl27.Controls.Add(Me.chkClearADCGlobalNames)
        Me.UltraTabPageControl27.Controls.Add(Me.chkHasADC)
        Me.ConfigSettingsManager1.SetKey(Me.UltraTabPageControl27, "")
        Me.UltraTabPageControl27.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl27.Name = "UltraTabPageControl27"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraTabPageControl27, Nothing)
        Me.UltraTabPageControl27.Size = New System.Drawing.Size(654, 385)
        '
        'UltraLabel25
        '
        Appearance255.FontData.Name = "Segoe UI"
        Me.UltraLabel25.Appearance = Appearance255
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel25, "")
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel25, "")
        Me.UltraLabel25.Location = New System.Drawing.Point(8, 22)
        Me.UltraLabel25.Name = "UltraLabel25"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel25, Nothing)
        Me.UltraLabel25.Size = New System.Drawing.Size(531, 135)
        Me.UltraLabel25.TabIndex = 0
        Me.UltraLabel25.Text = resources.GetString("UltraLabel25.Text")
        Me.UltraLabel25.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'chkClearADCGlobalNames
        '
        Appearance256.FontData.Name = "Segoe UI"
        Me.chkClearADCGlobalNames.Appearance = Appearance256
        Me.chkClearADCGlobalNames.Checked = True
        Me.chkClearADCGlobalNames.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkClearADCGlobalNames, "")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkClearADCGlobalNames, True)
        Me.chkClearADCGlobalNames.Enabled = False
        Me.ConfigSettingsManager1.SetKey(Me.chkClearADCGlobalNames, "")
        Me.chkClearADCGlobalNames.Location = New System.Drawing.Point(31, 198)
        Me.chkClearADCGlobalNames.Name = "chkClearADCGlobalNames"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkClearADCGlobalNames, New String() {"Checked"})
        Me.chkClearADCGlobalNames.Size = New System.Drawing.Size(512, 19)
        Me.chkClearADCGlobalNames.TabIndex = 2
        Me.chkClearADCGlobalNames.Text = "Clear the ADCGlobal Names attribute on both source and target objects (Highly rec" & _
            "omended)"
        Me.chkClearADCGlobalNames.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'chkHasADC
        '
        Appearance257.FontData.Name = "Segoe UI"
        Me.chkHasADC.Appearance = Appearance257
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkHasADC, "")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkHasADC, True)
        Me.ConfigSettingsManager1.SetKey(Me.chkHasADC, "")
        Me.chkHasADC.Location = New System.Drawing.Point(12, 162)
        Me.chkHasADC.Name = "chkHasADC"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkHasADC, New String() {"Checked"})
        Me.chkHasADC.Size = New System.Drawing.Size(531, 30)
        Me.chkHasADC.TabIndex = 1
        Me.chkHasADC.Text = "An Active Directory connection agreement exists between the source and target Exch" & _
            "ange organizations."
        Me.chkHasADC.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'pageMatchedRecipients
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.pageMatchedRecipients, "")
        Me.pageMatchedRecipients.Controls.Add(Me.cmdMatchedSelectNone)
        Me.pageMatchedRecipients.Controls.Add(Me.AutoMatchByContainer)
        Me.pageMatchedRecipients.Controls.Add(Me.cmdMatchedSelectAll)
        Me.pageMatchedRecipients.Controls.Add(Me.btnUnmatchSelected)
        Me.pageMatchedRecipients.Controls.Add(Me.butReportMatched)
        Me.pageMatchedRecipients.Controls.Add(Me.lstvMatchedRecipientsLV)
        Me.ConfigSettingsManager1.SetKey(Me.pageMatchedRecipients, "")
        Me.pageMatchedRecipients.Location = New System.Drawing.Point(1, 23)
        Me.pageMatchedRecipients.Name = "pageMatchedRecipients"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.pageMatchedRecipients, Nothing)
        Me.pageMatchedRecipients.Size = New System.Drawing.Size(689, 396)
        '
        'cmdMatchedSelectNone
        '
        Me.cmdMatchedSelectNone.AcceptsFocus = False
        Appearance258.AlphaLevel = CType(56, Short)
        Appearance258.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance258.Image = My.Resources.Resources.clear_all_16
        Appearance258.ImageAlpha = Infragistics.Win.Alpha.Transparent
        Appearance258.ImageBackgroundAlpha = Infragistics.Win.Alpha.Transparent
        Appearance258.ImageHAlign = Infragistics.Win.HAlign.Center
        Appearance258.ImageVAlign = Infragistics.Win.VAlign.Middle
        Me.cmdMatchedSelectNone.Appearance = Appearance258
        Me.cmdMatchedSelectNone.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Borderless
        Me.ConfigSettingsManager1.SetControlGroup(Me.cmdMatchedSelectNone, "")
        Me.ConfigSettingsManager1.SetKey(Me.cmdMatchedSelectNone, "")
        Me.cmdMatchedSelectNone.Location = New System.Drawing.Point(32, 368)
        Me.cmdMatchedSelectNone.Name = "cmdMatchedSelectNone"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.cmdMatchedSelectNone, Nothing)
        Me.cmdMatchedSelectNone.Size = New System.Drawing.Size(25, 22)
        Me.cmdMatchedSelectNone.TabIndex = 2
        UltraToolTipInfo14.ToolTipImage = Infragistics.Win.ToolTipImage.Custom
        UltraToolTipInfo14.ToolTipText = "Select None"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.cmdMatchedSelectNone, UltraToolTipInfo14)
        '
        'AutoMatchByContainer
        '
        Me.AutoMatchByContainer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance181.AlphaLevel = CType(56, Short)
        Appearance181.BackColor = System.Drawing.Color.White
        Appearance181.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance181.FontData.BoldAsString = "False"
        Appearance181.FontData.UnderlineAsString = "True"
        Appearance181.ForeColor = System.Drawing.Color.Black
        Appearance181.ForegroundAlpha = Infragistics.Win.Alpha.Transparent
        Appearance181.ImageAlpha = Infragistics.Win.Alpha.Transparent
        Appearance181.ImageHAlign = Infragistics.Win.HAlign.Left
        Appearance181.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance181.TextHAlignAsString = "Center"
        Me.AutoMatchByContainer.Appearance = Appearance181
        Me.AutoMatchByContainer.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Borderless
        Me.ConfigSettingsManager1.SetControlGroup(Me.AutoMatchByContainer, "")
        Appearance182.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Appearance182.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance182.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.AutoMatchByContainer.HotTrackAppearance = Appearance182
        Me.ConfigSettingsManager1.SetKey(Me.AutoMatchByContainer, "")
        Me.AutoMatchByContainer.Location = New System.Drawing.Point(86, 368)
        Me.AutoMatchByContainer.Name = "AutoMatchByContainer"
        Appearance183.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance183.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Appearance183.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.AutoMatchByContainer.PressedAppearance = Appearance183
        Me.ConfigSettingsManager1.SetPropertyNames(Me.AutoMatchByContainer, Nothing)
        Me.AutoMatchByContainer.ShowFocusRect = False
        Me.AutoMatchByContainer.ShowOutline = False
        Me.AutoMatchByContainer.Size = New System.Drawing.Size(105, 21)
        Me.AutoMatchByContainer.TabIndex = 3
        Me.AutoMatchByContainer.Text = "Advanced"
        UltraToolTipInfo15.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        UltraToolTipInfo15.ToolTipText = "Use the advanced search to select the starting OU to search within.."
        UltraToolTipInfo15.ToolTipTitle = "Advanced"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.AutoMatchByContainer, UltraToolTipInfo15)
        Me.AutoMatchByContainer.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.AutoMatchByContainer.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.AutoMatchByContainer.Visible = False
        '
        'cmdMatchedSelectAll
        '
        Appearance116.AlphaLevel = CType(56, Short)
        Appearance116.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance116.Image = My.Resources.Resources.selectall
        Appearance116.ImageAlpha = Infragistics.Win.Alpha.Transparent
        Appearance116.ImageBackgroundAlpha = Infragistics.Win.Alpha.Transparent
        Appearance116.ImageHAlign = Infragistics.Win.HAlign.Center
        Appearance116.ImageVAlign = Infragistics.Win.VAlign.Middle
        Me.cmdMatchedSelectAll.Appearance = Appearance116
        Me.cmdMatchedSelectAll.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Borderless
        Me.ConfigSettingsManager1.SetControlGroup(Me.cmdMatchedSelectAll, "")
        Me.ConfigSettingsManager1.SetKey(Me.cmdMatchedSelectAll, "")
        Me.cmdMatchedSelectAll.Location = New System.Drawing.Point(4, 368)
        Me.cmdMatchedSelectAll.Name = "cmdMatchedSelectAll"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.cmdMatchedSelectAll, Nothing)
        Me.cmdMatchedSelectAll.Size = New System.Drawing.Size(25, 22)
        Me.cmdMatchedSelectAll.TabIndex = 1
        UltraToolTipInfo16.ToolTipImage = Infragistics.Win.ToolTipImage.Custom
        UltraToolTipInfo16.ToolTipText = "Select All"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.cmdMatchedSelectAll, UltraToolTipInfo16)
        '
        'btnUnmatchSelected
        '
        Me.btnUnmatchSelected.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance117.AlphaLevel = CType(56, Short)
        Appearance117.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance117.FontData.BoldAsString = "False"
        Appearance117.FontData.UnderlineAsString = "True"
        Appearance117.ForeColor = System.Drawing.Color.Black
        Appearance117.ForegroundAlpha = Infragistics.Win.Alpha.Transparent
        Appearance117.Image = My.Resources.Resources.removefolericon
        Appearance117.ImageAlpha = Infragistics.Win.Alpha.Transparent
        Appearance117.ImageHAlign = Infragistics.Win.HAlign.Right
        Appearance117.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance117.TextHAlignAsString = "Center"
        Me.btnUnmatchSelected.Appearance = Appearance117
        Me.btnUnmatchSelected.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Borderless
        Me.ConfigSettingsManager1.SetControlGroup(Me.btnUnmatchSelected, "")
        Me.btnUnmatchSelected.Enabled = False
        Appearance118.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Appearance118.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance118.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.btnUnmatchSelected.HotTrackAppearance = Appearance118
        Me.ConfigSettingsManager1.SetKey(Me.btnUnmatchSelected, "")
        Me.btnUnmatchSelected.Location = New System.Drawing.Point(568, 368)
        Me.btnUnmatchSelected.Name = "btnUnmatchSelected"
        Appearance119.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance119.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Appearance119.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.btnUnmatchSelected.PressedAppearance = Appearance119
        Me.ConfigSettingsManager1.SetPropertyNames(Me.btnUnmatchSelected, Nothing)
        Me.btnUnmatchSelected.ShowFocusRect = False
        Me.btnUnmatchSelected.ShowOutline = False
        Me.btnUnmatchSelected.Size = New System.Drawing.Size(117, 25)
        Me.btnUnmatchSelected.TabIndex = 5
        Me.btnUnmatchSelected.Text = "Unmatch Selected"
        UltraToolTipInfo17.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        UltraToolTipInfo17.ToolTipText = "Use this button to un-match one or more selected recipients. Once un-matched, t" & _
            "he recipient will be move back to the un-matched recipients tab"
        UltraToolTipInfo17.ToolTipTitle = "Unmatch Recipients"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.btnUnmatchSelected, UltraToolTipInfo17)
        Me.btnUnmatchSelected.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.btnUnmatchSelected.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'butReportMatched
        '
        Me.butReportMatched.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance120.AlphaLevel = CType(56, Short)
        Appearance120.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance120.FontData.BoldAsString = "False"
        Appearance120.FontData.UnderlineAsString = "True"
        Appearance120.ForeColor = System.Drawing.Color.Black
        Appearance120.ForegroundAlpha = Infragistics.Win.Alpha.Transparent
        Appearance120.Image = My.Resources.Resources.report_button_small
        Appearance120.ImageAlpha = Infragistics.Win.Alpha.Transparent
        Appearance120.ImageHAlign = Infragistics.Win.HAlign.Right
        Appearance120.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance120.TextHAlignAsString = "Center"
        Me.butReportMatched.Appearance = Appearance120
        Me.butReportMatched.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Borderless
        Me.ConfigSettingsManager1.SetControlGroup(Me.butReportMatched, "")
        Appearance121.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Appearance121.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance121.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butReportMatched.HotTrackAppearance = Appearance121
        Me.ConfigSettingsManager1.SetKey(Me.butReportMatched, "")
        Me.butReportMatched.Location = New System.Drawing.Point(498, 368)
        Me.butReportMatched.Name = "butReportMatched"
        Appearance122.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance122.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Appearance122.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butReportMatched.PressedAppearance = Appearance122
        Me.ConfigSettingsManager1.SetPropertyNames(Me.butReportMatched, Nothing)
        Me.butReportMatched.ShowFocusRect = False
        Me.butReportMatched.ShowOutline = False
        Me.butReportMatched.Size = New System.Drawing.Size(68, 25)
        Me.butReportMatched.TabIndex = 4
        Me.butReportMatched.Text = "Report"
        UltraToolTipInfo18.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        UltraToolTipInfo18.ToolTipText = "Use this button to generate a matched recipients report"
        UltraToolTipInfo18.ToolTipTitle = "Matched Recipients Report"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.butReportMatched, UltraToolTipInfo18)
        Me.butReportMatched.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.butReportMatched.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'lstvMatchedRecipientsLV
        '
        Me.lstvMatchedRecipientsLV.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.ConfigSettingsManager1.SetControlGroup(Me.lstvMatchedRecipientsLV, "FrmMig")
        Me.lstvMatchedRecipientsLV.Dock = System.Windows.Forms.DockStyle.Top
        Me.ConfigSettingsManager1.SetEnabled(Me.lstvMatchedRecipientsLV, True)
        Me.lstvMatchedRecipientsLV.ItemSettings.HideSelection = False
        Me.ConfigSettingsManager1.SetKey(Me.lstvMatchedRecipientsLV, "")
        Me.lstvMatchedRecipientsLV.Location = New System.Drawing.Point(0, 0)
        Appearance244.Image = My.Resources.Resources.UserIcon
        Me.lstvMatchedRecipientsLV.MainColumn.ItemAppearance = Appearance244
        Me.lstvMatchedRecipientsLV.MainColumn.Key = "DisplayName"
        Me.lstvMatchedRecipientsLV.MainColumn.Text = "Display Name"
        Me.lstvMatchedRecipientsLV.MainColumn.VisiblePositionInDetailsView = 0
        Me.lstvMatchedRecipientsLV.Name = "lstvMatchedRecipientsLV"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lstvMatchedRecipientsLV, New String() {"items + Text"})
        Me.lstvMatchedRecipientsLV.Size = New System.Drawing.Size(689, 362)
        UltraListViewSubItemColumn8.Key = "SourceServer"
        UltraListViewSubItemColumn8.Text = "Source Server"
        UltraListViewSubItemColumn8.VisiblePositionInDetailsView = 1
        UltraListViewSubItemColumn9.Key = "TargetSamAccountName"
        UltraListViewSubItemColumn9.Text = "Target SamAccount name"
        UltraListViewSubItemColumn9.VisiblePositionInDetailsView = 3
        UltraListViewSubItemColumn10.Key = "TargetDisplayName"
        UltraListViewSubItemColumn10.Text = "Target Display Name"
        UltraListViewSubItemColumn10.VisiblePositionInDetailsView = 2
        UltraListViewSubItemColumn11.Key = "IsTargetMailEnabled"
        UltraListViewSubItemColumn11.Text = "Is target mail-enabled"
        UltraListViewSubItemColumn11.VisiblePositionInDetailsView = 4
        UltraListViewSubItemColumn12.Key = "TargetDN"
        UltraListViewSubItemColumn12.Text = "Target DN"
        UltraListViewSubItemColumn12.VisiblePositionInDetailsView = 5
        UltraListViewSubItemColumn13.Key = "TargetContainer"
        UltraListViewSubItemColumn13.Text = "Target Container"
        UltraListViewSubItemColumn13.VisiblePositionInDetailsView = 6
        UltraListViewSubItemColumn14.Key = "TargetUPN"
        UltraListViewSubItemColumn14.Text = "Target UPN"
        UltraListViewSubItemColumn14.VisiblePositionInDetailsView = 7
        Me.lstvMatchedRecipientsLV.SubItemColumns.AddRange(New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn() {UltraListViewSubItemColumn8, UltraListViewSubItemColumn9, UltraListViewSubItemColumn10, UltraListViewSubItemColumn11, UltraListViewSubItemColumn12, UltraListViewSubItemColumn13, UltraListViewSubItemColumn14})
        Me.lstvMatchedRecipientsLV.TabIndex = 0
        Me.lstvMatchedRecipientsLV.Text = "UltraListView2"
        Me.lstvMatchedRecipientsLV.View = Infragistics.Win.UltraWinListView.UltraListViewStyle.Details
        Me.lstvMatchedRecipientsLV.ViewSettingsDetails.FullRowSelect = True
        '
        'UltraTabPageControl15
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraTabPageControl15, "")
        Me.UltraTabPageControl15.Controls.Add(Me.butExportUnmatched)
        Me.UltraTabPageControl15.Controls.Add(Me.btnAutoMatch)
        Me.UltraTabPageControl15.Controls.Add(Me.cmdUnmatchedselectnone)
        Me.UltraTabPageControl15.Controls.Add(Me.cmdunmatchedSelectall)
        Me.UltraTabPageControl15.Controls.Add(Me.butCreateADAccountForSelected)
        Me.UltraTabPageControl15.Controls.Add(Me.butBrowseForMatch)
        Me.UltraTabPageControl15.Controls.Add(Me.butRemoveSelectedFromMigration)
        Me.UltraTabPageControl15.Controls.Add(Me.lstvUnmatchedRecipients)
        Me.UltraTabPageControl15.Controls.Add(Me.btnFindMatch)
        Me.ConfigSettingsManager1.SetKey(Me.UltraTabPageControl15, "")
        Me.UltraTabPageControl15.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl15.Name = "UltraTabPageControl15"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraTabPageControl15, Nothing)
        Me.UltraTabPageControl15.Size = New System.Drawing.Size(689, 396)
        '
        'butExportUnmatched
        '
        Me.butExportUnmatched.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance87.AlphaLevel = CType(56, Short)
        Appearance87.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance87.FontData.BoldAsString = "False"
        Appearance87.FontData.UnderlineAsString = "True"
        Appearance87.ForeColor = System.Drawing.Color.Black
        Appearance87.ForegroundAlpha = Infragistics.Win.Alpha.Transparent
        Appearance87.Image = My.Resources.Resources.exportlisticon
        Appearance87.ImageAlpha = Infragistics.Win.Alpha.Transparent
        Appearance87.ImageHAlign = Infragistics.Win.HAlign.Right
        Appearance87.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance87.TextHAlignAsString = "Center"
        Me.butExportUnmatched.Appearance = Appearance87
        Me.butExportUnmatched.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Borderless
        Me.ConfigSettingsManager1.SetControlGroup(Me.butExportUnmatched, "")
        Appearance88.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Appearance88.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance88.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butExportUnmatched.HotTrackAppearance = Appearance88
        Me.ConfigSettingsManager1.SetKey(Me.butExportUnmatched, "")
        Me.butExportUnmatched.Location = New System.Drawing.Point(297, 367)
        Me.butExportUnmatched.Name = "butExportUnmatched"
        Appearance89.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance89.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Appearance89.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butExportUnmatched.PressedAppearance = Appearance89
        Me.ConfigSettingsManager1.SetPropertyNames(Me.butExportUnmatched, Nothing)
        Me.butExportUnmatched.ShowFocusRect = False
        Me.butExportUnmatched.ShowOutline = False
        Me.butExportUnmatched.Size = New System.Drawing.Size(65, 26)
        Me.butExportUnmatched.TabIndex = 4
        Me.butExportUnmatched.Text = "Export"
        UltraToolTipInfo19.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        UltraToolTipInfo19.ToolTipText = "Use the export accounts button to export a tab file of the unmatched users list " & _
            "that can then be used to import on the source selections screen."
        UltraToolTipInfo19.ToolTipTitle = "Export list button"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.butExportUnmatched, UltraToolTipInfo19)
        Me.butExportUnmatched.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.butExportUnmatched.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'btnAutoMatch
        '
        Appearance90.AlphaLevel = CType(56, Short)
        Appearance90.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance90.FontData.UnderlineAsString = "True"
        Appearance90.ForeColor = System.Drawing.Color.Black
        Appearance90.ForegroundAlpha = Infragistics.Win.Alpha.Transparent
        Appearance90.Image = My.Resources.Resources.expandallicon
        Appearance90.ImageAlpha = Infragistics.Win.Alpha.Transparent
        Me.btnAutoMatch.Appearance = Appearance90
        Me.ConfigSettingsManager1.SetControlGroup(Me.btnAutoMatch, "")
        Me.ConfigSettingsManager1.SetKey(Me.btnAutoMatch, "")
        Me.btnAutoMatch.Location = New System.Drawing.Point(2, 367)
        Me.btnAutoMatch.Name = "btnAutoMatch"
        Me.btnAutoMatch.PopupItemKey = "AutoMatchByContainer"
        Me.btnAutoMatch.PopupItemProvider = Me.popupAutoMatch
        Me.ConfigSettingsManager1.SetPropertyNames(Me.btnAutoMatch, Nothing)
        Me.btnAutoMatch.Size = New System.Drawing.Size(98, 26)
        Me.btnAutoMatch.TabIndex = 1
        Me.btnAutoMatch.Text = "Auto Match"
        UltraToolTipInfo20.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        UltraToolTipInfo20.ToolTipText = "Use the Auto Match button to search the target domain for a matching windows acc" & _
            "ount automatically."
        Me.MainUIToolTipManager.SetUltraToolTip(Me.btnAutoMatch, UltraToolTipInfo20)
        '
        'popupAutoMatch
        '
        Me.popupAutoMatch.PopupControl = Me.AutoMatchByContainer
        '
        'cmdUnmatchedselectnone
        '
        Me.cmdUnmatchedselectnone.AcceptsFocus = False
        Appearance91.AlphaLevel = CType(56, Short)
        Appearance91.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance91.ForegroundAlpha = Infragistics.Win.Alpha.Transparent
        Appearance91.Image = My.Resources.Resources.clear_all_16
        Appearance91.ImageAlpha = Infragistics.Win.Alpha.Transparent
        Appearance91.ImageHAlign = Infragistics.Win.HAlign.Center
        Appearance91.ImageVAlign = Infragistics.Win.VAlign.Middle
        Me.cmdUnmatchedselectnone.Appearance = Appearance91
        Me.cmdUnmatchedselectnone.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Borderless
        Me.ConfigSettingsManager1.SetControlGroup(Me.cmdUnmatchedselectnone, "")
        Me.ConfigSettingsManager1.SetKey(Me.cmdUnmatchedselectnone, "")
        Me.cmdUnmatchedselectnone.Location = New System.Drawing.Point(129, 368)
        Me.cmdUnmatchedselectnone.Name = "cmdUnmatchedselectnone"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.cmdUnmatchedselectnone, Nothing)
        Me.cmdUnmatchedselectnone.Size = New System.Drawing.Size(25, 25)
        Me.cmdUnmatchedselectnone.TabIndex = 3
        UltraToolTipInfo21.ToolTipImage = Infragistics.Win.ToolTipImage.Custom
        UltraToolTipInfo21.ToolTipText = "Select None"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.cmdUnmatchedselectnone, UltraToolTipInfo21)
        '
        'cmdunmatchedSelectall
        '
        Appearance92.AlphaLevel = CType(56, Short)
        Appearance92.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance92.ForegroundAlpha = Infragistics.Win.Alpha.Transparent
        Appearance92.Image = My.Resources.Resources.selectall
        Appearance92.ImageAlpha = Infragistics.Win.Alpha.Transparent
        Appearance92.ImageHAlign = Infragistics.Win.HAlign.Center
        Appearance92.ImageVAlign = Infragistics.Win.VAlign.Middle
        Me.cmdunmatchedSelectall.Appearance = Appearance92
        Me.cmdunmatchedSelectall.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Borderless
        Me.ConfigSettingsManager1.SetControlGroup(Me.cmdunmatchedSelectall, "")
        Me.ConfigSettingsManager1.SetKey(Me.cmdunmatchedSelectall, "")
        Me.cmdunmatchedSelectall.Location = New System.Drawing.Point(104, 368)
        Me.cmdunmatchedSelectall.Name = "cmdunmatchedSelectall"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.cmdunmatchedSelectall, Nothing)
        Me.cmdunmatchedSelectall.Size = New System.Drawing.Size(25, 25)
        Me.cmdunmatchedSelectall.TabIndex = 2
        UltraToolTipInfo22.ToolTipImage = Infragistics.Win.ToolTipImage.Custom
        UltraToolTipInfo22.ToolTipText = "Select All"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.cmdunmatchedSelectall, UltraToolTipInfo22)
        '
        'butCreateADAccountForSelected
        '
        Me.butCreateADAccountForSelected.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance93.AlphaLevel = CType(56, Short)
        Appearance93.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance93.FontData.BoldAsString = "False"
        Appearance93.FontData.UnderlineAsString = "True"
        Appearance93.ForeColor = System.Drawing.Color.Black
        Appearance93.ForegroundAlpha = Infragistics.Win.Alpha.Transparent
        Appearance93.Image = My.Resources.Resources.UserIcon
        Appearance93.ImageAlpha = Infragistics.Win.Alpha.Transparent
        Appearance93.ImageHAlign = Infragistics.Win.HAlign.Right
        Appearance93.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance93.TextHAlignAsString = "Center"
        Me.butCreateADAccountForSelected.Appearance = Appearance93
        Me.butCreateADAccountForSelected.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Borderless
        Me.ConfigSettingsManager1.SetControlGroup(Me.butCreateADAccountForSelected, "")
        Me.butCreateADAccountForSelected.Enabled = False
        Appearance94.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Appearance94.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance94.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butCreateADAccountForSelected.HotTrackAppearance = Appearance94
        Me.ConfigSettingsManager1.SetKey(Me.butCreateADAccountForSelected, "")
        Me.butCreateADAccountForSelected.Location = New System.Drawing.Point(366, 367)
        Me.butCreateADAccountForSelected.Name = "butCreateADAccountForSelected"
        Appearance95.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance95.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Appearance95.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butCreateADAccountForSelected.PressedAppearance = Appearance95
        Me.ConfigSettingsManager1.SetPropertyNames(Me.butCreateADAccountForSelected, Nothing)
        Me.butCreateADAccountForSelected.ShowFocusRect = False
        Me.butCreateADAccountForSelected.ShowOutline = False
        Me.butCreateADAccountForSelected.Size = New System.Drawing.Size(65, 26)
        Me.butCreateADAccountForSelected.TabIndex = 5
        Me.butCreateADAccountForSelected.Text = "Create"
        UltraToolTipInfo23.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        UltraToolTipInfo23.ToolTipText = "Use the create accounts button to create windows accounts in the target domain for t" & _
            "he migrating recipients."
        UltraToolTipInfo23.ToolTipTitle = "Create accounts button"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.butCreateADAccountForSelected, UltraToolTipInfo23)
        Me.butCreateADAccountForSelected.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.butCreateADAccountForSelected.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'butBrowseForMatch
        '
        Me.butBrowseForMatch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance96.AlphaLevel = CType(56, Short)
        Appearance96.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance96.FontData.BoldAsString = "False"
        Appearance96.FontData.UnderlineAsString = "True"
        Appearance96.ForeColor = System.Drawing.Color.Black
        Appearance96.ForegroundAlpha = Infragistics.Win.Alpha.Transparent
        Appearance96.Image = My.Resources.Resources.Browse_button
        Appearance96.ImageAlpha = Infragistics.Win.Alpha.Transparent
        Appearance96.ImageHAlign = Infragistics.Win.HAlign.Right
        Appearance96.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance96.TextHAlignAsString = "Center"
        Me.butBrowseForMatch.Appearance = Appearance96
        Me.butBrowseForMatch.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Borderless
        Me.ConfigSettingsManager1.SetControlGroup(Me.butBrowseForMatch, "")
        Me.butBrowseForMatch.Enabled = False
        Appearance97.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Appearance97.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance97.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butBrowseForMatch.HotTrackAppearance = Appearance97
        Me.ConfigSettingsManager1.SetKey(Me.butBrowseForMatch, "")
        Me.butBrowseForMatch.Location = New System.Drawing.Point(576, 367)
        Me.butBrowseForMatch.Name = "butBrowseForMatch"
        Appearance98.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance98.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Appearance98.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butBrowseForMatch.PressedAppearance = Appearance98
        Me.ConfigSettingsManager1.SetPropertyNames(Me.butBrowseForMatch, Nothing)
        Me.butBrowseForMatch.ShowFocusRect = False
        Me.butBrowseForMatch.ShowOutline = False
        Me.butBrowseForMatch.Size = New System.Drawing.Size(110, 26)
        Me.butBrowseForMatch.TabIndex = 8
        Me.butBrowseForMatch.Text = "Browse for match"
        UltraToolTipInfo24.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        UltraToolTipInfo24.ToolTipText = "Use the browse for match button to manually match a recipient to an existing win" & _
            "dows account in the target domain"
        UltraToolTipInfo24.ToolTipTitle = "Browse for match"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.butBrowseForMatch, UltraToolTipInfo24)
        Me.butBrowseForMatch.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.butBrowseForMatch.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'butRemoveSelectedFromMigration
        '
        Me.butRemoveSelectedFromMigration.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance99.AlphaLevel = CType(56, Short)
        Appearance99.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance99.FontData.BoldAsString = "False"
        Appearance99.FontData.UnderlineAsString = "True"
        Appearance99.ForeColor = System.Drawing.Color.Black
        Appearance99.ForegroundAlpha = Infragistics.Win.Alpha.Transparent
        Appearance99.Image = My.Resources.Resources.removefolericon
        Appearance99.ImageAlpha = Infragistics.Win.Alpha.Transparent
        Appearance99.ImageHAlign = Infragistics.Win.HAlign.Right
        Appearance99.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance99.TextHAlignAsString = "Center"
        Me.butRemoveSelectedFromMigration.Appearance = Appearance99
        Me.butRemoveSelectedFromMigration.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Borderless
        Me.ConfigSettingsManager1.SetControlGroup(Me.butRemoveSelectedFromMigration, "")
        Me.butRemoveSelectedFromMigration.Enabled = False
        Appearance100.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Appearance100.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance100.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butRemoveSelectedFromMigration.HotTrackAppearance = Appearance100
        Me.ConfigSettingsManager1.SetKey(Me.butRemoveSelectedFromMigration, "")
        Me.butRemoveSelectedFromMigration.Location = New System.Drawing.Point(434, 367)
        Me.butRemoveSelectedFromMigration.Name = "butRemoveSelectedFromMigration"
        Appearance101.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance101.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Appearance101.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butRemoveSelectedFromMigration.PressedAppearance = Appearance101
        Me.ConfigSettingsManager1.SetPropertyNames(Me.butRemoveSelectedFromMigration, Nothing)
        Me.butRemoveSelectedFromMigration.ShowFocusRect = False
        Me.butRemoveSelectedFromMigration.ShowOutline = False
        Me.butRemoveSelectedFromMigration.Size = New System.Drawing.Size(62, 26)
        Me.butRemoveSelectedFromMigration.TabIndex = 6
        Me.butRemoveSelectedFromMigration.Text = "Remove"
        UltraToolTipInfo25.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        UltraToolTipInfo25.ToolTipText = "Use the Remove from migration button to remove one or more selected recipients fr" & _
            "om the migration"
        UltraToolTipInfo25.ToolTipTitle = "Remove from migration"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.butRemoveSelectedFromMigration, UltraToolTipInfo25)
        Me.butRemoveSelectedFromMigration.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.butRemoveSelectedFromMigration.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'lstvUnmatchedRecipients
        '
        Me.lstvUnmatchedRecipients.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.ConfigSettingsManager1.SetControlGroup(Me.lstvUnmatchedRecipients, "FrmMig")
        Me.lstvUnmatchedRecipients.Dock = System.Windows.Forms.DockStyle.Top
        Me.ConfigSettingsManager1.SetEnabled(Me.lstvUnmatchedRecipients, True)
        Me.lstvUnmatchedRecipients.ItemSettings.HideSelection = False
        Me.ConfigSettingsManager1.SetKey(Me.lstvUnmatchedRecipients, "")
        Me.lstvUnmatchedRecipients.Location = New System.Drawing.Point(0, 0)
        Appearance102.BackGradientStyle = Infragistics.Win.GradientStyle.None
        Me.lstvUnmatchedRecipients.MainColumn.HeaderAppearance = Appearance102
        Appearance103.Image = My.Resources.Resources.UserIcon
        Me.lstvUnmatchedRecipients.MainColumn.ItemAppearance = Appearance103
        Me.lstvUnmatchedRecipients.MainColumn.Key = "DisplayName"
        Me.lstvUnmatchedRecipients.MainColumn.ShowSortIndicators = Infragistics.Win.DefaultableBoolean.[True]
        Me.lstvUnmatchedRecipients.MainColumn.Sorting = Infragistics.Win.UltraWinListView.Sorting.Ascending
        Me.lstvUnmatchedRecipients.MainColumn.Text = "Display Name"
        Me.lstvUnmatchedRecipients.MainColumn.VisiblePositionInDetailsView = 0
        Me.lstvUnmatchedRecipients.Name = "lstvUnmatchedRecipients"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lstvUnmatchedRecipients, New String() {"items + Text"})
        Me.lstvUnmatchedRecipients.Size = New System.Drawing.Size(689, 361)
        UltraListViewSubItemColumn15.Key = "HomeServer"
        UltraListViewSubItemColumn15.Text = "Home server"
        UltraListViewSubItemColumn15.VisiblePositionInDetailsView = 3
        UltraListViewSubItemColumn16.Key = "DN"
        UltraListViewSubItemColumn16.Text = "DN"
        UltraListViewSubItemColumn16.VisiblePositionInDetailsView = 9
        UltraListViewSubItemColumn17.Key = "FirstName"
        UltraListViewSubItemColumn17.Text = "First Name"
        UltraListViewSubItemColumn17.VisiblePositionInDetailsView = 1
        UltraListViewSubItemColumn18.Key = "LastName"
        UltraListViewSubItemColumn18.Text = "Last Name"
        UltraListViewSubItemColumn18.VisiblePositionInDetailsView = 2
        UltraListViewSubItemColumn19.Key = "Department"
        UltraListViewSubItemColumn19.Text = "Department"
        UltraListViewSubItemColumn19.VisiblePositionInDetailsView = 6
        UltraListViewSubItemColumn20.Key = "Manager"
        UltraListViewSubItemColumn20.Text = "Manager"
        UltraListViewSubItemColumn20.VisiblePositionInDetailsView = 7
        UltraListViewSubItemColumn21.Key = "Office"
        UltraListViewSubItemColumn21.Text = "Office"
        UltraListViewSubItemColumn21.VisiblePositionInDetailsView = 8
        UltraListViewSubItemColumn22.Key = "HasDelegates"
        UltraListViewSubItemColumn22.Text = "Has Delegates"
        UltraListViewSubItemColumn22.VisiblePositionInDetailsView = 4
        Me.lstvUnmatchedRecipients.SubItemColumns.AddRange(New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn() {UltraListViewSubItemColumn15, UltraListViewSubItemColumn16, UltraListViewSubItemColumn17, UltraListViewSubItemColumn18, UltraListViewSubItemColumn19, UltraListViewSubItemColumn20, UltraListViewSubItemColumn21, UltraListViewSubItemColumn22})
        Me.lstvUnmatchedRecipients.TabIndex = 0
        Me.lstvUnmatchedRecipients.Text = "UltraListView1"
        Me.lstvUnmatchedRecipients.View = Infragistics.Win.UltraWinListView.UltraListViewStyle.Details
        Me.lstvUnmatchedRecipients.ViewSettingsDetails.FullRowSelect = True
        '
        'btnFindMatch
        '
        Me.btnFindMatch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance104.AlphaLevel = CType(56, Short)
        Appearance104.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance104.FontData.BoldAsString = "False"
        Appearance104.FontData.UnderlineAsString = "True"
        Appearance104.ForeColor = System.Drawing.Color.Black
        Appearance104.ForegroundAlpha = Infragistics.Win.Alpha.Transparent
        Appearance104.Image = My.Resources.Resources.Browse_button
        Appearance104.ImageAlpha = Infragistics.Win.Alpha.Transparent
        Appearance104.ImageHAlign = Infragistics.Win.HAlign.Right
        Appearance104.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance104.TextHAlignAsString = "Center"
        Me.btnFindMatch.Appearance = Appearance104
        Me.btnFindMatch.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Borderless
        Me.ConfigSettingsManager1.SetControlGroup(Me.btnFindMatch, "")
        Me.btnFindMatch.Enabled = False
        Appearance105.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Appearance105.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance105.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.btnFindMatch.HotTrackAppearance = Appearance105
        Me.ConfigSettingsManager1.SetKey(Me.btnFindMatch, "")
        Me.btnFindMatch.Location = New System.Drawing.Point(498, 367)
        Me.btnFindMatch.Name = "btnFindMatch"
    End Sub

End Class
