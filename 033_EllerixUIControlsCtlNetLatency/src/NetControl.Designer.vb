<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class NetControl
	Inherits System.Windows.Forms.UserControl

	'UserControl overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		Try
			If disposing Then
				If components IsNot Nothing Then components.Dispose()
				If _parentForm IsNot Nothing Then
					RemoveHandler _parentForm.FormClosing, AddressOf Handler_ParentFormClosing
				End If
				_parentForm = Nothing
			End If
		Finally
			MyBase.Dispose(disposing)
		End Try
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Dim ChartArea1 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
		Dim Series1 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
		Dim UltraTab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
		Dim UltraTab2 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
		Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
		Me.Chart1 = New System.Windows.Forms.DataVisualization.Charting.Chart()
		Me.UltraTabPageControl2 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
		Me.LvLatencyEvents = New System.Windows.Forms.ListView()
		Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
		Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
		Me.NetLatency = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
		Me.ButtonSpecHeaderGroup1 = New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup()
		Me.ButExpand = New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup()
		Me.ButCollapse = New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup()
		Me.UltraTabControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabControl()
		Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage()
		Me.lbllastNetMessage = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
		Me.LblICMPLatency = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
		Me.LblICMPAttempts = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
		Me.lblhostname = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
		Me.MainWorker = New System.ComponentModel.BackgroundWorker()
		Me.UltraTabPageControl1.SuspendLayout()
		CType(Me.Chart1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.UltraTabPageControl2.SuspendLayout()
		CType(Me.NetLatency, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.NetLatency.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.NetLatency.Panel.SuspendLayout()
		Me.NetLatency.SuspendLayout()
		CType(Me.UltraTabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.UltraTabControl1.SuspendLayout()
		Me.SuspendLayout()
		'
		'UltraTabPageControl1
		'
		Me.UltraTabPageControl1.Controls.Add(Me.Chart1)
		Me.UltraTabPageControl1.Location = New System.Drawing.Point(1, 22)
		Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
		Me.UltraTabPageControl1.Size = New System.Drawing.Size(399, 93)
		'
		'Chart1
		'
		Me.Chart1.BorderlineWidth = 0
		ChartArea1.AlignmentOrientation = System.Windows.Forms.DataVisualization.Charting.AreaAlignmentOrientations.Horizontal
		ChartArea1.Area3DStyle.LightStyle = System.Windows.Forms.DataVisualization.Charting.LightStyle.Realistic
		ChartArea1.Name = "ChartArea1"
		Me.Chart1.ChartAreas.Add(ChartArea1)
		Me.Chart1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Chart1.Location = New System.Drawing.Point(0, 0)
		Me.Chart1.Name = "Chart1"
		Me.Chart1.Padding = New System.Windows.Forms.Padding(3)
		Me.Chart1.Palette = System.Windows.Forms.DataVisualization.Charting.ChartColorPalette.Bright
		Series1.BorderColor = System.Drawing.Color.Green
		Series1.BorderWidth = 3
		Series1.ChartArea = "ChartArea1"
		Series1.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Spline
		Series1.LabelBackColor = System.Drawing.Color.White
		Series1.MarkerSize = 2
		Series1.MarkerStyle = System.Windows.Forms.DataVisualization.Charting.MarkerStyle.Circle
		Series1.Name = "Series1"
		Series1.ToolTip = "#VAL{N0} #VALX"
		Series1.XValueType = System.Windows.Forms.DataVisualization.Charting.ChartValueType.DateTime
		Me.Chart1.Series.Add(Series1)
		Me.Chart1.Size = New System.Drawing.Size(399, 93)
		Me.Chart1.TabIndex = 1
		Me.Chart1.Text = "Chart1"
		'
		'UltraTabPageControl2
		'
		Me.UltraTabPageControl2.Controls.Add(Me.LvLatencyEvents)
		Me.UltraTabPageControl2.Location = New System.Drawing.Point(-10000, -10000)
		Me.UltraTabPageControl2.Name = "UltraTabPageControl2"
		Me.UltraTabPageControl2.Size = New System.Drawing.Size(146, 5)
		'
		'LvLatencyEvents
		'
		Me.LvLatencyEvents.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
		Me.LvLatencyEvents.Dock = System.Windows.Forms.DockStyle.Fill
		Me.LvLatencyEvents.FullRowSelect = True
		Me.LvLatencyEvents.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
		Me.LvLatencyEvents.Location = New System.Drawing.Point(0, 0)
		Me.LvLatencyEvents.MultiSelect = False
		Me.LvLatencyEvents.Name = "LvLatencyEvents"
		Me.LvLatencyEvents.Size = New System.Drawing.Size(146, 5)
		Me.LvLatencyEvents.Sorting = System.Windows.Forms.SortOrder.Descending
		Me.LvLatencyEvents.TabIndex = 0
		Me.LvLatencyEvents.UseCompatibleStateImageBehavior = False
		Me.LvLatencyEvents.View = System.Windows.Forms.View.Details
		'
		'ColumnHeader1
		'
		Me.ColumnHeader1.Text = "Date Time"
		Me.ColumnHeader1.Width = 250
		'
		'ColumnHeader2
		'
		Me.ColumnHeader2.Text = "Time in Ms"
		Me.ColumnHeader2.Width = 120
		'
		'NetLatency
		'
		Me.NetLatency.ButtonSpecs.AddRange(New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup() {Me.ButtonSpecHeaderGroup1, Me.ButExpand, Me.ButCollapse})
		Me.NetLatency.Collapsed = True
		Me.NetLatency.Dock = System.Windows.Forms.DockStyle.Fill
		Me.NetLatency.HeaderStylePrimary = ComponentFactory.Krypton.Toolkit.HeaderStyle.Secondary
		Me.NetLatency.Location = New System.Drawing.Point(0, 0)
		Me.NetLatency.Name = "NetLatency"
		Me.NetLatency.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2007Blue
		'
		'NetLatency.Panel
		'
		Me.NetLatency.Panel.Controls.Add(Me.UltraTabControl1)
		Me.NetLatency.Panel.Controls.Add(Me.lbllastNetMessage)
		Me.NetLatency.Panel.Controls.Add(Me.LblICMPLatency)
		Me.NetLatency.Panel.Controls.Add(Me.LblICMPAttempts)
		Me.NetLatency.Panel.Controls.Add(Me.lblhostname)
		Me.NetLatency.Panel.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
		Me.NetLatency.Size = New System.Drawing.Size(403, 25)
		Me.NetLatency.StateNormal.HeaderPrimary.Content.LongText.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.NetLatency.StateNormal.HeaderPrimary.Content.ShortText.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.NetLatency.TabIndex = 0
		Me.NetLatency.ValuesPrimary.Description = "0/0"
		Me.NetLatency.ValuesPrimary.Heading = "Network Latency"
		Me.NetLatency.ValuesPrimary.Image = My.Resources.Resources.all_reports_16
		Me.NetLatency.ValuesPrimary.ImageTransparentColor = System.Drawing.Color.Transparent
		Me.NetLatency.ValuesSecondary.Description = "0"
		Me.NetLatency.ValuesSecondary.Heading = "Latency Average"
		'
		'ButtonSpecHeaderGroup1
		'
		Me.ButtonSpecHeaderGroup1.Style = ComponentFactory.Krypton.Toolkit.PaletteButtonStyle.Cluster
		Me.ButtonSpecHeaderGroup1.Text = "..."
		Me.ButtonSpecHeaderGroup1.ToolTipTitle = "Set a notify threshold"
		Me.ButtonSpecHeaderGroup1.UniqueName = "900791DA91744CC59092621537727613"
		'
		'ButExpand
		'
		Me.ButExpand.ToolTipStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.SuperTip
		Me.ButExpand.ToolTipTitle = "Show Details"
		Me.ButExpand.Type = ComponentFactory.Krypton.Toolkit.PaletteButtonSpecStyle.WorkspaceRestore
		Me.ButExpand.UniqueName = "9312CF7B84A8447BB8904A01EA7E87B3"
		'
		'ButCollapse
		'
		Me.ButCollapse.ToolTipStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.SuperTip
		Me.ButCollapse.ToolTipTitle = "Collapse Details"
		Me.ButCollapse.Type = ComponentFactory.Krypton.Toolkit.PaletteButtonSpecStyle.WorkspaceRestore
		Me.ButCollapse.UniqueName = "B34D140AA21140BF8483D3D17D2264C9"
		'
		'UltraTabControl1
		'
		Me.UltraTabControl1.Controls.Add(Me.UltraTabSharedControlsPage1)
		Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl1)
		Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl2)
		Me.UltraTabControl1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.UltraTabControl1.Location = New System.Drawing.Point(0, 79)
		Me.UltraTabControl1.Name = "UltraTabControl1"
		Me.UltraTabControl1.SharedControlsPage = Me.UltraTabSharedControlsPage1
		Me.UltraTabControl1.Size = New System.Drawing.Size(401, 116)
		Me.UltraTabControl1.TabIndex = 4
		UltraTab1.TabPage = Me.UltraTabPageControl1
		UltraTab1.Text = "Latency Chart"
		UltraTab2.TabPage = Me.UltraTabPageControl2
		UltraTab2.Text = "Latency Events"
		Me.UltraTabControl1.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab1, UltraTab2})
		Me.UltraTabControl1.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
		Me.UltraTabControl1.ViewStyle = Infragistics.Win.UltraWinTabControl.ViewStyle.Office2007
		'
		'UltraTabSharedControlsPage1
		'
		Me.UltraTabSharedControlsPage1.Location = New System.Drawing.Point(-10000, -10000)
		Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
		Me.UltraTabSharedControlsPage1.Size = New System.Drawing.Size(399, 93)
		'
		'lbllastNetMessage
		'
		Me.lbllastNetMessage.Dock = System.Windows.Forms.DockStyle.Top
		Me.lbllastNetMessage.Location = New System.Drawing.Point(0, 65)
		Me.lbllastNetMessage.Name = "lbllastNetMessage"
		Me.lbllastNetMessage.Size = New System.Drawing.Size(401, 14)
		Me.lbllastNetMessage.TabIndex = 3
		Me.lbllastNetMessage.Values.ExtraText = "Not Started"
		Me.lbllastNetMessage.Values.Text = "Last network Status"
		'
		'LblICMPLatency
		'
		Me.LblICMPLatency.Dock = System.Windows.Forms.DockStyle.Top
		Me.LblICMPLatency.Location = New System.Drawing.Point(0, 51)
		Me.LblICMPLatency.Name = "LblICMPLatency"
		Me.LblICMPLatency.Size = New System.Drawing.Size(401, 14)
		Me.LblICMPLatency.TabIndex = 0
		Me.LblICMPLatency.Values.ExtraText = "0"
		Me.LblICMPLatency.Values.Text = "Last Latency"
		'
		'LblICMPAttempts
		'
		Me.LblICMPAttempts.Dock = System.Windows.Forms.DockStyle.Top
		Me.LblICMPAttempts.Location = New System.Drawing.Point(0, 37)
		Me.LblICMPAttempts.Name = "LblICMPAttempts"
		Me.LblICMPAttempts.Size = New System.Drawing.Size(401, 14)
		Me.LblICMPAttempts.TabIndex = 1
		Me.LblICMPAttempts.Values.ExtraText = "0"
		Me.LblICMPAttempts.Values.Text = "ICMP Attempts"
		'
		'lblhostname
		'
		Me.lblhostname.Dock = System.Windows.Forms.DockStyle.Top
		Me.lblhostname.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitlePanel
		Me.lblhostname.Location = New System.Drawing.Point(0, 3)
		Me.lblhostname.Name = "lblhostname"
		Me.lblhostname.Size = New System.Drawing.Size(401, 34)
		Me.lblhostname.StateNormal.LongText.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblhostname.StateNormal.ShortText.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblhostname.TabIndex = 2
		Me.lblhostname.Values.ExtraText = "127.0.0.0"
		Me.lblhostname.Values.Image = My.Resources.Resources.workstation_network
		Me.lblhostname.Values.Text = "HostName"
		'
		'MainWorker
		'
		Me.MainWorker.WorkerReportsProgress = True
		Me.MainWorker.WorkerSupportsCancellation = True
		'
		'NetControl
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.Controls.Add(Me.NetLatency)
		Me.DoubleBuffered = True
		Me.Name = "NetControl"
		Me.Size = New System.Drawing.Size(403, 25)
		Me.UltraTabPageControl1.ResumeLayout(False)
		CType(Me.Chart1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.UltraTabPageControl2.ResumeLayout(False)
		CType(Me.NetLatency.Panel, System.ComponentModel.ISupportInitialize).EndInit()
		Me.NetLatency.Panel.ResumeLayout(False)
		Me.NetLatency.Panel.PerformLayout()
		CType(Me.NetLatency, System.ComponentModel.ISupportInitialize).EndInit()
		Me.NetLatency.ResumeLayout(False)
		CType(Me.UltraTabControl1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.UltraTabControl1.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents NetLatency As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
	Friend WithEvents MainWorker As System.ComponentModel.BackgroundWorker
	Friend WithEvents LblICMPLatency As ComponentFactory.Krypton.Toolkit.KryptonLabel
	Friend WithEvents LblICMPAttempts As ComponentFactory.Krypton.Toolkit.KryptonLabel
	Friend WithEvents lblhostname As ComponentFactory.Krypton.Toolkit.KryptonLabel
	Friend WithEvents lbllastNetMessage As ComponentFactory.Krypton.Toolkit.KryptonLabel
	Friend WithEvents ButExpand As ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup
	Friend WithEvents ButCollapse As ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup
	Friend WithEvents Chart1 As System.Windows.Forms.DataVisualization.Charting.Chart
	Friend WithEvents ButtonSpecHeaderGroup1 As ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup
	Friend WithEvents UltraTabControl1 As Infragistics.Win.UltraWinTabControl.UltraTabControl
	Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
	Friend WithEvents UltraTabPageControl1 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
	Friend WithEvents UltraTabPageControl2 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
	Friend WithEvents LvLatencyEvents As System.Windows.Forms.ListView
	Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
	Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader

End Class
