Partial Class FormMigration
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart2()

        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance14 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance16 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance17 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance19 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance20 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance21 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraValueListItem2001 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim UltraValueListItem2002 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim UltraValueListItem2003 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim UltraValueListItem2004 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraValueListItem2005 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim UltraValueListItem2006 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim UltraValueListItem2007 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim UltraValueListItem2008 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraValueListItem2009 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim UltraValueListItem2010 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim UltraValueListItem2011 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim UltraValueListItem2012 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim Appearance24 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraValueListItem2013 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim UltraValueListItem2014 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim UltraValueListItem2015 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim UltraValueListItem2016 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim Appearance25 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraValueListItem2017 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim UltraValueListItem2018 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim UltraValueListItem2019 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim UltraValueListItem2020 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim Appearance27 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraValueListItem2021 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim UltraValueListItem2022 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim UltraValueListItem2023 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim UltraValueListItem2024 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim Appearance29 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraValueListItem2025 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim UltraValueListItem2026 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim UltraValueListItem2027 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim UltraValueListItem2028 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraValueListItem2029 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim UltraValueListItem2030 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim UltraValueListItem2031 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim UltraValueListItem2032 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance10 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMigration))
        CType(Me.UltraGroupBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox2.SuspendLayout()
        CType(Me.KryptonPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonPanel1.SuspendLayout()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ConfigSettingsManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'UltraExplorerBarContainerControl1
        '
        Me.UltraExplorerBarContainerControl1.AutoSize = True
        Me.UltraExplorerBarContainerControl1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraExplorerBarContainerControl1, "")
        Me.UltraExplorerBarContainerControl1.Controls.Add(Me.pnlEx2013Language)
        Me.UltraExplorerBarContainerControl1.Controls.Add(Me.UltraLabel61)
        Me.UltraExplorerBarContainerControl1.Controls.Add(Me.UltraLabel57)
        Me.UltraExplorerBarContainerControl1.Controls.Add(Me.chkMigADDisplayProps)
        Me.ConfigSettingsManager1.SetKey(Me.UltraExplorerBarContainerControl1, "")
        Me.UltraExplorerBarContainerControl1.Location = New System.Drawing.Point(30, 51)
        Me.UltraExplorerBarContainerControl1.MinimumSize = New System.Drawing.Size(635, 0)
        Me.UltraExplorerBarContainerControl1.Name = "UltraExplorerBarContainerControl1"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraExplorerBarContainerControl1, Nothing)
        Me.UltraExplorerBarContainerControl1.Size = New System.Drawing.Size(635, 255)
        Me.UltraExplorerBarContainerControl1.TabIndex = 0
        '
        'pnlEx2013Language
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.pnlEx2013Language, "")
        Me.pnlEx2013Language.Controls.Add(Me.lblMsExchUserCulture)
        Me.pnlEx2013Language.Controls.Add(Me.pnlEx2013LanguageSettings)
        Me.pnlEx2013Language.Controls.Add(Me.UltraLabel72)
        Me.pnlEx2013Language.Controls.Add(Me.chkApplyLanguageSettingToBatch)
        Me.pnlEx2013Language.Dock = System.Windows.Forms.DockStyle.Top
        Me.ConfigSettingsManager1.SetKey(Me.pnlEx2013Language, "")
        Me.pnlEx2013Language.Location = New System.Drawing.Point(0, 75)
        Me.pnlEx2013Language.Name = "pnlEx2013Language"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.pnlEx2013Language, Nothing)
        Me.pnlEx2013Language.Size = New System.Drawing.Size(635, 180)
        Me.pnlEx2013Language.StateCommon.Color1 = System.Drawing.Color.White
        Me.pnlEx2013Language.TabIndex = 3
        '
        'lblMsExchUserCulture
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblMsExchUserCulture, "")
        Me.ConfigSettingsManager1.SetKey(Me.lblMsExchUserCulture, "")
        Me.lblMsExchUserCulture.Location = New System.Drawing.Point(405, 37)
        Me.lblMsExchUserCulture.Name = "lblMsExchUserCulture"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblMsExchUserCulture, Nothing)
        Me.lblMsExchUserCulture.Size = New System.Drawing.Size(70, 16)
        Me.lblMsExchUserCulture.TabIndex = 2
        Me.lblMsExchUserCulture.Values.Text = "Technet Article"
        '
        'pnlEx2013LanguageSettings
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.pnlEx2013LanguageSettings, "")
        Me.pnlEx2013LanguageSettings.Controls.Add(Me.chkUseExch2013LanguageMappingFile)
        Me.pnlEx2013LanguageSettings.Controls.Add(Me.UltraLabel88)
        Me.pnlEx2013LanguageSettings.Controls.Add(Me.txtExch2013LanguageMappingFile)
        Me.pnlEx2013LanguageSettings.Controls.Add(Me.cboExch2013Languages)
        Me.pnlEx2013LanguageSettings.Controls.Add(Me.UltraLabel73)
        Me.ConfigSettingsManager1.SetKey(Me.pnlEx2013LanguageSettings, "")
        Me.pnlEx2013LanguageSettings.Location = New System.Drawing.Point(9, 62)
        Me.pnlEx2013LanguageSettings.Name = "pnlEx2013LanguageSettings"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.pnlEx2013LanguageSettings, Nothing)
        Me.pnlEx2013LanguageSettings.Size = New System.Drawing.Size(617, 109)
        Me.pnlEx2013LanguageSettings.StateCommon.Color1 = System.Drawing.Color.White
        Me.pnlEx2013LanguageSettings.TabIndex = 3
        '
        'chkUseExch2013LanguageMappingFile
        '
        Appearance1.FontData.BoldAsString = "False"
        Appearance1.FontData.Name = "Segoe UI"
        Me.chkUseExch2013LanguageMappingFile.Appearance = Appearance1
        Me.chkUseExch2013LanguageMappingFile.BackColor = System.Drawing.Color.Transparent
        Me.chkUseExch2013LanguageMappingFile.BackColorInternal = System.Drawing.Color.Transparent
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkUseExch2013LanguageMappingFile, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkUseExch2013LanguageMappingFile, True)
        Me.ConfigSettingsManager1.SetKey(Me.chkUseExch2013LanguageMappingFile, "")
        Me.chkUseExch2013LanguageMappingFile.Location = New System.Drawing.Point(17, 36)
        Me.chkUseExch2013LanguageMappingFile.Name = "chkUseExch2013LanguageMappingFile"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkUseExch2013LanguageMappingFile, New String() {"checked"})
        Me.chkUseExch2013LanguageMappingFile.Size = New System.Drawing.Size(170, 20)
        Me.chkUseExch2013LanguageMappingFile.TabIndex = 2
        Me.chkUseExch2013LanguageMappingFile.Text = "Use a Language mapping file"
        Me.chkUseExch2013LanguageMappingFile.TextRenderingMode = Infragistics.Win.TextRenderingMode.GdiPlus
        '
        'UltraLabel88
        '
        Appearance2.BackColor = System.Drawing.Color.Transparent
        Appearance2.FontData.Name = "Segoe UI"
        Me.UltraLabel88.Appearance = Appearance2
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel88, "")
        Me.UltraLabel88.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel88, "")
        Me.UltraLabel88.Location = New System.Drawing.Point(197, 62)
        Me.UltraLabel88.Name = "UltraLabel88"
        Me.UltraLabel88.Padding = New System.Drawing.Size(19, 0)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel88, Nothing)
        Me.UltraLabel88.Size = New System.Drawing.Size(360, 43)
        Me.UltraLabel88.TabIndex = 4
        Me.UltraLabel88.Text = "Using a Language Mapping file will override the batch setting above ONLY if a so" & _
    "urce mailbox matches criteria defined in the mapping file, otherwise the setting" & _
    " above will apply."
        Me.UltraLabel88.TextRenderingMode = Infragistics.Win.TextRenderingMode.GdiPlus
        '
        'txtExch2013LanguageMappingFile
        '
        Me.txtExch2013LanguageMappingFile.ButtonSpecs.AddRange(New ComponentFactory.Krypton.Toolkit.ButtonSpecAny() {Me.btnExch2013LanguageMappingFile})
        Me.ConfigSettingsManager1.SetControlGroup(Me.txtExch2013LanguageMappingFile, "FrmMain")
        Me.ConfigSettingsManager1.SetEnabled(Me.txtExch2013LanguageMappingFile, True)
        Me.txtExch2013LanguageMappingFile.Enabled = False
        Me.ConfigSettingsManager1.SetKey(Me.txtExch2013LanguageMappingFile, "")
        Me.txtExch2013LanguageMappingFile.Location = New System.Drawing.Point(197, 33)
        Me.txtExch2013LanguageMappingFile.Name = "txtExch2013LanguageMappingFile"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.txtExch2013LanguageMappingFile, New String() {"Text"})
        Me.txtExch2013LanguageMappingFile.ReadOnly = True
        Me.txtExch2013LanguageMappingFile.Size = New System.Drawing.Size(360, 26)
        Me.txtExch2013LanguageMappingFile.StateCommon.Content.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtExch2013LanguageMappingFile.TabIndex = 3
        '
        'btnExch2013LanguageMappingFile
        '
        Me.btnExch2013LanguageMappingFile.Image = My.Resources.Resources.foldertreeviewicon
        Me.btnExch2013LanguageMappingFile.Style = ComponentFactory.Krypton.Toolkit.PaletteButtonStyle.Standalone
        Me.btnExch2013LanguageMappingFile.UniqueName = "E3CAA4D6CA4D43CEABB544AC533B478B"
        '
        'cboExch2013Languages
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.cboExch2013Languages, "")
        Me.cboExch2013Languages.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown
        Me.ConfigSettingsManager1.SetEnabled(Me.cboExch2013Languages, True)
        Me.ConfigSettingsManager1.SetKey(Me.cboExch2013Languages, "")
        Me.cboExch2013Languages.Location = New System.Drawing.Point(273, 7)
        Me.cboExch2013Languages.Name = "cboExch2013Languages"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.cboExch2013Languages, New String() {"text"})
        Me.cboExch2013Languages.Size = New System.Drawing.Size(284, 22)
        Me.cboExch2013Languages.TabIndex = 0
        '
        'UltraLabel73
        '
        Appearance4.BackColor = System.Drawing.Color.Transparent
        Appearance4.FontData.Name = "Segoe UI"
        Me.UltraLabel73.Appearance = Appearance4
        Me.UltraLabel73.AutoSize = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel73, "")
        Me.UltraLabel73.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel73, "")
        Me.UltraLabel73.Location = New System.Drawing.Point(-6, 7)
        Me.UltraLabel73.Name = "UltraLabel73"
        Me.UltraLabel73.Padding = New System.Drawing.Size(19, 0)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel73, Nothing)
        Me.UltraLabel73.Size = New System.Drawing.Size(287, 16)
        Me.UltraLabel73.TabIndex = 1
        Me.UltraLabel73.Text = "Please choose the language code for this batch:"
        Me.UltraLabel73.TextRenderingMode = Infragistics.Win.TextRenderingMode.GdiPlus
        '
        'UltraLabel72
        '
        Appearance5.BackColor = System.Drawing.Color.Transparent
        Appearance5.FontData.Name = "Segoe UI"
        Me.UltraLabel72.Appearance = Appearance5
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel72, "")
        Me.UltraLabel72.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraLabel72.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel72, "")
        Me.UltraLabel72.Location = New System.Drawing.Point(0, 23)
        Me.UltraLabel72.Name = "UltraLabel72"
        Me.UltraLabel72.Padding = New System.Drawing.Size(19, 0)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel72, Nothing)
        Me.UltraLabel72.Size = New System.Drawing.Size(635, 34)
        Me.UltraLabel72.TabIndex = 1
        Me.UltraLabel72.Text = "This option will only take affect if  the source mailbox does not already have a " & _
    "language setting applied.  For more detailed information, search the web for the" & _
    " AD attribute:  msExchUserCulture."
        Me.UltraLabel72.TextRenderingMode = Infragistics.Win.TextRenderingMode.GdiPlus
        '
        'chkApplyLanguageSettingToBatch
        '
        Appearance13.FontData.BoldAsString = "False"
        Appearance13.FontData.Name = "Segoe UI"
        Me.chkApplyLanguageSettingToBatch.Appearance = Appearance13
        Me.chkApplyLanguageSettingToBatch.BackColor = System.Drawing.Color.Transparent
        Me.chkApplyLanguageSettingToBatch.BackColorInternal = System.Drawing.Color.Transparent
        Me.chkApplyLanguageSettingToBatch.Checked = True
        Me.chkApplyLanguageSettingToBatch.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkApplyLanguageSettingToBatch, "FrmMig")
        Me.chkApplyLanguageSettingToBatch.Dock = System.Windows.Forms.DockStyle.Top
        Me.ConfigSettingsManager1.SetEnabled(Me.chkApplyLanguageSettingToBatch, True)
        Me.ConfigSettingsManager1.SetKey(Me.chkApplyLanguageSettingToBatch, "")
        Me.chkApplyLanguageSettingToBatch.Location = New System.Drawing.Point(0, 0)
        Me.chkApplyLanguageSettingToBatch.Name = "chkApplyLanguageSettingToBatch"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkApplyLanguageSettingToBatch, New String() {"checked"})
        Me.chkApplyLanguageSettingToBatch.Size = New System.Drawing.Size(635, 23)
        Me.chkApplyLanguageSettingToBatch.TabIndex = 0
        Me.chkApplyLanguageSettingToBatch.Text = "Apply a specific Language setting to all mailboxes in this batch                 (Exchange 2010 targets and above only)"
        Me.chkApplyLanguageSettingToBatch.TextRenderingMode = Infragistics.Win.TextRenderingMode.GdiPlus
        '
        'UltraLabel61
        '
        Appearance14.BackColor = System.Drawing.Color.Black
        Me.UltraLabel61.Appearance = Appearance14
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel61, "")
        Me.UltraLabel61.Dock = System.Windows.Forms.DockStyle.Top
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel61, "")
        Me.UltraLabel61.Location = New System.Drawing.Point(0, 74)
        Me.UltraLabel61.Name = "UltraLabel61"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel61, Nothing)
        Me.UltraLabel61.Size = New System.Drawing.Size(635, 1)
        Me.UltraLabel61.TabIndex = 2
        '
        'UltraLabel57
        '
        Appearance16.BackColor = System.Drawing.Color.Transparent
        Appearance16.FontData.Name = "Segoe UI"
        Me.UltraLabel57.Appearance = Appearance16
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel57, "")
        Me.UltraLabel57.Dock = System.Windows.Forms.DockStyle.Top
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel57, "")
        Me.UltraLabel57.Location = New System.Drawing.Point(0, 17)
        Me.UltraLabel57.Name = "UltraLabel57"
        Me.UltraLabel57.Padding = New System.Drawing.Size(19, 0)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel57, Nothing)
        Me.UltraLabel57.Size = New System.Drawing.Size(635, 57)
        Me.UltraLabel57.TabIndex = 1
        Me.UltraLabel57.Text = resources.GetString("UltraLabel57.Text")
        Me.UltraLabel57.TextRenderingMode = Infragistics.Win.TextRenderingMode.GdiPlus
        '
        'chkMigADDisplayProps
        '
        Appearance17.FontData.BoldAsString = "False"
        Appearance17.FontData.Name = "Segoe UI"
        Me.chkMigADDisplayProps.Appearance = Appearance17
        Me.chkMigADDisplayProps.BackColor = System.Drawing.Color.Transparent
        Me.chkMigADDisplayProps.BackColorInternal = System.Drawing.Color.Transparent
        Me.chkMigADDisplayProps.Checked = True
        Me.chkMigADDisplayProps.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkMigADDisplayProps, "FrmMig")
        Me.chkMigADDisplayProps.Dock = System.Windows.Forms.DockStyle.Top
        Me.ConfigSettingsManager1.SetEnabled(Me.chkMigADDisplayProps, True)
        Me.ConfigSettingsManager1.SetKey(Me.chkMigADDisplayProps, "")
        Me.chkMigADDisplayProps.Location = New System.Drawing.Point(0, 0)
        Me.chkMigADDisplayProps.Name = "chkMigADDisplayProps"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkMigADDisplayProps, New String() {"checked"})
        Me.chkMigADDisplayProps.Size = New System.Drawing.Size(635, 17)
        Me.chkMigADDisplayProps.TabIndex = 0
        Me.chkMigADDisplayProps.Text = "Migrate display attributes from the source object to the target"
        Me.chkMigADDisplayProps.TextRenderingMode = Infragistics.Win.TextRenderingMode.GdiPlus
        '
        'UltraExplorerBarContainerControl2
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraExplorerBarContainerControl2, "")
        Me.UltraExplorerBarContainerControl2.Controls.Add(Me.txtProfilePath)
        Me.UltraExplorerBarContainerControl2.Controls.Add(Me.txtLoginScript)
        Me.ConfigSettingsManager1.SetKey(Me.UltraExplorerBarContainerControl2, "")
        Me.UltraExplorerBarContainerControl2.Location = New System.Drawing.Point(28, 302)
        Me.UltraExplorerBarContainerControl2.Name = "UltraExplorerBarContainerControl2"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraExplorerBarContainerControl2, Nothing)
        Me.UltraExplorerBarContainerControl2.Size = New System.Drawing.Size(618, 0)
        Me.UltraExplorerBarContainerControl2.TabIndex = 1
        Me.UltraExplorerBarContainerControl2.Visible = False
        '
        'txtProfilePath
        '
        Me.txtProfilePath.BackColor = System.Drawing.Color.Transparent
        Me.ConfigSettingsManager1.SetControlGroup(Me.txtProfilePath, "FrmMig")
        Me.txtProfilePath.Dock = System.Windows.Forms.DockStyle.Top
        Me.ConfigSettingsManager1.SetEnabled(Me.txtProfilePath, True)
        Me.txtProfilePath.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.txtProfilePath, "")
        Me.txtProfilePath.Location = New System.Drawing.Point(0, 23)
        Me.txtProfilePath.Margin = New System.Windows.Forms.Padding(4)
        Me.txtProfilePath.Name = "txtProfilePath"
        Me.txtProfilePath.OptionName = "Profile Path"
        Me.txtProfilePath.OptionNameBackColor = System.Drawing.Color.Transparent
        Me.txtProfilePath.OptionValue = ""
        Me.txtProfilePath.OptionValueBackcolor = System.Drawing.Color.White
        Me.txtProfilePath.Padding = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.txtProfilePath, New String() {"OptionValue"})
        Me.txtProfilePath.Size = New System.Drawing.Size(618, 27)
        Me.txtProfilePath.TabIndex = 1
        '
        'txtLoginScript
        '
        Me.txtLoginScript.BackColor = System.Drawing.Color.Transparent
        Me.ConfigSettingsManager1.SetControlGroup(Me.txtLoginScript, "FrmMig")
        Me.txtLoginScript.Dock = System.Windows.Forms.DockStyle.Top
        Me.ConfigSettingsManager1.SetEnabled(Me.txtLoginScript, True)
        Me.txtLoginScript.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.txtLoginScript, "")
        Me.txtLoginScript.Location = New System.Drawing.Point(0, 0)
        Me.txtLoginScript.Margin = New System.Windows.Forms.Padding(4)
        Me.txtLoginScript.Name = "txtLoginScript"
        Me.txtLoginScript.OptionName = "Login Script"
        Me.txtLoginScript.OptionNameBackColor = System.Drawing.Color.Empty
        Me.txtLoginScript.OptionValue = ""
        Me.txtLoginScript.OptionValueBackcolor = System.Drawing.Color.Empty
        Me.txtLoginScript.Padding = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.txtLoginScript, New String() {"OptionValue"})
        Me.txtLoginScript.Size = New System.Drawing.Size(618, 23)
        Me.txtLoginScript.TabIndex = 0
        '
        'UltraExplorerBarContainerControl7
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraExplorerBarContainerControl7, "")
        Me.UltraExplorerBarContainerControl7.Controls.Add(Me.UltraGroupBox3)
        Me.UltraExplorerBarContainerControl7.Controls.Add(Me.grpMessageSizeLimit)
        Me.UltraExplorerBarContainerControl7.Controls.Add(Me.UltraLabel17)
        Me.UltraExplorerBarContainerControl7.Controls.Add(Me.grpStorageLimit)
        Me.UltraExplorerBarContainerControl7.Controls.Add(Me.grpReceipientLimits)
        Me.UltraExplorerBarContainerControl7.Controls.Add(Me.grpReceivingMessageSizeLimit)
        Me.ConfigSettingsManager1.SetKey(Me.UltraExplorerBarContainerControl7, "")
        Me.UltraExplorerBarContainerControl7.Location = New System.Drawing.Point(30, -347)
        Me.UltraExplorerBarContainerControl7.Name = "UltraExplorerBarContainerControl7"
        Me.UltraExplorerBarContainerControl7.Padding = New System.Windows.Forms.Padding(2, 4, 2, 2)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraExplorerBarContainerControl7, Nothing)
        Me.UltraExplorerBarContainerControl7.Size = New System.Drawing.Size(618, 858)
        Me.UltraExplorerBarContainerControl7.TabIndex = 1
        '
        'UltraGroupBox3
        '
        Appearance19.BackColor = System.Drawing.Color.Transparent
        Appearance19.FontData.Name = "Segoe UI"
        Me.UltraGroupBox3.Appearance = Appearance19
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraGroupBox3, "")
        Me.UltraGroupBox3.Controls.Add(Me.UltraLabel71)
        Me.UltraGroupBox3.Controls.Add(Me.optsPOP3)
        Me.UltraGroupBox3.Controls.Add(Me.UltraLabel70)
        Me.UltraGroupBox3.Controls.Add(Me.optsIMAP4)
        Me.UltraGroupBox3.Controls.Add(Me.chkPreserveExistingPrimaryAddresses)
        Me.UltraGroupBox3.Controls.Add(Me.UltraLabel35)
        Me.UltraGroupBox3.Controls.Add(Me.UltraLabel66)
        Me.UltraGroupBox3.Controls.Add(Me.optsEAS)
        Me.UltraGroupBox3.Controls.Add(Me.UltraLabel65)
        Me.UltraGroupBox3.Controls.Add(Me.optsOA)
        Me.UltraGroupBox3.Controls.Add(Me.UltraLabel68)
        Me.UltraGroupBox3.Controls.Add(Me.optsMAPIAccess)
        Me.UltraGroupBox3.Controls.Add(Me.UltraLabel37)
        Me.UltraGroupBox3.Controls.Add(Me.SetOutlookWebAccess)
        Me.UltraGroupBox3.Controls.Add(Me.UltraLabel33)
        Me.UltraGroupBox3.Controls.Add(Me.DownGradeX400)
        Me.UltraGroupBox3.Controls.Add(Me.UltraLabel29)
        Me.UltraGroupBox3.Controls.Add(Me.HideFromAddressBook)
        Appearance20.FontData.BoldAsString = "True"
        Appearance20.ForeColor = System.Drawing.Color.Black
        Me.UltraGroupBox3.HeaderAppearance = Appearance20
        Me.ConfigSettingsManager1.SetKey(Me.UltraGroupBox3, "")
        Me.UltraGroupBox3.Location = New System.Drawing.Point(62, 357)
        Me.UltraGroupBox3.Name = "UltraGroupBox3"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraGroupBox3, Nothing)
        Me.UltraGroupBox3.Size = New System.Drawing.Size(496, 486)
        Me.UltraGroupBox3.TabIndex = 4
        Me.UltraGroupBox3.Text = "Exchange General Settings"
        Me.UltraGroupBox3.TextRenderingMode = Infragistics.Win.TextRenderingMode.GdiPlus
        '
        'UltraLabel71
        '
        Appearance21.BackColor = System.Drawing.Color.Transparent
        Me.UltraLabel71.Appearance = Appearance21
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel71, "")
        Me.UltraLabel71.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel71, "")
        Me.UltraLabel71.Location = New System.Drawing.Point(7, 313)
        Me.UltraLabel71.Name = "UltraLabel71"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel71, Nothing)
        Me.UltraLabel71.Size = New System.Drawing.Size(430, 17)
        Me.UltraLabel71.TabIndex = 14
        Me.UltraLabel71.Text = "Set Exchange POP3 Access right"
        Me.UltraLabel71.TextRenderingMode = Infragistics.Win.TextRenderingMode.GdiPlus
        '
        'optsPOP3
        '
        Me.optsPOP3.BackColor = System.Drawing.Color.Transparent
        Me.optsPOP3.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.optsPOP3.CheckedIndex = 1
        Me.ConfigSettingsManager1.SetControlGroup(Me.optsPOP3, "")
        Me.ConfigSettingsManager1.SetEnabled(Me.optsPOP3, True)
        UltraValueListItem2001.DataValue = 0
        UltraValueListItem2001.DisplayText = "Dont change"
        UltraValueListItem2002.DataValue = 1
        UltraValueListItem2002.DisplayText = "Copy setting from source"
        UltraValueListItem2003.DataValue = 2
        UltraValueListItem2003.DisplayText = "Enable on target"
        UltraValueListItem2004.DataValue = 3
        UltraValueListItem2004.DisplayText = "Disable on target"
        Me.optsPOP3.Items.AddRange(New Infragistics.Win.ValueListItem() {UltraValueListItem2001, UltraValueListItem2002, UltraValueListItem2003, UltraValueListItem2004})
        Me.ConfigSettingsManager1.SetKey(Me.optsPOP3, "")
        Me.optsPOP3.Location = New System.Drawing.Point(28, 330)
        Me.optsPOP3.Name = "optsPOP3"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.optsPOP3, New String() {"CheckedIndex"})
        Me.optsPOP3.Size = New System.Drawing.Size(443, 22)
        Me.optsPOP3.TabIndex = 15
        Me.optsPOP3.Text = "Copy setting from source"
        Me.optsPOP3.TextRenderingMode = Infragistics.Win.TextRenderingMode.GdiPlus
        '
        'UltraLabel70
        '
        Appearance6.BackColor = System.Drawing.Color.Transparent
        Me.UltraLabel70.Appearance = Appearance6
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel70, "")
        Me.UltraLabel70.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel70, "")
        Me.UltraLabel70.Location = New System.Drawing.Point(7, 270)
        Me.UltraLabel70.Name = "UltraLabel70"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel70, Nothing)
        Me.UltraLabel70.Size = New System.Drawing.Size(430, 17)
        Me.UltraLabel70.TabIndex = 12
        Me.UltraLabel70.Text = "Set Exchange IMAP4 Access right"
        Me.UltraLabel70.TextRenderingMode = Infragistics.Win.TextRenderingMode.GdiPlus
        '
        'optsIMAP4
        '
        Me.optsIMAP4.BackColor = System.Drawing.Color.Transparent
        Me.optsIMAP4.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.optsIMAP4.CheckedIndex = 1
        Me.ConfigSettingsManager1.SetControlGroup(Me.optsIMAP4, "")
        Me.ConfigSettingsManager1.SetEnabled(Me.optsIMAP4, True)
        UltraValueListItem2005.DataValue = 0
        UltraValueListItem2005.DisplayText = "Dont change"
        UltraValueListItem2006.DataValue = 1
        UltraValueListItem2006.DisplayText = "Copy setting from source"
        UltraValueListItem2007.DataValue = 2
        UltraValueListItem2007.DisplayText = "Enable on target"
        UltraValueListItem2008.DataValue = 3
        UltraValueListItem2008.DisplayText = "Disable on target"
        Me.optsIMAP4.Items.AddRange(New Infragistics.Win.ValueListItem() {UltraValueListItem2005, UltraValueListItem2006, UltraValueListItem2007, UltraValueListItem2008})
        Me.ConfigSettingsManager1.SetKey(Me.optsIMAP4, "")
        Me.optsIMAP4.Location = New System.Drawing.Point(26, 287)
        Me.optsIMAP4.Name = "optsIMAP4"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.optsIMAP4, New String() {"CheckedIndex"})
        Me.optsIMAP4.Size = New System.Drawing.Size(443, 22)
        Me.optsIMAP4.TabIndex = 13
        Me.optsIMAP4.Text = "Copy setting from source"
        Me.optsIMAP4.TextRenderingMode = Infragistics.Win.TextRenderingMode.GdiPlus
        '
        'chkPreserveExistingPrimaryAddresses
        '
        Me.chkPreserveExistingPrimaryAddresses.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkPreserveExistingPrimaryAddresses, "")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkPreserveExistingPrimaryAddresses, True)
        Me.ConfigSettingsManager1.SetKey(Me.chkPreserveExistingPrimaryAddresses, "")
        Me.chkPreserveExistingPrimaryAddresses.Location = New System.Drawing.Point(16, 399)
        Me.chkPreserveExistingPrimaryAddresses.Name = "chkPreserveExistingPrimaryAddresses"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkPreserveExistingPrimaryAddresses, New String() {"Checked"})
        Me.chkPreserveExistingPrimaryAddresses.Size = New System.Drawing.Size(461, 80)
        Me.chkPreserveExistingPrimaryAddresses.TabIndex = 17
        Me.chkPreserveExistingPrimaryAddresses.Text = resources.GetString("chkPreserveExistingPrimaryAddresses.Text")
        Me.chkPreserveExistingPrimaryAddresses.TextRenderingMode = Infragistics.Win.TextRenderingMode.GdiPlus
        Me.chkPreserveExistingPrimaryAddresses.Checked = True
        '
        'UltraLabel35
        '
        Me.UltraLabel35.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Appearance7.BackColor = System.Drawing.Color.Transparent
        Me.UltraLabel35.Appearance = Appearance7
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel35, "")
        Me.UltraLabel35.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel35, "")
        Me.UltraLabel35.Location = New System.Drawing.Point(9, 382)
        Me.UltraLabel35.Name = "UltraLabel35"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel35, Nothing)
        Me.UltraLabel35.Size = New System.Drawing.Size(430, 20)
        Me.UltraLabel35.TabIndex = 16
        Me.UltraLabel35.Text = "Preserve Existing Primary Email Addresses on Target Mailbox"
        Me.UltraLabel35.TextRenderingMode = Infragistics.Win.TextRenderingMode.GdiPlus
        '
        'UltraLabel66
        '
        Appearance8.BackColor = System.Drawing.Color.Transparent
        Me.UltraLabel66.Appearance = Appearance8
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel66, "")
        Me.UltraLabel66.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel66, "")
        Me.UltraLabel66.Location = New System.Drawing.Point(7, 226)
        Me.UltraLabel66.Name = "UltraLabel66"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel66, Nothing)
        Me.UltraLabel66.Size = New System.Drawing.Size(430, 17)
        Me.UltraLabel66.TabIndex = 10
        Me.UltraLabel66.Text = "Set Exchange ActiveSync Access right"
        Me.UltraLabel66.TextRenderingMode = Infragistics.Win.TextRenderingMode.GdiPlus
        '
        'optsEAS
        '
        Me.optsEAS.BackColor = System.Drawing.Color.Transparent
        Me.optsEAS.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.optsEAS.CheckedIndex = 1
        Me.ConfigSettingsManager1.SetControlGroup(Me.optsEAS, "")
        Me.ConfigSettingsManager1.SetEnabled(Me.optsEAS, True)
        UltraValueListItem2009.DataValue = 0
        UltraValueListItem2009.DisplayText = "Dont change"
        UltraValueListItem2010.DataValue = 1
        UltraValueListItem2010.DisplayText = "Copy setting from source"
        UltraValueListItem2011.DataValue = 2
        UltraValueListItem2011.DisplayText = "Enable on target"
        UltraValueListItem2012.DataValue = 3
        UltraValueListItem2012.DisplayText = "Disable on target"
        Me.optsEAS.Items.AddRange(New Infragistics.Win.ValueListItem() {UltraValueListItem2009, UltraValueListItem2010, UltraValueListItem2011, UltraValueListItem2012})
        Me.ConfigSettingsManager1.SetKey(Me.optsEAS, "")
        Me.optsEAS.Location = New System.Drawing.Point(26, 243)
        Me.optsEAS.Name = "optsEAS"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.optsEAS, New String() {"CheckedIndex"})
        Me.optsEAS.Size = New System.Drawing.Size(443, 22)
        Me.optsEAS.TabIndex = 11
        Me.optsEAS.Text = "Copy setting from source"
        Me.optsEAS.TextRenderingMode = Infragistics.Win.TextRenderingMode.GdiPlus
        '
        'UltraLabel65
        '
        Appearance24.BackColor = System.Drawing.Color.Transparent
        Me.UltraLabel65.Appearance = Appearance24
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel65, "")
        Me.UltraLabel65.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel65, "")
        Me.UltraLabel65.Location = New System.Drawing.Point(7, 185)
        Me.UltraLabel65.Name = "UltraLabel65"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel65, Nothing)
        Me.UltraLabel65.Size = New System.Drawing.Size(430, 17)
        Me.UltraLabel65.TabIndex = 8
        Me.UltraLabel65.Text = "Set Outlook Anywhere Access right"
        Me.UltraLabel65.TextRenderingMode = Infragistics.Win.TextRenderingMode.GdiPlus
        '
        'optsOA
        '
        Me.optsOA.BackColor = System.Drawing.Color.Transparent
        Me.optsOA.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.optsOA.CheckedIndex = 1
        Me.ConfigSettingsManager1.SetControlGroup(Me.optsOA, "")
        Me.ConfigSettingsManager1.SetEnabled(Me.optsOA, True)
        UltraValueListItem2013.DataValue = 0
        UltraValueListItem2013.DisplayText = "Dont change"
        UltraValueListItem2014.DataValue = 1
        UltraValueListItem2014.DisplayText = "Copy setting from source"
        UltraValueListItem2015.DataValue = 2
        UltraValueListItem2015.DisplayText = "Enable on target"
        UltraValueListItem2016.DataValue = 3
        UltraValueListItem2016.DisplayText = "Disable on target"
        Me.optsOA.Items.AddRange(New Infragistics.Win.ValueListItem() {UltraValueListItem2013, UltraValueListItem2014, UltraValueListItem2015, UltraValueListItem2016})
        Me.ConfigSettingsManager1.SetKey(Me.optsOA, "")
        Me.optsOA.Location = New System.Drawing.Point(26, 202)
        Me.optsOA.Name = "optsOA"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.optsOA, New String() {"CheckedIndex"})
        Me.optsOA.Size = New System.Drawing.Size(443, 22)
        Me.optsOA.TabIndex = 9
        Me.optsOA.Text = "Copy setting from source"
        Me.optsOA.TextRenderingMode = Infragistics.Win.TextRenderingMode.GdiPlus
        '
        'UltraLabel68
        '
        Appearance25.BackColor = System.Drawing.Color.Transparent
        Me.UltraLabel68.Appearance = Appearance25
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel68, "")
        Me.UltraLabel68.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel68, "")
        Me.UltraLabel68.Location = New System.Drawing.Point(7, 143)
        Me.UltraLabel68.Name = "UltraLabel68"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel68, Nothing)
        Me.UltraLabel68.Size = New System.Drawing.Size(430, 17)
        Me.UltraLabel68.TabIndex = 6
        Me.UltraLabel68.Text = "Set MAPI Access Right"
        Me.UltraLabel68.TextRenderingMode = Infragistics.Win.TextRenderingMode.GdiPlus
        '
        'optsMAPIAccess
        '
        Me.optsMAPIAccess.BackColor = System.Drawing.Color.Transparent
        Me.optsMAPIAccess.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.optsMAPIAccess.CheckedIndex = 1
        Me.ConfigSettingsManager1.SetControlGroup(Me.optsMAPIAccess, "")
        Me.ConfigSettingsManager1.SetEnabled(Me.optsMAPIAccess, True)
        UltraValueListItem2017.DataValue = 0
        UltraValueListItem2017.DisplayText = "Dont change"
        UltraValueListItem2018.DataValue = 1
        UltraValueListItem2018.DisplayText = "Copy setting from source"
        UltraValueListItem2019.DataValue = 2
        UltraValueListItem2019.DisplayText = "Enable on target"
        UltraValueListItem2020.DataValue = 3
        UltraValueListItem2020.DisplayText = "Disable on target"
        Me.optsMAPIAccess.Items.AddRange(New Infragistics.Win.ValueListItem() {UltraValueListItem2017, UltraValueListItem2018, UltraValueListItem2019, UltraValueListItem2020})
        Me.ConfigSettingsManager1.SetKey(Me.optsMAPIAccess, "")
        Me.optsMAPIAccess.Location = New System.Drawing.Point(26, 160)
        Me.optsMAPIAccess.Name = "optsMAPIAccess"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.optsMAPIAccess, New String() {"CheckedIndex"})
        Me.optsMAPIAccess.Size = New System.Drawing.Size(443, 22)
        Me.optsMAPIAccess.TabIndex = 7
        Me.optsMAPIAccess.Text = "Copy setting from source"
        Me.optsMAPIAccess.TextRenderingMode = Infragistics.Win.TextRenderingMode.GdiPlus
        '
        'UltraLabel37
        '
        Appearance27.BackColor = System.Drawing.Color.Transparent
        Me.UltraLabel37.Appearance = Appearance27
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel37, "")
        Me.UltraLabel37.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel37, "")
        Me.UltraLabel37.Location = New System.Drawing.Point(7, 102)
        Me.UltraLabel37.Name = "UltraLabel37"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel37, Nothing)
        Me.UltraLabel37.Size = New System.Drawing.Size(430, 17)
        Me.UltraLabel37.TabIndex = 4
        Me.UltraLabel37.Text = "Set Outlook web access right"
        Me.UltraLabel37.TextRenderingMode = Infragistics.Win.TextRenderingMode.GdiPlus
        '
        'SetOutlookWebAccess
        '
        Me.SetOutlookWebAccess.BackColor = System.Drawing.Color.Transparent
        Me.SetOutlookWebAccess.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.SetOutlookWebAccess.CheckedIndex = 1
        Me.ConfigSettingsManager1.SetControlGroup(Me.SetOutlookWebAccess, "")
        Me.ConfigSettingsManager1.SetEnabled(Me.SetOutlookWebAccess, True)
        UltraValueListItem2021.DataValue = 0
        UltraValueListItem2021.DisplayText = "Dont change"
        UltraValueListItem2022.DataValue = 1
        UltraValueListItem2022.DisplayText = "Copy setting from source"
        UltraValueListItem2023.DataValue = 2
        UltraValueListItem2023.DisplayText = "Enable on target"
        UltraValueListItem2024.DataValue = 3
        UltraValueListItem2024.DisplayText = "Disable on target"
        Me.SetOutlookWebAccess.Items.AddRange(New Infragistics.Win.ValueListItem() {UltraValueListItem2021, UltraValueListItem2022, UltraValueListItem2023, UltraValueListItem2024})
        Me.ConfigSettingsManager1.SetKey(Me.SetOutlookWebAccess, "")
        Me.SetOutlookWebAccess.Location = New System.Drawing.Point(26, 119)
        Me.SetOutlookWebAccess.Name = "SetOutlookWebAccess"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.SetOutlookWebAccess, New String() {"CheckedIndex"})
        Me.SetOutlookWebAccess.Size = New System.Drawing.Size(443, 22)
        Me.SetOutlookWebAccess.TabIndex = 5
        Me.SetOutlookWebAccess.Text = "Copy setting from source"
        Me.SetOutlookWebAccess.TextRenderingMode = Infragistics.Win.TextRenderingMode.GdiPlus
        '
        'UltraLabel33
        '
        Appearance29.BackColor = System.Drawing.Color.Transparent
        Me.UltraLabel33.Appearance = Appearance29
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel33, "")
        Me.UltraLabel33.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel33, "")
        Me.UltraLabel33.Location = New System.Drawing.Point(7, 62)
        Me.UltraLabel33.Name = "UltraLabel33"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel33, Nothing)
        Me.UltraLabel33.Size = New System.Drawing.Size(430, 18)
        Me.UltraLabel33.TabIndex = 2
        Me.UltraLabel33.Text = "Set downgrade high priority mail bound for X400"
        Me.UltraLabel33.TextRenderingMode = Infragistics.Win.TextRenderingMode.GdiPlus
        '
        'DownGradeX400
        '
        Me.DownGradeX400.BackColor = System.Drawing.Color.Transparent
        Me.DownGradeX400.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.DownGradeX400.CheckedIndex = 0
        Me.ConfigSettingsManager1.SetControlGroup(Me.DownGradeX400, "")
        Me.ConfigSettingsManager1.SetEnabled(Me.DownGradeX400, True)
        UltraValueListItem2025.DataValue = 0
        UltraValueListItem2025.DisplayText = "Dont change"
        UltraValueListItem2026.DataValue = 1
        UltraValueListItem2026.DisplayText = "Copy setting from source"
        UltraValueListItem2027.DataValue = 2
        UltraValueListItem2027.DisplayText = "Enable on target"
        UltraValueListItem2028.DataValue = 3
        UltraValueListItem2028.DisplayText = "Disable on target"
        Me.DownGradeX400.Items.AddRange(New Infragistics.Win.ValueListItem() {UltraValueListItem2025, UltraValueListItem2026, UltraValueListItem2027, UltraValueListItem2028})
        Me.ConfigSettingsManager1.SetKey(Me.DownGradeX400, "")
        Me.DownGradeX400.Location = New System.Drawing.Point(26, 80)
        Me.DownGradeX400.Name = "DownGradeX400"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.DownGradeX400, New String() {"CheckedIndex"})
        Me.DownGradeX400.Size = New System.Drawing.Size(444, 19)
        Me.DownGradeX400.TabIndex = 3
        Me.DownGradeX400.Text = "Dont change"
        Me.DownGradeX400.TextRenderingMode = Infragistics.Win.TextRenderingMode.GdiPlus
        '
        'UltraLabel29
        '
        Appearance3.BackColor = System.Drawing.Color.Transparent
        Me.UltraLabel29.Appearance = Appearance3
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel29, "")
        Me.UltraLabel29.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel29, "")
        Me.UltraLabel29.Location = New System.Drawing.Point(7, 22)
        Me.UltraLabel29.Name = "UltraLabel29"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel29, Nothing)
        Me.UltraLabel29.Size = New System.Drawing.Size(430, 16)
        Me.UltraLabel29.TabIndex = 0
        Me.UltraLabel29.Text = "Set hide from address book"
        Me.UltraLabel29.TextRenderingMode = Infragistics.Win.TextRenderingMode.GdiPlus
        '
        'HideFromAddressBook
        '
        Me.HideFromAddressBook.BackColor = System.Drawing.Color.Transparent
        Me.HideFromAddressBook.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.HideFromAddressBook.CheckedIndex = 1
        Me.ConfigSettingsManager1.SetControlGroup(Me.HideFromAddressBook, "")
        Me.ConfigSettingsManager1.SetEnabled(Me.HideFromAddressBook, True)
        UltraValueListItem2029.DataValue = 0
        UltraValueListItem2029.DisplayText = "Dont change"
        UltraValueListItem2030.DataValue = 1
        UltraValueListItem2030.DisplayText = "Copy setting from source"
        UltraValueListItem2031.DataValue = 2
        UltraValueListItem2031.DisplayText = "Enable on target"
        UltraValueListItem2032.DataValue = 3
        UltraValueListItem2032.DisplayText = "Disable on target"
        Me.HideFromAddressBook.Items.AddRange(New Infragistics.Win.ValueListItem() {UltraValueListItem2029, UltraValueListItem2030, UltraValueListItem2031, UltraValueListItem2032})
        Me.ConfigSettingsManager1.SetKey(Me.HideFromAddressBook, "")
        Me.HideFromAddressBook.Location = New System.Drawing.Point(26, 38)
        Me.HideFromAddressBook.Name = "HideFromAddressBook"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.HideFromAddressBook, New String() {"CheckedIndex"})
        Me.HideFromAddressBook.Size = New System.Drawing.Size(444, 22)
        Me.HideFromAddressBook.TabIndex = 1
        Me.HideFromAddressBook.Text = "Copy setting from source"
        Me.HideFromAddressBook.TextRenderingMode = Infragistics.Win.TextRenderingMode.GdiPlus
        '
        'grpMessageSizeLimit
        '
        Appearance9.BackColor = System.Drawing.Color.Transparent
        Appearance9.FontData.Name = "Segoe UI"
        Me.grpMessageSizeLimit.Appearance = Appearance9
        Me.ConfigSettingsManager1.SetControlGroup(Me.grpMessageSizeLimit, "")
        Me.grpMessageSizeLimit.Controls.Add(Me.txtMessageSizeLimit)
        Me.grpMessageSizeLimit.Controls.Add(Me.SendingMessageSizeLimitOption)
        Appearance10.FontData.BoldAsString = "True"
        Appearance10.ForeColor = System.Drawing.Color.Black
        Me.grpMessageSizeLimit.HeaderAppearance = Appearance10
        Me.ConfigSettingsManager1.SetKey(Me.grpMessageSizeLimit, "")
        Me.grpMessageSizeLimit.Location = New System.Drawing.Point(62, 7)
        Me.grpMessageSizeLimit.Name = "grpMessageSizeLimit"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.grpMessageSizeLimit, Nothing)
        Me.grpMessageSizeLimit.Size = New System.Drawing.Size(497, 53)
        Me.grpMessageSizeLimit.TabIndex = 0
        Me.grpMessageSizeLimit.Text = "Sending message size limit"
    End Sub

End Class
