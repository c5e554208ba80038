<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class pageTargetOnPremExchangeVersions
    Inherits Ellerix.ctlPageTemplate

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(pageTargetOnPremExchangeVersions))
        Me.chkExchange2003 = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.chkExchange2007 = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.chkExchange2010 = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.chkExchange2013 = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.chkExchange2016 = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.chkExchange2019 = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.pnlExchangeVersions = New System.Windows.Forms.TableLayoutPanel()
        Me.grpExchVers = New ComponentFactory.Krypton.Toolkit.KryptonGroupBox()
        Me.lblNoPfs = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.lblHasPFs = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.chkSetupForPublicFolders = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        CType(Me.pnlDescription, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlDescription.SuspendLayout()
        CType(Me.pnlMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMain.SuspendLayout()
        CType(Me.ValidatorError, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ValidatorOK, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlExchangeVersions.SuspendLayout()
        CType(Me.grpExchVers, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpExchVers.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpExchVers.Panel.SuspendLayout()
        Me.grpExchVers.SuspendLayout()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlDescription
        '
        ContolPageExtender.SetAssociatedWizardPage(Me.pnlDescription, Nothing)
        Me.pnlDescription.Size = New System.Drawing.Size(656, 64)
        '
        'lblDescription
        '
        ContolPageExtender.SetAssociatedWizardPage(Me.lblDescription, Nothing)
        Me.lblDescription.Size = New System.Drawing.Size(632, 52)
        Me.lblDescription.StateCommon.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescription.Text = resources.GetString("lblDescription.Text")
        '
        'linkShowMore
        '
        ContolPageExtender.SetAssociatedWizardPage(Me.linkShowMore, Nothing)
        Me.linkShowMore.Location = New System.Drawing.Point(579, 40)
        Me.linkShowMore.OverrideNotVisited.ShortText.Color1 = System.Drawing.Color.Gray
        Me.linkShowMore.OverrideNotVisited.ShortText.Font = New System.Drawing.Font("Segoe UI Light", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.linkShowMore.OverrideVisited.ShortText.Color1 = System.Drawing.Color.Gray
        Me.linkShowMore.OverrideVisited.ShortText.Font = New System.Drawing.Font("Segoe UI Light", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.linkShowMore.StateCommon.ShortText.Color1 = System.Drawing.Color.Gray
        Me.linkShowMore.Values.Text = "show more..."
        '
        'pnlMain
        '
        ContolPageExtender.SetAssociatedWizardPage(Me.pnlMain, Nothing)
        Me.pnlMain.Controls.Add(Me.lblNoPfs)
        Me.pnlMain.Controls.Add(Me.pnlExchangeVersions)
        Me.pnlMain.Controls.Add(Me.lblHasPFs)
        Me.pnlMain.Controls.Add(Me.chkSetupForPublicFolders)
        Me.pnlMain.Location = New System.Drawing.Point(4, 68)
        Me.pnlMain.Size = New System.Drawing.Size(656, 228)
        '
        'chkExchange2003
        '
        ContolPageExtender.SetAssociatedWizardPage(Me.chkExchange2003, Nothing)
        Me.chkExchange2003.AutoSize = False
        Me.chkExchange2003.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkExchange2003.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.chkExchange2003.Location = New System.Drawing.Point(12, 12)
        Me.chkExchange2003.MinimumSize = New System.Drawing.Size(120, 20)
        Me.chkExchange2003.Name = "chkExchange2003"
        Me.chkExchange2003.Size = New System.Drawing.Size(152, 20)
        Me.chkExchange2003.TabIndex = 1
        Me.chkExchange2003.Text = "Exchange 2003"
        Me.chkExchange2003.Values.Text = "Exchange 2003"
        Me.chkExchange2003.Visible = False
        '
        'chkExchange2007
        '
        ContolPageExtender.SetAssociatedWizardPage(Me.chkExchange2007, Nothing)
        Me.chkExchange2007.AutoSize = False
        Me.chkExchange2007.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkExchange2007.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.chkExchange2007.Location = New System.Drawing.Point(12, 32)
        Me.chkExchange2007.MinimumSize = New System.Drawing.Size(120, 20)
        Me.chkExchange2007.Name = "chkExchange2007"
        Me.chkExchange2007.Size = New System.Drawing.Size(152, 20)
        Me.chkExchange2007.TabIndex = 2
        Me.chkExchange2007.Text = "Exchange 2007"
        Me.chkExchange2007.Values.Text = "Exchange 2007"
        Me.chkExchange2007.Visible = False
        '
        'chkExchange2010
        '
        ContolPageExtender.SetAssociatedWizardPage(Me.chkExchange2010, Nothing)
        Me.chkExchange2010.AutoSize = False
        Me.chkExchange2010.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkExchange2010.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.chkExchange2010.Location = New System.Drawing.Point(12, 52)
        Me.chkExchange2010.MinimumSize = New System.Drawing.Size(120, 20)
        Me.chkExchange2010.Name = "chkExchange2010"
        Me.chkExchange2010.Size = New System.Drawing.Size(152, 20)
        Me.chkExchange2010.TabIndex = 3
        Me.chkExchange2010.Text = "Exchange 2010"
        Me.chkExchange2010.Values.Text = "Exchange 2010"
        Me.chkExchange2010.Visible = False
        '
        'chkExchange2013
        '
        ContolPageExtender.SetAssociatedWizardPage(Me.chkExchange2013, Nothing)
        Me.chkExchange2013.AutoSize = False
        Me.chkExchange2013.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkExchange2013.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.chkExchange2013.Location = New System.Drawing.Point(12, 72)
        Me.chkExchange2013.MinimumSize = New System.Drawing.Size(120, 20)
        Me.chkExchange2013.Name = "chkExchange2013"
        Me.chkExchange2013.Size = New System.Drawing.Size(152, 20)
        Me.chkExchange2013.TabIndex = 4
        Me.chkExchange2013.Text = "Exchange 2013"
        Me.chkExchange2013.Values.Text = "Exchange 2013"
        Me.chkExchange2013.Visible = False
        '
        'chkExchange2016
        '
        ContolPageExtender.SetAssociatedWizardPage(Me.chkExchange2016, Nothing)
        Me.chkExchange2016.AutoSize = False
        Me.chkExchange2016.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkExchange2016.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.chkExchange2016.Location = New System.Drawing.Point(12, 92)
        Me.chkExchange2016.MinimumSize = New System.Drawing.Size(120, 20)
        Me.chkExchange2016.Name = "chkExchange2016"
        Me.chkExchange2016.Size = New System.Drawing.Size(152, 20)
        Me.chkExchange2016.TabIndex = 5
        Me.chkExchange2016.Text = "Exchange 2016"
        Me.chkExchange2016.Values.Text = "Exchange 2016"
        Me.chkExchange2016.Visible = False
        '
        'chkExchange2019
        '
        ContolPageExtender.SetAssociatedWizardPage(Me.chkExchange2019, Nothing)
        Me.chkExchange2019.AutoSize = False
        Me.chkExchange2019.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkExchange2019.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.chkExchange2019.Location = New System.Drawing.Point(12, 92)
        Me.chkExchange2019.MinimumSize = New System.Drawing.Size(120, 20)
        Me.chkExchange2019.Name = "chkExchange2019"
        Me.chkExchange2019.Size = New System.Drawing.Size(152, 20)
        Me.chkExchange2019.TabIndex = 5
        Me.chkExchange2019.Text = "Exchange 2019"
        Me.chkExchange2019.Values.Text = "Exchange 2019"
        Me.chkExchange2019.Visible = False
        '
        'pnlExchangeVersions
        '
        Me.pnlExchangeVersions.Anchor = System.Windows.Forms.AnchorStyles.None
        ContolPageExtender.SetAssociatedWizardPage(Me.pnlExchangeVersions, Nothing)
        Me.pnlExchangeVersions.ColumnCount = 1
        Me.pnlExchangeVersions.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.pnlExchangeVersions.Controls.Add(Me.grpExchVers, 0, 0)
        Me.pnlExchangeVersions.Location = New System.Drawing.Point(75, 25)
        Me.pnlExchangeVersions.Name = "pnlExchangeVersions"
        Me.pnlExchangeVersions.RowCount = 1
        Me.pnlExchangeVersions.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.pnlExchangeVersions.Size = New System.Drawing.Size(233, 178)
        Me.pnlExchangeVersions.TabIndex = 1
        '
        'grpExchVers
        '
        Me.grpExchVers.Anchor = System.Windows.Forms.AnchorStyles.None
        ContolPageExtender.SetAssociatedWizardPage(Me.grpExchVers, Nothing)
        Me.grpExchVers.AutoSize = True
        Me.grpExchVers.GroupBackStyle = CType(20, ComponentFactory.Krypton.Toolkit.PaletteBackStyle)
        Me.grpExchVers.Location = New System.Drawing.Point(26, 14)
        Me.grpExchVers.MinimumSize = New System.Drawing.Size(180, 0)
        Me.grpExchVers.Name = "grpExchVers"
        '
        'grpExchVers.Panel
        '
        ContolPageExtender.SetAssociatedWizardPage(Me.grpExchVers.Panel, Nothing)
        Me.grpExchVers.Panel.Controls.Add(Me.chkExchange2019)
        Me.grpExchVers.Panel.Controls.Add(Me.chkExchange2016)
        Me.grpExchVers.Panel.Controls.Add(Me.chkExchange2013)
        Me.grpExchVers.Panel.Controls.Add(Me.chkExchange2010)
        Me.grpExchVers.Panel.Controls.Add(Me.chkExchange2007)
        Me.grpExchVers.Panel.Controls.Add(Me.chkExchange2003)
        Me.grpExchVers.Panel.Padding = New System.Windows.Forms.Padding(12)
        Me.grpExchVers.Size = New System.Drawing.Size(180, 150)
        Me.grpExchVers.TabIndex = 0
        Me.grpExchVers.Text = "Exchange Version(s)"
        Me.grpExchVers.Values.Heading = "Exchange Version(s)"
        '
        'lblNoPfs
        '
        ContolPageExtender.SetAssociatedWizardPage(Me.lblNoPfs, Nothing)
        Me.lblNoPfs.AutoSize = False
        Me.lblNoPfs.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lblNoPfs.ForeColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.lblNoPfs.Location = New System.Drawing.Point(393, 88)
        Me.lblNoPfs.Name = "lblNoPfs"
        Me.lblNoPfs.Size = New System.Drawing.Size(189, 52)
        Me.lblNoPfs.Text = "No public folder databases or mailboxes were found for the selected exchange versi" &
    "ons."
        '
        'lblHasPFs
        '
        ContolPageExtender.SetAssociatedWizardPage(Me.lblHasPFs, Nothing)
        Me.lblHasPFs.AutoSize = False
        Me.lblHasPFs.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lblHasPFs.ForeColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.lblHasPFs.Location = New System.Drawing.Point(393, 55)
        Me.lblHasPFs.Name = "lblHasPFs"
        Me.lblHasPFs.Size = New System.Drawing.Size(189, 83)
        Me.lblHasPFs.Text = "The target environment was found to have Public Folders.  Please select whether Pu" &
    "blic Folders will be migrated or sync'd into this environment."
        Me.lblHasPFs.Visible = False
        '
        'chkSetupForPublicFolders
        '
        ContolPageExtender.SetAssociatedWizardPage(Me.chkSetupForPublicFolders, Nothing)
        Me.chkSetupForPublicFolders.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.chkSetupForPublicFolders.Location = New System.Drawing.Point(407, 154)
        Me.chkSetupForPublicFolders.Name = "chkSetupForPublicFolders"
        Me.chkSetupForPublicFolders.Size = New System.Drawing.Size(153, 20)
        Me.chkSetupForPublicFolders.TabIndex = 5
        Me.chkSetupForPublicFolders.Text = "Setup for Public Folders"
        Me.chkSetupForPublicFolders.Values.Text = "Setup for Public Folders"
        Me.chkSetupForPublicFolders.Visible = False
        '
        'pageTargetOnPremExchangeVersions
        '
        Me.DescriptionSize = New System.Drawing.Size(656, 64)
        Me.DescriptionSizeMore = New System.Drawing.Size(664, 133)
        Me.Name = "pageTargetOnPremExchangeVersions"
        Me.NextPageType = GetType(Ellerix.pageTargetOnPremSetMAPIPermissions)
        Me.PageDescription = "Some complex environments may have multiple versions of Exchange"
        Me.PageHeader = "Target environment Exchange Versions"
        CType(Me.pnlDescription, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlDescription.ResumeLayout(False)
        Me.pnlDescription.PerformLayout()
        CType(Me.pnlMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMain.ResumeLayout(False)
        Me.pnlMain.PerformLayout()
        CType(Me.ValidatorError, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ValidatorOK, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlExchangeVersions.ResumeLayout(False)
        Me.pnlExchangeVersions.PerformLayout()
        CType(Me.grpExchVers.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpExchVers.Panel.ResumeLayout(False)
        CType(Me.grpExchVers, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpExchVers.ResumeLayout(False)
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents chkExchange2003 As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Private WithEvents chkExchange2007 As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Private WithEvents chkExchange2010 As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Private WithEvents chkExchange2013 As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Private WithEvents chkExchange2016 As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Private WithEvents chkExchange2019 As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Private WithEvents pnlExchangeVersions As Windows.Forms.TableLayoutPanel
    Private WithEvents grpExchVers As ComponentFactory.Krypton.Toolkit.KryptonGroupBox
    Private WithEvents lblNoPfs As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
    Private WithEvents lblHasPFs As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
    Private WithEvents chkSetupForPublicFolders As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
End Class
