' FormMigrationLight layout: the source credential tabs (LDAP, MAPI, Office 365), taken from FormMigration's designer; InitializeComponentPart9 continues the Office 365 tab.
Partial Class FormMigrationLight

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart8()
        Dim Appearance43 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        '
        'lblTabDescription_SourceServer
        '
        Me.lblTabDescription_SourceServer.Text = "Mailbox migrations require access via LDAP and MAPI.  Please enter credentials fo" &
    "r both below."
        Me.lblTabDescription_SourceServer.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        Appearance43.FontData.Name = "Segoe UI"
        Appearance43.ForeColor = System.Drawing.Color.FromArgb(CType(CType(8, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Appearance43.TextVAlignAsString = "Bottom"
        '
        'lblTabCaption_SourceServer
        '
        Me.lblTabCaption_SourceServer.Appearance = Appearance43
        Me.lblTabCaption_SourceServer.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblTabCaption_SourceServer.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.lblTabCaption_SourceServer.Location = New System.Drawing.Point(0, 0)
        Me.lblTabCaption_SourceServer.Name = "lblTabCaption_SourceServer"
        Me.lblTabCaption_SourceServer.Size = New System.Drawing.Size(712, 36)
        Me.lblTabCaption_SourceServer.TabIndex = 0
        Me.lblTabCaption_SourceServer.Text = "Source environment access and credentials"
        Me.lblTabCaption_SourceServer.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        Me.pageCredsSourceLDAP.Controls.Add(Me.credsSourceAD)
        Me.pageCredsSourceLDAP.Controls.Add(Me.lblActiveDirectoryCredentials)
        Me.pageCredsSourceLDAP.Controls.Add(Me.LinkLabel2)
        Me.pageCredsSourceMapi.Controls.Add(Me.KryptonLabel1)
        Me.pageCredsSourceMapi.Controls.Add(Me.LinkLabel5)
        Me.pageCredsSourceMapi.Controls.Add(Me.credsSourceMAPI)
        '
        'tabsSourceCreds
        '
        Me.tabsSourceCreds.Location = New System.Drawing.Point(11, 70)
        Me.tabsSourceCreds.Name = "tabsSourceCreds"
        Me.tabsSourceCreds.SelectedIndex = 0
        Me.tabsSourceCreds.Size = New System.Drawing.Size(689, 309)
        Me.tabsSourceCreds.TabIndex = 14
        '
        'pageCredsSourceLDAP
        '
        Me.pageCredsSourceLDAP.BackColor = System.Drawing.Color.White
        Me.pageCredsSourceLDAP.Location = New System.Drawing.Point(4, 22)
        Me.pageCredsSourceLDAP.Name = "pageCredsSourceLDAP"
        Me.pageCredsSourceLDAP.Padding = New System.Windows.Forms.Padding(3)
        Me.pageCredsSourceLDAP.Size = New System.Drawing.Size(681, 283)
        Me.pageCredsSourceLDAP.TabIndex = 0
        Me.pageCredsSourceLDAP.Text = "Source LDAP Credentials"
        '
        'credsSourceAD
        '
        Me.credsSourceAD.Account = ""
        Me.credsSourceAD.AccountNullText = "   enter DOM\user or user@domain.com"
        Me.credsSourceAD.AlternateServerNameLabel = "Server"
        Me.credsSourceAD.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.credsSourceAD.CenterControls = True
        Me.credsSourceAD.CredentialUseText = "Domain Admins"
        Me.credsSourceAD.DefaultPort = CType(389, Short)
        Me.credsSourceAD.Domain = ""
        Me.credsSourceAD.Font = New System.Drawing.Font("Segoe UI Light", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.credsSourceAD.HeaderCaption = "Source LDAP Credentials"
        Me.credsSourceAD.HideSaveCredentialsButton = False
        Me.credsSourceAD.HideSelectCredentialButton = False
        Me.credsSourceAD.HideWebRequestOption = False
        Me.credsSourceAD.Location = New System.Drawing.Point(102, 47)
        Me.credsSourceAD.Name = "credsSourceAD"
        Me.credsSourceAD.Password = ""
        Me.credsSourceAD.Port = CType(389, Short)
        Me.credsSourceAD.RequireDomainAndUserForWebRequest = False
        Me.credsSourceAD.Server = Nothing
        Me.credsSourceAD.ServerControlEnabled = True
        Me.credsSourceAD.Size = New System.Drawing.Size(475, 205)
        Me.credsSourceAD.TabIndex = 12
        Me.credsSourceAD.Username = ""
        '
        'lblActiveDirectoryCredentials
        '
        Me.lblActiveDirectoryCredentials.Dock = System.Windows.Forms.DockStyle.Right
        Me.lblActiveDirectoryCredentials.Location = New System.Drawing.Point(648, 3)
        Me.lblActiveDirectoryCredentials.Name = "lblActiveDirectoryCredentials"
        Me.lblActiveDirectoryCredentials.Orientation = ComponentFactory.Krypton.Toolkit.VisualOrientation.Left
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
        Me.LinkLabel2.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabel2.Location = New System.Drawing.Point(99, 255)
        Me.LinkLabel2.Name = "LinkLabel2"
        Me.LinkLabel2.Size = New System.Drawing.Size(203, 13)
        Me.LinkLabel2.TabIndex = 11
        Me.LinkLabel2.TabStop = True
        Me.LinkLabel2.Text = "Learn more about Credential Manager"
        '
        'pageCredsSourceMapi
        '
        Me.pageCredsSourceMapi.BackColor = System.Drawing.Color.White
        Me.pageCredsSourceMapi.Location = New System.Drawing.Point(4, 22)
        Me.pageCredsSourceMapi.Name = "pageCredsSourceMapi"
        Me.pageCredsSourceMapi.Padding = New System.Windows.Forms.Padding(3)
        Me.pageCredsSourceMapi.Size = New System.Drawing.Size(681, 283)
        Me.pageCredsSourceMapi.TabIndex = 1
        Me.pageCredsSourceMapi.Text = "Source MAPI Credentials"
        '
        'KryptonLabel1
        '
        Me.KryptonLabel1.Dock = System.Windows.Forms.DockStyle.Right
        Me.KryptonLabel1.Location = New System.Drawing.Point(648, 3)
        Me.KryptonLabel1.Name = "KryptonLabel1"
        Me.KryptonLabel1.Orientation = ComponentFactory.Krypton.Toolkit.VisualOrientation.Left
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
        Me.LinkLabel5.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabel5.Location = New System.Drawing.Point(99, 255)
        Me.LinkLabel5.Name = "LinkLabel5"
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
        Me.credsSourceMAPI.CredentialUseText = "Exchange Database"
        Me.credsSourceMAPI.DefaultPort = CType(0, Short)
        Me.credsSourceMAPI.Domain = ""
        Me.credsSourceMAPI.Font = New System.Drawing.Font("Segoe UI Light", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.credsSourceMAPI.HeaderCaption = "Source MAPI Credentials"
        Me.credsSourceMAPI.HideSaveCredentialsButton = False
        Me.credsSourceMAPI.HideSelectCredentialButton = False
        Me.credsSourceMAPI.HideWebRequestOption = False
        Me.credsSourceMAPI.Location = New System.Drawing.Point(102, 47)
        Me.credsSourceMAPI.Name = "credsSourceMAPI"
        Me.credsSourceMAPI.Password = ""
        Me.credsSourceMAPI.Port = CType(0, Short)
        Me.credsSourceMAPI.RequireDomainAndUserForWebRequest = True
        Me.credsSourceMAPI.Server = "SourceMAPI"
        Me.credsSourceMAPI.ServerControlEnabled = False
        Me.credsSourceMAPI.Size = New System.Drawing.Size(475, 205)
        Me.credsSourceMAPI.TabIndex = 0
        Me.credsSourceMAPI.Username = ""
        Me.pageSourceEnvironment.Controls.Add(Me.lblTabDescription_SourceServer)
        Me.pageSourceEnvironment.Controls.Add(Me.lblTabCaption_SourceServer)
        '
        'pageCredsSourceOffice365
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.pageCredsSourceOffice365, "")
        Me.pageCredsSourceOffice365.Controls.Add(Me.LinkLabel1)
        Me.pageCredsSourceOffice365.Controls.Add(Me.lnkSourceHelpSignIn)
        Me.pageCredsSourceOffice365.Controls.Add(Me.UltraPictureBox4)
        Me.pageCredsSourceOffice365.Controls.Add(Me.KryptonLabel5)
        Me.pageCredsSourceOffice365.Controls.Add(Me.credsSourceOffice365)
        Me.ConfigSettingsManager1.SetKey(Me.pageCredsSourceOffice365, "")
        Me.pageCredsSourceOffice365.Location = New System.Drawing.Point(4, 22)
        Me.pageCredsSourceOffice365.Name = "pageCredsSourceOffice365"
        Me.pageCredsSourceOffice365.Padding = New System.Windows.Forms.Padding(3)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.pageCredsSourceOffice365, Nothing)
    End Sub

End Class
