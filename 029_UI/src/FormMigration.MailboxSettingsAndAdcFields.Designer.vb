Partial Class FormMigration
    Inherits System.Windows.Forms.Form

    Friend WithEvents UltraLabel29 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents HideFromAddressBook As Infragistics.Win.UltraWinEditors.UltraOptionSet
    Friend WithEvents UltraLabel33 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents DownGradeX400 As Infragistics.Win.UltraWinEditors.UltraOptionSet
    Friend WithEvents UltraLabel37 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents SetOutlookWebAccess As Infragistics.Win.UltraWinEditors.UltraOptionSet
    Friend WithEvents txtMessageSize As Infragistics.Win.UltraWinEditors.UltraNumericEditor
    Friend WithEvents chkDisableSourceWindowsAccount As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents ChkCreateLinkEdMailboxesEx2007 As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents ChkCreateAssociatedExternalAccount As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents UltraLabel57 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraGroupBox4 As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents UltraLabel3 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraLabel7 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents lblDisbaleSourceWindowsAccount As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraLabel24 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraFormattedLinkLabel1 As Infragistics.Win.FormattedLinkLabel.UltraFormattedLinkLabel
    Friend WithEvents UltraPictureBox14 As Infragistics.Win.UltraWinEditors.UltraPictureBox
    Friend WithEvents UltraLabel34 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraLabel26 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents Ex2007MgmtRuntimeCodeExecutionManager As Ellerix.CommonClasses.RuntimeCodeExecutionManager
    Friend WithEvents chkPreserveExistingPrimaryAddresses As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents UltraLabel35 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents lblFileVersion As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraTab_Coexistence As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage6 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents UltraTabPageControl21 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl27 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraLabel25 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents chkClearADCGlobalNames As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents chkHasADC As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents chkMigADMailboxRights As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents UltraLabel36 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents ChkUseExistingAssocAccount As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents CmdRecipSelectall As Infragistics.Win.Misc.UltraButton
    Friend WithEvents cmdrecipselectnone As Infragistics.Win.Misc.UltraButton
    Friend WithEvents cmdMatchedSelectNone As Infragistics.Win.Misc.UltraButton
    Friend WithEvents cmdMatchedSelectAll As Infragistics.Win.Misc.UltraButton
    Friend WithEvents cmdUnmatchedselectnone As Infragistics.Win.Misc.UltraButton
    Friend WithEvents cmdunmatchedSelectall As Infragistics.Win.Misc.UltraButton
    Friend WithEvents cmdmailstoreselectnone As Infragistics.Win.Misc.UltraButton
    Friend WithEvents cmdmailstoneselectall As Infragistics.Win.Misc.UltraButton
    Friend WithEvents txtSMTPNamespace As System.Windows.Forms.TextBox
    Friend WithEvents txtContactAddressCreationType As System.Windows.Forms.TextBox
    Friend WithEvents btnAutoMatch As Infragistics.Win.Misc.UltraDropDownButton
    Friend WithEvents AutoMatchByContainer As Infragistics.Win.Misc.UltraButton
    Friend WithEvents popupAutoMatch As Infragistics.Win.Misc.UltraPopupControlContainer
    Friend WithEvents txtMessageDays As Infragistics.Win.UltraWinEditors.UltraNumericEditor

End Class
