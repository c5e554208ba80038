<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlScriptPicker
    Inherits System.Windows.Forms.UserControl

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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlScriptPicker))
        Me.cboEvent = New ComponentFactory.Krypton.Toolkit.KryptonComboBox()
        Me.btnCreateEditScript = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.lblDescription = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.tipDesc = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnUnlock = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.lblAccessLevel = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        CType(Me.cboEvent, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cboEvent
        '
        Me.cboEvent.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboEvent.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboEvent.DropDownWidth = 261
        Me.cboEvent.Enabled = false
        Me.cboEvent.FormattingEnabled = True
        Me.cboEvent.Location = New System.Drawing.Point(3, 3)
        Me.cboEvent.Name = "cboEvent"
        Me.cboEvent.Size = New System.Drawing.Size(268, 17)
        Me.cboEvent.TabIndex = 0
        '
        'btnCreateEditScript
        '
        Me.btnCreateEditScript.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCreateEditScript.Enabled = false
        Me.btnCreateEditScript.Location = New System.Drawing.Point(156, 30)
        Me.btnCreateEditScript.Name = "btnCreateEditScript"
        Me.btnCreateEditScript.Size = New System.Drawing.Size(115, 25)
        Me.btnCreateEditScript.TabIndex = 2
        Me.btnCreateEditScript.Values.Text = "Create/Edit Script"
        '
        'lblDescription
        '
        Me.lblDescription.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDescription.Location = New System.Drawing.Point(274, 4)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(22, 18)
        Me.lblDescription.TabIndex = 3
        Me.tipDesc.SetToolTip(Me.lblDescription, "Select an event from the drop down.  Hover over this icon after selection to get a" & _
        " description of the event.")
        Me.lblDescription.Values.Image = CType(resources.GetObject("lblDescription.Values.Image"), System.Drawing.Image)
        Me.lblDescription.Values.Text = ""
        '
        'tipDesc
        '
        Me.tipDesc.AutoPopDelay = 30000
        Me.tipDesc.InitialDelay = 500
        Me.tipDesc.IsBalloon = True
        Me.tipDesc.ReshowDelay = 100
        '
        'btnUnlock
        '
        Me.btnUnlock.Location = New System.Drawing.Point(3, 30)
        Me.btnUnlock.Name = "btnUnlock"
        Me.btnUnlock.Size = New System.Drawing.Size(25, 25)
        Me.btnUnlock.TabIndex = 4
        Me.tipDesc.SetToolTip(Me.btnUnlock, "Unlock to edit scripts")
        Me.btnUnlock.Values.Image = My.Resources.Resources.lock8_16x16x32
        Me.btnUnlock.Values.Text = ""
        '
        'lblAccessLevel
        '
        Me.lblAccessLevel.Location = New System.Drawing.Point(28, 35)
        Me.lblAccessLevel.Name = "lblAccessLevel"
        Me.lblAccessLevel.Size = New System.Drawing.Size(72, 18)
        Me.lblAccessLevel.StateCommon.ShortText.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAccessLevel.TabIndex = 5
        Me.lblAccessLevel.Values.Text = "Access Level:"
        '
        'ctlScriptPicker
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Controls.Add(Me.btnUnlock)
        Me.Controls.Add(Me.lblDescription)
        Me.Controls.Add(Me.btnCreateEditScript)
        Me.Controls.Add(Me.cboEvent)
        Me.Controls.Add(Me.lblAccessLevel)
        Me.MaximumSize = New System.Drawing.Size(0, 58)
        Me.MinimumSize = New System.Drawing.Size(300, 58)
        Me.Name = "ctlScriptPicker"
        Me.Size = New System.Drawing.Size(300, 58)
        CType(Me.cboEvent, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout

End Sub
    Private WithEvents cboEvent As ComponentFactory.Krypton.Toolkit.KryptonComboBox
    Private WithEvents btnCreateEditScript As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents lblDescription As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents tipDesc As System.Windows.Forms.ToolTip
    Private WithEvents btnUnlock As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents lblAccessLevel As ComponentFactory.Krypton.Toolkit.KryptonLabel

End Class
