Partial Class AdBrowser
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents treeview2 As Infragistics.Win.UltraWinTree.UltraTree
    Friend WithEvents BwAddNodes As System.ComponentModel.BackgroundWorker
    Friend WithEvents PB As Infragistics.Win.UltraWinProgressBar.UltraProgressBar
    Friend WithEvents srcani As Infragistics.Win.Misc.CommonControls.AnimationControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim Override1 As Infragistics.Win.UltraWinTree.Override = New Infragistics.Win.UltraWinTree.Override()
        Me.treeview2 = New Infragistics.Win.UltraWinTree.UltraTree()
        Me.BwAddNodes = New System.ComponentModel.BackgroundWorker()
        Me.PB = New Infragistics.Win.UltraWinProgressBar.UltraProgressBar()
        Me.srcani = New Infragistics.Win.Misc.CommonControls.AnimationControl()
        CType(Me.treeview2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'treeview2
        '
        Me.treeview2.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.treeview2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.treeview2.Location = New System.Drawing.Point(0, 0)
        Me.treeview2.Name = "treeview2"
        Override1.AllowCopy = Infragistics.Win.DefaultableBoolean.[False]
        Override1.AllowCut = Infragistics.Win.DefaultableBoolean.[False]
        Override1.AllowDelete = Infragistics.Win.DefaultableBoolean.[False]
        Override1.AllowPaste = Infragistics.Win.DefaultableBoolean.[False]
        Override1.SelectionType = Infragistics.Win.UltraWinTree.SelectType.Single
        Override1.Sort = Infragistics.Win.UltraWinTree.SortType.Ascending
        Me.treeview2.Override = Override1
        Me.treeview2.Size = New System.Drawing.Size(248, 216)
        Me.treeview2.TabIndex = 0
        '
        'BwAddNodes
        '
        Me.BwAddNodes.WorkerReportsProgress = True
        '
        'PB
        '
        Me.PB.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PB.Location = New System.Drawing.Point(0, 253)
        Me.PB.Name = "PB"
        Me.PB.Size = New System.Drawing.Size(248, 23)
        Me.PB.TabIndex = 1
        Me.PB.Text = "[Formatted]"
        Me.PB.Visible = False
        '
        'srcani
        '
        Me.srcani.AutoCenter = True
        Me.srcani.BackColor = System.Drawing.Color.White
        Me.srcani.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.srcani.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.srcani.Location = New System.Drawing.Point(0, 216)
        Me.srcani.Name = "srcani"
        Me.srcani.Size = New System.Drawing.Size(248, 37)
        Me.srcani.TabIndex = 141
        Me.srcani.UseTimer = True
        Me.srcani.Visible = False
        '
        'AdBrowser
        '
        Me.Controls.Add(Me.treeview2)
        Me.Controls.Add(Me.srcani)
        Me.Controls.Add(Me.PB)
        Me.Name = "AdBrowser"
        Me.Size = New System.Drawing.Size(248, 276)
        CType(Me.treeview2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
