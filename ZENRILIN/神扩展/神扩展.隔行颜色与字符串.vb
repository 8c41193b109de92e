' Extension helpers for alternating DataGridView row colors, DataTable captions, rounding to text,
' byte concatenation, substring matching and random character picking. Row coloring keeps one
' entry per grid in the shared _gridRowColors store, matched by reference and holding the grid and
' its two colors. 设置隔行不同颜色 registers a grid and hooks its RowsAdded and RowsRemoved events, whose
' handlers repaint every row from the stored colors; 取消隔行不同颜色 drops the entry and unhooks them.
' The other helpers stand alone.
Imports System.Runtime.CompilerServices

Namespace ZENRILIN.神扩展
Partial Public Module 神扩展

    ''' <summary>
    ''' Every row is repainted, not only the new ones, because an insertion shifts the parity of all
    ''' rows after it. Zero-based even indexes take 值2, the 1-based odd-row color, and odd indexes
    ''' take 值3.
    ''' </summary>
    Private Sub OnRowsAdded(b As Object, e As Object)
        Dim 颜色 As DORVAZO.键值III(Of DataGridView, Color, Color) = 获取隔行变色的各个颜色(b)
        If 不存在(颜色) Then Return
        Dim DGV As DataGridView = DirectCast(b, DataGridView)
        For i As Integer = 0 To DGV.Rows.Count - 1
            DGV.Rows(i).DefaultCellStyle.BackColor = If(i Mod (2) = 0, 颜色.值2, 颜色.值3)
        Next
    End Sub

    ''' <summary>
    ''' Removal is handled the same way. For example, removing index 1 of five rows moves the row at
    ''' index 3 to index 2, which now takes 值2.
    ''' </summary>
    Private Sub OnRowsRemoved(b As Object, e As Object)
        Dim 移除参数 As DataGridViewRowsRemovedEventArgs = DirectCast(e, DataGridViewRowsRemovedEventArgs)
        Dim 颜色 As DORVAZO.键值III(Of DataGridView, Color, Color) = 获取隔行变色的各个颜色(b)
        If 不存在(颜色) Then Return
        Dim DGV As DataGridView = DirectCast(b, DataGridView)
        For i As Integer = 0 To DGV.Rows.Count - 1
            DGV.Rows(i).DefaultCellStyle.BackColor = If(i Mod (2) = 0, 颜色.值2, 颜色.值3)
        Next
    End Sub

    ''' <summary>
    ''' 设置DataGridView隔行显示不同颜色
    ''' </summary>
    ''' <param name="奇数行颜色">奇数行（1,3,5,7...）的颜色</param>
    ''' <param name="偶数行颜色">偶数行（2,4,6,8...）的颜色</param>
    <Extension> Sub 设置隔行不同颜色(DGV As DataGridView, 奇数行颜色 As Color, 偶数行颜色 As Color)
        DGV.EndEdit()
        Dim 已有颜色 As DORVAZO.键值III(Of DataGridView, Color, Color) = 其中一个(_gridRowColors.键值列表, Function(m) m.值1 Is DGV)
        ' For a grid that is already registered, only the stored colors change. Returning here
        ' keeps the handlers from being attached twice, and existing rows keep their colors until
        ' the next add or remove repaints them.
        If 存在(已有颜色) Then
            已有颜色.值2 = 奇数行颜色
            已有颜色.值3 = 偶数行颜色
            Return
        End If
        _gridRowColors.添加(DGV, 奇数行颜色, 偶数行颜色)
        '修改颜色
        If DGV.Rows.Count <> 0 Then
            For i As Integer = 0 To DGV.Rows.Count - 1
                DGV.Rows(i).DefaultCellStyle.BackColor = If(i Mod (2) = 0, 奇数行颜色, 偶数行颜色)
            Next
            DGV.Refresh()
        End If
        ' Handlers are attached only on first registration, so each grid has a single subscription
        ' for 取消隔行不同颜色 to remove.
        AddHandler DGV.RowsAdded, AddressOf OnRowsAdded
        AddHandler DGV.RowsRemoved, AddressOf OnRowsRemoved
    End Sub

    ''' <summary>
    ''' 取消设置DataGridView隔行显示不同颜色
    ''' </summary>
    <Extension> Sub 取消隔行不同颜色(DGV As DataGridView)
        If 存在(其中一个(_gridRowColors.键值列表, Function(m) m.值1 Is DGV)) Then
            移除(_gridRowColors, Function(m) m.值1 Is DGV)
        End If
        ' RemoveHandler for a handler that was never added does nothing, so unregistering twice is
        ' harmless.
        RemoveHandler DGV.RowsAdded, AddressOf OnRowsAdded
        RemoveHandler DGV.RowsRemoved, AddressOf OnRowsRemoved
    End Sub

    ''' <summary>
    ''' The sender is matched by reference identity, not by equality.
    ''' </summary>
    Private Function 获取隔行变色的各个颜色(b As Object) As DORVAZO.键值III(Of DataGridView, Color, Color)

        Dim m As DataGridView = DirectCast(b, DataGridView)
        Return 其中一个(_gridRowColors.键值列表, Function(s) s.值1 Is m)
    End Function

    ''' <summary>
    ''' Only Caption changes, so code that addresses columns by ColumnName keeps working. Each
    ''' ColumnName is looked up in the IniDictionary, and its 值 becomes the caption on the cloned
    ''' table.
    ''' </summary>
    <Extension> Public Function 设置列别名(DT As DataTable, DORVAZO As DORVAZO.IniDictionary(Of String)) As DataTable
        Dim NDT As DataTable = DT.克隆()
        For i As Integer = 0 To NDT.Columns.Count - 1
            NDT.Columns(i).Caption = DORVAZO(NDT.Columns(i).ColumnName).值
        Next
        Return NDT
    End Function

    ''' <summary>
    ''' 保留指定的小数位，并将结果转换成字符串
    ''' </summary>
    <Extension> Public Function 保留小数(值 As Decimal, 要保留的小数位 As Integer) As String
        Return 值.取四舍五入值(要保留的小数位).取字符串
    End Function
    ''' <summary>
    ''' 保留指定的小数位，并将结果转换成字符串
    ''' </summary>
    <Extension> Public Function 保留小数(值 As Single, 要保留的小数位 As Integer) As String
        Return 值.取四舍五入值(要保留的小数位).取字符串
    End Function
    ''' <summary>
    ''' 保留指定的小数位，并将结果转换成字符串
    ''' </summary>
    <Extension> Public Function 保留小数(值 As Double, 要保留的小数位 As Integer) As String
        Return 值.取四舍五入值(要保留的小数位).取字符串
    End Function

    ''' <summary>
    ''' 获取字符串中每个单字符数组
    ''' </summary>
    <Extension> Public Function 逐个字符(S As String) As String()
        ' Each UTF-16 Char becomes a one-character string. "ab" gives {"a","b"}, and an empty
        ' string gives an empty array.
        If S Is Nothing Then Return Nothing
        Dim RS As List(Of String)
        Dim 字符数组 As Char()
        RS = New List(Of String)
        字符数组 = S.ToArray
        Dim 循环计数 As Integer
        Dim 循环次数 As Integer
        循环次数 = 字符数组.Length - 1
        For 循环计数 = 0 To 循环次数
            RS.Add(字符数组(循环计数))
        Next
        逐个字符 = RS.ToArray
    End Function

    <Extension()> Public Function 追加(Bts() As Byte, 追加的数组() As Byte) As Byte()
        Dim L As List(Of Byte)
        L = New List(Of Byte)
        ' Neither input is modified, and Bts comes first; {1,2} and {3} give {1,2,3}.
        L.AddRange(Bts)
        L.AddRange(追加的数组)
        追加 = L.ToArray
    End Function

    <Extension()> Public Function 追加(Bts() As Byte, 追加的数组 As List(Of Byte)) As Byte()
        Dim L As List(Of Byte)
        L = New List(Of Byte)
        L.AddRange(Bts)
        L.AddRange(追加的数组)
        Return L.ToArray
    End Function

    ''' <param name="Args">请求参数集合，搭配Args函数，如：Http.POST(“网址”，Args(Args（“键1”，“值1”），Args(“键2”，“值二”)))</param>
    Private Function JoinArgs(ParamArray Args As 请求参数()) As String
        Return 合并成字符串(Args, vbCrLf)
    End Function

    ''' <summary>
    ''' 判断当前字符串是否包含指定字符串数组中的所有字符串
    ''' </summary>
    ''' <param name="Item">源字符串实例</param>
    ''' <param name="查询项">字符串数组实例</param>
    ''' <param name="按查询项先后顺序">是否按查询项先后顺序进行比较</param>
    ''' <returns>判断字符串数组是否在当前字符串内，如果全部存在，则返回true</returns>
    <Extension> Public Function 包含(Item As String, 查询项() As String, Optional 按查询项先后顺序 As Boolean = True) As Boolean
        If 查询项 IsNot Nothing Then
            ' The method fails fast when there are more query items than characters. An empty
            ' query array passes this check and yields True in both modes.
            If 查询项.Length > Item.Count Then 包含 = False : Exit Function
            Select Case 按查询项先后顺序
                Case False
                    Dim Num As Integer
                    Num = 0
                    For Each Value As String In 查询项
                        ' Unordered mode searches each item anywhere in Item, independently, so
                        ' items may overlap.
                        If Item.Contains(Value) Then Num += 1
                    Next
                    包含 = (Num = 查询项.Length)
                Case True
                    Dim ItemCount As Integer
                    ' The length check above keeps this bound at zero or more, so the loop always runs.
                    ItemCount = Item.Count - 查询项.Length
                    For 轮次 As Integer = 0 To ItemCount
                        Dim Count As Integer
                        Count = 0
                        Dim 位置 As Integer = 0
                        For 查询索引 As Integer = 0 To 查询项.Length - 1
                            ' Each item is searched ordinally from just past the previous match.
                            ' With "abcdef", {"ab","de"} finds "ab" at 0, then finds "de" at 3
                            ' from position 2, giving True; {"de","ab"} looks for "ab" from
                            ' position 5 and fails.
                            Dim 找到 As Integer = Item.IndexOf(查询项(查询索引), 位置, StringComparison.Ordinal)
                            If 找到 >= 0 Then
                                Count += 1
                                位置 = 找到 + 查询项(查询索引).Length
                            Else
                                ' A miss resets Count, so Count can reach the item total only when
                                ' every item was found in sequence.
                                Count = 0
                            End If
                        Next
                        If Count = 查询项.Length Then 包含 = True : Exit Function
                    Next
                    包含 = False
                Case Else
                    包含 = False
            End Select
        Else
            包含 = False
            Exit Function
        End If
    End Function

    ''' <summary>
    ''' 提取字符串中的指定字符，类似其他编程语言的 mid函数，
    ''' </summary>
    ''' <param name="S">源字符串</param>
    ''' <param name="起始位">起始位(该值将从1开始计数)</param>
    ''' <param name="长度">子字符串的长度(超出字符串末尾时将截取从起始到末尾的所有字符)</param>
    <Extension()> Public Function 提取(S As String, 起始位 As UInteger, 长度 As UInteger) As String
        ' 起始位 is 1-based, as Mid expects. When start plus length passes S.Count - 1, the result
        ' runs to the end. For "abcdef" with 起始位 2 and 长度 3, 5 <= 5, so Mid returns "bcd".
        If 长度 + 起始位 <= S.Count - 1 Then
            Return Mid(S, CInt(起始位), CInt(长度))
        Else
            Return Mid(S, CInt(起始位))
        End If
    End Function

    Private Function ParseExponential(b As Object) As Double
        Dim 底数 As Double
        Dim 指数 As Double
        ' Only an uppercase E is split on, so "1.5E3" gives 1.5 × 10^3 = 1500. Any other input
        ' takes the Double.Parse branch, where the DirectCast requires b to be a String.
        If b.ToString.Contains("E") Then
            底数 = Double.Parse(b.ToString.Split("E"c)(0).Trim)
            指数 = Double.Parse(b.ToString.Split("E"c)(1).Trim)
            ParseExponential = 底数 * Math.Pow(10, 指数)
        Else
            ParseExponential = Double.Parse(DirectCast(b, String))
        End If
    End Function

    ''' <summary>
    ''' 将科学计数法表示的值转换为double类型数值（列：12.23e10,1.9e-5之类的形式)
    ''' </summary>
    ''' <param name="e">科学计数法表示的值</param>
    <Extension()> Public Function 科学计数法转10进制数值(e As String) As Double
        科学计数法转10进制数值 = CDbl(e)
    End Function

    ''' <summary>
    ''' 随机从当前字符串获取一个字符
    ''' </summary>
    <Extension()> Public Function 随机取一个字符(S As String) As Char
        If S Is Nothing Then Return Nothing
        Dim Index As Integer
        Dim NT As DateTime
        Dim Num As Integer
        ' Nothing yields the default Char, U+0000. A one-character string returns that character
        ' without consulting either random source.
        If S.Count = 1 Then Return S.First
        Index = 0
        NT = Date.Now
        ' Num is an offset in [0, S.Count) taken from a Random seeded with the current
        ' millisecond.
        With New Random(NT.Millisecond)
            Num = .Next(0, S.Count)
        End With
        For 次数 As Integer = 1 To 10
            ' Each pass overwrites Index, so only the last pass counts. For example, with Count 5,
            ' Num 3 and Rnd 0.7, Int(3.5) = 3, and (3+3) Mod 5 = 1 returns S(1).
            Index = CInt(Int(S.Count * Rnd(Date.Now.Millisecond)))
            Index = (Index + Num) Mod S.Count
            If Index > S.Count - 1 Then Index = S.Count - 1
        Next
        Return S(Index)
    End Function

End Module

End Namespace
