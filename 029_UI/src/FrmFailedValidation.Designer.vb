<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmFailedValidation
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
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmFailedValidation))
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.lvfailed = New Infragistics.Win.UltraWinListView.UltraListView()
        Me.UltraGroupBox1 = New Infragistics.Win.Misc.UltraGroupBox()
        Me.UltraLabel1 = New Infragistics.Win.Misc.UltraLabel()
        Me.UltraGroupBox2 = New Infragistics.Win.Misc.UltraGroupBox()
        Me.cmdExport = New Infragistics.Win.Misc.UltraButton()
        Me.SFD = New System.Windows.Forms.SaveFileDialog()
        CType(Me.lvfailed, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UltraGroupBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox1.SuspendLayout()
        CType(Me.UltraGroupBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'OK_Button
        '
        Me.OK_Button.Dock = System.Windows.Forms.DockStyle.Right
        Me.OK_Button.Location = New System.Drawing.Point(692, 5)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 27)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'lvfailed
        '
        Me.lvfailed.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvfailed.ItemSettings.AllowEdit = Infragistics.Win.DefaultableBoolean.[True]
        Appearance1.Image = My.Resources.Resources.Alert_note
        Me.lvfailed.ItemSettings.Appearance = Appearance1
        Me.lvfailed.ItemSettings.SelectionType = Infragistics.Win.UltraWinListView.SelectionType.Single
        Me.lvfailed.Location = New System.Drawing.Point(3, 23)
        Me.lvfailed.MainColumn.AllowMoving = Infragistics.Win.DefaultableBoolean.[False]
        Me.lvfailed.MainColumn.AllowSizing = Infragistics.Win.DefaultableBoolean.[True]
        Me.lvfailed.MainColumn.AllowSorting = Infragistics.Win.DefaultableBoolean.[True]
        Me.lvfailed.MainColumn.ShowSortIndicators = Infragistics.Win.DefaultableBoolean.[True]
        Me.lvfailed.MainColumn.Sorting = Infragistics.Win.UltraWinListView.Sorting.Ascending
        Me.lvfailed.MainColumn.Text = "Reason"
        Me.lvfailed.MainColumn.Width = 1500
        Me.lvfailed.Name = "lvfailed"
        Me.lvfailed.Size = New System.Drawing.Size(761, 228)
        Me.lvfailed.TabIndex = 1
        Me.lvfailed.Text = "lvfailed"
        Me.lvfailed.View = Infragistics.Win.UltraWinListView.UltraListViewStyle.Details
        '
        'UltraGroupBox1
        '
        Me.UltraGroupBox1.Controls.Add(Me.lvfailed)
        Me.UltraGroupBox1.Controls.Add(Me.UltraLabel1)
        Me.UltraGroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UltraGroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.UltraGroupBox1.Name = "UltraGroupBox1"
        Me.UltraGroupBox1.Size = New System.Drawing.Size(767, 254)
        Me.UltraGroupBox1.TabIndex = 2
        '
        'UltraLabel1
        '
        Appearance2.TextVAlignAsString = "Middle"
        Me.UltraLabel1.Appearance = Appearance2
        Me.UltraLabel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraLabel1.Location = New System.Drawing.Point(3, 0)
        Me.UltraLabel1.Name = "UltraLabel1"
        Me.UltraLabel1.Size = New System.Drawing.Size(761, 23)
        Me.UltraLabel1.TabIndex = 2
        Me.UltraLabel1.Text = "The following source selections failed validation and have not been selected:"
        '
        'UltraGroupBox2
        '
        Me.UltraGroupBox2.ContentPadding.Bottom = 3
        Me.UltraGroupBox2.ContentPadding.Left = 5
        Me.UltraGroupBox2.ContentPadding.Right = 5
        Me.UltraGroupBox2.ContentPadding.Top = 5
        Me.UltraGroupBox2.Controls.Add(Me.cmdExport)
        Me.UltraGroupBox2.Controls.Add(Me.OK_Button)
        Me.UltraGroupBox2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.UltraGroupBox2.Location = New System.Drawing.Point(0, 254)
        Me.UltraGroupBox2.Name = "UltraGroupBox2"
        Me.UltraGroupBox2.Size = New System.Drawing.Size(767, 38)
        Me.UltraGroupBox2.TabIndex = 3
        '
        'cmdExport
        '
        Appearance4.BackColor = System.Drawing.Color.Transparent
        Me.cmdExport.Appearance = Appearance4
        Me.cmdExport.Dock = System.Windows.Forms.DockStyle.Left
        Me.cmdExport.Location = New System.Drawing.Point(8, 5)
        Me.cmdExport.Name = "cmdExport"
        Me.cmdExport.Size = New System.Drawing.Size(91, 27)
        Me.cmdExport.TabIndex = 1
        Me.cmdExport.Text = "&Export to File"
        '
        'FrmFailedValidation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(767, 292)
        Me.Controls.Add(Me.UltraGroupBox1)
        Me.Controls.Add(Me.UltraGroupBox2)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmFailedValidation"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Selections failed validation"
        CType(Me.lvfailed, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UltraGroupBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraGroupBox1.ResumeLayout(False)
        CType(Me.UltraGroupBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraGroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents lvfailed As Infragistics.Win.UltraWinListView.UltraListView
    Friend WithEvents UltraGroupBox1 As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents UltraGroupBox2 As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents UltraLabel1 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents cmdExport As Infragistics.Win.Misc.UltraButton
    Friend WithEvents SFD As System.Windows.Forms.SaveFileDialog
End Class
