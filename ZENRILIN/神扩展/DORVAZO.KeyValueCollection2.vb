' Exposes a ten-type-parameter collection of 键值X entries as an ICollection, with every member
' forwarding to the shared _items store. Two filter methods walk _items in its enumeration order,
' test each entry with a caller predicate, and return a new list of the matching entries or of
' their key names. The mutating members are private interface implementations, so callers reach
' them only through an ICollection reference.
Namespace ZENRILIN.神扩展
Partial  Module DORVAZO
	Partial Public NotInheritable Class KeyValueCollection2(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9, 值类型10)
		Implements ICollection(Of 键值X(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9, 值类型10))

		''' <summary>
		''' 根据条件搜索键值
		''' </summary>
		Public Function 提取键值(满足条件 As Func(Of 键值X(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9, 值类型10), Boolean)) As List(Of 键值X(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9, 值类型10))
			' A fresh list is built on each call, so changing the result never changes the
			' collection; when nothing matches, an empty list comes back.
			Dim nLst As New List(Of 键值X(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9, 值类型10))
			For Each x In _items
				' The predicate runs once per entry; with no entries it is never invoked.
				If 满足条件(x) Then nLst.Add(x)
			Next
			Return nLst
		End Function
		''' <summary>
		''' 根据条件搜索键值
		''' </summary>
		Public Function 提取键名称(满足条件 As Func(Of 键值X(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9, 值类型10), Boolean)) As List(Of String)
			Dim nLst As New List(Of String)
			For Each x In _items
				' Only 键名称 is kept, so two matching entries with the same name both appear.
				If 满足条件(x) Then nLst.Add(x.键名称)
			Next
			Return nLst
		End Function
		Private Sub Add(ByVal item As 键值X(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9, 值类型10)) Implements ICollection(Of 键值X(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9, 值类型10)).Add
			_items.Add(item)
		End Sub
		Private Sub Clear() Implements ICollection(Of 键值X(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9, 值类型10)).Clear
			_items.Clear()
		End Sub
		Private Function Contains(ByVal item As 键值X(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9, 值类型10)) As Boolean Implements ICollection(Of 键值X(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9, 值类型10)).Contains
			Return _items.Contains(item)
		End Function
		Private Sub CopyTo(ByVal array() As 键值X(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9, 值类型10), ByVal arrayIndex As Integer) Implements ICollection(Of 键值X(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9, 值类型10)).CopyTo
			_items.CopyTo(array, arrayIndex)
		End Sub
		Private Function Remove(ByVal item As 键值X(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9, 值类型10)) As Boolean Implements ICollection(Of 键值X(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9, 值类型10)).Remove
			Return _items.Remove(item)
		End Function
		''' <summary>
		''' This is public, so For Each works directly on the class; the non-generic version below
		''' returns the same enumerator from _items.
		''' </summary>
		Public Function GetEnumerator() As IEnumerator(Of 键值X(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9, 值类型10)) Implements IEnumerable(Of 键值X(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9, 值类型10)).GetEnumerator
			Return _items.GetEnumerator
		End Function
		Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
			Return _items.GetEnumerator
		End Function
	End Class
End Module
End Namespace
