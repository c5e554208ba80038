Partial Class FormStorageBrowse
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormStorageBrowse))
        Me.EllerixADStorageGroupBrowser1 = New UI.EllerixADStorageGroupBrowser()
        Me.SuspendLayout()
        '
        'EllerixADStorageGroupBrowser1
        '
        Me.EllerixADStorageGroupBrowser1.BackColor = System.Drawing.Color.White
        Me.EllerixADStorageGroupBrowser1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EllerixADStorageGroupBrowser1.Location = New System.Drawing.Point(0, 0)
        Me.EllerixADStorageGroupBrowser1.Name = "EllerixADStorageGroupBrowser1"
        Me.EllerixADStorageGroupBrowser1.SelectedGroup = ""
        Me.EllerixADStorageGroupBrowser1.SelectedMailboxStore = Nothing
        Me.EllerixADStorageGroupBrowser1.SelectedServer = ""
        Me.EllerixADStorageGroupBrowser1.SelectedStore = ""
        Me.EllerixADStorageGroupBrowser1.Size = New System.Drawing.Size(564, 392)
        Me.EllerixADStorageGroupBrowser1.TabIndex = 4
        '
        'FormStorageBrowse
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(564, 392)
        Me.Controls.Add(Me.EllerixADStorageGroupBrowser1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormStorageBrowse"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select Mailbox Store"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents EllerixADStorageGroupBrowser1 As EllerixADStorageGroupBrowser
End Class
