Partial Class FormMigration
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart3()
        Dim ValueListItem1 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem2 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem3 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ValueListItem4 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem5 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem6 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ValueListItem7 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem8 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem9 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance10 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ValueListItem10 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem11 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem12 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance12 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance14 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ValueListItem13 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem14 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim Appearance15 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance16 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance17 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance18 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance19 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance20 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraToolTipInfo1 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Use this button to browse for an ActiveSynch policy", Infragistics.Win.ToolTipImage.Info, "Browse for ActiveSynch policy", Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance21 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance22 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance23 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMigration))
        Me.grpMessageSizeLimit.TextRenderingMode = Infragistics.Win.TextRenderingMode.GdiPlus
        Me.ConfigSettingsManager1.SetControlGroup(Me.txtMessageSizeLimit, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.txtMessageSizeLimit, True)
        Me.ConfigSettingsManager1.SetKey(Me.txtMessageSizeLimit, "")
        Me.txtMessageSizeLimit.Location = New System.Drawing.Point(376, 22)
        Me.txtMessageSizeLimit.MinValue = 0
        Me.txtMessageSizeLimit.Name = "txtMessageSizeLimit"
        Me.txtMessageSizeLimit.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.txtMessageSizeLimit, New String() {"Value"})
        Me.txtMessageSizeLimit.ReadOnly = True
        Me.txtMessageSizeLimit.Size = New System.Drawing.Size(102, 22)
        Me.txtMessageSizeLimit.TabIndex = 1
        Me.SendingMessageSizeLimitOption.BackColor = System.Drawing.Color.Transparent
        Me.SendingMessageSizeLimitOption.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.SendingMessageSizeLimitOption.CheckedIndex = 1
        Me.ConfigSettingsManager1.SetControlGroup(Me.SendingMessageSizeLimitOption, "")
        Me.ConfigSettingsManager1.SetEnabled(Me.SendingMessageSizeLimitOption, True)
        ValueListItem1.DataValue = 0
        ValueListItem1.DisplayText = "Copy from source"
        ValueListItem2.DataValue = 1
        ValueListItem2.DisplayText = "Use Exchange default"
        ValueListItem3.DataValue = 2
        ValueListItem3.DisplayText = "Specify value Max KB"
        Me.SendingMessageSizeLimitOption.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem1, ValueListItem2, ValueListItem3})
        Me.ConfigSettingsManager1.SetKey(Me.SendingMessageSizeLimitOption, "")
        Me.SendingMessageSizeLimitOption.Location = New System.Drawing.Point(7, 23)
        Me.SendingMessageSizeLimitOption.Name = "SendingMessageSizeLimitOption"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.SendingMessageSizeLimitOption, New String() {"CheckedIndex"})
        Me.SendingMessageSizeLimitOption.Size = New System.Drawing.Size(363, 20)
        Me.SendingMessageSizeLimitOption.TabIndex = 0
        Me.SendingMessageSizeLimitOption.Text = "Use Exchange default"
        Me.SendingMessageSizeLimitOption.TextRenderingMode = Infragistics.Win.TextRenderingMode.GdiPlus
        Appearance1.BackColor = System.Drawing.Color.White
        Appearance1.FontData.Name = "Segoe UI"
        Me.UltraLabel17.Appearance = Appearance1
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel17, "")
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel17, "")
        Me.UltraLabel17.Location = New System.Drawing.Point(79, 472)
        Me.UltraLabel17.Name = "UltraLabel17"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel17, Nothing)
        Me.UltraLabel17.Size = New System.Drawing.Size(422, 0)
        Me.UltraLabel17.TabIndex = 5
        Appearance2.BackColor = System.Drawing.Color.Transparent
        Appearance2.FontData.Name = "Segoe UI"
        Me.grpStorageLimit.Appearance = Appearance2
        Me.ConfigSettingsManager1.SetControlGroup(Me.grpStorageLimit, "")
        Me.grpStorageLimit.Controls.Add(Me.ExchangeStorageLimits)
        Me.grpStorageLimit.Controls.Add(Me.txtProhibitSendAtKB)
        Me.grpStorageLimit.Controls.Add(Me.txtIssueWarningAtKB)
        Me.grpStorageLimit.Controls.Add(Me.chkProhibitSendnRreceiveAtKB)
        Me.grpStorageLimit.Controls.Add(Me.chkProhibitSendAtKB)
        Me.grpStorageLimit.Controls.Add(Me.chkIssueWarningatKB)
        Me.grpStorageLimit.Controls.Add(Me.txtProhibitSendnRreceiveAtKB)
        Appearance3.FontData.BoldAsString = "True"
        Appearance3.ForeColor = System.Drawing.Color.Black
        Me.grpStorageLimit.HeaderAppearance = Appearance3
        Me.ConfigSettingsManager1.SetKey(Me.grpStorageLimit, "")
        Me.grpStorageLimit.Location = New System.Drawing.Point(62, 226)
        Me.grpStorageLimit.Name = "grpStorageLimit"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.grpStorageLimit, Nothing)
        Me.grpStorageLimit.Size = New System.Drawing.Size(497, 118)
        Me.grpStorageLimit.TabIndex = 3
        Me.grpStorageLimit.Text = "Storage limits"
        Me.grpStorageLimit.TextRenderingMode = Infragistics.Win.TextRenderingMode.GdiPlus
        Me.ExchangeStorageLimits.BackColor = System.Drawing.Color.Transparent
        Me.ExchangeStorageLimits.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.ExchangeStorageLimits.CheckedIndex = 1
        Me.ConfigSettingsManager1.SetControlGroup(Me.ExchangeStorageLimits, "")
        Me.ConfigSettingsManager1.SetEnabled(Me.ExchangeStorageLimits, True)
        ValueListItem4.DataValue = 0
        ValueListItem4.DisplayText = "Copy from source"
        ValueListItem5.DataValue = 1
        ValueListItem5.DisplayText = "Use Exchange default"
        ValueListItem6.DataValue = 2
        ValueListItem6.DisplayText = "Specify values"
        Me.ExchangeStorageLimits.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem4, ValueListItem5, ValueListItem6})
        Me.ConfigSettingsManager1.SetKey(Me.ExchangeStorageLimits, "")
        Me.ExchangeStorageLimits.Location = New System.Drawing.Point(7, 22)
        Me.ExchangeStorageLimits.Name = "ExchangeStorageLimits"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.ExchangeStorageLimits, New String() {"CheckedIndex"})
        Me.ExchangeStorageLimits.Size = New System.Drawing.Size(363, 20)
        Me.ExchangeStorageLimits.TabIndex = 0
        Me.ExchangeStorageLimits.Text = "Use Exchange default"
        Me.ExchangeStorageLimits.TextRenderingMode = Infragistics.Win.TextRenderingMode.GdiPlus
        Me.ConfigSettingsManager1.SetControlGroup(Me.txtProhibitSendAtKB, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.txtProhibitSendAtKB, True)
        Me.ConfigSettingsManager1.SetKey(Me.txtProhibitSendAtKB, "")
        Me.txtProhibitSendAtKB.Location = New System.Drawing.Point(378, 62)
        Me.txtProhibitSendAtKB.MinValue = 0
        Me.txtProhibitSendAtKB.Name = "txtProhibitSendAtKB"
        Me.txtProhibitSendAtKB.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.txtProhibitSendAtKB, New String() {"Value"})
        Me.txtProhibitSendAtKB.ReadOnly = True
        Me.txtProhibitSendAtKB.Size = New System.Drawing.Size(100, 22)
        Me.txtProhibitSendAtKB.TabIndex = 4
        Me.ConfigSettingsManager1.SetControlGroup(Me.txtIssueWarningAtKB, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.txtIssueWarningAtKB, True)
        Me.ConfigSettingsManager1.SetKey(Me.txtIssueWarningAtKB, "")
        Me.txtIssueWarningAtKB.Location = New System.Drawing.Point(378, 42)
        Me.txtIssueWarningAtKB.MinValue = 0
        Me.txtIssueWarningAtKB.Name = "txtIssueWarningAtKB"
        Me.txtIssueWarningAtKB.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.txtIssueWarningAtKB, New String() {"Value"})
        Me.txtIssueWarningAtKB.ReadOnly = True
        Me.txtIssueWarningAtKB.Size = New System.Drawing.Size(100, 22)
        Me.txtIssueWarningAtKB.TabIndex = 2
        Appearance4.BackColor = System.Drawing.Color.Transparent
        Appearance4.BackGradientAlignment = Infragistics.Win.GradientAlignment.Container
        Appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.ForwardDiagonal
        Me.chkProhibitSendnRreceiveAtKB.Appearance = Appearance4
        Me.chkProhibitSendnRreceiveAtKB.BackColor = System.Drawing.Color.Transparent
        Me.chkProhibitSendnRreceiveAtKB.BackColorInternal = System.Drawing.Color.Transparent
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkProhibitSendnRreceiveAtKB, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkProhibitSendnRreceiveAtKB, True)
        Me.chkProhibitSendnRreceiveAtKB.Enabled = False
        Me.ConfigSettingsManager1.SetKey(Me.chkProhibitSendnRreceiveAtKB, "")
        Me.chkProhibitSendnRreceiveAtKB.Location = New System.Drawing.Point(203, 84)
        Me.chkProhibitSendnRreceiveAtKB.Name = "chkProhibitSendnRreceiveAtKB"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkProhibitSendnRreceiveAtKB, New String() {"checked"})
        Me.chkProhibitSendnRreceiveAtKB.Size = New System.Drawing.Size(169, 18)
        Me.chkProhibitSendnRreceiveAtKB.TabIndex = 5
        Me.chkProhibitSendnRreceiveAtKB.Text = "Prohibit send & receive at KB"
        Me.chkProhibitSendnRreceiveAtKB.TextRenderingMode = Infragistics.Win.TextRenderingMode.GdiPlus
        Appearance5.BackColor = System.Drawing.Color.Transparent
        Appearance5.BackGradientAlignment = Infragistics.Win.GradientAlignment.Container
        Appearance5.BackGradientStyle = Infragistics.Win.GradientStyle.ForwardDiagonal
        Me.chkProhibitSendAtKB.Appearance = Appearance5
        Me.chkProhibitSendAtKB.BackColor = System.Drawing.Color.Transparent
        Me.chkProhibitSendAtKB.BackColorInternal = System.Drawing.Color.Transparent
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkProhibitSendAtKB, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkProhibitSendAtKB, True)
        Me.chkProhibitSendAtKB.Enabled = False
        Me.ConfigSettingsManager1.SetKey(Me.chkProhibitSendAtKB, "")
        Me.chkProhibitSendAtKB.Location = New System.Drawing.Point(203, 65)
        Me.chkProhibitSendAtKB.Name = "chkProhibitSendAtKB"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkProhibitSendAtKB, New String() {"checked"})
        Me.chkProhibitSendAtKB.Size = New System.Drawing.Size(169, 17)
        Me.chkProhibitSendAtKB.TabIndex = 3
        Me.chkProhibitSendAtKB.Text = "Prohibit send at KB"
        Me.chkProhibitSendAtKB.TextRenderingMode = Infragistics.Win.TextRenderingMode.GdiPlus
        Appearance6.BackColor = System.Drawing.Color.Transparent
        Appearance6.BackGradientAlignment = Infragistics.Win.GradientAlignment.Container
        Appearance6.BackGradientStyle = Infragistics.Win.GradientStyle.ForwardDiagonal
        Me.chkIssueWarningatKB.Appearance = Appearance6
        Me.chkIssueWarningatKB.BackColor = System.Drawing.Color.Transparent
        Me.chkIssueWarningatKB.BackColorInternal = System.Drawing.Color.Transparent
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkIssueWarningatKB, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkIssueWarningatKB, True)
        Me.chkIssueWarningatKB.Enabled = False
        Me.ConfigSettingsManager1.SetKey(Me.chkIssueWarningatKB, "")
        Me.chkIssueWarningatKB.Location = New System.Drawing.Point(203, 43)
        Me.chkIssueWarningatKB.Name = "chkIssueWarningatKB"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkIssueWarningatKB, New String() {"checked"})
        Me.chkIssueWarningatKB.Size = New System.Drawing.Size(169, 18)
        Me.chkIssueWarningatKB.TabIndex = 1
        Me.chkIssueWarningatKB.Text = "Issue warning at KB"
        Me.chkIssueWarningatKB.TextRenderingMode = Infragistics.Win.TextRenderingMode.GdiPlus
        Me.ConfigSettingsManager1.SetControlGroup(Me.txtProhibitSendnRreceiveAtKB, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.txtProhibitSendnRreceiveAtKB, True)
        Me.ConfigSettingsManager1.SetKey(Me.txtProhibitSendnRreceiveAtKB, "")
        Me.txtProhibitSendnRreceiveAtKB.Location = New System.Drawing.Point(378, 82)
        Me.txtProhibitSendnRreceiveAtKB.MinValue = 0
        Me.txtProhibitSendnRreceiveAtKB.Name = "txtProhibitSendnRreceiveAtKB"
        Me.txtProhibitSendnRreceiveAtKB.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.txtProhibitSendnRreceiveAtKB, New String() {"Value"})
        Me.txtProhibitSendnRreceiveAtKB.ReadOnly = True
        Me.txtProhibitSendnRreceiveAtKB.Size = New System.Drawing.Size(100, 22)
        Me.txtProhibitSendnRreceiveAtKB.TabIndex = 6
        Appearance7.BackColor = System.Drawing.Color.Transparent
        Appearance7.FontData.Name = "Segoe UI"
        Me.grpReceipientLimits.Appearance = Appearance7
        Me.ConfigSettingsManager1.SetControlGroup(Me.grpReceipientLimits, "")
        Me.grpReceipientLimits.Controls.Add(Me.ExchangeRecipientLimit)
        Me.grpReceipientLimits.Controls.Add(Me.txtReceipientLimit)
        Appearance8.FontData.BoldAsString = "True"
        Appearance8.ForeColor = System.Drawing.Color.Black
        Me.grpReceipientLimits.HeaderAppearance = Appearance8
        Me.ConfigSettingsManager1.SetKey(Me.grpReceipientLimits, "")
        Me.grpReceipientLimits.Location = New System.Drawing.Point(62, 153)
        Me.grpReceipientLimits.Name = "grpReceipientLimits"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.grpReceipientLimits, Nothing)
        Me.grpReceipientLimits.Size = New System.Drawing.Size(497, 58)
        Me.grpReceipientLimits.TabIndex = 2
        Me.grpReceipientLimits.Text = "Recipient limits"
        Me.grpReceipientLimits.TextRenderingMode = Infragistics.Win.TextRenderingMode.GdiPlus
        Me.ExchangeRecipientLimit.BackColor = System.Drawing.Color.Transparent
        Me.ExchangeRecipientLimit.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.ExchangeRecipientLimit.CheckedIndex = 1
        Me.ConfigSettingsManager1.SetControlGroup(Me.ExchangeRecipientLimit, "")
        Me.ConfigSettingsManager1.SetEnabled(Me.ExchangeRecipientLimit, True)
        ValueListItem7.DataValue = 0
        ValueListItem7.DisplayText = "Copy from source"
        ValueListItem8.DataValue = 1
        ValueListItem8.DisplayText = "Use Exchange default"
        ValueListItem9.DataValue = 2
        ValueListItem9.DisplayText = "Specify value Max"
        Me.ExchangeRecipientLimit.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem7, ValueListItem8, ValueListItem9})
        Me.ConfigSettingsManager1.SetKey(Me.ExchangeRecipientLimit, "")
        Me.ExchangeRecipientLimit.Location = New System.Drawing.Point(7, 23)
        Me.ExchangeRecipientLimit.Name = "ExchangeRecipientLimit"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.ExchangeRecipientLimit, New String() {"CheckedIndex"})
        Me.ExchangeRecipientLimit.Size = New System.Drawing.Size(363, 20)
        Me.ExchangeRecipientLimit.TabIndex = 0
        Me.ExchangeRecipientLimit.Text = "Use Exchange default"
        Me.ExchangeRecipientLimit.TextRenderingMode = Infragistics.Win.TextRenderingMode.GdiPlus
        Me.ConfigSettingsManager1.SetControlGroup(Me.txtReceipientLimit, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.txtReceipientLimit, True)
        Me.ConfigSettingsManager1.SetKey(Me.txtReceipientLimit, "")
        Me.txtReceipientLimit.Location = New System.Drawing.Point(378, 22)
        Me.txtReceipientLimit.MinValue = 0
        Me.txtReceipientLimit.Name = "txtReceipientLimit"
        Me.txtReceipientLimit.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.txtReceipientLimit, New String() {"Value"})
        Me.txtReceipientLimit.ReadOnly = True
        Me.txtReceipientLimit.Size = New System.Drawing.Size(100, 22)
        Me.txtReceipientLimit.TabIndex = 1
        Appearance9.BackColor = System.Drawing.Color.Transparent
        Appearance9.FontData.Name = "Segoe UI"
        Me.grpReceivingMessageSizeLimit.Appearance = Appearance9
        Me.ConfigSettingsManager1.SetControlGroup(Me.grpReceivingMessageSizeLimit, "")
        Me.grpReceivingMessageSizeLimit.Controls.Add(Me.ReceivingMessageSizeLimit)
        Me.grpReceivingMessageSizeLimit.Controls.Add(Me.txtReceivingMessageSizeLimit)
        Appearance10.FontData.BoldAsString = "True"
        Appearance10.ForeColor = System.Drawing.Color.Black
        Me.grpReceivingMessageSizeLimit.HeaderAppearance = Appearance10
        Me.ConfigSettingsManager1.SetKey(Me.grpReceivingMessageSizeLimit, "")
        Me.grpReceivingMessageSizeLimit.Location = New System.Drawing.Point(62, 77)
        Me.grpReceivingMessageSizeLimit.Name = "grpReceivingMessageSizeLimit"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.grpReceivingMessageSizeLimit, Nothing)
        Me.grpReceivingMessageSizeLimit.Size = New System.Drawing.Size(497, 60)
        Me.grpReceivingMessageSizeLimit.TabIndex = 1
        Me.grpReceivingMessageSizeLimit.Text = "Receiving message size limit"
        Me.grpReceivingMessageSizeLimit.TextRenderingMode = Infragistics.Win.TextRenderingMode.GdiPlus
        Me.ReceivingMessageSizeLimit.BackColor = System.Drawing.Color.Transparent
        Me.ReceivingMessageSizeLimit.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.ReceivingMessageSizeLimit.CheckedIndex = 1
        Me.ConfigSettingsManager1.SetControlGroup(Me.ReceivingMessageSizeLimit, "")
        Me.ConfigSettingsManager1.SetEnabled(Me.ReceivingMessageSizeLimit, True)
        ValueListItem10.DataValue = 0
        ValueListItem10.DisplayText = "Copy from source"
        ValueListItem11.DataValue = 1
        ValueListItem11.DisplayText = "Use Exchange default"
        ValueListItem12.DataValue = 2
        ValueListItem12.DisplayText = "Specify value Max KB"
        Me.ReceivingMessageSizeLimit.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem10, ValueListItem11, ValueListItem12})
        Me.ConfigSettingsManager1.SetKey(Me.ReceivingMessageSizeLimit, "")
        Me.ReceivingMessageSizeLimit.Location = New System.Drawing.Point(7, 29)
        Me.ReceivingMessageSizeLimit.Name = "ReceivingMessageSizeLimit"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.ReceivingMessageSizeLimit, New String() {"CheckedIndex"})
        Me.ReceivingMessageSizeLimit.Size = New System.Drawing.Size(363, 19)
        Me.ReceivingMessageSizeLimit.TabIndex = 1
        Me.ReceivingMessageSizeLimit.Text = "Use Exchange default"
        Me.ReceivingMessageSizeLimit.TextRenderingMode = Infragistics.Win.TextRenderingMode.GdiPlus
        Me.ConfigSettingsManager1.SetControlGroup(Me.txtReceivingMessageSizeLimit, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.txtReceivingMessageSizeLimit, True)
        Me.ConfigSettingsManager1.SetKey(Me.txtReceivingMessageSizeLimit, "")
        Me.txtReceivingMessageSizeLimit.Location = New System.Drawing.Point(377, 24)
        Me.txtReceivingMessageSizeLimit.MinValue = 0
        Me.txtReceivingMessageSizeLimit.Name = "txtReceivingMessageSizeLimit"
        Me.txtReceivingMessageSizeLimit.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.txtReceivingMessageSizeLimit, New String() {"Value"})
        Me.txtReceivingMessageSizeLimit.ReadOnly = True
        Me.txtReceivingMessageSizeLimit.Size = New System.Drawing.Size(100, 22)
        Me.txtReceivingMessageSizeLimit.TabIndex = 0
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraExplorerBarContainerControl8, "")
        Me.UltraExplorerBarContainerControl8.Controls.Add(Me.chkDonotAllowOutOfOfficeMessage)
        Me.ConfigSettingsManager1.SetKey(Me.UltraExplorerBarContainerControl8, "")
        Me.UltraExplorerBarContainerControl8.Location = New System.Drawing.Point(-7517, -7518)
        Me.UltraExplorerBarContainerControl8.Name = "UltraExplorerBarContainerControl8"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraExplorerBarContainerControl8, Nothing)
        Me.UltraExplorerBarContainerControl8.Size = New System.Drawing.Size(635, 51)
        Me.UltraExplorerBarContainerControl8.TabIndex = 0
        Me.chkDonotAllowOutOfOfficeMessage.BackColor = System.Drawing.Color.Transparent
        Me.chkDonotAllowOutOfOfficeMessage.BackColorInternal = System.Drawing.Color.Transparent
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkDonotAllowOutOfOfficeMessage, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkDonotAllowOutOfOfficeMessage, True)
        Me.ConfigSettingsManager1.SetKey(Me.chkDonotAllowOutOfOfficeMessage, "")
        Me.chkDonotAllowOutOfOfficeMessage.Location = New System.Drawing.Point(64, 7)
        Me.chkDonotAllowOutOfOfficeMessage.Name = "chkDonotAllowOutOfOfficeMessage"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkDonotAllowOutOfOfficeMessage, New String() {"checked"})
        Me.chkDonotAllowOutOfOfficeMessage.Size = New System.Drawing.Size(493, 23)
        Me.chkDonotAllowOutOfOfficeMessage.TabIndex = 0
        Me.chkDonotAllowOutOfOfficeMessage.Text = "Do not allow external out of office messages to be sent to external recipients"
        Me.chkDonotAllowOutOfOfficeMessage.TextRenderingMode = Infragistics.Win.TextRenderingMode.GdiPlus
        Me.UltraExplorerBarContainerControl4.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraExplorerBarContainerControl4, "")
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
        Me.ConfigSettingsManager1.SetKey(Me.UltraExplorerBarContainerControl4, "")
        Me.UltraExplorerBarContainerControl4.Location = New System.Drawing.Point(18, 44)
        Me.UltraExplorerBarContainerControl4.Name = "UltraExplorerBarContainerControl4"
        Me.UltraExplorerBarContainerControl4.Padding = New System.Windows.Forms.Padding(2, 4, 2, 2)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraExplorerBarContainerControl4, Nothing)
        Me.UltraExplorerBarContainerControl4.Size = New System.Drawing.Size(505, 0)
        Me.UltraExplorerBarContainerControl4.TabIndex = 0
        Me.UltraExplorerBarContainerControl4.Visible = False
        Appearance11.BackColor = System.Drawing.Color.Transparent
        Appearance11.BackGradientAlignment = Infragistics.Win.GradientAlignment.Container
        Appearance11.BackGradientStyle = Infragistics.Win.GradientStyle.None
        Appearance11.FontData.BoldAsString = "False"
        Me.chkExtensionLogFile.Appearance = Appearance11
        Me.chkExtensionLogFile.BackColor = System.Drawing.Color.Transparent
        Me.chkExtensionLogFile.BackColorInternal = System.Drawing.Color.Transparent
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkExtensionLogFile, "")
        Me.chkExtensionLogFile.Enabled = False
        Me.ConfigSettingsManager1.SetKey(Me.chkExtensionLogFile, "")
        Me.chkExtensionLogFile.Location = New System.Drawing.Point(182, 239)
        Me.chkExtensionLogFile.Name = "chkExtensionLogFile"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkExtensionLogFile, Nothing)
        Me.chkExtensionLogFile.Size = New System.Drawing.Size(305, 22)
        Me.chkExtensionLogFile.TabIndex = 7
        Me.chkExtensionLogFile.Text = "Log assigned extensions to extensions log file (ExExt.log)"
        Appearance12.BackGradientAlignment = Infragistics.Win.GradientAlignment.Container
        Appearance12.BackGradientStyle = Infragistics.Win.GradientStyle.ForwardDiagonal
        Me.txtUMMailBoxPolicy.Appearance = Appearance12
        Me.ConfigSettingsManager1.SetControlGroup(Me.txtUMMailBoxPolicy, "")
        Me.txtUMMailBoxPolicy.Enabled = False
        Me.ConfigSettingsManager1.SetEnabled(Me.txtUMMailBoxPolicy, True)
        Me.ConfigSettingsManager1.SetKey(Me.txtUMMailBoxPolicy, "")
        Me.txtUMMailBoxPolicy.Location = New System.Drawing.Point(0, 275)
        Me.txtUMMailBoxPolicy.Name = "txtUMMailBoxPolicy"
        Me.txtUMMailBoxPolicy.NullText = "<No Unified Messaging Mailbox Policy Specified>"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.txtUMMailBoxPolicy, New String() {"Text", "Tag"})
        Me.txtUMMailBoxPolicy.ReadOnly = True
        Me.txtUMMailBoxPolicy.Size = New System.Drawing.Size(436, 22)
        Me.txtUMMailBoxPolicy.TabIndex = 9
        Me.ConfigSettingsManager1.SetControlGroup(Me.txtUMExtension, "")
        Me.txtUMExtension.Enabled = False
        Me.ConfigSettingsManager1.SetKey(Me.txtUMExtension, "")
        Me.txtUMExtension.Location = New System.Drawing.Point(23, 241)
        Me.txtUMExtension.MaxValue = 999999999
        Me.txtUMExtension.MinValue = 1
        Me.txtUMExtension.Name = "txtUMExtension"
        Me.txtUMExtension.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.txtUMExtension, Nothing)
        Me.txtUMExtension.Size = New System.Drawing.Size(148, 22)
        Me.txtUMExtension.TabIndex = 8
        Appearance13.BackColor = System.Drawing.Color.Transparent
        Appearance13.BackGradientAlignment = Infragistics.Win.GradientAlignment.Container
        Appearance13.BackGradientStyle = Infragistics.Win.GradientStyle.None
        Appearance13.FontData.BoldAsString = "False"
        Me.chkGenerateUMExtension.Appearance = Appearance13
        Me.chkGenerateUMExtension.BackColor = System.Drawing.Color.Transparent
        Me.chkGenerateUMExtension.BackColorInternal = System.Drawing.Color.Transparent
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkGenerateUMExtension, "")
        Me.chkGenerateUMExtension.Enabled = False
        Me.ConfigSettingsManager1.SetKey(Me.chkGenerateUMExtension, "")
        Me.chkGenerateUMExtension.Location = New System.Drawing.Point(5, 208)
        Me.chkGenerateUMExtension.Name = "chkGenerateUMExtension"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkGenerateUMExtension, Nothing)
        Me.chkGenerateUMExtension.Size = New System.Drawing.Size(484, 26)
        Me.chkGenerateUMExtension.TabIndex = 6
        Me.chkGenerateUMExtension.Text = "Generate new extensions by incrementing the specified number sequence by one (1)." & " e.g 602-555-1212, 602-555-1213, 602-555-1214"
        Appearance14.BackColor = System.Drawing.Color.Transparent
        Appearance14.BackGradientAlignment = Infragistics.Win.GradientAlignment.Container
        Appearance14.BackGradientStyle = Infragistics.Win.GradientStyle.None
        Me.rdoUMPhoneValue.Appearance = Appearance14
        Me.rdoUMPhoneValue.BackColor = System.Drawing.Color.Transparent
        Me.rdoUMPhoneValue.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.ConfigSettingsManager1.SetControlGroup(Me.rdoUMPhoneValue, "")
        Me.rdoUMPhoneValue.Enabled = False
        ValueListItem13.DataValue = "Default Item"
        ValueListItem13.DisplayText = "Use phone number value from source objects Business field"
        ValueListItem14.DataValue = "ValueListItem1"
        ValueListItem14.DisplayText = "Use phone number from target objects Business field"
        Me.rdoUMPhoneValue.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem13, ValueListItem14})
        Me.rdoUMPhoneValue.ItemSpacingVertical = 2
        Me.ConfigSettingsManager1.SetKey(Me.rdoUMPhoneValue, "")
        Me.rdoUMPhoneValue.Location = New System.Drawing.Point(21, 168)
        Me.rdoUMPhoneValue.Margin = New System.Windows.Forms.Padding(0)
        Me.rdoUMPhoneValue.Name = "rdoUMPhoneValue"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.rdoUMPhoneValue, Nothing)
        Me.rdoUMPhoneValue.Size = New System.Drawing.Size(328, 41)
        Me.rdoUMPhoneValue.TabIndex = 5
        Me.rdoUMPhoneValue.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Appearance15.BackColor = System.Drawing.Color.Transparent
        Appearance15.BackGradientAlignment = Infragistics.Win.GradientAlignment.Container
        Appearance15.BackGradientStyle = Infragistics.Win.GradientStyle.None
        Appearance15.FontData.BoldAsString = "False"
        Me.chkAssignUMMailboxExtension.Appearance = Appearance15
        Me.chkAssignUMMailboxExtension.BackColor = System.Drawing.Color.Transparent
        Me.chkAssignUMMailboxExtension.BackColorInternal = System.Drawing.Color.Transparent
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkAssignUMMailboxExtension, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkAssignUMMailboxExtension, True)
        Me.chkAssignUMMailboxExtension.Enabled = False
        Me.ConfigSettingsManager1.SetKey(Me.chkAssignUMMailboxExtension, "")
        Me.chkAssignUMMailboxExtension.Location = New System.Drawing.Point(5, 132)
        Me.chkAssignUMMailboxExtension.Name = "chkAssignUMMailboxExtension"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkAssignUMMailboxExtension, New String() {"checked"})
        Me.chkAssignUMMailboxExtension.Size = New System.Drawing.Size(486, 34)
        Me.chkAssignUMMailboxExtension.TabIndex = 4
        Me.chkAssignUMMailboxExtension.Text = "Assign mailbox extension using extension number for the user in the Business fiel" & _
            "d on the Address and Phone tab in the user's properties, as follows:"
        Appearance16.BackColor = System.Drawing.Color.Transparent
        Me.butUMMailBoxPolicy.Appearance = Appearance16
        Me.butUMMailBoxPolicy.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Office2003ToolbarButton
        Me.ConfigSettingsManager1.SetControlGroup(Me.butUMMailBoxPolicy, "")
        Me.butUMMailBoxPolicy.Enabled = False
        Me.ConfigSettingsManager1.SetKey(Me.butUMMailBoxPolicy, "")
        Me.butUMMailBoxPolicy.Location = New System.Drawing.Point(442, 275)
        Me.butUMMailBoxPolicy.Name = "butUMMailBoxPolicy"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.butUMMailBoxPolicy, Nothing)
        Me.butUMMailBoxPolicy.Size = New System.Drawing.Size(44, 20)
        Me.butUMMailBoxPolicy.TabIndex = 10
        Me.butUMMailBoxPolicy.Text = "..."
        Appearance17.BackColor = System.Drawing.Color.Transparent
        Appearance17.BackGradientAlignment = Infragistics.Win.GradientAlignment.Container
        Appearance17.BackGradientStyle = Infragistics.Win.GradientStyle.None
        Appearance17.FontData.BoldAsString = "False"
        Appearance17.ForeColor = System.Drawing.Color.Black
        Me.chkEnableUMUsers.Appearance = Appearance17
        Me.chkEnableUMUsers.BackColor = System.Drawing.Color.Transparent
        Me.chkEnableUMUsers.BackColorInternal = System.Drawing.Color.Transparent
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkEnableUMUsers, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkEnableUMUsers, True)
        Me.ConfigSettingsManager1.SetKey(Me.chkEnableUMUsers, "")
        Me.chkEnableUMUsers.Location = New System.Drawing.Point(1, 112)
        Me.chkEnableUMUsers.Name = "chkEnableUMUsers"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkEnableUMUsers, New String() {"checked"})
        Me.chkEnableUMUsers.Size = New System.Drawing.Size(486, 16)
        Me.chkEnableUMUsers.TabIndex = 3
        Me.chkEnableUMUsers.Text = "Enable migrated users for Unified Messaging"
        Appearance18.BackColor = System.Drawing.Color.Transparent
        Appearance18.BackGradientAlignment = Infragistics.Win.GradientAlignment.Container
        Appearance18.BackGradientStyle = Infragistics.Win.GradientStyle.None
        Appearance18.FontData.BoldAsString = "False"
        Appearance18.ForeColor = System.Drawing.Color.Black
        Me.chkDisableUMUsers.Appearance = Appearance18
        Me.chkDisableUMUsers.BackColor = System.Drawing.Color.Transparent
        Me.chkDisableUMUsers.BackColorInternal = System.Drawing.Color.Transparent
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkDisableUMUsers, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkDisableUMUsers, True)
        Me.ConfigSettingsManager1.SetKey(Me.chkDisableUMUsers, "")
        Me.chkDisableUMUsers.Location = New System.Drawing.Point(1, 93)
        Me.chkDisableUMUsers.Name = "chkDisableUMUsers"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkDisableUMUsers, New String() {"checked"})
        Me.chkDisableUMUsers.Size = New System.Drawing.Size(486, 19)
        Me.chkDisableUMUsers.TabIndex = 1
        Me.chkDisableUMUsers.Text = "Disable migrated users for Unified Messaging (If already enabled)"
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel64, "")
        Me.UltraLabel64.Dock = System.Windows.Forms.DockStyle.Top
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel64, "")
        Me.UltraLabel64.Location = New System.Drawing.Point(2, 95)
        Me.UltraLabel64.Name = "UltraLabel64"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel64, Nothing)
        Me.UltraLabel64.Size = New System.Drawing.Size(501, 0)
        Me.UltraLabel64.TabIndex = 2
        Appearance19.BackColor = System.Drawing.Color.Transparent
        Appearance19.BackGradientAlignment = Infragistics.Win.GradientAlignment.Container
        Appearance19.BackGradientStyle = Infragistics.Win.GradientStyle.None
        Appearance19.FontData.BoldAsString = "False"
        Appearance19.ForeColor = System.Drawing.Color.Black
        Me.lblUMOptions.Appearance = Appearance19
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblUMOptions, "")
        Me.lblUMOptions.Dock = System.Windows.Forms.DockStyle.Top
        Me.ConfigSettingsManager1.SetKey(Me.lblUMOptions, "")
        Me.lblUMOptions.Location = New System.Drawing.Point(2, 4)
        Me.lblUMOptions.Name = "lblUMOptions"
        Me.lblUMOptions.Padding = New System.Drawing.Size(19, 0)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblUMOptions, Nothing)
        Me.lblUMOptions.Size = New System.Drawing.Size(501, 91)
        Me.lblUMOptions.TabIndex = 0
        Me.lblUMOptions.Text = resources.GetString("lblUMOptions.Text")
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraExplorerBarContainerControl5, "")
        Me.UltraExplorerBarContainerControl5.Controls.Add(Me.butActiveSyncMailBoxPolicy)
        Me.UltraExplorerBarContainerControl5.Controls.Add(Me.txtActiveSyncMailboxPolicy)
        Me.UltraExplorerBarContainerControl5.Controls.Add(Me.lblExchange2007ActiveSync)
        Me.UltraExplorerBarContainerControl5.Controls.Add(Me.UltraPictureBox10)
        Me.UltraExplorerBarContainerControl5.Controls.Add(Me.chkDisableActiveSyncSupport)
        Me.UltraExplorerBarContainerControl5.Controls.Add(Me.chkAssignActiveSyncMailboxPolicy)
        Me.UltraExplorerBarContainerControl5.Controls.Add(Me.lblActiveSyncMailBoxPolicy)
        Me.UltraExplorerBarContainerControl5.Controls.Add(Me.chkEnableActiveSyncSupport)
        Me.ConfigSettingsManager1.SetKey(Me.UltraExplorerBarContainerControl5, "")
        Me.UltraExplorerBarContainerControl5.Location = New System.Drawing.Point(18, 44)
        Me.UltraExplorerBarContainerControl5.Name = "UltraExplorerBarContainerControl5"
        Me.UltraExplorerBarContainerControl5.Padding = New System.Windows.Forms.Padding(2, 4, 2, 2)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraExplorerBarContainerControl5, Nothing)
        Me.UltraExplorerBarContainerControl5.Size = New System.Drawing.Size(504, 0)
        Me.UltraExplorerBarContainerControl5.TabIndex = 0
        Me.UltraExplorerBarContainerControl5.Visible = False
        Appearance20.BackColor = System.Drawing.Color.Transparent
        Me.butActiveSyncMailBoxPolicy.Appearance = Appearance20
        Me.ConfigSettingsManager1.SetControlGroup(Me.butActiveSyncMailBoxPolicy, "")
        Me.butActiveSyncMailBoxPolicy.Enabled = False
        Me.ConfigSettingsManager1.SetKey(Me.butActiveSyncMailBoxPolicy, "")
        Me.butActiveSyncMailBoxPolicy.Location = New System.Drawing.Point(458, 160)
        Me.butActiveSyncMailBoxPolicy.Name = "butActiveSyncMailBoxPolicy"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.butActiveSyncMailBoxPolicy, Nothing)
        Me.butActiveSyncMailBoxPolicy.Size = New System.Drawing.Size(32, 21)
        Me.butActiveSyncMailBoxPolicy.TabIndex = 7
        Me.butActiveSyncMailBoxPolicy.Text = "..."
        UltraToolTipInfo1.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        UltraToolTipInfo1.ToolTipText = "Use this button to browse for an ActiveSynch policy"
        UltraToolTipInfo1.ToolTipTitle = "Browse for ActiveSynch policy"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.butActiveSyncMailBoxPolicy, UltraToolTipInfo1)
        Me.ConfigSettingsManager1.SetControlGroup(Me.txtActiveSyncMailboxPolicy, "FrmMig")
        Me.txtActiveSyncMailboxPolicy.Enabled = False
        Me.ConfigSettingsManager1.SetEnabled(Me.txtActiveSyncMailboxPolicy, True)
        Me.ConfigSettingsManager1.SetKey(Me.txtActiveSyncMailboxPolicy, "")
        Me.txtActiveSyncMailboxPolicy.Location = New System.Drawing.Point(0, 159)
        Me.txtActiveSyncMailboxPolicy.Name = "txtActiveSyncMailboxPolicy"
        Me.txtActiveSyncMailboxPolicy.NullText = "<No ActiveSync Mailbox Policy Specified>"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.txtActiveSyncMailboxPolicy, New String() {"Text", "Tag"})
        Me.txtActiveSyncMailboxPolicy.ReadOnly = True
        Me.txtActiveSyncMailboxPolicy.Size = New System.Drawing.Size(456, 22)
        Me.txtActiveSyncMailboxPolicy.TabIndex = 6
        Appearance21.BackColor = System.Drawing.Color.Transparent
        Me.lblExchange2007ActiveSync.Appearance = Appearance21
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblExchange2007ActiveSync, "")
        Me.ConfigSettingsManager1.SetKey(Me.lblExchange2007ActiveSync, "")
        Me.lblExchange2007ActiveSync.Location = New System.Drawing.Point(47, 21)
        Me.lblExchange2007ActiveSync.Name = "lblExchange2007ActiveSync"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblExchange2007ActiveSync, Nothing)
        Me.lblExchange2007ActiveSync.Size = New System.Drawing.Size(438, 27)
        Me.lblExchange2007ActiveSync.TabIndex = 1
        Me.lblExchange2007ActiveSync.Text = "This tab lets you control Exchange 2007 ActiveSync and Managed Folder Mailbox pol" & _
            "icys for all target recipients."
        Appearance22.BackColor = System.Drawing.Color.Transparent
        Appearance22.BackGradientAlignment = Infragistics.Win.GradientAlignment.Container
        Appearance22.BackGradientStyle = Infragistics.Win.GradientStyle.None
        Me.UltraPictureBox10.Appearance = Appearance22
        Me.UltraPictureBox10.BackColor = System.Drawing.Color.Transparent
        Me.UltraPictureBox10.BorderShadowColor = System.Drawing.Color.Empty
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraPictureBox10, "")
        Me.UltraPictureBox10.Image = CType(resources.GetObject("UltraPictureBox10.Image"), Object)
        Me.ConfigSettingsManager1.SetKey(Me.UltraPictureBox10, "")
        Me.UltraPictureBox10.Location = New System.Drawing.Point(-5, 3)
        Me.UltraPictureBox10.Name = "UltraPictureBox10"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraPictureBox10, Nothing)
        Me.UltraPictureBox10.Size = New System.Drawing.Size(45, 42)
        Me.UltraPictureBox10.TabIndex = 0
        Me.chkDisableActiveSyncSupport.BackColor = System.Drawing.Color.Transparent
        Me.chkDisableActiveSyncSupport.BackColorInternal = System.Drawing.Color.Transparent
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkDisableActiveSyncSupport, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkDisableActiveSyncSupport, True)
        Me.ConfigSettingsManager1.SetKey(Me.chkDisableActiveSyncSupport, "")
        Me.chkDisableActiveSyncSupport.Location = New System.Drawing.Point(0, 67)
        Me.chkDisableActiveSyncSupport.Name = "chkDisableActiveSyncSupport"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkDisableActiveSyncSupport, New String() {"checked"})
        Me.chkDisableActiveSyncSupport.Size = New System.Drawing.Size(408, 14)
        Me.chkDisableActiveSyncSupport.TabIndex = 2
        Me.chkDisableActiveSyncSupport.Text = "Disable ActiveSync support for target mailboxes (Exchange 2007)"
        Me.chkAssignActiveSyncMailboxPolicy.BackColor = System.Drawing.Color.Transparent
        Me.chkAssignActiveSyncMailboxPolicy.BackColorInternal = System.Drawing.Color.Transparent
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkAssignActiveSyncMailboxPolicy, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkAssignActiveSyncMailboxPolicy, True)
        Me.chkAssignActiveSyncMailboxPolicy.Enabled = False
        Me.ConfigSettingsManager1.SetKey(Me.chkAssignActiveSyncMailboxPolicy, "")
        Me.chkAssignActiveSyncMailboxPolicy.Location = New System.Drawing.Point(0, 142)
        Me.chkAssignActiveSyncMailboxPolicy.Name = "chkAssignActiveSyncMailboxPolicy"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkAssignActiveSyncMailboxPolicy, New String() {"checked"})
        Me.chkAssignActiveSyncMailboxPolicy.Size = New System.Drawing.Size(360, 13)
        Me.chkAssignActiveSyncMailboxPolicy.TabIndex = 5
        Me.chkAssignActiveSyncMailboxPolicy.Text = "Assign an ActiveSync mailbox policy to all recipients"
        Appearance23.BackColor = System.Drawing.Color.Transparent
        Me.lblActiveSyncMailBoxPolicy.Appearance = Appearance23
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblActiveSyncMailBoxPolicy, "")
        Me.ConfigSettingsManager1.SetKey(Me.lblActiveSyncMailBoxPolicy, "")
        Me.lblActiveSyncMailBoxPolicy.Location = New System.Drawing.Point(0, 107)
        Me.lblActiveSyncMailBoxPolicy.Name = "lblActiveSyncMailBoxPolicy"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblActiveSyncMailBoxPolicy, Nothing)
        Me.lblActiveSyncMailBoxPolicy.Size = New System.Drawing.Size(480, 28)
        Me.lblActiveSyncMailBoxPolicy.TabIndex = 4
        Me.lblActiveSyncMailBoxPolicy.Text = "To specify an Exchange ActiveSync mailbox policy, select this check box, and then" & _
            " click Browse to select the Exchange ActiveSync mailbox policy to be associated " & _
            "with this mailbox"
        Me.chkEnableActiveSyncSupport.BackColor = System.Drawing.Color.Transparent
        Me.chkEnableActiveSyncSupport.BackColorInternal = System.Drawing.Color.Transparent
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkEnableActiveSyncSupport, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkEnableActiveSyncSupport, True)
        Me.ConfigSettingsManager1.SetKey(Me.chkEnableActiveSyncSupport, "")
        Me.chkEnableActiveSyncSupport.Location = New System.Drawing.Point(0, 83)
        Me.chkEnableActiveSyncSupport.Name = "chkEnableActiveSyncSupport"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkEnableActiveSyncSupport, New String() {"checked"})
        Me.chkEnableActiveSyncSupport.Size = New System.Drawing.Size(456, 14)
        Me.chkEnableActiveSyncSupport.TabIndex = 3
        Me.chkEnableActiveSyncSupport.Text = "Enable ActiveSync support for target mailboxes (Exchange 2007)"
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraExplorerBarContainerControl6, "")
        Me.UltraExplorerBarContainerControl6.Controls.Add(Me.lblMRM)
        Me.UltraExplorerBarContainerControl6.Controls.Add(Me.UltraLabel69)
        Me.UltraExplorerBarContainerControl6.Controls.Add(Me.chkDisableMRMMailboxPolicy)
        Me.UltraExplorerBarContainerControl6.Controls.Add(Me.butMRMMailboxPolicy)
    End Sub

End Class
