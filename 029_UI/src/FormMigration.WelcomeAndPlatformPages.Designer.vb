Partial Class FormMigration
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart11()
        Dim Appearance70 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance71 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraToolTipInfo8 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("This feature allows you to load a migration package from a file so that you can run " & _
        "the application each time using a common set of migration settings.", Infragistics.Win.ToolTipImage.Info, " Load application settings from migration package", Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance25 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance26 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance27 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance28 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance24 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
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
        Dim Appearance43 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance48 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance16 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance17 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance18 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance102 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance72 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMigration))
        Me.lblFailedDatabases.Visible = False
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel93, "")
        Me.UltraLabel93.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel93, "")
        Me.UltraLabel93.Location = New System.Drawing.Point(16, 194)
        Me.UltraLabel93.Name = "UltraLabel93"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel93, Nothing)
        Me.UltraLabel93.Size = New System.Drawing.Size(463, 15)
        Me.UltraLabel93.TabIndex = 5
        Me.UltraLabel93.Text = "The following are the Database connection results"
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel89, "")
        Me.UltraLabel89.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel89, "")
        Me.UltraLabel89.Location = New System.Drawing.Point(16, 9)
        Me.UltraLabel89.Name = "UltraLabel89"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel89, Nothing)
        Me.UltraLabel89.Size = New System.Drawing.Size(463, 16)
        Me.UltraLabel89.TabIndex = 0
        Me.UltraLabel89.Text = "The following are the Server connection results"
        Me.UltraLabel89.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        Appearance70.ForeColor = System.Drawing.Color.Red
        Me.lblFailedServers.Appearance = Appearance70
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblFailedServers, "")
        Me.lblFailedServers.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.ConfigSettingsManager1.SetKey(Me.lblFailedServers, "")
        Me.lblFailedServers.Location = New System.Drawing.Point(15, 143)
        Me.lblFailedServers.Name = "lblFailedServers"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblFailedServers, Nothing)
        Me.lblFailedServers.Size = New System.Drawing.Size(656, 27)
        Me.lblFailedServers.TabIndex = 4
        Me.lblFailedServers.Text = resources.GetString("lblFailedServers.Text")
        Me.lblFailedServers.Visible = False
        '
        'pageWelcome
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.pageWelcome, "")
        Me.pageWelcome.Controls.Add(Me.PictureBox6)
        Me.pageWelcome.Controls.Add(Me.grpSettings)
        Me.pageWelcome.Controls.Add(Me.UltraLabel27)
        Me.pageWelcome.Controls.Add(Me.UltraLabel10)
        Me.pageWelcome.Controls.Add(Me.UltraLabel9)
        Me.ConfigSettingsManager1.SetKey(Me.pageWelcome, "")
        Me.pageWelcome.Location = New System.Drawing.Point(3, 0)
        Me.pageWelcome.Name = "pageWelcome"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.pageWelcome, Nothing)
        Me.pageWelcome.Size = New System.Drawing.Size(712, 519)
        Me.pageWelcome.Tag = "0"
        '
        'PictureBox6
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.PictureBox6, "")
        Me.PictureBox6.Image = My.Resources.Resources.Exchange
        Me.ConfigSettingsManager1.SetKey(Me.PictureBox6, "")
        Me.PictureBox6.Location = New System.Drawing.Point(598, 5)
        Me.PictureBox6.Name = "PictureBox6"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.PictureBox6, Nothing)
        Me.PictureBox6.Size = New System.Drawing.Size(96, 82)
        Me.PictureBox6.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox6.TabIndex = 7
        Me.PictureBox6.TabStop = False
        '
        'grpSettings
        '
        Appearance71.FontData.Name = "Segoe UI"
        Me.grpSettings.Appearance = Appearance71
        Me.grpSettings.BorderStyle = CType(4, Infragistics.Win.Misc.GroupBoxBorderStyle)
        Me.ConfigSettingsManager1.SetControlGroup(Me.grpSettings, "")
        Me.grpSettings.Controls.Add(Me.SettingsGroupBox)
        Me.grpSettings.ExpandedSize = New System.Drawing.Size(659, 154)
        Me.grpSettings.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpSettings.ForeColor = System.Drawing.Color.WhiteSmoke
        Appearance8.FontData.BoldAsString = "True"
        Appearance8.FontData.Name = "Tahoma"
        Appearance8.FontData.SizeInPoints = 10.0!
        Appearance8.ForeColor = System.Drawing.Color.Black
        Appearance8.Image = My.Resources.Resources.Welcome
        Me.grpSettings.HeaderAppearance = Appearance8
        Me.grpSettings.HeaderBorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.ConfigSettingsManager1.SetKey(Me.grpSettings, "")
        Me.grpSettings.Location = New System.Drawing.Point(12, 228)
        Me.grpSettings.Name = "grpSettings"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.grpSettings, Nothing)
        Me.grpSettings.Size = New System.Drawing.Size(659, 154)
        Me.grpSettings.TabIndex = 3
        Me.grpSettings.Text = " Migration settings package Options"
        Me.grpSettings.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        UltraToolTipInfo8.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        UltraToolTipInfo8.ToolTipText = "This feature allows you to load a migration package from a file so that you can r" & _
    "un the application each time using a common set of migration settings."
        UltraToolTipInfo8.ToolTipTitle = " Load application settings from migration package"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.grpSettings, UltraToolTipInfo8)
        '
        'SettingsGroupBox
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.SettingsGroupBox, "")
        Me.SettingsGroupBox.Controls.Add(Me.chkUseSettingsFile)
        Me.SettingsGroupBox.Controls.Add(Me.btnBrowseforSettingsFile)
        Me.SettingsGroupBox.Controls.Add(Me.chkAlwaysUseSettings)
        Me.SettingsGroupBox.Controls.Add(Me.UltraLabel6)
        Me.SettingsGroupBox.Controls.Add(Me.txtSettingsFileLocation)
        Me.SettingsGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ConfigSettingsManager1.SetKey(Me.SettingsGroupBox, "")
        Me.SettingsGroupBox.Location = New System.Drawing.Point(1, 34)
        Me.SettingsGroupBox.Name = "SettingsGroupBox"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.SettingsGroupBox, Nothing)
        Me.SettingsGroupBox.Size = New System.Drawing.Size(657, 119)
        Me.SettingsGroupBox.TabIndex = 0
        '
        'chkUseSettingsFile
        '
        Appearance9.FontData.Name = "Segoe UI"
        Appearance9.ForeColor = System.Drawing.Color.Black
        Me.chkUseSettingsFile.Appearance = Appearance9
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkUseSettingsFile, "")
        Me.chkUseSettingsFile.GlyphStyle = CType(2, Infragistics.Win.GlyphStyle)
        Me.ConfigSettingsManager1.SetKey(Me.chkUseSettingsFile, "")
        Me.chkUseSettingsFile.Location = New System.Drawing.Point(10, 44)
        Me.chkUseSettingsFile.Name = "chkUseSettingsFile"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkUseSettingsFile, Nothing)
        Me.chkUseSettingsFile.Size = New System.Drawing.Size(378, 17)
        Me.chkUseSettingsFile.TabIndex = 1
        Me.chkUseSettingsFile.Text = "Use a settings file"
        Me.chkUseSettingsFile.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        Me.chkUseSettingsFile.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'btnBrowseforSettingsFile
        '
        Me.btnBrowseforSettingsFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance25.AlphaLevel = CType(56, Short)
        Appearance25.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance25.FontData.BoldAsString = "False"
        Appearance25.FontData.Name = "Segoe UI"
        Appearance25.FontData.UnderlineAsString = "True"
        Appearance25.ForeColor = System.Drawing.Color.Black
        Appearance25.ForegroundAlpha = Infragistics.Win.Alpha.Transparent
        Appearance25.Image = My.Resources.Resources.expandallicon
        Appearance25.ImageAlpha = Infragistics.Win.Alpha.Transparent
        Appearance25.ImageHAlign = Infragistics.Win.HAlign.Right
        Appearance25.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance25.TextHAlignAsString = "Center"
        Me.btnBrowseforSettingsFile.Appearance = Appearance25
        Me.btnBrowseforSettingsFile.ButtonStyle = CType(3, Infragistics.Win.UIElementButtonStyle)
        Me.ConfigSettingsManager1.SetControlGroup(Me.btnBrowseforSettingsFile, "")
        Me.btnBrowseforSettingsFile.Enabled = False
        Appearance26.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Appearance26.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance26.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.btnBrowseforSettingsFile.HotTrackAppearance = Appearance26
        Me.ConfigSettingsManager1.SetKey(Me.btnBrowseforSettingsFile, "")
        Me.btnBrowseforSettingsFile.Location = New System.Drawing.Point(582, 61)
        Me.btnBrowseforSettingsFile.Name = "btnBrowseforSettingsFile"
        Appearance27.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance27.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Appearance27.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.btnBrowseforSettingsFile.PressedAppearance = Appearance27
        Me.ConfigSettingsManager1.SetPropertyNames(Me.btnBrowseforSettingsFile, Nothing)
        Me.btnBrowseforSettingsFile.ShowFocusRect = False
        Me.btnBrowseforSettingsFile.ShowOutline = False
        Me.btnBrowseforSettingsFile.Size = New System.Drawing.Size(71, 24)
        Me.btnBrowseforSettingsFile.TabIndex = 3
        Me.btnBrowseforSettingsFile.Text = "&Browse"
        Me.btnBrowseforSettingsFile.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.btnBrowseforSettingsFile.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'chkAlwaysUseSettings
        '
        Appearance28.FontData.Name = "Segoe UI"
        Appearance28.ForeColor = System.Drawing.Color.Black
        Me.chkAlwaysUseSettings.Appearance = Appearance28
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkAlwaysUseSettings, "")
        Me.chkAlwaysUseSettings.Enabled = False
        Me.chkAlwaysUseSettings.GlyphStyle = CType(2, Infragistics.Win.GlyphStyle)
        Me.ConfigSettingsManager1.SetKey(Me.chkAlwaysUseSettings, "")
        Me.chkAlwaysUseSettings.Location = New System.Drawing.Point(31, 93)
        Me.chkAlwaysUseSettings.Name = "chkAlwaysUseSettings"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkAlwaysUseSettings, Nothing)
        Me.chkAlwaysUseSettings.Size = New System.Drawing.Size(384, 19)
        Me.chkAlwaysUseSettings.TabIndex = 4
        Me.chkAlwaysUseSettings.Text = "Use this settings file as the default each time the application is started"
        Me.chkAlwaysUseSettings.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        Me.chkAlwaysUseSettings.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'UltraLabel6
        '
        Appearance11.FontData.Name = "Segoe UI"
        Appearance11.ForeColor = System.Drawing.Color.Black
        Me.UltraLabel6.Appearance = Appearance11
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel6, "")
        Me.UltraLabel6.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraLabel6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel6, "")
        Me.UltraLabel6.Location = New System.Drawing.Point(0, 0)
        Me.UltraLabel6.Name = "UltraLabel6"
        Me.UltraLabel6.Padding = New System.Drawing.Size(10, 0)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel6, Nothing)
        Me.UltraLabel6.Size = New System.Drawing.Size(657, 37)
        Me.UltraLabel6.TabIndex = 0
        Me.UltraLabel6.Text = "To use a previously saved settings file for your migration that will persist your" & _
    " migration options, please browse and select the settings file you would like to" & _
    " use."
        Me.UltraLabel6.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'txtSettingsFileLocation
        '
        Appearance24.FontData.Name = "Segoe UI"
        Me.txtSettingsFileLocation.Appearance = Appearance24
        Me.ConfigSettingsManager1.SetControlGroup(Me.txtSettingsFileLocation, "")
        Me.txtSettingsFileLocation.Enabled = False
        Me.ConfigSettingsManager1.SetKey(Me.txtSettingsFileLocation, "")
        Me.txtSettingsFileLocation.Location = New System.Drawing.Point(10, 66)
        Me.txtSettingsFileLocation.Name = "txtSettingsFileLocation"
        Me.txtSettingsFileLocation.NullText = "<No settings file selected>"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.txtSettingsFileLocation, Nothing)
        Me.txtSettingsFileLocation.ReadOnly = True
        Me.txtSettingsFileLocation.Size = New System.Drawing.Size(566, 23)
        Me.txtSettingsFileLocation.TabIndex = 2
        Me.txtSettingsFileLocation.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'UltraLabel27
        '
        Me.UltraLabel27.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance103.FontData.Name = "Segoe UI"
        Appearance103.ForeColor = System.Drawing.Color.Black
        Appearance103.ImageBackgroundStyle = CType(2, Infragistics.Win.ImageBackgroundStyle)
        Me.UltraLabel27.Appearance = Appearance103
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel27, "")
        Me.UltraLabel27.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel27, "")
        Me.UltraLabel27.Location = New System.Drawing.Point(14, 99)
        Me.UltraLabel27.Name = "UltraLabel27"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel27, Nothing)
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
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel10, "")
        Me.UltraLabel10.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraLabel10.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel10, "")
        Me.UltraLabel10.Location = New System.Drawing.Point(0, 36)
        Me.UltraLabel10.Name = "UltraLabel10"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel10, Nothing)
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
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel9, "")
        Me.UltraLabel9.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraLabel9.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel9, "")
        Me.UltraLabel9.Location = New System.Drawing.Point(0, 0)
        Me.UltraLabel9.Name = "UltraLabel9"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel9, Nothing)
        Me.UltraLabel9.Size = New System.Drawing.Size(712, 36)
        Me.UltraLabel9.TabIndex = 0
        Me.UltraLabel9.Text = "Welcome to Mailbox Migration Manager"
        Me.UltraLabel9.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'pagePlatformSelections
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.pagePlatformSelections, "")
        Me.pagePlatformSelections.Controls.Add(Me.UltraPictureBox1)
        Me.pagePlatformSelections.Controls.Add(Me.UltraLabel11)
        Me.pagePlatformSelections.Controls.Add(Me.UltraLabel12)
        Me.pagePlatformSelections.Controls.Add(Me.grpSourceInfo)
        Me.pagePlatformSelections.Controls.Add(Me.grpTargetInfo)
        Me.ConfigSettingsManager1.SetKey(Me.pagePlatformSelections, "")
        Me.pagePlatformSelections.Location = New System.Drawing.Point(-10000, -10000)
        Me.pagePlatformSelections.Name = "pagePlatformSelections"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.pagePlatformSelections, Nothing)
        Me.pagePlatformSelections.Size = New System.Drawing.Size(712, 519)
        Me.pagePlatformSelections.Tag = "1"
        '
        'UltraPictureBox1
        '
        Appearance37.FontData.Name = "Segoe UI"
        Me.UltraPictureBox1.Appearance = Appearance37
        Me.UltraPictureBox1.AutoSize = True
        Me.UltraPictureBox1.BorderShadowColor = System.Drawing.Color.Empty
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraPictureBox1, "")
        Me.UltraPictureBox1.Image = CType(resources.GetObject("UltraPictureBox1.Image"), Object)
        Me.ConfigSettingsManager1.SetKey(Me.UltraPictureBox1, "")
        Me.UltraPictureBox1.Location = New System.Drawing.Point(637, 6)
        Me.UltraPictureBox1.MaximumSize = New System.Drawing.Size(64, 64)
        Me.UltraPictureBox1.Name = "UltraPictureBox1"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraPictureBox1, Nothing)
        Me.UltraPictureBox1.Size = New System.Drawing.Size(64, 64)
        Me.UltraPictureBox1.TabIndex = 1
        '
        'UltraLabel11
        '
        Appearance3.FontData.Name = "Segoe UI"
        Appearance3.ForeColor = System.Drawing.Color.Black
        Appearance3.TextVAlignAsString = "Bottom"
        Me.UltraLabel11.Appearance = Appearance3
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel11, "")
        Me.UltraLabel11.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraLabel11.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel11, "")
        Me.UltraLabel11.Location = New System.Drawing.Point(0, 36)
        Me.UltraLabel11.Name = "UltraLabel11"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel11, Nothing)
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
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel12, "")
        Me.UltraLabel12.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraLabel12.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel12, "")
        Me.UltraLabel12.Location = New System.Drawing.Point(0, 0)
        Me.UltraLabel12.Name = "UltraLabel12"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel12, Nothing)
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
        Me.ConfigSettingsManager1.SetControlGroup(Me.grpSourceInfo, "")
        Me.grpSourceInfo.Controls.Add(Me.btnConfigureROHSource)
        Me.grpSourceInfo.Controls.Add(Me.chkNoLDAP_Source)
        Me.grpSourceInfo.Controls.Add(Me.chkUseROHforSource)
        Me.grpSourceInfo.Controls.Add(Me.chkIntraOrgMigration)
        Me.grpSourceInfo.Controls.Add(Me.cboSourceExchangeVersion)
        Me.grpSourceInfo.Controls.Add(Me.UltraLabel31)
        Appearance6.FontData.BoldAsString = "True"
        Appearance6.ForeColor = System.Drawing.Color.Black
        Appearance6.Image = My.Resources.Resources.SG
        Me.grpSourceInfo.HeaderAppearance = Appearance6
        Me.ConfigSettingsManager1.SetKey(Me.grpSourceInfo, "")
        Me.grpSourceInfo.Location = New System.Drawing.Point(15, 81)
        Me.grpSourceInfo.Name = "grpSourceInfo"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.grpSourceInfo, Nothing)
        Me.grpSourceInfo.Size = New System.Drawing.Size(683, 138)
        Me.grpSourceInfo.TabIndex = 3
        Me.grpSourceInfo.Text = " Select source Exchange platform version (2007, 2010, 2013, 2016, && 2019):"
        Me.grpSourceInfo.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'btnConfigureROHSource
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.btnConfigureROHSource, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.btnConfigureROHSource, True)
        Me.btnConfigureROHSource.Enabled = False
        Me.ConfigSettingsManager1.SetKey(Me.btnConfigureROHSource, "")
        Me.btnConfigureROHSource.Location = New System.Drawing.Point(45, 291)
        Me.btnConfigureROHSource.Name = "btnConfigureROHSource"
        Me.ConfigSettingsManager1.SetNotifyAfterRestore(Me.btnConfigureROHSource, True)
        Me.btnConfigureROHSource.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.ProfessionalSystem
        Me.ConfigSettingsManager1.SetPropertyNames(Me.btnConfigureROHSource, New String() {"Tag"})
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
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkNoLDAP_Source, "")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkNoLDAP_Source, True)
        Me.ConfigSettingsManager1.SetKey(Me.chkNoLDAP_Source, "")
        Me.chkNoLDAP_Source.Location = New System.Drawing.Point(45, 339)
        Me.chkNoLDAP_Source.Name = "chkNoLDAP_Source"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkNoLDAP_Source, New String() {"Checked"})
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
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkUseROHforSource, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkUseROHforSource, True)
        Me.ConfigSettingsManager1.SetKey(Me.chkUseROHforSource, "")
        Me.chkUseROHforSource.Location = New System.Drawing.Point(45, 255)
        Me.chkUseROHforSource.Name = "chkUseROHforSource"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkUseROHforSource, New String() {"Checked"})
        Me.chkUseROHforSource.Size = New System.Drawing.Size(241, 29)
        Me.chkUseROHforSource.TabIndex = 4
        Me.chkUseROHforSource.Text = "Use RPC-Over-HTTPS when connecting to Exchange (aka Outlook Anywhere)"
        Me.chkUseROHforSource.Visible = False
        '
        'chkIntraOrgMigration
        '
        Appearance43.FontData.Name = "Segoe UI"
        Appearance43.ForeColor = System.Drawing.Color.Black
        Appearance43.TextVAlignAsString = "Top"
        Me.chkIntraOrgMigration.Appearance = Appearance43
        Me.chkIntraOrgMigration.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkIntraOrgMigration, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkIntraOrgMigration, True)
        Me.ConfigSettingsManager1.SetKey(Me.chkIntraOrgMigration, "")
        Me.chkIntraOrgMigration.Location = New System.Drawing.Point(9, 105)
        Me.chkIntraOrgMigration.Name = "chkIntraOrgMigration"
        Me.ConfigSettingsManager1.SetNotifyAfterRestore(Me.chkIntraOrgMigration, True)
        Me.ConfigSettingsManager1.SetNotifyBeforeRestore(Me.chkIntraOrgMigration, True)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkIntraOrgMigration, New String() {"Checked"})
        Me.chkIntraOrgMigration.Size = New System.Drawing.Size(668, 23)
        Me.chkIntraOrgMigration.TabIndex = 3
        Me.chkIntraOrgMigration.Text = "This will be a mixed mode migration, a migration of mailboxes within the same Ex" & _
    "change Organization"
        Me.chkIntraOrgMigration.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'cboSourceExchangeVersion
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.cboSourceExchangeVersion, "FrmMig")
        Me.cboSourceExchangeVersion.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ConfigSettingsManager1.SetEnabled(Me.cboSourceExchangeVersion, True)
        Me.cboSourceExchangeVersion.Items.AddRange(New Object() {"Microsoft Exchange 2007", "Microsoft Exchange 2010", "Microsoft Exchange 2013", "Microsoft Exchange 2016", "Microsoft Exchange 2019"})
        Me.ConfigSettingsManager1.SetKey(Me.cboSourceExchangeVersion, "")
        Me.cboSourceExchangeVersion.Location = New System.Drawing.Point(9, 76)
        Me.cboSourceExchangeVersion.Name = "cboSourceExchangeVersion"
        Me.ConfigSettingsManager1.SetNotifyAfterRestore(Me.cboSourceExchangeVersion, True)
        Me.ConfigSettingsManager1.SetNotifyBeforeRestore(Me.cboSourceExchangeVersion, True)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.cboSourceExchangeVersion, New String() {"Text"})
        Me.cboSourceExchangeVersion.Size = New System.Drawing.Size(241, 21)
        Me.cboSourceExchangeVersion.TabIndex = 1
        '
        'UltraLabel31
        '
        Appearance2.FontData.Name = "Segoe UI"
        Appearance2.ForeColor = System.Drawing.Color.Black
        Me.UltraLabel31.Appearance = Appearance2
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel31, "")
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel31, "")
        Me.UltraLabel31.Location = New System.Drawing.Point(9, 37)
        Me.UltraLabel31.Name = "UltraLabel31"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel31, Nothing)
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
        Me.ConfigSettingsManager1.SetControlGroup(Me.grpTargetInfo, "")
        Me.grpTargetInfo.Controls.Add(Me.LinkLabel1)
        Me.grpTargetInfo.Controls.Add(Me.Label2)
        Me.grpTargetInfo.Controls.Add(Me.btnConfigureROHTarget)
        Me.grpTargetInfo.Controls.Add(Me.PictureBox1)
        Me.grpTargetInfo.Controls.Add(Me.chkNoLDAP_Target)
        Me.grpTargetInfo.Controls.Add(Me.chkDryRun)
        Me.grpTargetInfo.Controls.Add(Me.chkUseROHforTarget)
        Me.grpTargetInfo.Controls.Add(Me.lblPowerShell)
        Me.grpTargetInfo.Controls.Add(Me.cbotargetExchangeVersion)
        Me.grpTargetInfo.Controls.Add(Me.UltraLabel32)
        Appearance48.FontData.BoldAsString = "True"
        Appearance48.ForeColor = System.Drawing.Color.Black
        Appearance48.Image = My.Resources.Resources.SG
        Me.grpTargetInfo.HeaderAppearance = Appearance48
        Me.ConfigSettingsManager1.SetKey(Me.grpTargetInfo, "")
        Me.grpTargetInfo.Location = New System.Drawing.Point(15, 222)
        Me.grpTargetInfo.Name = "grpTargetInfo"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.grpTargetInfo, Nothing)
        Me.grpTargetInfo.Size = New System.Drawing.Size(683, 201)
        Me.grpTargetInfo.TabIndex = 4
        Me.grpTargetInfo.Text = " Select target Exchange platform version (2010, 2013, 2016, 2019, or Office 365):"
        Me.grpTargetInfo.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.LinkLabel1, "")
        Me.LinkLabel1.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.LinkLabel1, "")
        Me.LinkLabel1.Location = New System.Drawing.Point(168, 137)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.LinkLabel1, Nothing)
        Me.LinkLabel1.Size = New System.Drawing.Size(126, 13)
        Me.LinkLabel1.TabIndex = 5
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "Learn more about DRM"
        '
        'Label2
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.Label2, "")
        Me.Label2.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.Label2, "")
        Me.Label2.Location = New System.Drawing.Point(61, 156)
        Me.Label2.Name = "Label2"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.Label2, Nothing)
        Me.Label2.Size = New System.Drawing.Size(609, 36)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = resources.GetString("Label2.Text")
        '
        'btnConfigureROHTarget
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.btnConfigureROHTarget, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.btnConfigureROHTarget, True)
        Me.btnConfigureROHTarget.Enabled = False
        Me.ConfigSettingsManager1.SetKey(Me.btnConfigureROHTarget, "")
        Me.btnConfigureROHTarget.Location = New System.Drawing.Point(13, 277)
        Me.btnConfigureROHTarget.Name = "btnConfigureROHTarget"
        Me.ConfigSettingsManager1.SetNotifyAfterRestore(Me.btnConfigureROHTarget, True)
        Me.btnConfigureROHTarget.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.ProfessionalSystem
        Me.ConfigSettingsManager1.SetPropertyNames(Me.btnConfigureROHTarget, New String() {"Tag"})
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
        Me.ConfigSettingsManager1.SetControlGroup(Me.PictureBox1, "")
        Me.PictureBox1.Image = My.Resources.Resources.DryRun
        Me.ConfigSettingsManager1.SetKey(Me.PictureBox1, "")
        Me.PictureBox1.Location = New System.Drawing.Point(23, 160)
        Me.PictureBox1.Name = "PictureBox1"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.PictureBox1, Nothing)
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
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkNoLDAP_Target, "")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkNoLDAP_Target, True)
        Me.ConfigSettingsManager1.SetKey(Me.chkNoLDAP_Target, "")
        Me.chkNoLDAP_Target.Location = New System.Drawing.Point(13, 325)
        Me.chkNoLDAP_Target.Name = "chkNoLDAP_Target"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkNoLDAP_Target, New String() {"Checked"})
        Me.chkNoLDAP_Target.Size = New System.Drawing.Size(241, 29)
        Me.chkNoLDAP_Target.TabIndex = 9
        Me.chkNoLDAP_Target.Text = "RPC-over-HTTPS is the only supported protocol.  There is no LDAP access."
        Me.chkNoLDAP_Target.Visible = False
        '
        'chkDryRun
        '
        Me.chkDryRun.AutoSize = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkDryRun, "")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkDryRun, True)
        Me.chkDryRun.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.chkDryRun, "")
        Me.chkDryRun.Location = New System.Drawing.Point(24, 136)
        Me.chkDryRun.Name = "chkDryRun"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkDryRun, New String(-1) {})
        Me.chkDryRun.Size = New System.Drawing.Size(138, 17)
        Me.chkDryRun.TabIndex = 4
        Me.chkDryRun.Text = "Enable Dry Run Mode"
        Me.chkDryRun.UseVisualStyleBackColor = True
        '
        'chkUseROHforTarget
        '
        Appearance16.ForeColor = System.Drawing.Color.Black
        Appearance16.TextVAlignAsString = "Top"
        Me.chkUseROHforTarget.Appearance = Appearance16
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkUseROHforTarget, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkUseROHforTarget, True)
        Me.ConfigSettingsManager1.SetKey(Me.chkUseROHforTarget, "")
        Me.chkUseROHforTarget.Location = New System.Drawing.Point(13, 241)
        Me.chkUseROHforTarget.Name = "chkUseROHforTarget"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkUseROHforTarget, New String() {"Checked"})
        Me.chkUseROHforTarget.Size = New System.Drawing.Size(241, 29)
        Me.chkUseROHforTarget.TabIndex = 7
        Me.chkUseROHforTarget.Text = "Use RPC-Over-HTTPS when connecting to Exchange (aka Outlook Anywhere)"
        Me.chkUseROHforTarget.Visible = False
        '
        'lblPowerShell
        '
        Appearance17.FontData.Name = "Segoe UI"
        Appearance17.FontData.SizeInPoints = 8.0!
        Appearance17.ForeColor = System.Drawing.Color.FromArgb(CType(CType(8, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Appearance17.Image = My.Resources.Resources.expandallicon
        Appearance17.TextHAlignAsString = "Left"
        Appearance17.TextVAlignAsString = "Middle"
        Me.lblPowerShell.Appearance = Appearance17
        Me.lblPowerShell.AutoSize = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblPowerShell, "")
        Me.lblPowerShell.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.lblPowerShell, "")
        Me.lblPowerShell.Location = New System.Drawing.Point(14, 103)
        Me.lblPowerShell.Name = "lblPowerShell"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblPowerShell, Nothing)
        Me.lblPowerShell.Size = New System.Drawing.Size(233, 16)
        Me.lblPowerShell.TabIndex = 3
        Me.lblPowerShell.Text = "Please wait, inspecting Windows PowerShell"
        Me.lblPowerShell.Visible = False
        '
        'cbotargetExchangeVersion
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.cbotargetExchangeVersion, "FrmMig")
        Me.cbotargetExchangeVersion.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ConfigSettingsManager1.SetEnabled(Me.cbotargetExchangeVersion, True)
        Me.cbotargetExchangeVersion.Enabled = False
        Me.cbotargetExchangeVersion.Items.AddRange(New Object() {"Microsoft Exchange 2010", "Microsoft Exchange 2013", "Microsoft Exchange 2016", "Microsoft Exchange 2019", "Microsoft Office 365"})
        Me.ConfigSettingsManager1.SetKey(Me.cbotargetExchangeVersion, "")
        Me.cbotargetExchangeVersion.Location = New System.Drawing.Point(14, 73)
        Me.cbotargetExchangeVersion.Name = "cbotargetExchangeVersion"
        Me.ConfigSettingsManager1.SetNotifyAfterRestore(Me.cbotargetExchangeVersion, True)
        Me.ConfigSettingsManager1.SetNotifyBeforeRestore(Me.cbotargetExchangeVersion, True)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.cbotargetExchangeVersion, New String() {"Text"})
        Me.cbotargetExchangeVersion.Size = New System.Drawing.Size(241, 21)
        Me.cbotargetExchangeVersion.TabIndex = 1
        '
        'UltraLabel32
        '
        Appearance18.FontData.Name = "Segoe UI"
        Appearance18.ForeColor = System.Drawing.Color.Black
        Me.UltraLabel32.Appearance = Appearance18
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel32, "")
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel32, "")
        Me.UltraLabel32.Location = New System.Drawing.Point(14, 37)
        Me.UltraLabel32.Name = "UltraLabel32"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel32, Nothing)
        Me.UltraLabel32.Size = New System.Drawing.Size(494, 30)
        Me.UltraLabel32.TabIndex = 0
        Me.UltraLabel32.Text = "The target Exchange platform should be set to the Exchange Server version into whi" & _
    "ch you will migrate mailboxes"
        '
        'pageSourceEnvironment
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.pageSourceEnvironment, "")
        Me.pageSourceEnvironment.Controls.Add(Me.UltraPictureBox7)
        Me.pageSourceEnvironment.Controls.Add(Me.lblSourceValidate)
        Me.pageSourceEnvironment.Controls.Add(Me.lblTabDescription_SourceServer)
        Me.pageSourceEnvironment.Controls.Add(Me.lblTabCaption_SourceServer)
        Me.pageSourceEnvironment.Controls.Add(Me.tabsSourceCreds)
        Me.ConfigSettingsManager1.SetKey(Me.pageSourceEnvironment, "")
        Me.pageSourceEnvironment.Location = New System.Drawing.Point(-10000, -10000)
        Me.pageSourceEnvironment.Name = "pageSourceEnvironment"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.pageSourceEnvironment, Nothing)
        Me.pageSourceEnvironment.Size = New System.Drawing.Size(712, 519)
        Me.pageSourceEnvironment.Tag = "2"
        '
        'UltraPictureBox7
        '
        Me.UltraPictureBox7.AutoSize = True
        Me.UltraPictureBox7.BackColor = System.Drawing.Color.White
        Me.UltraPictureBox7.BorderShadowColor = System.Drawing.Color.Empty
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraPictureBox7, "")
        Me.UltraPictureBox7.Image = CType(resources.GetObject("UltraPictureBox7.Image"), Object)
        Me.ConfigSettingsManager1.SetKey(Me.UltraPictureBox7, "")
        Me.UltraPictureBox7.Location = New System.Drawing.Point(656, 9)
        Me.UltraPictureBox7.Name = "UltraPictureBox7"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraPictureBox7, Nothing)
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
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblSourceValidate, "")
        Me.lblSourceValidate.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.lblSourceValidate, "")
        Me.lblSourceValidate.Location = New System.Drawing.Point(31, 389)
        Me.lblSourceValidate.Name = "lblSourceValidate"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblSourceValidate, Nothing)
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
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblTabDescription_SourceServer, "")
        Me.lblTabDescription_SourceServer.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblTabDescription_SourceServer.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.lblTabDescription_SourceServer, "")
        Me.lblTabDescription_SourceServer.Location = New System.Drawing.Point(0, 36)
        Me.lblTabDescription_SourceServer.Name = "lblTabDescription_SourceServer"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblTabDescription_SourceServer, Nothing)
        Me.lblTabDescription_SourceServer.Size = New System.Drawing.Size(712, 16)
        Me.lblTabDescription_SourceServer.TabIndex = 2
    End Sub

End Class
