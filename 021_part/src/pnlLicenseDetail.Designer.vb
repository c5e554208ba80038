<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class pnlLicenseDetail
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
        Me.grpLicenseInfo = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me.btnLicenseID = New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup()
        Me.hdrLicenseQuantity = New ComponentFactory.Krypton.Toolkit.KryptonHeader()
        Me.hdrLicenseType = New ComponentFactory.Krypton.Toolkit.KryptonHeader()
        Me.hdrExpireDate = New ComponentFactory.Krypton.Toolkit.KryptonHeader()
        Me.hdrPurchaseDate = New ComponentFactory.Krypton.Toolkit.KryptonHeader()
        Me.hdrContactPhone = New ComponentFactory.Krypton.Toolkit.KryptonHeader()
        Me.hdrContactEmail = New ComponentFactory.Krypton.Toolkit.KryptonHeader()
        Me.hdrContactName = New ComponentFactory.Krypton.Toolkit.KryptonHeader()
        Me.hdrCompanyAddress = New ComponentFactory.Krypton.Toolkit.KryptonHeader()
        Me.hdrCompanyName = New ComponentFactory.Krypton.Toolkit.KryptonHeader()
        CType(Me.grpLicenseInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpLicenseInfo.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpLicenseInfo.Panel.SuspendLayout()
        Me.grpLicenseInfo.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpLicenseInfo
        '
        Me.grpLicenseInfo.AllowButtonSpecToolTips = True
        Me.grpLicenseInfo.ButtonSpecs.AddRange(New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup() {Me.btnLicenseID})
        Me.grpLicenseInfo.Cursor = System.Windows.Forms.Cursors.Default
        Me.grpLicenseInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpLicenseInfo.HeaderStylePrimary = ComponentFactory.Krypton.Toolkit.HeaderStyle.Custom1
        Me.grpLicenseInfo.Location = New System.Drawing.Point(0, 0)
        Me.grpLicenseInfo.Name = "grpLicenseInfo"
        '
        'grpLicenseInfo.Panel
        '
        Me.grpLicenseInfo.Panel.Controls.Add(Me.hdrLicenseQuantity)
        Me.grpLicenseInfo.Panel.Controls.Add(Me.hdrLicenseType)
        Me.grpLicenseInfo.Panel.Controls.Add(Me.hdrExpireDate)
        Me.grpLicenseInfo.Panel.Controls.Add(Me.hdrPurchaseDate)
        Me.grpLicenseInfo.Panel.Controls.Add(Me.hdrContactPhone)
        Me.grpLicenseInfo.Panel.Controls.Add(Me.hdrContactEmail)
        Me.grpLicenseInfo.Panel.Controls.Add(Me.hdrContactName)
        Me.grpLicenseInfo.Panel.Controls.Add(Me.hdrCompanyAddress)
        Me.grpLicenseInfo.Panel.Controls.Add(Me.hdrCompanyName)
        Me.grpLicenseInfo.PrimaryHeaderCursor = System.Windows.Forms.Cursors.Default
        Me.grpLicenseInfo.SecondaryHeaderCursor = System.Windows.Forms.Cursors.Default
        Me.grpLicenseInfo.Size = New System.Drawing.Size(400, 281)
        Me.grpLicenseInfo.TabIndex = 1
        Me.grpLicenseInfo.ValuesPrimary.Heading = "License ID:"
        Me.grpLicenseInfo.ValuesPrimary.Image = Nothing
        Me.grpLicenseInfo.ValuesSecondary.Heading = ""
        '
        'btnLicenseID
        '
        Me.btnLicenseID.AllowInheritToolTipTitle = False
        Me.btnLicenseID.Style = CType(17, ComponentFactory.Krypton.Toolkit.PaletteButtonStyle)
        Me.btnLicenseID.Text = "00000000-0000-0000-0000-000000000000"
        Me.btnLicenseID.ToolTipBody = "Copy the detail of this license information to the clipboard."
        Me.btnLicenseID.ToolTipTitle = "Click to copy"
        Me.btnLicenseID.UniqueName = "b97aef13a2f74899bddf5ba9fe1f0451"
        '
        'hdrLicenseQuantity
        '
        Me.hdrLicenseQuantity.Dock = System.Windows.Forms.DockStyle.Top
        Me.hdrLicenseQuantity.Location = New System.Drawing.Point(0, 224)
        Me.hdrLicenseQuantity.Name = "hdrLicenseQuantity"
        Me.hdrLicenseQuantity.Size = New System.Drawing.Size(398, 22)
        Me.hdrLicenseQuantity.StateCommon.Content.LongText.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.hdrLicenseQuantity.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Segoe UI Semilight", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.hdrLicenseQuantity.TabIndex = 12
        Me.hdrLicenseQuantity.Values.Description = "1,000"
        Me.hdrLicenseQuantity.Values.Heading = "Licensed Mailbox Count"
        Me.hdrLicenseQuantity.Values.Image = Nothing
        '
        'hdrLicenseType
        '
        Me.hdrLicenseType.Dock = System.Windows.Forms.DockStyle.Top
        Me.hdrLicenseType.Location = New System.Drawing.Point(0, 202)
        Me.hdrLicenseType.Name = "hdrLicenseType"
        Me.hdrLicenseType.Size = New System.Drawing.Size(398, 22)
        Me.hdrLicenseType.StateCommon.Content.LongText.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.hdrLicenseType.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Segoe UI Semilight", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.hdrLicenseType.TabIndex = 11
        Me.hdrLicenseType.Values.Description = ""
        Me.hdrLicenseType.Values.Heading = "License Type:"
        Me.hdrLicenseType.Values.Image = Nothing
        '
        'hdrExpireDate
        '
        Me.hdrExpireDate.Dock = System.Windows.Forms.DockStyle.Top
        Me.hdrExpireDate.Location = New System.Drawing.Point(0, 180)
        Me.hdrExpireDate.Name = "hdrExpireDate"
        Me.hdrExpireDate.Size = New System.Drawing.Size(398, 22)
        Me.hdrExpireDate.StateCommon.Content.LongText.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.hdrExpireDate.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Segoe UI Semilight", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.hdrExpireDate.TabIndex = 4
        Me.hdrExpireDate.Values.Description = "Dec 26, 2020"
        Me.hdrExpireDate.Values.Heading = "Support Expire Date:"
        Me.hdrExpireDate.Values.Image = Nothing
        '
        'hdrPurchaseDate
        '
        Me.hdrPurchaseDate.Dock = System.Windows.Forms.DockStyle.Top
        Me.hdrPurchaseDate.Location = New System.Drawing.Point(0, 158)
        Me.hdrPurchaseDate.Name = "hdrPurchaseDate"
        Me.hdrPurchaseDate.Size = New System.Drawing.Size(398, 22)
        Me.hdrPurchaseDate.StateCommon.Content.LongText.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.hdrPurchaseDate.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Segoe UI Semilight", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.hdrPurchaseDate.TabIndex = 3
        Me.hdrPurchaseDate.Values.Description = "Dec 26, 2019"
        Me.hdrPurchaseDate.Values.Heading = "Purchase Date:"
        Me.hdrPurchaseDate.Values.Image = Nothing
        '
        'hdrContactPhone
        '
        Me.hdrContactPhone.Dock = System.Windows.Forms.DockStyle.Top
        Me.hdrContactPhone.Location = New System.Drawing.Point(0, 136)
        Me.hdrContactPhone.Name = "hdrContactPhone"
        Me.hdrContactPhone.Size = New System.Drawing.Size(398, 22)
        Me.hdrContactPhone.StateCommon.Content.LongText.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.hdrContactPhone.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Segoe UI Semilight", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.hdrContactPhone.TabIndex = 2
        Me.hdrContactPhone.Values.Description = "555-010-0000"
        Me.hdrContactPhone.Values.Heading = "Contact Phone:"
        Me.hdrContactPhone.Values.Image = Nothing
        '
        'hdrContactEmail
        '
        Me.hdrContactEmail.Dock = System.Windows.Forms.DockStyle.Top
        Me.hdrContactEmail.Location = New System.Drawing.Point(0, 114)
        Me.hdrContactEmail.Name = "hdrContactEmail"
        Me.hdrContactEmail.Size = New System.Drawing.Size(398, 22)
        Me.hdrContactEmail.StateCommon.Content.LongText.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.hdrContactEmail.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Segoe UI Semilight", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.hdrContactEmail.TabIndex = 9
        Me.hdrContactEmail.Values.Description = "jane.sample@company.example"
        Me.hdrContactEmail.Values.Heading = "Contact Email:"
        Me.hdrContactEmail.Values.Image = Nothing
        '
        'hdrContactName
        '
        Me.hdrContactName.Dock = System.Windows.Forms.DockStyle.Top
        Me.hdrContactName.Location = New System.Drawing.Point(0, 92)
        Me.hdrContactName.Name = "hdrContactName"
        Me.hdrContactName.Size = New System.Drawing.Size(398, 22)
        Me.hdrContactName.StateCommon.Content.LongText.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.hdrContactName.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Segoe UI Semilight", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.hdrContactName.TabIndex = 1
        Me.hdrContactName.Values.Description = "Jane Sample"
        Me.hdrContactName.Values.Heading = "Contact Name:"
        Me.hdrContactName.Values.Image = Nothing
        '
        'hdrCompanyAddress
        '
        Me.hdrCompanyAddress.AutoSize = False
        Me.hdrCompanyAddress.Dock = System.Windows.Forms.DockStyle.Top
        Me.hdrCompanyAddress.Location = New System.Drawing.Point(0, 22)
        Me.hdrCompanyAddress.Name = "hdrCompanyAddress"
        Me.hdrCompanyAddress.Size = New System.Drawing.Size(398, 70)
        Me.hdrCompanyAddress.StateCommon.Content.LongText.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.hdrCompanyAddress.StateCommon.Content.LongText.MultiLineH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.hdrCompanyAddress.StateCommon.Content.LongText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.hdrCompanyAddress.StateCommon.Content.LongText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.hdrCompanyAddress.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Segoe UI Semilight", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.hdrCompanyAddress.StateCommon.Content.ShortText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.hdrCompanyAddress.TabIndex = 7
        Me.hdrCompanyAddress.Values.Description = "100 Sample Street" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Suite 100" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Sample City, 00000" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "USA"
        Me.hdrCompanyAddress.Values.Heading = "Company Address:"
        Me.hdrCompanyAddress.Values.Image = Nothing
        '
        'hdrCompanyName
        '
        Me.hdrCompanyName.Dock = System.Windows.Forms.DockStyle.Top
        Me.hdrCompanyName.Location = New System.Drawing.Point(0, 0)
        Me.hdrCompanyName.Name = "hdrCompanyName"
        Me.hdrCompanyName.Size = New System.Drawing.Size(398, 22)
        Me.hdrCompanyName.StateCommon.Content.LongText.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.hdrCompanyName.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Segoe UI Semilight", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.hdrCompanyName.TabIndex = 8
        Me.hdrCompanyName.Values.Description = "Contoso"
        Me.hdrCompanyName.Values.Heading = "Company:"
        Me.hdrCompanyName.Values.Image = Nothing
        '
        'pnlLicenseDetail
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.grpLicenseInfo)
        Me.MaximumSize = New System.Drawing.Size(0, 281)
        Me.MinimumSize = New System.Drawing.Size(400, 281)
        Me.Name = "pnlLicenseDetail"
        Me.Size = New System.Drawing.Size(400, 281)
        CType(Me.grpLicenseInfo.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpLicenseInfo.Panel.ResumeLayout(False)
        Me.grpLicenseInfo.Panel.PerformLayout()
        CType(Me.grpLicenseInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpLicenseInfo.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents grpLicenseInfo As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Private WithEvents hdrExpireDate As ComponentFactory.Krypton.Toolkit.KryptonHeader
    Private WithEvents hdrPurchaseDate As ComponentFactory.Krypton.Toolkit.KryptonHeader
    Private WithEvents hdrContactPhone As ComponentFactory.Krypton.Toolkit.KryptonHeader
    Private WithEvents hdrContactName As ComponentFactory.Krypton.Toolkit.KryptonHeader
    Private WithEvents hdrCompanyAddress As ComponentFactory.Krypton.Toolkit.KryptonHeader
    Friend WithEvents btnLicenseID As ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup
    Private WithEvents hdrContactEmail As ComponentFactory.Krypton.Toolkit.KryptonHeader
    Private WithEvents hdrCompanyName As ComponentFactory.Krypton.Toolkit.KryptonHeader
    Private WithEvents hdrLicenseQuantity As ComponentFactory.Krypton.Toolkit.KryptonHeader
    Private WithEvents hdrLicenseType As ComponentFactory.Krypton.Toolkit.KryptonHeader
End Class
