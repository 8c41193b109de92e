' Extends strings, ListView column headers and ListView controls to support in-place cell editing.
' Each column overload stores a new 列编辑 in the header's Tag, holding the editable flag and,
' depending on the overload, a value type, a property name, a sub-item callback and an option
' source; fields an overload omits keep their defaults. The ListView overload routes double-clicks
' to OnListViewMouseDown. A string helper reads the value of a quoted key from flat JSON-like
' text.
Namespace ZENRILIN.神扩展
Partial Module 神扩展
    <Obsolete("请改为使用 句柄.取区域 类。")>
    <Runtime.CompilerServices.Extension> Public Function 从键名称取值(S As String, 键名称 As String) As String
        Try
            If S Is Nothing Then Return Nothing
            Const 值名称 As String = ":"""
            Dim 标偏移, 值起始索引, 值结束索引 As Int32, 标签名称 As String = """" & 键名称 & """", 值 As String

            Do
                标偏移 = S.IndexOf(标签名称, 标偏移)
                If 标偏移 = -1 Then Return Nothing
                值 = S.Substring(标偏移)

                If 值.StartsWith(标签名称 & 值名称) Then
                    值 = 值.Substring(标签名称.Length + 2)
                    值结束索引 = 值.IndexOf(""",""")
                    If 值结束索引 = -1 Then
                        ' With no "," after the value, it is taken only when the text ends with
                        ' "}, and the closing quote and final brace are dropped.
                        If 值.EndsWith("""}") Then
                            Return 值.Substring(0, 值.Length - 2)
                        Else
                            Return Nothing
                        End If
                    Else
                        Return 值.Substring(0, 值结束索引)
                    End If

                ElseIf 值.StartsWith(标签名称 & ":") Then
                    值起始索引 = 值.IndexOf("[")
                    ' The array form is taken only when [ directly follows the colon; the result
                    ' ends at the first ] found, and a missing ] falls through to the next search.
                    If 值起始索引 = 标签名称.Length + 1 Then
                        值结束索引 = 值.IndexOf("]", 值起始索引 + 1)
                        If 值结束索引 <> -1 Then Return 值.Substring(值起始索引 + 1, 值结束索引 - 值起始索引 - 1)
                    End If
                End If
                标偏移 += 标签名称.Length
            Loop
        Catch
            Return Nothing
        End Try
    End Function

    Friend Function ConvertToType(value As Object, targetType As Type) As Object
        ' Convert.ChangeType throws when the value cannot be converted, and nothing here catches
        ' it.
        Return Convert.ChangeType(value, targetType)
    End Function

    <Runtime.CompilerServices.Extension> Public Sub 启用编辑(LVC As ColumnHeader, B As Boolean, Tp As Type, 属性名 As String, Optional Act As Action(Of ListViewItem, ListViewItem.ListViewSubItem) = Nothing)
        LVC.Tag = Nothing
        LVC.Tag = New 列编辑 With {.IsEditable = B, .ColumnType = Tp, .DefaultValue = 属性名, .Lv子控件设置函数 = Act}
    End Sub

    <Runtime.CompilerServices.Extension> Public Sub 启用编辑(LVC As ColumnHeader, B As Boolean, Tp As Type, 属性名 As String, 控件初始属性 As DORVAZO.IniDictionary(Of Object), Optional Act As Action(Of ListViewItem, ListViewItem.ListViewSubItem) = Nothing)
        LVC.Tag = Nothing
        LVC.Tag = New 列编辑 With {.IsEditable = B, .ColumnType = Tp, .DefaultValue = 属性名, .Lv子控件设置函数 = Act, .OptionSource = 控件初始属性}
    End Sub

    <Runtime.CompilerServices.Extension> Public Sub 启用编辑(LVC As ColumnHeader, Act As Action(Of ListViewItem, ListViewItem.ListViewSubItem))
        LVC.Tag = Nothing
        LVC.Tag = New 列编辑 With {.IsEditable = True, .Lv子控件设置函数 = Act}
    End Sub

    <Runtime.CompilerServices.Extension> Public Sub 启用编辑(LVC As ColumnHeader, B As Boolean)
        LVC.Tag = Nothing
        LVC.Tag = New 列编辑 With {.IsEditable = B}
    End Sub

    <Runtime.CompilerServices.Extension> Public Sub 启用编辑(LVC As ColumnHeader, Tp As Type, 属性名 As String)
        LVC.Tag = Nothing
        LVC.Tag = New 列编辑 With {.IsEditable = True, .ColumnType = Tp, .DefaultValue = 属性名}
    End Sub

    <Runtime.CompilerServices.Extension> Public Sub 启用编辑(LVC As ColumnHeader, Tp As Type, 属性名 As String, 控件初始属性 As DORVAZO.IniDictionary(Of Object))
        LVC.Tag = Nothing
        LVC.Tag = New 列编辑 With {.IsEditable = True, .ColumnType = Tp, .DefaultValue = 属性名, .OptionSource = 控件初始属性}
    End Sub

    <Runtime.CompilerServices.Extension> Public Sub 启用编辑(LV As ListView, 启用 As Boolean)
        If True = 启用 Then
            ' Removing first keeps repeated enabling from attaching the handler twice; the removal
            ' matches because delegates to the same shared method compare equal.
            RemoveHandler LV.MouseDoubleClick, New MouseEventHandler(AddressOf OnListViewMouseDown)
            AddHandler LV.MouseDoubleClick, New MouseEventHandler(AddressOf OnListViewMouseDown)
        Else
            RemoveHandler LV.MouseDoubleClick, New MouseEventHandler(AddressOf OnListViewMouseDown)
        End If
    End Sub

    Private Function FindLastMatchingIndex(listItem As Object, target As Object) As Integer
        ' Returns the lowest index whose sub-item equals target under Object.Equals, so two
        ' Nothing values count as equal; -1 when none match or there are no sub-items.
        Dim lastIndex As Integer = GetSubItems(listItem).Count - 1
        For index As Integer = 0 To lastIndex
            If Object.Equals(GetSubItemAt(GetSubItems(listItem), index), target) Then Return index
        Next
        Return -1
    End Function
End Module
End Namespace
