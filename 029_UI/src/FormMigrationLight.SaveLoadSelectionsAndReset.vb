Imports System.IO
Imports System.Xml
Imports System.Runtime.Serialization.Formatters.Binary
Imports Infragistics.Win.UltraWinListView
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon.EllerixADHelperClass.EllerixADHelper

Partial Public Class FormMigrationLight
    Inherits Form

    ''' <summary>
    ''' Regrouping runs only when the unmatched list has rows, so an empty list is not regrouped.
    ''' Focus always returns to the list so the user can keep navigating it. A grouping failure is
    ''' reported under the grouping error title, and the handler then ends.
    ''' </summary>
    Private Sub cboUnmatched_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboUnmatched.SelectionChanged
        Try
            If lstvUnmatchedRecipients.Items.Count > 0 Then
                GroupingUnmatchedScreen()
            End If

            lstvUnmatchedRecipients.Focus()

        Catch ex As Exception
            MessageBox.Show(ex.Message, EnumAndConstant.STR_UnmatchedUsersGroupingError, MessageBoxButtons.OK, MessageBoxIcon.Error)

            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' The rules, delegates, send-on-behalf and size/age limit options depend on migrating folders
    ''' and data. Unchecking the parent disables them and also unchecks them, so a disabled option
    ''' cannot carry a checked value into the migration settings.
    ''' </summary>
    Private Sub chkMigFoldersAndData_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkMigFoldersAndData.CheckedChanged
        If chkMigFoldersAndData.Checked = True Then
            chkMigRules.Enabled = True
            chkMigDelegates.Enabled = True
            chkMigSendOnBehalfOF.Enabled = True
            chkDoNotMigOverMSGSize.Enabled = True
            chkDoNotMigOverMSGDays.Enabled = True

        Else
            chkMigRules.Enabled = False
            chkMigDelegates.Enabled = False
            chkMigSendOnBehalfOF.Enabled = False
            chkDoNotMigOverMSGSize.Enabled = False
            chkDoNotMigOverMSGDays.Enabled = False
            chkMigRules.Checked = False
            chkMigDelegates.Checked = False
            chkMigSendOnBehalfOF.Checked = False
            chkDoNotMigOverMSGSize.Checked = False
            chkDoNotMigOverMSGDays.Checked = False

        End If
    End Sub

    ''' <summary>
    ''' Clears the pre-script parameter text. This method has no Handles clause, unlike the finalize
    ''' version below.
    ''' </summary>
    Private Sub butPreRemoveParameters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        txtPreScriptParameters.OptionValue = String.Empty
    End Sub

    ''' <summary>
    ''' Clears the post-script parameter text. Like the pre-script version, it has no Handles
    ''' clause.
    ''' </summary>
    Private Sub butPostRemoveParameters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        txtPostScriptParameters.OptionValue = String.Empty
    End Sub

    ''' <summary>
    ''' Once the finalize parameters are cleared there is nothing left to remove, so the remove
    ''' button is hidden as well.
    ''' </summary>
    Private Sub butFinalizeRemoveParameters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butFinalizeRemoveParameters.Click
        txtFinalizeScriptParameters.OptionValue = String.Empty
        butFinalizeRemoveParameters.Visible = False
    End Sub

    ''' <summary>
    ''' One handler serves the pre, post and finalize show buttons and opens the same parameters
    ''' form. The form is not told which button opened it. Show is modeless, so the user can keep
    ''' working in this form while it is open.
    ''' </summary>
    Private Sub butShowParameters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butPostShowParameters.Click, butFinalizeScriptParameter.Click, butPreShowParameters.Click
        Dim ScriptParameters As New UI.FormScriptParameters()
        ScriptParameters.StartPosition = FormStartPosition.CenterParent
        ScriptParameters.Show()

    End Sub

    ''' <summary>
    ''' Runs after the settings manager restores a control property and applies UI state that
    ''' depends on the restored value. For Checked properties, a restored True enables the matching
    ''' script checkbox; False leaves Enabled as it was. For Tag properties, the ROH buttons are
    ''' repainted. When the no-LDAP source option is checked, the source button's Tag also decides
    ''' which picker is shown. Any exception is swallowed, so one failure does not abort the rest of
    ''' the restore.
    ''' </summary>
    Private Sub ConfigSettingsManager1_AfterRestoreProperty(ByVal theControl As Object, ByVal PropertyName As String, ByVal RestoredValue As Object, ByVal PropertiesAlreadyRestored As String()) Handles ConfigSettingsManager1.AfterRestoreProperty
        Try
            If PropertyName.StartsWith("Checked", StringComparison.InvariantCultureIgnoreCase) Then
                ' theControl is typed Object, so .name and the comparison of RestoredValue to True
                ' are resolved late-bound at run time.
                Select Case theControl.name
                    Case "chkRunFinalizeScript"
                        If RestoredValue = True Then
                            chkRunFinalizeScript.Enabled = True
                        End If
                    Case "chkRunPostScript"
                        If RestoredValue = True Then
                            chkRunPostScript.Enabled = True
                        End If
                    Case "chkRunPreScript"
                        If RestoredValue = True Then
                            chkRunPreScript.Enabled = True
                        End If

                End Select

            ElseIf PropertyName.Equals("tag", StringComparison.OrdinalIgnoreCase) Then
                Select Case theControl.name
                    ' The Case values are the buttons' own Name properties, so they keep matching
                    ' if a control is renamed in the designer.
                    Case btnConfigureROHSource.Name
                        btnConfigureROHSource_Paint(btnConfigureROHSource, Nothing)
                        If Me.chkNoLDAP_Source.Checked = True Then
                            If btnConfigureROHSource.Tag IsNot Nothing AndAlso TypeOf (btnConfigureROHSource.Tag) Is String Then
                                ' The test ignores case, so a string Tag containing usingpwf=TRUE
                                ' shows the password-list picker and hides the address-book
                                ' picker. A Tag that is Nothing, is not a String, or lacks that
                                ' text gets the reverse.
                                If btnConfigureROHSource.Tag.ToString.IndexOf("usingpwf=true", StringComparison.OrdinalIgnoreCase) >= 0 Then
                                    btnPickFromPasswordList.Visible = True
                                    btnPickSourceFromAB.Visible = False
                                Else
                                    btnPickFromPasswordList.Visible = False
                                    btnPickSourceFromAB.Visible = True
                                End If
                            Else
                                btnPickFromPasswordList.Visible = False
                                btnPickSourceFromAB.Visible = True
                            End If
                        End If

                    Case btnConfigureROHTarget.Name
                        btnConfigureROHTarget_Paint(btnConfigureROHSource, Nothing)
                End Select
            End If

        Catch ex As Exception

        End Try


    End Sub


    ''' <summary>
    ''' The report button is enabled only while the source list has rows. The same count check is
    ''' repeated in all three edit-mode events, so the button stays in sync whenever an item is
    ''' edited.
    ''' </summary>
    Private Sub lstvSourceSelectionsLV_ItemEnteredEditMode(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinListView.ItemEnteredEditModeEventArgs) Handles lstvSourceSelectionsLV.ItemEnteredEditMode
        If lstvSourceSelectionsLV.Items.Count = 0 Then
            butReportSourceObjects.Enabled = False
        Else
            butReportSourceObjects.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Same rule as on entering edit mode: zero rows disables reporting.
    ''' </summary>
    Private Sub lstvSourceSelectionsLV_ItemExitedEditMode(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinListView.ItemExitedEditModeEventArgs) Handles lstvSourceSelectionsLV.ItemExitedEditMode
        If lstvSourceSelectionsLV.Items.Count = 0 Then
            butReportSourceObjects.Enabled = False
        Else
            butReportSourceObjects.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Runs before editing starts and applies the same rule as the other two edit-mode handlers.
    ''' </summary>
    Private Sub lstvSourceSelectionsLV_ItemEnteringEditMode(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinListView.ItemEnteringEditModeEventArgs) Handles lstvSourceSelectionsLV.ItemEnteringEditMode
        If lstvSourceSelectionsLV.Items.Count = 0 Then
            butReportSourceObjects.Enabled = False
        Else
            butReportSourceObjects.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' The selected item's DataValue is compared with the exact option texts. Only the scheduled
    ''' option enables the date and time pickers. A value matching neither text leaves their state
    ''' unchanged.
    ''' </summary>
    Private Sub rdoMigStartTime_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoMigStartTime.ValueChanged

        Select Case rdoMigStartTime.CheckedItem.DataValue
            Case "Begin now"
                cboMigStartDate.Enabled = False
                cboMigStarttime.Enabled = False
            Case "Begin at the time and date specified below"
                cboMigStartDate.Enabled = True
                cboMigStarttime.Enabled = True
        End Select
    End Sub

    ''' <summary>
    ''' Removing from the migration needs at least one selected row. Finding or browsing for a match
    ''' needs exactly one, so selecting 0 or 2 rows disables both match buttons. Any exception is
    ''' rethrown to the caller.
    ''' </summary>
    Private Sub lstvUnmatchedRecipients_ItemSelectionChanged(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinListView.ItemSelectionChangedEventArgs) Handles lstvUnmatchedRecipients.ItemSelectionChanged
        Try

            If lstvUnmatchedRecipients.SelectedItems.Count = 0 Then
                butRemoveSelectedFromMigration.Enabled = False
            Else
                butRemoveSelectedFromMigration.Enabled = True
            End If

            'If amount of items selected = 1, we can propose a match, so enable the select match button

            If lstvUnmatchedRecipients.SelectedItems.Count = 1 Then
                butBrowseForMatch.Enabled = True
                btnFindMatch.Enabled = True
            Else
                btnFindMatch.Enabled = False
                butBrowseForMatch.Enabled = False

            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Takes the selected unmatched recipients out of the package's selections, rebuilds the
    ''' matched/unmatched grids, and then recomputes button states and tab captions from the rebuilt
    ''' lists.
    ''' </summary>
    Private Sub butRemoveSelectedFromMigration_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butRemoveSelectedFromMigration.Click
        DoShowHideCustomMatchLabel()
        Me.Cursor = Cursors.WaitCursor
        'handle this safely as we want to make sure removed unmatched items are still on record as not migrated

        Try
            ' allSources is assigned here but not read later in this method.
            Dim selectedItems As Infragistics.Win.UltraWinListView.UltraListViewSelectedItemsCollection = lstvUnmatchedRecipients.SelectedItems
            Dim allSources As Infragistics.Win.UltraWinListView.UltraListViewItemsCollection = lstvSourceSelectionsLV.Items

            ' Each list item's Tag is the key passed to MigrationSelections.Remove. The list is
            ' only rebuilt after the loop, so the selected-items collection is not changed while
            ' it is being enumerated.
            For Each lvitem As Infragistics.Win.UltraWinListView.UltraListViewItem In selectedItems
                migrationPack.MigrationSelections.Remove(lvitem.Tag)

            Next
            ' The grids are repopulated from the package rather than by deleting rows, so the
            ' lists reflect whatever remains in migrationPack.
            PopulateMatchUnmatchedGrid(False)
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            ' On failure the cursor is reset before the message. The state checks below still run
            ' against whatever the lists contain.
            MessageBox.Show(ex.Message, EnumAndConstant.STR_UnmatchedRecipientRemovedFromMigration, MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try


        'check if we can still migrate unmatched recipients otherwise disable this button
        If lstvUnmatchedRecipients.Items.Count = 0 Then
            btnAutoMatch.Enabled = False
            butExportUnmatched.Enabled = False
        Else
            btnAutoMatch.Enabled = True
            butExportUnmatched.Enabled = True
        End If

        'check if we can advance
        If lstvUnmatchedRecipients.Items.Count = 0 And lstvMatchedRecipientsLV.Items.Count <> 0 Then
            btnNext.Enabled = True

        Else
            btnNext.Enabled = False

        End If

        ' The matched report is available only when matched rows exist.
        If lstvMatchedRecipientsLV.Items.Count = 0 Then
            butReportMatched.Enabled = False

        Else
            butReportMatched.Enabled = True

        End If


        ' Tab captions are format strings filled with the current row counts, so they update after
        ' each removal.
        tabMatchedRecipients.Tabs(0).Text = String.Format(EnumAndConstant.MatchedRecipients, lstvMatchedRecipientsLV.Items.Count)
        tabMatchedRecipients.Tabs(1).Text = String.Format(EnumAndConstant.UnmatchedRecipients, lstvUnmatchedRecipients.Items.Count)
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' And binds tighter than OrElse. In normal mode the save proceeds without a prompt. In dry-run
    ''' or cloud-target mode the prompt is shown, and only an explicit No stops it.
    ''' </summary>
    Private Sub CmdSaveSourceAndTargetSelections_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butSaveSourceAndTargetSelections.Click
        If Not migrationPack.IsDryRunMode AndAlso Not migrationPack.IsOffice365BasedTarget OrElse MsgBox("Using this feature in Office 365 or dry run mode will save all the source selections, however, any target matching and/or database selections will be discarded. Would you like to continue and save the source selections?", MsgBoxStyle.YesNo, "Save Selections") <> MsgBoxResult.No Then
            Dim mySaveFileDialog As New SaveFileDialog()

            mySaveFileDialog.AddExtension = True

            ' The default file name is built from the source server and either the fixed cloud
            ' suffix or the target server, with the PMSM extension.
            If migrationPack.IsOffice365BasedTarget Then
                mySaveFileDialog.FileName = "Recipient Selections " & credsSourceAD.Server & " to Office365.PMSM"
            Else
                mySaveFileDialog.FileName = "Recipient Selections " & credsSourceAD.Server & " to " & credsTargetAD.Server & ".PMSM"
            End If

            mySaveFileDialog.DefaultExt = "PMSM"
            ' The filter text is looked up by the OEM flag, so branded builds can show a different
            ' filter description.
            mySaveFileDialog.Filter = EnumAndConstant.STR_EllerixMigrationSelectionsManifestFilesPMSMPMSM(My.Application.IsOem)
            Try

                If mySaveFileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Dim formatterS As New BinaryFormatter

                    ' FileMode.Create overwrites an existing file of the same name.
                    Using myFilestreamPMSM As FileStream = File.Open(mySaveFileDialog.FileName, FileMode.Create)


                        ' In these modes the live package is saved to a temporary file and loaded
                        ' back as migPack. The matching fields are cleared on migPack, not on
                        ' migrationPack, so the current session's matches stay in place. The
                        ' temporary file is deleted right after loading.
                        If migrationPack.IsDryRunMode OrElse migrationPack.IsOffice365BasedTarget Then


                            Dim tempPath As String = System.IO.Path.GetTempFileName
                            migrationPack.SaveToFile(tempPath)
                            Dim migPack As MigrationPackage = MigrationPackage.LoadFromFile(tempPath)
                            File.Delete(tempPath)
                            ' Only selections marked Matched are reset. Matched becomes False,
                            ' every target location field is blanked, and the merge state returns
                            ' to NotYetSpecified.
                            For Each selection As MigrationSelection In migPack.MigrationSelections
                                If selection.Matched Then
                                    selection.Matched = False
                                    selection.TargetRecipient.TargetStorageGroup = String.Empty
                                    selection.TargetRecipient.TargetServerName = String.Empty
                                    selection.TargetRecipient.TargetMailStore = String.Empty
                                    selection.TargetRecipient.TargetMailStoreDN = String.Empty
                                    selection.TargetRecipient.TargetDN = String.Empty
                                    selection.MailboxMergeState = EnumAndConstant.MailboxState.NotYetSpecified

                                End If
                            Next
                            ' Only the selections collection is serialized, not the whole package.
                            ' The load handler below expects exactly this type.
                            formatterS.Serialize(myFilestreamPMSM, migPack.MigrationSelections)
                        Else
                            formatterS.Serialize(myFilestreamPMSM, migrationPack.MigrationSelections)
                        End If

                        myFilestreamPMSM.Flush()
                        myFilestreamPMSM.Close()
                        myFilestreamPMSM.Dispose()
                    End Using

                End If

            Catch eX As Exception
                MessageBox.Show(eX.Message, "Save source and target recipient selections", MessageBoxButtons.OK, MessageBoxIcon.Error)

            End Try

        End If
    End Sub

    ''' <summary>
    ''' Uses the same prompt rule as saving. Normal mode loads directly, and in dry-run or
    ''' cloud-target mode only an explicit No cancels.
    ''' </summary>
    Private Sub CmdLoadSourceObjectsFromSavedSelections_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butLoadSourceObjectsFromSavedSelections.Click
        If Not migrationPack.IsDryRunMode AndAlso Not migrationPack.IsOffice365BasedTarget OrElse MsgBox("Using this feature in dry run mode or Office 365 will load all the source selections, however, all target matching and database selections within this file will be discarded, if any. Would you like to continue?", MsgBoxStyle.YesNo, "Unsupported Mode") <> MsgBoxResult.No Then
            Dim myOpenFileDialog As New OpenFileDialog()
            Dim MYNewSelections As MigrationSelections
            myOpenFileDialog.InitialDirectory = _appDir
            myOpenFileDialog.Filter = "PMSM files (*.PMSM)|*.PMSM"
            myOpenFileDialog.FilterIndex = 1
            myOpenFileDialog.RestoreDirectory = True
            Try
                If myOpenFileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Dim myStream As Stream = myOpenFileDialog.OpenFile()
                    ' The binder is attached before deserializing. BinaryFormatter consults it to
                    ' resolve each type name read from the stream.
                    Dim myformatter As New BinaryFormatter() With {.Binder = New ExpectedTypesBinder}
                    MYNewSelections = Nothing
                    Try
                        ' An access error is reported and execution continues with MYNewSelections
                        ' still Nothing, so the corrupt-file message below follows. Any other
                        ' error shows the invalid-file message, closes the stream and ends the
                        ' handler.
                        MYNewSelections = CType(myformatter.Deserialize(myStream), MigrationSelections)
                    Catch eX As UnauthorizedAccessException
                        MessageBox.Show(eX.Message, "Access denied", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Catch s As Exception
                        MessageBox.Show(EnumAndConstant.InvalidPmsmFile, "Invalid PMSM file", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        myStream.Close()
                        Exit Sub
                    End Try

                    myStream.Close()
                    myStream.Dispose()

                    If MYNewSelections IsNot Nothing Then

                        If MYNewSelections.Count <> 0 Then
                            ' Unlike saving, loading in these modes clears target data on every
                            ' loaded selection, matched or not, so no target matching or database
                            ' choice from the file survives.
                            If migrationPack.IsDryRunMode OrElse migrationPack.IsOffice365BasedTarget Then

                                For Each selection As MigrationSelection In MYNewSelections
                                    selection.Matched = False
                                    selection.TargetRecipient.TargetStorageGroup = String.Empty
                                    selection.TargetRecipient.TargetServerName = String.Empty
                                    selection.TargetRecipient.TargetMailStore = String.Empty
                                    selection.TargetRecipient.TargetMailStoreDN = String.Empty
                                    selection.TargetRecipient.TargetDN = String.Empty
                                    selection.MailboxMergeState = EnumAndConstant.MailboxState.NotYetSpecified
                                Next

                            End If
                            ' When selections already exist, three outcomes are possible. Yes
                            ' passes True to AddRange, the choice the prompt describes as
                            ' replacing existing duplicates with the file's. No adds without that
                            ' flag. Cancel or any other answer leaves the package untouched.
                            If migrationPack.MigrationSelections.Count <> 0 Then
                                Dim answer As MsgBoxResult = MsgBox("You have " & migrationPack.MigrationSelections.Count.ToString & " existing selections already specified. If a selection in this file is the same as an already selected object, do you want to replace the existing selection with the one from the file?", MsgBoxStyle.YesNoCancel, "Confirm Import of " & MYNewSelections.Count & " selections")
                                Select Case answer
                                    Case MsgBoxResult.Yes
                                        migrationPack.MigrationSelections.AddRange(MYNewSelections, True)
                                    Case MsgBoxResult.No
                                        migrationPack.MigrationSelections.AddRange(MYNewSelections)
                                    Case MsgBoxResult.Cancel, MsgBoxResult.Abort, MsgBoxResult.Retry, MsgBoxResult.Ignore
                                        Exit Sub
                                End Select
                            Else
                                ' With no existing selections, only Yes imports; every other
                                ' answer exits.
                                Dim answer As MsgBoxResult = MsgBox("Are you sure you want to import this file with " & MYNewSelections.Count & " selections?", MsgBoxStyle.YesNoCancel, "Confirm Import of " & MYNewSelections.Count & " selections")
                                Select Case answer
                                    Case MsgBoxResult.Yes
                                        migrationPack.MigrationSelections.AddRange(MYNewSelections)
                                    Case MsgBoxResult.Cancel, MsgBoxResult.Abort, MsgBoxResult.Retry, MsgBoxResult.Ignore, MsgBoxResult.No
                                        Exit Sub
                                End Select
                            End If
                            ' The source list is rebuilt from the full collection rather than only
                            ' the new items, so merged and replaced entries all appear.
                            ' BeginUpdate and EndUpdate suppress repainting while rows are cleared
                            ' and added.
                            Me.Cursor = Cursors.WaitCursor
                            lstvSourceSelectionsLV.BeginUpdate()
                            lstvSourceSelectionsLV.Items.Clear()

                            Dim newListItems() As UltraListViewItem = migrationPack.MigrationSelections.GetListViewItems_SourceSelections
                            lstvSourceSelectionsLV.Items.AddRange(newListItems)
                            lstvSourceSelectionsLV.EndUpdate()
                            ' The selected-mailbox label and the grouping are refreshed from the
                            ' same new rows.
                            UpdateSelectedMBLabel(newListItems)
                            GroupSourceRecipientScreen()
                        Else
                            MsgBox("This file does not contain any valid selections", MsgBoxStyle.Information, "No valid selections")
                            Exit Sub
                        End If

                    Else
                        MsgBox("There was a problem with the file. I could be corrupted", MsgBoxStyle.Critical, "Import Failed")
                        Exit Sub
                    End If

                End If

                ' This point is also reached when the file dialog is cancelled, so Next, the
                ' report button and the count label always resync to the current list.
                If lstvSourceSelectionsLV.Items.Count <> 0 Then
                    btnNext.Enabled = True
                    butReportSourceObjects.Enabled = True
                Else
                    btnNext.Enabled = False
                    butReportSourceObjects.Enabled = False
                End If
                Dim selectionCount As Integer = lstvSourceSelectionsLV.Items.Count
                lblRecipisSelectedforMig.Text = String.Format(EnumAndConstant.RecipientSelectedForMigration, selectionCount)

            Catch ex As Exception
                Me.Cursor = Cursors.Default
                lstvSourceSelectionsLV.EndUpdate()
                MessageBox.Show(ex.Message, "PMSM File", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub

            End Try
            Me.Cursor = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the source and target environments from the serialized strings in user settings.
    ''' FromSerializedString is called on the current values and the results replace them. The same
    ''' package instance is returned.
    ''' </summary>
    Public Function ReadFromSettings() As MigrationPackage
        migrationPack.SourceEnvironment = migrationPack.SourceEnvironment.FromSerializedString(My.Settings.sourceCredentials)
        migrationPack.TargetEnvironment = migrationPack.TargetEnvironment.FromSerializedString(My.Settings.targetCredentials)
        Return migrationPack
    End Function

    ''' <summary>
    ''' Binary-serializes the whole package to the given path, overwriting any existing file. It
    ''' then appends an entry for it to the XML control file, which lists scheduled packages.
    ''' </summary>
    Private Sub SaveMigrationPackage(ByVal migrationPackageFilePath As String)

        Dim xmlDoc As New XmlDocument()
        Dim formatterS As New BinaryFormatter
        Dim myFilestreamPMSM As FileStream

        myFilestreamPMSM = File.Open(migrationPackageFilePath, FileMode.Create)
        formatterS.Serialize(myFilestreamPMSM, migrationPack)

        myFilestreamPMSM.Flush()
        myFilestreamPMSM.Close()

        Dim migf As Stream
        Dim controlFilePath As String = My.Settings.controlFile
        ' A missing control file is first created with an empty MigrationPackages root, so Load
        ' and DocumentElement have a root to work with.
        If Not File.Exists(controlFilePath) Then
            migf = File.Create(controlFilePath)
            Dim xfile As New StreamWriter(migf)
            xfile.Write("<MigrationPackages></MigrationPackages>")
            xfile.Close()
            migf.Close()
            xmlDoc.Load(controlFilePath)

        Else
            xmlDoc.Load(controlFilePath)
        End If

        ' The path is escaped because xmlBlock is assigned to InnerXml. Without escaping, a path
        ' containing & or < would fail to parse.
        Dim xmlBlock As String = "<filepath>" & System.Security.SecurityElement.Escape(migrationPackageFilePath) & "</filepath>"
        ' The date text keeps everything before the last space of the date's default string form,
        ' so its exact format follows the current culture.
        xmlBlock = xmlBlock & "<executiondate>" & cboMigStartDate.Value.Date.ToString.Substring(0, cboMigStartDate.Value.Date.ToString.LastIndexOf(" ")) & "</executiondate>"
        ' The time text keeps everything after the last space of the picker value's string, which
        ' also depends on the culture.
        xmlBlock = xmlBlock & "<executiontime>" & cboMigStarttime.Value.ToString.Substring(cboMigStarttime.Value.ToString.LastIndexOf(" ") + 1) & "</executiontime>"
        ' A new entry always starts as not yet executed.
        xmlBlock = xmlBlock & "<executed>False</executed>"

        Dim packageElement As XmlElement = xmlDoc.CreateElement("MigrationPackage")
        packageElement.InnerXml = xmlBlock
        Dim appendedPackageNode As XmlNode = xmlDoc.DocumentElement.AppendChild(packageElement)
        xmlDoc.DocumentElement.AppendChild(appendedPackageNode)

        xmlDoc.Save(controlFilePath)
    End Sub

    ''' <summary>
    ''' Returns the form to a fresh session. It clears the lists and cloud-session flags, replaces
    ''' the package, releases helpers, reloads the default UI settings and keeps only the migration
    ''' type from the old package.
    ''' </summary>
    Private Sub resetDataAndSettings()
        lstvSourceSelectionsLV.Items.Clear()
        lstvMatchedRecipientsLV.Items.Clear()
        lstvUnmatchedRecipients.Items.Clear()
        lstvMailStoreAssigments.Items.Clear()
        picCloudAni.Visible = False
        lblO365Status.Visible = False
        _office365UsersCollected = False

        migrationPack.MigrationSelections.Clear()
        ' The migration type is captured before migrationPack is replaced, because the new package
        ' starts without it.
        Dim migType As MigrationType = Nothing
        If migrationPack.MigrationType IsNot Nothing Then
            migType = migrationPack.MigrationType
        End If
        migrationPack = New MigrationPackage
        ' The new package is stamped with the internal version constant and this workstation's
        ' GUID.
        migrationPack.PackageVersion = migrationPack.PackageVersionConstantInternal
        migrationPack.WorkstationGuid = My.Application._MyWorkstationGuid
        _TargetOffice365ServiceAccountsCollected = False
        _office365UsersCollected = False
        _Office365SecurityGroupAddedToJumpMailboxOnce = False
        _Office365ServiceAccountsAddedToSecurityGroupOnce = False
        ' Clearing the domain collection is wrapped so a failure there does not stop the reset.
        Try
            _office365Domains.Clear()

        Catch ex As Exception

        End Try

        Try
            ' The target helper's proxies are shut down before the reference is dropped. Errors
            ' are ignored so the reset continues.
            If Not _Office365Helper_Target Is Nothing Then
                _Office365Helper_Target.ShutdownProxys()
                _Office365Helper_Target = Nothing
            End If
        Catch ex As Exception

        End Try
        _Exchange2010Servers = Nothing
        _Exchange2010Databases = Nothing
        ' A new ADLds instance supplies connection info to the new package's settings, which is
        ' why this runs after the package is recreated.
        _ADLds = New ADLds
        migrationPack.ADLDSSettings.ADLDSConnectionInfo = _ADLds.GetADLDSConnectInfo

        _TargetExchServers = New ArrayList
        SourceOrgInCloud = False
        TargetOrgInCLoud = False
        'now we want to restore the UI settings  because others may have been altered in the mean time
        If Not _DefaultUISettingsConFig Is Nothing Then
            ConfigSettingsManager1.LoadConfig(_DefaultUISettingsConFig)
            If ConfigSettingsManager1.AdditionalConfigs.Contains("ContactOptions") Then
                contactsCreationSettings = Me.ConfigSettingsManager1.AdditionalConfigs.Item("ContactOptions")
            End If
            Me.ConfigSettingsManager1.RestoreValues()
        End If

        ' The saved migration type is reapplied last, after the UI restore.
        If migType IsNot Nothing Then
            migrationPack.MigrationType = migType
        End If
        smtpNamespaceOpt = Nothing
        warnResetSettings = False
    End Sub

End Class
