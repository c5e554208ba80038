' Drives the target-store assignment and recipient-matching steps of the migration form, reading
' and updating the shared migrationPack and its MigrationSelections. ShowTargetStore lets the user
' pick a target database, writes it onto the selected rows' selections, and then uses
' GetMBXAssignedCount to decide whether Next is enabled. StartAutoScan runs a FormProgressBar
' auto-scan and then rebuilds the matched and unmatched lists through PopulateMatchUnmatchedGrid.
' DoPopulateTargetMatchingLV marks matches whose names differ, and GroupSourceRecipientScreen
' groups the source list by the field chosen in a combo.
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon.DomainObjects.MigrationSelection
Imports Ellerix.TORRADORCommon.EnumAndConstant
Partial Public Class FormMigration
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Opens the store browser against the target domain controller and writes the chosen database
    ''' onto every selected assignment row, changing each row's merge state. It then recounts
    ''' assigned selections to enable or disable Next. The browse form is disposed and the cursor
    ''' restored on every exit, including Cancel and errors.
    ''' </summary>
    Private Sub ShowTargetStore()
        Dim storebrowse As New FormStorageBrowse
        Dim AssignedCount As Integer = 0
        ' The browser gets the same target domain controller connection details that the directory
        ' lookup below uses.
        storebrowse.DomainController = migrationPack.TargetEnvironment.DomainController.DomainControllerName
        storebrowse.Domain = migrationPack.TargetEnvironment.DomainController.Domain
        storebrowse.LdapPort = migrationPack.TargetEnvironment.DomainController.LdapPort
        storebrowse.UserName = migrationPack.TargetEnvironment.DomainController.UserName
        storebrowse.Password = migrationPack.TargetEnvironment.DomainController.Password
        ' Intra-org migrations take the version from the discovered target organisation, while
        ' other migrations take it from the version combo.
        If migrationPack.MigrationType.IntraOrgMigration Then
            storebrowse.TargetVersion = migrationPack.TargetEnvironment.ExchangeOrgInfo.ExchangeVersionString
        Else
            ' Takes the last four characters of the version combo text, so "Exchange 2016" gives
            ' "2016". A text shorter than four characters throws here; the browse form is disposed first.
            Try
                storebrowse.TargetVersion = Me.cbotargetExchangeVersion.Text.Substring(Me.cbotargetExchangeVersion.Text.Length - 4)
            Catch
                storebrowse.Dispose()
                Throw
            End Try
        End If

        Dim objMigMap As MigrationSelection

        ' Saved here so the Finally block can restore it after the wait cursor set below.
        Dim previousCursor As Cursor = Cursor.Current

        Try

            storebrowse.ShowDialog(Me)
            If storebrowse.DialogResult = Windows.Forms.DialogResult.OK Then
                ' When the chosen store has no distinguished name, no rows are changed, but the
                ' button text below is still set.
                If storebrowse.Store.DistinguishedName <> "" Then
                    WarnAboutLinkedMailboxes = True
                    Dim sel As Infragistics.[Win].UltraWinListView.UltraListViewSelectedItemsCollection = lstvMailStoreAssigments.SelectedItems
                    Me.Cursor = Cursors.WaitCursor
                    Me.Refresh()

                    Using objdc As DirectoryServices.DirectoryEntry = Ellerix.CommonClasses.LDAP.Common.GetDirectoryEntry(migrationPack.TargetEnvironment.DomainController.DomainControllerName & ":" & migrationPack.TargetEnvironment.DomainController.LdapPort, migrationPack.TargetEnvironment.DomainController.Domain & "\" & migrationPack.TargetEnvironment.DomainController.UserName, migrationPack.TargetEnvironment.DomainController.Password, storebrowse.Store.DistinguishedName)

                        For i = 0 To sel.Count - 1
                            Dim item As Infragistics.[Win].UltraWinListView.UltraListViewItem = sel(i)
                            objMigMap = item.Tag
                            ' Store fields are written only when the row's SourceDN column agrees
                            ' with the selection stored in its Tag. The database-list update
                            ' further down still runs for every selected row.
                            If item.SubItems("SourceDN").Value = objMigMap.SourceRecipient.DN Then
                                ' Called once for each matching row, always with the same
                                ' directory entry and the same Office 365 flag.
                                Dim systemmbxinfo As Ellerix.CommonClasses.LDAP.Utilities.SystemMailboxDetails = Ellerix.CommonClasses.LDAP.Utilities.SystemMailboxDetailsFromDatabase(objdc, migrationPack.IsOffice365BasedTarget)
                                If systemmbxinfo.HadError Then
                                    ' A lookup error goes to the outer Catch, which logs it and
                                    ' rethrows. Rows handled before the failure keep their
                                    ' changes.
                                    Throw systemmbxinfo.Lasterror
                                End If
                                objMigMap.TargetRecipient.AdditionalProperties("TargetSysMbxServer") = Ellerix.CommonClasses.LDAP.Common.GetFQDNFromNetworkAddress(systemmbxinfo.SystemMailboxServer)
                                objMigMap.TargetRecipient.AdditionalProperties("TargetSysMbxDN") = systemmbxinfo.SystemMailboxLegDn
                                objMigMap.TargetRecipient.AdditionalProperties("TargetSysMbxServerDN") = systemmbxinfo.SystemMailboxServerLegDN
                                objMigMap.TargetRecipient.AdditionalProperties("TargetSysMbxServerSite") = systemmbxinfo.SystemMailboxServerSite
                                objMigMap.TargetRecipient.AdditionalProperties("TargetSysMbxServerDistinguishedName") = systemmbxinfo.SystemMailboxServerDistinguishedName
                                objMigMap.TargetRecipient.AdditionalProperties("TargetSysMbxDatabaseDistinguishedName") = systemmbxinfo.SystemMailboxDatabaseDistinguishedName
                                systemmbxinfo = Nothing
                                ' An existing target mailbox becomes StubOnly and gets the
                                ' reprovision fields. MergeWithMaster and StubExists rows become
                                ' StubExists and get the target fields, where the store and group
                                ' are prefixed, so a store "DB01" is saved as "CN=DB01". Rows in
                                ' any other state keep their state and fields.
                                If objMigMap.MailboxMergeState = MailboxState.AlreadyExists Then
                                    objMigMap.MailboxMergeState = MailboxState.StubOnly
                                    objMigMap.TargetRecipient.TargetReprovisionMailStore = storebrowse.MailStore
                                    objMigMap.TargetRecipient.TargetReprovisionMailStoreDN = storebrowse.Store.DistinguishedName
                                    objMigMap.TargetRecipient.TargetReprovisionServerName = storebrowse.Server
                                    objMigMap.TargetRecipient.TargetReprovisionStorageGroup = storebrowse.Group
                                    objMigMap.TargetRecipient.TargetServeraddresses = storebrowse.Exserver.NetworkAddress
                                ElseIf objMigMap.MailboxMergeState = MailboxState.MergeWithMaster Or objMigMap.MailboxMergeState = MailboxState.StubExists Then
                                    objMigMap.MailboxMergeState = MailboxState.StubExists
                                    objMigMap.TargetRecipient.TargetMailStore = "CN=" & storebrowse.MailStore
                                    objMigMap.TargetRecipient.TargetMailStoreDN = storebrowse.Store.DistinguishedName
                                    objMigMap.TargetRecipient.TargetServerName = storebrowse.Server
                                    objMigMap.TargetRecipient.TargetStorageGroup = "CN=" & storebrowse.Group
                                    objMigMap.TargetRecipient.TargetServeraddresses = storebrowse.Exserver.NetworkAddress
                                End If
                            End If
                            ' Adds the chosen store to the target database list only if no entry
                            ' has the same network address. An ArgumentException from Add is
                            ' ignored and the list is left as it was.
                            If Not migrationPack.TargetEnvironment.ExchangeOrgInfo.ExchangeTargetDatabases.Any(Function(ss) ss.NetworkAddress = storebrowse.Store.NetworkAddress) Then
                                Try
                                    migrationPack.TargetEnvironment.ExchangeOrgInfo.ExchangeTargetDatabases.Add(storebrowse.Store)
                                Catch ex As ArgumentException

                                End Try

                            End If
                        Next
                    End Using
                    ' Clears the selection so that a later assignment does not apply again to the
                    ' same rows.
                    sel.Clear()
                End If

                Me.butReprovisionMailbox.Text = Ellerix.TORRADORCommon.EnumAndConstant.strmerge

            ElseIf storebrowse.DialogResult = Windows.Forms.DialogResult.Cancel Then

                ' Leaving here skips the recount, but Finally still restores the cursor and
                ' disposes the browser. Results other than OK or Cancel fall through to the
                ' recount.
                Exit Sub
            End If

            ' Next is enabled only when the assigned count equals the number of rows. With 10 rows
            ' and 9 assigned selections it stays disabled.
            AssignedCount = Me.GetMBXAssignedCount
            Me.lblAssignedRecipientsCount.Text = String.Format(Ellerix.TORRADORCommon.EnumAndConstant.RecipientsAssigned, AssignedCount)

            If AssignedCount = Me.lstvMailStoreAssigments.Items.Count Then
                Me.btnNext.Enabled = True
            Else
                Me.btnNext.Enabled = False
            End If
            GroupMailStorreAssignmentScreen(True)
        Catch ex As Exception
            Try
                ' Appends a sortable timestamp, the message and the stack trace to a file beside
                ' the executable. Logging failures are suppressed so that the original exception
                ' is always rethrown by the bare Throw.
                FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") + " - " + ex.Message & vbCrLf & ex.StackTrace & vbCrLf & vbCrLf, True)
            Catch
                '* we want to supress just logging errors and rethrow
            End Try
            lstvMailStoreAssigments.EndUpdate()
            Throw
        Finally
            Me.Cursor = previousCursor
            storebrowse.Dispose()
        End Try

    End Sub
    ''' <summary>
    ''' Counts all entries in MigrationSelections, not only the listed rows, whose state is neither
    ''' MergeWithMaster nor None. After ShowTargetStore turns a MergeWithMaster row into StubExists,
    ''' that row is counted.
    ''' </summary>
    Private Function GetMBXAssignedCount() As Integer
        Dim intAssigned As Integer = 0
        For Each obj As MigrationSelection In migrationPack.MigrationSelections
            If obj.MailboxMergeState <> MailboxState.MergeWithMaster AndAlso obj.MailboxMergeState <> MailboxState.None Then intAssigned = intAssigned + 1
        Next
        Return intAssigned
    End Function
    ''' <summary>
    ''' The optional SearchRoot is passed straight to the progress form. The scan is refused until
    ''' the background Office 365 user collection has set its flag.
    ''' </summary>
    Private Sub StartAutoScan(Optional SearchRoot As String = "")
        If migrationPack.IsOffice365BasedTarget AndAlso Not _office365UsersCollected Then
            MsgBox("Office 365 user data is still being collected on a background thread. You cannot use this feature until data collection has completed. Please wait for data collection to complete and try again.", MsgBoxStyle.Information, "Data collection has not completed")
            Exit Sub
        End If
        Try
            'form submits to FormProgressBar here
            Dim frmPro As New FormProgressBar
            ' The progress form gets the same selections collection the grids are built from, so
            ' results it records there show up when the grid is rebuilt below.
            frmPro.SourceAccounts = migrationPack.MigrationSelections
            frmPro.SourceEnvironment = migrationPack.SourceEnvironment
            frmPro.TargetEnvironment = migrationPack.TargetEnvironment
            frmPro.ActionToPerform = FormProgressBar.RequiredOperation.AutoScan
            frmPro.SearchRoot = SearchRoot
            frmPro.MigrationType = migrationPack.MigrationType.SourceExchangeVersion
            frmPro.SetDryRunState = migrationPack.IsDryRunMode
            frmPro.IsOffice365 = migrationPack.IsOffice365BasedTarget
            ' The helper and credentials are passed only for Office 365 targets.
            If migrationPack.IsOffice365BasedTarget Then
                frmPro.Office365Helper = _Office365Helper
                frmPro.Office365UserName = credsTargetOffice365.Account
                frmPro.Office365Password = credsTargetOffice365.Password
            End If
            ' The grids are rebuilt below whatever result the dialog returns. DontPromptClose is
            ' set before Close only after an OK result.
            If frmPro.ShowDialog() = Windows.Forms.DialogResult.OK Then

                frmPro.DontPromptClose = True
                frmPro.Close()
                Me.Refresh()
            End If
            frmPro.Dispose()

            Me.Cursor = Cursors.WaitCursor
            PopulateMatchUnmatchedGrid()
            ' Next is available only once no unmatched recipients remain.
            If lstvUnmatchedRecipients.Items.Count = 0 Then
                Me.btnNext.Enabled = True
            Else
                Me.btnNext.Enabled = False
            End If
            ' With no unmatched rows, Auto Match and account creation are disabled. The selection
            ' check below sets account creation again, and with zero rows it stays disabled.
            If lstvUnmatchedRecipients.Items.Count = 0 Then
                Me.btnAutoMatch.Enabled = False
                Me.butCreateADAccountForSelected.Enabled = False

            Else
                Me.btnAutoMatch.Enabled = True

            End If
            If lstvMatchedRecipientsLV.Items.Count = 0 Then
                Me.butReportMatched.Enabled = False

            Else
                Me.butReportMatched.Enabled = True
            End If
            ' Buttons that act on individual unmatched recipients need at least one selected row.
            If lstvUnmatchedRecipients.SelectedItems.Count = 0 Then
                Me.butCreateADAccountForSelected.Enabled = False
                Me.btnFindMatch.Enabled = False
                Me.butBrowseForMatch.Enabled = False
            Else
                Me.butCreateADAccountForSelected.Enabled = True
                Me.btnFindMatch.Enabled = True
                Me.butBrowseForMatch.Enabled = True
            End If
            ' The tab captions are format strings filled with the current row counts of each list.
            tabMatchedRecipients.Tabs(0).Text = String.Format(Ellerix.TORRADORCommon.EnumAndConstant.MatchedRecipients, lstvMatchedRecipientsLV.Items.Count)
            tabMatchedRecipients.Tabs(1).Text = String.Format(Ellerix.TORRADORCommon.EnumAndConstant.UnmatchedRecipients, lstvUnmatchedRecipients.Items.Count)
            ' Set only after the whole refresh succeeds; an exception skips it.
            autoScanDone = True

            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            Throw ex
        End Try

    End Sub


    ''' <summary>
    ''' Rebuilds and groups the unmatched list first, then hands MatchRemoved to the matched-side
    ''' grouping step.
    ''' </summary>
    Private Sub PopulateMatchUnmatchedGrid(Optional ByVal MatchRemoved As Boolean = False)
        Try
            DoPopulateTargetUnmatchedLV()
            GroupingUnmatchedScreen()
            GroupTargetMatchingSelection(True, MatchRemoved)

        Catch ex As Exception
            Throw ex
        End Try

    End Sub
    ''' <summary>
    ''' Regroups the source list by the field named in the combo; index 0 leaves the list ungrouped
    ''' after the existing groups are cleared. Each row goes into the group whose key equals that
    ''' field's value, and a new group is added the first time a value appears. With Department
    ''' values "Sales", "Sales" and empty, two groups result, and the empty one is renamed "No value
    ''' for Department".
    ''' </summary>
    Private Sub GroupSourceRecipientScreen()
        lstvSourceSelectionsLV.Groups.Clear()
        Dim strSubItem As String = String.Empty


        ' The inner text check can only leave strSubItem empty. In that case no label matches, no
        ' group is made, and rows stay ungrouped.
        If Me.cboGroupRecipSelectionsBy.SelectedIndex >= 1 Then
            If Me.cboGroupRecipSelectionsBy.Text <> "" Then
                strSubItem = Me.cboGroupRecipSelectionsBy.Text
            End If

            Try
                Dim grps As Infragistics.Win.UltraWinListView.UltraListViewGroupsCollection = lstvSourceSelectionsLV.Groups()
                Dim useGroup As New Infragistics.Win.UltraWinListView.UltraListViewGroup
                Dim found As Boolean = False


                lstvSourceSelectionsLV.BeginUpdate()
                Dim it As Infragistics.Win.UltraWinListView.UltraListViewItem
                ' The inner loop compares the row against every group, so grouping takes time
                ' proportional to rows times groups.
                For Each it In lstvSourceSelectionsLV.Items

                    grps = Me.lstvSourceSelectionsLV.Groups()

                    ' The loop does not stop on a hit; with duplicate keys the last matching group
                    ' wins.
                    For j = 0 To grps.Count - 1

                        If strSubItem = "Department" Then
                            If grps(j).Key = it.SubItems("Department").Value Then
                                found = True
                                useGroup = grps(j)
                            End If
                        ElseIf strSubItem = "First Name" Then
                            If grps(j).Key = it.SubItems("FirstName").Value Then
                                found = True
                                useGroup = grps(j)
                            End If
                        ElseIf strSubItem = "Last Name" Then
                            If grps(j).Key = it.SubItems("LastName").Value Then
                                found = True
                                useGroup = grps(j)
                            End If
                        ElseIf strSubItem = "Display Name" Then
                            If grps(j).Key = it.Text Then
                                found = True
                                useGroup = grps(j)
                            End If
                        ElseIf strSubItem = "Manager" Then
                            If grps(j).Key = it.SubItems("Manager").Value Then
                                found = True
                                useGroup = grps(j)
                            End If

                        ElseIf strSubItem = "Office" Then
                            If grps(j).Key = it.SubItems("Office").Value Then
                                found = True
                                useGroup = grps(j)
                            End If

                        ElseIf strSubItem = "Home Server" Then
                            If grps(j).Key = it.SubItems("HomeServer").Value Then
                                found = True
                                useGroup = grps(j)
                            End If
                        ElseIf strSubItem = "Has delegates" Then
                            If grps(j).Key = it.SubItems("HasDelegates").Value Then
                                found = True
                                useGroup = grps(j)
                            End If
                        End If
                    Next


                    ' Only the eight combo labels tested here create groups. Any other text leaves
                    ' found false and adds nothing.
                    If Not found Then
                        If strSubItem = "Department" Then
                            useGroup = Me.lstvSourceSelectionsLV.Groups.Add(it.SubItems("Department").Value)
                        ElseIf strSubItem = "First Name" Then
                            useGroup = Me.lstvSourceSelectionsLV.Groups.Add(it.SubItems("FirstName").Value)
                        ElseIf strSubItem = "Last Name" Then
                            useGroup = Me.lstvSourceSelectionsLV.Groups.Add(it.SubItems("LastName").Value)
                        ElseIf strSubItem = "Display Name" Then
                            useGroup = Me.lstvSourceSelectionsLV.Groups.Add(it.Text)
                        ElseIf strSubItem = "Manager" Then
                            useGroup = Me.lstvSourceSelectionsLV.Groups.Add(it.SubItems("Manager").Value)
                        ElseIf strSubItem = "Office" Then
                            useGroup = Me.lstvSourceSelectionsLV.Groups.Add(it.SubItems("Office").Value)
                        ElseIf strSubItem = "Home Server" Then
                            useGroup = Me.lstvSourceSelectionsLV.Groups.Add(it.SubItems("HomeServer").Value)

                        ElseIf strSubItem = "Has delegates" Then
                            useGroup = Me.lstvSourceSelectionsLV.Groups.Add(it.SubItems("HasDelegates").Value)
                        End If
                    End If
                    ' A row is placed in a group only once at least one group exists.
                    If grps.Count <> 0 Then
                        it.Group = useGroup
                    End If
                    ' Reset for each row so that a match for the previous row is not carried
                    ' forward.
                    found = False
                Next

                ' Only the first group with an empty key is renamed, and the loop then stops.
                For i = 0 To grps.Count - 1
                    If grps.Item(i).Key = String.Empty Then
                        grps.Item(i).Key = "No value for " & strSubItem
                        Exit For
                    End If
                Next
                lstvSourceSelectionsLV.EndUpdate()
            Catch argex As ArgumentOutOfRangeException
                lstvSourceSelectionsLV.EndUpdate()
            Catch ex As Exception
                lstvSourceSelectionsLV.EndUpdate()
                Throw ex
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the unmatched list from the selections collection. BeginUpdate and EndUpdate batch
    ''' the redraw so that the clear and the refill show as a single change.
    ''' </summary>
    Public Sub DoPopulateTargetUnmatchedLV()

        Me.lstvUnmatchedRecipients.BeginUpdate()
        Me.lstvUnmatchedRecipients.Items.Clear()
        Me.lstvUnmatchedRecipients.Items.AddRange(migrationPack.MigrationSelections.GetListViewItems_UnMathcedView())
        Me.lstvUnmatchedRecipients.EndUpdate()


    End Sub
    ''' <summary>
    ''' Rebuilds the matched list from the selections collection. Outside dry-run mode, it colours
    ''' red every row whose text differs from its subitem at index 2 and counts those rows. With
    ''' MatchRemoved set, the rows are still coloured but the warning is not shown.
    ''' </summary>
    Public Sub DoPopulateTargetMatchingLV(Optional ByVal MatchRemoved As Boolean = False)
        Dim mismatchCount As Integer = 0
        Me.lstvMatchedRecipientsLV.BeginUpdate()
        Me.lstvMatchedRecipientsLV.Items.Clear()
        Me.lstvMatchedRecipientsLV.Items.AddRange(migrationPack.MigrationSelections.GetListViewItems_MatchedView())

        If Not migrationPack.IsDryRunMode Then
            For Each s As Infragistics.Win.UltraWinListView.UltraListViewItem In Me.lstvMatchedRecipientsLV.Items
                If s.Text <> s.SubItems(2).Value Then
                    s.Appearance.ForeColor = System.Drawing.Color.Red
                    mismatchCount = mismatchCount + 1
                End If
            Next
        End If
        Me.lstvMatchedRecipientsLV.EndUpdate()

        ' The warning shows only for a real run, not after an unmatch, and only when at least one
        ' row was marked.
        If Not migrationPack.IsDryRunMode AndAlso Not MatchRemoved AndAlso mismatchCount <> 0 Then
            ' The XElement's Value joins its text parts, and the count becomes text. For 3
            ' mismatches the message starts "There are 3 matched items that".
            Dim messageElement As New XElement("msgTxt")
            messageElement.Add(vbLf & "There are ")
            messageElement.Add(mismatchCount)
            messageElement.Add(" matched items that" & _
            vbLf & "do not have an exact match on their Display Name." & vbLf & vbLf & _
            "Please review the matched items on the Matched recipients tab to ensure that" & vbLf & _
            "any items in red are appropriate matches prior to moving next." & vbLf & vbLf & _
            "If any matches are incorrect, 'unmatch' them" & vbLf & _
            "and force the match using the" & vbLf & _
            "'Browse for Match' button.""")
            ComponentFactory.Krypton.Toolkit.KryptonMessageBox.Show(Me, messageElement.Value, "Mismatched Display Names Exist", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub
End Class
