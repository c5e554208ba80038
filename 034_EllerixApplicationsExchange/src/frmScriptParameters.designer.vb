<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmScriptParameters
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmScriptParameters))
        Me.copySecondaryMailboxesUpdatedProviderUIDs = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.copySecondaryMailboxesWillUpdateProviderUIDs = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.copyPrimaryMailboxWasUpdated = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.copyProfileManagerPath = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.copyPstFileNames = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.copyServiceNames = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.copyOutlookVersion = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.copyOSTFile = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.copySecondaryMailboxProviderUID = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.copySecondaryMailboxX500s = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.copyPstServiceUIDs = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.copyPstProviderUIDs = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.copyPrimaryMailboxProviderUID = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.copyPrimaryMailboxX500 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.copyPrimaryMailboxCachedModeEnabled = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.copyPrimaryMailboxOutlookAnywhereEnabled = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.copyProfileName = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.copyGlobalSectionUID = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.copyPrimaryMailboxServiceUID = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonWrapLabel14 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.lblDesc = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.lblPriMbxWasUpdated = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblPriMbxWillUpdate = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblProfMgrPath = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblLogsPath = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblOSTFile = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblOutlookVersion = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblServiceNames = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblPstFileNames = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblPstPvdrUIDs = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblPstSvcUIDs = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblSecMbxX500s = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblSecMbxPvdrUIDs = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblPriMbxOAEnabled = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblPriMbxCached = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblPriMbxX500 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblPriMbxPvdrUID = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblPriMbxSvcUID = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblGlobalSectionID = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblProfileName = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblSecMbxsUpdatedPvdrUIDs = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblSecMbxsWillUpdateUIDs = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.copyPrimaryMailboxWillUpdate = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.copyLogsPath = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblSecMbxsUpdatedX500 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblSecMbxsWillUpdateX500s = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.copySecondaryMailboxesUpdatedX500 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.copySecondaryMailboxesWillUpdateX500 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.pnlTokens = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.pnlCopy = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.lblPrimaryMailboxServer = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.copyPrimaryMbxServer = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        CType(Me.pnlTokens, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlTokens.SuspendLayout()
        CType(Me.pnlCopy, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlCopy.SuspendLayout()
        Me.SuspendLayout()
        '
        'copySecondaryMailboxesUpdatedProviderUIDs
        '
        Me.copySecondaryMailboxesUpdatedProviderUIDs.Cursor = System.Windows.Forms.Cursors.Hand
        Me.copySecondaryMailboxesUpdatedProviderUIDs.Dock = System.Windows.Forms.DockStyle.Top
        Me.copySecondaryMailboxesUpdatedProviderUIDs.Location = New System.Drawing.Point(0, 360)
        Me.copySecondaryMailboxesUpdatedProviderUIDs.Name = "copySecondaryMailboxesUpdatedProviderUIDs"
        Me.copySecondaryMailboxesUpdatedProviderUIDs.Size = New System.Drawing.Size(27, 18)
        Me.copySecondaryMailboxesUpdatedProviderUIDs.TabIndex = 20
        Me.copySecondaryMailboxesUpdatedProviderUIDs.Tag = "%SecondaryMailboxesUpdatedProviderUIDs%"
        Me.copySecondaryMailboxesUpdatedProviderUIDs.Values.Image = CType(resources.GetObject("copySecondaryMailboxesUpdatedProviderUIDs.Values.Image"), System.Drawing.Image)
        Me.copySecondaryMailboxesUpdatedProviderUIDs.Values.Text = " "
        '
        'copySecondaryMailboxesWillUpdateProviderUIDs
        '
        Me.copySecondaryMailboxesWillUpdateProviderUIDs.Cursor = System.Windows.Forms.Cursors.Hand
        Me.copySecondaryMailboxesWillUpdateProviderUIDs.Dock = System.Windows.Forms.DockStyle.Top
        Me.copySecondaryMailboxesWillUpdateProviderUIDs.Location = New System.Drawing.Point(0, 342)
        Me.copySecondaryMailboxesWillUpdateProviderUIDs.Name = "copySecondaryMailboxesWillUpdateProviderUIDs"
        Me.copySecondaryMailboxesWillUpdateProviderUIDs.Size = New System.Drawing.Size(27, 18)
        Me.copySecondaryMailboxesWillUpdateProviderUIDs.TabIndex = 19
        Me.copySecondaryMailboxesWillUpdateProviderUIDs.Tag = "%SecondaryMailboxesWillUpdateProviderUIDs%"
        Me.copySecondaryMailboxesWillUpdateProviderUIDs.Values.Image = CType(resources.GetObject("copySecondaryMailboxesWillUpdateProviderUIDs.Values.Image"), System.Drawing.Image)
        Me.copySecondaryMailboxesWillUpdateProviderUIDs.Values.Text = " "
        '
        'copyPrimaryMailboxWasUpdated
        '
        Me.copyPrimaryMailboxWasUpdated.Cursor = System.Windows.Forms.Cursors.Hand
        Me.copyPrimaryMailboxWasUpdated.Dock = System.Windows.Forms.DockStyle.Top
        Me.copyPrimaryMailboxWasUpdated.Location = New System.Drawing.Point(0, 324)
        Me.copyPrimaryMailboxWasUpdated.Name = "copyPrimaryMailboxWasUpdated"
        Me.copyPrimaryMailboxWasUpdated.Size = New System.Drawing.Size(27, 18)
        Me.copyPrimaryMailboxWasUpdated.TabIndex = 18
        Me.copyPrimaryMailboxWasUpdated.Tag = "%PrimaryMailboxWasUpdated%"
        Me.copyPrimaryMailboxWasUpdated.Values.Image = CType(resources.GetObject("copyPrimaryMailboxWasUpdated.Values.Image"), System.Drawing.Image)
        Me.copyPrimaryMailboxWasUpdated.Values.Text = " "
        '
        'copyProfileManagerPath
        '
        Me.copyProfileManagerPath.Cursor = System.Windows.Forms.Cursors.Hand
        Me.copyProfileManagerPath.Dock = System.Windows.Forms.DockStyle.Top
        Me.copyProfileManagerPath.Location = New System.Drawing.Point(0, 288)
        Me.copyProfileManagerPath.Name = "copyProfileManagerPath"
        Me.copyProfileManagerPath.Size = New System.Drawing.Size(27, 18)
        Me.copyProfileManagerPath.TabIndex = 16
        Me.copyProfileManagerPath.Tag = "%ProfileManagerPath%"
        Me.copyProfileManagerPath.Values.Image = CType(resources.GetObject("copyProfileManagerPath.Values.Image"), System.Drawing.Image)
        Me.copyProfileManagerPath.Values.Text = " "
        '
        'copyPstFileNames
        '
        Me.copyPstFileNames.Cursor = System.Windows.Forms.Cursors.Hand
        Me.copyPstFileNames.Dock = System.Windows.Forms.DockStyle.Top
        Me.copyPstFileNames.Location = New System.Drawing.Point(0, 198)
        Me.copyPstFileNames.Name = "copyPstFileNames"
        Me.copyPstFileNames.Size = New System.Drawing.Size(27, 18)
        Me.copyPstFileNames.TabIndex = 11
        Me.copyPstFileNames.Tag = "%PstFileNames%"
        Me.copyPstFileNames.Values.Image = CType(resources.GetObject("copyPstFileNames.Values.Image"), System.Drawing.Image)
        Me.copyPstFileNames.Values.Text = " "
        '
        'copyServiceNames
        '
        Me.copyServiceNames.Cursor = System.Windows.Forms.Cursors.Hand
        Me.copyServiceNames.Dock = System.Windows.Forms.DockStyle.Top
        Me.copyServiceNames.Location = New System.Drawing.Point(0, 216)
        Me.copyServiceNames.Name = "copyServiceNames"
        Me.copyServiceNames.Size = New System.Drawing.Size(27, 18)
        Me.copyServiceNames.TabIndex = 12
        Me.copyServiceNames.Tag = "%ServiceNames%"
        Me.copyServiceNames.Values.Image = CType(resources.GetObject("copyServiceNames.Values.Image"), System.Drawing.Image)
        Me.copyServiceNames.Values.Text = " "
        '
        'copyOutlookVersion
        '
        Me.copyOutlookVersion.Cursor = System.Windows.Forms.Cursors.Hand
        Me.copyOutlookVersion.Dock = System.Windows.Forms.DockStyle.Top
        Me.copyOutlookVersion.Location = New System.Drawing.Point(0, 234)
        Me.copyOutlookVersion.Name = "copyOutlookVersion"
        Me.copyOutlookVersion.Size = New System.Drawing.Size(27, 18)
        Me.copyOutlookVersion.TabIndex = 13
        Me.copyOutlookVersion.Tag = "%OutlookVersion%"
        Me.copyOutlookVersion.Values.Image = CType(resources.GetObject("copyOutlookVersion.Values.Image"), System.Drawing.Image)
        Me.copyOutlookVersion.Values.Text = " "
        '
        'copyOSTFile
        '
        Me.copyOSTFile.Cursor = System.Windows.Forms.Cursors.Hand
        Me.copyOSTFile.Dock = System.Windows.Forms.DockStyle.Top
        Me.copyOSTFile.Location = New System.Drawing.Point(0, 252)
        Me.copyOSTFile.Name = "copyOSTFile"
        Me.copyOSTFile.Size = New System.Drawing.Size(27, 18)
        Me.copyOSTFile.TabIndex = 14
        Me.copyOSTFile.Tag = "%OSTFile%"
        Me.copyOSTFile.Values.Image = CType(resources.GetObject("copyOSTFile.Values.Image"), System.Drawing.Image)
        Me.copyOSTFile.Values.Text = " "
        '
        'copySecondaryMailboxProviderUID
        '
        Me.copySecondaryMailboxProviderUID.Cursor = System.Windows.Forms.Cursors.Hand
        Me.copySecondaryMailboxProviderUID.Dock = System.Windows.Forms.DockStyle.Top
        Me.copySecondaryMailboxProviderUID.Location = New System.Drawing.Point(0, 126)
        Me.copySecondaryMailboxProviderUID.Name = "copySecondaryMailboxProviderUID"
        Me.copySecondaryMailboxProviderUID.Size = New System.Drawing.Size(27, 18)
        Me.copySecondaryMailboxProviderUID.TabIndex = 7
        Me.copySecondaryMailboxProviderUID.Tag = "%SecondaryMailboxProviderUID%"
        Me.copySecondaryMailboxProviderUID.Values.Image = CType(resources.GetObject("copySecondaryMailboxProviderUID.Values.Image"), System.Drawing.Image)
        Me.copySecondaryMailboxProviderUID.Values.Text = " "
        '
        'copySecondaryMailboxX500s
        '
        Me.copySecondaryMailboxX500s.Cursor = System.Windows.Forms.Cursors.Hand
        Me.copySecondaryMailboxX500s.Dock = System.Windows.Forms.DockStyle.Top
        Me.copySecondaryMailboxX500s.Location = New System.Drawing.Point(0, 144)
        Me.copySecondaryMailboxX500s.Name = "copySecondaryMailboxX500s"
        Me.copySecondaryMailboxX500s.Size = New System.Drawing.Size(27, 18)
        Me.copySecondaryMailboxX500s.TabIndex = 8
        Me.copySecondaryMailboxX500s.Tag = "%SecondaryMailboxX500s%"
        Me.copySecondaryMailboxX500s.Values.Image = CType(resources.GetObject("copySecondaryMailboxX500s.Values.Image"), System.Drawing.Image)
        Me.copySecondaryMailboxX500s.Values.Text = " "
        '
        'copyPstServiceUIDs
        '
        Me.copyPstServiceUIDs.Cursor = System.Windows.Forms.Cursors.Hand
        Me.copyPstServiceUIDs.Dock = System.Windows.Forms.DockStyle.Top
        Me.copyPstServiceUIDs.Location = New System.Drawing.Point(0, 162)
        Me.copyPstServiceUIDs.Name = "copyPstServiceUIDs"
        Me.copyPstServiceUIDs.Size = New System.Drawing.Size(27, 18)
        Me.copyPstServiceUIDs.TabIndex = 9
        Me.copyPstServiceUIDs.Tag = "%PstServiceUIDs%"
        Me.copyPstServiceUIDs.Values.Image = CType(resources.GetObject("copyPstServiceUIDs.Values.Image"), System.Drawing.Image)
        Me.copyPstServiceUIDs.Values.Text = " "
        '
        'copyPstProviderUIDs
        '
        Me.copyPstProviderUIDs.Cursor = System.Windows.Forms.Cursors.Hand
        Me.copyPstProviderUIDs.Dock = System.Windows.Forms.DockStyle.Top
        Me.copyPstProviderUIDs.Location = New System.Drawing.Point(0, 180)
        Me.copyPstProviderUIDs.Name = "copyPstProviderUIDs"
        Me.copyPstProviderUIDs.Size = New System.Drawing.Size(27, 18)
        Me.copyPstProviderUIDs.TabIndex = 10
        Me.copyPstProviderUIDs.Tag = "%PstProviderUIDs%"
        Me.copyPstProviderUIDs.Values.Image = CType(resources.GetObject("copyPstProviderUIDs.Values.Image"), System.Drawing.Image)
        Me.copyPstProviderUIDs.Values.Text = " "
        '
        'copyPrimaryMailboxProviderUID
        '
        Me.copyPrimaryMailboxProviderUID.Cursor = System.Windows.Forms.Cursors.Hand
        Me.copyPrimaryMailboxProviderUID.Dock = System.Windows.Forms.DockStyle.Top
        Me.copyPrimaryMailboxProviderUID.Location = New System.Drawing.Point(0, 54)
        Me.copyPrimaryMailboxProviderUID.Name = "copyPrimaryMailboxProviderUID"
        Me.copyPrimaryMailboxProviderUID.Size = New System.Drawing.Size(27, 18)
        Me.copyPrimaryMailboxProviderUID.TabIndex = 3
        Me.copyPrimaryMailboxProviderUID.Tag = "%PrimaryMailboxProviderUID%"
        Me.copyPrimaryMailboxProviderUID.Values.Image = CType(resources.GetObject("copyPrimaryMailboxProviderUID.Values.Image"), System.Drawing.Image)
        Me.copyPrimaryMailboxProviderUID.Values.Text = " "
        '
        'copyPrimaryMailboxX500
        '
        Me.copyPrimaryMailboxX500.Cursor = System.Windows.Forms.Cursors.Hand
        Me.copyPrimaryMailboxX500.Dock = System.Windows.Forms.DockStyle.Top
        Me.copyPrimaryMailboxX500.Location = New System.Drawing.Point(0, 72)
        Me.copyPrimaryMailboxX500.Name = "copyPrimaryMailboxX500"
        Me.copyPrimaryMailboxX500.Size = New System.Drawing.Size(27, 18)
        Me.copyPrimaryMailboxX500.TabIndex = 4
        Me.copyPrimaryMailboxX500.Tag = "%PrimaryMailboxX500%"
        Me.copyPrimaryMailboxX500.Values.Image = CType(resources.GetObject("copyPrimaryMailboxX500.Values.Image"), System.Drawing.Image)
        Me.copyPrimaryMailboxX500.Values.Text = " "
        '
        'copyPrimaryMailboxCachedModeEnabled
        '
        Me.copyPrimaryMailboxCachedModeEnabled.Cursor = System.Windows.Forms.Cursors.Hand
        Me.copyPrimaryMailboxCachedModeEnabled.Dock = System.Windows.Forms.DockStyle.Top
        Me.copyPrimaryMailboxCachedModeEnabled.Location = New System.Drawing.Point(0, 90)
        Me.copyPrimaryMailboxCachedModeEnabled.Name = "copyPrimaryMailboxCachedModeEnabled"
        Me.copyPrimaryMailboxCachedModeEnabled.Size = New System.Drawing.Size(27, 18)
        Me.copyPrimaryMailboxCachedModeEnabled.TabIndex = 5
        Me.copyPrimaryMailboxCachedModeEnabled.Tag = "%PrimaryMailboxCachedModeEnabled%"
        Me.copyPrimaryMailboxCachedModeEnabled.Values.Image = CType(resources.GetObject("copyPrimaryMailboxCachedModeEnabled.Values.Image"), System.Drawing.Image)
        Me.copyPrimaryMailboxCachedModeEnabled.Values.Text = " "
        '
        'copyPrimaryMailboxOutlookAnywhereEnabled
        '
        Me.copyPrimaryMailboxOutlookAnywhereEnabled.Cursor = System.Windows.Forms.Cursors.Hand
        Me.copyPrimaryMailboxOutlookAnywhereEnabled.Dock = System.Windows.Forms.DockStyle.Top
        Me.copyPrimaryMailboxOutlookAnywhereEnabled.Location = New System.Drawing.Point(0, 108)
        Me.copyPrimaryMailboxOutlookAnywhereEnabled.Name = "copyPrimaryMailboxOutlookAnywhereEnabled"
        Me.copyPrimaryMailboxOutlookAnywhereEnabled.Size = New System.Drawing.Size(27, 18)
        Me.copyPrimaryMailboxOutlookAnywhereEnabled.TabIndex = 6
        Me.copyPrimaryMailboxOutlookAnywhereEnabled.Tag = "%PrimaryMailboxOutlookAnywhereEnabled%"
        Me.copyPrimaryMailboxOutlookAnywhereEnabled.Values.Image = CType(resources.GetObject("copyPrimaryMailboxOutlookAnywhereEnabled.Values.Image"), System.Drawing.Image)
        Me.copyPrimaryMailboxOutlookAnywhereEnabled.Values.Text = " "
        '
        'copyProfileName
        '
        Me.copyProfileName.Cursor = System.Windows.Forms.Cursors.Hand
        Me.copyProfileName.Dock = System.Windows.Forms.DockStyle.Top
        Me.copyProfileName.Location = New System.Drawing.Point(0, 0)
        Me.copyProfileName.Name = "copyProfileName"
        Me.copyProfileName.Size = New System.Drawing.Size(27, 18)
        Me.copyProfileName.TabIndex = 0
        Me.copyProfileName.Tag = "%ProfileName%"
        Me.copyProfileName.Values.Image = CType(resources.GetObject("copyProfileName.Values.Image"), System.Drawing.Image)
        Me.copyProfileName.Values.Text = " "
        '
        'copyGlobalSectionUID
        '
        Me.copyGlobalSectionUID.Cursor = System.Windows.Forms.Cursors.Hand
        Me.copyGlobalSectionUID.Dock = System.Windows.Forms.DockStyle.Top
        Me.copyGlobalSectionUID.Location = New System.Drawing.Point(0, 18)
        Me.copyGlobalSectionUID.Name = "copyGlobalSectionUID"
        Me.copyGlobalSectionUID.Size = New System.Drawing.Size(27, 18)
        Me.copyGlobalSectionUID.TabIndex = 1
        Me.copyGlobalSectionUID.Tag = "%GlobalSectionUID%"
        Me.copyGlobalSectionUID.Values.Image = CType(resources.GetObject("copyGlobalSectionUID.Values.Image"), System.Drawing.Image)
        Me.copyGlobalSectionUID.Values.Text = " "
        '
        'copyPrimaryMailboxServiceUID
        '
        Me.copyPrimaryMailboxServiceUID.Cursor = System.Windows.Forms.Cursors.Hand
        Me.copyPrimaryMailboxServiceUID.Dock = System.Windows.Forms.DockStyle.Top
        Me.copyPrimaryMailboxServiceUID.Location = New System.Drawing.Point(0, 36)
        Me.copyPrimaryMailboxServiceUID.Name = "copyPrimaryMailboxServiceUID"
        Me.copyPrimaryMailboxServiceUID.Size = New System.Drawing.Size(27, 18)
        Me.copyPrimaryMailboxServiceUID.TabIndex = 2
        Me.copyPrimaryMailboxServiceUID.Tag = "%PrimaryMailboxServiceUID%"
        Me.copyPrimaryMailboxServiceUID.Values.Image = CType(resources.GetObject("copyPrimaryMailboxServiceUID.Values.Image"), System.Drawing.Image)
        Me.copyPrimaryMailboxServiceUID.Values.Text = " "
        '
        'KryptonWrapLabel14
        '
        Me.KryptonWrapLabel14.AutoSize = False
        Me.KryptonWrapLabel14.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.KryptonWrapLabel14.Location = New System.Drawing.Point(12, 9)
        Me.KryptonWrapLabel14.Name = "KryptonWrapLabel14"
        Me.KryptonWrapLabel14.Size = New System.Drawing.Size(244, 30)
        Me.KryptonWrapLabel14.StateCommon.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel14.Text = "Click on any of the tokens below for a brief description.  Click the ""Copy"" icon " & _
    "to copy the token to the clipboard."
        '
        'lblDesc
        '
        Me.lblDesc.AutoSize = False
        Me.lblDesc.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDesc.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.lblDesc.Location = New System.Drawing.Point(12, 469)
        Me.lblDesc.Name = "lblDesc"
        Me.lblDesc.Size = New System.Drawing.Size(267, 98)
        Me.lblDesc.StateCommon.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'lblPriMbxWasUpdated
        '
        Me.lblPriMbxWasUpdated.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.lblPriMbxWasUpdated.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblPriMbxWasUpdated.Location = New System.Drawing.Point(0, 324)
        Me.lblPriMbxWasUpdated.MinimumSize = New System.Drawing.Size(0, 18)
        Me.lblPriMbxWasUpdated.Name = "lblPriMbxWasUpdated"
        Me.lblPriMbxWasUpdated.Size = New System.Drawing.Size(218, 18)
        Me.lblPriMbxWasUpdated.TabIndex = 18
        Me.lblPriMbxWasUpdated.Tag = "This token will be replaced with a numeric value [0 or 1] which indicates whether" & _
    " the primary mailbox was updated by ProfileManager.exe"
        Me.lblPriMbxWasUpdated.Values.Text = "%PrimaryMailboxWasUpdated%"
        '
        'lblPriMbxWillUpdate
        '
        Me.lblPriMbxWillUpdate.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.lblPriMbxWillUpdate.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblPriMbxWillUpdate.Location = New System.Drawing.Point(0, 306)
        Me.lblPriMbxWillUpdate.MinimumSize = New System.Drawing.Size(0, 18)
        Me.lblPriMbxWillUpdate.Name = "lblPriMbxWillUpdate"
        Me.lblPriMbxWillUpdate.Size = New System.Drawing.Size(218, 18)
        Me.lblPriMbxWillUpdate.TabIndex = 17
        Me.lblPriMbxWillUpdate.Tag = resources.GetString("lblPriMbxWillUpdate.Tag")
        Me.lblPriMbxWillUpdate.Values.Text = "%PrimaryMailboxWillUpdate%"
        '
        'lblProfMgrPath
        '
        Me.lblProfMgrPath.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.lblProfMgrPath.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblProfMgrPath.Location = New System.Drawing.Point(0, 288)
        Me.lblProfMgrPath.MinimumSize = New System.Drawing.Size(0, 18)
        Me.lblProfMgrPath.Name = "lblProfMgrPath"
        Me.lblProfMgrPath.Size = New System.Drawing.Size(218, 18)
        Me.lblProfMgrPath.TabIndex = 16
        Me.lblProfMgrPath.Tag = "This token will be replaced with the full path of the location from which ProfileM" & _
    "anager.exe was launched."
        Me.lblProfMgrPath.Values.Text = "%ProfileManagerPath%"
        '
        'lblLogsPath
        '
        Me.lblLogsPath.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.lblLogsPath.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblLogsPath.Location = New System.Drawing.Point(0, 270)
        Me.lblLogsPath.MinimumSize = New System.Drawing.Size(0, 18)
        Me.lblLogsPath.Name = "lblLogsPath"
        Me.lblLogsPath.Size = New System.Drawing.Size(218, 18)
        Me.lblLogsPath.TabIndex = 15
        Me.lblLogsPath.Tag = resources.GetString("lblLogsPath.Tag")
        Me.lblLogsPath.Values.Text = "%LogsPath%"
        '
        'lblOSTFile
        '
        Me.lblOSTFile.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.lblOSTFile.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblOSTFile.Location = New System.Drawing.Point(0, 252)
        Me.lblOSTFile.MinimumSize = New System.Drawing.Size(0, 18)
        Me.lblOSTFile.Name = "lblOSTFile"
        Me.lblOSTFile.Size = New System.Drawing.Size(218, 18)
        Me.lblOSTFile.TabIndex = 14
        Me.lblOSTFile.Tag = resources.GetString("lblOSTFile.Tag")
        Me.lblOSTFile.Values.Text = "%OSTFile%"
        '
        'lblOutlookVersion
        '
        Me.lblOutlookVersion.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.lblOutlookVersion.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblOutlookVersion.Location = New System.Drawing.Point(0, 234)
        Me.lblOutlookVersion.MinimumSize = New System.Drawing.Size(0, 18)
        Me.lblOutlookVersion.Name = "lblOutlookVersion"
        Me.lblOutlookVersion.Size = New System.Drawing.Size(218, 18)
        Me.lblOutlookVersion.TabIndex = 13
        Me.lblOutlookVersion.Tag = resources.GetString("lblOutlookVersion.Tag")
        Me.lblOutlookVersion.Values.Text = "%OutlookVersion%"
        '
        'lblServiceNames
        '
        Me.lblServiceNames.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.lblServiceNames.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblServiceNames.Location = New System.Drawing.Point(0, 216)
        Me.lblServiceNames.MinimumSize = New System.Drawing.Size(0, 18)
        Me.lblServiceNames.Name = "lblServiceNames"
        Me.lblServiceNames.Size = New System.Drawing.Size(218, 18)
        Me.lblServiceNames.TabIndex = 12
        Me.lblServiceNames.Tag = resources.GetString("lblServiceNames.Tag")
        Me.lblServiceNames.Values.Text = "%ServiceNames%"
        '
        'lblPstFileNames
        '
        Me.lblPstFileNames.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.lblPstFileNames.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblPstFileNames.Location = New System.Drawing.Point(0, 198)
        Me.lblPstFileNames.MinimumSize = New System.Drawing.Size(0, 18)
        Me.lblPstFileNames.Name = "lblPstFileNames"
        Me.lblPstFileNames.Size = New System.Drawing.Size(218, 18)
        Me.lblPstFileNames.TabIndex = 11
        Me.lblPstFileNames.Tag = "This token will be replaced with a semicolon (;) separated list of values, each re" & _
    "presenting a PST file that is attached to the profile."
        Me.lblPstFileNames.Values.Text = "%PstFileNames%"
        '
        'lblPstPvdrUIDs
        '
        Me.lblPstPvdrUIDs.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.lblPstPvdrUIDs.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblPstPvdrUIDs.Location = New System.Drawing.Point(0, 180)
        Me.lblPstPvdrUIDs.MinimumSize = New System.Drawing.Size(0, 18)
        Me.lblPstPvdrUIDs.Name = "lblPstPvdrUIDs"
        Me.lblPstPvdrUIDs.Size = New System.Drawing.Size(218, 18)
        Me.lblPstPvdrUIDs.TabIndex = 10
        Me.lblPstPvdrUIDs.Tag = resources.GetString("lblPstPvdrUIDs.Tag")
        Me.lblPstPvdrUIDs.Values.Text = "%PstProviderUIDs%"
        '
        'lblPstSvcUIDs
        '
        Me.lblPstSvcUIDs.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.lblPstSvcUIDs.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblPstSvcUIDs.Location = New System.Drawing.Point(0, 162)
        Me.lblPstSvcUIDs.MinimumSize = New System.Drawing.Size(0, 18)
        Me.lblPstSvcUIDs.Name = "lblPstSvcUIDs"
        Me.lblPstSvcUIDs.Size = New System.Drawing.Size(218, 18)
        Me.lblPstSvcUIDs.TabIndex = 9
        Me.lblPstSvcUIDs.Tag = resources.GetString("lblPstSvcUIDs.Tag")
        Me.lblPstSvcUIDs.Values.Text = "%PstServiceUIDs%"
        '
        'lblSecMbxX500s
        '
        Me.lblSecMbxX500s.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.lblSecMbxX500s.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblSecMbxX500s.Location = New System.Drawing.Point(0, 144)
        Me.lblSecMbxX500s.MinimumSize = New System.Drawing.Size(0, 18)
        Me.lblSecMbxX500s.Name = "lblSecMbxX500s"
        Me.lblSecMbxX500s.Size = New System.Drawing.Size(218, 18)
        Me.lblSecMbxX500s.TabIndex = 8
        Me.lblSecMbxX500s.Tag = "This token will be replaced with a semicolon (;) separated list of X500 addresses," & _
    " each representing a secondary mailbox in the profile."
        Me.lblSecMbxX500s.Values.Text = "%SecondaryMailboxX500s%"
        '
        'lblSecMbxPvdrUIDs
        '
        Me.lblSecMbxPvdrUIDs.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.lblSecMbxPvdrUIDs.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblSecMbxPvdrUIDs.Location = New System.Drawing.Point(0, 126)
        Me.lblSecMbxPvdrUIDs.MinimumSize = New System.Drawing.Size(0, 18)
        Me.lblSecMbxPvdrUIDs.Name = "lblSecMbxPvdrUIDs"
        Me.lblSecMbxPvdrUIDs.Size = New System.Drawing.Size(218, 18)
        Me.lblSecMbxPvdrUIDs.TabIndex = 7
        Me.lblSecMbxPvdrUIDs.Tag = resources.GetString("lblSecMbxPvdrUIDs.Tag")
        Me.lblSecMbxPvdrUIDs.Values.Text = "%SecondaryMailboxProviderUID%"
        '
        'lblPriMbxOAEnabled
        '
        Me.lblPriMbxOAEnabled.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.lblPriMbxOAEnabled.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblPriMbxOAEnabled.Location = New System.Drawing.Point(0, 108)
        Me.lblPriMbxOAEnabled.MinimumSize = New System.Drawing.Size(0, 18)
        Me.lblPriMbxOAEnabled.Name = "lblPriMbxOAEnabled"
        Me.lblPriMbxOAEnabled.Size = New System.Drawing.Size(218, 18)
        Me.lblPriMbxOAEnabled.TabIndex = 6
        Me.lblPriMbxOAEnabled.Tag = "This token will be replaced with a numeric value [0 or 1] indicating whether the " & _
    "Exchange Mailbox in this profile will connect using Outlook Anywhere (aka RPC ov" & _
    "er HTTPS).  1=Yes; 0=No"
        Me.lblPriMbxOAEnabled.Values.Text = "%PrimaryMailboxOutlookAnywhereEnabled%"
        '
        'lblPriMbxCached
        '
        Me.lblPriMbxCached.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.lblPriMbxCached.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblPriMbxCached.Location = New System.Drawing.Point(0, 90)
        Me.lblPriMbxCached.MinimumSize = New System.Drawing.Size(0, 18)
        Me.lblPriMbxCached.Name = "lblPriMbxCached"
        Me.lblPriMbxCached.Size = New System.Drawing.Size(218, 18)
        Me.lblPriMbxCached.TabIndex = 5
        Me.lblPriMbxCached.Tag = "This token will be replaced with a numeric value [0 or 1] that identifies whether " & _
    "Cached Mode is enabled.  1=Yes; 0=No"
        Me.lblPriMbxCached.Values.Text = "%PrimaryMailboxCachedModeEnabled%"
        '
        'lblPriMbxX500
        '
        Me.lblPriMbxX500.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.lblPriMbxX500.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblPriMbxX500.Location = New System.Drawing.Point(0, 72)
        Me.lblPriMbxX500.MinimumSize = New System.Drawing.Size(0, 18)
        Me.lblPriMbxX500.Name = "lblPriMbxX500"
        Me.lblPriMbxX500.Size = New System.Drawing.Size(218, 18)
        Me.lblPriMbxX500.TabIndex = 4
        Me.lblPriMbxX500.Tag = resources.GetString("lblPriMbxX500.Tag")
        Me.lblPriMbxX500.Values.Text = "%PrimaryMailboxX500%"
        '
        'lblPriMbxPvdrUID
        '
        Me.lblPriMbxPvdrUID.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.lblPriMbxPvdrUID.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblPriMbxPvdrUID.Location = New System.Drawing.Point(0, 54)
        Me.lblPriMbxPvdrUID.MinimumSize = New System.Drawing.Size(0, 18)
        Me.lblPriMbxPvdrUID.Name = "lblPriMbxPvdrUID"
        Me.lblPriMbxPvdrUID.Size = New System.Drawing.Size(218, 18)
        Me.lblPriMbxPvdrUID.TabIndex = 3
        Me.lblPriMbxPvdrUID.Tag = resources.GetString("lblPriMbxPvdrUID.Tag")
        Me.lblPriMbxPvdrUID.Values.Text = "%PrimaryMailboxProviderUID%"
        '
        'lblPriMbxSvcUID
        '
        Me.lblPriMbxSvcUID.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.lblPriMbxSvcUID.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblPriMbxSvcUID.Location = New System.Drawing.Point(0, 36)
        Me.lblPriMbxSvcUID.MinimumSize = New System.Drawing.Size(0, 18)
        Me.lblPriMbxSvcUID.Name = "lblPriMbxSvcUID"
        Me.lblPriMbxSvcUID.Size = New System.Drawing.Size(218, 18)
        Me.lblPriMbxSvcUID.TabIndex = 2
        Me.lblPriMbxSvcUID.Tag = resources.GetString("lblPriMbxSvcUID.Tag")
        Me.lblPriMbxSvcUID.Values.Text = "%PrimaryMailboxServiceUID%"
        '
        'lblGlobalSectionID
        '
        Me.lblGlobalSectionID.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.lblGlobalSectionID.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblGlobalSectionID.Location = New System.Drawing.Point(0, 18)
        Me.lblGlobalSectionID.MinimumSize = New System.Drawing.Size(0, 18)
        Me.lblGlobalSectionID.Name = "lblGlobalSectionID"
        Me.lblGlobalSectionID.Size = New System.Drawing.Size(218, 18)
        Me.lblGlobalSectionID.TabIndex = 1
        Me.lblGlobalSectionID.Tag = resources.GetString("lblGlobalSectionID.Tag")
        Me.lblGlobalSectionID.Values.Text = "%GlobalSectionUID%"
        '
        'lblProfileName
        '
        Me.lblProfileName.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.lblProfileName.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblProfileName.Location = New System.Drawing.Point(0, 0)
        Me.lblProfileName.MinimumSize = New System.Drawing.Size(0, 18)
        Me.lblProfileName.Name = "lblProfileName"
        Me.lblProfileName.Size = New System.Drawing.Size(218, 18)
        Me.lblProfileName.TabIndex = 0
        Me.lblProfileName.Tag = "This token will be replaced with the name of the Outlook Profile that is currently" & _
    " being analyzed."
        Me.lblProfileName.Values.Text = "%ProfileName%"
        '
        'lblSecMbxsUpdatedPvdrUIDs
        '
        Me.lblSecMbxsUpdatedPvdrUIDs.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.lblSecMbxsUpdatedPvdrUIDs.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblSecMbxsUpdatedPvdrUIDs.Location = New System.Drawing.Point(0, 360)
        Me.lblSecMbxsUpdatedPvdrUIDs.MinimumSize = New System.Drawing.Size(0, 18)
        Me.lblSecMbxsUpdatedPvdrUIDs.Name = "lblSecMbxsUpdatedPvdrUIDs"
        Me.lblSecMbxsUpdatedPvdrUIDs.Size = New System.Drawing.Size(218, 18)
        Me.lblSecMbxsUpdatedPvdrUIDs.TabIndex = 20
        Me.lblSecMbxsUpdatedPvdrUIDs.Tag = "This token will be replaced with a semicolon (;) separated list of 32 character va" & _
    "lues, each of which represent a Provider Entry of a secondary mailbox that WAS u" & _
    "pdated by ProfileManager.exe"
        Me.lblSecMbxsUpdatedPvdrUIDs.Values.Text = "%SecondaryMailboxesUpdatedProviderUIDs%"
        '
        'lblSecMbxsWillUpdateUIDs
        '
        Me.lblSecMbxsWillUpdateUIDs.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.lblSecMbxsWillUpdateUIDs.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblSecMbxsWillUpdateUIDs.Location = New System.Drawing.Point(0, 342)
        Me.lblSecMbxsWillUpdateUIDs.MinimumSize = New System.Drawing.Size(0, 18)
        Me.lblSecMbxsWillUpdateUIDs.Name = "lblSecMbxsWillUpdateUIDs"
        Me.lblSecMbxsWillUpdateUIDs.Size = New System.Drawing.Size(218, 18)
        Me.lblSecMbxsWillUpdateUIDs.TabIndex = 19
        Me.lblSecMbxsWillUpdateUIDs.Tag = "This token will be updated with a semicolon (;) separated list of 32 character va" & _
    "lues, each of which is a Provider Entry of a secondary mailbox that WILL be upda" & _
    "ted by ProfileManager.exe."
        Me.lblSecMbxsWillUpdateUIDs.Values.Text = "%SecondaryMailboxesWillUpdateProviderUIDs%"
        '
        'copyPrimaryMailboxWillUpdate
        '
        Me.copyPrimaryMailboxWillUpdate.Cursor = System.Windows.Forms.Cursors.Hand
        Me.copyPrimaryMailboxWillUpdate.Dock = System.Windows.Forms.DockStyle.Top
        Me.copyPrimaryMailboxWillUpdate.Location = New System.Drawing.Point(0, 306)
        Me.copyPrimaryMailboxWillUpdate.Name = "copyPrimaryMailboxWillUpdate"
        Me.copyPrimaryMailboxWillUpdate.Size = New System.Drawing.Size(27, 18)
        Me.copyPrimaryMailboxWillUpdate.TabIndex = 17
        Me.copyPrimaryMailboxWillUpdate.Tag = "%PrimaryMailboxWillUpdate%"
        Me.copyPrimaryMailboxWillUpdate.Values.Image = CType(resources.GetObject("copyPrimaryMailboxWillUpdate.Values.Image"), System.Drawing.Image)
        Me.copyPrimaryMailboxWillUpdate.Values.Text = " "
        '
        'copyLogsPath
        '
        Me.copyLogsPath.Cursor = System.Windows.Forms.Cursors.Hand
        Me.copyLogsPath.Dock = System.Windows.Forms.DockStyle.Top
        Me.copyLogsPath.Location = New System.Drawing.Point(0, 270)
        Me.copyLogsPath.Name = "copyLogsPath"
        Me.copyLogsPath.Size = New System.Drawing.Size(27, 18)
        Me.copyLogsPath.TabIndex = 15
        Me.copyLogsPath.Tag = "%LogsPath%"
        Me.copyLogsPath.Values.Image = CType(resources.GetObject("copyLogsPath.Values.Image"), System.Drawing.Image)
        Me.copyLogsPath.Values.Text = " "
        '
        'lblSecMbxsUpdatedX500
        '
        Me.lblSecMbxsUpdatedX500.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.lblSecMbxsUpdatedX500.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblSecMbxsUpdatedX500.Location = New System.Drawing.Point(0, 396)
        Me.lblSecMbxsUpdatedX500.MinimumSize = New System.Drawing.Size(0, 18)
        Me.lblSecMbxsUpdatedX500.Name = "lblSecMbxsUpdatedX500"
        Me.lblSecMbxsUpdatedX500.Size = New System.Drawing.Size(218, 18)
        Me.lblSecMbxsUpdatedX500.TabIndex = 22
        Me.lblSecMbxsUpdatedX500.Tag = "This token will be replaced with a semicolon (;) separated list of values, each o" & _
    "f which represent an X500 address of a secondary mailbox that WAS updated by Pro" & _
    "fileManager.exe"
        Me.lblSecMbxsUpdatedX500.Values.Text = "%SecondaryMailboxesUpdatedX500%"
        '
        'lblSecMbxsWillUpdateX500s
        '
        Me.lblSecMbxsWillUpdateX500s.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.lblSecMbxsWillUpdateX500s.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblSecMbxsWillUpdateX500s.Location = New System.Drawing.Point(0, 378)
        Me.lblSecMbxsWillUpdateX500s.MinimumSize = New System.Drawing.Size(0, 18)
        Me.lblSecMbxsWillUpdateX500s.Name = "lblSecMbxsWillUpdateX500s"
        Me.lblSecMbxsWillUpdateX500s.Size = New System.Drawing.Size(218, 18)
        Me.lblSecMbxsWillUpdateX500s.TabIndex = 21
        Me.lblSecMbxsWillUpdateX500s.Tag = "This token will be updated with a semicolon (;) separated list of values, each of" & _
    " which is an X500 address of a secondary mailbox that WILL be updated by Profile" & _
    "Manager.exe."
        Me.lblSecMbxsWillUpdateX500s.Values.Text = "%SecondaryMailboxesWillUpdateX500%"
        '
        'copySecondaryMailboxesUpdatedX500
        '
        Me.copySecondaryMailboxesUpdatedX500.Cursor = System.Windows.Forms.Cursors.Hand
        Me.copySecondaryMailboxesUpdatedX500.Dock = System.Windows.Forms.DockStyle.Top
        Me.copySecondaryMailboxesUpdatedX500.Location = New System.Drawing.Point(0, 396)
        Me.copySecondaryMailboxesUpdatedX500.Name = "copySecondaryMailboxesUpdatedX500"
        Me.copySecondaryMailboxesUpdatedX500.Size = New System.Drawing.Size(27, 18)
        Me.copySecondaryMailboxesUpdatedX500.TabIndex = 22
        Me.copySecondaryMailboxesUpdatedX500.Tag = "%SecondaryMailboxesUpdatedX500%"
        Me.copySecondaryMailboxesUpdatedX500.Values.Image = CType(resources.GetObject("copySecondaryMailboxesUpdatedX500.Values.Image"), System.Drawing.Image)
        Me.copySecondaryMailboxesUpdatedX500.Values.Text = " "
        '
        'copySecondaryMailboxesWillUpdateX500
        '
        Me.copySecondaryMailboxesWillUpdateX500.Cursor = System.Windows.Forms.Cursors.Hand
        Me.copySecondaryMailboxesWillUpdateX500.Dock = System.Windows.Forms.DockStyle.Top
        Me.copySecondaryMailboxesWillUpdateX500.Location = New System.Drawing.Point(0, 378)
        Me.copySecondaryMailboxesWillUpdateX500.Name = "copySecondaryMailboxesWillUpdateX500"
        Me.copySecondaryMailboxesWillUpdateX500.Size = New System.Drawing.Size(27, 18)
        Me.copySecondaryMailboxesWillUpdateX500.TabIndex = 21
        Me.copySecondaryMailboxesWillUpdateX500.Tag = "%SecondaryMailboxesWillUpdateX500%"
        Me.copySecondaryMailboxesWillUpdateX500.Values.Image = CType(resources.GetObject("copySecondaryMailboxesWillUpdateX500.Values.Image"), System.Drawing.Image)
        Me.copySecondaryMailboxesWillUpdateX500.Values.Text = " "
        '
        'pnlTokens
        '
        Me.pnlTokens.Controls.Add(Me.lblPrimaryMailboxServer)
        Me.pnlTokens.Controls.Add(Me.lblSecMbxsUpdatedX500)
        Me.pnlTokens.Controls.Add(Me.lblSecMbxsWillUpdateX500s)
        Me.pnlTokens.Controls.Add(Me.lblSecMbxsUpdatedPvdrUIDs)
        Me.pnlTokens.Controls.Add(Me.lblSecMbxsWillUpdateUIDs)
        Me.pnlTokens.Controls.Add(Me.lblPriMbxWasUpdated)
        Me.pnlTokens.Controls.Add(Me.lblPriMbxWillUpdate)
        Me.pnlTokens.Controls.Add(Me.lblProfMgrPath)
        Me.pnlTokens.Controls.Add(Me.lblLogsPath)
        Me.pnlTokens.Controls.Add(Me.lblOSTFile)
        Me.pnlTokens.Controls.Add(Me.lblOutlookVersion)
        Me.pnlTokens.Controls.Add(Me.lblServiceNames)
        Me.pnlTokens.Controls.Add(Me.lblPstFileNames)
        Me.pnlTokens.Controls.Add(Me.lblPstPvdrUIDs)
        Me.pnlTokens.Controls.Add(Me.lblPstSvcUIDs)
        Me.pnlTokens.Controls.Add(Me.lblSecMbxX500s)
        Me.pnlTokens.Controls.Add(Me.lblSecMbxPvdrUIDs)
        Me.pnlTokens.Controls.Add(Me.lblPriMbxOAEnabled)
        Me.pnlTokens.Controls.Add(Me.lblPriMbxCached)
        Me.pnlTokens.Controls.Add(Me.lblPriMbxX500)
        Me.pnlTokens.Controls.Add(Me.lblPriMbxPvdrUID)
        Me.pnlTokens.Controls.Add(Me.lblPriMbxSvcUID)
        Me.pnlTokens.Controls.Add(Me.lblGlobalSectionID)
        Me.pnlTokens.Controls.Add(Me.lblProfileName)
        Me.pnlTokens.Location = New System.Drawing.Point(54, 35)
        Me.pnlTokens.Name = "pnlTokens"
        Me.pnlTokens.Size = New System.Drawing.Size(218, 431)
        Me.pnlTokens.StateCommon.Color1 = System.Drawing.Color.White
        Me.pnlTokens.TabIndex = 1
        '
        'pnlCopy
        '
        Me.pnlCopy.Controls.Add(Me.copyPrimaryMbxServer)
        Me.pnlCopy.Controls.Add(Me.copySecondaryMailboxesUpdatedX500)
        Me.pnlCopy.Controls.Add(Me.copySecondaryMailboxesWillUpdateX500)
        Me.pnlCopy.Controls.Add(Me.copySecondaryMailboxesUpdatedProviderUIDs)
        Me.pnlCopy.Controls.Add(Me.copySecondaryMailboxesWillUpdateProviderUIDs)
        Me.pnlCopy.Controls.Add(Me.copyPrimaryMailboxWasUpdated)
        Me.pnlCopy.Controls.Add(Me.copyPrimaryMailboxWillUpdate)
        Me.pnlCopy.Controls.Add(Me.copyProfileManagerPath)
        Me.pnlCopy.Controls.Add(Me.copyLogsPath)
        Me.pnlCopy.Controls.Add(Me.copyOSTFile)
        Me.pnlCopy.Controls.Add(Me.copyOutlookVersion)
        Me.pnlCopy.Controls.Add(Me.copyServiceNames)
        Me.pnlCopy.Controls.Add(Me.copyPstFileNames)
        Me.pnlCopy.Controls.Add(Me.copyPstProviderUIDs)
        Me.pnlCopy.Controls.Add(Me.copyPstServiceUIDs)
        Me.pnlCopy.Controls.Add(Me.copySecondaryMailboxX500s)
        Me.pnlCopy.Controls.Add(Me.copySecondaryMailboxProviderUID)
        Me.pnlCopy.Controls.Add(Me.copyPrimaryMailboxOutlookAnywhereEnabled)
        Me.pnlCopy.Controls.Add(Me.copyPrimaryMailboxCachedModeEnabled)
        Me.pnlCopy.Controls.Add(Me.copyPrimaryMailboxX500)
        Me.pnlCopy.Controls.Add(Me.copyPrimaryMailboxProviderUID)
        Me.pnlCopy.Controls.Add(Me.copyPrimaryMailboxServiceUID)
        Me.pnlCopy.Controls.Add(Me.copyGlobalSectionUID)
        Me.pnlCopy.Controls.Add(Me.copyProfileName)
        Me.pnlCopy.Location = New System.Drawing.Point(29, 35)
        Me.pnlCopy.Name = "pnlCopy"
        Me.pnlCopy.Size = New System.Drawing.Size(27, 432)
        Me.pnlCopy.StateCommon.Color1 = System.Drawing.Color.White
        Me.pnlCopy.TabIndex = 0
        '
        'lblPrimaryMailboxServer
        '
        Me.lblPrimaryMailboxServer.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.lblPrimaryMailboxServer.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblPrimaryMailboxServer.Location = New System.Drawing.Point(0, 414)
        Me.lblPrimaryMailboxServer.MinimumSize = New System.Drawing.Size(0, 18)
        Me.lblPrimaryMailboxServer.Name = "lblPrimaryMailboxServer"
        Me.lblPrimaryMailboxServer.Size = New System.Drawing.Size(218, 18)
        Me.lblPrimaryMailboxServer.TabIndex = 23
        Me.lblPrimaryMailboxServer.Tag = "This token will be replaced with the Exchange Server used by the Primary Mailbox."
        Me.lblPrimaryMailboxServer.Values.Text = "%PrimaryMbxServername%"
        '
        'copyPrimaryMbxServer
        '
        Me.copyPrimaryMbxServer.Cursor = System.Windows.Forms.Cursors.Hand
        Me.copyPrimaryMbxServer.Dock = System.Windows.Forms.DockStyle.Top
        Me.copyPrimaryMbxServer.Location = New System.Drawing.Point(0, 414)
        Me.copyPrimaryMbxServer.Name = "copyPrimaryMbxServer"
        Me.copyPrimaryMbxServer.Size = New System.Drawing.Size(27, 18)
        Me.copyPrimaryMbxServer.TabIndex = 23
        Me.copyPrimaryMbxServer.Tag = "%PrimaryMbxServername%"
        Me.copyPrimaryMbxServer.Values.Image = CType(resources.GetObject("KryptonLabel3.Values.Image"), System.Drawing.Image)
        Me.copyPrimaryMbxServer.Values.Text = " "
        '
        'frmScriptParameters
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(291, 576)
        Me.Controls.Add(Me.pnlCopy)
        Me.Controls.Add(Me.pnlTokens)
        Me.Controls.Add(Me.lblDesc)
        Me.Controls.Add(Me.KryptonWrapLabel14)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmScriptParameters"
        Me.Text = "Script Parameters"
        CType(Me.pnlTokens, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlTokens.ResumeLayout(False)
        Me.pnlTokens.PerformLayout()
        CType(Me.pnlCopy, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlCopy.ResumeLayout(False)
        Me.pnlCopy.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents copySecondaryMailboxesUpdatedProviderUIDs As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents copySecondaryMailboxesWillUpdateProviderUIDs As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents copyPrimaryMailboxWasUpdated As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents copyProfileManagerPath As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents copyPstFileNames As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents copyServiceNames As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents copyOutlookVersion As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents copyOSTFile As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents copySecondaryMailboxProviderUID As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents copySecondaryMailboxX500s As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents copyPstServiceUIDs As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents copyPstProviderUIDs As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents copyPrimaryMailboxProviderUID As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents copyPrimaryMailboxX500 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents copyPrimaryMailboxCachedModeEnabled As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents copyPrimaryMailboxOutlookAnywhereEnabled As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents copyProfileName As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents copyGlobalSectionUID As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents copyPrimaryMailboxServiceUID As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents KryptonWrapLabel14 As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
    Friend WithEvents lblDesc As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
    Friend WithEvents lblPriMbxWasUpdated As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lblPriMbxWillUpdate As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lblProfMgrPath As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lblLogsPath As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lblOSTFile As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lblOutlookVersion As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lblServiceNames As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lblPstFileNames As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lblPstPvdrUIDs As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lblPstSvcUIDs As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lblSecMbxX500s As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lblSecMbxPvdrUIDs As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lblPriMbxOAEnabled As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lblPriMbxCached As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lblPriMbxX500 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lblPriMbxPvdrUID As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lblPriMbxSvcUID As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lblGlobalSectionID As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lblProfileName As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lblSecMbxsUpdatedPvdrUIDs As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lblSecMbxsWillUpdateUIDs As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents copyPrimaryMailboxWillUpdate As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents copyLogsPath As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lblSecMbxsUpdatedX500 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lblSecMbxsWillUpdateX500s As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents copySecondaryMailboxesUpdatedX500 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents copySecondaryMailboxesWillUpdateX500 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents pnlTokens As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Friend WithEvents pnlCopy As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Friend WithEvents lblPrimaryMailboxServer As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents copyPrimaryMbxServer As ComponentFactory.Krypton.Toolkit.KryptonLabel
End Class
