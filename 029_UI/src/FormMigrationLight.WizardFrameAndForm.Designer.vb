Partial Class FormMigrationLight
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart13()
        Dim Appearance184 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance185 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance186 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance187 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraTab2 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim Appearance188 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraTab3 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim Appearance189 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance190 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraTab4 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim Appearance191 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraTab5 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim Appearance192 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraTab6 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim Appearance193 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraTab7 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim Appearance194 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraTab8 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim Appearance195 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraTab9 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim Appearance196 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraTab10 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim Appearance197 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance198 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance199 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance200 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance201 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance202 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance203 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance204 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance205 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance206 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraExplorerBarGroup1 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup
        Dim UltraExplorerBarItem1 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem
        Dim Appearance207 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraExplorerBarItem2 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem
        Dim Appearance208 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraExplorerBarItem3 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem
        Dim Appearance209 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraExplorerBarItem4 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem
        Dim Appearance210 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraExplorerBarItem5 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem
        Dim Appearance211 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraExplorerBarItem6 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem
        Dim Appearance212 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraExplorerBarItem7 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem
        Dim Appearance213 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraExplorerBarItem8 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem
        Dim Appearance214 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraExplorerBarItem9 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem
        Dim Appearance215 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance216 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance217 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance218 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance219 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance220 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraExplorerBarGroup2 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup
        Dim UltraExplorerBarItem10 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem
        Dim Appearance221 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraExplorerBarItem11 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem
        Dim UltraExplorerBarItem12 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem
        Dim Appearance222 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance223 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance224 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraExplorerBarGroup3 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup
        Dim UltraExplorerBarItem13 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem
        Dim Appearance225 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraExplorerBarItem14 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem
        Dim Appearance226 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance227 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance228 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraToolTipInfo1 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("This is the status panel.  It shows you where you are in the migration steps and als" & _
                "o displays key licensing information.", Infragistics.Win.ToolTipImage.Info, "Status Panel", Infragistics.Win.DefaultableBoolean.[False])
        Dim Appearance229 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraToolTipInfo2 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Click this label to refresh Office 365 data", Infragistics.Win.ToolTipImage.[Default], Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance230 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance231 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance232 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance233 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMigrationLight))
        Me.UltraLabel56.TabIndex = 0
        Me.UltraLabel56.Text = "Target properties"
        Me.UltraLabel56.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        Me.ConfigSettingsManager1.SetControlGroup(Me.picCloudAni, "")
        Me.picCloudAni.Image = Global.UI.My.Resources.Resources.cloud_loading_32
        Me.ConfigSettingsManager1.SetKey(Me.picCloudAni, "")
        Me.picCloudAni.Location = New System.Drawing.Point(7, 53)
        Me.picCloudAni.Name = "picCloudAni"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.picCloudAni, Nothing)
        Me.picCloudAni.Size = New System.Drawing.Size(25, 20)
        Me.picCloudAni.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picCloudAni.TabIndex = 8
        Me.picCloudAni.TabStop = False
        Me.picCloudAni.Visible = False
        Appearance184.BackColor = System.Drawing.Color.Transparent
        Appearance184.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance184.BorderColor = System.Drawing.Color.Black
        Appearance184.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Centered
        Appearance184.ImageHAlign = Infragistics.Win.HAlign.Right
        Appearance184.ImageVAlign = Infragistics.Win.VAlign.Bottom
        Me.UltraGroupBox1.Appearance = Appearance184
        Me.UltraGroupBox1.BorderStyle = Infragistics.Win.Misc.GroupBoxBorderStyle.Rounded
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraGroupBox1, "")
        Me.ConfigSettingsManager1.SetKey(Me.UltraGroupBox1, "")
        Me.UltraGroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.UltraGroupBox1.Name = "UltraGroupBox1"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraGroupBox1, Nothing)
        Me.UltraGroupBox1.Size = New System.Drawing.Size(24, 25)
        Me.UltraGroupBox1.TabIndex = 2
        Appearance185.ImageHAlign = Infragistics.Win.HAlign.Right
        Appearance185.ImageVAlign = Infragistics.Win.VAlign.Bottom
        Me.UltraTab_Wizard.ActiveTabAppearance = Appearance185
        Appearance186.BackColor = System.Drawing.Color.White
        Appearance186.ImageBackgroundOrigin = Infragistics.Win.ImageBackgroundOrigin.WithinBorders
        Appearance186.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Stretched
        Me.UltraTab_Wizard.Appearance = Appearance186
        Me.UltraTab_Wizard.BackColorInternal = System.Drawing.Color.Transparent
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraTab_Wizard, "")
        Me.UltraTab_Wizard.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.UltraTab_Wizard.Controls.Add(Me.pageWelcome)
        Me.UltraTab_Wizard.Controls.Add(Me.pageSourceEnvironment)
        Me.UltraTab_Wizard.Controls.Add(Me.pageTargetEnvironment)
        Me.UltraTab_Wizard.Controls.Add(Me.pagePlatformSelections)
        Me.UltraTab_Wizard.Controls.Add(Me.pageSourceSelections)
        Me.UltraTab_Wizard.Controls.Add(Me.pageTargetMatching)
        Me.UltraTab_Wizard.Controls.Add(Me.pageMailDataOptions)
        Me.UltraTab_Wizard.Controls.Add(Me.pageMigrationOptions)
        Me.UltraTab_Wizard.Controls.Add(Me.pageLast)
        Me.UltraTab_Wizard.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ConfigSettingsManager1.SetEnabled(Me.UltraTab_Wizard, True)
        Me.UltraTab_Wizard.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraTab_Wizard, "")
        Me.UltraTab_Wizard.Location = New System.Drawing.Point(179, 82)
        Me.UltraTab_Wizard.Name = "UltraTab_Wizard"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraTab_Wizard, New String() {"Checked"})
        Appearance187.ImageHAlign = Infragistics.Win.HAlign.Right
        Appearance187.ImageVAlign = Infragistics.Win.VAlign.Bottom
        Me.UltraTab_Wizard.SelectedTabAppearance = Appearance187
        Me.UltraTab_Wizard.SharedControls.AddRange(New System.Windows.Forms.Control() {Me.UltraGroupBox11})
        Me.UltraTab_Wizard.SharedControlsPage = Me.UltraTabSharedControlsPage1
        Me.UltraTab_Wizard.Size = New System.Drawing.Size(715, 519)
        Me.UltraTab_Wizard.Style = Infragistics.Win.UltraWinTabControl.UltraTabControlStyle.WindowsVistaCalendar
        Me.UltraTab_Wizard.TabIndex = 3
        Me.UltraTab_Wizard.TabPageMargins.Left = 3
        Appearance188.BackColor = System.Drawing.Color.White
        UltraTab2.Appearance = Appearance188
        UltraTab2.TabPage = Me.pageWelcome
        UltraTab2.Text = "Group Migration Options"
        Appearance189.BackColor = System.Drawing.Color.White
        UltraTab3.Appearance = Appearance189
        Appearance190.ImageBackgroundOrigin = Infragistics.Win.ImageBackgroundOrigin.Front
        Appearance190.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Centered
        UltraTab3.ClientAreaAppearance = Appearance190
        UltraTab3.TabPage = Me.pagePlatformSelections
        UltraTab3.Text = "Groups selected for Migration"
        Appearance191.BackColor = System.Drawing.Color.White
        UltraTab4.Appearance = Appearance191
        UltraTab4.TabPage = Me.pageSourceEnvironment
        UltraTab4.Text = "tab3"
        Appearance192.BackColor = System.Drawing.Color.White
        UltraTab5.Appearance = Appearance192
        UltraTab5.TabPage = Me.pageTargetEnvironment
        UltraTab5.Text = "tab4"
        Appearance193.BackColor = System.Drawing.Color.White
        UltraTab6.Appearance = Appearance193
        UltraTab6.TabPage = Me.pageSourceSelections
        UltraTab6.Text = "tab5"
        Appearance194.BackColor = System.Drawing.Color.White
        UltraTab7.Appearance = Appearance194
        UltraTab7.TabPage = Me.pageTargetMatching
        UltraTab7.Text = "tab6"
        Appearance195.BackColor = System.Drawing.Color.White
        UltraTab8.Appearance = Appearance195
        UltraTab8.TabPage = Me.pageMailDataOptions
        UltraTab8.Text = "tab8"
        Appearance196.BackColor = System.Drawing.Color.White
        UltraTab9.Appearance = Appearance196
        UltraTab9.TabPage = Me.pageMigrationOptions
        UltraTab9.Text = "tab10"
        UltraTab10.TabPage = Me.pageLast
        UltraTab10.Text = "tab12"
        Me.UltraTab_Wizard.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab2, UltraTab3, UltraTab4, UltraTab5, UltraTab6, UltraTab7, UltraTab8, UltraTab9, UltraTab10})
        Me.UltraTab_Wizard.Tag = ""
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraTabSharedControlsPage1, "")
        Me.UltraTabSharedControlsPage1.Controls.Add(Me.UltraGroupBox11)
        Me.ConfigSettingsManager1.SetKey(Me.UltraTabSharedControlsPage1, "")
        Me.UltraTabSharedControlsPage1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        Me.UltraTabSharedControlsPage1.Padding = New System.Windows.Forms.Padding(6)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraTabSharedControlsPage1, Nothing)
        Me.UltraTabSharedControlsPage1.Size = New System.Drawing.Size(712, 519)
        Appearance197.BackColor = System.Drawing.Color.Transparent
        Me.UltraGroupBox11.Appearance = Appearance197
        Appearance198.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(8, Byte), Integer), CType(CType(67, Byte), Integer), CType(CType(126, Byte), Integer))
        Appearance198.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(3, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(195, Byte), Integer))
        Appearance198.BackGradientStyle = Infragistics.Win.GradientStyle.DiagonalRight
        Me.UltraGroupBox11.ContentAreaAppearance = Appearance198
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraGroupBox11, "")
        Me.UltraGroupBox11.Controls.Add(Me.lblMode)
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
        Me.butBack.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance199.AlphaLevel = CType(56, Short)
        Appearance199.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance199.FontData.BoldAsString = "False"
        Appearance199.FontData.UnderlineAsString = "True"
        Appearance199.ForeColor = System.Drawing.Color.White
        Appearance199.ForegroundAlpha = Infragistics.Win.Alpha.UseAlphaLevel
        Appearance199.ImageAlpha = Infragistics.Win.Alpha.UseAlphaLevel
        Appearance199.ImageHAlign = Infragistics.Win.HAlign.Left
        Appearance199.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance199.TextHAlignAsString = "Center"
        Me.butBack.Appearance = Appearance199
        Me.butBack.ButtonStyle = Infragistics.Win.UIElementButtonStyle.FlatBorderless
        Me.ConfigSettingsManager1.SetControlGroup(Me.butBack, "")
        Appearance200.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Appearance200.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance200.BackGradientStyle = Infragistics.Win.GradientStyle.ForwardDiagonal
        Me.butBack.HotTrackAppearance = Appearance200
        Me.ConfigSettingsManager1.SetKey(Me.butBack, "")
        Me.butBack.Location = New System.Drawing.Point(556, 6)
        Me.butBack.Name = "butBack"
        Appearance201.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance201.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Appearance201.BackGradientStyle = Infragistics.Win.GradientStyle.ForwardDiagonal
        Me.butBack.PressedAppearance = Appearance201
        Me.ConfigSettingsManager1.SetPropertyNames(Me.butBack, Nothing)
        Me.butBack.ShowFocusRect = False
        Me.butBack.ShowOutline = False
        Me.butBack.Size = New System.Drawing.Size(68, 19)
        Me.butBack.TabIndex = 1
        Me.butBack.Text = "Back"
        Me.butBack.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.butBack.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.btnNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance202.AlphaLevel = CType(56, Short)
        Appearance202.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance202.FontData.BoldAsString = "False"
        Appearance202.FontData.UnderlineAsString = "True"
        Appearance202.ForeColor = System.Drawing.Color.White
        Appearance202.ForegroundAlpha = Infragistics.Win.Alpha.UseAlphaLevel
        Appearance202.ImageAlpha = Infragistics.Win.Alpha.UseAlphaLevel
        Appearance202.ImageHAlign = Infragistics.Win.HAlign.Right
        Appearance202.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance202.TextHAlignAsString = "Center"
        Me.btnNext.Appearance = Appearance202
        Me.btnNext.ButtonStyle = Infragistics.Win.UIElementButtonStyle.FlatBorderless
        Me.ConfigSettingsManager1.SetControlGroup(Me.btnNext, "")
        Appearance203.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Appearance203.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance203.BackGradientStyle = Infragistics.Win.GradientStyle.ForwardDiagonal
        Me.btnNext.HotTrackAppearance = Appearance203
        Me.ConfigSettingsManager1.SetKey(Me.btnNext, "")
        Me.btnNext.Location = New System.Drawing.Point(630, 6)
        Me.btnNext.Name = "btnNext"
        Appearance204.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance204.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Appearance204.BackGradientStyle = Infragistics.Win.GradientStyle.ForwardDiagonal
        Me.btnNext.PressedAppearance = Appearance204
        Me.ConfigSettingsManager1.SetPropertyNames(Me.btnNext, Nothing)
        Me.btnNext.ShowFocusRect = False
        Me.btnNext.ShowOutline = False
        Me.btnNext.Size = New System.Drawing.Size(68, 19)
        Me.btnNext.TabIndex = 2
        Me.btnNext.Text = "Next"
        Me.btnNext.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.btnNext.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Appearance205.BackColor = System.Drawing.Color.FromArgb(CType(CType(99, Byte), Integer), CType(CType(117, Byte), Integer), CType(CType(214, Byte), Integer))
        Appearance205.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(149, Byte), Integer), CType(CType(21, Byte), Integer))
        Appearance205.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Me.UltraLabel13.Appearance = Appearance205
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel13, "")
        Me.UltraLabel13.Dock = System.Windows.Forms.DockStyle.Left
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel13, "")
        Me.UltraLabel13.Location = New System.Drawing.Point(179, 82)
        Me.UltraLabel13.Name = "UltraLabel13"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel13, Nothing)
        Me.UltraLabel13.Size = New System.Drawing.Size(2, 519)
        Me.UltraLabel13.TabIndex = 2
        Me.UltraBar_MigSteps.AcceptsFocus = Infragistics.Win.DefaultableBoolean.[False]
        Appearance206.BackColor = System.Drawing.Color.SteelBlue
        Appearance206.BackGradientStyle = Infragistics.Win.GradientStyle.None
        Appearance206.BackHatchStyle = Infragistics.Win.BackHatchStyle.None
        Appearance206.ForeColor = System.Drawing.Color.White
        Appearance206.ImageBackgroundAlpha = Infragistics.Win.Alpha.UseAlphaLevel
        Appearance206.ImageBackgroundOrigin = Infragistics.Win.ImageBackgroundOrigin.Front
        Appearance206.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Centered
        Me.UltraBar_MigSteps.Appearance = Appearance206
        Me.UltraBar_MigSteps.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.UltraBar_MigSteps.ColumnSpacing = 0
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraBar_MigSteps, "")
        Me.UltraBar_MigSteps.Dock = System.Windows.Forms.DockStyle.Left
        Me.UltraBar_MigSteps.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        UltraExplorerBarItem1.Checked = True
        Appearance207.Image = Global.UI.My.Resources.Resources.MigTypeIcon
        UltraExplorerBarItem1.Settings.AppearancesSmall.Appearance = Appearance207
        UltraExplorerBarItem1.Text = "Welcome"
        Appearance208.Image = Global.UI.My.Resources.Resources.MigType
        UltraExplorerBarItem2.Settings.AppearancesSmall.Appearance = Appearance208
        UltraExplorerBarItem2.Text = "Migration Platforms"
        Appearance209.Image = Global.UI.My.Resources.Resources.SourceTarget
        UltraExplorerBarItem3.Settings.AppearancesSmall.Appearance = Appearance209
        UltraExplorerBarItem3.Text = "Source Credentials"
        Appearance210.Image = Global.UI.My.Resources.Resources.SourceTarget
        UltraExplorerBarItem4.Settings.AppearancesSmall.Appearance = Appearance210
        UltraExplorerBarItem4.Text = "Target Credentials"
        Appearance211.Image = Global.UI.My.Resources.Resources.Selections
        UltraExplorerBarItem5.Settings.AppearancesSmall.Appearance = Appearance211
        UltraExplorerBarItem5.Text = "Source Selections"
        Appearance212.Image = Global.UI.My.Resources.Resources.matching
        UltraExplorerBarItem6.Settings.AppearancesSmall.Appearance = Appearance212
        UltraExplorerBarItem6.Text = "Target Matching"
        Appearance213.Image = Global.UI.My.Resources.Resources.options
        UltraExplorerBarItem7.Settings.AppearancesSmall.Appearance = Appearance213
        UltraExplorerBarItem7.Text = "Data Migration Options"
        Appearance214.Image = Global.UI.My.Resources.Resources.migoptions
        UltraExplorerBarItem8.Settings.AppearancesSmall.Appearance = Appearance214
        UltraExplorerBarItem8.Text = "Migration Options"
        Appearance215.Image = Global.UI.My.Resources.Resources.migrate
        UltraExplorerBarItem9.Settings.AppearancesSmall.Appearance = Appearance215
        UltraExplorerBarItem9.Text = "Review & Migrate"
        UltraExplorerBarGroup1.Items.AddRange(New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem() {UltraExplorerBarItem1, UltraExplorerBarItem2, UltraExplorerBarItem3, UltraExplorerBarItem4, UltraExplorerBarItem5, UltraExplorerBarItem6, UltraExplorerBarItem7, UltraExplorerBarItem8, UltraExplorerBarItem9})
        Appearance216.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance216.BackColor2 = System.Drawing.Color.Orange
        Appearance216.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance216.BackGradientStyle = Infragistics.Win.GradientStyle.ForwardDiagonal
        Appearance216.BorderColor = System.Drawing.Color.Orange
        UltraExplorerBarGroup1.ItemSettings.AppearancesSmall.ActiveAppearance = Appearance216
        Appearance217.BackGradientStyle = Infragistics.Win.GradientStyle.None
        UltraExplorerBarGroup1.ItemSettings.AppearancesSmall.Appearance = Appearance217
        Appearance218.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance218.BackColor2 = System.Drawing.Color.Orange
        Appearance218.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance218.BackGradientStyle = Infragistics.Win.GradientStyle.ForwardDiagonal
        Appearance218.BorderColor = System.Drawing.Color.Orange
        UltraExplorerBarGroup1.ItemSettings.AppearancesSmall.CheckedAppearance = Appearance218
        UltraExplorerBarGroup1.Settings.AllowDrag = Infragistics.Win.DefaultableBoolean.[False]
        UltraExplorerBarGroup1.Settings.AllowEdit = Infragistics.Win.DefaultableBoolean.[False]
        UltraExplorerBarGroup1.Settings.AllowItemDrop = Infragistics.Win.DefaultableBoolean.[False]
        UltraExplorerBarGroup1.Settings.AllowItemUncheck = Infragistics.Win.DefaultableBoolean.[False]
        Appearance219.BackColor = System.Drawing.Color.Transparent
        UltraExplorerBarGroup1.Settings.AppearancesSmall.Appearance = Appearance219
        Appearance220.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance220.BackColor2 = System.Drawing.Color.Orange
        Appearance220.BackGradientStyle = Infragistics.Win.GradientStyle.ForwardInLargerRight
        UltraExplorerBarGroup1.Settings.AppearancesSmall.HeaderAppearance = Appearance220
        UltraExplorerBarGroup1.Settings.HotTracking = Infragistics.Win.DefaultableBoolean.[False]
        UltraExplorerBarGroup1.Settings.ShowExpansionIndicator = Infragistics.Win.DefaultableBoolean.[False]
        UltraExplorerBarGroup1.Settings.ShowInkButton = Infragistics.Win.ShowInkButton.Never
        UltraExplorerBarGroup1.Settings.ShowToolTips = Infragistics.Win.DefaultableBoolean.[False]
        UltraExplorerBarGroup1.Text = "Batch Configuration Steps"
        UltraExplorerBarItem10.Key = "licensecount"
        Appearance221.Image = Global.UI.My.Resources.Resources.licenses_smal2l
        UltraExplorerBarItem10.Settings.AppearancesSmall.Appearance = Appearance221
        UltraExplorerBarItem10.Settings.Height = 12
        UltraExplorerBarItem10.Text = "You have {0}"
        UltraExplorerBarItem11.Key = "LIC"
        UltraExplorerBarItem11.Settings.HotTracking = Infragistics.Win.DefaultableBoolean.[True]
        UltraExplorerBarItem11.Settings.HotTrackStyle = Infragistics.Win.UltraWinExplorerBar.ItemHotTrackStyle.Underline
        UltraExplorerBarItem11.Settings.UseDefaultImage = Infragistics.Win.DefaultableBoolean.[False]
        UltraExplorerBarItem11.Text = " migration licenses"
        UltraExplorerBarItem11.ToolTipText = "Click here to manage"
        UltraExplorerBarItem12.Key = "Refresh"
        Appearance222.Image = Global.UI.My.Resources.Resources.expandallicon
        UltraExplorerBarItem12.Settings.AppearancesSmall.Appearance = Appearance222
        UltraExplorerBarItem12.Settings.HotTracking = Infragistics.Win.DefaultableBoolean.[True]
        UltraExplorerBarItem12.Settings.HotTrackStyle = Infragistics.Win.UltraWinExplorerBar.ItemHotTrackStyle.Glow
        UltraExplorerBarItem12.Settings.Style = Infragistics.Win.UltraWinExplorerBar.ItemStyle.TextOnlyHorizontal
        UltraExplorerBarItem12.Text = "Refresh License Count"
        UltraExplorerBarItem12.ToolTipText = "Click here to refresh"
        UltraExplorerBarGroup2.Items.AddRange(New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem() {UltraExplorerBarItem10, UltraExplorerBarItem11, UltraExplorerBarItem12})
        Appearance223.ForeColor = System.Drawing.Color.White
        UltraExplorerBarGroup2.ItemSettings.AppearancesSmall.Appearance = Appearance223
        UltraExplorerBarGroup2.ItemSettings.MaxLines = 3
        UltraExplorerBarGroup2.ItemSettings.Style = Infragistics.Win.UltraWinExplorerBar.ItemStyle.ImageAndText
        UltraExplorerBarGroup2.Key = "licensing"
        Appearance224.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(3, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(195, Byte), Integer))
        Appearance224.BackGradientStyle = Infragistics.Win.GradientStyle.VerticalBump
        UltraExplorerBarGroup2.Settings.AppearancesSmall.HeaderAppearance = Appearance224
        UltraExplorerBarGroup2.Settings.HotTracking = Infragistics.Win.DefaultableBoolean.[False]
        UltraExplorerBarGroup2.Settings.MaxLines = 3
        UltraExplorerBarGroup2.Text = "Licensing"
        UltraExplorerBarItem13.Key = "esu"
        Appearance225.Image = Global.UI.My.Resources.Resources.folder_startup
        UltraExplorerBarItem13.Settings.AppearancesSmall.Appearance = Appearance225
        UltraExplorerBarItem13.Settings.HotTracking = Infragistics.Win.DefaultableBoolean.[True]
        UltraExplorerBarItem13.Settings.HotTrackStyle = Infragistics.Win.UltraWinExplorerBar.ItemHotTrackStyle.Glow
        UltraExplorerBarItem13.Text = "Environment Setup Utility"
        UltraExplorerBarItem14.Key = "lw"
        Appearance226.Image = Global.UI.My.Resources.Resources.licenses_smal2l
        UltraExplorerBarItem14.Settings.AppearancesSmall.Appearance = Appearance226
        UltraExplorerBarItem14.Settings.HotTracking = Infragistics.Win.DefaultableBoolean.[True]
        UltraExplorerBarItem14.Settings.HotTrackStyle = Infragistics.Win.UltraWinExplorerBar.ItemHotTrackStyle.Glow
        UltraExplorerBarItem14.Text = "License Wizard"
        UltraExplorerBarGroup3.Items.AddRange(New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem() {UltraExplorerBarItem13, UltraExplorerBarItem14})
        Appearance227.ForeColor = System.Drawing.Color.White
        UltraExplorerBarGroup3.ItemSettings.AppearancesSmall.Appearance = Appearance227
        UltraExplorerBarGroup3.ItemSettings.Style = Infragistics.Win.UltraWinExplorerBar.ItemStyle.ImageAndText
        UltraExplorerBarGroup3.Key = "quicklinks"
        Appearance228.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(3, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(195, Byte), Integer))
        Appearance228.BackGradientStyle = Infragistics.Win.GradientStyle.VerticalCenter
        UltraExplorerBarGroup3.Settings.AppearancesSmall.HeaderAppearance = Appearance228
        UltraExplorerBarGroup3.Settings.HotTracking = Infragistics.Win.DefaultableBoolean.[False]
        UltraExplorerBarGroup3.Text = "Quick Links"
        Me.UltraBar_MigSteps.Groups.AddRange(New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup() {UltraExplorerBarGroup1, UltraExplorerBarGroup2, UltraExplorerBarGroup3})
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
        Me.UltraBar_MigSteps.ItemSettings.Style = Infragistics.Win.UltraWinExplorerBar.ItemStyle.ImageAndText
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
        Me.UltraBar_MigSteps.Scrollbars = Infragistics.Win.UltraWinExplorerBar.ScrollbarStyle.Automatic
        Me.UltraBar_MigSteps.Size = New System.Drawing.Size(179, 519)
        Me.UltraBar_MigSteps.TabIndex = 1
        Me.UltraBar_MigSteps.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        UltraToolTipInfo1.Enabled = Infragistics.Win.DefaultableBoolean.[False]
        UltraToolTipInfo1.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        UltraToolTipInfo1.ToolTipText = "This is the status panel.  It shows you where you are in the migration steps and " & _
            "also displays key licensing information."
        UltraToolTipInfo1.ToolTipTitle = "Status Panel"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.UltraBar_MigSteps, UltraToolTipInfo1)
        Me.UltraBar_MigSteps.UseFlatMode = Infragistics.Win.DefaultableBoolean.[True]
        Me.UltraBar_MigSteps.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Appearance229.BackColor = System.Drawing.Color.White
        Appearance229.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.UltraGroupBox2.Appearance = Appearance229
        Me.UltraGroupBox2.BackColorInternal = System.Drawing.Color.Transparent
        Me.UltraGroupBox2.BorderStyle = Infragistics.Win.Misc.GroupBoxBorderStyle.Rounded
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
        Me.lblO365Status.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2010Silver
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblO365Status, Nothing)
        Me.lblO365Status.Size = New System.Drawing.Size(433, 20)
        Me.lblO365Status.StateCommon.DrawFocus = ComponentFactory.Krypton.Toolkit.InheritBool.[False]
        Me.lblO365Status.TabIndex = 3
        Me.lblO365Status.TabStop = False
        UltraToolTipInfo2.ToolTipText = "Click this label to refresh Office 365 data"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.lblO365Status, UltraToolTipInfo2)
        Me.lblO365Status.Values.Image = Global.UI.My.Resources.Resources.external_link_16
        Me.lblO365Status.Values.Text = "Office365 Data Last Collected 12/12/2014 12:54 PM - Click to Refresh Now"
        Me.lblO365Status.Visible = False
        Appearance230.BackColor = System.Drawing.Color.Transparent
        Appearance230.ForeColor = System.Drawing.Color.DimGray
        Appearance230.TextHAlignAsString = "Right"
        Me.lblFileVersion.Appearance = Appearance230
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblFileVersion, "")
        Me.lblFileVersion.Font = New System.Drawing.Font("Segoe UI", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.lblFileVersion, "")
        Me.lblFileVersion.Location = New System.Drawing.Point(634, 62)
        Me.lblFileVersion.Name = "lblFileVersion"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblFileVersion, Nothing)
        Me.lblFileVersion.Size = New System.Drawing.Size(252, 14)
        Me.lblFileVersion.TabIndex = 4
        Me.lblFileVersion.Text = "File Version: 5.0.20071010.1010101"
        Me.lblFileVersion.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        Me.UltraPictureBox12.BorderShadowColor = System.Drawing.Color.Empty
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraPictureBox12, "")
        Me.UltraPictureBox12.Image = CType(resources.GetObject("UltraPictureBox12.Image"), Object)
        Me.ConfigSettingsManager1.SetKey(Me.UltraPictureBox12, "")
        Me.UltraPictureBox12.Location = New System.Drawing.Point(745, 9)
        Me.UltraPictureBox12.Name = "UltraPictureBox12"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraPictureBox12, Nothing)
        Me.UltraPictureBox12.Size = New System.Drawing.Size(140, 48)
        Me.UltraPictureBox12.TabIndex = 2
        Appearance231.FontData.BoldAsString = "True"
        Appearance231.FontData.Name = "Segoe UI"
        Appearance231.ForeColor = System.Drawing.Color.DimGray
        Me.UltraLabel8.Appearance = Appearance231
        Me.UltraLabel8.AutoSize = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel8, "")
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel8, "")
        Me.UltraLabel8.Location = New System.Drawing.Point(1, 37)
        Me.UltraLabel8.Name = "UltraLabel8"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel8, Nothing)
        Me.UltraLabel8.Size = New System.Drawing.Size(200, 16)
        Me.UltraLabel8.TabIndex = 1
        Me.UltraLabel8.Text = "  Making Exchange migrations a snap!"
        Me.UltraLabel8.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        Appearance232.FontData.BoldAsString = "True"
        Appearance232.FontData.Name = "Segoe UI"
        Appearance232.ForeColor = System.Drawing.Color.FromArgb(CType(CType(8, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Appearance232.TextVAlignAsString = "Middle"
        Me.UltraLabel1.Appearance = Appearance232
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel1, "")
        Me.UltraLabel1.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel1, "")
        Me.UltraLabel1.Location = New System.Drawing.Point(1, 4)
        Me.UltraLabel1.Name = "UltraLabel1"
        Me.UltraLabel1.Padding = New System.Drawing.Size(0, 1)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel1, Nothing)
        Me.UltraLabel1.Size = New System.Drawing.Size(785, 42)
        Me.UltraLabel1.TabIndex = 0
        Me.UltraLabel1.Text = "Ellerix Express Migrator - Batch Configuration Wizard"
        Me.UltraLabel1.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        Appearance233.BackColor = System.Drawing.Color.FromArgb(CType(CType(99, Byte), Integer), CType(CType(117, Byte), Integer), CType(CType(214, Byte), Integer))
        Appearance233.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(149, Byte), Integer), CType(CType(21, Byte), Integer))
        Appearance233.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Me.UltraLabel2.Appearance = Appearance233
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
        Me.KryptonPanel1.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2007Blue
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
        Me.KryptonPalette.BasePaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2007Blue
        Me.KryptonPalette.BaseRenderMode = ComponentFactory.Krypton.Toolkit.RendererMode.Office2010
        Me.KryptonPalette.ButtonStyles.ButtonCommon.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonPalette.Common.StateCommon.Content.LongText.Font = New System.Drawing.Font("Segoe UI", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonPalette.Common.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Segoe UI", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonPalette.HeaderStyles.HeaderCommon.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonManager1.GlobalPalette = Me.KryptonPalette
        Me.KryptonManager1.GlobalPaletteMode = ComponentFactory.Krypton.Toolkit.PaletteModeManager.Office2010Black
        Me.KryptonPalette.BasePaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2007Blue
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
        Me.Ex2007MgmtRuntimeCodeExecutionManager.References = "Microsoft.Exchange.Data" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Microsoft.Exchange.Data.Directory" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Microso" & _
            "ft.exchange.diagnostics" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Migration.Common" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "System.DirectoryServices" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "S" & _
            "ystem.Management.Automation"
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
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 15)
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
        Me.Name = "FormMigrationLight"
        Me.ConfigSettingsManager1.SetPropertyNames(Me, New String(-1) {})
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Ellerix Express Migrator"
        Me.UltraTabPageControl7.ResumeLayout(False)
        Me.UltraTabPageControl7.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabPageControl23.ResumeLayout(False)
        CType(Me.UltraGroupBox19, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraGroupBox19.ResumeLayout(False)
        Me.UltraGroupBox19.PerformLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabPageControl24.ResumeLayout(False)
        CType(Me.UltraGroupBox20, System.ComponentModel.ISupportInitialize).EndInit()

    End Sub
End Class
