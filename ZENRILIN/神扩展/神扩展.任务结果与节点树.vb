' Extension helpers that turn a DataTable into JSON, test whether a task's result equals a fixed
' word, switch Enabled on controls and menu items, run an action over a collection, and build a
' tree of 字典项节点 from backslash-separated path strings. The tree is built by BuildItemTree, which
' calls AddPathsToTree. AddPathsToTree uses FindChildByValue and FindFirstChildByValue to reuse
' any node whose 值 matches a segment, so paths with a shared prefix merge into one branch. Every
' task test blocks on Tsk.Result until the task finishes.
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms

Namespace ZENRILIN.神扩展
Partial Public Module 神扩展

    Public Function 生成Json字符串(Dt As DataTable) As String
        ' A null table gives Nothing, while a table with no rows serializes an empty list.
        If IsNothing(Dt) Then Return Nothing
        Dim RowCount, ColumnCount As Integer
        Dim Rs = New List(Of Dictionary(Of String, Object))
        ' The counts are stored as last indexes, so both loops run from 0 to Count - 1 and skip
        ' entirely when a count is 0.
        RowCount = Dt.Rows.Count - 1
        ColumnCount = Dt.Columns.Count - 1
        Dim Str As String = Nothing
        For i = 0 To RowCount
            Dim Row = Dt.Rows(i)
            Dim Dir = New Dictionary(Of String, Object)
            For j = 0 To ColumnCount
                ' Each row becomes a dictionary keyed by column name in column order, and cell
                ' values are stored as they are.
                Dir.Add(Dt.Columns(j).ColumnName, Row(j))
            Next
            Rs.Add(Dir)
        Next
        Str = Rs.Json序列化(True, True)
        Return Str
    End Function

    ''' <summary>
    ''' 判断任务的结果是True
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="Tsk"></param>
    ''' <returns></returns>
    <Extension>
    Public Function 是True(Of T)(Tsk As Task(Of T)) As Boolean
        ' When the result is an HttpResponseMessage, its body is read synchronously and compared
        ' instead of the object's ToString. Any other result is compared through ToString, so
        ' Nothing as a result throws.
        If TypeOf CObj(Tsk.Result) Is Net.Http.HttpResponseMessage Then Return DirectCast(CObj(Tsk.Result), Net.Http.HttpResponseMessage).Content.ReadAsStringAsync.Result.ToString = "True"
        Return Tsk.Result.ToString = "True"
    End Function

    ''' <summary>
    ''' 判断任务的结果是False
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="Tsk"></param>
    ''' <returns></returns>
    <Extension>
    Public Function 是False(Of T)(Tsk As Task(Of T)) As Boolean
        If TypeOf CObj(Tsk.Result) Is Net.Http.HttpResponseMessage Then Return DirectCast(CObj(Tsk.Result), Net.Http.HttpResponseMessage).Content.ReadAsStringAsync.Result.ToString = "False"
        Return Tsk.Result.ToString = "False"
    End Function

    ''' <summary>
    ''' 判断任务的结果是OK
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="Tsk"></param>
    ''' <returns></returns>
    <Extension>
    Public Function 是OK(Of T)(Tsk As Task(Of T)) As Boolean
        If TypeOf CObj(Tsk.Result) Is Net.Http.HttpResponseMessage Then Return DirectCast(CObj(Tsk.Result), Net.Http.HttpResponseMessage).Content.ReadAsStringAsync.Result.ToString = "OK"
        Return Tsk.Result.ToString = "OK"
    End Function

    ''' <summary>
    ''' 判断任务的结果是Error
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="Tsk"></param>
    ''' <returns></returns>
    <Extension>
    Public Function 是Error(Of T)(Tsk As Task(Of T)) As Boolean
        If TypeOf CObj(Tsk.Result) Is Net.Http.HttpResponseMessage Then Return DirectCast(CObj(Tsk.Result), Net.Http.HttpResponseMessage).Content.ReadAsStringAsync.Result.ToString.Equals("Error")
        Return Tsk.Result.ToString.Equals("Error")
    End Function

    ''' <summary>
    ''' 判断任务的结果是True
    ''' </summary>
    ''' <param name="Tsk"></param>
    ''' <returns></returns>
    <Extension>
    Public Function 是True(Of T)(Tsk As Task(Of Net.Http.HttpResponseMessage)) As Boolean
        ' These overloads take a Task(Of HttpResponseMessage) and always compare the response body
        ' text, waiting first on the task and then on the body read.
        Return Tsk.Result.Content.ReadAsStringAsync.Result.ToString = "True"
    End Function

    ''' <summary>
    ''' 判断任务的结果是False
    ''' </summary>
    ''' <param name="Tsk"></param>
    ''' <returns></returns>
    <Extension>
    Public Function 是False(Of T)(Tsk As Task(Of Net.Http.HttpResponseMessage)) As Boolean
        Return Tsk.Result.Content.ReadAsStringAsync.Result.ToString = "False"
    End Function

    ''' <summary>
    ''' 判断任务的结果是OK
    ''' </summary>
    ''' <param name="Tsk"></param>
    ''' <returns></returns>
    <Extension>
    Public Function 是OK(Of T)(Tsk As Task(Of Net.Http.HttpResponseMessage)) As Boolean
        Return Tsk.Result.Content.ReadAsStringAsync.Result.ToString = "OK"
    End Function

    ''' <summary>
    ''' 判断任务的结果是Error
    ''' </summary>
    ''' <param name="Tsk"></param>
    ''' <returns></returns>
    <Extension>
    Public Function 是Error(Of T)(Tsk As Task(Of Net.Http.HttpResponseMessage)) As Boolean
        Return Tsk.Result.Content.ReadAsStringAsync.Result.ToString.Equals("Error")
    End Function

    ''' <summary>
    ''' 启用控件
    ''' </summary>
    ''' <param name="Ct">控件对象</param>
    <Extension>
    Public Sub 启用(Ct As Control)
        Ct.Enabled = True
    End Sub
    ''' <summary>
    ''' 禁用控件
    ''' </summary>
    ''' <param name="Ct">控件对象</param>
    <Extension>
    Public Sub 禁用(Ct As Control)
        Ct.Enabled = False
    End Sub
    ''' <summary>
    ''' 启用菜单项
    ''' </summary>
    ''' <param name="Ct">菜单项对象</param>
    <Extension>
    Public Sub 启用(Ct As ToolStripItem)
        Ct.Enabled = True
    End Sub
    ''' <summary>
    ''' 禁用菜单项
    ''' </summary>
    ''' <param name="Ct">菜单项对象</param>
    <Extension>
    Public Sub 禁用(Ct As ToolStripItem)
        Ct.Enabled = False
    End Sub
    ''' <summary>
    ''' 对每个元素做操作
    ''' </summary>
    ''' <typeparam name="T">元素类型</typeparam>
    ''' <param name="Items">可收集元素</param>
    ''' <param name="Act">对这个元素做什么，示例：用函数 AddressOf Abc 或 Lambda 表达式 Function(E) MsgBox(e)</param>
    <Extension>
    Public Sub 执行(Of T)(Items As ICollection(Of T), Act As Action(Of T))
        ' Invokes Act once per element in index order from 0, and does nothing on an empty
        ' collection.
        For i = 0 To Items.Count - 1
            Act.Invoke(Items(i))
        Next
    End Sub
    ''' <summary>
    ''' 将对象 obj 转为字典项节点列表
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <param name="Layer">显示指定层数的子节点,-1代表全部</param>
    ''' <returns></returns>
    <Extension>
    Friend Function BuildItemTree(ByVal obj As Object, Optional Layer As Integer = -1) As List(Of 字典项节点)
        ' A null source gives Nothing rather than an empty list.
        If obj Is Nothing Then Return Nothing
        ' The new node is only a hidden root: the caller gets its 子节点, which are the top-level
        ' segments.
        Dim 转换后的列表 As New 字典项节点
        AddPathsToTree(转换后的列表, obj.ToNodeList("", False), Layer)
        Return 转换后的列表.子节点
    End Function

    ''' <summary>
    ''' 将字符串数组 Rs 赋值到字典项节点列表 自定义列表 中。
    ''' </summary>
    ''' <param name="自定义列表"></param>
    ''' <param name="Rs"></param>
    ''' <param name="Layer">默认全部层，指定只赋值到指定层</param>
    Private Sub AddPathsToTree(ByVal 自定义列表 As Object, ByVal Rs As Object, Optional ByVal Layer As Integer = -1)
        Try
            ' Rs must be a String(); if the cast fails, the Catch ends the sub and no nodes are
            ' added.
            Dim Items = CType(Rs, String())

            Dim r1, r2 As 字典项节点, j As Integer
            For x = 0 To Items.Length - 1
                ' Each path is split on backslashes, for example "A\B\C" gives the segments A, B
                ' and C.
                Dim Ey = Items(x).Split("\"c)
                r1 = FindChildByValue(CType(自定义列表, 字典项节点), Ey(0))
                ' If a top-level node with this value already exists, it is reused. For the paths
                ' "A\B\C" and "A\D", A is created once, and D becomes a sibling of B.
                If r1 IsNot Nothing Then GoTo Line2
                r1 = New 字典项节点(Ey(0), Ey(0))
                CType(自定义列表, 字典项节点).子节点.Add(r1)
Line2:
                ' With Layer -1 every remaining segment is added. With Layer 2 the loop runs only
                ' for j = 1, so two levels are kept. With Layer 1 or 0 it does not run, and only
                ' top-level nodes are made. If Layer is larger than a path's segment count, Ey(j)
                ' goes out of range, and the Catch stops processing of all later paths.
                For j = 1 To If(Layer = -1, Ey.Length - 1, Layer - 1)
                    If r1 Is Nothing Then
                        r2 = New 字典项节点(Ey(j), 合并成字符串(Of String)(提取(Of String)(Ey, CUInt(j + 1)), ""))
                        CType(自定义列表, 字典项节点).子节点.Add(r2)
                        GoTo Line3
                    End If
                    r2 = FindFirstChildByValue(r1, Ey(j))
                    ' A child with the same value is reused, so repeated paths add no duplicate
                    ' nodes.
                    If r2 IsNot Nothing Then GoTo Line3
                    r2 = New 字典项节点(Ey(j), 合并成字符串(Of String)(提取(Of String)(Ey, CUInt(j + 1)), ""))
                    r1.子节点.Add(r2)
Line3:
                    ' The next segment is searched under the node just found or created, which
                    ' moves one level deeper.
                    r1 = r2
                Next
            Next
        Catch ex As Exception
            ' Any exception ends the whole sub, and nodes added before the failure remain in the
            ' tree.
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Scans only the direct children in order and returns the first one whose 值 equals the given
    ''' string. It returns Nothing if no child matches or if a cast fails.
    ''' </summary>
    Private Function FindChildByValue(ByVal 自定义列表 As Object, ByVal 用户数据 As Object) As 字典项节点
        Try
            Dim r As 字典项节点
            For Each r In CType(自定义列表, 字典项节点).子节点
                If r.值 = DirectCast(用户数据, String) Then Return r
            Next
        Catch ex As Exception
            Return Nothing
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Uses the same first-match linear scan over direct children as FindChildByValue, and is used
    ''' for segments below the top level.
    ''' </summary>
    Private Function FindFirstChildByValue(ByVal 自定义列表 As Object, ByVal 用户字符串 As Object) As 字典项节点
        Try
            Dim r As 字典项节点
            For Each r In CType(自定义列表, 字典项节点).子节点
                If r.值 = DirectCast(用户字符串, String) Then Return r
            Next
        Catch ex As Exception
            Return Nothing
        End Try
        Return Nothing
    End Function
End Module
End Namespace
