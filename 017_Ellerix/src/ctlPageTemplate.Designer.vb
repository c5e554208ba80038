Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ctlPageTemplate
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlPageTemplate))
        Me.pnlDescription = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.linkShowMore = New ComponentFactory.Krypton.Toolkit.KryptonLinkLabel()
        Me.CtlPageTemplateBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.lblDescription = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.timerDescriptionCollapse = New System.Windows.Forms.Timer(Me.components)
        Me.pnlMain = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.pnlProgress = New System.Windows.Forms.TableLayoutPanel()
        Me.grpProgress = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
        Me.ValidatorError = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.ValidatorOK = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.picWait = New System.Windows.Forms.PictureBox()
        Me.pnlWait = New System.Windows.Forms.Panel()
        Me.timerSlide_In = New System.Windows.Forms.Timer(Me.components)
        Me.timerCheck_Mouse = New System.Windows.Forms.Timer(Me.components)
        Me.timerSlide_Out = New System.Windows.Forms.Timer(Me.components)
        Me.ContolPageExtender = New Ellerix.UI.WizardPageProvider()
        CType(Me.pnlDescription, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlDescription.SuspendLayout()
        CType(Me.CtlPageTemplateBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMain.SuspendLayout()
        Me.pnlProgress.SuspendLayout()
        CType(Me.grpProgress, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpProgress.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpProgress.SuspendLayout()
        CType(Me.ValidatorError, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ValidatorOK, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picWait, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlWait.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlDescription
        '
        Me.ContolPageExtender.SetAssociatedWizardPage(Me.pnlDescription, Nothing)
        Me.pnlDescription.Controls.Add(Me.linkShowMore)
        Me.pnlDescription.Controls.Add(Me.lblDescription)
        Me.pnlDescription.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlDescription.Location = New System.Drawing.Point(4, 4)
        Me.pnlDescription.Name = "pnlDescription"
        Me.pnlDescription.Padding = New System.Windows.Forms.Padding(12, 12, 12, 0)
        Me.pnlDescription.PanelBackStyle = ComponentFactory.Krypton.Toolkit.PaletteBackStyle.ControlClient
        Me.pnlDescription.Size = New System.Drawing.Size(656, 91)
        Me.pnlDescription.TabIndex = 0
        '
        'linkShowMore
        '
        Me.linkShowMore.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.ContolPageExtender.SetAssociatedWizardPage(Me.linkShowMore, Nothing)
        Me.linkShowMore.DataBindings.Add(New System.Windows.Forms.Binding("Visible", Me.CtlPageTemplateBindingSource, "ShowShowMoreButton", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.linkShowMore.LinkBehavior = ComponentFactory.Krypton.Toolkit.KryptonLinkBehavior.NeverUnderline
        Me.linkShowMore.Location = New System.Drawing.Point(571, 67)
        Me.linkShowMore.Name = "linkShowMore"
        Me.linkShowMore.OverrideNotVisited.ShortText.Color1 = System.Drawing.Color.Gray
        Me.linkShowMore.OverrideNotVisited.ShortText.Font = New System.Drawing.Font("Segoe UI Light", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.linkShowMore.OverrideVisited.ShortText.Color1 = System.Drawing.Color.Gray
        Me.linkShowMore.OverrideVisited.ShortText.Font = New System.Drawing.Font("Segoe UI Light", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.linkShowMore.Size = New System.Drawing.Size(82, 21)
        Me.linkShowMore.StateCommon.ShortText.Color1 = System.Drawing.Color.Gray
        Me.linkShowMore.TabIndex = 1
        Me.linkShowMore.TabStop = False
        Me.linkShowMore.Values.Text = "show more..."
        '
        'CtlPageTemplateBindingSource
        '
        Me.CtlPageTemplateBindingSource.DataSource = GetType(ctlPageTemplate)
        '
        'lblDescription
        '
        Me.ContolPageExtender.SetAssociatedWizardPage(Me.lblDescription, Nothing)
        Me.lblDescription.AutoSize = False
        Me.lblDescription.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblDescription.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescription.ForeColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.lblDescription.Location = New System.Drawing.Point(12, 12)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(632, 79)
        Me.lblDescription.StateCommon.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescription.Text = "Description"
        '
        'timerDescriptionCollapse
        '
        '
        'pnlMain
        '
        Me.ContolPageExtender.SetAssociatedWizardPage(Me.pnlMain, Nothing)
        Me.pnlMain.Controls.Add(Me.pnlProgress)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Location = New System.Drawing.Point(4, 95)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.PanelBackStyle = ComponentFactory.Krypton.Toolkit.PaletteBackStyle.ControlAlternate
        Me.pnlMain.Size = New System.Drawing.Size(656, 203)
        Me.pnlMain.TabIndex = 1
        '
        'pnlProgress
        '
        Me.pnlProgress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ContolPageExtender.SetAssociatedWizardPage(Me.pnlProgress, Nothing)
        Me.pnlProgress.ColumnCount = 1
        Me.pnlProgress.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.[Percent], 50.0!))
        Me.pnlProgress.Controls.Add(Me.grpProgress, 0, 0)
        Me.pnlProgress.Location = New System.Drawing.Point(268, 6)
        Me.pnlProgress.Name = "pnlProgress"
        Me.pnlProgress.RowCount = 1
        Me.pnlProgress.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.[Percent], 50.0!))
        Me.pnlProgress.Size = New System.Drawing.Size(389, 189)
        Me.pnlProgress.TabIndex = 8
        Me.pnlProgress.Visible = False
        '
        'grpProgress
        '
        Me.grpProgress.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ContolPageExtender.SetAssociatedWizardPage(Me.grpProgress, Nothing)
        Me.grpProgress.AutoSize = True
        Me.grpProgress.Location = New System.Drawing.Point(3, 87)
        Me.grpProgress.MinimumSize = New System.Drawing.Size(390, 0)
        Me.grpProgress.Name = "grpProgress"
        '
        'grpProgress.Panel
        '
        Me.ContolPageExtender.SetAssociatedWizardPage(Me.grpProgress.Panel, Nothing)
        Me.grpProgress.Panel.Padding = New System.Windows.Forms.Padding(6, 6, 32, 6)
        Me.grpProgress.Size = New System.Drawing.Size(390, 14)
        Me.grpProgress.TabIndex = 0
        '
        'ValidatorError
        '
        Me.ValidatorError.ContainerControl = Me
        '
        'ValidatorOK
        '
        Me.ValidatorOK.ContainerControl = Me
        Me.ValidatorOK.Icon = CType(resources.GetObject("ValidatorOK.Icon"), System.Drawing.Icon)
        '
        'picWait
        '
        Me.picWait.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ContolPageExtender.SetAssociatedWizardPage(Me.picWait, Nothing)
        Me.picWait.Image = CType(resources.GetObject("picWait.Image"), System.Drawing.Image)
        Me.picWait.Location = New System.Drawing.Point(-8, -1)
        Me.picWait.Name = "picWait"
        Me.picWait.Size = New System.Drawing.Size(670, 4)
        Me.picWait.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picWait.TabIndex = 2
        Me.picWait.TabStop = False
        '
        'pnlWait
        '
        Me.ContolPageExtender.SetAssociatedWizardPage(Me.pnlWait, Nothing)
        Me.pnlWait.Controls.Add(Me.picWait)
        Me.pnlWait.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlWait.Location = New System.Drawing.Point(4, 296)
        Me.pnlWait.Name = "pnlWait"
        Me.pnlWait.Size = New System.Drawing.Size(656, 2)
        Me.pnlWait.TabIndex = 3
        Me.pnlWait.Visible = False
        '
        'timerSlide_In
        '
        '
        'timerCheck_Mouse
        '
        '
        'timerSlide_Out
        '
        '
        'ContolPageExtender
        '
        Me.ContolPageExtender.SetAssociatedWizardPage(Me, Nothing)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.pnlWait)
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.pnlDescription)
        Me.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MaximumSize = New System.Drawing.Size(664, 302)
        Me.MinimumSize = New System.Drawing.Size(664, 302)
        Me.Name = "ctlPageTemplate"
        Me.Padding = New System.Windows.Forms.Padding(4)
        Me.Size = New System.Drawing.Size(664, 302)
        CType(Me.pnlDescription, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlDescription.ResumeLayout(False)
        Me.pnlDescription.PerformLayout()
        CType(Me.CtlPageTemplateBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMain.ResumeLayout(False)
        Me.pnlProgress.ResumeLayout(False)
        Me.pnlProgress.PerformLayout()
        CType(Me.grpProgress.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpProgress, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpProgress.ResumeLayout(False)
        CType(Me.ValidatorError, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ValidatorOK, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picWait, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlWait.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents pnlDescription As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Public WithEvents lblDescription As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
    Public WithEvents linkShowMore As ComponentFactory.Krypton.Toolkit.KryptonLinkLabel
    Private WithEvents timerDescriptionCollapse As Timer
    Public WithEvents pnlMain As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Friend WithEvents CtlPageTemplateBindingSource As BindingSource
    Public WithEvents ValidatorError As ErrorProvider
    Public WithEvents ValidatorOK As ErrorProvider
    Private WithEvents picWait As PictureBox
    Private WithEvents pnlWait As Panel
    Public WithEvents ContolPageExtender As UI.WizardPageProvider
    Private WithEvents timerSlide_In As Timer
    Private WithEvents timerCheck_Mouse As Timer
    Private WithEvents timerSlide_Out As Timer
    Private WithEvents pnlProgress As TableLayoutPanel
    Protected Friend WithEvents grpProgress As ComponentFactory.Krypton.Toolkit.KryptonGroup
End Class
