Partial Class FormMigration
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart16()

        Dim UltraTab13 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab14 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab15 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab16 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab17 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab18 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab19 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab20 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab21 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab22 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim Appearance181 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance182 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance183 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance184 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance185 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance186 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance187 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance188 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraToolTipInfo13 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Use this button to save your migration settings to a migration settings package f" & _
                "or use again on another migration console or for anther migration.", Infragistics.Win.ToolTipImage.Info, "Save migration settings", Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance189 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance190 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance191 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance192 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance193 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance194 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance195 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance196 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance197 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance198 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance199 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance200 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance201 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraToolTipInfo14 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Use this button to browse for a directory to host the Profile Manager Control " & _
                "File for use during the client profile update process post migration", Infragistics.Win.ToolTipImage.Info, "Select Profile Manager Control File Location", Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance202 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance203 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance204 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance205 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance206 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance207 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance208 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance209 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraTab23 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab24 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim Appearance210 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMigration))
        UltraTab13.TabPage = Me.pageGeneralMigrationOptions
        UltraTab13.Text = "General options"
        UltraTab14.Key = "targetrights"
        UltraTab14.TabPage = Me.pageMailboxOwnership
        UltraTab14.Text = "Target mailbox ownership rights"
        UltraTab15.TabPage = Me.UltraTabPageControl22
        UltraTab15.Text = "Scripting"
        UltraTab16.TabPage = Me.UltraTabPageControl1
        UltraTab16.Text = "Performance"
        UltraTab17.TabPage = Me.UltraTabPageControl2
        UltraTab17.Text = "Dry Run Options"
        UltraTab18.TabPage = Me.tabPageSharePoint
        UltraTab18.Text = "SharePoint Integration"
        UltraTab19.Key = "EWS"
        UltraTab19.TabPage = Me.UltraTabPageControl4
        UltraTab19.Text = "Enterprise Wide Settings"
        UltraTab20.TabPage = Me.UltraTabPageControl26
        UltraTab20.Text = "Default language settings"
        UltraTab20.Visible = False
        UltraTab21.TabPage = Me.tabPageNotificationSettings
        UltraTab21.Text = "Notification settings"
        UltraTab22.Key = "Migrationscheduling"
        UltraTab22.TabPage = Me.UltraTabPageControl6
        UltraTab22.Text = "Migration scheduling"
        Me.MigOptions.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab13, UltraTab14, UltraTab15, UltraTab16, UltraTab17, UltraTab18, UltraTab19, UltraTab20, UltraTab21, UltraTab22})
        Me.MigOptions.Tag = ""
        Me.MigOptions.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraTabSharedControlsPage2, "")
        Me.ConfigSettingsManager1.SetKey(Me.UltraTabSharedControlsPage2, "")
        Me.UltraTabSharedControlsPage2.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabSharedControlsPage2.Name = "UltraTabSharedControlsPage2"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraTabSharedControlsPage2, Nothing)
        Me.UltraTabSharedControlsPage2.Size = New System.Drawing.Size(689, 367)
        Appearance181.FontData.Name = "Segoe UI"
        Appearance181.ForeColor = System.Drawing.Color.Black
        Appearance181.TextVAlignAsString = "Bottom"
        Me.UltraLabel74.Appearance = Appearance181
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel74, "")
        Me.UltraLabel74.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraLabel74.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel74, "")
        Me.UltraLabel74.Location = New System.Drawing.Point(0, 36)
        Me.UltraLabel74.Name = "UltraLabel74"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel74, Nothing)
        Me.UltraLabel74.Size = New System.Drawing.Size(712, 16)
        Me.UltraLabel74.TabIndex = 1
        Me.UltraLabel74.Text = "Please specify start time and migration options"
        Me.UltraLabel74.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        Appearance182.FontData.Name = "Segoe UI"
        Appearance182.ForeColor = System.Drawing.Color.FromArgb(CType(CType(8, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Appearance182.TextVAlignAsString = "Bottom"
        Me.UltraLabel75.Appearance = Appearance182
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel75, "")
        Me.UltraLabel75.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraLabel75.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel75, "")
        Me.UltraLabel75.Location = New System.Drawing.Point(0, 0)
        Me.UltraLabel75.Name = "UltraLabel75"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel75, Nothing)
        Me.UltraLabel75.Size = New System.Drawing.Size(712, 36)
        Me.UltraLabel75.TabIndex = 0
        Me.UltraLabel75.Text = "Migration options"
        Me.UltraLabel75.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        Me.ConfigSettingsManager1.SetControlGroup(Me.pageProfileManager, "")
        Me.pageProfileManager.Controls.Add(Me.UltraGroupBox4)
        Me.pageProfileManager.Controls.Add(Me.grpClientProfileProvisioning)
        Me.pageProfileManager.Controls.Add(Me.chkUseProfileManager)
        Me.pageProfileManager.Controls.Add(Me.UltraLabel76)
        Me.pageProfileManager.Controls.Add(Me.UltraLabel77)
        Me.ConfigSettingsManager1.SetKey(Me.pageProfileManager, "")
        Me.pageProfileManager.Location = New System.Drawing.Point(-10000, -10000)
        Me.pageProfileManager.Name = "pageProfileManager"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.pageProfileManager, Nothing)
        Me.pageProfileManager.Size = New System.Drawing.Size(712, 519)
        Me.pageProfileManager.Tag = "11"
        Appearance183.FontData.Name = "Segoe UI"
        Me.UltraGroupBox4.Appearance = Appearance183
        Me.UltraGroupBox4.BorderStyle = Infragistics.Win.Misc.GroupBoxBorderStyle.RectangularSolid
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraGroupBox4, "")
        Me.UltraGroupBox4.Controls.Add(Me.UltraLabel3)
        Me.UltraGroupBox4.Controls.Add(Me.btnSaveMigrationPackage)
        Me.UltraGroupBox4.ForeColor = System.Drawing.Color.Black
        Appearance184.FontData.BoldAsString = "True"
        Appearance184.ForeColor = System.Drawing.Color.Black
        Me.UltraGroupBox4.HeaderAppearance = Appearance184
        Me.ConfigSettingsManager1.SetKey(Me.UltraGroupBox4, "")
        Me.UltraGroupBox4.Location = New System.Drawing.Point(12, 369)
        Me.UltraGroupBox4.Name = "UltraGroupBox4"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraGroupBox4, Nothing)
        Me.UltraGroupBox4.Size = New System.Drawing.Size(688, 107)
        Me.UltraGroupBox4.TabIndex = 4
        Me.UltraGroupBox4.Text = "Configuration Settings"
        Me.UltraGroupBox4.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        Appearance185.FontData.Name = "Segoe UI"
        Me.UltraLabel3.Appearance = Appearance185
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel3, "")
        Me.UltraLabel3.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel3, "")
        Me.UltraLabel3.Location = New System.Drawing.Point(8, 23)
        Me.UltraLabel3.Name = "UltraLabel3"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel3, Nothing)
        Me.UltraLabel3.Size = New System.Drawing.Size(538, 44)
        Me.UltraLabel3.TabIndex = 0
        Me.UltraLabel3.Text = "You can save your migration settings to a migration settings file for use the nex" & _
            "t time you run the application. To save your settings, click the Save migration s" & _
            "ettings button."
        Me.UltraLabel3.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        Me.btnSaveMigrationPackage.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance186.AlphaLevel = CType(56, Short)
        Appearance186.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance186.FontData.BoldAsString = "False"
        Appearance186.FontData.Name = "Segoe UI"
        Appearance186.FontData.UnderlineAsString = "True"
        Appearance186.ForeColor = System.Drawing.Color.Black
        Appearance186.ForegroundAlpha = Infragistics.Win.Alpha.Transparent
        Appearance186.Image = Global.UI.My.Resources.Resources.Welcome
        Appearance186.ImageAlpha = Infragistics.Win.Alpha.Transparent
        Appearance186.ImageHAlign = Infragistics.Win.HAlign.Center
        Appearance186.ImageVAlign = Infragistics.Win.VAlign.Top
        Appearance186.TextHAlignAsString = "Center"
        Me.btnSaveMigrationPackage.Appearance = Appearance186
        Me.btnSaveMigrationPackage.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPCommandButton
        Me.ConfigSettingsManager1.SetControlGroup(Me.btnSaveMigrationPackage, "")
        Appearance187.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Appearance187.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance187.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.btnSaveMigrationPackage.HotTrackAppearance = Appearance187
        Me.ConfigSettingsManager1.SetKey(Me.btnSaveMigrationPackage, "")
        Me.btnSaveMigrationPackage.Location = New System.Drawing.Point(529, 72)
        Me.btnSaveMigrationPackage.Name = "btnSaveMigrationPackage"
        Appearance188.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance188.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Appearance188.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.btnSaveMigrationPackage.PressedAppearance = Appearance188
        Me.ConfigSettingsManager1.SetPropertyNames(Me.btnSaveMigrationPackage, Nothing)
        Me.btnSaveMigrationPackage.ShowFocusRect = False
        Me.btnSaveMigrationPackage.ShowOutline = False
        Me.btnSaveMigrationPackage.Size = New System.Drawing.Size(155, 28)
        Me.btnSaveMigrationPackage.TabIndex = 1
        Me.btnSaveMigrationPackage.Text = "&Save migration settings"
        UltraToolTipInfo13.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        UltraToolTipInfo13.ToolTipText = "Use this button to save your migration settings to a migration settings package f" & _
            "or use again on another migration console or for anther migration."
        UltraToolTipInfo13.ToolTipTitle = "Save migration settings"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.btnSaveMigrationPackage, UltraToolTipInfo13)
        Me.btnSaveMigrationPackage.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Appearance189.FontData.Name = "Segoe UI"
        Me.grpClientProfileProvisioning.Appearance = Appearance189
        Me.grpClientProfileProvisioning.BorderStyle = Infragistics.Win.Misc.GroupBoxBorderStyle.RectangularSolid
        Me.ConfigSettingsManager1.SetControlGroup(Me.grpClientProfileProvisioning, "")
        Me.grpClientProfileProvisioning.Controls.Add(Me.txtCasArrayName)
        Me.grpClientProfileProvisioning.Controls.Add(Me.RdoUseThisCas)
        Me.grpClientProfileProvisioning.Controls.Add(Me.RdoCasDefault)
        Me.grpClientProfileProvisioning.Controls.Add(Me.chkShutDownOutlookClient)
        Me.grpClientProfileProvisioning.Controls.Add(Me.UltraFormattedLinkLabel1)
        Me.grpClientProfileProvisioning.Controls.Add(Me.UltraPictureBox14)
        Me.grpClientProfileProvisioning.Controls.Add(Me.UltraLabel87)
        Me.grpClientProfileProvisioning.Controls.Add(Me.btnShowConfigEditor)
        Me.grpClientProfileProvisioning.Controls.Add(Me.butBrowseforProfileControlLocation)
        Me.grpClientProfileProvisioning.Controls.Add(Me.chkHideProfileManagerUI)
        Me.grpClientProfileProvisioning.Controls.Add(Me.chkRunCleanReminderSwitch)
        Me.grpClientProfileProvisioning.Controls.Add(Me.chkRunFreeBusySwitch)
        Me.grpClientProfileProvisioning.Controls.Add(Me.txtProfileControlFileLocation)
        Me.grpClientProfileProvisioning.Controls.Add(Me.UltraLabel86)
        Appearance190.FontData.BoldAsString = "True"
        Appearance190.ForeColor = System.Drawing.Color.Black
        Appearance190.Image = Global.UI.My.Resources.Resources.clientprofile
        Me.grpClientProfileProvisioning.HeaderAppearance = Appearance190
        Me.ConfigSettingsManager1.SetKey(Me.grpClientProfileProvisioning, "")
        Me.grpClientProfileProvisioning.Location = New System.Drawing.Point(12, 96)
        Me.grpClientProfileProvisioning.Name = "grpClientProfileProvisioning"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.grpClientProfileProvisioning, Nothing)
        Me.grpClientProfileProvisioning.Size = New System.Drawing.Size(688, 267)
        Me.grpClientProfileProvisioning.TabIndex = 3
        Me.grpClientProfileProvisioning.Text = "Profile Manager Options"
        Me.grpClientProfileProvisioning.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        Appearance191.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtCasArrayName.Appearance = Appearance191
        Me.txtCasArrayName.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ConfigSettingsManager1.SetControlGroup(Me.txtCasArrayName, "FrmMig")
        Me.txtCasArrayName.Enabled = False
        Me.ConfigSettingsManager1.SetEnabled(Me.txtCasArrayName, True)
        Me.txtCasArrayName.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.txtCasArrayName, "")
        Me.txtCasArrayName.Location = New System.Drawing.Point(28, 178)
        Me.txtCasArrayName.Name = "txtCasArrayName"
        Me.txtCasArrayName.NullText = "<No CAS Array specified>"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.txtCasArrayName, New String() {"Text"})
        Me.txtCasArrayName.Size = New System.Drawing.Size(282, 20)
        Me.txtCasArrayName.TabIndex = 8
        Me.ConfigSettingsManager1.SetControlGroup(Me.RdoUseThisCas, "")
        Me.ConfigSettingsManager1.SetKey(Me.RdoUseThisCas, "")
        Me.RdoUseThisCas.Location = New System.Drawing.Point(12, 158)
        Me.RdoUseThisCas.Name = "RdoUseThisCas"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.RdoUseThisCas, Nothing)
        Me.RdoUseThisCas.Size = New System.Drawing.Size(301, 18)
        Me.RdoUseThisCas.StateCommon.ShortText.Color1 = System.Drawing.Color.Black
        Me.RdoUseThisCas.StateCommon.ShortText.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RdoUseThisCas.StateNormal.ShortText.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RdoUseThisCas.TabIndex = 7
        Me.RdoUseThisCas.Values.Text = "Outlook clients should use the following CAS Array name:"
        Me.RdoCasDefault.Checked = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.RdoCasDefault, "")
        Me.ConfigSettingsManager1.SetKey(Me.RdoCasDefault, "")
        Me.RdoCasDefault.Location = New System.Drawing.Point(12, 137)
        Me.RdoCasDefault.Name = "RdoCasDefault"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.RdoCasDefault, Nothing)
        Me.RdoCasDefault.Size = New System.Drawing.Size(265, 18)
        Me.RdoCasDefault.StateCommon.ShortText.Color1 = System.Drawing.Color.Black
        Me.RdoCasDefault.StateCommon.ShortText.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RdoCasDefault.StateNormal.ShortText.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RdoCasDefault.TabIndex = 6
        Me.RdoCasDefault.Values.Text = "Outlook clients should use CAS of target database"
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkShutDownOutlookClient, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkShutDownOutlookClient, True)
        Me.ConfigSettingsManager1.SetKey(Me.chkShutDownOutlookClient, "")
        Me.chkShutDownOutlookClient.Location = New System.Drawing.Point(0, 244)
        Me.chkShutDownOutlookClient.Name = "chkShutDownOutlookClient"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkShutDownOutlookClient, New String() {"checked"})
        Me.chkShutDownOutlookClient.Size = New System.Drawing.Size(456, 19)
        Me.chkShutDownOutlookClient.TabIndex = 11
        Me.chkShutDownOutlookClient.Text = "Shutdown the outlook client if it's running prior to updating the client profile"
        Me.chkShutDownOutlookClient.Visible = False
        Me.UltraFormattedLinkLabel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance192.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.UltraFormattedLinkLabel1.Appearance = Appearance192
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraFormattedLinkLabel1, "")
        Me.ConfigSettingsManager1.SetKey(Me.UltraFormattedLinkLabel1, "")
        Appearance193.ForeColor = System.Drawing.Color.DarkBlue
        Me.UltraFormattedLinkLabel1.LinkAppearance = Appearance193
        Me.UltraFormattedLinkLabel1.Location = New System.Drawing.Point(447, 136)
        Me.UltraFormattedLinkLabel1.Name = "UltraFormattedLinkLabel1"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraFormattedLinkLabel1, Nothing)
        Me.UltraFormattedLinkLabel1.Size = New System.Drawing.Size(237, 15)
        Me.UltraFormattedLinkLabel1.TabIndex = 5
        Me.UltraFormattedLinkLabel1.TabStop = True
        Me.UltraFormattedLinkLabel1.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        Me.UltraFormattedLinkLabel1.TreatValueAs = Infragistics.Win.FormattedLinkLabel.TreatValueAs.FormattedString
        Me.UltraFormattedLinkLabel1.UnderlineLinks = Infragistics.Win.FormattedLinkLabel.UnderlineLink.WhenHovered
        Me.UltraFormattedLinkLabel1.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraFormattedLinkLabel1.Value = "<span style=""color:_x0023_3366ff_x003B__x0020_text-decoration:underline_x003B_"">L" & _
            "earn More about Profile Manager</span>"
        Appearance194.ForeColor = System.Drawing.Color.Purple
        Me.UltraFormattedLinkLabel1.VisitedLinkAppearance = Appearance194
        Me.UltraPictureBox14.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UltraPictureBox14.AutoSize = True
        Me.UltraPictureBox14.BorderShadowColor = System.Drawing.Color.Empty
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraPictureBox14, "")
        Me.UltraPictureBox14.Image = CType(resources.GetObject("UltraPictureBox14.Image"), Object)
        Me.ConfigSettingsManager1.SetKey(Me.UltraPictureBox14, "")
        Me.UltraPictureBox14.Location = New System.Drawing.Point(430, 134)
        Me.UltraPictureBox14.Name = "UltraPictureBox14"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraPictureBox14, Nothing)
        Me.UltraPictureBox14.Size = New System.Drawing.Size(16, 16)
        Me.UltraPictureBox14.TabIndex = 4
        Appearance195.FontData.Name = "Segoe UI"
        Me.UltraLabel87.Appearance = Appearance195
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel87, "")
        Me.UltraLabel87.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel87, "")
        Me.UltraLabel87.Location = New System.Drawing.Point(4, 25)
        Me.UltraLabel87.Name = "UltraLabel87"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel87, Nothing)
        Me.UltraLabel87.Size = New System.Drawing.Size(680, 57)
        Me.UltraLabel87.TabIndex = 0
        Me.UltraLabel87.Text = resources.GetString("UltraLabel87.Text")
        Me.UltraLabel87.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        Me.btnShowConfigEditor.Anchor = System.Windows.Forms.AnchorStyles.None
        Appearance196.AlphaLevel = CType(56, Short)
        Appearance196.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance196.FontData.BoldAsString = "False"
        Appearance196.FontData.Name = "Segoe UI"
        Appearance196.FontData.UnderlineAsString = "True"
        Appearance196.ForeColor = System.Drawing.Color.Black
        Appearance196.ForegroundAlpha = Infragistics.Win.Alpha.Transparent
        Appearance196.ImageAlpha = Infragistics.Win.Alpha.Transparent
        Appearance196.ImageHAlign = Infragistics.Win.HAlign.Center
        Appearance196.ImageVAlign = Infragistics.Win.VAlign.Top
        Appearance196.TextHAlignAsString = "Center"
        Me.btnShowConfigEditor.Appearance = Appearance196
        Me.btnShowConfigEditor.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPCommandButton
        Me.ConfigSettingsManager1.SetControlGroup(Me.btnShowConfigEditor, "")
        Appearance197.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Appearance197.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance197.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.btnShowConfigEditor.HotTrackAppearance = Appearance197
        Me.ConfigSettingsManager1.SetKey(Me.btnShowConfigEditor, "")
        Me.btnShowConfigEditor.Location = New System.Drawing.Point(512, 171)
        Me.btnShowConfigEditor.Name = "btnShowConfigEditor"
        Appearance198.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance198.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Appearance198.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.btnShowConfigEditor.PressedAppearance = Appearance198
        Me.ConfigSettingsManager1.SetPropertyNames(Me.btnShowConfigEditor, Nothing)
        Me.btnShowConfigEditor.ShowFocusRect = False
        Me.btnShowConfigEditor.ShowOutline = False
        Me.btnShowConfigEditor.Size = New System.Drawing.Size(172, 27)
        Me.btnShowConfigEditor.TabIndex = 9
        Me.btnShowConfigEditor.Text = "Show Profile Config Editor"
        Me.btnShowConfigEditor.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.btnShowConfigEditor.UseOsThemes = Infragistics.Win.DefaultableBoolean.[True]
        Me.butBrowseforProfileControlLocation.Anchor = System.Windows.Forms.AnchorStyles.None
        Appearance199.AlphaLevel = CType(56, Short)
        Appearance199.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance199.FontData.BoldAsString = "False"
        Appearance199.FontData.Name = "Segoe UI"
        Appearance199.FontData.UnderlineAsString = "True"
        Appearance199.ForeColor = System.Drawing.Color.Black
        Appearance199.ForegroundAlpha = Infragistics.Win.Alpha.Transparent
        Appearance199.Image = Global.UI.My.Resources.Resources.expandallicon
        Appearance199.ImageAlpha = Infragistics.Win.Alpha.Transparent
        Appearance199.ImageHAlign = Infragistics.Win.HAlign.Center
        Appearance199.ImageVAlign = Infragistics.Win.VAlign.Top
        Appearance199.TextHAlignAsString = "Center"
        Me.butBrowseforProfileControlLocation.Appearance = Appearance199
        Me.butBrowseforProfileControlLocation.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPCommandButton
        Me.ConfigSettingsManager1.SetControlGroup(Me.butBrowseforProfileControlLocation, "")
        Appearance200.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Appearance200.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance200.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butBrowseforProfileControlLocation.HotTrackAppearance = Appearance200
        Me.ConfigSettingsManager1.SetKey(Me.butBrowseforProfileControlLocation, "")
        Me.butBrowseforProfileControlLocation.Location = New System.Drawing.Point(616, 100)
        Me.butBrowseforProfileControlLocation.Name = "butBrowseforProfileControlLocation"
        Appearance201.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance201.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Appearance201.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butBrowseforProfileControlLocation.PressedAppearance = Appearance201
        Me.ConfigSettingsManager1.SetPropertyNames(Me.butBrowseforProfileControlLocation, Nothing)
        Me.butBrowseforProfileControlLocation.ShowFocusRect = False
        Me.butBrowseforProfileControlLocation.ShowOutline = False
        Me.butBrowseforProfileControlLocation.Size = New System.Drawing.Size(68, 27)
        Me.butBrowseforProfileControlLocation.TabIndex = 3
        Me.butBrowseforProfileControlLocation.Text = "&Browse"
        UltraToolTipInfo14.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        UltraToolTipInfo14.ToolTipText = "Use this button to browse for a directory to host the Profile Manager Control " & _
            "File for use during the client profile update process post migration"
        UltraToolTipInfo14.ToolTipTitle = "Select Profile Manager Control File Location"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.butBrowseforProfileControlLocation, UltraToolTipInfo14)
        Me.butBrowseforProfileControlLocation.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.butBrowseforProfileControlLocation.UseOsThemes = Infragistics.Win.DefaultableBoolean.[True]
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkHideProfileManagerUI, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkHideProfileManagerUI, True)
        Me.ConfigSettingsManager1.SetKey(Me.chkHideProfileManagerUI, "")
        Me.chkHideProfileManagerUI.Location = New System.Drawing.Point(0, 244)
        Me.chkHideProfileManagerUI.Name = "chkHideProfileManagerUI"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkHideProfileManagerUI, New String() {"checked"})
        Me.chkHideProfileManagerUI.Size = New System.Drawing.Size(323, 17)
        Me.chkHideProfileManagerUI.TabIndex = 12
        Me.chkHideProfileManagerUI.Text = "Hide Profile Manager splash screen on end user desktops"
        Me.chkHideProfileManagerUI.Visible = False
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkRunCleanReminderSwitch, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkRunCleanReminderSwitch, True)
        Me.ConfigSettingsManager1.SetKey(Me.chkRunCleanReminderSwitch, "")
        Me.chkRunCleanReminderSwitch.Location = New System.Drawing.Point(0, 244)
        Me.chkRunCleanReminderSwitch.Name = "chkRunCleanReminderSwitch"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkRunCleanReminderSwitch, New String() {"checked"})
        Me.chkRunCleanReminderSwitch.Size = New System.Drawing.Size(310, 16)
        Me.chkRunCleanReminderSwitch.TabIndex = 13
        Me.chkRunCleanReminderSwitch.Text = "Force the Outlook client to update the reminder database"
        Me.chkRunCleanReminderSwitch.Visible = False
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkRunFreeBusySwitch, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkRunFreeBusySwitch, True)
        Me.ConfigSettingsManager1.SetKey(Me.chkRunFreeBusySwitch, "")
        Me.chkRunFreeBusySwitch.Location = New System.Drawing.Point(0, 242)
        Me.chkRunFreeBusySwitch.Name = "chkRunFreeBusySwitch"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkRunFreeBusySwitch, New String() {"checked"})
        Me.chkRunFreeBusySwitch.Size = New System.Drawing.Size(333, 18)
        Me.chkRunFreeBusySwitch.TabIndex = 10
        Me.chkRunFreeBusySwitch.Text = "Force the Outlook client to populate free/busy information"
        Me.chkRunFreeBusySwitch.Visible = False
        Appearance202.FontData.Name = "Segoe UI"
        Me.txtProfileControlFileLocation.Appearance = Appearance202
        Me.ConfigSettingsManager1.SetControlGroup(Me.txtProfileControlFileLocation, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.txtProfileControlFileLocation, True)
        Me.ConfigSettingsManager1.SetKey(Me.txtProfileControlFileLocation, "")
        Me.txtProfileControlFileLocation.Location = New System.Drawing.Point(12, 102)
        Me.txtProfileControlFileLocation.Name = "txtProfileControlFileLocation"
        Me.txtProfileControlFileLocation.NullText = "<No control file location specified>"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.txtProfileControlFileLocation, New String() {"Text"})
        Me.txtProfileControlFileLocation.ReadOnly = True
        Me.txtProfileControlFileLocation.Size = New System.Drawing.Size(599, 23)
        Me.txtProfileControlFileLocation.TabIndex = 2
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel86, "")
        Me.UltraLabel86.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel86, "")
        Me.UltraLabel86.Location = New System.Drawing.Point(12, 81)
        Me.UltraLabel86.Name = "UltraLabel86"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel86, Nothing)
        Me.UltraLabel86.Size = New System.Drawing.Size(167, 19)
        Me.UltraLabel86.TabIndex = 1
        Me.UltraLabel86.Text = "Profile Control File Location:"
        Me.UltraLabel86.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        Appearance203.FontData.Name = "Segoe UI"
        Me.chkUseProfileManager.Appearance = Appearance203
        Me.chkUseProfileManager.Checked = True
        Me.chkUseProfileManager.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkUseProfileManager, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkUseProfileManager, True)
        Me.ConfigSettingsManager1.SetKey(Me.chkUseProfileManager, "")
        Me.chkUseProfileManager.Location = New System.Drawing.Point(7, 72)
        Me.chkUseProfileManager.Name = "chkUseProfileManager"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkUseProfileManager, New String() {"checked"})
        Me.chkUseProfileManager.Size = New System.Drawing.Size(411, 18)
        Me.chkUseProfileManager.TabIndex = 2
        Me.chkUseProfileManager.Text = "Use Ellerix Profile Manager to update Outlook client profiles"
        Me.chkUseProfileManager.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        Appearance204.FontData.Name = "Segoe UI"
        Appearance204.ForeColor = System.Drawing.Color.Black
        Appearance204.TextVAlignAsString = "Bottom"
        Me.UltraLabel76.Appearance = Appearance204
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel76, "")
        Me.UltraLabel76.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraLabel76.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel76, "")
        Me.UltraLabel76.Location = New System.Drawing.Point(0, 36)
        Me.UltraLabel76.Name = "UltraLabel76"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel76, Nothing)
        Me.UltraLabel76.Size = New System.Drawing.Size(712, 16)
        Me.UltraLabel76.TabIndex = 1
        Me.UltraLabel76.Text = "Please specify Outlook client profile provisioning and migration settings options"
        Me.UltraLabel76.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        Appearance205.FontData.Name = "Segoe UI"
        Appearance205.ForeColor = System.Drawing.Color.FromArgb(CType(CType(8, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Appearance205.TextVAlignAsString = "Bottom"
        Me.UltraLabel77.Appearance = Appearance205
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel77, "")
        Me.UltraLabel77.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraLabel77.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel77, "")
        Me.UltraLabel77.Location = New System.Drawing.Point(0, 0)
        Me.UltraLabel77.Name = "UltraLabel77"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel77, Nothing)
        Me.UltraLabel77.Size = New System.Drawing.Size(712, 36)
        Me.UltraLabel77.TabIndex = 0
        Me.UltraLabel77.Text = "Client profile provisioning and Migration settings"
        Me.UltraLabel77.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        Me.ConfigSettingsManager1.SetControlGroup(Me.pageLast, "")
        Me.pageLast.Controls.Add(Me.UltraPictureBox3)
        Me.pageLast.Controls.Add(Me.UltraLabel28)
        Me.pageLast.Controls.Add(Me.UltraLabel34)
        Me.pageLast.Controls.Add(Me.UltraLabel26)
        Me.pageLast.Controls.Add(Me.UltraLabel78)
        Me.pageLast.Controls.Add(Me.UltraLabel79)
        Me.pageLast.Controls.Add(Me.UltraPictureBox11)
        Me.pageLast.Controls.Add(Me.tabsReviewAndMigrate)
        Me.ConfigSettingsManager1.SetKey(Me.pageLast, "")
        Me.pageLast.Location = New System.Drawing.Point(-10000, -10000)
        Me.pageLast.Name = "pageLast"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.pageLast, Nothing)
        Me.pageLast.Size = New System.Drawing.Size(712, 519)
        Me.pageLast.Tag = "12"
        Me.UltraPictureBox3.BorderShadowColor = System.Drawing.Color.Empty
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraPictureBox3, "")
        Me.UltraPictureBox3.Image = CType(resources.GetObject("UltraPictureBox3.Image"), Object)
        Me.ConfigSettingsManager1.SetKey(Me.UltraPictureBox3, "")
        Me.UltraPictureBox3.Location = New System.Drawing.Point(656, 3)
        Me.UltraPictureBox3.Name = "UltraPictureBox3"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraPictureBox3, Nothing)
        Me.UltraPictureBox3.Size = New System.Drawing.Size(53, 65)
        Me.UltraPictureBox3.TabIndex = 4
        Appearance206.FontData.BoldAsString = "True"
        Appearance206.FontData.Name = "Segoe UI"
        Appearance206.FontData.SizeInPoints = 10.0!
        Appearance206.ForeColor = System.Drawing.Color.Black
        Appearance206.Image = Global.UI.My.Resources.Resources.Right_Arrow_blue
        Appearance206.TextVAlignAsString = "Middle"
        Me.UltraLabel28.Appearance = Appearance206
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel28, "")
        Me.UltraLabel28.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel28, "")
        Me.UltraLabel28.Location = New System.Drawing.Point(5, 16)
        Me.UltraLabel28.Name = "UltraLabel28"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel28, Nothing)
        Me.UltraLabel28.Size = New System.Drawing.Size(423, 23)
        Me.UltraLabel28.TabIndex = 1
        Me.UltraLabel28.Text = "Review migration batch settings && start migration"
        Me.UltraLabel28.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        Appearance207.BackColor = System.Drawing.Color.Red
        Appearance207.BackColor2 = System.Drawing.Color.Orange
        Appearance207.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Me.UltraLabel34.Appearance = Appearance207
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel34, "")
        Me.UltraLabel34.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraLabel34.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel34, "")
        Me.UltraLabel34.Location = New System.Drawing.Point(0, 43)
        Me.UltraLabel34.Name = "UltraLabel34"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel34, Nothing)
        Me.UltraLabel34.Size = New System.Drawing.Size(712, 5)
        Me.UltraLabel34.TabIndex = 6
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel26, "")
        Me.UltraLabel26.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraLabel26.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel26, "")
        Me.UltraLabel26.Location = New System.Drawing.Point(0, 37)
        Me.UltraLabel26.Name = "UltraLabel26"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel26, Nothing)
        Me.UltraLabel26.Size = New System.Drawing.Size(712, 6)
        Me.UltraLabel26.TabIndex = 5
        Appearance208.ForeColor = System.Drawing.Color.White
        Appearance208.TextVAlignAsString = "Bottom"
        Me.UltraLabel78.Appearance = Appearance208
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel78, "")
        Me.UltraLabel78.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraLabel78.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel78, "")
        Me.UltraLabel78.Location = New System.Drawing.Point(0, 23)
        Me.UltraLabel78.Name = "UltraLabel78"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel78, Nothing)
        Me.UltraLabel78.Size = New System.Drawing.Size(712, 14)
        Me.UltraLabel78.TabIndex = 2
        Me.UltraLabel78.Text = "Please review and continue when ready"
        Appearance209.ForeColor = System.Drawing.Color.White
        Appearance209.TextVAlignAsString = "Bottom"
        Me.UltraLabel79.Appearance = Appearance209
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel79, "")
        Me.UltraLabel79.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraLabel79.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel79, "")
        Me.UltraLabel79.Location = New System.Drawing.Point(0, 0)
        Me.UltraLabel79.Name = "UltraLabel79"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel79, Nothing)
        Me.UltraLabel79.Size = New System.Drawing.Size(712, 23)
        Me.UltraLabel79.TabIndex = 0
        Me.UltraLabel79.Text = "Ready to migrate"
        Me.UltraPictureBox11.BorderShadowColor = System.Drawing.Color.Empty
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraPictureBox11, "")
        Me.UltraPictureBox11.Image = CType(resources.GetObject("UltraPictureBox11.Image"), Object)
        Me.ConfigSettingsManager1.SetKey(Me.UltraPictureBox11, "")
        Me.UltraPictureBox11.Location = New System.Drawing.Point(-10, 24)
        Me.UltraPictureBox11.MaintainAspectRatio = False
        Me.UltraPictureBox11.Name = "UltraPictureBox11"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraPictureBox11, Nothing)
        Me.UltraPictureBox11.Size = New System.Drawing.Size(627, 36)
        Me.UltraPictureBox11.TabIndex = 3
        Me.ConfigSettingsManager1.SetControlGroup(Me.tabsReviewAndMigrate, "")
        Me.tabsReviewAndMigrate.Controls.Add(Me.UltraTabSharedControlsPage7)
        Me.tabsReviewAndMigrate.Controls.Add(Me.pageReview)
        Me.tabsReviewAndMigrate.Controls.Add(Me.pageConnectTestResults)
        Me.ConfigSettingsManager1.SetKey(Me.tabsReviewAndMigrate, "")
        Me.tabsReviewAndMigrate.Location = New System.Drawing.Point(11, 66)
        Me.tabsReviewAndMigrate.Name = "tabsReviewAndMigrate"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.tabsReviewAndMigrate, Nothing)
        Me.tabsReviewAndMigrate.SharedControlsPage = Me.UltraTabSharedControlsPage7
        Me.tabsReviewAndMigrate.Size = New System.Drawing.Size(691, 414)
        Me.tabsReviewAndMigrate.TabIndex = 7
        UltraTab23.TabPage = Me.pageReview
        UltraTab23.Text = "Review"
        UltraTab24.TabPage = Me.pageConnectTestResults
        UltraTab24.Text = "Connection Test Results"
        UltraTab24.Visible = False
        Me.tabsReviewAndMigrate.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab23, UltraTab24})
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraTabSharedControlsPage7, "")
        Me.ConfigSettingsManager1.SetKey(Me.UltraTabSharedControlsPage7, "")
        Me.UltraTabSharedControlsPage7.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabSharedControlsPage7.Name = "UltraTabSharedControlsPage7"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraTabSharedControlsPage7, Nothing)
        Me.UltraTabSharedControlsPage7.Size = New System.Drawing.Size(687, 388)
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
        Appearance210.BackColor = System.Drawing.Color.Transparent
        Appearance210.BackGradientStyle = Infragistics.Win.GradientStyle.ForwardDiagonal
        Appearance210.BorderColor = System.Drawing.Color.Black
        Appearance210.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Stretched
        Appearance210.ImageHAlign = Infragistics.Win.HAlign.Center
        Appearance210.ImageVAlign = Infragistics.Win.VAlign.Middle
        Me.UltraGroupBox1.Appearance = Appearance210
        Me.UltraGroupBox1.BorderStyle = Infragistics.Win.Misc.GroupBoxBorderStyle.Etched
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraGroupBox1, "")
        Me.ConfigSettingsManager1.SetKey(Me.UltraGroupBox1, "")
        Me.UltraGroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.UltraGroupBox1.Name = "UltraGroupBox1"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraGroupBox1, Nothing)
        Me.UltraGroupBox1.Size = New System.Drawing.Size(24, 25)
        Me.UltraGroupBox1.TabIndex = 2

    End Sub

End Class
