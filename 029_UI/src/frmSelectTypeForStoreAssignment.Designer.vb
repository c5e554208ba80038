Imports ComponentFactory.Krypton.Toolkit


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectTypeForStoreAssignment
    Inherits KryptonForm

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
        Me.KryptonPanel = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.KryptonManager = New ComponentFactory.Krypton.Toolkit.KryptonManager(Me.components)
        Me.lbl1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.chkUnassigned = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.chkMerge = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.chkReprovisioned = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.chkAssigned = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.lblUnassigned = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblMerge = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblReprovisioned = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblAssigned = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.btnOK = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.btnCancel = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        CType(Me.KryptonPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'KryptonPanel
        '
        Me.KryptonPanel.Controls.Add(Me.btnCancel)
        Me.KryptonPanel.Controls.Add(Me.btnOK)
        Me.KryptonPanel.Controls.Add(Me.lblAssigned)
        Me.KryptonPanel.Controls.Add(Me.lblReprovisioned)
        Me.KryptonPanel.Controls.Add(Me.lblMerge)
        Me.KryptonPanel.Controls.Add(Me.lblUnassigned)
        Me.KryptonPanel.Controls.Add(Me.chkAssigned)
        Me.KryptonPanel.Controls.Add(Me.chkReprovisioned)
        Me.KryptonPanel.Controls.Add(Me.chkMerge)
        Me.KryptonPanel.Controls.Add(Me.chkUnassigned)
        Me.KryptonPanel.Controls.Add(Me.lbl1)
        Me.KryptonPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.KryptonPanel.Location = New System.Drawing.Point(0, 0)
        Me.KryptonPanel.Name = "KryptonPanel"
        Me.KryptonPanel.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2007Blue
        Me.KryptonPanel.PanelBackStyle = ComponentFactory.Krypton.Toolkit.PaletteBackStyle.GridHeaderRowSheet
        Me.KryptonPanel.Size = New System.Drawing.Size(627, 199)
        Me.KryptonPanel.TabIndex = 0
        '
        'KryptonManager
        '
        Me.KryptonManager.GlobalPaletteMode = ComponentFactory.Krypton.Toolkit.PaletteModeManager.Office2007Blue
        '
        'lbl1
        '
        Me.lbl1.Location = New System.Drawing.Point(11, 13)
        Me.lbl1.Name = "lbl1"
        Me.lbl1.Size = New System.Drawing.Size(604, 20)
        Me.lbl1.TabIndex = 0
        Me.lbl1.Values.Text = "The list of accounts contain multiple 'States'.  Use this dialog to determine how" & _
            " the selection should be made"
        '
        'chkUnassigned
        '
        Me.chkUnassigned.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.chkUnassigned.Location = New System.Drawing.Point(167, 49)
        Me.chkUnassigned.Name = "chkUnassigned"
        Me.chkUnassigned.Size = New System.Drawing.Size(197, 20)
        Me.chkUnassigned.TabIndex = 1
        Me.chkUnassigned.Text = "Select all 'Unassigned' Accounts"
        Me.chkUnassigned.Values.Text = "Select all 'Unassigned' Accounts"
        '
        'chkMerge
        '
        Me.chkMerge.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.chkMerge.Location = New System.Drawing.Point(167, 75)
        Me.chkMerge.Name = "chkMerge"
        Me.chkMerge.Size = New System.Drawing.Size(170, 20)
        Me.chkMerge.TabIndex = 1
        Me.chkMerge.Text = "Select all 'Merge' Accounts"
        Me.chkMerge.Values.Text = "Select all 'Merge' Accounts"
        '
        'chkReprovisioned
        '
        Me.chkReprovisioned.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.chkReprovisioned.Location = New System.Drawing.Point(167, 101)
        Me.chkReprovisioned.Name = "chkReprovisioned"
        Me.chkReprovisioned.Size = New System.Drawing.Size(212, 20)
        Me.chkReprovisioned.TabIndex = 1
        Me.chkReprovisioned.Text = "Select all 'Reprovisioned' Accounts"
        Me.chkReprovisioned.Values.Text = "Select all 'Reprovisioned' Accounts"
        '
        'chkAssigned
        '
        Me.chkAssigned.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.chkAssigned.Location = New System.Drawing.Point(167, 127)
        Me.chkAssigned.Name = "chkAssigned"
        Me.chkAssigned.Size = New System.Drawing.Size(184, 20)
        Me.chkAssigned.TabIndex = 1
        Me.chkAssigned.Text = "Select all 'Assigned' Accounts"
        Me.chkAssigned.Values.Text = "Select all 'Assigned' Accounts"
        '
        'lblUnassigned
        '
        Me.lblUnassigned.Location = New System.Drawing.Point(401, 49)
        Me.lblUnassigned.Name = "lblUnassigned"
        Me.lblUnassigned.Size = New System.Drawing.Size(58, 20)
        Me.lblUnassigned.TabIndex = 2
        Me.lblUnassigned.Values.Text = "Total: {0}"
        '
        'lblMerge
        '
        Me.lblMerge.Location = New System.Drawing.Point(401, 75)
        Me.lblMerge.Name = "lblMerge"
        Me.lblMerge.Size = New System.Drawing.Size(58, 20)
        Me.lblMerge.TabIndex = 2
        Me.lblMerge.Values.Text = "Total: {0}"
        '
        'lblReprovisioned
        '
        Me.lblReprovisioned.Location = New System.Drawing.Point(401, 101)
        Me.lblReprovisioned.Name = "lblReprovisioned"
        Me.lblReprovisioned.Size = New System.Drawing.Size(58, 20)
        Me.lblReprovisioned.TabIndex = 2
        Me.lblReprovisioned.Values.Text = "Total: {0}"
        '
        'lblAssigned
        '
        Me.lblAssigned.Location = New System.Drawing.Point(401, 127)
        Me.lblAssigned.Name = "lblAssigned"
        Me.lblAssigned.Size = New System.Drawing.Size(58, 20)
        Me.lblAssigned.TabIndex = 2
        Me.lblAssigned.Values.Text = "Total: {0}"
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(474, 162)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(141, 25)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Values.Text = "&Close and select"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(327, 162)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(141, 25)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Values.Text = "C&ancel"
        '
        'frmSelectTypeForStoreAssignment
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(627, 199)
        Me.ControlBox = False
        Me.Controls.Add(Me.KryptonPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.GroupBackStyle = ComponentFactory.Krypton.Toolkit.PaletteBackStyle.GridBackgroundList
        Me.Name = "frmSelectTypeForStoreAssignment"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Multiple States Selected..."
        CType(Me.KryptonPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonPanel.ResumeLayout(False)
        Me.KryptonPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents KryptonPanel As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Friend WithEvents KryptonManager As ComponentFactory.Krypton.Toolkit.KryptonManager
    Friend WithEvents chkReprovisioned As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents chkMerge As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents chkUnassigned As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents lbl1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents btnCancel As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents btnOK As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents lblAssigned As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lblReprovisioned As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lblMerge As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lblUnassigned As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents chkAssigned As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
End Class
