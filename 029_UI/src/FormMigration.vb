' Declares the controls and private state of the FormMigration Windows Forms class. The controls
' are tab pages, group boxes, numeric and check editors, credential selectors and a script picker.
' The state fields hold Office 365 organisation details, PowerShell helpers, Exchange server and
' database lists, script parameter collections and a background thread. Option Strict Off allows
' late binding and implicit narrowing conversions in this file, so conversion errors appear only
' at run time, while Option Explicit On still requires every variable to be declared. The only
' callable member declared here is a kernel32 LoadLibrary import.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Threading
Imports bsObjects.AdHelper
Imports DevAge.ComponentModel.Validator
Imports Infragistics.Win.UltraWinListView
Imports System.IO
Imports System.Management.Automation
Imports System.Security.AccessControl
Imports System.Management.Automation.Runspaces
Imports PSGraphHelper
Imports Ellerix.TORRADORCommon.DBInteraction
Imports Ellerix.TORRADORCommon.JobDetailsDatabase
Imports Ellerix.TORRADORCommon.EllerixADHelperClass
Imports Ellerix.XtraReportsToolkit
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraEditors
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Controls
Imports Ellerix.Components
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon.simplehttpclient_1587541255
Imports Infragistics.Win.UltraWinToolTip
Imports Infragistics.Win.UltraWinExplorerBar
Imports Ellerix.TORRADORCommon.DomainObjects.ADCredential

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormMigration
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Because this is a WithEvents field, assigning a new control detaches any Handles-bound
    ''' handlers from the old instance and attaches them to the new one, and setting it to Nothing
    ''' detaches them.
    ''' </summary>
    Friend WithEvents UltraExplorerBar4 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar
    Friend WithEvents UltraExplorerBarContainerControl7 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
    Friend WithEvents UltraExplorerBarContainerControl8 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
    Friend WithEvents grpMessageSizeLimit As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents UltraLabel17 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents chkDonotAllowOutOfOfficeMessage As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents grpReceivingMessageSizeLimit As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents txtReceivingMessageSizeLimit As Infragistics.Win.UltraWinEditors.UltraNumericEditor
    Friend WithEvents txtMessageSizeLimit As Infragistics.Win.UltraWinEditors.UltraNumericEditor
    Friend WithEvents grpStorageLimit As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents txtProhibitSendnRreceiveAtKB As Infragistics.Win.UltraWinEditors.UltraNumericEditor
    Friend WithEvents grpReceipientLimits As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents txtReceipientLimit As Infragistics.Win.UltraWinEditors.UltraNumericEditor
    Friend WithEvents txtProhibitSendAtKB As Infragistics.Win.UltraWinEditors.UltraNumericEditor
    Friend WithEvents txtIssueWarningAtKB As Infragistics.Win.UltraWinEditors.UltraNumericEditor
    Friend WithEvents chkProhibitSendnRreceiveAtKB As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents chkProhibitSendAtKB As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents chkIssueWarningatKB As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents pageProfileManager As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents pageLast As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraLabel28 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraLabel74 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraLabel75 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraLabel76 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraLabel77 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraPictureBox11 As Infragistics.Win.UltraWinEditors.UltraPictureBox
    Friend WithEvents UltraLabel78 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraLabel79 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraPictureBox12 As Infragistics.Win.UltraWinEditors.UltraPictureBox
    Friend WithEvents chkPreserveLegacyDN As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents rdoMigStartTime As Infragistics.Win.UltraWinEditors.UltraOptionSet
    ''' <summary>
    ''' Date and time of day are held in two separate pickers, and each Value is a full DateTime, so
    ''' a single start moment built from them must take the Date part of one and the TimeOfDay of
    ''' the other.
    ''' </summary>
    Friend WithEvents cboMigStartDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents cboMigStarttime As System.Windows.Forms.DateTimePicker
    Friend WithEvents chkAssignWindowAccountRights As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents UltraGroupBox18 As Infragistics.Win.Misc.UltraGroupBox
    ''' <summary>
    ''' In the Infragistics tab control, controls placed on the shared controls page appear on every
    ''' tab, unlike those placed on a single tab page control.
    ''' </summary>
    Friend WithEvents MigOptions As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage2 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents pageMailboxOwnership As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents pageGeneralMigrationOptions As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl22 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabControl4 As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage5 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents UltraTabPageControl23 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl24 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl25 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraGroupBox19 As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents chkRunPreScript As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents UltraGroupBox20 As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents chkRunPostScript As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents UltraGroupBox21 As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents chkRunFinalizeScript As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents txtPreScriptParameters As EllerixOptionsSet
    Friend WithEvents txtPreScriptEngine As EllerixOptionsSet
    Friend WithEvents txtPreScriptFile As EllerixOptionsSet
    Friend WithEvents UltraLabel80 As Infragistics.Win.Misc.UltraLabel
    ''' <summary>
    ''' This field is Private and not WithEvents, so no Handles clause can bind to it, and it stays
    ''' Nothing until assigned.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    Friend WithEvents lblO365TotalServiceAccounts As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents lblO365Status As ComponentFactory.Krypton.Toolkit.KryptonLinkLabel
    Friend WithEvents lblCreatingSAs2 As Infragistics.Win.Misc.UltraLabel
    ''' <summary>
    ''' These credential pages are standard WinForms TabPage objects rather than Infragistics tab
    ''' pages, and a TabPage is shown only after it has been added to a TabControl's TabPages
    ''' collection.
    ''' </summary>
    Friend WithEvents pageCredsSourceLDAP As System.Windows.Forms.TabPage
    Friend WithEvents credsSourceAD As Ellerix.Components.ADCredentialSelector
    Friend WithEvents pageCredsSourceMapi As System.Windows.Forms.TabPage
    Friend WithEvents credsSourceMAPI As Ellerix.Components.ADCredentialSelector
    Friend WithEvents pageCredsTargetLDAP As System.Windows.Forms.TabPage
    Friend WithEvents credsTargetAD As Ellerix.Components.ADCredentialSelector
    Friend WithEvents pageCredsTargetMapi As System.Windows.Forms.TabPage
    Friend WithEvents credsTargetMapi As Ellerix.Components.ADCredentialSelector
    Friend WithEvents pageCredsSourceOffice365 As System.Windows.Forms.TabPage
    Friend WithEvents pageCredsTargetOffice365 As System.Windows.Forms.TabPage
    Friend WithEvents LinkLabel5 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel7 As System.Windows.Forms.LinkLabel
    Friend WithEvents credsTargetOffice365 As Ellerix.Components.ADCredentialSelector
    Friend WithEvents LinkLabel6 As System.Windows.Forms.LinkLabel
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ContextMenuStorageGroup As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents TsUnassignUsers As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ButSelectO365License As Infragistics.Win.Misc.UltraButton
    Friend WithEvents lblOffice365UsageText As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents cboUserLocation As System.Windows.Forms.ComboBox
    Friend WithEvents lblO365Usage As System.Windows.Forms.Label
    Friend WithEvents lblMode As System.Windows.Forms.Label
    Friend WithEvents lblForwardConfigDisabled As System.Windows.Forms.Label
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents UltraFormattedLinkLabel2 As Infragistics.Win.FormattedLinkLabel.UltraFormattedLinkLabel
    Friend WithEvents UltraPictureBox4 As Infragistics.Win.UltraWinEditors.UltraPictureBox
    Friend WithEvents lblUseCredPickerTargetLdap As System.Windows.Forms.Label
    Friend WithEvents lblUseCredPickerTargetMapi As System.Windows.Forms.Label
    Friend WithEvents lblUseCredPickerTargetO365 As System.Windows.Forms.Label
    Friend WithEvents lblUseCredPickerSourceLdap As System.Windows.Forms.Label
    Friend WithEvents lblUseCredPickerSourceMapi As System.Windows.Forms.Label
    Friend WithEvents KryptonLinkLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLinkLabel
    Friend WithEvents ScriptPickerControl As PowershellScriptingConfigurator.ctlScriptPicker
    ''' <summary>
    ''' The source and target organisation details are kept in separate fields, and each stays
    ''' Nothing until it is assigned, so any read must allow for Nothing.
    ''' </summary>
    Private _sourceOffice365OrgDetails As Ellerix.MSOL.Office365OrgInfo
    Private _targetOffice365OrgDetails As Ellerix.MSOL.Office365OrgInfo
    ''' <summary>
    ''' All Boolean fields here start as False, so any flag used to cancel work or record a finished
    ''' step is off until code sets it.
    ''' </summary>
    Private cancelMapiTests As Boolean
    Private connectingResultsReviewed As Boolean
    Private smtpNamespaceOpt As Ellerix.TORRADORCommon.DomainObjects.SmtpNamespaceOptions
    Private langReader As Ellerix.TORRADORCommon.DomainObjects.LanguageSettings
    ''' <summary>
    ''' A MemoryStream keeps its content in memory and advances Position on each read, so a second
    ''' reader of the same stream must reset Position to 0 first, or it will find no data left.
    ''' </summary>
    Private languageMapFile As System.IO.MemoryStream
    Private autoScanDone As Boolean
    ''' <summary>
    ''' The four parameter collections are independent fields that each start as Nothing, and
    ''' nothing here makes them share one instance.
    ''' </summary>
    Private preScriptCollection As Ellerix.TORRADORCommon.DomainObjects.ParametersCollection
    Private postScriptCollection As Ellerix.TORRADORCommon.DomainObjects.ParametersCollection
    Private finalizeScriptCollection As Ellerix.TORRADORCommon.DomainObjects.ParametersCollection
    Private PreBatchScriptCollection As Ellerix.TORRADORCommon.DomainObjects.ParametersCollection
    Private languageSettings As Ellerix.TORRADORCommon.DomainObjects.LanguageSettings
    ''' <summary>
    ''' The count is typed as String. Under Option Strict Off it converts implicitly when used as a
    ''' number, so text such as "5" works, but non-numeric text throws InvalidCastException at the
    ''' point of use.
    ''' </summary>
    Private licCount As String
    ''' <summary>
    ''' Two separate helper references, one unprefixed and one named for the source side, both start
    ''' as Nothing and must each be created before their members are called.
    ''' </summary>
    Private _Exchange2010OrHigherPowerShellInstance As PowerShellHelper
    Private _SourceExchange2010OrHigherPowerShellInstance As PowerShellHelper
    ''' <summary>
    ''' These lists are Nothing until constructed, so calling Add or reading Count before a New
    ''' assignment throws NullReferenceException.
    ''' </summary>
    Private _Exchange2010Servers As System.Collections.Generic.List(Of Ellerix.TORRADORCommon.EllerixADHelperClass.EllerixADHelper.EX2010Server)
    Private _Exchange2010Databases As System.Collections.Generic.List(Of Ellerix.TORRADORCommon.EllerixADHelperClass.EllerixADHelper.Ex2010Database)
    ''' <summary>
    ''' A form shown with ShowDialog is hidden rather than disposed when it closes, so a picker kept
    ''' in a field can be shown again with its earlier state, unless it is disposed first.
    ''' </summary>
    Private sourceBrowser As Ellerix.Classes.ADObjectBrowser.frmAccountPicker
    Private targetBrowser As Ellerix.Classes.ADObjectBrowser.frmAccountPicker
    Private _DefaultUISettingsConFig As System.IO.MemoryStream
    Private _office365Domains As System.Collections.Generic.List(Of Ellerix.MSOL.MSOLDomain)
    ''' <summary>
    ''' A Thread object can be started only once, so each new run of the work needs a new Thread
    ''' assigned to this field.
    ''' </summary>
    Private thMapiTests As System.Threading.Thread
    ''' <summary>
    ''' A DateTime field starts as DateTime.MinValue, so an elapsed time measured from it before
    ''' assignment comes out as a very large span rather than zero.
    ''' </summary>
    Private Office365DataStartTime As System.DateTime

    ''' <summary>
    ''' Auto lets the runtime choose the ANSI or Unicode entry point by platform. The call returns
    ''' IntPtr.Zero on failure, and because a VB Declare sets SetLastError, the error code can then
    ''' be read with Marshal.GetLastWin32Error. Each successful call adds to the module's load
    ''' count.
    ''' </summary>
    Private Declare Auto Function LoadLibrary Lib "kernel32.dll" (ByVal libName As String) As IntPtr

End Class
