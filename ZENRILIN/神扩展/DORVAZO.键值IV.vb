' Keeps named records that each carry four typed values, held in one list in insertion order and
' looked up by a linear scan of the key string. Key lookups go through the default property, which
' 添加或设置 builds on, while 包含 and 删除 scan the list the same way, and 添加 makes up its own key from a
' new GUID. Nothing stops duplicate keys, so every key-based lookup, test or removal acts on the
' first match only. The ICollection members are private and reach the same list only through an
' interface reference. Entry objects are handed out by reference, so changing a returned entry
' changes the stored one.
Imports ZENRILIN.神扩展

Namespace ZENRILIN.神扩展

    Partial Public Module DORVAZO

        <Serializable>
        Public NotInheritable Class 键值IV(Of 值类型1, 值类型2, 值类型3, 值类型4)
            Public 键名称 As String
            Public 值 As 值类型1
            Public 值2 As 值类型2
            Public 值3 As 值类型3
            Public 值4 As 值类型4


            ''' <summary>
            ''' Produces key and values joined by colon and arrows, for example key "a" with values
            ''' 1, 2, 3, 4 gives "a:1=&gt;2=&gt;3=&gt;4".
            ''' </summary>
            Public Overrides Function ToString() As String
                Return String.Format("{0}:{1}=>{2}=>{3}=>{4}", 键名称, 值.ToString, 值2.ToString, 值3.ToString, 值4.ToString)
            End Function

        End Class

        ''' <summary>
        ''' 一个集合List(键名称,值类型,值类型2,值类型3,值类型4)
        ''' </summary>
        <Serializable>
        Partial Public NotInheritable Class QuadEntryCollection(Of 值类型1, 值类型2, 值类型3, 值类型4)
            Implements ICollection(Of 键值IV(Of 值类型1, 值类型2, 值类型3, 值类型4))
            ''' <summary>
            ''' The single store for every entry; its order is the order in which entries were
            ''' added.
            ''' </summary>
            Private ReadOnly _entries As List(Of 键值IV(Of 值类型1, 值类型2, 值类型3, 值类型4))
            Public Sub New()
                _entries = New List(Of 键值IV(Of 值类型1, 值类型2, 值类型3, 值类型4))
            End Sub


            ''' <summary>
            ''' 尝试将键名称解析成字典节点树的【基本属性】
            ''' </summary>
            Public Function 生成树结构(Optional 限制到级别 As Integer = -1) As List(Of 神扩展.字典项节点)
                ' Passes this collection and the level limit on unchanged, so the default of -1
                ' reaches the module-level routine as is.
                Return 神扩展.生成树结构(Me, 限制到级别)
            End Function
            Public Overloads Sub AddRange(Obj As QuadEntryCollection(Of 值类型1, 值类型2, 值类型3, 值类型4))
                ' No duplicate-key check is made, and the entries are added by reference, so both
                ' collections then share the same entry objects.
                _entries.AddRange(Obj.ToArray)
            End Sub

            ''' <summary>
            ''' 转换为字符串
            ''' </summary>
            Public Overrides Function ToString() As String
                ' Same layout as the entry's own ToString, but the values go straight to
                ' String.Format, which writes a Nothing value as empty text.
                Return _entries.合并成字符串(Function(ff) String.Format("{0}:{1}=>{2}=>{3}=>{4}", ff.键名称, ff.值, ff.值2, ff.值3, ff.值4))
            End Function

            ''' <summary>
            ''' 转换为字符串
            ''' </summary>
            Public Function 输出字符串() As String
                Return _entries.合并成字符串(Function(ff) ff.ToString)
            End Function
            ''' <summary>
            ''' 转换为字符串
            ''' </summary>
            Public Function 输出字符串(ByVal 分割符 As String, Optional 包含键名称 As Boolean = True) As String
                Dim txt As String
                If 包含键名称 Then
                    ' With separator "," an entry with key "k" and values 1, 2, 3, 4 yields
                    ' "k,1,2,3,4".
                    txt = _entries.合并成字符串(Function(ff) String.Format("{0}{1}{2}{3}{4}{5}{6}{7}{8}", ff.键名称, 分割符, ff.值, 分割符, ff.值2, 分割符, ff.值3, 分割符, ff.值4))
                Else
                    ' Without the key the same entry yields "1,2,3,4".
                    txt = _entries.合并成字符串(Function(ff) String.Format("{0}{1}{2}{3}{4}{5}{6}", ff.值, 分割符, ff.值2, 分割符, ff.值3, 分割符, ff.值4))
                End If
                Return txt
            End Function

            ''' <summary>
            ''' 查找元素。未找到时返回空引用。
            ''' </summary>
            Default Public Overloads Property 项(ByVal 键名称 As String) As 键值IV(Of 值类型1, 值类型2, 值类型3, 值类型4)
                Get
                    ' Linear scan returning the first entry whose key matches; an empty collection
                    ' or a missing key gives Nothing.
                    For Each v In _entries
                        If v.键名称 = 键名称 Then Return v
                    Next
                    Return Nothing
                End Get
                Set(value As 键值IV(Of 值类型1, 值类型2, 值类型3, 值类型4))
                    For Each v In _entries
                        If v.键名称 = 键名称 Then
                        End If
                    Next
                End Set
            End Property
            ''' <summary>
            ''' 返回内部所有键值对的一个列表
            ''' </summary>
            ReadOnly Property 键值列表 As List(Of 键值IV(Of 值类型1, 值类型2, 值类型3, 值类型4))
                Get
                    ' Returns the internal list itself, not a copy, so adding or removing through
                    ' it changes this collection directly.
                    Return _entries
                End Get
            End Property

            ''' <summary>
            ''' 查找元素，如果不存在则自动添加。
            ''' </summary>
            Public Function 添加或设置(ByVal 键名称 As String, ByVal 值1 As 值类型1, ByVal 值2 As 值类型2, ByVal 值3 As 值类型3, ByVal 值4 As 值类型4) As 键值IV(Of 值类型1, 值类型2, 值类型3, 值类型4)
                ' Reuses the default property lookup; an existing entry is updated in place,
                ' keeping its position, so references held elsewhere see the new values.
                Dim Value = Me(键名称)
                If Value IsNot Nothing Then
                    Value.值 = 值1
                    Value.值2 = 值2
                    Value.值3 = 值3
                    Value.值4 = 值4
                Else
                    Value = New 键值IV(Of 值类型1, 值类型2, 值类型3, 值类型4)
                    Value.键名称 = 键名称
                    Value.值 = 值1
                    Value.值2 = 值2
                    Value.值3 = 值3
                    Value.值4 = 值4
                    _entries.Add(Value)

                End If
                Return Value
            End Function

            ''' <summary>
            ''' 添加一个键值对 并返回该键值对
            ''' </summary>
            Public Function 添加(ByVal 值1 As 值类型1, ByVal 值2 As 值类型2, ByVal 值3 As 值类型3, ByVal 值4 As 值类型4) As 键值IV(Of 值类型1, 值类型2, 值类型3, 值类型4)
                ' A GUID string is 36 characters; removing the 4 dashes leaves a 32-character hex
                ' key. The key is not checked against existing ones.
                Dim 键名称 As String = Guid.NewGuid.ToString.Replace("-", "")
                Dim 新项 As New 键值IV(Of 值类型1, 值类型2, 值类型3, 值类型4)
                新项.键名称 = 键名称
                新项.值 = 值1
                新项.值2 = 值2
                新项.值3 = 值3
                新项.值4 = 值4

                _entries.Add(新项)
                Return 新项
            End Function

            ''' <summary>
            ''' 删除
            ''' </summary>
            Public Sub 删除(ByVal 键名称 As String)
                ' Only the first matching entry is removed, and the method leaves right after
                ' Remove so the For Each never continues over the changed list.
                For Each v In _entries
                    If v.键名称 = 键名称 Then
                        _entries.Remove(v)
                        Exit Sub
                    End If
                Next
            End Sub

            ''' <summary>
            ''' 删除符合条件的项
            ''' </summary>
            Public Sub 删除(ByVal 满足条件 As Func(Of 键值IV(Of 值类型1, 值类型2, 值类型3, 值类型4), Boolean))
                ' Walks backward so RemoveAt never shifts an unvisited entry: with [A, B, C],
                ' removing B at index 1 moves C to index 1, which was already checked.
                For i = _entries.Count - 1 To 0 Step -1
                    Dim entry = _entries(i)
                    If 满足条件(entry) Then
                        _entries.RemoveAt(i)
                    End If
                Next
            End Sub

            ''' <summary>
            ''' 数量
            ''' </summary>
            ReadOnly Property 数量 As Integer
                Get
                    Return _entries.Count
                End Get
            End Property

            ''' <summary>
            ''' 返回集合中所包含的元素
            ''' </summary>
            Private ReadOnly Property Count As Integer Implements ICollection(Of 键值IV(Of 值类型1, 值类型2, 值类型3, 值类型4)).Count
                Get
                    Return _entries.Count
                End Get
            End Property

            ''' <summary>
            ''' 该集合是否支持只读
            ''' </summary>
            Private ReadOnly Property IsReadOnly As Boolean Implements ICollection(Of 键值IV(Of 值类型1, 值类型2, 值类型3, 值类型4)).IsReadOnly
                Get
                    ' The collection always allows changes through the interface.
                    Return False
                End Get
            End Property

            ''' <summary>
            ''' 清空
            ''' </summary>
            Public Sub 清空()
                _entries.Clear()
            End Sub

            ''' <summary>
            ''' 是否包含指定的项
            ''' </summary>
            Public Function 包含(ByVal 键名称 As String) As Boolean
                For Each v In _entries
                    If v.键名称 = 键名称 Then Return True
                Next
                Return False
            End Function
            ''' <summary>
            ''' 是否包含指定的项
            ''' </summary>
            Public Function 包含(ByVal 满足条件 As Func(Of 键值IV(Of 值类型1, 值类型2, 值类型3, 值类型4), Boolean)) As Boolean
                ' Stops at the first entry for which the predicate returns True.
                For Each v In _entries
                    If 满足条件(v) Then Return True
                Next
                Return False
            End Function


            ''' <summary>
            ''' 提取符合条件的键值对。
            ''' </summary>
            Public Function 提取键值(ByVal 满足条件 As Func(Of 键值IV(Of 值类型1, 值类型2, 值类型3, 值类型4), Boolean)) As List(Of 键值IV(Of 值类型1, 值类型2, 值类型3, 值类型4))
                提取键值 = New List(Of 键值IV(Of 值类型1, 值类型2, 值类型3, 值类型4))
                ' The returned list is new, but it holds the same entry objects as the collection.
                For Each v In _entries
                    If 满足条件(v) Then 提取键值.Add(v)
                Next
            End Function

            ''' <summary>
            ''' 提取符合条件的键名称。
            ''' </summary>
            Public Function 提取键名称(ByVal 满足条件 As Func(Of 键值IV(Of 值类型1, 值类型2, 值类型3, 值类型4), Boolean)) As List(Of String)
                提取键名称 = New List(Of String)
                For Each v In _entries
                    If 满足条件(v) Then 提取键名称.Add(v.键名称)
                Next
            End Function


            ''' <summary>
            ''' Appends without the key check done by 添加或设置, so a duplicate key can be stored this
            ''' way.
            ''' </summary>
            Private Sub Add(item As 键值IV(Of 值类型1, 值类型2, 值类型3, 值类型4)) Implements ICollection(Of 键值IV(Of 值类型1, 值类型2, 值类型3, 值类型4)).Add
                _entries.Add(item)
            End Sub

            Private Sub Clear() Implements ICollection(Of 键值IV(Of 值类型1, 值类型2, 值类型3, 值类型4)).Clear
                _entries.Clear()
            End Sub

            Private Function Contains(item As 键值IV(Of 值类型1, 值类型2, 值类型3, 值类型4)) As Boolean Implements ICollection(Of 键值IV(Of 值类型1, 值类型2, 值类型3, 值类型4)).Contains
                ' Since 键值IV does not override Equals, this is reference equality: a different
                ' object with the same key and values is not found.
                Return _entries.Contains(item)
            End Function

            Private Sub CopyTo(array() As 键值IV(Of 值类型1, 值类型2, 值类型3, 值类型4), arrayIndex As Integer) Implements ICollection(Of 键值IV(Of 值类型1, 值类型2, 值类型3, 值类型4)).CopyTo
                _entries.CopyTo(array, arrayIndex)
            End Sub

            ''' <summary>
            ''' Also matches by reference and removes only the first occurrence of that object.
            ''' </summary>
            Private Function Remove(item As 键值IV(Of 值类型1, 值类型2, 值类型3, 值类型4)) As Boolean Implements ICollection(Of 键值IV(Of 值类型1, 值类型2, 值类型3, 值类型4)).Remove
                Return _entries.Remove(item)
            End Function


            ''' <summary>
            ''' Lets For Each walk the entries in insertion order; adding or removing entries during
            ''' that walk makes the list enumerator throw InvalidOperationException.
            ''' </summary>
            Public Function GetEnumerator() As IEnumerator(Of 键值IV(Of 值类型1, 值类型2, 值类型3, 值类型4)) Implements IEnumerable(Of 键值IV(Of 值类型1, 值类型2, 值类型3, 值类型4)).GetEnumerator
                Return _entries.GetEnumerator
            End Function

            Private Function IEnumerable_GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
                Return _entries.GetEnumerator
            End Function


        End Class

    End Module

End Namespace
