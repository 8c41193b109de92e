' Provides extension methods that search, filter and walk ListView column headers, dictionaries,
' DataTable rows, DataGridView rows and general collections by calling a caller-supplied predicate
' or action on each element. Search methods return the first, last or any match, its position, or
' all matching positions, with Nothing or -1 when nothing matches. The 提取 overloads collect
' matches into a new List, and most 移除 overloads collect the non-matches, leaving the source
' unchanged. The 遍历 overloads run a callback on each element, and the Func forms stop as soon as
' the callback returns True. No state is shared between calls.
Namespace ZENRILIN.神扩展

    Partial Public Module 神扩展

#Region "ListViewColumnHeaderCollectionExt"

        ''' <summary>
        ''' Walks the headers by index from 0 to Count - 1 and copies each one the predicate accepts
        ''' into a new list, so the result keeps the column order; an empty collection gives an
        ''' empty list.
        ''' </summary>
        <Runtime.CompilerServices.Extension>
        Public Function 提取(查找对象 As Windows.Forms.ListView.ColumnHeaderCollection, 查找条件 As Func(Of Windows.Forms.ColumnHeader, Boolean)) As List(Of Windows.Forms.ColumnHeader)
            Dim Arr As New List(Of Windows.Forms.ColumnHeader)
            For i As Integer = 0 To 查找对象.Count - 1
                If 查找条件(查找对象(i)) Then
                    Arr.Add(查找对象(i))
                End If
            Next
            Return Arr
        End Function

        ''' <summary>
        ''' Builds a new list of the headers the predicate rejects and leaves the collection itself
        ''' unchanged, so it is the complement of 提取: for headers A, B, C where only B matches, it
        ''' returns A and C.
        ''' </summary>
        <Runtime.CompilerServices.Extension>
        Public Function 移除(查找对象 As Windows.Forms.ListView.ColumnHeaderCollection, 查找条件 As Func(Of Windows.Forms.ColumnHeader, Boolean)) As List(Of Windows.Forms.ColumnHeader)
            Dim Arr As New List(Of Windows.Forms.ColumnHeader)
            For i As Integer = 0 To 查找对象.Count - 1
                If Not 查找条件(查找对象(i)) Then
                    Arr.Add(查找对象(i))
                End If
            Next
            Return Arr
        End Function

#End Region

        ''' <summary>
        ''' Passes each pair together with a counter that starts at 0 and counts the pairs visited
        ''' so far; the counter follows the dictionary's enumeration order, not any key order.
        ''' </summary>
        <Runtime.CompilerServices.Extension>
        Public Sub 遍历(Of Tkey, Tvalue)(遍历对象 As Dictionary(Of Tkey, Tvalue), 处理过程 As Func(Of KeyValuePair(Of Tkey, Tvalue), Integer, Boolean))
            Dim MyEnumerator As Dictionary(Of Tkey, Tvalue).Enumerator = 遍历对象.GetEnumerator
            Dim i As Integer = 0
            While MyEnumerator.MoveNext
                ' A True result ends the walk at once: if the callback returns True at index 1,
                ' the pair at index 2 is never seen.
                If 处理过程.Invoke(MyEnumerator.Current, i) Then
                    Exit Sub
                End If
                i += 1
            End While
        End Sub

        ''' <summary>
        ''' Same early-exit walk without the counter; changing the dictionary from inside the
        ''' callback makes MoveNext throw InvalidOperationException.
        ''' </summary>
        <Runtime.CompilerServices.Extension>
        Public Sub 遍历(Of Tkey, Tvalue)(遍历对象 As Dictionary(Of Tkey, Tvalue), 处理过程 As Func(Of KeyValuePair(Of Tkey, Tvalue), Boolean))
            Dim MyEnumerator As Dictionary(Of Tkey, Tvalue).Enumerator = 遍历对象.GetEnumerator
            While MyEnumerator.MoveNext
                If 处理过程.Invoke(MyEnumerator.Current) Then
                    Exit Sub
                End If
            End While
        End Sub

        ''' <summary>
        ''' Visits every pair with no way to stop early, since an Action returns nothing.
        ''' </summary>
        <Runtime.CompilerServices.Extension>
        Public Sub 遍历(Of Tkey, Tvalue)(遍历对象 As Dictionary(Of Tkey, Tvalue), 处理过程 As Action(Of KeyValuePair(Of Tkey, Tvalue)))
            Dim MyEnumerator As Dictionary(Of Tkey, Tvalue).Enumerator = 遍历对象.GetEnumerator
            While MyEnumerator.MoveNext
                处理过程.Invoke(MyEnumerator.Current)
            End While
        End Sub

        ''' <summary>
        ''' Copies the pairs the predicate accepts into a new list of KeyValuePair values, in
        ''' enumeration order.
        ''' </summary>
        <Runtime.CompilerServices.Extension>
        Public Function 提取(Of Tkey, Tvalue)(查找对象 As Dictionary(Of Tkey, Tvalue), 查找条件 As Func(Of KeyValuePair(Of Tkey, Tvalue), Boolean)) As List(Of KeyValuePair(Of Tkey, Tvalue))
            Dim Arr As New List(Of KeyValuePair(Of Tkey, Tvalue))
            Dim MyEnumerator As Dictionary(Of Tkey, Tvalue).Enumerator = 查找对象.GetEnumerator
            While MyEnumerator.MoveNext
                If 查找条件.Invoke(MyEnumerator.Current) Then
                    Arr.Add(MyEnumerator.Current)
                End If
            End While
            Return Arr
        End Function

        ''' <summary>
        ''' Returns the pairs the predicate rejects and removes nothing from the dictionary itself.
        ''' </summary>
        <Runtime.CompilerServices.Extension>
        Public Function 移除(Of Tkey, Tvalue)(查找对象 As Dictionary(Of Tkey, Tvalue), 查找条件 As Func(Of KeyValuePair(Of Tkey, Tvalue), Boolean)) As List(Of KeyValuePair(Of Tkey, Tvalue))
            Dim Arr As New List(Of KeyValuePair(Of Tkey, Tvalue))
            Dim MyEnumerator As Dictionary(Of Tkey, Tvalue).Enumerator = 查找对象.GetEnumerator
            While MyEnumerator.MoveNext
                If Not 查找条件.Invoke(MyEnumerator.Current) Then
                    Arr.Add(MyEnumerator.Current)
                End If
            End While
            Return Arr
        End Function

        ''' <summary>
        ''' Tests rows by index in table order and returns the first match, or Nothing when no row
        ''' matches or the collection is empty.
        ''' </summary>
        <Runtime.CompilerServices.Extension>
        Public Function 第一个(查找对象 As DataRowCollection, 查找条件 As Func(Of DataRow, Boolean)) As DataRow
            For i As Integer = 0 To 查找对象.Count - 1
                If 查找条件(查找对象(i)) Then
                    Return 查找对象(i)
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns the zero-based index of the first matching row, or -1 when none matches, so the
        ''' result can be used directly as an index into the same collection.
        ''' </summary>
        <Runtime.CompilerServices.Extension>
        Public Function 第一个位置(查找对象 As DataRowCollection, 查找条件 As Func(Of DataRow, Boolean)) As Integer
            For i As Integer = 0 To 查找对象.Count - 1
                If 查找条件(查找对象(i)) Then
                    Return i
                End If
            Next
            Return -1
        End Function

        ''' <summary>
        ''' Same first-match search over grid rows in display-collection order, giving Nothing on a
        ''' miss.
        ''' </summary>
        <Runtime.CompilerServices.Extension>
        Public Function 第一个(查找对象 As DataGridViewRowCollection, 查找条件 As Func(Of DataGridViewRow, Boolean)) As DataGridViewRow
            For i As Integer = 0 To 查找对象.Count - 1
                If 查找条件(查找对象(i)) Then
                    Return 查找对象(i)
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Only elements that are of type T reach the predicate, so elements of other types are
        ''' skipped and never counted as matches.
        ''' </summary>
        <Runtime.CompilerServices.Extension>
        Public Function 第一个(Of T)(查找对象 As ICollection, 查找条件 As Func(Of T, Boolean)) As T
            ' Nothing here gives T's default value, so for a value type such as Integer an empty
            ' input or a miss returns 0.
            If 查找对象.Count = 0 Then Return Nothing
            For i As Integer = 0 To 查找对象.Count - 1
                If TypeOf 查找对象(i) Is T Then
                    If 查找条件(查找对象(i)) Then
                        Return 查找对象(i)
                    End If
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Uses For Each and returns the first element the enumerator yields that passes the
        ''' predicate; on a miss it returns T's default value.
        ''' </summary>
        <Runtime.CompilerServices.Extension>
        Public Function 其中一个(Of T)(查找对象 As ICollection(Of T), 查找条件 As Func(Of T, Boolean)) As T
            If 查找对象.Count = 0 Then Return Nothing
            For Each X As T In 查找对象
                If TypeOf X Is T Then
                    If 查找条件(X) Then
                        Return X
                    End If
                End If
            Next
            Return Nothing
        End Function


        ''' <summary>
        ''' Enumerates rows with For Each and returns the first accepted one, or Nothing.
        ''' </summary>
        <Runtime.CompilerServices.Extension>
        Public Function 其中一个(查找对象 As DataRowCollection, 查找条件 As Func(Of DataRow, Boolean)) As DataRow
            If 查找对象.Count = 0 Then Return Nothing
            For Each X In 查找对象
                If 查找条件(X) Then
                    Return X
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Enumerates grid rows with For Each and returns the first accepted one, or Nothing.
        ''' </summary>
        <Runtime.CompilerServices.Extension>
        Public Function 其中一个(查找对象 As DataGridViewRowCollection, 查找条件 As Func(Of DataGridViewRow, Boolean)) As DataGridViewRow
            If 查找对象.Count = 0 Then Return Nothing
            For Each X In 查找对象
                If 查找条件(X) Then
                    Return X
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Non-generic form: elements that are not of type T are passed over before the predicate
        ''' is called.
        ''' </summary>
        <Runtime.CompilerServices.Extension>
        Public Function 其中一个(Of T)(查找对象 As ICollection, 查找条件 As Func(Of T, Boolean)) As T
            If 查找对象.Count = 0 Then Return Nothing
            For Each X In 查找对象
                If TypeOf X Is T Then
                    If 查找条件(X) Then
                        Return X
                    End If
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns the index of the first matching grid row, or -1 both for an empty collection and
        ''' for a miss.
        ''' </summary>
        <Runtime.CompilerServices.Extension>
        Public Function 第一个位置(查找对象 As DataGridViewRowCollection, 查找条件 As Func(Of DataGridViewRow, Boolean)) As Integer
            If 查找对象.Count = 0 Then Return -1
            For i As Integer = 0 To 查找对象.Count - 1
                If 查找条件(查找对象(i)) Then
                    Return i
                End If
            Next
            Return -1
        End Function

        ''' <summary>
        ''' Unlike most overloads here, a Nothing source gives Nothing rather than an empty list, so
        ''' callers must check both cases.
        ''' </summary>
        <Runtime.CompilerServices.Extension>
        Public Function 提取(Of T)(查找对象 As ICollection(Of T), 查找条件 As Func(Of T, Boolean)) As List(Of T)
            If 查找对象 Is Nothing Then Return Nothing
            Dim Arr As New List(Of T)
            For i As Integer = 0 To 查找对象.Count - 1
                If 查找条件(查找对象(i)) Then
                    Arr.Add(查找对象(i))
                End If
            Next
            Return Arr
        End Function

        ''' <summary>
        ''' Maps each element through the selector and collects the results; with 忽略空对象 left at
        ''' True, results that are Nothing are dropped.
        ''' </summary>
        <Runtime.CompilerServices.Extension>
        Public Function 提取类型(Of T1, 目标类型)(查找对象 As ICollection(Of T1), 查找条件 As Func(Of T1, 目标类型), Optional 忽略空对象 As Boolean = True) As List(Of 目标类型)
            Dim Arr As New List(Of 目标类型)
            For i As Integer = 0 To 查找对象.Count - 1
                Dim Tp As 目标类型 = 查找条件(查找对象(i))
                If 忽略空对象 Then
                    If Tp Is Nothing Then
                        Continue For
                    End If
                End If
                Arr.Add(Tp)
            Next
            ' A non-zero Count converts to True, so at least one kept result returns the list; if
            ' every result was dropped or the source was empty, Nothing is returned instead of an
            ' empty list.
            If Arr.Count Then Return Arr
            Return Nothing
        End Function

        ''' <summary>
        ''' Calls the selector only for elements that are of type T, so the result can be shorter
        ''' than the source: for items "a", 5, "b" with T as String it holds two strings.
        ''' </summary>
        <Runtime.CompilerServices.Extension>
        Public Function 提取字符串列表(Of T)(查找对象 As ICollection, 提取内容 As Func(Of T, String)) As List(Of String)
            Dim Arr As New List(Of String)
            For i As Integer = 0 To 查找对象.Count - 1
                If TypeOf 查找对象(i) Is T Then
                    Arr.Add(提取内容(查找对象(i)))
                End If
            Next
            Return Arr
        End Function

        ''' <summary>
        ''' Typed form: each element is passed to the selector in index order, and the resulting
        ''' strings are returned in a new list.
        ''' </summary>
        <Runtime.CompilerServices.Extension>
        Public Function 提取字符串列表(Of T)(查找对象 As ICollection(Of T), 提取内容 As Func(Of T, String)) As List(Of String)
            Dim Arr As New List(Of String)
            For i As Integer = 0 To 查找对象.Count - 1
                If TypeOf 查找对象(i) Is T Then
                    Arr.Add(提取内容(查找对象(i)))
                End If
            Next
            Return Arr
        End Function

        ''' <summary>
        ''' Builds a list of the elements the predicate rejects; the source collection is not
        ''' modified.
        ''' </summary>
        <Runtime.CompilerServices.Extension>
        Public Function 移除(Of T)(查找对象 As ICollection, 查找条件 As Func(Of T, Boolean)) As List(Of T)
            Dim Arr As New List(Of T)
            For i As Integer = 0 To 查找对象.Count - 1
                If Not 查找条件(查找对象(i)) Then
                    Arr.Add(查找对象(i))
                End If
            Next
            Return Arr
        End Function

        ''' <summary>
        ''' This overload does remove: it calls Remove on the collection itself for the given
        ''' object.
        ''' </summary>
        <Runtime.CompilerServices.Extension>
        Public Sub 移除(Of T)(查找对象 As ICollection(Of T), Obj As T)
            查找对象.Remove(Obj)
        End Sub

        ''' <summary>
        ''' Collects every matching index in ascending order: for 3, 5, 3 with the condition "equals
        ''' 3" it returns 0 and 2; no match gives an empty list.
        ''' </summary>
        <Runtime.CompilerServices.Extension>
        Public Function 查找位置(Of T)(查找对象 As ICollection(Of T), 查找条件 As Func(Of T, Boolean)) As List(Of Integer)
            Dim Arr As New List(Of Integer)
            For i As Integer = 0 To 查找对象.Count - 1
                If TypeOf 查找对象(i) Is T Then
                    If 查找条件(查找对象(i)) Then
                        Arr.Add(i)
                    End If
                End If
            Next
            Return Arr
        End Function

        ''' <summary>
        ''' Stops at the first element the predicate accepts and returns True; an empty collection
        ''' gives False.
        ''' </summary>
        <Runtime.CompilerServices.Extension>
        Public Function 包含(Of T)(查找对象 As ICollection, 查找条件 As Func(Of T, Boolean)) As Boolean
            For Each X In 查找对象
                If 查找条件(X) Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' A Nothing collection is treated as containing no match and gives False.
        ''' </summary>
        <Runtime.CompilerServices.Extension>
        Public Function 包含(Of T)(查找对象 As ICollection(Of T), 查找条件 As Func(Of T, Boolean)) As Boolean
            If 查找对象 Is Nothing Then Return False
            For Each X In 查找对象
                If 查找条件(X) Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' A Nothing collection counts as not containing a match and gives True; otherwise this
        ''' returns the opposite of the matching 包含 call.
        ''' </summary>
        <Runtime.CompilerServices.Extension>
        Public Function 不包含(Of T)(查找对象 As ICollection, 查找条件 As Func(Of T, Boolean)) As Boolean
            If 查找对象 Is Nothing Then Return True
            For Each X In 查找对象
                If 查找条件(X) Then
                    Return False
                End If
            Next
            Return True
        End Function

        ''' <summary>
        ''' Returns False at the first accepted element, and True for Nothing, for an empty
        ''' collection, or when no element matches.
        ''' </summary>
        <Runtime.CompilerServices.Extension>
        Public Function 不包含(Of T)(查找对象 As ICollection(Of T), 查找条件 As Func(Of T, Boolean)) As Boolean
            If 查找对象 Is Nothing Then Return True
            For Each X In 查找对象
                If 查找条件(X) Then
                    Return False
                End If
            Next
            Return True
        End Function

        ''' <summary>
        ''' Tests by index from the front and returns the first match, or T's default value on a
        ''' miss.
        ''' </summary>
        <Runtime.CompilerServices.Extension>
        Public Function 第一个(Of T)(查找对象 As ICollection(Of T), 查找条件 As Func(Of T, Boolean)) As T
            For i As Integer = 0 To 查找对象.Count - 1
                If 查找条件(查找对象(i)) Then
                    Return 查找对象(i)
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Scans from Count - 1 down to 0, so the match nearest the end wins: for 3, 5, 3 matching
        ''' 3 it returns the element at index 2.
        ''' </summary>
        <Runtime.CompilerServices.Extension>
        Public Function 最后一个(Of T)(查找对象 As ICollection(Of T), 查找条件 As Func(Of T, Boolean)) As T
            For i As Integer = 查找对象.Count - 1 To 0 Step -1
                If 查找条件(查找对象(i)) Then
                    Return 查找对象(i)
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' First matching index, or -1: for 3, 5, 3 matching 3 it returns 0.
        ''' </summary>
        <Runtime.CompilerServices.Extension>
        Public Function 第一个位置(Of T)(查找对象 As ICollection(Of T), 查找条件 As Func(Of T, Boolean)) As Integer
            For i As Integer = 0 To 查找对象.Count - 1
                If 查找条件(查找对象(i)) Then
                    Return i
                End If
            Next
            Return -1
        End Function

        ''' <summary>
        ''' Last matching index by a backward scan, or -1: for 3, 5, 3 matching 3 it returns 2.
        ''' </summary>
        <Runtime.CompilerServices.Extension>
        Public Function 最后一个位置(Of T)(查找对象 As ICollection(Of T), 查找条件 As Func(Of T, Boolean)) As Integer
            For i As Integer = 查找对象.Count - 1 To 0 Step -1
                If 查找条件(查找对象(i)) Then
                    Return i
                End If
            Next
            Return -1
        End Function

        ''' <summary>
        ''' Passes each element with its index; a Nothing or empty collection returns without
        ''' calling the callback.
        ''' </summary>
        <Runtime.CompilerServices.Extension>
        Public Sub 遍历(Of T)(遍历对象 As ICollection(Of T), 处理过程 As Func(Of T, Integer, Boolean))
            If 遍历对象 Is Nothing Then Exit Sub
            If 遍历对象.Count = 0 Then Exit Sub
            ' The loop's upper bound is fixed when the loop starts, so elements the callback adds
            ' are not visited.
            For i As Integer = 0 To 遍历对象.Count - 1
                If 处理过程(遍历对象(i), i) Then
                    Exit Sub
                End If
            Next
        End Sub

        ''' <summary>
        ''' Calls the callback on elements in index order and stops after the first one for which it
        ''' returns True.
        ''' </summary>
        <Runtime.CompilerServices.Extension>
        Public Sub 遍历(Of T)(遍历对象 As ICollection(Of T), 处理过程 As Func(Of T, Boolean))
            If 遍历对象 Is Nothing Then Exit Sub
            If 遍历对象.Count = 0 Then Exit Sub
            For i As Integer = 0 To 遍历对象.Count - 1
                If 处理过程(遍历对象(i)) Then
                    Exit Sub
                End If
            Next
        End Sub

        ''' <summary>
        ''' Calls the callback on every element with its zero-based index, with no way to stop
        ''' early.
        ''' </summary>
        <Runtime.CompilerServices.Extension>
        Public Sub 遍历(Of T)(遍历对象 As ICollection(Of T), 处理过程 As Action(Of T, Integer))
            If 遍历对象 Is Nothing Then Exit Sub
            If 遍历对象.Count = 0 Then Exit Sub
            For i As Integer = 0 To 遍历对象.Count - 1
                处理过程(遍历对象(i), i)
            Next
        End Sub

        ''' <summary>
        ''' Calls the callback on every element in index order; a Nothing or empty collection does
        ''' nothing.
        ''' </summary>
        <Runtime.CompilerServices.Extension>
        Public Sub 遍历(Of T)(遍历对象 As ICollection(Of T), 处理过程 As Action(Of T))
            If 遍历对象 Is Nothing Then Exit Sub
            If 遍历对象.Count = 0 Then Exit Sub
            For i As Integer = 0 To 遍历对象.Count - 1
                处理过程(遍历对象(i))
            Next
        End Sub

        ''' <summary>
        ''' Non-generic form: each element is handed to an Action(Of T) without checking its type
        ''' first.
        ''' </summary>
        <Runtime.CompilerServices.Extension>
        Public Sub 遍历(Of T)(遍历对象 As ICollection, 处理过程 As Action(Of T))
            If 遍历对象 Is Nothing Then Exit Sub
            If 遍历对象.Count = 0 Then Exit Sub
            For i As Integer = 0 To 遍历对象.Count - 1
                处理过程(遍历对象(i))
            Next
        End Sub

        ''' <summary>
        ''' Non-generic form that also passes each element's zero-based index to the callback.
        ''' </summary>
        <Runtime.CompilerServices.Extension>
        Public Sub 遍历(Of T)(遍历对象 As ICollection, 处理过程 As Action(Of T, Integer))
            If 遍历对象 Is Nothing Then Exit Sub
            If 遍历对象.Count = 0 Then Exit Sub
            For i As Integer = 0 To 遍历对象.Count - 1
                处理过程(遍历对象(i), i)
            Next
        End Sub

    End Module
End Namespace
