<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmReport
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim ReportDataSource1 As Microsoft.Reporting.WinForms.ReportDataSource = New Microsoft.Reporting.WinForms.ReportDataSource()
        Dim ReportDataSource2 As Microsoft.Reporting.WinForms.ReportDataSource = New Microsoft.Reporting.WinForms.ReportDataSource()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmReport))
        Me.DsDetailBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.DsMigData = New Global.DsMigData()
        Me.Top10BindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.ReportViewer1 = New Microsoft.Reporting.WinForms.ReportViewer()
        CType(Me.DsDetailBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DsMigData, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Top10BindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DsDetailBindingSource
        '
        Me.DsDetailBindingSource.DataMember = "DsDetail"
        Me.DsDetailBindingSource.DataSource = Me.DsMigData
        '
        'DsMigData
        '
        Me.DsMigData.DataSetName = "DsMigData"
        Me.DsMigData.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        '
        'Top10BindingSource
        '
        Me.Top10BindingSource.DataMember = "Top10"
        Me.Top10BindingSource.DataSource = Me.DsMigData
        '
        'ReportViewer1
        '
        Me.ReportViewer1.Dock = System.Windows.Forms.DockStyle.Fill
        ReportDataSource1.Name = "DsMigData_DsDetail"
        ReportDataSource1.Value = Me.DsDetailBindingSource
        ReportDataSource2.Name = "DsMigData_Top10"
        ReportDataSource2.Value = Me.Top10BindingSource
        Me.ReportViewer1.LocalReport.DataSources.Add(ReportDataSource1)
        Me.ReportViewer1.LocalReport.DataSources.Add(ReportDataSource2)
        Me.ReportViewer1.LocalReport.DisplayName = "Migration Batch Detail Report"
        Me.ReportViewer1.LocalReport.ReportEmbeddedResource = ".RptDetail.rdlc"
        Me.ReportViewer1.Location = New System.Drawing.Point(5, 5)
        Me.ReportViewer1.Name = "ReportViewer1"
        Me.ReportViewer1.PromptAreaCollapsed = True
        Me.ReportViewer1.ShowCredentialPrompts = False
        Me.ReportViewer1.ShowParameterPrompts = False
        Me.ReportViewer1.ShowPromptAreaButton = False
        Me.ReportViewer1.ShowRefreshButton = False
        Me.ReportViewer1.Size = New System.Drawing.Size(1117, 601)
        Me.ReportViewer1.TabIndex = 0
        Me.ReportViewer1.ZoomMode = Microsoft.Reporting.WinForms.ZoomMode.PageWidth
        '
        'FrmReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1127, 611)
        Me.Controls.Add(Me.ReportViewer1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FrmReport"
        Me.Padding = New System.Windows.Forms.Padding(5)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Migration Console Report Viewer"
        Me.TopMost = True
        CType(Me.DsDetailBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DsMigData, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Top10BindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents DsDetailBindingSource As BindingSource
    Friend WithEvents DsMigData As Global.DsMigData
    Friend WithEvents Top10BindingSource As BindingSource
    Friend WithEvents ReportViewer1 As Microsoft.Reporting.WinForms.ReportViewer
End Class
