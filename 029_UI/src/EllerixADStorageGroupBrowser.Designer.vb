<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EllerixADStorageGroupBrowser
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraTreeColumnSet1 As Infragistics.Win.UltraWinTree.UltraTreeColumnSet = New Infragistics.Win.UltraWinTree.UltraTreeColumnSet()
        Dim UltraTreeNodeColumn1 As Infragistics.Win.UltraWinTree.UltraTreeNodeColumn = New Infragistics.Win.UltraWinTree.UltraTreeNodeColumn()
        Dim Override1 As Infragistics.Win.UltraWinTree.Override = New Infragistics.Win.UltraWinTree.Override()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EllerixADStorageGroupBrowser))
        Dim Appearance14 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Me.UltraGroupBox1 = New Infragistics.Win.Misc.UltraGroupBox()
        Me.TvSGMS = New Infragistics.Win.UltraWinTree.UltraTree()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.UltraGroupBox2 = New Infragistics.Win.Misc.UltraGroupBox()
        Me.CmdCancel = New Infragistics.Win.Misc.UltraButton()
        Me.CmdSelect = New Infragistics.Win.Misc.UltraButton()
        Me.DockableWindow1 = New Infragistics.Win.UltraWinDock.DockableWindow()
        CType(Me.UltraGroupBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox1.SuspendLayout()
        CType(Me.TvSGMS, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UltraGroupBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'UltraGroupBox1
        '
        Appearance4.BackColor = System.Drawing.Color.FromArgb(CType(CType(17, Byte), Integer), CType(CType(23, Byte), Integer), CType(CType(94, Byte), Integer))
        Appearance4.BackColor2 = System.Drawing.Color.WhiteSmoke
        Appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.UltraGroupBox1.Appearance = Appearance4
        Me.UltraGroupBox1.ContentPadding.Bottom = 1
        Me.UltraGroupBox1.ContentPadding.Left = 1
        Me.UltraGroupBox1.ContentPadding.Right = 1
        Me.UltraGroupBox1.ContentPadding.Top = 1
        Me.UltraGroupBox1.Controls.Add(Me.TvSGMS)
        Me.UltraGroupBox1.Controls.Add(Me.UltraGroupBox2)
        Me.UltraGroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Appearance5.ForeColor = System.Drawing.Color.Black
        Me.UltraGroupBox1.HeaderAppearance = Appearance5
        Me.UltraGroupBox1.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.Left
        Me.UltraGroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.UltraGroupBox1.Name = "UltraGroupBox1"
        Me.UltraGroupBox1.Size = New System.Drawing.Size(278, 286)
        Me.UltraGroupBox1.TabIndex = 0
        Me.UltraGroupBox1.Text = "Select Storage Group and Mailbox Store"
        Me.UltraGroupBox1.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003
        '
        'TvSGMS
        '
        Me.TvSGMS.BorderStyle = Infragistics.Win.UIElementBorderStyle.RaisedSoft
        UltraTreeNodeColumn1.Key = "When Created"
        UltraTreeColumnSet1.Columns.Add(UltraTreeNodeColumn1)
        UltraTreeColumnSet1.Key = "Detail"
        Me.TvSGMS.ColumnSettings.ColumnSets.Add(UltraTreeColumnSet1)
        Me.TvSGMS.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TvSGMS.FullRowSelect = True
        Me.TvSGMS.HideSelection = False
        Me.TvSGMS.ImageList = Me.ImageList1
        Me.TvSGMS.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TvSGMS.Location = New System.Drawing.Point(4, 21)
        Me.TvSGMS.Name = "TvSGMS"
        Me.TvSGMS.NodeConnectorColor = System.Drawing.SystemColors.ControlDark
        Override1.ShowColumns = Infragistics.Win.DefaultableBoolean.[True]
        Override1.Sort = Infragistics.Win.UltraWinTree.SortType.Ascending
        Me.TvSGMS.Override = Override1
        Me.TvSGMS.Size = New System.Drawing.Size(270, 232)
        Me.TvSGMS.TabIndex = 0
        Me.TvSGMS.UseFlatMode = Infragistics.Win.DefaultableBoolean.[True]
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "exadmin.dll_I1009_0404.ico")
        Me.ImageList1.Images.SetKeyName(1, "exadmin.dll_I0fa4_0411.ico")
        Me.ImageList1.Images.SetKeyName(2, "exadmin.dll_I0fa5_0409.ico")
        Me.ImageList1.Images.SetKeyName(3, "exadmin.dll_I03e7_0407.ico")
        Me.ImageList1.Images.SetKeyName(4, "exadmin.dll_I100a_0409.ico")
        '
        'UltraGroupBox2
        '
        Appearance14.BackColor = System.Drawing.Color.White
        Me.UltraGroupBox2.Appearance = Appearance14
        Me.UltraGroupBox2.BorderStyle = Infragistics.Win.Misc.GroupBoxBorderStyle.RoundedSoftCustom
        Me.UltraGroupBox2.ContentPadding.Right = 3
        Me.UltraGroupBox2.ContentPadding.Top = 3
        Me.UltraGroupBox2.Controls.Add(Me.CmdCancel)
        Me.UltraGroupBox2.Controls.Add(Me.CmdSelect)
        Me.UltraGroupBox2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.UltraGroupBox2.Location = New System.Drawing.Point(4, 253)
        Me.UltraGroupBox2.Name = "UltraGroupBox2"
        Me.UltraGroupBox2.Size = New System.Drawing.Size(270, 29)
        Me.UltraGroupBox2.TabIndex = 1
        '
        'CmdCancel
        '
        Me.CmdCancel.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPButtonFlat
        Me.CmdCancel.Dock = System.Windows.Forms.DockStyle.Right
        Me.CmdCancel.Location = New System.Drawing.Point(116, 3)
        Me.CmdCancel.Name = "CmdCancel"
        Me.CmdCancel.Size = New System.Drawing.Size(75, 25)
        Me.CmdCancel.TabIndex = 1
        Me.CmdCancel.Text = "&Cancel"
        '
        'CmdSelect
        '
        Me.CmdSelect.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPButtonFlat
        Me.CmdSelect.Dock = System.Windows.Forms.DockStyle.Right
        Me.CmdSelect.Enabled = False
        Me.CmdSelect.Location = New System.Drawing.Point(191, 3)
        Me.CmdSelect.Name = "CmdSelect"
        Me.CmdSelect.Size = New System.Drawing.Size(75, 25)
        Me.CmdSelect.TabIndex = 0
        Me.CmdSelect.Text = "&Select"
        '
        'DockableWindow1
        '
        Me.DockableWindow1.Location = New System.Drawing.Point(5, 0)
        Me.DockableWindow1.Name = "DockableWindow1"
        Me.DockableWindow1.Size = New System.Drawing.Size(67, 286)
        Me.DockableWindow1.TabIndex = 0
        '
        'EllerixADStorageGroupBrowser
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.UltraGroupBox1)
        Me.Controls.Add(Me.DockableWindow1)
        Me.Name = "EllerixADStorageGroupBrowser"
        Me.Size = New System.Drawing.Size(278, 286)
        CType(Me.UltraGroupBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraGroupBox1.ResumeLayout(False)
        CType(Me.TvSGMS, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UltraGroupBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraGroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents UltraGroupBox1 As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents UltraGroupBox2 As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents TvSGMS As Infragistics.Win.UltraWinTree.UltraTree
    Friend WithEvents CmdCancel As Infragistics.Win.Misc.UltraButton
    Friend WithEvents CmdSelect As Infragistics.Win.Misc.UltraButton
    Friend WithEvents DockableWindow1 As Infragistics.Win.UltraWinDock.DockableWindow
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList

End Class
