<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance22 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance15 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance12 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance10 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance20 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance14 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance19 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance23 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance16 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance17 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance18 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance21 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance24 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance25 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance26 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance27 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance28 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.grpMain = New Infragistics.Win.Misc.UltraGroupBox
        Me.optO365WithDirSync = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton
        Me.pnlO365WithSync = New ComponentFactory.Krypton.Toolkit.KryptonPanel
        Me.txtO365SyncOnPremPass = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.txtO365SyncOnPremDomain = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.txtO365SyncOnPremUser = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.txtO365SyncOnPremDC = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.UltraLabel10 = New Infragistics.Win.Misc.UltraLabel
        Me.UltraLabel11 = New Infragistics.Win.Misc.UltraLabel
        Me.UltraLabel12 = New Infragistics.Win.Misc.UltraLabel
        Me.UltraLabel13 = New Infragistics.Win.Misc.UltraLabel
        Me.txtO365SyncGlobalAdminPass = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.txtO365SyncGlobalAdmin = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.UltraLabel8 = New Infragistics.Win.Misc.UltraLabel
        Me.UltraLabel9 = New Infragistics.Win.Misc.UltraLabel
        Me.optOffice365Migration = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton
        Me.optOnPremisesMigration = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton
        Me.pnlOffice365 = New ComponentFactory.Krypton.Toolkit.KryptonPanel
        Me.txtOffice365Password = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.txtOffice365User = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.UltraLabel6 = New Infragistics.Win.Misc.UltraLabel
        Me.UltraLabel7 = New Infragistics.Win.Misc.UltraLabel
        Me.pnlLDAP = New ComponentFactory.Krypton.Toolkit.KryptonPanel
        Me.txtPassword = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.txtDomainName = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.txtUsername = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.txtRootDN = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.txtDomainController = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.UltraLabel5 = New Infragistics.Win.Misc.UltraLabel
        Me.UltraLabel4 = New Infragistics.Win.Misc.UltraLabel
        Me.UltraLabel3 = New Infragistics.Win.Misc.UltraLabel
        Me.UltraLabel2 = New Infragistics.Win.Misc.UltraLabel
        Me.UltraLabel1 = New Infragistics.Win.Misc.UltraLabel
        Me.btnStart = New Infragistics.Win.Misc.UltraButton
        Me.btnCancel = New Infragistics.Win.Misc.UltraButton
        Me.btnSaveInfo = New Infragistics.Win.Misc.UltraButton
        Me.SFD = New System.Windows.Forms.SaveFileDialog
        Me.btnLoadInfoPackage = New Infragistics.Win.Misc.UltraButton
        Me.OFD = New System.Windows.Forms.OpenFileDialog
        CType(Me.grpMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpMain.SuspendLayout()
        CType(Me.pnlO365WithSync, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlO365WithSync.SuspendLayout()
        CType(Me.txtO365SyncOnPremPass, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtO365SyncOnPremDomain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtO365SyncOnPremUser, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtO365SyncOnPremDC, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtO365SyncGlobalAdminPass, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtO365SyncGlobalAdmin, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlOffice365, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlOffice365.SuspendLayout()
        CType(Me.txtOffice365Password, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtOffice365User, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlLDAP, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlLDAP.SuspendLayout()
        CType(Me.txtPassword, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDomainName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtUsername, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtRootDN, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDomainController, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpMain
        '
        Appearance1.BackColor = System.Drawing.Color.LightSteelBlue
        Appearance1.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.grpMain.ContentAreaAppearance = Appearance1
        Me.grpMain.Controls.Add(Me.optO365WithDirSync)
        Me.grpMain.Controls.Add(Me.pnlO365WithSync)
        Me.grpMain.Controls.Add(Me.optOffice365Migration)
        Me.grpMain.Controls.Add(Me.optOnPremisesMigration)
        Me.grpMain.Controls.Add(Me.pnlOffice365)
        Me.grpMain.Controls.Add(Me.pnlLDAP)
        Me.grpMain.Dock = System.Windows.Forms.DockStyle.Fill
        Appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.RadialPath
        Appearance2.FontData.BoldAsString = "True"
        Appearance2.ForeColor = System.Drawing.Color.MidnightBlue
        Me.grpMain.HeaderAppearance = Appearance2
        Me.grpMain.Location = New System.Drawing.Point(8, 8)
        Me.grpMain.Name = "grpMain"
        Me.grpMain.Size = New System.Drawing.Size(521, 204)
        Me.grpMain.TabIndex = 0
        Me.grpMain.Text = "Configure Delegate Resolver"
        Me.grpMain.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2007
        '
        'optO365WithDirSync
        '
        Me.optO365WithDirSync.Location = New System.Drawing.Point(308, 28)
        Me.optO365WithDirSync.Name = "optO365WithDirSync"
        Me.optO365WithDirSync.Size = New System.Drawing.Size(167, 20)
        Me.optO365WithDirSync.TabIndex = 10
        Me.optO365WithDirSync.Values.Text = "Office365 with MS DirSync"
        '
        'pnlO365WithSync
        '
        Me.pnlO365WithSync.Controls.Add(Me.txtO365SyncOnPremPass)
        Me.pnlO365WithSync.Controls.Add(Me.txtO365SyncOnPremDomain)
        Me.pnlO365WithSync.Controls.Add(Me.txtO365SyncOnPremUser)
        Me.pnlO365WithSync.Controls.Add(Me.txtO365SyncOnPremDC)
        Me.pnlO365WithSync.Controls.Add(Me.UltraLabel10)
        Me.pnlO365WithSync.Controls.Add(Me.UltraLabel11)
        Me.pnlO365WithSync.Controls.Add(Me.UltraLabel12)
        Me.pnlO365WithSync.Controls.Add(Me.UltraLabel13)
        Me.pnlO365WithSync.Controls.Add(Me.txtO365SyncGlobalAdminPass)
        Me.pnlO365WithSync.Controls.Add(Me.txtO365SyncGlobalAdmin)
        Me.pnlO365WithSync.Controls.Add(Me.UltraLabel8)
        Me.pnlO365WithSync.Controls.Add(Me.UltraLabel9)
        Me.pnlO365WithSync.Location = New System.Drawing.Point(11, 49)
        Me.pnlO365WithSync.Name = "pnlO365WithSync"
        Me.pnlO365WithSync.Size = New System.Drawing.Size(499, 152)
        Me.pnlO365WithSync.StateCommon.Color1 = System.Drawing.Color.Transparent
        Me.pnlO365WithSync.TabIndex = 9
        '
        'txtO365SyncOnPremPass
        '
        Me.txtO365SyncOnPremPass.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtO365SyncOnPremPass.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.txtO365SyncOnPremPass.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.StandardInsetBorder
        Me.txtO365SyncOnPremPass.Location = New System.Drawing.Point(134, 125)
        Me.txtO365SyncOnPremPass.Name = "txtO365SyncOnPremPass"
        Me.txtO365SyncOnPremPass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtO365SyncOnPremPass.Size = New System.Drawing.Size(354, 19)
        Me.txtO365SyncOnPremPass.TabIndex = 13
        '
        'txtO365SyncOnPremDomain
        '
        Me.txtO365SyncOnPremDomain.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtO365SyncOnPremDomain.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.txtO365SyncOnPremDomain.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.StandardInsetBorder
        Me.txtO365SyncOnPremDomain.Location = New System.Drawing.Point(335, 96)
        Me.txtO365SyncOnPremDomain.Name = "txtO365SyncOnPremDomain"
        Me.txtO365SyncOnPremDomain.NullText = "Netbios Domain Name"
        Appearance22.ForeColor = System.Drawing.Color.Silver
        Me.txtO365SyncOnPremDomain.NullTextAppearance = Appearance22
        Me.txtO365SyncOnPremDomain.Size = New System.Drawing.Size(150, 19)
        Me.txtO365SyncOnPremDomain.TabIndex = 12
        '
        'txtO365SyncOnPremUser
        '
        Me.txtO365SyncOnPremUser.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtO365SyncOnPremUser.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.txtO365SyncOnPremUser.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.StandardInsetBorder
        Me.txtO365SyncOnPremUser.Location = New System.Drawing.Point(102, 96)
        Me.txtO365SyncOnPremUser.Name = "txtO365SyncOnPremUser"
        Me.txtO365SyncOnPremUser.NullText = "On-premises admin"
        Appearance15.ForeColor = System.Drawing.Color.Silver
        Me.txtO365SyncOnPremUser.NullTextAppearance = Appearance15
        Me.txtO365SyncOnPremUser.Size = New System.Drawing.Size(132, 19)
        Me.txtO365SyncOnPremUser.TabIndex = 11
        '
        'txtO365SyncOnPremDC
        '
        Me.txtO365SyncOnPremDC.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtO365SyncOnPremDC.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.txtO365SyncOnPremDC.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.StandardInsetBorder
        Me.txtO365SyncOnPremDC.Location = New System.Drawing.Point(208, 66)
        Me.txtO365SyncOnPremDC.Name = "txtO365SyncOnPremDC"
        Me.txtO365SyncOnPremDC.NullText = "Example: yourDC01.domain.com"
        Appearance9.ForeColor = System.Drawing.Color.Silver
        Me.txtO365SyncOnPremDC.NullTextAppearance = Appearance9
        Me.txtO365SyncOnPremDC.Size = New System.Drawing.Size(280, 19)
        Me.txtO365SyncOnPremDC.TabIndex = 10
        '
        'UltraLabel10
        '
        Me.UltraLabel10.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance8.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance8.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance8.BackGradientStyle = Infragistics.Win.GradientStyle.RadialPath
        Appearance8.TextVAlignAsString = "Middle"
        Me.UltraLabel10.Appearance = Appearance8
        Me.UltraLabel10.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.Solid
        Me.UltraLabel10.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.UltraLabel10.Location = New System.Drawing.Point(9, 123)
        Me.UltraLabel10.Name = "UltraLabel10"
        Me.UltraLabel10.Size = New System.Drawing.Size(481, 24)
        Me.UltraLabel10.TabIndex = 6
        Me.UltraLabel10.Text = "Password"
        '
        'UltraLabel11
        '
        Me.UltraLabel11.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance12.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance12.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance12.BackGradientStyle = Infragistics.Win.GradientStyle.RadialPath
        Appearance12.TextVAlignAsString = "Middle"
        Me.UltraLabel11.Appearance = Appearance12
        Me.UltraLabel11.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.Solid
        Me.UltraLabel11.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.UltraLabel11.Location = New System.Drawing.Point(242, 94)
        Me.UltraLabel11.Name = "UltraLabel11"
        Me.UltraLabel11.Size = New System.Drawing.Size(245, 24)
        Me.UltraLabel11.TabIndex = 7
        Me.UltraLabel11.Text = "Domain (DC)"
        '
        'UltraLabel12
        '
        Me.UltraLabel12.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance10.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance10.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance10.BackGradientStyle = Infragistics.Win.GradientStyle.RadialPath
        Appearance10.TextVAlignAsString = "Middle"
        Me.UltraLabel12.Appearance = Appearance10
        Me.UltraLabel12.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.Solid
        Me.UltraLabel12.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.UltraLabel12.Location = New System.Drawing.Point(9, 94)
        Me.UltraLabel12.Name = "UltraLabel12"
        Me.UltraLabel12.Size = New System.Drawing.Size(227, 24)
        Me.UltraLabel12.TabIndex = 8
        Me.UltraLabel12.Text = "Username"
        '
        'UltraLabel13
        '
        Me.UltraLabel13.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance11.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance11.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance11.BackGradientStyle = Infragistics.Win.GradientStyle.RadialPath
        Appearance11.TextVAlignAsString = "Middle"
        Me.UltraLabel13.Appearance = Appearance11
        Me.UltraLabel13.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.Solid
        Me.UltraLabel13.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.UltraLabel13.Location = New System.Drawing.Point(9, 64)
        Me.UltraLabel13.Name = "UltraLabel13"
        Me.UltraLabel13.Size = New System.Drawing.Size(481, 24)
        Me.UltraLabel13.TabIndex = 9
        Me.UltraLabel13.Text = "On-premises Domain Controller (DC)"
        '
        'txtO365SyncGlobalAdminPass
        '
        Me.txtO365SyncGlobalAdminPass.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtO365SyncGlobalAdminPass.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.txtO365SyncGlobalAdminPass.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.StandardInsetBorder
        Me.txtO365SyncGlobalAdminPass.Location = New System.Drawing.Point(134, 38)
        Me.txtO365SyncGlobalAdminPass.Name = "txtO365SyncGlobalAdminPass"
        Appearance20.ForeColor = System.Drawing.Color.Silver
        Me.txtO365SyncGlobalAdminPass.NullTextAppearance = Appearance20
        Me.txtO365SyncGlobalAdminPass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(8226)
        Me.txtO365SyncGlobalAdminPass.Size = New System.Drawing.Size(354, 19)
        Me.txtO365SyncGlobalAdminPass.TabIndex = 5
        '
        'txtO365SyncGlobalAdmin
        '
        Me.txtO365SyncGlobalAdmin.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtO365SyncGlobalAdmin.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.txtO365SyncGlobalAdmin.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.StandardInsetBorder
        Me.txtO365SyncGlobalAdmin.Location = New System.Drawing.Point(134, 10)
        Me.txtO365SyncGlobalAdmin.Name = "txtO365SyncGlobalAdmin"
        Me.txtO365SyncGlobalAdmin.NullText = "Example: global-admin-account@yourtenant.com"
        Appearance13.ForeColor = System.Drawing.Color.Silver
        Me.txtO365SyncGlobalAdmin.NullTextAppearance = Appearance13
        Me.txtO365SyncGlobalAdmin.Size = New System.Drawing.Size(354, 19)
        Me.txtO365SyncGlobalAdmin.TabIndex = 4
        '
        'UltraLabel8
        '
        Me.UltraLabel8.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance14.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance14.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance14.BackGradientStyle = Infragistics.Win.GradientStyle.RadialPath
        Appearance14.TextVAlignAsString = "Middle"
        Me.UltraLabel8.Appearance = Appearance14
        Me.UltraLabel8.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.Solid
        Me.UltraLabel8.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.UltraLabel8.Location = New System.Drawing.Point(9, 36)
        Me.UltraLabel8.Name = "UltraLabel8"
        Me.UltraLabel8.Size = New System.Drawing.Size(481, 24)
        Me.UltraLabel8.TabIndex = 2
        Me.UltraLabel8.Text = "Office365 Password"
        '
        'UltraLabel9
        '
        Me.UltraLabel9.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance19.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance19.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance19.BackGradientStyle = Infragistics.Win.GradientStyle.RadialPath
        Appearance19.TextVAlignAsString = "Middle"
        Me.UltraLabel9.Appearance = Appearance19
        Me.UltraLabel9.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.Solid
        Me.UltraLabel9.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.UltraLabel9.Location = New System.Drawing.Point(9, 8)
        Me.UltraLabel9.Name = "UltraLabel9"
        Me.UltraLabel9.Size = New System.Drawing.Size(481, 24)
        Me.UltraLabel9.TabIndex = 3
        Me.UltraLabel9.Text = "Office365 Username"
        '
        'optOffice365Migration
        '
        Me.optOffice365Migration.Location = New System.Drawing.Point(171, 28)
        Me.optOffice365Migration.Name = "optOffice365Migration"
        Me.optOffice365Migration.Size = New System.Drawing.Size(131, 20)
        Me.optOffice365Migration.TabIndex = 7
        Me.optOffice365Migration.Values.Text = "Office365 Migration"
        '
        'optOnPremisesMigration
        '
        Me.optOnPremisesMigration.Checked = True
        Me.optOnPremisesMigration.Location = New System.Drawing.Point(12, 28)
        Me.optOnPremisesMigration.Name = "optOnPremisesMigration"
        Me.optOnPremisesMigration.Size = New System.Drawing.Size(149, 20)
        Me.optOnPremisesMigration.TabIndex = 6
        Me.optOnPremisesMigration.Values.Text = "On-Premises Migration"
        '
        'pnlOffice365
        '
        Me.pnlOffice365.Controls.Add(Me.txtOffice365Password)
        Me.pnlOffice365.Controls.Add(Me.txtOffice365User)
        Me.pnlOffice365.Controls.Add(Me.UltraLabel6)
        Me.pnlOffice365.Controls.Add(Me.UltraLabel7)
        Me.pnlOffice365.Location = New System.Drawing.Point(11, 49)
        Me.pnlOffice365.Name = "pnlOffice365"
        Me.pnlOffice365.Size = New System.Drawing.Size(499, 152)
        Me.pnlOffice365.StateCommon.Color1 = System.Drawing.Color.Transparent
        Me.pnlOffice365.TabIndex = 8
        '
        'txtOffice365Password
        '
        Me.txtOffice365Password.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtOffice365Password.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.txtOffice365Password.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.StandardInsetBorder
        Me.txtOffice365Password.Location = New System.Drawing.Point(134, 38)
        Me.txtOffice365Password.Name = "txtOffice365Password"
        Appearance23.ForeColor = System.Drawing.Color.Silver
        Me.txtOffice365Password.NullTextAppearance = Appearance23
        Me.txtOffice365Password.PasswordChar = Global.Microsoft.VisualBasic.ChrW(8226)
        Me.txtOffice365Password.Size = New System.Drawing.Size(354, 19)
        Me.txtOffice365Password.TabIndex = 5
        '
        'txtOffice365User
        '
        Me.txtOffice365User.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtOffice365User.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.txtOffice365User.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.StandardInsetBorder
        Me.txtOffice365User.Location = New System.Drawing.Point(134, 10)
        Me.txtOffice365User.Name = "txtOffice365User"
        Me.txtOffice365User.NullText = "Example: user@company.com"
        Appearance16.ForeColor = System.Drawing.Color.Silver
        Me.txtOffice365User.NullTextAppearance = Appearance16
        Me.txtOffice365User.Size = New System.Drawing.Size(354, 19)
        Me.txtOffice365User.TabIndex = 4
        '
        'UltraLabel6
        '
        Me.UltraLabel6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance17.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance17.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance17.BackGradientStyle = Infragistics.Win.GradientStyle.RadialPath
        Appearance17.TextVAlignAsString = "Middle"
        Me.UltraLabel6.Appearance = Appearance17
        Me.UltraLabel6.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.Solid
        Me.UltraLabel6.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.UltraLabel6.Location = New System.Drawing.Point(9, 36)
        Me.UltraLabel6.Name = "UltraLabel6"
        Me.UltraLabel6.Size = New System.Drawing.Size(481, 24)
        Me.UltraLabel6.TabIndex = 2
        Me.UltraLabel6.Text = "Office365 Password"
        '
        'UltraLabel7
        '
        Me.UltraLabel7.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance18.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance18.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance18.BackGradientStyle = Infragistics.Win.GradientStyle.RadialPath
        Appearance18.TextVAlignAsString = "Middle"
        Me.UltraLabel7.Appearance = Appearance18
        Me.UltraLabel7.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.Solid
        Me.UltraLabel7.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.UltraLabel7.Location = New System.Drawing.Point(9, 8)
        Me.UltraLabel7.Name = "UltraLabel7"
        Me.UltraLabel7.Size = New System.Drawing.Size(481, 24)
        Me.UltraLabel7.TabIndex = 3
        Me.UltraLabel7.Text = "Office365 Username"
        '
        'pnlLDAP
        '
        Me.pnlLDAP.Controls.Add(Me.txtPassword)
        Me.pnlLDAP.Controls.Add(Me.txtDomainName)
        Me.pnlLDAP.Controls.Add(Me.txtUsername)
        Me.pnlLDAP.Controls.Add(Me.txtRootDN)
        Me.pnlLDAP.Controls.Add(Me.txtDomainController)
        Me.pnlLDAP.Controls.Add(Me.UltraLabel5)
        Me.pnlLDAP.Controls.Add(Me.UltraLabel4)
        Me.pnlLDAP.Controls.Add(Me.UltraLabel3)
        Me.pnlLDAP.Controls.Add(Me.UltraLabel2)
        Me.pnlLDAP.Controls.Add(Me.UltraLabel1)
        Me.pnlLDAP.Location = New System.Drawing.Point(11, 49)
        Me.pnlLDAP.Name = "pnlLDAP"
        Me.pnlLDAP.PanelBackStyle = ComponentFactory.Krypton.Toolkit.PaletteBackStyle.PanelClient
        Me.pnlLDAP.Size = New System.Drawing.Size(499, 154)
        Me.pnlLDAP.StateCommon.Color1 = System.Drawing.Color.Transparent
        Me.pnlLDAP.TabIndex = 5
        '
        'txtPassword
        '
        Me.txtPassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPassword.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.txtPassword.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.StandardInsetBorder
        Me.txtPassword.Location = New System.Drawing.Point(133, 122)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(354, 19)
        Me.txtPassword.TabIndex = 4
        '
        'txtDomainName
        '
        Me.txtDomainName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDomainName.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.txtDomainName.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.StandardInsetBorder
        Me.txtDomainName.Location = New System.Drawing.Point(133, 94)
        Me.txtDomainName.Name = "txtDomainName"
        Me.txtDomainName.Size = New System.Drawing.Size(354, 19)
        Me.txtDomainName.TabIndex = 3
        '
        'txtUsername
        '
        Me.txtUsername.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtUsername.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.txtUsername.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.StandardInsetBorder
        Me.txtUsername.Location = New System.Drawing.Point(133, 66)
        Me.txtUsername.Name = "txtUsername"
        Me.txtUsername.Size = New System.Drawing.Size(354, 19)
        Me.txtUsername.TabIndex = 2
        '
        'txtRootDN
        '
        Me.txtRootDN.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtRootDN.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.txtRootDN.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.StandardInsetBorder
        Me.txtRootDN.Location = New System.Drawing.Point(133, 38)
        Me.txtRootDN.Name = "txtRootDN"
        Me.txtRootDN.NullText = "Example: ou=ThisOU,ou=ThatOU,dc=domain,dc=com"
        Appearance3.ForeColor = System.Drawing.Color.Silver
        Me.txtRootDN.NullTextAppearance = Appearance3
        Me.txtRootDN.Size = New System.Drawing.Size(354, 19)
        Me.txtRootDN.TabIndex = 1
        Me.txtRootDN.Visible = False
        '
        'txtDomainController
        '
        Me.txtDomainController.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDomainController.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.txtDomainController.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.StandardInsetBorder
        Me.txtDomainController.Location = New System.Drawing.Point(133, 10)
        Me.txtDomainController.Name = "txtDomainController"
        Me.txtDomainController.NullText = "Example: servername"
        Appearance4.ForeColor = System.Drawing.Color.Silver
        Me.txtDomainController.NullTextAppearance = Appearance4
        Me.txtDomainController.Size = New System.Drawing.Size(354, 19)
        Me.txtDomainController.TabIndex = 0
        '
        'UltraLabel5
        '
        Me.UltraLabel5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance5.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance5.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance5.BackGradientStyle = Infragistics.Win.GradientStyle.RadialPath
        Appearance5.TextVAlignAsString = "Middle"
        Me.UltraLabel5.Appearance = Appearance5
        Me.UltraLabel5.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.Solid
        Me.UltraLabel5.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.UltraLabel5.Location = New System.Drawing.Point(8, 120)
        Me.UltraLabel5.Name = "UltraLabel5"
        Me.UltraLabel5.Size = New System.Drawing.Size(481, 24)
        Me.UltraLabel5.TabIndex = 0
        Me.UltraLabel5.Text = "Password"
        '
        'UltraLabel4
        '
        Me.UltraLabel4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance6.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance6.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance6.BackGradientStyle = Infragistics.Win.GradientStyle.RadialPath
        Appearance6.TextVAlignAsString = "Middle"
        Me.UltraLabel4.Appearance = Appearance6
        Me.UltraLabel4.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.Solid
        Me.UltraLabel4.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.UltraLabel4.Location = New System.Drawing.Point(8, 92)
        Me.UltraLabel4.Name = "UltraLabel4"
        Me.UltraLabel4.Size = New System.Drawing.Size(481, 24)
        Me.UltraLabel4.TabIndex = 0
        Me.UltraLabel4.Text = "User Domain"
        '
        'UltraLabel3
        '
        Me.UltraLabel3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance21.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance21.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance21.BackGradientStyle = Infragistics.Win.GradientStyle.RadialPath
        Appearance21.TextVAlignAsString = "Middle"
        Me.UltraLabel3.Appearance = Appearance21
        Me.UltraLabel3.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.Solid
        Me.UltraLabel3.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.UltraLabel3.Location = New System.Drawing.Point(8, 64)
        Me.UltraLabel3.Name = "UltraLabel3"
        Me.UltraLabel3.Size = New System.Drawing.Size(481, 24)
        Me.UltraLabel3.TabIndex = 0
        Me.UltraLabel3.Text = "Username"
        '
        'UltraLabel2
        '
        Me.UltraLabel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance7.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance7.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance7.BackGradientStyle = Infragistics.Win.GradientStyle.RadialPath
        Appearance7.TextVAlignAsString = "Middle"
        Me.UltraLabel2.Appearance = Appearance7
        Me.UltraLabel2.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.Solid
        Me.UltraLabel2.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.UltraLabel2.Location = New System.Drawing.Point(8, 36)
        Me.UltraLabel2.Name = "UltraLabel2"
        Me.UltraLabel2.Size = New System.Drawing.Size(481, 24)
        Me.UltraLabel2.TabIndex = 0
        Me.UltraLabel2.Text = "Root Container DN"
        Me.UltraLabel2.Visible = False
        '
        'UltraLabel1
        '
        Me.UltraLabel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance24.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance24.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance24.BackGradientStyle = Infragistics.Win.GradientStyle.RadialPath
        Appearance24.TextVAlignAsString = "Middle"
        Me.UltraLabel1.Appearance = Appearance24
        Me.UltraLabel1.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.Solid
        Me.UltraLabel1.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.UltraLabel1.Location = New System.Drawing.Point(8, 8)
        Me.UltraLabel1.Name = "UltraLabel1"
        Me.UltraLabel1.Size = New System.Drawing.Size(481, 24)
        Me.UltraLabel1.TabIndex = 0
        Me.UltraLabel1.Text = "Target DC"
        '
        'btnStart
        '
        Me.btnStart.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance25.BackColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(149, Byte), Integer), CType(CType(221, Byte), Integer))
        Appearance25.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(248, Byte), Integer))
        Appearance25.BackGradientStyle = Infragistics.Win.GradientStyle.RadialPath
        Appearance25.ForeColor = System.Drawing.Color.White
        Me.btnStart.Appearance = Appearance25
        Me.btnStart.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Button3D
        Me.btnStart.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnStart.Location = New System.Drawing.Point(368, 216)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(75, 23)
        Me.btnStart.TabIndex = 1
        Me.btnStart.Text = "&Start"
        Me.btnStart.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance26.BackColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(149, Byte), Integer), CType(CType(221, Byte), Integer))
        Appearance26.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(248, Byte), Integer))
        Appearance26.BackGradientStyle = Infragistics.Win.GradientStyle.RadialPath
        Appearance26.ForeColor = System.Drawing.Color.White
        Me.btnCancel.Appearance = Appearance26
        Me.btnCancel.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Button3D
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(453, 216)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'btnSaveInfo
        '
        Me.btnSaveInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Appearance27.BackColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(149, Byte), Integer), CType(CType(221, Byte), Integer))
        Appearance27.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(248, Byte), Integer))
        Appearance27.BackGradientStyle = Infragistics.Win.GradientStyle.RadialPath
        Appearance27.ForeColor = System.Drawing.Color.White
        Me.btnSaveInfo.Appearance = Appearance27
        Me.btnSaveInfo.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Button3D
        Me.btnSaveInfo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSaveInfo.Location = New System.Drawing.Point(8, 216)
        Me.btnSaveInfo.Name = "btnSaveInfo"
        Me.btnSaveInfo.Size = New System.Drawing.Size(139, 23)
        Me.btnSaveInfo.TabIndex = 4
        Me.btnSaveInfo.Text = "&Save as InfoPackage"
        Me.btnSaveInfo.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'SFD
        '
        Me.SFD.DefaultExt = "*.drpkg"
        Me.SFD.Filter = "Delegate Resolver Info Packages (*.drpkg)|*.drpkg"
        Me.SFD.Title = "Select where to save this package..."
        '
        'btnLoadInfoPackage
        '
        Me.btnLoadInfoPackage.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Appearance28.BackColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(149, Byte), Integer), CType(CType(221, Byte), Integer))
        Appearance28.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(248, Byte), Integer))
        Appearance28.BackGradientStyle = Infragistics.Win.GradientStyle.RadialPath
        Appearance28.ForeColor = System.Drawing.Color.White
        Me.btnLoadInfoPackage.Appearance = Appearance28
        Me.btnLoadInfoPackage.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Button3D
        Me.btnLoadInfoPackage.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLoadInfoPackage.Location = New System.Drawing.Point(153, 216)
        Me.btnLoadInfoPackage.Name = "btnLoadInfoPackage"
        Me.btnLoadInfoPackage.Size = New System.Drawing.Size(130, 23)
        Me.btnLoadInfoPackage.TabIndex = 3
        Me.btnLoadInfoPackage.Text = "&Load InfoPackage"
        Me.btnLoadInfoPackage.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'OFD
        '
        Me.OFD.DefaultExt = "*.drpkg"
        Me.OFD.FileName = "*.drpkg"
        Me.OFD.Filter = "Delegate Resolver Information Packages (*.drpkg)|*.drpkg"
        Me.OFD.Title = "Select an existing InfoPackage to use..."
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(537, 248)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnLoadInfoPackage)
        Me.Controls.Add(Me.btnSaveInfo)
        Me.Controls.Add(Me.btnStart)
        Me.Controls.Add(Me.grpMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMain"
        Me.Padding = New System.Windows.Forms.Padding(8, 8, 8, 36)
        Me.Text = "{0} Folder Delegate Resolution Manager"
        CType(Me.grpMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpMain.ResumeLayout(False)
        Me.grpMain.PerformLayout()
        CType(Me.pnlO365WithSync, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlO365WithSync.ResumeLayout(False)
        Me.pnlO365WithSync.PerformLayout()
        CType(Me.txtO365SyncOnPremPass, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtO365SyncOnPremDomain, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtO365SyncOnPremUser, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtO365SyncOnPremDC, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtO365SyncGlobalAdminPass, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtO365SyncGlobalAdmin, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlOffice365, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlOffice365.ResumeLayout(False)
        Me.pnlOffice365.PerformLayout()
        CType(Me.txtOffice365Password, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtOffice365User, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlLDAP, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlLDAP.ResumeLayout(False)
        Me.pnlLDAP.PerformLayout()
        CType(Me.txtPassword, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDomainName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtUsername, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtRootDN, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDomainController, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpMain As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents UltraLabel5 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraLabel4 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraLabel3 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraLabel2 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraLabel1 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents txtDomainController As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtRootDN As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtPassword As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtDomainName As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtUsername As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents btnStart As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnCancel As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnSaveInfo As Infragistics.Win.Misc.UltraButton
    Friend WithEvents SFD As System.Windows.Forms.SaveFileDialog
    Friend WithEvents btnLoadInfoPackage As Infragistics.Win.Misc.UltraButton
    Friend WithEvents OFD As System.Windows.Forms.OpenFileDialog
    Private WithEvents optOffice365Migration As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
    Private WithEvents optOnPremisesMigration As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
    Friend WithEvents pnlLDAP As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Private WithEvents pnlOffice365 As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Friend WithEvents txtOffice365Password As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtOffice365User As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents UltraLabel6 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraLabel7 As Infragistics.Win.Misc.UltraLabel
    Private WithEvents optO365WithDirSync As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
    Private WithEvents pnlO365WithSync As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Friend WithEvents txtO365SyncOnPremPass As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtO365SyncOnPremDomain As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtO365SyncOnPremUser As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtO365SyncOnPremDC As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents UltraLabel10 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraLabel11 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraLabel12 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraLabel13 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents txtO365SyncGlobalAdminPass As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtO365SyncGlobalAdmin As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents UltraLabel8 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraLabel9 As Infragistics.Win.Misc.UltraLabel

End Class
