' Extension helpers for building and showing data: merging DataTables by column name, formatting a
' date in the Chinese lunisolar calendar, drawing random integers, testing for empty tables, and
' filling a WinForms ListView from a DataTable, with grouping or with chosen columns. The three
' ListView fillers all clear the view first and then add columns before rows, so each item's
' subitems line up with the headers. 遍历, 包含, 按值分组 and 移除指定列 come from the imported helpers.
Imports System.Globalization
Imports System.Windows.Forms
Imports ZENRILIN.技

Namespace ZENRILIN.神扩展
Partial Public Module 神扩展

    <System.Runtime.CompilerServices.Extension>
    Public Function 合并(Dt As DataTable, 被合并的数据表() As DataTable) As DataTable
        ' Column schemas are rebuilt as new DataColumn objects, because a DataColumn already owned
        ' by Dt cannot be added to a second table.
        Dim 列s As New List(Of DataColumn)

        ' 将输入数据表所有列加入列集合中
        For i = 0 To Dt.Columns.Count - 1
            列s.Add(New DataColumn(Dt.Columns(i).ColumnName, Dt.Columns(i).DataType, Dt.Columns(i).Expression, Dt.Columns(i).ColumnMapping))
        Next

        '把被合并的数据列加入列集合中,排除已存在的列
        #Region "如果有合并时,被合并的数据表的数据"
        If 被合并的数据表 IsNot Nothing Then
            For i = 0 To 被合并的数据表.Length - 1 '最外层循环每一个需合并的数据表
                Dim 每一数据表 = 被合并的数据表(i)
                For c = 0 To 每一数据表.Columns.Count - 1 '循环当前数据表中的每一列
                    ' A name already collected wins, so for duplicate names the first table's
                    ' DataType is kept and later tables' values must convert to it.
                    If Not 包含(Of DataColumn)(CType(列s, ICollection(Of DataColumn)), Function(列 As DataColumn) 列.ColumnName = 每一数据表.Columns(c).ColumnName) Then
                        '合并时需排除名称重复的列名
                        列s.Add(New DataColumn(每一数据表.Columns(c).ColumnName, 每一数据表.Columns(c).DataType, 每一数据表.Columns(c).Expression, 每一数据表.Columns(c).ColumnMapping))
                    End If
                Next
            Next
        End If
        #End Region

        Dim 返回 As New DataTable

        '先加入列名
        For i = 0 To 列s.Count - 1
            返回.Columns.Add(列s(i))
        Next

        '加入行数据
        If Dt.Rows.Count <> 0 Then
            ' Rows from Dt come first, in order; each merged table's rows follow after them.
            For i = 0 To Dt.Rows.Count - 1
                Dim 当前行 = Dt.Rows(i)
                Dim 新行 = 返回.NewRow()
                Dim 数据列 As String
                '将输入数据表的值加入返回中
                For c = 0 To Dt.Columns.Count - 1
                    数据列 = Dt.Columns(c).ColumnName '当前数据表的列名
                    新行(数据列) = 当前行(数据列)
                Next
                返回.Rows.Add(新行)
            Next
        End If

        '将合并数据表的行加入返回中
        If 被合并的数据表 IsNot Nothing Then
            For c = 0 To 被合并的数据表.Length - 1
                Dim 被合并的数据 = 被合并的数据表(c)
                If 被合并的数据.Rows.Count <> 0 Then
                    For R = 0 To 被合并的数据.Rows.Count - 1
                        Dim 被合并行 = 被合并的数据.Rows(R)
                        Dim 新行 = 返回.NewRow()
                        ' Only the source table's own columns are filled; columns that came from
                        ' other tables stay DBNull in this row.
                        For M = 0 To 被合并的数据.Columns.Count - 1
                            Dim 数据列名 = 被合并的数据.Columns(M).ColumnName
                            新行(数据列名) = 被合并行(数据列名)
                        Next
                        返回.Rows.Add(新行)
                    Next
                End If
            Next
        End If

        Return 返回
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function 农历日期(指定日期 As DateTime) As String
        Dim 年 As Integer
        Dim 月 As Integer
        Dim 日 As Integer
        ' The calendar maps a Gregorian date to lunisolar year, month and day numbers.
        Dim 素 As New ChineseLunisolarCalendar

        年 = 素.GetYear(指定日期)
        月 = 素.GetMonth(指定日期)
        日 = 素.GetDayOfMonth(指定日期)
        '以上根据公历日期返回对应的农历日期为数字形式

        Dim 今年闰月 = 素.GetLeapMonth(年) '当年闰几月
        ' Year and day numbers become character indexes into string literals, e.g. 年 2024 gives
        ' indexes 0 and 4, and day 23 gives 2 and 3. GetMonth counts a leap month as its own
        ' month, so from the leap month onward one is subtracted: with 今年闰月 5, month 5 shows as
        ' leap month 4 and month 7 as 6.
        Return $"{"保密.扶"((年 - 4) Mod 10)}{"保密.扶"((年 - 4) Mod 12)}年     肖{"保密.扶"((年 - 4) Mod 12)}年 {If(今年闰月 = 月, $"闰", "")}{"保密.扶"(If(今年闰月 > 0 AndAlso 今年闰月 <= 月, 月 - 1, 月))}月{"保密.扶"(日 \ 10)}{"保密.扶"(日 Mod 10)}日"
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function 随机(最小值 As Integer, 最大值 As Integer, Optional 是否允许结果达到最大值 As Boolean = True) As Integer
        ' The upper bound of Next is exclusive, so one is added when the maximum is allowed: 随机(1,
        ' 6) yields 1 to 6, or 1 to 5 when the flag is False.
        Return _random.Next(最小值, 最大值 + If(是否允许结果达到最大值, 1, 0))
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function 是空的(Dt As DataTable) As Boolean
        ' A missing table counts as empty, as does one with no rows.
        If Not Dt Is Nothing Then
            Return Dt.Rows.Count = 0
        Else
            Return True
        End If
    End Function

    #Region "填充到ListView 扩展"
    <System.Runtime.CompilerServices.Extension>
    Public Sub 填充到ListView(Dt As DataTable, ByRef LV As ListView, Optional 项操作 As Action(Of ListViewItem) = Nothing)
        LV.Clear()
        ' A ByRef parameter cannot be used inside a lambda, so the view is copied to a local
        ' first.
        Dim 列表 = LV

        遍历(Dt.Columns, Sub(每一列 As DataColumn)
                                  列表.Columns.Add(每一列.ColumnName)
                              End Sub)

        遍历(Dt.Rows, Sub(每一行 As DataRow)
                         ' The first cell becomes the item text and the rest become subitems, with
                         ' DBNull shown as blank; Tag keeps the DataRow for later lookups.
                         Dim li As ListViewItem = 列表.Items.Add(If(IsDBNull(每一行(0)), "", 每一行(0)))
                         li.Tag = 每一行
                         For i = 1 To 每一行.ItemArray.Length - 1
                             li.SubItems.Add(If(IsDBNull(每一行(i)), "", 每一行(i)))
                         Next
                         If 项操作 IsNot Nothing Then
                             项操作(li)
                         End If
                     End Sub)
    End Sub

    ''' <summary>
    ''' The grouping column is read from the table left after 移除列 is applied, so that column must
    ''' not be among the removed ones.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Sub 填充到ListView(Dt As DataTable, LV As ListView, 分组依据列名 As String, 分组依据 As Func(Of Object, Object), 分组文本 As Func(Of Object, String), Optional 项操作 As Action(Of ListViewItem) = Nothing, Optional 移除列 As Integer() = Nothing)
        '添加分组信息
        Dim n1 = 移除指定列(Dt, 移除列)

        LV.Clear()
        LV.Groups.Clear()

        Dim L分组 = LV

        遍历(n1.Columns, Sub(每一列 As DataColumn)
                                  LV.Columns.Add(每一列.ColumnName)
                              End Sub)

        遍历(Of List(Of DataRow))(CType(按值分组(n1.Select(), Function(每一行 As DataRow) 分组依据(每一行(分组依据列名)), Nothing), ICollection(Of List(Of DataRow))),
                                 Sub(行s As List(Of DataRow))
                                     ' The group title comes from the first row of each list,
                                     ' since every row in a list shares the same 分组依据 key.
                                     Dim 分组 As New ListViewGroup(分组文本(分组依据(行s(0)(分组依据列名))), HorizontalAlignment.Left)
                                     L分组.Groups.Add(分组)

                                     遍历(Of DataRow)(CType(行s, ICollection(Of DataRow)), Sub(每一行 As DataRow)
                                                  ' Items are added to the view and also to their
                                                  ' group, which is how ListView places an item under
                                                  ' a group header.
                                                  Dim li As ListViewItem = LV.Items.Add(If(IsDBNull(每一行(0)), "", 每一行(0)))
                                                  li.Tag = 每一行
                                                  For i = 1 To 每一行.ItemArray.Length - 1
                                                      li.SubItems.Add(If(IsDBNull(每一行(i)), "", 每一行(i)))
                                                  Next
                                                  分组.Items.Add(li)
                                                  If 项操作 IsNot Nothing Then
                                                      项操作(li)
                                                  End If
                                              End Sub)
                                 End Sub)
    End Sub

    ''' <summary>
    ''' Only the listed column indexes are shown, in the order given; unlike the other overloads, no
    ''' Tag is set and no item callback is run.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Sub 填充到ListView(Dt As DataTable, ByRef LV As ListView, ParamArray 要显示的列号() As Integer)
        LV.Clear()
        ' With no column numbers the view is cleared and left empty.
        If 要显示的列号 Is Nothing OrElse 要显示的列号.Length = 0 Then
            Return
        End If
        Dim 列表 = LV

        遍历(Of Integer)(CType(要显示的列号, ICollection(Of Integer)), Sub(列号 As Integer)
                              列表.Columns.Add(Dt.Columns(列号).ColumnName)
                          End Sub)

        遍历(Dt.Rows, Sub(DR As DataRow)
                         Dim Li As ListViewItem = 列表.Items.Add(If(IsDBNull(DR(要显示的列号(0))), "", DR(要显示的列号(0))))
                         For i = 1 To 要显示的列号.Length - 1
                             Li.SubItems.Add(If(IsDBNull(DR(要显示的列号(i))), "", DR(要显示的列号(i))))
                         Next
                     End Sub)
    End Sub
    #End Region

    <Runtime.CompilerServices.Extension>
    Public Sub 列设置平均宽度(Lv As System.Windows.Forms.ListView)
        ' Two pixels are kept back from the width before splitting it evenly, e.g. a 302-pixel
        ' view with 3 columns gives 100 each; with no columns the integer division throws.
        Dim 宽度 = (Lv.Size.Width - 2) \ Lv.Columns.Count
        遍历(Lv.Columns, Sub(c As System.Windows.Forms.ColumnHeader)
                             c.Width = 宽度
                         End Sub)
    End Sub

End Module
End Namespace
