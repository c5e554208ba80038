' Keeps a forest of KeyedTreeNode roots in a dictionary keyed by each node's ID, plus a
' case-insensitive bag of named properties for the tree itself. Root-level add, remove and lookup
' go straight to the dictionary, while deep searches loop over the roots, delegate to each root
' node's own search method and join the results in root order. IterateNodes walks every node
' depth-first, yielding each node before its descendants, and Clear empties each root before
' dropping it.
Imports System.Collections.ObjectModel
Imports System.Runtime.CompilerServices
Namespace System.Collections.ObjectModel
Partial Public Class KeyedTree(Of TKey, TValue)
	Implements ICloneable
	''' <summary>
	''' The dictionary's comparer decides which IDs count as equal, and it allows only one root per
	''' ID.
	''' </summary>
	Protected _rootNodes As Dictionary(Of TKey, KeyedTreeNode(Of TKey, TValue))
	Public Sub New()
		' Names compare ordinally and ignore case, so "Name" and "NAME" hit the same entry.
		PropertyCollection = New Dictionary(Of String, Object)(System.StringComparer.OrdinalIgnoreCase)
		_rootNodes = New Dictionary(Of TKey, KeyedTreeNode(Of TKey, TValue))
	End Sub

	Public Sub New(KeyComparer As IEqualityComparer(Of TKey))
		PropertyCollection = New Dictionary(Of String, Object)(System.StringComparer.OrdinalIgnoreCase)
		' A Nothing comparer falls back to the default equality comparer for TKey.
		If KeyComparer Is Nothing Then
			_rootNodes = New Dictionary(Of TKey, KeyedTreeNode(Of TKey, TValue))
		Else
			_rootNodes = New Dictionary(Of TKey, KeyedTreeNode(Of TKey, TValue))(KeyComparer)
		End If
	End Sub

	Public ReadOnly Property KeyComparer() As IEqualityComparer(Of TKey)
		Get
			Return _rootNodes.Comparer
		End Get
	End Property
	Public Function AddRootNode(key As TKey, value As TValue) As KeyedTreeNode(Of TKey, TValue)
		Dim newNode = New KeyedTreeNode(Of TKey, TValue)(key, value)
		' Dictionary.Add throws ArgumentException when a root with an equal ID already exists, so
		' a duplicate is rejected rather than replaced.
		_rootNodes.Add(newNode.ID, newNode)
		Return newNode
	End Function
	Public Sub AddRootNode(node As KeyedTreeNode(Of TKey, TValue))
		_rootNodes.Add(node.ID, node)
	End Sub
	Public Function RemoveRootNode(ID As TKey) As KeyedTreeNode(Of TKey, TValue)
		' When the ID is absent, the function falls through and returns Nothing instead of
		' throwing.
		If _rootNodes.ContainsKey(ID) Then
			Dim node = _rootNodes(ID)
			_rootNodes.Remove(ID)
			Return node
		End If
	End Function
	Public Property PropertyCollection As Dictionary(Of String, Object)
	Default Public Property Prop(propName As String) As Object
		Get
			Dim ret As Object
			' A missing name leaves ret as Nothing, so the getter never throws; the setter adds a
			' new entry or overwrites an existing one.
			PropertyCollection.TryGetValue(propName, ret)
			Return ret
		End Get
		Set(value As Object)
			PropertyCollection(propName) = value
		End Set
	End Property
	''' <summary>
	''' returns a ready collection of children present in root
	''' </summary>
	Public ReadOnly Property RootNodes As KeyedTreeNode(Of TKey, TValue)()
		Get
			' Returns a new array, so callers can change it without touching the tree's root set.
			Return _rootNodes.Values.ToArray
		End Get
	End Property

	Public ReadOnly Property FirstNode As KeyedTreeNode(Of TKey, TValue)
		Get
			' Follows the dictionary's enumeration order and returns Nothing when there are no
			' roots.
			Return _rootNodes.Values.FirstOrDefault
		End Get
	End Property
	Public ReadOnly Property LastNode As KeyedTreeNode(Of TKey, TValue)
		Get
			Return _rootNodes.Values.LastOrDefault
		End Get
	End Property
	Public Function HasChild(ID As TKey) As Boolean
		Return _rootNodes.ContainsKey(ID)
	End Function
	''' <summary>
	''' Tests whether thereIsAtLeastOne ID ...
	''' </summary>
	Public Function HasAny(ID As TKey) As Boolean
		' Checks the root keys first with one hash lookup, then searches inside each root's
		' subtree.
		If HasChild(ID) Then Return True
		Return _rootNodes.Any(Function(__) __.Value.FindFirstById(ID) IsNot Nothing)
	End Function
	Public ReadOnly Property Count As Integer
		Get
			Return _rootNodes.Count
		End Get
	End Property
	''' <summary>
	''' Oblicza ile łącznie jest node'ów, jako suma wszystkich subtreeCount poszczególnych poddrzew
	''' </summary>
	Public ReadOnly Property TotalNodesCount As Integer
		Get
			' Adds up SubtreeCount for each root, giving 0 for an empty tree.
			Return _rootNodes.Values.Sum(Function(__) __.SubtreeCount)
		End Get
	End Property
	'''  <summary>
	'''  Returns first child (directly from root ) with matching ID
	'''  </summary>
	Public ReadOnly Property Item(ID As TKey) As KeyedTreeNode(Of TKey, TValue)
		Get
			Dim node As KeyedTreeNode(Of TKey, TValue)
			' Looks only at direct roots; a matching descendant deeper down yields Nothing.
			_rootNodes.TryGetValue(ID, node)
			Return node
		End Get
	End Property
	''' <summary>
	''' Returns first child ( directly fro root )with matching ID
	''' If no node with given ID Is found (And CreateNodeOnAccessIfNotExists Is True), Creates NEw node with given ID And ADD it to the root collection
	''' </summary>
	Public ReadOnly Property Item(ID As TKey, CreateNodeOnAccessIfNotExists As Boolean) As KeyedTreeNode(Of TKey, TValue)
		Get
			Dim node As KeyedTreeNode(Of TKey, TValue) = Me.Item(ID)
			' The created node goes through AddRootNode, so a later call with the same ID finds it
			' instead of creating another.
			If node Is Nothing AndAlso CreateNodeOnAccessIfNotExists Then
				Dim newnode = New KeyedTreeNode(Of TKey, TValue)(ID)
				AddRootNode(newnode)
				node = newnode
			End If
			Return node
		End Get
	End Property
	''' <summary>
	''' Returns first node by ID, if none is found Then return Nothing
	''' </summary>
	Public Function FindFirstByID(ID As TKey) As KeyedTreeNode(Of TKey, TValue)
		' The first hit in root enumeration order wins, so when equal IDs sit in different
		' subtrees, that order picks the result.
		For Each Child As KeyedTreeNode(Of TKey, TValue) In _rootNodes.Values
			Dim result = Child.FindFirstById(ID)
			If result IsNot Nothing Then Return result
		Next
		Return Nothing
	End Function
	''' <summary>
	''' finds all nodes in children that match given Node Value
	''' </summary>
	Public Function FindNodesByNodeValue(NodeValue As TValue) As KeyedTreeNode(Of TKey, TValue)()
		Dim resultlist As New List(Of KeyedTreeNode(Of TKey, TValue))
		For Each Child As KeyedTreeNode(Of TKey, TValue) In _rootNodes.Values
			Dim result = Child.FindNodesByNodeValue(NodeValue, True)
			' Skips Nothing or empty results; the Integer Length is read as a Boolean, true when
			' non-zero.
			If result IsNot Nothing Then If result.Length Then resultlist.AddRange(result)
		Next
		Return resultlist.ToArray()
	End Function
	''' <summary>
	''' finds all nodes in children that match given ID
	''' </summary>
	Public Function FindNodesByID(ID As TKey) As KeyedTreeNode(Of TKey, TValue)()
		Dim resultlist As New List(Of KeyedTreeNode(Of TKey, TValue))
		For Each Child As KeyedTreeNode(Of TKey, TValue) In _rootNodes.Values
			Dim result = Child.FindNodesByID(ID, True)
			If result IsNot Nothing Then If result.Length Then resultlist.AddRange(result)
		Next
		Return resultlist.ToArray()
	End Function

	Public Function FindNodesByPropValue(propValue As Object) As KeyedTreeNode(Of TKey, TValue)()
		Dim resultlist As New List(Of KeyedTreeNode(Of TKey, TValue))
		For Each Child As KeyedTreeNode(Of TKey, TValue) In _rootNodes.Values
			' Results from each root are joined in root order, as in the two searches above.
			Dim result = Child.FindNodesByPropValue(propValue)
			If result IsNot Nothing Then If result.Length Then resultlist.AddRange(result)
		Next
		Return resultlist.ToArray()
	End Function

	Public Function ICloneable_Clone() As Object Implements ICloneable.Clone
		Return Clone()
	End Function
	''' <summary>
	''' Rebuilds srcNode's children under dstNode one at a time: AddNode copies ID and Value, each
	''' property value is assigned rather than deep-copied, then recursion copies that child's own
	''' children.
	''' </summary>
	Private Sub CloningEnumerator(srcNode As KeyedTreeNode(Of TKey, TValue), dstNode As KeyedTreeNode(Of TKey, TValue))
		For Each child In srcNode
			Dim newnode = dstNode.AddNode(child.ID, child.Value)
			For Each propertyItem In child.PropertyCollection
				newnode.PropertyCollection(propertyItem.Key) = propertyItem.Value
			Next
			CloningEnumerator(child, newnode)
		Next
	End Sub
	Public Sub Clear()
		' Loops over an array snapshot, so RemoveRootNode can change the dictionary without
		' breaking the enumeration.
		For Each root In RootNodes.ToArray()
			root.Clear()
			RemoveRootNode(root.ID)
		Next
	End Sub

	Public Iterator Function IterateNodes() As IEnumerable(Of KeyedTreeNode(Of TKey, TValue))
		' Pre-order: a root is yielded before its subtree, and the Count check skips recursion for
		' leaves.
		For Each rootchild In _rootNodes.Values
			Yield rootchild
			If rootchild.Count <> 0 Then
				For Each child In IterateNodes(rootchild)
					Yield child
				Next
			End If
		Next
	End Function
	''' <summary>
	''' Yields only the descendants of startingNode, not the node itself; each level nests another
	''' iterator, so every yielded item passes up through one iterator per level of depth.
	''' </summary>
	Public Iterator Function IterateNodes(startingNode As KeyedTreeNode(Of TKey, TValue)) As IEnumerable(Of KeyedTreeNode(Of TKey, TValue))
		For Each child In startingNode
			Yield child
			If child.Count <> 0 Then
				For Each childchildren In IterateNodes(child)
					Yield childchildren

				Next
			End If
		Next
	End Function

End Class
End Namespace
