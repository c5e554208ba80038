' Handles part of the migration form's setup: picking source recipients from the directory,
' reacting to the source and target version choices, setting coexistence and contact options, and
' choosing locations for contacts and the profile update file. Recipient browsing builds
' credentials from the source environment's domain controller and lets the user pick recipients.
' Each new, valid pick is added to the shared migration package, and the source list view is then
' rebuilt from that package. Version changes gate the Next button and, for newer targets, check
' the host's PowerShell before the choice may stand. Several handlers read and write
' migrationPack, and the Next button's state depends on which handler ran last.
Imports System.Net.Mail
Imports System.Data
Imports System.Data.SqlClient
Imports Microsoft.SqlServer.Server
Imports System.IO
Imports Microsoft.Win32
Imports Ellerix.PSProxyClient
Imports Ellerix.TORRADORAdBrowser
Imports System.DirectoryServices
Imports System.Text.RegularExpressions
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon.EllerixADHelperClass
Imports Ellerix.TORRADORControl.UI
Imports ComponentFactory.Krypton.Toolkit
Partial Public Class FormMigration
    Inherits System.Windows.Forms.Form
    'begin 'declare global variables
    
    
#Region " Win Designer Code "
#End Region
    ''' <summary>
    ''' Opens the directory browser against the source domain controller and merges the picked
    ''' recipients into migrationPack.MigrationSelections. It then rebuilds lstvSourceSelectionsLV
    ''' from the package and refreshes the button states, the count label and the failed-validation
    ''' report. If the dialog cannot be shown, the first Catch returns early; otherwise the browser
    ''' is disposed in the Finally of the second Try.
    ''' </summary>
    Private Sub DoBrowseForADRecipients()
        

        Dim uBrowsForRecipients As New FormBrowseAD

        Dim strType As String = String.Empty
        Dim objToAdd As ADHelper.iObject

        Dim SourceSelection As MigrationSelection = Nothing

        ' Collects the recipients that ValidateSourceSelections rejects. It is filled inside the
        ' loop and shown in FrmFailedValidation at the end, only when it is not empty.
        Dim failedValidations As New ArrayList

        Try

            ' Only leaf recipient objects can be picked, several at once; containers are refused.
            uBrowsForRecipients.AllowContainerSelection = False
            uBrowsForRecipients.AllowedObjectTypes = AdBrowser.AllowedObjectTypes.Recipient
            uBrowsForRecipients.AllowMultiSelection = True
            uBrowsForRecipients.DialogTitle = "Select recipients for migration"

            ' FastBind with the source domain controller's stored domain, credentials, server name
            ' and LDAP port, so the browser reads the source directory rather than the domain the
            ' workstation belongs to.
            Dim authPack As New ADBrowserAuthPackage
            authPack.authenticationType = AuthenticationTypes.FastBind
            authPack.Domain = migrationPack.SourceEnvironment.DomainController.Domain
            authPack.Password = migrationPack.SourceEnvironment.DomainController.Password
            authPack.ServerName = migrationPack.SourceEnvironment.DomainController.DomainControllerName
            authPack.UserName = migrationPack.SourceEnvironment.DomainController.UserName
            authPack.Port = migrationPack.SourceEnvironment.DomainController.LdapPort
            uBrowsForRecipients.AuthPackage = authPack

            uBrowsForRecipients.ShowDialog()


        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Exclamation, "Cant display browse window")
            Exit Sub
        End Try

        Try
            If uBrowsForRecipients.DialogResult = System.Windows.Forms.DialogResult.OK Then


                ' Accepted only when at least one recipient was chosen and the count exceeds
                ' neither license figure: licCount on the form or the "licCount" value in the
                ' AppDomain data. For example, with licCount "50", picking 51 goes to the ElseIf
                ' branch and nothing is added.
                If uBrowsForRecipients.SelectedRecipients.Count <> 0 AndAlso uBrowsForRecipients.SelectedRecipients.Count <= Integer.Parse(licCount) AndAlso uBrowsForRecipients.SelectedRecipients.Count <= AppDomain.CurrentDomain.GetData("licCount") Then

                    ' BeginUpdate suspends list view painting while the selections are rebuilt.
                    ' EndUpdate, after this branch or in the Catch, resumes it.
                    Me.lstvSourceSelectionsLV.BeginUpdate()
                    Me.Cursor = Cursors.WaitCursor
                    For x As Integer = 0 To uBrowsForRecipients.SelectedRecipients.Count - 1
                        objToAdd = CType(uBrowsForRecipients.SelectedRecipients(x), Ellerix.TORRADORAdBrowser.ADHelper.iObject)
                        If Not objToAdd Is Nothing Then
                            'each recipient can only be represent in migration Package by one source selection and visa versa
                            If Not Me.migrationPack.MigrationSelections.ContainsSourceRecipientBySourceDN(objToAdd.DN) Then
                                ' A MigrationSelection is created only when
                                ' ValidateSourceSelections returns False; a True result leaves the
                                ' object out of the package.
                                If Not Me.ValidateSourceSelections(objToAdd, failedValidations) Then
                                    SourceSelection = New MigrationSelection(objToAdd)
                                    Me.migrationPack.MigrationSelections.Add(SourceSelection)
                                End If
                            End If
                        End If
                    Next

                    ' The list view is cleared and refilled from the whole package, so it mirrors
                    ' MigrationSelections, including entries added in earlier browse sessions.
                    Me.lstvSourceSelectionsLV.Items.Clear()
                    Dim views() As Infragistics.Win.UltraWinListView.UltraListViewItem = Me.migrationPack.MigrationSelections.GetListViewItems_SourceSelections
                    Me.lstvSourceSelectionsLV.Items.AddRange(views)
                    UpdateSelectedMBLabel(views)

                    Me.Cursor = Cursors.Default

                ElseIf uBrowsForRecipients.SelectedRecipients.Count > Integer.Parse(licCount) OrElse uBrowsForRecipients.SelectedRecipients.Count > AppDomain.CurrentDomain.GetData("licCount") Then

                    ' The package is left untouched when the license limit is exceeded.
                    MsgBox("You have selected too many source objects.  Your current license only allow you to migrate " & Me.licCount & " objects." & vbCr & "Please contact sales@vendor.example if you need more licenses.", MsgBoxStyle.Information, "Not Enough Licenses!")
                    Exit Sub
                End If

                Me.lstvSourceSelectionsLV.EndUpdate()

                GroupSourceRecipientScreen()

            End If

           

            ' Runs whether or not the dialog was confirmed, so cancelling still re-evaluates Next
            ' and the report button against what the list already holds.
            If Not Me.lstvSourceSelectionsLV.Items.Count = 0 Then

                Me.btnNext.Enabled = True
                Me.butReportSourceObjects.Enabled = True

            Else

                Me.btnNext.Enabled = False
                Me.butReportSourceObjects.Enabled = False

            End If


            If Not Me.lstvSourceSelectionsLV.SelectedItems.Count = 0 Then
                Me.butCreateADAccountForSelected.Enabled = True
            Else
                Me.butCreateADAccountForSelected.Enabled = True
            End If

            ' The count label comes from the list view rows, which match the package selections
            ' after the rebuild above.
            Dim recipCount As Integer = Me.lstvSourceSelectionsLV.Items.Count
            Me.lblRecipisSelectedforMig.Text = String.Format(Ellerix.TORRADORCommon.EnumAndConstant.RecipientSelectedForMigration, recipCount)

            If Not failedValidations Is Nothing Then
                If failedValidations.Count <> 0 Then
                    Dim frmfailedVal As New FrmFailedValidation
                    frmfailedVal.FailedSelections = failedValidations
                    frmfailedVal.ShowDialog()
                    frmfailedVal.Dispose()
                End If
            End If


        Catch ex As Exception
            ' Restores painting and the cursor, so a failure partway through the merge doesn't
            ' leave the list frozen or the wait cursor showing.
            Me.lstvSourceSelectionsLV.EndUpdate()
            Me.Cursor = Cursors.Default

            System.Windows.Forms.MessageBox.Show(ex.Message, "Source Directory", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        Finally
            uBrowsForRecipients.Dispose()
        End Try
    End Sub
    
    ''' <summary>
    ''' Enables Next when intra-org migration is checked. It never disables the button and leaves
    ''' that to other handlers.
    ''' </summary>
    Private Sub DoIntaorgUIWork()
        If chkIntraOrgMigration.Checked Then

            Me.btnNext.Enabled = True

        End If

    End Sub

    ''' <summary>
    ''' Any change to the source version re-applies the intra-org rule.
    ''' </summary>
    Private Sub cboSourceExchangeVersion_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSourceExchangeVersion.SelectedValueChanged
        DoIntaorgUIWork()
    End Sub

    

    ''' <summary>
    ''' Checks the host for a suitable PowerShell when the target needs it, then sets the Next,
    ''' dry-run, intra-org and target connection options for the chosen pair of versions. A failed
    ''' check clears the selection by setting SelectedIndex to -1, which raises this handler again
    ''' with empty text.
    ''' </summary>
    Private Sub cbotargetExchangeVersion_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbotargetExchangeVersion.SelectedIndexChanged
       
        Dim previousCursor As Cursor = Cursor.Current

        ' Text ending in 2007 skips both branches below. Text ending in 2010, 2013, 2016, 2019 or
        ' 365 goes to the PowerShell check. Any other text that does not end in 2003 hides the ROH
        ' and no-LDAP controls for the target.
        If Not (Me.cbotargetExchangeVersion.Text.EndsWith("2007")) Then
            If Regex.IsMatch(Me.cbotargetExchangeVersion.Text, "201[0369]$|365$") Then
               

            ' The wait cursor and label are set before the registry read. Refresh forces the label
            ' to paint now, because the UI thread stays busy until the check ends.
            Cursor.Current = Cursors.WaitCursor
            Me.lblPowerShell.Visible = True
            Me.Refresh()

            'read the registry to check if a powershell version is installed and to get the version number
            Dim psRegKey As RegistryKey = Nothing
            Try
                ' The key is opened read-only and closed in Finally. A missing key returns Nothing
                ' and leads to the "no compatible version" branch.
                psRegKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\PowerShell\3\PowerShellEngine", False)
                Dim psVersion As String = String.Empty

                If Not psRegKey Is Nothing Then
                     psVersion = CType(psRegKey.GetValue("PowerShellVersion", ""), String)
                End If

                If Not psRegKey Is Nothing AndAlso Not String.IsNullOrEmpty(psVersion) Then

                    Dim psInstalledVersion As New Version(psVersion)
                    Dim psMinVersionRequired As New Version("5.1.0.0")
                    If psInstalledVersion < psMinVersionRequired Then
                        Me.lblPowerShell.Visible = False
                        Cursor.Current = previousCursor
                        ' Each failure path hides the label, restores the cursor and clears the
                        ' target selection before returning, so a target that fails the check does
                        ' not stay selected.
                        Me.cbotargetExchangeVersion.SelectedIndex = -1

                        MsgBox($"The current Windows Powershell version is: {psVersion}.{vbCrLf}Microsoft Windows Powershell v5.1 or later is required. {vbCrLf}Note: Powershell 6, 7, or higher will not work as those are .NET core based versions.{vbCrLf}Please verify install and try again.", MsgBoxStyle.Exclamation, "Exchange Requirements Not Met:")
                        Return
                    End If

                Else
                    Me.lblPowerShell.Visible = False
                    Cursor.Current = previousCursor
                    Me.cbotargetExchangeVersion.SelectedIndex = -1

                    MsgBox($"No compatible version of Windows Powershell was found on the host.{vbCrLf}Microsoft Windows Powershell v5.1 or later is required. {vbCrLf}Note: Powershell 6, 7, or higher will not work as those are .NET core based versions.{vbCrLf}Please verify install and try again.", MsgBoxStyle.Exclamation, "Exchange Requirements Not Met:")
                    Return
                End If

            Catch ex As Exception
                Me.lblPowerShell.Visible = False
                Cursor.Current = previousCursor
                Me.cbotargetExchangeVersion.SelectedIndex = -1
                MsgBox("Could not verify Microsoft Windows Powershell V2.0 or WinRM as installed. The error was: " & ex.ToString, MsgBoxStyle.Exclamation, "Exchange Requirements Not Met:")
                Exit Sub
            Finally
                If psRegKey IsNot Nothing Then psRegKey.Close()
            End Try

            ElseIf Not (Me.cbotargetExchangeVersion.Text.EndsWith("2003")) Then
                ' Unchecking as well as hiding keeps the hidden checkbox from staying set.
                Me.chkUseROHforTarget.Hide()
                Me.btnConfigureROHTarget.Hide()
                Me.chkUseROHforTarget.Checked = False
                Me.chkNoLDAP_Target.Hide()
               
            End If

        End If

        Me.lblPowerShell.Visible = False


        ' SelectedIndex + 1 <> 0 means an item is selected, since an index of -1 gives 0. Next is
        ' enabled when both versions are chosen, or when a settings file path has been entered,
        ' whatever the versions.
        If (Me.cboSourceExchangeVersion.SelectedIndex + 1 <> 0 AndAlso Me.cbotargetExchangeVersion.SelectedIndex + 1 <> 0) OrElse Me.txtSettingsFileLocation.TextLength <> 0 Then
            Me.btnNext.Enabled = True
        Else
            Me.btnNext.Enabled = False

        End If


        If Me.cbotargetExchangeVersion.Text.EndsWith("2013") Then
            ' A "Control" app setting decides whether this target is treated as beta. When it is
            ' True, dry run is forced on and locked.
            If Ellerix.TORRADORCommon.HelperClass.ObtainAppSetting("Exchange2013StillInBeta", Ellerix.TORRADORCommon.HelperClass.AppSettingType.App, "Control") = True Then
                MsgBox("Exchange 2013 is still in beta and therefore you can only migrate in Dry Run Mode (DRM).", MsgBoxStyle.Information, "Beta Version of Exchange")
                Me.chkDryRun.Checked = True
                Me.chkDryRun.Enabled = False
            End If
        Else
            Me.chkDryRun.Enabled = True
        End If

        If Me.cbotargetExchangeVersion.Text.EndsWith("2016") Then
            If Ellerix.TORRADORCommon.HelperClass.ObtainAppSetting("Exchange2016StillInBeta", Ellerix.TORRADORCommon.HelperClass.AppSettingType.App, "Control") = True Then
                MsgBox("Exchange 2016 is still in beta and therefore you can only migrate in Dry Run Mode (DRM).", MsgBoxStyle.Information, "Beta Version of Exchange")
                Me.chkDryRun.Checked = True
                Me.chkDryRun.Enabled = False
            End If
        Else
            Me.chkDryRun.Enabled = True
        End If

        If Me.cbotargetExchangeVersion.Text.EndsWith("2019") Then
            If Ellerix.TORRADORCommon.HelperClass.ObtainAppSetting("Exchange2019StillInBeta", Ellerix.TORRADORCommon.HelperClass.AppSettingType.App, "Control") = True Then
                MsgBox("Exchange 2019 is still in beta and therefore you can only migrate in Dry Run Mode (DRM).", MsgBoxStyle.Information, "Beta Version of Exchange")
                Me.chkDryRun.Checked = True
                Me.chkDryRun.Enabled = False
            End If
        Else
            Me.chkDryRun.Enabled = True
        End If

        ' A 365 target unchecks and hides intra-org migration, then checks the Graph PowerShell
        ' modules under a wait cursor. It returns before the source-version check below. A module
        ' failure only shows a message; the selection stays.
        If Me.cbotargetExchangeVersion.Text.EndsWith("365") Then
            Me.chkIntraOrgMigration.Checked = False
            Me.chkIntraOrgMigration.Visible = False
            Dim originalCursor As Cursor = Cursor.Current

            Try
                Cursor.Current = Cursors.WaitCursor
                Try
                    Powershell.PSGraph.Powershell.CheckModule()
                Catch ex As Exception
                    KryptonMessageBox.Show(Me.FindForm, ex.Message, "Powershell Graph Modules Check Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            Finally
                Cursor.Current = originalCursor
            End Try
            Return
        End If

        ' A source ending in 5.5 hides the intra-org option; all other pairings that reach this
        ' point show it.
        If cboSourceExchangeVersion.Text.EndsWith("5.5") Then
            Me.chkIntraOrgMigration.Visible = False
            Return 
        End If

        Me.chkIntraOrgMigration.Visible = True
    End Sub
    
    ''' <summary>
    ''' Enables or disables the contact-creation groups according to the chosen coexistence option.
    ''' In dry run mode the option at index 1 is refused and the choice resets to index 0.
    ''' </summary>
    Private Sub rdoCoexistoptions_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoCoexistoptions.ValueChanged
        
        Dim CoexDesc As Infragistics.Win.ValueListItem = Me.rdoCoexistoptions.CheckedItem
        If migrationPack.IsDryRunMode = True AndAlso rdoCoexistoptions.CheckedIndex = 1 Then
            MsgBox("You cannot use this feature in Dry Run Mode.", MsgBoxStyle.Information)
            rdoCoexistoptions.CheckedIndex = 0
            Return

        End If
        Try


            ' Matches the item's DataValue text exactly, so a value that matches neither case
            ' leaves the groups as they were.
            Select Case CoexDesc.DataValue

                Case "Perform One Time Migration"
                    Me.grpContactCreation.Enabled = False
                    Me.grpCreationOptions.Enabled = False
                    Me.grpMode.Enabled = False

                Case "Create Contacts in Source Directory"

                    If Me.chkHasADC.Checked Then
                        ' _ADCEnableWarning makes the ADC reminder appear only once per form
                        ' instance, however often the option is chosen again.
                        If Not Me._ADCEnableWarning Then
                            MsgBox("You have specified that an ADC exists between the source and target. Normally, the ADC will create objects in the source environment, therefore, you do not need to enabled this feature.", MsgBoxStyle.Exclamation, "ADC enabled reminder")
                            Me._ADCEnableWarning = True
                        End If
                    End If

                    Me.grpContactCreation.Enabled = True
                    Me.grpCreationOptions.Enabled = True
                    Me.grpMode.Enabled = True


            End Select

        Catch ex As Exception

            Throw ex

        End Try
    End Sub
    
    ''' <summary>
    ''' Shows the three contact-related checkboxes only in "Contact" mode and hides them in
    ''' "Backup". When no item is checked, nothing happens.
    ''' </summary>
    Private Sub rdoCoexistenceMode_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoCoexistenceMode.ValueChanged
        Dim CoexModeDesc As Infragistics.Win.ValueListItem = Me.rdoCoexistenceMode.CheckedItem
        If Not CoexModeDesc Is Nothing Then
            Try

                Select Case CoexModeDesc.DataValue
                    Case "Backup"

                
                        Me.chkDelivertoSourceAndForward.Visible = False
                        Me.chkHideContactObject.Visible = False
                        Me.chkAddContactoDLs.Visible = False

                    Case "Contact"

                        Me.chkDelivertoSourceAndForward.Visible = True
                        Me.chkHideContactObject.Visible = True
                        Me.chkAddContactoDLs.Visible = True

                End Select

            Catch ex As Exception
                MsgBox(ex.ToString, MsgBoxStyle.Critical, "Error")
            End Try
        End If

    End Sub
    
    Private Sub rdoContactCreationOptions_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoContactCreationOptions.ValueChanged
        Dim ContactCreateOp As Infragistics.Win.ValueListItem = Me.rdoContactCreationOptions.CheckedItem


        Try

            ' The DataValue strings differ in case ("Create" and "create") and must match the
            ' value list exactly. Only the specified-location option enables the path box and its
            ' browse button.
            Select Case ContactCreateOp.DataValue

                Case "Create contacts in the same location"
                    Me.txtContactCreateoption.Enabled = False
                    Me.butBrowseForContactLocation.Enabled = False
                Case "create contacts in the specified location"
                    Me.txtContactCreateoption.Enabled = True
                    Me.butBrowseForContactLocation.Enabled = True


            End Select

        Catch ex As Exception

            MsgBox(ex.ToString, MsgBoxStyle.Critical, "Error")

        End Try

    End Sub

    ''' <summary>
    ''' Returns True only when the path is not empty, the parent DN from ExtractDN lies under the
    ''' environment's domain naming context, and VerifyWriteADContainer reports write access. Any
    ''' failed step returns False, and an empty path returns False without touching the directory.
    ''' </summary>
    Private Function ValidateOuWritablePath(ByVal path As String, ByVal env As Ellerix.TORRADORCommon.DomainObjects.ADEnvironment, ByVal using55 As Boolean) As Boolean
        Dim Success As Boolean = False
        If Not path = String.Empty Then
            
            Dim strName As String = Nothing
            Dim strClass As String = Nothing
            Dim strServer As String = Nothing

            Dim strParentPath As String = EllerixADHelper.ExtractDN(path, strName, strClass, strServer)

            Dim CdomainNamingContext As New Ellerix.TORRADORCommon.Directory.DistinguishedName(env.DomainController.DomainNamingContext)
            Dim ParentDomainName As New Ellerix.TORRADORCommon.Directory.DistinguishedName(strParentPath)

            ' Limits the write test to containers inside the environment's own domain. A parent
            ' outside that naming context fails without any directory write check.
            If CdomainNamingContext.ContainsChild(ParentDomainName) Then

                Success = EllerixADHelper.VerifyWriteADContainer(path, env, using55)

            End If

        End If

        Return Success
    End Function
    
    ''' <summary>
    ''' For an E2003 source no browser is shown, so the path stays empty, validation returns False
    ''' and the failure message appears. Next is enabled only after a container passes the write
    ''' check.
    ''' </summary>
    Private Sub butBrowseForContactLocation_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butBrowseForContactLocation.Click

        Dim contactContainerPath As String = String.Empty

        If Not Me.migrationPack.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.E2003 Then
            contactContainerPath = ShowTreeView(AdBrowser.AllowedObjectTypes.Container, Me.migrationPack.SourceEnvironment, True, "ContainerPath", False, "Select location for contacts")
        End If

        If ValidateOuWritablePath(contactContainerPath, migrationPack.SourceEnvironment, Me.migrationPack.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.E2003) Then
           
            Me.txtContactCreateoption.Text = contactContainerPath
            Me.btnNext.Enabled = True
        Else
            MsgBox("The current user credentials don't have the ability to create contacts in the " & contactContainerPath & " container. Please selected another container or OU you have permissions to create and remove contacts in.", MsgBoxStyle.Exclamation, "Verify failed")

        End If

    End Sub

    ''' <summary>
    ''' Reads the puffile value from a profile manager config text. Multiline lets ^ and $ match at
    ''' each line, IgnoreCase accepts "PUFFILE = ...", and spaces around "=" are dropped. Only the
    ''' first matching line is used, and an empty string is returned when no line matches.
    ''' </summary>
    Private Function DoGetProfileMangerPUFData(ByVal configtext As String) As String
        Dim rexPUF As Regex
        Dim PUFpath As String

        ' The value class includes the space character and is greedy, so trailing spaces stay in
        ' the value. A carriage return is outside the class and is absorbed by \s* before $. For
        ' example, "puffile = \\srv\share\mbm.puf" gives "\\srv\share\mbm.puf".
        rexPUF = New Regex("^puffile\s*=\s*(?<val>[ -ÿ]+)\s*$", RegexOptions.IgnoreCase Or RegexOptions.Multiline Or RegexOptions.Compiled)

        If rexPUF.IsMatch(configtext) Then

            PUFpath = rexPUF.Match(configtext).Groups("val").Value

        Else

            PUFpath = String.Empty
        End If

        Return PUFpath

    End Function

    ''' <summary>
    ''' Uses the same pattern as DoGetProfileMangerPUFData for the logpath key and returns an empty
    ''' string when the key is absent.
    ''' </summary>
    Private Function DoGetProfileManagerLogPathData(ByVal Configtext As String) As String
        Dim rexLogPath As Regex
        Dim logPath As String

        rexLogPath = New Regex("^logpath\s*=\s*(?<val>[ -ÿ]+)\s*$", RegexOptions.IgnoreCase Or RegexOptions.Multiline Or RegexOptions.Compiled)

        If rexLogPath.IsMatch(Configtext) Then

            logPath = rexLogPath.Match(Configtext).Groups("val").Value
        Else

            logPath = String.Empty

        End If

        Return logPath



    End Function

    ''' <summary>
    ''' Lets the user pick or name a profile update file. The file is accepted only on a UNC share
    ''' whose folder the current user can write to; otherwise the path box is cleared.
    ''' </summary>
    Private Sub butBrowseforProfileControlLocation_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butBrowseforProfileControlLocation.Click
      
        Dim sfdProfFileName As New SaveFileDialog
        sfdProfFileName.AddExtension = True
        sfdProfFileName.CheckPathExists = True 'used to prevent random 503 errors caused by providing a path as the default value

        ' OverwritePrompt is off because picking an existing .puf file is a normal choice, not an
        ' overwrite.
        sfdProfFileName.OverwritePrompt = False
        sfdProfFileName.Filter = "Profile Update Files (*.puf)|*.puf|All Files (*.*)|*.*"
        sfdProfFileName.FilterIndex = 0
        sfdProfFileName.Title = "Select/Create Profile update File (*.puf)"
        sfdProfFileName.FileName = "mbm.puf"

        If sfdProfFileName.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

            ' A path starting with two backslashes is taken as a network share. Drive-letter paths
            ' are refused, including those on mapped drives.
            If Not sfdProfFileName.FileName.StartsWith("\\") Then

                MsgBox("The path selected is a local file system path and is not valid. Valid paths point to shares on the network i.e. \\host\Share\mbm.puf. Please select a valid path and try again.", MsgBoxStyle.Exclamation, "Local Path selected")
                Me.txtProfileControlFileLocation.Text = String.Empty
                Exit Sub

            End If


            ' Write access is tested on the containing folder, because the file itself may not
            ' exist yet.
            If Ellerix.TORRADORCommon.HelperClass.VerifyWriteAccessToDir(Path.GetDirectoryName(sfdProfFileName.FileName)) Then
                Me.txtProfileControlFileLocation.Text = sfdProfFileName.FileName

            Else
                MsgBox("The directory you selected is not valid or you do not have write access to it. Please select a valid directory", MsgBoxStyle.Critical, "Invalid directory")
                Me.txtProfileControlFileLocation.Text = String.Empty
                Exit Sub
            End If

            
            sfdProfFileName = Nothing


            If Not Directory.Exists(Path.GetDirectoryName(Me.txtProfileControlFileLocation.Text)) Then

            End If

        End If

    End Sub

End Class
