Imports ComponentFactory.Krypton.Toolkit
Partial Class frmProfConfig
    Inherits KryptonForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmProfConfig))
        Dim UltraTab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab(True)
        Dim UltraTab2 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab3 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab4 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab5 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab6 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab7 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab8 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab9 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab10 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab11 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab12 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab13 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab14 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab15 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab16 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab17 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Me.page_ConfigFile = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.txtConfigFile = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.KryptonWrapLabel19 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.btnBrowseConfigFile = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.txtConfigFilePath = New Ellerix.Applications.Exchange.TextWithLabel()
        Me.lblConfigFile = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.page_PUFFile = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.lbl1 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.btnBrowsePUFFile = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.txtPUFFile = New Ellerix.Applications.Exchange.TextWithLabel()
        Me.page_ShowDialog = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.KryptonWrapLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.grpShowUpdateWindow = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
        Me.optUseDefaultText = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.btnBrowseBitmap = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.txtBitmapLocation = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.txtCustomText = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.optUseBitmap = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.optUseCustomText = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.chkShowUpdateWindow = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.page_RenameProfile = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.KryptonWrapLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.chkRenameProfileAfterUpdate = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.page_CachedMode = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.KryptonLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.cboPFFavorites = New ComponentFactory.Krypton.Toolkit.KryptonComboBox()
        Me.cboHeaderMode = New ComponentFactory.Krypton.Toolkit.KryptonComboBox()
        Me.lbl2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.cboUpdateMode = New ComponentFactory.Krypton.Toolkit.KryptonComboBox()
        Me.KryptonWrapLabel3 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.page_PSTReconnect = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.btnBrowsePSTFolder = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.KryptonWrapLabel9 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.KryptonWrapLabel4 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.chkCopyPSTLocallyBeforeReconnect = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.txtPSTLocation = New Ellerix.Applications.Exchange.TextWithLabel()
        Me.page_Logs = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.KryptonWrapLabel5 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.btnBrowseLogsPath = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.txtLogsPath = New Ellerix.Applications.Exchange.TextWithLabel()
        Me.KryptonWrapLabel10 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.page_ROH = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.KryptonWrapLabel7 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.grpROHSettings = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
        Me.txtExchangeProxyServer = New Ellerix.Applications.Exchange.TextWithLabel()
        Me.txtExchangePrincipalName = New Ellerix.Applications.Exchange.TextWithLabel()
        Me.chkROHModeEnabled = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.lblExchangePrincipalName = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel5 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.cboROHAuthenticationMode = New ComponentFactory.Krypton.Toolkit.KryptonComboBox()
        Me.KryptonLabel4 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.chkHTTPonSlow = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.chkUseSSLOnly = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.chkHTTPonFast = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.chkUseExchangePrincipalName = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.KryptonLabel3 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.cboROHUpdateMode = New ComponentFactory.Krypton.Toolkit.KryptonComboBox()
        Me.page_RPCEncryption = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.KryptonWrapLabelThisOptionIsMostCommonlyUsedForOffice365Connections = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.chkMapiAuthAnon = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.KryptonWrapLabel8 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.optRPCEncryptForceOff = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.optRPCEncryptForceOn = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.optRPCEncryptDefault = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.page_OSTLocation = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.optOSTLocationCustom = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.optOSTLocationDefault = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.KryptonWrapLabel13 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.KryptonWrapLabel11 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.KryptonWrapLabel12 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.chkOSTLocationUseCurrent = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.txtOSTLocation = New Ellerix.Applications.Exchange.TextWithLabel()
        Me.page_Remove_Outlook_Services = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.KryptonWrapLabel15 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.txtServicesToRemove = New Ellerix.Applications.Exchange.TextWithLabel()
        Me.page_Profile_Backup = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.KryptonWrapLabel16 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.KryptonWrapLabel14 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.chkDoMapiBackup = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.chkDoRegBackup = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.page_Pre_Update_Script = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.KryptonWrapLabel21 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.btnBrowsePreScript = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.btnOpenPreDialog = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.chkPreScriptWait = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.txtPreScript = New Ellerix.Applications.Exchange.TextWithLabel()
        Me.txtPreScriptParameters = New Ellerix.Applications.Exchange.TextWithLabel()
        Me.KryptonWrapLabel17 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.page_Post_Update_Script = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.KryptonWrapLabel20 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.btnBrowsePostScript = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.btnOpenPostDialog = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.chkPostScriptWait = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.txtPostScriptParameters = New Ellerix.Applications.Exchange.TextWithLabel()
        Me.txtPostScript = New Ellerix.Applications.Exchange.TextWithLabel()
        Me.KryptonWrapLabel18 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.page_OST_Slider = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.chkPreserveExistingValueFirst = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.lblOSTage = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.KryptonLabel8 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.trkOstAge2016 = New ComponentFactory.Krypton.Toolkit.KryptonTrackBar()
        Me.KryptonLabel10 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel7 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.trkOstAge2013 = New ComponentFactory.Krypton.Toolkit.KryptonTrackBar()
        Me.lblOfflineDataAgeLimitdataOlderThanSelectedRemainsInMailbox = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblOL2013Age = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblOL2016age = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.page_OutlookRunning = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.grpOutlookOpenActions = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
        Me.txtOutlookRunningDelayValue = New ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown()
        Me.KryptonBorderEdge1 = New ComponentFactory.Krypton.Toolkit.KryptonBorderEdge()
        Me.chkOutlookRunningReopenAfterForceClose = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.KryptonWrapLabel26 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.KryptonWrapLabel25 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.KryptonWrapLabel24 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.KryptonWrapLabel23 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.optOutlookRunningCloseWithoutPrompt = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.optOutlookRunningPromptAndClose = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.optOutlookRunningPromptAndWait = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.lblOutlookRunningSecondsToDelay = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonWrapLabel22 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.chkOutlookRunning = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.page_OL2016Autodiscover = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.KryptonLabel9 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.txtOL2016Autodiscover = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.KryptonWrapLabel27 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.KryptonLabel6 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.page_MailboxDetails = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.KryptonWrapLabel6 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.txtTimeout = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.lblTimeout = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.optGatherMailboxDetails = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.optDoNotGatherMailboxDetails = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.pageROH = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.UltraTabPageControl10 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.UltraTabPageControl11 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.UltraTabPageControl12 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.UltraTabPageControl13 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.UltraTabPageControl14 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.UltraTabPageControl15 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.UltraTabPageControl16 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.UltraTabPageControl17 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.UltraTabPageControl18 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.UltraTabPageControl19 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.UltraTabPageControl20 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.KryptonPanel = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.tabsMain = New Infragistics.Win.UltraWinTabControl.UltraTabControl()
        Me.pageShared = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage()
        Me.grpConfigurableItems = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me.chkOL2016Autodiscover = New ComponentFactory.Krypton.Toolkit.KryptonCheckButton()
        Me.lblSourceOrgGuid = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.chkOutlookRunningPage = New ComponentFactory.Krypton.Toolkit.KryptonCheckButton()
        Me.btnPostScript = New ComponentFactory.Krypton.Toolkit.KryptonCheckButton()
        Me.btnPreScript = New ComponentFactory.Krypton.Toolkit.KryptonCheckButton()
        Me.chkProfileBackup = New ComponentFactory.Krypton.Toolkit.KryptonCheckButton()
        Me.btnRemoveOutlookServices = New ComponentFactory.Krypton.Toolkit.KryptonCheckButton()
        Me.btnRPCoverHTTPs = New ComponentFactory.Krypton.Toolkit.KryptonCheckButton()
        Me.btnLogsFolder = New ComponentFactory.Krypton.Toolkit.KryptonCheckButton()
        Me.btnPSTReconnect = New ComponentFactory.Krypton.Toolkit.KryptonCheckButton()
        Me.chkOSTFileLocation = New ComponentFactory.Krypton.Toolkit.KryptonCheckButton()
        Me.btnCachedModeSlider = New ComponentFactory.Krypton.Toolkit.KryptonCheckButton()
        Me.btnSaveConfig = New ComponentFactory.Krypton.Toolkit.KryptonCheckButton()
        Me.btnCachedMode = New ComponentFactory.Krypton.Toolkit.KryptonCheckButton()
        Me.btnProfileRename = New ComponentFactory.Krypton.Toolkit.KryptonCheckButton()
        Me.btnRPCEncryption = New ComponentFactory.Krypton.Toolkit.KryptonCheckButton()
        Me.btnStartupDialog = New ComponentFactory.Krypton.Toolkit.KryptonCheckButton()
        Me.btnProfileUpdateFilepuf = New ComponentFactory.Krypton.Toolkit.KryptonCheckButton()
        Me.btnConfigFile = New ComponentFactory.Krypton.Toolkit.KryptonCheckButton()
        Me.KryptonManager = New ComponentFactory.Krypton.Toolkit.KryptonManager(Me.components)
        Me.KryptonPalette = New ComponentFactory.Krypton.Toolkit.KryptonPalette(Me.components)
        Me.ButtonSpecAny1 = New ComponentFactory.Krypton.Toolkit.ButtonSpecAny()
        Me.KryptonCheckSet = New ComponentFactory.Krypton.Toolkit.KryptonCheckSet(Me.components)
        Me.page_ConfigFile.SuspendLayout()
        Me.page_PUFFile.SuspendLayout()
        Me.page_ShowDialog.SuspendLayout()
        CType(Me.grpShowUpdateWindow, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpShowUpdateWindow.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpShowUpdateWindow.Panel.SuspendLayout()
        Me.grpShowUpdateWindow.SuspendLayout()
        Me.page_RenameProfile.SuspendLayout()
        Me.page_CachedMode.SuspendLayout()
        CType(Me.cboPFFavorites, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboHeaderMode, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboUpdateMode, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.page_PSTReconnect.SuspendLayout()
        Me.page_Logs.SuspendLayout()
        Me.page_ROH.SuspendLayout()
        CType(Me.grpROHSettings, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpROHSettings.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpROHSettings.Panel.SuspendLayout()
        Me.grpROHSettings.SuspendLayout()
        CType(Me.cboROHAuthenticationMode, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboROHUpdateMode, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.page_RPCEncryption.SuspendLayout()
        Me.page_OSTLocation.SuspendLayout()
        Me.page_Remove_Outlook_Services.SuspendLayout()
        Me.page_Profile_Backup.SuspendLayout()
        Me.page_Pre_Update_Script.SuspendLayout()
        Me.page_Post_Update_Script.SuspendLayout()
        Me.page_OST_Slider.SuspendLayout()
        Me.page_OutlookRunning.SuspendLayout()
        CType(Me.grpOutlookOpenActions, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpOutlookOpenActions.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpOutlookOpenActions.Panel.SuspendLayout()
        Me.grpOutlookOpenActions.SuspendLayout()
        Me.page_OL2016Autodiscover.SuspendLayout()
        Me.page_MailboxDetails.SuspendLayout()
        CType(Me.KryptonPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonPanel.SuspendLayout()
        CType(Me.tabsMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabsMain.SuspendLayout()
        CType(Me.grpConfigurableItems, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpConfigurableItems.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpConfigurableItems.Panel.SuspendLayout()
        Me.grpConfigurableItems.SuspendLayout()
        CType(Me.KryptonCheckSet, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'page_ConfigFile
        '
        Me.page_ConfigFile.Controls.Add(Me.txtConfigFile)
        Me.page_ConfigFile.Controls.Add(Me.KryptonWrapLabel19)
        Me.page_ConfigFile.Controls.Add(Me.btnBrowseConfigFile)
        Me.page_ConfigFile.Controls.Add(Me.txtConfigFilePath)
        Me.page_ConfigFile.Controls.Add(Me.lblConfigFile)
        Me.page_ConfigFile.Location = New System.Drawing.Point(-10000, -10000)
        Me.page_ConfigFile.Name = "page_ConfigFile"
        Me.page_ConfigFile.Padding = New System.Windows.Forms.Padding(4)
        Me.page_ConfigFile.Size = New System.Drawing.Size(295, 606)
        '
        'txtConfigFile
        '
        Me.txtConfigFile.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtConfigFile.Location = New System.Drawing.Point(4, 181)
        Me.txtConfigFile.Multiline = True
        Me.txtConfigFile.Name = "txtConfigFile"
        Me.txtConfigFile.ReadOnly = True
        Me.txtConfigFile.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtConfigFile.Size = New System.Drawing.Size(287, 421)
        Me.txtConfigFile.TabIndex = 2
        Me.txtConfigFile.WordWrap = False
        '
        'KryptonWrapLabel19
        '
        Me.KryptonWrapLabel19.AutoSize = False
        Me.KryptonWrapLabel19.Dock = System.Windows.Forms.DockStyle.Top
        Me.KryptonWrapLabel19.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel19.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.KryptonWrapLabel19.Location = New System.Drawing.Point(4, 147)
        Me.KryptonWrapLabel19.Name = "KryptonWrapLabel19"
        Me.KryptonWrapLabel19.Size = New System.Drawing.Size(287, 34)
        Me.KryptonWrapLabel19.StateCommon.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel19.Text = "Currently loaded config:"
        Me.KryptonWrapLabel19.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'btnBrowseConfigFile
        '
        Me.btnBrowseConfigFile.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnBrowseConfigFile.Location = New System.Drawing.Point(4, 122)
        Me.btnBrowseConfigFile.Name = "btnBrowseConfigFile"
        Me.btnBrowseConfigFile.Size = New System.Drawing.Size(287, 25)
        Me.btnBrowseConfigFile.TabIndex = 1
        Me.btnBrowseConfigFile.Values.Text = "&Browse for existing config file"
        '
        'txtConfigFilePath
        '
        Me.txtConfigFilePath.BackColor = System.Drawing.Color.Transparent
        Me.txtConfigFilePath.CaptionFixedWidth = False
        Me.txtConfigFilePath.CaptionWidth = 0
        Me.txtConfigFilePath.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtConfigFilePath.IgnoreOnValidation = False
        Me.txtConfigFilePath.Label = "Config File"
        Me.txtConfigFilePath.Location = New System.Drawing.Point(4, 93)
        Me.txtConfigFilePath.Name = "txtConfigFilePath"
        Me.txtConfigFilePath.ReadOnly = True
        Me.txtConfigFilePath.Size = New System.Drawing.Size(287, 29)
        Me.txtConfigFilePath.TabIndex = 0
        '
        'lblConfigFile
        '
        Me.lblConfigFile.AutoSize = False
        Me.lblConfigFile.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblConfigFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblConfigFile.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.lblConfigFile.Location = New System.Drawing.Point(4, 4)
        Me.lblConfigFile.Name = "lblConfigFile"
        Me.lblConfigFile.Size = New System.Drawing.Size(287, 89)
        Me.lblConfigFile.StateCommon.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblConfigFile.Text = resources.GetString("lblConfigFile.Text")
        '
        'page_PUFFile
        '
        Me.page_PUFFile.Controls.Add(Me.lbl1)
        Me.page_PUFFile.Controls.Add(Me.btnBrowsePUFFile)
        Me.page_PUFFile.Controls.Add(Me.txtPUFFile)
        Me.page_PUFFile.Location = New System.Drawing.Point(-10000, -10000)
        Me.page_PUFFile.Name = "page_PUFFile"
        Me.page_PUFFile.Size = New System.Drawing.Size(295, 606)
        '
        'lbl1
        '
        Me.lbl1.AutoSize = False
        Me.lbl1.Font = New System.Drawing.Font("Segoe UI", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.lbl1.Location = New System.Drawing.Point(6, 91)
        Me.lbl1.Name = "lbl1"
        Me.lbl1.Size = New System.Drawing.Size(285, 329)
        Me.lbl1.Text = resources.GetString("lbl1.Text")
        '
        'btnBrowsePUFFile
        '
        Me.btnBrowsePUFFile.Location = New System.Drawing.Point(121, 57)
        Me.btnBrowsePUFFile.Name = "btnBrowsePUFFile"
        Me.btnBrowsePUFFile.Size = New System.Drawing.Size(170, 25)
        Me.btnBrowsePUFFile.TabIndex = 1
        Me.btnBrowsePUFFile.Values.Text = "Browse/Create .PUF file"
        '
        'txtPUFFile
        '
        Me.txtPUFFile.BackColor = System.Drawing.Color.Transparent
        Me.txtPUFFile.CaptionFixedWidth = False
        Me.txtPUFFile.CaptionWidth = 0
        Me.txtPUFFile.IgnoreOnValidation = False
        Me.txtPUFFile.Label = ".PUF File"
        Me.txtPUFFile.Location = New System.Drawing.Point(6, 22)
        Me.txtPUFFile.Name = "txtPUFFile"
        Me.txtPUFFile.ReadOnly = True
        Me.txtPUFFile.Size = New System.Drawing.Size(285, 29)
        Me.txtPUFFile.TabIndex = 0
        '
        'page_ShowDialog
        '
        Me.page_ShowDialog.Controls.Add(Me.KryptonWrapLabel1)
        Me.page_ShowDialog.Controls.Add(Me.grpShowUpdateWindow)
        Me.page_ShowDialog.Controls.Add(Me.chkShowUpdateWindow)
        Me.page_ShowDialog.Location = New System.Drawing.Point(-10000, -10000)
        Me.page_ShowDialog.Name = "page_ShowDialog"
        Me.page_ShowDialog.Padding = New System.Windows.Forms.Padding(4)
        Me.page_ShowDialog.Size = New System.Drawing.Size(295, 606)
        '
        'KryptonWrapLabel1
        '
        Me.KryptonWrapLabel1.AutoSize = False
        Me.KryptonWrapLabel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.KryptonWrapLabel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.KryptonWrapLabel1.Location = New System.Drawing.Point(4, 243)
        Me.KryptonWrapLabel1.Name = "KryptonWrapLabel1"
        Me.KryptonWrapLabel1.Size = New System.Drawing.Size(287, 359)
        Me.KryptonWrapLabel1.StateCommon.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel1.Text = resources.GetString("KryptonWrapLabel1.Text")
        '
        'grpShowUpdateWindow
        '
        Me.grpShowUpdateWindow.Location = New System.Drawing.Point(30, 43)
        Me.grpShowUpdateWindow.Name = "grpShowUpdateWindow"
        '
        'grpShowUpdateWindow.Panel
        '
        Me.grpShowUpdateWindow.Panel.Controls.Add(Me.optUseDefaultText)
        Me.grpShowUpdateWindow.Panel.Controls.Add(Me.btnBrowseBitmap)
        Me.grpShowUpdateWindow.Panel.Controls.Add(Me.txtBitmapLocation)
        Me.grpShowUpdateWindow.Panel.Controls.Add(Me.txtCustomText)
        Me.grpShowUpdateWindow.Panel.Controls.Add(Me.optUseBitmap)
        Me.grpShowUpdateWindow.Panel.Controls.Add(Me.optUseCustomText)
        Me.grpShowUpdateWindow.Size = New System.Drawing.Size(248, 186)
        Me.grpShowUpdateWindow.TabIndex = 1
        '
        'optUseDefaultText
        '
        Me.optUseDefaultText.Location = New System.Drawing.Point(19, 20)
        Me.optUseDefaultText.Name = "optUseDefaultText"
        Me.optUseDefaultText.Size = New System.Drawing.Size(88, 16)
        Me.optUseDefaultText.TabIndex = 0
        Me.optUseDefaultText.Values.Text = "Use Default Text"
        '
        'btnBrowseBitmap
        '
        Me.btnBrowseBitmap.Location = New System.Drawing.Point(150, 149)
        Me.btnBrowseBitmap.Name = "btnBrowseBitmap"
        Me.btnBrowseBitmap.Size = New System.Drawing.Size(82, 28)
        Me.btnBrowseBitmap.TabIndex = 5
        Me.btnBrowseBitmap.Values.Text = "&Browse"
        '
        'txtBitmapLocation
        '
        Me.txtBitmapLocation.Location = New System.Drawing.Point(35, 123)
        Me.txtBitmapLocation.Name = "txtBitmapLocation"
        Me.txtBitmapLocation.Size = New System.Drawing.Size(197, 16)
        Me.txtBitmapLocation.TabIndex = 4
        '
        'txtCustomText
        '
        Me.txtCustomText.Location = New System.Drawing.Point(35, 59)
        Me.txtCustomText.MaxLength = 256
        Me.txtCustomText.Multiline = True
        Me.txtCustomText.Name = "txtCustomText"
        Me.txtCustomText.Size = New System.Drawing.Size(197, 38)
        Me.txtCustomText.TabIndex = 2
        '
        'optUseBitmap
        '
        Me.optUseBitmap.Location = New System.Drawing.Point(17, 103)
        Me.optUseBitmap.Name = "optUseBitmap"
        Me.optUseBitmap.Size = New System.Drawing.Size(170, 16)
        Me.optUseBitmap.TabIndex = 3
        Me.optUseBitmap.Values.Text = "Use Image File (.bmp, .jpg, .png, .gif)"
        '
        'optUseCustomText
        '
        Me.optUseCustomText.Location = New System.Drawing.Point(19, 40)
        Me.optUseCustomText.Name = "optUseCustomText"
        Me.optUseCustomText.Size = New System.Drawing.Size(90, 16)
        Me.optUseCustomText.TabIndex = 1
        Me.optUseCustomText.Values.Text = "Use Custom Text"
        '
        'chkShowUpdateWindow
        '
        Me.chkShowUpdateWindow.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.chkShowUpdateWindow.Location = New System.Drawing.Point(10, 24)
        Me.chkShowUpdateWindow.Name = "chkShowUpdateWindow"
        Me.chkShowUpdateWindow.Size = New System.Drawing.Size(114, 16)
        Me.chkShowUpdateWindow.TabIndex = 0
        Me.chkShowUpdateWindow.Text = "Show Update Window"
        Me.chkShowUpdateWindow.Values.Text = "Show Update Window"
        '
        'page_RenameProfile
        '
        Me.page_RenameProfile.Controls.Add(Me.KryptonWrapLabel2)
        Me.page_RenameProfile.Controls.Add(Me.chkRenameProfileAfterUpdate)
        Me.page_RenameProfile.Location = New System.Drawing.Point(-10000, -10000)
        Me.page_RenameProfile.Name = "page_RenameProfile"
        Me.page_RenameProfile.Padding = New System.Windows.Forms.Padding(4)
        Me.page_RenameProfile.Size = New System.Drawing.Size(295, 606)
        '
        'KryptonWrapLabel2
        '
        Me.KryptonWrapLabel2.AutoSize = False
        Me.KryptonWrapLabel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.KryptonWrapLabel2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.KryptonWrapLabel2.Location = New System.Drawing.Point(4, 62)
        Me.KryptonWrapLabel2.Name = "KryptonWrapLabel2"
        Me.KryptonWrapLabel2.Size = New System.Drawing.Size(287, 540)
        Me.KryptonWrapLabel2.StateCommon.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel2.Text = resources.GetString("KryptonWrapLabel2.Text")
        '
        'chkRenameProfileAfterUpdate
        '
        Me.chkRenameProfileAfterUpdate.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.chkRenameProfileAfterUpdate.Location = New System.Drawing.Point(58, 31)
        Me.chkRenameProfileAfterUpdate.Name = "chkRenameProfileAfterUpdate"
        Me.chkRenameProfileAfterUpdate.Size = New System.Drawing.Size(138, 16)
        Me.chkRenameProfileAfterUpdate.TabIndex = 0
        Me.chkRenameProfileAfterUpdate.Text = "Rename Profile after Update"
        Me.chkRenameProfileAfterUpdate.Values.Text = "Rename Profile after Update"
        '
        'page_CachedMode
        '
        Me.page_CachedMode.Controls.Add(Me.KryptonLabel2)
        Me.page_CachedMode.Controls.Add(Me.KryptonLabel1)
        Me.page_CachedMode.Controls.Add(Me.cboPFFavorites)
        Me.page_CachedMode.Controls.Add(Me.cboHeaderMode)
        Me.page_CachedMode.Controls.Add(Me.lbl2)
        Me.page_CachedMode.Controls.Add(Me.cboUpdateMode)
        Me.page_CachedMode.Controls.Add(Me.KryptonWrapLabel3)
        Me.page_CachedMode.Location = New System.Drawing.Point(-10000, -10000)
        Me.page_CachedMode.Name = "page_CachedMode"
        Me.page_CachedMode.Padding = New System.Windows.Forms.Padding(8)
        Me.page_CachedMode.Size = New System.Drawing.Size(295, 606)
        '
        'KryptonLabel2
        '
        Me.KryptonLabel2.Location = New System.Drawing.Point(50, 92)
        Me.KryptonLabel2.Name = "KryptonLabel2"
        Me.KryptonLabel2.Size = New System.Drawing.Size(58, 16)
        Me.KryptonLabel2.TabIndex = 4
        Me.KryptonLabel2.Values.Text = "PF Favorites"
        '
        'KryptonLabel1
        '
        Me.KryptonLabel1.Location = New System.Drawing.Point(40, 65)
        Me.KryptonLabel1.Name = "KryptonLabel1"
        Me.KryptonLabel1.Size = New System.Drawing.Size(66, 16)
        Me.KryptonLabel1.TabIndex = 2
        Me.KryptonLabel1.Values.Text = "Header Mode"
        '
        'cboPFFavorites
        '
        Me.cboPFFavorites.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPFFavorites.DropDownWidth = 121
        Me.cboPFFavorites.Items.AddRange(New Object() {"Default", "Download PF Favorites", "Do not download PF Favorites"})
        Me.cboPFFavorites.Location = New System.Drawing.Point(133, 91)
        Me.cboPFFavorites.Name = "cboPFFavorites"
        Me.cboPFFavorites.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2007Blue
        Me.cboPFFavorites.Size = New System.Drawing.Size(121, 21)
        Me.cboPFFavorites.TabIndex = 5
        Me.cboPFFavorites.Text = "Default"
        '
        'cboHeaderMode
        '
        Me.cboHeaderMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboHeaderMode.DropDownWidth = 121
        Me.cboHeaderMode.Items.AddRange(New Object() {"Default", "Headers Only", "Headers then Full Bodies", "Full Message"})
        Me.cboHeaderMode.Location = New System.Drawing.Point(133, 64)
        Me.cboHeaderMode.Name = "cboHeaderMode"
        Me.cboHeaderMode.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2007Blue
        Me.cboHeaderMode.Size = New System.Drawing.Size(121, 21)
        Me.cboHeaderMode.TabIndex = 3
        Me.cboHeaderMode.Text = "Default"
        '
        'lbl2
        '
        Me.lbl2.Location = New System.Drawing.Point(40, 38)
        Me.lbl2.Name = "lbl2"
        Me.lbl2.Size = New System.Drawing.Size(66, 16)
        Me.lbl2.TabIndex = 0
        Me.lbl2.Values.Text = "Update Mode"
        '
        'cboUpdateMode
        '
        Me.cboUpdateMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboUpdateMode.DropDownWidth = 121
        Me.cboUpdateMode.Items.AddRange(New Object() {"Preserve Existing", "Force On", "Force Off", "Remove"})
        Me.cboUpdateMode.Location = New System.Drawing.Point(133, 37)
        Me.cboUpdateMode.Name = "cboUpdateMode"
        Me.cboUpdateMode.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2007Blue
        Me.cboUpdateMode.Size = New System.Drawing.Size(121, 21)
        Me.cboUpdateMode.TabIndex = 1
        Me.cboUpdateMode.Text = "Preserve Existing"
        '
        'KryptonWrapLabel3
        '
        Me.KryptonWrapLabel3.AutoSize = False
        Me.KryptonWrapLabel3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.KryptonWrapLabel3.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.KryptonWrapLabel3.Location = New System.Drawing.Point(8, 120)
        Me.KryptonWrapLabel3.Name = "KryptonWrapLabel3"
        Me.KryptonWrapLabel3.Size = New System.Drawing.Size(279, 478)
        Me.KryptonWrapLabel3.StateCommon.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel3.Text = resources.GetString("KryptonWrapLabel3.Text")
        '
        'page_PSTReconnect
        '
        Me.page_PSTReconnect.Controls.Add(Me.btnBrowsePSTFolder)
        Me.page_PSTReconnect.Controls.Add(Me.KryptonWrapLabel9)
        Me.page_PSTReconnect.Controls.Add(Me.KryptonWrapLabel4)
        Me.page_PSTReconnect.Controls.Add(Me.chkCopyPSTLocallyBeforeReconnect)
        Me.page_PSTReconnect.Controls.Add(Me.txtPSTLocation)
        Me.page_PSTReconnect.Location = New System.Drawing.Point(-10000, -10000)
        Me.page_PSTReconnect.Name = "page_PSTReconnect"
        Me.page_PSTReconnect.Padding = New System.Windows.Forms.Padding(4)
        Me.page_PSTReconnect.Size = New System.Drawing.Size(295, 606)
        '
        'btnBrowsePSTFolder
        '
        Me.btnBrowsePSTFolder.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnBrowsePSTFolder.Location = New System.Drawing.Point(139, 87)
        Me.btnBrowsePSTFolder.Name = "btnBrowsePSTFolder"
        Me.btnBrowsePSTFolder.Size = New System.Drawing.Size(144, 25)
        Me.btnBrowsePSTFolder.TabIndex = 1
        Me.btnBrowsePSTFolder.Values.Text = "&Browse for PST Folder"
        '
        'KryptonWrapLabel9
        '
        Me.KryptonWrapLabel9.AutoSize = False
        Me.KryptonWrapLabel9.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.KryptonWrapLabel9.Location = New System.Drawing.Point(17, 65)
        Me.KryptonWrapLabel9.Name = "KryptonWrapLabel9"
        Me.KryptonWrapLabel9.Size = New System.Drawing.Size(266, 28)
        Me.KryptonWrapLabel9.StateCommon.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel9.Text = "Note:  You can enter a path before browsing to start the dialog at that location"
        '
        'KryptonWrapLabel4
        '
        Me.KryptonWrapLabel4.AutoSize = False
        Me.KryptonWrapLabel4.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.KryptonWrapLabel4.Font = New System.Drawing.Font("Segoe UI", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.KryptonWrapLabel4.Location = New System.Drawing.Point(4, 201)
        Me.KryptonWrapLabel4.Name = "KryptonWrapLabel4"
        Me.KryptonWrapLabel4.Size = New System.Drawing.Size(287, 401)
        Me.KryptonWrapLabel4.Text = resources.GetString("KryptonWrapLabel4.Text")
        '
        'chkCopyPSTLocallyBeforeReconnect
        '
        Me.chkCopyPSTLocallyBeforeReconnect.Enabled = False
        Me.chkCopyPSTLocallyBeforeReconnect.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.chkCopyPSTLocallyBeforeReconnect.Location = New System.Drawing.Point(18, 122)
        Me.chkCopyPSTLocallyBeforeReconnect.Name = "chkCopyPSTLocallyBeforeReconnect"
        Me.chkCopyPSTLocallyBeforeReconnect.Size = New System.Drawing.Size(162, 16)
        Me.chkCopyPSTLocallyBeforeReconnect.TabIndex = 2
        Me.chkCopyPSTLocallyBeforeReconnect.Text = "Copy PST locally before reconnect"
        Me.chkCopyPSTLocallyBeforeReconnect.Values.Text = "Copy PST locally before reconnect"
        '
        'txtPSTLocation
        '
        Me.txtPSTLocation.BackColor = System.Drawing.Color.Transparent
        Me.txtPSTLocation.CaptionFixedWidth = False
        Me.txtPSTLocation.CaptionWidth = 0
        Me.txtPSTLocation.IgnoreOnValidation = False
        Me.txtPSTLocation.Label = "PST Location"
        Me.txtPSTLocation.Location = New System.Drawing.Point(14, 34)
        Me.txtPSTLocation.Name = "txtPSTLocation"
        Me.txtPSTLocation.ReadOnly = False
        Me.txtPSTLocation.Size = New System.Drawing.Size(269, 29)
        Me.txtPSTLocation.TabIndex = 0
        '
        'page_Logs
        '
        Me.page_Logs.Controls.Add(Me.KryptonWrapLabel5)
        Me.page_Logs.Controls.Add(Me.btnBrowseLogsPath)
        Me.page_Logs.Controls.Add(Me.txtLogsPath)
        Me.page_Logs.Controls.Add(Me.KryptonWrapLabel10)
        Me.page_Logs.Location = New System.Drawing.Point(-10000, -10000)
        Me.page_Logs.Name = "page_Logs"
        Me.page_Logs.Padding = New System.Windows.Forms.Padding(4)
        Me.page_Logs.Size = New System.Drawing.Size(295, 606)
        '
        'KryptonWrapLabel5
        '
        Me.KryptonWrapLabel5.AutoSize = False
        Me.KryptonWrapLabel5.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.KryptonWrapLabel5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.KryptonWrapLabel5.Location = New System.Drawing.Point(4, 122)
        Me.KryptonWrapLabel5.Name = "KryptonWrapLabel5"
        Me.KryptonWrapLabel5.Size = New System.Drawing.Size(287, 480)
        Me.KryptonWrapLabel5.StateCommon.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel5.Text = resources.GetString("KryptonWrapLabel5.Text")
        '
        'btnBrowseLogsPath
        '
        Me.btnBrowseLogsPath.Location = New System.Drawing.Point(124, 85)
        Me.btnBrowseLogsPath.Name = "btnBrowseLogsPath"
        Me.btnBrowseLogsPath.Size = New System.Drawing.Size(159, 25)
        Me.btnBrowseLogsPath.TabIndex = 1
        Me.btnBrowseLogsPath.Values.Text = "&Browse for Logs folder"
        Me.btnBrowseLogsPath.Visible = False
        '
        'txtLogsPath
        '
        Me.txtLogsPath.BackColor = System.Drawing.Color.Transparent
        Me.txtLogsPath.CaptionFixedWidth = False
        Me.txtLogsPath.CaptionWidth = 0
        Me.txtLogsPath.IgnoreOnValidation = False
        Me.txtLogsPath.Label = "Logs Path"
        Me.txtLogsPath.Location = New System.Drawing.Point(14, 37)
        Me.txtLogsPath.Name = "txtLogsPath"
        Me.txtLogsPath.ReadOnly = True
        Me.txtLogsPath.Size = New System.Drawing.Size(269, 29)
        Me.txtLogsPath.TabIndex = 0
        '
        'KryptonWrapLabel10
        '
        Me.KryptonWrapLabel10.AutoSize = False
        Me.KryptonWrapLabel10.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.KryptonWrapLabel10.Location = New System.Drawing.Point(14, 69)
        Me.KryptonWrapLabel10.Name = "KryptonWrapLabel10"
        Me.KryptonWrapLabel10.Size = New System.Drawing.Size(269, 28)
        Me.KryptonWrapLabel10.StateCommon.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel10.Text = "Note:  You can enter a path before browsing to start the dialog at that location"
        '
        'page_ROH
        '
        Me.page_ROH.Controls.Add(Me.KryptonWrapLabel7)
        Me.page_ROH.Controls.Add(Me.grpROHSettings)
        Me.page_ROH.Controls.Add(Me.KryptonLabel3)
        Me.page_ROH.Controls.Add(Me.cboROHUpdateMode)
        Me.page_ROH.Location = New System.Drawing.Point(-10000, -10000)
        Me.page_ROH.Name = "page_ROH"
        Me.page_ROH.Padding = New System.Windows.Forms.Padding(4)
        Me.page_ROH.Size = New System.Drawing.Size(295, 606)
        '
        'KryptonWrapLabel7
        '
        Me.KryptonWrapLabel7.AutoSize = False
        Me.KryptonWrapLabel7.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.KryptonWrapLabel7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.KryptonWrapLabel7.Location = New System.Drawing.Point(4, 356)
        Me.KryptonWrapLabel7.Name = "KryptonWrapLabel7"
        Me.KryptonWrapLabel7.Size = New System.Drawing.Size(287, 246)
        Me.KryptonWrapLabel7.StateCommon.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel7.Text = resources.GetString("KryptonWrapLabel7.Text")
        '
        'grpROHSettings
        '
        Me.grpROHSettings.Enabled = False
        Me.grpROHSettings.Location = New System.Drawing.Point(18, 68)
        Me.grpROHSettings.Name = "grpROHSettings"
        '
        'grpROHSettings.Panel
        '
        Me.grpROHSettings.Panel.Controls.Add(Me.txtExchangeProxyServer)
        Me.grpROHSettings.Panel.Controls.Add(Me.txtExchangePrincipalName)
        Me.grpROHSettings.Panel.Controls.Add(Me.chkROHModeEnabled)
        Me.grpROHSettings.Panel.Controls.Add(Me.lblExchangePrincipalName)
        Me.grpROHSettings.Panel.Controls.Add(Me.KryptonLabel5)
        Me.grpROHSettings.Panel.Controls.Add(Me.cboROHAuthenticationMode)
        Me.grpROHSettings.Panel.Controls.Add(Me.KryptonLabel4)
        Me.grpROHSettings.Panel.Controls.Add(Me.chkHTTPonSlow)
        Me.grpROHSettings.Panel.Controls.Add(Me.chkUseSSLOnly)
        Me.grpROHSettings.Panel.Controls.Add(Me.chkHTTPonFast)
        Me.grpROHSettings.Panel.Controls.Add(Me.chkUseExchangePrincipalName)
        Me.grpROHSettings.Size = New System.Drawing.Size(257, 283)
        Me.grpROHSettings.TabIndex = 2
        '
        'txtExchangeProxyServer
        '
        Me.txtExchangeProxyServer.BackColor = System.Drawing.Color.Transparent
        Me.txtExchangeProxyServer.CaptionFixedWidth = True
        Me.txtExchangeProxyServer.CaptionWidth = 0
        Me.txtExchangeProxyServer.IgnoreOnValidation = False
        Me.txtExchangeProxyServer.Label = ""
        Me.txtExchangeProxyServer.Location = New System.Drawing.Point(11, 54)
        Me.txtExchangeProxyServer.Name = "txtExchangeProxyServer"
        Me.txtExchangeProxyServer.ReadOnly = False
        Me.txtExchangeProxyServer.Size = New System.Drawing.Size(234, 29)
        Me.txtExchangeProxyServer.TabIndex = 2
        '
        'txtExchangePrincipalName
        '
        Me.txtExchangePrincipalName.BackColor = System.Drawing.Color.Transparent
        Me.txtExchangePrincipalName.CaptionFixedWidth = True
        Me.txtExchangePrincipalName.CaptionWidth = 0
        Me.txtExchangePrincipalName.Enabled = False
        Me.txtExchangePrincipalName.IgnoreOnValidation = False
        Me.txtExchangePrincipalName.Label = ""
        Me.txtExchangePrincipalName.Location = New System.Drawing.Point(24, 153)
        Me.txtExchangePrincipalName.Name = "txtExchangePrincipalName"
        Me.txtExchangePrincipalName.ReadOnly = False
        Me.txtExchangePrincipalName.Size = New System.Drawing.Size(221, 29)
        Me.txtExchangePrincipalName.TabIndex = 6
        '
        'chkROHModeEnabled
        '
        Me.chkROHModeEnabled.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.chkROHModeEnabled.Location = New System.Drawing.Point(12, 10)
        Me.chkROHModeEnabled.Name = "chkROHModeEnabled"
        Me.chkROHModeEnabled.Size = New System.Drawing.Size(103, 16)
        Me.chkROHModeEnabled.TabIndex = 0
        Me.chkROHModeEnabled.Text = "ROH Mode Enabled"
        Me.chkROHModeEnabled.Values.Text = "ROH Mode Enabled"
        '
        'lblExchangePrincipalName
        '
        Me.lblExchangePrincipalName.Location = New System.Drawing.Point(24, 134)
        Me.lblExchangePrincipalName.Name = "lblExchangePrincipalName"
        Me.lblExchangePrincipalName.Size = New System.Drawing.Size(113, 16)
        Me.lblExchangePrincipalName.TabIndex = 5
        Me.lblExchangePrincipalName.Values.Text = "Exchange Principal Name"
        '
        'KryptonLabel5
        '
        Me.KryptonLabel5.Location = New System.Drawing.Point(11, 36)
        Me.KryptonLabel5.Name = "KryptonLabel5"
        Me.KryptonLabel5.Size = New System.Drawing.Size(101, 16)
        Me.KryptonLabel5.TabIndex = 1
        Me.KryptonLabel5.Values.Text = "Exchange Proxy Server"
        '
        'cboROHAuthenticationMode
        '
        Me.cboROHAuthenticationMode.DropDownHeight = 75
        Me.cboROHAuthenticationMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboROHAuthenticationMode.DropDownWidth = 250
        Me.cboROHAuthenticationMode.Items.AddRange(New Object() {"Basic", "NTLM", "Negotiate (Exchange 2013 Only)"})
        Me.cboROHAuthenticationMode.Location = New System.Drawing.Point(154, 250)
        Me.cboROHAuthenticationMode.Name = "cboROHAuthenticationMode"
        Me.cboROHAuthenticationMode.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2007Blue
        Me.cboROHAuthenticationMode.Size = New System.Drawing.Size(91, 21)
        Me.cboROHAuthenticationMode.TabIndex = 10
        Me.cboROHAuthenticationMode.Text = "NTLM"
        '
        'KryptonLabel4
        '
        Me.KryptonLabel4.Location = New System.Drawing.Point(6, 252)
        Me.KryptonLabel4.Name = "KryptonLabel4"
        Me.KryptonLabel4.Size = New System.Drawing.Size(96, 16)
        Me.KryptonLabel4.TabIndex = 9
        Me.KryptonLabel4.Values.Text = "Authentication Mode"
        '
        'chkHTTPonSlow
        '
        Me.chkHTTPonSlow.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.chkHTTPonSlow.Location = New System.Drawing.Point(12, 224)
        Me.chkHTTPonSlow.Name = "chkHTTPonSlow"
        Me.chkHTTPonSlow.Size = New System.Drawing.Size(178, 16)
        Me.chkHTTPonSlow.TabIndex = 8
        Me.chkHTTPonSlow.Text = "Connect HTTP First On Slow Networks"
        Me.chkHTTPonSlow.Values.Text = "Connect HTTP First On Slow Networks"
        '
        'chkUseSSLOnly
        '
        Me.chkUseSSLOnly.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.chkUseSSLOnly.Location = New System.Drawing.Point(12, 96)
        Me.chkUseSSLOnly.Name = "chkUseSSLOnly"
        Me.chkUseSSLOnly.Size = New System.Drawing.Size(76, 16)
        Me.chkUseSSLOnly.TabIndex = 3
        Me.chkUseSSLOnly.Text = "Use SSL Only"
        Me.chkUseSSLOnly.Values.Text = "Use SSL Only"
        '
        'chkHTTPonFast
        '
        Me.chkHTTPonFast.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.chkHTTPonFast.Location = New System.Drawing.Point(12, 204)
        Me.chkHTTPonFast.Name = "chkHTTPonFast"
        Me.chkHTTPonFast.Size = New System.Drawing.Size(175, 16)
        Me.chkHTTPonFast.TabIndex = 7
        Me.chkHTTPonFast.Text = "Connect HTTP First On Fast Networks"
        Me.chkHTTPonFast.Values.Text = "Connect HTTP First On Fast Networks"
        '
        'chkUseExchangePrincipalName
        '
        Me.chkUseExchangePrincipalName.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.chkUseExchangePrincipalName.Location = New System.Drawing.Point(12, 116)
        Me.chkUseExchangePrincipalName.Name = "chkUseExchangePrincipalName"
        Me.chkUseExchangePrincipalName.Size = New System.Drawing.Size(143, 16)
        Me.chkUseExchangePrincipalName.TabIndex = 4
        Me.chkUseExchangePrincipalName.Text = "Use Exchange Principal Name"
        Me.chkUseExchangePrincipalName.Values.Text = "Use Exchange Principal Name"
        '
        'KryptonLabel3
        '
        Me.KryptonLabel3.Location = New System.Drawing.Point(29, 28)
        Me.KryptonLabel3.Name = "KryptonLabel3"
        Me.KryptonLabel3.Size = New System.Drawing.Size(66, 16)
        Me.KryptonLabel3.TabIndex = 0
        Me.KryptonLabel3.Values.Text = "Update Mode"
        '
        'cboROHUpdateMode
        '
        Me.cboROHUpdateMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboROHUpdateMode.DropDownWidth = 121
        Me.cboROHUpdateMode.Items.AddRange(New Object() {"<Not Configured>", "Force ROH Mode", "Force Standard Mode", "Only If Already ROH", "Skip If Already ROH"})
        Me.cboROHUpdateMode.Location = New System.Drawing.Point(123, 28)
        Me.cboROHUpdateMode.Name = "cboROHUpdateMode"
        Me.cboROHUpdateMode.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2007Blue
        Me.cboROHUpdateMode.Size = New System.Drawing.Size(147, 21)
        Me.cboROHUpdateMode.TabIndex = 1
        Me.cboROHUpdateMode.Text = "<Not Configured>"
        '
        'page_RPCEncryption
        '
        Me.page_RPCEncryption.Controls.Add(Me.KryptonWrapLabelThisOptionIsMostCommonlyUsedForOffice365Connections)
        Me.page_RPCEncryption.Controls.Add(Me.chkMapiAuthAnon)
        Me.page_RPCEncryption.Controls.Add(Me.KryptonWrapLabel8)
        Me.page_RPCEncryption.Controls.Add(Me.optRPCEncryptForceOff)
        Me.page_RPCEncryption.Controls.Add(Me.optRPCEncryptForceOn)
        Me.page_RPCEncryption.Controls.Add(Me.optRPCEncryptDefault)
        Me.page_RPCEncryption.Location = New System.Drawing.Point(-10000, -10000)
        Me.page_RPCEncryption.Name = "page_RPCEncryption"
        Me.page_RPCEncryption.Padding = New System.Windows.Forms.Padding(4)
        Me.page_RPCEncryption.Size = New System.Drawing.Size(295, 606)
        '
        'KryptonWrapLabelThisOptionIsMostCommonlyUsedForOffice365Connections
        '
        Me.KryptonWrapLabelThisOptionIsMostCommonlyUsedForOffice365Connections.AutoSize = False
        Me.KryptonWrapLabelThisOptionIsMostCommonlyUsedForOffice365Connections.Font = New System.Drawing.Font("Segoe UI", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabelThisOptionIsMostCommonlyUsedForOffice365Connections.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.KryptonWrapLabelThisOptionIsMostCommonlyUsedForOffice365Connections.Location = New System.Drawing.Point(74, 138)
        Me.KryptonWrapLabelThisOptionIsMostCommonlyUsedForOffice365Connections.Name = "KryptonWrapLabelThisOptionIsMostCommonlyUsedForOffice365Connections"
        Me.KryptonWrapLabelThisOptionIsMostCommonlyUsedForOffice365Connections.Size = New System.Drawing.Size(157, 32)
        Me.KryptonWrapLabelThisOptionIsMostCommonlyUsedForOffice365Connections.Text = "This option is most commonly used for Office365 connections."
        '
        'chkMapiAuthAnon
        '
        Me.chkMapiAuthAnon.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.chkMapiAuthAnon.Location = New System.Drawing.Point(56, 123)
        Me.chkMapiAuthAnon.Name = "chkMapiAuthAnon"
        Me.chkMapiAuthAnon.Size = New System.Drawing.Size(176, 16)
        Me.chkMapiAuthAnon.TabIndex = 3
        Me.chkMapiAuthAnon.Text = "Use MAPI Anonymous Authentication"
        Me.chkMapiAuthAnon.Values.Text = "Use MAPI Anonymous Authentication"
        '
        'KryptonWrapLabel8
        '
        Me.KryptonWrapLabel8.AutoSize = False
        Me.KryptonWrapLabel8.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.KryptonWrapLabel8.Font = New System.Drawing.Font("Segoe UI", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.KryptonWrapLabel8.Location = New System.Drawing.Point(4, 205)
        Me.KryptonWrapLabel8.Name = "KryptonWrapLabel8"
        Me.KryptonWrapLabel8.Size = New System.Drawing.Size(287, 397)
        Me.KryptonWrapLabel8.Text = resources.GetString("KryptonWrapLabel8.Text")
        '
        'optRPCEncryptForceOff
        '
        Me.optRPCEncryptForceOff.Location = New System.Drawing.Point(59, 81)
        Me.optRPCEncryptForceOff.Name = "optRPCEncryptForceOff"
        Me.optRPCEncryptForceOff.Size = New System.Drawing.Size(59, 16)
        Me.optRPCEncryptForceOff.TabIndex = 2
        Me.optRPCEncryptForceOff.Values.Text = "Force Off"
        '
        'optRPCEncryptForceOn
        '
        Me.optRPCEncryptForceOn.Location = New System.Drawing.Point(59, 61)
        Me.optRPCEncryptForceOn.Name = "optRPCEncryptForceOn"
        Me.optRPCEncryptForceOn.Size = New System.Drawing.Size(59, 16)
        Me.optRPCEncryptForceOn.TabIndex = 1
        Me.optRPCEncryptForceOn.Values.Text = "Force On"
        '
        'optRPCEncryptDefault
        '
        Me.optRPCEncryptDefault.Location = New System.Drawing.Point(59, 41)
        Me.optRPCEncryptDefault.Name = "optRPCEncryptDefault"
        Me.optRPCEncryptDefault.Size = New System.Drawing.Size(138, 16)
        Me.optRPCEncryptDefault.TabIndex = 0
        Me.optRPCEncryptDefault.Values.Text = "Default - setting is left 'as-is'"
        '
        'page_OSTLocation
        '
        Me.page_OSTLocation.Controls.Add(Me.optOSTLocationCustom)
        Me.page_OSTLocation.Controls.Add(Me.optOSTLocationDefault)
        Me.page_OSTLocation.Controls.Add(Me.KryptonWrapLabel13)
        Me.page_OSTLocation.Controls.Add(Me.KryptonWrapLabel11)
        Me.page_OSTLocation.Controls.Add(Me.KryptonWrapLabel12)
        Me.page_OSTLocation.Controls.Add(Me.chkOSTLocationUseCurrent)
        Me.page_OSTLocation.Controls.Add(Me.txtOSTLocation)
        Me.page_OSTLocation.Location = New System.Drawing.Point(-10000, -10000)
        Me.page_OSTLocation.Name = "page_OSTLocation"
        Me.page_OSTLocation.Padding = New System.Windows.Forms.Padding(4)
        Me.page_OSTLocation.Size = New System.Drawing.Size(295, 606)
        '
        'optOSTLocationCustom
        '
        Me.optOSTLocationCustom.Location = New System.Drawing.Point(8, 101)
        Me.optOSTLocationCustom.Name = "optOSTLocationCustom"
        Me.optOSTLocationCustom.Size = New System.Drawing.Size(190, 16)
        Me.optOSTLocationCustom.StateCommon.ShortText.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optOSTLocationCustom.TabIndex = 2
        Me.optOSTLocationCustom.Values.Text = "Specify the location of the OST file"
        '
        'optOSTLocationDefault
        '
        Me.optOSTLocationDefault.Checked = True
        Me.optOSTLocationDefault.Location = New System.Drawing.Point(8, 81)
        Me.optOSTLocationDefault.Name = "optOSTLocationDefault"
        Me.optOSTLocationDefault.Size = New System.Drawing.Size(259, 16)
        Me.optOSTLocationDefault.StateCommon.ShortText.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optOSTLocationDefault.TabIndex = 1
        Me.optOSTLocationDefault.Values.Text = "Use default location under user's windows profile"
        '
        'KryptonWrapLabel13
        '
        Me.KryptonWrapLabel13.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.KryptonWrapLabel13.Location = New System.Drawing.Point(41, 58)
        Me.KryptonWrapLabel13.Name = "KryptonWrapLabel13"
        Me.KryptonWrapLabel13.Size = New System.Drawing.Size(200, 12)
        Me.KryptonWrapLabel13.StateCommon.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel13.Text = "---------------------- OTHERWISE -----------------------"
        '
        'KryptonWrapLabel11
        '
        Me.KryptonWrapLabel11.AutoSize = False
        Me.KryptonWrapLabel11.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.KryptonWrapLabel11.Location = New System.Drawing.Point(16, 154)
        Me.KryptonWrapLabel11.Name = "KryptonWrapLabel11"
        Me.KryptonWrapLabel11.Size = New System.Drawing.Size(266, 28)
        Me.KryptonWrapLabel11.StateCommon.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel11.Text = "Note:  You can enter environment %variables% in the path if needed"
        '
        'KryptonWrapLabel12
        '
        Me.KryptonWrapLabel12.AutoSize = False
        Me.KryptonWrapLabel12.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.KryptonWrapLabel12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.KryptonWrapLabel12.Location = New System.Drawing.Point(4, 196)
        Me.KryptonWrapLabel12.Name = "KryptonWrapLabel12"
        Me.KryptonWrapLabel12.Size = New System.Drawing.Size(287, 406)
        Me.KryptonWrapLabel12.StateCommon.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel12.Text = resources.GetString("KryptonWrapLabel12.Text")
        '
        'chkOSTLocationUseCurrent
        '
        Me.chkOSTLocationUseCurrent.Checked = True
        Me.chkOSTLocationUseCurrent.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkOSTLocationUseCurrent.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.chkOSTLocationUseCurrent.Location = New System.Drawing.Point(8, 37)
        Me.chkOSTLocationUseCurrent.Name = "chkOSTLocationUseCurrent"
        Me.chkOSTLocationUseCurrent.Size = New System.Drawing.Size(278, 16)
        Me.chkOSTLocationUseCurrent.StateCommon.ShortText.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkOSTLocationUseCurrent.TabIndex = 0
        Me.chkOSTLocationUseCurrent.Text = "Use location of the current OST file first, if one exists"
        Me.chkOSTLocationUseCurrent.Values.Text = "Use location of the current OST file first, if one exists"
        '
        'txtOSTLocation
        '
        Me.txtOSTLocation.BackColor = System.Drawing.Color.Transparent
        Me.txtOSTLocation.CaptionFixedWidth = False
        Me.txtOSTLocation.CaptionWidth = 0
        Me.txtOSTLocation.Enabled = False
        Me.txtOSTLocation.IgnoreOnValidation = False
        Me.txtOSTLocation.Label = "OST Location"
        Me.txtOSTLocation.Location = New System.Drawing.Point(13, 123)
        Me.txtOSTLocation.Name = "txtOSTLocation"
        Me.txtOSTLocation.ReadOnly = False
        Me.txtOSTLocation.Size = New System.Drawing.Size(269, 29)
        Me.txtOSTLocation.TabIndex = 3
        '
        'page_Remove_Outlook_Services
        '
        Me.page_Remove_Outlook_Services.Controls.Add(Me.KryptonWrapLabel15)
        Me.page_Remove_Outlook_Services.Controls.Add(Me.txtServicesToRemove)
        Me.page_Remove_Outlook_Services.Location = New System.Drawing.Point(-10000, -10000)
        Me.page_Remove_Outlook_Services.Name = "page_Remove_Outlook_Services"
        Me.page_Remove_Outlook_Services.Padding = New System.Windows.Forms.Padding(4)
        Me.page_Remove_Outlook_Services.Size = New System.Drawing.Size(295, 606)
        '
        'KryptonWrapLabel15
        '
        Me.KryptonWrapLabel15.AutoSize = False
        Me.KryptonWrapLabel15.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.KryptonWrapLabel15.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.KryptonWrapLabel15.Location = New System.Drawing.Point(4, 81)
        Me.KryptonWrapLabel15.Name = "KryptonWrapLabel15"
        Me.KryptonWrapLabel15.Size = New System.Drawing.Size(287, 521)
        Me.KryptonWrapLabel15.StateCommon.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel15.Text = resources.GetString("KryptonWrapLabel15.Text")
        '
        'txtServicesToRemove
        '
        Me.txtServicesToRemove.BackColor = System.Drawing.Color.Transparent
        Me.txtServicesToRemove.CaptionFixedWidth = False
        Me.txtServicesToRemove.CaptionWidth = 0
        Me.txtServicesToRemove.IgnoreOnValidation = False
        Me.txtServicesToRemove.Label = "Service Names"
        Me.txtServicesToRemove.Location = New System.Drawing.Point(14, 39)
        Me.txtServicesToRemove.Name = "txtServicesToRemove"
        Me.txtServicesToRemove.ReadOnly = False
        Me.txtServicesToRemove.Size = New System.Drawing.Size(269, 29)
        Me.txtServicesToRemove.TabIndex = 0
        '
        'page_Profile_Backup
        '
        Me.page_Profile_Backup.Controls.Add(Me.KryptonWrapLabel16)
        Me.page_Profile_Backup.Controls.Add(Me.KryptonWrapLabel14)
        Me.page_Profile_Backup.Controls.Add(Me.chkDoMapiBackup)
        Me.page_Profile_Backup.Controls.Add(Me.chkDoRegBackup)
        Me.page_Profile_Backup.Location = New System.Drawing.Point(-10000, -10000)
        Me.page_Profile_Backup.Name = "page_Profile_Backup"
        Me.page_Profile_Backup.Size = New System.Drawing.Size(295, 606)
        '
        'KryptonWrapLabel16
        '
        Me.KryptonWrapLabel16.AutoSize = False
        Me.KryptonWrapLabel16.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel16.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.KryptonWrapLabel16.Location = New System.Drawing.Point(35, 299)
        Me.KryptonWrapLabel16.Name = "KryptonWrapLabel16"
        Me.KryptonWrapLabel16.Size = New System.Drawing.Size(244, 132)
        Me.KryptonWrapLabel16.StateCommon.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel16.Text = resources.GetString("KryptonWrapLabel16.Text")
        '
        'KryptonWrapLabel14
        '
        Me.KryptonWrapLabel14.AutoSize = False
        Me.KryptonWrapLabel14.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.KryptonWrapLabel14.Location = New System.Drawing.Point(35, 71)
        Me.KryptonWrapLabel14.Name = "KryptonWrapLabel14"
        Me.KryptonWrapLabel14.Size = New System.Drawing.Size(244, 172)
        Me.KryptonWrapLabel14.StateCommon.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel14.Text = resources.GetString("KryptonWrapLabel14.Text")
        '
        'chkDoMapiBackup
        '
        Me.chkDoMapiBackup.AutoSize = False
        Me.chkDoMapiBackup.Checked = True
        Me.chkDoMapiBackup.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDoMapiBackup.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.chkDoMapiBackup.Location = New System.Drawing.Point(16, 252)
        Me.chkDoMapiBackup.Name = "chkDoMapiBackup"
        Me.chkDoMapiBackup.Size = New System.Drawing.Size(257, 39)
        Me.chkDoMapiBackup.StateCommon.ShortText.MultiLine = ComponentFactory.Krypton.Toolkit.InheritBool.[True]
        Me.chkDoMapiBackup.TabIndex = 1
        Me.chkDoMapiBackup.Text = "Make a BACKUP copy of the profile before" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "making chan" & _
    "ges."
        Me.chkDoMapiBackup.Values.Text = "Make a BACKUP copy of the profile before" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "making chan" & _
    "ges."
        '
        'chkDoRegBackup
        '
        Me.chkDoRegBackup.AutoSize = False
        Me.chkDoRegBackup.Checked = True
        Me.chkDoRegBackup.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDoRegBackup.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.chkDoRegBackup.Location = New System.Drawing.Point(16, 31)
        Me.chkDoRegBackup.Name = "chkDoRegBackup"
        Me.chkDoRegBackup.Size = New System.Drawing.Size(263, 38)
        Me.chkDoRegBackup.StateCommon.ShortText.MultiLine = ComponentFactory.Krypton.Toolkit.InheritBool.[True]
        Me.chkDoRegBackup.TabIndex = 0
        Me.chkDoRegBackup.Text = "Backup the original profile as a registry file " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "befor" & _
    "e making changes"
        Me.chkDoRegBackup.Values.Text = "Backup the original profile as a registry file " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "befor" & _
    "e making changes"
        '
        'page_Pre_Update_Script
        '
        Me.page_Pre_Update_Script.Controls.Add(Me.KryptonWrapLabel21)
        Me.page_Pre_Update_Script.Controls.Add(Me.btnBrowsePreScript)
        Me.page_Pre_Update_Script.Controls.Add(Me.btnOpenPreDialog)
        Me.page_Pre_Update_Script.Controls.Add(Me.chkPreScriptWait)
        Me.page_Pre_Update_Script.Controls.Add(Me.txtPreScript)
        Me.page_Pre_Update_Script.Controls.Add(Me.txtPreScriptParameters)
        Me.page_Pre_Update_Script.Controls.Add(Me.KryptonWrapLabel17)
        Me.page_Pre_Update_Script.Location = New System.Drawing.Point(-10000, -10000)
        Me.page_Pre_Update_Script.Name = "page_Pre_Update_Script"
        Me.page_Pre_Update_Script.Size = New System.Drawing.Size(295, 606)
        '
        'KryptonWrapLabel21
        '
        Me.KryptonWrapLabel21.AutoSize = False
        Me.KryptonWrapLabel21.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel21.ForeColor = System.Drawing.Color.Red
        Me.KryptonWrapLabel21.Location = New System.Drawing.Point(4, 425)
        Me.KryptonWrapLabel21.Name = "KryptonWrapLabel21"
        Me.KryptonWrapLabel21.Size = New System.Drawing.Size(286, 172)
        Me.KryptonWrapLabel21.StateCommon.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel21.StateCommon.TextColor = System.Drawing.Color.Red
        Me.KryptonWrapLabel21.Text = resources.GetString("KryptonWrapLabel21.Text")
        '
        'btnBrowsePreScript
        '
        Me.btnBrowsePreScript.Location = New System.Drawing.Point(251, 227)
        Me.btnBrowsePreScript.Name = "btnBrowsePreScript"
        Me.btnBrowsePreScript.Size = New System.Drawing.Size(29, 29)
        Me.btnBrowsePreScript.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.btnBrowsePreScript.StateCommon.Border.Rounding = 0
        Me.btnBrowsePreScript.TabIndex = 3
        Me.btnBrowsePreScript.Values.Image = My.Resources.Resources.folder
        Me.btnBrowsePreScript.Values.Text = ""
        '
        'btnOpenPreDialog
        '
        Me.btnOpenPreDialog.Location = New System.Drawing.Point(11, 196)
        Me.btnOpenPreDialog.Name = "btnOpenPreDialog"
        Me.btnOpenPreDialog.Size = New System.Drawing.Size(146, 25)
        Me.btnOpenPreDialog.TabIndex = 1
        Me.btnOpenPreDialog.Values.Text = "Open Parameter Dialog"
        '
        'chkPreScriptWait
        '
        Me.chkPreScriptWait.AutoSize = False
        Me.chkPreScriptWait.Checked = True
        Me.chkPreScriptWait.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkPreScriptWait.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.chkPreScriptWait.Location = New System.Drawing.Point(11, 302)
        Me.chkPreScriptWait.Name = "chkPreScriptWait"
        Me.chkPreScriptWait.Size = New System.Drawing.Size(246, 29)
        Me.chkPreScriptWait.StateCommon.ShortText.MultiLine = ComponentFactory.Krypton.Toolkit.InheritBool.[True]
        Me.chkPreScriptWait.TabIndex = 5
        Me.chkPreScriptWait.Text = "Wait for script to exit before continuing"
        Me.chkPreScriptWait.Values.Text = "Wait for script to exit before continuing"
        '
        'txtPreScript
        '
        Me.txtPreScript.BackColor = System.Drawing.Color.Transparent
        Me.txtPreScript.CaptionFixedWidth = False
        Me.txtPreScript.CaptionWidth = 0
        Me.txtPreScript.IgnoreOnValidation = False
        Me.txtPreScript.Label = "Script/Program"
        Me.txtPreScript.Location = New System.Drawing.Point(11, 227)
        Me.txtPreScript.Name = "txtPreScript"
        Me.txtPreScript.ReadOnly = False
        Me.txtPreScript.Size = New System.Drawing.Size(234, 29)
        Me.txtPreScript.TabIndex = 2
        '
        'txtPreScriptParameters
        '
        Me.txtPreScriptParameters.BackColor = System.Drawing.Color.Transparent
        Me.txtPreScriptParameters.CaptionFixedWidth = False
        Me.txtPreScriptParameters.CaptionWidth = 0
        Me.txtPreScriptParameters.IgnoreOnValidation = False
        Me.txtPreScriptParameters.Label = "Parameters"
        Me.txtPreScriptParameters.Location = New System.Drawing.Point(11, 262)
        Me.txtPreScriptParameters.Name = "txtPreScriptParameters"
        Me.txtPreScriptParameters.ReadOnly = False
        Me.txtPreScriptParameters.Size = New System.Drawing.Size(269, 29)
        Me.txtPreScriptParameters.TabIndex = 4
        '
        'KryptonWrapLabel17
        '
        Me.KryptonWrapLabel17.AutoSize = False
        Me.KryptonWrapLabel17.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel17.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.KryptonWrapLabel17.Location = New System.Drawing.Point(4, 21)
        Me.KryptonWrapLabel17.Name = "KryptonWrapLabel17"
        Me.KryptonWrapLabel17.Size = New System.Drawing.Size(286, 172)
        Me.KryptonWrapLabel17.StateCommon.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel17.Text = resources.GetString("KryptonWrapLabel17.Text")
        '
        'page_Post_Update_Script
        '
        Me.page_Post_Update_Script.Controls.Add(Me.KryptonWrapLabel20)
        Me.page_Post_Update_Script.Controls.Add(Me.btnBrowsePostScript)
        Me.page_Post_Update_Script.Controls.Add(Me.btnOpenPostDialog)
        Me.page_Post_Update_Script.Controls.Add(Me.chkPostScriptWait)
        Me.page_Post_Update_Script.Controls.Add(Me.txtPostScriptParameters)
        Me.page_Post_Update_Script.Controls.Add(Me.txtPostScript)
        Me.page_Post_Update_Script.Controls.Add(Me.KryptonWrapLabel18)
        Me.page_Post_Update_Script.Location = New System.Drawing.Point(-10000, -10000)
        Me.page_Post_Update_Script.Name = "page_Post_Update_Script"
        Me.page_Post_Update_Script.Size = New System.Drawing.Size(295, 606)
        '
        'KryptonWrapLabel20
        '
        Me.KryptonWrapLabel20.AutoSize = False
        Me.KryptonWrapLabel20.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel20.ForeColor = System.Drawing.Color.Red
        Me.KryptonWrapLabel20.Location = New System.Drawing.Point(4, 425)
        Me.KryptonWrapLabel20.Name = "KryptonWrapLabel20"
        Me.KryptonWrapLabel20.Size = New System.Drawing.Size(286, 172)
        Me.KryptonWrapLabel20.StateCommon.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel20.StateCommon.TextColor = System.Drawing.Color.Red
        Me.KryptonWrapLabel20.Text = resources.GetString("KryptonWrapLabel20.Text")
        '
        'btnBrowsePostScript
        '
        Me.btnBrowsePostScript.Location = New System.Drawing.Point(251, 227)
        Me.btnBrowsePostScript.Name = "btnBrowsePostScript"
        Me.btnBrowsePostScript.Size = New System.Drawing.Size(29, 29)
        Me.btnBrowsePostScript.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.btnBrowsePostScript.StateCommon.Border.Rounding = 0
        Me.btnBrowsePostScript.TabIndex = 2
        Me.btnBrowsePostScript.Values.Image = My.Resources.Resources.folder
        Me.btnBrowsePostScript.Values.Text = ""
        '
        'btnOpenPostDialog
        '
        Me.btnOpenPostDialog.Location = New System.Drawing.Point(11, 196)
        Me.btnOpenPostDialog.Name = "btnOpenPostDialog"
        Me.btnOpenPostDialog.Size = New System.Drawing.Size(153, 25)
        Me.btnOpenPostDialog.TabIndex = 0
        Me.btnOpenPostDialog.Values.Text = "Open Parameter Dialog"
        '
        'chkPostScriptWait
        '
        Me.chkPostScriptWait.AutoSize = False
        Me.chkPostScriptWait.Checked = True
        Me.chkPostScriptWait.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkPostScriptWait.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.chkPostScriptWait.Location = New System.Drawing.Point(11, 302)
        Me.chkPostScriptWait.Name = "chkPostScriptWait"
        Me.chkPostScriptWait.Size = New System.Drawing.Size(246, 22)
        Me.chkPostScriptWait.StateCommon.ShortText.MultiLine = ComponentFactory.Krypton.Toolkit.InheritBool.[True]
        Me.chkPostScriptWait.TabIndex = 4
        Me.chkPostScriptWait.Text = "Wait for script to exit before continuing"
        Me.chkPostScriptWait.Values.Text = "Wait for script to exit before continuing"
        '
        'txtPostScriptParameters
        '
        Me.txtPostScriptParameters.BackColor = System.Drawing.Color.Transparent
        Me.txtPostScriptParameters.CaptionFixedWidth = False
        Me.txtPostScriptParameters.CaptionWidth = 0
        Me.txtPostScriptParameters.IgnoreOnValidation = False
        Me.txtPostScriptParameters.Label = "Parameters"
        Me.txtPostScriptParameters.Location = New System.Drawing.Point(11, 262)
        Me.txtPostScriptParameters.Name = "txtPostScriptParameters"
        Me.txtPostScriptParameters.ReadOnly = False
        Me.txtPostScriptParameters.Size = New System.Drawing.Size(269, 29)
        Me.txtPostScriptParameters.TabIndex = 3
        '
        'txtPostScript
        '
        Me.txtPostScript.BackColor = System.Drawing.Color.Transparent
        Me.txtPostScript.CaptionFixedWidth = False
        Me.txtPostScript.CaptionWidth = 0
        Me.txtPostScript.IgnoreOnValidation = False
        Me.txtPostScript.Label = "Script/Program"
        Me.txtPostScript.Location = New System.Drawing.Point(11, 227)
        Me.txtPostScript.Name = "txtPostScript"
        Me.txtPostScript.ReadOnly = False
        Me.txtPostScript.Size = New System.Drawing.Size(234, 29)
        Me.txtPostScript.TabIndex = 1
        '
        'KryptonWrapLabel18
        '
        Me.KryptonWrapLabel18.AutoSize = False
        Me.KryptonWrapLabel18.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel18.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.KryptonWrapLabel18.Location = New System.Drawing.Point(4, 21)
        Me.KryptonWrapLabel18.Name = "KryptonWrapLabel18"
        Me.KryptonWrapLabel18.Size = New System.Drawing.Size(286, 172)
        Me.KryptonWrapLabel18.StateCommon.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel18.Text = resources.GetString("KryptonWrapLabel18.Text")
        '
        'page_OST_Slider
        '
        Me.page_OST_Slider.Controls.Add(Me.chkPreserveExistingValueFirst)
        Me.page_OST_Slider.Controls.Add(Me.lblOSTage)
        Me.page_OST_Slider.Controls.Add(Me.KryptonLabel8)
        Me.page_OST_Slider.Controls.Add(Me.trkOstAge2016)
        Me.page_OST_Slider.Controls.Add(Me.KryptonLabel10)
        Me.page_OST_Slider.Controls.Add(Me.KryptonLabel7)
        Me.page_OST_Slider.Controls.Add(Me.trkOstAge2013)
        Me.page_OST_Slider.Controls.Add(Me.lblOfflineDataAgeLimitdataOlderThanSelectedRemainsInMailbox)
        Me.page_OST_Slider.Controls.Add(Me.lblOL2013Age)
        Me.page_OST_Slider.Controls.Add(Me.lblOL2016age)
        Me.page_OST_Slider.Location = New System.Drawing.Point(-10000, -10000)
        Me.page_OST_Slider.Name = "page_OST_Slider"
        Me.page_OST_Slider.Size = New System.Drawing.Size(295, 606)
        '
        'chkPreserveExistingValueFirst
        '
        Me.chkPreserveExistingValueFirst.AutoSize = False
        Me.chkPreserveExistingValueFirst.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.chkPreserveExistingValueFirst.Location = New System.Drawing.Point(16, 278)
        Me.chkPreserveExistingValueFirst.Name = "chkPreserveExistingValueFirst"
        Me.chkPreserveExistingValueFirst.Size = New System.Drawing.Size(265, 41)
        Me.chkPreserveExistingValueFirst.StateCommon.LongText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.chkPreserveExistingValueFirst.StateCommon.LongText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.chkPreserveExistingValueFirst.StateCommon.ShortText.Color1 = System.Drawing.Color.DarkOrange
        Me.chkPreserveExistingValueFirst.StateCommon.ShortText.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkPreserveExistingValueFirst.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.chkPreserveExistingValueFirst.StateCommon.ShortText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.chkPreserveExistingValueFirst.TabIndex = 9
        Me.chkPreserveExistingValueFirst.Text = "Preserve Existing Values First"
        Me.chkPreserveExistingValueFirst.Values.ExtraText = "          (if Outlook already has a slider value, keep it)"
        Me.chkPreserveExistingValueFirst.Values.Text = "Preserve Existing Values First"
        '
        'lblOSTage
        '
        Me.lblOSTage.AutoSize = False
        Me.lblOSTage.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOSTage.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.lblOSTage.Location = New System.Drawing.Point(9, 336)
        Me.lblOSTage.Name = "lblOSTage"
        Me.lblOSTage.Size = New System.Drawing.Size(278, 261)
        Me.lblOSTage.StateCommon.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOSTage.Text = resources.GetString("lblOSTage.Text")
        '
        'KryptonLabel8
        '
        Me.KryptonLabel8.Location = New System.Drawing.Point(6, 139)
        Me.KryptonLabel8.Name = "KryptonLabel8"
        Me.KryptonLabel8.Size = New System.Drawing.Size(220, 30)
        Me.KryptonLabel8.StateCommon.LongText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.KryptonLabel8.StateCommon.LongText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.KryptonLabel8.StateCommon.ShortText.Color1 = System.Drawing.Color.DarkOrange
        Me.KryptonLabel8.StateCommon.ShortText.Font = New System.Drawing.Font("Segoe UI", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonLabel8.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.KryptonLabel8.StateCommon.ShortText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.KryptonLabel8.TabIndex = 7
        Me.KryptonLabel8.Values.Text = "Outlook 2016 age limit"
        '
        'trkOstAge2016
        '
        Me.trkOstAge2016.AutoSize = False
        Me.trkOstAge2016.BackStyle = ComponentFactory.Krypton.Toolkit.PaletteBackStyle.PanelAlternate
        Me.trkOstAge2016.DrawBackground = True
        Me.trkOstAge2016.Location = New System.Drawing.Point(10, 212)
        Me.trkOstAge2016.Maximum = 9
        Me.trkOstAge2016.Minimum = 1
        Me.trkOstAge2016.Name = "trkOstAge2016"
        Me.trkOstAge2016.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2010Blue
        Me.trkOstAge2016.Size = New System.Drawing.Size(277, 27)
        Me.trkOstAge2016.TabIndex = 4
        Me.trkOstAge2016.Value = 5
        '
        'KryptonLabel10
        '
        Me.KryptonLabel10.AutoSize = False
        Me.KryptonLabel10.Location = New System.Drawing.Point(7, 164)
        Me.KryptonLabel10.Name = "KryptonLabel10"
        Me.KryptonLabel10.Size = New System.Drawing.Size(252, 42)
        Me.KryptonLabel10.StateCommon.LongText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.KryptonLabel10.StateCommon.LongText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.KryptonLabel10.StateCommon.ShortText.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonLabel10.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.KryptonLabel10.StateCommon.ShortText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.KryptonLabel10.TabIndex = 5
        Me.KryptonLabel10.Values.ExtraText = "(data older than the selected limit remains in Exchange)"
        Me.KryptonLabel10.Values.Text = "Offline data age limit"
        '
        'KryptonLabel7
        '
        Me.KryptonLabel7.Location = New System.Drawing.Point(5, 7)
        Me.KryptonLabel7.Name = "KryptonLabel7"
        Me.KryptonLabel7.Size = New System.Drawing.Size(220, 30)
        Me.KryptonLabel7.StateCommon.LongText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.KryptonLabel7.StateCommon.LongText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.KryptonLabel7.StateCommon.ShortText.Color1 = System.Drawing.Color.DarkOrange
        Me.KryptonLabel7.StateCommon.ShortText.Font = New System.Drawing.Font("Segoe UI", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonLabel7.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.KryptonLabel7.StateCommon.ShortText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.KryptonLabel7.TabIndex = 3
        Me.KryptonLabel7.Values.Text = "Outlook 2013 age limit"
        '
        'trkOstAge2013
        '
        Me.trkOstAge2013.BackStyle = ComponentFactory.Krypton.Toolkit.PaletteBackStyle.PanelAlternate
        Me.trkOstAge2013.DrawBackground = True
        Me.trkOstAge2013.Location = New System.Drawing.Point(9, 80)
        Me.trkOstAge2013.Maximum = 6
        Me.trkOstAge2013.Minimum = 1
        Me.trkOstAge2013.Name = "trkOstAge2013"
        Me.trkOstAge2013.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2010Blue
        Me.trkOstAge2013.Size = New System.Drawing.Size(277, 27)
        Me.trkOstAge2013.TabIndex = 0
        Me.trkOstAge2013.Value = 3
        '
        'lblOfflineDataAgeLimitdataOlderThanSelectedRemainsInMailbox
        '
        Me.lblOfflineDataAgeLimitdataOlderThanSelectedRemainsInMailbox.AutoSize = False
        Me.lblOfflineDataAgeLimitdataOlderThanSelectedRemainsInMailbox.Location = New System.Drawing.Point(6, 32)
        Me.lblOfflineDataAgeLimitdataOlderThanSelectedRemainsInMailbox.Name = "lblOfflineDataAgeLimitdataOlderThanSelectedRemainsInMailbox"
        Me.lblOfflineDataAgeLimitdataOlderThanSelectedRemainsInMailbox.Size = New System.Drawing.Size(252, 42)
        Me.lblOfflineDataAgeLimitdataOlderThanSelectedRemainsInMailbox.StateCommon.LongText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.lblOfflineDataAgeLimitdataOlderThanSelectedRemainsInMailbox.StateCommon.LongText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.lblOfflineDataAgeLimitdataOlderThanSelectedRemainsInMailbox.StateCommon.ShortText.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOfflineDataAgeLimitdataOlderThanSelectedRemainsInMailbox.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.lblOfflineDataAgeLimitdataOlderThanSelectedRemainsInMailbox.StateCommon.ShortText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.lblOfflineDataAgeLimitdataOlderThanSelectedRemainsInMailbox.TabIndex = 1
        Me.lblOfflineDataAgeLimitdataOlderThanSelectedRemainsInMailbox.Values.ExtraText = "(data older than the selected limit remains in Exchange)"
        Me.lblOfflineDataAgeLimitdataOlderThanSelectedRemainsInMailbox.Values.Text = "Offline data age limit"
        '
        'lblOL2013Age
        '
        Me.lblOL2013Age.AutoSize = False
        Me.lblOL2013Age.Location = New System.Drawing.Point(124, 105)
        Me.lblOL2013Age.Name = "lblOL2013Age"
        Me.lblOL2013Age.Size = New System.Drawing.Size(159, 26)
        Me.lblOL2013Age.StateCommon.LongText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.lblOL2013Age.StateCommon.LongText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.lblOL2013Age.StateCommon.ShortText.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOL2013Age.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.lblOL2013Age.StateCommon.ShortText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.lblOL2013Age.TabIndex = 2
        Me.lblOL2013Age.Values.Text = "6 months"
        '
        'lblOL2016age
        '
        Me.lblOL2016age.AutoSize = False
        Me.lblOL2016age.Location = New System.Drawing.Point(124, 237)
        Me.lblOL2016age.Name = "lblOL2016age"
        Me.lblOL2016age.Size = New System.Drawing.Size(162, 26)
        Me.lblOL2016age.StateCommon.LongText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.lblOL2016age.StateCommon.LongText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.lblOL2016age.StateCommon.ShortText.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOL2016age.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.lblOL2016age.StateCommon.ShortText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.lblOL2016age.TabIndex = 6
        Me.lblOL2016age.Values.Text = "6 months"
        '
        'page_OutlookRunning
        '
        Me.page_OutlookRunning.Controls.Add(Me.grpOutlookOpenActions)
        Me.page_OutlookRunning.Controls.Add(Me.KryptonWrapLabel22)
        Me.page_OutlookRunning.Controls.Add(Me.chkOutlookRunning)
        Me.page_OutlookRunning.Location = New System.Drawing.Point(0, 0)
        Me.page_OutlookRunning.Name = "page_OutlookRunning"
        Me.page_OutlookRunning.Size = New System.Drawing.Size(295, 606)
        '
        'grpOutlookOpenActions
        '
        Me.grpOutlookOpenActions.Enabled = False
        Me.grpOutlookOpenActions.Location = New System.Drawing.Point(6, 153)
        Me.grpOutlookOpenActions.Name = "grpOutlookOpenActions"
        '
        'grpOutlookOpenActions.Panel
        '
        Me.grpOutlookOpenActions.Panel.Controls.Add(Me.txtOutlookRunningDelayValue)
        Me.grpOutlookOpenActions.Panel.Controls.Add(Me.KryptonBorderEdge1)
        Me.grpOutlookOpenActions.Panel.Controls.Add(Me.chkOutlookRunningReopenAfterForceClose)
        Me.grpOutlookOpenActions.Panel.Controls.Add(Me.KryptonWrapLabel26)
        Me.grpOutlookOpenActions.Panel.Controls.Add(Me.KryptonWrapLabel25)
        Me.grpOutlookOpenActions.Panel.Controls.Add(Me.KryptonWrapLabel24)
        Me.grpOutlookOpenActions.Panel.Controls.Add(Me.KryptonWrapLabel23)
        Me.grpOutlookOpenActions.Panel.Controls.Add(Me.optOutlookRunningCloseWithoutPrompt)
        Me.grpOutlookOpenActions.Panel.Controls.Add(Me.optOutlookRunningPromptAndClose)
        Me.grpOutlookOpenActions.Panel.Controls.Add(Me.optOutlookRunningPromptAndWait)
        Me.grpOutlookOpenActions.Panel.Controls.Add(Me.lblOutlookRunningSecondsToDelay)
        Me.grpOutlookOpenActions.Size = New System.Drawing.Size(282, 423)
        Me.grpOutlookOpenActions.TabIndex = 13
        '
        'txtOutlookRunningDelayValue
        '
        Me.txtOutlookRunningDelayValue.Enabled = False
        Me.txtOutlookRunningDelayValue.Location = New System.Drawing.Point(195, 241)
        Me.txtOutlookRunningDelayValue.Maximum = New Decimal(New Integer() {3600, 0, 0, 0})
        Me.txtOutlookRunningDelayValue.Minimum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.txtOutlookRunningDelayValue.Name = "txtOutlookRunningDelayValue"
        Me.txtOutlookRunningDelayValue.Size = New System.Drawing.Size(69, 24)
        Me.txtOutlookRunningDelayValue.StateCommon.Content.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtOutlookRunningDelayValue.TabIndex = 16
        Me.txtOutlookRunningDelayValue.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'KryptonBorderEdge1
        '
        Me.KryptonBorderEdge1.AutoSize = False
        Me.KryptonBorderEdge1.Location = New System.Drawing.Point(3, 339)
        Me.KryptonBorderEdge1.Name = "KryptonBorderEdge1"
        Me.KryptonBorderEdge1.Size = New System.Drawing.Size(273, 2)
        Me.KryptonBorderEdge1.StateCommon.Color1 = System.Drawing.Color.White
        Me.KryptonBorderEdge1.StateCommon.ColorAngle = 0!
        Me.KryptonBorderEdge1.StateCommon.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.GlassCheckedFull
        Me.KryptonBorderEdge1.Text = "KryptonBorderEdge1"
        '
        'chkOutlookRunningReopenAfterForceClose
        '
        Me.chkOutlookRunningReopenAfterForceClose.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.chkOutlookRunningReopenAfterForceClose.Location = New System.Drawing.Point(12, 347)
        Me.chkOutlookRunningReopenAfterForceClose.Name = "chkOutlookRunningReopenAfterForceClose"
        Me.chkOutlookRunningReopenAfterForceClose.Size = New System.Drawing.Size(209, 22)
        Me.chkOutlookRunningReopenAfterForceClose.StateCommon.LongText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.chkOutlookRunningReopenAfterForceClose.StateCommon.LongText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.chkOutlookRunningReopenAfterForceClose.StateCommon.ShortText.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkOutlookRunningReopenAfterForceClose.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.chkOutlookRunningReopenAfterForceClose.StateCommon.ShortText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.chkOutlookRunningReopenAfterForceClose.TabIndex = 11
        Me.chkOutlookRunningReopenAfterForceClose.Text = "Re-open Outlook after Update"
        Me.chkOutlookRunningReopenAfterForceClose.Values.Text = "Re-open Outlook after Update"
        '
        'KryptonWrapLabel26
        '
        Me.KryptonWrapLabel26.AutoSize = False
        Me.KryptonWrapLabel26.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel26.ForeColor = System.Drawing.Color.LightSlateGray
        Me.KryptonWrapLabel26.Location = New System.Drawing.Point(43, 367)
        Me.KryptonWrapLabel26.Name = "KryptonWrapLabel26"
        Me.KryptonWrapLabel26.Size = New System.Drawing.Size(233, 47)
        Me.KryptonWrapLabel26.StateCommon.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel26.StateCommon.TextColor = System.Drawing.Color.LightSlateGray
        Me.KryptonWrapLabel26.Text = "This option, if checked, will re-open Outlook after the profile updater completes" & _
    "."
        '
        'KryptonWrapLabel25
        '
        Me.KryptonWrapLabel25.AutoSize = False
        Me.KryptonWrapLabel25.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel25.ForeColor = System.Drawing.Color.LightSlateGray
        Me.KryptonWrapLabel25.Location = New System.Drawing.Point(43, 296)
        Me.KryptonWrapLabel25.Name = "KryptonWrapLabel25"
        Me.KryptonWrapLabel25.Size = New System.Drawing.Size(233, 37)
        Me.KryptonWrapLabel25.StateCommon.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel25.StateCommon.TextColor = System.Drawing.Color.LightSlateGray
        Me.KryptonWrapLabel25.Text = "This option will force close Outlook without prompting a user.  "
        '
        'KryptonWrapLabel24
        '
        Me.KryptonWrapLabel24.AutoSize = False
        Me.KryptonWrapLabel24.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel24.ForeColor = System.Drawing.Color.LightSlateGray
        Me.KryptonWrapLabel24.Location = New System.Drawing.Point(43, 132)
        Me.KryptonWrapLabel24.Name = "KryptonWrapLabel24"
        Me.KryptonWrapLabel24.Size = New System.Drawing.Size(233, 107)
        Me.KryptonWrapLabel24.StateCommon.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel24.StateCommon.TextColor = System.Drawing.Color.LightSlateGray
        Me.KryptonWrapLabel24.Text = resources.GetString("KryptonWrapLabel24.Text")
        '
        'KryptonWrapLabel23
        '
        Me.KryptonWrapLabel23.AutoSize = False
        Me.KryptonWrapLabel23.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel23.ForeColor = System.Drawing.Color.LightSlateGray
        Me.KryptonWrapLabel23.Location = New System.Drawing.Point(43, 31)
        Me.KryptonWrapLabel23.Name = "KryptonWrapLabel23"
        Me.KryptonWrapLabel23.Size = New System.Drawing.Size(233, 80)
        Me.KryptonWrapLabel23.StateCommon.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel23.StateCommon.TextColor = System.Drawing.Color.LightSlateGray
        Me.KryptonWrapLabel23.Text = "This option will prompt the user to close Outlook.  The profile updater will wait" & _
    " indefinately for the user to close Outlook, checking once each second to see if" & _
    " Outlook is still running."
        '
        'optOutlookRunningCloseWithoutPrompt
        '
        Me.optOutlookRunningCloseWithoutPrompt.Location = New System.Drawing.Point(12, 275)
        Me.optOutlookRunningCloseWithoutPrompt.Name = "optOutlookRunningCloseWithoutPrompt"
        Me.optOutlookRunningCloseWithoutPrompt.Size = New System.Drawing.Size(237, 21)
        Me.optOutlookRunningCloseWithoutPrompt.StateCommon.ShortText.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optOutlookRunningCloseWithoutPrompt.TabIndex = 2
        Me.optOutlookRunningCloseWithoutPrompt.Values.Text = "Force close Outlook without prompt"
        '
        'optOutlookRunningPromptAndClose
        '
        Me.optOutlookRunningPromptAndClose.Location = New System.Drawing.Point(12, 111)
        Me.optOutlookRunningPromptAndClose.Name = "optOutlookRunningPromptAndClose"
        Me.optOutlookRunningPromptAndClose.Size = New System.Drawing.Size(226, 21)
        Me.optOutlookRunningPromptAndClose.StateCommon.ShortText.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optOutlookRunningPromptAndClose.TabIndex = 1
        Me.optOutlookRunningPromptAndClose.Values.Text = "Prompt and force close after delay"
        '
        'optOutlookRunningPromptAndWait
        '
        Me.optOutlookRunningPromptAndWait.Location = New System.Drawing.Point(12, 12)
        Me.optOutlookRunningPromptAndWait.Name = "optOutlookRunningPromptAndWait"
        Me.optOutlookRunningPromptAndWait.Size = New System.Drawing.Size(222, 21)
        Me.optOutlookRunningPromptAndWait.StateCommon.ShortText.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optOutlookRunningPromptAndWait.TabIndex = 0
        Me.optOutlookRunningPromptAndWait.Values.Text = "Prompt the user to close and wait"
        '
        'lblOutlookRunningSecondsToDelay
        '
        Me.lblOutlookRunningSecondsToDelay.Enabled = False
        Me.lblOutlookRunningSecondsToDelay.Location = New System.Drawing.Point(80, 242)
        Me.lblOutlookRunningSecondsToDelay.Name = "lblOutlookRunningSecondsToDelay"
        Me.lblOutlookRunningSecondsToDelay.Size = New System.Drawing.Size(116, 21)
        Me.lblOutlookRunningSecondsToDelay.StateCommon.ShortText.Color1 = System.Drawing.Color.Black
        Me.lblOutlookRunningSecondsToDelay.StateCommon.ShortText.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOutlookRunningSecondsToDelay.TabIndex = 17
        Me.lblOutlookRunningSecondsToDelay.Values.Text = "Seconds to Delay:"
        '
        'KryptonWrapLabel22
        '
        Me.KryptonWrapLabel22.AutoSize = False
        Me.KryptonWrapLabel22.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.KryptonWrapLabel22.Location = New System.Drawing.Point(34, 37)
        Me.KryptonWrapLabel22.Name = "KryptonWrapLabel22"
        Me.KryptonWrapLabel22.Size = New System.Drawing.Size(259, 108)
        Me.KryptonWrapLabel22.StateCommon.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel22.Text = resources.GetString("KryptonWrapLabel22.Text")
        '
        'chkOutlookRunning
        '
        Me.chkOutlookRunning.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.chkOutlookRunning.Location = New System.Drawing.Point(15, 10)
        Me.chkOutlookRunning.Name = "chkOutlookRunning"
        Me.chkOutlookRunning.Size = New System.Drawing.Size(267, 26)
        Me.chkOutlookRunning.StateCommon.LongText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.chkOutlookRunning.StateCommon.LongText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.chkOutlookRunning.StateCommon.ShortText.Color1 = System.Drawing.Color.DarkOrange
        Me.chkOutlookRunning.StateCommon.ShortText.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkOutlookRunning.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.chkOutlookRunning.StateCommon.ShortText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.chkOutlookRunning.TabIndex = 10
        Me.chkOutlookRunning.Text = "Prompt/Close if Outlook Running"
        Me.chkOutlookRunning.Values.Text = "Prompt/Close if Outlook Running"
        '
        'page_OL2016Autodiscover
        '
        Me.page_OL2016Autodiscover.Controls.Add(Me.KryptonLabel9)
        Me.page_OL2016Autodiscover.Controls.Add(Me.txtOL2016Autodiscover)
        Me.page_OL2016Autodiscover.Controls.Add(Me.KryptonWrapLabel27)
        Me.page_OL2016Autodiscover.Controls.Add(Me.KryptonLabel6)
        Me.page_OL2016Autodiscover.Location = New System.Drawing.Point(-10000, -10000)
        Me.page_OL2016Autodiscover.Name = "page_OL2016Autodiscover"
        Me.page_OL2016Autodiscover.Size = New System.Drawing.Size(295, 606)
        '
        'KryptonLabel9
        '
        Me.KryptonLabel9.Location = New System.Drawing.Point(15, 506)
        Me.KryptonLabel9.Name = "KryptonLabel9"
        Me.KryptonLabel9.Size = New System.Drawing.Size(243, 26)
        Me.KryptonLabel9.StateCommon.LongText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.KryptonLabel9.StateCommon.LongText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.KryptonLabel9.StateCommon.ShortText.Color1 = System.Drawing.Color.DarkOrange
        Me.KryptonLabel9.StateCommon.ShortText.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonLabel9.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.KryptonLabel9.StateCommon.ShortText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.KryptonLabel9.TabIndex = 9
        Me.KryptonLabel9.Values.Text = "AutoDiscover hostname or URL:"
        '
        'txtOL2016Autodiscover
        '
        Me.txtOL2016Autodiscover.Location = New System.Drawing.Point(19, 535)
        Me.txtOL2016Autodiscover.Name = "txtOL2016Autodiscover"
        Me.txtOL2016Autodiscover.Size = New System.Drawing.Size(260, 26)
        Me.txtOL2016Autodiscover.StateCommon.Content.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtOL2016Autodiscover.TabIndex = 8
        '
        'KryptonWrapLabel27
        '
        Me.KryptonWrapLabel27.AutoSize = False
        Me.KryptonWrapLabel27.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel27.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.KryptonWrapLabel27.Location = New System.Drawing.Point(24, 37)
        Me.KryptonWrapLabel27.Name = "KryptonWrapLabel27"
        Me.KryptonWrapLabel27.Size = New System.Drawing.Size(259, 466)
        Me.KryptonWrapLabel27.StateCommon.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel27.Text = resources.GetString("KryptonWrapLabel27.Text")
        '
        'KryptonLabel6
        '
        Me.KryptonLabel6.Location = New System.Drawing.Point(6, 3)
        Me.KryptonLabel6.Name = "KryptonLabel6"
        Me.KryptonLabel6.Size = New System.Drawing.Size(261, 30)
        Me.KryptonLabel6.StateCommon.LongText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.KryptonLabel6.StateCommon.LongText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.KryptonLabel6.StateCommon.ShortText.Color1 = System.Drawing.Color.DarkOrange
        Me.KryptonLabel6.StateCommon.ShortText.Font = New System.Drawing.Font("Segoe UI", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonLabel6.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.KryptonLabel6.StateCommon.ShortText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.KryptonLabel6.TabIndex = 5
        Me.KryptonLabel6.Values.Text = "Outlook 2016 Autodiscover"
        '
        'page_MailboxDetails
        '
        Me.page_MailboxDetails.Controls.Add(Me.KryptonWrapLabel6)
        Me.page_MailboxDetails.Controls.Add(Me.txtTimeout)
        Me.page_MailboxDetails.Controls.Add(Me.lblTimeout)
        Me.page_MailboxDetails.Controls.Add(Me.optGatherMailboxDetails)
        Me.page_MailboxDetails.Controls.Add(Me.optDoNotGatherMailboxDetails)
        Me.page_MailboxDetails.Location = New System.Drawing.Point(-10000, -10000)
        Me.page_MailboxDetails.Name = "page_MailboxDetails"
        Me.page_MailboxDetails.Size = New System.Drawing.Size(295, 523)
        '
        'KryptonWrapLabel6
        '
        Me.KryptonWrapLabel6.AutoSize = False
        Me.KryptonWrapLabel6.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.KryptonWrapLabel6.Location = New System.Drawing.Point(6, 130)
        Me.KryptonWrapLabel6.Name = "KryptonWrapLabel6"
        Me.KryptonWrapLabel6.Size = New System.Drawing.Size(285, 393)
        Me.KryptonWrapLabel6.Text = resources.GetString("KryptonWrapLabel6.Text")
        '
        'txtTimeout
        '
        Me.txtTimeout.Location = New System.Drawing.Point(79, 96)
        Me.txtTimeout.Name = "txtTimeout"
        Me.txtTimeout.Size = New System.Drawing.Size(68, 16)
        Me.txtTimeout.TabIndex = 3
        Me.txtTimeout.Text = "0"
        '
        'lblTimeout
        '
        Me.lblTimeout.Location = New System.Drawing.Point(38, 96)
        Me.lblTimeout.Name = "lblTimeout"
        Me.lblTimeout.Size = New System.Drawing.Size(43, 16)
        Me.lblTimeout.TabIndex = 2
        Me.lblTimeout.Values.Text = "Timeout"
        '
        'optGatherMailboxDetails
        '
        Me.optGatherMailboxDetails.Location = New System.Drawing.Point(37, 68)
        Me.optGatherMailboxDetails.Name = "optGatherMailboxDetails"
        Me.optGatherMailboxDetails.Size = New System.Drawing.Size(113, 16)
        Me.optGatherMailboxDetails.TabIndex = 1
        Me.optGatherMailboxDetails.Values.Text = "Gather mailbox details"
        '
        'optDoNotGatherMailboxDetails
        '
        Me.optDoNotGatherMailboxDetails.Location = New System.Drawing.Point(37, 48)
        Me.optDoNotGatherMailboxDetails.Name = "optDoNotGatherMailboxDetails"
        Me.optDoNotGatherMailboxDetails.Size = New System.Drawing.Size(143, 16)
        Me.optDoNotGatherMailboxDetails.TabIndex = 0
        Me.optDoNotGatherMailboxDetails.Values.Text = "Do not gather mailbox details"
        '
        'pageROH
        '
        Me.pageROH.Location = New System.Drawing.Point(-10000, -10000)
        Me.pageROH.Name = "pageROH"
        Me.pageROH.Size = New System.Drawing.Size(295, 523)
        '
        'UltraTabPageControl10
        '
        Me.UltraTabPageControl10.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl10.Name = "UltraTabPageControl10"
        Me.UltraTabPageControl10.Size = New System.Drawing.Size(295, 523)
        '
        'UltraTabPageControl11
        '
        Me.UltraTabPageControl11.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl11.Name = "UltraTabPageControl11"
        Me.UltraTabPageControl11.Size = New System.Drawing.Size(295, 523)
        '
        'UltraTabPageControl12
        '
        Me.UltraTabPageControl12.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl12.Name = "UltraTabPageControl12"
        Me.UltraTabPageControl12.Size = New System.Drawing.Size(295, 523)
        '
        'UltraTabPageControl13
        '
        Me.UltraTabPageControl13.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl13.Name = "UltraTabPageControl13"
        Me.UltraTabPageControl13.Size = New System.Drawing.Size(295, 523)
        '
        'UltraTabPageControl14
        '
        Me.UltraTabPageControl14.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl14.Name = "UltraTabPageControl14"
        Me.UltraTabPageControl14.Size = New System.Drawing.Size(295, 523)
        '
        'UltraTabPageControl15
        '
        Me.UltraTabPageControl15.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl15.Name = "UltraTabPageControl15"
        Me.UltraTabPageControl15.Size = New System.Drawing.Size(295, 523)
        '
        'UltraTabPageControl16
        '
        Me.UltraTabPageControl16.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl16.Name = "UltraTabPageControl16"
        Me.UltraTabPageControl16.Size = New System.Drawing.Size(295, 523)
        '
        'UltraTabPageControl17
        '
        Me.UltraTabPageControl17.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl17.Name = "UltraTabPageControl17"
        Me.UltraTabPageControl17.Size = New System.Drawing.Size(295, 523)
        '
        'UltraTabPageControl18
        '
        Me.UltraTabPageControl18.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl18.Name = "UltraTabPageControl18"
        Me.UltraTabPageControl18.Size = New System.Drawing.Size(295, 523)
        '
        'UltraTabPageControl19
        '
        Me.UltraTabPageControl19.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl19.Name = "UltraTabPageControl19"
        Me.UltraTabPageControl19.Size = New System.Drawing.Size(295, 523)
        '
        'UltraTabPageControl20
        '
        Me.UltraTabPageControl20.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl20.Name = "UltraTabPageControl20"
        Me.UltraTabPageControl20.Size = New System.Drawing.Size(295, 523)
        '
        'KryptonPanel
        '
        Me.KryptonPanel.Controls.Add(Me.tabsMain)
        Me.KryptonPanel.Controls.Add(Me.grpConfigurableItems)
        Me.KryptonPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.KryptonPanel.Location = New System.Drawing.Point(0, 0)
        Me.KryptonPanel.Name = "KryptonPanel"
        Me.KryptonPanel.Size = New System.Drawing.Size(497, 606)
        Me.KryptonPanel.StateCommon.Color1 = System.Drawing.Color.FromArgb(CType(CType(176, Byte), Integer), CType(CType(203, Byte), Integer), CType(CType(239, Byte), Integer))
        Me.KryptonPanel.TabIndex = 0
        '
        'tabsMain
        '
        Me.tabsMain.Controls.Add(Me.page_ConfigFile)
        Me.tabsMain.Controls.Add(Me.pageShared)
        Me.tabsMain.Controls.Add(Me.page_ShowDialog)
        Me.tabsMain.Controls.Add(Me.page_RenameProfile)
        Me.tabsMain.Controls.Add(Me.page_CachedMode)
        Me.tabsMain.Controls.Add(Me.page_PSTReconnect)
        Me.tabsMain.Controls.Add(Me.page_Logs)
        Me.tabsMain.Controls.Add(Me.page_PUFFile)
        Me.tabsMain.Controls.Add(Me.page_ROH)
        Me.tabsMain.Controls.Add(Me.page_RPCEncryption)
        Me.tabsMain.Controls.Add(Me.page_OSTLocation)
        Me.tabsMain.Controls.Add(Me.page_Remove_Outlook_Services)
        Me.tabsMain.Controls.Add(Me.page_Profile_Backup)
        Me.tabsMain.Controls.Add(Me.page_Pre_Update_Script)
        Me.tabsMain.Controls.Add(Me.page_Post_Update_Script)
        Me.tabsMain.Controls.Add(Me.page_OST_Slider)
        Me.tabsMain.Controls.Add(Me.page_OutlookRunning)
        Me.tabsMain.Controls.Add(Me.page_OL2016Autodiscover)
        Me.tabsMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabsMain.InterTabSpacing = New Infragistics.Win.DefaultableInteger(-8)
        Me.tabsMain.Location = New System.Drawing.Point(202, 0)
        Me.tabsMain.Name = "tabsMain"
        Me.tabsMain.ScrollTrackExtent = 200
        Me.tabsMain.SharedControlsPage = Me.pageShared
        Me.tabsMain.Size = New System.Drawing.Size(295, 606)
        Me.tabsMain.Style = Infragistics.Win.UltraWinTabControl.UltraTabControlStyle.VisualStudio
        Me.tabsMain.TabIndex = 1
        Me.tabsMain.TabOrientation = Infragistics.Win.UltraWinTabs.TabOrientation.LeftTop
        Me.tabsMain.TabPadding = New System.Drawing.Size(1, 0)
        UltraTab1.TabPage = Me.page_ConfigFile
        UltraTab1.Text = "Confg File"
        UltraTab2.TabPage = Me.page_PUFFile
        UltraTab2.Text = "General Settings"
        UltraTab3.TabPage = Me.page_ShowDialog
        UltraTab3.Text = "Profile Update File (.puf)"
        UltraTab4.TabPage = Me.page_RenameProfile
        UltraTab4.Text = "Show Dialog"
        UltraTab5.TabPage = Me.page_CachedMode
        UltraTab5.Text = "Profile Renaming"
        UltraTab6.TabPage = Me.page_PSTReconnect
        UltraTab6.Text = "Cahced Mode"
        UltraTab7.TabPage = Me.page_Logs
        UltraTab7.Text = "PST Reconnect"
        UltraTab8.TabPage = Me.page_ROH
        UltraTab8.Text = "tab1"
        UltraTab9.TabPage = Me.page_RPCEncryption
        UltraTab9.Text = "tab2"
        UltraTab10.TabPage = Me.page_OSTLocation
        UltraTab10.Text = "tab3"
        UltraTab11.TabPage = Me.page_Remove_Outlook_Services
        UltraTab11.Text = "tab4"
        UltraTab12.TabPage = Me.page_Profile_Backup
        UltraTab12.Text = "tab5"
        UltraTab13.TabPage = Me.page_Pre_Update_Script
        UltraTab13.Text = "tab6"
        UltraTab14.TabPage = Me.page_Post_Update_Script
        UltraTab14.Text = "tab7"
        UltraTab15.TabPage = Me.page_OST_Slider
        UltraTab15.Text = "tab8"
        UltraTab16.TabPage = Me.page_OutlookRunning
        UltraTab16.Text = "tab9"
        UltraTab17.TabPage = Me.page_OL2016Autodiscover
        UltraTab17.Text = "tab10"
        Me.tabsMain.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab1, UltraTab2, UltraTab3, UltraTab4, UltraTab5, UltraTab6, UltraTab7, UltraTab8, UltraTab9, UltraTab10, UltraTab11, UltraTab12, UltraTab13, UltraTab14, UltraTab15, UltraTab16, UltraTab17})
        Me.tabsMain.TextOrientation = Infragistics.Win.UltraWinTabs.TextOrientation.Horizontal
        Me.tabsMain.ViewStyle = Infragistics.Win.UltraWinTabControl.ViewStyle.Office2007
        '
        'pageShared
        '
        Me.pageShared.Location = New System.Drawing.Point(-10000, -10000)
        Me.pageShared.Name = "pageShared"
        Me.pageShared.Size = New System.Drawing.Size(295, 606)
        '
        'grpConfigurableItems
        '
        Me.grpConfigurableItems.Dock = System.Windows.Forms.DockStyle.Left
        Me.grpConfigurableItems.Location = New System.Drawing.Point(0, 0)
        Me.grpConfigurableItems.Name = "grpConfigurableItems"
        '
        'grpConfigurableItems.Panel
        '
        Me.grpConfigurableItems.Panel.AutoScroll = True
        Me.grpConfigurableItems.Panel.Controls.Add(Me.chkOL2016Autodiscover)
        Me.grpConfigurableItems.Panel.Controls.Add(Me.lblSourceOrgGuid)
        Me.grpConfigurableItems.Panel.Controls.Add(Me.chkOutlookRunningPage)
        Me.grpConfigurableItems.Panel.Controls.Add(Me.btnPostScript)
        Me.grpConfigurableItems.Panel.Controls.Add(Me.btnPreScript)
        Me.grpConfigurableItems.Panel.Controls.Add(Me.chkProfileBackup)
        Me.grpConfigurableItems.Panel.Controls.Add(Me.btnRemoveOutlookServices)
        Me.grpConfigurableItems.Panel.Controls.Add(Me.btnRPCoverHTTPs)
        Me.grpConfigurableItems.Panel.Controls.Add(Me.btnLogsFolder)
        Me.grpConfigurableItems.Panel.Controls.Add(Me.btnPSTReconnect)
        Me.grpConfigurableItems.Panel.Controls.Add(Me.chkOSTFileLocation)
        Me.grpConfigurableItems.Panel.Controls.Add(Me.btnCachedModeSlider)
        Me.grpConfigurableItems.Panel.Controls.Add(Me.btnSaveConfig)
        Me.grpConfigurableItems.Panel.Controls.Add(Me.btnCachedMode)
        Me.grpConfigurableItems.Panel.Controls.Add(Me.btnProfileRename)
        Me.grpConfigurableItems.Panel.Controls.Add(Me.btnRPCEncryption)
        Me.grpConfigurableItems.Panel.Controls.Add(Me.btnStartupDialog)
        Me.grpConfigurableItems.Panel.Controls.Add(Me.btnProfileUpdateFilepuf)
        Me.grpConfigurableItems.Panel.Controls.Add(Me.btnConfigFile)
        Me.grpConfigurableItems.Size = New System.Drawing.Size(202, 606)
        Me.grpConfigurableItems.TabIndex = 0
        Me.grpConfigurableItems.ValuesPrimary.Heading = "Configurable Items"
        Me.grpConfigurableItems.ValuesPrimary.Image = Nothing
        '
        'chkOL2016Autodiscover
        '
        Me.chkOL2016Autodiscover.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkOL2016Autodiscover.Location = New System.Drawing.Point(0, 400)
        Me.chkOL2016Autodiscover.Name = "chkOL2016Autodiscover"
        Me.chkOL2016Autodiscover.Size = New System.Drawing.Size(200, 25)
        Me.chkOL2016Autodiscover.TabIndex = 18
        Me.chkOL2016Autodiscover.Values.Text = "Outlook 2016 Autodiscover"
        '
        'lblSourceOrgGuid
        '
        Me.lblSourceOrgGuid.Location = New System.Drawing.Point(51, 462)
        Me.lblSourceOrgGuid.Name = "lblSourceOrgGuid"
        Me.lblSourceOrgGuid.Size = New System.Drawing.Size(6, 2)
        Me.lblSourceOrgGuid.TabIndex = 17
        Me.lblSourceOrgGuid.Values.Text = ""
        Me.lblSourceOrgGuid.Visible = False
        '
        'chkOutlookRunningPage
        '
        Me.chkOutlookRunningPage.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkOutlookRunningPage.Location = New System.Drawing.Point(0, 375)
        Me.chkOutlookRunningPage.Name = "chkOutlookRunningPage"
        Me.chkOutlookRunningPage.Size = New System.Drawing.Size(200, 25)
        Me.chkOutlookRunningPage.TabIndex = 16
        Me.chkOutlookRunningPage.Values.Text = "Check for Outlook Running"
        '
        'btnPostScript
        '
        Me.btnPostScript.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnPostScript.Location = New System.Drawing.Point(0, 350)
        Me.btnPostScript.Name = "btnPostScript"
        Me.btnPostScript.Size = New System.Drawing.Size(200, 25)
        Me.btnPostScript.TabIndex = 13
        Me.btnPostScript.Values.Text = "Post-migration Script"
        Me.btnPostScript.Visible = False
        '
        'btnPreScript
        '
        Me.btnPreScript.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnPreScript.Location = New System.Drawing.Point(0, 325)
        Me.btnPreScript.Name = "btnPreScript"
        Me.btnPreScript.Size = New System.Drawing.Size(200, 25)
        Me.btnPreScript.TabIndex = 12
        Me.btnPreScript.Values.Text = "Pre-migration Script"
        Me.btnPreScript.Visible = False
        '
        'chkProfileBackup
        '
        Me.chkProfileBackup.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkProfileBackup.Location = New System.Drawing.Point(0, 300)
        Me.chkProfileBackup.Name = "chkProfileBackup"
        Me.chkProfileBackup.Size = New System.Drawing.Size(200, 25)
        Me.chkProfileBackup.TabIndex = 11
        Me.chkProfileBackup.Values.Text = "Profile Backup"
        '
        'btnRemoveOutlookServices
        '
        Me.btnRemoveOutlookServices.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnRemoveOutlookServices.Location = New System.Drawing.Point(0, 275)
        Me.btnRemoveOutlookServices.Name = "btnRemoveOutlookServices"
        Me.btnRemoveOutlookServices.Size = New System.Drawing.Size(200, 25)
        Me.btnRemoveOutlookServices.TabIndex = 10
        Me.btnRemoveOutlookServices.Values.Text = "Remove Outlook Services"
        '
        'btnRPCoverHTTPs
        '
        Me.btnRPCoverHTTPs.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnRPCoverHTTPs.Location = New System.Drawing.Point(0, 250)
        Me.btnRPCoverHTTPs.Name = "btnRPCoverHTTPs"
        Me.btnRPCoverHTTPs.Size = New System.Drawing.Size(200, 25)
        Me.btnRPCoverHTTPs.TabIndex = 9
        Me.btnRPCoverHTTPs.Values.Text = "Outlook Anywhere (RPC/HTTPS)"
        '
        'btnLogsFolder
        '
        Me.btnLogsFolder.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnLogsFolder.Location = New System.Drawing.Point(0, 225)
        Me.btnLogsFolder.Name = "btnLogsFolder"
        Me.btnLogsFolder.Size = New System.Drawing.Size(200, 25)
        Me.btnLogsFolder.TabIndex = 8
        Me.btnLogsFolder.Values.Text = "Logs Folder"
        '
        'btnPSTReconnect
        '
        Me.btnPSTReconnect.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnPSTReconnect.Location = New System.Drawing.Point(0, 200)
        Me.btnPSTReconnect.Name = "btnPSTReconnect"
        Me.btnPSTReconnect.Size = New System.Drawing.Size(200, 25)
        Me.btnPSTReconnect.TabIndex = 7
        Me.btnPSTReconnect.Values.Text = "Add PST Files"
        '
        'chkOSTFileLocation
        '
        Me.chkOSTFileLocation.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkOSTFileLocation.Location = New System.Drawing.Point(0, 175)
        Me.chkOSTFileLocation.Name = "chkOSTFileLocation"
        Me.chkOSTFileLocation.Size = New System.Drawing.Size(200, 25)
        Me.chkOSTFileLocation.TabIndex = 6
        Me.chkOSTFileLocation.Values.Text = "OST File Location"
        '
        'btnCachedModeSlider
        '
        Me.btnCachedModeSlider.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnCachedModeSlider.Location = New System.Drawing.Point(0, 150)
        Me.btnCachedModeSlider.Name = "btnCachedModeSlider"
        Me.btnCachedModeSlider.Size = New System.Drawing.Size(200, 25)
        Me.btnCachedModeSlider.TabIndex = 15
        Me.btnCachedModeSlider.Values.Text = "Cached Mode Age Slider"
        '
        'btnSaveConfig
        '
        Me.btnSaveConfig.ButtonStyle = ComponentFactory.Krypton.Toolkit.ButtonStyle.ButtonSpec
        Me.btnSaveConfig.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btnSaveConfig.Location = New System.Drawing.Point(0, 524)
        Me.btnSaveConfig.Name = "btnSaveConfig"
        Me.btnSaveConfig.Size = New System.Drawing.Size(200, 42)
        Me.btnSaveConfig.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSaveConfig.TabIndex = 14
        Me.btnSaveConfig.Values.Text = "&Save config file and close"
        '
        'btnCachedMode
        '
        Me.btnCachedMode.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnCachedMode.Location = New System.Drawing.Point(0, 125)
        Me.btnCachedMode.Name = "btnCachedMode"
        Me.btnCachedMode.Size = New System.Drawing.Size(200, 25)
        Me.btnCachedMode.TabIndex = 5
        Me.btnCachedMode.Values.Text = "Cached Mode"
        '
        'btnProfileRename
        '
        Me.btnProfileRename.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnProfileRename.Location = New System.Drawing.Point(0, 100)
        Me.btnProfileRename.Name = "btnProfileRename"
        Me.btnProfileRename.Size = New System.Drawing.Size(200, 25)
        Me.btnProfileRename.TabIndex = 4
        Me.btnProfileRename.Values.Text = "Profile Rename"
        '
        'btnRPCEncryption
        '
        Me.btnRPCEncryption.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnRPCEncryption.Location = New System.Drawing.Point(0, 75)
        Me.btnRPCEncryption.Name = "btnRPCEncryption"
        Me.btnRPCEncryption.Size = New System.Drawing.Size(200, 25)
        Me.btnRPCEncryption.TabIndex = 3
        Me.btnRPCEncryption.Values.Text = "RPC Encryption"
        '
        'btnStartupDialog
        '
        Me.btnStartupDialog.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnStartupDialog.Location = New System.Drawing.Point(0, 50)
        Me.btnStartupDialog.Name = "btnStartupDialog"
        Me.btnStartupDialog.Size = New System.Drawing.Size(200, 25)
        Me.btnStartupDialog.TabIndex = 2
        Me.btnStartupDialog.Values.Text = "Startup Dialog"
        '
        'btnProfileUpdateFilepuf
        '
        Me.btnProfileUpdateFilepuf.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnProfileUpdateFilepuf.Location = New System.Drawing.Point(0, 25)
        Me.btnProfileUpdateFilepuf.Name = "btnProfileUpdateFilepuf"
        Me.btnProfileUpdateFilepuf.Size = New System.Drawing.Size(200, 25)
        Me.btnProfileUpdateFilepuf.TabIndex = 1
        Me.btnProfileUpdateFilepuf.Values.Text = "Profile Update File (.puf)"
        '
        'btnConfigFile
        '
        Me.btnConfigFile.Checked = True
        Me.btnConfigFile.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnConfigFile.Location = New System.Drawing.Point(0, 0)
        Me.btnConfigFile.Name = "btnConfigFile"
        Me.btnConfigFile.Size = New System.Drawing.Size(200, 25)
        Me.btnConfigFile.TabIndex = 0
        Me.btnConfigFile.Values.Text = "Config File"
        '
        'KryptonManager
        '
        Me.KryptonManager.GlobalPalette = Me.KryptonPalette
        Me.KryptonManager.GlobalPaletteMode = ComponentFactory.Krypton.Toolkit.PaletteModeManager.Custom
        '
        'KryptonPalette
        '
        Me.KryptonPalette.BasePaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2007Blue
        Me.KryptonPalette.BaseRenderMode = ComponentFactory.Krypton.Toolkit.RendererMode.Office2010
        Me.KryptonPalette.ButtonStyles.ButtonCommon.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonPalette.Common.StateCommon.Content.LongText.Font = New System.Drawing.Font("Segoe UI", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonPalette.Common.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Segoe UI", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonPalette.HeaderStyles.HeaderCommon.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'ButtonSpecAny1
        '
        Me.ButtonSpecAny1.UniqueName = "6CC7E3793FAB49F1A4B0F2B320B84C4B"
        '
        'KryptonCheckSet
        '
        Me.KryptonCheckSet.CheckButtons.Add(Me.btnConfigFile)
        Me.KryptonCheckSet.CheckButtons.Add(Me.btnProfileUpdateFilepuf)
        Me.KryptonCheckSet.CheckButtons.Add(Me.btnStartupDialog)
        Me.KryptonCheckSet.CheckButtons.Add(Me.btnProfileRename)
        Me.KryptonCheckSet.CheckButtons.Add(Me.btnCachedMode)
        Me.KryptonCheckSet.CheckButtons.Add(Me.btnPSTReconnect)
        Me.KryptonCheckSet.CheckButtons.Add(Me.btnLogsFolder)
        Me.KryptonCheckSet.CheckButtons.Add(Me.btnRPCoverHTTPs)
        Me.KryptonCheckSet.CheckButtons.Add(Me.btnSaveConfig)
        Me.KryptonCheckSet.CheckButtons.Add(Me.btnRPCEncryption)
        Me.KryptonCheckSet.CheckButtons.Add(Me.chkOSTFileLocation)
        Me.KryptonCheckSet.CheckButtons.Add(Me.btnPostScript)
        Me.KryptonCheckSet.CheckButtons.Add(Me.btnPreScript)
        Me.KryptonCheckSet.CheckButtons.Add(Me.chkProfileBackup)
        Me.KryptonCheckSet.CheckButtons.Add(Me.btnRemoveOutlookServices)
        Me.KryptonCheckSet.CheckButtons.Add(Me.btnCachedModeSlider)
        Me.KryptonCheckSet.CheckButtons.Add(Me.chkOutlookRunningPage)
        Me.KryptonCheckSet.CheckButtons.Add(Me.chkOL2016Autodiscover)
        Me.KryptonCheckSet.CheckedButton = Me.btnConfigFile
        '
        'frmProfConfig
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(497, 606)
        Me.Controls.Add(Me.KryptonPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmProfConfig"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.StateCommon.Back.Color1 = System.Drawing.Color.FromArgb(CType(CType(176, Byte), Integer), CType(CType(203, Byte), Integer), CType(CType(239, Byte), Integer))
        Me.StateCommon.Back.Color2 = System.Drawing.Color.White
        Me.StateCommon.Back.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.GlassCheckedFull
        Me.Text = "Profile Manager Configuration Editor - Ellerix Inc."
        Me.page_ConfigFile.ResumeLayout(False)
        Me.page_ConfigFile.PerformLayout()
        Me.page_PUFFile.ResumeLayout(False)
        Me.page_ShowDialog.ResumeLayout(False)
        Me.page_ShowDialog.PerformLayout()
        CType(Me.grpShowUpdateWindow.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpShowUpdateWindow.Panel.ResumeLayout(False)
        Me.grpShowUpdateWindow.Panel.PerformLayout()
        CType(Me.grpShowUpdateWindow, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpShowUpdateWindow.ResumeLayout(False)
        Me.page_RenameProfile.ResumeLayout(False)
        Me.page_RenameProfile.PerformLayout()
        Me.page_CachedMode.ResumeLayout(False)
        Me.page_CachedMode.PerformLayout()
        CType(Me.cboPFFavorites, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboHeaderMode, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboUpdateMode, System.ComponentModel.ISupportInitialize).EndInit()
        Me.page_PSTReconnect.ResumeLayout(False)
        Me.page_PSTReconnect.PerformLayout()
        Me.page_Logs.ResumeLayout(False)
        Me.page_ROH.ResumeLayout(False)
        Me.page_ROH.PerformLayout()
        CType(Me.grpROHSettings.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpROHSettings.Panel.ResumeLayout(False)
        Me.grpROHSettings.Panel.PerformLayout()
        CType(Me.grpROHSettings, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpROHSettings.ResumeLayout(False)
        CType(Me.cboROHAuthenticationMode, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboROHUpdateMode, System.ComponentModel.ISupportInitialize).EndInit()
        Me.page_RPCEncryption.ResumeLayout(False)
        Me.page_RPCEncryption.PerformLayout()
        Me.page_OSTLocation.ResumeLayout(False)
        Me.page_OSTLocation.PerformLayout()
        Me.page_Remove_Outlook_Services.ResumeLayout(False)
        Me.page_Profile_Backup.ResumeLayout(False)
        Me.page_Pre_Update_Script.ResumeLayout(False)
        Me.page_Post_Update_Script.ResumeLayout(False)
        Me.page_OST_Slider.ResumeLayout(False)
        Me.page_OST_Slider.PerformLayout()
        Me.page_OutlookRunning.ResumeLayout(False)
        Me.page_OutlookRunning.PerformLayout()
        CType(Me.grpOutlookOpenActions.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpOutlookOpenActions.Panel.ResumeLayout(False)
        Me.grpOutlookOpenActions.Panel.PerformLayout()
        CType(Me.grpOutlookOpenActions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpOutlookOpenActions.ResumeLayout(False)
        Me.page_OL2016Autodiscover.ResumeLayout(False)
        Me.page_OL2016Autodiscover.PerformLayout()
        Me.page_MailboxDetails.ResumeLayout(False)
        Me.page_MailboxDetails.PerformLayout()
        CType(Me.KryptonPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonPanel.ResumeLayout(False)
        CType(Me.tabsMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabsMain.ResumeLayout(False)
        CType(Me.grpConfigurableItems.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpConfigurableItems.Panel.ResumeLayout(False)
        Me.grpConfigurableItems.Panel.PerformLayout()
        CType(Me.grpConfigurableItems, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpConfigurableItems.ResumeLayout(False)
        CType(Me.KryptonCheckSet, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
