' Declares the hand-written half of a Krypton-styled progress form: the controls it shows for a
' migration run, the Win32 imports for moving a window without a standard title bar, and the
' private state and events that the rest of the class uses. Dispose tears things down in a fixed
' order: designer components first, then the Mapi.NET library, then the base form. The two Win32
' calls work as a pair. Releasing mouse capture and then sending a non-client button-down message
' with the caption hit-test code makes Windows start a caption drag.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports Infragistics
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinTabControl
Imports MigrationManagerProcess.Formatting.cFormatDataFilesSize
Imports MigrationManagerProcess.Formatting.FormatTimeSpan
Imports MigrationManagerProcess.Utilities.cMisc
Imports MigrationManagerProcess.Utilities.cDateTime
Imports System.Runtime.InteropServices
Imports Ellerix.TORRADORCommon.DomainObjects
Imports System.Text
Imports Ellerix.CommonClasses.Performance
Imports Ellerix.CommonClasses.Logging.HTML
Imports Ellerix.TORRADORCommon
Imports Ellerix.CommonClasses
Imports ComponentFactory.Krypton.Toolkit
Imports MigrationManagerProcess.CommonClasses.Action
Imports MigrationManagerProcess.Utilities
Imports MigrationManagerProcess.ExportExcelHeader

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class FrmUI : Inherits ComponentFactory.Krypton.Toolkit.KryptonForm

    ''' <summary>
    ''' Integer parameters are wide enough for the small message and hit-test codes declared below,
    ''' for example Msg = &amp;HA1 with wParam = &amp;H2.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("user32.dll")>
    Public Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    End Function

    ''' <summary>
    ''' Capture must be released before the message is sent, because while a control holds mouse
    ''' capture the non-client button-down does not start the window's move loop.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("user32.dll")>
    Public Shared Function ReleaseCapture() As Boolean
    End Function

    Public Const WM_NCLBUTTONDOWN As Int32 = &HA1 'Left Mouse Button Down
    ''' <summary>
    ''' Passed as wParam of WM_NCLBUTTONDOWN, value 2 tells Windows the press landed on the title
    ''' bar, so Windows moves the whole window with the mouse.
    ''' </summary>
    Public Const HT_CAPTION As Int32 = &H2 'Window Title Bar

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components stays Nothing when no designer component was registered with it, so the check
        ' guards against a null reference.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Mapi.NET is shut down only on an explicit Dispose and is skipped on the finalizer path
        ' (disposing = False), where other managed objects must not be touched.
        If disposing Then
            Call Mapi.NET.Utils.Utils.Uninitialize(False)
        End If
        ' Base disposal runs last, so the form's window and controls still exist while the steps
        ' above run.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents KryptonManager As ComponentFactory.Krypton.Toolkit.KryptonManager
    Friend WithEvents KryptonPalette As ComponentFactory.Krypton.Toolkit.KryptonPalette
    Friend WithEvents headerMain As ComponentFactory.Krypton.Toolkit.KryptonHeader
    Friend WithEvents btnHideForm As ComponentFactory.Krypton.Toolkit.ButtonSpecAny
    Friend WithEvents btnExpandShrink As ComponentFactory.Krypton.Toolkit.ButtonSpecAny
    Friend WithEvents btnTopMost As ComponentFactory.Krypton.Toolkit.ButtonSpecAny
    Friend WithEvents KryptonPanel2 As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Friend WithEvents KryptonPanel As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Friend WithEvents lblDryRunMode As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents btnCancel As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents lblfolderName As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
    Friend WithEvents lblCurrentFolder As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lblmessagesmiged As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents UltraLabel8 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lbltotalmessages As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents UltraLabel6 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lbltotalSize As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents UltraLabel4 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lblStartTime As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents UltraLabel2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents KryptonPanel1 As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Friend WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lblstatus As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
    Friend WithEvents KryptonPanel3 As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Friend WithEvents KryptonHeader3 As ComponentFactory.Krypton.Toolkit.KryptonHeader
    Friend WithEvents UltraTabControl1 As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents UltraTabPageControl1 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents KryptonHeader1 As ComponentFactory.Krypton.Toolkit.KryptonHeader
    Friend WithEvents UltraTabPageControl2 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents KryptonPanel4 As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Friend WithEvents KryptonHeader2 As ComponentFactory.Krypton.Toolkit.KryptonHeader
    Friend WithEvents KryptonPanel5 As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Friend WithEvents TargetExchangeSvr As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents SourceExchangesvr As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents KryptonHeader4 As ComponentFactory.Krypton.Toolkit.KryptonHeader
    Friend WithEvents UltraLabel1 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraLabel3 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraStatusBar1 As Infragistics.Win.UltraWinStatusBar.UltraStatusBar
    Friend WithEvents lblMigType As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents MessagePerSec As CtlMessagePerSec
    Friend WithEvents kbitspersec As CtlMessagePerSec
    ''' <summary>
    ''' The worker's DoWork runs on a pool thread, while its progress and completion events are
    ''' raised on the thread that started it.
    ''' </summary>
    Friend WithEvents MsgPerSec As System.ComponentModel.BackgroundWorker
    Friend WithEvents UltraLabel5 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents lblTargetDataBase As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lblMergeType As ComponentFactory.Krypton.Toolkit.KryptonLabel


#Region "Private Fields"
    ''' <summary>
    ''' Lets subscribers outside the form receive cancellation requests; none of the fields here
    ''' holds a cancel flag of its own.
    ''' </summary>
    Public Event CancelRequested As CancelRequestedEventHandler
    Private _migrationSummaries As String
    Private _Migpackage As MigrationPackage

    ''' <summary>
    ''' Keys and values in this untyped Hashtable are Object, so each read needs a cast, and a
    ''' missing key yields Nothing rather than an exception.
    ''' </summary>
    Private _PerfCounters As Hashtable
    ''' <summary>
    ''' Collects summary text by appending, which avoids building a new string on each addition.
    ''' </summary>
    Private _summaryData As StringBuilder
    Private htmlLogger As htmlLogger
    ''' <summary>
    ''' A second, independent htmlLogger instance, so the two can be set up and written separately;
    ''' each stays Nothing until assigned.
    ''' </summary>
    Private remoteHtmlLogger As htmlLogger
    ''' <summary>
    ''' Starts at 0 by default.
    ''' </summary>
    Private chartItemsDrawn As Int32

    ''' <summary>
    ''' Writer for a Windows mailslot, a one-way message channel; it stays Nothing until assigned.
    ''' </summary>
    Private _ConsoleMailSlot As Ellerix.CommonClasses.MailSlots.MailSlotWriter
#End Region

#Region "Public Events"

#End Region


#Region "Krypton UI"

    Public Event UIReady As UIReadyEventHandler

    ''' <summary>
    ''' Fixed caption texts. Pct100 is the full-completion string, and the three percentage captions
    ''' label the migrated, remaining and skipped shares.
    ''' </summary>
    Private Const Pct100 As String = "100%"
    Private Const CurFolder As String = "Current Folder:"
    Private Const MigPct As String = "%Migrated"
    Private Const RemPct As String = "%Remaining"
    Private Const SkpPct As String = "%Skipped"


#End Region


End Class
