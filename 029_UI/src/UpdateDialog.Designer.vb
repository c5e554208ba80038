<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class UpdateDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UpdateDialog))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.lblInstalled = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.LblAvailable = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblBuildDate = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblURL = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel6 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel7 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.txtNotes = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.lblVersion = New Infragistics.Win.Misc.UltraLabel()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 534)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(784, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(162, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "&Yes"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(554, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "&No"
        '
        'lblInstalled
        '
        Me.lblInstalled.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblInstalled.Location = New System.Drawing.Point(0, 109)
        Me.lblInstalled.Name = "lblInstalled"
        Me.lblInstalled.Size = New System.Drawing.Size(784, 16)
        Me.lblInstalled.TabIndex = 2
        Me.lblInstalled.Values.ExtraText = "0.0.0.0"
        Me.lblInstalled.Values.Text = "Installed version:"
        '
        'LblAvailable
        '
        Me.LblAvailable.Dock = System.Windows.Forms.DockStyle.Top
        Me.LblAvailable.Location = New System.Drawing.Point(0, 125)
        Me.LblAvailable.Name = "LblAvailable"
        Me.LblAvailable.Size = New System.Drawing.Size(784, 16)
        Me.LblAvailable.TabIndex = 3
        Me.LblAvailable.Values.ExtraText = "0.0.0.0"
        Me.LblAvailable.Values.Text = "Available version:"
        '
        'lblBuildDate
        '
        Me.lblBuildDate.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblBuildDate.Location = New System.Drawing.Point(0, 141)
        Me.lblBuildDate.Name = "lblBuildDate"
        Me.lblBuildDate.Size = New System.Drawing.Size(784, 16)
        Me.lblBuildDate.TabIndex = 4
        Me.lblBuildDate.Values.ExtraText = "1/1/2011"
        Me.lblBuildDate.Values.Text = "Build Date:"
        '
        'lblURL
        '
        Me.lblURL.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblURL.Location = New System.Drawing.Point(0, 157)
        Me.lblURL.Name = "lblURL"
        Me.lblURL.Size = New System.Drawing.Size(784, 16)
        Me.lblURL.TabIndex = 5
        Me.lblURL.Values.ExtraText = "http://download.ellerix.com"
        Me.lblURL.Values.Text = "Update URL:"
        '
        'KryptonLabel6
        '
        Me.KryptonLabel6.Dock = System.Windows.Forms.DockStyle.Top
        Me.KryptonLabel6.Location = New System.Drawing.Point(0, 173)
        Me.KryptonLabel6.Name = "KryptonLabel6"
        Me.KryptonLabel6.Size = New System.Drawing.Size(784, 16)
        Me.KryptonLabel6.TabIndex = 6
        Me.KryptonLabel6.Values.Text = "Release Notes:"
        '
        'KryptonLabel7
        '
        Me.KryptonLabel7.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.KryptonLabel7.Location = New System.Drawing.Point(0, 518)
        Me.KryptonLabel7.Name = "KryptonLabel7"
        Me.KryptonLabel7.Size = New System.Drawing.Size(784, 16)
        Me.KryptonLabel7.TabIndex = 7
        Me.KryptonLabel7.Values.Text = "Would you like close the application and download it now?"
        '
        'txtNotes
        '
        Me.txtNotes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtNotes.Location = New System.Drawing.Point(0, 189)
        Me.txtNotes.Multiline = True
        Me.txtNotes.Name = "txtNotes"
        Me.txtNotes.ReadOnly = True
        Me.txtNotes.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtNotes.Size = New System.Drawing.Size(784, 329)
        Me.txtNotes.StateCommon.Back.Color1 = System.Drawing.Color.WhiteSmoke
        Me.txtNotes.TabIndex = 8
        '
        'lblVersion
        '
        Appearance1.BackColor = System.Drawing.Color.White
        Appearance1.TextVAlignAsString = "Middle"
        Me.lblVersion.Appearance = Appearance1
        Me.lblVersion.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblVersion.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVersion.Location = New System.Drawing.Point(0, 52)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(784, 57)
        Me.lblVersion.TabIndex = 9
        Me.lblVersion.Tag = "A newer version of the {0} is available for download."
        Me.lblVersion.Text = "A newer version of the {0} is available for download."
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PictureBox1.Image = My.Resources.Resources.EllerixLogo175X43
        Me.PictureBox1.Location = New System.Drawing.Point(0, 3)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Padding = New System.Windows.Forms.Padding(3)
        Me.PictureBox1.Size = New System.Drawing.Size(784, 49)
        Me.PictureBox1.TabIndex = 10
        Me.PictureBox1.TabStop = False
        '
        'UpdateDialog
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(784, 566)
        Me.Controls.Add(Me.txtNotes)
        Me.Controls.Add(Me.KryptonLabel6)
        Me.Controls.Add(Me.lblURL)
        Me.Controls.Add(Me.lblBuildDate)
        Me.Controls.Add(Me.LblAvailable)
        Me.Controls.Add(Me.lblInstalled)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.KryptonLabel7)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.PictureBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "UpdateDialog"
        Me.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Software Update"
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents lblInstalled As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents LblAvailable As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lblBuildDate As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lblURL As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents KryptonLabel6 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents KryptonLabel7 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents txtNotes As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents lblVersion As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents PictureBox1 As PictureBox
End Class
