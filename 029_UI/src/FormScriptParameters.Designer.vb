<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormScriptParameters
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraListViewSubItemColumn1 As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("Description")
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormScriptParameters))
        Me.UltraGroupBox1 = New Infragistics.Win.Misc.UltraGroupBox()
        Me.lstvScriptParameters = New Infragistics.Win.UltraWinListView.UltraListView()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UltraLabel1 = New Infragistics.Win.Misc.UltraLabel()
        Me.butAddParameters = New Infragistics.Win.Misc.UltraButton()
        CType(Me.UltraGroupBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox1.SuspendLayout()
        CType(Me.lstvScriptParameters, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'UltraGroupBox1
        '
        Appearance1.BackColor = System.Drawing.Color.Transparent
        Appearance1.BackColor2 = System.Drawing.Color.WhiteSmoke
        Appearance1.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance1.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Centered
        Me.UltraGroupBox1.Appearance = Appearance1
        Me.UltraGroupBox1.Controls.Add(Me.lstvScriptParameters)
        Me.UltraGroupBox1.Controls.Add(Me.UltraLabel1)
        Me.UltraGroupBox1.Controls.Add(Me.butAddParameters)
        Me.UltraGroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UltraGroupBox1.Location = New System.Drawing.Point(5, 5)
        Me.UltraGroupBox1.Name = "UltraGroupBox1"
        Me.UltraGroupBox1.Size = New System.Drawing.Size(414, 383)
        Me.UltraGroupBox1.TabIndex = 111
        '
        'lstvScriptParameters
        '
        Me.lstvScriptParameters.BorderStyle = Infragistics.Win.UIElementBorderStyle.Etched
        Me.lstvScriptParameters.ContextMenuStrip = Me.ContextMenuStrip1
        Me.lstvScriptParameters.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstvScriptParameters.ItemSettings.HotTracking = True
        Me.lstvScriptParameters.ItemSettings.SelectionType = Infragistics.Win.UltraWinListView.SelectionType.Single
        Me.lstvScriptParameters.Location = New System.Drawing.Point(3, 58)
        '
        'lstvScriptParameters.MainColumn
        '
        Appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.None
        Me.lstvScriptParameters.MainColumn.HeaderAppearance = Appearance2
        Appearance3.Image = My.Resources.Resources.UserIcon
        Me.lstvScriptParameters.MainColumn.ItemAppearance = Appearance3
        Me.lstvScriptParameters.MainColumn.Key = "Name"
        Me.lstvScriptParameters.MainColumn.Text = "Name"
        Me.lstvScriptParameters.MainColumn.Width = 150
        Me.lstvScriptParameters.Name = "lstvScriptParameters"
        Me.lstvScriptParameters.Size = New System.Drawing.Size(408, 289)
        UltraListViewSubItemColumn1.Key = "Description"
        UltraListViewSubItemColumn1.Text = "Description"
        UltraListViewSubItemColumn1.Width = 250
        Me.lstvScriptParameters.SubItemColumns.AddRange(New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn() {UltraListViewSubItemColumn1})
        Me.lstvScriptParameters.TabIndex = 120
        Me.lstvScriptParameters.Text = "UltraListView1"
        Me.lstvScriptParameters.View = Infragistics.Win.UltraWinListView.UltraListViewStyle.Details
        Me.lstvScriptParameters.ViewSettingsDetails.AllowColumnMoving = False
        Me.lstvScriptParameters.ViewSettingsDetails.FullRowSelect = True
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopyToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(103, 26)
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.CopyToolStripMenuItem.Size = New System.Drawing.Size(102, 22)
        Me.CopyToolStripMenuItem.Text = "&Copy"
        '
        'UltraLabel1
        '
        Appearance5.ForeColor = System.Drawing.Color.Black
        Me.UltraLabel1.Appearance = Appearance5
        Me.UltraLabel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraLabel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UltraLabel1.Location = New System.Drawing.Point(3, 0)
        Me.UltraLabel1.Name = "UltraLabel1"
        Me.UltraLabel1.Padding = New System.Drawing.Size(3, 3)
        Me.UltraLabel1.Size = New System.Drawing.Size(408, 58)
        Me.UltraLabel1.TabIndex = 121
        Me.UltraLabel1.Text = "Below is the list of parameters that can be automaticaly replaced by the applicat" &
    "ion duing the migration. Right click to copy."
        '
        'butAddParameters
        '
        Appearance6.AlphaLevel = CType(56, Short)
        Appearance6.BackColor = System.Drawing.Color.Transparent
        Appearance6.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance6.FontData.BoldAsString = "False"
        Appearance6.FontData.UnderlineAsString = "True"
        Appearance6.ForeColor = System.Drawing.Color.Black
        Appearance6.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        Appearance6.ImageAlpha = Infragistics.Win.Alpha.Opaque
        Appearance6.ImageHAlign = Infragistics.Win.HAlign.Right
        Appearance6.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance6.TextHAlignAsString = "Center"
        Appearance6.TextVAlignAsString = "Middle"
        Me.butAddParameters.Appearance = Appearance6
        Me.butAddParameters.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Button3D
        Me.butAddParameters.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.butAddParameters.Location = New System.Drawing.Point(3, 347)
        Me.butAddParameters.Name = "butAddParameters"
        Me.butAddParameters.ShowFocusRect = False
        Me.butAddParameters.ShowOutline = False
        Me.butAddParameters.Size = New System.Drawing.Size(408, 33)
        Me.butAddParameters.TabIndex = 114
        Me.butAddParameters.Text = "&Close"
        Me.butAddParameters.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.butAddParameters.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'FormScriptParameters
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(424, 393)
        Me.Controls.Add(Me.UltraGroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "FormScriptParameters"
        Me.Padding = New System.Windows.Forms.Padding(5)
        Me.Text = "Script Parameters"
        CType(Me.UltraGroupBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraGroupBox1.ResumeLayout(False)
        CType(Me.lstvScriptParameters, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents UltraGroupBox1 As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents butAddParameters As Infragistics.Win.Misc.UltraButton
    Friend WithEvents lstvScriptParameters As Infragistics.Win.UltraWinListView.UltraListView
    Friend WithEvents UltraLabel1 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
