' Holds generic key-value records under a string key and looks them up by key or predicate with
' linear scans over an insertion-ordered list. 键值VII carries one key and seven typed values, and
' KeyValueCollection7 stores those records in a private list. Callers add or update records
' through 添加或设置 and read them back through the indexer, the enumerator, or the string output
' methods. KeyValueCollection6 gives the six-value records the same key and predicate queries.
' Keys are not made unique by the list itself; uniqueness depends on going through 添加或设置.
Namespace ZENRILIN.神扩展
Partial Public Module DORVAZO

    ''' <summary>
    ''' 底层字典结构
    ''' </summary>
    Partial Public NotInheritable Class KeyValueCollection6(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6)
        Implements ICollection(Of 键值VI(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6))

        ''' <summary>
        ''' 判断字典是否包含对应的键名
        ''' </summary>
        Public Function 包含(ByVal 键名称 As String) As Boolean
            ' Scans entries in order and stops at the first record whose key equals the argument,
            ' so the cost grows with the entry count and an empty collection returns False.
            For Each Item In _entries
                If Item.键名称 = 键名称 Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' Same early-exit scan, but any record the predicate accepts counts, so callers can test
        ''' on values rather than the key.
        ''' </summary>
        Public Function 包含(ByVal 满足条件 As Func(Of 键值VI(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6), Boolean)) As Boolean
            For Each Item In _entries
                If 满足条件(Item) Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' Builds a fresh list on every call, in entry order; when nothing matches, the result is
        ''' an empty list rather than Nothing.
        ''' </summary>
        Public Function 提取键值(ByVal 满足条件 As Func(Of 键值VI(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6), Boolean)) As List(Of 键值VI(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6))
            Dim List As New List(Of 键值VI(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6))
            For Each Item In _entries
                If 满足条件(Item) Then List.Add(Item)
            Next
            Return List
        End Function

        ''' <summary>
        ''' Applies the same filter as 提取键值 but keeps only the key strings, so duplicate keys in the
        ''' entries appear as duplicates here.
        ''' </summary>
        Public Function 提取键名称(ByVal 满足条件 As Func(Of 键值VI(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6), Boolean)) As List(Of String)
            Dim List As New List(Of String)
            For Each Item In _entries
                If 满足条件(Item) Then List.Add(Item.键名称)
            Next
            Return List
        End Function

        ''' <summary>
        ''' The ICollection members are implemented privately, so they are reachable only through a
        ''' reference typed as the interface, not through the class itself.
        ''' </summary>
        Private Sub Add(ByVal item As 键值VI(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6)) Implements ICollection(Of 键值VI(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6)).Add
            _entries.Add(item)
        End Sub

        Private Sub Clear() Implements ICollection(Of 键值VI(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6)).Clear
            _entries.Clear()
        End Sub

        Private Function Contains(ByVal item As 键值VI(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6)) As Boolean Implements ICollection(Of 键值VI(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6)).Contains
            Return _entries.Contains(item)
        End Function

        Private Sub CopyTo(ByVal array() As 键值VI(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6), ByVal arrayIndex As Integer) Implements ICollection(Of 键值VI(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6)).CopyTo
            _entries.CopyTo(array, arrayIndex)
        End Sub

        Private Function Remove(ByVal item As 键值VI(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6)) As Boolean Implements ICollection(Of 键值VI(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6)).Remove
            Return _entries.Remove(item)
        End Function

        ''' <summary>
        ''' The public enumerator lets For Each and LINQ calls such as ToArray walk the entries in
        ''' insertion order.
        ''' </summary>
        Public Function GetEnumerator() As IEnumerator(Of 键值VI(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6)) Implements IEnumerable(Of 键值VI(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6)).GetEnumerator
            Return _entries.GetEnumerator
        End Function

        Private Function IEnumerable_GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _entries.GetEnumerator
        End Function
    End Class

    ''' <summary>
    ''' 键值对模型
    ''' </summary>
    ''' <typeparam name="值类型1">选择保存的数据类型</typeparam>
    ''' <typeparam name="值类型2">选择保存的数据类型</typeparam>
    <Serializable>
    Public NotInheritable Class 键值VII(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7)
        Public 键名称 As String
        Public 值 As 值类型1
        Public 值2 As 值类型2
        Public 值3 As 值类型3
        Public 值4 As 值类型4
        Public 值5 As 值类型5
        Public 值6 As 值类型6
        Public 值7 As 值类型7
        Public Overrides Function ToString() As String
            ' Each value is turned into text with ToString, so a reference-type value left as
            ' Nothing makes this throw.
            Return $"键名称:{键名称},值:{值.ToString},值2{值2.ToString},值3{值3.ToString},值4{值4.ToString},值5{值5.ToString},值6{值6.ToString},值7{值7.ToString}"
        End Function
    End Class

    ''' <summary>
    ''' 字典结构
    ''' </summary>
    ''' <typeparam name="值类型1">选择保存的数据类型</typeparam>
    <Serializable>
    Partial Public NotInheritable Class KeyValueCollection7(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7)
        Implements ICollection(Of 键值VII(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7))
        ''' <summary>
        ''' Records are kept in insertion order, and nothing at this level stops two records from
        ''' sharing a key.
        ''' </summary>
        Private ReadOnly _entries As New List(Of 键值VII(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7))

        ''' <summary>
        ''' 生成树结构
        ''' </summary>
        ''' <param name="限制到级别">将树形结构的层数限制到多少层，层数从0开始，教程往后自己翻看</param>
        Public Function 生成树结构(Optional ByVal 限制到级别 As Integer = -1) As List(Of 字典项节点)
            ' Passes the whole collection to the module-level builder, with -1 as the level unless
            ' the caller supplies one.
            Return 神扩展.生成树结构(Me, 限制到级别)
        End Function

        Public Sub AddRange(ByVal Obj As KeyValueCollection7(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7))
            ' Copies the source into an array first, so passing this same collection appends a
            ' snapshot of it; a Nothing argument throws.
            _entries.AddRange(Obj.ToArray)
        End Sub

        Public Overrides Function ToString() As String
            Return _entries.合并成字符串(Function(x) x.ToString())
        End Function

        ''' <summary>
        ''' Gives the same text as ToString.
        ''' </summary>
        Public Function 输出字符串() As String
            Return _entries.合并成字符串(Function(x) x.ToString())
        End Function

        ''' <summary>
        ''' For example, separator "|", key "a" and values 1 to 7 give "a|1|2|3|4|5|6|7" for that
        ''' record, or "1|2|3|4|5|6|7" without the key; Nothing values interpolate as empty text.
        ''' </summary>
        Public Function 输出字符串(ByVal 分割符 As String, Optional ByVal 包含键名称 As Boolean = True) As String
            If 包含键名称 Then
                Return _entries.合并成字符串(Function(x) $"{x.键名称}{分割符}{x.值}{分割符}{x.值2}{分割符}{x.值3}{分割符}{x.值4}{分割符}{x.值5}{分割符}{x.值6}{分割符}{x.值7}")
            Else
                Return _entries.合并成字符串(Function(x) $"{x.值}{分割符}{x.值2}{分割符}{x.值3}{分割符}{x.值4}{分割符}{x.值5}{分割符}{x.值6}{分割符}{x.值7}")
            End If
        End Function

        ''' <summary>
        ''' 索引器
        ''' </summary>
        Default Public Property 项(ByVal 键名称 As String) As 键值VII(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7)
            Get
                ' Returns the first record with a matching key, so if duplicates exist, later ones
                ' are never reached by key, and a missing key yields Nothing.
                For Each Item In _entries
                    If Item.键名称 = 键名称 Then Return Item
                Next
                Return Nothing
            End Get
            Set(ByVal value As 键值VII(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7))
                For Each Item In _entries
                    If Item.键名称 = 键名称 Then
                    End If
                Next
            End Set
        End Property

        ''' <summary>
        ''' Exposes the live internal list, so adding to it directly skips the key check in 添加或设置.
        ''' </summary>
        Public ReadOnly Property 键值列表 As List(Of 键值VII(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7))
            Get
                Return _entries
            End Get
        End Property

        ''' <summary>
        ''' 添加新值,直接对字典赋值是添加原子配置结构就是添加Key，这样保证原子操作的流程严谨性
        ''' </summary>
        ''' <param name="键名称">项目中的主键名称，不能留空，相同的Key 1</param>
        ''' <param name="值1">值1</param>
        ''' <param name="值2">值2</param>
        Public Function 添加或设置(ByVal 键名称 As String, ByVal 值1 As 值类型1, ByVal 值2 As 值类型2, ByVal 值3 As 值类型3, ByVal 值4 As 值类型4, ByVal 值5 As 值类型5, ByVal 值6 As 值类型6, ByVal 值7 As 值类型7) As 键值VII(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7)
            ' Looks up the record through the indexer; a found record is updated in place, so its
            ' position in the list and its identity stay the same.
            Dim N = Me(键名称)
            If N IsNot Nothing Then
                N.值 = 值1
                N.值2 = 值2
                N.值3 = 值3
                N.值4 = 值4
                N.值5 = 值5
                N.值6 = 值6
                N.值7 = 值7
            Else
                N = New 键值VII(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7)
                N.键名称 = 键名称
                N.值 = 值1
                N.值2 = 值2
                N.值3 = 值3
                ' The record is a class instance, so the list holds a reference, and the
                ' assignments after Add still show in the stored entry.
                _entries.Add(N)
                N.值4 = 值4
                N.值5 = 值5
                N.值6 = 值6
                N.值7 = 值7
            End If
            ' Returns the stored instance itself, so a caller changing its fields changes the
            ' collection's data.
            Return N
        End Function
    End Class

End Module
End Namespace
