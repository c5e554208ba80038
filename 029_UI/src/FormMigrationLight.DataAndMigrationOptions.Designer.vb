Partial Class FormMigrationLight
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart11()
        Dim Appearance31 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance10 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance12 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance14 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance15 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance16 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance17 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance18 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance19 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance20 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance21 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance22 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance23 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance24 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraTab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab2 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab3 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab4 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab5 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim Appearance25 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance26 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance27 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraToolTipInfo3 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Manage a list of CASs or shared names that should not be used when migrating.", Infragistics.Win.ToolTipImage.[Default], "Exclude servers or names from use", Infragistics.Win.DefaultableBoolean.[Default])
        Dim UltraToolTipInfo4 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Manage a list of CASs or shared names that should not be used when migrating.", Infragistics.Win.ToolTipImage.[Default], "Exclude servers or names from use", Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance28 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance29 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance30 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMigrationLight))
        Me.pageMailDataOptions.Controls.Add(Me.chkDoNotMigOverMSGDays)
        Me.pageMailDataOptions.Controls.Add(Me.chkDoNotMigOverMSGSize)
        Me.pageMailDataOptions.Controls.Add(Me.chkMigRules)
        Me.pageMailDataOptions.Controls.Add(Me.chkMigSendOnBehalfOF)
        Me.pageMailDataOptions.Controls.Add(Me.chkMigDelegates)
        Me.pageMailDataOptions.Controls.Add(Me.chkMigFoldersAndData)
        Me.pageMailDataOptions.Controls.Add(Me.UltraLabel19)
        Me.pageMailDataOptions.Controls.Add(Me.lblDataMigrationOptions)
        Me.pageMailDataOptions.Controls.Add(Me.lblMigrateOnBehalfOfRights)
        Me.ConfigSettingsManager1.SetKey(Me.pageMailDataOptions, "")
        Me.pageMailDataOptions.Location = New System.Drawing.Point(-10000, -10000)
        Me.pageMailDataOptions.Name = "pageMailDataOptions"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.pageMailDataOptions, CType(Nothing, String()))
        Me.pageMailDataOptions.Size = New System.Drawing.Size(712, 519)
        Me.pageMailDataOptions.Tag = "6"
        '
        'lblMessageClassExclusionsAreInUse
        '
        Me.lblMessageClassExclusionsAreInUse.AutoSize = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblMessageClassExclusionsAreInUse, "")
        Me.lblMessageClassExclusionsAreInUse.ForeColor = System.Drawing.Color.Firebrick
        Me.ConfigSettingsManager1.SetKey(Me.lblMessageClassExclusionsAreInUse, "")
        Me.lblMessageClassExclusionsAreInUse.Location = New System.Drawing.Point(322, 436)
        Me.lblMessageClassExclusionsAreInUse.Name = "lblMessageClassExclusionsAreInUse"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblMessageClassExclusionsAreInUse, CType(Nothing, String()))
        Me.lblMessageClassExclusionsAreInUse.Size = New System.Drawing.Size(106, 13)
        Me.lblMessageClassExclusionsAreInUse.TabIndex = 20
        Me.lblMessageClassExclusionsAreInUse.Text = "Exclusions are in use"
        Me.lblMessageClassExclusionsAreInUse.Visible = False
        '
        'btnCustomMessageTypeExclusions
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.btnCustomMessageTypeExclusions, "")
        Me.ConfigSettingsManager1.SetKey(Me.btnCustomMessageTypeExclusions, "")
        Me.btnCustomMessageTypeExclusions.Location = New System.Drawing.Point(21, 430)
        Me.btnCustomMessageTypeExclusions.Name = "btnCustomMessageTypeExclusions"
        Me.btnCustomMessageTypeExclusions.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2010Blue
        Me.ConfigSettingsManager1.SetPropertyNames(Me.btnCustomMessageTypeExclusions, CType(Nothing, String()))
        Me.btnCustomMessageTypeExclusions.Size = New System.Drawing.Size(284, 24)
        Me.btnCustomMessageTypeExclusions.TabIndex = 19
        Me.btnCustomMessageTypeExclusions.Values.Text = "Configure Custom Message Type Exclusions"
        '
        'chkAutoStartStageTwo
        '
        Appearance31.FontData.BoldAsString = "True"
        Appearance31.FontData.Name = "Segoe UI"
        Me.chkAutoStartStageTwo.Appearance = Appearance31
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkAutoStartStageTwo, "")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkAutoStartStageTwo, True)
        Me.chkAutoStartStageTwo.Enabled = False
        Me.ConfigSettingsManager1.SetKey(Me.chkAutoStartStageTwo, "")
        Me.chkAutoStartStageTwo.Location = New System.Drawing.Point(48, 304)
        Me.chkAutoStartStageTwo.Name = "chkAutoStartStageTwo"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkAutoStartStageTwo, New String() {"Checked"})
        Me.chkAutoStartStageTwo.Size = New System.Drawing.Size(401, 18)
        Me.chkAutoStartStageTwo.TabIndex = 18
        Me.chkAutoStartStageTwo.Text = "Automatically start backfill stage after cutover pass completes."
        Me.chkAutoStartStageTwo.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'btnConfigureBackgroundMigrator
        '
        Me.btnConfigureBackgroundMigrator.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance1.AlphaLevel = CType(56, Short)
        Appearance1.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance1.FontData.BoldAsString = "False"
        Appearance1.FontData.Name = "Segoe UI"
        Appearance1.FontData.UnderlineAsString = "True"
        Appearance1.ForeColor = System.Drawing.Color.Black
        Appearance1.ForegroundAlpha = Infragistics.Win.Alpha.UseAlphaLevel
        Appearance1.Image = My.Resources.Resources.import_selections_from_file
        Appearance1.ImageAlpha = Infragistics.Win.Alpha.UseAlphaLevel
        Appearance1.ImageHAlign = Infragistics.Win.HAlign.Center
        Appearance1.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance1.TextHAlignAsString = "Center"
        Me.btnConfigureBackgroundMigrator.Appearance = Appearance1
        Me.btnConfigureBackgroundMigrator.ButtonStyle = Infragistics.Win.UIElementButtonStyle.FlatBorderless
        Me.ConfigSettingsManager1.SetControlGroup(Me.btnConfigureBackgroundMigrator, "")
        Me.btnConfigureBackgroundMigrator.Enabled = False
        Appearance2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Appearance2.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.btnConfigureBackgroundMigrator.HotTrackAppearance = Appearance2
        Me.ConfigSettingsManager1.SetKey(Me.btnConfigureBackgroundMigrator, "")
        Me.btnConfigureBackgroundMigrator.Location = New System.Drawing.Point(666, 444)
        Me.btnConfigureBackgroundMigrator.Name = "btnConfigureBackgroundMigrator"
        Appearance3.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance3.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Appearance3.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.btnConfigureBackgroundMigrator.PressedAppearance = Appearance3
        Me.ConfigSettingsManager1.SetPropertyNames(Me.btnConfigureBackgroundMigrator, CType(Nothing, String()))
        Me.btnConfigureBackgroundMigrator.ShowFocusRect = False
        Me.btnConfigureBackgroundMigrator.ShowOutline = False
        Me.btnConfigureBackgroundMigrator.Size = New System.Drawing.Size(15, 22)
        Me.btnConfigureBackgroundMigrator.TabIndex = 21
        Me.btnConfigureBackgroundMigrator.Text = "Configure Background Options"
        Me.btnConfigureBackgroundMigrator.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.btnConfigureBackgroundMigrator.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.btnConfigureBackgroundMigrator.Visible = False
        '
        'txtMessageDays
        '
        Appearance4.FontData.Name = "Segoe UI"
        Me.txtMessageDays.Appearance = Appearance4
        Me.ConfigSettingsManager1.SetControlGroup(Me.txtMessageDays, "FrmMig")
        Me.txtMessageDays.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.Office2007
        Me.ConfigSettingsManager1.SetEnabled(Me.txtMessageDays, True)
        Me.txtMessageDays.Enabled = False
        Me.ConfigSettingsManager1.SetKey(Me.txtMessageDays, "")
        Me.txtMessageDays.Location = New System.Drawing.Point(360, 170)
        Me.txtMessageDays.MaxValue = 18250
        Me.txtMessageDays.MinValue = -1
        Me.txtMessageDays.Name = "txtMessageDays"
        Me.txtMessageDays.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.txtMessageDays, New String() {"Value"})
        Me.txtMessageDays.Size = New System.Drawing.Size(121, 23)
        Me.txtMessageDays.SpinButtonDisplayStyle = Infragistics.Win.ButtonDisplayStyle.OnMouseEnter
        Me.txtMessageDays.TabIndex = 12
        '
        'txtMessageSize
        '
        Appearance5.FontData.Name = "Segoe UI"
        Me.txtMessageSize.Appearance = Appearance5
        Me.ConfigSettingsManager1.SetControlGroup(Me.txtMessageSize, "")
        Me.txtMessageSize.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.Office2007
        Me.ConfigSettingsManager1.SetEnabled(Me.txtMessageSize, True)
        Me.txtMessageSize.Enabled = False
        Me.ConfigSettingsManager1.SetKey(Me.txtMessageSize, "")
        Me.txtMessageSize.Location = New System.Drawing.Point(564, 263)
        Me.txtMessageSize.MinValue = 0
        Me.txtMessageSize.Name = "txtMessageSize"
        Me.txtMessageSize.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.txtMessageSize, New String() {"Value"})
        Me.txtMessageSize.Size = New System.Drawing.Size(121, 23)
        Me.txtMessageSize.SpinButtonDisplayStyle = Infragistics.Win.ButtonDisplayStyle.OnMouseEnter
        Me.txtMessageSize.TabIndex = 14
        Me.txtMessageSize.Value = 1
        Me.txtMessageSize.Visible = False
        '
        'lblBackgroundMIgrator
        '
        Appearance6.FontData.Name = "Segoe UI"
        Me.lblBackgroundMIgrator.Appearance = Appearance6
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblBackgroundMIgrator, "")
        Me.lblBackgroundMIgrator.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.lblBackgroundMIgrator, "")
        Me.lblBackgroundMIgrator.Location = New System.Drawing.Point(48, 254)
        Me.lblBackgroundMIgrator.Name = "lblBackgroundMIgrator"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblBackgroundMIgrator, CType(Nothing, String()))
        Me.lblBackgroundMIgrator.Size = New System.Drawing.Size(504, 44)
        Me.lblBackgroundMIgrator.TabIndex = 17
        Me.lblBackgroundMIgrator.Text = resources.GetString("lblBackgroundMIgrator.Text")
        Me.lblBackgroundMIgrator.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'lblDoNotMigrateOlderMessage
        '
        Appearance7.FontData.Name = "Segoe UI"
        Me.lblDoNotMigrateOlderMessage.Appearance = Appearance7
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblDoNotMigrateOlderMessage, "")
        Me.lblDoNotMigrateOlderMessage.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.lblDoNotMigrateOlderMessage, "")
        Me.lblDoNotMigrateOlderMessage.Location = New System.Drawing.Point(32, 199)
        Me.lblDoNotMigrateOlderMessage.Name = "lblDoNotMigrateOlderMessage"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblDoNotMigrateOlderMessage, CType(Nothing, String()))
        Me.lblDoNotMigrateOlderMessage.Size = New System.Drawing.Size(529, 29)
        Me.lblDoNotMigrateOlderMessage.TabIndex = 15
        Me.lblDoNotMigrateOlderMessage.Text = "This option controls if the application should not migrate messages that are olde" & _
            "r than the specified days" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "NOTE:  Calendar, Task, Contact, Journa" & _
            "l, and Notes are always copied, regardless of age."
        Me.lblDoNotMigrateOlderMessage.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'lblDoNotMigrateOverSpecifiedSize
        '
        Appearance8.FontData.Name = "Segoe UI"
        Me.lblDoNotMigrateOverSpecifiedSize.Appearance = Appearance8
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblDoNotMigrateOverSpecifiedSize, "")
        Me.lblDoNotMigrateOverSpecifiedSize.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.lblDoNotMigrateOverSpecifiedSize, "")
        Me.lblDoNotMigrateOverSpecifiedSize.Location = New System.Drawing.Point(545, 246)
        Me.lblDoNotMigrateOverSpecifiedSize.Name = "lblDoNotMigrateOverSpecifiedSize"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblDoNotMigrateOverSpecifiedSize, CType(Nothing, String()))
        Me.lblDoNotMigrateOverSpecifiedSize.Size = New System.Drawing.Size(500, 16)
        Me.lblDoNotMigrateOverSpecifiedSize.TabIndex = 11
        Me.lblDoNotMigrateOverSpecifiedSize.Text = "This option controls if the application should not migrate message that are large" & _
            "r than the specified size in K"
        Me.lblDoNotMigrateOverSpecifiedSize.Visible = False
        '
        'lblMailboxDelegates
        '
        Appearance9.FontData.Name = "Segoe UI"
        Me.lblMailboxDelegates.Appearance = Appearance9
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblMailboxDelegates, "")
        Me.lblMailboxDelegates.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.lblMailboxDelegates, "")
        Me.lblMailboxDelegates.Location = New System.Drawing.Point(574, 198)
        Me.lblMailboxDelegates.Name = "lblMailboxDelegates"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblMailboxDelegates, CType(Nothing, String()))
        Me.lblMailboxDelegates.Size = New System.Drawing.Size(528, 14)
        Me.lblMailboxDelegates.TabIndex = 7
        Me.lblMailboxDelegates.Text = "This option controls if the application should preserve mailbox folder permissio" & _
            "ns during the migration"
        Me.lblMailboxDelegates.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        Me.lblMailboxDelegates.Visible = False
        '
        'lblMailboxRules
        '
        Appearance10.FontData.Name = "Segoe UI"
        Me.lblMailboxRules.Appearance = Appearance10
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblMailboxRules, "")
        Me.lblMailboxRules.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.lblMailboxRules, "")
        Me.lblMailboxRules.Location = New System.Drawing.Point(37, 140)
        Me.lblMailboxRules.Name = "lblMailboxRules"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblMailboxRules, CType(Nothing, String()))
        Me.lblMailboxRules.Size = New System.Drawing.Size(521, 32)
        Me.lblMailboxRules.TabIndex = 5
        Me.lblMailboxRules.Text = "This option controls if the application should migrate mailbox rules, Out of Offi" & _
            "ce actions, RSS feeds, and other mailbox related content."
        Me.lblMailboxRules.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'lblMigrateMailboxFolder
        '
        Appearance11.FontData.Name = "Segoe UI"
        Me.lblMigrateMailboxFolder.Appearance = Appearance11
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblMigrateMailboxFolder, "")
        Me.lblMigrateMailboxFolder.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.lblMigrateMailboxFolder, "")
        Me.lblMigrateMailboxFolder.Location = New System.Drawing.Point(37, 87)
        Me.lblMigrateMailboxFolder.Name = "lblMigrateMailboxFolder"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblMigrateMailboxFolder, CType(Nothing, String()))
        Me.lblMigrateMailboxFolder.Size = New System.Drawing.Size(516, 27)
        Me.lblMigrateMailboxFolder.TabIndex = 3
        Me.lblMigrateMailboxFolder.Text = "This option controls if the application should migrate mailbox folders and messa" & _
            "ges. This includes calendar, tasks, contacts, and other mailbox folders and data"
        Me.lblMigrateMailboxFolder.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'chkUseBackgroundMigrator
        '
        Appearance12.FontData.BoldAsString = "True"
        Appearance12.FontData.Name = "Segoe UI"
        Appearance12.ForeColor = System.Drawing.Color.Black
        Me.chkUseBackgroundMigrator.Appearance = Appearance12
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkUseBackgroundMigrator, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkUseBackgroundMigrator, True)
        Me.chkUseBackgroundMigrator.Enabled = False
        Me.ConfigSettingsManager1.SetKey(Me.chkUseBackgroundMigrator, "")
        Me.chkUseBackgroundMigrator.Location = New System.Drawing.Point(32, 230)
        Me.chkUseBackgroundMigrator.Name = "chkUseBackgroundMigrator"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkUseBackgroundMigrator, New String() {"Checked"})
        Me.chkUseBackgroundMigrator.Size = New System.Drawing.Size(336, 21)
        Me.chkUseBackgroundMigrator.TabIndex = 16
        Me.chkUseBackgroundMigrator.Text = "Use Backfill Migration Process (Two stage migration)"
        Me.chkUseBackgroundMigrator.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'chkDoNotMigOverMSGDays
        '
        Appearance13.FontData.BoldAsString = "True"
        Appearance13.FontData.Name = "Segoe UI"
        Appearance13.ForeColor = System.Drawing.Color.Black
        Me.chkDoNotMigOverMSGDays.Appearance = Appearance13
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkDoNotMigOverMSGDays, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkDoNotMigOverMSGDays, True)
        Me.ConfigSettingsManager1.SetKey(Me.chkDoNotMigOverMSGDays, "")
        Me.chkDoNotMigOverMSGDays.Location = New System.Drawing.Point(21, 172)
        Me.chkDoNotMigOverMSGDays.Name = "chkDoNotMigOverMSGDays"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkDoNotMigOverMSGDays, New String() {"checked"})
        Me.chkDoNotMigOverMSGDays.Size = New System.Drawing.Size(354, 21)
        Me.chkDoNotMigOverMSGDays.TabIndex = 13
        Me.chkDoNotMigOverMSGDays.Text = "Do not migrate messages older than the specified days"
        Me.chkDoNotMigOverMSGDays.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'chkDoNotMigOverMSGSize
        '
        Appearance14.FontData.BoldAsString = "True"
        Appearance14.FontData.Name = "Segoe UI"
        Appearance14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(3, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(112, Byte), Integer))
        Me.chkDoNotMigOverMSGSize.Appearance = Appearance14
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkDoNotMigOverMSGSize, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkDoNotMigOverMSGSize, True)
        Me.ConfigSettingsManager1.SetKey(Me.chkDoNotMigOverMSGSize, "")
        Me.chkDoNotMigOverMSGSize.Location = New System.Drawing.Point(533, 228)
        Me.chkDoNotMigOverMSGSize.Name = "chkDoNotMigOverMSGSize"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkDoNotMigOverMSGSize, New String() {"checked"})
        Me.chkDoNotMigOverMSGSize.Size = New System.Drawing.Size(343, 19)
        Me.chkDoNotMigOverMSGSize.TabIndex = 9
        Me.chkDoNotMigOverMSGSize.Text = "Do not migrate message over the specified size, in KB"
        Me.chkDoNotMigOverMSGSize.Visible = False
        '
        'chkMigRules
        '
        Appearance15.FontData.BoldAsString = "True"
        Appearance15.FontData.Name = "Segoe UI"
        Appearance15.ForeColor = System.Drawing.Color.Black
        Me.chkMigRules.Appearance = Appearance15
        Me.chkMigRules.Checked = True
        Me.chkMigRules.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkMigRules, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkMigRules, True)
        Me.ConfigSettingsManager1.SetKey(Me.chkMigRules, "")
        Me.chkMigRules.Location = New System.Drawing.Point(21, 119)
        Me.chkMigRules.Name = "chkMigRules"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkMigRules, New String() {"checked"})
        Me.chkMigRules.Size = New System.Drawing.Size(272, 17)
        Me.chkMigRules.TabIndex = 4
        Me.chkMigRules.Text = "Migrate mailbox associated content"
        Me.chkMigRules.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'chkMigSendOnBehalfOF
        '
        Appearance16.FontData.BoldAsString = "True"
        Appearance16.FontData.Name = "Segoe UI"
        Appearance16.ForeColor = System.Drawing.Color.Black
        Me.chkMigSendOnBehalfOF.Appearance = Appearance16
        Me.chkMigSendOnBehalfOF.Checked = True
        Me.chkMigSendOnBehalfOF.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkMigSendOnBehalfOF, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkMigSendOnBehalfOF, True)
        Me.ConfigSettingsManager1.SetKey(Me.chkMigSendOnBehalfOF, "")
        Me.chkMigSendOnBehalfOF.Location = New System.Drawing.Point(558, 217)
        Me.chkMigSendOnBehalfOF.Name = "chkMigSendOnBehalfOF"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkMigSendOnBehalfOF, New String() {"checked"})
        Me.chkMigSendOnBehalfOF.Size = New System.Drawing.Size(324, 23)
        Me.chkMigSendOnBehalfOF.TabIndex = 8
        Me.chkMigSendOnBehalfOF.Text = "Migrate and translate send on behalf of rights"
        Me.chkMigSendOnBehalfOF.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        Me.chkMigSendOnBehalfOF.Visible = False
        '
        'chkMigDelegates
        '
        Appearance17.FontData.BoldAsString = "True"
        Appearance17.FontData.Name = "Segoe UI"
        Appearance17.ForeColor = System.Drawing.Color.Black
        Me.chkMigDelegates.Appearance = Appearance17
        Me.chkMigDelegates.Checked = True
        Me.chkMigDelegates.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkMigDelegates, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkMigDelegates, True)
        Me.ConfigSettingsManager1.SetKey(Me.chkMigDelegates, "")
        Me.chkMigDelegates.Location = New System.Drawing.Point(558, 175)
        Me.chkMigDelegates.Name = "chkMigDelegates"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkMigDelegates, New String() {"checked"})
        Me.chkMigDelegates.Size = New System.Drawing.Size(372, 18)
        Me.chkMigDelegates.TabIndex = 6
        Me.chkMigDelegates.Text = "Migrate and translate mailbox folder delegates"
        Me.chkMigDelegates.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        Me.chkMigDelegates.Visible = False
        '
        'chkMigFoldersAndData
        '
        Appearance18.FontData.BoldAsString = "True"
        Appearance18.FontData.Name = "Segoe UI"
        Appearance18.ForeColor = System.Drawing.Color.Black
        Me.chkMigFoldersAndData.Appearance = Appearance18
        Me.chkMigFoldersAndData.Checked = True
        Me.chkMigFoldersAndData.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkMigFoldersAndData, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkMigFoldersAndData, True)
        Me.ConfigSettingsManager1.SetKey(Me.chkMigFoldersAndData, "")
        Me.chkMigFoldersAndData.Location = New System.Drawing.Point(21, 67)
        Me.chkMigFoldersAndData.Name = "chkMigFoldersAndData"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkMigFoldersAndData, New String() {"checked"})
        Me.chkMigFoldersAndData.Size = New System.Drawing.Size(300, 16)
        Me.chkMigFoldersAndData.TabIndex = 2
        Me.chkMigFoldersAndData.Text = "Migrate mailbox folders and data"
        Me.chkMigFoldersAndData.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'UltraLabel19
        '
        Appearance19.FontData.Name = "Segoe UI"
        Appearance19.ForeColor = System.Drawing.Color.Black
        Appearance19.TextVAlignAsString = "Bottom"
        Me.UltraLabel19.Appearance = Appearance19
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel19, "")
        Me.UltraLabel19.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraLabel19.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel19, "")
        Me.UltraLabel19.Location = New System.Drawing.Point(0, 36)
        Me.UltraLabel19.Name = "UltraLabel19"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel19, CType(Nothing, String()))
        Me.UltraLabel19.Size = New System.Drawing.Size(712, 16)
        Me.UltraLabel19.TabIndex = 1
        Me.UltraLabel19.Text = "Please specify the data migration policies you would like enforced during the mig" & _
            "ration"
        Me.UltraLabel19.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'lblDataMigrationOptions
        '
        Appearance20.FontData.Name = "Segoe UI"
        Appearance20.ForeColor = System.Drawing.Color.FromArgb(CType(CType(8, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Appearance20.TextVAlignAsString = "Bottom"
        Me.lblDataMigrationOptions.Appearance = Appearance20
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblDataMigrationOptions, "")
        Me.lblDataMigrationOptions.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblDataMigrationOptions.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.lblDataMigrationOptions, "")
        Me.lblDataMigrationOptions.Location = New System.Drawing.Point(0, 0)
        Me.lblDataMigrationOptions.Name = "lblDataMigrationOptions"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblDataMigrationOptions, CType(Nothing, String()))
        Me.lblDataMigrationOptions.Size = New System.Drawing.Size(712, 36)
        Me.lblDataMigrationOptions.TabIndex = 0
        Me.lblDataMigrationOptions.Text = "Mailbox data options"
        Me.lblDataMigrationOptions.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'lblMigrateOnBehalfOfRights
        '
        Appearance21.FontData.Name = "Segoe UI"
        Me.lblMigrateOnBehalfOfRights.Appearance = Appearance21
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblMigrateOnBehalfOfRights, "")
        Me.lblMigrateOnBehalfOfRights.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.lblMigrateOnBehalfOfRights, "")
        Me.lblMigrateOnBehalfOfRights.Location = New System.Drawing.Point(574, 245)
        Me.lblMigrateOnBehalfOfRights.Name = "lblMigrateOnBehalfOfRights"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblMigrateOnBehalfOfRights, CType(Nothing, String()))
        Me.lblMigrateOnBehalfOfRights.Size = New System.Drawing.Size(513, 12)
        Me.lblMigrateOnBehalfOfRights.TabIndex = 10
        Me.lblMigrateOnBehalfOfRights.Text = "This option controls if the application should preserve mailbox send on behalf de" & _
            "legates and permissions during the migration"
        Me.lblMigrateOnBehalfOfRights.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        Me.lblMigrateOnBehalfOfRights.Visible = False
        '
        'pageMigrationOptions
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.pageMigrationOptions, "")
        Me.pageMigrationOptions.Controls.Add(Me.UltraGroupBox18)
        Me.pageMigrationOptions.Controls.Add(Me.UltraLabel74)
        Me.pageMigrationOptions.Controls.Add(Me.UltraLabel75)
        Me.pageMigrationOptions.Controls.Add(Me.lblTargetCASExclusionsExist)
        Me.pageMigrationOptions.Controls.Add(Me.btnManageTargetCASExclusions)
        Me.pageMigrationOptions.Controls.Add(Me.btnManageSourceCASExclusions)
        Me.pageMigrationOptions.Controls.Add(Me.lblSourceCASExclusionsExist)
        Me.ConfigSettingsManager1.SetKey(Me.pageMigrationOptions, "")
        Me.pageMigrationOptions.Location = New System.Drawing.Point(-10000, -10000)
        Me.pageMigrationOptions.Name = "pageMigrationOptions"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.pageMigrationOptions, CType(Nothing, String()))
        Me.pageMigrationOptions.Size = New System.Drawing.Size(712, 519)
        Me.pageMigrationOptions.Tag = "7"
        '
        'UltraGroupBox18
        '
        Me.UltraGroupBox18.BorderStyle = Infragistics.Win.Misc.GroupBoxBorderStyle.RoundedSoftRaised
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraGroupBox18, "")
        Me.UltraGroupBox18.Controls.Add(Me.MigOptions)
        Me.ConfigSettingsManager1.SetKey(Me.UltraGroupBox18, "")
        Me.UltraGroupBox18.Location = New System.Drawing.Point(9, 65)
        Me.UltraGroupBox18.Name = "UltraGroupBox18"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraGroupBox18, CType(Nothing, String()))
        Me.UltraGroupBox18.Size = New System.Drawing.Size(695, 375)
        Me.UltraGroupBox18.TabIndex = 2
        '
        'MigOptions
        '
        Appearance22.BackColor = System.Drawing.Color.White
        Appearance22.BackColor2 = System.Drawing.Color.WhiteSmoke
        Appearance22.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance22.BorderColor3DBase = System.Drawing.Color.Silver
        Appearance22.FontData.Name = "Segoe UI"
        Me.MigOptions.Appearance = Appearance22
        Appearance23.BackColor = System.Drawing.Color.White
        Appearance23.BackGradientStyle = Infragistics.Win.GradientStyle.None
        Appearance23.BackHatchStyle = Infragistics.Win.BackHatchStyle.None
        Me.MigOptions.ClientAreaAppearance = Appearance23
        Me.ConfigSettingsManager1.SetControlGroup(Me.MigOptions, "")
        Me.MigOptions.Controls.Add(Me.pageGeneralMigrationOptions)
        Me.MigOptions.Controls.Add(Me.UltraTabSharedControlsPage2)
        Me.MigOptions.Controls.Add(Me.UltraTabPageControl22)
        Me.MigOptions.Controls.Add(Me.UltraTabPageControl1)
        Me.MigOptions.Controls.Add(Me.UltraTabPageControl5)
        Me.MigOptions.Controls.Add(Me.UltraTabPageControl6)
        Me.MigOptions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ConfigSettingsManager1.SetKey(Me.MigOptions, "")
        Me.MigOptions.Location = New System.Drawing.Point(1, 0)
        Me.MigOptions.Name = "MigOptions"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.MigOptions, CType(Nothing, String()))
        Appearance24.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Appearance24.BackColor2 = System.Drawing.Color.White
        Appearance24.BackGradientStyle = CType(25, Infragistics.Win.GradientStyle)
        Me.MigOptions.SelectedTabAppearance = Appearance24
        Me.MigOptions.SharedControlsPage = Me.UltraTabSharedControlsPage2
        Me.MigOptions.Size = New System.Drawing.Size(693, 374)
        Me.MigOptions.Style = CType(1, Infragistics.Win.UltraWinTabControl.UltraTabControlStyle)
        Me.MigOptions.TabIndex = 0
        Me.MigOptions.TabLayoutStyle = Infragistics.Win.UltraWinTabs.TabLayoutStyle.MultiRowTiles
        Me.MigOptions.TabOrientation = Infragistics.Win.UltraWinTabs.TabOrientation.TopLeft
        UltraTab1.TabPage = Me.pageGeneralMigrationOptions
        UltraTab1.Text = "General options"
        UltraTab1.Visible = False
        UltraTab2.TabPage = Me.UltraTabPageControl1
        UltraTab2.Text = "Performance"
        UltraTab3.TabPage = Me.UltraTabPageControl5
        UltraTab3.Text = "Notification settings"
        UltraTab4.TabPage = Me.UltraTabPageControl22
        UltraTab4.Text = "Scripting"
        UltraTab5.Key = "Migrationscheduling"
        UltraTab5.TabPage = Me.UltraTabPageControl6
        UltraTab5.Text = "Migration scheduling"
        Me.MigOptions.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab1, UltraTab2, UltraTab3, UltraTab4, UltraTab5})
        Me.MigOptions.Tag = ""
        Me.MigOptions.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'UltraTabSharedControlsPage2
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraTabSharedControlsPage2, "")
        Me.ConfigSettingsManager1.SetKey(Me.UltraTabSharedControlsPage2, "")
        Me.UltraTabSharedControlsPage2.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabSharedControlsPage2.Name = "UltraTabSharedControlsPage2"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraTabSharedControlsPage2, CType(Nothing, String()))
        Me.UltraTabSharedControlsPage2.Size = New System.Drawing.Size(689, 348)
        '
        'UltraLabel74
        '
        Appearance25.FontData.Name = "Segoe UI"
        Appearance25.ForeColor = System.Drawing.Color.Black
        Appearance25.TextVAlignAsString = "Bottom"
        Me.UltraLabel74.Appearance = Appearance25
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel74, "")
        Me.UltraLabel74.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraLabel74.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel74, "")
        Me.UltraLabel74.Location = New System.Drawing.Point(0, 36)
        Me.UltraLabel74.Name = "UltraLabel74"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel74, CType(Nothing, String()))
        Me.UltraLabel74.Size = New System.Drawing.Size(712, 16)
        Me.UltraLabel74.TabIndex = 1
        Me.UltraLabel74.Text = "Please specify start time and migration options"
        Me.UltraLabel74.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'UltraLabel75
        '
        Appearance26.FontData.Name = "Segoe UI"
        Appearance26.ForeColor = System.Drawing.Color.FromArgb(CType(CType(8, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Appearance26.TextVAlignAsString = "Bottom"
        Me.UltraLabel75.Appearance = Appearance26
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel75, "")
        Me.UltraLabel75.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraLabel75.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel75, "")
        Me.UltraLabel75.Location = New System.Drawing.Point(0, 0)
        Me.UltraLabel75.Name = "UltraLabel75"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel75, CType(Nothing, String()))
        Me.UltraLabel75.Size = New System.Drawing.Size(712, 36)
        Me.UltraLabel75.TabIndex = 0
        Me.UltraLabel75.Text = "Migration options"
        Me.UltraLabel75.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'lblTargetCASExclusionsExist
        '
        Appearance27.FontData.Name = "Segoe UI"
        Appearance27.FontData.SizeInPoints = 8.0!
        Appearance27.ForeColor = System.Drawing.Color.Red
        Me.lblTargetCASExclusionsExist.Appearance = Appearance27
        Me.lblTargetCASExclusionsExist.AutoSize = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblTargetCASExclusionsExist, "")
        Me.lblTargetCASExclusionsExist.Font = New System.Drawing.Font("Segoe UI", 12.0!)
        Me.ConfigSettingsManager1.SetKey(Me.lblTargetCASExclusionsExist, "")
        Me.lblTargetCASExclusionsExist.Location = New System.Drawing.Point(606, 441)
        Me.lblTargetCASExclusionsExist.Name = "lblTargetCASExclusionsExist"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblTargetCASExclusionsExist, CType(Nothing, String()))
        Me.lblTargetCASExclusionsExist.Size = New System.Drawing.Size(78, 16)
        Me.lblTargetCASExclusionsExist.TabIndex = 11
        Me.lblTargetCASExclusionsExist.Text = "Exclusions Exist"
        Me.lblTargetCASExclusionsExist.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        Me.lblTargetCASExclusionsExist.Visible = False
        '
        'btnManageTargetCASExclusions
        '
        Me.btnManageTargetCASExclusions.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ConfigSettingsManager1.SetControlGroup(Me.btnManageTargetCASExclusions, "")
        Me.ConfigSettingsManager1.SetKey(Me.btnManageTargetCASExclusions, "")
        Me.btnManageTargetCASExclusions.Location = New System.Drawing.Point(481, 457)
        Me.btnManageTargetCASExclusions.Name = "btnManageTargetCASExclusions"
        Me.btnManageTargetCASExclusions.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.ProfessionalSystem
        Me.ConfigSettingsManager1.SetPropertyNames(Me.btnManageTargetCASExclusions, CType(Nothing, String()))
        Me.btnManageTargetCASExclusions.Size = New System.Drawing.Size(205, 25)
        Me.btnManageTargetCASExclusions.TabIndex = 13
        UltraToolTipInfo3.ToolTipText = "Manage a list of CASs or shared names that should not be used when migrating."
        UltraToolTipInfo3.ToolTipTitle = "Exclude servers or names from use"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.btnManageTargetCASExclusions, UltraToolTipInfo3)
        Me.btnManageTargetCASExclusions.Values.Image = My.Resources.Resources.Right_Arrow_blue
        Me.btnManageTargetCASExclusions.Values.Text = "Manage Target CAS Exclusions"
        Me.btnManageTargetCASExclusions.Visible = False
        '
        'btnManageSourceCASExclusions
        '
        Me.btnManageSourceCASExclusions.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ConfigSettingsManager1.SetControlGroup(Me.btnManageSourceCASExclusions, "")
        Me.ConfigSettingsManager1.SetKey(Me.btnManageSourceCASExclusions, "")
        Me.btnManageSourceCASExclusions.Location = New System.Drawing.Point(16, 457)
        Me.btnManageSourceCASExclusions.Name = "btnManageSourceCASExclusions"
        Me.btnManageSourceCASExclusions.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.ProfessionalSystem
        Me.ConfigSettingsManager1.SetPropertyNames(Me.btnManageSourceCASExclusions, CType(Nothing, String()))
        Me.btnManageSourceCASExclusions.Size = New System.Drawing.Size(201, 25)
        Me.btnManageSourceCASExclusions.TabIndex = 12
        UltraToolTipInfo4.ToolTipText = "Manage a list of CASs or shared names that should not be used when migrating."
        UltraToolTipInfo4.ToolTipTitle = "Exclude servers or names from use"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.btnManageSourceCASExclusions, UltraToolTipInfo4)
        Me.btnManageSourceCASExclusions.Values.Image = My.Resources.Resources.Right_Arrow_blue
        Me.btnManageSourceCASExclusions.Values.Text = "Manage Source CAS Exclusions"
        Me.btnManageSourceCASExclusions.Visible = False
        '
        'lblSourceCASExclusionsExist
        '
        Appearance28.FontData.Name = "Segoe UI"
        Appearance28.FontData.SizeInPoints = 8.0!
        Appearance28.ForeColor = System.Drawing.Color.Red
        Me.lblSourceCASExclusionsExist.Appearance = Appearance28
        Me.lblSourceCASExclusionsExist.AutoSize = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblSourceCASExclusionsExist, "")
        Me.lblSourceCASExclusionsExist.Font = New System.Drawing.Font("Segoe UI", 8.0!)
        Me.ConfigSettingsManager1.SetKey(Me.lblSourceCASExclusionsExist, "")
        Me.lblSourceCASExclusionsExist.Location = New System.Drawing.Point(15, 441)
        Me.lblSourceCASExclusionsExist.Name = "lblSourceCASExclusionsExist"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblSourceCASExclusionsExist, CType(Nothing, String()))
        Me.lblSourceCASExclusionsExist.Size = New System.Drawing.Size(78, 16)
        Me.lblSourceCASExclusionsExist.TabIndex = 10
        Me.lblSourceCASExclusionsExist.Text = "Exclusions Exist"
        Me.lblSourceCASExclusionsExist.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        Me.lblSourceCASExclusionsExist.Visible = False
        '
        'pageLast
        '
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
        Me.ConfigSettingsManager1.SetPropertyNames(Me.pageLast, CType(Nothing, String()))
        Me.pageLast.Size = New System.Drawing.Size(712, 519)
        Me.pageLast.Tag = "8"
        '
        'UltraPictureBox3
        '
        Me.UltraPictureBox3.BorderShadowColor = System.Drawing.Color.Empty
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraPictureBox3, "")
        Me.UltraPictureBox3.Image = resources.GetObject("UltraPictureBox3.Image")
        Me.ConfigSettingsManager1.SetKey(Me.UltraPictureBox3, "")
        Me.UltraPictureBox3.Location = New System.Drawing.Point(656, 3)
        Me.UltraPictureBox3.Name = "UltraPictureBox3"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraPictureBox3, CType(Nothing, String()))
        Me.UltraPictureBox3.Size = New System.Drawing.Size(53, 65)
        Me.UltraPictureBox3.TabIndex = 4
        '
        'UltraLabel28
        '
        Appearance29.FontData.BoldAsString = "True"
        Appearance29.FontData.Name = "Segoe UI"
        Appearance29.FontData.SizeInPoints = 10.0!
        Appearance29.ForeColor = System.Drawing.Color.Black
        Appearance29.Image = My.Resources.Resources.Right_Arrow_blue
        Appearance29.TextVAlignAsString = "Middle"
        Me.UltraLabel28.Appearance = Appearance29
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel28, "")
        Me.UltraLabel28.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel28, "")
        Me.UltraLabel28.Location = New System.Drawing.Point(5, 16)
        Me.UltraLabel28.Name = "UltraLabel28"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel28, CType(Nothing, String()))
        Me.UltraLabel28.Size = New System.Drawing.Size(423, 23)
        Me.UltraLabel28.TabIndex = 1
        Me.UltraLabel28.Text = "Review migration batch settings && start migration"
        Me.UltraLabel28.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'UltraLabel34
        '
        Appearance30.BackColor = System.Drawing.Color.Red
        Appearance30.BackColor2 = System.Drawing.Color.Orange
        Appearance30.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Me.UltraLabel34.Appearance = Appearance30
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel34, "")
        Me.UltraLabel34.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraLabel34.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel34, "")
        Me.UltraLabel34.Location = New System.Drawing.Point(0, 43)
        Me.UltraLabel34.Name = "UltraLabel34"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel34, CType(Nothing, String()))
        Me.UltraLabel34.Size = New System.Drawing.Size(712, 5)
        Me.UltraLabel34.TabIndex = 6
        '
        'UltraLabel26
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel26, "")
        Me.UltraLabel26.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraLabel26.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel26, "")
        Me.UltraLabel26.Location = New System.Drawing.Point(0, 37)
        Me.UltraLabel26.Name = "UltraLabel26"
    End Sub

End Class
