' Groups the rows of the matched-recipients list view by the column chosen in the matching combo
' box. The list can be repopulated first. Each item is then matched to an existing group whose key
' equals the item's value in that column, or to a new group created from that value. Afterwards, a
' group with an empty key gets a readable label. BeginUpdate and EndUpdate bracket the regrouping,
' and EndUpdate is also called when an exception is caught.
Imports Migration.Common.Base
Imports Migration.Common.Base.MAPI
Imports PowershellScriptExcecutor

Partial Public Class FormMigrationLight
    Inherits System.Windows.Forms.Form

''' <summary>
''' RebuildView repopulates the list through DoPopulateTargetMatchingLV, passing MatchRemoved along.
''' Without it, the items already shown are regrouped.
''' </summary>
Private Sub GroupTargetMatchingSelection(ByVal RebuildView As Boolean, ByVal MatchRemoved As Boolean)

        ' Empty the group collection.
        lstvMatchedRecipientsLV.Groups.Clear()

        Dim column As String = String.Empty

        If RebuildView Then DoPopulateTargetMatchingLV(MatchRemoved)

        ' Index 0 means no grouping. Only later entries carry a column caption.
        If Me.cboMatching.SelectedIndex >= 1 Then

            'column to group by
            If Me.cboMatching.Text = "" Then

                column = String.Empty

            Else

                column = Me.cboMatching.Text

            End If

            Try

                ' With no migration selections there is nothing to group, so the Try block is left
                ' and the groups stay empty.
                If CType(migrationPack.MigrationSelections, ArrayList).Count = 0 Then

                    Exit Try

                Else

                    Dim lvgLoop As New Infragistics.Win.UltraWinListView.UltraListViewGroup
                    Dim lvgc As Infragistics.Win.UltraWinListView.UltraListViewGroupsCollection = Me.lstvMatchedRecipientsLV.Groups
                    Dim lvg As New Infragistics.Win.UltraWinListView.UltraListViewGroup
                    ' The flag is reset to False at the end of every item, so each item's search
                    ' starts fresh.
                    Dim bAlreadyExists As Boolean = False

                    Me.lstvMatchedRecipientsLV.BeginUpdate()

                    Dim enumItems As Infragistics.Win.UltraWinListView.UltraListViewItemsCollection.UltraListViewItemEnumerator = Me.lstvMatchedRecipientsLV.Items.GetEnumerator
                    While enumItems.MoveNext
                        Dim lvi As Infragistics.Win.UltraWinListView.UltraListViewItem = enumItems.Current

                        ' Groups added for earlier items appear in this collection, so later items
                        ' with the same value join them instead of creating duplicates.
                        lvgc = Me.lstvMatchedRecipientsLV.Groups
                        For index As Integer = 0 To lvgc.Count - 1

                            ' Each caption maps to a fixed subitem key, for example "Target
                            ' SamAccount" to "TargetSamAccountName". A caption outside these eight
                            ' matches nothing.
                            If column = "Display Name" Then
                                If lvgc(index).Key = lvi.Text Then
                                    bAlreadyExists = True
                                    lvg = lvgc(index)
                                End If

                            ElseIf column = "Source Server" Then
                                If lvgc(index).Key = lvi.SubItems("SourceServer").Value Then
                                    bAlreadyExists = True
                                    lvg = lvgc(index)
                                End If

                            ElseIf column = "Target Display Name" Then
                                If lvgc(index).Key = lvi.SubItems("TargetDisplayName").Value Then
                                    bAlreadyExists = True
                                    lvg = lvgc(index)
                                End If

                            ElseIf column = "Target SamAccount" Then
                                If lvgc(index).Key = lvi.SubItems("TargetSamAccountName").Value Then
                                    bAlreadyExists = True
                                    lvg = lvgc(index)
                                End If

                            ElseIf column = "Is Target Mail Enabled" Then
                                If lvgc(index).Key = lvi.SubItems("IsTargetMailEnabled").Value Then
                                    bAlreadyExists = True
                                    lvg = lvgc(index)
                                End If

                            ElseIf column = "Target DN" Then
                                If lvgc(index).Key = lvi.SubItems("TargetDN").Value Then
                                    bAlreadyExists = True
                                    lvg = lvgc(index)
                                End If

                            ElseIf column = "Target Container" Then
                                If lvgc(index).Key = lvi.SubItems("TargetContainer").Value Then
                                    bAlreadyExists = True
                                    lvg = lvgc(index)
                                End If

                            ElseIf column = "Target UPN" Then
                                If lvgc(index).Key = lvi.SubItems("TargetUPN").Value Then
                                    bAlreadyExists = True
                                    lvg = lvgc(index)
                                End If

                            End If

                        Next

                        ' A new group is keyed by the item's own value, so a second item with that
                        ' value finds it in the scan above.
                        If bAlreadyExists = False Then

                            If column = "Display Name" Then
                                lvg = Me.lstvMatchedRecipientsLV.Groups.Add(lvi.Text)

                            ElseIf column = "Source Server" Then
                                lvg = Me.lstvMatchedRecipientsLV.Groups.Add(lvi.SubItems("SourceServer").Value)

                            ElseIf column = "Target Display Name" Then
                                lvg = Me.lstvMatchedRecipientsLV.Groups.Add(lvi.SubItems("TargetDisplayName").Value)

                            ElseIf column = "Target SamAccount" Then
                                lvg = Me.lstvMatchedRecipientsLV.Groups.Add(lvi.SubItems("TargetSamAccountName").Value)

                            ElseIf column = "Is Target Mail Enabled" Then
                                lvg = Me.lstvMatchedRecipientsLV.Groups.Add(lvi.SubItems("IsTargetMailEnabled").Value)

                            ElseIf column = "Target DN" Then
                                lvg = Me.lstvMatchedRecipientsLV.Groups.Add(lvi.SubItems("TargetDN").Value)

                            ElseIf column = "Target Container" Then
                                lvg = Me.lstvMatchedRecipientsLV.Groups.Add(lvi.SubItems("TargetContainer").Value)

                            ElseIf column = "Target UPN" Then
                                lvg = Me.lstvMatchedRecipientsLV.Groups.Add(lvi.SubItems("TargetUPN").Value)

                            End If

                        End If

                        ' The guard skips assignment while no group exists, for example when the
                        ' caption matched none of the branches. In that case lvg is still the
                        ' unattached group created above.
                        If lvgc.Count <> 0 Then lvi.Group = lvg

                        bAlreadyExists = False

                    End While

                    Me.lstvMatchedRecipientsLV.EndUpdate()

                    ' Items whose column value is empty share one group with an empty key. For
                    ' example, grouping by "Target UPN" relabels that group "No value for Target
                    ' UPN". Only the first empty key found is changed.
                    For index As Integer = 0 To lvgc.Count - 1
                        'check if the element was grouped, then groups value is empty. In this case it shoudl be added a text
                        If lvgc(index).Key = String.Empty Then lvgc(index).Key = "No value for " & column : Exit For
                    Next

                End If

            Catch ex As ArgumentOutOfRangeException

                ' An ArgumentOutOfRangeException is swallowed. Items handled before it keep their
                ' groups, and the rest stay ungrouped.
                Me.lstvMatchedRecipientsLV.EndUpdate()

            Catch ex As Exception

                ' For any other exception, the update is ended before rethrowing, so the control
                ' does not stay suspended.
                Me.lstvMatchedRecipientsLV.EndUpdate()
                Throw ex

            End Try

        End If

    End Sub

End Class
