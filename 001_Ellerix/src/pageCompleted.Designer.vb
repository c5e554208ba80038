<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class pageCompleted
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(pageCompleted))
        CType(Me.pnlDescription, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlDescription.SuspendLayout()
        CType(Me.pnlMain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ValidatorError, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ValidatorOK, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlDescription
        '
        ContolPageExtender.SetAssociatedWizardPage(Me.pnlDescription, Nothing)
        Me.pnlDescription.Size = New System.Drawing.Size(656, 280)
        '
        'lblDescription
        '
        ContolPageExtender.SetAssociatedWizardPage(Me.lblDescription, Nothing)
        Me.lblDescription.Size = New System.Drawing.Size(632, 268)
        Me.lblDescription.StateCommon.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescription.Text = resources.GetString("lblDescription.Text")
        '
        'linkShowMore
        '
        ContolPageExtender.SetAssociatedWizardPage(Me.linkShowMore, Nothing)
        Me.linkShowMore.Location = New System.Drawing.Point(562, 256)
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
        Me.pnlMain.Location = New System.Drawing.Point(4, 284)
        Me.pnlMain.Padding = New System.Windows.Forms.Padding(4)
        Me.pnlMain.Size = New System.Drawing.Size(656, 12)
        '
        'pageCompleted
        '
        Me.DescriptionSize = New System.Drawing.Size(656, 280)
        Me.Name = "pageCompleted"
        Me.PageDescription = "All source and target environment details have been configured."
        Me.PageHeader = "Environment Setup Completed!"
        Me.ShowShowMoreButton = False
        CType(Me.pnlDescription, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlDescription.ResumeLayout(False)
        Me.pnlDescription.PerformLayout()
        CType(Me.pnlMain, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ValidatorError, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ValidatorOK, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
