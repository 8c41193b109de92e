' Provides extension helpers for joining collections into text, slicing split strings, Windows
' Forms controls, message boxes and the process exit, along with counted loops and row walks that
' hand each value to a caller's delegate. The loops take the direction from the two bounds and
' visit both ends. Some loops pass a delay to 延时 after each call. The Func(…, Boolean) forms stop
' as soon as the delegate returns True. The walks over a collection or a DataTable pass each
' element, and sometimes its index, to the same kind of delegate.
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms
Imports ZENRILIN.运行效率
Imports ZENRILIN.源控
Imports ZENRILIN.时间

Namespace ZENRILIN.神扩展
Partial Module 神扩展

#Region "收录至整理 2023.5.17"


    ''' <summary>
    ''' 将集合内的所有元素用分隔符组合成字符串
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="S"></param>
    ''' <param name="分割符"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function 合并成字符串(Of T)(S As ICollection(Of T), Optional 分割符 As String = "") As String
        ' Each element is read by position from 0 to Count - 1. Nothing becomes an empty string
        ' rather than being dropped, so {1, Nothing, 3} joined with "," gives "1,,3" and keeps the
        ' separator slot.
        Dim k As New List(Of String)
        For i As Integer = 0 To S.Count - 1
            k.Add(If(S(i) Is Nothing, "", S(i).ToString))
        Next
        Return Join(k.ToArray, 分割符)
    End Function
    ''' <summary>
    ''' 将集合内的所有元素用分隔符组合成字符串
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="S"></param>
    ''' <param name="元素的值"></param>
    ''' <param name="分割符"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function 合并成字符串(Of T)(S As ICollection(Of T), 元素的值 As Func(Of T, String), Optional 分割符 As String = "") As String
        ' Same as the plain overload, but the caller's function picks each element's text. A
        ' Nothing result from that function is stored as an empty string.
        Dim k As New List(Of String)
        For i As Integer = 0 To S.Count - 1
            Dim m = 元素的值.Invoke(S(i))
            k.Add(If(m Is Nothing, "", m))
        Next
        Return Join(k.ToArray, 分割符)
    End Function
    ''' <summary>
    ''' 将集合内的所有元素用分隔符组合成字符串
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="S"></param>
    ''' <param name="分割符"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function 合并成字符串(Of T)(S As IEnumerable(Of T), Optional 分割符 As String = "") As String
        ' Count and S(i) here work on an IEnumerable, so elements are read by position through the
        ' sequence rather than through a list. Nothing still becomes an empty string.
        Dim k As New List(Of String)
        For i As Integer = 0 To S.Count - 1
            k.Add(If(S(i) Is Nothing, "", S(i).ToString))
        Next
        Return Join(k.ToArray, 分割符)
    End Function
    ''' <summary>
    ''' 将集合内的所有元素用分隔符组合成字符串
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="S"></param>
    ''' <param name="元素的值"></param>
    ''' <param name="分割符"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function 合并成字符串(Of T)(S As IEnumerable(Of T), 元素的值 As Func(Of T, String), Optional 分割符 As String = "") As String
        ' Combines the position-based reads of the IEnumerable overload with the caller's text
        ' function. A Nothing result again becomes an empty string.
        Dim k As New List(Of String)
        For i As Integer = 0 To S.Count - 1
            Dim m = 元素的值.Invoke(S(i))
            k.Add(If(m Is Nothing, "", m))
        Next
        Return Join(k.ToArray, 分割符)
    End Function
    <Extension()>
    Public Function 分割提取(SS As String, 分割符 As String, 到第几个 As Integer,
                        Optional 从前向后提取 As Boolean = True, Optional 结尾保留分割符 As Boolean = True) As String
        ' StringSplitOptions.None keeps empty pieces. "a//b" split on "/" gives three pieces, and
        ' an empty piece counts toward 到第几个 like any other.
        Dim S = SS.Split(New String() {分割符}, StringSplitOptions.None)
        ' The count check runs after the split, so an invalid count still throws even when SS
        ' splits cleanly.
        If 到第几个 <= 0 Then
            Throw New Exception("只接受大于0的单位，分割提取失败！！")
        End If
        Dim k As New List(Of String)
        Dim 起始位置 = 到第几个 - 1
        If 从前向后提取 = True Then
            ' Takes the first 到第几个 pieces. Requests past the end are skipped instead of failing:
            ' 到第几个 = 10 on "a/b/c" yields all three pieces.
            For i As Integer = 0 To 起始位置
                If i <= S.Length - 1 Then
                    k.Add(S(i))
                End If
            Next
            Dim Back = Join(k.ToArray, 分割符)
            If 结尾保留分割符 = True Then
                ' Despite the parameter name, the separator is added at both ends. "a/b/c/d" with
                ' "/" and 2 gives "a/b", or "/a/b/" when 结尾保留分割符 is True.
                Back = "" & 分割符 & Back & 分割符 & ""
            End If
            Return Back
        Else
            ' Takes the last 到第几个 pieces in their original order. For 到第几个 = 3 on 5 pieces the
            ' pieces are 2, 3, 4.
            For i As Integer = S.Length - 到第几个 To S.Length - 1
                ' Negative indices occur when 到第几个 exceeds the piece count and are skipped, so the
                ' whole string comes back.
                If i >= 0 Then
                    k.Add(S(i))
                End If
            Next
            Dim Back = Join(k.ToArray, 分割符)
            If 结尾保留分割符 = True Then
                Back = "" & 分割符 & Back & 分割符 & ""
            End If
            Return Back
        End If
    End Function


    <Extension()>
    Public Sub 显示(C As Control)
        C.Show()
    End Sub
    <Extension()>
    Public Sub 隐藏(C As Control)
        C.Hide()
    End Sub

    ''' <summary>
    ''' 置于最上层
    ''' </summary>
    <Extension()>
    Public Sub 置前(C As Control)
        C.BringToFront()
    End Sub
    ''' <summary>
    ''' 置于最底层
    ''' </summary>
    <Extension()>
    Public Sub 置后(C As Control)
        C.SendToBack()
    End Sub
    ''' <summary>
    ''' 将焦点设置给本实例
    ''' </summary>
    <Extension>
    Public Sub 设置焦点(C As Control)
        ' Control.Focus returns whether focus was taken, but that result is discarded here.
        C.Focus()
    End Sub



    ''' <summary>
    ''' 快速退出程序 
    ''' </summary>
    ''' <param name="程序退出标识">正常情况下不需要填！</param>
    Public Sub 退出并结束程序(Optional 程序退出标识 As Integer = 0)
        ' The argument becomes the process exit code, and no code after this call runs.
        Environment.Exit(程序退出标识)
    End Sub

    <Extension>
    Public Function 显示消息框(显示文本 As String, Optional 按钮 As 消息框按钮 = 消息框按钮.确定, Optional 图标 As 消息框图标 = 消息框图标.无, Optional 标题 As String = Nothing) As 模态返回值
        Dim 结果 As 模态返回值
        ' Both casts convert by numeric value, so 消息框图标 and 消息框按钮 members must carry the same
        ' numbers as the MessageBoxIcon and MessageBoxButtons members they stand for.
        Dim 小图标 = CType(图标, MessageBoxIcon)
        Dim 小结果 As DialogResult
        Dim 小按钮 = CType(按钮, MessageBoxButtons)
        Dim 标题2 = 标题
        If 标题2 Is Nothing Then
            ' When no title is given, the application title is tried. If reading it throws, the
            ' box is shown with a Nothing title.
            Try
                标题2 = My.Application.Info.Title
            Catch ex As Exception
            End Try
        End If
        小结果 = MessageBox.Show(显示文本, 标题2, 小按钮, 小图标)
        ' Translates the WinForms result back into 模态返回值. Any result not listed maps to 无, the
        ' same as DialogResult.None.
        Select Case 小结果
            Case DialogResult.None : 结果 = 模态返回值.无
            Case DialogResult.OK : 结果 = 模态返回值.确定
            Case DialogResult.Cancel : 结果 = 模态返回值.取消
            Case DialogResult.Abort : 结果 = 模态返回值.中止
            Case DialogResult.Retry : 结果 = 模态返回值.重试
            Case DialogResult.Ignore : 结果 = 模态返回值.忽略
            Case DialogResult.Yes : 结果 = 模态返回值.是
            Case DialogResult.No : 结果 = 模态返回值.否
            Case Else : 结果 = 模态返回值.无
        End Select
        Return 结果
    End Function

    ''' <summary>
    ''' 将循环提供的序列作为参数提交给指定的行为函数
    ''' </summary>
    ''' <param name="循环起始点">循环起点</param>
    ''' <param name="循环结束点">循环终点</param>
    ''' <param name="每次循环调用"></param>
    <Extension()>
    Public Sub 循环(循环起始点 As Integer, 循环结束点 As Integer,
                      每次循环调用 As Action(Of Integer))
        ' The step sign follows the bounds, so both ends are always visited. 5 to 2 calls with 5,
        ' 4, 3, 2, and equal bounds call once.
        Dim 步进 As Integer = 1
        If 循环起始点 > 循环结束点 Then 步进 *= -1

        For i As Integer = 循环起始点 To 循环结束点 Step 步进
            每次循环调用.Invoke(i)
        Next i
    End Sub

    <Extension()>
    Public Function 循环生成列表(Of 生成目标类型)(循环起始点 As Integer, 循环结束点 As Integer,
                      每次循环调用 As Func(Of Integer, 生成目标类型)) As List(Of 生成目标类型)
        Dim S As New List(Of 生成目标类型)

        ' Unlike 循环, no step sign is chosen. With the default Step 1, a start above the end adds
        ' nothing and returns an empty list; otherwise results are in counter order.
        For i As Integer = 循环起始点 To 循环结束点
            S.Add(每次循环调用.Invoke(i))
        Next i

        Return S
    End Function
    ''' <summary>
    ''' 将循环提供的序列作为参数提交给指定的行为函数,若行为函数返回True，提前退出循环
    ''' </summary>
    ''' <param name="循环起始点">循环起点</param>
    ''' <param name="循环结束点">循环终点</param>
    ''' <param name="每次循环调用">每次循环调用的行为，参数为序列，返回值表示是否提前退出循环</param>
    <Extension()>
    Public Sub 循环(循环起始点 As Integer, 循环结束点 As Integer, 每次循环调用 As Func(Of Integer, Boolean))
        Dim 步进 As Integer = 1
        If 循环起始点 > 循环结束点 Then 步进 *= -1

        For i As Integer = 循环起始点 To 循环结束点 Step 步进
            ' The delegate returning True ends the whole loop at once, so later values are not
            ' visited.
            If 每次循环调用.Invoke(i) = True Then
                Exit Sub
            End If
        Next i
    End Sub
    <Extension()>
    Public Sub 循环(循环起始点 As Single, 循环结束点 As Single, 每次循环调用 As Action(Of Single))
        Dim 步进 As Single = 1
        If 循环起始点 > 循环结束点 Then 步进 *= -1

        ' The counter is a Single stepped by ±1 from the start value. 0.5 to 3 calls with 0.5, 1.5
        ' and 2.5, since 3.5 would pass the end.
        For i As Single = 循环起始点 To 循环结束点 Step 步进
            每次循环调用.Invoke(i)
        Next i
    End Sub
    <Extension()>
    Public Sub 循环(循环起始点 As Integer, 循环结束点 As Integer,
                 循环间隔延时 As Integer,
                 每次循环调用 As Action(Of Integer))
        Dim 步进 As Integer = 1
        If 循环起始点 > 循环结束点 Then 步进 *= -1

        For i As Integer = 循环起始点 To 循环结束点 Step 步进
            每次循环调用.Invoke(i)
            ' The delay follows every call, including the last. A delay of 0 skips the call to 延时
            ' entirely.
            If 循环间隔延时 = 0 Then Continue For
            延时(循环间隔延时, False)
        Next i
    End Sub
    <Extension()>
    Public Sub 循环(循环起始点 As Single, 循环结束点 As Single, 循环间隔延时 As Single,
                  每次循环调用 As Action(Of Single))
        Dim 步进 As Single = 1
        If 循环起始点 > 循环结束点 Then 步进 *= -1

        For i As Single = 循环起始点 To 循环结束点 Step 步进
            每次循环调用.Invoke(i)
            ' CInt rounds the Single delay to the nearest whole number, with halves going to the
            ' even neighbour, so 2.5 passes 2 and 3.5 passes 4.
            If 循环间隔延时 = 0 Then Continue For
            延时(CInt(循环间隔延时), False)
        Next i
    End Sub

    <Extension()>
    Public Sub 循环(循环起始点 As Integer, 循环结束点 As Integer, 步进 As Integer, 循环间隔延时 As Integer,
                  每次循环调用 As Action(Of Integer))
        Dim 小步进 As Integer = 步进
        ' 步进 is taken as a magnitude only when counting down. 10 to 0 with 3 becomes Step -3 and
        ' calls with 10, 7, 4, 1. Counting up, it is used as given, so 0 to 10 with 3 calls with
        ' 0, 3, 6, 9.
        If 循环起始点 > 循环结束点 Then 小步进 = -步进

        For i As Integer = 循环起始点 To 循环结束点 Step 小步进
            每次循环调用.Invoke(i)
            If 循环间隔延时 = 0 Then Continue For
            延时(循环间隔延时, False)
        Next i
    End Sub
    <Extension()>
    Public Sub 循环(循环起始点 As Single, 循环结束点 As Single, 步进 As Single, 循环间隔延时 As Single,
                   每次循环调用 As Action(Of Single))
        Dim 小步进 As Single = 步进
        ' Same sign rule as the Integer overload, applied to a Single counter and step. The delay
        ' is rounded by CInt before being passed to 延时.
        If 循环起始点 > 循环结束点 Then 小步进 = -步进

        For i As Single = 循环起始点 To 循环结束点 Step 小步进
            每次循环调用.Invoke(i)
            If 循环间隔延时 = 0 Then Continue For
            延时(CInt(循环间隔延时), False)
        Next i
    End Sub

    ''' <summary>
    ''' 将循环提供的序列作为参数提交给指定的行为函数,若行为函数返回True，提前退出循环
    ''' </summary>
    ''' <param name="循环起始点">循环起点</param>
    ''' <param name="循环结束点">循环终点</param>
    ''' <param name="循环间隔延时">循环每次调用后等待的毫秒数</param>
    ''' <param name="每次循环调用">每次循环调用的行为，参数为序列，返回值表示是否提前退出循环</param>
    <Extension()>
    Public Sub 循环(循环起始点 As Integer, 循环结束点 As Integer,
                    循环间隔延时 As Integer,
                    每次循环调用 As Func(Of Integer, Boolean))
        Dim 步进 As Integer = 1
        If 循环起始点 > 循环结束点 Then 步进 *= -1

        For i As Integer = 循环起始点 To 循环结束点 Step 步进
            ' Early exit is checked before the delay, so returning True stops the loop without a
            ' final wait.
            If 每次循环调用.Invoke(i) = True Then
                Exit Sub
            End If
            If 循环间隔延时 = 0 Then Continue For
            延时(循环间隔延时, False)
        Next i
    End Sub
    <Extension()>
    Public Sub 循环(循环起始点 As Single, 循环结束点 As Single,
                    循环间隔延时 As Single,
                    每次循环调用 As Func(Of Single, Boolean))
        Dim 步进 As Single = 1
        If 循环起始点 > 循环结束点 Then 步进 *= -1

        For i As Single = 循环起始点 To 循环结束点 Step 步进
            ' Same as the Integer form, with a Single counter and the delay rounded by CInt before
            ' 延时.
            If 每次循环调用.Invoke(i) = True Then
                Exit Sub
            End If
            If 循环间隔延时 = 0 Then Continue For
            延时(CInt(循环间隔延时), False)
        Next i
    End Sub

    <Extension()>
    Public Sub 循环(循环起始点 As Integer, 循环结束点 As Integer, 步进 As Integer, 循环间隔延时 As Integer,
                    每次循环调用 As Func(Of Integer, Boolean))
        Dim 小步进 As Integer = 步进
        If 循环起始点 > 循环结束点 Then 小步进 = -步进

        ' Combines the caller-sized step, whose sign is flipped when counting down, with the
        ' True-to-stop check and the per-step delay.
        For i As Integer = 循环起始点 To 循环结束点 Step 小步进
            If 每次循环调用.Invoke(i) = True Then
                Exit Sub
            End If
            If 循环间隔延时 = 0 Then Continue For
            延时(循环间隔延时, False)
        Next i
    End Sub
    <Extension()>
    Public Sub 循环(循环起始点 As Single, 循环结束点 As Single, 步进 As Single, 循环间隔延时 As Single,
                    每次循环调用 As Func(Of Single, Boolean))
        Dim 小步进 As Single = 步进
        If 循环起始点 > 循环结束点 Then 小步进 = -步进

        ' Single version of the stepped, stoppable, delayed loop. The delay is rounded by CInt.
        For i As Single = 循环起始点 To 循环结束点 Step 小步进
            If 每次循环调用.Invoke(i) = True Then
                Exit Sub
            End If
            If 循环间隔延时 = 0 Then Continue For
            延时(CInt(循环间隔延时), False)
        Next i
    End Sub
    ''' <summary>
    ''' 较快速遍历(高速无序,支持提前退出循环)
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="遍历对象"></param>
    ''' <param name="处理过程">返回True提前退出遍历，返回False继续遍历</param>
    <Extension()>
    Public Sub 遍历_高速无序(Of T)(遍历对象 As ICollection(Of T), 处理过程 As Func(Of T, Integer, Boolean))
        ' Visits positions 0 to Count - 1 in order and passes each element with its index. The
        ' upper bound is fixed when the loop starts.
        For i As Integer = 0 To 遍历对象.Count - 1
            If 处理过程.Invoke(遍历对象(i), i) = True Then
                Exit Sub
            End If
        Next
    End Sub


#End Region



#Region "DataSet"


#Region "DataSet_DataTable"
#Region "DataSet_DataTable_DataRow"
    '---------------------------------DataSet集
#Region "Dataset行"


    <Extension()>
    Public Sub 遍历(遍历对象 As System.Data.DataRowCollection, 处理过程 As Func(Of DataRow, Integer, Boolean))
        ' Passes each row with its index. Returning True stops the walk at that row.
        For i As Integer = 0 To 遍历对象.Count - 1
            If 处理过程.Invoke(遍历对象(i), i) = True Then
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' 遍历所有行
    ''' </summary>
    ''' <param name="遍历对象"></param>
    ''' <param name="处理过程">返回True提前退出遍历，返回False继续遍历</param>
    <Extension()>
    Public Sub 遍历所有行(遍历对象 As DataTable, 处理过程 As Func(Of DataRow, Integer, Boolean))

        For i As Integer = 0 To 遍历对象.Rows.Count - 1
            ' Each row is fetched by position through AsEnumerable on every pass. Rows.Count is
            ' read once before the loop, so rows added inside the callback are not visited.
            If 处理过程.Invoke(遍历对象.AsEnumerable()(i), i) = True Then
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' 遍历所有行
    ''' </summary>
    ''' <param name="遍历对象"></param>
    ''' <param name="处理过程">返回True提前退出遍历，返回False继续遍历</param>
    <Extension()>
    Public Sub 遍历所有行(遍历对象 As DataTable, 处理过程 As Func(Of DataRow, Boolean))
        ' Same position-based walk as above, without the index argument. True still ends the walk.
        For i As Integer = 0 To 遍历对象.Rows.Count - 1
            If 处理过程.Invoke(遍历对象.AsEnumerable()(i)) = True Then
                Exit Sub
            End If
        Next
    End Sub
    ''' <summary>
    ''' 遍历所有行
    ''' </summary>
    ''' <param name="遍历对象"></param>
    ''' <param name="处理过程"></param>
    <Extension()>
    Public Sub 遍历所有行(遍历对象 As DataTable, 处理过程 As Action(Of DataRow))

        ' Visits every row in index order, with no way to stop early.
        For i As Integer = 0 To 遍历对象.Rows.Count - 1
            处理过程.Invoke(遍历对象.AsEnumerable()(i))
        Next
    End Sub
    ''' <summary>
    ''' 遍历所有行
    ''' </summary>
    ''' <param name="遍历对象"></param>
    ''' <param name="处理过程"></param>
    <Extension()>
    Public Sub 遍历所有行(遍历对象 As DataTable, 处理过程 As Action(Of DataRow, Integer))
        ' Like the previous overload, but the row's index is also passed on each call.
        For i As Integer = 0 To 遍历对象.Rows.Count - 1
            处理过程.Invoke(遍历对象.AsEnumerable()(i), i)
        Next
    End Sub

    ''' <summary>
    ''' 较快速遍历所有行，高速无序，支持提前退出循环(返回True，则退出)
    ''' </summary>
    ''' <param name="遍历对象"></param>
    ''' <param name="处理过程">返回True提前退出遍历，返回False继续遍历</param>
    <Extension()>
    Public Sub 遍历所有行_高速无序(遍历对象 As DataTable, 处理过程 As Func(Of DataRow, Boolean))
        ' Walks Rows through its own enumerator rather than by position, so no index is available.
        ' Returning True stops at the current row.
        For Each r1 As DataRow In 遍历对象.Rows
            If 处理过程.Invoke(r1) = True Then
                Exit Sub
            End If
        Next
    End Sub

#End Region

#End Region

#End Region

#End Region

End Module
End Namespace
