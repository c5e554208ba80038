<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ContactsOptionCtl
    Inherits UI.EllerixMasterDialogCtl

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
        Me.components = New System.ComponentModel.Container
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim ValueListItem1 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem2 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem3 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem4 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ContactsOptionCtl))
        Me.UltraGroupBox1 = New Infragistics.Win.Misc.UltraGroupBox
        Me.UltraPictureBox2 = New Infragistics.Win.UltraWinEditors.UltraPictureBox
        Me.UltraLabel3 = New Infragistics.Win.Misc.UltraLabel
        Me.txttargetNamespace = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.UltraLabel4 = New Infragistics.Win.Misc.UltraLabel
        Me.SampleAddress = New Infragistics.Win.Misc.UltraLabel
        Me.chkAddTargetAsSecondary = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.rdoListNamingOptions = New Infragistics.Win.UltraWinEditors.UltraOptionSet
        Me.UltraLabel2 = New Infragistics.Win.Misc.UltraLabel
        Me.UltraLabel5 = New Infragistics.Win.Misc.UltraLabel
        Me.cmdDOne = New Infragistics.Win.Misc.UltraButton
        Me.CmdCancel = New Infragistics.Win.Misc.UltraButton
        Me.ConfigSettingsManager1 = New Ellerix.TORRADORConfigSettingsManager.ConfigSettingsManager(Me.components)
        CType(Me.mainGB, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mainGB.SuspendLayout()
        CType(Me.TitleGroupBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TitleGroupBox.SuspendLayout()
        CType(Me.ContentGroupBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContentGroupBox.SuspendLayout()
        CType(Me.UltraGroupBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox1.SuspendLayout()
        CType(Me.txttargetNamespace, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rdoListNamingOptions, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ConfigSettingsManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'mainGB
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.mainGB, "")
        Me.ConfigSettingsManager1.SetKey(Me.mainGB, "")
        Me.ConfigSettingsManager1.SetPropertyNames(Me.mainGB, Nothing)
        Me.mainGB.Size = New System.Drawing.Size(419, 383)
        '
        'UltraPictureBox1
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraPictureBox1, "")
        Me.UltraPictureBox1.Image = CType(resources.GetObject("UltraPictureBox1.Image"), Object)
        Me.ConfigSettingsManager1.SetKey(Me.UltraPictureBox1, "")
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraPictureBox1, Nothing)
        '
        'SubOptionsLable
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.SubOptionsLable, "")
        Me.ConfigSettingsManager1.SetKey(Me.SubOptionsLable, "")
        Me.ConfigSettingsManager1.SetPropertyNames(Me.SubOptionsLable, Nothing)
        Me.SubOptionsLable.Size = New System.Drawing.Size(359, 15)
        Me.SubOptionsLable.Text = "Specify options for created contact objects"
        '
        'MainoptionsLabel
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.MainoptionsLabel, "")
        Me.ConfigSettingsManager1.SetKey(Me.MainoptionsLabel, "")
        Me.ConfigSettingsManager1.SetPropertyNames(Me.MainoptionsLabel, Nothing)
        Me.MainoptionsLabel.Size = New System.Drawing.Size(359, 23)
        Me.MainoptionsLabel.Text = "Advanced Contact creation options"
        '
        'TitleGroupBox
        '
        Me.TitleGroupBox.ContentPadding.Bottom = 3
        Me.TitleGroupBox.ContentPadding.Left = 3
        Me.TitleGroupBox.ContentPadding.Right = 3
        Me.TitleGroupBox.ContentPadding.Top = 3
        Me.ConfigSettingsManager1.SetControlGroup(Me.TitleGroupBox, "")
        Me.ConfigSettingsManager1.SetKey(Me.TitleGroupBox, "")
        Me.ConfigSettingsManager1.SetPropertyNames(Me.TitleGroupBox, Nothing)
        Me.TitleGroupBox.Size = New System.Drawing.Size(417, 47)
        '
        'ContentGroupBox
        '
        Me.ContentGroupBox.ContentPadding.Bottom = 2
        Me.ContentGroupBox.ContentPadding.Left = 2
        Me.ContentGroupBox.ContentPadding.Right = 2
        Me.ContentGroupBox.ContentPadding.Top = 2
        Me.ConfigSettingsManager1.SetControlGroup(Me.ContentGroupBox, "")
        Me.ContentGroupBox.Controls.Add(Me.CmdCancel)
        Me.ContentGroupBox.Controls.Add(Me.cmdDOne)
        Me.ContentGroupBox.Controls.Add(Me.UltraGroupBox1)
        Me.ConfigSettingsManager1.SetKey(Me.ContentGroupBox, "")
        Me.ConfigSettingsManager1.SetPropertyNames(Me.ContentGroupBox, Nothing)
        Me.ContentGroupBox.Size = New System.Drawing.Size(417, 332)
        '
        'UltraGroupBox1
        '
        Appearance6.BackColor = System.Drawing.Color.Transparent
        Me.UltraGroupBox1.Appearance = Appearance6
        Me.UltraGroupBox1.BorderStyle = CType(1, Infragistics.Win.Misc.GroupBoxBorderStyle)
        Appearance7.BackColor = System.Drawing.Color.Transparent
        Me.UltraGroupBox1.ContentAreaAppearance = Appearance7
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraGroupBox1, "")
        Me.UltraGroupBox1.Controls.Add(Me.UltraPictureBox2)
        Me.UltraGroupBox1.Controls.Add(Me.UltraLabel3)
        Me.UltraGroupBox1.Controls.Add(Me.txttargetNamespace)
        Me.UltraGroupBox1.Controls.Add(Me.UltraLabel4)
        Me.UltraGroupBox1.Controls.Add(Me.SampleAddress)
        Me.UltraGroupBox1.Controls.Add(Me.chkAddTargetAsSecondary)
        Me.UltraGroupBox1.Controls.Add(Me.rdoListNamingOptions)
        Me.UltraGroupBox1.Controls.Add(Me.UltraLabel2)
        Me.UltraGroupBox1.Controls.Add(Me.UltraLabel5)
        Me.UltraGroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.ConfigSettingsManager1.SetKey(Me.UltraGroupBox1, "")
        Me.UltraGroupBox1.Location = New System.Drawing.Point(5, 2)
        Me.UltraGroupBox1.Name = "UltraGroupBox1"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraGroupBox1, Nothing)
        Me.UltraGroupBox1.Size = New System.Drawing.Size(407, 262)
        Me.UltraGroupBox1.TabIndex = 1
        Me.UltraGroupBox1.Text = "Namespace Options"
        '
        'UltraPictureBox2
        '
        Me.UltraPictureBox2.BorderShadowColor = System.Drawing.Color.Empty
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraPictureBox2, "")
        Me.UltraPictureBox2.Image = CType(resources.GetObject("UltraPictureBox2.Image"), Object)
        Me.ConfigSettingsManager1.SetKey(Me.UltraPictureBox2, "")
        Me.UltraPictureBox2.Location = New System.Drawing.Point(198, 96)
        Me.UltraPictureBox2.Name = "UltraPictureBox2"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraPictureBox2, Nothing)
        Me.UltraPictureBox2.ScaleImage = Infragistics.Win.ScaleImage.Never
        Me.UltraPictureBox2.Size = New System.Drawing.Size(182, 66)
        Me.UltraPictureBox2.TabIndex = 9
        '
        'UltraLabel3
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel3, "")
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel3, "")
        Me.UltraLabel3.Location = New System.Drawing.Point(17, 171)
        Me.UltraLabel3.Name = "UltraLabel3"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel3, Nothing)
        Me.UltraLabel3.Size = New System.Drawing.Size(140, 23)
        Me.UltraLabel3.TabIndex = 8
        Me.UltraLabel3.Text = "Target SMTP Namespace:"
        '
        'txttargetNamespace
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.txttargetNamespace, "ContactsOptionCtl")
        Me.ConfigSettingsManager1.SetEnabled(Me.txttargetNamespace, True)
        Me.ConfigSettingsManager1.SetKey(Me.txttargetNamespace, "")
        Me.txttargetNamespace.Location = New System.Drawing.Point(163, 168)
        Me.txttargetNamespace.Name = "txttargetNamespace"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.txttargetNamespace, New String() {"Text"})
        Me.txttargetNamespace.Size = New System.Drawing.Size(232, 21)
        Me.txttargetNamespace.TabIndex = 7
        '
        'UltraLabel4
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel4, "")
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel4, "")
        Me.UltraLabel4.Location = New System.Drawing.Point(14, 210)
        Me.UltraLabel4.Name = "UltraLabel4"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel4, Nothing)
        Me.UltraLabel4.Size = New System.Drawing.Size(51, 23)
        Me.UltraLabel4.TabIndex = 6
        Me.UltraLabel4.Text = "Sample:"
        '
        'SampleAddress
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.SampleAddress, "")
        Me.ConfigSettingsManager1.SetKey(Me.SampleAddress, "")
        Me.SampleAddress.Location = New System.Drawing.Point(68, 210)
        Me.SampleAddress.Name = "SampleAddress"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.SampleAddress, Nothing)
        Me.SampleAddress.Size = New System.Drawing.Size(328, 35)
        Me.SampleAddress.TabIndex = 5
        '
        'chkAddTargetAsSecondary
        '
        Me.chkAddTargetAsSecondary.Checked = True
        Me.chkAddTargetAsSecondary.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkAddTargetAsSecondary, "ContactsOptionCtl")
        Me.ConfigSettingsManager1.SetEnabled(Me.chkAddTargetAsSecondary, True)
        Me.ConfigSettingsManager1.SetKey(Me.chkAddTargetAsSecondary, "")
        Me.chkAddTargetAsSecondary.Location = New System.Drawing.Point(198, 73)
        Me.chkAddTargetAsSecondary.Name = "chkAddTargetAsSecondary"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkAddTargetAsSecondary, New String() {"checked"})
        Me.chkAddTargetAsSecondary.Size = New System.Drawing.Size(197, 31)
        Me.chkAddTargetAsSecondary.TabIndex = 4
        Me.chkAddTargetAsSecondary.Text = "Add target address as secondary email address to target object, if not already pr" & _
            "esent"
        Me.chkAddTargetAsSecondary.Visible = False
        '
        'rdoListNamingOptions
        '
        Me.rdoListNamingOptions.BorderStyle = CType(1, Infragistics.Win.UIElementBorderStyle)
        Me.rdoListNamingOptions.CheckedIndex = 3
        Me.ConfigSettingsManager1.SetControlGroup(Me.rdoListNamingOptions, "ContactsOptionCtl")
        Me.ConfigSettingsManager1.SetEnabled(Me.rdoListNamingOptions, True)
        ValueListItem1.DataValue = CType(1.0!, Single)
        ValueListItem1.DisplayText = "Same as source object"
        ValueListItem2.DataValue = CType(2.0!, Single)
        ValueListItem2.DisplayText = "Use source alias"
        ValueListItem3.DataValue = CType(3.0!, Single)
        ValueListItem3.DisplayText = "Use target SamAccountName"
        ValueListItem4.DataValue = CType(4.0!, Single)
        ValueListItem4.DisplayText = "Generate new GUID"
        Me.rdoListNamingOptions.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem1, ValueListItem2, ValueListItem3, ValueListItem4})
        Me.ConfigSettingsManager1.SetKey(Me.rdoListNamingOptions, "")
        Me.rdoListNamingOptions.Location = New System.Drawing.Point(13, 105)
        Me.rdoListNamingOptions.Name = "rdoListNamingOptions"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.rdoListNamingOptions, New String() {"checkedIndex"})
        Me.rdoListNamingOptions.Size = New System.Drawing.Size(240, 65)
        Me.rdoListNamingOptions.TabIndex = 3
        Me.rdoListNamingOptions.Text = "Generate new GUID"
        Me.rdoListNamingOptions.Visible = False
        '
        'UltraLabel2
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel2, "")
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel2, "")
        Me.UltraLabel2.Location = New System.Drawing.Point(5, 24)
        Me.UltraLabel2.Name = "UltraLabel2"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel2, Nothing)
        Me.UltraLabel2.Size = New System.Drawing.Size(390, 58)
        Me.UltraLabel2.TabIndex = 1
        Me.UltraLabel2.Text = resources.GetString("UltraLabel2.Text")
        '
        'UltraLabel5
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel5, "")
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel5, "")
        Me.UltraLabel5.Location = New System.Drawing.Point(16, 86)
        Me.UltraLabel5.Name = "UltraLabel5"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel5, Nothing)
        Me.UltraLabel5.Size = New System.Drawing.Size(100, 23)
        Me.UltraLabel5.TabIndex = 10
        Me.UltraLabel5.Text = "User Part:"
        Me.UltraLabel5.Visible = False
        '
        'cmdDOne
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.cmdDOne, "")
        Me.ConfigSettingsManager1.SetKey(Me.cmdDOne, "")
        Me.cmdDOne.Location = New System.Drawing.Point(326, 296)
        Me.cmdDOne.Name = "cmdDOne"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.cmdDOne, Nothing)
        Me.cmdDOne.Size = New System.Drawing.Size(75, 23)
        Me.cmdDOne.TabIndex = 2
        Me.cmdDOne.Text = "&Done"
        '
        'CmdCancel
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.CmdCancel, "")
        Me.ConfigSettingsManager1.SetKey(Me.CmdCancel, "")
        Me.CmdCancel.Location = New System.Drawing.Point(245, 296)
        Me.CmdCancel.Name = "CmdCancel"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.CmdCancel, Nothing)
        Me.CmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.CmdCancel.TabIndex = 3
        Me.CmdCancel.Text = "&Cancel"
        '
        'ConfigSettingsManager1
        '
        Me.ConfigSettingsManager1.CompanyName = "Ellerix"
        Me.ConfigSettingsManager1.ConfigFile = Nothing
        Me.ConfigSettingsManager1.ConfigFileInfo = Nothing
        Me.ConfigSettingsManager1.EncryptConfig = False
        Me.ConfigSettingsManager1.EncryptionKey = Nothing
        Me.ConfigSettingsManager1.OtherValues = Nothing
        Me.ConfigSettingsManager1.ProductName = "Mailbox Migration Manager"
        Me.ConfigSettingsManager1.ProductVersion = CType(resources.GetObject("ConfigSettingsManager1.ProductVersion"), System.Version)
        Me.ConfigSettingsManager1.RootControl = Me
        Me.ConfigSettingsManager1.SubVersionString = "01222007"
        '
        'ContactsOptionCtl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ConfigSettingsManager1.SetControlGroup(Me, "")
        Me.ConfigSettingsManager1.SetKey(Me, "")
        Me.Name = "ContactsOptionCtl"
        Me.ConfigSettingsManager1.SetPropertyNames(Me, Nothing)
        Me.Size = New System.Drawing.Size(419, 383)
        CType(Me.mainGB, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mainGB.ResumeLayout(False)
        CType(Me.TitleGroupBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TitleGroupBox.ResumeLayout(False)
        CType(Me.ContentGroupBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContentGroupBox.ResumeLayout(False)
        CType(Me.UltraGroupBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraGroupBox1.ResumeLayout(False)
        Me.UltraGroupBox1.PerformLayout()
        CType(Me.txttargetNamespace, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rdoListNamingOptions, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ConfigSettingsManager1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents UltraGroupBox1 As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents UltraLabel2 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents rdoListNamingOptions As Infragistics.Win.UltraWinEditors.UltraOptionSet
    Friend WithEvents UltraLabel4 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents SampleAddress As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents chkAddTargetAsSecondary As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents UltraLabel3 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents txttargetNamespace As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents cmdDOne As Infragistics.Win.Misc.UltraButton
    Friend WithEvents CmdCancel As Infragistics.Win.Misc.UltraButton
    Friend WithEvents UltraPictureBox2 As Infragistics.Win.UltraWinEditors.UltraPictureBox
    Friend WithEvents UltraLabel5 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents ConfigSettingsManager1 As Ellerix.TORRADORConfigSettingsManager.ConfigSettingsManager
End Class
