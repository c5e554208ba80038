<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EllerixOptionsSet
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
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Me.OName = New Infragistics.Win.Misc.UltraLabel()
        Me.OValue = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        CType(Me.OValue, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'OName
        '
        Appearance1.TextHAlignAsString = "Left"
        Appearance1.TextTrimming = Infragistics.Win.TextTrimming.None
        Appearance1.TextVAlignAsString = "Middle"
        Me.OName.Appearance = Appearance1
        Me.OName.Dock = System.Windows.Forms.DockStyle.Left
        Me.OName.Location = New System.Drawing.Point(1, 1)
        Me.OName.Name = "OName"
        Me.OName.Padding = New System.Drawing.Size(3, 3)
        Me.OName.Size = New System.Drawing.Size(75, 22)
        Me.OName.TabIndex = 0
        Me.OName.Text = "OptionName"
        Me.OName.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'OValue
        '
        Appearance2.BackColorDisabled = System.Drawing.Color.White
        Me.OValue.Appearance = Appearance2
        Me.OValue.AutoSize = False
        Me.OValue.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.OValue.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OValue.Location = New System.Drawing.Point(76, 1)
        Me.OValue.Name = "OValue"
        Me.OValue.ShowOverflowIndicator = True
        Me.OValue.Size = New System.Drawing.Size(227, 22)
        Me.OValue.TabIndex = 1
        Me.OValue.Text = "OptionValue"
        '
        'EllerixOptionsSet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.OValue)
        Me.Controls.Add(Me.OName)
        Me.Name = "EllerixOptionsSet"
        Me.Padding = New System.Windows.Forms.Padding(1)
        Me.Size = New System.Drawing.Size(304, 24)
        CType(Me.OValue, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents OName As Infragistics.Win.Misc.UltraLabel
    Public WithEvents OValue As Infragistics.Win.UltraWinEditors.UltraTextEditor

End Class
