' Extension methods that walk DataTable rows and columns, DataGridView rows and columns, and
' ListView item and column-header collections, passing each element to a caller-supplied delegate.
' Overloads taking an Action visit every element. Overloads taking a Func that returns Boolean
' stop at the first True. Overloads with an Integer parameter also receive the element's
' zero-based position. 提取 returns a new list of the elements its condition accepts, and 移除 returns
' a new list of those it rejects; neither method adds to or removes from the source collection.
' The methods share no state and can be called in any order.
Imports System.Data.SqlClient, System.Runtime.CompilerServices

Namespace ZENRILIN.神扩展
Partial Public Module 神扩展

#Region "表格控件"

    ''' <summary>
    ''' 遍历所有行
    ''' </summary>
    ''' <param name="遍历对象">被遍历的DataTable</param>
    ''' <param name="处理过程">遍历过程中的处理程序</param>
    <Extension>
    Public Sub 遍历所有行_高速无序(ByVal 遍历对象 As DataTable, ByVal 处理过程 As Action(Of DataRow))
        ' Uses the Rows enumerator rather than index access, so each row reaches the delegate in
        ' the order the enumerator yields; a table with no rows means the delegate is never
        ' called.
        For Each r As DataRow In 遍历对象.Rows
            处理过程(r)
        Next
    End Sub


    ''' <summary>
    ''' 遍历所有列
    ''' </summary>
    ''' <param name="遍历对象">被遍历的DataTable</param>
    ''' <param name="处理过程">遍历过程中的处理程序</param>
    <Extension>
    Sub 遍历所有列(ByVal 遍历对象 As DataTable, ByVal 处理过程 As Action(Of DataColumn))
        ' The limit Columns.Count - 1 is evaluated once when the loop starts, so adding or
        ' removing columns inside the delegate can skip a column or make Item fail on a stale
        ' index. With zero columns the limit is -1 and the body never runs.
        For ICount As Integer = 0 To 遍历对象.Columns.Count - 1
            处理过程(遍历对象.Columns.Item(ICount))
        Next
    End Sub

    ''' <summary>
    ''' 遍历所有列
    ''' </summary>
    ''' <param name="遍历对象">被遍历的DataTable</param>
    ''' <param name="处理过程">遍历过程中的处理程序</param>
    <Extension>
    Sub 遍历所有列(ByVal 遍历对象 As DataTable, ByVal 处理过程 As Action(Of DataColumn, Integer))

        ' The Integer passed alongside each column is its zero-based position in Columns at the
        ' moment of the call.
        For ICount As Integer = 0 To 遍历对象.Columns.Count - 1
            处理过程(遍历对象.Columns.Item(ICount), ICount)
        Next
    End Sub

    ''' <summary>
    ''' 遍历所有列
    ''' </summary>
    ''' <param name="遍历对象">被遍历的DataTable</param>
    ''' <param name="处理过程">遍历过程中的处理程序</param>
    <Extension>
    Sub 遍历所有列(ByVal 遍历对象 As DataTable, ByVal 处理过程 As Func(Of DataColumn, Integer, Boolean))

        For ICount As Integer = 0 To 遍历对象.Columns.Count - 1
            ' Returning True ends the walk after the current column; for example, with four
            ' columns and True returned at index 1, only columns 0 and 1 are visited.
            If 处理过程(遍历对象.Columns.Item(ICount), ICount) Then Exit For
        Next
    End Sub

    ''' <summary>
    ''' 遍历
    ''' </summary>
    ''' <param name="遍历对象">被遍历的集合</param>
    ''' <param name="处理过程">遍历过程中的处理程序，返回True则截停循环</param>
    <Extension>
    Sub 遍历(ByVal 遍历对象 As DataRowCollection, ByVal 处理过程 As Func(Of DataRow, Boolean))
        ' Index-based walk of the rows; with Count = 5 and True returned for the third row, rows
        ' 0, 1 and 2 are handed over and rows 3 and 4 are never touched.
        For ICount As Integer = 0 To 遍历对象.Count - 1
            If 处理过程(遍历对象(ICount)) Then Exit For
        Next
    End Sub
    <Extension>
    Sub 遍历(ByVal 遍历对象 As DataRowCollection, ByVal 处理过程 As Action(Of DataRow))
        ' Same index walk with no stop condition, so every index from 0 to Count - 1 is visited
        ' unless the delegate throws.
        For ICount As Integer = 0 To 遍历对象.Count - 1
            处理过程(遍历对象(ICount))
        Next
    End Sub
    ''' <summary>
    ''' 提取
    ''' </summary>
    ''' <param name="查找对象">被遍历的集合</param>
    ''' <param name="查找条件">用于查找的条件</param>
    <Extension>
    Function 提取(ByVal 查找对象 As DataRowCollection, ByVal 查找条件 As Func(Of DataRow, Boolean)) As List(Of DataRow)
        ' A fresh list is built on every call and is returned empty, not Nothing, when the
        ' collection is empty or nothing matches.
        Dim L As New List(Of DataRow)
        For ICount As Integer = 0 To 查找对象.Count - 1
            ' Skips any Nothing entry so the condition never receives Nothing.
            If 查找对象(ICount) Is Nothing Then Continue For
            ' The list holds the same DataRow objects as the table, so changing a row taken from
            ' the result changes the table's row.
            If 查找条件(查找对象(ICount)) Then L.Add(查找对象(ICount))
        Next
        Return L
    End Function
    <Extension>
    Function 提取_高速无序(ByVal 查找对象 As DataRowCollection, ByVal 查找条件 As Func(Of DataRow, Boolean)) As List(Of DataRow)
        Dim L As New List(Of DataRow)
        ' Same filtering as 提取, but driven by the enumerator instead of the indexer; the result
        ' keeps enumeration order.
        For Each r As DataRow In 查找对象
            If r Is Nothing Then Continue For
            If 查找条件(r) Then L.Add(r)
        Next
        Return L
    End Function
    ''' <summary>
    ''' 移除
    ''' </summary>
    ''' <param name="查找对象">被遍历的集合</param>
    ''' <param name="查找条件">用于查找的条件</param>
    <Extension>
    Function 移除(ByVal 查找对象 As DataRowCollection, ByVal 查找条件 As Func(Of DataRow, Boolean)) As List(Of DataRow)
        ' Inverse filter: keeps each row for which the condition returns False. For example, rows
        ' with ids 1, 2 and 3 and a condition testing id = 2 give a list holding rows 1 and 3.
        ' Unlike 提取, every entry goes to the condition without a Nothing check.
        Dim L As New List(Of DataRow)
        For ICount As Integer = 0 To 查找对象.Count - 1
            If Not 查找条件(查找对象(ICount)) Then L.Add(查找对象(ICount))
        Next
        Return L
    End Function

    ''' <summary>
    ''' 遍历所有行
    ''' </summary>
    ''' <param name="遍历对象">被遍历的DataGridView</param>
    ''' <param name="处理过程">遍历过程中的处理程序</param>
    <Extension>
    Public Sub 遍历所有行(ByVal 遍历对象 As DataGridView, ByVal 处理过程 As Func(Of DataGridViewRow, Integer, Boolean))
        ' Rows.Count includes the new-row placeholder when the grid allows users to add rows, so
        ' that row can be the last one handed to the delegate.
        For IRow As Integer = 0 To 遍历对象.Rows.Count - 1
            ' The delegate receives the row and its index; returning True stops the walk at that
            ' row.
            If 处理过程(遍历对象.Rows(IRow), IRow) Then
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' 遍历所有行
    ''' </summary>
    ''' <param name="遍历对象">被遍历的DataGridView</param>
    ''' <param name="处理过程">遍历过程中的处理程序</param>
    <Extension>
    Public Sub 遍历所有行(ByVal 遍历对象 As DataGridView, ByVal 处理过程 As Func(Of DataGridViewRow, Boolean))
        ' Same early-exit walk without passing the index.
        For IRow As Integer = 0 To 遍历对象.Rows.Count - 1
            If 处理过程(遍历对象.Rows(IRow)) Then
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' 遍历所有行
    ''' </summary>
    ''' <param name="遍历对象">被遍历的DataGridView</param>
    ''' <param name="处理过程">遍历过程中的处理程序</param>
    <Extension>
    Public Sub 遍历所有行(ByVal 遍历对象 As DataGridView, ByVal 处理过程 As Action(Of DataGridViewRow))
        ' Visits every grid row, including any new-row placeholder, with no way to stop early.
        For IRow As Integer = 0 To 遍历对象.Rows.Count - 1
            处理过程(遍历对象.Rows(IRow))
        Next
    End Sub


    ''' <summary>
    ''' 遍历所有行
    ''' </summary>
    ''' <param name="遍历对象">被遍历的DataGridView</param>
    ''' <param name="处理过程">遍历过程中的处理程序</param>
    <Extension>
    Public Sub 遍历所有行(ByVal 遍历对象 As DataGridView, ByVal 处理过程 As Action(Of DataGridViewRow, Integer))
        ' Visits every row and passes its zero-based index along with it.
        For IRow As Integer = 0 To 遍历对象.Rows.Count - 1
            处理过程(遍历对象.Rows(IRow), IRow)
        Next
    End Sub

    ''' <summary>
    ''' 遍历所有列
    ''' </summary>
    ''' <param name="遍历对象">被遍历的DataGridView</param>
    ''' <param name="处理过程">遍历过程中的处理程序</param>
    <Extension>
    Public Sub 遍历所有列(ByVal 遍历对象 As DataGridView, ByVal 处理过程 As Action(Of DataGridViewColumn))
        ' Columns are visited in collection-index order, which need not match their on-screen
        ' DisplayIndex order.
        For ICount As Integer = 0 To 遍历对象.Columns.Count - 1
            处理过程(遍历对象.Columns(ICount))
        Next
    End Sub

    ''' <summary>
    ''' 遍历所有列
    ''' </summary>
    ''' <param name="遍历对象">被遍历的DataGridView</param>
    ''' <param name="处理过程">遍历过程中的处理程序</param>
    <Extension>
    Public Sub 遍历所有列(ByVal 遍历对象 As DataGridView, ByVal 处理过程 As Action(Of DataGridViewColumn, Integer))
        ' The Integer passed is the collection index, not DisplayIndex.
        For ICount As Integer = 0 To 遍历对象.Columns.Count - 1
            处理过程(遍历对象.Columns(ICount), ICount)
        Next
    End Sub

    ''' <summary>
    ''' 遍历所有列
    ''' </summary>
    ''' <param name="遍历对象">被遍历的DataGridView</param>
    ''' <param name="处理过程">遍历过程中的处理程序</param>
    <Extension>
    Public Sub 遍历所有列(ByVal 遍历对象 As DataGridView, ByVal 处理过程 As Func(Of DataGridViewColumn, Integer, Boolean))
        ' Returning True stops after the current column, so later columns are not visited.
        For ICount As Integer = 0 To 遍历对象.Columns.Count - 1
            If 处理过程(遍历对象.Columns(ICount), ICount) Then
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' 遍历
    ''' </summary>
    ''' <param name="遍历对象">被遍历的集合</param>
    ''' <param name="处理过程">遍历过程中的处理程序，返回True则截停循环</param>
    <Extension>
    Sub 遍历(ByVal 遍历对象 As DataGridViewRowCollection, ByVal 处理过程 As Func(Of DataGridViewRow, Integer, Boolean))
        ' Rows are read through the collection indexer, which returns unshared rows. The limit is
        ' fixed at loop start, so deleting rows inside the delegate can make later indexes fail.
        For ICount As Integer = 0 To 遍历对象.Count - 1
            If 处理过程(遍历对象(ICount), ICount) Then Exit For
        Next
    End Sub

    <Extension>
    Sub 遍历(ByVal 遍历对象 As DataGridViewRowCollection, ByVal 处理过程 As Func(Of DataGridViewRow, Boolean))
        ' Same early-exit walk without the index argument.
        For ICount As Integer = 0 To 遍历对象.Count - 1
            If 处理过程(遍历对象(ICount)) Then Exit For
        Next
    End Sub

    <Extension>
    Sub 遍历(ByVal 遍历对象 As DataGridViewRowCollection, ByVal 处理过程 As Action(Of DataGridViewRow))
        ' Visits every row from 0 to Count - 1.
        For ICount As Integer = 0 To 遍历对象.Count - 1
            处理过程(遍历对象(ICount))
        Next
    End Sub

    ''' <summary>
    ''' 提取
    ''' </summary>
    ''' <param name="查找对象">被遍历的集合</param>
    ''' <param name="查找条件">用于查找的条件</param>
    <Extension>
    Function 提取(ByVal 查找对象 As DataGridViewRowCollection, ByVal 查找条件 As Func(Of DataGridViewRow, Boolean)) As List(Of DataGridViewRow)
        ' Returns a new list of the grid rows the condition accepts, in index order; the rows
        ' themselves stay in the grid.
        Dim L As New List(Of DataGridViewRow)
        For ICount As Integer = 0 To 查找对象.Count - 1
            If 查找条件(查找对象(ICount)) Then L.Add(查找对象(ICount))
        Next
        Return L
    End Function

    ''' <summary>
    ''' 移除
    ''' </summary>
    ''' <param name="查找对象">被遍历的集合</param>
    ''' <param name="查找条件">用于查找的条件</param>
    <Extension>
    Function 移除(ByVal 查找对象 As DataGridViewRowCollection, ByVal 查找条件 As Func(Of DataGridViewRow, Boolean)) As List(Of DataGridViewRow)
        ' Keeps the rows for which the condition returns False and leaves the grid's collection
        ' unchanged.
        Dim L As New List(Of DataGridViewRow)
        For ICount As Integer = 0 To 查找对象.Count - 1
            If Not 查找条件(查找对象(ICount)) Then L.Add(查找对象(ICount))
        Next
        Return L
    End Function

    ''' <summary>
    ''' 遍历
    ''' </summary>
    ''' <param name="遍历对象">被遍历的集合</param>
    ''' <param name="处理过程">遍历过程中的处理程序，返回True则截停循环</param>
    <Extension>
    Sub 遍历(ByVal 遍历对象 As DataColumnCollection, ByVal 处理过程 As Func(Of DataColumn, Integer, Boolean))
        ' Walks the columns by index; True stops the walk, and the Integer is the column's ordinal
        ' in the collection.
        For ICount As Integer = 0 To 遍历对象.Count - 1
            If 处理过程(遍历对象(ICount), ICount) Then Exit For
        Next
    End Sub

    <Extension>
    Sub 遍历(ByVal 遍历对象 As DataColumnCollection, ByVal 处理过程 As Func(Of DataColumn, Boolean))
        ' Same early-exit column walk without the index argument.
        For ICount As Integer = 0 To 遍历对象.Count - 1
            If 处理过程(遍历对象(ICount)) Then Exit For
        Next
    End Sub

    <Extension>
    Sub 遍历(ByVal 遍历对象 As DataColumnCollection, ByVal 处理过程 As Action(Of DataColumn))
        ' Visits every column; an empty collection gives a limit of -1 and no calls.
        For ICount As Integer = 0 To 遍历对象.Count - 1
            处理过程(遍历对象(ICount))
        Next
    End Sub

    ''' <summary>
    ''' 提取
    ''' </summary>
    ''' <param name="查找对象">被遍历的集合</param>
    ''' <param name="查找条件">用于查找的条件</param>
    <Extension>
    Function 提取(ByVal 查找对象 As DataColumnCollection, ByVal 查找条件 As Func(Of DataColumn, Boolean)) As List(Of DataColumn)
        ' Collects matching columns into a new list that is empty, not Nothing, when nothing
        ' matches.
        Dim L As New List(Of DataColumn)
        For ICount As Integer = 0 To 查找对象.Count - 1
            If 查找条件(查找对象(ICount)) Then L.Add(查找对象(ICount))
        Next
        Return L
    End Function

    ''' <summary>
    ''' 移除
    ''' </summary>
    ''' <param name="查找对象">被遍历的集合</param>
    ''' <param name="查找条件">用于查找的条件</param>
    <Extension>
    Function 移除(ByVal 查找对象 As DataColumnCollection, ByVal 查找条件 As Func(Of DataColumn, Boolean)) As List(Of DataColumn)
        ' Keeps the columns that fail the condition. For example, columns A, B and C with a
        ' condition matching B give a list of A and C.
        Dim L As New List(Of DataColumn)
        For ICount As Integer = 0 To 查找对象.Count - 1
            If Not 查找条件(查找对象(ICount)) Then L.Add(查找对象(ICount))
        Next
        Return L
    End Function

    ''' <summary>
    ''' 遍历
    ''' </summary>
    ''' <param name="遍历对象">被遍历的集合</param>
    ''' <param name="处理过程">遍历过程中的处理程序，返回True则截停循环</param>
    <Extension>
    Sub 遍历(ByVal 遍历对象 As DataGridViewColumnCollection, ByVal 处理过程 As Func(Of DataGridViewColumn, Integer, Boolean))
        ' Early-exit walk over grid columns in collection-index order, passing each column's
        ' index.
        For ICount As Integer = 0 To 遍历对象.Count - 1
            If 处理过程(遍历对象(ICount), ICount) Then Exit For
        Next
    End Sub

    <Extension>
    Sub 遍历(ByVal 遍历对象 As DataGridViewColumnCollection, ByVal 处理过程 As Func(Of DataGridViewColumn, Boolean))
        ' Same early-exit column walk without the index argument.
        For ICount As Integer = 0 To 遍历对象.Count - 1
            If 处理过程(遍历对象(ICount)) Then Exit For
        Next
    End Sub

    <Extension>
    Sub 遍历(ByVal 遍历对象 As DataGridViewColumnCollection, ByVal 处理过程 As Action(Of DataGridViewColumn))
        ' Visits every grid column from 0 to Count - 1.
        For ICount As Integer = 0 To 遍历对象.Count - 1
            处理过程(遍历对象(ICount))
        Next
    End Sub

    ''' <summary>
    ''' 提取
    ''' </summary>
    ''' <param name="查找对象">被遍历的集合</param>
    ''' <param name="查找条件">用于查找的条件</param>
    <Extension>
    Function 提取(ByVal 查找对象 As DataGridViewColumnCollection, ByVal 查找条件 As Func(Of DataGridViewColumn, Boolean)) As List(Of DataGridViewColumn)
        ' New list of the grid columns the condition accepts; the grid's Columns collection is not
        ' modified.
        Dim L As New List(Of DataGridViewColumn)
        For ICount As Integer = 0 To 查找对象.Count - 1
            If 查找条件(查找对象(ICount)) Then L.Add(查找对象(ICount))
        Next
        Return L
    End Function

    ''' <summary>
    ''' 移除
    ''' </summary>
    ''' <param name="查找对象">被遍历的集合</param>
    ''' <param name="查找条件">用于查找的条件</param>
    <Extension>
    Function 移除(ByVal 查找对象 As DataGridViewColumnCollection, ByVal 查找条件 As Func(Of DataGridViewColumn, Boolean)) As List(Of DataGridViewColumn)
        ' New list of the grid columns the condition rejects; for an empty collection the result
        ' is an empty list.
        Dim L As New List(Of DataGridViewColumn)
        For ICount As Integer = 0 To 查找对象.Count - 1
            If Not 查找条件(查找对象(ICount)) Then L.Add(查找对象(ICount))
        Next
        Return L
    End Function

#Region "ListView专用"

    ''' <summary>
    ''' 遍历
    ''' </summary>
    ''' <param name="遍历对象">被遍历的集合</param>
    ''' <param name="处理过程">遍历过程中的处理程序，返回True则截停循环</param>
    <Extension>
    Sub 遍历(ByVal 遍历对象 As ListView.ListViewItemCollection, ByVal 处理过程 As Func(Of ListViewItem, Integer, Boolean))
        ' Walks ListView items by index and passes each item's position; True stops the walk. The
        ' limit is fixed at loop start, so removing items inside the delegate can cause an
        ' out-of-range access.
        For ICount As Integer = 0 To 遍历对象.Count - 1
            If 处理过程(遍历对象(ICount), ICount) Then Exit For
        Next
    End Sub

    <Extension>
    Sub 遍历(ByVal 遍历对象 As ListView.ListViewItemCollection, ByVal 处理过程 As Func(Of ListViewItem, Boolean))
        ' Same early-exit walk without the index argument.
        For ICount As Integer = 0 To 遍历对象.Count - 1
            If 处理过程(遍历对象(ICount)) Then Exit For
        Next
    End Sub

    ''' <summary>
    ''' 提取
    ''' </summary>
    ''' <param name="查找对象">被遍历的集合</param>
    ''' <param name="查找条件">用于查找的条件</param>
    <Extension>
    Function 提取(ByVal 查找对象 As ListView.ListViewItemCollection, ByVal 查找条件 As Func(Of ListViewItem, Boolean)) As List(Of ListViewItem)
        ' Collects the items the condition accepts; the items stay in the ListView and the list
        ' references the same objects.
        Dim L As New List(Of ListViewItem)
        For ICount As Integer = 0 To 查找对象.Count - 1
            If 查找条件(查找对象(ICount)) Then L.Add(查找对象(ICount))
        Next
        Return L
    End Function

    ''' <summary>
    ''' 移除
    ''' </summary>
    ''' <param name="查找对象">被遍历的集合</param>
    ''' <param name="查找条件">用于查找的条件</param>
    <Extension>
    Function 移除(ByVal 查找对象 As ListView.ListViewItemCollection, ByVal 查找条件 As Func(Of ListViewItem, Boolean)) As List(Of ListViewItem)
        ' Collects the items the condition rejects, in their original order, without touching the
        ' ListView.
        Dim L As New List(Of ListViewItem)
        For ICount As Integer = 0 To 查找对象.Count - 1
            If Not 查找条件(查找对象(ICount)) Then L.Add(查找对象(ICount))
        Next
        Return L
    End Function

    ''' <summary>
        ''' 遍历
        ''' </summary>
        ''' <param name="遍历对象">被遍历的集合</param>
        ''' <param name="处理过程">遍历过程中的处理程序，返回True则截停循环</param>
    <Extension>
    Sub 遍历(ByVal 遍历对象 As ListView.ColumnHeaderCollection, ByVal 处理过程 As Func(Of ColumnHeader, Integer, Boolean))
        ' Walks the column headers by index, passing each header's position; returning True stops
        ' after the current header.
        For ICount As Integer = 0 To 遍历对象.Count - 1
            If 处理过程(遍历对象(ICount), ICount) Then Exit For
        Next
    End Sub

    <Extension>
    Sub 遍历(ByVal 遍历对象 As ListView.ColumnHeaderCollection, ByVal 处理过程 As Func(Of ColumnHeader, Boolean))
        ' Same early-exit walk over headers without the index argument.
        For ICount As Integer = 0 To 遍历对象.Count - 1
            If 处理过程(遍历对象(ICount)) Then Exit For
        Next
    End Sub

    <Extension>
    Sub 遍历(ByVal 遍历对象 As ListView.ColumnHeaderCollection, ByVal 处理过程 As Action(Of ColumnHeader))
        ' Visits every column header in collection order with no early exit.
        For ICount As Integer = 0 To 遍历对象.Count - 1
            处理过程(遍历对象(ICount))
        Next
    End Sub


#End Region

#End Region

End Module
End Namespace
