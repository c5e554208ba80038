Partial Class FormMigrationLight
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart3()
        Dim Appearance52 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance53 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance54 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance55 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance56 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance57 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance58 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance59 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance60 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance61 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance62 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance63 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ValueListItem33 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem34 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem35 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem36 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim Appearance64 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ValueListItem37 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem38 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem39 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem40 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim Appearance65 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance66 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ValueListItem41 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem42 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem43 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem44 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim Appearance67 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ValueListItem45 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem46 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem47 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem48 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim Appearance68 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ValueListItem49 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem50 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem51 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem52 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim Appearance69 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ValueListItem53 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem54 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem55 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem56 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim Appearance70 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ValueListItem57 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem58 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem59 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem60 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim Appearance71 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ValueListItem61 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem62 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem63 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem64 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim Appearance72 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance73 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ValueListItem65 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem66 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem67 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim Appearance74 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance75 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance76 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ValueListItem68 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem69 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem70 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim Appearance77 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance78 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance79 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMigrationLight))
        '
        'txtFinalizeScriptEngine
        '
        Me.txtFinalizeScriptEngine.OptionNameBackColor = System.Drawing.Color.Empty
        Me.txtFinalizeScriptEngine.OptionValue = ""
        Me.txtFinalizeScriptEngine.OptionValueBackcolor = System.Drawing.Color.Empty
        Me.txtFinalizeScriptEngine.Padding = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.txtFinalizeScriptEngine, New String() {"OptionValue"})
        Me.txtFinalizeScriptEngine.Size = New System.Drawing.Size(540, 29)
        Me.txtFinalizeScriptEngine.TabIndex = 4
        '
        'txtFinalizeScriptFile
        '
        Me.txtFinalizeScriptFile.BackColor = System.Drawing.Color.Transparent
        Me.ConfigSettingsManager1.SetControlGroup(Me.txtFinalizeScriptFile, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.txtFinalizeScriptFile, True)
        Me.txtFinalizeScriptFile.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.txtFinalizeScriptFile, "")
        Me.txtFinalizeScriptFile.Location = New System.Drawing.Point(37, 74)
        Me.txtFinalizeScriptFile.Margin = New System.Windows.Forms.Padding(4)
        Me.txtFinalizeScriptFile.Name = "txtFinalizeScriptFile"
        Me.txtFinalizeScriptFile.OptionName = "Script file"
        Me.txtFinalizeScriptFile.OptionNameBackColor = System.Drawing.Color.Empty
        Me.txtFinalizeScriptFile.OptionValue = ""
        Me.txtFinalizeScriptFile.OptionValueBackcolor = System.Drawing.Color.Empty
        Me.txtFinalizeScriptFile.Padding = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.txtFinalizeScriptFile, New String() {"OptionValue"})
        Me.txtFinalizeScriptFile.Size = New System.Drawing.Size(468, 23)
        Me.txtFinalizeScriptFile.TabIndex = 3
        '
        'chkRunFinalizeScript
        '
        Appearance52.FontData.Name = "Segoe UI"
        Me.chkRunFinalizeScript.Appearance = Appearance52
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkRunFinalizeScript, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkRunFinalizeScript, True)
        Me.chkRunFinalizeScript.Enabled = False
        Me.ConfigSettingsManager1.SetKey(Me.chkRunFinalizeScript, "")
        Me.chkRunFinalizeScript.Location = New System.Drawing.Point(6, 8)
        Me.chkRunFinalizeScript.Name = "chkRunFinalizeScript"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkRunFinalizeScript, New String() {"checked"})
        Me.chkRunFinalizeScript.Size = New System.Drawing.Size(236, 17)
        Me.chkRunFinalizeScript.TabIndex = 0
        Me.chkRunFinalizeScript.Text = "Run Finalization script"
        Me.chkRunFinalizeScript.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'UltraExplorerBarContainerControl1
        '
        Me.UltraExplorerBarContainerControl1.AutoSize = True
        Me.UltraExplorerBarContainerControl1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.UltraExplorerBarContainerControl1.Controls.Add(Me.pnlEx2013Language)
        Me.UltraExplorerBarContainerControl1.Controls.Add(Me.UltraLabel61)
        Me.UltraExplorerBarContainerControl1.Controls.Add(Me.UltraLabel57)
        Me.UltraExplorerBarContainerControl1.Controls.Add(Me.chkMigADDisplayProps)
        Me.UltraExplorerBarContainerControl1.Location = New System.Drawing.Point(30, 51)
        Me.UltraExplorerBarContainerControl1.MinimumSize = New System.Drawing.Size(635, 0)
        Me.UltraExplorerBarContainerControl1.Name = "UltraExplorerBarContainerControl1"
        Me.UltraExplorerBarContainerControl1.Size = New System.Drawing.Size(635, 255)
        Me.UltraExplorerBarContainerControl1.TabIndex = 0
        '
        'pnlEx2013Language
        '
        Me.pnlEx2013Language.Controls.Add(Me.lblMsExchUserCulture)
        Me.pnlEx2013Language.Controls.Add(Me.pnlEx2013LanguageSettings)
        Me.pnlEx2013Language.Controls.Add(Me.UltraLabel72)
        Me.pnlEx2013Language.Controls.Add(Me.chkApplyLanguageSettingToBatch)
        Me.pnlEx2013Language.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlEx2013Language.Location = New System.Drawing.Point(0, 75)
        Me.pnlEx2013Language.Name = "pnlEx2013Language"
        Me.pnlEx2013Language.Size = New System.Drawing.Size(635, 180)
        Me.pnlEx2013Language.StateCommon.Color1 = System.Drawing.Color.White
        Me.pnlEx2013Language.TabIndex = 3
        '
        'lblMsExchUserCulture
        '
        Me.lblMsExchUserCulture.Location = New System.Drawing.Point(405, 37)
        Me.lblMsExchUserCulture.Name = "lblMsExchUserCulture"
        Me.lblMsExchUserCulture.Size = New System.Drawing.Size(70, 16)
        Me.lblMsExchUserCulture.TabIndex = 2
        Me.lblMsExchUserCulture.Values.Text = "Technet Article"
        '
        'pnlEx2013LanguageSettings
        '
        Me.pnlEx2013LanguageSettings.Controls.Add(Me.chkUseExch2013LanguageMappingFile)
        Me.pnlEx2013LanguageSettings.Controls.Add(Me.UltraLabel88)
        Me.pnlEx2013LanguageSettings.Controls.Add(Me.txtExch2013LanguageMappingFile)
        Me.pnlEx2013LanguageSettings.Controls.Add(Me.cboExch2013Languages)
        Me.pnlEx2013LanguageSettings.Controls.Add(Me.UltraLabel73)
        Me.pnlEx2013LanguageSettings.Location = New System.Drawing.Point(9, 62)
        Me.pnlEx2013LanguageSettings.Name = "pnlEx2013LanguageSettings"
        Me.pnlEx2013LanguageSettings.Size = New System.Drawing.Size(617, 109)
        Me.pnlEx2013LanguageSettings.StateCommon.Color1 = System.Drawing.Color.White
        Me.pnlEx2013LanguageSettings.TabIndex = 3
        '
        'chkUseExch2013LanguageMappingFile
        '
        Appearance53.FontData.BoldAsString = "False"
        Appearance53.FontData.Name = "Segoe UI"
        Me.chkUseExch2013LanguageMappingFile.Appearance = Appearance53
        Me.chkUseExch2013LanguageMappingFile.BackColor = System.Drawing.Color.Transparent
        Me.chkUseExch2013LanguageMappingFile.BackColorInternal = System.Drawing.Color.Transparent
        Me.chkUseExch2013LanguageMappingFile.Location = New System.Drawing.Point(17, 36)
        Me.chkUseExch2013LanguageMappingFile.Name = "chkUseExch2013LanguageMappingFile"
        Me.chkUseExch2013LanguageMappingFile.Size = New System.Drawing.Size(170, 20)
        Me.chkUseExch2013LanguageMappingFile.TabIndex = 2
        Me.chkUseExch2013LanguageMappingFile.Text = "Use a Language mapping file"
        Me.chkUseExch2013LanguageMappingFile.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'UltraLabel88
        '
        Appearance54.BackColor = System.Drawing.Color.Transparent
        Appearance54.FontData.Name = "Segoe UI"
        Me.UltraLabel88.Appearance = Appearance54
        Me.UltraLabel88.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.UltraLabel88.Location = New System.Drawing.Point(197, 62)
        Me.UltraLabel88.Name = "UltraLabel88"
        Me.UltraLabel88.Padding = New System.Drawing.Size(19, 0)
        Me.UltraLabel88.Size = New System.Drawing.Size(360, 43)
        Me.UltraLabel88.TabIndex = 4
        Me.UltraLabel88.Text = "Using a Language Mapping file will override the batch setting above ONLY if a sou" & _
            "rce mailbox matches criteria defined in the mapping file, otherwise the setting " & _
            "above will apply."
        Me.UltraLabel88.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'txtExch2013LanguageMappingFile
        '
        Me.txtExch2013LanguageMappingFile.ButtonSpecs.AddRange(New ComponentFactory.Krypton.Toolkit.ButtonSpecAny() {Me.btnExch2013LanguageMappingFile})
        Me.txtExch2013LanguageMappingFile.Enabled = False
        Me.txtExch2013LanguageMappingFile.Location = New System.Drawing.Point(197, 33)
        Me.txtExch2013LanguageMappingFile.Name = "txtExch2013LanguageMappingFile"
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
        Me.cboExch2013Languages.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown
        Me.cboExch2013Languages.Location = New System.Drawing.Point(273, 7)
        Me.cboExch2013Languages.Name = "cboExch2013Languages"
        Me.cboExch2013Languages.Size = New System.Drawing.Size(284, 21)
        Me.cboExch2013Languages.TabIndex = 0
        '
        'UltraLabel73
        '
        Appearance55.BackColor = System.Drawing.Color.Transparent
        Appearance55.FontData.Name = "Segoe UI"
        Me.UltraLabel73.Appearance = Appearance55
        Me.UltraLabel73.AutoSize = True
        Me.UltraLabel73.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.UltraLabel73.Location = New System.Drawing.Point(-6, 7)
        Me.UltraLabel73.Name = "UltraLabel73"
        Me.UltraLabel73.Padding = New System.Drawing.Size(19, 0)
        Me.UltraLabel73.Size = New System.Drawing.Size(287, 16)
        Me.UltraLabel73.TabIndex = 1
        Me.UltraLabel73.Text = "Please choose the language code for this batch:"
        Me.UltraLabel73.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'UltraLabel72
        '
        Appearance56.BackColor = System.Drawing.Color.Transparent
        Appearance56.FontData.Name = "Segoe UI"
        Me.UltraLabel72.Appearance = Appearance56
        Me.UltraLabel72.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraLabel72.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.UltraLabel72.Location = New System.Drawing.Point(0, 23)
        Me.UltraLabel72.Name = "UltraLabel72"
        Me.UltraLabel72.Padding = New System.Drawing.Size(19, 0)
        Me.UltraLabel72.Size = New System.Drawing.Size(635, 34)
        Me.UltraLabel72.TabIndex = 1
        Me.UltraLabel72.Text = "This option will only take affect if  the source mailbox does not already have a " & _
            "language setting applied.  For more detailed information, search the web for the" & _
            " AD attribute:  msExchUserCulture."
        Me.UltraLabel72.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'chkApplyLanguageSettingToBatch
        '
        Appearance57.FontData.BoldAsString = "False"
        Appearance57.FontData.Name = "Segoe UI"
        Me.chkApplyLanguageSettingToBatch.Appearance = Appearance57
        Me.chkApplyLanguageSettingToBatch.BackColor = System.Drawing.Color.Transparent
        Me.chkApplyLanguageSettingToBatch.BackColorInternal = System.Drawing.Color.Transparent
        Me.chkApplyLanguageSettingToBatch.Checked = True
        Me.chkApplyLanguageSettingToBatch.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkApplyLanguageSettingToBatch.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkApplyLanguageSettingToBatch.Location = New System.Drawing.Point(0, 0)
        Me.chkApplyLanguageSettingToBatch.Name = "chkApplyLanguageSettingToBatch"
        Me.chkApplyLanguageSettingToBatch.Size = New System.Drawing.Size(635, 23)
        Me.chkApplyLanguageSettingToBatch.TabIndex = 0
        Me.chkApplyLanguageSettingToBatch.Text = "Apply a specific Language setting to all mailboxes in this batch                 " & _
            "(Exchange 2010 targets and above only)"
        Me.chkApplyLanguageSettingToBatch.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'UltraLabel61
        '
        Appearance58.BackColor = System.Drawing.Color.Black
        Me.UltraLabel61.Appearance = Appearance58
        Me.UltraLabel61.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraLabel61.Location = New System.Drawing.Point(0, 74)
        Me.UltraLabel61.Name = "UltraLabel61"
        Me.UltraLabel61.Size = New System.Drawing.Size(635, 1)
        Me.UltraLabel61.TabIndex = 2
        '
        'UltraLabel57
        '
        Appearance59.BackColor = System.Drawing.Color.Transparent
        Appearance59.FontData.Name = "Segoe UI"
        Me.UltraLabel57.Appearance = Appearance59
        Me.UltraLabel57.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraLabel57.Location = New System.Drawing.Point(0, 17)
        Me.UltraLabel57.Name = "UltraLabel57"
        Me.UltraLabel57.Padding = New System.Drawing.Size(19, 0)
        Me.UltraLabel57.Size = New System.Drawing.Size(635, 57)
        Me.UltraLabel57.TabIndex = 1
        Me.UltraLabel57.Text = resources.GetString("UltraLabel57.Text")
        Me.UltraLabel57.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'chkMigADDisplayProps
        '
        Appearance60.FontData.BoldAsString = "False"
        Appearance60.FontData.Name = "Segoe UI"
        Me.chkMigADDisplayProps.Appearance = Appearance60
        Me.chkMigADDisplayProps.BackColor = System.Drawing.Color.Transparent
        Me.chkMigADDisplayProps.BackColorInternal = System.Drawing.Color.Transparent
        Me.chkMigADDisplayProps.Checked = True
        Me.chkMigADDisplayProps.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkMigADDisplayProps.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkMigADDisplayProps.Location = New System.Drawing.Point(0, 0)
        Me.chkMigADDisplayProps.Name = "chkMigADDisplayProps"
        Me.chkMigADDisplayProps.Size = New System.Drawing.Size(635, 17)
        Me.chkMigADDisplayProps.TabIndex = 0
        Me.chkMigADDisplayProps.Text = "Migrate display attributes from the source object to the target"
        Me.chkMigADDisplayProps.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'UltraExplorerBarContainerControl2
        '
        Me.UltraExplorerBarContainerControl2.Controls.Add(Me.txtProfilePath)
        Me.UltraExplorerBarContainerControl2.Controls.Add(Me.txtLoginScript)
        Me.UltraExplorerBarContainerControl2.Location = New System.Drawing.Point(28, 302)
        Me.UltraExplorerBarContainerControl2.Name = "UltraExplorerBarContainerControl2"
        Me.UltraExplorerBarContainerControl2.Size = New System.Drawing.Size(618, 0)
        Me.UltraExplorerBarContainerControl2.TabIndex = 1
        Me.UltraExplorerBarContainerControl2.Visible = False
        '
        'txtProfilePath
        '
        Me.txtProfilePath.BackColor = System.Drawing.Color.Transparent
        Me.txtProfilePath.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtProfilePath.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtProfilePath.Location = New System.Drawing.Point(0, 23)
        Me.txtProfilePath.Margin = New System.Windows.Forms.Padding(4)
        Me.txtProfilePath.Name = "txtProfilePath"
        Me.txtProfilePath.OptionName = "Profile Path"
        Me.txtProfilePath.OptionNameBackColor = System.Drawing.Color.Transparent
        Me.txtProfilePath.OptionValue = ""
        Me.txtProfilePath.OptionValueBackcolor = System.Drawing.Color.White
        Me.txtProfilePath.Padding = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.txtProfilePath.Size = New System.Drawing.Size(618, 27)
        Me.txtProfilePath.TabIndex = 1
        '
        'txtLoginScript
        '
        Me.txtLoginScript.BackColor = System.Drawing.Color.Transparent
        Me.txtLoginScript.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtLoginScript.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLoginScript.Location = New System.Drawing.Point(0, 0)
        Me.txtLoginScript.Margin = New System.Windows.Forms.Padding(4)
        Me.txtLoginScript.Name = "txtLoginScript"
        Me.txtLoginScript.OptionName = "Login Script"
        Me.txtLoginScript.OptionNameBackColor = System.Drawing.Color.Empty
        Me.txtLoginScript.OptionValue = ""
        Me.txtLoginScript.OptionValueBackcolor = System.Drawing.Color.Empty
        Me.txtLoginScript.Padding = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.txtLoginScript.Size = New System.Drawing.Size(618, 23)
        Me.txtLoginScript.TabIndex = 0
        '
        'UltraExplorerBarContainerControl7
        '
        Me.UltraExplorerBarContainerControl7.Controls.Add(Me.UltraGroupBox3)
        Me.UltraExplorerBarContainerControl7.Controls.Add(Me.grpMessageSizeLimit)
        Me.UltraExplorerBarContainerControl7.Controls.Add(Me.UltraLabel17)
        Me.UltraExplorerBarContainerControl7.Controls.Add(Me.grpStorageLimit)
        Me.UltraExplorerBarContainerControl7.Controls.Add(Me.grpReceipientLimits)
        Me.UltraExplorerBarContainerControl7.Controls.Add(Me.grpReceivingMessageSizeLimit)
        Me.UltraExplorerBarContainerControl7.Location = New System.Drawing.Point(30, -347)
        Me.UltraExplorerBarContainerControl7.Name = "UltraExplorerBarContainerControl7"
        Me.UltraExplorerBarContainerControl7.Padding = New System.Windows.Forms.Padding(2, 4, 2, 2)
        Me.UltraExplorerBarContainerControl7.Size = New System.Drawing.Size(618, 858)
        Me.UltraExplorerBarContainerControl7.TabIndex = 1
        '
        'UltraGroupBox3
        '
        Appearance61.BackColor = System.Drawing.Color.Transparent
        Appearance61.FontData.Name = "Segoe UI"
        Me.UltraGroupBox3.Appearance = Appearance61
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
        Appearance62.FontData.BoldAsString = "True"
        Appearance62.ForeColor = System.Drawing.Color.Black
        Me.UltraGroupBox3.HeaderAppearance = Appearance62
        Me.UltraGroupBox3.Location = New System.Drawing.Point(62, 357)
        Me.UltraGroupBox3.Name = "UltraGroupBox3"
        Me.UltraGroupBox3.Size = New System.Drawing.Size(496, 486)
        Me.UltraGroupBox3.TabIndex = 4
        Me.UltraGroupBox3.Text = "Exchange General Settings"
        Me.UltraGroupBox3.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'UltraLabel71
        '
        Appearance63.BackColor = System.Drawing.Color.Transparent
        Me.UltraLabel71.Appearance = Appearance63
        Me.UltraLabel71.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UltraLabel71.Location = New System.Drawing.Point(7, 313)
        Me.UltraLabel71.Name = "UltraLabel71"
        Me.UltraLabel71.Size = New System.Drawing.Size(430, 17)
        Me.UltraLabel71.TabIndex = 14
        Me.UltraLabel71.Text = "Set Exchange POP3 Access right"
        Me.UltraLabel71.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'optsPOP3
        '
        Me.optsPOP3.BackColor = System.Drawing.Color.Transparent
        Me.optsPOP3.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.optsPOP3.CheckedIndex = 1
        ValueListItem33.DataValue = 0
        ValueListItem33.DisplayText = "Dont change"
        ValueListItem34.DataValue = 1
        ValueListItem34.DisplayText = "Copy setting from source"
        ValueListItem35.DataValue = 2
        ValueListItem35.DisplayText = "Enable on target"
        ValueListItem36.DataValue = 3
        ValueListItem36.DisplayText = "Disable on target"
        Me.optsPOP3.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem33, ValueListItem34, ValueListItem35, ValueListItem36})
        Me.optsPOP3.Location = New System.Drawing.Point(28, 330)
        Me.optsPOP3.Name = "optsPOP3"
        Me.optsPOP3.Size = New System.Drawing.Size(443, 22)
        Me.optsPOP3.TabIndex = 15
        Me.optsPOP3.Text = "Copy setting from source"
        Me.optsPOP3.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'UltraLabel70
        '
        Appearance64.BackColor = System.Drawing.Color.Transparent
        Me.UltraLabel70.Appearance = Appearance64
        Me.UltraLabel70.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UltraLabel70.Location = New System.Drawing.Point(7, 270)
        Me.UltraLabel70.Name = "UltraLabel70"
        Me.UltraLabel70.Size = New System.Drawing.Size(430, 17)
        Me.UltraLabel70.TabIndex = 12
        Me.UltraLabel70.Text = "Set Exchange IMAP4 Access right"
        Me.UltraLabel70.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'optsIMAP4
        '
        Me.optsIMAP4.BackColor = System.Drawing.Color.Transparent
        Me.optsIMAP4.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.optsIMAP4.CheckedIndex = 1
        ValueListItem37.DataValue = 0
        ValueListItem37.DisplayText = "Dont change"
        ValueListItem38.DataValue = 1
        ValueListItem38.DisplayText = "Copy setting from source"
        ValueListItem39.DataValue = 2
        ValueListItem39.DisplayText = "Enable on target"
        ValueListItem40.DataValue = 3
        ValueListItem40.DisplayText = "Disable on target"
        Me.optsIMAP4.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem37, ValueListItem38, ValueListItem39, ValueListItem40})
        Me.optsIMAP4.Location = New System.Drawing.Point(26, 287)
        Me.optsIMAP4.Name = "optsIMAP4"
        Me.optsIMAP4.Size = New System.Drawing.Size(443, 22)
        Me.optsIMAP4.TabIndex = 13
        Me.optsIMAP4.Text = "Copy setting from source"
        Me.optsIMAP4.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'chkPreserveExistingPrimaryAddresses
        '
        Me.chkPreserveExistingPrimaryAddresses.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkPreserveExistingPrimaryAddresses.Location = New System.Drawing.Point(16, 399)
        Me.chkPreserveExistingPrimaryAddresses.Name = "chkPreserveExistingPrimaryAddresses"
        Me.chkPreserveExistingPrimaryAddresses.Size = New System.Drawing.Size(461, 80)
        Me.chkPreserveExistingPrimaryAddresses.TabIndex = 17
        Me.chkPreserveExistingPrimaryAddresses.Text = resources.GetString("chkPreserveExistingPrimaryAddresses.Text")
        Me.chkPreserveExistingPrimaryAddresses.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'UltraLabel35
        '
        Me.UltraLabel35.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Appearance65.BackColor = System.Drawing.Color.Transparent
        Me.UltraLabel35.Appearance = Appearance65
        Me.UltraLabel35.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UltraLabel35.Location = New System.Drawing.Point(9, 382)
        Me.UltraLabel35.Name = "UltraLabel35"
        Me.UltraLabel35.Size = New System.Drawing.Size(430, 20)
        Me.UltraLabel35.TabIndex = 16
        Me.UltraLabel35.Text = "Preserve Existing Primary Email Addresses on Target Mailbox"
        Me.UltraLabel35.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'UltraLabel66
        '
        Appearance66.BackColor = System.Drawing.Color.Transparent
        Me.UltraLabel66.Appearance = Appearance66
        Me.UltraLabel66.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UltraLabel66.Location = New System.Drawing.Point(7, 226)
        Me.UltraLabel66.Name = "UltraLabel66"
        Me.UltraLabel66.Size = New System.Drawing.Size(430, 17)
        Me.UltraLabel66.TabIndex = 10
        Me.UltraLabel66.Text = "Set Exchange ActiveSync Access right"
        Me.UltraLabel66.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'optsEAS
        '
        Me.optsEAS.BackColor = System.Drawing.Color.Transparent
        Me.optsEAS.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.optsEAS.CheckedIndex = 1
        ValueListItem41.DataValue = 0
        ValueListItem41.DisplayText = "Dont change"
        ValueListItem42.DataValue = 1
        ValueListItem42.DisplayText = "Copy setting from source"
        ValueListItem43.DataValue = 2
        ValueListItem43.DisplayText = "Enable on target"
        ValueListItem44.DataValue = 3
        ValueListItem44.DisplayText = "Disable on target"
        Me.optsEAS.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem41, ValueListItem42, ValueListItem43, ValueListItem44})
        Me.optsEAS.Location = New System.Drawing.Point(26, 243)
        Me.optsEAS.Name = "optsEAS"
        Me.optsEAS.Size = New System.Drawing.Size(443, 22)
        Me.optsEAS.TabIndex = 11
        Me.optsEAS.Text = "Copy setting from source"
        Me.optsEAS.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'UltraLabel65
        '
        Appearance67.BackColor = System.Drawing.Color.Transparent
        Me.UltraLabel65.Appearance = Appearance67
        Me.UltraLabel65.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UltraLabel65.Location = New System.Drawing.Point(7, 185)
        Me.UltraLabel65.Name = "UltraLabel65"
        Me.UltraLabel65.Size = New System.Drawing.Size(430, 17)
        Me.UltraLabel65.TabIndex = 8
        Me.UltraLabel65.Text = "Set Outlook Anywhere Access right"
        Me.UltraLabel65.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'optsOA
        '
        Me.optsOA.BackColor = System.Drawing.Color.Transparent
        Me.optsOA.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.optsOA.CheckedIndex = 1
        ValueListItem45.DataValue = 0
        ValueListItem45.DisplayText = "Dont change"
        ValueListItem46.DataValue = 1
        ValueListItem46.DisplayText = "Copy setting from source"
        ValueListItem47.DataValue = 2
        ValueListItem47.DisplayText = "Enable on target"
        ValueListItem48.DataValue = 3
        ValueListItem48.DisplayText = "Disable on target"
        Me.optsOA.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem45, ValueListItem46, ValueListItem47, ValueListItem48})
        Me.optsOA.Location = New System.Drawing.Point(26, 202)
        Me.optsOA.Name = "optsOA"
        Me.optsOA.Size = New System.Drawing.Size(443, 22)
        Me.optsOA.TabIndex = 9
        Me.optsOA.Text = "Copy setting from source"
        Me.optsOA.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'UltraLabel68
        '
        Appearance68.BackColor = System.Drawing.Color.Transparent
        Me.UltraLabel68.Appearance = Appearance68
        Me.UltraLabel68.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UltraLabel68.Location = New System.Drawing.Point(7, 143)
        Me.UltraLabel68.Name = "UltraLabel68"
        Me.UltraLabel68.Size = New System.Drawing.Size(430, 17)
        Me.UltraLabel68.TabIndex = 6
        Me.UltraLabel68.Text = "Set MAPI Access Right"
        Me.UltraLabel68.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'optsMAPIAccess
        '
        Me.optsMAPIAccess.BackColor = System.Drawing.Color.Transparent
        Me.optsMAPIAccess.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.optsMAPIAccess.CheckedIndex = 1
        ValueListItem49.DataValue = 0
        ValueListItem49.DisplayText = "Dont change"
        ValueListItem50.DataValue = 1
        ValueListItem50.DisplayText = "Copy setting from source"
        ValueListItem51.DataValue = 2
        ValueListItem51.DisplayText = "Enable on target"
        ValueListItem52.DataValue = 3
        ValueListItem52.DisplayText = "Disable on target"
        Me.optsMAPIAccess.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem49, ValueListItem50, ValueListItem51, ValueListItem52})
        Me.optsMAPIAccess.Location = New System.Drawing.Point(26, 160)
        Me.optsMAPIAccess.Name = "optsMAPIAccess"
        Me.optsMAPIAccess.Size = New System.Drawing.Size(443, 22)
        Me.optsMAPIAccess.TabIndex = 7
        Me.optsMAPIAccess.Text = "Copy setting from source"
        Me.optsMAPIAccess.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'UltraLabel37
        '
        Appearance69.BackColor = System.Drawing.Color.Transparent
        Me.UltraLabel37.Appearance = Appearance69
        Me.UltraLabel37.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UltraLabel37.Location = New System.Drawing.Point(7, 102)
        Me.UltraLabel37.Name = "UltraLabel37"
        Me.UltraLabel37.Size = New System.Drawing.Size(430, 17)
        Me.UltraLabel37.TabIndex = 4
        Me.UltraLabel37.Text = "Set Outlook web access right"
        Me.UltraLabel37.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'SetOutlookWebAccess
        '
        Me.SetOutlookWebAccess.BackColor = System.Drawing.Color.Transparent
        Me.SetOutlookWebAccess.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.SetOutlookWebAccess.CheckedIndex = 1
        ValueListItem53.DataValue = 0
        ValueListItem53.DisplayText = "Dont change"
        ValueListItem54.DataValue = 1
        ValueListItem54.DisplayText = "Copy setting from source"
        ValueListItem55.DataValue = 2
        ValueListItem55.DisplayText = "Enable on target"
        ValueListItem56.DataValue = 3
        ValueListItem56.DisplayText = "Disable on target"
        Me.SetOutlookWebAccess.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem53, ValueListItem54, ValueListItem55, ValueListItem56})
        Me.SetOutlookWebAccess.Location = New System.Drawing.Point(26, 119)
        Me.SetOutlookWebAccess.Name = "SetOutlookWebAccess"
        Me.SetOutlookWebAccess.Size = New System.Drawing.Size(443, 22)
        Me.SetOutlookWebAccess.TabIndex = 5
        Me.SetOutlookWebAccess.Text = "Copy setting from source"
        Me.SetOutlookWebAccess.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'UltraLabel33
        '
        Appearance70.BackColor = System.Drawing.Color.Transparent
        Me.UltraLabel33.Appearance = Appearance70
        Me.UltraLabel33.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UltraLabel33.Location = New System.Drawing.Point(7, 62)
        Me.UltraLabel33.Name = "UltraLabel33"
        Me.UltraLabel33.Size = New System.Drawing.Size(430, 18)
        Me.UltraLabel33.TabIndex = 2
        Me.UltraLabel33.Text = "Set downgrade high priority mail bound for X400"
        Me.UltraLabel33.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'DownGradeX400
        '
        Me.DownGradeX400.BackColor = System.Drawing.Color.Transparent
        Me.DownGradeX400.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.DownGradeX400.CheckedIndex = 0
        ValueListItem57.DataValue = 0
        ValueListItem57.DisplayText = "Dont change"
        ValueListItem58.DataValue = 1
        ValueListItem58.DisplayText = "Copy setting from source"
        ValueListItem59.DataValue = 2
        ValueListItem59.DisplayText = "Enable on target"
        ValueListItem60.DataValue = 3
        ValueListItem60.DisplayText = "Disable on target"
        Me.DownGradeX400.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem57, ValueListItem58, ValueListItem59, ValueListItem60})
        Me.DownGradeX400.Location = New System.Drawing.Point(26, 80)
        Me.DownGradeX400.Name = "DownGradeX400"
        Me.DownGradeX400.Size = New System.Drawing.Size(444, 19)
        Me.DownGradeX400.TabIndex = 3
        Me.DownGradeX400.Text = "Dont change"
        Me.DownGradeX400.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'UltraLabel29
        '
        Appearance71.BackColor = System.Drawing.Color.Transparent
        Me.UltraLabel29.Appearance = Appearance71
        Me.UltraLabel29.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UltraLabel29.Location = New System.Drawing.Point(7, 22)
        Me.UltraLabel29.Name = "UltraLabel29"
        Me.UltraLabel29.Size = New System.Drawing.Size(430, 16)
        Me.UltraLabel29.TabIndex = 0
        Me.UltraLabel29.Text = "Set hide from address book"
        Me.UltraLabel29.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'HideFromAddressBook
        '
        Me.HideFromAddressBook.BackColor = System.Drawing.Color.Transparent
        Me.HideFromAddressBook.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.HideFromAddressBook.CheckedIndex = 1
        ValueListItem61.DataValue = 0
        ValueListItem61.DisplayText = "Dont change"
        ValueListItem62.DataValue = 1
        ValueListItem62.DisplayText = "Copy setting from source"
        ValueListItem63.DataValue = 2
        ValueListItem63.DisplayText = "Enable on target"
        ValueListItem64.DataValue = 3
        ValueListItem64.DisplayText = "Disable on target"
        Me.HideFromAddressBook.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem61, ValueListItem62, ValueListItem63, ValueListItem64})
        Me.HideFromAddressBook.Location = New System.Drawing.Point(26, 38)
        Me.HideFromAddressBook.Name = "HideFromAddressBook"
        Me.HideFromAddressBook.Size = New System.Drawing.Size(444, 22)
        Me.HideFromAddressBook.TabIndex = 1
        Me.HideFromAddressBook.Text = "Copy setting from source"
        Me.HideFromAddressBook.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'grpMessageSizeLimit
        '
        Appearance72.BackColor = System.Drawing.Color.Transparent
        Appearance72.FontData.Name = "Segoe UI"
        Me.grpMessageSizeLimit.Appearance = Appearance72
        Me.grpMessageSizeLimit.Controls.Add(Me.txtMessageSizeLimit)
        Me.grpMessageSizeLimit.Controls.Add(Me.SendingMessageSizeLimitOption)
        Appearance73.FontData.BoldAsString = "True"
        Appearance73.ForeColor = System.Drawing.Color.Black
        Me.grpMessageSizeLimit.HeaderAppearance = Appearance73
        Me.grpMessageSizeLimit.Location = New System.Drawing.Point(62, 7)
        Me.grpMessageSizeLimit.Name = "grpMessageSizeLimit"
        Me.grpMessageSizeLimit.Size = New System.Drawing.Size(497, 53)
        Me.grpMessageSizeLimit.TabIndex = 0
        Me.grpMessageSizeLimit.Text = "Sending message size limit"
        Me.grpMessageSizeLimit.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'txtMessageSizeLimit
        '
        Me.txtMessageSizeLimit.Location = New System.Drawing.Point(376, 22)
        Me.txtMessageSizeLimit.MinValue = 0
        Me.txtMessageSizeLimit.Name = "txtMessageSizeLimit"
        Me.txtMessageSizeLimit.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.txtMessageSizeLimit.ReadOnly = True
        Me.txtMessageSizeLimit.Size = New System.Drawing.Size(102, 21)
        Me.txtMessageSizeLimit.TabIndex = 1
        '
        'SendingMessageSizeLimitOption
        '
        Me.SendingMessageSizeLimitOption.BackColor = System.Drawing.Color.Transparent
        Me.SendingMessageSizeLimitOption.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.SendingMessageSizeLimitOption.CheckedIndex = 1
        ValueListItem65.DataValue = 0
        ValueListItem65.DisplayText = "Copy from source"
        ValueListItem66.DataValue = 1
        ValueListItem66.DisplayText = "Use Exchange default"
        ValueListItem67.DataValue = 2
        ValueListItem67.DisplayText = "Specify value Max KB"
        Me.SendingMessageSizeLimitOption.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem65, ValueListItem66, ValueListItem67})
        Me.SendingMessageSizeLimitOption.Location = New System.Drawing.Point(7, 23)
        Me.SendingMessageSizeLimitOption.Name = "SendingMessageSizeLimitOption"
        Me.SendingMessageSizeLimitOption.Size = New System.Drawing.Size(363, 20)
        Me.SendingMessageSizeLimitOption.TabIndex = 0
        Me.SendingMessageSizeLimitOption.Text = "Use Exchange default"
        Me.SendingMessageSizeLimitOption.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'UltraLabel17
        '
        Appearance74.BackColor = System.Drawing.Color.White
        Appearance74.FontData.Name = "Segoe UI"
        Me.UltraLabel17.Appearance = Appearance74
        Me.UltraLabel17.Location = New System.Drawing.Point(79, 472)
        Me.UltraLabel17.Name = "UltraLabel17"
        Me.UltraLabel17.Size = New System.Drawing.Size(422, 0)
        Me.UltraLabel17.TabIndex = 5
        '
        'grpStorageLimit
        '
        Appearance75.BackColor = System.Drawing.Color.Transparent
        Appearance75.FontData.Name = "Segoe UI"
        Me.grpStorageLimit.Appearance = Appearance75
        Me.grpStorageLimit.Controls.Add(Me.ExchangeStorageLimits)
        Me.grpStorageLimit.Controls.Add(Me.txtProhibitSendAtKB)
        Me.grpStorageLimit.Controls.Add(Me.txtIssueWarningAtKB)
        Me.grpStorageLimit.Controls.Add(Me.chkProhibitSendnRreceiveAtKB)
        Me.grpStorageLimit.Controls.Add(Me.chkProhibitSendAtKB)
        Me.grpStorageLimit.Controls.Add(Me.chkIssueWarningatKB)
        Me.grpStorageLimit.Controls.Add(Me.txtProhibitSendnRreceiveAtKB)
        Appearance76.FontData.BoldAsString = "True"
        Appearance76.ForeColor = System.Drawing.Color.Black
        Me.grpStorageLimit.HeaderAppearance = Appearance76
        Me.grpStorageLimit.Location = New System.Drawing.Point(62, 226)
        Me.grpStorageLimit.Name = "grpStorageLimit"
        Me.grpStorageLimit.Size = New System.Drawing.Size(497, 118)
        Me.grpStorageLimit.TabIndex = 3
        Me.grpStorageLimit.Text = "Storage limits"
        Me.grpStorageLimit.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'ExchangeStorageLimits
        '
        Me.ExchangeStorageLimits.BackColor = System.Drawing.Color.Transparent
        Me.ExchangeStorageLimits.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.ExchangeStorageLimits.CheckedIndex = 1
        ValueListItem68.DataValue = 0
        ValueListItem68.DisplayText = "Copy from source"
        ValueListItem69.DataValue = 1
        ValueListItem69.DisplayText = "Use Exchange default"
        ValueListItem70.DataValue = 2
        ValueListItem70.DisplayText = "Specify values"
        Me.ExchangeStorageLimits.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem68, ValueListItem69, ValueListItem70})
        Me.ExchangeStorageLimits.Location = New System.Drawing.Point(7, 22)
        Me.ExchangeStorageLimits.Name = "ExchangeStorageLimits"
        Me.ExchangeStorageLimits.Size = New System.Drawing.Size(363, 20)
        Me.ExchangeStorageLimits.TabIndex = 0
        Me.ExchangeStorageLimits.Text = "Use Exchange default"
        Me.ExchangeStorageLimits.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'txtProhibitSendAtKB
        '
        Me.txtProhibitSendAtKB.Location = New System.Drawing.Point(378, 62)
        Me.txtProhibitSendAtKB.MinValue = 0
        Me.txtProhibitSendAtKB.Name = "txtProhibitSendAtKB"
        Me.txtProhibitSendAtKB.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.txtProhibitSendAtKB.ReadOnly = True
        Me.txtProhibitSendAtKB.Size = New System.Drawing.Size(100, 21)
        Me.txtProhibitSendAtKB.TabIndex = 4
        '
        'txtIssueWarningAtKB
        '
        Me.txtIssueWarningAtKB.Location = New System.Drawing.Point(378, 42)
        Me.txtIssueWarningAtKB.MinValue = 0
        Me.txtIssueWarningAtKB.Name = "txtIssueWarningAtKB"
        Me.txtIssueWarningAtKB.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.txtIssueWarningAtKB.ReadOnly = True
        Me.txtIssueWarningAtKB.Size = New System.Drawing.Size(100, 21)
        Me.txtIssueWarningAtKB.TabIndex = 2
        '
        'chkProhibitSendnRreceiveAtKB
        '
        Appearance77.BackColor = System.Drawing.Color.Transparent
        Appearance77.BackGradientAlignment = CType(3, Infragistics.Win.GradientAlignment)
        Appearance77.BackGradientStyle = CType(5, Infragistics.Win.GradientStyle)
        Me.chkProhibitSendnRreceiveAtKB.Appearance = Appearance77
        Me.chkProhibitSendnRreceiveAtKB.BackColor = System.Drawing.Color.Transparent
        Me.chkProhibitSendnRreceiveAtKB.BackColorInternal = System.Drawing.Color.Transparent
        Me.chkProhibitSendnRreceiveAtKB.Enabled = False
        Me.chkProhibitSendnRreceiveAtKB.Location = New System.Drawing.Point(203, 84)
        Me.chkProhibitSendnRreceiveAtKB.Name = "chkProhibitSendnRreceiveAtKB"
        Me.chkProhibitSendnRreceiveAtKB.Size = New System.Drawing.Size(169, 18)
        Me.chkProhibitSendnRreceiveAtKB.TabIndex = 5
        Me.chkProhibitSendnRreceiveAtKB.Text = "Prohibit send & receive at KB"
        Me.chkProhibitSendnRreceiveAtKB.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'chkProhibitSendAtKB
        '
        Appearance78.BackColor = System.Drawing.Color.Transparent
        Appearance78.BackGradientAlignment = CType(3, Infragistics.Win.GradientAlignment)
        Appearance78.BackGradientStyle = CType(5, Infragistics.Win.GradientStyle)
        Me.chkProhibitSendAtKB.Appearance = Appearance78
        Me.chkProhibitSendAtKB.BackColor = System.Drawing.Color.Transparent
        Me.chkProhibitSendAtKB.BackColorInternal = System.Drawing.Color.Transparent
        Me.chkProhibitSendAtKB.Enabled = False
        Me.chkProhibitSendAtKB.Location = New System.Drawing.Point(203, 65)
        Me.chkProhibitSendAtKB.Name = "chkProhibitSendAtKB"
        Me.chkProhibitSendAtKB.Size = New System.Drawing.Size(169, 17)
        Me.chkProhibitSendAtKB.TabIndex = 3
        Me.chkProhibitSendAtKB.Text = "Prohibit send at KB"
        Me.chkProhibitSendAtKB.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'chkIssueWarningatKB
        '
        Appearance79.BackColor = System.Drawing.Color.Transparent
        Appearance79.BackGradientAlignment = CType(3, Infragistics.Win.GradientAlignment)
        Appearance79.BackGradientStyle = CType(5, Infragistics.Win.GradientStyle)
        Me.chkIssueWarningatKB.Appearance = Appearance79
        Me.chkIssueWarningatKB.BackColor = System.Drawing.Color.Transparent
        Me.chkIssueWarningatKB.BackColorInternal = System.Drawing.Color.Transparent
        Me.chkIssueWarningatKB.Enabled = False
        Me.chkIssueWarningatKB.Location = New System.Drawing.Point(203, 43)
        Me.chkIssueWarningatKB.Name = "chkIssueWarningatKB"
        Me.chkIssueWarningatKB.Size = New System.Drawing.Size(169, 18)
        Me.chkIssueWarningatKB.TabIndex = 1
        Me.chkIssueWarningatKB.Text = "Issue warning at KB"
        Me.chkIssueWarningatKB.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'txtProhibitSendnRreceiveAtKB
        '
        Me.txtProhibitSendnRreceiveAtKB.Location = New System.Drawing.Point(378, 82)
        Me.txtProhibitSendnRreceiveAtKB.MinValue = 0
    End Sub

End Class
