Imports ComponentFactory.Krypton.Toolkit

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class pageTargetOnPremCacheLDAPAccount
    Inherits ctlPageTemplate

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(pageTargetOnPremCacheLDAPAccount))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.gridDCs = New ComponentFactory.Krypton.Toolkit.KryptonDataGridView()
        Me.colChecked = New ComponentFactory.Krypton.Toolkit.KryptonDataGridViewCheckBoxColumn()
        Me.colDC = New ComponentFactory.Krypton.Toolkit.KryptonDataGridViewTextBoxColumn()
        Me.colSite = New ComponentFactory.Krypton.Toolkit.KryptonDataGridViewTextBoxColumn()
        Me.colGC = New ComponentFactory.Krypton.Toolkit.KryptonDataGridViewCheckBoxColumn()
        Me.colIsRODC = New ComponentFactory.Krypton.Toolkit.KryptonDataGridViewCheckBoxColumn()
        Me.colVersion = New ComponentFactory.Krypton.Toolkit.KryptonDataGridViewTextBoxColumn()
        CType(Me.pnlDescription, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlDescription.SuspendLayout()
        CType(Me.pnlMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMain.SuspendLayout()
        CType(Me.ValidatorError, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ValidatorOK, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridDCs, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlDescription
        '
        ContolPageExtender.SetAssociatedWizardPage(Me.pnlDescription, Nothing)
        Me.pnlDescription.Size = New System.Drawing.Size(656, 79)
        '
        'lblDescription
        '
        ContolPageExtender.SetAssociatedWizardPage(Me.lblDescription, Nothing)
        Me.lblDescription.Size = New System.Drawing.Size(632, 67)
        Me.lblDescription.StateCommon.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescription.Text = resources.GetString("lblDescription.Text")
        '
        'linkShowMore
        '
        ContolPageExtender.SetAssociatedWizardPage(Me.linkShowMore, Nothing)
        Me.linkShowMore.Location = New System.Drawing.Point(562, 55)
        Me.linkShowMore.OverrideNotVisited.ShortText.Color1 = System.Drawing.Color.Gray
        Me.linkShowMore.OverrideNotVisited.ShortText.Font = New System.Drawing.Font("Segoe UI Light", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.linkShowMore.OverrideVisited.ShortText.Color1 = System.Drawing.Color.Gray
        Me.linkShowMore.OverrideVisited.ShortText.Font = New System.Drawing.Font("Segoe UI Light", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.linkShowMore.StateCommon.ShortText.Color1 = System.Drawing.Color.Gray
        Me.linkShowMore.TabIndex = 0
        Me.linkShowMore.Values.Text = "show more..."
        '
        'pnlMain
        '
        ContolPageExtender.SetAssociatedWizardPage(Me.pnlMain, Nothing)
        Me.pnlMain.Controls.Add(Me.gridDCs)
        Me.pnlMain.Location = New System.Drawing.Point(4, 83)
        Me.pnlMain.Padding = New System.Windows.Forms.Padding(4)
        Me.pnlMain.Size = New System.Drawing.Size(656, 213)
        '
        'gridDCs
        '
        Me.gridDCs.AllowUserToAddRows = False
        Me.gridDCs.AllowUserToDeleteRows = False
        Me.gridDCs.AllowUserToResizeRows = False
        ContolPageExtender.SetAssociatedWizardPage(Me.gridDCs, Nothing)
        Me.gridDCs.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.gridDCs.ColumnHeadersHeight = 20
        Me.gridDCs.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.gridDCs.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colChecked, Me.colDC, Me.colSite, Me.colGC, Me.colIsRODC, Me.colVersion})
        Me.gridDCs.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.gridDCs.Location = New System.Drawing.Point(37, 13)
        Me.gridDCs.Name = "gridDCs"
        Me.gridDCs.RowHeadersVisible = False
        Me.gridDCs.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.gridDCs.Size = New System.Drawing.Size(583, 181)
        Me.gridDCs.StateCommon.Background.Color1 = System.Drawing.Color.White
        Me.gridDCs.StateCommon.BackStyle = CType(44, ComponentFactory.Krypton.Toolkit.PaletteBackStyle)
        Me.gridDCs.TabIndex = 0
        '
        'colChecked
        '
        Me.colChecked.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.NullValue = False
        Me.colChecked.DefaultCellStyle = DataGridViewCellStyle1
        Me.colChecked.FalseValue = Nothing
        Me.colChecked.HeaderText = ""
        Me.colChecked.IndeterminateValue = Nothing
        Me.colChecked.Name = "colChecked"
        Me.colChecked.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.colChecked.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.colChecked.TrueValue = Nothing
        Me.colChecked.Width = 22
        '
        'colDC
        '
        Me.colDC.FillWeight = 363.6364!
        Me.colDC.HeaderText = "Domain Controller"
        Me.colDC.Name = "colDC"
        Me.colDC.ReadOnly = True
        Me.colDC.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colDC.Width = 134
        '
        'colSite
        '
        Me.colSite.FillWeight = 34.09091!
        Me.colSite.HeaderText = "Site Name"
        Me.colSite.Name = "colSite"
        Me.colSite.ReadOnly = True
        Me.colSite.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colSite.Width = 90
        '
        'colGC
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle3.NullValue = False
        Me.colGC.DefaultCellStyle = DataGridViewCellStyle3
        Me.colGC.FalseValue = Nothing
        Me.colGC.FillWeight = 34.09091!
        Me.colGC.HeaderText = "Is GC?"
        Me.colGC.IndeterminateValue = Nothing
        Me.colGC.Name = "colGC"
        Me.colGC.ReadOnly = True
        Me.colGC.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.colGC.TrueValue = Nothing
        Me.colGC.Width = 68
        '
        'colIsRODC
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle4.NullValue = False
        Me.colIsRODC.DefaultCellStyle = DataGridViewCellStyle4
        Me.colIsRODC.FalseValue = Nothing
        Me.colIsRODC.FillWeight = 34.09091!
        Me.colIsRODC.HeaderText = "Is RODC?"
        Me.colIsRODC.IndeterminateValue = Nothing
        Me.colIsRODC.Name = "colIsRODC"
        Me.colIsRODC.ReadOnly = True
        Me.colIsRODC.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.colIsRODC.TrueValue = Nothing
        Me.colIsRODC.Width = 84
        '
        'colVersion
        '
        Me.colVersion.FillWeight = 34.09091!
        Me.colVersion.HeaderText = "OS Version"
        Me.colVersion.Name = "colVersion"
        Me.colVersion.ReadOnly = True
        Me.colVersion.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colVersion.Width = 93
        '
        'pageTargetOnPremCacheLDAPAccount
        '
        Me.DescriptionSize = New System.Drawing.Size(656, 79)
        Me.DescriptionSizeMore = New System.Drawing.Size(656, 210)
        Me.Name = "pageTargetOnPremCacheLDAPAccount"
        Me.NextPageType = GetType(pageTargetOnPremCreateEllerixContainer)
        Me.PageDescription = "The cached credential is protected by RSA 256 bit encryption and is only usable " &
    "by Ellerix's tools"
        Me.PageHeader = "Select at least one DC below to be cached for use in Ellerix's tools"
        CType(Me.pnlDescription, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlDescription.ResumeLayout(False)
        Me.pnlDescription.PerformLayout()
        CType(Me.pnlMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMain.ResumeLayout(False)
        CType(Me.ValidatorError, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ValidatorOK, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridDCs, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents gridDCs As ComponentFactory.Krypton.Toolkit.KryptonDataGridView
    Friend WithEvents colChecked As KryptonDataGridViewCheckBoxColumn
    Friend WithEvents colDC As KryptonDataGridViewTextBoxColumn
    Friend WithEvents colSite As KryptonDataGridViewTextBoxColumn
    Friend WithEvents colGC As KryptonDataGridViewCheckBoxColumn
    Friend WithEvents colIsRODC As KryptonDataGridViewCheckBoxColumn
    Friend WithEvents colVersion As KryptonDataGridViewTextBoxColumn
End Class
