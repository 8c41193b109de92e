' Generic record types that pair a string key with several typed values, and collections that hold
' such records in a private list named _entries. Appending, lookups and removals walk that list in
' insertion order, by key or by a caller-supplied predicate. 添加 builds its record's key from a new
' GUID string and hands the record back to the caller. The ICollection members are implemented
' privately and act on the same list as the public methods. Text output and tree building for the
' eight-value collection are passed to module-level functions.
Namespace ZENRILIN.神扩展
Partial Public Module DORVAZO
    Partial Public NotInheritable Class KeyValueCollection7(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7)
        Implements ICollection(Of 键值VII(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7))

        ''' <summary>
        ''' Fills a new record with the seven values, appends it to the end of the list and returns
        ''' it, so the caller gets the generated key from the result.
        ''' </summary>
        Public Function 添加(值1 As 值类型1, 值2 As 值类型2, 值3 As 值类型3, 值4 As 值类型4, 值5 As 值类型5, 值6 As 值类型6, 值7 As 值类型7) As 键值VII(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7)
            ' The key is the text of a new GUID with a fixed substring removed.
            Dim 新键名称 As String = Guid.NewGuid().ToString().Replace("UNREADABLE_STRING", "")
            Dim 项 As New 键值VII(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7)
            项.键名称 = 新键名称
            项.值 = 值1
            项.值2 = 值2
            项.值3 = 值3
            项.值4 = 值4
            项.值5 = 值5
            项.值6 = 值6
            项.值7 = 值7
            _entries.Add(项)
            Return 项
        End Function

        ''' <summary>
        ''' Only the first entry whose key matches is removed; an unknown key leaves the list
        ''' unchanged.
        ''' </summary>
        Public Sub 删除(键名称 As String)
            For Each 项 As 键值VII(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7) In _entries
                If 项.键名称 = 键名称 Then
                    ' Leaving right after Remove keeps the For Each from moving on over a changed
                    ' list, which would throw InvalidOperationException.
                    _entries.Remove(项)
                    Exit Sub
                End If
            Next
        End Sub

        Public Sub 删除(满足条件 As Func(Of 键值VII(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7), Boolean))
            ' Walking backwards keeps indices that are not yet visited valid after RemoveAt. With
            ' three entries that all match, index 2 is removed first, then 1, then 0.
            For i As Integer = _entries.Count - 1 To 0 Step -1
                Dim 项 = _entries(i)
                If 满足条件(项) Then
                    _entries.RemoveAt(i)
                End If
            Next
        End Sub

        Public ReadOnly Property 数量 As Integer
            Get
                Return _entries.Count
            End Get
        End Property

        ''' <summary>
        ''' Explicit private members like this one are reachable only through an ICollection-typed
        ''' reference, and they act on the same _entries list.
        ''' </summary>
        Private ReadOnly Property Count As Integer Implements ICollection(Of 键值VII(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7)).Count
            Get
                Return _entries.Count
            End Get
        End Property

        Private ReadOnly Property IsReadOnly As Boolean Implements ICollection(Of 键值VII(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7)).IsReadOnly
            Get
                ' False tells generic callers that Add, Remove and Clear are allowed.
                Return False
            End Get
        End Property

        Public Sub 清空()
            _entries.Clear()
        End Sub

        ''' <summary>
        ''' Linear scan that stops at the first equal key, and returns False on an empty list.
        ''' </summary>
        Public Function 包含(键名称 As String) As Boolean
            For Each 项 As 键值VII(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7) In _entries
                If 项.键名称 = 键名称 Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' The predicate runs on entries in list order until it first returns True.
        ''' </summary>
        Public Function 包含(满足条件 As Func(Of 键值VII(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7), Boolean)) As Boolean
            For Each 项 As 键值VII(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7) In _entries
                If 满足条件(项) Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Builds a new list on each call, in stored order, and returns it empty when nothing
        ''' matches.
        ''' </summary>
        Public Function 提取键值(满足条件 As Func(Of 键值VII(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7), Boolean)) As List(Of 键值VII(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7))
            Dim 结果 As New List(Of 键值VII(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7))
            For Each 项 As 键值VII(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7) In _entries
                If 满足条件(项) Then
                    结果.Add(项)
                End If
            Next
            Return 结果
        End Function

        ''' <summary>
        ''' Returns the keys of the matching entries; a key that occurs on several entries appears
        ''' once for each of them.
        ''' </summary>
        Public Function 提取键名称(满足条件 As Func(Of 键值VII(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7), Boolean)) As List(Of String)
            Dim 结果 As New List(Of String)
            For Each 项 As 键值VII(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7) In _entries
                If 满足条件(项) Then
                    结果.Add(项.键名称)
                End If
            Next
            Return 结果
        End Function

        ''' <summary>
        ''' Appends the item as given, with no key generated, so its 键名称 is whatever the caller set.
        ''' </summary>
        Private Sub Add(item As 键值VII(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7)) Implements ICollection(Of 键值VII(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7)).Add
            _entries.Add(item)
        End Sub

        Private Sub Clear() Implements ICollection(Of 键值VII(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7)).Clear
            _entries.Clear()
        End Sub

        ''' <summary>
        ''' Relies on the list's default equality for the item type, not on key comparison.
        ''' </summary>
        Private Function Contains(item As 键值VII(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7)) As Boolean Implements ICollection(Of 键值VII(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7)).Contains
            Return _entries.Contains(item)
        End Function

        Private Sub CopyTo(array() As 键值VII(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7), arrayIndex As Integer) Implements ICollection(Of 键值VII(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7)).CopyTo
            _entries.CopyTo(array, arrayIndex)
        End Sub

        ''' <summary>
        ''' Removes only the first equal occurrence and returns False when there is none.
        ''' </summary>
        Private Function Remove(item As 键值VII(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7)) As Boolean Implements ICollection(Of 键值VII(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7)).Remove
            Return _entries.Remove(item)
        End Function

        ''' <summary>
        ''' Hands out the list's own enumerator, so changing the collection during a For Each
        ''' throws.
        ''' </summary>
        Public Function GetEnumerator() As IEnumerator(Of 键值VII(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7)) Implements IEnumerable(Of 键值VII(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7)).GetEnumerator
            Return _entries.GetEnumerator()
        End Function

        Private Function IEnumerable_GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _entries.GetEnumerator()
        End Function
    End Class

    ''' <summary>
    ''' 键值对八
    ''' </summary>
    ''' <typeparam name="值类型1"></typeparam>
    ''' <typeparam name="值类型2"></typeparam>
    ''' <typeparam name="值类型3"></typeparam>
    ''' <typeparam name="值类型4"></typeparam>
    ''' <typeparam name="值类型5"></typeparam>
    ''' <typeparam name="值类型6"></typeparam>
    ''' <typeparam name="值类型7"></typeparam>
    ''' <typeparam name="值类型8"></typeparam>
    <Serializable()> Public NotInheritable Class 键值VIII(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8)
        ''' <summary>
        ''' Public fields with no checks; a key can be Nothing or repeated.
        ''' </summary>
        Public 键名称 As String
        Public 值 As 值类型1
        Public 值2 As 值类型2
        Public 值3 As 值类型3
        Public 值4 As 值类型4
        Public 值5 As 值类型5
        Public 值6 As 值类型6
        Public 值7 As 值类型7
        Public 值8 As 值类型8
        Public Overrides Function ToString() As String
            ' Joins the key and the eight values with commas, e.g. key "k" with values 1 to 8
            ' gives "k,1,2,3,4,5,6,7,8".
            Return $"{键名称},{值.ToString},{值2.ToString},{值3.ToString},{值4.ToString},{值5.ToString},{值6.ToString},{值7.ToString},{值8.ToString}"
        End Function
    End Class
    <Serializable()> Partial Public NotInheritable Class EightValueCollection(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8)
        Implements ICollection(Of 键值VIII(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8))

        ''' <summary>
        ''' Created in the constructor; every member of this class reads or changes this list.
        ''' </summary>
        Private _entries As List(Of 键值VIII(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8))
        Sub New()
            _entries = New List(Of 键值VIII(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8))
        End Sub

        Public Function 生成树结构(Optional 限制到级别 As Integer = -1) As List(Of 神扩展.字典项节点)

            ' Passes this collection and the level limit unchanged, including the default of -1,
            ' to the module function.
            Return 神扩展.生成树结构(Me, 限制到级别)

        End Function


        ''' <summary>
        ''' 添加一个字典到本字典
        ''' </summary>
        ''' <param name="Obj">要添加的字典</param>
        Public Sub AddRange(Obj As EightValueCollection(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8))
            ' ToArray copies Obj's entries before AddRange runs, so passing this same collection
            ' appends one copy of each entry. The records themselves are shared, not cloned.
            _entries.AddRange(Obj.ToArray)
        End Sub

        ''' <summary>
        ''' 将集合中的所有元素合并为一个字符串，通过获取子项中的多个不同的属性键值，并按指定格式和分隔符连接它们。
        ''' </summary>
        ''' <returns>一个字符串，包含集合中所有元素的属性键值按指定格式和分隔符连接在一起。</returns>
        Public Overrides Function ToString() As String
            ' Each entry is formatted the same way as 键值VIII.ToString, and the module function
            ' receives vbCrLf as the separator.
            Return 神扩展.合并成字符串(_entries, Function(x) $"{x.键名称},{x.值.ToString},{x.值2.ToString},{x.值3.ToString},{x.值4.ToString},{x.值5.ToString},{x.值6.ToString},{x.值7.ToString},{x.值8.ToString}", vbCrLf)
        End Function
        ''' <summary>
        ''' 将现将集合中的所有元素合并为一个字符串，通过获取子项中的多个不同的属性键值，并按指定格式和分隔符连接它们。
        ''' </summary>
        ''' <returns>一个字符串，包含集合中所有元素的属性键值按指定格式和分隔符连接在一起。</returns>
        Public Function 输出字符串() As String
            ' Produces the same text as ToString.
            Return 神扩展.合并成字符串(_entries, Function(x) $"{x.键名称},{x.值.ToString},{x.值2.ToString},{x.值3.ToString},{x.值4.ToString},{x.值5.ToString},{x.值6.ToString},{x.值7.ToString},{x.值8.ToString}", vbCrLf)
        End Function

    End Class

End Module
End Namespace
