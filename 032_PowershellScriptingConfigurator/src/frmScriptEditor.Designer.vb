<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmScriptEditor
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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmScriptEditor))
    Me.txtScript = New ICSharpCode.TextEditor.TextEditorControl()
    Me.txtEventName = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
    Me.lblEventName = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
    Me.grpVariables = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
    Me.grpDescription = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
    Me.txtDescription = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
    Me.lvVariables = New System.Windows.Forms.ListView()
    Me.colAccess = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
    Me.colName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
    Me.btnShowMore = New ComponentFactory.Krypton.Toolkit.KryptonButton()
    Me.btnApply = New ComponentFactory.Krypton.Toolkit.KryptonButton()
    Me.btnCancel = New ComponentFactory.Krypton.Toolkit.KryptonButton()
    Me.btnOk = New ComponentFactory.Krypton.Toolkit.KryptonButton()
    Me.btnEditISE = New ComponentFactory.Krypton.Toolkit.KryptonButton()
    Me.hdrEventScript = New ComponentFactory.Krypton.Toolkit.KryptonHeader()
    Me.btnSelectAllText = New ComponentFactory.Krypton.Toolkit.ButtonSpecAny()
    Me.btnReloadScript = New ComponentFactory.Krypton.Toolkit.ButtonSpecAny()
    Me.btnBrowseOpen = New ComponentFactory.Krypton.Toolkit.ButtonSpecAny()
    Me.btnSaveScriptAs = New ComponentFactory.Krypton.Toolkit.ButtonSpecAny()
    Me.chkScriptEnabled = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
    Me.pnlMain = New System.Windows.Forms.TableLayoutPanel()
    Me.pnlScript = New System.Windows.Forms.Panel()
    Me.cboAccessLevel = New ComponentFactory.Krypton.Toolkit.KryptonComboBox()
    Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
    Me.KryptonLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
    CType(Me.grpVariables, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.grpVariables.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.grpVariables.Panel.SuspendLayout()
    Me.grpVariables.SuspendLayout()
    CType(Me.grpDescription, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.grpDescription.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.grpDescription.Panel.SuspendLayout()
    Me.grpDescription.SuspendLayout()
    Me.pnlMain.SuspendLayout()
    Me.pnlScript.SuspendLayout()
    CType(Me.cboAccessLevel, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'txtScript
    '
    Me.txtScript.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.txtScript.Dock = System.Windows.Forms.DockStyle.Fill
    Me.txtScript.IsReadOnly = False
    Me.txtScript.Location = New System.Drawing.Point(0, 26)
    Me.txtScript.Name = "txtScript"
    Me.txtScript.Size = New System.Drawing.Size(594, 333)
    Me.txtScript.TabIndex = 0
    '
    'txtEventName
    '
    Me.txtEventName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtEventName.Location = New System.Drawing.Point(211, 12)
    Me.txtEventName.Name = "txtEventName"
    Me.txtEventName.ReadOnly = True
    Me.txtEventName.Size = New System.Drawing.Size(351, 20)
    Me.txtEventName.StateCommon.Back.Color1 = System.Drawing.SystemColors.Control
    Me.txtEventName.StateCommon.Content.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtEventName.StateCommon.Content.Padding = New System.Windows.Forms.Padding(1)
    Me.txtEventName.TabIndex = 1
    Me.txtEventName.TabStop = False
    Me.txtEventName.Text = "Event Name"
    '
    'lblEventName
    '
    Me.lblEventName.Location = New System.Drawing.Point(129, 12)
    Me.lblEventName.Name = "lblEventName"
    Me.lblEventName.Size = New System.Drawing.Size(76, 20)
    Me.lblEventName.StateCommon.ShortText.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblEventName.TabIndex = 2
    Me.lblEventName.Values.Text = "Event Name"
    '
    'grpVariables
    '
    Me.grpVariables.Dock = System.Windows.Forms.DockStyle.Fill
    Me.grpVariables.HeaderStylePrimary = ComponentFactory.Krypton.Toolkit.HeaderStyle.DockInactive
    Me.grpVariables.Location = New System.Drawing.Point(3, 3)
    Me.grpVariables.MaximumSize = New System.Drawing.Size(500, 0)
    Me.grpVariables.MinimumSize = New System.Drawing.Size(161, 200)
    Me.grpVariables.Name = "grpVariables"
    '
    'grpVariables.Panel
    '
    Me.grpVariables.Panel.Controls.Add(Me.grpDescription)
    Me.grpVariables.Panel.Controls.Add(Me.btnShowMore)
    Me.grpVariables.Size = New System.Drawing.Size(161, 359)
    Me.grpVariables.StateCommon.HeaderPrimary.Content.LongText.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.grpVariables.StateCommon.HeaderPrimary.Content.ShortText.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.grpVariables.TabIndex = 5
    Me.grpVariables.ValuesPrimary.Heading = "Variables"
    Me.grpVariables.ValuesPrimary.Image = CType(resources.GetObject("grpVariables.ValuesPrimary.Image"), System.Drawing.Image)
    Me.grpVariables.ValuesSecondary.Description = "red variables require higher access"
    Me.grpVariables.ValuesSecondary.Heading = ""
    '
    'grpDescription
    '
    Me.grpDescription.Dock = System.Windows.Forms.DockStyle.Fill
    Me.grpDescription.Location = New System.Drawing.Point(0, 0)
    Me.grpDescription.Name = "grpDescription"
    '
    'grpDescription.Panel
    '
    Me.grpDescription.Panel.Controls.Add(Me.txtDescription)
    Me.grpDescription.Panel.Controls.Add(Me.lvVariables)
    Me.grpDescription.Size = New System.Drawing.Size(146, 316)
    Me.grpDescription.TabIndex = 3
    '
    'txtDescription
    '
    Me.txtDescription.Dock = System.Windows.Forms.DockStyle.Fill
    Me.txtDescription.Location = New System.Drawing.Point(144, 0)
    Me.txtDescription.Multiline = True
    Me.txtDescription.Name = "txtDescription"
    Me.txtDescription.ReadOnly = True
    Me.txtDescription.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
    Me.txtDescription.Size = New System.Drawing.Size(0, 314)
    Me.txtDescription.TabIndex = 3
    '
    'lvVariables
    '
    Me.lvVariables.Activation = System.Windows.Forms.ItemActivation.OneClick
    Me.lvVariables.BorderStyle = System.Windows.Forms.BorderStyle.None
    Me.lvVariables.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colAccess, Me.colName})
    Me.lvVariables.Dock = System.Windows.Forms.DockStyle.Left
    Me.lvVariables.FullRowSelect = True
    Me.lvVariables.Location = New System.Drawing.Point(0, 0)
    Me.lvVariables.Name = "lvVariables"
    Me.lvVariables.Size = New System.Drawing.Size(144, 314)
    Me.lvVariables.TabIndex = 2
    Me.lvVariables.UseCompatibleStateImageBehavior = False
    Me.lvVariables.View = System.Windows.Forms.View.Details
    '
    'colAccess
    '
    Me.colAccess.Text = "Access"
    Me.colAccess.Width = 50
    '
    'colName
    '
    Me.colName.Text = "Name"
    Me.colName.Width = 94
    '
    'btnShowMore
    '
    Me.btnShowMore.Dock = System.Windows.Forms.DockStyle.Right
    Me.btnShowMore.Location = New System.Drawing.Point(146, 0)
    Me.btnShowMore.Name = "btnShowMore"
    Me.btnShowMore.Orientation = ComponentFactory.Krypton.Toolkit.VisualOrientation.Right
    Me.btnShowMore.Size = New System.Drawing.Size(13, 316)
    Me.btnShowMore.StateCommon.Content.Padding = New System.Windows.Forms.Padding(0, -8, 0, -12)
    Me.btnShowMore.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Wingdings", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
    Me.btnShowMore.TabIndex = 0
    Me.btnShowMore.Values.Text = "ÙÙÙ"
    '
    'btnApply
    '
    Me.btnApply.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnApply.Location = New System.Drawing.Point(686, 456)
    Me.btnApply.Name = "btnApply"
    Me.btnApply.Size = New System.Drawing.Size(90, 25)
    Me.btnApply.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnApply.TabIndex = 6
    Me.btnApply.Values.Text = "&Apply"
    '
    'btnCancel
    '
    Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnCancel.Location = New System.Drawing.Point(590, 456)
    Me.btnCancel.Name = "btnCancel"
    Me.btnCancel.Size = New System.Drawing.Size(90, 25)
    Me.btnCancel.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnCancel.TabIndex = 6
    Me.btnCancel.Values.Text = "&Cancel"
    '
    'btnOk
    '
    Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnOk.Location = New System.Drawing.Point(494, 456)
    Me.btnOk.Name = "btnOk"
    Me.btnOk.Size = New System.Drawing.Size(90, 25)
    Me.btnOk.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnOk.TabIndex = 6
    Me.btnOk.Values.Text = "&OK"
    '
    'btnEditISE
    '
    Me.btnEditISE.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.btnEditISE.Location = New System.Drawing.Point(9, 456)
    Me.btnEditISE.Name = "btnEditISE"
    Me.btnEditISE.Size = New System.Drawing.Size(159, 25)
    Me.btnEditISE.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnEditISE.TabIndex = 6
    Me.btnEditISE.Values.Text = "&Edit in Powershell Editor"
    '
    'hdrEventScript
    '
    Me.hdrEventScript.AutoSize = False
    Me.hdrEventScript.ButtonSpecs.AddRange(New ComponentFactory.Krypton.Toolkit.ButtonSpecAny() {Me.btnSelectAllText, Me.btnReloadScript, Me.btnBrowseOpen, Me.btnSaveScriptAs})
    Me.hdrEventScript.Dock = System.Windows.Forms.DockStyle.Top
    Me.hdrEventScript.HeaderStyle = ComponentFactory.Krypton.Toolkit.HeaderStyle.Secondary
    Me.hdrEventScript.Location = New System.Drawing.Point(0, 0)
    Me.hdrEventScript.Name = "hdrEventScript"
    Me.hdrEventScript.Size = New System.Drawing.Size(594, 26)
    Me.hdrEventScript.TabIndex = 7
    Me.hdrEventScript.Values.Description = ""
    Me.hdrEventScript.Values.Heading = "Event Script"
    Me.hdrEventScript.Values.Image = Nothing
    '
    'btnSelectAllText
    '
    Me.btnSelectAllText.Image = CType(resources.GetObject("btnSelectAllText.Image"), System.Drawing.Image)
    Me.btnSelectAllText.ToolTipTitle = "Select all text"
    Me.btnSelectAllText.UniqueName = "A13009D09881497D829FD5FB60B37C22"
    '
    'btnReloadScript
    '
    Me.btnReloadScript.Edge = ComponentFactory.Krypton.Toolkit.PaletteRelativeEdgeAlign.Far
    Me.btnReloadScript.Image = CType(resources.GetObject("btnReloadScript.Image"), System.Drawing.Image)
    Me.btnReloadScript.ToolTipTitle = "Reload and discard changes"
    Me.btnReloadScript.UniqueName = "86761476BAB3444086964D0C3B41D1A9"
    '
    'btnBrowseOpen
    '
    Me.btnBrowseOpen.Edge = ComponentFactory.Krypton.Toolkit.PaletteRelativeEdgeAlign.Far
    Me.btnBrowseOpen.Image = CType(resources.GetObject("btnBrowseOpen.Image"), System.Drawing.Image)
    Me.btnBrowseOpen.ToolTipTitle = "Browse for exist script file"
    Me.btnBrowseOpen.UniqueName = "32D4EBFD31744B7F3D85FF7EDABA5B5A"
    '
    'btnSaveScriptAs
    '
    Me.btnSaveScriptAs.Image = CType(resources.GetObject("btnSaveScriptAs.Image"), System.Drawing.Image)
    Me.btnSaveScriptAs.ToolTipTitle = "Save script to file"
    Me.btnSaveScriptAs.UniqueName = "EA8CF8BF5A7B4A760582F41038B2D388"
    '
    'chkScriptEnabled
    '
    Me.chkScriptEnabled.CheckPosition = ComponentFactory.Krypton.Toolkit.VisualOrientation.Right
    Me.chkScriptEnabled.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
    Me.chkScriptEnabled.Location = New System.Drawing.Point(12, 12)
    Me.chkScriptEnabled.Name = "chkScriptEnabled"
    Me.chkScriptEnabled.Size = New System.Drawing.Size(101, 20)
    Me.chkScriptEnabled.StateCommon.ShortText.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.chkScriptEnabled.TabIndex = 8
    Me.chkScriptEnabled.Text = "Script Enabled"
    Me.chkScriptEnabled.Values.Text = "Script Enabled"
    '
    'pnlMain
    '
    Me.pnlMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.pnlMain.ColumnCount = 2
    Me.pnlMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.pnlMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.pnlMain.Controls.Add(Me.pnlScript, 1, 0)
    Me.pnlMain.Controls.Add(Me.grpVariables, 0, 0)
    Me.pnlMain.Location = New System.Drawing.Point(9, 48)
    Me.pnlMain.Name = "pnlMain"
    Me.pnlMain.RowCount = 1
    Me.pnlMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.pnlMain.Size = New System.Drawing.Size(767, 365)
    Me.pnlMain.TabIndex = 10
    '
    'pnlScript
    '
    Me.pnlScript.Controls.Add(Me.txtScript)
    Me.pnlScript.Controls.Add(Me.hdrEventScript)
    Me.pnlScript.Dock = System.Windows.Forms.DockStyle.Fill
    Me.pnlScript.Location = New System.Drawing.Point(170, 3)
    Me.pnlScript.Name = "pnlScript"
    Me.pnlScript.Size = New System.Drawing.Size(594, 359)
    Me.pnlScript.TabIndex = 6
    '
    'cboAccessLevel
    '
    Me.cboAccessLevel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cboAccessLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cboAccessLevel.DropDownWidth = 90
    Me.cboAccessLevel.Location = New System.Drawing.Point(686, 11)
    Me.cboAccessLevel.Name = "cboAccessLevel"
    Me.cboAccessLevel.Size = New System.Drawing.Size(90, 21)
    Me.cboAccessLevel.StateCommon.ComboBox.Content.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cboAccessLevel.TabIndex = 11
    '
    'KryptonLabel1
    '
    Me.KryptonLabel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.KryptonLabel1.Location = New System.Drawing.Point(568, 12)
    Me.KryptonLabel1.Name = "KryptonLabel1"
    Me.KryptonLabel1.Size = New System.Drawing.Size(112, 20)
    Me.KryptonLabel1.StateCommon.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
    Me.KryptonLabel1.StateCommon.ShortText.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.KryptonLabel1.TabIndex = 12
    Me.KryptonLabel1.Values.Text = "Script Access Level"
    '
    'KryptonLabel2
    '
    Me.KryptonLabel2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.KryptonLabel2.Location = New System.Drawing.Point(12, 414)
    Me.KryptonLabel2.Name = "KryptonLabel2"
    Me.KryptonLabel2.Size = New System.Drawing.Size(563, 36)
    Me.KryptonLabel2.StateCommon.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
    Me.KryptonLabel2.StateCommon.ShortText.Color1 = System.Drawing.Color.Red
    Me.KryptonLabel2.StateCommon.ShortText.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.KryptonLabel2.TabIndex = 13
    Me.KryptonLabel2.Values.Text = "NOTE:  Only variables at or below this event's Script Access Level can be used.  " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "             This event's Script Access Level can be changed if the script" &
    " picker is unlocked with HIGH access."
    '
    'frmScriptEditor
    '
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
    Me.BackColor = System.Drawing.Color.White
    Me.ClientSize = New System.Drawing.Size(784, 491)
    Me.Controls.Add(Me.KryptonLabel2)
    Me.Controls.Add(Me.KryptonLabel1)
    Me.Controls.Add(Me.cboAccessLevel)
    Me.Controls.Add(Me.pnlMain)
    Me.Controls.Add(Me.btnEditISE)
    Me.Controls.Add(Me.btnOk)
    Me.Controls.Add(Me.btnCancel)
    Me.Controls.Add(Me.btnApply)
    Me.Controls.Add(Me.lblEventName)
    Me.Controls.Add(Me.txtEventName)
    Me.Controls.Add(Me.chkScriptEnabled)
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.MinimumSize = New System.Drawing.Size(600, 350)
    Me.Name = "frmScriptEditor"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "Event Script Editor"
    CType(Me.grpVariables.Panel, System.ComponentModel.ISupportInitialize).EndInit()
    Me.grpVariables.Panel.ResumeLayout(False)
    CType(Me.grpVariables, System.ComponentModel.ISupportInitialize).EndInit()
    Me.grpVariables.ResumeLayout(False)
    CType(Me.grpDescription.Panel, System.ComponentModel.ISupportInitialize).EndInit()
    Me.grpDescription.Panel.ResumeLayout(False)
    Me.grpDescription.Panel.PerformLayout()
    CType(Me.grpDescription, System.ComponentModel.ISupportInitialize).EndInit()
    Me.grpDescription.ResumeLayout(False)
    Me.pnlMain.ResumeLayout(False)
    Me.pnlScript.ResumeLayout(False)
    CType(Me.cboAccessLevel, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub

  Private WithEvents txtScript As ICSharpCode.TextEditor.TextEditorControl
  Private WithEvents txtEventName As ComponentFactory.Krypton.Toolkit.KryptonTextBox
  Private WithEvents lblEventName As ComponentFactory.Krypton.Toolkit.KryptonLabel
  Private WithEvents grpVariables As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
  Private WithEvents grpDescription As ComponentFactory.Krypton.Toolkit.KryptonGroup
  Private WithEvents btnShowMore As ComponentFactory.Krypton.Toolkit.KryptonButton
  Private WithEvents btnApply As ComponentFactory.Krypton.Toolkit.KryptonButton
  Private WithEvents btnCancel As ComponentFactory.Krypton.Toolkit.KryptonButton
  Private WithEvents btnOk As ComponentFactory.Krypton.Toolkit.KryptonButton
  Private WithEvents btnEditISE As ComponentFactory.Krypton.Toolkit.KryptonButton
  Private WithEvents hdrEventScript As ComponentFactory.Krypton.Toolkit.KryptonHeader
  Friend WithEvents btnReloadScript As ComponentFactory.Krypton.Toolkit.ButtonSpecAny
  Friend WithEvents btnSelectAllText As ComponentFactory.Krypton.Toolkit.ButtonSpecAny
  Friend WithEvents btnBrowseOpen As ComponentFactory.Krypton.Toolkit.ButtonSpecAny
  Friend WithEvents btnSaveScriptAs As ComponentFactory.Krypton.Toolkit.ButtonSpecAny
  Private WithEvents chkScriptEnabled As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
  Private WithEvents pnlMain As TableLayoutPanel
  Private WithEvents pnlScript As Panel
  Private WithEvents cboAccessLevel As ComponentFactory.Krypton.Toolkit.KryptonComboBox
  Private WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
  Private WithEvents lvVariables As ListView
  Friend WithEvents colAccess As ColumnHeader
  Friend WithEvents colName As ColumnHeader
  Private WithEvents txtDescription As ComponentFactory.Krypton.Toolkit.KryptonTextBox
  Private WithEvents KryptonLabel2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
End Class
