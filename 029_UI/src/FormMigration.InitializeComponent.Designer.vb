Partial Class FormMigration
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.UltraExplorerBarContainerControl1 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
        Me.pnlEx2013Language = New ComponentFactory.Krypton.Toolkit.KryptonPanel
        Me.lblMsExchUserCulture = New ComponentFactory.Krypton.Toolkit.KryptonLinkLabel
        Me.pnlEx2013LanguageSettings = New ComponentFactory.Krypton.Toolkit.KryptonPanel
        Me.chkUseExch2013LanguageMappingFile = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.UltraLabel88 = New Infragistics.Win.Misc.UltraLabel
        Me.txtExch2013LanguageMappingFile = New ComponentFactory.Krypton.Toolkit.KryptonTextBox
        Me.btnExch2013LanguageMappingFile = New ComponentFactory.Krypton.Toolkit.ButtonSpecAny
        Me.cboExch2013Languages = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.UltraLabel73 = New Infragistics.Win.Misc.UltraLabel
        Me.UltraLabel72 = New Infragistics.Win.Misc.UltraLabel
        Me.chkApplyLanguageSettingToBatch = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.UltraLabel61 = New Infragistics.Win.Misc.UltraLabel
        Me.UltraLabel57 = New Infragistics.Win.Misc.UltraLabel
        Me.chkMigADDisplayProps = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.UltraExplorerBarContainerControl2 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
        Me.txtProfilePath = New Global.UI.EllerixOptionsSet
        Me.txtLoginScript = New Global.UI.EllerixOptionsSet
        Me.UltraExplorerBarContainerControl7 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
        Me.UltraGroupBox3 = New Infragistics.Win.Misc.UltraGroupBox
        Me.UltraLabel71 = New Infragistics.Win.Misc.UltraLabel
        Me.optsPOP3 = New Infragistics.Win.UltraWinEditors.UltraOptionSet
        Me.UltraLabel70 = New Infragistics.Win.Misc.UltraLabel
        Me.optsIMAP4 = New Infragistics.Win.UltraWinEditors.UltraOptionSet
        Me.chkPreserveExistingPrimaryAddresses = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.UltraLabel35 = New Infragistics.Win.Misc.UltraLabel
        Me.UltraLabel66 = New Infragistics.Win.Misc.UltraLabel
        Me.optsEAS = New Infragistics.Win.UltraWinEditors.UltraOptionSet
        Me.UltraLabel65 = New Infragistics.Win.Misc.UltraLabel
        Me.optsOA = New Infragistics.Win.UltraWinEditors.UltraOptionSet
        Me.UltraLabel68 = New Infragistics.Win.Misc.UltraLabel
        Me.optsMAPIAccess = New Infragistics.Win.UltraWinEditors.UltraOptionSet
        Me.UltraLabel37 = New Infragistics.Win.Misc.UltraLabel
        Me.SetOutlookWebAccess = New Infragistics.Win.UltraWinEditors.UltraOptionSet
        Me.UltraLabel33 = New Infragistics.Win.Misc.UltraLabel
        Me.DownGradeX400 = New Infragistics.Win.UltraWinEditors.UltraOptionSet
        Me.UltraLabel29 = New Infragistics.Win.Misc.UltraLabel
        Me.HideFromAddressBook = New Infragistics.Win.UltraWinEditors.UltraOptionSet
        Me.grpMessageSizeLimit = New Infragistics.Win.Misc.UltraGroupBox
        Me.txtMessageSizeLimit = New Infragistics.Win.UltraWinEditors.UltraNumericEditor
        Me.SendingMessageSizeLimitOption = New Infragistics.Win.UltraWinEditors.UltraOptionSet
        Me.UltraLabel17 = New Infragistics.Win.Misc.UltraLabel
        Me.grpStorageLimit = New Infragistics.Win.Misc.UltraGroupBox
        Me.ExchangeStorageLimits = New Infragistics.Win.UltraWinEditors.UltraOptionSet
        Me.txtProhibitSendAtKB = New Infragistics.Win.UltraWinEditors.UltraNumericEditor
        Me.txtIssueWarningAtKB = New Infragistics.Win.UltraWinEditors.UltraNumericEditor
        Me.chkProhibitSendnRreceiveAtKB = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.chkProhibitSendAtKB = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.chkIssueWarningatKB = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.txtProhibitSendnRreceiveAtKB = New Infragistics.Win.UltraWinEditors.UltraNumericEditor
        Me.grpReceipientLimits = New Infragistics.Win.Misc.UltraGroupBox
        Me.ExchangeRecipientLimit = New Infragistics.Win.UltraWinEditors.UltraOptionSet
        Me.txtReceipientLimit = New Infragistics.Win.UltraWinEditors.UltraNumericEditor
        Me.grpReceivingMessageSizeLimit = New Infragistics.Win.Misc.UltraGroupBox
        Me.ReceivingMessageSizeLimit = New Infragistics.Win.UltraWinEditors.UltraOptionSet
        Me.txtReceivingMessageSizeLimit = New Infragistics.Win.UltraWinEditors.UltraNumericEditor
        Me.UltraExplorerBarContainerControl8 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
        Me.chkDonotAllowOutOfOfficeMessage = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.UltraExplorerBarContainerControl4 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
        Me.chkExtensionLogFile = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.txtUMMailBoxPolicy = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.txtUMExtension = New Infragistics.Win.UltraWinEditors.UltraNumericEditor
        Me.chkGenerateUMExtension = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.rdoUMPhoneValue = New Infragistics.Win.UltraWinEditors.UltraOptionSet
        Me.chkAssignUMMailboxExtension = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.butUMMailBoxPolicy = New Infragistics.Win.Misc.UltraButton
        Me.chkEnableUMUsers = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.chkDisableUMUsers = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.UltraLabel64 = New Infragistics.Win.Misc.UltraLabel
        Me.lblUMOptions = New Infragistics.Win.Misc.UltraLabel
        Me.UltraExplorerBarContainerControl5 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
        Me.butActiveSyncMailBoxPolicy = New Infragistics.Win.Misc.UltraButton
        Me.txtActiveSyncMailboxPolicy = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.lblExchange2007ActiveSync = New Infragistics.Win.Misc.UltraLabel
        Me.UltraPictureBox10 = New Infragistics.Win.UltraWinEditors.UltraPictureBox
        Me.chkDisableActiveSyncSupport = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.chkAssignActiveSyncMailboxPolicy = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.lblActiveSyncMailBoxPolicy = New Infragistics.Win.Misc.UltraLabel
        Me.chkEnableActiveSyncSupport = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.UltraExplorerBarContainerControl6 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
        Me.lblMRM = New Infragistics.Win.Misc.UltraLabel
        Me.UltraLabel69 = New Infragistics.Win.Misc.UltraLabel
        Me.chkDisableMRMMailboxPolicy = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.butMRMMailboxPolicy = New Infragistics.Win.Misc.UltraButton
        Me.txtMRMMailboxPolicy = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.lblMRMMailboxPolicy = New Infragistics.Win.Misc.UltraLabel
        Me.chkEnableMRMMailboxPolicy = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.UltraTabPageControl7 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.lblClearPreBatchScriptValues = New System.Windows.Forms.LinkLabel
        Me.Label11 = New System.Windows.Forms.Label
        Me.UltraLabel90 = New Infragistics.Win.Misc.UltraLabel
        Me.butprebatchscriptfile = New Infragistics.Win.Misc.UltraButton
        Me.txtprebatchScriptParameters = New Global.UI.EllerixOptionsSet
        Me.txtprebatchscriptEngine = New Global.UI.EllerixOptionsSet
        Me.txtprebatchscriptScriptFile = New Global.UI.EllerixOptionsSet
        Me.chkrunprebatchscript = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.UltraTabPageControl23 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.UltraGroupBox19 = New Infragistics.Win.Misc.UltraGroupBox
        Me.PictureBox3 = New System.Windows.Forms.PictureBox
        Me.lblClearPreMailboxScriptValues = New System.Windows.Forms.LinkLabel
        Me.Label10 = New System.Windows.Forms.Label
        Me.butPreShowParameters = New Infragistics.Win.Misc.UltraButton
        Me.UltraLabel80 = New Infragistics.Win.Misc.UltraLabel
        Me.butPreScriptBrowseFile = New Infragistics.Win.Misc.UltraButton
        Me.chkWaitForPreScripting = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.txtPreScriptParameters = New Global.UI.EllerixOptionsSet
        Me.txtPreScriptEngine = New Global.UI.EllerixOptionsSet
        Me.txtPreScriptFile = New Global.UI.EllerixOptionsSet
        Me.chkRunPreScript = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.UltraTabPageControl24 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.UltraGroupBox20 = New Infragistics.Win.Misc.UltraGroupBox
        Me.PictureBox4 = New System.Windows.Forms.PictureBox
        Me.lblClearPostMailboxScriptValues = New System.Windows.Forms.LinkLabel
        Me.Label9 = New System.Windows.Forms.Label
        Me.butPostShowParameters = New Infragistics.Win.Misc.UltraButton
        Me.UltraLabel81 = New Infragistics.Win.Misc.UltraLabel
        Me.butBrowsePostScriptFile = New Infragistics.Win.Misc.UltraButton
        Me.chkWaitforPostScript = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.txtPostScriptParameters = New Global.UI.EllerixOptionsSet
        Me.txtPostScriptEngine = New Global.UI.EllerixOptionsSet
        Me.txtPostScriptFile = New Global.UI.EllerixOptionsSet
        Me.chkRunPostScript = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.UltraTabPageControl25 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.UltraGroupBox21 = New Infragistics.Win.Misc.UltraGroupBox
        Me.butFinalizeRemoveParameters = New Infragistics.Win.Misc.UltraButton
        Me.butFinalizeScriptParameter = New Infragistics.Win.Misc.UltraButton
        Me.UltraLabel82 = New Infragistics.Win.Misc.UltraLabel
        Me.butBrowseFinalizeScriptFile = New Infragistics.Win.Misc.UltraButton
        Me.chkWaitforFinalizeScript = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.txtFinalizeScriptParameters = New Global.UI.EllerixOptionsSet
        Me.txtFinalizeScriptEngine = New Global.UI.EllerixOptionsSet
        Me.txtFinalizeScriptFile = New Global.UI.EllerixOptionsSet
        Me.chkRunFinalizeScript = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.UltraTabPageControl21 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.grpMode = New Infragistics.Win.Misc.UltraGroupBox
        Me.rdoCoexistenceMode = New Infragistics.Win.UltraWinEditors.UltraOptionSet
        Me.grpCreationOptions = New Infragistics.Win.Misc.UltraGroupBox
        Me.lblForwardConfigDisabled = New System.Windows.Forms.Label
        Me.lblShowOffice365Domains = New System.Windows.Forms.LinkLabel
        Me.butAdvancedOptions_CRs = New Infragistics.Win.Misc.UltraButton
        Me.chkAddContactoDLs = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.chkHideContactObject = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.chkDelivertoSourceAndForward = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.UltraFormattedLinkLabel2 = New Infragistics.Win.FormattedLinkLabel.UltraFormattedLinkLabel
        Me.butLearnAbtCoexistence = New Infragistics.Win.FormattedLinkLabel.UltraFormattedLinkLabel
        Me.txtContactAddressCreationType = New System.Windows.Forms.TextBox
        Me.UltraPictureBox4 = New Infragistics.Win.UltraWinEditors.UltraPictureBox
        Me.txtSMTPNamespace = New System.Windows.Forms.TextBox
        Me.UltraPictureBox5 = New Infragistics.Win.UltraWinEditors.UltraPictureBox
        Me.rdoCoexistoptions = New Infragistics.Win.UltraWinEditors.UltraOptionSet
        Me.UltraLabel30 = New Infragistics.Win.Misc.UltraLabel
        Me.grpContactCreation = New Infragistics.Win.Misc.UltraGroupBox
        Me.butBrowseForContactLocation = New Infragistics.Win.Misc.UltraButton
        Me.txtContactCreateoption = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.rdoContactCreationOptions = New Infragistics.Win.UltraWinEditors.UltraOptionSet
        Me.UltraTabPageControl27 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.UltraLabel25 = New Infragistics.Win.Misc.UltraLabel
        Me.chkClearADCGlobalNames = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.chkHasADC = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.pageMatchedRecipients = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.cmdMatchedSelectNone = New Infragistics.Win.Misc.UltraButton
        Me.AutoMatchByContainer = New Infragistics.Win.Misc.UltraButton
        Me.cmdMatchedSelectAll = New Infragistics.Win.Misc.UltraButton
        Me.btnUnmatchSelected = New Infragistics.Win.Misc.UltraButton
        Me.butReportMatched = New Infragistics.Win.Misc.UltraButton
        Me.lstvMatchedRecipientsLV = New Infragistics.Win.UltraWinListView.UltraListView
        Me.UltraTabPageControl15 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.butExportUnmatched = New Infragistics.Win.Misc.UltraButton
        Me.btnAutoMatch = New Infragistics.Win.Misc.UltraDropDownButton
        Me.popupAutoMatch = New Infragistics.Win.Misc.UltraPopupControlContainer(Me.components)
        Me.cmdUnmatchedselectnone = New Infragistics.Win.Misc.UltraButton
        Me.cmdunmatchedSelectall = New Infragistics.Win.Misc.UltraButton
        Me.butCreateADAccountForSelected = New Infragistics.Win.Misc.UltraButton
        Me.butBrowseForMatch = New Infragistics.Win.Misc.UltraButton
        Me.butRemoveSelectedFromMigration = New Infragistics.Win.Misc.UltraButton
        Me.lstvUnmatchedRecipients = New Infragistics.Win.UltraWinListView.UltraListView
        Me.btnFindMatch = New Infragistics.Win.Misc.UltraButton
        Me.pageADProperties = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.exbrADOptions = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar
        Me.UltraTabPageControl18 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.UltraExplorerBar4 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar
        Me.UltraTabPageControl9 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.UltraExplorerBar2 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar
        Me.UltraTabPageControl17 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.UltraExplorerBar3 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar
        Me.pageGeneralMigrationOptions = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.lblOffice365UsageText = New Infragistics.Win.Misc.UltraLabel
        Me.cboUserLocation = New System.Windows.Forms.ComboBox
        Me.lblO365Usage = New System.Windows.Forms.Label
        Me.UltraLabel91 = New Infragistics.Win.Misc.UltraLabel
        Me.chkMigrateSendAs = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.lblTargetCASExclusionsExist = New Infragistics.Win.Misc.UltraLabel
        Me.gbExchange2010MailboxType = New System.Windows.Forms.GroupBox
        Me.lblMailboxTypeEx2010 = New Infragistics.Win.Misc.UltraLabel
        Me.cboTargetmailboxtype = New System.Windows.Forms.ComboBox
        Me.btnManageTargetCASExclusions = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.lblSourceCASExclusionsExist = New Infragistics.Win.Misc.UltraLabel
        Me.UltraLabel36 = New Infragistics.Win.Misc.UltraLabel
        Me.chkMigADMailboxRights = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.btnManageSourceCASExclusions = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.lblDisbaleSourceWindowsAccount = New Infragistics.Win.Misc.UltraLabel
        Me.UltraLabel24 = New Infragistics.Win.Misc.UltraLabel
        Me.chkDisableSourceWindowsAccount = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.chkInstallPerformanceCounters = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.chkPreserveLegacyDN = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.pageMailboxOwnership = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.btnChangeLinkedCreds = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.CmdAssocSelectCredentials = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.ChkUseExistingAssocAccount = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.UltraLabel83 = New Infragistics.Win.Misc.UltraLabel
        Me.chkAssignWindowAccountRights = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.ChkCreateLinkEdMailboxesEx2007 = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.ChkCreateAssociatedExternalAccount = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.UltraTabPageControl22 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.ScriptPickerControl = New PowershellScriptingConfigurator.ctlScriptPicker
        Me.KryptonLinkLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLinkLabel
        Me.KryptonWrapLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
        Me.UltraTabControl4 = New Infragistics.Win.UltraWinTabControl.UltraTabControl
        Me.UltraTabSharedControlsPage5 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
        Me.grpScriptingTargetLevel = New ComponentFactory.Krypton.Toolkit.KryptonGroup
        Me.cboScriptingTargetLevel = New ComponentFactory.Krypton.Toolkit.KryptonComboBox
        Me.btnScriptingTargetLevelCancel = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.btnScriptingTargetLevelSave = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.grpScriptingSourceLevel = New ComponentFactory.Krypton.Toolkit.KryptonGroup
        Me.cboScriptingSourceLevel = New ComponentFactory.Krypton.Toolkit.KryptonComboBox
        Me.btnScriptingSourceLevelCancel = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.btnScriptingSourceLevelSave = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.lblScriptingDescription = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
        Me.lblScriptingAccessLevelSource = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.KryptonLabel7 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.KryptonLabel8 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.lblScriptingAccessLevelTarget = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.KryptonLabel6 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.btnScriptingSourceAccessLevel = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.btnScriptingTargetAccessLevel = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.btnClearEventPackage = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.btnSaveEventPackage = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.btnLoadEventPackage = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.KryptonWrapLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.lblCreatingSAs2 = New Infragistics.Win.Misc.UltraLabel
        Me.lblO365TotalServiceAccounts = New Infragistics.Win.Misc.UltraLabel
        Me.lblCreatingSAs = New Infragistics.Win.Misc.UltraLabel
        Me.cmdApplyOffice365SAChanges = New Infragistics.Win.Misc.UltraButton
        Me.lbltotalInstalledProcessors = New Infragistics.Win.Misc.UltraLabel
        Me.UltraLabel39 = New Infragistics.Win.Misc.UltraLabel
        Me.lblPerformance = New Infragistics.Win.Misc.UltraLabel
        Me.TotalMigrationProcesses = New System.Windows.Forms.NumericUpDown
        Me.UltraLabel21 = New Infragistics.Win.Misc.UltraLabel
        Me.ChkUseFileBackingforDupeTables = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.UltraLabel20 = New Infragistics.Win.Misc.UltraLabel
        Me.UltraTabPageControl2 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.UltraLabel51 = New Infragistics.Win.Misc.UltraLabel
        Me.gbDryRun = New Infragistics.Win.Misc.UltraGroupBox
        Me.ChkDryRun_ExcludeEmailPols = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.ChkDryRun_UniqueEmails = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.chkDryRun_HidefromAB = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.UltraLabel40 = New Infragistics.Win.Misc.UltraLabel
        Me.tabPageSharePoint = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.UltraGroupBox5 = New Infragistics.Win.Misc.UltraGroupBox
        Me.cmdTestSharepoint = New Infragistics.Win.Misc.UltraButton
        Me.lblSPServerName = New Infragistics.Win.Misc.UltraLabel
        Me.UltraLabel43 = New Infragistics.Win.Misc.UltraLabel
        Me.UltraLabel44 = New Infragistics.Win.Misc.UltraLabel
        Me.lblSPIntegration = New Infragistics.Win.Misc.UltraLabel
        Me.cmdSharepoint = New Infragistics.Win.Misc.UltraButton
        Me.UltraLabel42 = New Infragistics.Win.Misc.UltraLabel
        Me.UltraLabel41 = New Infragistics.Win.Misc.UltraLabel
        Me.UltraPictureBox15 = New Infragistics.Win.UltraWinEditors.UltraPictureBox
        Me.UltraTabPageControl4 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.cmdBrowseForConsolidatedLogsPath = New System.Windows.Forms.Button
        Me.txtConsolidatedLogsPath = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.chkConsolidateLogs = New System.Windows.Forms.CheckBox
        Me.UltraLabel48 = New Infragistics.Win.Misc.UltraLabel
        Me.UltraLabel45 = New Infragistics.Win.Misc.UltraLabel
        Me.UltraTabPageControl26 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.butLanguageMap = New Infragistics.Win.Misc.UltraButton
        Me.UltraLabel84 = New Infragistics.Win.Misc.UltraLabel
        Me.UltraPictureBox13 = New Infragistics.Win.UltraWinEditors.UltraPictureBox
        Me.cboDefaultLanguage = New System.Windows.Forms.ComboBox
        Me.tabPageNotificationSettings = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.cmdTestEmail = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.cmdRemoveEmail = New System.Windows.Forms.Button
        Me.cmdAddEmailAddress = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.NumNotifyEveryXMins = New System.Windows.Forms.NumericUpDown
        Me.lvEmailAddresses = New System.Windows.Forms.ListView
        Me.Email = New System.Windows.Forms.ColumnHeader
        Me.ChkSendNotications = New System.Windows.Forms.CheckBox
        Me.UltraLabel49 = New Infragistics.Win.Misc.UltraLabel
        Me.UltraLabel50 = New Infragistics.Win.Misc.UltraLabel
        Me.UltraTabPageControl6 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.chkProvisionandpause = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.cboMigStartDate = New System.Windows.Forms.DateTimePicker
        Me.cboMigStarttime = New System.Windows.Forms.DateTimePicker
        Me.rdoMigStartTime = New Infragistics.Win.UltraWinEditors.UltraOptionSet
        Me.pageReview = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.btnCancelTests = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.UltraLabel7 = New Infragistics.Win.Misc.UltraLabel
        Me.UltraGroupBox9 = New Infragistics.Win.Misc.UltraGroupBox
        Me.lblCoexistanceNameSapce = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.lblCreateLinked = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.LblProfileManagerEnabled = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.lblNotifyEnabled = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.lbloperatingmode = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.lblIsBackFill = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.lblMigrationType = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.lblCoexistanceEnabled = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.lblTotalRecipientsinBatch = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.lblcurrentTask = New Infragistics.Win.Misc.UltraLabel
        Me.pbjobstart = New Infragistics.Win.UltraWinProgressBar.UltraProgressBar
        Me.lblMigStart_StartTime = New Infragistics.Win.Misc.UltraLabel
        Me.lblMigStart_StartTime_ButGoNow = New System.Windows.Forms.Button
        Me.lblMigStart_CopyFiles = New Infragistics.Win.Misc.UltraLabel
        Me.lblMigStart_StartTime_ButCancel = New System.Windows.Forms.Button
        Me.lblMigStart_Environ = New Infragistics.Win.Misc.UltraLabel
        Me.lblMigStart_Environ_Deatil = New Infragistics.Win.Misc.UltraLabel
        Me.lblMigStart_StartTime_Deatil = New Infragistics.Win.Misc.UltraLabel
        Me.picWaitTests = New System.Windows.Forms.PictureBox
        Me.lblMapiWait = New Infragistics.Win.Misc.UltraLabel
        Me.pageConnectTestResults = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.btnStartMigration = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.lblFailedServersWarning = New Infragistics.Win.Misc.UltraLabel
        Me.lvDatabaseConnectionTestResults = New Infragistics.Win.UltraWinListView.UltraListView
        Me.lvServerConnectionTestResults = New Infragistics.Win.UltraWinListView.UltraListView
        Me.lblFailedDatabases = New Infragistics.Win.Misc.UltraLabel
        Me.UltraLabel93 = New Infragistics.Win.Misc.UltraLabel
        Me.UltraLabel89 = New Infragistics.Win.Misc.UltraLabel
        Me.lblFailedServers = New Infragistics.Win.Misc.UltraLabel
        Me.pageWelcome = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.PictureBox6 = New System.Windows.Forms.PictureBox
        Me.grpSettings = New Infragistics.Win.Misc.UltraExpandableGroupBox
        Me.SettingsGroupBox = New Infragistics.Win.Misc.UltraExpandableGroupBoxPanel
        Me.chkUseSettingsFile = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.btnBrowseforSettingsFile = New Infragistics.Win.Misc.UltraButton
        Me.chkAlwaysUseSettings = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.UltraLabel6 = New Infragistics.Win.Misc.UltraLabel
        Me.txtSettingsFileLocation = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.UltraLabel27 = New Infragistics.Win.Misc.UltraLabel
        Me.UltraLabel10 = New Infragistics.Win.Misc.UltraLabel
        Me.UltraLabel9 = New Infragistics.Win.Misc.UltraLabel
        Me.pagePlatformSelections = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.UltraPictureBox1 = New Infragistics.Win.UltraWinEditors.UltraPictureBox
        Me.UltraLabel11 = New Infragistics.Win.Misc.UltraLabel
        Me.UltraLabel12 = New Infragistics.Win.Misc.UltraLabel
        Me.grpSourceInfo = New Infragistics.Win.Misc.UltraGroupBox
        Me.btnConfigureROHSource = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.chkNoLDAP_Source = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.chkUseROHforSource = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.chkIntraOrgMigration = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.cboSourceExchangeVersion = New System.Windows.Forms.ComboBox
        Me.UltraLabel31 = New Infragistics.Win.Misc.UltraLabel
        Me.grpTargetInfo = New Infragistics.Win.Misc.UltraGroupBox
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnConfigureROHTarget = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.chkNoLDAP_Target = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.chkDryRun = New System.Windows.Forms.CheckBox
        Me.chkUseROHforTarget = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.lblPowerShell = New Infragistics.Win.Misc.UltraLabel
        Me.cbotargetExchangeVersion = New System.Windows.Forms.ComboBox
        Me.UltraLabel32 = New Infragistics.Win.Misc.UltraLabel
        Me.pageSourceEnvironment = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.UltraPictureBox7 = New Infragistics.Win.UltraWinEditors.UltraPictureBox
        Me.lblSourceValidate = New Infragistics.Win.Misc.UltraLabel
        Me.lblTabDescription_SourceServer = New Infragistics.Win.Misc.UltraLabel
        Me.lblTabCaption_SourceServer = New Infragistics.Win.Misc.UltraLabel
        Me.tabsSourceCreds = New System.Windows.Forms.TabControl
        Me.pageCredsSourceLDAP = New System.Windows.Forms.TabPage
        Me.lblUseCredPickerSourceLdap = New System.Windows.Forms.Label
        Me.credsSourceAD = New Ellerix.Components.ADCredentialSelector
        Me.lblActiveDirectoryCredentials = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.LinkLabel2 = New System.Windows.Forms.LinkLabel
        Me.pageCredsSourceMapi = New System.Windows.Forms.TabPage
        Me.lblUseCredPickerSourceMapi = New System.Windows.Forms.Label
        Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.LinkLabel5 = New System.Windows.Forms.LinkLabel
        Me.credsSourceMAPI = New Ellerix.Components.ADCredentialSelector
        Me.pageCredsSourceOffice365 = New System.Windows.Forms.TabPage
        Me.KryptonLabel5 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.pageTargetEnvironment = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.lblpowershell2010 = New Infragistics.Win.Misc.UltraLabel
        Me.UltraPictureBox9 = New Infragistics.Win.UltraWinEditors.UltraPictureBox
        Me.lbltargetChecks = New Infragistics.Win.Misc.UltraLabel
        Me.UltraLabel22 = New Infragistics.Win.Misc.UltraLabel
        Me.UltraLabel23 = New Infragistics.Win.Misc.UltraLabel
        Me.tabsTargetCreds = New System.Windows.Forms.TabControl
        Me.pageCredsTargetLDAP = New System.Windows.Forms.TabPage
        Me.lblUseCredPickerTargetLdap = New System.Windows.Forms.Label
        Me.credsTargetAD = New Ellerix.Components.ADCredentialSelector
        Me.KryptonLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.LinkLabel3 = New System.Windows.Forms.LinkLabel
        Me.pageCredsTargetMapi = New System.Windows.Forms.TabPage
        Me.lblUseCredPickerTargetMapi = New System.Windows.Forms.Label
        Me.KryptonLabel3 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.LinkLabel7 = New System.Windows.Forms.LinkLabel
        Me.credsTargetMapi = New Ellerix.Components.ADCredentialSelector
        Me.pageCredsTargetOffice365 = New System.Windows.Forms.TabPage
        Me.lblUseCredPickerTargetO365 = New System.Windows.Forms.Label
        Me.LinkLabel4 = New System.Windows.Forms.LinkLabel
        Me.UltraPictureBox2 = New Infragistics.Win.UltraWinEditors.UltraPictureBox
        Me.KryptonLabel4 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.LinkLabel6 = New System.Windows.Forms.LinkLabel
        Me.credsTargetOffice365 = New Ellerix.Components.ADCredentialSelector
        Me.pageCoexistence = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.UltraPictureBox6 = New Infragistics.Win.UltraWinEditors.UltraPictureBox
        Me.UltraTab_Coexistence = New Infragistics.Win.UltraWinTabControl.UltraTabControl
        Me.UltraTabSharedControlsPage6 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
        Me.UltraLabel15 = New Infragistics.Win.Misc.UltraLabel
        Me.UltraLabel16 = New Infragistics.Win.Misc.UltraLabel
        Me.pageSourceSelections = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.lblSourceSelections = New Infragistics.Win.Misc.UltraLabel
        Me.pbarSourceSelections = New Infragistics.Win.UltraWinProgressBar.UltraProgressBar
        Me.lblSelectedSize = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.UltraGroupBox12 = New Infragistics.Win.Misc.UltraGroupBox
        Me.BtnMarkASVIP = New Infragistics.Win.Misc.UltraButton
        Me.btnImportFromEmailList = New Infragistics.Win.Misc.UltraButton
        Me.cmdrecipselectnone = New Infragistics.Win.Misc.UltraButton
        Me.CmdRecipSelectall = New Infragistics.Win.Misc.UltraButton
        Me.butRemoveSelected = New Infragistics.Win.Misc.UltraButton
        Me.lstvSourceSelectionsLV = New Infragistics.Win.UltraWinListView.UltraListView
        Me.lblRecipisSelectedforMig = New Infragistics.Win.Misc.UltraLabel
        Me.butLoadSourceObjectsFromSavedSelections = New Infragistics.Win.Misc.UltraButton
        Me.butBrowseForSourceObjects = New Infragistics.Win.Misc.UltraButton
        Me.butImportSourceObjectsFromCVS = New Infragistics.Win.Misc.UltraButton
        Me.butReportSourceObjects = New Infragistics.Win.Misc.UltraButton
        Me.cboGroupRecipSelectionsBy = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.btnPickFromPasswordList = New Infragistics.Win.Misc.UltraButton
        Me.btnPickSourceFromAB = New Infragistics.Win.Misc.UltraButton
        Me.UltraLabel46 = New Infragistics.Win.Misc.UltraLabel
        Me.UltraLabel47 = New Infragistics.Win.Misc.UltraLabel
        Me.pageTargetMatching = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.lblcustommatchenabled = New Infragistics.Win.Misc.UltraLabel
        Me.cboUnmatched = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.cboMatching = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.tabMatchedRecipients = New Infragistics.Win.UltraWinTabControl.UltraTabControl
        Me.UltraTabSharedControlsPage3 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
        Me.UltraLabel4 = New Infragistics.Win.Misc.UltraLabel
        Me.UltraLabel5 = New Infragistics.Win.Misc.UltraLabel
        Me.pageStoreAssignments = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.ButSelectO365License = New Infragistics.Win.Misc.UltraButton
        Me.ButAutoAssignExchangeDatabase = New Infragistics.Win.Misc.UltraButton
        Me.cmdmailstoreselectnone = New Infragistics.Win.Misc.UltraButton
        Me.cmdmailstoneselectall = New Infragistics.Win.Misc.UltraButton
        Me.butReprovisionMailbox = New Infragistics.Win.Misc.UltraButton
        Me.butSaveSourceAndTargetSelections = New Infragistics.Win.Misc.UltraButton
        Me.butSetTargetStoreforSelected = New Infragistics.Win.Misc.UltraButton
        Me.butReportMailStore = New Infragistics.Win.Misc.UltraButton
        Me.lstvMailStoreAssigments = New Infragistics.Win.UltraWinListView.UltraListView
        Me.ContextMenuStorageGroup = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TsUnassignUsers = New System.Windows.Forms.ToolStripMenuItem
        Me.UltraLabel14 = New Infragistics.Win.Misc.UltraLabel
        Me.UltraLabel18 = New Infragistics.Win.Misc.UltraLabel
        Me.lblAssignedRecipientsCount = New Infragistics.Win.Misc.UltraLabel
        Me.cboGroupByMailStore = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.pageMailDataOptions = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.lblMessageClassExclusionsAreInUse = New System.Windows.Forms.Label
        Me.btnCustomMessageTypeExclusions = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.chkAutoStartStageTwo = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.btnConfigureBackgroundMigrator = New Infragistics.Win.Misc.UltraButton
        Me.txtMessageDays = New Infragistics.Win.UltraWinEditors.UltraNumericEditor
        Me.txtMessageSize = New Infragistics.Win.UltraWinEditors.UltraNumericEditor
        Me.lblBackgroundMIgrator = New Infragistics.Win.Misc.UltraLabel
        Me.lblDoNotMigrateOlderMessage = New Infragistics.Win.Misc.UltraLabel
        Me.lblDoNotMigrateOverSpecifiedSize = New Infragistics.Win.Misc.UltraLabel
        Me.lblMailboxDelegates = New Infragistics.Win.Misc.UltraLabel
        Me.lblMailboxRules = New Infragistics.Win.Misc.UltraLabel
        Me.lblMigrateMailboxFolder = New Infragistics.Win.Misc.UltraLabel
        Me.chkUseBackgroundMigrator = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.chkDoNotMigOverMSGDays = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.chkDoNotMigOverMSGSize = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.chkMigRules = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.chkMigSendOnBehalfOF = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.chkMigDelegates = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.chkMigFoldersAndData = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.UltraLabel19 = New Infragistics.Win.Misc.UltraLabel
        Me.lblDataMigrationOptions = New Infragistics.Win.Misc.UltraLabel
        Me.lblMigrateOnBehalfOfRights = New Infragistics.Win.Misc.UltraLabel
        Me.pageTargetProperties = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.tabTargetProperties = New Infragistics.Win.UltraWinTabControl.UltraTabControl
        Me.UltraTabSharedControlsPage4 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
        Me.UltraLabel55 = New Infragistics.Win.Misc.UltraLabel
        Me.UltraLabel56 = New Infragistics.Win.Misc.UltraLabel
        Me.pageMigrationOptions = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.UltraGroupBox18 = New Infragistics.Win.Misc.UltraGroupBox
        Me.MigOptions = New Infragistics.Win.UltraWinTabControl.UltraTabControl
        Me.UltraTabSharedControlsPage2 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
        Me.UltraLabel74 = New Infragistics.Win.Misc.UltraLabel
        Me.UltraLabel75 = New Infragistics.Win.Misc.UltraLabel
        Me.pageProfileManager = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.UltraGroupBox4 = New Infragistics.Win.Misc.UltraGroupBox
        Me.UltraLabel3 = New Infragistics.Win.Misc.UltraLabel
        Me.btnSaveMigrationPackage = New Infragistics.Win.Misc.UltraButton
        Me.grpClientProfileProvisioning = New Infragistics.Win.Misc.UltraGroupBox
        Me.txtCasArrayName = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.RdoUseThisCas = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton
        Me.RdoCasDefault = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton
        Me.chkShutDownOutlookClient = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.UltraFormattedLinkLabel1 = New Infragistics.Win.FormattedLinkLabel.UltraFormattedLinkLabel
        Me.UltraPictureBox14 = New Infragistics.Win.UltraWinEditors.UltraPictureBox
        Me.UltraLabel87 = New Infragistics.Win.Misc.UltraLabel
        Me.btnShowConfigEditor = New Infragistics.Win.Misc.UltraButton
        Me.butBrowseforProfileControlLocation = New Infragistics.Win.Misc.UltraButton
        Me.chkHideProfileManagerUI = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.chkRunCleanReminderSwitch = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.chkRunFreeBusySwitch = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.txtProfileControlFileLocation = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.UltraLabel86 = New Infragistics.Win.Misc.UltraLabel
        Me.chkUseProfileManager = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.UltraLabel76 = New Infragistics.Win.Misc.UltraLabel
        Me.UltraLabel77 = New Infragistics.Win.Misc.UltraLabel
        Me.pageLast = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.UltraPictureBox3 = New Infragistics.Win.UltraWinEditors.UltraPictureBox
        Me.UltraLabel28 = New Infragistics.Win.Misc.UltraLabel
        Me.UltraLabel34 = New Infragistics.Win.Misc.UltraLabel
        Me.UltraLabel26 = New Infragistics.Win.Misc.UltraLabel
        Me.UltraLabel78 = New Infragistics.Win.Misc.UltraLabel
        Me.UltraLabel79 = New Infragistics.Win.Misc.UltraLabel
        Me.UltraPictureBox11 = New Infragistics.Win.UltraWinEditors.UltraPictureBox
        Me.tabsReviewAndMigrate = New Infragistics.Win.UltraWinTabControl.UltraTabControl
        Me.UltraTabSharedControlsPage7 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
        Me.picCloudAni = New System.Windows.Forms.PictureBox
        Me.UltraGroupBox1 = New Infragistics.Win.Misc.UltraGroupBox
        Me.UltraTab_Wizard = New Infragistics.Win.UltraWinTabControl.UltraTabControl
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
        Me.UltraGroupBox11 = New Infragistics.Win.Misc.UltraGroupBox
        Me.lblMode = New System.Windows.Forms.Label
        Me.lblDryRun = New System.Windows.Forms.Label
        Me.butBack = New Infragistics.Win.Misc.UltraButton
        Me.btnNext = New Infragistics.Win.Misc.UltraButton
        Me.UltraLabel13 = New Infragistics.Win.Misc.UltraLabel
        Me.UltraBar_MigSteps = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar
        Me.UltraGroupBox2 = New Infragistics.Win.Misc.UltraGroupBox
        Me.lblO365Status = New ComponentFactory.Krypton.Toolkit.KryptonLinkLabel
        Me.lblFileVersion = New Infragistics.Win.Misc.UltraLabel
        Me.UltraPictureBox12 = New Infragistics.Win.UltraWinEditors.UltraPictureBox
        Me.UltraLabel8 = New Infragistics.Win.Misc.UltraLabel
        Me.UltraLabel1 = New Infragistics.Win.Misc.UltraLabel
        Me.UltraLabel2 = New Infragistics.Win.Misc.UltraLabel
        Me.DockableWindow1 = New Infragistics.Win.UltraWinDock.DockableWindow
        Me.UltraPopupControlContainer1 = New Infragistics.Win.Misc.UltraPopupControlContainer(Me.components)
        Me.MainUIToolTipManager = New Infragistics.Win.UltraWinToolTip.UltraToolTipManager(Me.components)
        Me.KryptonPanel1 = New ComponentFactory.Krypton.Toolkit.KryptonPanel
        Me.PictureBox5 = New System.Windows.Forms.PictureBox
        Me.KryptonManager1 = New ComponentFactory.Krypton.Toolkit.KryptonManager(Me.components)
        Me.KryptonPalette = New ComponentFactory.Krypton.Toolkit.KryptonPalette(Me.components)
        Me.KryptonPalette = New ComponentFactory.Krypton.Toolkit.KryptonPalette(Me.components)
        Me.SFD_Tab = New System.Windows.Forms.SaveFileDialog
        Me.BGwCheckForUpdates = New System.ComponentModel.BackgroundWorker
        Me.pageMigrationOptionsCASExclusions = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.BgwOffice365UserCollection = New System.ComponentModel.BackgroundWorker
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.Ex2007MgmtRuntimeCodeExecutionManager = New Ellerix.CommonClasses.RuntimeCodeExecutionManager(Me.components)
        Me.ConfigSettingsManager1 = New Ellerix.TORRADORConfigSettingsManager.ConfigSettingsManager(Me.components)
        Me.UltraExplorerBarContainerControl1.SuspendLayout()
        CType(Me.pnlEx2013Language, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlEx2013Language.SuspendLayout()
        CType(Me.pnlEx2013LanguageSettings, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlEx2013LanguageSettings.SuspendLayout()
        CType(Me.cboExch2013Languages, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraExplorerBarContainerControl2.SuspendLayout()
        Me.UltraExplorerBarContainerControl7.SuspendLayout()
        CType(Me.UltraGroupBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox3.SuspendLayout()
        CType(Me.optsPOP3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.optsIMAP4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.optsEAS, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.optsOA, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.optsMAPIAccess, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SetOutlookWebAccess, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DownGradeX400, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HideFromAddressBook, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpMessageSizeLimit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpMessageSizeLimit.SuspendLayout()
        CType(Me.txtMessageSizeLimit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SendingMessageSizeLimitOption, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpStorageLimit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpStorageLimit.SuspendLayout()
        CType(Me.ExchangeStorageLimits, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtProhibitSendAtKB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtIssueWarningAtKB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtProhibitSendnRreceiveAtKB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpReceipientLimits, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpReceipientLimits.SuspendLayout()
        CType(Me.ExchangeRecipientLimit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtReceipientLimit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpReceivingMessageSizeLimit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpReceivingMessageSizeLimit.SuspendLayout()
        CType(Me.ReceivingMessageSizeLimit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtReceivingMessageSizeLimit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraExplorerBarContainerControl8.SuspendLayout()
        Me.UltraExplorerBarContainerControl4.SuspendLayout()
        CType(Me.txtUMMailBoxPolicy, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtUMExtension, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rdoUMPhoneValue, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraExplorerBarContainerControl5.SuspendLayout()
        CType(Me.txtActiveSyncMailboxPolicy, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraExplorerBarContainerControl6.SuspendLayout()
        CType(Me.txtMRMMailboxPolicy, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl7.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl23.SuspendLayout()
        CType(Me.UltraGroupBox19, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox19.SuspendLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl24.SuspendLayout()
        CType(Me.UltraGroupBox20, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox20.SuspendLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl25.SuspendLayout()
        CType(Me.UltraGroupBox21, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox21.SuspendLayout()
        Me.UltraTabPageControl21.SuspendLayout()
        CType(Me.grpMode, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpMode.SuspendLayout()
        CType(Me.rdoCoexistenceMode, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpCreationOptions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpCreationOptions.SuspendLayout()
        CType(Me.rdoCoexistoptions, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpContactCreation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpContactCreation.SuspendLayout()
        CType(Me.txtContactCreateoption, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rdoContactCreationOptions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl27.SuspendLayout()
        Me.pageMatchedRecipients.SuspendLayout()
        CType(Me.lstvMatchedRecipientsLV, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl15.SuspendLayout()
        CType(Me.lstvUnmatchedRecipients, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pageADProperties.SuspendLayout()
        CType(Me.exbrADOptions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.exbrADOptions.SuspendLayout()
        Me.UltraTabPageControl18.SuspendLayout()
        CType(Me.UltraExplorerBar4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraExplorerBar4.SuspendLayout()
        Me.UltraTabPageControl9.SuspendLayout()
        CType(Me.UltraExplorerBar2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraExplorerBar2.SuspendLayout()
        Me.UltraTabPageControl17.SuspendLayout()
        CType(Me.UltraExplorerBar3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraExplorerBar3.SuspendLayout()
        Me.pageGeneralMigrationOptions.SuspendLayout()
        Me.gbExchange2010MailboxType.SuspendLayout()
        Me.pageMailboxOwnership.SuspendLayout()
        Me.UltraTabPageControl22.SuspendLayout()
        CType(Me.UltraTabControl4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabControl4.SuspendLayout()
        CType(Me.grpScriptingTargetLevel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpScriptingTargetLevel.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpScriptingTargetLevel.Panel.SuspendLayout()
        Me.grpScriptingTargetLevel.SuspendLayout()
        CType(Me.cboScriptingTargetLevel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpScriptingSourceLevel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpScriptingSourceLevel.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpScriptingSourceLevel.Panel.SuspendLayout()
        Me.grpScriptingSourceLevel.SuspendLayout()
        CType(Me.cboScriptingSourceLevel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl1.SuspendLayout()
        CType(Me.TotalMigrationProcesses, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl2.SuspendLayout()
        CType(Me.gbDryRun, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbDryRun.SuspendLayout()
        Me.tabPageSharePoint.SuspendLayout()
        CType(Me.UltraGroupBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox5.SuspendLayout()
        Me.UltraTabPageControl4.SuspendLayout()
        Me.UltraTabPageControl26.SuspendLayout()
        Me.tabPageNotificationSettings.SuspendLayout()
        CType(Me.NumNotifyEveryXMins, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl6.SuspendLayout()
        CType(Me.rdoMigStartTime, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pageReview.SuspendLayout()
        CType(Me.UltraGroupBox9, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox9.SuspendLayout()
        CType(Me.picWaitTests, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pageConnectTestResults.SuspendLayout()
        CType(Me.lvDatabaseConnectionTestResults, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lvServerConnectionTestResults, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pageWelcome.SuspendLayout()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpSettings, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpSettings.SuspendLayout()
        Me.SettingsGroupBox.SuspendLayout()
        CType(Me.txtSettingsFileLocation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pagePlatformSelections.SuspendLayout()
        CType(Me.grpSourceInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpSourceInfo.SuspendLayout()
        CType(Me.grpTargetInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpTargetInfo.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pageSourceEnvironment.SuspendLayout()
        Me.tabsSourceCreds.SuspendLayout()
        Me.pageCredsSourceLDAP.SuspendLayout()
        Me.pageCredsSourceMapi.SuspendLayout()
        Me.pageCredsSourceOffice365.SuspendLayout()
        Me.pageTargetEnvironment.SuspendLayout()
        Me.tabsTargetCreds.SuspendLayout()
        Me.pageCredsTargetLDAP.SuspendLayout()
        Me.pageCredsTargetMapi.SuspendLayout()
        Me.pageCredsTargetOffice365.SuspendLayout()
        Me.pageCoexistence.SuspendLayout()
        CType(Me.UltraTab_Coexistence, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTab_Coexistence.SuspendLayout()
        Me.pageSourceSelections.SuspendLayout()
        CType(Me.UltraGroupBox12, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox12.SuspendLayout()
        CType(Me.lstvSourceSelectionsLV, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboGroupRecipSelectionsBy, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pageTargetMatching.SuspendLayout()
        CType(Me.cboUnmatched, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboMatching, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tabMatchedRecipients, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabMatchedRecipients.SuspendLayout()
        Me.pageStoreAssignments.SuspendLayout()
        CType(Me.lstvMailStoreAssigments, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStorageGroup.SuspendLayout()
        CType(Me.cboGroupByMailStore, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pageMailDataOptions.SuspendLayout()
        CType(Me.txtMessageDays, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtMessageSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pageTargetProperties.SuspendLayout()
        CType(Me.tabTargetProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabTargetProperties.SuspendLayout()
        Me.pageMigrationOptions.SuspendLayout()
        CType(Me.UltraGroupBox18, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox18.SuspendLayout()
        CType(Me.MigOptions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MigOptions.SuspendLayout()
        Me.pageProfileManager.SuspendLayout()
        CType(Me.UltraGroupBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox4.SuspendLayout()
        CType(Me.grpClientProfileProvisioning, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpClientProfileProvisioning.SuspendLayout()
        CType(Me.txtCasArrayName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtProfileControlFileLocation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pageLast.SuspendLayout()
        CType(Me.tabsReviewAndMigrate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabsReviewAndMigrate.SuspendLayout()
        CType(Me.picCloudAni, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UltraGroupBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UltraTab_Wizard, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTab_Wizard.SuspendLayout()
        Me.UltraTabSharedControlsPage1.SuspendLayout()
        CType(Me.UltraGroupBox11, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox11.SuspendLayout()
        CType(Me.UltraBar_MigSteps, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.InitializeComponentPart2()
        Me.InitializeComponentPart3()
        Me.InitializeComponentPart4()
        Me.InitializeComponentPart5()
        Me.InitializeComponentPart6()
        Me.InitializeComponentPart7()
        Me.InitializeComponentPart8()
        Me.InitializeComponentPart9()
        Me.InitializeComponentPart10()
        Me.InitializeComponentPart11()
        Me.InitializeComponentPart12()
        Me.InitializeComponentPart13()
        Me.InitializeComponentPart14()
        Me.InitializeComponentPart15()
        Me.InitializeComponentPart16()
        Me.InitializeComponentPart17()
        Me.InitializeComponentPart18()
    End Sub

End Class
