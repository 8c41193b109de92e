' Extension methods for WinForms ListView collections: 移除 forwards to Remove or RemoveAt, and each
' 遍历 overload calls an action once per item or per selected index, by position.
Imports System.Runtime.CompilerServices

Namespace ZENRILIN.神扩展
Partial Public Module 神扩展

    <Extension> Public Sub 移除(C As ListView.ListViewItemCollection, 指定项 As ListViewItem)
        Call C.Remove(指定项)
    End Sub

    <Extension> Public Sub 移除(C As ListView.ListViewItemCollection, 指定索引 As Integer)
        Call C.RemoveAt(指定索引)
    End Sub


    ''' <summary>
    ''' 逆向顺序 walks from the last index down to 0. Use it when the action removes items, because a
    ''' forward loop reads Count only once and would skip shifted items or run past the end.
    ''' </summary>
    <Extension> Public Sub 遍历(LvItms As ListView.SelectedListViewItemCollection, 操作 As Action(Of ListViewItem), Optional 逆向顺序 As Boolean = False)
        If 逆向顺序 Then
            For i = LvItms.Count - 1 To 0 Step -1
                Call 操作(LvItms.Item(i))
            Next
        Else
            For i = 0 To LvItms.Count - 1
                Call 操作(LvItms.Item(i))
            Next
        End If
    End Sub

    <Extension> Public Sub 遍历(LvItms As ListView.ListViewItemCollection, 操作 As Action(Of ListViewItem), Optional 逆向顺序 As Boolean = False)
        If 逆向顺序 Then
            For i = LvItms.Count - 1 To 0 Step -1
                Call 操作(LvItms.Item(i))
            Next
        Else
            For i = 0 To LvItms.Count - 1
                Call 操作(LvItms.Item(i))
            Next
        End If
    End Sub


    <Extension> Public Sub 遍历(LvItms As ListView.SelectedIndexCollection, 操作 As Action(Of Integer))
        For i = 0 To LvItms.Count - 1
            Call 操作(LvItms.Item(i))
        Next
    End Sub

End Module
End Namespace
