Imports ZENRILIN.神扩展

Public Class ZenCollectionsTests
    ''' <summary>J24: DataTable columns removed by name and by position.</summary>
    <Fact>
    Public Sub J24_RemoveColumnsByNameAndPosition()
        Dim dt As New DataTable()
        For Each name In {"a", "b", "c", "d"}
            dt.Columns.Add(name)
        Next
        dt.删除列("a", "c")
        Assert.Equal({"b", "d"}, dt.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToArray())
        dt.Columns.Add("e")
        dt.删除列(0, 2)
        Assert.Equal({"d"}, dt.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToArray())
    End Sub

    ''' <summary>排序 by a date key puts the earlier date first.</summary>
    <Fact>
    Public Sub SortsByDateKey()
        Dim d1 As New Date(2024, 1, 2), d2 As New Date(2024, 3, 4)
        Assert.Equal({d1, d2}, 排序(Of Date)(New List(Of Date) From {d2, d1}, Function(d) d))
    End Sub

    ''' <summary>J24: 提取新表 with a comma-separated name list (spaces allowed) copies just those columns and their values.</summary>
    <Fact>
    Public Sub J24_ExtractTableByNameList()
        Dim dt As New DataTable()
        For Each name In {"a", "b", "c"}
            dt.Columns.Add(name)
        Next
        dt.Rows.Add("1", "2", "3")
        Dim r = dt.提取新表("a, c")
        Assert.Equal({"a", "c"}, r.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToArray())
        Assert.Equal(New Object() {"1", "3"}, r.Rows(0).ItemArray)
    End Sub

    ''' <summary>J24: 满足所有条件 is True only when every item meets every condition.</summary>
    <Fact>
    Public Sub J24_AllItemsMustMeetEveryCondition()
        Dim v As New List(Of Integer) From {1, 2, 3}
        Assert.True(v.满足所有条件(Function(x) x > 0, Function(x) x < 4))
        Assert.False(v.满足所有条件(Function(x) x > 0, Function(x) x < 3))
        Assert.False(v.满足所有条件(Function(x) x < 3))
    End Sub
End Class
