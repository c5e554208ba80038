' Holds the form's run state for a migration window: throughput peaks, item and folder counters,
' cancel flags, log paths and chart data, plus property wrappers over the package, mail slot,
' instance name and performance counters. The constructor sets up the Mapi.NET utilities before
' building the controls, and the PerfCounters setter derives the counters-installed flag from the
' table it is given.
Imports Ellerix.CommonClasses.MailSlots
Imports DomainObjects = Ellerix.TORRADORCommon.DomainObjects

Partial Public Class FrmUI
    Inherits ComponentFactory.Krypton.Toolkit.KryptonForm

    Private WithEvents StatsChart As Infragistics.Win.UltraWinChart.UltraChart

#Region "Variables"
    Dim _startingUp As Boolean = True
    Dim _MaxBPS As Double = 0
    Dim _MigPackageFileLocation As String = String.Empty
    Dim _PerfcountersInstalled As Boolean = False
    ''' <summary>
    ''' Declared Friend rather than private, so other code in the assembly can read and set whether
    ''' the form may close.
    ''' </summary>
    Friend _CanClose As Boolean = False
    Dim _TotalItems As Integer = 0
    Dim _TotalMigrated As Integer = 0
    Dim _TotalSkipped As Integer = 0
    Dim _FolderMessageCount As Double = 0
    Dim _FolderMessagesProcessed As Double = 0
    Dim logFileName As String = String.Empty
    Dim _RemoteLogFilename As String = String.Empty
    Dim _handleCreated As Boolean = False
    Dim BpsCalc As Long = 0
    Dim _IsDryRun As Boolean = False
    Dim _bytesMigrated As Long = 0&
    Dim _ItemsSkipped As Long = 0
    Dim _ItemsSkippedDueToException As Long = 0
    Dim _SkipMsgTrackerUIOnly As Int32 = 0
    Dim _skipMsgDoEventsLimit As Int32 = 250
    ''' <summary>
    ''' Friend like the close flag, so other code in the assembly can assign the log folder and the
    ''' switch to use it directly, without going through a property.
    ''' </summary>
    Friend _EnterpriseLogsPath As String = String.Empty
    Friend _UseEnterpriseLogsPath As Boolean = False
    Dim _UsePlainTextLogging As Boolean = False
    Dim _instanceName As String = String.Empty
    Dim _CancelRequested As Boolean = False
    Dim _CancelDueToMessageExceptions As Boolean = False
    Dim _CancelDueToDataBaseSizeTooSmall As Boolean = False
    Dim _ItemsThresholdMessageLoggedOnce As Boolean = False

    Dim PctValue As String = String.Empty
    Dim SummaryDataWritten As Boolean = False
    Dim statsChartData As New Data.DataTable
    Dim LastPct As Double = 0

    Dim BtSecHigh As Single = 0
    Dim MsgSecHigh As Single = 0
#End Region

    Public Sub New()
        ' Runs before InitializeComponent, so the Mapi.NET setup is complete before any
        ' designer-created controls or their handlers exist.
        Mapi.NET.Utils.Utils.Initialize(False, False)
        InitializeComponent()
    End Sub

#Region " Properties "
    Public Property InstanceName() As String
        Get
            Return _instanceName
        End Get
        Set(value As String)
            _instanceName = value
        End Set
    End Property

    ''' <summary>
    ''' Returning True lets the form appear without taking focus away from the window that is
    ''' currently active.
    ''' </summary>
    Protected Overrides ReadOnly Property ShowWithoutActivation() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Property ConsoleMailSlot() As MailSlotWriter
        Get
            Return _ConsoleMailSlot
        End Get
        Set(value As MailSlotWriter)
            _ConsoleMailSlot = value
        End Set
    End Property
    Public Property MigPackageFileLocation() As String
        Get
            Return _MigPackageFileLocation
        End Get
        Set(value As String)
            _MigPackageFileLocation = value
        End Set
    End Property
    Public Property PerfCounters() As Hashtable
        Get
            Return _PerfCounters
        End Get
        Set(value As Hashtable)
            _PerfCounters = value
            ' The flag is set only for a non-null, non-empty table, and nothing here clears it, so
            ' assigning Nothing or an empty table after a non-empty one leaves it True.
            If Not _PerfCounters Is Nothing AndAlso _PerfCounters.Count <> 0 Then
                _PerfcountersInstalled = True
            End If
        End Set
    End Property
    Public Property MigPackage() As DomainObjects.MigrationPackage
        Get
            Return _Migpackage
        End Get
        Set(value As DomainObjects.MigrationPackage)
            _Migpackage = value
        End Set
    End Property

#End Region
End Class
