Partial Class FormMigrationLight
    Inherits System.Windows.Forms.Form

    Friend WithEvents pageCredsSourceOffice365 As System.Windows.Forms.TabPage
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkSourceHelpSignIn As System.Windows.Forms.LinkLabel
    Friend WithEvents UltraPictureBox4 As Infragistics.Win.UltraWinEditors.UltraPictureBox
    Friend WithEvents credsSourceOffice365 As UI.CredsUserControl
    Friend WithEvents pageCredsTargetLDAP As System.Windows.Forms.TabPage
    Friend WithEvents credsTargetAD As UI.CredsUserControl
    Friend WithEvents pageCredsTargetMapi As System.Windows.Forms.TabPage
    Friend WithEvents LinkLabel7 As System.Windows.Forms.LinkLabel
    Friend WithEvents credsTargetMapi As UI.CredsUserControl
    Friend WithEvents pageCredsTargetOffice365 As System.Windows.Forms.TabPage
    Friend WithEvents LinkLabel4 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel6 As System.Windows.Forms.LinkLabel
    Friend WithEvents credsTargetOffice365 As UI.CredsUserControl
    Friend WithEvents BtnMarkASVIP As Infragistics.Win.Misc.UltraButton

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart9()
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraToolTipInfo1 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Size information is available when profile manager has been installed in the environment and is configured to collect mailbox statistics.", CType(3, Infragistics.Win.ToolTipImage), Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance10 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance12 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraToolTipInfo2 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Toggle the selected user(s) as VIP. A VIP user will migrate first (moved to top of the queue) above all other users in the batch.", CType(3, Infragistics.Win.ToolTipImage), "Toggle VIP", Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance14 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance15 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraToolTipInfo3 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Use this button to batch select recipients for migration from a file", CType(3, Infragistics.Win.ToolTipImage), "Import from a file containing a list of mailbox names", Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance16 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraToolTipInfo4 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Select None", CType(2, Infragistics.Win.ToolTipImage), Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance17 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraToolTipInfo5 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Select All", CType(2, Infragistics.Win.ToolTipImage), Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance18 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance19 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance20 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMigrationLight))
        Me.pageCredsSourceOffice365.Size = New System.Drawing.Size(683, 272)
        Me.pageCredsSourceOffice365.TabIndex = 2
        Me.pageCredsSourceOffice365.Text = "Source Office365 Credentials"
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.LinkLabel1, "")
        Me.LinkLabel1.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.LinkLabel1, "")
        Me.LinkLabel1.Location = New System.Drawing.Point(99, 242)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.LinkLabel1, Nothing)
        Me.LinkLabel1.Size = New System.Drawing.Size(203, 13)
        Me.LinkLabel1.TabIndex = 20
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "Learn more about Credential Manager"
        '
        'lnkSourceHelpSignIn
        '
        Me.lnkSourceHelpSignIn.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lnkSourceHelpSignIn.AutoSize = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.lnkSourceHelpSignIn, "")
        Me.lnkSourceHelpSignIn.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ConfigSettingsManager1.SetKey(Me.lnkSourceHelpSignIn, "")
        Me.lnkSourceHelpSignIn.Location = New System.Drawing.Point(99, 27)
        Me.lnkSourceHelpSignIn.Name = "lnkSourceHelpSignIn"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lnkSourceHelpSignIn, Nothing)
        Me.lnkSourceHelpSignIn.Size = New System.Drawing.Size(280, 13)
        Me.lnkSourceHelpSignIn.TabIndex = 19
        Me.lnkSourceHelpSignIn.TabStop = True
        Me.lnkSourceHelpSignIn.Text = "Need help signing in to Office 365? Visit portal.office.com"
        Me.lnkSourceHelpSignIn.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'UltraPictureBox4
        '
        Me.UltraPictureBox4.BorderShadowColor = System.Drawing.Color.Empty
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraPictureBox4, "")
        Me.UltraPictureBox4.Image = CType(resources.GetObject("UltraPictureBox4.Image"), Object)
        Me.ConfigSettingsManager1.SetKey(Me.UltraPictureBox4, "")
        Me.UltraPictureBox4.Location = New System.Drawing.Point(409, 186)
        Me.UltraPictureBox4.Name = "UltraPictureBox4"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraPictureBox4, Nothing)
        Me.UltraPictureBox4.Size = New System.Drawing.Size(151, 43)
        Me.UltraPictureBox4.TabIndex = 18
        '
        'KryptonLabel5
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.KryptonLabel5, "")
        Me.KryptonLabel5.Dock = System.Windows.Forms.DockStyle.Right
        Me.ConfigSettingsManager1.SetKey(Me.KryptonLabel5, "")
        Me.KryptonLabel5.Location = New System.Drawing.Point(650, 3)
        Me.KryptonLabel5.Name = "KryptonLabel5"
        Me.KryptonLabel5.Orientation = ComponentFactory.Krypton.Toolkit.VisualOrientation.Left
        Me.ConfigSettingsManager1.SetPropertyNames(Me.KryptonLabel5, Nothing)
        Me.KryptonLabel5.Size = New System.Drawing.Size(30, 266)
        Me.KryptonLabel5.StateCommon.ShortText.Color1 = System.Drawing.Color.Gray
        Me.KryptonLabel5.StateCommon.ShortText.ColorAlign = CType(2, ComponentFactory.Krypton.Toolkit.PaletteRectangleAlign)
        Me.KryptonLabel5.StateCommon.ShortText.ColorAngle = 0.0!
        Me.KryptonLabel5.StateCommon.ShortText.Font = New System.Drawing.Font("Segoe UI", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonLabel5.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
        Me.KryptonLabel5.TabIndex = 16
        Me.KryptonLabel5.Values.Text = "office 365 credentials"
        '
        'credsSourceOffice365
        '
        Me.credsSourceOffice365.Account = ""
        Me.credsSourceOffice365.AccountNullText = "enter user.name@domain.com"
        Me.credsSourceOffice365.AlternateServerNameLabel = "Tenant Name"
        Me.credsSourceOffice365.CenterControls = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.credsSourceOffice365, "FrmMig")
        Me.credsSourceOffice365.CredentialUseText = "Global Admin"
        Me.credsSourceOffice365.DefaultPort = CType(0, Short)
        Me.credsSourceOffice365.Domain = ""
        Me.ConfigSettingsManager1.SetEnabled(Me.credsSourceOffice365, True)
        Me.credsSourceOffice365.Font = New System.Drawing.Font("Segoe UI Light", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.credsSourceOffice365.HeaderCaption = "Sign in with your Office 365 organizational (Global Administrator) account"
        Me.credsSourceOffice365.HideSaveCredentialsButton = False
        Me.credsSourceOffice365.HideSelectCredentialButton = False
        Me.credsSourceOffice365.HideWebRequestOption = False
        Me.ConfigSettingsManager1.SetKey(Me.credsSourceOffice365, "")
        Me.credsSourceOffice365.Location = New System.Drawing.Point(102, 47)
        Me.credsSourceOffice365.Name = "credsSourceOffice365"
        Me.credsSourceOffice365.Password = ""
        Me.credsSourceOffice365.Port = CType(0, Short)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.credsSourceOffice365, New String() {"Account", "Server", "Port", "Password"})
        Me.credsSourceOffice365.RequireDomainAndUserForWebRequest = True
        Me.credsSourceOffice365.Server = Nothing
        Me.credsSourceOffice365.ServerControlEnabled = True
        Me.credsSourceOffice365.Size = New System.Drawing.Size(475, 192)
        Me.credsSourceOffice365.TabIndex = 17
        Me.credsSourceOffice365.Username = ""
        '
        'pageTargetEnvironment
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.pageTargetEnvironment, "")
        Me.pageTargetEnvironment.Controls.Add(Me.lblpowershell2010)
        Me.pageTargetEnvironment.Controls.Add(Me.UltraPictureBox9)
        Me.pageTargetEnvironment.Controls.Add(Me.lbltargetChecks)
        Me.pageTargetEnvironment.Controls.Add(Me.UltraLabel22)
        Me.pageTargetEnvironment.Controls.Add(Me.UltraLabel23)
        Me.pageTargetEnvironment.Controls.Add(Me.tabsTargetCreds)
        Me.pageTargetEnvironment.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.pageTargetEnvironment, "")
        Me.pageTargetEnvironment.Location = New System.Drawing.Point(-10000, -10000)
        Me.pageTargetEnvironment.Name = "pageTargetEnvironment"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.pageTargetEnvironment, Nothing)
        Me.pageTargetEnvironment.Size = New System.Drawing.Size(712, 519)
        Me.pageTargetEnvironment.Tag = "3"
        '
        'lblpowershell2010
        '
        Appearance1.FontData.Name = "Segoe UI"
        Appearance1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(8, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Appearance1.Image = My.Resources.Resources.expandallicon
        Appearance1.TextHAlignAsString = "Left"
        Appearance1.TextVAlignAsString = "Middle"
        Me.lblpowershell2010.Appearance = Appearance1
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblpowershell2010, "")
        Me.lblpowershell2010.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.lblpowershell2010, "")
        Me.lblpowershell2010.Location = New System.Drawing.Point(26, 448)
        Me.lblpowershell2010.Name = "lblpowershell2010"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblpowershell2010, Nothing)
        Me.lblpowershell2010.Size = New System.Drawing.Size(487, 26)
        Me.lblpowershell2010.TabIndex = 17
        Me.lblpowershell2010.Text = "Now inspecting Windows PowerShell"
        Me.lblpowershell2010.TextRenderingMode = CType(2, Infragistics.Win.TextRenderingMode)
        Me.lblpowershell2010.Visible = False
        '
        'UltraPictureBox9
        '
        Me.UltraPictureBox9.AutoSize = True
        Me.UltraPictureBox9.BorderShadowColor = System.Drawing.Color.Empty
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraPictureBox9, "")
        Me.UltraPictureBox9.Image = CType(resources.GetObject("UltraPictureBox9.Image"), Object)
        Me.ConfigSettingsManager1.SetKey(Me.UltraPictureBox9, "")
        Me.UltraPictureBox9.Location = New System.Drawing.Point(656, 8)
        Me.UltraPictureBox9.Name = "UltraPictureBox9"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraPictureBox9, Nothing)
        Me.UltraPictureBox9.Size = New System.Drawing.Size(48, 48)
        Me.UltraPictureBox9.TabIndex = 1
        '
        'lbltargetChecks
        '
        Appearance2.FontData.Name = "Segoe UI"
        Appearance2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(8, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Appearance2.Image = My.Resources.Resources.expandallicon
        Me.lbltargetChecks.Appearance = Appearance2
        Me.ConfigSettingsManager1.SetControlGroup(Me.lbltargetChecks, "")
        Me.lbltargetChecks.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.lbltargetChecks, "")
        Me.lbltargetChecks.Location = New System.Drawing.Point(11, 421)
        Me.lbltargetChecks.Name = "lbltargetChecks"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lbltargetChecks, Nothing)
        Me.lbltargetChecks.Size = New System.Drawing.Size(695, 26)
        Me.lbltargetChecks.TabIndex = 16
        Me.lbltargetChecks.Text = "Please wait, validating domain, Exchange configuration, and credentials"
        Me.lbltargetChecks.TextRenderingMode = CType(2, Infragistics.Win.TextRenderingMode)
        Me.lbltargetChecks.Visible = False
        '
        'UltraLabel22
        '
        Appearance3.FontData.Name = "Segoe UI"
        Appearance3.ForeColor = System.Drawing.Color.Black
        Appearance3.TextVAlignAsString = "Bottom"
        Me.UltraLabel22.Appearance = Appearance3
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel22, "")
        Me.UltraLabel22.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraLabel22.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel22, "")
        Me.UltraLabel22.Location = New System.Drawing.Point(0, 36)
        Me.UltraLabel22.Name = "UltraLabel22"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel22, Nothing)
        Me.UltraLabel22.Size = New System.Drawing.Size(712, 16)
        Me.UltraLabel22.TabIndex = 2
        Me.UltraLabel22.Text = "Specify the target domain controller and credentials to use"
        Me.UltraLabel22.TextRenderingMode = CType(2, Infragistics.Win.TextRenderingMode)
        '
        'UltraLabel23
        '
        Appearance4.FontData.Name = "Segoe UI"
        Appearance4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(8, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Appearance4.TextVAlignAsString = "Bottom"
        Me.UltraLabel23.Appearance = Appearance4
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel23, "")
        Me.UltraLabel23.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraLabel23.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel23, "")
        Me.UltraLabel23.Location = New System.Drawing.Point(0, 0)
        Me.UltraLabel23.Name = "UltraLabel23"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel23, Nothing)
        Me.UltraLabel23.Size = New System.Drawing.Size(712, 36)
        Me.UltraLabel23.TabIndex = 0
        Me.UltraLabel23.Text = "Target domain controller and credentials"
        Me.UltraLabel23.TextRenderingMode = CType(2, Infragistics.Win.TextRenderingMode)
        '
        'tabsTargetCreds
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.tabsTargetCreds, "")
        Me.tabsTargetCreds.Controls.Add(Me.pageCredsTargetLDAP)
        Me.tabsTargetCreds.Controls.Add(Me.pageCredsTargetMapi)
        Me.tabsTargetCreds.Controls.Add(Me.pageCredsTargetOffice365)
        Me.ConfigSettingsManager1.SetKey(Me.tabsTargetCreds, "")
        Me.tabsTargetCreds.Location = New System.Drawing.Point(11, 70)
        Me.tabsTargetCreds.Name = "tabsTargetCreds"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.tabsTargetCreds, Nothing)
        Me.tabsTargetCreds.SelectedIndex = 0
        Me.tabsTargetCreds.Size = New System.Drawing.Size(689, 309)
        Me.tabsTargetCreds.TabIndex = 18
        '
        'pageCredsTargetLDAP
        '
        Me.pageCredsTargetLDAP.BackColor = System.Drawing.Color.White
        Me.ConfigSettingsManager1.SetControlGroup(Me.pageCredsTargetLDAP, "")
        Me.pageCredsTargetLDAP.Controls.Add(Me.credsTargetAD)
        Me.pageCredsTargetLDAP.Controls.Add(Me.KryptonLabel2)
        Me.pageCredsTargetLDAP.Controls.Add(Me.LinkLabel3)
        Me.ConfigSettingsManager1.SetKey(Me.pageCredsTargetLDAP, "")
        Me.pageCredsTargetLDAP.Location = New System.Drawing.Point(4, 22)
        Me.pageCredsTargetLDAP.Name = "pageCredsTargetLDAP"
        Me.pageCredsTargetLDAP.Padding = New System.Windows.Forms.Padding(3)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.pageCredsTargetLDAP, Nothing)
        Me.pageCredsTargetLDAP.Size = New System.Drawing.Size(681, 283)
        Me.pageCredsTargetLDAP.TabIndex = 0
        Me.pageCredsTargetLDAP.Text = "Target LDAP Credentials"
        '
        'credsTargetAD
        '
        Me.credsTargetAD.Account = ""
        Me.credsTargetAD.AccountNullText = "   enter DOM\user or user@domain.com"
        Me.credsTargetAD.AlternateServerNameLabel = "Server"
        Me.credsTargetAD.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.credsTargetAD.CenterControls = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.credsTargetAD, "FrmMig")
        Me.credsTargetAD.CredentialUseText = "Domain Admins"
        Me.credsTargetAD.DefaultPort = CType(389, Short)
        Me.credsTargetAD.Domain = ""
        Me.ConfigSettingsManager1.SetEnabled(Me.credsTargetAD, True)
        Me.credsTargetAD.Font = New System.Drawing.Font("Segoe UI Light", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.credsTargetAD.HeaderCaption = "Target LDAP Credentials"
        Me.credsTargetAD.HideSaveCredentialsButton = False
        Me.credsTargetAD.HideSelectCredentialButton = False
        Me.credsTargetAD.HideWebRequestOption = False
        Me.ConfigSettingsManager1.SetKey(Me.credsTargetAD, "")
        Me.credsTargetAD.Location = New System.Drawing.Point(141, 42)
        Me.credsTargetAD.Name = "credsTargetAD"
        Me.credsTargetAD.Password = ""
        Me.credsTargetAD.Port = CType(389, Short)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.credsTargetAD, New String() {"Account", "Server", "Port", "Password"})
        Me.credsTargetAD.RequireDomainAndUserForWebRequest = False
        Me.credsTargetAD.Server = Nothing
        Me.credsTargetAD.ServerControlEnabled = True
        Me.credsTargetAD.Size = New System.Drawing.Size(398, 198)
        Me.credsTargetAD.TabIndex = 12
        Me.credsTargetAD.Username = ""
        '
        'KryptonLabel2
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.KryptonLabel2, "")
        Me.KryptonLabel2.Dock = System.Windows.Forms.DockStyle.Right
        Me.ConfigSettingsManager1.SetKey(Me.KryptonLabel2, "")
        Me.KryptonLabel2.Location = New System.Drawing.Point(648, 3)
        Me.KryptonLabel2.Name = "KryptonLabel2"
        Me.KryptonLabel2.Orientation = ComponentFactory.Krypton.Toolkit.VisualOrientation.Left
        Me.ConfigSettingsManager1.SetPropertyNames(Me.KryptonLabel2, Nothing)
        Me.KryptonLabel2.Size = New System.Drawing.Size(30, 277)
        Me.KryptonLabel2.StateCommon.ShortText.Color1 = System.Drawing.Color.Gray
        Me.KryptonLabel2.StateCommon.ShortText.ColorAlign = CType(2, ComponentFactory.Krypton.Toolkit.PaletteRectangleAlign)
        Me.KryptonLabel2.StateCommon.ShortText.ColorAngle = 0.0!
        Me.KryptonLabel2.StateCommon.ShortText.Font = New System.Drawing.Font("Segoe UI", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonLabel2.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
        Me.KryptonLabel2.TabIndex = 13
        Me.KryptonLabel2.Values.Text = "active directory credentials"
        '
        'LinkLabel3
        '
        Me.LinkLabel3.AutoSize = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.LinkLabel3, "")
        Me.LinkLabel3.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.LinkLabel3, "")
        Me.LinkLabel3.Location = New System.Drawing.Point(138, 243)
        Me.LinkLabel3.Name = "LinkLabel3"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.LinkLabel3, Nothing)
        Me.LinkLabel3.Size = New System.Drawing.Size(203, 13)
        Me.LinkLabel3.TabIndex = 11
        Me.LinkLabel3.TabStop = True
        Me.LinkLabel3.Text = "Learn more about Credential Manager"
        '
        'pageCredsTargetMapi
        '
        Me.pageCredsTargetMapi.BackColor = System.Drawing.Color.White
        Me.ConfigSettingsManager1.SetControlGroup(Me.pageCredsTargetMapi, "")
        Me.pageCredsTargetMapi.Controls.Add(Me.KryptonLabel3)
        Me.pageCredsTargetMapi.Controls.Add(Me.LinkLabel7)
        Me.pageCredsTargetMapi.Controls.Add(Me.credsTargetMapi)
        Me.ConfigSettingsManager1.SetKey(Me.pageCredsTargetMapi, "")
        Me.pageCredsTargetMapi.Location = New System.Drawing.Point(4, 22)
        Me.pageCredsTargetMapi.Name = "pageCredsTargetMapi"
        Me.pageCredsTargetMapi.Padding = New System.Windows.Forms.Padding(3)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.pageCredsTargetMapi, Nothing)
        Me.pageCredsTargetMapi.Size = New System.Drawing.Size(681, 283)
        Me.pageCredsTargetMapi.TabIndex = 1
        Me.pageCredsTargetMapi.Text = "Target MAPI Credentials"
        '
        'KryptonLabel3
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.KryptonLabel3, "")
        Me.KryptonLabel3.Dock = System.Windows.Forms.DockStyle.Right
        Me.ConfigSettingsManager1.SetKey(Me.KryptonLabel3, "")
        Me.KryptonLabel3.Location = New System.Drawing.Point(648, 3)
        Me.KryptonLabel3.Name = "KryptonLabel3"
        Me.KryptonLabel3.Orientation = ComponentFactory.Krypton.Toolkit.VisualOrientation.Left
        Me.ConfigSettingsManager1.SetPropertyNames(Me.KryptonLabel3, Nothing)
        Me.KryptonLabel3.Size = New System.Drawing.Size(30, 277)
        Me.KryptonLabel3.StateCommon.ShortText.Color1 = System.Drawing.Color.Gray
        Me.KryptonLabel3.StateCommon.ShortText.ColorAlign = CType(2, ComponentFactory.Krypton.Toolkit.PaletteRectangleAlign)
        Me.KryptonLabel3.StateCommon.ShortText.ColorAngle = 0.0!
        Me.KryptonLabel3.StateCommon.ShortText.Font = New System.Drawing.Font("Segoe UI", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonLabel3.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
        Me.KryptonLabel3.TabIndex = 14
        Me.KryptonLabel3.Values.Text = "mapi credentials"
        '
        'LinkLabel7
        '
        Me.LinkLabel7.AutoSize = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.LinkLabel7, "")
        Me.LinkLabel7.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.LinkLabel7, "")
        Me.LinkLabel7.Location = New System.Drawing.Point(138, 243)
        Me.LinkLabel7.Name = "LinkLabel7"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.LinkLabel7, Nothing)
        Me.LinkLabel7.Size = New System.Drawing.Size(203, 13)
        Me.LinkLabel7.TabIndex = 11
        Me.LinkLabel7.TabStop = True
        Me.LinkLabel7.Text = "Learn more about Credential Manager"
        '
        'credsTargetMapi
        '
        Me.credsTargetMapi.Account = ""
        Me.credsTargetMapi.AccountNullText = "   enter DOM\user or user@domain.com"
        Me.credsTargetMapi.AlternateServerNameLabel = "Credential Name"
        Me.credsTargetMapi.CenterControls = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.credsTargetMapi, "FrmMig")
        Me.credsTargetMapi.CredentialUseText = "Exchange Database"
        Me.credsTargetMapi.DefaultPort = CType(0, Short)
        Me.credsTargetMapi.Domain = ""
        Me.ConfigSettingsManager1.SetEnabled(Me.credsTargetMapi, True)
        Me.credsTargetMapi.Font = New System.Drawing.Font("Segoe UI Light", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.credsTargetMapi.HeaderCaption = "Target MAPI Credentials"
        Me.credsTargetMapi.HideSaveCredentialsButton = False
        Me.credsTargetMapi.HideSelectCredentialButton = False
        Me.credsTargetMapi.HideWebRequestOption = False
        Me.ConfigSettingsManager1.SetKey(Me.credsTargetMapi, "")
        Me.credsTargetMapi.Location = New System.Drawing.Point(141, 43)
        Me.credsTargetMapi.Name = "credsTargetMapi"
        Me.credsTargetMapi.Password = ""
        Me.credsTargetMapi.Port = CType(0, Short)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.credsTargetMapi, New String() {"Account", "Server", "Port", "Password"})
        Me.credsTargetMapi.RequireDomainAndUserForWebRequest = True
        Me.credsTargetMapi.Server = "TargetMAPI"
        Me.credsTargetMapi.ServerControlEnabled = False
        Me.credsTargetMapi.Size = New System.Drawing.Size(398, 197)
        Me.credsTargetMapi.TabIndex = 0
        Me.credsTargetMapi.Username = ""
        '
        'pageCredsTargetOffice365
        '
        Me.pageCredsTargetOffice365.BackColor = System.Drawing.Color.White
        Me.ConfigSettingsManager1.SetControlGroup(Me.pageCredsTargetOffice365, "")
        Me.pageCredsTargetOffice365.Controls.Add(Me.LinkLabel4)
        Me.pageCredsTargetOffice365.Controls.Add(Me.UltraPictureBox2)
        Me.pageCredsTargetOffice365.Controls.Add(Me.KryptonLabel4)
        Me.pageCredsTargetOffice365.Controls.Add(Me.LinkLabel6)
        Me.pageCredsTargetOffice365.Controls.Add(Me.credsTargetOffice365)
        Me.ConfigSettingsManager1.SetKey(Me.pageCredsTargetOffice365, "")
        Me.pageCredsTargetOffice365.Location = New System.Drawing.Point(4, 22)
        Me.pageCredsTargetOffice365.Name = "pageCredsTargetOffice365"
        Me.pageCredsTargetOffice365.Padding = New System.Windows.Forms.Padding(3)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.pageCredsTargetOffice365, Nothing)
        Me.pageCredsTargetOffice365.Size = New System.Drawing.Size(681, 283)
        Me.pageCredsTargetOffice365.TabIndex = 2
        Me.pageCredsTargetOffice365.Text = "Target Office 365 Credentials"
        '
        'LinkLabel4
        '
        Me.LinkLabel4.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.LinkLabel4.AutoSize = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.LinkLabel4, "")
        Me.LinkLabel4.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ConfigSettingsManager1.SetKey(Me.LinkLabel4, "")
        Me.LinkLabel4.Location = New System.Drawing.Point(99, 27)
        Me.LinkLabel4.Name = "LinkLabel4"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.LinkLabel4, Nothing)
        Me.LinkLabel4.Size = New System.Drawing.Size(304, 13)
        Me.LinkLabel4.TabIndex = 6
        Me.LinkLabel4.TabStop = True
        Me.LinkLabel4.Text = "Need help signing in to Office 365? Visit portal.office.com"
        Me.LinkLabel4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'UltraPictureBox2
        '
        Me.UltraPictureBox2.BorderShadowColor = System.Drawing.Color.Empty
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraPictureBox2, "")
        Me.UltraPictureBox2.Image = CType(resources.GetObject("UltraPictureBox2.Image"), Object)
        Me.ConfigSettingsManager1.SetKey(Me.UltraPictureBox2, "")
        Me.UltraPictureBox2.Location = New System.Drawing.Point(409, 186)
        Me.UltraPictureBox2.Name = "UltraPictureBox2"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraPictureBox2, Nothing)
        Me.UltraPictureBox2.Size = New System.Drawing.Size(151, 43)
        Me.UltraPictureBox2.TabIndex = 0
        '
        'KryptonLabel4
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.KryptonLabel4, "")
        Me.KryptonLabel4.Dock = System.Windows.Forms.DockStyle.Right
        Me.ConfigSettingsManager1.SetKey(Me.KryptonLabel4, "")
        Me.KryptonLabel4.Location = New System.Drawing.Point(648, 3)
        Me.KryptonLabel4.Name = "KryptonLabel4"
        Me.KryptonLabel4.Orientation = ComponentFactory.Krypton.Toolkit.VisualOrientation.Left
        Me.ConfigSettingsManager1.SetPropertyNames(Me.KryptonLabel4, Nothing)
        Me.KryptonLabel4.Size = New System.Drawing.Size(30, 277)
        Me.KryptonLabel4.StateCommon.ShortText.Color1 = System.Drawing.Color.Gray
        Me.KryptonLabel4.StateCommon.ShortText.ColorAlign = CType(2, ComponentFactory.Krypton.Toolkit.PaletteRectangleAlign)
        Me.KryptonLabel4.StateCommon.ShortText.ColorAngle = 0.0!
        Me.KryptonLabel4.StateCommon.ShortText.Font = New System.Drawing.Font("Segoe UI", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonLabel4.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
        Me.KryptonLabel4.TabIndex = 15
        Me.KryptonLabel4.Values.Text = "Office 365 credentials"
        '
        'LinkLabel6
        '
        Me.LinkLabel6.AutoSize = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.LinkLabel6, "")
        Me.LinkLabel6.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.LinkLabel6, "")
        Me.LinkLabel6.Location = New System.Drawing.Point(99, 242)
        Me.LinkLabel6.Name = "LinkLabel6"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.LinkLabel6, Nothing)
        Me.LinkLabel6.Size = New System.Drawing.Size(203, 13)
        Me.LinkLabel6.TabIndex = 11
        Me.LinkLabel6.TabStop = True
        Me.LinkLabel6.Text = "Learn more about Credential Manager"
        '
        'credsTargetOffice365
        '
        Me.credsTargetOffice365.Account = ""
        Me.credsTargetOffice365.AccountNullText = "enter user.name@domain.com"
        Me.credsTargetOffice365.AlternateServerNameLabel = "Tenant Name"
        Me.credsTargetOffice365.CenterControls = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.credsTargetOffice365, "FrmMig")
        Me.credsTargetOffice365.CredentialUseText = "Global Admin"
        Me.credsTargetOffice365.DefaultPort = CType(0, Short)
        Me.credsTargetOffice365.Domain = ""
        Me.ConfigSettingsManager1.SetEnabled(Me.credsTargetOffice365, True)
        Me.credsTargetOffice365.Font = New System.Drawing.Font("Segoe UI Light", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.credsTargetOffice365.HeaderCaption = "Sign in with your Office 365 organizational (Global Administrator) account"
        Me.credsTargetOffice365.HideSaveCredentialsButton = False
        Me.credsTargetOffice365.HideSelectCredentialButton = False
        Me.credsTargetOffice365.HideWebRequestOption = False
        Me.ConfigSettingsManager1.SetKey(Me.credsTargetOffice365, "")
        Me.credsTargetOffice365.Location = New System.Drawing.Point(102, 47)
        Me.credsTargetOffice365.Name = "credsTargetOffice365"
        Me.credsTargetOffice365.Password = ""
        Me.credsTargetOffice365.Port = CType(0, Short)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.credsTargetOffice365, New String() {"Account", "Server", "Port", "Password"})
        Me.credsTargetOffice365.RequireDomainAndUserForWebRequest = True
        Me.credsTargetOffice365.Server = Nothing
        Me.credsTargetOffice365.ServerControlEnabled = True
        Me.credsTargetOffice365.Size = New System.Drawing.Size(475, 192)
        Me.credsTargetOffice365.TabIndex = 16
        Me.credsTargetOffice365.Username = ""
        '
        'pageSourceSelections
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.pageSourceSelections, "")
        Me.pageSourceSelections.Controls.Add(Me.lblSourceSelections)
        Me.pageSourceSelections.Controls.Add(Me.pbarSourceSelections)
        Me.pageSourceSelections.Controls.Add(Me.lblSelectedSize)
        Me.pageSourceSelections.Controls.Add(Me.UltraGroupBox12)
        Me.pageSourceSelections.Controls.Add(Me.UltraLabel46)
        Me.pageSourceSelections.Controls.Add(Me.UltraLabel47)
        Me.ConfigSettingsManager1.SetKey(Me.pageSourceSelections, "")
        Me.pageSourceSelections.Location = New System.Drawing.Point(-10000, -10000)
        Me.pageSourceSelections.Name = "pageSourceSelections"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.pageSourceSelections, Nothing)
        Me.pageSourceSelections.Size = New System.Drawing.Size(712, 519)
        Me.pageSourceSelections.Tag = "4"
        '
        'lblSourceSelections
        '
        Appearance5.ForeColor = System.Drawing.Color.Black
        Appearance5.TextVAlignAsString = "Middle"
        Me.lblSourceSelections.Appearance = Appearance5
        Me.lblSourceSelections.AutoSize = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblSourceSelections, "")
        Me.lblSourceSelections.Font = New System.Drawing.Font("Segoe UI", 6.75!)
        Me.ConfigSettingsManager1.SetKey(Me.lblSourceSelections, "")
        Me.lblSourceSelections.Location = New System.Drawing.Point(14, 465)
        Me.lblSourceSelections.Name = "lblSourceSelections"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblSourceSelections, Nothing)
        Me.lblSourceSelections.Size = New System.Drawing.Size(156, 14)
        Me.lblSourceSelections.TabIndex = 4
        Me.lblSourceSelections.Text = "Selection details are being gathered..."
        Me.lblSourceSelections.Visible = False
        '
        'pbarSourceSelections
        '
        Appearance6.BackColor = System.Drawing.Color.FromArgb(CType(CType(129, Byte), Integer), CType(CType(171, Byte), Integer), CType(CType(213, Byte), Integer))
        Appearance6.BackColor2 = System.Drawing.Color.WhiteSmoke
        Appearance6.BackGradientStyle = CType(13, Infragistics.Win.GradientStyle)
        Appearance6.BorderColor = System.Drawing.Color.FromArgb(CType(CType(129, Byte), Integer), CType(CType(171, Byte), Integer), CType(CType(213, Byte), Integer))
        Appearance6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(8, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.pbarSourceSelections.Appearance = Appearance6
        Me.pbarSourceSelections.BorderStyle = CType(10, Infragistics.Win.UIElementBorderStyle)
        Me.ConfigSettingsManager1.SetControlGroup(Me.pbarSourceSelections, "")
        Appearance7.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance7.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(159, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance7.BackGradientStyle = CType(25, Infragistics.Win.GradientStyle)
        Me.pbarSourceSelections.FillAppearance = Appearance7
        Me.ConfigSettingsManager1.SetKey(Me.pbarSourceSelections, "")
        Me.pbarSourceSelections.Location = New System.Drawing.Point(179, 465)
        Me.pbarSourceSelections.Name = "pbarSourceSelections"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.pbarSourceSelections, Nothing)
        Me.pbarSourceSelections.Size = New System.Drawing.Size(522, 13)
        Me.pbarSourceSelections.Style = CType(0, Infragistics.Win.UltraWinProgressBar.ProgressBarStyle)
        Me.pbarSourceSelections.TabIndex = 5
        Me.pbarSourceSelections.Text = "[Formatted]"
        Me.pbarSourceSelections.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.pbarSourceSelections.Visible = False
        '
        'lblSelectedSize
        '
        Me.lblSelectedSize.AutoSize = False
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblSelectedSize, "")
        Me.ConfigSettingsManager1.SetKey(Me.lblSelectedSize, "")
        Me.lblSelectedSize.Location = New System.Drawing.Point(319, 30)
        Me.lblSelectedSize.Name = "lblSelectedSize"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblSelectedSize, Nothing)
        Me.lblSelectedSize.Size = New System.Drawing.Size(249, 24)
        Me.lblSelectedSize.StateCommon.Image.ImageV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.lblSelectedSize.StateCommon.LongText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.lblSelectedSize.StateCommon.LongText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.lblSelectedSize.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.lblSelectedSize.StateCommon.ShortText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.lblSelectedSize.TabIndex = 2
        Me.lblSelectedSize.Tag = "Approx. selected size {0} MB"
        UltraToolTipInfo1.ToolTipImage = CType(3, Infragistics.Win.ToolTipImage)
        UltraToolTipInfo1.ToolTipText = "Size information is available when profile manager has been installed in the environment and is configured to collect mailbox statistics."
        Me.MainUIToolTipManager.SetUltraToolTip(Me.lblSelectedSize, UltraToolTipInfo1)
        Me.lblSelectedSize.Values.Image = My.Resources.Resources.FindFolderIcon
        Me.lblSelectedSize.Values.Text = "Approx. selected size 0 MB"
        Me.lblSelectedSize.Visible = False
        '
        'UltraGroupBox12
        '
        Appearance8.BackColor = System.Drawing.Color.White
        Me.UltraGroupBox12.Appearance = Appearance8
        Appearance9.AlphaLevel = CType(27, Short)
        Appearance9.BackColor = System.Drawing.Color.White
        Appearance9.BackGradientStyle = Infragistics.Win.GradientStyle.ForwardDiagonal
        Me.UltraGroupBox12.ContentAreaAppearance = Appearance9
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraGroupBox12, "")
        Me.UltraGroupBox12.Controls.Add(Me.BtnMarkASVIP)
        Me.UltraGroupBox12.Controls.Add(Me.btnImportFromEmailList)
        Me.UltraGroupBox12.Controls.Add(Me.cmdrecipselectnone)
        Me.UltraGroupBox12.Controls.Add(Me.CmdRecipSelectall)
        Me.UltraGroupBox12.Controls.Add(Me.butRemoveSelected)
        Me.UltraGroupBox12.Controls.Add(Me.lstvSourceSelectionsLV)
        Me.UltraGroupBox12.Controls.Add(Me.lblRecipisSelectedforMig)
        Me.UltraGroupBox12.Controls.Add(Me.butLoadSourceObjectsFromSavedSelections)
        Me.UltraGroupBox12.Controls.Add(Me.butBrowseForSourceObjects)
        Me.UltraGroupBox12.Controls.Add(Me.butImportSourceObjectsFromCVS)
        Me.UltraGroupBox12.Controls.Add(Me.butReportSourceObjects)
        Me.UltraGroupBox12.Controls.Add(Me.cboGroupRecipSelectionsBy)
        Me.UltraGroupBox12.Controls.Add(Me.btnPickFromPasswordList)
        Me.UltraGroupBox12.Controls.Add(Me.btnPickSourceFromAB)
        Me.UltraGroupBox12.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraGroupBox12, "")
        Me.UltraGroupBox12.Location = New System.Drawing.Point(7, 51)
        Me.UltraGroupBox12.Name = "UltraGroupBox12"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraGroupBox12, Nothing)
        Me.UltraGroupBox12.Size = New System.Drawing.Size(694, 407)
        Me.UltraGroupBox12.TabIndex = 3
        Me.UltraGroupBox12.UseAppStyling = False
        '
        'BtnMarkASVIP
        '
        Me.BtnMarkASVIP.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance10.AlphaLevel = CType(56, Short)
        Appearance10.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance10.FontData.BoldAsString = "False"
        Appearance10.FontData.UnderlineAsString = "True"
        Appearance10.ForeColor = System.Drawing.Color.Black
        Appearance10.ForegroundAlpha = CType(2, Infragistics.Win.Alpha)
        Appearance10.Image = My.Resources.Resources.exportrecips
        Appearance10.ImageAlpha = CType(2, Infragistics.Win.Alpha)
        Appearance10.ImageHAlign = Infragistics.Win.HAlign.Left
        Appearance10.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance10.TextHAlignAsString = "Center"
        Me.BtnMarkASVIP.Appearance = Appearance10
        Me.BtnMarkASVIP.ButtonStyle = CType(3, Infragistics.Win.UIElementButtonStyle)
        Me.ConfigSettingsManager1.SetControlGroup(Me.BtnMarkASVIP, "")
        Me.BtnMarkASVIP.Enabled = False
        Appearance11.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Appearance11.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance11.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.BtnMarkASVIP.HotTrackAppearance = Appearance11
        Me.ConfigSettingsManager1.SetKey(Me.BtnMarkASVIP, "")
        Me.BtnMarkASVIP.Location = New System.Drawing.Point(55, 377)
        Me.BtnMarkASVIP.Margin = New System.Windows.Forms.Padding(1)
        Me.BtnMarkASVIP.Name = "BtnMarkASVIP"
        Appearance12.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance12.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Appearance12.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.BtnMarkASVIP.PressedAppearance = Appearance12
        Me.ConfigSettingsManager1.SetPropertyNames(Me.BtnMarkASVIP, Nothing)
        Me.BtnMarkASVIP.ShowFocusRect = False
        Me.BtnMarkASVIP.ShowOutline = False
        Me.BtnMarkASVIP.Size = New System.Drawing.Size(81, 26)
        Me.BtnMarkASVIP.TabIndex = 5
        Me.BtnMarkASVIP.Text = "Toggle VIP"
        UltraToolTipInfo2.ToolTipImage = CType(3, Infragistics.Win.ToolTipImage)
        UltraToolTipInfo2.ToolTipText = "Toggle the selected user(s) as VIP. A VIP user will migrate first (moved to top of the queue) above all other users in the batch."
        UltraToolTipInfo2.ToolTipTitle = "Toggle VIP"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.BtnMarkASVIP, UltraToolTipInfo2)
        Me.BtnMarkASVIP.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.BtnMarkASVIP.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'btnImportFromEmailList
        '
        Me.btnImportFromEmailList.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance13.AlphaLevel = CType(56, Short)
        Appearance13.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance13.FontData.BoldAsString = "False"
        Appearance13.FontData.UnderlineAsString = "True"
        Appearance13.ForeColor = System.Drawing.Color.Black
        Appearance13.ForegroundAlpha = CType(2, Infragistics.Win.Alpha)
        Appearance13.Image = My.Resources.Resources.import_selections_from_file
        Appearance13.ImageAlpha = CType(2, Infragistics.Win.Alpha)
        Appearance13.ImageHAlign = Infragistics.Win.HAlign.Right
        Appearance13.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance13.TextHAlignAsString = "Center"
        Me.btnImportFromEmailList.Appearance = Appearance13
        Me.btnImportFromEmailList.ButtonStyle = CType(3, Infragistics.Win.UIElementButtonStyle)
        Me.ConfigSettingsManager1.SetControlGroup(Me.btnImportFromEmailList, "")
        Appearance14.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Appearance14.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance14.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.btnImportFromEmailList.HotTrackAppearance = Appearance14
        Me.ConfigSettingsManager1.SetKey(Me.btnImportFromEmailList, "")
        Me.btnImportFromEmailList.Location = New System.Drawing.Point(524, 377)
        Me.btnImportFromEmailList.Margin = New System.Windows.Forms.Padding(1)
        Me.btnImportFromEmailList.Name = "btnImportFromEmailList"
        Appearance15.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance15.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Appearance15.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.btnImportFromEmailList.PressedAppearance = Appearance15
        Me.ConfigSettingsManager1.SetPropertyNames(Me.btnImportFromEmailList, Nothing)
        Me.btnImportFromEmailList.ShowFocusRect = False
        Me.btnImportFromEmailList.ShowOutline = False
        Me.btnImportFromEmailList.Size = New System.Drawing.Size(65, 26)
        Me.btnImportFromEmailList.TabIndex = 10
        Me.btnImportFromEmailList.Text = "Import"
        UltraToolTipInfo3.ToolTipImage = CType(3, Infragistics.Win.ToolTipImage)
        UltraToolTipInfo3.ToolTipText = "Use this button to batch select recipients for migration from a file"
        UltraToolTipInfo3.ToolTipTitle = "Import from a file containing a list of mailbox names"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.btnImportFromEmailList, UltraToolTipInfo3)
        Me.btnImportFromEmailList.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.btnImportFromEmailList.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.btnImportFromEmailList.Visible = False
        '
        'cmdrecipselectnone
        '
        Me.cmdrecipselectnone.AcceptsFocus = False
        Appearance16.AlphaLevel = CType(56, Short)
        Appearance16.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance16.Image = My.Resources.Resources.clear_all_16
        Appearance16.ImageAlpha = CType(2, Infragistics.Win.Alpha)
        Appearance16.ImageBackgroundAlpha = CType(2, Infragistics.Win.Alpha)
        Appearance16.ImageHAlign = Infragistics.Win.HAlign.Center
        Appearance16.ImageVAlign = Infragistics.Win.VAlign.Middle
        Me.cmdrecipselectnone.Appearance = Appearance16
        Me.cmdrecipselectnone.ButtonStyle = CType(3, Infragistics.Win.UIElementButtonStyle)
        Me.ConfigSettingsManager1.SetControlGroup(Me.cmdrecipselectnone, "")
        Me.ConfigSettingsManager1.SetKey(Me.cmdrecipselectnone, "")
        Me.cmdrecipselectnone.Location = New System.Drawing.Point(25, 375)
        Me.cmdrecipselectnone.Margin = New System.Windows.Forms.Padding(1)
        Me.cmdrecipselectnone.Name = "cmdrecipselectnone"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.cmdrecipselectnone, Nothing)
        Me.cmdrecipselectnone.Size = New System.Drawing.Size(25, 28)
        Me.cmdrecipselectnone.TabIndex = 4
        UltraToolTipInfo4.ToolTipImage = CType(2, Infragistics.Win.ToolTipImage)
        UltraToolTipInfo4.ToolTipText = "Select None"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.cmdrecipselectnone, UltraToolTipInfo4)
        '
        'CmdRecipSelectall
        '
        Appearance17.AlphaLevel = CType(56, Short)
        Appearance17.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance17.Image = My.Resources.Resources.selectall
        Appearance17.ImageAlpha = CType(2, Infragistics.Win.Alpha)
        Appearance17.ImageBackgroundAlpha = CType(2, Infragistics.Win.Alpha)
        Appearance17.ImageHAlign = Infragistics.Win.HAlign.Center
        Appearance17.ImageVAlign = Infragistics.Win.VAlign.Middle
        Me.CmdRecipSelectall.Appearance = Appearance17
        Me.CmdRecipSelectall.ButtonStyle = CType(3, Infragistics.Win.UIElementButtonStyle)
        Me.ConfigSettingsManager1.SetControlGroup(Me.CmdRecipSelectall, "")
        Me.ConfigSettingsManager1.SetKey(Me.CmdRecipSelectall, "")
        Me.CmdRecipSelectall.Location = New System.Drawing.Point(0, 375)
        Me.CmdRecipSelectall.Margin = New System.Windows.Forms.Padding(1)
        Me.CmdRecipSelectall.Name = "CmdRecipSelectall"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.CmdRecipSelectall, Nothing)
        Me.CmdRecipSelectall.Size = New System.Drawing.Size(25, 28)
        Me.CmdRecipSelectall.TabIndex = 3
        UltraToolTipInfo5.ToolTipImage = CType(2, Infragistics.Win.ToolTipImage)
        UltraToolTipInfo5.ToolTipText = "Select All"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.CmdRecipSelectall, UltraToolTipInfo5)
        '
        'butRemoveSelected
        '
        Me.butRemoveSelected.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance18.AlphaLevel = CType(56, Short)
        Appearance18.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance18.FontData.BoldAsString = "False"
        Appearance18.FontData.UnderlineAsString = "True"
        Appearance18.ForeColor = System.Drawing.Color.Black
        Appearance18.ForegroundAlpha = CType(2, Infragistics.Win.Alpha)
        Appearance18.Image = My.Resources.Resources.removefolericon
        Appearance18.ImageAlpha = CType(2, Infragistics.Win.Alpha)
        Appearance18.ImageHAlign = Infragistics.Win.HAlign.Right
        Appearance18.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance18.TextHAlignAsString = "Center"
        Me.butRemoveSelected.Appearance = Appearance18
        Me.butRemoveSelected.ButtonStyle = CType(3, Infragistics.Win.UIElementButtonStyle)
        Me.ConfigSettingsManager1.SetControlGroup(Me.butRemoveSelected, "")
        Me.butRemoveSelected.Enabled = False
        Appearance19.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Appearance19.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance19.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butRemoveSelected.HotTrackAppearance = Appearance19
        Me.ConfigSettingsManager1.SetKey(Me.butRemoveSelected, "")
        Me.butRemoveSelected.Location = New System.Drawing.Point(271, 377)
        Me.butRemoveSelected.Margin = New System.Windows.Forms.Padding(1)
        Me.butRemoveSelected.Name = "butRemoveSelected"
        Appearance20.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance20.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Appearance20.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butRemoveSelected.PressedAppearance = Appearance20
        Me.ConfigSettingsManager1.SetPropertyNames(Me.butRemoveSelected, Nothing)
        Me.butRemoveSelected.ShowFocusRect = False
        Me.butRemoveSelected.ShowOutline = False
        Me.butRemoveSelected.Size = New System.Drawing.Size(120, 26)
        Me.butRemoveSelected.TabIndex = 7
        Me.butRemoveSelected.Text = "Remove Selected"
    End Sub

End Class
