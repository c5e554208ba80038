Partial Class FormMigrationLight
	Inherits System.Windows.Forms.Form

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponentPart2()
        Dim AppearanceX9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim AppearanceX7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim AppearanceX8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim AppearanceX10 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim btnScannerAppearance As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraButton24ButtonAppearance As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraButton24PressedAppearance As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraLabel2Appearance As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraButton3Appearance21 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraButton3HotTrackAppearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim AppearanceX12 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraButton9ButtonAppearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraButton9HotTrackAppearance19 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraCheckEditor1Appearance21 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraButton14ButtonAppearance21 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraButton14HotTrackAppearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraButton14PressedAppearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraCheckEditor84Appearance As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraButton19ButtonAppearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraButton10ButtonAppearance As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim AppearanceX17 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim AppearanceX18 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraButton19HotTrackAppearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraCheckEditor85Appearance As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraCheckEditor83Appearance As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraButton21ButtonAppearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraButton21HotTrackAppearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraButton4HotTrackAppearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMigrationLight))
        '
        'txtprebatchscriptEngine
        '
        Me.txtprebatchscriptEngine.OptionValueBackcolor = System.Drawing.Color.Empty
        Me.txtprebatchscriptEngine.Padding = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.txtprebatchscriptEngine, New String() {"OptionValue"})
        Me.txtprebatchscriptEngine.Size = New System.Drawing.Size(449, 29)
        Me.txtprebatchscriptEngine.TabIndex = 4
        '
        'txtprebatchscriptScriptFile
        '
        Me.txtprebatchscriptScriptFile.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.txtprebatchscriptScriptFile.BackColor = System.Drawing.Color.Transparent
        Me.ConfigSettingsManager1.SetControlGroup(Me.txtprebatchscriptScriptFile, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.txtprebatchscriptScriptFile, True)
        Me.txtprebatchscriptScriptFile.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.txtprebatchscriptScriptFile, "")
        Me.txtprebatchscriptScriptFile.Location = New System.Drawing.Point(82, 106)
        Me.txtprebatchscriptScriptFile.Margin = New System.Windows.Forms.Padding(4)
        Me.txtprebatchscriptScriptFile.Name = "txtprebatchscriptScriptFile"
        Me.txtprebatchscriptScriptFile.OptionName = "Script file"
        Me.txtprebatchscriptScriptFile.OptionNameBackColor = System.Drawing.Color.Empty
        Me.txtprebatchscriptScriptFile.OptionValue = ""
        Me.txtprebatchscriptScriptFile.OptionValueBackcolor = System.Drawing.Color.Empty
        Me.txtprebatchscriptScriptFile.Padding = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.txtprebatchscriptScriptFile, New String() {"OptionValue"})
        Me.txtprebatchscriptScriptFile.Size = New System.Drawing.Size(515, 25)
        Me.txtprebatchscriptScriptFile.TabIndex = 3
        '
        'chkrunprebatchscript
        '
        AppearanceX9.FontData.Name = "Segoe UI"
        Me.chkrunprebatchscript.Appearance = AppearanceX9
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkrunprebatchscript, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkrunprebatchscript, True)
        Me.ConfigSettingsManager1.SetKey(Me.chkrunprebatchscript, "checked")
        Me.chkrunprebatchscript.Location = New System.Drawing.Point(6, 65)
        Me.chkrunprebatchscript.Name = "chkrunprebatchscript"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkrunprebatchscript, New String() {"checked"})
        Me.chkrunprebatchscript.Size = New System.Drawing.Size(247, 17)
        Me.chkrunprebatchscript.TabIndex = 1
        Me.chkrunprebatchscript.Text = "Run Pre-batch script"
        Me.chkrunprebatchscript.TextRenderingMode = Infragistics.Win.TextRenderingMode.GdiPlus
        '
        'UltraTabPageControl23
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraTabPageControl23, "")
        Me.UltraTabPageControl23.Controls.Add(Me.UltraGroupBox19)
        Me.ConfigSettingsManager1.SetKey(Me.UltraTabPageControl23, "")
        Me.UltraTabPageControl23.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl23.Name = "UltraTabPageControl23"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraTabPageControl23, Nothing)
        Me.UltraTabPageControl23.Size = New System.Drawing.Size(671, 303)
        '
        'UltraGroupBox19
        '
        Me.UltraGroupBox19.BorderStyle = Infragistics.Win.Misc.GroupBoxBorderStyle.Rectangle
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraGroupBox19, "")
        Me.UltraGroupBox19.Controls.Add(Me.PictureBox3)
        Me.UltraGroupBox19.Controls.Add(Me.lblClearPreMailboxScriptValues)
        Me.UltraGroupBox19.Controls.Add(Me.Label10)
        Me.UltraGroupBox19.Controls.Add(Me.butPreShowParameters)
        Me.UltraGroupBox19.Controls.Add(Me.UltraLabel80)
        Me.UltraGroupBox19.Controls.Add(Me.butPreScriptBrowseFile)
        Me.UltraGroupBox19.Controls.Add(Me.chkWaitForPreScripting)
        Me.UltraGroupBox19.Controls.Add(Me.txtPreScriptParameters)
        Me.UltraGroupBox19.Controls.Add(Me.txtPreScriptEngine)
        Me.UltraGroupBox19.Controls.Add(Me.txtPreScriptFile)
        Me.UltraGroupBox19.Controls.Add(Me.chkRunPreScript)
        Me.UltraGroupBox19.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ConfigSettingsManager1.SetKey(Me.UltraGroupBox19, "")
        Me.UltraGroupBox19.Location = New System.Drawing.Point(0, 0)
        Me.UltraGroupBox19.Name = "UltraGroupBox19"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraGroupBox19, Nothing)
        Me.UltraGroupBox19.Size = New System.Drawing.Size(671, 303)
        Me.UltraGroupBox19.TabIndex = 0
        '
        'PictureBox3
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.PictureBox3, "")
        Me.PictureBox3.Image = Global.UI.My.Resources.Resources.shell_script_icone_8854_96_1_
        Me.ConfigSettingsManager1.SetKey(Me.PictureBox3, "")
        Me.PictureBox3.Location = New System.Drawing.Point(9, 118)
        Me.PictureBox3.Name = "PictureBox3"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.PictureBox3, Nothing)
        Me.PictureBox3.Size = New System.Drawing.Size(56, 48)
        Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox3.TabIndex = 23
        Me.PictureBox3.TabStop = False
        '
        'lblClearPreMailboxScriptValues
        '
        Me.lblClearPreMailboxScriptValues.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblClearPreMailboxScriptValues.AutoSize = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblClearPreMailboxScriptValues, "")
        Me.ConfigSettingsManager1.SetKey(Me.lblClearPreMailboxScriptValues, "")
        Me.lblClearPreMailboxScriptValues.Location = New System.Drawing.Point(161, 223)
        Me.lblClearPreMailboxScriptValues.Name = "lblClearPreMailboxScriptValues"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblClearPreMailboxScriptValues, Nothing)
        Me.lblClearPreMailboxScriptValues.Size = New System.Drawing.Size(45, 13)
        Me.lblClearPreMailboxScriptValues.TabIndex = 8
        Me.lblClearPreMailboxScriptValues.TabStop = True
        Me.lblClearPreMailboxScriptValues.Text = "Clear all"
        '
        'Label10
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.Label10, "")
        Me.ConfigSettingsManager1.SetKey(Me.Label10, "")
        Me.Label10.Location = New System.Drawing.Point(6, 13)
        Me.Label10.Name = "Label10"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.Label10, Nothing)
        Me.Label10.Size = New System.Drawing.Size(659, 49)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = resources.GetString("Label10.Text")
        '
        'butPreShowParameters
        '
        Me.butPreShowParameters.Anchor = System.Windows.Forms.AnchorStyles.None
        AppearanceX7.AlphaLevel = CType(56, Short)
        AppearanceX7.BorderColor = System.Drawing.Color.RoyalBlue
        AppearanceX7.FontData.BoldAsString = "False"
        AppearanceX7.FontData.Name = "Segoe UI"
        AppearanceX7.FontData.UnderlineAsString = "True"
        AppearanceX7.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        AppearanceX7.Image = Global.UI.My.Resources.Resources.expandallicon
        AppearanceX7.ImageAlpha = Infragistics.Win.Alpha.Opaque
        AppearanceX7.ImageHAlign = Infragistics.Win.HAlign.Right
        AppearanceX7.ImageVAlign = Infragistics.Win.VAlign.Middle
        AppearanceX7.TextHAlignAsString = "Center"
        AppearanceX7.ThemedElementAlpha = Infragistics.Win.Alpha.Opaque
        Me.butPreShowParameters.Appearance = AppearanceX7
        Me.butPreShowParameters.ButtonStyle = Infragistics.Win.UIElementButtonStyle.FlatBorderless
        Me.ConfigSettingsManager1.SetControlGroup(Me.butPreShowParameters, "")
        Me.butPreShowParameters.Enabled = False
        AppearanceX8.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        AppearanceX8.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        AppearanceX8.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butPreShowParameters.HotTrackAppearance = AppearanceX8
        Me.ConfigSettingsManager1.SetKey(Me.butPreShowParameters, "")
        Me.butPreShowParameters.Location = New System.Drawing.Point(474, 223)
        Me.butPreShowParameters.Name = "butPreShowParameters"
        AppearanceX10.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        AppearanceX10.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        AppearanceX10.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butPreShowParameters.PressedAppearance = AppearanceX10
        Me.ConfigSettingsManager1.SetPropertyNames(Me.butPreShowParameters, Nothing)
        Me.butPreShowParameters.ShowFocusRect = False
        Me.butPreShowParameters.ShowOutline = False
        Me.butPreShowParameters.Size = New System.Drawing.Size(123, 20)
        Me.butPreShowParameters.TabIndex = 9
        Me.butPreShowParameters.Text = "&Show Parameters"
        Me.butPreShowParameters.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.butPreShowParameters.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'UltraLabel80
        '
        btnScannerAppearance.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        btnScannerAppearance.FontData.Name = "Segoe UI"
        btnScannerAppearance.Image = Global.UI.My.Resources.Resources.Alert_note
        btnScannerAppearance.ImageVAlign = Infragistics.Win.VAlign.Top
        Me.UltraLabel80.Appearance = btnScannerAppearance
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel80, "")
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel80, "")
        Me.UltraLabel80.Location = New System.Drawing.Point(315, 66)
        Me.UltraLabel80.Name = "UltraLabel80"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel80, Nothing)
        Me.UltraLabel80.Size = New System.Drawing.Size(350, 16)
        Me.UltraLabel80.TabIndex = 2
        Me.UltraLabel80.Text = "This script will execute before each Exchange mailbox is migrated."
        Me.UltraLabel80.TextRenderingMode = Infragistics.Win.TextRenderingMode.GdiPlus
        '
        'butPreScriptBrowseFile
        '
        Me.butPreScriptBrowseFile.Anchor = System.Windows.Forms.AnchorStyles.None
        UltraButton24ButtonAppearance.AlphaLevel = CType(56, Short)
        UltraButton24ButtonAppearance.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        UltraButton24ButtonAppearance.BorderColor = System.Drawing.Color.RoyalBlue
        UltraButton24ButtonAppearance.FontData.BoldAsString = "False"
        UltraButton24ButtonAppearance.FontData.Name = "Segoe UI"
        UltraButton24ButtonAppearance.FontData.UnderlineAsString = "True"
        UltraButton24ButtonAppearance.ForeColor = System.Drawing.Color.Black
        UltraButton24ButtonAppearance.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        UltraButton24ButtonAppearance.Image = Global.UI.My.Resources.Resources.expandallicon
        UltraButton24ButtonAppearance.ImageAlpha = Infragistics.Win.Alpha.Opaque
        UltraButton24ButtonAppearance.ImageHAlign = Infragistics.Win.HAlign.Right
        UltraButton24ButtonAppearance.ImageVAlign = Infragistics.Win.VAlign.Middle
        UltraButton24ButtonAppearance.TextHAlignAsString = "Center"
        Me.butPreScriptBrowseFile.Appearance = UltraButton24ButtonAppearance
        Me.butPreScriptBrowseFile.ButtonStyle = Infragistics.Win.UIElementButtonStyle.FlatBorderless
        Me.ConfigSettingsManager1.SetControlGroup(Me.butPreScriptBrowseFile, "")
        UltraButton24PressedAppearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        UltraButton24PressedAppearance.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        UltraButton24PressedAppearance.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butPreScriptBrowseFile.HotTrackAppearance = UltraButton24PressedAppearance
        Me.ConfigSettingsManager1.SetKey(Me.butPreScriptBrowseFile, "")
        Me.butPreScriptBrowseFile.Location = New System.Drawing.Point(522, 136)
        Me.butPreScriptBrowseFile.Name = "butPreScriptBrowseFile"
        UltraLabel2Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        UltraLabel2Appearance.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        UltraLabel2Appearance.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butPreScriptBrowseFile.PressedAppearance = UltraLabel2Appearance
        Me.ConfigSettingsManager1.SetPropertyNames(Me.butPreScriptBrowseFile, Nothing)
        Me.butPreScriptBrowseFile.ShowFocusRect = False
        Me.butPreScriptBrowseFile.ShowOutline = False
        Me.butPreScriptBrowseFile.Size = New System.Drawing.Size(68, 24)
        Me.butPreScriptBrowseFile.TabIndex = 6
        Me.butPreScriptBrowseFile.Text = "&Browse"
        Me.butPreScriptBrowseFile.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.butPreScriptBrowseFile.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'chkWaitForPreScripting
        '
        UltraButton3Appearance21.FontData.Name = "Segoe UI"
        Me.chkWaitForPreScripting.Appearance = UltraButton3Appearance21
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkWaitForPreScripting, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkWaitForPreScripting, True)
        Me.ConfigSettingsManager1.SetKey(Me.chkWaitForPreScripting, "")
        Me.chkWaitForPreScripting.Location = New System.Drawing.Point(24, 88)
        Me.chkWaitForPreScripting.Name = "chkWaitForPreScripting"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkWaitForPreScripting, New String() {"checked"})
        Me.chkWaitForPreScripting.Size = New System.Drawing.Size(274, 18)
        Me.chkWaitForPreScripting.TabIndex = 3
        Me.chkWaitForPreScripting.Text = "Wait for script to execute before continuing"
        Me.chkWaitForPreScripting.TextRenderingMode = Infragistics.Win.TextRenderingMode.GdiPlus
        '
        'txtPreScriptParameters
        '
        Me.txtPreScriptParameters.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.txtPreScriptParameters.BackColor = System.Drawing.Color.Transparent
        Me.ConfigSettingsManager1.SetControlGroup(Me.txtPreScriptParameters, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.txtPreScriptParameters, True)
        Me.txtPreScriptParameters.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.txtPreScriptParameters, "")
        Me.txtPreScriptParameters.Location = New System.Drawing.Point(40, 188)
        Me.txtPreScriptParameters.Margin = New System.Windows.Forms.Padding(4)
        Me.txtPreScriptParameters.Name = "txtPreScriptParameters"
        Me.txtPreScriptParameters.OptionName = "Script parameters"
        Me.txtPreScriptParameters.OptionNameBackColor = System.Drawing.Color.Empty
        Me.txtPreScriptParameters.OptionValue = ""
        Me.txtPreScriptParameters.OptionValueBackcolor = System.Drawing.Color.Empty
        Me.txtPreScriptParameters.Padding = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.txtPreScriptParameters, New String() {"OptionValue"})
        Me.txtPreScriptParameters.Size = New System.Drawing.Size(559, 28)
        Me.txtPreScriptParameters.TabIndex = 7
        '
        'txtPreScriptEngine
        '
        Me.txtPreScriptEngine.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.txtPreScriptEngine.BackColor = System.Drawing.Color.Transparent
        Me.ConfigSettingsManager1.SetControlGroup(Me.txtPreScriptEngine, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.txtPreScriptEngine, True)
        Me.txtPreScriptEngine.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.txtPreScriptEngine, "")
        Me.txtPreScriptEngine.Location = New System.Drawing.Point(67, 133)
        Me.txtPreScriptEngine.Margin = New System.Windows.Forms.Padding(4)
        Me.txtPreScriptEngine.Name = "txtPreScriptEngine"
        Me.txtPreScriptEngine.OptionName = "Script engine"
        Me.txtPreScriptEngine.OptionNameBackColor = System.Drawing.Color.Empty
        Me.txtPreScriptEngine.OptionValue = ""
        Me.txtPreScriptEngine.OptionValueBackcolor = System.Drawing.Color.Empty
        Me.txtPreScriptEngine.Padding = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.txtPreScriptEngine, New String() {"OptionValue"})
        Me.txtPreScriptEngine.Size = New System.Drawing.Size(449, 29)
        Me.txtPreScriptEngine.TabIndex = 5
        '
        'txtPreScriptFile
        '
        Me.txtPreScriptFile.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.txtPreScriptFile.BackColor = System.Drawing.Color.Transparent
        Me.ConfigSettingsManager1.SetControlGroup(Me.txtPreScriptFile, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.txtPreScriptFile, True)
        Me.txtPreScriptFile.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.txtPreScriptFile, "")
        Me.txtPreScriptFile.Location = New System.Drawing.Point(81, 106)
        Me.txtPreScriptFile.Margin = New System.Windows.Forms.Padding(4)
        Me.txtPreScriptFile.Name = "txtPreScriptFile"
        Me.txtPreScriptFile.OptionName = "Script file"
        Me.txtPreScriptFile.OptionNameBackColor = System.Drawing.Color.Empty
        Me.txtPreScriptFile.OptionValue = ""
        Me.txtPreScriptFile.OptionValueBackcolor = System.Drawing.Color.Empty
        Me.txtPreScriptFile.Padding = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.txtPreScriptFile, New String() {"OptionValue"})
        Me.txtPreScriptFile.Size = New System.Drawing.Size(515, 25)
        Me.txtPreScriptFile.TabIndex = 4
        '
        'chkRunPreScript
        '
        UltraButton3HotTrackAppearance2.FontData.Name = "Segoe UI"
        Me.chkRunPreScript.Appearance = UltraButton3HotTrackAppearance2
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkRunPreScript, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkRunPreScript, True)
        Me.ConfigSettingsManager1.SetKey(Me.chkRunPreScript, "")
        Me.chkRunPreScript.Location = New System.Drawing.Point(6, 65)
        Me.chkRunPreScript.Name = "chkRunPreScript"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkRunPreScript, New String() {"checked"})
        Me.chkRunPreScript.Size = New System.Drawing.Size(247, 17)
        Me.chkRunPreScript.TabIndex = 1
        Me.chkRunPreScript.Text = "Run Pre-mailbox script"
        Me.chkRunPreScript.TextRenderingMode = Infragistics.Win.TextRenderingMode.GdiPlus
        '
        'UltraTabPageControl24
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraTabPageControl24, "")
        Me.UltraTabPageControl24.Controls.Add(Me.UltraGroupBox20)
        Me.ConfigSettingsManager1.SetKey(Me.UltraTabPageControl24, "")
        Me.UltraTabPageControl24.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl24.Name = "UltraTabPageControl24"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraTabPageControl24, Nothing)
        Me.UltraTabPageControl24.Size = New System.Drawing.Size(671, 303)
        '
        'UltraGroupBox20
        '
        Me.UltraGroupBox20.BorderStyle = Infragistics.Win.Misc.GroupBoxBorderStyle.Rectangle
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraGroupBox20, "")
        Me.UltraGroupBox20.Controls.Add(Me.PictureBox4)
        Me.UltraGroupBox20.Controls.Add(Me.lblClearPostMailboxScriptValues)
        Me.UltraGroupBox20.Controls.Add(Me.Label9)
        Me.UltraGroupBox20.Controls.Add(Me.butPostShowParameters)
        Me.UltraGroupBox20.Controls.Add(Me.UltraLabel81)
        Me.UltraGroupBox20.Controls.Add(Me.butBrowsePostScriptFile)
        Me.UltraGroupBox20.Controls.Add(Me.chkWaitforPostScript)
        Me.UltraGroupBox20.Controls.Add(Me.txtPostScriptParameters)
        Me.UltraGroupBox20.Controls.Add(Me.txtPostScriptEngine)
        Me.UltraGroupBox20.Controls.Add(Me.txtPostScriptFile)
        Me.UltraGroupBox20.Controls.Add(Me.chkRunPostScript)
        Me.UltraGroupBox20.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ConfigSettingsManager1.SetKey(Me.UltraGroupBox20, "")
        Me.UltraGroupBox20.Location = New System.Drawing.Point(0, 0)
        Me.UltraGroupBox20.Name = "UltraGroupBox20"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraGroupBox20, Nothing)
        Me.UltraGroupBox20.Size = New System.Drawing.Size(671, 303)
        Me.UltraGroupBox20.TabIndex = 0
        '
        'PictureBox4
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.PictureBox4, "")
        Me.PictureBox4.Image = Global.UI.My.Resources.Resources.shell_script_icone_8854_96_1_
        Me.ConfigSettingsManager1.SetKey(Me.PictureBox4, "")
        Me.PictureBox4.Location = New System.Drawing.Point(9, 118)
        Me.PictureBox4.Name = "PictureBox4"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.PictureBox4, Nothing)
        Me.PictureBox4.Size = New System.Drawing.Size(56, 48)
        Me.PictureBox4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox4.TabIndex = 23
        Me.PictureBox4.TabStop = False
        '
        'lblClearPostMailboxScriptValues
        '
        Me.lblClearPostMailboxScriptValues.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblClearPostMailboxScriptValues.AutoSize = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblClearPostMailboxScriptValues, "")
        Me.ConfigSettingsManager1.SetKey(Me.lblClearPostMailboxScriptValues, "")
        Me.lblClearPostMailboxScriptValues.Location = New System.Drawing.Point(161, 223)
        Me.lblClearPostMailboxScriptValues.Name = "lblClearPostMailboxScriptValues"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblClearPostMailboxScriptValues, Nothing)
        Me.lblClearPostMailboxScriptValues.Size = New System.Drawing.Size(45, 13)
        Me.lblClearPostMailboxScriptValues.TabIndex = 8
        Me.lblClearPostMailboxScriptValues.TabStop = True
        Me.lblClearPostMailboxScriptValues.Text = "Clear all"
        '
        'Label9
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.Label9, "")
        Me.ConfigSettingsManager1.SetKey(Me.Label9, "")
        Me.Label9.Location = New System.Drawing.Point(6, 13)
        Me.Label9.Name = "Label9"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.Label9, Nothing)
        Me.Label9.Size = New System.Drawing.Size(659, 49)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = resources.GetString("Label9.Text")
        '
        'butPostShowParameters
        '
        Me.butPostShowParameters.Anchor = System.Windows.Forms.AnchorStyles.None
        AppearanceX12.AlphaLevel = CType(56, Short)
        AppearanceX12.BorderColor = System.Drawing.Color.RoyalBlue
        AppearanceX12.FontData.BoldAsString = "False"
        AppearanceX12.FontData.Name = "Segoe UI"
        AppearanceX12.FontData.UnderlineAsString = "True"
        AppearanceX12.ForeColor = System.Drawing.Color.Black
        AppearanceX12.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        AppearanceX12.Image = Global.UI.My.Resources.Resources.expandallicon
        AppearanceX12.ImageAlpha = Infragistics.Win.Alpha.Opaque
        AppearanceX12.ImageHAlign = Infragistics.Win.HAlign.Right
        AppearanceX12.ImageVAlign = Infragistics.Win.VAlign.Middle
        AppearanceX12.TextHAlignAsString = "Center"
        Me.butPostShowParameters.Appearance = AppearanceX12
        Me.butPostShowParameters.ButtonStyle = Infragistics.Win.UIElementButtonStyle.FlatBorderless
        Me.ConfigSettingsManager1.SetControlGroup(Me.butPostShowParameters, "")
        Me.butPostShowParameters.Enabled = False
        Me.butPostShowParameters.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        UltraButton9ButtonAppearance2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        UltraButton9ButtonAppearance2.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        UltraButton9ButtonAppearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butPostShowParameters.HotTrackAppearance = UltraButton9ButtonAppearance2
        Me.ConfigSettingsManager1.SetKey(Me.butPostShowParameters, "")
        Me.butPostShowParameters.Location = New System.Drawing.Point(474, 223)
        Me.butPostShowParameters.Name = "butPostShowParameters"
        UltraButton9HotTrackAppearance19.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        UltraButton9HotTrackAppearance19.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        UltraButton9HotTrackAppearance19.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butPostShowParameters.PressedAppearance = UltraButton9HotTrackAppearance19
        Me.ConfigSettingsManager1.SetPropertyNames(Me.butPostShowParameters, Nothing)
        Me.butPostShowParameters.ShowFocusRect = False
        Me.butPostShowParameters.ShowOutline = False
        Me.butPostShowParameters.Size = New System.Drawing.Size(123, 20)
        Me.butPostShowParameters.TabIndex = 9
        Me.butPostShowParameters.Text = "&Show Parameters"
        Me.butPostShowParameters.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.butPostShowParameters.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'UltraLabel81
        '
        UltraCheckEditor1Appearance21.FontData.Name = "Segoe UI"
        UltraCheckEditor1Appearance21.Image = Global.UI.My.Resources.Resources.Alert_note
        UltraCheckEditor1Appearance21.ImageVAlign = Infragistics.Win.VAlign.Top
        Me.UltraLabel81.Appearance = UltraCheckEditor1Appearance21
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel81, "")
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel81, "")
        Me.UltraLabel81.Location = New System.Drawing.Point(316, 65)
        Me.UltraLabel81.Name = "UltraLabel81"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel81, Nothing)
        Me.UltraLabel81.Size = New System.Drawing.Size(349, 21)
        Me.UltraLabel81.TabIndex = 2
        Me.UltraLabel81.Text = "This script will execute after each Exchange mailbox is migrated."
        Me.UltraLabel81.TextRenderingMode = Infragistics.Win.TextRenderingMode.GdiPlus
        '
        'butBrowsePostScriptFile
        '
        Me.butBrowsePostScriptFile.Anchor = System.Windows.Forms.AnchorStyles.None
        UltraButton14ButtonAppearance21.AlphaLevel = CType(56, Short)
        UltraButton14ButtonAppearance21.BorderColor = System.Drawing.Color.RoyalBlue
        UltraButton14ButtonAppearance21.FontData.BoldAsString = "False"
        UltraButton14ButtonAppearance21.FontData.Name = "Segoe UI"
        UltraButton14ButtonAppearance21.FontData.UnderlineAsString = "True"
        UltraButton14ButtonAppearance21.ForeColor = System.Drawing.Color.Black
        UltraButton14ButtonAppearance21.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        UltraButton14ButtonAppearance21.Image = Global.UI.My.Resources.Resources.expandallicon
        UltraButton14ButtonAppearance21.ImageAlpha = Infragistics.Win.Alpha.Opaque
        UltraButton14ButtonAppearance21.ImageHAlign = Infragistics.Win.HAlign.Right
        UltraButton14ButtonAppearance21.ImageVAlign = Infragistics.Win.VAlign.Middle
        UltraButton14ButtonAppearance21.TextHAlignAsString = "Center"
        Me.butBrowsePostScriptFile.Appearance = UltraButton14ButtonAppearance21
        Me.butBrowsePostScriptFile.ButtonStyle = Infragistics.Win.UIElementButtonStyle.FlatBorderless
        Me.ConfigSettingsManager1.SetControlGroup(Me.butBrowsePostScriptFile, "")
        UltraButton14HotTrackAppearance1.AlphaLevel = CType(56, Short)
        UltraButton14HotTrackAppearance1.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        UltraButton14HotTrackAppearance1.BorderColor = System.Drawing.Color.RoyalBlue
        UltraButton14HotTrackAppearance1.FontData.BoldAsString = "False"
        UltraButton14HotTrackAppearance1.FontData.UnderlineAsString = "True"
        UltraButton14HotTrackAppearance1.ForeColor = System.Drawing.Color.Black
        UltraButton14HotTrackAppearance1.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        UltraButton14HotTrackAppearance1.Image = Global.UI.My.Resources.Resources.expandallicon
        UltraButton14HotTrackAppearance1.ImageAlpha = Infragistics.Win.Alpha.Opaque
        UltraButton14HotTrackAppearance1.ImageHAlign = Infragistics.Win.HAlign.Right
        UltraButton14HotTrackAppearance1.ImageVAlign = Infragistics.Win.VAlign.Middle
        UltraButton14HotTrackAppearance1.TextHAlignAsString = "Center"
        UltraButton14HotTrackAppearance1.TextVAlignAsString = "Middle"
        Me.butBrowsePostScriptFile.HotTrackAppearance = UltraButton14HotTrackAppearance1
        Me.ConfigSettingsManager1.SetKey(Me.butBrowsePostScriptFile, "")
        Me.butBrowsePostScriptFile.Location = New System.Drawing.Point(522, 136)
        Me.butBrowsePostScriptFile.Name = "butBrowsePostScriptFile"
        UltraButton14PressedAppearance1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        UltraButton14PressedAppearance1.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        UltraButton14PressedAppearance1.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butBrowsePostScriptFile.PressedAppearance = UltraButton14PressedAppearance1
        Me.ConfigSettingsManager1.SetPropertyNames(Me.butBrowsePostScriptFile, Nothing)
        Me.butBrowsePostScriptFile.ShowFocusRect = False
        Me.butBrowsePostScriptFile.ShowOutline = False
        Me.butBrowsePostScriptFile.Size = New System.Drawing.Size(68, 24)
        Me.butBrowsePostScriptFile.TabIndex = 6
        Me.butBrowsePostScriptFile.Text = "&Browse"
        Me.butBrowsePostScriptFile.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.butBrowsePostScriptFile.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'chkWaitforPostScript
        '
        UltraCheckEditor84Appearance.FontData.Name = "Segoe UI"
        Me.chkWaitforPostScript.Appearance = UltraCheckEditor84Appearance
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkWaitforPostScript, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkWaitforPostScript, True)
        Me.ConfigSettingsManager1.SetKey(Me.chkWaitforPostScript, "")
        Me.chkWaitforPostScript.Location = New System.Drawing.Point(24, 88)
        Me.chkWaitforPostScript.Name = "chkWaitforPostScript"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkWaitforPostScript, New String() {"checked"})
        Me.chkWaitforPostScript.Size = New System.Drawing.Size(274, 18)
        Me.chkWaitforPostScript.TabIndex = 3
        Me.chkWaitforPostScript.Text = "Wait for script to execute before continuing"
        Me.chkWaitforPostScript.TextRenderingMode = Infragistics.Win.TextRenderingMode.GdiPlus
        '
        'txtPostScriptParameters
        '
        Me.txtPostScriptParameters.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.txtPostScriptParameters.BackColor = System.Drawing.Color.Transparent
        Me.ConfigSettingsManager1.SetControlGroup(Me.txtPostScriptParameters, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.txtPostScriptParameters, True)
        Me.txtPostScriptParameters.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.txtPostScriptParameters, "")
        Me.txtPostScriptParameters.Location = New System.Drawing.Point(40, 188)
        Me.txtPostScriptParameters.Margin = New System.Windows.Forms.Padding(4)
        Me.txtPostScriptParameters.Name = "txtPostScriptParameters"
        Me.txtPostScriptParameters.OptionName = "Script parameters"
        Me.txtPostScriptParameters.OptionNameBackColor = System.Drawing.Color.Empty
        Me.txtPostScriptParameters.OptionValue = ""
        Me.txtPostScriptParameters.OptionValueBackcolor = System.Drawing.Color.Empty
        Me.txtPostScriptParameters.Padding = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.txtPostScriptParameters, New String() {"OptionValue"})
        Me.txtPostScriptParameters.Size = New System.Drawing.Size(559, 28)
        Me.txtPostScriptParameters.TabIndex = 7
        '
        'txtPostScriptEngine
        '
        Me.txtPostScriptEngine.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.txtPostScriptEngine.BackColor = System.Drawing.Color.Transparent
        Me.ConfigSettingsManager1.SetControlGroup(Me.txtPostScriptEngine, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.txtPostScriptEngine, True)
        Me.txtPostScriptEngine.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.txtPostScriptEngine, "")
        Me.txtPostScriptEngine.Location = New System.Drawing.Point(67, 133)
        Me.txtPostScriptEngine.Margin = New System.Windows.Forms.Padding(4)
        Me.txtPostScriptEngine.Name = "txtPostScriptEngine"
        Me.txtPostScriptEngine.OptionName = "Script engine"
        Me.txtPostScriptEngine.OptionNameBackColor = System.Drawing.Color.Empty
        Me.txtPostScriptEngine.OptionValue = ""
        Me.txtPostScriptEngine.OptionValueBackcolor = System.Drawing.Color.Empty
        Me.txtPostScriptEngine.Padding = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.txtPostScriptEngine, New String() {"OptionValue"})
        Me.txtPostScriptEngine.Size = New System.Drawing.Size(449, 29)
        Me.txtPostScriptEngine.TabIndex = 5
        '
        'txtPostScriptFile
        '
        Me.txtPostScriptFile.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.txtPostScriptFile.BackColor = System.Drawing.Color.Transparent
        Me.ConfigSettingsManager1.SetControlGroup(Me.txtPostScriptFile, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.txtPostScriptFile, True)
        Me.txtPostScriptFile.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.txtPostScriptFile, "")
        Me.txtPostScriptFile.Location = New System.Drawing.Point(81, 106)
        Me.txtPostScriptFile.Margin = New System.Windows.Forms.Padding(4)
        Me.txtPostScriptFile.Name = "txtPostScriptFile"
        Me.txtPostScriptFile.OptionName = "Script file"
        Me.txtPostScriptFile.OptionNameBackColor = System.Drawing.Color.Empty
        Me.txtPostScriptFile.OptionValue = ""
        Me.txtPostScriptFile.OptionValueBackcolor = System.Drawing.Color.Empty
        Me.txtPostScriptFile.Padding = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.txtPostScriptFile, New String() {"OptionValue"})
        Me.txtPostScriptFile.Size = New System.Drawing.Size(515, 25)
        Me.txtPostScriptFile.TabIndex = 4
        '
        'chkRunPostScript
        '
        UltraButton19ButtonAppearance2.FontData.Name = "Segoe UI"
        Me.chkRunPostScript.Appearance = UltraButton19ButtonAppearance2
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkRunPostScript, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkRunPostScript, True)
        Me.ConfigSettingsManager1.SetKey(Me.chkRunPostScript, "")
        Me.chkRunPostScript.Location = New System.Drawing.Point(6, 65)
        Me.chkRunPostScript.Name = "chkRunPostScript"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkRunPostScript, New String() {"checked"})
        Me.chkRunPostScript.Size = New System.Drawing.Size(217, 17)
        Me.chkRunPostScript.TabIndex = 1
        Me.chkRunPostScript.Text = "Run Post-mailbox script"
        Me.chkRunPostScript.TextRenderingMode = Infragistics.Win.TextRenderingMode.GdiPlus
        '
        'UltraTabPageControl25
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraTabPageControl25, "")
        Me.UltraTabPageControl25.Controls.Add(Me.UltraGroupBox21)
        Me.ConfigSettingsManager1.SetKey(Me.UltraTabPageControl25, "")
        Me.UltraTabPageControl25.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl25.Name = "UltraTabPageControl25"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraTabPageControl25, Nothing)
        Me.UltraTabPageControl25.Size = New System.Drawing.Size(671, 303)
        '
        'UltraGroupBox21
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraGroupBox21, "")
        Me.UltraGroupBox21.Controls.Add(Me.butFinalizeRemoveParameters)
        Me.UltraGroupBox21.Controls.Add(Me.butFinalizeScriptParameter)
        Me.UltraGroupBox21.Controls.Add(Me.UltraLabel82)
        Me.UltraGroupBox21.Controls.Add(Me.butBrowseFinalizeScriptFile)
        Me.UltraGroupBox21.Controls.Add(Me.chkWaitforFinalizeScript)
        Me.UltraGroupBox21.Controls.Add(Me.txtFinalizeScriptParameters)
        Me.UltraGroupBox21.Controls.Add(Me.txtFinalizeScriptEngine)
        Me.UltraGroupBox21.Controls.Add(Me.txtFinalizeScriptFile)
        Me.UltraGroupBox21.Controls.Add(Me.chkRunFinalizeScript)
        Me.UltraGroupBox21.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ConfigSettingsManager1.SetKey(Me.UltraGroupBox21, "")
        Me.UltraGroupBox21.Location = New System.Drawing.Point(0, 0)
        Me.UltraGroupBox21.Name = "UltraGroupBox21"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraGroupBox21, Nothing)
        Me.UltraGroupBox21.Size = New System.Drawing.Size(671, 303)
        Me.UltraGroupBox21.TabIndex = 0
        '
        'butFinalizeRemoveParameters
        '
        UltraButton10ButtonAppearance.AlphaLevel = CType(56, Short)
        UltraButton10ButtonAppearance.BorderColor = System.Drawing.Color.RoyalBlue
        UltraButton10ButtonAppearance.FontData.BoldAsString = "False"
        UltraButton10ButtonAppearance.FontData.Name = "Segoe UI"
        UltraButton10ButtonAppearance.FontData.UnderlineAsString = "True"
        UltraButton10ButtonAppearance.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        UltraButton10ButtonAppearance.Image = Global.UI.My.Resources.Resources.expandallicon
        UltraButton10ButtonAppearance.ImageAlpha = Infragistics.Win.Alpha.Opaque
        UltraButton10ButtonAppearance.ImageHAlign = Infragistics.Win.HAlign.Right
        UltraButton10ButtonAppearance.ImageVAlign = Infragistics.Win.VAlign.Middle
        UltraButton10ButtonAppearance.TextHAlignAsString = "Center"
        Me.butFinalizeRemoveParameters.Appearance = UltraButton10ButtonAppearance
        Me.butFinalizeRemoveParameters.ButtonStyle = Infragistics.Win.UIElementButtonStyle.FlatBorderless
        Me.ConfigSettingsManager1.SetControlGroup(Me.butFinalizeRemoveParameters, "")
        Me.butFinalizeRemoveParameters.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.butFinalizeRemoveParameters, "")
        Me.butFinalizeRemoveParameters.Location = New System.Drawing.Point(290, 209)
        Me.butFinalizeRemoveParameters.Name = "butFinalizeRemoveParameters"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.butFinalizeRemoveParameters, Nothing)
        Me.butFinalizeRemoveParameters.ShowFocusRect = False
        Me.butFinalizeRemoveParameters.ShowOutline = False
        Me.butFinalizeRemoveParameters.Size = New System.Drawing.Size(125, 22)
        Me.butFinalizeRemoveParameters.TabIndex = 7
        Me.butFinalizeRemoveParameters.Text = "Remove Parameters"
        Me.butFinalizeRemoveParameters.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.butFinalizeRemoveParameters.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.butFinalizeRemoveParameters.Visible = False
        '
        'butFinalizeScriptParameter
        '
        Me.butFinalizeScriptParameter.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        AppearanceX17.AlphaLevel = CType(56, Short)
        AppearanceX17.BorderColor = System.Drawing.Color.RoyalBlue
        AppearanceX17.FontData.BoldAsString = "False"
        AppearanceX17.FontData.Name = "Segoe UI"
        AppearanceX17.FontData.UnderlineAsString = "True"
        AppearanceX17.ForeColor = System.Drawing.Color.Black
        AppearanceX17.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        AppearanceX17.Image = Global.UI.My.Resources.Resources.expandallicon
        AppearanceX17.ImageAlpha = Infragistics.Win.Alpha.Opaque
        AppearanceX17.ImageHAlign = Infragistics.Win.HAlign.Right
        AppearanceX17.ImageVAlign = Infragistics.Win.VAlign.Middle
        AppearanceX17.TextHAlignAsString = "Center"
        Me.butFinalizeScriptParameter.Appearance = AppearanceX17
        Me.butFinalizeScriptParameter.ButtonStyle = Infragistics.Win.UIElementButtonStyle.FlatBorderless
        Me.ConfigSettingsManager1.SetControlGroup(Me.butFinalizeScriptParameter, "")
        AppearanceX18.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        AppearanceX18.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        AppearanceX18.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butFinalizeScriptParameter.HotTrackAppearance = AppearanceX18
        Me.ConfigSettingsManager1.SetKey(Me.butFinalizeScriptParameter, "")
        Me.butFinalizeScriptParameter.Location = New System.Drawing.Point(517, 225)
        Me.butFinalizeScriptParameter.Name = "butFinalizeScriptParameter"
        UltraButton19HotTrackAppearance2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        UltraButton19HotTrackAppearance2.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        UltraButton19HotTrackAppearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butFinalizeScriptParameter.PressedAppearance = UltraButton19HotTrackAppearance2
        Me.ConfigSettingsManager1.SetPropertyNames(Me.butFinalizeScriptParameter, Nothing)
        Me.butFinalizeScriptParameter.ShowFocusRect = False
        Me.butFinalizeScriptParameter.ShowOutline = False
        Me.butFinalizeScriptParameter.Size = New System.Drawing.Size(116, 22)
        Me.butFinalizeScriptParameter.TabIndex = 8
        Me.butFinalizeScriptParameter.Text = "&Show Parameters"
        Me.butFinalizeScriptParameter.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.butFinalizeScriptParameter.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'UltraLabel82
        '
        UltraCheckEditor85Appearance.FontData.Name = "Segoe UI"
        UltraCheckEditor85Appearance.Image = Global.UI.My.Resources.Resources.Alert_note
        UltraCheckEditor85Appearance.ImageVAlign = Infragistics.Win.VAlign.Top
        Me.UltraLabel82.Appearance = UltraCheckEditor85Appearance
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel82, "")
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel82, "")
        Me.UltraLabel82.Location = New System.Drawing.Point(189, 9)
        Me.UltraLabel82.Name = "UltraLabel82"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel82, Nothing)
        Me.UltraLabel82.Size = New System.Drawing.Size(349, 21)
        Me.UltraLabel82.TabIndex = 1
        Me.UltraLabel82.Text = "This script will execute after all mailboxes have migrated."
        Me.UltraLabel82.TextRenderingMode = Infragistics.Win.TextRenderingMode.GdiPlus
        '
        'butBrowseFinalizeScriptFile
        '
        Me.butBrowseFinalizeScriptFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        UltraCheckEditor83Appearance.AlphaLevel = CType(56, Short)
        UltraCheckEditor83Appearance.BorderColor = System.Drawing.Color.RoyalBlue
        UltraCheckEditor83Appearance.FontData.BoldAsString = "False"
        UltraCheckEditor83Appearance.FontData.Name = "Segoe UI"
        UltraCheckEditor83Appearance.FontData.UnderlineAsString = "True"
        UltraCheckEditor83Appearance.ForeColor = System.Drawing.Color.Black
        UltraCheckEditor83Appearance.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        UltraCheckEditor83Appearance.Image = Global.UI.My.Resources.Resources.expandallicon
        UltraCheckEditor83Appearance.ImageAlpha = Infragistics.Win.Alpha.Opaque
        UltraCheckEditor83Appearance.ImageHAlign = Infragistics.Win.HAlign.Right
        UltraCheckEditor83Appearance.ImageVAlign = Infragistics.Win.VAlign.Middle
        UltraCheckEditor83Appearance.TextHAlignAsString = "Center"
        Me.butBrowseFinalizeScriptFile.Appearance = UltraCheckEditor83Appearance
        Me.butBrowseFinalizeScriptFile.ButtonStyle = Infragistics.Win.UIElementButtonStyle.FlatBorderless
        Me.ConfigSettingsManager1.SetControlGroup(Me.butBrowseFinalizeScriptFile, "")
        UltraButton21ButtonAppearance2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        UltraButton21ButtonAppearance2.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        UltraButton21ButtonAppearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butBrowseFinalizeScriptFile.HotTrackAppearance = UltraButton21ButtonAppearance2
        Me.ConfigSettingsManager1.SetKey(Me.butBrowseFinalizeScriptFile, "")
        Me.butBrowseFinalizeScriptFile.Location = New System.Drawing.Point(564, 158)
        Me.butBrowseFinalizeScriptFile.Name = "butBrowseFinalizeScriptFile"
        UltraButton21HotTrackAppearance2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        UltraButton21HotTrackAppearance2.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        UltraButton21HotTrackAppearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butBrowseFinalizeScriptFile.PressedAppearance = UltraButton21HotTrackAppearance2
        Me.ConfigSettingsManager1.SetPropertyNames(Me.butBrowseFinalizeScriptFile, Nothing)
        Me.butBrowseFinalizeScriptFile.ShowFocusRect = False
        Me.butBrowseFinalizeScriptFile.ShowOutline = False
        Me.butBrowseFinalizeScriptFile.Size = New System.Drawing.Size(69, 21)
        Me.butBrowseFinalizeScriptFile.TabIndex = 6
        Me.butBrowseFinalizeScriptFile.Text = "&Browse"
        Me.butBrowseFinalizeScriptFile.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.butBrowseFinalizeScriptFile.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'chkWaitforFinalizeScript
        '
        UltraButton4HotTrackAppearance2.FontData.Name = "Segoe UI"
        Me.chkWaitforFinalizeScript.Appearance = UltraButton4HotTrackAppearance2
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkWaitforFinalizeScript, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkWaitforFinalizeScript, True)
        Me.ConfigSettingsManager1.SetKey(Me.chkWaitforFinalizeScript, "")
        Me.chkWaitforFinalizeScript.Location = New System.Drawing.Point(24, 48)
        Me.chkWaitforFinalizeScript.Name = "chkWaitforFinalizeScript"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkWaitforFinalizeScript, New String() {"checked"})
        Me.chkWaitforFinalizeScript.Size = New System.Drawing.Size(274, 18)
        Me.chkWaitforFinalizeScript.TabIndex = 2
        Me.chkWaitforFinalizeScript.Text = "Wait for script to execute before continuing"
        Me.chkWaitforFinalizeScript.TextRenderingMode = Infragistics.Win.TextRenderingMode.GdiPlus
        '
        'txtFinalizeScriptParameters
        '
        Me.txtFinalizeScriptParameters.BackColor = System.Drawing.Color.Transparent
        Me.ConfigSettingsManager1.SetControlGroup(Me.txtFinalizeScriptParameters, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.txtFinalizeScriptParameters, True)
        Me.txtFinalizeScriptParameters.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.txtFinalizeScriptParameters, "")
        Me.txtFinalizeScriptParameters.Location = New System.Drawing.Point(5, 167)
        Me.txtFinalizeScriptParameters.Margin = New System.Windows.Forms.Padding(4)
        Me.txtFinalizeScriptParameters.Name = "txtFinalizeScriptParameters"
        Me.txtFinalizeScriptParameters.OptionName = "Script parameters"
        Me.txtFinalizeScriptParameters.OptionNameBackColor = System.Drawing.Color.Empty
        Me.txtFinalizeScriptParameters.OptionValue = ""
        Me.txtFinalizeScriptParameters.OptionValueBackcolor = System.Drawing.Color.Empty
        Me.txtFinalizeScriptParameters.Padding = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.txtFinalizeScriptParameters, New String() {"OptionValue"})
        Me.txtFinalizeScriptParameters.Size = New System.Drawing.Size(540, 28)
        Me.txtFinalizeScriptParameters.TabIndex = 5
        '
        'txtFinalizeScriptEngine
        '
        Me.txtFinalizeScriptEngine.BackColor = System.Drawing.Color.Transparent
        Me.ConfigSettingsManager1.SetControlGroup(Me.txtFinalizeScriptEngine, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.txtFinalizeScriptEngine, True)
        Me.txtFinalizeScriptEngine.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.txtFinalizeScriptEngine, "")
        Me.txtFinalizeScriptEngine.Location = New System.Drawing.Point(27, 98)
        Me.txtFinalizeScriptEngine.Margin = New System.Windows.Forms.Padding(4)
        Me.txtFinalizeScriptEngine.Name = "txtFinalizeScriptEngine"
        Me.txtFinalizeScriptEngine.OptionName = "Script engine"
    End Sub
End Class
