<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class pageTargetOffice365EnvironmentType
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(pageTargetOffice365EnvironmentType))
        Me.optNO = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.optYES = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.picOffice365 = New System.Windows.Forms.PictureBox()
        CType(Me.pnlDescription, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlDescription.SuspendLayout()
        CType(Me.pnlMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMain.SuspendLayout()
        CType(Me.ValidatorError, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ValidatorOK, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picOffice365, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlDescription
        '
        ContolPageExtender.SetAssociatedWizardPage(Me.pnlDescription, Nothing)
        Me.pnlDescription.Size = New System.Drawing.Size(656, 65)
        '
        'lblDescription
        '
        ContolPageExtender.SetAssociatedWizardPage(Me.lblDescription, Nothing)
        Me.lblDescription.Size = New System.Drawing.Size(632, 53)
        Me.lblDescription.StateCommon.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescription.Text = resources.GetString("lblDescription.Text")
        '
        'linkShowMore
        '
        ContolPageExtender.SetAssociatedWizardPage(Me.linkShowMore, Nothing)
        Me.linkShowMore.Location = New System.Drawing.Point(579, 41)
        Me.linkShowMore.OverrideNotVisited.ShortText.Color1 = System.Drawing.Color.Gray
        Me.linkShowMore.OverrideNotVisited.ShortText.Font = New System.Drawing.Font("Segoe UI Light", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.linkShowMore.OverrideVisited.ShortText.Color1 = System.Drawing.Color.Gray
        Me.linkShowMore.OverrideVisited.ShortText.Font = New System.Drawing.Font("Segoe UI Light", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.linkShowMore.StateCommon.ShortText.Color1 = System.Drawing.Color.Gray
        Me.linkShowMore.TabIndex = 0
        Me.linkShowMore.Values.Text = "show more..."
        Me.linkShowMore.Visible = False
        '
        'pnlMain
        '
        ContolPageExtender.SetAssociatedWizardPage(Me.pnlMain, Nothing)
        Me.pnlMain.Controls.Add(Me.optYES)
        Me.pnlMain.Controls.Add(Me.optNO)
        Me.pnlMain.Controls.Add(Me.picOffice365)
        Me.pnlMain.Location = New System.Drawing.Point(4, 69)
        Me.pnlMain.Size = New System.Drawing.Size(656, 227)
        Me.pnlMain.StateCommon.ImageAlign = ComponentFactory.Krypton.Toolkit.PaletteRectangleAlign.Local
        Me.pnlMain.StateCommon.ImageStyle = ComponentFactory.Krypton.Toolkit.PaletteImageStyle.TopLeft
        Me.pnlMain.Controls.SetChildIndex(Me.picOffice365, 0)
        Me.pnlMain.Controls.SetChildIndex(Me.optNO, 0)
        Me.pnlMain.Controls.SetChildIndex(Me.optYES, 0)
        '
        'optNO
        '
        ContolPageExtender.SetAssociatedWizardPage(Me.optNO, GetType(Ellerix.pageTargetOnPremEnvironmentType))
        Me.optNO.Location = New System.Drawing.Point(109, 117)
        Me.optNO.Name = "optNO"
        Me.optNO.Size = New System.Drawing.Size(388, 49)
        Me.optNO.StateCommon.LongText.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optNO.StateCommon.LongText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.optNO.StateCommon.LongText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
        Me.optNO.StateCommon.ShortText.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optNO.StateCommon.ShortText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.optNO.TabIndex = 1
        Me.optNO.Values.ExtraText = "None of the source environment(s) are migrating to Office 365"
        Me.optNO.Values.Text = "NO"
        '
        'optYES
        '
        ContolPageExtender.SetAssociatedWizardPage(Me.optYES, GetType(Ellerix.pageTargetOffice365EnvironmentCredentials))
        Me.optYES.Location = New System.Drawing.Point(109, 62)
        Me.optYES.Name = "optYES"
        Me.optYES.Size = New System.Drawing.Size(438, 49)
        Me.optYES.StateCommon.LongText.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optYES.StateCommon.LongText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.optYES.StateCommon.LongText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
        Me.optYES.StateCommon.ShortText.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optYES.StateCommon.ShortText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.optYES.TabIndex = 0
        Me.optYES.Values.ExtraText = "Some or all of the source environment(s) will be migrated to Office 365"
        Me.optYES.Values.Text = "YES"
        '
        'picOffice365
        '
        ContolPageExtender.SetAssociatedWizardPage(Me.picOffice365, Nothing)
        Me.picOffice365.Image = Global.Ellerix.My.Resources.Resources.O365
        Me.picOffice365.Location = New System.Drawing.Point(426, 3)
        Me.picOffice365.Name = "picOffice365"
        Me.picOffice365.Size = New System.Drawing.Size(230, 53)
        Me.picOffice365.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picOffice365.TabIndex = 3
        Me.picOffice365.TabStop = False
        '
        'pageTargetOffice365EnvironmentType
        '
        Me.DescriptionSize = New System.Drawing.Size(656, 65)
        Me.Name = "pageTargetOffice365EnvironmentType"
        Me.PageDescription = "This helps guide the wizard as to what items to configure in the environment"
        Me.PageHeader = "Select the target environment type"
        Me.ShowShowMoreButton = False
        CType(Me.pnlDescription, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlDescription.ResumeLayout(False)
        Me.pnlDescription.PerformLayout()
        CType(Me.pnlMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMain.ResumeLayout(False)
        Me.pnlMain.PerformLayout()
        CType(Me.ValidatorError, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ValidatorOK, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picOffice365, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents optYES As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
    Private WithEvents optNO As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
    Private WithEvents picOffice365 As System.Windows.Forms.PictureBox
End Class
