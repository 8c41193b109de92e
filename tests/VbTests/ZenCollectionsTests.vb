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
End Class
