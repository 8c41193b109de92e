' Keeps a name-keyed collection of entries that each hold two typed values, stored in a plain list
' in insertion order. Name lookups, removals and containment tests scan that list and compare
' names for equality. 添加或设置 uses the indexer getter to decide whether to update an existing entry
' or append a new one, while 添加 always appends under a freshly generated name. The text outputs
' format each entry and join the results with CRLF through 合并成字符串.
Namespace ZENRILIN.神扩展
Partial Public Module DORVAZO
    <Serializable>
    Public NotInheritable Class 键值II(Of 值类型1, 值类型2)
#Region "键值定义"
        ''' <summary>表示键对象的名称</summary>
        Public 键名称 As String
        ''' <summary>表示键的值</summary>
        Public 值 As 值类型1
        ''' <summary>表示键的值</summary>
        Public 值2 As 值类型2
#End Region
        Public Overrides Function ToString() As String
            ' For example, name "k" with values 1 and 2 gives "k:(1,2)".
            Return $"{键名称}:({值.ToString},{值2.ToString})"
        End Function
    End Class

    <Serializable>
    Partial Public NotInheritable Class DualValueEntryCollection(Of 值类型1, 值类型2)
        Implements ICollection(Of 键值II(Of 值类型1, 值类型2))
        ''' <summary>
        ''' Backing store for every member; its order is insertion order, and lookups return the
        ''' earliest match.
        ''' </summary>
        Private ReadOnly _entries As New List(Of 键值II(Of 值类型1, 值类型2))

        Public Function 生成树结构(Optional 限制到级别 As Integer = -1) As List(Of 神扩展.字典项节点)
            ' Passes the whole collection and the level argument unchanged to the module-level
            ' 生成树结构.
            Return 神扩展.生成树结构(Me, 限制到级别)
        End Function

        Public Sub AddRange(ByVal Obj As DualValueEntryCollection(Of 值类型1, 值类型2))
            ' Appends Obj's entries after the existing ones without checking names, so a name
            ' present in both ends up twice. The entry objects themselves are shared with Obj, not
            ' copied.
            Call _entries.AddRange(Obj.ToArray)
        End Sub
#Region "字典对象转换Json函数"
        Public Overrides Function ToString() As String
            Return 神扩展.合并成字符串(_entries, Function(x) x.ToString, vbCrLf)
        End Function
        ''' <summary>
        ''' 将当前集合所有的键输出为一个可识别的字符串
        ''' </summary>
        ''' <returns>返回可是别的字符串</returns>
        Public Function 输出字符串() As String
            ' For example, entry "k" with values 1 and 2 becomes the line "k=1,2".
            Return 神扩展.合并成字符串(_entries, Function(x) $"{x.键名称}={x.值},{x.值2}", vbCrLf)
        End Function
        ''' <summary>
        ''' 将当前集合所有的键输出为一个可识别的字符串
        ''' </summary>
        ''' <param name="分割符">用于定义字符串之间的分割符</param>
        ''' <param name="包含键名称">确定是否包含定义的键名称</param>
        ''' <returns>返回可是别的字符串</returns>
        Public Function 输出字符串(分割符 As String, Optional 包含键名称 As Boolean = True) As String
            ' The separator only goes between fields, and lines are still joined with CRLF. With
            ' separator "|", entry "k",1,2 gives "k|1|2", or "1|2" when names are excluded.
            If 包含键名称 Then
                Return 神扩展.合并成字符串(_entries, Function(x) $"{x.键名称}{分割符}{x.值}{分割符}{x.值2}", vbCrLf)
            End If
            Return 神扩展.合并成字符串(_entries, Function(x) $"{x.值}{分割符}{x.值2}", vbCrLf)
        End Function
#End Region
#Region "依据键名称获取函数"
        ''' <summary>
        ''' 索引符合指定名称的键值对象,如果没有找到则返回Nothing
        ''' </summary>
        ''' <param name="键名称">定字符串,确定需要获取的键名称</param>
        ''' <returns>返回匹配键名称的键值对象,如果没有找到则返回Nothing</returns>
        Default Public Property 项(ByVal 键名称 As String) As 键值II(Of 值类型1, 值类型2)
            Get
                ' Linear scan that stops at the first entry whose name equals the argument. When
                ' names are duplicated, later entries can never be reached here.
                For Each obj As 键值II(Of 值类型1, 值类型2) In _entries
                    If obj.键名称 = 键名称 Then
                        Return obj
                    End If
                Next
                ' Returning Nothing on a miss is what 添加或设置 relies on to choose between updating
                ' and appending.
                Return Nothing
            End Get
            Set(value As 键值II(Of 值类型1, 值类型2))
                For Each obj As 键值II(Of 值类型1, 值类型2) In _entries
                    If obj.键名称 = 键名称 Then
                    End If
                Next
            End Set
        End Property
#End Region
#Region "字典基本定义"
        ''' <summary>
        ''' 对当前字典的键值对象集合作为一个列表,返回用于遍历
        ''' </summary>
        ''' <returns>返回一个用于遍历的列表</returns>
        Public ReadOnly Property 键值列表 As List(Of 键值II(Of 值类型1, 值类型2))
            Get
                ' Hands out the backing list itself rather than a copy. Additions and removals
                ' made through it change this collection directly and skip any name check.
                Return _entries
            End Get
        End Property
#End Region
#Region "字典添加函数"
        ''' <summary>
        ''' 添加一个键值项,将会根据键名称检索键值,如果存在则更新原有的数据
        ''' </summary>
        ''' <param name="键名称">定义插入数据的键名称</param>
        ''' <param name="值1">定义插入数据的值</param>
        ''' <param name="值2">定义插入数据的值2</param>
        ''' <returns>返回对应键名称的键值对象</returns>
        Public Function 添加或设置(ByVal 键名称 As String, ByVal 值1 As 值类型1, ByVal 值2 As 值类型2) As 键值II(Of 值类型1, 值类型2)
            ' Uses the default indexer getter, so an update lands on the first entry with this
            ' name.
            Dim obj As 键值II(Of 值类型1, 值类型2) = Me(键名称)
            If obj IsNot Nothing Then
                obj.值 = 值1
                obj.值2 = 值2
            Else
                ' No match, so a new entry is built and appended at the end of the list.
                obj = New 键值II(Of 值类型1, 值类型2)
                obj.键名称 = 键名称
                obj.值 = 值1
                obj.值2 = 值2
                _entries.Add(obj)
            End If
            Return obj
        End Function
        ''' <summary>
        ''' 添加一个键值项,键名称将自动生成
        ''' </summary>
        ''' <param name="值1">定义插入数据的值</param>
        ''' <param name="值2">定义插入数据的值2</param>
        ''' <returns>返回对应键名称的键值对象</returns>
        Public Function 添加(ByVal 值1 As 值类型1, ByVal 值2 As 值类型2) As 键值II(Of 值类型1, 值类型2)
            ' A GUID string with its hyphens removed, 32 hex characters long. It is not checked
            ' against existing names.
            Dim 键名称 As String = Guid.NewGuid.ToString.Replace("-", "")
            '获取新的键值
            Dim obj As 键值II(Of 值类型1, 值类型2) = New 键值II(Of 值类型1, 值类型2)
            obj.键名称 = 键名称
            obj.值 = 值1
            obj.值2 = 值2
            _entries.Add(obj)
            Return obj
        End Function
#End Region
#Region "依据键名称删除或清空键函数"
        ''' <summary>
        ''' 根据键名称删除一个键值项
        ''' </summary>
        ''' <param name="键名称">定义作为删除的键名称</param>
        Public Sub 删除(ByVal 键名称 As String)
            ' Removes only the first matching entry. Returning right after Remove matters because
            ' changing a List during For Each makes the next step of the loop throw
            ' InvalidOperationException.
            For Each obj As 键值II(Of 值类型1, 值类型2) In _entries
                If obj.键名称 = 键名称 Then
                    Call _entries.Remove(obj)
                    Return
                End If
            Next
        End Sub
        ''' <summary>
        ''' 删除符合指定条件的所有键值
        ''' </summary>
        ''' <param name="满足条件">定义删除需要满足的条件</param>
        Public Sub 删除(ByVal 满足条件 As Func(Of 键值II(Of 值类型1, 值类型2), Boolean))
            ' Walks backwards so that RemoveAt only shifts entries that have already been visited.
            ' For example, with [A,B,C] and a predicate matching A and B: at i=2, C is kept; at
            ' i=1, B is removed; at i=0, A is removed, leaving [C]. A forward loop would skip the
            ' entry after each removal.
            Dim i As Integer = _entries.Count - 1
            While i >= 0
                Dim obj As 键值II(Of 值类型1, 值类型2) = _entries(i)
                If 满足条件.Invoke(obj) Then
                    Call _entries.RemoveAt(i)
                End If
                i -= 1
            End While
        End Sub
        ''' <summary>
        ''' 清空当前字典的所有键值
        ''' </summary>
        Public Sub 清空()
            Call _entries.Clear()
        End Sub
#End Region
#Region "字典的基本IO函数"
        ''' <summary>
        ''' 返回与当前字典集合的操作有关的数目
        ''' </summary>
        ''' <returns>返回当前字典的元素数</returns>
        Public ReadOnly Property 数量 As Integer
            Get
                Return _entries.Count
            End Get
        End Property

        ''' <summary>
        ''' Explicit interface member, visible only through ICollection; it gives the same count as
        ''' 数量.
        ''' </summary>
        Private ReadOnly Property Count As Integer Implements ICollection(Of 键值II(Of 值类型1, 值类型2)).Count
            Get
                Return _entries.Count
            End Get
        End Property

        Private ReadOnly Property IsReadOnly As Boolean Implements ICollection(Of 键值II(Of 值类型1, 值类型2)).IsReadOnly
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' The interface Add appends without checking names, so duplicates can appear and name
        ''' lookups then see only the first.
        ''' </summary>
        Private Sub Add(ByVal item As 键值II(Of 值类型1, 值类型2)) Implements ICollection(Of 键值II(Of 值类型1, 值类型2)).Add
            _entries.Add(item)
        End Sub
#End Region
#Region "依据键名称/满足条件获取函数"
        ''' <summary>
        ''' 测试当前字典集合中是否包含指定键名称的键值
        ''' </summary>
        ''' <param name="键名称">定义需要查找的键名称</param>
        ''' <returns>返回一个逻辑值,表示是否找到该键名称</returns>
        Public Function 包含(ByVal 键名称 As String) As Boolean
            For Each obj As 键值II(Of 值类型1, 值类型2) In _entries
                ' Same match rule as the indexer, so this returns True exactly when the indexer
                ' would return an entry.
                If obj.键名称 = 键名称 Then
                    Return True
                End If
            Next
            Return False
        End Function
        ''' <summary>
        ''' 测试当前字典集合中是否包含符合条件的键值
        ''' </summary>
        ''' <param name="满足条件">定义具有包含的条件,表示那些键值经过函数返回可以作为结果被包含</param>
        ''' <returns>返回一个逻辑值,表示是否探测到符合条件的键值</returns>
        Public Function 包含(ByVal 满足条件 As Func(Of 键值II(Of 值类型1, 值类型2), Boolean)) As Boolean
            For Each obj As 键值II(Of 值类型1, 值类型2) In _entries
                ' Stops at the first entry the predicate accepts; an empty collection gives False.
                If 满足条件.Invoke(obj) Then
                    Return True
                End If
            Next
            Return False
        End Function
        ''' <summary>
        ''' 获取符合条件的所有键值
        ''' </summary>
        ''' <param name="满足条件">确定配对机制的函数</param>
        ''' <returns>返回符合条件的键值列表</returns>
        Public Function 提取键值(ByVal 满足条件 As Func(Of 键值II(Of 值类型1, 值类型2), Boolean)) As List(Of 键值II(Of 值类型1, 值类型2))
            ' Builds a new list, so adding to or removing from it leaves the collection unchanged.
            ' The entry objects are shared, however, so editing their fields changes the stored
            ' entries.
            Dim l As New List(Of 键值II(Of 值类型1, 值类型2))
            For Each obj As 键值II(Of 值类型1, 值类型2) In _entries
                If 满足条件.Invoke(obj) Then
                    l.Add(obj)
                End If
            Next
            Return l
        End Function

        ''' <summary>
        ''' 获取符合条件的所有键值名称
        ''' </summary>
        ''' <param name="满足条件">确定配对机制的函数</param>
        ''' <returns>返回符合条件的键名称列表</returns>
        Public Function 提取键名称(ByVal 满足条件 As Func(Of 键值II(Of 值类型1, 值类型2), Boolean)) As List(Of String)
            ' Names are collected in list order, and a duplicated name appears once for each
            ' matching entry.
            Dim l As New List(Of String)
            For Each obj As 键值II(Of 值类型1, 值类型2) In _entries
                If 满足条件.Invoke(obj) Then
                    l.Add(obj.键名称)
                End If
            Next
            Return l
        End Function
#End Region
    End Class
End Module
End Namespace
