Partial Class FrmNewConsole
    Inherits ComponentFactory.Krypton.Toolkit.KryptonForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraGridBand1 As Infragistics.Win.UltraWinGrid.UltraGridBand = New Infragistics.Win.UltraWinGrid.UltraGridBand("Band 0", -1)
        Dim IconColumn1 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Icon")
        Dim UltraGridColumn19 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Display Name")
        Dim UltraGridColumn1 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Email Address")
        Dim UltraGridColumn13 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("State")
        Dim UltraGridColumn21 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Start Time")
        Dim UltraGridColumn8 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Completed Time")
        Dim UltraGridColumn20 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Status")
        Dim UltraGridColumn24 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Tag")
        Dim UltraGridColumn25 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("FileKey")
        Dim UltraGridColumn29 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Total Mailbox Size")
        Dim UltraGridColumn53 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Items Migrated")
        Dim UltraGridColumn54 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Items Skipped")
        Dim UltraGridColumn36 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Bytes Migrated")
        Dim UltraGridColumn14 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Total Migration Time")
        Dim UltraGridColumn2 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("MaxMBPS")
        Dim UltraGridColumn3 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("AvgMBPS")
        Dim UltraGridColumn15 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Percent Complete")
        Dim UltraGridColumn28 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Total Active Items")
        Dim UltraGridColumn17 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Total Active Processed")
        Dim UltraGridColumn30 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Total Active Size")
        Dim UltraGridColumn42 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("MsgPerSec")
        Dim UltraGridColumn12 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("MsgPerSecAVG")
        Dim UltraGridColumn46 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("EstTimeToComplete")
        Dim UltraGridColumn45 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("LastErrorMessage")
        Dim UltraGridColumn34 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("LastErrorTime")
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmNewConsole))
        Dim Appearance31 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance32 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance33 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance34 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance35 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance36 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance37 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance38 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance39 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance40 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance41 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance42 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ScrollBarLook2 As Infragistics.Win.UltraWinScrollBar.ScrollBarLook = New Infragistics.Win.UltraWinScrollBar.ScrollBarLook()
        Dim Appearance61 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance62 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance63 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance64 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance65 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraToolbar1 As Infragistics.Win.UltraWinToolbars.UltraToolbar = New Infragistics.Win.UltraWinToolbars.UltraToolbar("ViewToolBar")
        Dim ButtonTool1 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("View All")
        Dim ButtonTool2 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("View Pending")
        Dim ButtonTool3 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("View Active")
        Dim ButtonTool4 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Provisioned")
        Dim ButtonTool5 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("View Completed")
        Dim ButtonTool6 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("ViewStageOne")
        Dim ButtonTool9 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("View Failed")
        Dim ButtonTool11 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("View Rmoved")
        Dim UltraToolbar3 As Infragistics.Win.UltraWinToolbars.UltraToolbar = New Infragistics.Win.UltraWinToolbars.UltraToolbar("UltraToolbar2")
        Dim ButtonTool27 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Pause")
        Dim ButtonTool7 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("RefreshAllViews")
        Dim ButtonTool12 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Increase max concurrency by 1")
        Dim ButtonTool13 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Decrease max concurrency by 1")
        Dim ButtonTool29 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("View All")
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool31 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("View Active")
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool33 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("View Completed")
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool34 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("View Failed")
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool35 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Provisioned")
        Dim Appearance12 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool36 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("View Pending")
        Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim TextBoxTool1 As Infragistics.Win.UltraWinToolbars.TextBoxTool = New Infragistics.Win.UltraWinToolbars.TextBoxTool("TextBoxTool1")
        Dim ButtonTool37 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("ViewStageOne")
        Dim Appearance10 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool38 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Pause")
        Dim Appearance14 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool39 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("RefreshAllViews")
        Dim Appearance15 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool40 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Increase max concurrency by 1")
        Dim Appearance16 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool41 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Decrease max concurrency by 1")
        Dim Appearance17 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool42 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("View Rmoved")
        Dim Appearance18 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim PaintElement1 As Infragistics.UltraChart.Resources.Appearance.PaintElement = New Infragistics.UltraChart.Resources.Appearance.PaintElement()
        Dim GradientEffect1 As Infragistics.UltraChart.Resources.Appearance.GradientEffect = New Infragistics.UltraChart.Resources.Appearance.GradientEffect()
        Dim PieChartAppearance1 As Infragistics.UltraChart.Resources.Appearance.PieChartAppearance = New Infragistics.UltraChart.Resources.Appearance.PieChartAppearance()
        Dim View3DAppearance1 As Infragistics.UltraChart.Resources.Appearance.View3DAppearance = New Infragistics.UltraChart.Resources.Appearance.View3DAppearance()
        Dim ScriptEvent1 As PowershellScriptExcecutor.ScriptEvent = New PowershellScriptExcecutor.ScriptEvent()
        Dim ScriptVariable1 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable2 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable3 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable4 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptEvent2 As PowershellScriptExcecutor.ScriptEvent = New PowershellScriptExcecutor.ScriptEvent()
        Dim ScriptVariable5 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable6 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable7 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable8 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable9 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable10 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable11 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable12 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable13 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable14 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable15 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptEvent3 As PowershellScriptExcecutor.ScriptEvent = New PowershellScriptExcecutor.ScriptEvent()
        Dim ScriptVariable16 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable17 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable18 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptEvent4 As PowershellScriptExcecutor.ScriptEvent = New PowershellScriptExcecutor.ScriptEvent()
        Dim ScriptVariable19 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable20 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptEvent5 As PowershellScriptExcecutor.ScriptEvent = New PowershellScriptExcecutor.ScriptEvent()
        Dim ScriptVariable21 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable22 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable23 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable24 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable25 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptEvent6 As PowershellScriptExcecutor.ScriptEvent = New PowershellScriptExcecutor.ScriptEvent()
        Dim ScriptVariable26 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable27 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable28 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptEvent7 As PowershellScriptExcecutor.ScriptEvent = New PowershellScriptExcecutor.ScriptEvent()
        Dim ScriptVariable29 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable30 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable31 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable32 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable33 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable34 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable35 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable36 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable37 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable38 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable39 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptEvent8 As PowershellScriptExcecutor.ScriptEvent = New PowershellScriptExcecutor.ScriptEvent()
        Dim ScriptVariable40 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable41 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable42 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable43 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim UltraTab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab(True)
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.UltraTabPageControl1_Fill_Panel = New System.Windows.Forms.Panel()
        Me.UltraGrid1 = New Infragistics.Win.UltraWinGrid.UltraGrid()
        Me.Splitter2 = New System.Windows.Forms.Splitter()
        Me.UserProps = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.UserProps_UserFileName = New System.Windows.Forms.Label()
        Me.UserProps_PID = New System.Windows.Forms.Label()
        Me.UserProps_ActiveStartTime = New System.Windows.Forms.Label()
        Me.UserProps_TotalSize = New System.Windows.Forms.Label()
        Me.UserProps_SkipCount = New System.Windows.Forms.Label()
        Me.UserProps_TotalItems = New System.Windows.Forms.Label()
        Me.UserProps_Status = New System.Windows.Forms.Label()
        Me.UserProps_DisplayName = New System.Windows.Forms.Label()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.UserProps_StartTime = New System.Windows.Forms.Label()
        Me.UserProps_CompletedTime = New System.Windows.Forms.Label()
        Me.UserProps_TargetSvr = New System.Windows.Forms.Label()
        Me.UserProps_SourceSvr = New System.Windows.Forms.Label()
        Me.UserProps_IsDryRun = New System.Windows.Forms.Label()
        Me.UserProps_TargetMailboxStore = New System.Windows.Forms.Label()
        Me.UserProps_SourceMailboxStore = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.UltraLabel1 = New Infragistics.Win.Misc.UltraLabel()
        Me._UltraTabPageControl1_Toolbars_Dock_Area_Left = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me.UltraToolbarsManager1 = New Infragistics.Win.UltraWinToolbars.UltraToolbarsManager()
        Me._UltraTabPageControl1_Toolbars_Dock_Area_Right = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me._UltraTabPageControl1_Toolbars_Dock_Area_Top = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me._UltraTabPageControl1_Toolbars_Dock_Area_Bottom = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me.ContextMenuStrip_working = New System.Windows.Forms.ContextMenuStrip()
        Me.ShowDetailStatusToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSViewLog = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.CancelMigrationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSRestartFailed = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSRemoveFromMigrationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RestoreRemovedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.BeginsecondStagePassToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RestartcompletedMailboxToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DispatchTimer = New System.Windows.Forms.Timer()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.keystatsPanel = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.StatsChart = New Infragistics.Win.UltraWinChart.UltraChart()
        Me.MessagePerSec = New CtlMessagePerSec()
        Me.kbitspersec = New CtlMessagePerSec()
        Me.KeyStatsHeader = New ComponentFactory.Krypton.Toolkit.KryptonHeader()
        Me.stats_MsgMig = New ComponentFactory.Krypton.Toolkit.KryptonHeader()
        Me.Stats_GBPerHr = New ComponentFactory.Krypton.Toolkit.KryptonHeader()
        Me.stats_MBMig = New ComponentFactory.Krypton.Toolkit.KryptonHeader()
        Me.memorypercentTotal = New ComponentFactory.Krypton.Toolkit.KryptonHeader()
        Me.MemCommitChr = New ComponentFactory.Krypton.Toolkit.KryptonHeader()
        Me.ScriptPickerControl = New PowershellScriptingConfigurator.ctlScriptPicker()
        Me.KryptonPanel2 = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.UltraTabControl = New Infragistics.Win.UltraWinTabControl.UltraTabControl()
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage()
        Me.MainHeader = New ComponentFactory.Krypton.Toolkit.KryptonHeader()
        Me.StatsTimer = New System.Windows.Forms.Timer()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.ExportViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.PageSetupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PrintViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.ViewLogToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItemBeginsecondstagepass = New System.Windows.Forms.ToolStripMenuItem()
        Me.RestartToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.PauseMigrationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.TransferUsersBetweenMigrationConsolesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSRemoteManagement = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator()
        Me.LaunchWindowsEventViewerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenLogsDirectoryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenSummaryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsShowRemoteHost = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExchangeDelegatesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RerunExchangeDelegatesProcessorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HideKeyStatisticsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HideUserPropertiesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuitemShowScriptEditor = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator()
        Me.RefreshAllViewsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReportsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MigrationBatchDetailReportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblSelectedRows = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatCounts = New System.Windows.Forms.ToolStripStatusLabel()
        Me.statCPU = New System.Windows.Forms.ToolStripStatusLabel()
        Me.WCFServerStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.MainProgressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.BabySitter = New System.Windows.Forms.Timer()
        Me.KryptonManager1 = New ComponentFactory.Krypton.Toolkit.KryptonManager()
        Me.KryptonPalette = New ComponentFactory.Krypton.Toolkit.KryptonPalette(Me.components)
        Me.Splitter1 = New System.Windows.Forms.Splitter()
        Me.BGWDispatcher = New System.ComponentModel.BackgroundWorker()
        Me.PageSetupDialog = New System.Windows.Forms.PageSetupDialog()
        Me.UltraGridExcelExporter = New Infragistics.Win.UltraWinGrid.ExcelExport.UltraGridExcelExporter()
        Me.FSD = New System.Windows.Forms.SaveFileDialog()
        Me.UltraToolTipManager1 = New Infragistics.Win.UltraWinToolTip.UltraToolTipManager()
        Me.BGWStats = New System.ComponentModel.BackgroundWorker()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip()
        Me.MsgPerSec = New System.ComponentModel.BackgroundWorker()
        Me.BGWUserProgress = New System.ComponentModel.BackgroundWorker()
        Me.BgwUserActiveMsgAndTimeCalcs = New System.ComponentModel.BackgroundWorker()
        Me.BGWCCloud = New System.ComponentModel.BackgroundWorker()
        Me.BGWWCF = New System.ComponentModel.BackgroundWorker()
        Me.UltraTabPageControl1.SuspendLayout()
        Me.UltraTabPageControl1_Fill_Panel.SuspendLayout()
        CType(Me.UltraGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UserProps, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UserProps.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.UltraToolbarsManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip_working.SuspendLayout()
        CType(Me.keystatsPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.keystatsPanel.SuspendLayout()
        CType(Me.StatsChart, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonPanel2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonPanel2.SuspendLayout()
        CType(Me.UltraTabControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabControl.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'UltraTabPageControl1
        '
        Me.UltraTabPageControl1.Controls.Add(Me.UltraTabPageControl1_Fill_Panel)
        Me.UltraTabPageControl1.Controls.Add(Me._UltraTabPageControl1_Toolbars_Dock_Area_Left)
        Me.UltraTabPageControl1.Controls.Add(Me._UltraTabPageControl1_Toolbars_Dock_Area_Right)
        Me.UltraTabPageControl1.Controls.Add(Me._UltraTabPageControl1_Toolbars_Dock_Area_Top)
        Me.UltraTabPageControl1.Controls.Add(Me._UltraTabPageControl1_Toolbars_Dock_Area_Bottom)
        Me.UltraTabPageControl1.Location = New System.Drawing.Point(0, 0)
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        Me.UltraTabPageControl1.Size = New System.Drawing.Size(567, 665)
        '
        'UltraTabPageControl1_Fill_Panel
        '
        Me.UltraTabPageControl1_Fill_Panel.Controls.Add(Me.UltraGrid1)
        Me.UltraTabPageControl1_Fill_Panel.Controls.Add(Me.Splitter2)
        Me.UltraTabPageControl1_Fill_Panel.Controls.Add(Me.UserProps)
        Me.UltraTabPageControl1_Fill_Panel.Controls.Add(Me.UltraLabel1)
        Me.UltraTabPageControl1_Fill_Panel.Cursor = System.Windows.Forms.Cursors.Default
        Me.UltraTabPageControl1_Fill_Panel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UltraTabPageControl1_Fill_Panel.Location = New System.Drawing.Point(0, 90)
        Me.UltraTabPageControl1_Fill_Panel.Name = "UltraTabPageControl1_Fill_Panel"
        Me.UltraTabPageControl1_Fill_Panel.Size = New System.Drawing.Size(567, 575)
        Me.UltraTabPageControl1_Fill_Panel.TabIndex = 0
        '
        'UltraGrid1
        '
        Appearance1.BackColor = System.Drawing.Color.White
        Appearance1.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Appearance1.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(27, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.UltraGrid1.DisplayLayout.AddNewBox.Appearance = Appearance1
        Me.UltraGrid1.DisplayLayout.AddNewBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Appearance3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(27, Byte), Integer), CType(CType(85, Byte), Integer))
        Appearance3.ImageBackgroundAlpha = Infragistics.Win.Alpha.Opaque
        Appearance3.ImageBackgroundStretchMargins = New Infragistics.Win.ImageBackgroundStretchMargins(6, 3, 6, 3)
        Appearance3.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Stretched
        Me.UltraGrid1.DisplayLayout.AddNewBox.ButtonAppearance = Appearance3
        Me.UltraGrid1.DisplayLayout.AddNewBox.ButtonConnectorColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(27, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.UltraGrid1.DisplayLayout.AddNewBox.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Borderless
        Appearance4.BackColor = System.Drawing.Color.White
        Me.UltraGrid1.DisplayLayout.Appearance = Appearance4
        Me.UltraGrid1.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ResizeAllColumns
        IconColumn1.AutoSizeEdit = Infragistics.Win.DefaultableBoolean.[False]
        IconColumn1.AutoSizeMode = Infragistics.Win.UltraWinGrid.ColumnAutoSizeMode.None
        IconColumn1.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText
        IconColumn1.Header.Caption = ""
        IconColumn1.Header.Fixed = True
        IconColumn1.Header.VisiblePosition = 0
        IconColumn1.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Image
        IconColumn1.Width = 18
        UltraGridColumn19.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText
        UltraGridColumn19.Header.Fixed = True
        UltraGridColumn19.Header.VisiblePosition = 1
        UltraGridColumn19.SortComparisonType = Infragistics.Win.UltraWinGrid.SortComparisonType.CaseInsensitive
        UltraGridColumn19.Width = 147
        UltraGridColumn1.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText
        UltraGridColumn1.Header.VisiblePosition = 2
        UltraGridColumn1.Width = 214
        UltraGridColumn13.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText
        UltraGridColumn13.Header.VisiblePosition = 3
        UltraGridColumn13.MinWidth = 12
        UltraGridColumn21.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText
        UltraGridColumn21.Format = "F"
        UltraGridColumn21.Header.VisiblePosition = 5
        UltraGridColumn21.Width = 163
        UltraGridColumn8.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText
        UltraGridColumn8.Format = "F"
        UltraGridColumn8.Header.VisiblePosition = 6
        UltraGridColumn8.Hidden = True
        UltraGridColumn8.Width = 170
        UltraGridColumn20.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText
        UltraGridColumn20.Header.VisiblePosition = 4
        UltraGridColumn20.Width = 300
        UltraGridColumn24.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText
        UltraGridColumn24.Header.VisiblePosition = 15
        UltraGridColumn24.Hidden = True
        UltraGridColumn25.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText
        UltraGridColumn25.Header.VisiblePosition = 16
        UltraGridColumn25.Hidden = True
        UltraGridColumn29.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText
        UltraGridColumn29.Format = "N0"
        UltraGridColumn29.Header.VisiblePosition = 17
        UltraGridColumn29.Hidden = True
        UltraGridColumn53.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText
        UltraGridColumn53.Format = "N0"
        UltraGridColumn53.Header.Caption = "Items Migrated - Last Attempt"
        UltraGridColumn53.Header.ToolTipText = "Shows the total number of items migrated during the last attempt. (Add total Item" & _
    "s Migrated and Items skipped for mailbox totals)"
        UltraGridColumn53.Header.VisiblePosition = 18
        UltraGridColumn53.Hidden = True
        UltraGridColumn54.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText
        UltraGridColumn54.Format = "N0"
        UltraGridColumn54.Header.Caption = "Items Skipped - Last Attempt"
        UltraGridColumn54.Header.ToolTipText = "Shows to total number of items that were skipped during the last attempt. (Items " & _
    "already migrated)"
        UltraGridColumn54.Header.VisiblePosition = 21
        UltraGridColumn54.Hidden = True
        UltraGridColumn36.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText
        UltraGridColumn36.Format = "N0"
        UltraGridColumn36.Header.VisiblePosition = 22
        UltraGridColumn36.Hidden = True
        UltraGridColumn14.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText
        UltraGridColumn14.Header.VisiblePosition = 7
        UltraGridColumn14.Hidden = True
        UltraGridColumn2.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText
        UltraGridColumn2.Format = "N3"
        UltraGridColumn2.Header.Caption = "Max Mbits per sec"
        UltraGridColumn2.Header.VisiblePosition = 19
        UltraGridColumn2.Hidden = True
        UltraGridColumn3.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText
        UltraGridColumn3.Format = "N3"
        UltraGridColumn3.Header.Caption = "Average Mbits per sec"
        UltraGridColumn3.Header.VisiblePosition = 20
        UltraGridColumn3.Hidden = True
        UltraGridColumn3.Width = 169
        UltraGridColumn15.Header.VisiblePosition = 9
        UltraGridColumn15.Hidden = True
        UltraGridColumn15.MaxWidth = 60
        UltraGridColumn15.MinWidth = 30
        UltraGridColumn28.AutoSizeMode = Infragistics.Win.UltraWinGrid.ColumnAutoSizeMode.AllRowsInBand
        UltraGridColumn28.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText
        UltraGridColumn28.Format = "N0"
        UltraGridColumn28.Header.Caption = "Total mailbox items"
        UltraGridColumn28.Header.VisiblePosition = 8
        UltraGridColumn28.Hidden = True
        UltraGridColumn28.MinWidth = 30
        UltraGridColumn28.Width = 178
        UltraGridColumn17.AutoSizeMode = Infragistics.Win.UltraWinGrid.ColumnAutoSizeMode.AllRowsInBand
        UltraGridColumn17.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText
        UltraGridColumn17.Format = "N0"
        UltraGridColumn17.Header.Caption = "Total Items Processed"
        UltraGridColumn17.Header.VisiblePosition = 10
        UltraGridColumn17.Hidden = True
        UltraGridColumn17.MinWidth = 30
        UltraGridColumn17.Width = 200
        UltraGridColumn30.Format = "N0"
        UltraGridColumn30.Header.Caption = "Total Mailbox Size in bytes"
        UltraGridColumn30.Header.VisiblePosition = 14
        UltraGridColumn30.Hidden = True
        UltraGridColumn42.Header.Caption = "Msg/Per Sec"
        UltraGridColumn42.Header.VisiblePosition = 11
        UltraGridColumn42.Hidden = True
        UltraGridColumn12.Header.Caption = "Msg/Per Sec Average"
        UltraGridColumn12.Header.VisiblePosition = 12
        UltraGridColumn12.Hidden = True
        UltraGridColumn46.Header.Caption = "Est. Time To Complete"
        UltraGridColumn46.Header.VisiblePosition = 13
        UltraGridColumn46.Hidden = True
        UltraGridColumn45.Header.Caption = "Last Error Message"
        UltraGridColumn45.Header.VisiblePosition = 24
        UltraGridColumn45.Hidden = True
        UltraGridColumn45.Width = 250
        UltraGridColumn34.Format = "F"
        UltraGridColumn34.Header.Caption = "Last Error Time"
        UltraGridColumn34.Header.VisiblePosition = 23
        UltraGridColumn34.Hidden = True
        UltraGridColumn34.Width = 185
        UltraGridBand1.Columns.AddRange(New Object() {IconColumn1, UltraGridColumn19, UltraGridColumn1, UltraGridColumn13, UltraGridColumn21, UltraGridColumn8, UltraGridColumn20, UltraGridColumn24, UltraGridColumn25, UltraGridColumn29, UltraGridColumn53, UltraGridColumn54, UltraGridColumn36, UltraGridColumn14, UltraGridColumn2, UltraGridColumn3, UltraGridColumn15, UltraGridColumn28, UltraGridColumn17, UltraGridColumn30, UltraGridColumn42, UltraGridColumn12, UltraGridColumn46, UltraGridColumn45, UltraGridColumn34})
        UltraGridBand1.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.Yes
        UltraGridBand1.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed
        UltraGridBand1.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.[False]
        UltraGridBand1.Override.AllowGroupBy = Infragistics.Win.DefaultableBoolean.[False]
        UltraGridBand1.Override.AllowRowSummaries = Infragistics.Win.UltraWinGrid.AllowRowSummaries.[False]
        UltraGridBand1.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.[False]
        Appearance8.ForeColor = System.Drawing.Color.WhiteSmoke
        UltraGridBand1.Override.SelectedRowAppearance = Appearance8
        Me.UltraGrid1.DisplayLayout.BandsSerializer.Add(UltraGridBand1)
        Appearance9.BackColor = System.Drawing.Color.White
        Appearance9.FontData.Name = "Trebuchet MS"
        Appearance9.FontData.SizeInPoints = 9.0!
        Appearance9.ForeColor = System.Drawing.Color.White
        Appearance9.TextHAlignAsString = "Right"
        Me.UltraGrid1.DisplayLayout.CaptionAppearance = Appearance9
        Me.UltraGrid1.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraGrid1.DisplayLayout.ColumnChooserEnabled = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraGrid1.DisplayLayout.FixedHeaderOffImage = CType(resources.GetObject("UltraGrid1.DisplayLayout.FixedHeaderOffImage"), System.Drawing.Image)
        Me.UltraGrid1.DisplayLayout.FixedHeaderOnImage = CType(resources.GetObject("UltraGrid1.DisplayLayout.FixedHeaderOnImage"), System.Drawing.Image)
        Me.UltraGrid1.DisplayLayout.FixedRowOffImage = CType(resources.GetObject("UltraGrid1.DisplayLayout.FixedRowOffImage"), System.Drawing.Image)
        Me.UltraGrid1.DisplayLayout.FixedRowOnImage = CType(resources.GetObject("UltraGrid1.DisplayLayout.FixedRowOnImage"), System.Drawing.Image)
        Appearance31.FontData.BoldAsString = "True"
        Appearance31.FontData.Name = "Trebuchet MS"
        Appearance31.FontData.SizeInPoints = 10.0!
        Appearance31.ForeColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(177, Byte), Integer))
        Appearance31.ImageBackgroundStretchMargins = New Infragistics.Win.ImageBackgroundStretchMargins(0, 2, 0, 3)
        Appearance31.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Stretched
        Me.UltraGrid1.DisplayLayout.GroupByBox.Appearance = Appearance31
        Me.UltraGrid1.DisplayLayout.GroupByBox.ButtonBorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.UltraGrid1.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.Yes
        Me.UltraGrid1.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed
        Me.UltraGrid1.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed
        Me.UltraGrid1.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraGrid1.DisplayLayout.Override.AllowGroupBy = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraGrid1.DisplayLayout.Override.AllowGroupMoving = Infragistics.Win.UltraWinGrid.AllowGroupMoving.NotAllowed
        Me.UltraGrid1.DisplayLayout.Override.AllowGroupSwapping = Infragistics.Win.UltraWinGrid.AllowGroupSwapping.NotAllowed
        Me.UltraGrid1.DisplayLayout.Override.AllowMultiCellOperations = CType((Infragistics.Win.UltraWinGrid.AllowMultiCellOperation.Copy Or Infragistics.Win.UltraWinGrid.AllowMultiCellOperation.CopyWithHeaders), Infragistics.Win.UltraWinGrid.AllowMultiCellOperation)
        Me.UltraGrid1.DisplayLayout.Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraGrid1.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraGrid1.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.None
        Me.UltraGrid1.DisplayLayout.Override.BorderStyleHeader = Infragistics.Win.UIElementBorderStyle.None
        Me.UltraGrid1.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.None
        Me.UltraGrid1.DisplayLayout.Override.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Borderless
        Appearance32.BackColor = System.Drawing.Color.Transparent
        Me.UltraGrid1.DisplayLayout.Override.CardAreaAppearance = Appearance32
        Appearance33.BorderColor = System.Drawing.Color.Transparent
        Appearance33.FontData.Name = "Verdana"
        Me.UltraGrid1.DisplayLayout.Override.CellAppearance = Appearance33
        Appearance34.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(27, Byte), Integer), CType(CType(85, Byte), Integer))
        Appearance34.ImageBackgroundStretchMargins = New Infragistics.Win.ImageBackgroundStretchMargins(6, 3, 6, 3)
        Appearance34.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Stretched
        Me.UltraGrid1.DisplayLayout.Override.CellButtonAppearance = Appearance34
        Me.UltraGrid1.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
        Me.UltraGrid1.DisplayLayout.Override.ColumnAutoSizeMode = Infragistics.Win.UltraWinGrid.ColumnAutoSizeMode.AllRowsInBand
        Me.UltraGrid1.DisplayLayout.Override.ColumnSizingArea = Infragistics.Win.UltraWinGrid.ColumnSizingArea.HeadersOnly
        Appearance35.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.UltraGrid1.DisplayLayout.Override.FilterCellAppearance = Appearance35
        Appearance36.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(27, Byte), Integer), CType(CType(85, Byte), Integer))
        Appearance36.ImageBackgroundStretchMargins = New Infragistics.Win.ImageBackgroundStretchMargins(6, 3, 6, 3)
        Me.UltraGrid1.DisplayLayout.Override.FilterClearButtonAppearance = Appearance36
        Appearance37.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(251, Byte), Integer), CType(CType(251, Byte), Integer))
        Appearance37.BackColorAlpha = Infragistics.Win.Alpha.Transparent
        Me.UltraGrid1.DisplayLayout.Override.FilterRowPromptAppearance = Appearance37
        Me.UltraGrid1.DisplayLayout.Override.FixedRowIndicator = Infragistics.Win.UltraWinGrid.FixedRowIndicator.None
        Appearance38.BackGradientStyle = Infragistics.Win.GradientStyle.None
        Appearance38.FontData.BoldAsString = "True"
        Appearance38.FontData.Name = "Trebuchet MS"
        Appearance38.FontData.SizeInPoints = 10.0!
        Appearance38.ForeColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer))
        Appearance38.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Tiled
        Appearance38.TextHAlignAsString = "Left"
        Appearance38.ThemedElementAlpha = Infragistics.Win.Alpha.UseAlphaLevel
        Me.UltraGrid1.DisplayLayout.Override.HeaderAppearance = Appearance38
        Me.UltraGrid1.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortSingle
        Me.UltraGrid1.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand
        Me.UltraGrid1.DisplayLayout.Override.MergedCellStyle = Infragistics.Win.UltraWinGrid.MergedCellStyle.OnlyWhenSorted
        Appearance39.BorderColor = System.Drawing.Color.Transparent
        Me.UltraGrid1.DisplayLayout.Override.RowAppearance = Appearance39
        Me.UltraGrid1.DisplayLayout.Override.RowFilterAction = Infragistics.Win.UltraWinGrid.RowFilterAction.AppearancesOnly
        Me.UltraGrid1.DisplayLayout.Override.RowFilterMode = Infragistics.Win.UltraWinGrid.RowFilterMode.AllRowsInBand
        Appearance40.BackColor = System.Drawing.Color.White
        Me.UltraGrid1.DisplayLayout.Override.RowSelectorAppearance = Appearance40
        Me.UltraGrid1.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraGrid1.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed
        Appearance41.BorderColor = System.Drawing.Color.Transparent
        Appearance41.ForeColor = System.Drawing.Color.Black
        Me.UltraGrid1.DisplayLayout.Override.SelectedCellAppearance = Appearance41
        Appearance42.BorderColor = System.Drawing.Color.Transparent
        Appearance42.ForeColor = System.Drawing.Color.WhiteSmoke
        Appearance42.ImageBackgroundStretchMargins = New Infragistics.Win.ImageBackgroundStretchMargins(1, 1, 1, 4)
        Appearance42.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Stretched
        Me.UltraGrid1.DisplayLayout.Override.SelectedRowAppearance = Appearance42
        Me.UltraGrid1.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.UltraGrid1.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.UltraGrid1.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Extended
        Appearance61.ImageBackgroundStretchMargins = New Infragistics.Win.ImageBackgroundStretchMargins(2, 4, 2, 4)
        Appearance61.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Stretched
        ScrollBarLook2.Appearance = Appearance61
        Appearance62.ImageBackgroundStretchMargins = New Infragistics.Win.ImageBackgroundStretchMargins(3, 2, 3, 2)
        ScrollBarLook2.AppearanceHorizontal = Appearance62
        Appearance63.ImageBackgroundStretchMargins = New Infragistics.Win.ImageBackgroundStretchMargins(2, 3, 2, 3)
        Appearance63.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Stretched
        ScrollBarLook2.AppearanceVertical = Appearance63
        Appearance64.ImageBackgroundStretchMargins = New Infragistics.Win.ImageBackgroundStretchMargins(0, 2, 0, 1)
        ScrollBarLook2.TrackAppearanceHorizontal = Appearance64
        Appearance65.ImageBackgroundStretchMargins = New Infragistics.Win.ImageBackgroundStretchMargins(2, 0, 1, 0)
        Appearance65.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Stretched
        ScrollBarLook2.TrackAppearanceVertical = Appearance65
        Me.UltraGrid1.DisplayLayout.ScrollBarLook = ScrollBarLook2
        Me.UltraGrid1.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill
        Me.UltraGrid1.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.UltraGrid1.DisplayLayout.TabNavigation = Infragistics.Win.UltraWinGrid.TabNavigation.NextControl
        Me.UltraGrid1.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand
        Me.UltraGrid1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UltraGrid1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.UltraGrid1.Location = New System.Drawing.Point(0, 0)
        Me.UltraGrid1.Name = "UltraGrid1"
        Me.UltraGrid1.Size = New System.Drawing.Size(567, 402)
        Me.UltraGrid1.TabIndex = 0
        Me.UltraGrid1.Text = "Grid Caption Area"
        Me.UltraGrid1.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'Splitter2
        '
        Me.Splitter2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter2.Location = New System.Drawing.Point(0, 402)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(567, 3)
        Me.Splitter2.TabIndex = 4
        Me.Splitter2.TabStop = False
        '
        'UserProps
        '
        Me.UserProps.Controls.Add(Me.TableLayoutPanel1)
        Me.UserProps.Controls.Add(Me.Label1)
        Me.UserProps.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.UserProps.Location = New System.Drawing.Point(0, 405)
        Me.UserProps.Name = "UserProps"
        Me.UserProps.Padding = New System.Windows.Forms.Padding(2)
        Me.UserProps.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2010Black
        Me.UserProps.Size = New System.Drawing.Size(567, 165)
        Me.UserProps.StateNormal.Color1 = System.Drawing.Color.White
        Me.UserProps.TabIndex = 3
        Me.UserProps.Visible = False
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.UserProps_UserFileName, 0, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.UserProps_PID, 0, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.UserProps_ActiveStartTime, 0, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.UserProps_TotalSize, 1, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.UserProps_SkipCount, 0, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.UserProps_TotalItems, 1, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.UserProps_Status, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.UserProps_DisplayName, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.LinkLabel1, 1, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.UserProps_StartTime, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.UserProps_CompletedTime, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.UserProps_TargetSvr, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.UserProps_SourceSvr, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.UserProps_IsDryRun, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.UserProps_TargetMailboxStore, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.UserProps_SourceMailboxStore, 1, 2)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(2, 22)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.Padding = New System.Windows.Forms.Padding(1)
        Me.TableLayoutPanel1.RowCount = 8
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(563, 141)
        Me.TableLayoutPanel1.TabIndex = 1
        '
        'UserProps_UserFileName
        '
        Me.UserProps_UserFileName.AutoSize = True
        Me.UserProps_UserFileName.BackColor = System.Drawing.Color.Transparent
        Me.UserProps_UserFileName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UserProps_UserFileName.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UserProps_UserFileName.ForeColor = System.Drawing.Color.Gray
        Me.UserProps_UserFileName.Location = New System.Drawing.Point(4, 120)
        Me.UserProps_UserFileName.Name = "UserProps_UserFileName"
        Me.UserProps_UserFileName.Size = New System.Drawing.Size(274, 20)
        Me.UserProps_UserFileName.TabIndex = 16
        Me.UserProps_UserFileName.Text = "InstanceID: "
        '
        'UserProps_PID
        '
        Me.UserProps_PID.AutoSize = True
        Me.UserProps_PID.BackColor = System.Drawing.Color.Transparent
        Me.UserProps_PID.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UserProps_PID.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UserProps_PID.ForeColor = System.Drawing.Color.Gray
        Me.UserProps_PID.Location = New System.Drawing.Point(4, 103)
        Me.UserProps_PID.Name = "UserProps_PID"
        Me.UserProps_PID.Size = New System.Drawing.Size(274, 17)
        Me.UserProps_PID.TabIndex = 15
        Me.UserProps_PID.Text = "Active Process PID: Not Active"
        '
        'UserProps_ActiveStartTime
        '
        Me.UserProps_ActiveStartTime.AutoSize = True
        Me.UserProps_ActiveStartTime.BackColor = System.Drawing.Color.Transparent
        Me.UserProps_ActiveStartTime.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UserProps_ActiveStartTime.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UserProps_ActiveStartTime.ForeColor = System.Drawing.Color.Gray
        Me.UserProps_ActiveStartTime.Location = New System.Drawing.Point(284, 103)
        Me.UserProps_ActiveStartTime.Name = "UserProps_ActiveStartTime"
        Me.UserProps_ActiveStartTime.Size = New System.Drawing.Size(275, 17)
        Me.UserProps_ActiveStartTime.TabIndex = 14
        Me.UserProps_ActiveStartTime.Text = "Active Process Start: N/A"
        '
        'UserProps_TotalSize
        '
        Me.UserProps_TotalSize.AutoSize = True
        Me.UserProps_TotalSize.BackColor = System.Drawing.Color.Transparent
        Me.UserProps_TotalSize.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UserProps_TotalSize.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UserProps_TotalSize.ForeColor = System.Drawing.Color.Gray
        Me.UserProps_TotalSize.Location = New System.Drawing.Point(284, 86)
        Me.UserProps_TotalSize.Name = "UserProps_TotalSize"
        Me.UserProps_TotalSize.Size = New System.Drawing.Size(275, 17)
        Me.UserProps_TotalSize.TabIndex = 12
        Me.UserProps_TotalSize.Text = "Total Size: N/A"
        '
        'UserProps_SkipCount
        '
        Me.UserProps_SkipCount.AutoSize = True
        Me.UserProps_SkipCount.BackColor = System.Drawing.Color.Transparent
        Me.UserProps_SkipCount.Dock = System.Windows.Forms.DockStyle.Top
        Me.UserProps_SkipCount.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UserProps_SkipCount.ForeColor = System.Drawing.Color.Gray
        Me.UserProps_SkipCount.Location = New System.Drawing.Point(4, 86)
        Me.UserProps_SkipCount.Name = "UserProps_SkipCount"
        Me.UserProps_SkipCount.Size = New System.Drawing.Size(274, 13)
        Me.UserProps_SkipCount.TabIndex = 11
        Me.UserProps_SkipCount.Text = "Items Skipped: N/A"
        '
        'UserProps_TotalItems
        '
        Me.UserProps_TotalItems.AutoSize = True
        Me.UserProps_TotalItems.BackColor = System.Drawing.Color.Transparent
        Me.UserProps_TotalItems.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UserProps_TotalItems.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UserProps_TotalItems.ForeColor = System.Drawing.Color.Gray
        Me.UserProps_TotalItems.Location = New System.Drawing.Point(284, 69)
        Me.UserProps_TotalItems.Name = "UserProps_TotalItems"
        Me.UserProps_TotalItems.Size = New System.Drawing.Size(275, 17)
        Me.UserProps_TotalItems.TabIndex = 10
        Me.UserProps_TotalItems.Text = "Total Items: N/A"
        '
        'UserProps_Status
        '
        Me.UserProps_Status.AutoSize = True
        Me.UserProps_Status.BackColor = System.Drawing.Color.Transparent
        Me.UserProps_Status.Dock = System.Windows.Forms.DockStyle.Top
        Me.UserProps_Status.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UserProps_Status.ForeColor = System.Drawing.Color.Gray
        Me.UserProps_Status.Location = New System.Drawing.Point(4, 69)
        Me.UserProps_Status.Name = "UserProps_Status"
        Me.UserProps_Status.Size = New System.Drawing.Size(274, 13)
        Me.UserProps_Status.TabIndex = 9
        Me.UserProps_Status.Text = "Status:"
        '
        'UserProps_DisplayName
        '
        Me.UserProps_DisplayName.AutoSize = True
        Me.UserProps_DisplayName.BackColor = System.Drawing.Color.Transparent
        Me.UserProps_DisplayName.Dock = System.Windows.Forms.DockStyle.Top
        Me.UserProps_DisplayName.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UserProps_DisplayName.ForeColor = System.Drawing.Color.Gray
        Me.UserProps_DisplayName.Location = New System.Drawing.Point(4, 1)
        Me.UserProps_DisplayName.Name = "UserProps_DisplayName"
        Me.UserProps_DisplayName.Size = New System.Drawing.Size(274, 13)
        Me.UserProps_DisplayName.TabIndex = 1
        Me.UserProps_DisplayName.Text = "Display name:"
        '
        'LinkLabel1
        '
        Me.LinkLabel1.ActiveLinkColor = System.Drawing.Color.Green
        Me.LinkLabel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LinkLabel1.LinkColor = System.Drawing.Color.Green
        Me.LinkLabel1.LinkVisited = True
        Me.LinkLabel1.Location = New System.Drawing.Point(284, 120)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(275, 20)
        Me.LinkLabel1.TabIndex = 13
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "Refresh"
        Me.LinkLabel1.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.LinkLabel1.VisitedLinkColor = System.Drawing.Color.Green
        '
        'UserProps_StartTime
        '
        Me.UserProps_StartTime.AutoSize = True
        Me.UserProps_StartTime.BackColor = System.Drawing.Color.Transparent
        Me.UserProps_StartTime.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UserProps_StartTime.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UserProps_StartTime.ForeColor = System.Drawing.Color.Gray
        Me.UserProps_StartTime.Location = New System.Drawing.Point(284, 1)
        Me.UserProps_StartTime.Name = "UserProps_StartTime"
        Me.UserProps_StartTime.Size = New System.Drawing.Size(275, 17)
        Me.UserProps_StartTime.TabIndex = 5
        Me.UserProps_StartTime.Text = "Start Time:"
        '
        'UserProps_CompletedTime
        '
        Me.UserProps_CompletedTime.AutoSize = True
        Me.UserProps_CompletedTime.BackColor = System.Drawing.Color.Transparent
        Me.UserProps_CompletedTime.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UserProps_CompletedTime.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UserProps_CompletedTime.ForeColor = System.Drawing.Color.Gray
        Me.UserProps_CompletedTime.Location = New System.Drawing.Point(284, 18)
        Me.UserProps_CompletedTime.Name = "UserProps_CompletedTime"
        Me.UserProps_CompletedTime.Size = New System.Drawing.Size(275, 17)
        Me.UserProps_CompletedTime.TabIndex = 8
        Me.UserProps_CompletedTime.Text = "Completed Time:"
        '
        'UserProps_TargetSvr
        '
        Me.UserProps_TargetSvr.AutoSize = True
        Me.UserProps_TargetSvr.BackColor = System.Drawing.Color.Transparent
        Me.UserProps_TargetSvr.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UserProps_TargetSvr.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UserProps_TargetSvr.ForeColor = System.Drawing.Color.Gray
        Me.UserProps_TargetSvr.Location = New System.Drawing.Point(4, 52)
        Me.UserProps_TargetSvr.Name = "UserProps_TargetSvr"
        Me.UserProps_TargetSvr.Size = New System.Drawing.Size(274, 17)
        Me.UserProps_TargetSvr.TabIndex = 4
        Me.UserProps_TargetSvr.Text = "Target server:"
        '
        'UserProps_SourceSvr
        '
        Me.UserProps_SourceSvr.AutoSize = True
        Me.UserProps_SourceSvr.BackColor = System.Drawing.Color.Transparent
        Me.UserProps_SourceSvr.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UserProps_SourceSvr.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UserProps_SourceSvr.ForeColor = System.Drawing.Color.Gray
        Me.UserProps_SourceSvr.Location = New System.Drawing.Point(4, 35)
        Me.UserProps_SourceSvr.Name = "UserProps_SourceSvr"
        Me.UserProps_SourceSvr.Size = New System.Drawing.Size(274, 17)
        Me.UserProps_SourceSvr.TabIndex = 3
        Me.UserProps_SourceSvr.Text = "Source server:"
        '
        'UserProps_IsDryRun
        '
        Me.UserProps_IsDryRun.AutoSize = True
        Me.UserProps_IsDryRun.BackColor = System.Drawing.Color.Transparent
        Me.UserProps_IsDryRun.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UserProps_IsDryRun.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UserProps_IsDryRun.ForeColor = System.Drawing.Color.Gray
        Me.UserProps_IsDryRun.Location = New System.Drawing.Point(4, 18)
        Me.UserProps_IsDryRun.Name = "UserProps_IsDryRun"
        Me.UserProps_IsDryRun.Size = New System.Drawing.Size(274, 17)
        Me.UserProps_IsDryRun.TabIndex = 7
        Me.UserProps_IsDryRun.Text = "Is Dry Run:"
        '
        'UserProps_TargetMailboxStore
        '
        Me.UserProps_TargetMailboxStore.AutoSize = True
        Me.UserProps_TargetMailboxStore.BackColor = System.Drawing.Color.Transparent
        Me.UserProps_TargetMailboxStore.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UserProps_TargetMailboxStore.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UserProps_TargetMailboxStore.ForeColor = System.Drawing.Color.Gray
        Me.UserProps_TargetMailboxStore.Location = New System.Drawing.Point(284, 52)
        Me.UserProps_TargetMailboxStore.Name = "UserProps_TargetMailboxStore"
        Me.UserProps_TargetMailboxStore.Size = New System.Drawing.Size(275, 17)
        Me.UserProps_TargetMailboxStore.TabIndex = 6
        Me.UserProps_TargetMailboxStore.Text = "Target mailbox store:"
        '
        'UserProps_SourceMailboxStore
        '
        Me.UserProps_SourceMailboxStore.AutoSize = True
        Me.UserProps_SourceMailboxStore.BackColor = System.Drawing.Color.Transparent
        Me.UserProps_SourceMailboxStore.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UserProps_SourceMailboxStore.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UserProps_SourceMailboxStore.ForeColor = System.Drawing.Color.Gray
        Me.UserProps_SourceMailboxStore.Location = New System.Drawing.Point(284, 35)
        Me.UserProps_SourceMailboxStore.Name = "UserProps_SourceMailboxStore"
        Me.UserProps_SourceMailboxStore.Size = New System.Drawing.Size(275, 17)
        Me.UserProps_SourceMailboxStore.TabIndex = 8
        Me.UserProps_SourceMailboxStore.Text = "Source Mailbox Store:"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.FromArgb(CType(CType(198, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(2, 2)
        Me.Label1.Name = "Label1"
        Me.Label1.Padding = New System.Windows.Forms.Padding(0, 1, 0, 2)
        Me.Label1.Size = New System.Drawing.Size(563, 20)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Selected User Properites"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'UltraLabel1
        '
        Appearance2.BackColor = System.Drawing.Color.White
        Appearance2.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(198, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.UltraLabel1.Appearance = Appearance2
        Me.UltraLabel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.UltraLabel1.Location = New System.Drawing.Point(0, 570)
        Me.UltraLabel1.Name = "UltraLabel1"
        Me.UltraLabel1.Size = New System.Drawing.Size(567, 5)
        Me.UltraLabel1.TabIndex = 2
        '
        '_UltraTabPageControl1_Toolbars_Dock_Area_Left
        '
        Me._UltraTabPageControl1_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._UltraTabPageControl1_Toolbars_Dock_Area_Left.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._UltraTabPageControl1_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left
        Me._UltraTabPageControl1_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText
        Me._UltraTabPageControl1_Toolbars_Dock_Area_Left.Location = New System.Drawing.Point(0, 90)
        Me._UltraTabPageControl1_Toolbars_Dock_Area_Left.Name = "_UltraTabPageControl1_Toolbars_Dock_Area_Left"
        Me._UltraTabPageControl1_Toolbars_Dock_Area_Left.Size = New System.Drawing.Size(0, 575)
        Me._UltraTabPageControl1_Toolbars_Dock_Area_Left.ToolbarsManager = Me.UltraToolbarsManager1
        '
        'UltraToolbarsManager1
        '
        Me.UltraToolbarsManager1.DesignerFlags = 1
        Me.UltraToolbarsManager1.DockWithinContainer = Me.UltraTabPageControl1
        Me.UltraToolbarsManager1.LockToolbars = True
        Me.UltraToolbarsManager1.MdiMergeable = False
        Me.UltraToolbarsManager1.MenuAnimationStyle = Infragistics.Win.UltraWinToolbars.MenuAnimationStyle.Slide
        Me.UltraToolbarsManager1.MenuSettings.ToolDisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText
        Me.UltraToolbarsManager1.MenuSettings.UseLargeImages = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraToolbarsManager1.RightAlignedMenus = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraToolbarsManager1.RuntimeCustomizationOptions = Infragistics.Win.UltraWinToolbars.RuntimeCustomizationOptions.None
        Me.UltraToolbarsManager1.ShowFullMenusDelay = 500
        Me.UltraToolbarsManager1.ShowQuickCustomizeButton = False
        Me.UltraToolbarsManager1.Style = Infragistics.Win.UltraWinToolbars.ToolbarStyle.Office2007
        UltraToolbar1.DockedColumn = 0
        UltraToolbar1.DockedRow = 0
        UltraToolbar1.NonInheritedTools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool1, ButtonTool2, ButtonTool3, ButtonTool4, ButtonTool5, ButtonTool6, ButtonTool9, ButtonTool11})
        UltraToolbar1.Settings.AllowCustomize = Infragistics.Win.DefaultableBoolean.[False]
        UltraToolbar1.Settings.AllowDockBottom = Infragistics.Win.DefaultableBoolean.[False]
        UltraToolbar1.Settings.AllowDockLeft = Infragistics.Win.DefaultableBoolean.[False]
        UltraToolbar1.Settings.AllowDockRight = Infragistics.Win.DefaultableBoolean.[False]
        UltraToolbar1.Settings.AllowDockTop = Infragistics.Win.DefaultableBoolean.[True]
        UltraToolbar1.Settings.AllowFloating = Infragistics.Win.DefaultableBoolean.[False]
        UltraToolbar1.Settings.AllowHiding = Infragistics.Win.DefaultableBoolean.[False]
        UltraToolbar1.Settings.ToolDisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText
        UltraToolbar1.Settings.ToolOrientation = Infragistics.Win.UltraWinToolbars.ToolOrientation.Horizontal
        UltraToolbar1.Settings.UseLargeImages = Infragistics.Win.DefaultableBoolean.[False]
        UltraToolbar1.ShowInToolbarList = False
        UltraToolbar1.Text = "ViewToolBar"
        UltraToolbar3.DockedColumn = 0
        UltraToolbar3.DockedRow = 1
        UltraToolbar3.FloatingLocation = New System.Drawing.Point(2256, 426)
        UltraToolbar3.FloatingSize = New System.Drawing.Size(149, 22)
        UltraToolbar3.NonInheritedTools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool27, ButtonTool7, ButtonTool12, ButtonTool13})
        UltraToolbar3.Settings.AllowCustomize = Infragistics.Win.DefaultableBoolean.[False]
        UltraToolbar3.Settings.AllowDockBottom = Infragistics.Win.DefaultableBoolean.[False]
        UltraToolbar3.Settings.AllowDockLeft = Infragistics.Win.DefaultableBoolean.[False]
        UltraToolbar3.Settings.AllowDockRight = Infragistics.Win.DefaultableBoolean.[False]
        UltraToolbar3.Settings.AllowDockTop = Infragistics.Win.DefaultableBoolean.[True]
        UltraToolbar3.Settings.AllowFloating = Infragistics.Win.DefaultableBoolean.[False]
        UltraToolbar3.Settings.AllowHiding = Infragistics.Win.DefaultableBoolean.[False]
        UltraToolbar3.Settings.GrabHandleStyle = Infragistics.Win.UltraWinToolbars.GrabHandleStyle.Solid
        UltraToolbar3.Settings.ToolDisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageOnlyOnToolbars
        UltraToolbar3.Settings.UseLargeImages = Infragistics.Win.DefaultableBoolean.[False]
        UltraToolbar3.ShowInToolbarList = False
        UltraToolbar3.Text = "UltraToolbar2"
        Me.UltraToolbarsManager1.Toolbars.AddRange(New Infragistics.Win.UltraWinToolbars.UltraToolbar() {UltraToolbar1, UltraToolbar3})
        Me.UltraToolbarsManager1.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraToolbarsManager1.ToolbarSettings.AllowDockBottom = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraToolbarsManager1.ToolbarSettings.AllowFloating = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraToolbarsManager1.ToolbarSettings.AllowHiding = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraToolbarsManager1.ToolbarSettings.CaptionPlacement = Infragistics.Win.TextPlacement.BelowImage
        Me.UltraToolbarsManager1.ToolbarSettings.FillEntireRow = Infragistics.Win.DefaultableBoolean.[True]
        Appearance5.Image = Global.My.Resources.Resources.AssessmentReport161
        ButtonTool29.SharedProps.AppearancesSmall.Appearance = Appearance5
        ButtonTool29.SharedProps.Caption = "View Queue (View All)"
        ButtonTool29.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageOnlyOnToolbars
        Appearance6.Image = Global.My.Resources.Resources.history
        ButtonTool31.SharedProps.AppearancesSmall.Appearance = Appearance6
        ButtonTool31.SharedProps.Caption = "View Active"
        ButtonTool31.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageOnlyOnToolbars
        Appearance7.Image = Global.My.Resources.Resources.exportlisticon
        ButtonTool33.SharedProps.AppearancesSmall.Appearance = Appearance7
        ButtonTool33.SharedProps.Caption = "View Completed"
        ButtonTool33.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageOnlyOnToolbars
        Appearance11.Image = Global.My.Resources.Resources._error
        ButtonTool34.SharedProps.AppearancesSmall.Appearance = Appearance11
        ButtonTool34.SharedProps.Caption = "View Failed"
        ButtonTool34.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageOnlyOnToolbars
        Appearance12.Image = Global.My.Resources.Resources.information_store_16
        ButtonTool35.SharedProps.AppearancesSmall.Appearance = Appearance12
        ButtonTool35.SharedProps.Caption = "View Provisioned"
        ButtonTool35.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageOnlyOnToolbars
        Appearance13.Image = Global.My.Resources.Resources.mailboxIcon
        ButtonTool36.SharedProps.AppearancesSmall.Appearance = Appearance13
        ButtonTool36.SharedProps.Caption = "View Pending"
        ButtonTool36.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageOnlyOnToolbars
        TextBoxTool1.SharedProps.Caption = "TextBoxTool1"
        Appearance10.Image = Global.My.Resources.Resources.StageOneComplete
        ButtonTool37.SharedProps.AppearancesSmall.Appearance = Appearance10
        ButtonTool37.SharedProps.Caption = "View Backfill Ready"
        ButtonTool37.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageOnlyOnToolbars
        Appearance14.Image = Global.My.Resources.Resources.window_time
        ButtonTool38.SharedProps.AppearancesSmall.Appearance = Appearance14
        ButtonTool38.SharedProps.Caption = "&Pause Migration"
        ButtonTool38.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageOnlyOnToolbars
        ButtonTool38.SharedProps.ToolTipText = "Pause / Resume migration"
        Appearance15.Image = Global.My.Resources.Resources.window_environment
        ButtonTool39.SharedProps.AppearancesSmall.Appearance = Appearance15
        ButtonTool39.SharedProps.Caption = "&Refresh All Views"
        ButtonTool39.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageOnlyOnToolbars
        ButtonTool39.SharedProps.ShowInCustomizer = False
        ButtonTool39.SharedProps.ToolTipText = "Refresh all views"
        Appearance16.Image = Global.My.Resources.Resources.up16
        ButtonTool40.SharedProps.AppearancesSmall.Appearance = Appearance16
        ButtonTool40.SharedProps.Caption = "Increase concurrency by 1"
        ButtonTool40.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageOnlyOnToolbars
        ButtonTool40.SharedProps.ToolTipText = "This option will increase the maximum number of mailboxes migrating simultaneously" & _
    " by 1"
        Appearance17.Image = Global.My.Resources.Resources.down16
        ButtonTool41.SharedProps.AppearancesSmall.Appearance = Appearance17
        ButtonTool41.SharedProps.Caption = "Decrease concurrency by 1"
        ButtonTool41.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageOnlyOnToolbars
        ButtonTool41.SharedProps.ToolTipText = "This option will decrease the maximum number of mailboxes migrating simultaneously" & _
    " by 1 (note this does not take effect immediately)"
        Appearance18.Image = Global.My.Resources.Resources.cancel
        ButtonTool42.SharedProps.AppearancesSmall.Appearance = Appearance18
        ButtonTool42.SharedProps.Caption = "View Removed"
        ButtonTool42.SharedProps.CustomizerCaption = "View objects removed from migration"
        ButtonTool42.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageOnlyOnToolbars
        Me.UltraToolbarsManager1.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool29, ButtonTool31, ButtonTool33, ButtonTool34, ButtonTool35, ButtonTool36, TextBoxTool1, ButtonTool37, ButtonTool38, ButtonTool39, ButtonTool40, ButtonTool41, ButtonTool42})
        Me.UltraToolbarsManager1.TransitionAreas = Infragistics.Win.UltraWinToolbars.ToolbarTransitionAreas.None
        Me.UltraToolbarsManager1.UseFlatMode = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraToolbarsManager1.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        '_UltraTabPageControl1_Toolbars_Dock_Area_Right
        '
        Me._UltraTabPageControl1_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._UltraTabPageControl1_Toolbars_Dock_Area_Right.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._UltraTabPageControl1_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right
        Me._UltraTabPageControl1_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText
        Me._UltraTabPageControl1_Toolbars_Dock_Area_Right.Location = New System.Drawing.Point(567, 90)
        Me._UltraTabPageControl1_Toolbars_Dock_Area_Right.Name = "_UltraTabPageControl1_Toolbars_Dock_Area_Right"
        Me._UltraTabPageControl1_Toolbars_Dock_Area_Right.Size = New System.Drawing.Size(0, 575)
        Me._UltraTabPageControl1_Toolbars_Dock_Area_Right.ToolbarsManager = Me.UltraToolbarsManager1
        '
        '_UltraTabPageControl1_Toolbars_Dock_Area_Top
        '
        Me._UltraTabPageControl1_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._UltraTabPageControl1_Toolbars_Dock_Area_Top.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._UltraTabPageControl1_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top
        Me._UltraTabPageControl1_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText
        Me._UltraTabPageControl1_Toolbars_Dock_Area_Top.Location = New System.Drawing.Point(0, 0)
        Me._UltraTabPageControl1_Toolbars_Dock_Area_Top.Name = "_UltraTabPageControl1_Toolbars_Dock_Area_Top"
        Me._UltraTabPageControl1_Toolbars_Dock_Area_Top.Size = New System.Drawing.Size(567, 90)
        Me._UltraTabPageControl1_Toolbars_Dock_Area_Top.ToolbarsManager = Me.UltraToolbarsManager1
        '
        '_UltraTabPageControl1_Toolbars_Dock_Area_Bottom
        '
        Me._UltraTabPageControl1_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._UltraTabPageControl1_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._UltraTabPageControl1_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom
        Me._UltraTabPageControl1_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText
        Me._UltraTabPageControl1_Toolbars_Dock_Area_Bottom.Location = New System.Drawing.Point(0, 665)
        Me._UltraTabPageControl1_Toolbars_Dock_Area_Bottom.Name = "_UltraTabPageControl1_Toolbars_Dock_Area_Bottom"
        Me._UltraTabPageControl1_Toolbars_Dock_Area_Bottom.Size = New System.Drawing.Size(567, 0)
        Me._UltraTabPageControl1_Toolbars_Dock_Area_Bottom.ToolbarsManager = Me.UltraToolbarsManager1
        '
        'ContextMenuStrip_working
        '
        Me.ContextMenuStrip_working.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.ContextMenuStrip_working.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ShowDetailStatusToolStripMenuItem, Me.TSViewLog, Me.ToolStripSeparator3, Me.CancelMigrationToolStripMenuItem, Me.ToolStripSeparator4, Me.TSRestartFailed, Me.TSRemoveFromMigrationToolStripMenuItem, Me.RestoreRemovedToolStripMenuItem, Me.ToolStripSeparator2, Me.BeginsecondStagePassToolStripMenuItem, Me.RestartcompletedMailboxToolStripMenuItem})
        Me.ContextMenuStrip_working.Name = "ContextMenuStrip_working"
        Me.ContextMenuStrip_working.Size = New System.Drawing.Size(249, 198)
        '
        'ShowDetailStatusToolStripMenuItem
        '
        Me.ShowDetailStatusToolStripMenuItem.Image = Global.My.Resources.Resources.window_time
        Me.ShowDetailStatusToolStripMenuItem.Name = "ShowDetailStatusToolStripMenuItem"
        Me.ShowDetailStatusToolStripMenuItem.Size = New System.Drawing.Size(248, 22)
        Me.ShowDetailStatusToolStripMenuItem.Text = "Show active mailbox detail status"
        '
        'TSViewLog
        '
        Me.TSViewLog.Image = Global.My.Resources.Resources.window_view
        Me.TSViewLog.Name = "TSViewLog"
        Me.TSViewLog.Size = New System.Drawing.Size(248, 22)
        Me.TSViewLog.Text = "View mailbox migration log"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(245, 6)
        '
        'CancelMigrationToolStripMenuItem
        '
        Me.CancelMigrationToolStripMenuItem.Image = Global.My.Resources.Resources.window_delete
        Me.CancelMigrationToolStripMenuItem.Name = "CancelMigrationToolStripMenuItem"
        Me.CancelMigrationToolStripMenuItem.Size = New System.Drawing.Size(248, 22)
        Me.CancelMigrationToolStripMenuItem.Text = "Cancel Migration"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(245, 6)
        '
        'TSRestartFailed
        '
        Me.TSRestartFailed.Image = Global.My.Resources.Resources.exportlisticon
        Me.TSRestartFailed.Name = "TSRestartFailed"
        Me.TSRestartFailed.Size = New System.Drawing.Size(248, 22)
        Me.TSRestartFailed.Text = "Restart failed mailbox"
        '
        'TSRemoveFromMigrationToolStripMenuItem
        '
        Me.TSRemoveFromMigrationToolStripMenuItem.Image = Global.My.Resources.Resources._error
        Me.TSRemoveFromMigrationToolStripMenuItem.Name = "TSRemoveFromMigrationToolStripMenuItem"
        Me.TSRemoveFromMigrationToolStripMenuItem.Size = New System.Drawing.Size(248, 22)
        Me.TSRemoveFromMigrationToolStripMenuItem.Text = "Remove from migration"
        '
        'RestoreRemovedToolStripMenuItem
        '
        Me.RestoreRemovedToolStripMenuItem.Enabled = False
        Me.RestoreRemovedToolStripMenuItem.Image = Global.My.Resources.Resources.cancel
        Me.RestoreRemovedToolStripMenuItem.Name = "RestoreRemovedToolStripMenuItem"
        Me.RestoreRemovedToolStripMenuItem.Size = New System.Drawing.Size(248, 22)
        Me.RestoreRemovedToolStripMenuItem.Text = "Restore Removed"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(245, 6)
        '
        'BeginsecondStagePassToolStripMenuItem
        '
        Me.BeginsecondStagePassToolStripMenuItem.Image = Global.My.Resources.Resources.db_comit
        Me.BeginsecondStagePassToolStripMenuItem.Name = "BeginsecondStagePassToolStripMenuItem"
        Me.BeginsecondStagePassToolStripMenuItem.Size = New System.Drawing.Size(248, 22)
        Me.BeginsecondStagePassToolStripMenuItem.Text = "Begin backfill pass"
        '
        'RestartcompletedMailboxToolStripMenuItem
        '
        Me.RestartcompletedMailboxToolStripMenuItem.Image = Global.My.Resources.Resources.exportlisticon
        Me.RestartcompletedMailboxToolStripMenuItem.Name = "RestartcompletedMailboxToolStripMenuItem"
        Me.RestartcompletedMailboxToolStripMenuItem.Size = New System.Drawing.Size(248, 22)
        Me.RestartcompletedMailboxToolStripMenuItem.Text = "Restart &completed mailbox"
        '
        'DispatchTimer
        '
        Me.DispatchTimer.Interval = 1500
        '
        'FolderBrowserDialog1
        '
        Me.FolderBrowserDialog1.RootFolder = System.Environment.SpecialFolder.MyComputer
        '
        'keystatsPanel
        '
        Me.keystatsPanel.Controls.Add(Me.StatsChart)
        Me.keystatsPanel.Controls.Add(Me.MessagePerSec)
        Me.keystatsPanel.Controls.Add(Me.kbitspersec)
        Me.keystatsPanel.Controls.Add(Me.KeyStatsHeader)
        Me.keystatsPanel.Controls.Add(Me.stats_MsgMig)
        Me.keystatsPanel.Controls.Add(Me.Stats_GBPerHr)
        Me.keystatsPanel.Controls.Add(Me.stats_MBMig)
        Me.keystatsPanel.Controls.Add(Me.memorypercentTotal)
        Me.keystatsPanel.Controls.Add(Me.MemCommitChr)
        Me.keystatsPanel.Controls.Add(Me.ScriptPickerControl)
        Me.keystatsPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.keystatsPanel.Location = New System.Drawing.Point(571, 24)
        Me.keystatsPanel.Name = "keystatsPanel"
        Me.keystatsPanel.Padding = New System.Windows.Forms.Padding(1, 0, 0, 2)
        Me.keystatsPanel.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2007Blue
        Me.keystatsPanel.Size = New System.Drawing.Size(437, 683)
        Me.keystatsPanel.StateCommon.Color1 = System.Drawing.Color.FromArgb(CType(CType(198, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.keystatsPanel.StateDisabled.Color1 = System.Drawing.Color.FromArgb(CType(CType(198, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.keystatsPanel.StateNormal.Color1 = System.Drawing.Color.FromArgb(CType(CType(198, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.keystatsPanel.TabIndex = 3
        '
        'StatsChart
        '
        Me.StatsChart.AcceptsFocus = False
        Me.StatsChart.Axis.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(220, Byte), Integer))
        PaintElement1.ElementType = Infragistics.UltraChart.Shared.Styles.PaintElementType.None
        PaintElement1.Fill = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.StatsChart.Axis.PE = PaintElement1
        Me.StatsChart.Axis.X.Labels.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.StatsChart.Axis.X.Labels.FontColor = System.Drawing.Color.DimGray
        Me.StatsChart.Axis.X.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.StatsChart.Axis.X.Labels.ItemFormatString = "<ITEM_LABEL>"
        Me.StatsChart.Axis.X.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.StatsChart.Axis.X.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal
        Me.StatsChart.Axis.X.Labels.SeriesLabels.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.StatsChart.Axis.X.Labels.SeriesLabels.FontColor = System.Drawing.Color.DimGray
        Me.StatsChart.Axis.X.Labels.SeriesLabels.FormatString = ""
        Me.StatsChart.Axis.X.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.StatsChart.Axis.X.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.StatsChart.Axis.X.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal
        Me.StatsChart.Axis.X.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.StatsChart.Axis.X.Labels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.StatsChart.Axis.X.LineThickness = 1
        Me.StatsChart.Axis.X.MajorGridLines.AlphaLevel = CType(255, Byte)
        Me.StatsChart.Axis.X.MajorGridLines.Color = System.Drawing.Color.Gainsboro
        Me.StatsChart.Axis.X.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.StatsChart.Axis.X.MajorGridLines.Visible = True
        Me.StatsChart.Axis.X.MinorGridLines.AlphaLevel = CType(255, Byte)
        Me.StatsChart.Axis.X.MinorGridLines.Color = System.Drawing.Color.LightGray
        Me.StatsChart.Axis.X.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.StatsChart.Axis.X.MinorGridLines.Visible = False
        Me.StatsChart.Axis.X.TickmarkInterval = 10.0R
        Me.StatsChart.Axis.X.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart
        Me.StatsChart.Axis.X.Visible = True
        Me.StatsChart.Axis.X2.Labels.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.StatsChart.Axis.X2.Labels.FontColor = System.Drawing.Color.Gray
        Me.StatsChart.Axis.X2.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.StatsChart.Axis.X2.Labels.ItemFormatString = ""
        Me.StatsChart.Axis.X2.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.StatsChart.Axis.X2.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal
        Me.StatsChart.Axis.X2.Labels.SeriesLabels.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.StatsChart.Axis.X2.Labels.SeriesLabels.FontColor = System.Drawing.Color.Gray
        Me.StatsChart.Axis.X2.Labels.SeriesLabels.FormatString = ""
        Me.StatsChart.Axis.X2.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.StatsChart.Axis.X2.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.StatsChart.Axis.X2.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal
        Me.StatsChart.Axis.X2.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.StatsChart.Axis.X2.Labels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.StatsChart.Axis.X2.Labels.Visible = False
        Me.StatsChart.Axis.X2.LineThickness = 1
        Me.StatsChart.Axis.X2.MajorGridLines.AlphaLevel = CType(255, Byte)
        Me.StatsChart.Axis.X2.MajorGridLines.Color = System.Drawing.Color.Gainsboro
        Me.StatsChart.Axis.X2.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.StatsChart.Axis.X2.MajorGridLines.Visible = True
        Me.StatsChart.Axis.X2.MinorGridLines.AlphaLevel = CType(255, Byte)
        Me.StatsChart.Axis.X2.MinorGridLines.Color = System.Drawing.Color.LightGray
        Me.StatsChart.Axis.X2.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.StatsChart.Axis.X2.MinorGridLines.Visible = False
        Me.StatsChart.Axis.X2.TickmarkInterval = 10.0R
        Me.StatsChart.Axis.X2.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart
        Me.StatsChart.Axis.X2.Visible = False
        Me.StatsChart.Axis.Y.Labels.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.StatsChart.Axis.Y.Labels.FontColor = System.Drawing.Color.DimGray
        Me.StatsChart.Axis.Y.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.StatsChart.Axis.Y.Labels.ItemFormatString = "<DATA_VALUE:00.##>"
        Me.StatsChart.Axis.Y.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.StatsChart.Axis.Y.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal
        Me.StatsChart.Axis.Y.Labels.SeriesLabels.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.StatsChart.Axis.Y.Labels.SeriesLabels.FontColor = System.Drawing.Color.DimGray
        Me.StatsChart.Axis.Y.Labels.SeriesLabels.FormatString = ""
        Me.StatsChart.Axis.Y.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.StatsChart.Axis.Y.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.StatsChart.Axis.Y.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal
        Me.StatsChart.Axis.Y.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.StatsChart.Axis.Y.Labels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.StatsChart.Axis.Y.LineThickness = 1
        Me.StatsChart.Axis.Y.MajorGridLines.AlphaLevel = CType(255, Byte)
        Me.StatsChart.Axis.Y.MajorGridLines.Color = System.Drawing.Color.Gainsboro
        Me.StatsChart.Axis.Y.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.StatsChart.Axis.Y.MajorGridLines.Visible = True
        Me.StatsChart.Axis.Y.MinorGridLines.AlphaLevel = CType(255, Byte)
        Me.StatsChart.Axis.Y.MinorGridLines.Color = System.Drawing.Color.LightGray
        Me.StatsChart.Axis.Y.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.StatsChart.Axis.Y.MinorGridLines.Visible = False
        Me.StatsChart.Axis.Y.RangeMin = -1.0R
        Me.StatsChart.Axis.Y.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart
        Me.StatsChart.Axis.Y.Visible = True
        Me.StatsChart.Axis.Y2.Labels.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.StatsChart.Axis.Y2.Labels.FontColor = System.Drawing.Color.Gray
        Me.StatsChart.Axis.Y2.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.StatsChart.Axis.Y2.Labels.ItemFormatString = ""
        Me.StatsChart.Axis.Y2.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.StatsChart.Axis.Y2.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal
        Me.StatsChart.Axis.Y2.Labels.SeriesLabels.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.StatsChart.Axis.Y2.Labels.SeriesLabels.FontColor = System.Drawing.Color.Gray
        Me.StatsChart.Axis.Y2.Labels.SeriesLabels.FormatString = ""
        Me.StatsChart.Axis.Y2.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.StatsChart.Axis.Y2.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.StatsChart.Axis.Y2.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal
        Me.StatsChart.Axis.Y2.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.StatsChart.Axis.Y2.Labels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.StatsChart.Axis.Y2.Labels.Visible = False
        Me.StatsChart.Axis.Y2.LineThickness = 1
        Me.StatsChart.Axis.Y2.MajorGridLines.AlphaLevel = CType(255, Byte)
        Me.StatsChart.Axis.Y2.MajorGridLines.Color = System.Drawing.Color.Gainsboro
        Me.StatsChart.Axis.Y2.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.StatsChart.Axis.Y2.MajorGridLines.Visible = True
        Me.StatsChart.Axis.Y2.MinorGridLines.AlphaLevel = CType(255, Byte)
        Me.StatsChart.Axis.Y2.MinorGridLines.Color = System.Drawing.Color.LightGray
        Me.StatsChart.Axis.Y2.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.StatsChart.Axis.Y2.MinorGridLines.Visible = False
        Me.StatsChart.Axis.Y2.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart
        Me.StatsChart.Axis.Y2.Visible = False
        Me.StatsChart.Axis.Z.Labels.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.StatsChart.Axis.Z.Labels.FontColor = System.Drawing.Color.DimGray
        Me.StatsChart.Axis.Z.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.StatsChart.Axis.Z.Labels.ItemFormatString = ""
        Me.StatsChart.Axis.Z.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.StatsChart.Axis.Z.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal
        Me.StatsChart.Axis.Z.Labels.SeriesLabels.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.StatsChart.Axis.Z.Labels.SeriesLabels.FontColor = System.Drawing.Color.DimGray
        Me.StatsChart.Axis.Z.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.StatsChart.Axis.Z.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.StatsChart.Axis.Z.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal
        Me.StatsChart.Axis.Z.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.StatsChart.Axis.Z.Labels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.StatsChart.Axis.Z.Labels.Visible = False
        Me.StatsChart.Axis.Z.LineThickness = 1
        Me.StatsChart.Axis.Z.MajorGridLines.AlphaLevel = CType(255, Byte)
        Me.StatsChart.Axis.Z.MajorGridLines.Color = System.Drawing.Color.Gainsboro
        Me.StatsChart.Axis.Z.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.StatsChart.Axis.Z.MajorGridLines.Visible = True
        Me.StatsChart.Axis.Z.MinorGridLines.AlphaLevel = CType(255, Byte)
        Me.StatsChart.Axis.Z.MinorGridLines.Color = System.Drawing.Color.LightGray
        Me.StatsChart.Axis.Z.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.StatsChart.Axis.Z.MinorGridLines.Visible = False
        Me.StatsChart.Axis.Z.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart
        Me.StatsChart.Axis.Z.Visible = False
        Me.StatsChart.Axis.Z2.Labels.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.StatsChart.Axis.Z2.Labels.FontColor = System.Drawing.Color.Gray
        Me.StatsChart.Axis.Z2.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.StatsChart.Axis.Z2.Labels.ItemFormatString = ""
        Me.StatsChart.Axis.Z2.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.StatsChart.Axis.Z2.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal
        Me.StatsChart.Axis.Z2.Labels.SeriesLabels.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.StatsChart.Axis.Z2.Labels.SeriesLabels.FontColor = System.Drawing.Color.Gray
        Me.StatsChart.Axis.Z2.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.StatsChart.Axis.Z2.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.StatsChart.Axis.Z2.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal
        Me.StatsChart.Axis.Z2.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.StatsChart.Axis.Z2.Labels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.StatsChart.Axis.Z2.Labels.Visible = False
        Me.StatsChart.Axis.Z2.LineThickness = 1
        Me.StatsChart.Axis.Z2.MajorGridLines.AlphaLevel = CType(255, Byte)
        Me.StatsChart.Axis.Z2.MajorGridLines.Color = System.Drawing.Color.Gainsboro
        Me.StatsChart.Axis.Z2.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.StatsChart.Axis.Z2.MajorGridLines.Visible = True
        Me.StatsChart.Axis.Z2.MinorGridLines.AlphaLevel = CType(255, Byte)
        Me.StatsChart.Axis.Z2.MinorGridLines.Color = System.Drawing.Color.LightGray
        Me.StatsChart.Axis.Z2.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.StatsChart.Axis.Z2.MinorGridLines.Visible = False
        Me.StatsChart.Axis.Z2.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart
        Me.StatsChart.Axis.Z2.Visible = False
        Me.StatsChart.BackColor = System.Drawing.Color.FromArgb(CType(CType(198, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.StatsChart.Border.Color = System.Drawing.Color.FromArgb(CType(CType(198, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.StatsChart.Border.Thickness = 0
        Me.StatsChart.ChartType = Infragistics.UltraChart.Shared.Styles.ChartType.ColumnChart
        Me.StatsChart.ColorModel.AlphaLevel = CType(150, Byte)
        Me.StatsChart.ColorModel.ModelStyle = Infragistics.UltraChart.Shared.Styles.ColorModels.CustomLinear
        Me.StatsChart.Data.UseRowLabelsColumn = True
        Me.StatsChart.Data.ZeroAligned = True
        Me.StatsChart.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StatsChart.Effects.Effects.Add(GradientEffect1)
        Me.StatsChart.EmptyChartText = ""
        Me.StatsChart.Legend.Location = Infragistics.UltraChart.Shared.Styles.LegendLocation.Bottom
        Me.StatsChart.Location = New System.Drawing.Point(1, 89)
        Me.StatsChart.Name = "StatsChart"
        PieChartAppearance1.BreakAllSlices = True
        PieChartAppearance1.BreakDistancePercentage = 2
        PieChartAppearance1.Labels.FormatString = "<ITEM_LABEL> - <DATA_VALUE:00>"
        PieChartAppearance1.Labels.LeaderLinesVisible = False
        PieChartAppearance1.OthersCategoryPercent = 0.0R
        PieChartAppearance1.PieThickness = 10
        PieChartAppearance1.RadiusFactor = 100
        PieChartAppearance1.StartAngle = 120
        Me.StatsChart.PieChart = PieChartAppearance1
        Me.StatsChart.Size = New System.Drawing.Size(436, 272)
        Me.StatsChart.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality
        Me.StatsChart.TabIndex = 15
        Me.StatsChart.TitleBottom.Text = "Calculating......."
        Me.StatsChart.TitleBottom.WrapText = True
        Me.StatsChart.Tooltips.HighlightFillColor = System.Drawing.Color.Transparent
        Me.StatsChart.Tooltips.HighlightOutlineColor = System.Drawing.Color.Transparent
        View3DAppearance1.Perspective = 80.0!
        View3DAppearance1.Scale = 100.0!
        View3DAppearance1.XRotation = 200.0!
        Me.StatsChart.Transform3D = View3DAppearance1
        '
        'MessagePerSec
        '
        Me.MessagePerSec.BackColor = System.Drawing.Color.FromArgb(CType(CType(198, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.MessagePerSec.ChartName = " Messages Per/Sec"
        Me.MessagePerSec.ChartType = Infragistics.UltraChart.Shared.Styles.ChartType.LineChart
        Me.MessagePerSec.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.MessagePerSec.Location = New System.Drawing.Point(1, 361)
        Me.MessagePerSec.Name = "MessagePerSec"
        Me.MessagePerSec.PerfCounterInterval = 100
        Me.MessagePerSec.SetPoint = 0UL
        Me.MessagePerSec.ShowToolBar = False
        Me.MessagePerSec.Size = New System.Drawing.Size(436, 110)
        Me.MessagePerSec.TabIndex = 26
        Me.MessagePerSec.TotalPointsToDisplay = 20
        '
        'kbitspersec
        '
        Me.kbitspersec.ChartName = " kBits Per/Sec"
        Me.kbitspersec.ChartType = Infragistics.UltraChart.Shared.Styles.ChartType.LineChart
        Me.kbitspersec.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.kbitspersec.Location = New System.Drawing.Point(1, 471)
        Me.kbitspersec.Name = "kbitspersec"
        Me.kbitspersec.PerfCounterInterval = 100
        Me.kbitspersec.SetPoint = 0UL
        Me.kbitspersec.ShowToolBar = False
        Me.kbitspersec.Size = New System.Drawing.Size(436, 110)
        Me.kbitspersec.TabIndex = 28
        Me.kbitspersec.TotalPointsToDisplay = 20
        '
        'KeyStatsHeader
        '
        Me.KeyStatsHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.KeyStatsHeader.HeaderStyle = ComponentFactory.Krypton.Toolkit.HeaderStyle.Custom1
        Me.KeyStatsHeader.Location = New System.Drawing.Point(1, 58)
        Me.KeyStatsHeader.Name = "KeyStatsHeader"
        Me.KeyStatsHeader.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2007Blue
        Me.KeyStatsHeader.Size = New System.Drawing.Size(436, 31)
        Me.KeyStatsHeader.TabIndex = 4
        Me.KeyStatsHeader.Values.Description = ""
        Me.KeyStatsHeader.Values.Heading = "Key Statistics"
        Me.KeyStatsHeader.Values.Image = Nothing
        '
        'stats_MsgMig
        '
        Me.stats_MsgMig.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.stats_MsgMig.HeaderStyle = ComponentFactory.Krypton.Toolkit.HeaderStyle.Secondary
        Me.stats_MsgMig.Location = New System.Drawing.Point(1, 581)
        Me.stats_MsgMig.Name = "stats_MsgMig"
        Me.stats_MsgMig.Size = New System.Drawing.Size(436, 20)
        Me.stats_MsgMig.TabIndex = 19
        Me.stats_MsgMig.Values.Description = "0"
        Me.stats_MsgMig.Values.Heading = " Total messages migrated"
        Me.stats_MsgMig.Values.Image = Global.My.Resources.Resources.all_reports_16
        '
        'Stats_GBPerHr
        '
        Me.Stats_GBPerHr.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Stats_GBPerHr.HeaderStyle = ComponentFactory.Krypton.Toolkit.HeaderStyle.Secondary
        Me.Stats_GBPerHr.Location = New System.Drawing.Point(1, 601)
        Me.Stats_GBPerHr.Name = "Stats_GBPerHr"
        Me.Stats_GBPerHr.Size = New System.Drawing.Size(436, 20)
        Me.Stats_GBPerHr.TabIndex = 22
        Me.Stats_GBPerHr.Values.Description = "0"
        Me.Stats_GBPerHr.Values.Heading = "Total messages skipped (due to backfill / already migrated)"
        Me.Stats_GBPerHr.Values.Image = Global.My.Resources.Resources.all_reports_16
        '
        'stats_MBMig
        '
        Me.stats_MBMig.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.stats_MBMig.HeaderStyle = ComponentFactory.Krypton.Toolkit.HeaderStyle.Secondary
        Me.stats_MBMig.Location = New System.Drawing.Point(1, 621)
        Me.stats_MBMig.Name = "stats_MBMig"
        Me.stats_MBMig.Size = New System.Drawing.Size(436, 20)
        Me.stats_MBMig.TabIndex = 18
        Me.stats_MBMig.Values.Description = "0"
        Me.stats_MBMig.Values.Heading = " Total MB migrated"
        Me.stats_MBMig.Values.Image = Global.My.Resources.Resources.all_reports_16
        '
        'memorypercentTotal
        '
        Me.memorypercentTotal.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.memorypercentTotal.HeaderStyle = ComponentFactory.Krypton.Toolkit.HeaderStyle.Secondary
        Me.memorypercentTotal.Location = New System.Drawing.Point(1, 641)
        Me.memorypercentTotal.Name = "memorypercentTotal"
        Me.memorypercentTotal.Size = New System.Drawing.Size(436, 20)
        Me.memorypercentTotal.TabIndex = 30
        Me.ToolTip1.SetToolTip(Me.memorypercentTotal, "Shows total physical memory is use and total being used by Ellerix processes")
        Me.memorypercentTotal.Values.Description = "0% / 0%"
        Me.memorypercentTotal.Values.Heading = "Memory: (Ellerix In Use % / Total In Use %)"
        Me.memorypercentTotal.Values.Image = Global.My.Resources.Resources.all_reports_16
        '
        'MemCommitChr
        '
        Me.MemCommitChr.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.MemCommitChr.HeaderStyle = ComponentFactory.Krypton.Toolkit.HeaderStyle.Secondary
        Me.MemCommitChr.Location = New System.Drawing.Point(1, 661)
        Me.MemCommitChr.Name = "MemCommitChr"
        Me.MemCommitChr.Size = New System.Drawing.Size(436, 20)
        Me.MemCommitChr.StateNormal.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.MemCommitChr.TabIndex = 31
        Me.ToolTip1.SetToolTip(Me.MemCommitChr, resources.GetString("MemCommitChr.ToolTip"))
        Me.MemCommitChr.Values.Description = "0%"
        Me.MemCommitChr.Values.Heading = "Memory: (Commit Charge In Use %)"
        Me.MemCommitChr.Values.Image = Global.My.Resources.Resources.all_reports_16
        '
        'ScriptPickerControl
        '
        Me.ScriptPickerControl.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ScriptPickerControl.BackColor = System.Drawing.Color.White
        ScriptVariable1.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.All
        ScriptVariable1.Description = "This variable will contain the batch name which is also seen in the titlebar of t" & _
    "he batch console after it starts."
        ScriptVariable1.Name = "batchID"
        ScriptVariable1.Value = Nothing
        ScriptVariable1.VariableType = "System.String"
        ScriptVariable2.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.All
        ScriptVariable2.Description = "This variable will contain the full filesystem path to the current batch folder."
        ScriptVariable2.Name = "batchPath"
        ScriptVariable2.Value = Nothing
        ScriptVariable2.VariableType = "System.String"
        ScriptVariable3.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.All
        ScriptVariable3.Description = "This variable will be the count of the mailboxes that have been selected for migr" & _
    "ation in this batch."
        ScriptVariable3.Name = "countMailboxes"
        ScriptVariable3.Value = Nothing
        ScriptVariable3.VariableType = "System.Int32"
        ScriptVariable4.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.All
        ScriptVariable4.Description = "This variable is read by the batch console upon the scripts return.  If this valu" & _
    "e is TRUE, the batch will be paused and no mailboxes will be started.  The defaul" & _
    "t value of this variable is FALSE"
        ScriptVariable4.Name = "cancelStart"
        ScriptVariable4.Value = Nothing
        ScriptVariable4.VariableType = "System.Boolean"
        ScriptEvent1.AppVariables.Add(ScriptVariable1)
        ScriptEvent1.AppVariables.Add(ScriptVariable2)
        ScriptEvent1.AppVariables.Add(ScriptVariable3)
        ScriptEvent1.AppVariables.Add(ScriptVariable4)
        ScriptEvent1.EventDescription = resources.GetString("ScriptEvent1.EventDescription")
        ScriptEvent1.EventEnabled = Nothing
        ScriptEvent1.EventID = "PreBatchStart"
        ScriptEvent1.EventName = "Before Batch Start"
        ScriptEvent1.EventScript = Nothing
        ScriptEvent1.EventTrigger = PowershellScriptExcecutor.EventTriggerType.ProcessWithManualStart
        ScriptEvent1.MinimumScriptLevel = PowershellScriptExcecutor.ScriptingLevels.All
        ScriptVariable5.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.All
        ScriptVariable5.Description = resources.GetString("ScriptVariable5.Description")
        ScriptVariable5.Name = "srcMbxInfo"
        ScriptVariable5.Value = Nothing
        ScriptVariable5.VariableType = "System.Collections.Hashtable"
        ScriptVariable6.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.All
        ScriptVariable6.Description = resources.GetString("ScriptVariable6.Description")
        ScriptVariable6.Name = "dstMbxInfo"
        ScriptVariable6.Value = Nothing
        ScriptVariable6.VariableType = "System.Collections.Hashtable"
        ScriptVariable7.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.All
        ScriptVariable7.Description = "This variable is examined after the script executes.  If the value is set to TRU" & _
    "E, the mailbox will be marked as ""Failed"" and no further processing on it will oc" & _
    "cur unless it is restarted manually."
        ScriptVariable7.Name = "cancelMigration"
        ScriptVariable7.Value = Nothing
        ScriptVariable7.VariableType = "System.Boolean"
        ScriptVariable8.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.Standard
        ScriptVariable8.Description = resources.GetString("ScriptVariable8.Description")
        ScriptVariable8.Name = "srcUserProps"
        ScriptVariable8.Value = Nothing
        ScriptVariable8.VariableType = "System.Collection.Hashtable"
        ScriptVariable9.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.Standard
        ScriptVariable9.Description = resources.GetString("ScriptVariable9.Description")
        ScriptVariable9.Name = "dstUserProps"
        ScriptVariable9.Value = Nothing
        ScriptVariable9.VariableType = "System.Collections.Hashtable"
        ScriptVariable10.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.Advanced
        ScriptVariable10.Description = "This variable is a live reference to the source Active Directory User object sele" & _
    "cted for migration."
        ScriptVariable10.Name = "srcDirEntry"
        ScriptVariable10.Value = Nothing
        ScriptVariable10.VariableType = "System.DirectoryServices.DirectoryEntry"
        ScriptVariable11.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.Advanced
        ScriptVariable11.Description = "This variable is the target Active Directory user object selected for migration " & _
    "(on-premises targets only; is NULL if O365 is the destination)"
        ScriptVariable11.Name = "dstDirEntry"
        ScriptVariable11.Value = Nothing
        ScriptVariable11.VariableType = "System.DirectoryServices.DirectoryEntry"
        ScriptVariable12.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.Advanced
        ScriptVariable12.Description = resources.GetString("ScriptVariable12.Description")
        ScriptVariable12.Name = "o365exo"
        ScriptVariable12.Value = Nothing
        ScriptVariable12.VariableType = "EllerixEXOProxyScriptRunner"
        ScriptVariable13.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.Advanced
        ScriptVariable13.Description = resources.GetString("ScriptVariable13.Description")
        ScriptVariable13.Name = "o365mso"
        ScriptVariable13.Value = Nothing
        ScriptVariable13.VariableType = "EllerixMSOProxyScriptRunner"
        ScriptVariable14.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.All
        ScriptVariable14.Description = "This variable will contain a string that identifies the state of the mailbox." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "The possible values are:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "- Cutover" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "- Backf" & _
    "ill"
        ScriptVariable14.Name = "mbxState"
        ScriptVariable14.Value = Nothing
        ScriptVariable14.VariableType = "System.String"
        ScriptVariable15.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.All
        ScriptVariable15.Description = "This variable will be set to TRUE if the current migration is a Dry-Run migratio" & _
    "n." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Otherwise it will be FALSE, indicating a production migration is occurring."
        ScriptVariable15.Name = "isDryRun"
        ScriptVariable15.Value = Nothing
        ScriptVariable15.VariableType = "System.Boolean"
        ScriptEvent2.AppVariables.Add(ScriptVariable5)
        ScriptEvent2.AppVariables.Add(ScriptVariable6)
        ScriptEvent2.AppVariables.Add(ScriptVariable7)
        ScriptEvent2.AppVariables.Add(ScriptVariable8)
        ScriptEvent2.AppVariables.Add(ScriptVariable9)
        ScriptEvent2.AppVariables.Add(ScriptVariable10)
        ScriptEvent2.AppVariables.Add(ScriptVariable11)
        ScriptEvent2.AppVariables.Add(ScriptVariable12)
        ScriptEvent2.AppVariables.Add(ScriptVariable13)
        ScriptEvent2.AppVariables.Add(ScriptVariable14)
        ScriptEvent2.AppVariables.Add(ScriptVariable15)
        ScriptEvent2.EventDescription = resources.GetString("ScriptEvent2.EventDescription")
        ScriptEvent2.EventEnabled = Nothing
        ScriptEvent2.EventID = "PreMailboxStart"
        ScriptEvent2.EventName = "Before Mailbox Start"
        ScriptEvent2.EventScript = Nothing
        ScriptEvent2.EventTrigger = PowershellScriptExcecutor.EventTriggerType.ProcessWithManualStart
        ScriptEvent2.MinimumScriptLevel = PowershellScriptExcecutor.ScriptingLevels.All
        ScriptVariable16.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.All
        ScriptVariable16.Description = resources.GetString("ScriptVariable16.Description")
        ScriptVariable16.Name = "mbxInfo"
        ScriptVariable16.Value = Nothing
        ScriptVariable16.VariableType = "System.Collections.Hashtable"
        ScriptVariable17.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.Standard
        ScriptVariable17.Description = resources.GetString("ScriptVariable17.Description")
        ScriptVariable17.Name = "mbxUtils"
        ScriptVariable17.Value = Nothing
        ScriptVariable17.VariableType = "EllerixScripting.MapiStoreUtils"
        ScriptVariable18.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.All
        ScriptVariable18.Description = resources.GetString("ScriptVariable18.Description")
        ScriptVariable18.Name = "itemPropNames"
        ScriptVariable18.Value = Nothing
        ScriptVariable18.VariableType = "System.Collections.Hashset"
        ScriptEvent3.AppVariables.Add(ScriptVariable16)
        ScriptEvent3.AppVariables.Add(ScriptVariable17)
        ScriptEvent3.AppVariables.Add(ScriptVariable18)
        ScriptEvent3.EventDescription = "This event occurs just after opening source the mailbox store.  This event can be" & _
    " used to query information about the mailbox or to perform some limited actions " & _
    "to the mailbox."
        ScriptEvent3.EventEnabled = Nothing
        ScriptEvent3.EventID = "OpenSourceMailboxStore"
        ScriptEvent3.EventName = "After open source mailbox store"
        ScriptEvent3.EventScript = Nothing
        ScriptEvent3.EventTrigger = PowershellScriptExcecutor.EventTriggerType.ProcessWithManualStart
        ScriptEvent3.MinimumScriptLevel = PowershellScriptExcecutor.ScriptingLevels.Standard
        ScriptVariable19.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.All
        ScriptVariable19.Description = resources.GetString("ScriptVariable19.Description")
        ScriptVariable19.Name = "mbxInfo"
        ScriptVariable19.Value = Nothing
        ScriptVariable19.VariableType = "System.Collections.Hashtable"
        ScriptVariable20.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.Standard
        ScriptVariable20.Description = resources.GetString("ScriptVariable20.Description")
        ScriptVariable20.Name = "mbxUtils"
        ScriptVariable20.Value = Nothing
        ScriptVariable20.VariableType = "EllerixScripting.MapiStoreUtils"
        ScriptEvent4.AppVariables.Add(ScriptVariable19)
        ScriptEvent4.AppVariables.Add(ScriptVariable20)
        ScriptEvent4.EventDescription = "This event occurs just after opening source the mailbox store.  This event can be" & _
    " used to query information about the mailbox or to perform some limited actions " & _
    "to the mailbox."
        ScriptEvent4.EventEnabled = Nothing
        ScriptEvent4.EventID = "OpenTargetMailboxStore"
        ScriptEvent4.EventName = "After open target mailbox store"
        ScriptEvent4.EventScript = Nothing
        ScriptEvent4.EventTrigger = PowershellScriptExcecutor.EventTriggerType.ProcessWithManualStart
        ScriptEvent4.MinimumScriptLevel = PowershellScriptExcecutor.ScriptingLevels.Standard
        ScriptVariable21.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.All
        ScriptVariable21.Description = "The folder's display name"
        ScriptVariable21.Name = "folderName"
        ScriptVariable21.Value = Nothing
        ScriptVariable21.VariableType = "System.String"
        ScriptVariable22.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.All
        ScriptVariable22.Description = "The full path of the folder, starting from the top of the mailbox (the parent of" & _
    " Inbox)."
        ScriptVariable22.Name = "folderPath"
        ScriptVariable22.Value = Nothing
        ScriptVariable22.VariableType = "System.String"
        ScriptVariable23.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.All
        ScriptVariable23.Description = "If this variable is set to TRUE, the migrator will not copy contents of the fold" & _
    "er to the target folder." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "The default value is FALSE, which allows items to be copied."
        ScriptVariable23.Name = "ignoreContents"
        ScriptVariable23.Value = Nothing
        ScriptVariable23.VariableType = "System.Boolean"
        ScriptVariable24.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.All
        ScriptVariable24.Description = "If this variable is set to TRUE, permissions from the source folder will not be c" & _
    "opied to the target folder."
        ScriptVariable24.Name = "ignorePermissions"
        ScriptVariable24.Value = Nothing
        ScriptVariable24.VariableType = "System.Boolean"
        ScriptVariable25.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.All
        ScriptVariable25.Description = resources.GetString("ScriptVariable25.Description")
        ScriptVariable25.Name = "skipFolder"
        ScriptVariable25.Value = Nothing
        ScriptVariable25.VariableType = "System.Boolean"
        ScriptEvent5.AppVariables.Add(ScriptVariable21)
        ScriptEvent5.AppVariables.Add(ScriptVariable22)
        ScriptEvent5.AppVariables.Add(ScriptVariable23)
        ScriptEvent5.AppVariables.Add(ScriptVariable24)
        ScriptEvent5.AppVariables.Add(ScriptVariable25)
        ScriptEvent5.EventDescription = "This event occurs before a folder is opened in the migration process."
        ScriptEvent5.EventEnabled = Nothing
        ScriptEvent5.EventID = "BeforeOpenSourceFolder"
        ScriptEvent5.EventName = "Before open source folder"
        ScriptEvent5.EventScript = Nothing
        ScriptEvent5.EventTrigger = PowershellScriptExcecutor.EventTriggerType.ProcessWithManualStart
        ScriptEvent5.MinimumScriptLevel = PowershellScriptExcecutor.ScriptingLevels.Standard
        ScriptVariable26.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.All
        ScriptVariable26.Description = resources.GetString("ScriptVariable26.Description")
        ScriptVariable26.Name = "itemProps"
        ScriptVariable26.Value = Nothing
        ScriptVariable26.VariableType = "System.Collections.Hashtable"
        ScriptVariable27.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.All
        ScriptVariable27.Description = "If this variable is set to TRUE, the migrator will skip this item."
        ScriptVariable27.Name = "skipItem"
        ScriptVariable27.Value = Nothing
        ScriptVariable27.VariableType = "System.Boolean"
        ScriptVariable28.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.Advanced
        ScriptVariable28.Description = resources.GetString("ScriptVariable28.Description")
        ScriptVariable28.Name = "moveItemTo"
        ScriptVariable28.Value = Nothing
        ScriptVariable28.VariableType = "System.String"
        ScriptEvent6.AppVariables.Add(ScriptVariable26)
        ScriptEvent6.AppVariables.Add(ScriptVariable27)
        ScriptEvent6.AppVariables.Add(ScriptVariable28)
        ScriptEvent6.EventDescription = "This event occurs before a source item is copied to the target folder." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "This event can be used to skip items."
        ScriptEvent6.EventEnabled = Nothing
        ScriptEvent6.EventID = "BeforeCopySourceItem"
        ScriptEvent6.EventName = "Before copy source item"
        ScriptEvent6.EventScript = Nothing
        ScriptEvent6.EventTrigger = PowershellScriptExcecutor.EventTriggerType.ProcessWithManualStart
        ScriptEvent6.MinimumScriptLevel = PowershellScriptExcecutor.ScriptingLevels.Standard
        ScriptVariable29.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.All
        ScriptVariable29.Description = resources.GetString("ScriptVariable29.Description")
        ScriptVariable29.Name = "srcMbxInfo"
        ScriptVariable29.Value = Nothing
        ScriptVariable29.VariableType = "System.Collections.Hashtable"
        ScriptVariable30.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.All
        ScriptVariable30.Description = resources.GetString("ScriptVariable30.Description")
        ScriptVariable30.Name = "dstMbxInfo"
        ScriptVariable30.Value = Nothing
        ScriptVariable30.VariableType = "System.Collections.Hashtable"
        ScriptVariable31.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.All
        ScriptVariable31.Description = "This variable is examined after the script executes.  If the value is set to TRU" & _
    "E, the mailbox will be marked as ""Failed"" and no further processing on it will oc" & _
    "cur unless it is restarted manually."
        ScriptVariable31.Name = "cancelMigration"
        ScriptVariable31.Value = Nothing
        ScriptVariable31.VariableType = "System.Boolean"
        ScriptVariable32.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.Standard
        ScriptVariable32.Description = resources.GetString("ScriptVariable32.Description")
        ScriptVariable32.Name = "srcUserProps"
        ScriptVariable32.Value = Nothing
        ScriptVariable32.VariableType = "System.Collection.Hashtable"
        ScriptVariable33.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.Standard
        ScriptVariable33.Description = resources.GetString("ScriptVariable33.Description")
        ScriptVariable33.Name = "dstUserProps"
        ScriptVariable33.Value = Nothing
        ScriptVariable33.VariableType = "System.Collections.Hashtable"
        ScriptVariable34.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.Advanced
        ScriptVariable34.Description = "This variable is a live reference to the source Active Directory User object sele" & _
    "cted for migration."
        ScriptVariable34.Name = "srcDirEntry"
        ScriptVariable34.Value = Nothing
        ScriptVariable34.VariableType = "System.DirectoryServices.DirectoryEntry"
        ScriptVariable35.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.Advanced
        ScriptVariable35.Description = "This variable is the target Active Directory user object selected for migration " & _
    "(on-premises targets only; is NULL if O365 is the destination)"
        ScriptVariable35.Name = "dstDirEntry"
        ScriptVariable35.Value = Nothing
        ScriptVariable35.VariableType = "System.DirectoryServices.DirectoryEntry"
        ScriptVariable36.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.Advanced
        ScriptVariable36.Description = resources.GetString("ScriptVariable36.Description")
        ScriptVariable36.Name = "o365exo"
        ScriptVariable36.Value = Nothing
        ScriptVariable36.VariableType = "EllerixEXOProxyScriptRunner"
        ScriptVariable37.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.Advanced
        ScriptVariable37.Description = resources.GetString("ScriptVariable37.Description")
        ScriptVariable37.Name = "o365mso"
        ScriptVariable37.Value = Nothing
        ScriptVariable37.VariableType = "EllerixMSOProxyScriptRunner"
        ScriptVariable38.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.All
        ScriptVariable38.Description = "This variable will contain a string that identifies the state of the mailbox." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "The possible values are:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "- Cutover" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "- Backf" & _
    "ill"
        ScriptVariable38.Name = "mbxState"
        ScriptVariable38.Value = Nothing
        ScriptVariable38.VariableType = "System.String"
        ScriptVariable39.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.All
        ScriptVariable39.Description = "This variable will be set to TRUE if the current migration is a Dry-Run migratio" & _
    "n." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Otherwise it will be FALSE, indicating a production migration is occurring."
        ScriptVariable39.Name = "isDryRun"
        ScriptVariable39.Value = Nothing
        ScriptVariable39.VariableType = "System.Boolean"
        ScriptEvent7.AppVariables.Add(ScriptVariable29)
        ScriptEvent7.AppVariables.Add(ScriptVariable30)
        ScriptEvent7.AppVariables.Add(ScriptVariable31)
        ScriptEvent7.AppVariables.Add(ScriptVariable32)
        ScriptEvent7.AppVariables.Add(ScriptVariable33)
        ScriptEvent7.AppVariables.Add(ScriptVariable34)
        ScriptEvent7.AppVariables.Add(ScriptVariable35)
        ScriptEvent7.AppVariables.Add(ScriptVariable36)
        ScriptEvent7.AppVariables.Add(ScriptVariable37)
        ScriptEvent7.AppVariables.Add(ScriptVariable38)
        ScriptEvent7.AppVariables.Add(ScriptVariable39)
        ScriptEvent7.EventDescription = resources.GetString("ScriptEvent7.EventDescription")
        ScriptEvent7.EventEnabled = Nothing
        ScriptEvent7.EventID = "PostMailboxEnd"
        ScriptEvent7.EventName = "After Mailbox End"
        ScriptEvent7.EventScript = Nothing
        ScriptEvent7.EventTrigger = PowershellScriptExcecutor.EventTriggerType.ProcessWithManualStart
        ScriptEvent7.MinimumScriptLevel = PowershellScriptExcecutor.ScriptingLevels.All
        ScriptVariable40.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.All
        ScriptVariable40.Description = resources.GetString("ScriptVariable40.Description")
        ScriptVariable40.Name = "countComplete"
        ScriptVariable40.Value = Nothing
        ScriptVariable40.VariableType = "System.Int32"
        ScriptVariable41.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.All
        ScriptVariable41.Description = resources.GetString("ScriptVariable41.Description")
        ScriptVariable41.Name = "countBackfillReady"
        ScriptVariable41.Value = Nothing
        ScriptVariable41.VariableType = "System.Int32"
        ScriptVariable42.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.All
        ScriptVariable42.Description = resources.GetString("ScriptVariable42.Description")
        ScriptVariable42.Name = "countFailed"
        ScriptVariable42.Value = Nothing
        ScriptVariable42.VariableType = "System.Int32"
        ScriptVariable43.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.All
        ScriptVariable43.Description = resources.GetString("ScriptVariable43.Description")
        ScriptVariable43.Name = "isFirstOccurence"
        ScriptVariable43.Value = Nothing
        ScriptVariable43.VariableType = "System.Boolean"
        ScriptEvent8.AppVariables.Add(ScriptVariable40)
        ScriptEvent8.AppVariables.Add(ScriptVariable41)
        ScriptEvent8.AppVariables.Add(ScriptVariable42)
        ScriptEvent8.AppVariables.Add(ScriptVariable43)
        ScriptEvent8.EventDescription = resources.GetString("ScriptEvent8.EventDescription")
        ScriptEvent8.EventEnabled = Nothing
        ScriptEvent8.EventID = "AfterBatchIdle"
        ScriptEvent8.EventName = "After batch becomes idle"
        ScriptEvent8.EventScript = Nothing
        ScriptEvent8.EventTrigger = PowershellScriptExcecutor.EventTriggerType.ProcessWithManualStart
        ScriptEvent8.MinimumScriptLevel = PowershellScriptExcecutor.ScriptingLevels.All
        Me.ScriptPickerControl.DesignerEventsList.Add(ScriptEvent1)
        Me.ScriptPickerControl.DesignerEventsList.Add(ScriptEvent2)
        Me.ScriptPickerControl.DesignerEventsList.Add(ScriptEvent3)
        Me.ScriptPickerControl.DesignerEventsList.Add(ScriptEvent4)
        Me.ScriptPickerControl.DesignerEventsList.Add(ScriptEvent5)
        Me.ScriptPickerControl.DesignerEventsList.Add(ScriptEvent6)
        Me.ScriptPickerControl.DesignerEventsList.Add(ScriptEvent7)
        Me.ScriptPickerControl.DesignerEventsList.Add(ScriptEvent8)
        Me.ScriptPickerControl.Dock = System.Windows.Forms.DockStyle.Top
        Me.ScriptPickerControl.Location = New System.Drawing.Point(1, 0)
        Me.ScriptPickerControl.MaximumSize = New System.Drawing.Size(0, 58)
        Me.ScriptPickerControl.MinimumSize = New System.Drawing.Size(300, 58)
        Me.ScriptPickerControl.Name = "ScriptPickerControl"
        Me.ScriptPickerControl.PersistedStorageFileLocation = "C:\Users\builduser\AppData\Local\Microsoft Corporation\Microsoft® Visual Studio® 2010\Even" & _
    "tScripts.sdf"
        Me.ScriptPickerControl.PersistedStorageFilename = "EventScripts.sdf"
        Me.ScriptPickerControl.ScriptPackageIdentifier = "TORRADOR"
        Me.ScriptPickerControl.Size = New System.Drawing.Size(436, 58)
        Me.ScriptPickerControl.TabIndex = 33
        Me.ScriptPickerControl.Visible = False
        '
        'KryptonPanel2
        '
        Me.KryptonPanel2.Controls.Add(Me.UltraTabControl)
        Me.KryptonPanel2.Controls.Add(Me.MainHeader)
        Me.KryptonPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.KryptonPanel2.Location = New System.Drawing.Point(0, 24)
        Me.KryptonPanel2.Name = "KryptonPanel2"
        Me.KryptonPanel2.Size = New System.Drawing.Size(567, 683)
        Me.KryptonPanel2.TabIndex = 4
        '
        'UltraTabControl
        '
        Me.UltraTabControl.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.UltraTabControl.Controls.Add(Me.UltraTabPageControl1)
        Me.UltraTabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UltraTabControl.Location = New System.Drawing.Point(0, 18)
        Me.UltraTabControl.Name = "UltraTabControl"
        Me.UltraTabControl.SharedControlsPage = Me.UltraTabSharedControlsPage1
        Me.UltraTabControl.ShowPartialTabs = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraTabControl.ShowTabListButton = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraTabControl.Size = New System.Drawing.Size(567, 665)
        Me.UltraTabControl.Style = Infragistics.Win.UltraWinTabControl.UltraTabControlStyle.Office2007Ribbon
        Me.UltraTabControl.TabIndex = 3
        UltraTab1.TabPage = Me.UltraTabPageControl1
        UltraTab1.Tag = "Work Queue - {0}"
        UltraTab1.Text = " "
        Me.UltraTabControl.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab1})
        Me.UltraTabControl.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraTabControl.ViewStyle = Infragistics.Win.UltraWinTabControl.ViewStyle.Office2007
        '
        'UltraTabSharedControlsPage1
        '
        Me.UltraTabSharedControlsPage1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        Me.UltraTabSharedControlsPage1.Size = New System.Drawing.Size(567, 665)
        '
        'MainHeader
        '
        Me.MainHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.MainHeader.Location = New System.Drawing.Point(0, 0)
        Me.MainHeader.Name = "MainHeader"
        Me.MainHeader.Size = New System.Drawing.Size(567, 18)
        Me.MainHeader.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MainHeader.TabIndex = 2
        Me.MainHeader.Values.Description = ""
        Me.MainHeader.Values.Heading = "Management View"
        Me.MainHeader.Values.Image = Nothing
        '
        'StatsTimer
        '
        Me.StatsTimer.Interval = 1000
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.ToolStripMenuItem1, Me.ViewToolStripMenuItem, Me.ReportsToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1008, 24)
        Me.MenuStrip1.TabIndex = 3
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolStripSeparator, Me.ExportViewToolStripMenuItem, Me.ToolStripSeparator7, Me.PageSetupToolStripMenuItem, Me.PrintViewToolStripMenuItem, Me.ToolStripSeparator6, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "&File"
        '
        'toolStripSeparator
        '
        Me.toolStripSeparator.Name = "toolStripSeparator"
        Me.toolStripSeparator.Size = New System.Drawing.Size(132, 6)
        '
        'ExportViewToolStripMenuItem
        '
        Me.ExportViewToolStripMenuItem.Image = Global.My.Resources.Resources.save16
        Me.ExportViewToolStripMenuItem.Name = "ExportViewToolStripMenuItem"
        Me.ExportViewToolStripMenuItem.Size = New System.Drawing.Size(135, 22)
        Me.ExportViewToolStripMenuItem.Text = "Export View"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(132, 6)
        '
        'PageSetupToolStripMenuItem
        '
        Me.PageSetupToolStripMenuItem.Image = Global.My.Resources.Resources.AssessmentReport16
        Me.PageSetupToolStripMenuItem.Name = "PageSetupToolStripMenuItem"
        Me.PageSetupToolStripMenuItem.Size = New System.Drawing.Size(135, 22)
        Me.PageSetupToolStripMenuItem.Text = "Page Setup"
        '
        'PrintViewToolStripMenuItem
        '
        Me.PrintViewToolStripMenuItem.Image = Global.My.Resources.Resources.printer16
        Me.PrintViewToolStripMenuItem.Name = "PrintViewToolStripMenuItem"
        Me.PrintViewToolStripMenuItem.Size = New System.Drawing.Size(135, 22)
        Me.PrintViewToolStripMenuItem.Text = "Print View"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(132, 6)
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Image = Global.My.Resources.Resources.window_delete
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(135, 22)
        Me.ExitToolStripMenuItem.Text = "&Close"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator8, Me.ViewLogToolStripMenuItem, Me.ToolStripSeparator9, Me.ToolStripMenuItemBeginsecondstagepass, Me.RestartToolStripMenuItem, Me.ToolStripSeparator10, Me.PauseMigrationToolStripMenuItem, Me.ToolStripSeparator11, Me.TransferUsersBetweenMigrationConsolesToolStripMenuItem, Me.TSRemoteManagement, Me.ToolStripSeparator12, Me.LaunchWindowsEventViewerToolStripMenuItem, Me.OpenLogsDirectoryToolStripMenuItem, Me.OpenSummaryToolStripMenuItem, Me.tsShowRemoteHost, Me.ToolStripSeparator5, Me.ExchangeDelegatesToolStripMenuItem})
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(48, 20)
        Me.ToolStripMenuItem1.Text = "&Tools"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(299, 6)
        '
        'ViewLogToolStripMenuItem
        '
        Me.ViewLogToolStripMenuItem.Enabled = False
        Me.ViewLogToolStripMenuItem.Image = Global.My.Resources.Resources.window_view
        Me.ViewLogToolStripMenuItem.Name = "ViewLogToolStripMenuItem"
        Me.ViewLogToolStripMenuItem.Size = New System.Drawing.Size(302, 22)
        Me.ViewLogToolStripMenuItem.Text = "&View Log Selected"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(299, 6)
        '
        'ToolStripMenuItemBeginsecondstagepass
        '
        Me.ToolStripMenuItemBeginsecondstagepass.Enabled = False
        Me.ToolStripMenuItemBeginsecondstagepass.Image = Global.My.Resources.Resources.StageOneComplete
        Me.ToolStripMenuItemBeginsecondstagepass.Name = "ToolStripMenuItemBeginsecondstagepass"
        Me.ToolStripMenuItemBeginsecondstagepass.Size = New System.Drawing.Size(302, 22)
        Me.ToolStripMenuItemBeginsecondstagepass.Text = "Begin &Backfill Pass Selected"
        '
        'RestartToolStripMenuItem
        '
        Me.RestartToolStripMenuItem.Enabled = False
        Me.RestartToolStripMenuItem.Image = Global.My.Resources.Resources.window_star
        Me.RestartToolStripMenuItem.Name = "RestartToolStripMenuItem"
        Me.RestartToolStripMenuItem.Size = New System.Drawing.Size(302, 22)
        Me.RestartToolStripMenuItem.Text = "&Restart Failed Selected"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(299, 6)
        '
        'PauseMigrationToolStripMenuItem
        '
        Me.PauseMigrationToolStripMenuItem.Image = Global.My.Resources.Resources.window_time
        Me.PauseMigrationToolStripMenuItem.Name = "PauseMigrationToolStripMenuItem"
        Me.PauseMigrationToolStripMenuItem.Size = New System.Drawing.Size(302, 22)
        Me.PauseMigrationToolStripMenuItem.Text = "&Pause Migration"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(299, 6)
        '
        'TransferUsersBetweenMigrationConsolesToolStripMenuItem
        '
        Me.TransferUsersBetweenMigrationConsolesToolStripMenuItem.Image = Global.My.Resources.Resources.workstation_network
        Me.TransferUsersBetweenMigrationConsolesToolStripMenuItem.Name = "TransferUsersBetweenMigrationConsolesToolStripMenuItem"
        Me.TransferUsersBetweenMigrationConsolesToolStripMenuItem.Size = New System.Drawing.Size(302, 22)
        Me.TransferUsersBetweenMigrationConsolesToolStripMenuItem.Text = "&Transfer Users between Migration Consoles"
        '
        'TSRemoteManagement
        '
        Me.TSRemoteManagement.Image = Global.My.Resources.Resources.online
        Me.TSRemoteManagement.Name = "TSRemoteManagement"
        Me.TSRemoteManagement.Size = New System.Drawing.Size(302, 22)
        Me.TSRemoteManagement.Text = "Disable Remote Managment"
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(299, 6)
        '
        'LaunchWindowsEventViewerToolStripMenuItem
        '
        Me.LaunchWindowsEventViewerToolStripMenuItem.Image = Global.My.Resources.Resources.windows16
        Me.LaunchWindowsEventViewerToolStripMenuItem.Name = "LaunchWindowsEventViewerToolStripMenuItem"
        Me.LaunchWindowsEventViewerToolStripMenuItem.Size = New System.Drawing.Size(302, 22)
        Me.LaunchWindowsEventViewerToolStripMenuItem.Text = "Launch Windows &Event Viewer"
        '
        'OpenLogsDirectoryToolStripMenuItem
        '
        Me.OpenLogsDirectoryToolStripMenuItem.Image = Global.My.Resources.Resources.window_star
        Me.OpenLogsDirectoryToolStripMenuItem.Name = "OpenLogsDirectoryToolStripMenuItem"
        Me.OpenLogsDirectoryToolStripMenuItem.Size = New System.Drawing.Size(302, 22)
        Me.OpenLogsDirectoryToolStripMenuItem.Text = "&Open logs directory"
        '
        'OpenSummaryToolStripMenuItem
        '
        Me.OpenSummaryToolStripMenuItem.Image = Global.My.Resources.Resources.reports
        Me.OpenSummaryToolStripMenuItem.Name = "OpenSummaryToolStripMenuItem"
        Me.OpenSummaryToolStripMenuItem.Size = New System.Drawing.Size(302, 22)
        Me.OpenSummaryToolStripMenuItem.Text = "Open &summaries directory "
        '
        'tsShowRemoteHost
        '
        Me.tsShowRemoteHost.Name = "tsShowRemoteHost"
        Me.tsShowRemoteHost.Size = New System.Drawing.Size(302, 22)
        Me.tsShowRemoteHost.Text = "Show Remote Host Details"
        Me.tsShowRemoteHost.Visible = False
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(299, 6)
        '
        'ExchangeDelegatesToolStripMenuItem
        '
        Me.ExchangeDelegatesToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RerunExchangeDelegatesProcessorToolStripMenuItem})
        Me.ExchangeDelegatesToolStripMenuItem.Image = Global.My.Resources.Resources.vmware_exe_134
        Me.ExchangeDelegatesToolStripMenuItem.Name = "ExchangeDelegatesToolStripMenuItem"
        Me.ExchangeDelegatesToolStripMenuItem.Size = New System.Drawing.Size(302, 22)
        Me.ExchangeDelegatesToolStripMenuItem.Text = "Exchange Delegates"
        '
        'RerunExchangeDelegatesProcessorToolStripMenuItem
        '
        Me.RerunExchangeDelegatesProcessorToolStripMenuItem.Enabled = False
        Me.RerunExchangeDelegatesProcessorToolStripMenuItem.Image = Global.My.Resources.Resources.vmware_exe_134
        Me.RerunExchangeDelegatesProcessorToolStripMenuItem.Name = "RerunExchangeDelegatesProcessorToolStripMenuItem"
        Me.RerunExchangeDelegatesProcessorToolStripMenuItem.Size = New System.Drawing.Size(266, 22)
        Me.RerunExchangeDelegatesProcessorToolStripMenuItem.Text = "Rerun Exchange Delegates Processor"
        '
        'ViewToolStripMenuItem
        '
        Me.ViewToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HideKeyStatisticsToolStripMenuItem, Me.HideUserPropertiesToolStripMenuItem, Me.menuitemShowScriptEditor, Me.ToolStripSeparator13, Me.RefreshAllViewsToolStripMenuItem, Me.ToolStripSeparator1, Me.ToolStripMenuItem2})
        Me.ViewToolStripMenuItem.Name = "ViewToolStripMenuItem"
        Me.ViewToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.ViewToolStripMenuItem.Text = "&View"
        '
        'HideKeyStatisticsToolStripMenuItem
        '
        Me.HideKeyStatisticsToolStripMenuItem.Image = Global.My.Resources.Resources.reports
        Me.HideKeyStatisticsToolStripMenuItem.Name = "HideKeyStatisticsToolStripMenuItem"
        Me.HideKeyStatisticsToolStripMenuItem.Size = New System.Drawing.Size(181, 22)
        Me.HideKeyStatisticsToolStripMenuItem.Text = "&Hide Key Statistics"
        '
        'HideUserPropertiesToolStripMenuItem
        '
        Me.HideUserPropertiesToolStripMenuItem.Image = Global.My.Resources.Resources.reports
        Me.HideUserPropertiesToolStripMenuItem.Name = "HideUserPropertiesToolStripMenuItem"
        Me.HideUserPropertiesToolStripMenuItem.Size = New System.Drawing.Size(181, 22)
        Me.HideUserPropertiesToolStripMenuItem.Text = "Hide &User Properties"
        '
        'menuitemShowScriptEditor
        '
        Me.menuitemShowScriptEditor.CheckOnClick = True
        Me.menuitemShowScriptEditor.Name = "menuitemShowScriptEditor"
        Me.menuitemShowScriptEditor.Size = New System.Drawing.Size(181, 22)
        Me.menuitemShowScriptEditor.Text = "Show Script Editor"
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        Me.ToolStripSeparator13.Size = New System.Drawing.Size(178, 6)
        '
        'RefreshAllViewsToolStripMenuItem
        '
        Me.RefreshAllViewsToolStripMenuItem.Image = Global.My.Resources.Resources.window_environment
        Me.RefreshAllViewsToolStripMenuItem.Name = "RefreshAllViewsToolStripMenuItem"
        Me.RefreshAllViewsToolStripMenuItem.Size = New System.Drawing.Size(181, 22)
        Me.RefreshAllViewsToolStripMenuItem.Text = "Refresh all views"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(178, 6)
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Image = Global.My.Resources.Resources.windows16
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(181, 22)
        Me.ToolStripMenuItem2.Text = "Always on top"
        '
        'ReportsToolStripMenuItem
        '
        Me.ReportsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MigrationBatchDetailReportToolStripMenuItem})
        Me.ReportsToolStripMenuItem.Name = "ReportsToolStripMenuItem"
        Me.ReportsToolStripMenuItem.Size = New System.Drawing.Size(59, 20)
        Me.ReportsToolStripMenuItem.Text = "&Reports"
        '
        'MigrationBatchDetailReportToolStripMenuItem
        '
        Me.MigrationBatchDetailReportToolStripMenuItem.Image = Global.My.Resources.Resources.all_reports_16
        Me.MigrationBatchDetailReportToolStripMenuItem.Name = "MigrationBatchDetailReportToolStripMenuItem"
        Me.MigrationBatchDetailReportToolStripMenuItem.Size = New System.Drawing.Size(230, 22)
        Me.MigrationBatchDetailReportToolStripMenuItem.Text = "&Migration Batch Detail Report"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus, Me.ToolStripStatusLabel2, Me.lblSelectedRows, Me.ToolStripStatusLabel1, Me.StatCounts, Me.statCPU, Me.WCFServerStatus, Me.MainProgressBar})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 707)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(1008, 22)
        Me.StatusStrip1.TabIndex = 5
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'lblStatus
        '
        Me.lblStatus.Image = Global.My.Resources.Resources.history
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(42, 17)
        Me.lblStatus.Text = "Idle"
        '
        'ToolStripStatusLabel2
        '
        Me.ToolStripStatusLabel2.AutoToolTip = True
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(837, 17)
        Me.ToolStripStatusLabel2.Spring = True
        '
        'lblSelectedRows
        '
        Me.lblSelectedRows.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblSelectedRows.Name = "lblSelectedRows"
        Me.lblSelectedRows.Size = New System.Drawing.Size(66, 17)
        Me.lblSelectedRows.Text = "0 Selected"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Image = Global.My.Resources.Resources.BlueArrow
        Me.ToolStripStatusLabel1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(16, 17)
        Me.ToolStripStatusLabel1.TextAlign = System.Drawing.ContentAlignment.TopLeft
        '
        'StatCounts
        '
        Me.StatCounts.Image = Global.My.Resources.Resources.all_reports_16
        Me.StatCounts.Name = "StatCounts"
        Me.StatCounts.Size = New System.Drawing.Size(16, 17)
        Me.StatCounts.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'statCPU
        '
        Me.statCPU.Name = "statCPU"
        Me.statCPU.Size = New System.Drawing.Size(0, 17)
        Me.statCPU.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'WCFServerStatus
        '
        Me.WCFServerStatus.AutoToolTip = True
        Me.WCFServerStatus.Image = Global.My.Resources.Resources.offline
        Me.WCFServerStatus.Name = "WCFServerStatus"
        Me.WCFServerStatus.Size = New System.Drawing.Size(16, 17)
        '
        'MainProgressBar
        '
        Me.MainProgressBar.Name = "MainProgressBar"
        Me.MainProgressBar.Size = New System.Drawing.Size(100, 16)
        Me.MainProgressBar.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.MainProgressBar.ToolTipText = "Overall Progress"
        Me.MainProgressBar.Value = 23
        Me.MainProgressBar.Visible = False
        '
        'BabySitter
        '
        Me.BabySitter.Interval = 30000
        '
        'KryptonPalette
        '
        Me.KryptonPalette.BasePaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2007Blue
        Me.KryptonPalette.BaseRenderMode = ComponentFactory.Krypton.Toolkit.RendererMode.Office2010
        Me.KryptonPalette.ButtonStyles.ButtonCommon.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonPalette.Common.StateCommon.Content.LongText.Font = New System.Drawing.Font("Segoe UI", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonPalette.Common.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Segoe UI", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonPalette.HeaderStyles.HeaderCommon.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'KryptonManager1
        '
        Me.KryptonManager1.GlobalPalette = Me.KryptonPalette
        Me.KryptonManager1.GlobalPaletteMode = ComponentFactory.Krypton.Toolkit.PaletteModeManager.Custom
        '
        'KryptonPalette
        '
        Me.KryptonPalette.BasePaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2007Blue
        Me.KryptonPalette.BaseRenderMode = ComponentFactory.Krypton.Toolkit.RendererMode.Office2010
        Me.KryptonPalette.ButtonStyles.ButtonCommon.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonPalette.Common.StateCommon.Content.LongText.Font = New System.Drawing.Font("Segoe UI", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonPalette.Common.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Segoe UI", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonPalette.HeaderStyles.HeaderCommon.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'Splitter1
        '
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Splitter1.Location = New System.Drawing.Point(567, 24)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(4, 683)
        Me.Splitter1.TabIndex = 6
        Me.Splitter1.TabStop = False
        '
        'BGWDispatcher
        '
        Me.BGWDispatcher.WorkerReportsProgress = True
        Me.BGWDispatcher.WorkerSupportsCancellation = True
        '
        'PageSetupDialog
        '
        Me.PageSetupDialog.AllowPrinter = False
        Me.PageSetupDialog.ShowNetwork = False
        '
        'UltraGridExcelExporter
        '
        Me.UltraGridExcelExporter.DefaultWorkbookPaletteMode = Infragistics.Excel.WorkbookPaletteMode.StandardPalette
        '
        'FSD
        '
        Me.FSD.DefaultExt = "xls"
        Me.FSD.Filter = "XLS Files|*.xls"
        Me.FSD.Title = "Specify file name and location to export view"
        '
        'UltraToolTipManager1
        '
        Me.UltraToolTipManager1.ContainingControl = Me
        Me.UltraToolTipManager1.DisplayStyle = Infragistics.Win.ToolTipDisplayStyle.Office2007
        Me.UltraToolTipManager1.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        '
        'BGWStats
        '
        Me.BGWStats.WorkerReportsProgress = True
        Me.BGWStats.WorkerSupportsCancellation = True
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        Me.ToolTip1.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        '
        'MsgPerSec
        '
        Me.MsgPerSec.WorkerReportsProgress = True
        Me.MsgPerSec.WorkerSupportsCancellation = True
        '
        'BGWUserProgress
        '
        Me.BGWUserProgress.WorkerReportsProgress = True
        Me.BGWUserProgress.WorkerSupportsCancellation = True
        '
        'BgwUserActiveMsgAndTimeCalcs
        '
        Me.BgwUserActiveMsgAndTimeCalcs.WorkerReportsProgress = True
        Me.BgwUserActiveMsgAndTimeCalcs.WorkerSupportsCancellation = True
        '
        'BGWCCloud
        '
        Me.BGWCCloud.WorkerReportsProgress = True
        Me.BGWCCloud.WorkerSupportsCancellation = True
        '
        'FrmNewConsole
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1008, 729)
        Me.Controls.Add(Me.KryptonPanel2)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.keystatsPanel)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.DataBindings.Add(New System.Windows.Forms.Binding("Location", Global.My.MySettings.Default, "Location", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.DoubleBuffered = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = Global.My.MySettings.Default.Location
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "FrmNewConsole"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Ellerix Migration Console"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.UltraTabPageControl1.ResumeLayout(False)
        Me.UltraTabPageControl1_Fill_Panel.ResumeLayout(False)
        CType(Me.UltraGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UserProps, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UserProps.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        CType(Me.UltraToolbarsManager1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip_working.ResumeLayout(False)
        CType(Me.keystatsPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.keystatsPanel.ResumeLayout(False)
        Me.keystatsPanel.PerformLayout()
        CType(Me.StatsChart, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.KryptonPanel2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonPanel2.ResumeLayout(False)
        Me.KryptonPanel2.PerformLayout()
        CType(Me.UltraTabControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabControl.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
