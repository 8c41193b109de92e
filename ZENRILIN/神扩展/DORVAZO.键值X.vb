' Keeps records of one string key plus ten typed values in a single insertion-ordered list, and
' finds them by scanning that list and comparing keys with VB string equality, so the first
' matching entry always wins. 添加或设置 uses the default indexer to find an entry, then updates it in
' place or appends a new one. 添加 appends under a generated key. Removal works either by key (first
' match only) or by predicate (every match). 键值列表 returns the backing list itself, so callers who
' change it change this collection.
Namespace ZENRILIN.神扩展
Partial Public Module DORVAZO

    ''' <summary>
    ''' A mutable record with public fields and no constructor, so each value keeps its type's
    ''' default until it is assigned.
    ''' </summary>
    <Serializable>
    Public NotInheritable Class 键值X(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9, 值类型10)
        Public 键名称 As String
        Public 值 As 值类型1
        Public 值2 As 值类型2
        Public 值3 As 值类型3
        Public 值4 As 值类型4
        Public 值5 As 值类型5
        Public 值6 As 值类型6
        Public 值7 As 值类型7
        Public 值8 As 值类型8
        Public 值9 As 值类型9
        Public 值10 As 值类型10
        ''' <summary>
        ''' Each value has .ToString called on it directly, so a reference-type value that is
        ''' Nothing raises NullReferenceException. For example, key "a" with values 1 to 10 gives
        ''' ["a","1","2",…,"10"].
        ''' </summary>
        Public Overrides Function ToString() As String
            Return $"[""{键名称}"",""{值.ToString}"",""{值2.ToString}"",""{值3.ToString}"",""{值4.ToString}"",""{值5.ToString}"",""{值6.ToString}"",""{值7.ToString}"",""{值8.ToString}"",""{值9.ToString}"",""{值10.ToString}""]"
        End Function
    End Class

    ''' <summary>
    ''' 多值型字典
    ''' </summary>
    <Serializable>
    Partial Public NotInheritable Class KeyValueCollection2(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9, 值类型10)
        Implements ICollection(Of 键值X(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9, 值类型10))
        ''' <summary>
        ''' This list is the only storage. Neither 添加 nor AddRange checks for an existing key, so
        ''' keys can repeat, and every key lookup returns the earliest entry.
        ''' </summary>
        Private ReadOnly _items As List(Of 键值X(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9, 值类型10)) = New List(Of 键值X(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9, 值类型10))
        ''' <summary>
        ''' Passes this instance and the level unchanged to the module-level 生成树结构; the default of
        ''' -1 is passed through as is.
        ''' </summary>
        Public Function 生成树结构(Optional 限制到级别 As Integer = -1) As List(Of 字典项节点)
            Return 神扩展.生成树结构(Me, 限制到级别)
        End Function
        ''' <summary>
        ''' Appends Obj's entries after the current ones without comparing keys, so a key already
        ''' present here becomes a duplicate that key lookups will never reach.
        ''' </summary>
        Public Sub AddRange(Obj As KeyValueCollection2(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9, 值类型10))
            _items.AddRange(Obj.ToArray)
        End Sub
        Public Overrides Function ToString() As String
            ' Produces the same per-item text as 键值X.ToString, given to 合并成字符串 as a lambda.
            Return _items.合并成字符串(Function(x)
                                           Return $"[""{x.键名称}"",""{x.值.ToString}"",""{x.值2.ToString}"",""{x.值3.ToString}"",""{x.值4.ToString}"",""{x.值5.ToString}"",""{x.值6.ToString}"",""{x.值7.ToString}"",""{x.值8.ToString}"",""{x.值9.ToString}"",""{x.值10.ToString}""]"
                                       End Function)
        End Function
        Public Function 输出字符串() As String
            Return _items.合并成字符串(Function(x)
                                           Return $"[""{x.键名称}"",""{x.值.ToString}"",""{x.值2.ToString}"",""{x.值3.ToString}"",""{x.值4.ToString}"",""{x.值5.ToString}"",""{x.值6.ToString}"",""{x.值7.ToString}"",""{x.值8.ToString}"",""{x.值9.ToString}"",""{x.值10.ToString}""]"
                                       End Function)
        End Function
        ''' <summary>
        ''' The separator replaces the comma between fields. For example, 分割符 "|" with 包含键名称 False
        ''' formats an item with values 1 to 10 as ["1"|"2"|…|"10"].
        ''' </summary>
        Public Function 输出字符串(分割符 As String, Optional 包含键名称 As Boolean = True) As String
            If 包含键名称 Then
                Return _items.合并成字符串(Function(x)
                                               Return $"[""{x.键名称}""{分割符}""{x.值.ToString}""{分割符}""{x.值2.ToString}""{分割符}""{x.值3.ToString}""{分割符}""{x.值4.ToString}""{分割符}""{x.值5.ToString}""{分割符}""{x.值6.ToString}""{分割符}""{x.值7.ToString}""{分割符}""{x.值8.ToString}""{分割符}""{x.值9.ToString}""{分割符}""{x.值10.ToString}""]"
                                           End Function)
            Else
                Return _items.合并成字符串(Function(x)
                                               Return $"[""{x.值.ToString}""{分割符}""{x.值2.ToString}""{分割符}""{x.值3.ToString}""{分割符}""{x.值4.ToString}""{分割符}""{x.值5.ToString}""{分割符}""{x.值6.ToString}""{分割符}""{x.值7.ToString}""{分割符}""{x.值8.ToString}""{分割符}""{x.值9.ToString}""{分割符}""{x.值10.ToString}""]"
                                           End Function)
            End If
        End Function

        ''' <summary>
        ''' Get walks the list in order and returns the first entry whose key is equal. It returns
        ''' Nothing when no key matches, which 添加或设置 depends on to choose between updating and
        ''' appending.
        ''' </summary>
        Default Public Property 项(键名称 As String) As 键值X(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9, 值类型10)
            Get
                For Each x In _items
                    If x.键名称 = 键名称 Then
                        Return x
                    End If
                Next
                Return Nothing
            End Get
            Set(ByVal value As 键值X(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9, 值类型10))
                For Each x In _items
                    If x.键名称 = 键名称 Then

                    End If
                Next

            End Set
        End Property
        Public ReadOnly Property 键值列表() As List(Of 键值X(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9, 值类型10))
            Get
                Return _items
            End Get
        End Property
        ''' <summary>
        ''' When the key exists, the first match is overwritten in place and keeps its position in
        ''' the list. Otherwise a new entry is appended. All ten fields are set before the entry is
        ''' returned, whichever branch runs.
        ''' </summary>
        Public Function 添加或设置(键名称 As String, 值1 As 值类型1, 值2 As 值类型2, 值3 As 值类型3, 值4 As 值类型4, 值5 As 值类型5, 值6 As 值类型6, 值7 As 值类型7, 值8 As 值类型8, 值9 As 值类型9, 值10 As 值类型10) As 键值X(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9, 值类型10)
            Dim jl As 键值X(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9, 值类型10) = Me(键名称)
            If jl IsNot Nothing Then
                jl.值 = 值1
                jl.值2 = 值2
                jl.值3 = 值3
                jl.值4 = 值4
                jl.值5 = 值5
                jl.值6 = 值6
                jl.值7 = 值7
                jl.值8 = 值8
                jl.值9 = 值9
                jl.值10 = 值10
            Else
                jl = New 键值X(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9, 值类型10)
                jl.键名称 = 键名称
                jl.值 = 值1
                jl.值2 = 值2
                jl.值3 = 值3
                _items.Add(jl)
                jl.值4 = 值4
                jl.值5 = 值5
                jl.值6 = 值6
                jl.值7 = 值7
                jl.值8 = 值8
                jl.值9 = 值9
                jl.值10 = 值10
            End If

            Return jl

        End Function
        Public Function 添加(值1 As 值类型1, 值2 As 值类型2, 值3 As 值类型3, 值4 As 值类型4, 值5 As 值类型5, 值6 As 值类型6, 值7 As 值类型7, 值8 As 值类型8, 值9 As 值类型9, 值10 As 值类型10) As 键值X(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9, 值类型10)

            ' Uses the GUID's text with its hyphens removed, 32 hex characters, as the key. It is
            ' not checked against existing keys.
            Dim jl = Guid.NewGuid.ToString.Replace("-", "")
            Dim jl1 As New 键值X(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9, 值类型10)
            jl1.键名称 = jl
            jl1.值 = 值1
            jl1.值2 = 值2
            jl1.值3 = 值3
            jl1.值4 = 值4
            jl1.值5 = 值5
            jl1.值6 = 值6
            jl1.值7 = 值7
            jl1.值8 = 值8
            jl1.值9 = 值9
            jl1.值10 = 值10
            _items.Add(jl1)
            Return jl1
        End Function
        ''' <summary>
        ''' Returning right after Remove means only the first entry with this key is removed. It
        ''' also stops the For Each from enumerating further after the list has changed, which would
        ''' throw InvalidOperationException.
        ''' </summary>
        Public Sub 删除(键名称 As String)
            For Each duix In _items
                If duix.键名称 = 键名称 Then
                    _items.Remove(duix)
                    Return
                End If
            Next
        End Sub
        Public Sub 删除(满足条件 As Func(Of 键值X(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9, 值类型10), Boolean))
            ' Going from the last index down keeps RemoveAt from shifting entries not yet visited.
            ' For example, with three entries, removing index 1 leaves index 0 as the next one
            ' checked, unchanged.
            For x = _items.Count - 1 To 0 Step -1
                Dim n = _items(x)
                If 满足条件(n) Then
                    _items.RemoveAt(x)
                End If
            Next
        End Sub
        ''' <summary>
        ''' Returns the same value as the private Count, which can only be reached through an
        ''' ICollection reference.
        ''' </summary>
        Public ReadOnly Property 数量() As Integer
            Get
                Return _items.Count
            End Get
        End Property
        Private ReadOnly Property Count() As Integer Implements ICollection(Of 键值X(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9, 值类型10)).Count
            Get
                Return _items.Count
            End Get
        End Property
        ''' <summary>
        ''' Reports the collection as writable to code that goes through ICollection.
        ''' </summary>
        Private ReadOnly Property IsReadOnly() As Boolean Implements ICollection(Of 键值X(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9, 值类型10)).IsReadOnly
            Get
                Return False
            End Get
        End Property
        Public Sub 清空()
            _items.Clear()
        End Sub
        ''' <summary>
        ''' A linear scan by key that stops at the first equal key.
        ''' </summary>
        Public Function 包含(键名称 As String) As Boolean
            For Each d In _items
                If d.键名称 = 键名称 Then
                    Return True
                End If
            Next
            Return False
        End Function
        ''' <summary>
        ''' Stops at the first entry for which the predicate returns True, so the predicate may not
        ''' run on later entries.
        ''' </summary>
        Public Function 包含(满足条件 As Func(Of 键值X(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9, 值类型10), Boolean)) As Boolean
            For Each d In _items
                If 满足条件(d) Then
                    Return True
                End If
            Next
            Return False
        End Function

    End Class

End Module
End Namespace
