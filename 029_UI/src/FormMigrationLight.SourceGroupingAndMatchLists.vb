' Groups the source recipient list by a chosen attribute and refills the matched and unmatched
' target lists from the migration selections. GroupSourceRecipientScreen rebuilds the source
' list's groups from nothing on each call and keys each group on the chosen column's value, so
' items with equal values share one group. DoPopulateTargetUnmatchedLV and
' DoPopulateTargetMatchingLV each clear their list and reload it with items from
' migrationPack.MigrationSelections. The matched loader also colors items red where the two
' display names differ and reports how many there are. Each list is changed between BeginUpdate
' and EndUpdate so it redraws once.
Imports DevExpress.XtraReports.UI
Imports Migration.Common
Imports System.Management.Automation
Imports System.Threading.Thread
Imports TaskDialogInterop
Imports System.Management.Automation.Runspaces
Imports Migration.Common.Log
Imports Migration.Common.Maps
Imports Migration.ADObjects
Imports PowershellScriptExcecutor
Imports Migration.Common.Base
Imports Microsoft.Office.Interop
Imports Ellerix.Mapi
Imports UI.MigrationBatch
Imports System.ServiceProcess
Imports System.DirectoryServices
Imports System.DirectoryServices.DirectoryEntry
Imports System.Text.RegularExpressions
Imports System.DirectoryServices.AccountManagement
Imports Modioti
Imports ComponentFactory.Krypton.Toolkit

Partial Public Class FormMigrationLight
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' For each item it searches the existing groups one by one for a key equal to the item's value
    ''' in the chosen column, and adds a new group only when none matches. The cost grows with items
    ''' times groups.
    ''' </summary>
    Private Sub GroupSourceRecipientScreen()

        'clear our groups collection
        '------------------------------------------
        lstvSourceSelectionsLV.Groups.Clear()


        ' Must equal one of the eight labels tested below exactly, including case and spacing. Any
        ' other text never adds a group, so the items stay ungrouped.
        Dim SelectedGroup As String = String.Empty

        'filter str 
        '-----------------------------
        Dim filterStr() As Char = "=,".ToCharArray

        ' The groups were already cleared above, so index 0 or no selection (-1) leaves the list
        ' shown without groups.
        If cboGroupRecipSelectionsBy.SelectedIndex < 1 Then
            Exit Sub
        End If

        'We want to group our source list so they consistent with the targetUnmatched pane
        '------------------------------------------------------------------------------------

        ' Update "SelectedGroup" variable to the appropriate group
        '---------------------------------------------------------
        If cboGroupRecipSelectionsBy.Text <> "" Then
            SelectedGroup = cboGroupRecipSelectionsBy.Text
        End If

        Try

            Dim dictUniqueVal As New Infragistics.Win.UltraWinListView.UltraListViewGroup

            ' Refers to the live Groups collection, so groups added while looping are seen by
            ' later items and by the empty-key pass at the end.
            Dim lstVGroupColln As Infragistics.Win.UltraWinListView.UltraListViewGroupsCollection = lstvSourceSelectionsLV.Groups
            Dim lstVGroupObj As New Infragistics.Win.UltraWinListView.UltraListViewGroup

            ' Reset after every item, so each item starts its search as not yet found.
            Dim GroupFound As Boolean = False

            ' Loop through each item and add a new group if it is new the ListView
            '---------------------------------------------------------------------
            lstvSourceSelectionsLV.BeginUpdate()

            ' Example for Department with items "Sales", "", "Sales": the first creates group
            ' "Sales", the second creates group "", the third reuses "Sales". Afterwards the ""
            ' group is renamed "No value for Department".
            For Each objSelectedListItem As Infragistics.Win.UltraWinListView.UltraListViewItem In lstvSourceSelectionsLV.Items
                lstVGroupColln = lstvSourceSelectionsLV.Groups

                For GrpIndexCtr As Integer = 0 To lstVGroupColln.Count - 1

                    ' The search does not stop at a match, so the last group with an equal key
                    ' wins. Since a group is only added when none matches, keys stay unique and
                    ' this gives the same result.
                    If SelectedGroup = "Department" Then
                        If lstVGroupColln(GrpIndexCtr).Key = objSelectedListItem.SubItems("Department").Value Then
                            GroupFound = True
                            lstVGroupObj = lstVGroupColln(GrpIndexCtr)
                        End If

                    ElseIf SelectedGroup = "First Name" Then
                        If lstVGroupColln(GrpIndexCtr).Key = objSelectedListItem.SubItems("FirstName").Value Then
                            GroupFound = True
                            lstVGroupObj = lstVGroupColln(GrpIndexCtr)
                        End If

                    ElseIf SelectedGroup = "Last Name" Then
                        If lstVGroupColln(GrpIndexCtr).Key = objSelectedListItem.SubItems("LastName").Value Then
                            GroupFound = True
                            lstVGroupObj = lstVGroupColln(GrpIndexCtr)
                        End If


                    ElseIf SelectedGroup = "Display Name" Then
                        If lstVGroupColln(GrpIndexCtr).Key = objSelectedListItem.Text Then
                            GroupFound = True
                            lstVGroupObj = lstVGroupColln(GrpIndexCtr)
                        End If

                    ElseIf SelectedGroup = "Manager" Then
                        If lstVGroupColln(GrpIndexCtr).Key = objSelectedListItem.SubItems("Manager").Value Then
                            GroupFound = True
                            lstVGroupObj = lstVGroupColln(GrpIndexCtr)
                        End If

                    ElseIf SelectedGroup = "Office" Then
                        If lstVGroupColln(GrpIndexCtr).Key = objSelectedListItem.SubItems("Office").Value Then
                            GroupFound = True
                            lstVGroupObj = lstVGroupColln(GrpIndexCtr)
                        End If


                    ElseIf SelectedGroup = "Home Server" Then
                        If lstVGroupColln(GrpIndexCtr).Key = objSelectedListItem.SubItems("HomeServer").Value Then
                            GroupFound = True
                            lstVGroupObj = lstVGroupColln(GrpIndexCtr)
                        End If


                    ElseIf SelectedGroup = "Has delegates" Then
                        If lstVGroupColln(GrpIndexCtr).Key = objSelectedListItem.SubItems("HasDelegates").Value Then
                            GroupFound = True
                            lstVGroupObj = lstVGroupColln(GrpIndexCtr)

                        End If

                    End If

                Next

                ' If the group has not been found, create it and add to the ListView
                '-------------------------------------------------------------------
                If GroupFound = False Then
                    ' The column chosen here must match the one used in the search above, or every
                    ' item would add a new group with a duplicate key.
                    If SelectedGroup = "Department" Then

                        lstVGroupObj = lstvSourceSelectionsLV.Groups.Add(
                            objSelectedListItem.SubItems("Department").Value)

                    ElseIf SelectedGroup = "First Name" Then

                        lstVGroupObj = lstvSourceSelectionsLV.Groups.Add(
                            objSelectedListItem.SubItems("FirstName").Value)

                    ElseIf SelectedGroup = "Last Name" Then

                        lstVGroupObj = lstvSourceSelectionsLV.Groups.Add(
                            objSelectedListItem.SubItems("LastName").Value)


                    ElseIf SelectedGroup = "Display Name" Then
                        ' There are no subitems in the case of a source ListView for "Display Name".
                        ' The Text is the "Display Name" when describing a group.
                        '-----------------------------------------------------------
                        lstVGroupObj = lstvSourceSelectionsLV.Groups.Add(objSelectedListItem.Text)

                    ElseIf SelectedGroup = "Manager" Then

                        lstVGroupObj = lstvSourceSelectionsLV.Groups.Add(
                            objSelectedListItem.SubItems("Manager").Value)

                    ElseIf SelectedGroup = "Office" Then

                        lstVGroupObj = lstvSourceSelectionsLV.Groups.Add(
                            objSelectedListItem.SubItems("Office").Value)

                    ElseIf SelectedGroup = "Home Server" Then

                        lstVGroupObj = lstvSourceSelectionsLV.Groups.Add(
                            objSelectedListItem.SubItems("HomeServer").Value)

                    ElseIf SelectedGroup = "Has delegates" Then

                        lstVGroupObj = lstvSourceSelectionsLV.Groups.Add(
                            objSelectedListItem.SubItems("HasDelegates").Value)

                    End If

                End If

                ' Add item to the the group
                '--------------------------
                If lstvSourceSelectionsLV.Groups.Count <> 0 Then
                    ' lstVGroupObj now holds the found or newly added group for this item. The
                    ' Count guard leaves the item ungrouped when no group exists at all.
                    objSelectedListItem.Group = lstVGroupObj
                End If

                GroupFound = False

            Next

            'Ensure there is no empty or null key in the collection
            '--------------------------------------------------------
            For GrpIndexCtr As Integer = 0 To lstvSourceSelectionsLV.Groups.Count - 1
                ' At most one empty key can exist because the search reuses it for later items, so
                ' stopping after the first rename is enough.
                If lstVGroupColln(GrpIndexCtr).Key = String.Empty Then
                    lstVGroupColln(GrpIndexCtr).Key = "No value for " + SelectedGroup
                    Exit For
                End If
            Next


            lstvSourceSelectionsLV.EndUpdate()

        Catch aE As ArgumentOutOfRangeException
            ' EndUpdate must still run or the list would stay frozen. Grouping done before the
            ' exception is kept and the error goes no further.
            lstvSourceSelectionsLV.EndUpdate()

        Catch ex As Exception
            ' Other errors also end the update before being passed on to the caller.
            lstvSourceSelectionsLV.EndUpdate()
            Throw ex

        End Try

    End Sub

    ''' <summary>
    ''' Replaces the whole unmatched list with the array built by the migration selections. Nothing
    ''' from the list's old contents is kept.
    ''' </summary>
    Public Sub DoPopulateTargetUnmatchedLV()

        lstvUnmatchedRecipients.BeginUpdate()
        lstvUnmatchedRecipients.Items.Clear()
        Dim lvItemsUnMatched() As Infragistics.Win.UltraWinListView.UltraListViewItem = migrationPack.MigrationSelections.GetListViewItems_UnMathcedView
        lstvUnmatchedRecipients.Items.AddRange(lvItemsUnMatched)
        lstvUnmatchedRecipients.EndUpdate()

    End Sub

    ''' <summary>
    ''' MatchRemoved only stops the prompt. The coloring and counting still run, so a caller can
    ''' refresh after an unmatch without showing the message again.
    ''' </summary>
    Public Sub DoPopulateTargetMatchingLV(Optional ByVal MatchRemoved As Boolean = False)
        Dim LI As Infragistics.Win.UltraWinListView.UltraListViewItem
        Dim intMismatchCount As Integer


        intMismatchCount = 0

        lstvMatchedRecipientsLV.BeginUpdate()
        lstvMatchedRecipientsLV.Items.Clear()
        Dim lvItemsMatched() As Infragistics.Win.UltraWinListView.UltraListViewItem = migrationPack.MigrationSelections.GetListViewItems_MatchedView
        lstvMatchedRecipientsLV.Items.AddRange(lvItemsMatched)

        ' In dry-run mode no item is colored and no prompt is shown.
        If Not migrationPack.IsDryRunMode Then
            For Each LI In lstvMatchedRecipientsLV.Items
                ' Compares the item text with the subitem at index 2. Any difference counts: "Jo
                ' Smith" against "Jo  Smith" turns the row red and adds 1 to the count.
                If LI.Text <> LI.SubItems.Item(2).Value Then
                    LI.Appearance.ForeColor = System.Drawing.Color.Red
                    intMismatchCount += 1
                End If
            Next
        End If

        lstvMatchedRecipientsLV.EndUpdate()

        If Not migrationPack.IsDryRunMode Then
            If Not MatchRemoved Then
                If intMismatchCount <> 0 Then
                    ' An XML literal is used to build text over several lines. .Value gives the
                    ' element's text with its line breaks, and the count is placed into it.
                    Dim strPmpts As String = <msgTxt>
There are <%= intMismatchCount %> matched items that
do not have an exact match on their Display Name.

Please review the matched items on the Matched recipients tab to ensure that
any items in red are appropriate matches prior to moving next.

If any matches are incorrect, 'unmatch' them
and force the match using the
'Browse for Match' button."</msgTxt>.Value
                    ' Shown with the form as owner and only when at least one row is red. It only
                    ' informs the user and changes no match.
                    KryptonMessageBox.Show(Me, strPmpts, "Mismatched Display Names Exist", MessageBoxButtons.OK, MessageBoxIcon.Information)

                End If
            End If
        End If

    End Sub


End Class
