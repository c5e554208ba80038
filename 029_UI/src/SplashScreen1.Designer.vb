Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<Global.System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", "CA1726")> _
Partial Class SplashScreen1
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
    Private components As IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SplashScreen1))
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Me.lblAssembly = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.picTagline = New Infragistics.Win.UltraWinEditors.UltraPictureBox()
        Me.lblDetail = New Infragistics.Win.Misc.UltraLabel()
        Me.lblTitle = New Infragistics.Win.Misc.UltraLabel()
        Me.picEllerix = New Infragistics.Win.UltraWinEditors.UltraPictureBox()
        Me.lblVersion = New Infragistics.Win.Misc.UltraLabel()
        Me.SuspendLayout()
        '
        'lblAssembly
        '
        Me.lblAssembly.AutoEllipsis = True
        Me.lblAssembly.BackColor = System.Drawing.Color.Transparent
        Me.lblAssembly.ForeColor = System.Drawing.Color.FromArgb(CType(CType(117, Byte), Integer), CType(CType(162, Byte), Integer), CType(CType(215, Byte), Integer))
        Me.lblAssembly.Location = New System.Drawing.Point(153, 296)
        Me.lblAssembly.Name = "lblAssembly"
        Me.lblAssembly.Size = New System.Drawing.Size(425, 14)
        Me.lblAssembly.TabIndex = 1
        Me.lblAssembly.Text = " "
        Me.lblAssembly.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(117, Byte), Integer), CType(CType(162, Byte), Integer), CType(CType(215, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(37, 286)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(111, 23)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = " "
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'picTagline
        '
        Me.picTagline.AutoSize = True
        Me.picTagline.BackColor = System.Drawing.Color.Transparent
        Me.picTagline.BorderShadowColor = System.Drawing.Color.Empty
        Me.picTagline.Image = CType(resources.GetObject("picTagline.Image"), Object)
        Me.picTagline.Location = New System.Drawing.Point(-7, 327)
        Me.picTagline.Name = "picTagline"
        Me.picTagline.Size = New System.Drawing.Size(414, 27)
        Me.picTagline.TabIndex = 4
        '
        'lblDetail
        '
        Appearance1.BackColor = System.Drawing.Color.Transparent
        Appearance1.BackGradientStyle = Infragistics.Win.GradientStyle.None
        Appearance1.ForeColor = System.Drawing.Color.Gainsboro
        Appearance1.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        Me.lblDetail.Appearance = Appearance1
        Me.lblDetail.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDetail.Location = New System.Drawing.Point(44, 140)
        Me.lblDetail.Name = "lblDetail"
        Me.lblDetail.Size = New System.Drawing.Size(484, 181)
        Me.lblDetail.TabIndex = 5
        Me.lblDetail.WrapText = False
        '
        'lblTitle
        '
        Appearance2.BackColor = System.Drawing.Color.Transparent
        Appearance2.FontData.BoldAsString = "True"
        Appearance2.ForeColor = System.Drawing.Color.White
        Me.lblTitle.Appearance = Appearance2
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Font = New System.Drawing.Font("Arial", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitle.Location = New System.Drawing.Point(44, 100)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(291, 27)
        Me.lblTitle.TabIndex = 6
        Me.lblTitle.Text = "Mailbox Migration Manager"
        '
        'picEllerix
        '
        Me.picEllerix.BackColor = System.Drawing.Color.Transparent
        Me.picEllerix.BorderShadowColor = System.Drawing.Color.Empty
        Me.picEllerix.Image = CType(resources.GetObject("picEllerix.Image"), Object)
        Me.picEllerix.ImageTransparentColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(82, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.picEllerix.Location = New System.Drawing.Point(24, -1)
        Me.picEllerix.Name = "picEllerix"
        Me.picEllerix.Size = New System.Drawing.Size(155, 64)
        Me.picEllerix.TabIndex = 3
        '
        'lblVersion
        '
        Appearance3.BackColor = System.Drawing.Color.Transparent
        Appearance3.FontData.BoldAsString = "True"
        Appearance3.ForeColor = System.Drawing.Color.White
        Me.lblVersion.Appearance = Appearance3
        Me.lblVersion.AutoSize = True
        Me.lblVersion.Font = New System.Drawing.Font("Arial", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVersion.Location = New System.Drawing.Point(513, 54)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(38, 27)
        Me.lblVersion.TabIndex = 7
        Me.lblVersion.Text = "5.2"
        '
        'SplashScreen1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.BackgroundImage = My.Resources.Resources.splash_bg_640x400
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ClientSize = New System.Drawing.Size(589, 353)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.picTagline)
        Me.Controls.Add(Me.lblDetail)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.picEllerix)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblAssembly)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SplashScreen1"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblAssembly As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents picTagline As Infragistics.Win.UltraWinEditors.UltraPictureBox
    Friend WithEvents lblDetail As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents lblTitle As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents picEllerix As Infragistics.Win.UltraWinEditors.UltraPictureBox
    Friend WithEvents lblVersion As Infragistics.Win.Misc.UltraLabel

End Class
