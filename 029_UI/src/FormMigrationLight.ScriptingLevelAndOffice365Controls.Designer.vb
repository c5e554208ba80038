Partial Class FormMigrationLight
    Inherits System.Windows.Forms.Form

    Private WithEvents KryptonLabel2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonLabel3 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonLabel5 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonLabel4 As ComponentFactory.Krypton.Toolkit.KryptonLabel

    Friend WithEvents LinkLabel5 As System.Windows.Forms.LinkLabel
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ContextMenuStorageGroup As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents TsUnassignUsers As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ButSelectO365License As Infragistics.Win.Misc.UltraButton
    Friend WithEvents lblOffice365UsageText As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents cboUserLocation As System.Windows.Forms.ComboBox
    Friend WithEvents lblO365Usage As System.Windows.Forms.Label
    Friend WithEvents lblMode As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents lblO365TotalServiceAccounts_Source As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents cmdAddSourceO365SAs As System.Windows.Forms.Button
    Friend WithEvents cmdAddTargetO365SAs As System.Windows.Forms.Button
    Private WithEvents lblScriptingDescription As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel

    Private WithEvents lblScriptingAccessLevelSource As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonLabel7 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonLabel8 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents lblScriptingAccessLevelTarget As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonLabel6 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonWrapLabel2 As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
    Private WithEvents btnLoadEventPackage As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents btnClearEventPackage As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents btnSaveEventPackage As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents grpScriptingTargetLevel As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents cboScriptingTargetLevel As ComponentFactory.Krypton.Toolkit.KryptonComboBox
    Private WithEvents btnScriptingTargetLevelCancel As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents btnScriptingTargetLevelSave As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents grpScriptingSourceLevel As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents cboScriptingSourceLevel As ComponentFactory.Krypton.Toolkit.KryptonComboBox
    Private WithEvents btnScriptingSourceLevelCancel As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents btnScriptingSourceLevelSave As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents btnScriptingSourceAccessLevel As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents btnScriptingTargetAccessLevel As ComponentFactory.Krypton.Toolkit.KryptonButton

End Class
