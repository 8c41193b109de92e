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
End Class
