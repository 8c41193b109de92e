' Extension helpers for comparing dates, null-aware equality, bulk insertion and membership tests
' on collections, byte compression wrappers, and removing duplicate rows from a DataGridView or
' ListView. The duplicate-removal routines build a default column index list with the index-based
' 批量添加 overload. They then keep each row whose chosen cells differ from every row already kept,
' and rebuild the control from that list.
Imports System.Data.SqlClient
Imports SpecialFolder = System.Environment.SpecialFolder
Imports ZENRILIN.zip7z

Namespace ZENRILIN.神扩展
Partial Public Module 神扩展
    ''' <summary>
    ''' Rebuilding x from its parts drops milliseconds and ticks, so 12:00:00.900 is not earlier
    ''' than 12:00:00. Out-of-range components throw when the DateTime is constructed.
    ''' </summary>
    <Runtime.CompilerServices.Extension> Public Function 早于(x As DateTime, 年 As Integer, 月 As Integer, 日 As Integer, 时 As Integer, 分 As Integer, 秒 As Integer) As Boolean
        Return New DateTime(x.Year, x.Month, x.Day, x.Hour, x.Minute, x.Second) < New DateTime(年, 月, 日, 时, 分, 秒)
    End Function

    ''' <summary>
    ''' 比较时间，如果晚于给定时间则返回TRUE
    ''' </summary>
    <Runtime.CompilerServices.Extension> Public Function 晚于(x As DateTime, 年 As Integer, 月 As Integer, 日 As Integer, 时 As Integer, 分 As Integer, 秒 As Integer) As Boolean
        Return New DateTime(x.Year, x.Month, x.Day, x.Hour, x.Minute, x.Second) > New DateTime(年, 月, 日, 时, 分, 秒)
    End Function

    ''' <summary>
    ''' The date-only overloads compare against midnight of the given day. A time of 00:00:00.5 on
    ''' that day is therefore neither earlier nor later than it.
    ''' </summary>
    <Runtime.CompilerServices.Extension> Public Function 早于(x As DateTime, 年 As Integer, 月 As Integer, 日 As Integer) As Boolean
        Return New DateTime(x.Year, x.Month, x.Day, x.Hour, x.Minute, x.Second) < New DateTime(年, 月, 日, 0, 0, 0)
    End Function

    <Runtime.CompilerServices.Extension> Public Function 晚于(x As DateTime, 年 As Integer, 月 As Integer, 日 As Integer) As Boolean
        Return New DateTime(x.Year, x.Month, x.Day, x.Hour, x.Minute, x.Second) > New DateTime(年, 月, 日, 0, 0, 0)
    End Function

    ''' <summary>
    ''' Compares only year, month and day, so time of day is ignored.
    ''' </summary>
    <Runtime.CompilerServices.Extension> Public Function 是同一天(Dt As Date, 比较日期 As Date) As Boolean
        If Dt.Year = 比较日期.Year Then
            If Dt.Month = 比较日期.Month Then
                Return Dt.Day = 比较日期.Day
            End If
        End If
        Return False
    End Function


    ''' <summary>
    ''' These helpers shift the current local time by whole days and keep the time of day; they do
    ''' not return midnight.
    ''' </summary>
    Public Function 昨天() As Date
        Return Date.Now.AddDays(-1)
    End Function

    Public Function 明天() As Date
        Return Date.Now.AddDays(1)
    End Function

    Public Function 后天() As Date
        Return Date.Now.AddDays(2)
    End Function


    Public Function 前天() As Date
        Return Date.Now.AddDays(-2)
    End Function

    Public Function 今天() As Date
        Return Now
    End Function

    ''' <summary>
    ''' Two Nothing values count as equal. Otherwise A.Equals(B) decides, so an overridden Equals is
    ''' honoured.
    ''' </summary>
    <Runtime.CompilerServices.Extension> Public Function 是同一个(Of T As Class)(A As T, B As T) As Boolean
        If A Is Nothing AndAlso B IsNot Nothing Then
            Return False
        ElseIf A IsNot Nothing AndAlso B Is Nothing Then
            Return False
        ElseIf A Is Nothing AndAlso B Is Nothing Then
            Return True
        Else
            Return A.Equals(B)
        End If
    End Function

    ''' <summary>
    ''' This is the exact negation of 是同一个 for every null combination.
    ''' </summary>
    <Runtime.CompilerServices.Extension> Public Function 不是(Of T As Class)(A As T, B As T) As Boolean
        If A Is Nothing AndAlso B IsNot Nothing Then
            Return True
        ElseIf A IsNot Nothing AndAlso B Is Nothing Then
            Return True
        ElseIf A Is Nothing AndAlso B Is Nothing Then
            Return False
        Else
            Return Not A.Equals(B)
        End If
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function 压缩(Bts As Byte()) As Byte()
        Return Bts.zip7z压缩
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function 解压缩(Bts As Byte()) As Byte()
        Return Bts.zip7z解压缩
    End Function

    Public Function 桌面路径() As String
        Return Replace("" & Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory), "", "")
    End Function

    <Runtime.CompilerServices.Extension> Public Sub 限定在控件区域(G As Graphics, 控件 As Control)
        G.Clip = New Region(New Rectangle(0, 0, 控件.Width, 控件.Height))
    End Sub


    ''' <summary>
    ''' Calls the factory 添加数量 times and skips any Nothing result, so the list can grow by fewer
    ''' items. A zero or negative count adds nothing.
    ''' </summary>
    <Runtime.CompilerServices.Extension> Public Function 批量添加(Of T)(Item As Generic.List(Of T), 添加数量 As Integer, 项 As Func(Of T)) As Generic.List(Of T)
        For i = 0 To 添加数量 - 1
            Dim o As Object = 项()
            If o IsNot Nothing Then Item.Add(CType(o, T))
        Next
        Return Item
    End Function

    ''' <summary>
    ''' Passes the loop index 0 to 循环次数-1 to the factory. 移除重复项 relies on this to build the list
    ''' 0,1,…,Columns.Count-1.
    ''' </summary>
    <Runtime.CompilerServices.Extension> Public Function 批量添加(Of T)(Item As Generic.List(Of T), 循环次数 As Integer, 项 As Func(Of Integer, T)) As Generic.List(Of T)
        For i = 0 To 循环次数 - 1
            Dim o As Object = 项(i)
            If o IsNot Nothing Then Item.Add(CType(o, T))
        Next
        Return Item
    End Function

    ''' <summary>
    ''' Adds the same instance 添加数量 times, unless it is Nothing.
    ''' </summary>
    <Runtime.CompilerServices.Extension> Public Function 批量添加(Of T)(Item As Generic.List(Of T), 添加数量 As Integer, 项 As T) As Generic.List(Of T)
        For i = 0 To 添加数量 - 1
            Dim o As Object = 项
            If o IsNot Nothing Then Item.Add(CType(o, T))
        Next
        Return Item
    End Function

    ''' <summary>
    ''' Unlike 添加, these two overloads add Nothing elements as well.
    ''' </summary>
    <Runtime.CompilerServices.Extension> Public Function 批量添加(Of T)(Lst As Generic.ICollection(Of T), Obj() As T) As Generic.ICollection(Of T)
        For i = 0 To Obj.Length - 1
            Lst.Add(Obj(i))
        Next
        Return Lst
    End Function

    <Runtime.CompilerServices.Extension> Public Function 批量添加(Of T)(Lst As Generic.ICollection(Of T), Obj As Generic.List(Of T)) As Generic.ICollection(Of T)
        For i = 0 To Obj.Count - 1
            Lst.Add(Obj(i))
        Next
        Return Lst
    End Function

    ''' <summary>
    ''' Nothing elements are skipped, so the collection may grow by less than Obj.Length.
    ''' </summary>
    <Runtime.CompilerServices.Extension> Public Function 添加(Of T)(Lst As Generic.ICollection(Of T), ParamArray Obj() As T) As Generic.ICollection(Of T)
        For i = 0 To Obj.Length - 1
            If Obj(i) IsNot Nothing Then Lst.Add(Obj(i))
        Next
        Return Lst
    End Function
    ''' <summary>
    ''' Clears first, so passing no arguments just empties the collection.
    ''' </summary>
    <Runtime.CompilerServices.Extension> Public Function 清空并添加(Of T)(Lst As Generic.ICollection(Of T), ParamArray Obj() As T) As Generic.ICollection(Of T)
        Lst.Clear()
        For i = 0 To Obj.Length - 1
            If Obj(i) IsNot Nothing Then Lst.Add(Obj(i))
        Next
        Return Lst
    End Function
    <Runtime.CompilerServices.Extension> Public Function 添加(Of T)(Lst As Generic.ICollection(Of T), Obj As Generic.List(Of T)) As Generic.ICollection(Of T)
        For i = 0 To Obj.Count - 1
            If Obj(i) IsNot Nothing Then Lst.Add(Obj(i))
        Next
        Return Lst
    End Function
    ''' <summary>
    ''' Returns a new array copied from the collection's current contents.
    ''' </summary>
    <Runtime.CompilerServices.Extension> Public Function 数组(Of T)(Item As Generic.ICollection(Of T)) As T()
        Return Item.ToArray
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function 包含(Of T)(Item As Generic.ICollection(Of T), 查询项 As T) As Boolean
        ' A Nothing or empty collection reports False instead of throwing.
        If Item Is Nothing OrElse Item.Count = 0 Then Return False
        Return Item.Contains(查询项)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function 不包含(Of T)(Item As Generic.ICollection(Of T), 查询项() As T) As Boolean
        If Item Is Nothing OrElse Item.Count = 0 Then Return True
        If 查询项 Is Nothing Then Return False
        For Each i As T In 查询项
            If Item.Contains(i) Then Return False
        Next
        Return True
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function 包含其一(Of T)(Item As Generic.ICollection(Of T), 查询项() As T) As Boolean
        If Item Is Nothing OrElse Item.Count = 0 Then Return False
        If 查询项 Is Nothing OrElse 查询项.Length = 0 Then Return False
        For Each i As T In 查询项
            If Item.Contains(i) Then Return True
        Next
        Return False
    End Function


    <Runtime.CompilerServices.Extension>
    Public Function 包含(Of T)(Item As Generic.ICollection(Of T), 查询项() As T) As Boolean
        If Item Is Nothing OrElse Item.Count = 0 Then Return False
        If 查询项 Is Nothing Then Return False
        If 查询项.Length > Item.Count Then Return False
        For Each i As T In 查询项
            If Not Item.Contains(i) Then Return False
        Next
        Return True
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function 不包含(Of T)(Item As Generic.ICollection(Of T), 查询项 As T) As Boolean
        If Item Is Nothing OrElse Item.Count = 0 Then Return True
        Return Not Item.Contains(查询项)
    End Function


    ''' <summary>
    ''' Keeps the first occurrence of each group of rows whose chosen columns match, and preserves
    ''' their order. Omitting 判断依据列号 compares all columns.
    ''' </summary>
    <Runtime.CompilerServices.Extension> Public Sub 移除重复项(DGV As DataGridView, Optional 判断依据列号() As Integer = Nothing)
        Dim 已检查重复项 As New Generic.List(Of DataGridViewRow)
        Dim 列号 = 判断依据列号
        If 不存在(列号) OrElse 列号.Length = 0 Then
            Dim L As New Generic.List(Of Integer)
            L.批量添加(DGV.Columns.Count, Function(x) x)
            列号 = L.ToArray
        End If
        ' When AllowUserToAddRows is set, the last row is the new-row placeholder and is excluded.
        ' With 5 data rows, Count is 6, the bound is 4, and indices 0..4 are checked.
        Dim 循环次数 = DGV.Rows.Count - If(DGV.AllowUserToAddRows, 2, 1)
        For i = 0 To 循环次数
            If Not HasUnmatchedRow(已检查重复项, DGV.Rows(i), 列号) Then 已检查重复项.Add(DGV.Rows(i))
        Next
        ' Kept rows are removed from the grid first and then re-added, so AddRange receives rows
        ' that no longer belong to it.
        DGV.Rows.Clear()
        DGV.Rows.AddRange(已检查重复项.ToArray)
    End Sub

    ''' <summary>
    ''' Returns True when some kept row equals 行 on every chosen column, after trimming and
    ''' lower-casing the cell text. 移除重复项 then drops 行.
    ''' </summary>
    Private Function HasUnmatchedRow(已检查重复项 As Generic.List(Of DataGridViewRow), 行 As DataGridViewRow, 判断依据列号 As Integer()) As Boolean
        Try
            For Each 已有行 In 已检查重复项
                Dim 不同 As Boolean = False
                For o = 0 To 已有行.Cells.Count - 1
                    ' Columns not listed in 判断依据列号 are skipped. Nothing values convert to empty
                    ' text, so Nothing and "" compare equal.
                    If 判断依据列号.Contains(o) AndAlso Convert.ToString(已有行.Cells(o).Value).Trim.ToLower <> Convert.ToString(行.Cells(o).Value).Trim.ToLower Then
                        不同 = True
                        Exit For
                    End If
                Next
                If Not 不同 Then Return True
            Next
            Return False
        Catch ex As Exception
            ' Any exception, for example 行 having fewer cells, makes the row count as a duplicate,
            ' so it is not kept.
            Return True
        End Try
    End Function

    ''' <summary>
    ''' Follows the same scheme as the grid version over all items, with no placeholder row to
    ''' exclude.
    ''' </summary>
    <Runtime.CompilerServices.Extension> Public Sub 移除重复项(LV As ListView, Optional 判断依据列号() As Integer = Nothing)
        Dim 已检查重复项 As New Generic.List(Of ListViewItem)
        Dim 列号 = 判断依据列号
        If 不存在(列号) OrElse 列号.Length = 0 Then
            Dim L As New Generic.List(Of Integer)
            L.批量添加(LV.Columns.Count, Function(x) x)
            列号 = L.ToArray
        End If
        Dim 循环次数 = LV.Items.Count - 1
        For i = 0 To 循环次数
            If Not HasUnmatchedItem(LV, 已检查重复项, LV.Items(i), 列号) Then 已检查重复项.Add(LV.Items(i))
        Next
        ' Items are cleared before being re-added, so the kept instances can be inserted again.
        LV.Items.Clear()
        LV.Items.AddRange(已检查重复项.ToArray)
    End Sub
End Module
End Namespace
