<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormBrowseAD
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

    Friend WithEvents UltraGroupBox1 As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents UltraGroupBox2 As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents UltraGroupBox3 As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents CmdCancel As Infragistics.Win.Misc.UltraButton
    Friend WithEvents CmdSelect As Infragistics.Win.Misc.UltraButton
    Friend WithEvents LblSelection As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents AdBrowser1 As Ellerix.TORRADORAdBrowser.AdBrowser
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormBrowseAD))
        Me.UltraGroupBox1 = New Infragistics.Win.Misc.UltraGroupBox()
        Me.AdBrowser1 = New Ellerix.TORRADORAdBrowser.AdBrowser()
        Me.UltraGroupBox2 = New Infragistics.Win.Misc.UltraGroupBox()
        Me.LblSelection = New Infragistics.Win.Misc.UltraLabel()
        Me.UltraGroupBox3 = New Infragistics.Win.Misc.UltraGroupBox()
        Me.CmdCancel = New Infragistics.Win.Misc.UltraButton()
        Me.CmdSelect = New Infragistics.Win.Misc.UltraButton()
        CType(Me.UltraGroupBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox1.SuspendLayout()
        CType(Me.UltraGroupBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox2.SuspendLayout()
        CType(Me.UltraGroupBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'UltraGroupBox1
        '
        Appearance5.BackColor = System.Drawing.Color.Gainsboro
        Appearance5.BackColor2 = System.Drawing.Color.WhiteSmoke
        Appearance5.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.UltraGroupBox1.Appearance = Appearance5
        Me.UltraGroupBox1.BorderStyle = Infragistics.Win.Misc.GroupBoxBorderStyle.Rounded
        Me.UltraGroupBox1.ContentPadding.Top = 2
        Me.UltraGroupBox1.Controls.Add(Me.AdBrowser1)
        Me.UltraGroupBox1.Controls.Add(Me.UltraGroupBox2)
        Me.UltraGroupBox1.Controls.Add(Me.UltraGroupBox3)
        Me.UltraGroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UltraGroupBox1.Location = New System.Drawing.Point(4, 4)
        Me.UltraGroupBox1.Margin = New System.Windows.Forms.Padding(0)
        Me.UltraGroupBox1.Name = "UltraGroupBox1"
        Me.UltraGroupBox1.Size = New System.Drawing.Size(333, 434)
        Me.UltraGroupBox1.TabIndex = 1
        '
        'AdBrowser1
        '
        Me.AdBrowser1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AdBrowser1.Location = New System.Drawing.Point(3, 2)
        Me.AdBrowser1.Name = "AdBrowser1"
        Me.AdBrowser1.Padding = New System.Windows.Forms.Padding(4)
        Me.AdBrowser1.Size = New System.Drawing.Size(327, 361)
        Me.AdBrowser1.TabIndex = 4
        '
        'UltraGroupBox2
        '
        Me.UltraGroupBox2.BackColorInternal = System.Drawing.Color.Transparent
        Me.UltraGroupBox2.BorderStyle = Infragistics.Win.Misc.GroupBoxBorderStyle.Etched
        Me.UltraGroupBox2.Controls.Add(Me.LblSelection)
        Me.UltraGroupBox2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.UltraGroupBox2.Location = New System.Drawing.Point(3, 363)
        Me.UltraGroupBox2.Name = "UltraGroupBox2"
        Me.UltraGroupBox2.Size = New System.Drawing.Size(327, 37)
        Me.UltraGroupBox2.TabIndex = 2
        '
        'LblSelection
        '
        Appearance7.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        Appearance7.TextVAlignAsString = "Middle"
        Me.LblSelection.Appearance = Appearance7
        Me.LblSelection.BackColorInternal = System.Drawing.Color.Transparent
        Me.LblSelection.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LblSelection.Location = New System.Drawing.Point(1, 0)
        Me.LblSelection.Name = "LblSelection"
        Me.LblSelection.Size = New System.Drawing.Size(325, 36)
        Me.LblSelection.TabIndex = 1
        Me.LblSelection.WrapText = False
        '
        'UltraGroupBox3
        '
        Me.UltraGroupBox3.BackColorInternal = System.Drawing.Color.Transparent
        Me.UltraGroupBox3.BorderStyle = Infragistics.Win.Misc.GroupBoxBorderStyle.Etched
        Me.UltraGroupBox3.ContentPadding.Bottom = 2
        Me.UltraGroupBox3.ContentPadding.Left = 2
        Me.UltraGroupBox3.ContentPadding.Right = 2
        Me.UltraGroupBox3.ContentPadding.Top = 3
        Me.UltraGroupBox3.Controls.Add(Me.CmdCancel)
        Me.UltraGroupBox3.Controls.Add(Me.CmdSelect)
        Me.UltraGroupBox3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.UltraGroupBox3.Location = New System.Drawing.Point(3, 400)
        Me.UltraGroupBox3.Name = "UltraGroupBox3"
        Me.UltraGroupBox3.Padding = New System.Windows.Forms.Padding(2)
        Me.UltraGroupBox3.Size = New System.Drawing.Size(327, 31)
        Me.UltraGroupBox3.TabIndex = 3
        '
        'CmdCancel
        '
        Me.CmdCancel.Dock = System.Windows.Forms.DockStyle.Right
        Me.CmdCancel.Location = New System.Drawing.Point(132, 3)
        Me.CmdCancel.Name = "CmdCancel"
        Me.CmdCancel.Size = New System.Drawing.Size(96, 25)
        Me.CmdCancel.TabIndex = 1
        Me.CmdCancel.Text = "&Cancel"
        '
        'CmdSelect
        '
        Me.CmdSelect.Dock = System.Windows.Forms.DockStyle.Right
        Me.CmdSelect.Enabled = False
        Me.CmdSelect.Location = New System.Drawing.Point(228, 3)
        Me.CmdSelect.Name = "CmdSelect"
        Me.CmdSelect.Size = New System.Drawing.Size(96, 25)
        Me.CmdSelect.TabIndex = 0
        Me.CmdSelect.Text = "&Select"
        '
        'FormBrowseAD
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.Gainsboro
        Me.ClientSize = New System.Drawing.Size(341, 442)
        Me.Controls.Add(Me.UltraGroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormBrowseAD"
        Me.Padding = New System.Windows.Forms.Padding(4)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select an object"
        CType(Me.UltraGroupBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraGroupBox1.ResumeLayout(False)
        CType(Me.UltraGroupBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraGroupBox2.ResumeLayout(False)
        CType(Me.UltraGroupBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraGroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
