<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmRollBack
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmRollBack))
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance15 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance18 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance19 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim SubItemColumn1 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("SubItemColumn 0")
        Dim SubItemColumn2 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("Type")
        Dim SubItemColumn3 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("altRecipient")
        Dim SubItemColumn4 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("altRecipientSMTPNameSpace")
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim SubItemColumn5 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("SubItemColumn 0")
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance10 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraStatusPanel1 As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel()
        Dim UltraStatusPanel2 As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel()
        Dim UltraStatusPanel3 As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel()
        Dim UltraTab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab2 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab3 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.UltraPictureBox1 = New Infragistics.Win.UltraWinEditors.UltraPictureBox()
        Me.UltraLabel6 = New Infragistics.Win.Misc.UltraLabel()
        Me.lbltitle = New Infragistics.Win.Misc.UltraLabel()
        Me.UltraTabPageControl2 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.ChkResolveAltRecipNameSpace = New System.Windows.Forms.CheckBox()
        Me.CmdSearchFormItems = New Infragistics.Win.Misc.UltraButton()
        Me.GBMain_Items = New Infragistics.Win.Misc.UltraGroupBox()
        Me.UltraGroupBox3 = New Infragistics.Win.Misc.UltraGroupBox()
        Me.RollBackObjects = New Infragistics.Win.UltraWinListView.UltraListView()
        Me.UltraGroupBox4 = New Infragistics.Win.Misc.UltraGroupBox()
        Me.CmdViewLog = New Infragistics.Win.Misc.UltraButton()
        Me.CmdRollBackSelected = New Infragistics.Win.Misc.UltraButton()
        Me.creds2000 = New Ellerix.Components.ADCredentialSelector()
        Me.UltraTabPageControl3 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.cmdsearchformitems55 = New Infragistics.Win.Misc.UltraButton()
        Me.GBMain_Items55 = New Infragistics.Win.Misc.UltraGroupBox()
        Me.UltraGroupBox5 = New Infragistics.Win.Misc.UltraGroupBox()
        Me.RollBackObjects55 = New Infragistics.Win.UltraWinListView.UltraListView()
        Me.UltraGroupBox6 = New Infragistics.Win.Misc.UltraGroupBox()
        Me.lblmixedmodewarning = New Infragistics.Win.Misc.UltraLabel()
        Me.cmdviewlog55 = New Infragistics.Win.Misc.UltraButton()
        Me.CmdRollBackSelected55 = New Infragistics.Win.Misc.UltraButton()
        Me.creds55 = New Ellerix.Components.ADCredentialSelector()
        Me.SB = New Infragistics.Win.UltraWinStatusBar.UltraStatusBar()
        Me.UltraTabControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabControl()
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CloseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.BGW_FindMailboxes = New System.ComponentModel.BackgroundWorker()
        Me.UltraTabPageControl1.SuspendLayout()
        Me.UltraTabPageControl2.SuspendLayout()
        CType(Me.GBMain_Items, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GBMain_Items.SuspendLayout()
        CType(Me.UltraGroupBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox3.SuspendLayout()
        CType(Me.RollBackObjects, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UltraGroupBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox4.SuspendLayout()
        Me.UltraTabPageControl3.SuspendLayout()
        CType(Me.GBMain_Items55, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GBMain_Items55.SuspendLayout()
        CType(Me.UltraGroupBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox5.SuspendLayout()
        CType(Me.RollBackObjects55, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UltraGroupBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox6.SuspendLayout()
        CType(Me.UltraTabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabControl1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'UltraTabPageControl1
        '
        Me.UltraTabPageControl1.Controls.Add(Me.UltraPictureBox1)
        Me.UltraTabPageControl1.Controls.Add(Me.UltraLabel6)
        Me.UltraTabPageControl1.Controls.Add(Me.lbltitle)
        Me.UltraTabPageControl1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        Me.UltraTabPageControl1.Size = New System.Drawing.Size(603, 490)
        '
        'UltraPictureBox1
        '
        Me.UltraPictureBox1.BackColor = System.Drawing.Color.Transparent
        Me.UltraPictureBox1.BorderShadowColor = System.Drawing.Color.Empty
        Me.UltraPictureBox1.Image = CType(resources.GetObject("UltraPictureBox1.Image"), Object)
        Me.UltraPictureBox1.Location = New System.Drawing.Point(3, 3)
        Me.UltraPictureBox1.Name = "UltraPictureBox1"
        Me.UltraPictureBox1.ScaleImage = Infragistics.Win.ScaleImage.Never
        Me.UltraPictureBox1.Size = New System.Drawing.Size(105, 136)
        Me.UltraPictureBox1.TabIndex = 2
        '
        'UltraLabel6
        '
        Appearance11.BackColor = System.Drawing.Color.Transparent
        Appearance11.TextVAlignAsString = "Bottom"
        Me.UltraLabel6.Appearance = Appearance11
        Me.UltraLabel6.Location = New System.Drawing.Point(114, 62)
        Me.UltraLabel6.Name = "UltraLabel6"
        Me.UltraLabel6.Size = New System.Drawing.Size(410, 87)
        Me.UltraLabel6.TabIndex = 1
        Me.UltraLabel6.Text = resources.GetString("UltraLabel6.Text")
        '
        'lbltitle
        '
        Appearance15.BackColor = System.Drawing.Color.Transparent
        Appearance15.TextVAlignAsString = "Bottom"
        Me.lbltitle.Appearance = Appearance15
        Me.lbltitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbltitle.Location = New System.Drawing.Point(114, 18)
        Me.lbltitle.Name = "lbltitle"
        Me.lbltitle.Size = New System.Drawing.Size(398, 37)
        Me.lbltitle.TabIndex = 0
        Me.lbltitle.Text = "{0} Mailbox roll back utility"
        '
        'UltraTabPageControl2
        '
        Me.UltraTabPageControl2.Controls.Add(Me.ChkResolveAltRecipNameSpace)
        Me.UltraTabPageControl2.Controls.Add(Me.CmdSearchFormItems)
        Me.UltraTabPageControl2.Controls.Add(Me.GBMain_Items)
        Me.UltraTabPageControl2.Controls.Add(Me.creds2000)
        Me.UltraTabPageControl2.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl2.Name = "UltraTabPageControl2"
        Me.UltraTabPageControl2.Size = New System.Drawing.Size(603, 490)
        '
        'ChkResolveAltRecipNameSpace
        '
        Me.ChkResolveAltRecipNameSpace.AutoSize = True
        Me.ChkResolveAltRecipNameSpace.BackColor = System.Drawing.Color.Transparent
        Me.ChkResolveAltRecipNameSpace.Location = New System.Drawing.Point(228, 150)
        Me.ChkResolveAltRecipNameSpace.Name = "ChkResolveAltRecipNameSpace"
        Me.ChkResolveAltRecipNameSpace.Size = New System.Drawing.Size(258, 17)
        Me.ChkResolveAltRecipNameSpace.TabIndex = 5
        Me.ChkResolveAltRecipNameSpace.Text = "Resolve altRecipient SMTP Namespace (Slower)"
        Me.ToolTip1.SetToolTip(Me.ChkResolveAltRecipNameSpace, "If the user has a contact object associated with the migrated mailbox, this check" & _
                " box will get the SMTP namespace associated with the AD targetAddress property f" & _
                "rom the Contact")
        Me.ChkResolveAltRecipNameSpace.UseVisualStyleBackColor = False
        '
        'CmdSearchFormItems
        '
        Me.CmdSearchFormItems.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmdSearchFormItems.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsVistaButton
        Me.CmdSearchFormItems.Location = New System.Drawing.Point(492, 145)
        Me.CmdSearchFormItems.Name = "CmdSearchFormItems"
        Me.CmdSearchFormItems.Size = New System.Drawing.Size(96, 23)
        Me.CmdSearchFormItems.TabIndex = 4
        Me.CmdSearchFormItems.Text = "&Find Mailboxes"
        Me.CmdSearchFormItems.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'GBMain_Items
        '
        Appearance2.BackGradientAlignment = Infragistics.Win.GradientAlignment.Client
        Appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.None
        Me.GBMain_Items.Appearance = Appearance2
        Me.GBMain_Items.Controls.Add(Me.UltraGroupBox3)
        Me.GBMain_Items.Controls.Add(Me.UltraGroupBox4)
        Me.GBMain_Items.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GBMain_Items.Enabled = False
        Appearance3.ForeColor = System.Drawing.Color.Black
        Me.GBMain_Items.HeaderAppearance = Appearance3
        Me.GBMain_Items.Location = New System.Drawing.Point(0, 194)
        Me.GBMain_Items.Name = "GBMain_Items"
        Me.GBMain_Items.Size = New System.Drawing.Size(603, 296)
        Me.GBMain_Items.TabIndex = 1
        Me.GBMain_Items.Text = "Migrated mailboxes available for Roll Back"
        Me.GBMain_Items.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2007
        '
        'UltraGroupBox3
        '
        Me.UltraGroupBox3.ContentPadding.Bottom = 6
        Me.UltraGroupBox3.ContentPadding.Left = 6
        Me.UltraGroupBox3.ContentPadding.Right = 6
        Me.UltraGroupBox3.ContentPadding.Top = 6
        Me.UltraGroupBox3.Controls.Add(Me.RollBackObjects)
        Me.UltraGroupBox3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UltraGroupBox3.Location = New System.Drawing.Point(3, 16)
        Me.UltraGroupBox3.Name = "UltraGroupBox3"
        Me.UltraGroupBox3.Size = New System.Drawing.Size(597, 245)
        Me.UltraGroupBox3.TabIndex = 0
        '
        'RollBackObjects
        '
        Me.RollBackObjects.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RollBackObjects.Location = New System.Drawing.Point(9, 6)
        Me.RollBackObjects.MainColumn.ShowSortIndicators = Infragistics.Win.DefaultableBoolean.[True]
        Me.RollBackObjects.MainColumn.Sorting = Infragistics.Win.UltraWinListView.Sorting.Ascending
        Me.RollBackObjects.MainColumn.Text = "Display Name"
        Me.RollBackObjects.MainColumn.VisiblePositionInDetailsView = 0
        Me.RollBackObjects.MainColumn.Width = 200
        Me.RollBackObjects.Name = "RollBackObjects"
        Me.RollBackObjects.Size = New System.Drawing.Size(579, 230)
        SubItemColumn1.Key = "SubItemColumn 0"
        SubItemColumn1.ShowSortIndicators = Infragistics.Win.DefaultableBoolean.[True]
        SubItemColumn1.Text = "DN"
        SubItemColumn1.VisiblePositionInDetailsView = 2
        SubItemColumn1.Width = 200
        SubItemColumn2.Key = "Type"
        SubItemColumn2.Text = "Type"
        SubItemColumn2.VisiblePositionInDetailsView = 1
        SubItemColumn3.Key = "altRecipient"
        SubItemColumn3.Text = "altRecipient DN (Contact)"
        SubItemColumn3.VisiblePositionInDetailsView = 3
        SubItemColumn4.Key = "altRecipientSMTPNameSpace"
        SubItemColumn4.NullText = "<Not Collected>"
        SubItemColumn4.Text = "altRecipient SMTP NameSpace"
        SubItemColumn4.VisiblePositionInDetailsView = 4
        Me.RollBackObjects.SubItemColumns.AddRange(New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn() {SubItemColumn1, SubItemColumn2, SubItemColumn3, SubItemColumn4})
        Me.RollBackObjects.TabIndex = 0
        Me.RollBackObjects.View = Infragistics.Win.UltraWinListView.UltraListViewStyle.Details
        '
        'UltraGroupBox4
        '
        Appearance18.BackColor = System.Drawing.Color.WhiteSmoke
        Appearance18.BackColor2 = System.Drawing.Color.SteelBlue
        Appearance18.BackGradientAlignment = Infragistics.Win.GradientAlignment.Client
        Appearance18.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Me.UltraGroupBox4.Appearance = Appearance18
        Me.UltraGroupBox4.ContentPadding.Bottom = 2
        Me.UltraGroupBox4.ContentPadding.Left = 2
        Me.UltraGroupBox4.ContentPadding.Right = 2
        Me.UltraGroupBox4.ContentPadding.Top = 3
        Me.UltraGroupBox4.Controls.Add(Me.CmdViewLog)
        Me.UltraGroupBox4.Controls.Add(Me.CmdRollBackSelected)
        Me.UltraGroupBox4.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.UltraGroupBox4.Location = New System.Drawing.Point(3, 261)
        Me.UltraGroupBox4.Name = "UltraGroupBox4"
        Me.UltraGroupBox4.Size = New System.Drawing.Size(597, 32)
        Me.UltraGroupBox4.TabIndex = 1
        '
        'CmdViewLog
        '
        Appearance19.Image = Global.ellerix.utils.My.Resources.Resources.form_blue
        Me.CmdViewLog.Appearance = Appearance19
        Me.CmdViewLog.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsVistaButton
        Me.CmdViewLog.Dock = System.Windows.Forms.DockStyle.Right
        Me.CmdViewLog.Enabled = False
        Me.CmdViewLog.Location = New System.Drawing.Point(371, 3)
        Me.CmdViewLog.Name = "CmdViewLog"
        Me.CmdViewLog.Size = New System.Drawing.Size(89, 24)
        Me.CmdViewLog.TabIndex = 0
        Me.CmdViewLog.Text = "&View Log"
        Me.CmdViewLog.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'CmdRollBackSelected
        '
        Appearance1.Image = Global.ellerix.utils.My.Resources.Resources.export1
        Me.CmdRollBackSelected.Appearance = Appearance1
        Me.CmdRollBackSelected.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsVistaButton
        Me.CmdRollBackSelected.Dock = System.Windows.Forms.DockStyle.Right
        Me.CmdRollBackSelected.Enabled = False
        Me.CmdRollBackSelected.Location = New System.Drawing.Point(460, 3)
        Me.CmdRollBackSelected.Name = "CmdRollBackSelected"
        Me.CmdRollBackSelected.Size = New System.Drawing.Size(132, 24)
        Me.CmdRollBackSelected.TabIndex = 1
        Me.CmdRollBackSelected.Text = "&RollBack Selected"
        Me.CmdRollBackSelected.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'creds2000
        '
        Me.creds2000.Account = ""
        Me.creds2000.AccountNullText = "   enter DOM\user or user@domain.com"
        Me.creds2000.AlternateServerNameLabel = "Server"
        Me.creds2000.CenterControls = True
        Me.creds2000.CredentialUseText = "Domain Admins"
        Me.creds2000.DefaultPort = CType(389, Short)
        Me.creds2000.Dock = System.Windows.Forms.DockStyle.Top
        Me.creds2000.Domain = ""
        Me.creds2000.Font = New System.Drawing.Font("Segoe UI Light", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.creds2000.HeaderCaption = "Credentials Selector"
        Me.creds2000.HideSaveCredentialsButton = False
        Me.creds2000.HideSelectCredentialButton = False
        Me.creds2000.HideWebRequestOption = False
        Me.creds2000.Location = New System.Drawing.Point(0, 0)
        Me.creds2000.Name = "creds2000"
        Me.creds2000.Password = ""
        Me.creds2000.Port = CType(389, Short)
        Me.creds2000.RequireDomainAndUserForWebRequest = False
        Me.creds2000.Server = Nothing
        Me.creds2000.ServerControlEnabled = True
        Me.creds2000.Size = New System.Drawing.Size(603, 194)
        Me.creds2000.TabIndex = 2
        Me.creds2000.Username = ""
        '
        'UltraTabPageControl3
        '
        Me.UltraTabPageControl3.Controls.Add(Me.cmdsearchformitems55)
        Me.UltraTabPageControl3.Controls.Add(Me.GBMain_Items55)
        Me.UltraTabPageControl3.Controls.Add(Me.creds55)
        Me.UltraTabPageControl3.Location = New System.Drawing.Point(1, 22)
        Me.UltraTabPageControl3.Name = "UltraTabPageControl3"
        Me.UltraTabPageControl3.Size = New System.Drawing.Size(603, 490)
        '
        'cmdsearchformitems55
        '
        Me.cmdsearchformitems55.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsVistaButton
        Me.cmdsearchformitems55.Location = New System.Drawing.Point(456, 144)
        Me.cmdsearchformitems55.Name = "cmdsearchformitems55"
        Me.cmdsearchformitems55.Size = New System.Drawing.Size(96, 23)
        Me.cmdsearchformitems55.TabIndex = 4
        Me.cmdsearchformitems55.Text = "&Find Mailboxes"
        Me.cmdsearchformitems55.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'GBMain_Items55
        '
        Appearance4.BackColor = System.Drawing.Color.WhiteSmoke
        Appearance4.BackColor2 = System.Drawing.Color.SteelBlue
        Appearance4.BackGradientAlignment = Infragistics.Win.GradientAlignment.Client
        Appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Me.GBMain_Items55.Appearance = Appearance4
        Me.GBMain_Items55.Controls.Add(Me.UltraGroupBox5)
        Me.GBMain_Items55.Controls.Add(Me.UltraGroupBox6)
        Me.GBMain_Items55.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GBMain_Items55.Enabled = False
        Appearance5.ForeColor = System.Drawing.Color.Black
        Me.GBMain_Items55.HeaderAppearance = Appearance5
        Me.GBMain_Items55.Location = New System.Drawing.Point(0, 178)
        Me.GBMain_Items55.Name = "GBMain_Items55"
        Me.GBMain_Items55.Size = New System.Drawing.Size(603, 312)
        Me.GBMain_Items55.TabIndex = 3
        Me.GBMain_Items55.Text = "Migrated mailboxes available for Roll Back:"
        Me.GBMain_Items55.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2007
        '
        'UltraGroupBox5
        '
        Me.UltraGroupBox5.ContentPadding.Bottom = 6
        Me.UltraGroupBox5.ContentPadding.Left = 6
        Me.UltraGroupBox5.ContentPadding.Right = 6
        Me.UltraGroupBox5.ContentPadding.Top = 6
        Me.UltraGroupBox5.Controls.Add(Me.RollBackObjects55)
        Me.UltraGroupBox5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UltraGroupBox5.Location = New System.Drawing.Point(3, 16)
        Me.UltraGroupBox5.Name = "UltraGroupBox5"
        Me.UltraGroupBox5.Size = New System.Drawing.Size(597, 261)
        Me.UltraGroupBox5.TabIndex = 0
        '
        'RollBackObjects55
        '
        Me.RollBackObjects55.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RollBackObjects55.Location = New System.Drawing.Point(9, 6)
        Me.RollBackObjects55.MainColumn.ShowSortIndicators = Infragistics.Win.DefaultableBoolean.[True]
        Me.RollBackObjects55.MainColumn.Sorting = Infragistics.Win.UltraWinListView.Sorting.Ascending
        Me.RollBackObjects55.MainColumn.Text = "Display Name"
        Me.RollBackObjects55.MainColumn.Width = 300
        Me.RollBackObjects55.Name = "RollBackObjects55"
        Me.RollBackObjects55.Size = New System.Drawing.Size(579, 246)
        SubItemColumn5.Key = "SubItemColumn 0"
        SubItemColumn5.ShowSortIndicators = Infragistics.Win.DefaultableBoolean.[True]
        SubItemColumn5.Text = "DN"
        SubItemColumn5.Width = 350
        Me.RollBackObjects55.SubItemColumns.AddRange(New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn() {SubItemColumn5})
        Me.RollBackObjects55.TabIndex = 0
        Me.RollBackObjects55.View = Infragistics.Win.UltraWinListView.UltraListViewStyle.Details
        '
        'UltraGroupBox6
        '
        Appearance7.BackColor = System.Drawing.Color.WhiteSmoke
        Appearance7.BackColor2 = System.Drawing.Color.SteelBlue
        Appearance7.BackGradientAlignment = Infragistics.Win.GradientAlignment.Client
        Appearance7.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Me.UltraGroupBox6.Appearance = Appearance7
        Me.UltraGroupBox6.ContentPadding.Bottom = 2
        Me.UltraGroupBox6.ContentPadding.Left = 2
        Me.UltraGroupBox6.ContentPadding.Right = 2
        Me.UltraGroupBox6.ContentPadding.Top = 3
        Me.UltraGroupBox6.Controls.Add(Me.lblmixedmodewarning)
        Me.UltraGroupBox6.Controls.Add(Me.cmdviewlog55)
        Me.UltraGroupBox6.Controls.Add(Me.CmdRollBackSelected55)
        Me.UltraGroupBox6.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.UltraGroupBox6.Location = New System.Drawing.Point(3, 277)
        Me.UltraGroupBox6.Name = "UltraGroupBox6"
        Me.UltraGroupBox6.Size = New System.Drawing.Size(597, 32)
        Me.UltraGroupBox6.TabIndex = 1
        '
        'lblmixedmodewarning
        '
        Appearance8.BackColor = System.Drawing.Color.Transparent
        Me.lblmixedmodewarning.Appearance = Appearance8
        Me.lblmixedmodewarning.Location = New System.Drawing.Point(9, 7)
        Me.lblmixedmodewarning.Name = "lblmixedmodewarning"
        Me.lblmixedmodewarning.Size = New System.Drawing.Size(311, 23)
        Me.lblmixedmodewarning.TabIndex = 2
        Me.lblmixedmodewarning.Text = "Note: unlock key required to roll back mixed mode migrations"
        '
        'cmdviewlog55
        '
        Appearance9.Image = Global.ellerix.utils.My.Resources.Resources.form_blue
        Me.cmdviewlog55.Appearance = Appearance9
        Me.cmdviewlog55.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsVistaButton
        Me.cmdviewlog55.Dock = System.Windows.Forms.DockStyle.Right
        Me.cmdviewlog55.Enabled = False
        Me.cmdviewlog55.Location = New System.Drawing.Point(372, 3)
        Me.cmdviewlog55.Name = "cmdviewlog55"
        Me.cmdviewlog55.Size = New System.Drawing.Size(88, 24)
        Me.cmdviewlog55.TabIndex = 0
        Me.cmdviewlog55.Text = "&View Log"
        Me.cmdviewlog55.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'CmdRollBackSelected55
        '
        Appearance10.Image = Global.ellerix.utils.My.Resources.Resources.export1
        Me.CmdRollBackSelected55.Appearance = Appearance10
        Me.CmdRollBackSelected55.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsVistaButton
        Me.CmdRollBackSelected55.Dock = System.Windows.Forms.DockStyle.Right
        Me.CmdRollBackSelected55.Enabled = False
        Me.CmdRollBackSelected55.Location = New System.Drawing.Point(460, 3)
        Me.CmdRollBackSelected55.Name = "CmdRollBackSelected55"
        Me.CmdRollBackSelected55.Size = New System.Drawing.Size(132, 24)
        Me.CmdRollBackSelected55.TabIndex = 1
        Me.CmdRollBackSelected55.Text = "&RollBack Selected"
        Me.CmdRollBackSelected55.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'creds55
        '
        Me.creds55.Account = ""
        Me.creds55.AccountNullText = "   enter DOM\user or user@domain.com"
        Me.creds55.AlternateServerNameLabel = "Server"
        Me.creds55.CenterControls = True
        Me.creds55.CredentialUseText = "Domain Admins"
        Me.creds55.DefaultPort = CType(389, Short)
        Me.creds55.Dock = System.Windows.Forms.DockStyle.Top
        Me.creds55.Domain = ""
        Me.creds55.Font = New System.Drawing.Font("Segoe UI Light", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.creds55.HeaderCaption = "Credentials Selector"
        Me.creds55.HideSaveCredentialsButton = False
        Me.creds55.HideSelectCredentialButton = False
        Me.creds55.HideWebRequestOption = False
        Me.creds55.Location = New System.Drawing.Point(0, 0)
        Me.creds55.Name = "creds55"
        Me.creds55.Password = ""
        Me.creds55.Port = CType(389, Short)
        Me.creds55.RequireDomainAndUserForWebRequest = False
        Me.creds55.Server = Nothing
        Me.creds55.ServerControlEnabled = True
        Me.creds55.Size = New System.Drawing.Size(603, 178)
        Me.creds55.TabIndex = 4
        Me.creds55.Username = ""
        '
        'SB
        '
        Me.SB.Location = New System.Drawing.Point(0, 537)
        Me.SB.Name = "SB"
        UltraStatusPanel1.Key = "objectcount"
        UltraStatusPanel1.SizingMode = Infragistics.Win.UltraWinStatusBar.PanelSizingMode.Spring
        UltraStatusPanel2.Key = "status"
        UltraStatusPanel2.SizingMode = Infragistics.Win.UltraWinStatusBar.PanelSizingMode.Automatic
        UltraStatusPanel3.Key = "PB"
        UltraStatusPanel3.Style = Infragistics.Win.UltraWinStatusBar.PanelStyle.ProgressBar
        UltraStatusPanel3.Visible = False
        Me.SB.Panels.AddRange(New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel() {UltraStatusPanel1, UltraStatusPanel2, UltraStatusPanel3})
        Me.SB.Size = New System.Drawing.Size(605, 23)
        Me.SB.TabIndex = 2
        '
        'UltraTabControl1
        '
        Me.UltraTabControl1.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl1)
        Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl2)
        Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl3)
        Me.UltraTabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UltraTabControl1.Location = New System.Drawing.Point(0, 24)
        Me.UltraTabControl1.Name = "UltraTabControl1"
        Me.UltraTabControl1.SharedControlsPage = Me.UltraTabSharedControlsPage1
        Me.UltraTabControl1.Size = New System.Drawing.Size(605, 513)
        Me.UltraTabControl1.TabIndex = 3
        UltraTab1.TabPage = Me.UltraTabPageControl1
        UltraTab1.Text = "Welcome"
        UltraTab1.Visible = False
        UltraTab2.TabPage = Me.UltraTabPageControl2
        UltraTab2.Text = "Roll back Exchange 2000, 2003, 2007, 2010 and 2013 mailboxes"
        UltraTab3.TabPage = Me.UltraTabPageControl3
        UltraTab3.Text = "Roll back Exchange 5.5 mailboxes"
        UltraTab3.Visible = False
        Me.UltraTabControl1.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab1, UltraTab2, UltraTab3})
        Me.UltraTabControl1.ViewStyle = Infragistics.Win.UltraWinTabControl.ViewStyle.Office2007
        '
        'UltraTabSharedControlsPage1
        '
        Me.UltraTabSharedControlsPage1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        Me.UltraTabSharedControlsPage1.Size = New System.Drawing.Size(603, 490)
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(605, 24)
        Me.MenuStrip1.TabIndex = 4
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CloseToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "&File"
        '
        'CloseToolStripMenuItem
        '
        Me.CloseToolStripMenuItem.Image = Global.ellerix.utils.My.Resources.Resources.delete2
        Me.CloseToolStripMenuItem.Name = "CloseToolStripMenuItem"
        Me.CloseToolStripMenuItem.Size = New System.Drawing.Size(103, 22)
        Me.CloseToolStripMenuItem.Text = "&Close"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AboutToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "&Help"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Image = Global.ellerix.utils.My.Resources.Resources.information
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(107, 22)
        Me.AboutToolStripMenuItem.Text = "&About"
        '
        'BGW_FindMailboxes
        '
        Me.BGW_FindMailboxes.WorkerReportsProgress = True
        Me.BGW_FindMailboxes.WorkerSupportsCancellation = True
        '
        'FrmRollBack
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(605, 560)
        Me.Controls.Add(Me.UltraTabControl1)
        Me.Controls.Add(Me.SB)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "FrmRollBack"
        Me.Text = "{0} Migration Roll Back utility"
        Me.UltraTabPageControl1.ResumeLayout(False)
        Me.UltraTabPageControl2.ResumeLayout(False)
        Me.UltraTabPageControl2.PerformLayout()
        CType(Me.GBMain_Items, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GBMain_Items.ResumeLayout(False)
        CType(Me.UltraGroupBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraGroupBox3.ResumeLayout(False)
        CType(Me.RollBackObjects, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UltraGroupBox4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraGroupBox4.ResumeLayout(False)
        Me.UltraTabPageControl3.ResumeLayout(False)
        CType(Me.GBMain_Items55, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GBMain_Items55.ResumeLayout(False)
        CType(Me.UltraGroupBox5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraGroupBox5.ResumeLayout(False)
        CType(Me.RollBackObjects55, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UltraGroupBox6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraGroupBox6.ResumeLayout(False)
        CType(Me.UltraTabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabControl1.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GBMain_Items As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents UltraGroupBox3 As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents RollBackObjects As Infragistics.Win.UltraWinListView.UltraListView
    Friend WithEvents UltraGroupBox4 As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents CmdViewLog As Infragistics.Win.Misc.UltraButton
    Friend WithEvents CmdRollBackSelected As Infragistics.Win.Misc.UltraButton
    Friend WithEvents CmdSearchFormItems As Infragistics.Win.Misc.UltraButton
    Friend WithEvents SB As Infragistics.Win.UltraWinStatusBar.UltraStatusBar
    Friend WithEvents UltraTabControl1 As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents UltraTabPageControl1 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraPictureBox1 As Infragistics.Win.UltraWinEditors.UltraPictureBox
    Friend WithEvents UltraLabel6 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents lbltitle As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraTabPageControl2 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl3 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CloseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GBMain_Items55 As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents UltraGroupBox5 As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents RollBackObjects55 As Infragistics.Win.UltraWinListView.UltraListView
    Friend WithEvents UltraGroupBox6 As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents cmdviewlog55 As Infragistics.Win.Misc.UltraButton
    Friend WithEvents CmdRollBackSelected55 As Infragistics.Win.Misc.UltraButton
    Friend WithEvents cmdsearchformitems55 As Infragistics.Win.Misc.UltraButton
    Friend WithEvents lblmixedmodewarning As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents creds2000 As Ellerix.Components.ADCredentialSelector
    Friend WithEvents creds55 As Ellerix.Components.ADCredentialSelector
    Friend WithEvents ChkResolveAltRecipNameSpace As System.Windows.Forms.CheckBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents BGW_FindMailboxes As System.ComponentModel.BackgroundWorker

End Class
