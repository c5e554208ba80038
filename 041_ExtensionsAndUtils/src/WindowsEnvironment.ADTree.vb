' WindowsEnvironment: the directory container tree the account picker browses (containers under an LDAP root, read as nodes expand).
Imports System.DirectoryServices

Namespace WindowsEnvironment
    ''' <summary>
    ''' Each node carries its DirectoryEntry in Tag. Children are fetched only when a node is first
    ''' expanded, using an untagged placeholder child to stand for "not loaded yet".
    ''' </summary>
    Public Class ADTree
        Inherits TreeView

        ''' <summary>
        ''' An extra LDAP clause that is ANDed with the container classes; an empty string means no
        ''' extra clause.
        ''' </summary>
        Private _containerFilter As String = ""
        Public Property DirectoryIs55 As Boolean

        Public ReadOnly Property SelectedEntry As DirectoryEntry
            Get
                ' Gives Nothing when nothing is selected, and also when the selection is a
                ' placeholder, since placeholders carry no Tag.
                Return If(SelectedNode Is Nothing, Nothing, CType(SelectedNode.Tag, DirectoryEntry))
            End Get
        End Property

        ''' <summary>
        ''' Replaces the whole tree with one selected root node, labelled by its distinguishedName;
        ''' its children load on the first expand.
        ''' </summary>
        Public Sub SetRoot(root As DirectoryEntry, containerFilter As String, is55 As Boolean)
            DirectoryIs55 = is55
            _containerFilter = If(containerFilter, "")
            Nodes.Clear()
            SelectedNode = AddNode(Nodes, root, CStr(root.Properties("distinguishedName").Value))
        End Sub

        Private Function AddNode(parent As TreeNodeCollection, entry As DirectoryEntry, text As String) As TreeNode
            Dim node = parent.Add(text)
            node.Tag = entry
            ' This empty child with no Tag gives the node an expand button. OnBeforeExpand
            ' recognises it as the only child with a Tag of Nothing.
            node.Nodes.Add("")
            Return node
        End Function

        Protected Overrides Sub OnBeforeExpand(e As TreeViewCancelEventArgs)
            ' Only an unloaded node queries the directory. Once loaded, its children carry tags,
            ' and a container with no child containers is left with no nodes and no button.
            If e.Node.Nodes.Count = 1 AndAlso e.Node.Nodes(0).Tag Is Nothing Then
                e.Node.Nodes.Clear()
                Dim filter = "(|(objectClass=organizationalUnit)(objectClass=container)(objectClass=organization)(objectClass=builtinDomain))"
                ' Parentheses are added only when missing. For example, "ou=Sales" gives
                ' "(&(|...)(ou=Sales))", and "(ou=Sales)" gives the same.
                If _containerFilter <> "" Then filter = "(&" & filter & If(_containerFilter.StartsWith("("), _containerFilter, "(" & _containerFilter & ")") & ")"
                Using ds As New DirectorySearcher(CType(e.Node.Tag, DirectoryEntry), filter)
                    ' OneLevel returns direct children only; each deeper level loads when its own
                    ' node expands.
                    ds.SearchScope = SearchScope.OneLevel
                    For Each r As SearchResult In ds.FindAll()
                        Dim entry = r.GetDirectoryEntry()
                        ' Child nodes show entry.Name, the relative name such as "OU=Staff", while
                        ' the root shows its full DN.
                        AddNode(e.Node.Nodes, entry, entry.Name)
                    Next
                End Using
            End If
            MyBase.OnBeforeExpand(e)
        End Sub

        Public Sub GoUp()
            If SelectedNode IsNot Nothing AndAlso SelectedNode.Parent IsNot Nothing Then SelectedNode = SelectedNode.Parent
        End Sub

        ''' <summary>
        ''' Resets the node to a lone placeholder and expands it, so OnBeforeExpand queries its
        ''' children again.
        ''' </summary>
        Public Sub RefreshSelected()
            If SelectedNode Is Nothing Then Return
            SelectedNode.Collapse()
            SelectedNode.Nodes.Clear()
            SelectedNode.Nodes.Add("")
            SelectedNode.Expand()
        End Sub
    End Class
End Namespace
