' Provides a JSON-to-object helper and an ordered key/value collection that can be written to and
' read from INI-style text. The collection keeps its entries in one list, in insertion order.
' Every lookup by key is a linear scan. Most writers update the first entry with a matching key
' instead of adding a second one. 添加 instead generates a fresh key, and 键值列表 hands out the list
' itself.
Imports ZENRILIN.神扩展
Namespace ZENRILIN.神扩展
Partial Public Module DORVAZO
    ''' <summary>
    ''' JSON字符串转换为目标类型,目标类型反序列化的格式默认与Json序列化一致,但属性名称前面多两个点,存值时不用管它.
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="Json字符串"></param>
    ''' <returns></returns>
    Public Function Json反序列化到DS字典(Of T As Class)(ByVal Json字符串 As String) As T
        ' The conversion is left entirely to 反射.Json序列化; this wrapper only fixes the target type
        ' through T.
        Return 反射.Json序列化.反序列化(Of T)(Json字符串)
    End Function

    ''' <summary>
    ''' 字典项
    ''' </summary>
    <Serializable> Public NotInheritable Class 键值(Of 值类型)
        ''' <summary>
        ''' Nothing stops two entries from sharing a name. The collection's key-based methods act on
        ''' the first match, except the indexer setter, which updates all of them.
        ''' </summary>
        Public 键名称 As String
        Public 值 As 值类型
        Public Overrides Function ToString() As String
            Return $"{键名称} = {值}"
        End Function
        Public Overloads Function ToString(ByVal 字符串使用双引号包裹 As Boolean, Optional ByVal 值为空时返回 As String = "", Optional ByVal 日期格式化字符串 As String = "yyyy/MM/dd HH:mm:ss") As String
            Dim ReturnValue As String = ""
            Dim ValueType As Type
            Dim 需要包裹 As Boolean
            ' Casting to Object lets the same Nothing test work for any 值类型. A non-nullable value
            ' type is never Nothing, so it always takes the Else branch.
            Dim 值是空值 As Boolean = (DirectCast(值, Object) Is Nothing)

            If 值是空值 Then
                ReturnValue = 值为空时返回
            Else
                ' Other types keep their own ToString text and are never quoted. For example, an
                ' Int32 value 5 under key "n" gives n = 5.
                ReturnValue = 值.ToString()
                ValueType = 值.GetType()
                需要包裹 = False

                If ValueType = GetType(String) Then
                    需要包裹 = True
                End If

                ' Dates replace the plain ToString text with the given format pattern and are then
                ' treated like strings for quoting.
                If ValueType = GetType(Date) OrElse ValueType = GetType(DateTimeOffset) Then
                    需要包裹 = True
                    ReturnValue = Format(值, 日期格式化字符串)
                End If

                ' Quoting applies only to String, Date and DateTimeOffset, and only when the
                ' caller asks. For example, key "Name" with value abc gives Name = "abc" when
                ' asked, and Name = abc otherwise.
                If 需要包裹 Then
                    If 字符串使用双引号包裹 Then
                        ReturnValue = $"""{ReturnValue}"""
                    End If
                End If
            End If

            ' A null value still produces a line: with the default empty replacement, key "k"
            ' gives "k = ".
            Return $"{键名称} = {ReturnValue}"
        End Function
    End Class
    <Serializable>
    Partial Public NotInheritable Class IniDictionary(Of 值类型)
        Implements Collections.Generic.ICollection(Of 键值(Of 值类型))

        ''' <summary>
        ''' This is the only storage. Every member below reads or changes this list, and 键值列表
        ''' exposes it directly.
        ''' </summary>
        Private ReadOnly _items As New List(Of 键值(Of 值类型))

        ''' <summary>
        ''' 生成树结构
        ''' </summary>
        ''' <param name="限制到级别">小于0则不限</param>
        ''' <returns></returns>
        Public Function 生成树结构(Optional ByVal 限制到级别 As Int32 = -1) As List(Of 字典项节点)
            Return _items.生成树结构(限制到级别)
        End Function
        Public Function 生成INI字符串(节点名称 As String, Optional 字符串类型使用双引号包裹 As Boolean = True, Optional 结尾追加回车换行 As Boolean = True, Optional 忽略空值项 As Boolean = False, Optional 值为空时返回 As String = "", Optional 日期格式化字符串 As String = "yyyy/MM/dd HH:mm:ss") As String
            Dim SB As New List(Of String)

            If Not String.IsNullOrWhiteSpace(节点名称) Then
                ' The section header is written only for a non-blank name, so the parameterless
                ' overload produces bare key lines.
                SB.添加($"[{节点名称}]")
            End If

            _items.遍历(
                Sub(Item)
                    ' With 忽略空值项 set, an entry that is Nothing, or whose value is Nothing, is
                    ' skipped, so no line is written for it.
                    If 忽略空值项 AndAlso (DirectCast(Item, Object) Is Nothing OrElse DirectCast(Item.值, Object) Is Nothing) Then Return
                    SB.添加(Item.ToString(字符串类型使用双引号包裹, 值为空时返回, 日期格式化字符串))
                End Sub
            )

            If 结尾追加回车换行 Then
                ' An empty last line makes the text end with a line break after the last entry.
                SB.添加("")
            End If

            ' Entries are joined with CRLF. For example, section "A" with entries k1 and k2 gives
            ' "[A]", "k1 = v1" and "k2 = v2" on separate lines, plus a trailing CRLF when 结尾追加回车换行
            ' is set.
            Return SB.合并成字符串(vbCrLf)
        End Function
        Public Function 生成INI字符串(Optional 字符串类型使用双引号包裹 As Boolean = True, Optional 结尾追加回车换行 As Boolean = True, Optional 忽略空值项 As Boolean = False, Optional 值为空时返回 As String = "", Optional 日期格式化字符串 As String = "yyyy/MM/dd HH:mm:ss") As String
            Return 生成INI字符串("", 字符串类型使用双引号包裹, 结尾追加回车换行, 忽略空值项, 值为空时返回, 日期格式化字符串)
        End Function

        Public Sub 导入INI字符串到字典(ByVal INI字符串 As String)
            Dim Arr() As String

            ' Each element of the split text is handled as one key=value line.
            Arr = INI字符串.分割成数组(True, True)
            ' The key is the text before "=" and the value is the text after it.
            ' Convert.ChangeType throws when that text cannot be converted to 值类型, so one bad line
            ' stops the import partway through.
            Arr.遍历(
                Sub(Item)
                    添加或设置(Item.提取指定字符串之前("="), CType(Convert.ChangeType(Item.提取指定字符串之后("="), GetType(值类型)), 值类型))
                End Sub
            )
        End Sub

        ''' <summary>
        ''' Key matching is an exact, case-sensitive string comparison, and the Get side returns the
        ''' first match. A missing key yields Nothing rather than an exception.
        ''' </summary>
        Default Public Overloads Property 项(ByVal 键名称 As String) As 键值(Of 值类型)
            Get
                For Each Item In _items
                    If Item.键名称 = 键名称 Then
                        Return Item
                    End If
                Next
                Return Nothing
            End Get
            Set(ByVal value As 键值(Of 值类型))
                ' The setter copies only the value into existing entries with that name. It never
                ' adds an entry, so assigning to a missing key has no effect.
                For Each Item In _items
                    If Item.键名称 = 键名称 Then
                        Item.值 = value.值
                    End If
                Next
            End Set
        End Property
        Public ReadOnly Property 键值列表() As List(Of 键值(Of 值类型))
            Get
                ' The caller receives the live list, so adding to it bypasses the duplicate-key
                ' check in 添加或设置.
                Return _items
            End Get
        End Property

        ''' <summary>
        ''' 添加或更新
        ''' </summary>
        ''' <param name="键名称"></param>
        ''' <param name="值"></param>
        ''' <returns></returns>
        Public Function 添加或设置(ByVal 键名称 As String, ByVal 值 As 值类型) As 键值(Of 值类型)
            Dim Item As 键值(Of 值类型)

            ' Going through the indexer means only the first entry with this name is updated.
            Item = Me(键名称)
            If Not (DirectCast(Item, Object) Is Nothing) Then
                Item.值 = 值
            Else
                Item = New 键值(Of 值类型)
                Item.键名称 = 键名称
                Item.值 = 值
                _items.Add(Item)
            End If
            ' The returned object is the stored entry itself, so later changes to it change the
            ' collection.
            Return Item
        End Function
        Public Function 添加(ByVal 值 As 值类型) As 键值(Of 值类型)
            ' A GUID without hyphens is 32 hex characters, which gives every added value its own
            ' key.
            Dim 键名称 = Guid.NewGuid().ToString().Replace("-", "")

            Dim Item As 键值(Of 值类型)
            Item = New 键值(Of 值类型)
            Item.键名称 = 键名称
            Item.值 = 值
            _items.Add(Item)
            Return Item
        End Function
        Public Sub 删除(ByVal 键名称 As String)
            For Each Item In _items
                If Item.键名称 = 键名称 Then
                    _items.Remove(Item)
                    ' Returning right after Remove is required: continuing a For Each over a list
                    ' that has just changed would throw InvalidOperationException. Only the first
                    ' match is removed.
                    Return
                End If
            Next
        End Sub
        Public Sub 删除(ByVal 满足条件 As Func(Of 键值(Of 值类型), Boolean))
            ' Walking backwards keeps the remaining indexes valid. For example, in [a,b,c],
            ' removing b at index 1 shifts only c, which has already been visited.
            For i = _items.Count - 1 To 0 Step -1
                Dim Item = _items(i)
                If 满足条件.Invoke(Item) Then
                    _items.RemoveAt(i)
                End If
            Next
        End Sub

        Public ReadOnly Property 数量 As Int32
            Get
                Return _items.Count
            End Get
        End Property
        ''' <summary>
        ''' This explicit ICollection member returns the same number as 数量.
        ''' </summary>
        Private ReadOnly Property Count As Int32 Implements Generic.ICollection(Of 键值(Of 值类型)).Count
            Get
                Return _items.Count
            End Get
        End Property
        Private ReadOnly Property IsReadOnly As Boolean Implements Generic.ICollection(Of 键值(Of 值类型)).IsReadOnly
            Get
                Return False
            End Get
        End Property

        Public Sub 清空()
            _items.Clear()
        End Sub

        Public Function 包含(ByVal 键名称 As String) As Boolean
            Dim ReturnValue = False
            ' The scan does not stop at the first hit, but the result is the same: True when any
            ' entry matches.
            For Each Item In _items
                If Item.键名称 = 键名称 Then
                    ReturnValue = True
                End If
            Next
            Return ReturnValue
        End Function
        Public Function 包含(ByVal 满足条件 As Func(Of 键值(Of 值类型), Boolean)) As Boolean
            For Each Item In _items
                If 满足条件.Invoke(Item) Then Return True
            Next
            Return False
        End Function
        Public Function 提取键值(ByVal 满足条件 As Func(Of 键值(Of 值类型), Boolean)) As List(Of 键值(Of 值类型))
            Dim ReturnValue As New List(Of 键值(Of 值类型))

            For Each Item In _items
                If 满足条件.Invoke(Item) Then
                    ReturnValue.Add(Item)
                End If
            Next
            Return ReturnValue
        End Function
        Public Function 提取键名称(ByVal 满足条件 As Func(Of 键值(Of 值类型), Boolean)) As List(Of String)
            Dim ReturnValue As New List(Of String)

            For Each Item In _items
                If 满足条件.Invoke(Item) Then
                    ReturnValue.Add(Item.键名称)
                End If
            Next
            Return ReturnValue
        End Function
        Public Overrides Function ToString() As String
            ' Each entry uses its plain "key = value" form, so strings are never quoted here.
            Return _items.合并成字符串(Function(Item) Item.ToString())
        End Function
        Public Function 输出字符串() As String
            Return _items.合并成字符串(Function(Item) Item.ToString)
        End Function
        Public Function 输出字符串(ByVal 分割符 As String, Optional 包含键名称 As Boolean = True) As String
            Dim ReturnValue As String

            If 包含键名称 Then
                ' For example, key "k" with value 5 and separator ":" gives "k:5".
                ReturnValue = _items.合并成字符串(Function(Item) $"{Item.键名称}{分割符}{Item.值}")
            Else
                ReturnValue = _items.合并成字符串(Function(Item) $"{Item.值}")
            End If

            Return ReturnValue
        End Function

        ''' <summary>
        ''' A copy of the passed entry is stored, not the instance itself. The interface's Add
        ''' therefore merges by key just like 添加或设置.
        ''' </summary>
        Private Sub Add(ByVal item As 键值(Of 值类型)) Implements Generic.ICollection(Of 键值(Of 值类型)).Add
            Dim Item0 = Me(item.键名称)
            If Not (DirectCast(Item0, Object) Is Nothing) Then
                Item0.值 = item.值
            Else
                Item0 = New 键值(Of 值类型)
                Item0.键名称 = item.键名称
                Item0.值 = item.值
                _items.Add(Item0)
            End If
        End Sub
        Private Sub Clear() Implements Generic.ICollection(Of 键值(Of 值类型)).Clear
            _items.Clear()
        End Sub
        Private Function Contains(ByVal item As 键值(Of 值类型)) As Boolean Implements Generic.ICollection(Of 键值(Of 值类型)).Contains
            ' 键值 does not override Equals, so Contains and Remove compare references. An instance
            ' given to Add is not the stored copy and will not be found.
            Return _items.Contains(item)
        End Function
        Private Sub CopyTo(array() As 键值(Of 值类型), arrayIndex As Integer) Implements Generic.ICollection(Of 键值(Of 值类型)).CopyTo
            _items.CopyTo(array, arrayIndex)
        End Sub
        Private Function Remove(ByVal item As 键值(Of 值类型)) As Boolean Implements Generic.ICollection(Of 键值(Of 值类型)).Remove
            Return _items.Remove(item)
        End Function

        Public Function GetEnumerator() As Generic.IEnumerator(Of 键值(Of 值类型)) Implements Generic.IEnumerable(Of 键值(Of 值类型)).GetEnumerator
            Return _items.GetEnumerator
        End Function

        Private Function IEnumerable_GetEnumerator() As IEnumerator Implements Collections.IEnumerable.GetEnumerator
            Return _items.GetEnumerator
        End Function

        Public Overloads Function 提取(ByVal ParamArray 值参数() As Object) As List(Of 键值(Of 值类型))
            ' Both missing arguments and an empty argument list return Nothing rather than an
            ' empty list.
            If 值参数.是空对象或零长度() Then Return Nothing

            Dim ReturnValue As List(Of 键值(Of 值类型)) = New List(Of 键值(Of 值类型))()

            For Each ItemKeyValue As 键值(Of 值类型) In 键值列表
                Dim 参数索引 As Int32 = 0
                Dim 参数列表 As List(Of Object) = New List(Of Object)()

                参数列表.添加(ItemKeyValue.值)
                值参数.遍历(
                        Sub(値 As Object, ByVal 索引 As Int32)
                            参数列表.Add(値)
                            参数索引 += 1
                        End Sub)

                If 参数索引 >= 值参数.Length Then
                    ReturnValue.Add(ItemKeyValue)
                End If
            Next

            ' No matching entry also gives Nothing, so callers must check for Nothing before
            ' iterating the result.
            If ReturnValue.Count = 0 Then Return Nothing
            Return ReturnValue
        End Function
    End Class
End Module
End Namespace
