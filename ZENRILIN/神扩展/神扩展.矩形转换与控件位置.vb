Imports System.CodeDom
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Web
Imports System.Windows.Forms
Imports ZENRILIN.神扩展

Namespace ZENRILIN.神扩展
Partial Public Module 神扩展

#Region "获取 文件夹 文件大小;多线程上占用不及时"
    ''' <summary>
    ''' 获取 文件夹 文件大小;多线程上占用不及时
    ''' </summary>
    Public Function 获取文件大小(ByVal 文件路径 As String) As Long
        Dim 文件大小&
        Dim 计数% = 0
        If 文件路径.带("*", True) Then
            ' Lists the files in the directory part of 文件路径 that match its file-name pattern. That
            ' directory must exist, or GetFiles throws.
            Dim 文件数组() As String = Directory.GetFiles(Path.GetDirectoryName(文件路径), Path.GetFileName(文件路径))
            ' The size of the first listed file that still exists is returned. If none does, the loop
            ' ends and the size is read from 文件路径 itself.
            Do Until 计数 >= 文件数组.Length
                If File.Exists(文件数组(计数)) Then
                    文件大小 = New FileInfo(文件数组(计数)).Length()
                    Return 文件大小
                End If
                计数 += 1
            Loop
            文件大小 = New FileInfo(文件路径).Length()
        Else
            文件大小 = New FileInfo(文件路径).Length()
        End If
        ' FileInfo.Length throws if the file does not exist.
        Return 文件大小
    End Function
#End Region

#Region "获取堆栈"
    ''' <summary>
    ''' 获取堆栈
    ''' </summary>
    ''' <param name="层级">传入1，则为方法自身；传入2则为调用该时，堆栈后一个值【也就是调用时】;逐渐上升【相对而言】</param>
    Public Function 当前堆栈中指定层的方法(Optional 层级% = 1) As MethodInfo
        ' Frame 0 is this function, so 1 gives its caller. An index past the stack depth makes
        ' GetFrame return Nothing, and GetMethod then throws. A constructor frame yields a
        ' ConstructorInfo, and DirectCast throws on it. JIT inlining can remove frames.
        Return DirectCast(New StackTrace().GetFrame(层级).GetMethod(), MethodInfo)
    End Function

    Public Function 当前方法() As MethodInfo
        ' Frame 1 is whoever called 当前方法. The same cast rule applies for constructors.
        Return DirectCast(New StackTrace().GetFrame(1).GetMethod(), MethodInfo)
    End Function
#End Region

#Region "毫秒转化为分秒格式"
    ''' <summary>
    ''' 毫秒转化为分秒格式
    ''' </summary>
    ''' <param name="T">传入一个时间间隔,将获得时间间隔之间的时间文本值</param>
    ''' <remarks> </remarks>
    <Extension> Public Function 结果(ByVal T As System.TimeSpan) As String
        Dim 时间差#
        Dim 总毫秒# = T.TotalMilliseconds
        ' Boundaries are 1000, 60000 and 3600000 ms. For example, 90000 ms is at least one minute
        ' and under one hour, so it prints TotalMinutes = 1.5. A negative span falls into the
        ' millisecond branch.
        If 总毫秒 < 一秒 Then
            时间差 = T.TotalMilliseconds
            Return 时间差.ToString("<unreadable>") & " 毫秒"
        ElseIf 总毫秒 < 一分钟 Then
            时间差 = T.TotalSeconds
            Return 时间差.ToString("<unreadable>") & " 秒"
        ElseIf 总毫秒 < 一小时 Then
            时间差 = T.TotalMinutes
            Return 时间差.ToString("<unreadable>") & " 分钟"
        Else
            时间差 = T.TotalHours
            Return 时间差.ToString("<unreadable>") & " 小时"
        End If
    End Function
#End Region

#Region "将秒数转化为分和秒"
    ''' <summary>
    ''' 将秒数转化为分和秒
    ''' </summary>
    ''' <param name="T">传入一个时间间隔,将获得时间间隔之间的时间文本值</param>
    ''' <remarks> </remarks>
    <Extension> Public Function 结果(ByVal T As Stopwatch) As String
        ' ElapsedMilliseconds is whole milliseconds, so sub-millisecond time is dropped.
        Dim 毫秒& = T.ElapsedMilliseconds
        If 毫秒 < 一秒 Then
            Dim 当前毫秒& = T.ElapsedMilliseconds
            Return 当前毫秒.ToString("<unreadable>") & " 毫秒"
        ElseIf 毫秒 < 一分钟 Then
            ' "/" on Long returns Double, so fractions survive. For example, 1500 ms becomes 1.5
            ' seconds.
            Dim 秒 = (T.ElapsedMilliseconds / 一秒).ToString("<unreadable>")
            Return 秒 & " 秒"
        ElseIf 毫秒 < 一小时 Then
            Dim 分钟 = (T.ElapsedMilliseconds / 一秒 / 60).ToString("<unreadable>")
            Return 分钟 & " 分钟"
        Else
            Dim 小时 = (T.ElapsedMilliseconds / 一秒 / 60 / 60).ToString("<unreadable>")
            Return 小时 & " 小时"
        End If
    End Function
#End Region

#Region "异步中执行指定方法"
    ''' <summary>
    ''' 异步中执行指定方法
    ''' </summary>
    ''' <param name="Act"></param>
    ''' <remarks></remarks>
    <Extension> Public Sub 异步执行(Act As Action)
        Do
            ' Do with Exit Do runs the body once. The Task is discarded, so the caller cannot wait
            ' on it and never sees an exception from Act.
            Task.Factory.StartNew(Act)
            Exit Do
        Loop
    End Sub

    ''' <summary>
    ''' 异步中执行指定方法
    ''' </summary>
    '''<param name="Act">需异步执行的方法</param>
    <Extension> Public Sub 异步执行(Act As Action(Of Object), 参数 As Object)
        ' 参数 reaches Act as the task state object.
        Task.Factory.StartNew(Act, 参数)
    End Sub

#End Region

#Region "菜单显示"
    ''' <summary>
    ''' 菜单显示
    ''' </summary>
    <Extension> Public Sub 显示菜单(ByVal CM As ContextMenuStrip, ByVal Pt As Point)
        Do
            ' Pt is taken as a screen location, not a client one.
            CM.Show(Pt)
            Exit Do
        Loop
    End Sub

    <Extension> Public Sub 显示菜单(ByVal CM As ContextMenuStrip)
        Do
            CM.Show()
            Exit Do
        Loop
    End Sub

#End Region

#Region "坐标、矩形转换,转为矩形类型"
    ''' <summary>
    ''' 转为矩形类型
    ''' </summary>
    <Extension> Public Function 转屏幕坐标(Ct As Control, 内部坐标 As Point) As Point
        Return Ct.PointToScreen(内部坐标)
    End Function
    ''' <summary>
    ''' 转为矩形类型
    ''' 返回一个矩形结构，该结构为屏幕坐标，作为指定Control的位置返回<paramref name="内部矩形"/>
    ''' </summary>
    <Extension> Public Function 转屏幕矩形(Ct As Control, 内部矩形 As Rectangle) As Rectangle
        ' The result is in screen coordinates, while 内部矩形 is in the control's client coordinates.
        Return Ct.RectangleToScreen(内部矩形)
    End Function
    ''' <summary>
    ''' 转为矩形类型
    ''' </summary>
    <Extension> Public Function 转为矩形类型(RECT As Rectangle) As 矩形
        Return New 矩形(RECT.X, RECT.Y, RECT.Width, RECT.Height)
    End Function

    ''' <summary>
    ''' 转为矩形类型,保留小数
    ''' </summary>
    <Extension> Public Function 转为矩形类型(RECT As RectangleF) As 矩形
        ' CInt rounds half to even. For example, 2.5 becomes 2 and 3.5 becomes 4. A value outside
        ' the Integer range throws OverflowException.
        Return New 矩形(CInt(RECT.X), CInt(RECT.Y), CInt(RECT.Width), CInt(RECT.Height))
    End Function


    ''' <summary>
    ''' 坐标与矩形
    ''' </summary>
    <Extension> Public Function 包含指定坐标(RECT As RectangleF, 坐标 As Point) As Boolean
        ' Point widens to PointF. Contains includes the left and top edges but not the right and
        ' bottom ones.
        Return RECT.Contains(坐标)
    End Function

    ''' <summary>
    ''' 坐标与矩形
    ''' </summary>
    <Extension> Public Function 包含指定坐标(RECT As Rectangle, 坐标 As Point) As Boolean
        Return RECT.Contains(坐标)
    End Function

    ''' <summary>
    ''' 坐标与矩形
    ''' </summary>
    <Extension> Public Function 包含指定坐标(RECT As Rectangle, 坐标 As 坐标) As Boolean
        Return RECT.Contains(坐标)
    End Function

    ''' <summary>
    ''' 坐标与矩形
    ''' </summary>
    <Extension> Public Function 包含指定坐标(RECT As RectangleF, 坐标 As 坐标) As Boolean
        Return RECT.Contains(坐标)
    End Function

#End Region
#Region "获取矩形左上角坐标"
    ''' <summary>
    ''' 获取矩形左上角坐标
    ''' </summary>
    <Extension()> Public Function 左上角(Rct As Rectangle) As Point
        Return Rct.Location
    End Function

    ''' <summary>
    ''' 获取矩形大小
    ''' </summary>
    <Extension()> Public Function 大小(Rct As Rectangle) As Size
        Return Rct.Size
    End Function

    ''' <summary>
    ''' 宽度
    ''' </summary>
    <Extension()> Public Function 宽度(Rct As Rectangle) As Integer
        Return Rct.Width
    End Function

    ''' <summary>
    ''' 高度
    ''' </summary>
    <Extension()> Public Function 高度(Rct As Rectangle) As Integer
        Return Rct.Height
    End Function

    ''' <summary>
    ''' 获取宽度
    ''' </summary>
    <Extension> Public Function 宽度(Sz As Size) As Integer
        Return Sz.Width
    End Function

    ''' <summary>
    ''' 获取高度
    ''' </summary>
    <Extension> Public Function 高度(Sz As Size) As Integer
        Return Sz.Height
    End Function
#End Region

#Region "获取浮点矩形左上角坐标"
    ''' <summary>
    ''' 获取矩形左上角坐标
    ''' </summary>
    <Extension()> Public Function 左上角(Rct As RectangleF) As PointF
        Return Rct.Location
    End Function

    ''' <summary>
    ''' 获取矩形大小
    ''' </summary>
    <Extension()> Public Function 大小(Rct As RectangleF) As SizeF
        Return Rct.Size
    End Function

    ''' <summary>
    ''' 上边
    ''' </summary>
    <Extension()> Public Function 上边(Rct As RectangleF) As Integer
        ' Each edge is rounded on its own. For example, with X = 0.5 and Width = 0.5, 左边 is 0 and
        ' 宽度 is 0, but 右边 is CInt(1.0) = 1.
        Return CInt(Rct.Top)
    End Function

    ''' <summary>
    ''' 上边
    ''' </summary>
    <Extension()> Public Function 上边(Rct As Rectangle) As Integer
        Return Rct.Top
    End Function

    ''' <summary>
    ''' 底边
    ''' </summary>
    <Extension()> Public Function 底边(Rct As RectangleF) As Integer
        Return CInt(Rct.Bottom)
    End Function

    ''' <summary>
    ''' 底边
    ''' </summary>
    <Extension()> Public Function 底边(Rct As Rectangle) As Integer
        Return Rct.Bottom
    End Function

    ''' <summary>
    ''' 右边
    ''' </summary>
    <Extension()> Public Function 右边(Rct As RectangleF) As Integer
        Return CInt(Rct.Right)
    End Function

    ''' <summary>
    ''' 右边
    ''' </summary>
    <Extension()> Public Function 右边(Rct As Rectangle) As Integer
        Return Rct.Right
    End Function

    ''' <summary>
    ''' 左边
    ''' </summary>
    <Extension()> Public Function 左边(Rct As RectangleF) As Integer
        Return CInt(Rct.Left)
    End Function

    ''' <summary>
    ''' 左边
    ''' </summary>
    <Extension()> Public Function 左边(Rct As Rectangle) As Integer
        Return Rct.Left
    End Function

    ''' <summary>
    ''' 获取窗体底边
    ''' </summary>
    ''' <param name="控件"></param>
    <Extension> Public Function 底边(控件 As Control) As Integer
        Return 控件.Bottom
    End Function

    ''' <summary>
    ''' 获取窗体右边
    ''' </summary>
    ''' <param name="控件"></param>
    <Extension> Public Function 右边(控件 As Control) As Integer
        Return 控件.Right
    End Function

    ''' <summary>
    ''' 获取窗体左边
    ''' </summary>
    ''' <param name="控件"></param>
    <Extension> Public Function 左边(控件 As Control) As Integer
        Return 控件.Left
    End Function

    ''' <summary>
    ''' 获取窗体上边
    ''' </summary>
    ''' <param name="控件"></param>
    <Extension> Public Function 上边(控件 As Control) As Integer
        Return 控件.Top
    End Function

    ''' <summary>
    ''' 宽度
    ''' </summary>
    <Extension()> Public Function 宽度(Rct As RectangleF) As Integer
        Return CInt(Rct.Width)
    End Function

    ''' <summary>
    ''' 高度
    ''' </summary>
    <Extension()> Public Function 高度(Rct As RectangleF) As Integer
        Return CInt(Rct.Height)
    End Function

    ''' <summary>
    ''' 获取宽度
    ''' </summary>
    <Extension> Public Function 宽度(Sz As SizeF) As Integer
        Return CInt(Sz.Width)
    End Function

    ''' <summary>
    ''' 获取高度
    ''' </summary>
    <Extension> Public Function 高度(Sz As SizeF) As Integer
        Return CInt(Sz.Height)
    End Function
#End Region

#Region "获取控件左上角坐标"
    ''' <summary>
    ''' 获取控件左上角坐标
    ''' </summary>
    <Extension()> Public Function 左上角(CT As Control) As Point
        Return CT.Location
    End Function

    ''' <summary>
    ''' 获取控件大小
    ''' </summary>
    <Extension()> Public Function 大小(CT As Control) As Size
        Return CT.Size
    End Function

    ''' <summary>
    ''' 获取控件宽度
    ''' </summary>
    <Extension()> Public Function 宽度(CT As Control) As Integer
        Return CT.Width
    End Function

    ''' <summary>
    ''' 获取控件高度
    ''' </summary>
    <Extension()> Public Function 高度(CT As Control) As Integer
        Return CT.Height
    End Function

#End Region

#Region "重绘所有控件"
    ''' <summary>
    ''' 重绘控件
    ''' </summary>
    ''' <param name="C"></param>
    <Extension()> Public Sub 重绘(C As Control)
        Do
            ' Refresh invalidates the control and its children, then paints them before returning.
            C.Refresh()
            Exit Do
        Loop
    End Sub

    ''' <summary>
    ''' 重绘指定区域
    ''' </summary>
    ''' <param name="C"></param>
    ''' <param name="重绘区域">物理像素组成的框住指定控件的坐标范围，该区域就是需要重绘的区域</param>
    <Extension()> Public Sub 重绘(C As Control, 重绘区域 As Rectangle)
        Do
            ' Invalidate only marks the client-coordinate area dirty. Painting happens later
            ' through the message loop.
            C.Invalidate(重绘区域)
            Exit Do
        Loop
    End Sub

    <Extension()> Public Sub 重绘(C As Control, 重绘区域 As Region)
        Do
            ' Invalidating a Region also only queues painting.
            C.Invalidate(重绘区域)
            Exit Do
        Loop
    End Sub
#End Region

#Region "窗体最小化"
    ''' <summary>
    ''' 窗体最小化
    ''' </summary>
    ''' <param name="F"></param>
    <Extension()> Public Sub 最小化(F As Form)
        Do
            ' Setting WindowState on a form that is not yet shown takes effect when it is shown.
            F.WindowState = FormWindowState.Minimized
            Exit Do
        Loop
    End Sub

#End Region

End Module
End Namespace
