Partial Class FormMigration
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart12()
        Dim Appearance43 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance28 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance44 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance45 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance41 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance50 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance51 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance52 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraTab8 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim Appearance53 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance54 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraTab9 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim Appearance55 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance56 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance47 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMigration))
        Me.lblTabDescription_SourceServer.Text = "Mailbox migrations require access via LDAP and MAPI.  Please enter credentials fo" &
    "r both below."
        Me.lblTabDescription_SourceServer.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        Appearance43.FontData.Name = "Segoe UI"
        Appearance43.ForeColor = System.Drawing.Color.FromArgb(CType(CType(8, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Appearance43.TextVAlignAsString = "Bottom"
        Me.lblTabCaption_SourceServer.Appearance = Appearance43
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblTabCaption_SourceServer, "")
        Me.lblTabCaption_SourceServer.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblTabCaption_SourceServer.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.ConfigSettingsManager1.SetKey(Me.lblTabCaption_SourceServer, "")
        Me.lblTabCaption_SourceServer.Location = New System.Drawing.Point(0, 0)
        Me.lblTabCaption_SourceServer.Name = "lblTabCaption_SourceServer"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblTabCaption_SourceServer, Nothing)
        Me.lblTabCaption_SourceServer.Size = New System.Drawing.Size(712, 36)
        Me.lblTabCaption_SourceServer.TabIndex = 0
        Me.lblTabCaption_SourceServer.Text = "Source environment access and credentials"
        Me.lblTabCaption_SourceServer.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        '
        'tabsSourceCreds
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.tabsSourceCreds, "")
        Me.tabsSourceCreds.Controls.Add(Me.pageCredsSourceLDAP)
        Me.tabsSourceCreds.Controls.Add(Me.pageCredsSourceMapi)
        Me.tabsSourceCreds.Controls.Add(Me.pageCredsSourceOffice365)
        Me.ConfigSettingsManager1.SetKey(Me.tabsSourceCreds, "")
        Me.tabsSourceCreds.Location = New System.Drawing.Point(11, 70)
        Me.tabsSourceCreds.Name = "tabsSourceCreds"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.tabsSourceCreds, Nothing)
        Me.tabsSourceCreds.SelectedIndex = 0
        Me.tabsSourceCreds.Size = New System.Drawing.Size(689, 309)
        Me.tabsSourceCreds.TabIndex = 14
        '
        'pageCredsSourceLDAP
        '
        Me.pageCredsSourceLDAP.BackColor = System.Drawing.Color.White
        Me.ConfigSettingsManager1.SetControlGroup(Me.pageCredsSourceLDAP, "")
        Me.pageCredsSourceLDAP.Controls.Add(Me.lblUseCredPickerSourceLdap)
        Me.pageCredsSourceLDAP.Controls.Add(Me.credsSourceAD)
        Me.pageCredsSourceLDAP.Controls.Add(Me.lblActiveDirectoryCredentials)
        Me.pageCredsSourceLDAP.Controls.Add(Me.LinkLabel2)
        Me.ConfigSettingsManager1.SetKey(Me.pageCredsSourceLDAP, "")
        Me.pageCredsSourceLDAP.Location = New System.Drawing.Point(4, 22)
        Me.pageCredsSourceLDAP.Name = "pageCredsSourceLDAP"
        Me.pageCredsSourceLDAP.Padding = New System.Windows.Forms.Padding(3)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.pageCredsSourceLDAP, Nothing)
        Me.pageCredsSourceLDAP.Size = New System.Drawing.Size(681, 283)
        Me.pageCredsSourceLDAP.TabIndex = 0
        Me.pageCredsSourceLDAP.Text = "Source LDAP Credentials"
        '
        'lblUseCredPickerSourceLdap
        '
        Me.lblUseCredPickerSourceLdap.AutoSize = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblUseCredPickerSourceLdap, "")
        Me.lblUseCredPickerSourceLdap.ForeColor = System.Drawing.Color.Red
        Me.ConfigSettingsManager1.SetKey(Me.lblUseCredPickerSourceLdap, "")
        Me.lblUseCredPickerSourceLdap.Location = New System.Drawing.Point(304, 255)
        Me.lblUseCredPickerSourceLdap.Name = "lblUseCredPickerSourceLdap"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblUseCredPickerSourceLdap, Nothing)
        Me.lblUseCredPickerSourceLdap.Size = New System.Drawing.Size(337, 13)
        Me.lblUseCredPickerSourceLdap.TabIndex = 20
        Me.lblUseCredPickerSourceLdap.Text = "Use 'Select Credentials' to pick credentials saved by the setup wizard"
        '
        'credsSourceAD
        '
        Me.credsSourceAD.Account = ""
        Me.credsSourceAD.AccountNullText = "   enter DOM\user or user@domain.com"
        Me.credsSourceAD.AlternateServerNameLabel = "Server"
        Me.credsSourceAD.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.credsSourceAD.CenterControls = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.credsSourceAD, "FrmMig")
        Me.credsSourceAD.CredentialUseText = "Domain Admins"
        Me.credsSourceAD.DefaultPort = CType(389, Short)
        Me.credsSourceAD.Domain = ""
        Me.ConfigSettingsManager1.SetEnabled(Me.credsSourceAD, True)
        Me.credsSourceAD.Font = New System.Drawing.Font("Segoe UI Light", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.credsSourceAD.HeaderCaption = "Source LDAP Credentials"
        Me.credsSourceAD.HideSaveCredentialsButton = False
        Me.credsSourceAD.HideSelectCredentialButton = False
        Me.credsSourceAD.HideWebRequestOption = False
        Me.ConfigSettingsManager1.SetKey(Me.credsSourceAD, "")
        Me.credsSourceAD.Location = New System.Drawing.Point(102, 47)
        Me.credsSourceAD.Name = "credsSourceAD"
        Me.credsSourceAD.Password = ""
        Me.credsSourceAD.Port = CType(389, Short)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.credsSourceAD, New String() {"Account", "Server", "Port", "Password"})
        Me.credsSourceAD.RequireDomainAndUserForWebRequest = False
        Me.credsSourceAD.Server = Nothing
        Me.credsSourceAD.ServerControlEnabled = True
        Me.credsSourceAD.Size = New System.Drawing.Size(475, 205)
        Me.credsSourceAD.TabIndex = 12
        Me.credsSourceAD.Username = ""
        '
        'lblActiveDirectoryCredentials
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblActiveDirectoryCredentials, "")
        Me.lblActiveDirectoryCredentials.Dock = System.Windows.Forms.DockStyle.Right
        Me.ConfigSettingsManager1.SetKey(Me.lblActiveDirectoryCredentials, "")
        Me.lblActiveDirectoryCredentials.Location = New System.Drawing.Point(648, 3)
        Me.lblActiveDirectoryCredentials.Name = "lblActiveDirectoryCredentials"
        Me.lblActiveDirectoryCredentials.Orientation = ComponentFactory.Krypton.Toolkit.VisualOrientation.Left
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblActiveDirectoryCredentials, Nothing)
        Me.lblActiveDirectoryCredentials.Size = New System.Drawing.Size(30, 277)
        Me.lblActiveDirectoryCredentials.StateCommon.ShortText.Color1 = System.Drawing.Color.Gray
        Me.lblActiveDirectoryCredentials.StateCommon.ShortText.ColorAlign = ComponentFactory.Krypton.Toolkit.PaletteRectangleAlign.Form
        Me.lblActiveDirectoryCredentials.StateCommon.ShortText.ColorAngle = 0.0!
        Me.lblActiveDirectoryCredentials.StateCommon.ShortText.Font = New System.Drawing.Font("Segoe UI", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblActiveDirectoryCredentials.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
        Me.lblActiveDirectoryCredentials.TabIndex = 13
        Me.lblActiveDirectoryCredentials.Values.Text = "AD / LDAP Credentials"
        '
        'LinkLabel2
        '
        Me.LinkLabel2.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.LinkLabel2.AutoSize = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.LinkLabel2, "")
        Me.LinkLabel2.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.LinkLabel2, "")
        Me.LinkLabel2.Location = New System.Drawing.Point(99, 255)
        Me.LinkLabel2.Name = "LinkLabel2"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.LinkLabel2, Nothing)
        Me.LinkLabel2.Size = New System.Drawing.Size(203, 13)
        Me.LinkLabel2.TabIndex = 11
        Me.LinkLabel2.TabStop = True
        Me.LinkLabel2.Text = "Learn more about Credential Manager"
        '
        'pageCredsSourceMapi
        '
        Me.pageCredsSourceMapi.BackColor = System.Drawing.Color.White
        Me.ConfigSettingsManager1.SetControlGroup(Me.pageCredsSourceMapi, "")
        Me.pageCredsSourceMapi.Controls.Add(Me.lblUseCredPickerSourceMapi)
        Me.pageCredsSourceMapi.Controls.Add(Me.KryptonLabel1)
        Me.pageCredsSourceMapi.Controls.Add(Me.LinkLabel5)
        Me.pageCredsSourceMapi.Controls.Add(Me.credsSourceMAPI)
        Me.ConfigSettingsManager1.SetKey(Me.pageCredsSourceMapi, "")
        Me.pageCredsSourceMapi.Location = New System.Drawing.Point(4, 22)
        Me.pageCredsSourceMapi.Name = "pageCredsSourceMapi"
        Me.pageCredsSourceMapi.Padding = New System.Windows.Forms.Padding(3)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.pageCredsSourceMapi, Nothing)
        Me.pageCredsSourceMapi.Size = New System.Drawing.Size(681, 283)
        Me.pageCredsSourceMapi.TabIndex = 1
        Me.pageCredsSourceMapi.Text = "Source MAPI Credentials"
        '
        'lblUseCredPickerSourceMapi
        '
        Me.lblUseCredPickerSourceMapi.AutoSize = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblUseCredPickerSourceMapi, "")
        Me.lblUseCredPickerSourceMapi.ForeColor = System.Drawing.Color.Red
        Me.ConfigSettingsManager1.SetKey(Me.lblUseCredPickerSourceMapi, "")
        Me.lblUseCredPickerSourceMapi.Location = New System.Drawing.Point(304, 255)
        Me.lblUseCredPickerSourceMapi.Name = "lblUseCredPickerSourceMapi"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblUseCredPickerSourceMapi, Nothing)
        Me.lblUseCredPickerSourceMapi.Size = New System.Drawing.Size(337, 13)
        Me.lblUseCredPickerSourceMapi.TabIndex = 20
        Me.lblUseCredPickerSourceMapi.Text = "Use 'Select Credentials' to pick credentials saved by the setup wizard"
        '
        'KryptonLabel1
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.KryptonLabel1, "")
        Me.KryptonLabel1.Dock = System.Windows.Forms.DockStyle.Right
        Me.ConfigSettingsManager1.SetKey(Me.KryptonLabel1, "")
        Me.KryptonLabel1.Location = New System.Drawing.Point(648, 3)
        Me.KryptonLabel1.Name = "KryptonLabel1"
        Me.KryptonLabel1.Orientation = ComponentFactory.Krypton.Toolkit.VisualOrientation.Left
        Me.ConfigSettingsManager1.SetPropertyNames(Me.KryptonLabel1, Nothing)
        Me.KryptonLabel1.Size = New System.Drawing.Size(30, 277)
        Me.KryptonLabel1.StateCommon.ShortText.Color1 = System.Drawing.Color.Gray
        Me.KryptonLabel1.StateCommon.ShortText.ColorAlign = ComponentFactory.Krypton.Toolkit.PaletteRectangleAlign.Form
        Me.KryptonLabel1.StateCommon.ShortText.ColorAngle = 0.0!
        Me.KryptonLabel1.StateCommon.ShortText.Font = New System.Drawing.Font("Segoe UI", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonLabel1.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
        Me.KryptonLabel1.TabIndex = 14
        Me.KryptonLabel1.Values.Text = "mapi credentials"
        '
        'LinkLabel5
        '
        Me.LinkLabel5.AutoSize = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.LinkLabel5, "")
        Me.LinkLabel5.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.LinkLabel5, "")
        Me.LinkLabel5.Location = New System.Drawing.Point(99, 255)
        Me.LinkLabel5.Name = "LinkLabel5"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.LinkLabel5, Nothing)
        Me.LinkLabel5.Size = New System.Drawing.Size(203, 13)
        Me.LinkLabel5.TabIndex = 11
        Me.LinkLabel5.TabStop = True
        Me.LinkLabel5.Text = "Learn more about Credential Manager"
        '
        'credsSourceMAPI
        '
        Me.credsSourceMAPI.Account = ""
        Me.credsSourceMAPI.AccountNullText = "   enter DOM\user or user@domain.com"
        Me.credsSourceMAPI.AlternateServerNameLabel = "Credential Name"
        Me.credsSourceMAPI.CenterControls = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.credsSourceMAPI, "FrmMig")
        Me.credsSourceMAPI.CredentialUseText = "Exchange Database"
        Me.credsSourceMAPI.DefaultPort = CType(0, Short)
        Me.credsSourceMAPI.Domain = ""
        Me.ConfigSettingsManager1.SetEnabled(Me.credsSourceMAPI, True)
        Me.credsSourceMAPI.Font = New System.Drawing.Font("Segoe UI Light", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.credsSourceMAPI.HeaderCaption = "Source MAPI Credentials"
        Me.credsSourceMAPI.HideSaveCredentialsButton = False
        Me.credsSourceMAPI.HideSelectCredentialButton = False
        Me.credsSourceMAPI.HideWebRequestOption = False
        Me.ConfigSettingsManager1.SetKey(Me.credsSourceMAPI, "")
        Me.credsSourceMAPI.Location = New System.Drawing.Point(102, 47)
        Me.credsSourceMAPI.Name = "credsSourceMAPI"
        Me.credsSourceMAPI.Password = ""
        Me.credsSourceMAPI.Port = CType(0, Short)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.credsSourceMAPI, New String() {"Account", "Server", "Port", "Password"})
        Me.credsSourceMAPI.RequireDomainAndUserForWebRequest = True
        Me.credsSourceMAPI.Server = "SourceMAPI"
        Me.credsSourceMAPI.ServerControlEnabled = False
        Me.credsSourceMAPI.Size = New System.Drawing.Size(475, 205)
        Me.credsSourceMAPI.TabIndex = 0
        Me.credsSourceMAPI.Username = ""
        '
        'pageCredsSourceOffice365
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.pageCredsSourceOffice365, "")
        Me.pageCredsSourceOffice365.Controls.Add(Me.KryptonLabel5)
        Me.ConfigSettingsManager1.SetKey(Me.pageCredsSourceOffice365, "")
        Me.pageCredsSourceOffice365.Location = New System.Drawing.Point(4, 22)
        Me.pageCredsSourceOffice365.Name = "pageCredsSourceOffice365"
        Me.pageCredsSourceOffice365.Padding = New System.Windows.Forms.Padding(3)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.pageCredsSourceOffice365, Nothing)
        Me.pageCredsSourceOffice365.Size = New System.Drawing.Size(681, 283)
        Me.pageCredsSourceOffice365.TabIndex = 2
        Me.pageCredsSourceOffice365.Text = "Source Office365 Credentials"
        Me.pageCredsSourceOffice365.UseVisualStyleBackColor = True
        '
        'KryptonLabel5
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.KryptonLabel5, "")
        Me.KryptonLabel5.Dock = System.Windows.Forms.DockStyle.Right
        Me.ConfigSettingsManager1.SetKey(Me.KryptonLabel5, "")
        Me.KryptonLabel5.Location = New System.Drawing.Point(648, 3)
        Me.KryptonLabel5.Name = "KryptonLabel5"
        Me.KryptonLabel5.Orientation = ComponentFactory.Krypton.Toolkit.VisualOrientation.Left
        Me.ConfigSettingsManager1.SetPropertyNames(Me.KryptonLabel5, Nothing)
        Me.KryptonLabel5.Size = New System.Drawing.Size(30, 277)
        Me.KryptonLabel5.StateCommon.ShortText.Color1 = System.Drawing.Color.Gray
        Me.KryptonLabel5.StateCommon.ShortText.ColorAlign = ComponentFactory.Krypton.Toolkit.PaletteRectangleAlign.Form
        Me.KryptonLabel5.StateCommon.ShortText.ColorAngle = 0.0!
        Me.KryptonLabel5.StateCommon.ShortText.Font = New System.Drawing.Font("Segoe UI", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonLabel5.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
        Me.KryptonLabel5.TabIndex = 16
        Me.KryptonLabel5.Values.Text = "office 365 credentials"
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
        Appearance28.FontData.Name = "Segoe UI"
        Appearance28.ForeColor = System.Drawing.Color.FromArgb(CType(CType(8, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Appearance28.Image = My.Resources.Resources.expandallicon
        Appearance28.TextHAlignAsString = "Left"
        Appearance28.TextVAlignAsString = "Middle"
        Me.lblpowershell2010.Appearance = Appearance28
        Me.lblpowershell2010.AutoSize = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblpowershell2010, "")
        Me.lblpowershell2010.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.lblpowershell2010, "")
        Me.lblpowershell2010.Location = New System.Drawing.Point(44, 417)
        Me.lblpowershell2010.Name = "lblpowershell2010"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblpowershell2010, Nothing)
        Me.lblpowershell2010.Size = New System.Drawing.Size(245, 20)
        Me.lblpowershell2010.TabIndex = 17
        Me.lblpowershell2010.Text = "Now inspecting Windows PowerShell"
        Me.lblpowershell2010.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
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
        Appearance44.FontData.Name = "Segoe UI"
        Appearance44.ForeColor = System.Drawing.Color.FromArgb(CType(CType(8, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Appearance44.Image = My.Resources.Resources.expandallicon
        Me.lbltargetChecks.Appearance = Appearance44
        Me.lbltargetChecks.AutoSize = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.lbltargetChecks, "")
        Me.lbltargetChecks.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.lbltargetChecks, "")
        Me.lbltargetChecks.Location = New System.Drawing.Point(31, 389)
        Me.lbltargetChecks.Name = "lbltargetChecks"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lbltargetChecks, Nothing)
        Me.lbltargetChecks.Size = New System.Drawing.Size(538, 24)
        Me.lbltargetChecks.TabIndex = 16
        Me.lbltargetChecks.Text = "Please wait, validating domain, Exchange configuration, and credentials"
        Me.lbltargetChecks.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        Me.lbltargetChecks.Visible = False
        '
        'UltraLabel22
        '
        Appearance45.FontData.Name = "Segoe UI"
        Appearance45.ForeColor = System.Drawing.Color.Black
        Appearance45.TextVAlignAsString = "Bottom"
        Me.UltraLabel22.Appearance = Appearance45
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
        Me.UltraLabel22.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        '
        'UltraLabel23
        '
        Appearance41.FontData.Name = "Segoe UI"
        Appearance41.ForeColor = System.Drawing.Color.FromArgb(CType(CType(8, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Appearance41.TextVAlignAsString = "Bottom"
        Me.UltraLabel23.Appearance = Appearance41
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
        Me.UltraLabel23.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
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
        Me.pageCredsTargetLDAP.Controls.Add(Me.lblUseCredPickerTargetLdap)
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
        'lblUseCredPickerTargetLdap
        '
        Me.lblUseCredPickerTargetLdap.AutoSize = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblUseCredPickerTargetLdap, "")
        Me.lblUseCredPickerTargetLdap.ForeColor = System.Drawing.Color.Red
        Me.ConfigSettingsManager1.SetKey(Me.lblUseCredPickerTargetLdap, "")
        Me.lblUseCredPickerTargetLdap.Location = New System.Drawing.Point(304, 255)
        Me.lblUseCredPickerTargetLdap.Name = "lblUseCredPickerTargetLdap"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblUseCredPickerTargetLdap, Nothing)
        Me.lblUseCredPickerTargetLdap.Size = New System.Drawing.Size(359, 13)
        Me.lblUseCredPickerTargetLdap.TabIndex = 19
        Me.lblUseCredPickerTargetLdap.Text = "Use 'Select Credentials' to pick credentials saved by the setup wizard"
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
        Me.credsTargetAD.Location = New System.Drawing.Point(102, 47)
        Me.credsTargetAD.Name = "credsTargetAD"
        Me.credsTargetAD.Password = ""
        Me.credsTargetAD.Port = CType(389, Short)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.credsTargetAD, New String() {"Account", "Server", "Port", "Password"})
        Me.credsTargetAD.RequireDomainAndUserForWebRequest = False
        Me.credsTargetAD.Server = Nothing
        Me.credsTargetAD.ServerControlEnabled = True
        Me.credsTargetAD.Size = New System.Drawing.Size(485, 205)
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
        Me.KryptonLabel2.StateCommon.ShortText.ColorAlign = ComponentFactory.Krypton.Toolkit.PaletteRectangleAlign.Form
        Me.KryptonLabel2.StateCommon.ShortText.ColorAngle = 0.0!
        Me.KryptonLabel2.StateCommon.ShortText.Font = New System.Drawing.Font("Segoe UI", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonLabel2.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
        Me.KryptonLabel2.TabIndex = 13
        Me.KryptonLabel2.Values.Text = "AD / LDAP Credentials"
        '
        'LinkLabel3
        '
        Me.LinkLabel3.AutoSize = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.LinkLabel3, "")
        Me.LinkLabel3.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.LinkLabel3, "")
        Me.LinkLabel3.Location = New System.Drawing.Point(99, 255)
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
        Me.pageCredsTargetMapi.Controls.Add(Me.lblUseCredPickerTargetMapi)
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
        'lblUseCredPickerTargetMapi
        '
        Me.lblUseCredPickerTargetMapi.AutoSize = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblUseCredPickerTargetMapi, "")
        Me.lblUseCredPickerTargetMapi.ForeColor = System.Drawing.Color.Red
        Me.ConfigSettingsManager1.SetKey(Me.lblUseCredPickerTargetMapi, "")
        Me.lblUseCredPickerTargetMapi.Location = New System.Drawing.Point(304, 255)
        Me.lblUseCredPickerTargetMapi.Name = "lblUseCredPickerTargetMapi"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblUseCredPickerTargetMapi, Nothing)
        Me.lblUseCredPickerTargetMapi.Size = New System.Drawing.Size(359, 13)
        Me.lblUseCredPickerTargetMapi.TabIndex = 18
        Me.lblUseCredPickerTargetMapi.Text = "Use 'Select Credentials' to pick credentials saved by the setup wizard"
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
        Me.KryptonLabel3.StateCommon.ShortText.ColorAlign = ComponentFactory.Krypton.Toolkit.PaletteRectangleAlign.Form
        Me.KryptonLabel3.StateCommon.ShortText.ColorAngle = 0.0!
        Me.KryptonLabel3.StateCommon.ShortText.Font = New System.Drawing.Font("Segoe UI", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonLabel3.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
        Me.KryptonLabel3.TabIndex = 14
        Me.KryptonLabel3.Values.Text = "MAPI Credentials"
        '
        'LinkLabel7
        '
        Me.LinkLabel7.AutoSize = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.LinkLabel7, "")
        Me.LinkLabel7.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.LinkLabel7, "")
        Me.LinkLabel7.Location = New System.Drawing.Point(99, 255)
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
        Me.credsTargetMapi.Location = New System.Drawing.Point(102, 47)
        Me.credsTargetMapi.Name = "credsTargetMapi"
        Me.credsTargetMapi.Password = ""
        Me.credsTargetMapi.Port = CType(0, Short)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.credsTargetMapi, New String() {"Account", "Server", "Port", "Password"})
        Me.credsTargetMapi.RequireDomainAndUserForWebRequest = True
        Me.credsTargetMapi.Server = "TargetMAPI"
        Me.credsTargetMapi.ServerControlEnabled = False
        Me.credsTargetMapi.Size = New System.Drawing.Size(475, 205)
        Me.credsTargetMapi.TabIndex = 0
        Me.credsTargetMapi.Username = ""
        '
        'pageCredsTargetOffice365
        '
        Me.pageCredsTargetOffice365.BackColor = System.Drawing.Color.White
        Me.ConfigSettingsManager1.SetControlGroup(Me.pageCredsTargetOffice365, "")
        Me.pageCredsTargetOffice365.Controls.Add(Me.lblUseCredPickerTargetO365)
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
        'lblUseCredPickerTargetO365
        '
        Me.lblUseCredPickerTargetO365.AutoSize = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblUseCredPickerTargetO365, "")
        Me.lblUseCredPickerTargetO365.ForeColor = System.Drawing.Color.Red
        Me.ConfigSettingsManager1.SetKey(Me.lblUseCredPickerTargetO365, "")
        Me.lblUseCredPickerTargetO365.Location = New System.Drawing.Point(304, 255)
        Me.lblUseCredPickerTargetO365.Name = "lblUseCredPickerTargetO365"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblUseCredPickerTargetO365, Nothing)
        Me.lblUseCredPickerTargetO365.Size = New System.Drawing.Size(359, 13)
        Me.lblUseCredPickerTargetO365.TabIndex = 17
        Me.lblUseCredPickerTargetO365.Text = "Use 'Select Credentials' to pick credentials saved by the setup wizard"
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
        Me.UltraPictureBox2.Location = New System.Drawing.Point(405, 198)
        Me.UltraPictureBox2.Name = "UltraPictureBox2"
        Me.UltraPictureBox2.Padding = New System.Drawing.Size(4, 0)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraPictureBox2, Nothing)
        Me.UltraPictureBox2.Size = New System.Drawing.Size(159, 43)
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
        Me.KryptonLabel4.StateCommon.ShortText.ColorAlign = ComponentFactory.Krypton.Toolkit.PaletteRectangleAlign.Form
        Me.KryptonLabel4.StateCommon.ShortText.ColorAngle = 0.0!
        Me.KryptonLabel4.StateCommon.ShortText.Font = New System.Drawing.Font("Segoe UI", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonLabel4.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
        Me.KryptonLabel4.TabIndex = 15
        Me.KryptonLabel4.Values.Text = "Office 365 Credentials"
        '
        'LinkLabel6
        '
        Me.LinkLabel6.AutoSize = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.LinkLabel6, "")
        Me.LinkLabel6.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.LinkLabel6, "")
        Me.LinkLabel6.Location = New System.Drawing.Point(99, 255)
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
        Me.credsTargetOffice365.Size = New System.Drawing.Size(475, 205)
        Me.credsTargetOffice365.TabIndex = 16
        Me.credsTargetOffice365.Username = ""
        '
        'pageCoexistence
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.pageCoexistence, "")
        Me.pageCoexistence.Controls.Add(Me.UltraPictureBox6)
        Me.pageCoexistence.Controls.Add(Me.UltraTab_Coexistence)
        Me.pageCoexistence.Controls.Add(Me.UltraLabel15)
        Me.pageCoexistence.Controls.Add(Me.UltraLabel16)
        Me.ConfigSettingsManager1.SetKey(Me.pageCoexistence, "")
        Me.pageCoexistence.Location = New System.Drawing.Point(-10000, -10000)
        Me.pageCoexistence.Name = "pageCoexistence"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.pageCoexistence, Nothing)
        Me.pageCoexistence.Size = New System.Drawing.Size(712, 519)
        Me.pageCoexistence.Tag = "4"
        '
        'UltraPictureBox6
        '
        Me.UltraPictureBox6.AutoSize = True
        Me.UltraPictureBox6.BorderShadowColor = System.Drawing.Color.Empty
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraPictureBox6, "")
        Me.UltraPictureBox6.Image = CType(resources.GetObject("UltraPictureBox6.Image"), Object)
        Me.ConfigSettingsManager1.SetKey(Me.UltraPictureBox6, "")
        Me.UltraPictureBox6.Location = New System.Drawing.Point(653, 7)
        Me.UltraPictureBox6.Name = "UltraPictureBox6"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraPictureBox6, Nothing)
        Me.UltraPictureBox6.Size = New System.Drawing.Size(48, 48)
        Me.UltraPictureBox6.TabIndex = 1
        '
        'UltraTab_Coexistence
        '
        Appearance50.BackColor = System.Drawing.Color.White
        Me.UltraTab_Coexistence.ActiveTabAppearance = Appearance50
        Appearance51.BackColor = System.Drawing.Color.White
        Appearance51.FontData.Name = "Segoe UI"
        Me.UltraTab_Coexistence.Appearance = Appearance51
        Appearance52.BackColor = System.Drawing.Color.White
        Appearance52.FontData.Name = "Segoe UI"
        Me.UltraTab_Coexistence.ClientAreaAppearance = Appearance52
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraTab_Coexistence, "")
        Me.UltraTab_Coexistence.Controls.Add(Me.UltraTabSharedControlsPage6)
        Me.UltraTab_Coexistence.Controls.Add(Me.UltraTabPageControl21)
        Me.UltraTab_Coexistence.Controls.Add(Me.UltraTabPageControl27)
        Me.ConfigSettingsManager1.SetKey(Me.UltraTab_Coexistence, "")
        Me.UltraTab_Coexistence.Location = New System.Drawing.Point(26, 69)
        Me.UltraTab_Coexistence.Name = "UltraTab_Coexistence"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraTab_Coexistence, Nothing)
        Me.UltraTab_Coexistence.SharedControlsPage = Me.UltraTabSharedControlsPage6
        Me.UltraTab_Coexistence.Size = New System.Drawing.Size(658, 411)
        Me.UltraTab_Coexistence.TabIndex = 3
        Appearance53.BackColor = System.Drawing.Color.White
        UltraTab8.ActiveAppearance = Appearance53
        Appearance54.BackColor = System.Drawing.Color.White
        UltraTab8.ClientAreaAppearance = Appearance54
        UltraTab8.Key = "contacts"
        UltraTab8.TabPage = Me.UltraTabPageControl21
        UltraTab8.Text = "Contact / Custom recipients"
        UltraTab9.Key = "ADC"
        UltraTab9.TabPage = Me.UltraTabPageControl27
        UltraTab9.Text = "Active Directory Connector (ADC)"
        UltraTab9.Visible = False
        Me.UltraTab_Coexistence.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab8, UltraTab9})
        Me.UltraTab_Coexistence.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        Me.UltraTab_Coexistence.UseOsThemes = Infragistics.Win.DefaultableBoolean.[True]
        '
        'UltraTabSharedControlsPage6
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraTabSharedControlsPage6, "")
        Me.ConfigSettingsManager1.SetKey(Me.UltraTabSharedControlsPage6, "")
        Me.UltraTabSharedControlsPage6.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabSharedControlsPage6.Name = "UltraTabSharedControlsPage6"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraTabSharedControlsPage6, Nothing)
        Me.UltraTabSharedControlsPage6.Size = New System.Drawing.Size(654, 385)
        '
        'UltraLabel15
        '
        Appearance55.FontData.Name = "Segoe UI"
        Appearance55.ForeColor = System.Drawing.Color.Black
        Appearance55.TextVAlignAsString = "Bottom"
        Me.UltraLabel15.Appearance = Appearance55
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel15, "")
        Me.UltraLabel15.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraLabel15.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel15, "")
        Me.UltraLabel15.Location = New System.Drawing.Point(0, 36)
        Me.UltraLabel15.Name = "UltraLabel15"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel15, Nothing)
        Me.UltraLabel15.Size = New System.Drawing.Size(712, 16)
        Me.UltraLabel15.TabIndex = 2
        Me.UltraLabel15.Text = "Please specify the coexistence options you would like to use during the migration" &
    "."
        Me.UltraLabel15.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        '
        'UltraLabel16
        '
        Appearance56.FontData.Name = "Segoe UI"
        Appearance56.ForeColor = System.Drawing.Color.FromArgb(CType(CType(8, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Appearance56.TextVAlignAsString = "Bottom"
        Me.UltraLabel16.Appearance = Appearance56
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel16, "")
        Me.UltraLabel16.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraLabel16.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel16, "")
        Me.UltraLabel16.Location = New System.Drawing.Point(0, 0)
        Me.UltraLabel16.Name = "UltraLabel16"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel16, Nothing)
        Me.UltraLabel16.Size = New System.Drawing.Size(712, 36)
        Me.UltraLabel16.TabIndex = 0
        Me.UltraLabel16.Text = "Coexistence Options"
        Me.UltraLabel16.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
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
        Me.pageSourceSelections.Tag = "5"
        '
        'lblSourceSelections
        '
        Appearance47.ForeColor = System.Drawing.Color.Black
        Appearance47.TextVAlignAsString = "Middle"
        Me.lblSourceSelections.Appearance = Appearance47
    End Sub

End Class
