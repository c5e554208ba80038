#Region "Imports"
Imports Microsoft.Win32
Imports Infragistics.Win.UltraWinListView
Imports System.Runtime.InteropServices
Imports System.ServiceProcess
Imports DevExpress.XtraReports

#End Region


Partial Public Class FormMigrationLight
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart5()
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraToolTipInfo1 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Use the export accounts button to export a tab file of the unmatched users list that can" & _
                " then be used to import on the source selections screen.", Infragistics.Win.ToolTipImage.Info, "Export list button", Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance28 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraToolTipInfo11 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Select None", Infragistics.Win.ToolTipImage.Error, Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance22 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraToolTipInfo12 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Select All", Infragistics.Win.ToolTipImage.Error, Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraToolTipInfo5 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Use the browse for match button to manually match a recipient to an existing windows a" & _
                "ccount in the target domain", Infragistics.Win.ToolTipImage.Info, "Browse for match", Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraToolTipInfo4 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Use the Remove from migration button to remove one or more selected recipients from the " & _
                "migration", Infragistics.Win.ToolTipImage.Info, "Remove from migration", Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance19 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance12 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim SubItemColumn1 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("HomeServer")
        Dim SubItemColumn2 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("DN")
        Dim SubItemColumn3 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("FirstName")
        Dim SubItemColumn4 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("LastName")
        Dim SubItemColumn5 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("Department")
        Dim SubItemColumn6 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("Manager")
        Dim SubItemColumn7 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("Office")
        Dim SubItemColumn8 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("HasDelegates")
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance10 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance20 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance27 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraToolTipInfo6 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Use the Auto Match button to search the target domain for a matching windows account autom" & _
                "atically.", Infragistics.Win.ToolTipImage.Info, Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance24 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance14 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance15 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance16 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance17 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance18 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance21 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance25 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMigrationLight))
        Me.lstvMatchedRecipientsLV.TabIndex = 0
        Me.lstvMatchedRecipientsLV.Text = "UltraListView2"
        Me.lstvMatchedRecipientsLV.View = Infragistics.Win.UltraWinListView.UltraListViewStyle.Details
        Me.lstvMatchedRecipientsLV.ViewSettingsDetails.FullRowSelect = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraTabPageControl15, "")
        Me.UltraTabPageControl15.Controls.Add(Me.butExportUnmatched)
        Me.UltraTabPageControl15.Controls.Add(Me.cmdUnmatchedselectnone)
        Me.UltraTabPageControl15.Controls.Add(Me.cmdunmatchedSelectall)
        Me.UltraTabPageControl15.Controls.Add(Me.butBrowseForMatch)
        Me.UltraTabPageControl15.Controls.Add(Me.butRemoveSelectedFromMigration)
        Me.UltraTabPageControl15.Controls.Add(Me.lstvUnmatchedRecipients)
        Me.UltraTabPageControl15.Controls.Add(Me.btnFindMatch)
        Me.UltraTabPageControl15.Controls.Add(Me.btnAutoMatch)
        Me.ConfigSettingsManager1.SetKey(Me.UltraTabPageControl15, "")
        Me.UltraTabPageControl15.Location = New System.Drawing.Point(1, 23)
        Me.UltraTabPageControl15.Name = "UltraTabPageControl15"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraTabPageControl15, Nothing)
        Me.UltraTabPageControl15.Size = New System.Drawing.Size(689, 396)
        Me.butExportUnmatched.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance11.AlphaLevel = CType(56, Short)
        Appearance11.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance11.FontData.BoldAsString = "False"
        Appearance11.FontData.UnderlineAsString = "True"
        Appearance11.ForeColor = System.Drawing.Color.Black
        Appearance11.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        Appearance11.Image = My.Resources.exportlisticon
        Appearance11.ImageAlpha = Infragistics.Win.Alpha.Opaque
        Appearance11.ImageHAlign = Infragistics.Win.HAlign.Right
        Appearance11.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance11.TextHAlignAsString = "Center"
        Me.butExportUnmatched.Appearance = Appearance11
        Me.butExportUnmatched.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Flat
        Me.ConfigSettingsManager1.SetControlGroup(Me.butExportUnmatched, "")
        Appearance6.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Appearance6.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance6.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butExportUnmatched.HotTrackAppearance = Appearance6
        Me.ConfigSettingsManager1.SetKey(Me.butExportUnmatched, "")
        Me.butExportUnmatched.Location = New System.Drawing.Point(297, 367)
        Me.butExportUnmatched.Name = "butExportUnmatched"
        Appearance1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance1.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Appearance1.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butExportUnmatched.PressedAppearance = Appearance1
        Me.ConfigSettingsManager1.SetPropertyNames(Me.butExportUnmatched, Nothing)
        Me.butExportUnmatched.ShowFocusRect = False
        Me.butExportUnmatched.ShowOutline = False
        Me.butExportUnmatched.Size = New System.Drawing.Size(65, 26)
        Me.butExportUnmatched.TabIndex = 4
        Me.butExportUnmatched.Text = "Export"
        UltraToolTipInfo1.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        UltraToolTipInfo1.ToolTipText = "Use the export accounts button to export a tab file of the unmatched users list that can" & _
            " then be used to import on the source selections screen."
        UltraToolTipInfo1.ToolTipTitle = "Export list button"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.butExportUnmatched, UltraToolTipInfo1)
        Me.butExportUnmatched.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.butExportUnmatched.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.cmdUnmatchedselectnone.AcceptsFocus = False
        Appearance28.AlphaLevel = CType(56, Short)
        Appearance28.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance28.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        Appearance28.Image = My.Resources.clear_all_16
        Appearance28.ImageAlpha = Infragistics.Win.Alpha.Opaque
        Appearance28.ImageHAlign = Infragistics.Win.HAlign.Center
        Appearance28.ImageVAlign = Infragistics.Win.VAlign.Middle
        Me.cmdUnmatchedselectnone.Appearance = Appearance28
        Me.cmdUnmatchedselectnone.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Flat
        Me.ConfigSettingsManager1.SetControlGroup(Me.cmdUnmatchedselectnone, "")
        Me.ConfigSettingsManager1.SetKey(Me.cmdUnmatchedselectnone, "")
        Me.cmdUnmatchedselectnone.Location = New System.Drawing.Point(129, 368)
        Me.cmdUnmatchedselectnone.Name = "cmdUnmatchedselectnone"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.cmdUnmatchedselectnone, Nothing)
        Me.cmdUnmatchedselectnone.Size = New System.Drawing.Size(25, 25)
        Me.cmdUnmatchedselectnone.TabIndex = 3
        UltraToolTipInfo11.ToolTipImage = Infragistics.Win.ToolTipImage.Error
        UltraToolTipInfo11.ToolTipText = "Select None"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.cmdUnmatchedselectnone, UltraToolTipInfo11)
        Appearance22.AlphaLevel = CType(56, Short)
        Appearance22.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance22.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        Appearance22.Image = My.Resources.selectall
        Appearance22.ImageAlpha = Infragistics.Win.Alpha.Opaque
        Appearance22.ImageHAlign = Infragistics.Win.HAlign.Center
        Appearance22.ImageVAlign = Infragistics.Win.VAlign.Middle
        Me.cmdunmatchedSelectall.Appearance = Appearance22
        Me.cmdunmatchedSelectall.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Flat
        Me.ConfigSettingsManager1.SetControlGroup(Me.cmdunmatchedSelectall, "")
        Me.ConfigSettingsManager1.SetKey(Me.cmdunmatchedSelectall, "")
        Me.cmdunmatchedSelectall.Location = New System.Drawing.Point(104, 368)
        Me.cmdunmatchedSelectall.Name = "cmdunmatchedSelectall"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.cmdunmatchedSelectall, Nothing)
        Me.cmdunmatchedSelectall.Size = New System.Drawing.Size(25, 25)
        Me.cmdunmatchedSelectall.TabIndex = 2
        UltraToolTipInfo12.ToolTipImage = Infragistics.Win.ToolTipImage.Error
        UltraToolTipInfo12.ToolTipText = "Select All"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.cmdunmatchedSelectall, UltraToolTipInfo12)
        Me.butBrowseForMatch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance7.AlphaLevel = CType(56, Short)
        Appearance7.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance7.FontData.BoldAsString = "False"
        Appearance7.FontData.UnderlineAsString = "True"
        Appearance7.ForeColor = System.Drawing.Color.Black
        Appearance7.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        Appearance7.Image = My.Resources.Browse_button
        Appearance7.ImageAlpha = Infragistics.Win.Alpha.Opaque
        Appearance7.ImageHAlign = Infragistics.Win.HAlign.Right
        Appearance7.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance7.TextHAlignAsString = "Center"
        Me.butBrowseForMatch.Appearance = Appearance7
        Me.butBrowseForMatch.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Flat
        Me.ConfigSettingsManager1.SetControlGroup(Me.butBrowseForMatch, "")
        Me.butBrowseForMatch.Enabled = False
        Appearance8.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Appearance8.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance8.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butBrowseForMatch.HotTrackAppearance = Appearance8
        Me.ConfigSettingsManager1.SetKey(Me.butBrowseForMatch, "")
        Me.butBrowseForMatch.Location = New System.Drawing.Point(576, 367)
        Me.butBrowseForMatch.Name = "butBrowseForMatch"
        Appearance3.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance3.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Appearance3.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butBrowseForMatch.PressedAppearance = Appearance3
        Me.ConfigSettingsManager1.SetPropertyNames(Me.butBrowseForMatch, Nothing)
        Me.butBrowseForMatch.ShowFocusRect = False
        Me.butBrowseForMatch.ShowOutline = False
        Me.butBrowseForMatch.Size = New System.Drawing.Size(110, 26)
        Me.butBrowseForMatch.TabIndex = 8
        Me.butBrowseForMatch.Text = "Browse for match"
        UltraToolTipInfo5.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        UltraToolTipInfo5.ToolTipText = "Use the browse for match button to manually match a recipient to an existing windows a" & _
            "ccount in the target domain"
        UltraToolTipInfo5.ToolTipTitle = "Browse for match"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.butBrowseForMatch, UltraToolTipInfo5)
        Me.butBrowseForMatch.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.butBrowseForMatch.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.butRemoveSelectedFromMigration.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance9.AlphaLevel = CType(56, Short)
        Appearance9.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance9.FontData.BoldAsString = "False"
        Appearance9.FontData.UnderlineAsString = "True"
        Appearance9.ForeColor = System.Drawing.Color.Black
        Appearance9.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        Appearance9.Image = My.Resources.removefolericon
        Appearance9.ImageAlpha = Infragistics.Win.Alpha.Opaque
        Appearance9.ImageHAlign = Infragistics.Win.HAlign.Right
        Appearance9.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance9.TextHAlignAsString = "Center"
        Me.butRemoveSelectedFromMigration.Appearance = Appearance9
        Me.butRemoveSelectedFromMigration.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Flat
        Me.ConfigSettingsManager1.SetControlGroup(Me.butRemoveSelectedFromMigration, "")
        Me.butRemoveSelectedFromMigration.Enabled = False
        Appearance4.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Appearance4.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butRemoveSelectedFromMigration.HotTrackAppearance = Appearance4
        Me.ConfigSettingsManager1.SetKey(Me.butRemoveSelectedFromMigration, "")
        Me.butRemoveSelectedFromMigration.Location = New System.Drawing.Point(434, 367)
        Me.butRemoveSelectedFromMigration.Name = "butRemoveSelectedFromMigration"
        Appearance5.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance5.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Appearance5.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butRemoveSelectedFromMigration.PressedAppearance = Appearance5
        Me.ConfigSettingsManager1.SetPropertyNames(Me.butRemoveSelectedFromMigration, Nothing)
        Me.butRemoveSelectedFromMigration.ShowFocusRect = False
        Me.butRemoveSelectedFromMigration.ShowOutline = False
        Me.butRemoveSelectedFromMigration.Size = New System.Drawing.Size(62, 26)
        Me.butRemoveSelectedFromMigration.TabIndex = 6
        Me.butRemoveSelectedFromMigration.Text = "Remove"
        UltraToolTipInfo4.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        UltraToolTipInfo4.ToolTipText = "Use the Remove from migration button to remove one or more selected recipients from the " & _
            "migration"
        UltraToolTipInfo4.ToolTipTitle = "Remove from migration"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.butRemoveSelectedFromMigration, UltraToolTipInfo4)
        Me.butRemoveSelectedFromMigration.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.butRemoveSelectedFromMigration.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.lstvUnmatchedRecipients.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.ConfigSettingsManager1.SetControlGroup(Me.lstvUnmatchedRecipients, "FrmMig")
        Me.lstvUnmatchedRecipients.Dock = System.Windows.Forms.DockStyle.Top
        Me.ConfigSettingsManager1.SetEnabled(Me.lstvUnmatchedRecipients, True)
        Me.lstvUnmatchedRecipients.ItemSettings.HideSelection = False
        Me.ConfigSettingsManager1.SetKey(Me.lstvUnmatchedRecipients, "")
        Me.lstvUnmatchedRecipients.Location = New System.Drawing.Point(0, 0)
        Appearance19.BackGradientStyle = Infragistics.Win.GradientStyle.None
        Me.lstvUnmatchedRecipients.MainColumn.HeaderAppearance = Appearance19
        Appearance12.Image = My.Resources.UserIcon
        Me.lstvUnmatchedRecipients.MainColumn.ItemAppearance = Appearance12
        Me.lstvUnmatchedRecipients.MainColumn.Key = "DisplayName"
        Me.lstvUnmatchedRecipients.MainColumn.ShowSortIndicators = Infragistics.Win.DefaultableBoolean.[True]
        Me.lstvUnmatchedRecipients.MainColumn.Sorting = Infragistics.Win.UltraWinListView.Sorting.Ascending
        Me.lstvUnmatchedRecipients.MainColumn.Text = "Display Name"
        Me.lstvUnmatchedRecipients.MainColumn.VisiblePositionInDetailsView = 0
        Me.lstvUnmatchedRecipients.Name = "lstvUnmatchedRecipients"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lstvUnmatchedRecipients, New String() {"items + Text"})
        Me.lstvUnmatchedRecipients.Size = New System.Drawing.Size(689, 361)
        SubItemColumn1.Key = "HomeServer"
        SubItemColumn1.Text = "Home server"
        SubItemColumn1.VisiblePositionInDetailsView = 3
        SubItemColumn2.Key = "DN"
        SubItemColumn2.Text = "DN"
        SubItemColumn2.VisiblePositionInDetailsView = 9
        SubItemColumn3.Key = "FirstName"
        SubItemColumn3.Text = "First Name"
        SubItemColumn3.VisiblePositionInDetailsView = 1
        SubItemColumn4.Key = "LastName"
        SubItemColumn4.Text = "Last Name"
        SubItemColumn4.VisiblePositionInDetailsView = 2
        SubItemColumn5.Key = "Department"
        SubItemColumn5.Text = "Department"
        SubItemColumn5.VisiblePositionInDetailsView = 6
        SubItemColumn6.Key = "Manager"
        SubItemColumn6.Text = "Manager"
        SubItemColumn6.VisiblePositionInDetailsView = 7
        SubItemColumn7.Key = "Office"
        SubItemColumn7.Text = "Office"
        SubItemColumn7.VisiblePositionInDetailsView = 8
        SubItemColumn8.Key = "HasDelegates"
        SubItemColumn8.Text = "Has Delegates"
        SubItemColumn8.VisiblePositionInDetailsView = 4
        Me.lstvUnmatchedRecipients.SubItemColumns.AddRange(New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn() {SubItemColumn1, SubItemColumn2, SubItemColumn3, SubItemColumn4, SubItemColumn5, SubItemColumn6, SubItemColumn7, SubItemColumn8})
        Me.lstvUnmatchedRecipients.TabIndex = 0
        Me.lstvUnmatchedRecipients.Text = "UltraListView1"
        Me.lstvUnmatchedRecipients.View = Infragistics.Win.UltraWinListView.UltraListViewStyle.Details
        Me.lstvUnmatchedRecipients.ViewSettingsDetails.FullRowSelect = True
        Me.btnFindMatch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance2.AlphaLevel = CType(56, Short)
        Appearance2.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance2.FontData.BoldAsString = "False"
        Appearance2.FontData.UnderlineAsString = "True"
        Appearance2.ForeColor = System.Drawing.Color.Black
        Appearance2.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        Appearance2.Image = My.Resources.Browse_button
        Appearance2.ImageAlpha = Infragistics.Win.Alpha.Opaque
        Appearance2.ImageHAlign = Infragistics.Win.HAlign.Right
        Appearance2.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance2.TextHAlignAsString = "Center"
        Me.btnFindMatch.Appearance = Appearance2
        Me.btnFindMatch.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Flat
        Me.ConfigSettingsManager1.SetControlGroup(Me.btnFindMatch, "")
        Me.btnFindMatch.Enabled = False
        Appearance10.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Appearance10.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance10.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.btnFindMatch.HotTrackAppearance = Appearance10
        Me.ConfigSettingsManager1.SetKey(Me.btnFindMatch, "")
        Me.btnFindMatch.Location = New System.Drawing.Point(498, 367)
        Me.btnFindMatch.Name = "btnFindMatch"
        Appearance20.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance20.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Appearance20.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.btnFindMatch.PressedAppearance = Appearance20
        Me.ConfigSettingsManager1.SetPropertyNames(Me.btnFindMatch, Nothing)
        Me.btnFindMatch.ShowFocusRect = False
        Me.btnFindMatch.ShowOutline = False
        Me.btnFindMatch.Size = New System.Drawing.Size(186, 26)
        Me.btnFindMatch.TabIndex = 7
        Me.btnFindMatch.Text = "Find Match in Address Book"
        Me.btnFindMatch.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.btnFindMatch.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.btnFindMatch.Visible = False
        Appearance27.AlphaLevel = CType(56, Short)
        Appearance27.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance27.FontData.UnderlineAsString = "True"
        Appearance27.ForeColor = System.Drawing.Color.Black
        Appearance27.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        Appearance27.Image = My.Resources.expandallicon
        Appearance27.ImageAlpha = Infragistics.Win.Alpha.Opaque
        Me.btnAutoMatch.Appearance = Appearance27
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
        UltraToolTipInfo6.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        UltraToolTipInfo6.ToolTipText = "Use the Auto Match button to search the target domain for a matching windows account autom" & _
            "atically."
        Me.MainUIToolTipManager.SetUltraToolTip(Me.btnAutoMatch, UltraToolTipInfo6)
        Me.popupAutoMatch.PopupControl = Me.AutoMatchByContainer
        Me.ConfigSettingsManager1.SetControlGroup(Me.pageGeneralMigrationOptions, "")
        Me.pageGeneralMigrationOptions.Controls.Add(Me.lblOffice365UsageText)
        Me.pageGeneralMigrationOptions.Controls.Add(Me.cboUserLocation)
        Me.pageGeneralMigrationOptions.Controls.Add(Me.lblO365Usage)
        Me.pageGeneralMigrationOptions.Controls.Add(Me.chkInstallPerformanceCounters)
        Me.ConfigSettingsManager1.SetKey(Me.pageGeneralMigrationOptions, "")
        Me.pageGeneralMigrationOptions.Location = New System.Drawing.Point(1, 23)
        Me.pageGeneralMigrationOptions.Name = "pageGeneralMigrationOptions"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.pageGeneralMigrationOptions, Nothing)
        Me.pageGeneralMigrationOptions.Size = New System.Drawing.Size(689, 348)
        Appearance13.BackColor = System.Drawing.Color.Transparent
        Appearance13.FontData.Name = "Segoe UI"
        Me.lblOffice365UsageText.Appearance = Appearance13
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblOffice365UsageText, "")
        Me.ConfigSettingsManager1.SetKey(Me.lblOffice365UsageText, "")
        Me.lblOffice365UsageText.Location = New System.Drawing.Point(40, 201)
        Me.lblOffice365UsageText.Name = "lblOffice365UsageText"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblOffice365UsageText, Nothing)
        Me.lblOffice365UsageText.Size = New System.Drawing.Size(635, 35)
        Me.lblOffice365UsageText.TabIndex = 22
        Me.lblOffice365UsageText.Text = "This default setting will be used when the target Office 365 user does not have a U" & _
            "sage Location already set."
        Me.ConfigSettingsManager1.SetControlGroup(Me.cboUserLocation, "")
        Me.cboUserLocation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboUserLocation.FormattingEnabled = True
        Me.ConfigSettingsManager1.SetKey(Me.cboUserLocation, "")
        Me.cboUserLocation.Location = New System.Drawing.Point(194, 176)
        Me.cboUserLocation.Name = "cboUserLocation"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.cboUserLocation, Nothing)
        Me.cboUserLocation.Size = New System.Drawing.Size(235, 21)
        Me.cboUserLocation.TabIndex = 21
        Me.lblO365Usage.AutoSize = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblO365Usage, "")
        Me.ConfigSettingsManager1.SetKey(Me.lblO365Usage, "")
        Me.lblO365Usage.Location = New System.Drawing.Point(13, 180)
        Me.lblO365Usage.Name = "lblO365Usage"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblO365Usage, Nothing)
        Me.lblO365Usage.Size = New System.Drawing.Size(175, 13)
        Me.lblO365Usage.TabIndex = 20
        Me.lblO365Usage.Text = "Default Office 365 Usage Location:"
        Appearance24.TextVAlignAsString = "Bottom"
        Me.chkInstallPerformanceCounters.Appearance = Appearance24
        Me.chkInstallPerformanceCounters.BackColor = System.Drawing.Color.Transparent
        Me.chkInstallPerformanceCounters.BackColorInternal = System.Drawing.Color.Transparent
        Me.chkInstallPerformanceCounters.Checked = True
        Me.chkInstallPerformanceCounters.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkInstallPerformanceCounters, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkInstallPerformanceCounters, True)
        Me.chkInstallPerformanceCounters.Enabled = False
        Me.ConfigSettingsManager1.SetKey(Me.chkInstallPerformanceCounters, "")
        Me.chkInstallPerformanceCounters.Location = New System.Drawing.Point(570, 79)
        Me.chkInstallPerformanceCounters.Name = "chkInstallPerformanceCounters"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkInstallPerformanceCounters, New String() {"checked"})
        Me.chkInstallPerformanceCounters.Size = New System.Drawing.Size(83, 92)
        Me.chkInstallPerformanceCounters.TabIndex = 6
        Me.chkInstallPerformanceCounters.Text = "Install migration performance counters on this computer for monitoring Migration re" & _
            "lated performance with Performance monitor or Microsoft Operation Manager."
        Me.chkInstallPerformanceCounters.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        Me.chkInstallPerformanceCounters.Visible = False
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraTabPageControl1, "")
        Me.UltraTabPageControl1.Controls.Add(Me.cmdAddSourceO365SAs)
        Me.UltraTabPageControl1.Controls.Add(Me.cmdAddTargetO365SAs)
        Me.UltraTabPageControl1.Controls.Add(Me.lblO365TotalServiceAccounts_Source)
        Me.UltraTabPageControl1.Controls.Add(Me.lblO365TotalServiceAccounts)
        Me.UltraTabPageControl1.Controls.Add(Me.lbltotalInstalledProcessors)
        Me.UltraTabPageControl1.Controls.Add(Me.UltraLabel39)
        Me.UltraTabPageControl1.Controls.Add(Me.lblPerformance)
        Me.UltraTabPageControl1.Controls.Add(Me.TotalMigrationProcesses)
        Me.UltraTabPageControl1.Controls.Add(Me.UltraLabel21)
        Me.UltraTabPageControl1.Controls.Add(Me.ChkUseFileBackingforDupeTables)
        Me.UltraTabPageControl1.Controls.Add(Me.UltraLabel20)
        Me.ConfigSettingsManager1.SetKey(Me.UltraTabPageControl1, "")
        Me.UltraTabPageControl1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraTabPageControl1, Nothing)
        Me.UltraTabPageControl1.Size = New System.Drawing.Size(689, 348)
        Me.ConfigSettingsManager1.SetControlGroup(Me.cmdAddSourceO365SAs, "")
        Me.ConfigSettingsManager1.SetKey(Me.cmdAddSourceO365SAs, "")
        Me.cmdAddSourceO365SAs.Location = New System.Drawing.Point(336, 127)
        Me.cmdAddSourceO365SAs.Name = "cmdAddSourceO365SAs"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.cmdAddSourceO365SAs, Nothing)
        Me.cmdAddSourceO365SAs.Size = New System.Drawing.Size(93, 23)
        Me.cmdAddSourceO365SAs.TabIndex = 12
        Me.cmdAddSourceO365SAs.Text = "Add Source Accounts"
        Me.cmdAddSourceO365SAs.UseVisualStyleBackColor = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.cmdAddTargetO365SAs, "")
        Me.ConfigSettingsManager1.SetKey(Me.cmdAddTargetO365SAs, "")
        Me.cmdAddTargetO365SAs.Location = New System.Drawing.Point(336, 99)
        Me.cmdAddTargetO365SAs.Name = "cmdAddTargetO365SAs"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.cmdAddTargetO365SAs, Nothing)
        Me.cmdAddTargetO365SAs.Size = New System.Drawing.Size(93, 23)
        Me.cmdAddTargetO365SAs.TabIndex = 11
        Me.cmdAddTargetO365SAs.Text = "Add Target Accounts"
        Me.cmdAddTargetO365SAs.UseVisualStyleBackColor = True
        Appearance14.FontData.Name = "Segoe UI"
        Me.lblO365TotalServiceAccounts_Source.Appearance = Appearance14
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblO365TotalServiceAccounts_Source, "")
        Me.ConfigSettingsManager1.SetKey(Me.lblO365TotalServiceAccounts_Source, "")
        Me.lblO365TotalServiceAccounts_Source.Location = New System.Drawing.Point(15, 130)
        Me.lblO365TotalServiceAccounts_Source.Name = "lblO365TotalServiceAccounts_Source"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblO365TotalServiceAccounts_Source, Nothing)
        Me.lblO365TotalServiceAccounts_Source.Size = New System.Drawing.Size(317, 24)
        Me.lblO365TotalServiceAccounts_Source.TabIndex = 10
        Me.lblO365TotalServiceAccounts_Source.Tag = "Total Source Office 365 service accounts provisioned: {0}"
        Me.lblO365TotalServiceAccounts_Source.Text = "Total Source Office 365 service accounts provisioned: {0}"
        Me.lblO365TotalServiceAccounts_Source.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        Me.lblO365TotalServiceAccounts_Source.Visible = False
        Appearance15.FontData.Name = "Segoe UI"
        Me.lblO365TotalServiceAccounts.Appearance = Appearance15
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblO365TotalServiceAccounts, "")
        Me.ConfigSettingsManager1.SetKey(Me.lblO365TotalServiceAccounts, "")
        Me.lblO365TotalServiceAccounts.Location = New System.Drawing.Point(14, 104)
        Me.lblO365TotalServiceAccounts.Name = "lblO365TotalServiceAccounts"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblO365TotalServiceAccounts, Nothing)
        Me.lblO365TotalServiceAccounts.Size = New System.Drawing.Size(317, 24)
        Me.lblO365TotalServiceAccounts.TabIndex = 6
        Me.lblO365TotalServiceAccounts.Tag = "Total Target Office 365 service accounts provisioned: {0}"
        Me.lblO365TotalServiceAccounts.Text = "Total Target Office 365 service accounts provisioned: {0}"
        Me.lblO365TotalServiceAccounts.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        Me.lblO365TotalServiceAccounts.Visible = False
        Appearance16.FontData.Name = "Segoe UI"
        Me.lbltotalInstalledProcessors.Appearance = Appearance16
        Me.ConfigSettingsManager1.SetControlGroup(Me.lbltotalInstalledProcessors, "")
        Me.ConfigSettingsManager1.SetKey(Me.lbltotalInstalledProcessors, "")
        Me.lbltotalInstalledProcessors.Location = New System.Drawing.Point(371, 69)
        Me.lbltotalInstalledProcessors.Name = "lbltotalInstalledProcessors"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lbltotalInstalledProcessors, Nothing)
        Me.lbltotalInstalledProcessors.Size = New System.Drawing.Size(195, 24)
        Me.lbltotalInstalledProcessors.TabIndex = 5
        Me.lbltotalInstalledProcessors.Tag = "Total installed processors: {0}"
        Me.lbltotalInstalledProcessors.Text = "Total installed processors: {0}"
        Me.lbltotalInstalledProcessors.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        Appearance17.FontData.Name = "Segoe UI"
        Me.UltraLabel39.Appearance = Appearance17
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel39, "")
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel39, "")
        Me.UltraLabel39.Location = New System.Drawing.Point(13, 71)
        Me.UltraLabel39.Name = "UltraLabel39"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel39, Nothing)
        Me.UltraLabel39.Size = New System.Drawing.Size(217, 24)
        Me.UltraLabel39.TabIndex = 4
        Me.UltraLabel39.Text = "Limit mailbox concurrency maximum to:"
        Me.UltraLabel39.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        Appearance18.FontData.Name = "Segoe UI"
        Me.lblPerformance.Appearance = Appearance18
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblPerformance, "")
        Me.ConfigSettingsManager1.SetKey(Me.lblPerformance, "")
        Me.lblPerformance.Location = New System.Drawing.Point(13, 152)
        Me.lblPerformance.Name = "lblPerformance"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblPerformance, Nothing)
        Me.lblPerformance.Size = New System.Drawing.Size(673, 69)
        Me.lblPerformance.TabIndex = 7
        Me.lblPerformance.Text = resources.GetString("lblPerformance.Text")
        Me.lblPerformance.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        Me.ConfigSettingsManager1.SetControlGroup(Me.TotalMigrationProcesses, "")
        Me.ConfigSettingsManager1.SetKey(Me.TotalMigrationProcesses, "")
        Me.TotalMigrationProcesses.Location = New System.Drawing.Point(236, 69)
        Me.TotalMigrationProcesses.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.TotalMigrationProcesses.Name = "TotalMigrationProcesses"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.TotalMigrationProcesses, Nothing)
        Me.TotalMigrationProcesses.Size = New System.Drawing.Size(86, 20)
        Me.TotalMigrationProcesses.TabIndex = 2
        Me.TotalMigrationProcesses.Value = New Decimal(New Integer() {1, 0, 0, 0})
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel21, "")
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel21, "")
        Me.UltraLabel21.Location = New System.Drawing.Point(13, 273)
        Me.UltraLabel21.Name = "UltraLabel21"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel21, Nothing)
        Me.UltraLabel21.Size = New System.Drawing.Size(640, 86)
        Me.UltraLabel21.TabIndex = 9
        Me.UltraLabel21.Text = resources.GetString("UltraLabel21.Text")
        Me.UltraLabel21.Visible = False
        Appearance21.FontData.BoldAsString = "False"
        Me.ChkUseFileBackingforDupeTables.Appearance = Appearance21
        Me.ChkUseFileBackingforDupeTables.Checked = True
        Me.ChkUseFileBackingforDupeTables.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ConfigSettingsManager1.SetControlGroup(Me.ChkUseFileBackingforDupeTables, "")
        Me.ConfigSettingsManager1.SetKey(Me.ChkUseFileBackingforDupeTables, "")
        Me.ChkUseFileBackingforDupeTables.Location = New System.Drawing.Point(13, 39)
        Me.ChkUseFileBackingforDupeTables.Name = "ChkUseFileBackingforDupeTables"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.ChkUseFileBackingforDupeTables, Nothing)
        Me.ChkUseFileBackingforDupeTables.Size = New System.Drawing.Size(368, 20)
        Me.ChkUseFileBackingforDupeTables.TabIndex = 1
        Me.ChkUseFileBackingforDupeTables.Text = "Use redundant file system backing for duplicate tables"
        Me.ChkUseFileBackingforDupeTables.Visible = False
        Appearance25.FontData.Name = "Segoe UI"
        Me.UltraLabel20.Appearance = Appearance25
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel20, "")
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel20, "")
        Me.UltraLabel20.Location = New System.Drawing.Point(9, 10)
        Me.UltraLabel20.Name = "UltraLabel20"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel20, Nothing)
        Me.UltraLabel20.Size = New System.Drawing.Size(677, 32)
        Me.UltraLabel20.TabIndex = 0
        Me.UltraLabel20.Text = "You can use the following settings below to adjust the migration performance on th" & _
            "is migration server instance. "
        Me.UltraLabel20.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraTabPageControl5, "")
        Me.UltraTabPageControl5.Controls.Add(Me.cmdTestEmail)
        Me.UltraTabPageControl5.Controls.Add(Me.Label4)
        Me.UltraTabPageControl5.Controls.Add(Me.cmdRemoveEmail)
        Me.UltraTabPageControl5.Controls.Add(Me.cmdAddEmailAddress)
        Me.UltraTabPageControl5.Controls.Add(Me.Label3)
        Me.UltraTabPageControl5.Controls.Add(Me.NumNotifyEveryXMins)
        Me.UltraTabPageControl5.Controls.Add(Me.lvEmailAddresses)
        Me.UltraTabPageControl5.Controls.Add(Me.ChkSendNotications)
        Me.UltraTabPageControl5.Controls.Add(Me.UltraLabel49)
        Me.UltraTabPageControl5.Controls.Add(Me.UltraLabel50)
        Me.ConfigSettingsManager1.SetKey(Me.UltraTabPageControl5, "")
        Me.UltraTabPageControl5.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl5.Name = "UltraTabPageControl5"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraTabPageControl5, Nothing)
        Me.UltraTabPageControl5.Size = New System.Drawing.Size(689, 348)
        Me.ConfigSettingsManager1.SetControlGroup(Me.cmdTestEmail, "")
        Me.ConfigSettingsManager1.SetKey(Me.cmdTestEmail, "")
        Me.cmdTestEmail.Location = New System.Drawing.Point(520, 273)
        Me.cmdTestEmail.Name = "cmdTestEmail"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.cmdTestEmail, Nothing)
        Me.cmdTestEmail.Size = New System.Drawing.Size(87, 30)
        Me.cmdTestEmail.TabIndex = 9
        Me.cmdTestEmail.Text = "&Test email"
        Me.cmdTestEmail.UseVisualStyleBackColor = True
        Me.Label4.AutoSize = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.Label4, "")
        Me.ConfigSettingsManager1.SetKey(Me.Label4, "")
        Me.Label4.Location = New System.Drawing.Point(89, 118)
        Me.Label4.Name = "Label4"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.Label4, Nothing)
        Me.Label4.Size = New System.Drawing.Size(283, 13)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "List of recipients SMTP addresses to send notifications to:"
        Me.ConfigSettingsManager1.SetControlGroup(Me.cmdRemoveEmail, "")
        Me.cmdRemoveEmail.Enabled = False
        Me.ConfigSettingsManager1.SetKey(Me.cmdRemoveEmail, "")
        Me.cmdRemoveEmail.Location = New System.Drawing.Point(519, 173)
        Me.cmdRemoveEmail.Name = "cmdRemoveEmail"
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
        Me.UltraLabel49.Text = "You can configure Notification settings to send you migration batch updates via em" & _
            "ail at regular intervals while the batch is active. (This feature requires Inter" & _
            "net Access)"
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
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraTabPageControl22, "")
        Me.UltraTabPageControl22.Controls.Add(Me.KryptonLinkLabel1)
        Me.UltraTabPageControl22.Controls.Add(Me.KryptonWrapLabel1)
        Me.UltraTabPageControl22.Controls.Add(Me.ScriptPickerControl)
        Me.UltraTabPageControl22.Controls.Add(Me.grpScriptingTargetLevel)
        Me.UltraTabPageControl22.Controls.Add(Me.grpScriptingSourceLevel)
        Me.UltraTabPageControl22.Controls.Add(Me.btnScriptingSourceAccessLevel)

    End Sub

End Class
