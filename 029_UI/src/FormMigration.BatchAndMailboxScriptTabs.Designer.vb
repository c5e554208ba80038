Partial Class FormMigration
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponentPart4()
        Dim Appearance334 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance335 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance336 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance337 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance338 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance339 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance340 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance341 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance342 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance343 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance344 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance345 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance346 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance347 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance348 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance349 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance350 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance351 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance352 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance353 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance354 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance355 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance356 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance357 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance358 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMigration))
        Me.UltraExplorerBarContainerControl6.Controls.Add(Me.txtMRMMailboxPolicy)
        Me.UltraExplorerBarContainerControl6.Controls.Add(Me.lblMRMMailboxPolicy)
        Me.UltraExplorerBarContainerControl6.Controls.Add(Me.chkEnableMRMMailboxPolicy)
        Me.ConfigSettingsManager1.SetKey(Me.UltraExplorerBarContainerControl6, "")
        Me.UltraExplorerBarContainerControl6.Location = New System.Drawing.Point(18, 85)
        Me.UltraExplorerBarContainerControl6.Name = "UltraExplorerBarContainerControl6"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraExplorerBarContainerControl6, CType(Nothing, String()))
        Me.UltraExplorerBarContainerControl6.Size = New System.Drawing.Size(504, 0)
        Me.UltraExplorerBarContainerControl6.TabIndex = 1
        Me.UltraExplorerBarContainerControl6.Visible = False
        Appearance334.BackColor = System.Drawing.Color.Transparent
        Me.lblMRM.Appearance = Appearance334
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblMRM, "")
        Me.ConfigSettingsManager1.SetKey(Me.lblMRM, "")
        Me.lblMRM.Location = New System.Drawing.Point(5, 3)
        Me.lblMRM.Name = "lblMRM"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblMRM, CType(Nothing, String()))
        Me.lblMRM.Size = New System.Drawing.Size(482, 95)
        Me.lblMRM.TabIndex = 0
        Me.lblMRM.Text = resources.GetString("lblMRM.Text")
        Appearance335.BackColor = System.Drawing.Color.Transparent
        Me.UltraLabel69.Appearance = Appearance335
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel69, "")
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel69, "")
        Me.UltraLabel69.Location = New System.Drawing.Point(5, 99)
        Me.UltraLabel69.Name = "UltraLabel69"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel69, CType(Nothing, String()))
        Me.UltraLabel69.Size = New System.Drawing.Size(495, 13)
        Me.UltraLabel69.TabIndex = 1
        '
        'chkDisableMRMMailboxPolicy
        '
        Me.chkDisableMRMMailboxPolicy.BackColor = System.Drawing.Color.Transparent
        Me.chkDisableMRMMailboxPolicy.BackColorInternal = System.Drawing.Color.Transparent
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkDisableMRMMailboxPolicy, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkDisableMRMMailboxPolicy, True)
        Me.ConfigSettingsManager1.SetKey(Me.chkDisableMRMMailboxPolicy, "")
        Me.chkDisableMRMMailboxPolicy.Location = New System.Drawing.Point(3, 127)
        Me.chkDisableMRMMailboxPolicy.Name = "chkDisableMRMMailboxPolicy"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkDisableMRMMailboxPolicy, New String() {"checked"})
        Me.chkDisableMRMMailboxPolicy.Size = New System.Drawing.Size(456, 20)
        Me.chkDisableMRMMailboxPolicy.TabIndex = 2
        Me.chkDisableMRMMailboxPolicy.Text = "Disable managed folder mailbox policy for all recipients"
        '
        'butMRMMailboxPolicy
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.butMRMMailboxPolicy, "")
        Me.butMRMMailboxPolicy.Enabled = False
        Me.ConfigSettingsManager1.SetKey(Me.butMRMMailboxPolicy, "")
        Me.butMRMMailboxPolicy.Location = New System.Drawing.Point(455, 172)
        Me.butMRMMailboxPolicy.Name = "butMRMMailboxPolicy"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.butMRMMailboxPolicy, CType(Nothing, String()))
        Me.butMRMMailboxPolicy.Size = New System.Drawing.Size(32, 21)
        Me.butMRMMailboxPolicy.TabIndex = 5
        Me.butMRMMailboxPolicy.Text = "..."
        '
        'txtMRMMailboxPolicy
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.txtMRMMailboxPolicy, "FrmMig")
        Me.txtMRMMailboxPolicy.Enabled = False
        Me.ConfigSettingsManager1.SetEnabled(Me.txtMRMMailboxPolicy, True)
        Me.ConfigSettingsManager1.SetKey(Me.txtMRMMailboxPolicy, "")
        Me.txtMRMMailboxPolicy.Location = New System.Drawing.Point(4, 172)
        Me.txtMRMMailboxPolicy.Name = "txtMRMMailboxPolicy"
        Me.txtMRMMailboxPolicy.NullText = "<No MRM Mailbox Policy Specified>"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.txtMRMMailboxPolicy, New String() {"Text", "Tag"})
        Me.txtMRMMailboxPolicy.ReadOnly = True
        Me.txtMRMMailboxPolicy.Size = New System.Drawing.Size(445, 22)
        Me.txtMRMMailboxPolicy.TabIndex = 4
        '
        'lblMRMMailboxPolicy
        '
        Appearance336.BackColor = System.Drawing.Color.Transparent
        Me.lblMRMMailboxPolicy.Appearance = Appearance336
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblMRMMailboxPolicy, "")
        Me.ConfigSettingsManager1.SetKey(Me.lblMRMMailboxPolicy, "")
        Me.lblMRMMailboxPolicy.Location = New System.Drawing.Point(1, 210)
        Me.lblMRMMailboxPolicy.Name = "lblMRMMailboxPolicy"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblMRMMailboxPolicy, CType(Nothing, String()))
        Me.lblMRMMailboxPolicy.Size = New System.Drawing.Size(486, 52)
        Me.lblMRMMailboxPolicy.TabIndex = 6
        Me.lblMRMMailboxPolicy.Text = "To specify a messaging records management (MRM) policy, select the Enable policy " &
    "check box, and then use the Browse button to select the MRM mailbox policy to be" &
    " associated with target mailboxes. "
        '
        'chkEnableMRMMailboxPolicy
        '
        Me.chkEnableMRMMailboxPolicy.BackColor = System.Drawing.Color.Transparent
        Me.chkEnableMRMMailboxPolicy.BackColorInternal = System.Drawing.Color.Transparent
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkEnableMRMMailboxPolicy, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkEnableMRMMailboxPolicy, True)
        Me.ConfigSettingsManager1.SetKey(Me.chkEnableMRMMailboxPolicy, "")
        Me.chkEnableMRMMailboxPolicy.Location = New System.Drawing.Point(3, 144)
        Me.chkEnableMRMMailboxPolicy.Name = "chkEnableMRMMailboxPolicy"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkEnableMRMMailboxPolicy, New String() {"checked"})
        Me.chkEnableMRMMailboxPolicy.Size = New System.Drawing.Size(455, 22)
        Me.chkEnableMRMMailboxPolicy.TabIndex = 3
        Me.chkEnableMRMMailboxPolicy.Text = "Enable managed folder mailbox policy for all recipients"
        '
        'UltraTabPageControl7
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraTabPageControl7, "")
        Me.UltraTabPageControl7.Controls.Add(Me.PictureBox2)
        Me.UltraTabPageControl7.Controls.Add(Me.lblClearPreBatchScriptValues)
        Me.UltraTabPageControl7.Controls.Add(Me.Label11)
        Me.UltraTabPageControl7.Controls.Add(Me.UltraLabel90)
        Me.UltraTabPageControl7.Controls.Add(Me.butprebatchscriptfile)
        Me.UltraTabPageControl7.Controls.Add(Me.txtprebatchScriptParameters)
        Me.UltraTabPageControl7.Controls.Add(Me.txtprebatchscriptEngine)
        Me.UltraTabPageControl7.Controls.Add(Me.txtprebatchscriptScriptFile)
        Me.UltraTabPageControl7.Controls.Add(Me.chkrunprebatchscript)
        Me.ConfigSettingsManager1.SetKey(Me.UltraTabPageControl7, "")
        Me.UltraTabPageControl7.Location = New System.Drawing.Point(1, 23)
        Me.UltraTabPageControl7.Name = "UltraTabPageControl7"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraTabPageControl7, CType(Nothing, String()))
        Me.UltraTabPageControl7.Size = New System.Drawing.Size(671, 327)
        '
        'PictureBox2
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.PictureBox2, "")
        Me.PictureBox2.Image = My.Resources.Resources.shell_script_icone_8854_96_1_
        Me.ConfigSettingsManager1.SetKey(Me.PictureBox2, "")
        Me.PictureBox2.Location = New System.Drawing.Point(9, 118)
        Me.PictureBox2.Name = "PictureBox2"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.PictureBox2, CType(Nothing, String()))
        Me.PictureBox2.Size = New System.Drawing.Size(56, 48)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox2.TabIndex = 22
        Me.PictureBox2.TabStop = False
        '
        'lblClearPreBatchScriptValues
        '
        Me.lblClearPreBatchScriptValues.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblClearPreBatchScriptValues.AutoSize = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblClearPreBatchScriptValues, "")
        Me.ConfigSettingsManager1.SetKey(Me.lblClearPreBatchScriptValues, "")
        Me.lblClearPreBatchScriptValues.Location = New System.Drawing.Point(162, 235)
        Me.lblClearPreBatchScriptValues.Name = "lblClearPreBatchScriptValues"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblClearPreBatchScriptValues, CType(Nothing, String()))
        Me.lblClearPreBatchScriptValues.Size = New System.Drawing.Size(45, 13)
        Me.lblClearPreBatchScriptValues.TabIndex = 7
        Me.lblClearPreBatchScriptValues.TabStop = True
        Me.lblClearPreBatchScriptValues.Text = "Clear all"
        '
        'Label11
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.Label11, "")
        Me.ConfigSettingsManager1.SetKey(Me.Label11, "")
        Me.Label11.Location = New System.Drawing.Point(6, 13)
        Me.Label11.Name = "Label11"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.Label11, CType(Nothing, String()))
        Me.Label11.Size = New System.Drawing.Size(659, 49)
        Me.Label11.TabIndex = 0
        Me.Label11.Text = resources.GetString("Label11.Text")
        '
        'UltraLabel90
        '
        Appearance337.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance337.FontData.Name = "Segoe UI"
        Appearance337.Image = My.Resources.Resources.Alert_note
        Appearance337.ImageVAlign = Infragistics.Win.VAlign.Top
        Me.UltraLabel90.Appearance = Appearance337
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel90, "")
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel90, "")
        Me.UltraLabel90.Location = New System.Drawing.Point(315, 66)
        Me.UltraLabel90.Name = "UltraLabel90"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel90, CType(Nothing, String()))
        Me.UltraLabel90.Size = New System.Drawing.Size(350, 16)
        Me.UltraLabel90.TabIndex = 2
        Me.UltraLabel90.Text = "This script will execute before the batch of users is migrated."
        Me.UltraLabel90.TextRenderingMode = Infragistics.Win.TextRenderingMode.ClearType
        '
        'butprebatchscriptfile
        '
        Me.butprebatchscriptfile.Anchor = System.Windows.Forms.AnchorStyles.None
        Appearance338.AlphaLevel = CType(56, Short)
        Appearance338.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance338.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance338.FontData.BoldAsString = "False"
        Appearance338.FontData.Name = "Segoe UI"
        Appearance338.FontData.UnderlineAsString = "True"
        Appearance338.ForeColor = System.Drawing.Color.Black
        Appearance338.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        Appearance338.Image = My.Resources.Resources.expandallicon
        Appearance338.ImageAlpha = Infragistics.Win.Alpha.Opaque
        Appearance338.ImageHAlign = Infragistics.Win.HAlign.Right
        Appearance338.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance338.TextHAlignAsString = "Center"
        Me.butprebatchscriptfile.Appearance = Appearance338
        Me.butprebatchscriptfile.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Button3D
        Me.ConfigSettingsManager1.SetControlGroup(Me.butprebatchscriptfile, "")
        Appearance339.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Appearance339.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance339.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Me.butprebatchscriptfile.HotTrackAppearance = Appearance339
        Me.ConfigSettingsManager1.SetKey(Me.butprebatchscriptfile, "")
        Me.butprebatchscriptfile.Location = New System.Drawing.Point(523, 148)
        Me.butprebatchscriptfile.Name = "butprebatchscriptfile"
        Appearance340.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance340.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Appearance340.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Me.butprebatchscriptfile.PressedAppearance = Appearance340
        Me.ConfigSettingsManager1.SetPropertyNames(Me.butprebatchscriptfile, CType(Nothing, String()))
        Me.butprebatchscriptfile.ShowFocusRect = False
        Me.butprebatchscriptfile.ShowOutline = False
        Me.butprebatchscriptfile.Size = New System.Drawing.Size(69, 23)
        Me.butprebatchscriptfile.TabIndex = 5
        Me.butprebatchscriptfile.Text = "&Browse"
        Me.butprebatchscriptfile.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.butprebatchscriptfile.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'txtprebatchScriptParameters
        '
        Me.txtprebatchScriptParameters.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.txtprebatchScriptParameters.BackColor = System.Drawing.Color.Transparent
        Me.ConfigSettingsManager1.SetControlGroup(Me.txtprebatchScriptParameters, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.txtprebatchScriptParameters, True)
        Me.txtprebatchScriptParameters.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.txtprebatchScriptParameters, "")
        Me.txtprebatchScriptParameters.Location = New System.Drawing.Point(40, 200)
        Me.txtprebatchScriptParameters.Margin = New System.Windows.Forms.Padding(4)
        Me.txtprebatchScriptParameters.Name = "txtprebatchScriptParameters"
        Me.txtprebatchScriptParameters.OptionName = "Script parameters"
        Me.txtprebatchScriptParameters.OptionNameBackColor = System.Drawing.Color.Empty
        Me.txtprebatchScriptParameters.OptionValue = ""
        Me.txtprebatchScriptParameters.OptionValueBackcolor = System.Drawing.Color.Empty
        Me.txtprebatchScriptParameters.Padding = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.txtprebatchScriptParameters, New String() {"OptionValue"})
        Me.txtprebatchScriptParameters.Size = New System.Drawing.Size(559, 28)
        Me.txtprebatchScriptParameters.TabIndex = 6
        '
        'txtprebatchscriptEngine
        '
        Me.txtprebatchscriptEngine.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.txtprebatchscriptEngine.BackColor = System.Drawing.Color.Transparent
        Me.ConfigSettingsManager1.SetControlGroup(Me.txtprebatchscriptEngine, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.txtprebatchscriptEngine, True)
        Me.txtprebatchscriptEngine.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.txtprebatchscriptEngine, "")
        Me.txtprebatchscriptEngine.Location = New System.Drawing.Point(68, 145)
        Me.txtprebatchscriptEngine.Margin = New System.Windows.Forms.Padding(4)
        Me.txtprebatchscriptEngine.Name = "txtprebatchscriptEngine"
        Me.txtprebatchscriptEngine.OptionName = "Script engine"
        Me.txtprebatchscriptEngine.OptionNameBackColor = System.Drawing.Color.Empty
        Me.txtprebatchscriptEngine.OptionValue = ""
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
        Me.txtprebatchscriptScriptFile.Location = New System.Drawing.Point(82, 118)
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
        Appearance341.FontData.Name = "Segoe UI"
        Me.chkrunprebatchscript.Appearance = Appearance341
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkrunprebatchscript, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkrunprebatchscript, True)
        Me.ConfigSettingsManager1.SetKey(Me.chkrunprebatchscript, "checked")
        Me.chkrunprebatchscript.Location = New System.Drawing.Point(6, 65)
        Me.chkrunprebatchscript.Name = "chkrunprebatchscript"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkrunprebatchscript, New String() {"checked"})
        Me.chkrunprebatchscript.Size = New System.Drawing.Size(247, 17)
        Me.chkrunprebatchscript.TabIndex = 1
        Me.chkrunprebatchscript.Text = "Run Pre-batch script"
        Me.chkrunprebatchscript.TextRenderingMode = Infragistics.Win.TextRenderingMode.ClearType
        '
        'UltraTabPageControl23
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraTabPageControl23, "")
        Me.UltraTabPageControl23.Controls.Add(Me.UltraGroupBox19)
        Me.ConfigSettingsManager1.SetKey(Me.UltraTabPageControl23, "")
        Me.UltraTabPageControl23.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl23.Name = "UltraTabPageControl23"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraTabPageControl23, CType(Nothing, String()))
        Me.UltraTabPageControl23.Size = New System.Drawing.Size(671, 327)
        '
        'UltraGroupBox19
        '
        Me.UltraGroupBox19.BorderStyle = Infragistics.Win.Misc.GroupBoxBorderStyle.RectangularSolid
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
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraGroupBox19, CType(Nothing, String()))
        Me.UltraGroupBox19.Size = New System.Drawing.Size(671, 327)
        Me.UltraGroupBox19.TabIndex = 0
        '
        'PictureBox3
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.PictureBox3, "")
        Me.PictureBox3.Image = My.Resources.Resources.shell_script_icone_8854_96_1_
        Me.ConfigSettingsManager1.SetKey(Me.PictureBox3, "")
        Me.PictureBox3.Location = New System.Drawing.Point(9, 118)
        Me.PictureBox3.Name = "PictureBox3"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.PictureBox3, CType(Nothing, String()))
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
        Me.lblClearPreMailboxScriptValues.Location = New System.Drawing.Point(161, 235)
        Me.lblClearPreMailboxScriptValues.Name = "lblClearPreMailboxScriptValues"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblClearPreMailboxScriptValues, CType(Nothing, String()))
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
        Me.ConfigSettingsManager1.SetPropertyNames(Me.Label10, CType(Nothing, String()))
        Me.Label10.Size = New System.Drawing.Size(659, 49)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = resources.GetString("Label10.Text")
        '
        'butPreShowParameters
        '
        Me.butPreShowParameters.Anchor = System.Windows.Forms.AnchorStyles.None
        Appearance342.AlphaLevel = CType(56, Short)
        Appearance342.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance342.FontData.BoldAsString = "False"
        Appearance342.FontData.Name = "Segoe UI"
        Appearance342.FontData.UnderlineAsString = "True"
        Appearance342.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        Appearance342.Image = My.Resources.Resources.expandallicon
        Appearance342.ImageAlpha = Infragistics.Win.Alpha.Opaque
        Appearance342.ImageHAlign = Infragistics.Win.HAlign.Right
        Appearance342.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance342.TextHAlignAsString = "Center"
        Appearance342.ThemedElementAlpha = Infragistics.Win.Alpha.Opaque
        Me.butPreShowParameters.Appearance = Appearance342
        Me.butPreShowParameters.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Button3D
        Me.ConfigSettingsManager1.SetControlGroup(Me.butPreShowParameters, "")
        Me.butPreShowParameters.Enabled = False
        Appearance343.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Appearance343.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance343.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Me.butPreShowParameters.HotTrackAppearance = Appearance343
        Me.ConfigSettingsManager1.SetKey(Me.butPreShowParameters, "")
        Me.butPreShowParameters.Location = New System.Drawing.Point(474, 235)
        Me.butPreShowParameters.Name = "butPreShowParameters"
        Appearance344.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance344.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Appearance344.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Me.butPreShowParameters.PressedAppearance = Appearance344
        Me.ConfigSettingsManager1.SetPropertyNames(Me.butPreShowParameters, CType(Nothing, String()))
        Me.butPreShowParameters.ShowFocusRect = False
        Me.butPreShowParameters.ShowOutline = False
        Me.butPreShowParameters.Size = New System.Drawing.Size(123, 21)
        Me.butPreShowParameters.TabIndex = 9
        Me.butPreShowParameters.Text = "&Show Parameters"
        Me.butPreShowParameters.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.butPreShowParameters.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'UltraLabel80
        '
        Appearance345.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance345.FontData.Name = "Segoe UI"
        Appearance345.Image = My.Resources.Resources.Alert_note
        Appearance345.ImageVAlign = Infragistics.Win.VAlign.Top
        Me.UltraLabel80.Appearance = Appearance345
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel80, "")
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel80, "")
        Me.UltraLabel80.Location = New System.Drawing.Point(315, 66)
        Me.UltraLabel80.Name = "UltraLabel80"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel80, CType(Nothing, String()))
        Me.UltraLabel80.Size = New System.Drawing.Size(350, 16)
        Me.UltraLabel80.TabIndex = 2
        Me.UltraLabel80.Text = "This script will execute before each Exchange mailbox is migrated."
        Me.UltraLabel80.TextRenderingMode = Infragistics.Win.TextRenderingMode.ClearType
        '
        'butPreScriptBrowseFile
        '
        Me.butPreScriptBrowseFile.Anchor = System.Windows.Forms.AnchorStyles.None
        Appearance346.AlphaLevel = CType(56, Short)
        Appearance346.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance346.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance346.FontData.BoldAsString = "False"
        Appearance346.FontData.Name = "Segoe UI"
        Appearance346.FontData.UnderlineAsString = "True"
        Appearance346.ForeColor = System.Drawing.Color.Black
        Appearance346.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        Appearance346.Image = My.Resources.Resources.expandallicon
        Appearance346.ImageAlpha = Infragistics.Win.Alpha.Opaque
        Appearance346.ImageHAlign = Infragistics.Win.HAlign.Right
        Appearance346.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance346.TextHAlignAsString = "Center"
        Me.butPreScriptBrowseFile.Appearance = Appearance346
        Me.butPreScriptBrowseFile.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Button3D
        Me.ConfigSettingsManager1.SetControlGroup(Me.butPreScriptBrowseFile, "")
        Appearance347.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Appearance347.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance347.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Me.butPreScriptBrowseFile.HotTrackAppearance = Appearance347
        Me.ConfigSettingsManager1.SetKey(Me.butPreScriptBrowseFile, "")
        Me.butPreScriptBrowseFile.Location = New System.Drawing.Point(522, 148)
        Me.butPreScriptBrowseFile.Name = "butPreScriptBrowseFile"
        Appearance348.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance348.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Appearance348.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Me.butPreScriptBrowseFile.PressedAppearance = Appearance348
        Me.ConfigSettingsManager1.SetPropertyNames(Me.butPreScriptBrowseFile, CType(Nothing, String()))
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
        Appearance349.FontData.Name = "Segoe UI"
        Me.chkWaitForPreScripting.Appearance = Appearance349
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkWaitForPreScripting, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkWaitForPreScripting, True)
        Me.ConfigSettingsManager1.SetKey(Me.chkWaitForPreScripting, "")
        Me.chkWaitForPreScripting.Location = New System.Drawing.Point(24, 88)
        Me.chkWaitForPreScripting.Name = "chkWaitForPreScripting"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkWaitForPreScripting, New String() {"checked"})
        Me.chkWaitForPreScripting.Size = New System.Drawing.Size(274, 18)
        Me.chkWaitForPreScripting.TabIndex = 3
        Me.chkWaitForPreScripting.Text = "Wait for script to execute before continuing"
        Me.chkWaitForPreScripting.TextRenderingMode = Infragistics.Win.TextRenderingMode.ClearType
        '
        'txtPreScriptParameters
        '
        Me.txtPreScriptParameters.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.txtPreScriptParameters.BackColor = System.Drawing.Color.Transparent
        Me.ConfigSettingsManager1.SetControlGroup(Me.txtPreScriptParameters, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.txtPreScriptParameters, True)
        Me.txtPreScriptParameters.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.txtPreScriptParameters, "")
        Me.txtPreScriptParameters.Location = New System.Drawing.Point(40, 200)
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
        Me.txtPreScriptEngine.Location = New System.Drawing.Point(67, 145)
        Me.txtPreScriptEngine.Margin = New System.Windows.Forms.Padding(4)
        Me.txtPreScriptEngine.Name = "txtPreScriptEngine"
        Me.txtPreScriptEngine.OptionName = "Script engine"
        Me.txtPreScriptEngine.OptionNameBackColor = System.Drawing.Color.Empty
        Me.txtPreScriptEngine.OptionValue = ""
        Me.txtPreScriptEngine.OptionValueBackcolor = System.Drawing.Color.Empty
        Me.txtPreScriptEngine.Padding = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.txtPreScriptEngine, New String() {"OptionValue"})
        Me.txtPreScriptEngine.Size = New System.Drawing.Size(449, 28)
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
        Me.txtPreScriptFile.Location = New System.Drawing.Point(81, 118)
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
        Appearance350.FontData.Name = "Segoe UI"
        Me.chkRunPreScript.Appearance = Appearance350
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkRunPreScript, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkRunPreScript, True)
        Me.ConfigSettingsManager1.SetKey(Me.chkRunPreScript, "")
        Me.chkRunPreScript.Location = New System.Drawing.Point(6, 65)
        Me.chkRunPreScript.Name = "chkRunPreScript"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkRunPreScript, New String() {"checked"})
        Me.chkRunPreScript.Size = New System.Drawing.Size(247, 17)
        Me.chkRunPreScript.TabIndex = 1
        Me.chkRunPreScript.Text = "Run Pre-mailbox script"
        Me.chkRunPreScript.TextRenderingMode = Infragistics.Win.TextRenderingMode.ClearType
        '
        'UltraTabPageControl24
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraTabPageControl24, "")
        Me.UltraTabPageControl24.Controls.Add(Me.UltraGroupBox20)
        Me.ConfigSettingsManager1.SetKey(Me.UltraTabPageControl24, "")
        Me.UltraTabPageControl24.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl24.Name = "UltraTabPageControl24"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraTabPageControl24, CType(Nothing, String()))
        Me.UltraTabPageControl24.Size = New System.Drawing.Size(671, 327)
        '
        'UltraGroupBox20
        '
        Me.UltraGroupBox20.BorderStyle = Infragistics.Win.Misc.GroupBoxBorderStyle.RectangularSolid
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
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraGroupBox20, CType(Nothing, String()))
        Me.UltraGroupBox20.Size = New System.Drawing.Size(671, 327)
        Me.UltraGroupBox20.TabIndex = 0
        '
        'PictureBox4
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.PictureBox4, "")
        Me.PictureBox4.Image = My.Resources.Resources.shell_script_icone_8854_96_1_
        Me.ConfigSettingsManager1.SetKey(Me.PictureBox4, "")
        Me.PictureBox4.Location = New System.Drawing.Point(9, 118)
        Me.PictureBox4.Name = "PictureBox4"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.PictureBox4, CType(Nothing, String()))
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
        Me.lblClearPostMailboxScriptValues.Location = New System.Drawing.Point(161, 235)
        Me.lblClearPostMailboxScriptValues.Name = "lblClearPostMailboxScriptValues"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblClearPostMailboxScriptValues, CType(Nothing, String()))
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
        Me.ConfigSettingsManager1.SetPropertyNames(Me.Label9, CType(Nothing, String()))
        Me.Label9.Size = New System.Drawing.Size(659, 49)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = resources.GetString("Label9.Text")
        '
        'butPostShowParameters
        '
        Me.butPostShowParameters.Anchor = System.Windows.Forms.AnchorStyles.None
        Appearance351.AlphaLevel = CType(56, Short)
        Appearance351.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance351.FontData.BoldAsString = "False"
        Appearance351.FontData.Name = "Segoe UI"
        Appearance351.FontData.UnderlineAsString = "True"
        Appearance351.ForeColor = System.Drawing.Color.Black
        Appearance351.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        Appearance351.Image = My.Resources.Resources.expandallicon
        Appearance351.ImageAlpha = Infragistics.Win.Alpha.Opaque
        Appearance351.ImageHAlign = Infragistics.Win.HAlign.Right
        Appearance351.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance351.TextHAlignAsString = "Center"
        Me.butPostShowParameters.Appearance = Appearance351
        Me.butPostShowParameters.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Button3D
        Me.ConfigSettingsManager1.SetControlGroup(Me.butPostShowParameters, "")
        Me.butPostShowParameters.Enabled = False
        Me.butPostShowParameters.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Appearance352.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Appearance352.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance352.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Me.butPostShowParameters.HotTrackAppearance = Appearance352
        Me.ConfigSettingsManager1.SetKey(Me.butPostShowParameters, "")
        Me.butPostShowParameters.Location = New System.Drawing.Point(474, 235)
        Me.butPostShowParameters.Name = "butPostShowParameters"
        Appearance353.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance353.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Appearance353.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Me.butPostShowParameters.PressedAppearance = Appearance353
        Me.ConfigSettingsManager1.SetPropertyNames(Me.butPostShowParameters, CType(Nothing, String()))
        Me.butPostShowParameters.ShowFocusRect = False
        Me.butPostShowParameters.ShowOutline = False
        Me.butPostShowParameters.Size = New System.Drawing.Size(123, 21)
        Me.butPostShowParameters.TabIndex = 9
        Me.butPostShowParameters.Text = "&Show Parameters"
        Me.butPostShowParameters.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.butPostShowParameters.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'UltraLabel81
        '
        Appearance354.FontData.Name = "Segoe UI"
        Appearance354.Image = My.Resources.Resources.Alert_note
        Appearance354.ImageVAlign = Infragistics.Win.VAlign.Top
        Me.UltraLabel81.Appearance = Appearance354
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel81, "")
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel81, "")
        Me.UltraLabel81.Location = New System.Drawing.Point(316, 65)
        Me.UltraLabel81.Name = "UltraLabel81"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel81, CType(Nothing, String()))
        Me.UltraLabel81.Size = New System.Drawing.Size(349, 21)
        Me.UltraLabel81.TabIndex = 2
        Me.UltraLabel81.Text = "This script will execute after each Exchange mailbox is migrated."
        Me.UltraLabel81.TextRenderingMode = Infragistics.Win.TextRenderingMode.ClearType
        '
        'butBrowsePostScriptFile
        '
        Me.butBrowsePostScriptFile.Anchor = System.Windows.Forms.AnchorStyles.None
        Appearance355.AlphaLevel = CType(56, Short)
        Appearance355.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance355.FontData.BoldAsString = "False"
        Appearance355.FontData.Name = "Segoe UI"
        Appearance355.FontData.UnderlineAsString = "True"
        Appearance355.ForeColor = System.Drawing.Color.Black
        Appearance355.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        Appearance355.Image = My.Resources.Resources.expandallicon
        Appearance355.ImageAlpha = Infragistics.Win.Alpha.Opaque
        Appearance355.ImageHAlign = Infragistics.Win.HAlign.Right
        Appearance355.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance355.TextHAlignAsString = "Center"
        Me.butBrowsePostScriptFile.Appearance = Appearance355
        Me.butBrowsePostScriptFile.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Button3D
        Me.ConfigSettingsManager1.SetControlGroup(Me.butBrowsePostScriptFile, "")
        Appearance356.AlphaLevel = CType(56, Short)
        Appearance356.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance356.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance356.FontData.BoldAsString = "False"
        Appearance356.FontData.UnderlineAsString = "True"
        Appearance356.ForeColor = System.Drawing.Color.Black
        Appearance356.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        Appearance356.Image = My.Resources.Resources.expandallicon
        Appearance356.ImageAlpha = Infragistics.Win.Alpha.Opaque
        Appearance356.ImageHAlign = Infragistics.Win.HAlign.Right
        Appearance356.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance356.TextHAlignAsString = "Center"
        Appearance356.TextVAlignAsString = "Middle"
        Me.butBrowsePostScriptFile.HotTrackAppearance = Appearance356
        Me.ConfigSettingsManager1.SetKey(Me.butBrowsePostScriptFile, "")
        Me.butBrowsePostScriptFile.Location = New System.Drawing.Point(522, 148)
        Me.butBrowsePostScriptFile.Name = "butBrowsePostScriptFile"
        Appearance357.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance357.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Appearance357.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Me.butBrowsePostScriptFile.PressedAppearance = Appearance357
        Me.ConfigSettingsManager1.SetPropertyNames(Me.butBrowsePostScriptFile, CType(Nothing, String()))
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
        Appearance358.FontData.Name = "Segoe UI"
        Me.chkWaitforPostScript.Appearance = Appearance358
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkWaitforPostScript, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkWaitforPostScript, True)
        Me.ConfigSettingsManager1.SetKey(Me.chkWaitforPostScript, "")
        Me.chkWaitforPostScript.Location = New System.Drawing.Point(24, 88)
        Me.chkWaitforPostScript.Name = "chkWaitforPostScript"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkWaitforPostScript, New String() {"checked"})
        Me.chkWaitforPostScript.Size = New System.Drawing.Size(274, 18)
        Me.chkWaitforPostScript.TabIndex = 3
        Me.chkWaitforPostScript.Text = "Wait for script to execute before continuing"
        Me.chkWaitforPostScript.TextRenderingMode = Infragistics.Win.TextRenderingMode.ClearType
        '
        'txtPostScriptParameters
        '
        Me.txtPostScriptParameters.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.txtPostScriptParameters.BackColor = System.Drawing.Color.Transparent
        Me.ConfigSettingsManager1.SetControlGroup(Me.txtPostScriptParameters, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.txtPostScriptParameters, True)
        Me.txtPostScriptParameters.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.txtPostScriptParameters, "")
        Me.txtPostScriptParameters.Location = New System.Drawing.Point(40, 200)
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
        Me.txtPostScriptEngine.Location = New System.Drawing.Point(67, 145)
        Me.txtPostScriptEngine.Margin = New System.Windows.Forms.Padding(4)
        Me.txtPostScriptEngine.Name = "txtPostScriptEngine"
        Me.txtPostScriptEngine.OptionName = "Script engine"
        Me.txtPostScriptEngine.OptionNameBackColor = System.Drawing.Color.Empty
        Me.txtPostScriptEngine.OptionValue = ""
        Me.txtPostScriptEngine.OptionValueBackcolor = System.Drawing.Color.Empty
        Me.txtPostScriptEngine.Padding = New System.Windows.Forms.Padding(3, 3, 3, 0)
    End Sub
End Class
