Partial Class FormMigrationLight
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart4()
        Dim Appearance27 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance28 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ValueListItem13 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem14 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem15 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim Appearance31 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance32 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ValueListItem10 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem11 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem12 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim Appearance16 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance17 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance18 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance19 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ValueListItem22 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem23 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim Appearance24 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance20 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance21 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance22 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance23 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance36 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraToolTipInfo26 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Use this button to browse for an ActiveSynch policy", Infragistics.Win.ToolTipImage.Info, "Browse for ActiveSynch policy", Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance35 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance34 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance40 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance41 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance42 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance43 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance26 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraToolTipInfo1 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Select None", Infragistics.Win.ToolTipImage.Warning, Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance10 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraToolTipInfo5 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Use the advanced search to select the starting OU to search within..", Infragistics.Win.ToolTipImage.Info, "Advanced", Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance29 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraToolTipInfo3 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Select All", Infragistics.Win.ToolTipImage.Warning, Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance12 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraToolTipInfo20 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Use this button to un-match one or more selected recipients. Once un-matched, the recipient will be move back to the un-matched recipients tab", Infragistics.Win.ToolTipImage.Info, "Unmatch Recipients", Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance14 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance15 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance25 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraToolTipInfo24 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Use this button to generate a matched recipients report", Infragistics.Win.ToolTipImage.Info, "Matched Recipients Report", Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance30 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Column36 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("SourceServer")
        Dim Column39 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("TargetSamAccountName")
        Dim Column37 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("TargetDisplayName")
        Dim Column41 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("IsTargetMailEnabled")
        Dim Column38 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("TargetDN")
        Dim Column43 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("TargetContainer")
        Dim Column42 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("TargetUPN")
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMigrationLight))
        txtProhibitSendnRreceiveAtKB.Name = "txtProhibitSendnRreceiveAtKB"
        txtProhibitSendnRreceiveAtKB.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        txtProhibitSendnRreceiveAtKB.ReadOnly = True
        txtProhibitSendnRreceiveAtKB.Size = New System.Drawing.Size(100, 21)
        txtProhibitSendnRreceiveAtKB.TabIndex = 6
        '
        'grpReceipientLimits
        '
        Appearance27.BackColor = System.Drawing.Color.Transparent
        Appearance27.FontData.Name = "Segoe UI"
        Me.grpReceipientLimits.Appearance = Appearance27
        Me.grpReceipientLimits.Controls.Add(Me.ExchangeRecipientLimit)
        Me.grpReceipientLimits.Controls.Add(Me.txtReceipientLimit)
        Appearance28.FontData.BoldAsString = "True"
        Appearance28.ForeColor = System.Drawing.Color.Black
        Me.grpReceipientLimits.HeaderAppearance = Appearance28
        Me.grpReceipientLimits.Location = New System.Drawing.Point(62, 153)
        Me.grpReceipientLimits.Name = "grpReceipientLimits"
        Me.grpReceipientLimits.Size = New System.Drawing.Size(497, 58)
        Me.grpReceipientLimits.TabIndex = 2
        Me.grpReceipientLimits.Text = "Recipient limits"
        Me.grpReceipientLimits.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'ExchangeRecipientLimit
        '
        Me.ExchangeRecipientLimit.BackColor = System.Drawing.Color.Transparent
        Me.ExchangeRecipientLimit.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.ExchangeRecipientLimit.CheckedIndex = 1
        ValueListItem13.DataValue = 0
        ValueListItem13.DisplayText = "Copy from source"
        ValueListItem14.DataValue = 1
        ValueListItem14.DisplayText = "Use Exchange default"
        ValueListItem15.DataValue = 2
        ValueListItem15.DisplayText = "Specify value Max"
        Me.ExchangeRecipientLimit.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem13, ValueListItem14, ValueListItem15})
        Me.ExchangeRecipientLimit.Location = New System.Drawing.Point(7, 23)
        Me.ExchangeRecipientLimit.Name = "ExchangeRecipientLimit"
        Me.ExchangeRecipientLimit.Size = New System.Drawing.Size(363, 20)
        Me.ExchangeRecipientLimit.TabIndex = 0
        Me.ExchangeRecipientLimit.Text = "Use Exchange default"
        Me.ExchangeRecipientLimit.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'txtReceipientLimit
        '
        Me.txtReceipientLimit.Location = New System.Drawing.Point(378, 22)
        Me.txtReceipientLimit.MinValue = 0
        Me.txtReceipientLimit.Name = "txtReceipientLimit"
        Me.txtReceipientLimit.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.txtReceipientLimit.ReadOnly = True
        Me.txtReceipientLimit.Size = New System.Drawing.Size(100, 21)
        Me.txtReceipientLimit.TabIndex = 1
        '
        'grpReceivingMessageSizeLimit
        '
        Appearance31.BackColor = System.Drawing.Color.Transparent
        Appearance31.FontData.Name = "Segoe UI"
        Me.grpReceivingMessageSizeLimit.Appearance = Appearance31
        Me.grpReceivingMessageSizeLimit.Controls.Add(Me.ReceivingMessageSizeLimit)
        Me.grpReceivingMessageSizeLimit.Controls.Add(Me.txtReceivingMessageSizeLimit)
        Appearance32.FontData.BoldAsString = "True"
        Appearance32.ForeColor = System.Drawing.Color.Black
        Me.grpReceivingMessageSizeLimit.HeaderAppearance = Appearance32
        Me.grpReceivingMessageSizeLimit.Location = New System.Drawing.Point(62, 77)
        Me.grpReceivingMessageSizeLimit.Name = "grpReceivingMessageSizeLimit"
        Me.grpReceivingMessageSizeLimit.Size = New System.Drawing.Size(497, 60)
        Me.grpReceivingMessageSizeLimit.TabIndex = 1
        Me.grpReceivingMessageSizeLimit.Text = "Receiving message size limit"
        Me.grpReceivingMessageSizeLimit.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'ReceivingMessageSizeLimit
        '
        Me.ReceivingMessageSizeLimit.BackColor = System.Drawing.Color.Transparent
        Me.ReceivingMessageSizeLimit.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.ReceivingMessageSizeLimit.CheckedIndex = 1
        ValueListItem10.DataValue = 0
        ValueListItem10.DisplayText = "Copy from source"
        ValueListItem11.DataValue = 1
        ValueListItem11.DisplayText = "Use Exchange default"
        ValueListItem12.DataValue = 2
        ValueListItem12.DisplayText = "Specify value Max KB"
        Me.ReceivingMessageSizeLimit.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem10, ValueListItem11, ValueListItem12})
        Me.ReceivingMessageSizeLimit.Location = New System.Drawing.Point(7, 29)
        Me.ReceivingMessageSizeLimit.Name = "ReceivingMessageSizeLimit"
        Me.ReceivingMessageSizeLimit.Size = New System.Drawing.Size(363, 19)
        Me.ReceivingMessageSizeLimit.TabIndex = 1
        Me.ReceivingMessageSizeLimit.Text = "Use Exchange default"
        Me.ReceivingMessageSizeLimit.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'txtReceivingMessageSizeLimit
        '
        Me.txtReceivingMessageSizeLimit.Location = New System.Drawing.Point(377, 24)
        Me.txtReceivingMessageSizeLimit.MinValue = 0
        Me.txtReceivingMessageSizeLimit.Name = "txtReceivingMessageSizeLimit"
        Me.txtReceivingMessageSizeLimit.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.txtReceivingMessageSizeLimit.ReadOnly = True
        Me.txtReceivingMessageSizeLimit.Size = New System.Drawing.Size(100, 21)
        Me.txtReceivingMessageSizeLimit.TabIndex = 0
        '
        'UltraExplorerBarContainerControl8
        '
        Me.UltraExplorerBarContainerControl8.Controls.Add(Me.chkDonotAllowOutOfOfficeMessage)
        Me.UltraExplorerBarContainerControl8.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraExplorerBarContainerControl8.Name = "UltraExplorerBarContainerControl8"
        Me.UltraExplorerBarContainerControl8.Size = New System.Drawing.Size(635, 51)
        Me.UltraExplorerBarContainerControl8.TabIndex = 0
        '
        'chkDonotAllowOutOfOfficeMessage
        '
        Me.chkDonotAllowOutOfOfficeMessage.BackColor = System.Drawing.Color.Transparent
        Me.chkDonotAllowOutOfOfficeMessage.BackColorInternal = System.Drawing.Color.Transparent
        Me.chkDonotAllowOutOfOfficeMessage.Location = New System.Drawing.Point(64, 7)
        Me.chkDonotAllowOutOfOfficeMessage.Name = "chkDonotAllowOutOfOfficeMessage"
        Me.chkDonotAllowOutOfOfficeMessage.Size = New System.Drawing.Size(493, 23)
        Me.chkDonotAllowOutOfOfficeMessage.TabIndex = 0
        Me.chkDonotAllowOutOfOfficeMessage.Text = "Do not allow external out of office messages to be sent to external recipients"
        Me.chkDonotAllowOutOfOfficeMessage.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'UltraExplorerBarContainerControl4
        '
        Me.UltraExplorerBarContainerControl4.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.UltraExplorerBarContainerControl4.Controls.Add(Me.chkExtensionLogFile)
        Me.UltraExplorerBarContainerControl4.Controls.Add(Me.txtUMMailBoxPolicy)
        Me.UltraExplorerBarContainerControl4.Controls.Add(Me.txtUMExtension)
        Me.UltraExplorerBarContainerControl4.Controls.Add(Me.chkGenerateUMExtension)
        Me.UltraExplorerBarContainerControl4.Controls.Add(Me.rdoUMPhoneValue)
        Me.UltraExplorerBarContainerControl4.Controls.Add(Me.chkAssignUMMailboxExtension)
        Me.UltraExplorerBarContainerControl4.Controls.Add(Me.butUMMailBoxPolicy)
        Me.UltraExplorerBarContainerControl4.Controls.Add(Me.chkEnableUMUsers)
        Me.UltraExplorerBarContainerControl4.Controls.Add(Me.chkDisableUMUsers)
        Me.UltraExplorerBarContainerControl4.Controls.Add(Me.UltraLabel64)
        Me.UltraExplorerBarContainerControl4.Controls.Add(Me.lblUMOptions)
        Me.UltraExplorerBarContainerControl4.Location = New System.Drawing.Point(18, 44)
        Me.UltraExplorerBarContainerControl4.Name = "UltraExplorerBarContainerControl4"
        Me.UltraExplorerBarContainerControl4.Padding = New System.Windows.Forms.Padding(2, 4, 2, 2)
        Me.UltraExplorerBarContainerControl4.Size = New System.Drawing.Size(505, 0)
        Me.UltraExplorerBarContainerControl4.TabIndex = 0
        Me.UltraExplorerBarContainerControl4.Visible = False
        '
        'chkExtensionLogFile
        '
        Appearance16.BackColor = System.Drawing.Color.Transparent
        Appearance16.BackGradientAlignment = Infragistics.Win.GradientAlignment.Form
        Appearance16.BackGradientStyle = Infragistics.Win.GradientStyle.None
        Appearance16.FontData.BoldAsString = "False"
        Me.chkExtensionLogFile.Appearance = Appearance16
        Me.chkExtensionLogFile.BackColor = System.Drawing.Color.Transparent
        Me.chkExtensionLogFile.BackColorInternal = System.Drawing.Color.Transparent
        Me.chkExtensionLogFile.Enabled = False
        Me.chkExtensionLogFile.Location = New System.Drawing.Point(182, 239)
        Me.chkExtensionLogFile.Name = "chkExtensionLogFile"
        Me.chkExtensionLogFile.Size = New System.Drawing.Size(305, 22)
        Me.chkExtensionLogFile.TabIndex = 7
        Me.chkExtensionLogFile.Text = "Log assigned extensions to extensions log file (ExExt.log)"
        '
        'txtUMMailBoxPolicy
        '
        Appearance17.BackGradientAlignment = Infragistics.Win.GradientAlignment.Form
        Appearance17.BackGradientStyle = Infragistics.Win.GradientStyle.ForwardDiagonal
        Me.txtUMMailBoxPolicy.Appearance = Appearance17
        Me.txtUMMailBoxPolicy.Enabled = False
        Me.txtUMMailBoxPolicy.Location = New System.Drawing.Point(0, 275)
        Me.txtUMMailBoxPolicy.Name = "txtUMMailBoxPolicy"
        Me.txtUMMailBoxPolicy.NullText = "<No Unified Messaging Mailbox Policy Specified>"
        Me.txtUMMailBoxPolicy.ReadOnly = True
        Me.txtUMMailBoxPolicy.Size = New System.Drawing.Size(436, 21)
        Me.txtUMMailBoxPolicy.TabIndex = 9
        '
        'txtUMExtension
        '
        Me.txtUMExtension.Enabled = False
        Me.txtUMExtension.Location = New System.Drawing.Point(23, 241)
        Me.txtUMExtension.MaxValue = 999999999
        Me.txtUMExtension.MinValue = 1
        Me.txtUMExtension.Name = "txtUMExtension"
        Me.txtUMExtension.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.txtUMExtension.Size = New System.Drawing.Size(148, 21)
        Me.txtUMExtension.TabIndex = 8
        '
        'chkGenerateUMExtension
        '
        Appearance18.BackColor = System.Drawing.Color.Transparent
        Appearance18.BackGradientAlignment = Infragistics.Win.GradientAlignment.Form
        Appearance18.BackGradientStyle = Infragistics.Win.GradientStyle.None
        Appearance18.FontData.BoldAsString = "False"
        Me.chkGenerateUMExtension.Appearance = Appearance18
        Me.chkGenerateUMExtension.BackColor = System.Drawing.Color.Transparent
        Me.chkGenerateUMExtension.BackColorInternal = System.Drawing.Color.Transparent
        Me.chkGenerateUMExtension.Enabled = False
        Me.chkGenerateUMExtension.Location = New System.Drawing.Point(5, 208)
        Me.chkGenerateUMExtension.Name = "chkGenerateUMExtension"
        Me.chkGenerateUMExtension.Size = New System.Drawing.Size(484, 26)
        Me.chkGenerateUMExtension.TabIndex = 6
        Me.chkGenerateUMExtension.Text = "Generate new extensions by incrementing the specified number sequence by one (1)." &
    " e.g 602-555-1212, 602-555-1213, 602-555-1214"
        '
        'rdoUMPhoneValue
        '
        Appearance19.BackColor = System.Drawing.Color.Transparent
        Appearance19.BackGradientAlignment = Infragistics.Win.GradientAlignment.Form
        Appearance19.BackGradientStyle = Infragistics.Win.GradientStyle.None
        Me.rdoUMPhoneValue.Appearance = Appearance19
        Me.rdoUMPhoneValue.BackColor = System.Drawing.Color.Transparent
        Me.rdoUMPhoneValue.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.rdoUMPhoneValue.Enabled = False
        ValueListItem22.DataValue = "Default Item"
        ValueListItem22.DisplayText = "Use phone number value from source objects Business field"
        ValueListItem23.DataValue = "ValueListItem1"
        ValueListItem23.DisplayText = "Use phone number from target objects Business field"
        Me.rdoUMPhoneValue.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem22, ValueListItem23})
        Me.rdoUMPhoneValue.ItemSpacingVertical = 2
        Me.rdoUMPhoneValue.Location = New System.Drawing.Point(21, 168)
        Me.rdoUMPhoneValue.Margin = New System.Windows.Forms.Padding(0)
        Me.rdoUMPhoneValue.Name = "rdoUMPhoneValue"
        Me.rdoUMPhoneValue.Size = New System.Drawing.Size(328, 41)
        Me.rdoUMPhoneValue.TabIndex = 5
        Me.rdoUMPhoneValue.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'chkAssignUMMailboxExtension
        '
        Appearance24.BackColor = System.Drawing.Color.Transparent
        Appearance24.BackGradientAlignment = Infragistics.Win.GradientAlignment.Form
        Appearance24.BackGradientStyle = Infragistics.Win.GradientStyle.None
        Appearance24.FontData.BoldAsString = "False"
        Me.chkAssignUMMailboxExtension.Appearance = Appearance24
        Me.chkAssignUMMailboxExtension.BackColor = System.Drawing.Color.Transparent
        Me.chkAssignUMMailboxExtension.BackColorInternal = System.Drawing.Color.Transparent
        Me.chkAssignUMMailboxExtension.Enabled = False
        Me.chkAssignUMMailboxExtension.Location = New System.Drawing.Point(5, 132)
        Me.chkAssignUMMailboxExtension.Name = "chkAssignUMMailboxExtension"
        Me.chkAssignUMMailboxExtension.Size = New System.Drawing.Size(486, 34)
        Me.chkAssignUMMailboxExtension.TabIndex = 4
        Me.chkAssignUMMailboxExtension.Text = "Assign mailbox extension using extension number for the user in the Business fiel" &
    "d on the Address and Phone tab in the user's properties, as follows:"
        '
        'butUMMailBoxPolicy
        '
        Appearance20.BackColor = System.Drawing.Color.Transparent
        Me.butUMMailBoxPolicy.Appearance = Appearance20
        Me.butUMMailBoxPolicy.ButtonStyle = Infragistics.Win.UIElementButtonStyle.ButtonSoft
        Me.butUMMailBoxPolicy.Enabled = False
        Me.butUMMailBoxPolicy.Location = New System.Drawing.Point(442, 275)
        Me.butUMMailBoxPolicy.Name = "butUMMailBoxPolicy"
        Me.butUMMailBoxPolicy.Size = New System.Drawing.Size(44, 20)
        Me.butUMMailBoxPolicy.TabIndex = 10
        Me.butUMMailBoxPolicy.Text = "..."
        '
        'chkEnableUMUsers
        '
        Appearance21.BackColor = System.Drawing.Color.Transparent
        Appearance21.BackGradientAlignment = Infragistics.Win.GradientAlignment.Form
        Appearance21.BackGradientStyle = Infragistics.Win.GradientStyle.None
        Appearance21.FontData.BoldAsString = "False"
        Appearance21.ForeColor = System.Drawing.Color.Black
        Me.chkEnableUMUsers.Appearance = Appearance21
        Me.chkEnableUMUsers.BackColor = System.Drawing.Color.Transparent
        Me.chkEnableUMUsers.BackColorInternal = System.Drawing.Color.Transparent
        Me.chkEnableUMUsers.Location = New System.Drawing.Point(1, 112)
        Me.chkEnableUMUsers.Name = "chkEnableUMUsers"
        Me.chkEnableUMUsers.Size = New System.Drawing.Size(486, 16)
        Me.chkEnableUMUsers.TabIndex = 3
        Me.chkEnableUMUsers.Text = "Enable migrated users for Unified Messaging"
        '
        'chkDisableUMUsers
        '
        Appearance22.BackColor = System.Drawing.Color.Transparent
        Appearance22.BackGradientAlignment = Infragistics.Win.GradientAlignment.Form
        Appearance22.BackGradientStyle = Infragistics.Win.GradientStyle.None
        Appearance22.FontData.BoldAsString = "False"
        Appearance22.ForeColor = System.Drawing.Color.Black
        Me.chkDisableUMUsers.Appearance = Appearance22
        Me.chkDisableUMUsers.BackColor = System.Drawing.Color.Transparent
        Me.chkDisableUMUsers.BackColorInternal = System.Drawing.Color.Transparent
        Me.chkDisableUMUsers.Location = New System.Drawing.Point(1, 93)
        Me.chkDisableUMUsers.Name = "chkDisableUMUsers"
        Me.chkDisableUMUsers.Size = New System.Drawing.Size(486, 19)
        Me.chkDisableUMUsers.TabIndex = 1
        Me.chkDisableUMUsers.Text = "Disable migrated users for Unified Messaging (If already enabled)"
        '
        'UltraLabel64
        '
        Me.UltraLabel64.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraLabel64.Location = New System.Drawing.Point(2, 95)
        Me.UltraLabel64.Name = "UltraLabel64"
        Me.UltraLabel64.Size = New System.Drawing.Size(501, 0)
        Me.UltraLabel64.TabIndex = 2
        '
        'lblUMOptions
        '
        Appearance23.BackColor = System.Drawing.Color.Transparent
        Appearance23.BackGradientAlignment = Infragistics.Win.GradientAlignment.Form
        Appearance23.BackGradientStyle = Infragistics.Win.GradientStyle.None
        Appearance23.FontData.BoldAsString = "False"
        Appearance23.ForeColor = System.Drawing.Color.Black
        Me.lblUMOptions.Appearance = Appearance23
        Me.lblUMOptions.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblUMOptions.Location = New System.Drawing.Point(2, 4)
        Me.lblUMOptions.Name = "lblUMOptions"
        Me.lblUMOptions.Padding = New System.Drawing.Size(19, 0)
        Me.lblUMOptions.Size = New System.Drawing.Size(501, 91)
        Me.lblUMOptions.TabIndex = 0
        Me.lblUMOptions.Text = resources.GetString("lblUMOptions.Text")
        '
        'UltraExplorerBarContainerControl5
        '
        Me.UltraExplorerBarContainerControl5.Controls.Add(Me.butActiveSyncMailBoxPolicy)
        Me.UltraExplorerBarContainerControl5.Controls.Add(Me.txtActiveSyncMailboxPolicy)
        Me.UltraExplorerBarContainerControl5.Controls.Add(Me.lblExchange2007ActiveSync)
        Me.UltraExplorerBarContainerControl5.Controls.Add(Me.UltraPictureBox10)
        Me.UltraExplorerBarContainerControl5.Controls.Add(Me.chkDisableActiveSyncSupport)
        Me.UltraExplorerBarContainerControl5.Controls.Add(Me.chkAssignActiveSyncMailboxPolicy)
        Me.UltraExplorerBarContainerControl5.Controls.Add(Me.lblActiveSyncMailBoxPolicy)
        Me.UltraExplorerBarContainerControl5.Controls.Add(Me.chkEnableActiveSyncSupport)
        Me.UltraExplorerBarContainerControl5.Location = New System.Drawing.Point(18, 44)
        Me.UltraExplorerBarContainerControl5.Name = "UltraExplorerBarContainerControl5"
        Me.UltraExplorerBarContainerControl5.Padding = New System.Windows.Forms.Padding(2, 4, 2, 2)
        Me.UltraExplorerBarContainerControl5.Size = New System.Drawing.Size(504, 0)
        Me.UltraExplorerBarContainerControl5.TabIndex = 0
        Me.UltraExplorerBarContainerControl5.Visible = False
        '
        'butActiveSyncMailBoxPolicy
        '
        Appearance36.BackColor = System.Drawing.Color.Transparent
        Me.butActiveSyncMailBoxPolicy.Appearance = Appearance36
        Me.butActiveSyncMailBoxPolicy.Enabled = False
        Me.butActiveSyncMailBoxPolicy.Location = New System.Drawing.Point(458, 160)
        Me.butActiveSyncMailBoxPolicy.Name = "butActiveSyncMailBoxPolicy"
        Me.butActiveSyncMailBoxPolicy.Size = New System.Drawing.Size(32, 21)
        Me.butActiveSyncMailBoxPolicy.TabIndex = 7
        Me.butActiveSyncMailBoxPolicy.Text = "..."
        UltraToolTipInfo26.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        UltraToolTipInfo26.ToolTipText = "Use this button to browse for an ActiveSynch policy"
        UltraToolTipInfo26.ToolTipTitle = "Browse for ActiveSynch policy"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.butActiveSyncMailBoxPolicy, UltraToolTipInfo26)
        '
        'txtActiveSyncMailboxPolicy
        '
        Me.txtActiveSyncMailboxPolicy.Enabled = False
        Me.txtActiveSyncMailboxPolicy.Location = New System.Drawing.Point(0, 159)
        Me.txtActiveSyncMailboxPolicy.Name = "txtActiveSyncMailboxPolicy"
        Me.txtActiveSyncMailboxPolicy.NullText = "<No ActiveSync Mailbox Policy Specified>"
        Me.txtActiveSyncMailboxPolicy.ReadOnly = True
        Me.txtActiveSyncMailboxPolicy.Size = New System.Drawing.Size(456, 21)
        Me.txtActiveSyncMailboxPolicy.TabIndex = 6
        '
        'lblExchange2007ActiveSync
        '
        Appearance35.BackColor = System.Drawing.Color.Transparent
        Me.lblExchange2007ActiveSync.Appearance = Appearance35
        Me.lblExchange2007ActiveSync.Location = New System.Drawing.Point(47, 21)
        Me.lblExchange2007ActiveSync.Name = "lblExchange2007ActiveSync"
        Me.lblExchange2007ActiveSync.Size = New System.Drawing.Size(438, 27)
        Me.lblExchange2007ActiveSync.TabIndex = 1
        Me.lblExchange2007ActiveSync.Text = "This tab lets you control Exchange 2007 ActiveSync and Managed Folder Mailbox pol" &
    "icys for all target recipients."
        '
        'UltraPictureBox10
        '
        Appearance34.BackColor = System.Drawing.Color.Transparent
        Appearance34.BackGradientAlignment = Infragistics.Win.GradientAlignment.Form
        Appearance34.BackGradientStyle = Infragistics.Win.GradientStyle.None
        Me.UltraPictureBox10.Appearance = Appearance34
        Me.UltraPictureBox10.BackColor = System.Drawing.Color.Transparent
        Me.UltraPictureBox10.BorderShadowColor = System.Drawing.Color.Empty
        Me.UltraPictureBox10.Image = CType(resources.GetObject("UltraPictureBox10.Image"), Object)
        Me.UltraPictureBox10.Location = New System.Drawing.Point(-5, 3)
        Me.UltraPictureBox10.Name = "UltraPictureBox10"
        Me.UltraPictureBox10.Size = New System.Drawing.Size(45, 42)
        Me.UltraPictureBox10.TabIndex = 0
        '
        'chkDisableActiveSyncSupport
        '
        Me.chkDisableActiveSyncSupport.BackColor = System.Drawing.Color.Transparent
        Me.chkDisableActiveSyncSupport.BackColorInternal = System.Drawing.Color.Transparent
        Me.chkDisableActiveSyncSupport.Location = New System.Drawing.Point(0, 67)
        Me.chkDisableActiveSyncSupport.Name = "chkDisableActiveSyncSupport"
        Me.chkDisableActiveSyncSupport.Size = New System.Drawing.Size(408, 14)
        Me.chkDisableActiveSyncSupport.TabIndex = 2
        Me.chkDisableActiveSyncSupport.Text = "Disable ActiveSync support for target mailboxes (Exchange 2007)"
        '
        'chkAssignActiveSyncMailboxPolicy
        '
        Me.chkAssignActiveSyncMailboxPolicy.BackColor = System.Drawing.Color.Transparent
        Me.chkAssignActiveSyncMailboxPolicy.BackColorInternal = System.Drawing.Color.Transparent
        Me.chkAssignActiveSyncMailboxPolicy.Enabled = False
        Me.chkAssignActiveSyncMailboxPolicy.Location = New System.Drawing.Point(0, 142)
        Me.chkAssignActiveSyncMailboxPolicy.Name = "chkAssignActiveSyncMailboxPolicy"
        Me.chkAssignActiveSyncMailboxPolicy.Size = New System.Drawing.Size(360, 13)
        Me.chkAssignActiveSyncMailboxPolicy.TabIndex = 5
        Me.chkAssignActiveSyncMailboxPolicy.Text = "Assign an ActiveSync mailbox policy to all recipients"
        '
        'lblActiveSyncMailBoxPolicy
        '
        Appearance40.BackColor = System.Drawing.Color.Transparent
        Me.lblActiveSyncMailBoxPolicy.Appearance = Appearance40
        Me.lblActiveSyncMailBoxPolicy.Location = New System.Drawing.Point(0, 107)
        Me.lblActiveSyncMailBoxPolicy.Name = "lblActiveSyncMailBoxPolicy"
        Me.lblActiveSyncMailBoxPolicy.Size = New System.Drawing.Size(480, 28)
        Me.lblActiveSyncMailBoxPolicy.TabIndex = 4
        Me.lblActiveSyncMailBoxPolicy.Text = "To specify an Exchange ActiveSync mailbox policy, select this check box, and then" &
    " click Browse to select the Exchange ActiveSync mailbox policy to be associated " &
    "with this mailbox"
        '
        'chkEnableActiveSyncSupport
        '
        Me.chkEnableActiveSyncSupport.BackColor = System.Drawing.Color.Transparent
        Me.chkEnableActiveSyncSupport.BackColorInternal = System.Drawing.Color.Transparent
        Me.chkEnableActiveSyncSupport.Location = New System.Drawing.Point(0, 83)
        Me.chkEnableActiveSyncSupport.Name = "chkEnableActiveSyncSupport"
        Me.chkEnableActiveSyncSupport.Size = New System.Drawing.Size(456, 14)
        Me.chkEnableActiveSyncSupport.TabIndex = 3
        Me.chkEnableActiveSyncSupport.Text = "Enable ActiveSync support for target mailboxes (Exchange 2007)"
        '
        'UltraExplorerBarContainerControl6
        '
        Me.UltraExplorerBarContainerControl6.Controls.Add(Me.lblMRM)
        Me.UltraExplorerBarContainerControl6.Controls.Add(Me.UltraLabel69)
        Me.UltraExplorerBarContainerControl6.Controls.Add(Me.chkDisableMRMMailboxPolicy)
        Me.UltraExplorerBarContainerControl6.Controls.Add(Me.butMRMMailboxPolicy)
        Me.UltraExplorerBarContainerControl6.Controls.Add(Me.txtMRMMailboxPolicy)
        Me.UltraExplorerBarContainerControl6.Controls.Add(Me.lblMRMMailboxPolicy)
        Me.UltraExplorerBarContainerControl6.Controls.Add(Me.chkEnableMRMMailboxPolicy)
        Me.UltraExplorerBarContainerControl6.Location = New System.Drawing.Point(18, 85)
        Me.UltraExplorerBarContainerControl6.Name = "UltraExplorerBarContainerControl6"
        Me.UltraExplorerBarContainerControl6.Size = New System.Drawing.Size(504, 0)
        Me.UltraExplorerBarContainerControl6.TabIndex = 1
        Me.UltraExplorerBarContainerControl6.Visible = False
        '
        'lblMRM
        '
        Appearance41.BackColor = System.Drawing.Color.Transparent
        Me.lblMRM.Appearance = Appearance41
        Me.lblMRM.Location = New System.Drawing.Point(5, 3)
        Me.lblMRM.Name = "lblMRM"
        Me.lblMRM.Size = New System.Drawing.Size(482, 95)
        Me.lblMRM.TabIndex = 0
        Me.lblMRM.Text = resources.GetString("lblMRM.Text")
        '
        'UltraLabel69
        '
        Appearance42.BackColor = System.Drawing.Color.Transparent
        Me.UltraLabel69.Appearance = Appearance42
        Me.UltraLabel69.Location = New System.Drawing.Point(5, 99)
        Me.UltraLabel69.Name = "UltraLabel69"
        Me.UltraLabel69.Size = New System.Drawing.Size(495, 13)
        Me.UltraLabel69.TabIndex = 1
        '
        'chkDisableMRMMailboxPolicy
        '
        Me.chkDisableMRMMailboxPolicy.BackColor = System.Drawing.Color.Transparent
        Me.chkDisableMRMMailboxPolicy.BackColorInternal = System.Drawing.Color.Transparent
        Me.chkDisableMRMMailboxPolicy.Location = New System.Drawing.Point(3, 127)
        Me.chkDisableMRMMailboxPolicy.Name = "chkDisableMRMMailboxPolicy"
        Me.chkDisableMRMMailboxPolicy.Size = New System.Drawing.Size(456, 20)
        Me.chkDisableMRMMailboxPolicy.TabIndex = 2
        Me.chkDisableMRMMailboxPolicy.Text = "Disable managed folder mailbox policy for all recipients"
        '
        'butMRMMailboxPolicy
        '
        Me.butMRMMailboxPolicy.Enabled = False
        Me.butMRMMailboxPolicy.Location = New System.Drawing.Point(455, 172)
        Me.butMRMMailboxPolicy.Name = "butMRMMailboxPolicy"
        Me.butMRMMailboxPolicy.Size = New System.Drawing.Size(32, 21)
        Me.butMRMMailboxPolicy.TabIndex = 5
        Me.butMRMMailboxPolicy.Text = "..."
        '
        'txtMRMMailboxPolicy
        '
        Me.txtMRMMailboxPolicy.Enabled = False
        Me.txtMRMMailboxPolicy.Location = New System.Drawing.Point(4, 172)
        Me.txtMRMMailboxPolicy.Name = "txtMRMMailboxPolicy"
        Me.txtMRMMailboxPolicy.NullText = "<No MRM Mailbox Policy Specified>"
        Me.txtMRMMailboxPolicy.ReadOnly = True
        Me.txtMRMMailboxPolicy.Size = New System.Drawing.Size(445, 21)
        Me.txtMRMMailboxPolicy.TabIndex = 4
        '
        'lblMRMMailboxPolicy
        '
        Appearance43.BackColor = System.Drawing.Color.Transparent
        Me.lblMRMMailboxPolicy.Appearance = Appearance43
        Me.lblMRMMailboxPolicy.Location = New System.Drawing.Point(1, 210)
        Me.lblMRMMailboxPolicy.Name = "lblMRMMailboxPolicy"
        Me.lblMRMMailboxPolicy.Size = New System.Drawing.Size(486, 52)
        Me.lblMRMMailboxPolicy.TabIndex = 6
        Me.lblMRMMailboxPolicy.Text = "To specify a messaging records management (MRM) policy, select the Enable policy " &
    "check box, and then use the Browse button to select the MRM mailbox policy to be " &
    "associated with target mailboxes. "
        '
        'chkEnableMRMMailboxPolicy
        '
        Me.chkEnableMRMMailboxPolicy.BackColor = System.Drawing.Color.Transparent
        Me.chkEnableMRMMailboxPolicy.BackColorInternal = System.Drawing.Color.Transparent
        Me.chkEnableMRMMailboxPolicy.Location = New System.Drawing.Point(3, 144)
        Me.chkEnableMRMMailboxPolicy.Name = "chkEnableMRMMailboxPolicy"
        Me.chkEnableMRMMailboxPolicy.Size = New System.Drawing.Size(455, 22)
        Me.chkEnableMRMMailboxPolicy.TabIndex = 3
        Me.chkEnableMRMMailboxPolicy.Text = "Enable managed folder mailbox policy for all recipients"
        '
        'pageMatchedRecipients
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.pageMatchedRecipients, "")
        Me.pageMatchedRecipients.Controls.Add(Me.cmdMatchedSelectNone)
        Me.pageMatchedRecipients.Controls.Add(Me.AutoMatchByContainer)
        Me.pageMatchedRecipients.Controls.Add(Me.cmdMatchedSelectAll)
        Me.pageMatchedRecipients.Controls.Add(Me.btnUnmatchSelected)
        Me.pageMatchedRecipients.Controls.Add(Me.butReportMatched)
        Me.pageMatchedRecipients.Controls.Add(Me.lstvMatchedRecipientsLV)
        Me.ConfigSettingsManager1.SetKey(Me.pageMatchedRecipients, "")
        Me.pageMatchedRecipients.Location = New System.Drawing.Point(-10000, -10000)
        Me.pageMatchedRecipients.Name = "pageMatchedRecipients"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.pageMatchedRecipients, Nothing)
        Me.pageMatchedRecipients.Size = New System.Drawing.Size(689, 396)
        '
        'cmdMatchedSelectNone
        '
        Me.cmdMatchedSelectNone.AcceptsFocus = False
        Appearance26.AlphaLevel = CType(56, Short)
        Appearance26.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance26.Image = My.Resources.Resources.clear_all_16
        Appearance26.ImageAlpha = Infragistics.Win.Alpha.Opaque
        Appearance26.ImageBackgroundAlpha = Infragistics.Win.Alpha.Opaque
        Appearance26.ImageHAlign = Infragistics.Win.HAlign.Center
        Appearance26.ImageVAlign = Infragistics.Win.VAlign.Middle
        Me.cmdMatchedSelectNone.Appearance = Appearance26
        Me.cmdMatchedSelectNone.ButtonStyle = Infragistics.Win.UIElementButtonStyle.FlatBorderless
        Me.ConfigSettingsManager1.SetControlGroup(Me.cmdMatchedSelectNone, "")
        Me.ConfigSettingsManager1.SetKey(Me.cmdMatchedSelectNone, "")
        Me.cmdMatchedSelectNone.Location = New System.Drawing.Point(32, 368)
        Me.cmdMatchedSelectNone.Name = "cmdMatchedSelectNone"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.cmdMatchedSelectNone, Nothing)
        Me.cmdMatchedSelectNone.Size = New System.Drawing.Size(25, 22)
        Me.cmdMatchedSelectNone.TabIndex = 2
        UltraToolTipInfo1.ToolTipImage = Infragistics.Win.ToolTipImage.Warning
        UltraToolTipInfo1.ToolTipText = "Select None"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.cmdMatchedSelectNone, UltraToolTipInfo1)
        '
        'AutoMatchByContainer
        '
        Me.AutoMatchByContainer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance8.AlphaLevel = CType(56, Short)
        Appearance8.BackColor = System.Drawing.Color.White
        Appearance8.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance8.FontData.BoldAsString = "False"
        Appearance8.FontData.UnderlineAsString = "True"
        Appearance8.ForeColor = System.Drawing.Color.Black
        Appearance8.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        Appearance8.ImageAlpha = Infragistics.Win.Alpha.Opaque
        Appearance8.ImageHAlign = Infragistics.Win.HAlign.Left
        Appearance8.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance8.TextHAlignAsString = "Center"
        Me.AutoMatchByContainer.Appearance = Appearance8
        Me.AutoMatchByContainer.ButtonStyle = Infragistics.Win.UIElementButtonStyle.FlatBorderless
        Me.ConfigSettingsManager1.SetControlGroup(Me.AutoMatchByContainer, "")
        Appearance9.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Appearance9.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance9.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.AutoMatchByContainer.HotTrackAppearance = Appearance9
        Me.ConfigSettingsManager1.SetKey(Me.AutoMatchByContainer, "")
        Me.AutoMatchByContainer.Location = New System.Drawing.Point(86, 368)
        Me.AutoMatchByContainer.Name = "AutoMatchByContainer"
        Appearance10.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance10.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Appearance10.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.AutoMatchByContainer.PressedAppearance = Appearance10
        Me.ConfigSettingsManager1.SetPropertyNames(Me.AutoMatchByContainer, Nothing)
        Me.AutoMatchByContainer.ShowFocusRect = False
        Me.AutoMatchByContainer.ShowOutline = False
        Me.AutoMatchByContainer.Size = New System.Drawing.Size(105, 21)
        Me.AutoMatchByContainer.TabIndex = 3
        Me.AutoMatchByContainer.Text = "Advanced"
        UltraToolTipInfo5.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        UltraToolTipInfo5.ToolTipText = "Use the advanced search to select the starting OU to search within.."
        UltraToolTipInfo5.ToolTipTitle = "Advanced"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.AutoMatchByContainer, UltraToolTipInfo5)
        Me.AutoMatchByContainer.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.AutoMatchByContainer.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.AutoMatchByContainer.Visible = False
        '
        'cmdMatchedSelectAll
        '
        Appearance29.AlphaLevel = CType(56, Short)
        Appearance29.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance29.Image = My.Resources.Resources.selectall
        Appearance29.ImageAlpha = Infragistics.Win.Alpha.Opaque
        Appearance29.ImageBackgroundAlpha = Infragistics.Win.Alpha.Opaque
        Appearance29.ImageHAlign = Infragistics.Win.HAlign.Center
        Appearance29.ImageVAlign = Infragistics.Win.VAlign.Middle
        Me.cmdMatchedSelectAll.Appearance = Appearance29
        Me.cmdMatchedSelectAll.ButtonStyle = Infragistics.Win.UIElementButtonStyle.FlatBorderless
        Me.ConfigSettingsManager1.SetControlGroup(Me.cmdMatchedSelectAll, "")
        Me.ConfigSettingsManager1.SetKey(Me.cmdMatchedSelectAll, "")
        Me.cmdMatchedSelectAll.Location = New System.Drawing.Point(4, 368)
        Me.cmdMatchedSelectAll.Name = "cmdMatchedSelectAll"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.cmdMatchedSelectAll, Nothing)
        Me.cmdMatchedSelectAll.Size = New System.Drawing.Size(25, 22)
        Me.cmdMatchedSelectAll.TabIndex = 1
        UltraToolTipInfo3.ToolTipImage = Infragistics.Win.ToolTipImage.Warning
        UltraToolTipInfo3.ToolTipText = "Select All"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.cmdMatchedSelectAll, UltraToolTipInfo3)
        '
        'btnUnmatchSelected
        '
        Me.btnUnmatchSelected.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance11.AlphaLevel = CType(56, Short)
        Appearance11.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance11.FontData.BoldAsString = "False"
        Appearance11.FontData.UnderlineAsString = "True"
        Appearance11.ForeColor = System.Drawing.Color.Black
        Appearance11.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        Appearance11.Image = My.Resources.Resources.removefolericon
        Appearance11.ImageAlpha = Infragistics.Win.Alpha.Opaque
        Appearance11.ImageHAlign = Infragistics.Win.HAlign.Right
        Appearance11.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance11.TextHAlignAsString = "Center"
        Me.btnUnmatchSelected.Appearance = Appearance11
        Me.btnUnmatchSelected.ButtonStyle = Infragistics.Win.UIElementButtonStyle.FlatBorderless
        Me.ConfigSettingsManager1.SetControlGroup(Me.btnUnmatchSelected, "")
        Me.btnUnmatchSelected.Enabled = False
        Appearance12.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Appearance12.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance12.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.btnUnmatchSelected.HotTrackAppearance = Appearance12
        Me.ConfigSettingsManager1.SetKey(Me.btnUnmatchSelected, "")
        Me.btnUnmatchSelected.Location = New System.Drawing.Point(568, 368)
        Me.btnUnmatchSelected.Name = "btnUnmatchSelected"
        Appearance13.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance13.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Appearance13.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.btnUnmatchSelected.PressedAppearance = Appearance13
        Me.ConfigSettingsManager1.SetPropertyNames(Me.btnUnmatchSelected, Nothing)
        Me.btnUnmatchSelected.ShowFocusRect = False
        Me.btnUnmatchSelected.ShowOutline = False
        Me.btnUnmatchSelected.Size = New System.Drawing.Size(117, 25)
        Me.btnUnmatchSelected.TabIndex = 5
        Me.btnUnmatchSelected.Text = "Unmatch Selected"
        UltraToolTipInfo20.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        UltraToolTipInfo20.ToolTipText = "Use this button to un-match one or more selected recipients. Once un-matched, the" &
    " recipient will be move back to the un-matched recipients tab"
        UltraToolTipInfo20.ToolTipTitle = "Unmatch Recipients"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.btnUnmatchSelected, UltraToolTipInfo20)
        Me.btnUnmatchSelected.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.btnUnmatchSelected.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'butReportMatched
        '
        Me.butReportMatched.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance14.AlphaLevel = CType(56, Short)
        Appearance14.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance14.FontData.BoldAsString = "False"
        Appearance14.FontData.UnderlineAsString = "True"
        Appearance14.ForeColor = System.Drawing.Color.Black
        Appearance14.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        Appearance14.Image = My.Resources.Resources.report_button_small
        Appearance14.ImageAlpha = Infragistics.Win.Alpha.Opaque
        Appearance14.ImageHAlign = Infragistics.Win.HAlign.Right
        Appearance14.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance14.TextHAlignAsString = "Center"
        Me.butReportMatched.Appearance = Appearance14
        Me.butReportMatched.ButtonStyle = Infragistics.Win.UIElementButtonStyle.FlatBorderless
        Me.ConfigSettingsManager1.SetControlGroup(Me.butReportMatched, "")
        Appearance15.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Appearance15.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance15.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butReportMatched.HotTrackAppearance = Appearance15
        Me.ConfigSettingsManager1.SetKey(Me.butReportMatched, "")
        Me.butReportMatched.Location = New System.Drawing.Point(498, 368)
        Me.butReportMatched.Name = "butReportMatched"
        Appearance25.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance25.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Appearance25.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butReportMatched.PressedAppearance = Appearance25
        Me.ConfigSettingsManager1.SetPropertyNames(Me.butReportMatched, Nothing)
        Me.butReportMatched.ShowFocusRect = False
        Me.butReportMatched.ShowOutline = False
        Me.butReportMatched.Size = New System.Drawing.Size(68, 25)
        Me.butReportMatched.TabIndex = 4
        Me.butReportMatched.Text = "Report"
        UltraToolTipInfo24.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        UltraToolTipInfo24.ToolTipText = "Use this button to generate a matched recipients report"
        UltraToolTipInfo24.ToolTipTitle = "Matched Recipients Report"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.butReportMatched, UltraToolTipInfo24)
        Me.butReportMatched.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.butReportMatched.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'lstvMatchedRecipientsLV
        '
        Me.lstvMatchedRecipientsLV.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.ConfigSettingsManager1.SetControlGroup(Me.lstvMatchedRecipientsLV, "FrmMig")
        Me.lstvMatchedRecipientsLV.Dock = System.Windows.Forms.DockStyle.Top
        Me.ConfigSettingsManager1.SetEnabled(Me.lstvMatchedRecipientsLV, True)
        Me.lstvMatchedRecipientsLV.ItemSettings.HideSelection = False
        Me.ConfigSettingsManager1.SetKey(Me.lstvMatchedRecipientsLV, "")
        Me.lstvMatchedRecipientsLV.Location = New System.Drawing.Point(0, 0)
        Appearance30.Image = My.Resources.Resources.UserIcon
        Me.lstvMatchedRecipientsLV.MainColumn.ItemAppearance = Appearance30
        Me.lstvMatchedRecipientsLV.MainColumn.Key = "DisplayName"
        Me.lstvMatchedRecipientsLV.MainColumn.Text = "Display Name"
        Me.lstvMatchedRecipientsLV.MainColumn.VisiblePositionInDetailsView = 0
        Me.lstvMatchedRecipientsLV.Name = "lstvMatchedRecipientsLV"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lstvMatchedRecipientsLV, New String() {"items + Text"})
        Me.lstvMatchedRecipientsLV.Size = New System.Drawing.Size(689, 362)
        '
        'Column36
        '
        Column36.Key = "SourceServer"
        Column36.Text = "Source Server"
        Column36.VisiblePositionInDetailsView = 1
        '
        'Column39
        '
        Column39.Key = "TargetSamAccountName"
        Column39.Text = "Target SamAccount name"
        Column39.VisiblePositionInDetailsView = 3
        '
        'Column37
        '
        Column37.Key = "TargetDisplayName"
        Column37.Text = "Target Display Name"
        Column37.VisiblePositionInDetailsView = 2
        '
        'Column41
        '
        Column41.Key = "IsTargetMailEnabled"
        Column41.Text = "Is target mail-enabled"
        Column41.VisiblePositionInDetailsView = 4
        '
        'Column38
        '
        Column38.Key = "TargetDN"
        Column38.Text = "Target DN"
        Column38.VisiblePositionInDetailsView = 5
        '
        'Column43
        '
        Column43.Key = "TargetContainer"
        Column43.Text = "Target Container"
        Column43.VisiblePositionInDetailsView = 6
        '
        'Column42
        '
        Column42.Key = "TargetUPN"
        Column42.Text = "Target UPN"
        Column42.VisiblePositionInDetailsView = 7
        Me.lstvMatchedRecipientsLV.SubItemColumns.AddRange(New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn() {Column36, Column39, Column37, Column41, Column38, Column43, Column42})
        '
    End Sub

End Class
