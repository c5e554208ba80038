' Drives a wizard dialog that moves from a start panel, through a panel chosen by Exchange
' version, to an excluded-hosts panel. On that last panel the user picks hosts to exclude from one
' of two check-box trees: one for Exchange 2010, and one shared by 2013, 2016 and 2019.
' _currentPnl records which panel is in front, and the Next and Prev handlers branch on it
' together with _exVersion. Checking tree nodes fills _selected2010Items or _selected2013Items.
' The selector OK handlers validate those checks, turn new ones into Exclusion objects in
' _currentExclusions, drop exclusions whose host is no longer in the tree, and refresh lvExcluded.
' Opening a selector first copies check states from lvExcluded into the tree, and the rest of the
' page stays disabled until OK or Cancel closes it.
Imports System.DirectoryServices
Imports System.DirectoryServices.AccountManagement
Imports Infragistics.Win.UltraWinTree
Imports ComponentFactory.Krypton.Toolkit
Imports Ellerix.TORRADORCommon.Exceptions
Imports Microsoft.Win32
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports Ellerix.TORRADORCommon.DomainObjects

Partial Public Class frmCASSelector
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The wizard starts on pnlStart. Next from there goes to the version panel.
    ''' </summary>
    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _currentPnl = pnlStart

    End Sub

#Region " Button Events "

    ''' <summary>
    ''' Moves one step forward: from the start to the version panel chosen by _exVersion, then from
    ''' either version panel to the excluded-hosts panel, where Save replaces Next. Buttons are
    ''' reset to the mid-wizard state first, so each branch only changes what differs.
    ''' </summary>
    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        btnNext.Enabled = ButtonEnabled.true
        btnNext.Visible = True
        btnPrev.Enabled = ButtonEnabled.true
        btnSave.Visible = False
        ' If _exVersion is none of the four handled versions, no branch matches and the wizard
        ' stays on the start panel.
        If _currentPnl Is pnlStart Then
            If _exVersion = Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.Exchange2013 OrElse
                _exVersion = Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.Exchange2016 OrElse
                _exVersion = Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.Exchange2019 Then
                pnl2013.BringToFront()
                _currentPnl = pnl2013
            ElseIf _exVersion = Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.Exchange2010 Then
                pnl2010.BringToFront()
                _currentPnl = pnl2010
            End If
        ElseIf _currentPnl Is pnl2010 Then
            pnlExcludedHosts.BringToFront()
            _currentPnl = pnlExcludedHosts
            btnNext.Visible = False
            btnSave.Visible = True
        ElseIf _currentPnl Is pnl2013 Then
            pnlExcludedHosts.BringToFront()
            _currentPnl = pnlExcludedHosts
            btnNext.Visible = False
            btnSave.Visible = True
        End If
        ' Focus goes to the header so it does not stay on a button that may have just been hidden.
        hdrNav.Focus()
    End Sub
    ''' <summary>
    ''' Sets _canceled as well as the dialog result, and hides the form rather than closing it.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        _canceled = True
        Me.DialogResult = DialogResult.Cancel
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Reverses btnNext. The excluded-hosts panel goes back to the version panel for _exVersion,
    ''' and either version panel goes back to the start, where Prev is disabled because there is no
    ''' earlier step.
    ''' </summary>
    Private Sub btnPrev_Click(sender As Object, e As EventArgs) Handles btnPrev.Click
        btnNext.Enabled = ButtonEnabled.True
        btnPrev.Enabled = ButtonEnabled.True
        btnNext.Visible = True
        btnSave.Visible = False
        If _currentPnl Is pnlExcludedHosts Then
            If _exVersion = Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.Exchange2010 Then
                pnl2010.BringToFront()
                _currentPnl = pnl2010
            ElseIf _exVersion = Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.Exchange2013 OrElse
                _exVersion = Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.Exchange2016 OrElse
                _exVersion = Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.Exchange2019 Then
                pnl2013.BringToFront()
                _currentPnl = pnl2013
            End If
        ElseIf _currentPnl Is pnl2013 OrElse _currentPnl Is pnl2010 Then
            pnlStart.BringToFront()
            _currentPnl = pnlStart
            btnPrev.Enabled = ButtonEnabled.False
        End If
        hdrNav.Focus()
    End Sub

    ''' <summary>
    ''' Setting DialogResult on a form shown with ShowDialog ends the modal loop; nothing is saved
    ''' in this handler.
    ''' </summary>
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    ''' <summary>
    ''' Walks the tree depth first and returns every SelectableNode in visiting order, each parent
    ''' before its children. Children are searched even under nodes that are not SelectableNode, so
    ''' plain grouping nodes do not hide their descendants. With OnlySelectableEnabled set, nodes
    ''' whose Selectable flag is False are left out, but their children are still visited. Example:
    ''' a plain root R with children A (Selectable) and B (not) gives [A, B] normally and [A] with
    ''' the flag.
    ''' </summary>
    Private Function GetAllSelectableNodes(nodes As TreeNodesCollection, Optional OnlySelectableEnabled As Boolean = False) As List(Of SelectableNode)
        Dim ret As New List(Of SelectableNode)
        Dim nEnum As NodeEnumerator = nodes.GetEnumerator
        While nEnum.MoveNext
            Dim node As UltraTreeNode = nEnum.Current
            If TypeOf node Is SelectableNode Then
                If OnlySelectableEnabled AndAlso CType(node, SelectableNode).Selectable Then
                    ret.Add(node)
                ElseIf Not OnlySelectableEnabled Then
                    ret.Add(node)
                End If
            End If
            If node.HasNodes Then
                ret.AddRange(GetAllSelectableNodes(node.Nodes, OnlySelectableEnabled))
            End If
        End While
        Return ret
    End Function

    ''' <summary>
    ''' Before showing the selector, sets each node's check box to match lvExcluded: checked exactly
    ''' when some listed Exclusion has a Host equal to the node name, ignoring case. The tree
    ''' therefore reflects the current list each time it opens, including removals made with
    ''' btnRemoveSelected.
    ''' </summary>
    Private Sub btnChooseHost_Click(sender As Object, e As EventArgs) Handles btnChooseHost.Click
        If _exVersion = Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.Exchange2010 Then
            For Each node In GetAllSelectableNodes(tv2010.Nodes)
                If lvExcluded.Items.Cast(Of ListViewItem).Any(Function(x) DirectCast(x.Tag, Exclusion).Host.Equals(node.Name, StringComparison.OrdinalIgnoreCase)) Then
                    node.CheckedState = CheckState.Checked
                Else
                    node.CheckedState = CheckState.Unchecked
                End If
            Next
            grp2010Selector.Visible = True
            grp2010Selector.BringToFront()
        ElseIf _exVersion = Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.Exchange2013 OrElse
                _exVersion = Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.Exchange2016 OrElse
                _exVersion = Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.Exchange2019 Then

            For Each node In GetAllSelectableNodes(tv2013.Nodes)
                If lvExcluded.Items.Cast(Of ListViewItem).Any(Function(x) DirectCast(x.Tag, Exclusion).Host.Equals(node.Name, StringComparison.OrdinalIgnoreCase)) Then
                    node.CheckedState = CheckState.Checked
                Else
                    node.CheckedState = CheckState.Unchecked
                End If
            Next
            grp2013Selector.Visible = True
            grp2013Selector.BringToFront()
        End If
        ' The rest of the excluded-hosts page is disabled while a selector is open; both the
        ' Cancel and OK handlers re-enable it.
        pnlExcludeDesc.Enabled = False
        grpExcludedHosts.Enabled = False
    End Sub

    ''' <summary>
    ''' Closes without touching _currentExclusions or lvExcluded; leftover check marks are reset
    ''' from lvExcluded the next time btnChooseHost is clicked.
    ''' </summary>
    Private Sub btn2010SelectorCancel_Click(sender As Object, e As EventArgs) Handles btn2010SelectorCancel.Click
        grp2010Selector.Hide()
        hdrNav.Focus()
        pnlExcludeDesc.Enabled = True
        grpExcludedHosts.Enabled = True
    End Sub

    Private Sub btn2013SelectorCancel_Click(sender As Object, e As EventArgs) Handles btn2013SelectorCancel.Click
        grp2013Selector.Hide()
        hdrNav.Focus()
        pnlExcludeDesc.Enabled = True
        grpExcludedHosts.Enabled = True
    End Sub
    ''' <summary>
    ''' These lookups compare keys ignoring case, matching the OrdinalIgnoreCase host comparisons
    ''' used elsewhere in this class. casEntries values and sharedNames keys are passed to
    ''' SyncListView whenever a selector is confirmed.
    ''' </summary>
    Private ReadOnly Sites As New Dictionary(Of String, DirectoryEntry)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly casEntries As New Dictionary(Of String, DirectoryEntry)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly sharedNames As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
    Private _currentExclusions As New Exclusions

    Private ReadOnly _excludedItems As New Dictionary(Of String, SelectableNode)(StringComparer.OrdinalIgnoreCase)
    ''' <summary>
    ''' Hold the nodes currently checked in tv2010 and tv2013; the AfterCheck handlers keep them in
    ''' step and the OK handlers read them.
    ''' </summary>
    Private ReadOnly _selected2010Items As New HashSet(Of SelectableNode)
    Private ReadOnly _selected2013Items As New HashSet(Of SelectableNode)


    ''' <summary>
    ''' Confirms the 2010 selector in three steps. It refuses if any site would have every
    ''' selectable server or array checked. It then adds an Exclusion for each checked node whose
    ''' name is not yet in _currentExclusions. Finally it drops exclusions whose host is no longer
    ''' in tv2010, then redraws lvExcluded.
    ''' </summary>
    Private Sub btn2010SelectorOK_Click(sender As Object, e As EventArgs) Handles btn2010SelectorOK.Click
        ' With nothing checked, the button is disabled and the selector stays open.
        If _selected2010Items.Count = 0 Then
            btn2010SelectorOK.Enabled = ButtonEnabled.false
            Return
        End If

        ' verify none of the sites have all servers/arrays excluded
        For Each group In GetAllSelectableNodes(tv2010.Nodes, True).GroupBy(Function(__) Replace(__.AdditionalStrings("site"), "cn=", "", , , CompareMethod.Text).ToLower)
            If group.All(Function(__) __.CheckedState = CheckState.Checked) Then
                KryptonMessageBox.Show(Me, $"All Servers/Arrays for the '{group.Key}' site have been excluded.  At least one server or CAS Array must be allowed.",
                              "Must allow at least one array/server in a site", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If
        Next

        ' add an exclusion for each selected item that is not excluded yet
        For Each exc In _selected2010Items
            Dim exclusion As New Exclusion(exc.Name, "", DateTime.Now, My.Computer.Name, "")
            ' An exclusion already present is kept, and the one built above is discarded.
            ' Unchecking a node does not remove its existing exclusion, because the removal loop
            ' below only drops hosts missing from the tree.
            If Not _currentExclusions.ContainsKey(exc.Name) Then
                If TypeOf exc Is SelectableNode Then
                    With exc
                        ' Each optional attribute is copied only when the node carries it; absent
                        ' keys leave the Exclusion's values as the constructor set them.
                        If .AdditionalStrings.ContainsKey("site") Then
                            exclusion.Site = .AdditionalStrings("site")
                        End If
                        exclusion.Host = .Name
                        If .AdditionalStrings.ContainsKey("version") Then
                            exclusion.ExchangeVersion = .AdditionalStrings("version")
                        End If
                        If .AdditionalStrings.ContainsKey("objectClass") Then
                            exclusion.objectClass = .AdditionalStrings("objectClass")
                        End If
                        If .AdditionalStrings.ContainsKey("distinguishedName") Then
                            exclusion.distinguishedName = .AdditionalStrings("distinguishedName")
                        End If
                    End With
                End If
                _currentExclusions.Add(exclusion)
            End If
        Next

        ' Removals are collected first and applied afterwards, so _currentExclusions is not
        ' changed while it is being enumerated.
        Dim ToRemove As New List(Of Exclusion)
        For Each itm In _currentExclusions
            ' All nodes are searched here, not only selectable ones, so an exclusion survives as
            ' long as any node with that name is in the tree.
            If Not (From sn As SelectableNode In GetAllSelectableNodes(tv2010.Nodes) Where sn.Name.Equals(itm.Host, StringComparison.OrdinalIgnoreCase)).Any Then
                ToRemove.Add(itm)
            End If
        Next
        For Each itm In ToRemove
            _currentExclusions.Remove(itm)
        Next

        ' lvExcluded is rebuilt only after both the additions and the removals are done.
        _currentExclusions.SyncListView(lvExcluded, casEntries.Values.ToArray, sharedNames.Keys.ToArray)


        pnlExcludeDesc.Enabled = True
        grpExcludedHosts.Enabled = True
        grp2010Selector.Hide()

    End Sub

    ''' <summary>
    ''' Confirms the 2013 selector the same way as the 2010 one, with two differences. Servers are
    ''' grouped by their parent node rather than by a site string. The all-excluded check also takes
    ''' the certificate host names into account.
    ''' </summary>
    Private Sub btn2013SelectorOK_Click(sender As Object, e As EventArgs) Handles btn2013SelectorOk.Click
        If _selected2013Items.Count = 0 Then
            btn2013SelectorOk.Enabled = ButtonEnabled.false
            Return
        End If

        Dim hasNonCertChilds As Boolean
        ' The certificate group is found through any node whose parent is captioned "Certificate
        ' Host Names"; that parent is the group. If there is none, hasNonCertChilds stays False
        ' and the site check below never blocks.
        Dim CertParentNode = GetAllSelectableNodes(tv2013.Nodes).FirstOrDefault(Function(__) __.Parent.Text = "Certificate Host Names")
        If CertParentNode IsNot Nothing Then
            ' Despite its name, hasNonCertChilds is True when every selectable certificate name is
            ' checked.
            hasNonCertChilds = GetAllSelectableNodes(CertParentNode.Parent.Nodes, True).All(Function(__) __.CheckedState = CheckState.Checked)
        End If

        ' verify none of the sites have all servers excluded while all certnames are excluded
        For Each group In GetAllSelectableNodes(tv2013.Nodes, True).GroupBy(Function(__) __.Parent)
            ' A site is refused only when all its selectable servers and all certificate names are
            ' checked. Example: site A with S1 and S2 both checked is accepted if one certificate
            ' name is unchecked, and refused if all of them are checked.
            If CertParentNode Is Nothing OrElse Not group.Key Is CertParentNode.Parent Then ' This doesnt apply to the cert host grouping
                If group.All(Function(__) __.CheckedState = CheckState.Checked) Then
                    If hasNonCertChilds Then
                        KryptonMessageBox.Show(Me, $"All Servers for the '{group.Key.Text}' site and all Certificate Names have been excluded.  At least one server or certificate name must be allowed.",
                                      "Must allow at least one server in a site or one certificate name", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return
                    End If
                End If
            End If
        Next

        ' add an exclusion for each selected item that is not excluded yet
        For Each exc In _selected2013Items
            Dim exclusion As New Exclusion(exc.Name, "", DateTime.Now, My.Computer.Name, "")
            If Not _currentExclusions.ContainsKey(exc.Name) Then
                If TypeOf exc Is SelectableNode Then
                    With exc
                        If .AdditionalStrings.ContainsKey("site") Then
                            exclusion.Site = .AdditionalStrings("site")
                        Else
                            ' Nodes without a site attribute are recorded against "<All Sites>".
                            exclusion.Site = "<All Sites>"
                        End If
                        exclusion.Host = .Name
                        If .AdditionalStrings.ContainsKey("version") Then
                            exclusion.ExchangeVersion = .AdditionalStrings("version")
                        End If
                        If .AdditionalStrings.ContainsKey("objectClass") Then
                            exclusion.objectClass = .AdditionalStrings("objectClass")
                        End If
                        If .AdditionalStrings.ContainsKey("distinguishedName") Then
                            exclusion.distinguishedName = .AdditionalStrings("distinguishedName")
                        End If
                    End With
                End If
                _currentExclusions.Add(exclusion)

            End If
        Next

        ' Same cleanup as the 2010 handler, checked against tv2013.
        Dim ToRemove As New List(Of Exclusion)
        For Each itm In _currentExclusions
            If Not (From sn As SelectableNode In GetAllSelectableNodes(tv2013.Nodes) Where sn.Name.Equals(itm.Host, StringComparison.OrdinalIgnoreCase)).Any Then
                ToRemove.Add(itm)
            End If
        Next
        For Each itm In ToRemove
            _currentExclusions.Remove(itm)
        Next

        _currentExclusions.SyncListView(lvExcluded, casEntries.Values.ToArray, sharedNames.Keys.ToArray)

        pnlExcludeDesc.Enabled = True
        grpExcludedHosts.Enabled = True
        grp2013Selector.Hide()

    End Sub

    ''' <summary>
    ''' Only the first selected item is removed; lvExcluded_SelectedIndexChanged enables this button
    ''' only when exactly one item is selected. The Exclusion is taken from the item's Tag, so the
    ''' list item and its collection entry are removed together.
    ''' </summary>
    Private Sub btnRemoveSelected_Click(sender As Object, e As EventArgs) Handles btnRemoveSelected.Click
        If lvExcluded.SelectedItems.Count = 0 Then
            btnRemoveSelected.Enabled = ButtonEnabled.false
            Return
        End If
        _currentExclusions.Remove(DirectCast(lvExcluded.SelectedItems(0).Tag, Exclusion))
        lvExcluded.Items.Remove(lvExcluded.SelectedItems(0))
        btnRemoveSelected.Enabled = ButtonEnabled.False
    End Sub

    ''' <summary>
    ''' Keeps _selected2010Items equal to the set of checked nodes and enables OK while it is
    ''' non-empty. The If on Count relies on VB converting a non-zero Integer to True.
    ''' </summary>
    Private Sub tv2010_AfterCheck(sender As Object, e As NodeEventArgs) Handles tv2010.AfterCheck
        If e.TreeNode.CheckedState = CheckState.Checked Then
            _selected2010Items.Add(e.TreeNode)
        ElseIf _selected2010Items.Contains(e.TreeNode) Then
            _selected2010Items.Remove(e.TreeNode)
        End If
        If _selected2010Items.Count Then
            btn2010SelectorOK.Enabled = ButtonEnabled.true
        Else
            btn2010SelectorOK.Enabled = ButtonEnabled.false
        End If
    End Sub
    ''' <summary>
    ''' Selection also drives the OK button: it is enabled only when the first newly selected node
    ''' is a SelectableNode with Selectable set. Clicking a grouping node can therefore disable OK
    ''' while checked nodes exist, until the next check change.
    ''' </summary>
    Private Sub tv2010_AfterSelect(sender As Object, e As SelectEventArgs) Handles tv2010.AfterSelect
        If e.NewSelections.Count = 0 Then
            btn2010SelectorOK.Enabled = ButtonEnabled.false
        ElseIf TypeOf (e.NewSelections(0)) Is SelectableNode AndAlso CType(e.NewSelections(0), SelectableNode).Selectable Then
            btn2010SelectorOK.Enabled = ButtonEnabled.true
        Else
            btn2010SelectorOK.Enabled = ButtonEnabled.false
        End If
    End Sub

    ''' <summary>
    ''' Same bookkeeping as tv2010_AfterCheck, for the 2013 tree and its OK button.
    ''' </summary>
    Private Sub tv2013_AfterCheck(sender As Object, e As NodeEventArgs) Handles tv2013.AfterCheck
        If e.TreeNode.CheckedState = CheckState.Checked Then
            _selected2013Items.Add(e.TreeNode)
        ElseIf _selected2013Items.Contains(e.TreeNode) Then
            _selected2013Items.Remove(e.TreeNode)
        End If
        If _selected2013Items.Count Then
            btn2013SelectorOk.Enabled = ButtonEnabled.true
        Else
            btn2013SelectorOk.Enabled = ButtonEnabled.false
        End If
    End Sub

    ''' <summary>
    ''' Same rule as tv2010_AfterSelect, applied to the 2013 selector.
    ''' </summary>
    Private Sub tv2013_AfterSelect(sender As Object, e As SelectEventArgs) Handles tv2013.AfterSelect
        If e.NewSelections.Count = 0 Then
            btn2013SelectorOk.Enabled = ButtonEnabled.false
        ElseIf TypeOf (e.NewSelections(0)) Is SelectableNode AndAlso CType(e.NewSelections(0), SelectableNode).Selectable Then
            btn2013SelectorOk.Enabled = ButtonEnabled.true
        Else
            btn2013SelectorOk.Enabled = ButtonEnabled.false
        End If
    End Sub

    ''' <summary>
    ''' Remove is offered only for a single selection, which matches btnRemoveSelected acting on one
    ''' item.
    ''' </summary>
    Private Sub lvExcluded_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvExcluded.SelectedIndexChanged
        If lvExcluded.SelectedItems.Count = 1 Then
            btnRemoveSelected.Enabled = ButtonEnabled.true
        Else
            btnRemoveSelected.Enabled = ButtonEnabled.false
        End If
    End Sub

    ''' <summary>
    ''' Toggles the list of other workstations beside the 2010 selector, flipping the arrow to show
    ''' the state. While the list is open, the tree and OK are disabled so no checks change
    ''' meanwhile. Closing re-enables OK whether or not anything is checked; clicking it with
    ''' nothing checked then just disables it again.
    ''' </summary>
    Private Sub btnGet2010ExclusionsFromOtherHost_Click(sender As Object, e As EventArgs) Handles btnGet2010ExclusionsFromOtherHost.Click
        If grp2010OtherHosts.Visible Then
            grp2010OtherHosts.Hide()
            btnGet2010ExclusionsFromOtherHost.Type = PaletteButtonSpecStyle.ArrowUp
            tv2010.Enabled = True
            btn2010SelectorCancel.Enabled = ButtonEnabled.True
            btn2010SelectorOK.Enabled = ButtonEnabled.True
        Else
            btnGet2010ExclusionsFromOtherHost.Type = PaletteButtonSpecStyle.ArrowDown
            list2010OtherHosts.Items.Clear()
            ' The list is refilled on every open from _torradorSettings, leaving out this
            ' machine's name, compared ignoring case.
            list2010OtherHosts.Items.AddRange(_torradorSettings.Workstations.WorkstationNames.Where(Function(__) Not __.Equals(My.Computer.Name, StringComparison.OrdinalIgnoreCase)).ToArray)
            grp2010OtherHosts.Visible = True
            grp2010OtherHosts.BringToFront()
            tv2010.Enabled = False
            btn2010SelectorCancel.Enabled = ButtonEnabled.True
            btn2010SelectorOK.Enabled = ButtonEnabled.False
        End If
    End Sub

#End Region

End Class
