' Keeps one row per watched object, with slot 0 holding the object and the later slots filled by
' CollectMembers, and raises 字段或属性值已更改 after each change so listeners can refresh. Add skips an
' object already present, while 添加 and 批量添加 append without checking.
Imports ZENRILIN.神扩展

Namespace ZENRILIN
Partial Public Class [反射]

    Partial Public Class 对象监视器
        Implements IEnumerable(Of Object)

        '数组属性支持位于[0]号位，其他属性依次递加
        Private ReadOnly Property DrawContent As List(Of Object())
            Get
                Return _inst
            End Get
        End Property

        Public Sub Add(item As Object)
            ' A duplicate is any row whose slot 0 Equals the item. The Count check short-circuits
            ' the search on an empty list.
            If Me.DrawContent.Count = 0 OrElse Not Me.DrawContent.包含(Function(x) x(0).Equals(item)) Then
                Me.DrawContent.Add(Me.CollectMembers(item))
                RaiseEvent 字段或属性值已更改()
            End If
        End Sub


        Public Sub Clear()
            Me.DrawContent.Clear()
            RaiseEvent 字段或属性值已更改()
        End Sub

        Public Sub 添加(item As Object)
            Me.DrawContent.Add(Me.CollectMembers(item))
            RaiseEvent 字段或属性值已更改()
        End Sub

        Public Sub 批量添加(ByVal item() As Object)
            For Each o As Object In item
                Dim 实例 As Object = 创建实例(o.GetType())
                Me.DrawContent.Add(Me.CollectMembers(o))
            Next

            RaiseEvent 字段或属性值已更改()
        End Sub


        Public Sub 清空()
            Me.DrawContent.Clear()
            RaiseEvent 字段或属性值已更改()
        End Sub

        Public Function Contains(item As Object) As Boolean
            Return Me.DrawContent.包含(Function(x) x(0).Equals(item))
        End Function

        Public Sub Remove(item As Object)
            ' Walking backwards keeps RemoveAt from shifting rows not yet visited, so every
            ' matching row is removed. The event fires even when nothing matched.
            For i As Integer = Me.DrawContent.Count - 1 To 0 Step -1
                If Me.DrawContent(i)(0).Equals(item) Then
                    Me.DrawContent.RemoveAt(i)
                End If
            Next
            RaiseEvent 字段或属性值已更改()
        End Sub

        Public Sub RemoveAt(Index As Integer)
            ' Out-of-range indexes return quietly without raising the event. With 3 rows, only 0
            ' to 2 pass.
            If Index < 0 Then Return
            If Index > Me.DrawContent.Count - 1 Then Return
            Me.DrawContent.RemoveAt(Index)
            RaiseEvent 字段或属性值已更改()
        End Sub

        Public Sub 移除(item As Object)
            For i As Integer = Me.DrawContent.Count - 1 To 0 Step -1
                If Me.DrawContent(i)(0).Equals(item) Then
                    Me.DrawContent.RemoveAt(i)
                End If
            Next
            RaiseEvent 字段或属性值已更改()
        End Sub

        Public Sub 移除指定项(Index As Integer)

            If Index < 0 Then Return

            If Index > Me.DrawContent.Count - 1 Then Return
            Me.DrawContent.RemoveAt(Index)
            RaiseEvent 字段或属性值已更改()
        End Sub


        ''' <summary>
        ''' Enumeration yields the whole Object() rows, each typed as Object, unlike the indexer,
        ''' which returns only slot 0.
        ''' </summary>
        Private Function GetEnumerator() As IEnumerator(Of Object) Implements IEnumerable(Of Object).GetEnumerator
            Return Me.DrawContent.GetEnumerator
        End Function

        Private Function IEnumerable_GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Me.DrawContent.GetEnumerator
        End Function

        Default Public Property Item(ByVal Index As Integer) As Object
            Get
                Return Me.DrawContent(Index)(0)
            End Get
            Set(value As Object)
                ' Only slot 0 is replaced. The other slots still hold the members collected from
                ' the previous object.
                Me.DrawContent(Index)(0) = value
                RaiseEvent 字段或属性值已更改()
            End Set
        End Property
    End Class
End Class
End Namespace
