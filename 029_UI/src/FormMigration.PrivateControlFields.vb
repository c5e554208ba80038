Partial Public Class FormMigration
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' This field is Private, unlike the Friend fields, so only this class can reach the tab
    ''' control itself. Other code in the assembly can still reach the Friend pages and selectors
    ''' declared below.
    ''' </summary>
    Private WithEvents tabsSourceCreds As System.Windows.Forms.TabControl
    ''' <summary>
    ''' Declares the form's private control references: two standard tab controls plus Krypton
    ''' labels, wrap labels, buttons, combo boxes and a group. Each is declared WithEvents, so
    ''' methods of this class with Handles clauses on a field receive that control's events. None is
    ''' assigned here, so each stays Nothing until the form creates and assigns its control.
    ''' </summary>
    Private WithEvents lblActiveDirectoryCredentials As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    ''' <summary>
    ''' Like tabsSourceCreds, this tab control is Private and can be reached only through members of
    ''' this class.
    ''' </summary>
    Private WithEvents tabsTargetCreds As System.Windows.Forms.TabControl
    Private WithEvents KryptonLabel2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonLabel3 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonLabel5 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonLabel4 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents lblScriptingDescription As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
    Private WithEvents lblScriptingAccessLevelSource As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonLabel7 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonLabel8 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents lblScriptingAccessLevelTarget As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonLabel6 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    ''' <summary>
    ''' Assigning a different button to a WithEvents field moves its Handles bindings to the new
    ''' instance and detaches them from the old one.
    ''' </summary>
    Private WithEvents btnScriptingSourceAccessLevel As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents btnScriptingTargetAccessLevel As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents btnClearEventPackage As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents btnSaveEventPackage As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents btnLoadEventPackage As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents KryptonWrapLabel2 As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
    ''' <summary>
    ''' Both combo boxes are Krypton controls, so code that reads them goes through the
    ''' KryptonComboBox members rather than a standard ComboBox.
    ''' </summary>
    Private WithEvents cboScriptingSourceLevel As ComponentFactory.Krypton.Toolkit.KryptonComboBox
    ''' <summary>
    ''' The group is held WithEvents like the other fields, so its events can also be bound with
    ''' Handles clauses in this class.
    ''' </summary>
    Private WithEvents grpScriptingTargetLevel As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents cboScriptingTargetLevel As ComponentFactory.Krypton.Toolkit.KryptonComboBox
    Private WithEvents btnScriptingTargetLevelCancel As ComponentFactory.Krypton.Toolkit.KryptonButton
End Class
