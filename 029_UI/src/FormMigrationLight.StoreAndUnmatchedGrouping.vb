' Groups the rows of two Infragistics list views of migration selections by the criterion picked
' in a combo box: one view shows mail store assignments, the other shows unmatched recipients.
' Both grouping routines read the MigrationSelection held in each row's Tag. Each one clears the
' groups, scans the existing groups for a key equal to the row's value, adds a new group when none
' matches, and then gives the one empty-key group a readable "No value for" caption. The
' migrationPack selections are the shared source: they supply the rows when the assignment view is
' rebuilt, and an empty set ends either routine early. Two small helpers check a language
' translation file and find the folder of the running assembly.
Imports System.IO
Imports System.Runtime.InteropServices
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon
Imports System.ComponentModel
Imports System.Runtime.InteropServices.Marshal
Imports Infragistics.Win.UltraWinListView
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinStatusBar
Imports Ellerix.Solution.SettingsManager
Imports Ellerix.TORRADORCommon.DomainObjects.Reports
Imports Ellerix.TORRADORCommon.Validations
Imports DevExpress.XtraReports.UI
Imports UI.ConfigSettings

Partial Public Class FormMigrationLight
    Inherits System.Windows.Forms.Form

#Region "Classes"
#End Region

#Region "Methods"
    ''' <summary>
    ''' Groups the mail store assignment rows by the text chosen in cboGroupByMailStore. When
    ''' RebuildView is True it first reloads the rows from the migration selections. Otherwise it
    ''' regroups the rows already in the view, using the MigrationSelection in each row's Tag.
    ''' </summary>
    Private Sub GroupMailStorreAssignmentScreen(ByVal RebuildView As Boolean)
        Dim i, lastIndex As Integer
        Dim selectedItem, state As String
        Dim myGroups As Infragistics.Win.UltraWinListView.UltraListViewGroupsCollection

        ' Groups are cleared before any exit below, so the scan only ever sees groups made in this
        ' pass. An early exit leaves the view ungrouped.
        lstvMailStoreAssigments.Groups.Clear()
        lstvMailStoreAssigments.BeginUpdate()
        ' Only a rebuild replaces the rows. Without one, the existing rows and their Tag objects
        ' are kept as they are.
        If RebuildView = True Then
            lstvMailStoreAssigments.Items.Clear()
            Dim myListView() As Infragistics.Win.UltraWinListView.UltraListViewItem = migrationPack.MigrationSelections.GetListViewItems_TargetSelections(My.Resources.AddrBookIcon)
            lstvMailStoreAssigments.Items.AddRange(myListView)
        End If
        lstvMailStoreAssigments.EndUpdate()

        ' A SelectedIndex of -1 (nothing selected) or 0 (the first entry) ends here, after the
        ' groups were cleared, so the list shows no grouping.
        If cboGroupByMailStore.SelectedIndex < 1 Then Exit Sub
        selectedItem = String.Empty
        If cboGroupByMailStore.Text <> "" Then
            selectedItem = cboGroupByMailStore.Text
        End If

        Try
            ' With no migration selections there is nothing to group. The rows stay ungrouped.
            If migrationPack.MigrationSelections.Count = 0 Then
                Exit Sub
            End If
            myGroups = Me.lstvMailStoreAssigments.Groups
            Dim CurrentSelection As New MigrationSelection
            Dim CurrentGroup As New UltraListViewGroup
            Dim found As Boolean = False
            ' Each row scans the whole group collection, so the work grows with rows times
            ' distinct values.
            For Each LI As Infragistics.Win.UltraWinListView.UltraListViewItem In Me.lstvMailStoreAssigments.Items
                ' The Tag must hold a MigrationSelection. Rows loaded by a rebuild come from
                ' GetListViewItems_TargetSelections.
                CurrentSelection = LI.Tag
                myGroups = Me.lstvMailStoreAssigments.Groups
                lastIndex = myGroups.Count - 1
                ' The scan does not stop at the first hit, and keys are compared in lower case. So
                ' "Sales" and "SALES" land in one group, keyed by whichever spelling was seen
                ' first.
                For i = 0 To lastIndex
                    Select Case selectedItem
                        Case "Display Name"
                            If myGroups.Item(i).Key.ToLower = CurrentSelection.SourceRecipient.DisplayName.ToLower Then
                                found = True
                                CurrentGroup = myGroups.Item(i)
                            End If
                        Case "Target Server Name"
                            ' For TargetAlreadyExists or TargetMailboxPickedBySystem, the target
                            ' fields come from the Reprovision properties. The creation branch
                            ' below uses the same rule, so a group's key always matches the value
                            ' later rows are compared against.
                            If (CurrentSelection.MailboxMergeState = MailboxState.TargetAlreadyExists) Or _
                            (CurrentSelection.MailboxMergeState = MailboxState.TargetMailboxPickedBySystem) Then
                                If myGroups.Item(i).Key.ToLower = CurrentSelection.TargetRecipient.TargetReprovisionServerName.ToLower Then
                                    found = True
                                    CurrentGroup = myGroups.Item(i)
                                End If
                            Else
                                If myGroups.Item(i).Key.ToLower = CurrentSelection.TargetRecipient.TargetServerName.ToLower Then
                                    found = True
                                    CurrentGroup = myGroups.Item(i)
                                End If
                            End If
                        Case "Target Mail Store"
                            If (CurrentSelection.MailboxMergeState = MailboxState.TargetAlreadyExists) Or _
                            (CurrentSelection.MailboxMergeState = MailboxState.TargetMailboxPickedBySystem) Then
                                If myGroups.Item(i).Key.ToLower = CurrentSelection.TargetRecipient.TargetReprovisionMailStore.ToLower Then
                                    found = True
                                    CurrentGroup = myGroups.Item(i)
                                End If
                            Else
                                If myGroups.Item(i).Key.ToLower = CurrentSelection.TargetRecipient.TargetMailStore.ToLower Then
                                    found = True
                                    CurrentGroup = myGroups.Item(i)
                                End If
                            End If
                        Case "Target Mail Store DN"
                            If (CurrentSelection.MailboxMergeState = MailboxState.TargetAlreadyExists) Or _
                            (CurrentSelection.MailboxMergeState = MailboxState.TargetMailboxPickedBySystem) Then
                                If myGroups.Item(i).Key.ToLower = CurrentSelection.TargetRecipient.TargetReprovisionMailStoreDN.ToLower Then
                                    found = True
                                    CurrentGroup = myGroups.Item(i)
                                End If
                            Else
                                If myGroups.Item(i).Key.ToLower = CurrentSelection.TargetRecipient.TargetMailStoreDN.ToLower Then
                                    found = True
                                    CurrentGroup = myGroups.Item(i)
                                End If
                            End If
                        Case "Source Server"
                            If myGroups.Item(i).Key.ToLower = CurrentSelection.SourceRecipient.SourceServerName.ToLower Then
                                found = True
                                CurrentGroup = myGroups.Item(i)
                            End If
                        Case "Department"
                            If myGroups.Item(i).Key.ToLower = CurrentSelection.SourceRecipient.Department.ToLower Then
                                found = True
                                CurrentGroup = myGroups.Item(i)
                            End If
                        Case "Manager"
                            ' Reads the manager through the late-bound LI.Tag. That is the same
                            ' MigrationSelection object as CurrentSelection.
                            If myGroups.Item(i).Key.ToLower = LI.Tag.SourceRecipient.ManagerDisplayName.ToLower Then
                                found = True
                                CurrentGroup = myGroups.Item(i)
                            End If
                        Case "Office"
                            If myGroups.Item(i).Key.ToLower = CurrentSelection.SourceRecipient.Office.ToLower Then
                                found = True
                                CurrentGroup = myGroups.Item(i)
                            End If
                        Case "Source DN"
                            If myGroups.Item(i).Key.ToLower = CurrentSelection.SourceRecipient.DN.ToLower Then
                                found = True
                                CurrentGroup = myGroups.Item(i)
                            End If
                        Case "Target Storage Group"
                            If (CurrentSelection.MailboxMergeState = MailboxState.TargetAlreadyExists) Or _
                            (CurrentSelection.MailboxMergeState = MailboxState.TargetMailboxPickedBySystem) Then
                                If myGroups.Item(i).Key.ToLower = CurrentSelection.TargetRecipient.TargetReprovisionStorageGroup.ToLower Then
                                    found = True
                                    CurrentGroup = myGroups.Item(i)
                                End If
                            Else
                                If myGroups.Item(i).Key.ToLower = CurrentSelection.TargetRecipient.TargetStorageGroup.ToLower Then
                                    found = True
                                    CurrentGroup = myGroups.Item(i)
                                End If
                            End If
                        Case "State"
                            ' The key is the enum member's name, so a row in TargetAlreadyExists
                            ' state is compared against a group keyed "TargetAlreadyExists".
                            state = System.Enum.GetName(GetType(MailboxState), CurrentSelection.MailboxMergeState)
                            If myGroups.Item(i).Key.ToLower = state.ToLower Then
                                found = True
                                CurrentGroup = myGroups.Item(i)
                            End If
                    End Select
                Next i
                ' A new group is keyed by the raw value in its original case. An empty value
                ' produces a group with an empty key, which is renamed after the loop.
                If found = False Then
                    ' Just create  a new group
                    Select Case selectedItem
                        Case "Display Name"
                            CurrentGroup = Me.lstvMailStoreAssigments.Groups.Add(CurrentSelection.SourceRecipient.DisplayName)
                        Case "Target Server Name"
                            If (CurrentSelection.MailboxMergeState = MailboxState.TargetAlreadyExists) Or _
                            (CurrentSelection.MailboxMergeState = MailboxState.TargetMailboxPickedBySystem) Then
                                CurrentGroup = Me.lstvMailStoreAssigments.Groups.Add(CurrentSelection.TargetRecipient.TargetReprovisionServerName)
                            Else
                                CurrentGroup = Me.lstvMailStoreAssigments.Groups.Add(CurrentSelection.TargetRecipient.TargetServerName)
                            End If
                        Case "Target Mail Store"
                            If (CurrentSelection.MailboxMergeState = MailboxState.TargetAlreadyExists) Or _
                            (CurrentSelection.MailboxMergeState = MailboxState.TargetMailboxPickedBySystem) Then
                                CurrentGroup = Me.lstvMailStoreAssigments.Groups.Add(CurrentSelection.TargetRecipient.TargetReprovisionMailStore)
                            Else
                                CurrentGroup = Me.lstvMailStoreAssigments.Groups.Add(CurrentSelection.TargetRecipient.TargetMailStore)
                            End If
                        Case "Target Mail Store DN"
                            If (CurrentSelection.MailboxMergeState = MailboxState.TargetAlreadyExists) Or _
                            (CurrentSelection.MailboxMergeState = MailboxState.TargetMailboxPickedBySystem) Then
                                CurrentGroup = Me.lstvMailStoreAssigments.Groups.Add(CurrentSelection.TargetRecipient.TargetReprovisionMailStoreDN)
                            Else
                                CurrentGroup = Me.lstvMailStoreAssigments.Groups.Add(CurrentSelection.TargetRecipient.TargetMailStoreDN)
                            End If
                        Case "Source Server"
                            CurrentGroup = Me.lstvMailStoreAssigments.Groups.Add(CurrentSelection.SourceRecipient.SourceServerName)
                        Case "Department"
                            CurrentGroup = Me.lstvMailStoreAssigments.Groups.Add(CurrentSelection.SourceRecipient.Department)
                        Case "Manager"
                            CurrentGroup = Me.lstvMailStoreAssigments.Groups.Add(LI.Tag.SourceRecipient.ManagerDisplayName)
                        Case "Office"
                            CurrentGroup = Me.lstvMailStoreAssigments.Groups.Add(CurrentSelection.SourceRecipient.Office)
                        Case "Source DN"
                            CurrentGroup = Me.lstvMailStoreAssigments.Groups.Add(CurrentSelection.SourceRecipient.DN)
                        Case "Target Storage Group"
                            If (CurrentSelection.MailboxMergeState = MailboxState.TargetAlreadyExists) Or _
                            (CurrentSelection.MailboxMergeState = MailboxState.TargetMailboxPickedBySystem) Then
                                CurrentGroup = Me.lstvMailStoreAssigments.Groups.Add(CurrentSelection.TargetRecipient.TargetReprovisionStorageGroup)
                            Else
                                CurrentGroup = Me.lstvMailStoreAssigments.Groups.Add(CurrentSelection.TargetRecipient.TargetStorageGroup)
                            End If
                        Case "State"
                            state = System.Enum.GetName(GetType(MailboxState), CurrentSelection.MailboxMergeState)
                            CurrentGroup = Me.lstvMailStoreAssigments.Groups.Add(state)
                    End Select
                End If
                ' If the combo text matches no Case, no group is ever added and Count stays 0, so
                ' rows are left ungrouped. Once groups exist, a row whose criterion matched
                ' nothing keeps the group left over from the previous row.
                If myGroups.Count <> 0 Then
                    LI.Group = CurrentGroup
                End If
                ' Resetting found per row stops one row's match from suppressing group creation
                ' for the next row.
                found = False
            Next
            ' Renaming waits until every row is placed so that empty values keep matching the ""
            ' key during the loop. Because lookups merge empty values, at most one group has an
            ' empty key, hence Exit For. For example, blank departments become the group "No value
            ' for Department".
            For i = 0 To myGroups.Count - 1
                If myGroups.Item(i).Key = String.Empty Then
                    myGroups.Item(i).Key = "No value for " & selectedItem
                    Exit For
                End If
            Next
            Me.lstvMailStoreAssigments.EndUpdate()
        Catch exArgOutRange As System.ArgumentOutOfRangeException
            ' An ArgumentOutOfRangeException is swallowed once the update is ended, leaving
            ' whatever grouping was built so far.
            Me.lstvMailStoreAssigments.EndUpdate()
        Catch ex As Exception
            ' Any other failure, such as a NullReferenceException from ToLower on a property that
            ' is Nothing, ends the update and is passed on to the caller.
            Me.lstvMailStoreAssigments.EndUpdate()
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Groups the unmatched recipient rows by the text chosen in cboUnmatched. Only rows whose
    ''' MigrationSelection is not Matched are placed in groups. The rows themselves are never
    ''' reloaded here.
    ''' </summary>
    Private Sub GroupingUnmatchedScreen()
        Dim i, lastIndex As Integer
        Dim selectedItem, managerDN As String
        Dim myGroups As Infragistics.Win.UltraWinListView.UltraListViewGroupsCollection
        ' Clearing first means every key found during the scan was created in this call. The Has
        ' delegates comparison below depends on that.
        lstvUnmatchedRecipients.Groups.Clear()

        selectedItem = String.Empty
        ' There is no SelectedIndex check here. Empty combo text matches no Case below, so no
        ' groups are made and the rows stay ungrouped.
        If cboUnmatched.Text <> "" Then
            selectedItem = cboUnmatched.Text
        End If

        Try
            ' This exit comes before BeginUpdate, so leaving here never leaves an update pending.
            If migrationPack.MigrationSelections.Count = 0 Then
                Exit Sub
            End If

            managerDN = String.Empty
            myGroups = Me.lstvUnmatchedRecipients.Groups
            Dim CurrentSelection As New MigrationSelection
            Dim CurrentGroup As New UltraListViewGroup
            Dim found As Boolean = False
            lstvUnmatchedRecipients.BeginUpdate()
            For Each LI As Infragistics.Win.UltraWinListView.UltraListViewItem In lstvUnmatchedRecipients.Items
                CurrentSelection = LI.Tag
                ' The manager key prefers the display name and falls back to the Manager value
                ' when the display name is empty. A recipient with both empty falls into the
                ' empty-key group.
                If CurrentSelection.SourceRecipient.ManagerDisplayName <> String.Empty Then
                    managerDN = CurrentSelection.SourceRecipient.ManagerDisplayName
                Else
                    managerDN = CurrentSelection.SourceRecipient.Manager
                End If

                ' Matched rows get no group assignment in this pass, but they still reset found
                ' below.
                If Not CurrentSelection.Matched Then
                    myGroups = Me.lstvUnmatchedRecipients.Groups
                    lastIndex = myGroups.Count - 1
                    ' Unlike the assignment view, keys here are compared case-sensitively. "Sales"
                    ' and "sales" therefore form two separate groups.
                    For i = 0 To lastIndex
                        Select Case selectedItem
                            Case "Department"
                                If myGroups.Item(i).Key = CurrentSelection.SourceRecipient.Department Then
                                    found = True
                                    CurrentGroup = myGroups.Item(i)
                                End If
                            Case "First Name"
                                If myGroups.Item(i).Key = CurrentSelection.SourceRecipient.FirstName Then
                                    found = True
                                    CurrentGroup = myGroups.Item(i)
                                End If
                            Case "Last Name"
                                If myGroups.Item(i).Key = CurrentSelection.SourceRecipient.LastName Then
                                    found = True
                                    CurrentGroup = myGroups.Item(i)
                                End If
                            Case "Display Name"
                                If myGroups.Item(i).Key = CurrentSelection.SourceRecipient.DisplayName Then
                                    found = True
                                    CurrentGroup = myGroups.Item(i)
                                End If
                            Case "Manager"
                                If myGroups.Item(i).Key = managerDN Then
                                    found = True
                                    CurrentGroup = myGroups.Item(i)
                                End If
                            Case "Office"
                                If myGroups.Item(i).Key = CurrentSelection.SourceRecipient.Office Then
                                    found = True
                                    CurrentGroup = myGroups.Item(i)
                                End If
                            Case "Home Server"
                                If myGroups.Item(i).Key = CurrentSelection.SourceRecipient.SourceServerName Then
                                    found = True
                                    CurrentGroup = myGroups.Item(i)
                                End If
                            Case "Has delegates"
                                ' Converting the key back to Boolean works because every group in
                                ' this pass was created by CStr(HasDelegates), giving "True" or
                                ' "False". The empty-key rename happens only after the loop.
                                If CType(myGroups.Item(i).Key, Boolean) = CurrentSelection.SourceRecipient.HasDelegates Then
                                    found = True
                                    CurrentGroup = myGroups.Item(i)
                                End If
                        End Select
                    Next i
                    ' New groups keep the raw source value as their key. The With block reads
                    ' every field except the manager from SourceRecipient.
                    If found = False Then
                        ' Just create  a new group
                        With CurrentSelection.SourceRecipient
                            Select Case selectedItem
                                Case "Department"
                                    CurrentGroup = Me.lstvUnmatchedRecipients.Groups.Add(.Department)
                                Case "First Name"
                                    CurrentGroup = Me.lstvUnmatchedRecipients.Groups.Add(.FirstName)
                                Case "Last Name"
                                    CurrentGroup = Me.lstvUnmatchedRecipients.Groups.Add(.LastName)
                                Case "Display Name"
                                    CurrentGroup = Me.lstvUnmatchedRecipients.Groups.Add(.DisplayName)
                                Case "Manager"
                                    CurrentGroup = Me.lstvUnmatchedRecipients.Groups.Add(managerDN)
                                Case "Office"
                                    CurrentGroup = Me.lstvUnmatchedRecipients.Groups.Add(.Office)
                                Case "Home Server"
                                    CurrentGroup = Me.lstvUnmatchedRecipients.Groups.Add(.SourceServerName)
                                Case "Has delegates"
                                    CurrentGroup = Me.lstvUnmatchedRecipients.Groups.Add(CStr(.HasDelegates))
                            End Select
                        End With
                    End If
                    ' The same Count guard as the other view: if no group was ever created, rows
                    ' are not assigned to one.
                    If myGroups.Count <> 0 Then
                        LI.Group = CurrentGroup
                    End If
                End If
                found = False
            Next
            ' Renaming happens after the loop, so at most one empty-key group exists. A blank
            ' office, for example, becomes "No value for Office".
            For i = 0 To myGroups.Count - 1
                If myGroups.Item(i).Key = String.Empty Then
                    myGroups.Item(i).Key = "No value for " & selectedItem
                    Exit For
                End If
            Next
            Me.lstvUnmatchedRecipients.EndUpdate()
        Catch exArgOutRange As System.ArgumentOutOfRangeException
            ' ArgumentOutOfRangeException is swallowed after ending the update, keeping any
            ' partial grouping.
            Me.lstvUnmatchedRecipients.EndUpdate()
        Catch ex As Exception
            ' Other exceptions end the update so the view is not left suspended, then go to the
            ' caller.
            Me.lstvUnmatchedRecipients.EndUpdate()
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the file exists and LanguageSettings.VerifyTranslationFile accepts
    ''' it. A missing file returns False without calling the verifier.
    ''' </summary>
    Private Function VerifyLanguageMapSettings(ByVal selectedFile As String) As Boolean

        Dim languageSettings As New LanguageSettings

        If System.IO.File.Exists(selectedFile) = False Then
            Return False
        Else
            If languageSettings.VerifyTranslationFile(selectedFile) = False Then
                Return False
            Else
                Return True
            End If
        End If

    End Function

    ''' <summary>
    ''' Returns the folder of the running assembly with its trailing backslash, found by cutting the
    ''' location after its last backslash.
    ''' </summary>
    Private Function getTORRADORAppPath() As String
        ' For "X:\Dir\UI.dll" the last backslash is at index 6, so lastPath is 7 and the result is
        ' "X:\Dir\". With no backslash, LastIndexOf gives -1, lastPath is 0, and the result is an
        ' empty string.
        Dim lastPath As Integer = System.Reflection.Assembly.GetExecutingAssembly.Location.LastIndexOf("\") + 1
        Return System.Reflection.Assembly.GetExecutingAssembly.Location.Substring(0, lastPath)

    End Function
#End Region

End Class
