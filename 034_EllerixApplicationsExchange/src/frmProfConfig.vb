' Declares the control fields of a Krypton-styled form: an Infragistics tab control whose pages
' are named for profile configuration tasks, and a header group of toggle buttons. The fields hold
' no logic themselves. Because they are Friend WithEvents, handlers declared with Handles clauses
' can attach to these controls.
Imports System.Text.RegularExpressions
Imports ComponentFactory.Krypton.Toolkit
Imports System.Windows.Forms
Imports Microsoft.Win32

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmProfConfig
    Inherits ComponentFactory.Krypton.Toolkit.KryptonForm

    ''' <summary>
    ''' Holds non-visual components. It is declared without an initializer, so it stays Nothing
    ''' until something assigns it.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents means that assigning a new control to any of these fields moves its
    ''' Handles-clause event bindings to the new instance automatically.
    ''' </summary>
    Friend WithEvents KryptonPanel As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Friend WithEvents KryptonManager As ComponentFactory.Krypton.Toolkit.KryptonManager
    Friend WithEvents ButtonSpecAny1 As ComponentFactory.Krypton.Toolkit.ButtonSpecAny
    Friend WithEvents tabsMain As Infragistics.Win.UltraWinTabControl.UltraTabControl
    ''' <summary>
    ''' A shared controls page hosts controls that appear on every tab rather than on a single page.
    ''' </summary>
    Friend WithEvents pageShared As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents page_ConfigFile As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents page_ShowDialog As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents page_RenameProfile As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents page_CachedMode As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents page_PSTReconnect As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents page_Logs As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents page_MailboxDetails As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents page_PUFFile As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents pageROH As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    ''' <summary>
    ''' These pages keep default numbered names, so their purpose cannot be told from the
    ''' declarations alone.
    ''' </summary>
    Friend WithEvents UltraTabPageControl10 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl11 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl12 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl13 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl14 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl15 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl16 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl17 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl18 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl19 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl20 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    ''' <summary>
    ''' A header group that frames the check buttons declared below it.
    ''' </summary>
    Friend WithEvents grpConfigurableItems As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    ''' <summary>
    ''' KryptonCheckButton flips its Checked state on each click, so these act as on/off switches
    ''' rather than plain push buttons.
    ''' </summary>
    Friend WithEvents btnRPCoverHTTPs As ComponentFactory.Krypton.Toolkit.KryptonCheckButton
    Friend WithEvents btnLogsFolder As ComponentFactory.Krypton.Toolkit.KryptonCheckButton
    Friend WithEvents btnPSTReconnect As ComponentFactory.Krypton.Toolkit.KryptonCheckButton
    Friend WithEvents btnCachedMode As ComponentFactory.Krypton.Toolkit.KryptonCheckButton

End Class
