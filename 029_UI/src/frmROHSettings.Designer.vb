<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmROHSettings
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.grpROHSettings = New ComponentFactory.Krypton.Toolkit.KryptonGroup
        Me.lblExchangePrincipalName = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.KryptonLabel5 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.cboROHAuthenticationMode = New ComponentFactory.Krypton.Toolkit.KryptonComboBox
        Me.KryptonLabel4 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.chkHTTPonSlow = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox
        Me.chkUseSSLOnly = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox
        Me.chkHTTPonFast = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox
        Me.chkUseExchangePrincipalName = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox
        Me.lbl1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.btnOK = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.btnCancel = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.KryptonLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.grpSharedAccess = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
        Me.btnPasswordFileConfig = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.optSharedAccess = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton
        Me.optPasswordFile = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton
        Me.txtPassword = New TextWithLabel()
        Me.txtUsername = New TextWithLabel()
        Me.txtPrincipalName = New TextWithLabel()
        Me.txtProxyServer = New TextWithLabel()
        CType(Me.grpROHSettings, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpROHSettings.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpROHSettings.Panel.SuspendLayout()
        Me.grpROHSettings.SuspendLayout()
        CType(Me.cboROHAuthenticationMode, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpSharedAccess, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpSharedAccess.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpSharedAccess.Panel.SuspendLayout()
        Me.grpSharedAccess.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpROHSettings
        '
        Me.grpROHSettings.Location = New System.Drawing.Point(11, 32)
        Me.grpROHSettings.Name = "grpROHSettings"
        '
        'grpROHSettings.Panel
        '
        Me.grpROHSettings.Panel.Controls.Add(Me.txtPrincipalName)
        Me.grpROHSettings.Panel.Controls.Add(Me.txtProxyServer)
        Me.grpROHSettings.Panel.Controls.Add(Me.lblExchangePrincipalName)
        Me.grpROHSettings.Panel.Controls.Add(Me.KryptonLabel5)
        Me.grpROHSettings.Panel.Controls.Add(Me.cboROHAuthenticationMode)
        Me.grpROHSettings.Panel.Controls.Add(Me.KryptonLabel4)
        Me.grpROHSettings.Panel.Controls.Add(Me.chkHTTPonSlow)
        Me.grpROHSettings.Panel.Controls.Add(Me.chkUseSSLOnly)
        Me.grpROHSettings.Panel.Controls.Add(Me.chkHTTPonFast)
        Me.grpROHSettings.Panel.Controls.Add(Me.chkUseExchangePrincipalName)
        Me.grpROHSettings.Size = New System.Drawing.Size(257, 260)
        Me.grpROHSettings.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                        Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                        Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.grpROHSettings.StateCommon.Border.Rounding = 4
        Me.grpROHSettings.TabIndex = 1
        '
        'lblExchangePrincipalName
        '
        Me.lblExchangePrincipalName.Location = New System.Drawing.Point(24, 109)
        Me.lblExchangePrincipalName.Name = "lblExchangePrincipalName"
        Me.lblExchangePrincipalName.Size = New System.Drawing.Size(120, 14)
        Me.lblExchangePrincipalName.TabIndex = 4
        Me.lblExchangePrincipalName.Values.Text = "Exchange Principal Name"
        '
        'KryptonLabel5
        '
        Me.KryptonLabel5.Location = New System.Drawing.Point(11, 11)
        Me.KryptonLabel5.Name = "KryptonLabel5"
        Me.KryptonLabel5.Size = New System.Drawing.Size(110, 14)
        Me.KryptonLabel5.TabIndex = 0
        Me.KryptonLabel5.Values.Text = "Exchange Proxy Server"
        '
        'cboROHAuthenticationMode
        '
        Me.cboROHAuthenticationMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboROHAuthenticationMode.DropDownWidth = 121
        Me.cboROHAuthenticationMode.Items.AddRange(New Object() {"Basic", "NTLM"})
        Me.cboROHAuthenticationMode.Location = New System.Drawing.Point(106, 222)
        Me.cboROHAuthenticationMode.Name = "cboROHAuthenticationMode"
        Me.cboROHAuthenticationMode.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2007Blue
        Me.cboROHAuthenticationMode.Size = New System.Drawing.Size(124, 21)
        Me.cboROHAuthenticationMode.TabIndex = 9
        Me.cboROHAuthenticationMode.Text = "NTLM"
        '
        'KryptonLabel4
        '
        Me.KryptonLabel4.Location = New System.Drawing.Point(6, 225)
        Me.KryptonLabel4.Name = "KryptonLabel4"
        Me.KryptonLabel4.Size = New System.Drawing.Size(97, 14)
        Me.KryptonLabel4.TabIndex = 8
        Me.KryptonLabel4.Values.Text = "Authentication Mode"
        '
        'chkHTTPonSlow
        '
        Me.chkHTTPonSlow.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.chkHTTPonSlow.Location = New System.Drawing.Point(12, 197)
        Me.chkHTTPonSlow.Name = "chkHTTPonSlow"
        Me.chkHTTPonSlow.Size = New System.Drawing.Size(189, 14)
        Me.chkHTTPonSlow.TabIndex = 7
        Me.chkHTTPonSlow.Text = "Connect HTTP First On Slow Networks"
        Me.chkHTTPonSlow.Values.Text = "Connect HTTP First On Slow Networks"
        '
        'chkUseSSLOnly
        '
        Me.chkUseSSLOnly.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.chkUseSSLOnly.Location = New System.Drawing.Point(12, 69)
        Me.chkUseSSLOnly.Name = "chkUseSSLOnly"
        Me.chkUseSSLOnly.Size = New System.Drawing.Size(83, 14)
        Me.chkUseSSLOnly.TabIndex = 2
        Me.chkUseSSLOnly.Text = "Use SSL Only"
        Me.chkUseSSLOnly.Values.Text = "Use SSL Only"
        '
        'chkHTTPonFast
        '
        Me.chkHTTPonFast.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.chkHTTPonFast.Location = New System.Drawing.Point(12, 177)
        Me.chkHTTPonFast.Name = "chkHTTPonFast"
        Me.chkHTTPonFast.Size = New System.Drawing.Size(187, 14)
        Me.chkHTTPonFast.TabIndex = 6
        Me.chkHTTPonFast.Text = "Connect HTTP First On Fast Networks"
        Me.chkHTTPonFast.Values.Text = "Connect HTTP First On Fast Networks"
        '
        'chkUseExchangePrincipalName
        '
        Me.chkUseExchangePrincipalName.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.chkUseExchangePrincipalName.Location = New System.Drawing.Point(12, 89)
        Me.chkUseExchangePrincipalName.Name = "chkUseExchangePrincipalName"
        Me.chkUseExchangePrincipalName.Size = New System.Drawing.Size(153, 14)
        Me.chkUseExchangePrincipalName.TabIndex = 3
        Me.chkUseExchangePrincipalName.Text = "Use Exchange Principal Name"
        Me.chkUseExchangePrincipalName.Values.Text = "Use Exchange Principal Name"
        '
        'lbl1
        '
        Me.lbl1.Location = New System.Drawing.Point(11, 12)
        Me.lbl1.Name = "lbl1"
        Me.lbl1.Size = New System.Drawing.Size(204, 14)
        Me.lbl1.TabIndex = 0
        Me.lbl1.Values.Text = "Enter the details for ROH access to exchange"
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Enabled = False
        Me.btnOK.Location = New System.Drawing.Point(460, 303)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(90, 25)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Values.Text = "&OK"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(364, 303)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(90, 25)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Values.Text = "&Cancel"
        '
        'KryptonLabel2
        '
        Me.KryptonLabel2.Location = New System.Drawing.Point(16, 68)
        Me.KryptonLabel2.Name = "KryptonLabel2"
        Me.KryptonLabel2.Size = New System.Drawing.Size(52, 14)
        Me.KryptonLabel2.TabIndex = 2
        Me.KryptonLabel2.Values.Text = "Password"
        '
        'KryptonLabel1
        '
        Me.KryptonLabel1.Location = New System.Drawing.Point(16, 11)
        Me.KryptonLabel1.Name = "KryptonLabel1"
        Me.KryptonLabel1.Size = New System.Drawing.Size(206, 14)
        Me.KryptonLabel1.TabIndex = 0
        Me.KryptonLabel1.Values.Text = "DOMAIN\username used to access mailboxes"
        '
        'grpSharedAccess
        '
        Me.grpSharedAccess.Enabled = False
        Me.grpSharedAccess.HeaderVisibleSecondary = False
        Me.grpSharedAccess.Location = New System.Drawing.Point(292, 67)
        Me.grpSharedAccess.MinimumSize = New System.Drawing.Size(257, 0)
        Me.grpSharedAccess.Name = "grpSharedAccess"
        '
        'grpSharedAccess.Panel
        '
        Me.grpSharedAccess.Panel.Controls.Add(Me.txtPassword)
        Me.grpSharedAccess.Panel.Controls.Add(Me.KryptonLabel1)
        Me.grpSharedAccess.Panel.Controls.Add(Me.txtUsername)
        Me.grpSharedAccess.Panel.Controls.Add(Me.KryptonLabel2)
        Me.grpSharedAccess.Size = New System.Drawing.Size(257, 150)
        Me.grpSharedAccess.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                        Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                        Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.grpSharedAccess.StateCommon.Border.Rounding = 4
        Me.grpSharedAccess.StateCommon.OverlayHeaders = ComponentFactory.Krypton.Toolkit.InheritBool.[False]
        Me.grpSharedAccess.TabIndex = 5
        Me.grpSharedAccess.ValuesPrimary.Heading = "Shared Access Credentials"
        Me.grpSharedAccess.ValuesPrimary.Image = My.Resources.Resources.secury______16_x_16_x_32
        '
        'btnPasswordFileConfig
        '
        Me.btnPasswordFileConfig.Enabled = False
        Me.btnPasswordFileConfig.Location = New System.Drawing.Point(292, 265)
        Me.btnPasswordFileConfig.Name = "btnPasswordFileConfig"
        Me.btnPasswordFileConfig.Size = New System.Drawing.Size(257, 27)
        Me.btnPasswordFileConfig.StateCommon.Content.LongText.Color1 = System.Drawing.Color.Maroon
        Me.btnPasswordFileConfig.TabIndex = 7
        Me.btnPasswordFileConfig.Values.ExtraText = "currently unconfigured"
        Me.btnPasswordFileConfig.Values.Text = "Configure password file..."
        '
        'optSharedAccess
        '
        Me.optSharedAccess.AutoSize = False
        Me.optSharedAccess.Enabled = False
        Me.optSharedAccess.Location = New System.Drawing.Point(274, 32)
        Me.optSharedAccess.Name = "optSharedAccess"
        Me.optSharedAccess.Size = New System.Drawing.Size(276, 29)
        Me.optSharedAccess.TabIndex = 8
        Me.optSharedAccess.Values.Text = "Access to mailboxes will be performed using a single " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "account with shared access (recommeded)."
        '
        'optPasswordFile
        '
        Me.optPasswordFile.AutoSize = False
        Me.optPasswordFile.Enabled = False
        Me.optPasswordFile.Location = New System.Drawing.Point(274, 223)
        Me.optPasswordFile.Name = "optPasswordFile"
        Me.optPasswordFile.Size = New System.Drawing.Size(257, 36)
        Me.optPasswordFile.TabIndex = 8
        Me.optPasswordFile.Values.Text = "Access to mailboxes will be performed using a" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "password file - each mailbox will be accessed" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "as t" & _
            "he user."
        '
        'txtPassword
        '
        Me.txtPassword.BackColor = System.Drawing.Color.Transparent
        Me.txtPassword.CaptionFixedWidth = True
        Me.txtPassword.CaptionWidth = 0
        Me.txtPassword.IgnoreOnValidation = False
        Me.txtPassword.IsPasswordTextbox = True
        Me.txtPassword.Label = ""
        Me.txtPassword.Location = New System.Drawing.Point(27, 88)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.ReadOnly = False
        Me.txtPassword.Size = New System.Drawing.Size(209, 29)
        Me.txtPassword.TabIndex = 3
        '
        'txtUsername
        '
        Me.txtUsername.BackColor = System.Drawing.Color.Transparent
        Me.txtUsername.CaptionFixedWidth = True
        Me.txtUsername.CaptionWidth = 0
        Me.txtUsername.IgnoreOnValidation = False
        Me.txtUsername.IsPasswordTextbox = False
        Me.txtUsername.Label = ""
        Me.txtUsername.Location = New System.Drawing.Point(27, 31)
        Me.txtUsername.Name = "txtUsername"
        Me.txtUsername.ReadOnly = False
        Me.txtUsername.Size = New System.Drawing.Size(209, 29)
        Me.txtUsername.TabIndex = 1
        '
        'txtPrincipalName
        '
        Me.txtPrincipalName.BackColor = System.Drawing.Color.Transparent
        Me.txtPrincipalName.CaptionFixedWidth = True
        Me.txtPrincipalName.CaptionWidth = 0
        Me.txtPrincipalName.Enabled = False
        Me.txtPrincipalName.IgnoreOnValidation = False
        Me.txtPrincipalName.IsPasswordTextbox = False
        Me.txtPrincipalName.Label = ""
        Me.txtPrincipalName.Location = New System.Drawing.Point(24, 129)
        Me.txtPrincipalName.Name = "txtPrincipalName"
        Me.txtPrincipalName.ReadOnly = False
        Me.txtPrincipalName.Size = New System.Drawing.Size(209, 29)
        Me.txtPrincipalName.TabIndex = 5
        '
        'txtProxyServer
        '
        Me.txtProxyServer.BackColor = System.Drawing.Color.Transparent
        Me.txtProxyServer.CaptionFixedWidth = True
        Me.txtProxyServer.CaptionWidth = 0
        Me.txtProxyServer.IgnoreOnValidation = False
        Me.txtProxyServer.IsPasswordTextbox = False
        Me.txtProxyServer.Label = ""
        Me.txtProxyServer.Location = New System.Drawing.Point(21, 28)
        Me.txtProxyServer.Name = "txtProxyServer"
        Me.txtProxyServer.ReadOnly = False
        Me.txtProxyServer.Size = New System.Drawing.Size(209, 29)
        Me.txtProxyServer.TabIndex = 1
        '
        'frmROHSettings
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(560, 338)
        Me.ControlBox = False
        Me.Controls.Add(Me.grpSharedAccess)
        Me.Controls.Add(Me.optPasswordFile)
        Me.Controls.Add(Me.optSharedAccess)
        Me.Controls.Add(Me.btnPasswordFileConfig)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lbl1)
        Me.Controls.Add(Me.grpROHSettings)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmROHSettings"
        Me.Text = "RPC-over-https Settings"
        CType(Me.grpROHSettings.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpROHSettings.Panel.ResumeLayout(False)
        Me.grpROHSettings.Panel.PerformLayout()
        CType(Me.grpROHSettings, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpROHSettings.ResumeLayout(False)
        CType(Me.cboROHAuthenticationMode, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpSharedAccess.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpSharedAccess.Panel.ResumeLayout(False)
        Me.grpSharedAccess.Panel.PerformLayout()
        CType(Me.grpSharedAccess, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpSharedAccess.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grpROHSettings As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Friend WithEvents txtPrincipalName As TextWithLabel
    Friend WithEvents txtProxyServer As TextWithLabel
    Friend WithEvents lblExchangePrincipalName As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents KryptonLabel5 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents cboROHAuthenticationMode As ComponentFactory.Krypton.Toolkit.KryptonComboBox
    Friend WithEvents KryptonLabel4 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents chkHTTPonSlow As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents chkUseSSLOnly As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents chkHTTPonFast As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents chkUseExchangePrincipalName As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents lbl1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents btnOK As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents btnCancel As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents btnTestSettings As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents txtPassword As TextWithLabel
    Friend WithEvents txtUsername As TextWithLabel
    Friend WithEvents KryptonLabel2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents grpSharedAccess As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Friend WithEvents btnPasswordFileConfig As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents optSharedAccess As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
    Friend WithEvents optPasswordFile As ComponentFactory.Krypton.Toolkit.KryptonRadioButton

End Class
