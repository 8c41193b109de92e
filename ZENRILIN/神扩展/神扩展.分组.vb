Imports System.Runtime.CompilerServices
Imports System.Reflection
Namespace ZENRILIN.神扩展
Partial Public Module 神扩展
    ''' <summary>
    ''' Returns the folder of the file that holds this assembly, which need not be the folder of the
    ''' program that started the process.
    ''' </summary>
    Public Function 当前程序所在文件夹() As String
        ' Location is the full path of the loaded assembly file, including the file name.
        Dim F As String = System.Reflection.Assembly.GetExecutingAssembly.Location
        ' Cuts at the last backslash, so "C:\App\tool.exe" becomes "C:\App" with no trailing
        ' backslash.
        F = F.Substring(0, F.LastIndexOf("\"))
        Dim _ReturnValue As String = F
        If F.EndsWith("\") Then _ReturnValue = "\" & F
        Return _ReturnValue
    End Function
    ''' <summary>
    ''' Groups items by key, dropping Nothing and every item 排除条件 matches. Items keep their
    ''' collected order inside a group.
    ''' </summary>
    <Extension()>
    Public Function 分组(Of T)(Obj As ICollection(Of T), 分组依据 As Func(Of T, Object), Optional 排除条件 As Func(Of T, Boolean) = Nothing) As List(Of List(Of T))
        ' Working copy that the passes below consume by removal, so the caller's collection is
        ' never changed.
        Dim List1 As New List(Of T)
        遍历_高速无序(Of T)(Obj, Sub(I)
                                    List1.Add(I)
                                End Sub)
        ' List1 then keeps the order in which items were delivered. Groups and the items inside
        ' them follow that order.
        List1.Reverse()
        ' One inner list per distinct key, each holding at least one item.
        Dim _ReturnValue As New List(Of List(Of T))
        ' Each pass removes its head plus every null or excluded item it meets, so the loop always
        ' ends. Groups come out in the order their heads were collected. Example: keys A, B, A, C
        ' give [1st, 3rd], [2nd], [4th].
        Do While List1.Count <> 0
            ' The first item accepted in a pass becomes the head whose key defines this group.
            Dim List2 As New List(Of T)
            ' Reading the reversed list from the end visits items in the order they were
            ' collected. RemoveAt(N) only shifts indices that were already visited.
            For N = List1.Count - 1 To 0 Step -1
                ' Indices above N have already been visited or removed, so reading List1(N) after
                ' earlier RemoveAt calls still gets an unvisited item.
                Dim V = List1(N)
                ' For a value-type T this test is always False, so no item is dropped for being
                ' null.
                If V Is Nothing Then
                    ' Dropped items are removed at once so that later passes do not test them
                    ' again.
                    List1.RemoveAt(N)
                ElseIf 排除条件 IsNot Nothing AndAlso 排除条件(V) Then
                    ' The exclusion test runs before the key selector, so 分组依据 is never called on
                    ' an excluded item.
                    List1.RemoveAt(N)
                ElseIf List2.Count = 0 OrElse 分组依据(List2(0)) = 分组依据(V) Then
                    ' Keys are compared with Visual Basic's late-bound = on Object, so strings and
                    ' numbers compare by value. The head's key is recomputed for every candidate,
                    ' so a pass calls 分组依据 twice per remaining item.
                    List2.Add(V)
                    ' Removing grouped items is what shrinks List1. Items with other keys stay for
                    ' a later pass.
                    List1.RemoveAt(N)
                End If
            Next
            ' A pass that met only null or excluded items yields no group.
            If List2.Count = 0 Then
            Else
                ' Groups are appended in the order their heads were found.
                _ReturnValue.Add(List2)
            End If
        Loop
        ' An empty source, or one whose items are all null or excluded, gives an empty list.
        Return _ReturnValue
    End Function
    ''' <summary>
    ''' Builds one group per condition, in condition order, after dropping Nothing and excluded
    ''' items.
    ''' </summary>
    <Extension()>
    Public Function 分组(Of T)(Obj As ICollection(Of T), 分组依据 As Func(Of T, Boolean)(), Optional 排除条件 As Func(Of T, Boolean) = Nothing) As List(Of List(Of T))
        ' Unlike the key overload, the result can hold fewer groups than there are conditions, and
        ' the same item may appear in more than one group.
        Dim _ReturnValue As New List(Of List(Of T))
        ' Each condition rescans the whole collection, so an item can land in several groups or in
        ' none. A condition with no match adds no group, so a group's index need not equal its
        ' condition's index. An empty condition array returns an empty list.
        For N1 = 0 To 分组依据.Length - 1
            ' The working list is rebuilt from the source for every condition, so the source is
            ' read once per condition.
            Dim List1 As New List(Of T)
            遍历_高速无序(Of T)(Obj, Sub(I)
                                        List1.Add(I)
                                    End Sub)
            ' Reversed so that the backward loop below meets items in delivery order, keeping each
            ' group in that order.
            List1.Reverse()
            Dim List2 As New List(Of T)
            ' The condition is only called for items that survived the null and exclusion checks.
            ' A Nothing entry in the array throws when it is first called.
            Dim 检查分组 = 分组依据(N1)
            ' Matching items are not removed here. List1 is discarded after this condition, so
            ' removals only skip items within this scan.
            For N2 = List1.Count - 1 To 0 Step -1
                Dim V = List1(N2)
                If V Is Nothing Then
                    List1.RemoveAt(N2)
                ElseIf 排除条件 IsNot Nothing AndAlso 排除条件(V) Then
                    List1.RemoveAt(N2)
                ElseIf 检查分组(V) Then
                    List2.Add(V)
                End If
            Next
            ' Skipping empty groups shifts the positions of later groups down by one each time.
            If List2.Count = 0 Then
            Else
                _ReturnValue.Add(List2)
            End If
        Next
        Return _ReturnValue
    End Function
    ''' <summary>
    ''' Same pass-based key grouping as the generic overload, over a DataTable's rows. Items come in
    ''' as Object and are converted to DataRow when added, so any other element type throws
    ''' InvalidCastException.
    ''' </summary>
    <Extension()>
    Public Function 分组(Obj As DataRowCollection, 分组依据 As Func(Of DataRow, Object), Optional 排除条件 As Func(Of DataRow, Boolean) = Nothing) As List(Of List(Of DataRow))
        Dim List1 As New List(Of DataRow)
        遍历_高速无序(Of Object)(Obj, Sub(I)
                                          List1.Add(I)
                                      End Sub)
        List1.Reverse()
        Dim _ReturnValue As New List(Of List(Of DataRow))
        Do While List1.Count <> 0
            Dim List2 As New List(Of DataRow)
            For N = List1.Count - 1 To 0 Step -1
                Dim V = List1(N)
                If V Is Nothing Then
                    List1.RemoveAt(N)
                ElseIf 排除条件 IsNot Nothing AndAlso 排除条件(V) Then
                    List1.RemoveAt(N)
                ElseIf List2.Count = 0 OrElse 分组依据(List2(0)) = 分组依据(V) Then
                    List2.Add(V)
                    List1.RemoveAt(N)
                End If
            Next
            If List2.Count = 0 Then
            Else
                _ReturnValue.Add(List2)
            End If
        Loop
        Return _ReturnValue
    End Function
    ''' <summary>
    ''' Condition-based grouping over DataTable rows, with the same Object-to-DataRow conversion on
    ''' collection.
    ''' </summary>
    <Extension()>
    Public Function 分组(Obj As DataRowCollection, 分组依据 As Func(Of DataRow, Boolean)(), Optional 排除条件 As Func(Of DataRow, Boolean) = Nothing) As List(Of List(Of DataRow))
        Dim _ReturnValue As New List(Of List(Of DataRow))
        For N1 = 0 To 分组依据.Length - 1
            Dim List1 As New List(Of DataRow)
            遍历_高速无序(Of Object)(Obj, Sub(I)
                                              List1.Add(I)
                                          End Sub)
            List1.Reverse()
            Dim List2 As New List(Of DataRow)
            Dim 检查分组 = 分组依据(N1)
            For N2 = List1.Count - 1 To 0 Step -1
                Dim V = List1(N2)
                If V Is Nothing Then
                    List1.RemoveAt(N2)
                ElseIf 排除条件 IsNot Nothing AndAlso 排除条件(V) Then
                    List1.RemoveAt(N2)
                ElseIf 检查分组(V) Then
                    List2.Add(V)
                End If
            Next
            If List2.Count = 0 Then
            Else
                _ReturnValue.Add(List2)
            End If
        Next
        Return _ReturnValue
    End Function
    ''' <summary>
    ''' Key grouping over the rows of a DataGridView. Rows are converted from Object on collection,
    ''' and each result list holds the row objects themselves.
    ''' </summary>
    <Extension()>
    Public Function 分组(Obj As DataGridViewRowCollection, 分组依据 As Func(Of DataGridViewRow, Object), Optional 排除条件 As Func(Of DataGridViewRow, Boolean) = Nothing) As List(Of List(Of DataGridViewRow))
        Dim List1 As New List(Of DataGridViewRow)
        遍历_高速无序(Of Object)(Obj, Sub(I)
                                          List1.Add(I)
                                      End Sub)
        List1.Reverse()
        Dim _ReturnValue As New List(Of List(Of DataGridViewRow))
        Do While List1.Count <> 0
            Dim List2 As New List(Of DataGridViewRow)
            For N = List1.Count - 1 To 0 Step -1
                Dim V = List1(N)
                If V Is Nothing Then
                    List1.RemoveAt(N)
                ElseIf 排除条件 IsNot Nothing AndAlso 排除条件(V) Then
                    List1.RemoveAt(N)
                ElseIf List2.Count = 0 OrElse 分组依据(List2(0)) = 分组依据(V) Then
                    List2.Add(V)
                    List1.RemoveAt(N)
                End If
            Next
            If List2.Count = 0 Then
            Else
                _ReturnValue.Add(List2)
            End If
        Loop
        Return _ReturnValue
    End Function
    ''' <summary>
    ''' Condition-based grouping over DataGridView rows. One row can satisfy several conditions and
    ''' appear in several groups.
    ''' </summary>
    <Extension()>
    Public Function 分组(Obj As DataGridViewRowCollection, 分组依据 As Func(Of DataGridViewRow, Boolean)(), Optional 排除条件 As Func(Of DataGridViewRow, Boolean) = Nothing) As List(Of List(Of DataGridViewRow))
        Dim _ReturnValue As New List(Of List(Of DataGridViewRow))
        For N1 = 0 To 分组依据.Length - 1
            Dim List1 As New List(Of DataGridViewRow)
            遍历_高速无序(Of Object)(Obj, Sub(I)
                                              List1.Add(I)
                                          End Sub)
            List1.Reverse()
            Dim List2 As New List(Of DataGridViewRow)
            Dim 检查分组 = 分组依据(N1)
            For N2 = List1.Count - 1 To 0 Step -1
                Dim V = List1(N2)
                If V Is Nothing Then
                    List1.RemoveAt(N2)
                ElseIf 排除条件 IsNot Nothing AndAlso 排除条件(V) Then
                    List1.RemoveAt(N2)
                ElseIf 检查分组(V) Then
                    List2.Add(V)
                End If
            Next
            If List2.Count = 0 Then
            Else
                _ReturnValue.Add(List2)
            End If
        Next
        Return _ReturnValue
    End Function
    ''' <summary>
    ''' For an untyped collection T cannot be inferred from Obj, so callers name it or let the
    ''' lambdas fix it. Each element is converted to T when added, and an element of another type
    ''' throws.
    ''' </summary>
    <Extension()>
    Public Function 分组(Of T)(Obj As ICollection, 分组依据 As Func(Of T, Object), Optional 排除条件 As Func(Of T, Boolean) = Nothing) As List(Of List(Of T))
        Dim List1 As New List(Of T)
        遍历_高速无序(Of Object)(Obj, Sub(I)
                                          List1.Add(I)
                                      End Sub)
        List1.Reverse()
        Dim _ReturnValue As New List(Of List(Of T))
        Do While List1.Count <> 0
            Dim List2 As New List(Of T)
            For N = List1.Count - 1 To 0 Step -1
                Dim V = List1(N)
                If V Is Nothing Then
                    List1.RemoveAt(N)
                ElseIf 排除条件 IsNot Nothing AndAlso 排除条件(V) Then
                    List1.RemoveAt(N)
                ElseIf List2.Count = 0 OrElse 分组依据(List2(0)) = 分组依据(V) Then
                    List2.Add(V)
                    List1.RemoveAt(N)
                End If
            Next
            If List2.Count = 0 Then
            Else
                _ReturnValue.Add(List2)
            End If
        Loop
        Return _ReturnValue
    End Function
    ''' <summary>
    ''' Untyped counterpart of the condition overload. The element conversion to T happens once per
    ''' condition, since the source is re-collected for each one.
    ''' </summary>
    <Extension()>
    Public Function 分组(Of T)(Obj As ICollection, 分组依据 As Func(Of T, Boolean)(), Optional 排除条件 As Func(Of T, Boolean) = Nothing) As List(Of List(Of T))
        Dim _ReturnValue As New List(Of List(Of T))
        For N1 = 0 To 分组依据.Length - 1
            Dim List1 As New List(Of T)
            遍历_高速无序(Of Object)(Obj, Sub(I)
                                              List1.Add(I)
                                          End Sub)
            List1.Reverse()
            Dim List2 As New List(Of T)
            Dim 检查分组 = 分组依据(N1)
            For N2 = List1.Count - 1 To 0 Step -1
                Dim V = List1(N2)
                If V Is Nothing Then
                    List1.RemoveAt(N2)
                ElseIf 排除条件 IsNot Nothing AndAlso 排除条件(V) Then
                    List1.RemoveAt(N2)
                ElseIf 检查分组(V) Then
                    List2.Add(V)
                End If
            Next
            If List2.Count = 0 Then
            Else
                _ReturnValue.Add(List2)
            End If
        Next
        Return _ReturnValue
    End Function
    ''' <summary>
    ''' Serves any sequence that is not an ICollection(Of T). Overload resolution prefers the
    ''' ICollection(Of T) form when both apply.
    ''' </summary>
    <Extension()>
    Public Function 分组(Of T)(Obj As IEnumerable(Of T), 分组依据 As Func(Of T, Object), Optional 排除条件 As Func(Of T, Boolean) = Nothing) As List(Of List(Of T))
        Dim List1 As New List(Of T)
        遍历_高速无序(Of T)(Obj, Sub(I)
                                    List1.Add(I)
                                End Sub)
        List1.Reverse()
        Dim _ReturnValue As New List(Of List(Of T))
        Do While List1.Count <> 0
            Dim List2 As New List(Of T)
            For N = List1.Count - 1 To 0 Step -1
                Dim V = List1(N)
                If V Is Nothing Then
                    List1.RemoveAt(N)
                ElseIf 排除条件 IsNot Nothing AndAlso 排除条件(V) Then
                    List1.RemoveAt(N)
                ElseIf List2.Count = 0 OrElse 分组依据(List2(0)) = 分组依据(V) Then
                    List2.Add(V)
                    List1.RemoveAt(N)
                End If
            Next
            If List2.Count = 0 Then
            Else
                _ReturnValue.Add(List2)
            End If
        Loop
        Return _ReturnValue
    End Function
    ''' <summary>
    ''' Condition grouping over any sequence. The sequence is enumerated again for each condition,
    ''' so it must give the same items each time.
    ''' </summary>
    <Extension()>
    Public Function 分组(Of T)(Obj As IEnumerable(Of T), 分组依据 As Func(Of T, Boolean)(), Optional 排除条件 As Func(Of T, Boolean) = Nothing) As List(Of List(Of T))
        Dim _ReturnValue As New List(Of List(Of T))
        For N1 = 0 To 分组依据.Length - 1
            Dim List1 As New List(Of T)
            遍历_高速无序(Of T)(Obj, Sub(I)
                                        List1.Add(I)
                                    End Sub)
            List1.Reverse()
            Dim List2 As New List(Of T)
            Dim 检查分组 = 分组依据(N1)
            For N2 = List1.Count - 1 To 0 Step -1
                Dim V = List1(N2)
                If V Is Nothing Then
                    List1.RemoveAt(N2)
                ElseIf 排除条件 IsNot Nothing AndAlso 排除条件(V) Then
                    List1.RemoveAt(N2)
                ElseIf 检查分组(V) Then
                    List2.Add(V)
                End If
            Next
            If List2.Count = 0 Then
            Else
                _ReturnValue.Add(List2)
            End If
        Next
        Return _ReturnValue
    End Function
    ''' <summary>
    ''' Splits into consecutive chunks by position with no key or filter: null items are kept, and
    ''' order is preserved.
    ''' </summary>
    <Extension()>
    Public Function 分组(Of T)(Obj As ICollection(Of T), 每组数量 As Integer) As List(Of List(Of T))
        Dim _ReturnValue As New List(Of List(Of T))
        ' C counts the items placed in full chunks, so the leftover tail starts at index C.
        Dim C As Integer = 0
        ' Only full chunks are cut here, and the tail starting at C is added below. Example: 10
        ' items in chunks of 3 give [0-2], [3-5], [6-8], then [9]. With fewer items than the chunk
        ' size, all of them form one group. An empty source gives no group.
        For N1 = 0 To Obj.Count - 每组数量 Step 每组数量
            Dim 分组内容 As New List(Of T)
            For N2 = 0 To 每组数量 - 1
                If N1 + N2 >= Obj.Count Then
                    Exit For
                Else
                    分组内容.Add(Obj(N1 + N2))
                    C += 1
                End If
            Next
            If 分组内容.Count = 0 Then
            Else
                _ReturnValue.Add(分组内容)
            End If
        Next
        ' When 每组数量 exceeds the item count the full-chunk loop never runs, C stays 0, and
        ' everything goes into this one group. With 7 items and size 10 the result is [0-6].
        If Obj.Count - C > 0 Then
            Dim 分组内容 As New List(Of T)
            For N1 = C To Obj.Count - 1 Step 1
                分组内容.Add(Obj(N1))
            Next
            _ReturnValue.Add(分组内容)
        End If
        Return _ReturnValue
    End Function
    ''' <summary>
    ''' Positional chunking for any sequence, with the same full-chunk-then-tail split as the
    ''' collection overload.
    ''' </summary>
    <Extension()>
    Public Function 分组(Of T)(Obj As IEnumerable(Of T), 每组数量 As Integer) As List(Of List(Of T))
        Dim _ReturnValue As New List(Of List(Of T))
        ' C plays the same role as in the collection overload: the start index of the tail.
        Dim C As Integer = 0
        ' Obj.Count and the indexer run against the source on every step, so it must yield the
        ' same items each time it is enumerated.
        For N1 = 0 To Obj.Count - 每组数量 Step 每组数量
            Dim 分组内容 As New List(Of T)
            For N2 = 0 To 每组数量 - 1
                If N1 + N2 >= Obj.Count Then
                    Exit For
                Else
                    分组内容.Add(Obj(N1 + N2))
                    C += 1
                End If
            Next
            If 分组内容.Count = 0 Then
            Else
                _ReturnValue.Add(分组内容)
            End If
        Next
        If Obj.Count - C > 0 Then
            Dim 分组内容 As New List(Of T)
            For N1 = C To Obj.Count - 1 Step 1
                分组内容.Add(Obj(N1))
            Next
            _ReturnValue.Add(分组内容)
        End If
        Return _ReturnValue
    End Function
    ''' <summary>
    ''' Chunking for an untyped collection. Each element is converted to T as it is copied, so a
    ''' mismatched element type throws.
    ''' </summary>
    <Extension()>
    Public Function 分组(Of T)(Obj As ICollection, 每组数量 As Integer) As List(Of List(Of T))
        Dim _ReturnValue As New List(Of List(Of T))
        Dim C As Integer = 0
        For N1 = 0 To Obj.Count - 每组数量 Step 每组数量
            Dim 分组内容 As New List(Of T)
            For N2 = 0 To 每组数量 - 1
                If N1 + N2 >= Obj.Count Then
                    Exit For
                Else
                    分组内容.Add(Obj(N1 + N2))
                    C += 1
                End If
            Next
            If 分组内容.Count = 0 Then
            Else
                _ReturnValue.Add(分组内容)
            End If
        Next
        If Obj.Count - C > 0 Then
            Dim 分组内容 As New List(Of T)
            For N1 = C To Obj.Count - 1 Step 1
                分组内容.Add(Obj(N1))
            Next
            _ReturnValue.Add(分组内容)
        End If
        Return _ReturnValue
    End Function
    ''' <summary>
    ''' Builds tab-separated text: a header line of column header texts, then one line per grid row
    ''' with its cell values in column order, lines joined by line breaks.
    ''' </summary>
    <Extension()>
    Public Function 导出数据到字符串(DGV As DataGridView) As String
        Dim 标题 As New List(Of String)
        遍历(DGV.Columns, Sub(I As DataGridViewColumn) 标题.Add(I.HeaderText))
        Dim Strs As New List(Of String)
        添加(Strs, 合并成字符串(标题, vbTab), False)
        遍历(DGV.Rows, Sub(I1 As DataGridViewRow)
                                 Dim 合并内容 As New List(Of String)
                                 遍历(Of DataGridViewCell)(I1.Cells, Sub(I2) 合并内容.Add(I2.Value))
                                 添加(Strs, 合并成字符串(合并内容, vbTab))
                             End Sub)
        Return 合并成字符串(Strs, vbNewLine)
    End Function
    ''' <summary>
    ''' Same layout as the grid export, with column names as headers and each row's ItemArray as its
    ''' fields in column order.
    ''' </summary>
    <Extension()>
    Public Function 导出数据到字符串(DT As DataTable) As String
        Dim 标题 As New List(Of String)
        遍历(DT.Columns, Sub(I As DataColumn) 标题.Add(I.ColumnName))
        Dim Strs As New List(Of String)
        添加(Strs, 合并成字符串(标题, vbTab), False)
        遍历(DT.Rows, Sub(I As DataRow) 添加(Strs, 合并成字符串(I.ItemArray, vbTab)))
        Return 合并成字符串(Strs, vbNewLine)
    End Function
    ''' <summary>
    ''' The template is used only so that T can be inferred, which lets a list of an anonymous type
    ''' be declared. The template itself is not added, and the list starts empty.
    ''' </summary>
    <Extension()>
    Public Function 创建匿名类列表(Of T As Class)(匿名类模板 As T) As List(Of T)
        Return New List(Of T)
    End Function
    <Extension()>
    Public Function 项(Of TKyey, TValue)(Dic As Dictionary(Of TKyey, TValue), 项索引 As Integer) As KeyValuePair(Of TKyey, TValue)
        ' Position follows the dictionary's enumeration order, and ElementAt walks from the start
        ' on every call. An index outside 0 to Count - 1 throws.
        Return Dic.ElementAt(项索引)
    End Function
    <Extension()>
    Public Function Unicode编码2(S As String) As String
        Return S.StringToUnicode
    End Function
    <Extension()>
    Public Function Unicode解码(S As String) As String
        Return S.UnicodeToString
    End Function
    ''' <summary>
    ''' Each integer overload walks the characters of the value's decimal text, so 305 yields '3',
    ''' '0', '5', and a negative value starts with its sign.
    ''' </summary>
    <Extension()>
    Public Function GetEnumerator(T As Long) As IEnumerator(Of Char)
        Return T.ToString.GetEnumerator
    End Function
    <Extension()>
    Public Function GetEnumerator(T As Int32) As IEnumerator(Of Char)
        Return T.ToString.GetEnumerator
    End Function
    <Extension()>
    Public Function GetEnumerator(T As Int16) As IEnumerator(Of Char)
        Return T.ToString.GetEnumerator
    End Function
    <Extension()>
    Public Function GetEnumerator(T As UInt64) As IEnumerator(Of Char)
        Return T.ToString.GetEnumerator
    End Function
    <Extension()>
    Public Function GetEnumerator(T As UInt32) As IEnumerator(Of Char)
        Return T.ToString.GetEnumerator
    End Function
    <Extension()>
    Public Function GetEnumerator(T As UInt16) As IEnumerator(Of Char)
        Return T.ToString.GetEnumerator
    End Function
    ''' <summary>
    ''' The object passed in only fixes T. The callback receives FieldInfo descriptions, not field
    ''' values, and reads values through them if needed.
    ''' </summary>
    <Extension()>
    Public Sub 遍历字段(Of T As Class)(遍历对象 As T, 遍历过程 As Action(Of FieldInfo))
        ' Uses the declared type T, not the runtime type, so fields that only a subclass adds are
        ' not visited.
        Dim T1 = GetType(T)
        ' Instance alone means Shared fields are never visited.
        Dim Flag As BindingFlags = BindingFlags.Instance Or
                                   BindingFlags.Public Or
                                   BindingFlags.NonPublic
        ' Inherited public and protected fields are returned, but private fields of base classes
        ' are not.
        For Each F In T1.GetFields(Flag)
            遍历过程(F)
        Next
    End Sub
End Module
End Namespace
