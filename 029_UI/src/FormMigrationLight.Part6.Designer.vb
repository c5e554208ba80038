' FormMigrationLight layout: welcome, platform and source-server pages, the Unified Messaging and ActiveSync option bars and the event-script controls, taken from FormMigration's designer for the controls the light form declares (the script picker's event list is left out).
Partial Class FormMigrationLight

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart6()
        Dim UltraExplorerBarGroup12 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup()
        Dim Appearance50 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance51 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ScrollBarLook37 As Infragistics.Win.UltraWinScrollBar.ScrollBarLook = New Infragistics.Win.UltraWinScrollBar.ScrollBarLook()
        Dim UltraExplorerBarGroup13 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup()
        Dim UltraExplorerBarGroup14 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup()
        Dim Appearance52 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance53 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ScrollBarLook38 As Infragistics.Win.UltraWinScrollBar.ScrollBarLook = New Infragistics.Win.UltraWinScrollBar.ScrollBarLook()
        Dim ultraToolTipInfo2 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Cancel Changes", Infragistics.Win.ToolTipImage.[Default], Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMigrationLight))
        Dim ultraToolTipInfo4 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Save Changes", Infragistics.Win.ToolTipImage.[Default], Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim ultraToolTipInfo12 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Cancel Changes", Infragistics.Win.ToolTipImage.[Default], Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim ultraToolTipInfo14 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Save Changes", Infragistics.Win.ToolTipImage.[Default], Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance103 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance105 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance10 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance37 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance41 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance42 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance48 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance16 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance18 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance102 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance72 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Me.UltraTabPageControl9.Controls.Add(Me.UltraExplorerBar2)
        Me.UltraExplorerBar2.Controls.Add(Me.UltraExplorerBarContainerControl4)
        Me.UltraTabPageControl17.Controls.Add(Me.UltraExplorerBar3)
        Me.UltraExplorerBar3.Controls.Add(Me.UltraExplorerBarContainerControl5)
        Me.UltraExplorerBar3.Controls.Add(Me.UltraExplorerBarContainerControl6)
        '
        'UltraTabPageControl9
        '
        Me.UltraTabPageControl9.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl9.Name = "UltraTabPageControl9"
        Me.UltraTabPageControl9.Size = New System.Drawing.Size(688, 383)
        '
        'UltraExplorerBar2
        '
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
        Me.UltraExplorerBar2.Location = New System.Drawing.Point(0, 0)
        Me.UltraExplorerBar2.Name = "UltraExplorerBar2"
        Me.UltraExplorerBar2.NavigationMaxGroupHeaders = 2
        Me.UltraExplorerBar2.ScrollBarLook = ScrollBarLook37
        Me.UltraExplorerBar2.Size = New System.Drawing.Size(688, 383)
        Me.UltraExplorerBar2.TabIndex = 0
        Me.UltraExplorerBar2.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraExplorerBar2.ViewStyle = Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarViewStyle.Outlook
        '
        'UltraTabPageControl17
        '
        Me.UltraTabPageControl17.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl17.Name = "UltraTabPageControl17"
        Me.UltraTabPageControl17.Size = New System.Drawing.Size(688, 383)
        '
        'UltraExplorerBar3
        '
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
        Me.UltraExplorerBar3.Location = New System.Drawing.Point(0, 0)
        Me.UltraExplorerBar3.Name = "UltraExplorerBar3"
        Me.UltraExplorerBar3.NavigationMaxGroupHeaders = 2
        Me.UltraExplorerBar3.ScrollBarLook = ScrollBarLook38
        Me.UltraExplorerBar3.Size = New System.Drawing.Size(688, 383)
        Me.UltraExplorerBar3.TabIndex = 0
        Me.UltraExplorerBar3.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraExplorerBar3.ViewStyle = Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarViewStyle.Outlook
        Me.UltraTabPageControl22.Controls.Add(Me.UltraTabControl4)
        Me.UltraTabPageControl22.Controls.Add(Me.lblScriptingDescription)
        Me.UltraTabPageControl22.Controls.Add(Me.lblScriptingAccessLevelSource)
        Me.UltraTabPageControl22.Controls.Add(Me.KryptonLabel7)
        Me.UltraTabPageControl22.Controls.Add(Me.KryptonLabel8)
        Me.UltraTabPageControl22.Controls.Add(Me.lblScriptingAccessLevelTarget)
        Me.UltraTabPageControl22.Controls.Add(Me.KryptonLabel6)
        Me.UltraTabPageControl22.Controls.Add(Me.btnScriptingTargetAccessLevel)
        Me.UltraTabPageControl22.Controls.Add(Me.btnClearEventPackage)
        Me.UltraTabPageControl22.Controls.Add(Me.btnSaveEventPackage)
        Me.UltraTabPageControl22.Controls.Add(Me.btnLoadEventPackage)
        Me.UltraTabPageControl22.Controls.Add(Me.KryptonWrapLabel2)
        Me.UltraTabControl4.Controls.Add(Me.UltraTabSharedControlsPage5)
        Me.UltraTabControl4.Controls.Add(Me.UltraTabPageControl23)
        '
        'ScriptPickerControl
        '
        Me.ScriptPickerControl.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ScriptPickerControl.Location = New System.Drawing.Point(10, 105)
        Me.ScriptPickerControl.MaximumSize = New System.Drawing.Size(0, 58)
        Me.ScriptPickerControl.MinimumSize = New System.Drawing.Size(300, 58)
        Me.ScriptPickerControl.Name = "ScriptPickerControl"
        Me.ScriptPickerControl.PersistedStorageFileLocation = ""
        Me.ScriptPickerControl.PersistedStorageFilename = "EventScripts.dat"
        Me.ScriptPickerControl.ScriptPackageIdentifier = "TORRADOR"
        Me.ScriptPickerControl.Size = New System.Drawing.Size(668, 58)
        Me.ScriptPickerControl.TabIndex = 28
        '
        'KryptonLinkLabel1
        '
        Me.KryptonLinkLabel1.Location = New System.Drawing.Point(507, 85)
        Me.KryptonLinkLabel1.Name = "KryptonLinkLabel1"
        Me.KryptonLinkLabel1.Size = New System.Drawing.Size(147, 16)
        Me.KryptonLinkLabel1.TabIndex = 13
        Me.KryptonLinkLabel1.Values.Text = "Click for more detail about scripts"
        '
        'KryptonWrapLabel1
        '
        Me.KryptonWrapLabel1.AutoSize = False
        Me.KryptonWrapLabel1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.KryptonWrapLabel1.Location = New System.Drawing.Point(132, 347)
        Me.KryptonWrapLabel1.Name = "KryptonWrapLabel1"
        Me.KryptonWrapLabel1.Size = New System.Drawing.Size(381, 19)
        Me.KryptonWrapLabel1.StateCommon.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel1.Text = "An administrator account is required to change the script level access."
        '
        'grpScriptingTargetLevel
        '
        Me.grpScriptingTargetLevel.AutoSize = True
        Me.grpScriptingTargetLevel.Location = New System.Drawing.Point(331, 294)
        Me.grpScriptingTargetLevel.Name = "grpScriptingTargetLevel"
        Me.grpScriptingTargetLevel.Panel.Controls.Add(Me.cboScriptingTargetLevel)
        Me.grpScriptingTargetLevel.Panel.Controls.Add(Me.btnScriptingTargetLevelCancel)
        Me.grpScriptingTargetLevel.Panel.Controls.Add(Me.btnScriptingTargetLevelSave)
        Me.grpScriptingTargetLevel.Size = New System.Drawing.Size(124, 30)
        Me.grpScriptingTargetLevel.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.grpScriptingTargetLevel.StateCommon.Border.Rounding = 2
        Me.grpScriptingTargetLevel.TabIndex = 8
        Me.grpScriptingTargetLevel.Visible = False
        '
        'cboScriptingTargetLevel
        '
        Me.cboScriptingTargetLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboScriptingTargetLevel.DropDownWidth = 73
        Me.cboScriptingTargetLevel.Items.AddRange(New Object() {"Low", "Medium", "High"})
        Me.cboScriptingTargetLevel.Location = New System.Drawing.Point(2, 3)
        Me.cboScriptingTargetLevel.Name = "cboScriptingTargetLevel"
        Me.cboScriptingTargetLevel.Size = New System.Drawing.Size(73, 20)
        Me.cboScriptingTargetLevel.StateCommon.ComboBox.Content.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboScriptingTargetLevel.TabIndex = 6
        Me.cboScriptingTargetLevel.Text = "Low"
        '
        'btnScriptingTargetLevelCancel
        '
        Me.btnScriptingTargetLevelCancel.Location = New System.Drawing.Point(97, 3)
        Me.btnScriptingTargetLevelCancel.Name = "btnScriptingTargetLevelCancel"
        Me.btnScriptingTargetLevelCancel.Size = New System.Drawing.Size(20, 20)
        Me.btnScriptingTargetLevelCancel.StateCommon.Content.Padding = New System.Windows.Forms.Padding(-2)
        Me.btnScriptingTargetLevelCancel.TabIndex = 2
        ultraToolTipInfo2.ToolTipText = "Cancel Changes"
        Me.btnScriptingTargetLevelCancel.Values.Image = CType(resources.GetObject("btnScriptingTargetLevelCancel.Values.Image"), System.Drawing.Image)
        Me.btnScriptingTargetLevelCancel.Values.Text = ""
        '
        'btnScriptingTargetLevelSave
        '
        Me.btnScriptingTargetLevelSave.Location = New System.Drawing.Point(78, 3)
        Me.btnScriptingTargetLevelSave.Name = "btnScriptingTargetLevelSave"
        Me.btnScriptingTargetLevelSave.Size = New System.Drawing.Size(20, 20)
        Me.btnScriptingTargetLevelSave.StateCommon.Content.Padding = New System.Windows.Forms.Padding(-2)
        Me.btnScriptingTargetLevelSave.TabIndex = 2
        ultraToolTipInfo4.ToolTipText = "Save Changes"
        Me.btnScriptingTargetLevelSave.Values.Image = CType(resources.GetObject("btnScriptingTargetLevelSave.Values.Image"), System.Drawing.Image)
        Me.btnScriptingTargetLevelSave.Values.Text = ""
        '
        'grpScriptingSourceLevel
        '
        Me.grpScriptingSourceLevel.AutoSize = True
        Me.grpScriptingSourceLevel.Location = New System.Drawing.Point(203, 294)
        Me.grpScriptingSourceLevel.Name = "grpScriptingSourceLevel"
        Me.grpScriptingSourceLevel.Panel.Controls.Add(Me.cboScriptingSourceLevel)
        Me.grpScriptingSourceLevel.Panel.Controls.Add(Me.btnScriptingSourceLevelCancel)
        Me.grpScriptingSourceLevel.Panel.Controls.Add(Me.btnScriptingSourceLevelSave)
        Me.grpScriptingSourceLevel.Size = New System.Drawing.Size(124, 30)
        Me.grpScriptingSourceLevel.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.grpScriptingSourceLevel.StateCommon.Border.Rounding = 2
        Me.grpScriptingSourceLevel.TabIndex = 7
        Me.grpScriptingSourceLevel.Visible = False
        '
        'cboScriptingSourceLevel
        '
        Me.cboScriptingSourceLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboScriptingSourceLevel.DropDownWidth = 73
        Me.cboScriptingSourceLevel.Items.AddRange(New Object() {"Low", "Medium", "High"})
        Me.cboScriptingSourceLevel.Location = New System.Drawing.Point(2, 3)
        Me.cboScriptingSourceLevel.Name = "cboScriptingSourceLevel"
        Me.cboScriptingSourceLevel.Size = New System.Drawing.Size(73, 20)
        Me.cboScriptingSourceLevel.StateCommon.ComboBox.Content.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboScriptingSourceLevel.TabIndex = 6
        Me.cboScriptingSourceLevel.Text = "Low"
        '
        'btnScriptingSourceLevelCancel
        '
        Me.btnScriptingSourceLevelCancel.Location = New System.Drawing.Point(97, 3)
        Me.btnScriptingSourceLevelCancel.Name = "btnScriptingSourceLevelCancel"
        Me.btnScriptingSourceLevelCancel.Size = New System.Drawing.Size(20, 20)
        Me.btnScriptingSourceLevelCancel.StateCommon.Content.Padding = New System.Windows.Forms.Padding(-2)
        Me.btnScriptingSourceLevelCancel.TabIndex = 2
        ultraToolTipInfo12.ToolTipText = "Cancel Changes"
        Me.btnScriptingSourceLevelCancel.Values.Image = CType(resources.GetObject("btnScriptingSourceLevelCancel.Values.Image"), System.Drawing.Image)
        Me.btnScriptingSourceLevelCancel.Values.Text = ""
        '
        'btnScriptingSourceLevelSave
        '
        Me.btnScriptingSourceLevelSave.Location = New System.Drawing.Point(78, 3)
        Me.btnScriptingSourceLevelSave.Name = "btnScriptingSourceLevelSave"
        Me.btnScriptingSourceLevelSave.Size = New System.Drawing.Size(20, 20)
        Me.btnScriptingSourceLevelSave.StateCommon.Content.Padding = New System.Windows.Forms.Padding(-2)
        Me.btnScriptingSourceLevelSave.TabIndex = 2
        ultraToolTipInfo14.ToolTipText = "Save Changes"
        Me.btnScriptingSourceLevelSave.Values.Image = CType(resources.GetObject("btnScriptingSourceLevelSave.Values.Image"), System.Drawing.Image)
        Me.btnScriptingSourceLevelSave.Values.Text = ""
        '
        'lblScriptingDescription
        '
        Me.lblScriptingDescription.AutoSize = False
        Me.lblScriptingDescription.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblScriptingDescription.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.lblScriptingDescription.Location = New System.Drawing.Point(18, 8)
        Me.lblScriptingDescription.Name = "lblScriptingDescription"
        Me.lblScriptingDescription.Size = New System.Drawing.Size(661, 79)
        Me.lblScriptingDescription.StateCommon.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblScriptingDescription.Text = resources.GetString("lblScriptingDescription.Text")
        '
        'lblScriptingAccessLevelSource
        '
        Me.lblScriptingAccessLevelSource.Location = New System.Drawing.Point(203, 327)
        Me.lblScriptingAccessLevelSource.Name = "lblScriptingAccessLevelSource"
        Me.lblScriptingAccessLevelSource.Size = New System.Drawing.Size(50, 20)
        Me.lblScriptingAccessLevelSource.StateCommon.ShortText.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblScriptingAccessLevelSource.StateCommon.ShortText.Trim = ComponentFactory.Krypton.Toolkit.PaletteTextTrim.EllipsisWord
        Me.lblScriptingAccessLevelSource.TabIndex = 4
        Me.lblScriptingAccessLevelSource.Values.Text = "Access:"
        '
        'KryptonLabel7
        '
        Me.KryptonLabel7.Location = New System.Drawing.Point(331, 270)
        Me.KryptonLabel7.Name = "KryptonLabel7"
        Me.KryptonLabel7.Size = New System.Drawing.Size(118, 20)
        Me.KryptonLabel7.StateCommon.ShortText.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonLabel7.StateCommon.ShortText.Trim = ComponentFactory.Krypton.Toolkit.PaletteTextTrim.EllipsisWord
        Me.KryptonLabel7.TabIndex = 4
        Me.KryptonLabel7.Values.Text = "Target Environment"
        '
        'KryptonLabel8
        '
        Me.KryptonLabel8.Location = New System.Drawing.Point(221, 244)
        Me.KryptonLabel8.Name = "KryptonLabel8"
        Me.KryptonLabel8.Size = New System.Drawing.Size(216, 21)
        Me.KryptonLabel8.StateCommon.ShortText.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonLabel8.StateCommon.ShortText.Trim = ComponentFactory.Krypton.Toolkit.PaletteTextTrim.EllipsisWord
        Me.KryptonLabel8.TabIndex = 4
        Me.KryptonLabel8.Values.Text = "Script Access Level Management"
        '
        'lblScriptingAccessLevelTarget
        '
        Me.lblScriptingAccessLevelTarget.Location = New System.Drawing.Point(331, 327)
        Me.lblScriptingAccessLevelTarget.Name = "lblScriptingAccessLevelTarget"
        Me.lblScriptingAccessLevelTarget.Size = New System.Drawing.Size(50, 20)
        Me.lblScriptingAccessLevelTarget.StateCommon.ShortText.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblScriptingAccessLevelTarget.StateCommon.ShortText.Trim = ComponentFactory.Krypton.Toolkit.PaletteTextTrim.EllipsisWord
        Me.lblScriptingAccessLevelTarget.TabIndex = 4
        Me.lblScriptingAccessLevelTarget.Values.Text = "Access:"
        '
        'KryptonLabel6
        '
        Me.KryptonLabel6.Location = New System.Drawing.Point(203, 270)
        Me.KryptonLabel6.Name = "KryptonLabel6"
        Me.KryptonLabel6.Size = New System.Drawing.Size(120, 20)
        Me.tabsSourceCreds.Controls.Add(Me.pageCredsSourceLDAP)
        Me.tabsSourceCreds.Controls.Add(Me.pageCredsSourceMapi)
        Me.tabsSourceCreds.Controls.Add(Me.pageCredsSourceOffice365)
        Me.pageWelcome.Controls.Add(Me.UltraLabel27)
        Me.pageWelcome.Controls.Add(Me.UltraLabel10)
        Me.pageWelcome.Controls.Add(Me.UltraLabel9)
        Me.pagePlatformSelections.Controls.Add(Me.UltraPictureBox1)
        Me.pagePlatformSelections.Controls.Add(Me.UltraLabel11)
        Me.pagePlatformSelections.Controls.Add(Me.UltraLabel12)
        Me.pagePlatformSelections.Controls.Add(Me.grpSourceInfo)
        Me.pagePlatformSelections.Controls.Add(Me.grpTargetInfo)
        Me.grpSourceInfo.Controls.Add(Me.btnConfigureROHSource)
        Me.grpSourceInfo.Controls.Add(Me.chkNoLDAP_Source)
        Me.grpSourceInfo.Controls.Add(Me.chkUseROHforSource)
        Me.grpSourceInfo.Controls.Add(Me.cboSourceExchangeVersion)
        Me.grpSourceInfo.Controls.Add(Me.UltraLabel31)
        Me.grpTargetInfo.Controls.Add(Me.btnConfigureROHTarget)
        Me.grpTargetInfo.Controls.Add(Me.PictureBox1)
        Me.grpTargetInfo.Controls.Add(Me.chkNoLDAP_Target)
        Me.grpTargetInfo.Controls.Add(Me.chkUseROHforTarget)
        Me.grpTargetInfo.Controls.Add(Me.cbotargetExchangeVersion)
        Me.grpTargetInfo.Controls.Add(Me.UltraLabel32)
        Me.pageSourceEnvironment.Controls.Add(Me.UltraPictureBox7)
        Me.pageSourceEnvironment.Controls.Add(Me.lblSourceValidate)
        Me.pageSourceEnvironment.Controls.Add(Me.tabsSourceCreds)
        '
        'pageWelcome
        '
        Me.pageWelcome.Location = New System.Drawing.Point(3, 0)
        Me.pageWelcome.Name = "pageWelcome"
        Me.pageWelcome.Size = New System.Drawing.Size(712, 519)
        Me.pageWelcome.Tag = "0"
        '
        'UltraLabel27
        '
        Me.UltraLabel27.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance103.FontData.Name = "Segoe UI"
        Appearance103.ForeColor = System.Drawing.Color.Black
        Appearance103.ImageBackgroundStyle = CType(2, Infragistics.Win.ImageBackgroundStyle)
        Me.UltraLabel27.Appearance = Appearance103
        Me.UltraLabel27.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UltraLabel27.Location = New System.Drawing.Point(14, 99)
        Me.UltraLabel27.Name = "UltraLabel27"
        Me.UltraLabel27.Size = New System.Drawing.Size(685, 110)
        Me.UltraLabel27.TabIndex = 2
        Me.UltraLabel27.Text = resources.GetString("UltraLabel27.Text")
        Me.UltraLabel27.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'UltraLabel10
        '
        Appearance105.FontData.Name = "Segoe UI"
        Appearance105.ForeColor = System.Drawing.Color.Black
        Appearance105.TextVAlignAsString = "Bottom"
        Me.UltraLabel10.Appearance = Appearance105
        Me.UltraLabel10.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraLabel10.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UltraLabel10.Location = New System.Drawing.Point(0, 36)
        Me.UltraLabel10.Name = "UltraLabel10"
        Me.UltraLabel10.Size = New System.Drawing.Size(712, 16)
        Me.UltraLabel10.TabIndex = 1
        Me.UltraLabel10.Text = "The award winning and trusted migration solution since 1999"
        Me.UltraLabel10.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'UltraLabel9
        '
        Appearance10.FontData.Name = "Segoe UI"
        Appearance10.FontData.SizeInPoints = 12.0!
        Appearance10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(8, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Appearance10.TextVAlignAsString = "Bottom"
        Me.UltraLabel9.Appearance = Appearance10
        Me.UltraLabel9.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraLabel9.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UltraLabel9.Location = New System.Drawing.Point(0, 0)
        Me.UltraLabel9.Name = "UltraLabel9"
        Me.UltraLabel9.Size = New System.Drawing.Size(712, 36)
        Me.UltraLabel9.TabIndex = 0
        Me.UltraLabel9.Text = "Welcome to Mailbox Migration Manager"
        Me.UltraLabel9.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'pagePlatformSelections
        '
        Me.pagePlatformSelections.Location = New System.Drawing.Point(-10000, -10000)
        Me.pagePlatformSelections.Name = "pagePlatformSelections"
        Me.pagePlatformSelections.Size = New System.Drawing.Size(712, 519)
        Me.pagePlatformSelections.Tag = "1"
        '
        'UltraPictureBox1
        '
        Appearance37.FontData.Name = "Segoe UI"
        Me.UltraPictureBox1.Appearance = Appearance37
        Me.UltraPictureBox1.AutoSize = True
        Me.UltraPictureBox1.BorderShadowColor = System.Drawing.Color.Empty
        Me.UltraPictureBox1.Image = CType(resources.GetObject("UltraPictureBox1.Image"), Object)
        Me.UltraPictureBox1.Location = New System.Drawing.Point(637, 6)
        Me.UltraPictureBox1.MaximumSize = New System.Drawing.Size(64, 64)
        Me.UltraPictureBox1.Name = "UltraPictureBox1"
        Me.UltraPictureBox1.Size = New System.Drawing.Size(64, 64)
        Me.UltraPictureBox1.TabIndex = 1
        '
        'UltraLabel11
        '
        Appearance3.FontData.Name = "Segoe UI"
        Appearance3.ForeColor = System.Drawing.Color.Black
        Appearance3.TextVAlignAsString = "Bottom"
        Me.UltraLabel11.Appearance = Appearance3
        Me.UltraLabel11.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraLabel11.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UltraLabel11.Location = New System.Drawing.Point(0, 36)
        Me.UltraLabel11.Name = "UltraLabel11"
        Me.UltraLabel11.Size = New System.Drawing.Size(712, 16)
        Me.UltraLabel11.TabIndex = 2
        Me.UltraLabel11.Text = "Specify the source and target Exchange platforms for the migration"
        Me.UltraLabel11.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'UltraLabel12
        '
        Appearance4.FontData.Name = "Segoe UI"
        Appearance4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(8, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Appearance4.TextVAlignAsString = "Bottom"
        Me.UltraLabel12.Appearance = Appearance4
        Me.UltraLabel12.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraLabel12.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UltraLabel12.Location = New System.Drawing.Point(0, 0)
        Me.UltraLabel12.Name = "UltraLabel12"
        Me.UltraLabel12.Size = New System.Drawing.Size(712, 36)
        Me.UltraLabel12.TabIndex = 0
        Me.UltraLabel12.Text = "Select migration platforms"
        Me.UltraLabel12.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'grpSourceInfo
        '
        Appearance5.BackColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance5.FontData.Name = "Segoe UI"
        Me.grpSourceInfo.Appearance = Appearance5
        Me.grpSourceInfo.HeaderAppearance = Appearance6
        Me.grpSourceInfo.Location = New System.Drawing.Point(15, 81)
        Me.grpSourceInfo.Name = "grpSourceInfo"
        Me.grpSourceInfo.Size = New System.Drawing.Size(683, 138)
        Me.grpSourceInfo.TabIndex = 3
        Me.grpSourceInfo.Text = " Select source Exchange platform version (2007, 2010, 2013, 2016, && 2019):"
        Me.grpSourceInfo.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'btnConfigureROHSource
        '
        Me.btnConfigureROHSource.Enabled = False
        Me.btnConfigureROHSource.Location = New System.Drawing.Point(45, 291)
        Me.btnConfigureROHSource.Name = "btnConfigureROHSource"
        Me.btnConfigureROHSource.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.ProfessionalSystem
        Me.btnConfigureROHSource.Size = New System.Drawing.Size(241, 44)
        Me.btnConfigureROHSource.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.btnConfigureROHSource.StateCommon.Border.Rounding = 3
        Me.btnConfigureROHSource.StateCommon.Content.Image.ImageV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.btnConfigureROHSource.StateCommon.Content.LongText.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnConfigureROHSource.StateCommon.Content.ShortText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.btnConfigureROHSource.TabIndex = 5
        Me.btnConfigureROHSource.Values.ExtraText = "settings are not configured"
        Me.btnConfigureROHSource.Values.Image = My.Resources.Resources.client_network
        Me.btnConfigureROHSource.Values.Text = "Configure RPC-over-https settings"
        Me.btnConfigureROHSource.Visible = False
        '
        'chkNoLDAP_Source
        '
        Appearance41.ForeColor = System.Drawing.Color.Black
        Appearance41.TextVAlignAsString = "Top"
        Me.chkNoLDAP_Source.Appearance = Appearance41
        Me.chkNoLDAP_Source.Location = New System.Drawing.Point(45, 339)
        Me.chkNoLDAP_Source.Name = "chkNoLDAP_Source"
        Me.chkNoLDAP_Source.Size = New System.Drawing.Size(241, 29)
        Me.chkNoLDAP_Source.TabIndex = 6
        Me.chkNoLDAP_Source.Text = "RPC-over-HTTPS is the only supported protocol.  There is no LDAP access."
        Me.chkNoLDAP_Source.Visible = False
        '
        'chkUseROHforSource
        '
        Appearance42.ForeColor = System.Drawing.Color.Black
        Appearance42.TextVAlignAsString = "Top"
        Me.chkUseROHforSource.Appearance = Appearance42
        Me.chkUseROHforSource.Location = New System.Drawing.Point(45, 255)
        Me.chkUseROHforSource.Name = "chkUseROHforSource"
        Me.chkUseROHforSource.Size = New System.Drawing.Size(241, 29)
        Me.chkUseROHforSource.TabIndex = 4
        Me.chkUseROHforSource.Text = "Use RPC-Over-HTTPS when connecting to Exchange (aka Outlook Anywhere)"
        Me.chkUseROHforSource.Visible = False
        '
        'cboSourceExchangeVersion
        '
        Me.cboSourceExchangeVersion.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSourceExchangeVersion.Items.AddRange(New Object() {"Microsoft Exchange 2007", "Microsoft Exchange 2010", "Microsoft Exchange 2013", "Microsoft Exchange 2016", "Microsoft Exchange 2019"})
        Me.cboSourceExchangeVersion.Location = New System.Drawing.Point(9, 76)
        Me.cboSourceExchangeVersion.Name = "cboSourceExchangeVersion"
        Me.cboSourceExchangeVersion.Size = New System.Drawing.Size(241, 21)
        Me.cboSourceExchangeVersion.TabIndex = 1
        '
        'UltraLabel31
        '
        Appearance2.FontData.Name = "Segoe UI"
        Appearance2.ForeColor = System.Drawing.Color.Black
        Me.UltraLabel31.Appearance = Appearance2
        Me.UltraLabel31.Location = New System.Drawing.Point(9, 37)
        Me.UltraLabel31.Name = "UltraLabel31"
        Me.UltraLabel31.Size = New System.Drawing.Size(521, 32)
        Me.UltraLabel31.TabIndex = 0
        Me.UltraLabel31.Text = "The source Exchange platform should be set to the Exchange version where the recip" & _
    "ients you want to migrate currently exist"
        Me.UltraLabel31.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'grpTargetInfo
        '
        Appearance1.BackColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance1.FontData.Name = "Segoe UI"
        Me.grpTargetInfo.Appearance = Appearance1
        Me.grpTargetInfo.HeaderAppearance = Appearance48
        Me.grpTargetInfo.Location = New System.Drawing.Point(15, 222)
        Me.grpTargetInfo.Name = "grpTargetInfo"
        Me.grpTargetInfo.Size = New System.Drawing.Size(683, 201)
        Me.grpTargetInfo.TabIndex = 4
        Me.grpTargetInfo.Text = " Select target Exchange platform version (2010, 2013, 2016, 2019, or Office 365):"
        Me.grpTargetInfo.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'btnConfigureROHTarget
        '
        Me.btnConfigureROHTarget.Enabled = False
        Me.btnConfigureROHTarget.Location = New System.Drawing.Point(13, 277)
        Me.btnConfigureROHTarget.Name = "btnConfigureROHTarget"
        Me.btnConfigureROHTarget.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.ProfessionalSystem
        Me.btnConfigureROHTarget.Size = New System.Drawing.Size(241, 44)
        Me.btnConfigureROHTarget.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.btnConfigureROHTarget.StateCommon.Border.Rounding = 3
        Me.btnConfigureROHTarget.StateCommon.Content.Image.ImageV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.btnConfigureROHTarget.StateCommon.Content.LongText.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnConfigureROHTarget.StateCommon.Content.ShortText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.btnConfigureROHTarget.TabIndex = 8
        Me.btnConfigureROHTarget.Values.ExtraText = "settings are not configured"
        Me.btnConfigureROHTarget.Values.Image = My.Resources.Resources.client_network
        Me.btnConfigureROHTarget.Values.Text = "Configure RPC-over-https settings"
        Me.btnConfigureROHTarget.Visible = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.DryRun
        Me.PictureBox1.Location = New System.Drawing.Point(23, 160)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 10
        Me.PictureBox1.TabStop = False
        '
        'chkNoLDAP_Target
        '
        Appearance13.ForeColor = System.Drawing.Color.Black
        Appearance13.TextVAlignAsString = "Top"
        Me.chkNoLDAP_Target.Appearance = Appearance13
        Me.chkNoLDAP_Target.Location = New System.Drawing.Point(13, 325)
        Me.chkNoLDAP_Target.Name = "chkNoLDAP_Target"
        Me.chkNoLDAP_Target.Size = New System.Drawing.Size(241, 29)
        Me.chkNoLDAP_Target.TabIndex = 9
        Me.chkNoLDAP_Target.Text = "RPC-over-HTTPS is the only supported protocol.  There is no LDAP access."
        Me.chkNoLDAP_Target.Visible = False
        '
        'chkUseROHforTarget
        '
        Appearance16.ForeColor = System.Drawing.Color.Black
        Appearance16.TextVAlignAsString = "Top"
        Me.chkUseROHforTarget.Appearance = Appearance16
        Me.chkUseROHforTarget.Location = New System.Drawing.Point(13, 241)
        Me.chkUseROHforTarget.Name = "chkUseROHforTarget"
        Me.chkUseROHforTarget.Size = New System.Drawing.Size(241, 29)
        Me.chkUseROHforTarget.TabIndex = 7
        Me.chkUseROHforTarget.Text = "Use RPC-Over-HTTPS when connecting to Exchange (aka Outlook Anywhere)"
        Me.chkUseROHforTarget.Visible = False
        '
        'cbotargetExchangeVersion
        '
        Me.cbotargetExchangeVersion.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbotargetExchangeVersion.Enabled = False
        Me.cbotargetExchangeVersion.Items.AddRange(New Object() {"Microsoft Exchange 2010", "Microsoft Exchange 2013", "Microsoft Exchange 2016", "Microsoft Exchange 2019", "Microsoft Office 365"})
        Me.cbotargetExchangeVersion.Location = New System.Drawing.Point(14, 73)
        Me.cbotargetExchangeVersion.Name = "cbotargetExchangeVersion"
        Me.cbotargetExchangeVersion.Size = New System.Drawing.Size(241, 21)
        Me.cbotargetExchangeVersion.TabIndex = 1
        '
        'UltraLabel32
        '
        Appearance18.FontData.Name = "Segoe UI"
        Appearance18.ForeColor = System.Drawing.Color.Black
        Me.UltraLabel32.Appearance = Appearance18
        Me.UltraLabel32.Location = New System.Drawing.Point(14, 37)
        Me.UltraLabel32.Name = "UltraLabel32"
        Me.UltraLabel32.Size = New System.Drawing.Size(494, 30)
        Me.UltraLabel32.TabIndex = 0
        Me.UltraLabel32.Text = "The target Exchange platform should be set to the Exchange Server version into whi" & _
    "ch you will migrate mailboxes"
        '
        'pageSourceEnvironment
        '
        Me.pageSourceEnvironment.Location = New System.Drawing.Point(-10000, -10000)
        Me.pageSourceEnvironment.Name = "pageSourceEnvironment"
        Me.pageSourceEnvironment.Size = New System.Drawing.Size(712, 519)
        Me.pageSourceEnvironment.Tag = "2"
        '
        'UltraPictureBox7
        '
        Me.UltraPictureBox7.AutoSize = True
        Me.UltraPictureBox7.BackColor = System.Drawing.Color.White
        Me.UltraPictureBox7.BorderShadowColor = System.Drawing.Color.Empty
        Me.UltraPictureBox7.Image = CType(resources.GetObject("UltraPictureBox7.Image"), Object)
        Me.UltraPictureBox7.Location = New System.Drawing.Point(656, 9)
        Me.UltraPictureBox7.Name = "UltraPictureBox7"
        Me.UltraPictureBox7.Size = New System.Drawing.Size(48, 48)
        Me.UltraPictureBox7.TabIndex = 1
        '
        'lblSourceValidate
        '
        Appearance102.FontData.Name = "Segoe UI"
        Appearance102.ForeColor = System.Drawing.Color.FromArgb(CType(CType(8, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Appearance102.Image = My.Resources.Resources.expandallicon
        Appearance102.ImageVAlign = Infragistics.Win.VAlign.Middle
        Me.lblSourceValidate.Appearance = Appearance102
        Me.lblSourceValidate.AutoSize = True
        Me.lblSourceValidate.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSourceValidate.Location = New System.Drawing.Point(31, 389)
        Me.lblSourceValidate.Name = "lblSourceValidate"
        Me.lblSourceValidate.Size = New System.Drawing.Size(538, 24)
        Me.lblSourceValidate.TabIndex = 13
        Me.lblSourceValidate.Text = "Please wait, validating domain, Exchange configuration, and credentials"
        Me.lblSourceValidate.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        Me.lblSourceValidate.Visible = False
        '
        'lblTabDescription_SourceServer
        '
        Appearance72.FontData.Name = "Segoe UI"
        Appearance72.ForeColor = System.Drawing.Color.Black
        Appearance72.TextVAlignAsString = "Bottom"
        Me.lblTabDescription_SourceServer.Appearance = Appearance72
        Me.lblTabDescription_SourceServer.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblTabDescription_SourceServer.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTabDescription_SourceServer.Location = New System.Drawing.Point(0, 36)
        Me.lblTabDescription_SourceServer.Name = "lblTabDescription_SourceServer"
        Me.lblTabDescription_SourceServer.Size = New System.Drawing.Size(712, 16)
        Me.lblTabDescription_SourceServer.TabIndex = 2
        '
        'KryptonLabel6
        '
        Me.KryptonLabel6.StateCommon.ShortText.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonLabel6.StateCommon.ShortText.Trim = ComponentFactory.Krypton.Toolkit.PaletteTextTrim.EllipsisWord
        Me.KryptonLabel6.TabIndex = 4
        Me.KryptonLabel6.Values.Text = "Source Environment"
        '
        'btnScriptingSourceAccessLevel
        '
        Me.btnScriptingSourceAccessLevel.Location = New System.Drawing.Point(207, 296)
        Me.btnScriptingSourceAccessLevel.Name = "btnScriptingSourceAccessLevel"
        Me.btnScriptingSourceAccessLevel.Size = New System.Drawing.Size(118, 25)
        Me.btnScriptingSourceAccessLevel.TabIndex = 2
        Me.btnScriptingSourceAccessLevel.Values.Text = "Set Access Level"
        '
        'btnScriptingTargetAccessLevel
        '
        Me.btnScriptingTargetAccessLevel.Location = New System.Drawing.Point(331, 296)
        Me.btnScriptingTargetAccessLevel.Name = "btnScriptingTargetAccessLevel"
        Me.btnScriptingTargetAccessLevel.Size = New System.Drawing.Size(120, 25)
        Me.btnScriptingTargetAccessLevel.TabIndex = 2
        Me.btnScriptingTargetAccessLevel.Values.Text = "Set Access Level"
        '
        'btnClearEventPackage
        '
        Me.btnClearEventPackage.Enabled = False
        Me.btnClearEventPackage.Location = New System.Drawing.Point(552, 171)
        Me.btnClearEventPackage.Name = "btnClearEventPackage"
        Me.btnClearEventPackage.Size = New System.Drawing.Size(102, 25)
        Me.btnClearEventPackage.TabIndex = 2
        Me.btnClearEventPackage.Values.Text = "Clear All Events"
        '
        'btnSaveEventPackage
        '
        Me.btnSaveEventPackage.Enabled = False
        Me.btnSaveEventPackage.Location = New System.Drawing.Point(425, 171)
        Me.btnSaveEventPackage.Name = "btnSaveEventPackage"
        Me.btnSaveEventPackage.Size = New System.Drawing.Size(121, 25)
        Me.btnSaveEventPackage.TabIndex = 2
        Me.btnSaveEventPackage.Values.Text = "Save Event Package"
        '
        'btnLoadEventPackage
        '
        Me.btnLoadEventPackage.Enabled = False
        Me.btnLoadEventPackage.Location = New System.Drawing.Point(296, 171)
        Me.btnLoadEventPackage.Name = "btnLoadEventPackage"
        Me.btnLoadEventPackage.Size = New System.Drawing.Size(123, 25)
        Me.btnLoadEventPackage.TabIndex = 2
        Me.btnLoadEventPackage.Values.Text = "Load Event Package"
        '
        'KryptonWrapLabel2
        '
        Me.KryptonWrapLabel2.AutoSize = False
        Me.KryptonWrapLabel2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.KryptonWrapLabel2.Location = New System.Drawing.Point(18, 200)
        Me.KryptonWrapLabel2.Name = "KryptonWrapLabel2"
        Me.KryptonWrapLabel2.Size = New System.Drawing.Size(661, 51)
        Me.KryptonWrapLabel2.StateCommon.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel2.Text = resources.GetString("KryptonWrapLabel2.Text")
    End Sub

End Class
