<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class pageSourceOnPremSetMAPIPermissions
    Inherits Ellerix.ctlPageTemplate

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.lblMapiAccount = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.txtMapiAccount = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.lblPermissions = New Ellerix.IconLabel()
        Me.SuspendLayout()
        Me.pnlMain.Controls.Add(Me.lblMapiAccount)
        Me.pnlMain.Controls.Add(Me.txtMapiAccount)
        Me.pnlMain.Controls.Add(Me.lblPermissions)
        Me.lblMapiAccount.Location = New System.Drawing.Point(70, 30)
        Me.lblMapiAccount.Name = "lblMapiAccount"
        Me.lblMapiAccount.Values.Text = "MAPI account:"
        Me.txtMapiAccount.Location = New System.Drawing.Point(180, 28)
        Me.txtMapiAccount.Name = "txtMapiAccount"
        Me.txtMapiAccount.Size = New System.Drawing.Size(300, 23)
        Me.txtMapiAccount.TabIndex = 0
        Me.lblPermissions.Image = My.Resources.question
        Me.lblPermissions.Location = New System.Drawing.Point(70, 70)
        Me.lblPermissions.Name = "lblPermissions"
        Me.lblPermissions.Size = New System.Drawing.Size(520, 26)
        Me.lblPermissions.Text = "Grant Receive-As on the mailbox databases"
        Me.Name = "pageSourceOnPremSetMAPIPermissions"
        Me.NextPageType = GetType(Ellerix.pageSourceOnPremThrotllingPolicy)
        Me.PageDescription = "The MAPI account opens every mailbox being migrated"
        Me.lblDescription.Text = "The MAPI account opens every mailbox being migrated"
        Me.PageHeader = "The MAPI account needs permissions on the mailbox databases"
        Me.ShowShowMoreButton = False
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents lblMapiAccount As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents txtMapiAccount As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents lblPermissions As Ellerix.IconLabel
End Class
