' Groups the items of two Infragistics list views by a property that the user picks in a combo
' box, and checks a translation file before it is used. Each grouping method walks its list view's
' items and reads the MigrationSelection stored in each item's Tag. It then finds or creates a
' group keyed by the chosen property value and assigns the item to that group. Afterwards the
' first group with an empty key is renamed "No value for" plus the chosen property. The mail store
' screen can first rebuild its items from the migration pack's selections, while the unmatched
' screen groups only items whose selection is not matched. A small helper returns the folder of
' the running assembly.
Option Strict Off
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon.EnumAndConstant
Imports System.ServiceProcess
Imports Infragistics.Win.UltraWinListView

Partial Public Class FormMigration
    Inherits System.Windows.Forms.Form

#Region " Grouping "
    ''' <summary>
    ''' Regroups the mail store assignment list by the property named in cboGroupByMailStore. When
    ''' RebuildView is True, all items are first replaced with fresh ones built from
    ''' migrationPack.MigrationSelections. Group keys are compared in lower case, so values
    ''' "Server1" and "SERVER1" end up in the same group, keyed by whichever spelling was seen
    ''' first.
    ''' </summary>
    Private Sub GroupMailStorreAssignmentScreen(ByVal RebuildView As Boolean)

        ' Groups are cleared before any early exit, so every path that leaves the method without
        ' grouping leaves the list ungrouped rather than showing groups from an earlier selection.
        Me.lstvMailStoreAssigments.Groups.Clear()

        ' BeginUpdate and EndUpdate bracket the item replacement so the control does not repaint
        ' for each added item.
        Me.lstvMailStoreAssigments.BeginUpdate()
        If RebuildView = True Then
            Me.lstvMailStoreAssigments.Items.Clear()
            ' Each item built here carries its MigrationSelection in Tag, and the grouping loop
            ' below depends on that when it casts item.Tag.
            Me.lstvMailStoreAssigments.Items.AddRange(Me.migrationPack.MigrationSelections.GetListViewItems_TargetSelections(My.Resources.AddrBookIcon))
        End If
        Me.lstvMailStoreAssigments.EndUpdate()

        ' SelectedIndex -1 (nothing selected) and 0 (the first entry) both stop here, so the first
        ' combo entry means no grouping.
        If Me.cboGroupByMailStore.SelectedIndex < 1 Then Exit Sub

        Dim selectedText As String = String.Empty
        ' If the combo text is empty, selectedText stays empty, no branch below matches, and no
        ' group is created.
        If Me.cboGroupByMailStore.Text <> "" Then
            selectedText = Me.cboGroupByMailStore.Text
        End If

        Try
            ' With no selections there is nothing to group, and the list stays ungrouped.
            If Me.migrationPack.MigrationSelections.Count = 0 Then Exit Sub
            Dim grpColl As Infragistics.Win.UltraWinListView.UltraListViewGroupsCollection
            grpColl = Me.lstvMailStoreAssigments.Groups
            Dim item As Infragistics.Win.UltraWinListView.UltraListViewItem
            Dim ms As MigrationSelection
            Dim itemgroup As Infragistics.Win.UltraWinListView.UltraListViewGroup
            ' itemgroup keeps the last matched or created group across loop passes. It is attached
            ' to an item only when the collection holds at least one group.
            itemgroup = New Infragistics.Win.UltraWinListView.UltraListViewGroup
            Dim found As Boolean = False
            Dim ienum As Infragistics.Win.UltraWinListView.UltraListViewItemsCollection.UltraListViewItemEnumerator = Me.lstvMailStoreAssigments.Items.GetEnumerator
            While ienum.MoveNext
                item = ienum.Current
                ms = CType(item.Tag, MigrationSelection)
                ' The collection is read again for each item because groups created for earlier
                ' items must be searched too.
                grpColl = Me.lstvMailStoreAssigments.Groups
                ' Every existing group is scanned with no early exit, so if several keys matched,
                ' the last one in the scan would be kept.
                For i As Integer = 0 To grpColl.Count - 1
                    If selectedText = "Display Name" Then
                        If grpColl(i).Key.ToLower = ms.SourceRecipient.DisplayName.ToLower Then
                            found = True
                            itemgroup = grpColl(i)
                        End If
                    ElseIf selectedText = "Target Server Name" Then
                        ' For PreMigrated or ReProvisioned mailboxes, the reprovision target
                        ' fields are used instead of the regular target fields. The same rule
                        ' applies to server name, mail store, mail store DN and storage group,
                        ' both when matching and when creating groups, so the two steps always
                        ' read the same field.
                        If ms.MailboxMergeState = MailboxState.PreMigrated Or ms.MailboxMergeState = MailboxState.ReProvisioned Then
                            If grpColl(i).Key.ToLower = ms.TargetRecipient.TargetReprovisionServerName.ToLower Then
                                found = True
                                itemgroup = grpColl(i)
                            End If
                        Else
                            If grpColl(i).Key.ToLower = ms.TargetRecipient.TargetServerName.ToLower Then
                                found = True
                                itemgroup = grpColl(i)
                            End If
                        End If
                    ElseIf selectedText = "Target Mail Store" Then
                        If ms.MailboxMergeState = MailboxState.PreMigrated Or ms.MailboxMergeState = MailboxState.ReProvisioned Then
                            If grpColl(i).Key.ToLower = ms.TargetRecipient.TargetReprovisionMailStore.ToLower Then
                                found = True
                                itemgroup = grpColl(i)
                            End If
                        Else
                            If grpColl(i).Key.ToLower = ms.TargetRecipient.TargetMailStore.ToLower Then
                                found = True
                                itemgroup = grpColl(i)
                            End If
                        End If
                    ElseIf selectedText = "Target Mail Store DN" Then
                        If ms.MailboxMergeState = MailboxState.PreMigrated Or ms.MailboxMergeState = MailboxState.ReProvisioned Then
                            If grpColl(i).Key.ToLower = ms.TargetRecipient.TargetReprovisionMailStoreDN.ToLower Then
                                found = True
                                itemgroup = grpColl(i)
                            End If
                        Else
                            If grpColl(i).Key.ToLower = ms.TargetRecipient.TargetMailStoreDN.ToLower Then
                                found = True
                                itemgroup = grpColl(i)
                            End If
                        End If
                    ElseIf selectedText = "Source Server" Then
                        If grpColl(i).Key.ToLower = ms.SourceRecipient.SourceServerName.ToLower Then
                            found = True
                            itemgroup = grpColl(i)
                        End If
                    ElseIf selectedText = "Department" Then
                        If grpColl(i).Key.ToLower = ms.SourceRecipient.Department.ToLower Then
                            found = True
                            itemgroup = grpColl(i)
                        End If
                    ElseIf selectedText = "Manager" Then
                        ' item.Tag is used late-bound here, which compiles only because Option
                        ' Strict is Off; it is the same object as ms.
                        If grpColl(i).Key.ToLower = item.Tag.SourceRecipient.ManagerDisplayName.ToLower Then
                            found = True
                            itemgroup = grpColl(i)
                        End If
                    ElseIf selectedText = "Office" Then
                        If grpColl(i).Key.ToLower = ms.SourceRecipient.Office.ToLower Then
                            found = True
                            itemgroup = grpColl(i)
                        End If
                    ElseIf selectedText = "Source DN" Then
                        If grpColl(i).Key.ToLower = ms.SourceRecipient.DN.ToLower Then
                            found = True
                            itemgroup = grpColl(i)
                        End If
                    ElseIf selectedText = "Target Storage Group" Then
                        If ms.MailboxMergeState = MailboxState.PreMigrated Or ms.MailboxMergeState = MailboxState.ReProvisioned Then
                            If grpColl(i).Key.ToLower = ms.TargetRecipient.TargetReprovisionStorageGroup.ToLower Then
                                found = True
                                itemgroup = grpColl(i)
                            End If
                        Else
                            If grpColl(i).Key.ToLower = ms.TargetRecipient.TargetStorageGroup.ToLower Then
                                found = True
                                itemgroup = grpColl(i)
                            End If
                        End If

                    ElseIf selectedText = "State" Then
                        ' State groups are keyed by the enum member name; for example, a
                        ' PreMigrated mailbox gives the key "PreMigrated", compared here as
                        ' "premigrated".
                        If grpColl(i).Key.ToLower = System.Enum.GetName(GetType(MailboxState), ms.MailboxMergeState).ToLower Then
                            found = True
                            itemgroup = grpColl(i)
                        End If
                    End If

                Next
                ' No group matched, so a new one is added with the value's original casing as its
                ' key. Later items that differ only in case still join it through the lower-case
                ' comparison above.
                If found = False Then
                    If selectedText = "Display Name" Then
                        itemgroup = Me.lstvMailStoreAssigments.Groups.Add(ms.SourceRecipient.DisplayName)
                    ElseIf selectedText = "Target Server Name" Then
                        If ms.MailboxMergeState = MailboxState.PreMigrated Or ms.MailboxMergeState = MailboxState.ReProvisioned Then
                            itemgroup = Me.lstvMailStoreAssigments.Groups.Add(ms.TargetRecipient.TargetReprovisionServerName)
                        Else
                            itemgroup = Me.lstvMailStoreAssigments.Groups.Add(ms.TargetRecipient.TargetServerName)
                        End If
                    ElseIf selectedText = "Target Mail Store" Then
                        If ms.MailboxMergeState = MailboxState.PreMigrated Or ms.MailboxMergeState = MailboxState.ReProvisioned Then
                            itemgroup = Me.lstvMailStoreAssigments.Groups.Add(ms.TargetRecipient.TargetReprovisionMailStore)
                        Else
                            itemgroup = Me.lstvMailStoreAssigments.Groups.Add(ms.TargetRecipient.TargetMailStore)
                        End If
                    ElseIf selectedText = "Target Mail Store DN" Then
                        If ms.MailboxMergeState = MailboxState.PreMigrated Or ms.MailboxMergeState = MailboxState.ReProvisioned Then
                            itemgroup = Me.lstvMailStoreAssigments.Groups.Add(ms.TargetRecipient.TargetReprovisionMailStoreDN)
                        Else
                            itemgroup = Me.lstvMailStoreAssigments.Groups.Add(ms.TargetRecipient.TargetMailStoreDN)
                        End If
                    ElseIf selectedText = "Source Server" Then
                        itemgroup = Me.lstvMailStoreAssigments.Groups.Add(ms.SourceRecipient.SourceServerName)
                    ElseIf selectedText = "Department" Then
                        itemgroup = Me.lstvMailStoreAssigments.Groups.Add(ms.SourceRecipient.Department)
                    ElseIf selectedText = "Manager" Then
                        itemgroup = Me.lstvMailStoreAssigments.Groups.Add(item.Tag.SourceRecipient.ManagerDisplayName)
                    ElseIf selectedText = "Office" Then
                        itemgroup = Me.lstvMailStoreAssigments.Groups.Add(ms.SourceRecipient.Office)
                    ElseIf selectedText = "Source DN" Then
                        itemgroup = Me.lstvMailStoreAssigments.Groups.Add(ms.SourceRecipient.DN)
                    ElseIf selectedText = "Target Storage Group" Then

                        If ms.MailboxMergeState = MailboxState.PreMigrated Or ms.MailboxMergeState = MailboxState.ReProvisioned Then
                            itemgroup = Me.lstvMailStoreAssigments.Groups.Add(ms.TargetRecipient.TargetReprovisionStorageGroup)
                        Else
                            itemgroup = Me.lstvMailStoreAssigments.Groups.Add(ms.TargetRecipient.TargetStorageGroup)
                        End If

                    ElseIf selectedText = "State" Then
                        itemgroup = Me.lstvMailStoreAssigments.Groups.Add(System.Enum.GetName(GetType(MailboxState), ms.MailboxMergeState))

                    End If
                End If
                ' If no group exists, for example because selectedText matched none of the
                ' branches, the item is left without a group.
                If grpColl.Count <> 0 Then
                    item.Group = itemgroup
                End If
                ' found is reset for each item, so a match for one item never suppresses group
                ' creation for the next.
                found = False
            End While
            ' Items with an empty property value share a group whose key is empty. Because
            ' matching is exact on the lower-cased value, there can be at most one such group, so
            ' the loop renames the first one it finds, for example to "No value for Department",
            ' and stops.
            For i As Integer = 0 To grpColl.Count - 1
                If grpColl(i).Key = String.Empty Then
                    grpColl(i).Key = "No value for " + selectedText
                    Exit For
                End If
            Next
            Me.lstvMailStoreAssigments.EndUpdate()


        Catch ex As System.ArgumentOutOfRangeException
            ' An ArgumentOutOfRangeException is swallowed. The update is ended and the list is
            ' left grouped as far as the loop got.
            Me.lstvMailStoreAssigments.EndUpdate()

            Exit Sub
        Catch ex As Exception
            ' Any other exception also ends the update so the control can repaint, and is then
            ' rethrown unchanged with a plain Throw.
            Me.lstvMailStoreAssigments.EndUpdate()

            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Groups the unmatched recipients list by the property named in cboUnmatched. Unlike the mail
    ''' store screen, there is no combo index check and no rebuild. Keys are compared
    ''' case-sensitively, so "Sales" and "sales" form separate groups, and items whose selection has
    ''' Matched set to True are never assigned a group here.
    ''' </summary>
    Private Sub GroupingUnmatchedScreen()
        Dim selectedText As String = String.Empty
        Me.lstvUnmatchedRecipients.Groups.Clear()
        If Me.cboUnmatched.Text <> "" Then
            selectedText = Me.cboUnmatched.Text
        End If
        ' managerClean holds the manager's display name, falling back to the Manager field when
        ' the display name is empty. The same value is used both for matching and as a new group
        ' key, so the two steps agree.
        Dim managerClean As String = String.Empty
        Try
            If Me.migrationPack.MigrationSelections.Count = 0 Then Exit Sub
            Dim grpColl As Infragistics.Win.UltraWinListView.UltraListViewGroupsCollection
            grpColl = Me.lstvUnmatchedRecipients.Groups
            Dim item As Infragistics.Win.UltraWinListView.UltraListViewItem
            Dim ms As MigrationSelection
            Dim itemgroup As Infragistics.Win.UltraWinListView.UltraListViewGroup
            itemgroup = New Infragistics.Win.UltraWinListView.UltraListViewGroup
            Dim found As Boolean = False
            ' BeginUpdate is called after the count check, so the early exit above needs no
            ' matching EndUpdate.
            Me.lstvUnmatchedRecipients.BeginUpdate()
            Dim ienum As Infragistics.Win.UltraWinListView.UltraListViewItemsCollection.UltraListViewItemEnumerator = Me.lstvUnmatchedRecipients.Items.GetEnumerator
            While ienum.MoveNext
                item = ienum.Current
                ms = CType(item.Tag, MigrationSelection)
                If ms.SourceRecipient.ManagerDisplayName <> String.Empty Then
                    managerClean = ms.SourceRecipient.ManagerDisplayName
                Else
                    managerClean = ms.SourceRecipient.Manager
                End If
                ' Only unmatched selections are grouped. The manager value is still computed for
                ' matched ones but not used.
                If ms.Matched = False Then
                    ' The collection is reread for each item so groups added for earlier items are
                    ' found.
                    grpColl = Me.lstvUnmatchedRecipients.Groups
                    ' Every group is scanned without stopping early; the last matching key in the
                    ' scan wins.
                    For i As Integer = 0 To grpColl.Count - 1
                        If selectedText = "Department" Then
                            If grpColl(i).Key = ms.SourceRecipient.Department Then
                                found = True
                                itemgroup = grpColl(i)
                            End If
                        ElseIf selectedText = "First Name" Then
                            If grpColl(i).Key = ms.SourceRecipient.FirstName Then
                                found = True
                                itemgroup = grpColl(i)
                            End If
                        ElseIf selectedText = "Last Name" Then
                            If grpColl(i).Key = ms.SourceRecipient.LastName Then
                                found = True
                                itemgroup = grpColl(i)
                            End If
                        ElseIf selectedText = "Display Name" Then
                            If grpColl(i).Key = ms.SourceRecipient.DisplayName Then
                                found = True
                                itemgroup = grpColl(i)
                            End If
                        ElseIf selectedText = "Manager" Then
                            If grpColl(i).Key = managerClean Then
                                found = True
                                itemgroup = grpColl(i)
                            End If
                        ElseIf selectedText = "Office" Then
                            If grpColl(i).Key = ms.SourceRecipient.Office Then
                                found = True
                                itemgroup = grpColl(i)
                            End If
                        ElseIf selectedText = "Home Server" Then
                            If grpColl(i).Key = ms.SourceRecipient.SourceServerName Then
                                found = True
                                itemgroup = grpColl(i)
                            End If
                        ElseIf selectedText = "Has delegates" Then
                            If grpColl(i).Key = ms.SourceRecipient.HasDelegates Then
                                found = True
                                itemgroup = grpColl(i)
                            End If
                        End If
                    Next
                    ' No existing group has this exact value, so one is created keyed by it. An
                    ' empty value gives an empty key, which the loop below renames.
                    If found = False Then
                        ' The With block lets each branch read the source recipient's fields
                        ' directly.
                        With ms.SourceRecipient
                            If selectedText = "Department" Then
                                itemgroup = Me.lstvUnmatchedRecipients.Groups.Add(.Department)
                            ElseIf selectedText = "First Name" Then
                                itemgroup = Me.lstvUnmatchedRecipients.Groups.Add(.FirstName)
                            ElseIf selectedText = "Last Name" Then
                                itemgroup = Me.lstvUnmatchedRecipients.Groups.Add(.LastName)
                            ElseIf selectedText = "Display Name" Then
                                itemgroup = Me.lstvUnmatchedRecipients.Groups.Add(.DisplayName)
                            ElseIf selectedText = "Manager" Then
                                itemgroup = Me.lstvUnmatchedRecipients.Groups.Add(managerClean)
                            ElseIf selectedText = "Office" Then
                                itemgroup = Me.lstvUnmatchedRecipients.Groups.Add(.Office)
                            ElseIf selectedText = "Home Server" Then
                                itemgroup = Me.lstvUnmatchedRecipients.Groups.Add(.SourceServerName)
                            ElseIf selectedText = "Has delegates" Then
                                itemgroup = Me.lstvUnmatchedRecipients.Groups.Add(.HasDelegates)
                            End If
                        End With
                    End If
                    ' The item gets a group only when at least one group exists, which fails when
                    ' selectedText matches none of the branches.
                    If grpColl.Count <> 0 Then item.Group = itemgroup
                End If
                ' found is reset for every item, including matched ones that skipped the search.
                found = False
            End While
            ' The first group with an empty key holds the recipients lacking the chosen value and
            ' is relabelled, for example to "No value for Office".
            For i As Integer = 0 To grpColl.Count - 1
                If grpColl(i).Key = String.Empty Then
                    grpColl(i).Key = "No value for " + selectedText
                    Exit For
                End If
            Next
            Me.lstvUnmatchedRecipients.EndUpdate()
        Catch ex As System.ArgumentOutOfRangeException
            ' An ArgumentOutOfRangeException ends the update and is swallowed, leaving the
            ' grouping as far as it got.
            Me.lstvUnmatchedRecipients.EndUpdate()

            Exit Sub
        Catch ex As Exception
            ' Other exceptions end the update before being passed on to the caller.
            Me.lstvUnmatchedRecipients.EndUpdate()

            Throw ex
        End Try
    End Sub

#End Region

#Region "Translation and target language handling"

    ''' <summary>
    ''' Returns True only when the file exists and LanguageSettings.VerifyTranslationFile accepts
    ''' it. The existence check runs first, so the verifier is never called with a path that is not
    ''' on disk.
    ''' </summary>
    Private Function VerifyLanguageMapSettings(ByVal selectedFile As String) As Boolean


        Dim LangSet As LanguageSettings = New LanguageSettings
        Dim verified As Boolean = False

        If System.IO.File.Exists(selectedFile) = False Then
            verified = False
        ElseIf LangSet.VerifyTranslationFile(selectedFile) = False Then
            verified = False
        Else
            verified = True
        End If

        Return verified

    End Function

#End Region

    ''' <summary>
    ''' Returns the folder of the assembly holding this code, with its trailing backslash, e.g.
    ''' "C:\Tools\TORRADOR\App.exe" gives "C:\Tools\TORRADOR\". With no backslash, LastIndexOf gives -1, pos
    ''' is 0 and the result is an empty string.
    ''' </summary>
    Private Function getTORRADORAppPath() As String
        ' Adding 1 to the index keeps the trailing backslash in the substring taken on the next
        ' line.
        Dim pos As Integer = System.Reflection.Assembly.GetExecutingAssembly.Location.LastIndexOf("\") + 1
        Return System.Reflection.Assembly.GetExecutingAssembly.Location.Substring(0, pos)
    End Function

End Class
