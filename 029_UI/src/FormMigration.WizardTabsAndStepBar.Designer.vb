Partial Class FormMigration
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart17()
        Dim Appearance28 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance29 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance30 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraTab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim Appearance32 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraTab2 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim Appearance37 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance38 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraTab3 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim Appearance40 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraTab4 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim Appearance42 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraTab5 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim Appearance44 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraTab6 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim Appearance46 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraTab7 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim Appearance48 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraTab8 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim Appearance50 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraTab9 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim Appearance52 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraTab10 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim Appearance54 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraTab11 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim Appearance56 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraTab12 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim Appearance58 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraTab13 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim Appearance63 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance64 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance65 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance66 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance67 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance68 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance69 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance70 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance71 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance73 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraExplorerBarGroup2 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup
        Dim UltraExplorerBarItem14 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem
        Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraExplorerBarItem15 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraExplorerBarItem16 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem
        Dim Appearance23 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraExplorerBarItem17 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem
        Dim Appearance25 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraExplorerBarItem18 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem
        Dim Appearance57 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraExplorerBarItem19 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem
        Dim Appearance59 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraExplorerBarItem20 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem
        Dim Appearance61 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraExplorerBarItem21 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem
        Dim Appearance72 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraExplorerBarItem22 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem
        Dim Appearance83 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraExplorerBarItem23 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem
        Dim Appearance84 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraExplorerBarItem24 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem
        Dim Appearance85 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraExplorerBarItem25 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem
        Dim Appearance86 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraExplorerBarItem26 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem
        Dim Appearance87 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance88 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance89 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance90 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance91 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance92 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraExplorerBarGroup3 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup
        Dim UltraExplorerBarItem27 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem
        Dim Appearance93 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraExplorerBarItem28 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem
        Dim UltraExplorerBarItem29 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem
        Dim Appearance94 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance95 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance96 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim tt As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("This is the status panel.  It shows you where you are in the migration steps an" & _
                "d also displays key licensing information.", Infragistics.Win.ToolTipImage.Info, "Status Panel", Infragistics.Win.DefaultableBoolean.[False])
        Dim Appearance97 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraToolTipInfo1 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Click this label to refresh Office 365 data", Infragistics.Win.ToolTipImage.[Default], Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance98 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance99 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance100 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance101 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMigration))
        Appearance28.ImageHAlign = Infragistics.Win.HAlign.Right
        Appearance28.ImageVAlign = Infragistics.Win.VAlign.Bottom
        Me.UltraTab_Wizard.ActiveTabAppearance = Appearance28
        Appearance29.BackColor = System.Drawing.Color.White
        Appearance29.ImageBackgroundOrigin = Infragistics.Win.ImageBackgroundOrigin.MarginRegion
        Appearance29.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Centered
        Me.UltraTab_Wizard.Appearance = Appearance29
        Me.UltraTab_Wizard.BackColorInternal = System.Drawing.Color.Transparent
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraTab_Wizard, "")
        Me.UltraTab_Wizard.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.UltraTab_Wizard.Controls.Add(Me.pageWelcome)
        Me.UltraTab_Wizard.Controls.Add(Me.pageCoexistence)
        Me.UltraTab_Wizard.Controls.Add(Me.pageSourceEnvironment)
        Me.UltraTab_Wizard.Controls.Add(Me.pageTargetEnvironment)
        Me.UltraTab_Wizard.Controls.Add(Me.pagePlatformSelections)
        Me.UltraTab_Wizard.Controls.Add(Me.pageSourceSelections)
        Me.UltraTab_Wizard.Controls.Add(Me.pageTargetMatching)
        Me.UltraTab_Wizard.Controls.Add(Me.pageStoreAssignments)
        Me.UltraTab_Wizard.Controls.Add(Me.pageMailDataOptions)
        Me.UltraTab_Wizard.Controls.Add(Me.pageTargetProperties)
        Me.UltraTab_Wizard.Controls.Add(Me.pageMigrationOptions)
        Me.UltraTab_Wizard.Controls.Add(Me.pageProfileManager)
        Me.UltraTab_Wizard.Controls.Add(Me.pageLast)
        Me.UltraTab_Wizard.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ConfigSettingsManager1.SetEnabled(Me.UltraTab_Wizard, True)
        Me.UltraTab_Wizard.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraTab_Wizard, "")
        Me.UltraTab_Wizard.Location = New System.Drawing.Point(179, 82)
        Me.UltraTab_Wizard.Name = "UltraTab_Wizard"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraTab_Wizard, New String() {"Checked"})
        Appearance30.ImageHAlign = Infragistics.Win.HAlign.Right
        Appearance30.ImageVAlign = Infragistics.Win.VAlign.Bottom
        Me.UltraTab_Wizard.SelectedTabAppearance = Appearance30
        Me.UltraTab_Wizard.SharedControls.AddRange(New System.Windows.Forms.Control() {Me.UltraGroupBox11})
        Me.UltraTab_Wizard.SharedControlsPage = Me.UltraTabSharedControlsPage1
        Me.UltraTab_Wizard.Size = New System.Drawing.Size(715, 519)
        Me.UltraTab_Wizard.Style = Infragistics.Win.UltraWinTabControl.UltraTabControlStyle.Wizard
        Me.UltraTab_Wizard.TabIndex = 3
        Me.UltraTab_Wizard.TabPageMargins.Left = 3
        Appearance32.BackColor = System.Drawing.Color.White
        UltraTab1.Appearance = Appearance32
        UltraTab1.TabPage = Me.pageWelcome
        UltraTab1.Text = "Group Migration Options"
        Appearance37.BackColor = System.Drawing.Color.White
        UltraTab2.Appearance = Appearance37
        Appearance38.ImageBackgroundOrigin = Infragistics.Win.ImageBackgroundOrigin.BorderRegion
        Appearance38.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Stretched
        UltraTab2.ClientAreaAppearance = Appearance38
        UltraTab2.TabPage = Me.pagePlatformSelections
        UltraTab2.Text = "Groups selected for Migration"
        Appearance40.BackColor = System.Drawing.Color.White
        UltraTab3.Appearance = Appearance40
        UltraTab3.TabPage = Me.pageSourceEnvironment
        UltraTab3.Text = "tab3"
        Appearance42.BackColor = System.Drawing.Color.White
        UltraTab4.Appearance = Appearance42
        UltraTab4.TabPage = Me.pageTargetEnvironment
        UltraTab4.Text = "tab4"
        Appearance44.BackColor = System.Drawing.Color.White
        UltraTab5.Appearance = Appearance44
        UltraTab5.TabPage = Me.pageCoexistence
        UltraTab5.Text = "tab1"
        Appearance46.BackColor = System.Drawing.Color.White
        UltraTab6.Appearance = Appearance46
        UltraTab6.TabPage = Me.pageSourceSelections
        UltraTab6.Text = "tab5"
        Appearance48.BackColor = System.Drawing.Color.White
        UltraTab7.Appearance = Appearance48
        UltraTab7.TabPage = Me.pageTargetMatching
        UltraTab7.Text = "tab6"
        Appearance50.BackColor = System.Drawing.Color.White
        UltraTab8.Appearance = Appearance50
        UltraTab8.TabPage = Me.pageStoreAssignments
        UltraTab8.Text = "tab7"
        Appearance52.BackColor = System.Drawing.Color.White
        UltraTab9.Appearance = Appearance52
        UltraTab9.TabPage = Me.pageMailDataOptions
        UltraTab9.Text = "tab8"
        Appearance54.BackColor = System.Drawing.Color.White
        UltraTab10.Appearance = Appearance54
        UltraTab10.TabPage = Me.pageTargetProperties
        UltraTab10.Text = "tab9"
        Appearance56.BackColor = System.Drawing.Color.White
        UltraTab11.Appearance = Appearance56
        UltraTab11.TabPage = Me.pageMigrationOptions
        UltraTab11.Text = "tab10"
        Appearance58.BackColor = System.Drawing.Color.White
        UltraTab12.Appearance = Appearance58
        UltraTab12.TabPage = Me.pageProfileManager
        UltraTab12.Text = "tab11"
        UltraTab13.TabPage = Me.pageLast
        UltraTab13.Text = "tab12"
        Me.UltraTab_Wizard.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab1, UltraTab2, UltraTab3, UltraTab4, UltraTab5, UltraTab6, UltraTab7, UltraTab8, UltraTab9, UltraTab10, UltraTab11, UltraTab12, UltraTab13})
        Me.UltraTab_Wizard.Tag = ""
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraTabSharedControlsPage1, "")
        Me.UltraTabSharedControlsPage1.Controls.Add(Me.UltraGroupBox11)
        Me.ConfigSettingsManager1.SetKey(Me.UltraTabSharedControlsPage1, "")
        Me.UltraTabSharedControlsPage1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        Me.UltraTabSharedControlsPage1.Padding = New System.Windows.Forms.Padding(6)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraTabSharedControlsPage1, Nothing)
        Me.UltraTabSharedControlsPage1.Size = New System.Drawing.Size(712, 519)
        Appearance63.BackColor = System.Drawing.Color.Transparent
        Me.UltraGroupBox11.Appearance = Appearance63
        Appearance64.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(8, Byte), Integer), CType(CType(67, Byte), Integer), CType(CType(126, Byte), Integer))
        Appearance64.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(3, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(195, Byte), Integer))
        Appearance64.BackGradientStyle = Infragistics.Win.GradientStyle.VerticalWithGlassLeft50
        Me.UltraGroupBox11.ContentAreaAppearance = Appearance64
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraGroupBox11, "")
        Me.UltraGroupBox11.Controls.Add(Me.lblMode)
        Me.UltraGroupBox11.Controls.Add(Me.lblDryRun)
        Me.UltraGroupBox11.Controls.Add(Me.butBack)
        Me.UltraGroupBox11.Controls.Add(Me.btnNext)
        Me.UltraGroupBox11.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraGroupBox11, "")
        Me.UltraGroupBox11.Location = New System.Drawing.Point(3, 486)
        Me.UltraGroupBox11.Name = "UltraGroupBox11"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraGroupBox11, Nothing)
        Me.UltraGroupBox11.Size = New System.Drawing.Size(706, 31)
        Me.UltraGroupBox11.TabIndex = 5
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblMode, "")
        Me.lblMode.ForeColor = System.Drawing.Color.DimGray
        Me.lblMode.ImageAlign = System.Drawing.ContentAlignment.TopRight
        Me.ConfigSettingsManager1.SetKey(Me.lblMode, "")
        Me.lblMode.Location = New System.Drawing.Point(251, 9)
        Me.lblMode.Name = "lblMode"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblMode, Nothing)
        Me.lblMode.Size = New System.Drawing.Size(300, 13)
        Me.lblMode.TabIndex = 3
        Me.lblMode.Text = "[Exchange to Exchange]"
        Me.lblMode.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblMode.Visible = False
        Me.lblDryRun.AutoSize = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblDryRun, "")
        Me.lblDryRun.ForeColor = System.Drawing.Color.Firebrick
        Me.lblDryRun.Image = My.Resources.Resources.database_2______16_x_16_x_32
        Me.lblDryRun.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ConfigSettingsManager1.SetKey(Me.lblDryRun, "")
        Me.lblDryRun.Location = New System.Drawing.Point(3, 9)
        Me.lblDryRun.Name = "lblDryRun"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblDryRun, Nothing)
        Me.lblDryRun.Size = New System.Drawing.Size(131, 13)
        Me.lblDryRun.TabIndex = 0
        Me.lblDryRun.Text = "      Dry run mode enabled"
        Me.lblDryRun.Visible = False
        Me.butBack.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance65.AlphaLevel = CType(56, Short)
        Appearance65.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance65.FontData.BoldAsString = "False"
        Appearance65.FontData.UnderlineAsString = "True"
        Appearance65.ForeColor = System.Drawing.Color.White
        Appearance65.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        Appearance65.ImageAlpha = Infragistics.Win.Alpha.Opaque
        Appearance65.ImageHAlign = Infragistics.Win.HAlign.Left
        Appearance65.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance65.TextHAlignAsString = "Center"
        Me.butBack.Appearance = Appearance65
        Me.butBack.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Flat
        Me.ConfigSettingsManager1.SetControlGroup(Me.butBack, "")
        Appearance66.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Appearance66.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance66.BackGradientStyle = Infragistics.Win.GradientStyle.GlassTop50
        Me.butBack.HotTrackAppearance = Appearance66
        Me.ConfigSettingsManager1.SetKey(Me.butBack, "")
        Me.butBack.Location = New System.Drawing.Point(556, 6)
        Me.butBack.Name = "butBack"
        Appearance67.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance67.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Appearance67.BackGradientStyle = Infragistics.Win.GradientStyle.GlassTop50
        Me.butBack.PressedAppearance = Appearance67
        Me.ConfigSettingsManager1.SetPropertyNames(Me.butBack, Nothing)
        Me.butBack.ShowFocusRect = False
        Me.butBack.ShowOutline = False
        Me.butBack.Size = New System.Drawing.Size(68, 19)
        Me.butBack.TabIndex = 1
        Me.butBack.Text = "Back"
        Me.butBack.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.butBack.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.btnNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance68.AlphaLevel = CType(56, Short)
        Appearance68.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance68.FontData.BoldAsString = "False"
        Appearance68.FontData.UnderlineAsString = "True"
        Appearance68.ForeColor = System.Drawing.Color.White
        Appearance68.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        Appearance68.ImageAlpha = Infragistics.Win.Alpha.Opaque
        Appearance68.ImageHAlign = Infragistics.Win.HAlign.Right
        Appearance68.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance68.TextHAlignAsString = "Center"
        Me.btnNext.Appearance = Appearance68
        Me.btnNext.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Flat
        Me.ConfigSettingsManager1.SetControlGroup(Me.btnNext, "")
        Appearance69.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Appearance69.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance69.BackGradientStyle = Infragistics.Win.GradientStyle.GlassTop50
        Me.btnNext.HotTrackAppearance = Appearance69
        Me.ConfigSettingsManager1.SetKey(Me.btnNext, "")
        Me.btnNext.Location = New System.Drawing.Point(630, 6)
        Me.btnNext.Name = "btnNext"
        Appearance70.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance70.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Appearance70.BackGradientStyle = Infragistics.Win.GradientStyle.GlassTop50
        Me.btnNext.PressedAppearance = Appearance70
        Me.ConfigSettingsManager1.SetPropertyNames(Me.btnNext, Nothing)
        Me.btnNext.ShowFocusRect = False
        Me.btnNext.ShowOutline = False
        Me.btnNext.Size = New System.Drawing.Size(68, 19)
        Me.btnNext.TabIndex = 2
        Me.btnNext.Text = "Next"
        Me.btnNext.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.btnNext.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Appearance71.BackColor = System.Drawing.Color.FromArgb(CType(CType(99, Byte), Integer), CType(CType(117, Byte), Integer), CType(CType(214, Byte), Integer))
        Appearance71.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(149, Byte), Integer), CType(CType(21, Byte), Integer))
        Appearance71.BackGradientStyle = Infragistics.Win.GradientStyle.Rectangular
        Me.UltraLabel13.Appearance = Appearance71
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel13, "")
        Me.UltraLabel13.Dock = System.Windows.Forms.DockStyle.Left
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel13, "")
        Me.UltraLabel13.Location = New System.Drawing.Point(179, 82)
        Me.UltraLabel13.Name = "UltraLabel13"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel13, Nothing)
        Me.UltraLabel13.Size = New System.Drawing.Size(2, 519)
        Me.UltraLabel13.TabIndex = 2
        Me.UltraBar_MigSteps.AcceptsFocus = Infragistics.Win.DefaultableBoolean.[False]
        Appearance73.BackColor = System.Drawing.Color.SteelBlue
        Appearance73.BackGradientStyle = Infragistics.Win.GradientStyle.None
        Appearance73.BackHatchStyle = Infragistics.Win.BackHatchStyle.None
        Appearance73.ForeColor = System.Drawing.Color.White
        Appearance73.ImageBackgroundAlpha = Infragistics.Win.Alpha.Opaque
        Appearance73.ImageBackgroundOrigin = Infragistics.Win.ImageBackgroundOrigin.BorderRegion
        Appearance73.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Stretched
        Me.UltraBar_MigSteps.Appearance = Appearance73
        Me.UltraBar_MigSteps.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.UltraBar_MigSteps.ColumnSpacing = 0
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraBar_MigSteps, "")
        Me.UltraBar_MigSteps.Dock = System.Windows.Forms.DockStyle.Left
        Me.UltraBar_MigSteps.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        UltraExplorerBarItem14.Checked = True
        Appearance9.Image = My.Resources.Resources.MigTypeIcon
        UltraExplorerBarItem14.Settings.AppearancesSmall.Appearance = Appearance9
        UltraExplorerBarItem14.Text = "Welcome"
        Appearance11.Image = My.Resources.Resources.MigType
        UltraExplorerBarItem15.Settings.AppearancesSmall.Appearance = Appearance11
        UltraExplorerBarItem15.Text = "Migration Platforms"
        Appearance23.Image = My.Resources.Resources.SourceTarget
        UltraExplorerBarItem16.Settings.AppearancesSmall.Appearance = Appearance23
        UltraExplorerBarItem16.Text = "Source Credentials"
        Appearance25.Image = My.Resources.Resources.SourceTarget
        UltraExplorerBarItem17.Settings.AppearancesSmall.Appearance = Appearance25
        UltraExplorerBarItem17.Text = "Target Credentials"
        Appearance57.Image = My.Resources.Resources.world
        UltraExplorerBarItem18.Settings.AppearancesSmall.Appearance = Appearance57
        UltraExplorerBarItem18.Text = "Coexistence"
        Appearance59.Image = My.Resources.Resources.Selections
        UltraExplorerBarItem19.Settings.AppearancesSmall.Appearance = Appearance59
        UltraExplorerBarItem19.Text = "Source Selections"
        Appearance61.Image = My.Resources.Resources.matching
        UltraExplorerBarItem20.Settings.AppearancesSmall.Appearance = Appearance61
        UltraExplorerBarItem20.Text = "Target Matching"
        Appearance72.Image = My.Resources.Resources.server
        UltraExplorerBarItem21.Settings.AppearancesSmall.Appearance = Appearance72
        UltraExplorerBarItem21.Text = "Storage Groups/Mailstore"
        Appearance83.Image = My.Resources.Resources.options
        UltraExplorerBarItem22.Settings.AppearancesSmall.Appearance = Appearance83
        UltraExplorerBarItem22.Text = "Data Migration Options"
        Appearance84.Image = My.Resources.Resources.targetprops
        UltraExplorerBarItem23.Settings.AppearancesSmall.Appearance = Appearance84
        UltraExplorerBarItem23.Text = "Target Properties"
        Appearance85.Image = My.Resources.Resources.migoptions
        UltraExplorerBarItem24.Settings.AppearancesSmall.Appearance = Appearance85
        UltraExplorerBarItem24.Text = "Migration Options"
        Appearance86.Image = My.Resources.Resources.clientprofile
        UltraExplorerBarItem25.Settings.AppearancesSmall.Appearance = Appearance86
        UltraExplorerBarItem25.Text = "Outlook Profile Updates"
        Appearance87.Image = My.Resources.Resources.migrate
        UltraExplorerBarItem26.Settings.AppearancesSmall.Appearance = Appearance87
        UltraExplorerBarItem26.Text = "Review & Migrate"
        UltraExplorerBarGroup2.Items.AddRange(New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem() {UltraExplorerBarItem14, UltraExplorerBarItem15, UltraExplorerBarItem16, UltraExplorerBarItem17, UltraExplorerBarItem18, UltraExplorerBarItem19, UltraExplorerBarItem20, UltraExplorerBarItem21, UltraExplorerBarItem22, UltraExplorerBarItem23, UltraExplorerBarItem24, UltraExplorerBarItem25, UltraExplorerBarItem26})
        Appearance88.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance88.BackColor2 = System.Drawing.Color.Orange
        Appearance88.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance88.BackGradientStyle = Infragistics.Win.GradientStyle.GlassTop50
        Appearance88.BorderColor = System.Drawing.Color.Orange
        UltraExplorerBarGroup2.ItemSettings.AppearancesSmall.ActiveAppearance = Appearance88
        Appearance89.BackGradientStyle = Infragistics.Win.GradientStyle.None
        UltraExplorerBarGroup2.ItemSettings.AppearancesSmall.Appearance = Appearance89
        Appearance90.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance90.BackColor2 = System.Drawing.Color.Orange
        Appearance90.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance90.BackGradientStyle = Infragistics.Win.GradientStyle.GlassTop50
        Appearance90.BorderColor = System.Drawing.Color.Orange
        UltraExplorerBarGroup2.ItemSettings.AppearancesSmall.CheckedAppearance = Appearance90
        UltraExplorerBarGroup2.Settings.AllowDrag = Infragistics.Win.DefaultableBoolean.[False]
        UltraExplorerBarGroup2.Settings.AllowEdit = Infragistics.Win.DefaultableBoolean.[False]
        UltraExplorerBarGroup2.Settings.AllowItemDrop = Infragistics.Win.DefaultableBoolean.[False]
        UltraExplorerBarGroup2.Settings.AllowItemUncheck = Infragistics.Win.DefaultableBoolean.[False]
        Appearance91.BackColor = System.Drawing.Color.Transparent
        UltraExplorerBarGroup2.Settings.AppearancesSmall.Appearance = Appearance91
        Appearance92.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance92.BackColor2 = System.Drawing.Color.Orange
        Appearance92.BackGradientStyle = Infragistics.Win.GradientStyle.VerticalWithGlassTop50
        UltraExplorerBarGroup2.Settings.AppearancesSmall.HeaderAppearance = Appearance92
        UltraExplorerBarGroup2.Settings.ShowExpansionIndicator = Infragistics.Win.DefaultableBoolean.[False]
        UltraExplorerBarGroup2.Settings.ShowInkButton = Infragistics.Win.ShowInkButton.Never
        UltraExplorerBarGroup2.Settings.ShowToolTips = Infragistics.Win.DefaultableBoolean.[False]
        UltraExplorerBarGroup2.Text = "Batch Configuration Steps"
        UltraExplorerBarItem27.Key = "licensecount"
        Appearance93.Image = My.Resources.Resources.licenses_smal2l
        UltraExplorerBarItem27.Settings.AppearancesSmall.Appearance = Appearance93
        UltraExplorerBarItem27.Settings.Height = 12
        UltraExplorerBarItem27.Text = "You have {0}"
        UltraExplorerBarItem28.Key = "LIC"
        UltraExplorerBarItem28.Settings.HotTracking = Infragistics.Win.DefaultableBoolean.[True]
        UltraExplorerBarItem28.Settings.HotTrackStyle = Infragistics.Win.UltraWinExplorerBar.ItemHotTrackStyle.HighlightEntireItem
        UltraExplorerBarItem28.Settings.UseDefaultImage = Infragistics.Win.DefaultableBoolean.[False]
        UltraExplorerBarItem28.Text = " migration licenses"
        UltraExplorerBarItem28.ToolTipText = "Click here to manage"
        UltraExplorerBarItem29.Key = "Refresh"
        Appearance94.Image = My.Resources.Resources.expandallicon
        UltraExplorerBarItem29.Settings.AppearancesSmall.Appearance = Appearance94
        UltraExplorerBarItem29.Settings.HotTracking = Infragistics.Win.DefaultableBoolean.[True]
        UltraExplorerBarItem29.Settings.HotTrackStyle = Infragistics.Win.UltraWinExplorerBar.ItemHotTrackStyle.HighlightImage
        UltraExplorerBarItem29.Settings.Style = Infragistics.Win.UltraWinExplorerBar.ItemStyle.Button
        UltraExplorerBarItem29.Text = "Refresh License Count"
        UltraExplorerBarItem29.ToolTipText = "Click here to refresh"
        UltraExplorerBarGroup3.Items.AddRange(New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem() {UltraExplorerBarItem27, UltraExplorerBarItem28, UltraExplorerBarItem29})
        Appearance95.ForeColor = System.Drawing.Color.White
        UltraExplorerBarGroup3.ItemSettings.AppearancesSmall.Appearance = Appearance95
        UltraExplorerBarGroup3.ItemSettings.MaxLines = 3
        UltraExplorerBarGroup3.ItemSettings.Style = Infragistics.Win.UltraWinExplorerBar.ItemStyle.Text
        UltraExplorerBarGroup3.Key = "licensing"
        Appearance96.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(3, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(195, Byte), Integer))
        Appearance96.BackGradientStyle = Infragistics.Win.GradientStyle.GlassTop37
        UltraExplorerBarGroup3.Settings.AppearancesSmall.HeaderAppearance = Appearance96
        UltraExplorerBarGroup3.Settings.MaxLines = 3
        UltraExplorerBarGroup3.Text = "Licensing"
        Me.UltraBar_MigSteps.Groups.AddRange(New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup() {UltraExplorerBarGroup2, UltraExplorerBarGroup3})
        Me.UltraBar_MigSteps.GroupSettings.AllowDrag = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraBar_MigSteps.GroupSettings.AllowEdit = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraBar_MigSteps.GroupSettings.AllowItemDrop = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraBar_MigSteps.GroupSettings.AllowItemUncheck = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraBar_MigSteps.GroupSettings.HotTracking = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraBar_MigSteps.GroupSettings.NavigationAllowHide = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraBar_MigSteps.GroupSettings.ShowExpansionIndicator = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraBar_MigSteps.GroupSettings.Style = Infragistics.Win.UltraWinExplorerBar.GroupStyle.SmallImagesWithText
        Me.UltraBar_MigSteps.GroupSpacing = 0
        Me.UltraBar_MigSteps.ItemSettings.AllowDragCopy = Infragistics.Win.UltraWinExplorerBar.ItemDragStyle.None
        Me.UltraBar_MigSteps.ItemSettings.AllowDragMove = Infragistics.Win.UltraWinExplorerBar.ItemDragStyle.None
        Me.UltraBar_MigSteps.ItemSettings.AllowEdit = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraBar_MigSteps.ItemSettings.HotTracking = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraBar_MigSteps.ItemSettings.Style = Infragistics.Win.UltraWinExplorerBar.ItemStyle.Text
        Me.ConfigSettingsManager1.SetKey(Me.UltraBar_MigSteps, "")
        Me.UltraBar_MigSteps.Location = New System.Drawing.Point(0, 82)
        Me.UltraBar_MigSteps.Margins.Bottom = 0
        Me.UltraBar_MigSteps.Margins.Left = 0
        Me.UltraBar_MigSteps.Margins.Right = 0
        Me.UltraBar_MigSteps.Margins.Top = 0
        Me.UltraBar_MigSteps.Name = "UltraBar_MigSteps"
        Me.UltraBar_MigSteps.NavigationAllowGroupReorder = False
        Me.UltraBar_MigSteps.NavigationCurrentGroupAreaHeaderVisible = False
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraBar_MigSteps, Nothing)
        Me.UltraBar_MigSteps.Scrollbars = Infragistics.Win.UltraWinExplorerBar.ScrollbarStyle.ShowWhenRequired
        Me.UltraBar_MigSteps.Size = New System.Drawing.Size(179, 519)
        Me.UltraBar_MigSteps.TabIndex = 1
        Me.UltraBar_MigSteps.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        tt.Enabled = Infragistics.Win.DefaultableBoolean.[False]
        tt.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        tt.ToolTipText = "This is the status panel.  It shows you where you are in the migration steps and " & _
            "also displays key licensing information."
        tt.ToolTipTitle = "Status Panel"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.UltraBar_MigSteps, tt)
        Me.UltraBar_MigSteps.UseFlatMode = Infragistics.Win.DefaultableBoolean.[True]
        Me.UltraBar_MigSteps.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Appearance97.BackColor = System.Drawing.Color.White
        Appearance97.BackGradientStyle = Infragistics.Win.GradientStyle.BackwardDiagonal
        Me.UltraGroupBox2.Appearance = Appearance97
        Me.UltraGroupBox2.BackColorInternal = System.Drawing.Color.Transparent
        Me.UltraGroupBox2.BorderStyle = Infragistics.Win.Misc.GroupBoxBorderStyle.RectangularSolid
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraGroupBox2, "")
        Me.UltraGroupBox2.Controls.Add(Me.lblO365Status)
        Me.UltraGroupBox2.Controls.Add(Me.picCloudAni)
        Me.UltraGroupBox2.Controls.Add(Me.lblFileVersion)
        Me.UltraGroupBox2.Controls.Add(Me.UltraPictureBox12)
        Me.UltraGroupBox2.Controls.Add(Me.UltraLabel8)
        Me.UltraGroupBox2.Controls.Add(Me.UltraLabel1)
        Me.UltraGroupBox2.Controls.Add(Me.UltraLabel2)
        Me.UltraGroupBox2.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraGroupBox2.ForeColor = System.Drawing.Color.White
        Me.ConfigSettingsManager1.SetKey(Me.UltraGroupBox2, "")
        Me.UltraGroupBox2.Location = New System.Drawing.Point(0, 0)
        Me.UltraGroupBox2.Name = "UltraGroupBox2"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraGroupBox2, Nothing)
        Me.UltraGroupBox2.Size = New System.Drawing.Size(894, 82)
        Me.UltraGroupBox2.TabIndex = 0
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblO365Status, "")
        Me.ConfigSettingsManager1.SetKey(Me.lblO365Status, "")
        Me.lblO365Status.Location = New System.Drawing.Point(36, 54)
        Me.lblO365Status.Name = "lblO365Status"
        Me.lblO365Status.OverrideFocus.DrawFocus = ComponentFactory.Krypton.Toolkit.InheritBool.[False]
        Me.lblO365Status.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2010Blue
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblO365Status, Nothing)
        Me.lblO365Status.Size = New System.Drawing.Size(433, 20)
        Me.lblO365Status.StateCommon.DrawFocus = ComponentFactory.Krypton.Toolkit.InheritBool.[False]
        Me.lblO365Status.TabIndex = 3
        Me.lblO365Status.TabStop = False
        UltraToolTipInfo1.ToolTipText = "Click this label to refresh Office 365 data"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.lblO365Status, UltraToolTipInfo1)
        Me.lblO365Status.Values.Image = My.Resources.Resources.external_link_16
        Me.lblO365Status.Values.Text = "Office365 Data Last Collected 12/12/2014 12:54 PM - Click to Refresh Now"
        Me.lblO365Status.Visible = False
        Appearance98.BackColor = System.Drawing.Color.Transparent
        Appearance98.ForeColor = System.Drawing.Color.DimGray
        Appearance98.TextHAlignAsString = "Right"
        Me.lblFileVersion.Appearance = Appearance98
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblFileVersion, "")
        Me.lblFileVersion.Font = New System.Drawing.Font("Segoe UI", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.lblFileVersion, "")
        Me.lblFileVersion.Location = New System.Drawing.Point(634, 62)
        Me.lblFileVersion.Name = "lblFileVersion"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblFileVersion, Nothing)
        Me.lblFileVersion.Size = New System.Drawing.Size(252, 14)
        Me.lblFileVersion.TabIndex = 4
        Me.lblFileVersion.Text = "File Version: 5.0.20071010.1010101"
        Me.lblFileVersion.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        Me.UltraPictureBox12.BorderShadowColor = System.Drawing.Color.Empty
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraPictureBox12, "")
        Me.UltraPictureBox12.Image = resources.GetObject("UltraPictureBox12.Image")
        Me.ConfigSettingsManager1.SetKey(Me.UltraPictureBox12, "")
        Me.UltraPictureBox12.Location = New System.Drawing.Point(745, 9)
        Me.UltraPictureBox12.Name = "UltraPictureBox12"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraPictureBox12, Nothing)
        Me.UltraPictureBox12.Size = New System.Drawing.Size(140, 48)
        Me.UltraPictureBox12.TabIndex = 2
        Appearance99.FontData.BoldAsString = "True"
        Appearance99.FontData.Name = "Segoe UI"
        Appearance99.ForeColor = System.Drawing.Color.DimGray
        Me.UltraLabel8.Appearance = Appearance99
        Me.UltraLabel8.AutoSize = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel8, "")
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel8, "")
        Me.UltraLabel8.Location = New System.Drawing.Point(1, 37)
        Me.UltraLabel8.Name = "UltraLabel8"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel8, Nothing)
        Me.UltraLabel8.Size = New System.Drawing.Size(200, 16)
        Me.UltraLabel8.TabIndex = 1
        Me.UltraLabel8.Text = "  Making Exchange migrations a snap!"
        Me.UltraLabel8.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        Appearance100.FontData.BoldAsString = "True"
        Appearance100.FontData.Name = "Segoe UI"
        Appearance100.ForeColor = System.Drawing.Color.FromArgb(CType(CType(8, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Appearance100.TextVAlignAsString = "Middle"
        Me.UltraLabel1.Appearance = Appearance100
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel1, "")
        Me.UltraLabel1.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel1, "")
        Me.UltraLabel1.Location = New System.Drawing.Point(1, 4)
        Me.UltraLabel1.Name = "UltraLabel1"
        Me.UltraLabel1.Padding = New System.Drawing.Size(0, 1)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel1, Nothing)
        Me.UltraLabel1.Size = New System.Drawing.Size(785, 42)
        Me.UltraLabel1.TabIndex = 0
        Me.UltraLabel1.Text = "Mailbox Migration Manager - Batch Configuration Wizard"
        Me.UltraLabel1.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        Appearance101.BackColor = System.Drawing.Color.FromArgb(CType(CType(99, Byte), Integer), CType(CType(117, Byte), Integer), CType(CType(214, Byte), Integer))
        Appearance101.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(149, Byte), Integer), CType(CType(21, Byte), Integer))
        Appearance101.BackGradientStyle = Infragistics.Win.GradientStyle.Rectangular
        Me.UltraLabel2.Appearance = Appearance101
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel2, "")
        Me.UltraLabel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel2, "")
        Me.UltraLabel2.Location = New System.Drawing.Point(1, 78)
        Me.UltraLabel2.Name = "UltraLabel2"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel2, Nothing)
        Me.UltraLabel2.Size = New System.Drawing.Size(892, 3)
        Me.UltraLabel2.TabIndex = 5
        Me.ConfigSettingsManager1.SetControlGroup(Me.DockableWindow1, "")
        Me.ConfigSettingsManager1.SetKey(Me.DockableWindow1, "")
        Me.DockableWindow1.Location = New System.Drawing.Point(-10000, 0)
        Me.DockableWindow1.Name = "DockableWindow1"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.DockableWindow1, Nothing)
        Me.DockableWindow1.Size = New System.Drawing.Size(107, 441)
        Me.DockableWindow1.TabIndex = 0
        Me.MainUIToolTipManager.ContainingControl = Me
        Me.MainUIToolTipManager.DisplayStyle = Infragistics.Win.ToolTipDisplayStyle.BalloonTip
        Me.ConfigSettingsManager1.SetControlGroup(Me.KryptonPanel1, "")
        Me.KryptonPanel1.Controls.Add(Me.UltraLabel13)
        Me.KryptonPanel1.Controls.Add(Me.UltraTab_Wizard)
        Me.KryptonPanel1.Controls.Add(Me.UltraBar_MigSteps)
        Me.KryptonPanel1.Controls.Add(Me.UltraGroupBox2)
        Me.KryptonPanel1.Controls.Add(Me.PictureBox5)
        Me.KryptonPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ConfigSettingsManager1.SetKey(Me.KryptonPanel1, "")
        Me.KryptonPanel1.Location = New System.Drawing.Point(0, 0)
        Me.KryptonPanel1.Name = "KryptonPanel1"
        Me.KryptonPanel1.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.ProfessionalOffice2003
        Me.ConfigSettingsManager1.SetPropertyNames(Me.KryptonPanel1, Nothing)
        Me.KryptonPanel1.Size = New System.Drawing.Size(894, 601)
        Me.KryptonPanel1.TabIndex = 1
        Me.ConfigSettingsManager1.SetControlGroup(Me.PictureBox5, "")
        Me.ConfigSettingsManager1.SetKey(Me.PictureBox5, "")
        Me.PictureBox5.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox5.Name = "PictureBox5"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.PictureBox5, Nothing)
        Me.PictureBox5.Size = New System.Drawing.Size(100, 50)
        Me.PictureBox5.TabIndex = 4
        Me.PictureBox5.TabStop = False
        Me.PictureBox5.Text = "PictureBox5"
        Me.KryptonPalette.BasePaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.ProfessionalOffice2003
        Me.KryptonPalette.BaseRenderMode = ComponentFactory.Krypton.Toolkit.RendererMode.Office2010
        Me.KryptonPalette.ButtonStyles.ButtonCommon.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonPalette.Common.StateCommon.Content.LongText.Font = New System.Drawing.Font("Segoe UI", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonPalette.Common.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Segoe UI", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonPalette.HeaderStyles.HeaderCommon.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonManager1.GlobalPalette = Me.KryptonPalette
        Me.KryptonManager1.GlobalPaletteMode = ComponentFactory.Krypton.Toolkit.PaletteModeManager.Office2010Black
        Me.KryptonPalette.BasePaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.ProfessionalOffice2003
        Me.KryptonPalette.BaseRenderMode = ComponentFactory.Krypton.Toolkit.RendererMode.Office2010
        Me.KryptonPalette.ButtonStyles.ButtonCommon.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonPalette.Common.StateCommon.Content.LongText.Font = New System.Drawing.Font("Segoe UI", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonPalette.Common.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Segoe UI", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonPalette.HeaderStyles.HeaderCommon.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SFD_Tab.DefaultExt = "TAB"
        Me.SFD_Tab.Filter = "TAB files|*.tab"
        Me.BGwCheckForUpdates.WorkerReportsProgress = True
        Me.pageMigrationOptionsCASExclusions.Location = New System.Drawing.Point(-10000, -10000)
        Me.pageMigrationOptionsCASExclusions.Name = "pageMigrationOptionsCASExclusions"
        Me.pageMigrationOptionsCASExclusions.Size = New System.Drawing.Size(689, 367)
        Me.BgwOffice365UserCollection.WorkerReportsProgress = True
        Me.ContextMenuStrip1.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(61, 4)
        Me.Ex2007MgmtRuntimeCodeExecutionManager.AssemblyFileNameAndPath = "Ellerix.Ex2007Mgmt.dll"
        Me.Ex2007MgmtRuntimeCodeExecutionManager.AssemblyInfo = resources.GetString("Ex2007MgmtRuntimeCodeExecutionManager.AssemblyInfo")
        Me.Ex2007MgmtRuntimeCodeExecutionManager.CreateAssemblyFile = True
        Me.Ex2007MgmtRuntimeCodeExecutionManager.Imports = "System" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "System.Collections" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "System.Diagnostics" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "System.Collections.Generic" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Microsoft.VisualBasic"
        Me.Ex2007MgmtRuntimeCodeExecutionManager.References = "Microsoft.Exchange.Data" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Microsoft.Exchange.Data.Directory" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Microsoft.exchange.diagnostics" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Migration.Common" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "System.DirectoryServices" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "System.Management.Automation"
        Me.Ex2007MgmtRuntimeCodeExecutionManager.SourceCode = resources.GetString("Ex2007MgmtRuntimeCodeExecutionManager.SourceCode")
        Me.ConfigSettingsManager1.CompanyName = "Ellerix"
        Me.ConfigSettingsManager1.ConfigFile = Nothing
        Me.ConfigSettingsManager1.ConfigFileInfo = Nothing
        Me.ConfigSettingsManager1.EncryptConfig = False
        Me.ConfigSettingsManager1.EncryptionKey = Nothing
        Me.ConfigSettingsManager1.OtherValues = Nothing
        Me.ConfigSettingsManager1.ProductName = "Mailbox Migration Manager"
        Me.ConfigSettingsManager1.ProductVersion = CType(resources.GetObject("ConfigSettingsManager1.ProductVersion"), System.Version)
        Me.ConfigSettingsManager1.RootControl = Me
        Me.ConfigSettingsManager1.SubVersionString = "01222007"
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(894, 601)
        Me.ConfigSettingsManager1.SetControlGroup(Me, "FrmMig")
        Me.Controls.Add(Me.KryptonPanel1)
        Me.Controls.Add(Me.UltraGroupBox1)
        Me.Controls.Add(Me.DockableWindow1)
        Me.ConfigSettingsManager1.SetEnabled(Me, True)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.ConfigSettingsManager1.SetKey(Me, "")
        Me.MaximizeBox = False
        Me.Name = "FormMigration"
        Me.ConfigSettingsManager1.SetPropertyNames(Me, New String(-1) {})
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Ellerix Mailbox Migration Manager"
        Me.UltraExplorerBarContainerControl1.ResumeLayout(False)
        CType(Me.pnlEx2013Language, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlEx2013Language.ResumeLayout(False)
        Me.pnlEx2013Language.PerformLayout()
        CType(Me.pnlEx2013LanguageSettings, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlEx2013LanguageSettings.ResumeLayout(False)
        Me.pnlEx2013LanguageSettings.PerformLayout()
        CType(Me.cboExch2013Languages, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraExplorerBarContainerControl2.ResumeLayout(False)
        Me.UltraExplorerBarContainerControl7.ResumeLayout(False)
        CType(Me.UltraGroupBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraGroupBox3.ResumeLayout(False)
        CType(Me.optsPOP3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.optsIMAP4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.optsEAS, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.optsOA, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.optsMAPIAccess, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SetOutlookWebAccess, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DownGradeX400, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HideFromAddressBook, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpMessageSizeLimit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpMessageSizeLimit.ResumeLayout(False)
        Me.grpMessageSizeLimit.PerformLayout()
        CType(Me.txtMessageSizeLimit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SendingMessageSizeLimitOption, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpStorageLimit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpStorageLimit.ResumeLayout(False)
        Me.grpStorageLimit.PerformLayout()
        CType(Me.ExchangeStorageLimits, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtProhibitSendAtKB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtIssueWarningAtKB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtProhibitSendnRreceiveAtKB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpReceipientLimits, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpReceipientLimits.ResumeLayout(False)
        Me.grpReceipientLimits.PerformLayout()

    End Sub

End Class
