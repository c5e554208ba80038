' Groups the matched-recipients list view by whichever column caption is chosen in cboMatching,
' optionally repopulating the list first through DoPopulateTargetMatchingLV. Each item's value in
' that column becomes a group key. A group with that key is reused if it exists; otherwise a new
' one is added, so each distinct value ends up with exactly one group. Groups are cleared on every
' call, so choosing the first combo entry leaves the list ungrouped. Items with an empty value
' share one group, which is relabelled "No value for" plus the caption once every item has been
' placed.
Imports System.Xml.XPath
Imports System.DirectoryServices
Imports Migration.Common
Imports Migration.Common.Log
Imports IWshRuntimeLibrary
Imports System.Windows.Forms
Imports System.ComponentModel
Imports ADTools
Imports System.DirectoryServices.Protocols
Imports Migration.Base
Imports ADEngine


Partial Public Class FormMigration
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' RebuildView decides whether the list is refilled before grouping, and MatchRemoved is only
    ''' passed on to DoPopulateTargetMatchingLV.
    ''' </summary>
    Private Sub GroupTargetMatchingSelection(ByVal RebuildView As Boolean, ByVal MatchRemoved As Boolean)

        ' Clearing happens before any exit check, so every early exit below leaves the view with
        ' no groups at all.
        lstvMatchedRecipientsLV.Groups.Clear()
        Dim groupByColumn As String = String.Empty

        If RebuildView Then
            DoPopulateTargetMatchingLV(MatchRemoved)
        End If

        ' Index 0 means no grouping, and -1 means nothing is selected. Both stop here, after the
        ' old groups have already been removed.
        If cboMatching.SelectedIndex < 1 Then
            Exit Sub
        Else
            If cboMatching.Text <> "" Then
                groupByColumn = cboMatching.Text
            End If
        End If

        Try
            ' This exit comes before BeginUpdate, so there is no update to close.
            If migrationPack.MigrationSelections.Count = 0 Then
                Exit Sub
            End If
            Dim objUltraListViewGroup As New Infragistics.Win.UltraWinListView.UltraListViewGroup

            Dim objUltraListViewGroupCollection As Infragistics.Win.UltraWinListView.UltraListViewGroupsCollection = lstvMatchedRecipientsLV.Groups
            Dim objUltraListViewGroupMatch As New Infragistics.Win.UltraWinListView.UltraListViewGroup
            ' The flag is set only by the scan below and reset after each item, so each item is
            ' judged on its own.
            Dim blnGroupMatch As Boolean = False
            lstvMatchedRecipientsLV.BeginUpdate()

            For Each objUltraListViewItem As Infragistics.Win.UltraWinListView.UltraListViewItem In lstvMatchedRecipientsLV.Items
                objUltraListViewGroupCollection = lstvMatchedRecipientsLV.Groups

                ' Every group is scanned. Because a key is added only when no group matched it, at
                ' most one group exists per key, and the last match found is the one used.
                For objCount As Integer = 0 To objUltraListViewGroupCollection.Count - 1
                    ' Each caption maps to a fixed sub-item key. "Display Name" is the exception
                    ' and uses the item's own Text.
                    If groupByColumn = "Display Name" Then
                        If objUltraListViewGroupCollection(objCount).Key = objUltraListViewItem.Text Then

                            blnGroupMatch = True
                            objUltraListViewGroupMatch = objUltraListViewGroupCollection(objCount)
                        End If

                    ElseIf groupByColumn = "Source Server" Then
                        If objUltraListViewGroupCollection(objCount).Key = objUltraListViewItem.SubItems("SourceServer").Value Then

                            blnGroupMatch = True
                            objUltraListViewGroupMatch = objUltraListViewGroupCollection(objCount)
                        End If

                    ElseIf groupByColumn = "Target Display Name" Then
                        If objUltraListViewGroupCollection(objCount).Key = objUltraListViewItem.SubItems("TargetDisplayName").Value Then

                            blnGroupMatch = True
                            objUltraListViewGroupMatch = objUltraListViewGroupCollection(objCount)
                        End If


                    ElseIf groupByColumn = "Target SamAccount" Then
                        If objUltraListViewGroupCollection(objCount).Key = objUltraListViewItem.SubItems("TargetSamAccountName").Value Then

                            blnGroupMatch = True
                            objUltraListViewGroupMatch = objUltraListViewGroupCollection(objCount)
                        End If

                    ElseIf groupByColumn = "Is Target Mail Enabled" Then
                        If objUltraListViewGroupCollection(objCount).Key = objUltraListViewItem.SubItems("IsTargetMailEnabled").Value Then
                            blnGroupMatch = True
                            objUltraListViewGroupMatch = objUltraListViewGroupCollection(objCount)
                        End If


                    ElseIf groupByColumn = "Target DN" Then
                        If objUltraListViewGroupCollection(objCount).Key = objUltraListViewItem.SubItems("TargetDN").Value Then
                            blnGroupMatch = True
                            objUltraListViewGroupMatch = objUltraListViewGroupCollection(objCount)
                        End If
                    ElseIf groupByColumn = "Target Container" Then
                        If objUltraListViewGroupCollection(objCount).Key = objUltraListViewItem.SubItems("TargetContainer").Value Then
                            blnGroupMatch = True
                            objUltraListViewGroupMatch = objUltraListViewGroupCollection(objCount)
                        End If
                    ElseIf groupByColumn = "Target UPN" Then
                        If objUltraListViewGroupCollection(objCount).Key = objUltraListViewItem.SubItems("TargetUPN").Value Then
                            blnGroupMatch = True
                            objUltraListViewGroupMatch = objUltraListViewGroupCollection(objCount)
                        End If
                    End If

                Next

                ' For example, if the SourceServer values are A, B and A, the first item adds
                ' group A, the second adds group B, and the third matches A, leaving two groups.
                If blnGroupMatch = False Then
                    If groupByColumn = "Display Name" Then
                        objUltraListViewGroupMatch = lstvMatchedRecipientsLV.Groups.Add(objUltraListViewItem.Text)

                    ElseIf groupByColumn = "Source Server" Then
                        objUltraListViewGroupMatch = lstvMatchedRecipientsLV.Groups.Add(objUltraListViewItem.SubItems("SourceServer").Value)

                    ElseIf groupByColumn = "Target Display Name" Then
                        objUltraListViewGroupMatch = lstvMatchedRecipientsLV.Groups.Add(objUltraListViewItem.SubItems("TargetDisplayName").Value)

                    ElseIf groupByColumn = "Target SamAccount" Then
                        objUltraListViewGroupMatch = lstvMatchedRecipientsLV.Groups.Add(objUltraListViewItem.SubItems("TargetSamAccountName").Value)

                    ElseIf groupByColumn = "Is Target Mail Enabled" Then
                        objUltraListViewGroupMatch = lstvMatchedRecipientsLV.Groups.Add(objUltraListViewItem.SubItems("IsTargetMailEnabled").Value)

                    ElseIf groupByColumn = "Target DN" Then
                        objUltraListViewGroupMatch = lstvMatchedRecipientsLV.Groups.Add(objUltraListViewItem.SubItems("TargetDN").Value)
                    ElseIf groupByColumn = "Target Container" Then
                        objUltraListViewGroupMatch = lstvMatchedRecipientsLV.Groups.Add(objUltraListViewItem.SubItems("TargetContainer").Value)
                    ElseIf groupByColumn = "Target UPN" Then
                        objUltraListViewGroupMatch = lstvMatchedRecipientsLV.Groups.Add(objUltraListViewItem.SubItems("TargetUPN").Value)
                    End If
                End If

                ' If the caption matches none of the eight handled names, no group is ever added
                ' and the count stays zero, so items stay ungrouped rather than joining the
                ' unattached group created at the start.
                If objUltraListViewGroupCollection.Count <> 0 Then
                    objUltraListViewItem.Group = objUltraListViewGroupMatch
                End If
                blnGroupMatch = False

            Next

            lstvMatchedRecipientsLV.EndUpdate()

            ' Renaming waits until every item is placed. Renaming inside the loop would stop later
            ' empty-valued items from matching the "" key, and each would then add another empty
            ' group.
            For objGroupCount As Integer = 0 To objUltraListViewGroupCollection.Count - 1
                If objUltraListViewGroupCollection(objGroupCount).Key = String.Empty Then
                    objUltraListViewGroupCollection(objGroupCount).Key = "No value for " & groupByColumn
                    Exit For
                End If
            Next

        Catch ex As System.ArgumentOutOfRangeException
            ' An out-of-range error is swallowed after closing the update, keeping whatever
            ' grouping was built up to that point.
            lstvMatchedRecipientsLV.EndUpdate()
        Catch ex As Exception
            ' Any other exception is rethrown, but only after EndUpdate, so the view is not left
            ' in update mode.
            lstvMatchedRecipientsLV.EndUpdate()
            Throw ex
        End Try

    End Sub

End Class
