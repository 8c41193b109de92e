' Keeps an ordered list of named five-value records and lets callers look them up, update, add,
' remove and filter them by key name or predicate. 键值V is the record; it is a mutable class, so a
' record returned by a lookup or by 添加或设置 is the same object held in the list, and editing it
' changes the table. FiveValueTable wraps a private List and searches keys linearly, taking the
' first match, so when a key is stored twice only its earliest entry is ever found. The
' ICollection members are implemented privately and are reached only through the interface, while
' GetEnumerator is public so For Each works directly on the table.
Namespace ZENRILIN.神扩展
Partial Public Module DORVAZO

    <Serializable>
    Public NotInheritable Class 键值V(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5)
        ''' <summary>
        ''' Used as the lookup key by the table; nothing here stops two records sharing a name.
        ''' </summary>
        Public 键名称 As String
        Public 值 As 值类型1
        Public 值2 As 值类型2
        Public 值3 As 值类型3
        Public 值4 As 值类型4
        Public 值5 As 值类型5

        ''' <summary>
        ''' Concatenates the key, "=" and the five values with no separator between the values. A
        ''' reference-type value left as Nothing makes this throw.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return String.Concat(键名称, "=", 值.ToString, 值2.ToString, 值3.ToString, 值4.ToString, 值5.ToString)
        End Function

    End Class

    <Serializable>
    Partial Public NotInheritable Class FiveValueTable(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5)
        Implements ICollection(Of 键值V(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5))

        ''' <summary>
        ''' The single store behind every member; insertion order is kept and duplicates are
        ''' allowed.
        ''' </summary>
        Private ReadOnly _items As List(Of 键值V(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5))
        Public Sub New()
            _items = New List(Of 键值V(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5))
        End Sub

        ''' <summary>
        ''' Delegates to the module-level 生成树结构. The default of -1 is passed through unchanged.
        ''' </summary>
        Public Function 生成树结构(Optional 限制到级别 As Integer = -1) As List(Of 字典项节点)
            Return 神扩展.生成树结构(Me, 限制到级别)
        End Function
        ''' <summary>
        ''' Appends the other table's records as shared references, not copies, so both tables then
        ''' point to the same objects.
        ''' </summary>
        Public Sub AddRange(Obj As FiveValueTable(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5))
            _items.AddRange(Obj.ToArray)
        End Sub
        Public Overrides Function ToString() As String
            Return 神扩展.合并成字符串(_items, Function(x) x.ToString)
        End Function
        ''' <summary>
        ''' Gives the same text as ToString.
        ''' </summary>
        Public Function 输出字符串() As String
            Return 神扩展.合并成字符串(_items, Function(x) x.ToString)
        End Function

        ''' <summary>
        ''' Joins 键名称 and 值 through 值4 with the given separator; 值5 is not written. Each record's
        ''' text is then merged by 合并成字符串.
        ''' </summary>
        Public Function 输出字符串(分割符 As String, Optional 包含键名称 As Boolean = True) As String

            Dim 结果 As String

            If 包含键名称 Then
                结果 = 神扩展.合并成字符串(_items, Function(x) String.Concat(x.键名称, 分割符, x.值, 分割符, x.值2, 分割符, x.值3, 分割符, x.值4))
            Else
                结果 = 神扩展.合并成字符串(_items, Function(x) String.Concat(x.值, 分割符, x.值2, 分割符, x.值3, 分割符, x.值4))
            End If

            Return 结果
        End Function

        ''' <summary>
        ''' Returns the first record whose key equals the name, or Nothing when none matches.
        ''' </summary>
        Default Public Property 项(键名称 As String) As 键值V(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5)
            Get
                Dim 结果 As 键值V(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5) = Nothing
                For Each E In _items
                    If E.键名称 = 键名称 Then
                        结果 = E
                        Exit For
                    End If
                Next

                Return 结果
            End Get
            Set(value As 键值V(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5))
                For Each _Item In _items
                    With _Item
                        If .键名称 = 键名称 Then
                        End If
                    End With
                Next
            End Set
        End Property
        ''' <summary>
        ''' Hands out the live internal list, so adding to or removing from it changes the table
        ''' itself.
        ''' </summary>
        Public ReadOnly Property 键值列表 As List(Of 键值V(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5))
            Get
                Return _items
            End Get
        End Property

        ''' <summary>
        ''' Updates the first record with this key in place, or appends a new one. For example,
        ''' calling it twice with key "a" leaves one record that holds the second call's values.
        ''' </summary>
        Public Function 添加或设置(键名称 As String, 值1 As 值类型1, 值2 As 值类型2, 值3 As 值类型3, 值4 As 值类型4, 值5 As 值类型5) As 键值V(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5)
            Dim 结果 = 项(键名称)
            If 结果 IsNot Nothing Then
                With 结果
                    .值 = 值1
                    .值2 = 值2
                    .值3 = 值3
                    .值4 = 值4
                    .值5 = 值5
                End With
            Else
                结果 = New 键值V(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5)
                结果.键名称 = 键名称
                结果.值 = 值1
                结果.值2 = 值2
                结果.值3 = 值3
                ' The list stores a reference, so setting 值4 and 值5 after Add still shows up in
                ' the stored record.
                _items.Add(结果)
                结果.值4 = 值4
                结果.值5 = 值5
            End If

            Return 结果
        End Function
        Public Function 添加(值1 As 值类型1, 值2 As 值类型2, 值3 As 值类型3, 值4 As 值类型4, 值5 As 值类型5) As 键值V(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5)
            ' The key comes from the string form of a new Tick rather than from the caller, so the
            ' returned record's 键名称 is the only way to find this entry by key later.
            Dim 键名称 As String = Replace((New Tick).ToString, "1706", "")
            Dim 结果 As New 键值V(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5)
            结果.键名称 = 键名称
            结果.值 = 值1
            结果.值2 = 值2
            结果.值3 = 值3
            结果.值4 = 值4
            结果.值5 = 值5
            _items.Add(结果)
            Return 结果
        End Function

        ''' <summary>
        ''' Removes only the first record with this key; later duplicates remain. An unknown key
        ''' does nothing.
        ''' </summary>
        Public Sub 删除(键名称 As String)
            Dim 结果 As 键值V(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5) = Nothing
            For Each E In _items
                If E.键名称 = 键名称 Then
                    结果 = E
                    Exit For
                End If
            Next

            If 结果 Is Nothing Then Exit Sub

            _items.Remove(结果)

        End Sub
        Public Sub 删除(满足条件 As Func(Of 键值V(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5), Boolean))
            ' Walks from the end so that RemoveAt does not shift records that have not been
            ' visited yet. With [a,b,c], removing index 2 and then index 1 leaves [a].
            For i = _items.Count - 1 To 0 Step -1
                With _items(i)
                    If 满足条件(_items(i)) Then
                        _items.RemoveAt(i)
                    End If
                End With
            Next
        End Sub
        Public ReadOnly Property 数量 As Integer
            Get
                Return _items.Count
            End Get
        End Property

        ''' <summary>
        ''' Private so that callers see the Count only through 数量 or through an ICollection
        ''' reference.
        ''' </summary>
        Private ReadOnly Property 数量2 As Integer Implements ICollection(Of 键值V(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5)).Count
            Get
                Return _items.Count
            End Get
        End Property

        Private ReadOnly Property IsReadOnly As Boolean Implements ICollection(Of 键值V(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5)).IsReadOnly
            Get
                Return False
            End Get
        End Property
        Public Sub 清空()
            _items.Clear()
        End Sub
        ''' <summary>
        ''' Uses the same first-match rule as 项, so it is True exactly when 项 would return a record.
        ''' </summary>
        Public Function 包含(键名称 As String) As Boolean
            Dim 返回值 As Boolean = False
            For Each E In _items
                If E.键名称 = 键名称 Then
                    返回值 = True
                    Exit For
                End If
            Next
            Return 返回值
        End Function

        Public Function 包含(满足条件 As Func(Of 键值V(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5), Boolean)) As Boolean
            Dim 返回值 As Boolean = False
            For Each E In _items
                If 满足条件(E) Then
                    返回值 = True
                    Exit For
                End If
            Next
            Return 返回值
        End Function

        ''' <summary>
        ''' Returns a new list of matching records in stored order. The records themselves are
        ''' shared with the table.
        ''' </summary>
        Public Function 提取键值(满足条件 As Func(Of 键值V(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5), Boolean)) As List(Of 键值V(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5))

            Dim 结果 As New List(Of 键值V(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5))

            For Each E In _items
                If 满足条件(E) Then
                    结果.Add(E)
                End If
            Next

            Return 结果
        End Function

        Public Function 提取键名称(满足条件 As Func(Of 键值V(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5), Boolean)) As List(Of String)

            Dim 结果 As New List(Of String)

            For Each E In _items
                If 满足条件(E) Then
                    结果.Add(E.键名称)
                End If
            Next

            Return 结果
        End Function

        ''' <summary>
        ''' Unlike 添加或设置, this adds without checking for an existing key, so duplicates can come in
        ''' through the interface.
        ''' </summary>
        Private Sub Add(item As 键值V(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5)) Implements ICollection(Of 键值V(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5)).Add
            _items.Add(item)
        End Sub

        Private Sub Clear() Implements ICollection(Of 键值V(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5)).Clear
            _items.Clear()
        End Sub

        Private Function Contains(item As 键值V(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5)) As Boolean Implements ICollection(Of 键值V(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5)).Contains
            Return _items.Contains(item)
        End Function

        Private Sub CopyTo(array() As 键值V(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5), arrayIndex As Integer) Implements ICollection(Of 键值V(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5)).CopyTo
            _items.CopyTo(array, arrayIndex)
        End Sub

        Private Function Remove(item As 键值V(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5)) As Boolean Implements ICollection(Of 键值V(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5)).Remove
            Return _items.Remove(item)
        End Function

        ''' <summary>
        ''' Hands out the List's own enumerator, so changing the table while enumerating it throws.
        ''' </summary>
        Public Function GetEnumerator() As IEnumerator(Of 键值V(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5)) Implements IEnumerable(Of 键值V(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5)).GetEnumerator
            Return _items.GetEnumerator
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _items.GetEnumerator
        End Function

    End Class

End Module
End Namespace
