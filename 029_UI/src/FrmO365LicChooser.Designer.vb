<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmO365LicChooser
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
        Me.BtnRefresh = New System.Windows.Forms.Button()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.LVLicenses = New System.Windows.Forms.ListView()
        Me.LicName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Total = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Expired = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Assigned = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.BtnRefresh, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 1, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(5, 281)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(452, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'BtnRefresh
        '
        Me.BtnRefresh.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BtnRefresh.Location = New System.Drawing.Point(79, 3)
        Me.BtnRefresh.Name = "BtnRefresh"
        Me.BtnRefresh.Size = New System.Drawing.Size(67, 23)
        Me.BtnRefresh.TabIndex = 1
        Me.BtnRefresh.Text = "&Refresh"
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(305, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "&Select"
        '
        'LVLicenses
        '
        Me.LVLicenses.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.LicName, Me.Total, Me.Expired, Me.Assigned})
        Me.LVLicenses.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LVLicenses.FullRowSelect = True
        Me.LVLicenses.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.LVLicenses.Location = New System.Drawing.Point(5, 30)
        Me.LVLicenses.MultiSelect = False
        Me.LVLicenses.Name = "LVLicenses"
        Me.LVLicenses.Size = New System.Drawing.Size(452, 251)
        Me.LVLicenses.TabIndex = 1
        Me.LVLicenses.UseCompatibleStateImageBehavior = False
        Me.LVLicenses.View = System.Windows.Forms.View.Details
        '
        'LicName
        '
        Me.LicName.Text = "License Name"
        Me.LicName.Width = 200
        '
        'Total
        '
        Me.Total.Text = "Total"
        Me.Total.Width = 80
        '
        'Expired
        '
        Me.Expired.Text = "Expired"
        Me.Expired.Width = 80
        '
        'Assigned
        '
        Me.Assigned.Text = "Assigned"
        Me.Assigned.Width = 80
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Location = New System.Drawing.Point(5, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Padding = New System.Windows.Forms.Padding(0, 2, 0, 4)
        Me.Label1.Size = New System.Drawing.Size(452, 25)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Please select the Office 365 license you would like to assign to the selected us" &
    "er(s)."
        '
        'FrmO365LicChooser
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(462, 315)
        Me.Controls.Add(Me.LVLicenses)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmO365LicChooser"
        Me.Padding = New System.Windows.Forms.Padding(5)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select Office 365 License to Assign"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents BtnRefresh As System.Windows.Forms.Button
    Friend WithEvents LVLicenses As ListView
    Friend WithEvents LicName As Windows.Forms.ColumnHeader
    Friend WithEvents Total As Windows.Forms.ColumnHeader
    Friend WithEvents Expired As Windows.Forms.ColumnHeader
    Friend WithEvents Assigned As Windows.Forms.ColumnHeader
    Friend WithEvents Label1 As Label
End Class
