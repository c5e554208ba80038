Partial Class FormMigration
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart5()
        Dim Appearance105 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance108 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance109 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance110 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance111 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance112 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance113 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance114 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance115 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance116 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance117 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance118 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance119 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance120 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ValueListItem1 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem2 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim Appearance121 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance122 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance123 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance124 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance125 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance126 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance127 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance128 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance129 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance130 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance131 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance132 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance133 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance134 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance135 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ValueListItem3 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem4 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim Appearance136 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance137 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance138 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance139 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance140 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance141 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance142 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance143 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMigration))
        Me.ConfigSettingsManager1.SetPropertyNames(Me.txtPostScriptEngine, New String() {"OptionValue"})
        Me.txtPostScriptEngine.Size = New System.Drawing.Size(449, 28)
        Me.txtPostScriptEngine.TabIndex = 5
        Me.txtPostScriptFile.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.txtPostScriptFile.BackColor = System.Drawing.Color.Transparent
        Me.ConfigSettingsManager1.SetControlGroup(Me.txtPostScriptFile, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.txtPostScriptFile, True)
        Me.txtPostScriptFile.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.txtPostScriptFile, "")
        Me.txtPostScriptFile.Location = New System.Drawing.Point(81, 118)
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
        Appearance105.FontData.Name = "Segoe UI"
        Me.chkRunPostScript.Appearance = Appearance105
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkRunPostScript, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkRunPostScript, True)
        Me.ConfigSettingsManager1.SetKey(Me.chkRunPostScript, "")
        Me.chkRunPostScript.Location = New System.Drawing.Point(6, 65)
        Me.chkRunPostScript.Name = "chkRunPostScript"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkRunPostScript, New String() {"checked"})
        Me.chkRunPostScript.Size = New System.Drawing.Size(217, 17)
        Me.chkRunPostScript.TabIndex = 1
        Me.chkRunPostScript.Text = "Run Post-mailbox script"
        Me.chkRunPostScript.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'UltraTabPageControl25
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraTabPageControl25, "")
        Me.UltraTabPageControl25.Controls.Add(Me.UltraGroupBox21)
        Me.ConfigSettingsManager1.SetKey(Me.UltraTabPageControl25, "")
        Me.UltraTabPageControl25.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl25.Name = "UltraTabPageControl25"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraTabPageControl25, Nothing)
        Me.UltraTabPageControl25.Size = New System.Drawing.Size(671, 327)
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
        Me.UltraGroupBox21.Size = New System.Drawing.Size(671, 327)
        Me.UltraGroupBox21.TabIndex = 0
        '
        'butFinalizeRemoveParameters
        '
        Appearance108.AlphaLevel = CType(56, Short)
        Appearance108.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance108.FontData.BoldAsString = "False"
        Appearance108.FontData.Name = "Segoe UI"
        Appearance108.FontData.UnderlineAsString = "True"
        Appearance108.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        Appearance108.Image = My.Resources.Resources.expandallicon
        Appearance108.ImageAlpha = Infragistics.Win.Alpha.Opaque
        Appearance108.ImageHAlign = Infragistics.Win.HAlign.Center
        Appearance108.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance108.TextHAlignAsString = "Center"
        Me.butFinalizeRemoveParameters.Appearance = Appearance108
        Me.butFinalizeRemoveParameters.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPCommandButton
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
        Appearance109.AlphaLevel = CType(56, Short)
        Appearance109.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance109.FontData.BoldAsString = "False"
        Appearance109.FontData.Name = "Segoe UI"
        Appearance109.FontData.UnderlineAsString = "True"
        Appearance109.ForeColor = System.Drawing.Color.Black
        Appearance109.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        Appearance109.Image = My.Resources.Resources.expandallicon
        Appearance109.ImageAlpha = Infragistics.Win.Alpha.Opaque
        Appearance109.ImageHAlign = Infragistics.Win.HAlign.Center
        Appearance109.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance109.TextHAlignAsString = "Center"
        Me.butFinalizeScriptParameter.Appearance = Appearance109
        Me.butFinalizeScriptParameter.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPCommandButton
        Me.ConfigSettingsManager1.SetControlGroup(Me.butFinalizeScriptParameter, "")
        Appearance110.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Appearance110.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance110.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butFinalizeScriptParameter.HotTrackAppearance = Appearance110
        Me.ConfigSettingsManager1.SetKey(Me.butFinalizeScriptParameter, "")
        Me.butFinalizeScriptParameter.Location = New System.Drawing.Point(517, 249)
        Me.butFinalizeScriptParameter.Name = "butFinalizeScriptParameter"
        Appearance111.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance111.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Appearance111.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butFinalizeScriptParameter.PressedAppearance = Appearance111
        Me.ConfigSettingsManager1.SetPropertyNames(Me.butFinalizeScriptParameter, Nothing)
        Me.butFinalizeScriptParameter.ShowFocusRect = False
        Me.butFinalizeScriptParameter.ShowOutline = False
        Me.butFinalizeScriptParameter.Size = New System.Drawing.Size(116, 21)
        Me.butFinalizeScriptParameter.TabIndex = 8
        Me.butFinalizeScriptParameter.Text = "&Show Parameters"
        Me.butFinalizeScriptParameter.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.butFinalizeScriptParameter.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'UltraLabel82
        '
        Appearance112.FontData.Name = "Segoe UI"
        Appearance112.Image = My.Resources.Resources.Alert_note
        Appearance112.ImageVAlign = Infragistics.Win.VAlign.Top
        Me.UltraLabel82.Appearance = Appearance112
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel82, "")
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel82, "")
        Me.UltraLabel82.Location = New System.Drawing.Point(189, 9)
        Me.UltraLabel82.Name = "UltraLabel82"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel82, Nothing)
        Me.UltraLabel82.Size = New System.Drawing.Size(349, 21)
        Me.UltraLabel82.TabIndex = 1
        Me.UltraLabel82.Text = "This script will execute after all mailboxes have migrated."
        Me.UltraLabel82.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'butBrowseFinalizeScriptFile
        '
        Me.butBrowseFinalizeScriptFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance113.AlphaLevel = CType(56, Short)
        Appearance113.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance113.FontData.BoldAsString = "False"
        Appearance113.FontData.Name = "Segoe UI"
        Appearance113.FontData.UnderlineAsString = "True"
        Appearance113.ForeColor = System.Drawing.Color.Black
        Appearance113.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        Appearance113.Image = My.Resources.Resources.expandallicon
        Appearance113.ImageAlpha = Infragistics.Win.Alpha.Opaque
        Appearance113.ImageHAlign = Infragistics.Win.HAlign.Center
        Appearance113.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance113.TextHAlignAsString = "Center"
        Me.butBrowseFinalizeScriptFile.Appearance = Appearance113
        Me.butBrowseFinalizeScriptFile.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPCommandButton
        Me.ConfigSettingsManager1.SetControlGroup(Me.butBrowseFinalizeScriptFile, "")
        Appearance114.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Appearance114.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance114.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butBrowseFinalizeScriptFile.HotTrackAppearance = Appearance114
        Me.ConfigSettingsManager1.SetKey(Me.butBrowseFinalizeScriptFile, "")
        Me.butBrowseFinalizeScriptFile.Location = New System.Drawing.Point(564, 182)
        Me.butBrowseFinalizeScriptFile.Name = "butBrowseFinalizeScriptFile"
        Appearance115.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance115.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Appearance115.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butBrowseFinalizeScriptFile.PressedAppearance = Appearance115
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
        Appearance116.FontData.Name = "Segoe UI"
        Me.chkWaitforFinalizeScript.Appearance = Appearance116
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkWaitforFinalizeScript, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkWaitforFinalizeScript, True)
        Me.ConfigSettingsManager1.SetKey(Me.chkWaitforFinalizeScript, "")
        Me.chkWaitforFinalizeScript.Location = New System.Drawing.Point(24, 48)
        Me.chkWaitforFinalizeScript.Name = "chkWaitforFinalizeScript"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkWaitforFinalizeScript, New String() {"checked"})
        Me.chkWaitforFinalizeScript.Size = New System.Drawing.Size(274, 18)
        Me.chkWaitforFinalizeScript.TabIndex = 2
        Me.chkWaitforFinalizeScript.Text = "Wait for script to execute before continuing"
        Me.chkWaitforFinalizeScript.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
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
        Appearance117.FontData.Name = "Segoe UI"
        Me.chkRunFinalizeScript.Appearance = Appearance117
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
        'UltraTabPageControl21
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraTabPageControl21, "")
        Me.UltraTabPageControl21.Controls.Add(Me.grpMode)
        Me.UltraTabPageControl21.Controls.Add(Me.grpCreationOptions)
        Me.UltraTabPageControl21.Controls.Add(Me.UltraFormattedLinkLabel2)
        Me.UltraTabPageControl21.Controls.Add(Me.butLearnAbtCoexistence)
        Me.UltraTabPageControl21.Controls.Add(Me.txtContactAddressCreationType)
        Me.UltraTabPageControl21.Controls.Add(Me.UltraPictureBox4)
        Me.UltraTabPageControl21.Controls.Add(Me.txtSMTPNamespace)
        Me.UltraTabPageControl21.Controls.Add(Me.UltraPictureBox5)
        Me.UltraTabPageControl21.Controls.Add(Me.rdoCoexistoptions)
        Me.UltraTabPageControl21.Controls.Add(Me.UltraLabel30)
        Me.UltraTabPageControl21.Controls.Add(Me.grpContactCreation)
        Me.ConfigSettingsManager1.SetKey(Me.UltraTabPageControl21, "")
        Me.UltraTabPageControl21.Location = New System.Drawing.Point(1, 23)
        Me.UltraTabPageControl21.Name = "UltraTabPageControl21"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraTabPageControl21, Nothing)
        Me.UltraTabPageControl21.Size = New System.Drawing.Size(654, 385)
        '
        'grpMode
        '
        Appearance118.BackColor = System.Drawing.Color.Transparent
        Appearance118.BackColorDisabled = System.Drawing.Color.Transparent
        Me.grpMode.Appearance = Appearance118
        Me.ConfigSettingsManager1.SetControlGroup(Me.grpMode, "FrmMig")
        Me.grpMode.Controls.Add(Me.rdoCoexistenceMode)
        Me.ConfigSettingsManager1.SetEnabled(Me.grpMode, True)
        Me.grpMode.Enabled = False
        Appearance119.ForeColor = System.Drawing.Color.Black
        Me.grpMode.HeaderAppearance = Appearance119
        Me.ConfigSettingsManager1.SetKey(Me.grpMode, "")
        Me.grpMode.Location = New System.Drawing.Point(41, 85)
        Me.grpMode.Name = "grpMode"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.grpMode, New String() {"Enabled"})
        Me.grpMode.Size = New System.Drawing.Size(543, 61)
        Me.grpMode.TabIndex = 2
        Me.grpMode.Text = "Coexistence Mode"
        Me.grpMode.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'rdoCoexistenceMode
        '
        Appearance120.BackColorDisabled = System.Drawing.Color.Transparent
        Appearance120.FontData.Name = "Segoe UI"
        Appearance120.ForeColor = System.Drawing.Color.Black
        Me.rdoCoexistenceMode.Appearance = Appearance120
        Me.rdoCoexistenceMode.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.rdoCoexistenceMode.CheckedIndex = 0
        Me.ConfigSettingsManager1.SetControlGroup(Me.rdoCoexistenceMode, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.rdoCoexistenceMode, True)
        ValueListItem1.DataValue = "Backup"
        ValueListItem1.DisplayText = "Create a backup object, including source mailbox, and convert current user to a " &
    "Mail-Enabled User"
        ValueListItem2.DataValue = "Contact"
        ValueListItem2.DisplayText = "Create contacts/custom-recipients in source directory for each migrated mailbox (" &
    "legacy option)"
        Me.rdoCoexistenceMode.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem1, ValueListItem2})
        Me.ConfigSettingsManager1.SetKey(Me.rdoCoexistenceMode, "")
        Me.rdoCoexistenceMode.Location = New System.Drawing.Point(8, 20)
        Me.rdoCoexistenceMode.Name = "rdoCoexistenceMode"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.rdoCoexistenceMode, New String() {"CheckedIndex"})
        Me.rdoCoexistenceMode.Size = New System.Drawing.Size(525, 37)
        Me.rdoCoexistenceMode.TabIndex = 0
        Me.rdoCoexistenceMode.Text = "Create a backup object, including source mailbox, and convert current user to a Ma" &
    "il-Enabled User"
        Me.rdoCoexistenceMode.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'grpCreationOptions
        '
        Appearance121.BackColor = System.Drawing.Color.Transparent
        Me.grpCreationOptions.Appearance = Appearance121
        Me.ConfigSettingsManager1.SetControlGroup(Me.grpCreationOptions, "FrmMig")
        Me.grpCreationOptions.Controls.Add(Me.lblForwardConfigDisabled)
        Me.grpCreationOptions.Controls.Add(Me.lblShowOffice365Domains)
        Me.grpCreationOptions.Controls.Add(Me.butAdvancedOptions_CRs)
        Me.grpCreationOptions.Controls.Add(Me.chkAddContactoDLs)
        Me.grpCreationOptions.Controls.Add(Me.chkHideContactObject)
        Me.grpCreationOptions.Controls.Add(Me.chkDelivertoSourceAndForward)
        Me.ConfigSettingsManager1.SetEnabled(Me.grpCreationOptions, True)
        Me.grpCreationOptions.Enabled = False
        Appearance122.ForeColor = System.Drawing.Color.Black
        Me.grpCreationOptions.HeaderAppearance = Appearance122
        Me.ConfigSettingsManager1.SetKey(Me.grpCreationOptions, "")
        Me.grpCreationOptions.Location = New System.Drawing.Point(41, 250)
        Me.grpCreationOptions.Name = "grpCreationOptions"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.grpCreationOptions, New String() {"Enabled"})
        Me.grpCreationOptions.Size = New System.Drawing.Size(542, 104)
        Me.grpCreationOptions.TabIndex = 4
        Me.grpCreationOptions.Text = "Creation options"
        '
        'lblForwardConfigDisabled
        '
        Me.lblForwardConfigDisabled.AutoSize = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblForwardConfigDisabled, "")
        Me.lblForwardConfigDisabled.ForeColor = System.Drawing.Color.Firebrick
        Me.ConfigSettingsManager1.SetKey(Me.lblForwardConfigDisabled, "")
        Me.lblForwardConfigDisabled.Location = New System.Drawing.Point(28, 45)
        Me.lblForwardConfigDisabled.Name = "lblForwardConfigDisabled"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblForwardConfigDisabled, Nothing)
        Me.lblForwardConfigDisabled.Size = New System.Drawing.Size(248, 13)
        Me.lblForwardConfigDisabled.TabIndex = 5
        Me.lblForwardConfigDisabled.Text = "(Forwarding config disabled while AADC deployed)"
        Me.lblForwardConfigDisabled.Visible = False
        '
        'lblShowOffice365Domains
        '
        Me.lblShowOffice365Domains.AutoSize = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblShowOffice365Domains, "")
        Me.ConfigSettingsManager1.SetKey(Me.lblShowOffice365Domains, "")
        Me.lblShowOffice365Domains.Location = New System.Drawing.Point(162, 21)
        Me.lblShowOffice365Domains.Name = "lblShowOffice365Domains"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblShowOffice365Domains, Nothing)
        Me.lblShowOffice365Domains.Size = New System.Drawing.Size(220, 13)
        Me.lblShowOffice365Domains.TabIndex = 1
        Me.lblShowOffice365Domains.TabStop = True
        Me.lblShowOffice365Domains.Text = "Display list of configured Office 365 Domains"
        Me.lblShowOffice365Domains.Visible = False
        '
        'butAdvancedOptions_CRs
        '
        Me.butAdvancedOptions_CRs.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance123.AlphaLevel = CType(56, Short)
        Appearance123.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance123.FontData.BoldAsString = "False"
        Appearance123.FontData.UnderlineAsString = "True"
        Appearance123.ForeColor = System.Drawing.Color.Black
        Appearance123.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        Appearance123.Image = My.Resources.Resources.options
        Appearance123.ImageAlpha = Infragistics.Win.Alpha.Opaque
        Appearance123.ImageHAlign = Infragistics.Win.HAlign.Center
        Appearance123.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance123.TextHAlignAsString = "Center"
        Me.butAdvancedOptions_CRs.Appearance = Appearance123
        Me.butAdvancedOptions_CRs.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPCommandButton
        Me.ConfigSettingsManager1.SetControlGroup(Me.butAdvancedOptions_CRs, "")
        Appearance124.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Appearance124.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance124.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butAdvancedOptions_CRs.HotTrackAppearance = Appearance124
        Me.ConfigSettingsManager1.SetKey(Me.butAdvancedOptions_CRs, "")
        Me.butAdvancedOptions_CRs.Location = New System.Drawing.Point(12, 18)
        Me.butAdvancedOptions_CRs.Name = "butAdvancedOptions_CRs"
        Appearance125.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance125.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Appearance125.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butAdvancedOptions_CRs.PressedAppearance = Appearance125
        Me.ConfigSettingsManager1.SetPropertyNames(Me.butAdvancedOptions_CRs, Nothing)
        Me.butAdvancedOptions_CRs.ShowFocusRect = False
        Me.butAdvancedOptions_CRs.ShowOutline = False
        Me.butAdvancedOptions_CRs.Size = New System.Drawing.Size(144, 22)
        Me.butAdvancedOptions_CRs.TabIndex = 0
        Me.butAdvancedOptions_CRs.Text = "&Forwarding Config"
        Me.butAdvancedOptions_CRs.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.butAdvancedOptions_CRs.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'chkAddContactoDLs
        '
        Appearance126.FontData.Name = "Segoe UI"
        Appearance126.ForeColor = System.Drawing.Color.Black
        Me.chkAddContactoDLs.Appearance = Appearance126
        Me.chkAddContactoDLs.Checked = True
        Me.chkAddContactoDLs.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkAddContactoDLs, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkAddContactoDLs, True)
        Me.ConfigSettingsManager1.SetKey(Me.chkAddContactoDLs, "")
        Me.chkAddContactoDLs.Location = New System.Drawing.Point(12, 78)
        Me.chkAddContactoDLs.Name = "chkAddContactoDLs"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkAddContactoDLs, New String() {"Checked"})
        Me.chkAddContactoDLs.Size = New System.Drawing.Size(521, 19)
        Me.chkAddContactoDLs.TabIndex = 4
        Me.chkAddContactoDLs.Text = "Add contact/custom recipient object to all distribution groups the source recipie" &
    "nt was a member of"
        Me.chkAddContactoDLs.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'chkHideContactObject
        '
        Appearance127.FontData.Name = "Segoe UI"
        Appearance127.ForeColor = System.Drawing.Color.Black
        Me.chkHideContactObject.Appearance = Appearance127
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkHideContactObject, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkHideContactObject, True)
        Me.ConfigSettingsManager1.SetKey(Me.chkHideContactObject, "")
        Me.chkHideContactObject.Location = New System.Drawing.Point(12, 59)
        Me.chkHideContactObject.Name = "chkHideContactObject"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkHideContactObject, New String() {"Checked"})
        Me.chkHideContactObject.Size = New System.Drawing.Size(448, 19)
        Me.chkHideContactObject.TabIndex = 3
        Me.chkHideContactObject.Text = "Hide the contact/custom recipient from the address book (not recommended)"
        Me.chkHideContactObject.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'chkDelivertoSourceAndForward
        '
        Appearance128.FontData.Name = "Segoe UI"
        Appearance128.ForeColor = System.Drawing.Color.Black
        Me.chkDelivertoSourceAndForward.Appearance = Appearance128
        Me.chkDelivertoSourceAndForward.Checked = True
        Me.chkDelivertoSourceAndForward.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkDelivertoSourceAndForward, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkDelivertoSourceAndForward, True)
        Me.ConfigSettingsManager1.SetKey(Me.chkDelivertoSourceAndForward, "")
        Me.chkDelivertoSourceAndForward.Location = New System.Drawing.Point(12, 40)
        Me.chkDelivertoSourceAndForward.Name = "chkDelivertoSourceAndForward"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkDelivertoSourceAndForward, New String() {"Checked"})
        Me.chkDelivertoSourceAndForward.Size = New System.Drawing.Size(444, 19)
        Me.chkDelivertoSourceAndForward.TabIndex = 2
        Me.chkDelivertoSourceAndForward.Text = "Deliver mail to the source mailbox in addition to forwarding to the target recipi" &
    "ent"
        Me.chkDelivertoSourceAndForward.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'UltraFormattedLinkLabel2
        '
        Me.UltraFormattedLinkLabel2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance129.BackColorDisabled = System.Drawing.Color.White
        Appearance129.ForeColor = System.Drawing.Color.DarkBlue
        Me.UltraFormattedLinkLabel2.Appearance = Appearance129
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraFormattedLinkLabel2, "")
        Me.ConfigSettingsManager1.SetKey(Me.UltraFormattedLinkLabel2, "")
        Appearance130.ForeColor = System.Drawing.Color.DarkBlue
        Me.UltraFormattedLinkLabel2.LinkAppearance = Appearance130
        Me.UltraFormattedLinkLabel2.Location = New System.Drawing.Point(32, 360)
        Me.UltraFormattedLinkLabel2.Name = "UltraFormattedLinkLabel2"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraFormattedLinkLabel2, Nothing)
        Me.UltraFormattedLinkLabel2.Size = New System.Drawing.Size(243, 16)
        Me.UltraFormattedLinkLabel2.TabIndex = 8
        Me.UltraFormattedLinkLabel2.TabStop = True
        Me.UltraFormattedLinkLabel2.TreatValueAs = Infragistics.Win.FormattedLinkLabel.TreatValueAs.FormattedText
        Me.UltraFormattedLinkLabel2.UnderlineLinks = Infragistics.Win.FormattedLinkLabel.UnderlineLink.Always
        Me.UltraFormattedLinkLabel2.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraFormattedLinkLabel2.Value = "Learn about the AADC migration pattern"
        Appearance131.ForeColor = System.Drawing.Color.Purple
        Me.UltraFormattedLinkLabel2.VisitedLinkAppearance = Appearance131
        '
        'butLearnAbtCoexistence
        '
        Me.butLearnAbtCoexistence.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance132.BackColorDisabled = System.Drawing.Color.White
        Appearance132.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.butLearnAbtCoexistence.Appearance = Appearance132
        Me.ConfigSettingsManager1.SetControlGroup(Me.butLearnAbtCoexistence, "")
        Me.ConfigSettingsManager1.SetKey(Me.butLearnAbtCoexistence, "")
        Appearance133.ForeColor = System.Drawing.Color.DarkBlue
        Me.butLearnAbtCoexistence.LinkAppearance = Appearance133
        Me.butLearnAbtCoexistence.Location = New System.Drawing.Point(463, 360)
        Me.butLearnAbtCoexistence.Name = "butLearnAbtCoexistence"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.butLearnAbtCoexistence, Nothing)
        Me.butLearnAbtCoexistence.Size = New System.Drawing.Size(149, 16)
        Me.butLearnAbtCoexistence.TabIndex = 8
        Me.butLearnAbtCoexistence.TabStop = True
        Me.butLearnAbtCoexistence.TreatValueAs = Infragistics.Win.FormattedLinkLabel.TreatValueAs.FormattedText
        Me.butLearnAbtCoexistence.UnderlineLinks = Infragistics.Win.FormattedLinkLabel.UnderlineLink.Always
        Me.butLearnAbtCoexistence.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.butLearnAbtCoexistence.Value = resources.GetString("butLearnAbtCoexistence.Value")
        Appearance134.ForeColor = System.Drawing.Color.Purple
        Me.butLearnAbtCoexistence.VisitedLinkAppearance = Appearance134
        '
        'txtContactAddressCreationType
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.txtContactAddressCreationType, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.txtContactAddressCreationType, True)
        Me.ConfigSettingsManager1.SetKey(Me.txtContactAddressCreationType, "")
        Me.txtContactAddressCreationType.Location = New System.Drawing.Point(362, 268)
        Me.txtContactAddressCreationType.Name = "txtContactAddressCreationType"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.txtContactAddressCreationType, New String() {"Text"})
        Me.txtContactAddressCreationType.Size = New System.Drawing.Size(89, 20)
        Me.txtContactAddressCreationType.TabIndex = 5
        Me.txtContactAddressCreationType.Visible = False
        '
        'UltraPictureBox4
        '
        Me.UltraPictureBox4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UltraPictureBox4.AutoSize = True
        Me.UltraPictureBox4.BorderShadowColor = System.Drawing.Color.Empty
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraPictureBox4, "")
        Me.UltraPictureBox4.Image = CType(resources.GetObject("UltraPictureBox4.Image"), Object)
        Me.ConfigSettingsManager1.SetKey(Me.UltraPictureBox4, "")
        Me.UltraPictureBox4.Location = New System.Drawing.Point(10, 360)
        Me.UltraPictureBox4.Name = "UltraPictureBox4"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraPictureBox4, Nothing)
        Me.UltraPictureBox4.Size = New System.Drawing.Size(16, 16)
        Me.UltraPictureBox4.TabIndex = 7
        '
        'txtSMTPNamespace
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.txtSMTPNamespace, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.txtSMTPNamespace, True)
        Me.ConfigSettingsManager1.SetKey(Me.txtSMTPNamespace, "")
        Me.txtSMTPNamespace.Location = New System.Drawing.Point(457, 268)
        Me.txtSMTPNamespace.Name = "txtSMTPNamespace"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.txtSMTPNamespace, New String() {"Text"})
        Me.txtSMTPNamespace.Size = New System.Drawing.Size(89, 20)
        Me.txtSMTPNamespace.TabIndex = 6
        Me.txtSMTPNamespace.Visible = False
        '
        'UltraPictureBox5
        '
        Me.UltraPictureBox5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UltraPictureBox5.AutoSize = True
        Me.UltraPictureBox5.BorderShadowColor = System.Drawing.Color.Empty
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraPictureBox5, "")
        Me.UltraPictureBox5.Image = CType(resources.GetObject("UltraPictureBox5.Image"), Object)
        Me.ConfigSettingsManager1.SetKey(Me.UltraPictureBox5, "")
        Me.UltraPictureBox5.Location = New System.Drawing.Point(441, 360)
        Me.UltraPictureBox5.Name = "UltraPictureBox5"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraPictureBox5, Nothing)
        Me.UltraPictureBox5.Size = New System.Drawing.Size(16, 16)
        Me.UltraPictureBox5.TabIndex = 7
        '
        'rdoCoexistoptions
        '
        Me.rdoCoexistoptions.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance135.BackColor = System.Drawing.Color.White
        Appearance135.BackColorDisabled = System.Drawing.Color.White
        Appearance135.FontData.Name = "Segoe UI"
        Appearance135.ForeColor = System.Drawing.Color.Black
        Me.rdoCoexistoptions.Appearance = Appearance135
        Me.rdoCoexistoptions.BackColor = System.Drawing.Color.White
        Me.rdoCoexistoptions.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.rdoCoexistoptions.CheckedIndex = 0
        Me.ConfigSettingsManager1.SetControlGroup(Me.rdoCoexistoptions, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.rdoCoexistoptions, True)
        ValueListItem3.DataValue = "Perform One Time Migration"
        ValueListItem3.DisplayText = "Perform a onetime migration (no coexistence)"
        ValueListItem4.DataValue = "Create Contacts in Source Directory"
        ValueListItem4.DisplayText = "Create contacts/custom recipients in source directory for each migrated recipient"
        Me.rdoCoexistoptions.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem3, ValueListItem4})
        Me.ConfigSettingsManager1.SetKey(Me.rdoCoexistoptions, "")
        Me.rdoCoexistoptions.Location = New System.Drawing.Point(22, 45)
        Me.rdoCoexistoptions.Name = "rdoCoexistoptions"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.rdoCoexistoptions, New String() {"CheckedIndex"})
        Me.rdoCoexistoptions.Size = New System.Drawing.Size(552, 33)
        Me.rdoCoexistoptions.TabIndex = 1
        Me.rdoCoexistoptions.Text = "Perform a onetime migration (no coexistence)"
        Me.rdoCoexistoptions.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'UltraLabel30
        '
        Appearance136.FontData.Name = "Segoe UI"
        Appearance136.ForeColor = System.Drawing.Color.Black
        Appearance136.ImageVAlign = Infragistics.Win.VAlign.Top
        Me.UltraLabel30.Appearance = Appearance136
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel30, "")
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel30, "")
        Me.UltraLabel30.Location = New System.Drawing.Point(0, 7)
        Me.UltraLabel30.Name = "UltraLabel30"
        Me.UltraLabel30.Padding = New System.Drawing.Size(3, 2)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel30, Nothing)
        Me.UltraLabel30.Size = New System.Drawing.Size(651, 43)
        Me.UltraLabel30.TabIndex = 0
        Me.UltraLabel30.Text = "If enabled, each migrated recipient in the source organization will have an object" &
    " created to forward mail to the new recipient in the target organization."
        Me.UltraLabel30.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'grpContactCreation
        '
        Appearance137.BackColor = System.Drawing.Color.Transparent
        Appearance137.BackColorDisabled = System.Drawing.Color.Transparent
        Me.grpContactCreation.Appearance = Appearance137
        Me.ConfigSettingsManager1.SetControlGroup(Me.grpContactCreation, "FrmMig")
        Me.grpContactCreation.Controls.Add(Me.butBrowseForContactLocation)
        Me.grpContactCreation.Controls.Add(Me.txtContactCreateoption)
        Me.grpContactCreation.Controls.Add(Me.rdoContactCreationOptions)
        Me.ConfigSettingsManager1.SetEnabled(Me.grpContactCreation, True)
        Me.grpContactCreation.Enabled = False
        Appearance138.ForeColor = System.Drawing.Color.Black
        Me.grpContactCreation.HeaderAppearance = Appearance138
        Me.ConfigSettingsManager1.SetKey(Me.grpContactCreation, "")
        Me.grpContactCreation.Location = New System.Drawing.Point(41, 147)
        Me.grpContactCreation.Name = "grpContactCreation"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.grpContactCreation, New String() {"Enabled"})
        Me.grpContactCreation.Size = New System.Drawing.Size(543, 97)
        Me.grpContactCreation.TabIndex = 3
        Me.grpContactCreation.Text = "Creation Location"
        Me.grpContactCreation.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'butBrowseForContactLocation
        '
        Me.butBrowseForContactLocation.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance139.AlphaLevel = CType(56, Short)
        Appearance139.BackColorDisabled2 = System.Drawing.Color.Transparent
        Appearance139.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance139.FontData.BoldAsString = "False"
        Appearance139.FontData.UnderlineAsString = "True"
        Appearance139.ForeColor = System.Drawing.Color.Black
        Appearance139.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        Appearance139.Image = My.Resources.Resources.expandallicon
        Appearance139.ImageAlpha = Infragistics.Win.Alpha.Opaque
        Appearance139.ImageHAlign = Infragistics.Win.HAlign.Center
        Appearance139.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance139.TextHAlignAsString = "Center"
        Me.butBrowseForContactLocation.Appearance = Appearance139
        Me.butBrowseForContactLocation.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPCommandButton
        Me.ConfigSettingsManager1.SetControlGroup(Me.butBrowseForContactLocation, "")
        Appearance140.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Appearance140.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance140.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butBrowseForContactLocation.HotTrackAppearance = Appearance140
        Me.ConfigSettingsManager1.SetKey(Me.butBrowseForContactLocation, "")
        Me.butBrowseForContactLocation.Location = New System.Drawing.Point(472, 61)
        Me.butBrowseForContactLocation.Name = "butBrowseForContactLocation"
        Appearance141.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance141.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Appearance141.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butBrowseForContactLocation.PressedAppearance = Appearance141
        Me.ConfigSettingsManager1.SetPropertyNames(Me.butBrowseForContactLocation, Nothing)
        Me.butBrowseForContactLocation.ShowFocusRect = False
        Me.butBrowseForContactLocation.ShowOutline = False
        Me.butBrowseForContactLocation.Size = New System.Drawing.Size(61, 21)
        Me.butBrowseForContactLocation.TabIndex = 2
        Me.butBrowseForContactLocation.Text = "&Select"
        Me.butBrowseForContactLocation.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.butBrowseForContactLocation.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'txtContactCreateoption
        '
        Appearance142.FontData.Name = "Segoe UI"
        Appearance142.ForeColor = System.Drawing.Color.Black
        Appearance142.ForeColorDisabled = System.Drawing.Color.Transparent
        Me.txtContactCreateoption.Appearance = Appearance142
        Me.ConfigSettingsManager1.SetControlGroup(Me.txtContactCreateoption, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.txtContactCreateoption, True)
        Me.ConfigSettingsManager1.SetKey(Me.txtContactCreateoption, "")
        Me.txtContactCreateoption.Location = New System.Drawing.Point(28, 60)
        Me.txtContactCreateoption.Name = "txtContactCreateoption"
        Me.txtContactCreateoption.NullText = "<No location selected>"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.txtContactCreateoption, New String() {"Value"})
        Me.txtContactCreateoption.ReadOnly = True
        Me.txtContactCreateoption.Size = New System.Drawing.Size(416, 23)
        Me.txtContactCreateoption.TabIndex = 1
        Me.txtContactCreateoption.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'rdoContactCreationOptions
        '
        Appearance143.BackColorDisabled = System.Drawing.Color.Transparent
        Appearance143.FontData.Name = "Segoe UI"
        Appearance143.ForeColor = System.Drawing.Color.Black
        Me.rdoContactCreationOptions.Appearance = Appearance143
        Me.rdoContactCreationOptions.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.ConfigSettingsManager1.SetControlGroup(Me.rdoContactCreationOptions, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.rdoContactCreationOptions, True)
    End Sub

End Class
