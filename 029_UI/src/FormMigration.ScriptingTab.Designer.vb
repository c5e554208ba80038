Imports System.ComponentModel
Partial Class FormMigration
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart8()
        Dim ScriptEvent1 As PowershellScriptExcecutor.ScriptEvent = New PowershellScriptExcecutor.ScriptEvent()
        Dim ScriptVariable18 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable19 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable20 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable21 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptEvent2 As PowershellScriptExcecutor.ScriptEvent = New PowershellScriptExcecutor.ScriptEvent()
        Dim ScriptVariable22 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable23 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable24 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable25 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable26 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable27 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable28 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable29 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable30 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable31 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable32 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable33 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable34 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptEvent3 As PowershellScriptExcecutor.ScriptEvent = New PowershellScriptExcecutor.ScriptEvent()
        Dim ScriptVariable35 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable36 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable37 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptEvent4 As PowershellScriptExcecutor.ScriptEvent = New PowershellScriptExcecutor.ScriptEvent()
        Dim ScriptVariable38 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable39 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptEvent5 As PowershellScriptExcecutor.ScriptEvent = New PowershellScriptExcecutor.ScriptEvent()
        Dim ScriptVariable40 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable41 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable42 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable43 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable44 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptEvent6 As PowershellScriptExcecutor.ScriptEvent = New PowershellScriptExcecutor.ScriptEvent()
        Dim ScriptVariable45 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable46 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable47 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptEvent7 As PowershellScriptExcecutor.ScriptEvent = New PowershellScriptExcecutor.ScriptEvent()
        Dim ScriptVariable48 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable49 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable50 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable51 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable52 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable53 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable54 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable55 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable56 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable57 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable58 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable59 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable60 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptEvent8 As PowershellScriptExcecutor.ScriptEvent = New PowershellScriptExcecutor.ScriptEvent()
        Dim ScriptVariable61 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable62 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable63 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim ScriptVariable64 As PowershellScriptExcecutor.ScriptVariable = New PowershellScriptExcecutor.ScriptVariable()
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraTab5 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab6 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab7 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab8 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim ultraToolTipInfo2 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Cancel Changes", Infragistics.Win.ToolTipImage.[Default], Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim ultraToolTipInfo4 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Save Changes", Infragistics.Win.ToolTipImage.[Default], Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim ultraToolTipInfo12 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Cancel Changes", Infragistics.Win.ToolTipImage.[Default], Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim ultraToolTipInfo14 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Save Changes", Infragistics.Win.ToolTipImage.[Default], Nothing, Infragistics.Win.DefaultableBoolean.[Default])
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMigration))
        Me.ConfigSettingsManager1.SetPropertyNames(Me.ChkCreateLinkEdMailboxesEx2007, New String() {"checked"})
        Me.ChkCreateLinkEdMailboxesEx2007.Size = New System.Drawing.Size(487, 27)
        Me.ChkCreateLinkEdMailboxesEx2007.TabIndex = 3
        Me.ChkCreateLinkEdMailboxesEx2007.Text = "Create Linked mailboxes for target recipients (This will disable the target Window" & _
    "s account)"
        Me.ChkCreateLinkEdMailboxesEx2007.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        Me.ChkCreateLinkEdMailboxesEx2007.Visible = False
        '
        'ChkCreateAssociatedExternalAccount
        '
        Me.ChkCreateAssociatedExternalAccount.BackColor = System.Drawing.Color.Transparent
        Me.ChkCreateAssociatedExternalAccount.BackColorInternal = System.Drawing.Color.Transparent
        Me.ConfigSettingsManager1.SetControlGroup(Me.ChkCreateAssociatedExternalAccount, "FrmMig")
        Me.ConfigSettingsManager1.SetEnabled(Me.ChkCreateAssociatedExternalAccount, True)
        Me.ChkCreateAssociatedExternalAccount.Enabled = False
        Me.ConfigSettingsManager1.SetKey(Me.ChkCreateAssociatedExternalAccount, "")
        Me.ChkCreateAssociatedExternalAccount.Location = New System.Drawing.Point(32, 102)
        Me.ChkCreateAssociatedExternalAccount.Name = "ChkCreateAssociatedExternalAccount"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.ChkCreateAssociatedExternalAccount, New String() {"checked"})
        Me.ChkCreateAssociatedExternalAccount.Size = New System.Drawing.Size(530, 29)
        Me.ChkCreateAssociatedExternalAccount.TabIndex = 2
        Me.ChkCreateAssociatedExternalAccount.Text = "Set targets as Associated External mailboxes (This will disable the target windows" & _
    " account) "
        Me.ChkCreateAssociatedExternalAccount.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI
        '
        'UltraTabPageControl22
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraTabPageControl22, "")
        Me.UltraTabPageControl22.Controls.Add(Me.ScriptPickerControl)
        Me.UltraTabPageControl22.Controls.Add(Me.KryptonLinkLabel1)
        Me.UltraTabPageControl22.Controls.Add(Me.KryptonWrapLabel1)
        Me.UltraTabPageControl22.Controls.Add(Me.UltraTabControl4)
        Me.UltraTabPageControl22.Controls.Add(Me.grpScriptingTargetLevel)
        Me.UltraTabPageControl22.Controls.Add(Me.grpScriptingSourceLevel)
        Me.UltraTabPageControl22.Controls.Add(Me.lblScriptingDescription)
        Me.UltraTabPageControl22.Controls.Add(Me.lblScriptingAccessLevelSource)
        Me.UltraTabPageControl22.Controls.Add(Me.KryptonLabel7)
        Me.UltraTabPageControl22.Controls.Add(Me.KryptonLabel8)
        Me.UltraTabPageControl22.Controls.Add(Me.lblScriptingAccessLevelTarget)
        Me.UltraTabPageControl22.Controls.Add(Me.KryptonLabel6)
        Me.UltraTabPageControl22.Controls.Add(Me.btnScriptingSourceAccessLevel)
        Me.UltraTabPageControl22.Controls.Add(Me.btnScriptingTargetAccessLevel)
        Me.UltraTabPageControl22.Controls.Add(Me.btnClearEventPackage)
        Me.UltraTabPageControl22.Controls.Add(Me.btnSaveEventPackage)
        Me.UltraTabPageControl22.Controls.Add(Me.btnLoadEventPackage)
        Me.UltraTabPageControl22.Controls.Add(Me.KryptonWrapLabel2)
        Me.ConfigSettingsManager1.SetKey(Me.UltraTabPageControl22, "")
        Me.UltraTabPageControl22.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl22.Name = "UltraTabPageControl22"
        Me.UltraTabPageControl22.Padding = New System.Windows.Forms.Padding(7)
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraTabPageControl22, CType(Nothing, String()))
        Me.UltraTabPageControl22.Size = New System.Drawing.Size(689, 367)
        '
        'ScriptPickerControl
        '
        Me.ScriptPickerControl.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ConfigSettingsManager1.SetControlGroup(Me.ScriptPickerControl, "")
        ScriptVariable18.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.Low
        ScriptVariable18.Description = "This variable will contain the batch name which is also seen in the titlebar of t" & _
    "he batch console after it starts."
        ScriptVariable18.Name = "batchID"
        ScriptVariable18.Value = Nothing
        ScriptVariable18.VariableType = "System.String"
        ScriptVariable19.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.Low
        ScriptVariable19.Description = "This variable will contain the full filesystem path to the current batch folder." & _
    ""
        ScriptVariable19.Name = "batchPath"
        ScriptVariable19.Value = Nothing
        ScriptVariable19.VariableType = "System.String"
        ScriptVariable20.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.Low
        ScriptVariable20.Description = "This variable will be the count of the mailboxes that have been selected for migr" & _
    "ation in this batch."
        ScriptVariable20.Name = "countMailboxes"
        ScriptVariable20.Value = Nothing
        ScriptVariable20.VariableType = "System.Int32"
        ScriptVariable21.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.Low
        ScriptVariable21.Description = "This variable is read by the batch console upon the scripts return.  If this valu" & _
    "e is TRUE, the batch will be paused and no mailboxes will be started.  The defaul" & _
    "t value of this variable is FALSE"
        ScriptVariable21.Name = "cancelStart"
        ScriptVariable21.Value = Nothing
        ScriptVariable21.VariableType = "System.Boolean"
        ScriptEvent1.AppVariables.Add(ScriptVariable18)
        ScriptEvent1.AppVariables.Add(ScriptVariable19)
        ScriptEvent1.AppVariables.Add(ScriptVariable20)
        ScriptEvent1.AppVariables.Add(ScriptVariable21)
        ScriptEvent1.EventDescription = resources.GetString("ScriptEvent1.EventDescription")
        ScriptEvent1.EventEnabled = Nothing
        ScriptEvent1.EventID = "PreBatchStart"
        ScriptEvent1.EventName = "Before Batch Start"
        ScriptEvent1.EventScript = Nothing
        ScriptEvent1.EventTrigger = PowershellScriptExcecutor.EventTriggerType.BeforeEvent
        ScriptEvent1.MinimumScriptLevel = PowershellScriptExcecutor.ScriptingLevels.Low
        ScriptVariable22.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.Low
        ScriptVariable22.Description = resources.GetString("ScriptVariable5.Description")
        ScriptVariable22.Name = "srcMbxInfo"
        ScriptVariable22.Value = Nothing
        ScriptVariable22.VariableType = "System.Collections.Hashtable"
        ScriptVariable23.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.Low
        ScriptVariable23.Description = resources.GetString("ScriptVariable6.Description")
        ScriptVariable23.Name = "dstMbxInfo"
        ScriptVariable23.Value = Nothing
        ScriptVariable23.VariableType = "System.Collections.Hashtable"
        ScriptVariable24.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.Low
        ScriptVariable24.Description = resources.GetString("ScriptVariable7.Description")
        ScriptVariable24.Name = "cancelMigration"
        ScriptVariable24.Value = Nothing
        ScriptVariable24.VariableType = "System.Boolean"
        ScriptVariable25.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.Medium
        ScriptVariable25.Description = resources.GetString("ScriptVariable8.Description")
        ScriptVariable25.Name = "srcUserProps"
        ScriptVariable25.Value = Nothing
        ScriptVariable25.VariableType = "System.Collection.Hashtable"
        ScriptVariable26.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.Medium
        ScriptVariable26.Description = resources.GetString("ScriptVariable9.Description")
        ScriptVariable26.Name = "dstUserProps"
        ScriptVariable26.Value = Nothing
        ScriptVariable26.VariableType = "System.Collections.Hashtable"
        ScriptVariable27.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.High
        ScriptVariable27.Description = "This variable is a live reference to the source Active Directory User object sele" & _
    "cted for migration and is only present for an on-premises user."
        ScriptVariable27.Name = "srcDirEntry"
        ScriptVariable27.Value = Nothing
        ScriptVariable27.VariableType = "System.DirectoryServices.DirectoryEntry"
        ScriptVariable28.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.High
        ScriptVariable28.Description = "This variable is a live reference to the target Active Directory User object selec" & _
    "ted for migration and is only present for an on-premises user."
        ScriptVariable28.Name = "dstDirEntry"
        ScriptVariable28.Value = Nothing
        ScriptVariable28.VariableType = "System.DirectoryServices.DirectoryEntry"
        ScriptVariable29.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.High
        ScriptVariable29.Description = resources.GetString("ScriptVariable12.Description")
        ScriptVariable29.Name = "srcO365exo"
        ScriptVariable29.Value = Nothing
        ScriptVariable29.VariableType = "EllerixEXOProxyScriptRunner"
        ScriptVariable30.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.High
        ScriptVariable30.Description = resources.GetString("ScriptVariable13.Description")
        ScriptVariable30.Name = "srcO365mso"
        ScriptVariable30.Value = Nothing
        ScriptVariable30.VariableType = "EllerixMSOProxyScriptRunner"
        ScriptVariable31.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.High
        ScriptVariable31.Description = resources.GetString("ScriptVariable14.Description")
        ScriptVariable31.Name = "dstO365exo"
        ScriptVariable31.Value = Nothing
        ScriptVariable31.VariableType = "EllerixEXOProxyScriptRunner"
        ScriptVariable32.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.High
        ScriptVariable32.Description = resources.GetString("ScriptVariable15.Description")
        ScriptVariable32.Name = "dstO365mso"
        ScriptVariable32.Value = Nothing
        ScriptVariable32.VariableType = "EllerixMSOProxyScriptRunner"
        ScriptVariable33.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.Low
        ScriptVariable33.Description = "This variable will contain a string that identifies the state of the mailbox." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "The possible va" & _
    "lues are:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "- Cutover" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "- Backfill"
        ScriptVariable33.Name = "mbxState"
        ScriptVariable33.Value = Nothing
        ScriptVariable33.VariableType = "System.String"
        ScriptVariable34.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.Low
        ScriptVariable34.Description = "This variable will be set to TRUE if the current migration is a Dry-Run migratio" & _
    "n." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Otherwise it will be FALSE, indicating a production migration is occurring."
        ScriptVariable34.Name = "isDryRun"
        ScriptVariable34.Value = Nothing
        ScriptVariable34.VariableType = "System.Boolean"
        ScriptEvent2.AppVariables.Add(ScriptVariable22)
        ScriptEvent2.AppVariables.Add(ScriptVariable23)
        ScriptEvent2.AppVariables.Add(ScriptVariable24)
        ScriptEvent2.AppVariables.Add(ScriptVariable25)
        ScriptEvent2.AppVariables.Add(ScriptVariable26)
        ScriptEvent2.AppVariables.Add(ScriptVariable27)
        ScriptEvent2.AppVariables.Add(ScriptVariable28)
        ScriptEvent2.AppVariables.Add(ScriptVariable29)
        ScriptEvent2.AppVariables.Add(ScriptVariable30)
        ScriptEvent2.AppVariables.Add(ScriptVariable31)
        ScriptEvent2.AppVariables.Add(ScriptVariable32)
        ScriptEvent2.AppVariables.Add(ScriptVariable33)
        ScriptEvent2.AppVariables.Add(ScriptVariable34)
        ScriptEvent2.EventDescription = resources.GetString("ScriptEvent2.EventDescription")
        ScriptEvent2.EventEnabled = Nothing
        ScriptEvent2.EventID = "PreMailboxStart"
        ScriptEvent2.EventName = "Before Mailbox Start"
        ScriptEvent2.EventScript = Nothing
        ScriptEvent2.EventTrigger = PowershellScriptExcecutor.EventTriggerType.BeforeEvent
        ScriptEvent2.MinimumScriptLevel = PowershellScriptExcecutor.ScriptingLevels.Low
        ScriptVariable35.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.Low
        ScriptVariable35.Description = resources.GetString("ScriptVariable18.Description")
        ScriptVariable35.Name = "mbxInfo"
        ScriptVariable35.Value = Nothing
        ScriptVariable35.VariableType = "System.Collections.Hashtable"
        ScriptVariable36.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.Medium
        ScriptVariable36.Description = resources.GetString("ScriptVariable19.Description")
        ScriptVariable36.Name = "mbxUtils"
        ScriptVariable36.Value = Nothing
        ScriptVariable36.VariableType = "EllerixScripting.MapiStoreUtils"
        ScriptVariable37.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.Low
        ScriptVariable37.Description = resources.GetString("ScriptVariable20.Description")
        ScriptVariable37.Name = "itemPropNames"
        ScriptVariable37.Value = Nothing
        ScriptVariable37.VariableType = "System.Collections.Hashset"
        ScriptEvent3.AppVariables.Add(ScriptVariable35)
        ScriptEvent3.AppVariables.Add(ScriptVariable36)
        ScriptEvent3.AppVariables.Add(ScriptVariable37)
        ScriptEvent3.EventDescription = "This event occurs just after opening source the mailbox store.  This event can be" & _
    " used to query information about the mailbox or to perform some limited actions " & _
    "to the mailbox."
        ScriptEvent3.EventEnabled = Nothing
        ScriptEvent3.EventID = "OpenSourceMailboxStore"
        ScriptEvent3.EventName = "After open source mailbox store"
        ScriptEvent3.EventScript = Nothing
        ScriptEvent3.EventTrigger = PowershellScriptExcecutor.EventTriggerType.BeforeEvent
        ScriptEvent3.MinimumScriptLevel = PowershellScriptExcecutor.ScriptingLevels.Medium
        ScriptVariable38.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.Low
        ScriptVariable38.Description = resources.GetString("ScriptVariable21.Description")
        ScriptVariable38.Name = "mbxInfo"
        ScriptVariable38.Value = Nothing
        ScriptVariable38.VariableType = "System.Collections.Hashtable"
        ScriptVariable39.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.Medium
        ScriptVariable39.Description = resources.GetString("ScriptVariable22.Description")
        ScriptVariable39.Name = "mbxUtils"
        ScriptVariable39.Value = Nothing
        ScriptVariable39.VariableType = "EllerixScripting.MapiStoreUtils"
        ScriptEvent4.AppVariables.Add(ScriptVariable38)
        ScriptEvent4.AppVariables.Add(ScriptVariable39)
        ScriptEvent4.EventDescription = "This event occurs just after opening source the mailbox store.  This event can be" & _
    " used to query information about the mailbox or to perform some limited actions " & _
    "to the mailbox."
        ScriptEvent4.EventEnabled = Nothing
        ScriptEvent4.EventID = "OpenTargetMailboxStore"
        ScriptEvent4.EventName = "After open target mailbox store"
        ScriptEvent4.EventScript = Nothing
        ScriptEvent4.EventTrigger = PowershellScriptExcecutor.EventTriggerType.BeforeEvent
        ScriptEvent4.MinimumScriptLevel = PowershellScriptExcecutor.ScriptingLevels.Medium
        ScriptVariable40.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.Low
        ScriptVariable40.Description = "The folder's display name"
        ScriptVariable40.Name = "folderName"
        ScriptVariable40.Value = Nothing
        ScriptVariable40.VariableType = "System.String"
        ScriptVariable41.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.Low
        ScriptVariable41.Description = "The full path of the folder, starting from the top of the mailbox (the parent of " & _
    "Inbox)."
        ScriptVariable41.Name = "folderPath"
        ScriptVariable41.Value = Nothing
        ScriptVariable41.VariableType = "System.String"
        ScriptVariable42.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.Low
        ScriptVariable42.Description = "If this variable is set to TRUE, the migrator will not copy contents of the folde" & _
    "r to the target folder." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "The default value is FALS" & _
    "E, which allows items to be copied."
        ScriptVariable42.Name = "ignoreContents"
        ScriptVariable42.Value = Nothing
        ScriptVariable42.VariableType = "System.Boolean"
        ScriptVariable43.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.Low
        ScriptVariable43.Description = "If this variable is set to TRUE, permissions from the source folder will not be co" & _
    "pied to the target folder."
        ScriptVariable43.Name = "ignorePermissions"
        ScriptVariable43.Value = Nothing
        ScriptVariable43.VariableType = "System.Boolean"
        ScriptVariable44.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.Low
        ScriptVariable44.Description = resources.GetString("ScriptVariable27.Description")
        ScriptVariable44.Name = "skipFolder"
        ScriptVariable44.Value = Nothing
        ScriptVariable44.VariableType = "System.Boolean"
        ScriptEvent5.AppVariables.Add(ScriptVariable40)
        ScriptEvent5.AppVariables.Add(ScriptVariable41)
        ScriptEvent5.AppVariables.Add(ScriptVariable42)
        ScriptEvent5.AppVariables.Add(ScriptVariable43)
        ScriptEvent5.AppVariables.Add(ScriptVariable44)
        ScriptEvent5.EventDescription = "This event occurs before a folder is opened in the migration process."
        ScriptEvent5.EventEnabled = Nothing
        ScriptEvent5.EventID = "BeforeOpenSourceFolder"
        ScriptEvent5.EventName = "Before open source folder"
        ScriptEvent5.EventScript = Nothing
        ScriptEvent5.EventTrigger = PowershellScriptExcecutor.EventTriggerType.BeforeEvent
        ScriptEvent5.MinimumScriptLevel = PowershellScriptExcecutor.ScriptingLevels.Medium
        ScriptVariable45.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.Low
        ScriptVariable45.Description = resources.GetString("ScriptVariable28.Description")
        ScriptVariable45.Name = "itemProps"
        ScriptVariable45.Value = Nothing
        ScriptVariable45.VariableType = "System.Collections.Hashtable"
        ScriptVariable46.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.Low
        ScriptVariable46.Description = "If this variable is set to TRUE, the migrator will skip this item."
        ScriptVariable46.Name = "skipItem"
        ScriptVariable46.Value = Nothing
        ScriptVariable46.VariableType = "System.Boolean"
        ScriptVariable47.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.High
        ScriptVariable47.Description = resources.GetString("ScriptVariable30.Description")
        ScriptVariable47.Name = "moveItemTo"
        ScriptVariable47.Value = Nothing
        ScriptVariable47.VariableType = "System.String"
        ScriptEvent6.AppVariables.Add(ScriptVariable45)
        ScriptEvent6.AppVariables.Add(ScriptVariable46)
        ScriptEvent6.AppVariables.Add(ScriptVariable47)
        ScriptEvent6.EventDescription = "This event occurs before a source item is copied to the target folder." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "This event can be used to skip items."
        ScriptEvent6.EventEnabled = Nothing
        ScriptEvent6.EventID = "BeforeCopySourceItem"
        ScriptEvent6.EventName = "Before copy source item"
        ScriptEvent6.EventScript = Nothing
        ScriptEvent6.EventTrigger = PowershellScriptExcecutor.EventTriggerType.BeforeEvent
        ScriptEvent6.MinimumScriptLevel = PowershellScriptExcecutor.ScriptingLevels.Medium
        ScriptVariable48.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.Low
        ScriptVariable48.Description = resources.GetString("ScriptVariable31.Description")
        ScriptVariable48.Name = "srcMbxInfo"
        ScriptVariable48.Value = Nothing
        ScriptVariable48.VariableType = "System.Collections.Hashtable"
        ScriptVariable49.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.Low
        ScriptVariable49.Description = resources.GetString("ScriptVariable32.Description")
        ScriptVariable49.Name = "dstMbxInfo"
        ScriptVariable49.Value = Nothing
        ScriptVariable49.VariableType = "System.Collections.Hashtable"
        ScriptVariable50.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.Low
        ScriptVariable50.Description = resources.GetString("ScriptVariable33.Description")
        ScriptVariable50.Name = "cancelMigration"
        ScriptVariable50.Value = Nothing
        ScriptVariable50.VariableType = "System.Boolean"
        ScriptVariable51.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.Medium
        ScriptVariable51.Description = resources.GetString("ScriptVariable34.Description")
        ScriptVariable51.Name = "srcUserProps"
        ScriptVariable51.Value = Nothing
        ScriptVariable51.VariableType = "System.Collection.Hashtable"
        ScriptVariable52.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.Medium
        ScriptVariable52.Description = resources.GetString("ScriptVariable35.Description")
        ScriptVariable52.Name = "dstUserProps"
        ScriptVariable52.Value = Nothing
        ScriptVariable52.VariableType = "System.Collections.Hashtable"
        ScriptVariable53.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.High
        ScriptVariable53.Description = "This variable is a live reference to the source Active Directory User object sele" & _
    "cted for migration and is only present for an on-premises user."
        ScriptVariable53.Name = "srcDirEntry"
        ScriptVariable53.Value = Nothing
        ScriptVariable53.VariableType = "System.DirectoryServices.DirectoryEntry"
        ScriptVariable54.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.High
        ScriptVariable54.Description = "This variable is a live reference to the target Active Directory User object selec" & _
    "ted for migration and is only present for an on-premises user."
        ScriptVariable54.Name = "dstDirEntry"
        ScriptVariable54.Value = Nothing
        ScriptVariable54.VariableType = "System.DirectoryServices.DirectoryEntry"
        ScriptVariable55.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.High
        ScriptVariable55.Description = resources.GetString("ScriptVariable38.Description")
        ScriptVariable55.Name = "srcO365exo"
        ScriptVariable55.Value = Nothing
        ScriptVariable55.VariableType = "EllerixEXOProxyScriptRunner"
        ScriptVariable56.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.High
        ScriptVariable56.Description = resources.GetString("ScriptVariable39.Description")
        ScriptVariable56.Name = "srcO365mso"
        ScriptVariable56.Value = Nothing
        ScriptVariable56.VariableType = "EllerixMSOProxyScriptRunner"
        ScriptVariable57.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.High
        ScriptVariable57.Description = resources.GetString("ScriptVariable40.Description")
        ScriptVariable57.Name = "dstO365exo"
        ScriptVariable57.Value = Nothing
        ScriptVariable57.VariableType = "EllerixEXOProxyScriptRunner"
        ScriptVariable58.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.High
        ScriptVariable58.Description = resources.GetString("ScriptVariable41.Description")
        ScriptVariable58.Name = "dstO365mso"
        ScriptVariable58.Value = Nothing
        ScriptVariable58.VariableType = "EllerixMSOProxyScriptRunner"
        ScriptVariable59.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.Low
        ScriptVariable59.Description = "This variable will contain a string that identifies the state of the mailbox." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "The possible va" & _
    "lues are:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "- Cutover" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "- Backfill"
        ScriptVariable59.Name = "mbxState"
        ScriptVariable59.Value = Nothing
        ScriptVariable59.VariableType = "System.String"
        ScriptVariable60.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.Low
        ScriptVariable60.Description = "This variable will be set to TRUE if the current migration is a Dry-Run migratio" & _
    "n." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Otherwise it will be FALSE, indicating a production migration is occurring."
        ScriptVariable60.Name = "isDryRun"
        ScriptVariable60.Value = Nothing
        ScriptVariable60.VariableType = "System.Boolean"
        ScriptEvent7.AppVariables.Add(ScriptVariable48)
        ScriptEvent7.AppVariables.Add(ScriptVariable49)
        ScriptEvent7.AppVariables.Add(ScriptVariable50)
        ScriptEvent7.AppVariables.Add(ScriptVariable51)
        ScriptEvent7.AppVariables.Add(ScriptVariable52)
        ScriptEvent7.AppVariables.Add(ScriptVariable53)
        ScriptEvent7.AppVariables.Add(ScriptVariable54)
        ScriptEvent7.AppVariables.Add(ScriptVariable55)
        ScriptEvent7.AppVariables.Add(ScriptVariable56)
        ScriptEvent7.AppVariables.Add(ScriptVariable57)
        ScriptEvent7.AppVariables.Add(ScriptVariable58)
        ScriptEvent7.AppVariables.Add(ScriptVariable59)
        ScriptEvent7.AppVariables.Add(ScriptVariable60)
        ScriptEvent7.EventDescription = resources.GetString("ScriptEvent7.EventDescription")
        ScriptEvent7.EventEnabled = Nothing
        ScriptEvent7.EventID = "PostMailboxEnd"
        ScriptEvent7.EventName = "After Mailbox End"
        ScriptEvent7.EventScript = Nothing
        ScriptEvent7.EventTrigger = PowershellScriptExcecutor.EventTriggerType.BeforeEvent
        ScriptEvent7.MinimumScriptLevel = PowershellScriptExcecutor.ScriptingLevels.Low
        ScriptVariable61.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.Low
        ScriptVariable61.Description = resources.GetString("ScriptVariable44.Description")
        ScriptVariable61.Name = "countComplete"
        ScriptVariable61.Value = Nothing
        ScriptVariable61.VariableType = "System.Int32"
        ScriptVariable62.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.Low
        ScriptVariable62.Description = resources.GetString("ScriptVariable45.Description")
        ScriptVariable62.Name = "countBackfillReady"
        ScriptVariable62.Value = Nothing
        ScriptVariable62.VariableType = "System.Int32"
        ScriptVariable63.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.Low
        ScriptVariable63.Description = resources.GetString("ScriptVariable46.Description")
        ScriptVariable63.Name = "countFailed"
        ScriptVariable63.Value = Nothing
        ScriptVariable63.VariableType = "System.Int32"
        ScriptVariable64.AccessLevel = PowershellScriptExcecutor.ScriptingLevels.Low
        ScriptVariable64.Description = resources.GetString("ScriptVariable47.Description")
        ScriptVariable64.Name = "isFirstOccurence"
        ScriptVariable64.Value = Nothing
        ScriptVariable64.VariableType = "System.Boolean"
        ScriptEvent8.AppVariables.Add(ScriptVariable61)
        ScriptEvent8.AppVariables.Add(ScriptVariable62)
        ScriptEvent8.AppVariables.Add(ScriptVariable63)
        ScriptEvent8.AppVariables.Add(ScriptVariable64)
        ScriptEvent8.EventDescription = resources.GetString("ScriptEvent8.EventDescription")
        ScriptEvent8.EventEnabled = Nothing
        ScriptEvent8.EventID = "AfterBatchIdle"
        ScriptEvent8.EventName = "After batch becomes idle"
        ScriptEvent8.EventScript = Nothing
        ScriptEvent8.EventTrigger = PowershellScriptExcecutor.EventTriggerType.BeforeEvent
        ScriptEvent8.MinimumScriptLevel = PowershellScriptExcecutor.ScriptingLevels.Low
        Me.ScriptPickerControl.DesignerEventsList.Add(ScriptEvent1)
        Me.ScriptPickerControl.DesignerEventsList.Add(ScriptEvent2)
        Me.ScriptPickerControl.DesignerEventsList.Add(ScriptEvent3)
        Me.ScriptPickerControl.DesignerEventsList.Add(ScriptEvent4)
        Me.ScriptPickerControl.DesignerEventsList.Add(ScriptEvent5)
        Me.ScriptPickerControl.DesignerEventsList.Add(ScriptEvent6)
        Me.ScriptPickerControl.DesignerEventsList.Add(ScriptEvent7)
        Me.ScriptPickerControl.DesignerEventsList.Add(ScriptEvent8)
        Me.ConfigSettingsManager1.SetKey(Me.ScriptPickerControl, "")
        Me.ScriptPickerControl.Location = New System.Drawing.Point(10, 105)
        Me.ScriptPickerControl.MaximumSize = New System.Drawing.Size(0, 58)
        Me.ScriptPickerControl.MinimumSize = New System.Drawing.Size(300, 58)
        Me.ScriptPickerControl.Name = "ScriptPickerControl"
        Me.ScriptPickerControl.PersistedStorageFileLocation = ""
        Me.ScriptPickerControl.PersistedStorageFilename = "EventScripts.dat"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.ScriptPickerControl, CType(Nothing, String()))
        Me.ScriptPickerControl.ScriptPackageIdentifier = "TORRADOR"
        Me.ScriptPickerControl.Size = New System.Drawing.Size(668, 58)
        Me.ScriptPickerControl.TabIndex = 28
        '
        'KryptonLinkLabel1
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.KryptonLinkLabel1, "")
        Me.ConfigSettingsManager1.SetKey(Me.KryptonLinkLabel1, "")
        Me.KryptonLinkLabel1.Location = New System.Drawing.Point(507, 85)
        Me.KryptonLinkLabel1.Name = "KryptonLinkLabel1"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.KryptonLinkLabel1, CType(Nothing, String()))
        Me.KryptonLinkLabel1.Size = New System.Drawing.Size(147, 16)
        Me.KryptonLinkLabel1.TabIndex = 13
        Me.KryptonLinkLabel1.Values.Text = "Click for more detail about scripts"
        '
        'KryptonWrapLabel1
        '
        Me.KryptonWrapLabel1.AutoSize = False
        Me.ConfigSettingsManager1.SetControlGroup(Me.KryptonWrapLabel1, "")
        Me.KryptonWrapLabel1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.ConfigSettingsManager1.SetKey(Me.KryptonWrapLabel1, "")
        Me.KryptonWrapLabel1.Location = New System.Drawing.Point(132, 347)
        Me.KryptonWrapLabel1.Name = "KryptonWrapLabel1"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.KryptonWrapLabel1, CType(Nothing, String()))
        Me.KryptonWrapLabel1.Size = New System.Drawing.Size(381, 19)
        Me.KryptonWrapLabel1.StateCommon.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonWrapLabel1.Text = "An administrator account is required to change the script level access."
        '
        'UltraTabControl4
        '
        Appearance4.FontData.Name = "Segoe UI"
        Me.UltraTabControl4.Appearance = Appearance4
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraTabControl4, "")
        Me.UltraTabControl4.Controls.Add(Me.UltraTabSharedControlsPage5)
        Me.UltraTabControl4.Controls.Add(Me.UltraTabPageControl23)
        Me.UltraTabControl4.Controls.Add(Me.UltraTabPageControl24)
        Me.UltraTabControl4.Controls.Add(Me.UltraTabPageControl25)
        Me.UltraTabControl4.Controls.Add(Me.UltraTabPageControl7)
        Me.ConfigSettingsManager1.SetKey(Me.UltraTabControl4, "")
        Me.UltraTabControl4.Location = New System.Drawing.Point(500, 425)
        Me.UltraTabControl4.Name = "UltraTabControl4"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraTabControl4, CType(Nothing, String()))
        Me.UltraTabControl4.SharedControlsPage = Me.UltraTabSharedControlsPage5
        Me.UltraTabControl4.Size = New System.Drawing.Size(675, 353)
        Me.UltraTabControl4.TabIndex = 0
        UltraTab5.TabPage = Me.UltraTabPageControl7
        UltraTab5.Text = "Pre-Batch script"
        UltraTab6.TabPage = Me.UltraTabPageControl23
        UltraTab6.Text = "Pre-mailbox script"
        UltraTab7.TabPage = Me.UltraTabPageControl24
        UltraTab7.Text = "Post-mailbox script"
        UltraTab8.TabPage = Me.UltraTabPageControl25
        UltraTab8.Text = "Finalization Script"
        UltraTab8.Visible = False
        Me.UltraTabControl4.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab5, UltraTab6, UltraTab7, UltraTab8})
        Me.UltraTabControl4.Visible = False
        '
        'UltraTabSharedControlsPage5
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.UltraTabSharedControlsPage5, "")
        Me.ConfigSettingsManager1.SetKey(Me.UltraTabSharedControlsPage5, "")
        Me.UltraTabSharedControlsPage5.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabSharedControlsPage5.Name = "UltraTabSharedControlsPage5"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.UltraTabSharedControlsPage5, CType(Nothing, String()))
        Me.UltraTabSharedControlsPage5.Size = New System.Drawing.Size(671, 327)
        '
        'grpScriptingTargetLevel
        '
        Me.grpScriptingTargetLevel.AutoSize = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.grpScriptingTargetLevel, "")
        Me.ConfigSettingsManager1.SetKey(Me.grpScriptingTargetLevel, "")
        Me.grpScriptingTargetLevel.Location = New System.Drawing.Point(331, 294)
        Me.grpScriptingTargetLevel.Name = "grpScriptingTargetLevel"
        '
        'grpScriptingTargetLevel.Panel
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.grpScriptingTargetLevel.Panel, "")
        Me.grpScriptingTargetLevel.Panel.Controls.Add(Me.cboScriptingTargetLevel)
        Me.grpScriptingTargetLevel.Panel.Controls.Add(Me.btnScriptingTargetLevelCancel)
        Me.grpScriptingTargetLevel.Panel.Controls.Add(Me.btnScriptingTargetLevelSave)
        Me.ConfigSettingsManager1.SetKey(Me.grpScriptingTargetLevel.Panel, "")
        Me.ConfigSettingsManager1.SetPropertyNames(Me.grpScriptingTargetLevel.Panel, CType(Nothing, String()))
        Me.ConfigSettingsManager1.SetPropertyNames(Me.grpScriptingTargetLevel, CType(Nothing, String()))
        Me.grpScriptingTargetLevel.Size = New System.Drawing.Size(124, 30)
        Me.grpScriptingTargetLevel.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.grpScriptingTargetLevel.StateCommon.Border.Rounding = 2
        Me.grpScriptingTargetLevel.TabIndex = 8
        Me.grpScriptingTargetLevel.Visible = False
        '
        'cboScriptingTargetLevel
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.cboScriptingTargetLevel, "")
        Me.cboScriptingTargetLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboScriptingTargetLevel.DropDownWidth = 73
        Me.cboScriptingTargetLevel.Items.AddRange(New Object() {"Low", "Medium", "High"})
        Me.ConfigSettingsManager1.SetKey(Me.cboScriptingTargetLevel, "")
        Me.cboScriptingTargetLevel.Location = New System.Drawing.Point(2, 3)
        Me.cboScriptingTargetLevel.Name = "cboScriptingTargetLevel"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.cboScriptingTargetLevel, CType(Nothing, String()))
        Me.cboScriptingTargetLevel.Size = New System.Drawing.Size(73, 20)
        Me.cboScriptingTargetLevel.StateCommon.ComboBox.Content.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboScriptingTargetLevel.TabIndex = 6
        Me.cboScriptingTargetLevel.Text = "Low"
        '
        'btnScriptingTargetLevelCancel
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.btnScriptingTargetLevelCancel, "")
        Me.ConfigSettingsManager1.SetKey(Me.btnScriptingTargetLevelCancel, "")
        Me.btnScriptingTargetLevelCancel.Location = New System.Drawing.Point(97, 3)
        Me.btnScriptingTargetLevelCancel.Name = "btnScriptingTargetLevelCancel"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.btnScriptingTargetLevelCancel, CType(Nothing, String()))
        Me.btnScriptingTargetLevelCancel.Size = New System.Drawing.Size(20, 20)
        Me.btnScriptingTargetLevelCancel.StateCommon.Content.Padding = New System.Windows.Forms.Padding(-2)
        Me.btnScriptingTargetLevelCancel.TabIndex = 2
        ultraToolTipInfo2.ToolTipText = "Cancel Changes"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.btnScriptingTargetLevelCancel, ultraToolTipInfo2)
        Me.btnScriptingTargetLevelCancel.Values.Image = CType(resources.GetObject("btnScriptingTargetLevelCancel.Values.Image"), System.Drawing.Image)
        Me.btnScriptingTargetLevelCancel.Values.Text = ""
        '
        'btnScriptingTargetLevelSave
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.btnScriptingTargetLevelSave, "")
        Me.ConfigSettingsManager1.SetKey(Me.btnScriptingTargetLevelSave, "")
        Me.btnScriptingTargetLevelSave.Location = New System.Drawing.Point(78, 3)
        Me.btnScriptingTargetLevelSave.Name = "btnScriptingTargetLevelSave"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.btnScriptingTargetLevelSave, CType(Nothing, String()))
        Me.btnScriptingTargetLevelSave.Size = New System.Drawing.Size(20, 20)
        Me.btnScriptingTargetLevelSave.StateCommon.Content.Padding = New System.Windows.Forms.Padding(-2)
        Me.btnScriptingTargetLevelSave.TabIndex = 2
        ultraToolTipInfo4.ToolTipText = "Save Changes"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.btnScriptingTargetLevelSave, ultraToolTipInfo4)
        Me.btnScriptingTargetLevelSave.Values.Image = CType(resources.GetObject("btnScriptingTargetLevelSave.Values.Image"), System.Drawing.Image)
        Me.btnScriptingTargetLevelSave.Values.Text = ""
        '
        'grpScriptingSourceLevel
        '
        Me.grpScriptingSourceLevel.AutoSize = True
        Me.ConfigSettingsManager1.SetControlGroup(Me.grpScriptingSourceLevel, "")
        Me.ConfigSettingsManager1.SetKey(Me.grpScriptingSourceLevel, "")
        Me.grpScriptingSourceLevel.Location = New System.Drawing.Point(203, 294)
        Me.grpScriptingSourceLevel.Name = "grpScriptingSourceLevel"
        '
        'grpScriptingSourceLevel.Panel
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.grpScriptingSourceLevel.Panel, "")
        Me.grpScriptingSourceLevel.Panel.Controls.Add(Me.cboScriptingSourceLevel)
        Me.grpScriptingSourceLevel.Panel.Controls.Add(Me.btnScriptingSourceLevelCancel)
        Me.grpScriptingSourceLevel.Panel.Controls.Add(Me.btnScriptingSourceLevelSave)
        Me.ConfigSettingsManager1.SetKey(Me.grpScriptingSourceLevel.Panel, "")
        Me.ConfigSettingsManager1.SetPropertyNames(Me.grpScriptingSourceLevel.Panel, CType(Nothing, String()))
        Me.ConfigSettingsManager1.SetPropertyNames(Me.grpScriptingSourceLevel, CType(Nothing, String()))
        Me.grpScriptingSourceLevel.Size = New System.Drawing.Size(124, 30)
        Me.grpScriptingSourceLevel.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.grpScriptingSourceLevel.StateCommon.Border.Rounding = 2
        Me.grpScriptingSourceLevel.TabIndex = 7
        Me.grpScriptingSourceLevel.Visible = False
        '
        'cboScriptingSourceLevel
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.cboScriptingSourceLevel, "")
        Me.cboScriptingSourceLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboScriptingSourceLevel.DropDownWidth = 73
        Me.cboScriptingSourceLevel.Items.AddRange(New Object() {"Low", "Medium", "High"})
        Me.ConfigSettingsManager1.SetKey(Me.cboScriptingSourceLevel, "")
        Me.cboScriptingSourceLevel.Location = New System.Drawing.Point(2, 3)
        Me.cboScriptingSourceLevel.Name = "cboScriptingSourceLevel"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.cboScriptingSourceLevel, CType(Nothing, String()))
        Me.cboScriptingSourceLevel.Size = New System.Drawing.Size(73, 20)
        Me.cboScriptingSourceLevel.StateCommon.ComboBox.Content.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboScriptingSourceLevel.TabIndex = 6
        Me.cboScriptingSourceLevel.Text = "Low"
        '
        'btnScriptingSourceLevelCancel
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.btnScriptingSourceLevelCancel, "")
        Me.ConfigSettingsManager1.SetKey(Me.btnScriptingSourceLevelCancel, "")
        Me.btnScriptingSourceLevelCancel.Location = New System.Drawing.Point(97, 3)
        Me.btnScriptingSourceLevelCancel.Name = "btnScriptingSourceLevelCancel"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.btnScriptingSourceLevelCancel, CType(Nothing, String()))
        Me.btnScriptingSourceLevelCancel.Size = New System.Drawing.Size(20, 20)
        Me.btnScriptingSourceLevelCancel.StateCommon.Content.Padding = New System.Windows.Forms.Padding(-2)
        Me.btnScriptingSourceLevelCancel.TabIndex = 2
        ultraToolTipInfo12.ToolTipText = "Cancel Changes"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.btnScriptingSourceLevelCancel, ultraToolTipInfo12)
        Me.btnScriptingSourceLevelCancel.Values.Image = CType(resources.GetObject("btnScriptingSourceLevelCancel.Values.Image"), System.Drawing.Image)
        Me.btnScriptingSourceLevelCancel.Values.Text = ""
        '
        'btnScriptingSourceLevelSave
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.btnScriptingSourceLevelSave, "")
        Me.ConfigSettingsManager1.SetKey(Me.btnScriptingSourceLevelSave, "")
        Me.btnScriptingSourceLevelSave.Location = New System.Drawing.Point(78, 3)
        Me.btnScriptingSourceLevelSave.Name = "btnScriptingSourceLevelSave"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.btnScriptingSourceLevelSave, CType(Nothing, String()))
        Me.btnScriptingSourceLevelSave.Size = New System.Drawing.Size(20, 20)
        Me.btnScriptingSourceLevelSave.StateCommon.Content.Padding = New System.Windows.Forms.Padding(-2)
        Me.btnScriptingSourceLevelSave.TabIndex = 2
        ultraToolTipInfo14.ToolTipText = "Save Changes"
        Me.MainUIToolTipManager.SetUltraToolTip(Me.btnScriptingSourceLevelSave, ultraToolTipInfo14)
        Me.btnScriptingSourceLevelSave.Values.Image = CType(resources.GetObject("btnScriptingSourceLevelSave.Values.Image"), System.Drawing.Image)
        Me.btnScriptingSourceLevelSave.Values.Text = ""
        '
        'lblScriptingDescription
        '
        Me.lblScriptingDescription.AutoSize = False
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblScriptingDescription, "")
        Me.lblScriptingDescription.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblScriptingDescription.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.ConfigSettingsManager1.SetKey(Me.lblScriptingDescription, "")
        Me.lblScriptingDescription.Location = New System.Drawing.Point(18, 8)
        Me.lblScriptingDescription.Name = "lblScriptingDescription"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblScriptingDescription, CType(Nothing, String()))
        Me.lblScriptingDescription.Size = New System.Drawing.Size(661, 79)
        Me.lblScriptingDescription.StateCommon.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblScriptingDescription.Text = resources.GetString("lblScriptingDescription.Text")
        '
        'lblScriptingAccessLevelSource
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblScriptingAccessLevelSource, "")
        Me.ConfigSettingsManager1.SetKey(Me.lblScriptingAccessLevelSource, "")
        Me.lblScriptingAccessLevelSource.Location = New System.Drawing.Point(203, 327)
        Me.lblScriptingAccessLevelSource.Name = "lblScriptingAccessLevelSource"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblScriptingAccessLevelSource, CType(Nothing, String()))
        Me.lblScriptingAccessLevelSource.Size = New System.Drawing.Size(50, 20)
        Me.lblScriptingAccessLevelSource.StateCommon.ShortText.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblScriptingAccessLevelSource.StateCommon.ShortText.Trim = ComponentFactory.Krypton.Toolkit.PaletteTextTrim.EllipsisWord
        Me.lblScriptingAccessLevelSource.TabIndex = 4
        Me.lblScriptingAccessLevelSource.Values.Text = "Access:"
        '
        'KryptonLabel7
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.KryptonLabel7, "")
        Me.ConfigSettingsManager1.SetKey(Me.KryptonLabel7, "")
        Me.KryptonLabel7.Location = New System.Drawing.Point(331, 270)
        Me.KryptonLabel7.Name = "KryptonLabel7"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.KryptonLabel7, CType(Nothing, String()))
        Me.KryptonLabel7.Size = New System.Drawing.Size(118, 20)
        Me.KryptonLabel7.StateCommon.ShortText.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonLabel7.StateCommon.ShortText.Trim = ComponentFactory.Krypton.Toolkit.PaletteTextTrim.EllipsisWord
        Me.KryptonLabel7.TabIndex = 4
        Me.KryptonLabel7.Values.Text = "Target Environment"
        '
        'KryptonLabel8
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.KryptonLabel8, "")
        Me.ConfigSettingsManager1.SetKey(Me.KryptonLabel8, "")
        Me.KryptonLabel8.Location = New System.Drawing.Point(221, 244)
        Me.KryptonLabel8.Name = "KryptonLabel8"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.KryptonLabel8, CType(Nothing, String()))
        Me.KryptonLabel8.Size = New System.Drawing.Size(216, 21)
        Me.KryptonLabel8.StateCommon.ShortText.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonLabel8.StateCommon.ShortText.Trim = ComponentFactory.Krypton.Toolkit.PaletteTextTrim.EllipsisWord
        Me.KryptonLabel8.TabIndex = 4
        Me.KryptonLabel8.Values.Text = "Script Access Level Management"
        '
        'lblScriptingAccessLevelTarget
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.lblScriptingAccessLevelTarget, "")
        Me.ConfigSettingsManager1.SetKey(Me.lblScriptingAccessLevelTarget, "")
        Me.lblScriptingAccessLevelTarget.Location = New System.Drawing.Point(331, 327)
        Me.lblScriptingAccessLevelTarget.Name = "lblScriptingAccessLevelTarget"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.lblScriptingAccessLevelTarget, CType(Nothing, String()))
        Me.lblScriptingAccessLevelTarget.Size = New System.Drawing.Size(50, 20)
        Me.lblScriptingAccessLevelTarget.StateCommon.ShortText.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblScriptingAccessLevelTarget.StateCommon.ShortText.Trim = ComponentFactory.Krypton.Toolkit.PaletteTextTrim.EllipsisWord
        Me.lblScriptingAccessLevelTarget.TabIndex = 4
        Me.lblScriptingAccessLevelTarget.Values.Text = "Access:"
        '
        'KryptonLabel6
        '
        Me.ConfigSettingsManager1.SetControlGroup(Me.KryptonLabel6, "")
        Me.ConfigSettingsManager1.SetKey(Me.KryptonLabel6, "")
        Me.KryptonLabel6.Location = New System.Drawing.Point(203, 270)
        Me.KryptonLabel6.Name = "KryptonLabel6"
        Me.ConfigSettingsManager1.SetPropertyNames(Me.KryptonLabel6, CType(Nothing, String()))
        Me.KryptonLabel6.Size = New System.Drawing.Size(120, 20)
    End Sub

End Class
