Imports System.Runtime.CompilerServices

Namespace ZENRILIN.神扩展
Partial Public Module 神扩展

    ''' <summary>
    ''' 生成树结构: the 键名称 of every entry of a DORVAZO collection ("A\B\C") as a tree of
    ''' 字典项节点, built by AddPathsToTree (神扩展.任务结果与节点树.vb). 限制到级别 below 0 builds every level.
    ''' </summary>
    <Extension>
    Public Function 生成树结构(集合 As IEnumerable, Optional 限制到级别 As Integer = -1) As List(Of 字典项节点)
        Dim 根 As New 字典项节点
        Dim 路径 As New List(Of String)
        For Each 项 As Object In 集合
            路径.Add(CStr(项.键名称))
        Next
        AddPathsToTree(根, 路径.ToArray(), If(限制到级别 < 0, -1, 限制到级别))
        Return 根.子节点
    End Function

    ''' <summary>
    ''' 异步循环: runs 循环 (起始点 to 结束点 by 步进, 循环间隔延时 ms between calls) on a background
    ''' thread and returns at once, as the fade runners (神扩展.枚举.vb) start their frames.
    ''' </summary>
    Public Sub 异步循环(循环起始点 As Integer, 循环结束点 As Integer, 步进 As Integer, 循环间隔延时 As Integer, 每次循环调用 As Action(Of Integer))
        Dim 线程 As New Threading.Thread(Sub() 循环(循环起始点, 循环结束点, 步进, 循环间隔延时, 每次循环调用)) With {.IsBackground = True}
        线程.Start()
    End Sub

    ''' <summary>
    ''' 移除指定列: a copy of the table without the columns at the given positions; Nothing or none
    ''' gives a full copy (填充到ListView, 神扩展.DataTable合并与填充.vb).
    ''' </summary>
    Friend Function 移除指定列(表 As DataTable, 列号 As Integer()) As DataTable
        Dim 结果 As DataTable = 表.Copy()
        If 列号 IsNot Nothing Then
            For Each i In 列号.Distinct().OrderByDescending(Function(X) X)
                结果.Columns.RemoveAt(i)
            Next
        End If
        Return 结果
    End Function

    ''' <summary>
    ''' 按值分组: the items grouped by the key 分组依据 gives, groups and items in their first order;
    ''' 比较器 Nothing compares the keys with Equals.
    ''' </summary>
    Friend Function 按值分组(Of T)(项 As IEnumerable(Of T), 分组依据 As Func(Of T, Object), 比较器 As IEqualityComparer(Of Object)) As List(Of List(Of T))
        Return 项.GroupBy(分组依据, If(比较器, EqualityComparer(Of Object).Default)).Select(Function(G) G.ToList()).ToList()
    End Function

    ''' <summary>
    ''' HasUnmatchedItem: the ListView twin of HasUnmatchedRow (神扩展.集合操作.vb): True when an item already
    ''' kept has the same text, trimmed and case-insensitive, in every listed column.
    ''' </summary>
    Private Function HasUnmatchedItem(LV As ListView, 已检查重复项 As List(Of ListViewItem), 项 As ListViewItem, 判断依据列号 As Integer()) As Boolean
        Try
            For Each 已有项 In 已检查重复项
                Dim 不同 As Boolean = False
                For o = 0 To LV.Columns.Count - 1
                    If 判断依据列号.Contains(o) AndAlso 已有项.SubItems(o).Text.Trim.ToLower <> 项.SubItems(o).Text.Trim.ToLower Then
                        不同 = True
                        Exit For
                    End If
                Next
                If Not 不同 Then Return True
            Next
            Return False
        Catch ex As Exception
            Return True
        End Try
    End Function

    ''' <summary>
    ''' CheckTypeCanConvertDecimal: whether a sort key (神扩展.行排序与快捷菜单.vb) can be turned into a Decimal: a
    ''' number, a date, or text that reads as a number.
    ''' </summary>
    Private Function CheckTypeCanConvertDecimal(值 As Object) As Boolean
        If 值 Is Nothing OrElse TypeOf 值 Is DBNull Then Return False
        If TypeOf 值 Is Date Then Return True
        Dim 结果 As Decimal
        Return Decimal.TryParse(Convert.ToString(值, Globalization.CultureInfo.InvariantCulture), Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, 结果)
    End Function

    ''' <summary>
    ''' OutExceptionInf: writes a caught exception to the debug output (the fade animations, 神扩展.淡入淡出.位图.vb).
    ''' </summary>
    Friend Sub OutExceptionInf(ex As Exception)
        Debug.WriteLine(ex.ToString())
    End Sub

    ''' <summary>
    ''' Warn: a usage warning to the debug output (给内部成员赋值, 神扩展.内部成员.赋值.vb).
    ''' </summary>
    Friend Sub Warn(消息 As String)
        Debug.WriteLine(消息)
    End Sub

    ''' <summary>
    ''' 移除项: the items without those equal to 要移除的项; with 全部移除 False only the first such item
    ''' goes (从CSV字符串创建DataTable drops the empty lines with it, 神扩展.CSV与数据表.vb).
    ''' </summary>
    Friend Function 移除项(Of T)(项 As T(), 要移除的项 As T, Optional 全部移除 As Boolean = True) As T()
        Dim 结果 As New List(Of T)(项)
        If 全部移除 Then
            结果.RemoveAll(Function(X) Equals(X, 要移除的项))
        Else
            结果.Remove(要移除的项)
        End If
        Return 结果.ToArray()
    End Function

End Module
End Namespace
