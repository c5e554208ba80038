Partial Class FormMigrationLight
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart10()
        Dim UltraToolTipInfo66 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Use this button to remove one or more selected recipients from the selection", Infragistics.Win.ToolTipImage.Info, "Remove selected recipients", Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance109 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance110 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance111 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance112 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ColumnHeader7 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("HomeServer")
        Dim ColumnHeader8 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("DN")
        Dim ColumnHeader9 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("FirstName")
        Dim ColumnHeader10 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("LastName")
        Dim ColumnHeader11 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("Department")
        Dim ColumnHeader12 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("Manager")
        Dim ColumnHeader13 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("Office")
        Dim ColumnHeader14 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("HasDelegates")
        Dim ColumnHeader15 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("mbsize")
        Dim ColumnHeader16 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("ISVIP")
        Dim ColumnHeader17 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("SourceDB")
        Dim Appearance113 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraToolTipInfo67 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Displays the number of recipients selected for migration in the view", Infragistics.Win.ToolTipImage.Info, "Recipient count", Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance114 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance115 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance116 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraToolTipInfo68 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Use this button to import selections from a saved Ellerix recipient selection package", Infragistics.Win.ToolTipImage.Info, "Load recipients", Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance117 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance118 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance119 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraToolTipInfo69 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Use this button to browse for source recipients to migrate", Infragistics.Win.ToolTipImage.Info, "Browse for recipients", Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance120 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance121 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance122 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraToolTipInfo70 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Use this button to batch select recipients for migration from a file", Infragistics.Win.ToolTipImage.Info, "Import from TAB delimited file", Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance123 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance124 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance125 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraToolTipInfo71 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Use this button to generate a report of the selected recipients in the view", Infragistics.Win.ToolTipImage.Info, "Recipient report", Infragistics.Win.DefaultableBoolean.[Default])
        Dim ValueListItem37 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem38 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem39 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem40 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem41 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem42 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem43 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem44 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem45 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim UltraToolTipInfo72 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("This will group the selections by the selected column", Infragistics.Win.ToolTipImage.Info, "Group selections by", Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance126 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance127 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance128 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraToolTipInfo73 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Select recipients from the password list", Infragistics.Win.ToolTipImage.Info, "Select recipients", Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance129 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance130 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance131 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraToolTipInfo74 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Use this button to browse for source recipients to migrate", Infragistics.Win.ToolTipImage.Info, "Browse for recipients", Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance132 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance133 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance134 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ValueListItem46 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem47 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem48 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem49 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem50 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem51 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem52 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem53 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem54 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem55 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem56 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem57 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem58 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem59 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem60 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem61 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem62 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem63 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim Appearance135 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance136 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance137 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraTab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim Appearance138 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraTab2 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim Appearance139 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance140 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance141 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        UltraToolTipInfo66.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        UltraToolTipInfo66.ToolTipText = "Use this button to remove one or more selected recipients from the selection"
        UltraToolTipInfo66.ToolTipTitle = "Remove selected recipients"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.butRemoveSelected, UltraToolTipInfo66)
        Me.butRemoveSelected.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.butRemoveSelected.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Appearance109.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Stretched
        Me.lstvSourceSelectionsLV.Appearance = Appearance109
        Me.lstvSourceSelectionsLV.BorderStyle = Infragistics.Win.UIElementBorderStyle.Etched
        Me.ConfigSettingsManager1.SetControlGroup(Me.lstvSourceSelectionsLV, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.lstvSourceSelectionsLV, True)
        Appearance110.Image = My.Resources.Resources.Right_Arrow_blue
        Me.lstvSourceSelectionsLV.GroupAppearance = Appearance110
        Me.lstvSourceSelectionsLV.ItemSettings.AllowEdit = Infragistics.Win.DefaultableBoolean.[False]
        Me.lstvSourceSelectionsLV.ItemSettings.HideSelection = False
        Me.ConfigSettingsManager1.SetKey(Me.lstvSourceSelectionsLV, "")
        Me.lstvSourceSelectionsLV.Location = New System.Drawing.Point(1, 32)
        Me.lstvSourceSelectionsLV.MainColumn.AllowSorting = Infragistics.Win.DefaultableBoolean.[True]
        Appearance111.BackGradientStyle = Infragistics.Win.GradientStyle.None
        Me.lstvSourceSelectionsLV.MainColumn.HeaderAppearance = Appearance111
        Appearance112.Image = My.Resources.Resources.Mail_queue
        Me.lstvSourceSelectionsLV.MainColumn.ItemAppearance = Appearance112
        Me.lstvSourceSelectionsLV.MainColumn.ShowSortIndicators = Infragistics.Win.DefaultableBoolean.[True]
        Me.lstvSourceSelectionsLV.MainColumn.Sorting = Infragistics.Win.UltraWinListView.Sorting.Ascending
        Me.lstvSourceSelectionsLV.MainColumn.Text = "Display Name"
        Me.lstvSourceSelectionsLV.MainColumn.VisiblePositionInDetailsView = 0
        Me.lstvSourceSelectionsLV.Name = "lstvSourceSelectionsLV"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lstvSourceSelectionsLV, New String() {"items + Text"})
        Me.lstvSourceSelectionsLV.Size = New System.Drawing.Size(693, 339)
        ColumnHeader7.Key = "HomeServer"
        ColumnHeader7.Text = "Home server"
        ColumnHeader7.VisiblePositionInDetailsView = 4
        ColumnHeader8.Key = "DN"
        ColumnHeader8.Text = "DN"
        ColumnHeader8.VisiblePositionInDetailsView = 10
        ColumnHeader9.Key = "FirstName"
        ColumnHeader9.Text = "First Name"
        ColumnHeader9.VisiblePositionInDetailsView = 2
        ColumnHeader10.Key = "LastName"
        ColumnHeader10.Text = "Last Name"
        ColumnHeader10.VisiblePositionInDetailsView = 3
        ColumnHeader11.Key = "Department"
        ColumnHeader11.Text = "Department"
        ColumnHeader11.VisiblePositionInDetailsView = 7
        ColumnHeader12.Key = "Manager"
        ColumnHeader12.Text = "Manager"
        ColumnHeader12.VisiblePositionInDetailsView = 8
        ColumnHeader13.Key = "Office"
        ColumnHeader13.Text = "Office"
        ColumnHeader13.VisiblePositionInDetailsView = 9
        ColumnHeader14.Key = "HasDelegates"
        ColumnHeader14.Text = "Has Delegates"
        ColumnHeader14.VisiblePositionInDetailsView = 6
        ColumnHeader15.DataType = GetType(Long)
        ColumnHeader15.Key = "mbsize"
        ColumnHeader15.Text = "Mailbox Size (MB)"
        ColumnHeader15.VisiblePositionInDetailsView = 11
        ColumnHeader16.DataType = GetType(Boolean)
        ColumnHeader16.Key = "ISVIP"
        ColumnHeader16.Text = "Is VIP user"
        ColumnHeader16.VisiblePositionInDetailsView = 1
        ColumnHeader16.Width = 70
        ColumnHeader17.Key = "SourceDB"
        ColumnHeader17.Text = "Source Database"
        ColumnHeader17.VisiblePositionInDetailsView = 5
        Me.lstvSourceSelectionsLV.SubItemColumns.AddRange(New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn() {ColumnHeader7, ColumnHeader8, ColumnHeader9, ColumnHeader10, ColumnHeader11, ColumnHeader12, ColumnHeader13, ColumnHeader14, ColumnHeader15, ColumnHeader16, ColumnHeader17})
        Me.lstvSourceSelectionsLV.TabIndex = 2
        Me.lstvSourceSelectionsLV.Text = "UltraListView1"
        Me.lstvSourceSelectionsLV.View = Infragistics.Win.UltraWinListView.UltraListViewStyle.Details
        Me.lstvSourceSelectionsLV.ViewSettingsDetails.FullRowSelect = True
        Appearance113.BackColor = System.Drawing.Color.Transparent
        Appearance113.FontData.BoldAsString = "True"
        Appearance113.Image = My.Resources.Resources.SelectedIconSmall
        Appearance113.ImageHAlign = Infragistics.Win.HAlign.Left
        Appearance113.TextHAlignAsString = "Left"
        Appearance113.TextVAlignAsString = "Middle"
        Me.lblRecipisSelectedforMig.Appearance = Appearance113
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblRecipisSelectedforMig, "")
        Me.ConfigSettingsManager1.SetKey(Me.lblRecipisSelectedforMig, "")
        Me.lblRecipisSelectedforMig.Location = New System.Drawing.Point(314, 3)
        Me.lblRecipisSelectedforMig.Name = "lblRecipisSelectedforMig"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblRecipisSelectedforMig, Nothing)
        Me.lblRecipisSelectedforMig.Size = New System.Drawing.Size(323, 22)
        Me.lblRecipisSelectedforMig.TabIndex = 1
        Me.lblRecipisSelectedforMig.Text = "0 selected for migration"
        Me.lblRecipisSelectedforMig.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        UltraToolTipInfo67.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        UltraToolTipInfo67.ToolTipText = "Displays the number of recipients selected for migration in the view"
        UltraToolTipInfo67.ToolTipTitle = "Recipient count"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.lblRecipisSelectedforMig, UltraToolTipInfo67)
        Me.butLoadSourceObjectsFromSavedSelections.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance114.AlphaLevel = CType(56, Short)
        Appearance114.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance114.FontData.BoldAsString = "False"
        Appearance114.FontData.UnderlineAsString = "True"
        Appearance114.ForeColor = System.Drawing.Color.Black
        Appearance114.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        Appearance114.Image = My.Resources.Resources.exportrecips
        Appearance114.ImageAlpha = Infragistics.Win.Alpha.Opaque
        Appearance114.ImageHAlign = Infragistics.Win.HAlign.Left
        Appearance114.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance114.TextHAlignAsString = "Center"
        Me.butLoadSourceObjectsFromSavedSelections.Appearance = Appearance114
        Me.butLoadSourceObjectsFromSavedSelections.ButtonStyle = Infragistics.Win.UIElementButtonStyle.ButtonSoft
        Me.ConfigSettingsManager1.SetControlGroup(Me.butLoadSourceObjectsFromSavedSelections, "")
        Appearance115.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Appearance115.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance115.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butLoadSourceObjectsFromSavedSelections.HotTrackAppearance = Appearance115
        Me.ConfigSettingsManager1.SetKey(Me.butLoadSourceObjectsFromSavedSelections, "")
        Me.butLoadSourceObjectsFromSavedSelections.Location = New System.Drawing.Point(160, 377)
        Me.butLoadSourceObjectsFromSavedSelections.Margin = New System.Windows.Forms.Padding(1)
        Me.butLoadSourceObjectsFromSavedSelections.Name = "butLoadSourceObjectsFromSavedSelections"
        Appearance116.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance116.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Appearance116.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butLoadSourceObjectsFromSavedSelections.PressedAppearance = Appearance116
        Me.ConfigSettingsManager1.SetPropertyNames(Me.butLoadSourceObjectsFromSavedSelections, Nothing)
        Me.butLoadSourceObjectsFromSavedSelections.ShowFocusRect = False
        Me.butLoadSourceObjectsFromSavedSelections.ShowOutline = False
        Me.butLoadSourceObjectsFromSavedSelections.Size = New System.Drawing.Size(109, 26)
        Me.butLoadSourceObjectsFromSavedSelections.TabIndex = 6
        Me.butLoadSourceObjectsFromSavedSelections.Text = "Load Selections"
        UltraToolTipInfo68.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        UltraToolTipInfo68.ToolTipText = "Use this button to import selections from a saved Ellerix recipient selection p" &
    "ackage"
        UltraToolTipInfo68.ToolTipTitle = "Load recipients"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.butLoadSourceObjectsFromSavedSelections, UltraToolTipInfo68)
        Me.butLoadSourceObjectsFromSavedSelections.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.butLoadSourceObjectsFromSavedSelections.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.butBrowseForSourceObjects.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance117.AlphaLevel = CType(56, Short)
        Appearance117.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance117.FontData.BoldAsString = "False"
        Appearance117.FontData.UnderlineAsString = "True"
        Appearance117.ForeColor = System.Drawing.Color.Black
        Appearance117.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        Appearance117.Image = My.Resources.Resources.browse
        Appearance117.ImageAlpha = Infragistics.Win.Alpha.Opaque
        Appearance117.ImageHAlign = Infragistics.Win.HAlign.Right
        Appearance117.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance117.TextHAlignAsString = "Center"
        Me.butBrowseForSourceObjects.Appearance = Appearance117
        Me.butBrowseForSourceObjects.ButtonStyle = Infragistics.Win.UIElementButtonStyle.ButtonSoft
        Me.ConfigSettingsManager1.SetControlGroup(Me.butBrowseForSourceObjects, "")
        Appearance118.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Appearance118.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance118.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butBrowseForSourceObjects.HotTrackAppearance = Appearance118
        Me.ConfigSettingsManager1.SetKey(Me.butBrowseForSourceObjects, "")
        Me.butBrowseForSourceObjects.Location = New System.Drawing.Point(598, 377)
        Me.butBrowseForSourceObjects.Margin = New System.Windows.Forms.Padding(1)
        Me.butBrowseForSourceObjects.Name = "butBrowseForSourceObjects"
        Appearance119.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance119.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Appearance119.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butBrowseForSourceObjects.PressedAppearance = Appearance119
        Me.ConfigSettingsManager1.SetPropertyNames(Me.butBrowseForSourceObjects, Nothing)
        Me.butBrowseForSourceObjects.ShowFocusRect = False
        Me.butBrowseForSourceObjects.ShowOutline = False
        Me.butBrowseForSourceObjects.Size = New System.Drawing.Size(85, 26)
        Me.butBrowseForSourceObjects.TabIndex = 13
        Me.butBrowseForSourceObjects.Text = "Browse AD"
        UltraToolTipInfo69.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        UltraToolTipInfo69.ToolTipText = "Use this button to browse for source recipients to migrate"
        UltraToolTipInfo69.ToolTipTitle = "Browse for recipients"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.butBrowseForSourceObjects, UltraToolTipInfo69)
        Me.butBrowseForSourceObjects.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.butBrowseForSourceObjects.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.butImportSourceObjectsFromCVS.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance120.AlphaLevel = CType(56, Short)
        Appearance120.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance120.FontData.BoldAsString = "False"
        Appearance120.FontData.UnderlineAsString = "True"
        Appearance120.ForeColor = System.Drawing.Color.Black
        Appearance120.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        Appearance120.Image = My.Resources.Resources.import_selections_from_file
        Appearance120.ImageAlpha = Infragistics.Win.Alpha.Opaque
        Appearance120.ImageHAlign = Infragistics.Win.HAlign.Right
        Appearance120.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance120.TextHAlignAsString = "Center"
        Me.butImportSourceObjectsFromCVS.Appearance = Appearance120
        Me.butImportSourceObjectsFromCVS.ButtonStyle = Infragistics.Win.UIElementButtonStyle.ButtonSoft
        Me.ConfigSettingsManager1.SetControlGroup(Me.butImportSourceObjectsFromCVS, "")
        Appearance121.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Appearance121.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance121.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butImportSourceObjectsFromCVS.HotTrackAppearance = Appearance121
        Me.ConfigSettingsManager1.SetKey(Me.butImportSourceObjectsFromCVS, "")
        Me.butImportSourceObjectsFromCVS.Location = New System.Drawing.Point(458, 377)
        Me.butImportSourceObjectsFromCVS.Margin = New System.Windows.Forms.Padding(1)
        Me.butImportSourceObjectsFromCVS.Name = "butImportSourceObjectsFromCVS"
        Appearance122.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance122.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Appearance122.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butImportSourceObjectsFromCVS.PressedAppearance = Appearance122
        Me.ConfigSettingsManager1.SetPropertyNames(Me.butImportSourceObjectsFromCVS, Nothing)
        Me.butImportSourceObjectsFromCVS.ShowFocusRect = False
        Me.butImportSourceObjectsFromCVS.ShowOutline = False
        Me.butImportSourceObjectsFromCVS.Size = New System.Drawing.Size(65, 26)
        Me.butImportSourceObjectsFromCVS.TabIndex = 9
        Me.butImportSourceObjectsFromCVS.Text = "Import"
        UltraToolTipInfo70.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        UltraToolTipInfo70.ToolTipText = "Use this button to batch select recipients for migration from a file"
        UltraToolTipInfo70.ToolTipTitle = "Import from TAB delimited file"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.butImportSourceObjectsFromCVS, UltraToolTipInfo70)
        Me.butImportSourceObjectsFromCVS.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.butImportSourceObjectsFromCVS.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.butImportSourceObjectsFromCVS.Visible = False
        Me.butReportSourceObjects.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance123.AlphaLevel = CType(56, Short)
        Appearance123.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance123.FontData.BoldAsString = "False"
        Appearance123.FontData.UnderlineAsString = "True"
        Appearance123.ForeColor = System.Drawing.Color.Black
        Appearance123.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        Appearance123.Image = My.Resources.Resources.report_button_small
        Appearance123.ImageAlpha = Infragistics.Win.Alpha.Opaque
        Appearance123.ImageHAlign = Infragistics.Win.HAlign.Right
        Appearance123.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance123.TextHAlignAsString = "Center"
        Me.butReportSourceObjects.Appearance = Appearance123
        Me.butReportSourceObjects.ButtonStyle = Infragistics.Win.UIElementButtonStyle.ButtonSoft
        Me.ConfigSettingsManager1.SetControlGroup(Me.butReportSourceObjects, "")
        Me.butReportSourceObjects.Enabled = False
        Appearance124.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Appearance124.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance124.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butReportSourceObjects.HotTrackAppearance = Appearance124
        Me.ConfigSettingsManager1.SetKey(Me.butReportSourceObjects, "")
        Me.butReportSourceObjects.Location = New System.Drawing.Point(392, 377)
        Me.butReportSourceObjects.Margin = New System.Windows.Forms.Padding(1)
        Me.butReportSourceObjects.Name = "butReportSourceObjects"
        Appearance125.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance125.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Appearance125.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butReportSourceObjects.PressedAppearance = Appearance125
        Me.ConfigSettingsManager1.SetPropertyNames(Me.butReportSourceObjects, Nothing)
        Me.butReportSourceObjects.ShowFocusRect = False
        Me.butReportSourceObjects.ShowOutline = False
        Me.butReportSourceObjects.Size = New System.Drawing.Size(64, 26)
        Me.butReportSourceObjects.TabIndex = 8
        Me.butReportSourceObjects.Text = "Report"
        UltraToolTipInfo71.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        UltraToolTipInfo71.ToolTipText = "Use this button to generate a report of the selected recipients in the view"
        UltraToolTipInfo71.ToolTipTitle = "Recipient report"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.butReportSourceObjects, UltraToolTipInfo71)
        Me.butReportSourceObjects.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.butReportSourceObjects.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.cboGroupRecipSelectionsBy.BorderStyle = Infragistics.Win.UIElementBorderStyle.InsetSoft
        Me.ConfigSettingsManager1.SetControlGroup(Me.cboGroupRecipSelectionsBy, "FrmMig")
        Me.cboGroupRecipSelectionsBy.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown
        Me.ConfigSettingsManager1.SetEnabled(Me.cboGroupRecipSelectionsBy, True)
        ValueListItem37.DataValue = "NoGrouping"
        ValueListItem37.DisplayText = "No Grouping"
        ValueListItem38.DataValue = "DisplayName"
        ValueListItem38.DisplayText = "Display Name"
        ValueListItem39.DataValue = "FirstName"
        ValueListItem39.DisplayText = "First Name"
        ValueListItem40.DataValue = "LastName"
        ValueListItem40.DisplayText = "Last Name"
        ValueListItem41.DataValue = "HomeServer"
        ValueListItem41.DisplayText = "Home Server"
        ValueListItem42.DataValue = "HasDelegates"
        ValueListItem42.DisplayText = "Has delegates"
        ValueListItem43.DataValue = "Department"
        ValueListItem43.DisplayText = "Department"
        ValueListItem44.DataValue = "Manager"
        ValueListItem44.DisplayText = "Manager"
        ValueListItem45.DataValue = "Office"
        ValueListItem45.DisplayText = "Office"
        Me.cboGroupRecipSelectionsBy.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem37, ValueListItem38, ValueListItem39, ValueListItem40, ValueListItem41, ValueListItem42, ValueListItem43, ValueListItem44, ValueListItem45})
        Me.ConfigSettingsManager1.SetKey(Me.cboGroupRecipSelectionsBy, "")
        Me.cboGroupRecipSelectionsBy.Location = New System.Drawing.Point(1, 5)
        Me.cboGroupRecipSelectionsBy.Name = "cboGroupRecipSelectionsBy"
        Me.cboGroupRecipSelectionsBy.NullText = "Group selections by"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.cboGroupRecipSelectionsBy, New String() {"Text"})
        Me.cboGroupRecipSelectionsBy.Size = New System.Drawing.Size(248, 20)
        Me.cboGroupRecipSelectionsBy.TabIndex = 0
        UltraToolTipInfo72.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        UltraToolTipInfo72.ToolTipText = "This will group the selections by the selected column"
        UltraToolTipInfo72.ToolTipTitle = "Group selections by"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.cboGroupRecipSelectionsBy, UltraToolTipInfo72)
        Me.btnPickFromPasswordList.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance126.AlphaLevel = CType(56, Short)
        Appearance126.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance126.FontData.BoldAsString = "False"
        Appearance126.FontData.UnderlineAsString = "True"
        Appearance126.ForeColor = System.Drawing.Color.Black
        Appearance126.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        Appearance126.Image = My.Resources.Resources.browse
        Appearance126.ImageAlpha = Infragistics.Win.Alpha.Opaque
        Appearance126.ImageHAlign = Infragistics.Win.HAlign.Right
        Appearance126.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance126.TextHAlignAsString = "Center"
        Me.btnPickFromPasswordList.Appearance = Appearance126
        Me.btnPickFromPasswordList.ButtonStyle = Infragistics.Win.UIElementButtonStyle.ButtonSoft
        Me.ConfigSettingsManager1.SetControlGroup(Me.btnPickFromPasswordList, "")
        Appearance127.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Appearance127.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance127.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.btnPickFromPasswordList.HotTrackAppearance = Appearance127
        Me.ConfigSettingsManager1.SetKey(Me.btnPickFromPasswordList, "")
        Me.btnPickFromPasswordList.Location = New System.Drawing.Point(533, 377)
        Me.btnPickFromPasswordList.Margin = New System.Windows.Forms.Padding(1)
        Me.btnPickFromPasswordList.Name = "btnPickFromPasswordList"
        Appearance128.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance128.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Appearance128.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.btnPickFromPasswordList.PressedAppearance = Appearance128
        Me.ConfigSettingsManager1.SetPropertyNames(Me.btnPickFromPasswordList, Nothing)
        Me.btnPickFromPasswordList.ShowFocusRect = False
        Me.btnPickFromPasswordList.ShowOutline = False
        Me.btnPickFromPasswordList.Size = New System.Drawing.Size(150, 26)
        Me.btnPickFromPasswordList.TabIndex = 11
        Me.btnPickFromPasswordList.Text = "Pick from Password List"
        UltraToolTipInfo73.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        UltraToolTipInfo73.ToolTipText = "Select recipients from the password list"
        UltraToolTipInfo73.ToolTipTitle = "Select recipients"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.btnPickFromPasswordList, UltraToolTipInfo73)
        Me.btnPickFromPasswordList.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.btnPickFromPasswordList.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.btnPickFromPasswordList.Visible = False
        Me.btnPickSourceFromAB.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance129.AlphaLevel = CType(56, Short)
        Appearance129.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance129.FontData.BoldAsString = "False"
        Appearance129.FontData.UnderlineAsString = "True"
        Appearance129.ForeColor = System.Drawing.Color.Black
        Appearance129.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        Appearance129.Image = My.Resources.Resources.browse
        Appearance129.ImageAlpha = Infragistics.Win.Alpha.Opaque
        Appearance129.ImageHAlign = Infragistics.Win.HAlign.Right
        Appearance129.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance129.TextHAlignAsString = "Center"
        Me.btnPickSourceFromAB.Appearance = Appearance129
        Me.btnPickSourceFromAB.ButtonStyle = Infragistics.Win.UIElementButtonStyle.ButtonSoft
        Me.ConfigSettingsManager1.SetControlGroup(Me.btnPickSourceFromAB, "")
        Appearance130.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Appearance130.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance130.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.btnPickSourceFromAB.HotTrackAppearance = Appearance130
        Me.ConfigSettingsManager1.SetKey(Me.btnPickSourceFromAB, "")
        Me.btnPickSourceFromAB.Location = New System.Drawing.Point(533, 377)
        Me.btnPickSourceFromAB.Margin = New System.Windows.Forms.Padding(1)
        Me.btnPickSourceFromAB.Name = "btnPickSourceFromAB"
        Appearance131.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance131.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Appearance131.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.btnPickSourceFromAB.PressedAppearance = Appearance131
        Me.ConfigSettingsManager1.SetPropertyNames(Me.btnPickSourceFromAB, Nothing)
        Me.btnPickSourceFromAB.ShowFocusRect = False
        Me.btnPickSourceFromAB.ShowOutline = False
        Me.btnPickSourceFromAB.Size = New System.Drawing.Size(150, 26)
        Me.btnPickSourceFromAB.TabIndex = 12
        Me.btnPickSourceFromAB.Text = "Pick from Address Book"
        UltraToolTipInfo74.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        UltraToolTipInfo74.ToolTipText = "Use this button to browse for source recipients to migrate"
        UltraToolTipInfo74.ToolTipTitle = "Browse for recipients"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.btnPickSourceFromAB, UltraToolTipInfo74)
        Me.btnPickSourceFromAB.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.btnPickSourceFromAB.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.btnPickSourceFromAB.Visible = False
        Appearance132.FontData.Name = "Segoe UI"
        Appearance132.ForeColor = System.Drawing.Color.Black
        Appearance132.TextVAlignAsString = "Bottom"
        Me.UltraLabel46.Appearance = Appearance132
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
        Appearance133.FontData.Name = "Segoe UI"
        Appearance133.ForeColor = System.Drawing.Color.FromArgb(CType(CType(8, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Appearance133.TextVAlignAsString = "Bottom"
        Me.UltraLabel47.Appearance = Appearance133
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
        Me.pageTargetMatching.Location = New System.Drawing.Point(3, 0)
        Me.pageTargetMatching.Name = "pageTargetMatching"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.pageTargetMatching, Nothing)
        Me.pageTargetMatching.Size = New System.Drawing.Size(712, 519)
        Me.pageTargetMatching.Tag = "5"
        Appearance134.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblcustommatchenabled.Appearance = Appearance134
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
        Me.cboUnmatched.BorderStyle = Infragistics.Win.UIElementBorderStyle.InsetSoft
        Me.ConfigSettingsManager1.SetControlGroup(Me.cboUnmatched, "FrmMig")
        Me.cboUnmatched.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown
        Me.ConfigSettingsManager1.SetEnabled(Me.cboUnmatched, True)
        ValueListItem46.DataValue = "NoGrouping"
        ValueListItem46.DisplayText = "No Grouping"
        ValueListItem47.DataValue = "DisplayName"
        ValueListItem47.DisplayText = "Display Name"
        ValueListItem48.DataValue = "FirstName"
        ValueListItem48.DisplayText = "First Name"
        ValueListItem49.DataValue = "LastName"
        ValueListItem49.DisplayText = "Last Name"
        ValueListItem50.DataValue = "HomeServer"
        ValueListItem50.DisplayText = "Home Server"
        ValueListItem51.DataValue = "HasDelegates"
        ValueListItem51.DisplayText = "Has delegates"
        ValueListItem52.DataValue = "Department"
        ValueListItem52.DisplayText = "Department"
        ValueListItem53.DataValue = "Manager"
        ValueListItem53.DisplayText = "Manager"
        ValueListItem54.DataValue = "Office"
        ValueListItem54.DisplayText = "Office"
        Me.cboUnmatched.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem46, ValueListItem47, ValueListItem48, ValueListItem49, ValueListItem50, ValueListItem51, ValueListItem52, ValueListItem53, ValueListItem54})
        Me.ConfigSettingsManager1.SetKey(Me.cboUnmatched, "")
        Me.cboUnmatched.Location = New System.Drawing.Point(360, 53)
        Me.cboUnmatched.Name = "cboUnmatched"
        Me.cboUnmatched.NullText = "Group selections by"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.cboUnmatched, New String() {"Text"})
        Me.cboUnmatched.Size = New System.Drawing.Size(218, 20)
        Me.cboUnmatched.TabIndex = 3
        Me.cboMatching.BorderStyle = Infragistics.Win.UIElementBorderStyle.InsetSoft
        Me.ConfigSettingsManager1.SetControlGroup(Me.cboMatching, "FrmMig")
        Me.cboMatching.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown
        Me.ConfigSettingsManager1.SetEnabled(Me.cboMatching, True)
        ValueListItem55.DataValue = "NoGrouping"
        ValueListItem55.DisplayText = "No Grouping"
        ValueListItem56.DataValue = "DisplayName"
        ValueListItem56.DisplayText = "Display Name"
        ValueListItem57.DataValue = "SourceServer"
        ValueListItem57.DisplayText = "Source Server"
        ValueListItem58.DataValue = "TargetDisplayName"
        ValueListItem58.DisplayText = "Target Display Name"
        ValueListItem59.DataValue = "TargetSamAccount"
        ValueListItem59.DisplayText = "Target SamAccount"
        ValueListItem60.DataValue = "IsTargetMailEnabled"
        ValueListItem60.DisplayText = "Is Target Mail Enabled"
        ValueListItem61.DataValue = "TargetDN"
        ValueListItem61.DisplayText = "Target DN"
        ValueListItem62.DataValue = "TargetContainer"
        ValueListItem62.DisplayText = "Target Container"
        ValueListItem63.DataValue = "TargetUPN"
        ValueListItem63.DisplayText = "Target UPN"
        Me.cboMatching.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem55, ValueListItem56, ValueListItem57, ValueListItem58, ValueListItem59, ValueListItem60, ValueListItem61, ValueListItem62, ValueListItem63})
        Me.ConfigSettingsManager1.SetKey(Me.cboMatching, "")
        Me.cboMatching.Location = New System.Drawing.Point(361, 53)
        Me.cboMatching.Name = "cboMatching"
        Me.cboMatching.NullText = "Group selections by"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.cboMatching, New String() {"Text"})
        Me.cboMatching.Size = New System.Drawing.Size(200, 20)
        Me.cboMatching.TabIndex = 4
        Appearance135.BackColor = System.Drawing.Color.White
        Appearance135.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(212, Byte), Integer), CType(CType(248, Byte), Integer))
        Appearance135.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance135.BackGradientStyle = Infragistics.Win.GradientStyle.GlassTop37
        Me.tabMatchedRecipients.ActiveTabAppearance = Appearance135
        Appearance136.BackColor = System.Drawing.Color.White
        Me.tabMatchedRecipients.Appearance = Appearance136
        Appearance137.BackColor = System.Drawing.Color.White
        Me.tabMatchedRecipients.ClientAreaAppearance = Appearance137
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
        UltraTab1.AllowMoving = Infragistics.Win.DefaultableBoolean.[False]
        Appearance138.BackColor = System.Drawing.Color.White
        Appearance138.BackGradientStyle = Infragistics.Win.GradientStyle.None
        UltraTab1.ClientAreaAppearance = Appearance138
        UltraTab1.TabPage = Me.pageMatchedRecipients
        UltraTab1.Text = "Matched recipients {0}"
        UltraTab2.AllowMoving = Infragistics.Win.DefaultableBoolean.[False]
        Appearance139.BackColor = System.Drawing.Color.White
        Appearance139.BackGradientStyle = Infragistics.Win.GradientStyle.None
        UltraTab2.ClientAreaAppearance = Appearance139
        UltraTab2.TabPage = Me.UltraTabPageControl15
        UltraTab2.Text = "Unmatched recipients {0}"
        Me.tabMatchedRecipients.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab1, UltraTab2})
        Me.tabMatchedRecipients.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraTabSharedControlsPage3, "")
        Me.ConfigSettingsManager1.SetKey(Me.UltraTabSharedControlsPage3, "")
        Me.UltraTabSharedControlsPage3.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabSharedControlsPage3.Name = "UltraTabSharedControlsPage3"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraTabSharedControlsPage3, Nothing)
        Me.UltraTabSharedControlsPage3.Size = New System.Drawing.Size(689, 396)
        Appearance140.FontData.Name = "Segoe UI"
        Appearance140.ForeColor = System.Drawing.Color.Black
        Appearance140.TextVAlignAsString = "Bottom"
        Me.UltraLabel4.Appearance = Appearance140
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
        Appearance141.FontData.Name = "Segoe UI"
        Appearance141.ForeColor = System.Drawing.Color.FromArgb(CType(CType(8, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Appearance141.TextVAlignAsString = "Bottom"
        Me.UltraLabel5.Appearance = Appearance141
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
        Me.ConfigSettingsManager1.SetControlGroup(Me.pageMailDataOptions, "")
        Me.pageMailDataOptions.Controls.Add(Me.lblMessageClassExclusionsAreInUse)
        Me.pageMailDataOptions.Controls.Add(Me.btnCustomMessageTypeExclusions)
        Me.pageMailDataOptions.Controls.Add(Me.chkAutoStartStageTwo)
        Me.pageMailDataOptions.Controls.Add(Me.btnConfigureBackgroundMigrator)
        Me.pageMailDataOptions.Controls.Add(Me.txtMessageDays)
        Me.pageMailDataOptions.Controls.Add(Me.txtMessageSize)
        Me.pageMailDataOptions.Controls.Add(Me.lblBackgroundMIgrator)
        Me.pageMailDataOptions.Controls.Add(Me.lblDoNotMigrateOlderMessage)
        Me.pageMailDataOptions.Controls.Add(Me.lblDoNotMigrateOverSpecifiedSize)
        Me.pageMailDataOptions.Controls.Add(Me.lblMailboxDelegates)
        Me.pageMailDataOptions.Controls.Add(Me.lblMailboxRules)
        Me.pageMailDataOptions.Controls.Add(Me.lblMigrateMailboxFolder)
        Me.pageMailDataOptions.Controls.Add(Me.chkUseBackgroundMigrator)
    End Sub

End Class
