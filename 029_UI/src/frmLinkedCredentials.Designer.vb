<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLinkedCredentials
    Inherits ComponentFactory.Krypton.Toolkit.KryptonForm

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLinkedCredentials))
        Me.pnlMain = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.btnCancel = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.btnSave = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.btnDuplicateCredential = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.btnRemoveCredential = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.btnEditCredential = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.btnAddCredential = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.gridCredentials = New ComponentFactory.Krypton.Toolkit.KryptonDataGridView()
        Me.colSourceDN = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colLinkedDC = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colLinkedAccount = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lblblblbl = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.KryptonManager = New ComponentFactory.Krypton.Toolkit.KryptonManager(Me.components)
        Me.grpNewCredential = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me.btnCancelNewCredential = New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup()
        Me.btnSaveNewCredential = New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup()
        Me.grpNewLinkedCredential = New ComponentFactory.Krypton.Toolkit.KryptonGroupBox()
        Me.KryptonLabel3 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.txtPassword = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.KryptonLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.txtAccount = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.txtDomainDN = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.txtLinkedDomainController = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.KryptonLabel4 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblLinkedDomainControlleroptional = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        CType(Me.pnlMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMain.SuspendLayout()
        CType(Me.gridCredentials, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpNewCredential, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpNewCredential.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpNewCredential.Panel.SuspendLayout()
        Me.grpNewCredential.SuspendLayout()
        CType(Me.grpNewLinkedCredential, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpNewLinkedCredential.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpNewLinkedCredential.Panel.SuspendLayout()
        Me.grpNewLinkedCredential.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.btnCancel)
        Me.pnlMain.Controls.Add(Me.btnSave)
        Me.pnlMain.Controls.Add(Me.btnDuplicateCredential)
        Me.pnlMain.Controls.Add(Me.btnRemoveCredential)
        Me.pnlMain.Controls.Add(Me.btnEditCredential)
        Me.pnlMain.Controls.Add(Me.btnAddCredential)
        Me.pnlMain.Controls.Add(Me.gridCredentials)
        Me.pnlMain.Controls.Add(Me.lblblblbl)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Location = New System.Drawing.Point(0, 0)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(635, 400)
        Me.pnlMain.TabIndex = 0
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(313, 363)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(152, 25)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Values.Text = "Cancel"
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(471, 363)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(152, 25)
        Me.btnSave.TabIndex = 6
        Me.btnSave.Values.Text = "Save and Exit"
        '
        'btnDuplicateCredential
        '
        Me.btnDuplicateCredential.Location = New System.Drawing.Point(471, 226)
        Me.btnDuplicateCredential.Name = "btnDuplicateCredential"
        Me.btnDuplicateCredential.Size = New System.Drawing.Size(152, 25)
        Me.btnDuplicateCredential.TabIndex = 4
        Me.btnDuplicateCredential.Values.Text = "Duplicate Credential"
        '
        'btnRemoveCredential
        '
        Me.btnRemoveCredential.Location = New System.Drawing.Point(471, 183)
        Me.btnRemoveCredential.Name = "btnRemoveCredential"
        Me.btnRemoveCredential.Size = New System.Drawing.Size(152, 25)
        Me.btnRemoveCredential.TabIndex = 3
        Me.btnRemoveCredential.Values.Text = "Remove Credential"
        '
        'btnEditCredential
        '
        Me.btnEditCredential.Location = New System.Drawing.Point(471, 152)
        Me.btnEditCredential.Name = "btnEditCredential"
        Me.btnEditCredential.Size = New System.Drawing.Size(152, 25)
        Me.btnEditCredential.TabIndex = 2
        Me.btnEditCredential.Values.Text = "Edit Credential"
        '
        'btnAddCredential
        '
        Me.btnAddCredential.Location = New System.Drawing.Point(471, 121)
        Me.btnAddCredential.Name = "btnAddCredential"
        Me.btnAddCredential.Size = New System.Drawing.Size(152, 25)
        Me.btnAddCredential.TabIndex = 1
        Me.btnAddCredential.Values.Text = "Add Credential"
        '
        'gridCredentials
        '
        Me.gridCredentials.AllowUserToAddRows = False
        Me.gridCredentials.AllowUserToDeleteRows = False
        Me.gridCredentials.AllowUserToResizeRows = False
        Me.gridCredentials.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.Disable
        Me.gridCredentials.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colSourceDN, Me.colLinkedDC, Me.colLinkedAccount})
        Me.gridCredentials.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.gridCredentials.Location = New System.Drawing.Point(20, 121)
        Me.gridCredentials.MultiSelect = False
        Me.gridCredentials.Name = "gridCredentials"
        Me.gridCredentials.ReadOnly = True
        Me.gridCredentials.RowHeadersVisible = False
        Me.gridCredentials.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.gridCredentials.Size = New System.Drawing.Size(445, 207)
        Me.gridCredentials.StateCommon.Background.Color1 = System.Drawing.Color.White
        Me.gridCredentials.StateCommon.BackStyle = CType(44, ComponentFactory.Krypton.Toolkit.PaletteBackStyle)
        Me.gridCredentials.TabIndex = 0
        '
        'colSourceDN
        '
        Me.colSourceDN.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colSourceDN.HeaderText = "Domain DN"
        Me.colSourceDN.Name = "colSourceDN"
        Me.colSourceDN.ReadOnly = True
        '
        'colLinkedDC
        '
        Me.colLinkedDC.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colLinkedDC.HeaderText = "Linked Domain Controller"
        Me.colLinkedDC.Name = "colLinkedDC"
        Me.colLinkedDC.ReadOnly = True
        '
        'colLinkedAccount
        '
        Me.colLinkedAccount.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colLinkedAccount.HeaderText = "Linked Credential"
        Me.colLinkedAccount.Name = "colLinkedAccount"
        Me.colLinkedAccount.ReadOnly = True
        '
        'lblblblbl
        '
        Me.lblblblbl.AutoSize = False
        Me.lblblblbl.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lblblblbl.ForeColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.lblblblbl.Location = New System.Drawing.Point(14, 14)
        Me.lblblblbl.Name = "lblblblbl"
        Me.lblblblbl.Size = New System.Drawing.Size(597, 100)
        Me.lblblblbl.Text = resources.GetString("lblblblbl.Text")
        '
        'grpNewCredential
        '
        Me.grpNewCredential.ButtonSpecs.AddRange(New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup() {Me.btnCancelNewCredential, Me.btnSaveNewCredential})
        Me.grpNewCredential.Location = New System.Drawing.Point(14, 14)
        Me.grpNewCredential.Name = "grpNewCredential"
        '
        'grpNewCredential.Panel
        '
        Me.grpNewCredential.Panel.Controls.Add(Me.grpNewLinkedCredential)
        Me.grpNewCredential.Panel.Controls.Add(Me.txtDomainDN)
        Me.grpNewCredential.Panel.Controls.Add(Me.txtLinkedDomainController)
        Me.grpNewCredential.Panel.Controls.Add(Me.KryptonLabel4)
        Me.grpNewCredential.Panel.Controls.Add(Me.KryptonLabel1)
        Me.grpNewCredential.Panel.Controls.Add(Me.lblLinkedDomainControlleroptional)
        Me.grpNewCredential.Size = New System.Drawing.Size(453, 343)
        Me.grpNewCredential.TabIndex = 1
        Me.grpNewCredential.ValuesPrimary.Heading = "New Credential"
        Me.grpNewCredential.ValuesPrimary.Image = My.Resources.Resources.expandallicon
        Me.grpNewCredential.ValuesSecondary.Heading = ""
        Me.grpNewCredential.Visible = False
        '
        'btnCancelNewCredential
        '
        Me.btnCancelNewCredential.HeaderLocation = ComponentFactory.Krypton.Toolkit.HeaderLocation.SecondaryHeader
        Me.btnCancelNewCredential.Style = ComponentFactory.Krypton.Toolkit.PaletteButtonStyle.Standalone
        Me.btnCancelNewCredential.Text = "Cancel"
        Me.btnCancelNewCredential.UniqueName = "CFDE97D6324A179CE2FA3485A17AB631"
        '
        'btnSaveNewCredential
        '
        Me.btnSaveNewCredential.HeaderLocation = ComponentFactory.Krypton.Toolkit.HeaderLocation.SecondaryHeader
        Me.btnSaveNewCredential.Style = ComponentFactory.Krypton.Toolkit.PaletteButtonStyle.Standalone
        Me.btnSaveNewCredential.Text = "Save Credential"
        Me.btnSaveNewCredential.UniqueName = "8C6711F742CCBFE7400EA88443C3E47F"
        '
        'grpNewLinkedCredential
        '
        Me.grpNewLinkedCredential.GroupBackStyle = CType(19, ComponentFactory.Krypton.Toolkit.PaletteBackStyle)
        Me.grpNewLinkedCredential.Location = New System.Drawing.Point(12, 120)
        Me.grpNewLinkedCredential.Name = "grpNewLinkedCredential"
        '
        'grpNewLinkedCredential.Panel
        '
        Me.grpNewLinkedCredential.Panel.Controls.Add(Me.KryptonLabel3)
        Me.grpNewLinkedCredential.Panel.Controls.Add(Me.txtPassword)
        Me.grpNewLinkedCredential.Panel.Controls.Add(Me.KryptonLabel2)
        Me.grpNewLinkedCredential.Panel.Controls.Add(Me.txtAccount)
        Me.grpNewLinkedCredential.Size = New System.Drawing.Size(415, 150)
        Me.grpNewLinkedCredential.TabIndex = 5
        Me.grpNewLinkedCredential.Values.Heading = "Linked Credential"
        '
        'KryptonLabel3
        '
        Me.KryptonLabel3.Location = New System.Drawing.Point(4, 58)
        Me.KryptonLabel3.Name = "KryptonLabel3"
        Me.KryptonLabel3.Size = New System.Drawing.Size(62, 20)
        Me.KryptonLabel3.TabIndex = 2
        Me.KryptonLabel3.Values.Text = "Password"
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(27, 84)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(9679)
        Me.txtPassword.Size = New System.Drawing.Size(366, 20)
        Me.txtPassword.TabIndex = 3
        Me.txtPassword.UseSystemPasswordChar = True
        '
        'KryptonLabel2
        '
        Me.KryptonLabel2.Location = New System.Drawing.Point(4, 6)
        Me.KryptonLabel2.Name = "KryptonLabel2"
        Me.KryptonLabel2.Size = New System.Drawing.Size(308, 20)
        Me.KryptonLabel2.TabIndex = 0
        Me.KryptonLabel2.Values.Text = "Account - use either DOMAIN\user or user@dom.fqdn"
        '
        'txtAccount
        '
        Me.txtAccount.Location = New System.Drawing.Point(27, 32)
        Me.txtAccount.Name = "txtAccount"
        Me.txtAccount.Size = New System.Drawing.Size(366, 20)
        Me.txtAccount.TabIndex = 1
        '
        'txtDomainDN
        '
        Me.txtDomainDN.Location = New System.Drawing.Point(185, 17)
        Me.txtDomainDN.Name = "txtDomainDN"
        Me.txtDomainDN.Size = New System.Drawing.Size(244, 20)
        Me.txtDomainDN.TabIndex = 1
        '
        'txtLinkedDomainController
        '
        Me.txtLinkedDomainController.Location = New System.Drawing.Point(185, 94)
        Me.txtLinkedDomainController.Name = "txtLinkedDomainController"
        Me.txtLinkedDomainController.Size = New System.Drawing.Size(244, 20)
        Me.txtLinkedDomainController.TabIndex = 4
        '
        'KryptonLabel4
        '
        Me.KryptonLabel4.AutoSize = False
        Me.KryptonLabel4.LabelStyle = CType(11, ComponentFactory.Krypton.Toolkit.LabelStyle)
        Me.KryptonLabel4.Location = New System.Drawing.Point(185, 34)
        Me.KryptonLabel4.Name = "KryptonLabel4"
        Me.KryptonLabel4.Size = New System.Drawing.Size(244, 20)
        Me.KryptonLabel4.StateCommon.ShortText.Color1 = System.Drawing.Color.Gray
        Me.KryptonLabel4.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
        Me.KryptonLabel4.TabIndex = 2
        Me.KryptonLabel4.Values.Text = "(example:  dc=corp,dc=contoso,dc=com)"
        '
        'KryptonLabel1
        '
        Me.KryptonLabel1.Location = New System.Drawing.Point(12, 17)
        Me.KryptonLabel1.Name = "KryptonLabel1"
        Me.KryptonLabel1.Size = New System.Drawing.Size(167, 20)
        Me.KryptonLabel1.TabIndex = 0
        Me.KryptonLabel1.Values.Text = "Domain Distinguished Name"
        '
        'lblLinkedDomainControlleroptional
        '
        Me.lblLinkedDomainControlleroptional.Location = New System.Drawing.Point(12, 94)
        Me.lblLinkedDomainControlleroptional.Name = "lblLinkedDomainControlleroptional"
        Me.lblLinkedDomainControlleroptional.Size = New System.Drawing.Size(150, 20)
        Me.lblLinkedDomainControlleroptional.TabIndex = 3
        Me.lblLinkedDomainControlleroptional.Values.Text = "Linked Domain Controller"
        '
        'frmLinkedCredentials
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(635, 400)
        Me.Controls.Add(Me.grpNewCredential)
        Me.Controls.Add(Me.pnlMain)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmLinkedCredentials"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Linked Mailbox Credential Manager"
        CType(Me.pnlMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMain.ResumeLayout(False)
        CType(Me.gridCredentials, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpNewCredential.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpNewCredential.Panel.ResumeLayout(False)
        Me.grpNewCredential.Panel.PerformLayout()
        CType(Me.grpNewCredential, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpNewCredential.ResumeLayout(False)
        CType(Me.grpNewLinkedCredential.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpNewLinkedCredential.Panel.ResumeLayout(False)
        Me.grpNewLinkedCredential.Panel.PerformLayout()
        CType(Me.grpNewLinkedCredential, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpNewLinkedCredential.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlMain As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Friend WithEvents KryptonManager As ComponentFactory.Krypton.Toolkit.KryptonManager
    Friend WithEvents gridCredentials As ComponentFactory.Krypton.Toolkit.KryptonDataGridView
    Friend WithEvents lblblblbl As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
    Friend WithEvents btnCancel As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents btnSave As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents btnDuplicateCredential As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents btnRemoveCredential As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents btnEditCredential As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents btnAddCredential As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents colSourceDN As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colLinkedDC As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colLinkedAccount As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents grpNewCredential As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Friend WithEvents btnCancelNewCredential As ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup
    Friend WithEvents btnSaveNewCredential As ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup
    Friend WithEvents grpNewLinkedCredential As ComponentFactory.Krypton.Toolkit.KryptonGroupBox
    Friend WithEvents KryptonLabel3 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents txtPassword As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents KryptonLabel2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents txtAccount As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents txtLinkedDomainController As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents lblLinkedDomainControlleroptional As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents txtDomainDN As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents KryptonLabel4 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
End Class
