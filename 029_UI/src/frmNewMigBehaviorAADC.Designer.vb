<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewMigBehaviorAADC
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
        Me.txtAADC = New ComponentFactory.Krypton.Toolkit.KryptonRichTextBox()
        Me.pnlBottom = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.chkDontShow = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        CType(Me.pnlBottom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtAADC
        '
        Me.txtAADC.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtAADC.Location = New System.Drawing.Point(0, 0)
        Me.txtAADC.Name = "txtAADC"
        Me.txtAADC.ReadOnly = True
        Me.txtAADC.Size = New System.Drawing.Size(584, 426)
        Me.txtAADC.TabIndex = 0
        Me.txtAADC.Text = ""
        '
        'pnlBottom
        '
        Me.pnlBottom.AutoSize = True
        Me.pnlBottom.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.pnlBottom.Controls.Add(Me.chkDontShow)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 426)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.PanelBackStyle = CType(20, ComponentFactory.Krypton.Toolkit.PaletteBackStyle)
        Me.pnlBottom.Size = New System.Drawing.Size(584, 23)
        Me.pnlBottom.TabIndex = 1
        '
        'chkDontShow
        '
        Me.chkDontShow.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkDontShow.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.chkDontShow.Location = New System.Drawing.Point(453, 2)
        Me.chkDontShow.Name = "chkDontShow"
        Me.chkDontShow.Size = New System.Drawing.Size(129, 18)
        Me.chkDontShow.StateCommon.ShortText.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDontShow.TabIndex = 0
        Me.chkDontShow.Text = "Do not show again."
        Me.chkDontShow.Values.Text = "Do not show again."
        '
        'frmNewMigBehaviorAADC
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(584, 449)
        Me.Controls.Add(Me.txtAADC)
        Me.Controls.Add(Me.pnlBottom)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "frmNewMigBehaviorAADC"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "AADC migration behavior"
        CType(Me.pnlBottom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlBottom.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private WithEvents txtAADC As ComponentFactory.Krypton.Toolkit.KryptonRichTextBox
    Private WithEvents pnlBottom As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Private WithEvents chkDontShow As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
End Class
