<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EllerixMasterDialogCtl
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
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EllerixMasterDialogCtl))
        Me.mainGB = New Infragistics.Win.Misc.UltraGroupBox()
        Me.ContentGroupBox = New Infragistics.Win.Misc.UltraGroupBox()
        Me.UltraLabel1 = New Infragistics.Win.Misc.UltraLabel()
        Me.TitleGroupBox = New Infragistics.Win.Misc.UltraGroupBox()
        Me.SubOptionsLable = New Infragistics.Win.Misc.UltraLabel()
        Me.MainoptionsLabel = New Infragistics.Win.Misc.UltraLabel()
        Me.UltraPictureBox1 = New Infragistics.Win.UltraWinEditors.UltraPictureBox()
        CType(Me.mainGB, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mainGB.SuspendLayout()
        CType(Me.ContentGroupBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TitleGroupBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TitleGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'mainGB
        '
        Appearance1.BackColor = System.Drawing.Color.White
        Me.mainGB.Appearance = Appearance1
        Me.mainGB.BorderStyle = CType(4, Infragistics.Win.Misc.GroupBoxBorderStyle)
        Me.mainGB.Controls.Add(Me.ContentGroupBox)
        Me.mainGB.Controls.Add(Me.UltraLabel1)
        Me.mainGB.Controls.Add(Me.TitleGroupBox)
        Me.mainGB.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mainGB.Location = New System.Drawing.Point(0, 0)
        Me.mainGB.Name = "mainGB"
        Me.mainGB.Size = New System.Drawing.Size(376, 254)
        Me.mainGB.TabIndex = 0
        '
        'ContentGroupBox
        '
        Appearance2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ContentGroupBox.ContentAreaAppearance = Appearance2
        Me.ContentGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContentGroupBox.Location = New System.Drawing.Point(1, 50)
        Me.ContentGroupBox.Name = "ContentGroupBox"
        Me.ContentGroupBox.Size = New System.Drawing.Size(374, 203)
        Me.ContentGroupBox.TabIndex = 2
        '
        'UltraLabel1
        '
        Appearance3.BackColor = System.Drawing.Color.White
        Appearance3.BackColor2 = System.Drawing.Color.Silver
        Appearance3.BackGradientStyle = CType(6, Infragistics.Win.GradientStyle)
        Me.UltraLabel1.Appearance = Appearance3
        Me.UltraLabel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraLabel1.Location = New System.Drawing.Point(1, 47)
        Me.UltraLabel1.Name = "UltraLabel1"
        Me.UltraLabel1.Size = New System.Drawing.Size(374, 3)
        Me.UltraLabel1.TabIndex = 1
        '
        'TitleGroupBox
        '
        Appearance4.BackColor = System.Drawing.Color.White
        Appearance4.BackGradientStyle = CType(5, Infragistics.Win.GradientStyle)
        Appearance4.BorderAlpha = Infragistics.Win.Alpha.Transparent
        Me.TitleGroupBox.Appearance = Appearance4
        Me.TitleGroupBox.BorderStyle = CType(13, Infragistics.Win.Misc.GroupBoxBorderStyle)
        Appearance5.BackColor = System.Drawing.Color.FromArgb(CType(CType(8, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Appearance5.BackColor2 = System.Drawing.Color.WhiteSmoke
        Appearance5.BackGradientStyle = CType(5, Infragistics.Win.GradientStyle)
        Me.TitleGroupBox.ContentAreaAppearance = Appearance5
        Me.TitleGroupBox.ContentPadding.Bottom = 3
        Me.TitleGroupBox.ContentPadding.Left = 3
        Me.TitleGroupBox.ContentPadding.Right = 3
        Me.TitleGroupBox.ContentPadding.Top = 3
        Me.TitleGroupBox.Controls.Add(Me.SubOptionsLable)
        Me.TitleGroupBox.Controls.Add(Me.MainoptionsLabel)
        Me.TitleGroupBox.Controls.Add(Me.UltraPictureBox1)
        Me.TitleGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.TitleGroupBox.HeaderBorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.TitleGroupBox.Location = New System.Drawing.Point(1, 0)
        Me.TitleGroupBox.Name = "TitleGroupBox"
        Me.TitleGroupBox.Size = New System.Drawing.Size(374, 47)
        Me.TitleGroupBox.TabIndex = 0
        '
        'SubOptionsLable
        '
        Appearance6.BackColor = System.Drawing.Color.Transparent
        Appearance6.ForeColor = System.Drawing.Color.WhiteSmoke
        Appearance6.TextHAlignAsString = "Left"
        Appearance6.TextTrimming = CType(1, Infragistics.Win.TextTrimming)
        Appearance6.TextVAlignAsString = "Top"
        Me.SubOptionsLable.Appearance = Appearance6
        Me.SubOptionsLable.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SubOptionsLable.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SubOptionsLable.Location = New System.Drawing.Point(52, 26)
        Me.SubOptionsLable.Margin = New System.Windows.Forms.Padding(8, 3, 3, 3)
        Me.SubOptionsLable.Name = "SubOptionsLable"
        Me.SubOptionsLable.Padding = New System.Drawing.Size(8, 0)
        Me.SubOptionsLable.Size = New System.Drawing.Size(316, 15)
        Me.SubOptionsLable.TabIndex = 2
        Me.SubOptionsLable.Text = "Options"
        '
        'MainoptionsLabel
        '
        Appearance7.BackColor = System.Drawing.Color.Transparent
        Appearance7.ForeColor = System.Drawing.Color.WhiteSmoke
        Appearance7.TextHAlignAsString = "Left"
        Appearance7.TextTrimming = CType(1, Infragistics.Win.TextTrimming)
        Appearance7.TextVAlignAsString = "Middle"
        Me.MainoptionsLabel.Appearance = Appearance7
        Me.MainoptionsLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.MainoptionsLabel.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MainoptionsLabel.Location = New System.Drawing.Point(52, 3)
        Me.MainoptionsLabel.Name = "MainoptionsLabel"
        Me.MainoptionsLabel.Size = New System.Drawing.Size(316, 23)
        Me.MainoptionsLabel.TabIndex = 1
        Me.MainoptionsLabel.Text = "Options"
        '
        'UltraPictureBox1
        '
        Me.UltraPictureBox1.BackColor = System.Drawing.Color.Transparent
        Me.UltraPictureBox1.BorderShadowColor = System.Drawing.Color.Empty
        Me.UltraPictureBox1.Dock = System.Windows.Forms.DockStyle.Left
        Me.UltraPictureBox1.Image = CType(resources.GetObject("UltraPictureBox1.Image"), Object)
        Me.UltraPictureBox1.Location = New System.Drawing.Point(6, 3)
        Me.UltraPictureBox1.Name = "UltraPictureBox1"
        Me.UltraPictureBox1.Size = New System.Drawing.Size(46, 38)
        Me.UltraPictureBox1.TabIndex = 0
        '
        'EllerixFormDialogCtl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.mainGB)
        Me.Name = "EllerixFormDialogCtl"
        Me.Size = New System.Drawing.Size(376, 254)
        CType(Me.mainGB, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mainGB.ResumeLayout(False)
        CType(Me.ContentGroupBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TitleGroupBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TitleGroupBox.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents mainGB As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents UltraLabel1 As Infragistics.Win.Misc.UltraLabel
    Public WithEvents UltraPictureBox1 As Infragistics.Win.UltraWinEditors.UltraPictureBox
    Public WithEvents SubOptionsLable As Infragistics.Win.Misc.UltraLabel
    Public WithEvents MainoptionsLabel As Infragistics.Win.Misc.UltraLabel
    Protected Friend WithEvents TitleGroupBox As Infragistics.Win.Misc.UltraGroupBox
    Public WithEvents ContentGroupBox As Infragistics.Win.Misc.UltraGroupBox
End Class
