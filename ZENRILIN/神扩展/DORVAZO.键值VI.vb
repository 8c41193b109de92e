' Generic key-value tables in which each entry pairs a string key with several typed values;
' KeyValueCollection6 keeps 键值VI entries in an insertion-ordered list and finds them by a linear
' key search through its default property. 添加或设置 uses that lookup to update an entry in place or
' append a new one, and 添加 always appends under a generated key. Entries are removed by key or by
' predicate, and the collection is rendered as text joined with "=" or a caller-chosen separator.
' A widening conversion also builds a FiveValueTable from a string array.
Namespace ZENRILIN.神扩展
Partial Public Module DORVAZO

    Partial Public NotInheritable Class FiveValueTable(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5)

        ''' <summary>
        ''' Returns Nothing for a null or empty array; otherwise each element's 提取指定字符串之前("=")
        ''' result supplies the key, and the same result is passed through Convert.ChangeType for
        ''' each of the five value types.
        ''' </summary>
        Public Shared Widening Operator CType(A As String()) As FiveValueTable(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5)
            Try
                If A Is Nothing OrElse A.Length = 0 Then Return Nothing
                Dim 返回值 As New FiveValueTable(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5)
                For x = 0 To A.Length - 1
                    返回值.添加或设置(A(x).提取指定字符串之前("="), CType(Convert.ChangeType(A(x).提取指定字符串之前("="), GetType(值类型1)), 值类型1), CType(Convert.ChangeType(A(x).提取指定字符串之前("="), GetType(值类型2)), 值类型2), CType(Convert.ChangeType(A(x).提取指定字符串之前("="), GetType(值类型3)), 值类型3), CType(Convert.ChangeType(A(x).提取指定字符串之前("="), GetType(值类型4)), 值类型4), CType(Convert.ChangeType(A(x).提取指定字符串之前("="), GetType(值类型5)), 值类型5))
                Next
                Return 返回值
            Catch ex As Exception
                ' Any exception, such as a conversion Convert.ChangeType cannot perform, discards
                ' the entries built so far and yields Nothing rather than a partial table.
                Return Nothing
            End Try
        End Operator

    End Class

    <Serializable>
    Public NotInheritable Class 键值VI(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6)
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Public fields with no validation; 键名称 is what lookups and removal compare against.
        ''' </summary>
        Public 键名称 As String,
               值 As 值类型1,
               值2 As 值类型2,
               值3 As 值类型3,
               值4 As 值类型4,
               值5 As 值类型5,
               值6 As 值类型6

        Public Overrides Function ToString() As String
            Return $"{键名称}={值.ToString()}={值2.ToString()}={值3.ToString()}={值4.ToString()}={值5.ToString()}={值6.ToString()}"
        End Function

    End Class


    <Serializable>
    Partial Public NotInheritable Class KeyValueCollection6(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6)
        Implements ICollection(Of 键值VI(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6))

        ''' <summary>
        ''' Holds the entries in insertion order; 键值列表 hands out this same list, so edits made
        ''' through it skip the key checks in 添加或设置.
        ''' </summary>
        Private ReadOnly _entries As List(Of 键值VI(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6)) = New List(Of 键值VI(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6))()
        Public Sub AddRange(Obj As KeyValueCollection6(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6))
            ' Appends Obj's entries without checking keys, so duplicates can appear and the
            ' default property then finds only the first.
            Me._entries.AddRange(Obj.ToArray)
        End Sub

        Public Overrides Function ToString() As String
            Return Me._entries.合并成字符串(Function(x) $"{x.键名称}={x.值}={x.值2}={x.值3}={x.值4}={x.值5}={x.值6}")
        End Function

        Public Function 输出字符串() As String
            Return Me._entries.合并成字符串(Function(x) $"{x.值}={x.值2}={x.值3}={x.值4}={x.值5}={x.值6}")
        End Function

        ''' <summary>
        ''' With separator "|" and 包含键名称 True, an entry renders as "k|1|2|3|4|5|6"; with False, the
        ''' key is dropped: "1|2|3|4|5|6".
        ''' </summary>
        Public Function 输出字符串(分割符 As String, Optional 包含键名称 As Boolean = True) As String
            If 包含键名称 Then Return Me._entries.合并成字符串(Function(x) $"{x.键名称}{分割符}{x.值}{分割符}{x.值2}{分割符}{x.值3}{分割符}{x.值4}{分割符}{x.值5}{分割符}{x.值6}")
            Return Me._entries.合并成字符串(Function(x) $"{x.值}{分割符}{x.值2}{分割符}{x.值3}{分割符}{x.值4}{分割符}{x.值5}{分割符}{x.值6}")
        End Function

        Default Public Property 项(键名称 As String) As 键值VI(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6)
            Get
                ' Linear scan that returns the first entry whose key matches, or Nothing when no
                ' key matches.
                For Each x In _entries
                    If x.键名称 = 键名称 Then Return x
                Next
                Return Nothing
            End Get
            Set(value As 键值VI(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6))
                For Each x In Me._entries
                    If x.键名称 = 键名称 Then
                    End If
                Next
            End Set
        End Property

        Public ReadOnly Property 键值列表 As List(Of 键值VI(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6))
            Get
                Return Me._entries
            End Get
        End Property

        Public Function 添加或设置(键名称 As String, 值1 As 值类型1, 值2 As 值类型2, 值3 As 值类型3, 值4 As 值类型4, 值5 As 值类型5, 值6 As 值类型6) As 键值VI(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6)
            ' An existing key is updated in place, so the entry keeps its position and its
            ' reference; an absent key is appended.
            Dim 键值V = Me(键名称)
            If 键值V IsNot Nothing Then
                键值V.值 = 值1 : 键值V.值2 = 值2 : 键值V.值3 = 值3 : 键值V.值4 = 值4 : 键值V.值5 = 值5 : 键值V.值6 = 值6
            Else
                键值V = New 键值VI(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6)
                键值V.键名称 = 键名称
                键值V.值 = 值1 : 键值V.值2 = 值2 : 键值V.值3 = 值3
                Me._entries.Add(键值V)
                键值V.值4 = 值4 : 键值V.值5 = 值5 : 键值V.值6 = 值6

            End If
            Return 键值V
        End Function

        Public Function 添加(值1 As 值类型1, 值2 As 值类型2, 值3 As 值类型3, 值4 As 值类型4, 值5 As 值类型5, 值6 As 值类型6) As 键值VI(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6)
            ' Key is a new GUID's text with the dashes removed, so this method always appends and
            ' never updates an existing entry.
            Dim 键名称 As String = Guid.NewGuid.ToString.Replace("-", ""),
                键值V As 键值VI(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6) = New 键值VI(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6)
            键值V.键名称 = 键名称
            键值V.值 = 值1 : 键值V.值2 = 值2 : 键值V.值3 = 值3 : 键值V.值4 = 值4 : 键值V.值5 = 值5 : 键值V.值6 = 值6
            Me._entries.Add(键值V)
            Return 键值V
        End Function

        Public Sub 删除(键名称 As String)
            For Each i In Me._entries
                If i.键名称 = 键名称 Then
                    ' Exit Sub right after Remove matters: continuing a For Each over a List after
                    ' changing it throws InvalidOperationException. Only the first match is
                    ' removed.
                    Me._entries.Remove(i)
                    Exit Sub
                End If
            Next
        End Sub

        Public Sub 删除(满足条件 As Func(Of 键值VI(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6), Boolean))
            ' Walks backward so RemoveAt never shifts unvisited items; removing index 3 of 5
            ' leaves indices 0 to 2 unchanged.
            For x = Me._entries.Count - 1 To 0 Step -1
                Dim 项目 = Me._entries(x)
                If 满足条件(项目) Then Me._entries.RemoveAt(x)
            Next
        End Sub

        Public ReadOnly Property 数量 As Integer Implements ICollection(Of 键值VI(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6)).Count
            Get
                Return Me._entries.Count
            End Get
        End Property

        Private ReadOnly Property ICollection_IsReadOnly As Boolean Implements ICollection(Of 键值VI(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6)).IsReadOnly
            Get
                ' Always reports a writable collection.
                Return False
            End Get
        End Property

        Public Sub 清空()
            Me._entries.Clear()
        End Sub

    End Class

End Module
End Namespace
