' Watches objects by reflection and raises 字段或属性值已更改 when a field or property value differs from
' its stored snapshot. Each entry of _inst pairs an object with a name-to-value dictionary. A loop
' started by the constructor calls HasChanges every 50 ms. HasChanges takes a fresh reading
' through CollectMembers and compares it with ValuesEqual. On a difference it refreshes the stored
' dictionary through CaptureValues before the event is raised, and the event carries no arguments,
' so handlers are not told which object changed.
Imports System.Reflection

Namespace ZENRILIN
    Partial Public Class 反射

        Partial Public Class 导出EXEDLL函数到字符串
            Implements IDisposable

#Region "反射-state"
            ''' <summary>
            ''' 分级路径方式
            ''' </summary>
            ''' <remarks></remarks>
            Public Enum 分级路径方式
                使用TAB字符保留最后一级 = 0
                完整路径 = 1
            End Enum
#End Region
            ''' <summary>Holds only flags, so there is nothing to release.</summary>
            Public Sub Dispose() Implements IDisposable.Dispose
            End Sub

        End Class

        Partial Public Class 对象监视器
            Implements IEnumerable(Of Object)

#Region "对象监视器"
            ''' <summary>
            ''' Each element is a two-item array: index 0 is the watched object, matched by
            ''' reference, and index 1 is its Dictionary(Of String, Object) snapshot, which
            ''' HasChanges and CaptureValues cast and update in place.
            ''' </summary>
            Private ReadOnly _inst As New List(Of Object())
            ''' <summary>
            ''' 字段或属性值已更改
            ''' </summary>
            ''' <remarks></remarks>
            Public Event 字段或属性值已更改 As 字段或属性值已更改EventHandler
#End Region

#Region "state"
            ''' <summary>
            ''' 获取监视对象中的项数
            ''' </summary>
            ''' <returns></returns>
            Public ReadOnly Property Count As Integer
                Get
                    ' Counts watched objects, not the members held in their snapshots.
                    Return _inst.Count
                End Get
            End Property
            ''' <summary>
            ''' 此集合为只读，则为 True；否则为 False
            ''' </summary>
            ''' <returns></returns>
            Public ReadOnly Property IsReadOnly As Boolean
                Get
                    Return True
                End Get
            End Property
#End Region

#Region "对象监视器"
            ''' <summary>
            ''' PollChanges is handed to 神扩展.神扩展.异步执行 as soon as the instance exists, so polling
            ''' runs even while _inst is empty; with no entries HasChanges returns False and nothing
            ''' is raised.
            ''' </summary>
            Public Sub New()

                神扩展.神扩展.异步执行(New Action(AddressOf PollChanges))
            End Sub
#End Region

#Region "私有"

            Private Sub PollChanges()
                While True
                    ' The 50 ms pause only sets the gap between passes; a pass itself takes
                    ' longer, since every member read is followed by a 延时(50, False) call.
                    Threading.Thread.Sleep(50)
                    ' Any exception from a pass, including one thrown by a handler of the event,
                    ' is swallowed and the loop continues.
                    Try
                        If HasChanges() Then
                            RaiseEvent 字段或属性值已更改()
                        End If
                    Catch ex As Exception
                    End Try
                End While
            End Sub

            ''' <summary>
            ''' Both Nothing counts as equal and one Nothing as unequal. Differing Type.FullName is
            ''' unequal, arrays are compared element by element with recursion, and anything else is
            ''' compared by ToString. For example, Integer 5 against Long 5 fails on FullName, while
            ''' {1, 2} against {1, 3} passes the length check and fails on the second element.
            ''' </summary>
            Private Function ValuesEqual(vns As Object, vns1 As Object) As Boolean
                Try
                    If vns Is Nothing AndAlso vns1 Is Nothing Then Return True
                    If vns IsNot Nothing AndAlso vns1 Is Nothing Then Return False
                    If vns Is Nothing AndAlso vns1 IsNot Nothing Then Return False
                    Dim t1 As Type
                    Dim t2 As Type
                    t1 = vns.GetType
                    t2 = vns1.GetType
                    If t1.FullName <> t2.FullName Then Return False
                    If t1.IsArray Then
                        Dim ar As Array = CType(vns, Array)
                        Dim ar1 As Array = CType(vns1, Array)
                        If ar.Length <> ar1.Length Then Return False
                        Dim e1 As System.Collections.IEnumerator = ar.GetEnumerator()
                        Dim e2 As System.Collections.IEnumerator = ar1.GetEnumerator()
                        While e1.MoveNext() AndAlso e2.MoveNext()
                            If Not ValuesEqual(e1.Current, e2.Current) Then Return False
                        End While
                        Return True
                    End If
                    ' Values of the same type whose ToString gives the same text count as equal
                    ' even if their contents differ, such as two instances whose ToString returns
                    ' only the type name.
                    Return vns.ToString = vns1.ToString
                Catch ex As Exception
                    ' A throwing ToString or cast makes the values count as different, so
                    ' HasChanges reports a change.
                    Return False
                End Try

            End Function

            ''' <summary>
            ''' Returns {vns, snapshot}, or Nothing if any read fails. That includes a name
            ''' occurring twice (Add throws). Indexed properties are skipped. Static members are
            ''' read too.
            ''' </summary>
            Private Function CollectMembers(vns As Object) As Object
                ' Fields are read before properties, so a property sharing a field's name makes
                ' Add throw and the whole reading is discarded.
                Dim m As Dictionary(Of String, Object)

                m = New Dictionary(Of String, Object)

                Try
                    Dim ms As FieldInfo() = vns.GetType.GetFields((BindingFlags.Static Or BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.IgnoreCase))
                    Dim bv As PropertyInfo()
                    Dim ms1 As FieldInfo
                    Dim bv1 As PropertyInfo
                    Dim i As Integer
                    For i = 0 To ms.Length - 1
                        ms1 = ms(i)
                        m.Add(ms1.Name, ms1.GetValue(vns))
                        神扩展.神扩展.延时(50, False)
                    Next
                    bv = vns.GetType.GetProperties((BindingFlags.Static Or BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.IgnoreCase))
                    For i = 0 To bv.Length - 1
                        bv1 = bv(i)
                        If bv1.GetIndexParameters().Length > 0 Then Continue For
                        m.Add(bv1.Name, bv1.GetValue(vns, Nothing))
                        神扩展.神扩展.延时(50, False)
                    Next
                    ' The result has the same two-item shape as the entries of _inst, so
                    ' HasChanges can read index 1 as the fresh dictionary.
                    Return {
                            vns,
                            m
                    }
                Catch ex As Exception
                    Return Nothing
                End Try
            End Function

            Private Sub CaptureValues(vns As Object)
                Dim m As Dictionary(Of String, Object)
                Dim s() As Object
                Dim ms As FieldInfo()
                Dim bv As PropertyInfo()
                Dim ms1 As FieldInfo
                Dim bv1 As PropertyInfo
                Dim i As Integer
                ' An exception part way through leaves the stored dictionary partly refreshed,
                ' with no sign to the caller.
                Try
                    ' The entry is found by reference identity with Is, so an equal but distinct
                    ' object is not matched and the method returns without change.
                    s = ZENRILIN.神扩展.神扩展.第一个(CType(_inst, ICollection(Of Object())), Function(de As Object()) de(0) Is vns)
                    If s Is Nothing Then Return

                    m = CType(s(1), Dictionary(Of String, Object))
                    ms = vns.GetType.GetFields((BindingFlags.Static Or BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.IgnoreCase))
                    For i = 0 To ms.Length - 1
                        ms1 = ms(i)
                        ' Assigning through the indexer adds or overwrites, so unlike
                        ' CollectMembers a repeated name does not throw; the last value read wins.
                        m(ms1.Name) = ms1.GetValue(vns)
                        神扩展.神扩展.延时(50, False)
                    Next
                    bv = vns.GetType.GetProperties((BindingFlags.Static Or BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.IgnoreCase))
                    For i = 0 To bv.Length - 1
                        bv1 = bv(i)
                        If bv1.GetIndexParameters().Length > 0 Then Continue For
                        m(bv1.Name) = bv1.GetValue(vns, Nothing)
                        神扩展.神扩展.延时(50, False)
                    Next
                Catch ex As Exception
                End Try
            End Sub

            ''' <summary>
            ''' Sets found when any entry's fresh reading has a key missing from its stored snapshot
            ''' or a value that ValuesEqual rejects; keys present only in the stored snapshot are
            ''' not checked, and entries whose reading fails are skipped.
            ''' </summary>
            Private Function HasChanges() As Boolean
                Try
                    Dim found As Boolean = False
                    ZENRILIN.神扩展.神扩展.遍历(CType(_inst, ICollection(Of Object())),
                        Sub(ib As Object())
                            Dim cur As Object() = CType(CollectMembers(ib(0)), Object())
                            If cur Is Nothing Then Exit Sub
                            Dim dic As Dictionary(Of String, Object) = CType(ib(1), Dictionary(Of String, Object))
                            For Each vn As KeyValuePair(Of String, Object) In CType(cur(1), Dictionary(Of String, Object))
                                If dic.ContainsKey(vn.Key) AndAlso ValuesEqual(dic(vn.Key), vn.Value) Then Continue For
                                found = True
                                ' Refreshing right after a difference means one change is reported
                                ' once, since the next poll compares against the new values;
                                ' CaptureValues reads the object again rather than reusing cur.
                                CaptureValues(ib(0))
                                ' Leaves this entry at its first difference, but the traversal
                                ' goes on to the remaining entries.
                                Exit For
                            Next
                        End Sub)
                    Return found
                Catch ex As Exception
                    Return False
                End Try

            End Function
#End Region

        End Class

    End Class
End Namespace
