Namespace System.Collections.ObjectModel
Partial Public Class KeyedTree(Of TKey, TValue)
	' A new tree with the same key comparer, properties and nodes; values are shared, not cloned.
	Public Function Clone() As KeyedTree(Of TKey, TValue)
		Dim copy As New KeyedTree(Of TKey, TValue)(KeyComparer)
		For Each propertyItem In PropertyCollection
			copy.PropertyCollection(propertyItem.Key) = propertyItem.Value
		Next
		For Each root In RootNodes
			Dim newRoot = copy.AddRootNode(root.ID, root.Value)
			For Each propertyItem In root.PropertyCollection
				newRoot.PropertyCollection(propertyItem.Key) = propertyItem.Value
			Next
			CloningEnumerator(root, newRoot)
		Next
		Return copy
	End Function
End Class
End Namespace
