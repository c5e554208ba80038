' Declares the controls, Win32 entry points and private state of a migration console form, which
' inherits from the Krypton toolkit's KryptonForm. No logic runs here. The WithEvents controls can
' be bound to handlers through Handles clauses. The lock objects, counters and caches are shared
' state, and the form's methods must coordinate their use.
Option Strict On
Option Explicit On

Imports Ellerix.TORRADORCommon
Imports System.Runtime.InteropServices
Imports Ellerix.TORRADORCommon.SQL

Imports System.ServiceModel
Imports System.IO
Imports System.Net.Mail
Imports System.Security.Permissions
Imports Infragistics.Win.UltraWinTabControl
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon.DomainObjects.Extensions
Imports Ellerix.CommonClasses
Imports Ellerix.Helper.Circuitbreaker
Imports PowershellScriptingConfigurator
Imports PowershellScriptExcecutor
Imports migration.common
Imports System.Net.NetworkInformation
Imports PSProxyClient
Imports System.ComponentModel
Imports ellerix.office365
Imports System.Threading
Imports System.Diagnostics.Eventing
Imports LDAP

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmNewConsole
    Inherits ComponentFactory.Krypton.Toolkit.KryptonForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents UserProps_TargetSvr As System.Windows.Forms.Label
    Friend WithEvents UserProps_SourceSvr As System.Windows.Forms.Label
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents UserProps_PID As System.Windows.Forms.Label
    Friend WithEvents UserProps_ActiveStartTime As System.Windows.Forms.Label
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WCFServerStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tsShowRemoteHost As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' BackgroundWorker runs DoWork on a thread-pool thread, so that handler must not touch
    ''' controls directly. ProgressChanged and RunWorkerCompleted return to the UI thread when the
    ''' worker was started from it.
    ''' </summary>
    Friend WithEvents BGWWCF As System.ComponentModel.BackgroundWorker
    Friend WithEvents TSRemoteManagement As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TransferUsersBetweenMigrationConsolesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UserProps_UserFileName As System.Windows.Forms.Label
    Friend WithEvents UserProps_SourceMailboxStore As System.Windows.Forms.Label
    Friend WithEvents lblSelectedRows As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RestoreRemovedToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents HideUserPropertiesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExchangeDelegatesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RerunExchangeDelegatesProcessorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ScriptPickerControl As PowershellScriptingConfigurator.ctlScriptPicker
    Friend WithEvents menuitemShowScriptEditor As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' FileInfo caches file attributes when first read, so call Refresh before trusting Exists or
    ''' LastWriteTime a second time.
    ''' </summary>
    Private _consoleRunningFile As System.IO.FileInfo

    ''' <summary>
    ''' The result only says whether the handle names a window right now. Windows can reuse a closed
    ''' window's handle, so True does not prove it is the same window.
    ''' </summary>
    <DllImport("user32.dll", CharSet:=CharSet.Auto, SetLastError:=True)> Public Shared Function IsWindow(ByVal hWnd As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' The counter is returned through the ByRef argument in counter ticks, not time units. Divide
    ''' a difference of two readings by the counter frequency to get seconds.
    ''' SuppressUnmanagedCodeSecurity skips the security stack walk on each call.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="QueryPerformanceCounter")> _
   <System.Security.SuppressUnmanagedCodeSecurity()> _
   Private Shared Function QueryPerformanceCounter(ByRef lpPerformanceCount As Long) As Boolean

    End Function

    ''' <summary>
    ''' nCmdShow takes the SW_ constants below. The Boolean result tells whether the window was
    ''' visible before the call; it does not report success.
    ''' </summary>
    <DllImport("user32.dll", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Public Shared Function ShowWindow(ByVal hWnd As IntPtr, ByVal nCmdShow As Integer) As Boolean

    End Function

    ' Constants 
    Const SW_RESTORE As Integer = 9
    ' SW_RESTORE = Restores the window to its former size and position
    Const SW_SHOWNormal As Integer = 1
    ' SW_NORMAL = Same as SW_RESTORE
    ' P/Invokes

#Region "Window Sortings"
    ''' <summary>
    ''' HWND_ and SWP_ are enums passed straight through as the Win32 arguments. A nonzero result
    ''' means the move or reorder succeeded.
    ''' </summary>
    <DllImport("user32.dll", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Private Shared Function SetWindowPos(ByVal hWnd As System.IntPtr, ByVal hWndInsertAfter As HWND_, _
       ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, _
       ByVal uFlags As SWP_) As UInt32
    End Function
#End Region

    ''' <summary>
    ''' This uses the ANSI entry point. The caller must pass lpszShortPath already filled to
    ''' cchBuffer characters. The return value is the length written, or the size needed if the
    ''' buffer was too small, or 0 on failure.
    ''' </summary>
    Private Declare Function GetShortPathName Lib "kernel32" Alias "GetShortPathNameA" (ByVal lpszLongPath As String, ByVal _
        lpszShortPath As String, ByVal cchBuffer As Integer) As Integer


    ''' <summary>
    ''' Passing -1 for both sizes asks Windows to trim the process working set. Sizes are Int32
    ''' here, so values above Int32.MaxValue cannot be passed.
    ''' </summary>
    Private Declare Function SetProcessWorkingSetSize Lib "kernel32.dll" (ByVal hProcess As IntPtr, _
      ByVal dwMinimumWorkingSetSize As Int32, ByVal dwMaximumWorkingSetSize As Int32) As Int32

    Private ScriptEngine As PowershellScriptExcecutor.ScriptExecutor

    Private lockout As AcctLockout

    Private _MigrationPackage As Domainobjects.MigrationPackage


    Private _MemManager As ProcessMemManager
#Region "Printing"
    Private c_pdSetup As System.Drawing.Printing.PrintDocument
#End Region

    Private _ConsoleSettings As FileProps

    ''' <summary>
    ''' DirectoryEntry holds unmanaged ADSI connections until it is disposed.
    ''' </summary>
    Private ADLDSBatch As System.DirectoryServices.DirectoryEntry
    Private ADLDSConsole As System.DirectoryServices.DirectoryEntry
    Private StartTime As DateTime
#Region "IconDefs"
    Private mailboxIcon As Bitmap
    Private exportlisticon As System.Drawing.Bitmap
    Private _error As System.Drawing.Bitmap
    Private information_store_16 As System.Drawing.Bitmap
    Private clock_run As System.Drawing.Bitmap
    Private StageOneComplete As System.Drawing.Bitmap
#End Region
    Private searchHelper As WinGridKeyboardSearchHelper

    ''' <summary>
    ''' The source and target tenants each hold a separate Exchange Online session ID and a separate
    ''' MSOnline session ID. A call must pick the session that matches both its tenant side and its
    ''' service.
    ''' </summary>
    Private Ellerix365Proxy As Ellerix.MSOL.PowershellProxyInstance
    Private SourceO365EXOSessionID As Guid
    Private SourceO365MSOSessionID As Guid
    Private TargetO365EXOSessionID As Guid
    Private TargetO365MSOSessionID As Guid

#Region "File Data Source"

    ''' <summary>
    ''' False until set. Work running in the background can check this flag so it stops touching the
    ''' form once closing has begun.
    ''' </summary>
    Private FormIsClosing As Boolean
#End Region
    Private _GBperHourStartTime As Date
    Private _HostPannel As Ellerix.UI.Controls.CtlNetLatency.NetControlHost
    Private NextHostIndex As Integer


    ''' <summary>
    ''' The instance is unique, so every SyncLock on it uses one monitor. All access to the shared
    ''' rows must lock this same object, or the lock protects nothing.
    ''' </summary>
    Private DataRowsSynchlock As New Object


    ''' <summary>
    ''' Dictionary is not thread-safe, and Add throws if the key is already present. Guard writes
    ''' and check for the key before adding.
    ''' </summary>
    Private UserCountersToAdd As New Dictionary(Of String, UserPerfCounterUpdates)
    ''' <summary>
    ''' Hashtable allows one writer alongside many readers. Two threads writing at once still need a
    ''' lock.
    ''' </summary>
    Private _PctPerfCounters As New Hashtable
    Private _TotalMessagesPerfCounters As New Hashtable
    Private _TotalProcessedPerfCounters As New Hashtable
    Private _TotalSkippedPerfCounters As New Hashtable
    Private _MsgPerSecPerfCounters As New Hashtable
    Private _DelayCheckTime As Date
    Private _DelayCheckProcess As Process

    Private _dispatching As Boolean
    Private NumOfWorkers As Integer
    ''' <summary>
    ''' This lock object guards reads and writes of NumOfWorkers, so the count stays consistent
    ''' across threads.
    ''' </summary>
    Private NumOfWorkersLock As New Object

    Private MemTooHighMessage As String = "Memory use is too high: dispatching waits until memory is freed."
    Private RefreshNeeded As Boolean
#Region "Memory Graph Vars"
    Private procCount As Integer
    Private _cpuPercent As Single
#End Region

#Region "Memory restart Vars"
    ''' <summary>
    ''' This maps an Integer key to a DateTime. Entries stay until removed, so stale keys accumulate
    ''' unless they are cleared.
    ''' </summary>
    Private WorkerMemHelper As New Dictionary(Of Integer, DateTime)
    Private LastTrim As DateTime

#End Region


    Private _max As Long 'for perf counts
    Private StageTwoKickoffOnce As Boolean
    ''' <summary>
    ''' Unlike its neighbours, this list is not created here. It is Nothing until assigned, and
    ''' DispathcedObjectLocker should guard it once it exists.
    ''' </summary>
    Private ListOfDispatchedObjects As List(Of String)
    Private DispathcedObjectLocker As New Object
    Private _UserPropsSelectedItem As Infragistics.Win.UltraWinGrid.UltraGridRow
    Private _IsGridFiltered As Boolean
    Private _ShowUIItem As String
    Private _currentView As String
    Private _doingGridLayout As Boolean
    Private _ViewActiveEnabled As Boolean
    Private _lastProcessedView As String
    Private BatchInfoLastSent As DateTime
    Private MsgSecHigh As Single
    Private CompletedMessageSent As Boolean
    Private CountData As statsData
    Private DataChanged As Boolean
    Private chartItemsDrawn As Integer
    Private BtSecHigh As Single
    ''' <summary>
    ''' This field is typed Object even though its name suggests a date. Under Option Strict On,
    ''' reading it as a Date needs an explicit CDate or DirectCast.
    ''' </summary>
    Private _GBperHourStartTimeSetAtStartOfMAPIOperations As Object
    Private LastSocketExceptionTime As DateTime

End Class
