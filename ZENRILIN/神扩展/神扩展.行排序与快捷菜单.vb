' Extension helpers for grid rows, data rows, context menus and drawing. The two 排序 overloads read
' a numeric key from each row, build an ordered list of row indexes by insertion, then map those
' indexes back to rows; the source collection is only read. The 创建快捷菜单 overloads build a
' ContextMenuStrip from an enum's member names or from a collection of strings. The Function forms
' return the menu to the caller, while the Sub forms show it at once, dispose it after it closes,
' and send clicks through OnMenuItemClick to an Action(Of String). The last two methods forward to
' drawing and image routines in other modules.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices

Namespace ZENRILIN.神扩展
Partial Module 神扩展

    ''' <summary>
    ''' 将一组能转换成数字的数据按指定的顺序（升序或降序）索引行
    ''' </summary>
    ''' <returns>返回重新排序后的序号行列表</returns>
    <Runtime.CompilerServices.Extension()> _
    Public Function 排序(ByVal 排序对象 As DataGridViewRowCollection, ByVal 排序依据 As Func(Of DataGridViewRow, Object), Optional 排序方式 As 排序顺序 = 排序顺序.升序) As List(Of DataGridViewRow)
        ' Each 排序因子 pairs a source row index with its Decimal key, and the list stays in sorted
        ' order after every insertion.
        Dim 排序因子集合 As New List(Of 排序因子)
        Dim 当前字段 As Object
        Dim 当前值 As Decimal
        Dim 已经插入 As Boolean
        Dim 返回值 As New List(Of DataGridViewRow)
        If 排序对象.Count = 0 Then
            Return 返回值
        End If
        ' A single row is returned without calling 排序依据, so its value is never read or checked.
        If 排序对象.Count = 1 Then
            Return New List(Of DataGridViewRow) From {排序对象(0)}
        End If

        For i As Integer = 0 To 排序对象.Count - 1
            当前字段 = 排序依据(排序对象(i))
            ' One value that fails the check aborts the whole call with an exception, and no
            ' partial result is returned.
            If CheckTypeCanConvertDecimal(当前字段) = False Then
                Throw New Exception("排序列的数据类型都必须能转换成数字。")
            End If
            当前值 = 0
            If 当前字段.GetType.Name = "" Then
                '日期类型可以直接转换成数字
                当前值 = CDec(CDbl(Format(CDate(当前字段), "")))
            Else
                If CheckTypeCanConvertDecimal(当前字段) = False Then
                    Throw New Exception("排序列的数据类型都必须能转换成数字。")
                End If
                当前值 = CDec(当前字段)
            End If

            已经插入 = False
            ' Insertion sort: the new key goes in front of the first stored key it does not pass.
            ' Ascending keys 3, 1, 3 give [0] → [1,0] → [1,2,0], so rows 1, 2 and 0 are returned.
            For j As Integer = 0 To 排序因子集合.Count - 1
                Select Case 排序方式
                    Case 排序顺序.升序
                        ' Using <= places a new key ahead of equal keys already stored, so tied
                        ' rows come out in reverse input order.
                        If 当前值 <= 排序因子集合(j).数值 Then
                            排序因子集合.Insert(j, New 排序因子(i, 当前值))
                            已经插入 = True
                            Exit For
                        End If
                    Case 排序顺序.降序
                        ' This mirrors the ascending case with >=, so equal keys are again placed
                        ' in front of earlier ones.
                        If 当前值 >= 排序因子集合(j).数值 Then
                            排序因子集合.Insert(j, New 排序因子(i, 当前值))
                            已经插入 = True
                            Exit For
                        End If
                End Select
            Next
            ' No insertion happens when the list is empty or when the key belongs after every
            ' stored key, so the entry is appended.
            If 已经插入 = False Then
                排序因子集合.Add(New 排序因子(i, 当前值))
            End If
        Next
        '排序完毕开始整理返回值
        For i As Integer = 0 To 排序因子集合.Count - 1
            返回值.Add(排序对象(排序因子集合(i).序号))
        Next

        ' The list holds the same row objects as the collection, only reordered.
        Return 返回值
    End Function

    ''' <summary>
    ''' 将一组能转换成数字的数据按指定的顺序（升序或降序）索引行
    ''' </summary>
    ''' <returns>返回重新排序后的序号行列表</returns>
    <Runtime.CompilerServices.Extension()> _
    Public Function 排序(ByVal 排序对象 As DataRowCollection, ByVal 排序依据 As Func(Of DataRow, Object), Optional 排序方式 As 排序顺序 = 排序顺序.升序) As List(Of DataRow)
        ' The same algorithm as the DataGridViewRowCollection overload, applied to DataRow, so a
        ' change to one should be made in the other.
        Dim 排序因子集合 As New List(Of 排序因子)
        Dim 当前字段 As Object
        Dim 当前值 As Decimal
        Dim 已经插入 As Boolean
        Dim 返回值 As New List(Of DataRow)
        If 排序对象.Count = 0 Then
            Return 返回值
        End If
        If 排序对象.Count = 1 Then
            Return New List(Of DataRow) From {排序对象(0)}
        End If

        For i As Integer = 0 To 排序对象.Count - 1
            当前字段 = 排序依据(排序对象(i))
            If CheckTypeCanConvertDecimal(当前字段) = False Then
                Throw New Exception("排序列的数据类型都必须能转换成数字。")
            End If
            当前值 = 0
            If 当前字段.GetType.Name = "" Then
                '日期类型可以直接转换成数字
                当前值 = CDec(CDbl(Format(CDate(当前字段), "")))
            Else
                If CheckTypeCanConvertDecimal(当前字段) = False Then
                    Throw New Exception("排序列的数据类型都必须能转换成数字。")
                End If
                当前值 = CDec(当前字段)
            End If

            已经插入 = False
            For j As Integer = 0 To 排序因子集合.Count - 1
                Select Case 排序方式
                    Case 排序顺序.升序
                        If 当前值 <= 排序因子集合(j).数值 Then
                            排序因子集合.Insert(j, New 排序因子(i, 当前值))
                            已经插入 = True
                            Exit For
                        End If
                    Case 排序顺序.降序
                        If 当前值 >= 排序因子集合(j).数值 Then
                            排序因子集合.Insert(j, New 排序因子(i, 当前值))
                            已经插入 = True
                            Exit For
                        End If
                End Select
            Next
            If 已经插入 = False Then
                排序因子集合.Add(New 排序因子(i, 当前值))
            End If
        Next
        '排序完毕开始整理返回值
        For i As Integer = 0 To 排序因子集合.Count - 1
            返回值.Add(排序对象(排序因子集合(i).序号))
        Next

        Return 返回值
    End Function

    ''' <summary>
    ''' 创建一个快捷菜单
    ''' </summary>
    ''' <param name="Em">待显示的枚举</param>
    ''' <param name="菜单项点击事件委托">菜单点击后触发的事件</param>
    ''' <param name="传递Tag">需要传递的引用，菜单列表和菜单项都可以设置Tag</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function 创建快捷菜单(Em As [Enum], 菜单项点击事件委托 As EventHandler, Optional 传递Tag As Object = Nothing) As ContextMenuStrip
        ' Only the enum's type is used, so the menu lists every member name whatever value Em
        ' holds.
        Dim 菜单数据 = [Enum].GetNames(Em.GetType)
        Dim 菜单对象 As New ContextMenuStrip
        菜单对象.Tag = 传递Tag
        菜单对象.ShowImageMargin = False
        菜单对象.ShowCheckMargin = False
        菜单对象.RenderMode = ToolStripRenderMode.System
        Dim 菜单项总数 As Integer = 菜单数据.Length - 1
        For i As Integer = 0 To 菜单项总数
            Dim 按钮 As New ToolStripMenuItem(菜单数据(i))
            按钮.Name = 菜单数据(i)
            按钮.Tag = 传递Tag
            菜单对象.Items.Add(按钮)
            ' The handler is optional. Each item's Name and Text are the member name, so a shared
            ' handler can tell items apart through its sender.
            If 菜单项点击事件委托 IsNot Nothing Then AddHandler 按钮.Click, 菜单项点击事件委托
        Next
        Return 菜单对象
    End Function

    ''' <summary>
    ''' 通过参数创建一个快捷菜单
    ''' </summary>
    ''' <param name="对象数组">待显示的数据</param>
    ''' <param name="菜单项点击事件委托">菜单点击后触发的事件</param>
    ''' <param name="传递Tag">需要传递的引用，菜单列表和菜单项都可以设置Tag</param>
    ''' <returns>如果对象数组的总数为0则返回空，数组内不能有空值，空值表示分隔符，以减号"-"开头会创建一个与父菜单同名的子菜单，如子菜单内有子菜单的话则需要通过手动创建</returns>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function 创建快捷菜单(对象数组 As ICollection, 菜单项点击事件委托 As EventHandler, Optional 传递Tag As Object = Nothing) As ContextMenuStrip
        Dim 菜单对象 As New ContextMenuStrip
        菜单对象.Tag = 传递Tag
        菜单对象.ShowImageMargin = False
        菜单对象.ShowCheckMargin = False
        菜单对象.RenderMode = ToolStripRenderMode.System
        For i As Integer = 0 To 对象数组.Count - 1
            ' Cast and ElementAt enumerate again from the start on each pass, so the cost is
            ' quadratic for collections without an index. A null element converts to Nothing and
            ' becomes a separator.
            Dim 目前节点数据 As String = CStr(对象数组.Cast(Of Object)().ElementAt(i))
            If 目前节点数据 Is Nothing OrElse 目前节点数据 = "-" Then
                菜单对象.Items.Add(New ToolStripSeparator)
            ElseIf 目前节点数据.StartsWith("-") = True Then

                ' An entry such as "-文件" shows as "文件". It gets no click handler, and its shortcut
                ' keys are hidden.
                Dim 节点 As New ToolStripMenuItem(目前节点数据.Substring(1))
                节点.Tag = 传递Tag
                节点.ShowShortcutKeys = False
                菜单对象.Items.Add(节点)
            Else
                Dim 按钮 As New ToolStripMenuItem(目前节点数据)
                按钮.Tag = 传递Tag
                菜单对象.Items.Add(按钮)
                ' Only plain entries are wired to the handler, and every item shares the same Tag
                ' as the menu.
                If 菜单项点击事件委托 IsNot Nothing Then AddHandler 按钮.Click, 菜单项点击事件委托
            End If
        Next
        ' An empty collection yields a menu with no items.
        Return 菜单对象
    End Function
    ''' <summary>
    ''' 直接显示一个快捷菜单
    ''' </summary>
    ''' <param name="对象数组">待显示的数据</param>
    ''' <param name="菜单项点击事件委托">菜单点击后触发的事件</param>
    Public Sub 创建快捷菜单(对象数组 As ICollection, 菜单项点击事件委托 As Action(Of String))
        创建快捷菜单(对象数组, 菜单项点击事件委托, Control.MousePosition)
    End Sub

    ''' <summary>
    ''' 直接显示一个快捷菜单
    ''' </summary>
    ''' <param name="对象数组">待显示的数据</param>
    ''' <param name="菜单项点击事件委托">菜单点击后触发的事件</param>
    ''' <param name="显示坐标X">X坐标</param>
    ''' <param name="显示坐标Y">Y坐标</param>
    Public Sub 创建快捷菜单(对象数组 As ICollection, 菜单项点击事件委托 As Action(Of String), 显示坐标X As Integer, 显示坐标Y As Integer)
        创建快捷菜单(对象数组, 菜单项点击事件委托, New Point(显示坐标X, 显示坐标Y))
    End Sub
    ''' <summary>
    ''' 直接显示一个快捷菜单
    ''' </summary>
    ''' <param name="对象数组">待显示的数据</param>
    ''' <param name="菜单项点击事件委托">菜单点击后触发的事件</param>
    ''' <param name="显示坐标">Point格式的坐标</param>
    ''' <remarks>如果数组为空则不显示，数组中的空则显示为分隔线，以减号"-"开头，表示就是创建一个与父菜单同名的子菜单，如子菜单内有子菜单的话则需要通过手动创建，如果没有可调用的事件则子菜单不可展开</remarks>
    Public Sub 创建快捷菜单(对象数组 As ICollection, 菜单项点击事件委托 As Action(Of String), 显示坐标 As Point)
        Dim 菜单对象 As New ContextMenuStrip
        菜单对象.ShowImageMargin = False
        菜单对象.ShowCheckMargin = False
        菜单对象.RenderMode = ToolStripRenderMode.System
        ' Items are always added to 菜单对象 through this variable.
        Dim 父目录 As ContextMenuStrip = 菜单对象
        For i As Integer = 0 To 对象数组.Count - 1
            Dim 目前节点数据 As String = CStr(对象数组.Cast(Of Object)().ElementAt(i))
            If 目前节点数据 Is Nothing OrElse 目前节点数据 = "-" Then
                父目录.Items.Add(New ToolStripSeparator)
            ElseIf 目前节点数据.StartsWith("-") = True Then
                ' A dash-prefixed entry shows without its dash, and it gets no Tag or click
                ' handler.
                Dim 节点 As New ToolStripMenuItem(目前节点数据.Substring(1)) With {
                    .ShowShortcutKeys = False
                }
                父目录.Items.Add(节点)
                Continue For
            Else
                Dim 按钮 As New ToolStripMenuItem(目前节点数据)
                按钮.Tag = 菜单项点击事件委托
                父目录.Items.Add(按钮)
                ' When the callback is Nothing, no handler is attached, so clicking the item does
                ' nothing.
                If 菜单项点击事件委托 IsNot Nothing Then
                    AddHandler 按钮.Click, AddressOf OnMenuItemClick
                End If
            End If
        Next
        ' BeginInvoke queues Dispose on the message loop, so the menu is released after the Closed
        ' event finishes rather than inside it.
        AddHandler 菜单对象.Closed, Sub(s, e) 菜单对象.BeginInvoke(New Action(AddressOf 菜单对象.Dispose))
        菜单对象.Show(显示坐标)
    End Sub

    ''' <summary>
    ''' X is the clicked item; Tag and Text are resolved by late binding at run time.
    ''' </summary>
    Private Sub OnMenuItemClick(X As Object, Y As Object)
        If X.Tag IsNot Nothing Then
            Try
                ' The callback receives the item's displayed text, and any exception it throws is
                ' caught and discarded here.
                DirectCast(X.Tag, Action(Of String)).Invoke(X.Text)
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' 在指定的坐标偏移位置画等腰三角形
    ''' </summary>
    ''' <param name="G">Graphics对象</param>
    ''' <param name="绘制位置和大小">箭头位置和大小(腰的长度)</param>
    ''' <param name="颜色">箭头颜色，如果填空值则为透明</param>
    ''' <param name="方向">朝向的方向，包括上、下、左、右、左上、左下、右上、右下</param>
    <System.ComponentModel.Description("为了美观起见，建议箭头朝向的像素宽度为其垂直方向的一半,推荐系统默认大小4/8组合")> _
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub 绘制三角箭头(G As Graphics, 绘制位置和大小 As Rectangle, ByVal 颜色 As Color, ByVal 方向 As 图形图像.三角箭头方向)
        ' CType between the two enums converts by underlying numeric value, so both direction
        ' enums must keep matching values.
        CT图形图像.DrawTriangleArrow(G, 绘制位置和大小, 颜色, CType(方向, CT图形图像.三角箭头方向))
    End Sub

    ''' <summary>
    ''' 将图片按三宫格的方式拉大，拉大的比较多的时候需要用九宫格切图的方式，参数可以不填则默认切成上下左右中间的边长各为图形边缘的十分之一
    ''' </summary>
    ''' <param name="原图">原始图片</param>
    ''' <param name="_边距">切片是由四个顶点及边长组成的正方体，当然你也可以手动算出每个顶点及边长，到暂时进行了精确,不填的话默认将原图切成每边十分之一加上上下左右可以互相重叠的空白边距</param>
    <Extension()> Public Function 九宫格拼图(原图 As Bitmap, 目标图尺寸 As Size, _边距 As 图形图像.切割边距) As Bitmap
        ' Forwards unchanged, so 目标图尺寸 and _边距 are interpreted entirely by 图形图像.九宫格拼图.
        Return 图形图像.九宫格拼图(原图, 目标图尺寸, _边距)
    End Function


End Module
End Namespace
