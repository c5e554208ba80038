<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class pageSourceOnPremEnvironmentType
    Inherits ctlPageTemplate

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.picExchange = New System.Windows.Forms.PictureBox()
        Me.optNO = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.chkSameForest = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.edge1 = New ComponentFactory.Krypton.Toolkit.KryptonBorderEdge()
        Me.optYES = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        CType(Me.pnlDescription, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlDescription.SuspendLayout()
        CType(Me.pnlMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMain.SuspendLayout()
        CType(Me.ValidatorError, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ValidatorOK, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picExchange, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlDescription
        '
        ContolPageExtender.SetAssociatedWizardPage(Me.pnlDescription, Nothing)
        Me.pnlDescription.Size = New System.Drawing.Size(656, 69)
        '
        'lblDescription
        '
        ContolPageExtender.SetAssociatedWizardPage(Me.lblDescription, Nothing)
        Me.lblDescription.Size = New System.Drawing.Size(632, 57)
        Me.lblDescription.StateCommon.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescription.Text = "This wizard supports setup of mulitple scenarios.  Please select whether some or " &
    "all of the mgiration will happen from Exchange On-Premises."
        '
        'linkShowMore
        '
        ContolPageExtender.SetAssociatedWizardPage(Me.linkShowMore, Nothing)
        Me.linkShowMore.Location = New System.Drawing.Point(562, 45)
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
        Me.pnlMain.Controls.Add(Me.edge1)
        Me.pnlMain.Controls.Add(Me.picExchange)
        Me.pnlMain.Controls.Add(Me.chkSameForest)
        Me.pnlMain.Controls.Add(Me.optYES)
        Me.pnlMain.Controls.Add(Me.optNO)
        Me.pnlMain.Location = New System.Drawing.Point(4, 73)
        Me.pnlMain.Padding = New System.Windows.Forms.Padding(4)
        Me.pnlMain.Size = New System.Drawing.Size(656, 223)
        Me.pnlMain.Controls.SetChildIndex(Me.optNO, 0)
        Me.pnlMain.Controls.SetChildIndex(Me.optYES, 0)
        Me.pnlMain.Controls.SetChildIndex(Me.chkSameForest, 0)
        Me.pnlMain.Controls.SetChildIndex(Me.picExchange, 0)
        Me.pnlMain.Controls.SetChildIndex(Me.edge1, 0)
        '
        'picExchange
        '
        ContolPageExtender.SetAssociatedWizardPage(Me.picExchange, Nothing)
        Me.picExchange.Image = Global.Ellerix.My.Resources.Resources.Logo_Exchange_130x40
        Me.picExchange.Location = New System.Drawing.Point(520, 7)
        Me.picExchange.Name = "picExchange"
        Me.picExchange.Size = New System.Drawing.Size(130, 40)
        Me.picExchange.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picExchange.TabIndex = 4
        Me.picExchange.TabStop = False
        '
        'optNO
        '
        ContolPageExtender.SetAssociatedWizardPage(Me.optNO, Nothing)
        Me.optNO.Enabled = False
        Me.optNO.Location = New System.Drawing.Point(70, 88)
        Me.optNO.Name = "optNO"
        Me.optNO.Size = New System.Drawing.Size(482, 49)
        Me.optNO.StateCommon.LongText.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optNO.StateCommon.LongText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.optNO.StateCommon.LongText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
        Me.optNO.StateCommon.ShortText.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optNO.StateCommon.ShortText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.optNO.TabIndex = 6
        Me.optNO.Values.ExtraText = "None of the source environment(s) are migrating from Exchange On-Premises"
        Me.optNO.Values.Text = "NO"
        '
        'chkSameForest
        '
        ContolPageExtender.SetAssociatedWizardPage(Me.chkSameForest, Nothing)
        Me.chkSameForest.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.chkSameForest.Location = New System.Drawing.Point(70, 156)
        Me.chkSameForest.Name = "chkSameForest"
        Me.chkSameForest.Size = New System.Drawing.Size(337, 47)
        Me.chkSameForest.StateCommon.LongText.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSameForest.StateCommon.LongText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.chkSameForest.StateCommon.ShortText.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSameForest.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.chkSameForest.StateCommon.ShortText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.chkSameForest.TabIndex = 7
        Me.chkSameForest.Text = "Same-Forest Migration"
        Me.chkSameForest.Values.ExtraText = "This will be a migration within the same Active Directory Forest (do not use with" &
    " Office 365)"
        Me.chkSameForest.Values.Text = "Same-Forest Migration"
        '
        'edge1
        '
        ContolPageExtender.SetAssociatedWizardPage(Me.edge1, Nothing)
        Me.edge1.Location = New System.Drawing.Point(3, 149)
        Me.edge1.Name = "edge1"
        Me.edge1.Size = New System.Drawing.Size(650, 1)
        Me.edge1.StateCommon.Color1 = System.Drawing.Color.White
        Me.edge1.StateCommon.Color2 = System.Drawing.Color.DarkGray
        Me.edge1.StateCommon.ColorAngle = 0.0!
        Me.edge1.StateCommon.ColorStyle = CType(26, ComponentFactory.Krypton.Toolkit.PaletteColorStyle)
        '
        'optYES
        '
        ContolPageExtender.SetAssociatedWizardPage(Me.optYES, GetType(pageSourceOnPremEnvironmentCredentials))
        Me.optYES.Checked = True
        Me.optYES.Location = New System.Drawing.Point(70, 33)
        Me.optYES.Name = "optYES"
        Me.optYES.Size = New System.Drawing.Size(532, 49)
        Me.optYES.StateCommon.LongText.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optYES.StateCommon.LongText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.optYES.StateCommon.LongText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
        Me.optYES.StateCommon.ShortText.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optYES.StateCommon.ShortText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.optYES.TabIndex = 5
        Me.optYES.Values.ExtraText = "Some or all of the source environment(s) will be migrated from Exchange On-Premis" &
    "es"
        Me.optYES.Values.Text = "YES"
        '
        'pageSourceOnPremEnvironmentType
        '
        Me.DescriptionSize = New System.Drawing.Size(656, 69)
        Me.Name = "pageSourceOnPremEnvironmentType"
        Me.PageDescription = "This helps guide the wizard as to what items to configure in the environment"
        Me.PageHeader = "Select source environment type"
        Me.ProgressPanelInFront = False
        Me.ShowShowMoreButton = False
        CType(Me.pnlDescription, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlDescription.ResumeLayout(False)
        Me.pnlDescription.PerformLayout()
        CType(Me.pnlMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMain.ResumeLayout(False)
        Me.pnlMain.PerformLayout()
        CType(Me.ValidatorError, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ValidatorOK, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picExchange, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents picExchange As System.Windows.Forms.PictureBox
    Private WithEvents edge1 As ComponentFactory.Krypton.Toolkit.KryptonBorderEdge
    Private WithEvents chkSameForest As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Private WithEvents optYES As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
    Private WithEvents optNO As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
End Class
