' Builds an ordered tree of keyed nodes, each with a typed Value and a case-insensitive bag of
' named properties. Each node keeps its children twice: in a dictionary for lookup by key, and in
' a list that records insertion order for the first, last and sibling navigation. AddNode,
' RemoveNode and Clear are the only members that change both structures, and they keep them in
' step along with each child's parent link. Searches, SubTree and Clone walk descendants
' depth-first in pre-order, following the dictionary's enumeration order rather than the list.
' SubtreeListItem pairs each node found by SubTree with its depth below the starting node.
Imports System.Text
Namespace System.Collections.ObjectModel

    Public Class KeyedTreeNode(Of TKey, TValue)
        Implements IEnumerable(Of KeyedTreeNode(Of TKey, TValue)), ICloneable

        ''' <summary>
        ''' Child lookup by key; GetEnumerator, the searches and the recursive walks all enumerate
        ''' this dictionary.
        ''' </summary>
        Private _children As Dictionary(Of TKey, KeyedTreeNode(Of TKey, TValue))
        ''' <summary>
        ''' Insertion order of the same children, used only for FirstChild, LastChild and the
        ''' sibling properties.
        ''' </summary>
        Private _index As List(Of KeyedTreeNode(Of TKey, TValue))
        Private _id As TKey

        ''' <summary>
        ''' The constructors are Friend, so code outside the assembly gets new nodes through
        ''' AddNode(key, value) or Node(ID, True) on an existing node.
        ''' </summary>
        Friend Sub New(ByVal key As TKey)

            _children = New Dictionary(Of TKey, KeyedTreeNode(Of TKey, TValue))
            _index = New List(Of KeyedTreeNode(Of TKey, TValue))
            _id = key

        End Sub

        Friend Sub New(ByVal key As TKey, Value As TValue)

            Me.New(key)
            _Value = Value

        End Sub

        Public ReadOnly Property ID As TKey
            Get
                Return _id
            End Get
        End Property


        Public ReadOnly Property FullPathString As String
            Get
                Return Me.FullPathString("\")
            End Get
        End Property

        ''' <summary>
        ''' Climbs from this node to the root, prepending the delimiter and then the ID at each
        ''' step, root included; with root "A", child "B" and grandchild "C", the grandchild gives
        ''' "\A\B\C", with a leading delimiter.
        ''' </summary>
        Public ReadOnly Property FullPathString(pathDelimiter As String) As String
            Get
                Dim sb As New StringBuilder
                Dim currNode = Me
                While currNode.Parent IsNot Nothing
                    sb.Insert(0, currNode.ID.ToString)
                    sb.Insert(0, pathDelimiter)
                    currNode = currNode.Parent
                End While
                sb.Insert(0, currNode.ID.ToString)
                sb.Insert(0, pathDelimiter)
                Return sb.ToString()
            End Get
        End Property


        ''' <summary>
        ''' Same upward walk as FullPathString, so the array runs from the root at index 0 down to
        ''' this node as the last element.
        ''' </summary>
        Public ReadOnly Property FullPath As KeyedTreeNode(Of TKey, TValue)()
            Get
                Dim path As New List(Of KeyedTreeNode(Of TKey, TValue))
                Dim currNode = Me
                While currNode.Parent IsNot Nothing
                    path.Insert(0, currNode)
                    currNode = currNode.Parent
                End While
                path.Insert(0, currNode)
                Return path.ToArray
            End Get
        End Property


        Public ReadOnly Property Count As Integer
            Get
                Return _children.Count
            End Get
        End Property

        ''' <summary>
        ''' Builds the whole descendant list just to count it; the node itself is not included.
        ''' </summary>
        Public ReadOnly Property SubtreeCount As Integer
            Get
                Return SubTree().Count
            End Get
        End Property

        Public Property Value As TValue

        Public Property PropertyCollection As Dictionary(Of String, Object) = New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        ''' <summary>
        ''' The getter returns Nothing for a missing name instead of throwing; the setter adds or
        ''' overwrites, and names match case-insensitively because of the dictionary's comparer.
        ''' </summary>
        Public Property Prop(propName As String) As Object
            Get
                Dim outValue As Object
                PropertyCollection.TryGetValue(propName, outValue)
                Return outValue
            End Get
            Set(value As Object)
                PropertyCollection(propName) = value
            End Set
        End Property

        ''' <summary>
        ''' Checks this node's own properties first, then every descendant in pre-order, so results
        ''' come back in that order.
        ''' </summary>
        Public Function FindNodesByPropValue(propValue As Object) As KeyedTreeNode(Of TKey, TValue)()
            Dim rv As New List(Of KeyedTreeNode(Of TKey, TValue))
            If PropertyCollection.Values.Any(Function(__) PropValueMatches(__, propValue)) Then rv.Add(Me)
            NodeProcessor(Sub(i, n, ByRef c) If n.PropertyCollection.Values.Any(Function(__) PropValueMatches(__, propValue)) Then rv.Add(n))
            Return rv.ToArray
        End Function

        ''' <summary>
        ''' Reference equality covers two Nothing values and the same instance; otherwise VB's
        ''' late-bound "=" compares the values, and a pair it cannot compare counts as no match.
        ''' </summary>
        Private Shared Function PropValueMatches(a As Object, b As Object) As Boolean
            If a Is b Then Return True
            Try
                Return a = b
            Catch ex As InvalidCastException
                Return False
            End Try
        End Function

        ''' <summary>
        ''' As in FindNodesByPropValue, this node is tested before its descendants.
        ''' </summary>
        Public Function FindNodesByPropName(propName As String) As KeyedTreeNode(Of TKey, TValue)()
            Dim rv As New List(Of KeyedTreeNode(Of TKey, TValue))
            If PropertyCollection.Keys.Any(Function(__) String.Equals(__, propName, StringComparison.OrdinalIgnoreCase)) Then rv.Add(Me)
            NodeProcessor(Sub(i, n, ByRef c) If n.PropertyCollection.Keys.Any(Function(__) String.Equals(__, propName, StringComparison.OrdinalIgnoreCase)) Then rv.Add(n))
            Return rv.ToArray
        End Function

        ''' <summary>
        ''' With IncludeSubtree the search covers every descendant but never this node itself;
        ''' without it only direct children are tested. Object.Equals accepts Nothing on either
        ''' side.
        ''' </summary>
        Public Function FindNodesByNodeValue(nodeValue As TValue, Optional IncludeSubtree As Boolean = True) As KeyedTreeNode(Of TKey, TValue)()
            Dim list As New List(Of KeyedTreeNode(Of TKey, TValue))
            If IncludeSubtree Then
                For Each child In IterateNodes()
                    If Object.Equals(child.Value, nodeValue) Then list.Add(child)
                Next
            Else
                For Each child In _children.Values
                    If Object.Equals(child.Value, nodeValue) Then list.Add(child)
                Next
            End If

            Return list.ToArray
        End Function

        ''' <summary>
        ''' Like FindNodesByNodeValue, this node is never tested, only its children or all of its
        ''' descendants.
        ''' </summary>
        Public Function FindNodesByID(ID As TKey, Optional IncludeSubtree As Boolean = True) As KeyedTreeNode(Of TKey, TValue)()
            Dim list As New List(Of KeyedTreeNode(Of TKey, TValue))
            If IncludeSubtree Then
                For Each child In IterateNodes()
                    If child.ID.Equals(ID) Then list.Add(child)
                Next
            Else
                For Each child In _children.Values
                    If child.ID.Equals(ID) Then list.Add(child)
                Next
            End If

            Return list.ToArray
        End Function

        ''' <summary>
        ''' Tests this node first, then descendants in pre-order, and stops at the first match by
        ''' setting Cancel.
        ''' </summary>
        Public Function FindFirstById(ID As TKey) As KeyedTreeNode(Of TKey, TValue)
            Dim retVal As KeyedTreeNode(Of TKey, TValue) = Nothing
            ' Both this test and the one inside the lambda compare using this node's
            ' child-dictionary comparer.
            If _children.Comparer IsNot Nothing Then
                If _children.Comparer.Equals(Me.ID, ID) Then
                    retVal = Me
                    Return retVal
                End If
            ElseIf Me.ID.Equals(ID) Then
                retVal = Me
                Return retVal
            End If
            NodeProcessor(
                Sub(i, n, ByRef c)
                    If _children.Comparer IsNot Nothing Then
                        If _children.Comparer.Equals(i, ID) Then
                            retVal = n
                            c = True
                        End If
                    Else
                        If i.Equals(ID) Then
                            retVal = n
                            c = True
                        End If
                    End If
                End Sub)

            Return retVal
        End Function

        ''' <summary>
        ''' Setting Cancel to True inside the callback ends the whole walk, not just the current
        ''' branch.
        ''' </summary>
        Public Delegate Sub D_NodeProcessor(id As TKey, node As KeyedTreeNode(Of TKey, TValue), ByRef Cancel As Boolean)

        Public Sub NodeProcessor(p As D_NodeProcessor)
            NodeEnumerator(Me, p, False)
        End Sub

        ''' <summary>
        ''' Cancel is passed ByRef through every level of the recursion, so a True set deep down is
        ''' seen after each callback and after each returning subtree, and every enclosing loop
        ''' exits.
        ''' </summary>
        Private Sub NodeEnumerator(node As KeyedTreeNode(Of TKey, TValue), delg As D_NodeProcessor, ByRef Cancel As Boolean)
            For Each child In node
                delg.Invoke(child.ID, child, Cancel)
                If Cancel Then Return
                NodeEnumerator(child, delg, Cancel)
                If Cancel Then Return
            Next
        End Sub

        Private _parent As KeyedTreeNode(Of TKey, TValue)

        Public ReadOnly Property Parent As KeyedTreeNode(Of TKey, TValue)
            Get
                Return _parent
            End Get
        End Property

        ''' <summary>
        ''' Returns Nothing when no direct child has this key; only children are searched, not
        ''' deeper descendants.
        ''' </summary>
        Public ReadOnly Property Node(ID As TKey) As KeyedTreeNode(Of TKey, TValue)
            Get
                Dim rv As KeyedTreeNode(Of TKey, TValue) = Nothing
                If _children.ContainsKey(ID) Then rv = _children.Item(ID)
                Return rv
            End Get
        End Property

        ''' <summary>
        ''' A node created here has the default Value and is appended as the last child.
        ''' </summary>
        Public ReadOnly Property Node(ID As TKey, CreateNodeOnAccessIfNotExists As Boolean) As KeyedTreeNode(Of TKey, TValue)
            Get
                Dim rv As KeyedTreeNode(Of TKey, TValue) = Node(ID)
                If rv Is Nothing AndAlso CreateNodeOnAccessIfNotExists Then
                    rv = New KeyedTreeNode(Of TKey, TValue)(ID)
                    AddNode(rv)
                End If
                Return rv
            End Get
        End Property

        ''' <summary>
        ''' A child already stored under the same key is dropped from the order list and loses its
        ''' parent link. The new node takes its dictionary slot and goes to the end of the order
        ''' list, not to the old position.
        ''' </summary>
        Public Sub AddNode(value As KeyedTreeNode(Of TKey, TValue))
            DetachChild(value.ID)
            value._parent = Me
            _children(value.ID) = value
            _index.Add(value)
        End Sub

        Private Sub DetachChild(key As TKey)
            Dim old As KeyedTreeNode(Of TKey, TValue) = Nothing
            If _children.TryGetValue(key, old) Then
                _index.Remove(old)
                old._parent = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Wraps the key and value in a new node and returns it so the caller can keep building
        ''' below it.
        ''' </summary>
        Public Function AddNode(key As TKey, value As TValue) As KeyedTreeNode(Of TKey, TValue)
            Dim node As New KeyedTreeNode(Of TKey, TValue)(key, value)
            AddNode(node)
            Return node
        End Function

        Public ReadOnly Property FirstChild As KeyedTreeNode(Of TKey, TValue)
            Get
                Return If(_index.Count = 0, Nothing, _index(0))
            End Get
        End Property


        Public ReadOnly Property LastChild As KeyedTreeNode(Of TKey, TValue)
            Get
                Return If(_index.Count = 0, Nothing, _index(_index.Count - 1))
            End Get
        End Property

        ''' <summary>
        ''' Reads the parent's order list, so the result can be this node itself; a root gives
        ''' Nothing.
        ''' </summary>
        Public ReadOnly Property FirstSibling As KeyedTreeNode(Of TKey, TValue)
            Get
                Dim retVal As KeyedTreeNode(Of TKey, TValue) = Nothing
                If Me.Parent IsNot Nothing Then
                    retVal = Me.Parent._index(0)
                Else

                End If
                Return retVal
            End Get
        End Property


        Public ReadOnly Property LastSibling As KeyedTreeNode(Of TKey, TValue)
            Get
                Dim retVal As KeyedTreeNode(Of TKey, TValue) = Nothing
                If Me.Parent IsNot Nothing Then
                    retVal = Me.Parent._index(Me.Parent._index.Count - 1)
                Else

                End If
                Return retVal

            End Get
        End Property

        ''' <summary>
        ''' Finds this node's position in the parent's order list; for the order [A, B, C], B gives
        ''' A here and C from NextSibling, while the first or only child gives Nothing.
        ''' </summary>
        Public ReadOnly Property PreviousSibling As KeyedTreeNode(Of TKey, TValue)
            Get
                Dim retVal As KeyedTreeNode(Of TKey, TValue) = Nothing
                If Me.Parent IsNot Nothing Then
                    If Me.Parent.Count > 1 Then
                        If Me.Parent._index.IndexOf(Me) > 0 Then
                            retVal = Me.Parent._index(Me.Parent._index.IndexOf(Me) - 1)
                        Else

                        End If
                    Else

                    End If
                Else

                End If
                Return retVal
            End Get
        End Property

        Public ReadOnly Property NextSibling As KeyedTreeNode(Of TKey, TValue)
            Get
                Dim retVal As KeyedTreeNode(Of TKey, TValue) = Nothing
                If Me.Parent IsNot Nothing Then
                    If Me.Parent.Count > 1 Then
                        If Me.Parent._index.IndexOf(Me) < Me.Parent.Count - 1 Then
                            retVal = Me.Parent._index(Me.Parent._index.IndexOf(Me) + 1)
                        Else

                        End If
                    Else

                    End If
                Else

                End If
                Return retVal

            End Get
        End Property


        ''' <summary>
        ''' The children are copied to an array first, because RemoveNode changes the dictionary
        ''' that the loop would otherwise be enumerating.
        ''' </summary>
        Public Sub Clear()
            For Each child In Me.ToArray
                RemoveNode(child.ID)
            Next
        End Sub

        ''' <summary>
        ''' Empties the removed node's own subtree recursively before detaching it, so every
        ''' descendant loses its parent link. The detached node is returned, and Nothing is returned
        ''' if no direct child has the key.
        ''' </summary>
        Public Function RemoveNode(key As TKey) As KeyedTreeNode(Of TKey, TValue)

            If _children.ContainsKey(key) Then
                Dim node = _children(key)
                For Each child In node.ToArray
                    node.RemoveNode(child.ID)
                Next
                _index.Remove(node)
                node._parent = Nothing
                _children.Remove(key)
                Return node
            End If
        End Function

        ''' <summary>
        ''' Lists all descendants in pre-order with their depth, where direct children are level 1
        ''' and grandchildren level 2; this node itself is not listed.
        ''' </summary>
        Public Function SubTree() As List(Of SubtreeListItem(Of TKey, TValue))
            Dim ls As New List(Of SubtreeListItem(Of TKey, TValue))
            EnumTree(Me, ls, 0)
            Return ls
        End Function

        Private Sub EnumTree(node As KeyedTreeNode(Of TKey, TValue), ByRef list As List(Of SubtreeListItem(Of TKey, TValue)), Level As Integer)
            For Each child In node
                Dim ti = New SubtreeListItem(Of TKey, TValue)(child.ID, child, Level + 1)
                list.Add(ti)
                EnumTree(child, list, Level + 1)
            Next
        End Sub

        ''' <summary>
        ''' Enumerates the dictionary values, so plain For Each over a node does not follow the
        ''' insertion order used by FirstChild and the sibling properties.
        ''' </summary>
        Public Function GetEnumerator() As Collections.Generic.IEnumerator(Of KeyedTreeNode(Of TKey, TValue)) Implements Collections.Generic.IEnumerable(Of KeyedTreeNode(Of TKey, TValue)).GetEnumerator
            Return _children.Values.GetEnumerator
        End Function

        Private Function SysGetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Me.GetEnumerator
        End Function

        ''' <summary>
        ''' Makes a detached deep copy with the same ID. Value and each property value are cloned
        ''' when they implement ICloneable and shared otherwise. Children are cloned recursively and
        ''' added in the dictionary's enumeration order.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone

            Dim rv As KeyedTreeNode(Of TKey, TValue) = New KeyedTreeNode(Of TKey, TValue)(Me.ID)
            If TypeOf Value Is ICloneable Then
                rv.Value = CType(CType(Value, ICloneable).Clone, TValue)
            Else
                rv.Value = Value
            End If
            For Each pc In Me.PropertyCollection
                If TypeOf pc.Value Is ICloneable Then
                    ' pc.Value is typed Object, so Clone here is a late-bound call.
                    rv.Prop(pc.Key) = pc.Value.Clone
                Else
                    rv.Prop(pc.Key) = pc.Value
                End If
            Next

            For Each child In Me
                rv.AddNode(child.Clone)
            Next
            Return rv
        End Function

        ''' <summary>
        ''' Yields each child followed by its whole subtree, which is pre-order; this node itself is
        ''' never yielded.
        ''' </summary>
        Public Iterator Function IterateNodes() As IEnumerable(Of KeyedTreeNode(Of TKey, TValue))
            For Each child In _children.Values
                Yield child
                For Each gchild In IterateNodes(child)
                    Yield gchild
                Next
            Next
        End Function

        Private Iterator Function IterateNodes(startingNode As KeyedTreeNode(Of TKey, TValue)) As IEnumerable(Of KeyedTreeNode(Of TKey, TValue))
            For Each child In startingNode
                Yield child
                ' Count converts to True when it is non-zero, so leaf nodes skip the nested
                ' iterator.
                If child.Count Then
                    For Each gchild In IterateNodes(child)
                        Yield gchild
                    Next
                End If
            Next

        End Function


    End Class

    ''' <summary>
    ''' One entry of SubTree's result: the child's key, the child node itself in Value, and its
    ''' depth below the node SubTree was called on.
    ''' </summary>
    Public Class SubtreeListItem(Of TKey, TValue)
        Public ID As TKey
        Public Value As KeyedTreeNode(Of TKey, TValue)
        Public Level As Integer

        Public Sub New(iD As TKey, value As KeyedTreeNode(Of TKey, TValue), level As Integer)
            Me.ID = iD
            Me.Value = value
            Me.Level = level

        End Sub
    End Class

End Namespace
