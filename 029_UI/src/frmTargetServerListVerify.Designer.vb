<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTargetServerListVerify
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
        Dim Appearance15 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance16 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance17 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraListViewItem1 As Infragistics.Win.UltraWinListView.UltraListViewItem = New Infragistics.Win.UltraWinListView.UltraListViewItem("test", Nothing, Nothing)
        Dim Appearance18 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTargetServerListVerify))
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance19 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance20 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Me.UltraGroupBox1 = New Infragistics.Win.Misc.UltraGroupBox()
        Me.lvExchangeServers = New Infragistics.Win.UltraWinListView.UltraListView()
        Me.UltraLabel1 = New Infragistics.Win.Misc.UltraLabel()
        Me.btnCancel = New Infragistics.Win.Misc.UltraButton()
        Me.btnContinue = New Infragistics.Win.Misc.UltraButton()
        Me.lblNoServers = New Infragistics.Win.Misc.UltraLabel()
        CType(Me.UltraGroupBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox1.SuspendLayout()
        CType(Me.lvExchangeServers, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'UltraGroupBox1
        '
        Appearance15.BackColor = System.Drawing.Color.Transparent
        Me.UltraGroupBox1.Appearance = Appearance15
        Me.UltraGroupBox1.BorderStyle = Infragistics.Win.Misc.GroupBoxBorderStyle.RoundedRaised
        Appearance16.BackColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.UltraGroupBox1.ContentAreaAppearance = Appearance16
        Me.UltraGroupBox1.Controls.Add(Me.lvExchangeServers)
        Me.UltraGroupBox1.Controls.Add(Me.UltraLabel1)
        Me.UltraGroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UltraGroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.UltraGroupBox1.Name = "UltraGroupBox1"
        Me.UltraGroupBox1.Size = New System.Drawing.Size(727, 299)
        Me.UltraGroupBox1.TabIndex = 0
        '
        'lvExchangeServers
        '
        Me.lvExchangeServers.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance17.BackColor2 = System.Drawing.Color.WhiteSmoke
        Appearance17.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.lvExchangeServers.Appearance = Appearance17
        Me.lvExchangeServers.BorderStyle = Infragistics.Win.UIElementBorderStyle.Raised
        UltraListViewItem1.Key = "test"
        Me.lvExchangeServers.Items.AddRange(New Infragistics.Win.UltraWinListView.UltraListViewItem() {UltraListViewItem1})
        Me.lvExchangeServers.ItemSettings.AllowEdit = Infragistics.Win.DefaultableBoolean.[False]
        Me.lvExchangeServers.ItemSettings.DefaultImage = Global.UI.My.Resources.Resources.server
        Me.lvExchangeServers.ItemSettings.SelectionType = Infragistics.Win.UltraWinListView.SelectionType.[Single]
        Me.lvExchangeServers.ItemSettings.TipStyle = Infragistics.Win.UltraWinListView.ItemTipStyle.ShowWhenTruncated
        Me.lvExchangeServers.Location = New System.Drawing.Point(6, 100)
        Me.lvExchangeServers.Name = "lvExchangeServers"
        Me.lvExchangeServers.ScrollBarLook.ViewStyle = Infragistics.Win.UltraWinScrollBar.ScrollBarViewStyle.VisualStudio2005
        Me.lvExchangeServers.Size = New System.Drawing.Size(715, 191)
        Me.lvExchangeServers.TabIndex = 1
        Me.lvExchangeServers.Text = "UltraListView1"
        Me.lvExchangeServers.UseFlatMode = Infragistics.Win.DefaultableBoolean.[True]
        Me.lvExchangeServers.View = Infragistics.Win.UltraWinListView.UltraListViewStyle.Details
        Me.lvExchangeServers.ViewSettingsList.ColumnWidth = 357
        '
        'UltraLabel1
        '
        Me.UltraLabel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance18.BackColor = System.Drawing.Color.FromArgb(CType(CType(148, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance18.BorderColor = System.Drawing.Color.FromArgb(CType(CType(17, Byte), Integer), CType(CType(23, Byte), Integer), CType(CType(94, Byte), Integer))
        Appearance18.ImageVAlign = Infragistics.Win.VAlign.Top
        Appearance18.TextHAlignAsString = "Left"
        Me.UltraLabel1.Appearance = Appearance18
        Me.UltraLabel1.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.Rounded1
        Me.UltraLabel1.ImageSize = New System.Drawing.Size(48, 48)
        Me.UltraLabel1.InnerBorderPadding = New System.Drawing.Size(3, 3)
        Me.UltraLabel1.Location = New System.Drawing.Point(6, 6)
        Me.UltraLabel1.Name = "UltraLabel1"
        Me.UltraLabel1.Size = New System.Drawing.Size(715, 76)
        Me.UltraLabel1.TabIndex = 0
        Me.UltraLabel1.Text = resources.GetString("UltraLabel1.Text")
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance1.BackColor = System.Drawing.Color.FromArgb(CType(CType(3, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(195, Byte), Integer))
        Appearance1.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(212, Byte), Integer), CType(CType(248, Byte), Integer))
        Appearance1.BackGradientStyle = Infragistics.Win.GradientStyle.GlassTop37
        Appearance1.FontData.BoldAsString = "True"
        Appearance1.ForeColor = System.Drawing.Color.White
        Me.btnCancel.Appearance = Appearance1
        Me.btnCancel.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Office2010Button
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(527, 313)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(101, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Ca&ncel"
        Me.btnCancel.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'btnContinue
        '
        Me.btnContinue.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance19.BackColor = System.Drawing.Color.FromArgb(CType(CType(3, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(195, Byte), Integer))
        Appearance19.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(212, Byte), Integer), CType(CType(248, Byte), Integer))
        Appearance19.BackGradientStyle = Infragistics.Win.GradientStyle.GlassTop37
        Appearance19.FontData.BoldAsString = "True"
        Appearance19.ForeColor = System.Drawing.Color.White
        Me.btnContinue.Appearance = Appearance19
        Me.btnContinue.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Office2010Button
        Me.btnContinue.Enabled = False
        Me.btnContinue.Location = New System.Drawing.Point(634, 313)
        Me.btnContinue.Name = "btnContinue"
        Me.btnContinue.ShowOutline = False
        Me.btnContinue.Size = New System.Drawing.Size(101, 23)
        Me.btnContinue.TabIndex = 1
        Me.btnContinue.Text = "&Continue"
        Me.btnContinue.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'lblNoServers
        '
        Me.lblNoServers.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance20.BackColor = System.Drawing.Color.FromArgb(CType(CType(148, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance20.BorderColor = System.Drawing.Color.Red
        Appearance20.ImageVAlign = Infragistics.Win.VAlign.Top
        Me.lblNoServers.Appearance = Appearance20
        Me.lblNoServers.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.Rounded1
        Me.lblNoServers.ImageSize = New System.Drawing.Size(48, 48)
        Me.lblNoServers.InnerBorderPadding = New System.Drawing.Size(3, 3)
        Me.lblNoServers.Location = New System.Drawing.Point(8, 311)
        Me.lblNoServers.Name = "lblNoServers"
        Me.lblNoServers.Size = New System.Drawing.Size(513, 25)
        Me.lblNoServers.TabIndex = 0
        Me.lblNoServers.Text = "No servers match the selected Target Org Version.  Try a different Domain Control" &
    "ler or credentials."
        Me.lblNoServers.Visible = False
        '
        'frmTargetServerListVerify
        '
        Me.AcceptButton = Me.btnContinue
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(176, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(743, 341)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnContinue)
        Me.Controls.Add(Me.lblNoServers)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.UltraGroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmTargetServerListVerify"
        Me.Padding = New System.Windows.Forms.Padding(8, 8, 8, 34)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Verify Target Exchange Server(s):"
        CType(Me.UltraGroupBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraGroupBox1.ResumeLayout(False)
        CType(Me.lvExchangeServers, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents UltraGroupBox1 As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents UltraLabel1 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents lvExchangeServers As Infragistics.Win.UltraWinListView.UltraListView
    Friend WithEvents btnCancel As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnContinue As Infragistics.Win.Misc.UltraButton
    Friend WithEvents lblNoServers As Infragistics.Win.Misc.UltraLabel
End Class
