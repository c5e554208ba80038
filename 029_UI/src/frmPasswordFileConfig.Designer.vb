<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPasswordFileConfig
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPasswordFileConfig))
        Me.components = New System.ComponentModel.Container()
        Dim UltraToolTipInfo3 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo(resources.GetString("KryptonLabel1.UltraToolTip"), Infragistics.Win.ToolTipImage.[Default], "PMCC File", Infragistics.Win.DefaultableBoolean.[True])
        Dim UltraToolTipInfo1 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Ellerix can export the list of credentials to a " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "secure, encrypted file that can be copied " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "from one computer to another, if needed.", Infragistics.Win.ToolTipImage.[Default], "PWC files", Infragistics.Win.DefaultableBoolean.[True])
        Dim UltraToolTipInfo2 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo(resources.GetString("KryptonLabel4.UltraToolTip"), Infragistics.Win.ToolTipImage.[Default], "Import from text file", Infragistics.Win.DefaultableBoolean.[True])
        Me.gridPasswords = New ComponentFactory.Krypton.Toolkit.KryptonDataGridView()
        Me.colSMTP = New ComponentFactory.Krypton.Toolkit.KryptonDataGridViewTextBoxColumn()
        Me.colDomain = New ComponentFactory.Krypton.Toolkit.KryptonDataGridViewTextBoxColumn()
        Me.colUsername = New ComponentFactory.Krypton.Toolkit.KryptonDataGridViewTextBoxColumn()
        Me.colPassword = New ComponentFactory.Krypton.Toolkit.KryptonDataGridViewTextBoxColumn()
        Me.btnImportText = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.btnSetText = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.btnImportPMCC = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.btnSave = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.btnCancel = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.btnExportPWC = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.tips = New Infragistics.Win.UltraWinToolTip.UltraToolTipManager(Me.components)
        Me.KryptonLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel4 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.btnImportPWC = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.status = New Infragistics.Win.UltraWinStatusBar.UltraStatusBar()
        Me.KryptonBorderEdge1 = New ComponentFactory.Krypton.Toolkit.KryptonBorderEdge()
        Me.btnClear = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.btnPrefix = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.btnSuffix = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        CType(Me.gridPasswords, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gridPasswords
        '
        Me.gridPasswords.AllowUserToResizeRows = False
        Me.gridPasswords.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.gridPasswords.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.gridPasswords.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllHeaders
        Me.gridPasswords.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colSMTP, Me.colDomain, Me.colUsername, Me.colPassword})
        Me.gridPasswords.Location = New System.Drawing.Point(12, 32)
        Me.gridPasswords.Name = "gridPasswords"
        Me.gridPasswords.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.gridPasswords.Size = New System.Drawing.Size(596, 344)
        Me.gridPasswords.StateCommon.BackStyle = CType(44, ComponentFactory.Krypton.Toolkit.PaletteBackStyle)
        Me.gridPasswords.StateCommon.HeaderColumn.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.gridPasswords.StateCommon.HeaderRow.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.gridPasswords.TabIndex = 0
        '
        'colSMTP
        '
        Me.colSMTP.HeaderText = "SMTP Address"
        Me.colSMTP.Name = "colSMTP"
        '
        'colDomain
        '
        Me.colDomain.HeaderText = "User Domain"
        Me.colDomain.Name = "colDomain"
        '
        'colUsername
        '
        Me.colUsername.HeaderText = "Username"
        Me.colUsername.Name = "colUsername"
        '
        'colPassword
        '
        Me.colPassword.HeaderText = "Password"
        Me.colPassword.Name = "colPassword"
        '
        'btnImportText
        '
        Me.btnImportText.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnImportText.Location = New System.Drawing.Point(614, 32)
        Me.btnImportText.Name = "btnImportText"
        Me.btnImportText.Size = New System.Drawing.Size(153, 25)
        Me.btnImportText.TabIndex = 1
        Me.btnImportText.Values.Text = "Import from text file"
        '
        'btnSetText
        '
        Me.btnSetText.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.btnSetText.Location = New System.Drawing.Point(614, 112)
        Me.btnSetText.Name = "btnSetText"
        Me.btnSetText.Size = New System.Drawing.Size(153, 25)
        Me.btnSetText.TabIndex = 5
        Me.btnSetText.Values.Text = "Set text for selected cells"
        '
        'btnImportPMCC
        '
        Me.btnImportPMCC.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnImportPMCC.Location = New System.Drawing.Point(614, 63)
        Me.btnImportPMCC.Name = "btnImportPMCC"
        Me.btnImportPMCC.Size = New System.Drawing.Size(153, 25)
        Me.btnImportPMCC.TabIndex = 3
        Me.btnImportPMCC.Values.Text = "Import from PMCC file"
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Location = New System.Drawing.Point(614, 351)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(153, 25)
        Me.btnSave.TabIndex = 13
        Me.btnSave.Values.Text = "Save and Close"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(614, 320)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(153, 25)
        Me.btnCancel.TabIndex = 12
        Me.btnCancel.Values.Text = "Cancel"
        '
        'btnExportPWC
        '
        Me.btnExportPWC.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExportPWC.Location = New System.Drawing.Point(614, 286)
        Me.btnExportPWC.Name = "btnExportPWC"
        Me.btnExportPWC.Size = New System.Drawing.Size(153, 25)
        Me.btnExportPWC.TabIndex = 11
        Me.btnExportPWC.Values.Text = "Export as PWC file..."
        '
        'KryptonLabel1
        '
        Me.KryptonLabel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.KryptonLabel1.Location = New System.Drawing.Point(766, 67)
        Me.KryptonLabel1.Name = "KryptonLabel1"
        Me.KryptonLabel1.Size = New System.Drawing.Size(22, 18)
        Me.KryptonLabel1.TabIndex = 4
        UltraToolTipInfo3.Enabled = Infragistics.Win.DefaultableBoolean.[True]
        UltraToolTipInfo3.ToolTipText = resources.GetString("UltraToolTipInfo3.ToolTipText")
        UltraToolTipInfo3.ToolTipTitle = "PMCC File"
        Me.tips.SetUltraToolTip(Me.KryptonLabel1, UltraToolTipInfo3)
        Me.KryptonLabel1.Values.Image = My.Resources.Resources.unknown
        Me.KryptonLabel1.Values.Text = ""
        '
        'tips
        '
        Me.tips.AutoPopDelay = 15000
        Me.tips.ContainingControl = Me
        Me.tips.DisplayStyle = CType(3, Infragistics.Win.ToolTipDisplayStyle)
        Me.tips.InitialDelay = 100
        '
        'KryptonLabel2
        '
        Me.KryptonLabel2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.KryptonLabel2.Location = New System.Drawing.Point(766, 274)
        Me.KryptonLabel2.Name = "KryptonLabel2"
        Me.KryptonLabel2.Size = New System.Drawing.Size(22, 18)
        Me.KryptonLabel2.TabIndex = 10
        UltraToolTipInfo1.Enabled = Infragistics.Win.DefaultableBoolean.[True]
        UltraToolTipInfo1.ToolTipText = "Ellerix can export the list of credentials to a " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "secure, encrypted file that can be copied " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "from one computer to another, if n" & _
            "eeded."
        UltraToolTipInfo1.ToolTipTitle = "PWC files"
        Me.tips.SetUltraToolTip(Me.KryptonLabel2, UltraToolTipInfo1)
        Me.KryptonLabel2.Values.Image = My.Resources.Resources.unknown
        Me.KryptonLabel2.Values.Text = ""
        '
        'KryptonLabel4
        '
        Me.KryptonLabel4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.KryptonLabel4.Location = New System.Drawing.Point(766, 36)
        Me.KryptonLabel4.Name = "KryptonLabel4"
        Me.KryptonLabel4.Size = New System.Drawing.Size(22, 18)
        Me.KryptonLabel4.TabIndex = 2
        UltraToolTipInfo2.Enabled = Infragistics.Win.DefaultableBoolean.[True]
        UltraToolTipInfo2.ToolTipText = resources.GetString("UltraToolTipInfo2.ToolTipText")
        UltraToolTipInfo2.ToolTipTitle = "Import from text file"
        Me.tips.SetUltraToolTip(Me.KryptonLabel4, UltraToolTipInfo2)
        Me.KryptonLabel4.Values.Image = My.Resources.Resources.unknown
        Me.KryptonLabel4.Values.Text = ""
        '
        'btnImportPWC
        '
        Me.btnImportPWC.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnImportPWC.Location = New System.Drawing.Point(614, 255)
        Me.btnImportPWC.Name = "btnImportPWC"
        Me.btnImportPWC.Size = New System.Drawing.Size(153, 25)
        Me.btnImportPWC.TabIndex = 9
        Me.btnImportPWC.Values.Text = "Import from PWC file..."
        '
        'status
        '
        Me.status.Location = New System.Drawing.Point(0, 392)
        Me.status.Name = "status"
        Me.status.Size = New System.Drawing.Size(796, 23)
        Me.status.TabIndex = 14
        '
        'KryptonBorderEdge1
        '
        Me.KryptonBorderEdge1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.KryptonBorderEdge1.Location = New System.Drawing.Point(776, 259)
        Me.KryptonBorderEdge1.Name = "KryptonBorderEdge1"
        Me.KryptonBorderEdge1.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.KryptonBorderEdge1.Size = New System.Drawing.Size(1, 50)
        Me.KryptonBorderEdge1.Text = "KryptonBorderEdge1"
        '
        'btnClear
        '
        Me.btnClear.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.btnClear.Location = New System.Drawing.Point(614, 143)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(153, 25)
        Me.btnClear.TabIndex = 6
        Me.btnClear.Values.Text = "Clear text for selected cells"
        '
        'btnPrefix
        '
        Me.btnPrefix.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.btnPrefix.Location = New System.Drawing.Point(614, 174)
        Me.btnPrefix.Name = "btnPrefix"
        Me.btnPrefix.Size = New System.Drawing.Size(153, 25)
        Me.btnPrefix.TabIndex = 7
        Me.btnPrefix.Values.Text = "Add prefix to selected cells"
        '
        'btnSuffix
        '
        Me.btnSuffix.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.btnSuffix.Location = New System.Drawing.Point(614, 205)
        Me.btnSuffix.Name = "btnSuffix"
        Me.btnSuffix.Size = New System.Drawing.Size(153, 25)
        Me.btnSuffix.TabIndex = 8
        Me.btnSuffix.Values.Text = "Add suffix to selected cells"
        '
        'frmPasswordFileConfig
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(796, 415)
        Me.Controls.Add(Me.status)
        Me.Controls.Add(Me.btnImportPMCC)
        Me.Controls.Add(Me.btnImportPWC)
        Me.Controls.Add(Me.btnExportPWC)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnSuffix)
        Me.Controls.Add(Me.btnPrefix)
        Me.Controls.Add(Me.btnClear)
        Me.Controls.Add(Me.btnSetText)
        Me.Controls.Add(Me.btnImportText)
        Me.Controls.Add(Me.gridPasswords)
        Me.Controls.Add(Me.KryptonLabel2)
        Me.Controls.Add(Me.KryptonLabel4)
        Me.Controls.Add(Me.KryptonLabel1)
        Me.Controls.Add(Me.KryptonBorderEdge1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "frmPasswordFileConfig"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Mailbox Password Configuration"
        CType(Me.gridPasswords, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents gridPasswords As ComponentFactory.Krypton.Toolkit.KryptonDataGridView
    Friend WithEvents colSMTP As ComponentFactory.Krypton.Toolkit.KryptonDataGridViewTextBoxColumn
    Friend WithEvents colDomain As ComponentFactory.Krypton.Toolkit.KryptonDataGridViewTextBoxColumn
    Friend WithEvents colUsername As ComponentFactory.Krypton.Toolkit.KryptonDataGridViewTextBoxColumn
    Friend WithEvents colPassword As ComponentFactory.Krypton.Toolkit.KryptonDataGridViewTextBoxColumn
    Friend WithEvents btnImportText As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents btnSetText As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents btnImportPMCC As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents btnSave As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents btnCancel As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents btnExportPWC As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents tips As Infragistics.Win.UltraWinToolTip.UltraToolTipManager
    Friend WithEvents KryptonLabel2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents status As Infragistics.Win.UltraWinStatusBar.UltraStatusBar
    Friend WithEvents btnImportPWC As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents KryptonLabel4 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents KryptonBorderEdge1 As ComponentFactory.Krypton.Toolkit.KryptonBorderEdge
    Friend WithEvents btnClear As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents btnSuffix As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents btnPrefix As ComponentFactory.Krypton.Toolkit.KryptonButton

End Class
