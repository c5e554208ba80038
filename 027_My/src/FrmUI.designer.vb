Imports ComponentFactory.Krypton.Toolkit
Imports Infragistics.Win.UltraWinStatusBar
Imports Infragistics.Win.Misc
Imports Infragistics.Win.UltraWinTabControl
Imports Infragistics.Win
Imports Infragistics.UltraChart.Resources.Appearance
Imports Infragistics.UltraChart.Shared.Styles
Imports Infragistics.Win.UltraWinChart
Imports Infragistics.UltraChart.Resources


Partial Class FrmUI
    Inherits KryptonForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        Dim PaintElement2 As PaintElement = New PaintElement()
        Dim GradientEffect1 As GradientEffect = New GradientEffect()
        Dim PieChartAppearance1 As PieChartAppearance = New PieChartAppearance()
        Dim View3DAppearance1 As View3DAppearance = New View3DAppearance()
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraTab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab2 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraStatusPanel1 As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel()
        Dim UltraStatusPanel2 As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel()
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraStatusPanel3 As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel()
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmUI))
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.KryptonPanel5 = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.StatsChart = New Infragistics.Win.UltraWinChart.UltraChart()
        Me.UltraLabel3 = New Infragistics.Win.Misc.UltraLabel()
        Me.KryptonHeader1 = New ComponentFactory.Krypton.Toolkit.KryptonHeader()
        Me.UltraTabPageControl2 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.KryptonPanel4 = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.MessagePerSec = New SolutionSettingsManager.CtlMessagePerSec()
        Me.kbitspersec = New SolutionSettingsManager.CtlMessagePerSec()
        Me.lblmessagesmiged = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.UltraLabel8 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lbltotalmessages = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.UltraLabel6 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lbltotalSize = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.UltraLabel4 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonHeader2 = New ComponentFactory.Krypton.Toolkit.KryptonHeader()
        Me.KryptonManager = New ComponentFactory.Krypton.Toolkit.KryptonManager(Me.components)
        Me.KryptonPalette = New ComponentFactory.Krypton.Toolkit.KryptonPalette(Me.components)
        Me.headerMain = New ComponentFactory.Krypton.Toolkit.KryptonHeader()
        Me.btnHideForm = New ComponentFactory.Krypton.Toolkit.ButtonSpecAny()
        Me.btnExpandShrink = New ComponentFactory.Krypton.Toolkit.ButtonSpecAny()
        Me.btnTopMost = New ComponentFactory.Krypton.Toolkit.ButtonSpecAny()
        Me.KryptonPanel2 = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.KryptonPanel = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.lblTargetDataBase = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.TargetExchangeSvr = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.SourceExchangesvr = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblMergeType = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblDryRunMode = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblMigType = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblStartTime = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.UltraLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonHeader3 = New ComponentFactory.Krypton.Toolkit.KryptonHeader()
        Me.KryptonPanel1 = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.lblstatus = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblfolderName = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.lblCurrentFolder = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonHeader4 = New ComponentFactory.Krypton.Toolkit.KryptonHeader()
        Me.KryptonPanel3 = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.UltraTabControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabControl()
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage()
        Me.UltraLabel1 = New Infragistics.Win.Misc.UltraLabel()
        Me.btnCancel = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.UltraLabel5 = New Infragistics.Win.Misc.UltraLabel()
        Me.UltraStatusBar1 = New Infragistics.Win.UltraWinStatusBar.UltraStatusBar()
        Me.MsgPerSec = New System.ComponentModel.BackgroundWorker()
        Me.UltraTabPageControl1.SuspendLayout()
        CType(Me.KryptonPanel5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonPanel5.SuspendLayout()
        CType(Me.StatsChart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl2.SuspendLayout()
        CType(Me.KryptonPanel4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonPanel4.SuspendLayout()
        CType(Me.KryptonPanel2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonPanel2.SuspendLayout()
        CType(Me.KryptonPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonPanel.SuspendLayout()
        CType(Me.KryptonPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonPanel1.SuspendLayout()
        CType(Me.KryptonPanel3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonPanel3.SuspendLayout()
        CType(Me.UltraTabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabControl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'UltraTabPageControl1
        '
        Me.UltraTabPageControl1.Controls.Add(Me.KryptonPanel5)
        Me.UltraTabPageControl1.Location = New System.Drawing.Point(1, 1)
        Me.UltraTabPageControl1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        Me.UltraTabPageControl1.Size = New System.Drawing.Size(432, 334)
        '
        'KryptonPanel5
        '
        Me.KryptonPanel5.Controls.Add(Me.StatsChart)
        Me.KryptonPanel5.Controls.Add(Me.UltraLabel3)
        Me.KryptonPanel5.Controls.Add(Me.KryptonHeader1)
        Me.KryptonPanel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.KryptonPanel5.Location = New System.Drawing.Point(0, 0)
        Me.KryptonPanel5.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.KryptonPanel5.Name = "KryptonPanel5"
        Me.KryptonPanel5.Padding = New System.Windows.Forms.Padding(4)
        Me.KryptonPanel5.Size = New System.Drawing.Size(432, 334)
        Me.KryptonPanel5.TabIndex = 19
        '
        'StatsChart
        '
        Me.StatsChart.AcceptsFocus = False
        Me.StatsChart.AutoSize = True
        Me.StatsChart.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.StatsChart.Axis.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        PaintElement2.ElementType = Infragistics.UltraChart.Shared.Styles.PaintElementType.None
        PaintElement2.Fill = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.StatsChart.Axis.PE = PaintElement2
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
        Me.StatsChart.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.StatsChart.Border.Color = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.StatsChart.Border.CornerRadius = 2
        Me.StatsChart.Border.Thickness = 0
        Me.StatsChart.ChartType = Infragistics.UltraChart.Shared.Styles.ChartType.PieChart
        Me.StatsChart.ColorModel.AlphaLevel = CType(150, Byte)
        Me.StatsChart.ColorModel.ModelStyle = Infragistics.UltraChart.Shared.Styles.ColorModels.CustomSkin
        Me.StatsChart.Data.UseRowLabelsColumn = True
        Me.StatsChart.Data.ZeroAligned = True
        Me.StatsChart.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StatsChart.Effects.Effects.Add(GradientEffect1)
        Me.StatsChart.EmptyChartText = ""
        Me.StatsChart.Legend.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.StatsChart.Legend.BorderColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.StatsChart.Legend.BorderThickness = 0
        Me.StatsChart.Legend.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StatsChart.Legend.FormatString = "<ITEM_LABEL> - <DATA_VALUE:###.##>%"
        Me.StatsChart.Legend.Margins.Bottom = 1
        Me.StatsChart.Legend.Margins.Left = 1
        Me.StatsChart.Legend.Margins.Right = 1
        Me.StatsChart.Legend.Margins.Top = 3
        Me.StatsChart.Legend.SpanPercentage = 30
        Me.StatsChart.Legend.Visible = True
        Me.StatsChart.Location = New System.Drawing.Point(4, 29)
        Me.StatsChart.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.StatsChart.Name = "StatsChart"
        Me.StatsChart.Padding = New System.Windows.Forms.Padding(2)
        PieChartAppearance1.BreakAllSlices = True
        PieChartAppearance1.BreakDistancePercentage = 1
        PieChartAppearance1.Labels.BorderColor = System.Drawing.Color.Transparent
        PieChartAppearance1.Labels.FormatString = "<ITEM_LABEL> - <DATA_VALUE:###.##>%"
        PieChartAppearance1.Labels.LeaderLinesVisible = False
        PieChartAppearance1.Labels.Visible = False
        PieChartAppearance1.OthersCategoryPercent = 0.0R
        PieChartAppearance1.PieThickness = 40
        PieChartAppearance1.RadiusFactor = 100
        PieChartAppearance1.ShowConcentricLegend = False
        PieChartAppearance1.StartAngle = 120
        Me.StatsChart.PieChart = PieChartAppearance1
        Me.StatsChart.Size = New System.Drawing.Size(424, 301)
        Me.StatsChart.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality
        Me.StatsChart.TabIndex = 15
        Me.StatsChart.TitleBottom.Text = "Calculating......."
        Me.StatsChart.TitleBottom.Visible = False
        Me.StatsChart.TitleBottom.WrapText = True
        Me.StatsChart.TitleTop.Visible = False
        Me.StatsChart.Tooltips.FormatString = "<ITEM_LABEL>: <DATA_VALUE:00.##>"
        Me.StatsChart.Tooltips.HighlightFillColor = System.Drawing.Color.Transparent
        Me.StatsChart.Tooltips.HighlightOutlineColor = System.Drawing.Color.Transparent
        View3DAppearance1.Outline = True
        View3DAppearance1.Perspective = 80.0!
        View3DAppearance1.Scale = 100.0!
        View3DAppearance1.XRotation = 200.0!
        Me.StatsChart.Transform3D = View3DAppearance1
        '
        'UltraLabel3
        '
        Appearance1.BackColor = System.Drawing.Color.Transparent
        Me.UltraLabel3.Appearance = Appearance1
        Me.UltraLabel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraLabel3.Location = New System.Drawing.Point(4, 24)
        Me.UltraLabel3.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.UltraLabel3.Name = "UltraLabel3"
        Me.UltraLabel3.Size = New System.Drawing.Size(424, 5)
        Me.UltraLabel3.TabIndex = 19
        '
        'KryptonHeader1
        '
        Me.KryptonHeader1.Dock = System.Windows.Forms.DockStyle.Top
        Me.KryptonHeader1.Location = New System.Drawing.Point(4, 4)
        Me.KryptonHeader1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.KryptonHeader1.Name = "KryptonHeader1"
        Me.KryptonHeader1.Size = New System.Drawing.Size(424, 20)
        Me.KryptonHeader1.TabIndex = 16
        Me.KryptonHeader1.Values.Description = " "
        Me.KryptonHeader1.Values.Heading = "Mailbox content statistics"
        Me.KryptonHeader1.Values.Image = My.Resources.Resources.all_reports_16
        '
        'UltraTabPageControl2
        '
        Me.UltraTabPageControl2.Controls.Add(Me.KryptonPanel4)
        Me.UltraTabPageControl2.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl2.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.UltraTabPageControl2.Name = "UltraTabPageControl2"
        Me.UltraTabPageControl2.Size = New System.Drawing.Size(432, 334)
        '
        'KryptonPanel4
        '
        Me.KryptonPanel4.Controls.Add(Me.MessagePerSec)
        Me.KryptonPanel4.Controls.Add(Me.kbitspersec)
        Me.KryptonPanel4.Controls.Add(Me.lblmessagesmiged)
        Me.KryptonPanel4.Controls.Add(Me.UltraLabel8)
        Me.KryptonPanel4.Controls.Add(Me.lbltotalmessages)
        Me.KryptonPanel4.Controls.Add(Me.UltraLabel6)
        Me.KryptonPanel4.Controls.Add(Me.lbltotalSize)
        Me.KryptonPanel4.Controls.Add(Me.UltraLabel4)
        Me.KryptonPanel4.Controls.Add(Me.KryptonHeader2)
        Me.KryptonPanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.KryptonPanel4.Location = New System.Drawing.Point(0, 0)
        Me.KryptonPanel4.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.KryptonPanel4.Name = "KryptonPanel4"
        Me.KryptonPanel4.Padding = New System.Windows.Forms.Padding(4)
        Me.KryptonPanel4.Size = New System.Drawing.Size(432, 334)
        Me.KryptonPanel4.TabIndex = 1
        '
        'MessagePerSec
        '
        Me.MessagePerSec.ChartName = " Messages Per/Sec"
        Me.MessagePerSec.ChartType = Infragistics.UltraChart.Shared.Styles.ChartType.ScatterChart
        Me.MessagePerSec.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.MessagePerSec.Location = New System.Drawing.Point(4, 130)
        Me.MessagePerSec.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.MessagePerSec.Name = "MessagePerSec"
        Me.MessagePerSec.PerfCounterInterval = 100
        Me.MessagePerSec.SetPoint = 0UL
        Me.MessagePerSec.ShowToolBar = False
        Me.MessagePerSec.Size = New System.Drawing.Size(424, 100)
        Me.MessagePerSec.TabIndex = 27
        Me.MessagePerSec.TotalPointsToDisplay = 10
        '
        'kbitspersec
        '
        Me.kbitspersec.ChartName = " Kbits Per/Sec"
        Me.kbitspersec.ChartType = Infragistics.UltraChart.Shared.Styles.ChartType.ScatterChart
        Me.kbitspersec.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.kbitspersec.Location = New System.Drawing.Point(4, 230)
        Me.kbitspersec.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.kbitspersec.Name = "kbitspersec"
        Me.kbitspersec.PerfCounterInterval = 100
        Me.kbitspersec.SetPoint = 0UL
        Me.kbitspersec.ShowToolBar = False
        Me.kbitspersec.Size = New System.Drawing.Size(424, 100)
        Me.kbitspersec.TabIndex = 28
        Me.kbitspersec.TotalPointsToDisplay = 10
        '
        'lblmessagesmiged
        '
        Me.lblmessagesmiged.BackColor = System.Drawing.Color.FromArgb(CType(CType(187, Byte), Integer), CType(CType(206, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.lblmessagesmiged.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblmessagesmiged.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblmessagesmiged.Location = New System.Drawing.Point(4, 94)
        Me.lblmessagesmiged.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.lblmessagesmiged.Name = "lblmessagesmiged"
        Me.lblmessagesmiged.Size = New System.Drawing.Size(424, 14)
        Me.lblmessagesmiged.TabIndex = 12
        Me.lblmessagesmiged.Values.Text = "0"
        '
        'UltraLabel8
        '
        Me.UltraLabel8.BackColor = System.Drawing.Color.FromArgb(CType(CType(187, Byte), Integer), CType(CType(206, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.UltraLabel8.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraLabel8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UltraLabel8.Location = New System.Drawing.Point(4, 80)
        Me.UltraLabel8.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.UltraLabel8.Name = "UltraLabel8"
        Me.UltraLabel8.Size = New System.Drawing.Size(424, 14)
        Me.UltraLabel8.TabIndex = 11
        Me.UltraLabel8.Values.Text = "Messages processed:"
        '
        'lbltotalmessages
        '
        Me.lbltotalmessages.BackColor = System.Drawing.Color.FromArgb(CType(CType(187, Byte), Integer), CType(CType(206, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.lbltotalmessages.Dock = System.Windows.Forms.DockStyle.Top
        Me.lbltotalmessages.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbltotalmessages.Location = New System.Drawing.Point(4, 66)
        Me.lbltotalmessages.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.lbltotalmessages.Name = "lbltotalmessages"
        Me.lbltotalmessages.Size = New System.Drawing.Size(424, 14)
        Me.lbltotalmessages.TabIndex = 10
        Me.lbltotalmessages.Values.Text = "0"
        '
        'UltraLabel6
        '
        Me.UltraLabel6.BackColor = System.Drawing.Color.FromArgb(CType(CType(187, Byte), Integer), CType(CType(206, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.UltraLabel6.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraLabel6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UltraLabel6.Location = New System.Drawing.Point(4, 52)
        Me.UltraLabel6.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.UltraLabel6.Name = "UltraLabel6"
        Me.UltraLabel6.Size = New System.Drawing.Size(424, 14)
        Me.UltraLabel6.TabIndex = 9
        Me.UltraLabel6.Values.Text = "Total messages:"
        '
        'lbltotalSize
        '
        Me.lbltotalSize.BackColor = System.Drawing.Color.FromArgb(CType(CType(187, Byte), Integer), CType(CType(206, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.lbltotalSize.Dock = System.Windows.Forms.DockStyle.Top
        Me.lbltotalSize.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbltotalSize.Location = New System.Drawing.Point(4, 38)
        Me.lbltotalSize.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.lbltotalSize.Name = "lbltotalSize"
        Me.lbltotalSize.Size = New System.Drawing.Size(424, 14)
        Me.lbltotalSize.TabIndex = 8
        Me.lbltotalSize.Values.Text = "0"
        '
        'UltraLabel4
        '
        Me.UltraLabel4.BackColor = System.Drawing.Color.FromArgb(CType(CType(187, Byte), Integer), CType(CType(206, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.UltraLabel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraLabel4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UltraLabel4.Location = New System.Drawing.Point(4, 24)
        Me.UltraLabel4.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.UltraLabel4.Name = "UltraLabel4"
        Me.UltraLabel4.Size = New System.Drawing.Size(424, 14)
        Me.UltraLabel4.TabIndex = 7
        Me.UltraLabel4.Values.Text = "Total Size:"
        '
        'KryptonHeader2
        '
        Me.KryptonHeader2.Dock = System.Windows.Forms.DockStyle.Top
        Me.KryptonHeader2.Location = New System.Drawing.Point(4, 4)
        Me.KryptonHeader2.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.KryptonHeader2.Name = "KryptonHeader2"
        Me.KryptonHeader2.Size = New System.Drawing.Size(424, 20)
        Me.KryptonHeader2.TabIndex = 0
        Me.KryptonHeader2.Values.Description = " "
        Me.KryptonHeader2.Values.Heading = "Performance Statistics"
        Me.KryptonHeader2.Values.Image = My.Resources.Resources.all_reports_16
        '
        'KryptonManager
        '
        Me.KryptonManager.GlobalPalette = Me.KryptonPalette
        Me.KryptonManager.GlobalPaletteMode = ComponentFactory.Krypton.Toolkit.PaletteModeManager.Custom
        '
        'KryptonPalette
        '
        Me.KryptonPalette.BasePaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2007Blue
        Me.KryptonPalette.BaseRenderMode = ComponentFactory.Krypton.Toolkit.RendererMode.Office2010
        Me.KryptonPalette.ButtonStyles.ButtonCommon.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonPalette.Common.StateCommon.Content.LongText.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonPalette.Common.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonPalette.HeaderStyles.HeaderCommon.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'headerMain
        '
        Me.headerMain.AutoSize = False
        Me.headerMain.ButtonSpecs.AddRange(New ComponentFactory.Krypton.Toolkit.ButtonSpecAny() {Me.btnHideForm, Me.btnExpandShrink, Me.btnTopMost})
        Me.headerMain.Dock = System.Windows.Forms.DockStyle.Top
        Me.headerMain.HeaderStyle = ComponentFactory.Krypton.Toolkit.HeaderStyle.Custom1
        Me.headerMain.Location = New System.Drawing.Point(0, 0)
        Me.headerMain.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.headerMain.MaximumSize = New System.Drawing.Size(800, 483)
        Me.headerMain.Name = "headerMain"
        Me.headerMain.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2007Blue
        Me.headerMain.Size = New System.Drawing.Size(800, 24)
        Me.headerMain.StateCommon.Back.ColorAngle = -90.0!
        Me.headerMain.StateCommon.Border.Draw = ComponentFactory.Krypton.Toolkit.InheritBool.[False]
        Me.headerMain.StateCommon.Border.DrawBorders = ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.BottomLeftRight
        Me.headerMain.StateCommon.Content.LongText.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.headerMain.StateCommon.Content.Padding = New System.Windows.Forms.Padding(0)
        Me.headerMain.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.headerMain.TabIndex = 16
        Me.headerMain.Values.Description = "0 bps"
        Me.headerMain.Values.Heading = "User"
        Me.headerMain.Values.Image = Nothing
        '
        'btnHideForm
        '
        Me.btnHideForm.Type = ComponentFactory.Krypton.Toolkit.PaletteButtonSpecStyle.Context
        Me.btnHideForm.UniqueName = "5E3C31601E544B21B5BC90F1E719263B"
        Me.btnHideForm.Visible = False
        '
        'btnExpandShrink
        '
        Me.btnExpandShrink.Type = ComponentFactory.Krypton.Toolkit.PaletteButtonSpecStyle.ArrowUp
        Me.btnExpandShrink.UniqueName = "E68F0D030D7E4F2B42B1E984EB2BB24E"
        Me.btnExpandShrink.Visible = False
        '
        'btnTopMost
        '
        Me.btnTopMost.Type = ComponentFactory.Krypton.Toolkit.PaletteButtonSpecStyle.PinVertical
        Me.btnTopMost.UniqueName = "4B20BA46BFAB4F777095E4E7F0E8164D"
        Me.btnTopMost.Visible = False
        '
        'KryptonPanel2
        '
        Me.KryptonPanel2.Controls.Add(Me.KryptonPanel)
        Me.KryptonPanel2.Controls.Add(Me.KryptonPanel1)
        Me.KryptonPanel2.Controls.Add(Me.KryptonPanel3)
        Me.KryptonPanel2.Controls.Add(Me.UltraLabel1)
        Me.KryptonPanel2.Controls.Add(Me.btnCancel)
        Me.KryptonPanel2.Controls.Add(Me.UltraLabel5)
        Me.KryptonPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.KryptonPanel2.Location = New System.Drawing.Point(0, 47)
        Me.KryptonPanel2.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.KryptonPanel2.Name = "KryptonPanel2"
        Me.KryptonPanel2.Padding = New System.Windows.Forms.Padding(2, 0, 2, 5)
        Me.KryptonPanel2.Size = New System.Drawing.Size(800, 378)
        Me.KryptonPanel2.TabIndex = 17
        '
        'KryptonPanel
        '
        Me.KryptonPanel.Controls.Add(Me.lblTargetDataBase)
        Me.KryptonPanel.Controls.Add(Me.TargetExchangeSvr)
        Me.KryptonPanel.Controls.Add(Me.SourceExchangesvr)
        Me.KryptonPanel.Controls.Add(Me.lblMergeType)
        Me.KryptonPanel.Controls.Add(Me.lblDryRunMode)
        Me.KryptonPanel.Controls.Add(Me.lblMigType)
        Me.KryptonPanel.Controls.Add(Me.lblStartTime)
        Me.KryptonPanel.Controls.Add(Me.UltraLabel2)
        Me.KryptonPanel.Controls.Add(Me.KryptonHeader3)
        Me.KryptonPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.KryptonPanel.Location = New System.Drawing.Point(2, 3)
        Me.KryptonPanel.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.KryptonPanel.Name = "KryptonPanel"
        Me.KryptonPanel.Padding = New System.Windows.Forms.Padding(4, 7, 4, 4)
        Me.KryptonPanel.Size = New System.Drawing.Size(337, 177)
        Me.KryptonPanel.StateCommon.Color1 = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.KryptonPanel.StateCommon.ImageStyle = ComponentFactory.Krypton.Toolkit.PaletteImageStyle.TileFlipXY
        Me.KryptonPanel.StateNormal.Color1 = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.KryptonPanel.TabIndex = 16
        '
        'lblTargetDataBase
        '
        Me.lblTargetDataBase.AutoSize = False
        Me.lblTargetDataBase.BackColor = System.Drawing.Color.FromArgb(CType(CType(187, Byte), Integer), CType(CType(206, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.lblTargetDataBase.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblTargetDataBase.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTargetDataBase.Location = New System.Drawing.Point(4, 140)
        Me.lblTargetDataBase.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.lblTargetDataBase.Name = "lblTargetDataBase"
        Me.lblTargetDataBase.Size = New System.Drawing.Size(329, 19)
        Me.lblTargetDataBase.TabIndex = 28
        Me.lblTargetDataBase.Tag = ""
        Me.lblTargetDataBase.Values.Text = "Target Database: "
        '
        'TargetExchangeSvr
        '
        Me.TargetExchangeSvr.BackColor = System.Drawing.Color.FromArgb(CType(CType(187, Byte), Integer), CType(CType(206, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.TargetExchangeSvr.Dock = System.Windows.Forms.DockStyle.Top
        Me.TargetExchangeSvr.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TargetExchangeSvr.Location = New System.Drawing.Point(4, 126)
        Me.TargetExchangeSvr.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.TargetExchangeSvr.Name = "TargetExchangeSvr"
        Me.TargetExchangeSvr.Size = New System.Drawing.Size(329, 14)
        Me.TargetExchangeSvr.TabIndex = 25
        Me.TargetExchangeSvr.Values.Text = "Target Exchange Server:"
        '
        'SourceExchangesvr
        '
        Me.SourceExchangesvr.BackColor = System.Drawing.Color.FromArgb(CType(CType(187, Byte), Integer), CType(CType(206, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.SourceExchangesvr.Dock = System.Windows.Forms.DockStyle.Top
        Me.SourceExchangesvr.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SourceExchangesvr.Location = New System.Drawing.Point(4, 112)
        Me.SourceExchangesvr.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.SourceExchangesvr.Name = "SourceExchangesvr"
        Me.SourceExchangesvr.Size = New System.Drawing.Size(329, 14)
        Me.SourceExchangesvr.TabIndex = 23
        Me.SourceExchangesvr.Values.Text = "Source Exchange Server:"
        '
        'lblMergeType
        '
        Me.lblMergeType.AutoSize = False
        Me.lblMergeType.BackColor = System.Drawing.Color.FromArgb(CType(CType(187, Byte), Integer), CType(CType(206, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.lblMergeType.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblMergeType.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMergeType.Location = New System.Drawing.Point(4, 93)
        Me.lblMergeType.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.lblMergeType.Name = "lblMergeType"
        Me.lblMergeType.Size = New System.Drawing.Size(329, 19)
        Me.lblMergeType.TabIndex = 29
        Me.lblMergeType.Tag = ""
        Me.lblMergeType.Values.Text = "Target mailbox provision type: "
        '
        'lblDryRunMode
        '
        Me.lblDryRunMode.AutoSize = False
        Me.lblDryRunMode.BackColor = System.Drawing.Color.FromArgb(CType(CType(187, Byte), Integer), CType(CType(206, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.lblDryRunMode.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblDryRunMode.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDryRunMode.Location = New System.Drawing.Point(4, 74)
        Me.lblDryRunMode.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.lblDryRunMode.Name = "lblDryRunMode"
        Me.lblDryRunMode.Size = New System.Drawing.Size(329, 19)
        Me.lblDryRunMode.TabIndex = 21
        Me.lblDryRunMode.Tag = ""
        Me.lblDryRunMode.Values.ExtraText = "Production Mode"
        Me.lblDryRunMode.Values.Text = "Operating Mode: "
        '
        'lblMigType
        '
        Me.lblMigType.AutoSize = False
        Me.lblMigType.BackColor = System.Drawing.Color.FromArgb(CType(CType(187, Byte), Integer), CType(CType(206, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.lblMigType.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblMigType.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMigType.Location = New System.Drawing.Point(4, 55)
        Me.lblMigType.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.lblMigType.Name = "lblMigType"
        Me.lblMigType.Size = New System.Drawing.Size(329, 19)
        Me.lblMigType.TabIndex = 27
        Me.lblMigType.Tag = ""
        Me.lblMigType.Values.ExtraText = "Cross-Forest"
        Me.lblMigType.Values.Text = "Migration Type: "
        '
        'lblStartTime
        '
        Me.lblStartTime.BackColor = System.Drawing.Color.FromArgb(CType(CType(187, Byte), Integer), CType(CType(206, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.lblStartTime.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblStartTime.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStartTime.Location = New System.Drawing.Point(4, 41)
        Me.lblStartTime.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.lblStartTime.Name = "lblStartTime"
        Me.lblStartTime.Size = New System.Drawing.Size(329, 14)
        Me.lblStartTime.TabIndex = 6
        Me.lblStartTime.Values.Text = "1/1/2001"
        '
        'UltraLabel2
        '
        Me.UltraLabel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(187, Byte), Integer), CType(CType(206, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.UltraLabel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraLabel2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UltraLabel2.Location = New System.Drawing.Point(4, 27)
        Me.UltraLabel2.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.UltraLabel2.Name = "UltraLabel2"
        Me.UltraLabel2.Size = New System.Drawing.Size(329, 14)
        Me.UltraLabel2.TabIndex = 5
        Me.UltraLabel2.Values.Text = "Start Time:"
        '
        'KryptonHeader3
        '
        Me.KryptonHeader3.Dock = System.Windows.Forms.DockStyle.Top
        Me.KryptonHeader3.Location = New System.Drawing.Point(4, 7)
        Me.KryptonHeader3.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.KryptonHeader3.Name = "KryptonHeader3"
        Me.KryptonHeader3.Size = New System.Drawing.Size(329, 20)
        Me.KryptonHeader3.TabIndex = 22
        Me.KryptonHeader3.Values.Description = " "
        Me.KryptonHeader3.Values.Heading = "Operating information"
        Me.KryptonHeader3.Values.Image = My.Resources.Resources.collectdata16
        '
        'KryptonPanel1
        '
        Me.KryptonPanel1.Controls.Add(Me.lblstatus)
        Me.KryptonPanel1.Controls.Add(Me.KryptonLabel1)
        Me.KryptonPanel1.Controls.Add(Me.lblfolderName)
        Me.KryptonPanel1.Controls.Add(Me.lblCurrentFolder)
        Me.KryptonPanel1.Controls.Add(Me.KryptonHeader4)
        Me.KryptonPanel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.KryptonPanel1.Location = New System.Drawing.Point(2, 180)
        Me.KryptonPanel1.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.KryptonPanel1.Name = "KryptonPanel1"
        Me.KryptonPanel1.Padding = New System.Windows.Forms.Padding(8, 7, 8, 7)
        Me.KryptonPanel1.PanelBackStyle = ComponentFactory.Krypton.Toolkit.PaletteBackStyle.PanelClient
        Me.KryptonPanel1.Size = New System.Drawing.Size(337, 161)
        Me.KryptonPanel1.StateCommon.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.Dashed
        Me.KryptonPanel1.StateNormal.Color1 = System.Drawing.Color.Transparent
        Me.KryptonPanel1.TabIndex = 4
        '
        'lblstatus
        '
        Me.lblstatus.AutoSize = False
        Me.lblstatus.BackColor = System.Drawing.Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(254, Byte), Integer))
        Me.lblstatus.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblstatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblstatus.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.lblstatus.Location = New System.Drawing.Point(8, 100)
        Me.lblstatus.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblstatus.Name = "lblstatus"
        Me.lblstatus.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2007Blue
        Me.lblstatus.Size = New System.Drawing.Size(321, 54)
        Me.lblstatus.StateCommon.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'KryptonLabel1
        '
        Me.KryptonLabel1.AutoSize = False
        Me.KryptonLabel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.KryptonLabel1.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.ToolTip
        Me.KryptonLabel1.Location = New System.Drawing.Point(8, 86)
        Me.KryptonLabel1.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.KryptonLabel1.Name = "KryptonLabel1"
        Me.KryptonLabel1.Size = New System.Drawing.Size(321, 14)
        Me.KryptonLabel1.TabIndex = 9
        Me.KryptonLabel1.Values.Text = "Last log event:"
        '
        'lblfolderName
        '
        Me.lblfolderName.AutoSize = False
        Me.lblfolderName.BackColor = System.Drawing.Color.FromArgb(CType(CType(187, Byte), Integer), CType(CType(206, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.lblfolderName.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblfolderName.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblfolderName.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.lblfolderName.Location = New System.Drawing.Point(8, 46)
        Me.lblfolderName.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblfolderName.Name = "lblfolderName"
        Me.lblfolderName.Size = New System.Drawing.Size(321, 40)
        '
        'lblCurrentFolder
        '
        Me.lblCurrentFolder.AutoSize = False
        Me.lblCurrentFolder.BackColor = System.Drawing.Color.FromArgb(CType(CType(187, Byte), Integer), CType(CType(206, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.lblCurrentFolder.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblCurrentFolder.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCurrentFolder.Location = New System.Drawing.Point(8, 27)
        Me.lblCurrentFolder.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.lblCurrentFolder.Name = "lblCurrentFolder"
        Me.lblCurrentFolder.Size = New System.Drawing.Size(321, 19)
        Me.lblCurrentFolder.TabIndex = 13
        Me.lblCurrentFolder.Tag = ""
        Me.lblCurrentFolder.Values.Text = "Current Mailbox Folder:"
        '
        'KryptonHeader4
        '
        Me.KryptonHeader4.Dock = System.Windows.Forms.DockStyle.Top
        Me.KryptonHeader4.Location = New System.Drawing.Point(8, 7)
        Me.KryptonHeader4.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.KryptonHeader4.Name = "KryptonHeader4"
        Me.KryptonHeader4.Size = New System.Drawing.Size(321, 20)
        Me.KryptonHeader4.TabIndex = 10
        Me.KryptonHeader4.Values.Description = " "
        Me.KryptonHeader4.Values.Heading = "Operating status"
        Me.KryptonHeader4.Values.Image = My.Resources.Resources.AssessmentReport16
        '
        'KryptonPanel3
        '
        Me.KryptonPanel3.Controls.Add(Me.UltraTabControl1)
        Me.KryptonPanel3.Dock = System.Windows.Forms.DockStyle.Right
        Me.KryptonPanel3.Location = New System.Drawing.Point(339, 3)
        Me.KryptonPanel3.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.KryptonPanel3.Name = "KryptonPanel3"
        Me.KryptonPanel3.Padding = New System.Windows.Forms.Padding(1)
        Me.KryptonPanel3.Size = New System.Drawing.Size(459, 338)
        Me.KryptonPanel3.StateCommon.Color1 = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.KryptonPanel3.StateCommon.Color2 = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.KryptonPanel3.StateNormal.Color1 = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.KryptonPanel3.StateNormal.Color2 = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.KryptonPanel3.TabIndex = 20
        '
        'UltraTabControl1
        '
        Appearance2.FontData.BoldAsString = "False"
        Appearance2.FontData.Name = "Segoe UI"
        Appearance2.FontData.SizeInPoints = 9.0!
        Me.UltraTabControl1.Appearance = Appearance2
        Me.UltraTabControl1.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl1)
        Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl2)
        Me.UltraTabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UltraTabControl1.Location = New System.Drawing.Point(1, 1)
        Me.UltraTabControl1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.UltraTabControl1.Name = "UltraTabControl1"
        Me.UltraTabControl1.ScrollButtons = Infragistics.Win.UltraWinTabs.TabScrollButtons.None
        Me.UltraTabControl1.SharedControlsPage = Me.UltraTabSharedControlsPage1
        Me.UltraTabControl1.Size = New System.Drawing.Size(457, 336)
        Me.UltraTabControl1.Style = Infragistics.Win.UltraWinTabControl.UltraTabControlStyle.IE8
        Me.UltraTabControl1.TabIndex = 18
        Me.UltraTabControl1.TabOrientation = Infragistics.Win.UltraWinTabs.TabOrientation.RightTop
        UltraTab1.TabPage = Me.UltraTabPageControl1
        UltraTab1.Text = "Mailbox content statistics"
        UltraTab2.TabPage = Me.UltraTabPageControl2
        UltraTab2.Text = "Performance statistics"
        Me.UltraTabControl1.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab1, UltraTab2})
        Me.UltraTabControl1.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        Me.UltraTabControl1.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraTabControl1.ViewStyle = Infragistics.Win.UltraWinTabControl.ViewStyle.Office2003
        '
        'UltraTabSharedControlsPage1
        '
        Me.UltraTabSharedControlsPage1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabSharedControlsPage1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        Me.UltraTabSharedControlsPage1.Size = New System.Drawing.Size(432, 334)
        '
        'UltraLabel1
        '
        Appearance3.BackColor = System.Drawing.Color.FromArgb(CType(CType(167, Byte), Integer), CType(CType(201, Byte), Integer), CType(CType(240, Byte), Integer))
        Appearance3.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(167, Byte), Integer), CType(CType(201, Byte), Integer), CType(CType(240, Byte), Integer))
        Appearance3.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Me.UltraLabel1.Appearance = Appearance3
        Me.UltraLabel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.UltraLabel1.Location = New System.Drawing.Point(2, 341)
        Me.UltraLabel1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.UltraLabel1.Name = "UltraLabel1"
        Me.UltraLabel1.Size = New System.Drawing.Size(796, 7)
        Me.UltraLabel1.TabIndex = 21
        Me.UltraLabel1.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'btnCancel
        '
        Me.btnCancel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btnCancel.Location = New System.Drawing.Point(2, 348)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(796, 25)
        Me.btnCancel.TabIndex = 14
        Me.btnCancel.Values.Text = "Cancel Migration"
        '
        'UltraLabel5
        '
        Appearance4.BackColor = System.Drawing.Color.FromArgb(CType(CType(167, Byte), Integer), CType(CType(201, Byte), Integer), CType(CType(240, Byte), Integer))
        Appearance4.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(167, Byte), Integer), CType(CType(201, Byte), Integer), CType(CType(240, Byte), Integer))
        Appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Me.UltraLabel5.Appearance = Appearance4
        Me.UltraLabel5.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraLabel5.Location = New System.Drawing.Point(2, 0)
        Me.UltraLabel5.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.UltraLabel5.Name = "UltraLabel5"
        Me.UltraLabel5.Size = New System.Drawing.Size(796, 3)
        Me.UltraLabel5.TabIndex = 22
        Me.UltraLabel5.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'UltraStatusBar1
        '
        Appearance5.FontData.Name = "MS Reference Sans Serif"
        Appearance5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.UltraStatusBar1.Appearance = Appearance5
        Me.UltraStatusBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraStatusBar1.Location = New System.Drawing.Point(0, 24)
        Me.UltraStatusBar1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.UltraStatusBar1.Name = "UltraStatusBar1"
        UltraStatusPanel1.Key = "status"
        UltraStatusPanel1.Width = 625
        Appearance6.Image = My.Resources.Resources.navigate_down
        UltraStatusPanel2.Appearance = Appearance6
        UltraStatusPanel2.Key = "Min"
        UltraStatusPanel2.Style = Infragistics.Win.UltraWinStatusBar.PanelStyle.Button
        UltraStatusPanel2.Text = "Double-Click to hide ->"
        UltraStatusPanel2.ToolTipText = "Minimize window"
        UltraStatusPanel2.Width = 150
        Appearance7.Image = My.Resources.Resources.DrawingPin1_Blue
        UltraStatusPanel3.Appearance = Appearance7
        UltraStatusPanel3.Key = "pin"
        UltraStatusPanel3.Style = Infragistics.Win.UltraWinStatusBar.PanelStyle.Button
        UltraStatusPanel3.ToolTipText = "Always on top"
        UltraStatusPanel3.Width = 20
        Me.UltraStatusBar1.Panels.AddRange(New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel() {UltraStatusPanel1, UltraStatusPanel2, UltraStatusPanel3})
        Me.UltraStatusBar1.Size = New System.Drawing.Size(800, 23)
        Me.UltraStatusBar1.SizeGripVisible = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraStatusBar1.TabIndex = 18
        Me.UltraStatusBar1.TabStop = True
        Me.UltraStatusBar1.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        Me.UltraStatusBar1.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraStatusBar1.ViewStyle = Infragistics.Win.UltraWinStatusBar.ViewStyle.Office2003
        '
        'MsgPerSec
        '
        Me.MsgPerSec.WorkerReportsProgress = True
        Me.MsgPerSec.WorkerSupportsCancellation = True
        '
        'FrmUI
        '
        Me.AllowButtonSpecToolTips = True
        Me.AllowFormChrome = False
        Me.AutoScaleDimensions = New System.Drawing.SizeF(5.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(800, 425)
        Me.ControlBox = False
        Me.Controls.Add(Me.KryptonPanel2)
        Me.Controls.Add(Me.UltraStatusBar1)
        Me.Controls.Add(Me.headerMain)
        Me.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.MaximumSize = New System.Drawing.Size(800, 425)
        Me.MinimumSize = New System.Drawing.Size(800, 425)
        Me.Name = "FrmUI"
        Me.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2007Blue
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StateActive.Header.Back.Color1 = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.StateCommon.Header.Back.Color1 = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.StateInactive.Back.Color1 = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.StateInactive.Border.Color1 = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.StateInactive.Border.DrawBorders = ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.All
        Me.StateInactive.Header.Back.Color1 = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Text = "Mailbox Migrator Process"
        Me.TextExtra = ""
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        Me.UltraTabPageControl1.ResumeLayout(False)
        CType(Me.KryptonPanel5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonPanel5.ResumeLayout(False)
        Me.KryptonPanel5.PerformLayout()
        CType(Me.StatsChart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabPageControl2.ResumeLayout(False)
        CType(Me.KryptonPanel4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonPanel4.ResumeLayout(False)
        Me.KryptonPanel4.PerformLayout()
        CType(Me.KryptonPanel2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonPanel2.ResumeLayout(False)
        CType(Me.KryptonPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonPanel.ResumeLayout(False)
        Me.KryptonPanel.PerformLayout()
        CType(Me.KryptonPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonPanel1.ResumeLayout(False)
        Me.KryptonPanel1.PerformLayout()
        CType(Me.KryptonPanel3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonPanel3.ResumeLayout(False)
        CType(Me.UltraTabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabControl1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
