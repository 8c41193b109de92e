' Removes duplicate rows from a DataTable, keeping the first row of each group that agrees on the
' chosen columns. 移除重复项 walks the rows in order and asks IsUniqueInDataRows whether a row matches
' one already kept, then deletes the matches after the scan. IsUniqueInListView runs the same
' column-by-column text test on ListView items.
Imports System.Runtime.CompilerServices

Namespace ZENRILIN.神扩展
Partial Public Module 神扩展

    ''' <summary>
    ''' True means some item in Items matches NewItem's subitem text on every selected column; an
    ''' empty Items gives False.
    ''' </summary>
    <Extension()>
    Private Function IsUniqueInListView(lvi As ListView, Items As List(Of ListViewItem), NewItem As ListViewItem, 判断依据列号 As Integer()) As Boolean
        Try
            For Each Item In Items
                Dim 有不同项 As Boolean
                有不同项 = False
                '循环列总数
                For i = 0 To (lvi.Columns.Count - 1)
                    '判断 依据列号 列表中有没有当前循环列的值,有的时候才执行比较
                    If 判断依据列号.Contains(i) Then
                        If Item.SubItems(i).Text <> NewItem.SubItems(i).Text Then
                            '只要有一项不相同 就不是同一条记录
                            有不同项 = True
                            Exit For
                        End If
                    End If
                Next

                '依据列全部相同 说明记录已存在
                If 有不同项 = False Then
                    Return True
                End If

            Next

            Return False

        Catch ex As Exception
        End Try
        Return True
    End Function

    ''' <summary>
    ''' 移除重复项
    ''' </summary>
    ''' <param name="DT"></param>
    <Extension()>
    Public Sub 移除重复项(DT As DataTable, Optional 判断依据列号 As Integer() = Nothing)

        Dim dlt As List(Of DataRow)
        Dim 保留 As List(Of DataRow)
        Dim 列号 As Integer()

        dlt = New List(Of DataRow)
        保留 = New List(Of DataRow)
        列号 = 判断依据列号

        ' A missing or empty column list means every column is compared, with indices built
        ' through 批量添加 from the column count.
        If 不存在(列号) OrElse 列号.Length = 0 Then
            Dim 全部列号 As New List(Of Integer)
            批量添加(Of Integer)(全部列号, DT.Columns.Count, Function(x As Integer) x)
            列号 = 全部列号.ToArray
        End If

        ' Rows A, B, A give 保留 = A, B and dlt = the second A, so the first occurrence survives.
        For i As Integer = 0 To DT.Rows.Count - 1 '确定要删除哪些
            If IsUniqueInDataRows(DT, 保留, DT.Rows(i), 列号) Then
                dlt.Add(DT.Rows(i))
            Else
                保留.Add(DT.Rows(i))
            End If
        Next

        ' Removal waits until the scan ends, so the indexed loop above never sees rows shift.
        For i = 0 To dlt.Count - 1
            DT.Rows.Remove(dlt(i))
        Next

    End Sub

    ''' <summary>
    ''' Returns True when a kept row equals NewRow on every selected column as text. Any exception
    ''' also gives True, so the caller drops that row.
    ''' </summary>
    <Extension()>
    Private Function IsUniqueInDataRows(表 As DataTable, Dt As List(Of DataRow), NewRow As DataRow, 判断依据列号 As Integer()) As Boolean
        Try
            For Each DtRow In Dt
                Dim 有不同项 As Boolean
                有不同项 = False
                '循环列总数
                For i = 0 To (表.Columns.Count - 1)
                    '判断 依据列号 列表中有没有当前循环列的值,有的时候才执行比较
                    If 判断依据列号.Contains(i) Then
                        If DtRow.ItemArray(i).ToString <> NewRow.ItemArray(i).ToString Then
                            '只要有一项不相同 就不是同一条记录
                            有不同项 = True
                            Exit For
                        End If
                    End If
                Next

                '依据列全部相同 说明记录已存在
                If 有不同项 = False Then
                    Return True
                End If

            Next

            Return False

        Catch ex As Exception
        End Try
        Return True
    End Function


End Module
End Namespace
