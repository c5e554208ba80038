<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEndpointEditor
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEndpointEditor))
        Me.lblProfileManagerApplication = New System.Windows.Forms.Label()
        Me.txtProfileManagerExe = New System.Windows.Forms.TextBox()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.lblURL = New System.Windows.Forms.Label()
        Me.txtURL = New System.Windows.Forms.TextBox()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnReload = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblProfileManagerApplication
        '
        Me.lblProfileManagerApplication.AutoSize = True
        Me.lblProfileManagerApplication.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProfileManagerApplication.Location = New System.Drawing.Point(9, 11)
        Me.lblProfileManagerApplication.Name = "lblProfileManagerApplication"
        Me.lblProfileManagerApplication.Size = New System.Drawing.Size(174, 17)
        Me.lblProfileManagerApplication.TabIndex = 0
        Me.lblProfileManagerApplication.Text = "Profile Manager Application:"
        '
        'txtProfileManagerExe
        '
        Me.txtProfileManagerExe.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtProfileManagerExe.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtProfileManagerExe.Location = New System.Drawing.Point(189, 8)
        Me.txtProfileManagerExe.Name = "txtProfileManagerExe"
        Me.txtProfileManagerExe.ReadOnly = True
        Me.txtProfileManagerExe.Size = New System.Drawing.Size(323, 23)
        Me.txtProfileManagerExe.TabIndex = 1
        '
        'btnBrowse
        '
        Me.btnBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBrowse.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnBrowse.Image = CType(resources.GetObject("btnBrowse.Image"), System.Drawing.Image)
        Me.btnBrowse.ImageAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.btnBrowse.Location = New System.Drawing.Point(518, 8)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(79, 23)
        Me.btnBrowse.TabIndex = 2
        Me.btnBrowse.Text = "Browse..."
        Me.btnBrowse.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnBrowse.UseVisualStyleBackColor = True
        '
        'lblURL
        '
        Me.lblURL.AutoSize = True
        Me.lblURL.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblURL.Location = New System.Drawing.Point(9, 42)
        Me.lblURL.Name = "lblURL"
        Me.lblURL.Size = New System.Drawing.Size(90, 17)
        Me.lblURL.TabIndex = 3
        Me.lblURL.Text = "Endpoint URL:"
        '
        'txtURL
        '
        Me.txtURL.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtURL.Enabled = False
        Me.txtURL.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtURL.Location = New System.Drawing.Point(111, 39)
        Me.txtURL.MaxLength = 1024
        Me.txtURL.Name = "txtURL"
        Me.txtURL.Size = New System.Drawing.Size(484, 23)
        Me.txtURL.TabIndex = 4
        '
        'btnApply
        '
        Me.btnApply.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnApply.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnApply.Enabled = False
        Me.btnApply.ImageAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.btnApply.Location = New System.Drawing.Point(433, 68)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(79, 23)
        Me.btnApply.TabIndex = 5
        Me.btnApply.Text = "&Apply"
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.ImageAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.btnCancel.Location = New System.Drawing.Point(349, 68)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(79, 23)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.ImageAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.btnClose.Location = New System.Drawing.Point(518, 68)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(79, 23)
        Me.btnClose.TabIndex = 5
        Me.btnClose.Text = "&Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnReload
        '
        Me.btnReload.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnReload.Enabled = False
        Me.btnReload.ImageAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.btnReload.Location = New System.Drawing.Point(9, 68)
        Me.btnReload.Name = "btnReload"
        Me.btnReload.Size = New System.Drawing.Size(124, 23)
        Me.btnReload.TabIndex = 7
        Me.btnReload.Text = "&Reload URL from file"
        Me.btnReload.UseVisualStyleBackColor = True
        '
        'frmEndpointEditor
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(607, 98)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnReload)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.txtURL)
        Me.Controls.Add(Me.lblURL)
        Me.Controls.Add(Me.btnBrowse)
        Me.Controls.Add(Me.txtProfileManagerExe)
        Me.Controls.Add(Me.lblProfileManagerApplication)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmEndpointEditor"
        Me.Text = "Profile Manager Endpoint Configuration Editor"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents lblProfileManagerApplication As System.Windows.Forms.Label
    Private WithEvents txtProfileManagerExe As System.Windows.Forms.TextBox
    Private WithEvents btnBrowse As System.Windows.Forms.Button
    Private WithEvents lblURL As System.Windows.Forms.Label
    Private WithEvents txtURL As System.Windows.Forms.TextBox
    Private WithEvents btnApply As System.Windows.Forms.Button
    Private WithEvents btnCancel As System.Windows.Forms.Button
    Private WithEvents btnClose As System.Windows.Forms.Button
    Private WithEvents btnReload As System.Windows.Forms.Button

End Class
