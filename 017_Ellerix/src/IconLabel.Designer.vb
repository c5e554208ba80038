<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class IconLabel
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.pic = New System.Windows.Forms.PictureBox()
        Me.lbl = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        CType(Me.pic, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pic
        '
        Me.pic.BackColor = System.Drawing.Color.Transparent
        Me.pic.Dock = System.Windows.Forms.DockStyle.Left
        Me.pic.Image = Global.Ellerix.My.Resources.Resources.loadinfo
        Me.pic.Location = New System.Drawing.Point(4, 4)
        Me.pic.MinimumSize = New System.Drawing.Size(24, 24)
        Me.pic.Name = "pic"
        Me.pic.Size = New System.Drawing.Size(24, 24)
        Me.pic.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.pic.TabIndex = 0
        Me.pic.TabStop = False
        '
        'lbl
        '
        Me.lbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbl.Location = New System.Drawing.Point(28, 4)
        Me.lbl.MinimumSize = New System.Drawing.Size(0, 24)
        Me.lbl.Name = "lbl"
        Me.lbl.Size = New System.Drawing.Size(66, 24)
        Me.lbl.StateCommon.ShortText.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl.TabIndex = 1
        Me.lbl.Values.Text = "Label Text"
        '
        'IconLabel
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.lbl)
        Me.Controls.Add(Me.pic)
        Me.MinimumSize = New System.Drawing.Size(0, 24)
        Me.Name = "IconLabel"
        Me.Padding = New System.Windows.Forms.Padding(4)
        Me.Size = New System.Drawing.Size(98, 32)
        CType(Me.pic, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents pic As PictureBox
    Friend WithEvents lbl As ComponentFactory.Krypton.Toolkit.KryptonLabel

End Class
