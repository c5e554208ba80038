<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmNewOffice365UserOptions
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.cboUserLocation = New System.Windows.Forms.ComboBox()
        Me.chkUserMustChangePassword = New System.Windows.Forms.CheckBox()
        Me.RdoAutoGenPassword = New System.Windows.Forms.RadioButton()
        Me.RdoSpecifyPassword = New System.Windows.Forms.RadioButton()
        Me.txtNewPassword = New System.Windows.Forms.TextBox()
        Me.txtNewPassword2 = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lblPassStrength = New System.Windows.Forms.Label()
        Me.cboSelectUPNSuffix = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(424, 306)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 7
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 8
        Me.Cancel_Button.Text = "Cancel"
        '
        'cboUserLocation
        '
        Me.cboUserLocation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboUserLocation.FormattingEnabled = True
        Me.cboUserLocation.Location = New System.Drawing.Point(143, 127)
        Me.cboUserLocation.Name = "cboUserLocation"
        Me.cboUserLocation.Size = New System.Drawing.Size(235, 21)
        Me.cboUserLocation.TabIndex = 1
        '
        'chkUserMustChangePassword
        '
        Me.chkUserMustChangePassword.AutoSize = True
        Me.chkUserMustChangePassword.Checked = True
        Me.chkUserMustChangePassword.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkUserMustChangePassword.Location = New System.Drawing.Point(17, 270)
        Me.chkUserMustChangePassword.Name = "chkUserMustChangePassword"
        Me.chkUserMustChangePassword.Size = New System.Drawing.Size(384, 17)
        Me.chkUserMustChangePassword.TabIndex = 6
        Me.chkUserMustChangePassword.Text = "Make this user change their password with Outlook Web App on next login. "
        Me.chkUserMustChangePassword.UseVisualStyleBackColor = True
        '
        'RdoAutoGenPassword
        '
        Me.RdoAutoGenPassword.AutoSize = True
        Me.RdoAutoGenPassword.Checked = True
        Me.RdoAutoGenPassword.Location = New System.Drawing.Point(17, 166)
        Me.RdoAutoGenPassword.Name = "RdoAutoGenPassword"
        Me.RdoAutoGenPassword.Size = New System.Drawing.Size(148, 17)
        Me.RdoAutoGenPassword.TabIndex = 2
        Me.RdoAutoGenPassword.TabStop = True
        Me.RdoAutoGenPassword.Text = "Auto-Generated password"
        Me.RdoAutoGenPassword.UseVisualStyleBackColor = True
        '
        'RdoSpecifyPassword
        '
        Me.RdoSpecifyPassword.AutoSize = True
        Me.RdoSpecifyPassword.Location = New System.Drawing.Point(17, 190)
        Me.RdoSpecifyPassword.Name = "RdoSpecifyPassword"
        Me.RdoSpecifyPassword.Size = New System.Drawing.Size(109, 17)
        Me.RdoSpecifyPassword.TabIndex = 3
        Me.RdoSpecifyPassword.Text = "Specify Password"
        Me.RdoSpecifyPassword.UseVisualStyleBackColor = True
        '
        'txtNewPassword
        '
        Me.txtNewPassword.Enabled = False
        Me.txtNewPassword.Location = New System.Drawing.Point(147, 211)
        Me.txtNewPassword.MaxLength = 16
        Me.txtNewPassword.Name = "txtNewPassword"
        Me.txtNewPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtNewPassword.Size = New System.Drawing.Size(299, 20)
        Me.txtNewPassword.TabIndex = 4
        '
        'txtNewPassword2
        '
        Me.txtNewPassword2.Enabled = False
        Me.txtNewPassword2.Location = New System.Drawing.Point(147, 235)
        Me.txtNewPassword2.MaxLength = 16
        Me.txtNewPassword2.Name = "txtNewPassword2"
        Me.txtNewPassword2.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtNewPassword2.Size = New System.Drawing.Size(299, 20)
        Me.txtNewPassword2.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 130)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(132, 13)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Select User Country Code:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.Label2.Size = New System.Drawing.Size(315, 34)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "New Office 365 user options"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label3.Location = New System.Drawing.Point(0, 34)
        Me.Label3.Name = "Label3"
        Me.Label3.Padding = New System.Windows.Forms.Padding(15, 2, 0, 0)
        Me.Label3.Size = New System.Drawing.Size(357, 15)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Please specify the options to be used when creating the selected users"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(59, 214)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(84, 13)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "Enter Password:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(45, 238)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(100, 13)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "Re-enter Password:"
        '
        'lblPassStrength
        '
        Me.lblPassStrength.BackColor = System.Drawing.Color.IndianRed
        Me.lblPassStrength.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPassStrength.Location = New System.Drawing.Point(452, 211)
        Me.lblPassStrength.Name = "lblPassStrength"
        Me.lblPassStrength.Size = New System.Drawing.Size(95, 19)
        Me.lblPassStrength.TabIndex = 12
        Me.lblPassStrength.Text = "password strength"
        Me.lblPassStrength.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboSelectUPNSuffix
        '
        Me.cboSelectUPNSuffix.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSelectUPNSuffix.FormattingEnabled = True
        Me.cboSelectUPNSuffix.Location = New System.Drawing.Point(143, 97)
        Me.cboSelectUPNSuffix.Name = "cboSelectUPNSuffix"
        Me.cboSelectUPNSuffix.Size = New System.Drawing.Size(235, 21)
        Me.cboSelectUPNSuffix.TabIndex = 0
        Me.cboSelectUPNSuffix.Tag = ""
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(45, 100)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(93, 13)
        Me.Label6.TabIndex = 14
        Me.Label6.Text = "Select UPN suffix:"
        '
        'FrmNewOffice365UserOptions
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(582, 347)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.cboSelectUPNSuffix)
        Me.Controls.Add(Me.lblPassStrength)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtNewPassword2)
        Me.Controls.Add(Me.txtNewPassword)
        Me.Controls.Add(Me.RdoSpecifyPassword)
        Me.Controls.Add(Me.RdoAutoGenPassword)
        Me.Controls.Add(Me.chkUserMustChangePassword)
        Me.Controls.Add(Me.cboUserLocation)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmNewOffice365UserOptions"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Create new Office365 Users"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents cboUserLocation As System.Windows.Forms.ComboBox
    Friend WithEvents chkUserMustChangePassword As System.Windows.Forms.CheckBox
    Friend WithEvents RdoAutoGenPassword As System.Windows.Forms.RadioButton
    Friend WithEvents RdoSpecifyPassword As System.Windows.Forms.RadioButton
    Friend WithEvents txtNewPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtNewPassword2 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lblPassStrength As System.Windows.Forms.Label
    Friend WithEvents cboSelectUPNSuffix As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
End Class
