<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class pageSourceOnPremCreateEllerixContainer
    Inherits Ellerix.ctlPageTemplate

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.lblContainer = New Ellerix.IconLabel()
        Me.SuspendLayout()
        Me.pnlMain.Controls.Add(Me.lblContainer)
        Me.lblContainer.Image = My.Resources.question
        Me.lblContainer.Location = New System.Drawing.Point(70, 40)
        Me.lblContainer.Name = "lblContainer"
        Me.lblContainer.Size = New System.Drawing.Size(520, 26)
        Me.Name = "pageSourceOnPremCreateEllerixContainer"
        Me.NextPageType = GetType(Ellerix.pageSourceOnPremExchangeVersions)
        Me.PageDescription = "Ellerix's tools keep their settings in a container of the Exchange organization"
        Me.lblDescription.Text = "Ellerix's tools keep their settings in a container of the Exchange organization"
        Me.PageHeader = "An Ellerix container is required in the source organization"
        Me.ShowShowMoreButton = False
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents lblContainer As Ellerix.IconLabel
End Class
