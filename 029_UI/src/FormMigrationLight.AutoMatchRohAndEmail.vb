' Handles the migration form's option and settings controls: auto-matching recipients, the
' background migrator, the export of unmatched recipients, credential pickers, RPC-over-HTTPS
' settings, notification e-mail addresses and target language settings. Most handlers either copy
' a control's state into the shared migrationPack settings object or enable and disable related
' controls, so the form and the package stay in step. Auto-matching is split across a dropdown
' button's click, a menu item and the dropdown's close event, which share the
' _AdvancedButtonClicked flag. An update check runs on a BackgroundWorker and hands its result to
' the UI thread through ReportProgress with progress value 12.
Imports Ellerix.MMMADAccountManagement
Imports ADODB
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.DirectoryServices
Imports System.DirectoryServices.AccountManagement
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORExchangeDelegateProcessor

Imports UI.PasswordExtensions
Imports ImSource.Providers.Modioti
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Infragistics.Win.UltraWinListView
Imports System.Drawing


Partial Public Class FormMigrationLight
  Inherits System.Windows.Forms.Form

#Region "Automatching Recipients"
  ''' <summary>
  ''' Pressing the main part of the dropdown button scans with an empty search root, while the
  ''' container menu item leads to a scan rooted at a chosen OU. Dry-run mode and intra-org
  ''' migrations refuse the feature before any scan starts.
  ''' </summary>
  Private Sub btnAutoMatch_Click(sender As System.Object, e As System.EventArgs) Handles btnAutoMatch.Click
    DoShowHideCustomMatchLabel()
    If migrationPack.IsDryRunMode Then
      ' SupressAllDryRunWarnings only silences the message; the handler still exits without
      ' scanning.
      If Not SupressAllDryRunWarnings Then
        MsgBox("You cannot use this feature in Dry Run Mode. You must use the create accounts button.", MsgBoxStyle.Information)
      End If
      Exit Sub
    End If

    If migrationPack.MigrationType.IntraOrgMigration Then
      MsgBox("You cannot use this feature in intra-org (Mixed Mode) migrations. You must use the create accounts button.", MsgBoxStyle.Information)
      Exit Sub
    End If
    ' Any exception from the scan is shown in a message box instead of escaping the click handler.
    Try
      StartAutoScan("")
    Catch ex As Exception
      MessageBox.Show(ex.Message, "AutoScan Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Try
  End Sub
  ''' <summary>
  ''' Only raises the flag and closes the dropdown; the OU prompt and scan happen in
  ''' btnAutoMatch_ClosedUp, which reads and clears the flag.
  ''' </summary>
  Private Sub AutoMatchByContainer_Click(sender As Object, e As EventArgs) Handles AutoMatchByContainer.Click
    _AdvancedButtonClicked = True
    btnAutoMatch.CloseUp()
  End Sub
  ''' <summary>
  ''' Runs every time the dropdown closes, so the scan is started only when
  ''' AutoMatchByContainer_Click set the flag first. Unlike the plain click, this path also refuses
  ''' Office 365 based targets.
  ''' </summary>
  Private Sub btnAutoMatch_ClosedUp(sender As Object, e As EventArgs) Handles btnAutoMatch.ClosedUp
    If migrationPack.IsDryRunMode Then
      If Not SupressAllDryRunWarnings Then
        MsgBox("You cannot use this feature in Dry Run Mode. You must use the create accounts button.", MsgBoxStyle.Information)
      End If
      Exit Sub
    End If
    If migrationPack.MigrationType.IntraOrgMigration Then
      MsgBox("You cannot use this feature in intra-org (Mixed Mode) migrations. You must use the create accounts button.", MsgBoxStyle.Information)
      Exit Sub
    End If
    If migrationPack.IsOffice365BasedTarget Then
      MsgBox("You cannot use this feature in Office 365 based migrations.", MsgBoxStyle.Information)
      Exit Sub
    End If
    If _AdvancedButtonClicked Then
      ' The flag is cleared before prompting so that a later ordinary close of the dropdown does
      ' not open the OU browser again.
      _AdvancedButtonClicked = False
      Try
        Dim el As String = ShowTreeView(Ellerix.TORRADORAdBrowser.AdBrowser.AllowedObjectTypes.organizationalUnit, migrationPack.TargetEnvironment, True, "ContainerPath", False, "Select OU as search root")
        ' An empty result from the tree view ends the handler without scanning.
        If el = String.Empty Then Exit Sub
        StartAutoScan(el)
      Catch ex As Exception
        MessageBox.Show(ex.Message, "AutoScan Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
      End Try


    End If
  End Sub


#End Region

#Region "Background Migrator Settings"

  Private Sub chkUseBackgroundMigrator_CheckedChanged(sender As Object, e As EventArgs) Handles chkUseBackgroundMigrator.CheckedChanged
    ' The auto-start option only makes sense with the background migrator, so its checkbox is
    ' enabled only while this one is checked. The choice is also written straight into
    ' migrationPack.
    chkAutoStartStageTwo.Enabled = chkUseBackgroundMigrator.Checked
    migrationPack.UseBackgroundMigrator = chkUseBackgroundMigrator.Checked
  End Sub
  Private Sub txtMessageDays_ValueChanged(sender As Object, e As EventArgs) Handles txtMessageDays.ValueChanged

  End Sub
#End Region

#Region "lstvUnmatchedRecipients"
  Private Sub lstvUnmatchedRecipients_ItemActivated(sender As Object, _
                                                    e As Infragistics.Win.UltraWinListView.ItemActivatedEventArgs _
                                                    ) Handles lstvUnmatchedRecipients.ItemActivated
  End Sub

#End Region

#Region "Configure Background Migrator"
  ''' <summary>
  ''' Starts MBMM.exe from the application's base directory with the /configure switch and keeps
  ''' this form disabled until that process exits.
  ''' </summary>
  Private Sub btnConfigureBackgroundMigrator_Click(sender As Object, e As EventArgs) Handles btnConfigureBackgroundMigrator.Click
    Dim p As Process = New Process
    p.StartInfo = New ProcessStartInfo(IO.Path.Combine(AppDomain.CurrentDomain.SetupInformation.ApplicationBase, "MBMM.exe"), "/configure")

    Try
      p.Start()
      Me.Enabled = False
      ' Polling with DoEvents keeps this form repainting while it is disabled and the external
      ' process is running.
      While p.HasExited = False
        System.Threading.Thread.Sleep(250) 'a quarter second - helps with CPU usage
        Application.DoEvents()
      End While
      Me.Enabled = True
      Me.BringToFront()
      ' Setting TopMost on and straight off again brings the window to the front without leaving
      ' it always on top.
      Me.TopMost = True
      Me.TopMost = False
    Catch excp As Exception
      ' Re-enabled here too, because the exception may come after the form was disabled.
      Me.Enabled = True
      MessageBox.Show("The background migrator configuration could not be started. The error was: " & excp.Message, "Configuration Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Try
  End Sub
#End Region


#Region "butExportUnmatched"
  ''' <summary>
  ''' Writes the unmatched list as a tab-separated file with a DISPLAYNAME and DISTINGUISHEDNAME
  ''' header, taking each item's text and its "DN" subitem. An empty list only beeps.
  ''' </summary>
  Private Sub butExportUnmatched_Click(sender As Object, e As EventArgs) Handles butExportUnmatched.Click
    If lstvUnmatchedRecipients.Items.Count = 0 Then
      Beep()
      Exit Sub
    End If

    Try
      With SFD_Tab
        .InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments
        ' The default file name uses the enum name of the source Exchange version, so the file
        ' tells which source environment the list came from.
        .FileName = "Unmatched recipients from " & [Enum].GetName(GetType(Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion), migrationPack.MigrationType.SourceExchangeVersion) & ".TAB"
        If Not .ShowDialog() = DialogResult.OK Then
          Exit Sub
        End If
        ' An existing file is deleted first so that CreateText starts from an empty file.
        If IO.File.Exists(.FileName) Then IO.File.Delete(.FileName)
        Dim tw As IO.StreamWriter = IO.File.CreateText(.FileName)
        tw.WriteLine("DISPLAYNAME" & vbTab & "DISTINGUISHEDNAME")
        Cursor = Cursors.WaitCursor

        For Each lvl As UltraListViewItem In lstvUnmatchedRecipients.Items
          ' Both fields are wrapped in double quotes, so a display name containing a tab still
          ' stays in a single column.
          tw.WriteLine(Chr(34) & lvl.Text & Chr(34) & vbTab & Chr(34) & lvl.SubItems("DN").Value.ToString & Chr(34))
        Next
        tw.Flush()
        tw.Close()
        tw.Dispose()
      End With
    Catch ex As Exception
      MsgBox("Error exporting list of unmatched recipients. The error was: " & ex.ToString, MsgBoxStyle.Critical, "Error during export")
    End Try
    ' Reset after the Try block so the wait cursor is cleared whether or not the export failed.
    Cursor = Cursors.Default
  End Sub

#End Region

#Region "Credential Pickers"
  ''' <summary>
  ''' Fills credsSourceAD from the credentials dialog. A user name of the form DOMAIN\name becomes
  ''' Domain "DOMAIN" and Username "name", and name@suffix becomes Domain "suffix" and Username
  ''' "name". A name without either character is kept whole and the domain is left unchanged.
  ''' </summary>
  Private Sub btnSelectSourceCredentials_Click(sender As Object, e As EventArgs)
    Using cform As Ellerix.Components.frmCredentials = New Ellerix.Components.frmCredentials
      If cform.ShowDialog(Me) = DialogResult.OK Then
        credsSourceAD.Server = cform.SelectedServer
        credsSourceAD.Username = cform.SelectedUsername
        If credsSourceAD.Username.Contains("\") Then
          credsSourceAD.Domain = credsSourceAD.Username.Split("\"c)(0)
          credsSourceAD.Username = credsSourceAD.Username.Split("\"c)(1)
        ElseIf credsSourceAD.Username.Contains("@") Then
          credsSourceAD.Domain = credsSourceAD.Username.Split("@"c)(1)
          credsSourceAD.Username = credsSourceAD.Username.Split("@"c)(0)
        End If
        credsSourceAD.Password = cform.SelectedPassword
      End If
      cform.Close()
    End Using
  End Sub
  ''' <summary>
  ''' Same splitting rules as the source picker, written into credsTargetAD.
  ''' </summary>
  Private Sub btnSelectTargetCreds_Click(sender As Object, e As EventArgs)
    Using cform As Ellerix.Components.frmCredentials = New Ellerix.Components.frmCredentials
      If cform.ShowDialog(Me) = DialogResult.OK Then
        credsTargetAD.Server = cform.SelectedServer
        credsTargetAD.Username = cform.SelectedUsername
        If credsTargetAD.Username.Contains("\") Then
          credsTargetAD.Domain = credsTargetAD.Username.Split("\"c)(0)
          credsTargetAD.Username = credsTargetAD.Username.Split("\"c)(1)
        ElseIf credsTargetAD.Username.Contains("@") Then
          credsTargetAD.Domain = credsTargetAD.Username.Split("@"c)(1)
          credsTargetAD.Username = credsTargetAD.Username.Split("@"c)(0)
        End If
        credsTargetAD.Password = cform.SelectedPassword
      End If
    End Using
  End Sub

#End Region

#Region "Start Time Cancel/Go Now"

  ''' <summary>
  ''' Only sets the flag; nothing in these handlers clears it again.
  ''' </summary>
  Private Sub lblMigStart_StartTime_ButCancel_Click(sender As Object, e As EventArgs) Handles lblMigStart_StartTime_ButCancel.Click
    _Delay_Cancel = True
  End Sub
  Private Sub lblMigStart_StartTime_ButGoNow_Click(sender As Object, e As EventArgs) Handles lblMigStart_StartTime_ButGoNow.Click
    _Delay_GONOW = True
  End Sub
#End Region

#Region "ROH"
  ''' <summary>
  ''' The ROH settings are kept as a string in the button's Tag. It is passed to the dialog as the
  ''' starting value and replaced by the dialog's ToString only when the user presses OK.
  ''' </summary>
  Private Sub btnConfigureROHSource_Click(sender As Object, e As EventArgs) Handles btnConfigureROHSource.Click
    Dim rsf As frmROHSettings = New frmROHSettings(btnConfigureROHSource.Tag, "Configure RPC-over-HTTPs settings for the source environment")
    rsf.StartPosition = FormStartPosition.CenterParent
    If rsf.ShowDialog(Me) = DialogResult.OK Then
      btnConfigureROHSource.Tag = rsf.ToString()
      ' Called directly so the "configured" caption updates at once instead of waiting for the
      ' next paint or mouse move.
      btnConfigureROHSource_Paint(sender, Nothing)
    End If
    ' This runs even when the dialog was cancelled. With LDAP turned off for the source, an
    ' "usingpwf=true" entry anywhere in the settings string, in any letter case, switches the
    ' source picker from the address book to the password list.
    If chkNoLDAP_Source.Checked Then
      If TypeOf (btnConfigureROHSource.Tag) Is String AndAlso btnConfigureROHSource.Tag.ToString().IndexOf("usingpwf=true", StringComparison.OrdinalIgnoreCase) >= 0 Then
        btnPickFromPasswordList.Visible = True
        btnPickSourceFromAB.Visible = False
      Else
        btnPickFromPasswordList.Visible = False
        btnPickSourceFromAB.Visible = True

      End If
    End If
    ' Setting the variable to Nothing does not dispose the dialog; it only drops the reference.
    rsf = Nothing
  End Sub
  ''' <summary>
  ''' Wired to both Paint and MouseMove so the caption follows the Tag. Any string longer than five
  ''' characters counts as configured, so a Tag of Nothing or "" shows "settings are not configured"
  ''' in maroon.
  ''' </summary>
  Private Sub btnConfigureROHSource_Paint(sender As Object, e As EventArgs) Handles btnConfigureROHSource.Paint, btnConfigureROHSource.MouseMove
    If TypeOf (btnConfigureROHSource.Tag) Is String AndAlso btnConfigureROHSource.Tag.ToString.Length > 5 Then
      btnConfigureROHSource.Values.ExtraText = "settings are configured"
      btnConfigureROHSource.StateCommon.Content.LongText.Color1 = Color.Green
    Else
      btnConfigureROHSource.Values.ExtraText = "settings are not configured"
      btnConfigureROHSource.StateCommon.Content.LongText.Color1 = Color.Maroon
    End If
  End Sub

  ''' <summary>
  ''' Same flow as the source button, but without the password-list or address-book switch.
  ''' </summary>
  Private Sub btnConfigureROHTarget_Click(sender As Object, e As EventArgs) Handles btnConfigureROHTarget.Click
    Dim rsf As frmROHSettings = New frmROHSettings(btnConfigureROHTarget.Tag, "Configure RPC-over-HTTPs settings for the target environment")
    rsf.StartPosition = FormStartPosition.CenterParent
    If rsf.ShowDialog(Me) = DialogResult.OK Then
      btnConfigureROHTarget.Tag = rsf.ToString()
      btnConfigureROHTarget_Paint(sender, Nothing)
    End If
    rsf = Nothing
  End Sub
  ''' <summary>
  ''' Same length rule as the source caption.
  ''' </summary>
  Private Sub btnConfigureROHTarget_Paint(sender As Object, e As EventArgs) Handles btnConfigureROHTarget.Paint, btnConfigureROHTarget.MouseMove
    If TypeOf (btnConfigureROHTarget.Tag) Is String AndAlso btnConfigureROHTarget.Tag.ToString.Length > 5 Then
      btnConfigureROHTarget.Values.ExtraText = "settings are configured"
      btnConfigureROHTarget.StateCommon.Content.LongText.Color1 = Color.Green
    Else
      btnConfigureROHTarget.Values.ExtraText = "settings are not configured"
      btnConfigureROHTarget.StateCommon.Content.LongText.Color1 = Color.Maroon
    End If
  End Sub
  Private Sub chkUseROHforSource_CheckedChanged(sender As Object, e As EventArgs) Handles chkUseROHforSource.CheckedChanged
    btnConfigureROHSource.Enabled = chkUseROHforSource.Checked
  End Sub

  Private Sub chkUseROHfortarget_CheckedChanged(sender As Object, e As EventArgs) Handles chkUseROHforTarget.CheckedChanged
    btnConfigureROHTarget.Enabled = chkUseROHforTarget.Checked
  End Sub

  ''' <summary>
  ''' The MAPI check runs only on the first click, because the Tag is set to "OK" afterwards in
  ''' every case. A MAPI major version of 10 or lower turns the option off and disables the checkbox
  ''' for the rest of the session.
  ''' </summary>
  Private Sub chkUseROHforSource_Click(sender As Object, e As EventArgs) Handles chkUseROHforSource.Click
    If chkUseROHforSource.Tag Is Nothing Then
      Dim mapiver As FileVersionInfo = HelperClass.MapiVersion
      If mapiver.FileMajorPart <= 10 Then
        MsgBox("RPC-Over-HTTPs is only supported by Microsoft Outlook 2003 and later.  The current version of mapi, " & mapiver.ToString & ", is not supported for this option.", MsgBoxStyle.Information, "No Support")
        chkUseROHforSource.Checked = False
        chkUseROHforSource.Enabled = False
      Else
        ' Raises lmCompatibilityLevel under the HKLM LSA key to 2 only when it is lower; a higher
        ' level is kept. This is a machine-wide setting, so the write needs access to HKLM.
        EnsureLmCompatibilityLevel()
      End If
    End If
    chkUseROHforSource.Tag = "OK"
  End Sub

  ''' <summary>
  ''' The value is first read through a read-only key, so no write access is needed when the level
  ''' is already 2 or higher. A missing value counts as below 2. If the LSA key cannot be opened,
  ''' nothing is changed.
  ''' </summary>
  Friend Shared Sub EnsureLmCompatibilityLevel()
    Try
      Using regkey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("System\CurrentControlSet\Control\LSA", False)
        If regkey Is Nothing Then Exit Sub
        Dim current As Object = regkey.GetValue("lmCompatibilityLevel")
        If current IsNot Nothing AndAlso CInt(current) >= 2 Then Exit Sub
      End Using
      Using regkey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("System\CurrentControlSet\Control\LSA", True)
        If regkey IsNot Nothing Then regkey.SetValue("lmCompatibilityLevel", 2)
      End Using
    Catch ex As Exception
      MsgBox("The LAN Manager authentication level could not be updated. The error was: " & ex.Message, MsgBoxStyle.Information, "Registry")
    End Try
  End Sub
  ''' <summary>
  ''' Same first-click MAPI check and LAN Manager level update as the source checkbox.
  ''' </summary>
  Private Sub chkUseROHforTarget_Click(sender As Object, e As EventArgs) Handles chkUseROHforTarget.Click
    If chkUseROHforTarget.Tag Is Nothing Then
      Dim mapiver As FileVersionInfo = HelperClass.MapiVersion
      If mapiver.FileMajorPart <= 10 Then
        MsgBox("RPC-Over-HTTPs is only supported by Microsoft Outlook 2003 and later.  The current version of mapi, " & mapiver.ToString & ", is not supported for this option.", MsgBoxStyle.Information, "No Support")
        chkUseROHforTarget.Checked = False
        chkUseROHforTarget.Enabled = False
      Else
        EnsureLmCompatibilityLevel()
      End If
    End If
    chkUseROHforTarget.Tag = "OK"
  End Sub

#End Region

  ''' <summary>
  ''' The dialog starts with the stored domain controller only when one is set, and the chosen one
  ''' is written back into migrationPack only on OK.
  ''' </summary>
  Private Sub CmdAssocSelectCredentials_Click(sender As Object, e As EventArgs)

    Using frAssociatedSelectForm As FrmAssocExternalCredentials = New FrmAssocExternalCredentials
      With frAssociatedSelectForm
        If Not migrationPack.UISettings.UIMigrationOptions.AssociatedExternalAccountDomainInfo.DomainController Is Nothing Then
          .Dc = migrationPack.UISettings.UIMigrationOptions.AssociatedExternalAccountDomainInfo.DomainController
        End If
        .MigrationPackage = migrationPack
        If .ShowDialog(Me) = DialogResult.OK Then
          migrationPack.UISettings.UIMigrationOptions.AssociatedExternalAccountDomainInfo.DomainController = .Dc
        End If
      End With
    End Using

  End Sub

  Private Sub btnChangeLinkedCreds_Click(sender As Object, e As EventArgs)
    frmLinkedCredentials.ShowDialog(Me)
  End Sub

  ''' <summary>
  ''' Runs on the worker thread; the result reaches the UI only through ReportProgress.
  ''' </summary>
  Private Sub BGwCheckForUpdates_DoWork(sender As Object, _
                                        e As System.ComponentModel.DoWorkEventArgs _
                                        ) Handles BGwCheckForUpdates.DoWork
    CheckForUpdates(CType(sender, System.ComponentModel.BackgroundWorker))
  End Sub
  Private Sub BGwCheckForUpdates_ProgressChanged(sender As Object, _
                                                 e As System.ComponentModel.ProgressChangedEventArgs _
                                                 ) Handles BGwCheckForUpdates.ProgressChanged
    ' Progress value 12 is the marker CheckForUpdates uses when it hands over the version table,
    ' so other progress values are ignored.
    If e.ProgressPercentage = 12 Then
      If Not e.UserState Is Nothing Then
        Dim currentVersionInfo As Hashtable
        currentVersionInfo = CType(e.UserState, Hashtable)
        ' Both versions must contain a dot, because System.Version cannot parse a single number.
        If Not String.IsNullOrEmpty(lblFileVersion.Text) AndAlso lblFileVersion.Text.Contains(".") AndAlso currentVersionInfo("Version").ToString.Contains(".") Then
          Dim currentversion As Version = New Version(lblFileVersion.Text.Trim)
          Dim updateavailableversion As Version = New Version(currentVersionInfo("Version").ToString.Trim)

          Dim newversionisavailable As Boolean = False
          ' System.Version compares each part as a number, so an installed 4.2.1 is older than
          ' 4.10.0, while a plain string comparison would rank them the other way round.
          If currentversion.CompareTo(updateavailableversion) < 0 Then newversionisavailable = True
          If newversionisavailable Then
            If currentVersionInfo.ContainsKey("DownloadURL") Then DownloadUrl = currentVersionInfo("DownloadURL").ToString
            Dim updDialog As UpdateDialog = New UpdateDialog
            updDialog.UpdateData = currentVersionInfo
            updDialog.InstalledVersion = lblFileVersion.Text.Trim
            If updDialog.ShowDialog(Me) = DialogResult.Yes Then
              Dim downloadUri As Uri = Nothing
              ' The browser is opened only for an absolute http or https address. The application
              ' then exits with the close prompt turned off; any other address leaves the
              ' application running.
              If Uri.TryCreate(DownloadUrl, UriKind.Absolute, downloadUri) AndAlso _
                 (downloadUri.Scheme = Uri.UriSchemeHttp OrElse downloadUri.Scheme = Uri.UriSchemeHttps) Then
                Process.Start(downloadUri.AbsoluteUri)
                _PromptFormClose = False
                System.Windows.Forms.Application.Exit()
              End If
            End If
          End If
        End If
      End If
    End If
  End Sub
  ''' <summary>
  ''' Reports only when the returned table has a "Version" key. Any exception is swallowed, so a
  ''' failed check shows nothing to the user.
  ''' </summary>
  Private Sub CheckForUpdates(Bgw As BackgroundWorker)
    Try
      Dim currentVersionInfo As Hashtable = HelperClass.CheckForUpdates("https://download.example/products/updates/CurrentExpressVersion.txt", lblFileVersion.Text)
      If Not currentVersionInfo Is Nothing Then
        If currentVersionInfo.ContainsKey("Version") Then
          Bgw.ReportProgress(12, currentVersionInfo)
        End If
      End If
    Catch ex As Exception
    End Try
  End Sub
  Private Sub DoDryRunUI()
    migrationPack.IsDryRunMode = False
    migrationPack.IsDryRunMode = False
  End Sub

  Private Sub chkDryRun_CheckedChanged(sender As Object, e As EventArgs)
    DoDryRunUI()
  End Sub
  Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
    Try
      Process.Start("http://download.example/docs/drm.pdf")
    Catch ex As Exception

    End Try
  End Sub
#Region "Email"
  ''' <summary>
  ''' An address that is already in the list is not added a second time, and the list view is
  ''' rebuilt only when something was added.
  ''' </summary>
  Private Sub cmdAddEmailAddress_Click(sender As Object, e As EventArgs) Handles cmdAddEmailAddress.Click
    Using ef As FrmNewEmailAddress = New FrmNewEmailAddress()
      If ef.ShowDialog(Me) = DialogResult.OK Then
        If Not _listOfEmailAddressesToSendTo.Contains(ef.EmailAddress) Then
          _listOfEmailAddressesToSendTo.Add(ef.EmailAddress)
          FillEmailList()
        End If
      End If
    End Using
  End Sub
  ''' <summary>
  ''' Rebuilds the view from _listOfEmailAddressesToSendTo, which holds the real data. Rebuilding
  ''' clears the selection, so the remove button is disabled, and the test button is enabled only
  ''' while at least one address exists.
  ''' </summary>
  Private Sub FillEmailList()
    lvEmailAddresses.BeginUpdate()
    lvEmailAddresses.Items.Clear()
    For Each s As String In _listOfEmailAddressesToSendTo
      Dim lvi As System.Windows.Forms.ListViewItem = lvEmailAddresses.Items.Add(s)
    Next
    lvEmailAddresses.EndUpdate()
    cmdRemoveEmail.Enabled = False
    If _listOfEmailAddressesToSendTo.Count = 0 Then
      cmdTestEmail.Enabled = False
    Else
      cmdTestEmail.Enabled = True
    End If
  End Sub

  ''' <summary>
  ''' Removing is allowed only when exactly one item is selected.
  ''' </summary>
  Private Sub lvEmailAddresses_MouseClick(sender As Object, e As MouseEventArgs) Handles lvEmailAddresses.MouseClick
    If lvEmailAddresses.SelectedItems.Count = 1 Then
      cmdRemoveEmail.Enabled = True
    Else
      cmdRemoveEmail.Enabled = False
    End If
  End Sub

  ''' <summary>
  ''' Checks the selection again because it may have changed since the mouse click enabled the
  ''' button.
  ''' </summary>
  Private Sub cmdRemoveEmail_Click(sender As Object, e As EventArgs) Handles cmdRemoveEmail.Click
    If lvEmailAddresses.SelectedItems.Count <> 1 Then
      cmdRemoveEmail.Enabled = False
      Exit Sub
    End If
    If _listOfEmailAddressesToSendTo.Contains(lvEmailAddresses.SelectedItems(0).Text) Then
      _listOfEmailAddressesToSendTo.Remove(lvEmailAddresses.SelectedItems(0).Text)
      FillEmailList()
    End If
  End Sub

  ''' <summary>
  ''' Turning notifications on enables the interval, add and test controls, while remove waits for a
  ''' selection. Turning them off disables all four.
  ''' </summary>
  Private Sub ChkSendNotications_CheckedChanged(sender As Object, e As EventArgs) Handles ChkSendNotications.CheckedChanged
    If ChkSendNotications.Checked Then
      NumNotifyEveryXMins.Enabled = True
      cmdAddEmailAddress.Enabled = True
      cmdRemoveEmail.Enabled = False
      cmdTestEmail.Enabled = True
    Else
      NumNotifyEveryXMins.Enabled = False
      cmdAddEmailAddress.Enabled = False
      cmdRemoveEmail.Enabled = False
      cmdTestEmail.Enabled = False
    End If
  End Sub
#End Region

#Region "Don't allow tab selection when migration running"
  ''' <summary>
  ''' Cancelling ActiveTabChanging keeps the current tab whenever AllowTabChange is False.
  ''' </summary>
  Private Sub UltraTab_Wizard_ActiveTabChanging(sender As Object, e As Infragistics.Win.UltraWinTabControl.ActiveTabChangingEventArgs) Handles UltraTab_Wizard.ActiveTabChanging
    If Not AllowTabChange Then e.Cancel = True

  End Sub
#End Region

  ''' <summary>
  ''' One handler serves six link labels, and all of them open the same document. Any error from
  ''' starting the browser is ignored.
  ''' </summary>
  Private Sub LinkLabel2_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked, LinkLabel3.LinkClicked, LinkLabel5.LinkClicked, LinkLabel7.LinkClicked, LinkLabel6.LinkClicked, LinkLabel1.LinkClicked
    Try
      Process.Start("http://download.example/Docs/Cached-Credential-Manger.pdf")
    Catch ex As Exception

    End Try
  End Sub
  Private Sub LinkLabel4_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)

  End Sub
  Private Sub lnk365Account_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
    Try
      Process.Start("https://portal.microsoftonline.com")
    Catch ex As Exception

    End Try
  End Sub

  ''' <summary>
  ''' The exclusion dialog stores its list in the app settings, so once it closes the setting is
  ''' read back and the label is shown only when at least one message class is listed.
  ''' </summary>
  Private Sub btnCustomMessageTypeExclusions_Click(sender As Object, e As EventArgs) Handles btnCustomMessageTypeExclusions.Click
    Dim mf As frmMessageClassExclusions = New frmMessageClassExclusions
    mf.ShowDialog(Me)
    Dim stringarray() As String = HelperClass.ObtainAppSetting("MessageClassesToIgnore", HelperClass.AppSettingType.String, "Control", False, "")
    If Not stringarray Is Nothing AndAlso stringarray.Length > 0 Then
      lblMessageClassExclusionsAreInUse.Show()
    Else
      lblMessageClassExclusionsAreInUse.Hide()
    End If
  End Sub

  ''' <summary>
  ''' Each language control writes its value straight into migrationPack's Exchange general
  ''' settings, so the package always matches the form.
  ''' </summary>
  Private Sub chkApplyLanguageSettingToBatch_CheckedChanged(sender As Object, e As EventArgs) Handles chkApplyLanguageSettingToBatch.CheckedChanged
    pnlEx2013LanguageSettings.Enabled = chkApplyLanguageSettingToBatch.Checked
    migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.ExchApplyLanguageToBatch = chkApplyLanguageSettingToBatch.Checked
  End Sub

  Private Sub chkUseExch2013LanguageMappingFile_CheckedChanged(sender As Object, e As EventArgs) Handles chkUseExch2013LanguageMappingFile.CheckedChanged
    txtExch2013LanguageMappingFile.Enabled = chkUseExch2013LanguageMappingFile.Checked
    migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.Exch2013UseLanguageMappingFile = chkUseExch2013LanguageMappingFile.Checked
  End Sub

  ''' <summary>
  ''' The chosen path is stored only when the user presses OK; a cancelled dialog leaves the text
  ''' box and the package unchanged.
  ''' </summary>
  Private Sub btnExch2013LanguageMappingFile_Click(sender As Object, e As EventArgs) Handles btnExch2013LanguageMappingFile.Click
    Dim ofd As OpenFileDialog = New OpenFileDialog
    ofd.Title = "Select a Language Mapping File"
    ofd.AddExtension = True
    ofd.AutoUpgradeEnabled = True
    ofd.CheckFileExists = True
    ofd.CheckPathExists = True
    ofd.DefaultExt = ".lang"
    ofd.DereferenceLinks = True
    ofd.Filter = "Language Mapping Files (*.lang)|*.lang|All files (*.*)|*.*"
    ofd.FilterIndex = 0
    ofd.Multiselect = False
    If ofd.ShowDialog(Me) = DialogResult.OK Then
      txtExch2013LanguageMappingFile.Text = ofd.FileName
      migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.Exch2013LanguageMappingFile = txtExch2013LanguageMappingFile.Text
    End If
    ofd.Dispose()
    ofd = Nothing
  End Sub

  Private Sub cboExch2013Languages_BeforeDropDown(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles cboExch2013Languages.BeforeDropDown
    Dim t As Infragistics.Win.ValueListItem = cboExch2013Languages.SelectedItem
  End Sub

  ''' <summary>
  ''' Stores the DataValue of the selected item as text, not the text shown in the list.
  ''' </summary>
  Private Sub cboExch2013Languages_SelectionChanged(sender As Object, e As EventArgs) Handles cboExch2013Languages.SelectionChanged
    migrationPack.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.ExchSelectedBatchLanguage = cboExch2013Languages.SelectedItem.DataValue.ToString
  End Sub

  ''' <summary>
  ''' Unlike the other link handlers, a failure to open the page is shown to the user in full.
  ''' </summary>
  Private Sub lblMsExchUserCulture_Click(sender As Object, e As EventArgs) Handles lblMsExchUserCulture.LinkClicked
    Try
      Process.Start("http://blogs.technet.com/b/exchange/archive/2009/01/28/3406832.aspx")
    Catch ex As Exception
      MsgBox(ex.ToString, MsgBoxStyle.Critical, "Error")
    End Try
  End Sub

End Class
