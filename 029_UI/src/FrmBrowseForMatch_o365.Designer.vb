<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmBrowseForMatch_o365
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
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.MainHeader = New ComponentFactory.Krypton.Toolkit.KryptonHeader()
        Me.Sfilter = New ComponentFactory.Krypton.Toolkit.KryptonComboBox()
        Me.KryptonPanel1 = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.KryptonLabel3 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.SMaxResults = New ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown()
        Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.cmdSearch = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.SSearchString = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.KryptonPanel2 = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.LvSearchResults = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.KryptonHeader2 = New ComponentFactory.Krypton.Toolkit.KryptonHeader()
        Me.lblResults = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TxtListOfUPNs = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.KryptonHeader3 = New ComponentFactory.Krypton.Toolkit.KryptonHeader()
        Me.BgwParse = New System.ComponentModel.BackgroundWorker()
        Me.PbStatus = New System.Windows.Forms.ProgressBar()
        Me.lbllistStatus = New System.Windows.Forms.Label()
        Me.BgwSelectMailboxes = New System.ComponentModel.BackgroundWorker()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.Sfilter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonPanel1.SuspendLayout()
        CType(Me.KryptonPanel2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonPanel2.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        CType(Me.TxtListOfUPNs, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(641, 535)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(3, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Enabled = False
        Me.OK_Button.Location = New System.Drawing.Point(76, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "Select"
        '
        'MainHeader
        '
        Me.MainHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.MainHeader.Location = New System.Drawing.Point(3, 3)
        Me.MainHeader.Name = "MainHeader"
        Me.MainHeader.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2007Blue
        Me.MainHeader.Size = New System.Drawing.Size(788, 31)
        Me.MainHeader.TabIndex = 1
        Me.MainHeader.Values.Description = " Live Search"
        Me.MainHeader.Values.Heading = "Browse for matching Office 365 user"
        Me.MainHeader.Values.Image = My.Resources.Resources.Browse_button
        '
        'Sfilter
        '
        Me.Sfilter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Sfilter.DropDownWidth = 159
        Me.Sfilter.Items.AddRange(New Object() {"All Users", "Enabled Users", "Disabled Users", "Unlicensed Users"})
        Me.Sfilter.Location = New System.Drawing.Point(12, 41)
        Me.Sfilter.Name = "Sfilter"
        Me.Sfilter.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2010Silver
        Me.Sfilter.Size = New System.Drawing.Size(159, 21)
        Me.Sfilter.TabIndex = 2
        Me.Sfilter.Text = "All Users"
        '
        'KryptonPanel1
        '
        Me.KryptonPanel1.Controls.Add(Me.KryptonLabel3)
        Me.KryptonPanel1.Controls.Add(Me.SMaxResults)
        Me.KryptonPanel1.Controls.Add(Me.KryptonLabel1)
        Me.KryptonPanel1.Controls.Add(Me.KryptonLabel2)
        Me.KryptonPanel1.Controls.Add(Me.cmdSearch)
        Me.KryptonPanel1.Controls.Add(Me.SSearchString)
        Me.KryptonPanel1.Controls.Add(Me.Sfilter)
        Me.KryptonPanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.KryptonPanel1.Location = New System.Drawing.Point(0, 0)
        Me.KryptonPanel1.Name = "KryptonPanel1"
        Me.KryptonPanel1.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2010Silver
        Me.KryptonPanel1.Size = New System.Drawing.Size(780, 95)
        Me.KryptonPanel1.TabIndex = 3
        '
        'KryptonLabel3
        '
        Me.KryptonLabel3.Location = New System.Drawing.Point(421, 66)
        Me.KryptonLabel3.Name = "KryptonLabel3"
        Me.KryptonLabel3.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2010Silver
        Me.KryptonLabel3.Size = New System.Drawing.Size(126, 20)
        Me.KryptonLabel3.TabIndex = 6
        Me.KryptonLabel3.Values.Text = "Max results to return:"
        '
        'SMaxResults
        '
        Me.SMaxResults.Location = New System.Drawing.Point(552, 65)
        Me.SMaxResults.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.SMaxResults.Name = "SMaxResults"
        Me.SMaxResults.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2010Silver
        Me.SMaxResults.Size = New System.Drawing.Size(120, 22)
        Me.SMaxResults.TabIndex = 4
        Me.SMaxResults.Value = New Decimal(New Integer() {15, 0, 0, 0})
        '
        'KryptonLabel1
        '
        Me.KryptonLabel1.Location = New System.Drawing.Point(12, 15)
        Me.KryptonLabel1.Name = "KryptonLabel1"
        Me.KryptonLabel1.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2010Silver
        Me.KryptonLabel1.Size = New System.Drawing.Size(37, 20)
        Me.KryptonLabel1.TabIndex = 4
        Me.KryptonLabel1.Values.Text = "Filter"
        '
        'KryptonLabel2
        '
        Me.KryptonLabel2.AutoSize = False
        Me.KryptonLabel2.Location = New System.Drawing.Point(177, 15)
        Me.KryptonLabel2.Name = "KryptonLabel2"
        Me.KryptonLabel2.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2010Silver
        Me.KryptonLabel2.Size = New System.Drawing.Size(588, 20)
        Me.KryptonLabel2.TabIndex = 5
        Me.KryptonLabel2.Values.Text = "Search String - Only users with an email address or display name starting with "& _
    "this string will be returned"
        '
        'cmdSearch
        '
        Me.cmdSearch.Location = New System.Drawing.Point(688, 41)
        Me.cmdSearch.Name = "cmdSearch"
        Me.cmdSearch.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2010Silver
        Me.cmdSearch.Size = New System.Drawing.Size(68, 25)
        Me.cmdSearch.TabIndex = 4
        Me.cmdSearch.Values.Text = "Search"
        '
        'SSearchString
        '
        Me.SSearchString.Location = New System.Drawing.Point(178, 41)
        Me.SSearchString.MaxLength = 256
        Me.SSearchString.Name = "SSearchString"
        Me.SSearchString.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2010Silver
        Me.SSearchString.Size = New System.Drawing.Size(494, 20)
        Me.SSearchString.TabIndex = 3
        '
        'KryptonPanel2
        '
        Me.KryptonPanel2.Controls.Add(Me.LvSearchResults)
        Me.KryptonPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.KryptonPanel2.Location = New System.Drawing.Point(0, 126)
        Me.KryptonPanel2.Name = "KryptonPanel2"
        Me.KryptonPanel2.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2010Silver
        Me.KryptonPanel2.Size = New System.Drawing.Size(780, 318)
        Me.KryptonPanel2.TabIndex = 4
        '
        'LvSearchResults
        '
        Me.LvSearchResults.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3})
        Me.LvSearchResults.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LvSearchResults.FullRowSelect = True
        Me.LvSearchResults.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.LvSearchResults.HideSelection = False
        Me.LvSearchResults.Location = New System.Drawing.Point(0, 0)
        Me.LvSearchResults.MultiSelect = False
        Me.LvSearchResults.Name = "LvSearchResults"
        Me.LvSearchResults.Size = New System.Drawing.Size(780, 318)
        Me.LvSearchResults.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.LvSearchResults.TabIndex = 0
        Me.LvSearchResults.UseCompatibleStateImageBehavior = False
        Me.LvSearchResults.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Display Name"
        Me.ColumnHeader1.Width = 320
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "User Name"
        Me.ColumnHeader2.Width = 320
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Is Licensed"
        Me.ColumnHeader3.Width = 100
        '
        'KryptonHeader2
        '
        Me.KryptonHeader2.Dock = System.Windows.Forms.DockStyle.Top
        Me.KryptonHeader2.Location = New System.Drawing.Point(0, 95)
        Me.KryptonHeader2.Name = "KryptonHeader2"
        Me.KryptonHeader2.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2007Blue
        Me.KryptonHeader2.Size = New System.Drawing.Size(780, 31)
        Me.KryptonHeader2.TabIndex = 5
        Me.KryptonHeader2.Values.Description = " "
        Me.KryptonHeader2.Values.Heading = "Search Results"
        Me.KryptonHeader2.Values.Image = Nothing
        '
        'lblResults
        '
        Me.lblResults.Location = New System.Drawing.Point(26, 527)
        Me.lblResults.Name = "lblResults"
        Me.lblResults.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2010Silver
        Me.lblResults.Size = New System.Drawing.Size(96, 20)
        Me.lblResults.TabIndex = 7
        Me.lblResults.Values.Text = "Search results 0"
        '
        'TabControl1
        '
        Me.TabControl1.Alignment = System.Windows.Forms.TabAlignment.Bottom
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.TabControl1.Location = New System.Drawing.Point(3, 34)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(788, 470)
        Me.TabControl1.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.TabControl1.TabIndex = 8
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.KryptonPanel2)
        Me.TabPage1.Controls.Add(Me.KryptonHeader2)
        Me.TabPage1.Controls.Add(Me.KryptonPanel1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 4)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(780, 444)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Search"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.TxtListOfUPNs)
        Me.TabPage2.Controls.Add(Me.KryptonHeader3)
        Me.TabPage2.Location = New System.Drawing.Point(4, 4)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(780, 444)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Specify List"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'TxtListOfUPNs
        '
        Me.TxtListOfUPNs.AcceptsReturn = True
        Me.TxtListOfUPNs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TxtListOfUPNs.Location = New System.Drawing.Point(0, 22)
        Me.TxtListOfUPNs.Multiline = True
        Me.TxtListOfUPNs.Name = "TxtListOfUPNs"
        Me.TxtListOfUPNs.NullText = "<Paste one or more UPN's, one per line, to select for migration.>"
        Me.TxtListOfUPNs.Scrollbars = System.Windows.Forms.ScrollBars.Both
        Me.TxtListOfUPNs.Size = New System.Drawing.Size(780, 422)
        Me.TxtListOfUPNs.TabIndex = 3
        '
        'KryptonHeader3
        '
        Me.KryptonHeader3.Dock = System.Windows.Forms.DockStyle.Top
        Me.KryptonHeader3.HeaderStyle = ComponentFactory.Krypton.Toolkit.HeaderStyle.Secondary
        Me.KryptonHeader3.Location = New System.Drawing.Point(0, 0)
        Me.KryptonHeader3.Name = "KryptonHeader3"
        Me.KryptonHeader3.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2007Black
        Me.KryptonHeader3.Size = New System.Drawing.Size(780, 22)
        Me.KryptonHeader3.TabIndex = 2
        Me.KryptonHeader3.Values.Description = " "
        Me.KryptonHeader3.Values.Heading = "Specify list of users to select for migration. Paste one or more UPN's, one per l"& _
    "ine, to select for migration."
        Me.KryptonHeader3.Values.Image = My.Resources.Resources.SelectedIconSmall
        '
        'BgwParse
        '
        Me.BgwParse.WorkerReportsProgress = True
        Me.BgwParse.WorkerSupportsCancellation = True
        '
        'PbStatus
        '
        Me.PbStatus.Location = New System.Drawing.Point(6, 538)
        Me.PbStatus.Name = "PbStatus"
        Me.PbStatus.Size = New System.Drawing.Size(629, 23)
        Me.PbStatus.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.PbStatus.TabIndex = 9
        Me.PbStatus.Value = 50
        Me.PbStatus.Visible = False
        '
        'lbllistStatus
        '
        Me.lbllistStatus.AutoSize = True
        Me.lbllistStatus.Location = New System.Drawing.Point(8, 520)
        Me.lbllistStatus.Name = "lbllistStatus"
        Me.lbllistStatus.Size = New System.Drawing.Size(0, 13)
        Me.lbllistStatus.TabIndex = 10
        Me.lbllistStatus.Visible = False
        '
        'BgwSelectMailboxes
        '
        Me.BgwSelectMailboxes.WorkerReportsProgress = True
        Me.BgwSelectMailboxes.WorkerSupportsCancellation = True
        '
        'FrmBrowseForMatcho365
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(794, 571)
        Me.Controls.Add(Me.lbllistStatus)
        Me.Controls.Add(Me.PbStatus)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.lblResults)
        Me.Controls.Add(Me.MainHeader)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmBrowseForMatcho365"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Office 365 Search"
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.Sfilter, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.KryptonPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonPanel1.ResumeLayout(False)
        Me.KryptonPanel1.PerformLayout()
        CType(Me.KryptonPanel2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonPanel2.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.TxtListOfUPNs, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents MainHeader As ComponentFactory.Krypton.Toolkit.KryptonHeader
    Friend WithEvents Sfilter As ComponentFactory.Krypton.Toolkit.KryptonComboBox
    Friend WithEvents KryptonPanel1 As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Friend WithEvents KryptonLabel3 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents SMaxResults As ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown
    Friend WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents KryptonLabel2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents cmdSearch As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents SSearchString As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents KryptonPanel2 As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Friend WithEvents LvSearchResults As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents KryptonHeader2 As ComponentFactory.Krypton.Toolkit.KryptonHeader
    Friend WithEvents lblResults As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents KryptonHeader3 As ComponentFactory.Krypton.Toolkit.KryptonHeader
    Friend WithEvents TxtListOfUPNs As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents BgwParse As System.ComponentModel.BackgroundWorker
    Friend WithEvents PbStatus As System.Windows.Forms.ProgressBar
    Friend WithEvents lbllistStatus As System.Windows.Forms.Label
    Friend WithEvents BgwSelectMailboxes As System.ComponentModel.BackgroundWorker
End Class
