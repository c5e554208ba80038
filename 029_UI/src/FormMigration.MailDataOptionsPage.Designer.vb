Partial Class FormMigration
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart15()
        Dim Appearance60 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance61 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim ValueListItem18 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem19 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem20 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem21 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem22 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem23 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem24 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem25 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem26 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem27 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem28 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem29 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim Appearance62 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance63 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance64 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance65 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance66 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance67 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance68 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance69 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance70 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance71 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance72 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance73 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance74 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance75 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance76 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance77 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance78 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance79 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance80 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance81 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance82 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance83 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance84 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance85 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance86 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraTab10 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab11 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab12 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab13 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim Appearance89 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance90 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance91 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance92 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance93 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMigration))

        '
        'UltraLabel14
        '
        Me.UltraLabel14.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel14, "")
        Me.UltraLabel14.Location = New System.Drawing.Point(0, 30)
        Me.UltraLabel14.Name = "UltraLabel14"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel14, Nothing)
        Me.UltraLabel14.Size = New System.Drawing.Size(712, 16)
        Me.UltraLabel14.TabIndex = 1
        Me.UltraLabel14.Text = "Specify storage group and mailbox store assignments for each migrating recipient"
        Me.UltraLabel14.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        '
        'UltraLabel18
        '
        Appearance60.FontData.Name = "Segoe UI"
        Appearance60.ForeColor = System.Drawing.Color.FromArgb(CType(CType(8, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Appearance60.TextVAlignAsString = "Bottom"
        Me.UltraLabel18.Appearance = Appearance60
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel18, "")
        Me.UltraLabel18.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraLabel18.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel18, "")
        Me.UltraLabel18.Location = New System.Drawing.Point(0, 0)
        Me.UltraLabel18.Name = "UltraLabel18"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel18, Nothing)
        Me.UltraLabel18.Size = New System.Drawing.Size(712, 30)
        Me.UltraLabel18.TabIndex = 0
        Me.UltraLabel18.Text = "Storage Group and mail store assignments"
        Me.UltraLabel18.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        '
        'lblAssignedRecipientsCount
        '
        Appearance61.FontData.BoldAsString = "True"
        Appearance61.Image = My.Resources.Resources.SelectedIconSmall
        Appearance61.ImageHAlign = Infragistics.Win.HAlign.Left
        Appearance61.TextHAlignAsString = "Left"
        Appearance61.TextVAlignAsString = "Middle"
        Me.lblAssignedRecipientsCount.Appearance = Appearance61
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblAssignedRecipientsCount, "")
        Me.ConfigSettingsManager1.SetKey(Me.lblAssignedRecipientsCount, "")
        Me.lblAssignedRecipientsCount.Location = New System.Drawing.Point(397, 53)
        Me.lblAssignedRecipientsCount.Name = "lblAssignedRecipientsCount"
        Me.lblAssignedRecipientsCount.Padding = New System.Drawing.Size(3, 3)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblAssignedRecipientsCount, Nothing)
        Me.lblAssignedRecipientsCount.Size = New System.Drawing.Size(258, 23)
        Me.lblAssignedRecipientsCount.TabIndex = 3
        Me.lblAssignedRecipientsCount.Text = "0 recipients assigned"
        Me.lblAssignedRecipientsCount.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        '
        'cboGroupByMailStore
        '
        Me.cboGroupByMailStore.BorderStyle = Infragistics.Win.UIElementBorderStyle.InsetSoft
        Me.ConfigSettingsManager1.SetControlGroup(Me.cboGroupByMailStore, "FrmMig")
        Me.cboGroupByMailStore.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown
        Me.ConfigSettingsManager1.SetEnabled(Me.cboGroupByMailStore, True)
        ValueListItem18.DataValue = "NoGrouping"
        ValueListItem18.DisplayText = "No Grouping"
        ValueListItem19.DataValue = "DisplayName"
        ValueListItem19.DisplayText = "Display Name"
        ValueListItem20.DataValue = "State"
        ValueListItem20.DisplayText = "State"
        ValueListItem21.DataValue = "TargetServerName"
        ValueListItem21.DisplayText = "Target Server Name"
        ValueListItem22.DataValue = "TargetStorgeGroup"
        ValueListItem22.DisplayText = "Target Storage Group"
        ValueListItem23.DataValue = "TargetMailStore"
        ValueListItem23.DisplayText = "Target Mail Store"
        ValueListItem24.DataValue = "TargetMailStoreDN"
        ValueListItem24.DisplayText = "Target Mail Store DN"
        ValueListItem25.DataValue = "SourceServer"
        ValueListItem25.DisplayText = "Source Server"
        ValueListItem26.DataValue = "Department"
        ValueListItem26.DisplayText = "Department"
        ValueListItem27.DataValue = "Manager"
        ValueListItem27.DisplayText = "Manager"
        ValueListItem28.DataValue = "Office"
        ValueListItem28.DisplayText = "Office"
        ValueListItem29.DataValue = "SourceDN"
        ValueListItem29.DisplayText = "Source DN"
        Me.cboGroupByMailStore.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem18, ValueListItem19, ValueListItem20, ValueListItem21, ValueListItem22, ValueListItem23, ValueListItem24, ValueListItem25, ValueListItem26, ValueListItem27, ValueListItem28, ValueListItem29})
        Me.ConfigSettingsManager1.SetKey(Me.cboGroupByMailStore, "")
        Me.cboGroupByMailStore.Location = New System.Drawing.Point(7, 55)
        Me.cboGroupByMailStore.Name = "cboGroupByMailStore"
        Me.cboGroupByMailStore.NullText = "Group selections by"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.cboGroupByMailStore, New String() {"Text"})
        Me.cboGroupByMailStore.Size = New System.Drawing.Size(248, 20)
        Me.cboGroupByMailStore.TabIndex = 2
        '
        'pageMailDataOptions
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.pageMailDataOptions, "")
        Me.pageMailDataOptions.Controls.Add(Me.lblMessageClassExclusionsAreInUse)
        Me.pageMailDataOptions.Controls.Add(Me.btnCustomMessageTypeExclusions)
        Me.pageMailDataOptions.Controls.Add(Me.chkAutoStartStageTwo)
        Me.pageMailDataOptions.Controls.Add(Me.btnConfigureBackgroundMigrator)
        Me.pageMailDataOptions.Controls.Add(Me.txtMessageDays)
        Me.pageMailDataOptions.Controls.Add(Me.txtMessageSize)
        Me.pageMailDataOptions.Controls.Add(Me.lblBackgroundMIgrator)
        Me.pageMailDataOptions.Controls.Add(Me.lblDoNotMigrateOlderMessage)
        Me.pageMailDataOptions.Controls.Add(Me.lblDoNotMigrateOverSpecifiedSize)
        Me.pageMailDataOptions.Controls.Add(Me.lblMailboxDelegates)
        Me.pageMailDataOptions.Controls.Add(Me.lblMailboxRules)
        Me.pageMailDataOptions.Controls.Add(Me.lblMigrateMailboxFolder)
        Me.pageMailDataOptions.Controls.Add(Me.chkUseBackgroundMigrator)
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
        Me.ConfigSettingsManager1.SetPropertyNames(Me.pageMailDataOptions, Nothing)
        Me.pageMailDataOptions.Size = New System.Drawing.Size(712, 519)
        Me.pageMailDataOptions.Tag = "8"
        '
        'lblMessageClassExclusionsAreInUse
        '
        Me.lblMessageClassExclusionsAreInUse.AutoSize = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblMessageClassExclusionsAreInUse, "")
        Me.lblMessageClassExclusionsAreInUse.ForeColor = System.Drawing.Color.Firebrick
        Me.ConfigSettingsManager1.SetKey(Me.lblMessageClassExclusionsAreInUse, "")
        Me.lblMessageClassExclusionsAreInUse.Location = New System.Drawing.Point(322, 436)
        Me.lblMessageClassExclusionsAreInUse.Name = "lblMessageClassExclusionsAreInUse"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblMessageClassExclusionsAreInUse, Nothing)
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
        Me.btnCustomMessageTypeExclusions.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2007Silver
        Me.ConfigSettingsManager1.SetPropertyNames(Me.btnCustomMessageTypeExclusions, Nothing)
        Me.btnCustomMessageTypeExclusions.Size = New System.Drawing.Size(284, 24)
        Me.btnCustomMessageTypeExclusions.TabIndex = 19
        Me.btnCustomMessageTypeExclusions.Values.Text = "Configure Custom Message Type Exclusions"
        '
        'chkAutoStartStageTwo
        '
        Appearance62.FontData.BoldAsString = "True"
        Appearance62.FontData.Name = "Segoe UI"
        Me.chkAutoStartStageTwo.Appearance = Appearance62
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkAutoStartStageTwo, "")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkAutoStartStageTwo, True)
        Me.chkAutoStartStageTwo.Enabled = False
        Me.ConfigSettingsManager1.SetKey(Me.chkAutoStartStageTwo, "")
        Me.chkAutoStartStageTwo.Location = New System.Drawing.Point(48, 397)
        Me.chkAutoStartStageTwo.Name = "chkAutoStartStageTwo"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkAutoStartStageTwo, New String() {"Checked"})
        Me.chkAutoStartStageTwo.Size = New System.Drawing.Size(401, 18)
        Me.chkAutoStartStageTwo.TabIndex = 18
        Me.chkAutoStartStageTwo.Text = "Automatically start backfill stage after cutover pass completes."
        Me.chkAutoStartStageTwo.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        '
        'btnConfigureBackgroundMigrator
        '
        Me.btnConfigureBackgroundMigrator.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance63.AlphaLevel = CType(56, Short)
        Appearance63.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance63.FontData.BoldAsString = "False"
        Appearance63.FontData.Name = "Segoe UI"
        Appearance63.FontData.UnderlineAsString = "True"
        Appearance63.ForeColor = System.Drawing.Color.Black
        Appearance63.ForegroundAlpha = Infragistics.Win.Alpha.Transparent
        Appearance63.Image = My.Resources.Resources.import_selections_from_file
        Appearance63.ImageAlpha = Infragistics.Win.Alpha.Transparent
        Appearance63.ImageHAlign = Infragistics.Win.HAlign.Right
        Appearance63.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance63.TextHAlignAsString = "Center"
        Me.btnConfigureBackgroundMigrator.Appearance = Appearance63
        Me.btnConfigureBackgroundMigrator.ButtonStyle = Infragistics.Win.UIElementButtonStyle.ButtonSoft
        Me.ConfigSettingsManager1.SetControlGroup(Me.btnConfigureBackgroundMigrator, "")
        Me.btnConfigureBackgroundMigrator.Enabled = False
        Appearance64.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Appearance64.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance64.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.btnConfigureBackgroundMigrator.HotTrackAppearance = Appearance64
        Me.ConfigSettingsManager1.SetKey(Me.btnConfigureBackgroundMigrator, "")
        Me.btnConfigureBackgroundMigrator.Location = New System.Drawing.Point(522, 344)
        Me.btnConfigureBackgroundMigrator.Name = "btnConfigureBackgroundMigrator"
        Appearance65.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance65.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Appearance65.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.btnConfigureBackgroundMigrator.PressedAppearance = Appearance65
        Me.ConfigSettingsManager1.SetPropertyNames(Me.btnConfigureBackgroundMigrator, Nothing)
        Me.btnConfigureBackgroundMigrator.ShowFocusRect = False
        Me.btnConfigureBackgroundMigrator.ShowOutline = False
        Me.btnConfigureBackgroundMigrator.Size = New System.Drawing.Size(16, 22)
        Me.btnConfigureBackgroundMigrator.TabIndex = 21
        Me.btnConfigureBackgroundMigrator.Text = "Configure Background Options"
        Me.btnConfigureBackgroundMigrator.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.btnConfigureBackgroundMigrator.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.btnConfigureBackgroundMigrator.Visible = False
        '
        'txtMessageDays
        '
        Appearance66.FontData.Name = "Segoe UI"
        Me.txtMessageDays.Appearance = Appearance66
        Me.ConfigSettingsManager1.SetControlGroup(Me.txtMessageDays, "FrmMig")
        Me.txtMessageDays.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.WindowsVista
        Me.ConfigSettingsManager1.SetEnabled(Me.txtMessageDays, True)
        Me.txtMessageDays.Enabled = False
        Me.ConfigSettingsManager1.SetKey(Me.txtMessageDays, "")
        Me.txtMessageDays.Location = New System.Drawing.Point(360, 263)
        Me.txtMessageDays.MaxValue = 18250
        Me.txtMessageDays.MinValue = -1
        Me.txtMessageDays.Name = "txtMessageDays"
        Me.txtMessageDays.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.txtMessageDays, New String() {"Value"})
        Me.txtMessageDays.Size = New System.Drawing.Size(121, 23)
        Me.txtMessageDays.SpinButtonDisplayStyle = Infragistics.Win.ButtonDisplayStyle.Always
        Me.txtMessageDays.TabIndex = 12
        '
        'txtMessageSize
        '
        Appearance67.FontData.Name = "Segoe UI"
        Me.txtMessageSize.Appearance = Appearance67
        Me.ConfigSettingsManager1.SetControlGroup(Me.txtMessageSize, "")
        Me.txtMessageSize.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.WindowsVista
        Me.ConfigSettingsManager1.SetEnabled(Me.txtMessageSize, True)
        Me.txtMessageSize.Enabled = False
        Me.ConfigSettingsManager1.SetKey(Me.txtMessageSize, "")
        Me.txtMessageSize.Location = New System.Drawing.Point(564, 263)
        Me.txtMessageSize.MinValue = 0
        Me.txtMessageSize.Name = "txtMessageSize"
        Me.txtMessageSize.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.txtMessageSize, New String() {"Value"})
        Me.txtMessageSize.Size = New System.Drawing.Size(121, 23)
        Me.txtMessageSize.SpinButtonDisplayStyle = Infragistics.Win.ButtonDisplayStyle.Always
        Me.txtMessageSize.TabIndex = 14
        Me.txtMessageSize.Value = 1
        Me.txtMessageSize.Visible = False
        '
        'lblBackgroundMIgrator
        '
        Appearance68.FontData.Name = "Segoe UI"
        Me.lblBackgroundMIgrator.Appearance = Appearance68
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblBackgroundMIgrator, "")
        Me.lblBackgroundMIgrator.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.lblBackgroundMIgrator, "")
        Me.lblBackgroundMIgrator.Location = New System.Drawing.Point(48, 347)
        Me.lblBackgroundMIgrator.Name = "lblBackgroundMIgrator"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblBackgroundMIgrator, Nothing)
        Me.lblBackgroundMIgrator.Size = New System.Drawing.Size(504, 44)
        Me.lblBackgroundMIgrator.TabIndex = 17
        Me.lblBackgroundMIgrator.Text = resources.GetString("lblBackgroundMIgrator.Text")
        Me.lblBackgroundMIgrator.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        '
        'lblDoNotMigrateOlderMessage
        '
        Appearance69.FontData.Name = "Segoe UI"
        Me.lblDoNotMigrateOlderMessage.Appearance = Appearance69
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblDoNotMigrateOlderMessage, "")
        Me.lblDoNotMigrateOlderMessage.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.lblDoNotMigrateOlderMessage, "")
        Me.lblDoNotMigrateOlderMessage.Location = New System.Drawing.Point(32, 292)
        Me.lblDoNotMigrateOlderMessage.Name = "lblDoNotMigrateOlderMessage"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblDoNotMigrateOlderMessage, Nothing)
        Me.lblDoNotMigrateOlderMessage.Size = New System.Drawing.Size(529, 29)
        Me.lblDoNotMigrateOlderMessage.TabIndex = 15
        Me.lblDoNotMigrateOlderMessage.Text = "This option controls if the application should not migrate messages that are olde" & _
    "r than the specified days" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "NOTE:  Calendar, Task, Contact, Journal, and" & _
    " Notes are always copied, regardless of age."
        Me.lblDoNotMigrateOlderMessage.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        '
        'lblDoNotMigrateOverSpecifiedSize
        '
        Appearance70.FontData.Name = "Segoe UI"
        Me.lblDoNotMigrateOverSpecifiedSize.Appearance = Appearance70
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblDoNotMigrateOverSpecifiedSize, "")
        Me.lblDoNotMigrateOverSpecifiedSize.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.lblDoNotMigrateOverSpecifiedSize, "")
        Me.lblDoNotMigrateOverSpecifiedSize.Location = New System.Drawing.Point(545, 246)
        Me.lblDoNotMigrateOverSpecifiedSize.Name = "lblDoNotMigrateOverSpecifiedSize"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblDoNotMigrateOverSpecifiedSize, Nothing)
        Me.lblDoNotMigrateOverSpecifiedSize.Size = New System.Drawing.Size(500, 16)
        Me.lblDoNotMigrateOverSpecifiedSize.TabIndex = 11
        Me.lblDoNotMigrateOverSpecifiedSize.Text = "This option controls if the application should not migrate message that are large" & _
    "r than the specified size in K"
        Me.lblDoNotMigrateOverSpecifiedSize.Visible = False
        '
        'lblMailboxDelegates
        '
        Appearance71.FontData.Name = "Segoe UI"
        Me.lblMailboxDelegates.Appearance = Appearance71
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblMailboxDelegates, "")
        Me.lblMailboxDelegates.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.lblMailboxDelegates, "")
        Me.lblMailboxDelegates.Location = New System.Drawing.Point(37, 198)
        Me.lblMailboxDelegates.Name = "lblMailboxDelegates"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblMailboxDelegates, Nothing)
        Me.lblMailboxDelegates.Size = New System.Drawing.Size(528, 14)
        Me.lblMailboxDelegates.TabIndex = 7
        Me.lblMailboxDelegates.Text = "This option controls if the application should preserve mailbox folder permission" & _
    "s during the migration"
        Me.lblMailboxDelegates.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        '
        'lblMailboxRules
        '
        Appearance72.FontData.Name = "Segoe UI"
        Me.lblMailboxRules.Appearance = Appearance72
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblMailboxRules, "")
        Me.lblMailboxRules.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.lblMailboxRules, "")
        Me.lblMailboxRules.Location = New System.Drawing.Point(37, 140)
        Me.lblMailboxRules.Name = "lblMailboxRules"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblMailboxRules, Nothing)
        Me.lblMailboxRules.Size = New System.Drawing.Size(521, 32)
        Me.lblMailboxRules.TabIndex = 5
        Me.lblMailboxRules.Text = "This option controls if the application should migrate mailbox rules, Out of Offi" & _
    "ce actions, RSS feeds, and other mailbox related content."
        Me.lblMailboxRules.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        '
        'lblMigrateMailboxFolder
        '
        Appearance73.FontData.Name = "Segoe UI"
        Me.lblMigrateMailboxFolder.Appearance = Appearance73
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblMigrateMailboxFolder, "")
        Me.lblMigrateMailboxFolder.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.lblMigrateMailboxFolder, "")
        Me.lblMigrateMailboxFolder.Location = New System.Drawing.Point(37, 87)
        Me.lblMigrateMailboxFolder.Name = "lblMigrateMailboxFolder"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblMigrateMailboxFolder, Nothing)
        Me.lblMigrateMailboxFolder.Size = New System.Drawing.Size(516, 27)
        Me.lblMigrateMailboxFolder.TabIndex = 3
        Me.lblMigrateMailboxFolder.Text = "This option controls if the application should migrate mailbox folders and messag" & _
    "es. This includes calendar, tasks, contacts, and other mailbox folders and data"
        Me.lblMigrateMailboxFolder.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        '
        'chkUseBackgroundMigrator
        '
        Appearance74.FontData.BoldAsString = "True"
        Appearance74.FontData.Name = "Segoe UI"
        Appearance74.ForeColor = System.Drawing.Color.Black
        Me.chkUseBackgroundMigrator.Appearance = Appearance74
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkUseBackgroundMigrator, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkUseBackgroundMigrator, True)
        Me.chkUseBackgroundMigrator.Enabled = False
        Me.ConfigSettingsManager1.SetKey(Me.chkUseBackgroundMigrator, "")
        Me.chkUseBackgroundMigrator.Location = New System.Drawing.Point(32, 323)
        Me.chkUseBackgroundMigrator.Name = "chkUseBackgroundMigrator"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkUseBackgroundMigrator, New String() {"Checked"})
        Me.chkUseBackgroundMigrator.Size = New System.Drawing.Size(336, 21)
        Me.chkUseBackgroundMigrator.TabIndex = 16
        Me.chkUseBackgroundMigrator.Text = "Use Backfill Migration Process (Two stage migration)"
        Me.chkUseBackgroundMigrator.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        '
        'chkDoNotMigOverMSGDays
        '
        Appearance75.FontData.BoldAsString = "True"
        Appearance75.FontData.Name = "Segoe UI"
        Appearance75.ForeColor = System.Drawing.Color.Black
        Me.chkDoNotMigOverMSGDays.Appearance = Appearance75
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkDoNotMigOverMSGDays, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkDoNotMigOverMSGDays, True)
        Me.ConfigSettingsManager1.SetKey(Me.chkDoNotMigOverMSGDays, "")
        Me.chkDoNotMigOverMSGDays.Location = New System.Drawing.Point(21, 265)
        Me.chkDoNotMigOverMSGDays.Name = "chkDoNotMigOverMSGDays"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkDoNotMigOverMSGDays, New String() {"checked"})
        Me.chkDoNotMigOverMSGDays.Size = New System.Drawing.Size(354, 21)
        Me.chkDoNotMigOverMSGDays.TabIndex = 13
        Me.chkDoNotMigOverMSGDays.Text = "Do not migrate messages older than the specified days"
        Me.chkDoNotMigOverMSGDays.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        '
        'chkDoNotMigOverMSGSize
        '
        Appearance76.FontData.BoldAsString = "True"
        Appearance76.FontData.Name = "Segoe UI"
        Appearance76.ForeColor = System.Drawing.Color.FromArgb(CType(CType(3, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(112, Byte), Integer))
        Me.chkDoNotMigOverMSGSize.Appearance = Appearance76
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
        Appearance77.FontData.BoldAsString = "True"
        Appearance77.FontData.Name = "Segoe UI"
        Appearance77.ForeColor = System.Drawing.Color.Black
        Me.chkMigRules.Appearance = Appearance77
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
        Me.chkMigRules.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        '
        'chkMigSendOnBehalfOF
        '
        Appearance78.FontData.BoldAsString = "True"
        Appearance78.FontData.Name = "Segoe UI"
        Appearance78.ForeColor = System.Drawing.Color.Black
        Me.chkMigSendOnBehalfOF.Appearance = Appearance78
        Me.chkMigSendOnBehalfOF.Checked = True
        Me.chkMigSendOnBehalfOF.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkMigSendOnBehalfOF, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkMigSendOnBehalfOF, True)
        Me.ConfigSettingsManager1.SetKey(Me.chkMigSendOnBehalfOF, "")
        Me.chkMigSendOnBehalfOF.Location = New System.Drawing.Point(21, 217)
        Me.chkMigSendOnBehalfOF.Name = "chkMigSendOnBehalfOF"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkMigSendOnBehalfOF, New String() {"checked"})
        Me.chkMigSendOnBehalfOF.Size = New System.Drawing.Size(324, 23)
        Me.chkMigSendOnBehalfOF.TabIndex = 8
        Me.chkMigSendOnBehalfOF.Text = "Migrate and translate send on behalf of rights"
        Me.chkMigSendOnBehalfOF.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        '
        'chkMigDelegates
        '
        Appearance79.FontData.BoldAsString = "True"
        Appearance79.FontData.Name = "Segoe UI"
        Appearance79.ForeColor = System.Drawing.Color.Black
        Me.chkMigDelegates.Appearance = Appearance79
        Me.chkMigDelegates.Checked = True
        Me.chkMigDelegates.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkMigDelegates, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkMigDelegates, True)
        Me.ConfigSettingsManager1.SetKey(Me.chkMigDelegates, "")
        Me.chkMigDelegates.Location = New System.Drawing.Point(21, 175)
        Me.chkMigDelegates.Name = "chkMigDelegates"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkMigDelegates, New String() {"checked"})
        Me.chkMigDelegates.Size = New System.Drawing.Size(372, 18)
        Me.chkMigDelegates.TabIndex = 6
        Me.chkMigDelegates.Text = "Migrate and translate mailbox folder delegates"
        Me.chkMigDelegates.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        '
        'chkMigFoldersAndData
        '
        Appearance80.FontData.BoldAsString = "True"
        Appearance80.FontData.Name = "Segoe UI"
        Appearance80.ForeColor = System.Drawing.Color.Black
        Me.chkMigFoldersAndData.Appearance = Appearance80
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
        Me.chkMigFoldersAndData.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        '
        'UltraLabel19
        '
        Appearance81.FontData.Name = "Segoe UI"
        Appearance81.ForeColor = System.Drawing.Color.Black
        Appearance81.TextVAlignAsString = "Bottom"
        Me.UltraLabel19.Appearance = Appearance81
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel19, "")
        Me.UltraLabel19.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraLabel19.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel19, "")
        Me.UltraLabel19.Location = New System.Drawing.Point(0, 36)
        Me.UltraLabel19.Name = "UltraLabel19"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel19, Nothing)
        Me.UltraLabel19.Size = New System.Drawing.Size(712, 16)
        Me.UltraLabel19.TabIndex = 1
        Me.UltraLabel19.Text = "Please specify the data migration policies you would like enforced during the mig" & _
    "ration"
        Me.UltraLabel19.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        '
        'lblDataMigrationOptions
        '
        Appearance82.FontData.Name = "Segoe UI"
        Appearance82.ForeColor = System.Drawing.Color.FromArgb(CType(CType(8, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Appearance82.TextVAlignAsString = "Bottom"
        Me.lblDataMigrationOptions.Appearance = Appearance82
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblDataMigrationOptions, "")
        Me.lblDataMigrationOptions.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblDataMigrationOptions.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.lblDataMigrationOptions, "")
        Me.lblDataMigrationOptions.Location = New System.Drawing.Point(0, 0)
        Me.lblDataMigrationOptions.Name = "lblDataMigrationOptions"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblDataMigrationOptions, Nothing)
        Me.lblDataMigrationOptions.Size = New System.Drawing.Size(712, 36)
        Me.lblDataMigrationOptions.TabIndex = 0
        Me.lblDataMigrationOptions.Text = "Mailbox data options"
        Me.lblDataMigrationOptions.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        '
        'lblMigrateOnBehalfOfRights
        '
        Appearance83.FontData.Name = "Segoe UI"
        Me.lblMigrateOnBehalfOfRights.Appearance = Appearance83
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblMigrateOnBehalfOfRights, "")
        Me.lblMigrateOnBehalfOfRights.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.lblMigrateOnBehalfOfRights, "")
        Me.lblMigrateOnBehalfOfRights.Location = New System.Drawing.Point(37, 245)
        Me.lblMigrateOnBehalfOfRights.Name = "lblMigrateOnBehalfOfRights"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblMigrateOnBehalfOfRights, Nothing)
        Me.lblMigrateOnBehalfOfRights.Size = New System.Drawing.Size(513, 12)
        Me.lblMigrateOnBehalfOfRights.TabIndex = 10
        Me.lblMigrateOnBehalfOfRights.Text = "This option controls if the application should preserve mailbox send on behalf de" & _
    "legates and permissions during the migration"
        Me.lblMigrateOnBehalfOfRights.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        '
        'pageTargetProperties
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.pageTargetProperties, "")
        Me.pageTargetProperties.Controls.Add(Me.tabTargetProperties)
        Me.pageTargetProperties.Controls.Add(Me.UltraLabel55)
        Me.pageTargetProperties.Controls.Add(Me.UltraLabel56)
        Me.ConfigSettingsManager1.SetKey(Me.pageTargetProperties, "")
        Me.pageTargetProperties.Location = New System.Drawing.Point(-10000, -10000)
        Me.pageTargetProperties.Name = "pageTargetProperties"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.pageTargetProperties, Nothing)
        Me.pageTargetProperties.Size = New System.Drawing.Size(712, 519)
        Me.pageTargetProperties.Tag = "9"
        '
        'tabTargetProperties
        '
        Appearance84.BackColor = System.Drawing.Color.White
        Me.tabTargetProperties.ActiveTabAppearance = Appearance84
        Appearance85.BackColor = System.Drawing.Color.White
        Me.tabTargetProperties.Appearance = Appearance85
        Appearance86.BackColor = System.Drawing.Color.White
        Appearance86.FontData.Name = "Segoe UI"
        Me.tabTargetProperties.ClientAreaAppearance = Appearance86
        Me.ConfigSettingsManager1.SetControlGroup(Me.tabTargetProperties, "")
        Me.tabTargetProperties.Controls.Add(Me.UltraTabSharedControlsPage4)
        Me.tabTargetProperties.Controls.Add(Me.pageADProperties)
        Me.tabTargetProperties.Controls.Add(Me.UltraTabPageControl18)
        Me.tabTargetProperties.Controls.Add(Me.UltraTabPageControl9)
        Me.tabTargetProperties.Controls.Add(Me.UltraTabPageControl17)
        Me.ConfigSettingsManager1.SetKey(Me.tabTargetProperties, "")
        Me.tabTargetProperties.Location = New System.Drawing.Point(10, 70)
        Me.tabTargetProperties.Name = "tabTargetProperties"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.tabTargetProperties, Nothing)
        Me.tabTargetProperties.SharedControlsPage = Me.UltraTabSharedControlsPage4
        Me.tabTargetProperties.Size = New System.Drawing.Size(692, 409)
        Me.tabTargetProperties.TabIndex = 2
        UltraTab10.TabPage = Me.pageADProperties
        UltraTab10.Text = "Active Directory properties"
        UltraTab11.TabPage = Me.UltraTabPageControl18
        UltraTab11.Text = "Exchange mailbox settings"
        UltraTab12.Key = "UM"
        UltraTab12.TabPage = Me.UltraTabPageControl9
        UltraTab12.Tag = "UM"
        UltraTab12.Text = "Exchange 2007 UM Options"
        UltraTab12.Visible = False
        UltraTab13.Key = "AS"
        UltraTab13.TabPage = Me.UltraTabPageControl17
        UltraTab13.Tag = "AS"
        UltraTab13.Text = "Exchange 2007 ActiveSync/MRM"
        UltraTab13.Visible = False
        Me.tabTargetProperties.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab10, UltraTab11, UltraTab12, UltraTab13})
        Me.tabTargetProperties.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        '
        'UltraTabSharedControlsPage4
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraTabSharedControlsPage4, "")
        Me.ConfigSettingsManager1.SetKey(Me.UltraTabSharedControlsPage4, "")
        Me.UltraTabSharedControlsPage4.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabSharedControlsPage4.Name = "UltraTabSharedControlsPage4"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraTabSharedControlsPage4, Nothing)
        Me.UltraTabSharedControlsPage4.Size = New System.Drawing.Size(688, 383)
        '
        'UltraLabel55
        '
        Appearance89.FontData.Name = "Segoe UI"
        Appearance89.ForeColor = System.Drawing.Color.Black
        Appearance89.TextVAlignAsString = "Bottom"
        Me.UltraLabel55.Appearance = Appearance89
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel55, "")
        Me.UltraLabel55.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraLabel55.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel55, "")
        Me.UltraLabel55.Location = New System.Drawing.Point(0, 36)
        Me.UltraLabel55.Name = "UltraLabel55"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel55, Nothing)
        Me.UltraLabel55.Size = New System.Drawing.Size(712, 16)
        Me.UltraLabel55.TabIndex = 1
        Me.UltraLabel55.Text = "Please specify Active Directory and Exchange provisioning options for target objec" & _
    "ts"
        Me.UltraLabel55.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        '
        'UltraLabel56
        '
        Appearance90.FontData.Name = "Segoe UI"
        Appearance90.ForeColor = System.Drawing.Color.FromArgb(CType(CType(8, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Appearance90.TextVAlignAsString = "Bottom"
        Me.UltraLabel56.Appearance = Appearance90
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel56, "")
        Me.UltraLabel56.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraLabel56.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel56, "")
        Me.UltraLabel56.Location = New System.Drawing.Point(0, 0)
        Me.UltraLabel56.Name = "UltraLabel56"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel56, Nothing)
        Me.UltraLabel56.Size = New System.Drawing.Size(712, 36)
        Me.UltraLabel56.TabIndex = 0
        Me.UltraLabel56.Text = "Target properties"
        Me.UltraLabel56.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        '
        'pageMigrationOptions
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.pageMigrationOptions, "")
        Me.pageMigrationOptions.Controls.Add(Me.UltraGroupBox18)
        Me.pageMigrationOptions.Controls.Add(Me.UltraLabel74)
        Me.pageMigrationOptions.Controls.Add(Me.UltraLabel75)
        Me.ConfigSettingsManager1.SetKey(Me.pageMigrationOptions, "")
        Me.pageMigrationOptions.Location = New System.Drawing.Point(-10000, -10000)
        Me.pageMigrationOptions.Name = "pageMigrationOptions"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.pageMigrationOptions, Nothing)
        Me.pageMigrationOptions.Size = New System.Drawing.Size(712, 519)
        Me.pageMigrationOptions.Tag = "10"
        '
        'UltraGroupBox18
        '
        Me.UltraGroupBox18.BorderStyle = Infragistics.Win.Misc.GroupBoxBorderStyle.RoundedSolid
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraGroupBox18, "")
        Me.UltraGroupBox18.Controls.Add(Me.MigOptions)
        Me.ConfigSettingsManager1.SetKey(Me.UltraGroupBox18, "")
        Me.UltraGroupBox18.Location = New System.Drawing.Point(9, 65)
        Me.UltraGroupBox18.Name = "UltraGroupBox18"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraGroupBox18, Nothing)
        Me.UltraGroupBox18.Size = New System.Drawing.Size(695, 414)
        Me.UltraGroupBox18.TabIndex = 2
        '
        'MigOptions
        '
        Appearance91.BackColor = System.Drawing.Color.White
        Appearance91.BackColor2 = System.Drawing.Color.WhiteSmoke
        Appearance91.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance91.BorderColor3DBase = System.Drawing.Color.Silver
        Appearance91.FontData.Name = "Segoe UI"
        Me.MigOptions.Appearance = Appearance91
        Appearance92.BackColor = System.Drawing.Color.White
        Appearance92.BackGradientStyle = Infragistics.Win.GradientStyle.None
        Appearance92.BackHatchStyle = Infragistics.Win.BackHatchStyle.None
        Me.MigOptions.ClientAreaAppearance = Appearance92
        Me.ConfigSettingsManager1.SetControlGroup(Me.MigOptions, "")
        Me.MigOptions.Controls.Add(Me.pageGeneralMigrationOptions)
        Me.MigOptions.Controls.Add(Me.UltraTabSharedControlsPage2)
        Me.MigOptions.Controls.Add(Me.pageMailboxOwnership)
        Me.MigOptions.Controls.Add(Me.UltraTabPageControl22)
        Me.MigOptions.Controls.Add(Me.UltraTabPageControl26)
        Me.MigOptions.Controls.Add(Me.UltraTabPageControl1)
        Me.MigOptions.Controls.Add(Me.UltraTabPageControl2)
        Me.MigOptions.Controls.Add(Me.tabPageSharePoint)
        Me.MigOptions.Controls.Add(Me.UltraTabPageControl4)
        Me.MigOptions.Controls.Add(Me.tabPageNotificationSettings)
        Me.MigOptions.Controls.Add(Me.UltraTabPageControl6)
        Me.MigOptions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ConfigSettingsManager1.SetKey(Me.MigOptions, "")
        Me.MigOptions.Location = New System.Drawing.Point(1, 0)
        Me.MigOptions.Name = "MigOptions"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.MigOptions, Nothing)
        Appearance93.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Appearance93.BackColor2 = System.Drawing.Color.White
        Appearance93.BackGradientStyle = Infragistics.Win.GradientStyle.DiagonalUp
        Me.MigOptions.SelectedTabAppearance = Appearance93
        Me.MigOptions.SharedControlsPage = Me.UltraTabSharedControlsPage2
        Me.MigOptions.Size = New System.Drawing.Size(693, 413)
        Me.MigOptions.Style = Infragistics.Win.UltraWinTabControl.UltraTabControlStyle.ButtonSquare
        Me.MigOptions.TabIndex = 0
        Me.MigOptions.TabLayoutStyle = Infragistics.Win.UltraWinTabs.TabLayoutStyle.MultiRowTabsPerRow
        Me.MigOptions.TabOrientation = Infragistics.Win.UltraWinTabs.TabOrientation.TopLeft
    End Sub

End Class
