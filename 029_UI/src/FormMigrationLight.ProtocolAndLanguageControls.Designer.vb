Partial Class FormMigrationLight
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblIsBackFill As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lblMigrationType As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lblTotalRecipientsinBatch As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents LinkLabel2 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel3 As System.Windows.Forms.LinkLabel
    Friend WithEvents UltraPictureBox2 As Infragistics.Win.UltraWinEditors.UltraPictureBox
    Friend WithEvents btnCustomMessageTypeExclusions As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents UltraLabel66 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents optsEAS As Infragistics.Win.UltraWinEditors.UltraOptionSet
    Friend WithEvents UltraLabel65 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents optsOA As Infragistics.Win.UltraWinEditors.UltraOptionSet
    Friend WithEvents UltraLabel68 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents optsMAPIAccess As Infragistics.Win.UltraWinEditors.UltraOptionSet
    Friend WithEvents lblMessageClassExclusionsAreInUse As System.Windows.Forms.Label
    Friend WithEvents UltraLabel71 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents optsPOP3 As Infragistics.Win.UltraWinEditors.UltraOptionSet
    Friend WithEvents UltraLabel70 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents optsIMAP4 As Infragistics.Win.UltraWinEditors.UltraOptionSet
    Friend WithEvents cboExch2013Languages As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents pnlEx2013Language As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Friend WithEvents UltraLabel72 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents chkApplyLanguageSettingToBatch As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents txtExch2013LanguageMappingFile As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents btnExch2013LanguageMappingFile As ComponentFactory.Krypton.Toolkit.ButtonSpecAny
    Friend WithEvents chkUseExch2013LanguageMappingFile As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents pnlEx2013LanguageSettings As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Friend WithEvents UltraLabel88 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraLabel73 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents lblMsExchUserCulture As ComponentFactory.Krypton.Toolkit.KryptonLinkLabel
    Friend WithEvents butRemoveSelectedFromMigration As Infragistics.Win.Misc.UltraButton
End Class
