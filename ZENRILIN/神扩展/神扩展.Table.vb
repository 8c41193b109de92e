' Builds new DataTables from an existing one. Most functions first create the result's columns,
' then pass each source row through a 遍历 or 循环 lambda that copies its values, optionally only when
' a filter returns True or only for chosen columns. Columns can be picked by index, by
' comma-separated names, by a name array, or by a name-to-alias map whose aliases become the new
' headers. Values go into fresh rows of the new table, and 移除列 alone may hand back the source
' table itself. A small helper also turns a 请求参数 array into a NameValueCollection.
Imports System.Runtime.CompilerServices

Namespace ZENRILIN.神扩展
Partial Public Module 神扩展

    ''' <summary>
    ''' 行的数量
    ''' </summary>
    ''' <param name="Tb">表</param>
    ''' <returns>返回 排除了列标题的行的数量</returns>
    <Extension> Public Function 行数(Tb As DataTable) As Integer
        Return Tb.Rows.Count
    End Function

    <Extension> Public Function 行数(Tb As DataRowCollection) As Integer
        Return Tb.Count
    End Function

    ''' <summary>
    ''' 列的数量
    ''' </summary>
    ''' <param name="Tb">表</param>
    ''' <returns>返回 一行的列的数量（即列名的数量）</returns>
    <Extension> Public Function 列数(Tb As DataTable) As Integer
        Return Tb.Columns.Count
    End Function

    ''' <summary>
    ''' Despite sharing the 行数 name, this overload returns the number of columns in the collection.
    ''' </summary>
    <Extension> Public Function 行数(Tb As DataColumnCollection) As Integer
        Return Tb.Count
    End Function

    ''' <summary>
    ''' 复制所有列，只复制符合查找条件的行
    ''' </summary>
    ''' <param name="TB">表</param>
    ''' <returns>返回 仅包含符合查找条件的行的新表</returns>
    Public Function 提取新表(TB As DataTable, 查找条件 As Func(Of DataRow, Boolean)) As DataTable
        ' The new table gets a column with the same name and DataType for each source column, but
        ' keys, constraints and expressions are not carried over.
        Dim 新表 As New DataTable
        TB.Columns.遍历(Sub(c) 新表.Columns.Add(c.ColumnName, c.DataType))
        TB.Rows.遍历(Sub(R)
                            ' Rows.Add with ItemArray creates a new row holding the values, since
                            ' a DataRow cannot belong to a second table.
                            If 查找条件(R) Then
                                新表.Rows.Add(R.ItemArray)
                            End If
                        End Sub)
        Return 新表
    End Function

    ''' <summary>
    ''' Same as the filtering 提取新表 above, except rows are visited through 遍历_高速无序, so the result's
    ''' row order is whatever that helper produces.
    ''' </summary>
    <Extension> Public Function 提取新表_高速无序(TB As DataTable, 查找条件 As Func(Of DataRow, Boolean)) As DataTable
        Dim 新表 As New DataTable
        TB.Columns.遍历(Sub(c) 新表.Columns.Add(c.ColumnName, c.DataType))
        遍历_高速无序(Of DataRow)(TB.Rows, Sub(R)
                                             If 查找条件(R) Then
                                                 新表.Rows.Add(R.ItemArray)
                                             End If
                                         End Sub)
        Return 新表
    End Function

    ''' <summary>
    ''' 提取指定范围的表数据，那之外的行将被舍弃
    ''' <para>该重载可建立一张副本表，那么既可将副本表进行修改，也可修改该副本表所引用的原始数组，而不影响原始数组或原始表。（建立的表包括其包含的所有行的和列）</para>
    ''' </summary>
    ''' <param name="TB">原始表</param>
    ''' <param name="起始行号">要提取开始的行号，从0起计数</param>
    ''' <param name="结束行号">提取结束的行号</param>
    <Extension> Public Function 提取新表(TB As DataTable, 起始行号 As Integer, 结束行号 As Integer) As DataTable
        ' ImportRow copies each row's values and RowState into 新表, matching columns by name. Which
        ' indices from 起始行号 to 结束行号 are covered is decided by 循环.
        Dim 新表 As New DataTable

        TB.Columns.遍历(Sub(c) 新表.Columns.Add(c.ColumnName, c.DataType))
        循环(起始行号, 结束行号, Sub(i) 新表.ImportRow(TB.Rows(i)))
        Return 新表
    End Function

    ''' <summary>
    ''' 复制表数据，但是在复制的过程中把指定要移除的列号移除掉
    ''' <para> 建立的表包括其包含的所有行的和列</para>
    ''' </summary>
    ''' <param name="TB">要移除列的原始表，不影响原始表</param>
    ''' <param name="要移除的列号">要移除的列号，从0起计数</param>
    <Extension> Public Function 移除列(TB As DataTable, ParamArray 要移除的列号 As Integer()) As DataTable
        ' With no column numbers the source table itself is returned, not a copy, so later edits
        ' to the result change TB.
        If 要移除的列号 Is Nothing OrElse 要移除的列号.Length = 0 Then
            Return TB
        Else
            Dim l As Integer = TB.Columns.Count - 1, m As Integer = TB.Rows.Count - 1

            Dim 新表 As New DataTable

            For i = 0 To l
                ' Columns are added by name only, so they take the default String type rather than
                ' the source column's DataType.
                If Not 要移除的列号.Contains(i) Then 新表.Columns.Add(TB.Columns(i).ColumnName)
            Next

            ' Example: a table with columns 0 to 3 and 要移除的列号 = {1, 3} yields a table with columns
            ' 0 and 2, and each row's ItemArray is built from cells 0 and 2 in that order.
            For i = 0 To m
                If i > TB.Rows.Count - 1 Then Exit For
                Dim LS As New List(Of Object)

                For c = 0 To l
                    If Not 要移除的列号.Contains(c) Then LS.Add(TB.Rows(i)(c))
                Next

                Dim Row = 新表.NewRow
                Row.ItemArray = LS.ToArray
                新表.Rows.Add(Row)
            Next
            Return 新表
        End If
    End Function

    ''' <summary>
    ''' 只复制指定的列（仍然会复制行，但行的字段仅包含指定的列）
    ''' </summary>
    ''' <param name="TB">原始表</param>
    ''' <param name="列名s">仅复制指定列的数据，不复制未指定的列</param>
    <Extension> Public Function 提取新表(TB As DataTable, 列名s As String) As DataTable
        ' The string is split on commas, so "A,B" gives the columns "A" and "B". Each name is
        ' trimmed.
        Dim 要复制列名s = If(列名s.Contains(","), 列名s.Split(","), New String() {列名s})
        For i = 0 To 要复制列名s.Length - 1
            要复制列名s(i) = 要复制列名s(i).Trim()
        Next

        ' Both lists receive the same trimmed names. 索引组 reads each source row by column name and
        ' 列名组 names the result's columns, so a name not present in TB makes the row read throw
        ' ArgumentException.
        Dim 结果表 As New DataTable, 索引组 As New List(Of String), 列名组 As New List(Of String)

        遍历(Of String)(CType(要复制列名s, ICollection(Of String)), Sub(p)
                                        索引组.Add(p)
                                        列名组.Add(p)
                                    End Sub)

        遍历(Of String)(CType(列名组, ICollection(Of String)), Sub(p) 结果表.Columns.Add(p))
        ' 结果表 has no primary key, so LoadDataRow with Upsert cannot match an existing row and
        ' appends one row per source row.
        TB.Rows.遍历(Sub(R) 结果表.LoadDataRow(索引组.Select(Function(n) R(n)).ToArray, LoadOption.Upsert))
        Return 结果表
    End Function

    ''' <summary>
    ''' 只复制指定的列（仍然会复制行，但行的字段仅包含指定的列）
    ''' </summary>
    ''' <param name="列号">仅复制指定列的数据，不复制未指定的列</param>
    <Extension> Public Function 提取新表(TB As DataTable, 列号() As Integer) As DataTable
        ' Result columns copy name and DataType from the given indices, in the order given. An
        ' index outside TB.Columns throws, and a repeated index gives a duplicate column name,
        ' which DataColumnCollection rejects.
        Dim 结果表 As New DataTable
        遍历(Of Integer)(CType(列号, ICollection(Of Integer)), Sub(i) 结果表.Columns.Add(TB.Columns(i).ColumnName, TB.Columns(i).DataType))
        TB.Rows.遍历(Sub(R) 结果表.LoadDataRow(列号.Select(Function(i) R(i)).ToArray, LoadOption.Upsert))
        Return 结果表
    End Function

    ''' <summary>
    ''' 只复制指定的列，并只复制符合筛选条件的行（列的先后顺序按照参数所提供的进行排列）
    ''' </summary>
    Public Function 提取新表(TB As DataTable, 列名 As String(), 筛选条件 As Func(Of DataRow, Boolean)) As DataTable
        ' Like the comma-string overload, but the names come as an array and only rows for which
        ' 筛选条件 returns True are loaded. The result's columns follow the array order.
        Dim 结果表 As New DataTable, 索引组 As New List(Of String), 列名组 As New List(Of String)

        遍历(Of String)(CType(列名, ICollection(Of String)), Sub(p)
                                  索引组.Add(p)
                                  列名组.Add(p)
                              End Sub)

        遍历(Of String)(CType(列名组, ICollection(Of String)), Sub(p) 结果表.Columns.Add(p))
        TB.Rows.遍历(Sub(R)
                            If 筛选条件(R) Then 结果表.LoadDataRow(索引组.Select(Function(n) R(n)).ToArray, LoadOption.Upsert)
                        End Sub)
        Return 结果表
    End Function

    ''' <summary>
    ''' 根据参数【列名和别名】从手动列表中获取指定的列名，并改为参数中指定的别名
    ''' <para>只修改列显示的标题名称</para>
    ''' </summary>
    <Extension> Public Function 提取新表(TB As DataTable, 列名和别名 As Dictionary(Of String, String), 筛选条件 As Func(Of DataRow, Boolean)) As DataTable
        ' Each dictionary value becomes a column header and each key names the source column to
        ' read. Row values are positional, so the order of Keys must match the order in which the
        ' columns were added. Example: {"Name" → "姓名"} yields a column 姓名 filled from R("Name").
        Dim 目标表 As New DataTable

        遍历(Of String, String)(列名和别名, Sub(K) 目标表.Columns.Add(K.Value))

        TB.Rows.遍历(Sub(R)
                            If 筛选条件(R) Then
                                目标表.Rows.Add(列名和别名.Keys.Select(Function(n) R(n)).ToArray)
                            End If
                        End Sub)
        Return 目标表
    End Function

    ''' <summary>
    ''' 将表仅存的指定的列，但行的字段总是包含指定的所有列。（指定的列的先后顺序也将按照参数所提供的进行排列）
    ''' <para>只修改列显示的标题名称</para>
    ''' </summary>
    <Extension> Public Function 提取新表(TB As DataTable, 列名和别名 As Dictionary(Of String, String)) As DataTable
        ' Same mapping as the overload above, but every source row is copied with no filter.
        Dim 目标表 As New DataTable

        遍历(Of String, String)(列名和别名, Sub(K) 目标表.Columns.Add(K.Value))
        TB.Rows.遍历(Sub(R)
                            目标表.Rows.Add(列名和别名.Keys.Select(Function(n) R(n)).ToArray)
                        End Sub)
        Return 目标表
    End Function

    <Extension> Public Function 转NameValueCollection(参数 As 请求参数()) As Specialized.NameValueCollection
        ' A missing or empty array returns Nothing, not an empty collection. Repeated 名称 values
        ' are kept under one key by NameValueCollection.Add, and Get returns them joined with
        ' commas.
        If 不存在(参数) Then
            Return Nothing
        Else
            If 参数.Length = 0 Then
                Return Nothing
            Else
                Dim 结果 As New Specialized.NameValueCollection
                For i = 0 To 参数.Length - 1
                    结果.Add(参数(i).名称, 参数(i).值)
                Next
                Return 结果
            End If
        End If
    End Function

    ''' <summary>
    ''' 根据参数【列名和别名】从手动列表中获取指定的列名，并改为参数中指定的别名
    ''' <para>只修改列显示的标题名称</para>
    ''' </summary>
    Public Function 提取新表(TB As DataTable, 列名和别名 As DORVAZO.IniDictionary(Of String), 筛选条件 As Func(Of DataRow, Boolean)) As DataTable
        ' IniDictionary counterpart of the dictionary overload: K.值 is the header and K.键名称 the
        ' source column, both taken in the collection's enumeration order.
        Dim 目标表 As New DataTable
        遍历(Of DORVAZO.键值(Of String))(列名和别名, Sub(K) 目标表.Columns.Add(K.值))

        TB.Rows.遍历(Sub(R)
                            If 筛选条件(R) Then
                                目标表.Rows.Add(列名和别名.Select(Function(K) R(K.键名称)).ToArray)
                            End If
                        End Sub)
        Return 目标表
    End Function

    ''' <summary>
    ''' 将表仅存的指定的列，但行的字段总是包含指定的所有列。（指定的列的先后顺序也将按照参数所提供的进行排列）
    ''' <para>只修改列显示的标题名称</para>
    ''' </summary>
    <Extension> Public Function 提取新表(TB As DataTable, 列名和别名 As DORVAZO.IniDictionary(Of String)) As DataTable
        Dim 目标表 As New DataTable
        遍历(Of DORVAZO.键值(Of String))(列名和别名, Sub(K) 目标表.Columns.Add(K.值))
        TB.Rows.遍历(Sub(R)
                            目标表.Rows.Add(列名和别名.Select(Function(K) R(K.键名称)).ToArray)
                        End Sub)
        Return 目标表
    End Function

    ''' <summary>
    ''' 只复制指定的列（仍然会复制行，但行的字段仅包含指定的列）
    ''' </summary>
    ''' <param name="TB">原始表</param>
    ''' <param name="列名s">仅复制指定列的数据，不复制未指定的列</param>
    <Extension> Public Function 提取新表(TB As DataTable, 列名s As String, 筛选条件 As Func(Of DataRow, Boolean)) As DataTable
        ' Same splitting rule as the overload without a filter: names are split on commas and
        ' trimmed.
        Dim 要复制列名s = If(列名s.Contains(","), 列名s.Split(","), New String() {列名s})
        For i = 0 To 要复制列名s.Length - 1
            要复制列名s(i) = 要复制列名s(i).Trim()
        Next

        Dim 结果表 As New DataTable, 索引组 As New List(Of String), 列名组 As New List(Of String)

        遍历(Of String)(CType(要复制列名s, ICollection(Of String)), Sub(p)
                                        索引组.Add(p)
                                        列名组.Add(p)
                                    End Sub)

        遍历(Of String)(CType(列名组, ICollection(Of String)), Sub(p) 结果表.Columns.Add(p))

        ' Only rows passing 筛选条件 are loaded; otherwise this matches the comma-string overload
        ' without a filter.
        TB.Rows.遍历(Sub(R)
                            If 筛选条件(R) Then 结果表.LoadDataRow(索引组.Select(Function(n) R(n)).ToArray, LoadOption.Upsert)
                        End Sub)

        Return 结果表
    End Function

    ''' <summary>
    ''' 只复制指定的列（仍然会复制行，但行的字段仅包含指定的列）
    ''' </summary>
    ''' <param name="TB">原始表</param>
    ''' <param name="列号">仅复制指定列的数据，不复制未指定的列</param>
    <Extension> Public Function 提取新表(TB As DataTable, 列号() As Integer, 筛选条件 As Func(Of DataRow, Boolean)) As DataTable
        ' The anonymous-type With block only groups the arguments and the new table. Behaviour
        ' matches the index overload above, with 筛选条件 deciding which rows are loaded and cells
        ' read in 列号 order.
        With New With {.原始表 = TB, .列号 = 列号, .筛选条件 = 筛选条件, .结果表 = New DataTable}
            遍历(Of Integer)(CType(.列号, ICollection(Of Integer)), Sub(i) .结果表.Columns.Add(.原始表.Columns(i).ColumnName, .原始表.Columns(i).DataType))
            .原始表.Rows.遍历(Sub(R)
                                     If .筛选条件(R) Then .结果表.LoadDataRow(.列号.Select(Of Object)(Function(i) R(i)).ToArray, LoadOption.Upsert)
                                 End Sub)
            Return .结果表
        End With
    End Function


End Module
End Namespace
