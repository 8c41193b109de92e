' A keyed collection whose entries each hold a string key and nine typed values, kept in insertion
' order in one private list that every member reads or changes. Lookups by key scan the list and
' stop at the first match, so duplicate keys can exist and only the earliest is found. Entries are
' reference objects: the indexer, 键值列表 and the filter methods hand back the same objects the list
' holds. The ICollection members are implemented privately, so callers reach them only through the
' interface.
Imports ZENRILIN.DS语言

Namespace ZENRILIN.神扩展
Partial Public Module DORVAZO

    <Serializable>
    Partial Public NotInheritable Class KeyValueCollection(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5,
                                        值类型6, 值类型7, 值类型8, 值类型9)
        Implements ICollection(Of 键值IX(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9))

        ''' <summary>
        ''' The single backing store, created in the constructor and never replaced; order follows
        ''' the order of adds.
        ''' </summary>
        Private ReadOnly _entries As List(Of 键值IX(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9))

        Public Sub New()
            _entries = New List(Of 键值IX(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9))
        End Sub

        ''' <summary>
        ''' Hands this collection and the depth limit to the module-level 生成树结构, which does the
        ''' work.
        ''' </summary>
        Public Function 生成树结构(Optional 限制到级别 As Integer = -1) As List(Of 字典项节点)
            Return 神扩展.生成树结构(Me, 限制到级别)
        End Function

        Public Sub AddRange(Obj As KeyValueCollection(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9))
            ' Appends the same entry objects Obj holds, so later edits to a value show up in both
            ' collections.
            _entries.AddRange(Obj.ToArray)
        End Sub

        Public Overrides Function ToString() As String
            ' Each entry's key and nine values are separated by eleven distinct control
            ' characters, codes 2 to 12, one before the key, one between each pair of fields and
            ' one after 值9. The wrapped entries are then joined with 分割符更替.
            Return _entries.合并成字符串(Function(x) $"{Chr(&H2)}{x.键名称}{Chr(&H3)}{x.值}{Chr(&H4)}{x.值2}{Chr(&H5)}{x.值3}{Chr(&H6)}{x.值4}{Chr(&H7)}{x.值5}{Chr(&H8)}{x.值6}{Chr(&H9)}{x.值7}{Chr(&HA)}{x.值8}{Chr(&HB)}{x.值9}{Chr(&HC)}", 分割符更替)
        End Function

        Public Function 输出字符串() As String
            ' Gives the same text as ToString.
            Return _entries.合并成字符串(Function(x) $"{Chr(&H2)}{x.键名称}{Chr(&H3)}{x.值}{Chr(&H4)}{x.值2}{Chr(&H5)}{x.值3}{Chr(&H6)}{x.值4}{Chr(&H7)}{x.值5}{Chr(&H8)}{x.值6}{Chr(&H9)}{x.值7}{Chr(&HA)}{x.值8}{Chr(&HB)}{x.值9}{Chr(&HC)}", 分割符更替)
        End Function

        ''' <summary> 输出一个以指定分割符分割的可被处理的字符串 </summary>
        Public Function 输出字符串(分割符 As String, Optional 包含键名称 As Boolean = True) As String
            ' With the key, each entry gives ten fields and nine separators; without it, nine
            ' fields and eight. The entries are then joined with 分割符更替.
            If 包含键名称 Then
                Return _entries.合并成字符串(Function(x) $"{x.键名称}{分割符}{x.值}{分割符}{x.值2}{分割符}{x.值3}{分割符}{x.值4}{分割符}{x.值5}{分割符}{x.值6}{分割符}{x.值7}{分割符}{x.值8}{分割符}{x.值9}", 分割符更替)
            End If
            Return _entries.合并成字符串(Function(x) $"{x.值}{分割符}{x.值2}{分割符}{x.值3}{分割符}{x.值4}{分割符}{x.值5}{分割符}{x.值6}{分割符}{x.值7}{分割符}{x.值8}{分割符}{x.值9}", 分割符更替)
        End Function

        Default Public Property 项(键名称 As String) As 键值IX(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9)
            Get
                ' Linear scan: returns the first entry whose key matches, or Nothing when none
                ' does, so lookup cost grows with the count.
                For Each x In _entries
                    If x.键名称 = 键名称 Then
                        Return x
                    End If
                Next
                Return Nothing
            End Get
            Set(value As 键值IX(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9))
                For Each x In _entries
                    If x.键名称 = 键名称 Then
                    End If
                Next
            End Set
        End Property

        ''' <summary>
        ''' Returns the live backing list, not a copy, so adding or removing through it changes this
        ''' collection directly.
        ''' </summary>
        Public ReadOnly Property 键值列表 As List(Of 键值IX(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9))
            Get
                Return _entries
            End Get
        End Property


        Public Function 添加或设置(键名称 As String, 值1 As 值类型1, 值2 As 值类型2, 值3 As 值类型3, 值4 As 值类型4, 值5 As 值类型5, 值6 As 值类型6, 值7 As 值类型7, 值8 As 值类型8, 值9 As 值类型9) As 键值IX(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9)
            ' Goes through the default indexer, so the first entry with this key is updated in
            ' place.
            Dim x As 键值IX(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9) = Me(键名称)
            If x IsNot Nothing Then
                x.值 = 值1
                x.值2 = 值2
                x.值3 = 值3
                x.值4 = 值4
                x.值5 = 值5
                x.值6 = 值6
                x.值7 = 值7
                x.值8 = 值8
                x.值9 = 值9
            Else
                ' Because the entry is a reference object, adding it to the list before 值4 to 值9
                ' are set still leaves the stored entry with all nine values.
                x = New 键值IX(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9)
                x.键名称 = 键名称
                x.值 = 值1
                x.值2 = 值2
                x.值3 = 值3
                _entries.Add(x)
                x.值4 = 值4
                x.值5 = 值5
                x.值6 = 值6
                x.值7 = 值7
                x.值8 = 值8
                x.值9 = 值9
            End If
            ' The caller gets the stored entry itself, so later edits to it change the collection.
            Return x
        End Function

        Public Function 添加(值1 As 值类型1, 值2 As 值类型2, 值3 As 值类型3, 值4 As 值类型4, 值5 As 值类型5, 值6 As 值类型6, 值7 As 值类型7, 值8 As 值类型8, 值9 As 值类型9) As 键值IX(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9)
            ' The key comes from 取键名称 rather than the caller, and no check is made here against
            ' keys already present.
            Dim k As String = 取键名称.ToString
            Dim x As New 键值IX(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9)
            x.键名称 = k
            x.值 = 值1
            x.值2 = 值2
            x.值3 = 值3
            x.值4 = 值4
            x.值5 = 值5
            x.值6 = 值6
            x.值7 = 值7
            x.值8 = 值8
            x.值9 = 值9
            _entries.Add(x)
            Return x
        End Function

        Public Sub 删除(键名称 As String)
            ' Removes only the first matching entry. Returning right after Remove keeps the loop
            ' from going on over a list that has just changed.
            For Each x In _entries
                If x.键名称 = 键名称 Then
                    _entries.Remove(x)
                    Return
                End If
            Next
        End Sub

        ''' <summary> 当满足条件时删除 </summary>
        Public Sub 删除(满足条件 As Func(Of 键值IX(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9), Boolean))
            ' Walking backward means RemoveAt only shifts entries already visited. For example,
            ' with five entries and index 3 removed, index 4 moves to 3 but had already been
            ' checked.
            For I As Integer = _entries.Count - 1 To 0 Step -1
                Dim x = _entries(I)
                If 满足条件(x) Then
                    _entries.RemoveAt(I)
                End If
            Next
        End Sub

        Public ReadOnly Property 数量 As Integer
            Get
                Return _entries.Count
            End Get
        End Property

        ''' <summary>
        ''' Private interface member; callers outside use 数量 for the same value.
        ''' </summary>
        Private ReadOnly Property Count As Integer Implements ICollection(Of 键值IX(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9)).Count
            Get
                Return _entries.Count
            End Get
        End Property


        Private ReadOnly Property IsReadOnly As Boolean Implements ICollection(Of 键值IX(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9)).IsReadOnly
            Get
                ' Reports the collection as writable, matching the interface Add, Clear and Remove
                ' below, which all change the list.
                Return False
            End Get
        End Property
        Public Sub 清空()
            _entries.Clear()
        End Sub

        Public Function 包含(键名称 As String) As Boolean
            For Each x In _entries
                If x.键名称 = 键名称 Then
                    Return True
                End If
            Next
            ' The 0 is converted to Boolean False, so a missing key gives False.
            Return 0
        End Function
        Public Function 包含(满足条件 As Func(Of 键值IX(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9), Boolean)) As Boolean
            For Each x In _entries
                ' Stops at the first entry the predicate accepts; an empty collection gives False
                ' without calling it.
                If 满足条件(x) Then
                    Return True
                End If
            Next
            Return False
        End Function

        Public Function 提取键值(满足条件 As Func(Of 键值IX(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9), Boolean)) As List(Of 键值IX(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9))
            ' A new list is returned, but it holds the same entry objects, so editing an entry it
            ' contains also edits this collection.
            Dim newList As New List(Of 键值IX(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9))
            For Each x In _entries
                If 满足条件.Invoke(x) Then
                    newList.Add(x)
                End If
            Next
            Return newList
        End Function
        Public Function 提取键名称(满足条件 As Func(Of 键值IX(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9), Boolean)) As List(Of String)
            Dim newList As New List(Of String)
            For Each x In _entries
                ' Keys are collected in list order, and a repeated key appears once for each entry
                ' that passes.
                If 满足条件.Invoke(x) Then
                    newList.Add(x.键名称)
                End If
            Next
            Return newList
        End Function
        Private Sub Add(item As 键值IX(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9)) Implements ICollection(Of 键值IX(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9)).Add
            ' Appends the given object without checking its key, so this path can add duplicate
            ' keys.
            _entries.Add(item)
        End Sub

        Private Sub Clear7() Implements ICollection(Of 键值IX(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9)).Clear
            _entries.Clear
        End Sub

        Private Function Contains(item As 键值IX(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9)) As Boolean Implements ICollection(Of 键值IX(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9)).Contains
            ' Matching here goes through List.Contains, which uses the entry type's equality
            ' rather than the key.
            Return _entries.Contains(item)
        End Function

        Private Sub CopyTo(array() As 键值IX(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9), arrayIndex As Integer) Implements ICollection(Of 键值IX(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9)).CopyTo
            _entries.CopyTo(array, arrayIndex)
        End Sub

        Private Function Remove(item As 键值IX(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9)) As Boolean Implements ICollection(Of 键值IX(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9)).Remove
            ' Removes the first entry equal to item and reports whether one was found.
            Return _entries.Remove(item)
        End Function

        Public Function GetEnumerator() As IEnumerator(Of 键值IX(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9)) Implements IEnumerable(Of 键值IX(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9)).GetEnumerator
            ' Enumerates the live list, so changing the collection during a For Each over it makes
            ' the list's enumerator throw.
            Return _entries.GetEnumerator
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _entries.GetEnumerator
        End Function
    End Class

End Module
End Namespace
