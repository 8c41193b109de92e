Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

Namespace ZENRILIN.神扩展
Partial Public Module 神扩展

    ' ListView and ListViewGroup settings the helpers of 神扩展/神扩展.字段拷贝与ListView分组.vb call. Sorting uses the library's
    ' ColumnSorter; the group and theme settings are comctl32 messages (Windows-only).

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)>
    Private Structure LVGROUP
        ''' <summary>
        ''' The fields must stay in the native LVGROUP order, because the structure is passed by
        ''' reference to SendMessageW. cbSize does not need to be set by callers, since 设置分组信息 fills
        ''' it in before every send.
        ''' </summary>
        Public cbSize As Integer
        ''' <summary>
        ''' Each caller sets exactly one mask flag, so a single message changes only the footer, the
        ''' subtitle or the state.
        ''' </summary>
        Public mask As Integer
        Public pszHeader As IntPtr
        Public cchHeader As Integer
        <MarshalAs(UnmanagedType.LPWStr)> Public pszFooter As String
        Public cchFooter As Integer
        Public iGroupId As Integer
        ''' <summary>
        ''' stateMask picks which state bits the control changes, and state gives their new values.
        ''' Bits outside stateMask keep their current value.
        ''' </summary>
        Public stateMask As Integer
        Public state As Integer
        Public uAlign As Integer
        <MarshalAs(UnmanagedType.LPWStr)> Public pszSubtitle As String
        Public cchSubtitle As Integer
        Public pszTask As IntPtr
        Public cchTask As Integer
        Public pszDescriptionTop As IntPtr
        Public cchDescriptionTop As Integer
        Public pszDescriptionBottom As IntPtr
        Public cchDescriptionBottom As Integer
        Public iTitleImage As Integer
        Public iExtendedImage As Integer
        Public iFirstItem As Integer
        Public cItems As Integer
        Public pszSubsetTitle As IntPtr
        Public cchSubsetTitle As Integer
    End Structure

    Private Const LVM_SETGROUPINFO As Integer = &H1093
    Private Const LVGF_FOOTER As Integer = &H2, LVGF_STATE As Integer = &H4, LVGF_SUBTITLE As Integer = &H100
    Private Const LVGS_COLLAPSED As Integer = &H1, LVGS_NOHEADER As Integer = &H4, LVGS_COLLAPSIBLE As Integer = &H8

    ''' <summary>
    ''' Because lParam is ByRef, a pointer to the structure is sent.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="SendMessageW")>
    Private Function SendMessageLVGROUP(hWnd As IntPtr, msg As Integer, wParam As IntPtr, ByRef lParam As LVGROUP) As IntPtr
    End Function

    <DllImport("uxtheme.dll", CharSet:=CharSet.Unicode)>
    Private Function SetWindowTheme(hWnd As IntPtr, pszSubAppName As String, pszSubIdList As String) As Integer
    End Function

    ''' <summary>
    ''' Sends one LVM_SETGROUPINFO for the group; the group's id is ListViewGroup's own (not public).
    ''' </summary>
    Private Sub 设置分组信息(Gp As ListViewGroup, 信息 As LVGROUP)
        ' Without a handle there is no window to message. A call made before the list's handle
        ' exists, or on a group not yet added to a list, does nothing.
        If Gp.ListView Is Nothing OrElse Not Gp.ListView.IsHandleCreated Then Return
        ' The native control identifies a group by its id, which is passed as wParam.
        ' ListViewGroup keeps that id in a non-public property, so it is read by reflection.
        Dim 编号 = CInt(GetType(ListViewGroup).GetProperty("ID", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Gp, Nothing))
        信息.cbSize = Marshal.SizeOf(GetType(LVGROUP))
        SendMessageLVGROUP(Gp.ListView.Handle, LVM_SETGROUPINFO, New IntPtr(编号), 信息)
    End Sub

    ''' <summary>
    ''' 状态位 serves as both the mask and the value. For example, 状态位 LVGS_COLLAPSED with 开启 False
    ''' sends stateMask LVGS_COLLAPSED and state 0, which clears only that bit.
    ''' </summary>
    Private Sub 设置分组状态(Gp As ListViewGroup, 状态位 As Integer, 开启 As Boolean)
        设置分组信息(Gp, New LVGROUP With {.mask = LVGF_STATE, .stateMask = 状态位, .state = If(开启, 状态位, 0)})
    End Sub

    <Extension> Public Sub 设置页脚文本(Gp As ListViewGroup, 页脚文本 As String)
        设置分组信息(Gp, New LVGROUP With {.mask = LVGF_FOOTER, .pszFooter = 页脚文本})
    End Sub

    <Extension> Public Sub 设置副标题(Gp As ListViewGroup, 副标题 As String)
        设置分组信息(Gp, New LVGROUP With {.mask = LVGF_SUBTITLE, .pszSubtitle = 副标题})
    End Sub

    ''' <summary>
    ''' The first call sets both collapsed and collapsible. With 折叠 False the second call clears
    ''' only collapsed, so the group ends up expanded but still collapsible.
    ''' </summary>
    <Extension> Public Sub 设置是否折叠分组(Gp As ListViewGroup, 折叠 As Boolean)
        设置分组状态(Gp, LVGS_COLLAPSED Or LVGS_COLLAPSIBLE, True)
        If Not 折叠 Then 设置分组状态(Gp, LVGS_COLLAPSED, False)
    End Sub

    ''' <summary>
    ''' Hides the group's header line.
    ''' </summary>
    <Extension> Public Sub 设置标题行(Gp As ListViewGroup)
        设置分组状态(Gp, LVGS_NOHEADER, True)
    End Sub

    ''' <summary>
    ''' This clears the bit that 设置标题行 sets, which shows the header line again.
    ''' </summary>
    <Extension> Public Sub 设置显示标题行(Gp As ListViewGroup)
        设置分组状态(Gp, LVGS_NOHEADER, False)
    End Sub

    ''' <summary>
    ''' Lets every group of the list be collapsed by the user.
    ''' </summary>
    <Extension> Public Sub 设置支持分组折叠(Lv As ListView)
        ' Only groups already in the list are changed; groups added later are not.
        For Each Gp As ListViewGroup In Lv.Groups
            设置分组状态(Gp, LVGS_COLLAPSIBLE, True)
        Next
    End Sub

    <Extension> Public Sub 设置是否支持双缓冲(Lv As ListView, Optional 开启 As Boolean = True)
        ' DoubleBuffered is a protected member of Control, so it can only be set through
        ' reflection.
        GetType(Control).GetProperty("DoubleBuffered", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(Lv, 开启, Nothing)
    End Sub

    ''' <summary>
    ''' Clicking a column header sorts by that column (ColumnSorter), ascending first, then the other
    ''' way on each further click; with the arrow the header shows the order.
    ''' </summary>
    <Extension> Public Sub 设置表头箭头排序(Lv As ListView)
        启用表头排序(Lv, True)
    End Sub

    <Extension> Public Sub 设置表头直接排序(Lv As ListView)
        启用表头排序(Lv, False)
    End Sub

    ''' <summary>
    ''' Each call creates its own sorter and adds its own ColumnClick handler, and the lambda
    ''' captures both.
    ''' </summary>
    Private Sub 启用表头排序(Lv As ListView, 显示箭头 As Boolean)
        Dim 排序器 As New ColumnSorter
        Lv.ListViewItemSorter = 排序器
        AddHandler Lv.ColumnClick,
            Sub(sender As Object, e As ColumnClickEventArgs)
                ' Clicking column 2 sorts it ascending and a second click makes it descending. A
                ' third click falls to the Else branch and sorts ascending again, as does a click
                ' on any other column.
                If 排序器.SortColumn = e.Column AndAlso 排序器.SortOrder = SortOrder.Ascending Then
                    排序器.SortOrder = SortOrder.Descending
                Else
                    排序器.SortColumn = e.Column
                    排序器.SortOrder = SortOrder.Ascending
                End If
                ' Sort re-sorts the items with the sorter installed above.
                Lv.Sort()
                If 显示箭头 Then ColumnSorter.SetHeaderSortIcon(Lv, e.Column, 排序器.SortOrder)
            End Sub
    End Sub

    ''' <summary>
    ''' SetWindowTheme with "Explorer" gives the control the system Explorer look. Reading Handle
    ''' creates the window if it does not exist yet.
    ''' </summary>
    <Extension> Public Sub 要求使用操作系统默认的外观(Lv As ListView)
        SetWindowTheme(Lv.Handle, "Explorer", Nothing)
    End Sub

    <Extension> Public Sub 要求使用操作系统默认的外观(Tv As TreeView)
        SetWindowTheme(Tv.Handle, "Explorer", Nothing)
    End Sub

    ''' <summary>
    ''' 设置随宿主窗体移动的窗体: the form follows (or, with 取消, stops following) the host (控件.Form窗体).
    ''' </summary>
    <Extension> Public Sub 设置随宿主窗体移动的窗体(要移动的窗体 As Form, 宿主窗体 As Form, 锚定 As 控件.Form窗体.锚定方向, 取消 As Boolean)
        控件.Form窗体.设置跟随(要移动的窗体, 宿主窗体, 锚定, 取消)
    End Sub

End Module
End Namespace
