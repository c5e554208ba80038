Partial Class FormMigration
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart9()
        Dim Appearance32 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance42 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance51 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraToolTipInfo20 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Apply O365 Service Account changes", Infragistics.Win.ToolTipImage.[Default], Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance43 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance44 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance45 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance37 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance46 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance56 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance65 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance57 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance38 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance39 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance40 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance66 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance67 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraToolTipInfo22 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Browse for logs path", Infragistics.Win.ToolTipImage.[Default], Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance78 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance79 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance80 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance81 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMigration))
        '
        'KryptonLabel6
        '
        Me.KryptonLabel6.StateCommon.ShortText.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonLabel6.StateCommon.ShortText.Trim = ComponentFactory.Krypton.Toolkit.PaletteTextTrim.EllipsisWord
        Me.KryptonLabel6.TabIndex = 4
        Me.KryptonLabel6.Values.Text = "Source Environment"
        '
        'btnScriptingSourceAccessLevel
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.btnScriptingSourceAccessLevel, "")
        Me.ConfigSettingsManager1.SetKey(Me.btnScriptingSourceAccessLevel, "")
        Me.btnScriptingSourceAccessLevel.Location = New System.Drawing.Point(207, 296)
        Me.btnScriptingSourceAccessLevel.Name = "btnScriptingSourceAccessLevel"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.btnScriptingSourceAccessLevel, Nothing)
        Me.btnScriptingSourceAccessLevel.Size = New System.Drawing.Size(118, 25)
        Me.btnScriptingSourceAccessLevel.TabIndex = 2
        Me.btnScriptingSourceAccessLevel.Values.Text = "Set Access Level"
        '
        'btnScriptingTargetAccessLevel
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.btnScriptingTargetAccessLevel, "")
        Me.ConfigSettingsManager1.SetKey(Me.btnScriptingTargetAccessLevel, "")
        Me.btnScriptingTargetAccessLevel.Location = New System.Drawing.Point(331, 296)
        Me.btnScriptingTargetAccessLevel.Name = "btnScriptingTargetAccessLevel"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.btnScriptingTargetAccessLevel, Nothing)
        Me.btnScriptingTargetAccessLevel.Size = New System.Drawing.Size(120, 25)
        Me.btnScriptingTargetAccessLevel.TabIndex = 2
        Me.btnScriptingTargetAccessLevel.Values.Text = "Set Access Level"
        '
        'btnClearEventPackage
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.btnClearEventPackage, "")
        Me.btnClearEventPackage.Enabled = False
        Me.ConfigSettingsManager1.SetKey(Me.btnClearEventPackage, "")
        Me.btnClearEventPackage.Location = New System.Drawing.Point(552, 171)
        Me.btnClearEventPackage.Name = "btnClearEventPackage"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.btnClearEventPackage, Nothing)
        Me.btnClearEventPackage.Size = New System.Drawing.Size(102, 25)
        Me.btnClearEventPackage.TabIndex = 2
        Me.btnClearEventPackage.Values.Text = "Clear All Events"
        '
        'btnSaveEventPackage
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.btnSaveEventPackage, "")
        Me.btnSaveEventPackage.Enabled = False
        Me.ConfigSettingsManager1.SetKey(Me.btnSaveEventPackage, "")
        Me.btnSaveEventPackage.Location = New System.Drawing.Point(425, 171)
        Me.btnSaveEventPackage.Name = "btnSaveEventPackage"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.btnSaveEventPackage, Nothing)
        Me.btnSaveEventPackage.Size = New System.Drawing.Size(121, 25)
        Me.btnSaveEventPackage.TabIndex = 2
        Me.btnSaveEventPackage.Values.Text = "Save Event Package"
        '
        'btnLoadEventPackage
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.btnLoadEventPackage, "")
        Me.btnLoadEventPackage.Enabled = False
        Me.ConfigSettingsManager1.SetKey(Me.btnLoadEventPackage, "")
        Me.btnLoadEventPackage.Location = New System.Drawing.Point(296, 171)
        Me.btnLoadEventPackage.Name = "btnLoadEventPackage"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.btnLoadEventPackage, Nothing)
        Me.btnLoadEventPackage.Size = New System.Drawing.Size(123, 25)
        Me.btnLoadEventPackage.TabIndex = 2
        Me.btnLoadEventPackage.Values.Text = "Load Event Package"
        '
        'KryptonWrapLabel2
        '
        Me.KryptonWrapLabel2.AutoSize = False
        Me.ConfigSettingsManager1.SetControlGroup(Me.KryptonWrapLabel2, "")
        Me.KryptonWrapLabel2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.ConfigSettingsManager1.SetKey(Me.KryptonWrapLabel2, "")
        Me.KryptonWrapLabel2.Location = New System.Drawing.Point(18, 200)
        Me.KryptonWrapLabel2.Name = "KryptonWrapLabel2"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.KryptonWrapLabel2, Nothing)
        Me.KryptonWrapLabel2.Size = New System.Drawing.Size(661, 51)
        Me.KryptonWrapLabel2.StateCommon.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel2.Text = resources.GetString("KryptonWrapLabel2.Text")
        '
        'UltraTabPageControl1
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraTabPageControl1, "")
        Me.UltraTabPageControl1.Controls.Add(Me.lblCreatingSAs2)
        Me.UltraTabPageControl1.Controls.Add(Me.lblO365TotalServiceAccounts)
        Me.UltraTabPageControl1.Controls.Add(Me.lblCreatingSAs)
        Me.UltraTabPageControl1.Controls.Add(Me.cmdApplyOffice365SAChanges)
        Me.UltraTabPageControl1.Controls.Add(Me.lbltotalInstalledProcessors)
        Me.UltraTabPageControl1.Controls.Add(Me.UltraLabel39)
        Me.UltraTabPageControl1.Controls.Add(Me.lblPerformance)
        Me.UltraTabPageControl1.Controls.Add(Me.TotalMigrationProcesses)
        Me.UltraTabPageControl1.Controls.Add(Me.UltraLabel21)
        Me.UltraTabPageControl1.Controls.Add(Me.ChkUseFileBackingforDupeTables)
        Me.UltraTabPageControl1.Controls.Add(Me.UltraLabel20)
        Me.ConfigSettingsManager1.SetKey(Me.UltraTabPageControl1, "")
        Me.UltraTabPageControl1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraTabPageControl1, Nothing)
        Me.UltraTabPageControl1.Size = New System.Drawing.Size(689, 367)
        '
        'lblCreatingSAs2
        '
        Appearance32.FontData.Name = "Segoe UI"
        Appearance32.ForeColor = System.Drawing.Color.FromArgb(CType(CType(8, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.lblCreatingSAs2.Appearance = Appearance32
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblCreatingSAs2, "")
        Me.ConfigSettingsManager1.SetKey(Me.lblCreatingSAs2, "")
        Me.lblCreatingSAs2.Location = New System.Drawing.Point(39, 227)
        Me.lblCreatingSAs2.Name = "lblCreatingSAs2"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblCreatingSAs2, Nothing)
        Me.lblCreatingSAs2.Size = New System.Drawing.Size(637, 20)
        Me.lblCreatingSAs2.TabIndex = 10
        Me.lblCreatingSAs2.Text = "Please wait...."
        Me.lblCreatingSAs2.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        Me.lblCreatingSAs2.Visible = False
        '
        'lblO365TotalServiceAccounts
        '
        Appearance42.FontData.Name = "Segoe UI"
        Me.lblO365TotalServiceAccounts.Appearance = Appearance42
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblO365TotalServiceAccounts, "")
        Me.ConfigSettingsManager1.SetKey(Me.lblO365TotalServiceAccounts, "")
        Me.lblO365TotalServiceAccounts.Location = New System.Drawing.Point(233, 96)
        Me.lblO365TotalServiceAccounts.Name = "lblO365TotalServiceAccounts"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblO365TotalServiceAccounts, Nothing)
        Me.lblO365TotalServiceAccounts.Size = New System.Drawing.Size(317, 24)
        Me.lblO365TotalServiceAccounts.TabIndex = 6
        Me.lblO365TotalServiceAccounts.Tag = "Total Office 365 service accounts provisioned: {0}"
        Me.lblO365TotalServiceAccounts.Text = "Total Office 365 service accounts provisioned: {0}"
        Me.lblO365TotalServiceAccounts.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        Me.lblO365TotalServiceAccounts.Visible = False
        '
        'lblCreatingSAs
        '
        Appearance51.FontData.Name = "Segoe UI"
        Appearance51.ForeColor = System.Drawing.Color.FromArgb(CType(CType(8, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Appearance51.Image = My.Resources.Resources.expandallicon
        Me.lblCreatingSAs.Appearance = Appearance51
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblCreatingSAs, "")
        Me.lblCreatingSAs.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.lblCreatingSAs, "")
        Me.lblCreatingSAs.Location = New System.Drawing.Point(15, 200)
        Me.lblCreatingSAs.Name = "lblCreatingSAs"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblCreatingSAs, Nothing)
        Me.lblCreatingSAs.Size = New System.Drawing.Size(661, 26)
        Me.lblCreatingSAs.TabIndex = 8
        Me.lblCreatingSAs.Text = "Please wait, applying service account changes. (This may take a while)"
        Me.lblCreatingSAs.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        Me.lblCreatingSAs.Visible = False
        '
        'cmdApplyOffice365SAChanges
        '
        Appearance1.AlphaLevel = CType(56, Short)
        Appearance1.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance1.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance1.FontData.BoldAsString = "False"
        Appearance1.FontData.Name = "Segoe UI"
        Appearance1.FontData.UnderlineAsString = "True"
        Appearance1.ForeColor = System.Drawing.Color.Black
        Appearance1.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        Appearance1.Image = My.Resources.Resources.expandallicon
        Appearance1.ImageAlpha = Infragistics.Win.Alpha.Opaque
        Appearance1.ImageHAlign = Infragistics.Win.HAlign.Right
        Appearance1.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance1.TextHAlignAsString = "Center"
        Me.cmdApplyOffice365SAChanges.Appearance = Appearance1
        Me.cmdApplyOffice365SAChanges.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Flat
        Me.ConfigSettingsManager1.SetControlGroup(Me.cmdApplyOffice365SAChanges, "")
        Me.cmdApplyOffice365SAChanges.Enabled = False
        Appearance2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Appearance2.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.cmdApplyOffice365SAChanges.HotTrackAppearance = Appearance2
        Me.ConfigSettingsManager1.SetKey(Me.cmdApplyOffice365SAChanges, "")
        Me.cmdApplyOffice365SAChanges.Location = New System.Drawing.Point(329, 67)
        Me.cmdApplyOffice365SAChanges.Name = "cmdApplyOffice365SAChanges"
        Appearance3.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance3.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Appearance3.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.cmdApplyOffice365SAChanges.PressedAppearance = Appearance3
        Me.ConfigSettingsManager1.SetPropertyNames(Me.cmdApplyOffice365SAChanges, Nothing)
        Me.cmdApplyOffice365SAChanges.ShowFocusRect = False
        Me.cmdApplyOffice365SAChanges.ShowOutline = False
        Me.cmdApplyOffice365SAChanges.Size = New System.Drawing.Size(68, 24)
        Me.cmdApplyOffice365SAChanges.TabIndex = 3
        Me.cmdApplyOffice365SAChanges.Text = "&Apply "
        UltraToolTipInfo20.ToolTipText = "Apply O365 Service Account changes"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.cmdApplyOffice365SAChanges, UltraToolTipInfo20)
        Me.cmdApplyOffice365SAChanges.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.cmdApplyOffice365SAChanges.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.cmdApplyOffice365SAChanges.Visible = False
        '
        'lbltotalInstalledProcessors
        '
        Appearance43.FontData.Name = "Segoe UI"
        Me.lbltotalInstalledProcessors.Appearance = Appearance43
        Me.ConfigSettingsManager1.SetControlGroup(Me.lbltotalInstalledProcessors, "")
        Me.ConfigSettingsManager1.SetKey(Me.lbltotalInstalledProcessors, "")
        Me.lbltotalInstalledProcessors.Location = New System.Drawing.Point(13, 96)
        Me.lbltotalInstalledProcessors.Name = "lbltotalInstalledProcessors"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lbltotalInstalledProcessors, Nothing)
        Me.lbltotalInstalledProcessors.Size = New System.Drawing.Size(195, 24)
        Me.lbltotalInstalledProcessors.TabIndex = 5
        Me.lbltotalInstalledProcessors.Tag = "Total installed processors: {0}"
        Me.lbltotalInstalledProcessors.Text = "Total installed processors: {0}"
        Me.lbltotalInstalledProcessors.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        '
        'UltraLabel39
        '
        Appearance44.FontData.Name = "Segoe UI"
        Me.UltraLabel39.Appearance = Appearance44
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel39, "")
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel39, "")
        Me.UltraLabel39.Location = New System.Drawing.Point(13, 73)
        Me.UltraLabel39.Name = "UltraLabel39"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel39, Nothing)
        Me.UltraLabel39.Size = New System.Drawing.Size(217, 24)
        Me.UltraLabel39.TabIndex = 4
        Me.UltraLabel39.Text = "Limit mailbox concurrency maximum to:"
        Me.UltraLabel39.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        '
        'lblPerformance
        '
        Appearance45.FontData.Name = "Segoe UI"
        Me.lblPerformance.Appearance = Appearance45
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblPerformance, "")
        Me.ConfigSettingsManager1.SetKey(Me.lblPerformance, "")
        Me.lblPerformance.Location = New System.Drawing.Point(13, 118)
        Me.lblPerformance.Name = "lblPerformance"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblPerformance, Nothing)
        Me.lblPerformance.Size = New System.Drawing.Size(673, 69)
        Me.lblPerformance.TabIndex = 7
        Me.lblPerformance.Text = resources.GetString("lblPerformance.Text")
        Me.lblPerformance.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        '
        'TotalMigrationProcesses
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.TotalMigrationProcesses, "")
        Me.ConfigSettingsManager1.SetKey(Me.TotalMigrationProcesses, "")
        Me.TotalMigrationProcesses.Location = New System.Drawing.Point(236, 69)
        Me.TotalMigrationProcesses.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.TotalMigrationProcesses.Name = "TotalMigrationProcesses"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.TotalMigrationProcesses, Nothing)
        Me.TotalMigrationProcesses.Size = New System.Drawing.Size(86, 20)
        Me.TotalMigrationProcesses.TabIndex = 2
        Me.TotalMigrationProcesses.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'UltraLabel21
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel21, "")
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel21, "")
        Me.UltraLabel21.Location = New System.Drawing.Point(13, 273)
        Me.UltraLabel21.Name = "UltraLabel21"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel21, Nothing)
        Me.UltraLabel21.Size = New System.Drawing.Size(640, 86)
        Me.UltraLabel21.TabIndex = 9
        Me.UltraLabel21.Text = resources.GetString("UltraLabel21.Text")
        Me.UltraLabel21.Visible = False
        '
        'ChkUseFileBackingforDupeTables
        '
        Appearance37.FontData.BoldAsString = "False"
        Me.ChkUseFileBackingforDupeTables.Appearance = Appearance37
        Me.ChkUseFileBackingforDupeTables.Checked = True
        Me.ChkUseFileBackingforDupeTables.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ConfigSettingsManager1.SetControlGroup(Me.ChkUseFileBackingforDupeTables, "")
        Me.ConfigSettingsManager1.SetKey(Me.ChkUseFileBackingforDupeTables, "")
        Me.ChkUseFileBackingforDupeTables.Location = New System.Drawing.Point(13, 39)
        Me.ChkUseFileBackingforDupeTables.Name = "ChkUseFileBackingforDupeTables"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.ChkUseFileBackingforDupeTables, Nothing)
        Me.ChkUseFileBackingforDupeTables.Size = New System.Drawing.Size(368, 20)
        Me.ChkUseFileBackingforDupeTables.TabIndex = 1
        Me.ChkUseFileBackingforDupeTables.Text = "Use redundant file system backing for duplicate tables"
        Me.ChkUseFileBackingforDupeTables.Visible = False
        '
        'UltraLabel20
        '
        Appearance46.FontData.Name = "Segoe UI"
        Me.UltraLabel20.Appearance = Appearance46
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel20, "")
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel20, "")
        Me.UltraLabel20.Location = New System.Drawing.Point(9, 10)
        Me.UltraLabel20.Name = "UltraLabel20"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel20, Nothing)
        Me.UltraLabel20.Size = New System.Drawing.Size(677, 32)
        Me.UltraLabel20.TabIndex = 0
        Me.UltraLabel20.Text = "You can use the following settings below to adjust the migration performance on t" & _
            "his migration server instance. "
        Me.UltraLabel20.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        '
        'UltraTabPageControl2
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraTabPageControl2, "")
        Me.UltraTabPageControl2.Controls.Add(Me.UltraLabel51)
        Me.UltraTabPageControl2.Controls.Add(Me.gbDryRun)
        Me.UltraTabPageControl2.Controls.Add(Me.UltraLabel40)
        Me.ConfigSettingsManager1.SetKey(Me.UltraTabPageControl2, "")
        Me.UltraTabPageControl2.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl2.Name = "UltraTabPageControl2"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraTabPageControl2, Nothing)
        Me.UltraTabPageControl2.Size = New System.Drawing.Size(689, 367)
        '
        'UltraLabel51
        '
        Appearance56.FontData.Name = "Segoe UI"
        Me.UltraLabel51.Appearance = Appearance56
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel51, "")
        Me.UltraLabel51.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel51, "")
        Me.UltraLabel51.Location = New System.Drawing.Point(11, 10)
        Me.UltraLabel51.Name = "UltraLabel51"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel51, Nothing)
        Me.UltraLabel51.Size = New System.Drawing.Size(209, 25)
        Me.UltraLabel51.TabIndex = 0
        Me.UltraLabel51.Text = "Dry Run Options"
        Me.UltraLabel51.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        '
        'gbDryRun
        '
        Appearance65.FontData.Name = "Segoe UI"
        Me.gbDryRun.Appearance = Appearance65
        Me.ConfigSettingsManager1.SetControlGroup(Me.gbDryRun, "")
        Me.gbDryRun.Controls.Add(Me.ChkDryRun_ExcludeEmailPols)
        Me.gbDryRun.Controls.Add(Me.ChkDryRun_UniqueEmails)
        Me.gbDryRun.Controls.Add(Me.chkDryRun_HidefromAB)
        Me.ConfigSettingsManager1.SetKey(Me.gbDryRun, "")
        Me.gbDryRun.Location = New System.Drawing.Point(12, 65)
        Me.gbDryRun.Name = "gbDryRun"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.gbDryRun, Nothing)
        Me.gbDryRun.Size = New System.Drawing.Size(665, 172)
        Me.gbDryRun.TabIndex = 2
        Me.gbDryRun.Text = "Dry Run Options"
        Me.gbDryRun.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        '
        'ChkDryRun_ExcludeEmailPols
        '
        Appearance57.FontData.Name = "Segoe UI"
        Me.ChkDryRun_ExcludeEmailPols.Appearance = Appearance57
        Me.ConfigSettingsManager1.SetControlGroup(Me.ChkDryRun_ExcludeEmailPols, "")
        Me.ConfigSettingsManager1.SetKey(Me.ChkDryRun_ExcludeEmailPols, "")
        Me.ChkDryRun_ExcludeEmailPols.Location = New System.Drawing.Point(20, 87)
        Me.ChkDryRun_ExcludeEmailPols.Name = "ChkDryRun_ExcludeEmailPols"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.ChkDryRun_ExcludeEmailPols, Nothing)
        Me.ChkDryRun_ExcludeEmailPols.Size = New System.Drawing.Size(320, 20)
        Me.ChkDryRun_ExcludeEmailPols.TabIndex = 2
        Me.ChkDryRun_ExcludeEmailPols.Text = "Exclude Dry Run objects from email policies"
        Me.ChkDryRun_ExcludeEmailPols.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        Me.ChkDryRun_ExcludeEmailPols.UseOsThemes = Infragistics.Win.DefaultableBoolean.[True]
        '
        'ChkDryRun_UniqueEmails
        '
        Appearance38.FontData.Name = "Segoe UI"
        Me.ChkDryRun_UniqueEmails.Appearance = Appearance38
        Me.ConfigSettingsManager1.SetControlGroup(Me.ChkDryRun_UniqueEmails, "")
        Me.ConfigSettingsManager1.SetKey(Me.ChkDryRun_UniqueEmails, "")
        Me.ChkDryRun_UniqueEmails.Location = New System.Drawing.Point(20, 61)
        Me.ChkDryRun_UniqueEmails.Name = "ChkDryRun_UniqueEmails"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.ChkDryRun_UniqueEmails, Nothing)
        Me.ChkDryRun_UniqueEmails.Size = New System.Drawing.Size(392, 21)
        Me.ChkDryRun_UniqueEmails.TabIndex = 1
        Me.ChkDryRun_UniqueEmails.Text = "Unique out all Dry Run proxy addresses (email addresses)."
        Me.ChkDryRun_UniqueEmails.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        '
        'chkDryRun_HidefromAB
        '
        Appearance39.FontData.Name = "Segoe UI"
        Me.chkDryRun_HidefromAB.Appearance = Appearance39
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkDryRun_HidefromAB, "")
        Me.ConfigSettingsManager1.SetKey(Me.chkDryRun_HidefromAB, "")
        Me.chkDryRun_HidefromAB.Location = New System.Drawing.Point(20, 36)
        Me.chkDryRun_HidefromAB.Name = "chkDryRun_HidefromAB"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkDryRun_HidefromAB, Nothing)
        Me.chkDryRun_HidefromAB.Size = New System.Drawing.Size(430, 18)
        Me.chkDryRun_HidefromAB.TabIndex = 0
        Me.chkDryRun_HidefromAB.Text = "Hide Dry Run objects from the Global Address List"
        Me.chkDryRun_HidefromAB.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        '
        'UltraLabel40
        '
        Appearance40.FontData.Name = "Segoe UI"
        Me.UltraLabel40.Appearance = Appearance40
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel40, "")
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel40, "")
        Me.UltraLabel40.Location = New System.Drawing.Point(16, 35)
        Me.UltraLabel40.Name = "UltraLabel40"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel40, Nothing)
        Me.UltraLabel40.Size = New System.Drawing.Size(468, 22)
        Me.UltraLabel40.TabIndex = 1
        Me.UltraLabel40.Text = "Use the settings below to control the Dry Run Options. "
        Me.UltraLabel40.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        '
        'tabPageSharePoint
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.tabPageSharePoint, "")
        Me.tabPageSharePoint.Controls.Add(Me.UltraGroupBox5)
        Me.tabPageSharePoint.Controls.Add(Me.cmdSharepoint)
        Me.tabPageSharePoint.Controls.Add(Me.UltraLabel42)
        Me.tabPageSharePoint.Controls.Add(Me.UltraLabel41)
        Me.tabPageSharePoint.Controls.Add(Me.UltraPictureBox15)
        Me.ConfigSettingsManager1.SetKey(Me.tabPageSharePoint, "")
        Me.tabPageSharePoint.Location = New System.Drawing.Point(-10000, -10000)
        Me.tabPageSharePoint.Name = "UltraTabPageControl3"
        Me.tabPageSharePoint.Padding = New System.Windows.Forms.Padding(3)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.tabPageSharePoint, Nothing)
        Me.tabPageSharePoint.Size = New System.Drawing.Size(689, 367)
        '
        'UltraGroupBox5
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraGroupBox5, "")
        Me.UltraGroupBox5.Controls.Add(Me.cmdTestSharepoint)
        Me.UltraGroupBox5.Controls.Add(Me.lblSPServerName)
        Me.UltraGroupBox5.Controls.Add(Me.UltraLabel43)
        Me.UltraGroupBox5.Controls.Add(Me.UltraLabel44)
        Me.UltraGroupBox5.Controls.Add(Me.lblSPIntegration)
        Me.UltraGroupBox5.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ConfigSettingsManager1.SetKey(Me.UltraGroupBox5, "")
        Me.UltraGroupBox5.Location = New System.Drawing.Point(3, 279)
        Me.UltraGroupBox5.Name = "UltraGroupBox5"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraGroupBox5, Nothing)
        Me.UltraGroupBox5.Size = New System.Drawing.Size(683, 85)
        Me.UltraGroupBox5.TabIndex = 4
        Me.UltraGroupBox5.Text = " Integration Status"
        '
        'cmdTestSharepoint
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.cmdTestSharepoint, "")
        Me.cmdTestSharepoint.Enabled = False
        Me.ConfigSettingsManager1.SetKey(Me.cmdTestSharepoint, "")
        Me.cmdTestSharepoint.Location = New System.Drawing.Point(602, 17)
        Me.cmdTestSharepoint.Name = "cmdTestSharepoint"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.cmdTestSharepoint, Nothing)
        Me.cmdTestSharepoint.Size = New System.Drawing.Size(75, 22)
        Me.cmdTestSharepoint.TabIndex = 0
        Me.cmdTestSharepoint.Text = "&Test"
        '
        'lblSPServerName
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblSPServerName, "")
        Me.ConfigSettingsManager1.SetKey(Me.lblSPServerName, "")
        Me.lblSPServerName.Location = New System.Drawing.Point(117, 46)
        Me.lblSPServerName.Name = "lblSPServerName"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblSPServerName, Nothing)
        Me.lblSPServerName.Size = New System.Drawing.Size(420, 22)
        Me.lblSPServerName.TabIndex = 4
        '
        'UltraLabel43
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel43, "")
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel43, "")
        Me.UltraLabel43.Location = New System.Drawing.Point(7, 23)
        Me.UltraLabel43.Name = "UltraLabel43"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel43, Nothing)
        Me.UltraLabel43.Size = New System.Drawing.Size(73, 24)
        Me.UltraLabel43.TabIndex = 1
        Me.UltraLabel43.Text = " Integration:"
        '
        'UltraLabel44
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel44, "")
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel44, "")
        Me.UltraLabel44.Location = New System.Drawing.Point(10, 46)
        Me.UltraLabel44.Name = "UltraLabel44"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel44, Nothing)
        Me.UltraLabel44.Size = New System.Drawing.Size(100, 22)
        Me.UltraLabel44.TabIndex = 3
        Me.UltraLabel44.Text = "SharePoint Server:"
        '
        'lblSPIntegration
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblSPIntegration, "")
        Me.ConfigSettingsManager1.SetKey(Me.lblSPIntegration, "")
        Me.lblSPIntegration.Location = New System.Drawing.Point(117, 23)
        Me.lblSPIntegration.Name = "lblSPIntegration"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblSPIntegration, Nothing)
        Me.lblSPIntegration.Size = New System.Drawing.Size(100, 24)
        Me.lblSPIntegration.TabIndex = 2
        Me.lblSPIntegration.Text = "Disabled"
        '
        'cmdSharepoint
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.cmdSharepoint, "")
        Me.ConfigSettingsManager1.SetKey(Me.cmdSharepoint, "")
        Me.cmdSharepoint.Location = New System.Drawing.Point(294, 162)
        Me.cmdSharepoint.Name = "cmdSharepoint"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.cmdSharepoint, Nothing)
        Me.cmdSharepoint.Size = New System.Drawing.Size(100, 36)
        Me.cmdSharepoint.TabIndex = 3
        Me.cmdSharepoint.Text = "&Configure"
        '
        'UltraLabel42
        '
        Appearance66.FontData.Name = "Segoe UI"
        Me.UltraLabel42.Appearance = Appearance66
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel42, "")
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel42, "")
        Me.UltraLabel42.Location = New System.Drawing.Point(12, 45)
        Me.UltraLabel42.Name = "UltraLabel42"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel42, Nothing)
        Me.UltraLabel42.Size = New System.Drawing.Size(671, 73)
        Me.UltraLabel42.TabIndex = 2
        Me.UltraLabel42.Text = resources.GetString("UltraLabel42.Text")
        Me.UltraLabel42.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        '
        'UltraLabel41
        '
        Appearance67.FontData.Name = "Segoe UI"
        Me.UltraLabel41.Appearance = Appearance67
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel41, "")
        Me.UltraLabel41.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel41, "")
        Me.UltraLabel41.Location = New System.Drawing.Point(12, 23)
        Me.UltraLabel41.Name = "UltraLabel41"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel41, Nothing)
        Me.UltraLabel41.Size = New System.Drawing.Size(209, 24)
        Me.UltraLabel41.TabIndex = 1
        Me.UltraLabel41.Text = "Microsoft SharePoint Integration"
        Me.UltraLabel41.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        '
        'UltraPictureBox15
        '
        Me.UltraPictureBox15.AutoSize = True
        Me.UltraPictureBox15.BorderShadowColor = System.Drawing.Color.Empty
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraPictureBox15, "")
        Me.UltraPictureBox15.Image = CType(resources.GetObject("UltraPictureBox15.Image"), Object)
        Me.ConfigSettingsManager1.SetKey(Me.UltraPictureBox15, "")
        Me.UltraPictureBox15.Location = New System.Drawing.Point(651, 7)
        Me.UltraPictureBox15.Name = "UltraPictureBox15"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraPictureBox15, Nothing)
        Me.UltraPictureBox15.Size = New System.Drawing.Size(32, 32)
        Me.UltraPictureBox15.TabIndex = 0
        '
        'UltraTabPageControl4
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraTabPageControl4, "")
        Me.UltraTabPageControl4.Controls.Add(Me.cmdBrowseForConsolidatedLogsPath)
        Me.UltraTabPageControl4.Controls.Add(Me.txtConsolidatedLogsPath)
        Me.UltraTabPageControl4.Controls.Add(Me.Label1)
        Me.UltraTabPageControl4.Controls.Add(Me.chkConsolidateLogs)
        Me.UltraTabPageControl4.Controls.Add(Me.UltraLabel48)
        Me.UltraTabPageControl4.Controls.Add(Me.UltraLabel45)
        Me.ConfigSettingsManager1.SetKey(Me.UltraTabPageControl4, "")
        Me.UltraTabPageControl4.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl4.Name = "UltraTabPageControl4"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraTabPageControl4, Nothing)
        Me.UltraTabPageControl4.Size = New System.Drawing.Size(689, 367)
        '
        'cmdBrowseForConsolidatedLogsPath
        '
        Me.cmdBrowseForConsolidatedLogsPath.AutoSize = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.cmdBrowseForConsolidatedLogsPath, "")
        Me.cmdBrowseForConsolidatedLogsPath.Enabled = False
        Me.ConfigSettingsManager1.SetKey(Me.cmdBrowseForConsolidatedLogsPath, "")
        Me.cmdBrowseForConsolidatedLogsPath.Location = New System.Drawing.Point(514, 107)
        Me.cmdBrowseForConsolidatedLogsPath.Name = "cmdBrowseForConsolidatedLogsPath"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.cmdBrowseForConsolidatedLogsPath, Nothing)
        Me.cmdBrowseForConsolidatedLogsPath.Size = New System.Drawing.Size(33, 27)
        Me.cmdBrowseForConsolidatedLogsPath.TabIndex = 5
        Me.cmdBrowseForConsolidatedLogsPath.Text = "..."
        UltraToolTipInfo22.ToolTipText = "Browse for logs path"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.cmdBrowseForConsolidatedLogsPath, UltraToolTipInfo22)
        Me.cmdBrowseForConsolidatedLogsPath.UseVisualStyleBackColor = True
        '
        'txtConsolidatedLogsPath
        '
        Me.txtConsolidatedLogsPath.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.FileSystem
        Me.ConfigSettingsManager1.SetControlGroup(Me.txtConsolidatedLogsPath, "")
        Me.ConfigSettingsManager1.SetKey(Me.txtConsolidatedLogsPath, "")
        Me.txtConsolidatedLogsPath.Location = New System.Drawing.Point(32, 110)
        Me.txtConsolidatedLogsPath.Name = "txtConsolidatedLogsPath"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.txtConsolidatedLogsPath, Nothing)
        Me.txtConsolidatedLogsPath.ReadOnly = True
        Me.txtConsolidatedLogsPath.Size = New System.Drawing.Size(478, 20)
        Me.txtConsolidatedLogsPath.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.Label1, "")
        Me.ConfigSettingsManager1.SetKey(Me.Label1, "")
        Me.Label1.Location = New System.Drawing.Point(29, 93)
        Me.Label1.Name = "Label1"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.Label1, Nothing)
        Me.Label1.Size = New System.Drawing.Size(120, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Consolidated logs path:"
        '
        'chkConsolidateLogs
        '
        Me.chkConsolidateLogs.AutoSize = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.chkConsolidateLogs, "")
        Me.ConfigSettingsManager1.SetKey(Me.chkConsolidateLogs, "")
        Me.chkConsolidateLogs.Location = New System.Drawing.Point(13, 68)
        Me.chkConsolidateLogs.Name = "chkConsolidateLogs"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.chkConsolidateLogs, Nothing)
        Me.chkConsolidateLogs.Size = New System.Drawing.Size(266, 17)
        Me.chkConsolidateLogs.TabIndex = 2
        Me.chkConsolidateLogs.Text = "Consolidate all migration logs for this target forest"
        Me.chkConsolidateLogs.UseVisualStyleBackColor = True
        '
        'UltraLabel48
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel48, "")
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel48, "")
        Me.UltraLabel48.Location = New System.Drawing.Point(12, 32)
        Me.UltraLabel48.Name = "UltraLabel48"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel48, Nothing)
        Me.UltraLabel48.Size = New System.Drawing.Size(529, 31)
        Me.UltraLabel48.TabIndex = 1
        Me.UltraLabel48.Text = "Enterprise wide setting apply to all Ellerix Migration Suite for Exchange consol" & _
            "es operating against this target Exchange forest."
        Me.UltraLabel48.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        '
        'UltraLabel45
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel45, "")
        Me.UltraLabel45.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel45, "")
        Me.UltraLabel45.Location = New System.Drawing.Point(11, 12)
        Me.UltraLabel45.Name = "UltraLabel45"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel45, Nothing)
        Me.UltraLabel45.Size = New System.Drawing.Size(209, 24)
        Me.UltraLabel45.TabIndex = 0
        Me.UltraLabel45.Text = "Enterprise Wide Settings"
        Me.UltraLabel45.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus
        '
        'UltraTabPageControl26
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraTabPageControl26, "")
        Me.UltraTabPageControl26.Controls.Add(Me.butLanguageMap)
        Me.UltraTabPageControl26.Controls.Add(Me.UltraLabel84)
        Me.UltraTabPageControl26.Controls.Add(Me.UltraPictureBox13)
        Me.UltraTabPageControl26.Controls.Add(Me.cboDefaultLanguage)
        Me.ConfigSettingsManager1.SetKey(Me.UltraTabPageControl26, "")
        Me.UltraTabPageControl26.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl26.Name = "UltraTabPageControl26"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraTabPageControl26, Nothing)
        Me.UltraTabPageControl26.Size = New System.Drawing.Size(689, 367)
        '
        'butLanguageMap
        '
        Me.butLanguageMap.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance78.AlphaLevel = CType(56, Short)
        Appearance78.BorderColor = System.Drawing.Color.RoyalBlue
        Appearance78.FontData.BoldAsString = "False"
        Appearance78.FontData.UnderlineAsString = "True"
        Appearance78.ForeColor = System.Drawing.Color.Black
        Appearance78.ForegroundAlpha = Infragistics.Win.Alpha.Opaque
        Appearance78.Image = My.Resources.Resources.browse
        Appearance78.ImageAlpha = Infragistics.Win.Alpha.Opaque
        Appearance78.ImageHAlign = Infragistics.Win.HAlign.Right
        Appearance78.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance78.TextHAlignAsString = "Center"
        Me.butLanguageMap.Appearance = Appearance78
        Me.butLanguageMap.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Flat
        Me.ConfigSettingsManager1.SetControlGroup(Me.butLanguageMap, "")
        Appearance79.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Appearance79.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance79.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butLanguageMap.HotTrackAppearance = Appearance79
        Me.ConfigSettingsManager1.SetKey(Me.butLanguageMap, "")
        Me.butLanguageMap.Location = New System.Drawing.Point(428, 222)
        Me.butLanguageMap.Name = "butLanguageMap"
        Appearance80.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Appearance80.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Appearance80.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.butLanguageMap.PressedAppearance = Appearance80
        Me.ConfigSettingsManager1.SetPropertyNames(Me.butLanguageMap, Nothing)
        Me.butLanguageMap.ShowFocusRect = False
        Me.butLanguageMap.ShowOutline = False
        Me.butLanguageMap.Size = New System.Drawing.Size(126, 22)
        Me.butLanguageMap.TabIndex = 3
        Me.butLanguageMap.Text = "&Edit language map"
        Me.butLanguageMap.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.butLanguageMap.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'UltraLabel84
        '
        Appearance81.BackColor = System.Drawing.Color.Transparent
        Appearance81.Image = My.Resources.Resources.Alert_note
        Appearance81.ImageVAlign = Infragistics.Win.VAlign.Top
        Me.UltraLabel84.Appearance = Appearance81
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraLabel84, "")
        Me.ConfigSettingsManager1.SetKey(Me.UltraLabel84, "")
        Me.UltraLabel84.Location = New System.Drawing.Point(6, 18)
        Me.UltraLabel84.Name = "UltraLabel84"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraLabel84, Nothing)
        Me.UltraLabel84.Size = New System.Drawing.Size(446, 43)
        Me.UltraLabel84.TabIndex = 0
        Me.UltraLabel84.Text = "Specify the default language for all migrating mailboxes. Specifying this maintai" & _
            "ns the target mailboxes in the language the end user is currently using.  This " & _
            "option applies to all mailboxes."
        '
        'UltraPictureBox13
        '
        Me.UltraPictureBox13.BackColor = System.Drawing.Color.Transparent
        Me.UltraPictureBox13.BorderShadowColor = System.Drawing.Color.Empty
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraPictureBox13, "")
        Me.UltraPictureBox13.Image = CType(resources.GetObject("UltraPictureBox13.Image"), Object)
        Me.ConfigSettingsManager1.SetKey(Me.UltraPictureBox13, "")
        Me.UltraPictureBox13.Location = New System.Drawing.Point(467, 0)
        Me.UltraPictureBox13.Name = "UltraPictureBox13"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraPictureBox13, Nothing)
        Me.UltraPictureBox13.Size = New System.Drawing.Size(122, 67)
        Me.UltraPictureBox13.TabIndex = 1
        '
        'cboDefaultLanguage
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.cboDefaultLanguage, "FrmMig")
        Me.cboDefaultLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ConfigSettingsManager1.SetEnabled(Me.cboDefaultLanguage, True)
        Me.cboDefaultLanguage.FormattingEnabled = True
        Me.ConfigSettingsManager1.SetKey(Me.cboDefaultLanguage, "")
        Me.cboDefaultLanguage.Location = New System.Drawing.Point(21, 67)
        Me.cboDefaultLanguage.Name = "cboDefaultLanguage"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.cboDefaultLanguage, New String() {"Text"})
        Me.cboDefaultLanguage.Size = New System.Drawing.Size(257, 21)
        Me.cboDefaultLanguage.Sorted = True
        Me.cboDefaultLanguage.TabIndex = 2
        '
        'tabPageNotificationSettings
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.tabPageNotificationSettings, "")
        Me.tabPageNotificationSettings.Controls.Add(Me.cmdTestEmail)
        Me.tabPageNotificationSettings.Controls.Add(Me.Label4)
        Me.tabPageNotificationSettings.Controls.Add(Me.cmdRemoveEmail)
        Me.tabPageNotificationSettings.Controls.Add(Me.cmdAddEmailAddress)
        Me.tabPageNotificationSettings.Controls.Add(Me.Label3)
        Me.tabPageNotificationSettings.Controls.Add(Me.NumNotifyEveryXMins)
        Me.tabPageNotificationSettings.Controls.Add(Me.lvEmailAddresses)
        Me.tabPageNotificationSettings.Controls.Add(Me.ChkSendNotications)
        Me.tabPageNotificationSettings.Controls.Add(Me.UltraLabel49)
        Me.tabPageNotificationSettings.Controls.Add(Me.UltraLabel50)
        Me.ConfigSettingsManager1.SetKey(Me.tabPageNotificationSettings, "")
        Me.tabPageNotificationSettings.Location = New System.Drawing.Point(-10000, -10000)
        Me.tabPageNotificationSettings.Name = "UltraTabPageControl5"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.tabPageNotificationSettings, Nothing)
        Me.tabPageNotificationSettings.Size = New System.Drawing.Size(689, 367)
        '
        'cmdTestEmail
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.cmdTestEmail, "")
        Me.ConfigSettingsManager1.SetKey(Me.cmdTestEmail, "")
        Me.cmdTestEmail.Location = New System.Drawing.Point(520, 273)
        Me.cmdTestEmail.Name = "cmdTestEmail"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.cmdTestEmail, Nothing)
        Me.cmdTestEmail.Size = New System.Drawing.Size(87, 30)
        Me.cmdTestEmail.TabIndex = 9
        Me.cmdTestEmail.Text = "&Test email"
        Me.cmdTestEmail.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.Label4, "")
        Me.ConfigSettingsManager1.SetKey(Me.Label4, "")
        Me.Label4.Location = New System.Drawing.Point(89, 118)
        Me.Label4.Name = "Label4"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.Label4, Nothing)
        Me.Label4.Size = New System.Drawing.Size(283, 13)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "List of recipients SMTP addresses to send notifications to:"
        '
        'cmdRemoveEmail
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.cmdRemoveEmail, "")
        Me.cmdRemoveEmail.Enabled = False
        Me.ConfigSettingsManager1.SetKey(Me.cmdRemoveEmail, "")
        Me.cmdRemoveEmail.Location = New System.Drawing.Point(519, 173)
        Me.cmdRemoveEmail.Name = "cmdRemoveEmail"
    End Sub
End Class
