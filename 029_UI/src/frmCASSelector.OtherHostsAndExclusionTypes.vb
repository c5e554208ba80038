' Lets the CAS selector form copy server exclusions that another workstation has already recorded
' in the shared solution settings, for the Exchange 2010 and 2013 trees. The 2013 button opens an
' overlay list of the other workstations and locks the tree until a host is picked or the button
' is pressed again. Picking a host from either list checks the matching tree nodes, hides the
' overlay and re-enables the tree and the dialog buttons. The nested types supply the tree node
' kinds, and a host-keyed exclusion collection that fills a ListView and flags entries for
' deletion. A serializable per-server certificate record is also defined here.
Imports System.DirectoryServices
Imports System.DirectoryServices.AccountManagement
Imports System.Linq
Imports Infragistics.Win.UltraWinTree
Imports Ellerix.CommonClasses.LDAP
Imports Infragistics.Win.UltraWinGrid
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Security
Imports Ellerix.CommonClasses.SolutionSettingsManager
Imports PSProxyClient
Imports Ellerix.CommonClasses
Imports ExchangeDelegatesProcessor

Partial Public Class frmCASSelector
    Inherits System.Windows.Forms.Form

#Region " Properties "
#End Region

    Private Sub list2010OtherHosts_SelectedIndexChanged(sender As Object, e As EventArgs) Handles list2010OtherHosts.SelectedIndexChanged

        grp2010OtherHosts.Hide()
        tv2010.Enabled = True
        btn2010SelectorCancel.Enabled = ComponentFactory.Krypton.Toolkit.ButtonEnabled.True
        btn2010SelectorOK.Enabled = ComponentFactory.Krypton.Toolkit.ButtonEnabled.True
        btnGet2010ExclusionsFromOtherHost.Type = ComponentFactory.Krypton.Toolkit.PaletteButtonSpecStyle.ArrowUp

        ' The list is reset to -1 further down, which raises this event again; that second pass
        ' only restores the controls and skips the loop.
        If list2010OtherHosts.SelectedIndex <> -1 Then

            ' Reads the chosen workstation's CAS list from the shared settings. Only 2010 entries
            ' that are marked excluded act on the tree.
            For Each exclCas As SolutionSettings.CASLoadBalancedEntry In _torradorSettings.Workstations.Workstation(CStr(list2010OtherHosts.SelectedItem)).CASContainer.AllCASs
                With exclCas

                    If .ExchangeVersion = SolutionSettings.Utility.ExServerVersion.Exchange2010 AndAlso .Excluded Then

                        ' Matching compares the node's Name with the entry's FQDN, ignoring case.
                        ' Nodes are only ever checked, never unchecked, so imported exclusions add
                        ' to whatever is already checked.
                        Dim node As UltraTreeNode = GetAllSelectableNodes(tv2010.Nodes, False).Where(Function(__) CType(__, DirectoryNode).Name.Equals(.FQDN, StringComparison.OrdinalIgnoreCase)).FirstOrDefault
                        If node IsNot Nothing Then node.CheckedState = CheckState.Checked

                    End If

                End With
            Next

            ' Clearing the selection means the same host can be picked again later to re-import
            ' its exclusions.
            list2010OtherHosts.SelectedIndex = -1
        End If

    End Sub

    Private Sub btnGet2013ExclusionsFromOtherHost_Click(sender As Object, e As EventArgs) Handles btnGet2013ExclusionsFromOtherHost.Click

        ' The button toggles the overlay, and its arrow shows the state: ArrowDown while the host
        ' list is open, ArrowUp while it is closed.
        If grp2013OtherHosts.Visible Then
            btnGet2013ExclusionsFromOtherHost.Type = ComponentFactory.Krypton.Toolkit.PaletteButtonSpecStyle.ArrowUp

            grp2013OtherHosts.Hide()
            tv2013.Enabled = True
            btn2013SelectorCancel.Enabled = ComponentFactory.Krypton.Toolkit.ButtonEnabled.True
            btn2013SelectorOk.Enabled = ComponentFactory.Krypton.Toolkit.ButtonEnabled.True
        Else

            btnGet2013ExclusionsFromOtherHost.Type = ComponentFactory.Krypton.Toolkit.PaletteButtonSpecStyle.ArrowDown

            list2013OtherHosts.Items.Clear()
            ' The list is rebuilt on each open from all workstation names except the local
            ' computer, because this host's own exclusions are already in the tree.
            list2013OtherHosts.Items.AddRange((From __ In _torradorSettings.Workstations.WorkstationNames Where Not __.Equals(My.Computer.Name, StringComparison.OrdinalIgnoreCase)).ToArray)

            grp2013OtherHosts.Visible = True
            grp2013OtherHosts.BringToFront()
            ' While the overlay is open the tree is locked and OK is disabled, so the dialog can't
            ' be confirmed halfway through a pick. Cancel stays available.
            tv2013.Enabled = False
            btn2013SelectorCancel.Enabled = ComponentFactory.Krypton.Toolkit.ButtonEnabled.True
            btn2013SelectorOk.Enabled = ComponentFactory.Krypton.Toolkit.ButtonEnabled.False
        End If

    End Sub

    Private Sub list2013OtherHosts_SelectedIndexChanged(sender As Object, e As EventArgs) Handles list2013OtherHosts.SelectedIndexChanged

        ' Unlike the 2010 handler, this one does not re-enable Cancel itself. The VisibleChanged
        ' handler for grp2013OtherHosts does that when Hide runs.
        grp2013OtherHosts.Hide()
        tv2013.Enabled = True
        btn2013SelectorOk.Enabled = ComponentFactory.Krypton.Toolkit.ButtonEnabled.True
        btnGet2013ExclusionsFromOtherHost.Type = ComponentFactory.Krypton.Toolkit.PaletteButtonSpecStyle.ArrowUp

        If list2013OtherHosts.SelectedIndex <> -1 Then

            For Each exclCas As SolutionSettings.CASLoadBalancedEntry In _torradorSettings.Workstations.Workstation(CStr(list2013OtherHosts.SelectedItem)).CASContainer.AllCASs
                With exclCas

                    If .ExchangeVersion = SolutionSettings.Utility.ExServerVersion.Exchange2013 AndAlso .Excluded Then

                        ' Same lookup as the 2010 handler, but against tv2013 and only for entries
                        ' marked Exchange2013.
                        Dim node As UltraTreeNode = GetAllSelectableNodes(tv2013.Nodes, False).Where(Function(__) CType(__, DirectoryNode).Name.Equals(.FQDN, StringComparison.OrdinalIgnoreCase)).FirstOrDefault
                        If node IsNot Nothing Then node.CheckedState = CheckState.Checked

                    End If

                End With
            Next

            list2013OtherHosts.SelectedIndex = -1
        End If
    End Sub

    ''' <summary>
    ''' Any path that hides the overlay enables Cancel again, whichever handler did the hiding.
    ''' </summary>
    Private Sub grp2010OtherHosts_VisibleChanged(sender As Object, e As EventArgs) Handles grp2010OtherHosts.VisibleChanged
        If (Not grp2010OtherHosts.Visible) Then
            btn2010SelectorCancel.Enabled = ComponentFactory.Krypton.Toolkit.ButtonEnabled.True
        End If
    End Sub

    Private Sub grp2013OtherHosts_VisibleChanged(sender As Object, e As EventArgs) Handles grp2013OtherHosts.VisibleChanged
        If (Not grp2013OtherHosts.Visible) Then
            btn2013SelectorCancel.Enabled = ComponentFactory.Krypton.Toolkit.ButtonEnabled.True
        End If
    End Sub

    ''' <summary>
    ''' A tree node whose look shows whether it can be chosen. Setting the Selectable property is
    ''' what applies the styling.
    ''' </summary>
    Private Class SelectableNode
        Inherits UltraTreeNode

        Private _selectable As Boolean

        Public Property Name As String

        Public Property AdditionalStrings As New Dictionary(Of String, String)

        Public Sub New(text As String, selectable As Boolean, addToNodes As TreeNodesCollection)
            MyBase.New(Nothing, text)
            ' Assigns through the property rather than the field, so the appearance is applied at
            ' construction.
            Me.Selectable = selectable
            ' When no collection is given, the node is created detached, and the caller must add
            ' it.
            If addToNodes IsNot Nothing Then addToNodes.Add(Me)
        End Sub

        Public Property Selectable As Boolean
            Get
                Return _selectable
            End Get
            Set(value As Boolean)
                ' Selectable nodes are black, bold, 10 pt. Non-selectable nodes are dark gray,
                ' regular, 8 pt.
                If value Then
                    MyBase.Override.NodeAppearance.ForeColor = Color.Black
                    MyBase.Override.NodeAppearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True
                    MyBase.Override.NodeAppearance.FontData.SizeInPoints = 10
                Else
                    MyBase.Override.NodeAppearance.ForeColor = Color.DarkGray
                    MyBase.Override.NodeAppearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.False
                    MyBase.Override.NodeAppearance.FontData.SizeInPoints = 8
                End If
                _selectable = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' A tree node backed by a directory entry. Its display text is the entry's "name" property as
    ''' returned by the LDAP helper, in upper case.
    ''' </summary>
    Private Class DirectoryNode
        Inherits SelectableNode

        Public DE As DirectoryEntry
        ''' <summary>
        ''' Besides the primary entry, the node can carry further directory entries and a
        ''' certificate record.
        ''' </summary>
        Public AdditionalEntries As New List(Of DirectoryEntry)
        Public SANinfo As frmCASSelector.SANinfo

        Public Sub New(dirEntry As DirectoryEntry, Optional AddToNodes As TreeNodesCollection = Nothing, Optional Selectable As Boolean = True)
            MyBase.New(Ellerix.CommonClasses.LDAP.Common.GetStringProp(dirEntry, "name", vbCr).ToUpper(), Selectable, AddToNodes)
            DE = dirEntry
        End Sub

    End Class

    ''' <summary>
    ''' One excluded server, keyed by Host in Exclusions. DeleteOnSave is not set by the constructor
    ''' but by SyncListView.
    ''' </summary>
    Private Class Exclusion
        Public Host As String
        Public Site As String
        Public DateExcluded As DateTime
        Public ExcludedFromMigHost As String
        Public ExchangeVersion As String
        Public DeleteOnSave As Boolean
        Public objectClass As String
        Public distinguishedName As String

        Public Sub New(hostName As String, siteName As String, excludedDate As DateTime, FromMigHost As String, Version As String)
            Host = hostName
            Site = siteName
            DateExcluded = excludedDate
            ExcludedFromMigHost = FromMigHost
            ExchangeVersion = Version
        End Sub
    End Class

    ''' <summary>
    ''' Stores exclusions in a dictionary keyed by host, ignoring case, so "cas1" and "CAS1" are one
    ''' entry. Contains and Remove match on host only, not on the object instance.
    ''' </summary>
    Private Class Exclusions
        Implements ICollection(Of Exclusion)

        Private _dict As Dictionary(Of String, Exclusion) = New Dictionary(Of String, Exclusion)(StringComparer.OrdinalIgnoreCase)

        Public Sub SyncListView(lv As ListView, casServers As DirectoryEntry(), sharedNames As String())
            ' Off the UI thread, the whole sync is queued to the UI thread, since it reads and
            ' clears the list view.
            If lv.InvokeRequired Then
                lv.BeginInvoke(Sub() SyncListView(lv, casServers, sharedNames))
                Return
            End If

            ' casNames is a lazy query, so the FQDN conversion runs again over casServers on each
            ' Contains call in the loop.
            Dim newItems As New List(Of ListViewItem)
            Dim casNames As IEnumerable(Of String) = casServers.Select(Function(__) Ellerix.CommonClasses.LDAP.Common.GetFQDNFromNetworkAddress(__))

            lv.Items.Clear()

            For Each ex As Exclusion In _dict.Values
                Dim lvi As New ListViewItem With {.Text = ex.Host}
                With lvi
                    .SubItems.Add(ex.Site)
                    .SubItems.Add(ex.ExcludedFromMigHost)
                    ' Date and time use the current culture's short formats, joined by a space.
                    .SubItems.Add(ex.DateExcluded.ToShortDateString & " " & ex.DateExcluded.ToShortTimeString)
                    .SubItems.Add(ex.ExchangeVersion)
                End With
                ' The Tag keeps the Exclusion itself, so code that reads a selected row gets the
                ' live object.
                lvi.Tag = ex

                ' An exclusion is kept only if its host is still among the current CAS FQDNs or
                ' the shared names. For example, a host "CAS9" found in neither gets image 1 and
                ' DeleteOnSave True, while a host "cas1" whose FQDN appears as "CAS1" gets image 0
                ' and DeleteOnSave False.
                If Not casNames.Contains(ex.Host, StringComparer.OrdinalIgnoreCase) AndAlso Not sharedNames.Contains(ex.Host, StringComparer.OrdinalIgnoreCase) Then
                    lvi.ImageIndex = 1
                    ex.DeleteOnSave = True
                Else
                    lvi.ImageIndex = 0
                    ex.DeleteOnSave = False
                End If

                ' Compares by reference against the items already in the view.
                If Not lv.Items.Cast(Of ListViewItem).Any(Function(__) __.Tag Is ex) Then
                    newItems.Add(lvi)
                End If
            Next

            ' Rows are added in one batch, and then every column is fitted to its widest content.
            lv.Items.AddRange(newItems.ToArray)
            For Each col As System.Windows.Forms.ColumnHeader In lv.Columns
                col.AutoResize(ColumnHeaderAutoResizeStyle.ColumnContent)
            Next
        End Sub

        Public Sub Add(item As Exclusion) Implements ICollection(Of Exclusion).Add
            ' Dictionary.Add throws on a host that is already present, ignoring case, so a
            ' duplicate is rejected rather than replacing the existing entry.
            _dict.Add(item.Host, item)
        End Sub

        Public Sub AddRange(items As IEnumerable(Of Exclusion))
            ' A duplicate stops the loop with an exception. Items added before it stay in the
            ' collection.
            For Each item As Exclusion In items
                Add(item)
            Next
        End Sub

        Public Sub Clear() Implements ICollection(Of Exclusion).Clear
            _dict.Clear()
        End Sub

        Public Function Contains(item As Exclusion) As Boolean Implements ICollection(Of Exclusion).Contains
            Return _dict.ContainsKey(item.Host)
        End Function

        Public Function ContainsKey(host As String) As Boolean
            Return _dict.ContainsKey(host)
        End Function

        Public Sub CopyTo(array As Exclusion(), arrayIndex As Integer) Implements ICollection(Of Exclusion).CopyTo
            ' Copies in the dictionary's value order, the same order used by enumeration and
            ' SyncListView.
            _dict.Values.CopyTo(array, arrayIndex)
        End Sub

        Public ReadOnly Property Count As Integer Implements ICollection(Of Exclusion).Count
            Get
                Return _dict.Count
            End Get
        End Property

        Public ReadOnly Property IsReadOnly As Boolean Implements ICollection(Of Exclusion).IsReadOnly
            Get
                Return True
            End Get
        End Property

        Public Function Remove(item As Exclusion) As Boolean Implements ICollection(Of Exclusion).Remove
            Return _dict.Remove(item.Host)
        End Function

        Public Function GetEnumerator() As IEnumerator(Of Exclusion) Implements IEnumerable(Of Exclusion).GetEnumerator
            ' Enumerates the dictionary values directly, so the collection must not be changed
            ' while it is being enumerated.
            Return CType(_dict.Values.GetEnumerator(), IEnumerator(Of Exclusion))
        End Function

        Public Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ''' <summary>
    ''' Holds certificate check results for one server: subject alternative names, when they were
    ''' checked, and flags for self-signed, validation passed, name present on the certificate and
    ''' untrusted root, plus failure text.
    ''' </summary>
    <Serializable>
    Public Class SANinfo
        Public ServerName As String
        ''' <summary>
        ''' Starts as an empty array rather than Nothing, so a record with no names can still be
        ''' enumerated.
        ''' </summary>
        Public SANs As String() = New String() {}
        Public LastUpdate As DateTime
        Public IsSelfSigned As Boolean
        Public ValidationPassed As Boolean
        Public NameIsOnCert As Boolean
        Public ValidationFailText As String
        Public IsUntrustedRoot As Boolean
        Public Certificate As X509Certificate2
    End Class

End Class
