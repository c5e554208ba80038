Partial Class FormMigration
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart7()
        Dim Appearance37 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance38 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraExplorerBarGroup8 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup()
        Dim Appearance39 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance40 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance41 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance42 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance43 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraExplorerBarGroup9 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup()
        Dim ScrollBarLook35 As Infragistics.Win.UltraWinScrollBar.ScrollBarLook = New Infragistics.Win.UltraWinScrollBar.ScrollBarLook()
        Dim Appearance44 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraExplorerBarGroup10 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup()
        Dim Appearance45 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance46 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance47 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance48 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance49 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraExplorerBarGroup11 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup()
        Dim ScrollBarLook36 As Infragistics.Win.UltraWinScrollBar.ScrollBarLook = New Infragistics.Win.UltraWinScrollBar.ScrollBarLook()
        Dim UltraExplorerBarGroup12 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup()
        Dim Appearance50 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance51 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ScrollBarLook37 As Infragistics.Win.UltraWinScrollBar.ScrollBarLook = New Infragistics.Win.UltraWinScrollBar.ScrollBarLook()
        Dim UltraExplorerBarGroup13 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup()
        Dim UltraExplorerBarGroup14 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup()
        Dim Appearance52 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance53 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ScrollBarLook38 As Infragistics.Win.UltraWinScrollBar.ScrollBarLook = New Infragistics.Win.UltraWinScrollBar.ScrollBarLook()
        Dim Appearance54 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance55 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance56 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance57 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance58 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraToolTipInfo3 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Manage a list of CASs or shared names that should not be used when migrating.", Infragistics.Win.ToolTipImage.[Default], "Exclude servers or names from use", Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance59 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance60 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance61 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraToolTipInfo4 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Manage a list of CASs or shared names that should not be used when migrating.", Infragistics.Win.ToolTipImage.[Default], "Exclude servers or names from use", Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance62 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance63 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance64 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance65 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance66 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance67 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance68 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance69 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMigration))
        Appearance37.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance37.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Appearance37.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.btnFindMatch.PressedAppearance = Appearance37
        Me.ConfigSettingsManager1.SetPropertyNames(Me.btnFindMatch, Nothing)
        Me.btnFindMatch.ShowFocusRect = False
        Me.btnFindMatch.ShowOutline = False
        Me.btnFindMatch.Size = New System.Drawing.Size(186, 26)
        Me.btnFindMatch.TabIndex = 7
        Me.btnFindMatch.Text = "Find Match in Address Book"
        Me.btnFindMatch.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.btnFindMatch.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.btnFindMatch.Visible = False
        Me.ConfigSettingsManager1.SetControlGroup(Me.pageADProperties, "")
        Me.pageADProperties.Controls.Add(Me.exbrADOptions)
        Me.ConfigSettingsManager1.SetKey(Me.pageADProperties, "")
        Me.pageADProperties.Location = New System.Drawing.Point(1, 23)
        Me.pageADProperties.Name = "pageADProperties"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.pageADProperties, Nothing)
        Me.pageADProperties.Size = New System.Drawing.Size(688, 383)
        Appearance38.BackColor = System.Drawing.Color.White
        Me.exbrADOptions.Appearance = Appearance38
        Me.exbrADOptions.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.ConfigSettingsManager1.SetControlGroup(Me.exbrADOptions, "")
        Me.exbrADOptions.Controls.Add(Me.UltraExplorerBarContainerControl1)
        Me.exbrADOptions.Controls.Add(Me.UltraExplorerBarContainerControl2)
        Me.exbrADOptions.Dock = System.Windows.Forms.DockStyle.Fill
        UltraExplorerBarGroup8.Container = Me.UltraExplorerBarContainerControl1
        Appearance39.BackColor = System.Drawing.Color.White
        UltraExplorerBarGroup8.Settings.AppearancesLarge.ActiveAppearance = Appearance39
        Appearance40.BackColor = System.Drawing.Color.White
        UltraExplorerBarGroup8.Settings.AppearancesLarge.Appearance = Appearance40
        Appearance41.BackColor = System.Drawing.Color.White
        UltraExplorerBarGroup8.Settings.AppearancesLarge.HeaderAppearance = Appearance41
        Appearance42.BackColor = System.Drawing.Color.White
        UltraExplorerBarGroup8.Settings.AppearancesLarge.ItemAreaAppearance = Appearance42
        Appearance43.BackColor = System.Drawing.Color.White
        UltraExplorerBarGroup8.Settings.AppearancesSmall.ActiveAppearance = Appearance43
        UltraExplorerBarGroup8.Settings.ContainerHeight = 255
        UltraExplorerBarGroup8.Text = "Account Options"
        UltraExplorerBarGroup9.Container = Me.UltraExplorerBarContainerControl2
        UltraExplorerBarGroup9.Expanded = False
        UltraExplorerBarGroup9.Settings.ContainerHeight = 0
        UltraExplorerBarGroup9.Text = "User AD Profile Options"
        Me.exbrADOptions.Groups.AddRange(New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup() {UltraExplorerBarGroup8, UltraExplorerBarGroup9})
        Me.exbrADOptions.GroupSettings.AllowDrag = Infragistics.Win.DefaultableBoolean.[False]
        Me.exbrADOptions.GroupSettings.AllowEdit = Infragistics.Win.DefaultableBoolean.[False]
        Me.exbrADOptions.GroupSettings.AllowItemDrop = Infragistics.Win.DefaultableBoolean.[False]
        Me.exbrADOptions.GroupSettings.AllowItemUncheck = Infragistics.Win.DefaultableBoolean.[False]
        Me.exbrADOptions.GroupSettings.BorderStyleItemArea = Infragistics.Win.UIElementBorderStyle.Etched
        Me.exbrADOptions.GroupSettings.HeaderButtonStyle = Infragistics.Win.UIElementButtonStyle.ButtonSoft
        Me.exbrADOptions.GroupSettings.Style = Infragistics.Win.UltraWinExplorerBar.GroupStyle.ListView
        Me.ConfigSettingsManager1.SetKey(Me.exbrADOptions, "")
        Me.exbrADOptions.Location = New System.Drawing.Point(0, 0)
        Me.exbrADOptions.Name = "exbrADOptions"
        Me.exbrADOptions.NavigationMaxGroupHeaders = 2
        Me.ConfigSettingsManager1.SetPropertyNames(Me.exbrADOptions, Nothing)
        ScrollBarLook35.ViewStyle = Infragistics.Win.UltraWinScrollBar.ScrollBarViewStyle.VisualStudio2005
        Me.exbrADOptions.ScrollBarLook = ScrollBarLook35
        Me.exbrADOptions.Size = New System.Drawing.Size(688, 383)
        Me.exbrADOptions.TabIndex = 0
        Me.exbrADOptions.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        Me.exbrADOptions.UseAppStyling = False
        Me.exbrADOptions.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.exbrADOptions.ViewStyle = Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarViewStyle.OutlookNavigationPane
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraTabPageControl18, "")
        Me.UltraTabPageControl18.Controls.Add(Me.UltraExplorerBar4)
        Me.ConfigSettingsManager1.SetKey(Me.UltraTabPageControl18, "")
        Me.UltraTabPageControl18.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl18.Name = "UltraTabPageControl18"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraTabPageControl18, Nothing)
        Me.UltraTabPageControl18.Size = New System.Drawing.Size(688, 383)
        Appearance44.BackColor = System.Drawing.Color.White
        Me.UltraExplorerBar4.Appearance = Appearance44
        Me.UltraExplorerBar4.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraExplorerBar4, "")
        Me.UltraExplorerBar4.Controls.Add(Me.UltraExplorerBarContainerControl7)
        Me.UltraExplorerBar4.Controls.Add(Me.UltraExplorerBarContainerControl8)
        Me.UltraExplorerBar4.Dock = System.Windows.Forms.DockStyle.Fill
        UltraExplorerBarGroup10.Container = Me.UltraExplorerBarContainerControl7
        Appearance45.BackColor = System.Drawing.Color.White
        UltraExplorerBarGroup10.Settings.AppearancesLarge.ActiveAppearance = Appearance45
        Appearance46.BackColor = System.Drawing.Color.White
        UltraExplorerBarGroup10.Settings.AppearancesLarge.Appearance = Appearance46
        Appearance47.BackColor = System.Drawing.Color.White
        UltraExplorerBarGroup10.Settings.AppearancesLarge.HeaderAppearance = Appearance47
        Appearance48.BackColor = System.Drawing.Color.White
        UltraExplorerBarGroup10.Settings.AppearancesLarge.ItemAreaAppearance = Appearance48
        Appearance49.BackColor = System.Drawing.Color.White
        UltraExplorerBarGroup10.Settings.AppearancesSmall.ActiveAppearance = Appearance49
        UltraExplorerBarGroup10.Settings.ContainerHeight = 858
        UltraExplorerBarGroup10.Text = "Exchange General Settings"
        UltraExplorerBarGroup11.Container = Me.UltraExplorerBarContainerControl8
        UltraExplorerBarGroup11.Settings.ContainerHeight = 51
        UltraExplorerBarGroup11.Text = "Exchange Advanced"
        Me.UltraExplorerBar4.Groups.AddRange(New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup() {UltraExplorerBarGroup10, UltraExplorerBarGroup11})
        Me.UltraExplorerBar4.GroupSettings.AllowDrag = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraExplorerBar4.GroupSettings.AllowEdit = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraExplorerBar4.GroupSettings.AllowItemDrop = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraExplorerBar4.GroupSettings.AllowItemUncheck = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraExplorerBar4.GroupSettings.BorderStyleItemArea = Infragistics.Win.UIElementBorderStyle.Etched
        Me.UltraExplorerBar4.GroupSettings.HeaderButtonStyle = Infragistics.Win.UIElementButtonStyle.ButtonSoft
        Me.UltraExplorerBar4.GroupSettings.Style = Infragistics.Win.UltraWinExplorerBar.GroupStyle.ListView
        Me.ConfigSettingsManager1.SetKey(Me.UltraExplorerBar4, "")
        Me.UltraExplorerBar4.Location = New System.Drawing.Point(0, 0)
        Me.UltraExplorerBar4.Name = "UltraExplorerBar4"
        Me.UltraExplorerBar4.NavigationMaxGroupHeaders = 2
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraExplorerBar4, Nothing)
        ScrollBarLook36.ViewStyle = Infragistics.Win.UltraWinScrollBar.ScrollBarViewStyle.VisualStudio2005
        Me.UltraExplorerBar4.ScrollBarLook = ScrollBarLook36
        Me.UltraExplorerBar4.Size = New System.Drawing.Size(688, 383)
        Me.UltraExplorerBar4.TabIndex = 0
        Me.UltraExplorerBar4.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        Me.UltraExplorerBar4.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraExplorerBar4.ViewStyle = Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarViewStyle.OutlookNavigationPane
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraTabPageControl9, "")
        Me.UltraTabPageControl9.Controls.Add(Me.UltraExplorerBar2)
        Me.ConfigSettingsManager1.SetKey(Me.UltraTabPageControl9, "")
        Me.UltraTabPageControl9.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl9.Name = "UltraTabPageControl9"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraTabPageControl9, Nothing)
        Me.UltraTabPageControl9.Size = New System.Drawing.Size(688, 383)
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraExplorerBar2, "")
        Me.UltraExplorerBar2.Controls.Add(Me.UltraExplorerBarContainerControl4)
        Me.UltraExplorerBar2.Dock = System.Windows.Forms.DockStyle.Fill
        UltraExplorerBarGroup12.Container = Me.UltraExplorerBarContainerControl4
        UltraExplorerBarGroup12.Expanded = False
        UltraExplorerBarGroup12.Settings.ContainerHeight = 0
        UltraExplorerBarGroup12.Text = "Unified Messaging Options"
        Me.UltraExplorerBar2.Groups.AddRange(New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup() {UltraExplorerBarGroup12})
        Me.UltraExplorerBar2.GroupSettings.AllowDrag = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraExplorerBar2.GroupSettings.AllowEdit = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraExplorerBar2.GroupSettings.AllowItemDrop = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraExplorerBar2.GroupSettings.AllowItemUncheck = Infragistics.Win.DefaultableBoolean.[False]
        Appearance50.AlphaLevel = CType(75, Short)
        Appearance50.BackColor = System.Drawing.Color.FromArgb(CType(CType(3, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(195, Byte), Integer))
        Appearance50.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(212, Byte), Integer), CType(CType(248, Byte), Integer))
        Appearance50.BackGradientStyle = Infragistics.Win.GradientStyle.HorizontalBump
        Me.UltraExplorerBar2.GroupSettings.AppearancesSmall.Appearance = Appearance50
        Appearance51.AlphaLevel = CType(192, Short)
        Appearance51.BackColor = System.Drawing.Color.FromArgb(CType(CType(3, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(195, Byte), Integer))
        Appearance51.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(212, Byte), Integer), CType(CType(248, Byte), Integer))
        Appearance51.BackColorAlpha = Infragistics.Win.Alpha.Opaque
        Appearance51.BackGradientStyle = Infragistics.Win.GradientStyle.VerticalEtchedBump
        Appearance51.ForegroundAlpha = Infragistics.Win.Alpha.Transparent
        Me.UltraExplorerBar2.GroupSettings.AppearancesSmall.HeaderAppearance = Appearance51
        Me.UltraExplorerBar2.GroupSettings.BorderStyleItemArea = Infragistics.Win.UIElementBorderStyle.Etched
        Me.UltraExplorerBar2.GroupSettings.HeaderButtonStyle = Infragistics.Win.UIElementButtonStyle.ButtonSoft
        Me.UltraExplorerBar2.GroupSettings.Style = Infragistics.Win.UltraWinExplorerBar.GroupStyle.ListView
        Me.ConfigSettingsManager1.SetKey(Me.UltraExplorerBar2, "")
        Me.UltraExplorerBar2.Location = New System.Drawing.Point(0, 0)
        Me.UltraExplorerBar2.Name = "UltraExplorerBar2"
        Me.UltraExplorerBar2.NavigationMaxGroupHeaders = 2
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraExplorerBar2, Nothing)
        ScrollBarLook37.ViewStyle = Infragistics.Win.UltraWinScrollBar.ScrollBarViewStyle.VisualStudio2005
        Me.UltraExplorerBar2.ScrollBarLook = ScrollBarLook37
        Me.UltraExplorerBar2.Size = New System.Drawing.Size(688, 383)
        Me.UltraExplorerBar2.TabIndex = 0
        Me.UltraExplorerBar2.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraExplorerBar2.ViewStyle = Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarViewStyle.Outlook
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraTabPageControl17, "")
        Me.UltraTabPageControl17.Controls.Add(Me.UltraExplorerBar3)
        Me.ConfigSettingsManager1.SetKey(Me.UltraTabPageControl17, "")
        Me.UltraTabPageControl17.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl17.Name = "UltraTabPageControl17"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraTabPageControl17, Nothing)
        Me.UltraTabPageControl17.Size = New System.Drawing.Size(688, 383)
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraExplorerBar3, "")
        Me.UltraExplorerBar3.Controls.Add(Me.UltraExplorerBarContainerControl5)
        Me.UltraExplorerBar3.Controls.Add(Me.UltraExplorerBarContainerControl6)
        Me.UltraExplorerBar3.Dock = System.Windows.Forms.DockStyle.Fill
        UltraExplorerBarGroup13.Container = Me.UltraExplorerBarContainerControl5
        UltraExplorerBarGroup13.Expanded = False
        UltraExplorerBarGroup13.Settings.ContainerHeight = 0
        UltraExplorerBarGroup13.Text = "ActiveSync Options"
        UltraExplorerBarGroup14.Container = Me.UltraExplorerBarContainerControl6
        UltraExplorerBarGroup14.Expanded = False
        UltraExplorerBarGroup14.Settings.ContainerHeight = 0
        UltraExplorerBarGroup14.Text = "Messaging Records Management (MRM)"
        Me.UltraExplorerBar3.Groups.AddRange(New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup() {UltraExplorerBarGroup13, UltraExplorerBarGroup14})
        Me.UltraExplorerBar3.GroupSettings.AllowDrag = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraExplorerBar3.GroupSettings.AllowEdit = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraExplorerBar3.GroupSettings.AllowItemDrop = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraExplorerBar3.GroupSettings.AllowItemUncheck = Infragistics.Win.DefaultableBoolean.[False]
        Appearance52.AlphaLevel = CType(75, Short)
        Appearance52.BackColor = System.Drawing.Color.FromArgb(CType(CType(3, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(195, Byte), Integer))
        Appearance52.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(212, Byte), Integer), CType(CType(248, Byte), Integer))
        Appearance52.BackGradientStyle = Infragistics.Win.GradientStyle.HorizontalBump
        Me.UltraExplorerBar3.GroupSettings.AppearancesSmall.Appearance = Appearance52
        Appearance53.AlphaLevel = CType(192, Short)
        Appearance53.BackColor = System.Drawing.Color.FromArgb(CType(CType(3, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(195, Byte), Integer))
        Appearance53.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(212, Byte), Integer), CType(CType(248, Byte), Integer))
        Appearance53.BackColorAlpha = Infragistics.Win.Alpha.Opaque
        Appearance53.BackGradientStyle = Infragistics.Win.GradientStyle.VerticalEtchedBump
        Appearance53.ForegroundAlpha = Infragistics.Win.Alpha.Transparent
        Me.UltraExplorerBar3.GroupSettings.AppearancesSmall.HeaderAppearance = Appearance53
        Me.UltraExplorerBar3.GroupSettings.BorderStyleItemArea = Infragistics.Win.UIElementBorderStyle.Etched
        Me.UltraExplorerBar3.GroupSettings.HeaderButtonStyle = Infragistics.Win.UIElementButtonStyle.ButtonSoft
        Me.UltraExplorerBar3.GroupSettings.Style = Infragistics.Win.UltraWinExplorerBar.GroupStyle.ListView
        Me.ConfigSettingsManager1.SetKey(Me.UltraExplorerBar3, "")
        Me.UltraExplorerBar3.Location = New System.Drawing.Point(0, 0)
        Me.UltraExplorerBar3.Name = "UltraExplorerBar3"
        Me.UltraExplorerBar3.NavigationMaxGroupHeaders = 2
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraExplorerBar3, Nothing)
        ScrollBarLook38.ViewStyle = Infragistics.Win.UltraWinScrollBar.ScrollBarViewStyle.VisualStudio2005
        Me.UltraExplorerBar3.ScrollBarLook = ScrollBarLook38
        Me.UltraExplorerBar3.Size = New System.Drawing.Size(688, 383)
        Me.UltraExplorerBar3.TabIndex = 0
        Me.UltraExplorerBar3.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraExplorerBar3.ViewStyle = Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarViewStyle.Outlook
        Me.ConfigSettingsManager1.SetControlGroup(Me.pageGeneralMigrationOptions, "")
        Me.pageGeneralMigrationOptions.Controls.Add(Me.lblOffice365UsageText)
        Me.pageGeneralMigrationOptions.Controls.Add(Me.cboUserLocation)
        Me.pageGeneralMigrationOptions.Controls.Add(Me.lblO365Usage)
        Me.pageGeneralMigrationOptions.Controls.Add(Me.UltraLabel91)
        Me.pageGeneralMigrationOptions.Controls.Add(Me.chkMigrateSendAs)
        Me.pageGeneralMigrationOptions.Controls.Add(Me.lblTargetCASExclusionsExist)
        Me.pageGeneralMigrationOptions.Controls.Add(Me.gbExchange2010MailboxType)
        Me.pageGeneralMigrationOptions.Controls.Add(Me.btnManageTargetCASExclusions)
        Me.pageGeneralMigrationOptions.Controls.Add(Me.lblSourceCASExclusionsExist)
        Me.pageGeneralMigrationOptions.Controls.Add(Me.UltraLabel36)
        Me.pageGeneralMigrationOptions.Controls.Add(Me.chkMigADMailboxRights)
        Me.pageGeneralMigrationOptions.Controls.Add(Me.btnManageSourceCASExclusions)
        Me.pageGeneralMigrationOptions.Controls.Add(Me.lblDisbaleSourceWindowsAccount)
        Me.pageGeneralMigrationOptions.Controls.Add(Me.UltraLabel24)
        Me.pageGeneralMigrationOptions.Controls.Add(Me.chkDisableSourceWindowsAccount)
        Me.pageGeneralMigrationOptions.Controls.Add(Me.chkInstallPerformanceCounters)
        Me.pageGeneralMigrationOptions.Controls.Add(Me.chkPreserveLegacyDN)
        Me.ConfigSettingsManager1.SetKey(Me.pageGeneralMigrationOptions, "")
        Me.pageGeneralMigrationOptions.Location = New System.Drawing.Point(1, 43)
        Me.pageGeneralMigrationOptions.Name = "pageGeneralMigrationOptions"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.pageGeneralMigrationOptions, Nothing)
        Me.pageGeneralMigrationOptions.Size = New System.Drawing.Size(689, 367)
        Appearance54.BackColor = System.Drawing.Color.Transparent
        Appearance54.FontData.Name = "Segoe UI"
        Me.lblOffice365UsageText.Appearance = Appearance54
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblOffice365UsageText, "")
        Me.ConfigSettingsManager1.SetKey(Me.lblOffice365UsageText, "")
        Me.lblOffice365UsageText.Location = New System.Drawing.Point(40, 201)
        Me.lblOffice365UsageText.Name = "lblOffice365UsageText"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblOffice365UsageText, Nothing)
        Me.lblOffice365UsageText.Size = New System.Drawing.Size(635, 35)
        Me.lblOffice365UsageText.TabIndex = 22
        Me.lblOffice365UsageText.Text = "This default setting will be used when the target Office 365 user does not have a" & _
    " Usage Location already set."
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
        Appearance55.BackColor = System.Drawing.Color.Transparent
        Appearance55.FontData.Name = "Segoe UI"
        Me.UltraLabel91.Appearance = Appearance55
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel91, "")
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel91, "")
        Me.UltraLabel91.Location = New System.Drawing.Point(38, 78)
        Me.UltraLabel91.Name = "UltraLabel91"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel91, Nothing)
        Me.UltraLabel91.Size = New System.Drawing.Size(480, 22)
        Me.UltraLabel91.TabIndex = 3
        Me.UltraLabel91.Text = "This option will migrate non-inherited Send-As permissions from the source object" & _
    " to the target."
        Me.UltraLabel91.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        Appearance56.FontData.Name = "Segoe UI"
        Me.chkMigrateSendAs.Appearance = Appearance56
        Me.chkMigrateSendAs.BackColor = System.Drawing.Color.Transparent
        Me.chkMigrateSendAs.BackColorInternal = System.Drawing.Color.Transparent
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkMigrateSendAs, "")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkMigrateSendAs, True)
        Me.ConfigSettingsManager1.SetKey(Me.chkMigrateSendAs, "")
        Me.chkMigrateSendAs.Location = New System.Drawing.Point(18, 55)
        Me.chkMigrateSendAs.Name = "chkMigrateSendAs"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkMigrateSendAs, New String() {"checked"})
        Me.chkMigrateSendAs.Size = New System.Drawing.Size(531, 21)
        Me.chkMigrateSendAs.TabIndex = 2
        Me.chkMigrateSendAs.Text = "Migrate Active Directory Send-As permission from source user to target user."
        Me.chkMigrateSendAs.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        Appearance57.FontData.Name = "Segoe UI"
        Appearance57.FontData.SizeInPoints = 8.0!
        Appearance57.ForeColor = System.Drawing.Color.Red
        Me.lblTargetCASExclusionsExist.Appearance = Appearance57
        Me.lblTargetCASExclusionsExist.AutoSize = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblTargetCASExclusionsExist, "")
        Me.lblTargetCASExclusionsExist.Font = New System.Drawing.Font("Segoe UI", 12.0!)
        Me.ConfigSettingsManager1.SetKey(Me.lblTargetCASExclusionsExist, "")
        Me.lblTargetCASExclusionsExist.Location = New System.Drawing.Point(600, 317)
        Me.lblTargetCASExclusionsExist.Name = "lblTargetCASExclusionsExist"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblTargetCASExclusionsExist, Nothing)
        Me.lblTargetCASExclusionsExist.Size = New System.Drawing.Size(78, 16)
        Me.lblTargetCASExclusionsExist.TabIndex = 11
        Me.lblTargetCASExclusionsExist.Text = "Exclusions Exist"
        Me.lblTargetCASExclusionsExist.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        Me.lblTargetCASExclusionsExist.Visible = False
        Me.ConfigSettingsManager1.SetControlGroup(Me.gbExchange2010MailboxType, "")
        Me.gbExchange2010MailboxType.Controls.Add(Me.lblMailboxTypeEx2010)
        Me.gbExchange2010MailboxType.Controls.Add(Me.cboTargetmailboxtype)
        Me.ConfigSettingsManager1.SetKey(Me.gbExchange2010MailboxType, "")
        Me.gbExchange2010MailboxType.Location = New System.Drawing.Point(18, 189)
        Me.gbExchange2010MailboxType.Name = "gbExchange2010MailboxType"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.gbExchange2010MailboxType, Nothing)
        Me.gbExchange2010MailboxType.Size = New System.Drawing.Size(546, 101)
        Me.gbExchange2010MailboxType.TabIndex = 7
        Me.gbExchange2010MailboxType.TabStop = False
        Me.gbExchange2010MailboxType.Text = "Target Mailbox Type"
        Me.gbExchange2010MailboxType.Visible = False
        Appearance58.BackColor = System.Drawing.Color.Transparent
        Appearance58.FontData.Name = "Segoe UI"
        Me.lblMailboxTypeEx2010.Appearance = Appearance58
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblMailboxTypeEx2010, "")
        Me.ConfigSettingsManager1.SetKey(Me.lblMailboxTypeEx2010, "")
        Me.lblMailboxTypeEx2010.Location = New System.Drawing.Point(14, 23)
        Me.lblMailboxTypeEx2010.Name = "lblMailboxTypeEx2010"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblMailboxTypeEx2010, Nothing)
        Me.lblMailboxTypeEx2010.Size = New System.Drawing.Size(526, 35)
        Me.lblMailboxTypeEx2010.TabIndex = 0
        Me.lblMailboxTypeEx2010.Text = "By default, all mailboxes are created as normal Exchange mailboxes. Use the drop " & _
    "down below to specify one of the other Exchange mailbox types. Note: This will a" & _
    "pply to all mailboxes in this batch."
        Me.lblMailboxTypeEx2010.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        Me.ConfigSettingsManager1.SetControlGroup(Me.cboTargetmailboxtype, "")
        Me.cboTargetmailboxtype.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ConfigSettingsManager1.SetEnabled(Me.cboTargetmailboxtype, True)
        Me.cboTargetmailboxtype.FormattingEnabled = True
        Me.cboTargetmailboxtype.Items.AddRange(New Object() {"Normal", "Room", "Shared", "Equipment"})
        Me.ConfigSettingsManager1.SetKey(Me.cboTargetmailboxtype, "")
        Me.cboTargetmailboxtype.Location = New System.Drawing.Point(14, 62)
        Me.cboTargetmailboxtype.Name = "cboTargetmailboxtype"
        Me.ConfigSettingsManager1.SetNotifyAfterRestore(Me.cboTargetmailboxtype, True)
        Me.ConfigSettingsManager1.SetNotifyBeforeRestore(Me.cboTargetmailboxtype, True)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.cboTargetmailboxtype, New String() {"text"})
        Me.cboTargetmailboxtype.Size = New System.Drawing.Size(168, 21)
        Me.cboTargetmailboxtype.TabIndex = 1
        Me.btnManageTargetCASExclusions.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ConfigSettingsManager1.SetControlGroup(Me.btnManageTargetCASExclusions, "")
        Me.ConfigSettingsManager1.SetKey(Me.btnManageTargetCASExclusions, "")
        Me.btnManageTargetCASExclusions.Location = New System.Drawing.Point(475, 333)
        Me.btnManageTargetCASExclusions.Name = "btnManageTargetCASExclusions"
        Me.btnManageTargetCASExclusions.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.ProfessionalSystem
        Me.ConfigSettingsManager1.SetPropertyNames(Me.btnManageTargetCASExclusions, Nothing)
        Me.btnManageTargetCASExclusions.Size = New System.Drawing.Size(205, 25)
        Me.btnManageTargetCASExclusions.TabIndex = 13
        UltraToolTipInfo3.ToolTipText = "Manage a list of CASs or shared names that should not be used when migrating."
        UltraToolTipInfo3.ToolTipTitle = "Exclude servers or names from use"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.btnManageTargetCASExclusions, UltraToolTipInfo3)
        Me.btnManageTargetCASExclusions.Values.Image = Global.UI.My.Resources.Resources.Right_Arrow_blue
        Me.btnManageTargetCASExclusions.Values.Text = "Manage Target CAS Exclusions"
        Me.btnManageTargetCASExclusions.Visible = False
        Appearance59.FontData.Name = "Segoe UI"
        Appearance59.FontData.SizeInPoints = 8.0!
        Appearance59.ForeColor = System.Drawing.Color.Red
        Me.lblSourceCASExclusionsExist.Appearance = Appearance59
        Me.lblSourceCASExclusionsExist.AutoSize = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblSourceCASExclusionsExist, "")
        Me.lblSourceCASExclusionsExist.Font = New System.Drawing.Font("Segoe UI", 8.0!)
        Me.ConfigSettingsManager1.SetKey(Me.lblSourceCASExclusionsExist, "")
        Me.lblSourceCASExclusionsExist.Location = New System.Drawing.Point(9, 317)
        Me.lblSourceCASExclusionsExist.Name = "lblSourceCASExclusionsExist"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblSourceCASExclusionsExist, Nothing)
        Me.lblSourceCASExclusionsExist.Size = New System.Drawing.Size(78, 16)
        Me.lblSourceCASExclusionsExist.TabIndex = 10
        Me.lblSourceCASExclusionsExist.Text = "Exclusions Exist"
        Me.lblSourceCASExclusionsExist.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        Me.lblSourceCASExclusionsExist.Visible = False
        Appearance60.BackColor = System.Drawing.Color.Transparent
        Appearance60.FontData.Name = "Segoe UI"
        Me.UltraLabel36.Appearance = Appearance60
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel36, "")
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel36, "")
        Me.UltraLabel36.Location = New System.Drawing.Point(38, 33)
        Me.UltraLabel36.Name = "UltraLabel36"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel36, Nothing)
        Me.UltraLabel36.Size = New System.Drawing.Size(526, 22)
        Me.UltraLabel36.TabIndex = 1
        Me.UltraLabel36.Text = "This option will migrate non-inherited Full-Access permissions from the source ob" & _
    "ject to the target."
        Me.UltraLabel36.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        Appearance61.FontData.Name = "Segoe UI"
        Me.chkMigADMailboxRights.Appearance = Appearance61
        Me.chkMigADMailboxRights.BackColor = System.Drawing.Color.Transparent
        Me.chkMigADMailboxRights.BackColorInternal = System.Drawing.Color.Transparent
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkMigADMailboxRights, "")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkMigADMailboxRights, True)
        Me.ConfigSettingsManager1.SetKey(Me.chkMigADMailboxRights, "")
        Me.chkMigADMailboxRights.Location = New System.Drawing.Point(18, 10)
        Me.chkMigADMailboxRights.Name = "chkMigADMailboxRights"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkMigADMailboxRights, New String() {"checked"})
        Me.chkMigADMailboxRights.Size = New System.Drawing.Size(531, 21)
        Me.chkMigADMailboxRights.TabIndex = 0
        Me.chkMigADMailboxRights.Text = "Migrate Exchange Full-Access permissions (Exchange Advanced/Mailbox Rights)"
        Me.chkMigADMailboxRights.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        Me.btnManageSourceCASExclusions.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ConfigSettingsManager1.SetControlGroup(Me.btnManageSourceCASExclusions, "")
        Me.ConfigSettingsManager1.SetKey(Me.btnManageSourceCASExclusions, "")
        Me.btnManageSourceCASExclusions.Location = New System.Drawing.Point(9, 333)
        Me.btnManageSourceCASExclusions.Name = "btnManageSourceCASExclusions"
        Me.btnManageSourceCASExclusions.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.ProfessionalSystem
        Me.ConfigSettingsManager1.SetPropertyNames(Me.btnManageSourceCASExclusions, Nothing)
        Me.btnManageSourceCASExclusions.Size = New System.Drawing.Size(202, 25)
        Me.btnManageSourceCASExclusions.TabIndex = 12
        UltraToolTipInfo4.ToolTipText = "Manage a list of CASs or shared names that should not be used when migrating."
        UltraToolTipInfo4.ToolTipTitle = "Exclude servers or names from use"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.btnManageSourceCASExclusions, UltraToolTipInfo4)
        Me.btnManageSourceCASExclusions.Values.Image = Global.UI.My.Resources.Resources.Right_Arrow_blue
        Me.btnManageSourceCASExclusions.Values.Text = "Manage Source CAS Exclusions"
        Me.btnManageSourceCASExclusions.Visible = False
        Appearance62.BackColor = System.Drawing.Color.Transparent
        Appearance62.FontData.Name = "Segoe UI"
        Me.lblDisbaleSourceWindowsAccount.Appearance = Appearance62
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblDisbaleSourceWindowsAccount, "")
        Me.ConfigSettingsManager1.SetKey(Me.lblDisbaleSourceWindowsAccount, "")
        Me.lblDisbaleSourceWindowsAccount.Location = New System.Drawing.Point(42, 129)
        Me.lblDisbaleSourceWindowsAccount.Name = "lblDisbaleSourceWindowsAccount"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblDisbaleSourceWindowsAccount, Nothing)
        Me.lblDisbaleSourceWindowsAccount.Size = New System.Drawing.Size(635, 54)
        Me.lblDisbaleSourceWindowsAccount.TabIndex = 5
        Me.lblDisbaleSourceWindowsAccount.Text = resources.GetString("lblDisbaleSourceWindowsAccount.Text")
        Appearance63.BackColor = System.Drawing.Color.Transparent
        Me.UltraLabel24.Appearance = Appearance63
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel24, "")
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel24, "")
        Me.UltraLabel24.Location = New System.Drawing.Point(32, 256)
        Me.UltraLabel24.Name = "UltraLabel24"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel24, Nothing)
        Me.UltraLabel24.Size = New System.Drawing.Size(645, 43)
        Me.UltraLabel24.TabIndex = 8
        Me.UltraLabel24.Text = resources.GetString("UltraLabel24.Text")
        Me.UltraLabel24.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        Me.UltraLabel24.Visible = False
        Appearance64.FontData.Name = "Segoe UI"
        Me.chkDisableSourceWindowsAccount.Appearance = Appearance64
        Me.chkDisableSourceWindowsAccount.BackColor = System.Drawing.Color.Transparent
        Me.chkDisableSourceWindowsAccount.BackColorInternal = System.Drawing.Color.Transparent
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkDisableSourceWindowsAccount, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkDisableSourceWindowsAccount, True)
        Me.ConfigSettingsManager1.SetKey(Me.chkDisableSourceWindowsAccount, "")
        Me.chkDisableSourceWindowsAccount.Location = New System.Drawing.Point(18, 109)
        Me.chkDisableSourceWindowsAccount.Name = "chkDisableSourceWindowsAccount"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkDisableSourceWindowsAccount, New String() {"checked"})
        Me.chkDisableSourceWindowsAccount.Size = New System.Drawing.Size(361, 17)
        Me.chkDisableSourceWindowsAccount.TabIndex = 4
        Me.chkDisableSourceWindowsAccount.Text = "Disable source windows account post migration"
        Me.chkDisableSourceWindowsAccount.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        Appearance65.TextVAlignAsString = "Bottom"
        Me.chkInstallPerformanceCounters.Appearance = Appearance65
        Me.chkInstallPerformanceCounters.BackColor = System.Drawing.Color.Transparent
        Me.chkInstallPerformanceCounters.BackColorInternal = System.Drawing.Color.Transparent
        Me.chkInstallPerformanceCounters.Checked = True
        Me.chkInstallPerformanceCounters.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkInstallPerformanceCounters, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkInstallPerformanceCounters, True)
        Me.chkInstallPerformanceCounters.Enabled = False
        Me.ConfigSettingsManager1.SetKey(Me.chkInstallPerformanceCounters, "")
        Me.chkInstallPerformanceCounters.Location = New System.Drawing.Point(570, 139)
        Me.chkInstallPerformanceCounters.Name = "chkInstallPerformanceCounters"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkInstallPerformanceCounters, New String() {"checked"})
        Me.chkInstallPerformanceCounters.Size = New System.Drawing.Size(83, 32)
        Me.chkInstallPerformanceCounters.TabIndex = 6
        Me.chkInstallPerformanceCounters.Text = "Install migration performance counters on this computer for monitoring Migration " & _
    "related performance with Performance monitor or Microsoft Operation Manager."
        Me.chkInstallPerformanceCounters.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        Me.chkInstallPerformanceCounters.Visible = False
        Me.chkPreserveLegacyDN.BackColor = System.Drawing.Color.Transparent
        Me.chkPreserveLegacyDN.BackColorInternal = System.Drawing.Color.Transparent
        Me.chkPreserveLegacyDN.Checked = True
        Me.chkPreserveLegacyDN.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkPreserveLegacyDN, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkPreserveLegacyDN, True)
        Me.ConfigSettingsManager1.SetKey(Me.chkPreserveLegacyDN, "")
        Me.chkPreserveLegacyDN.Location = New System.Drawing.Point(8, 296)
        Me.chkPreserveLegacyDN.Name = "chkPreserveLegacyDN"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkPreserveLegacyDN, New String() {"checked"})
        Me.chkPreserveLegacyDN.Size = New System.Drawing.Size(361, 17)
        Me.chkPreserveLegacyDN.TabIndex = 9
        Me.chkPreserveLegacyDN.Text = "Preserve existing legacy exchange DN on target object, if any"
        Me.chkPreserveLegacyDN.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        Me.chkPreserveLegacyDN.Visible = False
        Me.ConfigSettingsManager1.SetControlGroup(Me.pageMailboxOwnership, "")
        Me.pageMailboxOwnership.Controls.Add(Me.btnChangeLinkedCreds)
        Me.pageMailboxOwnership.Controls.Add(Me.CmdAssocSelectCredentials)
        Me.pageMailboxOwnership.Controls.Add(Me.ChkUseExistingAssocAccount)
        Me.pageMailboxOwnership.Controls.Add(Me.UltraLabel83)
        Me.pageMailboxOwnership.Controls.Add(Me.chkAssignWindowAccountRights)
        Me.pageMailboxOwnership.Controls.Add(Me.ChkCreateLinkEdMailboxesEx2007)
        Me.pageMailboxOwnership.Controls.Add(Me.ChkCreateAssociatedExternalAccount)
        Me.ConfigSettingsManager1.SetKey(Me.pageMailboxOwnership, "")
        Me.pageMailboxOwnership.Location = New System.Drawing.Point(-10000, -10000)
        Me.pageMailboxOwnership.Name = "pageMailboxOwnership"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.pageMailboxOwnership, Nothing)
        Me.pageMailboxOwnership.Size = New System.Drawing.Size(689, 367)
        Me.btnChangeLinkedCreds.AutoSize = True
        Me.btnChangeLinkedCreds.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ConfigSettingsManager1.SetControlGroup(Me.btnChangeLinkedCreds, "")
        Me.btnChangeLinkedCreds.Enabled = False
        Me.ConfigSettingsManager1.SetKey(Me.btnChangeLinkedCreds, "")
        Me.btnChangeLinkedCreds.Location = New System.Drawing.Point(66, 137)
        Me.btnChangeLinkedCreds.Name = "btnChangeLinkedCreds"
        Me.btnChangeLinkedCreds.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.ProfessionalSystem
        Me.ConfigSettingsManager1.SetPropertyNames(Me.btnChangeLinkedCreds, Nothing)
        Me.btnChangeLinkedCreds.Size = New System.Drawing.Size(314, 24)
        Me.btnChangeLinkedCreds.TabIndex = 4
        Me.btnChangeLinkedCreds.Values.Image = Global.UI.My.Resources.Resources.ImportfromPUF
        Me.btnChangeLinkedCreds.Values.Text = "Specify/Change Linked DC and/or LinkedCredentials"
        Me.btnChangeLinkedCreds.Visible = False
        Me.CmdAssocSelectCredentials.AutoSize = True
        Me.CmdAssocSelectCredentials.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ConfigSettingsManager1.SetControlGroup(Me.CmdAssocSelectCredentials, "")
        Me.CmdAssocSelectCredentials.Enabled = False
        Me.ConfigSettingsManager1.SetKey(Me.CmdAssocSelectCredentials, "")
        Me.CmdAssocSelectCredentials.Location = New System.Drawing.Point(65, 192)
        Me.CmdAssocSelectCredentials.Name = "CmdAssocSelectCredentials"
        Me.CmdAssocSelectCredentials.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.ProfessionalSystem
        Me.ConfigSettingsManager1.SetPropertyNames(Me.CmdAssocSelectCredentials, Nothing)
        Me.CmdAssocSelectCredentials.Size = New System.Drawing.Size(392, 24)
        Me.CmdAssocSelectCredentials.TabIndex = 6
        Me.CmdAssocSelectCredentials.Values.Image = Global.UI.My.Resources.Resources.ImportfromPUF
        Me.CmdAssocSelectCredentials.Values.Text = "Specify/Change domain credentials for associated account domain"
        Appearance66.FontData.Name = "Segoe UI"
        Me.ChkUseExistingAssocAccount.Appearance = Appearance66
        Me.ChkUseExistingAssocAccount.BackColor = System.Drawing.Color.Transparent
        Me.ChkUseExistingAssocAccount.BackColorInternal = System.Drawing.Color.Transparent
        Me.ConfigSettingsManager1.SetControlGroup(Me.ChkUseExistingAssocAccount, "")
        Me.ConfigSettingsManager1.SetEnabled(Me.ChkUseExistingAssocAccount, True)
        Me.ChkUseExistingAssocAccount.Enabled = False
        Me.ConfigSettingsManager1.SetKey(Me.ChkUseExistingAssocAccount, "")
        Me.ChkUseExistingAssocAccount.Location = New System.Drawing.Point(45, 170)
        Me.ChkUseExistingAssocAccount.Name = "ChkUseExistingAssocAccount"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.ChkUseExistingAssocAccount, New String() {"checked"})
        Me.ChkUseExistingAssocAccount.Size = New System.Drawing.Size(517, 19)
        Me.ChkUseExistingAssocAccount.TabIndex = 5
        Me.ChkUseExistingAssocAccount.Text = "Use existing associated account on source object - not the windows account hostin" & _
    "g the mailbox."
        Me.ChkUseExistingAssocAccount.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        Appearance67.BackColor = System.Drawing.Color.Transparent
        Appearance67.FontData.Name = "Segoe UI"
        Appearance67.FontData.SizeInPoints = 8.0!
        Me.UltraLabel83.Appearance = Appearance67
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel83, "")
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel83, "")
        Me.UltraLabel83.Location = New System.Drawing.Point(15, 20)
        Me.UltraLabel83.Name = "UltraLabel83"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel83, Nothing)
        Me.UltraLabel83.Size = New System.Drawing.Size(655, 60)
        Me.UltraLabel83.TabIndex = 0
        Me.UltraLabel83.Text = resources.GetString("UltraLabel83.Text")
        Me.UltraLabel83.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        Appearance68.FontData.Name = "Segoe UI"
        Me.chkAssignWindowAccountRights.Appearance = Appearance68
        Me.chkAssignWindowAccountRights.BackColor = System.Drawing.Color.Transparent
        Me.chkAssignWindowAccountRights.BackColorInternal = System.Drawing.Color.Transparent
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkAssignWindowAccountRights, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkAssignWindowAccountRights, True)
        Me.ConfigSettingsManager1.SetKey(Me.chkAssignWindowAccountRights, "")
        Me.chkAssignWindowAccountRights.Location = New System.Drawing.Point(9, 83)
        Me.chkAssignWindowAccountRights.Name = "chkAssignWindowAccountRights"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkAssignWindowAccountRights, New String() {"checked"})
        Me.chkAssignWindowAccountRights.Size = New System.Drawing.Size(508, 16)
        Me.chkAssignWindowAccountRights.TabIndex = 1
        Me.chkAssignWindowAccountRights.Text = "Assign each source windows account Full Mailbox Rights to logon to the target mail" & _
    "box object"
        Me.chkAssignWindowAccountRights.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        Appearance69.FontData.Name = "Segoe UI"
        Me.ChkCreateLinkEdMailboxesEx2007.Appearance = Appearance69
        Me.ChkCreateLinkEdMailboxesEx2007.BackColor = System.Drawing.Color.Transparent
        Me.ChkCreateLinkEdMailboxesEx2007.BackColorInternal = System.Drawing.Color.Transparent
        Me.ConfigSettingsManager1.SetControlGroup(Me.ChkCreateLinkEdMailboxesEx2007, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.ChkCreateLinkEdMailboxesEx2007, True)
        Me.ChkCreateLinkEdMailboxesEx2007.Enabled = False
        Me.ConfigSettingsManager1.SetKey(Me.ChkCreateLinkEdMailboxesEx2007, "")
        Me.ChkCreateLinkEdMailboxesEx2007.Location = New System.Drawing.Point(19, 106)
        Me.ChkCreateLinkEdMailboxesEx2007.Name = "ChkCreateLinkEdMailboxesEx2007"
    End Sub
End Class
