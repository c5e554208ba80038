' Runs the source-selection step of the migration form. Browsing the source directory or importing
' a tab-delimited file adds recipients to the shared migration package, and the list view is then
' rebuilt from the package's selections instead of being edited in place. Remove and VIP marking
' work on the list's selected items, whose Tag leads back to the package selection. Picking an
' Office 365 target first checks PowerShell modules, the registry PowerShell engine entry and the
' WinRM service, and clears the choice if any check fails. After adding, importing or removing,
' Next and the report button are enabled only while the list has at least one item.
Imports uw = Infragistics.Win
Imports Infragistics.Win.UltraWinListView
Imports Infragistics.Win.UltraWinTree
Imports Ellerix.AppUtils

Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.Directory
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon.EnumAndConstant
Imports Ellerix.TORRADORCommon.EllerixADHelperClass
Imports Ellerix.TORRADORAdBrowser
Imports Powershell
Imports Powershell.PSGraph
Imports ComponentFactory.Krypton.Toolkit

Imports System.IO
Imports System.Net.Mail

Partial Public Class FormMigrationLight
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Entry point for directory browsing: a ManualPSTOnly source type gets no directory browse, so
    ''' the method returns before the dialog is built.
    ''' </summary>
    Private Sub DoSourceObjectBrowse()
        If migrationPack.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.ManualPSTOnly Then
            Return
        End If
        DoBrowseForADRecipients()
    End Sub

    Private Sub CmdBrowseForSourceObjects_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butBrowseForSourceObjects.Click
        ' Acts only when the click came from the browse button itself, so a shared or forwarded
        ' click from another control does nothing here.
        If sender Is butBrowseForSourceObjects Then
            DoSourceObjectBrowse2()
        End If
    End Sub

    ''' <summary>
    ''' Opens the directory browser with the source domain controller's credentials, then adds each
    ''' picked recipient as a new MigrationSelection within the license limit. Afterwards it
    ''' rebuilds the list view, the button states and the count label, and lists any recipients that
    ''' failed validation.
    ''' </summary>
    Private Sub DoBrowseForADRecipients()

        Dim frm As New FormBrowseAD
        Dim rec As ADHelper.iObject
        Dim mg As MigrationSelection
        Dim FailedSelections As New ArrayList

        Try
            ' Only users and contacts can be picked, several at once, and containers cannot be
            ' chosen, so every returned item is a single recipient object.
            frm.AllowContainerSelection = False
            frm.AllowedObjectTypes = ADBrowserAPI.AllowedObjectTypes.UserAndContact
            frm.AllowMultiSelection = True
            frm.DialogTitle = "Select recipients for migration"

            Dim cred As New Ellerix.TORRADORAdBrowser.ADBrowserAuthPackage
            ' Credentials and server come from the source environment's domain controller
            ' settings, so a wrong value there surfaces as the exception reported just below.
            cred.authenticationType = DirectoryServices.AuthenticationTypes.FastBind
            cred.Domain = migrationPack.SourceEnvironment.DomainController.Domain
            cred.Password = migrationPack.SourceEnvironment.DomainController.Password
            cred.ServerName = migrationPack.SourceEnvironment.DomainController.DomainControllerName
            cred.UserName = migrationPack.SourceEnvironment.DomainController.UserName
            cred.Port = CInt(migrationPack.SourceEnvironment.DomainController.LdapPort)

            frm.AuthPackage = cred
            frm.ShowDialog()
        Catch ex As Exception
            ' If the dialog cannot be built or shown, the user sees the full exception text and
            ' nothing in the package or list changes.
            MsgBox(ex.ToString, MsgBoxStyle.Exclamation, "Cant display browse window")
            Exit Sub
        End Try

        Try
            If frm.DialogResult = DialogResult.OK Then

                ' The selection must be non-empty and must not exceed either the licCount field or
                ' the licCount value stored on the AppDomain; both limits apply. Example: with a
                ' limit of 50, picking 60 recipients goes to the ElseIf branch and nothing is
                ' added. Picking none matches neither branch, and the list stays as it was.
                If frm.SelectedRecipients.Count <> 0 AndAlso frm.SelectedRecipients.Count <= Integer.Parse(licCount) AndAlso
                frm.SelectedRecipients.Count <= AppDomain.CurrentDomain.GetData("licCount") Then

                    lstvSourceSelectionsLV.BeginUpdate()
                    Cursor = Cursors.WaitCursor

                    Dim MaxObjectLoop As Integer = frm.SelectedRecipients.Count - 1
                    For x = 0 To MaxObjectLoop
                        rec = frm.SelectedRecipients.Item(x)
                        If rec IsNot Nothing Then
                            ' A recipient whose DN is already in the package is skipped, so
                            ' browsing the same user twice never creates a second selection.
                            If migrationPack.MigrationSelections.ContainsSourceRecipientBySourceDN(rec.DN) = False Then 'Cover alternate case where user has been added with different online status
                                ' A recipient is added only when ValidateSourceSelections returns
                                ' False. When it returns True the recipient is left out, and the
                                ' shared FailedSelections list is shown to the user at the end.
                                If ValidateSourceSelections(rec, FailedSelections) = False Then
                                    mg = New MigrationSelection(rec)
                                    migrationPack.MigrationSelections.Add(mg)
                                End If
                            End If
                        End If
                    Next

                    ' The list is cleared and refilled from the package, so it always mirrors
                    ' MigrationSelections, including entries added earlier by other means.
                    lstvSourceSelectionsLV.Items.Clear()
                    Dim mb() As UltraListViewItem = migrationPack.MigrationSelections.GetListViewItems_SourceSelections
                    lstvSourceSelectionsLV.Items.AddRange(mb)
                    UpdateSelectedMBLabel(mb)
                    Cursor = Cursors.Default
                ElseIf frm.SelectedRecipients.Count > Integer.Parse(licCount) OrElse frm.SelectedRecipients.Count > AppDomain.CurrentDomain.GetData("licCount") Then
                    MsgBox("You have selected too many source objects.  Your current license only allow you to migrate " & licCount & " objects." & vbCr & _
                    "Please contact sales@vendor.example if you need more licenses.", MsgBoxStyle.Information, "Not Enough Licenses!")
                    Exit Sub
                End If

                lstvSourceSelectionsLV.EndUpdate()
                GroupSourceRecipientScreen()
            End If

            ' Runs even when the dialog was cancelled, so the buttons always match what the list
            ' holds now.
            If lstvSourceSelectionsLV.Items.Count <> 0 Then
                btnNext.Enabled = True
                butReportSourceObjects.Enabled = True
            Else
                btnNext.Enabled = False
                butReportSourceObjects.Enabled = False
            End If

            'lets see count of objects actually added and adjust the number on the form.
            Dim selCount As Integer = lstvSourceSelectionsLV.Items.Count
            ' The label text is the format constant filled with the number of rows now in the
            ' list, not the number just picked.
            lblRecipisSelectedforMig.Text = String.Format(EnumAndConstant.RecipientSelectedForMigration, selCount)

            ' Failures gathered during validation are shown together in one modal window once all
            ' additions are done.
            If FailedSelections IsNot Nothing AndAlso FailedSelections.Count <> 0 AndAlso FailedSelections IsNot Nothing Then
                Dim frmf As New FrmFailedValidation
                frmf.FailedSelections = FailedSelections
                frmf.ShowDialog()
                frmf.Dispose()
            End If

            frm.Dispose()

        Catch ex As Exception
            lstvSourceSelectionsLV.EndUpdate()
            Cursor = Cursors.Default
            MessageBox.Show(ex.Message, "Source Directory", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            frm.Dispose()
        End Try
    End Sub

    Private Sub _
        cboSourceExchangeVersion_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles cboSourceExchangeVersion.SelectedValueChanged
        ' Any change of source version enables Next; the target handler below re-checks both combo
        ' boxes.
        btnNext.Enabled = True
    End Sub

    Private Sub cbotargetExchangeVersion_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles cbotargetExchangeVersion.SelectedIndexChanged

        ' Only targets whose text ends in 365 trigger the environment checks. A failed check
        ' clears the target selection and returns, so no Office 365 target stays selected on a
        ' machine that fails them.
        If cbotargetExchangeVersion.Text.EndsWith("365") Then
            Dim oldCursor As Windows.Forms.Cursor = Cursor.Current 'Change cursor to Wait.. to avoid the delay it seems like application is just not resonding..
            Try
                Cursor.Current = Cursors.WaitCursor
                Try
                    ' CheckModule reports a problem by throwing; its message is shown, and the
                    ' Finally block puts the cursor back even on this early Return.
                    Powershell.PSGraph.Powershell.CheckModule()
                Catch ex As Exception
                    KryptonMessageBox.Show(Me.FindForm(), ex.Message, "Powershell Graph Modules Check Failed",
                        MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return
                End Try
            Finally
                Cursor.Current = oldCursor
            End Try
            oldCursor = Cursor.Current
            Cursor.Current = Cursors.WaitCursor
            Dim regVersion As Microsoft.Win32.RegistryKey = Nothing
            Try
                ' The PowerShell engine key is opened read-only; a missing key leaves s empty,
                ' which fails the check below the same way as an unexpected version.
                regVersion = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\PowerShell\1\PowerShellEngine", False)
                Dim s As String = String.Empty
                If regVersion IsNot Nothing Then
                    s = CStr(regVersion.GetValue("RuntimeVersion", ""))
                End If
                ' The RuntimeVersion value must start with the expected prefix; any other value,
                ' or none, rejects the target.
                If String.IsNullOrEmpty(s) OrElse
                Not s.StartsWith("v2.0.50") Then
                    Cursor.Current = oldCursor
                    ' Setting SelectedIndex to -1 raises this handler again with no item selected,
                    ' and that second pass ends by disabling Next.
                    cbotargetExchangeVersion.SelectedIndex = -1
                    MsgBox("Microsoft Windows Powershell V2.0 or later is required for " & "Exchange 2010/2013/2016/2019/Office 365 based migrations. Please verify install and try again.", MsgBoxStyle.Exclamation, "Exchange Requirements Not Met:")
                    Return
                End If

                Dim services As New Generic.List(Of System.ServiceProcess.ServiceController)
                ' WinRM only has to be installed: the loop matches the service name
                ' case-insensitively and ignores whether the service is running.
                services.AddRange(System.ServiceProcess.ServiceController.GetServices)

                Dim haveWinRM As Boolean = False
                For Each srv As System.ServiceProcess.ServiceController In services
                    If srv.ServiceName.ToLower = "winrm" Then
                        haveWinRM = True
                        Exit For
                    End If
                Next
                services.Clear()

                If Not haveWinRM Then
                    Cursor.Current = oldCursor
                    cbotargetExchangeVersion.SelectedIndex = -1
                    MsgBox("Microsoft Windows Remote Management (WinRM) is required for Exchange 2010/2013/2016/2019/Office 365 based migrations. " & "Please verify it's installed and try again. Also see: http://support.microsoft.com/kb/968929", MsgBoxStyle.Exclamation, "Exchange Requirements Not Met:")
                    Return
                End If
            Catch ex As Exception
                cbotargetExchangeVersion.SelectedIndex = -1
                MsgBox("Could not verify Microsoft Windows Powershell V2.0 or WinRM as installed. The error was: " & ex.ToString, MsgBoxStyle.Exclamation, "Exchange Requirements Not Met:")
                Return
            Finally
                Cursor.Current = oldCursor
                ' The registry key is closed on every path out of the checks, including the early
                ' Returns.
                If regVersion IsNot Nothing Then regVersion.Close()
            End Try
        ElseIf Not cbotargetExchangeVersion.Text.EndsWith("2003") Then
            ' Targets that end in neither 365 nor 2003 hide the RPC-over-HTTP and no-LDAP target
            ' options and clear the RPC-over-HTTP box. A 2003 target leaves them as they are.
            chkUseROHforTarget.Hide()
            btnConfigureROHTarget.Hide()
            chkUseROHforTarget.Checked = False
            chkNoLDAP_Target.Hide()
        End If

        ' SelectedIndex + 1 is 0 only when the index is -1, so Next is enabled only when both a
        ' source and a target version are selected.
        If Not cboSourceExchangeVersion.SelectedIndex + 1 = 0 AndAlso _
        Not cbotargetExchangeVersion.SelectedIndex + 1 = 0 Then
            btnNext.Enabled = True
        Else
            btnNext.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the path is not empty, its DN lies under the environment's domain
    ''' naming context, and the write check on that container succeeds. An OU in another domain
    ''' fails without a write attempt.
    ''' </summary>
    Private Function ValidateOuWritablePath(ByVal path As String, ByVal env As Ellerix.TORRADORCommon.DomainObjects.ADEnvironment, ByVal using55 As Boolean) As Boolean

        ValidateOuWritablePath = False

        If path = String.Empty Then Exit Function

        Dim objectName As String = Nothing
        Dim objectClass As String = Nothing
        Dim serverName As String = Nothing
        Dim result As String

        ' ExtractDN gives back the bare DN used for the containment test; the name, class and
        ' server it fills in are not used here.
        result = EllerixADHelper.ExtractDN(path, objectName, objectClass, serverName)

        Dim domainNamingContextDn As New DistinguishedName(env.DomainController.DomainNamingContext)
        Dim pathDn As New DistinguishedName(result)

        If Not domainNamingContextDn.ContainsChild(pathDn) Then
            Exit Function
        End If

        ValidateOuWritablePath = EllerixADHelper.VerifyWriteADContainer(path, env, using55)

    End Function

    ''' <summary>
    ''' Returns the value of the first line of the form puffile = value, matched case-insensitively
    ''' on any line of the text. Example: a line "PUFFile = C:\p\a.puf" gives "C:\p\a.puf". With no
    ''' such line it returns an empty string.
    ''' </summary>
    Private Function DoGetProfileMangerPUFData(ByVal configtext As String) As String

        ' The value may hold any character from space through U+00FF, so spaces inside it are
        ' kept. A trailing carriage return falls outside that range and is taken up by \s* before
        ' the line end instead.
        Dim regExp As New System.Text.RegularExpressions.Regex("^puffile\s*=\s*(?<val>[ -ÿ]+)\s*$", System.Text.RegularExpressions.RegexOptions.Compiled _
            Or System.Text.RegularExpressions.RegexOptions.IgnoreCase _
            Or System.Text.RegularExpressions.RegexOptions.Multiline)


        If regExp.IsMatch(configtext) = True Then
            'we found it..
            DoGetProfileMangerPUFData = regExp.Match(configtext).Groups("val").Value
        Else
            DoGetProfileMangerPUFData = String.Empty
        End If
    End Function

    ''' <summary>
    ''' Same matching rules as the PUF reader, but for a logpath = value line; the first match wins
    ''' and no match gives an empty string.
    ''' </summary>
    Private Function DoGetProfileManagerLogPathData(ByVal Configtext As String) As String

        Dim regExp As New System.Text.RegularExpressions.Regex("^logpath\s*=\s*(?<val>[ -ÿ]+)\s*$", System.Text.RegularExpressions.RegexOptions.Compiled _
            Or System.Text.RegularExpressions.RegexOptions.IgnoreCase _
            Or System.Text.RegularExpressions.RegexOptions.Multiline)


        If regExp.IsMatch(Configtext) = True Then
            'we found it..
            DoGetProfileManagerLogPathData = regExp.Match(Configtext).Groups("val").Value
        Else
            DoGetProfileManagerLogPathData = String.Empty
        End If
    End Function

    ''' <summary>
    ''' Flips the VIP flag on each selected row's source recipient and writes the same value into
    ''' column 9, so the display matches without rebuilding the list.
    ''' </summary>
    Private Sub BtnMarkASVIP_Click(sender As Object, e As EventArgs) Handles BtnMarkASVIP.Click
        If lstvSourceSelectionsLV.SelectedItems.Count = 0 Then Return

        Try
            Cursor = Cursors.WaitCursor
            lstvSourceSelectionsLV.SuspendLayout()
            lstvSourceSelectionsLV.BeginUpdate()
            For Each lvItem As UltraListViewItem In lstvSourceSelectionsLV.SelectedItems
                ' The Tag is read late-bound; a row whose Tag has no SourceRecipient throws, and
                ' the empty Catch stops the loop quietly, keeping the rows already toggled.
                Dim tsel As SourceRecipient = lvItem.Tag.SourceRecipient
                If tsel.ISVIPUser Then
                    tsel.ISVIPUser = False
                    lvItem.SubItems.Item(9).Value = False
                Else
                    tsel.ISVIPUser = True
                    lvItem.SubItems.Item(9).Value = True
                End If
            Next
        Catch ex As Exception
        Finally
            ' The Finally block always restores the cursor and resumes drawing and layout, even
            ' when the loop fails partway.
            Cursor = Cursors.Default
            lstvSourceSelectionsLV.EndUpdate()
            lstvSourceSelectionsLV.ResumeLayout()
        End Try
    End Sub

    ''' <summary>
    ''' Removes the selected rows' selections from the package, then rebuilds the list, the label,
    ''' the count and the button states from what remains.
    ''' </summary>
    Private Sub butRemoveSelected_Click(sender As Object, e As EventArgs) Handles butRemoveSelected.Click
        Cursor = Cursors.WaitCursor
        Try
            Dim olistItms As UltraListViewSelectedItemsCollection = lstvSourceSelectionsLV.SelectedItems

            If olistItms.Count = 0 Then
                Cursor = Cursors.Default
                Exit Sub
            End If
            lstvSourceSelectionsLV.BeginUpdate()

            For Each itm As UltraListViewItem In olistItms
                ' Each row's Tag is the package selection it was built from, so removing the Tag
                ' drops it from MigrationSelections; the list is then refilled, never edited row
                ' by row.
                migrationPack.MigrationSelections.Remove(itm.Tag)
            Next

            lstvSourceSelectionsLV.Items.Clear()
            Dim mb() As UltraListViewItem = migrationPack.MigrationSelections.GetListViewItems_SourceSelections
            lstvSourceSelectionsLV.Items.AddRange(mb)

            UpdateSelectedMBLabel(mb)

            'lets see count of objects actually added and adjust the number on the form.
            Dim selCount As Integer = lstvSourceSelectionsLV.Items.Count
            lblRecipisSelectedforMig.Text = String.Format(EnumAndConstant.RecipientSelectedForMigration, selCount)
            ' The selection collection is cleared after the rebuild, so no row stays selected
            ' afterwards.
            olistItms.Clear()

            If lstvSourceSelectionsLV.Items.Count = 0 Then
                btnNext.Enabled = False
                butReportSourceObjects.Enabled = False
            Else
                btnNext.Enabled = True
                butReportSourceObjects.Enabled = True
            End If

        Catch ex As Exception
            Cursor = Cursors.Default
            lstvSourceSelectionsLV.EndUpdate()
            MessageBox.Show(ex.Message, "Error During Remove", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' EndUpdate runs in the Finally block on every path, so the list is never left frozen
            ' after an error.
            lstvSourceSelectionsLV.EndUpdate()
        End Try
        Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Handles the explorer bar by item key: two keys start the same helper program, one starts
    ''' another, Refresh recounts licenses, and KnowledgeDatabase opens a web page in the default
    ''' browser.
    ''' </summary>
    Private Sub UltraBar_MigSteps_ItemClick(sender As Object, e As uw.UltraWinExplorerBar.ItemEventArgs) Handles UltraBar_MigSteps.ItemClick
        'show license window
        If e.Item.Key = "LIC" OrElse e.Item.Key = "lw" Then
            ' A helper program starts only if its executable is in the application's folder; a
            ' missing file does nothing, and a failed start only beeps.
            If File.Exists(My.Application.Info.DirectoryPath & "\LicenseWizard-EXMM.exe") Then
                Try
                    Process.Start(My.Application.Info.DirectoryPath & "\LicenseWizard-EXMM.exe")
                Catch ex As Exception
                    Beep()
                End Try
            End If
        ElseIf e.Item.Key = "esu" Then
            If File.Exists(My.Application.Info.DirectoryPath & "\CredentialSetupUtility.exe") Then
                Try
                    Process.Start(My.Application.Info.DirectoryPath & "\CredentialSetupUtility.exe")
                Catch ex As Exception
                    Beep()
                End Try
            End If
        ElseIf e.Item.Key = "Refresh" Then
            DoLicenseCounts(True)
        ElseIf e.Item.Key = "KnowledgeDatabase" Then
            Try
                Process.Start("http://www.vendor.example/knowledge-database/")
            Catch ex As Exception
                MsgBox("Could not open URL http://www.vendor.example/knowledge-database/ .. Please check your Internet connection and try again.", MsgBoxStyle.Exclamation, "Cant open URL")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' For an Office 365 target the per-recipient mailbox store does not apply, so only a message
    ''' is shown; other targets open the store picker.
    ''' </summary>
    Private Sub butSetTargetStoreforSelected_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butSetTargetStoreforSelected.Click
        Try
            If migrationPack.IsOffice365BasedTarget Then
                MsgBox("It's not necessary to set a target mailbox store when moving to Office 365. This option is supported for on-premise based migrations. Databases are assigned automatically by Office 365.", MsgBoxStyle.Information, "Not supported")
            Else
                ShowTargetStore()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString, "Set Target Store", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Imports recipients from a tab-delimited file through the import form, which works on the
    ''' package's selections directly. It then fills in system mailbox details for every selection
    ''' in the package, old ones included, and rebuilds the list.
    ''' </summary>
    Private Sub butImportSourceObjectsFromCVS_Click(sender As Object, e As EventArgs) Handles butImportSourceObjectsFromCVS.Click

        Dim Fm As New FormImportUserBar
        Fm.ListViewSource = lstvSourceSelectionsLV
        Fm.MigrationPack = migrationPack

        Dim oFile As New OpenFileDialog
        oFile.AddExtension = True
        oFile.DefaultExt = "TAB"
        oFile.Filter = "Tab Delimeted File (*.TAB)|*.TAB"

        Try
            If oFile.ShowDialog = DialogResult.OK Then
                Fm.FileName = oFile.FileName
                ' The import form receives the package's own selection collection, so recipients
                ' it accepts are already in the package when it closes.
                Fm.SourceRecipients = migrationPack.MigrationSelections
                Fm.ShowDialog()

                Try
                    lstvSourceSelectionsLV.BeginUpdate()
                    lstvSourceSelectionsLV.Items.Clear()
                    Dim mb() As UltraListViewItem = migrationPack.MigrationSelections.GetListViewItems_SourceSelections


                    For Each msel As MigrationSelection In migrationPack.MigrationSelections

                        ' A directory entry is cloned from the source browser's root and pointed
                        ' at the recipient's source mail store DN; Using disposes it after each
                        ' selection.
                        Using sysenv As System.DirectoryServices.DirectoryEntry = Ellerix.CommonClasses.LDAP.Common.CloneDirEntry(sourceBrowser._PublicItems.RootEntry, msel.SourceRecipient.SourceMailStoreDN, "")
                            Dim resobj As Ellerix.CommonClasses.LDAP.Utilities.SystemMailboxDetails = Ellerix.CommonClasses.LDAP.Utilities.SystemMailboxDetailsFromDatabase(sysenv, migrationPack.IsOffice365BasedSource)

                            ' One failed lookup throws out of the whole loop. The inner Catch
                            ' ends the update, rebuilds the list from the package and shows the
                            ' error, and the button state below follows from it.
                            If resobj.HadError Then
                                Throw resobj.Lasterror
                            End If

                            ' The server is stored as a fully qualified name derived from its
                            ' network address; these six AdditionalProperties keys are where the
                            ' rest of the program can read the source system mailbox details.
                            msel.SourceRecipient.AdditionalProperties("SourceSysMbxServer") = Ellerix.CommonClasses.LDAP.Common.GetFQDNFromNetworkAddress(resobj.SystemMailboxServer)
                            msel.SourceRecipient.AdditionalProperties("SourceSysMbxDN") = resobj.SystemMailboxLegDn
                            msel.SourceRecipient.AdditionalProperties("SourceSysMbxServerDN") = resobj.SystemMailboxServerLegDN
                            msel.SourceRecipient.AdditionalProperties("SourceSysMbxServerSite") = resobj.SystemMailboxServerSite
                            msel.SourceRecipient.AdditionalProperties("SourceSysMbxServerDistinguishedName") = resobj.SystemMailboxServerDistinguishedName
                            msel.SourceRecipient.AdditionalProperties("SourceSysMbxDatabaseDistinguishedName") = resobj.SystemMailboxDatabaseDistinguishedName

                        End Using
                    Next

                    lstvSourceSelectionsLV.Items.AddRange(mb)
                    GroupSourceRecipientScreen()
                    lstvSourceSelectionsLV.EndUpdate()
                    UpdateSelectedMBLabel(mb)
                Catch ex As Exception
                    lstvSourceSelectionsLV.EndUpdate()
                    lstvSourceSelectionsLV.Items.Clear()
                    lstvSourceSelectionsLV.Items.AddRange(migrationPack.MigrationSelections.GetListViewItems_SourceSelections)
                    MessageBox.Show(ex.Message, "TAB File", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If
        Catch ex As UnauthorizedAccessException
            MessageBox.Show(ex.Message, "Access denied", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Ellerix.TORRADORCommon.ExceptionHandling.TorradorException
            MessageBox.Show(ex.Message, "TAB File", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "TAB File", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        ' Runs after every outcome, even a cancelled file dialog, so the buttons and the count
        ' label always match the list's current rows.
        If lstvSourceSelectionsLV.Items.Count <> 0 Then
            btnNext.Enabled = True
            butReportSourceObjects.Enabled = True
        Else
            btnNext.Enabled = False
            butReportSourceObjects.Enabled = False
        End If

        'lets see count of objects actually added and adjust the number on the form.
        Dim selCount As Integer = lstvSourceSelectionsLV.Items.Count
        lblRecipisSelectedforMig.Text = String.Format(EnumAndConstant.RecipientSelectedForMigration, selCount)

    End Sub

    ''' <summary>
    ''' Runs StartAutoScan and turns any exception into a message box instead of letting it reach
    ''' the form.
    ''' </summary>
    Private Sub butAutoScan_Click(sender As Object, e As EventArgs)
        Try
            StartAutoScan("")
        Catch ex As Exception
            MessageBox.Show(ex.Message, "AutoScan Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnUnmatchSelected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnmatchSelected.Click
        ' Unmatching is refused in Dry Run Mode and in intra-org migrations; the user is pointed
        ' to the create accounts button.
        If migrationPack.IsDryRunMode = True Then
            MsgBox("You cannot use this feature in Dry Run Mode. You must use the create accounts button.", MsgBoxStyle.Information)
            Exit Sub
        End If

        If migrationPack.MigrationType.IntraOrgMigration Then
            MsgBox("You cannot use this feature in intra-org (Mixed Mode) migrations. You must use the create accounts button.", MsgBoxStyle.Information)
            Exit Sub
        End If

        ' The custom-match label is updated before the selected rows are unmatched.
        DoShowHideCustomMatchLabel()
        DoUnmatchSelected()
    End Sub
End Class
