<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLicenseChooser
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.grpMain = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me.btnClose = New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup()
        Me.btnRefresh = New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup()
        Me.gridLicenses = New ComponentFactory.Krypton.Toolkit.KryptonDataGridView()
        Me.colLicenseName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colAvailable = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.grpMain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpMain.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpMain.Panel.SuspendLayout()
        Me.grpMain.SuspendLayout()
        CType(Me.gridLicenses, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpMain
        '
        Me.grpMain.ButtonSpecs.AddRange(New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup() {Me.btnClose, Me.btnRefresh})
        Me.grpMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpMain.Location = New System.Drawing.Point(0, 0)
        Me.grpMain.Name = "grpMain"
        Me.grpMain.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2010Silver
        '
        'grpMain.Panel
        '
        Me.grpMain.Panel.Controls.Add(Me.gridLicenses)
        Me.grpMain.Size = New System.Drawing.Size(435, 235)
        Me.grpMain.TabIndex = 1
        Me.grpMain.ValuesPrimary.Heading = "Choose the License to assign..."
        Me.grpMain.ValuesPrimary.Image = Nothing
        Me.grpMain.ValuesSecondary.Heading = ""
        '
        'btnClose
        '
        Me.btnClose.HeaderLocation = ComponentFactory.Krypton.Toolkit.HeaderLocation.SecondaryHeader
        Me.btnClose.Text = "&Close and Select"
        Me.btnClose.UniqueName = "F195B974D2844A9EA99B1FF7502B3318"
        '
        'btnRefresh
        '
        Me.btnRefresh.Edge = ComponentFactory.Krypton.Toolkit.PaletteRelativeEdgeAlign.Inherit
        Me.btnRefresh.HeaderLocation = ComponentFactory.Krypton.Toolkit.HeaderLocation.SecondaryHeader
        Me.btnRefresh.Text = "Refresh Counts"
        Me.btnRefresh.UniqueName = "3A1A3313060F455D698E8F447AB40979"
        '
        'gridLicenses
        '
        Me.gridLicenses.AllowUserToAddRows = False
        Me.gridLicenses.AllowUserToDeleteRows = False
        Me.gridLicenses.AllowUserToResizeRows = False
        Me.gridLicenses.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.gridLicenses.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.gridLicenses.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colLicenseName, Me.colAvailable})
        Me.gridLicenses.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridLicenses.GridStyles.Style = ComponentFactory.Krypton.Toolkit.DataGridViewStyle.Mixed
        Me.gridLicenses.GridStyles.StyleBackground = ComponentFactory.Krypton.Toolkit.PaletteBackStyle.GridBackgroundSheet
        Me.gridLicenses.Location = New System.Drawing.Point(0, 0)
        Me.gridLicenses.MultiSelect = False
        Me.gridLicenses.Name = "gridLicenses"
        Me.gridLicenses.ReadOnly = True
        Me.gridLicenses.RowHeadersVisible = False
        Me.gridLicenses.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.gridLicenses.Size = New System.Drawing.Size(433, 176)
        Me.gridLicenses.TabIndex = 0
        '
        'colLicenseName
        '
        Me.colLicenseName.HeaderText = "Name"
        Me.colLicenseName.Name = "colLicenseName"
        Me.colLicenseName.ReadOnly = True
        '
        'colAvailable
        '
        Me.colAvailable.HeaderText = "Available"
        Me.colAvailable.Name = "colAvailable"
        Me.colAvailable.ReadOnly = True
        '
        'frmLicenseChooser
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(435, 235)
        Me.ControlBox = False
        Me.Controls.Add(Me.grpMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLicenseChooser"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Office 365 License Chooser"
        CType(Me.grpMain.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpMain.Panel.ResumeLayout(False)
        CType(Me.grpMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpMain.ResumeLayout(False)
        CType(Me.gridLicenses, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents grpMain As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Private WithEvents gridLicenses As ComponentFactory.Krypton.Toolkit.KryptonDataGridView
    Friend WithEvents colLicenseName As DataGridViewTextBoxColumn
    Friend WithEvents colAvailable As DataGridViewTextBoxColumn
    Friend WithEvents btnClose As ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup
    Friend WithEvents btnRefresh As ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup
End Class
