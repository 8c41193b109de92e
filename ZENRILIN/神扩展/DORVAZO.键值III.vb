' Keeps named triples of values in one ordered list that allows repeated names, and writes them
' out as line-feed-separated text. Lookup by name, add-or-set, delete by name and contains all
' scan the list from the front and act on the first entry whose name is equal. 添加 makes up a
' random name, so entries can be stored without choosing one. The ICollection members are Private
' and forward to the same list, so instances still work wherever an ICollection or For Each is
' expected.
Imports ZENRILIN.神扩展.神扩展

Namespace ZENRILIN.神扩展
Partial Public Module DORVAZO

	Partial Public NotInheritable Class DualValueEntryCollection(Of 值类型1, 值类型2)
		Implements ICollection(Of 键值II(Of 值类型1, 值类型2))

		''' <summary>
		''' These interface members are Private, so they can be reached only through an
		''' ICollection(Of 键值II) reference, and each one passes straight through to _entries.
		''' </summary>
		Private Sub Clear() Implements ICollection(Of 键值II(Of 值类型1, 值类型2)).Clear
			Me._entries.Clear()
		End Sub

		Private Function Contains(item As 键值II(Of 值类型1, 值类型2)) As Boolean Implements ICollection(Of 键值II(Of 值类型1, 值类型2)).Contains
			Return Me._entries.Contains(item)
		End Function

		Private Sub CopyTo(array() As 键值II(Of 值类型1, 值类型2), arrayIndex As Integer) Implements ICollection(Of 键值II(Of 值类型1, 值类型2)).CopyTo
			Me._entries.CopyTo(array, arrayIndex)
		End Sub

		Private Function Remove(item As 键值II(Of 值类型1, 值类型2)) As Boolean Implements ICollection(Of 键值II(Of 值类型1, 值类型2)).Remove
			Return Me._entries.Remove(item)
		End Function

		Public Function GetEnumerator() As IEnumerator(Of 键值II(Of 值类型1, 值类型2)) Implements IEnumerable(Of 键值II(Of 值类型1, 值类型2)).GetEnumerator
			Return Me._entries.GetEnumerator()
		End Function

		''' <summary>
		''' The non-generic enumerator comes from the same list, so a non-generic For Each sees the
		''' same order.
		''' </summary>
		Private Function IEnumerable_GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
			Return Me._entries.GetEnumerator()
		End Function
	End Class
	
	''' <summary>
	''' 保存的键值对，非常好用，设计用来代替C#的Dictionary类型，非常好用，可以多次添加同名主键
	''' <para>这个是3个值的键值对</para>
	''' <para>ToString返回 key=值1,值2,值3 这种格式的字符串</para>
	''' </summary>
	<Serializable()>
	Public NotInheritable Class 键值III(Of 值类型1, 值类型2, 值类型3)
		Public 键名称 As String
		Public 值 As 值类型1
		Public 值2 As 值类型2
		Public 值3 As 值类型3

		Public Overrides Function ToString() As String
			' Each value is converted with ToString, so a value that is Nothing throws; key "a"
			' with values 1, 2, 3 gives "a=1,2,3".
			Return String.Format("{0}={1},{2},{3}", 键名称, 值.ToString(), 值2.ToString(), 值3.ToString())
		End Function
	End Class
	
	''' <summary>
	''' 保存的键值对，非常好用，设计用来代替C#的Dictionary类型，非常好用，可以多次添加同名主键
	''' <para>这个是3个值的键值对</para>
	''' </summary>
	<Serializable()>
	Partial Public NotInheritable Class TripleEntryCollection(Of 值类型1, 值类型2, 值类型3)
		Implements ICollection(Of 键值III(Of 值类型1, 值类型2, 值类型3))

		''' <summary>
		''' This is the only store: it keeps insertion order, allows repeated names, and is handed
		''' out as-is by 键值列表.
		''' </summary>
		Private ReadOnly _items As List(Of 键值III(Of 值类型1, 值类型2, 值类型3))

		Sub New()
			Me._items = New List(Of 键值III(Of 值类型1, 值类型2, 值类型3))()
		End Sub

		Public Function 生成树结构(Optional 限制到级别 As Integer = -1) As List(Of 神扩展.字典项节点)
			' Passes this collection and the level limit, which defaults to -1, to the shared
			' module function.
			Return 神扩展.生成树结构(Me, 限制到级别)
		End Function


		Public Sub AddRange(Obj As TripleEntryCollection(Of 值类型1, 值类型2, 值类型3))
			' ToArray copies Obj first, so passing this same collection appends a snapshot of its
			' entries.
			Me._items.AddRange(Obj.ToArray())
		End Sub 


		Public Overrides Function ToString() As String
			' Gives the same text as 输出字符串(): one entry per line, joined by a single line feed.
			Return Me._items.合并成字符串(Function(x) x.ToString(), vbLf) '这里特殊处理，生成文件时用，所以用回车换行
		End Function

		''' <summary>
		''' 生成 key=值1,值2,值3 格式的字符串(如果存在=符号，需要自己根据情况处理)，以性能为第一,所以没有考虑替换=号
		''' </summary>
		''' <returns></returns>
		Public Function 输出字符串() As String
			Return Me._items.合并成字符串(Function(x) x.ToString(), vbLf)
		End Function

		Public Function 输出字符串(分割符 As String, Optional 包含键名称 As Boolean = True) As String
			' With separator ";" and entry "k" holding 1, 2, 3, the line is "k;1;2;3", or "1;2;3"
			' when the name is left out.
			If Not 包含键名称 Then
				Return Me._items.合并成字符串(Function(x) x.值.ToString() & 分割符 & x.值2.ToString() & 分割符 & x.值3.ToString(), vbLf)
			Else
				Return Me._items.合并成字符串(Function(x) x.键名称 & 分割符 & x.值.ToString() & 分割符 & x.值2.ToString() & 分割符 & x.值3.ToString(), vbLf)
			End If
		End Function

		Default Public Property 项(键名称 As String) As 键值III(Of 值类型1, 值类型2, 值类型3)
			Get
				' Returns the first entry with an equal name, or Nothing when no entry matches.
				For Each kv In Me._items
					If kv.键名称 = 键名称 Then
						Return kv
					End If
				Next
				Return Nothing
			End Get
			Set(value As 键值III(Of 值类型1, 值类型2, 值类型3))

			End Set
		End Property
		''' <summary>
		''' 以列表的形式获取所有键值
		''' </summary>
		''' <returns></returns>
		Public ReadOnly Property 键值列表() As List(Of 键值III(Of 值类型1, 值类型2, 值类型3))
			Get
				' This is the live list, so callers who change it change the collection.
				Return Me._items
			End Get
		End Property

		''' <summary>
		''' 添加或设置一个键值对
		''' </summary>
		''' <param name="键名称"></param>
		''' <param name="值1"></param>
		''' <param name="值2"></param>
		''' <param name="值3"></param>
		''' <returns></returns>
		Public Function 添加或设置(键名称 As String, 值1 As 值类型1, 值2 As 值类型2, 值3 As 值类型3) As 键值III(Of 值类型1, 值类型2, 值类型3)
			' Only the first entry with this name is updated; other entries with the same name,
			' added through 添加 or Add, are left unchanged.
			Dim oo As 键值III(Of 值类型1, 值类型2, 值类型3) = 项(键名称)

			If oo IsNot Nothing Then
				oo.值 = 值1
				oo.值2 = 值2
				oo.值3 = 值3
			Else
				oo = New 键值III(Of 值类型1, 值类型2, 值类型3)()
				oo.键名称 = 键名称
				oo.值 = 值1
				oo.值2 = 值2
				oo.值3 = 值3
				Me._items.Add(oo)
			End If
			Return oo
		End Function

		Public Function 添加(值1 As 值类型1, 值2 As 值类型2, 值3 As 值类型3) As 键值III(Of 值类型1, 值类型2, 值类型3)
			' A GUID without hyphens is a 32-character name that is not expected to repeat.
			Dim key As String = Guid.NewGuid().ToString().Replace("-", "")
			Dim oo As New 键值III(Of 值类型1, 值类型2, 值类型3)
			oo.键名称 = key
			oo.值 = 值1
			oo.值2 = 值2
			oo.值3 = 值3
			Me._items.Add(oo)
			Return oo
		End Function

		Public Sub 删除(键名称 As String)
			' Only the first match is removed; Exit For is needed because going on with For Each
			' after Remove throws InvalidOperationException.
			For Each kv In Me._items
				If kv.键名称 = 键名称 Then
					Me._items.Remove(kv)
					Exit For
				End If
			Next
		End Sub

		Public Sub 删除(满足条件 As Func(Of 键值III(Of 值类型1, 值类型2, 值类型3), Boolean))
			' Going from the end means RemoveAt never moves an entry that has not been checked
			' yet; with three entries, removing index 2 leaves indexes 0 and 1 where they were.
			For x = Me._items.Count - 1 To 0 Step -1
				Dim kv As 键值III(Of 值类型1, 值类型2, 值类型3) = Me._items(x)
				If 满足条件(kv) Then Me._items.RemoveAt(x)
			Next
		End Sub

		''' <summary>
		''' 键值数量
		''' </summary>
		''' <returns></returns>
		Public ReadOnly Property 数量() As Integer
			Get
				Return Me._items.Count
			End Get
		End Property

		''' <summary>
		''' Same value as 数量, but reachable only through the interface.
		''' </summary>
		Private ReadOnly Property Count() As Integer Implements ICollection(Of 键值III(Of 值类型1, 值类型2, 值类型3)).Count
			Get
				Return Me._items.Count
			End Get
		End Property


		Private ReadOnly Property IsReadOnly() As Boolean Implements ICollection(Of 键值III(Of 值类型1, 值类型2, 值类型3)).IsReadOnly
			Get
				Return False
			End Get
		End Property

		Public Sub 清空()
			Me._items.Clear()
		End Sub

		''' <summary>
		''' 是否包含指定键名称
		''' </summary>
		''' <param name="键名称"></param>
		''' <returns></returns>
		Public Function 包含(键名称 As String) As Boolean
			For Each kv In Me._items
				If kv.键名称 = 键名称 Then Return True
			Next
			Return False
		End Function

		''' <summary>
		''' 查询是否满足更们条件的成员
		''' </summary>
		''' <param name="满足条件"></param>
		''' <returns></returns>
		Public Function 包含(满足条件 As Func(Of 键值III(Of 值类型1, 值类型2, 值类型3), Boolean)) As Boolean
			For Each kv In Me._items
				If 满足条件(kv) Then Return True
			Next
			Return False
		End Function

		''' <summary>
		''' Returns a new list in collection order that holds the same entry objects, so changing an
		''' entry in it changes the collection.
		''' </summary>
		Public Function 提取键值(满足条件 As Func(Of 键值III(Of 值类型1, 值类型2, 值类型3), Boolean)) As List(Of 键值III(Of 值类型1, 值类型2, 值类型3))
			Dim lst2 = New List(Of 键值III(Of 值类型1, 值类型2, 值类型3))()
			For Each kv In Me._items
				If 满足条件(kv) Then lst2.Add(kv)
			Next
			Return lst2
		End Function

		Public Function 提取键名称(满足条件 As Func(Of 键值III(Of 值类型1, 值类型2, 值类型3), Boolean)) As List(Of String)
			Dim lst2 = New List(Of String)()
			For Each kv In Me._items
				If 满足条件(kv) Then lst2.Add(kv.键名称)
			Next
			Return lst2
		End Function

		''' <summary>
		''' Appends without checking the name, so repeated names or a name of Nothing can get in.
		''' </summary>
		Private Sub Add(ByVal item As 键值III(Of 值类型1, 值类型2, 值类型3)) Implements ICollection(Of 键值III(Of 值类型1, 值类型2, 值类型3)).Add
			Me._items.Add(item)
		End Sub

		Private Sub Clear() Implements ICollection(Of 键值III(Of 值类型1, 值类型2, 值类型3)).Clear
			Me._items.Clear()
		End Sub

		Private Function Contains(ByVal item As 键值III(Of 值类型1, 值类型2, 值类型3)) As Boolean Implements ICollection(Of 键值III(Of 值类型1, 值类型2, 值类型3)).Contains
			Return Me._items.Contains(item)
		End Function

		Private Sub CopyTo(ByVal array() As 键值III(Of 值类型1, 值类型2, 值类型3), ByVal arrayIndex As Integer) Implements ICollection(Of 键值III(Of 值类型1, 值类型2, 值类型3)).CopyTo
			Me._items.CopyTo(array, arrayIndex)
		End Sub

		Private Function Remove(ByVal item As 键值III(Of 值类型1, 值类型2, 值类型3)) As Boolean Implements ICollection(Of 键值III(Of 值类型1, 值类型2, 值类型3)).Remove
			Return Me._items.Remove(item)
		End Function

		Public Function GetEnumerator() As IEnumerator(Of 键值III(Of 值类型1, 值类型2, 值类型3)) Implements IEnumerable(Of 键值III(Of 值类型1, 值类型2, 值类型3)).GetEnumerator
			Return Me._items.GetEnumerator()
		End Function

		Public Function IEnumerable_GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
			Return Me._items.GetEnumerator()
		End Function
	End Class
End Module
End Namespace
